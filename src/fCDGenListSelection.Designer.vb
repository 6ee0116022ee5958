<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDGenListSelection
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
        Me.chkNewDrg = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.chkList2 = New System.Windows.Forms.CheckBox
        Me.lstMain = New System.Windows.Forms.CheckedListBox
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.grpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkNewDrg
        '
        Me.chkNewDrg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNewDrg.Location = New System.Drawing.Point(16, 281)
        Me.chkNewDrg.Name = "chkNewDrg"
        Me.chkNewDrg.Size = New System.Drawing.Size(240, 26)
        Me.chkNewDrg.TabIndex = 0
        Me.chkNewDrg.Text = "Add Views on New Drawing(s) "
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(134, 313)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(66, 313)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.chkList2)
        Me.grpMain.Controls.Add(Me.lstMain)
        Me.grpMain.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpMain.Location = New System.Drawing.Point(10, 10)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(256, 267)
        Me.grpMain.TabIndex = 3
        Me.grpMain.TabStop = False
        '
        'chkList2
        '
        Me.chkList2.AutoSize = True
        Me.chkList2.Location = New System.Drawing.Point(12, 0)
        Me.chkList2.Name = "chkList2"
        Me.chkList2.Size = New System.Drawing.Size(120, 17)
        Me.chkList2.TabIndex = 4
        Me.chkList2.Text = "Select/Deselect All "
        Me.chkList2.UseVisualStyleBackColor = True
        '
        'lstMain
        '
        Me.lstMain.CheckOnClick = True
        Me.lstMain.FormattingEnabled = True
        Me.lstMain.Location = New System.Drawing.Point(12, 23)
        Me.lstMain.Name = "lstMain"
        Me.lstMain.Size = New System.Drawing.Size(232, 229)
        Me.lstMain.TabIndex = 2
        '
        'fCDGenListSelection
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(277, 348)
        Me.Controls.Add(Me.chkNewDrg)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDGenListSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRCDListSelection"
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkNewDrg As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents lstMain As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkList2 As System.Windows.Forms.CheckBox
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider

End Class
