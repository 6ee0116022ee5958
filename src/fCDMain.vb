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
        If cAppDet.DetActivation.GetFileNameModel <> "" Then cAppDet.SafeModelFileName = IO.Path.GetFullPath(cAppDet.DetActivation.GetFileNameModel)
        Me.WindowState = FormWindowState.Maximized
        splMain.SplitterDistance = 240
        myViewer = New cGrViewerDrawing(picMain)
        myViewer.AllowSelect = True
        myViewer.ShowHover = True
        Me.KeyPreview = True
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' KeyPreview is set on the form, so keys reach the viewer here whatever control has focus.
    ''' Arrow keys that nudge a selection go no further, so they do not switch the left tabs.
    ''' </summary>
    Private Sub fCDMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        myViewer.OnKeyDown(sender, e)
        e.Handled = e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down AndAlso myDrawing IsNot Nothing AndAlso myDrawing.SelectedObjects.Count > 0
    End Sub

    Private Sub fCDMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        myViewer.OnKeyPress(sender, e)
    End Sub

    Private Sub fCDMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        myViewer.OnKeyUp(sender, e)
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

    ''' <summary>The view selected on the current drawing, else its first live view.</summary>
    Private Function CurrentView() As cGrView2D
        If myDrawing Is Nothing Then Return Nothing
        For Each tObj As cGraphicObject In myDrawing.SelectedObjects
            If TypeOf tObj Is cGrView2D Then Return CType(tObj, cGrView2D)
        Next
        For Each tView As cGrView2D In myDrawing.GrViews
            If tView.Alive Then Return tView
        Next
        Return Nothing
    End Function

    ''' <summary>The sub model of the detailed object selected in the tree, else the one of inType.
    ''' cAppDet.CurrentDetObj is not read: the detailing sets it to each object it draws.</summary>
    Private Function CurrentSubModel(ByVal inType As DetModelTypes) As cDetailedSubModel
        Dim tObj As cDetailedObject = If(tvDrawings.SelectedNode Is Nothing, Nothing, TryCast(tvDrawings.SelectedNode.Tag, cDetailedObject))
        If tObj IsNot Nothing AndAlso TypeOf tObj.Parent Is cDetailedSubModel Then
            Return CType(tObj.Parent, cDetailedSubModel)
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

    ''' <summary>
    ''' Reads the file's state and drawings and makes the detailed model it holds the one the tree
    ''' and the editors work on. A file without drawings leaves the current ones; a file that
    ''' holds neither drawings nor settings (preference values) is refused.
    ''' </summary>
    Private Sub miOpenDrawings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOpenDrawings.Click
        Dim tFile As String = AskFile(New OpenFileDialog, "Drawings (*.csdb;*.cedb;*.xml)|*.csdb;*.cedb;*.xml")
        If tFile = "" Then Return
        Dim tDraws As cDrawings = cAppDet.Detailer.OpenDrawingsFromFile(tFile)
        Dim tXML As New cXMLFile(tFile, OpenMode.Input)
        Do Until tXML.EOF OrElse tXML.TagText = cAppDet.PrefSets.XMLTag
            tXML.ReadNextLine()
        Loop
        tXML.CloseFile()
        If tDraws.Count = 0 And tXML.TagText <> cAppDet.PrefSets.XMLTag Then
            cApp.ShowMsgBox("The file " & tFile & " holds no drawings and no settings.")
            Return
        End If
        ' The units, design code and rebar set of the run that wrote the file (its activation node)
        ' are set as the start sets them, before the file's settings and model are read in them;
        ' the program and the model file stay the ones this start was given.
        tXML = New cXMLFile(tFile, OpenMode.Input)
        Do Until tXML.EOF OrElse tXML.TagText = "ZENLELIXDetAppActivation"
            tXML.ReadNextLine()
        Loop
        If tXML.TagText = "ZENLELIXDetAppActivation" Then
            Dim tAct As New sDetAppActivation(0)
            tAct.ReadFromXML(tXML, "/ZENLELIXDetAppActivation")
            With cAppDet.DetActivation
                .DataBaseUnits = tAct.DataBaseUnits
                .PresentUnits = tAct.PresentUnits
                .DesignUnits = tAct.DesignUnits
                .DesignCodes = tAct.DesignCodes
                .DetStandards = tAct.DetStandards
                .RebarSet = tAct.RebarSet
            End With
            ' The merge tolerance was set from the size of the model the start read; it is kept.
            Dim tMerge As Double = cAppDet.PrefMain.Tol.Gen.PointMerge
            mDetailing.InitializeForActivation()
            cAppDet.PrefMain.Tol.Gen.PointMerge = tMerge
        End If
        tXML.CloseFile()
        cAppDet.InitializeStateFromXML(tFile)
        cAppDet.PrefMain.UpdateFromDetPrefSets()
        cAppDet.PrefMain.ConvertToModelUnits()
        cAppDet.RaiseObjectIdCounts(tFile)
        If tDraws.Count > 0 Then cAppDet.Drawings = tDraws
        ' A .csdb has no root node, so the file is read whole as a project for its model.
        Dim tProj As New cDetailedProject
        tXML = New cXMLFile(tFile, OpenMode.Input)
        tProj.ReadFromXML(tXML, "/" & tProj.XMLTag)
        tXML.CloseFile()
        Dim tPrev As New cDetailedProject
        tXML = New cXMLFile(tFile, OpenMode.Input)
        tPrev.ReadFromXML(tXML, "/" & tPrev.XMLTag)
        tXML.CloseFile()
        If tProj.DetModel IsNot Nothing Then
            cAppDet.DetModel = tProj.DetModel
            ' The file keeps the bars of the beams, slabs, mats and footings but not the schedules:
            ' each sub-model is marked generated (its objects keep their bars; the bars of the beams,
            ' and of the slabs and mats, whose layout the file does not keep, are generated anew and
            ' the file's edited bars put back on them, as a re-run does) and their schedules are
            ' marked afresh from them. The column stacks, wall stacks and wall groups
            ' keep only their drawn views, none of their bars, so their schedules stay empty and the
            ' tables Edit > Add Views makes of them have no rows.
            Dim tSubs() As cDetailedSubModel = tProj.DetModel.GetSubModels()
            For i As Integer = 0 To tSubs.GetUpperBound(0)
                If tSubs(i) IsNot Nothing Then
                    If TypeOf tSubs(i) Is cDetSubModelSlabs Or TypeOf tSubs(i) Is cDetSubModelMats Then
                        For j As Integer = 0 To tSubs(i).DetObjects.Count - 1
                            DirectCast(tSubs(i).DetObjects(j), cDetObjectSlab).GenerateRebars()
                            DirectCast(tSubs(i).DetObjects(j), cDetObjectSlab).SynchronizeWithPrevious(tPrev.DetModel.GetSubModels()(i).DetObjects(j))
                        Next
                    End If
                    tSubs(i).GenerateRebars()
                    If TypeOf tSubs(i) Is cDetSubModelBeamsRC Then tSubs(i).ApplyEditedRebarsToCurrent()
                    tSubs(i).UpdateRebarsAfterEditing()
                    If TypeOf tSubs(i) Is cDetSubModelMats Or TypeOf tSubs(i) Is cDetSubModelFootings Then
                        For j As Integer = 0 To tSubs(i).DetObjects.Count - 1
                            DirectCast(tSubs(i).DetObjects(j), cDetObjectSlab).UpdateRebarsAfterEditing()
                        Next
                    End If
                End If
            Next
        End If
        UpdateDisplay()
    End Sub

    Private Sub miReRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miReRun.Click
        Dim tDlg As New OpenFileDialog
        tDlg.FileName = cAppDet.DetActivation.GetFileNameDrawings()
        ' A relative name is taken from the dialog's last folder, so the model's folder is named in full.
        If cAppDet.SafeModelFileName <> "" Then tDlg.FileName = IO.Path.ChangeExtension(cAppDet.SafeModelFileName, IO.Path.GetExtension(tDlg.FileName))
        Dim tFile As String = AskFile(tDlg, "Drawings (*.csdb;*.cedb)|*.csdb;*.cedb")
        If tFile = "" Then Return
        cAppDet.DetActivation.PreviousDetFile = tFile
        cAppDet.DetActivation.DetAvailable = True
        ' A run that fails (a model or previous detailing file not there) is reported, as the
        ' start reports it, and the window stays open.
        Try
            cAppDet.Detailer.RunDetailingFromFile()
        Catch ex As Exception
            cApp.HandleException(ex, "MainDetailing.ReRun", "The detailing could not be re-run. " & ex.Message, ExceptionActions.ShowMessageAndLog, ExceptionLevels.Warning)
            Return
        End Try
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
        tDlg.SetView(CType(CurrentView().Clone, cGrView2D).View2D)
        tDlg.ShowDialog(Me)
    End Sub
#End Region

#Region "Edit"
    ''' <summary>
    ''' Undoes the newest entry of cApp.UndoList (the viewer's deletes and moves), as the text
    ''' editor's Undo does, and redraws the current sheet.
    ''' </summary>
    Private Sub miUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUndo.Click
        myViewer.UndoOperation()
    End Sub

    ''' <summary>
    ''' The editor takes the notes out of the view it is given and puts them back only on OK, so,
    ''' as the title import does, it edits a prepared copy, which takes the view's place after OK,
    ''' on the sheet and in the main window's undo entries.
    ''' </summary>
    Private Sub miEditText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEditText.Click
        Dim i As Integer
        Dim tView As cGrView2D = CurrentView()
        If tView Is Nothing Then Return
        Dim tDlg As New fCDEditorText
        Dim tCopy As cGrView2D = CType(tView.Clone, cGrView2D)
        tCopy.PrepareForEditing()
        tDlg.GRView2D = tCopy
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse = UserResponseTypes.OK Then
            For i = 0 To myDrawing.GrViews.Count - 1
                If myDrawing.GrViews(i) Is tView Then myDrawing.GrViews.SetItem(i, tCopy)
            Next
            For Each tOp As cOperation In cApp.UndoList
                For i = 0 To tOp.TargetObjets.Count - 1
                    If tOp.TargetObjets(i) Is tView Then tOp.TargetObjets.SetItem(i, tCopy)
                Next
            Next
            myDrawing.ClearSelection()
        End If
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
    ''' Lays the chosen kinds of view of the chosen sub models out on new drawings, or, with the
    ''' dialog's new-drawing box cleared, on the current drawing below its views, what does not fit
    ''' there on new drawings. The selection dialog's lists are 1-based, slot 0 unused, both ways.
    ''' </summary>
    Private Sub miAddViews_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAddViews.Click
        Dim i, j, k As Integer
        Dim tSubs() As cDetailedSubModel = cAppDet.DetModel.GetSubModels()
        Dim tCaps(tSubs.GetUpperBound(0) + 1) As String
        For i = 0 To tSubs.GetUpperBound(0)
            tCaps(i + 1) = tSubs(i).Caption
        Next
        Dim tNames() As String = [Enum].GetNames(GetType(MemberDetViewTypes))
        Dim tTypes(tNames.GetUpperBound(0) + 1) As String
        For i = 0 To tNames.GetUpperBound(0)
            tTypes(i + 1) = tNames(i)
        Next
        Dim tDlg As New fCDGenListSelectionDouble
        tDlg.SetDataLists(tCaps, tTypes)
        tDlg.AddNewDrawingOption = True
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse <> UserResponseTypes.OK Then Return
        Dim tSel1() As String = tDlg.GetSelectedList1()
        Dim tSel2() As String = tDlg.GetSelectedList2()
        Dim tViews As New cGrViews2D
        For i = 1 To tSel1.GetUpperBound(0)
            For j = 1 To tSel2.GetUpperBound(0)
                Dim tGVs As cGrViews2D = tSubs(Array.IndexOf(tCaps, tSel1(i)) - 1).GetViews(DetMaterialTypes.RC, _
                    CType([Enum].Parse(GetType(MemberDetViewTypes), tSel2(j)), MemberDetViewTypes))
                For k = 0 To tGVs.Count - 1
                    tViews.Add(tGVs(k), "")
                Next
            Next
        Next
        If tViews.Count = 0 Then Return
        Dim tDraws As cDrawings = cDetailer.GetDrawingsForViews(tViews, DrawingTypes.Blank, _
            New cDrawing("Temp", cAppDet.PrefMain.Drg.Setup))
        If Not tDlg.AddNewDrawingOption And myDrawing IsNot Nothing Then
            ' The part of the current drawing that holds no view is its net area below its lowest
            ' view. The rows of the first new drawing that fit there move down onto it; the rows
            ' left move up to the top of that drawing.
            Dim tOld As New sBounds2D(1)
            Dim tNew As New sBounds2D(1)
            Dim tTop As Double = Single.MinValue
            Dim tDy As Double = 0
            For k = 0 To myDrawing.GrViews.Count - 1
                If myDrawing.GrViews(k).Alive Then tOld.Update(myDrawing.GrViews(k).ProjectedBounds)
            Next
            For k = 0 To tDraws(0).GrViews.Count - 1
                tNew.Update(tDraws(0).GrViews(k).ProjectedBounds)
            Next
            If tOld.IsValid Then tDy = Math.Min(0, tOld.MinY - cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY - tNew.MaxY)
            For k = tDraws(0).GrViews.Count - 1 To 0 Step -1
                If tDraws(0).GrViews(k).ProjectedBounds.MinY + tDy >= myDrawing.GetNetArea.Y1 Then
                    tDraws(0).GrViews(k).Move(0, tDy, 0)
                    myDrawing.GrViews.Add(tDraws(0).GrViews(k), "")
                    tDraws(0).GrViews.Remove(k)
                Else
                    tTop = Math.Max(tTop, tDraws(0).GrViews(k).ProjectedBounds.MaxY)
                End If
            Next
            For k = 0 To tDraws(0).GrViews.Count - 1
                tDraws(0).GrViews(k).Move(0, tNew.MaxY - tTop, 0)
            Next
        End If
        For i = 0 To tDraws.Count - 1
            If tDraws(i).GrViews.Count > 0 Then cAppDet.Drawings.Add(tDraws(i))
        Next
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' After OK every view of the sub model is regenerated with the new labels, on the drawings
    ''' and when added later; the slab, mat and footing objects drop the plan they keep, which tags
    ''' the beams too, so their plans on the drawings are drawn again. A view on a sheet keeps its
    ''' own caption through the update, so the objects' views then take their base view's new caption.
    ''' </summary>
    Private Sub miRenumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRenumber.Click
        Dim i, j As Integer
        Dim tSub As cDetailedSubModel = CurrentSubModel(DetModelTypes.BeamsRC)
        If tSub Is Nothing Then Return
        Dim tDlg As New fCDGenRenumberObjects
        tDlg.DetModel = tSub
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse <> UserResponseTypes.OK Then Return
        Dim tBVs As cDetBaseViews = tSub.GetBaseViews()
        For i = 0 To tBVs.Count - 1
            tBVs(i).IsModified = True
        Next
        For i = 0 To cAppDet.DetModel.SubModelCount
            For j = 0 To If(cAppDet.DetModel(i) Is Nothing, -1, cAppDet.DetModel(i).DetObjects.Count - 1)
                cAppDet.DetModel(i).DetObjects(j).ResetBaseViewsForUpdating()
            Next
        Next
        cAppDet.Detailer.UpdateViewsOnDrawings()
        For i = 0 To cAppDet.Drawings.Count - 1
            For j = 0 To cAppDet.Drawings(i).GrViews.Count - 1
                Dim tBV As cDetBaseView = tBVs.GetBaseView(cAppDet.Drawings(i).GrViews(j).BaseViewID)
                If tBV IsNot Nothing AndAlso tBV.DetailedObject IsNot tSub Then cAppDet.Drawings(i).GrViews(j).UpdateCaption(tBV.Caption)
            Next
        Next
        UpdateDisplay()
    End Sub
#End Region

#Region "Detailing"
    ''' <summary>
    ''' After a rebar editor, OK updates the rebar schedule and the views on the drawings; any
    ''' other answer puts the bars back as they were.
    ''' </summary>
    Private Sub AfterRebarEditing(ByVal inSub As cDetailedSubModel, ByVal inResp As UserResponseTypes)
        If inResp = UserResponseTypes.OK Then
            inSub.UpdateRebarsAfterEditing()
            cAppDet.Detailer.UpdateViewsOnDrawings()
        Else
            inSub.UpdateRebarsAfterEditingCancelled()
        End If
        UpdateDisplay()
    End Sub

    Private Sub miBeamRebars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamRebars.Click
        If cAppDet.DetModel(DetModelTypes.BeamsRC) Is Nothing Then Return
        Dim tDlg As New fCDObjBeamRebarEditor
        tDlg.DetailedModel = cAppDet.DetModel(DetModelTypes.BeamsRC)
        tDlg.ShowDialog(Me)
        AfterRebarEditing(tDlg.DetailedModel, tDlg.UserResponse)
    End Sub

    Private Sub miBeamSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamSections.Click
        If cAppDet.DetModel(DetModelTypes.BeamsRC) Is Nothing Then Return
        Dim tDlg As New fCDObjBeamSectionEditor
        tDlg.DetailedModel = cAppDet.DetModel(DetModelTypes.BeamsRC)
        tDlg.InitializeDisplay()
        tDlg.ShowDialog(Me)
        ' OK updates the views on the drawings, as after a rebar editor; Cancel only refreshes.
        If tDlg.UserResponse = UserResponseTypes.OK Then cAppDet.Detailer.UpdateViewsOnDrawings() : UpdateDisplay()
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSlabRebars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabRebars.Click
        If cAppDet.DetModel(DetModelTypes.Slabs) Is Nothing Then Return
        Dim tDlg As New fCDObjSlabRebarEditor
        tDlg.DetailedObjects = cAppDet.DetModel(DetModelTypes.Slabs).DetObjects
        tDlg.ShowDialog(Me)
        AfterRebarEditing(cAppDet.DetModel(DetModelTypes.Slabs), tDlg.UserResponse)
    End Sub

    Private Sub miSlabSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabSections.Click
        If cAppDet.DetModel(DetModelTypes.Slabs) Is Nothing Then Return
        Dim tDlg As New fCDObjSlabSectionEditor
        tDlg.DetailedObjects = cAppDet.DetModel(DetModelTypes.Slabs).DetObjects
        tDlg.InitializeDisplayMultiObj()
        tDlg.ShowDialog(Me)
        ' OK updates the views on the drawings, as after a rebar editor; Cancel only refreshes.
        If tDlg.UserResponse = UserResponseTypes.OK Then cAppDet.Detailer.UpdateViewsOnDrawings() : UpdateDisplay()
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
    ''' no form of their own (their pages show in fCDPrefGenObject). As in ShowObjectPrefs, each
    ''' page's values are buffered and read back unless the answer is OK. New views and drawings
    ''' then take the preferences as the pages leave them.
    ''' </summary>
    Private Sub miPrefPages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrefPages.Click
        Dim i As Integer
        Dim tPrefs As cDetPreferences = cAppDet.PrefSets.Gen.Preferences
        Dim tCaps(tPrefs.Count) As String
        For i = 0 To tPrefs.Count - 1
            tCaps(i + 1) = tPrefs(i).Caption
        Next
        Dim tList As New fCDGenListSelection
        tList.SetDataList(tCaps)
        tList.Text = "Select Preference Pages"
        tList.ShowDrawingOption = False
        tList.ShowDialog(Me)
        If tList.UserResponse <> UserResponseTypes.OK Then Return
        Dim tSel() As String = tList.GetSelectedList()
        For i = 1 To tSel.GetUpperBound(0)
            Dim tPref As cDetPreferance = tPrefs(Array.IndexOf(tCaps, tSel(i)) - 1)
            tPref.SaveValsInBuffer("TempPrefMain")
            Dim tDlg As New frmRCDGeneralXMLBasedForm
            tDlg.DetPrefernce = tPref
            tDlg.ShowDialog(Me)
            If tDlg.UserResponse <> UserResponseTypes.OK Then tPref.ReadValsFromBuffer("TempPrefMain")
        Next
        cAppDet.PrefMain.UpdateFromDetPrefSets()
        cAppDet.PrefMain.ConvertToModelUnits()
    End Sub

    Private Sub miRebarShapes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRebarShapes.Click
        Dim tDlg As New fCDPrefRebarShapes
        tDlg.SetData(cAppDet.PrefMain.Memb)
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse = UserResponseTypes.OK Then cAppDet.PrefMain.Memb = tDlg.GetData()
        If tDlg.UserResponse = UserResponseTypes.OK Then cAppDet.PrefMain.UpdatePrefsAfterEdit()
    End Sub

    ''' <summary>
    ''' The form buffers only the slab and beam preferences ("TempPref" and its index), so the
    ''' shown member's main preference is buffered here too, and read back unless the answer is OK.
    ''' </summary>
    Private Sub ShowObjectPrefs(ByVal inType As RCMemberTypes, ByVal inMain As DetPrefOptsMain)
        Dim tPref As cDetPreferance = cAppDet.PrefSets.Memb.GetMainPreference(inMain)
        tPref.SaveValsInBuffer("TempPrefMain")
        Dim tDlg As New fCDPrefGenObject
        tDlg.SetObjectType(inType)
        tDlg.ShowDialog(Me)
        If tDlg.UserResponse <> UserResponseTypes.OK Then tPref.ReadValsFromBuffer("TempPrefMain")
    End Sub

    Private Sub miSlabPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSlabPrefs.Click
        ShowObjectPrefs(RCMemberTypes.Slabs, DetPrefOptsMain.DetPrefOptsMainSlab)
    End Sub

    Private Sub miBeamPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBeamPrefs.Click
        ShowObjectPrefs(RCMemberTypes.Beams, DetPrefOptsMain.DetPrefOptsMainBeam)
    End Sub

    Private Sub miMatPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miMatPrefs.Click
        ShowObjectPrefs(RCMemberTypes.Mats, DetPrefOptsMain.DetPrefOptsMainMat)
    End Sub

    Private Sub miFootingPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFootingPrefs.Click
        ShowObjectPrefs(RCMemberTypes.Footings, DetPrefOptsMain.DetPrefOptsMainFooting)
    End Sub

    ''' <summary>
    ''' The options go to the model's views and to the views on every drawing.
    ''' </summary>
    Private Sub miViewOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miViewOptions.Click
        Dim tDlg As New fCDPrefViewOpts
        tDlg.OutPutDevice = OutputDevices.GDIPlus
        tDlg.ShowDialog(Me)
        cAppDet.DetModel.AssignViewPropsFromViewOpts()
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            cAppDet.Drawings(i).AssignViewPropsFromViewOpts()
        Next
        myViewer.RefreshDisplay()
    End Sub
#End Region

End Class
