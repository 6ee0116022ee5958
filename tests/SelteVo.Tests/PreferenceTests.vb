Public Class PreferenceTests

    Private Function SlabPrefs() As cDetPreferance
        Return cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
    End Function

    ' Each standard's shipped set, loaded as the start loads it (in the activation's rebar set),
    ' gives its own bar sizes and spacings, and the slab rules the detailer uses read them.
    <Theory>
    <InlineData(DetStandards.ACI_315_05, "ASTM", "#5", 12.0, "#6", 18.0)>
    <InlineData(DetStandards.BS_8666_05, "Metric_1", "T12", 8.0, "T20", 12.0)>
    <InlineData(DetStandards.Indian, "Metric_2", "10", 6.0, "16", 12.0)>
    Public Sub EachStandardLoadsItsOwnBarSizesAndSpacings(ByVal inStd As DetStandards, ByVal inSet As String, ByVal inBotBar As String, _
                                                          ByVal inBotSp As Double, ByVal inBeamTop As String, ByVal inMaxSp As Double)
        StartApp("SAFE")
        cApp.RebarSet.ChangeRebarSet(inSet)
        ' The set's largest bar matches itself.
        Dim tLargest As String = cApp.RebarSet.Designations().Last
        Assert.Equal(tLargest, cApp.RebarSet.FindMatchingDesig(tLargest))
        cAppDet.PrefSets.InitializeMembPrefFromSystemFiles(inStd)
        Assert.Equal(inBotBar, SlabPrefs.ValueS("BotBarXDirSize"))
        Assert.Equal(inBotSp, SlabPrefs.ValueD("BotBarXDirSp"))
        Assert.Equal(inMaxSp, SlabPrefs.ValueD("MaxBarSp"))
        Assert.Equal(inBeamTop, cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam).ValueS("TopBarSize"))
        cAppDet.PrefMain.Memb.Slab.UpdateFromPrefs()
        Assert.Equal(inBotBar, cAppDet.PrefMain.Memb.Slab.BarSelect.BotBarXDirSize)
        Assert.Equal(inMaxSp, cAppDet.PrefMain.Memb.Slab.BarSelect.MaxSpacing)
    End Sub

    ' Switching the standard's units from US to metric reloads the lengths in millimetres and sets
    ' the metric unit names and sheet sizes.
    <Fact>
    Public Sub UnitChangeToMetricConvertsTheLengthPreferences()
        StartApp("SAFE")
        Assert.Equal(18.0, SlabPrefs.ValueD("MaxBarSp"))
        Assert.Equal(0.75, cAppDet.PrefMain.Drg.Setup.Margins.Left)
        cAppDet.SetDetStandardDefaults(DetStandards.ACI_315_05, "Metric", False)
        Assert.Equal("mm", cApp.WorkUnits.LengthName)
        Assert.Equal(450.0, SlabPrefs.ValueD("MaxBarSp"))
        Assert.Equal(600.0, SlabPrefs.ValueD("SmallestBarLength"))
        Assert.Equal("Metric", cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits))
        Assert.Equal("Millimeter", cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.BarSpacing))
        Assert.Equal(20 / 25.4, cAppDet.PrefMain.Drg.Setup.Margins.Left, 9)
        Assert.Equal("mm", cAppDet.PrefMain.Drg.Setup.DrgSizeUnits)
    End Sub

    ' The view options tree names each category's node from GetCategoryList by its number.
    <Fact>
    Public Sub ViewOptionCategoriesAreNumberedAsTheirNames()
        StartApp("SAFE")
        Dim tNames() As String = cApp.ViewOptions.GetCategoryList()
        Assert.Equal("Slab/Mat Plans", tNames(ObjViewCategories.SlabPlan))
        Assert.Equal("Beams", tNames(ObjViewCategories.Beam))
        Assert.Equal("Walls", tNames(ObjViewCategories.Wall))
    End Sub

    ' A preference's drop-down list with a single choice offers that choice, selected, as the
    ' editable check-box list does.
    <Fact>
    Public Sub DropDownListOfOneChoiceOffersIt()
        Dim tUI As New sUIControl With {.Size = New Drawing.Size(200, 20)}
        Dim tCtrls As New cWinControls
        tUI.AddComboGroupControls(tCtrls, "Rebar Set", New String() {"ASTM"}, "ASTM")
        tUI.AddCheckedComboControls(tCtrls, "Rebar Set", New String() {"ASTM"}, "")
        For Each tCB As Windows.Forms.ComboBox In {tCtrls(1), tCtrls(3)}
            Assert.Equal(New Object() {"ASTM"}, tCB.Items.Cast(Of Object).ToArray())
            Assert.Equal(0, tCB.SelectedIndex)
        Next
    End Sub

    ' Saved settings carry the values of both sets; a fresh start updated from that file has them.
    <Fact>
    Public Sub PreferenceSetsWrittenToASettingsFileReadBack()
        StartApp("SAFE")
        cAppDet.Detailer = New cDetailerSAFE
        cAppDet.Detailer.InitializeViewProperties()
        SlabPrefs.Item("MaxBarSp") = 15
        SlabPrefs.Item("BotBarXDirSize") = "#7"
        cAppDet.PrefSets.SetPrefValProjInfo(DetProjectInfo.ProjectName, "Tower B")
        Dim tName As String = Path.GetTempFileName()
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.SaveSettings(tName))
        StartApp("SAFE")
        Assert.Equal(18.0, SlabPrefs.ValueD("MaxBarSp"))
        cAppDet.PrefSets.UpdateFromProjectFile(tName)
        File.Delete(tName)
        Assert.Equal(15.0, SlabPrefs.ValueD("MaxBarSp"))
        Assert.Equal("#7", SlabPrefs.ValueS("BotBarXDirSize"))
        Assert.Equal("Tower B", cAppDet.PrefSets.GetPrefValProjInfo(DetProjectInfo.ProjectName))
        Assert.Equal("#6", cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam).ValueS("TopBarSize"))
    End Sub

    ' A preference file that is not there stops the load with the message the start routes to
    ' its missing-resources exit; the loaded member set is kept.
    <Fact>
    Public Sub MissingPreferenceFileGivesResourceFilesNotFound()
        StartApp("SAFE")
        Dim tSet As cDetailingPrefSet = cAppDet.PrefSets.Memb
        cApp.ResurcePath = Path.Combine(Path.GetTempPath(), "SelteVoNoResources") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(cApp.ResurcePath)
        Dim tEx As Exception = Assert.ThrowsAny(Of Exception)(Sub() cAppDet.PrefSets.InitializeFromSystemFiles(cAppDet.DetActivation))
        Assert.Equal("Resource Files Not Found.", tEx.Message)
        Assert.Same(tSet, cAppDet.PrefSets.Memb)
        tEx = Assert.ThrowsAny(Of Exception)(Sub() cAppDet.PrefSets.InitializeGenPrefFromSystemFiles())
        Assert.Equal("Resource Files Not Found.", tEx.Message)
    End Sub

End Class
