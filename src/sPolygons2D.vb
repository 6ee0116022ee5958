' Keeps a 1-based array of polygons and applies transforms, drawing, clipping, bounds and XML or
' graphic-file output to each polygon in turn. Its main job is combining overlapping polygons,
' either through Clipper2 (GetBoundaryPaths) or through the strip-mesh path: GetStripMesh cuts
' each polygon by the others, Merge keeps the pieces whose centroids fall in solid areas, and
' Merge then rebuilds outlines from their edge lines. MergeOneByOne, MergeOneByOneNew,
' MergeByBounds and MergeByParts call Merge in different groupings. Many steps mark polygons
' through the Alive flag and then call Purge to compact the array. Option Compare Text makes
' string comparisons here case-insensitive, including the XML tag matching.
Option Compare Text

''' <summary>
''' Holds multiple polygons
''' </summary>
Public Structure sPolygons2D
    Implements iGraphicEntities2D

    'Properties
    Public IDName As String
    ''' <summary>
    ''' Slot 0 is never used; every loop runs from 1 to Count, and Count is the upper bound, so
    ''' ReDim Polygons(n) holds n polygons. A Nothing array counts as empty. Assigning one
    ''' sPolygons2D to another copies only this array reference, so both copies share their slots
    ''' until one of them reassigns or ReDims the array.
    ''' </summary>
    Public Polygons() As sPolygon2D
    Public Tag As String
    ''' <summary>
    ''' Node name used by WriteToXML. An empty value is replaced with "Polygons2D" when writing, and
    ''' that value is stored back into this field.
    ''' </summary>
    Public XMLTag As String
    ''' <summary>
    ''' Merge sets this to the split, de-duplicated edge lines it rebuilt outlines from. It is set
    ''' even when Merge then returns False. MergeOneByOne and MergeOneByOneNew overwrite it with the
    ''' value held by their result collection.
    ''' </summary>
    Public TempLins As sLines2D

    'Construction 
    Public Sub New(ByVal inCount As Integer)
        ' ReDim(inCount) makes inCount+1 slots, so New sPolygons2D(3) has Count 3 with default
        ' polygons in slots 1 to 3. New sPolygons2D(0) is an empty collection holding only the
        ' unused slot.
        ReDim Polygons(inCount)
    End Sub

    'Functionality
    Public Function Count() As Integer
        ' Returns the upper bound, not the length, so slot 0 is excluded: an array of length 4
        ' reports 3.
        If Polygons IsNot Nothing Then Return Polygons.GetUpperBound(0)
        Return 0
    End Function
    ''' <summary>
    ''' Builds a new array and fills it with each polygon's own Duplicate, so the result does not
    ''' share the polygon slots the way a plain structure assignment does.
    ''' </summary>
    Public Function Duplicate() As sPolygons2D
        Dim aCount As Integer
        Dim Pgs As sPolygons2D

        aCount = Count()

        Pgs = New sPolygons2D(aCount)
        For M As Integer = 1 To aCount
            ' Writes through the default property. Every index from 1 to aCount is within range of
            ' the new collection, so no write is dropped.
            Pgs(M) = Polygons(M).Duplicate
        Next M

        Return Pgs
    End Function
    ''' <summary>
    ''' Indexes 1 to Count are valid. Reading slot 0 or any out-of-range index returns an
    ''' uninitialised polygon instead of throwing, and writing to such an index is silently ignored.
    ''' </summary>
    Default Public Property Polygon(ByVal Index As Integer) As sPolygon2D
        Get
            Dim PG As sPolygon2D

            If Index > 0 And Index <= Count() Then
                Return Polygons(Index)
            End If

            Return PG
        End Get
        Set(ByVal Value As sPolygon2D)
            If Index > 0 And Index <= Count() Then
                Polygons(Index) = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The polygon array itself (1-based), as the other collections' Items.
    ''' </summary>
    Public ReadOnly Property Items() As sPolygon2D()
        Get
            ' Hands out the live array rather than a copy: writes through the result change this
            ' collection. A later ReDim or Purge here replaces the array, which leaves the caller
            ' holding the old one.
            Return Polygons
        End Get
    End Property

    ''' <summary>
    ''' The outlines of the area the polygons cover together: the solids joined, the holes taken
    ''' out. Outer outlines come first in the order found, openings are marked IsHole; all are
    ''' closed and counter-clockwise.
    ''' </summary>
    Public Function GetBoundaryPaths() As sPolygons2D
        ' Solid polygons and hole polygons are collected into separate Clipper path lists, and
        ' invalid polygons are skipped. The solids are unioned first, and the holes are subtracted
        ' from that union afterwards.
        Dim aSolids As New Clipper2Lib.PathsD
        Dim aHoles As New Clipper2Lib.PathsD
        Dim aFirst As sPolygon2D = Nothing
        For I As Integer = 1 To Count()
            If Polygons(I).IsValid Then
                If Polygons(I).IsHole Then
                    aHoles.AddRange(Polygons(I).ToClipperPaths)
                Else
                    ' Remembers the first valid solid. It is the polygon passed to
                    ' FromClipperPaths together with the resulting paths.
                    If aSolids.Count = 0 Then aFirst = Polygons(I)
                    aSolids.AddRange(Polygons(I).ToClipperPaths)
                End If
            End If
        Next I
        ' If no valid solid exists, the result is empty even when holes exist, because nothing is
        ' left to subtract from.
        If aSolids.Count = 0 Then Return New sPolygons2D(0)
        ' The NonZero fill rule treats any point covered by at least one solid as filled. For
        ' example, two overlapping squares become a single outline.
        Dim aRes As Clipper2Lib.PathsD = Clipper2Lib.Clipper.Union(aSolids, Clipper2Lib.FillRule.NonZero)
        ' The holes are subtracted only after the union, so one hole cuts through every solid it
        ' overlaps. Without holes, the union is returned as it is.
        If aHoles.Count > 0 Then aRes = Clipper2Lib.Clipper.Difference(aRes, aHoles, Clipper2Lib.FillRule.NonZero, sPolygon2D.ClipPrecision)
        aFirst.IsHole = False
        Return sPolygon2D.FromClipperPaths(aRes, aFirst)
    End Function

    ''' <summary>
    ''' Grows the array by one slot for each call. ReDim Preserve also creates the array when
    ''' Polygons is Nothing, so Add works on a default-declared collection, as ColPgs and the Pgs()
    ''' elements elsewhere in this file rely on.
    ''' </summary>
    Public Sub Add(ByVal inPg As sPolygon2D)
        Dim aNew As Integer

        aNew = Count() + 1

        ReDim Preserve Polygons(aNew)
        Polygons(aNew) = inPg
    End Sub
    ''' <summary>
    ''' Appends inPgs(1 to n) after the existing polygons, keeping their order. When inPgs is empty
    ''' the array is still re-dimensioned, but its contents do not change.
    ''' </summary>
    Public Sub Add(ByVal inPgs As sPolygons2D)
        Dim aNew As Integer
        Dim aIndex As Integer
        Dim aOld As Integer

        aNew = inPgs.Count
        aOld = Count()

        ReDim Preserve Polygons(aOld + aNew)

        For M As Integer = 1 To aNew
            aIndex = aOld + M
            ' Reads through inPgs' default property, so each appended slot receives the stored
            ' polygon value from inPgs.
            Polygons(aIndex) = inPgs(M)
        Next M
    End Sub
    ''' <summary>
    ''' Sets each polygon's DrawProps. SetDrawProperties further down assigns the separate
    ''' DrawProperties member instead.
    ''' </summary>
    Public Sub SetDrawProps(ByVal inProps As sDrawProperties)
        For M As Integer = 1 To Count()
            Polygons(M).DrawProps = inProps
        Next M
    End Sub
    ''' <summary>
    ''' Only enlarges the caller's box by each polygon. To get the bounds of this collection alone,
    ''' pass a fresh New sBounds2D(0), as MergeByParts does.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        For M As Integer = 1 To Count()
            Polygons(M).UpdateBounds(inBound)
        Next M
    End Sub
    ''' <summary>
    ''' Areas(M) comes from polygon M, so indexes match one to one and an empty collection gives New
    ''' sGMAreas(0).
    ''' </summary>
    Public Function ToGMAreas() As sGMAreas
        '************************************************
        'Copies a polygons2d to GMareas
        '************************************************

        Dim aCount As Integer
        Dim GMAs As sGMAreas

        aCount = Count()
        GMAs = New sGMAreas(aCount)

        For M As Integer = 1 To aCount
            GMAs.Areas(M) = Polygons(M).ToGMArea
        Next M

        Return GMAs
    End Function
    ''' <summary>
    ''' Sorts on the value returned by ComputeArea, sign included, by sorting a parallel key array
    ''' and an index array. The polygons are then rebuilt into a new array in that order, or in
    ''' reverse when isAssending is False.
    ''' </summary>
    Public Sub SortByArea(Optional ByVal isAssending As Boolean = True)
        Dim aCount As Integer
        Dim aArea() As Double
        Dim aIndex() As Integer
        Dim dumPG() As sPolygon2D

        aCount = Count()
        ReDim aArea(aCount)
        ReDim aIndex(aCount)
        ReDim dumPG(aCount)

        For M As Integer = 1 To aCount
            aArea(M) = Polygons(M).ComputeArea
            aIndex(M) = M
        Next M

        ' The index/length overload sorts only slots 1 to aCount, so slot 0 keeps its dummy key.
        ' Polygons with equal area may come out in any relative order.
        Array.Sort(aArea, aIndex, 1, aCount)

        If isAssending Then
            For M As Integer = 1 To aCount
                dumPG(M) = Polygons(aIndex(M))
            Next M
        Else
            For M As Integer = 1 To aCount
                ' Writes in reverse order. For example, areas 5, 2, 9 give aIndex 2, 1, 3, so
                ' dumPG(3) receives polygon 2, dumPG(2) polygon 1 and dumPG(1) polygon 3, which is
                ' 9, 5, 2.
                dumPG(aCount - M + 1) = Polygons(aIndex(M))
            Next M
        End If

        ' The whole array is swapped, so anyone still holding the old array (for example from
        ' Items) keeps the old order.
        Polygons = dumPG
    End Sub
    ''' <summary>
    ''' The first pass sizes the result from the total point count of all polygons as a capacity
    ''' estimate. The second pass copies the lines each polygon reports, grows the array when the
    ''' estimate is short, and finally trims it to the lines actually stored.
    ''' </summary>
    Public Function GetLines() As sLines2D
        Dim LinesNeeded As Integer
        Dim toLs As sLines2D
        '************************************************
        'Returnes the lines that comprise the polygons
        '************************************************

        LinesNeeded = 0
        For I As Integer = 1 To Count()
            LinesNeeded = LinesNeeded + Polygons(I).Points.Count
        Next I

        GetLines = New sLines2D(LinesNeeded)
        LinesNeeded = 0

        For M As Integer = 1 To Count() 'Even Polygons

            toLs = Polygons(M).GetLines

            For K As Integer = 1 To toLs.Count  ' *******Start smallest line
                LinesNeeded = LinesNeeded + 1
                ' Grows with 10 spare slots at a time so that a short estimate does not force a
                ' reallocation for every line.
                If LinesNeeded > GetLines.Count Then
                    ReDim Preserve GetLines.Lines(LinesNeeded + 10)
                End If
                GetLines.Lines(LinesNeeded) = toLs(K)
            Next K    '********End smallest Line

        Next M

        ' Trims the spare capacity, so Count on the result equals the number of lines copied.
        ReDim Preserve GetLines.Lines(LinesNeeded)
    End Function
    ''' <summary>
    ''' Each polygon first reduces its own points to unique X or Y values within
    ''' cApp.Tol.PointMerge. The lists are then joined, sorted over slots 1 onward and de-duplicated
    ''' once more, because different polygons can share ordinates. inOrdinate selects X or Y and is
    ''' passed through unchanged.
    ''' </summary>
    Public Function GetUniqueOrdinates(Optional ByVal inOrdinate As String = "X",
                                       Optional ByVal isSort As Boolean = True) As Double()
        '*****************************************
        'Returns the Unique X Y ordinates of the points in the VISIBLE polygons
        '*****************************************
        Dim aCount As Integer
        Dim aPts(0) As Double
        Dim Pts(0) As Double

        aCount = Count()

        For M As Integer = 1 To aCount 'Even Polygons
            Pts = Polygons(M).Points.GetUniqueOrdinates(cApp.Tol.PointMerge, inOrdinate, isSort)
            aPts = AddArrays(aPts, Pts)
        Next M

        aCount = aPts.GetUpperBound(0)
        ' With at most one collected value there is nothing to sort or merge, so the array is
        ' returned as it is.
        If aCount <= 1 Then Return aPts

        ' Sorts from index 1, leaving the dummy slot 0 in place for RemoveDuplicatesFromArray.
        Array.Sort(aPts, 1, aCount)

        aPts = RemoveDuplicatesFromArray(aPts, True)

        Return aPts
    End Function
    ''' <summary>
    ''' Collects every polygon's points into one set and then removes duplicates once over the
    ''' combined set, so a vertex shared by two polygons appears only once.
    ''' </summary>
    Public Function GetUniquePoints() As sPoints2D
        Dim aCount As Integer
        Dim aPts As sPoints2D

        aCount = Count()
        For M As Integer = 1 To aCount
            aPts.Add(Polygons(M).Points)
        Next M

        aPts.RemoveDuplicates()

        Return aPts
    End Function
    ''' <summary>
    ''' Joins each polygon's point list with a trailing "|", so two polygons give "a|b|" and an
    ''' empty collection gives "".
    ''' </summary>
    Public ReadOnly Property PointCordList() As String
        Get
            Dim str As String

            str = ""
            For M As Integer = 1 To Count
                str = str & Polygons(M).Points.PointCordList & "|"
            Next M

            Return str
        End Get
    End Property
    ''' <summary>
    ''' Cleans the input, then drops solids that lie inside a larger solid. Connected solids are
    ''' merged group by group until the group count stops changing. Each merged group is then merged
    ''' with the holes that lie in it or cross it, and finally solids lying inside another solid are
    ''' flagged IsHole. Returns True in every path, including when there are fewer than two
    ''' polygons.
    ''' </summary>
    Public Function MergeOneByOneNew() As Boolean
        '************************************************
        'Merges the polygons by first seperating the connected groups and 
        'then merges them
        'Makes only a few cycles and does not looks for errors
        '************************************************

        'Performs a topology
        'Decides to retain or discard the polygons automatically
        'Handles the Voids automatically
        Dim aCount As Integer
        Dim aNewCount As Integer
        Dim aLastCount As Integer
        Dim isOk As Boolean
        Dim MG As sPolygons2D
        Dim Pgs() As sPolygon2D
        Dim dumPG As sPolygon2D
        Dim HisThereIn() As String
        Dim aSplit() As String
        Dim antH As Integer
        Dim Tpgs As sPolygons2D
        Dim igt As Integer
        Dim bigt As Integer
        Dim I As Integer
        Dim K As Integer
        Dim StripNo As Integer

        ' Both calls reset every Alive flag to True before marking, so flags left by earlier work
        ' do not carry over.
        RemoveDuplicates()
        RemoveInvalid()

        aCount = Count()
        ' Zero or one polygon needs no merging, and the collection is left as cleaned.
        If aCount <= 1 Then Return True

        ' Sorts largest first, so each containing solid is tested before the smaller solids it may
        ' contain.
        SortByArea(False)

        For I = 1 To aCount
            Polygons(I).Alive = True
        Next I

        'find the openings & void the matching poligons
        For I = 1 To aCount     'Even Polygons
            If (Not Polygons(I).IsHole) Then
                If Polygons(I).Alive Then
                    For K = 1 To aCount
                        If I <> K Then
                            If Not Polygons(K).IsHole Then
                                If Polygons(I).CheckInside(Polygons(K)) Then
                                    Polygons(K).Alive = False
                                End If
                            End If
                        End If
                    Next K
                End If
            End If
        Next I

        ' Only the contained solids were marked dead here, so all holes survive this Purge.
        Purge()

        'Now Make the Topology
        StripNo = 0

        ' Pgs refers to the same array as Polygons. Alive flags that MergeConnectedPolygonGroups
        ' sets on its input during the first pass are therefore visible through Polygons as well.
        Pgs = Polygons
        ' At most 11 passes run. The loop stops early once a pass returns as many polygons as it
        ' received, meaning no group was formed.
        Do Until StripNo > 10  'last condition to avoid indefinite loops
            aLastCount = Pgs.GetUpperBound(0)
            Pgs = MergeConnectedPolygonGroups(Pgs)
            aNewCount = Pgs.GetUpperBound(0)
            If aLastCount = aNewCount Then Exit Do
            StripNo = StripNo + 1
        Loop

        dumPG = New sPolygon2D(0)
        aCount = Pgs.GetUpperBound(0)
        'First the holes in the centermenst polygons have to be determined
        ReDim HisThereIn(aCount)
        ' HisThereIn(M) builds a "|"-separated index list into Polygons, starting from a "0"
        ' placeholder. For example, "0|2|5" means holes 2 and 5 touch merged solid M. Because
        ' Polygons was purged above, these indexes are still valid.
        For M As Integer = 1 To aCount
            HisThereIn(M) = "0"
            For K = 1 To Count()
                If Polygons(K).IsHole Then
                    isOk = False

                    ' A hole counts for this solid when it lies inside the solid or crosses its
                    ' outline.
                    If Pgs(M).CheckInside(Polygons(K)) Then
                        isOk = True
                    Else
                        If Pgs(M).CheckIntersection(Polygons(K)) Then
                            isOk = True
                        End If
                    End If

                    If isOk Then HisThereIn(M) = HisThereIn(M) & "|" & K.ToString
                End If
            Next K
        Next M

        ' antH marks the current end of Pgs. The merged solid-plus-holes pieces are appended after
        ' it, so the later loop walks both the original and the new entries.
        antH = aCount
        'Now make the regions for the holes seperate from the polys
        For M As Integer = 1 To aCount

            ' Every group starts alive. Only a group that is replaced by its holed pieces is
            ' marked dead below.
            Pgs(M).Alive = True 'en least make them alive so that they wont be purged

            If HisThereIn(M) <> "0" Then
                ' Splitting "0|2|5" gives {"0","2","5"}. The upper bound of 2 is the number of
                ' holes, and element 0 is the placeholder, which the loop skips.
                aSplit = HisThereIn(M).Split("|".ToCharArray)
                aCount = aSplit.GetUpperBound(0)

                If aCount > 0 Then
                    'Look only if it has holes

                    Tpgs = New sPolygons2D(aCount + 1)
                    'First the Poly
                    Tpgs.Polygons(1) = Pgs(M).Duplicate

                    'Second the Holes
                    For K = 1 To aCount
                        ' Converts the stored index back to an integer and uses it to fetch the
                        ' hole from Polygons, not from Pgs.
                        igt = CInt(aSplit(K))
                        Tpgs.Polygons(K + 1) = Polygons(igt).Duplicate
                    Next K

                    'NOW MERGE THESE HOLES
                    Tpgs.Merge()

                    'Now Implant the holded mesh elements
                    aCount = antH + Tpgs.Count
                    ' Makes room for the merged pieces of this group. Entries before antH keep
                    ' their places.
                    ReDim Preserve Pgs(aCount)
                    For K = 1 To Tpgs.Count
                        bigt = antH + K
                        Pgs(bigt) = Tpgs(K)
                    Next K
                    antH = aCount
                    'Othrwise leave the pg dead in order to get alive the holed ones

                    Pgs(M).Alive = False 'Make the combined one dead
                End If
            End If
        Next M

        ' Sized for every entry including dead ones; trimmed to the live count after the loop.
        MG = New sPolygons2D(antH)

        'Now make antH not alive and end the job
        aCount = 0
        For M As Integer = 1 To antH
            If Pgs(M).Alive Then
                aCount = aCount + 1
                ' Each survivor loses repeated points and intermediate points and is closed before
                ' it is stored.
                Pgs(M).Points.RemoveDuplicates()
                Pgs(M).RemoveIntermediatePoints()
                Pgs(M).ClosePolygon()
                MG.Polygons(aCount) = Pgs(M)
            End If
        Next M

        ' Trims MG to the number of live polygons copied.
        ReDim Preserve MG.Polygons(aCount)

        '********************************************************
        'Make it sorted decending so that the enclosing contains the holes inside
        'Add the Code for detecting the holes
        MG.SortByArea(True)

        ' Any solid that tests inside another solid of the result is flagged IsHole, so nested
        ' outlines come back as openings.
        For I = 1 To aCount    'Even Polygons
            If Not MG.Polygons(I).IsHole Then
                For K = 1 To aCount    'Even Polygons
                    If I <> K Then
                        If Not MG.Polygons(K).IsHole Then
                            If MG(I).CheckInside(MG(K)) Then
                                MG.Polygons(K).IsHole = True
                            End If
                        End If
                    End If
                Next K  ' *******End smallest K
            End If
        Next I

        ' Replaces this collection's array with the result. TempLins takes MG's value, which
        ' nothing in this method set.
        Polygons = MG.Polygons
        TempLins = MG.TempLins

        Return True
    End Function
    ''' <summary>
    ''' Builds one group for each live solid that has not been absorbed yet, listing the solids that
    ''' intersect it. Each group is merged with Merge, and all group results are returned
    ''' concatenated into a new 1-based array. Holes never start or join a group.
    ''' </summary>
    Private Function MergeConnectedPolygonGroups(ByVal inPgs() As sPolygon2D) As sPolygon2D()
        Dim I As Integer
        Dim K As Integer
        Dim aCount As Integer
        Dim Pgs() As sPolygons2D
        Dim aMerges() As String
        Dim aSplit() As String
        Dim ik As Integer
        Dim bigt As Integer
        Dim aNew As Integer
        Dim MG As sPolygons2D

        aCount = inPgs.GetUpperBound(0)
        ReDim aMerges(aCount)

        aNew = 0
        'First Make the merge Matrix
        For I = 1 To aCount    'Even Polygons
            If (Not inPgs(I).IsHole) Then
                If inPgs(I).Alive Then
                    ' A group string starts with the solid's own index, for example "3|5|8", and
                    ' the count of groups is advanced.
                    aMerges(I) = I.ToString
                    aNew = aNew + 1
                    For K = 1 To aCount    'Even Polygons
                        If I <> K Then
                            If Not inPgs(K).IsHole Then
                                If inPgs(K).CheckIntersection(inPgs(I)) Then
                                    aMerges(I) = aMerges(I) & "|" & K.ToString
                                    ' A solid that intersects this one will not start a group of
                                    ' its own. Because the inner test checks only IsHole and not
                                    ' Alive, it can still be listed in a later group.
                                    inPgs(K).Alive = False
                                End If
                            End If
                        End If
                    Next K  ' *******End smallest K
                End If
            End If
        Next I

        'Now make merges to get the groups
        ReDim Pgs(aNew)
        aNew = 0
        For I = 1 To aCount 'Even Polygons
            ' Entries that were never assigned are Nothing, and VB string comparison treats
            ' Nothing as equal to "", so they are skipped.
            If aMerges(I) <> "" Then
                aNew = aNew + 1
                aSplit = aMerges(I).Split("|".ToCharArray)
                bigt = aSplit.GetUpperBound(0)
                For K = 0 To bigt
                    ik = CInt(aSplit(K))
                    ' Pgs(aNew) begins as a default structure. Add creates its array, and each
                    ' member is duplicated so that Merge does not work on the caller's polygons.
                    Pgs(aNew).Add(inPgs(ik).Duplicate)
                Next K
                ' The merged result replaces the group's polygons in place. Its return value is
                ' not checked.
                Pgs(aNew).Merge()
            End If
        Next I

        MG = New sPolygons2D(0)

        For M As Integer = 1 To aNew
            MG.Add(Pgs(M))
        Next M

        Return MG.Polygons
    End Function
    ''' <summary>
    ''' Merges by growing one result: the largest polygon seeds it, every other solid is added and
    ''' merged one at a time, and then every other hole is added and merged. The finished polygons
    ''' are cleaned and replace Polygons.
    ''' </summary>
    Public Function MergeOneByOne() As Boolean
        Dim aCount As Integer
        Dim aNewCount As Integer
        Dim MG As sPolygons2D
        Dim M As Integer
        '************************************************
        'Merges the polygons
        '************************************************

        aCount = Count()
        If aCount <= 1 Then Return True

        SortByArea(False)

        MG = New sPolygons2D(1)
        ' After the descending sort, slot 1 holds the largest polygon. It is the seed whether or
        ' not it is a hole.
        MG(1) = Polygons(1).Duplicate

        For M = 2 To aCount
            aNewCount = MG.Count
            ' Reports progress on each step of the solid pass, with the current size of the merged
            ' result.
            cApp.UpdateStatus("Merging Polygon " & M & " of " & aCount & " with " & aNewCount, StatusLevelTypes.Warning)

            If Not Polygons(M).IsHole Then
                MG.Add(Polygons(M).Duplicate)
                ' On the first failed Merge, returns False before Polygons is replaced, so the
                ' collection keeps only the descending sort.
                If Not MG.Merge Then Return False
            End If
        Next M

        ' Holes are added only after all solids are merged, so each hole is cut from the complete
        ' merged outline.
        For M = 2 To aCount
            cApp.UpdateStatus("Merging Opening " & M & " of " & aCount, StatusLevelTypes.Warning)

            If Polygons(M).IsHole Then
                MG.Add(Polygons(M).Duplicate)
                If Not MG.Merge Then Return False
            End If
        Next M

        For M = 1 To MG.Count
            MG.Polygons(M).Points.RemoveDuplicates()
            MG.Polygons(M).RemoveIntermediatePoints()
            MG.Polygons(M).ClosePolygon()
        Next M

        ' Replaces the collection with the merged result and takes its TempLins, which holds the
        ' edge lines from the last Merge on MG.
        Polygons = MG.Polygons
        TempLins = MG.TempLins

        Return True
    End Function
    ''' <summary>
    ''' When the bounding box is at least inMaxAspectRatio times wider than it is tall, the
    ''' collection is cut into side-by-side slices. Each slice is merged on its own, the slices are
    ''' shifted back, and all results are merged together once more. A box within the ratio is
    ''' merged whole with MergeOneByOneNew.
    ''' </summary>
    Public Function MergeByParts(Optional ByVal inMaxAspectRatio As Double = 4.0) As Boolean
        Dim BndBx As sBounds2D
        Dim NoParts As Integer
        Dim TArea As Double
        Dim Parts() As sPolygons2D
        Dim aRec As sRectangle2D
        Dim TRecs As sRectangles2D
        Dim w As Double
        Dim h As Double
        Dim x As Double
        Dim y As Double
        Dim M As Integer
        Dim MergedUpTo As Integer
        '************************************************
        'Tries to merge big groups into parts
        '1 -Divides into multiple groups according to the aspect ratio
        '2 -Mergeonebyone or simply merge for each part
        '3 -Combine each part in series
        '************************************************

        Dim rPGs As sPolygons2D

        BndBx = New sBounds2D(0)
        UpdateBounds(BndBx)

        If BndBx.IsValid Then
            ' Width over height of the combined bounds, despite the variable name TArea.
            TArea = BndBx.Width / BndBx.Height

            Select Case TArea
                ' Number of slices: width 100 and height 10 with ratio 4 give Ceiling(100/40) = 3
                ' slices, each 33.33 wide and full height.
                Case Is >= inMaxAspectRatio
                    'Horisontal strips

                    'Determine the No Parts
                    NoParts = CInt(Math.Ceiling(BndBx.Width / (inMaxAspectRatio * BndBx.Height)))
                    ReDim Parts(NoParts)
                    TRecs = New sRectangles2D(NoParts)

                    w = BndBx.Width / NoParts
                    h = BndBx.Height
                    x = BndBx.MinX
                    y = BndBx.MinY

                    For M = 1 To NoParts
                        ' Each rectangle starts where the previous one ended along X and shares
                        ' the box's MinY and height.
                        aRec = New sRectangle2D(x, y, w, h)
                        TRecs.Items(M) = aRec
                        x = x + w
                    Next M

                    'Clip the Items for each Box
                    For M = 1 To NoParts
                        ' Keeps only the parts inside slice M, then shifts them so the slice
                        ' corner sits at the origin while they are merged.
                        Parts(M) = TRecs(M).GetClip(Me, ClipReturnTypes.Inside)
                        Parts(M).Move(-TRecs(M).X1, -TRecs(M).Y1)
                    Next M

                    'Merge each 
                    MergedUpTo = 0
                    For M = 1 To NoParts
                        ' Stops at the first slice that fails to merge. MergedUpTo then falls
                        ' short of NoParts, and the method returns False with Polygons unchanged.
                        If Not Parts(M).MergeOneByOneNew Then Exit For
                        MergedUpTo = MergedUpTo + 1
                    Next M

                    If MergedUpTo = NoParts Then
                        'successfull, now do the series merges
                        rPGs = New sPolygons2D

                        For M = 1 To NoParts
                            ' Undoes the shift made before merging, so the slice results return to
                            ' their original position before being collected.
                            Parts(M).Move(TRecs(M).X1, TRecs(M).Y1)
                            rPGs.Add(Parts(M))
                        Next M

                        'Now do the series merges
                        For M = 1 To NoParts - 1

                        Next M

                        ' The slice results can meet along the cut lines, so they are merged once
                        ' more as a whole. Polygons is replaced only when that final merge
                        ' succeeds.
                        If rPGs.MergeOneByOneNew Then
                            Polygons = rPGs.Polygons
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        'Unsuccessfull can not merge this way
                        Return False
                    End If


                Case Is <= (1 / inMaxAspectRatio)
                    'Vertikal stripes

                Case Else
                    ' Within the aspect limits the whole collection is merged in place by
                    ' MergeOneByOneNew.
                    Return MergeOneByOneNew
            End Select
        End If

    End Function
    ''' <summary>
    ''' Repeatedly groups polygons whose bounding boxes overlap and merges each group, until a full
    ''' pass leaves the polygon count unchanged. The result then replaces Polygons.
    ''' </summary>
    Public Function MergeByBounds() As Boolean
        Dim PGs2 As sPolygons2D
        '*********************************************
        'This function merges the polygons according
        'to their bounds
        '*********************************************

        If Count() <= 1 Then Return True
        PGs2 = New sPolygons2D(0)
        ' Me is passed by value and the helper duplicates its input first, so Polygons changes
        ' only at the assignment that follows.
        MergePolygonsByBounds(Me, PGs2)

        Polygons = PGs2.Polygons
        Return True
    End Function
    ''' <summary>
    ''' Each pass takes the first live polygon and gathers every other live polygon whose box
    ''' overlaps that polygon's box. The group is merged with MergeOneByOne and collected, and this
    ''' repeats until none is left alive. The method recurses on the collected result until a pass
    ''' returns the same count it was given.
    ''' </summary>
    Private Sub MergePolygonsByBounds(ByVal inPgs As sPolygons2D,
                                      ByRef outPgs As sPolygons2D)
        Dim aCount1 As Integer
        Dim aCount2 As Integer
        Dim dumPgs As sPolygons2D
        Dim ColPgs As sPolygons2D
        Dim NewPgs As sPolygons2D
        Dim col As Integer
        Dim I As Integer
        Dim J As Integer
        Dim BndBx As sBounds2D
        Dim BndBx2 As sBounds2D
        '*********************************************************
        'Recursively seeks for ovelaping polygons and merges them
        '*********************************************************

        dumPgs = inPgs.Duplicate()
        aCount1 = dumPgs.Count
        For I = 1 To aCount1
            dumPgs.Polygons(I).Alive = True
        Next I

        col = 0

        Do
            col = col + 1
            ' Caps a single pass at 1000 groups. Polygons still alive after the cap are copied
            ' over unmerged by the loop after this one.
            If col > 1000 Then Exit Do

            NewPgs = New sPolygons2D(0)

            'Get the first alive polygon
            For I = 1 To aCount1
                ' Only the box of the first live polygon is compared. A polygon that overlaps only
                ' a newly added member waits for a later pass or recursion.
                If dumPgs(I).Alive Then
                    BndBx = New sBounds2D(0)
                    dumPgs(I).UpdateBounds(BndBx)
                    NewPgs.Add(dumPgs(I).Duplicate)
                    dumPgs.Polygons(I).Alive = False
                    'Now get the others until nothing left
                    For J = 1 To aCount1
                        If (dumPgs(J).Alive) And (Not (J = I)) Then
                            'Check if it is within the bounds
                            BndBx2 = New sBounds2D(0)
                            dumPgs(J).UpdateBounds(BndBx2)
                            If BndBx.CheckOverlap(BndBx2) Then
                                NewPgs.Add(dumPgs(J).Duplicate)
                                dumPgs.Polygons(J).Alive = False
                            End If
                        End If
                    Next J
                    Exit For
                End If
            Next I

            ' No group means every polygon has been taken, which ends the pass. A single polygon
            ' is copied without merging.
            Select Case NewPgs.Count
                Case 0
                    Exit Do
                Case 1
                    ColPgs.Add(NewPgs)
                Case Else
                    ' Its Boolean result is ignored. On failure MergeOneByOne leaves NewPgs
                    ' holding its unmerged members, and those are collected as they are.
                    NewPgs.MergeOneByOne()
                    ColPgs.Add(NewPgs)
            End Select
        Loop

        For I = 1 To aCount1
            If dumPgs(I).Alive Then ColPgs.Add(dumPgs(I).Duplicate)
        Next I

        aCount2 = ColPgs.Count
        ' An equal count means the last pass found nothing more to merge. Otherwise the collected
        ' result is fed through another pass.
        If aCount2 = aCount1 Then
            outPgs = ColPgs
        Else
            'Recall the function with the lessly valued args
            MergePolygonsByBounds(ColPgs, outPgs)
        End If
    End Sub
    ''' <summary>
    ''' Builds a strip mesh for every polygon and keeps the pieces that lie in solid area but not in
    ''' any hole, leaving one piece per overlap. It then joins their edges into closed outlines.
    ''' Returns False, without replacing Polygons, when the rebuilt outlines number 3 times the
    ''' polygon count or more.
    ''' </summary>
    Public Function Merge() As Boolean
        Dim I As Integer
        Dim K As Integer
        Dim M As Integer
        Dim L As Integer
        Dim aCount As Integer
        Dim Lins As sLines2D
        Dim dumPGs As sPolygons2D
        Dim RetPGs As sPolygons2D
        Dim TpGs() As sPolygons2D
        Dim aPt As sPoint2D
        Dim TempArea As Double

        ' Invalid polygons are dropped first, so Count from here on refers to the cleaned set.
        RemoveInvalid()

        For I = 1 To Count()
            Polygons(I).CheckAndFix()
        Next I

        'Now Get The Strips
        TpGs = GetStripMesh(Double.MaxValue)
        aPt = Nothing
        aCount = Count()
        'Now Select the Centers
        For I = 1 To aCount    'Even Polygons
            For K = 1 To TpGs(I).Count
                TpGs(I).Polygons(K).Alive = False
            Next K
            For K = 1 To TpGs(I).Count
                aPt = TpGs(I).Polygons(K).Centroid
                If Polygons(I).CheckPointInside(aPt) Then TpGs(I).Polygons(K).Alive = True
            Next K
        Next I

        For I = 1 To aCount    'Even Polygons
            ' Pieces belonging to a hole polygon are all dropped, since a hole contributes no
            ' area.
            If Polygons(I).IsHole Then
                For K = 1 To TpGs(I).Count
                    TpGs(I).Polygons(K).Alive = False
                Next K
            End If
        Next I

        'Now If One Is A Hole, Make All Inside Holes Deleted
        For I = 1 To aCount    'Even Polygons
            ' Pieces of any other polygon whose centroid falls inside a hole are dropped too, so
            ' the hole stays empty in the result.
            If Polygons(I).IsHole Then
                For K = 1 To aCount    'Even Polygons
                    If Not I = K Then
                        For M = 1 To TpGs(K).Count
                            aPt = TpGs(K).Polygons(M).Centroid
                            If Polygons(I).CheckPointInside(aPt) Then
                                TpGs(K).Polygons(M).Alive = False
                            End If
                        Next M
                    End If
                Next K
            End If
        Next I

        'Copy tPgs To dumPGs
        L = 0
        ' Counts all pieces, alive or not, to size dumPGs; it is trimmed to the live ones
        ' afterwards.
        For I = 1 To aCount    'Even Polygons
            L = L + TpGs(I).Count
        Next I

        dumPGs = New sPolygons2D(L)
        L = 0
        For I = 1 To aCount    'Even Polygons
            For K = 1 To TpGs(I).Count
                If TpGs(I).Polygons(K).Alive Then
                    L = L + 1
                    dumPGs.Polygons(L) = TpGs(I).Polygons(K)
                End If
            Next K
        Next I

        ' Trims to the L live pieces, or resets to the single unused slot when no piece survived.
        If L > 0 Then
            ReDim Preserve dumPGs.Polygons(L)
        Else
            ReDim dumPGs.Polygons(L)
        End If

        'Now make them unique
        For I = 1 To L
            ' A later piece whose centroid lies inside an earlier piece is marked dead, so
            ' overlapping polygons leave only the first copy of a shared piece.
            For K = I + 1 To L
                aPt = dumPGs.Polygons(K).Centroid
                If dumPGs.Polygons(I).CheckPointInside(aPt) Then
                    dumPGs.Polygons(K).Alive = False
                End If
            Next K
        Next I

        ' Removes the pieces dropped above. The next loop marks every piece dead again and revives
        ' only those whose centroid lies inside one of the original polygons.
        dumPGs.Purge()
        L = dumPGs.Count

        For I = 1 To L
            dumPGs.Polygons(I).Alive = False

            For K = 1 To aCount    'Even Polygons
                aPt = dumPGs.Polygons(I).Centroid
                If Polygons(K).CheckPointInside(aPt) Then
                    dumPGs.Polygons(I).Alive = True
                    Exit For
                End If
            Next K

        Next I

        dumPGs.Purge()
        L = dumPGs.Count

        'Now Kill The Verysmall Areas
        For I = 1 To L
            ' Pieces whose absolute area is below cApp.Tol.PointMerge are dropped before their
            ' edges are used.
            TempArea = dumPGs.Polygons(I).ComputeArea
            If Math.Abs(TempArea) < cApp.Tol.PointMerge Then
                dumPGs.Polygons(I).Alive = False
            End If
        Next I

        dumPGs.Purge()

        ' Gathers all edges of the kept pieces. Outlines are rebuilt from these lines rather than
        ' from the pieces themselves.
        Lins = dumPGs.GetLines

        'Now close the polygons
        Lins.DevideForSelfIntersections(False)
        ' Removes duplicate lines, such as the edge shared by two adjacent pieces. The cleaned set
        ' is kept in TempLins.
        Lins.RemoveIdenticals()
        TempLins = Lins

        ' The path search is given 3 times the polygon count as its argument.
        RetPGs = Lins.GetClosedPathsNov2008(3 * Count)

        dumPGs.Polygons = RetPGs.Polygons

        ' For example, with 4 polygons the rebuilt result is accepted only if it has fewer than 12
        ' outlines.
        If dumPGs.Count < 3 * Count() Then
            Polygons = dumPGs.Polygons
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Returns one sPolygons2D of pieces per polygon, with array index matching polygon index and
    ''' slot 0 unused. Every piece inherits its parent's tags, level, draw properties and IsHole
    ''' flag, and is marked alive and closed.
    ''' </summary>
    Public Function GetStripMesh(Optional ByVal inStripHeight As Double = Double.MaxValue) As sPolygons2D()
        '*********************************************
        'This Function Creates A Mesh That Decides Whether A Polygon
        'Is Inside, Outside Or Partially Inside To Another Polygon
        '*********************************************

        Dim dumPg As sPolygon2D
        Dim OtPGs As sPolygons2D
        Dim dumLs As sLines2D
        Dim OtLs As sLines2D
        Dim TIntO As Double()
        Dim SMs() As sPolygons2D
        Dim TmpPGs As sPolygons2D
        Dim aCount As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer

        dumPg = New sPolygon2D(0)
        OtPGs = New sPolygons2D()
        dumLs = New sLines2D()
        OtLs = New sLines2D()
        ReDim SMs(0)
        TmpPGs = New sPolygons2D(0)

        ' With no polygons, the result is a length-aCount+1 array of default collections, so the
        ' transfer loop does nothing.
        aCount = Count()
        ReDim SMs(aCount)

        Select Case aCount
            Case 0
                'Nothing

            Case 1
                ' A lone polygon has no others to cut it, so it is meshed by inStripHeight alone.
                ' With two or more polygons, inStripHeight is not used.
                SMs(1) = Polygons(1).GetStripMesh(inStripHeight)

            Case Else
                ' The array has upper bound aCount-1, so OtPGs.Count is exactly the number of
                ' other polygons and the default-property writes below stay in range.
                OtPGs.Polygons = New sPolygon2D(aCount - 1) {}

                'Now loop every polygon
                For J = 1 To aCount
                    'First seperate others
                    'Other Polygons
                    dumPg = Polygons(J).Duplicate
                    ' Fills OtPGs with duplicates of every polygon except J, in their original
                    ' order.
                    K = 0
                    For L = 1 To aCount
                        If Not (J = L) Then
                            K = K + 1
                            OtPGs(K) = Polygons(L).Duplicate
                        End If
                    Next L

                    'Others Lines

                    OtLs = OtPGs.GetLines

                    'Lines inside
                    dumLs = dumPg.GetLinesInside(OtLs)

                    'All Cuts of other polygons at lines inside ordinates
                    TIntO = OtPGs.GetUniqueOrdinates("Y", True)

                    ' Polygon J is meshed using the other polygons' lines clipped to its interior
                    ' and the Y ordinates of all other polygons.
                    SMs(J) = dumPg.GetStripMesh(dumLs, TIntO)
                Next J
        End Select

        'Now transfer the Tag, Idname and the othetr specs of the parent
        For J = 1 To aCount
            For K = 1 To SMs(J).Count
                SMs(J).Polygons(K).Tag = Polygons(J).Tag
                SMs(J).Polygons(K).IDName = Polygons(J).IDName
                SMs(J).Polygons(K).TopOrder = Polygons(J).TopOrder
                SMs(J).Polygons(K).DrawProps = Polygons(J).DrawProps
                ' Copying IsHole lets Merge and GetNetStripMesh recognise the pieces of hole
                ' polygons.
                SMs(J).Polygons(K).IsHole = Polygons(J).IsHole
                SMs(J).Polygons(K).ParentID = Polygons(J).ParentID
                SMs(J).Polygons(K).LevelZ = Polygons(J).LevelZ

                SMs(J).Polygons(K).Alive = True
                SMs(J).Polygons(K).ClosePolygon()
            Next K
        Next J

        Return SMs

    End Function
    ''' <summary>
    ''' Runs the same piece selection as Merge (own-polygon centroid test, hole removal, first-copy
    ''' de-duplication, inside-some-polygon test, small-area removal) and returns the surviving
    ''' pieces. It does not rebuild outlines or replace Polygons. Polygons are changed only by
    ''' CheckAndFix.
    ''' </summary>
    Public Function GetNetStripMesh() As sPolygons2D
        Dim aCount As Integer
        Dim NoInPG As Integer
        Dim Cent As sPoint2D
        Dim aArea As Double

        Dim PG As sPolygons2D
        Dim SMs() As sPolygons2D

        For I As Integer = 1 To Count()
            Polygons(I).CheckAndFix()
        Next I

        ' One mesh per polygon, with array index matching polygon index.
        SMs = GetStripMesh(Double.MaxValue)

        Cent = Nothing

        aCount = Count()
        'Now Select the Centers
        For I As Integer = 1 To aCount 'Even Polygons

            For K As Integer = 1 To SMs(I).Count
                SMs(I).Polygons(K).Alive = False
            Next K

            For K As Integer = 1 To SMs(I).Count
                Cent = SMs(I).Polygons(K).Centroid
                If Polygons(I).CheckPointInside(Cent) Then SMs(I).Polygons(K).Alive = True
            Next K

        Next I

        For I As Integer = 1 To aCount 'Even Polygons
            If Polygons(I).IsHole Then
                For K As Integer = 1 To SMs(I).Count
                    SMs(I).Polygons(K).Alive = False
                Next K
            End If
        Next I

        'Now If One Is A Hole, Make All Inside Holes Deleted
        For I As Integer = 1 To aCount 'Even Polygons
            If Polygons(I).IsHole Then
                For K As Integer = 1 To aCount 'Even Polygons
                    If I <> K Then
                        For L As Integer = 1 To SMs(K).Count
                            Cent = SMs(K).Polygons(L).Centroid
                            If Polygons(I).CheckPointInside(Cent) Then
                                SMs(K).Polygons(L).Alive = False
                            End If
                        Next L
                    End If
                Next K
            End If
        Next I

        'Copy TpGs to dumPGs
        NoInPG = 0

        For I As Integer = 1 To aCount
            NoInPG = NoInPG + SMs(I).Count
        Next I


        PG = New sPolygons2D(NoInPG)
        NoInPG = 0


        For I As Integer = 1 To aCount
            For K As Integer = 1 To SMs(I).Count
                If SMs(I).Polygons(K).Alive Then
                    NoInPG = NoInPG + 1
                    PG.Polygons(NoInPG) = SMs(I).Polygons(K)
                End If
            Next K
        Next I

        If NoInPG > 0 Then
            ReDim Preserve PG.Polygons(NoInPG)
        Else
            ReDim PG.Polygons(NoInPG)
        End If

        'Now make them unique
        For I As Integer = 1 To NoInPG
            ' As in Merge, a later piece whose centroid lies inside an earlier one is dropped, so
            ' overlaps keep one copy.
            For K As Integer = I + 1 To NoInPG
                Cent = PG.Polygons(K).Centroid
                If PG.Polygons(I).CheckPointInside(Cent) Then
                    PG.Polygons(K).Alive = False
                End If
            Next K
        Next I

        PG.Purge()
        NoInPG = PG.Count

        For I As Integer = 1 To NoInPG
            PG.Polygons(I).Alive = False
            For K As Integer = 1 To aCount
                Cent = PG.Polygons(I).Centroid
                If Polygons(K).CheckPointInside(Cent) Then
                    PG.Polygons(I).Alive = True
                    Exit For
                End If
            Next K
        Next I

        PG.Purge()
        NoInPG = PG.Count

        'Now Kill The Verysmall Areas
        For I As Integer = 1 To NoInPG
            aArea = PG.Polygons(I).ComputeArea
            ' Pieces with absolute area below cApp.Tol.PointMerge are dropped.
            If Math.Abs(aArea) < cApp.Tol.PointMerge Then
                PG.Polygons(I).Alive = False
            End If
        Next I

        PG.Purge()

        Return PG

    End Function
    ''' <summary>
    ''' Treats each polygon as four corners, where points 1 and 4 share a Y and points 2 and 3 share
    ''' a Y. Two such strips are joined when one's 2–3 edge sits on the other's 1–4 edge at the same
    ''' X positions within inXTol; the first strip takes over the far edge and the second is purged.
    ''' Triangular quads and polygons whose absolute area is at most cApp.Tol.PointMerge are left
    ''' out. A single pass over all pairs is made.
    ''' </summary>
    Public Function CombineStripMeshMatchingOnX(ByVal inXTol As Double,
                                                 Optional ByVal MatchLevel As Boolean = True) As FunctionResponse
        '**********************************************************
        'this funciton merges the vertical reactangles to prevent 
        'separate node generation later
        '**********************************************************
        Dim dX1 As Double
        Dim dX2 As Double
        Dim aCount As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim aArea As Double
        Dim X1 As Double
        Dim X2 As Double
        Dim X3 As Double
        Dim TotArea As Double
        Dim Matched As Boolean

        aCount = Count()
        For i1 = 1 To aCount
            'First set all alive
            Polygons(i1).Alive = True

            'Now kill the small ones
            aArea = Polygons(i1).ComputeArea

            ' Absolute area at or below cApp.Tol.PointMerge marks the strip dead, so it is neither
            ' extended nor absorbed.
            If Math.Abs(aArea) <= cApp.Tol.PointMerge Then
                Polygons(i1).Alive = False
            End If
        Next i1

        'Now Start FromASfirst to othersas
        'Make this in loop manner; till there is no change
        For i1 = 1 To aCount  'Hor Even polys
            ' Accessing Points(1) to Points(4) requires at least four points in each candidate
            ' polygon.
            If Polygons(i1).Alive And Not Polygons(i1).ShapeType = BasicShapeTypes.QuadTriangle Then
                If (cApp.IsEqual(Polygons(i1).Points(1).Y, Polygons(i1).Points(4).Y)) And
                    (cApp.IsEqual(Polygons(i1).Points(2).Y, Polygons(i1).Points(3).Y)) Then
                    'is a vertical divider
                    dX1 = Math.Abs(Polygons(i1).Points(4).X - Polygons(i1).Points(1).X)
                    dX2 = Math.Abs(Polygons(i1).Points(3).X - Polygons(i1).Points(2).X)
                    ' Only strips whose two constant-Y edges differ in length by at most
                    ' inXTol/10 are considered, and the width test below also needs them within
                    ' inXTol. Example: inXTol 0.01 accepts a difference up to 0.001.
                    If Math.Abs(dX1 - dX2) <= inXTol / 10.0 Then
                        For i2 = 1 To aCount
                            If (Not i2 = i1) And Polygons(i2).Alive And (Not Polygons(i2).ShapeType = BasicShapeTypes.QuadTriangle) Then

                                ' And binds tighter than Or, so this reads (MatchLevel And same
                                ' LevelZ) Or Not MatchLevel: with MatchLevel False, any level
                                ' pairs.
                                Matched = MatchLevel And cApp.IsEqual(Polygons(i1).LevelZ, Polygons(i2).LevelZ) Or Not MatchLevel
                                If Matched Then
                                    'The 2nd Poly have to be vertical divider & within TolerancesPoint
                                    If (cApp.IsEqual(Polygons(i2).Points(1).Y, Polygons(i2).Points(4).Y)) And
                                        (cApp.IsEqual(Polygons(i2).Points(2).Y, Polygons(i2).Points(3).Y)) Then
                                        'is a vertical divider
                                        dX1 = Math.Abs(Polygons(i2).Points(4).X - Polygons(i2).Points(1).X)
                                        dX2 = Math.Abs(Polygons(i2).Points(3).X - Polygons(i2).Points(2).X)
                                        If Math.Abs(dX1 - dX2) <= inXTol / 10.0 Then
                                            'Check to increase P2 on the right P1
                                            If cApp.IsEqual(Polygons(i1).Points(2).Y, Polygons(i2).Points(1).Y) Then
                                                'OK P2 on P1 Right; Now compare the Yh Ordinates
                                                If cApp.IsEqual(Polygons(i1).Points(3).Y, Polygons(i2).Points(4).Y) Then
                                                    'The selected divider & Pi has the same top and bottom
                                                    'we can merge them
                                                    X1 = Math.Abs(Polygons(i1).Points(2).X - Polygons(i2).Points(1).X)
                                                    ' Example: i1 = (0,0),(0,2),(1,2),(1,0) and i2 =
                                                    ' (0,2),(0,5),(1,5),(1,2). The Y values 2 and 2
                                                    ' match, and X1 = 0 and X2 = 0, so i1 becomes
                                                    ' (0,0),(0,5),(1,5),(1,0).
                                                    X2 = Math.Abs(Polygons(i1).Points(3).X - Polygons(i2).Points(4).X)

                                                    If X1 <= inXTol And X2 <= inXTol Then
                                                        aArea = Math.Abs(Polygons(i2).Points(2).X - Polygons(i2).Points(3).X)  'Area to be compared at the right side of i2
                                                        TotArea = Math.Abs(Polygons(i1).Points(2).X - Polygons(i1).Points(3).X)    'Total area to compared
                                                        X3 = Math.Abs(Polygons(i1).Points(1).X - Polygons(i1).Points(4).X)  'Total Area of the compared one
                                                        ' The joining edge width must agree within inXTol
                                                        ' with i1's opposite edge and with i2's far edge, so
                                                        ' only strips of nearly constant width are combined.
                                                        If Math.Abs(TotArea - X3) <= inXTol And Math.Abs(TotArea - aArea) <= inXTol Then
                                                            ' i1 takes i2's far edge, points 2 and 3. A closing
                                                            ' fifth point repeats point 1, which does not change
                                                            ' here.
                                                            Polygons(i1).Points(2) = Polygons(i2).Points(2)
                                                            Polygons(i1).Points(3) = Polygons(i2).Points(3)
                                                            ' i2 is marked dead, so it is skipped by later
                                                            ' pairings and removed by the Purge at the end. i1
                                                            ' keeps its new points and can be extended again
                                                            ' later in this pass.
                                                            Polygons(i2).Alive = False

                                                        End If

                                                    End If
                                                End If
                                            End If

                                            'Check to increase P1 on the right P2
                                            If cApp.IsEqual(Polygons(i1).Points(1).Y, Polygons(i2).Points(2).Y) Then
                                                'OK P2 on P1 Right; Now compare the Yh Ordinates
                                                If cApp.IsEqual(Polygons(i1).Points(4).Y, Polygons(i2).Points(3).Y) Then
                                                    'The selected divider & Pi has the same top and bottom
                                                    'we can merge them
                                                    X1 = Math.Abs(Polygons(i1).Points(1).X - Polygons(i2).Points(2).X)
                                                    ' This is the mirror case: i2 sits on i1's 1–4 side,
                                                    ' so i2's 2–3 edge is compared with i1's 1–4 edge.
                                                    X2 = Math.Abs(Polygons(i1).Points(4).X - Polygons(i2).Points(3).X)

                                                    If X1 <= inXTol And X2 <= inXTol Then
                                                        aArea = Math.Abs(Polygons(i1).Points(2).X - Polygons(i1).Points(3).X)
                                                        TotArea = Math.Abs(Polygons(i1).Points(1).X - Polygons(i1).Points(4).X)
                                                        X3 = Math.Abs(Polygons(i2).Points(1).X - Polygons(i2).Points(4).X)
                                                        If Math.Abs(TotArea - X3) <= inXTol And Math.Abs(TotArea - aArea) <= inXTol Then
                                                            ' i1 takes i2's points 1 and 4, which replaces i1's
                                                            ' 1–4 edge with i2's far edge.
                                                            Polygons(i1).Points(1) = Polygons(i2).Points(1)
                                                            Polygons(i1).Points(4) = Polygons(i2).Points(4)
                                                            ' A closed five-point polygon repeats point 1 as
                                                            ' point 5, so point 5 is updated to match the new
                                                            ' point 1.
                                                            If Polygons(i1).Points.Count = 5 Then
                                                                Polygons(i1).Points(5) = Polygons(i2).Points(1)
                                                            End If
                                                            Polygons(i2).Alive = False
                                                        End If
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next i2

                    End If
                End If
            End If
        Next i1

        ' Removes the strips that were absorbed or dropped as too small.
        Purge()

    End Function
    ''' <summary>
    ''' Splits the given lines where they cross this collection's edges, then keeps each piece whose
    ''' midpoint lies inside none of the polygons. Pieces are judged by their midpoint only, which
    ''' is why the split at crossings comes first. The returned lines are inLins after splitting and
    ''' purging.
    ''' </summary>
    Public Function GetLinesOutside(ByVal inLins As sLines2D) As sLines2D
        Dim I As Integer
        Dim K As Integer
        Dim Lins As sLines2D
        Dim aPt As sPoint2D
        '************************************************
        'will return the lins outside
        '************************************************

        aPt = Nothing

        Lins = GetLines()
        inLins.DevideForLineIntersections(Lins, False)

        For I = 1 To inLins.Count
            For K = 1 To Count()
                aPt = inLins(I).GetMidPoint
                If Polygons(K).CheckPointInside(aPt) Then
                    inLins.Lines(I).Alive = False
                    Exit For
                End If
            Next K
        Next I
        inLins.Purge()

        Return inLins

    End Function
    ''' <summary>
    ''' Performs the same split as GetLinesOutside but keeps the opposite set: every piece starts
    ''' dead and is revived only when its midpoint lies inside some polygon.
    ''' </summary>
    Public Function GetLinesInside(ByVal inLins As sLines2D) As sLines2D
        Dim I As Integer
        Dim K As Integer
        Dim aCount As Integer
        Dim Lins As sLines2D
        Dim aPt As sPoint2D
        '************************************************
        'will return the lins inside
        '************************************************

        aPt = Nothing

        Lins = GetLines()
        inLins.DevideForLineIntersections(Lins, False)

        aCount = inLins.Count
        For I = 1 To aCount
            inLins.Lines(I).Alive = False
        Next I

        For I = 1 To inLins.Count
            For K = 1 To Count()
                aPt = inLins(I).GetMidPoint
                If Polygons(K).CheckPointInside(aPt) Then
                    inLins.Lines(I).Alive = True
                    Exit For
                End If
            Next K
        Next I
        inLins.Purge()

        Return inLins

    End Function
    ''' <summary>
    ''' Marks each line as Hidden when its midpoint lies inside a solid polygon standing more than
    ''' 10 × cApp.Tol.PointMerge above the line's level. Lines are first split at polygon edges
    ''' unless inSplitLines is False. No line is removed.
    ''' </summary>
    Public Function MarkHiddenLines(ByVal inLines As sLines2D,
                                    Optional ByVal inSplitLines As Boolean = True) As sLines2D
        Dim aCount As Integer
        Dim I As Integer
        Dim K As Integer
        Dim L As Integer
        Dim aPt As sPoint2D
        Dim Lins As sLines2D

        aCount = Count()
        L = inLines.Count
        If inSplitLines Then
            Lins = GetLines()
            inLines.DevideForLineIntersections(Lins, False)
        End If

        L = inLines.Count
        aCount = Count()
        For K = 1 To L
            For I = 1 To aCount
                If Not Polygons(I).IsHole Then
                    ' Example: with PointMerge 0.001 the margin is 0.01, so a line at level 2.995
                    ' under a polygon at level 3 stays visible, while a line at level 2.9 can be
                    ' hidden.
                    If Polygons(I).LevelZ - inLines(K).LevelZ > cApp.Tol.PointMerge * 10.0 Then
                        aPt = inLines(K).GetMidPoint
                        If Polygons(I).CheckPointInside(aPt) Then
                            inLines.Lines(K).Hidden = True
                        End If
                    End If
                End If
            Next I
        Next K
        Return inLines
    End Function
    ''' <summary>
    ''' Groups polygons by LevelZ, treating levels equal under cApp.IsEqual as one. Returns one
    ''' collection per distinct level, highest level first, each Tagged with its level as text and
    ''' holding duplicates of its polygons. With no polygons, the result is a length-1 array with
    ''' only the unused slot.
    ''' </summary>
    Public Function SeperateByZOffset() As sPolygons2D()
        '************************************************
        'more than one z offset may be defined as the textproperty
        'ie z0,z1,z2,z3...zN
        'First detects how many offsets there are added
        '************************************************
        Dim aCount As Integer
        Dim ZOff() As Double
        Dim noOffs As Integer
        Dim isNewO As Boolean
        Dim aZO As Double
        Dim I As Integer
        Dim K As Integer
        Dim ZPGs() As sPolygons2D

        aCount = Count()
        noOffs = 0
        ReDim ZOff(noOffs)
        ReDim ZPGs(0)
        'First detect the Z offsets
        If aCount > 0 Then

            For I = 1 To aCount
                isNewO = False

                'What is the z offset of the polygon
                aZO = Polygons(I).LevelZ
                For K = 1 To noOffs
                    If cApp.IsEqual(aZO, ZOff(K)) Then
                        ' isNewO becoming True means this level is already listed, so no new entry
                        ' is added.
                        isNewO = True
                        Exit For
                    End If
                Next K

                If Not isNewO Then  'Then add this offset to the list
                    noOffs = noOffs + 1
                    ReDim Preserve ZOff(noOffs)
                    ZOff(noOffs) = aZO

                End If
            Next I

            'Now add the polygons accordingly
            Array.Sort(ZOff, 1, noOffs)
            ' The ascending sort over slots 1 to noOffs is reversed, so levels first seen as 0, 3,
            ' 1.5 end up ordered 3, 1.5, 0.
            Array.Reverse(ZOff, 1, noOffs)
            ReDim ZPGs(noOffs)
            For K = 1 To noOffs
                ' The tag is the level's default ToString text, which is culture-dependent.
                ZPGs(K).Tag = ZOff(K).ToString

                For I = 1 To aCount
                    If cApp.IsEqual(ZOff(K), Polygons(I).LevelZ) Then
                        ZPGs(K).Add(Polygons(I).Duplicate)
                    End If

                Next I
            Next K

        End If

        Return ZPGs
    End Function
    ''' <summary>
    ''' Compares absolute areas and returns a duplicate of the largest polygon; on ties, the first
    ''' one found wins.
    ''' </summary>
    Public Function GetLargestAreaPolygon() As sPolygon2D
        Dim Idx As Integer
        Dim aPG As sPolygon2D

        Dim aMax As Double
        Dim aCur As Double

        Dim K As Integer
        Dim LP As Integer

        LP = Count()
        ' Idx starts at 1 and aMax at 0, so when every area is zero the first polygon is returned.
        Idx = 1
        For K = 1 To LP
            aCur = Polygons(K).ComputeArea
            aCur = Math.Abs(aCur)
            If aCur > aMax Then
                aMax = aCur
                Idx = K
            End If
        Next K

        If Idx > 0 And Idx <= LP Then Return Polygons(Idx).Duplicate

        ' Reached only when the collection is empty, and returns an uninitialised polygon.
        Return aPG
    End Function
    ''' <summary>
    ''' Compacts the array to the polygons with Alive set, keeping their order, and replaces
    ''' Polygons with the new array. When none are alive, or the collection was already empty, the
    ''' result holds only the unused slot.
    ''' </summary>
    Public Sub Purge()
        Dim K As Integer
        Dim aCount As Integer
        Dim aNewCount As Integer
        Dim dumPGs() As sPolygon2D

        ReDim dumPGs(0)
        aCount = Count()
        If aCount > 0 Then
            ReDim dumPGs(Count)
            aNewCount = 0
            For K = 1 To Count()
                If Polygons(K).Alive Then
                    aNewCount = aNewCount + 1
                    dumPGs(aNewCount) = Polygons(K)
                End If
            Next K

            If aNewCount > 0 Then
                ReDim Preserve dumPGs(aNewCount)
            Else
                ReDim dumPGs(0)
            End If
        End If

        Polygons = dumPGs
        'Just retain the alive polys
    End Sub
    ''' <summary>
    ''' Rotates by the given cosine and sine
    ''' </summary>
    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntities2D.Rotate
        'Rotates and normolas its self for now
        For I As Integer = 1 To Count()
            Polygons(I).Rotate(inCx, inCy)
        Next I
    End Sub
    ''' <summary>
    ''' The angle is divided by cApp.PI180 before Cos and Sin are taken. The resulting pair is
    ''' applied to each polygon, just as the cosine–sine overload does.
    ''' </summary>
    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        Dim inCx As Double
        Dim inCy As Double
        'Rotates and normolas its self for now
        inCx = Math.Cos(inAngle / cApp.PI180)
        inCy = Math.Sin(inAngle / cApp.PI180)

        For I As Integer = 1 To Count()
            Polygons(I).Rotate(inCx, inCy)
        Next I
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        'Moves by dx & dy
        For I As Integer = 1 To Count()
            Polygons(I).Move(inDx, inDy)
        Next I
    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        'Scales by dx & dy
        For I As Integer = 1 To Count()
            Polygons(I).Scale(inDx, inDy)
        Next I
    End Sub
    ''' <summary>
    ''' Only polygons with Alive set are drawn.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics,
                           ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        For I As Integer = 1 To Count()
            If Polygons(I).Alive Then Polygons(I).Draw2D(inPaper, inViewer)
        Next I
    End Function
    Public Sub SetDrawProperties(ByVal inDP As sDrawProperties)
        For i As Integer = 1 To Count()
            Polygons(i).DrawProperties = inDP
        Next i
    End Sub
    ''' <summary>
    ''' Writes an opening node named by XMLTag, a Count line, each live polygon's own node and the
    ''' closing node.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile,
                               ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        Dim aCount As Integer
        '********************************************************
        'This Subroutine Writes The Section To A File
        'XML type of data is Written
        '********************************************************

        If XMLTag = "" Then XMLTag = "Polygons2D"
        aCount = Count()

        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            ' The full Count is written even though dead polygons are skipped below. ReadFromXML
            ' trims to the number of polygons actually read when it meets the end tag.
            .WriteValueLine("Count", aCount, inTabs + 1)
            For M As Integer = 1 To aCount
                If Polygons(M).Alive Then Polygons(M).WriteToXML(inFile, inTabs + 1)
            Next M
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads lines until the end tag or end of file. Count pre-sizes the array, each Polygon2D node
    ''' fills the next slot (growing by 10 when it runs past the size), and the end tag trims the
    ''' array to the number read. If the file ends without an end tag, spare slots may remain.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile,
                                ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim M As Integer
        Dim aCount As Integer

        While Not inFile.EOF
            inFile.ReadNextLine()
            ' Under Option Compare Text these tag matches ignore case.
            Select Case inFile.TagText
                Case "Count"
                    aCount = inFile.ValInteger
                    ReDim Polygons(aCount)

                Case "Polygon2D"
                    M = M + 1
                    ' A Polygon2D node before any Count line, or more nodes than Count announced,
                    ' grows the array by 10 spare slots.
                    If M > aCount Then
                        aCount = aCount + 10
                        ReDim Preserve Polygons(aCount)
                    End If
                    Polygons(M).ReadFromXML(inFile, "/Polygon2D")

                Case inEndTag, "/Polygons2D"
                    ' When fewer polygons arrived than Count announced, the array is cut to M so
                    ' that Count matches what was read.
                    If M >= aCount Then
                        Exit While
                    Else
                        ReDim Preserve Polygons(M)
                        Exit While
                    End If
            End Select
        End While
    End Function

    Public Function Count1() As Integer Implements iGraphicEntities2D.Count
        Return Count()
    End Function
    Public Function Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        ' Goes through the default property, so an out-of-range index yields an uninitialised
        ' polygon rather than an error.
        Return Me(Index)
    End Function
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle
    End Sub
    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        ' Indexes the array directly, unlike the default property, so an index outside the array
        ' throws.
        Polygons(Index).DrawProps = inProps
    End Sub
    ''' <summary>
    ''' Resets every Alive flag, then for each pair whose comparison gives PartailMatch marks the
    ''' earlier polygon dead, so the later one of the pair survives. Purge then removes the dead
    ''' ones.
    ''' </summary>
    Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        Dim aCount As Integer
        Dim I As Integer
        Dim K As Integer
        Dim aMatch As ObjectCompareResults
        'Remove the doubles

        aCount = Count()
        For I = 1 To aCount
            Polygons(I).Alive = True
        Next I

        For I = 1 To aCount
            If Polygons(I).Alive Then
                For K = (I + 1) To aCount
                    If Polygons(K).Alive Then
                        aMatch = Polygons(I).CompareTo(Polygons(K))
                        If aMatch = ObjectCompareResults.PartailMatch Then
                            Polygons(I).Alive = False
                        End If
                    End If
                Next K
            End If
        Next I
        'Purge
        Purge()
    End Function
    ''' <summary>
    ''' All Alive flags are reset to True first, so earlier dead marks are cleared even when nothing
    ''' turns out invalid. Purge runs only when at least one polygon fails IsValid.
    ''' </summary>
    Public Function RemoveInvalid() As FunctionResponse
        Dim I As Integer
        Dim aCount As Integer
        Dim aRmvd As Integer
        aCount = Count()
        aRmvd = 0

        For I = 1 To aCount
            Polygons(I).Alive = True
        Next I

        For I = 1 To aCount
            If Not Polygons(I).IsValid Then
                Polygons(I).Alive = False
                aRmvd = aRmvd + 1
            End If
        Next I

        If aRmvd > 0 Then Purge()
    End Function
    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
    End Function
    ''' <summary>
    ''' Writes only the polygons with Alive set.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        For I As Integer = 1 To Count()
            If Polygons(I).Alive Then
                Polygons(I).WriteToGraphicFile(inGRF)
            End If
        Next I
    End Function
    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
    End Sub
    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        Dim aCount As Integer

        aCount = Count()

        For I As Integer = 1 To aCount
            Polygons(I).DisplayTag = inTag
        Next I
    End Sub
    ''' <summary>
    ''' Bounds are turned into a rectangle and then into a polygon, so all three overloads end in
    ''' the polygon version.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Dim aRect As sRectangle2D
        aRect = inBounds.ToRectangle
        Clip(aRect, inRetain)
    End Sub
    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Dim aCount As Integer
        Dim PGs2 As sPolygons2D
        Dim TPGs2 As sPolygons2D

        ' Setting a structure variable to Nothing gives its default value, an empty collection
        ' that Add can then fill.
        TPGs2 = Nothing
        PGs2 = Nothing
        aCount = Count()

        Select Case inRetain
            Case ClipReturnTypes.All

            Case ClipReturnTypes.None
                ReDim Polygons(0)

            Case ClipReturnTypes.Inside
                For I As Integer = 1 To aCount
                    ' Each polygon is replaced by the parts of it inside inPg. The parts keep the
                    ' source polygon's DispTag and are collected in order.
                    PGs2 = inPg.ClipPolygon(Polygons(I))
                    PGs2.AssignDispTag(Polygons(I).DispTag)
                    TPGs2.Add(PGs2)
                Next I
                Polygons = TPGs2.Polygons

            Case ClipReturnTypes.Outside
                For I As Integer = 1 To aCount
                    ' Outside is done by subtracting inPg from each polygon, with the same tagging
                    ' and collecting as the Inside case.
                    PGs2 = Polygons(I).Subtract(inPg)
                    PGs2.AssignDispTag(Polygons(I).DispTag)
                    TPGs2.Add(PGs2)
                Next I

                Polygons = TPGs2.Polygons
        End Select
    End Sub
    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Dim aPG As sPolygon2D
        aPG = New sPolygon2D(inRect)

        Clip(aPG, inRetain)
    End Sub
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis
        For I As Integer = 1 To Count()
            Polygons(I).FlipAboutAxis(inAxis)
        Next I
    End Sub
    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine
        For I As Integer = 1 To Count()
            Polygons(I).FlipAboutLine(inLine)
        Next I
    End Sub
    ''' <summary>
    ''' Writes through the default property, so an out-of-range index is ignored.
    ''' </summary>
    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        Me(Index) = inVal
    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious
    End Sub

    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

    End Sub
End Structure
