Public Class StartTests

    <Theory>
    <InlineData("SAFE", GetType(cDetailerSAFE))>
    <InlineData("ETABS", GetType(cDetailerETABS))>
    <InlineData("Detailer", GetType(cDetailerStandAlone))>
    Public Sub ActivationPicksItsDetailerAndFindsTheDataFiles(ByVal inProg As String, ByVal inType As Type)
        StartApp(inProg)
        Assert.True(cAppDet.PrefSets.Memb.Preferences.Count > 0)
        Assert.Equal("in", cApp.WorkUnits.LengthName)
        Assert.True(cApp.RebarSet.IsDesigValid("#5"))
        Dim tTimer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tTimer.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of fCDMain).ToList().ForEach(Sub(f) f.Close())
        tTimer.Start()
        Assert.Equal(FunctionResponse.OK, mDetailing.InitializeDetailer())
        tTimer.Stop()
        Assert.IsType(inType, cAppDet.Detailer)
        Assert.True(cAppDet.Drawings.Count > 0)
    End Sub

    ' The metric example (an N-mm model to BS 8110-97) is detailed in the detailer's kip-inch units
    ' and shown in metric: its 40 mm beam cover and 30 N/mm^2 concrete read back as such, and its
    ' stirrups come from the standard's T bars.
    <Fact>
    Public Sub MetricActivationIsDetailedAndShownInMetric()
        StartApp("safe-metric")
        cAppDet.Detailer = New cDetailerSAFE
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Dim tBeam As cDetObjBeamRC = cAppDet.DetModel(DetModelTypes.BeamsRC).DetObjects.Item(0)
        Assert.Equal("40", cApp.WorkUnits.ConvertUnitAndFormatNumber(tBeam.GetMatProps().CoverT, DataTypes.XSSize).Trim)
        Assert.Equal("30.00", cApp.WorkUnits.ConvertUnitAndFormatNumber(tBeam.GetMatProps().ConcFc, DataTypes.Stress))
        Assert.StartsWith("T", CType(tBeam.GetWebRebarExtents()(1), sRebarExtentStirrup).BarDesig)
        Assert.Equal("mm", cAppDet.PrefMain.Drg.Setup.DrgSizeUnits)
        ' The A1 sheet is 594 mm wide, 25.4 mm to the inch.
        Assert.Equal(594 / 25.4, cAppDet.DrgSizes.GetDrawingWidth(cAppDet.PrefMain.Drg.Setup.DrgSizesID, cAppDet.PrefMain.Drg.Setup.DrgSizeID), 9)
        ' File > Print Drawings shows it in mm.
        Using tDlg As New fCDFilePrintDrawings
            tDlg.Show()
            Assert.Equal({"Width 594.0 mm", "Height 841.0 mm"}, {tDlg.lblDrgW.Text, tDlg.lblDrgH.Text})
        End Using
        ' File > Print View names its margins' unit, and shows the paper and orientation it prints on.
        ' Activated, it previews a beam's elevation in the colours it prints in: no bar in the
        ' screen's blue of the view options the start sets.
        cAppDet.Detailer.InitializeViewProperties()
        Dim tFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using tDlg As New fCDFilePrintView With {.GrView = cAppDet.Drawings.Cast(Of cDrawing).First(Function(d) d.Caption = "Beam Rebar").GrObjects(0)}
            tDlg.Show()
            Dim tPage As Drawing.Printing.PageSettings = cApp.PrintDocView.PrinterSettings.DefaultPageSettings
            Assert.Equal("12.7 mm " & tPage.PaperSize.PaperName & " " & tPage.Landscape, tDlg.txtTop.Text & " " & tDlg._lbldrgUnits_6.Text & " " & tDlg.cboPaperSize.Text & " " & tDlg.optLandscape.Checked)
            GetType(Windows.Forms.Form).GetMethod("OnActivated", tFlags).Invoke(tDlg, New Object() {EventArgs.Empty})
            Using tBM As Drawing.Bitmap = CType(tDlg.GetType.GetField("myViewer", tFlags).GetValue(tDlg), cGraphicViewerGDI).DrawnImage
                Dim tC As Drawing.Color() = Enumerable.Range(0, tBM.Width * tBM.Height).Select(Function(k) tBM.GetPixel(k Mod tBM.Width, k \ tBM.Width)).ToArray()
                Assert.True(tC.Any(Function(c) c.GetBrightness < 0.3))
                Assert.Equal(0, tC.Count(Function(c) CInt(c.B) > c.R + 60 And CInt(c.B) > c.G + 60))
            End Using
        End Using
        ' A table scaled to fit the paper scales its text with its cells.
        Dim tView As cGrView2D = cAppDet.Drawings.Cast(Of cDrawing).First(Function(d) d.Caption = "General Notes").GrObjects.Cast(Of Object).OfType(Of cGrView2D).First(Function(v) v.View2D.CheckOnlyHasTables)
        Using tDlg As New fCDFilePrintView With {.GrView = tView}
            tDlg.Show()
            GetType(Windows.Forms.Form).GetMethod("OnActivated", tFlags).Invoke(tDlg, New Object() {EventArgs.Empty})
            Dim tT As sTextTable = CType(CType(tDlg.GetType.GetField("myViewer", tFlags).GetValue(tDlg), cGraphicViewerGDI).GraphicModel.GrObjects(0), cGrView2D).View2D.Tables.Tables(1)
            Assert.Equal(tT.Border.Width / tView.View2D.Tables.Tables(1).Border.Width, tT.Text(1, 1).Fmt.Size / tView.View2D.Tables.Tables(1).Text(1, 1).Fmt.Size, 6)
        End Using
    End Sub

    ' A model file that is not there stops the run with its name, before any detailing.
    <Fact>
    Public Sub MissingModelFileStopsTheRunWithItsName()
        StartApp("SAFE")
        cAppDet.DetActivation.GetFileNameModel = RepoPath("examples/safe/none.xml")
        cAppDet.Detailer = New cDetailerSAFE
        Dim tEx As FileNotFoundException = Assert.Throws(Of FileNotFoundException)(Function() cAppDet.Detailer.RunDetailingFromFile())
        Assert.Equal(cAppDet.DetActivation.GetFileNameModel, tEx.FileName)
    End Sub

    ' So does a previous detailing file the activation names that is not there.
    <Fact>
    Public Sub MissingPreviousDetailingFileStopsTheRunWithItsName()
        StartApp("SAFE")
        cAppDet.DetActivation.PreviousDetFile = RepoPath("examples/safe/none.csdb")
        cAppDet.DetActivation.DetAvailable = True
        cAppDet.Detailer = New cDetailerSAFE
        Dim tEx As FileNotFoundException = Assert.Throws(Of FileNotFoundException)(Function() cAppDet.Detailer.RunDetailingFromFile())
        Assert.Equal(cAppDet.DetActivation.PreviousDetFile, tEx.FileName)
    End Sub

End Class
