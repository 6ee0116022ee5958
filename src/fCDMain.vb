''' <summary>
''' The main window that ShowDrawings opens on cAppDet.Drawings: the current sheet in a drawing
''' viewer, a tree of the drawings and of the detailed model, the activity log, and a menu that
''' opens every job on the current drawing, view or detailed objects.
''' </summary>
Public Class fCDMain
    Private WithEvents myViewer As cGrViewerDrawing
    Private WithEvents myDrawing As cDrawing
    Private myDetMain As New cDetailerMain

#Region "Display"
    Private Sub fCDMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = cAppDet.DetActivation.FormCaption()
        Me.Icon = cApp.AppIcon
        cApp.StatusPanel = sbMain
        cApp.StatusPanelX = sbpX
        cApp.StatusPanelY = sbpY
        cApp.StatusPanelW = sbpW
        cApp.StatusPanelH = sbpH
        cApp.ActivityLog.LogForm = Me
        cApp.ActivityLog.MessageLabel = lblMessage
        Me.WindowState = FormWindowState.Maximized
        splMain.SplitterDistance = 240
        myViewer = New cGrViewerDrawing(picMain)
        myViewer.AllowSelect = True
        myViewer.ShowHover = True
        UpdateDisplay()
    End Sub

    ''' <summary>Rebuilds the trees and shows the current drawing again.</summary>
    Private Sub UpdateDisplay()
        Dim i As Integer
        tvDrawings.Nodes.Clear()
        Dim tDrgs As TreeNode = tvDrawings.Nodes.Add("Drawings")
        For i = 0 To cAppDet.Drawings.Count - 1
            tDrgs.Nodes.Add(cAppDet.Drawings(i).Caption).Tag = i
        Next
        tDrgs.Expand()
        cAppDet.DetModel.UpdateTreeNode(tvDrawings.Nodes.Add("Detailed Model"))
        tvLog.Nodes.Clear()
        cApp.ActivityLog.PopulateTreeView(tvLog)
        ShowDrawing(Math.Max(0, Math.Min(cAppDet.CurrDrawingID, cAppDet.Drawings.Count - 1)))
    End Sub

    Private Sub ShowDrawing(ByVal inID As Integer)
        If cAppDet.Drawings.Count = 0 Then Return
        cAppDet.CurrDrawingID = inID
        myDrawing = cAppDet.Drawings(inID)
        myViewer.GraphicModel = myDrawing
        myViewer.ResetView(True)
        myViewer.RefreshDisplay()
        cApp.UpdateStatus(myDrawing.Caption, StatusLevelTypes.Ready)
    End Sub

    Private Sub tvDrawings_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvDrawings.AfterSelect
        If TypeOf e.Node.Tag Is Integer Then
            ShowDrawing(CInt(e.Node.Tag))
        ElseIf TypeOf e.Node.Tag Is cDetailedObject Then
            cAppDet.CurrentDetObj = CType(e.Node.Tag, cDetailedObject)
        End If
    End Sub

    Private Sub picMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMain.Resize
        If myViewer IsNot Nothing AndAlso myDrawing IsNot Nothing Then myViewer.ResetView(True)
    End Sub

    Private Sub myDrawing_AfterMouseDown(ByVal outSelList As cBaseCollection, ByVal outDx As Double, ByVal outDy As Double) Handles myDrawing.AfterMouseDown
        cApp.UpdateXYCordStatus(outDx, outDy)
    End Sub

    Private Sub myDrawing_MouseUpAfterMove(ByVal outObjList As cBaseCollection, ByVal outDx As Double, ByVal outDy As Double) Handles myDrawing.MouseUpAfterMove
        cApp.UpdateWHCordStatus(outDx, outDy)
        myViewer.RefreshDisplay()
    End Sub

    ''' <summary>The view selected on the current drawing, else its first view.</summary>
    Private Function CurrentView() As cGrView2D
        If myDrawing Is Nothing Then Return Nothing
        For Each tObj As cGraphicObject In myDrawing.SelectedObjects
            If TypeOf tObj Is cGrView2D Then Return CType(tObj, cGrView2D)
        Next
        If myDrawing.GrViews.Count > 0 Then Return myDrawing.GrViews(0)
        Return Nothing
    End Function

    ''' <summary>The sub model of the current detailed object, else the one of inType.</summary>
    Private Function CurrentSubModel(ByVal inType As DetModelTypes) As cDetailedSubModel
        If cAppDet.CurrentDetObj IsNot Nothing AndAlso TypeOf cAppDet.CurrentDetObj.Parent Is cDetailedSubModel Then
            Return CType(cAppDet.CurrentDetObj.Parent, cDetailedSubModel)
        End If
        Return cAppDet.DetModel(inType)
    End Function

    Private Function AskFile(ByVal inDlg As FileDialog, ByVal inFilter As String) As String
        inDlg.Filter = inFilter
        If inDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Return inDlg.FileName
        Return ""
    End Function
#End Region

#Region "File"
    Private Sub miSaveDetailing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSaveDetailing.Click
        Dim tFile As String = AskFile(New SaveFileDialog, "Detailing (*.xml)|*.xml")
        If tFile <> "" Then myDetMain.SaveDetailing(tFile, True, True, True)
    End Sub

    Private Sub miSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSaveSettings.Click
        Dim tFile As String = AskFile(New SaveFileDialog, "Settings (*.xml)|*.xml")
        If tFile <> "" Then cAppDet.Detailer.SaveSettings(tFile)
    End Sub

    Private Sub miSaveProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSaveProject.Click
        Dim tFile As String = AskFile(New SaveFileDialog, "Project (*.xml)|*.xml")
        If tFile = "" Then Return
        Dim tProj As New cDetailedProject
        tProj.DetModel = cAppDet.DetModel
        tProj.PrefSets = cAppDet.PrefSets
        tProj.PrefMain = cAppDet.PrefMain
        tProj.Drawings = cAppDet.Drawings
        tProj.CurrDrawingID = cAppDet.CurrDrawingID
        tProj.ViewOptions = cApp.ViewOptions
        tProj.AppActivation = cAppDet.DetActivation
        tProj.SaveToXML(tFile, "")
    End Sub

    Private Sub miOpenDrawings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOpenDrawings.Click
        Dim tFile As String = AskFile(New OpenFileDialog, "Drawings (*.csdb;*.cedb;*.xml)|*.csdb;*.cedb;*.xml")
        If tFile = "" Then Return
        cAppDet.InitializeStateFromXML(tFile)
        cAppDet.Drawings = cAppDet.Detailer.OpenDrawingsFromFile(tFile)
        UpdateDisplay()
    End Sub

    Private Sub miReRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReRun.Click
        Dim tDlg As New OpenFileDialog
        tDlg.FileName = cAppDet.DetActivation.GetFileNameDrawings()
        Dim tFile As String = AskFile(tDlg, "Drawings (*.csdb;*.cedb)|*.csdb;*.cedb")
        If tFile = "" Then Return
        cAppDet.DetActivation.PreviousDetFile = tFile
        cAppDet.DetActivation.DetAvailable = True
        cAppDet.Detailer.RunDetailingFromFile()
        UpdateDisplay()
    End Sub

    Private Sub miExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExport.Click
        Dim tDlg As New fCDFileExportDrawings
        tDlg.ModelFile = cAppDet.DetActivation.GetFileNameModel
        tDlg.CurrentDrawing = myDrawing
        tDlg.ShowDialog(Me)
    End Sub

    Private Sub miPrintDrawings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrintDrawings.Click
        Dim tDlg As New fCDFilePrintDrawings
        tDlg.CurrentDrawing = myDrawing
        tDlg.ShowDialog(Me)
    End Sub

    Private Sub miPrintView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrintView.Click
        If CurrentView() Is Nothing Then Return
        Dim tDlg As New fCDFilePrintView
        tDlg.GrView = CurrentView()
        tDlg.ShowDialog(Me)
    End Sub

    Private Sub miExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing hands the results back to the analysis program (drawings file, model backup and
    ''' return message), when it named a model.
    ''' </summary>
    Private Sub fCDMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If cAppDet.DetActivation.GetFileNameModel <> "" Then myDetMain.CloseApplication(Me)
    End Sub
#End Region

#Region "View"
    Private Sub miSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSelect.Click
        myViewer.DrawMode = GrViewerModes.SelectGen
    End Sub

    Private Sub miZoomWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomWindow.Click
        myViewer.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miZoomAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomAll.Click
        myViewer.ResetView(True)
    End Sub

    Private Sub miZoomPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomPrevious.Click
        myViewer.ZoomPrevious()
    End Sub

    Private Sub miZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomIn.Click
        myViewer.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myViewer.ZoomOut(0.1)
    End Sub

    Private Sub miPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPan.Click
        myViewer.DrawMode = GrViewerModes.MovePan
    End Sub

    Private Sub miGraphicsTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miGraphicsTest.Click
        If CurrentView() Is Nothing Then Return
        Dim tDlg As New fCDGraphicsTest
        tDlg.SetView(CurrentView().View2D)
        tDlg.ShowDialog(Me)
    End Sub
#End Region

#Region "Edit"
    Private Sub miEditText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEditText.Click
        If CurrentView() Is Nothing Then Return
        Dim tDlg As New fCDEditorText
        tDlg.GRView2D = CurrentView()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miViewProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miViewProps.Click
        If CurrentView() Is Nothing Then Return
        Dim tDlg As New fCDEditViewProperties
        tDlg.GRView2D = CurrentView()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Lays the chosen kinds of view of the chosen sub models out on new drawings. The selection
    ''' dialog's lists are 1-based, slot 0 unused, both ways.
    ''' </summary>
    Private Sub miAddViews_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAddViews.Click
        Dim tSubs() As cDetailedSubModel = cAppDet.DetModel.GetSubModels()
        Dim tCaps(tSubs.GetUpperBound(0) + 1) As String
        For i As Integer = 0 To tSubs.GetUpperBound(0)
            tCaps(i + 1) = tSubs(i).Caption
        Next
        Dim tDlg As New fCDGenListSelectionDouble
        tDlg.SetDataLists(tCaps, New String() {""}.Concat([Enum].GetNames(GetType(MemberDetViewTypes))).ToArray())
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse <> UserResponseTypes.OK Then Return
        Dim tViews As New cGrViews2D
        For Each tCap As String In tDlg.GetSelectedList1().Skip(1)
            For Each tType As String In tDlg.GetSelectedList2().Skip(1)
                Dim tGVs As cGrViews2D = tSubs(Array.IndexOf(tCaps, tCap) - 1).GetViews(DetMaterialTypes.RC, _
                    CType([Enum].Parse(GetType(MemberDetViewTypes), tType), MemberDetViewTypes))
                For i As Integer = 0 To tGVs.Count - 1
                    tViews.Add(tGVs(i), "")
                Next
            Next
        Next
        If tViews.Count = 0 Then Return
        Dim tDraws As cDrawings = cDetailer.GetDrawingsForViews(tViews, DrawingTypes.Blank, _
            New cDrawing("Temp", cAppDet.PrefMain.Drg.Setup))
        For i As Integer = 0 To tDraws.Count - 1
            cAppDet.Drawings.Add(tDraws(i))
        Next
        UpdateDisplay()
    End Sub

    Private Sub miRenumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRenumber.Click
        Dim tDlg As New fCDGenRenumberObjects
        tDlg.DetModel = CurrentSubModel(DetModelTypes.BeamsRC)
        tDlg.ShowDialog(Me)
        UpdateDisplay()
    End Sub
#End Region

#Region "Detailing"
    Private Sub miBeamRebars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamRebars.Click
        Dim tDlg As New fCDObjBeamRebarEditor
        tDlg.DetailedModel = cAppDet.DetModel(DetModelTypes.BeamsRC)
        tDlg.InitializeDisplay()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miBeamSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamSections.Click
        Dim tDlg As New fCDObjBeamSectionEditor
        tDlg.DetailedModel = cAppDet.DetModel(DetModelTypes.BeamsRC)
        tDlg.InitializeDisplay()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSlabRebars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabRebars.Click
        Dim tDlg As New fCDObjSlabRebarEditor
        tDlg.DetailedObjects = cAppDet.DetModel(DetModelTypes.Slabs).DetObjects
        tDlg.InitializeDisplayMultiObj()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSlabSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabSections.Click
        Dim tDlg As New fCDObjSlabSectionEditor
        tDlg.DetailedObjects = cAppDet.DetModel(DetModelTypes.Slabs).DetObjects
        tDlg.InitializeDisplayMultiObj()
        tDlg.ShowDialog(Me)
        myViewer.RefreshDisplay()
    End Sub
#End Region

#Region "Preferences"
    Private Sub miSheetSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSheetSetup.Click
        Dim tDlg As New fCDPrefDrawingSetupNew
        tDlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Opens the chosen general preference as a form built from its XML. Member preferences build
    ''' no form of their own (their pages show in fCDPrefGenObject).
    ''' </summary>
    Private Sub miPrefPages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrefPages.Click
        Dim tPrefs As New List(Of cDetPreferance)
        For Each tSet As cDetailingPrefSet In New cDetailingPrefSet() {cAppDet.PrefSets.Gen}
            For i As Integer = 0 To tSet.Preferences.Count - 1
                tPrefs.Add(tSet.Preferences(i))
            Next
        Next
        Dim tList As New fCDGenListSelection
        tList.SetDataList(New String() {""}.Concat(tPrefs.Select(Function(p) p.Caption)).ToArray())
        tList.ShowDialog(Me)
        If tList.UserResponse <> UserResponseTypes.OK Then Return
        For Each tCap As String In tList.GetSelectedList().Skip(1)
            Dim tDlg As New frmRCDGeneralXMLBasedForm
            tDlg.DetPrefernce = tPrefs.First(Function(p) p.Caption = tCap)
            tDlg.ShowDialog(Me)
        Next
    End Sub

    Private Sub miRebarShapes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRebarShapes.Click
        Dim tDlg As New fCDPrefRebarShapes
        tDlg.SetData(cAppDet.PrefMain.Memb)
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse = UserResponseTypes.OK Then cAppDet.PrefMain.Memb = tDlg.GetData()
    End Sub

    Private Sub miSlabPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabPrefs.Click
        Dim tDlg As New fCDPrefGenObject
        tDlg.SetObjectType(RCMemberTypes.Slabs)
        tDlg.ShowDialog(Me)
    End Sub

    Private Sub miBeamPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamPrefs.Click
        Dim tDlg As New fCDPrefGenObject
        tDlg.SetObjectType(RCMemberTypes.Beams)
        tDlg.ShowDialog(Me)
    End Sub

    Private Sub miViewOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miViewOptions.Click
        Dim tDlg As New fCDPrefViewOpts
        tDlg.OutPutDevice = OutputDevices.GDIPlus
        tDlg.ShowDialog(Me)
        cAppDet.DetModel.AssignViewPropsFromViewOpts()
        myViewer.RefreshDisplay()
    End Sub
#End Region

End Class
