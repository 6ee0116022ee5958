<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDGenErrorMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDGenErrorMessage))
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.txtDetails = New System.Windows.Forms.RichTextBox
        Me.lblIcon = New System.Windows.Forms.Label
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.lblMsg = New System.Windows.Forms.Label
        Me.btnDetails = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.grpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.btnHelp)
        Me.grpMain.Controls.Add(Me.txtDetails)
        Me.grpMain.Controls.Add(Me.lblIcon)
        Me.grpMain.Controls.Add(Me.lblMsg)
        Me.grpMain.Controls.Add(Me.btnDetails)
        Me.grpMain.Controls.Add(Me.btnSave)
        Me.grpMain.Controls.Add(Me.OK_Button)
        Me.grpMain.Location = New System.Drawing.Point(4, 5)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(462, 123)
        Me.grpMain.TabIndex = 1
        Me.grpMain.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(201, 81)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(89, 23)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "Help"
        '
        'txtDetails
        '
        Me.txtDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDetails.Location = New System.Drawing.Point(11, 121)
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ReadOnly = True
        Me.txtDetails.Size = New System.Drawing.Size(443, 177)
        Me.txtDetails.TabIndex = 8
        Me.txtDetails.Text = ""
        Me.txtDetails.Visible = False
        '
        'lblIcon
        '
        Me.lblIcon.ImageIndex = 0
        Me.lblIcon.ImageList = Me.imlIcons
        Me.lblIcon.Location = New System.Drawing.Point(8, 16)
        Me.lblIcon.Name = "lblIcon"
        Me.lblIcon.Size = New System.Drawing.Size(36, 34)
        Me.lblIcon.TabIndex = 7
        '
        'imlIcons
        '
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.White
        Me.imlIcons.Images.SetKeyName(0, "")
        Me.imlIcons.Images.SetKeyName(1, "")
        Me.imlIcons.Images.SetKeyName(2, "")
        Me.imlIcons.Images.SetKeyName(3, "")
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(54, 19)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(400, 48)
        Me.lblMsg.TabIndex = 5
        Me.lblMsg.Text = "Label1"
        '
        'btnDetails
        '
        Me.btnDetails.Location = New System.Drawing.Point(106, 81)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(89, 23)
        Me.btnDetails.TabIndex = 3
        Me.btnDetails.Text = "Show Details"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(11, 81)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(89, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save Report..."
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK_Button.Location = New System.Drawing.Point(387, 81)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "Close"
        '
        'dlgSave
        '
        '
        'fCDGenErrorMessage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(470, 134)
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDGenErrorMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error Message"
        Me.grpMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents txtDetails As System.Windows.Forms.RichTextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
End Class
