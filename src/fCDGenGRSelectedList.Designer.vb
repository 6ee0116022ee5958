<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDGenGRSelectedList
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
        Me.sdf = New System.Windows.Forms.GroupBox
        Me.lstEnts = New System.Windows.Forms.ListBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.sdf.SuspendLayout()
        Me.SuspendLayout()
        '
        'sdf
        '
        Me.sdf.Controls.Add(Me.lstEnts)
        Me.sdf.Controls.Add(Me.cmdCancel)
        Me.sdf.ForeColor = System.Drawing.Color.DarkBlue
        Me.sdf.Location = New System.Drawing.Point(4, 4)
        Me.sdf.Name = "sdf"
        Me.sdf.Size = New System.Drawing.Size(168, 144)
        Me.sdf.TabIndex = 0
        Me.sdf.TabStop = False
        '
        'lstEnts
        '
        Me.lstEnts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lstEnts.Location = New System.Drawing.Point(10, 20)
        Me.lstEnts.Name = "lstEnts"
        Me.lstEnts.Size = New System.Drawing.Size(148, 69)
        Me.lstEnts.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(48, 108)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fCDGenGRSelectedList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(179, 154)
        Me.Controls.Add(Me.sdf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDGenGRSelectedList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Object"
        Me.sdf.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sdf As System.Windows.Forms.GroupBox
    Friend WithEvents lstEnts As System.Windows.Forms.ListBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
