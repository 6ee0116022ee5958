<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class fCDPrefRebarShapes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tpgSlab As System.Windows.Forms.TabPage
    Friend WithEvents tpgBems As System.Windows.Forms.TabPage
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tpgMat As System.Windows.Forms.TabPage
    Friend WithEvents optSlabDouble As System.Windows.Forms.RadioButton
    Friend WithEvents optSlabSingle As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optMatDoubles As System.Windows.Forms.RadioButton
    Friend WithEvents optMatSingle As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents imlEndHook As System.Windows.Forms.ImageList
    Friend WithEvents cboSlabEnd As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboSlabOverlap As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboSlabCurtail As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboBeamStirrups As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboBeamOverlap As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboBeamCurtail As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboBeamEnds As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboMatOverlap As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboMatCurtailed As CSINAControls.ZENLELIXComboBox
    Friend WithEvents cboMatEnd As CSINAControls.ZENLELIXComboBox
    Friend WithEvents imlCurtails As System.Windows.Forms.ImageList
    Friend WithEvents imlOverlap As System.Windows.Forms.ImageList
    Friend WithEvents imlStirrups As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDPrefRebarShapes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tpgSlab = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboSlabOverlap = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboSlabCurtail = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboSlabEnd = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.optSlabDouble = New System.Windows.Forms.RadioButton()
        Me.optSlabSingle = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpgBems = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cboBeamStirrups = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboBeamOverlap = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboBeamCurtail = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboBeamEnds = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tpgMat = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboMatOverlap = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboMatCurtailed = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.cboMatEnd = New CSINAControls.ZENLELIXComboBox(Me.components)
        Me.optMatDoubles = New System.Windows.Forms.RadioButton()
        Me.optMatSingle = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.ComboBox10 = New System.Windows.Forms.ComboBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.imlEndHook = New System.Windows.Forms.ImageList(Me.components)
        Me.imlCurtails = New System.Windows.Forms.ImageList(Me.components)
        Me.imlOverlap = New System.Windows.Forms.ImageList(Me.components)
        Me.imlStirrups = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tpgSlab.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpgBems.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpgMat.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tabMain)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 386)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tpgSlab)
        Me.tabMain.Controls.Add(Me.tpgBems)
        Me.tabMain.Controls.Add(Me.tpgMat)
        Me.tabMain.ItemSize = New System.Drawing.Size(62, 24)
        Me.tabMain.Location = New System.Drawing.Point(6, 12)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(351, 303)
        Me.tabMain.TabIndex = 2
        '
        'tpgSlab
        '
        Me.tpgSlab.Controls.Add(Me.GroupBox2)
        Me.tpgSlab.Location = New System.Drawing.Point(4, 28)
        Me.tpgSlab.Name = "tpgSlab"
        Me.tpgSlab.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSlab.Size = New System.Drawing.Size(343, 271)
        Me.tpgSlab.TabIndex = 0
        Me.tpgSlab.Text = " Slab "
        Me.tpgSlab.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboSlabOverlap)
        Me.GroupBox2.Controls.Add(Me.cboSlabCurtail)
        Me.GroupBox2.Controls.Add(Me.cboSlabEnd)
        Me.GroupBox2.Controls.Add(Me.optSlabDouble)
        Me.GroupBox2.Controls.Add(Me.optSlabSingle)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(331, 256)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'cboSlabOverlap
        '
        Me.cboSlabOverlap.FormattingEnabled = True
        Me.cboSlabOverlap.ImageList = Nothing
        Me.cboSlabOverlap.Location = New System.Drawing.Point(136, 75)
        Me.cboSlabOverlap.Name = "cboSlabOverlap"
        Me.cboSlabOverlap.Size = New System.Drawing.Size(173, 21)
        Me.cboSlabOverlap.TabIndex = 7
        '
        'cboSlabCurtail
        '
        Me.cboSlabCurtail.FormattingEnabled = True
        Me.cboSlabCurtail.ImageList = Nothing
        Me.cboSlabCurtail.Location = New System.Drawing.Point(136, 48)
        Me.cboSlabCurtail.Name = "cboSlabCurtail"
        Me.cboSlabCurtail.Size = New System.Drawing.Size(173, 21)
        Me.cboSlabCurtail.TabIndex = 6
        '
        'cboSlabEnd
        '
        Me.cboSlabEnd.FormattingEnabled = True
        Me.cboSlabEnd.ImageList = Nothing
        Me.cboSlabEnd.Location = New System.Drawing.Point(136, 21)
        Me.cboSlabEnd.Name = "cboSlabEnd"
        Me.cboSlabEnd.Size = New System.Drawing.Size(173, 21)
        Me.cboSlabEnd.TabIndex = 5
        '
        'optSlabDouble
        '
        Me.optSlabDouble.AutoSize = True
        Me.optSlabDouble.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSlabDouble.Location = New System.Drawing.Point(24, 173)
        Me.optSlabDouble.Name = "optSlabDouble"
        Me.optSlabDouble.Size = New System.Drawing.Size(87, 17)
        Me.optSlabDouble.TabIndex = 3
        Me.optSlabDouble.TabStop = True
        Me.optSlabDouble.Text = "In Two Layer"
        Me.optSlabDouble.UseVisualStyleBackColor = True
        '
        'optSlabSingle
        '
        Me.optSlabSingle.AutoSize = True
        Me.optSlabSingle.Checked = True
        Me.optSlabSingle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSlabSingle.Location = New System.Drawing.Point(24, 150)
        Me.optSlabSingle.Name = "optSlabSingle"
        Me.optSlabSingle.Size = New System.Drawing.Size(95, 17)
        Me.optSlabSingle.TabIndex = 3
        Me.optSlabSingle.TabStop = True
        Me.optSlabSingle.Text = "In Single Layer"
        Me.optSlabSingle.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(10, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(156, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "In Section Show Curtailed Bars "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(10, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Support Overlap"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Curtailed Bars"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "End Hooks"
        '
        'tpgBems
        '
        Me.tpgBems.Controls.Add(Me.GroupBox3)
        Me.tpgBems.Location = New System.Drawing.Point(4, 28)
        Me.tpgBems.Name = "tpgBems"
        Me.tpgBems.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgBems.Size = New System.Drawing.Size(343, 271)
        Me.tpgBems.TabIndex = 1
        Me.tpgBems.Text = " Beams "
        Me.tpgBems.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboBeamStirrups)
        Me.GroupBox3.Controls.Add(Me.cboBeamOverlap)
        Me.GroupBox3.Controls.Add(Me.cboBeamCurtail)
        Me.GroupBox3.Controls.Add(Me.cboBeamEnds)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(331, 256)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'cboBeamStirrups
        '
        Me.cboBeamStirrups.FormattingEnabled = True
        Me.cboBeamStirrups.ImageList = Nothing
        Me.cboBeamStirrups.Location = New System.Drawing.Point(136, 111)
        Me.cboBeamStirrups.Name = "cboBeamStirrups"
        Me.cboBeamStirrups.Size = New System.Drawing.Size(173, 21)
        Me.cboBeamStirrups.TabIndex = 10
        '
        'cboBeamOverlap
        '
        Me.cboBeamOverlap.FormattingEnabled = True
        Me.cboBeamOverlap.ImageList = Nothing
        Me.cboBeamOverlap.Location = New System.Drawing.Point(136, 75)
        Me.cboBeamOverlap.Name = "cboBeamOverlap"
        Me.cboBeamOverlap.Size = New System.Drawing.Size(173, 21)
        Me.cboBeamOverlap.TabIndex = 10
        '
        'cboBeamCurtail
        '
        Me.cboBeamCurtail.FormattingEnabled = True
        Me.cboBeamCurtail.ImageList = Nothing
        Me.cboBeamCurtail.Location = New System.Drawing.Point(136, 48)
        Me.cboBeamCurtail.Name = "cboBeamCurtail"
        Me.cboBeamCurtail.Size = New System.Drawing.Size(173, 21)
        Me.cboBeamCurtail.TabIndex = 9
        '
        'cboBeamEnds
        '
        Me.cboBeamEnds.FormattingEnabled = True
        Me.cboBeamEnds.ImageList = Nothing
        Me.cboBeamEnds.Location = New System.Drawing.Point(136, 21)
        Me.cboBeamEnds.Name = "cboBeamEnds"
        Me.cboBeamEnds.Size = New System.Drawing.Size(173, 21)
        Me.cboBeamEnds.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(10, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Stirrups"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Support Overlap"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(10, 51)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Curtailed Bars"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(10, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "End Hooks"
        '
        'tpgMat
        '
        Me.tpgMat.Controls.Add(Me.GroupBox4)
        Me.tpgMat.Location = New System.Drawing.Point(4, 28)
        Me.tpgMat.Name = "tpgMat"
        Me.tpgMat.Size = New System.Drawing.Size(343, 271)
        Me.tpgMat.TabIndex = 2
        Me.tpgMat.Text = " Mat and Footings "
        Me.tpgMat.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboMatOverlap)
        Me.GroupBox4.Controls.Add(Me.cboMatCurtailed)
        Me.GroupBox4.Controls.Add(Me.cboMatEnd)
        Me.GroupBox4.Controls.Add(Me.optMatDoubles)
        Me.GroupBox4.Controls.Add(Me.optMatSingle)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(334, 256)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'cboMatOverlap
        '
        Me.cboMatOverlap.FormattingEnabled = True
        Me.cboMatOverlap.ImageList = Nothing
        Me.cboMatOverlap.Location = New System.Drawing.Point(136, 75)
        Me.cboMatOverlap.Name = "cboMatOverlap"
        Me.cboMatOverlap.Size = New System.Drawing.Size(173, 21)
        Me.cboMatOverlap.TabIndex = 10
        '
        'cboMatCurtailed
        '
        Me.cboMatCurtailed.FormattingEnabled = True
        Me.cboMatCurtailed.ImageList = Nothing
        Me.cboMatCurtailed.Location = New System.Drawing.Point(136, 48)
        Me.cboMatCurtailed.Name = "cboMatCurtailed"
        Me.cboMatCurtailed.Size = New System.Drawing.Size(173, 21)
        Me.cboMatCurtailed.TabIndex = 9
        '
        'cboMatEnd
        '
        Me.cboMatEnd.FormattingEnabled = True
        Me.cboMatEnd.ImageList = Nothing
        Me.cboMatEnd.Location = New System.Drawing.Point(136, 21)
        Me.cboMatEnd.Name = "cboMatEnd"
        Me.cboMatEnd.Size = New System.Drawing.Size(173, 21)
        Me.cboMatEnd.TabIndex = 8
        '
        'optMatDoubles
        '
        Me.optMatDoubles.AutoSize = True
        Me.optMatDoubles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMatDoubles.Location = New System.Drawing.Point(23, 168)
        Me.optMatDoubles.Name = "optMatDoubles"
        Me.optMatDoubles.Size = New System.Drawing.Size(87, 17)
        Me.optMatDoubles.TabIndex = 3
        Me.optMatDoubles.TabStop = True
        Me.optMatDoubles.Text = "In Two Layer"
        Me.optMatDoubles.UseVisualStyleBackColor = True
        '
        'optMatSingle
        '
        Me.optMatSingle.AutoSize = True
        Me.optMatSingle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMatSingle.Location = New System.Drawing.Point(22, 143)
        Me.optMatSingle.Name = "optMatSingle"
        Me.optMatSingle.Size = New System.Drawing.Size(95, 17)
        Me.optMatSingle.TabIndex = 3
        Me.optMatSingle.TabStop = True
        Me.optMatSingle.Text = "In Single Layer"
        Me.optMatSingle.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(10, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(156, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "In Section Show Curtailed Bars "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(10, 78)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Support Overlap"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(10, 51)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Curtailed Bars"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(10, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "End Hooks"
        '
        'cmdCancel
        '
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(205, 346)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(111, 346)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'ComboBox8
        '
        Me.ComboBox8.FormattingEnabled = True
        Me.ComboBox8.Location = New System.Drawing.Point(136, 81)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Size = New System.Drawing.Size(98, 21)
        Me.ComboBox8.TabIndex = 4
        '
        'ComboBox9
        '
        Me.ComboBox9.FormattingEnabled = True
        Me.ComboBox9.Location = New System.Drawing.Point(136, 54)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.Size = New System.Drawing.Size(98, 21)
        Me.ComboBox9.TabIndex = 4
        '
        'ComboBox10
        '
        Me.ComboBox10.FormattingEnabled = True
        Me.ComboBox10.Location = New System.Drawing.Point(136, 27)
        Me.ComboBox10.Name = "ComboBox10"
        Me.ComboBox10.Size = New System.Drawing.Size(98, 21)
        Me.ComboBox10.TabIndex = 4
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(24, 173)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(87, 17)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "In Two Layer"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(24, 150)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(95, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "In Single Layer"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 125)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(156, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "In Section Show Curtailed Bars "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 85)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Support Overlap"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 57)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Curtailed Bars"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 30)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "End Heeks"
        '
        'imlEndHook
        '
        Me.imlEndHook.ImageStream = CType(resources.GetObject("imlEndHook.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlEndHook.TransparentColor = System.Drawing.Color.Transparent
        Me.imlEndHook.Images.SetKeyName(0, "Rebar End - Straight.bmp")
        Me.imlEndHook.Images.SetKeyName(1, "Rebar End - 90 Deg.bmp")
        Me.imlEndHook.Images.SetKeyName(2, "Rebar End - 180 Deg.bmp")
        '
        'imlCurtails
        '
        Me.imlCurtails.ImageStream = CType(resources.GetObject("imlCurtails.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlCurtails.TransparentColor = System.Drawing.Color.Transparent
        Me.imlCurtails.Images.SetKeyName(0, "Rebar End - Straight.bmp")
        Me.imlCurtails.Images.SetKeyName(1, "Rebar End -Curtail.bmp")
        Me.imlCurtails.Images.SetKeyName(2, "Rebar End -Overlap.bmp")
        Me.imlCurtails.Images.SetKeyName(3, "Rebar End - 90 Deg.bmp")
        Me.imlCurtails.Images.SetKeyName(4, "Rebar End - 180 Deg.bmp")
        '
        'imlOverlap
        '
        Me.imlOverlap.ImageStream = CType(resources.GetObject("imlOverlap.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlOverlap.TransparentColor = System.Drawing.Color.Transparent
        Me.imlOverlap.Images.SetKeyName(0, "Rebar End - Straight.bmp")
        Me.imlOverlap.Images.SetKeyName(1, "Rebar End -Curtail.bmp")
        Me.imlOverlap.Images.SetKeyName(2, "Rebar End -Overlap.bmp")
        '
        'imlStirrups
        '
        Me.imlStirrups.ImageStream = CType(resources.GetObject("imlStirrups.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlStirrups.TransparentColor = System.Drawing.Color.Transparent
        Me.imlStirrups.Images.SetKeyName(0, "Rebar Stirrup - rect.bmp")
        Me.imlStirrups.Images.SetKeyName(1, "Rebar Stirrup - Rect 45.bmp")
        '
        'fCDPrefRebarShapes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 399)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDPrefRebarShapes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rebar Shapes"
        Me.GroupBox1.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tpgSlab.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tpgBems.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpgMat.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
