<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDPrefRebarCurtailmentBeams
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
        Dim GroupBox2 As System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboEndBot2 = New System.Windows.Forms.ComboBox
        Me.cboEndBot1 = New System.Windows.Forms.ComboBox
        Me.cboEndTop2 = New System.Windows.Forms.ComboBox
        Me.cboEndTop1 = New System.Windows.Forms.ComboBox
        Me.picMain = New System.Windows.Forms.PictureBox
        Me.CTL11 = New System.Windows.Forms.Button
        Me.CTL12 = New System.Windows.Forms.Button
        Me.grpBasedOn = New System.Windows.Forms.GroupBox
        Me.optSpanL = New System.Windows.Forms.RadioButton
        Me.optLC = New System.Windows.Forms.RadioButton
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        GroupBox2 = New System.Windows.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBasedOn.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.GroupBox1)
        GroupBox2.Controls.Add(Me.CTL11)
        GroupBox2.Controls.Add(Me.CTL12)
        GroupBox2.Controls.Add(Me.grpBasedOn)
        GroupBox2.Location = New System.Drawing.Point(8, 5)
        GroupBox2.Name = "grpMain"
        GroupBox2.Size = New System.Drawing.Size(780, 423)
        GroupBox2.TabIndex = 0
        GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboEndBot2)
        Me.GroupBox1.Controls.Add(Me.cboEndBot1)
        Me.GroupBox1.Controls.Add(Me.cboEndTop2)
        Me.GroupBox1.Controls.Add(Me.cboEndTop1)
        Me.GroupBox1.Controls.Add(Me.picMain)
        Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox1.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 399)
        Me.GroupBox1.TabIndex = 129
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Curtailment Rules"
        '
        'cboEndBot2
        '
        Me.cboEndBot2.BackColor = System.Drawing.SystemColors.Window
        Me.cboEndBot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEndBot2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndBot2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEndBot2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboEndBot2.Location = New System.Drawing.Point(25, 240)
        Me.cboEndBot2.Name = "cboEndBot2"
        Me.cboEndBot2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboEndBot2.Size = New System.Drawing.Size(72, 22)
        Me.cboEndBot2.TabIndex = 132
        '
        'cboEndBot1
        '
        Me.cboEndBot1.BackColor = System.Drawing.SystemColors.Window
        Me.cboEndBot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEndBot1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndBot1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEndBot1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboEndBot1.Location = New System.Drawing.Point(25, 199)
        Me.cboEndBot1.Name = "cboEndBot1"
        Me.cboEndBot1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboEndBot1.Size = New System.Drawing.Size(72, 22)
        Me.cboEndBot1.TabIndex = 132
        '
        'cboEndTop2
        '
        Me.cboEndTop2.BackColor = System.Drawing.SystemColors.Window
        Me.cboEndTop2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEndTop2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndTop2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEndTop2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboEndTop2.Location = New System.Drawing.Point(25, 110)
        Me.cboEndTop2.Name = "cboEndTop2"
        Me.cboEndTop2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboEndTop2.Size = New System.Drawing.Size(72, 22)
        Me.cboEndTop2.TabIndex = 131
        '
        'cboEndTop1
        '
        Me.cboEndTop1.BackColor = System.Drawing.SystemColors.Window
        Me.cboEndTop1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEndTop1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEndTop1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEndTop1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboEndTop1.Location = New System.Drawing.Point(25, 67)
        Me.cboEndTop1.Name = "cboEndTop1"
        Me.cboEndTop1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboEndTop1.Size = New System.Drawing.Size(72, 22)
        Me.cboEndTop1.TabIndex = 129
        '
        'picMain
        '
        Me.picMain.BackColor = System.Drawing.SystemColors.Control
        Me.picMain.Location = New System.Drawing.Point(14, 26)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(573, 356)
        Me.picMain.TabIndex = 0
        Me.picMain.TabStop = False
        '
        'CTL11
        '
        Me.CTL11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CTL11.Location = New System.Drawing.Point(660, 305)
        Me.CTL11.Name = "CTL11"
        Me.CTL11.Size = New System.Drawing.Size(62, 22)
        Me.CTL11.TabIndex = 127
        Me.CTL11.Text = "OK"
        Me.CTL11.UseVisualStyleBackColor = True
        '
        'CTL12
        '
        Me.CTL12.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CTL12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CTL12.Location = New System.Drawing.Point(660, 347)
        Me.CTL12.Name = "CTL12"
        Me.CTL12.Size = New System.Drawing.Size(62, 22)
        Me.CTL12.TabIndex = 128
        Me.CTL12.Text = "Cancel"
        Me.CTL12.UseVisualStyleBackColor = True
        '
        'grpBasedOn
        '
        Me.grpBasedOn.BackColor = System.Drawing.SystemColors.Control
        Me.grpBasedOn.Controls.Add(Me.optSpanL)
        Me.grpBasedOn.Controls.Add(Me.optLC)
        Me.grpBasedOn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBasedOn.ForeColor = System.Drawing.Color.DarkBlue
        Me.grpBasedOn.Location = New System.Drawing.Point(624, 14)
        Me.grpBasedOn.Name = "grpBasedOn"
        Me.grpBasedOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpBasedOn.Size = New System.Drawing.Size(142, 79)
        Me.grpBasedOn.TabIndex = 126
        Me.grpBasedOn.TabStop = False
        Me.grpBasedOn.Text = "Curtail based on "
        '
        'optSpanL
        '
        Me.optSpanL.BackColor = System.Drawing.SystemColors.Control
        Me.optSpanL.Checked = True
        Me.optSpanL.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSpanL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSpanL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSpanL.Location = New System.Drawing.Point(12, 20)
        Me.optSpanL.Name = "optSpanL"
        Me.optSpanL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSpanL.Size = New System.Drawing.Size(114, 17)
        Me.optSpanL.TabIndex = 41
        Me.optSpanL.TabStop = True
        Me.optSpanL.Text = "Clear Span, Ln"
        Me.optSpanL.UseVisualStyleBackColor = False
        '
        'optLC
        '
        Me.optLC.BackColor = System.Drawing.SystemColors.Control
        Me.optLC.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLC.Location = New System.Drawing.Point(12, 43)
        Me.optLC.Name = "optLC"
        Me.optLC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLC.Size = New System.Drawing.Size(114, 16)
        Me.optLC.TabIndex = 42
        Me.optLC.TabStop = True
        Me.optLC.Text = "C/C Span, Lo"
        Me.optLC.UseVisualStyleBackColor = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'fCDPrefRebarCurtailmentBeams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CTL12
        Me.ClientSize = New System.Drawing.Size(795, 432)
        Me.Controls.Add(GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDPrefRebarCurtailmentBeams"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Beam Rebar Curtailment Rules"
        GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBasedOn.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpBasedOn As System.Windows.Forms.GroupBox
    Public WithEvents optSpanL As System.Windows.Forms.RadioButton
    Public WithEvents optLC As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CTL11 As System.Windows.Forms.Button
    Friend WithEvents CTL12 As System.Windows.Forms.Button
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Public WithEvents cboEndTop1 As System.Windows.Forms.ComboBox
    Public WithEvents cboEndBot1 As System.Windows.Forms.ComboBox
    Public WithEvents cboEndTop2 As System.Windows.Forms.ComboBox
    Public WithEvents cboEndBot2 As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
