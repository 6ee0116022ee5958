<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDObjSlabSectionEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDObjSlabSectionEditor))
        Me.tsMain = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cboList = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miSelectPointer = New System.Windows.Forms.ToolStripButton
        Me.miCutX = New System.Windows.Forms.ToolStripButton
        Me.miCutY = New System.Windows.Forms.ToolStripButton
        Me.miDrawXS = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.miDelete = New System.Windows.Forms.ToolStripButton
        Me.miSectProps = New System.Windows.Forms.ToolStripButton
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
        Me.miOK = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miCancel = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.picTop = New System.Windows.Forms.PictureBox
        Me.picXS = New System.Windows.Forms.PictureBox
        Me.tsSection = New System.Windows.Forms.ToolStrip
        Me.miZoomWinX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.miRestoreFullViewX = New System.Windows.Forms.ToolStripButton
        Me.miZoomPreviousX = New System.Windows.Forms.ToolStripButton
        Me.miZoomInX = New System.Windows.Forms.ToolStripButton
        Me.miZoomOutX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2X = New System.Windows.Forms.ToolStripSeparator
        Me.miPanX = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3X = New System.Windows.Forms.ToolStripSeparator
        Me.lblCap = New System.Windows.Forms.ToolStripLabel
        Me.lblCords = New System.Windows.Forms.ToolStripLabel
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.tsMain.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picXS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsSection.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboList, Me.ToolStripSeparator7, Me.miSelectPointer, Me.miCutX, Me.miCutY, Me.miDrawXS, Me.ToolStripSeparator8, Me.miDelete, Me.miSectProps, Me.ToolStripSeparator1, Me.miRefresh, Me.ToolStripSeparator3, Me.miZoomWin, Me.miRestoreFullView, Me.miZoomPrevious, Me.miZoomIn, Me.miZoomOut, Me.ToolStripSeparator2, Me.miPan, Me.ToolStripSeparator4, Me.miOK, Me.ToolStripSeparator5, Me.miCancel})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(876, 25)
        Me.tsMain.TabIndex = 7
        Me.tsMain.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(63, 22)
        Me.ToolStripLabel1.Text = " Slab/Mat"
        '
        'cboList
        '
        Me.cboList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboList.Name = "cboList"
        Me.cboList.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'miSelectPointer
        '
        Me.miSelectPointer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSelectPointer.Image = CType(resources.GetObject("miSelectPointer.Image"), System.Drawing.Image)
        Me.miSelectPointer.ImageTransparentColor = System.Drawing.Color.White
        Me.miSelectPointer.Name = "miSelectPointer"
        Me.miSelectPointer.Size = New System.Drawing.Size(23, 22)
        Me.miSelectPointer.Text = "ToolStripButton1"
        Me.miSelectPointer.ToolTipText = "Selection Pointer"
        '
        'miCutX
        '
        Me.miCutX.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miCutX.Image = CType(resources.GetObject("miCutX.Image"), System.Drawing.Image)
        Me.miCutX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miCutX.Name = "miCutX"
        Me.miCutX.Size = New System.Drawing.Size(23, 22)
        Me.miCutX.Text = "Add Default Section Along X"
        '
        'miCutY
        '
        Me.miCutY.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miCutY.Image = CType(resources.GetObject("miCutY.Image"), System.Drawing.Image)
        Me.miCutY.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miCutY.Name = "miCutY"
        Me.miCutY.Size = New System.Drawing.Size(23, 22)
        Me.miCutY.Text = "Add Default Section Along Y"
        '
        'miDrawXS
        '
        Me.miDrawXS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miDrawXS.Image = CType(resources.GetObject("miDrawXS.Image"), System.Drawing.Image)
        Me.miDrawXS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miDrawXS.Name = "miDrawXS"
        Me.miDrawXS.Size = New System.Drawing.Size(23, 22)
        Me.miDrawXS.Text = "ToolStripButton1"
        Me.miDrawXS.ToolTipText = "Draw Section Line"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'miDelete
        '
        Me.miDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miDelete.Image = CType(resources.GetObject("miDelete.Image"), System.Drawing.Image)
        Me.miDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miDelete.Name = "miDelete"
        Me.miDelete.Size = New System.Drawing.Size(23, 22)
        Me.miDelete.Text = "Delete Selected Section"
        '
        'miSectProps
        '
        Me.miSectProps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSectProps.Image = CType(resources.GetObject("miSectProps.Image"), System.Drawing.Image)
        Me.miSectProps.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSectProps.Name = "miSectProps"
        Me.miSectProps.Size = New System.Drawing.Size(23, 22)
        Me.miSectProps.Text = "Show/Modify Section Line Properties"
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
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 525)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(876, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbLabel1
        '
        Me.stbLabel1.Name = "stbLabel1"
        Me.stbLabel1.Size = New System.Drawing.Size(43, 17)
        Me.stbLabel1.Text = "Ready"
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.picXS)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tsSection)
        Me.SplitContainer1.Size = New System.Drawing.Size(876, 500)
        Me.SplitContainer1.SplitterDistance = 279
        Me.SplitContainer1.TabIndex = 9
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
        Me.picTop.Size = New System.Drawing.Size(876, 276)
        Me.picTop.TabIndex = 7
        Me.picTop.TabStop = False
        '
        'picXS
        '
        Me.picXS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picXS.BackColor = System.Drawing.Color.White
        Me.picXS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picXS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picXS.Location = New System.Drawing.Point(3, 23)
        Me.picXS.Name = "picXS"
        Me.picXS.Size = New System.Drawing.Size(873, 194)
        Me.picXS.TabIndex = 8
        Me.picXS.TabStop = False
        '
        'tsSection
        '
        Me.tsSection.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsSection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miZoomWinX, Me.ToolStripSeparator6, Me.miRestoreFullViewX, Me.miZoomPreviousX, Me.miZoomInX, Me.miZoomOutX, Me.ToolStripSeparator2X, Me.miPanX, Me.ToolStripSeparator3X, Me.lblCap, Me.lblCords})
        Me.tsSection.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsSection.Location = New System.Drawing.Point(0, 0)
        Me.tsSection.Name = "tsSection"
        Me.tsSection.Size = New System.Drawing.Size(876, 25)
        Me.tsSection.TabIndex = 7
        Me.tsSection.Text = "ToolStrip2"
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
        'lblCap
        '
        Me.lblCap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCap.Name = "lblCap"
        Me.lblCap.Size = New System.Drawing.Size(12, 22)
        Me.lblCap.Text = " "
        '
        'lblCords
        '
        Me.lblCords.Name = "lblCords"
        Me.lblCords.Size = New System.Drawing.Size(12, 22)
        Me.lblCords.Text = " "
        '
        'fCDObjSlabSectionEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(876, 547)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tsMain)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDObjSlabSectionEditor"
        Me.ShowInTaskbar = False
        Me.Text = "frmSlabSectionEditor"
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picXS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsSection.ResumeLayout(False)
        Me.tsSection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents picTop As System.Windows.Forms.PictureBox
    Friend WithEvents picXS As System.Windows.Forms.PictureBox
    Friend WithEvents tsSection As System.Windows.Forms.ToolStrip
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
    Friend WithEvents miCutY As System.Windows.Forms.ToolStripButton
    Friend WithEvents miDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents miRestoreFullViewX As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomWinX As System.Windows.Forms.ToolStripButton
    Friend WithEvents miPanX As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomInX As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomOutX As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomPreviousX As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3X As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2X As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miCutX As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblCap As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblCords As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miDrawXS As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSelectPointer As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents stbLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents miSectProps As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
End Class
