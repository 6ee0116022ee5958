<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDSectionLineProps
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtCap = New System.Windows.Forms.TextBox
        Me.grpWindow = New System.Windows.Forms.GroupBox
        Me.lblU7 = New System.Windows.Forms.Label
        Me.lblU6 = New System.Windows.Forms.Label
        Me.lblU5 = New System.Windows.Forms.Label
        Me.txtVHBot = New System.Windows.Forms.TextBox
        Me.txtVHTop = New System.Windows.Forms.TextBox
        Me.txtVDepth = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.grpCord = New System.Windows.Forms.GroupBox
        Me.lblU4 = New System.Windows.Forms.Label
        Me.lblU3 = New System.Windows.Forms.Label
        Me.lblU2 = New System.Windows.Forms.Label
        Me.lblU1 = New System.Windows.Forms.Label
        Me.txtY2 = New System.Windows.Forms.TextBox
        Me.txtX2 = New System.Windows.Forms.TextBox
        Me.txtY1 = New System.Windows.Forms.TextBox
        Me.txtX1 = New System.Windows.Forms.TextBox
        Me.lblY2 = New System.Windows.Forms.Label
        Me.lblX2 = New System.Windows.Forms.Label
        Me.lblY1 = New System.Windows.Forms.Label
        Me.lblX1 = New System.Windows.Forms.Label
        Me.lblBox4 = New System.Windows.Forms.Label
        Me.lblBox3 = New System.Windows.Forms.Label
        Me.lblBox2 = New System.Windows.Forms.Label
        Me.lblBox1 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grpWindow.SuspendLayout()
        Me.grpCord.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.grpWindow)
        Me.GroupBox1.Controls.Add(Me.grpCord)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(321, 383)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtCap)
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBox4.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(293, 58)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Caption"
        '
        'txtCap
        '
        Me.txtCap.Enabled = False
        Me.txtCap.Location = New System.Drawing.Point(18, 23)
        Me.txtCap.Name = "txtCap"
        Me.txtCap.Size = New System.Drawing.Size(254, 20)
        Me.txtCap.TabIndex = 0
        '
        'grpWindow
        '
        Me.grpWindow.Controls.Add(Me.lblU7)
        Me.grpWindow.Controls.Add(Me.lblU6)
        Me.grpWindow.Controls.Add(Me.lblU5)
        Me.grpWindow.Controls.Add(Me.txtVHBot)
        Me.grpWindow.Controls.Add(Me.txtVHTop)
        Me.grpWindow.Controls.Add(Me.txtVDepth)
        Me.grpWindow.Controls.Add(Me.Label2)
        Me.grpWindow.Controls.Add(Me.Label7)
        Me.grpWindow.Controls.Add(Me.Label8)
        Me.grpWindow.Controls.Add(Me.Label10)
        Me.grpWindow.Controls.Add(Me.Label11)
        Me.grpWindow.Controls.Add(Me.Label12)
        Me.grpWindow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpWindow.Location = New System.Drawing.Point(12, 215)
        Me.grpWindow.Name = "grpWindow"
        Me.grpWindow.Size = New System.Drawing.Size(293, 108)
        Me.grpWindow.TabIndex = 5
        Me.grpWindow.TabStop = False
        Me.grpWindow.Text = "View Window"
        '
        'lblU7
        '
        Me.lblU7.AutoSize = True
        Me.lblU7.Location = New System.Drawing.Point(224, 73)
        Me.lblU7.Name = "lblU7"
        Me.lblU7.Size = New System.Drawing.Size(15, 13)
        Me.lblU7.TabIndex = 14
        Me.lblU7.Text = "in"
        '
        'lblU6
        '
        Me.lblU6.AutoSize = True
        Me.lblU6.Location = New System.Drawing.Point(224, 46)
        Me.lblU6.Name = "lblU6"
        Me.lblU6.Size = New System.Drawing.Size(15, 13)
        Me.lblU6.TabIndex = 14
        Me.lblU6.Text = "in"
        '
        'lblU5
        '
        Me.lblU5.AutoSize = True
        Me.lblU5.Location = New System.Drawing.Point(224, 23)
        Me.lblU5.Name = "lblU5"
        Me.lblU5.Size = New System.Drawing.Size(15, 13)
        Me.lblU5.TabIndex = 14
        Me.lblU5.Text = "in"
        '
        'txtVHBot
        '
        Me.txtVHBot.Location = New System.Drawing.Point(130, 70)
        Me.txtVHBot.Name = "txtVHBot"
        Me.txtVHBot.Size = New System.Drawing.Size(88, 20)
        Me.txtVHBot.TabIndex = 8
        '
        'txtVHTop
        '
        Me.txtVHTop.Location = New System.Drawing.Point(130, 45)
        Me.txtVHTop.Name = "txtVHTop"
        Me.txtVHTop.Size = New System.Drawing.Size(88, 20)
        Me.txtVHTop.TabIndex = 7
        '
        'txtVDepth
        '
        Me.txtVDepth.Location = New System.Drawing.Point(130, 20)
        Me.txtVDepth.Name = "txtVDepth"
        Me.txtVDepth.Size = New System.Drawing.Size(88, 20)
        Me.txtVDepth.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(12, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "View Limit Below"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(12, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "View Limit Above"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label8.Location = New System.Drawing.Point(12, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "View Depth"
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(130, 70)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 20)
        Me.Label10.TabIndex = 12
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(130, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 20)
        Me.Label11.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(130, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 20)
        Me.Label12.TabIndex = 8
        '
        'grpCord
        '
        Me.grpCord.Controls.Add(Me.lblU4)
        Me.grpCord.Controls.Add(Me.lblU3)
        Me.grpCord.Controls.Add(Me.lblU2)
        Me.grpCord.Controls.Add(Me.lblU1)
        Me.grpCord.Controls.Add(Me.txtY2)
        Me.grpCord.Controls.Add(Me.txtX2)
        Me.grpCord.Controls.Add(Me.txtY1)
        Me.grpCord.Controls.Add(Me.txtX1)
        Me.grpCord.Controls.Add(Me.lblY2)
        Me.grpCord.Controls.Add(Me.lblX2)
        Me.grpCord.Controls.Add(Me.lblY1)
        Me.grpCord.Controls.Add(Me.lblX1)
        Me.grpCord.Controls.Add(Me.lblBox4)
        Me.grpCord.Controls.Add(Me.lblBox3)
        Me.grpCord.Controls.Add(Me.lblBox2)
        Me.grpCord.Controls.Add(Me.lblBox1)
        Me.grpCord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpCord.Location = New System.Drawing.Point(12, 77)
        Me.grpCord.Name = "grpCord"
        Me.grpCord.Size = New System.Drawing.Size(293, 132)
        Me.grpCord.TabIndex = 3
        Me.grpCord.TabStop = False
        Me.grpCord.Text = "Location"
        '
        'lblU4
        '
        Me.lblU4.AutoSize = True
        Me.lblU4.Location = New System.Drawing.Point(224, 98)
        Me.lblU4.Name = "lblU4"
        Me.lblU4.Size = New System.Drawing.Size(15, 13)
        Me.lblU4.TabIndex = 14
        Me.lblU4.Text = "in"
        '
        'lblU3
        '
        Me.lblU3.AutoSize = True
        Me.lblU3.Location = New System.Drawing.Point(224, 73)
        Me.lblU3.Name = "lblU3"
        Me.lblU3.Size = New System.Drawing.Size(15, 13)
        Me.lblU3.TabIndex = 14
        Me.lblU3.Text = "in"
        '
        'lblU2
        '
        Me.lblU2.AutoSize = True
        Me.lblU2.Location = New System.Drawing.Point(225, 48)
        Me.lblU2.Name = "lblU2"
        Me.lblU2.Size = New System.Drawing.Size(15, 13)
        Me.lblU2.TabIndex = 14
        Me.lblU2.Text = "in"
        '
        'lblU1
        '
        Me.lblU1.AutoSize = True
        Me.lblU1.Location = New System.Drawing.Point(225, 26)
        Me.lblU1.Name = "lblU1"
        Me.lblU1.Size = New System.Drawing.Size(15, 13)
        Me.lblU1.TabIndex = 14
        Me.lblU1.Text = "in"
        '
        'txtY2
        '
        Me.txtY2.Location = New System.Drawing.Point(130, 95)
        Me.txtY2.Name = "txtY2"
        Me.txtY2.Size = New System.Drawing.Size(88, 20)
        Me.txtY2.TabIndex = 4
        '
        'txtX2
        '
        Me.txtX2.Location = New System.Drawing.Point(130, 70)
        Me.txtX2.Name = "txtX2"
        Me.txtX2.Size = New System.Drawing.Size(88, 20)
        Me.txtX2.TabIndex = 3
        '
        'txtY1
        '
        Me.txtY1.Location = New System.Drawing.Point(130, 45)
        Me.txtY1.Name = "txtY1"
        Me.txtY1.Size = New System.Drawing.Size(88, 20)
        Me.txtY1.TabIndex = 2
        '
        'txtX1
        '
        Me.txtX1.Location = New System.Drawing.Point(130, 20)
        Me.txtX1.Name = "txtX1"
        Me.txtX1.Size = New System.Drawing.Size(88, 20)
        Me.txtX1.TabIndex = 1
        '
        'lblY2
        '
        Me.lblY2.AutoSize = True
        Me.lblY2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblY2.Location = New System.Drawing.Point(12, 98)
        Me.lblY2.Name = "lblY2"
        Me.lblY2.Size = New System.Drawing.Size(63, 13)
        Me.lblY2.TabIndex = 3
        Me.lblY2.Text = "End Point Y"
        '
        'lblX2
        '
        Me.lblX2.AutoSize = True
        Me.lblX2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblX2.Location = New System.Drawing.Point(12, 73)
        Me.lblX2.Name = "lblX2"
        Me.lblX2.Size = New System.Drawing.Size(63, 13)
        Me.lblX2.TabIndex = 2
        Me.lblX2.Text = "End Point X"
        '
        'lblY1
        '
        Me.lblY1.AutoSize = True
        Me.lblY1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblY1.Location = New System.Drawing.Point(12, 48)
        Me.lblY1.Name = "lblY1"
        Me.lblY1.Size = New System.Drawing.Size(66, 13)
        Me.lblY1.TabIndex = 1
        Me.lblY1.Text = "Start Point Y"
        '
        'lblX1
        '
        Me.lblX1.AutoSize = True
        Me.lblX1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblX1.Location = New System.Drawing.Point(12, 23)
        Me.lblX1.Name = "lblX1"
        Me.lblX1.Size = New System.Drawing.Size(66, 13)
        Me.lblX1.TabIndex = 0
        Me.lblX1.Text = "Start Point X"
        '
        'lblBox4
        '
        Me.lblBox4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBox4.Location = New System.Drawing.Point(130, 95)
        Me.lblBox4.Name = "lblBox4"
        Me.lblBox4.Size = New System.Drawing.Size(88, 20)
        Me.lblBox4.TabIndex = 13
        '
        'lblBox3
        '
        Me.lblBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBox3.Location = New System.Drawing.Point(130, 70)
        Me.lblBox3.Name = "lblBox3"
        Me.lblBox3.Size = New System.Drawing.Size(88, 20)
        Me.lblBox3.TabIndex = 12
        '
        'lblBox2
        '
        Me.lblBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBox2.Location = New System.Drawing.Point(130, 45)
        Me.lblBox2.Name = "lblBox2"
        Me.lblBox2.Size = New System.Drawing.Size(88, 20)
        Me.lblBox2.TabIndex = 11
        '
        'lblBox1
        '
        Me.lblBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBox1.Location = New System.Drawing.Point(130, 20)
        Me.lblBox1.Name = "lblBox1"
        Me.lblBox1.Size = New System.Drawing.Size(88, 20)
        Me.lblBox1.TabIndex = 8
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdCancel.Location = New System.Drawing.Point(164, 342)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(66, 22)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdOK.Location = New System.Drawing.Point(65, 342)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(66, 22)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'fCDSectionLineProps
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(342, 401)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDSectionLineProps"
        Me.ShowInTaskbar = False
        Me.Text = "Section Line Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grpWindow.ResumeLayout(False)
        Me.grpWindow.PerformLayout()
        Me.grpCord.ResumeLayout(False)
        Me.grpCord.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpCord As System.Windows.Forms.GroupBox
    Friend WithEvents txtY2 As System.Windows.Forms.TextBox
    Friend WithEvents txtX2 As System.Windows.Forms.TextBox
    Friend WithEvents txtY1 As System.Windows.Forms.TextBox
    Friend WithEvents txtX1 As System.Windows.Forms.TextBox
    Friend WithEvents lblY2 As System.Windows.Forms.Label
    Friend WithEvents lblX2 As System.Windows.Forms.Label
    Friend WithEvents lblY1 As System.Windows.Forms.Label
    Friend WithEvents lblX1 As System.Windows.Forms.Label
    Friend WithEvents lblBox4 As System.Windows.Forms.Label
    Friend WithEvents lblBox3 As System.Windows.Forms.Label
    Friend WithEvents lblBox2 As System.Windows.Forms.Label
    Friend WithEvents lblBox1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpWindow As System.Windows.Forms.GroupBox
    Friend WithEvents txtVHBot As System.Windows.Forms.TextBox
    Friend WithEvents txtVHTop As System.Windows.Forms.TextBox
    Friend WithEvents txtVDepth As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCap As System.Windows.Forms.TextBox
    Friend WithEvents lblU1 As System.Windows.Forms.Label
    Friend WithEvents lblU7 As System.Windows.Forms.Label
    Friend WithEvents lblU6 As System.Windows.Forms.Label
    Friend WithEvents lblU5 As System.Windows.Forms.Label
    Friend WithEvents lblU4 As System.Windows.Forms.Label
    Friend WithEvents lblU3 As System.Windows.Forms.Label
    Friend WithEvents lblU2 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
End Class
