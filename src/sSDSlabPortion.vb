' Turns the slab, opening and waffle outlines of one slab region into plan pieces that do not
' overlap. CleanForOverlaps and the two surface functions follow the same path. They gather
' polygons tagged with a one-letter ParentID plus a five-digit index and mark openings as holes.
' They then split everything into strip pieces and drop any piece whose centroid lies in a hole or
' inside a piece with higher TopOrder. CleanForOverlaps writes the survivors back into Slabs and
' Waffles, while the surface functions return them recombined along X. Text comparison mode makes
' tag tests such as = "S" case-insensitive.
Option Compare Text

Public Structure sSDSlabPortion
    ''' <summary>
    ''' Rewritten by CleanForOverlaps and expanded in place by ExpandSlabsBasedOnZOffset.
    ''' </summary>
    Dim Slabs As sSDSlabOutlines
    ''' <summary>
    ''' Only read as hole outlines by the merge routines; no method here assigns a new collection to
    ''' it.
    ''' </summary>
    Dim Openings As sSDOpeningOutlines
    Dim Waffles As sSDWaffleOutlines

    ''' <summary>
    ''' Replaces Slabs and Waffles with their visible strip pieces, so one slab can come back as
    ''' several entries that share its other properties.
    ''' </summary>
    Public Sub CleanForOverlaps()
        Dim i As Integer

        Dim totalSlabWaffleOpenings As Integer
        ' Upper bound for the gathered list; the real count ends in tempNParentID.
        totalSlabWaffleOpenings = Me.Slabs.Count + Me.Openings.Count + Me.Waffles.Count

        Dim particularParentID As Integer
        Dim tempNParentID As Integer
        Dim tempSlabParentID As Integer
        Dim tempWaffleParentID As Integer

        Dim tempPolys As New sPolygons2D(totalSlabWaffleOpenings)

        Dim tempPolysArr As sPolygons2D()
        'Get slab/waffles into tempPolys
        tempNParentID = 0
        For i = 1 To Me.Slabs.Count
            tempNParentID = tempNParentID + 1
            tempPolys(tempNParentID) = Me.Slabs(i).MidPlane.Duplicate
            ' Tag keeps the source kind and index, e.g. slab 12 becomes "S00012", which is parsed
            ' back near the end.
            tempPolys.Polygons(tempNParentID).ParentID = "S" & Format(i, "0000#")
        Next i
        For i = 1 To Me.Waffles.Count
            ' Waffles continue the same numbering after the slabs, so tempNParentID stays a single
            ' running index.
            tempNParentID = tempNParentID + 1
            tempPolys(tempNParentID) = Me.Waffles(i).MidPlane.Duplicate
            tempPolys.Polygons(tempNParentID).ParentID = "W" & Format(i, "0000#")
        Next i

        'Get slab/waffle openings into tempPolys
        For i = 1 To Me.Openings.Count
            tempNParentID = tempNParentID + 1
            tempPolys(tempNParentID) = Me.Openings(i).MidPlane.Duplicate
            tempPolys.Polygons(tempNParentID).ParentID = "O" & Format(i, "0000#")
            ' Openings are flagged as holes so they only remove pieces and never survive as pieces
            ' themselves.
            tempPolys.Polygons(tempNParentID).IsHole = True
        Next i
        ' Trims the list to the polygons actually added.
        ReDim Preserve tempPolys.Polygons(tempNParentID)

        ' Split tempPolys into simple single polyStripMesh
        tempPolysArr = tempPolys.GetStripMesh()

        'Set existing polygon positions of islands (holes)
        'Go through all holes
        For i = 1 To tempNParentID
            If tempPolys(i).IsHole Then
                'Set one single so that redim preserve doesnt get overwhelmed
                ReDim tempPolysArr(i).Polygons(0)

                'Have to go through all possible splitters
                Dim j As Integer
                For j = 1 To tempNParentID
                    'Go though search polygon of possible splitters
                    Dim k As Integer
                    If i <> j Then
                        For k = 1 To tempPolysArr(j).Count
                            Dim testPt As sPoint2D
                            testPt = tempPolysArr(j).Polygons(k).Centroid
                            'If this splitter is inside then remove it
                            If tempPolys(i).CheckPointInside(testPt) Then
                                ' Any piece of another polygon whose centroid falls inside the
                                ' hole is dropped.
                                tempPolysArr(j).Polygons(k).Alive = False
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Dim totalStripsInArr As Integer
        totalStripsInArr = 0
        For i = 1 To tempNParentID
            ' Sums strip counts, dead ones included, to size tempPolysA.
            totalStripsInArr = totalStripsInArr + tempPolysArr(i).Count
        Next

        Dim totalPolysA As Integer

        Dim tempPolysA As New sPolygons2D(totalStripsInArr)

        totalPolysA = 0
        For i = 1 To tempNParentID
            Dim j As Integer
            For j = 1 To tempPolysArr(i).Count
                ' Only live pieces are copied, so totalPolysA ends as the number kept.
                If tempPolysArr(i).Polygons(j).Alive Then
                    totalPolysA = totalPolysA + 1
                    tempPolysA(totalPolysA) = tempPolysArr(i).Polygons(j)
                End If
            Next
        Next
        tempPolysA.Purge()

        ' Found all centroids of single strip meshes
        ' Check center of every poly, if center is inside another poly
        ' then remove the bottom poly!
        Dim tempCentroid As sPoint2D
        For i = 1 To totalPolysA
            If tempPolysA(i).Alive Then
                Dim j As Integer
                For j = 1 To totalPolysA
                    If i <> j Then
                        ' Now compare poly j against i
                        If tempPolysA(j).Alive Then
                            tempCentroid = tempPolysA(j).Centroid
                            If tempPolysA(i).CheckPointInside(tempCentroid) Then
                                ' The piece with the lower TopOrder loses. If i has TopOrder 1 and
                                ' contains the centroid of j with TopOrder 2, then i is killed. On
                                ' equal orders j is killed.
                                If tempPolysA(i).TopOrder < tempPolysA(j).TopOrder Then
                                    tempPolysA.Polygons(i).Alive = False
                                Else
                                    tempPolysA.Polygons(j).Alive = False
                                End If

                            End If
                        End If
                    End If
                Next
            End If
        Next

        tempPolysA.Purge()
        Dim finalArraySize As Integer
        finalArraySize = tempPolysA.Count
        ' Both lists get the full survivor count as capacity and are trimmed once the split is
        ' known.
        Dim tempSlabs As New sSDSlabOutlines(finalArraySize)
        Dim tempWaffles As New sSDWaffleOutlines(finalArraySize)

        'Sort back into tempSlabs and tempWaffles
        For i = 1 To finalArraySize
            Dim strParentID As String
            strParentID = tempPolysA(i).ParentID
            ' Pieces without a tag have no source record and are skipped.
            If strParentID = "" Then
                'Do Nothing

            Else
                ' Pieces tagged "O" match neither branch, so they never reach either list.
                Dim strObType As String = strParentID.Substring(0, 1)
                If strObType = "S" Then
                    tempSlabParentID = tempSlabParentID + 1
                    ' "S00012" gives Substring(1,5) = "00012", which maps to slab 12. That record
                    ' is copied and its MidPlane is replaced by the piece.
                    particularParentID = CInt(strParentID.Substring(1, 5))
                    tempSlabs(tempSlabParentID) = Me.Slabs(particularParentID)
                    tempSlabs.Items(tempSlabParentID).MidPlane = tempPolysA(i)
                ElseIf strObType = "W" Then
                    tempWaffleParentID = tempWaffleParentID + 1
                    particularParentID = CInt(strParentID.Substring(1, 5))
                    tempWaffles(tempWaffleParentID) = Me.Waffles(particularParentID)
                    tempWaffles.Items(tempWaffleParentID).MidPlane = tempPolysA(i)

                End If
            End If

        Next

        ' Trims each list to the entries filled.
        ReDim Preserve tempSlabs.Items(tempSlabParentID)
        ReDim Preserve tempWaffles.Items(tempWaffleParentID)
        Me.Slabs = tempSlabs
        Me.Waffles = tempWaffles
    End Sub

    ''' <summary>
    ''' Enlarges the mid-plane outline of slabs that sit well away from their reference level.
    ''' </summary>
    Public Sub ExpandSlabsBasedOnZOffset()
        Dim minZOffset As Double
        Dim minThick As Double
        minZOffset = 1
        ' Evaluates to 6, the smallest amount passed to Expand.
        minThick = 3 / 0.5

        Dim i As Integer
        For i = 1 To Me.Slabs.Count
            ' Strict tests: an OffsetZ of exactly 1 or -1 is left alone.
            If Me.Slabs(i).OffsetZ > minZOffset Or Me.Slabs(i).OffsetZ < -minZOffset Then
                Me.Slabs.Items(i).MidPlane.CheckAndFix()
                ' A slab 4 thick is expanded by 6, while one 8 thick is expanded by 8.
                Me.Slabs.Items(i).MidPlane.Expand(Math.Max(Me.Slabs(i).Thickness, minThick))

            End If
        Next

    End Sub


    ''' <summary>
    ''' Shifts the mid-plane outline of each slab, waffle and opening by (Dx, Dy), reading each item
    ''' into a local variable first.
    ''' </summary>
    Public Sub Move(ByVal Dx As Double, ByVal Dy As Double)
        Dim i As Integer, j As Integer, k As Integer

        For i = 1 To Me.Slabs.Count
            Dim tempSlab As sSDSlabOutline
            tempSlab = Me.Slabs(i)
            tempSlab.MidPlane.Move(Dx, Dy)
        Next

        For j = 1 To Me.Waffles.Count
            Dim tempWaffle As sSDWaffleOutline
            tempWaffle = Me.Waffles(j)
            tempWaffle.MidPlane.Move(Dx, Dy)
        Next

        For k = 1 To Me.Openings.Count
            Dim tempOpening As sSDOpeningOutline
            tempOpening = Me.Openings(k)
            tempOpening.MidPlane.Move(Dx, Dy)
        Next

    End Sub

    Public Sub Rotate(ByVal inRz As Double)
        Dim c As Double
        Dim s As Double

        ' Cosine and sine are computed once from inRz divided by cApp.PI180, so every outline
        ' turns by the same angle.
        c = Math.Cos(inRz / cApp.PI180)
        s = Math.Sin(inRz / cApp.PI180)

        Dim i As Integer, j As Integer, k As Integer

        For i = 1 To Me.Slabs.Count
            Dim tempSlab As sSDSlabOutline
            tempSlab = Me.Slabs(i)
            tempSlab.MidPlane.Rotate(c, s)
        Next

        For j = 1 To Me.Waffles.Count
            Dim tempWaffle As sSDWaffleOutline
            tempWaffle = Me.Waffles(j)
            tempWaffle.MidPlane.Rotate(c, s)
        Next

        For k = 1 To Me.Openings.Count
            Dim tempOpening As sSDOpeningOutline
            tempOpening = Me.Openings(k)
            tempOpening.MidPlane.Rotate(c, s)
        Next
    End Sub

    ''' <summary>
    ''' Builds the plan strip mesh of top surfaces, with openings as holes, at the given z levels.
    ''' </summary>
    Public Function GetTopSurfaceStripMesh(ByVal inXTolForCombine As Double, ByVal inZLevels As Double()) As sPolygons2D
        Dim i As Integer

        Dim tempTotalSlabWaffleOpening As Integer
        tempTotalSlabWaffleOpening = Me.Slabs.Count + Me.Openings.Count + Me.Waffles.Count

        Dim tempNParentID As Integer
        Dim temp2Ds As New sPolygons2D(tempTotalSlabWaffleOpening)

        'Get the SURFACE slab into tempPolys
        For i = 1 To Me.Slabs.Count
            If Me.Slabs(i).SectionType = ADISlabSectionTypes.Drop Then
                If Me.Slabs(i).OffsetZ = 0 Then
                    ' Drop slabs with zero offset are left out of the top surface.
                    Continue For
                End If
            End If
            tempNParentID = tempNParentID + 1
            ' The top surface in plan is used here instead of the mid-plane.
            temp2Ds(tempNParentID) = Me.Slabs(i).GetSurfaceInPlan(SurfaceLocations.Top)
            temp2Ds.Polygons(tempNParentID).ParentID = "S" & Format(i, "0000#")
        Next i
        For i = 1 To Me.Waffles.Count
        Next i

        'Get slab/waffle openings into temp 2d
        For i = 1 To Me.Openings.Count
            tempNParentID = tempNParentID + 1
            temp2Ds(tempNParentID) = Me.Openings(i).MidPlane.Duplicate
            temp2Ds.Polygons(tempNParentID).ParentID = "O" & Format(i, "0000#")
            temp2Ds.Polygons(tempNParentID).IsHole = True
        Next i
        ' Cuts off the slots reserved for slabs and waffles that were not added.
        ReDim Preserve temp2Ds.Polygons(tempNParentID)

        Return GetCleanPolygonStripMesh(temp2Ds, inXTolForCombine, inZLevels, RebarLocations.Top)
    End Function
    ''' <summary>
    ''' Same as the top version, but only Regular, Mat and Footing slabs contribute their bottom
    ''' surface.
    ''' </summary>
    Public Function GetBotSurfaceStripMesh(ByVal inXTolForCombine As Double, ByVal inZLevels As Double()) As sPolygons2D
        Dim i As Integer

        Dim tempTotalSlabWaffleOpening As Integer
        tempTotalSlabWaffleOpening = Me.Slabs.Count + Me.Openings.Count + Me.Waffles.Count

        Dim tempNParentID As Integer
        Dim temp2Ds As New sPolygons2D(tempTotalSlabWaffleOpening)

        'Get the slab into tempPolys
        For i = 1 To Me.Slabs.Count
            Dim tempSlab As sSDSlabOutline = Me.Slabs(i)
            If tempSlab.SectionType = ADISlabSectionTypes.Regular _
            Or Me.Slabs(i).SectionType = ADISlabSectionTypes.Mat _
            Or Me.Slabs(i).SectionType = ADISlabSectionTypes.Footing Then
                tempNParentID = tempNParentID + 1
                temp2Ds(tempNParentID) = Me.Slabs(i).GetSurfaceInPlan(SurfaceLocations.Bottom)
                temp2Ds.Polygons(tempNParentID).ParentID = "S" & Format(i, "0000#")
            End If
        Next i
        'Get slab/waffle openings into temp 2d
        For i = 1 To Me.Openings.Count
            tempNParentID = tempNParentID + 1
            temp2Ds(tempNParentID) = Me.Openings(i).MidPlane.Duplicate
            temp2Ds.Polygons(tempNParentID).ParentID = "O" & Format(i, "0000#")
            temp2Ds.Polygons(tempNParentID).IsHole = True
        Next i
        ' Cuts off the slots of skipped slabs and waffles.
        ReDim Preserve temp2Ds.Polygons(tempNParentID)

        Return GetCleanPolygonStripMesh(temp2Ds, inXTolForCombine, inZLevels, RebarLocations.Bottom)

    End Function

    ''' <summary>
    ''' Merges the input by z level, splits it into strips, and removes strips outside their source,
    ''' inside holes, too small or covered by a higher piece. It then recombines the rest along X.
    ''' </summary>
    Private Function GetCleanPolygonStripMesh(ByVal inPgs As sPolygons2D, ByVal inXTol As Double, ByVal inZLevels As Double(), ByVal inLoc As RebarLocations) As sPolygons2D
        Dim i, j, k, totalPolys As Integer
        Dim test As sPoint2D

        Dim tempCollection As New sObjectsAtZPlanes(inPgs)
        ' inPgs is replaced by the merged list, whose count sets nZLevels. Strip sets and merged
        ' polygons are then indexed together.
        inPgs = tempCollection.GetMergedPolygonsByZLevel(inZLevels)
        Dim nZLevels As Integer = inPgs.Count

        Dim tempStripMesh() As sPolygons2D = inPgs.GetStripMesh

        For j = 1 To nZLevels
            For k = 1 To tempStripMesh(j).Count
                ' Every piece is reset to dead and revived only if its centroid lies inside the
                ' polygon it was cut from, so strips that fall outside the outline itself are
                ' dropped.
                tempStripMesh(j).Polygons(k).Alive = False
            Next

            For k = 1 To tempStripMesh(j).Count
                test = tempStripMesh(j).Polygons(k).Centroid
                If inPgs(j).CheckPointInside(test) Then
                    tempStripMesh(j).Polygons(k).Alive = True
                End If
            Next
        Next
        ' Check if this is an island
        For i = 1 To nZLevels
            If inPgs(i).IsHole Then
                ' A hole contributes no strips and kills any other piece whose centroid it
                ' contains.
                ReDim tempStripMesh(i).Polygons(0)
                For j = 1 To nZLevels
                    If i <> j Then

                        ' Now compare poly j against i
                        For k = 1 To tempStripMesh(j).Count
                            test = tempStripMesh(j).Polygons(k).Centroid
                            If inPgs(i).CheckPointInside(test) Then
                                tempStripMesh(j).Polygons(k).Alive = False
                            End If
                        Next
                    End If
                Next
            End If
        Next

        totalPolys = 0
        For i = 1 To nZLevels
            totalPolys = totalPolys + tempStripMesh(i).Count
        Next

        Dim tempPgs2D As New sPolygons2D(totalPolys)
        Dim temp2DBounds As sBounds2D
        Dim cleanThreshold As Double

        ' Pieces must exceed 12 units in both bounding-box width and height to be kept.
        cleanThreshold = 12

        ' Put the large enough STRIPMESH pieces into tempPgs2d
        totalPolys = 0
        For i = 1 To nZLevels
            For j = 1 To tempStripMesh(i).Count
                If tempStripMesh(i).Polygons(j).Alive Then
                    ' A fresh bounds object is made for each piece so earlier pieces do not widen
                    ' it.
                    temp2DBounds = New sBounds2D(0)

                    tempStripMesh(i).Polygons(j).UpdateBounds(temp2DBounds)
                    ' A piece 20 wide and 10 high fails because both sides must pass.
                    If temp2DBounds.Width > cleanThreshold And temp2DBounds.Height > cleanThreshold Then
                        totalPolys = totalPolys + 1
                        tempPgs2D(totalPolys) = tempStripMesh(i).Polygons(j)
                    End If
                End If
            Next
        Next

        tempPgs2D.Purge()

        ' Found centroids of single strip meshes
        Dim tempCentroid As sPoint2D
        For i = 1 To totalPolys
            If tempPgs2D(i).Alive Then
                For j = 1 To totalPolys
                    If i <> j Then
                        If tempPgs2D(j).Alive Then
                            tempCentroid = tempPgs2D(j).Centroid
                            If tempPgs2D(i).CheckPointInside(tempCentroid) Then
                                ' Uses the same rule as CleanForOverlaps: the lower TopOrder is
                                ' removed, and on a tie j is removed.
                                If tempPgs2D(i).TopOrder < tempPgs2D(j).TopOrder Then
                                    tempPgs2D.Polygons(i).Alive = False
                                Else
                                    tempPgs2D.Polygons(j).Alive = False
                                End If

                            End If
                        End If
                    End If
                Next
            End If
        Next
        tempPgs2D.Purge()
        'Merge back up the strip meshes together 
        tempPgs2D.CombineStripMeshMatchingOnX(inXTol, True)

        Return tempPgs2D
    End Function

    Public Function MergePolygonsAtSameLevelZ(ByVal inPgs As sPolygons2D) As sPolygons2D
    End Function
End Structure
