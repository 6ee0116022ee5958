' Exports the model's drawings to DXF, DWG or XML files in a folder the user picks, with a choice
' of the current drawing, all drawings, or a picked subset. On load the form lists the captions of
' alive drawings, checks once whether AutoCAD can be started, and fills the folder box from the
' model file's folder. OK runs ExportDrawings, which writes the files one drawing at a time. Stop
' sets the shared cApp.UserAction flag, which the export loops poll after Application.DoEvents.
' Option Compare Text makes the unit and caption string comparisons case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Public Class fCDFileExportDrawings

	Const myClassName As String = "FileExportDrawings"

	''' <summary>
	''' Starts as Ignore. Cancel sets it to Cancel; any export run that gets past folder validation
	''' sets it to OK, even one that was stopped part way.
	''' </summary>
	Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
	Private myInternal As Boolean = True
	''' <summary>
	''' 1-based list of the captions of alive drawings: slot 0 is never filled. With three alive
	''' drawings, captions sit at 1..3 and UBound is 3.
	''' </summary>
	Private myDrgList() As String
	''' <summary>
	''' Same 1-based layout as myDrgList, so UBound 0 means nothing is selected. The export loop
	''' reads entries 1 to UBound.
	''' </summary>
	Private mySelList() As String
	Private myFitToPaper As Boolean
	Private myCurrDrgOnly As Boolean = False
	''' <summary>
	''' Set only through CurrentDrawing. When it is Nothing at load, UpdateDisplay disables the
	''' current-drawing option.
	''' </summary>
	Private myDrawing As cDrawing
	Private myDrgs As cDrawings

	Private myModelFile As String

  Private Sub Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    Dim i As Integer
    Dim ic As Integer
    Dim iDrg As Integer

    myInternal = True

    'Keep the anchors while the form is conformed to the standards
    Dim ancFrame1 As AnchorStyles = Frame1.Anchor
    Dim ancPrgMain As AnchorStyles = prgMain.Anchor
    Dim ancLblStatus As AnchorStyles = lblStatus.Anchor
    Dim ancFrame2 As AnchorStyles = Frame2.Anchor
    Dim ancFraDrawings As AnchorStyles = fraDrawings.Anchor
    Dim ancCmdCancel As AnchorStyles = cmdCancel.Anchor
    Dim ancCmdOK As AnchorStyles = cmdOK.Anchor
    Dim ancCmdStop As AnchorStyles = cmdStop.Anchor
    Dim ancLabel1 As AnchorStyles = Label1.Anchor
    Dim ancLabel2 As AnchorStyles = Label2.Anchor
    Dim ancTxtDir As AnchorStyles = txtDir.Anchor
    Dim ancCmdDirectory As AnchorStyles = cmdDirectory.Anchor

    ' Anchors are forced to Top|Left so the standards call cannot move or stretch controls if it
    ' changes the form's size. The saved anchors are put back afterwards so later resizing works
    ' as laid out.
    Frame1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    Frame2.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    fraDrawings.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    prgMain.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    lblStatus.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    cmdCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    cmdOK.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    cmdStop.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    Label1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    Label2.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    txtDir.Anchor = AnchorStyles.Top Or AnchorStyles.Left
    cmdDirectory.Anchor = AnchorStyles.Top Or AnchorStyles.Left

    cApp.ConfromFormToZENLELIXStandards(Me)

    Frame1.Anchor = ancFrame1
    Frame2.Anchor = ancFrame2
    fraDrawings.Anchor = ancFraDrawings
    prgMain.Anchor = ancPrgMain
    lblStatus.Anchor = ancLblStatus
    cmdCancel.Anchor = ancCmdCancel
    cmdOK.Anchor = ancCmdOK
    cmdStop.Anchor = ancCmdStop
    Label1.Anchor = ancLabel1
    Label2.Anchor = ancLabel2
    txtDir.Anchor = ancTxtDir
    cmdDirectory.Anchor = ancCmdDirectory

    ' ReDim Preserve grows the array by one slot for each alive drawing. Dead drawings are left
    ' out, so list positions do not match collection indices.
    myDrgs = cAppDet.Drawings
    For iDrg = 0 To myDrgs.Count - 1
      If myDrgs(iDrg).Alive Then
        ic = ic + 1
        ReDim Preserve myDrgList(ic)
        myDrgList(ic) = myDrgs(iDrg).Caption
      End If
    Next iDrg
    ' i is never assigned, so this creates an empty selection with a single slot 0.
    ReDim mySelList(i)

    Me.Refresh()

    'Check if AutoCAD is available
    Dim oAcadApp As Object

    ' The probe runs only while AutoCAD is not yet known to be present and has not already failed.
    ' It starts an instance and quits it at once. Success sets HasAutoCAD; failure sets
    ' HasAutoCADChecked, so either result skips the probe on the next load.
    If Not cAppDet.HasAutoCAD AndAlso Not cAppDet.HasAutoCADChecked Then
      Try
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        lblStatus.Text = "Checking AutoCAD..."
        Me.Refresh()
        oAcadApp = CreateObject("AutoCAD.Application")
        oAcadApp.Quit()
        cAppDet.HasAutoCAD = True
      Catch ex As Exception
        cAppDet.HasAutoCAD = False
        cAppDet.HasAutoCADChecked = True
      End Try
    End If

    mDetHelp.SetSafeHelp(Me, hlpMain, HelpContextIDs.idhIramFileExportDrawings)

    Me.Cursor = System.Windows.Forms.Cursors.Default
    lblStatus.Text = ""
    Me.Refresh()

    UpdateDisplay()

    ' Besides enabling the controls, this enables the DWG option according to the AutoCAD probe
    ' result.
    EnableButtons(True)
    myInternal = False

  End Sub

	Public ReadOnly Property UserResponse() As UserResponseTypes
		Get
			UserResponse = myResponse
		End Get
	End Property

	Public WriteOnly Property ModelFile() As String
		Set(ByVal Value As String)
			myModelFile = Value
		End Set
	End Property

	''' <summary>
	''' Enables and checks the current-drawing option. If this is not set before load, UpdateDisplay
	''' disables that option and selects all drawings instead.
	''' </summary>
	Public WriteOnly Property CurrentDrawing() As cDrawing
		Set(ByVal Value As cDrawing)
			myDrawing = Value
			optCurrDrg.Enabled = True
			optCurrDrg.Checked = True
		End Set
	End Property

	''' <summary>
	''' Setting True hides the scope choices and shrinks the form to 360 units scaled by dpi_ScaleY.
	''' Setting False does not bring them back.
	''' </summary>
	Public Property ExportCurrentDrawingOnly() As Boolean
		Get
			ExportCurrentDrawingOnly = myCurrDrgOnly
		End Get
		Set(ByVal Value As Boolean)
			myCurrDrgOnly = Value
			If myCurrDrgOnly Then
				optCurrDrg.Visible = False
				optAllDrg.Visible = False
				optSelectedDrg.Visible = False
				cmdDrgList.Visible = False
				fraDrawings.Text = " Export Directory "
        Me.Height = CInt(360 * dpi_ScaleY)
			End If
		End Set
	End Property

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		myResponse = UserResponseTypes.Cancel
		Me.Close()

	End Sub


	Private Sub cmdDirectory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDirectory.Click


		Dim stgDir As String

		' The browser opens at the model's folder. An empty result leaves the folder box
		' unchanged.
		dlgFolder.SelectedPath = Path.GetDirectoryName(myModelFile)
		dlgFolder.ShowDialog()
		stgDir = dlgFolder.SelectedPath

		If (stgDir <> "") Then
			txtDir.Text = stgDir
			ToolTip1.SetToolTip(txtDir, stgDir)
		End If

	End Sub

	Private Sub cmdDrgList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrgList.Click

		' Opening the list also switches the scope to selected drawings. The selection is replaced
		' only when the list dialog returns OK, so a cancelled pick keeps the previous one.
		optSelectedDrg.Checked = True
		Dim frmList As New fCDGenListSelection
		With frmList
			.SetDataList(myDrgList)
			.Text = " Select Drawings"
			.chkNewDrg.Visible = False
			.ShowDialog()
			If .UserResponse = UserResponseTypes.OK Then
				mySelList = .GetSelectedList
			End If
		End With

	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Try

			' The return value is ignored. Validation failures have already shown their own
			' message by this point.
			ExportDrawings()
		Catch ex As Exception

			' The dialog is made usable again. In release builds the exception is dropped.
			prgMain.Visible = False
			Me.Cursor = System.Windows.Forms.Cursors.Default
			EnableButtons(True)
			If Not cApp.ForRelease Then
				cApp.HandleException(ex, myClassName & ".OK", "Export Drawings", ExceptionActions.ShowMessageAndLog)
			End If

		End Try

	End Sub

  Private Function ExportDrawings() As FunctionResponse

    Dim iDrg As Integer
    Dim stgFolder As String
    Dim stgFileName As String
    Dim stgModelName As String
    Dim dDrgScale As Double = 1.0#
    Dim stgSizeUnits As String

    ' mm gives a scale of 25.4. Any other unit, including in, keeps 1.0. The unit test is
    ' case-insensitive, so "MM" also gives 25.4.
    stgSizeUnits = cAppDet.PrefMain.Drg.Setup.DrgSizeUnits
    If stgSizeUnits = "mm" Then
      dDrgScale = 25.4#
    ElseIf stgSizeUnits = "in" Then
      dDrgScale = 1.0#
    End If

    stgModelName = Path.GetFileNameWithoutExtension(myModelFile)

    stgFolder = txtDir.Text

    Dim lngRnd As Integer

    ' An empty or missing folder stops the export before anything is written. A valid folder gets
    ' a trailing backslash: D:\Exports becomes D:\Exports\.
    If stgFolder <> "" Then
      If System.IO.Directory.Exists(stgFolder) Then
        lngRnd = stgFolder.Length - 1
        If stgFolder.Substring(lngRnd, 1) <> "\" Then
          stgFolder = stgFolder & "\"
        End If
      Else
        cApp.ShowMsgBox("Can not Export Drawings. The Directory Path is Not Valid.")
        Return FunctionResponse.NotOK
      End If
    Else
      cApp.ShowMsgBox("Can not Export Drawings. The Directory Path is Not Valid.")
      Return FunctionResponse.NotOK
    End If

    ' Resets the shared flag so that a Stop from an earlier run cannot cancel this one.
    cApp.UserAction = UserResponseTypes.OK

    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

    If optCurrDrg.Checked Then
      ' The current drawing is exported only if it has at least one alive graphic object;
      ' otherwise no file is written. Its file name uses the caption alone, without the model
      ' name.
      If myDrawing.GrObjects.AliveCount > 0 Then

        'Do Current Drawing Only
        lblStatus.Text = "Exporting Drawing: "

        stgFileName = stgFolder & cApp.GetValidFileName(myDrawing.Caption)

        Me.Refresh()
        If optExportDXF.Checked Then
          stgFileName = stgFileName & ".dxf"
          myDrawing.SavetoDXF(stgFileName, dDrgScale)
        ElseIf optExportDWG.Checked Then
          stgFileName = stgFileName & ".dwg"
          myDrawing.SavetoDWG(stgFileName, dDrgScale)
        ElseIf optDetailer.Checked Then
          stgFileName = stgFileName & ".XML"
          myDrawing.SavetoXML(stgFileName)
        End If

        lblStatus.Text = "Ready"

      End If

      'Do All Drawings
    ElseIf optAllDrg.Checked Then
      Dim numberOfDrwings As Integer
      Dim iDrgloop As Integer
      EnableButtons(False)
      prgMain.Minimum = 0
      ' The maximum counts every drawing, dead or alive, while the value advances only for
      ' exported ones.
      prgMain.Maximum = myDrgs.Count
      prgMain.Visible = True
      numberOfDrwings = myDrgs.AliveCount()

      For iDrg = 0 To myDrgs.Count - 1
        ' The second test passes for any non-negative count, so alive drawings with no objects are
        ' exported too.
        If myDrgs(iDrg).Alive AndAlso (myDrgs(iDrg).GrObjects.AliveCount >= 0) Then
          iDrgloop = iDrgloop + 1
          prgMain.Value = iDrgloop
          lblStatus.Text = "Exporting Drawing: " & iDrgloop.ToString & " of " & numberOfDrwings.ToString
          ' Example: model Bridge.mdl and caption Sheet 1 give "Bridge Sheet 1", cleaned by
          ' GetValidFileName, then .dxf, .dwg or .XML.
          stgFileName = stgFolder & cApp.GetValidFileName(stgModelName & " " & myDrgs(iDrg).Caption)
          If optExportDXF.Checked Then
            stgFileName = stgFileName & ".dxf"
            myDrgs(iDrg).SavetoDXF(stgFileName, dDrgScale)
          ElseIf optExportDWG.Checked Then
            stgFileName = stgFileName & ".dwg"
            myDrgs(iDrg).SavetoDWG(stgFileName, dDrgScale)
          ElseIf optDetailer.Checked Then
            stgFileName = stgFileName & ".XML"
            myDrgs(iDrg).SavetoXML(stgFileName)
          End If
          ' DoEvents lets a Stop click run and set UserAction. Cancellation therefore takes effect
          ' between drawings, never during a save.
          Application.DoEvents()
          If cApp.UserAction = UserResponseTypes.Cancel Then
            EnableButtons(True)
            Exit For
          End If
        End If

      Next iDrg

      If cApp.UserAction = UserResponseTypes.Cancel Then
        lblStatus.Text = "Export Cancelled"
      Else
        lblStatus.Text = "Ready"
      End If

    Else
      'Do Selected Drawings
      If UBound(mySelList) = 0 Then
        Me.Cursor = System.Windows.Forms.Cursors.Default
        cApp.ShowMsgBox("No Drawings are selected.")
        Exit Function
      End If
      EnableButtons(False)
      prgMain.Minimum = 0
      prgMain.Maximum = UBound(mySelList)
      prgMain.Visible = True
      Dim iCount As Integer
      iCount = UBound(mySelList)
      Dim counter As Integer
      Dim totalDrawings As Integer = 0
      ' Selected captions are handled in list order. For each one, every drawing with a matching
      ' caption is exported, so several drawings sharing a caption all get written. The Exit For
      ' inside the inner loop leaves only that loop; the check after it leaves the outer one.
      For counter = 1 To iCount
        For iDrg = 0 To myDrgs.Count - 1
          If myDrgs(iDrg).Caption = mySelList(counter) Then
            totalDrawings = totalDrawings + 1
            prgMain.Value = totalDrawings
            lblStatus.Text = "Exporting Drawing: " & totalDrawings.ToString & " of " & iCount.ToString
            stgFileName = stgFolder & cApp.GetValidFileName(stgModelName & " " & myDrgs(iDrg).Caption)
            If optExportDXF.Checked Then
              stgFileName = stgFileName & ".dxf"
              myDrgs(iDrg).SavetoDXF(stgFileName, dDrgScale)
            ElseIf optExportDWG.Checked Then
              stgFileName = stgFileName & ".dwg"
              myDrgs(iDrg).SavetoDWG(stgFileName, dDrgScale)
            ElseIf optDetailer.Checked Then
              stgFileName = stgFileName & ".XML"
              myDrgs(iDrg).SavetoXML(stgFileName)
            End If
            Application.DoEvents()
            If cApp.UserAction = UserResponseTypes.Cancel Then
              EnableButtons(True)
              Exit For
            End If
          End If

        Next iDrg
        If cApp.UserAction = UserResponseTypes.Cancel Then
          Exit For
        End If

      Next counter
      If cApp.UserAction = UserResponseTypes.Cancel Then
        lblStatus.Text = "Export Cancelled"
        lblStatus.Visible = True
      Else
        lblStatus.Text = "Ready"
      End If
    End If
    prgMain.Visible = False
    Me.Cursor = System.Windows.Forms.Cursors.Default
    ' OK is reported even after a cancelled run. The dialog stays open for further exports.
    myResponse = UserResponseTypes.OK

    EnableButtons(True)

  End Function
  ''' <summary>
  ''' Stop is always enabled exactly when the other controls are disabled. The DWG option ignores
  ''' inVal and follows only the AutoCAD probe.
  ''' </summary>
  Private Sub EnableButtons(ByRef inVal As Boolean)

    cmdCancel.Enabled = inVal
    cmdOK.Enabled = inVal
    cmdStop.Enabled = Not inVal
    cmdDrgList.Enabled = inVal
    cmdDirectory.Enabled = inVal
    Frame2.Enabled = inVal
    fraDrawings.Enabled = inVal

    optExportDWG.Enabled = cAppDet.HasAutoCAD

  End Sub


	Private Sub optSelectedDrg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectedDrg.CheckedChanged

		' Picking drawings from the list is offered only while the selected-drawings scope is
		' checked.
		cmdDrgList.Enabled = optSelectedDrg.Checked

	End Sub

	Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click

		' Only sets the shared flag. The running loop reads it after its next DoEvents.
		cApp.UserAction = UserResponseTypes.Cancel

	End Sub

	Private Sub UpdateDisplay()

		' The folder box defaults to the model file's folder, replacing any earlier text.
		txtDir.Text = Path.GetDirectoryName(myModelFile)
		ToolTip1.SetToolTip(txtDir, txtDir.Text)

		If myDrawing Is Nothing Then
			optCurrDrg.Enabled = False
			optAllDrg.Checked = True
		End If

	End Sub

End Class
