<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDObjBeamRebarEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDObjBeamRebarEditor))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cboBeamList = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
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
        Me.miShowRebarTable = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.cboSnapL = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miOK = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miCancel = New System.Windows.Forms.ToolStripButton
        Me.picTop = New System.Windows.Forms.PictureBox
        Me.txtEdit = New System.Windows.Forms.TextBox
        Me.cboPicBox = New System.Windows.Forms.ComboBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 359)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(781, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbLabel1
        '
        Me.stbLabel1.Name = "stbLabel1"
        Me.stbLabel1.Size = New System.Drawing.Size(12, 17)
        Me.stbLabel1.Text = " "
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboBeamList, Me.ToolStripSeparator1, Me.miRefresh, Me.ToolStripSeparator3, Me.miZoomWin, Me.miRestoreFullView, Me.miZoomPrevious, Me.miZoomIn, Me.miZoomOut, Me.ToolStripSeparator2, Me.miPan, Me.ToolStripSeparator4, Me.miShowRebarTable, Me.ToolStripSeparator6, Me.ToolStripLabel2, Me.cboSnapL, Me.ToolStripSeparator7, Me.miOK, Me.ToolStripSeparator5, Me.miCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(781, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(44, 22)
        Me.ToolStripLabel1.Text = " Beam"
        '
        'cboBeamList
        '
        Me.cboBeamList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBeamList.Name = "cboBeamList"
        Me.cboBeamList.Size = New System.Drawing.Size(121, 25)
        Me.cboBeamList.ToolTipText = "Select Beam"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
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
        'miShowRebarTable
        '
        Me.miShowRebarTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miShowRebarTable.Image = CType(resources.GetObject("miShowRebarTable.Image"), System.Drawing.Image)
        Me.miShowRebarTable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miShowRebarTable.Name = "miShowRebarTable"
        Me.miShowRebarTable.Size = New System.Drawing.Size(23, 22)
        Me.miShowRebarTable.Text = "ToolStripButton1"
        Me.miShowRebarTable.ToolTipText = "Ast Profile..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripLabel2.Text = "Snap Length"
        '
        'cboSnapL
        '
        Me.cboSnapL.Name = "cboSnapL"
        Me.cboSnapL.Size = New System.Drawing.Size(75, 25)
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
        'picTop
        '
        Me.picTop.BackColor = System.Drawing.Color.White
        Me.picTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTop.Location = New System.Drawing.Point(0, 25)
        Me.picTop.Name = "picTop"
        Me.picTop.Size = New System.Drawing.Size(781, 356)
        Me.picTop.TabIndex = 7
        Me.picTop.TabStop = False
        '
        'txtEdit
        '
        Me.txtEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtEdit.Location = New System.Drawing.Point(289, 275)
        Me.txtEdit.Name = "txtEdit"
        Me.txtEdit.Size = New System.Drawing.Size(56, 20)
        Me.txtEdit.TabIndex = 8
        Me.txtEdit.Visible = False
        '
        'cboPicBox
        '
        Me.cboPicBox.FormattingEnabled = True
        Me.cboPicBox.Location = New System.Drawing.Point(161, 131)
        Me.cboPicBox.Name = "cboPicBox"
        Me.cboPicBox.Size = New System.Drawing.Size(121, 21)
        Me.cboPicBox.TabIndex = 9
        Me.cboPicBox.Visible = False
        '
        'fCDObjBeamRebarEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(781, 381)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cboPicBox)
        Me.Controls.Add(Me.txtEdit)
        Me.Controls.Add(Me.picTop)
        Me.Controls.Add(Me.ToolStrip1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDObjBeamRebarEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fCDObjBeamRebarEditor"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents picTop As System.Windows.Forms.PictureBox
    Friend WithEvents txtEdit As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboBeamList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents miRestoreFullView As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomWin As System.Windows.Forms.ToolStripButton
    Friend WithEvents miPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents miOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miShowRebarTable As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboSnapL As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cboPicBox As System.Windows.Forms.ComboBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents stbLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
End Class
