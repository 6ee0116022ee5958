Option Compare Text

Imports CSINAControls
Imports System.Runtime.InteropServices

Module mDetailing

    ''' <summary>
    ''' Arguments are separated by "|" rather than spaces. An empty command line yields one empty
    ''' element.
    ''' </summary>
    Private Function GetCommandLineArgs() As String()
        Dim sArray() As String
        Dim sArg As String
        Dim sParser As String = "|"
        sArg = Command()
        sArray = sArg.Split(sParser.ToCharArray)
        Return sArray
    End Function

    ''' <summary>
    ''' The program's start. The analysis program names the activation file it wrote (one
    ''' ZENLELIXDetAppActivation node) as the first argument; with none, the stand-alone detailer starts.
    ''' </summary>
    Public Sub Main()
        Dim tArgs() As String = GetCommandLineArgs()
        Application.EnableVisualStyles()
        cAppDet.DetActivation = New sDetAppActivation(0)
        If tArgs(0) <> "" Then
            Dim tFile As New cXMLFile(tArgs(0), OpenMode.Input)
            cAppDet.DetActivation.ReadFromXML(tFile, "/ZENLELIXDetAppActivation")
            tFile.CloseFile()
        Else
            cAppDet.DetActivation.ProgName = "Detailer"
        End If
        InitializeDetailer()
    End Sub

    ''' <summary>
    ''' Creates the application objects and sets the shared state every job reads, for the
    ''' activation in cAppDet.DetActivation: folders, activity log, units, rebar set, error
    ''' messages, preference sets, sheet sizes and scales, design code, print documents.
    ''' </summary>
    Friend Sub InitializeApplication()
        cApp.CurrentApp = New cAppDet
        cApp.TempPath = IO.Path.Combine(IO.Path.GetTempPath(), "SelteVo", CStr(Process.GetCurrentProcess.Id)) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(cApp.TempPath)
        cApp.ResurcePath = IO.Path.Combine(cApp.AppPath, "Resources") & IO.Path.DirectorySeparatorChar
        cApp.LocalLanguage = LocalLanguages.English
        cApp.UserInterfaceLevel = UserInterfaceLevels.Advance
        cApp.UserInterfaceStyle = UserInterfaceStyle.XP
        cApp.TextSizes = New Double() {0, 6, 8, 9, 10, 12, 14, 15, 18, 20, 24}
        ' Bent bars are flattened at GDI+'s default flatness; at 0 Mono gives no usable points.
        cApp.GrPathFlatNess = 0.25F
        cApp.ActivityLog = New cActivityLog
        cApp.UndoList = New cOperations
        cApp.PrintDocDrg = New Printing.PrintDocument
        cApp.PrintDocView = New Printing.PrintDocument
        cApp.ErrorMessages.OpenFromXML(cAppDet.GetPathPrefixMessageFile() & "ErrorMessages.CSFD")
        InitializeForActivation()
    End Sub

    ''' <summary>
    ''' The part of the start that the activation's units and design code decide: units, rebar set,
    ''' sheet sizes and scales, preference sets and their standard's defaults, design code. File >
    ''' Open Drawings runs it again for the activation a detailing file holds.
    ''' </summary>
    Friend Sub InitializeForActivation()
        ' The activation's present units pick the US or metric defaults; the model itself is
        ' detailed in kip-inch units (GenerateMainModelFromFile brings it there).
        Dim tUnits As String = "Metric"
        If cAppDet.DetActivation.PresentUnits <= eDataBaseUnits.Eng_Kip_ft Then tUnits = "US"
        cApp.WorkUnits = New cWorkUnitsZENLELIX
        cApp.WorkUnits.InitializeDimFormats(cAppDet.PrefMain.Units.DimFormats)
        cApp.WorkUnits.AssignUnitCodes(cAppDet.PrefMain.Units.ModelItemUnits, eDataBaseUnits.Eng_Kip_in)
        If tUnits = "US" Then
            cApp.WorkUnits.InitializeFromFile(cApp.ResurcePath & "General\WorkUnits.ssf", WorkUnitTypes.US)
        Else
            cApp.WorkUnits.InitializeFromFile(cApp.ResurcePath & "General\WorkUnits.ssf", WorkUnitTypes.Metric)
            cApp.WorkUnits.PresentUnits = cAppDet.DetActivation.PresentUnits
        End If
        cApp.RebarSet = New cRebarSetZENLELIX
        cApp.RebarSet.InitializeFromFile(cApp.ResurcePath & "General\RebarSets.ssf", cAppDet.DetActivation.RebarSet)
        cAppDet.DrgSizes = New sDODrawingSizesList(0)
        cAppDet.DrgScales = New sDODrawingScalesList(0)
        cAppDet.DetRunOptions = New sDetailRunOptions(0)
        cAppDet.PrefMain.Drg.ViewPlaceOpts = New sDOViewPlaceOpts(0)
        cAppDet.PrefSets = New cDetailingPrefSets
        cAppDet.DetActivation.InitialzePreferences()
        cAppDet.PrefMain.Drg.Setup = New sDODrawingSetup(0)
        cAppDet.PrefMain.Drg.Symbols = New sDrawingSymbols(0)
        cAppDet.DrgScales.ScalesID = cAppDet.PrefMain.Drg.Setup.DrgScalesID
        ' SetDetStandardDefaults covers ACI_315_05 and BS_8666_05 (units, rebar marks, sheet and
        ' scale lists, member preferences in those units); the other standards get the units alone.
        cAppDet.SetDetUnitsDefaults(tUnits)
        cAppDet.PrefMain.InitializeForStandards(cAppDet.DetActivation.DetStandards)
        cAppDet.SetDetStandardDefaults(cAppDet.DetActivation.DetStandards, tUnits, True)
        Select Case cAppDet.DetActivation.DetStandards
            ' The detailing standard picks the design code object. Any standard not listed falls
            ' back to the ACI code.
            Case DetStandards.ACI_315_05
                cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(4, 60, 40)
            Case DetStandards.BS_8666_05
                cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97(40, 60, 40)
            Case DetStandards.Indian
                cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000(40, 60, 40)
            Case Else
                cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(40, 60, 40)
        End Select
        cApp.CurrentTextSizeInInch = cAppDet.PrefMain.Drg.Setup.BasicTextH
        cApp.CurrentArrowSizeInInch = cAppDet.PrefMain.Drg.Setup.BasicSymbH
        cApp.CurrentLineThicknessInInch = cAppDet.PrefMain.Drg.Setup.BasicLineTh
    End Sub

    Friend Function InitializeDetailer() As FunctionResponse
        ' ProgName is matched case-insensitively under Option Compare Text; any unknown name, like
        ' "Detailer", gets the stand-alone detailer.
        Select Case cAppDet.DetActivation.ProgName
            Case "SAFE"
                cAppDet.Detailer = New cDetailerSAFE
            Case "ETABS"
                cAppDet.Detailer = New cDetailerETABS

            Case "Detailer"

                cAppDet.Detailer = New cDetailerStandAlone

            Case Else
                cAppDet.Detailer = New cDetailerStandAlone
        End Select

        Try
            InitializeApplication()
            cAppDet.Detailer.StartApplication()
        Catch ex As System.Exception
            ' Routing depends on the exception's exact message text, so changing that text in
            ' StartApplication moves it to the generic branch.
            Select Case ex.Message
                Case "Resource Files Not Found."
                    cApp.HandleException(ex, "mDetailing.MissingResources", _
                    "Resource Files Could not be opened. ZentaTia will Exit Now. If this Error occurs repeatedly, please contact ZENLELIX for support", ExceptionActions.ShowMessageAndLog, _
                    ExceptionLevels.Fatal)
                Case Else
                    cApp.HandleException(ex, "mDetailing.InitializeApplication", _
                    "Could not Initialize the Program. ZentaTia will Exit Now. If this Error occurs repeatedly, please contact ZENLELIX for support", ExceptionActions.ShowMessageAndLog, _
                    ExceptionLevels.Fatal)
            End Select
            ' Both branches log the error as fatal; the caller is expected to stop when NotOK is
            ' returned.
            Return FunctionResponse.NotOK
        End Try
        Return FunctionResponse.OK
    End Function

End Module
