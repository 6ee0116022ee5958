' Keeps an array of wall panels indexed from 1, with slot 0 left empty, and derives relations
' between the panels from their centre lines and story numbers. Edge connectivity and cross-panel
' lists are written back into each panel. Wall groups and wall stacks are built as new collections
' by a depth-first walk that marks panels in a shared joined array and records their indexes in a
' space-separated string. The walk for groups links panels whose ends meet or whose lines
' intersect. The walk for stacks links panels on the same ray in adjacent stories.
Option Compare Text
Imports SelteVo.cAPDEnums
Public Structure sEDWallPanels
    ''' <summary>
    ''' Add and the loops here use slots 1 to the upper bound; slot 0 stays empty unless it is set
    ''' through Item(0).
    ''' </summary>
    Public Items() As sEDWallPanel
    Public Sub New(inCount As Integer)
        ' ReDim to inCount gives inCount usable slots, 1 to inCount, plus the unused slot 0, so
        ' New(0) gives an empty collection.
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            ' The upper bound is the panel count because slot 0 is not counted; for example, an
            ' array of 0 to 4 holds four panels.
            Return Items.GetUpperBound(0)
        End If
        Return 0
    End Function
    Public Function WallObjectCount() As Integer
        Dim mCount As Integer = 0
        ' Adds up every panel's WallObjects count one at a time, so a panel with no wall objects
        ' adds nothing.
        For I As Integer = 1 To Count()
            For J As Integer = 1 To Items(I).WallObjects.Count()
                mCount = mCount + 1
            Next
        Next
        Return mCount
    End Function
    Public Default Property Item(Index As Integer) As sEDWallPanel
        Get
            ' Index 0 passes this check and returns the empty slot, while anything outside 0 to
            ' Count returns a new default panel instead of raising an error.
            If Items IsNot Nothing AndAlso Index >= 0 AndAlso Index <= Count() Then
                Return Items(Index)
            Else
                Return New sEDWallPanel
            End If
        End Get
        Set(value As sEDWallPanel)
            ' Writes outside that range are dropped without notice.
            If Items IsNot Nothing AndAlso Index >= 0 AndAlso Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Sub Add(inObj As sEDWallPanel)
        Dim newSize As Integer
        ' On a collection with no array, Count is 0, so the first panel lands at 1 and slot 0 is
        ' created empty.
        newSize = Count() + 1
        ReDim Preserve Items(newSize)
        Items(newSize) = inObj
    End Sub
    Public Sub Add(inObjs As sEDWallPanels)
        Dim I, mCount, current As Integer
        mCount = inObjs.Count()
        current = Count()
        ' Grows the array once for all incoming panels; for example, 3 existing and 2 incoming
        ' give an upper bound of 5, and the loop fills slots 4 and 5 from the incoming slots 1 and
        ' 2.
        ReDim Preserve Items(mCount + current)
        For I = 1 To mCount
            Items(current + I) = inObjs.Item(I)
        Next
    End Sub
    ''' <summary>
    ''' Sets the three edges of every panel. At its start and at its end the edge is Continuous when
    ''' another panel of the story carries on from there on the same line and about as thick
    ''' (within 1), Junction when one meets it there otherwise, and Closed when none does. Above,
    ''' it is Continuous when a panel of the story above stands on the same line, else Closed. An
    ''' edge keeps the other panel's name, line, thickness and offset.
    ''' </summary>
    Public Function EstablishEdgeConnectivity() As FunctionResponse
        For I As Integer = 1 To Count()
            ' Edges is rebuilt on each call, so edge data from an earlier run is not kept.
            Items(I).Edges = New sEDWallPanelEdges(3)
            Items(I).Edges.Item(WallEdgeLocations.AtStart) = FindEdgeAtPoint(I, Items(I).CLine.Pt1)
            Items(I).Edges.Item(WallEdgeLocations.AtEnd) = FindEdgeAtPoint(I, Items(I).CLine.Pt2)
            Items(I).Edges.Item(WallEdgeLocations.Above) = FindEdgeAbove(I)
        Next
        Return FunctionResponse.OK
    End Function
    Private Function FindEdgeAtPoint(ByVal inID As Integer, ByVal inPt As sPoint2D) As sEDWallPanelEdge
        ' The edge stays Closed, with an empty name and a default line, when no panel of the story
        ' touches the point.
        Dim outEdge As New sEDWallPanelEdge(WallPanelEdgeTypes.Closed, "", New sLine2D, 0, 0)
        For J As Integer = 1 To Count()
            If J <> inID AndAlso Items(J).StoryID = Items(inID).StoryID Then
                With Items(J)
                    ' The tolerance is the point-merge tolerance scaled by 100, so the point need
                    ' only lie near the other line, not exactly on it.
                    If .CLine.IsPointOnLine(inPt, cApp.Tol.PointMerge * 100) Then
                        ' Each later match overwrites the previous Junction, so among several
                        ' meeting panels the last in index order is kept unless a Continuous one
                        ' stops the search.
                        outEdge = New sEDWallPanelEdge(WallPanelEdgeTypes.Junction, .IDName, .CLine, .MaxThickness, .TOffset)
                        ' Continuous needs all three conditions: the point coincides with an end
                        ' of the other line, both lines lie on the same ray, and the thicknesses
                        ' differ by at most 1; for example, 200 and 201 qualify, while 200 and 202
                        ' stay a Junction.
                        If (inPt.CheckOnPoint(.CLine.Pt1) Or inPt.CheckOnPoint(.CLine.Pt2)) And _
                           Items(inID).CLine.IsSameRayAsLine(.CLine) And Math.Abs(.MaxThickness - Items(inID).MaxThickness) <= 1 Then
                            outEdge.EdgeType = WallPanelEdgeTypes.Continuous
                            Exit For
                        End If
                    End If
                End With
            End If
        Next
        Return outEdge
    End Function
    Private Function FindEdgeAbove(ByVal inID As Integer) As sEDWallPanelEdge
        Dim outEdge As New sEDWallPanelEdge(WallPanelEdgeTypes.Closed, "", New sLine2D, 0, 0)
        For J As Integer = 1 To Count()
            ' Only the story numbered one higher is searched, and the first panel in index order
            ' on the same ray wins; a panel with no such panel above stays Closed.
            If Items(J).StoryID = Items(inID).StoryID + 1 AndAlso Items(inID).CLine.IsSameRayAsLine(Items(J).CLine) Then
                outEdge = New sEDWallPanelEdge(WallPanelEdgeTypes.Continuous, Items(J).IDName, Items(J).CLine, Items(J).MaxThickness, Items(J).TOffset)
                Exit For
            End If
        Next
        Return outEdge
    End Function
    ''' <summary>
    ''' Lists, for every panel, the panels of its story whose lines cross or touch its own line at
    ''' an angle, with their line, thickness, height range and distance along this panel's line.
    ''' </summary>
    Public Function GenerateConnectivityForCrossPanels() As FunctionResponse
        Dim aPts() As sPoint2D
        For I As Integer = 1 To Count()
            ' The list is reset on each call, so repeated calls do not accumulate crossings.
            Items(I).CrossPanels = New sEDWallPanelCrossings(0)
            For J As Integer = 1 To Count()
                ' Panels on the same ray are skipped because collinear lines have no single
                ' crossing point.
                If J <> I AndAlso Items(J).StoryID = Items(I).StoryID AndAlso Not Items(I).CLine.IsSameRayAsLine(Items(J).CLine) Then
                    ' aPts is reset before each check so no point from the previous pair is left
                    ' in it; the crossing is then read from aPts(1).
                    ReDim aPts(0)
                    If Items(I).CLine.CheckIntersectionWithLine(Items(J).CLine, aPts) = LineLineChecks.Intersect Then
                        Items(I).CrossPanels.Add(New sEDWallPanelCross(Items(J).IDName, Items(J).CLine, Items(J).MaxThickness, _
                                                                      Items(J).ZOffset, Items(J).ZOffset + Items(J).Height, _
                                                                      Items(I).CLine.Pt1.DistanceFromPoint(aPts(1))))
                    End If
                End If
            Next
        Next
        Return FunctionResponse.OK
    End Function
    Public Function GenerateWallGroups(Optional inCheckStory As Boolean = False) As sEDWallGroups
        Dim I, J, J1, jCount, cCount As Integer
        Dim jStr() As String
        Dim wgCount As Integer
        Dim isJoined() As Boolean
        Dim idStr As String
        Dim tStr() As String
        Dim outWGs As sEDWallGroups
        Dim newWG As sEDWallGroup

        ' cCount first holds the panel total and is later reused as a panel index.
        cCount = Count()
        idStr = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainWall.MemberIDPrefix)
        If cCount > 0 Then
            ReDim isJoined(cCount)
            ReDim jStr(0)
            ' Each panel not yet claimed starts a new group, and the walk then claims every panel
            ' reachable from it, so each panel ends up in exactly one group.
            For I = 1 To cCount
                If Not isJoined(I) Then
                    isJoined(I) = True
                    wgCount = wgCount + 1
                    ReDim Preserve jStr(wgCount)
                    ' Str puts a leading space before non-negative numbers, so a group of panels
                    ' 1, 4 and 7 is stored as " 1  4  7"; splitting on spaces yields empty pieces,
                    ' which the loop below skips.
                    jStr(wgCount) = Str(I)
                    GetConnectedList(jStr(wgCount), I, isJoined, inCheckStory)
                End If
            Next
            outWGs = New sEDWallGroups(wgCount)
            For J1 = 1 To wgCount
                J = J1
                ' The story and offset taken from the first panel are overwritten by each panel
                ' added, so the group ends with those of the last panel in its list.
                newWG = New sEDWallGroup(Items(1).StoryID, Items(1).ZOffset)
                outWGs.Item(J) = newWG
                tStr = jStr(J1).Split(" ".ToCharArray)
                jCount = tStr.GetUpperBound(0)
                For I = 0 To jCount
                    If tStr(I) <> "" Then
                        cCount = CInt(tStr(I))
                        outWGs.Items(J).Panels.Add(Items(cCount))
                        outWGs.Items(J).StoryID = Items(cCount).StoryID
                        outWGs.Items(J).ZOffset = Items(cCount).ZOffset
                        ' Name and caption depend only on the group number and the group total, so
                        ' setting them for each panel repeats the same value.
                        outWGs.Items(J).IDName = cApp.FormatSeqNumber("", J, wgCount)
                        outWGs.Items(J).Caption = cApp.FormatSeqNumber("WG-", J, wgCount)
                    End If
                Next
            Next
            Return outWGs
        Else
            Return New sEDWallGroups(0)
        End If

    End Function
    Private Function GetConnectedList(ByRef inConList As String, _
                                      ByVal inID As Integer, _
                                      ByRef isJoined() As Boolean, _
                                      inCheckStory As Boolean) As FunctionResponse
        Dim I As Integer
        Dim N1, N2, N12, N22 As sPoint2D
        Dim isTrue As Boolean
        Dim tCount As Integer
        ' isJoined was sized to the panel count, so its upper bound gives the loop range 1 to
        ' Count.
        tCount = UBound(isJoined, 1)
        N1 = Items(inID).CLine.Pt1
        N2 = Items(inID).CLine.Pt2
        For I = 1 To tCount
            isTrue = False
            If Not isJoined(I) Then
                N12 = Items(I).CLine.Pt1
                N22 = Items(I).CLine.Pt2
                ' Two panels connect when any end of one coincides with any end of the other or,
                ' failing that, when their lines intersect.
                isTrue = N1.CheckOnPoint(N12) _
                         Or N1.CheckOnPoint(N22) _
                         Or N2.CheckOnPoint(N12) _
                         Or N2.CheckOnPoint(N22)
                If Not isTrue Then
                    If Items(inID).CLine.CheckIntersectionWithLine(Items(I).CLine) = LineLineChecks.Intersect Then
                        isTrue = True
                    End If
                End If
                If isTrue Then
                    ' With inCheckStory set, a touching panel on another story is left unclaimed
                    ' here, so it can start its own group or be reached from a panel on its own
                    ' story.
                    If inCheckStory Then
                        If Items(inID).StoryID = Items(I).StoryID Then
                            inConList = inConList & " " & Str(I)
                            ' Marking before recursing keeps a panel from being listed twice and
                            ' stops the walk from cycling; the recursion depth can reach the panel
                            ' count.
                            isJoined(I) = True
                            GetConnectedList(inConList, I, isJoined, inCheckStory)
                        End If
                    Else
                        inConList = inConList & " " & Str(I)
                        isJoined(I) = True
                        GetConnectedList(inConList, I, isJoined, inCheckStory)
                    End If
                End If
            End If
        Next
    End Function
    Public Function GenerateWallStacks() As sEDWallPanelStacks
        Dim I, J1, J11, jCount, cCount As Integer
        Dim jStr() As String
        Dim pColCount As Integer
        Dim isJoined() As Boolean
        Dim tStr() As String
        Dim outWSs As sEDWallPanelStacks

        cCount = Count()
        If cCount > 0 Then
            ReDim isJoined(cCount)
            ReDim jStr(0)
            ' Seeds stacks the same way as wall groups: every unclaimed panel starts a stack, and
            ' the walk gathers the panels above and below it.
            For I = 1 To cCount
                If Not isJoined(I) Then
                    isJoined(I) = True
                    pColCount = pColCount + 1
                    ReDim Preserve jStr(pColCount)
                    jStr(pColCount) = Str(I)
                    GetConnectedStackList(jStr(pColCount), I, isJoined)
                End If
            Next
            outWSs = New sEDWallPanelStacks(pColCount)
            For J1 = 1 To pColCount
                ' The index string has the same Str spacing as in wall groups, so the empty pieces
                ' are skipped.
                tStr = jStr(J1).Split(" ".ToCharArray)
                jCount = tStr.GetUpperBound(0)
                For J11 = 0 To jCount
                    If tStr(J11) <> "" Then
                        cCount = CInt(tStr(J11))
                        outWSs.Items(J1).Panels.Add(Items(cCount))
                    End If
                Next
                outWSs.Items(J1).IDName = cApp.FormatSeqNumber("", J1, pColCount)
                outWSs.Items(J1).Caption = cApp.FormatSeqNumber("WS-", J1, pColCount)
            Next
            Return outWSs
        Else
            Return New sEDWallPanelStacks(0)

        End If
    End Function
    Private Function GetConnectedStackList(ByRef inConList As String, _
                            ByVal inID As Integer, _
                            ByRef isJoined() As Boolean) As FunctionResponse
        Dim I As Integer
        Dim tCount As Integer
        Dim sID As Integer
        ' tStep starts at 0 and records the story direction, +1 or -1, of the first panel
        ' followed.
        Dim tStep As Integer
        tCount = UBound(isJoined, 1)
        sID = Items(inID).StoryID
        For I = 1 To tCount
            If Not isJoined(I) Then
                ' Once a direction is taken, only the opposite one is accepted; for example, for a
                ' panel on story 2, a match on story 3 sets tStep to 1, after which only story 1
                ' qualifies.
                If (Items(I).StoryID = sID + 1 Or Items(I).StoryID = sID - 1) And Items(I).StoryID - sID <> tStep Then
                    If Items(inID).CLine.IsSameRayAsLine(Items(I).CLine) Then
                        inConList = inConList & " " & Str(I)
                        isJoined(I) = True
                        GetConnectedStackList(inConList, I, isJoined)
                        ' Only the first unjoined match in index order on each side is
                        ' followed, so each call extends the stack by at most one panel above
                        ' and one below.
                        If tStep <> 0 Then Exit For
                        ' tStep is set only after the first match, so the Exit For above fires
                        ' only on the second match.
                        tStep = Items(I).StoryID - sID
                    End If
                End If
            End If
        Next
    End Function

End Structure
