<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDEditViewProperties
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
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdReset = New System.Windows.Forms.Button
        Me.txtLineThickness = New System.Windows.Forms.TextBox
        Me.txtSymbol = New System.Windows.Forms.TextBox
        Me.txtTxtH = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblTextHeight = New System.Windows.Forms.Label
        Me.lblMemberGap = New System.Windows.Forms.Label
        Me.lblDrgUnits2 = New System.Windows.Forms.Label
        Me.lblDrgUnits3 = New System.Windows.Forms.Label
        Me.lblDrgUnits5 = New System.Windows.Forms.Label
        Me.cboDrgScales = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtSubCap = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 354)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(85, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(165, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdReset)
        Me.GroupBox2.Controls.Add(Me.txtLineThickness)
        Me.GroupBox2.Controls.Add(Me.txtSymbol)
        Me.GroupBox2.Controls.Add(Me.txtTxtH)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.lblTextHeight)
        Me.GroupBox2.Controls.Add(Me.lblMemberGap)
        Me.GroupBox2.Controls.Add(Me.lblDrgUnits2)
        Me.GroupBox2.Controls.Add(Me.lblDrgUnits3)
        Me.GroupBox2.Controls.Add(Me.lblDrgUnits5)
        Me.GroupBox2.Controls.Add(Me.cboDrgScales)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox2.Location = New System.Drawing.Point(12, 132)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 164)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Scale and Sizes"
        '
        'cmdReset
        '
        Me.cmdReset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReset.Location = New System.Drawing.Point(112, 128)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(160, 22)
        Me.cmdReset.TabIndex = 0
        Me.cmdReset.Text = "Reset Default Values"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'txtLineThickness
        '
        Me.txtLineThickness.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtLineThickness.Location = New System.Drawing.Point(116, 100)
        Me.txtLineThickness.Name = "txtLineThickness"
        Me.txtLineThickness.Size = New System.Drawing.Size(72, 20)
        Me.txtLineThickness.TabIndex = 1
        Me.txtLineThickness.Text = "0.15"
        '
        'txtSymbol
        '
        Me.txtSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSymbol.Location = New System.Drawing.Point(116, 76)
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(72, 20)
        Me.txtSymbol.TabIndex = 2
        Me.txtSymbol.Text = "0.15"
        '
        'txtTxtH
        '
        Me.txtTxtH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtTxtH.Location = New System.Drawing.Point(116, 52)
        Me.txtTxtH.Name = "txtTxtH"
        Me.txtTxtH.Size = New System.Drawing.Size(72, 20)
        Me.txtTxtH.TabIndex = 3
        Me.txtTxtH.Text = "0.2"
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(12, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Line Thickness"
        '
        'lblTextHeight
        '
        Me.lblTextHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTextHeight.Location = New System.Drawing.Point(12, 52)
        Me.lblTextHeight.Name = "lblTextHeight"
        Me.lblTextHeight.Size = New System.Drawing.Size(100, 19)
        Me.lblTextHeight.TabIndex = 5
        Me.lblTextHeight.Text = "Basic Text Height"
        '
        'lblMemberGap
        '
        Me.lblMemberGap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMemberGap.Location = New System.Drawing.Point(12, 76)
        Me.lblMemberGap.Name = "lblMemberGap"
        Me.lblMemberGap.Size = New System.Drawing.Size(100, 20)
        Me.lblMemberGap.TabIndex = 6
        Me.lblMemberGap.Text = "Basic Symbol Size"
        '
        'lblDrgUnits2
        '
        Me.lblDrgUnits2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrgUnits2.Location = New System.Drawing.Point(192, 52)
        Me.lblDrgUnits2.Name = "lblDrgUnits2"
        Me.lblDrgUnits2.Size = New System.Drawing.Size(61, 20)
        Me.lblDrgUnits2.TabIndex = 7
        Me.lblDrgUnits2.Text = "in"
        '
        'lblDrgUnits3
        '
        Me.lblDrgUnits3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrgUnits3.Location = New System.Drawing.Point(192, 76)
        Me.lblDrgUnits3.Name = "lblDrgUnits3"
        Me.lblDrgUnits3.Size = New System.Drawing.Size(61, 20)
        Me.lblDrgUnits3.TabIndex = 8
        Me.lblDrgUnits3.Text = "in"
        '
        'lblDrgUnits5
        '
        Me.lblDrgUnits5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrgUnits5.Location = New System.Drawing.Point(192, 100)
        Me.lblDrgUnits5.Name = "lblDrgUnits5"
        Me.lblDrgUnits5.Size = New System.Drawing.Size(61, 20)
        Me.lblDrgUnits5.TabIndex = 9
        Me.lblDrgUnits5.Text = "in"
        '
        'cboDrgScales
        '
        Me.cboDrgScales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrgScales.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboDrgScales.Location = New System.Drawing.Point(116, 24)
        Me.cboDrgScales.Name = "cboDrgScales"
        Me.cboDrgScales.Size = New System.Drawing.Size(156, 21)
        Me.cboDrgScales.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 20)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Scale"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtSubCap)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtCaption)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox3.Location = New System.Drawing.Point(12, 18)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 106)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Caption "
        '
        'txtSubCap
        '
        Me.txtSubCap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSubCap.Location = New System.Drawing.Point(114, 72)
        Me.txtSubCap.Name = "txtSubCap"
        Me.txtSubCap.Size = New System.Drawing.Size(156, 20)
        Me.txtSubCap.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Sub Caption"
        '
        'txtCaption
        '
        Me.txtCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtCaption.Location = New System.Drawing.Point(114, 24)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(156, 20)
        Me.txtCaption.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Main Caption"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'fCDEditViewProperties
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(324, 369)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDEditViewProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents txtLineThickness As System.Windows.Forms.TextBox
    Friend WithEvents txtSymbol As System.Windows.Forms.TextBox
    Friend WithEvents txtTxtH As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTextHeight As System.Windows.Forms.Label
    Friend WithEvents lblMemberGap As System.Windows.Forms.Label
    Friend WithEvents lblDrgUnits2 As System.Windows.Forms.Label
    Friend WithEvents lblDrgUnits3 As System.Windows.Forms.Label
    Friend WithEvents lblDrgUnits5 As System.Windows.Forms.Label
    Friend WithEvents cboDrgScales As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSubCap As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
End Class
