' Models a two-point line segment in the plane that also serves as a drawable, savable graphic
' entity, with drawing properties, an optional curve segment and state flags carried beside the
' points. Nearly every geometric result comes from Pt1 and Pt2 alone: the length, the direction
' angle, and points at a fraction t, as Pt1 + (Pt2 - Pt1) * t. Side, normal and projection tests
' move a point so Pt1 is the origin and call Rotate(AngleDeg) to lay the line along the positive X
' axis, while Rotate(-AngleDeg) plus a move by Pt1 maps back. Tolerance tests read
' cApp.Tol.PointMerge, which ExtendToMeet widens for its own call only. Option Compare Text makes
' string comparisons, including the tag matching in ReadFromXML, ignore case.
Option Compare Text
Option Explicit On
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.DirectX


Public Structure sLine2D
    Implements iGraphicEntity2D
    Implements IComparable
    ''' <summary>
    ''' Written to XML and read back by name, and only written when it is not empty.
    ''' </summary>
    Dim IDName As String
    Public Pt1 As sPoint2D
    Public Pt2 As sPoint2D
    ''' <summary>
    ''' Source of the Visible flag, pen and brush for drawing; ReadFromXML replaces it whole from
    ''' the DrawProperties attributes.
    ''' </summary>
    Public DrawProps As sDrawProperties
    ''' <summary>
    ''' Rotate, Move and Scale only touch this when its CurveType is not None, while drawing and
    ''' saving it depends on HasCurve instead.
    ''' </summary>
    Public CurveSegment As sCurveSegment
    ''' <summary>
    ''' Draw2D draws nothing unless this is True; the constructors and ReadFromXML set it, and
    ''' IsAlive exposes it.
    ''' </summary>
    Dim Alive As Boolean
    ''' <summary>
    ''' SelectAtPoint sets this to True or False on every call, so a pick that misses clears an
    ''' earlier selection.
    ''' </summary>
    Public Selected As Boolean
    ''' <summary>
    ''' When this is not empty, WriteToXML writes it in place of the drawing properties.
    ''' </summary>
    Dim DispTag As String
    Dim LevelZ As Double
    ''' <summary>
    ''' Passed to the pen and curve drawing so hidden lines can be drawn in their own style; saved
    ''' only when True.
    ''' </summary>
    Dim Hidden As Boolean
    Dim Tag As String
    ''' <summary>
    ''' Element name used for both the start and the end node in WriteToXML.
    ''' </summary>
    Dim XMLTag As String
    ''' <summary>
    ''' When True, Draw2D hands drawing to CurveSegment and skips the straight line, and WriteToXML
    ''' also saves the curve.
    ''' </summary>
    Dim HasCurve As Boolean

    Public Sub New(ByVal inVars() As Double)
        ' Upper bound of the 1-based array, so slot 0 is never read. For example, inVars(0 To 2)
        ' sets only Pt1 and leaves Pt2 at (0, 0), while inVars(0 To 4) sets both points.
        Dim count As Double = inVars.GetUpperBound(0)

        'Retrieve its location and size
        If count > 0 Then Pt1.X = inVars(1)
        If count > 1 Then Pt1.Y = inVars(2)
        If count > 2 Then Pt2.X = inVars(3)
        If count > 3 Then Pt2.Y = inVars(4)

        ' A structure built with arguments starts with every field at its default, so these three
        ' flags are set by hand here and in the point constructor.
        Me.Alive = True


        Me.HasCurve = False

        Me.XMLTag = "Line2D"


    End Sub

    ''' <summary>
    ''' A live straight line from (inX1, inY1) to (inX2, inY2), as New(inVars).
    ''' </summary>
    Public Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)
        Me.New(New sPoint2D(inX1, inY1), New sPoint2D(inX2, inY2))
    End Sub

    Public Sub New(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D)
        Pt1 = inPt1
        Pt2 = inPt2
        Me.Alive = True
        Me.HasCurve = False
        Me.XMLTag = "Line2D"
    End Sub

    ''' <summary>
    ''' The plan (X, Y) of a model line.
    ''' </summary>
    Public Sub New(ByVal inLine As sGMLine)
        Me.New(inLine.Pt1.Model.ToPoint2D, inLine.Pt2.Model.ToPoint2D)
    End Sub


    Public Function Duplicate() As sLine2D
        Dim aLin As New sLine2D
        ' The assignment copies every field, private ones included; the next step then gives the
        ' copy CurveSegment.Duplicate in place of the copied curve field.
        aLin = Me

        aLin.CurveSegment = Me.CurveSegment.Duplicate

        Duplicate = aLin

    End Function

    Public Property Pt1F() As PointF
        Get
            Pt1F = Pt1.PtF
        End Get
        Set(ByVal Value As PointF)
            Pt1.PtF = Value
        End Set
    End Property

    Public Property Pt2F() As PointF
        Get
            Pt2F = Pt2.PtF
        End Get
        Set(ByVal Value As PointF)
            Pt2.PtF = Value
        End Set
    End Property

    Public Function GetMidPoint() As sPoint2D
        GetMidPoint = New sPoint2D((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)
    End Function

    Public Function GetQuarterPoint() As sPoint2D
        ' Same as GetPointAtXFraction(0.25): for (0, 0)-(8, 4) it gives (2, 1).
        GetQuarterPoint = New sPoint2D(Pt1.X + (Pt2.X - Pt1.X) / 4, Pt1.Y + (Pt2.Y - Pt1.Y) / 4)
    End Function

    ''' <summary>
    ''' The fraction runs along the whole line, not along X alone: 0 gives Pt1, 1 gives Pt2, and
    ''' values outside 0..1 extend past the ends. For (0, 0)-(10, 4), 0.5 gives (5, 2).
    ''' </summary>
    Public Function GetPointAtXFraction(ByVal inDX As Double) As sPoint2D
        GetPointAtXFraction = New sPoint2D(Pt1.X + (Pt2.X - Pt1.X) * inDX, Pt1.Y + (Pt2.Y - Pt1.Y) * inDX)
    End Function

    Public Function GetPointAtDistanceFromP1(ByVal inL1 As Double) As sPoint2D

        Dim TotalL As Double = Length()
        ' A line of no length gives the origin (0, 0), not Pt1. Otherwise the distance becomes a
        ' fraction of the length, so 3 on a line of length 10 is the point at 0.3; negative
        ' distances or distances beyond the length extend past the ends.
        If TotalL > 0 Then
            Dim aFrac As Double = inL1 / TotalL
            GetPointAtDistanceFromP1 = New sPoint2D(Pt1.X + (Pt2.X - Pt1.X) * aFrac, Pt1.Y + (Pt2.Y - Pt1.Y) * aFrac)
        Else
            GetPointAtDistanceFromP1 = New sPoint2D(0, 0)
        End If

    End Function

    ''' <summary>
    ''' Gives inNPoints interior points in slots 1..n at fractions i / (n + 1), leaving out Pt1 and
    ''' Pt2; for example, 3 points fall at 0.25, 0.5 and 0.75.
    ''' </summary>
    Public Function GetPointsAlongLength(ByVal inNPoints As Integer, Optional ByVal inOmitCorners As Boolean = False) As sPoints2D

        Dim TotalL As Double = Length()
        Dim NPt As Integer = inNPoints
        GetPointsAlongLength = New sPoints2D(NPt)

        Dim st As Integer
        If inOmitCorners Then st = 0 Else st = 2

        Dim DelFrac As Double = 1 / (NPt + 1)
        For ipt As Integer = 1 To NPt
            GetPointsAlongLength.Points(ipt) = GetPointAtXFraction(DelFrac * ipt)

        Next

    End Function

    Public Function GetPointsAlongLength(ByVal inDivL As Double, Optional ByVal inOmitCorners As Boolean = False) As sPoints2D


        GetPointsAlongLength = New sPoints2D(0)

        ' CInt rounds to the nearest whole number of parts, at least one. If the spacing this
        ' gives is still wider than inDivL, one more part is added, so the final spacing never
        ' exceeds inDivL. Example: length 10 and inDivL 3 give CInt(3.33) = 3 and spacing 3.33 >
        ' 3, so there are 4 parts at spacing 2.5.
        Dim NPt As Integer = CInt(Me.Length() / inDivL)
        If NPt < 1 Then NPt = 1
        Dim ADL As Double = Me.Length / NPt

        If ADL > inDivL Then NPt += 1

        ' Without the ends, there are NPt - 1 interior points. When NPt is 1 (say length 2 and
        ' inDivL 3), the empty sPoints2D(0) made above is returned.
        If inOmitCorners Then
            If NPt > 1 Then
                Dim PtIdx As Integer = NPt - 1
                GetPointsAlongLength = New sPoints2D(PtIdx)
                Dim DelFrac As Double = 1 / NPt
                For ipt As Integer = 1 To PtIdx
                    GetPointsAlongLength.Points(ipt) = GetPointAtXFraction(DelFrac * ipt)
                Next
            End If

        Else
            ' With the ends, slot 1 holds Pt1, slots 2..NPt hold the interior points and the last
            ' slot holds Pt2; the length-10 example gives Pt1, 2.5, 5, 7.5 and Pt2.
            Dim PtIdx As Integer = NPt + 1
            GetPointsAlongLength = New sPoints2D(PtIdx)
            GetPointsAlongLength.Points(1) = Pt1

            If NPt > 1 Then
                Dim DelFrac As Double = 1 / NPt
                For ipt As Integer = 1 To NPt - 1
                    GetPointsAlongLength.Points(ipt + 1) = GetPointAtXFraction(DelFrac * ipt)
                Next
            End If

            GetPointsAlongLength.Points(PtIdx) = Pt2

        End If


    End Function

    Public Function GetCurveExpandedPLine() As sPolyLine2D

        GetCurveExpandedPLine = New sPolyLine2D(0)

        If Me.HasCurve Then


        End If

    End Function

    ''' <summary>
    ''' Builds the point (inFraction * Length, inDist) in the line's own frame, then maps it back to
    ''' the model. Positive inDist lies on the side CheckPointStatus calls LeftOfRay. For (0,
    ''' 0)-(10, 0), fraction 0.5 and distance 2 give (5, 2).
    ''' </summary>
    Public Function GetNomalPoint(ByVal inFraction As Double, ByVal inDist As Double) As sPoint2D

        'Property: Returns a point in the given distance along normal to the control point


        Dim aPt As New sPoint2D(inFraction * Length, inDist)

        Dim NomAng As Double = AngleDeg()

        aPt.Rotate(-NomAng)
        aPt.Move(Pt1.X, Pt1.Y)

        GetNomalPoint = aPt

    End Function


    ''' <summary>
    ''' inPt is passed by value, so moving and rotating it here leaves the caller's point alone. In
    ''' the line's frame its Y is dropped, which gives the foot of the perpendicular on the infinite
    ''' line, not clamped to the segment. For (0, 0)-(10, 0), the point (3, 4) gives (3, 0) and (15,
    ''' 1) gives (15, 0).
    ''' </summary>
    Public Function GetNormalProjectionPoint(ByVal inPt As sPoint2D) As sPoint2D

        'Property: Returns a point in given normal to the line

        Dim NomAng As Double = AngleDeg()

        inPt.Move(-Pt1.X, -Pt1.Y)

        inPt.Rotate(NomAng)


        Dim aPt As New sPoint2D(inPt.X, 0)

        aPt.Rotate(-NomAng)
        aPt.Move(Pt1.X, Pt1.Y)

        GetNormalProjectionPoint = aPt

    End Function


    ''' <summary>
    ''' Gives "x1,y1,x2,y2," with a trailing comma, each value formatted by cApp.DblToStr.
    ''' </summary>
    Public ReadOnly Property PointCordList() As String
        Get
            Dim aStr As String = ""
            aStr &= cApp.DblToStr(Pt1.X) & "," & cApp.DblToStr(Pt1.Y) & ","
            aStr &= cApp.DblToStr(Pt2.X) & "," & cApp.DblToStr(Pt2.Y) & ","

            Return aStr

        End Get
    End Property

    Public Function LowerX() As Double
        Return Min(Pt1.X, Pt2.X)
    End Function

    Public Function HigherX() As Double
        Return Max(Pt1.X, Pt2.X)
    End Function

    Public Function LowerY() As Double
        Return Min(Pt1.Y, Pt2.Y)
    End Function

    Public Function HigherY() As Double
        Return Max(Pt1.Y, Pt2.Y)
    End Function


    Public Function AngleDeg() As Double
        Return RadToDeg(AngleRad())
    End Function

    Public Function AngleRad() As Double
        Return CalculateAngle2D(Pt2.X - Pt1.X, Pt2.Y - Pt1.Y)
    End Function

    Public Function Slope() As Double
        Dim dy, dx As Double
        dy = Pt2.Y - Pt1.Y
        dx = Pt2.X - Pt1.X
        ' A run within ten times the merge tolerance counts as vertical and returns the fixed
        ' value 100000 whatever the sign of dy, which avoids dividing by zero.
        If Abs(dx) <= cApp.Tol.PointMerge * 10 Then Return 100000

        Return dy / dx
    End Function

    Public Sub Reverse()
        Dim apt As sPoint2D
        apt = Pt2
        Pt2 = Pt1
        Pt1 = apt
    End Sub

    ''' <summary>
    ''' Adds 180 to the difference of the two direction angles and wraps the result once by 360.
    ''' Example: this line at 0 degrees and the other at 90 give 270; the other way round gives 90.
    ''' </summary>
    Public Function AngleToLineCCW(ByVal inLin As sLine2D) As Double
        'Returns the angle to this line from another line
        'Returned angle is always in the CCW direction

        Dim Ang1 As Double = Me.AngleDeg()
        Dim Ang2 As Double = inLin.AngleDeg()

        Dim AngBet As Double = Ang2 - Ang1 + 180
        If AngBet < 0 Then AngBet += 360
        If AngBet > 360 Then AngBet -= 360
        Return AngBet

    End Function

    ''' <summary>
    ''' The difference is wrapped once into positive values, and 180 is taken off anything above
    ''' 180. Example: this line at 0 and the other at 270 give 90, and the other at 90 also gives
    ''' 90.
    ''' </summary>
    Public Function AngleToLineDeflected(ByVal inLin As sLine2D) As Double
        'Returns the angle to this line from another line
        'Returned angle is always within 180 degrees

        Dim Ang1 As Double = Me.AngleDeg()
        Dim Ang2 As Double = inLin.AngleDeg()

        Dim AngBet As Double = Ang2 - Ang1
        If AngBet < 0 Then AngBet += 360
        If AngBet > 180 Then AngBet -= 180
        Return AngBet

    End Function

    Public Function Length() As Double
        Length = Sqrt((Pt2.X - Pt1.X) ^ 2 + (Pt2.Y - Pt1.Y) ^ 2)
    End Function

    ''' <summary>
    ''' Treats the line as infinite, so inY may lie beyond the ends; inY is read and never changed.
    ''' A near-horizontal line has no single answer, so Pt1.X is returned. For (0, 0)-(4, 8), Y = 2
    ''' gives X = 1.
    ''' </summary>
    Public Function GetXForY(ByRef inY As Double) As Double

        'This function returns the X value for the supplied Y by assuming
        ' that the line segment added into infinity

        Dim dy, dx As Double
        dy = Pt2.Y - Pt1.Y
        dx = Pt2.X - Pt1.X
        If Abs(dy) <= cApp.Tol.PointMerge Then
            GetXForY = Pt1.X
        Else
            GetXForY = Pt1.X + (dx / dy * (inY - Pt1.Y))

        End If

    End Function

    Public Function GetDx() As Double
        Return Pt2.X - Pt1.X
    End Function

    Public Function GetDy() As Double
        Return Pt2.Y - Pt1.Y
    End Function

    Public Function IsAlongX() As Boolean
        'PROPERTY: tells if the line is horizontal
        If cApp.IsEqual(Pt1.Y, Pt2.Y) Then Return True Else Return False
    End Function

    ''' <summary>
    ''' True whenever dx is positive. When dx is within tolerance of zero, the line counts as
    ''' positive only if it runs upward or has no Y change: (0, 0)-(0, 5) gives True and (0, 0)-(0,
    ''' -5) gives False.
    ''' </summary>
    Public Function IsAlongPositiveX() As Boolean
        'PROPERTY: tells if the line is horizontal
        If (Pt2.X - Pt1.X) > 0 Then Return True
        If Abs(Pt2.X - Pt1.X) < cApp.Tol.PointMerge Then
            If Pt2.Y - Pt1.Y >= 0 Then Return True Else Return False
        Else
            Return False
        End If
    End Function

    Public Function IsAlongY() As Boolean
        'PROPERTY: tells if the line is vertical
        If cApp.IsEqual(Pt1.X, Pt2.X) Then Return True Else Return False
    End Function

    Public Function IsSameAsLine(ByVal inLin As sLine2D, ByVal inTol As Double) As Boolean
        'FUNCTION: Checks if the line is same as given line

        'Check for the TOLERANCE
        Dim aPt As sPoint2D
        Dim Tol As Double
        Tol = inTol

        ' Either endpoint order counts as a match, so a reversed copy of the same segment is still
        ' the same line; point equality is whatever sPoint2D.CheckOnPoint decides.
        If Pt1.CheckOnPoint(inLin.Pt1) Then
            If Pt2.CheckOnPoint(inLin.Pt2) Then Return True Else Return False
        ElseIf Pt1.CheckOnPoint(inLin.Pt2) Then
            If Pt2.CheckOnPoint(inLin.Pt1) Then Return True Else Return False
        Else
            Return False
        End If

    End Function

    Public Function IsParallelToLine(ByVal inLin As sLine2D, ByVal inTol As Double) As Boolean
        'Check for the TOLERANCE

        Dim aPt(0) As sPoint2D
        ' The answer comes wholly from the segment test's Parallel result; the intersection buffer
        ' is thrown away.
        If mVectors.SegmentIntersection2D(Me, inLin, aPt) = LineLineChecks.Parallel Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function IsNormalToLine(ByVal inLin As sLine2D, ByVal inTol As Double) As Boolean

    End Function

    Public Function IsSameRayAsLine(ByVal inLin As sLine2D) As Boolean

        Dim aPt As New sPoint2D
        ' True only when the ray test reports the two lines as lying on the same ray.
        If mVectors.RayIntersection2D(Me, inLin, aPt) = LineLineChecks.SameRay Then
            Return True
        Else
            Return False
        End If


    End Function

    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntity2D.Rotate

        Pt1.Rotate(inCx, inCy)
        Pt2.Rotate(inCx, inCy)
        ' The curve follows only when it has a type; both endpoints always turn about (inCx,
        ' inCy).
        If Me.CurveSegment.CurveType <> CurveTypes.None Then
            Me.CurveSegment.Rotate(inCx, inCy)
        End If
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

        Pt1.Rotate(inAngle)
        Pt2.Rotate(inAngle)
        If Me.CurveSegment.CurveType <> CurveTypes.None Then
            Me.CurveSegment.Rotate(inAngle)
        End If
    End Sub

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        'ROUTINE: Moves the line
        Pt1.Move(inDx, inDy)
        Pt2.Move(inDx, inDy)
        If Me.CurveSegment.CurveType <> CurveTypes.None Then
            Me.CurveSegment.Move(inDx, inDy)
        End If

    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        'Scales the line
        Pt1.Scale(inDx, inDy)
        Pt2.Scale(inDx, inDy)
        If Me.CurveSegment.CurveType <> CurveTypes.None Then
            Me.CurveSegment.Scale(inDx, inDy)
        End If

    End Sub


    Public Function ToVector() As Vector2
        ' Direction vector Pt2 - Pt1 as a DirectX Vector2, whose components are Single, so values
        ' taken from it carry single precision.
        Return Vector2.Subtract(Me.Pt2.ToVector2, Me.Pt1.ToVector2)
    End Function

    Public Overrides Function ToString() As String

        ToString = " X1 = " & cApp.DblToStr(Pt1.X) & "  Y1 = " & cApp.DblToStr(Pt1.Y) & "   X2 = " & cApp.DblToStr(Pt2.X) & "  Y2 = " & cApp.DblToStr(Pt2.Y)
    End Function

    ''' <summary>
    ''' inDx1 acts at the Pt1 end and inDx2 at the Pt2 end; positive values extend and negative
    ''' values shrink. Example: length 10, absolute 2 and 3 gives length 15, and relative 0.1 and
    ''' 0.2 gives 13. Gives True, or False for a line of no length, which is left as it is.
    ''' </summary>
    Public Function ExpandShrink(ByVal inDx1 As Double, ByVal inDx2 As Double, Optional ByVal isRelative As Boolean = False) As Boolean
        'Expands a line based on the values specified
        'If isRelative is sent as TRUE then the indx value is treated as ratio
        'otherwise the dx is the actual change in length


        Dim curLen As Double = Length()
        ' Exit Function here leaves the result at its default False and the points untouched.
        If curLen < cApp.Tol.PointMerge Then Exit Function

        ' The direction is captured before either end moves, so Pt2 is shifted by the original
        ' vector even after Pt1 has changed.
        Dim dx As Double = Pt2.X - Pt1.X
        Dim dy As Double = Pt2.Y - Pt1.Y

        If isRelative Then
            Pt1.X = Pt1.X - dx * inDx1
            Pt1.Y = Pt1.Y - dy * inDx1
            Pt2.X = Pt2.X + dx * inDx2
            Pt2.Y = Pt2.Y + dy * inDx2
        Else
            ' Dividing by the length turns the vector into a unit direction, so inDx1 and inDx2
            ' are distances in model units.
            Pt1.X = Pt1.X - dx * (inDx1 / curLen)
            Pt1.Y = Pt1.Y - dy * (inDx1 / curLen)
            Pt2.X = Pt2.X + dx * (inDx2 / curLen)
            Pt2.Y = Pt2.Y + dy * (inDx2 / curLen)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Keeps every other field through Duplicate and moves the copy so its Pt1 sits on inPt1 with
    ''' the same direction and length. For (0, 0)-(10, 0) and inPt1 (0, 2), the result is (0,
    ''' 2)-(10, 2).
    ''' </summary>
    Public Function GetOffsetLine(ByRef inPt1 As sPoint2D) As sLine2D

        GetOffsetLine = Me.Duplicate

        Dim aVec As Vector2 = Me.ToVector
        GetOffsetLine.Pt1 = inPt1
        GetOffsetLine.Pt2.X = inPt1.X + aVec.X
        GetOffsetLine.Pt2.Y = inPt1.Y + aVec.Y


    End Function

    ''' <summary>
    ''' A copy of this line moved square to itself by inDist, to the left of Pt1 to Pt2 when
    ''' positive (the side GetNomalPoint takes).
    ''' </summary>
    Public Function GetOffsetLine(ByVal inDist As Double) As sLine2D
        Return GetOffsetLine(GetNomalPoint(0, inDist))
    End Function

    ''' <summary>
    ''' Classifies the line against the horizontal level inY. outLower and outUpper are filled only
    ''' when the line crosses the level. When one end is on the level and the other is off it, no
    ''' case matches, so the enum's zero value is returned and the outputs are left unchanged.
    ''' </summary>
    Public Function SplitByYOffset(ByVal inY As Double, ByRef outLower As sLine2D, ByRef outUpper As sLine2D) As LineOffsetChecks

        ' This function checks the line for the offset level provided against the line

        If cApp.IsLess(Pt1.Y, inY) And cApp.IsLess(Pt2.Y, inY) Then
            Return LineOffsetChecks.FullyBelow
        End If

        If cApp.IsGreater(Pt1.Y, inY) And cApp.IsGreater(Pt2.Y, inY) Then
            Return LineOffsetChecks.FullyAbove
        End If

        If cApp.IsEqual(Pt1.Y, inY) And cApp.IsEqual(Pt2.Y, inY, 0) Then
            Return LineOffsetChecks.OnLevel
        End If

        If (cApp.IsLess(Pt1.Y, inY) And cApp.IsGreater(Pt2.Y, inY)) Or (cApp.IsLess(Pt2.Y, inY) And cApp.IsGreater(Pt1.Y, inY)) Then
            outUpper = Me.Duplicate
            outLower = Me.Duplicate
            ' The piece above the level keeps the higher end, and the cut point is shared by both
            ' pieces. Example: (0, 0)-(4, 8) at Y 4 gives outUpper (2, 4)-(4, 8) and outLower (0,
            ' 0)-(2, 4).
            If cApp.IsLess(Pt1.Y, inY) And cApp.IsGreater(Pt2.Y, inY) Then
                outUpper.Pt1.Y = inY
                outUpper.Pt1.X = Me.GetXForY(inY)
                outLower.Pt2 = outUpper.Pt1
            Else
                outUpper.Pt2.Y = inY
                outUpper.Pt2.X = Me.GetXForY(inY)
                outLower.Pt1 = outUpper.Pt2

            End If
            Return LineOffsetChecks.Intersect

        End If

    End Function


    Public Function ExtendToMeet(ByVal inLine As sLine2D) As FunctionResponse
        'PROPERTY: Extends the line to meets the supplied line segment

        ExtendToMeet = FunctionResponse.NotOK
        ' The merge tolerance is multiplied by 10 for the ray test. ReSetPointMerge sits after the
        ' Try block, so it also runs when an exception is caught; in that case the result stays
        ' NotOK.
        cApp.Tol.SetPointMerge(cApp.Tol.PointMerge * 10)
        Try

            Dim itsPt As New sPoint2D
            If mVectors.RayIntersection2D(Me, inLine, itsPt) = LineLineChecks.Intersect Then
                ' The end nearer the ray crossing moves onto it, so the line can shorten as well
                ' as lengthen. With (0, 0)-(5, 0), a crossing at (8, 0) gives (0, 0)-(8, 0), and
                ' one at (3, 0) gives (0, 0)-(3, 0).
                If itsPt.DistanceFromPoint(Pt1) < itsPt.DistanceFromPoint(Pt2) Then
                    Pt1 = itsPt
                Else
                    Pt2 = itsPt
                End If

                ExtendToMeet = FunctionResponse.OK
            Else
                'NOT extended, return error
                ExtendToMeet = FunctionResponse.NotOK
            End If

        Catch ex As Exception

        End Try
        cApp.Tol.ReSetPointMerge()

    End Function

    Public Function DivideInEqualParts(ByVal inNParts As Integer) As sLine2D()
        'PROPERTY: divides the line into N parts (equal) where N is sent

        Dim bVec As Vector2 = Me.ToVector

        ' Results are in slots 1..inNParts, and slot 0 stays a default line. Each piece is a fresh
        ' structure with only its points set, so Alive, DrawProps and the curve keep their
        ' defaults. Two parts of (0, 0)-(10, 0) give (0, 0)-(5, 0) and (5, 0)-(10, 0).
        Dim aLines(inNParts) As sLine2D
        For ip As Integer = 1 To inNParts
            aLines(ip).Pt1.X = Pt1.X + bVec.X * ((ip - 1) / inNParts)
            aLines(ip).Pt1.Y = Pt1.Y + bVec.Y * ((ip - 1) / inNParts)
            aLines(ip).Pt2.X = Pt1.X + bVec.X * (ip / inNParts)
            aLines(ip).Pt2.Y = Pt1.Y + bVec.Y * (ip / inNParts)
        Next

        Return aLines

    End Function

    Public Function DevideByLines(ByVal inLins As sLines2D) As sLines2D
        'PROPERTY: Divde the current line by all lines in the collection

        DevideByLines = New sLines2D

        Dim aLins As Integer = inLins.Count

        ' When there are cutting lines, a one-line collection holding a copy of this line is split
        ' in place by sLines2D.DevideForLineIntersections and returned. Otherwise the result is
        ' just the copy.
        If aLins > 0 Then
            Dim outLins As New sLines2D
            outLins.Add(Me.Duplicate)
            outLins.DevideForLineIntersections(inLins, False)
            Return outLins

        Else
            DevideByLines.Add(Me.Duplicate)
        End If



    End Function

    ''' <summary>
    ''' With isCW the ends are swapped if needed so that Pt2.X &gt;= Pt1.X; otherwise so that Pt2.Y
    ''' &gt;= Pt1.Y. isCW is ByRef but never written. Example: (5, 0)-(1, 3) becomes (1, 3)-(5, 0)
    ''' with isCW, and is left as it is without it.
    ''' </summary>
    Public Sub SetLineDirection(Optional ByRef isCW As Boolean = True)

        'This function sets the line direction based on the current configuration
        'of the points. If it is Clockwise (CW) then the X coordinate if Pt2
        '     is greater than X of Pt1. If it CCW then the Y of Pt2 must be
        '     greater than Y of Pt1

        Dim aPt As sPoint2D

        If isCW Then
            If (Pt2.X - Pt1.X) < 0 Then
                aPt = Pt1
                Pt1 = Pt2
                Pt2 = aPt
            End If
        Else
            If (Pt2.Y - Pt1.Y) < 0 Then
                aPt = Pt1
                Pt1 = Pt2
                Pt2 = aPt
            End If
        End If

    End Sub

    Public Sub SetLineDirection(ByVal inPt As sPoint2D, Optional ByRef isCW As Boolean = True)

        'This function sets the line direction and also reverses its direction if
        'the point sent by the user is to the left of the line

        Dim aPt As sPoint2D
        Dim BRev As Boolean

        ' inPt goes into the line's frame, where a negative Y is the side CheckPointStatus calls
        ' RightOfRay. With isCW, a negative Y reverses the line, so afterwards the point lies on
        ' the LeftOfRay side or on the line; with isCW False, a positive Y reverses it and the
        ' point ends on the right side.
        aPt = inPt
        aPt.Move(-Pt1.X, -Pt1.Y)
        aPt.Rotate(Me.AngleDeg)

        If isCW Then
            If aPt.Y < 0 Then BRev = True
        Else
            If aPt.Y > 0 Then BRev = True
        End If

        If BRev Then
            aPt = Pt1
            Pt1 = Pt2
            Pt2 = aPt

        End If

    End Sub

    Public Function IsPointOnLine(ByVal inPt As sPoint2D, ByVal inTol As Double) As Boolean
        'PROPERTY: Checks if the point is along the line within the tolerance given


        Dim dist As Double = mVectors.PointDistFromLineSegment2D(inPt, Pt1, Pt2)

        If dist <= inTol Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function IsValid() As Boolean

        If Pt1.IsValid And Pt2.IsValid Then
            ' Length is compared with zero exactly, with no tolerance, so a very short but
            ' non-zero line still counts as valid.
            If Length() > 0 Then
                Return True
            Else
                Return False

            End If
        Else
            Return False
        End If


    End Function

    Public Function CheckPointStatus(ByVal inPt As sPoint2D) As PointLineChecks
        'FUNCTION: checks for the location of the supplied point


        'Check if the point is on the point
        If inPt.DistanceFromPoint(Pt1) <= cApp.Tol.PointMerge Then Return PointLineChecks.OnPt1
        If inPt.DistanceFromPoint(Pt2) <= cApp.Tol.PointMerge Then Return PointLineChecks.OnPt2

        ' Check for the point being on the line
        Dim dist As Double = mVectors.PointDistFromLineSegment2D(inPt, Pt1, Pt2)
        If dist <= cApp.Tol.PointMerge Then Return PointLineChecks.OnLine

        ' Line is supposed to be going from left to right 
        Dim aPt As sPoint2D = inPt
        aPt.Move(-Pt1.X, -Pt1.Y)
        ' For (0, 0)-(10, 0), (15, 0) gives OnRay, (5, 3) gives LeftOfRay and (5, -3) gives
        ' RightOfRay.
        aPt.Rotate(Me.AngleDeg)

        ' based on the final coordinate 
        If Abs(aPt.Y) <= cApp.Tol.PointMerge Then Return PointLineChecks.OnRay

        If aPt.Y < 0 Then Return PointLineChecks.RightOfRay Else Return PointLineChecks.LeftOfRay

    End Function

    Public Overloads Function CheckIntersectionWithLine(ByVal inLin As sLine2D, ByRef outPt() As sPoint2D) As LineLineChecks
        Return mVectors.SegmentIntersection2D(Me, inLin, outPt)
    End Function

    Public Overloads Function CheckIntersectionWithLine(ByVal inLin As sLine2D) As LineLineChecks
        ' One-slot buffer that SegmentIntersection2D fills; only the classification is returned.
        Dim apt(0) As sPoint2D
        Return mVectors.SegmentIntersection2D(Me, inLin, apt)
    End Function

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

        Dim aPt As New sPoint2D With {.X = inX, .Y = inY}

        Dim Dist As Double = mVectors.PointDistFromLineSegment2D(aPt, Pt1, Pt2)

        ' The pick distance is measured to the segment in model units against the MousePickModel
        ' tolerance.
        If Dist <= cApp.Tol.MousePickModel Then
            Selected = True
            SelectAtPoint = True
        Else
            Selected = False
            SelectAtPoint = False
        End If

    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        'PROPERTY: updates the limits for the x, y, ar z
        Pt1.UpdateBounds(inBound)
        Pt2.UpdateBounds(inBound)
    End Sub

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D

        If DrawProps.Visible Then
            If Alive Then

                ' The curve draws itself with this line's properties and Hidden flag, and the
                ' straight segment is skipped.
                If HasCurve = True Then
                    CurveSegment.Draw2D(inPaper, inViewer, Me.DrawProps, Me.Hidden)
                    Exit Function
                End If

                Dim LineLength As Single

                ' Both ends are projected to device coordinates first, so the length given to
                ' GetPen is the on-screen length, not the model length.
                Dim p1F As PointF = inViewer.ProjectedToDevice(Pt1)
                Dim p2F As PointF = inViewer.ProjectedToDevice(Pt2)
                'find the length of line

                LineLength = Math.Sqrt((p2F.X - p1F.X) ^ 2 + (p2F.Y - p1F.Y) ^ 2)

                Dim aPen As Pen

                aPen = DrawProps.GetPen(Me.Hidden, LineLength)
                inPaper.DrawLine(aPen, p1F, p2F)
                ' The pen is made for this one draw call and disposed right after it.
                aPen.Dispose()

            End If
        End If


    End Function

    Public Sub DrawDirectionArrow(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI)

        Dim aEnd As New sArrowHead(ArrowHeadTypes.Triangle)
        Dim aPen As Pen = DrawProps.GetPen
        Dim aBrush As Brush = DrawProps.GetBrush
        aEnd.ScaleX = 1.5
        aEnd.ScaleY = 1.5
        ' The arrow sits three quarters of the way from Pt1, scaled by 1.5 in both directions, and
        ' is turned by -AngleDeg, the same sign used to map from the line's frame back to the
        ' model.
        aEnd.Draw2D(inPaper, inViewer, GetPointAtXFraction(0.75), False, -AngleDeg, DrawProps.LineColor, aPen, aBrush)

    End Sub

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML

        If XMLTag = "" Then XMLTag = "Line2D"
        With inFile
            ' Element order matches what ReadFromXML accepts. IDName, Hidden, HasCurve with its
            ' curve, and Tag are written only when set, and the drawing properties are written
            ' only when DispTag is empty.
            .WriteNodeStart(XMLTag, inTabs)

            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteAttributeLine("Pt1", inTabs + 1, New String() {"X", cApp.DblToStr(Pt1.X), "Y", cApp.DblToStr(Pt1.Y)})
            .WriteAttributeLine("Pt2", inTabs + 1, New String() {"X", cApp.DblToStr(Pt2.X), "Y", cApp.DblToStr(Pt2.Y)})

            If Hidden Then .WriteValueLine("Hidden", Hidden.ToString, inTabs + 1)
            If HasCurve Then
                .WriteValueLine("HasCurve", HasCurve.ToString, inTabs + 1)
                CurveSegment.WriteToXML(inFile, inTabs + 1, "CurveSegment")

            End If
            If DispTag <> "" Then
                .WriteValueLine("DispTag", DispTag, inTabs + 1)
            Else
                DrawProps.WriteToXML(inFile, inTabs + 1)

            End If
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)

            .WriteNodeEnd(XMLTag, inTabs)

        End With

    End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes, up to inEndTag.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim aList() As String
        ' Alive is set before reading, so any line read from file is drawable.
        Alive = True
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            ' Lines are read until inEndTag or end of file. Tags not listed are passed over, and a
            ' missing X or Y attribute reads as 0. CurveSegment reads up to its own
            ' "/CurveSegment" end tag before the loop goes on.
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "Pt1"
                    aList = inFile.AttributesPairString(",")
                    Pt1.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    Pt1.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "Pt2"
                    aList = inFile.AttributesPairString(",")
                    Pt2.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    Pt2.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "Hidden" : Hidden = inFile.ValBool
                Case "HasCurve" : HasCurve = inFile.ValBool
                Case "CurveSegment" : CurveSegment.ReadFromXML(inFile, "/CurveSegment")
                Case "DispTag" : DispTag = inFile.ValString
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                Case "Tag" : Tag = inFile.ValString
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Cuts the line at the given points (1-based; those off the line or on its ends are passed
    ''' over) and returns the pieces from Pt1 to Pt2 in slots 1..n, each a copy of this line.
    ''' </summary>
    Public Function DivideByPointsOnLine(ByVal inPts() As sPoint2D) As sLine2D()
        ' Distances from Pt1 are kept 1-based in slots 1..aN. Only points on the segment that lie
        ' strictly inside it by more than the merge tolerance are kept.
        Dim aDists(0) As Double
        Dim aN As Integer = 0
        Dim aLen As Double = Length()
        If inPts IsNot Nothing Then
            For i As Integer = 1 To inPts.GetUpperBound(0)
                If IsPointOnLine(inPts(i), cApp.Tol.PointMerge) Then
                    Dim aD As Double = Pt1.DistanceFromPoint(inPts(i))
                    If aD > cApp.Tol.PointMerge And aD < aLen - cApp.Tol.PointMerge Then
                        aN += 1
                        ReDim Preserve aDists(aN)
                        aDists(aN) = aD
                    End If
                End If
            Next
        End If
        ' Sorts only slots 1..aN, so slot 0 stays out of the order.
        Array.Sort(aDists, 1, aN)
        ' The cuts from 0 (slot 0) to the length (slot aC), points within tolerance merged.
        Dim aCuts(0) As Double
        Dim aC As Integer = 0
        For i As Integer = 1 To aN
            ' Each distance is compared with the last kept cut, starting from 0 in slot 0, so
            ' points within tolerance of one another give one cut. Example: length 10 with points
            ' at 3, 3.0000001 and 7 gives cuts 0, 3, 7 and 10, which makes three pieces.
            If aDists(i) - aCuts(aC) > cApp.Tol.PointMerge Then
                aC += 1
                ReDim Preserve aCuts(aC)
                aCuts(aC) = aDists(i)
            End If
        Next
        aC += 1
        ReDim Preserve aCuts(aC)
        aCuts(aC) = aLen

        Dim aLines(aC) As sLine2D
        For i As Integer = 1 To aC
            ' Every piece is a copy carrying this line's properties. The first piece keeps the
            ' exact Pt1 and the last keeps the exact Pt2, and only the inner cut points are
            ' recomputed from distances.
            aLines(i) = Me.Duplicate
            If i > 1 Then aLines(i).Pt1 = GetPointAtDistanceFromP1(aCuts(i - 1))
            If i < aC Then aLines(i).Pt2 = GetPointAtDistanceFromP1(aCuts(i))
        Next
        Return aLines
    End Function

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            DisplayTag = DispTag
        End Get
        Set(ByVal Value As String)
            DispTag = Value
        End Set
    End Property


    Public Property DrawProperties As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            DrawProperties = Me.DrawProps
        End Get
        Set(value As sDrawProperties)
            DrawProps = value
        End Set
    End Property

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

        GetBounds = New sBounds2D


    End Function

    Public Function ReadFromGraphicFile(inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    Public Sub ScaleToFitInRectangle(inRect As sRectangle2D, inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectInRectangle(inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    Public Property TextProperties As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            ' A new default sTextProperties is returned on each read, and values set are not
            ' stored.
            Return New sTextProperties
        End Get
        Set(value As sTextProperties)

        End Set
    End Property

    Public Function WriteToGraphicFile(inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile

        ' The writer receives the whole line, and the function result is left at its default.
        inGRF.WriteLine2D(Me)

    End Function

    Public Sub Clip(inBounds As sBounds2D, inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(inPg As sPolygon2D, inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(inRect As sRectangle2D, inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        'This routine compares the supplied opbject with the current entity

        Dim Lin1 As New sLine2D
        Dim Tol As Double

        Dim aRes As ObjectCompareResults = ObjectCompareResults.None
        Try
            ' An object that is not an sLine2D makes the cast throw, and the Catch then leaves the
            ' result at None.
            Lin1 = CType(obj, sLine2D)

            'Check for the TOLERANCE
            Tol = cApp.Tol.PointMerge

            ' And binds tighter than Or, so this reads as (Pt1 on Pt1 and Pt2 on Pt2) or (Pt1 on
            ' Pt2 and Pt2 on Pt1). A reversed line therefore also gives PartailMatch, and every
            ' other case gives None.
            If (Me.Pt1.DistanceFromPoint(Lin1.Pt1) <= Tol) And (Me.Pt2.DistanceFromPoint(Lin1.Pt2) <= Tol) Or
               (Me.Pt1.DistanceFromPoint(Lin1.Pt2) <= Tol) And (Me.Pt2.DistanceFromPoint(Lin1.Pt1) <= Tol) Then
                aRes = ObjectCompareResults.PartailMatch
                Exit Try
            End If
        Catch ex As Exception

            Exit Try
        End Try

        Return aRes

    End Function

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        ' The entity type comes from the GrEntityTypes enum name, not from XMLTag.
        Return GrEntityTypes.sLine2D.ToString
    End Function

    Public Property IsAlive As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(value As Boolean)
            Alive = value
        End Set
    End Property

    Public Sub FlipAboutAxis(inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

        Select Case inAxis
            Case FlipAxisTypes.GlobalX, FlipAxisTypes.GlobalY

                ' Global axes flip each endpoint in place through sPoint2D.FlipAboutAxis.
                Pt1.FlipAboutAxis(inAxis)
                Pt2.FlipAboutAxis(inAxis)

            Case FlipAxisTypes.LocalX, FlipAxisTypes.LocalY
                ' For local axes, the line is moved so the middle of its endpoint bounds sits at
                ' the origin, flipped there and moved back, so it flips about its own centre.
                Dim aBnd As New sBounds2D(0)
                Me.UpdateBounds(aBnd)
                Me.Move(-aBnd.MidX, -aBnd.MidY)

                Pt1.FlipAboutAxis(inAxis)
                Pt2.FlipAboutAxis(inAxis)
                Me.Move(aBnd.MidX, aBnd.MidY)

        End Select


    End Sub

    Public Sub FlipAboutLine(inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

        ' Each endpoint is mirrored on its own by sPoint2D.FlipAboutLine.
        Pt1.FlipAboutLine(inLine)
        Pt2.FlipAboutLine(inLine)

    End Sub

    ''' <summary>
    ''' Private, so Tag is reached only through the iGraphicEntity2D interface; it is saved and read
    ''' as the "Tag" element.
    ''' </summary>
    Private Property iGraphicEntity2D_Tag As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(value As String)
            Tag = value
        End Set
    End Property

    Property Edited As Boolean Implements iGraphicEntity2D.Edited

    Public Sub CopyCurrentToPrevious(inDx As Double, inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub

    Public Property ArrowEnd As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            ' This line has no arrow heads: both arrow properties read as Nothing and ignore
            ' values set.
            Return Nothing
        End Get
        Set(value As sArrowHead)

        End Set
    End Property

    Public Property ArrowStart As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return Nothing
        End Get
        Set(value As sArrowHead)

        End Set
    End Property
End Structure
