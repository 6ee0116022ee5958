Option Compare Text

Imports System.Math
Imports Microsoft.DirectX

''' <summary>
''' Geometry helpers. Angles are in radians unless a name says degrees.
''' </summary>
Module mVectors

#Region "ANGLES"
    Public Function AngleBetweenLinesIn3D(ByVal inL1 As sGMLine, ByVal inL2 As sGMLine, _
               Optional ByVal GetAcute As Boolean = False) As Double

        'This will return the angle [Radians] between two lines (GMLines) and, if asked,
        'ensures that the angle is acute.
        Dim v1 As sVector3, v2 As sVector3, prod As Double

        With inL1.Pt2.Model
            v1 = New sVector3(.X - inL1.Pt1.Model.X, .Y - inL1.Pt1.Model.Y, .Z - inL1.Pt1.Model.Z)
        End With
        With inL2.Pt2.Model
            v2 = New sVector3(.X - inL2.Pt1.Model.X, .Y - inL2.Pt1.Model.Y, .Z - inL2.Pt1.Model.Z)
        End With
        AngleBetweenLinesIn3D = 0.0#
        prod = (sVector3.Dot(v1, v1)) * (sVector3.Dot(v2, v2))
        ' prod is |v1|^2 * |v2|^2. A near-zero-length line returns 0 rather than dividing by zero.
        If prod < 0.0001 Then Exit Function
        AngleBetweenLinesIn3D = sVector3.Dot(v1, v2) / Math.Sqrt(prod)

        ' A cosine rounding to 1 or -1 is set straight to 0 or PI, so Acos never sees a value just
        ' past either.
        If Math.Round(AngleBetweenLinesIn3D, 5) = 1.0# Then
            AngleBetweenLinesIn3D = 0.0#
        ElseIf Math.Round(AngleBetweenLinesIn3D, 5) = -1.0# Then
            AngleBetweenLinesIn3D = PI
        Else
            AngleBetweenLinesIn3D = Math.Acos(AngleBetweenLinesIn3D)
        End If
        ' Example: 120 degrees (2.094 rad) becomes 60 degrees (1.047 rad).
        If GetAcute And (AngleBetweenLinesIn3D > (PI / 2)) Then
            AngleBetweenLinesIn3D = PI - AngleBetweenLinesIn3D
        End If
    End Function

    Public Function AngleBetweenLinesIn2D(ByVal inL1 As sLine2D, ByVal inL2 As sLine2D, _
              Optional ByVal GetAcute As Boolean = False) As Double

        'This will return the angle [Radians] between two 2D lines and, if asked,
        'ensures that the angle is acute.
        Dim v1 As Vector2, v2 As Vector2
        Dim l1 As Double, l2 As Double
        v1 = inL1.ToVector
        v2 = inL2.ToVector
        l1 = v1.Length
        l2 = v2.Length
        ' Either line being very short makes the product fall to the tolerance, and the result is
        ' then 0.
        If (l1 * l2) > cApp.Tol.PointMerge Then
            AngleBetweenLinesIn2D = Vector2.Dot(v1, v2) / (l1 * l2)
            ' A cosine rounding to 1 or -1 is set straight to 0 or PI, so Acos never sees a value
            ' just past either.
            If Math.Round(AngleBetweenLinesIn2D, 5) = 1.0# Then
                AngleBetweenLinesIn2D = 0.0#
            ElseIf Math.Round(AngleBetweenLinesIn2D, 5) = -1.0# Then
                AngleBetweenLinesIn2D = PI
            Else
                AngleBetweenLinesIn2D = Math.Acos(AngleBetweenLinesIn2D)
            End If
            If GetAcute And (AngleBetweenLinesIn2D > (PI / 2)) Then
                AngleBetweenLinesIn2D = PI - AngleBetweenLinesIn2D
            End If
        Else
            AngleBetweenLinesIn2D = 0.0#
        End If
    End Function
#End Region

    Public Function PlaneNormal(ByVal inPt1 As sGMPoint, ByVal inPt2 As sGMPoint, ByVal inPt3 As sGMPoint, _
                                Optional ByVal NormalizeToUnit As Boolean = True) As sVector3

        'given three points in 3D space, this function returns the plane normal to these point. 
        Dim v1 As sVector3, v2 As sVector3

        v1 = sVector3.Subtract(inPt1.ToVector3, inPt2.ToVector3)
        v2 = sVector3.Subtract(inPt2.ToVector3, inPt3.ToVector3)

        ' The normal's direction follows the point order: swapping two points flips it. Collinear
        ' or coincident points give a zero cross product.
        PlaneNormal = sVector3.Cross(v1, v2)
        If NormalizeToUnit Then PlaneNormal.Normalize()

    End Function

    Public Function PointDistFromLineSegment2D(ByVal inPt As System.Drawing.PointF, _
                                               ByVal inPt1 As System.Drawing.PointF, _
                                               ByVal inPt2 As System.Drawing.PointF) As Double
        'Replacement for CheckPointOnLine2D - don't care if other point is on plane.
        'Simply do test to check if point is on the line segment.
        'Uses Distance from Point to Segment Line of Following
        'http://www.geometrictools.com/Documentation/DistancePointLine.pdf
        '   d =  sqrt( |Pt - Pt1|^2 - ((Pt - Pt1).(Pt2 - Pt1))^2/|Pt2 - Pt1|^2 )

        Dim dotUU As Double ' (Pt2 - Pt1).(Pt2 - Pt1)
        Dim dotUV As Double ' (Pt2 - Pt1).(Pt - Pt1)
        Dim distSqr As Double ' d^2
        Dim sep As Vector2
        Dim Temp As Vector2
        Dim Pt As Vector2
        Dim Pt1 As Vector2
        Dim Pt2 As Vector2

        Pt = New Vector2(inPt.X, inPt.Y)
        Pt2 = New Vector2(inPt2.X, inPt2.Y)

        Temp = Pt2
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        sep = Vector2.Subtract(Temp, Pt1)
        ' intial difference - translate from Pt1
        Temp = Pt
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        Dim u As Vector2 = Vector2.Subtract(Temp, Pt1)

        'Components for distance and the check
        dotUV = Vector2.Dot(sep, u)
        dotUU = Vector2.Dot(sep, sep)

        ' Test if Point is between the two line Points
        If dotUV > 0 And dotUV < dotUU Then
            'component is in the segment
            ' Calculate sqr of the distance from pt1 on the Pt1-Pt2 line
            'NOTE: There is no "Sqrt" in this line. This is a distance SQUARED!
            distSqr = (Vector2.Dot(u, u)) - (dotUV * dotUV / dotUU)
            ' Rounding can leave a tiny negative value for points on the line. Abs keeps Sqrt from
            ' returning NaN.
            distSqr = Math.Abs(distSqr)
            distSqr = Math.Sqrt(distSqr)
        Else
            'Outside the bounds of the line
            distSqr = Double.MaxValue
        End If
        ' MaxValue for points beyond the ends makes any tolerance check against the result fail.
        PointDistFromLineSegment2D = distSqr
    End Function

    Public Function PointDistFromLineSegment2D(ByVal inPt As sPoint2D, _
                                               ByVal inPt1 As sPoint2D, _
                                               ByVal inPt2 As sPoint2D) As Double
        'Replacement for CheckPointOnLine2D - don't care if other point is on plane.
        'Simply do test to check if point is on the line segment.
        'Uses Distance from Point to Segment Line of Following
        'http://www.geometrictools.com/Documentation/DistancePointLine.pdf
        '   d =  sqrt( |Pt - Pt1|^2 - ((Pt - Pt1).(Pt2 - Pt1))^2/|Pt2 - Pt1|^2 )

        Dim dotUU As Double ' (Pt2 - Pt1).(Pt2 - Pt1)
        Dim dotUV As Double ' (Pt2 - Pt1).(Pt - Pt1)
        Dim distSqr As Double ' d^2
        Dim sep As Vector2
        Dim Temp As Vector2
        Dim Pt As Vector2
        Dim Pt1 As Vector2
        Dim Pt2 As Vector2

        Pt = New Vector2(inPt.X, inPt.Y)
        Pt2 = New Vector2(inPt2.X, inPt2.Y)

        Temp = Pt2
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        sep = Vector2.Subtract(Temp, Pt1)
        ' intial difference - translate from Pt1
        Temp = Pt
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        Dim u As Vector2 = Vector2.Subtract(Temp, Pt1)

        'Components for distance and the check
        dotUV = Vector2.Dot(sep, u)
        dotUU = Vector2.Dot(sep, sep)

        ' Test if Point is between the two line Points
        If dotUV >= 0 And dotUV <= dotUU Then
            'component is in the segment
            ' Calculate sqr of the distance from pt1 on the Pt1-Pt2 line
            'NOTE: There is no "Sqrt" in this line. This is a distance SQUARED!
            distSqr = (Vector2.Dot(u, u)) - (dotUV * dotUV / dotUU)
            ' Rounding can leave a tiny negative value for points on the line. Abs keeps Sqrt from
            ' returning NaN.
            distSqr = Math.Abs(distSqr)
            distSqr = Math.Sqrt(distSqr)
        Else
            'Outside the bounds of the line
            distSqr = Double.MaxValue
        End If
        PointDistFromLineSegment2D = distSqr
    End Function

    Public Function PointDistFromRay2D(ByVal inPt As sPoint2D, _
                                       ByVal inPt1 As sPoint2D, _
                                       ByVal inPt2 As sPoint2D) As Double
        'Replacement for CheckPointOnLine2D - don't care if other point is on plane.
        'Simply do test to check if point is on the line segment.
        'Uses Distance from Point to Segment Line of Following
        'http://www.geometrictools.com/Documentation/DistancePointLine.pdf
        '   d =  sqrt( |Pt - Pt1|^2 - ((Pt - Pt1).(Pt2 - Pt1))^2/|Pt2 - Pt1|^2 )

        Dim dotUU As Double ' (Pt2 - Pt1).(Pt2 - Pt1)
        Dim dotUV As Double ' (Pt2 - Pt1).(Pt - Pt1)
        Dim distSqr As Double ' d^2
        Dim sep As Vector2
        Dim Temp As Vector2
        Dim Pt As Vector2
        Dim Pt1 As Vector2
        Dim Pt2 As Vector2

        Pt = New Vector2(inPt.X, inPt.Y)
        Pt2 = New Vector2(inPt2.X, inPt2.Y)

        Temp = Pt2
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        sep = Vector2.Subtract(Temp, Pt1)
        ' intial difference - translate from Pt1
        Temp = Pt
        Pt1 = New Vector2(inPt1.X, inPt1.Y)
        Dim u As Vector2 = Vector2.Subtract(Temp, Pt1)

        'Components for distance and the check
        dotUV = Vector2.Dot(sep, u)
        dotUU = Vector2.Dot(sep, sep)

        ' Calculate sqr of the distance from pt1 on the Pt1-Pt2 line, but on the infinite line
        'NOTE: There is no "Sqrt" in this line. This is a distance SQUARED!
        distSqr = (Vector2.Dot(u, u)) - (dotUV * dotUV / dotUU)
        distSqr = Math.Abs(distSqr)
        distSqr = Math.Sqrt(distSqr)
        PointDistFromRay2D = distSqr
    End Function

    Public Function GetMatrixForGlobalZToVector(ByVal inVec As sVector3) As sMatrix
        Dim tVecXY As sVector3 = New sVector3(0.0#, 0.0#, 1.0#)
        Dim outmat As sMatrix = New sMatrix()
        Dim tV2 As sVector3
        ' A vector along global Z has a zero cross product with Z, so it cannot set the frame. It
        ' is handled here: identity for +Z, and for -Z a half turn about Y (X and Z negated).
        If (cApp.IsEqual(inVec.X, 0.0, 0.0001) And cApp.IsEqual(inVec.Y, 0.0, 0.0001)) Then
            If inVec.Z >= 0.0# Then
                outmat.M11 = 1.0
                outmat.M22 = 1.0
                outmat.M33 = 1.0
            Else
                outmat.M11 = -1.0
                outmat.M22 = 1.0
                outmat.M33 = -1.0
            End If
        Else
            ' The new X axis is Z x inVec, which is perpendicular to both. Y = inVec x X then
            ' completes a right-handed frame.
            tVecXY = sVector3.Cross(tVecXY, inVec)
            tVecXY.Normalize()
            tV2 = sVector3.Cross(inVec, tVecXY)
            tV2.Normalize()
            With outmat
                .M11 = tVecXY.X
                .M12 = tVecXY.Y
                .M13 = tVecXY.Z

                .M21 = tV2.X
                .M22 = tV2.Y
                .M23 = tV2.Z

                ' inVec goes in as given, without normalizing, so only a unit inVec gives a pure
                ' rotation.
                .M31 = inVec.X
                .M32 = inVec.Y
                .M33 = inVec.Z
            End With
            sMatrix.Transpose(outmat)
        End If
        GetMatrixForGlobalZToVector = outmat
    End Function

    Public Function GetMatrixForVectorToGlobalZ(ByVal inVec As sVector3) As sMatrix
        Dim outmat As sMatrix = GetMatrixForGlobalZToVector(inVec)
        ' For an orthonormal frame the inverse is the transpose, so the reverse map reuses the
        ' forward one.
        sMatrix.Transpose(outmat)
        GetMatrixForVectorToGlobalZ = outmat
    End Function

    Public Function GetMatrixForVectorAToVectorB(ByVal inVecA As sVector3, ByVal inVecB As sVector3) As sMatrix
        'This will return a transform matrix that transforms a
        'vector A into vector B. NOTE that the transformation is CW, so if 
        'a vector is rotated into another vector CW as seen on a screen,
        'then a sVector3 argument, when looking into the screen should be 
        'given (inside the plane), e.g. SE (IsoCW view, looking NW), NE to SE would..
        '..
        'For example, getting the transform matrix to transform vector 
        ' [7 8 9] to [1 2 3], a general function (returning the matrix BB)
        ' would be:
        'BB = getTransFormMatrixforVA2VB v1, v2
        Dim BB As sMatrix
        Dim CC As sMatrix
        'First get the matrix that will convert v1 to the Z vector
        BB = GetMatrixForVectorToGlobalZ(inVecA)

        'Next get the matrix that will convert ^Z to v2, and then mutiply that matrix
        'by BB - note that this multiplication produces a transform that is the equally 
        'as powerful as apply BB, then CC, taking into account that BB produces a result
        'with respect to Z-Axis (which is also why CC = the inverse of BB
        CC = GetMatrixForGlobalZToVector(inVecB)
        ' BB takes A to Z and CC takes Z to B. The operand order fixes which one is applied first,
        ' so swapping them does not give A to B.
        GetMatrixForVectorAToVectorB = sMatrix.Multiply(CC, BB)
    End Function

    Public Function RayIntersection(ByVal inLine1 As sGMLine, ByVal inLine2 As sGMLine, _
                                ByVal outPoint As sGMPoint) As Boolean

    End Function

    Public Function CheckPointOnLine(ByVal inLine As sGMLine, ByVal inPt As sGMPoint, ByVal inTol As Double) As Boolean
        Dim outReal As Double
        Dim pt1 As sPoint2D
        Dim pt2 As sPoint2D
        Dim pt As sPoint2D
        pt1 = New sPoint2D(inLine.Pt1.Model)
        pt2 = New sPoint2D(inLine.Pt2.Model)
        pt = New sPoint2D(inPt.Model)
        outReal = PointDistFromLineSegment2D(pt, pt1, pt2)
        ' Points beyond either end get MaxValue and so return False. A distance equal to inTol
        ' passes.
        If outReal <= inTol Then
            CheckPointOnLine = True
        Else
            CheckPointOnLine = False
        End If
    End Function

    Public Function CheckThreePointsInLine(ByVal inPt1 As sGMPoint, _
                                           ByVal inPt2 As sGMPoint, _
                                           ByVal inPt3 As sGMPoint) As Boolean
        'This function tests whether three points are inline
        'NOTE: if Pt2 and Pt3 are coincident or very close, then
        'the test audomatically fails (i.e returns false)
        Dim l1 As sGMLine
        Dim l2 As sGMLine
        Dim outAng As Double
        l1 = New sGMLine(inPt1, inPt2, "")
        l2 = New sGMLine(inPt1, inPt3, "")
        ' If inPt2 or inPt3 coincides with inPt1, that line has zero length, the angle comes back
        ' 0, and the test returns True.
        outAng = AngleBetweenLinesIn3D(l1, l2)
        ' Angles near 0 or near PI both pass, so inPt2 and inPt3 may lie on opposite sides of
        ' inPt1. PointMerge is used here as an angle in radians.
        If Math.Abs(outAng) <= cApp.Tol.PointMerge Or _
           Math.Abs(Math.Abs(outAng) - PI) <= cApp.Tol.PointMerge Then
            CheckThreePointsInLine = True
        Else
            CheckThreePointsInLine = False
        End If
    End Function

    Public Function RayIntersection2D(ByVal inLine1 As sGMLine, ByVal inLine2 As sGMLine, _
                           ByRef outPoint As sGMPoint) As LineLineChecks
        '29.92, page 304 Graphic Gems III.
        'NOTICE: Lines are treated as rays in 3D space - they are
        'first projected to XY, and thests conducted as rays in 2D space
        'Status: Tested only in 2D - not really intended to be used in 3D
        Dim l1 As sLine2D
        Dim l2 As sLine2D
        Dim outpt2d As sPoint2D
        l1 = New sLine2D(inLine1)
        l2 = New sLine2D(inLine2)
        RayIntersection2D = RayIntersection2D(l1, l2, outpt2d)
        ' Only X and Y are set; outPoint.Model.Z keeps the value passed in.
        outPoint.Model.X = outpt2d.X
        outPoint.Model.Y = outpt2d.Y
    End Function

    ''' <summary>
    ''' Where the infinite lines through the two lines meet. Intersect gives the point; lines at
    ''' the same angle give SameRay when they lie on one line (within Tol.PointMerge), else
    ''' Parallel, and outPoint is then left as it was.
    ''' </summary>
    Public Function RayIntersection2D(ByVal inLine1 As sLine2D, ByVal inLine2 As sLine2D, _
                           ByRef outPoint As sPoint2D) As LineLineChecks
        Dim d0 As Vector2 = inLine1.ToVector
        Dim d1 As Vector2 = inLine2.ToVector
        Dim e As Vector2 = Vector2.Subtract(inLine2.Pt1.ToVector2, inLine1.Pt1.ToVector2)
        Dim kross As Double = d0.X * d1.Y - d0.Y * d1.X
        Dim sqrLen0 As Double = d0.LengthSq
        Dim sqrLen1 As Double = d1.LengthSq
        If sqrLen0 = 0 Or sqrLen1 = 0 Then Return LineLineChecks.Parallel

        If kross * kross > ParallelSqrEpsilon * sqrLen0 * sqrLen1 Then
            Dim s As Double = (e.X * d1.Y - e.Y * d1.X) / kross
            outPoint = inLine1.GetPointAtXFraction(s)
            Return LineLineChecks.Intersect
        End If

        ' Parallel: on one line when Pt1 of the second lies on the first's ray.
        If Math.Abs(e.X * d0.Y - e.Y * d0.X) / Math.Sqrt(sqrLen0) <= cApp.Tol.PointMerge Then
            Return LineLineChecks.SameRay
        End If
        Return LineLineChecks.Parallel
    End Function

    ''' <summary>
    ''' Intersection of two line segments, ends counted within Tol.PointMerge. The points come back
    ''' 1-based in outPts:
    ''' Intersect: the segments cross or touch, outPts(1) is the point;
    ''' SameRay: they lie on one line and share a part, outPts(1) and outPts(2) are its ends (only
    ''' outPts(1) when they just meet end to end);
    ''' OutofSegment: the lines meet outside a segment (outPts(1) is where), or they lie on one line
    ''' without sharing anything (no point);
    ''' Parallel: distinct parallel lines (no point).
    ''' </summary>
    Public Function SegmentIntersection2D(ByVal inLine1 As sLine2D, ByVal inLine2 As sLine2D, _
                                          ByRef outPts() As sPoint2D) As LineLineChecks
        Dim tol As Double = cApp.Tol.PointMerge
        Dim d0 As Vector2 = inLine1.ToVector
        Dim d1 As Vector2 = inLine2.ToVector
        Dim e As Vector2 = Vector2.Subtract(inLine2.Pt1.ToVector2, inLine1.Pt1.ToVector2)
        Dim sqrLen0 As Double = d0.LengthSq
        Dim sqrLen1 As Double = d1.LengthSq
        ReDim outPts(0)

        ' A line of no length meets the other only where it lies on it.
        If sqrLen0 = 0 Or sqrLen1 = 0 Then
            Dim tPt As sPoint2D = inLine2.Pt1
            Dim tOther As sLine2D = inLine1
            If sqrLen0 = 0 Then
                tPt = inLine1.Pt1
                tOther = inLine2
            End If
            If tPt.CheckOnPoint(tOther.Pt1) OrElse tPt.CheckOnPoint(tOther.Pt2) OrElse _
               PointDistFromLineSegment2D(tPt, tOther.Pt1, tOther.Pt2) <= tol Then
                ReDim outPts(1)
                outPts(1) = tPt
                Return LineLineChecks.Intersect
            End If
            Return LineLineChecks.OutofSegment
        End If

        Dim len0 As Double = Math.Sqrt(sqrLen0)
        Dim len1 As Double = Math.Sqrt(sqrLen1)
        Dim kross As Double = d0.X * d1.Y - d0.Y * d1.X
        If kross * kross > ParallelSqrEpsilon * sqrLen0 * sqrLen1 Then
            Dim s As Double = (e.X * d1.Y - e.Y * d1.X) / kross
            Dim t As Double = (e.X * d0.Y - e.Y * d0.X) / kross
            ReDim outPts(1)
            outPts(1) = inLine1.GetPointAtXFraction(s)
            If s * len0 < -tol Or (s - 1) * len0 > tol Or t * len1 < -tol Or (t - 1) * len1 > tol Then
                Return LineLineChecks.OutofSegment
            End If
            ' An end within the tolerance is taken exactly.
            If Math.Abs(s) * len0 <= tol Then
                outPts(1) = inLine1.Pt1
            ElseIf Math.Abs(s - 1) * len0 <= tol Then
                outPts(1) = inLine1.Pt2
            ElseIf Math.Abs(t) * len1 <= tol Then
                outPts(1) = inLine2.Pt1
            ElseIf Math.Abs(t - 1) * len1 <= tol Then
                outPts(1) = inLine2.Pt2
            End If
            Return LineLineChecks.Intersect
        End If

        ' Parallel lines apart from each other.
        If Math.Abs(e.X * d0.Y - e.Y * d0.X) / len0 > tol Then Return LineLineChecks.Parallel

        ' One line: the second segment as an interval along the first (0..1), then the overlap.
        Dim s0 As Double = Vector2.Dot(d0, e) / sqrLen0
        Dim s1 As Double = s0 + Vector2.Dot(d0, d1) / sqrLen0
        Dim smin As Double = Math.Min(s0, s1)
        Dim smax As Double = Math.Max(s0, s1)
        Dim tolS As Double = tol / len0
        If Math.Abs(smin - 1) <= tolS Then smin = 1
        If Math.Abs(smax) <= tolS Then smax = 0
        Dim w() As Double = Nothing
        Dim imax As Integer = IntervalIntersection2D(0, 1, smin, smax, w)
        If imax = 0 Then Return LineLineChecks.OutofSegment
        If imax = 2 AndAlso (w(2) - w(1)) <= tolS Then imax = 1
        ReDim outPts(imax)
        For k As Integer = 1 To imax
            outPts(k) = inLine1.GetPointAtXFraction(w(k))
        Next
        Return LineLineChecks.SameRay
    End Function

    ''' <summary>
    ''' SegmentIntersection2D on the plan (X, Y) of two model lines; the points come back as model
    ''' points with Z taken along inLine1.
    ''' </summary>
    Public Function SegmentIntersection(ByVal inLine1 As sGMLine, ByVal inLine2 As sGMLine, _
                                        ByRef outPts() As sGMPoint) As LineLineChecks
        Dim l1 As New sLine2D(inLine1)
        Dim l2 As New sLine2D(inLine2)
        Dim pts() As sPoint2D = Nothing
        SegmentIntersection = SegmentIntersection2D(l1, l2, pts)
        Dim n As Integer = pts.GetUpperBound(0)
        ReDim outPts(n)
        Dim len As Double = l1.Length
        For k As Integer = 1 To n
            Dim f As Double = 0
            If len > 0 Then f = l1.Pt1.DistanceFromPoint(pts(k)) / len
            outPts(k) = inLine1.Pt1.Duplicate
            outPts(k).Model.X = pts(k).X
            outPts(k).Model.Y = pts(k).Y
            outPts(k).Model.Z = inLine1.Pt1.Model.Z + f * (inLine1.Pt2.Model.Z - inLine1.Pt1.Model.Z)
        Next
    End Function

    ''' <summary>
    ''' The constant d of the plane a x + b y + c z + d = 0 through three points, (a, b, c) being
    ''' the normal (P2 - P1) x (P3 - P1), made unit length when inNormalize. outErr is 1 when the
    ''' points lie on one line (no plane; 0 is returned), else 0.
    ''' </summary>
    Public Function GetPlaneConstant(ByVal inPt1 As sPoint3D, ByVal inPt2 As sPoint3D, ByVal inPt3 As sPoint3D, _
                                     ByVal inNormalize As Boolean, ByRef outErr As Integer) As Double
        Dim ax As Double = inPt2.X - inPt1.X, ay As Double = inPt2.Y - inPt1.Y, az As Double = inPt2.Z - inPt1.Z
        Dim bx As Double = inPt3.X - inPt1.X, by As Double = inPt3.Y - inPt1.Y, bz As Double = inPt3.Z - inPt1.Z
        Dim nx As Double = ay * bz - az * by
        Dim ny As Double = az * bx - ax * bz
        Dim nz As Double = ax * by - ay * bx
        Dim nl As Double = Math.Sqrt(nx * nx + ny * ny + nz * nz)
        outErr = 0
        If nl <= 0 Then
            outErr = 1
            Return 0
        End If
        If inNormalize Then
            nx /= nl : ny /= nl : nz /= nl
        End If
        Return -(nx * inPt1.X + ny * inPt1.Y + nz * inPt1.Z)
    End Function

    ''' <summary>
    ''' Where the two model lines, taken as rays in plan, meet (as RayIntersection2D).
    ''' </summary>
    Public Function GetLineIntersection(ByVal inLine1 As sGMLine, ByVal inLine2 As sGMLine, ByRef outPoint As sGMPoint) As LineLineChecks
        Return RayIntersection2D(inLine1, inLine2, outPoint)
    End Function

    ' sin^2 of the smallest angle between lines that are not taken as parallel.
    Private Const ParallelSqrEpsilon As Double = 0.000000000001

    Private Function IntervalIntersection2D(ByVal inU0 As Double, ByVal inU1 As Double, _
                                ByVal inV0 As Double, ByVal inV1 As Double, _
                                ByRef outW() As Double) As Integer
        ' i stays 0, so outW gets count + 1 slots. Results use index 1 onward, and index 0 is
        ' unused.
        Dim i As Integer
        If inU1 < inV0 Or inU0 > inV1 Then
            ReDim outW(i + 0)
            IntervalIntersection2D = 0
            Exit Function
        End If

        If inU1 > inV0 Then
            If inU0 < inV1 Then
                ReDim outW(i + 2)
                If inU0 < inV0 Then
                    outW(1) = inV0
                Else
                    outW(1) = inU0
                End If

                If inU1 > inV1 Then
                    outW(2) = inV1
                Else
                    outW(2) = inU1
                End If
                ' The return value is the number of filled entries in outW.
                IntervalIntersection2D = 2
            Else
                ReDim outW(i + 1)
                outW(1) = inU0
                IntervalIntersection2D = 1
            End If
        Else
            ReDim outW(i + 1)
            outW(1) = inU1
            IntervalIntersection2D = 1
        End If
    End Function

    Public Function CheckPointOnLine2D(ByVal inLine As sGMLine, ByVal inPt As sGMPoint) As Boolean

        '    Purpose:    Verify that the point supplied is ON the line
        '                before a vector transform is applied
        '   Inputs:      Pt  [sGMPoint] - the point to verify
        '   Returns:                   - True is point is ON line
        Dim pt1 As sPoint2D
        Dim pt2 As sPoint2D
        Dim pt As sPoint2D
        Dim outReal As Double
        ' Z is dropped, so a point above or below the line in plan still counts as on it.
        pt1 = New sPoint2D(inLine.Pt1.Model.X, inLine.Pt1.Model.Y)
        pt2 = New sPoint2D(inLine.Pt2.Model.X, inLine.Pt2.Model.Y)
        pt = New sPoint2D(inPt.Model.X, inPt.Model.Y)
        'use new system routine
        outReal = PointDistFromLineSegment2D(pt, pt1, pt2)
        ' The PointMerge tolerance is inclusive.
        If outReal <= cApp.Tol.PointMerge Then
            CheckPointOnLine2D = True
        Else : CheckPointOnLine2D = False
        End If
    End Function

    Public Function CheckPointOnLine2D(ByVal inLine As sGMPline, ByVal inPt As sGMPoint, _
                                       ByVal outDist As Double) As Boolean
        'Purpose: Returns Yes/I,  and the distance betweem the point and its closest
        'projected point on the line.
        'Useful for Quick line selection in CAD programs.
        'Use line eq: P = Pt1 + u ( Pt2 - Pt1 ) with before and end points,Pt1, Pt2

    End Function

    Public Function CheckThreePointsColinear2D(ByVal inPt1 As sGMPoint, ByVal inPt2 As sGMPoint, _
                                               ByVal inPt3 As sGMPoint) As Boolean
        'purpose: This function tests whether 3 points are colinear in
        'any 3d space
        '   p1--------P------------------which line - innerpoint (p) one end of other line?
        '    |
        '    |
        '   P2
    End Function

    Public Function CheckThreePointsColinear2D(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, _
                                ByVal inPt3 As sPoint2D) As Boolean
        'NewColinear code. Currently used for cross off for JointMark.BL
        Dim tV1 As Vector2 = Vector2.Subtract(inPt2.ToVector2, inPt1.ToVector2)
        Dim tV2 As Vector2 = Vector2.Subtract(inPt3.ToVector2, inPt1.ToVector2)

        tV1.Normalize()
        tV2.Normalize()
        ' Only directions pointing the same way from inPt1 match. Points lying on opposite sides
        ' of inPt1 return False.
        If cApp.IsEqual(tV1.X, tV2.X) AndAlso cApp.IsEqual(tV1.Y, tV2.Y) Then
            CheckThreePointsColinear2D = True
        Else
            CheckThreePointsColinear2D = False
        End If
    End Function

    Public Function CheckThreePointsColinear2D(ByVal inPt1 As sPoint3D, ByVal inPt2 As sPoint3D, _
                                ByVal inPt3 As sPoint3D) As Boolean
        'NewColinear code. Currently used for cross off for JointMark.BL
        Dim tV1 As sVector3 = sVector3.Subtract(inPt2.ToVector3, inPt1.ToVector3)
        Dim tV2 As sVector3 = sVector3.Subtract(inPt3.ToVector3, inPt1.ToVector3)

        tV1.Normalize()
        tV2.Normalize()
        ' All three components must match, so this overload tests true 3D direction, not just plan
        ' position.
        If cApp.IsEqual(CDbl(tV1.X), CDbl(tV2.X)) AndAlso cApp.IsEqual(CDbl(tV1.Y), CDbl(tV2.Y)) AndAlso cApp.IsEqual(CDbl(tV1.Z), CDbl(tV2.Z)) Then
            CheckThreePointsColinear2D = True
        Else
            CheckThreePointsColinear2D = False
        End If
    End Function

    Public Function GetBisectorRay(ByVal inPL As sPoint2D, _
                               ByVal inP0 As sPoint2D, _
                               ByVal inPR As sPoint2D) As sLine2D
        'Purpose: Starting at P0, returns the line P0, Pb, where Pb is taking a point
        '         on line P0-PL, and another on P0-PR, then finding the midpoint.

        '         NOTE: if P0-PL is colinear with P0-PR, then we get the simpler case
        '         of simply using the opposite vector for the Pb point

        Dim tl0L As sLine2D, tl0R As sLine2D
        Dim tPLbR As sLine2D
        Dim tD As Double

        ' The collinear test uses inPL as its base point, not inP0.
        If CheckThreePointsColinear2D(inPL, inP0, inPR) Then
            'Case of P0-PL colinear with P0-PR
            Dim tL01 As sLine2D = New sLine2D(inP0, inPL)
            Dim tL02 As sLine2D = New sLine2D(inP0, inPR)
            'Is it colinear (one above other) OR OPPOSITE direcitions
            If cApp.IsEqual(tL01.AngleDeg, tL02.AngleDeg) Then
                'simply take return the unit vector pointing to PR
                GetBisectorRay = New sLine2D(inP0, inPR)
            Else
                'opposite directions
                GetBisectorRay = New sLine2D(inP0, inPR)
                'move inp0 to origin
                GetBisectorRay.Move(-inP0.X, -inP0.Y)
                ' PL and PR are opposite, so the bisector is perpendicular. The P0-PR line is
                ' turned -90 about P0 by moving P0 to the origin, rotating, and moving back.
                GetBisectorRay.Rotate(-90)
                GetBisectorRay.Move(inP0.X, inP0.Y)
            End If
        Else
            'You now have the case of the line L0--PL hitting the line L0 - PR.
            'Establish both lines as rays projecting off line L0-PL.
            'What we want to do is extend a new line P0-Pb which contains the
            'midpoint vector between the two lines L0-L1
            'NOTE in this instance, we have both a bisect distance (d=,p0-pb) and a length of
            'distance that is guaranteed to hit a line minimum = (l=,p0, p1 or 2 or 3...
            tl0L = New sLine2D(inP0, inPL)
            tl0R = New sLine2D(inP0, inPR)

            'limit length so rays intersection will be in both line's interior
            tD = Math.Min(tl0L.Length, tl0R.Length) / 10
            tl0L.ExpandShrink(-tD, 0, False)
            tl0R.ExpandShrink(-tD, 0, False)

            tPLbR = New sLine2D()
            ' Both start points are moved the same tD along their arms, so they are equally far
            ' from P0 and their midpoint falls on the angle bisector.
            tPLbR.Pt1 = tl0L.Pt1
            tPLbR.Pt2 = tl0R.Pt1

            GetBisectorRay.Pt1 = inP0
            GetBisectorRay.Pt2 = tPLbR.GetMidPoint
        End If
    End Function

End Module

''' <summary>
''' Caption text for a view. Only MainText, SubText and Visible go to XML; the display tags,
''' RefPoint, Bounds and MainBoundsUpdated are not stored.
''' </summary>
Public Structure sViewCaption
    Public MainText As String
    Public MainDispTag As String
    Public SubText As String
    Public SubDispTag As String
    Public RefPoint As sPoint2D
    Public Bounds As sBounds2D
    Public MainBoundsUpdated As Boolean
    Public Visible As Boolean

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart("ViewCaption", inTabs)
            .WriteValueLine("MainCap", MainText, inTabs + 1)
            .WriteValueLine("SubCap", SubText, inTabs + 1)
            ' Visible is written only when False. ReadFromXML never resets it, so a caption must
            ' already be visible before reading for the round trip to give back True.
            If Not (Visible) Then .WriteValueLine("Visible", Visible.ToString, inTabs + 1)

            .WriteNodeEnd("ViewCaption", inTabs)
        End With

    End Function
    ''' <summary>
    ''' Reads lines until one whose tag equals inEndTag, or to end of file. Unknown tags are
    ''' skipped, and any field whose tag is absent keeps its current value.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        'if reading a datatarget, need to get rid of MainDispTag

        Do Until inFile.EOF
            inFile.ReadNextLine()
            ' With Option Compare Text in this file, these Select Case tags match regardless of
            ' letter case.
            Select Case inFile.TagText
                Case "MainCap" : Me.MainText = inFile.ValString
                Case "SubCap" : Me.SubText = inFile.ValString
                Case "Visible" : Me.Visible = inFile.ValBool
                Case inEndTag : Exit Do
            End Select
        Loop
    End Function
End Structure
