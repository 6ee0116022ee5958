' Merges overlapping closed 2D outlines into new closed outlines. It slices each outline into
' horizontal trapezoid strips, discards the strips that count as holes or as covered by a
' higher-ranked outline, and traces the outer edges of what remains. MergeGMAreasIn2DUsingMesh
' fills the ranking fields and calls MeshAndMergePaths, which runs the stages in a fixed order:
' MergePathsPoints snaps coordinates, StripMesh2DPaths slices every path at levels taken from the
' others, CombineOverlapingPathMeshes tags strips as "Hole" and drops them, GetMeshBoundary
' cancels edges shared by two strips, and GetClosedPathsFromLinesInList chains the leftover edges
' into loops. Arrays are filled from index 1 and UBound is read as the item count. Tag strings
' carry working state between stages: "Hole" on strips, "D" on edges to delete, point indices on
' line ends and lists of line indices on points.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Module modMeshing2D
    '
    '
    'Mesh Code
    'if the paths overlap, it should make holes

    '==================================================================================================================================================================
    '==================================================================================================================================================================
    'MESHING
    '==================================================================================================================================================================
    '==================================================================================================================================================================

    Public Function MergeGMAreasIn2DUsingMesh(ByRef inAreas() As sGMArea) As sGMArea()
        Dim i As Short
        ' Ranking fields are overwritten for every input: Weight becomes 1 and TopOrder the array
        ' index. As a result, in the positive-overlap pass of CombineOverlapingPathMeshes the
        ' Weight comparison never decides and the later area in the array wins. The loop starts at
        ' 1, so element 0 is not touched. inAreas is ByRef, so the caller sees these values.
        For i = 1 To UBound(inAreas)
            If inAreas(i).Factor = 0 Then
                ' A zero Factor becomes 1 so the area passes the Factor > 0 tests that treat it as
                ' positive material; -9999 and other negative values are kept as given.
                inAreas(i).Factor = 1
            End If
            inAreas(i).Weight = 1
            inAreas(i).TopOrder = i
            ' Str puts a leading space before positive numbers, so area 3 gets " 3". Because each
            ' tag is distinct, the same-Tag pairing of a positive and a negative area in
            ' CombineOverlapingPathMeshes never matches two different areas here.
            inAreas(i).Tag = Str(i) 'so that each area is individual for no merge
        Next

        Dim out2Dareas() As sGMArea
        ' MeshAndMergePaths receives inAreas by reference, so the coordinate snapping it performs
        ' is also written back into the caller's areas.
        out2Dareas = MeshAndMergePaths(inAreas)
        MergeGMAreasIn2DUsingMesh = out2Dareas
    End Function

    ''' <summary>
    ''' Each stage consumes the previous stage's output, and the order matters. Snapping must come
    ''' before slicing so that nearly equal X or Y values become exactly equal and compare equal in
    ''' the slicing and edge-cancelling steps.
    ''' </summary>
    Public Function MeshAndMergePaths(ByRef InPaths() As sGMArea) As sGMArea()
        'InPaths is a set of closed paths

        Dim OutMergedPaths() As sGMArea

        If UBound(InPaths) > 0 Then

            'Merge points along x-y plane:
            Dim PointMerge As Double
            PointMerge = cApp.Tol.PointMerge
            ' Coordinates are snapped axis by axis, not point by point. For example, with a
            ' tolerance of 0.001, Y values 2.0000 and 2.0004 both become 2.0000. The edge between
            ' them then turns exactly horizontal and is skipped by the exact Y comparisons in
            ' XInterceptsAtHeightForPath.
            MergePathsPoints(InPaths, PointMerge)

            'Preprocessing:
            Dim AdditionalHeights() As Double
            Dim i As Integer
            Dim j As Integer
            Dim LastLine As Integer
            Dim TotalMeshes As Integer

            'the following will make a single trapezoid for each path:
            Dim Meshes() As sGMAreas
            'Slice up all closed paths
            Meshes = StripMesh2DPaths(InPaths)

            LastLine = UBound(InPaths)
            TotalMeshes = UBound(Meshes)

            'If there are two overlaping paths, then they should be made indipendent (breaking them into some trapezois
            'that hit each other only at one point...as if they are not necessarilly connected... so that the following algorithm does only
            'look for intersactions not overlaps.
            Dim OutInOverLap As Boolean
            ' Meshes(k).Areas holds the strips cut from InPaths(k), each stamped with that path's
            ' Factor, Weight, Tag, IDName and TopOrder; the combine step relies on this index
            ' alignment. It returns one flat list of the strips not tagged "Hole", and
            ' OutInOverLap comes back True when the overlap passes changed the number of kept
            ' strips.
            Dim OverlapingBreaked() As sGMArea
            'Break two shapes:
            OverlapingBreaked = CombineOverlapingPathMeshes(InPaths, Meshes, OutInOverLap)

            LastLine = UBound(OverlapingBreaked)

            Dim RecurrsionCounter As Integer
            Dim ClosedBoundaries() As sGMArea
            ' Each strip contributes its four edges. An edge shared by two neighbouring strips
            ' appears twice, and both copies are removed, so only the outline of the union of kept
            ' strips survives.
            Dim LinesBoundary() As sGMLine
            'Get boundaries of trapezoids
            LinesBoundary = GetMeshBoundary(OverlapingBreaked)

            LastLine = UBound(LinesBoundary)

            ' The outline edges are chained into closed loops, and each loop becomes one output
            ' area with its points in traversal order. Only Points is filled; Factor, Tag and the
            ' other fields of the inputs are not carried over.
            ClosedBoundaries = GetClosedPathsFromLinesInList(LinesBoundary)

            OutMergedPaths = ClosedBoundaries
        Else
            Dim OBB1 As sGMPoint
            Dim Line As sGMLine
            Dim LineList() As sGMLine
            Dim Ob As Short
            Dim ReBarIn As Short
            Dim i As Short

            Dim P1 As sGMPoint

            ' ReBarIn keeps its default of 0, so the result has only element 0 and UBound 0, which
            ' callers read as no paths.
            ReDim OutMergedPaths(ReBarIn)
        End If
        MeshAndMergePaths = CopyArray(OutMergedPaths)

    End Function

    ''' <summary>
    ''' Snaps coordinates in place, using each point j of path i as the reference. A later point k
    ''' in the same path, and every point of every later path, whose X (or Y) lies within inTol of
    ''' the reference takes that exact value, with X and Y handled independently, so earlier points
    ''' win. Example with inTol 0.01: path 1 point (5.000, 3.0) and path 2 point (5.004, 7.0) leave
    ''' path 2 with X 5.000 and Y 7.0 unchanged.
    ''' </summary>
    Public Function MergePathsPoints(ByRef InPaths() As sGMArea, ByRef inTol As Double)

        Dim dst As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Ob As Integer
        Dim TotalPointsI As Integer
        Dim TotalPointsJ As Integer

        'combine points as much as possible into each other (all over the x-y plane
        For i = 1 To UBound(InPaths)
            TotalPointsI = InPaths(i).Points.Count()

            ' Within one path only pairs j < k are compared, so each later point is snapped to the
            ' first earlier point within range. A point already snapped can then act as the
            ' reference for points after it.
            For j = 1 To TotalPointsI
                For k = j + 1 To TotalPointsI
                    dst = Math.Abs(InPaths(i).Points.Points(j).Model.X - InPaths(i).Points.Points(k).Model.X)
                    If dst < inTol Then
                        InPaths(i).Points.Points(k).Model.X = InPaths(i).Points.Points(j).Model.X
                    End If
                    dst = Math.Abs(InPaths(i).Points.Points(j).Model.Y - InPaths(i).Points.Points(k).Model.Y)
                    If dst < inTol Then
                        InPaths(i).Points.Points(k).Model.Y = InPaths(i).Points.Points(j).Model.Y
                    End If
                Next k
                ' This loop sits inside the j loop, so point j of path i is compared with all
                ' points of each later path k. Paths before i were handled when they were the
                ' reference, so each pair of paths is visited once.
                For k = i + 1 To UBound(InPaths)
                    TotalPointsJ = InPaths(k).Points.Count()
                    For Ob = 1 To TotalPointsJ
                        dst = Math.Abs(InPaths(i).Points.Points(j).Model.X - InPaths(k).Points.Points(Ob).Model.X)
                        If dst < inTol Then
                            InPaths(k).Points.Points(Ob).Model.X = InPaths(i).Points.Points(j).Model.X
                        End If
                        dst = Math.Abs(InPaths(i).Points.Points(j).Model.Y - InPaths(k).Points.Points(Ob).Model.Y)
                        If dst < inTol Then
                            InPaths(k).Points.Points(Ob).Model.Y = InPaths(i).Points.Points(j).Model.Y
                        End If
                    Next Ob
                Next k
            Next j
        Next i

    End Function

    ''' <summary>
    ''' Builds the strip mesh for every path. For path a it collects the edges of all other paths
    ''' that fall inside it and the heights of other paths' vertices lying along its inside edges,
    ''' then passes them to the tessellator so path a is also cut at those lines and levels. The
    ''' result is indexed like InPaths. MinYSpacing defaults to Double.MaxValue, and since no gap
    ''' can exceed it, no extra levels are inserted.
    ''' </summary>
    Private Function StripMesh2DPaths(ByRef InPaths() As sGMArea, Optional ByRef MinYSpacing As Double = Double.MaxValue) As sGMAreas()

        Dim LinesIntSect() As sGMLines
        Dim TotalTrapInPath As Integer

        Dim x() As Double
        Dim NoOfLines As Integer
        Dim a As Integer
        Dim i As Integer
        Dim j As Integer

        Dim MeshAreas() As sGMArea

        Dim totPaths As Integer = UBound(InPaths)
        NoOfLines = totPaths
        ' Mesh(a) must line up with InPaths(a), because CombineOverlapingPathMeshes only works
        ' when both arrays have the same UBound.
        Dim Mesh(NoOfLines) As sGMAreas
        Dim MyPath As sGMArea

        ' With one path there is nothing to cut against. a is still 0 here, so x and LinesIntSect
        ' get a single element 0 and UBound 0, and the tessellator's loops over cut lines and
        ' extra heights do nothing. The strips then come only from the path's own vertex heights.
        If totPaths = 1 Then
            ReDim x(a)
            ReDim LinesIntSect(a)
            MyPath = InPaths(1)
            Mesh(1).Areas = TrapezoidTesselationForaPathAndLines(MyPath, LinesIntSect, x, MinYSpacing)

            ' a is set to 1 so the copy below reads the attributes of the only path.
            a = 1
            ' Each strip carries its source path's Factor, Weight, Tag, IDName and TopOrder, which
            ' the hole rules in CombineOverlapingPathMeshes compare.
            For i = 1 To UBound(Mesh(1).Areas) 'each piecewise area

                Mesh(a).Areas(i).Factor = InPaths(a).Factor
                Mesh(a).Areas(i).Weight = InPaths(a).Weight
                Mesh(a).Areas(i).Tag = InPaths(a).Tag
                Mesh(a).Areas(i).IDName = InPaths(a).IDName
                Mesh(a).Areas(i).TopOrder = InPaths(a).TopOrder

            Next i

            StripMesh2DPaths = CopyArray(Mesh)

        Else
            Dim allOtherPaths() As sGMArea
            ' allOtherPaths holds every path except the current one, in input order from index 1,
            ' and is refilled on each pass of a. Example with three paths and a = 2:
            ' allOtherPaths(1) is InPaths(1) and allOtherPaths(2) is InPaths(3).
            ReDim allOtherPaths(NoOfLines - 1)
            For a = 1 To NoOfLines
                'Each path In list:
                MyPath = InPaths(a)

                'Make all other Paths (the ones we will subtract)
                TotalTrapInPath = 0
                For j = 1 To NoOfLines
                    If a <> j Then 'all but Mypath and corrosponding rebar
                        TotalTrapInPath = TotalTrapInPath + 1
                        allOtherPaths(TotalTrapInPath) = InPaths(j) 'all Paths
                    End If
                Next j

                'Get all the boundary lines of all other paths which are on line PathI
                Dim BoundaryLines() As sGMLines
                ' For each other path, this gives the pieces of its outline, after the points
                ' where it crosses MyPath are inserted, whose ends are both inside or on MyPath.
                ' These pieces become cut lines for MyPath's strips.
                BoundaryLines = PathsBoundaryInPath(MyPath, allOtherPaths)

                Dim AdditionalHeights() As Double
                ' These are the Y values of other paths' vertices that fall strictly between the
                ' end heights of some MyPath edge lying inside that other path. They add slicing
                ' levels, so MyPath's strips break where the other outline turns.
                AdditionalHeights = AdditionalHeightsDueToOtherPaths(MyPath, allOtherPaths)
                'get all the sGMPoints in other paths that are in trapizoid and are not
                'on the path's lines...
                Mesh(a).Areas = TrapezoidTesselationForaPathAndLines(MyPath, BoundaryLines, AdditionalHeights, MinYSpacing)

                For i = 1 To UBound(Mesh(a).Areas) 'each piecewise area

                    Mesh(a).Areas(i).Factor = InPaths(a).Factor
                    Mesh(a).Areas(i).Weight = InPaths(a).Weight
                    Mesh(a).Areas(i).Tag = InPaths(a).Tag
                    Mesh(a).Areas(i).IDName = InPaths(a).IDName
                    Mesh(a).Areas(i).TopOrder = InPaths(a).TopOrder

                Next i
            Next a

            StripMesh2DPaths = CopyArray(Mesh)

        End If


    End Function

    ''' <summary>
    ''' Decides which strips to keep. Factor selects each source path's role: -9999, other negative
    ''' values, or positive. Tag pairs a positive path with a negative one of the same Tag, and
    ''' Weight and TopOrder rank positive paths of different Tags. Strips are marked by setting
    ''' their Tag to "Hole" inside inMesh itself, which the caller's array sees. With
    ''' SimplyAddMeshes every strip is returned regardless. When the two arrays differ in UBound, no
    ''' result is assigned.
    ''' </summary>
    Private Function CombineOverlapingPathMeshes(ByRef inOrigPaths() As sGMArea, ByRef inMesh() As sGMAreas, ByRef outShapesOverlap As Boolean, Optional ByRef SimplyAddMeshes As Boolean = False) As sGMArea()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim m As Integer
        Dim otcoR1 As Integer
        Dim otcoR2 As Integer
        Dim InsCorK1 As Integer

        Dim TotalTrapItems As Integer
        Dim TotalNotHoleItems As Integer
        Dim TotalNotHoleTrap As Integer


        If UBound(inOrigPaths) = UBound(inMesh) Then

            Dim shapesOverlapped As Boolean
            Dim OutCorR1 As Integer
            Dim OutCorR2 As Integer
            Dim InsCorK2 As Integer
            Dim ExistsInCorner As Boolean

            '*******************************************************************************************************
            'CASE STARTS HERE
            '*******************************************************************************************************

            For j = 1 To UBound(inOrigPaths)
                ' The total strip count is an upper bound on the output size; the array is trimmed
                ' at the end.
                TotalTrapItems = TotalTrapItems + UBound(inMesh(j).Areas)
            Next j
            Dim outData() As sGMArea
            ReDim outData(TotalTrapItems)

            'mark the original holes 
            For OutCorR1 = 1 To UBound(inOrigPaths)
                ' First pass: every strip of a path with Factor -9999 is tagged as a hole, so such
                ' a path never contributes area of its own.
                If inOrigPaths(OutCorR1).Factor = -9999 Then ' a -9999 may not me a hole
                    otcoR1 = OutCorR1
                    For k = 1 To UBound(inMesh(otcoR1).Areas)
                        inMesh(otcoR1).Areas(k).Tag = "Hole"
                    Next
                End If
            Next

            'find the holes in the plugs and mark them as holes
            For OutCorR1 = 1 To UBound(inOrigPaths)
                ' Second pass: a non -9999 path is paired with each later path of the same Tag.
                ' Whichever of the two has a negative Factor loses all its strips, and strips of
                ' the other whose corners all lie inside or on the negative path's outline are
                ' tagged as well. Example: path 1 (Factor 1, Tag "A") and path 2 (Factor -1, Tag
                ' "A") leave path 1 with a cutout where path 2 lies. If neither is negative,
                ' nothing changes here.
                If inOrigPaths(OutCorR1).Factor <> -9999 Then ' a -9999 may not me a hole
                    For OutCorR2 = OutCorR1 + 1 To UBound(inMesh)
                        If inOrigPaths(OutCorR1).Tag = inOrigPaths(OutCorR2).Tag Then 'that the plug is there (same IDname)
                            'check if the one columnbefore is the original rebar (
                            If inOrigPaths(OutCorR2).Factor < 0 Then
                                otcoR1 = OutCorR2
                                For k = 1 To UBound(inMesh(otcoR1).Areas)
                                    inMesh(otcoR1).Areas(k).Tag = "Hole"
                                Next
                                otcoR2 = OutCorR1
                                For k = 1 To UBound(inMesh(otcoR2).Areas)
                                    ' PathInsidePath2D tests only the strip's four corners against
                                    ' the outline, and points on the outline count as inside.
                                    shapesOverlapped = PathInsidePath2D(inOrigPaths(OutCorR2), inMesh(otcoR2).Areas(k))
                                    If shapesOverlapped Then
                                        inMesh(otcoR2).Areas(k).Tag = "Hole"
                                    End If
                                Next
                            ElseIf inOrigPaths(OutCorR1).Factor < 0 Then  ' all these checks are for the -9999, to make sure we are not missing one hole
                                'this is the real rebar, it means that for in each trapozoid, we have to check for if the corrosponding rebar is merged with it
                                otcoR1 = OutCorR1
                                For k = 1 To UBound(inMesh(otcoR1).Areas)
                                    inMesh(otcoR1).Areas(k).Tag = "Hole"
                                Next
                                otcoR2 = OutCorR2
                                For k = 1 To UBound(inMesh(otcoR2).Areas)
                                    shapesOverlapped = PathInsidePath2D(inOrigPaths(OutCorR1), inMesh(otcoR2).Areas(k))
                                    If shapesOverlapped Then
                                        inMesh(otcoR2).Areas(k).Tag = "Hole"
                                    End If
                                Next
                            End If
                        End If
                    Next OutCorR2
                End If
            Next OutCorR1

            'find holes inbetween plugs marked as holes (for -9999)
            TotalNotHoleItems = 0
            ' This counts the kept strips before the overlap passes; a recount at the end is
            ' compared with it to set outShapesOverlap.
            For j = 1 To UBound(inOrigPaths)
                For k = 1 To UBound(inMesh(j).Areas)
                    If Not inMesh(j).Areas(k).Tag = "Hole" Then
                        TotalNotHoleItems = TotalNotHoleItems + 1
                    End If
                Next
            Next

            ' Third pass: pairs of positive paths with different Tags. OutCorR2 starts at
            ' OutCorR1, but a path always shares its own Tag, so it is skipped. OutCorR1 wins if
            ' either its Weight or its TopOrder is greater, and the loser's strips lying inside
            ' the winner's outline become holes. With the values set by MergeGMAreasIn2DUsingMesh,
            ' weights are equal and OutCorR1 < OutCorR2, so the else branch runs and the later
            ' path wins.
            For OutCorR1 = 1 To UBound(inOrigPaths)
                If inOrigPaths(OutCorR1).Factor <> -9999 Then
                    For OutCorR2 = OutCorR1 To UBound(inMesh)
                        If inOrigPaths(OutCorR2).Factor <> -9999 Then ' a -9999 may not me a hole
                            If Not inOrigPaths(OutCorR1).Tag = inOrigPaths(OutCorR2).Tag Then 'to see that He plug is not at that trapezoid
                                If inOrigPaths(OutCorR1).Factor > 0 And inOrigPaths(OutCorR2).Factor > 0 Then 'both plugs
                                    If inOrigPaths(OutCorR1).Weight > inOrigPaths(OutCorR2).Weight _
                                    Or inOrigPaths(OutCorR1).TopOrder > inOrigPaths(OutCorR2).TopOrder Then
                                        otcoR2 = OutCorR2
                                        For InsCorK2 = 1 To UBound(inMesh(otcoR2).Areas)
                                            If Not inMesh(otcoR2).Areas(InsCorK2).Tag = "Hole" Then
                                                shapesOverlapped = PathInsidePath2D(inOrigPaths(OutCorR1), inMesh(otcoR2).Areas(InsCorK2))
                                                If shapesOverlapped Then
                                                    inMesh(otcoR2).Areas(InsCorK2).Tag = "Hole"
                                                    ' A strip just tagged is restored (Tag cleared) when
                                                    ' the winning path has a same-Tag partner with a
                                                    ' negative Factor whose outline also contains the
                                                    ' strip. The winner's own strips there were removed
                                                    ' in the second pass, so the losing path keeps that
                                                    ' area.
                                                    For j = 1 To UBound(inOrigPaths)
                                                        If inOrigPaths(OutCorR1).Tag = inOrigPaths(j).Tag Then
                                                            If inOrigPaths(j).Factor < 0 Then ' if there is the original rebar at this trapizoid make it not a hole
                                                                shapesOverlapped = PathInsidePath2D(inOrigPaths(j), inMesh(otcoR2).Areas(InsCorK2))
                                                                If shapesOverlapped Then
                                                                    inMesh(otcoR2).Areas(InsCorK2).Tag = ""
                                                                End If
                                                            End If
                                                        End If
                                                    Next j
                                                End If
                                            End If
                                        Next
                                    Else
                                        ' This mirrors the branch above, and ties land here.
                                        ' Strips of OutCorR1 inside OutCorR2's outline are tagged,
                                        ' with the same restore check against OutCorR2's negative
                                        ' same-Tag partner.
                                        otcoR1 = OutCorR1
                                        For InsCorK1 = 1 To UBound(inMesh(otcoR1).Areas)
                                            If Not inMesh(otcoR1).Areas(InsCorK1).Tag = "Hole" Then
                                                shapesOverlapped = PathInsidePath2D(inOrigPaths(OutCorR2), inMesh(otcoR1).Areas(InsCorK1))
                                                If shapesOverlapped Then
                                                    inMesh(otcoR1).Areas(InsCorK1).Tag = "Hole"
                                                    For j = 1 To UBound(inOrigPaths)
                                                        If inOrigPaths(OutCorR2).Tag = inOrigPaths(j).Tag Then
                                                            If inOrigPaths(j).Factor < 0 Then
                                                                shapesOverlapped = PathInsidePath2D(inOrigPaths(j), inMesh(otcoR1).Areas(InsCorK1))
                                                                If shapesOverlapped Then
                                                                    inMesh(otcoR1).Areas(InsCorK1).Tag = ""
                                                                End If
                                                            End If
                                                        End If
                                                    Next j
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next OutCorR2
                End If
            Next OutCorR1

            'make '-9999' troughotr others holes
            For OutCorR1 = 1 To UBound(inOrigPaths)
                ' Fourth pass: a -9999 path removes every not-yet-tagged strip that lies inside
                ' its outline and belongs to a path with a different Tag, positive paths included.
                ' Strips of paths sharing its Tag are left alone.
                If inOrigPaths(OutCorR1).Factor = -9999 Then
                    For OutCorR2 = 1 To UBound(inMesh)
                        If Not inOrigPaths(OutCorR1).Tag = inOrigPaths(OutCorR2).Tag Then
                            otcoR1 = OutCorR2
                            For InsCorK1 = 1 To UBound(inMesh(otcoR1).Areas)
                                If Not inMesh(otcoR1).Areas(InsCorK1).Tag = "Hole" Then
                                    shapesOverlapped = PathInsidePath2D(inOrigPaths(OutCorR1), inMesh(otcoR1).Areas(InsCorK1))
                                    If shapesOverlapped Then
                                        inMesh(otcoR1).Areas(InsCorK1).Tag = "Hole"
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            'check again later with '-9999' 
            TotalNotHoleTrap = 0
            For j = 1 To UBound(inOrigPaths)
                For k = 1 To UBound(inMesh(j).Areas)
                    If Not inMesh(j).Areas(k).Tag = "Hole" Then
                        TotalNotHoleTrap = TotalNotHoleTrap + 1
                    End If
                Next
            Next

            ' Any net change between the two counts sets the flag; for example, 10 kept before and
            ' 8 after gives True. A tag that is set and then cleared in the third pass leaves the
            ' count unchanged.
            If TotalNotHoleItems = TotalNotHoleTrap Then
                outShapesOverlap = False
            Else
                outShapesOverlap = True
            End If

            TotalTrapItems = 0

            For j = 1 To UBound(inOrigPaths)
                For k = 1 To UBound(inMesh(j).Areas)
                    ' With SimplyAddMeshes every strip is copied, holes included; otherwise only
                    ' strips whose Tag is not "Hole" are copied.
                    If SimplyAddMeshes Then 'radio select
                        TotalTrapItems = TotalTrapItems + 1
                        outData(TotalTrapItems) = inMesh(j).Areas(k)
                    Else
                        If Not inMesh(j).Areas(k).Tag = "Hole" Then 'show the not holes as a part of the mesh
                            TotalTrapItems = TotalTrapItems + 1
                            outData(TotalTrapItems) = inMesh(j).Areas(k)
                        End If
                    End If
                Next
            Next

            ' Trims the array to the kept count; if every strip is a hole, the result has UBound
            ' 0.
            ReDim Preserve outData(TotalTrapItems)

            CombineOverlapingPathMeshes = CopyArray(outData)

        End If

    End Function

    ''' <summary>
    ''' Turns strips into outline edges. Each strip's edges, including the closing edge from its
    ''' last point to its first, are collected unless both ends match by CheckTwoPointsSame.
    ''' Collinear overlapping edges are then split into matching pieces, and every edge that has an
    ''' identical twin is removed together with that twin. What remains are the edges belonging to
    ''' only one strip.
    ''' </summary>
    Public Function GetMeshBoundary(ByRef InPaths() As sGMArea) As sGMLine()

        Dim NewLines() As sGMLine
        Dim LastLines As Integer
        Dim LastLine As Integer
        Dim i As Integer, j As Integer, k As Integer, totPts As Integer, TotalPaths As Integer, LastLoopLine As Integer

        ReDim NewLines(LastLines)

        'Use the Points to give the sPath
        'get all boundary lines of all slices (split boundaries), they will
        '  be possibly merged later to give sPaths
        TotalPaths = UBound(InPaths)
        ' Four slots per path, because every strip built by the tessellator has four corners and
        ' so at most four edges. k keeps counting across paths.
        LastLoopLine = 4 * TotalPaths
        ReDim NewLines(LastLoopLine)

        For i = 1 To TotalPaths
            totPts = InPaths(i).Points.Count
            For j = 1 To totPts - 1
                If Not CheckTwoPointsSame(InPaths(i).Points(j), InPaths(i).Points(j + 1)) Then
                    k = k + 1
                    NewLines(k).Pt1 = InPaths(i).Points.Points(j)
                    NewLines(k).Pt2 = InPaths(i).Points.Points(j + 1)
                    NewLines(k).Tag = ""
                End If
            Next j
            If Not CheckTwoPointsSame(InPaths(i).Points(totPts), InPaths(i).Points(1)) Then
                k = k + 1
                NewLines(k).Pt1 = InPaths(i).Points.Points(totPts)
                NewLines(k).Pt2 = InPaths(i).Points.Points(1)
                NewLines(k).Tag = ""
            End If
        Next i
        ' Splitting is needed because neighbouring strips often share only part of an edge.
        ' Example: strip A has a top edge from x 0 to 4, and strips B and C above it have bottom
        ' edges 0 to 2 and 2 to 4. After splitting, A's edge becomes 0 to 2 and 2 to 4, and each
        ' piece has an identical twin that the next step removes.
        ReDim Preserve NewLines(k)
        'Re-mesh the newly made lines:
        NewLines = ReMeshLinesOnLines(NewLines)

        LastLine = UBound(NewLines)

        'Remove identical lines:
        Dim RmoveXnumFromLOT As Integer
        RmoveXnumFromLOT = 0
        ' Pairs of identical edges, as judged by mGeomModel.CheckTwoLinesSame, are both tagged
        ' "D", and the counter grows by one per pair. Exit For stops at the first twin, so a line
        ' is paired at most once as the outer line.
        For i = 1 To LastLine
            If Not NewLines(i).Tag = "D" Then
                For j = i + 1 To LastLine
                    If Not NewLines(i).Tag = "D" Then
                        If mGeomModel.CheckTwoLinesSame(NewLines(i), NewLines(j)) Then
                            NewLines(i).Tag = "D"
                            NewLines(j).Tag = "D"
                            RmoveXnumFromLOT = RmoveXnumFromLOT + 1
                            Exit For
                        End If
                    End If
                Next j
            End If
        Next i
        Dim TempLines() As sGMLine
        ' The array is sized by subtracting one per pair, which is never smaller than the number
        ' of untagged lines; the ReDim Preserve after the loop trims it to the real count.
        ReDim TempLines(LastLine - RmoveXnumFromLOT)
        RmoveXnumFromLOT = 0
        For i = 1 To LastLine
            If Not NewLines(i).Tag = "D" Then
                RmoveXnumFromLOT = RmoveXnumFromLOT + 1
                TempLines(RmoveXnumFromLOT) = NewLines(i)
                ' The working tag is cleared so that no "D" reaches the next stage.
                TempLines(RmoveXnumFromLOT).Tag = ""
            End If
        Next i
        ReDim Preserve TempLines(RmoveXnumFromLOT)
        NewLines = TempLines

        GetMeshBoundary = CopyArray(NewLines)
    End Function

    ''' <summary>
    ''' Chains edges into closed loops. Each edge is first oriented so its X does not decrease. Its
    ''' endpoints are then matched to a list of unique points, and each point's Tag gets the indices
    ''' of the edges touching it. Loops are traced from the first unused edge by
    ''' GetClosedPathConnectivityList, which records point indices in a space-separated string, and
    ''' the strings are finally converted back into point arrays. inLins is ByRef, so the caller's
    ''' array is reoriented and may be replaced by the filtered list.
    ''' </summary>
    Public Function GetClosedPathsFromLinesInList(ByRef inLins() As sGMLine) As sGMArea()
        Dim RepeatRecurrsion As Integer
        Dim i As Integer
        For i = 1 To UBound(inLins)
            inLins(i) = SetLineDirection(inLins(i))
        Next i

        Dim NoOfLines As Integer
        Dim NoOfUniquePnts As Integer
        Dim PolyLines() As sGMLine
        Dim FurtherLines As Integer
        Dim linesFlag() As Boolean
        Dim intIsolatedCount As Integer
        Dim ConnectList() As String
        Dim newPoints() As sGMPoint
        Dim PLIds() As Integer
        Dim PlNo As Integer

        Dim PathsList() As sGMArea
        Dim lastPoint1 As Short
        Dim point1 As Short
        Dim LastPoint2 As Short
        Dim point2 As Short


        ' Repeats the labelling pass. The unique point list is rebuilt from the current edges,
        ' both ends of every edge get their point index as text, and edges whose two ends map to
        ' the same point are dropped. The loop ends once a pass drops nothing or after 100 passes.
        Do
            RepeatRecurrsion = RepeatRecurrsion + 1
            newPoints = GetUniquePointsFromLines(inLins)
            NoOfLines = UBound(inLins)
            NoOfUniquePnts = UBound(newPoints)
            For i = 1 To NoOfLines
                For point1 = 1 To NoOfUniquePnts
                    If CheckTwoPointsSame(inLins(i).Pt1, newPoints(point1)) Then
                        ' Str adds a leading space, so index 3 is stored as " 3". Both ends use
                        ' the same format, so equal indices compare equal as strings below.
                        inLins(i).Pt1.Tag = Str(point1)
                        Exit For
                    End If
                Next point1
                For point2 = 1 To NoOfUniquePnts
                    If CheckTwoPointsSame(inLins(i).Pt2, newPoints(point2)) Then
                        inLins(i).Pt2.Tag = Str(point2)
                        Exit For
                    End If
                Next point2
                If Not inLins(i).Pt1.Tag = inLins(i).Pt2.Tag Then
                    LastPoint2 = LastPoint2 + 1
                    ReDim Preserve PolyLines(LastPoint2)
                    PolyLines(LastPoint2) = inLins(i)
                End If
            Next i

            ' PolyLines holds the kept edges. If it is as long as the input, nothing was dropped
            ' and it is used as is.
            If UBound(PolyLines) >= UBound(inLins) Or RepeatRecurrsion > 100 Then
                Exit Do
            End If
            inLins = CopyArray(PolyLines)
            LastPoint2 = 0
            ReDim PolyLines(LastPoint2)
        Loop


        'now we have unique points and the connectivity of each line item.

        'So look for dangles, ie a polyline that ends at a place that is not connected to anything;
        NoOfLines = UBound(PolyLines)
        ' Each unique point's Tag becomes a list of the numbers of the edges that touch it, each
        ' number preceded by spaces; for example, a point where edges 2 and 5 meet lists 2 then 5.
        ' With Option Strict Off, an edge's text tag is converted to a number to compare with
        ' point1.
        NoOfUniquePnts = UBound(newPoints)
        'Hashing unique points for connectivity to lines, this is under pnt.tag variable:
        For point1 = 1 To NoOfUniquePnts
            newPoints(point1).Tag = ""
            For i = 1 To NoOfLines
                If PolyLines(i).Pt1.Tag = point1 Or PolyLines(i).Pt2.Tag = point1 Then
                    newPoints(point1).Tag = newPoints(point1).Tag + " " + Str(i)
                End If
            Next i
        Next point1
        NoOfLines = UBound(PolyLines)
        'Now, per line, per point check the connectivity list
        ReDim linesFlag(NoOfLines)
        ' linesFlag(i) turns True once edge i has been walked, so each new loop starts at an edge
        ' not yet used.
        intIsolatedCount = 0
        PlNo = 0
        RepeatRecurrsion = 1
        Do
            Dim pointIsolated As Integer

            pointIsolated = 0
            For i = 1 To NoOfLines
                If linesFlag(i) Then pointIsolated = pointIsolated + 1
            Next

            ' Tracing ends once every edge has been used.
            If pointIsolated >= NoOfLines Then Exit Do

            For i = 1 To NoOfLines
                If Not linesFlag(i) Then
                    ' The start point index is read back from its text tag and becomes the first
                    ' entry of a new loop string.
                    point1 = PolyLines(i).Pt1.Tag
                    PlNo = PlNo + 1
                    ReDim Preserve ConnectList(PlNo)
                    ConnectList(PlNo) = Str(point1)
                    ' ConnectList(PlNo) is passed ByRef and extended in place with each visited
                    ' point index.
                    GetClosedPathConnectivityList(ConnectList(PlNo), i, PolyLines, linesFlag, newPoints)
                    Exit For
                End If
            Next i

            RepeatRecurrsion = RepeatRecurrsion + 1
            ' This caps the number of loops started, so tracing ends even if some edges are never
            ' flagged.
            If RepeatRecurrsion > 1000 Then

                'recurrrsion limiter reached. need to exit, otherwise does not match in ParseListToArray
                Exit Do
            End If
        Loop


        'Now get the points in the openings and make polylines.
        NoOfLines = UBound(ConnectList)
        ' One output area is made per traced loop. Each point is a copy of the unique point, so
        ' its Tag still holds the edge list written above.
        ReDim PathsList(NoOfLines)
        For PlNo = 1 To NoOfLines
            'Convert string list of points to array of points:
            PLIds = ParseListToArray(ConnectList(PlNo))
            NoOfUniquePnts = UBound(PLIds)
            ' Points are placed in the order the trace visited them, and the path closes
            ' implicitly from the last point back to the first.
            ReDim PathsList(PlNo).Points.Points(NoOfUniquePnts)
            For point1 = 1 To NoOfUniquePnts
                lastPoint1 = PLIds(point1)
                PathsList(PlNo).Points(point1) = newPoints(lastPoint1)
            Next point1
        Next PlNo

        GetClosedPathsFromLinesInList = CopyArray(PathsList)

    End Function

    ''' <summary>
    ''' Cuts one path into horizontal strips. Slicing levels come from four sources: the path's
    ''' vertex Y values, the end Y values of the cut lines, AdditionalHeights, and the Y of every
    ''' crossing between two cut lines. The levels are de-duplicated with the merge tolerance,
    ''' sorted, and optionally subdivided by MinYSpacing. For each band between two neighbouring
    ''' levels, the path's edges are intersected at the bottom and top, the X values are paired left
    ''' to right into trapezoids, and any cut line spanning a trapezoid splits it further.
    ''' </summary>
    Private Function TrapezoidTesselationForaPathAndLines(ByRef Path As sGMArea, ByRef lines() As sGMLines, ByRef AdditionalHeights() As Double, Optional ByRef MinYSpacing As Double = Double.MaxValue) As sGMArea()
        'Reason for having this is to have a finer mesh, otherwise we could just look at the intersection of the lines with lines and have a mesh

        Dim PP As sGMPoint
        Dim TotalLines As Integer
        Dim lls() As sGMLine
        Dim LnsOut() As sGMLine

        Dim j As Integer
        Dim MeshItems As Integer

        Dim yClosest() As Double
        Dim I As Integer

        Dim TotalGrids As Integer
        Dim LastParent As Integer
        Dim TotalPntInLine As Integer
        Dim TotalLineOutput As Integer
        Dim FirstOtherPt As Integer
        Dim MyTotalPointsInPath As Integer
        Dim LastOtherPt As Integer
        Dim YClosestLast As Integer
        Dim AbovePointX() As Double
        Dim BelowPointX() As Double
        Dim LowInterceptsX() As Double
        Dim HighInterceptsX() As Double
        Dim ClipAboveX() As Double
        Dim ClipBelowX() As Double
        Dim TagNULL() As String

        Dim CurrentArea As Integer
        Dim TempArea As sGMArea
        Dim TrapezoidAreas() As sGMArea

        ' TempArea is the clipping window reused for every trapezoid. Its corners are 1
        ' bottom-left, 2 top-left, 3 top-right and 4 bottom-right, the same order used for the
        ' output strips.
        TempArea.Points.Points = New sGMPoint(4) {}

        Dim Points() As sGMPoint
        Dim ptHolder As sGMPoint

        Dim smallestYSpacing As Double
        smallestYSpacing = MinYSpacing
        CurrentArea = 0

        MyTotalPointsInPath = Path.Points.Count()

        'First make sure the Y lines include all the lines; then this function is getting all the intersactions of the lines and the trapizoid

        For I = 1 To UBound(lines)
            TotalPntInLine = UBound(lines(I).Lines)
            TotalLines = TotalLines + TotalPntInLine
        Next

        ' There is room for every path vertex, two end points per cut line and every extra height;
        ' index 0 is never filled.
        ReDim yClosest(MyTotalPointsInPath + TotalLines * 2 + UBound(AdditionalHeights))

        'populate the intesections at all
        For I = 1 To MyTotalPointsInPath
            yClosest(I) = Path.Points(I).Model.Y
        Next I
        FirstOtherPt = MyTotalPointsInPath
        TotalPntInLine = 0
        For I = 1 To UBound(lines)
            TotalLineOutput = UBound(lines(I).Lines)
            TotalPntInLine = TotalPntInLine + TotalLineOutput
            For j = 1 To TotalLineOutput
                FirstOtherPt = FirstOtherPt + 2
                yClosest(FirstOtherPt - 1) = lines(I).Lines(j).Pt1.Model.Y
                yClosest(FirstOtherPt) = lines(I).Lines(j).Pt2.Model.Y
            Next j
        Next I

        ' The extra heights go after the cut-line ends. AdditionalHeights is read from index 1, so
        ' its element 0 is ignored.
        FirstOtherPt = MyTotalPointsInPath + TotalLines * 2
        For I = 1 To UBound(AdditionalHeights)
            yClosest(FirstOtherPt + I) = AdditionalHeights(I)
        Next I

        'Make an array of all the lines directly:
        ReDim LnsOut(TotalPntInLine)
        FirstOtherPt = 0
        For I = 1 To UBound(lines)
            For j = 1 To UBound(lines(I).Lines)
                FirstOtherPt = FirstOtherPt + 1
                LnsOut(FirstOtherPt) = lines(I).Lines(j)
            Next j
        Next I
        TotalPntInLine = UBound(LnsOut)

        'Put them in an array of points:
        LastParent = 0
        ReDim Points(LastParent)
        For I = 1 To TotalPntInLine
            For j = I + 1 To TotalPntInLine
                ' Crossings between cut lines become levels too. The window clipping sorts the
                ' bottom and top X values of the cut lines separately, which pairs them correctly
                ' only when no two cut lines cross inside a band.
                If LengthsIntersection(LnsOut(I), LnsOut(j), PP) Then
                    LastParent = LastParent + 1
                    ReDim Preserve Points(LastParent)
                    Points(LastParent) = PP
                End If
            Next j
        Next I

        'Put them at the end of the array:
        TotalLines = UBound(yClosest)
        ReDim Preserve yClosest(TotalLines + LastParent)

        For I = 1 To LastParent
            yClosest(TotalLines + I) = Points(I).Model.Y
        Next I

        'Arrange increasing and remove repeated:
        yClosest = RemoveSameValues(yClosest)
        ' Levels within cApp.Tol.PointMerge of an earlier kept level are dropped, and the rest are
        ' sorted ascending, so each band below runs from yClosest(I) to yClosest(I + 1).
        yClosest = ArrangeValuesFromMin(yClosest)

        For I = 1 To UBound(yClosest) - 1
            ' Bands taller than MinYSpacing get extra evenly spaced levels. TotalGrids is an
            ' Integer, so the quotient is rounded on assignment, the Int test always matches, and
            ' one level fewer than the rounded quotient is added. Example with spacing 3: a gap of
            ' 11 gives 3.67, rounded to 4, so 3 levels are added and the gap becomes four bands of
            ' 2.75; a gap of 9 gives 3, so 2 levels are added, making three bands of 3.
            If Math.Abs(yClosest(I) - yClosest(I + 1)) > smallestYSpacing Then
                TotalGrids = Math.Abs(yClosest(I) - yClosest(I + 1)) / smallestYSpacing
                If TotalGrids = Int(TotalGrids) Then
                    TotalGrids = TotalGrids - 1
                Else
                    TotalGrids = Int(TotalGrids)
                End If
                YClosestLast = UBound(yClosest)
                TotalLines = YClosestLast + TotalGrids
                ' New levels are appended after the current end. The For bound was fixed when the
                ' loop started, so appended values are not revisited, and the sort below puts them
                ' in place.
                ReDim Preserve yClosest(TotalLines)
                For j = 1 To TotalGrids
                    yClosest(YClosestLast + j) = yClosest(I) + (yClosest(I + 1) - yClosest(I)) / (TotalGrids + 1) * j
                Next j
            End If

        Next I

        yClosest = RemoveSameValues(yClosest)
        yClosest = ArrangeValuesFromMin(yClosest)


        'Find intercepts at each yClosest, for all boundarys, and come up with pieseweise-trapezoids
        LastOtherPt = UBound(yClosest)
        FirstOtherPt = 0
        For I = 1 To LastOtherPt - 1
            ' These are the intercepts of the path's non-horizontal edges at the band bottom. Only
            ' those tagged "both" or "down" are kept: "down" marks a height at an edge's lower
            ' end, meaning the edge rises into the band, while an edge that ends at this height
            ' from below does not belong to the band. TotalPntInLine takes the Boolean result, so
            ' True becomes a non-zero value.
            TotalPntInLine = XInterceptsAtHeightForPath(Path, yClosest(I), LowInterceptsX, TagNULL)

            If TotalPntInLine Then

                LastParent = 0
                For FirstOtherPt = 1 To UBound(TagNULL)
                    If TagNULL(FirstOtherPt) = "both" Or TagNULL(FirstOtherPt) = "down" Then
                        LastParent = LastParent + 1
                        ReDim Preserve BelowPointX(LastParent)
                        BelowPointX(LastParent) = LowInterceptsX(FirstOtherPt)
                    End If
                Next FirstOtherPt
                ReDim Preserve BelowPointX(LastParent)
                BelowPointX = ArrangeValuesFromMin(BelowPointX)

            End If

            ' Top intercepts are kept when tagged "both" or "up", meaning the edge reaches the
            ' band top from inside. Example: a V with its tip at (5,0) and arms to (3,2) and
            ' (7,2), in the band 0 to 2. The bottom gives 5 and 5 (both "down") and the top gives
            ' 3 and 7 (both "up"), forming one trapezoid with corners (5,0), (3,2), (7,2), (5,0).
            If LastParent > 0 Then
                TotalPntInLine = XInterceptsAtHeightForPath(Path, yClosest(I + 1), HighInterceptsX, TagNULL)
                If TotalPntInLine Then

                    LastParent = 0
                    For FirstOtherPt = 1 To UBound(TagNULL)
                        If TagNULL(FirstOtherPt) = "both" Or TagNULL(FirstOtherPt) = "up" Then
                            LastParent = LastParent + 1
                            ReDim Preserve AbovePointX(LastParent)
                            AbovePointX(LastParent) = HighInterceptsX(FirstOtherPt)
                        End If
                    Next FirstOtherPt
                    ReDim Preserve AbovePointX(LastParent)
                    AbovePointX = ArrangeValuesFromMin(AbovePointX)

                End If
                TempArea.Points.Points(1).Model.Y = yClosest(I)
                TempArea.Points.Points(2).Model.Y = yClosest(I + 1)
                TempArea.Points.Points(3).Model.Y = yClosest(I + 1)
                TempArea.Points.Points(4).Model.Y = yClosest(I)

                ' The band is meshed only when the bottom and top give the same, even number of X
                ' values. The sorted values then pair as entry and exit: pair k spans
                ' BelowPointX(2k-1) to BelowPointX(2k) at the bottom and the matching AbovePointX
                ' values at the top. Otherwise the band produces no strips.
                If UBound(AbovePointX) = UBound(BelowPointX) And UBound(AbovePointX) / 2 = Int(UBound(AbovePointX) / 2) Then
                    For FirstOtherPt = 1 To UBound(AbovePointX) Step 2
                        TempArea.Points.Points(1).Model.X = BelowPointX(FirstOtherPt)
                        TempArea.Points.Points(2).Model.X = AbovePointX(FirstOtherPt)
                        TempArea.Points.Points(3).Model.X = AbovePointX(FirstOtherPt + 1)
                        TempArea.Points.Points(4).Model.X = BelowPointX(FirstOtherPt + 1)

                        'Try to break the square if it is not a square:
                        lls = PrallelTrapezoidWindowClipping(TempArea, LnsOut)
                        ' lls holds the cut lines that span the whole band inside this trapezoid,
                        ' as segments with Pt1 on the bottom level and Pt2 on the top level; the
                        ' bottom and top X values are each sorted ascending.
                        TotalPntInLine = UBound(lls)
                        LastOtherPt = UBound(lls)
                        ReDim ClipAboveX(LastOtherPt)
                        ReDim ClipBelowX(TotalPntInLine)
                        For j = 1 To LastOtherPt
                            ClipAboveX(j) = lls(j).Pt2.Model.X
                            ClipBelowX(j) = lls(j).Pt1.Model.X
                        Next j

                        'Check if we have a square:
                        If TotalPntInLine <> LastOtherPt Or TotalPntInLine = 0 Or LastOtherPt = 0 Then
                            ' Both counts come from UBound(lls), so this branch runs exactly when
                            ' no cut line spans the trapezoid, and the trapezoid is stored whole.
                            CurrentArea = CurrentArea + 1
                            ReDim Preserve TrapezoidAreas(CurrentArea)
                            ReDim TrapezoidAreas(CurrentArea).Points.Points(4)
                            With TrapezoidAreas(CurrentArea)
                                .Points.Points(1).Model.X = BelowPointX(FirstOtherPt)
                                .Points.Points(1).Model.Y = yClosest(I)
                                .Points.Points(2).Model.X = AbovePointX(FirstOtherPt)
                                .Points.Points(2).Model.Y = yClosest(I + 1)
                                .Points.Points(3).Model.X = AbovePointX(FirstOtherPt + 1)
                                .Points.Points(3).Model.Y = yClosest(I + 1)
                                .Points.Points(4).Model.X = BelowPointX(FirstOtherPt + 1)
                                .Points.Points(4).Model.Y = yClosest(I)
                            End With
                        Else
                            'Square not found, need to break it into pieces:
                            CurrentArea = CurrentArea + 1
                            ' N spanning cut lines split the trapezoid into N + 1 pieces: the left
                            ' side to cut 1, cut k to cut k + 1, and cut N to the right side.
                            ' Example: a bottom from x 0 to 8 with cuts at 2 and 5 gives the
                            ' pieces 0–2, 2–5 and 5–8.
                            ReDim Preserve TrapezoidAreas(CurrentArea)
                            ReDim TrapezoidAreas(CurrentArea).Points.Points(4)
                            With TrapezoidAreas(CurrentArea)
                                .Points.Points(1).Model.X = BelowPointX(FirstOtherPt)
                                .Points.Points(1).Model.Y = yClosest(I)
                                .Points.Points(2).Model.X = AbovePointX(FirstOtherPt)
                                .Points.Points(2).Model.Y = yClosest(I + 1)
                                .Points.Points(3).Model.X = ClipAboveX(1)
                                .Points.Points(3).Model.Y = yClosest(I + 1)
                                .Points.Points(4).Model.X = ClipBelowX(1)
                                .Points.Points(4).Model.Y = yClosest(I)
                            End With

                            For LastOtherPt = 1 To LastOtherPt - 1
                                CurrentArea = CurrentArea + 1
                                ReDim Preserve TrapezoidAreas(CurrentArea)
                                ReDim TrapezoidAreas(CurrentArea).Points.Points(4)
                                With TrapezoidAreas(CurrentArea)
                                    .Points.Points(1).Model.X = ClipBelowX(LastOtherPt)
                                    .Points.Points(1).Model.Y = yClosest(I)
                                    .Points.Points(2).Model.X = ClipAboveX(LastOtherPt)
                                    .Points.Points(2).Model.Y = yClosest(I + 1)
                                    .Points.Points(3).Model.X = ClipAboveX(LastOtherPt + 1)
                                    .Points.Points(3).Model.Y = yClosest(I + 1)
                                    .Points.Points(4).Model.X = ClipBelowX(LastOtherPt + 1)
                                    .Points.Points(4).Model.Y = yClosest(I)
                                End With
                            Next LastOtherPt
                            CurrentArea = CurrentArea + 1
                            ReDim Preserve TrapezoidAreas(CurrentArea)
                            ReDim TrapezoidAreas(CurrentArea).Points.Points(4)
                            With TrapezoidAreas(CurrentArea)
                                .Points.Points(1).Model.X = ClipBelowX(LastOtherPt) '----------for the last element
                                .Points.Points(1).Model.Y = yClosest(I)
                                .Points.Points(2).Model.X = ClipAboveX(LastOtherPt)
                                .Points.Points(2).Model.Y = yClosest(I + 1)
                                .Points.Points(3).Model.X = AbovePointX(FirstOtherPt + 1) '------------for the beginning element
                                .Points.Points(3).Model.Y = yClosest(I + 1)
                                .Points.Points(4).Model.X = BelowPointX(FirstOtherPt + 1) '------------for the beginning element
                                .Points.Points(4).Model.Y = yClosest(I)
                            End With
                        End If
                    Next FirstOtherPt
                End If
            End If
        Next I

        ' Trims the array to the strips made. With none, the ReDim Preserve leaves a single
        ' element 0, so the result has UBound 0.
        ReDim Preserve TrapezoidAreas(CurrentArea)

        TrapezoidTesselationForaPathAndLines = CopyArray(TrapezoidAreas)

    End Function

    ''' <summary>
    ''' Entry i holds the edges of OtherPaths(i) that lie inside or on PathI, so the result lines up
    ''' with OtherPaths from index 1.
    ''' </summary>
    Private Function PathsBoundaryInPath(ByRef PathI As sGMArea, ByRef OtherPaths() As sGMArea) As sGMLines()
        'if it does have rebar, then it should not have a mesh that goes inside that
        'the factor of the mesh should be zero for thouse then

        Dim PathsBoundaryInPathI() As sGMLines
        'It will have to go throuh all other paths and the connectivity that this will have to Add

        Dim i As Integer

        'this function will give all the lines of other paths that are on this line
        'so we can find the additional y's caused by other paths
        ReDim PathsBoundaryInPathI(UBound(OtherPaths))
        For i = 1 To UBound(OtherPaths)
            PathsBoundaryInPathI(i).Lines = FindBoundaryLinesForAnOtherPath(PathI, OtherPaths(i))
        Next i

        PathsBoundaryInPath = CopyArray(PathsBoundaryInPathI)
    End Function

    ''' <summary>
    ''' Collects extra slicing levels for PathI. For each other path, it finds the edges of PathI
    ''' that lie inside that path; the argument order makes the other path the container. Every
    ''' vertex Y of the other path that lies strictly between the two end Y values of one of those
    ''' edges is then added, once per matching edge. Example: a PathI edge from (0,0) to (0,10)
    ''' inside the other path, plus an other-path vertex at Y 4, adds the level 4. Repeats are
    ''' removed later by RemoveSameValues.
    ''' </summary>
    Private Function AdditionalHeightsDueToOtherPaths(ByRef PathI As sGMArea, ByRef OtherPaths() As sGMArea) As Double()

        Dim yi As Double
        Dim i As Integer, j As Integer, k As Integer, cntr As Integer
        Dim LinesIntoSect() As sGMLine
        Dim NoOfAdditionalHeights As Integer
        Dim YiAdded() As Double

        NoOfAdditionalHeights = UBound(OtherPaths)

        cntr = 0
        ReDim YiAdded(cntr)

        For i = 1 To NoOfAdditionalHeights
            'get boundary lines of path i that are inside nonPathI
            LinesIntoSect = FindBoundaryLinesForAnOtherPath(OtherPaths(i), PathI)

            'Loop through all Y sections and add the ones that are inside.
            For j = 1 To OtherPaths(i).Points.Count()
                With OtherPaths(i).Points(j)
                    ' Get Y
                    yi = .Model.Y
                    'we have OtherPointSet in Lines() and we want to check whether a height is between the intercepts
                End With
                For k = 1 To UBound(LinesIntoSect)
                    ' And binds tighter than Or, so this reads as strictly between the edge's end
                    ' heights in either direction; a vertex exactly at an edge end adds nothing.
                    If LinesIntoSect(k).Pt1.Model.Y < yi And yi < LinesIntoSect(k).Pt2.Model.Y Or LinesIntoSect(k).Pt1.Model.Y > yi And yi > LinesIntoSect(k).Pt2.Model.Y Then
                        cntr = cntr + 1
                        ReDim Preserve YiAdded(cntr)
                        YiAdded(cntr) = yi
                    End If
                Next k

            Next j

        Next i

        AdditionalHeightsDueToOtherPaths = CopyArray(YiAdded)

    End Function

    ''' <summary>
    ''' Returns True when every vertex of inSmallPath is inside or on inBigPath according to
    ''' PointInsidePath2D; only vertices are tested, not edges. A small path with no points gives
    ''' True, since result starts True.
    ''' </summary>
    Private Function PathInsidePath2D(ByRef inBigPath As sGMArea, ByRef inSmallPath As sGMArea) As Boolean
        Dim i As Integer
        Dim TotalPtsInSmallPath As Integer
        Dim result As Boolean


        result = True

        TotalPtsInSmallPath = inSmallPath.Points.Count()

        For i = 1 To TotalPtsInSmallPath
            result = PointInsidePath2D(inSmallPath.Points(i), inBigPath)
            If Not result Then
                Exit For
            End If
        Next

        PathInsidePath2D = result
    End Function

    ''' <summary>
    ''' Splits collinear overlapping lines so that overlaps become separate, identical pieces. All
    ''' lines are first turned to point along +X (vertical ones along +Y), so both ends of two
    ''' collinear lines come in the same order. For each ordered pair (I, j), X1 and X2 say whether
    ''' j's ends lie strictly inside I, and X3 and X4 whether I's ends lie strictly inside j. New
    ''' lines raise TotalLines, and the Do While conditions are rechecked on each pass, so appended
    ''' lines are compared too.
    ''' </summary>
    Function ReMeshLinesOnLines(ByRef inLines() As sGMLine) As sGMLine()
        Dim TotalLines As Integer
        Dim LinesOut() As sGMLine
        Dim I As Integer
        Dim j As Integer
        Dim X1 As Boolean
        Dim X2 As Boolean
        Dim X3 As Boolean
        Dim X4 As Boolean
        Dim B1 As sGMPoint

        TotalLines = UBound(inLines)

        ReDim LinesOut(TotalLines)

        For I = 1 To TotalLines
            LinesOut(I) = FixLineDirAlongPositiveX(inLines(I))
        Next

        I = 1
        Do While I <= TotalLines
            j = 1
            Do While j <= TotalLines
                If I <> j Then
                    X1 = PointInBetweenEndPointsOfALine(LinesOut(I), LinesOut(j).Pt1)
                    X2 = PointInBetweenEndPointsOfALine(LinesOut(I), LinesOut(j).Pt2)
                    X3 = PointInBetweenEndPointsOfALine(LinesOut(j), LinesOut(I).Pt1)
                    X4 = PointInBetweenEndPointsOfALine(LinesOut(j), LinesOut(I).Pt2)

                    If X1 And X2 Then
                        TotalLines = TotalLines + 1
                        ReDim Preserve LinesOut(TotalLines)
                        LinesOut(TotalLines).Pt1 = LinesOut(j).Pt2
                        LinesOut(TotalLines).Pt2 = LinesOut(I).Pt2
                        LinesOut(I).Pt2 = LinesOut(j).Pt1
                    ElseIf X1 And Not X2 Then
                        TotalLines = TotalLines + 1
                        ReDim Preserve LinesOut(TotalLines)
                        If X4 Then
                            LinesOut(TotalLines).Pt1 = LinesOut(I).Pt2
                            LinesOut(TotalLines).Pt2 = LinesOut(j).Pt2
                            LinesOut(I).Pt2 = LinesOut(j).Pt1
                            LinesOut(j).Pt2 = LinesOut(TotalLines).Pt1
                        Else
                            LinesOut(TotalLines).Pt1 = LinesOut(j).Pt1
                            LinesOut(TotalLines).Pt2 = LinesOut(I).Pt2
                            LinesOut(I).Pt2 = LinesOut(j).Pt1
                        End If
                    ElseIf Not X1 And X2 Then
                        TotalLines = TotalLines + 1
                        ReDim Preserve LinesOut(TotalLines)
                        If X3 Then
                            LinesOut(TotalLines).Pt1 = LinesOut(j).Pt2
                            LinesOut(TotalLines).Pt2 = LinesOut(I).Pt2
                            LinesOut(I).Pt2 = LinesOut(TotalLines).Pt1
                            LinesOut(j).Pt2 = LinesOut(I).Pt1
                        Else
                            LinesOut(TotalLines).Pt1 = LinesOut(j).Pt2
                            LinesOut(TotalLines).Pt2 = LinesOut(I).Pt2
                            LinesOut(I).Pt2 = LinesOut(TotalLines).Pt1
                        End If
                    End If
                End If
                j = j + 1
                ' Both counters stop at 1000, which bounds the work when splitting keeps adding
                ' lines.
                If j > 1000 Then Exit Do
            Loop
            I = I + 1
            If I > 1000 Then Exit Do
        Loop

        ReMeshLinesOnLines = CopyArray(LinesOut)

    End Function

    '==================================================================================================================================================================
    '==================================================================================================================================================================
    'Geometry functions
    '==================================================================================================================================================================
    '==================================================================================================================================================================
    Public Function PointInsidePath2D(ByRef InPoint As sGMPoint, ByRef InPath As sGMArea) As Boolean
        'Get all intersection points
        'Arrange them
        'Count the intersections and their tags

        Dim LastTotalPolyPoints As Integer
        Dim FirstIntersectionsTotalPoints As Integer
        Dim StartPoint As sGMPoint
        Dim FinalPoint As sGMPoint
        Dim X As Double
        Dim y As Double
        Dim Z As Double
        Dim XX As Double
        Dim YY As Double
        Dim AA As Double
        Dim Tol As Double
        Dim BB As Double
        Dim xInt As Double
        Dim yPoint As Double
        Dim i As Integer
        Dim j As Integer
        Dim NeedtoExtend As Boolean
        Dim result As Boolean
        Dim extendIN As Double
        Dim PathsPoints() As sGMPoint
        Dim IntersectionPoints() As sGMPoint
        Dim FinalIntersectionPoints() As sGMPoint
        Dim totIntersectionPoints As Integer
        Dim IsRepeat As Boolean
        Dim LastIntersectionsTotalPoints As Integer

        ' This is a ray-casting test toward +X. A path with fewer than three points returns False.
        ' A point touching a vertex, or lying on an edge within the slope tolerance, returns True
        ' at once. Otherwise every non-horizontal edge whose Y span includes the point's Y adds
        ' its crossing when that crossing is strictly to the right; repeats with the same position
        ' and direction tag are dropped, and an odd count means inside.
        LastTotalPolyPoints = InPath.Points.Count()
        LastIntersectionsTotalPoints = LastTotalPolyPoints

        yPoint = InPoint.Model.Y

        If LastTotalPolyPoints <= 2 Then
            PointInsidePath2D = False
            Exit Function
        End If

        For j = 1 To LastTotalPolyPoints
            If j <> LastTotalPolyPoints Then
                X = InPath.Points(j).Model.X
                y = InPath.Points(j).Model.Y
                XX = InPath.Points(j + 1).Model.X
                YY = InPath.Points(j + 1).Model.Y
            Else
                X = InPath.Points(LastTotalPolyPoints).Model.X
                y = InPath.Points(LastTotalPolyPoints).Model.Y
                XX = InPath.Points(1).Model.X
                YY = InPath.Points(1).Model.Y
            End If

            ' Tol and BB hold the edge's X and Y differences, and Z and AA hold the point's
            ' offsets from the edge start; they feed the collinearity test below.
            Tol = XX - X
            BB = YY - y
            Z = InPoint.Model.X - X
            AA = InPoint.Model.Y - y

            If j = LastTotalPolyPoints Then
                If CheckTwoPointsSame(InPath.Points(LastTotalPolyPoints), InPoint) Or CheckTwoPointsSame(InPath.Points(1), InPoint) Then
                    PointInsidePath2D = True
                    Exit Function
                End If
            Else
                If CheckTwoPointsSame(InPath.Points(j), InPoint) Or CheckTwoPointsSame(InPath.Points(j + 1), InPoint) Then
                    PointInsidePath2D = True
                    Exit Function
                End If
            End If

            'if on the fence
            If (X <= InPoint.Model.X And InPoint.Model.X <= XX) Or (X >= InPoint.Model.X And InPoint.Model.X >= XX) Then 'the point is in between the two points that we're looking at
                If (y <= InPoint.Model.Y And InPoint.Model.Y <= YY) Or (y >= InPoint.Model.Y And InPoint.Model.Y >= YY) Then 'the point is in between them in the y direction
                    If Not Tol = 0 And Not Z = 0 Then
                        ' Within the edge's bounding box, equal slopes dy/dx (or dx/dy) within
                        ' 0.00001 put the point on the edge. Example: edge (0,0)–(4,2) and point
                        ' (2,1) both have slope 0.5. A point whose Z or AA is 0 is skipped by the
                        ' form that would divide by it.
                        If Math.Abs((BB / Tol) - (AA / Z)) < 0.00001 Then
                            PointInsidePath2D = True
                            Exit Function
                        End If
                    End If
                    If Not BB = 0 And Not AA = 0 Then
                        If Math.Abs((Tol / BB) - (Z / AA)) < 0.00001 Then
                            PointInsidePath2D = True
                            Exit Function
                        End If
                    End If
                End If
            End If

            If BB <> 0 Then
                If (y <= InPoint.Model.Y And InPoint.Model.Y <= YY) Or (y >= InPoint.Model.Y And InPoint.Model.Y >= YY) Then
                    ' This is the crossing of the horizontal through the point with this edge.
                    ' Example: edge (4,0)–(4,4) and point (2,2) give X 4, which is to the right,
                    ' so it counts.
                    xInt = X + (XX - X) / (YY - y) * (yPoint - y)
                    If xInt > InPoint.Model.X Then
                        FirstIntersectionsTotalPoints = FirstIntersectionsTotalPoints + 1
                        ReDim Preserve IntersectionPoints(FirstIntersectionsTotalPoints)
                        IntersectionPoints(FirstIntersectionsTotalPoints).Model.X = xInt
                        IntersectionPoints(FirstIntersectionsTotalPoints).Model.Y = yPoint
                        'Find the tag of the Intersection here from Polypoint(j+1).tag and poltpoint(j)
                        If BB > 0 Then
                            ' The tag records the edge's direction, rising "up" or falling "down";
                            ' two crossings at one spot count once only when their tags match.
                            IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "up"  'the ordering does not matter here
                        ElseIf BB < 0 Then
                            IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "down"
                        ElseIf BB = 0 Then
                            If Tol > 0 Then
                                IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "up"
                            Else
                                IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "down"
                            End If
                        End If
                    End If
                End If
            End If

        Next j 'next line of polypoints

        If FirstIntersectionsTotalPoints > 0 Then 'if there are any intersections
            'check for repeats (then eventually check for the merged ones) 
            totIntersectionPoints = 1
            ReDim FinalIntersectionPoints(totIntersectionPoints)
            FinalIntersectionPoints(totIntersectionPoints) = IntersectionPoints(1)

            For i = 2 To FirstIntersectionsTotalPoints 'for each point in finalIntPt
                IsRepeat = False
                For j = 1 To totIntersectionPoints
                    ' A ray through a vertex where two edges both rise (or both fall) gives two
                    ' equal crossings with the same tag, which are counted once. At a peak or
                    ' valley the tags differ, both crossings stay, and the parity is unchanged.
                    ' Example: diamond (2,0), (4,2), (2,4), (0,2) with point (1,2): the two right
                    ' edges both give (4,2) tagged "up", so the count is 1 and the point is
                    ' inside.
                    If CheckTwoPointsSame(FinalIntersectionPoints(j), IntersectionPoints(i)) And FinalIntersectionPoints(j).Tag = IntersectionPoints(i).Tag Then
                        IsRepeat = True
                    End If
                Next j
                If IsRepeat = False Then
                    totIntersectionPoints = totIntersectionPoints + 1
                    ReDim Preserve FinalIntersectionPoints(totIntersectionPoints)
                    FinalIntersectionPoints(totIntersectionPoints) = IntersectionPoints(i)
                End If
            Next i
        End If

        ' Zero or an even number of crossings means outside.
        If totIntersectionPoints \ 2 = totIntersectionPoints / 2 Then
            PointInsidePath2D = False
        Else
            PointInsidePath2D = True
        End If

    End Function

    '==================================================================================================================================================================
    '==================================================================================================================================================================
    'Modification of lines
    '==================================================================================================================================================================
    '==================================================================================================================================================================
    Private Function SetLineDirection(ByRef inLin As sGMLine, Optional ByRef isCW As Boolean = True) As sGMLine
        Dim TempPoint As sGMPoint

        ' With isCW True (the default), the ends are swapped when X decreases, so Pt2.X is never
        ' less than Pt1.X; with False, the same is done on Y. Vertical lines keep their order in
        ' the default mode. inLin is ByRef, so the caller's line changes too.
        If isCW Then
            If inLin.Pt2.Model.X - inLin.Pt1.Model.X < 0 Then
                TempPoint = inLin.Pt1
                inLin.Pt1 = inLin.Pt2
                inLin.Pt2 = TempPoint
            End If
        Else
            If inLin.Pt2.Model.Y - inLin.Pt1.Model.Y < 0 Then
                TempPoint = inLin.Pt1
                inLin.Pt1 = inLin.Pt2
                inLin.Pt2 = TempPoint
            End If
        End If
        SetLineDirection = inLin
    End Function

    Public Function GetUniquePointsFromLines(ByRef inLins() As sGMLine) As sGMPoint()
        Dim TotalLines As Integer
        Dim totalPnts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim NewPnt As Boolean

        ' Collects distinct end points in first-seen order, Pt1 before Pt2 for each line, using
        ' CheckTwoPointsSame. Each line adds at most two points, hence the initial size. Example:
        ' lines A–B and B–C give A, B, C. The copy kept is the first occurrence, with its Tag.
        TotalLines = UBound(inLins)
        totalPnts = 2 * TotalLines
        Dim NewPoints() As sGMPoint
        ReDim NewPoints(totalPnts)

        ' get unique pointes from both lines
        totalPnts = 0
        For i = 1 To TotalLines
            NewPnt = False
            For j = 1 To totalPnts
                If CheckTwoPointsSame(inLins(i).Pt1, NewPoints(j)) Then
                    NewPnt = True
                    Exit For
                End If
            Next
            If NewPnt = False Then
                totalPnts = totalPnts + 1
                NewPoints(totalPnts) = inLins(i).Pt1
            End If
            NewPnt = False
            For j = 1 To totalPnts
                If CheckTwoPointsSame(inLins(i).Pt2, NewPoints(j)) Then
                    NewPnt = True
                    Exit For
                End If
            Next j
            If NewPnt = False Then
                totalPnts = totalPnts + 1
                NewPoints(totalPnts) = inLins(i).Pt2
            End If
        Next i

        ReDim Preserve NewPoints(totalPnts)
        GetUniquePointsFromLines = CopyArray(NewPoints)

    End Function

    Private Function GetClosedPathConnectivityList(ByRef inStartList As String, ByRef inLineId As Integer, ByRef inLins() As sGMLine, ByRef inFlag() As Boolean, ByRef inPts() As sGMPoint) As String
        'inPts is the set of unique points of the lines

        Dim i As Integer
        Dim connectToLine As Integer
        Dim nextLine As Integer
        Dim PointA As Integer
        Dim PointB As Integer
        Dim angleA As Double
        Dim angleB As Double
        Dim index1 As Short
        Dim index2 As Short
        Dim cPoints() As Integer
        Dim maxAngleB As Double
        Dim TmpStr As String

        ' This is the recursive step of loop tracing. inStartList holds the visited point indices
        ' as text and is extended in place; an inLineId of 0 means no further edge was found,
        ' which ends the walk.
        If inLineId = 0 Then
            GetClosedPathConnectivityList = inStartList
            Exit Function
        End If

        ' The edge is marked first so that the outer loop in GetClosedPathsFromLinesInList does
        ' not start a new loop from it.
        inFlag(inLineId) = True

        index1 = inLins(inLineId).Pt1.Tag
        index2 = inLins(inLineId).Pt2.Tag

        cPoints = ParseListToArray(inStartList)
        For i = 1 To UBound(cPoints)
            If cPoints(i) = index1 Then
                PointA = i
            End If
            If cPoints(i) = index2 Then
                PointB = i
            End If
        Next

        ' When both ends of the edge are already in the list, the loop has closed.
        If PointA > 0 And PointB > 0 Then
            'Reached the closure. Stop recurrsion from here.
            'Must be the last line id.
            GetClosedPathConnectivityList = inStartList
            Exit Function
        Else
            ' The end not yet in the list is the next point. connectToLine holds that point's
            ' index, not a line number, and PointA becomes the index of the end already visited.
            If PointA = 0 Then
                connectToLine = index1
                PointA = index2
            Else
                connectToLine = index2
                PointA = index1
            End If
        End If

        inStartList = inStartList & " " & connectToLine
        ' angleA is the direction of travel along the current edge into the new point. Each other
        ' edge listed in the new point's Tag is measured leaving that point with
        ' PointsGetAngleAboutZ, and the one with the largest numeric difference angleB - angleA is
        ' followed; ties go to the later edge because of >=. The difference is not wrapped: after
        ' an arrival of 90, candidates of 30 and 200 give -60 and 110, and the second is chosen.
        angleA = PointsGetAngleAboutZ(inPts(PointA), inPts(connectToLine))
        TmpStr = Trim(inPts(connectToLine).Tag)
        If Not TmpStr = "" Then
            cPoints = ParseListToArray(TmpStr)
            For i = 1 To UBound(cPoints)
                If cPoints(i) <> inLineId Then
                    'Get maximum angle between tangents:
                    If nextLine = 0 Then maxAngleB = Double.MinValue
                    index1 = inLins(cPoints(i)).Pt1.Tag
                    index2 = inLins(cPoints(i)).Pt2.Tag
                    ' The candidate is oriented so that PointA is the shared end and PointB the
                    ' far end.
                    If index1 = connectToLine Then
                        PointA = index1
                        PointB = index2
                    Else
                        PointA = index2
                        PointB = index1
                    End If

                    angleB = PointsGetAngleAboutZ(inPts(PointA), inPts(PointB))
                    angleB = angleB - angleA
                    If angleB >= maxAngleB Then
                        maxAngleB = angleB
                        nextLine = cPoints(i)
                    End If
                End If
            Next
            ' The walk continues along the chosen edge, and the list grows through the ByRef
            ' argument.
            GetClosedPathConnectivityList(inStartList, nextLine, inLins, inFlag, inPts)
        Else
            GetClosedPathConnectivityList = inStartList
        End If
    End Function

    Public Function LengthsIntersection(ByRef Length1 As sGMLine, ByRef Length2 As sGMLine, ByRef OutPoint As sGMPoint) As Boolean
        'OUTPUT TRUE OR FALSE
        Dim X1 As Double
        Dim x2 As Double
        Dim X3 As Double
        Dim x4 As Double

        Dim y1 As Double
        Dim y2 As Double
        Dim y3 As Double
        Dim y4 As Double

        Dim Cy1 As Double
        Dim Cy2 As Double

        Dim Cx1 As Double
        Dim Cx2 As Double

        Dim s As Double

        X1 = Length1.Pt1.Model.X
        x2 = Length1.Pt2.Model.X
        X3 = Length2.Pt1.Model.X
        x4 = Length2.Pt2.Model.X

        y1 = Length1.Pt1.Model.Y
        y2 = Length1.Pt2.Model.Y
        y3 = Length2.Pt1.Model.Y
        y4 = Length2.Pt2.Model.Y

        ' If the second segment is not horizontal, Cy1 and Cy2 are its line's X at the heights of
        ' the first segment's ends, and Cx1 and Cx2 are the horizontal offsets from those ends.
        ' Opposite signs mean the first segment's ends lie on opposite sides of that line. If the
        ' second segment is horizontal the roles swap, and if both are horizontal the result is
        ' False.
        If y3 <> y4 Then
            Cy1 = X3 + ((x4 - X3) / (y4 - y3)) * (y1 - y3)
            Cy2 = X3 + ((x4 - X3) / (y4 - y3)) * (y2 - y3)
            Cx1 = Cy1 - X1
            Cx2 = Cy2 - x2
        ElseIf y2 <> y1 Then
            Cy1 = X1 + ((x2 - X1) / (y2 - y1)) * (y3 - y1)
            Cy2 = X1 + ((x2 - X1) / (y2 - y1)) * (y4 - y1)
            Cx1 = Cy1 - X3
            Cx2 = Cy2 - x4
        Else
            Return False
        End If

        ' The same sign means no crossing. Otherwise the point is interpolated by the fraction
        ' |Cx1| / |Cx1 - Cx2|. Example: segments (0,0)–(4,4) and (0,4)–(4,0) give Cx1 4 and Cx2
        ' -4, so the fraction is 0.5 and the point is (2,2). A Cx1 of 0, meaning an end point lies
        ' exactly on the other line, gives False.
        If Cx1 * Cx2 > 0 Then
            LengthsIntersection = False

        ElseIf Cx1 <> 0 And Cx1 - Cx2 <> 0 Then
            If y3 <> y4 Then
                OutPoint.Model.Y = y1 + ((y2 - y1) / Math.Abs(Cx1 - Cx2)) * Math.Abs(Cx1)
                OutPoint.Model.X = X1 + ((x2 - X1) / Math.Abs(Cx1 - Cx2)) * Math.Abs(Cx1)
            Else
                OutPoint.Model.Y = y3 + ((y4 - y3) / Math.Abs(Cx1 - Cx2)) * Math.Abs(Cx1)
                OutPoint.Model.X = X3 + ((x4 - X3) / Math.Abs(Cx1 - Cx2)) * Math.Abs(Cx1)
            End If
            ' The candidate must lie on both segments according to PointOnLineGM, which rejects
            ' crossings of the extended lines that fall outside either segment.
            If PointOnLineGM(Length1, OutPoint) = True And PointOnLineGM(Length2, OutPoint) = True Then
                LengthsIntersection = True
            Else
                LengthsIntersection = False
            End If
        Else
            LengthsIntersection = False
        End If
    End Function

    Private Function RemoveSameValues(ByRef Values() As Double) As Double()
        'Dimension Variables
        Dim xorig() As Double
        Dim xx() As Double
        Dim TotalPnt As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Equality As Boolean
        'Giving Values:
        TotalPnt = UBound(Values)
        ' Keeps values in input order from index 1, dropping any value within cApp.Tol.PointMerge
        ' of a value already kept; values are compared only with kept values. Example with
        ' tolerance 0.001: 1.0, 1.0005, 2.0 gives 1.0, 2.0. When there is no value at index 1 or
        ' above, no result is assigned and the caller receives Nothing.
        If TotalPnt < 1 Then Exit Function
        If TotalPnt = 1 Then
            Return CopyArray(Values)
        Else
            k = 1
            ReDim xx(k)
            xx(k) = Values(1) 'sort the first one
            For i = 2 To TotalPnt
                Equality = True
                For j = 1 To k
                    If Math.Abs(Values(i) - xx(j)) <= cApp.Tol.PointMerge Then
                        Equality = False
                        Exit For
                    End If
                Next j
                If Equality = True Then
                    k = k + 1
                    ReDim Preserve xx(k)
                    xx(k) = Values(i)
                End If
            Next i
            Return CopyArray(xx)
        End If
    End Function

    Private Function ArrangeValuesFromMin(ByRef inValues() As Double) As Double()

        'Dimension Variables
        Dim xxorig() As Double
        Dim xx() As Double
        Dim TotalPntInLine As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Min As Double
        'Giving Values:
        TotalPntInLine = UBound(inValues)
        If TotalPntInLine = 0 Then
            ArrangeValuesFromMin = CopyArray(inValues)
            Exit Function
        End If
        ' This is an exchange sort, ascending over indices 1 to n, done in place on inValues.
        ' inValues is ByRef, so the caller's array is sorted as well, and index 0 stays where it
        ' is.
        For i = 1 To TotalPntInLine
            For j = i + 1 To TotalPntInLine
                If inValues(j) < inValues(i) Then
                    Min = inValues(j)
                    inValues(j) = inValues(i)
                    inValues(i) = Min
                End If
            Next j
        Next i
        ArrangeValuesFromMin = CopyArray(inValues)
    End Function

    Private Function XInterceptsAtHeightForPath(ByRef Path As sGMArea, ByRef height As Double, ByRef xIntercepts() As Double, ByRef tags() As String) As Boolean
        Dim polys() As sGMLine
        Dim PathTotalPnt As Integer
        Dim k As Integer
        Dim Openss As Boolean
        Dim xInt As Double
        Dim tagOut As String
        Dim yi As Integer
        Dim ms1 As Boolean

        PathTotalPnt = Path.Points.Count()
        polys = MakeLinesFromPoints(Path.Points.Points)

        ' Loops over the closed edge list from MakeLinesFromPoints: Points.Count entries, with the
        ' last edge closing the path. Horizontal edges are skipped because their crossing is not a
        ' single X. Results go into xIntercepts and tags from index 1 in edge order, unsorted, and
        ' the return value says whether any edge reached the height.
        For k = 1 To PathTotalPnt
            If polys(k).Pt1.Model.Y <> polys(k).Pt2.Model.Y Then
                Openss = XInterceptAtHeight(polys(k), height, xInt, tagOut)
                If Openss Then
                    ms1 = True
                    yi = yi + 1
                    ReDim Preserve xIntercepts(yi)
                    ReDim Preserve tags(yi)
                    tags(yi) = tagOut
                    xIntercepts(yi) = xInt
                End If
            End If

        Next k

        XInterceptsAtHeightForPath = ms1

    End Function

    Private Function PrallelTrapezoidWindowClipping(ByRef Path As sGMArea, ByRef lines() As sGMLine) As sGMLine()
        'This subrotine will clip boundaries of a path to a piecewise linear function which works fine for paths because they
        'dont have an x irregularity

        Dim i As Integer, j As Integer, TotalLines As Integer
        Dim x1 As Double, x2 As Double, x3 As Double, x4 As Double
        Dim xBelow() As Double, xAbove() As Double, y1 As Double, y2 As Double
        Dim LoA As Integer
        Dim PolysInPath() As sGMLine
        Dim PntTemp As sGMPoint
        Dim xInt As Double
        Dim xIntAbove As Double


        TotalLines = UBound(lines)

        ' The four corners are expected in the tessellator's order (1 bottom-left, 2 top-left, 3
        ' top-right, 4 bottom-right), so y1 is the bottom level and y2 the top. With fewer than
        ' four points, no result is assigned.
        If Path.Points.Count() < 4 Then
            Exit Function
        End If
        x1 = Path.Points(1).Model.X
        x2 = Path.Points(2).Model.X
        x3 = Path.Points(3).Model.X
        x4 = Path.Points(4).Model.X
        y1 = Path.Points(1).Model.Y
        y2 = Path.Points(2).Model.Y

        LoA = 0
        ReDim PolysInPath(LoA)

        For i = 1 To TotalLines
            'delete all the lines that their both point are above or below the limits
            If Not (lines(i).Pt1.Model.Y < y1 And lines(i).Pt2.Model.Y < y1 Or lines(i).Pt1.Model.Y > y1 And lines(i).Pt2.Model.Y > y1 Or lines(i).Pt1.Model.Y < y2 And lines(i).Pt2.Model.Y < y2 Or lines(i).Pt1.Model.Y > y2 And lines(i).Pt2.Model.Y > y2) Then
                'if one point is on but not the other, then find the intercapt with the limits
                If lines(i).Pt1.Model.Y <> lines(i).Pt2.Model.Y Then
                    ' Lines that pass the filter above reach from at or below y1 to at or above
                    ' y2, so they span the whole band, and horizontal ones are skipped. xInt is
                    ' the crossing at the top level y2, and xIntAbove is the crossing at the
                    ' bottom level y1.
                    xInt = lines(i).Pt1.Model.X + (lines(i).Pt2.Model.X - lines(i).Pt1.Model.X) / (lines(i).Pt2.Model.Y - lines(i).Pt1.Model.Y) * (y2 - lines(i).Pt1.Model.Y)
                    xIntAbove = lines(i).Pt1.Model.X + (lines(i).Pt2.Model.X - lines(i).Pt1.Model.X) / (lines(i).Pt2.Model.Y - lines(i).Pt1.Model.Y) * (y1 - lines(i).Pt1.Model.Y)
                    ' The crossing must fall on the top edge between x2 and x3 and on the bottom
                    ' edge between x1 and x4, ends included, so a cut lying along a side of the
                    ' trapezoid is also kept.
                    If x2 <= xInt And xInt <= x3 And (x1 <= xIntAbove And xIntAbove <= x4) Then
                        'Test if line crosses x=constant.
                        'if a line crosses, save x coordinate but use top point as origin
                        LoA = LoA + 1
                        ReDim Preserve xBelow(LoA)
                        ReDim Preserve xAbove(LoA)
                        xBelow(LoA) = xInt
                        xAbove(LoA) = xIntAbove
                    End If
                End If
            End If
        Next i
        If LoA > 0 Then
            'Arrange both lines x's to ascending values.
            xBelow = ArrangeValuesFromMin(xBelow)
            ' The bottom and top X values are sorted independently, then paired by rank into
            ' segments from (bottom X, y1) to (top X, y2); this holds only if the cut lines do not
            ' cross inside the band.
            xAbove = ArrangeValuesFromMin(xAbove)
            ReDim PolysInPath(LoA)
            For i = 1 To LoA
                PolysInPath(i).Pt1.Model.X = xAbove(i)
                PolysInPath(i).Pt1.Model.Y = y1
                PolysInPath(i).Pt2.Model.X = xBelow(i)
                PolysInPath(i).Pt2.Model.Y = y2
            Next i
        End If

        PrallelTrapezoidWindowClipping = CopyArray(PolysInPath)

    End Function

    Private Function FindBoundaryLinesForAnOtherPath(ByRef MainPath As sGMArea, ByRef SubPath As sGMArea) As sGMLine()

        Dim LastAlong As Integer
        Dim Path2NewWithPt1IntersectionPts As sGMArea
        Dim LinesAlongThePath() As sGMLine
        Dim SubPathLines() As sGMLine
        Dim Along() As sGMLine


        ReDim Along(LastAlong)
        ' SubPath gets MainPath's crossing points inserted along its edges, so each resulting edge
        ' piece runs between crossings, and a piece is kept when both its ends are inside or on
        ' MainPath. Ends found on MainPath's outline get Tag "Boundary" through the ByRef calls in
        ' LineInsidePath, and the kept copies keep that tag.
        Path2NewWithPt1IntersectionPts.Points.Points = InsertPointsInPath1AtIntersectionOfPath2(SubPath, MainPath)

        SubPathLines = MakeLinesFromPoints(Path2NewWithPt1IntersectionPts.Points.Points)

        Dim TotalAlongLines As Integer
        Dim j As Integer
        TotalAlongLines = UBound(SubPathLines)

        Dim lastAlongPath As Integer
        For j = 1 To TotalAlongLines
            If LineInsidePath(SubPathLines(j), MainPath) Then
                lastAlongPath = lastAlongPath + 1
                ReDim Preserve Along(lastAlongPath)
                Along(lastAlongPath) = SubPathLines(j)
            End If
        Next j

        FindBoundaryLinesForAnOtherPath = CopyArray(Along)

    End Function

    Public Function FixLineDirAlongPositiveX(ByRef inLine As sGMLine) As sGMLine
        Dim dumLine As sGMLine
        ' Returns the line unchanged when it already points along +X, or along +Y when nearly
        ' vertical. Otherwise it returns a new line with swapped ends, whose own Tag is left
        ' empty.
        If CheckLineIsAlongPositiveX(inLine) Then
            dumLine = inLine
        Else
            dumLine.Pt1 = inLine.Pt2
            dumLine.Pt2 = inLine.Pt1
        End If

        FixLineDirAlongPositiveX = dumLine
    End Function

    Public Function CheckLineIsAlongPositiveX(ByRef inLine As sGMLine) As Boolean
        Dim diffX As Double
        Dim diffY As Double

        diffX = inLine.Pt2.Model.X - inLine.Pt1.Model.X
        diffY = inLine.Pt2.Model.Y - inLine.Pt1.Model.Y

        ' Any positive X difference counts, even one below the tolerance; only when X decreases
        ' does the tolerance matter. Example with tolerance 0.001: dX -0.0005 with dY 5 is treated
        ' as vertical and gives True, while dX -0.0005 with dY -5 gives False.
        If diffX > 0 Then
            CheckLineIsAlongPositiveX = True
        ElseIf Math.Abs(diffX) < cApp.Tol.PointMerge Then
            If diffY >= 0 Then 'vertical on positive y or origin
                CheckLineIsAlongPositiveX = True
            Else
                CheckLineIsAlongPositiveX = False
            End If
        Else
            CheckLineIsAlongPositiveX = False
        End If

    End Function

    Private Function PointInBetweenEndPointsOfALine(ByRef inLine As sGMLine, ByRef InPoint As sGMPoint) As Boolean
        Dim PointRatio As Double
        PointInBetweenEndPointsOfALine = False 'false means that it does not go under, over or through
        ' The ends are excluded: GMPointOnLine returns a ratio of 0 or 1 for points within
        ' tolerance of an end, so such points give False.
        If GMPointOnLine(inLine, InPoint, PointRatio) Then
            If PointRatio > 0 And PointRatio < 1 Then 'between the two end points (0 is pt1, 1 is pt2)
                PointInBetweenEndPointsOfALine = True
            End If
        End If
    End Function

    Public Function GMPointOnLine(ByRef inLine As sGMLine, ByRef inPt As sGMPoint, ByRef outRd As Double) As Boolean
        'vecLnHat is the line dir
        'vecP1toP is from line end1 to inpt
        Dim dumV As Double
        Dim inV As Double
        Dim projectV As Double
        Dim rst As Integer
        Dim inTol As Double
        Dim outTolFlag As Boolean

        inTol = cApp.Tol.PointMerge
        GMPointOnLine = False

        Dim vecLnHat(3) As Double
        Dim vecP1toP(3) As Double


        outTolFlag = False
        outRd = 0

        ' vecP1toP is the unit direction from Pt1 to the point, and inV is the distance between
        ' them. A point within tolerance of Pt1 is on the line with outRd 0; one within tolerance
        ' of Pt2 is on the line with outRd 1.
        rst = LineToVector(inLine.Pt1.Model.X, inLine.Pt1.Model.Y, inLine.Pt1.Model.Z, inPt.Model.X, inPt.Model.Y, inPt.Model.Z, vecP1toP, inV)

        'points are close to endpoints.
        If inV < inTol Then
            'pt1 close to point
            GMPointOnLine = True
            outRd = 0

            Exit Function
        End If

        rst = LineToVector(inLine.Pt2.Model.X, inLine.Pt2.Model.Y, inLine.Pt2.Model.Z, inPt.Model.X, inPt.Model.Y, inPt.Model.Z, vecLnHat, projectV)

        'pt2 close to point
        If projectV < inTol Then
            GMPointOnLine = True
            outRd = 1
            Exit Function
        End If

        'create line direction vector, and find line length.
        If Not LineToVector(inLine.Pt1.Model.X, inLine.Pt1.Model.Y, inLine.Pt1.Model.Z, inLine.Pt2.Model.X, inLine.Pt2.Model.Y, inLine.Pt2.Model.Z, vecLnHat, dumV) Then
            ' A line shorter than the tolerance has no direction, so the result is False with
            ' outRd 0.
            outRd = 0
            Exit Function
        End If

        ' outRd is the distance from Pt1 divided by the line length; beyond 1, the point is past
        ' Pt2. Otherwise the two unit directions must agree within tolerance (a dot product near
        ' 1), which rejects points off the line or behind Pt1. Example with line (0,0)–(10,0):
        ' point (4,0) gives outRd 0.4 and dot 1, so True; point (4,3) gives distance 5, outRd 0.5
        ' and dot 0.8, so False.
        outRd = inV / dumV   'returning the parametric value of the inpt
        'Short circuit to end the calculation early.
        If outRd > 1 Then Exit Function

        If 1 - DotProduct(vecP1toP, vecLnHat) > inTol Then Exit Function

        GMPointOnLine = True
        Exit Function

    End Function

    Public Function LineToVector(ByRef X1 As Double, ByRef y1 As Double, ByRef Z1 As Double, ByRef X2 As Double, ByRef Y2 As Double, ByRef z2 As Double, ByRef outVec() As Double, ByRef outL As Double) As Boolean
        'Converts a line (from 1 to 2) into a length (the line) and a unit
        'vector.

        LineToVector = False 'TRUE normal FALSE error or less than tolerance.

        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double

        dX = X2 - X1
        dY = Y2 - y1
        dZ = z2 - Z1
        outL = Math.Sqrt(dX * dX + dY * dY + dZ * dZ)

        ' outL is always set, but outVec is filled only when the length reaches
        ' cApp.Tol.PointMerge; shorter segments return False and leave outVec as it was. outVec is
        ' used from index 1 to 3.
        If outL < cApp.Tol.PointMerge Then Exit Function

        outVec(1) = dX / outL
        outVec(2) = dY / outL
        outVec(3) = dZ / outL
        LineToVector = True

    End Function

    Public Function PointsGetAngleAboutZ(ByRef inPt1 As sGMPoint, ByRef inPt2 As sGMPoint) As Double


        Dim dX As Double
        Dim dY As Double
        Dim ang As Double

        dX = inPt2.Model.X - inPt1.Model.X
        dY = inPt2.Model.Y - inPt1.Model.Y

        ' Components smaller than 0.000001 are zeroed, so nearly axis-aligned directions give
        ' exact axis angles.
        If Math.Abs(dX) < 0.000001 Then dX = 0
        If Math.Abs(dY) < 0.000001 Then dY = 0

        ang = modGeneral.CalculateAngle2D(dX, dY)

        ang = ang * cApp.PI180

        ' Any angle whose Int is -90, that is from -90 up to but not including -89, becomes 270.
        If Int(ang) = -90 Then ang = 270

        Return ang
    End Function

    Public Function DotProduct(ByRef a() As Double, ByRef b() As Double) As Double

        ' Uses elements 1 to 3 only, matching the vectors filled by LineToVector.
        Return a(1) * b(1) + a(2) * b(2) + a(3) * b(3)
    End Function
    Public Function PointOnLineGM(ByRef inLine As sGMLine, ByRef InPoint As sGMPoint) As Boolean
        Dim XFirst As Double
        Dim xsecond As Double
        Dim XLine As Double

        Dim X1 As Double
        Dim xx2 As Double
        Dim xOriginal As Double

        Dim y1 As Double
        Dim yy2 As Double
        Dim YLine As Double

        X1 = inLine.Pt1.Model.X
        xx2 = inLine.Pt2.Model.X

        y1 = inLine.Pt1.Model.Y
        yy2 = inLine.Pt2.Model.Y

        ' The point lies on the segment when its distances to the two ends add up to the segment
        ' length within a relative factor of 0.000000000001. Example: segment (0,0)–(4,0) and
        ' point (1,0) give 1 + 3 = 4, so True; point (1,0.01) gives a sum slightly above 4, so
        ' False. For a zero-length segment only the end point itself passes.
        XFirst = Math.Sqrt((X1 - InPoint.Model.X) ^ 2 + (y1 - InPoint.Model.Y) ^ 2)
        xsecond = Math.Sqrt((xx2 - InPoint.Model.X) ^ 2 + (yy2 - InPoint.Model.Y) ^ 2)
        XLine = Math.Sqrt((X1 - xx2) ^ 2 + (y1 - yy2) ^ 2)

        If Math.Abs(XLine - (XFirst + xsecond)) <= XLine * 0.000000000001 Then
            PointOnLineGM = True
        Else
            PointOnLineGM = False
        End If


    End Function

    Private Function MakeLinesFromPoints(ByRef InPoints() As sGMPoint) As sGMLine()
        Dim TotalPt As Integer
        Dim Line() As sGMLine
        Dim i As Integer

        TotalPt = UBound(InPoints)
        ' n points give n edges from index 1, with edge n closing from the last point back to the
        ' first; fewer than two points give only element 0. Edges 1 to n - 1 get a direction tag,
        ' decided by Y first and by X for horizontal edges, while the closing edge keeps an empty
        ' tag.
        If TotalPt < 2 Then
            ReDim Line(0)
            MakeLinesFromPoints = CopyArray(Line)
        Else
            ReDim Line(TotalPt)
            For i = 1 To TotalPt - 1
                Line(i).Pt1 = InPoints(i)
                Line(i).Pt2 = InPoints(i + 1)
                If Line(i).Pt2.Model.Y <> Line(i).Pt1.Model.Y Then
                    If Line(i).Pt2.Model.Y > Line(i).Pt1.Model.Y Then
                        Line(i).Tag = "going up"
                    Else
                        Line(i).Tag = "going down"
                    End If
                Else
                    If Line(i).Pt2.Model.X > Line(i).Pt1.Model.X Then
                        Line(i).Tag = "going right"
                    Else
                        Line(i).Tag = "going left"
                    End If
                End If
            Next
            Line(TotalPt).Pt1 = InPoints(TotalPt)
            Line(TotalPt).Pt2 = InPoints(1)
            MakeLinesFromPoints = CopyArray(Line)
        End If
    End Function

    Private Function XInterceptAtHeight(ByRef Line As sGMLine, ByRef height As Double, ByRef xIntercept As Double, ByRef Tag As String) As Boolean

        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double

        'this function will return false if the line does not reach the height. otherwise it will give the value

        x1 = Line.Pt1.Model.X
        x2 = Line.Pt2.Model.X
        y1 = Line.Pt1.Model.Y
        y2 = Line.Pt2.Model.Y

        ' A positive product means both ends lie strictly on the same side of the height. The
        ' edge's Y difference is used as a divisor below, so callers pass only non-horizontal
        ' edges.
        If (y1 - height) * (y2 - height) > 0 Then
            XInterceptAtHeight = False
        Else
            xIntercept = x1 + (x2 - x1) / (y2 - y1) * (height - y1)

            ' Tag says how the edge meets the height: "both" when the height is strictly between
            ' its ends, "down" when it is at the edge's lower end, and "up" when it is at the
            ' upper end. Example: edge (0,0)–(2,4) at height 4 gives X 2 and tag "up"; at height 0
            ' it gives X 0 and tag "down". For sloped edges the end is identified by comparing X
            ' within the merge tolerance. If no case applies, Tag keeps the value passed in.
            If x1 = x2 Then
                If y1 = height And y2 > y1 Then
                    Tag = "down"
                End If
                If y2 = height And y2 < y1 Then
                    Tag = "down"
                End If
                If y2 = height And y1 < y2 Then
                    Tag = "up"
                End If
                If y1 = height And y2 < y1 Then
                    Tag = "up"
                End If
                If (y1 < height And height < y2) Or (y2 < height And height < y1) Then
                    Tag = "both"
                End If
            Else
                If (y1 < height And height < y2) Or (y2 < height And height < y1) Then
                    Tag = "both"
                Else
                    If y1 > y2 And Math.Abs(x1 - xIntercept) <= cApp.Tol.PointMerge Then
                        Tag = "up"
                    End If
                    If y2 > y1 And Math.Abs(x2 - xIntercept) <= cApp.Tol.PointMerge Then
                        Tag = "up"
                    End If
                    If y1 < y2 And Math.Abs(x1 - xIntercept) <= cApp.Tol.PointMerge Then
                        Tag = "down"
                    End If
                    If y2 < y1 And Math.Abs(x2 - xIntercept) <= cApp.Tol.PointMerge Then
                        Tag = "down"
                    End If
                End If
            End If
            XInterceptAtHeight = True
        End If

    End Function

    Private Function InsertPointsInPath1AtIntersectionOfPath2(ByRef FirstPath As sGMArea, ByRef SecondPath As sGMArea) As sGMPoint()

        'Three cases:
        '    'case 1: the point is on or outside
        '    'case 2: the point is on the fence tangent to one corner
        '    'case 3: on the fence tangent to two pts
        Dim inta() As sGMLine

        Dim FirstPathFirstInsertLine As Integer
        Dim SecondPathFirstInsertLine As Integer
        Dim IntersectionC As Integer
        Dim i As Integer
        Dim FirstPathNewPoints0() As sGMPoint
        Dim FirstPathNewPoints() As sGMPoint
        Dim FirstPtsI() As sGMPoint
        Dim ptM As sGMPoint
        Dim intSecPts As Integer

        SecondPathFirstInsertLine = 0

        'initialize holders
        ReDim FirstPathNewPoints0(SecondPathFirstInsertLine)
        inta = MakeLinesFromPoints(FirstPath.Points.Points)

        ' Walks FirstPath edge by edge: each edge's start point goes in, followed by its crossings
        ' with SecondPath sorted from start to end. The edge's end is not added here because it is
        ' the next edge's start, and MakeLinesFromPoints later closes the path.
        For IntersectionC = 1 To FirstPath.Points.Count()
            'add the first points
            SecondPathFirstInsertLine = SecondPathFirstInsertLine + 1
            ReDim Preserve FirstPathNewPoints0(SecondPathFirstInsertLine)
            FirstPathNewPoints0(SecondPathFirstInsertLine) = inta(IntersectionC).Pt1

            FirstPtsI = IntersectionPoints(inta(IntersectionC), SecondPath, intSecPts)

            If intSecPts > 0 Then

                FirstPathFirstInsertLine = UBound(FirstPtsI)
                ' One or two crossings are added as they are. With more, a midpoint is inserted
                ' after every second crossing except at the end. Examples: four crossings give P1,
                ' P2, the midpoint of P2 and P3, P3, P4; three give P1, P2, that midpoint, P3;
                ' five give P1, P2, M23, P3, P4, M45, P5.
                If FirstPathFirstInsertLine <= 2 Then
                    For i = 1 To FirstPathFirstInsertLine
                        SecondPathFirstInsertLine = SecondPathFirstInsertLine + 1
                        ReDim Preserve FirstPathNewPoints0(SecondPathFirstInsertLine)
                        FirstPathNewPoints0(SecondPathFirstInsertLine) = FirstPtsI(i)
                    Next i
                Else
                    'Add pairs of intersection points with a middle point between them:
                    For i = 2 To FirstPathFirstInsertLine - 1 Step 2
                        SecondPathFirstInsertLine = SecondPathFirstInsertLine + 3
                        ReDim Preserve FirstPathNewPoints0(SecondPathFirstInsertLine)
                        FirstPathNewPoints0(SecondPathFirstInsertLine - 2) = FirstPtsI(i - 1)
                        FirstPathNewPoints0(SecondPathFirstInsertLine - 1) = FirstPtsI(i)
                        ptM.Model.X = (FirstPathNewPoints0(SecondPathFirstInsertLine - 1).Model.X + FirstPtsI(i + 1).Model.X) / 2
                        ptM.Model.Y = (FirstPathNewPoints0(SecondPathFirstInsertLine - 1).Model.Y + FirstPtsI(i + 1).Model.Y) / 2
                        FirstPathNewPoints0(SecondPathFirstInsertLine) = ptM
                    Next i
                    'Post add repeat for the last element
                    If Int(FirstPathFirstInsertLine / 2) = FirstPathFirstInsertLine / 2 Then
                        intSecPts = FirstPathFirstInsertLine - 1
                    Else
                        intSecPts = FirstPathFirstInsertLine
                    End If
                    For i = intSecPts To FirstPathFirstInsertLine
                        SecondPathFirstInsertLine = SecondPathFirstInsertLine + 1
                        ReDim Preserve FirstPathNewPoints0(SecondPathFirstInsertLine)
                        FirstPathNewPoints0(SecondPathFirstInsertLine) = FirstPtsI(i)
                    Next i
                End If

            Else
                FirstPathFirstInsertLine = 0
            End If
        Next IntersectionC
        InsertPointsInPath1AtIntersectionOfPath2 = CopyArray(FirstPathNewPoints0)
        Exit Function
    End Function

    Private Function IntersectionPoints(ByRef inLine As sGMLine, ByRef InPath As sGMArea, ByRef totIntPts As Integer) As sGMPoint()
        '***************** Any two lines should not intersect more than twice *****************
        Dim LastTotalPolyPoints As Integer

        Dim ptOut As sGMPoint
        Dim tots() As sGMLine
        Dim outPts() As sGMPoint
        Dim j As Integer
        Dim FinalPts() As sGMPoint


        LastTotalPolyPoints = InPath.Points.Count()
        ReDim tots(LastTotalPolyPoints)

        'Populate Rect points with poly line
        totIntPts = 0
        ' Builds the closed edge list of InPath, with the last edge running back to the first
        ' point.
        For j = 1 To LastTotalPolyPoints
            If j = LastTotalPolyPoints Then
                tots(j).Pt1 = InPath.Points(j)
                tots(j).Pt2 = InPath.Points(1)
            Else
                tots(j).Pt1 = InPath.Points(j)
                tots(j).Pt2 = InPath.Points(j + 1)
            End If
        Next j

        'Find all the intersections of Pline and triangles
        Dim yy As Integer
        Dim cntr As Integer
        For yy = 1 To LastTotalPolyPoints

            ' Edges that share any end point with inLine are skipped, and crossings at inLine's
            ' own ends are dropped, because those ends are already vertices of the path being
            ' built.
            If Not CheckTwoPointsSame(inLine.Pt1, tots(yy).Pt1) And Not CheckTwoPointsSame(inLine.Pt2, tots(yy).Pt2) And Not CheckTwoPointsSame(inLine.Pt1, tots(yy).Pt2) And Not CheckTwoPointsSame(inLine.Pt2, tots(yy).Pt1) Then

                If LengthsIntersection(inLine, tots(yy), ptOut) Then
                    If Not (CheckTwoPointsSame(ptOut, inLine.Pt1) Or CheckTwoPointsSame(ptOut, inLine.Pt2)) Then
                        totIntPts = totIntPts + 1
                        ReDim Preserve outPts(totIntPts)
                        outPts(totIntPts) = ptOut
                    End If
                End If

            End If
        Next

        'Now checking if there are more than 2 intersection points for each line, 
        'which obviously should not happen since it is a triangle or rectangle

        If totIntPts > 1 Then
            ' With two or more crossings, they are sorted from inLine.Pt1 toward Pt2. With none,
            ' outPts was never dimensioned, so callers must check totIntPts first, as
            ' InsertPointsInPath1AtIntersectionOfPath2 does.
            IntersectionPoints = ArrangePoints(inLine, outPts)
        Else
            IntersectionPoints = CopyArray(outPts)
        End If


    End Function

    Private Function ArrangePoints(ByRef Line As sGMLine, ByRef Points() As sGMPoint) As sGMPoint()
        ' Sorts by Y descending for a falling line, by Y ascending for a rising one, and by X for
        ' a horizontal line, so the order follows the line from Pt1 to Pt2. Points is ByRef and is
        ' replaced by the sorted copy.
        If Not Line.Pt1.Model.Y = Line.Pt2.Model.Y Then
            If Line.Pt1.Model.Y > Line.Pt2.Model.Y Then
                Points = ArrangePointsYmax(Points)
            Else
                Points = ArrangePointsYmin(Points)
            End If
        Else
            If Line.Pt1.Model.X > Line.Pt2.Model.X Then
                Points = ArrangePointsXmax(Points)
            Else
                Points = ArrangePointsXmin(Points)
            End If
        End If
        ArrangePoints = CopyArray(Points)
    End Function

    Private Function ArrangePointsXmin(ByRef InPoints() As sGMPoint) As sGMPoint()

        'Dimension Variables
        Dim oWorig() As sGMPoint
        Dim TotalPnts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim oW As sGMPoint

        'Giving Values:
        TotalPnts = UBound(InPoints)

        ' Exchange sort, ascending by X over indices 1 to n, in place on the ByRef array.
        For i = 1 To TotalPnts
            For j = i + 1 To TotalPnts
                If InPoints(j).Model.X < InPoints(i).Model.X Then
                    oW = InPoints(j)
                    InPoints(j) = InPoints(i)
                    InPoints(i) = oW
                End If
            Next j
        Next i
        ArrangePointsXmin = CopyArray(InPoints)
    End Function

    Private Function ArrangePointsXmax(ByRef InPoints() As sGMPoint) As sGMPoint()

        'Dimension Variables
        Dim oWorig() As sGMPoint
        Dim TotalPnts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim oW As sGMPoint

        'Giving Values:
        TotalPnts = UBound(InPoints)

        ' Exchange sort, descending by X over indices 1 to n, in place on the ByRef array.
        For i = 1 To TotalPnts
            For j = i + 1 To TotalPnts
                If InPoints(j).Model.X > InPoints(i).Model.X Then
                    oW = InPoints(j)
                    InPoints(j) = InPoints(i)
                    InPoints(i) = oW
                End If
            Next j
        Next i
        ArrangePointsXmax = CopyArray(InPoints)
    End Function

    Private Function ArrangePointsYmin(ByRef InPoints() As sGMPoint) As sGMPoint()

        'Dimension Variables
        Dim oWorig() As sGMPoint
        Dim TotalPnts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim oW As sGMPoint

        'Giving Values:
        TotalPnts = UBound(InPoints)

        ' Exchange sort, ascending by Y over indices 1 to n, in place on the ByRef array.
        For i = 1 To TotalPnts
            For j = i + 1 To TotalPnts
                If InPoints(j).Model.Y < InPoints(i).Model.Y Then
                    oW = InPoints(j)
                    InPoints(j) = InPoints(i)
                    InPoints(i) = oW
                End If
            Next j
        Next i
        ArrangePointsYmin = CopyArray(InPoints)
    End Function

    Private Function ArrangePointsYmax(ByRef InPoints() As sGMPoint) As sGMPoint()
        'Dimension Variables
        Dim oWorig() As sGMPoint
        Dim TotalPnts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim oW As sGMPoint

        'Giving Values:
        TotalPnts = UBound(InPoints)

        ' Exchange sort, descending by Y over indices 1 to n, in place on the ByRef array.
        For i = 1 To TotalPnts
            For j = i + 1 To TotalPnts
                If InPoints(j).Model.Y > InPoints(i).Model.Y Then
                    oW = InPoints(j)
                    InPoints(j) = InPoints(i)
                    InPoints(i) = oW
                End If
            Next j
        Next i
        ArrangePointsYmax = CopyArray(InPoints)
    End Function

    Private Function LineInsidePath(ByRef Line As sGMLine, ByRef Path As sGMArea) As Boolean
        ' Both end points must be inside or on Path; the middle of the line is not tested. The =
        ' True applies only to the second call, which gives the same result.
        If PointInsidePath(Path, Line.Pt1) And PointInsidePath(Path, Line.Pt2) = True Then
            LineInsidePath = True
        Else
            LineInsidePath = False
        End If
    End Function

    Private Function PointInsidePath(ByRef InPath As sGMArea, ByRef InPoint As sGMPoint) As Boolean
        Dim temp As String
        Dim FirstIntersectionsTotalPoints As Integer
        Dim LastTotalPolyPoints As Integer
        Dim LastTotalPolyPoints1 As Integer

        Dim StartPoint As sGMPoint
        Dim FinalPoint As sGMPoint

        Dim XOrig As Double
        Dim YOrig As Double
        Dim ZOrig As Double
        Dim X As Double
        Dim y As Double
        Dim Z As Double
        Dim XX As Double
        Dim YY As Double
        Dim AA As Double
        Dim BB As Double
        Dim Tol As Double
        Dim xInt As Double
        Dim yPoint As Double
        Dim I As Integer
        Dim j As Integer
        Dim NeedtoExtend As Boolean
        Dim result As Boolean

        Dim extendIN As Double

        Dim PathsPoints() As sGMPoint
        Dim IntersectionPoints() As sGMPoint
        Dim FinalIntersectionPoints() As sGMPoint

        Dim totIntersectionPoints As Integer
        Dim IsRepeat As Boolean

        Dim LastIntersectionsTotalPoints As Integer


        ' Corners and edge points are reported first, as True with InPoint.Tag set to "Boundary",
        ' which reaches the caller through ByRef. Otherwise crossings to the right are collected
        ' and de-duplicated as in PointInsidePath2D, but the parity comes from the number of runs
        ' of equal tags in edge order, not from the number of crossings.
        LastTotalPolyPoints = InPath.Points.Count()
        LastIntersectionsTotalPoints = LastTotalPolyPoints

        yPoint = InPoint.Model.Y

        If LastTotalPolyPoints <= 2 Then
            PointInsidePath = False
            Exit Function
        End If

        If PointAtCornerOfPath(InPath, InPoint) Then
            PointInsidePath = True
            InPoint.Tag = "Boundary"
            Exit Function
        ElseIf PointAtBoundaryOfPath(InPath, InPoint) Then
            PointInsidePath = True
            InPoint.Tag = "Boundary"
            Exit Function
        End If

        For j = 1 To LastTotalPolyPoints
            X = InPath.Points(j).Model.X
            y = InPath.Points(j).Model.Y

            If j <> LastTotalPolyPoints Then
                XX = InPath.Points(j + 1).Model.X
                YY = InPath.Points(j + 1).Model.Y
            Else
                XX = InPath.Points(1).Model.X
                YY = InPath.Points(1).Model.Y
            End If

            Tol = XX - X
            BB = YY - y
            Z = InPoint.Model.X - X
            AA = InPoint.Model.Y - y

            If Not BB = 0 Then
                If (y <= InPoint.Model.Y And InPoint.Model.Y <= YY) Or (y >= InPoint.Model.Y And InPoint.Model.Y >= YY) Then
                    xInt = X + (XX - X) / (YY - y) * (yPoint - y)
                    If xInt > InPoint.Model.X Then
                        FirstIntersectionsTotalPoints = FirstIntersectionsTotalPoints + 1
                        ReDim Preserve IntersectionPoints(FirstIntersectionsTotalPoints)
                        IntersectionPoints(FirstIntersectionsTotalPoints).Model.X = xInt
                        IntersectionPoints(FirstIntersectionsTotalPoints).Model.Y = yPoint
                        'Find the tag of the Intersection here from Polypoint(j+1).tag and poltpoint(j)
                        If BB > 0 Then
                            IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "up"  'the ordering does not matter here
                        ElseIf BB < 0 Then
                            IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "down"
                        ElseIf BB = 0 Then
                            If Tol > 0 Then
                                IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "up"
                            Else
                                IntersectionPoints(FirstIntersectionsTotalPoints).Tag = "down"
                            End If
                        End If

                    End If
                End If
            End If

        Next j 'next line of polypoints

        If FirstIntersectionsTotalPoints > 0 Then 'if there are any intersections
            'check for repeats (then eventually check for the merged ones) 
            LastTotalPolyPoints = 1
            ReDim FinalIntersectionPoints(LastTotalPolyPoints)
            FinalIntersectionPoints(LastTotalPolyPoints) = IntersectionPoints(1)
            FinalIntersectionPoints(LastTotalPolyPoints).Tag = IntersectionPoints(1).Tag

            For i = 2 To FirstIntersectionsTotalPoints 'for each point in finalIntPt
                IsRepeat = False
                For j = 1 To LastTotalPolyPoints
                    If CheckTwoPointsSame(FinalIntersectionPoints(j), IntersectionPoints(i)) And FinalIntersectionPoints(j).Tag = IntersectionPoints(i).Tag Then
                        IsRepeat = True
                    End If
                Next j
                If IsRepeat = False Then
                    LastTotalPolyPoints = LastTotalPolyPoints + 1
                    ReDim Preserve FinalIntersectionPoints(LastTotalPolyPoints)
                    FinalIntersectionPoints(LastTotalPolyPoints) = IntersectionPoints(i)
                    FinalIntersectionPoints(LastTotalPolyPoints).Tag = IntersectionPoints(i).Tag

                End If
            Next i

            'Count adjacent intercepts with different tags
            If LastTotalPolyPoints <= 1 Then
                LastTotalPolyPoints1 = LastTotalPolyPoints
            Else
                ' Consecutive crossings with the same tag form one run. Example: tags up, up, down
                ' in edge order give two runs, an even count, so the point is outside. A square
                ' (0,0), (4,0), (4,4), (0,4) with point (2,2) gives one "up" crossing on the right
                ' edge, hence one run, so the point is inside. The first and last runs are not
                ' joined even if they share a tag.
                temp = FinalIntersectionPoints(1).Tag
                LastTotalPolyPoints1 = 1
                For i = 2 To LastTotalPolyPoints
                    If Not FinalIntersectionPoints(i).Tag = temp Then
                        LastTotalPolyPoints1 = LastTotalPolyPoints1 + 1
                        temp = FinalIntersectionPoints(i).Tag
                    End If
                Next
            End If
        End If

        ' With no crossings the count stays at 0, which is even, so the point is outside.
        If LastTotalPolyPoints1 \ 2 = LastTotalPolyPoints1 / 2 Then
            PointInsidePath = False
        Else
            PointInsidePath = True
        End If
    End Function

    Private Function PointAtCornerOfPath(ByRef InPath As sGMArea, ByRef InPoint As sGMPoint) As Boolean
        Dim i As Integer, totPts As Integer

        totPts = InPath.Points.Count
        ' Returns True as soon as any vertex matches InPoint according to CheckTwoPointsSame.
        For i = 1 To totPts
            If CheckTwoPointsSame(InPoint, InPath.Points(i)) Then
                PointAtCornerOfPath = True
                Exit Function
            End If
        Next

        PointAtCornerOfPath = False

    End Function

    Private Function PointAtBoundaryOfPath(ByRef InPath As sGMArea, ByRef InPoint As sGMPoint) As Boolean
        Dim X1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim xO As Double
        Dim yO As Double
        Dim TotalPointsI As Integer
        Dim BL As Double
        Dim i As Integer
        Dim pOint1 As Double
        Dim pOInt2 As Double
        Dim polyLnLngth As Double

        TotalPointsI = InPath.Points.Count()

        For i = 1 To TotalPointsI
            X1 = InPath.Points(i).Model.X
            y1 = InPath.Points(i).Model.Y
            If i = TotalPointsI Then
                x2 = InPath.Points(1).Model.X
                y2 = InPath.Points(1).Model.Y
            Else
                x2 = InPath.Points(i + 1).Model.X
                y2 = InPath.Points(i + 1).Model.Y
            End If

            ' Applies the same distance-sum test as PointOnLineGM to every edge, the closing one
            ' included, but with a strict < comparison, so a zero-length edge never matches.
            ' Vertices are caught earlier by PointAtCornerOfPath.
            pOint1 = Math.Sqrt((X1 - InPoint.Model.X) ^ 2 + (y1 - InPoint.Model.Y) ^ 2)
            pOInt2 = Math.Sqrt((x2 - InPoint.Model.X) ^ 2 + (y2 - InPoint.Model.Y) ^ 2)
            polyLnLngth = Math.Sqrt((X1 - x2) ^ 2 + (y1 - y2) ^ 2)

            If Math.Abs(polyLnLngth - (pOint1 + pOInt2)) < polyLnLngth * 0.000000000001 Then
                PointAtBoundaryOfPath = True
                Exit Function
            End If
        Next i
        PointAtBoundaryOfPath = False

    End Function


End Module
