<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDPrefDimLineProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDPrefDimLineProperties))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.miAdvanced = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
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
        Me.grpLine = New System.Windows.Forms.GroupBox
        Me.cboTypeLine = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboThickLine = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblclrLine = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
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
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.picMain = New System.Windows.Forms.PictureBox
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.imlArrowLeft = New System.Windows.Forms.ImageList(Me.components)
        Me.imlArrowRight = New System.Windows.Forms.ImageList(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.grpText.SuspendLayout()
        Me.grpLine.SuspendLayout()
        Me.grpArrows.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.miAdvanced)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.grpText)
        Me.GroupBox1.Controls.Add(Me.grpLine)
        Me.GroupBox1.Controls.Add(Me.grpArrows)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(723, 410)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'miAdvanced
        '
        Me.miAdvanced.Location = New System.Drawing.Point(588, 41)
        Me.miAdvanced.Name = "miAdvanced"
        Me.miAdvanced.Size = New System.Drawing.Size(113, 24)
        Me.miAdvanced.TabIndex = 12
        Me.miAdvanced.Text = "Advanced..."
        Me.miAdvanced.UseVisualStyleBackColor = True
        Me.miAdvanced.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(599, 313)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(599, 276)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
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
        Me.grpText.Location = New System.Drawing.Point(316, 19)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(249, 192)
        Me.grpText.TabIndex = 10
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
        Me.chkAllCap.Visible = False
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
        Me.cboFont.Location = New System.Drawing.Point(113, 49)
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
        Me.lblClrText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClrText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClrText.Location = New System.Drawing.Point(113, 22)
        Me.lblClrText.Name = "lblClrText"
        Me.lblClrText.Size = New System.Drawing.Size(117, 20)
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
        'grpLine
        '
        Me.grpLine.Controls.Add(Me.cboTypeLine)
        Me.grpLine.Controls.Add(Me.Label4)
        Me.grpLine.Controls.Add(Me.cboThickLine)
        Me.grpLine.Controls.Add(Me.Label3)
        Me.grpLine.Controls.Add(Me.lblclrLine)
        Me.grpLine.Controls.Add(Me.Label1)
        Me.grpLine.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpLine.Location = New System.Drawing.Point(17, 19)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(282, 111)
        Me.grpLine.TabIndex = 9
        Me.grpLine.TabStop = False
        Me.grpLine.Text = " Line "
        '
        'cboTypeLine
        '
        Me.cboTypeLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTypeLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboTypeLine.Location = New System.Drawing.Point(128, 75)
        Me.cboTypeLine.Name = "cboTypeLine"
        Me.cboTypeLine.Size = New System.Drawing.Size(135, 21)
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
        Me.cboThickLine.Location = New System.Drawing.Point(128, 48)
        Me.cboThickLine.Name = "cboThickLine"
        Me.cboThickLine.Size = New System.Drawing.Size(135, 21)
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
        Me.lblclrLine.Location = New System.Drawing.Point(128, 22)
        Me.lblclrLine.Name = "lblclrLine"
        Me.lblclrLine.Size = New System.Drawing.Size(135, 20)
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
        Me.grpArrows.Location = New System.Drawing.Point(17, 143)
        Me.grpArrows.Name = "grpArrows"
        Me.grpArrows.Size = New System.Drawing.Size(282, 248)
        Me.grpArrows.TabIndex = 4
        Me.grpArrows.TabStop = False
        Me.grpArrows.Text = " Arrow Heads and Leaders  "
        '
        'cboArrowEnd
        '
        Me.cboArrowEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowEnd.FormattingEnabled = True
        Me.cboArrowEnd.ImageList = Nothing
        Me.cboArrowEnd.Location = New System.Drawing.Point(128, 159)
        Me.cboArrowEnd.Name = "cboArrowEnd"
        Me.cboArrowEnd.Size = New System.Drawing.Size(133, 21)
        Me.cboArrowEnd.TabIndex = 15
        '
        'cboArrowStart
        '
        Me.cboArrowStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrowStart.FormattingEnabled = True
        Me.cboArrowStart.ImageList = Nothing
        Me.cboArrowStart.Location = New System.Drawing.Point(128, 48)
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.picMain)
        Me.GroupBox5.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox5.Location = New System.Drawing.Point(316, 221)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(249, 170)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = " Sample "
        '
        'picMain
        '
        Me.picMain.BackColor = System.Drawing.Color.White
        Me.picMain.Location = New System.Drawing.Point(15, 19)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(215, 139)
        Me.picMain.TabIndex = 1
        Me.picMain.TabStop = False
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
        'fCDPrefDimLineProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(735, 426)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDPrefDimLineProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dimension Line Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpText.ResumeLayout(False)
        Me.grpLine.ResumeLayout(False)
        Me.grpArrows.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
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
    Friend WithEvents grpLine As System.Windows.Forms.GroupBox
    Friend WithEvents cboTypeLine As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboThickLine As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblclrLine As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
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
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents cboArrowStart As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboArrowEnd As CSINAControls.ZENLELIXComboBox
    Friend WithEvents imlArrowLeft As System.Windows.Forms.ImageList
    Friend WithEvents imlArrowRight As System.Windows.Forms.ImageList
    Friend WithEvents miAdvanced As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
