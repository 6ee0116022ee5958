''' <summary>
''' Detailing of the example models (examples/safe, examples/etabs) and of small models written here:
''' slabs, mats, footings and tendons (part A); beams, column stacks, wall groups, rebar shapes and
''' the schedule (part B). The SAFE file reader takes no design strips or tendons, so those models
''' are handed over as an analysis program hands them to the detailer (an sSDModel to
''' cDetailerMain.RunDetailing), the strips read by their own reader.
''' </summary>
Public Class DetailingTests

#Region " Models "

    ''' <summary>Starts the program for SAFE and details the model as the host hands it over.</summary>
    Private Function Detail(ByVal inModel As sSDModel) As cDetailedModel
        StartApp("SAFE")
        cAppDet.Detailer = New cDetailerSAFE
        Return New cDetailerMain().RunDetailing(inModel, Nothing, DetailingRunOpts.NewModelRunNew)
    End Function

    ''' <summary>Starts the program on an example activation and details its model file.</summary>
    Private Function DetailExample(ByVal inProg As String) As cDetailedModel
        StartApp(inProg)
        If inProg = "SAFE" Then cAppDet.Detailer = New cDetailerSAFE Else cAppDet.Detailer = New cDetailerETABS
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Return cAppDet.DetModel
    End Function

    ''' <summary>The SAFEDetailingModel node of inXml, and its RebarStrips node.</summary>
    Private Function ReadModel(ByVal inXml As String) As sSDModel
        Dim tModel As New sSDModel
        Dim tName As String = Path.GetTempFileName()
        File.WriteAllText(tName, inXml)
        Dim tFile As New cXMLFile(tName, OpenMode.Input)
        Do Until tFile.EOF
            tFile.ReadNextLine()
            Select Case tFile.TagText
                Case "SAFEDetailingModel" : tModel.ReadFromXML(tFile, "/SAFEDetailingModel")
                Case "RebarStrips" : tModel.RebarStrips.ReadFromXML(tFile, "/RebarStrips")
            End Select
        Loop
        tFile.CloseFile()
        File.Delete(tName)
        Return tModel
    End Function

    Private Shared Function ExampleXml() As String
        Return File.ReadAllText(RepoPath("examples/safe/model.xml"))
    End Function

    ''' <summary>
    ''' A one-segment design strip of width inW from (inX1, inY1) to (inX2, inY2); inStations holds
    ''' "distance,top steel,bottom steel" per station, ";"-separated, steel over the strip width.
    ''' </summary>
    Private Shared Function Strip(ByVal inID As String, ByVal inLayer As String, ByVal inX1 As Double, ByVal inY1 As Double,
                                  ByVal inX2 As Double, ByVal inY2 As Double, ByVal inW As Double, ByVal inStations As String) As String
        Dim tS As String = "<RebarStrip>" & vbLf & "<ModelID>" & inID & "</ModelID>" & vbLf & "<IDName>" & inID & "</IDName>" & vbLf &
            "<LayerID>" & inLayer & "</LayerID>" & vbLf & "<DsnType>ColStrip</DsnType>" & vbLf &
            "<CovTop>0.75</CovTop>" & vbLf & "<CovBot>0.75</CovBot>" & vbLf & "<RebarFy>60</RebarFy>" & vbLf &
            "<Segments>" & vbLf & "<Segment>" & vbLf & "<IDName>" & inID & "-1</IDName>" & vbLf &
            String.Format("<Pt1 X=""{0}"" Y=""{1}"" WL=""{2}"" WR=""{2}""/>", inX1, inY1, inW / 2) & vbLf &
            String.Format("<Pt2 X=""{0}"" Y=""{1}"" WL=""{2}"" WR=""{2}""/>", inX2, inY2, inW / 2) & vbLf & "<StripPoints>" & vbLf
        For Each tSt As String In inStations.Split(";"c)
            Dim v() As String = tSt.Split(","c)
            tS &= "<RebarStripPoint>" & vbLf & "<Dist>" & v(0) & "</Dist>" & vbLf & "<W>" & inW & "</W>" & vbLf &
                "<AstT>" & v(1) & "</AstT>" & vbLf & "<AstB>" & v(2) & "</AstB>" & vbLf & "</RebarStripPoint>" & vbLf
        Next
        Return tS & "</StripPoints>" & vbLf & "</Segment>" & vbLf & "</Segments>" & vbLf & "</RebarStrip>" & vbLf
    End Function

    Private Shared Function Outline(ByVal inCap As String, ByVal inType As String, ByVal inT As Double,
                                    ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As String
        Dim tPts As String = ""
        For Each p As Double() In {New Double() {inX1, inY1}, New Double() {inX2, inY1}, New Double() {inX2, inY2}, New Double() {inX1, inY2}, New Double() {inX1, inY1}}
            tPts &= "<Point2DFull>" & vbLf & "<X>" & p(0) & "</X>" & vbLf & "<Y>" & p(1) & "</Y>" & vbLf & "</Point2DFull>" & vbLf
        Next
        Return "<SDSlabOutline>" & vbLf & "<Caption>" & inCap & "</Caption>" & vbLf & "<SectionType>" & inType & "</SectionType>" & vbLf &
            "<Thickness>" & inT & "</Thickness>" & vbLf & "<RCMaterialProps>" & vbLf & "<CoverB1>3</CoverB1>" & vbLf & "<CoverT1>2</CoverT1>" & vbLf &
            "<ConcFc>4</ConcFc>" & vbLf & "<RebarFy>60</RebarFy>" & vbLf & "</RCMaterialProps>" & vbLf &
            "<MidPlane>" & vbLf & "<Points2D>" & vbLf & tPts & "</Points2D>" & vbLf & "</MidPlane>" & vbLf & "</SDSlabOutline>" & vbLf
    End Function

    Private Shared Function Column(ByVal inID As String, ByVal inX As Double, ByVal inY As Double) As String
        Return "<RCColumn>" & vbLf & "<ModelID>" & inID & "</ModelID>" & vbLf & "<IDName>" & inID & "</IDName>" & vbLf & "<Height>144</Height>" & vbLf &
            "<Location>Below</Location>" & vbLf & "<Center X=""" & inX & """ Y=""" & inY & """/>" & vbLf & "<SDBeamXS>" & vbLf &
            "<ShapeID>Rectangular</ShapeID>" & vbLf & "<BotB>18</BotB>" & vbLf & "<Depth>18</Depth>" & vbLf & "<TopB>18</TopB>" & vbLf &
            "<WebT>18</WebT>" & vbLf & "</SDBeamXS>" & vbLf & "</RCColumn>" & vbLf
    End Function

    ''' <summary>
    ''' Steel reported (GetProvidedReinforcementSlab) at the stations of a strip, per unit width,
    ''' against the steel the strip asks for there: each item is {reported top, top asked, reported
    ''' bottom, bottom asked}. inAlongY takes the strip along Y at inAt (layer B, T2/B2).
    ''' </summary>
    Private Function SteelAtStations(ByVal inModel As cDetailedModel, ByVal inStations As String, ByVal inW As Double,
                                     ByVal inAt As Double, ByVal inStart As Double, ByVal inAlongY As Boolean) As List(Of Double())
        Dim tSt() As String = inStations.Split(";"c)
        Dim n As Integer = tSt.Length
        Dim x(n), y(n), T1(n), T2(n), B1(n), B2(n), a1(n), a2(n), a3(n), a4(n), c1(n), c2(n), c3(n), c4(n) As Double
        For i As Integer = 1 To n
            Dim d As Double = inStart + CDbl(tSt(i - 1).Split(","c)(0))
            If inAlongY Then x(i) = inAt : y(i) = d Else x(i) = d : y(i) = inAt
        Next
        Assert.True(inModel.GetProvidedReinforcementSlab(n, x, y, T1, T2, B1, B2, a1, a2, a3, a4, c1, c2, c3, c4))
        Dim tOut As New List(Of Double())
        For i As Integer = 1 To n
            Dim v() As String = tSt(i - 1).Split(","c)
            If inAlongY Then
                Assert.Equal(90.0, a2(i), 6)
                tOut.Add(New Double() {T2(i), CDbl(v(1)) / inW, B2(i), CDbl(v(2)) / inW})
            Else
                Assert.Equal(0.0, a1(i), 6)
                tOut.Add(New Double() {T1(i), CDbl(v(1)) / inW, B1(i), CDbl(v(2)) / inW})
            End If
        Next
        Return tOut
    End Function

    Private Shared Sub AssertCovers(ByVal inSteel As List(Of Double()))
        For Each s As Double() In inSteel
            Assert.True(s(0) >= s(1) - 0.000001, String.Format("top {0} < {1}", s(0), s(1)))
            Assert.True(s(2) >= s(3) - 0.000001, String.Format("bottom {0} < {1}", s(2), s(3)))
        Next
    End Sub

#End Region

#Region " Part A: slabs, mats, footings, tendons "

    ' Column strip along grid 2 (layer A, spans 300 between columns) and along grid B (layer B).
    Private Const myStripA As String = "0,1.5,0.2;60,0.6,0.6;120,0,1.2;150,0,1.6;180,0,1.2;240,0.8,0.5;300,3.0,0.2;360,0.8,0.5;420,0,1.2;450,0,1.6;480,0,1.2;540,0.6,0.6;600,1.5,0.2"
    Private Const myStripB As String = "0,1.5,0.2;60,0.6,0.6;120,0,1.4;180,0.6,0.6;240,3.0,0.2;300,0.6,0.6;360,0,1.4;420,0.6,0.6;480,1.5,0.2"

    <Fact>
    Public Sub SlabColumnStripsGetTopAndBottomBarsCoveringTheSteelAsked()
        Dim tXml As String = ExampleXml() & "<RebarStrips>" & vbLf & Strip("CSA", "StripA", 0, 240, 600, 240, 120, myStripA) &
            Strip("CSB", "StripB", 300, 0, 300, 480, 120, myStripB) & "</RebarStrips>" & vbLf
        Dim tDet As cDetailedModel = Detail(ReadModel(tXml))
        Dim tSlab As cDetObjSlabRC = tDet(DetModelTypes.Slabs).DetObjects.Item(0)
        Assert.True(tSlab.IsRebarGenerated)

        ' Every station of both strips gets at least the steel asked, top and bottom, in the
        ' strip's own layer and direction.
        AssertCovers(SteelAtStations(tDet, myStripA, 120, 240, 0, False))
        AssertCovers(SteelAtStations(tDet, myStripB, 120, 300, 0, True))

        ' Away from the strips no bars are reported.
        Dim x() As Double = {0, 100}, y() As Double = {0, 100}
        Dim T1(1), T2(1), B1(1), B2(1), a1(1), a2(1), a3(1), a4(1), c1(1), c2(1), c3(1), c4(1) As Double
        Assert.False(tDet.GetProvidedReinforcementSlab(1, x, y, T1, T2, B1, B2, a1, a2, a3, a4, c1, c2, c3, c4))
        Assert.Equal(0.0, T1(1) + T2(1) + B1(1) + B2(1))

        ' A strip that gives its second bar no share of the bars draws them all as its first bar,
        ' and the schedule counts them there too.
        Dim tExt As New sRebarExtentStrip("S", New sRebarShape("#4", 0.5), 10, New sLine2D(0, 0, 120, 0), 60, 40, 0, 120, 0.5, 0.5, 0)
        tExt.Rebar2 = New sRebarShape("#5", 0.625)
        tExt.Bar1Perc = 0
        Dim tObj As New cDetailedObject
        tExt.AssignBarMark(tObj, 1)
        Assert.Equal({"#4x" & tExt.NumbBars1()}, tObj.GetRebarSchedule().Items.Skip(1).Select(Function(r) r.BarShape.Desig & "x" & r.Numbers).ToArray())
    End Sub

    ' A strip's steel profile drawn, filled or bounded for its minimum steel takes the Min values.
    <Fact>
    Public Sub AstProfileOfTheMinimumSteelIsDrawnFromItsMinValues()
        Dim tProf As New sSDAstProfile
        ReDim tProf.Points(2)
        tProf.Points(1) = New sSDAstPoint(0, 1.5, 2.0) : tProf.Points(1).Min = 0.2
        tProf.Points(2) = New sSDAstPoint(60, 0.6, 0.8) : tProf.Points(2).Min = 0.4
        Assert.Equal({0.2, 0.4}, {tProf.ToPolyline(1, AstProfileTypes.Minimum).Points(1).Y, tProf.ToPolyline(1, AstProfileTypes.Minimum).Points(2).Y})
        Assert.Equal({0.2, 0.4}, {tProf.ToPolygon(1, AstProfileTypes.Minimum).Points(2).Y, tProf.ToPolygon(1, AstProfileTypes.Minimum).Points(3).Y})
        Dim tB As sBounds1D = tProf.GetMaxMinAst(AstProfileTypes.Minimum)
        Assert.Equal({0.2, 0.4}, {tB.Min, tB.Max})
    End Sub

    ' The Slab Rebar Editor on a saved detailing read back: each layer lists its own strips, and
    ' the strip picked becomes the current region, whose bar edits are the slab's own bars.
    <Fact>
    Public Sub SlabRebarEditorListsEachLayersStripsOfASavedDetailingAndEditsThePickedOne()
        Dim tDet As cDetailedModel = Detail(ReadModel(ExampleXml() & "<RebarStrips>" & vbLf & Strip("CSA", "StripA", 0, 240, 600, 240, 120, myStripA) &
            Strip("CSB", "StripB", 300, 0, 300, 480, 120, myStripB) & "</RebarStrips>" & vbLf))
        Dim tSched As Func(Of cDetailedModel, String) = Function(m) String.Join(" ", m(DetModelTypes.Slabs).GetRebarSchedule().Items.Skip(1).Select(
            Function(r) r.BarShape.Mark & "x" & r.Numbers & "=" & r.BarShape.CutLength.ToString("F2")))
        Dim tProj As cDetailedProject = SavedAndReadBack()
        ' The bars read back keep their shapes: the schedule marked from them is the one saved.
        tProj.DetModel(DetModelTypes.Slabs).UpdateRebarsAfterEditing()
        Assert.Equal(tSched(tDet), tSched(tProj.DetModel))
        Dim tSlab As cDetObjSlabRC = tProj.DetModel(DetModelTypes.Slabs).DetObjects.Item(0)
        tSlab.GenerateRebarPlanForEditing()
        Assert.Equal({"CSA"}, tSlab.GetDetRegionList(False, RebarStripLayerTypes.StripA).Values(True))
        Dim tList As sSelectableList = tSlab.GetDetRegionList(False, RebarStripLayerTypes.StripB)
        Assert.Equal({"CSB"}, tList.Values(True))
        tSlab.SetDetRegion(CInt(tList(1).Tag))
        Dim tDR As cDetRegionMat = CType(tSlab.CurrentDetRegion, cDetRegionMat)
        Assert.Equal("CSB", tDR.Caption)
        Dim tExt As sRebarExtentStrip = CType(tDR.DetailedRegion.TopQuads(1).AstProf.Peaks(1).BarExts(1), sRebarExtentStrip)
        tExt.BarDesig = "#6"
        tDR.UpdateRebarExtent(tExt, "Top001|Asp001|Ext001|001")
        tSlab.SetDetRegion(CInt(tList(1).Tag))
        tDR = CType(tSlab.CurrentDetRegion, cDetRegionMat)
        Assert.Equal("#6", CType(tDR.DetailedRegion.TopQuads(1).AstProf.Peaks(1).BarExts(1), sRebarExtentStrip).BarDesig)
        ' OK marks the schedule anew: a strip with no second bar adds no row of 0 bars.
        tProj.DetModel(DetModelTypes.Slabs).UpdateRebarsAfterEditing()
        Assert.DoesNotContain(tProj.DetModel(DetModelTypes.Slabs).GetRebarSchedule().Items.Skip(1), Function(r) r.Numbers = 0)
        ' Picked while another bar's boxes are open (10 of the set's largest size), the bar leaves
        ' that bar's values in them; once its edit opens they show its own count and size, though
        ' its editing call-out shows no count.
        cAppDet.PrefMain.Memb.Slab.SetRebarCallOptsForEditing()
        tDR.GenerateView()
        Dim tViewer As New cGraphicViewerGDI(New Windows.Forms.PictureBox)
        tViewer.TextBox = New Windows.Forms.TextBox With {.Text = "10"}
        tViewer.ComboBox1 = New Windows.Forms.ComboBox
        tViewer.ComboBox1.Items.AddRange(cApp.RebarSet.Designations(True))
        tViewer.ComboBox1.SelectedIndex = tViewer.ComboBox1.Items.Count - 1
        Dim tOpen As String = tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text
        tDR.RebarExtents(0).Selected = True
        tDR.RebarExtents(0).Draw2D(Drawing.Graphics.FromImage(New Drawing.Bitmap(9, 9)), tViewer)
        Assert.Equal(tOpen, tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text)
        Dim tForm As New Windows.Forms.Form
        tForm.Controls.AddRange({tViewer.TextBox, tViewer.ComboBox1})
        tForm.Show()
        tDR.RebarExtents(0).OnDoubleClick(New sMouseMovement, GrViewerModes.SelectGen)
        Assert.Equal(tExt.NumbBarsTot & "-#6", tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text)
        ' A redraw while the count is typed leaves the focus in its box.
        tViewer.TextBox.Focus()
        tDR.RebarExtents(0).Draw2D(Drawing.Graphics.FromImage(New Drawing.Bitmap(9, 9)), tViewer)
        Assert.True(tViewer.TextBox.Focused)
        tForm.Dispose()
        ' Cancel puts back the bars the editor opened on: they show again, and OK marks the same schedule.
        Dim tSchedOK As String = tSched(tProj.DetModel)
        tSlab.GenerateRebarPlanForEditing()
        tSlab.SetDetRegion(CInt(tList(1).Tag))
        tExt.BarDesig = "#5"
        CType(tSlab.CurrentDetRegion, cDetRegionMat).UpdateRebarExtent(tExt, "Top001|Asp001|Ext001|001")
        tProj.DetModel(DetModelTypes.Slabs).UpdateRebarsAfterEditingCancelled()
        tSlab.SetDetRegion(CInt(tList(1).Tag))
        tDR = CType(tSlab.CurrentDetRegion, cDetRegionMat)
        Assert.Equal("#6", CType(tDR.DetailedRegion.TopQuads(1).AstProf.Peaks(1).BarExts(1), sRebarExtentStrip).BarDesig)
        tProj.DetModel(DetModelTypes.Slabs).UpdateRebarsAfterEditing()
        Assert.Equal(tSchedOK, tSched(tProj.DetModel))
    End Sub

    Private Const myMatSt As String = "0,2,1;60,3,0.5;120,1,1.5;180,0,2.5;240,1,1.5;300,3,0.5;360,2,1"
    Private Const myFtgSt As String = "0,0,1.2;20,0,2;40,0,2.4;60,0,2;80,0,1.2"

    ''' <summary>A mat on two columns and a footing on a third, with their design strips.</summary>
    Private Shared Function MatAndFootingXml() As String
        Return "<SAFEDetailingModel>" & vbLf & "<SDSlabOutlines>" & vbLf & Outline("M1", "Mat", 24, 0, 0, 360, 360) &
            Outline("F1", "Footing", 24, 560, -40, 640, 40) & "</SDSlabOutlines>" & vbLf & "<SDRCColumns>" & vbLf &
            Column("C1", 60, 180) & Column("C2", 300, 180) & Column("C3", 600, 0) & "</SDRCColumns>" & vbLf & "</SAFEDetailingModel>" & vbLf &
            "<RebarStrips>" & vbLf & Strip("MA", "StripA", 0, 180, 360, 180, 120, myMatSt) &
            Strip("FA", "StripA", 560, 0, 640, 0, 80, myFtgSt) & Strip("FB", "StripB", 600, -40, 600, 40, 80, myFtgSt) & "</RebarStrips>" & vbLf
    End Function

    <Fact>
    Public Sub MatAndFootingGetTheirBars()
        Dim tDet As cDetailedModel = Detail(ReadModel(MatAndFootingXml()))

        ' The mat is detailed in the slab sub-model, over its strip.
        Dim tMat As cDetailedObject = tDet(DetModelTypes.Slabs).DetObjects.Item(0)
        Assert.IsType(Of cDetObjMatRC)(tMat)
        Assert.True(tMat.IsRebarGenerated)
        AssertCovers(SteelAtStations(tDet, myMatSt, 120, 180, 0, False))

        ' The footing gets bottom bars both ways that carry the 2.4 asked over its 80 width.
        Assert.Equal(1, tDet(DetModelTypes.Footings).DetObjects.Count)
        Dim tFtg As cDetObjFootingRC = tDet(DetModelTypes.Footings).DetObjects.Item(0)
        Assert.True(tFtg.IsRebarGenerated)
        For Each tLayer As Integer In {1, 2}
            Dim tCall As String = tFtg.GetBotBarsInLayer(tLayer)
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(tCall, "^(\d+)-(#\d+)")
            Assert.True(m.Success, tCall)
            Assert.True(CInt(m.Groups(1).Value) * cApp.RebarSet.Area(m.Groups(2).Value) >= 2.4, tCall)
            Dim tProv As sSlabProvidedReinf = tFtg.GetProvidedReinforcement(600, 0)
            Assert.True(If(tLayer = 1, tProv.B1, tProv.B2) >= 2.4 / 80)
        Next

        ' The mats sub-model holds no object (the mat is detailed with the slabs), yet its layout
        ' plan opens, empty.
        Dim tMats As cDetailedSubModel = tDet(DetModelTypes.Mats)
        Dim tPlan As cDetBaseView = Enumerable.Range(0, tMats.BaseViews.Count).Select(Function(i) tMats.BaseViews.Item(i)).First(Function(v) v.ViewType = MemberDetViewTypes.Framing)
        Assert.Equal(0, tMats.GetNewViewCopy(tPlan.IDName, "Mat").View2D.Areas.Count)
    End Sub

    ' A re-run started anew (the start makes the design code) on the model file, synchronized with
    ' the mat's and footing's detailing: their bars are read back and the run lays out its sheets.
    <Fact>
    Public Sub ReRunStartedAnewReadsThePreviousMatAndFooting()
        Detail(ReadModel(MatAndFootingXml()))
        Dim tModel As String = Path.Combine(Path.GetTempPath(), "SelteVoMatFooting.xml")
        File.WriteAllText(tModel, MatAndFootingXml())
        cAppDet.DetActivation.GetFileNameModel = tModel
        cAppDet.DetActivation.PreviousDetFile = Path.ChangeExtension(tModel, ".csdb")
        Call New cDetailerMain().SaveDetailing(cAppDet.DetActivation.PreviousDetFile, True, True, True)
        cAppDet.DetActivation.DetAvailable = True
        cApp.DesignCodeRC = Nothing
        Assert.True(New cDetailerMain().InitializeDetailer(cAppDet.DetActivation))
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Assert.Equal(1, cAppDet.DetModel(DetModelTypes.Footings).DetObjects.Count)
        Assert.True(cAppDet.Drawings.Count > 1)
    End Sub

    <Fact>
    Public Sub TendonGetsItsProfileAndAnchors()
        Dim tModel As sSDModel = ReadModel(ExampleXml())
        Dim tT As New sSDTendon With {.ModelID = "7", .IDName = "T1", .Caption = "T1", .StartType = DetTendonEndTypes.Anchor, .EndType = DetTendonEndTypes.Jack, .IsMaster = True, .MasterID = "1"}
        ' In plan along grid 2 with a bend at grid B; draped low in the spans, high over column B2.
        tT.CLPlan = New sPolyLine2D({New sPoint2D, New sPoint2D(0, 240), New sPoint2D(300, 240), New sPoint2D(300, 480)})
        tT.Curve3D.Points = New sGMPoints(0)
        Dim tCurve()() As Double = {New Double() {0, 240, 4}, New Double() {150, 240, 1.5}, New Double() {300, 240, 6.5},
                                    New Double() {300, 360, 1.5}, New Double() {300, 480, 4}}
        For Each p As Double() In tCurve
            tT.Curve3D.Points.AddNew(p(0), p(1), p(2))
        Next
        tModel.Tendons = New sSDTendons(1)
        tModel.Tendons.Items(1) = tT
        Dim tDet As cDetailedModel = Detail(tModel)

        Dim tTen As cDetailedObject = tDet(DetModelTypes.Tendons).DetObjects.Item(0)
        Dim tBV As cDetBaseView = tTen.BaseViews.Item(0)
        Assert.Equal(MemberDetViewTypes.ElvationTendonCurve, tBV.ViewType)
        Dim tV As sView2D = tTen.GetNewViewCopy(tBV.IDName, "T1").View2D

        ' The profile is the curve developed along the tendon: 0, 150, 300, 420, 540 along, at the
        ' curve's levels, drawn at the view's scales.
        Dim tPL As sPolyLine2D = tV.Plines.Item(1)
        Assert.Equal(RCDetViewItems.TendonCLine.ToString, tPL.DisplayTag)
        Assert.Equal(5, tPL.Points.Count)
        Dim tAlong() As Double = {0, 150, 300, 420, 540}
        For i As Integer = 1 To 5
            Assert.Equal(tAlong(i - 1) / tBV.ScaleX, tPL.Points(i).X - tPL.Points(1).X, 3)
            Assert.Equal((tCurve(i - 1)(2) - tCurve(0)(2)) / tBV.ScaleY, tPL.Points(i).Y - tPL.Points(1).Y, 3)
        Next

        ' An anchor at the start and a jack at the end, each at its end of the profile, pointing
        ' along the tendon.
        Dim tEnds As List(Of sSymbol2D) = tV.Annotations.Items.OfType(Of sSymbol2D).ToList()
        Assert.Equal({Symbol2DTypes.Anchor, Symbol2DTypes.Jack}, tEnds.Select(Function(s) s.SymbType).ToArray())
        Assert.Equal(tPL.Points(1).X, tEnds(0).CLine.Pt1.X, 6)
        Assert.Equal(tPL.Points(2).X, tEnds(0).CLine.Pt2.X, 6)
        Assert.Equal(tPL.Points(5).X, tEnds(1).CLine.Pt1.X, 6)
        Assert.Equal(tPL.Points(4).X, tEnds(1).CLine.Pt2.X, 6)

        ' Saved, and its model read back as File > Open Drawings reads it: the slab keeps its own
        ' caption and the tendon, and the all-tendons plan draws the tendon.
        Dim tProj As cDetailedProject = SavedAndReadBack()
        cAppDet.DetModel = tProj.DetModel
        Dim tSlab As cDetObjectSlab = tProj.DetModel(DetModelTypes.Slabs).DetObjects(0)
        Dim tPlan As sView2D = tProj.DetModel(DetModelTypes.Tendons).GetViews(DetMaterialTypes.RC, MemberDetViewTypes.PlanAllTendons)(0).View2D
        Assert.Equal({"", "T1", "1"}, {tSlab.SDSlabObject.Caption, tSlab.SDSlabObject.Tendons(1).IDName,
                                       If(tPlan.Plines.PLines, {}).Count(Function(p) p.DisplayTag = RCDetViewItems.TendonCLine.ToString).ToString})
        ' It keeps its model ID and its place in its group of similar tendons.
        With tSlab.SDSlabObject.Tendons(1)
            Assert.Equal({"7", "True", "1"}, {.ModelID, .IsMaster.ToString, .MasterID})
        End With
    End Sub

#End Region

#Region " Part B: beams, columns, walls, shapes, schedule "

    ' The example's beams run over 18 in square columns at 0, 300 and 600: faces at 9, 291, 309
    ' and 591, clear spans of 282.
    Private Const myLn As Double = 282

    ' The detailing saved to a file and read back as File > Open Drawings reads its model.
    Private Shared Function SavedAndReadBack() As cDetailedProject
        Dim tName As String = Path.GetTempFileName()
        Call New cDetailerMain().SaveDetailing(tName, True, True, True)
        Dim tProj As New cDetailedProject
        Dim tFile As New cXMLFile(tName, OpenMode.Input)
        tProj.ReadFromXML(tFile, "/" & tProj.XMLTag)
        tFile.CloseFile()
        Return tProj
    End Function

    Private Shared Function BarsOf(ByVal inProf As sSDAstProfile) As List(Of sRebarExtentSingle)
        Dim tBars As New List(Of sRebarExtentSingle)
        For i As Integer = 1 To inProf.Peaks.Count
            For j As Integer = 1 To inProf.Peaks(i).BarExts.Count
                tBars.Add(CType(inProf.Peaks(i).BarExts(j), sRebarExtentSingle))
            Next
        Next
        Return tBars
    End Function

    <Fact>
    Public Sub TwoSpanBeamGetsTopBarsOverTheSupportAndBottomBarsInTheSpansCurtailedByThePreferences()
        Dim tDet As cDetailedModel = DetailExample("SAFE")
        Dim tBeam As cDetObjBeamRC = tDet(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Assert.Equal(New sLine2D(0, 0, 600, 0).Length, tBeam.SDBeamObject.CLine.Length)

        ' The steel reported at each design point covers what the design asks, top and bottom.
        Dim tPts As sSDBeamDesignPoints = ReadModel(ExampleXml()).Beams(1).DesignPts
        Dim tAll As New List(Of sSDBeamDesignPoint)(tPts.Items.Skip(1))
        tAll.AddRange(ReadModel(ExampleXml()).Beams(2).DesignPts.Items.Skip(1))
        Dim n As Integer = tAll.Count
        Dim x(n), y(n), T1(n), B1(n), cT(n), cB(n) As Double
        For i As Integer = 1 To n
            x(i) = tAll(i - 1).X : y(i) = tAll(i - 1).Y
        Next
        Assert.True(tDet.GetProvidedReinforcementBeam(n, x, y, T1, B1, cT, cB))
        For i As Integer = 1 To n
            Assert.True(T1(i) >= tAll(i - 1).AstT, String.Format("top at {0}: {1} < {2}", x(i), T1(i), tAll(i - 1).AstT))
            Assert.True(B1(i) >= tAll(i - 1).AstB, String.Format("bottom at {0}: {1} < {2}", x(i), B1(i), tAll(i - 1).AstB))
        Next

        ' Top bars over the interior support: all run past both faces by FracLen2 of the clear
        ' span, and at least Percent1 of them by FracLen1.
        Dim tTop As sDOBarCurtailRule = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.TopBars.Int1
        Dim tOver As List(Of sRebarExtentSingle) = BarsOf(tBeam.GetTopAstProf).Where(Function(b) b.X1 < 300 And b.X2 > 300).ToList()
        Assert.True(tOver.Sum(Function(b) cApp.RebarSet.Area(b.BarDesig)) >= 1.8)
        Assert.All(tOver, Sub(b) Assert.True(b.X1 <= 291 - tTop.FracLen2 * myLn + 0.01 And b.X2 >= 309 + tTop.FracLen2 * myLn - 0.01))
        Dim tLong As Integer = tOver.Where(Function(b) b.X1 <= 291 - tTop.FracLen1 * myLn + 0.01 And b.X2 >= 309 + tTop.FracLen1 * myLn - 0.01).Count
        Assert.True(tLong >= CInt(tOver.Count * tTop.Percent1 / 100), tLong.ToString)

        ' Bottom bars in each span: at least Percent1 run into both supports (FracLen1 from the
        ' faces), the rest stop no further than FracLen2 of the span from them.
        Dim tBot As sDOBarCurtailRule = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.BotBars.Int1
        For Each tSpan As Double() In {New Double() {9, 291}, New Double() {309, 591}}
            Dim a As Double = tSpan(0), b As Double = tSpan(1)
            Dim tIn As List(Of sRebarExtentSingle) = BarsOf(tBeam.GetBotAstProf).Where(Function(e) e.X1 < (a + b) / 2 And e.X2 > (a + b) / 2).ToList()
            Assert.True(tIn.Sum(Function(e) cApp.RebarSet.Area(e.BarDesig)) >= 1.25)
            Assert.All(tIn, Sub(e) Assert.True(e.X1 <= a + tBot.FracLen2 * myLn And e.X2 >= b - tBot.FracLen2 * myLn))
            Dim tInto As Integer = tIn.Where(Function(e) e.X1 <= a + tBot.FracLen1 * myLn And e.X2 >= b - tBot.FracLen1 * myLn).Count
            Assert.True(tInto >= CInt(tIn.Count * tBot.Percent1 / 100), tInto.ToString)
        Next
    End Sub

    <Fact>
    Public Sub TopBarsOverAnInteriorSupportRunPastBothFacesByTheRuleOfTheLongerAdjacentSpan()
        ' The example beam with its second span cut to 200 (column and end at 500): the support at
        ' 300 has clear spans 282 and 182 on either side.
        Dim tXml As String = ExampleXml().Replace("X=""600"" Y=""0""", "X=""500"" Y=""0""") _
            .Replace("X=""500"" Y=""0"" AstB=""0.45"" AstT=""1"" AstV=""0.022"" Dist=""300""", "X=""500"" Y=""0"" AstB=""0.45"" AstT=""1"" AstV=""0.022"" Dist=""200""") _
            .Replace("X=""375"" Y=""0"" AstB=""0.85"" AstT=""0.54"" AstV=""0.013"" Dist=""75""", "X=""350"" Y=""0"" AstB=""0.85"" AstT=""0.54"" AstV=""0.013"" Dist=""50""") _
            .Replace("X=""450"" Y=""0"" AstB=""1.25"" AstT=""0"" AstV=""0.008"" Dist=""150""", "X=""400"" Y=""0"" AstB=""1.25"" AstT=""0"" AstV=""0.008"" Dist=""100""") _
            .Replace("X=""525"" Y=""0"" AstB=""0.85"" AstT=""0.3"" AstV=""0.013"" Dist=""225""", "X=""450"" Y=""0"" AstB=""0.85"" AstT=""0.3"" AstV=""0.013"" Dist=""150""")
        Dim tBeam As cDetObjBeamRC = Detail(ReadModel(tXml))(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Assert.Equal(500.0, tBeam.SDBeamObject.CLine.Length, 6)
        Dim tTop As sDOBarCurtailRule = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.TopBars.Int1
        Dim tOver As List(Of sRebarExtentSingle) = BarsOf(tBeam.GetTopAstProf).Where(Function(b) b.X1 < 300 And b.X2 > 300).ToList()
        Assert.NotEmpty(tOver)
        Assert.All(tOver, Sub(b) Assert.True(b.X1 <= 291 - tTop.FracLen2 * myLn + 0.01 And b.X2 >= 309 + tTop.FracLen2 * myLn - 0.01, b.X1 & " " & b.X2))
    End Sub

    <Fact>
    Public Sub BeamsGroupedUnderOneMarkGiveTheMasterTheTopSteelTheMembersAsk()
        ' The y = 0 beam asks 3.6 over its interior support; the beams from B3 on are deeper, so
        ' the y = 480 beam (1.8 there) is detailed on its own until the two are grouped under it.
        Dim tXml As String = ExampleXml()
        Dim tAt As Integer = tXml.IndexOf("<Caption>B3</Caption>")
        tXml = tXml.Substring(0, tAt).Replace("AstT=""1.8""", "AstT=""3.6""") & tXml.Substring(tAt).Replace("<Depth>24</Depth>", "<Depth>30</Depth>")
        Dim tDet As cDetailedModel = Detail(ReadModel(tXml))
        Dim tCB As sSDRCContBeams = CType(tDet.GetSDModel(), sSDModel).ContBeams
        Dim tIDs As List(Of Integer) = Enumerable.Range(1, tCB.Count).Where(Function(k) tCB(k).CLine.Pt1.Y = tCB(k).CLine.Pt2.Y).OrderByDescending(Function(k) tCB(k).CLine.Pt1.Y).ToList()
        tDet.GenerateNewGroup(DetModelTypes.BeamsRC, "G1", New String() {"", tIDs(0).ToString, tIDs(1).ToString})
        Dim tBeams As cDetailedObjects = tDet(DetModelTypes.BeamsRC).DetObjects
        Dim tMaster As cDetObjBeamRC = Enumerable.Range(0, tBeams.Count).Select(Function(k) tBeams(k)).OfType(Of cDetObjBeamRC).First(Function(b) b.SequenceID = tCB(tIDs(0)).IDName)
        Assert.True(tMaster.IsMaster)
        Dim tOver As List(Of sRebarExtentSingle) = BarsOf(tMaster.GetTopAstProf).Where(Function(b) b.X1 < 300 And b.X2 > 300).ToList()
        Assert.True(tOver.Sum(Function(b) cApp.RebarSet.Area(b.BarDesig)) >= 3.6)
    End Sub

    <Fact>
    Public Sub StirrupsRunOverEachSpanAndTightenWhereTheShearSteelAskedRises()
        ' The example with more shear steel asked toward the supports (0.03 at the quarter points,
        ' 0.05 at the columns) than the largest spacing gives.
        Dim tXml As String = ExampleXml().Replace("AstV=""0.013""", "AstV=""0.03""").Replace("AstV=""0.022""", "AstV=""0.05""")
        Dim tDet As cDetailedModel = Detail(ReadModel(tXml))
        Dim tBeam As cDetObjBeamRC = tDet(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Dim tPref As sDOBarSelectRuleBeam = cAppDet.PrefMain.Memb.BeamRC.BarSelect
        Dim tRuns As New List(Of sRebarExtentStirrup)
        Dim tWeb As sRebarExtents = tBeam.GetWebRebarExtents
        For i As Integer = 1 To tWeb.Count
            tRuns.Add(CType(tWeb(i), sRebarExtentStirrup))
        Next

        For Each tSpan As Double() In {New Double() {9, 291}, New Double() {309, 591}}
            Dim a As Double = tSpan(0), b As Double = tSpan(1)
            Dim tIn As List(Of sRebarExtentStirrup) = tRuns.Where(Function(r) r.CLine.Pt1.X >= a And r.CLine.Pt2.X <= b).OrderBy(Function(r) r.CLine.Pt1.X).ToList()
            ' The runs cover the span from StartStirrupX off one face to the other, with no gap
            ' wider than the spacing.
            Assert.Equal(a + tPref.StartStirrupX, tIn.First.CLine.Pt1.X, 6)
            Assert.Equal(b - tPref.StartStirrupX, tIn.Last.CLine.Pt2.X, 6)
            For k As Integer = 1 To tIn.Count - 1
                Assert.True(tIn(k).CLine.Pt1.X - tIn(k - 1).CLine.Pt2.X <= Math.Max(tIn(k).Spacing, tIn(k - 1).Spacing) + 0.001)
            Next
            Assert.All(tIn, Sub(r) Assert.True(r.Spacing <= tPref.MaxSpacing))
            ' Where the design asks for shear steel, two legs at the run's spacing give at least that.
            For Each tDP As sSDBeamDesignPoint In ReadModel(tXml).Beams(1).DesignPts.Items.Skip(1).Concat(ReadModel(tXml).Beams(2).DesignPts.Items.Skip(1))
                If tDP.X > a + tPref.StartStirrupX And tDP.X < b - tPref.StartStirrupX Then
                    Dim tRun As sRebarExtentStirrup = tIn.First(Function(r) r.CLine.Pt1.X <= tDP.X + 0.001 And r.CLine.Pt2.X >= tDP.X - tIn(0).Spacing)
                    Assert.True(2 * cApp.RebarSet.Area(tRun.BarDesig) / tRun.Spacing >= tDP.AstV, tDP.X.ToString)
                End If
            Next
            ' The spacing is tightest next to both faces, alike at each end of the span.
            Assert.Equal(tIn.Min(Function(r) r.Spacing), tIn.First.Spacing)
            Assert.Equal(tIn.First.Spacing, tIn.Last.Spacing)
            Assert.True(tIn.First.Spacing < tPref.MaxSpacing)
        Next
    End Sub

    <Fact>
    Public Sub ColumnStackGetsItsBarsAndTies()
        Dim tDet As cDetailedModel = DetailExample("ETABS")
        Dim tStack As cDetObjColumnStackRC = tDet(DetModelTypes.ColumnsRC).DetObjects.Item(0)
        Assert.True(tStack.IsRebarGenerated)
        Dim tCols As sEDColumnsRC = tStack.SDColumnObject.Columns
        Assert.Equal(2, tCols.Count)
        ' A stack as long and turned alike but with fewer columns is not similar.
        Dim tOther As sEDColumnStack = tStack.SDColumnObject
        tOther.Columns = New sEDColumnsRC
        tOther.Columns.Add(tCols(1))
        Assert.False(cApp.CompareObjectsMatch(tStack.SDColumnObject, tOther, False))
        Dim tPref As sDOPrefColumn = cAppDet.PrefMain.Memb.ColumnRC
        For i As Integer = 1 To tCols.Count
            Dim tCol As sEDColumnRC = tCols(i)
            ' The bars the design gives (12-#8), each the story high, on the faces of the 18 in
            ' section at the 2.5 cover, four to a face, evenly spaced.
            Assert.Equal("12-#8", tCol.RebarLayout.TotalBars)
            Assert.Equal(12, tCol.EleBarExts.Count)
            Dim tPos As New List(Of Double())
            For j As Integer = 1 To tCol.EleBarExts.Count
                Dim e As sRebarExtentSingle = tCol.EleBarExts(j)
                Assert.Equal("#8", e.BarDesig)
                Assert.Equal(tCol.Height, e.X2 - e.X1, 6)
                tPos.Add(New Double() {e.Origin.Point.Z, e.Origin.Point.Y})
            Next
            Assert.All(tPos, Sub(p) Assert.Equal(6.5, Math.Max(Math.Abs(p(0)), Math.Abs(p(1))), 6))
            Dim tFace As Double() = tPos.Where(Function(p) Math.Abs(p(1) + 6.5) < 0.001).Select(Function(p) p(0)).OrderBy(Function(v) v).ToArray()
            Assert.Equal(New Double() {-6.5, -2.16667, 2.16667, 6.5}, tFace.Select(Function(v) Math.Round(v, 5)).ToArray())

            ' Ties of the preferred bar at the largest spacing allowed (the least section size or the
            ' preference, whichever is less); the first is a closed tie round all the bars.
            Dim tSp As Double = Math.Min(18, tPref.BarSelect.TMaxSpacing)
            Assert.Equal(cApp.RebarSet.FindMatchingDesig(tPref.BarSelect.PrefTSize) & " @ " & cApp.WorkUnits.ConvertUnitAndFormatNumber(tSp, DataTypes.RebarSpacing), tCol.TransBarCapMid)
            Assert.True(tCol.TieBarExts.Count >= 1)
            Dim tTie As sRebarExtentStirrup = tCol.TieBarExts(1)
            Assert.Equal(RebarShapeCodes.Rectangular, tTie.Rebar.ShapeCode)
            Assert.Equal(tSp, tTie.Spacing, 6)
            Dim tB As New sBounds3D(0)
            tTie.Rebar.Pline.UpdateBounds3D(tB, CoordinateTypes.Model)
            Assert.True(tB.MaxX - tB.MinX >= 13 + 1 And tB.MaxY - tB.MinY >= 13 + 1, String.Format("{0} x {1}", tB.MaxX - tB.MinX, tB.MaxY - tB.MinY))
        Next
        ' Bars 3 in apart or closer along a face get no cross tie: 12 by 24 at the 2.5 cover, three
        ' bars 2 in apart inside each 12 in face and one inside each 24 in face, takes the closed
        ' tie and one L tie across the long faces.
        Dim tClose As sEDColumnRC = tCols(2)
        tClose.XSection.BotB = 12 : tClose.XSection.TopB = 12 : tClose.XSection.Depth = 24
        tClose.RebarLayout.CornerBars = "4-#8" : tClose.RebarLayout.XBarList = "3-#8" : tClose.RebarLayout.YBarList = "1-#8"
        tClose.GenerateBarsInXS()
        Assert.Equal(2, tClose.TieBarExts.Count)
        ' A column turned by its angle stands in plan as the framing plans draw it, a steel one
        ' alike: 12 wide and 24 deep at 30 degrees, it spans 24 cos 30 + 12 sin 30 along X and
        ' 24 sin 30 + 12 cos 30 along Y.
        Dim tTurned As sEDColumnRC = tCols(1)
        tTurned.XSAngle = 30 : tTurned.XSection.BotB = 12 : tTurned.XSection.TopB = 12 : tTurned.XSection.Depth = 24
        Dim tSteel As New sEDColumnHRS With {.CLine = tTurned.CLine, .XSAngle = 30, .XSection = tTurned.XSection}
        For Each tPlan As sPolygons2D In {tTurned.GetPolygonsInPlan(), tSteel.GetPolygonsInPlan()}
            Dim tPB As New sBounds2D(0)
            tPlan.UpdateBounds(tPB)
            Assert.Equal(24 * Math.Cos(Math.PI / 6) + 6, tPB.MaxX - tPB.MinX, 4)
            Assert.Equal(12 + 12 * Math.Cos(Math.PI / 6), tPB.MaxY - tPB.MinY, 4)
        Next
    End Sub

    <Fact>
    Public Sub WallGroupPanelGetsItsBars()
        Dim tDet As cDetailedModel = DetailExample("ETABS")
        Dim tWalls As cDetailedSubModel = tDet(DetModelTypes.WallGroup)
        Dim tWall As cDetObjWallGroupRC = Enumerable.Range(0, tWalls.DetObjects.Count).Select(Function(i) tWalls.DetObjects.Item(i)).OfType(Of cDetObjWallGroupRC).First(Function(w) w.IsRebarGenerated)
        Dim tPanel As sEDWallPanel = tWall.SDWallObject.Panels(1)
        Assert.Equal(240, tPanel.CLine.Length, 6)

        ' The panel's elevation: vertical bars of the section's side bar (#5), as many on a face as
        ' carry the steel ratio asked (at least 0.003) over the panel's length and thickness, spread
        ' over its length; and the horizontal #4 bars at the spacing that carries that ratio (at
        ' least 0.003) on each face.
        Dim tBV As cDetBaseView = Enumerable.Range(0, tWall.BaseViews.Count).Select(Function(i) tWall.BaseViews.Item(i)).First(Function(v) v.ViewType = MemberDetViewTypes.Elevation)
        Dim tV As sView2D = tWall.GetNewViewCopy(tBV.IDName, "P").View2D
        Dim tVer As sLineDotCall = tV.RebarCalls.Items.Skip(1).First(Function(c) c.CallOut.TextPt.Text.EndsWith("-#5"))
        Dim tN As Integer = CInt(tVer.CallOut.TextPt.Text.Split("-"c)(0))
        Assert.Equal(tN, tVer.Lines.Count)
        Assert.True(tN * cApp.RebarSet.Area("#5") >= 0.003 * 240 * 12 / 2)
        Dim tXs() As Double = tVer.Lines.PLines.Skip(1).Select(Function(p) p.Points(1).X * tBV.ScaleX).OrderBy(Function(v) v).ToArray()
        Assert.True(tXs.Last - tXs.First >= 240 - 2 * 2 - 0.01 And tXs.Last - tXs.First <= 240)
        Assert.All(tVer.Lines.PLines.Skip(1), Sub(p) Assert.Equal(144, Math.Abs(p.Points(p.Points.Count).Y - p.Points(1).Y) * tBV.ScaleY, 3))
        Dim tHor As sLineDotCall = tV.RebarCalls.Items.Skip(1).First(Function(c) c.CallOut.TextPt.Text.StartsWith("#4 @ ") And c.Lines.Count > 0)
        Assert.Equal(cApp.RebarSet.Area("#4") / (0.003 * 12 / 2), Val(tHor.CallOut.TextPt.Text.Substring(5)), 0)

        ' In plan the vertical bars along the panel are dots at one spacing, as far from one end
        ' of the panel as from the other.
        Dim tDots() As Double = tPanel.DetQuadsVer(1).GenerateRebarCallsInPlan().Calls(1).Dots.Points.Skip(1).Select(Function(p) p.X).ToArray()
        Assert.True(tDots.Length >= 2)
        Assert.Equal(tDots(0), 240 - tDots.Last, 6)
        Assert.All(Enumerable.Range(1, tDots.Length - 1), Sub(i) Assert.Equal(tDots(1) - tDots(0), tDots(i) - tDots(i - 1), 6))

        ' A column at the panel's end: the quick plan shows the wall's outline beside the column's.
        Dim tColXS As New sSDBeamXS With {.SectionType = ADIBeamSectionTypes.Rectangular, .TopB = 18, .BotB = 18, .Depth = 18}
        Dim tCols As New sSDRCColumns(0)
        tCols.Add(New sSDRCColumn With {.Center = tPanel.CLine.Pt2, .XSection = tColXS})
        Dim tGroup As sEDWallGroup = tWall.SDWallObject
        tGroup.FindAndAddColumns(tCols, 0.01)
        Assert.Equal(1, tGroup.Columns.Count)
        cAppDet.Detailer.UseQuickDetailing = True
        Try
            Assert.True(tGroup.GeneratePlanView().Plines.Count > 0)
        Finally
            cAppDet.Detailer.UseQuickDetailing = False
        End Try
        ' With a second panel turning off that end, as in an L, the column is found on both panels.
        Dim tTurn As sEDWallPanel = tPanel
        tTurn.CLine = New sLine2D(tPanel.CLine.Pt2, New sPoint2D(tPanel.CLine.Pt2.X + 240, tPanel.CLine.Pt2.Y))
        tGroup.Panels.Add(tTurn)
        tGroup.FindAndAddColumns(tCols, 0.01)
        Assert.Equal(2, tGroup.Columns.Count)
        Assert.All(tGroup.Columns.Items.Skip(1), Sub(c) Assert.Equal(tColXS.TopB, c.XSection.TopB))
    End Sub

    <Fact>
    Public Sub WallStackScheduleHoldsTheBarsOfItsElevations()
        Dim tDet As cDetailedModel = DetailExample("ETABS")
        Dim tStack As cDetObjWallStackRC = tDet(DetModelTypes.WallStack).DetObjects.Item(0)
        Dim tSched As sRebarSchedule = tDet(DetModelTypes.WallStack).GetRebarSchedule
        ' Each panel's vertical #5 bars as drawn, and as many again at the far face, each the panel
        ' high; and its horizontal #4 bars drawn at one level, at every level up the panel at the
        ' spacing that carries the least steel ratio (0.003) on each face.
        Dim tVer As Integer = 0, tHor As Integer = 0
        For i As Integer = 1 To tStack.SDWallObject.Panels.Count
            Dim tP As sEDWallPanel = tStack.SDWallObject.Panels(i)
            tVer += 2 * tP.DetQuadsVer.GenerateRebarCallsInElevation(0.3).Calls.Items.Skip(1).Sum(Function(c) c.Lines.Count)
            tHor += tP.DetQuadsHor.GenerateRebarCallsInElevation(0.2).Calls.Items.Skip(1).Sum(Function(c) c.Lines.Count) * CInt(tP.Height / (cApp.RebarSet.Area("#4") / (0.003 * 12 / 2)))
        Next
        Dim tItems = tSched.Items.Skip(1).ToList()
        Assert.True(tVer > 0 And tHor > 0)
        Assert.Equal(tVer, tItems.Where(Function(s) s.BarShape.Desig = "#5" And Math.Abs(s.BarShape.CutLength - 144) < 0.001).Sum(Function(s) s.Numbers))
        Assert.Equal(tHor, tItems.Where(Function(s) s.BarShape.Desig = "#4" And s.BarShape.CutLength > 0).Sum(Function(s) s.Numbers))
        ' The U bars closing the wall ends are scheduled as U bars.
        Assert.Contains(tItems, Function(s) s.BarShape.ShapeCode = RebarShapeCodes.UEqual)
        ' The elevation regenerated (as each OK that updates the drawings does) draws the bars
        ' where it drew them before.
        Dim tBV As cDetBaseView = Enumerable.Range(0, tStack.BaseViews.Count).Select(Function(i) tStack.BaseViews.Item(i)).First(Function(v) v.ViewType = MemberDetViewTypes.Elevation)
        Dim tYs As Func(Of Double()) = Function() tBV.View2D.RebarCalls.Items.Skip(1).SelectMany(Function(c) c.Lines.PLines.Skip(1)).Select(Function(p) p.Points(1).Y).ToArray()
        tStack.GenerateNewView(tBV)
        Dim tFirst As Double() = tYs()
        tStack.GenerateNewView(tBV)
        Assert.Equal(tFirst, tYs())

        ' The layout of the stack's base story shows the stack, which runs up through the stories
        ' above (numbered down from the top), with its name below its outline.
        Dim tSub As cDetailedSubModel = tDet(DetModelTypes.WallStack)
        Dim tLay As cDetBaseView = Enumerable.Range(0, tSub.BaseViews.Count).Select(Function(i) tSub.BaseViews.Item(i)).First(Function(v) v.ViewType = MemberDetViewTypes.Framing)
        Assert.True(tStack.SDWallObject.TopStoryID < tStack.SDWallObject.BaseStoryID)
        tSub.GenerateNewView(tLay)
        Dim tOL As New sBounds2D(0)
        tLay.View2D.Areas.UpdateBounds(tOL)
        Assert.True(tLay.View2D.Areas.Count > 0)
        Assert.True(CType(tLay.View2D.Annotations.Item(1), sTextBox).RefPoint.Y < tOL.MinY)
        ' The bill of quantities view holds the quantities table, not the rebar table.
        Dim tBOQ As cDetBaseView = Enumerable.Range(0, tSub.BaseViews.Count).Select(Function(i) tSub.BaseViews.Item(i)).First(Function(v) v.ViewType = MemberDetViewTypes.BOQ)
        tSub.GenerateNewView(tBOQ)
        Assert.Equal("Bar Size", tBOQ.View2D.Tables.Tables(1).Text(1, 2).Text)
    End Sub

    <Fact>
    Public Sub PanelsOnOneLineOverThreeStoriesMakeOneStackWhicheverIsListedFirst()
        StartApp("Detailer")
        Dim tPanels As New sEDWallPanels(0)
        For Each tStory As Integer In {2, 3, 1}
            tPanels.Add(New sEDWallPanel("", tStory) With {.CLine = New sLine2D(0, 0, 240, 0)})
        Next
        Dim tStacks As sEDWallPanelStacks = tPanels.GenerateWallStacks()
        Assert.Equal(1, tStacks.Count)
        Assert.Equal(3, tStacks(1).Panels.Count)
    End Sub

    ''' <summary>
    ''' Bars as the detailing makes them (straight, L and U with 90 degree hooks, a 135 degree
    ''' stirrup), scheduled under each standard: the shape code of the standard, its dimensions,
    ''' and a cut length within a bar diameter of the bar's developed length.
    ''' </summary>
    <Theory>
    <InlineData(DetStandards.ACI_315_05, "straight", "00")>
    <InlineData(DetStandards.ACI_315_05, "L", "11")>
    <InlineData(DetStandards.ACI_315_05, "U", "12")>
    <InlineData(DetStandards.ACI_315_05, "stirrup", "52")>
    <InlineData(DetStandards.BS_8666_05, "straight", "00")>
    <InlineData(DetStandards.BS_8666_05, "L", "11")>
    <InlineData(DetStandards.BS_8666_05, "U", "21")>
    <InlineData(DetStandards.BS_8666_05, "stirrup", "51")>
    Public Sub RebarShapesGiveTheCutLengthAndShapeCodeOfTheStandard(ByVal inStd As DetStandards, ByVal inShape As String, ByVal inCode As String)
        StartApp("SAFE")
        cAppDet.DetActivation.DetStandards = inStd
        If inStd = DetStandards.BS_8666_05 Then cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97(40, 60, 40) Else cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(4, 60, 40)
        Dim tBar As New sRebarShape("#6", 0.75)
        Select Case inShape
            Case "straight" : tBar.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, 120)
            Case "L" : tBar.MakeStraight(RebarEndCodes.Bend90, RebarEndCodes.Cut, 120)
            Case "U" : tBar.MakeStraight(RebarEndCodes.Bend90, RebarEndCodes.Bend90, 120)
            Case "stirrup" : tBar.MakeTieRect45End(9, 21)
        End Select
        Dim tDeveloped As Double = tBar.Pline.ComputeLength()
        Dim tSched As New sRebarSchedule(0)
        tSched.AssignBarMark(tBar, 1)
        Dim tDims() As Double = tSched.Items(1).BarShape.GetCodeBasedDims(inStd)
        Dim tRow As sTextTable = tSched.RebarScheduleView("Schedule").Tables.Tables(1)

        Assert.Equal(inCode, tRow.Text(2, 5).Text)
        Dim tCut As Double = tSched.Items(1).BarShape.CutLength
        Assert.Equal(cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(tCut), tRow.Text(2, 4).Text)
        Assert.True(Math.Abs(tCut - tDeveloped) <= 2 * 0.75, String.Format("cut {0}, developed {1}", tCut, tDeveloped))
        Dim tB As New sBounds3D(0)
        tBar.Pline.UpdateBounds3D(tB, CoordinateTypes.Model)
        If inStd = DetStandards.BS_8666_05 And (inShape = "L" Or inShape = "U") Then
            ' The legs (A, and C for the U) and the length (B) as BS 8666 measures them: from the
            ' outside of the bar.
            Assert.Equal(tB.MaxY - tB.MinY + 0.75 / 2, tDims(1), 3)
            Assert.Equal(120, tDims(2), 6)
            If inShape = "U" Then Assert.Equal(tDims(1), tDims(3), 6)
        End If
    End Sub

    ' A bar read from its file and written again keeps its length.
    <Fact>
    Public Sub RebarShapeReadAndWrittenAgainKeepsItsParameters()
        StartApp("SAFE")
        Dim tBar As New sRebarShape("#6", 0.75)
        tBar.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, 120)
        For k As Integer = 1 To 2
            Dim tName As String = Path.GetTempFileName()
            Dim tOut As New cXMLFile(tName, OpenMode.Output)
            tBar.WriteToXML(tOut, 0)
            tOut.CloseFile()
            tBar = New sRebarShape
            Dim tIn As New cXMLFile(tName, OpenMode.Input)
            tBar.ReadFromXML(tIn, "/RebarShape")
            tIn.CloseFile()
            File.Delete(tName)
        Next
        Assert.Equal(120.0, tBar.ParamVal("L"))
    End Sub

    ' A run of stirrups read from its file and written again keeps the Z of its centre line, where
    ' its call-out in section stands.
    <Fact>
    Public Sub StirrupRunReadAndWrittenAgainKeepsItsCentreLineZ()
        StartApp("SAFE")
        Dim tBar As New sRebarShape("#3", 0.375)
        tBar.MakeTieRect45End(9, 21)
        Dim tRun As New sRebarExtentStirrup(tBar, 6, New sLine3D(0, 10, 4, 60, 10, 4))
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tRun.WriteToXML(tOut, 0)
        tOut.CloseFile()
        Dim tBack As New sRebarExtentStirrup(New sRebarShape("#3", 0.375), 0, New sLine3D(0, 0, 0, 0, 0, 0))
        tBack.Rebar.MakeTieRect45End(9, 21)
        Dim tIn As New cXMLFile(tName, OpenMode.Input)
        tBack.ReadFromXML(tIn, "/RebarExtentStirrup")
        tIn.CloseFile()
        File.Delete(tName)
        Assert.Equal(4.0, tBack.CLine.Pt1.Z)
        Assert.Equal(4.0, tBack.CLine.Pt2.Z)
    End Sub

    ' A tie with 90 degree ends takes the lip and radius of a 90 degree bend: under IS 456 the lip
    ' is 8 bar diameters less the bend, not the 4 of a 45 degree bend.
    <Fact>
    Public Sub TiesWith90DegreeEndsTakeTheLipOfA90DegreeBend()
        StartApp("SAFE")
        cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000()
        Dim tLip As Double = cApp.DesignCodeRC.RebarBendExtension(0.5, 90, RebarUsageTypes.Any)
        Dim tR As Double = cApp.DesignCodeRC.RebarBendRadius(0.5, 90)
        Dim tTie As New sRebarShape("#4", 0.5)
        tTie.MakeTieRect90End(24, 18)
        Assert.Equal(18 - tR - tLip, tTie.Pline.Points.Points(1).Model.Y, 6)
        tTie = New sRebarShape("#4", 0.5)
        tTie.MakeTieRectLap90End(24, 18)
        Assert.Equal(18 - tR - tLip, tTie.Pline.Points.Points(1).Model.Y, 6)
    End Sub

    ' A bar hooked at both ends and one hooked at one end get their own marks; the same bar laid the
    ' other way round shares a mark.
    <Fact>
    Public Sub BarsHookedAtBothEndsAndAtOneEndGetTheirOwnMarks()
        StartApp("SAFE")
        Dim tSched As New sRebarSchedule(0)
        Dim tBoth As New sRebarShape("#6", 0.75)
        tBoth.MakeStraight(RebarEndCodes.Bend90, RebarEndCodes.Bend90, 120)
        Dim tOne As New sRebarShape("#6", 0.75)
        tOne.MakeStraight(RebarEndCodes.Bend90, RebarEndCodes.Cut, 120)
        Dim tOneBack As New sRebarShape("#6", 0.75)
        tOneBack.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Bend90, 120)
        Dim tMark As String = tSched.AssignBarMark(tOne, 1)
        Assert.NotEqual(tMark, tSched.AssignBarMark(tBoth, 1))
        Assert.Equal(tMark, tSched.AssignBarMark(tOneBack, 1))
    End Sub

    ' The beam rebar editor draws a bar lifted to its stacked call-out; dragging its end handle
    ' moves that end of the beam's bar, which keeps its own height in the beam.
    <Fact>
    Public Sub BarEndDraggedInTheRebarEditorMovesThatEndAndKeepsTheBarInTheBeam()
        Dim tBeam As cDetObjBeamRC = DetailExample("SAFE")(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Dim tY As Double = tBeam.GetTopAstProf.Peaks(1).BarExts(2).Origin.Point.Y
        tBeam.GenerateRebarElevationForEditing()
        Dim tBar As cGREntRebarExtentSingle = CType(tBeam.RebarExtents.Item(1), cGREntRebarExtentSingle)
        Assert.Equal(tBar.GetRebarExtent.X2 / tBar.ScaleFactor, tBar.SizingHandles(1).GetPoint.X, 6)
        tBar.MoveHandleTo(1, 120 / tBar.ScaleFactor, 0)
        Dim tBack As sRebarExtentSingle = CType(tBeam.GetTopAstProf.Peaks(1).BarExts(2), sRebarExtentSingle)
        Assert.Equal(120.0, tBack.X2, 6)
        Assert.Equal(tY, tBack.Origin.Point.Y, 6)
    End Sub

    ' A run of stirrups picked in the beam rebar editor fills the edit boxes with its own count and
    ' size, not the size the shared box kept from the bar picked before; leaving them unchanged
    ' changes nothing; also where the call-out holds more "-" than the count's (metric "12-T10-09-300").
    <Theory>
    <InlineData("SAFE")>
    <InlineData("safe-metric")>
    Public Sub StirrupsPickedInTheRebarEditorShowTheirOwnSizeAndStayAsTheyWereWhenLeftUnchangedOrCancelled(ByVal inExample As String)
        StartApp(inExample)
        cAppDet.Detailer = New cDetailerSAFE
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Dim tBeam As cDetObjBeamRC = cAppDet.DetModel(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Dim tExt As sRebarExtentStirrup = CType(tBeam.GetWebRebarExtents(1), sRebarExtentStirrup)
        tBeam.GenerateRebarElevationForEditing()
        Dim tViewer As New cGraphicViewerGDI(New Windows.Forms.PictureBox)
        tViewer.TextBox = New Windows.Forms.TextBox With {.Text = "10"}
        tViewer.ComboBox1 = New Windows.Forms.ComboBox
        tViewer.ComboBox1.Items.AddRange(cApp.RebarSet.Designations(True))
        tViewer.ComboBox1.SelectedIndex = tViewer.ComboBox1.Items.Count - 1
        Dim tOpen As String = tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text
        Dim tRun As cGREntRebarStirrups = tBeam.RebarExtents.Cast(Of Object).OfType(Of cGREntRebarStirrups).First()
        Dim tCallY As Func(Of Double) = Function() CType(GetType(cGREntRebarStirrups).GetField("myCall", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tRun), sLineDotCall).CallOut.Points.Points(1).Y
        Dim tY As Double = tCallY()
        Dim tForm As New Windows.Forms.Form
        tForm.Controls.AddRange({tViewer.TextBox, tViewer.ComboBox1})
        tForm.Show()
        tRun.Selected = True
        tRun.Draw2D(Drawing.Graphics.FromImage(New Drawing.Bitmap(9, 9)), tViewer)
        ' Picked while another bar's boxes are open, the run leaves that bar's values in them.
        Assert.Equal(tOpen, tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text)
        Dim tMouse As New sMouseMovement
        tRun.OnDoubleClick(tMouse, GrViewerModes.SelectGen)
        Assert.Equal(CInt(tExt.CLine.Length / tExt.Spacing) & "-" & tExt.BarDesig, tViewer.TextBox.Text & "-" & tViewer.ComboBox1.Text)
        ' A redraw while the count is typed leaves the focus in its box.
        tViewer.TextBox.Focus()
        tRun.Draw2D(Drawing.Graphics.FromImage(New Drawing.Bitmap(9, 9)), tViewer)
        Assert.True(tViewer.TextBox.Focused)
        tRun.OnMouseUp(tMouse, GrViewerModes.SelectGen)
        tRun.OnMouseUp(tMouse, GrViewerModes.SelectGen)
        tForm.Dispose()
        ' The call-out rebuilt by the edit stands where the run's call-out stood.
        Assert.Equal(tY, tCallY(), 6)
        Dim tBack As sRebarExtentStirrup = CType(tBeam.GetWebRebarExtents(1), sRebarExtentStirrup)
        Assert.Equal(tExt.BarDesig & "@" & tExt.Spacing, tBack.BarDesig & "@" & tBack.Spacing)
        ' A size changed in the editor goes back on Cancel.
        tBack.BarDesig = "#4"
        tBeam.UpdateWebRebarExtent(tBack, tBack.ParentTag)
        tBeam.UpdateRebarsAfterEditingCancelled()
        Assert.Equal(tExt.BarDesig, CType(tBeam.GetWebRebarExtents(1), sRebarExtentStirrup).BarDesig)
    End Sub

    <Fact>
    Public Sub BeamScheduleAndBillOfQuantitiesTotalTheBars()
        Dim tDet As cDetailedModel = DetailExample("SAFE")
        Dim tBeams As cDetailedSubModel = tDet(DetModelTypes.BeamsRC)

        ' Every bar of the master beams, times the beams it stands for, is in the schedule; a run of
        ' stirrups counts its length over its spacing, rounded once per run.
        Dim tCount As Integer = 0
        For i As Integer = 0 To tBeams.DetObjects.Count - 1
            Dim b As cDetObjBeamRC = tBeams.DetObjects.Item(i)
            If Not (b.IsMaster And b.IsRebarGenerated) Then Continue For
            Dim tOf As Integer = b.SDBeamObject.SimilarList.Split(","c).Length
            Dim tWeb As sRebarExtents = b.GetWebRebarExtents
            Dim tStirrups As Integer = Enumerable.Range(1, tWeb.Count).Sum(Function(k) CInt(tOf * CType(tWeb(k), sRebarExtentStirrup).CLine.Length / CType(tWeb(k), sRebarExtentStirrup).Spacing))
            tCount += tOf * (BarsOf(b.GetTopAstProf).Count + BarsOf(b.GetBotAstProf).Count) + tStirrups
        Next
        Dim tSched As sRebarSchedule = tBeams.GetRebarSchedule
        Assert.Equal(tCount, tSched.Items.Skip(1).Sum(Function(s) s.Numbers))

        ' The bill of quantities: per bar size the number, length and weight (bar area times 490
        ' pcf) of the scheduled bars, and their totals.
        Dim tBOQ As sTextTable = tSched.GenerateRebarBOQ("BOQ").Tables.Tables(1)
        Dim tSizes As String() = tSched.Items.Skip(1).Select(Function(s) s.BarShape.Desig).Distinct().ToArray()
        Dim tRows As Integer = tBOQ.Text.GetUpperBound(0)
        Assert.Equal(tSizes.Length + 2, tRows)
        Dim tWt As Double = 0
        For r As Integer = 2 To tRows - 1
            Dim tSize As String = tBOQ.Text(r, 2).Text
            Dim tItems = tSched.Items.Skip(1).Where(Function(s) s.BarShape.Desig = tSize).ToList()
            Assert.Equal(tItems.Sum(Function(s) s.Numbers).ToString, tBOQ.Text(r, 3).Text)
            Dim tLen As Double = tItems.Sum(Function(s) s.Numbers * s.BarShape.CutLength)
            Assert.Equal(cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(tLen), tBOQ.Text(r, 4).Text)
            tWt += tLen * cApp.RebarSet.Area(tSize) * 490 / 1728
        Next
        Assert.Equal(tCount.ToString, tBOQ.Text(tRows, 3).Text)
        ' Weights are in the model's weight unit (lb here) before they are shown.
        Assert.Equal(cApp.WorkUnits.ConvertUnitAndFormatNumber(tWt, DataTypes.BOQWeight), tBOQ.Text(tRows, 6).Text)
        Assert.True(tWt > 1000)
    End Sub

#End Region

End Class
