<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDPrefViewOpts
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDPrefViewOpts))
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.lblGray = New System.Windows.Forms.Label
        Me.trvMain = New System.Windows.Forms.TreeView
        Me.grpArrows = New System.Windows.Forms.GroupBox
        Me.cboArrowEnd = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboArrowStart = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.chkLeaderEnd = New System.Windows.Forms.CheckBox
        Me.chkFillEnd = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboArrowSizeEnd = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.chkLeaderStart = New System.Windows.Forms.CheckBox
        Me.cboArrowSizeStart = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.chkFillStart = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.cmdDefaults = New System.Windows.Forms.Button
        Me.cmdSame = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cboLayer = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkVisible = New System.Windows.Forms.CheckBox
        Me.grpText = New System.Windows.Forms.GroupBox
        Me.chkAllCap = New System.Windows.Forms.CheckBox
        Me.cboTxtAlign = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkText = New System.Windows.Forms.CheckBox
        Me.chkItalic = New System.Windows.Forms.CheckBox
        Me.cboFontSize = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboFont = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkBold = New System.Windows.Forms.CheckBox
        Me.lblClrText = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grpFill = New System.Windows.Forms.GroupBox
        Me.sldTransperancy = New System.Windows.Forms.HScrollBar
        Me.chkTextue = New System.Windows.Forms.CheckBox
        Me.chkFill = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblClrFill = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.grpLine = New System.Windows.Forms.GroupBox
        Me.chkLine = New System.Windows.Forms.CheckBox
        Me.cboTypeLine = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboThickLine = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblclrLine = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.imlArrowLeft = New System.Windows.Forms.ImageList(Me.components)
        Me.imlArrowRight = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListOfTree = New System.Windows.Forms.ImageList(Me.components)
        Me.grpMain.SuspendLayout()
        Me.grpArrows.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpText.SuspendLayout()
        Me.grpFill.SuspendLayout()
        Me.grpLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.lblGray)
        Me.grpMain.Controls.Add(Me.trvMain)
        Me.grpMain.Controls.Add(Me.grpArrows)
        Me.grpMain.Controls.Add(Me.cmdDefaults)
        Me.grpMain.Controls.Add(Me.cmdSame)
        Me.grpMain.Controls.Add(Me.GroupBox2)
        Me.grpMain.Controls.Add(Me.grpText)
        Me.grpMain.Controls.Add(Me.cmdCancel)
        Me.grpMain.Controls.Add(Me.cmdOK)
        Me.grpMain.Controls.Add(Me.grpFill)
        Me.grpMain.Controls.Add(Me.grpLine)
        Me.grpMain.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpMain.Location = New System.Drawing.Point(4, 4)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(827, 480)
        Me.grpMain.TabIndex = 1
        Me.grpMain.TabStop = False
        '
        'lblGray
        '
        Me.lblGray.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblGray.Location = New System.Drawing.Point(541, 436)
        Me.lblGray.Name = "lblGray"
        Me.lblGray.Size = New System.Drawing.Size(76, 20)
        Me.lblGray.TabIndex = 10
        Me.lblGray.Text = "Color"
        Me.lblGray.Visible = False
        '
        'trvMain
        '
        Me.trvMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trvMain.Location = New System.Drawing.Point(8, 19)
        Me.trvMain.Name = "trvMain"
        Me.trvMain.Size = New System.Drawing.Size(248, 448)
        Me.trvMain.TabIndex = 9
        '
        'grpArrows
        '
        Me.grpArrows.Controls.Add(Me.cboArrowEnd)
        Me.grpArrows.Controls.Add(Me.cboArrowStart)
        Me.grpArrows.Controls.Add(Me.chkLeaderEnd)
        Me.grpArrows.Controls.Add(Me.chkFillEnd)
        Me.grpArrows.Controls.Add(Me.Label13)
        Me.grpArrows.Controls.Add(Me.Label8)
        Me.grpArrows.Controls.Add(Me.cboArrowSizeEnd)
        Me.grpArrows.Controls.Add(Me.Label12)
        Me.grpArrows.Controls.Add(Me.chkLeaderStart)
        Me.grpArrows.Controls.Add(Me.cboArrowSizeStart)
        Me.grpArrows.Controls.Add(Me.Label14)
        Me.grpArrows.Controls.Add(Me.chkFillStart)
        Me.grpArrows.Controls.Add(Me.Label15)
        Me.grpArrows.Controls.Add(Me.Label16)
        Me.grpArrows.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpArrows.Location = New System.Drawing.Point(533, 20)
        Me.grpArrows.Name = "grpArrows"
        Me.grpArrows.Size = New System.Drawing.Size(282, 248)
        Me.grpArrows.TabIndex = 0
        Me.grpArrows.TabStop = False
        Me.grpArrows.Text = " Arrow Heads and Leaders  "
        '
        'cboArrowEnd
        '
        Me.cboArrowEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowEnd.FormattingEnabled = True
        Me.cboArrowEnd.ImageList = Nothing
        Me.cboArrowEnd.Location = New System.Drawing.Point(127, 152)
        Me.cboArrowEnd.Name = "cboArrowEnd"
        Me.cboArrowEnd.Size = New System.Drawing.Size(136, 21)
        Me.cboArrowEnd.TabIndex = 15
        '
        'cboArrowStart
        '
        Me.cboArrowStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowStart.FormattingEnabled = True
        Me.cboArrowStart.ImageList = Nothing
        Me.cboArrowStart.Location = New System.Drawing.Point(127, 45)
        Me.cboArrowStart.Name = "cboArrowStart"
        Me.cboArrowStart.Size = New System.Drawing.Size(135, 21)
        Me.cboArrowStart.TabIndex = 14
        '
        'chkLeaderEnd
        '
        Me.chkLeaderEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLeaderEnd.Location = New System.Drawing.Point(128, 220)
        Me.chkLeaderEnd.Name = "chkLeaderEnd"
        Me.chkLeaderEnd.Size = New System.Drawing.Size(96, 16)
        Me.chkLeaderEnd.TabIndex = 0
        Me.chkLeaderEnd.Text = "Show Leader"
        '
        'chkFillEnd
        '
        Me.chkFillEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFillEnd.Location = New System.Drawing.Point(24, 220)
        Me.chkFillEnd.Name = "chkFillEnd"
        Me.chkFillEnd.Size = New System.Drawing.Size(96, 16)
        Me.chkFillEnd.TabIndex = 1
        Me.chkFillEnd.Text = "Arrow is Filled"
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(12, 140)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "At Line End"
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(12, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "At Line Start"
        '
        'cboArrowSizeEnd
        '
        Me.cboArrowSizeEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowSizeEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboArrowSizeEnd.Location = New System.Drawing.Point(128, 186)
        Me.cboArrowSizeEnd.Name = "cboArrowSizeEnd"
        Me.cboArrowSizeEnd.Size = New System.Drawing.Size(135, 21)
        Me.cboArrowSizeEnd.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(24, 189)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 16)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "Arrow Size"
        '
        'chkLeaderStart
        '
        Me.chkLeaderStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLeaderStart.Location = New System.Drawing.Point(128, 108)
        Me.chkLeaderStart.Name = "chkLeaderStart"
        Me.chkLeaderStart.Size = New System.Drawing.Size(96, 16)
        Me.chkLeaderStart.TabIndex = 8
        Me.chkLeaderStart.Text = "Show Leader"
        '
        'cboArrowSizeStart
        '
        Me.cboArrowSizeStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowSizeStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboArrowSizeStart.Location = New System.Drawing.Point(128, 75)
        Me.cboArrowSizeStart.Name = "cboArrowSizeStart"
        Me.cboArrowSizeStart.Size = New System.Drawing.Size(135, 21)
        Me.cboArrowSizeStart.TabIndex = 9
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(26, 78)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 20)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Arrow Size"
        '
        'chkFillStart
        '
        Me.chkFillStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFillStart.Location = New System.Drawing.Point(24, 108)
        Me.chkFillStart.Name = "chkFillStart"
        Me.chkFillStart.Size = New System.Drawing.Size(96, 16)
        Me.chkFillStart.TabIndex = 11
        Me.chkFillStart.Text = "Arrow is Filled"
        '
        'Label15
        '
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(24, 162)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(96, 19)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "Arrow Style"
        '
        'Label16
        '
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(24, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 20)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "Arrow Style"
        '
        'cmdDefaults
        '
        Me.cmdDefaults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDefaults.Location = New System.Drawing.Point(533, 360)
        Me.cmdDefaults.Name = "cmdDefaults"
        Me.cmdDefaults.Size = New System.Drawing.Size(124, 24)
        Me.cmdDefaults.TabIndex = 1
        Me.cmdDefaults.Text = "Restore Defaults"
        Me.cmdDefaults.UseVisualStyleBackColor = True
        '
        'cmdSame
        '
        Me.cmdSame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSame.Location = New System.Drawing.Point(689, 360)
        Me.cmdSame.Name = "cmdSame"
        Me.cmdSame.Size = New System.Drawing.Size(124, 24)
        Me.cmdSame.TabIndex = 2
        Me.cmdSame.Text = "Same As Screen"
        Me.cmdSame.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboLayer)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.chkVisible)
        Me.GroupBox2.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox2.Location = New System.Drawing.Point(533, 274)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(280, 72)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " General "
        '
        'cboLayer
        '
        Me.cboLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboLayer.Location = New System.Drawing.Point(128, 17)
        Me.cboLayer.Name = "cboLayer"
        Me.cboLayer.Size = New System.Drawing.Size(135, 21)
        Me.cboLayer.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Layer"
        '
        'chkVisible
        '
        Me.chkVisible.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVisible.Location = New System.Drawing.Point(12, 48)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(180, 16)
        Me.chkVisible.TabIndex = 2
        Me.chkVisible.Text = "This Item is Visible"
        '
        'grpText
        '
        Me.grpText.Controls.Add(Me.chkAllCap)
        Me.grpText.Controls.Add(Me.cboTxtAlign)
        Me.grpText.Controls.Add(Me.Label6)
        Me.grpText.Controls.Add(Me.chkText)
        Me.grpText.Controls.Add(Me.chkItalic)
        Me.grpText.Controls.Add(Me.cboFontSize)
        Me.grpText.Controls.Add(Me.Label11)
        Me.grpText.Controls.Add(Me.cboFont)
        Me.grpText.Controls.Add(Me.Label10)
        Me.grpText.Controls.Add(Me.chkBold)
        Me.grpText.Controls.Add(Me.lblClrText)
        Me.grpText.Controls.Add(Me.Label9)
        Me.grpText.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpText.Location = New System.Drawing.Point(272, 276)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(249, 192)
        Me.grpText.TabIndex = 4
        Me.grpText.TabStop = False
        Me.grpText.Text = " Text "
        '
        'chkAllCap
        '
        Me.chkAllCap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllCap.Location = New System.Drawing.Point(113, 157)
        Me.chkAllCap.Name = "chkAllCap"
        Me.chkAllCap.Size = New System.Drawing.Size(100, 16)
        Me.chkAllCap.TabIndex = 0
        Me.chkAllCap.Text = "All Uppercase"
        '
        'cboTxtAlign
        '
        Me.cboTxtAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTxtAlign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboTxtAlign.Location = New System.Drawing.Point(113, 101)
        Me.cboTxtAlign.Name = "cboTxtAlign"
        Me.cboTxtAlign.Size = New System.Drawing.Size(117, 21)
        Me.cboTxtAlign.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(12, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 20)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Alignment"
        '
        'chkText
        '
        Me.chkText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkText.Location = New System.Drawing.Point(12, 157)
        Me.chkText.Name = "chkText"
        Me.chkText.Size = New System.Drawing.Size(88, 16)
        Me.chkText.TabIndex = 3
        Me.chkText.Text = "Show Text"
        '
        'chkItalic
        '
        Me.chkItalic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkItalic.Location = New System.Drawing.Point(113, 135)
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.Size = New System.Drawing.Size(76, 16)
        Me.chkItalic.TabIndex = 4
        Me.chkItalic.Text = "Italic"
        '
        'cboFontSize
        '
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboFontSize.Location = New System.Drawing.Point(113, 74)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(117, 21)
        Me.cboFontSize.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(12, 74)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 20)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Size"
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboFont.Location = New System.Drawing.Point(113, 46)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(117, 21)
        Me.cboFont.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(12, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 20)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Font"
        '
        'chkBold
        '
        Me.chkBold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.Location = New System.Drawing.Point(12, 135)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(76, 16)
        Me.chkBold.TabIndex = 9
        Me.chkBold.Text = "Bold"
        '
        'lblClrText
        '
        Me.lblClrText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClrText.Location = New System.Drawing.Point(110, 18)
        Me.lblClrText.Name = "lblClrText"
        Me.lblClrText.Size = New System.Drawing.Size(104, 20)
        Me.lblClrText.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(12, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 20)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Color"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(689, 411)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(595, 411)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'grpFill
        '
        Me.grpFill.Controls.Add(Me.sldTransperancy)
        Me.grpFill.Controls.Add(Me.chkTextue)
        Me.grpFill.Controls.Add(Me.chkFill)
        Me.grpFill.Controls.Add(Me.Label5)
        Me.grpFill.Controls.Add(Me.lblClrFill)
        Me.grpFill.Controls.Add(Me.Label7)
        Me.grpFill.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpFill.Location = New System.Drawing.Point(272, 156)
        Me.grpFill.Name = "grpFill"
        Me.grpFill.Size = New System.Drawing.Size(249, 112)
        Me.grpFill.TabIndex = 7
        Me.grpFill.TabStop = False
        Me.grpFill.Text = " Fill "
        '
        'sldTransperancy
        '
        Me.sldTransperancy.Location = New System.Drawing.Point(113, 50)
        Me.sldTransperancy.Name = "sldTransperancy"
        Me.sldTransperancy.Size = New System.Drawing.Size(117, 18)
        Me.sldTransperancy.TabIndex = 7
        '
        'chkTextue
        '
        Me.chkTextue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTextue.Location = New System.Drawing.Point(113, 84)
        Me.chkTextue.Name = "chkTextue"
        Me.chkTextue.Size = New System.Drawing.Size(104, 16)
        Me.chkTextue.TabIndex = 0
        Me.chkTextue.Text = "Show Texture"
        '
        'chkFill
        '
        Me.chkFill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFill.Location = New System.Drawing.Point(15, 84)
        Me.chkFill.Name = "chkFill"
        Me.chkFill.Size = New System.Drawing.Size(85, 16)
        Me.chkFill.TabIndex = 1
        Me.chkFill.Text = "Filled"
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 20)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Transparency"
        '
        'lblClrFill
        '
        Me.lblClrFill.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClrFill.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClrFill.Location = New System.Drawing.Point(113, 16)
        Me.lblClrFill.Name = "lblClrFill"
        Me.lblClrFill.Size = New System.Drawing.Size(117, 20)
        Me.lblClrFill.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(12, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 20)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Color"
        '
        'grpLine
        '
        Me.grpLine.Controls.Add(Me.chkLine)
        Me.grpLine.Controls.Add(Me.cboTypeLine)
        Me.grpLine.Controls.Add(Me.Label4)
        Me.grpLine.Controls.Add(Me.cboThickLine)
        Me.grpLine.Controls.Add(Me.Label3)
        Me.grpLine.Controls.Add(Me.lblclrLine)
        Me.grpLine.Controls.Add(Me.Label1)
        Me.grpLine.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpLine.Location = New System.Drawing.Point(272, 20)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(249, 128)
        Me.grpLine.TabIndex = 8
        Me.grpLine.TabStop = False
        Me.grpLine.Text = " Line "
        '
        'chkLine
        '
        Me.chkLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLine.Location = New System.Drawing.Point(12, 98)
        Me.chkLine.Name = "chkLine"
        Me.chkLine.Size = New System.Drawing.Size(144, 16)
        Me.chkLine.TabIndex = 0
        Me.chkLine.Text = "Show Line"
        '
        'cboTypeLine
        '
        Me.cboTypeLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTypeLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboTypeLine.Location = New System.Drawing.Point(116, 75)
        Me.cboTypeLine.Name = "cboTypeLine"
        Me.cboTypeLine.Size = New System.Drawing.Size(114, 21)
        Me.cboTypeLine.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Type"
        '
        'cboThickLine
        '
        Me.cboThickLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboThickLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboThickLine.Location = New System.Drawing.Point(116, 48)
        Me.cboThickLine.Name = "cboThickLine"
        Me.cboThickLine.Size = New System.Drawing.Size(114, 21)
        Me.cboThickLine.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Thickness"
        '
        'lblclrLine
        '
        Me.lblclrLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblclrLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblclrLine.Location = New System.Drawing.Point(116, 20)
        Me.lblclrLine.Name = "lblclrLine"
        Me.lblclrLine.Size = New System.Drawing.Size(114, 20)
        Me.lblclrLine.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Color"
        '
        'imlArrowLeft
        '
        Me.imlArrowLeft.ImageStream = CType(resources.GetObject("imlArrowLeft.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlArrowLeft.TransparentColor = System.Drawing.Color.Transparent
        Me.imlArrowLeft.Images.SetKeyName(0, "")
        Me.imlArrowLeft.Images.SetKeyName(1, "")
        Me.imlArrowLeft.Images.SetKeyName(2, "")
        Me.imlArrowLeft.Images.SetKeyName(3, "")
        Me.imlArrowLeft.Images.SetKeyName(4, "")
        Me.imlArrowLeft.Images.SetKeyName(5, "")
        Me.imlArrowLeft.Images.SetKeyName(6, "")
        Me.imlArrowLeft.Images.SetKeyName(7, "")
        Me.imlArrowLeft.Images.SetKeyName(8, "")
        Me.imlArrowLeft.Images.SetKeyName(9, "")
        Me.imlArrowLeft.Images.SetKeyName(10, "")
        '
        'imlArrowRight
        '
        Me.imlArrowRight.ImageStream = CType(resources.GetObject("imlArrowRight.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlArrowRight.TransparentColor = System.Drawing.Color.Transparent
        Me.imlArrowRight.Images.SetKeyName(0, "")
        Me.imlArrowRight.Images.SetKeyName(1, "")
        Me.imlArrowRight.Images.SetKeyName(2, "")
        Me.imlArrowRight.Images.SetKeyName(3, "")
        Me.imlArrowRight.Images.SetKeyName(4, "")
        Me.imlArrowRight.Images.SetKeyName(5, "")
        Me.imlArrowRight.Images.SetKeyName(6, "")
        Me.imlArrowRight.Images.SetKeyName(7, "")
        Me.imlArrowRight.Images.SetKeyName(8, "")
        Me.imlArrowRight.Images.SetKeyName(9, "")
        Me.imlArrowRight.Images.SetKeyName(10, "")
        '
        'ImageListOfTree
        '
        Me.ImageListOfTree.ImageStream = CType(resources.GetObject("ImageListOfTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListOfTree.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageListOfTree.Images.SetKeyName(0, "")
        Me.ImageListOfTree.Images.SetKeyName(1, "")
        Me.ImageListOfTree.Images.SetKeyName(2, "")
        Me.ImageListOfTree.Images.SetKeyName(3, "")
        Me.ImageListOfTree.Images.SetKeyName(4, "")
        Me.ImageListOfTree.Images.SetKeyName(5, "")
        Me.ImageListOfTree.Images.SetKeyName(6, "")
        Me.ImageListOfTree.Images.SetKeyName(7, "")
        '
        'fCDPrefViewOpts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(839, 490)
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDPrefViewOpts"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Options"
        Me.grpMain.ResumeLayout(False)
        Me.grpArrows.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.grpText.ResumeLayout(False)
        Me.grpFill.ResumeLayout(False)
        Me.grpLine.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents grpArrows As System.Windows.Forms.GroupBox
    Friend WithEvents chkLeaderEnd As System.Windows.Forms.CheckBox
    Friend WithEvents chkFillEnd As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboArrowSizeEnd As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkLeaderStart As System.Windows.Forms.CheckBox
    Friend WithEvents cboArrowSizeStart As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkFillStart As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmdDefaults As System.Windows.Forms.Button
    Friend WithEvents cmdSame As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cboLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents grpText As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllCap As System.Windows.Forms.CheckBox
    Friend WithEvents cboTxtAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkText As System.Windows.Forms.CheckBox
    Friend WithEvents chkItalic As System.Windows.Forms.CheckBox
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboFont As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblClrText As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpFill As System.Windows.Forms.GroupBox
    Friend WithEvents chkTextue As System.Windows.Forms.CheckBox
    Friend WithEvents chkFill As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblClrFill As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents grpLine As System.Windows.Forms.GroupBox
    Friend WithEvents chkLine As System.Windows.Forms.CheckBox
    Friend WithEvents cboTypeLine As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboThickLine As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblclrLine As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents trvMain As System.Windows.Forms.TreeView
    Friend WithEvents sldTransperancy As System.Windows.Forms.HScrollBar
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents imlArrowLeft As System.Windows.Forms.ImageList
    Friend WithEvents imlArrowRight As System.Windows.Forms.ImageList
    Friend WithEvents cboArrowEnd As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboArrowStart As CSINAControls.ZENLELIXComboBox
    Public WithEvents ImageListOfTree As System.Windows.Forms.ImageList
    Friend WithEvents lblGray As System.Windows.Forms.Label
End Class
