' Holds a group of wall panels on one story and builds its plan drawing. Wall centrelines at the
' group's ZOffset are chained into polylines and offset by each segment's thickness into outlines.
' Those outlines are then patched wherever a centreline ends on an interior vertex of itself or of
' another centreline. GeneratePlanView runs this pipeline and overlays whatever Columns holds,
' which FindAndAddColumns fills, so columns appear only after that call. Option Compare Text makes
' every string comparison here case-insensitive, including ID and Tag checks.
Option Compare Text

Public Structure sEDWallGroup
    Implements IComparable

    Public IDName As String
    Public Caption As String
    Public StoryID As Integer
    ''' <summary>
    ''' Indexed from 1, as every loop here runs 1 To Count; GenerateOutlinePolylines reads wall
    ''' objects through it and CompareTo compares it panel by panel.
    ''' </summary>
    Public Panels As sEDWallPanels
    ''' <summary>
    ''' Filled by FindAndAddColumns with copies of candidate columns whose centres lie on a panel
    ''' centreline; GeneratePlanView draws whatever it holds.
    ''' </summary>
    Public Columns As sSDRCColumns
    ''' <summary>
    ''' Only wall objects whose own ZOffset equals this value exactly (a Double equality test with
    ''' no tolerance) contribute centrelines to the plan outlines.
    ''' </summary>
    Public ZOffset As Double
    Public MasterID As String
    Public IsMaster As Boolean
    ''' <summary>
    ''' Comma-separated IDs; GetSimilarDetObjIDs drops blank entries and this group's own IDName
    ''' when reading it.
    ''' </summary>
    Public SimilarList As String

    ''' <summary>
    ''' Only the story and offset are set; Panels, Columns and the string fields keep their default
    ''' values until the caller assigns them.
    ''' </summary>
    Public Sub New(ByVal inStoryID As Integer, ByVal inZOffset As Double)
        StoryID = inStoryID
        ZOffset = inZOffset
    End Sub

    Public Function GetMatProps() As sMatPropRC
        Dim i, j As Integer
        Dim wp As sEDWallPanel

        j = Panels.Count
        If j > 1 Then
            wp = Panels(1)
            i = wp.WallObjects.Count

            If i > 0 Then
            End If
        End If

        GetMatProps = New sMatPropRC(0.0)

    End Function

    ''' <summary>
    ''' Returns the similar IDs other than this group's own, either packed from index 0 or starting
    ''' at index 1 with slot 0 left empty, depending on inZeroBased.
    ''' </summary>
    Public Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean) As String()
        Dim tIDs(), tIDsSimi() As String
        Dim j, k, l, s As Integer

        If SimilarList <> "" Then
            tIDs = SimilarList.Split(",".ToCharArray)
            If tIDs Is Nothing = False Then
                k = tIDs.GetUpperBound(0)
                If inZeroBased = True Then
                    l = 0
                Else
                    l = -1
                End If
                ' l shifts the layout: zero-based sizes the array 0..k with the first copy written
                ' at 0, one-based sizes it 0..k+1 with the first copy written at 1.
                ReDim tIDsSimi(k - l)
                s = -1 - l
                For j = 0 To k
                    ' Blank entries from doubled commas are skipped, and the self-check is
                    ' case-insensitive, so "w2" is dropped when IDName is "W2".
                    If tIDs(j) <> "" AndAlso tIDs(j) <> IDName Then
                        s = s + 1
                        tIDsSimi(s) = tIDs(j)
                    End If
                Next j
                ' Example: "W1,W2,,W3" with IDName "W2", zero-based, gives k=3 and keeps W1 at 0
                ' and W3 at 1, trimmed to {W1, W3}; one-based gives {Nothing, W1, W3}. If nothing
                ' is kept, zero-based trims to an empty array and one-based to one Nothing entry.
                ReDim Preserve tIDsSimi(s)
                Return tIDsSimi
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Tests each candidate column centre against each panel centreline within inTol, copying
    ''' matches into Columns from index 1 upward.
    ''' </summary>
    Public Sub FindAndAddColumns(ByVal inCols As sSDRCColumns, ByVal inTol As Double)
        Dim ic, ip, j, jj, jc As Integer
        Dim c As sSDRCColumn
        Dim cp As sPoint2D
        Dim ws As sLine2D
        Dim wp As sEDWallPanel

        jc = inCols.Count
        ' Columns is rebuilt from scratch: it is sized for every candidate and panel pair, then
        ' trimmed to the matches.
        ReDim Columns.Items(jc * Panels.Count)
        jj = 0
        For ic = 1 To jc
            c = inCols(ic)
            cp = c.Center
            ip = Panels.Count
            For j = 1 To ip
                wp = Panels(j)
                ws = wp.CLine
                ' A column whose centre lies on two panel centrelines, such as at a corner where
                ' they meet, is added once for each of those panels.
                If ws.IsPointOnLine(cp, inTol) Then
                    jj = jj + 1
                    Columns(jj) = inCols(ic).Duplicate
                End If
            Next j
        Next ic
        ' Trims to the match count; with no match jj is 0 and only slot 0, which the loop never
        ' writes, remains.
        ReDim Preserve Columns.Items(jj)

    End Sub

#Region "View Generation Functions"
    ''' <summary>
    ''' Builds view "A": wall fill areas, then column areas, then outline polylines tagged WallOL,
    ''' with the column overlap handled differently when fine detailing is on.
    ''' </summary>
    Public Function GeneratePlanView() As sView2D
        Dim outlines As sLines2D
        Dim outpolys As sPolygons2D
        Dim ip, jc As Integer
        Dim colpolys As sPolygons2D
        Dim collines, collines2 As sLines2D
        Dim pls As sPolyLines2D
        Dim ls As sLines2D

        GeneratePlanView = New sView2D("A")

        'First store the areas
        outpolys = GetCombinedPolygonsInPlan(0.0)
        outpolys.AssignDispTag(RCDetViewItems.WallFill.ToString)
        GeneratePlanView.Areas.Add(outpolys)
        ' Computed by a separate GenerateOutlinePolylines call with the same inputs as outpolys
        ' above, so lines and fill describe the same outline.
        outlines = GetCombinedOutlinesInPlan(0.0)

        'Add the area on the top of the columns at top extension
        colpolys = Columns.GetPolygonsInPlan()
        jc = colpolys.Count
        If jc > 0 Then
            collines = colpolys.GetLines
            colpolys.AssignDispTag(RCDetViewItems.WallFill.ToString)
            GeneratePlanView.Areas.Add(colpolys)
            If cAppDet.Detailer.UseFineDetailing() = True Then
                'Remove parts of the wall lines that lie inside the column areas and add 
                'the column outlines
                collines2 = outlines.Duplicate
                outlines.DevideForLineIntersections(collines, False)
                collines.DevideForLineIntersections(collines2, False)
                ' Column edges lying inside the wall fill and wall lines lying inside column areas
                ' are discarded, and the remaining pieces are chained together into one set of
                ' polylines.
                collines = outpolys.GetLinesOutside(collines)
                outlines = colpolys.GetLinesOutside(outlines)
                ls = New sLines2D(0)
                ls.Add(collines)
                ls.Add(outlines)
                pls = ls.GetPolylinePaths(False, False, False)
                pls.AssignDispTag(RCDetViewItems.WallOL.ToString)
                GeneratePlanView.Plines.Add(pls)
            Else
                ' Without fine detailing the column outlines are drawn as plain lines on top of
                ' the unbroken wall outline polylines.
                collines.AssignDispTag(RCDetViewItems.WallOL.ToString)
                GeneratePlanView.Lines.Add(collines)
                pls = outlines.GetPolylinePaths(False, False, False)
                pls.AssignDispTag(RCDetViewItems.WallOL.ToString)
                GeneratePlanView.Plines.Add(pls)
            End If
        Else
            pls = outlines.GetPolylinePaths(False, False, False)
            pls.AssignDispTag(RCDetViewItems.WallOL.ToString)
            GeneratePlanView.Plines.Add(pls)
        End If

        ' Runs once, after every area, line and polyline has been added.
        GeneratePlanView.FinalizeView()
    End Function

    ''' <summary>
    ''' Breaks the combined outline polylines into individual line segments.
    ''' </summary>
    Public Function GetCombinedOutlinesInPlan(ByVal inZOffset As Double) As sLines2D
        Dim outOLs As sPolyLines2D

        outOLs = GenerateOutlinePolylines(inZOffset)
        GetCombinedOutlinesInPlan = outOLs.GetLines

    End Function

    ''' <summary>
    ''' Produces one polygon per outline polyline by copying its points; with no polylines the
    ''' result is an empty collection.
    ''' </summary>
    Public Function GetCombinedPolygonsInPlan(ByVal inZOffset As Double) As sPolygons2D
        Dim jc, j As Integer
        Dim outOLs As sPolyLines2D

        outOLs = GenerateOutlinePolylines(inZOffset)
        jc = outOLs.Count
        GetCombinedPolygonsInPlan = New sPolygons2D(jc)
        For j = 1 To jc
            GetCombinedPolygonsInPlan.Polygons(j).Points = outOLs(j).Points
        Next j

    End Function

    ''' <summary>
    ''' Collects centrelines, chains them into paths, offsets each path by its per-segment
    ''' thickness, and hands both the paths and the outlines to CombineOutlines.
    ''' </summary>
    Private Function GenerateOutlinePolylines(ByVal inZOffset As Double) As sPolyLines2D
        Dim ip, pp As Integer
        Dim jc, jj As Integer
        Dim ls As sLines2D
        Dim linerange() As Double
        Dim OutOLs, tempOLs As sPolyLines2D
        Dim j, js, tjc As Integer
        Dim tlw As Double
        Dim tcp, tpp As sPoint2D
        Dim tpl As sPolyLine2D
        Dim wp As sEDWallPanel

        ip = Panels.Count
        ' Sized for every wall object in the group and trimmed to jj after the ZOffset filter.
        ls = New sLines2D(Panels.WallObjectCount)
        jj = 0
        For i As Integer = 1 To ip
            pp = Panels(i).WallObjects.Count
            For j = 1 To pp
                If Panels(i).WallObjects(j).ZOffset = ZOffset Then
                    jj = jj + 1
                    ' Thickness is stored as text in the line's Tag; the loop below parses
                    ' per-segment thickness back from the polyline point tags.
                    ls(jj) = Panels(i).WallObjects(j).CLine
                    ls.Lines(jj).Tag = Panels(i).WallObjects(j).Thickness.ToString
                End If
            Next j
        Next i

        ReDim Preserve ls.Lines(jj)

        OutOLs = ls.GetPolylinePaths(True, True, True)
        pp = OutOLs.Count
        ' GetConnectedPlines is only applied when there are two or more paths.
        If pp > 1 Then OutOLs = OutOLs.GetConnectedPlines()

        'Now find the thickness at the points 
        pp = OutOLs.Count
        tempOLs = New sPolyLines2D(pp)
        For i As Integer = 1 To pp
            tpl = OutOLs(i)
            ' A path with P points has P-1 segments; linerange(j) is the thickness of segment j,
            ' read from the tag of its end point j+1, and slot 0 stays 0.
            tjc = tpl.Points.Count - 1
            ReDim linerange(tjc)
            For j = 1 To tjc
                tcp = OutOLs(i).Points(j + 1)
                If tcp.Tag <> "" Then
                    linerange(j) = Double.Parse(OutOLs(i).Points(j + 1).Tag)
                Else
                    ' An untagged point reuses the previous segment's thickness. For point tags
                    ' "", "200", "", "150" this gives 200, 200, 150; an untagged point 2 would
                    ' give 0 from slot 0.
                    linerange(j) = linerange(j - 1)
                End If

                If j = 1 Then
                    OutOLs.PLines(i).Tag = linerange(j).ToString
                Else
                    ' The path Tag lists the thicknesses joined by "|", for example "200|200|150".
                    OutOLs.PLines(i).Tag = OutOLs.PLines(i).Tag + "|" + linerange(j).ToString
                End If
            Next j
            ' Stored at the same index as its path, keeping OutOLs and tempOLs parallel, which
            ' CombineOutlines relies on.
            tempOLs(i) = OutOLs(i).GetDoubleOffsetPLine(linerange)
        Next i

        'Combine the curves at the joints
        Return CombineOutlines(OutOLs, tempOLs)

    End Function

    ''' <summary>
    ''' inPLs are centreline paths and inOLs their outlines at matching indices. Three passes
    ''' follow: joints where a path ends on its own interior vertex, joints where it ends on another
    ''' path's interior vertex, and finally DummyLineID entries; inOLs is changed in place and
    ''' returned.
    ''' </summary>
    Private Function CombineOutlines(ByVal inPLs As sPolyLines2D, ByVal inOLs As sPolyLines2D) As sPolyLines2D
        Dim k, l, m, n, o, p, q, s, t, u, ip As Integer
        Dim pt, ipt As sPoint2D
        Dim ol As sPolyLine2D

        ip = inPLs.Count

        'First modify the self outline
        For i As Integer = 1 To ip
            ol = inPLs(i)
            k = ol.Points.Count
            ol = inPLs(i)
            pt = ol.Points(1)
            ol = inPLs(i)
            ipt = ol.Points(k)
            ' Only interior vertices 2..k-1 are tested; the start point is checked first, so a
            ' vertex matching it never reaches the end-point check.
            For j As Integer = 2 To k - 1
                ol = inPLs(i)
                If pt.CheckOnPoint(ol.Points(j)) = True Then
                    ModifySelfOutlineFor1ToKJoint(i, j, inPLs, inOLs)
                Else
                    ol = inPLs(i)
                    If ipt.CheckOnPoint(ol.Points(j)) = True Then
                        ModifySelfOutlineForNToKJoint(i, j, inPLs, inOLs)
                    End If
                End If
            Next j
        Next i

        'Now ge tthe intersection points, this is only for the 1 to K joints
        For i As Integer = 1 To ip
            ol = inPLs(i)
            s = ol.Points.Count
            ol = inPLs(i)
            pt = ol.Points(1)
            ol = inPLs(i)
            ipt = ol.Points(s)
            ' Every ordered pair i, j with i <> j is tried, so two paths ending on each other are
            ' handled once from each side.
            For j As Integer = 1 To ip
                If i <> j Then
                    ol = inPLs(j)
                    k = ol.Points.Count
                    For l = 2 To k - 1
                        ol = inPLs(j)
                        If pt.CheckOnPoint(ol.Points(l)) = True Then
                            ModifyOutlineJForPLI1ToKJoint(j, i, l, inPLs, inOLs)
                        Else
                            ol = inPLs(j)
                            If ipt.CheckOnPoint(ol.Points(l)) = True Then
                                ModifyOutlineJForPLINToKJoint(j, i, l, inPLs, inOLs)
                            End If
                        End If
                    Next l
                End If
            Next j
        Next i

        'Now add the midsegment points to the outline for each PLine
        For i As Integer = 1 To ip
            ol = inPLs(i)
            q = ol.Points.Count
            ol = inOLs(i)
            p = ol.Points.Count

            ' For each outline vertex that coincides with a centreline vertex, the indices of the
            ' two outline segments meeting there are appended; vertex 4 adds 3 and 4.
            For j As Integer = 1 To p
                ol = inOLs(i)
                ipt = ol.Points(j)
                For k = 1 To q
                    ol = inPLs(i)
                    If ipt.CheckOnPoint(ol.Points(k)) Then
                        ' Relies on DummyLineID already being an array; its current upper bound is
                        ' where the appends start.
                        l = inOLs(i).DummyLineID.GetUpperBound(0)
                        ReDim Preserve inOLs.PLines(i).DummyLineID(l + 2)
                        inOLs.PLines(i).DummyLineID(l + 1) = j - 1
                        inOLs.PLines(i).DummyLineID(l + 2) = j
                    End If
                Next k
            Next j
        Next

        Return inOLs

    End Function

    ''' <summary>
    ''' Handles a path whose start lies on its own interior vertex inK. Rays from the first outline
    ''' segment and from the reversed second-to-last segment are cut against the outline's own
    ''' middle segments, and the joint point is spliced in between the two hits.
    ''' </summary>
    Private Function ModifySelfOutlineFor1ToKJoint(ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim ns, ls1, ls2, ls3 As sLine2D
        Dim pt, npt, kpt As sPoint2D
        Dim n, lid1, lid2, lc As Integer
        Dim pl, tol As sPolyLine2D
        Dim fr As New FunctionResponse

        pl = inPls(inI)
        tol = inOLs(inI)
        n = tol.Points.Count
        ns = New sLine2D(tol.Points(n - 1), tol.Points(n))
        ls1 = New sLine2D(tol.Points(1), tol.Points(2))
        ls2 = New sLine2D(tol.Points(n - 1), tol.Points(n - 2))
        ls3 = New sLine2D
        Dim intpts(0) As sPoint2D

        For i As Integer = 3 To n - 4
            ls3.Pt1 = tol.Points(i)
            ls3.Pt2 = tol.Points(i + 1)
            If mVectors.SegmentIntersection2D(ns, ls3, intpts) = LineLineChecks.Intersect Then
                pt = intpts(1)
                pt.Tag = "Valid"
            End If
        Next i

        ' Searching only segments 3..n-4 keeps the end segments and their neighbours out of the
        ' result; with n=12 this is segments 3 to 8.
        npt = FindNearestIntersectionPointWithPline(ls1, tol, 3, n - 4)
        pt = FindNearestIntersectionPointWithPline(ls2, tol, 3, n - 4)

        ' An empty Tag means no intersection was found, and the outline is left unchanged.
        If npt.Tag = "" Or pt.Tag = "" Then
            Exit Function
        End If

        kpt = pl.Points(inK)
        ' The Tag of each returned point holds the index of the outline segment it was found on.
        lid1 = Integer.Parse(npt.Tag)
        lid2 = Integer.Parse(pt.Tag)

        lc = inI
        ' The gap between the two hit segments picks how many existing points are replaced: lid1=5
        ' with lid2=6 is Case 1, lid2=7 is Case 2, lid2=9 falls to Else. Positions are always
        ' taken from lid1.
        Select Case Math.Abs(lid2 - lid1)
            Case Is = 1
                'Modify the first point
                inOLs.PLines(lc).Points(lid1 + 1) = npt
                inOLs.PLines(lc).Points.InsertPoint(kpt, lid1 + 1)
                inOLs.PLines(lc).Points.InsertPoint(pt, lid1 + 2)
            Case Is = 2
                'Modify the first point
                inOLs.PLines(lc).Points(lid1 + 1) = npt
                inOLs.PLines(lc).Points(lid1 + 2) = kpt
                inOLs.PLines(lc).Points.InsertPoint(pt, lid1 + 2)
            Case Else
                inOLs.PLines(lc).Points.InsertPoint(npt, lid1)
                inOLs.PLines(lc).Points.InsertPoint(kpt, lid1 + 1)
                inOLs.PLines(lc).Points.InsertPoint(pt, lid1 + 2)
        End Select
        ' Count is read again because of the insertions; then the outline's first point moves to
        ' npt and its last two become pt and the joint, so its ends close on the joint.
        n = inOLs.PLines(lc).Points.Count
        inOLs.PLines(lc).Points(1) = npt
        inOLs.PLines(lc).Points(n - 1) = pt
        inOLs.PLines(lc).Points(n) = kpt

    End Function

    ''' <summary>
    ''' Handles a path whose end lies on its own interior vertex inK: it locates the outline segment
    ''' holding that vertex, casts its neighbouring segments, and splices npt, the joint point and
    ''' pt around it.
    ''' </summary>
    Private Function ModifySelfOutlineForNToKJoint(ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim ns, ls1, ls2, ls3 As sLine2D
        Dim pt, npt, mpt As sPoint2D
        Dim lid, n, lid3, lid4, lc As Integer
        Dim pl, tol As sPolyLine2D
        Dim fr As New FunctionResponse
        Dim intpts(0) As sPoint2D

        pl = inPls(inI)
        tol = inOLs(inI)
        n = tol.Points.Count

        'Find the point in the outline
        mpt = pl.Points(inK)
        lid = tol.GetLineIDContainingPoint(mpt)
        ' ls1 needs point lid-1 and ls2 needs point lid+2, so lid must lie in 2..n-2; with n=10
        ' that is 2 to 8.
        If lid < 2 Or lid > n - 2 Then
            Exit Function
        End If
        ns = New sLine2D(tol.Points(lid), tol.Points(lid + 1))
        ls1 = New sLine2D(tol.Points(lid), tol.Points(lid - 1))
        ls2 = New sLine2D(tol.Points(lid + 1), tol.Points(lid + 2))
        ls3 = New sLine2D

        For i As Integer = 1 To n - 1
            If i <> lid And i <> lid - 1 And i <> lid + 1 Then
                ls3.Pt1 = tol.Points(i)
                ls3.Pt2 = tol.Points(i + 1)
                If mVectors.SegmentIntersection2D(ns, ls3, intpts) = LineLineChecks.Intersect Then
                    pt = intpts(1)
                    pt.Tag = "Valid"
                End If
            End If
        Next i

        ' Segments lid-2 through lid+2 are skipped so the rays cannot hit the segments next to the
        ' joint; with lid=6, segments 4 to 8 are ignored.
        npt = FindNearestIntersectionPointWithPline(ls2, tol, 1, n - 1, lid - 2, lid + 2)
        pt = FindNearestIntersectionPointWithPline(ls1, tol, 1, n - 1, lid - 2, lid + 2)

        If npt.Tag = "" Or pt.Tag = "" Then
            Exit Function
        End If
        lid3 = Integer.Parse(npt.Tag)
        lid4 = Integer.Parse(pt.Tag)

        lc = inI
        Select Case Math.Abs(lid4 - lid3)
            Case Is = 1
                'Modify the first point
                inOLs.PLines(lc).Points(lid3 + 1) = npt
                inOLs.PLines(lc).Points.InsertPoint(mpt, lid3 + 1)
                inOLs.PLines(lc).Points.InsertPoint(pt, lid3 + 2)
            Case Is = 2
                'Modify the first point
                inOLs.PLines(lc).Points(lid3 + 1) = npt
                inOLs.PLines(lc).Points(lid3 + 2) = mpt
                inOLs.PLines(lc).Points.InsertPoint(pt, lid3 + 2)
            Case Else
                inOLs.PLines(lc).Points.InsertPoint(npt, lid3)
                inOLs.PLines(lc).Points.InsertPoint(mpt, lid3 + 1)
                inOLs.PLines(lc).Points.InsertPoint(pt, lid3 + 2)
        End Select
        ' Re-located because the insertions above shifted indices; pt, the joint point and npt are
        ' then placed around it.
        lid = inOLs(inI).GetLineIDContainingPoint(mpt)
        inOLs.PLines(lc).Points(lid) = pt

        inOLs.PLines(lc).Points.InsertPoint(mpt, lid)
        inOLs.PLines(lc).Points(lid + 2) = npt


    End Function

    ''' <summary>
    ''' Start of path inI lies on interior vertex inK of path inJ: rays from outline i's end
    ''' segments are cut against every segment of outline j, the joint is spliced into outline j,
    ''' and outline i's ends are moved onto the hits.
    ''' </summary>
    Private Function ModifyOutlineJForPLI1ToKJoint(ByVal inJ As Integer, ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim ns, ls1, ls2, ls3 As sLine2D
        Dim pt, nptc, npt As sPoint2D
        Dim n, lidc, lid1, lid2, lp, lc As Integer
        Dim pl, tol, jol As sPolyLine2D
        Dim fr As New FunctionResponse

        pl = inPls(inI)
        jol = inOLs(inJ)
        n = jol.Points.Count

        tol = inOLs(inI)
        lc = tol.Points.Count
        ns = New sLine2D(tol.Points(lc - 1), tol.Points(lc))
        ls1 = New sLine2D(tol.Points(1), tol.Points(2))
        ls2 = New sLine2D(tol.Points(lc - 1), tol.Points(lc - 2))
        ls3 = New sLine2D
        Dim intpts(0) As sPoint2D

        For i As Integer = 1 To n - 1
            ls3.Pt1 = jol.Points(i)
            ls3.Pt2 = jol.Points(i + 1)
            If mVectors.SegmentIntersection2D(ns, ls3, intpts) = LineLineChecks.Intersect Then
                nptc = intpts(1)
                nptc.Tag = "Valid"
            End If
        Next i

        npt = FindNearestIntersectionPointWithPline(ls1, jol, 1, n - 1)
        pt = FindNearestIntersectionPointWithPline(ls2, jol, 1, n - 1)

        If npt.Tag = "" Or pt.Tag = "" Then
            Exit Function
        End If
        pl = inPls(inJ)
        ' The joint used for splicing is vertex inK of centreline j.
        nptc = pl.Points(inK)
        lid1 = Integer.Parse(npt.Tag)
        lid2 = Integer.Parse(pt.Tag)

        lp = inJ
        Select Case Math.Abs(lid2 - lid1)
            Case Is = 1
                'Modify the first point
                inOLs.PLines(lp).Points(lid1 + 1) = npt
                inOLs.PLines(lp).Points.InsertPoint(nptc, lid1 + 1)
                inOLs.PLines(lp).Points.InsertPoint(pt, lid1 + 2)
            Case Is = 2
                'Modify the first point
                inOLs.PLines(lp).Points(lid1 + 1) = npt
                inOLs.PLines(lp).Points(lid1 + 2) = nptc
                inOLs.PLines(lp).Points.InsertPoint(pt, lid1 + 2)
            Case Else
                inOLs.PLines(lp).Points.InsertPoint(npt, lid1)
                inOLs.PLines(lp).Points.InsertPoint(nptc, lid1 + 1)
                inOLs.PLines(lp).Points.InsertPoint(pt, lid1 + 2)
        End Select

        lp = inI
        ' Outline i's ends are then trimmed as in the self case: first point npt, last two pt and
        ' the joint.
        n = inOLs.PLines(lp).Points.Count
        inOLs.PLines(lp).Points(1) = npt
        inOLs.PLines(lp).Points(n - 1) = pt
        inOLs.PLines(lp).Points(n) = nptc

    End Function

    ''' <summary>
    ''' End of path inI lies on interior vertex inK of path inJ; both the segment holding the joint
    ''' and its neighbours come from outline i, while the hits and insertions land on outline j.
    ''' </summary>
    Private Function ModifyOutlineJForPLINToKJoint(ByVal inJ As Integer, ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim ns, ls1, ls2, ls3 As sLine2D
        Dim pt, npt, mpt As sPoint2D
        Dim n, lidm, lid1, lid2, lp, lc As Integer
        Dim pl, tol, jol As sPolyLine2D
        Dim fr As New FunctionResponse
        Dim intpts(0) As sPoint2D

        pl = inPls(inI)
        jol = inOLs(inJ)
        n = jol.Points.Count

        tol = inOLs(inI)
        lc = tol.Points.Count

        pl = inPls(inJ)
        mpt = pl.Points(inK)
        ' Located on outline i, with the same 2..lc-2 range check as the self case.
        lidm = tol.GetLineIDContainingPoint(mpt)
        If lidm < 2 Or lidm > lc - 2 Then
            Exit Function
        End If
        ns = New sLine2D(tol.Points(lidm), tol.Points(lidm + 1))
        ls1 = New sLine2D(tol.Points(lidm), tol.Points(lidm - 1))
        ls2 = New sLine2D(tol.Points(lidm + 1), tol.Points(lidm + 2))
        ls3 = New sLine2D

        For i As Integer = 1 To n - 1
            ls3.Pt1 = jol.Points(i)
            ls3.Pt2 = jol.Points(i + 1)
            If mVectors.SegmentIntersection2D(ns, ls3, intpts) = LineLineChecks.Intersect Then
                npt = intpts(1)
                npt.Tag = "Valid"
            End If
        Next i

        ' Here pt comes from ls2 and npt from ls1, so pt anchors the splice into outline j at
        ' lid1.
        pt = FindNearestIntersectionPointWithPline(ls2, jol, 1, n - 1)
        npt = FindNearestIntersectionPointWithPline(ls1, jol, 1, n - 1)

        If pt.Tag = "" Or npt.Tag = "" Then
            Exit Function
        End If
        lid1 = Integer.Parse(pt.Tag)
        lid2 = Integer.Parse(npt.Tag)

        lp = inJ
        Select Case Math.Abs(lid2 - lid1)
            Case Is = 1
                'Modify the first point
                inOLs.PLines(lp).Points(lid1 + 1) = pt
                inOLs.PLines(lp).Points.InsertPoint(mpt, lid1 + 1)
                inOLs.PLines(lp).Points.InsertPoint(npt, lid1 + 2)
            Case Is = 2
                'Modify the first point
                inOLs.PLines(lp).Points(lid1 + 1) = pt
                inOLs.PLines(lp).Points(lid1 + 2) = mpt
                inOLs.PLines(lp).Points.InsertPoint(npt, lid1 + 2)
            Case Else
                inOLs.PLines(lp).Points.InsertPoint(pt, lid1)
                inOLs.PLines(lp).Points.InsertPoint(mpt, lid1 + 1)
                inOLs.PLines(lp).Points.InsertPoint(npt, lid1 + 2)
        End Select

        lp = inI
        tol = inOLs(inI)
        ' Outline i is re-read before the joint is located again and pt, the joint and npt are
        ' placed around it.
        lidm = tol.GetLineIDContainingPoint(mpt)
        inOLs.PLines(lp).Points(lidm) = npt
        inOLs.PLines(lp).Points.InsertPoint(mpt, lidm)
        inOLs.PLines(lp).Points(lidm + 2) = pt

    End Function

    ''' <summary>
    ''' Returns the hit on segments inK1..inK2 (segment k runs from point k to k+1) nearest to
    ''' inLine.Pt2, with the segment index in Tag; segment crossings win over ray crossings.
    ''' </summary>
    Private Function FindNearestIntersectionPointWithPline(ByVal inLine As sLine2D, ByVal inOL As sPolyLine2D, ByVal inK1 As Integer, ByVal inK2 As Integer) As sPoint2D
        Dim j, nc As Integer
        Dim ls As sLine2D
        Dim pts() As sPoint2D
        Dim intpt(0) As sPoint2D
        Dim dontcontinue As Boolean

        j = 0
        ' One slot per point is enough, since each segment yields at most one hit; slot 0 is left
        ' unwritten.
        ReDim pts(inOL.Points.Count)
        ls = New sLine2D
        dontcontinue = False
        For k As Integer = inK1 To inK2
            ReDim intpt(0)
            ls.Pt1 = inOL.Points(k)
            ls.Pt2 = inOL.Points(k + 1)
            If mVectors.SegmentIntersection2D(inLine, ls, intpt) = LineLineChecks.Intersect Then
                j = j + 1
                pts(j) = intpt(1)
                pts(j).Tag = k.ToString
                ' W is reused to hold the distance from inLine.Pt2, and Tag holds k as text, which
                ' the callers parse back with Integer.Parse.
                pts(j).W = intpt(1).DistanceFromPoint(inLine.Pt2)
                dontcontinue = True
            End If
        Next k
        ' Ray intersections are tried only when no segment was crossed.
        If dontcontinue = True Then
            ReDim Preserve pts(j)
            Return FindLeastDistancePoint(pts)
        End If

        'Find the nearest ray intersection point
        j = 0
        For k As Integer = inK1 To inK2
            Dim tpt As sPoint2D
            tpt = New sPoint2D
            ls.Pt1 = inOL.Points(k)
            ls.Pt2 = inOL.Points(k + 1)
            If mVectors.RayIntersection2D(inLine, ls, tpt) = LineLineChecks.Intersect Then
                j = j + 1
                pts(j) = tpt
                pts(j).W = tpt.DistanceFromPoint(inLine.Pt2)
                pts(j).Tag = k.ToString
            End If
        Next k
        ReDim Preserve pts(j)

        Return FindLeastDistancePoint(pts)

    End Function

    ''' <summary>
    ''' Same search as the overload above, but segments inSkip1..inSkip2 inclusive are ignored.
    ''' </summary>
    Private Function FindNearestIntersectionPointWithPline(ByVal inLine As sLine2D, ByVal inOL As sPolyLine2D, ByVal inK1 As Integer, ByVal inK2 As Integer, ByVal inSkip1 As Integer, ByVal inSkip2 As Integer) As sPoint2D
        Dim j, nc As Integer
        Dim ls As sLine2D
        Dim pts() As sPoint2D
        Dim intpt(0) As sPoint2D
        Dim dontcontinue As Boolean

        j = 0
        ReDim pts(inOL.Points.Count)
        ls = New sLine2D
        dontcontinue = False
        For k As Integer = inK1 To inK2
            If k < inSkip1 Or k > inSkip2 Then
                ReDim intpt(0)
                ls.Pt1 = inOL.Points(k)
                ls.Pt2 = inOL.Points(k + 1)
                If mVectors.SegmentIntersection2D(inLine, ls, intpt) = LineLineChecks.Intersect Then
                    j = j + 1
                    pts(j) = intpt(1)
                    pts(j).Tag = k.ToString
                    pts(j).W = intpt(1).DistanceFromPoint(inLine.Pt2)
                    dontcontinue = True
                End If
            End If
        Next k
        If dontcontinue = True Then
            ReDim Preserve pts(j)
            Return FindLeastDistancePoint(pts)
        End If

        'Find the nearest ray intersection point
        For k As Integer = inK1 To inK2
            If k < inSkip1 Or k > inSkip2 Then
                Dim tpt As sPoint2D
                tpt = New sPoint2D
                ls.Pt1 = inOL.Points(k)
                ls.Pt2 = inOL.Points(k + 1)
                If mVectors.RayIntersection2D(inLine, ls, tpt) = LineLineChecks.Intersect Then
                    j = j + 1
                    pts(j) = tpt
                    pts(j).W = tpt.DistanceFromPoint(inLine.Pt2)
                    pts(j).Tag = k.ToString
                End If
            End If
        Next k
        ReDim Preserve pts(j)

        Return FindLeastDistancePoint(pts)

    End Function

    ''' <summary>
    ''' Scans slots 1 to the upper bound for the smallest W; ties keep the earlier point, so W
    ''' values 3.2, 1.5, 1.5 return slot 2.
    ''' </summary>
    Private Function FindLeastDistancePoint(ByVal inPt() As sPoint2D) As sPoint2D
        Dim d, p As Double
        Dim pid, j, nc As Integer

        nc = inPt.GetUpperBound(0)
        pid = 0
        p = Single.MaxValue
        For i As Integer = 1 To nc
            If inPt(i).W < p Then
                p = inPt(i).W
                pid = i
            End If
        Next i

        ' With no candidates pid stays 0 and slot 0 is returned, so callers check the returned Tag
        ' before using it.
        Return inPt(pid)
    End Function


#End Region

    ''' <summary>
    ''' Returns an ObjectCompareResults value as Integer rather than an ordering sign: None on a
    ''' cast failure or a different panel count, NoMatch if any panel pair differs, PartailMatch
    ''' otherwise.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        'See if the wall is similar to another
        Dim cmpRes As ObjectCompareResults = ObjectCompareResults.None
        Dim tw As sEDWallGroup
        Dim tol As Double
        Dim matchFailed As Boolean

        Try
            ' A failed cast throws, is swallowed by the empty Catch, and leaves cmpRes as None.
            tw = CType(obj, sEDWallGroup)

            'Set temptolerances
            tol = cApp.Tol.PointMerge

            If tw.Panels.Count <> Panels.Count Then Exit Try

            matchFailed = False
            ' Panels are compared by position, so the same panels in a different order give
            ' NoMatch.
            For i As Integer = 1 To Panels.Count
                If cApp.CompareObjectsMatch(Panels(i), tw.Panels(i), False) = False Then
                    matchFailed = True
                    Exit For
                End If
            Next i
            If matchFailed = True Then
                cmpRes = ObjectCompareResults.NoMatch
                Exit Try
            End If

            cmpRes = ObjectCompareResults.PartailMatch
        Catch ex As Exception
        End Try

        Return cmpRes

    End Function

End Structure
