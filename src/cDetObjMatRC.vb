' Builds the drawings and the reinforcement of a reinforced-concrete mat detail object from its
' slab data object (mySDObj). Assigning SDSlabObject defines the default plan and section views.
' GenerateRebars then fills myDetRegions with one detail region per rebar strip segment and
' assigns bar marks. GenerateNewView draws each view type from the slab geometry and those
' regions; the plan geometry is cached in myPlanView after the first plan until
' ResetBaseViewsForUpdating clears the flag. Region geometry is kept in a strip frame (origin at
' the segment start, centre line along X), which every drawing routine turns back into plan by
' rotating by minus the centre-line angle and moving by its start point. For editing,
' GenerateRebarPlanForEditing builds the editing plan and backs up the bar extents; a cancel
' restores them and a commit discards them.
Option Compare Text
Option Explicit On
Imports System.Drawing
Partial Public Class cDetObjMatRC
    Inherits SelteVo.cDetObjectSlab

    '----General Variables ------------------
    Protected mySDObj As sSDSlabObject
    '----Detailing Variables ------------------
    Private myZPlanes() As sObjectsAtZPlane
    ''' <summary>
    ''' Copy of the mid-plane of the slab with the largest plan area, taken by GenerateRebars
    ''' through GetLargestSlab.
    ''' </summary>
    Private myBigPG As sPolygon2D
    ''' <summary>
    ''' Index in mySDObj.Slabs of that largest slab; GenerateRebars copies its material properties
    ''' into myMatProps only while this is above 0.
    ''' </summary>
    Private myBigOLID As Integer
    ''' <summary>
    ''' Plan built by GenerateRebarPlanForEditing; Draw2D paints it and SetDetRegion searches its
    ''' areas for the region outlines named DR###.
    ''' </summary>
    Private myEditingView As cGrView2D
    ''' <summary>
    ''' Editing wrapper around the region picked by SetDetRegion; it stays Nothing until a region is
    ''' set, which the Selected setter guards against.
    ''' </summary>
    Private myCurrDetRegion As cDetRegionMat
    ''' <summary>
    ''' Outline of the current region taken from the editing plan; Draw2D paints it only while its
    ''' DispTag is "OK", and deselecting clears that tag.
    ''' </summary>
    Private myCurrDetRegOL As sPolygon2D
    ''' <summary>
    ''' One entry per rebar strip segment, in strip order and then segment order, with all geometry
    ''' held in that strip's own frame.
    ''' </summary>
    Protected myDetRegions As sDetailRegionsMat
    ''' <summary>
    ''' Base plan without bars, stored by the first GeneratePlanView call and duplicated by later
    ''' calls while myHasPlanView is True.
    ''' </summary>
    Private myPlanView As sView2D
    Private myHasPlanView As Boolean = False
    ''' <summary>
    ''' Only read through RefPoint.
    ''' </summary>
    Protected myRefPoint As sPoint2D
    '------- Undo & Redo arrays ----------
    Private myBackUpExts() As sRebarExtents
    ''' <summary>
    ''' Earlier regions that ApplyEditedRebarsToCurrent synchronises the current regions against.
    ''' </summary>
    Private myOldDetRegions As sDetailRegionsMat
    ''' <summary>
    ''' Default constructor; the member type is fixed to Mat, while the other constructor takes the
    ''' type from the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.XMLTag = "DetObjMatRC"
        Me.MemberType = MemberTypes.Mat
    End Sub
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.New()
        Me.XMLTag = "DetObjMatRC"
        Me.IDName = inIDName
        Me.MemberType = inType
    End Sub
    ''' <summary>
    ''' The plan with the bar callouts of both layers, and the plans of the top and of the bottom
    ''' bars, at the slab plan scale, then the slab's "Sections in each direction" (NoOfXS) cuts
    ''' along X and along Y, spread evenly over the slab and overhanging it by 10% each side, as
    ''' the section editor's default cuts, at the section scale or, for a cut longer than the
    ''' sheet's drawing area is wide, the next standard scale that fits it. A slab with no floor
    ''' (empty bounds, as the ETABS base story) gets no cuts. Views defined before are dropped.
    ''' </summary>
    Private Sub DefineDefaultViews()
        ' The same slab plan scale is used for X and Y of all three plan views.
        Dim aScale As Double = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        ' Plan views get empty bounds, a default view line and a default direction, because they
        ' show the whole slab rather than a cut.
        Dim aBounds As New sBounds3D(0, 0, 0, 0, 0, 0)
        Dim aLine As New sLine3D
        Dim aPt As New sPoint3D
        ' Clearing first keeps repeated assignments of SDSlabObject from stacking up duplicate
        ' views.
        BaseViews.Clear()
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), Caption & ":Plan", _
                       MemberDetViewTypes.Plan, aScale, aScale, aBounds, aLine, aPt)
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), Caption & ":Top Bars", _
                       MemberDetViewTypes.PlanTop, aScale, aScale, aBounds, aLine, aPt)
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), Caption & ":Bottom Bars", _
                       MemberDetViewTypes.PlanBot, aScale, aScale, aBounds, aLine, aPt)
        Dim aPB As sBounds2D = PlaneBounds()
        Dim aDef As sDODefObjScale = cAppDet.PrefMain.Memb.Slab.DefScales
        ' Runs 2 × NoOfXS times: the first half are cuts at constant Y running along X, the second
        ' half cuts at constant X running along Y. Invalid bounds give an upper limit of 0, so no
        ' cut is made.
        For i = 1 To If(aPB.IsValid, 2 * aDef.NoOfXS, 0)
            ' Spreads the cuts evenly. With NoOfXS = 3, i = 1, 2, 3 give fractions 1/4, 2/4, 3/4,
            ' and i = 4, 5, 6 wrap through the Mod to the same 1/4, 2/4, 3/4 for the other
            ' direction.
            Dim aF As Double = ((i - 1) Mod aDef.NoOfXS + 1) / (aDef.NoOfXS + 1)
            If i <= aDef.NoOfXS Then
                ' The cut overhangs the bounds by 10% of the width at each end. With MinX 0 and
                ' width 100, a cut at fraction 1/4 of height 40 above MinY 0 runs from (-10, 10)
                ' to (110, 10).
                aLine = New sLine3D(aPB.MinX - aPB.Width * 0.1, aPB.MinY + aPB.Height * aF, 0, aPB.MaxX + aPB.Width * 0.1, aPB.MinY + aPB.Height * aF, 0)
            Else
                aLine = New sLine3D(aPB.MinX + aPB.Width * aF, aPB.MinY - aPB.Height * 0.1, 0, aPB.MinX + aPB.Width * aF, aPB.MaxY + aPB.Height * 0.1, 0)
            End If
            ' The section scale is chosen from the cut length, so a long cut can get a smaller
            ' scale than a short one.
            Dim aSX As Double = aDef.GetSectionScale(aLine.Length)
            ' The vertical scale is half the horizontal one. The bounds span the cut length with a
            ' unit of margin and the slab depth (Far to Near) with 24 units above and below. IDTag
            ' holds i so the plan can look up the section's name later.
            AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), aDef.GetSectionCaption(i), MemberDetViewTypes.Section, _
                           aSX, aSX / 2, New sBounds3D(-1, aPB.Far - 24, -1, aLine.Length + 2, aPB.Near + 24, 100), aLine, aPt).IDTag = i.ToString
        Next
        ' Binds every view just added to this object.
        myBaseViews.SetDetObject(Me)
    End Sub
    Public Overrides Property SDSlabObject() As sSDSlabObject
        Get
            Return mySDObj
        End Get
        Set(ByVal inValue As sSDSlabObject)
            ' Replacing the slab also reloads the slab preferences and rebuilds the default views,
            ' so any views defined earlier are lost.
            mySDObj = inValue
            myDetPref = cAppDet.PrefMain.Memb.Slab
            DefineDefaultViews()
        End Set
    End Property
    Public ReadOnly Property RefPoint() As sPoint2D
        Get
            Return myRefPoint
        End Get
    End Property
    ''' <summary>
    ''' Besides the base reset, drops the cached plan so the next plan view is rebuilt from the
    ''' current slab.
    ''' </summary>
    Public Overrides Sub ResetBaseViewsForUpdating()
        MyBase.ResetBaseViewsForUpdating()
        myHasPlanView = False
    End Sub
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        ' Registers this object as the current detail object for the global helpers used while the
        ' view is built, and forces its member type to Mat.
        cAppDet.CurrentDetObj = Me
        cAppDet.CurrentDetObj.MemberType = MemberTypes.Mat
        Select Case inView.ViewType
            Case MemberDetViewTypes.Plan
                '---------------------------------------------
                cAppDet.AllowLayerIDInBarCall = True
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, False, True, True)
            Case MemberDetViewTypes.PlanTop
                cAppDet.AllowLayerIDInBarCall = False
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, False, True, False)
            Case MemberDetViewTypes.PlanBot
                cAppDet.AllowLayerIDInBarCall = False
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, False, False, True)
            Case MemberDetViewTypes.PlanAllBars
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, True, True, True)
            Case MemberDetViewTypes.PlanAllBarsTop
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, True, True, False)
            Case MemberDetViewTypes.PlanAllBarsBot
                GeneratePlanView(inView)
                AddRebarsToPlanView(inView, True, False, True)
            Case MemberDetViewTypes.PlanNoBars
                GeneratePlanView(inView)
            ' Section views either include bars or show only the cut concrete and the elevations
            ' beyond it.
            Case MemberDetViewTypes.Section
                GenerateSectionView(inView, True)
            Case MemberDetViewTypes.SectionNoBars
                GenerateSectionView(inView, False)

                '    ------------ Schedule & BOQ Views ----------------
            Case MemberDetViewTypes.BOQ : GenerateRebarTableView(inView)
            ' Schedule, table and BOQ views are all copied from the parent object's view of the
            ' same type.
            Case MemberDetViewTypes.RebarSchedule : GenerateRebarTableView(inView)
            Case MemberDetViewTypes.RebarTable : GenerateRebarTableView(inView)
            ' Each profile view shows only the regions of one strip layer, but it is scaled
            ' against the steel of all regions.
            Case MemberDetViewTypes.AstProfileA
                GenerateAstProfileView(inView, RebarStripLayerTypes.StripA)
            Case MemberDetViewTypes.AstProfileB
                GenerateAstProfileView(inView, RebarStripLayerTypes.StripB)
        End Select
        ' Always returns OK, whatever the called routines returned.
        Return FunctionResponse.OK
    End Function
    Public Overrides Function AddNewBaseView(ByVal inID As String, ByVal inCap As String, ByVal inType As MemberDetViewTypes, _
                                ByVal inScaleX As Double, ByVal inScaleY As Double, ByVal inViewBound As sBounds3D, _
                                ByVal inViewLine As sLine3D, ByVal inViewDir As sPoint3D, Optional ByVal inSubType As String = "") As cDetBaseView

        ' The new view is owned by this object and added under an empty key; it is returned so the
        ' caller can set fields such as IDTag.
        Dim aBaseView As New cDetBaseView(inID, inCap, inType, inScaleX, inScaleY, inViewBound, Me, inViewLine, inViewDir, inSubType)
        myBaseViews.Add(aBaseView, "")
        Return aBaseView
    End Function
    Public Overrides Function Bounds() As sBounds3D
        ' The 3D bounds are the plan bounds with Z flattened to 0.
        Dim aBound2D As sBounds2D = mySDObj.ComputeBounds
        Return New sBounds3D(aBound2D.MinX, aBound2D.MinY, 0, aBound2D.MaxX, aBound2D.MaxY, 0)
    End Function
    Public Overrides Function PlaneBounds() As sBounds2D
        Return mySDObj.ComputeBounds
    End Function
    ''' <summary>
    ''' Combines the properties of all parts: the highest concrete strength over the slabs, and the
    ''' highest steel strength and smallest top and bottom covers over the rebar strips.
    ''' </summary>
    Public Overrides Function GetMatProps() As sMatPropRC
        Dim aMatProp As sMatPropRC
        With aMatProp
            .ConcFc = 0
            ' Covers start at 10^9 so the first strip's cover always replaces them; with no strips
            ' they stay at 10^9, and RebarFy keeps the structure's default of 0.
            .CoverB = 10 ^ 9
            .CoverT = 10 ^ 9
            For i = 1 To mySDObj.Slabs.Count
                .ConcFc = Math.Max(.ConcFc, mySDObj.Slabs(i).MatProps.ConcFc)
            Next
            For i = 1 To mySDObj.RebarStrips.Count
                .RebarFy = Math.Max(.RebarFy, mySDObj.RebarStrips(i).RebarFy)
                .CoverB = Math.Min(.CoverB, mySDObj.RebarStrips(i).CoverBot)
                .CoverT = Math.Min(.CoverT, mySDObj.RebarStrips(i).CoverTop)
            Next
        End With
        Return aMatProp
    End Function
    '--------- View Generation Functions ---------------------------------------------------
    Private Function GeneratePlanView(ByVal inView As cDetBaseView) As FunctionResponse
        ' A cached plan is duplicated so the caption set for this view does not change the cache;
        ' every plan variant shares the same geometry and differs only in the bars added
        ' afterwards.
        If myHasPlanView Then
            Dim aCachedView As sView2D = myPlanView.Duplicate
            aCachedView.Caption.MainText = inView.Caption
            aCachedView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
            aCachedView.FinalizeView()
            inView.View2D = aCachedView
            Return FunctionResponse.OK
        End If
        Dim aView As New sView2D("Test")
        Dim aLines As sLines2D
        Dim aBarLayer As sLines2D
        Dim aTextLayer As sAnnotations2D
        Dim allLines As sLines2D
        ' Quick detailing skips polygon merging, hidden-line marking and edge clean-up, which are
        ' the costly steps below.
        Dim isCleanUpNeeded As Boolean = Not cAppDet.Detailer.UseQuickDetailing
        Dim aPlanPoly As sPolygons2D
        aView.GridSystems = mySDObj.GridSystems
        ' Grid annotation is scaled to this view's scale.
        For i = 1 To aView.GridSystems.Count
            aView.GridSystems.GridSys(i).SetScaleFactor(inView.ScaleX)
        Next
        '------------ Generate Base ---------------------------------------
        cApp.Tol.SetPointMerge(cAppDet.PrefMain.Tol.Gen.PointMerge)
        ' One polygon per slab plan piece, and two per waffle (top and bottom), each carrying its
        ' level in LevelZ.
        aPlanPoly = GetPlanPolygons()

        allLines = New sLines2D(0)
        ' Leaves only the unused slot 0, so with no plan polygons every loop over planes below
        ' does nothing.
        ReDim myZPlanes(0)
        If aPlanPoly.Count > 0 Then
            ' Fills myZPlanes with one plane per distinct level, highest level first.
            Call SeperatePolygonsByZOffset(aPlanPoly)
            Dim aNoOpening As Integer
            aNoOpening = mySDObj.Openings.Count
            Dim aPCount As Integer
            Dim aLastPlane As Integer
            Dim j As Integer
            ' Each opening, repaired and flagged as a hole, is appended to every level's polygon
            ' list, so later inside tests see the openings on all planes.
            If aNoOpening > 0 Then
                For i = 1 To aNoOpening
                    Dim aSlabOpening As sSDOpeningOutline = mySDObj.Openings(i)
                    Dim aHle As sPolygon2D = aSlabOpening.MidPlane.Duplicate
                    Call aHle.CheckAndFix()
                    aHle.IsHole = True
                    aLastPlane = myZPlanes.GetUpperBound(0)
                    For j = 1 To aLastPlane
                        aPCount = myZPlanes(j).Pgs.Count + 1
                        ReDim Preserve myZPlanes(j).Pgs.Polygons(aPCount)
                        myZPlanes(j).Pgs(aPCount) = aHle
                    Next
                Next
            End If
            aLastPlane = myZPlanes.GetUpperBound(0)
            For d = 1 To aLastPlane
                aPCount = myZPlanes(d).Pgs.Count
                If aPCount > 0 Then
                    ' The level is read before merging, because merged polygons are given this
                    ' level again afterwards.
                    Dim aZCoord As Double = myZPlanes(d).Pgs.Polygons(1).LevelZ
                    If isCleanUpNeeded Then
                        ' Merges the overlapping polygons of one level into outlines; skipped in
                        ' quick mode, which then draws each polygon's own edges.
                        Call myZPlanes(d).Pgs.MergeOneByOneNew()
                    End If
                    For i = 1 To myZPlanes(d).Pgs.Count
                        Call myZPlanes(d).Pgs.Polygons(i).ClosePolygon()
                        Call myZPlanes(d).Pgs.Polygons(i).RemoveIntermediatePoints()
                        myZPlanes(d).Pgs.Polygons(i).LevelZ = aZCoord
                    Next

                End If
            Next
            ' ------------Generate Final Lines List -----------------
            For d = 1 To aLastPlane
                ' Outline lines of every level are collected into one list.
                aBarLayer = myZPlanes(d).Pgs.GetLines
                allLines.Add(aBarLayer)
            Next
            ' ------------Generate Final Plan View ------------------------------------
            aLines = allLines.Duplicate
            ' Lines are split where they cross, so the coincidence and hiding tests below work on
            ' whole segments.
            aLines.DevideForSelfIntersections(False)
            ' Where two segments coincide, only the one at the higher level is kept.
            Call RemoveLinesHidenByOthers(aLines)
            If isCleanUpNeeded Then
                ' Segments whose midpoint lies under a polygon of a higher plane are marked
                ' hidden. The plane outlines split them first.
                Call MarkLinesHidenByPolygons(myZPlanes, aLines, True)
            End If
            For i = 1 To aLines.Count
                aLines.Lines(i).DispTag = RCDetViewItems.SlabOL.ToString
            Next
            aView.Lines.Add(aLines)

            '--------- Generate Opening Outline in Plan ----------------------------------------------
            Dim aScaleX As Double = -cAppDet.PrefMain.Tol.Gen.ObjShrink

            ' Opening mark lines, shrunk by the general object-shrink tolerance (passed as a
            ' negative scale).
            aLines = mySDObj.Openings.GetMarkLines(aScaleX, False)

            aLastPlane = myZPlanes.GetUpperBound(0)
            aNoOpening = aLines.Count
            ' An opening line is kept only when its midpoint lies inside some non-hole polygon of
            ' any plane. An opening that falls where there is no slab is therefore left out of the
            ' plan by the Purge below.
            For j = 1 To aNoOpening
                aLines.Lines(j).Alive = False
                Dim aPoint As sPoint2D = aLines(j).GetMidPoint
                For d = 1 To aLastPlane
                    aPCount = myZPlanes(d).Pgs.Count
                    For i = 1 To aPCount
                        Dim polyg As sPolygon2D = myZPlanes(d).Pgs(i)
                        If polyg.IsHole Then
                        ElseIf myZPlanes(d).Pgs(i).CheckPointInside(aPoint) Then
                            aLines.Lines(j).Alive = True
                            Exit For
                        End If
                    Next
                    If aLines.Lines(j).Alive Then
                        Exit For
                    End If
                Next

            Next
            aLines.Purge()
            aLines.AssignDispTag(RCDetViewItems.SlabOL.ToString)
            aView.Lines.Add(aLines)
        End If
        '--------- Generate Beams in Plan
        aLines = GenerateBeamRibLinesInPlan()
        ' With clean-up, beam lines are split where they cross the slab outlines, hidden where a
        ' higher plane covers them, and dropped where they lie on a slab edge, so the edge is
        ' drawn only once, as slab outline.
        If isCleanUpNeeded Then
            aLines.DevideForLineIntersections(allLines, False)
            Call MarkLinesHidenByPolygons(myZPlanes, aLines)
            Call RemoveLinesOnPolygonEdges(myZPlanes, aLines)
        End If
        aLines.AssignDispTag(RCDetViewItems.BeamOL.ToString)
        aView.Lines.Add(aLines)

        '--------- Generate Beam Captions in Plan
        aTextLayer = GenerateBeamCaptionsInPlan()
        ' Beam captions are added to the plan.
        aView.Annotations.Add(aTextLayer)


        '--------- Generate Wall and Column Plan ---
        ' -- below the plan
        aLines = GenerateWallColumnLinesBelowPlan()
        ' Walls and columns below the slab get the same split, hide and edge treatment as the
        ' beams.
        If isCleanUpNeeded Then
            aLines.DevideForLineIntersections(allLines, False)
            Call MarkLinesHidenByPolygons(myZPlanes, aLines)
            Call RemoveLinesOnPolygonEdges(myZPlanes, aLines)
        End If

        aLines.AssignDispTag(RCDetViewItems.WallOL.ToString)
        aView.Lines.Add(aLines)

        ' --- for above the plan
        aLines = GenerateWallColumnLinesAbovePlan(aPlanPoly)
        ' aPlanPoly is passed ByRef and comes back replaced by the column and wall polygons above
        ' the plan. Those polygons, not the slab polygons, become the filled wall areas.
        aPlanPoly.AssignDispTag(RCDetViewItems.WallFill.ToString)
        aLines.AssignDispTag(RCDetViewItems.WallXS.ToString)
        aView.Lines.Add(aLines)
        aView.Areas.Add(aPlanPoly)

        '.................. Add Section Cut Mark Lines ............................
        aLines = New sLines2D(0)
        aTextLayer = New sAnnotations2D(0)
        ' One cut line and one section mark for each live section view. The mark's name comes from
        ' the preferences, using the section index stored in IDTag.
        For i = 0 To myBaseViews.Count - 1
            Dim aView2D As cDetBaseView = myBaseViews.Item(i)
            If aView2D.ViewType = MemberDetViewTypes.Section Or _
                aView2D.ViewType = MemberDetViewTypes.SectionNoBars Then
                If aView2D.Alive Then

                    Dim aLine As New sLine2D(aView2D.ViewLine.Pt1.X, aView2D.ViewLine.Pt1.Y, _
                                              aView2D.ViewLine.Pt2.X, aView2D.ViewLine.Pt2.Y)
                    aLines.Add(aLine)
                    Dim aName As String = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionName(aView2D.IDTag)
                    aTextLayer.Add(New sSectionCut2D(aName, DetModelTypes.Slabs, myBaseViews.Item(i).IDName, aLine) With _
                                   {.DisplayTag = RCDetViewItems.SectionMarkSlab.ToString})
                End If
            End If
        Next
        aTextLayer.AssignDispTag(RCDetViewItems.SectionMarkSlab.ToString)
        aView.Annotations.Add(aTextLayer)
        ' The plan is cached and the flag set before the caption is applied, so later calls
        ' duplicate it and apply their own caption.
        myPlanView = aView
        myHasPlanView = True
        aView.Caption.MainText = inView.Caption
        aView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        aView.FinalizeView()
        ' The plan bounds are stored for use elsewhere in the object.
        myPlanViewBounds = aView.Bounds
        inView.View2D = aView
        cApp.Tol.ReSetPointMerge()
        Return FunctionResponse.OK
    End Function
    Private Function AddRebarsToPlanView(ByVal inView As cDetBaseView, ByVal inShowAllBars As Boolean, _
                                         ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As FunctionResponse
        Dim aBarLayerView As sView2D
        ' The all-bars plans draw bar lines only when the run option GenAllBarsInPlan is on;
        ' otherwise those views get no bars. The normal plans always get the bar callouts.
        If inShowAllBars Then
            If cAppDet.DetRunOptions.GenAllBarsInPlan Then
                aBarLayerView = GenerateAllRebarView(inView, inAddTopBars, inAddBotBars)
                inView.AddToView2D(aBarLayerView)
            End If
        Else
            aBarLayerView = GenerateRebarPlanView(inView, inAddTopBars, inAddBotBars)
            inView.AddToView2D(aBarLayerView)
        End If
    End Function

    Private Function GenerateAstProfileView(ByVal inView As cDetBaseView, ByVal inLayerID As RebarStripLayerTypes) As FunctionResponse
        ' The cached plan's grids are rescaled to this view. The method works from myPlanView, so
        ' a plan must have been generated first.
        If myHasPlanView Then
            For i = 1 To myPlanView.GridSystems.Count
                myPlanView.GridSystems.GridSys(i).SetScaleFactor(inView.ScaleX)
            Next
        End If
        Dim aView As sView2D = myPlanView.Duplicate
        Dim aBarLayerView As New sView2D
        Dim aMaxDim As Double = 10
        Dim noRegions As Integer = myDetRegions.Count
        Dim j As Integer
        Dim aTopAstBounds As New sBounds1D(0)
        Dim aBotAstBounds As New sBounds1D(0)
        ' Refreshes the provided steel of every region and collects the largest top and bottom
        ' areas over all regions and both layers, so both profile views share one scale.
        For i = 1 To noRegions
            With myDetRegions(i)
                .UpdateProvidedProfile()
            End With
            aTopAstBounds.Update(myDetRegions(i).TopProf.GetMaxMinAst(AstProfileTypes.Provided))
            aBotAstBounds.Update(myDetRegions(i).BotProf.GetMaxMinAst(AstProfileTypes.Provided))
        Next
        ' Scales steel area to drawing height so that the largest top and largest bottom areas
        ' together span 60 units. With maxima of 30 and 20, the scale is 60 / 50 = 1.2 units per
        ' unit of area.
        aMaxDim = 60 / (aTopAstBounds.Max + aBotAstBounds.Max)
        For j = 1 To noRegions
            ' Only the regions of the requested layer are drawn.
            If myDetRegions(j).LayerID = inLayerID Then
                Call AddAstProfileToView(aBarLayerView, j, aMaxDim)
            End If
        Next
        aView.Add(aBarLayerView)
        aView.Caption.MainText = inView.Caption
        aView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = aView
    End Function
    ''' <summary>
    ''' Section along the view line: the cut slabs, ribs, beams and walls, the columns and walls
    ''' seen beyond the cut, and with inAddBars the bars along and across the cut. X runs along the
    ''' view line from its start and Y is the level.
    ''' </summary>
    Private Function GenerateSectionView(ByVal inView As cDetBaseView, ByVal inAddBars As Boolean) As FunctionResponse
        ' The cut runs along the plan projection of the view line; X is measured from its first
        ' point.
        Dim aLine As New sLine2D(inView.ViewLine.Pt1.X, inView.ViewLine.Pt1.Y, inView.ViewLine.Pt2.X, inView.ViewLine.Pt2.Y)
        Dim aView As New sView2D("Test")
        ' Cut slabs, waffles with their ribs, beams and walls, all in a strip of SlabWidthForXS
        ' around the line.
        Dim aPgs As sPolygons2D = GetSectionPolygons(aLine, True, True, True, True)
        aPgs.AssignDispTag(RCDetViewItems.SlabXS.ToString)
        aView.Areas.Add(aPgs)
        ' Columns, walls, beams and slabs seen beyond the cut, up to the default depth of
        ' GetElevationPolygons.
        aPgs = GetElevationPolygons(aLine)
        aPgs.AssignDispTag(RCDetViewItems.ColumnEle.ToString)
        aView.Areas.Add(aPgs)
        If inAddBars Then
            aView.Add(GenerateRebarSectionView(inView, aLine))
        End If
        aView.Caption.MainText = inView.Caption
        aView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        aView.FinalizeView()
        inView.View2D = aView
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' The caption of each continuous beam (its detailed RC beam's with its sequence ID when the
    ''' preferences ask, as on the beam framing plans, else its own, else its ID) at the middle of
    ''' its centre line, written along the beam and never upside down.
    ''' </summary>
    Private Function GenerateBeamCaptionsInPlan() As sAnnotations2D
        Dim aAnn As New sAnnotations2D(0)
        Dim aDetBeams As cDetailedSubModel = cAppDet.DetModel(DetModelTypes.BeamsRC)
        For i = 1 To mySDObj.ContBeams.Count
            Dim aBeam As sSDRCContBeam = mySDObj.ContBeams(i)
            ' Without a detailed beam model, an empty list makes the beam fall back to its own
            ' caption, and then to its ID.
            Dim aDet As cDetailedObjects = If(aDetBeams Is Nothing, New cDetailedObjects, aDetBeams.GetObjectsForSeqIDList({aBeam.IDName}))
            Dim aText As String = If(aDet.Count > 0, aDet(0).Caption, aBeam.Caption)
            If aDet.Count > 0 AndAlso cAppDet.PrefMain.Memb.BeamRC.PlanDispSeqID Then aText &= "(" & aDet(0).SequenceID & ")"
            If aText = "" Then aText = aBeam.IDName
            If aText <> "" Then
                Dim aAng As Double = aBeam.CLine.AngleDeg
                ' Keeps the text readable. A beam at 200° gets 20°, one at 270° gets 90°, and one
                ' at exactly 90° stays at 90°.
                If aAng > 90 And aAng <= 270 Then aAng -= 180
                aAnn.Add(New sTextBox(aText, aBeam.CLine.GetMidPoint, aAng, RCDetViewItems.BeamNo.ToString))
            End If
        Next
        Return aAnn
    End Function
    ''' <summary>
    ''' Draws one region's required and provided steel profiles along its original centre line. Top
    ''' steel is plotted above the line and bottom steel below it (by using -inSY), both 6 units off
    ''' the axis, then turned by the line angle and moved to the line start.
    ''' </summary>
    Private Sub AddAstProfileToView(ByRef inView As sView2D, ByVal inDrID As Integer, ByVal inSY As Double)
        Dim aCLine As sLine2D = myDetRegions(inDrID).CLOrginal
        Dim aRot As Double = aCLine.AngleDeg
        Dim aPG As sPolygon2D = myDetRegions(inDrID).TopProf.ToPolygon(inSY, AstProfileTypes.Required)
        Dim aPGProv As sPolygon2D = myDetRegions(inDrID).TopProf.ToPolygon(inSY, AstProfileTypes.Provided)
        Dim aAnn As New sAnnotations2D(0)
        For i = 1 To myDetRegions(inDrID).TopProf.Peaks.Count
            Dim aAst As Double = myDetRegions(inDrID).TopProf.Peaks(i).High.Req
            If aAst > 0 Then
                Dim aDistX As Double = myDetRegions(inDrID).TopProf.Peaks(i).High.Dist
                '----- Add the Provided Ast Values in the Text -----
                Dim aPt As New sPoint2D(aDistX, aAst * inSY + 6)
                Dim aPoint As sSDAstPoint = myDetRegions(inDrID).TopProf.GetAstPointForDist(aDistX)
                If aPoint.Req > 0 Then
                    ' The percentage is measured against the required steel at the peak's station.
                    ' Req 10 and Prov 12 give "Provided = 20 % (Over)"; Prov 9 gives "-10 %
                    ' (Under)"; an exact match reads "0 % (Under)".
                    Dim aRatio As Double = aPoint.Prov - aPoint.Req
                    Dim aText As String = "Provided = "
                    If aRatio > 0 Then
                        aText &= CStr(System.Math.Round(aRatio / aPoint.Req * 100, 1)) & " % (Over)"
                    Else
                        aText &= CStr(System.Math.Round(aRatio / aPoint.Req * 100, 1)) & " % (Under)"
                    End If
                    aAnn.Add(New sTextBox(aText, aPt, 0) With {.DispTag = RCDetViewItems.TendonEleCordy.ToString})
                End If
            End If
        Next
        ' The group shift matches the 6-unit offset applied to the polygons below, before any
        ' rotation.
        aAnn.Move(0, 6)
        ' Each text box is turned to the line angle while its reference point is turned the
        ' opposite way about the origin. Both happen before the move to the line start.
        If (aRot <> 0) Then
            For i = 1 To aAnn.Count
                Dim aTextB As sTextBox = CType(aAnn.Items(i), sTextBox)
                aTextB.Rotate(aCLine.AngleDeg)
                aTextB.RefPoint.Rotate(-aCLine.AngleDeg)
                aAnn.Items(i) = aTextB
            Next
        End If
        aAnn.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        ' The same order as the text: offset, rotate about the origin of the strip frame, then
        ' move to the centre-line start.
        aPG.Move(0, 6)
        aPG.Rotate(-aRot)
        aPG.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        aPG.DispTag = RCDetViewItems.AstProfileReq.ToString
        aPGProv.Move(0, 6)
        aPGProv.Rotate(-aRot)
        aPGProv.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        aPGProv.DispTag = RCDetViewItems.AstProfileAct.ToString
        inView.Areas.Add(aPGProv)
        inView.Areas.Add(aPG)
        inView.Annotations.Add(aAnn)
        ' ------- Add the Bottom profile to the list  --------
        aPG = myDetRegions(inDrID).BotProf.ToPolygon(-inSY, AstProfileTypes.Required)
        aPGProv = myDetRegions(inDrID).BotProf.ToPolygon(-inSY, AstProfileTypes.Provided)
        aAnn = New sAnnotations2D(0)
        For i = 1 To myDetRegions(inDrID).BotProf.Peaks.Count
            Dim aAst As Double = myDetRegions(inDrID).BotProf.Peaks(i).High.Req
            If aAst > 0 Then
                Dim aDistX As Double = myDetRegions(inDrID).BotProf.Peaks(i).High.Dist
                '----- Add the Provided Ast Values in the Text -----
                Dim aPt As New sPoint2D(aDistX, -aAst * inSY - 6)
                Dim aPoint As sSDAstPoint = myDetRegions(inDrID).BotProf.GetAstPointForDist(aDistX)
                If aPoint.Req > 0 Then
                    Dim aRatio As Double = aPoint.Prov - aPoint.Req
                    Dim aText As String = "Provided = "
                    If aRatio > 0 Then
                        aText &= CStr(System.Math.Round(aRatio / aPoint.Req * 100, 1)) & " % (Over)"
                    Else
                        aText &= CStr(System.Math.Round(aRatio / aPoint.Req * 100, 1)) & " % (Under)"
                    End If
                    aAnn.Add(New sTextBox(aText, aPt, 0) With {.DispTag = RCDetViewItems.TendonEleCordy.ToString})
                End If
            End If
        Next
        ' Mirrors the top group's 6-unit shift downwards.
        aAnn.Move(0, -6)
        If (aRot <> 0) Then
            For i = 1 To aAnn.Count
                Dim aTextB As sTextBox = CType(aAnn.Items(i), sTextBox)
                aTextB.Rotate(aCLine.AngleDeg)
                aTextB.RefPoint.Rotate(-aCLine.AngleDeg)
                aAnn.Items(i) = aTextB
            Next
        End If
        aAnn.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        aPG.Move(0, -6)
        aPG.Rotate(-aRot)
        aPG.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        aPG.DispTag = RCDetViewItems.AstProfileReq.ToString
        aPGProv.Move(0, -6)
        aPGProv.Rotate(-aRot)
        aPGProv.Move(aCLine.Pt1.X, aCLine.Pt1.Y)
        aPGProv.DispTag = RCDetViewItems.AstProfileAct.ToString
        inView.Areas.Add(aPGProv)
        inView.Areas.Add(aPG)
        inView.Annotations.Add(aAnn)
    End Sub
    '------------ Generate Plan Projections of the Slab Object and return them -------------------
    Private Function GetLargestSlab() As sPolygon2D
        ' Scans all slabs for the largest absolute mid-plane area and records its index in
        ' myBigOLID.
        Dim aCount As Integer = mySDObj.Slabs.Count
        Dim aBigOLID As Integer = 1
        Dim fBigArea As Double
        For i = 1 To aCount
            Dim afArea As Double = mySDObj.Slabs(i).MidPlane.ComputeArea
            ' The absolute value is taken because a computed polygon area may be negative,
            ' depending on the winding.
            afArea = System.Math.Abs(afArea)
            ' The comparison is strict, so of slabs with equal area the first one wins.
            If afArea > fBigArea Then
                fBigArea = afArea
                aBigOLID = i
            End If
        Next
        If aBigOLID > 0 Then
            myBigOLID = aBigOLID
            Return mySDObj.Slabs(aBigOLID).MidPlane.Duplicate
        Else
            myBigOLID = 0
            Return New sPolygon2D
        End If

    End Function
    Private Function GetPlanPolygons() As sPolygons2D
        '----------- Generate the Polygons of Slabs -------------------------
        Dim i As Integer
        ' Polygons go into a preallocated list of 100; AddPolygonFace advances the counter and
        ' grows the list, and the final ReDim trims it to the count actually used.
        Dim SlabCount As Integer = 100
        Dim PgsOut As New sPolygons2D(SlabCount)
        SlabCount = 0
        Dim n As Integer = mySDObj.Slabs.Count
        For k = 1 To n
            Dim aSlab As sSDSlabOutline = mySDObj.Slabs(k)
            Dim aPgs As sPolygons2D = aSlab.GetPolygonsInPlan
            For i = 1 To aPgs.Count
                Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, _
                                    aSlab.SectionType.ToString)
            Next
        Next
        '------------ Generate the Polygons of Waffles -------------------------
        n = mySDObj.Waffles.Count
        For k = 1 To n
            Dim aWaffle As sSDWaffleOutline = mySDObj.Waffles(k)
            ' A waffle is given two faces: its top at OffsetZ and its soffit at OffsetZ minus
            ' Depth.
            Call AddPolygonFace(PgsOut, SlabCount, aWaffle.MidPlane, aWaffle.OffsetZ, aWaffle.SectionType.ToString)
            Call AddPolygonFace(PgsOut, SlabCount, aWaffle.MidPlane, aWaffle.OffsetZ - aWaffle.Depth, aWaffle.SectionType.ToString)
        Next
        '----- Make the correct size to store all the Polygons --------------------
        ReDim Preserve PgsOut.Polygons(SlabCount)
        Return PgsOut
    End Function
    Private Function GetSectionPolygons(ByVal inLine As sLine2D, _
                                       ByVal inSlabs As Boolean, ByVal inRibs As Boolean, _
                                       ByVal inBeams As Boolean, ByVal inWalls As Boolean) As sPolygons2D

        Dim i As Integer
        Dim SlabCount As Integer = 100
        Dim PgsOut As New sPolygons2D(SlabCount)
        SlabCount = 0
        Dim aSlice As sSDSlabPortion
        Dim aBoundBox As sPolygon2D
        ' The slice is a band centred on the cut line, half the section width to each side.
        ' Overlaps are cleaned before the slab and waffle pieces are cut.
        Dim aHDist As Double = cAppDet.PrefMain.Tol.Gen.SlabWidthForXS / 2
        aBoundBox.MakeFromLine(inLine, -aHDist, aHDist, False)
        aSlice = mySDObj.ExtractPortion(aBoundBox, inLine)
        aSlice.CleanForOverlaps()
        '------------ Generate the Polygons of Slabs -------------------------
        If inSlabs Then
            Dim n As Integer = aSlice.Slabs.Count
            For k = 1 To n
                Dim aSlab As sSDSlabOutline = aSlice.Slabs(k)
                Dim aPgs As sPolygons2D = aSlab.GetPolygonsInSection(inLine)
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, _
                                        aSlab.SectionType.ToString)
                Next
            Next
        End If
        '------------ Generate the Polygons of Waffles -------------------------
        If inSlabs Then
            Dim n As Integer = aSlice.Waffles.Count
            For k = 1 To n
                Dim aWaffle As sSDWaffleOutline = aSlice.Waffles(k)
                Dim aPgs As sPolygons2D = aWaffle.GetPolygonsInSection(inLine, inRibs)
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, _
                                        aWaffle.SectionType.ToString)
                Next
            Next
        End If
        '------------ Generate the Polygons of Beams -------------------------
        If inBeams Then
            ' Beams and walls are cut from the whole slab object rather than the slice, and both
            ' are given the ParentID "Beam".
            Dim n As Integer = mySDObj.ContBeams.Count
            For k = 1 To n
                Dim aPgs As sPolygons2D = mySDObj.ContBeams(k).GetPolygonsInSection(inLine, mySDObj.Slabs)
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, "Beam")
                Next
            Next
        End If
        '------------ Generate the Polygons of Walls -------------------------
        If inWalls Then
            Dim n As Integer = mySDObj.Walls.Count
            For k = 1 To n
                Dim aPgs As sPolygons2D = mySDObj.Walls(k).GetPolygonsInSection(inLine)
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, "Beam")
                Next
            Next
        End If
        '----- Make the correct size to store all the Polygons --------------------
        ReDim Preserve PgsOut.Polygons(SlabCount)
        Return PgsOut
    End Function
    ''' <summary>
    ''' inZFar is how far beyond the cut the elevations reach; the default is 200.
    ''' </summary>
    Private Function GetElevationPolygons(ByVal inLine As sLine2D, Optional ByVal inZFar As Double = 200) As sPolygons2D


        Dim i As Integer
        Dim allCount As Integer = 100
        Dim PgsOut As New sPolygons2D(allCount)
        allCount = 0
        '------------ Generate the Polygons of Columns -------------------------
        Dim n As Integer = mySDObj.Columns.Count
        For j = 1 To n
            Dim aPgs As sPolygons2D = mySDObj.Columns(j).GetPolygonsInElevation(inLine, inZFar)
            For i = 1 To aPgs.Count
                Call AddPolygonFace(PgsOut, allCount, aPgs(i), aPgs(i).LevelZ, "Columns")
            Next
        Next
        '------------ Generate the Polygons of Walls -------------------------
        n = mySDObj.Walls.Count
        For j = 1 To n
            Dim aPgs As sPolygons2D = mySDObj.Walls(j).GetPolygonsInElevation(inLine, inZFar)
            For i = 1 To aPgs.Count
                Call AddPolygonFace(PgsOut, allCount, aPgs(i), aPgs(i).LevelZ, "Walls")
            Next
        Next
        '------------ Generate the Polygons of Beams -------------------------
        n = mySDObj.ContBeams.Count
        For j = 1 To n
            Dim aPgs As sPolygons2D = mySDObj.ContBeams(j).GetPolygonsInElevation(inLine, inZFar)
            For i = 1 To aPgs.Count
                ' Beam elevations share the ParentID "Slabs" with the slabs themselves.
                Call AddPolygonFace(PgsOut, allCount, aPgs(i), aPgs(i).LevelZ, "Slabs")
            Next
        Next
        '------------ Generate the Polygons of Slabs -------------------------
        n = mySDObj.Slabs.Count
        For j = 1 To n
            Dim aPgs As sPolygons2D = mySDObj.Slabs(j).GetPolygonsInElevation(inLine, inZFar)
            For i = 1 To aPgs.Count
                Call AddPolygonFace(PgsOut, allCount, aPgs(i), aPgs(i).LevelZ, "Slabs")
            Next
        Next
        '----- Make the correct size to store all the Polygons --------------------
        ReDim Preserve PgsOut.Polygons(allCount)
        Return PgsOut
    End Function
    ''' <summary>
    ''' Appends inPg at the next index in inK1, which the caller keeps across calls. When the index
    ''' passes Count, the array grows to that index plus 100, so with a list of 100 the 101st face
    ''' resizes it to 201. The face's level, parent ID and every point's W are set to inZ.
    ''' </summary>
    Private Sub AddPolygonFace(ByRef inPgs As sPolygons2D, _
                        ByRef inK1 As Integer, ByVal inPg As sPolygon2D, _
                        ByVal inZ As Double, ByVal inXSType As String)
        inK1 = inK1 + 1
        If (inK1 > inPgs.Count) Then
            ReDim Preserve inPgs.Polygons(inK1 + 100)
        End If
        inPgs.Polygons(inK1) = inPg
        inPgs.Polygons(inK1).LevelZ = inZ
        inPgs.Polygons(inK1).ParentID = inXSType
        inPgs.Polygons(inK1).Points.AssignW(inZ)
    End Sub
    ''' <summary>
    ''' Merges each level plane of myZPlanes in place and returns its outline lines, split at
    ''' crossings, with lower duplicates removed and lines under higher planes marked hidden, tagged
    ''' as slab outline.
    ''' </summary>
    Private Function CombinePlanPolygons(ByVal inPgs As sPolygons2D) As sLines2D
        Dim allLines As sLines2D
        Dim aNoOfPlanes As Integer = myZPlanes.GetUpperBound(0)
        For j = 1 To aNoOfPlanes
            Dim aPCount As Integer = myZPlanes(j).Pgs.Count
            If aPCount > 0 Then
                Dim aZCoord As Double = myZPlanes(j).Pgs.Polygons(1).LevelZ
                Call myZPlanes(j).Pgs.MergeOneByOne()
                For i = 1 To myZPlanes(j).Pgs.Count
                    Call myZPlanes(j).Pgs.Polygons(i).ClosePolygon()
                    Call myZPlanes(j).Pgs.Polygons(i).RemoveIntermediatePoints()
                    myZPlanes(j).Pgs.Polygons(i).LevelZ = aZCoord
                Next
            End If
        Next

        '------------- Get the Lines from PGs -----------------------
        Dim aLines2D As sLines2D
        For j = 1 To aNoOfPlanes
            aLines2D = myZPlanes(j).Pgs.GetLines()
            allLines.Add(aLines2D)
        Next
        '------------ Devide the Lines ---------------------------
        allLines.DevideForSelfIntersections(False)
        '----- Remove Lines which are smaller on the same Plane as the other -----
        Call RemoveLinesHidenByOthers(allLines)
        '----- Find if some lines are hiden by polygons ----
        Call MarkLinesHidenByPolygons(myZPlanes, allLines, False)
        For i = 1 To allLines.Count
            allLines.Lines(i).DispTag = RCDetViewItems.SlabOL.ToString
        Next
        Return allLines
    End Function
    ''' <summary>
    ''' Groups inPgs into myZPlanes, one plane per distinct level, using the application's equality
    ''' tolerance, with the levels sorted from highest to lowest in slots 1 to n (slot 0 unused).
    ''' Levels 0, -5 and 3 give planes 3, 0 and -5.
    ''' </summary>
    Private Function SeperatePolygonsByZOffset(ByVal inPgs As sPolygons2D) As Boolean
        Dim aCount As Integer = inPgs.Count
        Dim aLevelCount As Integer = 0
        ReDim myZPlanes(aLevelCount)
        Dim aPgsOrg() As sPolygons2D
        Dim aLevels() As Double
        ReDim aLevels(aLevelCount)
        If aCount > 0 Then
            '---- First find the different layers available --------------
            For i = 1 To aCount
                Dim aFound As Boolean = False
                Dim az As Double = inPgs(i).LevelZ
                For j = 1 To aLevelCount
                    If cApp.IsEqual(az, aLevels(j)) Then
                        aFound = True
                        Exit For
                    End If
                Next
                If Not aFound Then
                    aLevelCount += 1
                    ReDim Preserve aLevels(aLevelCount)
                    aLevels(aLevelCount) = az
                End If
            Next
            '---- Sort them on the basis of size ------------------------------------
            Array.Sort(aLevels, 1, aLevelCount)
            Array.Reverse(aLevels, 1, aLevelCount)
            '---- Pass them into different planes

            ReDim aPgsOrg(aLevelCount)
            ReDim myZPlanes(aLevelCount)
            For i = 1 To aLevelCount
                myZPlanes(i).ZLevel = aLevels(i)
                For j = 1 To aCount
                    ' Each plane receives copies of every polygon whose level matches within
                    ' tolerance.
                    If cApp.IsEqual(aLevels(i), inPgs(j).LevelZ) Then
                        aPgsOrg(i).Add(inPgs(j).Duplicate)
                        myZPlanes(i).Pgs.Add(inPgs(j).Duplicate)
                    End If
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Compares every pair of live lines (O(n²)). Of two coincident lines, the lower one dies; at
    ''' equal levels, the later one in the list dies. Purge then drops the dead ones.
    ''' </summary>
    Private Sub RemoveLinesHidenByOthers(ByRef inLines As sLines2D)

        Dim aNumLines As Integer = inLines.Count
        For i = 1 To aNumLines
            Dim aLine As sLine2D = inLines(i)
            If aLine.Alive Then
                For j = (i + 1) To aNumLines
                    If inLines(j).Alive Then
                        If inLines(i).IsSameAsLine(inLines(j), cApp.Tol.PointMerge) Then
                            If inLines(j).LevelZ <= inLines(i).LevelZ Then
                                inLines.Lines(j).Alive = False
                            Else
                                inLines.Lines(i).Alive = False
                            End If
                        End If
                    End If
                Next

            End If
        Next
        inLines.Purge()
    End Sub
    ''' <summary>
    ''' A line is hidden when its midpoint is inside any polygon of a plane strictly above it; holes
    ''' are tested along with the rest. Lines whose midpoint falls inside a slab opening are then
    ''' shown again, since nothing covers them there. Lines stay in the list either way.
    ''' </summary>
    Private Sub MarkLinesHidenByPolygons(ByVal inList() As sObjectsAtZPlane, ByRef inLines As sLines2D, _
                                         Optional ByVal inSplitLines As Boolean = False)

        Dim noPlanes As Integer = inList.GetUpperBound(0)
        Dim noPgs As Integer
        Dim i As Integer
        Dim aCount As Integer = inLines.Count
        Dim aLines As sLines2D
        If inSplitLines Then
            For j = 1 To noPlanes
                aLines.Add(inList(j).Pgs.GetLines)
            Next
            inLines.DevideForLineIntersections(aLines, False)
        End If
        ' The count is re-read because splitting may have added lines.
        aCount = inLines.Count
        For j = 1 To noPlanes
            noPgs = inList(j).Pgs.Count
            If noPgs > 0 Then
                Dim aZCoord As Double = inList(j).Pgs(1).LevelZ
                For i = 1 To aCount
                    If inLines(i).LevelZ < aZCoord Then
                        Dim aPoint As sPoint2D = inLines(i).GetMidPoint
                        For k = 1 To noPgs
                            If inList(j).Pgs(k).CheckPointInside(aPoint) Then
                                inLines.Lines(i).Hidden = True
                            End If
                        Next
                    End If
                Next
            End If
        Next


        '................... Remove the Elements inside the Openings of Slab .............
        noPgs = mySDObj.Openings.Count
        ' The opening pass runs after all planes, so it overrides hiding by any plane.
        If noPgs > 0 Then
            For j = 1 To noPgs
                Dim aSlabOpening As sSDOpeningOutline = mySDObj.Openings(j)
                Dim aHole As sPolygon2D = aSlabOpening.MidPlane.Duplicate
                For i = 1 To aCount
                    Dim aPoint As sPoint2D = inLines.Item(i).GetMidPoint
                    If aHole.CheckPointInside(aPoint) Then
                        If inLines.Lines(i).Hidden Then
                            inLines.Lines(i).Hidden = False
                        End If
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Like MarkLinesHidenByPolygons, but it removes lines lying inside a polygon at the same level
    ''' (within tolerance) instead of hiding lines below.
    ''' </summary>
    Private Sub RemoveLinesOnThePolygons(ByVal inList() As sObjectsAtZPlane, ByRef inLines As sLines2D, _
                                          Optional ByVal inSplitLines As Boolean = False)

        Dim noPlanes As Integer = inList.GetUpperBound(0)
        Dim noPgs As Integer
        Dim i As Integer
        Dim aCount As Integer = inLines.Count
        Dim aLines As sLines2D
        If inSplitLines Then
            For j = 1 To noPlanes
                aLines.Add(inList(j).Pgs.GetLines)
            Next
            inLines.DevideForLineIntersections(aLines, False)
        End If
        aCount = inLines.Count
        For j = 1 To noPlanes
            noPgs = inList(j).Pgs.Count
            If noPgs > 0 Then
                Dim aZCoord As Double = inList(j).Pgs(1).LevelZ
                For i = 1 To aCount
                    If cApp.IsEqual(inLines(i).LevelZ, aZCoord) Then
                        Dim aPoint As sPoint2D = inLines(i).GetMidPoint
                        For k = 1 To noPgs
                            If inList(j).Pgs(k).CheckPointInside(aPoint) Then
                                inLines.Lines(i).Alive = False
                            End If
                        Next
                    End If
                Next
            End If
        Next
        inLines.Purge()
    End Sub
    ''' <summary>
    ''' Replaces inLines with its pieces that do not lie on any plane polygon's edge. The input is
    ''' tagged "In", the plane outlines are added, everything is split at crossings, and each input
    ''' piece that coincides with a plane line is killed. Only "In" pieces are copied back.
    ''' </summary>
    Private Function RemoveLinesOnPolygonEdges(ByVal inList() As sObjectsAtZPlane, ByRef inLines As sLines2D) As Boolean
        Dim aInlines As sLines2D = inLines.Duplicate
        Dim noPlanes As Integer = inList.GetUpperBound(0)
        Dim i As Integer
        Dim k As Integer
        Dim aCount = aInlines.Count
        For i = 1 To aCount
            aInlines.Lines(i).Tag = "In"
        Next
        For j = 1 To noPlanes
            aInlines.Add(inList(j).Pgs.GetLines)
        Next
        aInlines.DevideForSelfIntersections(False)
        aCount = aInlines.Count
        For i = 1 To aCount
            If aInlines(i).Alive Then
                For j = (i + 1) To aCount
                    ' Only pairs with different tags are compared, so two coincident input lines
                    ' both survive. Option Compare Text makes these tag comparisons
                    ' case-insensitive.
                    If aInlines.Lines(i).Tag <> aInlines.Lines(j).Tag Then
                        If aInlines(i).IsSameAsLine(aInlines(j), cApp.Tol.PointMerge) Then
                            If aInlines.Lines(i).Tag = "In" Then
                                aInlines.Lines(i).Alive = False
                            End If
                            If aInlines.Lines(j).Tag = "In" Then
                                aInlines.Lines(j).Alive = False
                            End If
                        End If
                    End If
                Next
            End If
        Next
        aInlines.Purge()
        k = 0
        aCount = aInlines.Count
        ' Sized for all surviving lines, then trimmed to the k input pieces actually copied.
        ReDim inLines.Lines(aCount)
        For i = 1 To aCount
            If aInlines(i).Tag = "In" Then
                k = k + 1
                inLines(k) = aInlines(i)
            End If
        Next
        ReDim Preserve inLines.Lines(k)
    End Function
    ' Generate the Plan of all Beams.
    Private Function GenerateBeamRibLinesInPlan() As sLines2D
        Dim i As Integer, j As Integer
        Dim k As Integer, aLineCount As Integer
        Dim allLines As New sLines2D
        '......................... Generate the Outline of all beams and Plan Ribs .................
        Dim PgsOut As New sPolygons2D(100)
        Dim k1 As Integer
        Dim aPgs2D As sPolygons2D
        '........................Generate Outline of Beams ..................................
        aLineCount = mySDObj.ContBeams.Count
        For j = 1 To aLineCount
            aPgs2D = mySDObj.ContBeams(j).GetPolygonsInPlan(mySDObj.Slabs)
            For i = 1 To aPgs2D.Count
                Call AddPolygonFace(PgsOut, k1, aPgs2D(i), aPgs2D(i).LevelZ, "Beams")
            Next
        Next
        '----------- reset the array of Polygons -----------
        ReDim Preserve PgsOut.Polygons(k1)
        ' Each beam polygon is tagged with its index, so its lines can be told apart from other
        ' beams in the overlap test.
        For j = 1 To k1
            PgsOut.Polygons(j).Tag = j.ToString
        Next
        Dim aLines2D As sLines2D = PgsOut.GetLines
        aLines2D.DevideForSelfIntersections(True)
        k = aLines2D.Count
        For j = 1 To k1
            For i = 1 To k
                ' Removes a segment whose midpoint lies inside another beam's polygon at the same
                ' level, which clears the overlapping part where beams meet. A segment whose Tag
                ' equals the polygon's is skipped.
                If aLines2D(i).Tag <> PgsOut(j).Tag Then
                    If cApp.IsEqual(aLines2D(i).LevelZ, PgsOut(j).LevelZ) Then
                        Dim aPt As sPoint2D = aLines2D(i).GetMidPoint
                        If PgsOut(j).CheckPointInside(aLines2D(i).GetMidPoint) Then
                            aLines2D.Lines(i).Alive = False
                        End If
                    End If
                End If
            Next
        Next
        aLines2D.Purge()
        '--------- Remove the Beam lines on the Planes already Generated -------
        Call RemoveLinesOnThePolygons(myZPlanes, aLines2D, True)
        Call MarkLinesHidenByPolygons(myZPlanes, aLines2D, True)
        aLineCount = aLines2D.Count
        For i = 1 To aLineCount
            aLines2D.Lines(i).DispTag = RCDetViewItems.BeamOL.ToString
        Next
        allLines.Add(aLines2D)
        '............................Generate the Rib Outline ..................................
        Dim aLinesTmp As sLines2D = PgsOut.GetLines
        For j = 1 To mySDObj.Waffles.Count
            aLines2D = mySDObj.Waffles(j).GenerateRibOutLineSegmentsInPlan()
            ' Rib segments are kept only where they fall outside the beam polygons.
            aLines2D = PgsOut.GetLinesOutside(aLines2D)
            For i = 1 To aLines2D.Count
                aLines2D.Lines(i).DispTag = RCDetViewItems.RibOL.ToString
            Next
            allLines.Add(aLines2D)
        Next
        Return allLines

    End Function
    ' Generate the Plan of Walls and Columns which are below the top of plan.
    Private Function GenerateWallColumnLinesBelowPlan() As sLines2D
        ' Collects the plan of the columns and walls below the slab.
        Dim i As Integer, j As Integer
        Dim aLineCount As Integer
        Dim k1 As Integer
        Dim allLines As New sLines2D
        '.................... Generate the Column Lines Below the Plan-----------
        Dim PgsOut As New sPolygons2D(100)
        aLineCount = mySDObj.Columns.Count
        For j = 1 To aLineCount
            With mySDObj.Columns(j)
                If .Location = WallColLocationTypes.Below Then
                    Dim aPgs2D As sPolygons2D = .GetPolygonsInPlan
                    For i = 1 To aPgs2D.Count
                        ' Columns below are placed at minus their height, so every slab plane lies
                        ' above them and can hide them.
                        Call AddPolygonFace(PgsOut, k1, aPgs2D(i), -.Height, "Column")
                    Next
                End If
            End With
        Next
        '----------- reset the array of Polygons -----------
        ReDim Preserve PgsOut.Polygons(k1)


        '--------------------- Generate Lines in Plan -------------
        '------------ First Collect all the Overlapping Lines
        Dim aLines3D As sLines2D = mySDObj.Walls.GetCombinedOutlinesInPlan(WallColLocationTypes.Below)
        ' Wall outlines are kept only outside the column polygons, and column edges only outside
        ' the merged wall polygons, so shared outlines are drawn once.
        aLines3D = PgsOut.GetLinesOutside(aLines3D)
        MarkLinesHidenByPolygons(myZPlanes, aLines3D, True)
        aLines3D.AssignDispTag(RCDetViewItems.ColumnOL.ToString)
        allLines.Add(aLines3D)
        '--- Collect all the non overlapping lines
        aLines3D = PgsOut.GetLines
        '---- Merge All Polygons together
        Dim aPgs As sPolygons2D = mySDObj.Walls.GetCombinedPolygonsInPlan(WallColLocationTypes.Below)
        aLines3D = aPgs.GetLinesOutside(aLines3D)
        '----- Find if some lines are hiden by polygons ----
        Call MarkLinesHidenByPolygons(myZPlanes, aLines3D, True)
        aLines3D.AssignDispTag(RCDetViewItems.ColumnOL.ToString)
        allLines.Add(aLines3D)
        Return allLines

    End Function
    ' Generate the Plan of Walls and Columns which are Above the top of plan.
    Private Function GenerateWallColumnLinesAbovePlan(ByRef outPgs As sPolygons2D) As sLines2D
        ' Collects the plan of the columns and walls above the slab.
        Dim i As Integer, j As Integer
        Dim aLineCount As Integer
        Dim allLines As New sLines2D
        '...... Generate the Column Lines Above the Plan-----------
        Dim PgsOut As New sPolygons2D(100)
        Dim k1 As Integer
        aLineCount = mySDObj.Columns.Count
        For j = 1 To aLineCount
            With mySDObj.Columns(j)
                If .Location = WallColLocationTypes.Above Then
                    Dim aPgs2D As sPolygons2D = .GetPolygonsInPlan
                    For i = 1 To aPgs2D.Count
                        ' Columns above are placed at plus their height.
                        Call AddPolygonFace(PgsOut, k1, aPgs2D(i), .Height, "Column")
                    Next
                End If
            End With
        Next
        '----------- reset the array of Polygons -----------
        ReDim Preserve PgsOut.Polygons(k1)
        '--------------- Get all the Execpt the Overlapping ones inside the Columns -------------
        Dim aLines3D As sLines2D = PgsOut.GetLines

        '     .............. Generate the Columns in the final set of Polygons, so that they can be used for LineHidenCheck 
        Dim aPgs As sPolygons2D = mySDObj.Walls.GetCombinedPolygonsInPlan(WallColLocationTypes.Above)
        Dim overlapLines As sLines2D = mySDObj.Walls.GetCombinedOutlinesInPlan(WallColLocationTypes.Above)
        overlapLines = PgsOut.GetLinesOutside(overlapLines)
        ' Column edges are clipped to outside the walls and wall outlines to outside the columns,
        ' as for the elements below.
        aLines3D = aPgs.GetLinesOutside(aLines3D)
        For i = 1 To aPgs.Count
            ' Wall polygons are appended after the columns, so outPgs returns all cut elements
            ' above the slab for the plan's fill areas.
            Call AddPolygonFace(PgsOut, k1, aPgs(i), aPgs(i).LevelZ, "Wall")
        Next
        '----------- reset the array of Polygons -----------
        ReDim Preserve PgsOut.Polygons(k1)
        allLines.Add(aLines3D)
        allLines.Add(overlapLines)
        outPgs = PgsOut
        Return allLines

    End Function
    '-----------------------REBAR FUNCTIONS -----------------------------------
    Public Overrides Function GenerateRebars() As FunctionResponse
        '---- Setting the Generic Rebar Variables thorugh the Detailing Preferences ----
        cAppDet.CurrentDetObj = Me
        ' The slab preferences drive every bar-selection limit set below.
        myDetPref = cAppDet.PrefMain.Memb.Slab
        '-----------------------------------------
        myBigPG = GetLargestSlab()
        If myBigOLID > 0 Then
            myMatProps = mySDObj.Slabs(myBigOLID).MatProps
        End If
        cApp.DesignCodeRC.ConcFc = myMatProps.ConcFc
        cApp.DesignCodeRC.RebarFy = myMatProps.RebarFy
        ' Bar sizes, spacings, bar counts and allowed excess steel come from the slab
        ' bar-selection preferences.
        With cApp.RebarSet
            .MaxBarSize = .Item(myDetPref.BarSelect.MaxSizeM)
            .MinBarSize = .Item(myDetPref.BarSelect.MinSizeM)
            .MaxSlabBarSpacing = myDetPref.BarSelect.MaxSpacing
            .MinSlabBarSpacing = myDetPref.BarSelect.MinSpacing
            .MinNoBars = myDetPref.BarSelect.MinBarNo
            .MaxNoBars = myDetPref.BarSelect.MaxBarNo
            .PercentExs = myDetPref.BarSelect.ExcessAst
        End With
        ' Counts the segments of all strips so the region array is sized once.
        Dim noSegs As Integer = mySDObj.RebarStrips.Count
        Dim aActivity As cActivity = cApp.ActivityLog.AddToCurrent(" ")
        Dim aCode As FunctionResponse = FunctionResponse.OK
        Dim aCount As Integer = 0
        For i = 1 To noSegs
            aCount += mySDObj.RebarStrips(i).Segments.Count
        Next
        ReDim myDetRegions.Items(aCount)
        aCount = 0
        For i = 1 To noSegs
            aActivity.Caption = " Region " & CStr(i) & " of " & CStr(noSegs)
            aActivity.ChangeStatus(aActivity.Status)
            ' The segment outlines are regenerated against the current slabs before the segments
            ' are read.
            Call mySDObj.RebarStrips.Items(i).GenerateSegmentsOutline(mySDObj.Slabs)
            ' DoEvents lets the progress caption repaint and a cancel request register between
            ' strips.
            Application.DoEvents()
            With mySDObj.RebarStrips(i)
                Dim aID As String
                For j = 1 To .Segments.Count
                    aCount += 1
                    ' A strip with one segment keeps the strip's name; otherwise each segment's
                    ' name gets a suffix. Segment 2 of a three-segment strip named "S1" becomes
                    ' "S1 (Seg-2)".
                    If .Segments.Count = 1 Then
                        aID = mySDObj.RebarStrips(i).IDName
                    Else
                        aID = mySDObj.RebarStrips(i).IDName & " (Seg-" & j.ToString & ")"
                    End If
                    myDetRegions(aCount) = GenDetailRegion(.Segments(j), .DesignType, .LayerID, _
                                                           .CoverTop, .CoverBot, aID)
                Next
            End With

            ' Cancel is checked only after a whole strip. Regions built so far stay in the array
            ' and the remaining slots keep default values.
            If cApp.UserAction = UserResponseTypes.Cancel Then
                aCode = FunctionResponse.Cancelled
                aActivity.ChangeStatus(aCode)
                Exit For
            End If
        Next
        ' Bar marks are assigned only on success, and the 3D flag is cleared so the next cage
        ' request rebuilds the bars.
        If aCode = FunctionResponse.OK Then
            aActivity.Caption = " Rebar Schedule "
            aActivity.ChangeStatus(FunctionResponse.None)
            Call GenerateRebarSchedule()
            Me.IsRebarGenerated = True
            aActivity.ChangeStatus(aCode)
            Me.IsDetailed = True
            myHas3DView = False
            Return FunctionResponse.OK
        Else
            Me.IsRebarGenerated = False
            Return FunctionResponse.Cancelled
        End If

    End Function
    ''' <summary>
    ''' Builds the detail region of one strip segment in the frame of the strip (origin at the
    ''' segment start, X along it), cuts its quads, places the bars, makes their plan lines and sums
    ''' the provided steel into the profiles.
    ''' </summary>
    Protected Overridable Function GenDetailRegion(ByVal inSeg As sSDRebarStripSegment, ByVal inType As SlabRegionTypes, _
                                                   ByVal inLayer As RebarStripLayerTypes, ByVal inCovT As Double, _
                                                   ByVal inCovB As Double, ByVal inID As String) As sDetailRegionMat
        Dim aDR As sDetailRegionMat
        ' The minimum bar length is passed for both of the first two arguments.
        Dim aMin As Double = myDetTol.Rebars.MinBarLength
        aDR.IDName = inID
        aDR.Caption = inID
        aDR.DetObj = Me
        aDR.CLOrginal = inSeg.GetCLine
        aDR.RegionType = inType
        aDR.LayerID = inLayer
        ' Records which strip and segment produced this region; both stay 0 when the segment is
        ' not found.
        Call FindStripOfSegment(inSeg, aDR.StripID, aDR.SegmentID)
        aDR.StripModelID = aDR.StripID
        Call GenRegionGeometry(inSeg, aDR.CLine, aDR.OLine, aDR.SlabPart, aDR.Cols, aDR.TopProf, aDR.BotProf, aDR.TopPgs, aDR.BotPgs)
        ' The level planes are turned into the same strip frame as the region, so quads and
        ' surfaces line up.
        aDR.GenerateDetQuads(aMin, aMin, inCovT, inCovB, GetZPlanesForRegion(aDR.CLOrginal))
        aDR.GenerateRebars()
        ' Bar lines are made for every quad; the plan, section and 3D drawings read them from
        ' here.
        For j = 1 To aDR.TopQuads.Count
            aDR.TopQuads.Items(j).GenerateAllBarsAsLines()
        Next
        For j = 1 To aDR.BotQuads.Count
            aDR.BotQuads.Items(j).GenerateAllBarsAsLines()
        Next
        aDR.UpdateProvidedProfile()
        Return aDR
    End Function
    ''' <summary>
    ''' The geometry of a strip segment's region, turned into the strip frame: centre line,
    ''' outline, the slab portion under the outline, the columns inside it, the required top and
    ''' bottom steel profiles (distances from the segment start) and the top and bottom surfaces of
    ''' the slab pieces, each with ParentID "S" and its index in the slab portion.
    ''' </summary>
    Protected Sub GenRegionGeometry(ByVal inSeg As sSDRebarStripSegment, ByRef outCLine As sLine2D, ByRef outOLine As sPolygon2D, _
                                    ByRef outSlabPart As sSDSlabPortion, ByRef outCols As sSDRCColumns, _
                                    ByRef outTopProf As sSDAstProfile, ByRef outBotProf As sSDAstProfile, _
                                    ByRef outTopPgs As sPolygons2D, ByRef outBotPgs As sPolygons2D)
        Dim aCL As sLine2D = inSeg.GetCLine
        Dim aRot As Double = aCL.AngleDeg
        outCLine = aCL.Duplicate
        outOLine = inSeg.Outline.Duplicate
        ' The slab portion is extracted in plan coordinates, before any of the outputs are moved.
        outSlabPart = mySDObj.ExtractPortion(outOLine, aCL)
        outCols = New sSDRCColumns(0)
        For k = 1 To mySDObj.Columns.Count
            ' A column is included when its centre point lies inside the segment outline.
            If outOLine.CheckPointInside(mySDObj.Columns(k).Center) Then outCols.Add(mySDObj.Columns(k))
        Next
        outTopProf = inSeg.RebarPoints.GetTopAstProfile
        outBotProf = inSeg.RebarPoints.GetBotAstProfile
        outTopPgs = New sPolygons2D(0)
        outBotPgs = New sPolygons2D(0)
        For k = 1 To outSlabPart.Slabs.Count
            Dim aTop As sPolygon2D = outSlabPart.Slabs(k).GetSurfaceInPlan(SurfaceLocations.Top)
            aTop.ParentID = "S" & k.ToString
            outTopPgs.Add(aTop)
            Dim aBot As sPolygon2D = outSlabPart.Slabs(k).GetSurfaceInPlan(SurfaceLocations.Bottom)
            aBot.ParentID = "S" & k.ToString
            outBotPgs.Add(aBot)
        Next
        ' The move comes before the rotation so the rotation is about the segment start. Drawing
        ' code undoes this by rotating by minus the angle and then moving back by the start point.
        outCLine.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        outOLine.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        outSlabPart.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        outCols.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        outTopPgs.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        outBotPgs.Move(-aCL.Pt1.X, -aCL.Pt1.Y)
        If aRot <> 0 Then
            outCLine.Rotate(aRot)
            outOLine.Rotate(aRot)
            outSlabPart.Rotate(aRot)
            outCols.Rotate(aRot)
            outTopPgs.Rotate(aRot)
            outBotPgs.Rotate(aRot)
        End If
    End Sub
    ''' <summary>
    ''' The top and bottom surfaces of all slabs, with the openings as holes, grouped by level
    ''' (highest first) and turned into the frame of the strip whose plan centre line is inCL.
    ''' </summary>
    Protected Function GetZPlanesForRegion(ByVal inCL As sLine2D) As sObjectsAtZPlane()
        Dim aPgs As New sPolygons2D(0)
        For k = 1 To mySDObj.Slabs.Count
            aPgs.Add(mySDObj.Slabs(k).GetSurfaceInPlan(SurfaceLocations.Top))
            aPgs.Add(mySDObj.Slabs(k).GetSurfaceInPlan(SurfaceLocations.Bottom))
        Next
        For k = 1 To mySDObj.Openings.Count
            Dim aHole As sPolygon2D = mySDObj.Openings(k).MidPlane.Duplicate
            aHole.IsHole = True
            aPgs.Add(aHole)
        Next
        aPgs.Move(-inCL.Pt1.X, -inCL.Pt1.Y)
        If inCL.AngleDeg <> 0 Then aPgs.Rotate(inCL.AngleDeg)
        ' The grouping by level is done by sObjectsAtZPlanes.
        Return New sObjectsAtZPlanes(aPgs).Items
    End Function
    ''' <summary>
    ''' The index of the strip holding inSeg and of inSeg within it; both stay 0 when it is not
    ''' found.
    ''' </summary>
    Protected Sub FindStripOfSegment(ByVal inSeg As sSDRebarStripSegment, ByRef outStrip As Integer, ByRef outSeg As Integer)
        For i = 1 To mySDObj.RebarStrips.Count
            For j = 1 To mySDObj.RebarStrips(i).Segments.Count
                Dim aSeg As sSDRebarStripSegment = mySDObj.RebarStrips(i).Segments(j)
                ' A segment matches on its name and on both end points within the application's
                ' tolerance.
                If aSeg.IDName = inSeg.IDName And cApp.IsEqual(aSeg.Pt1.X, inSeg.Pt1.X) And cApp.IsEqual(aSeg.Pt1.Y, inSeg.Pt1.Y) _
                   And cApp.IsEqual(aSeg.Pt2.X, inSeg.Pt2.X) And cApp.IsEqual(aSeg.Pt2.Y, inSeg.Pt2.Y) Then
                    outStrip = i
                    outSeg = j
                    Exit Sub
                End If
            Next
        Next
    End Sub
    Public Overrides Function UpdateRebarsAfterEditing() As FunctionResponse
        ' Committed edits get fresh bar marks, the 3D cage is marked stale, and the backup is
        ' reduced to an empty array so a later cancel has nothing to restore.
        Call GenerateRebarSchedule()
        myHas3DView = False
        ReDim myBackUpExts(0)
        Return Nothing
    End Function
    Public Overrides Function UpdateRebarsAfterEditingCancelled() As FunctionResponse
        If Not (myBackUpExts Is Nothing) Then
            Dim aTDnum As Integer = myBackUpExts.GetUpperBound(0)
            ' Backup slot i belongs to region i, so the restore only runs when the backup has
            ' exactly one slot per region.
            If aTDnum = myDetRegions.Count Then
                For i = 1 To aTDnum
                    For j = 1 To myBackUpExts(i).Count
                        Dim aTID As String = myBackUpExts(i).Items(j).IDName
                        If aTID <> "" Then
                            ' The extent's own name, e.g. "Top001|Asp001|Ext001", is read by fixed
                            ' positions: characters 0-2 give the layer ("Top" or anything else for
                            ' bottom), 3-5 the quad number, 10-12 the peak number and 17-19 the
                            ' bar number. Shorter names are skipped and that extent is not restored.
                            If aTID.Length > 19 Then
                                Dim aType As String = aTID.Substring(0, 3)
                                Dim aSegNo As Integer = CInt(aTID.Substring(3, 3))
                                Dim aPeakID As Integer = CInt(aTID.Substring(10, 3))
                                Dim aBarID As Integer = CInt(aTID.Substring(17, 3))
                                If aType = "Top" Then
                                    myDetRegions.Items(i).TopQuads.Items(aSegNo).AstProf.Peaks.Items(aPeakID).BarExts.Items(aBarID) = _
                                                 myBackUpExts(i).Items(j)
                                Else
                                    myDetRegions.Items(i).BotQuads.Items(aSegNo).AstProf.Peaks.Items(aPeakID).BarExts.Items(aBarID) = _
                                                 myBackUpExts(i).Items(j)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            ' The backup is emptied after a restore attempt, whether or not anything was written
            ' back.
            ReDim myBackUpExts(0)
        End If

    End Function
    ''' <summary>
    ''' The plan callouts of the bars of every region, top and/or bottom, turned from the strip
    ''' frame into plan by the region's original centre line.
    ''' </summary>
    Private Function GenerateRebarPlanView(ByVal inView As cDetBaseView, ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
        Dim aView As New sView2D("Test")
        For i = 1 To myDetRegions.Count
            Dim aDReg As sDetailRegionMat = myDetRegions(i)
            If inAddTopBars Then
                AddRegionCallsInPlan(aView, aDReg, aDReg.TopQuads, SurfaceLocations.Top, RCDetViewItems.RebarSlabPlanTop.ToString)
            End If
            If inAddBotBars Then
                AddRegionCallsInPlan(aView, aDReg, aDReg.BotQuads, SurfaceLocations.Bottom, RCDetViewItems.RebarSlabPlanBot.ToString)
            End If
        Next
        Return aView
    End Function
    Private Sub AddRegionCallsInPlan(ByRef inView As sView2D, ByVal inDR As sDetailRegionMat, ByVal inQuads As sDetailTrapezoids, _
                                     ByVal inLoc As SurfaceLocations, ByVal inLineTag As String)
        ' The negative angle undoes the strip-frame rotation applied in GenRegionGeometry.
        Dim aRot As Double = -inDR.CLOrginal.AngleDeg
        For j = 1 To inQuads.Count
            For k = 1 To inQuads(j).AstProf.Peaks.Count
                ' Callouts are made per peak of each quad from that peak's bar extents, for the
                ' given surface and the quad's layer.
                Dim aCalls As sLineDotCalls = inQuads(j).AstProf.Peaks(k).BarExts.GetCalloutsInPlan(-1, -1, -1, inLoc, inQuads(j).LayerID)
                For m = 1 To aCalls.Count
                    aCalls.Items(m).Lines.AssignDispTag(inLineTag)
                    aCalls.Items(m).CallOut.DispTag = RCDetViewItems.RebarSlabPlanCall.ToString
                Next
                ' The callouts are rotated back first, then moved to the centre-line start, the
                ' reverse of the order used to enter the strip frame.
                If aRot <> 0 Then aCalls.Rotate(aRot)
                aCalls.Move(inDR.CLOrginal.Pt1.X, inDR.CLOrginal.Pt1.Y)
                inView.RebarCalls.Add(aCalls)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Draws every bar line of the chosen layers in plan. The lines are duplicated before being
    ''' moved, so the stored bars stay in the strip frame.
    ''' </summary>
    Private Function GenerateAllRebarView(ByVal inView As cDetBaseView, ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
        Dim noRegs As Integer = myDetRegions.Count
        Dim aBarLayerView As New sView2D("Test")
        Dim aNum As Integer
        Dim j As Integer
        For i = 1 To noRegs
            With myDetRegions(i)
                Dim aPx As Double = .CLOrginal.Pt1.X
                Dim aPY As Double = .CLOrginal.Pt1.Y
                Dim aRot As Double = -.CLOrginal.AngleDeg
                '--------------------- Get the Top Bars in the Plan --------------
                If inAddTopBars Then
                    aNum = .TopQuads.Count
                    For j = 1 To aNum
                        Dim aQuad As sDetailTrapezoid = .TopQuads(j)
                        Dim aCL As sRebarShapeClines = aQuad.BarLines.Duplicate
                        aCL.Rotate(aRot)
                        aCL.Move(aPx, aPY)
                        ' Top bars get the top-plan tag only when bottom bars are drawn too; in a
                        ' top-only view they carry the bottom-plan tag.
                        If inAddBotBars Then
                            aCL.AssignDispTag(RCDetViewItems.RebarSlabPlanTop.ToString)
                        Else
                            aCL.AssignDispTag(RCDetViewItems.RebarSlabPlanBot.ToString)
                        End If
                        aBarLayerView.Lines.Add(aCL.GetLines)
                    Next
                End If
                '-------------------- Get the Bot Bars in the Plan ---------------
                If inAddBotBars Then
                    aNum = .BotQuads.Count
                    For j = 1 To aNum
                        Dim aQuad As sDetailTrapezoid = .BotQuads(j)
                        Dim aCL As sRebarShapeClines = aQuad.BarLines.Duplicate
                        aCL.Rotate(aRot)
                        aCL.Move(aPx, aPY)
                        aCL.AssignDispTag(RCDetViewItems.RebarSlabPlanBot.ToString)
                        aBarLayerView.Lines.Add(aCL.GetLines)
                    Next
                End If
            End With
        Next
        Return aBarLayerView
    End Function
    ''' <summary>
    ''' Unlike the plan routines, this moves each quad's stored bar lines into plan itself, builds
    ''' the callouts, then moves them back and rotates them back in reverse order so the region
    ''' keeps its strip-frame geometry.
    ''' </summary>
    Private Function GenerateRebarSectionView(ByVal inView As cDetBaseView, ByVal inLine As sLine2D) As sView2D
        Dim noBar As Integer = 0
        cAppDet.CurrentDetObj = Me
        Dim noRegs As Integer
        Dim i As Integer
        Dim aNum As Integer
        Dim j As Integer
        Dim aDReg As sDetailRegionMat
        Dim aView As New sView2D("Test")
        noRegs = myDetRegions.Count
        ' The preference decides whether both bar layers are shown in section.
        Dim showTwoL As Boolean = myDetPref.ShowTwoLayersInXS
        For i = 1 To noRegs
            aDReg = myDetRegions(i)
            Dim aPx As Double = aDReg.CLOrginal.Pt1.X
            Dim aPY As Double = aDReg.CLOrginal.Pt1.Y
            Dim aRot As Double = -aDReg.CLOrginal.AngleDeg
            aNum = aDReg.TopQuads.Count
            For j = 1 To aNum
                aDReg.TopQuads(j).BarLines.Rotate(aRot)
                aDReg.TopQuads(j).BarLines.Move(aPx, aPY)
                Dim aRebarLayer1 As sLineDotCalls = aDReg.TopQuads(j).GetBarCallsInElevation(inLine, 12, 0.2, 6, 4, _
                                                                                aDReg.CLOrginal, showTwoL)
                For k = 1 To aRebarLayer1.Count
                    aRebarLayer1.Items(k).Lines.AssignDispTag(RCDetViewItems.RebarSlabXSEle.ToString)
                    aRebarLayer1.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabXSCall.ToString
                    For m = 1 To aRebarLayer1.Items(k).DimLines.Count
                        ' noBar is shared by all regions and both layers: the first zero-valued
                        ' dimension in the whole section is labelled "(0 - Typ.)" and every later
                        ' one is blanked, giving a single typical label.
                        If aRebarLayer1.Items(k).DimLines(m).Caption = "0" Then
                            If noBar = 0 Then
                                noBar = 1
                                aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = "(0 - Typ.)"
                                aRebarLayer1.Items(k).DimLines.DimLines(m).DispTag = RCDetViewItems.SlabXSDim.ToString
                            Else
                                aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = ""
                            End If
                        End If
                    Next
                Next
                ' Duplicate callouts are removed before they are added to the view.
                aRebarLayer1.RemoveDuplicates()
                aView.RebarCalls.Add(aRebarLayer1)
                ' Bars crossing the cut are added as dots only when the preference asks for them.
                If cAppDet.PrefMain.Memb.Slab.ShowXSBarsInSection Then
                    aRebarLayer1 = aDReg.TopQuads(j).GetBarCallsInSection(inLine, 9)
                    For k = 1 To aRebarLayer1.Count
                        aRebarLayer1.Items(k).Dots.AssignDispTag(RCDetViewItems.RebarSlabXSXs.ToString)
                        aRebarLayer1.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabXSCall.ToString
                        For m = 1 To aRebarLayer1.Items(k).DimLines.Count
                            If aRebarLayer1.Items(k).DimLines(m).Caption = "0" Then
                                If noBar = 0 Then
                                    noBar = 1
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = "(0 - Typ.)"
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).DispTag = RCDetViewItems.SlabXSDim.ToString
                                Else
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = ""
                                End If
                            End If
                        Next
                    Next
                    aRebarLayer1.RemoveDuplicates()
                    aView.RebarCalls.Add(aRebarLayer1)
                End If
                aDReg.TopQuads(j).BarLines.Move(-aPx, -aPY)
                aDReg.TopQuads(j).BarLines.Rotate(-aRot)
            Next
            aNum = aDReg.BotQuads.Count
            For j = 1 To aNum
                aDReg.BotQuads(j).BarLines.Rotate(aRot)
                aDReg.BotQuads(j).BarLines.Move(aPx, aPY)
                Dim aRebarLayer1 As sLineDotCalls = aDReg.BotQuads(j).GetBarCallsInElevation(inLine, 12, 0.2, 6, -4, _
                                                                                aDReg.CLOrginal, showTwoL)
                For k = 1 To aRebarLayer1.Count
                    aRebarLayer1.Items(k).Lines.AssignDispTag(RCDetViewItems.RebarSlabXSEle.ToString)
                    aRebarLayer1.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabXSCall.ToString
                    For m = 1 To aRebarLayer1.Items(k).DimLines.Count
                        If aRebarLayer1.Items(k).DimLines(m).Caption = "0" Then
                            If noBar = 0 Then
                                noBar = 1
                                aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = "(0 - Typ.)"
                                aRebarLayer1.Items(k).DimLines.DimLines(m).DispTag = RCDetViewItems.SlabXSDim.ToString
                            Else
                                aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = ""
                            End If
                        End If
                    Next
                Next
                aRebarLayer1.RemoveDuplicates()
                aView.RebarCalls.Add(aRebarLayer1)

                If cAppDet.PrefMain.Memb.Slab.ShowXSBarsInSection Then
                    ' The bottom calls use the negative of the top call's offset, mirroring the
                    ' top bars' placement.
                    aRebarLayer1 = aDReg.BotQuads(j).GetBarCallsInSection(inLine, -9)
                    For k = 1 To aRebarLayer1.Count
                        aRebarLayer1.Items(k).Dots.AssignDispTag(RCDetViewItems.RebarSlabXSXs.ToString)
                        aRebarLayer1.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabXSCall.ToString
                        For m = 1 To aRebarLayer1.Items(k).DimLines.Count
                            If aRebarLayer1.Items(k).DimLines(m).Caption = "0" Then
                                If noBar = 0 Then
                                    noBar = 1
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = "(0 - Typ.)"
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).DispTag = RCDetViewItems.SlabXSDim.ToString
                                Else
                                    aRebarLayer1.Items(k).DimLines.DimLines(m).Caption = ""
                                End If
                            End If
                        Next
                    Next
                    aRebarLayer1.RemoveDuplicates()
                    aView.RebarCalls.Add(aRebarLayer1)
                End If
                aDReg.BotQuads(j).BarLines.Move(-aPx, -aPY)
                aDReg.BotQuads(j).BarLines.Rotate(-aRot)
            Next

        Next
        Return aView
    End Function
    ''' <summary>
    ''' Clears the schedule, then assigns a bar mark to every bar extent with the parent object,
    ''' going region by region through the top quads and then the bottom quads.
    ''' </summary>
    Private Function GenerateRebarSchedule() As FunctionResponse
        Dim aNoStrips As Integer = myDetRegions.Count
        Call InitializeRebarSchedule()
        Dim i As Integer, j As Integer, k As Integer, m As Integer, n As Integer
        Dim aNoOfQuads As Integer
        Dim aRegSeg As sDetailRegionMat
        Dim aParent As cDetailedObject = CType(Me.Parent, cDetailedObject)
        For i = 1 To aNoStrips
            aRegSeg = myDetRegions(i)
            aNoOfQuads = aRegSeg.TopQuads.Count
            For j = 1 To aNoOfQuads
                Dim aQuad As sDetailTrapezoid = aRegSeg.TopQuads(j)
                m = aQuad.AstProf.Peaks.Count
                For k = 1 To m
                    Dim aPeak As sSDAstPeak = aRegSeg.TopQuads(j).AstProf.Peaks(k)
                    n = aPeak.BarExts.Count
                    For s = 1 To n
                        ' An extent whose mark assignment throws is skipped and the loop carries
                        ' on with the next one.
                        Try
                            Call aRegSeg.TopQuads(j).AstProf.Peaks(k).BarExts(s).AssignBarMark(aParent, 1)
                        Catch ex As Exception
                            Dim aMe As Boolean = cApp.ForRelease
                        End Try

                    Next
                Next
            Next
            aNoOfQuads = aRegSeg.BotQuads.Count
            For j = 1 To aNoOfQuads
                Dim aQuad As sDetailTrapezoid = aRegSeg.BotQuads(j)
                m = aQuad.AstProf.Peaks.Count
                For k = 1 To m
                    Dim aPeak As sSDAstPeak = aRegSeg.BotQuads(j).AstProf.Peaks(k)
                    n = aPeak.BarExts.Count
                    For s = 1 To n
                        Try
                            Call aRegSeg.BotQuads(j).AstProf.Peaks(k).BarExts(s).AssignBarMark(aParent, 1)
                        Catch ex As Exception
                            Dim aMe As Boolean = cApp.ForRelease
                        End Try

                    Next
                Next
            Next
        Next
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Basic tension development length for the bar diameter and spacing, multiplied by the code
    ''' modifier for cover and location, for an uncoated bar that is not epoxy-coated.
    ''' </summary>
    Public Function ComputeDevLength(ByVal inDb As Double, ByVal inCov As Double, ByVal inCC As Double, ByVal inLoc As RebarLocations) As Double
        Dim aCoating As RebarCoatingForLd = RebarCoatingForLd.None
        Dim aLc As Double

        Dim IsEpoxied As Boolean = False
        aLc = cApp.DesignCodeRC.DevelopmentLengthInTensionBasic(inDb, inCC)
        aLc *= cApp.DesignCodeRC.DevLengthInTensionMidfier(inDb, inCov, inCC, inLoc, aCoating, IsEpoxied)
        Return aLc
    End Function
    ''' <summary>
    ''' Half a percent of b × d: b = 1000 and d = 200 give 1000. The support location does not
    ''' change the result.
    ''' </summary>
    Private Function MinAstAtSupport(ByVal inSuppLoc As AstPeakLocationTypes, ByVal inB As Double, ByVal inD As Double) As Double
        Return inB * inD / 200
    End Function

    ''' <summary>
    ''' Each current region is synchronised with every earlier region whose original centreline
    ''' matches. If several match, the last one applied wins. The bar lines and provided steel
    ''' are then made again.
    ''' </summary>
    Public Function SynchoriseRebarRegions(ByVal inPrevRegs As sDetailRegionsMat) As FunctionResponse
        Dim aCount As Integer = myDetRegions.Count
        Dim PrevCount As Integer = inPrevRegs.Count
        For i = 1 To aCount
            For j = 1 To PrevCount
                If cApp.CompareObjectsMatch(myDetRegions.Items(i).CLOrginal, inPrevRegs.Items(j).CLOrginal, False) Then
                    myDetRegions.Items(i).SynchoriseWithPrevious(inPrevRegs.Items(j))
                End If
            Next
            ' Bar lines and provided steel are rebuilt for every region, matched or not.
            For j = 1 To myDetRegions.Items(i).TopQuads.Count
                myDetRegions.Items(i).TopQuads.Items(j).GenerateAllBarsAsLines()
            Next
            For j = 1 To myDetRegions.Items(i).BotQuads.Count
                myDetRegions.Items(i).BotQuads.Items(j).GenerateAllBarsAsLines()
            Next
            myDetRegions.Items(i).UpdateProvidedProfile()
        Next
    End Function
    Public Overrides Function SynchronizeWithPrevious(ByVal inObj As cDetObjectSlab) As FunctionResponse
        ' Only another mat object can be synchronised with; anything else returns NotOK.
        Dim aPrev As cDetObjMatRC = TryCast(inObj, cDetObjMatRC)
        If aPrev Is Nothing Then Return FunctionResponse.NotOK
        Return SynchoriseRebarRegions(aPrev.myDetRegions)
    End Function
    ''' <summary>
    ''' Sums the provided steel of every region's bars into its required-steel profiles again.
    ''' </summary>
    Public Overrides Sub UpdatedComputedAstProfile()
        For i = 1 To myDetRegions.Count
            myDetRegions.Items(i).UpdateProvidedProfile()
        Next
    End Sub
    ''' <summary>
    ''' Steel provided at the plan point (inX, inY) by the regions whose outline holds it, as area
    ''' per unit width: the provided area of the region's profile at that station over the region's
    ''' width there. Layer A goes into T1/B1 and layer B into T2/B2, with the bar angle (the strip
    ''' direction, degrees) and the cover of each. Where regions of one layer overlap, the larger
    ''' value is kept. Found stays False when no region holds the point.
    ''' </summary>
    Public Overrides Function GetProvidedReinforcement(ByVal inX As Double, ByVal inY As Double) As sSlabProvidedReinf
        Dim aProv As sSlabProvidedReinf
        For i = 1 To myDetRegions.Count
            Dim aDR As sDetailRegionMat = myDetRegions(i)
            Dim aAng As Double = aDR.CLOrginal.AngleDeg
            Dim aPt As New sPoint2D(inX, inY)
            ' The plan point is moved into the region's strip frame the same way GenRegionGeometry
            ' moves the region, so the outline test and the station are along the strip.
            aPt.Move(-aDR.CLOrginal.Pt1.X, -aDR.CLOrginal.Pt1.Y)
            If aAng <> 0 Then aPt.Rotate(aAng)
            If aDR.OLine.CheckPointInside(aPt) Then
                Dim aWidth As Double = 0
                ' The width at station X is the total length of a vertical line through the
                ' outline after clipping. An outline 2000 units wide at that station with 4000
                ' units of provided area gives 2 per unit width.
                Dim aCuts As sLines2D = aDR.OLine.ClipLine(New sLine2D(aPt.X, -10000, aPt.X, 10000))
                For k = 1 To aCuts.Count
                    aWidth += aCuts(k).Length
                Next
                If aWidth > 0 Then
                    Dim aTop As Double = 0
                    Dim aBot As Double = 0
                    If aDR.TopProf.Points IsNot Nothing Then aTop = aDR.TopProf.GetAstPointForDist(aPt.X).Prov / aWidth
                    If aDR.BotProf.Points IsNot Nothing Then aBot = aDR.BotProf.GetAstPointForDist(aPt.X).Prov / aWidth
                    ' A region without quads falls back to the object's covers.
                    Dim aCovT As Double = myMatProps.CoverT
                    Dim aCovB As Double = myMatProps.CoverB
                    If aDR.TopQuads.Count > 0 Then aCovT = aDR.TopQuads(1).CoverTop
                    If aDR.BotQuads.Count > 0 Then aCovB = aDR.BotQuads(1).CoverBot
                    aProv.Found = True
                    If aDR.LayerID = RebarStripLayerTypes.StripB Then
                        aProv.T2 = Math.Max(aProv.T2, aTop)
                        aProv.B2 = Math.Max(aProv.B2, aBot)
                        ' Angle and cover come from the last matching region of the layer, while
                        ' the steel values keep the maximum.
                        aProv.T2ang = aAng
                        aProv.B2ang = aAng
                        aProv.T2Cover = aCovT
                        aProv.B2Cover = aCovB
                    Else
                        aProv.T1 = Math.Max(aProv.T1, aTop)
                        aProv.B1 = Math.Max(aProv.B1, aBot)
                        aProv.T1ang = aAng
                        aProv.B1ang = aAng
                        aProv.T1Cover = aCovT
                        aProv.B1Cover = aCovB
                    End If
                End If
            End If
        Next
        Return aProv
    End Function
    '---------------- View Generation Functions ------------------------------------------------------------
    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        '--------- Copy here relevent rebar table from the Model itself -------------------------
        Dim aParent As cDetailedObject = CType(Me.Parent, cDetailedObject)
        ' The first parent view of the same type is copied; when none exists, the view is left
        ' without a drawing.
        For i = 0 To aParent.BaseViews.Count - 1
            If aParent.BaseViews(i).ViewType = inView.ViewType Then
                Dim aView As cDetBaseView = aParent.BaseViews.Item(i)
                Dim fView As cGrView2D = aParent.GetNewViewCopy(aView.IDName, aView.Caption)
                inView.View2D = fView.View2D
                Return FunctionResponse.OK
            End If
        Next
    End Function
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        '--------- Copy here relevent rebar table from the Model itself -------------------------
        Dim aParent As cDetailedObject = CType(Me.Parent, cDetailedObject)
        ' Works like GenerateRebarTableView; copies the parent's first view of the same type.
        For i = 0 To aParent.BaseViews.Count - 1
            If aParent.BaseViews(i).ViewType = inView.ViewType Then
                Dim aView As cDetBaseView = aParent.BaseViews.Item(i)
                Dim fView As cGrView2D = aParent.GetNewViewCopy(aView.IDName, aView.Caption)
                inView.View2D = fView.View2D
                Return FunctionResponse.OK
            End If
        Next
    End Function
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse

    End Function
    '------------------------- Editing Rebar Generation Function ---------------------------------------------------
    Public Overrides Function GenerateRebarPlanForEditing() As FunctionResponse

        Dim aBoundBox As sBounds2D = mySDObj.ComputeBounds

        cAppDet.CurrentDetObj = Me
        cAppDet.CurrentDetObj.MemberType = MemberTypes.Mat
        Dim noRegs As Integer
        Dim i As Integer
        Dim j As Integer
        Dim aMaxDist As Double
        Dim aRefLine As sLine3D
        Dim aRefPoint As sPoint3D
        Dim aBounds3D As New sBounds3D(0, 0, 0, 0, 0, 0)
        aMaxDist = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        ' The editing plan is a standalone view, not one of BaseViews, at the default slab scale.
        Dim aView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Reinforcement Plan", _
                                      MemberDetViewTypes.Plan, aMaxDist, aMaxDist, aBounds3D, _
                                      Me, aRefLine, aRefPoint)
        '---------------------------------------------
        Call GeneratePlanView(aView)
        ' The plan with the bar callouts of both layers; a cached plan is reused when one exists.
        Call Me.AddRebarsToPlanView(aView, False, True, True)

        ' The strip region outlines are added so regions can be picked in the editor.
        Dim aRebarAxsView As sView2D = AddRebearRegionsToPlanView(aView)
        aView.AddToView2D(aRebarAxsView)
        aView.FinalizeView2D()

        myEditingView = New cGrView2D
        myEditingView.IsCurrent = True
        myEditingView.View2D = aView.View2D
        myEditingView.View2D.AssignDrawPropertiesFromViewOpts()
        myEditingView.View2D.AssignTextPropertiesFromViewOpts()
        ' The object's projected bounds follow the editing plan.
        ProjectedBounds = myEditingView.View2D.Bounds


        noRegs = myDetRegions.Count
        ' The backup has one slot per region, indexed like myDetRegions, holding the bar extents
        ' of every peak of the top quads and then the bottom quads, which is what a cancel
        ' restores.
        ReDim myBackUpExts(noRegs)
        For i = 1 To noRegs
            For k = 1 To myDetRegions(i).TopQuads.Count
                For j = 1 To myDetRegions(i).TopQuads(k).AstProf.Peaks.Count
                    myBackUpExts(i).Add(myDetRegions(i).TopQuads(k).AstProf.Peaks(j).BarExts)
                Next
            Next
            For k = 1 To myDetRegions(i).BotQuads.Count
                For j = 1 To myDetRegions(i).BotQuads(k).AstProf.Peaks.Count
                    myBackUpExts(i).Add(myDetRegions(i).BotQuads(k).AstProf.Peaks(j).BarExts)
                Next
            Next
        Next
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' One outline per region, shrunk by 12 and turned back into plan.
    ''' </summary>
    Private Function AddRebearRegionsToPlanView(ByVal inView As cDetBaseView) As sView2D
        Dim aBarLayerView As New sView2D("Test")
        Dim noRegs As Integer = myDetRegions.Count
        Dim aDReg As sDetailRegionMat
        Dim i As Integer
        For i = 1 To noRegs
            aDReg = myDetRegions(i)
            Dim aPolyg As sPolygon2D = aDReg.OLine.Duplicate
            Dim aRot As Double = aDReg.CLOrginal.AngleDeg

            aPolyg.ClosePolygon()
            ' The outline is shrunk and rotated about the strip-frame origin before the move to
            ' the centre-line start.
            aPolyg.Expand(-12)
            aPolyg.Rotate(-aRot)
            ' The name pads the region index to three digits, so region 7 gets "DR007";
            ' SetDetRegion finds the outline by this name.
            aPolyg.IDName = "DR" & Format(i, "00#")
            aPolyg.Move(aDReg.CLOrginal.Pt1.X, aDReg.CLOrginal.Pt1.Y)
            Dim aDispTag As String
            ' Layer B regions get their own display tag; every other layer is drawn like layer A.
            Select Case aDReg.LayerID
                Case RebarStripLayerTypes.StripA
                    aDispTag = RCDetViewItems.RebarStripsA.ToString
                Case RebarStripLayerTypes.StripB
                    aDispTag = RCDetViewItems.RebarStripsB.ToString
                Case Else
                    aDispTag = RCDetViewItems.RebarStripsA.ToString
            End Select
            aPolyg.DispTag = aDispTag
            aBarLayerView.Areas.Add(aPolyg)
        Next
        Return aBarLayerView
    End Function
    '------------------------- New Functions for Editing --------------------
    Public Overrides ReadOnly Property CurrentDetRegion() As cDetRegionSlab
        Get
            Return myCurrDetRegion
        End Get
    End Property
    ''' <summary>
    ''' The regions of layer inLayer by name (the strip's, with "(Seg-n)" for a strip of several
    ''' segments), each tagged with its index in myDetRegions; the list is 1-based whatever
    ''' inZeroBased.
    ''' </summary>
    Public Overrides Function GetDetRegionList(ByVal inZeroBased As Boolean, ByVal inLayer As RebarStripLayerTypes) As sSelectableList
        Dim aList As New sSelectableList(0)
        For i = 1 To myDetRegions.Count
            If myDetRegions(i).LayerID = inLayer Then aList.Add(myDetRegions(i).IDName, False, i.ToString)
        Next
        Return aList
    End Function
    ''' <summary>
    ''' Region inIndex of myDetRegions becomes the current one; it shares the region's quads and
    ''' bars, so its edits are the region's. Its outline in the editing plan (DR###) is drawn red.
    ''' </summary>
    Public Overrides Sub SetDetRegion(ByVal inIndex As Integer)
        ' Requires the editing plan built by GenerateRebarPlanForEditing. If no outline matches
        ' the index, the previous outline stays current; if several match, the last one wins.
        myCurrDetRegion = New cDetRegionMat(myDetRegions(inIndex), Me)
        myCurrDetRegion.Caption = myDetRegions(inIndex).IDName
        With myEditingView.View2D.Areas
            For i = 1 To .Count
                If .Polygon(i).IDName = "DR" & Format(inIndex, "00#") Then myCurrDetRegOL = .Polygon(i)
            Next
        End With
        myCurrDetRegOL.DrawProps = New sDrawProperties(Color.Red, 2)
        ' The "OK" tag is the flag Draw2D checks before painting the highlight.
        myCurrDetRegOL.DispTag = "OK"
    End Sub
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As Viewer.cGraphicViewerGDI) As Boolean
        '-------------------------- Draw the Rebar Stuff from Slab Detailer -------------
        myEditingView.AssignViewPropsFromViewOpts()
        myEditingView.Draw2D(inPaper, inViewer)
        If (myCurrDetRegOL.DispTag = "OK") Then
            myCurrDetRegOL.Draw2D(inPaper, inViewer)
        End If
    End Function
    Public Overrides Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(ByVal inValue As Boolean)
            ' The Try lets selection changes go through even when no region has been set; the base
            ' flag is updated in every case.
            Try
                myCurrDetRegion.Selected = inValue
                If Not inValue Then
                    Me.myCurrDetRegOL.DispTag = ""
                End If
            Catch ex As Exception

            End Try
            MyBase.Selected = inValue
        End Set
    End Property
    '---------------------------------- Miscellaneous Functions -----------------------------------
    Protected Overrides Sub WriteLocalObjectsToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
        ' The tags written here must match those ReadLocalObjectsFromXML looks for.
        Me.mySDObj.WriteToXML(inFile, inTabs, "SDSlabObject")
        myDetRegions.XMLTag = "DetailRegionsMat"
        myDetRegions.WriteToXML(inFile, inTabs)
    End Sub
    ''' <summary>
    ''' Reads back what WriteLocalObjectsToXML writes: the slab object and the detail regions.
    ''' </summary>
    Protected Overrides Sub ReadLocalObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
        With inFile
            ' Lines are read until the given end tag or the end of the file; unknown tags are
            ' skipped.
            Do Until .EOF
                .ReadNextLine()
                Select Case .TagText
                    Case "SDSlabObject" : Me.mySDObj.ReadFromXML(inFile, .TagTextEnd)
                    Case "DetailRegionsMat"
                        myDetRegions.XMLTag = "DetailRegionsMat"
                        myDetRegions.ReadFromXML(inFile, .TagTextEnd)
                    Case inEndTag : Exit Do
                End Select
            Loop
        End With
    End Sub
    Public Overrides Function ApplyEditedRebarsToCurrent() As FunctionResponse
        ' Edited regions are synchronised with the earlier set, then the bar marks are assigned
        ' again.
        Call SynchoriseRebarRegions(myOldDetRegions)
        Call GenerateRebarSchedule()
        Return FunctionResponse.OK
    End Function
    '------------------------- Rebar and Mesh Functions ----------------------------------------------
    Public Overrides Function GenerateRebarCage() As FunctionResponse
        ' The cage is rebuilt only when it is stale; GenerateRebars and UpdateRebarsAfterEditing
        ' mark it stale.
        If myHas3DView Then

        Else
            Call Generate3DView()
        End If
    End Function
    Public Overrides Function GetRebarCage() As sRebarPlines3D
        ' Returns the global mesh that Generate3DView fills through Transform.
        Return myMeshGlobal.Rebars
    End Function
    Public Overrides Function GetConcreteSurfaces() As sGMAreas
        Return myMeshGlobal.Quads
    End Function
    Private Function Generate3DView() As FunctionResponse
        Dim aRebarTag As String = RCDetViewItems.RebarSlabPlanTop.ToString
        Dim allRebars As sRebarPlines3D = GetPlinesFromAllRebars()
        ' The local mesh is restarted and filled with every bar, then Transform is called;
        ' GetRebarCage and GetConcreteSurfaces read myMeshGlobal.
        myMeshLocal.Initialize()
        myMeshLocal.AddRebars(allRebars.Items)
        Me.Transform()
        myHas3DView = True

    End Function
    Private Function GetPlinesFromAllRebars() As sRebarPlines3D


        Dim showTopBars As Boolean = True
        Dim showBotBars As Boolean = True

        Dim noRegs As Integer = myDetRegions.Count
        ' Space is preallocated for 200 bars per region. AddToRebar3DPlines advances noBars, and
        ' the list is trimmed to it afterwards.
        Dim noBars As Integer = noRegs * 200

        Dim aPolys As New sRebarPlines3D(noBars)
        noBars = 0
        For i = 1 To noRegs
            Dim aDReg As sDetailRegionMat = myDetRegions(i)
            Dim aPx As Double = aDReg.CLOrginal.Pt1.X
            Dim aPY As Double = aDReg.CLOrginal.Pt1.Y
            Dim aRot As Double = -aDReg.CLOrginal.AngleDeg

            If showTopBars Then
                Dim aNum1 As Integer = aDReg.TopQuads.Count
                For j = 1 To aNum1
                    Dim aQuad As sDetailTrapezoid = aDReg.TopQuads(j)
                    ' Duplicated before being moved into plan, so the stored bars stay in the
                    ' strip frame.
                    Dim aCL As sRebarShapeClines = aQuad.BarLines.Duplicate
                    aCL.Rotate(aRot)
                    aCL.Move(aPx, aPY)
                    aCL.AssignDispTag(RCDetViewItems.RebarSlabPlanTop.ToString)
                    ' Each 3D bar records its layer, its member kind and the strip it came from.
                    aCL.AddToRebar3DPlines(aPolys, noBars, Rebar3DLocation.TopBar, Rebar3DMemberType.SlabStrip, _
                                           aDReg.StripID, aDReg.StripModelID)
                Next
            End If

            '-------------------- Get the Bot Bars in the Plan ---------------
            If showBotBars Then
                Dim aNum1 As Integer = aDReg.BotQuads.Count
                For j = 1 To aNum1
                    Dim aQuad As sDetailTrapezoid = aDReg.BotQuads(j)
                    Dim aCL As sRebarShapeClines = aQuad.BarLines.Duplicate
                    aCL.Rotate(aRot)
                    aCL.Move(aPx, aPY)
                    aCL.AssignDispTag(RCDetViewItems.RebarSlabPlanBot.ToString)
                    aCL.AddToRebar3DPlines(aPolys, noBars, Rebar3DLocation.BotBar, Rebar3DMemberType.SlabStrip, _
                                            aDReg.StripID, aDReg.StripModelID)
                Next
            End If
        Next
        ReDim Preserve aPolys.Items(noBars)
        Dim aScale As Double = my3DModelScale
        ' A model scale other than 1 is applied uniformly to all three axes.
        If aScale <> 1 Then
            aPolys.Scale(aScale, aScale, aScale)
        End If
        Return aPolys
    End Function
    ''' <summary>
    ''' Groups the slab plan polygons (waffles excluded) into level planes sorted highest first,
    ''' adds the openings as holes on every plane, and with inAddBeams adds each beam web as a hole
    ''' on the nearest plane that contains its centroid.
    ''' </summary>
    Private Function GenerateZPlanesFor3DView(ByVal inAddSlabs As Boolean, ByVal inAddBeams As Boolean) As sObjectsAtZPlane()
        '----------- Generate the Polygons of Slabs -------------------------
        Dim aPgs As sPolygons2D = GetPlanPolygonsFor3D(inAddSlabs, False, inAddBeams)
        Dim noPgs As Integer = aPgs.Count
        Dim noPlanes As Integer = 0
        Dim aPgsOrg() As sPolygons2D
        Dim aLevels() As Double
        Dim aPlanes() As sObjectsAtZPlane
        ReDim aPlanes(noPlanes)
        ReDim aLevels(noPlanes)
        If noPgs > 0 Then
            '---- First find the different layers available --------------
            For i = 1 To noPgs
                Dim aFound As Boolean = False
                Dim az As Double = aPgs(i).LevelZ
                For j = 1 To noPlanes
                    If cApp.IsEqual(az, aLevels(j)) Then
                        aFound = True
                        Exit For
                    End If
                Next
                If Not aFound Then
                    noPlanes += 1
                    ReDim Preserve aLevels(noPlanes)
                    aLevels(noPlanes) = az
                End If
            Next
            '---- Sort them on the basis of size ------------------------------------
            Array.Sort(aLevels, 1, noPlanes)
            Array.Reverse(aLevels, 1, noPlanes)
            '---- Pass them into different planes

            ReDim aPgsOrg(noPlanes)
            ReDim aPlanes(noPlanes)
            For i = 1 To noPlanes
                aPlanes(i).ZLevel = aLevels(i)
                For j = 1 To noPgs
                    If cApp.IsEqual(aLevels(i), aPgs(j).LevelZ) Then
                        aPgsOrg(i).Add(aPgs(j).Duplicate)
                        aPlanes(i).Pgs.Add(aPgs(j).Duplicate)
                    End If
                Next
            Next
        End If
        '-------- Now Create the Openings and generate them as a GlobalArea for the mesh ----
        noPgs = mySDObj.Openings.Count
        Dim k1 As Integer
        noPlanes = aPlanes.GetUpperBound(0)
        For j = 1 To noPgs
            Dim aSlabOpening As sSDOpeningOutline = mySDObj.Openings(j)
            Dim aHole As sPolygon2D = aSlabOpening.MidPlane.Duplicate
            Call aHole.CheckAndFix()
            aHole.IsHole = True
            For i = 1 To noPlanes
                k1 = aPlanes(i).Pgs.Count + 1
                ReDim Preserve aPlanes(i).Pgs.Polygons(k1)
                aPlanes(i).Pgs(k1) = aHole
            Next
        Next

        '------------ Generate the Polygons of Beams -------------------------
        If inAddBeams Then
            noPgs = mySDObj.ContBeams.Count
            For j = 1 To noPgs
                Dim aBeamPgs As sPolygons2D = mySDObj.ContBeams(j).GetWebPolygonsInPlan
                For i = 1 To aBeamPgs.Count
                    Dim aPt As sPoint2D = aBeamPgs(i).Centroid
                    ' W carries the web's level, which GetNearestPlaneIDForPoint compares with
                    ' each plane's level.
                    aPt.W = aBeamPgs(i).LevelZ
                    Dim aPlaneID As Integer = GetNearestPlaneIDForPoint(aPlanes, aPt)
                    If aPlaneID > 0 Then
                        Dim abpg As sPolygon2D = aBeamPgs(i).Duplicate
                        abpg.CheckAndFix()
                        abpg.IsHole = True
                        k1 = aPlanes(aPlaneID).Pgs.Count + 1
                        ReDim Preserve aPlanes(aPlaneID).Pgs.Polygons(k1)
                        aPlanes(aPlaneID).Pgs(k1) = abpg
                    End If
                Next
            Next
        End If
        Return aPlanes
    End Function
    ''' <summary>
    ''' For each plane, the first polygon, expanded by 2, that contains the point counts. The plane
    ''' with the smallest non-zero level difference wins. A point at W -10 inside planes at 0 and
    ''' -30 gives differences 10 and 20 and picks the plane at 0. A plane at exactly the point's
    ''' level is never picked, and 0 means none found.
    ''' </summary>
    Private Function GetNearestPlaneIDForPoint(ByVal inPlanes() As sObjectsAtZPlane, ByVal inPt As sPoint2D) As Integer
        Dim k As Integer = 0
        Dim aDoubles() As Double
        Dim aInts() As Integer
        ReDim aDoubles(k)
        ReDim aInts(k)
        For j = 1 To inPlanes.GetUpperBound(0)
            For i = 1 To inPlanes(j).Pgs.Count
                Dim aPg As sPolygon2D = inPlanes(j).Pgs(i).Duplicate()
                aPg.Expand(2)
                If aPg.CheckPointInside(inPt) Then
                    k += 1
                    ReDim Preserve aDoubles(k)
                    ReDim Preserve aInts(k)
                    aDoubles(k) = Math.Abs(inPt.W - inPlanes(j).ZLevel)
                    aInts(k) = j
                    Exit For
                End If
            Next
        Next
        If k > 0 Then
            Dim aID As Integer = 0
            Dim aHLev As Double = 100000000.0
            For i = 1 To k
                If aDoubles(i) > 0 And aDoubles(i) < aHLev Then
                    aHLev = aDoubles(i)
                    aID = aInts(i)
                End If
            Next
            Return aID
        End If
        Return 0
    End Function
    ''' <summary>
    ''' The flags choose which of slabs, waffles (as two faces each) and beams go into the list.
    ''' </summary>
    Private Function GetPlanPolygonsFor3D(ByVal inAddSlabs As Boolean, ByVal inAddWaffles As Boolean, ByVal inAddBeams As Boolean) As sPolygons2D

        Dim i As Integer
        Dim SlabCount As Integer = 100
        Dim PgsOut As New sPolygons2D(SlabCount)
        SlabCount = 0

        '------------ Generate the Polygons of Slabs -------------------------
        If inAddSlabs Then
            Dim n As Integer = mySDObj.Slabs.Count
            For k = 1 To n
                Dim aSlab As sSDSlabOutline = mySDObj.Slabs(k)
                Dim aPgs As sPolygons2D = aSlab.GetPolygonsInPlan
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, _
                                        aSlab.SectionType.ToString)
                Next
            Next
        End If
        '------------ Generate the Polygons of Waffles -------------------------
        If inAddWaffles Then
            Dim n As Integer = mySDObj.Waffles.Count
            For k = 1 To n
                Dim aWaffle As sSDWaffleOutline = mySDObj.Waffles(k)
                Call AddPolygonFace(PgsOut, SlabCount, aWaffle.MidPlane, aWaffle.OffsetZ, aWaffle.SectionType.ToString)
                Call AddPolygonFace(PgsOut, SlabCount, aWaffle.MidPlane, aWaffle.OffsetZ - aWaffle.Depth, aWaffle.SectionType.ToString)
            Next
        End If
        '------------ Generate the Polygons of Beams -------------------------
        If inAddBeams Then
            Dim n As Integer = mySDObj.ContBeams.Count
            For k = 1 To n
                Dim aPgs As sPolygons2D = mySDObj.ContBeams(k).GetPolygonsInPlan(mySDObj.Slabs)
                For i = 1 To aPgs.Count
                    Call AddPolygonFace(PgsOut, SlabCount, aPgs(i), aPgs(i).LevelZ, "Beams")
                Next
            Next
        End If
        '----- Make the correct size to store all the Polygons --------------------
        ReDim Preserve PgsOut.Polygons(SlabCount)
        Return PgsOut
    End Function
End Class
