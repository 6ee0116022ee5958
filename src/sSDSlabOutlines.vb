' Holds a list of slab outlines that starts at index 1. It can merge neighbouring outlines that
' share thickness, vertical offset and group into combined outlines. GetMergedOutLinesFromMesh
' groups items by those three properties, passes each group to MergeGroupedItems, and joins the
' merged groups into one result. MergeGroupedItems finds pieces that share an edge, removes the
' shared edges and rebuilds closed boundaries from the edges left. Slot 0 of Items is never used,
' so Count equals the upper bound and loops run from 1. With Option Compare Text, the string and
' tag comparisons here ignore case.
Option Compare Text

Imports CSI.MathUtility
Imports SelteVo.cApp

Public Structure sSDSlabOutlines
    Public IDName As String
    ''' <summary>
    ''' Slot 0 is a placeholder, and the real outlines are stored in slots 1 to Count.
    ''' </summary>
    Public Items() As sSDSlabOutline
    Public XMLTag As String
    ''' <summary>
    ''' ReDim with inCount gives inCount+1 slots, which means inCount usable entries after the
    ''' unused slot 0.
    ''' </summary>
    Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    ''' <summary>
    ''' The upper bound equals the number of entries because slot 0 is skipped, so an unallocated
    ''' array and a one-slot array both give 0.
    ''' </summary>
    Public Function Count() As Integer
        If Not Items Is Nothing Then
            Count = Items.GetUpperBound(0)
        Else
            Count = 0
        End If
    End Function
    ''' <summary>
    ''' Grows the array by one slot on each call and returns the new index, so the first Add to an
    ''' empty structure returns 1.
    ''' </summary>
    Public Function Add(ByVal inPg As sSDSlabOutline) As Integer
        Dim newCount As Integer = Count() + 1
        ReDim Preserve Items(newCount)
        Items(newCount) = inPg
        Return newCount
    End Function
    ''' <summary>
    ''' Index 0 is accepted and reaches the unused slot. Out-of-range reads return the default
    ''' structure, and out-of-range writes are ignored.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sSDSlabOutline
        Get
            If Index >= 0 AndAlso Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal inSlab As sSDSlabOutline)
            If Index >= 0 AndAlso Index <= Count() Then
                Items(Index) = inSlab
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads child outline nodes until the end tag or the end of the file, adding ten slots of
    ''' capacity at a time. For example, the 11th item makes i = 11 and resizes the array to 21.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim i As Integer = 10
        ReDim Items(i)
        i = 0
        Do Until inFile.EOF

            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "SDSlabOutline"
                    i = i + 1
                    If i > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(i + 10)
                    End If
                    ' The item reads its own children up to its closing tag, so this loop
                    ' continues after that outline.
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)

                Case Is = inEndTag
                    ' Trims spare capacity so that Count matches the number of items read.
                    ReDim Preserve Items(i)
                    Exit Do
            End Select
        Loop
        ' Also trims the array when the file ends before the end tag is found.
        ReDim Preserve Items(i)
    End Function

    ''' <summary>
    ''' Each entry is written one indent deeper than the enclosing node, using the child tag that
    ''' ReadFromXML looks for.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)
        Dim i As Integer
        Dim vCount As Integer = Count()

        For i = 1 To vCount
            Items(i).WriteToXML(inFile, inTabs + 1, "SDSlabOutline")
        Next
        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' The bounds are passed by reference so that each outline can widen the same box.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBounds As sBounds2D)
        For i As Integer = 1 To Count()
            Items(i).UpdateBounds(inBounds)
        Next
    End Sub
    ''' <summary>
    ''' Stops at the first outline whose mid-plane contains the point.
    ''' </summary>
    Public Function CheckPointInsideAny(ByVal inPt As sPoint2D) As Boolean
        CheckPointInsideAny = False
        For i As Integer = 1 To Count()
            If Items(i).MidPlane.CheckPointInside(inPt) Then
                CheckPointInsideAny = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Each outline's point list is followed by a "|" separator, including the last one.
    ''' </summary>
    Public ReadOnly Property PointCordList() As String
        Get
            PointCordList = ""
            For i As Integer = 1 To Count()
                PointCordList = PointCordList & Items(i).MidPlane.Points.PointCordList & "|"
            Next
        End Get
    End Property

    ''' <summary>
    ''' Mid-planes are fixed before they are measured, so the stored outlines are also changed.
    ''' </summary>
    Public Sub SortByArea(Optional ByVal isAssending As Boolean = True)
        Dim vCount As Integer = Count()
        Dim areaList(vCount) As Double
        Dim indexList(vCount) As Integer
        Dim tmpItems(vCount) As sSDSlabOutline
        Dim i As Integer
        For i = 1 To vCount
            Items(i).MidPlane.CheckAndFix()
            areaList(i) = Items(i).MidPlane.ComputeArea
            indexList(i) = i
        Next
        ' Sorts only slots 1 to vCount and moves the index list together with the areas. For areas
        ' 5, 2 and 9, the index list becomes 2, 1, 3.
        Array.Sort(areaList, indexList, 1, vCount)
        If isAssending Then
            For i = 1 To vCount
                tmpItems(i) = Items(indexList(i))
            Next
        Else
            ' Descending order fills the array from the end: with indices 2, 1, 3 the result is
            ' items 3, 1, 2.
            For i = 1 To vCount
                tmpItems(vCount - i + 1) = Items(indexList(i))
            Next
        End If
        Items = tmpItems
    End Sub

    ''' <summary>
    ''' Copies only alive outlines into slots 1 to a, keeping their order.
    ''' </summary>
    Public Sub Purge()
        Dim i, a, vCount As Integer
        Dim newItems(0) As sSDSlabOutline
        vCount = Count()
        If vCount > 0 Then
            ReDim newItems(Count())
            For i = 1 To Count()
                If Items(i).Alive Then
                    a = a + 1
                    newItems(a) = Items(i)
                End If
            Next
            If a > 0 Then
                ReDim Preserve newItems(a)
            Else
                ' If no outline survives, the list shrinks to the single unused slot and Count
                ' returns 0.
                ReDim newItems(0)
            End If
        End If
        Items = newItems
    End Sub
    ''' <summary>
    ''' Returns a new collection. With two or fewer outlines, the items are returned without
    ''' grouping or merging.
    ''' </summary>
    Public Function GetMergedOutLinesFromMesh() As sSDSlabOutlines
        Dim i As Integer
        Dim vCount As Integer = Count()
        GetMergedOutLinesFromMesh = New sSDSlabOutlines(0)
        ' The point-merge tolerance is raised to at least 0.01 while the merge runs and is
        ' restored at the end.
        Dim ptMerge As Double = Tol.PointMerge
        If ptMerge < 0.01 Then ptMerge = 0.01
        Tol.SetPointMerge(ptMerge)
        If vCount > 2 Then
            Dim outLineString(vCount) As String
            Dim haveGrouped(vCount) As Boolean
            Dim j As Integer
            For i = 1 To vCount
                If Not haveGrouped(i) Then
                    ' Each outline not yet grouped starts a string of indices. Later outlines with
                    ' equal thickness, offset and group ID are added to it and marked, so each
                    ' outline joins only one group. If outlines 1 and 3 match, string 1 becomes
                    ' "1|3|" and string 3 stays empty.
                    outLineString(i) = i.ToString & "|"
                    haveGrouped(i) = True
                    For j = 1 To vCount
                        If Not i = j And Not haveGrouped(j) Then
                            If IsEqual(Items(i).Thickness, Items(j).Thickness) And IsEqual(Items(i).OffsetZ, Items(j).OffsetZ) And Items(i).GroupID = Items(j).GroupID Then
                                outLineString(i) = outLineString(i) & j.ToString & "|"
                                haveGrouped(j) = True
                            End If
                        End If
                    Next
                End If
            Next
            Dim c As Integer = 0
            Dim m() As sSDSlabOutlines
            ReDim m(vCount)
            For i = 1 To vCount
                If Not outLineString(i) = "" Then
                    Dim strArr() As String
                    strArr = outLineString(i).Split("|".ToCharArray)
                    If Not strArr Is Nothing Then
                        c = c + 1
                        Dim strCount As Integer = strArr.GetUpperBound(0)
                        For j = 0 To strCount
                            ' The trailing separator produces an empty last element, which is
                            ' skipped here.
                            If Not strArr(j) = "" Then
                                Dim k As Integer = CInt(strArr(j))
                                ' m(c) starts with no array, and Add still works because Count
                                ' treats a missing array as zero.
                                m(c).Add(Items(k))
                            End If
                        Next
                    End If
                End If
            Next
            ReDim Preserve m(c)
            For j = 1 To c
                m(j) = m(j).MergeGroupedItems
            Next
            ' Merged groups are copied back in group order, and the array is then trimmed to the
            ' number of outlines actually copied.
            GetMergedOutLinesFromMesh = New sSDSlabOutlines(vCount)
            Dim p As Integer = 0
            For j = 1 To c
                For i = 1 To m(j).Count()
                    p = p + 1
                    GetMergedOutLinesFromMesh.Items(p) = m(j).Items(i)
                Next
            Next
            ReDim Preserve GetMergedOutLinesFromMesh.Items(p)
        Else
            GetMergedOutLinesFromMesh.Items = Items
        End If
        Tol.ReSetPointMerge()
    End Function
    ''' <summary>
    ''' Every rebuilt outline takes the properties of Items(1), so the items are expected to share
    ''' them.
    ''' </summary>
    Public Function MergeGroupedItems() As sSDSlabOutlines
        Dim vCount As Integer = Count()
        Dim lineCount As Integer
        Dim allLines As sLines2D
        MergeGroupedItems = New sSDSlabOutlines()
        Dim allPolys As New sPolygons2D(vCount)
        Dim i As Integer
        Dim allPoints As sPoints2D
        For i = 1 To vCount
            allPolys.Polygons(i) = Items(i).MidPlane
            ' Alive is used as a flag meaning the piece touches another piece, and every piece
            ' starts unset.
            allPolys.Polygons(i).Alive = False
            allPolys.Polygons(i).CheckAndFix()
        Next
        ' Edges from all pieces are split where they cross, so an edge shared by two pieces
        ' appears as two identical segments.
        allLines = allPolys.GetLines
        allLines.DevideForSelfIntersections(False)
        lineCount = allLines.Count
        allPoints = New sPoints2D(lineCount)
        ' Each segment is stored as its midpoint, with its length kept in W for matching.
        For i = 1 To lineCount
            allPoints.Points(i) = allLines.Lines(i).GetMidPoint
            allPoints.Points(i).W = allLines.Lines(i).Length
        Next
        For i = 1 To vCount
            Dim pg As sPolygon2D
            pg = allPolys(i)
            ' Only pieces with at most five points are tested. Larger pieces stay unmarked and are
            ' kept unchanged.
            If pg.Points.Count <= 5 Then  '<-- Do not take rectangles
                Dim chkLines As sLines2D = allPolys.Polygons(i).GetLines
                Dim chkCount As Integer = chkLines.Count
                Dim hasMatchingLine As Boolean = False
                For k As Integer = 1 To chkCount
                    Dim lng As Double = chkLines.Lines(k).Length
                    Dim matchCount As Integer = 0
                    For j As Integer = 1 To lineCount
                        ' Example: take two squares of side 10 placed side by side. The left
                        ' square's right edge matches its own copy and also the neighbour's left
                        ' edge at the same midpoint, so the count reaches 2.
                        If IsEqual(lng, allPoints.Points(j).W) Then
                            If allPoints.Points(j).CheckOnPoint(chkLines.Lines(k).GetMidPoint) Then
                                ' The piece's own edge is also in the pool, so a neighbour needs a second match.
                                matchCount = matchCount + 1
                                If matchCount > 1 Then
                                    hasMatchingLine = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If hasMatchingLine Then Exit For
                Next
                If hasMatchingLine Then allPolys.Polygons(i).Alive = True
            End If
        Next

        ' Pieces that touch no neighbour are kept as they are.
        For i = 1 To vCount
            If Not allPolys.Polygons(i).IsAlive Then
                MergeGroupedItems.Add(Items(i))
            End If
        Next
        ' After this, only the touching pieces remain for merging.
        allPolys.Purge()
        vCount = allPolys.Count
        If vCount > 0 Then
            allLines = allPolys.GetLines
            allLines.DevideForSelfIntersections(False)
            lineCount = allLines.Count

            Dim j As Integer
            ' LevelZ is reused to hold each segment's length, so pairs of equal length can be
            ' compared.
            For i = 1 To lineCount
                allLines.Lines(i).LevelZ = allLines.Lines(i).Length
            Next
            Dim pg As sPolygon2D
            For i = 1 To lineCount
                If allLines.Lines(i).IsAlive Then
                    For j = 1 To lineCount
                        If (Not i = j) And (allLines.Lines(j).IsAlive) Then
                            If IsEqual(allLines.Lines(i).LevelZ, allLines.Lines(j).LevelZ) Then
                                ' Two segments of equal length whose midpoints coincide form a
                                ' shared inner edge, so both are removed and the outer boundary is
                                ' left.
                                If allLines.Lines(i).GetMidPoint.CheckOnPoint(allLines.Lines(j).GetMidPoint) Then
                                    allLines.Lines(i).Alive = False
                                    allLines.Lines(j).Alive = False
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            allLines.Purge()

            'removing polygon areas
            For i = 1 To allPolys.Count
                pg = allPolys(i)
                Dim chkPoly As sPolygon2D = pg.Duplicate
                ' The copy is shrunk by 2 so that boundary edges fall outside it. Only segments
                ' whose midpoint lies inside a piece are dropped.
                chkPoly.Expand(-2)
                For j = 1 To allLines.Count
                    If chkPoly.CheckPointInside(allLines.Lines(j).GetMidPoint) Then
                        allLines.Lines(j).Alive = False
                    End If
                Next
            Next
            allLines.Purge()
            ' Rebuilds closed outlines from the remaining boundary segments, with 1000 passed as
            ' the argument.
            allPolys = allLines.GetClosedPathsNov2008(1000)
            vCount = allPolys.Count
            For i = 1 To vCount
                Dim nSlab As New sSDSlabOutline
                ' Each new outline copies its properties from the first item, which the grouping
                ' made equal to the others in thickness, offset and group ID.
                nSlab.GroupID = Items(1).GroupID
                nSlab.MatProps = Items(1).MatProps
                nSlab.OffsetZ = Items(1).OffsetZ
                nSlab.SectionID = Items(1).SectionID
                nSlab.SectionType = Items(1).SectionType
                nSlab.Thickness = Items(1).Thickness
                nSlab.MidPlane = allPolys.Polygons(i).Duplicate
                nSlab.MidPlane.CheckAndFix()
                MergeGroupedItems.Add(nSlab)
            Next
        End If

    End Function
End Structure
