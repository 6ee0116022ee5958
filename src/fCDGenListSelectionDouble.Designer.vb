<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDGenListSelectionDouble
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
        Me.chkNewDrg = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkList2 = New System.Windows.Forms.CheckBox
        Me.lstViews = New System.Windows.Forms.CheckedListBox
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.chkList1 = New System.Windows.Forms.CheckBox
        Me.lstMain = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNewDrg)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.grpMain)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(455, 341)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkNewDrg
        '
        Me.chkNewDrg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNewDrg.Location = New System.Drawing.Point(186, 227)
        Me.chkNewDrg.Name = "chkNewDrg"
        Me.chkNewDrg.Size = New System.Drawing.Size(240, 25)
        Me.chkNewDrg.TabIndex = 6
        Me.chkNewDrg.Text = "Add Views on New Drawing(s) "
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(335, 292)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(249, 292)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkList2)
        Me.GroupBox2.Controls.Add(Me.lstViews)
        Me.GroupBox2.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox2.Location = New System.Drawing.Point(186, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(256, 205)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        '
        'chkList2
        '
        Me.chkList2.AutoSize = True
        Me.chkList2.Location = New System.Drawing.Point(12, 0)
        Me.chkList2.Name = "chkList2"
        Me.chkList2.Size = New System.Drawing.Size(101, 17)
        Me.chkList2.TabIndex = 3
        Me.chkList2.Text = "Select All Views"
        Me.chkList2.UseVisualStyleBackColor = True
        '
        'lstViews
        '
        Me.lstViews.CheckOnClick = True
        Me.lstViews.FormattingEnabled = True
        Me.lstViews.Location = New System.Drawing.Point(12, 24)
        Me.lstViews.Name = "lstViews"
        Me.lstViews.Size = New System.Drawing.Size(232, 169)
        Me.lstViews.TabIndex = 2
        '
        'grpMain
        '
        Me.grpMain.Controls.Add(Me.chkList1)
        Me.grpMain.Controls.Add(Me.lstMain)
        Me.grpMain.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpMain.Location = New System.Drawing.Point(12, 16)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(162, 311)
        Me.grpMain.TabIndex = 4
        Me.grpMain.TabStop = False
        '
        'chkList1
        '
        Me.chkList1.AutoSize = True
        Me.chkList1.Location = New System.Drawing.Point(12, 0)
        Me.chkList1.Name = "chkList1"
        Me.chkList1.Size = New System.Drawing.Size(109, 17)
        Me.chkList1.TabIndex = 3
        Me.chkList1.Text = "Select All Objects"
        Me.chkList1.UseVisualStyleBackColor = True
        '
        'lstMain
        '
        Me.lstMain.CheckOnClick = True
        Me.lstMain.FormattingEnabled = True
        Me.lstMain.Location = New System.Drawing.Point(12, 24)
        Me.lstMain.Name = "lstMain"
        Me.lstMain.Size = New System.Drawing.Size(134, 274)
        Me.lstMain.TabIndex = 2
        '
        'fCDGenListSelectionDouble
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(466, 356)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDGenListSelectionDouble"
        Me.ShowInTaskbar = False
        Me.Text = " Select Objects and Views"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkList2 As System.Windows.Forms.CheckBox
    Friend WithEvents lstViews As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents chkList1 As System.Windows.Forms.CheckBox
    Friend WithEvents lstMain As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkNewDrg As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
