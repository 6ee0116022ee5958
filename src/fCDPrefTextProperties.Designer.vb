<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDPrefTextProperties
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grpText = New System.Windows.Forms.GroupBox
        Me.chkAllCap = New System.Windows.Forms.CheckBox
        Me.cboTxtAlign = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkItalic = New System.Windows.Forms.CheckBox
        Me.cboFontSize = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboFont = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkBold = New System.Windows.Forms.CheckBox
        Me.lblClrText = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.grpText.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.grpText)
        Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 263)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(124, 223)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(41, 223)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'grpText
        '
        Me.grpText.Controls.Add(Me.chkAllCap)
        Me.grpText.Controls.Add(Me.cboTxtAlign)
        Me.grpText.Controls.Add(Me.Label6)
        Me.grpText.Controls.Add(Me.chkItalic)
        Me.grpText.Controls.Add(Me.cboFontSize)
        Me.grpText.Controls.Add(Me.Label11)
        Me.grpText.Controls.Add(Me.cboFont)
        Me.grpText.Controls.Add(Me.Label10)
        Me.grpText.Controls.Add(Me.chkBold)
        Me.grpText.Controls.Add(Me.lblClrText)
        Me.grpText.Controls.Add(Me.Label9)
        Me.grpText.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpText.Location = New System.Drawing.Point(12, 12)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(208, 192)
        Me.grpText.TabIndex = 2
        Me.grpText.TabStop = False
        Me.grpText.Text = " Text "
        '
        'chkAllCap
        '
        Me.chkAllCap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllCap.Location = New System.Drawing.Point(16, 157)
        Me.chkAllCap.Name = "chkAllCap"
        Me.chkAllCap.Size = New System.Drawing.Size(171, 19)
        Me.chkAllCap.TabIndex = 0
        Me.chkAllCap.Text = "All Uppercase"
        Me.chkAllCap.Visible = False
        '
        'cboTxtAlign
        '
        Me.cboTxtAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTxtAlign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboTxtAlign.Location = New System.Drawing.Point(85, 99)
        Me.cboTxtAlign.Name = "cboTxtAlign"
        Me.cboTxtAlign.Size = New System.Drawing.Size(104, 21)
        Me.cboTxtAlign.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(16, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 20)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Alignment"
        '
        'chkItalic
        '
        Me.chkItalic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkItalic.Location = New System.Drawing.Point(85, 135)
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.Size = New System.Drawing.Size(76, 16)
        Me.chkItalic.TabIndex = 3
        Me.chkItalic.Text = "Italic"
        '
        'cboFontSize
        '
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboFontSize.Location = New System.Drawing.Point(85, 73)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(104, 21)
        Me.cboFontSize.TabIndex = 4
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(16, 76)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 20)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Size"
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboFont.Location = New System.Drawing.Point(85, 47)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(104, 21)
        Me.cboFont.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(16, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 20)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Font"
        '
        'chkBold
        '
        Me.chkBold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.Location = New System.Drawing.Point(16, 135)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(60, 16)
        Me.chkBold.TabIndex = 8
        Me.chkBold.Text = "Bold"
        '
        'lblClrText
        '
        Me.lblClrText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClrText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClrText.Location = New System.Drawing.Point(85, 19)
        Me.lblClrText.Name = "lblClrText"
        Me.lblClrText.Size = New System.Drawing.Size(104, 20)
        Me.lblClrText.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(16, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 20)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Color"
        '
        'fCDPrefTextProperties
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(253, 279)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDPrefTextProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Text Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpText.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpText As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllCap As System.Windows.Forms.CheckBox
    Friend WithEvents cboTxtAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkItalic As System.Windows.Forms.CheckBox
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboFont As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblClrText As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
