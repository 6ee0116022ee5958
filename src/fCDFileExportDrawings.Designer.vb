<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDFileExportDrawings
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
	Friend WithEvents optDetailer As System.Windows.Forms.RadioButton
	Friend WithEvents optExportDWG As System.Windows.Forms.RadioButton
	Friend WithEvents optExportDXF As System.Windows.Forms.RadioButton
	Friend WithEvents fraDrawings As System.Windows.Forms.GroupBox
	Friend WithEvents txtDir As System.Windows.Forms.TextBox
	Friend WithEvents cmdDrgList As System.Windows.Forms.Button
	Friend WithEvents optSelectedDrg As System.Windows.Forms.RadioButton
	Friend WithEvents optAllDrg As System.Windows.Forms.RadioButton
	Friend WithEvents optCurrDrg As System.Windows.Forms.RadioButton
	Friend WithEvents cmdDirectory As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents prgMain As System.Windows.Forms.ProgressBar
	Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents cmdStop As System.Windows.Forms.Button
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.optDetailer = New System.Windows.Forms.RadioButton()
		Me.optExportDWG = New System.Windows.Forms.RadioButton()
		Me.optExportDXF = New System.Windows.Forms.RadioButton()
		Me.fraDrawings = New System.Windows.Forms.GroupBox()
		Me.txtDir = New System.Windows.Forms.TextBox()
		Me.cmdDrgList = New System.Windows.Forms.Button()
		Me.optSelectedDrg = New System.Windows.Forms.RadioButton()
		Me.optAllDrg = New System.Windows.Forms.RadioButton()
		Me.optCurrDrg = New System.Windows.Forms.RadioButton()
		Me.cmdDirectory = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmdStop = New System.Windows.Forms.Button()
		Me.prgMain = New System.Windows.Forms.ProgressBar()
		Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.hlpMain = New System.Windows.Forms.HelpProvider()
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.fraDrawings.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblStatus
		'
		Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus.Location = New System.Drawing.Point(10, 384)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(206, 18)
		Me.lblStatus.TabIndex = 0
		'
		'Frame1
		'
		Me.Frame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame1.Controls.Add(Me.cmdCancel)
		Me.Frame1.Controls.Add(Me.cmdOK)
		Me.Frame1.Controls.Add(Me.Frame2)
		Me.Frame1.Controls.Add(Me.fraDrawings)
		Me.Frame1.Controls.Add(Me.cmdStop)
		Me.Frame1.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame1.Location = New System.Drawing.Point(10, 6)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(420, 374)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(332, 334)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(72, 22)
		Me.cmdCancel.TabIndex = 0
		Me.cmdCancel.Text = "Done"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(12, 334)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(96, 22)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "Start Export"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(Me.optDetailer)
		Me.Frame2.Controls.Add(Me.optExportDWG)
		Me.Frame2.Controls.Add(Me.optExportDXF)
		Me.Frame2.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame2.Location = New System.Drawing.Point(12, 12)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(397, 107)
		Me.Frame2.TabIndex = 2
		Me.Frame2.TabStop = False
		Me.Frame2.Text = " Export As "
		'
		'optDetailer
		'
		Me.optDetailer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDetailer.Location = New System.Drawing.Point(16, 74)
		Me.optDetailer.Name = "optDetailer"
		Me.optDetailer.Size = New System.Drawing.Size(264, 20)
		Me.optDetailer.TabIndex = 0
		Me.optDetailer.Text = "XML File Format (XML)"
		'
		'optExportDWG
		'
		Me.optExportDWG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optExportDWG.Location = New System.Drawing.Point(16, 48)
		Me.optExportDWG.Name = "optExportDWG"
		Me.optExportDWG.Size = New System.Drawing.Size(328, 20)
		Me.optExportDWG.TabIndex = 1
		Me.optExportDWG.Text = "AutoCAD 2000+ Drawing Format (DWG) - Needs AutoCAD"
		'
		'optExportDXF
		'
		Me.optExportDXF.Checked = True
		Me.optExportDXF.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optExportDXF.Location = New System.Drawing.Point(16, 24)
		Me.optExportDXF.Name = "optExportDXF"
		Me.optExportDXF.Size = New System.Drawing.Size(316, 20)
		Me.optExportDXF.TabIndex = 2
		Me.optExportDXF.TabStop = True
		Me.optExportDXF.Text = "Drawing Exchange Format (DXF)"
		'
		'fraDrawings
		'
		Me.fraDrawings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraDrawings.Controls.Add(Me.txtDir)
		Me.fraDrawings.Controls.Add(Me.cmdDrgList)
		Me.fraDrawings.Controls.Add(Me.optSelectedDrg)
		Me.fraDrawings.Controls.Add(Me.optAllDrg)
		Me.fraDrawings.Controls.Add(Me.optCurrDrg)
		Me.fraDrawings.Controls.Add(Me.cmdDirectory)
		Me.fraDrawings.Controls.Add(Me.Label2)
		Me.fraDrawings.Controls.Add(Me.Label1)
		Me.fraDrawings.ForeColor = System.Drawing.Color.DarkBlue
		Me.fraDrawings.Location = New System.Drawing.Point(12, 130)
		Me.fraDrawings.Name = "fraDrawings"
		Me.fraDrawings.Size = New System.Drawing.Size(397, 187)
		Me.fraDrawings.TabIndex = 3
		Me.fraDrawings.TabStop = False
		Me.fraDrawings.Text = " Drawing Sheets to Export "
		'
		'txtDir
		'
		Me.txtDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtDir.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDir.Location = New System.Drawing.Point(16, 127)
		Me.txtDir.Name = "txtDir"
		Me.txtDir.Size = New System.Drawing.Size(328, 20)
		Me.txtDir.TabIndex = 0
		Me.txtDir.WordWrap = False
		'
		'cmdDrgList
		'
		Me.cmdDrgList.Enabled = False
		Me.cmdDrgList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDrgList.Location = New System.Drawing.Point(160, 72)
		Me.cmdDrgList.Name = "cmdDrgList"
		Me.cmdDrgList.Size = New System.Drawing.Size(72, 22)
		Me.cmdDrgList.TabIndex = 1
		Me.cmdDrgList.Text = "Select..."
		Me.cmdDrgList.UseVisualStyleBackColor = True
		'
		'optSelectedDrg
		'
		Me.optSelectedDrg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSelectedDrg.Location = New System.Drawing.Point(16, 72)
		Me.optSelectedDrg.Name = "optSelectedDrg"
		Me.optSelectedDrg.Size = New System.Drawing.Size(152, 20)
		Me.optSelectedDrg.TabIndex = 2
		Me.optSelectedDrg.Text = "Selected Sheets"
		'
		'optAllDrg
		'
		Me.optAllDrg.Checked = True
		Me.optAllDrg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAllDrg.Location = New System.Drawing.Point(16, 48)
		Me.optAllDrg.Name = "optAllDrg"
		Me.optAllDrg.Size = New System.Drawing.Size(152, 20)
		Me.optAllDrg.TabIndex = 3
		Me.optAllDrg.TabStop = True
		Me.optAllDrg.Text = "All Sheets"
		'
		'optCurrDrg
		'
		Me.optCurrDrg.Enabled = False
		Me.optCurrDrg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCurrDrg.Location = New System.Drawing.Point(16, 24)
		Me.optCurrDrg.Name = "optCurrDrg"
		Me.optCurrDrg.Size = New System.Drawing.Size(152, 20)
		Me.optCurrDrg.TabIndex = 4
		Me.optCurrDrg.Text = "Current Sheet"
		'
		'cmdDirectory
		'
		Me.cmdDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdDirectory.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDirectory.Location = New System.Drawing.Point(350, 127)
		Me.cmdDirectory.Name = "cmdDirectory"
		Me.cmdDirectory.Size = New System.Drawing.Size(34, 22)
		Me.cmdDirectory.TabIndex = 5
		Me.cmdDirectory.Text = "..."
		Me.cmdDirectory.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(16, 151)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(328, 32)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "File names will be taken from Drawing Titles. Existing files with the same name will be deleted"
		'
		'Label1
		'
		Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(13, 107)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(133, 17)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Target Directory:"
		'
		'cmdStop
		'
		Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStop.Location = New System.Drawing.Point(120, 334)
		Me.cmdStop.Name = "cmdStop"
		Me.cmdStop.Size = New System.Drawing.Size(96, 22)
		Me.cmdStop.TabIndex = 4
		Me.cmdStop.Text = "Cancel Export"
		Me.cmdStop.UseVisualStyleBackColor = True
		'
		'prgMain
		'
		Me.prgMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.prgMain.Location = New System.Drawing.Point(212, 384)
		Me.prgMain.Name = "prgMain"
		Me.prgMain.Size = New System.Drawing.Size(218, 20)
		Me.prgMain.TabIndex = 15
		Me.prgMain.Visible = False
		'
		'fCDFileExportDrawings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(437, 416)
		Me.Controls.Add(Me.prgMain)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "fCDFileExportDrawings"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Export Drawings"
		Me.Frame1.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.fraDrawings.ResumeLayout(False)
		Me.fraDrawings.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
