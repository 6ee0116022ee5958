<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDObjSlabRebarEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDObjSlabRebarEditor))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.cboSlabList = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.miSelect = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.miRefresh = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.miZoomWin = New System.Windows.Forms.ToolStripButton
        Me.miRestoreFullView = New System.Windows.Forms.ToolStripButton
        Me.miZoomPrevious = New System.Windows.Forms.ToolStripButton
        Me.miZoomIn = New System.Windows.Forms.ToolStripButton
        Me.miZoomOut = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.miPan = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.miStripX = New System.Windows.Forms.ToolStripButton
        Me.miStripY = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miOK = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miCancel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.picTop = New System.Windows.Forms.PictureBox
        Me.cboPicBox = New System.Windows.Forms.ComboBox
        Me.txtXS = New System.Windows.Forms.TextBox
        Me.picXS = New System.Windows.Forms.PictureBox
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.miZoomWinX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.miRestoreFullViewX = New System.Windows.Forms.ToolStripButton
        Me.miZoomPreviousX = New System.Windows.Forms.ToolStripButton
        Me.miZoomInX = New System.Windows.Forms.ToolStripButton
        Me.miZoomOutX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2X = New System.Windows.Forms.ToolStripSeparator
        Me.miPanX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3X = New System.Windows.Forms.ToolStripSeparator
        Me.miAstProfile = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.cboSnapL = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripSeparator
        Me.lblCap = New System.Windows.Forms.ToolStripLabel
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picXS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.cboSlabList, Me.ToolStripSeparator1, Me.miSelect, Me.ToolStripSeparator8, Me.miRefresh, Me.ToolStripSeparator3, Me.miZoomWin, Me.miRestoreFullView, Me.miZoomPrevious, Me.miZoomIn, Me.miZoomOut, Me.ToolStripSeparator2, Me.miPan, Me.ToolStripSeparator4, Me.miStripX, Me.miStripY, Me.ToolStripSeparator7, Me.miOK, Me.ToolStripSeparator5, Me.miCancel, Me.ToolStripSeparator9})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(853, 25)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(63, 22)
        Me.ToolStripLabel2.Text = " Slab/Mat"
        '
        'cboSlabList
        '
        Me.cboSlabList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSlabList.Name = "cboSlabList"
        Me.cboSlabList.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'miSelect
        '
        Me.miSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSelect.Image = CType(resources.GetObject("miSelect.Image"), System.Drawing.Image)
        Me.miSelect.ImageTransparentColor = System.Drawing.Color.White
        Me.miSelect.Name = "miSelect"
        Me.miSelect.Size = New System.Drawing.Size(23, 22)
        Me.miSelect.Text = "Select Strip"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'miRefresh
        '
        Me.miRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miRefresh.Image = CType(resources.GetObject("miRefresh.Image"), System.Drawing.Image)
        Me.miRefresh.ImageTransparentColor = System.Drawing.Color.White
        Me.miRefresh.Name = "miRefresh"
        Me.miRefresh.Size = New System.Drawing.Size(23, 22)
        Me.miRefresh.Text = "Refresh Window"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'miZoomWin
        '
        Me.miZoomWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomWin.Image = CType(resources.GetObject("miZoomWin.Image"), System.Drawing.Image)
        Me.miZoomWin.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomWin.Name = "miZoomWin"
        Me.miZoomWin.Size = New System.Drawing.Size(23, 22)
        Me.miZoomWin.Text = "Rubberband Zoom"
        '
        'miRestoreFullView
        '
        Me.miRestoreFullView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miRestoreFullView.Image = CType(resources.GetObject("miRestoreFullView.Image"), System.Drawing.Image)
        Me.miRestoreFullView.ImageTransparentColor = System.Drawing.Color.White
        Me.miRestoreFullView.Name = "miRestoreFullView"
        Me.miRestoreFullView.Size = New System.Drawing.Size(23, 22)
        Me.miRestoreFullView.Text = "Restore Full View"
        '
        'miZoomPrevious
        '
        Me.miZoomPrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomPrevious.Image = CType(resources.GetObject("miZoomPrevious.Image"), System.Drawing.Image)
        Me.miZoomPrevious.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomPrevious.Name = "miZoomPrevious"
        Me.miZoomPrevious.Size = New System.Drawing.Size(23, 22)
        Me.miZoomPrevious.Text = "Previous Zoom"
        '
        'miZoomIn
        '
        Me.miZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomIn.Image = CType(resources.GetObject("miZoomIn.Image"), System.Drawing.Image)
        Me.miZoomIn.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomIn.Name = "miZoomIn"
        Me.miZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.miZoomIn.Text = "Zoom In One Step"
        '
        'miZoomOut
        '
        Me.miZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomOut.Image = CType(resources.GetObject("miZoomOut.Image"), System.Drawing.Image)
        Me.miZoomOut.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomOut.Name = "miZoomOut"
        Me.miZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.miZoomOut.Text = "Zoom Out One Step"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'miPan
        '
        Me.miPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miPan.Image = CType(resources.GetObject("miPan.Image"), System.Drawing.Image)
        Me.miPan.ImageTransparentColor = System.Drawing.Color.White
        Me.miPan.Name = "miPan"
        Me.miPan.Size = New System.Drawing.Size(23, 22)
        Me.miPan.Text = "Pan"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'miStripX
        '
        Me.miStripX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miStripX.Image = CType(resources.GetObject("miStripX.Image"), System.Drawing.Image)
        Me.miStripX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miStripX.Name = "miStripX"
        Me.miStripX.Size = New System.Drawing.Size(23, 22)
        Me.miStripX.Text = "View Layer-A"
        '
        'miStripY
        '
        Me.miStripY.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miStripY.Image = CType(resources.GetObject("miStripY.Image"), System.Drawing.Image)
        Me.miStripY.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miStripY.Name = "miStripY"
        Me.miStripY.Size = New System.Drawing.Size(23, 22)
        Me.miStripY.Text = "View Layer-B"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'miOK
        '
        Me.miOK.Image = CType(resources.GetObject("miOK.Image"), System.Drawing.Image)
        Me.miOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miOK.Name = "miOK"
        Me.miOK.Size = New System.Drawing.Size(44, 22)
        Me.miOK.Text = "OK"
        Me.miOK.ToolTipText = "Accept Changes and Close"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'miCancel
        '
        Me.miCancel.Image = CType(resources.GetObject("miCancel.Image"), System.Drawing.Image)
        Me.miCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miCancel.Name = "miCancel"
        Me.miCancel.Size = New System.Drawing.Size(66, 22)
        Me.miCancel.Text = "Cancel"
        Me.miCancel.ToolTipText = "Cancel Changes and Close"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 462)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(853, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbLabel1
        '
        Me.stbLabel1.Name = "stbLabel1"
        Me.stbLabel1.Size = New System.Drawing.Size(12, 17)
        Me.stbLabel1.Text = " "
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.picTop)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cboPicBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtXS)
        Me.SplitContainer1.Panel2.Controls.Add(Me.picXS)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip2)
        Me.SplitContainer1.Size = New System.Drawing.Size(853, 437)
        Me.SplitContainer1.SplitterDistance = 242
        Me.SplitContainer1.TabIndex = 10
        '
        'picTop
        '
        Me.picTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picTop.BackColor = System.Drawing.Color.White
        Me.picTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTop.Location = New System.Drawing.Point(0, 0)
        Me.picTop.Name = "picTop"
        Me.picTop.Size = New System.Drawing.Size(853, 239)
        Me.picTop.TabIndex = 7
        Me.picTop.TabStop = False
        '
        'cboPicBox
        '
        Me.cboPicBox.FormattingEnabled = True
        Me.cboPicBox.Location = New System.Drawing.Point(366, 85)
        Me.cboPicBox.Name = "cboPicBox"
        Me.cboPicBox.Size = New System.Drawing.Size(121, 21)
        Me.cboPicBox.TabIndex = 48
        Me.cboPicBox.Visible = False
        '
        'txtXS
        '
        Me.txtXS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtXS.Location = New System.Drawing.Point(356, 30)
        Me.txtXS.Name = "txtXS"
        Me.txtXS.Size = New System.Drawing.Size(56, 20)
        Me.txtXS.TabIndex = 47
        Me.txtXS.Visible = False
        '
        'picXS
        '
        Me.picXS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picXS.BackColor = System.Drawing.Color.White
        Me.picXS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picXS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picXS.Location = New System.Drawing.Point(0, 23)
        Me.picXS.Name = "picXS"
        Me.picXS.Size = New System.Drawing.Size(850, 168)
        Me.picXS.TabIndex = 8
        Me.picXS.TabStop = False
        '
        'ToolStrip2
        '
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripComboBox1, Me.ToolStripSeparator11, Me.miZoomWinX, Me.ToolStripSeparator6, Me.miRestoreFullViewX, Me.miZoomPreviousX, Me.miZoomInX, Me.miZoomOutX, Me.ToolStripSeparator2X, Me.miPanX, Me.ToolStripSeparator3X, Me.miAstProfile, Me.ToolStripSeparator10, Me.ToolStripLabel3, Me.cboSnapL, Me.ToolStripDropDownButton1, Me.lblCap})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(853, 25)
        Me.ToolStrip2.TabIndex = 7
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(43, 22)
        Me.ToolStripLabel1.Text = " Strip "
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'miZoomWinX
        '
        Me.miZoomWinX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomWinX.Image = CType(resources.GetObject("miZoomWinX.Image"), System.Drawing.Image)
        Me.miZoomWinX.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomWinX.Name = "miZoomWinX"
        Me.miZoomWinX.Size = New System.Drawing.Size(23, 22)
        Me.miZoomWinX.Text = "Rubberband Zoom"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'miRestoreFullViewX
        '
        Me.miRestoreFullViewX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miRestoreFullViewX.Image = CType(resources.GetObject("miRestoreFullViewX.Image"), System.Drawing.Image)
        Me.miRestoreFullViewX.ImageTransparentColor = System.Drawing.Color.White
        Me.miRestoreFullViewX.Name = "miRestoreFullViewX"
        Me.miRestoreFullViewX.Size = New System.Drawing.Size(23, 22)
        Me.miRestoreFullViewX.Text = "Restore Full View"
        '
        'miZoomPreviousX
        '
        Me.miZoomPreviousX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomPreviousX.Image = CType(resources.GetObject("miZoomPreviousX.Image"), System.Drawing.Image)
        Me.miZoomPreviousX.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomPreviousX.Name = "miZoomPreviousX"
        Me.miZoomPreviousX.Size = New System.Drawing.Size(23, 22)
        Me.miZoomPreviousX.Text = "Previous Zoom"
        '
        'miZoomInX
        '
        Me.miZoomInX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomInX.Image = CType(resources.GetObject("miZoomInX.Image"), System.Drawing.Image)
        Me.miZoomInX.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomInX.Name = "miZoomInX"
        Me.miZoomInX.Size = New System.Drawing.Size(23, 22)
        Me.miZoomInX.Text = "Zoom In One Step"
        '
        'miZoomOutX
        '
        Me.miZoomOutX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomOutX.Image = CType(resources.GetObject("miZoomOutX.Image"), System.Drawing.Image)
        Me.miZoomOutX.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomOutX.Name = "miZoomOutX"
        Me.miZoomOutX.Size = New System.Drawing.Size(23, 22)
        Me.miZoomOutX.Text = "Zoom Out One Step"
        '
        'ToolStripSeparator2X
        '
        Me.ToolStripSeparator2X.Name = "ToolStripSeparator2X"
        Me.ToolStripSeparator2X.Size = New System.Drawing.Size(6, 25)
        '
        'miPanX
        '
        Me.miPanX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miPanX.Image = CType(resources.GetObject("miPanX.Image"), System.Drawing.Image)
        Me.miPanX.ImageTransparentColor = System.Drawing.Color.White
        Me.miPanX.Name = "miPanX"
        Me.miPanX.Size = New System.Drawing.Size(23, 22)
        Me.miPanX.Text = "Pan"
        '
        'ToolStripSeparator3X
        '
        Me.ToolStripSeparator3X.Name = "ToolStripSeparator3X"
        Me.ToolStripSeparator3X.Size = New System.Drawing.Size(6, 25)
        '
        'miAstProfile
        '
        Me.miAstProfile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miAstProfile.Image = CType(resources.GetObject("miAstProfile.Image"), System.Drawing.Image)
        Me.miAstProfile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miAstProfile.Name = "miAstProfile"
        Me.miAstProfile.Size = New System.Drawing.Size(23, 22)
        Me.miAstProfile.Text = "Ast Profile..."
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripLabel3.Text = "Snap Length"
        '
        'cboSnapL
        '
        Me.cboSnapL.Name = "cboSnapL"
        Me.cboSnapL.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(6, 25)
        '
        'lblCap
        '
        Me.lblCap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCap.Name = "lblCap"
        Me.lblCap.Size = New System.Drawing.Size(12, 22)
        Me.lblCap.Text = " "
        '
        'fCDObjSlabRebarEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(853, 484)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDObjSlabRebarEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRCDSlabPlanEditor"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picXS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents picTop As PictureBox
    Friend WithEvents picXS As PictureBox
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents txtXS As TextBox
    Friend WithEvents miRefresh As ToolStripButton
    Friend WithEvents miRestoreFullView As ToolStripButton
    Friend WithEvents miZoomWin As ToolStripButton
    Friend WithEvents miPan As ToolStripButton
    Friend WithEvents miZoomIn As ToolStripButton
    Friend WithEvents miZoomOut As ToolStripButton
    Friend WithEvents miZoomPrevious As ToolStripButton
    Friend WithEvents miOK As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents miCancel As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents miRestoreFullViewX As ToolStripButton
    Friend WithEvents miZoomWinX As ToolStripButton
    Friend WithEvents miPanX As ToolStripButton
    Friend WithEvents miZoomInX As ToolStripButton
    Friend WithEvents miZoomOutX As ToolStripButton
    Friend WithEvents miZoomPreviousX As ToolStripButton
    Friend WithEvents ToolStripSeparator3X As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2X As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents miStripX As ToolStripButton
    Friend WithEvents miStripY As ToolStripButton
    Friend WithEvents miSelect As ToolStripButton
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents lblCap As ToolStripLabel
    Friend WithEvents miAstProfile As ToolStripButton
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents ToolStripComboBox1 As ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents cboSlabList As ToolStripComboBox
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents cboSnapL As ToolStripComboBox
    Friend WithEvents ToolStripDropDownButton1 As ToolStripSeparator
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents stbLabel1 As ToolStripStatusLabel
    Friend WithEvents cboPicBox As ComboBox
End Class
