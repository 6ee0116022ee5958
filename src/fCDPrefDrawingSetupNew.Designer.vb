<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDPrefDrawingSetupNew
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New() 
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.fraDrgSetup = New System.Windows.Forms.GroupBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.cmdImportBorder = New System.Windows.Forms.Button
		Me.optBlockUser = New System.Windows.Forms.RadioButton
		Me.optBlockPre = New System.Windows.Forms.RadioButton
		Me.optBlockNone = New System.Windows.Forms.RadioButton
		Me.txtDrgNoPrefix = New System.Windows.Forms.TextBox
		Me.lblDrgPrefix = New System.Windows.Forms.Label
		Me.cboTitle = New System.Windows.Forms.ComboBox
		Me.txtTitle = New System.Windows.Forms.TextBox
		Me.lbldrgUnits113 = New System.Windows.Forms.Label
		Me.lblTitleSize = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraDrawingSize = New System.Windows.Forms.GroupBox
		Me.txtH = New System.Windows.Forms.TextBox
		Me.txtW = New System.Windows.Forms.TextBox
		Me.cboDrgSizes = New System.Windows.Forms.ComboBox
		Me.cboDrgTypes = New System.Windows.Forms.ComboBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.lblDrgHeight = New System.Windows.Forms.Label
		Me.lblDrgWidth = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.lbldrgUnits10 = New System.Windows.Forms.Label
		Me.lbldrgUnits11 = New System.Windows.Forms.Label
		Me.picDrawing = New System.Windows.Forms.PictureBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.cboSclBeamEle = New System.Windows.Forms.ComboBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.cboSclBeamXS = New System.Windows.Forms.ComboBox
		Me.CTL34 = New System.Windows.Forms.Label
		Me.cboSclSlabPlan = New System.Windows.Forms.ComboBox
		Me.CTL36 = New System.Windows.Forms.Label
		Me.cboSclSlabXS = New System.Windows.Forms.ComboBox
		Me.cboScaleTypes = New System.Windows.Forms.ComboBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.cmdRestoreDef = New System.Windows.Forms.Button
		Me.txtLineTh = New System.Windows.Forms.TextBox
		Me.lbldrgUnits110 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.txtDy = New System.Windows.Forms.TextBox
		Me.lbldrgUnits112 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.txtDx = New System.Windows.Forms.TextBox
		Me.lbldrgUnits111 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtSymbH = New System.Windows.Forms.TextBox
		Me.txtTxtH = New System.Windows.Forms.TextBox
		Me.lblTextHeight = New System.Windows.Forms.Label
		Me.lbldrgUnits42 = New System.Windows.Forms.Label
		Me.lbldrgUnits45 = New System.Windows.Forms.Label
		Me.lblMemberGap = New System.Windows.Forms.Label
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.txtBot = New System.Windows.Forms.TextBox
		Me.txtRight = New System.Windows.Forms.TextBox
		Me.txtLeft = New System.Windows.Forms.TextBox
		Me.txtTop = New System.Windows.Forms.TextBox
		Me.lbldrgUnits46 = New System.Windows.Forms.Label
		Me.lbldrgUnits47 = New System.Windows.Forms.Label
		Me.lbldrgUnits48 = New System.Windows.Forms.Label
		Me.lbldrgUnits49 = New System.Windows.Forms.Label
		Me.Label30 = New System.Windows.Forms.Label
		Me.Label31 = New System.Windows.Forms.Label
		Me.Label32 = New System.Windows.Forms.Label
		Me.Label33 = New System.Windows.Forms.Label
		Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.hlpMain = New System.Windows.Forms.HelpProvider
		Me.fraDrgSetup.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.fraDrawingSize.SuspendLayout()
		CType(Me.picDrawing, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame3.SuspendLayout()
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraDrgSetup
		'
		Me.fraDrgSetup.Controls.Add(Me.GroupBox1)
		Me.fraDrgSetup.Controls.Add(Me.cmdCancel)
		Me.fraDrgSetup.Controls.Add(Me.cmdOK)
		Me.fraDrgSetup.Controls.Add(Me.fraDrawingSize)
		Me.fraDrgSetup.Controls.Add(Me.picDrawing)
		Me.fraDrgSetup.Controls.Add(Me.Frame1)
		Me.fraDrgSetup.Controls.Add(Me.Frame2)
		Me.fraDrgSetup.Controls.Add(Me.Frame3)
		Me.fraDrgSetup.ForeColor = System.Drawing.Color.DarkBlue
		Me.fraDrgSetup.Location = New System.Drawing.Point(10, 6)
		Me.fraDrgSetup.Name = "fraDrgSetup"
		Me.fraDrgSetup.Size = New System.Drawing.Size(652, 574)
		Me.fraDrgSetup.TabIndex = 1
		Me.fraDrgSetup.TabStop = False
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.cmdImportBorder)
		Me.GroupBox1.Controls.Add(Me.optBlockUser)
		Me.GroupBox1.Controls.Add(Me.optBlockPre)
		Me.GroupBox1.Controls.Add(Me.optBlockNone)
		Me.GroupBox1.Controls.Add(Me.txtDrgNoPrefix)
		Me.GroupBox1.Controls.Add(Me.lblDrgPrefix)
		Me.GroupBox1.Controls.Add(Me.cboTitle)
		Me.GroupBox1.Controls.Add(Me.txtTitle)
		Me.GroupBox1.Controls.Add(Me.lbldrgUnits113)
		Me.GroupBox1.Controls.Add(Me.lblTitleSize)
		Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
		Me.GroupBox1.Location = New System.Drawing.Point(353, 164)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(284, 168)
		Me.GroupBox1.TabIndex = 25
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = " Border and Title Block "
		'
		'cmdImportBorder
		'
		Me.cmdImportBorder.Enabled = False
		Me.cmdImportBorder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdImportBorder.Location = New System.Drawing.Point(134, 99)
		Me.cmdImportBorder.Name = "cmdImportBorder"
		Me.cmdImportBorder.Size = New System.Drawing.Size(133, 22)
		Me.cmdImportBorder.TabIndex = 31
		Me.cmdImportBorder.Text = "Click to Import..."
		Me.cmdImportBorder.UseVisualStyleBackColor = True
		'
		'optBlockUser
		'
		Me.optBlockUser.AutoSize = True
		Me.optBlockUser.ForeColor = System.Drawing.SystemColors.MenuText
		Me.optBlockUser.Location = New System.Drawing.Point(18, 99)
		Me.optBlockUser.Name = "optBlockUser"
		Me.optBlockUser.Size = New System.Drawing.Size(87, 17)
		Me.optBlockUser.TabIndex = 30
		Me.optBlockUser.Text = "User Defined"
		Me.optBlockUser.UseVisualStyleBackColor = True
		'
		'optBlockPre
		'
		Me.optBlockPre.AutoSize = True
		Me.optBlockPre.Checked = True
		Me.optBlockPre.ForeColor = System.Drawing.SystemColors.MenuText
		Me.optBlockPre.Location = New System.Drawing.Point(18, 47)
		Me.optBlockPre.Name = "optBlockPre"
		Me.optBlockPre.Size = New System.Drawing.Size(76, 17)
		Me.optBlockPre.TabIndex = 27
		Me.optBlockPre.TabStop = True
		Me.optBlockPre.Text = "Predefined"
		Me.optBlockPre.UseVisualStyleBackColor = True
		'
		'optBlockNone
		'
		Me.optBlockNone.AutoSize = True
		Me.optBlockNone.ForeColor = System.Drawing.SystemColors.MenuText
		Me.optBlockNone.Location = New System.Drawing.Point(18, 22)
		Me.optBlockNone.Name = "optBlockNone"
		Me.optBlockNone.Size = New System.Drawing.Size(51, 17)
		Me.optBlockNone.TabIndex = 26
		Me.optBlockNone.Text = "None"
		Me.optBlockNone.UseVisualStyleBackColor = True
		'
		'txtDrgNoPrefix
		'
		Me.txtDrgNoPrefix.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDrgNoPrefix.Location = New System.Drawing.Point(135, 132)
		Me.txtDrgNoPrefix.Name = "txtDrgNoPrefix"
		Me.txtDrgNoPrefix.Size = New System.Drawing.Size(72, 20)
		Me.txtDrgNoPrefix.TabIndex = 32
		Me.txtDrgNoPrefix.Text = "S-"
		'
		'lblDrgPrefix
		'
		Me.lblDrgPrefix.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDrgPrefix.Location = New System.Drawing.Point(15, 132)
		Me.lblDrgPrefix.Name = "lblDrgPrefix"
		Me.lblDrgPrefix.Size = New System.Drawing.Size(116, 20)
		Me.lblDrgPrefix.TabIndex = 22
		Me.lblDrgPrefix.Text = "Sheet No. Prefix"
		Me.lblDrgPrefix.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cboTitle
		'
		Me.cboTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboTitle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboTitle.Location = New System.Drawing.Point(134, 47)
		Me.cboTitle.Name = "cboTitle"
		Me.cboTitle.Size = New System.Drawing.Size(133, 21)
		Me.cboTitle.TabIndex = 28
		'
		'txtTitle
		'
		Me.txtTitle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtTitle.Location = New System.Drawing.Point(135, 73)
		Me.txtTitle.Name = "txtTitle"
		Me.txtTitle.Size = New System.Drawing.Size(72, 20)
		Me.txtTitle.TabIndex = 29
		Me.txtTitle.Text = "0.5"
		'
		'lbldrgUnits113
		'
		Me.lbldrgUnits113.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits113.Location = New System.Drawing.Point(212, 76)
		Me.lbldrgUnits113.Name = "lbldrgUnits113"
		Me.lbldrgUnits113.Size = New System.Drawing.Size(56, 17)
		Me.lbldrgUnits113.TabIndex = 25
		Me.lbldrgUnits113.Text = "in"
		'
		'lblTitleSize
		'
		Me.lblTitleSize.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTitleSize.Location = New System.Drawing.Point(33, 76)
		Me.lblTitleSize.Name = "lblTitleSize"
		Me.lblTitleSize.Size = New System.Drawing.Size(92, 17)
		Me.lblTitleSize.TabIndex = 26
		Me.lblTitleSize.Text = "Title Block Size"
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(498, 530)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
		Me.cmdCancel.TabIndex = 34
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(422, 530)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(62, 22)
		Me.cmdOK.TabIndex = 33
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'fraDrawingSize
		'
		Me.fraDrawingSize.Controls.Add(Me.txtH)
		Me.fraDrawingSize.Controls.Add(Me.txtW)
		Me.fraDrawingSize.Controls.Add(Me.cboDrgSizes)
		Me.fraDrawingSize.Controls.Add(Me.cboDrgTypes)
		Me.fraDrawingSize.Controls.Add(Me.Label4)
		Me.fraDrawingSize.Controls.Add(Me.lblDrgHeight)
		Me.fraDrawingSize.Controls.Add(Me.lblDrgWidth)
		Me.fraDrawingSize.Controls.Add(Me.Label3)
		Me.fraDrawingSize.Controls.Add(Me.lbldrgUnits10)
		Me.fraDrawingSize.Controls.Add(Me.lbldrgUnits11)
		Me.fraDrawingSize.ForeColor = System.Drawing.Color.DarkBlue
		Me.fraDrawingSize.Location = New System.Drawing.Point(12, 12)
		Me.fraDrawingSize.Name = "fraDrawingSize"
		Me.fraDrawingSize.Size = New System.Drawing.Size(331, 142)
		Me.fraDrawingSize.TabIndex = 2
		Me.fraDrawingSize.TabStop = False
		Me.fraDrawingSize.Text = " Drawing Units and Size "
		'
		'txtH
		'
		Me.txtH.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtH.Location = New System.Drawing.Point(162, 105)
		Me.txtH.Name = "txtH"
		Me.txtH.Size = New System.Drawing.Size(72, 20)
		Me.txtH.TabIndex = 6
		Me.txtH.Text = "30.0"
		'
		'txtW
		'
		Me.txtW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtW.Location = New System.Drawing.Point(162, 79)
		Me.txtW.Name = "txtW"
		Me.txtW.Size = New System.Drawing.Size(72, 20)
		Me.txtW.TabIndex = 5
		Me.txtW.Text = "40.0"
		'
		'cboDrgSizes
		'
		Me.cboDrgSizes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDrgSizes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboDrgSizes.Location = New System.Drawing.Point(162, 47)
		Me.cboDrgSizes.Name = "cboDrgSizes"
		Me.cboDrgSizes.Size = New System.Drawing.Size(154, 21)
		Me.cboDrgSizes.TabIndex = 4
		'
		'cboDrgTypes
		'
		Me.cboDrgTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDrgTypes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboDrgTypes.Location = New System.Drawing.Point(162, 21)
		Me.cboDrgTypes.Name = "cboDrgTypes"
		Me.cboDrgTypes.Size = New System.Drawing.Size(154, 21)
		Me.cboDrgTypes.TabIndex = 3
		'
		'Label4
		'
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(15, 24)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(141, 19)
		Me.Label4.TabIndex = 5
		Me.Label4.Text = "Sheet Type"
		'
		'lblDrgHeight
		'
		Me.lblDrgHeight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDrgHeight.Location = New System.Drawing.Point(15, 108)
		Me.lblDrgHeight.Name = "lblDrgHeight"
		Me.lblDrgHeight.Size = New System.Drawing.Size(141, 19)
		Me.lblDrgHeight.TabIndex = 6
		Me.lblDrgHeight.Text = "Sheet Height"
		'
		'lblDrgWidth
		'
		Me.lblDrgWidth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDrgWidth.Location = New System.Drawing.Point(15, 82)
		Me.lblDrgWidth.Name = "lblDrgWidth"
		Me.lblDrgWidth.Size = New System.Drawing.Size(141, 19)
		Me.lblDrgWidth.TabIndex = 7
		Me.lblDrgWidth.Text = "Sheet Width"
		'
		'Label3
		'
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(15, 50)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(141, 19)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Sheet Size"
		'
		'lbldrgUnits10
		'
		Me.lbldrgUnits10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits10.Location = New System.Drawing.Point(240, 82)
		Me.lbldrgUnits10.Name = "lbldrgUnits10"
		Me.lbldrgUnits10.Size = New System.Drawing.Size(61, 19)
		Me.lbldrgUnits10.TabIndex = 9
		Me.lbldrgUnits10.Text = "in"
		'
		'lbldrgUnits11
		'
		Me.lbldrgUnits11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits11.Location = New System.Drawing.Point(240, 108)
		Me.lbldrgUnits11.Name = "lbldrgUnits11"
		Me.lbldrgUnits11.Size = New System.Drawing.Size(61, 19)
		Me.lbldrgUnits11.TabIndex = 10
		Me.lbldrgUnits11.Text = "in"
		'
		'picDrawing
		'
		Me.picDrawing.BackColor = System.Drawing.Color.White
		Me.picDrawing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.picDrawing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picDrawing.Location = New System.Drawing.Point(353, 338)
		Me.picDrawing.Name = "picDrawing"
		Me.picDrawing.Size = New System.Drawing.Size(284, 176)
		Me.picDrawing.TabIndex = 3
		Me.picDrawing.TabStop = False
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.cboSclBeamEle)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.cboSclBeamXS)
		Me.Frame1.Controls.Add(Me.CTL34)
		Me.Frame1.Controls.Add(Me.cboSclSlabPlan)
		Me.Frame1.Controls.Add(Me.CTL36)
		Me.Frame1.Controls.Add(Me.cboSclSlabXS)
		Me.Frame1.Controls.Add(Me.cboScaleTypes)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame1.Location = New System.Drawing.Point(12, 164)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Size = New System.Drawing.Size(331, 168)
		Me.Frame1.TabIndex = 7
		Me.Frame1.TabStop = False
		Me.Frame1.Text = " Overall Drawing Scale "
		'
		'Label1
		'
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(15, 102)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(144, 21)
		Me.Label1.TabIndex = 8
		Me.Label1.Text = "Beam Elevation"
		'
		'cboSclBeamEle
		'
		Me.cboSclBeamEle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSclBeamEle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboSclBeamEle.Location = New System.Drawing.Point(162, 99)
		Me.cboSclBeamEle.Name = "cboSclBeamEle"
		Me.cboSclBeamEle.Size = New System.Drawing.Size(154, 21)
		Me.cboSclBeamEle.TabIndex = 11
		'
		'Label5
		'
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(15, 128)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(144, 24)
		Me.Label5.TabIndex = 10
		Me.Label5.Text = "Beam Section"
		'
		'cboSclBeamXS
		'
		Me.cboSclBeamXS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSclBeamXS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboSclBeamXS.Location = New System.Drawing.Point(162, 125)
		Me.cboSclBeamXS.Name = "cboSclBeamXS"
		Me.cboSclBeamXS.Size = New System.Drawing.Size(154, 21)
		Me.cboSclBeamXS.TabIndex = 12
		'
		'CTL34
		'
		Me.CTL34.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CTL34.Location = New System.Drawing.Point(15, 50)
		Me.CTL34.Name = "CTL34"
		Me.CTL34.Size = New System.Drawing.Size(144, 21)
		Me.CTL34.TabIndex = 4
		Me.CTL34.Text = "Slab/Mat Plan"
		'
		'cboSclSlabPlan
		'
		Me.cboSclSlabPlan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSclSlabPlan.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboSclSlabPlan.Location = New System.Drawing.Point(162, 47)
		Me.cboSclSlabPlan.Name = "cboSclSlabPlan"
		Me.cboSclSlabPlan.Size = New System.Drawing.Size(154, 21)
		Me.cboSclSlabPlan.TabIndex = 9
		'
		'CTL36
		'
		Me.CTL36.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CTL36.Location = New System.Drawing.Point(15, 76)
		Me.CTL36.Name = "CTL36"
		Me.CTL36.Size = New System.Drawing.Size(144, 24)
		Me.CTL36.TabIndex = 6
		Me.CTL36.Text = "Slab/Mat Section"
		'
		'cboSclSlabXS
		'
		Me.cboSclSlabXS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSclSlabXS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboSclSlabXS.Location = New System.Drawing.Point(162, 73)
		Me.cboSclSlabXS.Name = "cboSclSlabXS"
		Me.cboSclSlabXS.Size = New System.Drawing.Size(154, 21)
		Me.cboSclSlabXS.TabIndex = 10
		'
		'cboScaleTypes
		'
		Me.cboScaleTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboScaleTypes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cboScaleTypes.Location = New System.Drawing.Point(162, 21)
		Me.cboScaleTypes.Name = "cboScaleTypes"
		Me.cboScaleTypes.Size = New System.Drawing.Size(154, 21)
		Me.cboScaleTypes.TabIndex = 8
		'
		'Label7
		'
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(15, 24)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(144, 19)
		Me.Label7.TabIndex = 3
		Me.Label7.Text = "Drawing Scale Type"
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(Me.cmdRestoreDef)
		Me.Frame2.Controls.Add(Me.txtLineTh)
		Me.Frame2.Controls.Add(Me.lbldrgUnits110)
		Me.Frame2.Controls.Add(Me.Label6)
		Me.Frame2.Controls.Add(Me.txtDy)
		Me.Frame2.Controls.Add(Me.lbldrgUnits112)
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.Controls.Add(Me.txtDx)
		Me.Frame2.Controls.Add(Me.lbldrgUnits111)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.txtSymbH)
		Me.Frame2.Controls.Add(Me.txtTxtH)
		Me.Frame2.Controls.Add(Me.lblTextHeight)
		Me.Frame2.Controls.Add(Me.lbldrgUnits42)
		Me.Frame2.Controls.Add(Me.lbldrgUnits45)
		Me.Frame2.Controls.Add(Me.lblMemberGap)
		Me.Frame2.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame2.Location = New System.Drawing.Point(12, 338)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Size = New System.Drawing.Size(331, 227)
		Me.Frame2.TabIndex = 13
		Me.Frame2.TabStop = False
		Me.Frame2.Text = " Text, Symbol, and Gap Sizes "
		'
		'cmdRestoreDef
		'
		Me.cmdRestoreDef.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRestoreDef.Location = New System.Drawing.Point(18, 192)
		Me.cmdRestoreDef.Name = "cmdRestoreDef"
		Me.cmdRestoreDef.Size = New System.Drawing.Size(124, 22)
		Me.cmdRestoreDef.TabIndex = 19
		Me.cmdRestoreDef.Text = "Restore Defaults"
		Me.cmdRestoreDef.UseVisualStyleBackColor = True
		'
		'txtLineTh
		'
		Me.txtLineTh.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtLineTh.Location = New System.Drawing.Point(162, 73)
		Me.txtLineTh.Name = "txtLineTh"
		Me.txtLineTh.Size = New System.Drawing.Size(72, 20)
		Me.txtLineTh.TabIndex = 16
		Me.txtLineTh.Text = "0.15"
		'
		'lbldrgUnits110
		'
		Me.lbldrgUnits110.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits110.Location = New System.Drawing.Point(242, 76)
		Me.lbldrgUnits110.Name = "lbldrgUnits110"
		Me.lbldrgUnits110.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits110.TabIndex = 2
		Me.lbldrgUnits110.Text = "in"
		'
		'Label6
		'
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(15, 76)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(133, 20)
		Me.Label6.TabIndex = 3
		Me.Label6.Text = "Line Thickness"
		'
		'txtDy
		'
		Me.txtDy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDy.Location = New System.Drawing.Point(162, 131)
		Me.txtDy.Name = "txtDy"
		Me.txtDy.Size = New System.Drawing.Size(72, 20)
		Me.txtDy.TabIndex = 18
		Me.txtDy.Text = "0.15"
		'
		'lbldrgUnits112
		'
		Me.lbldrgUnits112.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits112.Location = New System.Drawing.Point(242, 134)
		Me.lbldrgUnits112.Name = "lbldrgUnits112"
		Me.lbldrgUnits112.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits112.TabIndex = 5
		Me.lbldrgUnits112.Text = "in"
		'
		'Label8
		'
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(15, 136)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(144, 20)
		Me.Label8.TabIndex = 6
		Me.Label8.Text = "View Gap - Dy"
		'
		'txtDx
		'
		Me.txtDx.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtDx.Location = New System.Drawing.Point(162, 105)
		Me.txtDx.Name = "txtDx"
		Me.txtDx.Size = New System.Drawing.Size(72, 20)
		Me.txtDx.TabIndex = 17
		Me.txtDx.Text = "0.15"
		'
		'lbldrgUnits111
		'
		Me.lbldrgUnits111.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits111.Location = New System.Drawing.Point(242, 108)
		Me.lbldrgUnits111.Name = "lbldrgUnits111"
		Me.lbldrgUnits111.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits111.TabIndex = 8
		Me.lbldrgUnits111.Text = "in"
		'
		'Label2
		'
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(15, 108)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(144, 20)
		Me.Label2.TabIndex = 9
		Me.Label2.Text = "View Gap - Dx"
		'
		'txtSymbH
		'
		Me.txtSymbH.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtSymbH.Location = New System.Drawing.Point(162, 47)
		Me.txtSymbH.Name = "txtSymbH"
		Me.txtSymbH.Size = New System.Drawing.Size(72, 20)
		Me.txtSymbH.TabIndex = 15
		Me.txtSymbH.Text = "0.15"
		'
		'txtTxtH
		'
		Me.txtTxtH.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtTxtH.Location = New System.Drawing.Point(162, 21)
		Me.txtTxtH.Name = "txtTxtH"
		Me.txtTxtH.Size = New System.Drawing.Size(72, 20)
		Me.txtTxtH.TabIndex = 14
		Me.txtTxtH.Text = "0.2"
		'
		'lblTextHeight
		'
		Me.lblTextHeight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTextHeight.Location = New System.Drawing.Point(15, 24)
		Me.lblTextHeight.Name = "lblTextHeight"
		Me.lblTextHeight.Size = New System.Drawing.Size(144, 19)
		Me.lblTextHeight.TabIndex = 12
		Me.lblTextHeight.Text = "Basic Text Height"
		'
		'lbldrgUnits42
		'
		Me.lbldrgUnits42.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits42.Location = New System.Drawing.Point(240, 24)
		Me.lbldrgUnits42.Name = "lbldrgUnits42"
		Me.lbldrgUnits42.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits42.TabIndex = 13
		Me.lbldrgUnits42.Text = "in"
		'
		'lbldrgUnits45
		'
		Me.lbldrgUnits45.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits45.Location = New System.Drawing.Point(242, 50)
		Me.lbldrgUnits45.Name = "lbldrgUnits45"
		Me.lbldrgUnits45.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits45.TabIndex = 14
		Me.lbldrgUnits45.Text = "in"
		'
		'lblMemberGap
		'
		Me.lblMemberGap.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMemberGap.Location = New System.Drawing.Point(15, 50)
		Me.lblMemberGap.Name = "lblMemberGap"
		Me.lblMemberGap.Size = New System.Drawing.Size(144, 20)
		Me.lblMemberGap.TabIndex = 15
		Me.lblMemberGap.Text = "Basic Symbol Size"
		'
		'Frame3
		'
		Me.Frame3.Controls.Add(Me.txtBot)
		Me.Frame3.Controls.Add(Me.txtRight)
		Me.Frame3.Controls.Add(Me.txtLeft)
		Me.Frame3.Controls.Add(Me.txtTop)
		Me.Frame3.Controls.Add(Me.lbldrgUnits46)
		Me.Frame3.Controls.Add(Me.lbldrgUnits47)
		Me.Frame3.Controls.Add(Me.lbldrgUnits48)
		Me.Frame3.Controls.Add(Me.lbldrgUnits49)
		Me.Frame3.Controls.Add(Me.Label30)
		Me.Frame3.Controls.Add(Me.Label31)
		Me.Frame3.Controls.Add(Me.Label32)
		Me.Frame3.Controls.Add(Me.Label33)
		Me.Frame3.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame3.Location = New System.Drawing.Point(353, 12)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Size = New System.Drawing.Size(284, 142)
		Me.Frame3.TabIndex = 20
		Me.Frame3.TabStop = False
		Me.Frame3.Text = " Margin "
		'
		'txtBot
		'
		Me.txtBot.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtBot.Location = New System.Drawing.Point(134, 99)
		Me.txtBot.Name = "txtBot"
		Me.txtBot.Size = New System.Drawing.Size(72, 20)
		Me.txtBot.TabIndex = 24
		Me.txtBot.Text = "0.5"
		'
		'txtRight
		'
		Me.txtRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtRight.Location = New System.Drawing.Point(134, 73)
		Me.txtRight.Name = "txtRight"
		Me.txtRight.Size = New System.Drawing.Size(72, 20)
		Me.txtRight.TabIndex = 23
		Me.txtRight.Text = "0.5"
		'
		'txtLeft
		'
		Me.txtLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtLeft.Location = New System.Drawing.Point(134, 47)
		Me.txtLeft.Name = "txtLeft"
		Me.txtLeft.Size = New System.Drawing.Size(72, 20)
		Me.txtLeft.TabIndex = 22
		Me.txtLeft.Text = "1.0"
		'
		'txtTop
		'
		Me.txtTop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.txtTop.Location = New System.Drawing.Point(134, 21)
		Me.txtTop.Name = "txtTop"
		Me.txtTop.Size = New System.Drawing.Size(72, 20)
		Me.txtTop.TabIndex = 21
		Me.txtTop.Text = "0.5"
		'
		'lbldrgUnits46
		'
		Me.lbldrgUnits46.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits46.Location = New System.Drawing.Point(211, 50)
		Me.lbldrgUnits46.Name = "lbldrgUnits46"
		Me.lbldrgUnits46.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits46.TabIndex = 12
		Me.lbldrgUnits46.Text = "in"
		'
		'lbldrgUnits47
		'
		Me.lbldrgUnits47.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits47.Location = New System.Drawing.Point(211, 24)
		Me.lbldrgUnits47.Name = "lbldrgUnits47"
		Me.lbldrgUnits47.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits47.TabIndex = 13
		Me.lbldrgUnits47.Text = "in"
		'
		'lbldrgUnits48
		'
		Me.lbldrgUnits48.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits48.Location = New System.Drawing.Point(211, 102)
		Me.lbldrgUnits48.Name = "lbldrgUnits48"
		Me.lbldrgUnits48.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits48.TabIndex = 14
		Me.lbldrgUnits48.Text = "in"
		'
		'lbldrgUnits49
		'
		Me.lbldrgUnits49.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbldrgUnits49.Location = New System.Drawing.Point(211, 76)
		Me.lbldrgUnits49.Name = "lbldrgUnits49"
		Me.lbldrgUnits49.Size = New System.Drawing.Size(61, 20)
		Me.lbldrgUnits49.TabIndex = 15
		Me.lbldrgUnits49.Text = "in"
		'
		'Label30
		'
		Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label30.Location = New System.Drawing.Point(15, 24)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(60, 20)
		Me.Label30.TabIndex = 16
		Me.Label30.Text = "Top"
		'
		'Label31
		'
		Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label31.Location = New System.Drawing.Point(15, 50)
		Me.Label31.Name = "Label31"
		Me.Label31.Size = New System.Drawing.Size(60, 20)
		Me.Label31.TabIndex = 17
		Me.Label31.Text = "Left"
		'
		'Label32
		'
		Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label32.Location = New System.Drawing.Point(15, 76)
		Me.Label32.Name = "Label32"
		Me.Label32.Size = New System.Drawing.Size(60, 20)
		Me.Label32.TabIndex = 18
		Me.Label32.Text = "Right"
		'
		'Label33
		'
		Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label33.Location = New System.Drawing.Point(15, 102)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(60, 20)
		Me.Label33.TabIndex = 19
		Me.Label33.Text = "Bottom"
		'
		'ErrorProvider1
		'
		Me.ErrorProvider1.ContainerControl = Me
		'
		'fCDPrefDrawingSetupNew
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(671, 583)
		Me.Controls.Add(Me.fraDrgSetup)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "fCDPrefDrawingSetupNew"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = " Drawing Sheet Setup"
		Me.fraDrgSetup.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.fraDrawingSize.ResumeLayout(False)
		Me.fraDrawingSize.PerformLayout()
		CType(Me.picDrawing, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents fraDrgSetup As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents fraDrawingSize As System.Windows.Forms.GroupBox
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents txtW As System.Windows.Forms.TextBox
    Friend WithEvents cboDrgSizes As System.Windows.Forms.ComboBox
    Friend WithEvents cboDrgTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDrgHeight As System.Windows.Forms.Label
    Friend WithEvents lblDrgWidth As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits10 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits11 As System.Windows.Forms.Label
    Friend WithEvents picDrawing As System.Windows.Forms.PictureBox
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboScaleTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRestoreDef As System.Windows.Forms.Button
    Friend WithEvents txtLineTh As System.Windows.Forms.TextBox
    Friend WithEvents lbldrgUnits110 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDy As System.Windows.Forms.TextBox
    Friend WithEvents lbldrgUnits112 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDx As System.Windows.Forms.TextBox
    Friend WithEvents lbldrgUnits111 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSymbH As System.Windows.Forms.TextBox
    Friend WithEvents txtTxtH As System.Windows.Forms.TextBox
    Friend WithEvents lblTextHeight As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits42 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits45 As System.Windows.Forms.Label
    Friend WithEvents lblMemberGap As System.Windows.Forms.Label
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtBot As System.Windows.Forms.TextBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents lbldrgUnits46 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits47 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits48 As System.Windows.Forms.Label
    Friend WithEvents lbldrgUnits49 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents CTL34 As System.Windows.Forms.Label
    Friend WithEvents cboSclSlabPlan As System.Windows.Forms.ComboBox
    Friend WithEvents CTL36 As System.Windows.Forms.Label
    Friend WithEvents cboSclSlabXS As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSclBeamEle As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboSclBeamXS As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDrgNoPrefix As System.Windows.Forms.TextBox
    Friend WithEvents lblDrgPrefix As System.Windows.Forms.Label
    Friend WithEvents cboTitle As System.Windows.Forms.ComboBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lbldrgUnits113 As System.Windows.Forms.Label
    Friend WithEvents lblTitleSize As System.Windows.Forms.Label
    Friend WithEvents optBlockUser As System.Windows.Forms.RadioButton
    Friend WithEvents optBlockNone As System.Windows.Forms.RadioButton
    Friend WithEvents cmdImportBorder As System.Windows.Forms.Button
    Friend WithEvents optBlockPre As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
#End Region
End Class
