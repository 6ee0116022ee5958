' Represents a circular arc given by two end points and a third point it passes through, and turns
' them into the centre, radius and signed angles that drawing and point generation need. The
' constructor stores P1, P2 and P3 and then calls GenerateArcData. GenerateArcData uses FindCircle
' and CalCulateAngle2 to fill C0, Radius, StartAngle and SweepAngle. GetRectangleF, Draw2D and
' GetPoints read those derived fields, plus P1 and P2, so GenerateArcData has to run again after
' the points change. The shared GenPoints overloads use no instance data and build arcs centred on
' the origin that start on the positive X axis.
Option Explicit On

Imports System
Imports CSINAControls

Public Structure sCircularArc
    Implements iGraphicEntity2D
    ''' <summary>
    ''' Of these fields, the code below reads P1 and P2 as the arc's end points, P3 as the point
    ''' between them that decides which way round the circle the arc runs, and C0 as the centre
    ''' found by GenerateArcData.
    ''' </summary>
    Public P0, P1, P2, P3, P4, C0 As sPoint2D  'P2 is used for 3 point arc
    ''' <summary>
    ''' Angles are in degrees, counterclockwise from +X with Y up. StartAngle is P1's direction from
    ''' C0 and StartAngle + SweepAngle reaches P2, with the sign of SweepAngle giving the direction.
    ''' StartAngle can fall below zero, e.g. -10 meaning 350.
    ''' </summary>
    Public Radius, StartAngle, SweepAngle, SegXBefore, SegXAfter As Double
    Public Drawprops As sDrawProperties
    Public Sub New(ByVal inP1 As sPoint2D, ByVal inP2 As sPoint2D, ByVal inP3 As sPoint2D)
        P1 = inP1
        P2 = inP2
        P3 = inP3
        GenerateArcData()
    End Sub
    Public Function GetRectangleF(ByVal inViewer As cGraphicViewerGDI, ByVal inOffset As Double) As System.Drawing.RectangleF
        Dim R As Double, Rect As System.Drawing.RectangleF
        ' inOffset widens or narrows the circle; if the result is not positive, Rect keeps its
        ' default all-zero value.
        R = Me.Radius + inOffset
        If R > 0 Then
            With Me.C0
                Dim tX1, tY1, tX2, tY2 As Double
                ' The box is the square around the full circle, not just the arc. tY1 = Y + R is
                ' the top edge because projected Y grows upward, and Height takes Abs so the size
                ' stays positive whichever way the viewer maps Y.
                tX1 = .X - R
                tY1 = .Y + R
                tX2 = .X + R
                tY2 = .Y - R
                With inViewer
                    Rect.X = .ProjectedToDeviceX(tX1)
                    Rect.Y = .ProjectedToDeviceY(tY1)
                    Rect.Width = .ProjectedToDeviceX(tX2) - Rect.X
                    Rect.Height = Math.Abs(.ProjectedToDeviceY(tY2) - Rect.Y)
                End With
            End With
        End If
        GetRectangleF = Rect
    End Function

    Public Sub GenerateArcData()
        'program can use this function to find P0,P2,P4,C0 from
        'P1,P2,and P3 of sCircularArc
        'this code should assume that P1, P2, and P3 represent 3 different points that are on a
        'arc, die to round off error that one might get due to CAL or reading from DWG/DXF, 
        'we will to find the best arc that goes through all the 3 points
        'since before calling this routine, the program should detect if this actually a circle
        'we will assume in this case that all 3 P1,P2, and P3 are quite different
        Dim A1, A2, A3, tt As Double, CCW As Boolean
        Dim PX, PY As Double
        ' For collinear points FindCircle returns P1 as the centre and radius 0.
        FindCircle(P1.X, P1.Y, P2.X, P2.Y, P3.X, P3.Y, PX, PY, Radius)
        ' CalCulateAngle2 gives 0..2π; converting to degrees and subtracting from 360 gives a
        ' clockwise angle in (0, 360], so a point on +X gets 360 rather than 0.
        A1 = 360 - CalCulateAngle2(P1.X - PX, P1.Y - PY) * 180 / Math.PI
        A2 = 360 - CalCulateAngle2(P2.X - PX, P2.Y - PY) * 180 / Math.PI
        A3 = 360 - CalCulateAngle2(P3.X - PX, P3.Y - PY) * 180 / Math.PI
        ' Order the end angles so A1 <= A2, recording in CCW that P1 and P2 were swapped, so the
        ' sweep can be measured forward from A1.
        If A2 < A1 Then
            tt = A2
            A2 = A1
            A1 = tt
            CCW = True
        End If
        'A1, is now smaller than A2
        If A3 > A1 And A3 > A2 Then
            ' P3 outside [A1, A2] means the arc goes the long way, from A2 through 360 back to A1,
            ' so the sweep wraps and the direction flag flips; e.g. A1=10, A2=350, A3=360 gives
            ' start 350 and sweep 20.
            StartAngle = A2
            SweepAngle = 360 - A2 + A1
            CCW = Not (CCW)
        ElseIf (A3 < A1 And A3 < A2) Then
            StartAngle = A2
            SweepAngle = 360 - A2 + A1
            CCW = Not (CCW)
        Else
            ' P3 lies between the ends, so the arc covers A1..A2 directly.
            StartAngle = A1
            SweepAngle = A2 - A1
        End If
        'flip started and sweep angle
        StartAngle = 360 - StartAngle
        ' Together with the line above, this turns the clockwise angles back into counterclockwise
        ' ones, leaving a negative (clockwise) sweep from the smaller clockwise angle.
        SweepAngle = -SweepAngle
        ' If the ends were swapped, move the start to the other end and reverse the sweep so the
        ' arc runs from P1 to P2. Example: P1 at 0°, P2 at 90°, P3 at 45° gives A1=270, A2=360
        ' after the swap, then start 270 and sweep 90, flipped to 90 and -90, and finally start 0
        ' with sweep +90.
        If CCW Then
            StartAngle = StartAngle + SweepAngle
            SweepAngle = -SweepAngle
        End If

        C0.X = PX
        C0.Y = PY
    End Sub
    ''' <summary>
    ''' Intersects the perpendicular bisectors of AB and BC by Cramer's rule. Each bisector is dx*ox
    ''' - dy*oy = dx*midX - dy*midY, with dy holding the negated Y difference. Example: (1,0),
    ''' (0,1), (-1,0) give determinant 2, centre (0,0) and radius 1.
    ''' </summary>
    Private Sub FindCircle(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal cx As Double, ByVal cy As Double, ByRef ox As Double, ByRef oy As Double, ByRef radius As Double)
        Dim dx1, dy1, x1, y1, x2, dx2, y2, dy2 As Double
        'dx^1*ox+dy1*oy =x1
        'dx2*ox+dy2*oy =y2
        'solve for ox and oy
        x1 = (bx + ax) / 2
        y1 = (by + ay) / 2
        dx1 = bx - ax
        dy1 = -(by - ay)
        x2 = (cx + bx) / 2
        y2 = (cy + by) / 2
        dx2 = cx - bx
        dy2 = -(cy - by)
        ' A zero determinant means AB and BC are parallel (the points are collinear or two
        ' coincide), so no circle passes through all three.
        If dy1 * dx2 - dy2 * dx1 = 0 Then
            ox = ax    'some weird number
            oy = ay
            radius = 0
        Else
            ox = (y1 * dy1 * dy2 + x2 * dy1 * dx2 - x1 * dx1 * dy2 - y2 * dy1 * dy2) / (dy1 * dx2 - dx1 * dy2)
            ' The denominator is the same determinant with its sign reversed, matching the
            ' reversed order of the numerator terms.
            oy = (x1 * dx1 * dx2 + y2 * dx1 * dy2 - y1 * dy1 * dx2 - x2 * dx1 * dx2) / (dx1 * dy2 - dy1 * dx2)
            'radius
            dx1 = ox - ax
            dy1 = oy - ay
            ' dx1 and dy1 are reused for the centre-to-A offset, and that distance serves as the
            ' radius for all three points.
            radius = Math.Sqrt(dx1 * dx1 + dy1 * dy1)
        End If
    End Sub
    ''' <summary>
    ''' Returns the direction of (xDiff, yDiff) in radians in [0, 2π). The axes are handled
    ''' separately because Atan would divide by zero at xDiff=0 and only covers -π/2..π/2. The
    ''' quadrant tests then rebuild the full angle from |Atan|, e.g. (-1,-1) gives π + π/4. A zero
    ''' vector gives 0, because the yDiff block overrides the xDiff one.
    ''' </summary>
    Private Function CalCulateAngle2(ByVal xDiff As Double, ByVal yDiff As Double) As Double
        Dim ATan, Pi As Double
        Pi = System.Math.PI
        If xDiff = 0 Then
            If yDiff >= 0 Then
                ATan = Pi / 2
            Else
                ATan = Pi / 2 * 3
            End If
        End If
        If yDiff = 0 Then
            If xDiff >= 0 Then
                ATan = 0
            Else
                ATan = Pi
            End If
        End If
        If Not xDiff = 0 And Not yDiff = 0 Then
            ATan = Math.Atan(yDiff / xDiff)
            If (xDiff > 0 And yDiff > 0) Then ATan = Math.Abs(ATan)
            If (xDiff < 0 And yDiff > 0) Then ATan = Pi - Math.Abs(ATan)
            If (xDiff < 0 And yDiff < 0) Then ATan = Pi + Math.Abs(ATan)
            If (xDiff > 0 And yDiff < 0) Then ATan = Pi * 2 - Math.Abs(ATan)
        End If
        CalCulateAngle2 = ATan
    End Function
    ''' <summary>
    ''' Approximates the arc by a polyline of P1, evenly spaced interior points, then P2. The
    ''' segment count is one per 3 degrees of sweep, floored at 2 but never above NDiv, the arc
    ''' length measured in inDL steps. An arc shorter than inDL returns an empty sPoints2D(0).
    ''' </summary>
    Public Function GetPoints(ByVal inDL As Double) As sPoints2D
        Dim Circum As Double
        Dim ArcPointCount, NDiv, idxStart, Increment As Integer
        Dim i As Integer = 0
        Circum = Me.Radius * Math.Abs(Me.SweepAngle) * Math.PI / 180
        If Circum < inDL Then
            GetPoints = New sPoints2D(0)
            Exit Function
        End If
        Dim DeltaAngle, A As Double
        'determine number of points to generate
        'there should be at least two points
        idxStart = 2
        ' The Integer assignment rounds the length ratio, and one more division is added unless
        ' the length is within 0.1 of exactly two steps.
        NDiv = Circum / inDL
        If Math.Abs(Circum - idxStart * inDL) > 0.1 Then
            NDiv = NDiv + 1
        End If
        Increment = Math.Abs(Me.SweepAngle / 3)
        If Increment < idxStart Then Increment = idxStart
        If Increment > NDiv Then Increment = NDiv
        ' Example: radius 10, sweep 90, inDL 1 gives length 15.708 and NDiv 16, then 17. The 30
        ' per-3-degree steps are capped to 17, so DeltaAngle ≈ 5.29 and 16 interior points are
        ' made.
        DeltaAngle = Me.SweepAngle / Increment
        'allocate points
        Increment = Increment - 1
        ArcPointCount = Increment + 2 'it'll be 2 more than array (start and end point)
        'always generate two end points
        Dim pts As New sPoints2D(Increment)
        Dim idx As Integer = 0
        Dim ScanAngle, i0, i1, i2 As Double
        i0 = Me.StartAngle + DeltaAngle
        i1 = Me.StartAngle + Me.SweepAngle - DeltaAngle
        ' Only interior angles are scanned. Each angle is rebuilt from idx rather than ScanAngle
        ' so rounding does not add up, and a negative sweep gives a negative Step, so clockwise
        ' arcs count down correctly.
        For ScanAngle = i0 To i1 Step DeltaAngle
            idx = idx + 1
            A = Me.StartAngle + DeltaAngle * idx
            ' Stops writing past the allocated points if floating-point stepping runs the loop
            ' once too often.
            If idx > Increment Then Exit For
            pts.Points(idx).X = Me.C0.X + Me.Radius * Math.Cos(A * Math.PI / 180)
            pts.Points(idx).Y = Me.C0.Y + Me.Radius * Math.Sin(A * Math.PI / 180)
        Next ScanAngle
        ' Floating-point stepping can also stop one short of the last interior angle, which is
        ' then added here.
        If idx <> Increment Then
            If idx = Increment - 1 Then
                'there's one point short
                idx = idx + 1
                i2 = Me.StartAngle + Me.SweepAngle - DeltaAngle
                pts.Points(idx).X = Me.C0.X + Me.Radius * Math.Cos(i2 * Math.PI / 180)
                pts.Points(idx).Y = Me.C0.Y + Me.Radius * Math.Sin(i2 * Math.PI / 180)
            End If
            ArcPointCount = idx
        Else
            ArcPointCount = Increment
        End If
        'add end points
        ArcPointCount += 2
        'add ends
        ReDim Preserve pts.Points(ArcPointCount)
        ' Shift the interior points up by one, from the top down so none is overwritten, to free
        ' index 1. The stored P1 and P2 go at the ends, so the polyline meets them exactly.
        For i = ArcPointCount - 2 To 1 Step -1
            pts.Points(i + 1) = pts.Points(i)
        Next i
        pts.Points(1) = Me.P1
        pts.Points(ArcPointCount) = Me.P2
        'return result
        Return pts
    End Function
    ''' <summary>
    ''' Builds inNDiv equal steps of an arc of radius inR centred on the origin and starting on +X.
    ''' Each step's angle goes through cApp.DegToRadDouble before Cos and Sin. Points occupy indices
    ''' 1..inNDiv+1, and index 0 keeps its default.
    ''' </summary>
    Public Shared Function GenPoints(ByVal inR As Double, ByVal inAngle As Double, ByVal inNDiv As Integer) As sPoint2D()
        Dim pts(inNDiv + 1) As sPoint2D
        Dim i As Integer
        Dim dA, A As Double
        dA = inAngle / inNDiv
        For i = 1 To inNDiv + 1
            A = cApp.DegToRadDouble((i - 1) * dA)
            pts(i).X = inR * System.Math.Cos(A)
            pts(i).Y = inR * System.Math.Sin(A)
        Next i
        Return pts
    End Function
    ''' <summary>
    ''' Makes the same arc as the other overload, optionally preceded by a point inDL1 below the
    ''' start, along the start tangent. It is optionally followed by a point built at (inR, inDL2)
    ''' and turned with sPoint2D.Rotate by the negated total sweep inNDiv*dA. ns first counts points
    ''' to size the array, then restarts as the write index; e.g. inNDiv 4 with both lengths
    ''' positive gives points at 1..7.
    ''' </summary>
    Public Shared Function GenPoints(ByVal inR As Double, ByVal inAngle As Double, ByVal inDL1 As Double, ByVal inDL2 As Double, ByVal inNDiv As Integer) As sPoint2D()
        Dim ns As Integer = inNDiv + 1
        If inDL1 > 0 Then
            ns = ns + 1
        End If
        If inDL2 > 0 Then
            ns = ns + 1
        End If
        Dim pts(ns) As sPoint2D
        Dim i As Integer
        Dim dA, A, dx As Double
        dA = inAngle / inNDiv
        ns = 0
        If inDL1 > 0 Then
            ns = ns + 1
            pts(ns).X = inR
            pts(ns).Y = -inDL1
        End If
        For i = 1 To inNDiv + 1
            ns = ns + 1
            A = cApp.DegToRadDouble((i - 1) * dA)
            pts(ns).X = inR * System.Math.Cos(A)
            pts(ns).Y = inR * System.Math.Sin(A)
        Next i
        If inDL2 > 0 Then
            ns = ns + 1
            dx = inNDiv * dA
            pts(ns).X = inR
            pts(ns).Y = inDL2
            pts(ns).Rotate(-dx)
        End If
        Return pts
    End Function
#Region " iGraphicEntity2D interface implementation "
    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd

        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property
    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart

        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub
    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag

        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    ''' <summary>
    ''' Draws with GDI+ inside the device square of the full circle. The angles are negated because
    ''' DrawArc measures clockwise in Y-down device space, while StartAngle and SweepAngle run
    ''' counterclockwise with Y up. Unlike GetRectangleF, it stores an integer Rectangle and does
    ''' not take the absolute height.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        Dim Rect As System.Drawing.Rectangle
        With Me.C0
            Dim tX1, tY1, tX2, tY2 As Double
            tX1 = .X - Me.Radius
            tY1 = .Y + Me.Radius
            tX2 = .X + Me.Radius
            tY2 = .Y - Me.Radius
            With inViewer
                Rect.X = .ProjectedToDeviceX(tX1)
                Rect.Y = .ProjectedToDeviceY((tY1))
                Rect.Width = .ProjectedToDeviceX(tX2) - Rect.X
                Rect.Height = CInt(.ProjectedToDeviceY(tY2) - Rect.Y)
            End With
        End With
        With Me.Drawprops
            Dim pen As System.Drawing.Pen = .GetPen
            inPaper.DrawArc(pen, Rect, CSng(-Me.StartAngle), CSng(-Me.SweepAngle))
            pen.Dispose()
        End With

    End Function
    ''' <summary>
    ''' Since sCircularArc is a structure, the setter changes only the copy it is called on.
    ''' </summary>
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties

        Get
            Return Drawprops
        End Get
        Set(ByVal Value As sDrawProperties)
            Drawprops = Value
        End Set
    End Property
    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited

        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType

    End Function
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub
    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function
    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive

        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move

    End Sub
    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iFileIO.ReadFromGraphicFile

    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iXMLFileIO.ReadFromXML

    End Function
    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

    End Sub
    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale

    End Sub
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function
    Public Property Tag() As String Implements iGraphicEntity2D.Tag

        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties

        Get

        End Get
        Set(ByVal Value As sTextProperties)

        End Set
    End Property
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds

    End Sub
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iFileIO.WriteToGraphicFile

    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iXMLFileIO.WriteToXML

    End Function
#End Region
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

    End Function
End Structure
