' A two-dimensional point that works as a drawable graphic entity. It holds coordinates, a
' diameter and display and tag text, and offers distance tests, rotation, scaling, flipping,
' bounds growth and XML reading and writing. Option Compare Text makes every string comparison in
' this file ignore case, including the tag matching in ReadFromXML. Because this is a Structure,
' each mutating method changes only the copy it is called on. FlipAboutLine depends on Move and
' Rotate acting in turn on that same copy.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.DirectX
Public Structure sPoint2D
    Implements iGraphicEntity2D, IComparable

#Region "Properites & Behavior"
    Public IDName As String ' arbitrary name
    Public X As Double '            ' X position
    Public Y As Double '            ' Y position
    Public W As Double '            ' Width
    ''' <summary>
    ''' Backing store for the DrawProperties property, which ReadFromXML assigns through.
    ''' </summary>
    Public DrawProps As sDrawProperties '     ' Draw properties 
    Public Dia As Double '          ' Diameter in model units
    Public Alive As Boolean '       ' Alive status   = False only when user deletes a plant
    Public DispTag As String '      ' Display text
    Public Tag As String '          ' User defined value
    ''' <summary>
    ''' Element name used by WriteToXML. If it is empty there, it is set to "Point2DFull" and kept
    ''' on this instance.
    ''' </summary>
    Public XMLTag As String

#End Region

#Region "Instancing"
    ''' <summary>
    ''' Takes coordinates from indices 1 and 2; index 0 is ignored. For {0, 5, 7} the upper bound is
    ''' 2, giving X=5 and Y=7. An empty array has upper bound -1, so nothing is set. Alive stays
    ''' False here, unlike the (X, Y) constructor.
    ''' </summary>
    Public Sub New(ByVal inVars() As Double)
        Dim i As Double
        i = inVars.GetUpperBound(0)
        If i > 0 Then X = inVars(1)
        If i > 1 Then Y = inVars(2)
    End Sub
    ''' <summary>
    ''' A live point at (inX, inY).
    ''' </summary>
    Public Sub New(ByVal inX As Double, ByVal inY As Double)
        X = inX
        Y = inY
        ' Only the coordinate constructors mark the point live; a default-constructed point has
        ' Alive False.
        Alive = True
    End Sub
    ''' <summary>
    ''' The plan (X, Y) of a point in space.
    ''' </summary>
    Public Sub New(ByVal inPt As sPoint3D)
        Me.New(inPt.X, inPt.Y)
    End Sub
    Public Function Duplicate() As sPoint2D
        ' duplicates this instance and returns it
        Duplicate = New sPoint2D
        ' Assigning Me copies all fields of this value, so the New on the line above is discarded
        ' and changing the result's coordinates leaves this point alone.
        Duplicate = Me
    End Function

#End Region


#Region "Functions and Methods"

    Public Property PtF() As System.Drawing.PointF
        Get
            ' PointF holds Single values, so X and Y are rounded to single precision here.
            Return New System.Drawing.PointF(X, Y)
        End Get
        Set(ByVal inPt As System.Drawing.PointF)
            X = inPt.X
            Y = inPt.Y
        End Set
    End Property

    Public Function ToVector2() As Vector2
        ToVector2.X = X
        ToVector2.Y = Y
    End Function
    Public Function ToGMPoint() As sGMPoint
        ToGMPoint = New sGMPoint(X, Y, 0, "")
    End Function
    ''' <summary>
    ''' The test is inclusive and returns False otherwise. Against Tol.PointMerge, points (0,0) and
    ''' (3,4) match only if the tolerance is at least 5.
    ''' </summary>
    Public Function CheckOnPoint(ByVal inPt As sPoint2D) As Boolean
        ' returns true of this point is close to inPt within Tol.PointMerge
        If DistanceFromPoint(inPt) <= Tol.PointMerge Then
            CheckOnPoint = True
        End If
    End Function
    ''' <summary>
    ''' Straight-line Euclidean distance. From (0,0) to (3,4) it gives 5.
    ''' </summary>
    Public Function DistanceFromPoint(ByVal inPt As sPoint2D) As Double
        ' returns minimum distance from inPt
        DistanceFromPoint = Sqrt(Pow(X - inPt.X, 2) + Pow(Y - inPt.Y, 2))
    End Function
    Public Function DistanceFromLine(ByVal inLin As sLine2D) As Double
        ' returns minimum distance to line segment
        DistanceFromLine = PointDistFromLineSegment2D(Me, inLin.Pt1, inLin.Pt2)
    End Function
    Public Function DistanceFromRay(ByVal inLin As sLine2D) As Double
        ' returns minimum distance to ray
        DistanceFromRay = PointDistFromRay2D(Me, inLin.Pt1, inLin.Pt2)
    End Function
    Public Sub FlipAboutX()
        ' flip about the x axis
        Y = -Y

    End Sub
    Public Sub FlipAboutY()
        ' flip about the y axis
        X = -X

    End Sub
    Public Function IsValid() As Boolean
        ' checks every value to be sure it is valid number
        If Double.IsNaN(X) Or Double.IsNegativeInfinity(X) Or Double.IsPositiveInfinity(X) Then Return False
        If Double.IsNaN(Y) Or Double.IsNegativeInfinity(Y) Or Double.IsPositiveInfinity(Y) Then Return False
        Return True
    End Function
    Public Sub Rotate(ByVal inVal As Double) Implements iGraphicEntity2D.Rotate
        ' rotates this point about the origin by inVal in degrees
        Dim cx As Double = Cos(inVal / PI180)
        Dim sx As Double = Sin(inVal / PI180)
        ' The old X is saved because X is overwritten before the new Y is computed from it.
        Dim ox As Double = X
        Dim oy As Double = Y
        X = ox * cx + oy * sx
        Y = -ox * sx + oy * cx

    End Sub
    ''' <summary>
    ''' The caller passes the cosine as inCx and the sine as inCy, with the same matrix as the
    ''' degree overload. With inCx=0 and inCy=1, the point (1,0) becomes (0,-1), a clockwise turn in
    ''' y-up axes. The trig can then be worked out once for many points.
    ''' </summary>
    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntity2D.Rotate
        ' fast rotate - uses the inCx,inCy x,y components of the sine and cosine of angle
        Dim ox As Double = X
        Dim oy As Double = Y
        X = ox * inCx + oy * inCy
        Y = -ox * inCy + oy * inCx
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        ' move this point by inDx and inDy
        X += inDx
        Y += inDy
    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        ' scale relative to zero
        X *= inDx
        Y *= inDy
        ' The diameter is scaled by the mean of the two factors. Scaling by 2 and 4 multiplies Dia
        ' by 3.
        Dia = Dia * (inDx + inDy) / 2
    End Sub
    ''' <summary>
    ''' For a point this gives the same result as FlipAboutX.
    ''' </summary>
    Public Sub MirrorAboutX()
        ' mirror about the X axis and change direction of the arc
        Y = -Y
    End Sub
    Public Sub MirrorAboutY()
        'mirror about the Y axis and change the direction of the arc
        X = -X
    End Sub
    ''' <summary>
    ''' inBound is ByRef so bounds build up over many entities. Min and Max only widen them, so the
    ''' caller must start from an empty range.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        ' this bounds this point if it is within a 1e12 model unit range
        Dim qLimit As Double = 1.0E+12
        ' A point beyond ±1e12 in either coordinate leaves the bounds unchanged.
        If (X < -qLimit Or Y < -qLimit) Or (X > qLimit Or Y > qLimit) Then
            If ForTesting Then Dim stop1 As Double = 0.0
        Else
            ' Coordinates are rounded to Single before they are compared.
            inBound.MinX = Min(inBound.MinX, CSng(X))
            inBound.MinY = Min(inBound.MinY, CSng(Y))
            inBound.MaxX = Max(inBound.MaxX, CSng(X))
            inBound.MaxY = Max(inBound.MaxY, CSng(Y))
        End If
    End Sub
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D

        inViewer.DrawPoint(inPaper, Me)
    End Function

    ''' <summary>
    ''' Reads one line at a time until inEndTag, "/Point2DFull" or end of file. Unknown tags are
    ''' skipped, fields with no line keep their values, and Alive is never read.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                ' "Caption" is taken as another name for IDName. WriteToXML always writes IDName.
                Case Is = "Caption", "IDName"
                    IDName = inFile.ValString
                Case Is = "X"
                    X = inFile.ValDouble
                Case Is = "Y"
                    Y = inFile.ValDouble
                Case Is = "W"
                    W = inFile.ValDouble
                Case Is = "DispTag"
                    DispTag = inFile.ValString
                Case Is = "Tag"
                    Tag = inFile.ValString
                Case Is = "Dia"
                    Dia = inFile.ValDouble
                Case Is = "DrawProperties"
                    ' The node's attributes are joined with commas and parsed by sDrawProperties.
                    DrawProperties = New sDrawProperties(inFile.AttributesString(","))         ' string of chars for line type scale size color thickness 
                Case Is = inEndTag
                    Exit While
                ' Older files may close the node with Point2DFull even when XMLTag names a
                ' different start tag, so reading also stops here when inEndTag is that custom
                ' tag.
                Case Is = "/Point2DFull"
                    Exit While
            End Select
        End While

    End Function

    ''' <summary>
    ''' Writes X, Y, W and Dia every time. IDName, DispTag and Tag are written only when they are
    ''' not empty, so reading the output back leaves those fields as they were.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        If XMLTag = "" Then XMLTag = "Point2DFull"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("X", DblToStr(X), inTabs + 1)
            .WriteValueLine("Y", DblToStr(Y), inTabs + 1)
            .WriteValueLine("W", DblToStr(W), inTabs + 1)
            .WriteValueLine("Dia", DblToStr(Dia), inTabs + 1)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' A compact one-line form that carries only X and Y as attributes under inTag.
    ''' </summary>
    Public Function WriteAttributesToXML(ByRef inFile As SelteVo.cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, _
        "X", DblToStr(X), _
        "Y", DblToStr(Y))
    End Function
#End Region

#Region "iGraphicEntity2D Implimentation"
    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            DisplayTag = DispTag
        End Get
        Set(ByVal inText As String)
            DispTag = inText
        End Set
    End Property
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            DrawProperties = DrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            DrawProps = Value
        End Set
    End Property
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function
    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function
    ''' <summary>
    ''' Returns True only when the point lies inside inRect; otherwise it returns the default False.
    ''' </summary>
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        If inRect.CheckPointInside(Me) Then Return True
    End Function
    ''' <summary>
    ''' The getter gives a fresh default sTextProperties every time, and the setter discards its
    ''' value.
    ''' </summary>
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            Return New sTextProperties
        End Get
        Set(ByVal inProps As sTextProperties)
        End Set
    End Property
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        inGRF.WritePoint2D(Me)
    End Function
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As SelteVo.ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As SelteVo.ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As SelteVo.ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub
#End Region


#Region "IComparable"

    ''' <summary>
    ''' Not an ordering. The result is PartailMatch when the points lie within Tol.PointMerge, and
    ''' None otherwise. An object that cannot be cast raises an exception that is caught, leaving
    ''' None. Nothing converts to the default point at (0,0).
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        CompareTo = ObjectCompareResults.None
        Try
            If DistanceFromPoint(CType(obj, sPoint2D)) <= Tol.PointMerge Then
                CompareTo = ObjectCompareResults.PartailMatch
                Exit Function
            End If
        Catch ex As Exception
        End Try


    End Function

#End Region

#Region "IGraphicEntity2D"
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        ' The result is the enum member's name, so it stays tied to the GrEntityTypes definition.
        EntityType = GrEntityTypes.sPoint2D.ToString
    End Function
    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            IsAlive = Alive
        End Get
        Set(ByVal inAlive As Boolean)
            Alive = inAlive
        End Set
    End Property
    ''' <summary>
    ''' Local and global axes are treated alike. Any other value leaves the point unchanged.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Select Case inAxis
            Case FlipAxisTypes.GlobalX, FlipAxisTypes.LocalX
                Y = -Y
            Case FlipAxisTypes.GlobalY, FlipAxisTypes.LocalY
                X = -X
        End Select
    End Sub

    ''' <summary>
    ''' Moves Pt1 to the origin, rotates by -ang so the line lies on the X axis, and mirrors by
    ''' negating Y. It then undoes the rotation and the move in reverse order. Rotate(-ang) and
    ''' Rotate(ang) use opposite signs in the same matrix, so they cancel whatever PI180 is.
    ''' </summary>
    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Dim ang As Double = inLine.AngleDeg
        Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        Rotate(-ang)
        Y = -Y
        Rotate(ang)
        Move(inLine.Pt1.X, inLine.Pt1.Y)
    End Sub
    ''' <summary>
    ''' Private, so the interface's Tag is reachable only through iGraphicEntity2D; it shares the
    ''' public Tag field.
    ''' </summary>
    Private Property Tag1() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal Value As String)
            Tag = Value
        End Set
    End Property
    ''' <summary>
    ''' Always reads as False, and assignments are discarded.
    ''' </summary>
    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub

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

#End Region



End Structure
