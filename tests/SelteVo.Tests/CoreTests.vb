Imports System.Windows.Forms

''' <summary>
''' The tests read and change the global cApp and cAppDet, so most of them start the application
''' first. The unit-code and text-box tests build or check their object without a start.
''' </summary>
Public Class CoreTests

    ' The activation names only the design codes; the start reads it as mDetailing.Main does.
    Private Sub StartWithDesignCodes(ByVal inCodes As String)
        ' The activation is written to a temporary file and closed before it is read back, and the
        ' file is deleted only after it has been read.
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tOut.WriteNodeStart("ZENLELIXDetAppActivation", 0)
        tOut.WriteValueLine("ProgName", "SAFE", 1)
        ' An empty inCodes writes no DesignCodes element at all. The last InlineData row covers
        ' this case and expects the same results as "ACI 318-05".
        If inCodes <> "" Then tOut.WriteValueLine("DesignCodes", inCodes, 1)
        tOut.WriteNodeEnd("ZENLELIXDetAppActivation", 0)
        tOut.CloseFile()
        ' A new activation is made before reading, so nothing left by an earlier test is reused.
        cAppDet.DetActivation = New sDetAppActivation(0)
        Dim tIn As New cXMLFile(tName, OpenMode.Input)
        cAppDet.DetActivation.ReadFromXML(tIn, "/ZENLELIXDetAppActivation")
        tIn.CloseFile()
        File.Delete(tName)
        ' The drawings are replaced before InitializeApplication runs on the new activation.
        cAppDet.Drawings = New cDrawings
        mDetailing.InitializeApplication()
    End Sub

    ''' <summary>
    ''' Several codes lead to one standard: ACI, UBC, CSA and NZS give ACI_315_05, BS and EURO give
    ''' BS_8666_05, and IS gives Indian. The rebar set does not follow the standard, so NZS 3101
    ''' keeps ACI_315_05 but gets Metric_1.
    ''' </summary>
    <Theory>
    <InlineData("ACI 318-05", DetStandards.ACI_315_05, "ASTM", "#3")>
    <InlineData("UBC97", DetStandards.ACI_315_05, "ASTM", "#3")>
    <InlineData("CSA A23.3-04", DetStandards.ACI_315_05, "Metric_3", "10M")>
    <InlineData("NZS 3101", DetStandards.ACI_315_05, "Metric_1", "T6")>
    <InlineData("BS 8110", DetStandards.BS_8666_05, "Metric_1", "T6")>
    <InlineData("EURO 2", DetStandards.BS_8666_05, "Metric_1", "T6")>
    <InlineData("IS 456", DetStandards.Indian, "Metric_1", "T6")>
    <InlineData("", DetStandards.ACI_315_05, "ASTM", "#3")>
    Public Sub DesignCodesPickTheDetailingStandardAndTheActiveRebarSet(ByVal inCodes As String, ByVal inStandard As DetStandards, ByVal inSet As String, ByVal inSmallestBar As String)
        StartWithDesignCodes(inCodes)
        Assert.Equal(inStandard, cAppDet.DetActivation.DetStandards)
        Assert.Equal(inSet, cAppDet.DetActivation.RebarSet)
        ' Desig(1) is expected to be the smallest bar of the active set, for example "#3" for ASTM
        ' and "10M" for Metric_3.
        Assert.Equal(inSmallestBar, cApp.RebarSet.Desig(1))
        ' The Units page's rebar set reads as its list item, e.g. "ASTM (#3, #4, #5...)".
        Assert.StartsWith(inSet & " (", cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.RebarSet))
    End Sub

    ' Model values are kip-in; the drawings show them in the standard's units, and preference
    ' lengths (in the work units) go back to model inches.
    <Theory>
    <InlineData("US", 1.0, "12""", "60.00", 12.0)>
    <InlineData("Metric", 645.16, "300", "413.69", 304.8)>
    Public Sub ModelValuesConvertToTheUnitSystemOfTheStandard(ByVal inUnits As String, ByVal inSqIn As Double, ByVal inSpacing As String, ByVal inStress As String, ByVal inPrefFoot As Double)
        StartApp("SAFE")
        ' Only the metric row changes the standard's defaults, to ACI_315_05 with metric units.
        ' The US row keeps what the start sets.
        If inUnits = "Metric" Then cAppDet.SetDetStandardDefaults(DetStandards.ACI_315_05, inUnits, True)
        ' This must run after the defaults change, so that WorkUnits picks up the preference sets.
        cAppDet.PrefMain.UpdateFromDetPrefSets()
        ' One square inch is 25.4 × 25.4 = 645.16 mm², so the metric row expects 645.16.
        Assert.Equal(inSqIn, cApp.WorkUnits.ConvertBack(1.0, "R"), 6)
        ' 12 in is 304.8 mm. The metric row expects the text "300", and the US row expects 12".
        Assert.Equal(inSpacing, cApp.WorkUnits.ConvertUnitAndFormatNumber(12.0, DataTypes.RebarSpacing))
        ' 60 ksi × 6.894757 MPa per ksi is 413.685, which is shown to two decimals as 413.69.
        Assert.Equal(inStress, cApp.WorkUnits.ConvertUnitAndFormatNumber(60.0, DataTypes.Stress))
        ' 304.8 mm / 25.4 is 12 in. In the US row the value 12.0 is already in inches.
        Assert.Equal(12.0, cApp.WorkUnits.ConvertToModelUnits(inPrefFoot, DataTypes.Length), 6)
    End Sub

    ' The length name a unit code sets is the one ConvertToModelUnits reads: 10 ft in each.
    <Theory>
    <InlineData(eDataBaseUnits.Eng_Kip_in, 120.0)>
    <InlineData(eDataBaseUnits.Eng_Kip_ft, 10.0)>
    <InlineData(eDataBaseUnits.Met_KN_mm, 3048.0)>
    <InlineData(eDataBaseUnits.MetAlt_KN_cm, 304.8)>
    <InlineData(eDataBaseUnits.Met_KN_m, 3.048)>
    Public Sub LengthsInTheUnitsOfAUnitCodeConvertToModelInches(ByVal inCode As eDataBaseUnits, ByVal inLength As Double)
        Dim tUnits As New cWorkUnitsZENLELIX
        Dim tItems As sDOItemUnits
        tUnits.AssignUnitCodes(tItems, inCode)
        ' For example, Met_KN_mm gives 3048 / 25.4 = 120 in, and Eng_Kip_ft gives 10 × 12 = 120
        ' in.
        Assert.Equal(120.0, tUnits.ConvertToModelUnits(inLength, DataTypes.Length), 6)
    End Sub

    ' A force parameter converts between the names of the force unit list: a kip is 4.448222 kN,
    ' a metric ton 9.80665 kN and a ton 2 kips.
    <Theory>
    <InlineData("Kip", "Kilonewton", 4.448222)>
    <InlineData("MTon", "Kilonewton", 9.80665)>
    <InlineData("Ton", "Kip", 2.0)>
    Public Sub ForceParametersConvertBetweenTheForceUnits(ByVal inOld As String, ByVal inNew As String, ByVal inVal As Double)
        StartApp("SAFE")
        ' The parameter starts as one unit of inOld, stored as the string "1".
        Dim tParam As New sObjParam With {.ParamType = "Force", .DataType = "Number", .Value = "1", .Units = inOld}
        tParam.ConvertUnits("Inch", inNew, "")
        ' Value stays a string after the conversion, so it is parsed before it is compared to 5
        ' decimals.
        Assert.Equal(inVal, cApp.StringToNumber(tParam.Value), 5)
    End Sub

    <Fact>
    Public Sub RebarSetFindsBarsByDesignationAndChoosesBarsForAnArea()
        StartApp("SAFE")
        ' These are the ASTM #5 values, in inches: area 0.31 sq in and diameter 0.625 in.
        Assert.Equal(0.31, cApp.RebarSet.Area("#5"))
        Assert.Equal(0.625, cApp.RebarSet.Dia("#5"))
        Assert.Equal("#5", cApp.RebarSet.FindMatchingDesig("T16"))
        ' "0.45" gives #6, whose ASTM area of 0.44 sq in is the closest.
        Assert.Equal("#6", cApp.RebarSet.FindMatchingDesig("0.45"))
        ' A #7 bar has 0.60 sq in, and 1.5 / 0.60 = 2.5 rounds up to 3 bars. The expected text
        ' keeps a leading space.
        Dim tBars As String = cApp.RebarSet.GetBarChoiceForAst(1.5, "#7")
        Assert.Equal(" 3-#7", tBars)
        ' Three #7 bars give 3 × 0.60 = 1.8 sq in.
        Assert.Equal(1.8, cApp.RebarSet.AreaForBarList(tBars), 6)
    End Sub

    ' The drawings file carries the session state; opening it restores that state.
    <Fact>
    Public Sub SessionStateReadsBackFromTheDrawingsFile()
        StartApp("SAFE")
        cAppDet.CurrDrawingID = 2
        cAppDet.CurrZoomWindow.MinX = 1.5
        cAppDet.CurrZoomWindow.MaxY = 40
        cAppDet.PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkSpacingSep, "- (Dash)")
        cAppDet.PrefMain.Drg.Setup.DrgSizeUnits = "mm"
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        cAppDet.WriteStateToXML(tOut, 0)
        tOut.CloseFile()
        ' Starting again resets the state, so the asserts below can only pass if the values come
        ' from the file.
        StartApp("SAFE")
        Assert.True(cAppDet.InitializeStateFromXML(tName))
        File.Delete(tName)
        Assert.Equal(2, cAppDet.CurrDrawingID)
        Assert.Equal(1.5, cAppDet.CurrZoomWindow.MinX)
        Assert.Equal(40.0, cAppDet.CurrZoomWindow.MaxY)
        Assert.Equal("- (Dash)", cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.BarMarkSpacingSep))
        Assert.Equal("mm", cAppDet.PrefMain.Drg.Setup.DrgSizeUnits)
    End Sub

    ' The main window's log tab lists each step of the run once, with the status the run set.
    <Fact>
    Public Sub DetailingRunIsLoggedWithTheStatusOfEachStep()
        StartApp("SAFE")
        Dim tSeen As New List(Of String)
        Dim tNodes As New List(Of Integer)
        ' A WinForms timer ticks only while a message loop runs, so this tick fires while
        ' InitializeDetailer is showing the main window. Until that window exists the tick returns
        ' and waits for the next one.
        Dim tTimer As New Timer With {.Interval = 200}
        AddHandler tTimer.Tick, Sub()
                                    Dim tMain As fCDMain = Application.OpenForms.OfType(Of fCDMain).FirstOrDefault()
                                    If tMain Is Nothing Then Return
                                    ' The timer is stopped first so that the tick body runs only
                                    ' once.
                                    tTimer.Stop()
                                    For Each tNode As TreeNode In tMain.tvLog.Nodes
                                        tSeen.Add(tNode.Text)
                                    Next
                                    tNodes.Add(tMain.tvLog.GetNodeCount(True))
                                    ' The Renumber dialog blocks PerformClick until it closes.
                                    ' This second timer closes it from inside that loop, so the
                                    ' click returns.
                                    Dim tClose As New Timer With {.Interval = 200}
                                    AddHandler tClose.Tick, Sub() Application.OpenForms.OfType(Of fCDGenRenumberObjects).ToList().ForEach(Sub(f) f.Close())
                                    tClose.Start()
                                    tMain.miRenumber.PerformClick()
                                    tClose.Stop()
                                    ' The node count is taken before and after Renumber. The last
                                    ' assert requires the two counts to be equal.
                                    tNodes.Add(tMain.tvLog.GetNodeCount(True))
                                    ' Closing the main window lets InitializeDetailer return, and
                                    ' only then do the asserts run.
                                    tMain.Close()
                                End Sub
        tTimer.Start()
        Assert.Equal(FunctionResponse.OK, mDetailing.InitializeDetailer())
        Assert.Equal(New String() {"Initializing Detailing Model =OK", "Start Detailing =OK"}, tSeen.ToArray())
        Assert.Equal(2, tNodes.Count)
        Assert.Equal(tNodes(0), tNodes(1))
    End Sub

    ' Every dialog of the program goes through this before it shows: scaled to the screen and to
    ' its font, so that a caption fits its button (Mono draws it only inside a 4-pixel border).
    <Fact>
    Public Sub FormIsScaledToTheScreenAndItsFontAndShown()
        StartApp("Detailer")
        Dim tForm As New Form With {.Width = 400, .Height = 300, .FormBorderStyle = FormBorderStyle.FixedDialog}
        Dim tBtn As New Button With {.Width = 80, .Height = 22, .Text = "OK"}
        tForm.Controls.Add(tBtn)
        cApp.ConfromFormToZENLELIXStandards(tForm)
        Assert.True(tForm.Visible)
        Assert.True(tForm.Width >= CInt(400 * modGeneral.dpi_ScaleX))
        ' The 8 is the 4-pixel border at the top plus the 4-pixel border at the bottom.
        Assert.True(TextRenderer.MeasureText(tBtn.Text, tBtn.Font).Height <= tBtn.Height - 8, "button height " & tBtn.Height)
        tForm.Dispose()
    End Sub

    ' A whole-number box with bounds takes only a number within them.
    <Theory>
    <InlineData("abc", False)>
    <InlineData("50", False)>
    <InlineData("5", True)>
    Public Sub IntegerTextBoxIsCheckedAgainstItsBounds(ByVal inText As String, ByVal inValid As Boolean)
        Dim tMsg As String = ""
        ' The bounds are 1 to 10: "abc" is not a number, and "50" is above the upper bound.
        Assert.Equal(inValid, cApp.ValidateTextBox(New TextBox With {.Text = inText}, DataTypes.IntNumber, 1, 10, tMsg))
    End Sub

    ' The dialog shows the catalogue's text for a known message ID, else the caller's text.
    <Theory>
    <InlineData(ExceptionActions.AddToLog, "cDetObjBeamRC.GenerateRebars", True, Nothing)>
    <InlineData(ExceptionActions.ShowMessageAndLog, "mDetailing.MissingResources", False, "Resource files could not be opened. The detailer will exit now.")>
    <InlineData(ExceptionActions.ShowMessage, "cDetObjBeamRC.GenerateRebars", True, "Can not Generate Rebars")>
    Public Sub HandledExceptionIsLoggedAsAFailedActivity(ByVal inAction As ExceptionActions, ByVal inMsgID As String, ByVal inInRun As Boolean, ByVal inShown As String)
        StartApp("Detailer")
        If inInRun Then cApp.ActivityLog.ActivityStart("Run New Detailing")
        Dim tShown As String = Nothing
        ' The error dialog blocks HandleException. This timer records its text and closes it so
        ' the call returns. With AddToLog no dialog opens, so tShown stays Nothing.
        Dim tTimer As New Timer With {.Interval = 100}
        AddHandler tTimer.Tick, Sub()
                                    For Each tForm As fCDGenErrorMessage In Application.OpenForms.OfType(Of fCDGenErrorMessage).ToList()
                                        tShown = tForm.lblMsg.Text
                                        tForm.Close()
                                    Next
                                End Sub
        tTimer.Start()
        cApp.HandleException(New InvalidOperationException("no bar fits"), inMsgID, "Can not Generate Rebars", inAction)
        tTimer.Stop()
        Assert.Equal(inShown, tShown)
        Dim tTree As New TreeView
        cApp.ActivityLog.PopulateTreeView(tTree)
        Dim tLogged As New List(Of String)
        For Each tNode As TreeNode In If(inInRun, tTree.Nodes(0).Nodes, tTree.Nodes)
            tLogged.Add(tNode.Text & " | " & CType(tNode.Tag, cActivity).Description)
        Next
        ' ShowMessage shows the dialog but leaves the log empty.
        If inAction = ExceptionActions.ShowMessage Then
            Assert.Empty(tLogged)
        Else
            ' A logged failure reads as the caller's text with "=NotOK", and its description is
            ' the message ID, a colon and the exception's message.
            Assert.Equal(New String() {"Can not Generate Rebars =NotOK | " & inMsgID & ": no bar fits"}, tLogged.ToArray())
        End If
    End Sub

    ''' <summary>
    ''' Worked values: 2 + 3 × 16 = 50. -2^2 is -4 and 2^3^2 is 2^9 = 512, which give 508. 7 \ 2 = 3
    ''' plus 10 Mod 4 = 2 gives 5. Sqr(16) × abs(-6) = 24. "1,5" reads as 1.5, so 1.5 × 4 - 0.1 =
    ''' 5.9. The empty expression gives 0.
    ''' </summary>
    <Theory>
    <InlineData("2 + 3 * 4 ^ 2", 50.0)>
    <InlineData("-2^2 + 2^3^2", 508.0)>
    <InlineData("7 \ 2 + 10 Mod 4", 5.0)>
    <InlineData("Sqr(16) * abs(3*-2)", 24.0)>
    <InlineData("1,5 * (2 + 2) - 1E-1", 5.9)>
    <InlineData("", 0.0)>
    Public Sub ExpressionEvaluatorComputesParameterExpressions(ByVal inExp As String, ByVal inVal As Double)
        StartApp("Detailer")
        cApp.ExpEvaluator.Expression = inExp
        ' The comparison is to 9 decimals, so binary rounding in 5.9 does not fail it.
        Assert.Equal(inVal, cApp.ExpEvaluator.Value(), 9)
    End Sub

    ''' <summary>
    ''' The rows are an unclosed bracket, a trailing operator, an unknown name and a number with two
    ''' decimal points.
    ''' </summary>
    <Theory>
    <InlineData("2 * (3")>
    <InlineData("2 +")>
    <InlineData("Width * 2")>
    <InlineData("1.2.3")>
    Public Sub ExpressionEvaluatorRejectsBrokenExpressions(ByVal inExp As String)
        StartApp("Detailer")
        cApp.ExpEvaluator.Expression = inExp
        ' ThrowsAny passes for any exception type, so the test does not fix which one the
        ' evaluator raises.
        Assert.ThrowsAny(Of Exception)(Function() cApp.ExpEvaluator.Value())
    End Sub

End Class
