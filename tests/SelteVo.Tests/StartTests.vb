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

End Class
