' A path stored as a 1-based array of CL points with slot 0 unused, built from straight segments
' and circular arcs in the XY plane whose point spacing comes from mMeshing. The Make methods
' replace the points. The Add methods build a segment in a temporary path and append it through
' AddPath, which drops the repeated joint point, so each segment must start where the path
' currently ends. MakeFilletXY chains a straight leg, a rounding arc and a second leg, and
' MakeFilletFrom3Points feeds it two lengths and an angle measured from three points. Move shifts
' the points in place, and Reverse rebuilds the array in the opposite order.
Partial Public Structure sGMCLPath
    '****************************************************************************
    'sGMCLPath
    '
    'History:
    '   09/10/01: INITIAL
    '
    'Description:Holds pts, tangents, et. al. for 3D path
    '****************************************************************************
    Public nPoints As Long
    Public CLPoints() As sGMCLPoint
    Public StartVect As sGMPoint
    Public EndVect As sGMPoint
    Public Selected As Boolean
    Public Tag As String

    ''' <summary>
    ''' Creates slots 0 to nPoints. New(0) gives an empty path that still has an array, which
    ''' AddPath needs.
    ''' </summary>
    Public Sub New(ByVal nPoints As Integer)
        ReDim CLPoints(nPoints)
    End Sub

    ''' <summary>
    ''' The generated points are copied from index 1 up to their upper bound, matching the 1-based
    ''' layout. A zero-length line gives CLPoints(0), which is an empty path.
    ''' </summary>
    Public Sub MakeLinear(ByVal inP1 As sGMPoint, ByVal inP2 As sGMPoint, ByVal inNdiv As Integer)
        Dim RU() As Double
        Dim I As Integer
        Dim N As Integer
        Dim Length As Double
        Dim Line As sGMLine
        Dim Pts() As sGMPoint
        Line = New sGMLine(inP1, inP2, "")
        Length = Line.Length(CoordinateTypes.Model)
        If Length > 0 Then
            RU = mMeshing.GenerateRegularInterval(0, 1, inNdiv)
            Pts = mMeshing.PathFromLineUsingUnitInterval(Line, RU)
            N = UBound(Pts)
            ReDim CLPoints(N)
            For I = 1 To N
                CLPoints(I).Point = Pts(I)
            Next I
        Else
            ReDim CLPoints(0)
        End If
    End Sub

    Public Sub MakeLinearLMesh(ByVal inP1 As sGMPoint, ByVal inP2 As sGMPoint, ByVal inLMesh As Double)
        Dim RU() As Double
        Dim I As Integer
        Dim N As Integer
        Dim Length As Double
        Dim Line As sGMLine
        Dim Pts() As sGMPoint
        Dim nDiv As Integer
        Line = New sGMLine(inP1, inP2, "")
        Length = Line.Length(CoordinateTypes.Model)
        If Length > 0 Then
            ' Unlike MakeLinear, the number of divisions is derived from the line length and the
            ' target spacing inLMesh rather than passed in.
            nDiv = mMeshing.CalculateDivLForMeshSize(Length, inLMesh, 3, 1)
            RU = mMeshing.GenerateRegularInterval(0, 1, nDiv)
            Pts = mMeshing.PathFromLineUsingUnitInterval(Line, RU)
            N = UBound(Pts)
            ReDim CLPoints(N)
            For I = 1 To N
                CLPoints(I).Point = Pts(I)
            Next I
        Else
            ReDim CLPoints(0)
        End If
    End Sub

    Public Sub MakeArcXY(ByVal inR As Double, ByVal inT1 As Double, ByVal inT2 As Double, ByVal inNDiv As Integer)
        Dim Pts() As sGMPoint
        Dim I As Integer
        Dim N As Integer
        Pts = mMeshing.GenPathCircleArcXY(inR, inT1, inT2, inNDiv)
        N = UBound(Pts)
        ReDim CLPoints(N)
        For I = 1 To N
            CLPoints(I).Point = Pts(I)
        Next I
    End Sub

    Public Sub MakeArcXYLMesh(ByVal inR As Double, ByVal inT1 As Double, ByVal inT2 As Double, ByVal inLMesh As Double)
        Dim Pts() As sGMPoint
        Dim I As Integer
        Dim N As Integer
        Dim nDiv As Integer
        Dim DTR As Double
        ' Angles are in degrees. The arc length is the swept angle in radians times the radius,
        ' and it sets the division count: inR 10 over 90 degrees gives about 15.71.
        DTR = Math.Abs(cApp.DegToRadDouble(inT2 - inT1))
        nDiv = mMeshing.CalculateDivLForMeshSize(DTR * inR, inLMesh, 4, 1)
        Pts = mMeshing.GenPathCircleArcXY(inR, inT1, inT2, nDiv)
        N = UBound(Pts)
        ReDim CLPoints(N)
        For I = 1 To N
            CLPoints(I).Point = Pts(I)
        Next I
    End Sub

    ''' <summary>
    ''' Only the two leg lengths and the angle between the legs are taken from the points.
    ''' MakeFilletXY builds the fillet in a local XY frame that starts at the origin, not at inPt1.
    ''' </summary>
    Public Function MakeFilletFrom3Points(ByVal inOffsetA1 As Double, ByVal inOffsetA2 As Double, ByVal inPt1 As sGMPoint, ByVal inPt2 As sGMPoint, ByVal inPt3 As sGMPoint, ByVal inR As Double, ByVal inLMesh As Double) As FunctionResponse

        Dim OffsetA1 As Double
        Dim OffsetA2 As Double

        Dim Pt1 As sGMPoint, Pt2 As sGMPoint, Pt3 As sGMPoint
        Dim Line1 As sGMLine, Line2 As sGMLine
        Dim L1 As Double, L2 As Double
        Dim Midpt As sGMPoint
        Dim A As Double

        Dim CLPath As New sGMCLPath

        '*************************************************************************
        'sGMCLPath.MakeFilletFrom3Points
        '
        'History:
        '   02/16/2002: INITIAL
        '
        'Description:Initialize 3D CL Path for Fillet segment / 3 pts
        '
        '*************************************************************************

        'Line the lines
        Line1 = New sGMLine(inPt1, inPt2, "")
        Line2 = New sGMLine(inPt2, inPt3, "")

        L1 = mMeshing.LengthPt1Pt2(inPt1, inPt2)
        L2 = mMeshing.LengthPt1Pt2(inPt2, inPt3)

        'Angle
        A = mVectors.AngleBetweenLinesIn3D(Line1, Line2, False) * PI180
        ' After this step, A is what MakeFilletXY treats as the angle between the legs. Below 30
        ' the function returns NotOK without touching the path.
        A = 180 - A

        If A < 30 Then
            MakeFilletFrom3Points = FunctionResponse.NotOK
            Exit Function
        End If

        'Generate the path
        MakeFilletFrom3Points = MakeFilletXY(L1, L2, A, inR, inLMesh)

    End Function

    ''' <summary>
    ''' A path in the XY plane from the origin along +X for inL1 to a corner, then turning left
    ''' through 180 - inA degrees (inA is the angle between the two legs) for inL2, the corner
    ''' rounded to radius inR; meshed about inLMesh apart. NotOK, with the path unchanged, when the
    ''' rounding does not fit on the legs.
    ''' </summary>
    Public Function MakeFilletXY(ByVal inL1 As Double, ByVal inL2 As Double, ByVal inA As Double, ByVal inR As Double, ByVal inLMesh As Double) As FunctionResponse
        Dim dTurn As Double = 180 - inA
        ' dT is the tangent distance from the corner to where the arc meets each leg: inR times
        ' the tangent of half the turn. With legs 10 and 10, inA 90 and inR 2, the turn is 90
        ' degrees and dT is 2, so the arc runs from (8,0) to (10,2) and the path ends at (10,10).
        Dim dT As Double = inR * Math.Tan(cApp.DegToRadDouble(dTurn) / 2)
        If dT > inL1 Or dT > inL2 Or inR <= 0 Then Return FunctionResponse.NotOK
        Dim dDir As Double = cApp.DegToRadDouble(dTurn)
        Dim oStart As New sGMPoint(0, 0, 0)
        Dim oTan1 As New sGMPoint(inL1 - dT, 0, 0)
        Dim oTan2 As New sGMPoint(inL1 + dT * Math.Cos(dDir), dT * Math.Sin(dDir), 0)
        Dim oEnd As New sGMPoint(inL1 + inL2 * Math.Cos(dDir), inL2 * Math.Sin(dDir), 0)

        Me.MakeLinearLMesh(oStart, oTan1, inLMesh)
        ' When the rounding uses the whole first leg (dT equals inL1), the straight part is empty.
        ' The tangent point is seeded so the path still starts there.
        If CLPoints.GetUpperBound(0) = 0 Then ReDim CLPoints(1) : CLPoints(1).Point = oTan1
        ' An arc of radius inR about the origin that starts at -90 degrees begins at (0, -inR).
        ' Shifting it by (inL1 - dT, inR) puts its start on oTan1 and its centre at (inL1 - dT,
        ' inR), so it ends on oTan2. AddPath drops the arc's first point as the shared joint.
        Me.AddArcXY(inR, -90, -90 + dTurn, inLMesh, inL1 - dT, inR)
        ' When dT equals inL2, the second leg is used up and the path ends at the end of the arc.
        If inL2 - dT > 0 Then Me.AddLinear(oTan2, oEnd, inLMesh)
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' The segment is built in a separate path and then appended. Its first point must coincide
    ''' with this path's last point, which AddPath treats as the joint, and this path must already
    ''' have an array. The AddArcXY overloads work the same way.
    ''' </summary>
    Public Sub AddLinear(ByVal inP1 As sGMPoint, ByVal inP2 As sGMPoint, ByVal inLMesh As Double)
        Dim cpth As New sGMCLPath(0)
        Call cpth.MakeLinearLMesh(inP1, inP2, inLMesh)
        Call AddPath(cpth)
    End Sub

    Public Sub AddArcXY(ByVal inR As Double, ByVal inT1 As Double, ByVal inT2 As Double, ByVal inLMesh As Double)
        Dim cpth As New sGMCLPath(0)
        Call cpth.MakeArcXYLMesh(inR, inT1, inT2, inLMesh)
        Call AddPath(cpth)
    End Sub

    Public Sub AddArcXY(ByVal inR As Double, ByVal inT1 As Double, ByVal inT2 As Double, ByVal inLMesh As Double, ByVal inDx As Double, ByVal inDy As Double)
        Dim cpth As New sGMCLPath(0)
        Call cpth.MakeArcXYLMesh(inR, inT1, inT2, inLMesh)
        Call cpth.Move(inDx, inDy, 0)
        Call AddPath(cpth)
    End Sub

    ''' <summary>
    ''' Shifts points 1 to the upper bound and leaves slot 0 alone. A path with no array is left
    ''' unchanged.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim I As Integer
        Dim N As Integer
        If Not CLPoints Is Nothing Then
            N = UBound(CLPoints)
            For I = 1 To N
                CLPoints(I).Point.Move(inDx, inDy, inDz)
            Next I
        End If
    End Sub

    Public Sub Reverse()
        Dim pts() As sGMCLPoint
        Dim I As Integer
        Dim N0 As Integer
        N0 = UBound(CLPoints)
        ReDim pts(N0)
        For I = 1 To N0
            pts(I) = CLPoints(N0 - I + 1)
        Next I
        CLPoints = pts
    End Sub

    ''' <summary>
    ''' This path must already have an array. Unless this path is empty, the first point of inPath
    ''' is skipped so the joint is not listed twice, which relies on inPath starting where this path
    ''' ends. For example, 4 points plus a 3-point path give 6 points.
    ''' </summary>
    Public Sub AddPath(ByVal inPath As sGMCLPath)
        Dim N0 As Integer
        Dim Np As Integer
        Dim I As Integer
        N0 = UBound(CLPoints)
        Np = UBound(inPath.CLPoints)
        ' An incoming path with no points leaves this path unchanged.
        If Np = 0 Then Exit Sub
        Dim S As Integer = If(N0 = 0, 0, 1)
        ReDim Preserve CLPoints(N0 + Np - S)
        For I = 1 To Np - S
            CLPoints(N0 + I) = inPath.CLPoints(I + S)
        Next I
    End Sub
End Structure
