' Builds quadrilateral surface meshes, returned as arrays of sGMArea, for plates with holes,
' pipes, rectangular tubes, mitred bends, junctions and spherical domes. Unit parameter lists from
' GenerateRegularInterval drive point paths along lines, arcs or a flattened cylinder cut.
' GenPointsInRegionFromBoundary blends four such paths into a grid of points, and
' GenerateMeshFromPointArray turns each grid cell into a quad. Shape builders place and combine
' these pieces with sGMAreas moves, rotations and AddAreas, and WrapMeshOnCylinder bends a flat
' mesh around the X axis. The arrays built here leave index 0 unused, and path angles are in
' degrees.
Option Compare Text

Partial Module mMeshing
    ''' <summary>
    ''' Sweeps the two ends of inLin around the global Z axis from inStartAng to inEndAng degrees
    ''' and joins the two swept arcs with one band of quads. Only each end's distance from the Z
    ''' axis and its Z height are used. The end's own angle in the XY plane plays no part, so every
    ''' arc starts at inStartAng.
    ''' </summary>
    Function ExtrudeLineToQuadsInPolarZ(inLin As sGMLine, _
        inStartAng As Double, inEndAng As Double, inDTheta As Double, _
        inDispTag As String, Optional isWindingPositive As Boolean = True) As sGMArea()
        'Sort of like RevoShell
        Dim path1() As sGMPoint
        Dim path2() As sGMPoint
        Dim outAreas() As sGMArea
        Dim i As Long
        Dim nDiv As Long
        Dim r1 As Double
        Dim r2 As Double
        'Generate Path1 and Path2 using inLin for radial param
        nDiv = Int(inEndAng - inStartAng) / inDTheta
        'Generate a circular path from inLine.Pt1 and inEndAng
        r1 = Math.Sqrt(inLin.Pt1.Model.X ^ 2 + inLin.Pt1.Model.Y ^ 2)
        path1 = GenPathCircleArcXY(r1, inStartAng, inEndAng, nDiv)
        ' GenPathCircleArcXY sets only X and Y, so each arc is lifted to the Z of the end it came
        ' from, making the band lie between two horizontal circles.
        For i = 1 To UBound(path1)
            path1(i).Model.Z = inLin.Pt1.Model.Z
        Next i
        'Generate a circular path from inLine.Pt2 and inStartAng and InEndAng
        r2 = Math.Sqrt(inLin.Pt2.Model.X ^ 2 + inLin.Pt2.Model.Y ^ 2)
        path2 = GenPathCircleArcXY(r2, inStartAng, inEndAng, nDiv)
        For i = 1 To UBound(path2)
            path2(i).Model.Z = inLin.Pt2.Model.Z
        Next i
        'Generate Quads from Path1 and Path2
        outAreas = MakeQuadsFromTwoPaths(path1, path2, inDispTag, isWindingPositive)
        ExtrudeLineToQuadsInPolarZ = outAreas
    End Function
    ''' <summary>
    ''' Returns a closed loop around a W by H rectangle centred on the origin, visiting the bottom,
    ''' right, top and left edges in turn, which is counterclockwise seen from +Z. Shared corners
    ''' appear once, and the loop ends with its starting point repeated.
    ''' </summary>
    Function GenPathRectangleXY(inW As Double, inH As Double, _
        inDivW As Integer, inDivH As Integer) As sGMPoint()
        'The starting point will corner at min (X,Y) or min(W,H).
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nMax As Integer
        Dim divW() As Double
        Dim divH() As Double
        Dim path1() As sGMPoint
        Dim path2() As sGMPoint
        Dim path3() As sGMPoint
        Dim path4() As sGMPoint
        Dim returnPath() As sGMPoint
        Dim uLine As sGMLine
        ' The same unit lists serve opposite edges, so those edges get matching point counts.
        divW = GenerateRegularInterval(0, 1, inDivW)
        divH = GenerateRegularInterval(0, 1, inDivH)
        'compute a set of coordinates from path1 to path 4
        'Generate Path 1
        uLine = New sGMLine(-inW / 2, -inH / 2, 0, inW / 2, -inH / 2, 0, "")
        path1 = PathFromLineUsingUnitInterval(uLine, divW)
        'Generate path 2
        uLine = New sGMLine(inW / 2, -inH / 2, 0, inW / 2, inH / 2, 0, "")
        path2 = PathFromLineUsingUnitInterval(uLine, divH)
        'Generate Path 3
        uLine = New sGMLine(inW / 2, inH / 2, 0, -inW / 2, inH / 2, 0, "")
        path3 = PathFromLineUsingUnitInterval(uLine, divW)
        'Generate Path 4
        uLine = New sGMLine(-inW / 2, inH / 2, 0, -inW / 2, -inH / 2, 0, "")
        path4 = PathFromLineUsingUnitInterval(uLine, divH)
        ' i and j are the point counts per edge, inDivW + 1 and inDivH + 1.
        i = path1.GetUpperBound(0)
        j = path2.GetUpperBound(0)
        ' Three edges drop their end point and the left edge keeps it, giving 2 * (inDivW +
        ' inDivH) + 1 points. For inDivW = 2 and inDivH = 1 that is 7, with the start corner at 1
        ' and at 7.
        nMax = 2 * (i - 1 + (j - 1)) + 1
        ReDim returnPath(nMax)
        k = 0
        ' The bound i - 1 is read once before the loop starts, so reusing i as the counter does
        ' not shift the end.
        For i = 1 To i - 1
            k = k + 1
            returnPath(k) = path1(i)
        Next i
        For j = 1 To j - 1
            k = k + 1
            returnPath(k) = path2(j)
        Next j
        For i = 1 To i - 1
            k = k + 1
            returnPath(k) = path3(i)
        Next i
        ' Unlike the other edges, the left edge is copied whole, so its last point, the starting
        ' corner, closes the loop.
        For j = 1 To j
            k = k + 1
            returnPath(k) = path4(j)
        Next j
        GenPathRectangleXY = returnPath
    End Function
    ''' <summary>
    ''' Maps each parameter t in inDiv to Pt1 + t * (Pt2 - Pt1) in all three coordinates; values
    ''' outside 0..1 extrapolate beyond the ends. Only the Model coordinates of the returned points
    ''' are set.
    ''' </summary>
    Function PathFromLineUsingUnitInterval(inLin As sGMLine, ByVal inDiv() As Double) As sGMPoint()
        ' Path using unit interval (inDiv:-Inf,+inf) interpolates points from Pt1 to Pt2
        Dim i As Integer
        Dim nMax As Integer
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim returnPath() As sGMPoint
        nMax = UBound(inDiv)
        ReDim returnPath(nMax)
        dX = inLin.Pt2.Model.X - inLin.Pt1.Model.X
        dY = inLin.Pt2.Model.Y - inLin.Pt1.Model.Y
        dZ = inLin.Pt2.Model.Z - inLin.Pt1.Model.Z
        ' Element 0 of inDiv is skipped, matching the 1-based lists from GenerateRegularInterval,
        ' and the result has the same upper bound.
        For i = 1 To nMax
            returnPath(i).Model.X = inLin.Pt1.Model.X + dX * inDiv(i)
            returnPath(i).Model.Y = inLin.Pt1.Model.Y + dY * inDiv(i)
            returnPath(i).Model.Z = inLin.Pt1.Model.Z + dZ * inDiv(i)
        Next i
        PathFromLineUsingUnitInterval = returnPath
    End Function
    ''' <summary>
    ''' Gives the outline, unrolled flat, of a cylinder of radius inR cut by a plane tilted inAngle
    ''' degrees. Y is the angle around the cylinder in degrees, spread from inT1 to inT2 by inDiv,
    ''' and X is the axial offset of the cut at that angle.
    ''' </summary>
    Function PathFromCylinderCut(ByVal inR As Double, ByVal inAngle As Double, _
                ByVal inT1 As Double, ByVal inT2 As Double, _
                        ByVal inDiv() As Double) As sGMPoint()
        ' Path By Matching Line intersection by cutting plane
        Dim i As Long
        Dim nMax As Long
        Dim T1 As Double
        Dim Del As Double
        Dim returnPath() As sGMPoint
        nMax = UBound(inDiv)
        ReDim returnPath(nMax)
        Del = inT2 - inT1
        For i = 1 To nMax
            T1 = inT1 + Del * inDiv(i)
            ' The offset is inR * (1 - cos T) * tan inAngle, zero at T = 0 and largest at T = 180.
            ' With inR = 10 and inAngle = 45 it is 0, 10 and 20 at T = 0, 90 and 180.
            returnPath(i).Model.X = (inR * (1 - Math.Cos(cApp.DegToRadDouble(T1)))) * _
                   Math.Tan(cApp.DegToRadDouble(inAngle))
            ' Y stays in degrees; callers later rescale it to arc length or to a wrap angle.
            returnPath(i).Model.Y = T1
        Next i
        PathFromCylinderCut = returnPath
    End Function
    ''' <summary>
    ''' Points on an ellipse with semi-axes inRx and inRy centred on the origin, at angles from inT1
    ''' to inT2 degrees spread by inDiv; Z is not set. When inT1 is greater than inT2, the path runs
    ''' clockwise.
    ''' </summary>
    Function PathFromArcUsingUnitInterval(inRx As Double, inRy As Double, _
                            inT1 As Double, inT2 As Double, _
                           inDiv() As Double) As sGMPoint()
        ' Arc Path divided by inDiv(1:N)
        Dim i As Long
        Dim nMax As Long
        Dim T1 As Double
        Dim Del As Double
        Dim retPath() As sGMPoint
        nMax = UBound(inDiv)
        ReDim retPath(nMax)
        Del = inT2 - inT1
        For i = 1 To nMax
            T1 = inT1 + Del * inDiv(i)
            ' Dividing by cApp.PI180 turns the angle in degrees into the radians that Math.Cos and
            ' Math.Sin expect.
            T1 = T1 / cApp.PI180
            retPath(i).Model.X = inRx * Math.Cos(T1)
            retPath(i).Model.Y = inRy * Math.Sin(T1)
        Next i
        PathFromArcUsingUnitInterval = retPath
    End Function
    ''' <summary>
    ''' Returns inNdiv + 1 evenly spaced values from inT1 to inT2 in elements 1..inNdiv + 1, with
    ''' element 0 unused; (0, 1, 4) gives 0, 0.25, 0.5, 0.75, 1. Nearly every path in this module is
    ''' driven by such a list.
    ''' </summary>
    Function GenerateRegularInterval(inT1 As Double, _
        inT2 As Double, inNdiv As Integer) As Double()
        ' generates interval between two ends
        Dim i As Integer
        Dim retVal() As Double
        Dim Del As Double
        ReDim retVal(inNdiv + 1)
        ' inNdiv must be non-zero, since this step feeds every value.
        Del = (inT2 - inT1) / inNdiv
        For i = 1 To (inNdiv + 1)
            retVal(i) = inT1 + (i - 1) * Del
        Next i
        GenerateRegularInterval = retVal
    End Function
    ''' <summary>
    ''' Gives inNdiv + 1 points on a circle of radius inR about the origin in the XY plane, from
    ''' inStartAng to inEndAng degrees measured from +X, in elements 1..inNdiv + 1. Z is not set,
    ''' and inNdiv must be non-zero.
    ''' </summary>
    Function GenPathCircleArcXY(inR As Double, _
                                inStartAng As Double, _
                                inEndAng As Double, _
                                inNdiv As Integer) As sGMPoint()
        ' Generates path defined by circle segement starting at inStartAng
        ' ending at inEndAng.  Angles are measure From global XaxisAng in the XY
        Dim i As Integer
        Dim retPath() As sGMPoint
        Dim del As Double
        Dim x As Double
        ReDim retPath(inNdiv + 1)
        del = (inEndAng - inStartAng) / inNdiv
        For i = 1 To inNdiv + 1
            x = inStartAng + (i - 1) * del
            x = cApp.DegToRadDouble(x)
            retPath(i).Model.X = inR * Math.Cos(x)
            retPath(i).Model.Y = inR * Math.Sin(x)
        Next i
        GenPathCircleArcXY = retPath
    End Function
    ''' <summary>
    ''' Fills a grid by Coons-style blending of four boundary paths. inP12 and inP34 are opposite
    ''' boundaries along U, sampled at inUDiv; inP13 and inP24 run along V, sampled at inVDiv. The
    ''' paths must meet at the corners: inP12(1) with inP13(1), the end of inP12 with inP24(1),
    ''' inP34(1) with the end of inP13, and the end of inP34 with the end of inP24.
    ''' </summary>
    Function GenPointsInRegionFromBoundary(ByVal inP12() As sGMPoint, _
                                           ByVal inP34() As sGMPoint, _
                                           ByVal inP13() As sGMPoint, _
                                           ByVal inP24() As sGMPoint, _
                                           ByVal inUDiv() As Double, _
                                           ByVal inVDiv() As Double) As sGMPoint(,)
        ' Interpolation uses unit values
        Dim RetVal(,) As sGMPoint
        Dim i As Long
        Dim j As Long
        Dim nMaxU As Long
        Dim nMaxV As Long
        nMaxU = UBound(inUDiv)
        nMaxV = UBound(inVDiv)
        ' Each boundary needs as many points as its parameter list, so an edge driven by
        ' GenerateRegularInterval(0, 1, n) needs n + 1 points.
        If UBound(inP12) = nMaxU And UBound(inP34) = nMaxU And _
            UBound(inP13) = nMaxV And UBound(inP24) = nMaxV Then
            ReDim RetVal(nMaxU, nMaxV)
            For i = 1 To nMaxU
                For j = 1 To nMaxV
                    ' Corner values come from inP12(1), inP24(1), inP34(1) and inP24(nMaxV), which
                    ' the blend weights as the corners at (u, v) = (0, 0), (1, 0), (0, 1) and (1,
                    ' 1). X, Y and Z are blended independently with the same weights.
                    RetVal(i, j).Model.X = InterpolatePointInRegionFromBoudary(inVDiv(j), inUDiv(i), inP12(i).Model.X, inP34(i).Model.X, _
                                                inP13(j).Model.X, inP24(j).Model.X, _
                                                    inP12(1).Model.X, inP24(1).Model.X, _
                                                        inP34(1).Model.X, inP24(nMaxV).Model.X)
                    RetVal(i, j).Model.Y = InterpolatePointInRegionFromBoudary(inVDiv(j), inUDiv(i), inP12(i).Model.Y, inP34(i).Model.Y, _
                                                inP13(j).Model.Y, inP24(j).Model.Y, _
                                                        inP12(1).Model.Y, inP24(1).Model.Y, _
                                                inP34(1).Model.Y, inP24(nMaxV).Model.Y)
                    RetVal(i, j).Model.Z = InterpolatePointInRegionFromBoudary(inVDiv(j), inUDiv(i), inP12(i).Model.Z, inP34(i).Model.Z, _
                                                inP13(j).Model.Z, inP24(j).Model.Z, _
                                                        inP12(1).Model.Z, inP24(1).Model.Z, _
                                                inP34(1).Model.Z, inP24(nMaxV).Model.Z)
                Next j
            Next i
        Else
            ' On any count mismatch the result is a single unfilled element at (0, 0), which
            ' GenerateMeshFromPointArray turns into no quads.
            i = 0
            ReDim RetVal(i, i)
        End If
        GenPointsInRegionFromBoundary = RetVal.Clone
    End Function
    ''' <summary>
    ''' Quads between two paths of the same length (1-based), pairing point i of each: the quad i
    ''' joins points i and i + 1 of both paths, in the corner order of GenerateMeshFrom4Points.
    ''' </summary>
    Function MakeQuadsFromTwoPaths(ByVal inPath1() As sGMPoint, ByVal inPath2() As sGMPoint, _
                                   Optional ByVal inDispTag As String = "", _
                                   Optional ByVal isWindingPositive As Boolean = True) As sGMArea()
        ' Paths of different lengths are paired only up to the shorter one. n points give n - 1
        ' quads in elements 1..n - 1, and element 0 stays unused even when n is 0 or 1.
        Dim n As Integer = Math.Min(inPath1.GetUpperBound(0), inPath2.GetUpperBound(0))
        Dim outAreas(Math.Max(n - 1, 0)) As sGMArea
        For i As Integer = 1 To n - 1
            outAreas(i) = GenerateMeshFrom4Points(inPath1(i), inPath1(i + 1), inPath2(i), inPath2(i + 1), isWindingPositive)
            outAreas(i).DispTag = inDispTag
            outAreas(i).Alive = True
        Next i
        Return outAreas
    End Function

    ''' <summary>
    ''' One quad per cell of a grid of points (indices 1 to the upper bounds of both dimensions),
    ''' cell (i, j) joining points (i, j), (i + 1, j), (i, j + 1) and (i + 1, j + 1) in the corner
    ''' order of GenerateMeshFrom4Points. The quads come back 1-based, row i after row i.
    ''' </summary>
    Function GenerateMeshFromPointArray(ByVal inPts(,) As sGMPoint, _
                                        Optional ByVal isCCW As Boolean = True, _
                                        Optional ByVal inDispTag As String = "") As sGMArea()
        ' nU and nV are upper bounds, so a grid of 3 by 4 points gives 2 * 3 = 6 quads. Math.Max
        ' keeps the count at zero for grids with fewer than two rows or columns.
        Dim nU As Integer = inPts.GetUpperBound(0)
        Dim nV As Integer = inPts.GetUpperBound(1)
        Dim nQuads As Integer = Math.Max(nU - 1, 0) * Math.Max(nV - 1, 0)
        Dim outAreas(nQuads) As sGMArea
        Dim k As Integer = 0
        For i As Integer = 1 To nU - 1
            For j As Integer = 1 To nV - 1
                k += 1
                ' k follows the loop order, so the quad for cell (i, j) is k = (i - 1) * (nV - 1)
                ' + j.
                outAreas(k) = GenerateMeshFrom4Points(inPts(i, j), inPts(i + 1, j), inPts(i, j + 1), inPts(i + 1, j + 1), isCCW)
                outAreas(k).DispTag = inDispTag
                outAreas(k).Alive = True
            Next j
        Next i
        Return outAreas
    End Function

    ''' <summary>
    ''' Puts four points into one quad, expecting them in grid order: inPt1 and inPt2 along the
    ''' first direction, inPt3 and inPt4 one step along the second. DispTag and Alive are left for
    ''' the caller, as MakeQuadsFromTwoPaths and GenerateMeshFromPointArray set them.
    ''' </summary>
    Function GenerateMeshFrom4Points(ByVal inPt1 As sGMPoint, ByVal inPt2 As sGMPoint, _
    ByVal inPt3 As sGMPoint, ByVal inPt4 As sGMPoint, Optional ByVal isCCW As Boolean = True) As sGMArea
        Dim N As Long
        Dim recArea As sGMArea
        N = 4
        ReDim recArea.Points.Points(N)
        ' isCCW walks the cell edge as 1, 2, 4, 3, which is counterclockwise when the grid
        ' directions are +X and +Y. False walks 1, 3, 4, 2, the reverse way round.
        If isCCW Then
            recArea.Points(1) = inPt1
            recArea.Points(2) = inPt2
            recArea.Points(3) = inPt4 'Pt3 and Pt4 are switched
            recArea.Points(4) = inPt3
        Else
            recArea.Points(1) = inPt1
            recArea.Points(2) = inPt3
            recArea.Points(3) = inPt4
            recArea.Points(4) = inPt2
        End If
        GenerateMeshFrom4Points = recArea
    End Function
    ''' <summary>
    ''' Meshes a pipe of radius inR bent sharply by inAngle degrees as two straight legs of lengths
    ''' inL1 and inL2, each cut so that their cut ends meet at the origin. inLMesh sets the axial
    ''' element size, and inDMesh the size around the circumference.
    ''' </summary>
    Function MeshPipeSharpBend(inR As Double, inL1 As Double, _
              inL2 As Double, inAngle As Double, _
              inLMesh As Double, _
            inDMesh As Double, _
              Optional ByVal inDispTag As String = "", _
              Optional ByVal inCloseEnds As Boolean = False) As sGMArea()
        Dim divT As Long
        Dim divL As Long
        Dim Ang As Double

        ' Axial divisions are rounded to nearest and never drop below 3. inL1 = 100 with inLMesh =
        ' 15 gives 7; with inLMesh = 50 the rounded 2 is raised to 3.
        divL = CLng(inL1 / inLMesh)
        If divL < 3 Then divL = 3
        ' Divisions around the full 360 degrees, at least 16 and rounded up to a multiple of 8;
        ' inR = 10 with inDMesh = 5 gives 16. Both legs share this count, so their nodes around
        ' the circumference match.
        divT = CalculateDivTForMeshSize(inR, 0, 360, inDMesh, 16, 8)
        ' Each leg takes half the bend, so both cut planes lie on the bisector and the two cut
        ' outlines coincide.
        Ang = inAngle / 2 'Required for proer mesh projection
        Dim LeftPipe As sGMAreas
        LeftPipe.Areas = MeshPipeCutOnRightEnd(inR, inL1, Ang, divT, divL, inDispTag)
        ' The first leg runs along +X from 0 with its cut centred near inL1, so this shift brings
        ' the cut to the origin and the leg to -X.
        LeftPipe.Move(-inL1, 0, 0)

        Dim BentPipe As sGMAreas
        BentPipe.AddAreas(LeftPipe.Areas)
        divL = CLng(inL2 / inLMesh)
        If divL < 3 Then divL = 3
        LeftPipe.Areas = MeshPipeCutOnRightEnd(inR, inL2, Ang, divT, divL, inDispTag)
        Dim mat As sMatrix
        ' A half turn about X combined with a half turn about Z is a half turn about Y, sending
        ' (x, y, z) to (-x, y, -z). The second leg then points along -X with its cut near -inL2,
        ' which the Move below brings to the origin.
        mat = sMatrix.RotationX(Math.PI) '180
        mat = sMatrix.Multiply(mat, sMatrix.RotationZ(Math.PI))
        LeftPipe.TransformByMatrix(mat)
        LeftPipe.Move(inL2, 0, 0)
        ' Rotating the second leg by -inAngle about the Z axis, which passes through the shared
        ' cut, opens the bend to its full angle.
        mat = sMatrix.RotationZ(cApp.DegToRadDouble(-inAngle))
        LeftPipe.TransformByMatrix(mat)
        BentPipe.AddAreas(LeftPipe.Areas)
        Return BentPipe.Areas
    End Function

    ''' <summary>
    ''' Meshes a pipe of radius inR along X, square at X = 0, whose right end is cut by a plane
    ''' tilted inAngle degrees with the cut centred on X = inL. It meshes a flat strip, X being
    ''' axial position and Y the angle in degrees, then wraps the strip onto the cylinder with
    ''' inDivT divisions around and inDivL along.
    ''' </summary>
    Function MeshPipeCutOnRightEnd(inR As Double, inL As Double, _
              inAngle As Double, inDivT As Long, inDivL As Long, _
              Optional inDispTag As String = "", _
              Optional ByVal CloseEnds As Boolean = False, _
              Optional ByVal inT1 As Double = 0, _
              Optional ByVal inT2 As Double = 360) As sGMArea()
        Dim i As Long
        Dim j As Long
        'Exterior Points
        Dim pathL() As sGMPoint
        Dim tanY1() As sGMPoint
        Dim tanY2() As sGMPoint
        Dim pathT() As sGMPoint
        Dim divYArr() As Double
        Dim divXArr() As Double
        Dim arr1(,) As sGMPoint

        Dim Bnd As sGMLine
        Dim pCut As sGMPoint
        Dim nMax As Long
        Dim LenL As Double

        divXArr = GenerateRegularInterval(0, 1, inDivL)

        divYArr = GenerateRegularInterval(0, 1, inDivT)
        ' Half the axial spread of the cut: the pipe ends at inL - LenL at angle 0 and at inL +
        ' LenL at angle 180. inR = 10 and inAngle = 45 give 10, so the cut runs from 90 to 110 for
        ' inL = 100.
        LenL = inR * Math.Tan(cApp.DegToRadDouble(inAngle))

        ' The cut outline over 0..360 degrees, shifted so that its shortest point sits at inL -
        ' LenL.
        pathT = PathFromCylinderCut(inR, inAngle, 0, 360, divYArr)
        Dim arrPipeEdge As sGMPoints
        arrPipeEdge.Points = pathT
        arrPipeEdge.Move(inL - LenL, 0, 0)
        pathT = arrPipeEdge.Points
        nMax = UBound(pathT)
        ' Bottom edge of the strip at angle 0, from X = 0 to the first cut point; the next edge
        ' does the same at angle 360.
        Bnd.Pt2 = pathT(1)
        Bnd.Pt1.Model.X = 0
        Bnd.Pt1.Model.Y = Bnd.Pt2.Model.Y
        tanY1 = PathFromLineUsingUnitInterval(Bnd, divXArr)
        Bnd.Pt2 = pathT(nMax)
        Bnd.Pt1.Model.X = 0
        Bnd.Pt1.Model.Y = Bnd.Pt2.Model.Y
        tanY2 = PathFromLineUsingUnitInterval(Bnd, divXArr)

        ' Square left end at X = 0, from angle 0 to 360, with the same divisions as the cut edge.
        Bnd.Pt1.Model.X = 0
        Bnd.Pt1.Model.Y = pathT(1).Model.Y
        Bnd.Pt2.Model.X = 0
        Bnd.Pt2.Model.Y = pathT(nMax).Model.Y
        pathL = PathFromLineUsingUnitInterval(Bnd, divYArr)

        ' Bottom, top, left and cut edges feed the blend; they meet at the corners because each
        ' was built from pathT's end points.
        arr1 = GenPointsInRegionFromBoundary(tanY1, tanY2, pathL, pathT, divXArr, divYArr)

        Dim pipeE As sGMAreas
        pipeE.Areas = GenerateMeshFromPointArray(arr1, True, inDispTag)
        Dim RRatio As Double
        ' Scaling Y by inR / cApp.PI180 turns angle in degrees into arc length on the cylinder.
        RRatio = inR / cApp.PI180
        pipeE.Scale(1, RRatio, 1)
        ' The strip's X extent runs from 0 to inL + LenL, the farthest cut point, so passing that
        ' length leaves X unscaled in the wrap.
        LenL = inL + LenL
        pipeE.Areas = WrapMeshOnCylinder(pipeE.Areas, inR, 0, 360, 0, LenL)
        ' The quarter turn is about X, the pipe axis, so it only moves where the wrap's angle 0
        ' seam lies; the axis stays put.
        pipeE.TransformByMatrix(sMatrix.RotationX(Math.PI / 2))
        MeshPipeCutOnRightEnd = pipeE.Areas
    End Function
    ''' <summary>
    ''' Meshes a rectangular tube of width inXW and height inXH, bent by inAngle degrees about Z, as
    ''' two legs from MeshTubeCutByPlane. Each leg is cut at half the angle so the cut ends meet at
    ''' the origin; the layout follows MeshPipeSharpBend.
    ''' </summary>
    Function MeshRectangularTubeBend(inL1 As Double, inL2 As Double, _
                                    inAngle As Double, _
                                    inXW As Double, inXH As Double, _
                                    inDivW As Long, inDivH As Long, _
                                    inDivL1 As Long, inDivL2 As Long, _
                                    Optional ByVal inDispTag As String = "") As sGMArea()
        Dim Ang As Double
        Dim LenA() As sGMArea
        Dim LenB() As sGMArea
        Dim LenC() As sGMArea
        Dim LRect As Double
        Dim LRect1 As Double
        Dim LRect2 As Double

        ' Dividing by cApp.PI180 gives radians; the factor 2 makes Ang half the bend.
        Ang = inAngle / (2 * cApp.PI180)
        LRect = inXW * Math.Tan(Ang)
        LRect1 = inL1 + LRect / 2
        LRect2 = inL2 + LRect / 2
        Dim LeftTube As sGMAreas
        Dim RightTube As sGMAreas
        Dim BentTube As sGMAreas
        Dim mat As sMatrix

        ' Each leg's cut is centred near X = inL, so the first leg is shifted by -inL1 to bring
        ' its cut to the origin.
        LeftTube.Areas = MeshTubeCutByPlane(inXW, inXH, inL1, 0.5 * inAngle, inDivW, inDivH, inDivL1, inDispTag)
        LeftTube.Move(-inL1, 0, 0)

        BentTube.AddAreas(LeftTube.Areas)

        LeftTube.Areas = MeshTubeCutByPlane(inXW, inXH, inL2, 0.5 * inAngle, inDivW, inDivH, inDivL2, inDispTag)
        ' Half turns about Z and X combine into a half turn about Y, (x, y, z) to (-x, y, -z), so
        ' the second leg points along -X until the Move brings its cut to the origin.
        mat = sMatrix.RotationZ(Math.PI) '180
        mat = sMatrix.Multiply(mat, sMatrix.RotationX(Math.PI))
        LeftTube.TransformByMatrix(mat)
        LeftTube.Move(inL2, 0, 0)
        ' -2 * Ang is -inAngle in radians, which opens the second leg about the Z axis through the
        ' shared cut.
        mat = sMatrix.RotationZ(-2 * Ang)
        LeftTube.TransformByMatrix(mat)
        BentTube.AddAreas(LeftTube.Areas)
        Return BentTube.Areas
    End Function
    ''' <summary>
    ''' Meshes an open rectangular tube, inXW across in Y and inXH in Z, along X from 0, with its
    ''' right end cut by a vertical plane tilted inAngle degrees. The wall at Y = -inXW / 2 ends up
    ''' longer than the wall at Y = +inXW / 2. Top and bottom are trapezoids; the two walls are
    ''' rectangles of different lengths.
    ''' </summary>
    Function MeshTubeCutByPlane(inXW As Double, inXH As Double, _
                                    inL As Double, ByVal inAngle As Double, _
                                    inDivW As Long, inDivH As Long, _
                                   inDivL As Long, _
                                   Optional ByVal inDispTag As String = "") As sGMArea()
        Dim LenOld As Double
        Dim LRect As Double
        Dim LCutH As Double
        Dim LCutV As Double
        Dim Area1() As sGMArea
        Dim mat As sMatrix

        ' Difference in length between the two walls; inXW = 10 and inAngle = 45 give 10.
        LenOld = inXW * Math.Tan(inAngle / cApp.PI180)
        ' Length of the long wall, chosen so the two walls average inL: with inL = 100 and LenOld
        ' = 10 they are 105 and 95.
        LRect = inL + 0.5 * LenOld
        LCutH = 0
        Dim RectTube As sGMAreas
        ' Top face: since LCutH is 0, the trapezoid's edge at Y = +inXW / 2 is shortened by LenOld
        ' only at its right end.
        RectTube.Areas = MeshTrepezoidInQuads(LRect, inXW, LCutH, LenOld, inDivL, inDivW, inDispTag)
        'Connect Two Areas On Top

        RectTube.Move(0, 0, 0.5 * inXH)
        Dim ReturnRectTube As sGMAreas
        ReturnRectTube.AddAreas(RectTube.Areas)
        ' The bottom face is shortened at its left end instead, because the half turn about Y
        ' below mirrors X, bringing the short end to the right under the top's.
        RectTube.Areas = MeshTrepezoidInQuads(LRect, inXW, LenOld, LCutH, inDivL, inDivW, inDispTag)
        Dim newMat As sMatrix
        newMat = sMatrix.RotationY(Math.PI) '180
        RectTube.TransformByMatrix(newMat)
        RectTube.Move(0, 0, -0.5 * inXH)
        ReturnRectTube.AddAreas(RectTube.Areas)
        ' Two Sides
        RectTube.Areas = MeshRectangleInQuads(LRect, inXH, inDivL, inDivH, inDispTag)
        ' Turns the long wall into the XZ plane; the short wall reuses this matrix with one more
        ' half turn about X, so its normal faces the other way in Y.
        mat = sMatrix.RotationX(Math.PI / 2)
        mat = sMatrix.Multiply(mat, sMatrix.RotationX(Math.PI))
        RectTube.TransformByMatrix(mat)
        'Shift left 1/2 Width
        RectTube.Move(0, -0.5 * inXW, 0)
        ReturnRectTube.AddAreas(RectTube.Areas)
        ' The wall at Y = +inXW / 2 is shorter by LenOld. Built centred, it is moved by LDef =
        ' -LenOld / 2 so its left end lines up with the long wall's at -LRect / 2.
        RectTube.Areas = MeshRectangleInQuads(LRect - (LCutH + LenOld), inXH, inDivL, inDivH, inDispTag)
        mat = sMatrix.Multiply(mat, sMatrix.RotationX(Math.PI))
        RectTube.TransformByMatrix(mat)
        'Find Bounderies for a trepezoid
        Dim LDef As Double
        LDef = (LCutH - LenOld) / 2
        RectTube.Move(LDef, 0.5 * inXW, 0)
        ReturnRectTube.AddAreas(RectTube.Areas)
        'Shift Along X by L
        ReturnRectTube.Move(0.5 * LRect, 0, 0)
        Return ReturnRectTube.Areas
    End Function
    ''' <summary>
    ''' Meshes a trapezoid centred on the origin. The bottom edge spans the full inW at Y = -inH /
    ''' 2; the top edge at Y = +inH / 2 is inset inTopW1 from the left and inTopW2 from the right,
    ''' and slanted sides join them. inDivX divides the bottom and top, inDivY the sides.
    ''' </summary>
    Function MeshTrepezoidInQuads(ByVal inW As Double, ByVal inH As Double, _
                ByVal inTopW1 As Double, ByVal inTopW2 As Double, _
                ByVal inDivX As Long, ByVal inDivY As Long, _
                Optional ByVal inDispTAg As String = "") As sGMArea()
        'This will generate a mesh even if top = 0 or bot = 0
        'but not if both equal 0
        Dim divX() As Double
        Dim divY() As Double
        Dim PathLChannel1() As sGMPoint 'Counter Clockwise
        Dim BUpCh1() As sGMPoint 'Counter Clockwise
        Dim BLpCh2() As sGMPoint 'Clockwise
        Dim path3() As sGMPoint  'Clockwise
        Dim Chan1AreaQ() As sGMArea
        Dim CL1(,) As sGMPoint

        Dim Bnd As sGMLine
        divX = GenerateRegularInterval(0, 1, inDivX)
        divY = GenerateRegularInterval(0, 1, inDivY)

        Bnd = New sGMLine(-inW / 2, -inH / 2, 0, inW / 2, -inH / 2, 0, "")
        PathLChannel1 = PathFromLineUsingUnitInterval(Bnd, divX)
        Bnd = New sGMLine(-inW / 2 + inTopW1, inH / 2, 0, _
                                            inW / 2 - inTopW2, inH / 2, 0, "")
        BUpCh1 = PathFromLineUsingUnitInterval(Bnd, divX)

        Bnd = New sGMLine(-inW / 2, -inH / 2, 0, -inW / 2 + inTopW1, inH / 2, 0, "")
        BLpCh2 = PathFromLineUsingUnitInterval(Bnd, divY)
        Bnd = New sGMLine(inW / 2, -inH / 2, 0, inW / 2 - inTopW2, inH / 2, 0, "")
        path3 = PathFromLineUsingUnitInterval(Bnd, divY)

        ' Each slant starts where the bottom edge ends and finishes where the top edge ends, so
        ' the four corners agree.
        CL1 = GenPointsInRegionFromBoundary(PathLChannel1, BUpCh1, BLpCh2, path3, divX, divY)

        Chan1AreaQ = GenerateMeshFromPointArray(CL1, True, inDispTAg)
        MeshTrepezoidInQuads = Chan1AreaQ
    End Function
    ''' <summary>
    ''' Meshes an inW by inH rectangle centred on the origin with inDivX by inDivY quads, using the
    ''' same boundary blend as MeshTrepezoidInQuads with vertical sides.
    ''' </summary>
    Function MeshRectangleInQuads(ByVal inW As Double, ByVal inH As Double, _
            ByVal inDivX As Long, ByVal inDivY As Long, _
            Optional ByVal inDispTag As String = "") As sGMArea()
        Dim divX() As Double
        Dim divY() As Double
        Dim PathLChannel1() As sGMPoint 'Counter Clockwise
        Dim BUpCh1() As sGMPoint 'Counter Clockwise
        Dim BLpCh2() As sGMPoint 'Clockwise
        Dim path3() As sGMPoint  'Clockwise
        Dim Chan1AreaQ() As sGMArea
        Dim CL1(,) As sGMPoint

        Dim Bnd As sGMLine
        divX = GenerateRegularInterval(0, 1, inDivX)
        divY = GenerateRegularInterval(0, 1, inDivY)

        Bnd = New sGMLine(-inW / 2, -inH / 2, 0, inW / 2, -inH / 2, 0, "")
        PathLChannel1 = PathFromLineUsingUnitInterval(Bnd, divX)
        Bnd = New sGMLine(-inW / 2, inH / 2, 0, inW / 2, inH / 2, 0, "")
        BUpCh1 = PathFromLineUsingUnitInterval(Bnd, divX)

        Bnd = New sGMLine(-inW / 2, -inH / 2, 0, -inW / 2, inH / 2, 0, "")
        BLpCh2 = PathFromLineUsingUnitInterval(Bnd, divY)
        Bnd = New sGMLine(inW / 2, -inH / 2, 0, inW / 2, inH / 2, 0, "")
        path3 = PathFromLineUsingUnitInterval(Bnd, divY)

        CL1 = GenPointsInRegionFromBoundary(PathLChannel1, BUpCh1, BLpCh2, path3, divX, divY)
        Chan1AreaQ = GenerateMeshFromPointArray(CL1, True, inDispTag)
        Return Chan1AreaQ.Clone
    End Function
    ''' <summary>
    ''' Meshes an inW by inH plate centred on the origin with a centred inW1 by inH1 rectangular
    ''' hole, as four trapezoidal bands whose slanted ends meet along the lines from the hole's
    ''' corners to the plate's corners.
    ''' </summary>
    Function MeshRectangleWithRectHoleInCenter(ByVal inW As Double, _
                                                    ByVal inH As Double, _
                                                    ByVal inW1 As Double, _
                                                    ByVal inH1 As Double, _
                      ByVal inDivX As Long, ByVal inDivY As Long, _
                      ByVal inDivT As Long, _
                      Optional ByVal inDispTag As String = "", _
                      Optional ByVal CloseHole As Boolean = False) As sGMArea()
        'closeHole = false leaves a rectangle hole
        'CloseHole = True fills the hole with a rectangular mesh
        Dim LenH As Double
        Dim RectW As Double
        Dim CloseHoleLenY As Double
        Dim CloseHoleLenX As Double
        Dim Area1() As sGMArea
        Dim Area0 As sGMAreas
        Dim Area2 As sGMAreas

        Dim Area3 As sGMAreas
        Dim nAreas As Long
        Dim mat As sMatrix

        ' With nAreas still 0, Areas gets only the element at index 0.
        ReDim Area0.Areas(nAreas)
        ' LenH is the depth of the bottom and top bands and RectW that of the side bands; inW =
        ' 100, inH = 60, inW1 = 40 and inH1 = 20 give 20 and 30.
        LenH = 0.5 * (inH - inH1)
        RectW = 0.5 * (inW - inW1)
        ' Bottom band: full width inW, inset RectW at both ends, so its inner edge is inW - 2 *
        ' RectW = inW1 long, 40 in the example.
        Area2.Areas = MeshTrepezoidInQuads(inW, LenH, RectW, RectW, inDivX, inDivT)
        ' Centres the band at Y = -(inH - LenH) / 2, so it spans from the plate's edge to the
        ' hole's: -20 in the example, covering -30 to -10.
        Area2.Move(0, -0.5 * (inH - LenH), 0)
        Area3 = Area2.Duplicate
        Area0.AddAreas(Area3.Areas)
        ' The rotated copy supplies the band on the opposite side.
        Area2.RotateAboutZ(-1, 0)
        Area3 = Area2.Duplicate
        Area0.AddAreas(Area3.Areas)

        ' Side band: inH long, RectW deep, inset LenH at each end, so its inner edge is inH1 long
        ' (20 in the example). It is then turned and moved to X = -(inW - RectW) / 2.
        Area2.Areas = MeshTrepezoidInQuads(inH, RectW, LenH, LenH, inDivY, inDivT)
        Area2.RotateAboutZ(0, 1)
        Area2.Move(-0.5 * (inW - RectW), 0, 0)
        Area3 = Area2.Duplicate
        Area0.AddAreas(Area3.Areas)
        Area2.RotateAboutZ(-1, 0)
        Area3 = Area2.Duplicate
        Area0.AddAreas(Area3.Areas)
        ' The fill uses inDivX by inDivY, the same divisions as the bands' inner edges, so its
        ' edge nodes fall on theirs.
        If CloseHole Then
            Area2.Areas = MeshRectangleInQuads(inW1, inH1, inDivX, inDivY, 0)
            Area3 = Area2.Duplicate
            Area0.AddAreas(Area3.Areas)
        End If
        Return Area0.Areas
    End Function
    ''' <summary>
    ''' Meshes an inW by inH plate centred on the origin with a centred circular hole of radius inR.
    ''' It uses four pieces, each lying between an arc of the hole and one straight side of the
    ''' plate, and the pieces meet along the plate's diagonals.
    ''' </summary>
    Function MeshRectangleWithCircleHoleInCenter(ByVal inW As Double, _
                                                    ByVal inH As Double, _
                                                    ByVal inR As Double, _
                      ByVal inDivX As Long, ByVal inDivY As Long, _
                      ByVal inDivR As Long, _
                      Optional ByVal inTh As Double = 0, _
                      Optional ByVal CloseHole As Boolean = False) As sGMArea()
        'closeHole = false leaves a circular hole
        'CloseHole = True fills the hole with a circular mesh
        Dim LDiag As Double
        Dim LenDiag As Double
        Dim Alpha As Double
        Dim Betta As Double
        Dim Area0 As sGMAreas
        Dim Area3 As sGMAreas
        Dim Area1 As sGMAreas

        Dim nAreas As Long
        Dim mat As sMatrix

        ReDim Area1.Areas(nAreas)
        ' Half the diagonal, and in degrees the angle of the corner (inW / 2, inH / 2) from +X.
        ' inW = 100 and inH = 60 give 58.31 and about 30.96, so Betta is about 59.04.
        LenDiag = Math.Sqrt((0.5 * inW) ^ 2 + (0.5 * inH) ^ 2)
        Alpha = Math.Atan(inH / inW) * cApp.PI180
        Betta = 90 - Alpha
        ' The outer chord of a piece spanning +-Alpha at the half diagonal joins two plate
        ' corners, so it lies on a side inH long; inDivY divides it.
        Area0.Areas = MeshCircleStraightSegment(inR, LenDiag, -Alpha, Alpha, inDivY, inDivR)
        Area3 = Area0.Duplicate
        Area1.AddAreas(Area3.Areas)
        Area0.RotateAboutZ(-1, 0)
        Area3 = Area0.Duplicate
        Area1.AddAreas(Area3.Areas)
        ' A chord spanning +-Betta lies on a side inW long, so this piece uses inDivX and, after
        ' rotation, supplies the pieces on the two inW-long sides.
        Area0.Areas = MeshCircleStraightSegment(inR, LenDiag, -Betta, Betta, inDivX, inDivR)
        Area0.RotateAboutZ(0, -1)
        Area3 = Area0.Duplicate
        Area1.AddAreas(Area3.Areas)
        Area0.RotateAboutZ(-1, 0)
        Area3 = Area0.Duplicate
        Area1.AddAreas(Area3.Areas)
        ' The filling disc takes 2 * (inDivX + inDivY) divisions around; MeshCircleInQuads splits
        ' them into quarters.
        If CloseHole Then
            Area0.Areas = MeshCircleInQuads(inR, 2 * (inDivX + inDivY), inTh)
            Area3 = Area0.Duplicate
            Area1.AddAreas(Area3.Areas)
        End If
        Return Area1.Areas
    End Function
    ''' <summary>
    ''' Meshes part of a sphere of radius inR. An arc from inTy1 to inTy2 degrees in the XZ plane
    ''' forms a meridian, and each of its segments is swept about Z from inTz1 to inTz2 degrees into
    ''' a band of quads. inMaxMeshSize sets the element size in both directions.
    ''' </summary>
    Function MeshSphericalDome(ByVal inR As Double, _
                                  ByVal inTy1 As Double, ByVal inTy2 As Double, _
                                  ByVal inTz1 As Double, ByVal inTz2 As Double, _
                                  ByVal inMaxMeshSize As Double, _
                                        ByVal inDispTag As String) As sGMArea()
        'An extrusion of an Circle to the sphere.
        'inTy1, inTy2 the start and end angles on the y = Osb coordinate
        'inTz1, inTz2 the start and end angles on the z = Asb coordinate
        Dim pathE() As sGMPoint
        Dim pathE1() As sGMPoint
        Dim lineE() As sGMLine
        Dim Area1() As sGMArea
        Dim Bnd As sGMLine
        Dim divT As Long  'number of extrusion divisions
        Dim divL As Long
        Dim divY As Double
        Dim i As Long
        Dim nMax As Long
        ' Counts come from arc lengths, at least 4 and rounded up to even. For inR = 10 over 90
        ' degrees with size 2: 15.71 / 2 = 7.85, rounded to 8, which is already even.
        divT = CalculateDivTForMeshSize(inR, inTy1, inTy2, inMaxMeshSize, 4, 2)
        divL = CalculateDivTForMeshSize(inR, inTz1, inTz2, inMaxMeshSize, 4, 2)

        ' Angle step of the sweep; for a whole-degree span, ExtrudeLineToQuadsInPolarZ divides the
        ' span by it again and gets back divL steps.
        divY = (inTz2 - inTz1) / divL
        pathE1 = GenPathCircleArcXY(inR, inTy1, inTy2, divT)
        'made into a vertical path
        For i = 1 To pathE1.GetUpperBound(0)
            ' Moves the XY arc into the XZ plane: Y becomes the height Z, and X stays as the
            ' distance from the Z axis that serves as the sweep radius.
            With pathE1(i)
                .Model.Z = .Model.Y
                .Model.Y = 0
            End With
        Next i
        ' n meridian points give n - 1 segments, each swept separately; neighbouring bands share a
        ' boundary circle.
        lineE = ConvertPointsToLines(pathE1)
        Dim retQua As sGMAreas
        Dim YTemp As Double
        Dim XTemp As Double
        YTemp = pathE1(1).Model.Z
        XTemp = pathE1(1).Model.X
        'extrude paths
        nMax = UBound(lineE)
        For i = 1 To nMax
            Area1 = ExtrudeLineToQuadsInPolarZ(lineE(i), inTz1, inTz2, divY, _
                       inDispTag, True)
            retQua.AddAreas(Area1)
        Next i
        MeshSphericalDome = retQua.Areas
    End Function
    ''' <summary>
    ''' Meshes an open circular pipe of radius inR along X from 0 to inL, with inTDiv divisions
    ''' around and inLDiv along. The flat unit square is rescaled by WrapMeshOnCylinder, so its size
    ''' does not matter.
    ''' </summary>
    Function MeshCircularPipe(inR As Double, inL As Double, inTDiv As Long, _
           inLDiv As Long, _
            Optional ByVal inDispTag As String = "") As sGMArea()

        Dim Ang1 As Double
        Dim Area0(0) As sGMArea
        ' convert the coordinates into polar (shift x and theta)
        'mesh theta and convert to tube
        Area0 = MeshRectangleInQuads(1, 1, inLDiv, inTDiv, inDispTag)
        Area0 = WrapMeshOnCylinder(Area0, inR, 0, 360, 0, inL)
        MeshCircularPipe = Area0
    End Function
    ''' <summary>
    ''' Meshes the region between an arc of radius inArcR about the origin and the line X = inW.
    ''' Horizontal lines at inShiftY - inH / 2 and inShiftY + inH / 2 bound it below and above. The
    ''' arc and right side get divH divisions, the horizontal sides divW.
    ''' </summary>
    Function MeshRectangleCutByArcShifted(inW As Double, inH As Double, _
                                            ByVal inArcR As Double, _
                            ByVal inShiftY As Double, _
                            inMeshSize As Double, Optional inDispTag As String = "") As sGMArea()
        Dim Bnd As sGMLine
        'top quadilaterals
        Dim LineDiag() As sGMPoint
        Dim LineH() As sGMPoint
        Dim LineV() As sGMPoint
        Dim PathArc() As sGMPoint
        'bottom quadrtaleral
        Dim LineDiagB() As sGMPoint
        Dim LineHB() As sGMPoint
        Dim LineVB() As sGMPoint
        Dim AreasPoints(,) As sGMPoint
        Dim Area4Q() As sGMArea
        Dim divW As Long
        Dim divH As Long
        Dim divV() As Double
        Dim divH1() As Double
        Dim AngT1 As Double
        Dim AngT2 As Double
        Dim divT() As Double
        Dim y1 As Double 'y coordinate = yShift - inH /2
        Dim X1 As Double 'the x-coordinate at which y = yShift - inH/2
        Dim y2 As Double
        Dim X2 As Double
        'Determine Distance L1 for Arc Cut
        ' L1 ^ 2 + y1 ^ 2 = R ^ 2
        ' L1 = +- sqrt(R^2 - y1^2)
        divW = CalculateDivLForMeshSize(inW - 0.75 * inArcR, inMeshSize, 2)
        divH = CalculateDivLForMeshSize(inH, inMeshSize, 2)
        ' divW is computed from inW - 0.75 * inArcR rather than from the horizontal edge lengths;
        ' both counts are at least 2.
        divV = GenerateRegularInterval(0, 1, divW)
        divH1 = GenerateRegularInterval(0, 1, divH)
        'X and Y coordinates for bottom layer of meshes
        y1 = inShiftY - inH / 2
        ' X where the lower line meets the circle. |y1| must not exceed inArcR, as only y2 is
        ' clamped. inArcR = 10, inShiftY = 0 and inH = 10 give y1 = -5 and X1 = 8.66.
        X1 = Math.Sqrt(inArcR ^ 2 - y1 ^ 2)
        y2 = inShiftY + inH / 2
        If y2 > inArcR Then y2 = inArcR ' limited to R so that sqrt can be calculated
        X2 = Math.Sqrt(inArcR ^ 2 - y2 ^ 2)
        Bnd = New sGMLine(X1, y1, 0, inW, y1, 0, "")
        LineH = PathFromLineUsingUnitInterval(Bnd, divV)
        Bnd = New sGMLine(X2, y2, 0, inW, y2, 0, "")
        LineHB = PathFromLineUsingUnitInterval(Bnd, divV)
        'Determine angles at the cut points
        AngT1 = Math.Atan(y1 / X1) * cApp.PI180
        ' X1 and X2 are non-negative, so Atan(Y / X) gives the arc's end angles within -90..90
        ' degrees; the example gives -30 and 30. When y2 is clamped to inArcR, X2 is 0, the
        ' quotient is +Infinity and AngT2 is 90.
        AngT2 = Math.Atan(y2 / X2) * cApp.PI180
        'Line to Arc  Segments
        LineDiag = PathFromArcUsingUnitInterval(inArcR, inArcR, AngT1, AngT2, divH1)

        'Right top and bottom
        Bnd = New sGMLine(inW, y1, 0, inW, y2, 0, "")
        LineV = PathFromLineUsingUnitInterval(Bnd, divH1)
        'Mesh Top Area
        AreasPoints = GenPointsInRegionFromBoundary(LineH, LineHB, LineDiag, _
                                                LineV, divV, divH1)
        ' Horizontal lines run along U from the arc to X = inW, while the arc and the right edge
        ' run along V from bottom to top, so the corners agree.
        MeshRectangleCutByArcShifted = GenerateMeshFromPointArray(AreasPoints, _
                                                                    True, inDispTag)
    End Function
    ''' <summary>
    ''' Meshes an annulus between radii inR1 and inR2 as four quarter sectors from
    ''' MeshCircleSegment, each turned into place about Z; inDivR divides the ring radially.
    ''' </summary>
    Function MeshCircleWithCircleHole(inR1 As Double, inR2 As Double, _
                               inDivT As Long, inDivR As Long, _
                               Optional ByVal inDispTag As String = "", _
                               Optional ByVal CloseHole As Boolean = False) As sGMArea()
        Dim divCubeW As Long
        Dim divCubeH As Long
        Dim DivQTor() As Double
        Dim divC() As Double
        Dim divH As Double
        Dim divCubeR As Double
        Dim Theta As Double
        Dim RCube As Double
        Dim Area0 As sGMAreas
        Dim Area2 As sGMAreas
        Dim i As Integer
        Theta = 45
        ' Each quarter gets a quarter of inDivT, truncated: inDivT = 18 gives 4 per quarter and 16
        ' in all.
        divCubeH = Int(inDivT / 4)

        Area0.Areas = MeshCircleSegment(inR1, inR2, 0, 90, divCubeH, inDivR, inDispTag)
        Area2.AddAreas(Area0.Areas)
        'rotate the segment by 90 deg and extend mesh
        Area0.Areas = MeshCircleSegment(inR1, inR2, 0, 90, divCubeH, inDivR, inDispTag)
        ' Quarter turns about Z in radians place the copies at 90, 180 and 270 degrees, so each
        ' copy's radial edges fall on its neighbours'.
        Area0.TransformByMatrix(sMatrix.RotationZ(Math.PI / 2))
        Area2.AddAreas(Area0.Areas)
        Area0.Areas = MeshCircleSegment(inR1, inR2, 0, 90, divCubeH, inDivR, inDispTag)
        Area0.TransformByMatrix(sMatrix.RotationZ(Math.PI))
        Area2.AddAreas(Area0.Areas)
        Area0.Areas = MeshCircleSegment(inR1, inR2, 0, 90, divCubeH, inDivR, inDispTag)
        Area0.TransformByMatrix(sMatrix.RotationZ(Math.PI * 3 / 2))
        Area2.AddAreas(Area0.Areas)
        Dim mat As sMatrix
        ' The final half turn about Y mirrors X and Z for the whole ring.
        mat = sMatrix.RotationY(Math.PI)
        Area2.TransformByMatrix(mat)

        MeshCircleWithCircleHole = Area2.Areas
    End Function
    ''' <summary>
    ''' Meshes a disc of radius inR with a centred inW by inH rectangular hole, as four pieces from
    ''' MeshStraightCircleSegment. Each piece lies between one hole side, as a straight inner edge,
    ''' and an arc of the outer circle.
    ''' </summary>
    Function MeshCircleWithRectangleHole(inR As Double, inW As Double, _
        inH As Double, inDivX As Long, inDivY As Long, _
        inDivR As Long, _
        Optional ByVal inTh As Double = 0, _
        Optional ByVal CloseHole As Boolean = False) As sGMArea()

        Dim Theta As Double
        Dim CubeW As Double
        Dim Betta As Double
        'Triangle area duplicated four times with a diagonal side rectangle opening
        Dim Tri1 As sGMAreas
        Dim Tri2 As sGMAreas

        Dim newTri As sGMAreas
        Dim nAreas As Long
        Dim R As Double    'diagonal length
        Dim Alpha As Double
        ReDim newTri.Areas(nAreas)
        ' The hole's half diagonal and corner angle; at radius R, a piece spanning +-Alpha has an
        ' inner chord joining two hole corners, which lies on a hole side.
        R = Math.Sqrt((0.5 * inW) ^ 2 + (0.5 * inH) ^ 2)
        Alpha = Math.Atan(inH / inW) * cApp.PI180
        Betta = 90 - Alpha
        ' Pieces spanning +-Alpha sit on the inH-long sides and use inDivY; those spanning +-Betta
        ' sit on the inW-long sides and use inDivX.
        Tri1.Areas = MeshStraightCircleSegment(R, inR, -Alpha, Alpha, inDivY, inDivR)
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)
        Tri1.RotateAboutZ(-1, 0)

        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        Tri1.Areas = MeshStraightCircleSegment(R, inR, -Betta, Betta, inDivX, inDivR)
        Tri1.RotateAboutZ(0, -1)

        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        Tri1.RotateAboutZ(-1, 0)
        newTri.AddAreas(Tri1.Areas)

        Return newTri.Areas
    End Function
    ''' <summary>
    ''' Meshes the region between a straight inner edge and an outer arc. The inner edge is a chord
    ''' joining radius-inR1 points at inT1 and inT2 degrees; the outer edge is the arc of radius
    ''' inR2 over the same angles. inDivT divides along both, inDivR between them.
    ''' </summary>
    Function MeshStraightCircleSegment(inR1 As Double, inR2 As Double, _
                               inT1 As Double, inT2 As Double, _
                               inDivT As Long, inDivR As Long) As sGMArea()
        Dim Path1() As sGMPoint
        Dim Path2() As sGMPoint
        Dim Path3() As sGMPoint
        Dim Path4() As sGMPoint
        Dim AreasPoints(,) As sGMPoint
        Dim UBound2 As Long
        Dim AreasQuad() As sGMArea

        Dim Bnd As sGMLine
        ' Generate Vertical Definitions which are divided by odd integer number
        Dim divR() As Double
        Dim divA() As Double

        divR = GenerateRegularInterval(0, 1, inDivR)

        divA = GenerateRegularInterval(0, 1, inDivT)
        Path2 = PathFromArcUsingUnitInterval(inR1, inR1, inT1, inT2, divA)
        Path4 = PathFromArcUsingUnitInterval(inR2, inR2, inT1, inT2, divA)
        UBound2 = UBound(Path2)

        Bnd.Pt1 = Path2(1)
        Bnd.Pt2 = Path4(1)
        Path1 = PathFromLineUsingUnitInterval(Bnd, divR)
        Bnd.Pt1 = Path2(UBound2)
        Bnd.Pt2 = Path4(UBound2)
        Path3 = PathFromLineUsingUnitInterval(Bnd, divR)

        ' The inner arc is replaced by the chord between its end points, sampled with divA so it
        ' keeps the outer arc's point count.
        Bnd.Pt1 = Path2(1)
        Bnd.Pt2 = Path2(UBound2)
        Path2 = PathFromLineUsingUnitInterval(Bnd, divA)
        ' Radial edges run along U and start on the chord's ends, so the corners agree with the V
        ' boundaries.
        AreasPoints = GenPointsInRegionFromBoundary(Path1, Path3, Path2, _
                                        Path4, divR, divA)
        AreasQuad = GenerateMeshFromPointArray(AreasPoints, True, "")
        MeshStraightCircleSegment = AreasQuad
    End Function
    ''' <summary>
    ''' Meshes an annular sector between radii inR1 and inR2 from inT1 to inT2 degrees, with inDivT
    ''' divisions along the arcs and inDivR across. For example, 10, 15 and 0..90 give a quarter
    ''' ring 5 wide.
    ''' </summary>
    Function MeshCircleSegment(inR1 As Double, inR2 As Double, _
                               inT1 As Double, inT2 As Double, _
                               inDivT As Long, inDivR As Long, _
                               Optional ByVal inDispTag As String = "") As sGMArea()
        Dim Path1() As sGMPoint
        Dim Path2() As sGMPoint
        Dim Path3() As sGMPoint
        Dim Path4() As sGMPoint
        Dim AreasPoints(,) As sGMPoint
        Dim UBound2 As Long
        Dim AreasQuad() As sGMArea

        Dim Bnd As sGMLine
        ' Generate Vertical Definitions which are divided by odd integer number
        Dim divR() As Double
        Dim divA() As Double

        divR = GenerateRegularInterval(0, 1, inDivR)

        divA = GenerateRegularInterval(0, 1, inDivT)
        Path2 = PathFromArcUsingUnitInterval(inR1, inR1, inT1, inT2, divA)
        Path4 = PathFromArcUsingUnitInterval(inR2, inR2, inT1, inT2, divA)
        UBound2 = UBound(Path2)

        ' Straight radial edges at the start and end angles close the sector; the two arcs are the
        ' V boundaries.
        Bnd.Pt1 = Path2(1)
        Bnd.Pt2 = Path4(1)
        Path1 = PathFromLineUsingUnitInterval(Bnd, divR)
        Bnd.Pt1 = Path2(UBound2)
        Bnd.Pt2 = Path4(UBound2)
        Path3 = PathFromLineUsingUnitInterval(Bnd, divR)
        AreasPoints = GenPointsInRegionFromBoundary(Path1, Path3, Path2, _
                                        Path4, divR, divA)
        AreasQuad = GenerateMeshFromPointArray(AreasPoints, True, inDispTag)
        MeshCircleSegment = AreasQuad
    End Function
    ''' <summary>
    ''' Meshes an open box tube along X from 0 to inL. Top and bottom are inL by inW rectangles at Z
    ''' = inH / 2 and -inH / 2, and the sides are inL by inH rectangles at Y = inW / 2 and -inW / 2.
    ''' A final shift by inL / 2 makes the tube start at X = 0.
    ''' </summary>
    Function MeshRectangularTube(inW As Double, inH As Double, inL As Double, _
                                    inDivW As Long, inDivH As Long, _
                                   inDivL As Long, _
                                   Optional ByVal inDispTag As String = "", _
                                   Optional ByVal CloseEnds As Boolean = False) As sGMArea()

        Dim Area1() As sGMArea
        Dim mat As sMatrix
        Dim ReturnRectTube As sGMAreas
        Dim RectTube As sGMAreas

        RectTube.Areas = MeshRectangleInQuads(inL, inW, inDivL, inDivW, inDispTag)
        RectTube.Move(0, 0, 0.5 * inH)

        ReturnRectTube.AddAreas(RectTube.Areas)

        RectTube.Areas = MeshRectangleInQuads(inL, inW, inDivL, inDivW, inDispTag)
        ' The half turn about X sends the bottom face's normal to -Z, the opposite of the top
        ' face's.
        RectTube.TransformByMatrix(sMatrix.RotationX(Math.PI))
        RectTube.Move(0, 0, -0.5 * inH)
        ReturnRectTube.AddAreas(RectTube.Areas)
        ' Two Sides
        RectTube.Areas = MeshRectangleInQuads(inL, inH, inDivL, inDivH, inDispTag)
        ' Quarter turns about X in opposite senses stand the two walls in the XZ plane, with
        ' normals facing opposite ways in Y.
        RectTube.TransformByMatrix(sMatrix.RotationX(Math.PI / 2))
        'Shift left 1/2 Width
        RectTube.Move(0, 0.5 * inW, 0)
        ReturnRectTube.AddAreas(RectTube.Areas)
        RectTube.Areas = MeshRectangleInQuads(inL, inH, inDivL, inDivH, inDispTag)
        RectTube.TransformByMatrix(sMatrix.RotationX(-Math.PI / 2))
        RectTube.Move(0, -0.5 * inW, 0)
        ReturnRectTube.AddAreas(RectTube.Areas)
        'Shift Along X by L
        ReturnRectTube.Move(0.5 * inL, 0, 0)
        Return ReturnRectTube.Areas
    End Function
    ''' <summary>
    ''' Meshes a full disc of radius inR as one deformed square grid. Four quarter arcs form the
    ''' grid's sides and meet at 0, 90, 180 and 270 degrees, which become the grid's corners.
    ''' </summary>
    Function MeshCircleInQuads(inR As Double, inNTheta As Integer, Optional ByVal inDispTag As String = "") As sGMArea()

        Dim div As Integer
        Dim divC() As Double
        Dim path1() As sGMPoint
        Dim path2() As sGMPoint
        Dim path3() As sGMPoint
        Dim path4() As sGMPoint
        Dim AreasFin(,) As sGMPoint
        ' Each side gets a quarter of inNTheta, truncated; inNTheta = 16 gives a 5 by 5 point grid
        ' and 16 quads.
        div = Int(inNTheta / 4)
        divC = GenerateRegularInterval(0, 1, div)
        ' Directions are set so the corners match. path1 runs 270 to 360 and path2 runs 180 to 90
        ' along U; path3 runs 270 to 180 and path4 runs 0 to 90 along V.
        path1 = PathFromArcUsingUnitInterval(inR, inR, 270, 360, divC)
        path2 = PathFromArcUsingUnitInterval(inR, inR, 180, 90, divC)
        path3 = PathFromArcUsingUnitInterval(inR, inR, 270, 180, divC)
        path4 = PathFromArcUsingUnitInterval(inR, inR, 0, 90, divC)
        AreasFin = GenPointsInRegionFromBoundary(path1, path2, path3, _
                                        path4, divC, divC)
        Return GenerateMeshFromPointArray(AreasFin, True, inDispTag)
    End Function
    ''' <summary>
    ''' Mirrors MeshStraightCircleSegment with the roles swapped: the arc at inR1 stays curved, and
    ''' the ends of the arc at inR2 are joined by a straight chord.
    ''' </summary>
    Function MeshCircleStraightSegment(inR1 As Double, inR2 As Double, _
                               inT1 As Double, inT2 As Double, _
                               inDivT As Long, inDivR As Long) As sGMArea()
        Dim Path1() As sGMPoint
        Dim Path2() As sGMPoint
        Dim Path3() As sGMPoint
        Dim Path4() As sGMPoint
        Dim AreasPoints(,) As sGMPoint
        Dim UBound2 As Long
        Dim AreasQuad() As sGMArea

        Dim Bnd As sGMLine
        ' Generate Vertical Definitions which are divided by odd integer number
        Dim divR() As Double
        Dim divA() As Double

        divR = GenerateRegularInterval(0, 1, inDivR)

        divA = GenerateRegularInterval(0, 1, inDivT)
        Path2 = PathFromArcUsingUnitInterval(inR1, inR1, inT1, inT2, divA)
        Path4 = PathFromArcUsingUnitInterval(inR2, inR2, inT1, inT2, divA)
        UBound2 = UBound(Path2)

        Bnd.Pt1 = Path2(1)
        Bnd.Pt2 = Path4(1)
        Path1 = PathFromLineUsingUnitInterval(Bnd, divR)
        Bnd.Pt1 = Path2(UBound2)
        Bnd.Pt2 = Path4(UBound2)
        Path3 = PathFromLineUsingUnitInterval(Bnd, divR)

        Bnd.Pt1 = Path4(1)
        Bnd.Pt2 = Path4(UBound2)
        ' The chord reuses divA, keeping the inner arc's point count; its ends are the points
        ' where the radial edges end.
        Path4 = PathFromLineUsingUnitInterval(Bnd, divA)
        AreasPoints = GenPointsInRegionFromBoundary(Path1, Path3, Path2, _
                                        Path4, divR, divA)
        AreasQuad = GenerateMeshFromPointArray(AreasPoints, True, "")
        MeshCircleStraightSegment = AreasQuad
    End Function
    ''' <summary>
    ''' Meshes a rectangular ring inW by inH with wall thickness inWallT, whose hole has rounded
    ''' corners of radius inR, from straight wall strips and quarter-ring corners. inDivT divides
    ''' across the wall in every piece, so the pieces share nodes where they join.
    ''' </summary>
    Function MeshRoundedRectRoundedHole(inW As Double, inH As Double, _
                                        inWallT As Double, inR As Double, _
                                        inDivW As Long, inDivH As Long, _
                                        inDivT As Long, inDivR As Long, _
                                        Optional ByVal inTh As Double = 0) As sGMArea()
        'Theta = 45 is the angle for initial div
        'This definition assumes a circular centered square hole removed from a rectangle
        Dim LCorner As Double
        Dim LLineSide As Double
        Dim LWidthLine As Double 'length of a horizontal line
        Dim Theta As Double
        Dim divCubeX As Long
        Dim mat As sMatrix
        Dim newTri As sGMAreas
        Dim nAreas As Long
        Dim divCubeH As Long
        ReDim newTri.Areas(nAreas)
        ' Corner centres sit LCorner in from the outer edges, leaving straight lengths LLineSide
        ' and LWidthLine; inW = 100, inH = 60, inWallT = 5 and inR = 10 give 15, 30 and 70.
        LCorner = inR + inWallT
        LLineSide = inH - 2 * LCorner
        LWidthLine = inW - 2 * LCorner
        Theta = 45
        divCubeX = Int(inDivT / 3)
        Dim Tri1 As sGMAreas
        Dim Tri2 As sGMAreas
        Dim Tri3 As sGMAreas
        'rectangular section which will be added via transform
        Tri1.Areas = MeshRectangleInQuads(inWallT, LLineSide, inDivT, inDivH, "")
        ' Right wall: inWallT wide and LLineSide tall, centred at X = (inW - inWallT) / 2 so its
        ' outer face lies on X = inW / 2; the centre is 47.5 in the example.
        Tri1.Move(0.5 * (inW - inWallT), 0, 0) 'shift up
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)
        'rotate the segment and move it to the corner
        Tri1.Areas = MeshCircleSegment(inR, LCorner, -45, 45, inDivR, inDivT, "")
        ' The corner sector spans 90 degrees. Its argument order gives inDivR divisions around and
        ' inDivT across the wall.
        Tri1.RotateAboutZ(0.707, -0.707)
        ' Moves the sector to its corner centre, (35, 15) in the example, where an outer radius of
        ' 15 reaches X = 50 and Y = 30.
        Tri1.Move(0.5 * inW - LCorner, 0.5 * inH - LCorner, 0) 'shift up
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        Tri1.Areas = MeshCircleSegment(inR, LCorner, -45, 45, inDivR, inDivT, "")
        Tri1.RotateAboutZ(0.707, 0.707)
        Tri1.Move(0.5 * inW - LCorner, -(0.5 * inH - LCorner), 0) 'shift up
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        ' The right wall and both right corners are copied and turned to supply the opposite side.
        Tri2 = newTri.Duplicate
        Tri2.RotateAboutZ(-1, 0)
        Tri3 = Tri2.Duplicate
        newTri.AddAreas(Tri3.Areas)

        ' Top and bottom walls are LWidthLine long between the corners, centred at Y = (inH -
        ' inWallT) / 2 and its negative, 27.5 in the example.
        Tri1.Areas = MeshRectangleInQuads(LWidthLine, inWallT, inDivW, inDivT)
        Tri1.Move(0, 0.5 * (inH - inWallT), 0)
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        Tri1.Areas = MeshRectangleInQuads(LWidthLine, inWallT, inDivW, inDivT)
        Tri1.Move(0, 0.5 * -(inH - inWallT), 0)
        Tri2 = Tri1.Duplicate
        newTri.AddAreas(Tri2.Areas)

        Return newTri.Areas
    End Function
    ''' <summary>
    ''' Meshes a transition surface from an inW by inH rectangle at X = 0 to a circle of radius inR
    ''' at X = inL. It uses four pieces from MeshSurfaceFromLineToArc, each joining one rectangle
    ''' side to a 90-degree arc.
    ''' </summary>
    Function MeshTubeToPipeJunction(inW As Double, inH As Double, inR As Double, _
                                        inL As Double, _
                                         inDivT As Long, inDivL As Long, _
                                         Optional ByVal inDispTag As String = "") As sGMArea()
        'created manually in FrameWave under the name Pipe_MultiCyl flange.trd
        Dim Area0 As sGMAreas
        Dim Area1 As sGMAreas

        Dim DivH As Long
        ' A quarter of inDivT, rounded, divides both each rectangle side and its arc.
        DivH = CLng(inDivT / 4)
        ' Sides of length inH lie at Z = inW / 2 before turning; the half turn about X gives the
        ' opposite one.
        Area0.Areas = MeshSurfaceFromLineToArc(inH, inW / 2, inR, inL, DivH, inDivL, 0, -45, 45, inDispTag)
        Area1.AddAreas(Area0.Areas)
        Area0.Areas = MeshSurfaceFromLineToArc(inH, inW / 2, inR, inL, DivH, inDivL, 0, -45, 45, inDispTag)
        Area0.TransformByMatrix(sMatrix.RotationX(Math.PI))
        Area1.AddAreas(Area0.Areas)

        ' Sides of length inW lie at inH / 2 and reach their places by a quarter turn and by three
        ' quarter turns about X.
        Area0.Areas = MeshSurfaceFromLineToArc(inW, inH / 2, inR, inL, DivH, inDivL, 0, -45, 45, inDispTag)
        Area0.TransformByMatrix(sMatrix.RotationX(Math.PI / 2))
        Area1.AddAreas(Area0.Areas)

        Area0.Areas = MeshSurfaceFromLineToArc(inW, inH / 2, inR, inL, DivH, inDivL, 0, -45, 45, inDispTag)
        Area0.TransformByMatrix(sMatrix.RotationX(3 * Math.PI / 2))
        Area1.AddAreas(Area0.Areas)
        Return Area1.Areas
    End Function
    ''' <summary>
    ''' Meshes a transition surface over the full 360 degrees, from a circle of radius inR1 at X = 0
    ''' to one of radius inR2 at X = inL.
    ''' </summary>
    Function MeshPipeToPipeJunction(inR1 As Double, inR2 As Double, _
                                        inL As Double, _
                                         inDivT As Long, inDivL As Long, _
                                         Optional ByVal inDispTag As String = "") As sGMArea()
        'created manually in FrameWave under the name Pipe_MultiCyl flange.trd
        Return MeshSurfaceFromArcToArc(inR1, inR2, inL, inDivT, inDivL, 0, 360, inDispTag)
    End Function

    ''' <summary>
    ''' Meshes the four walls of a transition from an inW1 by inH1 rectangle at X = 0 to an inW2 by
    ''' inH2 rectangle at X = inL. Each wall is a bilinear surface between matching sides of the two
    ''' rectangles.
    ''' </summary>
    Function MeshTubeToTubeJunction(inW1 As Double, inH1 As Double, _
                                        inW2 As Double, inH2 As Double, _
                                        inL As Double, _
                                        inDivW As Long, inDivH As Long, ByVal _
                                        inDivL As Long, _
                                        Optional ByVal inTh As Double = 0) As sGMArea()
        'created manually in FrameWave under the name Pipe_MultiCyl flange.trd
        Dim LineWall1 As sGMLine
        Dim LineWall2 As sGMLine
        Dim nAreas As Long
        Dim Area3 As sGMAreas
        Dim Area2 As sGMAreas

        ReDim Area3.Areas(nAreas)
        ' Walls at Z = +-W / 2 span the height in Y and use inDivH; the walls at Y = +-H / 2 span
        ' the width in Z and use inDivW.
        LineWall1 = New sGMLine(0, -0.5 * inH1, 0.5 * inW1, 0, 0.5 * inH1, 0.5 * inW1, "")
        LineWall2 = New sGMLine(inL, -0.5 * inH2, 0.5 * inW2, inL, 0.5 * inH2, 0.5 * inW2, "")
        Area2.Areas = MeshSurfaceFromLineToLine(LineWall1, LineWall2, inDivL, inDivH)
        Area3.AddAreas(Area2.Duplicate.Areas)

        ' Opposite walls list their lines in reverse, so their quads wind the other way.
        LineWall1 = New sGMLine(0, 0.5 * inH1, -0.5 * inW1, 0, -0.5 * inH1, -0.5 * inW1, "")
        LineWall2 = New sGMLine(inL, 0.5 * inH2, -0.5 * inW2, inL, -0.5 * inH2, -0.5 * inW2, "")
        Area2.Areas = MeshSurfaceFromLineToLine(LineWall1, LineWall2, inDivL, inDivH)
        Area3.AddAreas(Area2.Duplicate.Areas)

        LineWall1 = New sGMLine(0, 0.5 * inH1, 0.5 * inW1, 0, 0.5 * inH1, -0.5 * inW1, "")
        LineWall2 = New sGMLine(inL, 0.5 * inH2, 0.5 * inW2, inL, 0.5 * inH2, -0.5 * inW2, "")
        Area2.Areas = MeshSurfaceFromLineToLine(LineWall1, LineWall2, inDivL, inDivW)
        Area3.AddAreas(Area2.Duplicate.Areas)

        LineWall1 = New sGMLine(0, -0.5 * inH1, -0.5 * inW1, 0, -0.5 * inH1, 0.5 * inW1, "")
        LineWall2 = New sGMLine(inL, -0.5 * inH2, -0.5 * inW2, inL, -0.5 * inH2, 0.5 * inW2, "")
        Area2.Areas = MeshSurfaceFromLineToLine(LineWall1, LineWall2, inDivL, inDivW)
        Area3.AddAreas(Area2.Duplicate.Areas)
        Return Area3.Areas
    End Function
    Function MeshSurfaceFromLineToLine(inLine1 As sGMLine, inLine2 As sGMLine, _
                                            ByVal inDivX As Long, ByVal inDivY As Long, _
                                            Optional ByVal inTh As Double = 0) As sGMArea()
        'meshes a surafce from line 1 to line 2
        Dim divX() As Double
        Dim divY() As Double
        Dim PathH1() As sGMPoint 'Counter Clockwise
        Dim PathH2() As sGMPoint 'Counter Clockwise
        Dim PathV1() As sGMPoint 'Clockwise
        Dim PathV2() As sGMPoint  'Clockwise
        Dim CL1(,) As sGMPoint
        Dim Bnd As sGMLine
        divX = GenerateRegularInterval(0, 1, inDivX)
        divY = GenerateRegularInterval(0, 1, inDivY)

        Bnd.Pt1 = inLine1.Pt1
        Bnd.Pt2 = inLine2.Pt1
        PathH1 = PathFromLineUsingUnitInterval(Bnd, divX)
        Bnd.Pt1 = inLine1.Pt2
        Bnd.Pt2 = inLine2.Pt2
        PathH2 = PathFromLineUsingUnitInterval(Bnd, divX)
        PathV1 = PathFromLineUsingUnitInterval(inLine1, divY)
        PathV2 = PathFromLineUsingUnitInterval(inLine2, divY)

        ' With all four boundaries straight, the blend reduces to bilinear interpolation of the
        ' four end points.
        CL1 = GenPointsInRegionFromBoundary(PathH1, PathH2, PathV1, PathV2, divX, divY)
        Return GenerateMeshFromPointArray(CL1, True, "")
    End Function
    ''' <summary>
    ''' Meshes a surface from a straight edge at X = 0 and Z = inZ0, running along Y from -inHy / 2
    ''' to inHy / 2, to an arc of radius inR from inT1 to inT2 degrees in the plane X = inL. inDivH
    ''' divides the edge and the arc, inDivL the length between.
    ''' </summary>
    Function MeshSurfaceFromLineToArc(inHy As Double, _
                                      ByVal inZ0 As Double, _
                                   ByVal inR As Double, ByVal inL As Double, _
                                    ByVal inDivH As Long, ByVal inDivL As Long, _
                                    Optional ByVal inY0 As Double = 0, _
                                    Optional ByVal inT1 As Double = -45, _
                                    Optional ByVal inT2 As Double = 45, _
                                    Optional ByVal inDispTag As String = "") As sGMArea()
        Dim divX() As Double
        Dim divY() As Double
        Dim PathH1 As sGMPoints
        Dim PathH2 As sGMPoints
        Dim ArcPath As sGMPoints
        Dim Area3 As sGMAreas
        Dim PathArc As sGMPoints
        Dim UBoundH As Long
        Dim AreasPoints(,) As sGMPoint

        Dim LinBounday As sGMLine
        divX = GenerateRegularInterval(0, 1, inDivL)
        divY = GenerateRegularInterval(0, 1, inDivH)

        ArcPath.Points = GenPathCircleArcXY(inR, inT1, inT2, inDivH)
        ' A quarter turn about Y zeroes the arc's X and carries it into Z, so the arc lies in a
        ' plane of constant X, which Move then sets to inL.
        ArcPath.TransformByMatrix(sMatrix.RotationY(Math.PI / 2))
        ArcPath.Move(inL, 0, 0)
        UBoundH = ArcPath.Points.GetUpperBound(0)
        ' Side edges join the straight edge's end at -inHy / 2 to the arc's first point and the
        ' end at +inHy / 2 to its last, so the corners agree.
        LinBounday.Pt1.Model.X = 0
        LinBounday.Pt1.Model.Y = -inHy / 2
        LinBounday.Pt1.Model.Z = inZ0
        LinBounday.Pt2 = ArcPath.Points(1)
        PathH1.Points = PathFromLineUsingUnitInterval(LinBounday, divX)
        LinBounday.Pt1.Model.Y = inHy / 2
        LinBounday.Pt2 = ArcPath.Points(UBoundH)
        PathH2.Points = PathFromLineUsingUnitInterval(LinBounday, divX)
        LinBounday = New sGMLine(0, -inHy / 2, inZ0, 0, inHy / 2, inZ0, "")
        PathArc.Points = PathFromLineUsingUnitInterval(LinBounday, divY)
        AreasPoints = GenPointsInRegionFromBoundary(PathH1.Points, PathH2.Points, _
                                                        PathArc.Points, ArcPath.Points, _
                                                            divX, divY)
        Area3.Areas = GenerateMeshFromPointArray(AreasPoints, True, inDispTag)
        Return Area3.Areas
    End Function
    ''' <summary>
    ''' Meshes a surface between an arc of radius inR1 in the plane X = 0 and one of radius inR2 in
    ''' the plane X = inL, both spanning inT1 to inT2 degrees, joined by straight lines at the end
    ''' angles. Over 0..360 the two straight edges coincide, so the grid points at the first and
    ''' last angle lie on the same seam.
    ''' </summary>
    Function MeshSurfaceFromArcToArc(ByVal inR1 As Double, ByVal inR2 As Double, _
                                      ByVal inL As Double, _
                                     ByVal inDivT As Long, ByVal inDivL As Long, _
                                     Optional ByVal inT1 As Double = -45, _
                                        Optional ByVal inT2 As Double = 45, _
                                     Optional ByVal inDispTag As String = "" _
                                     ) As sGMArea()
        Dim divX() As Double
        Dim divT() As Double
        Dim PathL1 As sGMPoints
        Dim PathL2 As sGMPoints
        Dim PathA1 As sGMPoints
        Dim PathA2 As sGMPoints
        Dim UBound2 As Long
        Dim AreasPoints(,) As sGMPoint  'Clockwise
        Dim Bnd As sGMLine
        divX = GenerateRegularInterval(0, 1, inDivL)
        divT = GenerateRegularInterval(0, 1, inDivT)
        PathL2.Points = GenPathCircleArcXY(inR2, inT1, inT2, inDivT)
        PathL2.TransformByMatrix(sMatrix.RotationY(Math.PI / 2))
        PathL2.Move(inL, 0, 0)
        UBound2 = UBound(PathL2.Points)
        PathA2.Points = GenPathCircleArcXY(inR1, inT1, inT2, inDivT)
        PathA2.TransformByMatrix(sMatrix.RotationY(Math.PI / 2))
        ' Both arcs use inDivT, so UBound2 indexes the last point of each.
        Bnd.Pt1 = PathA2.Points(1)
        Bnd.Pt2 = PathL2.Points(1)
        PathL1.Points = PathFromLineUsingUnitInterval(Bnd, divX)
        Bnd.Pt1 = PathA2.Points(UBound2)
        Bnd.Pt2 = PathL2.Points(UBound2)
        PathA1.Points = PathFromLineUsingUnitInterval(Bnd, divX)
        AreasPoints = GenPointsInRegionFromBoundary(PathL1.Points, PathA1.Points, _
                                        PathA2.Points, _
                                        PathL2.Points, _
                                        divX, divT)
        Return GenerateMeshFromPointArray(AreasPoints, True, inDispTag)
    End Function
    ''' <summary>
    ''' Bends a flat mesh onto a cylinder about the X axis. Its X extent is rescaled to run from
    ''' inX1 to inX2 and its Y extent to angles from inT1 to inT2 degrees. Each point goes to radius
    ''' inR, with angle 0 on +Z and 90 on +Y; the array passed in is changed and returned.
    ''' </summary>
    Function WrapMeshOnCylinder(inMesh() As sGMArea, inR As Double, _
                       inT1 As Double, inT2 As Double, _
                ByVal inX1 As Double, ByVal inX2 As Double) As sGMArea()
        'an extrusion of an arc to a Cylinder
        'inT1, inT2 the start and end angles on the y = Osb coordinate
        Dim Ang As Double
        Dim bnds As sGMBounds
        Dim fX As Double
        Dim fT As Double
        Dim j As Long
        Dim i As Long
        Dim nPts As Long
        Dim nMax As Long
        nMax = inMesh.GetUpperBound(0)
        ' Every area is given the same bnds.Model, and the extents read below are used as those of
        ' the whole mesh.
        For j = 1 To nMax
            inMesh(j).UpdateBounds3D(bnds.Model, CoordinateTypes.Model)
        Next j
        ' Scale factors to the target extents: a mesh spanning 0..1 in X and Y, with inX2 - inX1 =
        ' 50 and 0..360 degrees, gets fX = 50 and fT = 360.
        fX = Math.Abs(inX2 - inX1) / Math.Abs(bnds.Model.MaxX - bnds.Model.MinX)
        fT = Math.Abs(inT2 - inT1) / Math.Abs(bnds.Model.MaxY - bnds.Model.MinY)
        ' The minimum corner goes to the origin first, so scaling maps X onto 0..|inX2 - inX1| and
        ' Y onto 0..|inT2 - inT1|.
        For j = 1 To nMax
            inMesh(j).Move(-bnds.Model.MinX, -bnds.Model.MinY, 0)
        Next j
        For j = 1 To nMax
            inMesh(j).Scale(fX, fT, 1)
        Next j
        nMax = UBound(inMesh)
        For j = 1 To nMax
            nPts = inMesh(j).Points.Count
            For i = 1 To nPts
                ' Y, now an angle offset in degrees, is added to inT1 and then divided by
                ' cApp.PI180 for radians.
                Ang = inT1 + inMesh(j).Points.Points(i).Model.Y
                Ang = Ang / cApp.PI180
                inMesh(j).Points.Points(i).Model.X = inX1 _
                                                + inMesh(j).Points.Points(i).Model.X
                ' With inR = 10, a point at angle 30 lands at Y = 5, Z = 8.66.
                inMesh(j).Points.Points(i).Model.Y = inR * Math.Sin(Ang)
                inMesh(j).Points.Points(i).Model.Z = inR * Math.Cos(Ang)
            Next i
        Next j
        Return inMesh
    End Function
    ''' <summary>
    ''' Blends one coordinate at (inU, inV): both pairs of opposite boundary values, each weighted
    ''' linearly, are summed, and the bilinear blend of the corners inP1 (0, 0), inP2 (1, 0), inP3
    ''' (0, 1) and inP4 (1, 1) is subtracted. inV comes before inU in the arguments.
    ''' </summary>
    Function InterpolatePointInRegionFromBoudary(ByVal inV As Double, _
                                                   ByVal inU As Double, _
                                                   ByVal inP12 As Double, _
                                                     ByVal inP34 As Double, _
                                            ByVal inP13 As Double, _
                                            ByVal inP24 As Double, _
                                            ByVal inP1 As Double, _
                                            ByVal inP2 As Double, _
                                            ByVal inP3 As Double, _
                                            ByVal inP4 As Double) As Double
        Dim LenNew As Double
        ' inP12 and inP34 are the boundaries at v = 0 and v = 1, taken at this u; inP13 and inP24
        ' are those at u = 0 and u = 1, taken at this v.
        LenNew = (1 - inV) * inP12 + inV * inP34 + (1 - inU) * inP13 + inU * inP24
        ' The corner terms remove what the two sums count twice. For a unit square at u = v = 0.5,
        ' the X sums give 0.25 + 0.25 + 0 + 0.5 = 1, and the corners take away 0.5, leaving 0.5.
        LenNew = LenNew - (1 - inU) * (1 - inV) * inP1
        LenNew = LenNew - (1 - inU) * inV * inP3
        LenNew = LenNew - inU * inV * inP4
        LenNew = LenNew - inU * (1 - inV) * inP2
        InterpolatePointInRegionFromBoudary = LenNew
    End Function
    ''' <summary>
    ''' Turns a length into a division count near inL / inMeshSize, rounded up to a multiple of
    ''' MultipleOf and at least inMinDiv; a mesh size of zero is treated as 1.
    ''' </summary>
    Function CalculateDivLForMeshSize(ByVal inL As Double, _
            ByVal inMeshSize As Double, ByVal inMinDiv As Integer, _
            Optional ByVal MultipleOf As Integer = 1) As Integer
        Dim n As Integer
        Dim d As Integer
        If inMeshSize = 0 Then inMeshSize = 1
        ' Storing in an Integer rounds to nearest, with halves going to even: inL = 100 with size
        ' 7 gives 14.29, hence 14.
        n = inL / inMeshSize
        ' d is n / MultipleOf rounded, and if that went down the next multiple is taken. n = 20
        ' with MultipleOf = 8 gives 2.5, rounded to 2, so 24; n = 21 gives 3 and 24; n = 16 gives
        ' 16.
        d = n / MultipleOf
        If d < (n / MultipleOf) Then
            d = (d + 1) * MultipleOf
        Else
            d *= MultipleOf
        End If
        ' The minimum is applied after rounding, so the result need not be a multiple of
        ' MultipleOf.
        If d < inMinDiv Then d = inMinDiv
        CalculateDivLForMeshSize = d
    End Function
    ''' <summary>
    ''' Division count for an arc, from its length inR * |inT2 - inT1| in radians. inR = 10 over 360
    ''' degrees is 62.83; with size 5 that is 12.57, rounded to 13 and, with MultipleOf 8, raised to
    ''' 16.
    ''' </summary>
    Function CalculateDivTForMeshSize(ByVal inR As Double, _
                                    ByVal inT1 As Double, _
                                    ByVal inT2 As Double, _
                                  ByVal inMeshSize As Double, _
                                  ByVal inMinDiv As Integer, _
                                  Optional ByVal MultipleOf As Integer = 1) As Integer
        Dim Len As Double
        Len = inR * cApp.DegToRadDouble(Math.Abs(inT2 - inT1))
        CalculateDivTForMeshSize = CalculateDivLForMeshSize(Len, _
                            inMeshSize, inMinDiv, MultipleOf)
    End Function
    ''' <summary>
    ''' Rotates points so that the global Z direction maps onto the direction of inLine. The matrix
    ''' comes from the direction alone, so the line's position plays no part.
    ''' </summary>
    Function TransformPointsFromGlobalZToLine(ByVal inLine As sGMLine, ByVal inPts() As sGMPoint) As sGMPoint()
        Dim mat As sMatrix
        Dim pts As sGMPoints
        Dim v As sVector3
        v = inLine.GetDirectionVector()
        mat = mVectors.GetMatrixForGlobalZToVector(v)
        pts.Points = inPts
        pts.TransformByMatrix(mat)
        Return pts.Points
    End Function
    Function TransformPointsFromGlobalToPlane(ByVal inPt1 As sGMPoint, ByVal inPt0 As sGMPoint, ByVal inPt2 As sGMPoint, ByVal inPts() As sGMPoint) As sGMPoint()
        Dim pts As sGMPoints
        Return pts.Points
    End Function
    ''' <summary>
    ''' Orders the three distinct points of two lines that share an end within 0.001: far end of
    ''' Lin1, shared point, far end of Lin2, in elements 1..3. Pairings are tried Pt1-Pt1, Pt1-Pt2,
    ''' Pt2-Pt1, Pt2-Pt2, and the first match wins. With no match the function reaches its end and
    ''' returns Nothing.
    ''' </summary>
    Function PointListFrom2ConnectedLines(ByVal Lin1 As sGMLine, ByVal Lin2 As sGMLine) As sGMPoint()
        Dim DistPt1Pt1 As Single
        Dim DistPt1Pt2 As Single
        Dim DistPt2Pt1 As Single
        Dim DistPt2Pt2 As Single
        Dim tol As Single
        Dim i As Integer
        Dim N As Integer
        Dim path3() As sGMPoint
        Dim len(3) As Single

        tol = 0.001
        N = 3
        len(0) = LengthPt1Pt2(Lin1.Pt1, Lin2.Pt1)
        len(1) = LengthPt1Pt2(Lin1.Pt1, Lin2.Pt2)
        len(2) = LengthPt1Pt2(Lin1.Pt2, Lin2.Pt1)
        len(3) = LengthPt1Pt2(Lin1.Pt2, Lin2.Pt2)
        If len(0) <= tol Then
            ReDim path3(N)
            path3(1) = Lin1.Pt2
            path3(2) = Lin1.Pt1
            path3(3) = Lin2.Pt2
            Return path3
        ElseIf len(1) <= tol Then
            ReDim path3(N)
            path3(1) = Lin1.Pt2
            path3(2) = Lin1.Pt1
            path3(3) = Lin2.Pt1
            Return path3
        ElseIf len(2) <= tol Then
            ' Lines (0,0)-(1,0) and (1,0)-(1,1) meet Pt2 to Pt1 and give (0,0), (1,0), (1,1).
            ReDim path3(N)
            path3(1) = Lin1.Pt1
            path3(2) = Lin1.Pt2
            path3(3) = Lin2.Pt2
            Return path3
        ElseIf len(3) <= tol Then
            ReDim path3(N)
            path3(1) = Lin1.Pt1
            path3(2) = Lin1.Pt2
            path3(3) = Lin2.Pt1
            Return path3
        End If

    End Function
    ''' <summary>
    ''' Joins consecutive points into lines, point i to point i + 1, stored at 1..n - 1 with index 0
    ''' unused, each carrying inMembTag; 5 points give 4 lines.
    ''' </summary>
    Function ConvertPointsToLines(ByVal InPoints() As sGMPoint, _
                Optional ByVal inMembTag As String = "") As sGMLine()
        Dim i As Long
        Dim nMax As Long
        nMax = UBound(InPoints)
        Dim LinesRet(nMax - 1) As sGMLine
        For i = 1 To (nMax - 1)
            LinesRet(i).Pt1 = InPoints(i)
            LinesRet(i).Pt2 = InPoints(i + 1)
            LinesRet(i).MembTag = inMembTag
        Next i
        ConvertPointsToLines = LinesRet
    End Function
    Function LengthPt1Pt2(ByVal inPt1 As sGMPoint, ByVal inPt2 As sGMPoint) As Double
        Dim tmpLen As Double
        tmpLen = Math.Sqrt((inPt2.Model.X - inPt1.Model.X) ^ 2 + (inPt2.Model.Y - _
        inPt1.Model.Y) ^ 2 + (inPt2.Model.Z - inPt1.Model.Z) ^ 2)
        LengthPt1Pt2 = tmpLen
    End Function
    ''' <summary>
    ''' Moves and rotates the quads so the plane through the first quad's first three points becomes
    ''' the XY plane, with its first point at the origin. With no quads, or fewer than three points
    ''' in the first, the quads come back unchanged.
    ''' </summary>
    Function RemeshQuadsForPointsInPlane(ByVal inQuads As sGMAreas, ByVal inPts As sGMPoints) As sGMAreas
        Dim vec As sVector3
        Dim mat As sMatrix
        Dim pts() As sPoint3D
        Dim pln As sPlane
        Dim pt As sPoint3D
        Dim area As sGMArea
        Dim i As Integer
        Dim N As Integer
        N = inQuads.Count()
        If N > 0 Then
            area = inQuads(1)
            N = area.Points.Count()
            If N > 2 Then
                With inQuads(1)
                    Dim apt As sGMPoint
                    apt = .Points(1)
                    pln = New sPlane(apt.Model, .Points(2).Model, .Points(3).Model)
                    pt = .Points(1).Model
                End With
                ' Translating first makes the rotation, which turns the plane's unit normal onto
                ' global Z, pivot about the first point.
                inQuads.Move(-pt.X, -pt.Y, -pt.Z)
                inQuads.TransformByMatrix(mVectors.GetMatrixForVectorToGlobalZ(pln.UnitNormal))
            End If
        End If
        RemeshQuadsForPointsInPlane = inQuads
    End Function

End Module
