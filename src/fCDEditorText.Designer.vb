<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDEditorText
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
        Dim miBringForward As System.Windows.Forms.ToolStripButton
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDEditorText))
        Me.stbMain = New System.Windows.Forms.StatusStrip
        Me.mnuOneTextDim = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCut2 = New System.Windows.Forms.ToolStripMenuItem
        Me.miCopy2 = New System.Windows.Forms.ToolStripMenuItem
        Me.miPaste4 = New System.Windows.Forms.ToolStripMenuItem
        Me.miDelete2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.miTextProps1 = New System.Windows.Forms.ToolStripMenuItem
        Me.miDimLineProps = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.miTxtAlign = New System.Windows.Forms.ToolStripMenuItem
        Me.miAlignAlongX = New System.Windows.Forms.ToolStripMenuItem
        Me.miAlignAlongY = New System.Windows.Forms.ToolStripMenuItem
        Me.miAlignAlong45 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.miAlignAlongPoint = New System.Windows.Forms.ToolStripMenuItem
        Me.miAlignAlongLine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.miAlignAlongHLine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.txtPic = New System.Windows.Forms.TextBox
        Me.picMain = New System.Windows.Forms.PictureBox
        Me.tbrMain = New System.Windows.Forms.ToolStrip
        Me.miPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.miUndo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.miCut = New System.Windows.Forms.ToolStripButton
        Me.miCopy = New System.Windows.Forms.ToolStripButton
        Me.miPaste = New System.Windows.Forms.ToolStripButton
        Me.miDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.miRefresh = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.miZoomWindow = New System.Windows.Forms.ToolStripButton
        Me.miZoomAll = New System.Windows.Forms.ToolStripButton
        Me.miZomPrevious = New System.Windows.Forms.ToolStripButton
        Me.miZoomIn = New System.Windows.Forms.ToolStripButton
        Me.miZoomOut = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.miPan = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.miSelectByPointer = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.miAddText = New System.Windows.Forms.ToolStripButton
        Me.miAddTextPointer = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.miAddDim3Pt = New System.Windows.Forms.ToolStripButton
        Me.miMeasure = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.miBringToFront = New System.Windows.Forms.ToolStripButton
        Me.miSendBackward = New System.Windows.Forms.ToolStripButton
        Me.miSendToBack = New System.Windows.Forms.ToolStripButton
        Me.miViewInFront = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miTextProps = New System.Windows.Forms.ToolStripButton
        Me.miDimLineProps1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.miShowGrid = New System.Windows.Forms.ToolStripButton
        Me.miSnapGrid = New System.Windows.Forms.ToolStripButton
        Me.miSnapIntersection = New System.Windows.Forms.ToolStripButton
        Me.miSnapLines = New System.Windows.Forms.ToolStripButton
        Me.miSnapMidPt = New System.Windows.Forms.ToolStripButton
        Me.miPoints = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miCancel = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.miOK = New System.Windows.Forms.ToolStripButton
        Me.mnuNoItem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miPaste1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuManyItems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCut3 = New System.Windows.Forms.ToolStripMenuItem
        Me.miCopy3 = New System.Windows.Forms.ToolStripMenuItem
        Me.miPaste5 = New System.Windows.Forms.ToolStripMenuItem
        Me.miDelete3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.miTextProps3 = New System.Windows.Forms.ToolStripMenuItem
        Me.miDimLineProps3 = New System.Windows.Forms.ToolStripMenuItem
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.miAlignAlongVLine = New System.Windows.Forms.ToolStripMenuItem
        miBringForward = New System.Windows.Forms.ToolStripButton
        Me.mnuOneTextDim.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbrMain.SuspendLayout()
        Me.mnuNoItem.SuspendLayout()
        Me.mnuManyItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'miAlignAlongVLine
        '
        Me.miAlignAlongVLine.Name = "miAlignAlongVLine"
        Me.miAlignAlongVLine.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongVLine.Text = "Nearest Vertical Line"
        '
        'miBringForward
        '
        miBringForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        miBringForward.Image = CType(resources.GetObject("miBringForward.Image"), System.Drawing.Image)
        miBringForward.ImageTransparentColor = System.Drawing.Color.Magenta
        miBringForward.Name = "miBringForward"
        miBringForward.Size = New System.Drawing.Size(23, 22)
        miBringForward.Text = "Bring Forward"
        AddHandler miBringForward.Click, AddressOf Me.miBringForward_Click
        '
        'stbMain
        '
        Me.stbMain.Location = New System.Drawing.Point(0, 453)
        Me.stbMain.Name = "stbMain"
        Me.stbMain.Size = New System.Drawing.Size(997, 22)
        Me.stbMain.TabIndex = 0
        Me.stbMain.Text = "StatusStrip1"
        '
        'mnuOneTextDim
        '
        Me.mnuOneTextDim.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCut2, Me.miCopy2, Me.miPaste4, Me.miDelete2, Me.ToolStripSeparator8, Me.miTextProps1, Me.miDimLineProps, Me.ToolStripSeparator14, Me.miTxtAlign})
        Me.mnuOneTextDim.Name = "mnuOneTextDim"
        Me.mnuOneTextDim.Size = New System.Drawing.Size(318, 170)
        '
        'miCut2
        '
        Me.miCut2.Name = "miCut2"
        Me.miCut2.Size = New System.Drawing.Size(317, 22)
        Me.miCut2.Text = "Cut"
        '
        'miCopy2
        '
        Me.miCopy2.Image = CType(resources.GetObject("miCopy2.Image"), System.Drawing.Image)
        Me.miCopy2.Name = "miCopy2"
        Me.miCopy2.Size = New System.Drawing.Size(317, 22)
        Me.miCopy2.Text = "Copy"
        '
        'miPaste4
        '
        Me.miPaste4.Name = "miPaste4"
        Me.miPaste4.Size = New System.Drawing.Size(317, 22)
        Me.miPaste4.Text = "Paste"
        '
        'miDelete2
        '
        Me.miDelete2.Image = CType(resources.GetObject("miDelete2.Image"), System.Drawing.Image)
        Me.miDelete2.Name = "miDelete2"
        Me.miDelete2.Size = New System.Drawing.Size(317, 22)
        Me.miDelete2.Text = "Delete"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(314, 6)
        '
        'miTextProps1
        '
        Me.miTextProps1.Image = CType(resources.GetObject("miTextProps1.Image"), System.Drawing.Image)
        Me.miTextProps1.Name = "miTextProps1"
        Me.miTextProps1.Size = New System.Drawing.Size(317, 22)
        Me.miTextProps1.Text = "Text Properties..."
        '
        'miDimLineProps
        '
        Me.miDimLineProps.Image = CType(resources.GetObject("miDimLineProps.Image"), System.Drawing.Image)
        Me.miDimLineProps.Name = "miDimLineProps"
        Me.miDimLineProps.Size = New System.Drawing.Size(317, 22)
        Me.miDimLineProps.Text = "Dimension Line and Callout Properties..."
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(314, 6)
        '
        'miTxtAlign
        '
        Me.miTxtAlign.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miAlignAlongX, Me.miAlignAlongY, Me.miAlignAlong45, Me.ToolStripSeparator12, Me.miAlignAlongPoint, Me.miAlignAlongLine, Me.ToolStripSeparator13, Me.miAlignAlongHLine, Me.miAlignAlongVLine})
        Me.miTxtAlign.Name = "miTxtAlign"
        Me.miTxtAlign.Size = New System.Drawing.Size(317, 22)
        Me.miTxtAlign.Text = "Align Text"
        '
        'miAlignAlongX
        '
        Me.miAlignAlongX.Name = "miAlignAlongX"
        Me.miAlignAlongX.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongX.Text = "Along X"
        '
        'miAlignAlongY
        '
        Me.miAlignAlongY.Name = "miAlignAlongY"
        Me.miAlignAlongY.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongY.Text = "Along Y"
        '
        'miAlignAlong45
        '
        Me.miAlignAlong45.Name = "miAlignAlong45"
        Me.miAlignAlong45.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlong45.Text = "Along 45 Deg"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(218, 6)
        '
        'miAlignAlongPoint
        '
        Me.miAlignAlongPoint.Name = "miAlignAlongPoint"
        Me.miAlignAlongPoint.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongPoint.Text = "Nearest Point"
        '
        'miAlignAlongLine
        '
        Me.miAlignAlongLine.Name = "miAlignAlongLine"
        Me.miAlignAlongLine.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongLine.Text = "Nearest Line"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(218, 6)
        '
        'miAlignAlongHLine
        '
        Me.miAlignAlongHLine.Name = "miAlignAlongHLine"
        Me.miAlignAlongHLine.Size = New System.Drawing.Size(221, 22)
        Me.miAlignAlongHLine.Text = "Nearest Horizontal Line"
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.txtPic)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.picMain)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(997, 428)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(997, 453)
        Me.ToolStripContainer1.TabIndex = 5
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.tbrMain)
        '
        'txtPic
        '
        Me.txtPic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPic.Location = New System.Drawing.Point(259, 187)
        Me.txtPic.Name = "txtPic"
        Me.txtPic.Size = New System.Drawing.Size(70, 20)
        Me.txtPic.TabIndex = 1
        '
        'picMain
        '
        Me.picMain.BackColor = System.Drawing.Color.White
        Me.picMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMain.Location = New System.Drawing.Point(0, 0)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(997, 428)
        Me.picMain.TabIndex = 0
        Me.picMain.TabStop = False
        '
        'tbrMain
        '
        Me.tbrMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miPrint, Me.ToolStripSeparator18, Me.miUndo, Me.ToolStripSeparator1, Me.miCut, Me.miCopy, Me.miPaste, Me.miDelete, Me.ToolStripSeparator2, Me.miRefresh, Me.ToolStripSeparator17, Me.miZoomWindow, Me.miZoomAll, Me.miZomPrevious, Me.miZoomIn, Me.miZoomOut, Me.ToolStripSeparator3, Me.miPan, Me.ToolStripSeparator9, Me.miSelectByPointer, Me.ToolStripSeparator10, Me.miAddText, Me.miAddTextPointer, Me.ToolStripSeparator16, Me.miAddDim3Pt, Me.miMeasure, Me.ToolStripSeparator4, miBringForward, Me.miBringToFront, Me.miSendBackward, Me.miSendToBack, Me.miViewInFront, Me.ToolStripSeparator7, Me.miTextProps, Me.miDimLineProps1, Me.ToolStripSeparator15, Me.miShowGrid, Me.miSnapGrid, Me.miSnapIntersection, Me.miSnapLines, Me.miSnapMidPt, Me.miPoints, Me.ToolStripSeparator5, Me.miCancel, Me.ToolStripSeparator6, Me.miOK})
        Me.tbrMain.Location = New System.Drawing.Point(3, 0)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(904, 25)
        Me.tbrMain.TabIndex = 3
        Me.tbrMain.Text = "ToolStrip1"
        '
        'miPrint
        '
        Me.miPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miPrint.Image = CType(resources.GetObject("miPrint.Image"), System.Drawing.Image)
        Me.miPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miPrint.Name = "miPrint"
        Me.miPrint.Size = New System.Drawing.Size(23, 22)
        Me.miPrint.Text = "Print"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(6, 25)
        '
        'miUndo
        '
        Me.miUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miUndo.Image = CType(resources.GetObject("miUndo.Image"), System.Drawing.Image)
        Me.miUndo.ImageTransparentColor = System.Drawing.Color.White
        Me.miUndo.Name = "miUndo"
        Me.miUndo.Size = New System.Drawing.Size(23, 22)
        Me.miUndo.Text = "Undo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'miCut
        '
        Me.miCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miCut.Image = CType(resources.GetObject("miCut.Image"), System.Drawing.Image)
        Me.miCut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miCut.Name = "miCut"
        Me.miCut.Size = New System.Drawing.Size(23, 22)
        Me.miCut.Text = "Cut"
        '
        'miCopy
        '
        Me.miCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miCopy.Image = CType(resources.GetObject("miCopy.Image"), System.Drawing.Image)
        Me.miCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miCopy.Name = "miCopy"
        Me.miCopy.Size = New System.Drawing.Size(23, 22)
        Me.miCopy.Text = "Copy"
        '
        'miPaste
        '
        Me.miPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miPaste.Image = CType(resources.GetObject("miPaste.Image"), System.Drawing.Image)
        Me.miPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miPaste.Name = "miPaste"
        Me.miPaste.Size = New System.Drawing.Size(23, 22)
        Me.miPaste.Text = "Paste"
        '
        'miDelete
        '
        Me.miDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miDelete.Image = CType(resources.GetObject("miDelete.Image"), System.Drawing.Image)
        Me.miDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miDelete.Name = "miDelete"
        Me.miDelete.Size = New System.Drawing.Size(23, 22)
        Me.miDelete.Text = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'miRefresh
        '
        Me.miRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miRefresh.Image = CType(resources.GetObject("miRefresh.Image"), System.Drawing.Image)
        Me.miRefresh.ImageTransparentColor = System.Drawing.Color.White
        Me.miRefresh.Name = "miRefresh"
        Me.miRefresh.Size = New System.Drawing.Size(23, 22)
        Me.miRefresh.Text = "Refresh"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 25)
        '
        'miZoomWindow
        '
        Me.miZoomWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomWindow.Image = CType(resources.GetObject("miZoomWindow.Image"), System.Drawing.Image)
        Me.miZoomWindow.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomWindow.Name = "miZoomWindow"
        Me.miZoomWindow.Size = New System.Drawing.Size(23, 22)
        Me.miZoomWindow.Text = "Zoom Window"
        '
        'miZoomAll
        '
        Me.miZoomAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZoomAll.Image = CType(resources.GetObject("miZoomAll.Image"), System.Drawing.Image)
        Me.miZoomAll.ImageTransparentColor = System.Drawing.Color.White
        Me.miZoomAll.Name = "miZoomAll"
        Me.miZoomAll.Size = New System.Drawing.Size(23, 22)
        Me.miZoomAll.Text = "Zoom All"
        '
        'miZomPrevious
        '
        Me.miZomPrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miZomPrevious.Image = CType(resources.GetObject("miZomPrevious.Image"), System.Drawing.Image)
        Me.miZomPrevious.ImageTransparentColor = System.Drawing.Color.White
        Me.miZomPrevious.Name = "miZomPrevious"
        Me.miZomPrevious.Size = New System.Drawing.Size(23, 22)
        Me.miZomPrevious.Text = "Zoom Previous"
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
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
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'miSelectByPointer
        '
        Me.miSelectByPointer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSelectByPointer.Image = CType(resources.GetObject("miSelectByPointer.Image"), System.Drawing.Image)
        Me.miSelectByPointer.ImageTransparentColor = System.Drawing.Color.White
        Me.miSelectByPointer.Name = "miSelectByPointer"
        Me.miSelectByPointer.Size = New System.Drawing.Size(23, 22)
        Me.miSelectByPointer.Text = "Selection Mode"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'miAddText
        '
        Me.miAddText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miAddText.Image = CType(resources.GetObject("miAddText.Image"), System.Drawing.Image)
        Me.miAddText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miAddText.Name = "miAddText"
        Me.miAddText.Size = New System.Drawing.Size(23, 22)
        Me.miAddText.Text = "Add Text at Click Point"
        '
        'miAddTextPointer
        '
        Me.miAddTextPointer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miAddTextPointer.Image = CType(resources.GetObject("miAddTextPointer.Image"), System.Drawing.Image)
        Me.miAddTextPointer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miAddTextPointer.Name = "miAddTextPointer"
        Me.miAddTextPointer.Size = New System.Drawing.Size(23, 22)
        Me.miAddTextPointer.Text = "Add Text Pointer"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'miAddDim3Pt
        '
        Me.miAddDim3Pt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miAddDim3Pt.Image = CType(resources.GetObject("miAddDim3Pt.Image"), System.Drawing.Image)
        Me.miAddDim3Pt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miAddDim3Pt.Name = "miAddDim3Pt"
        Me.miAddDim3Pt.Size = New System.Drawing.Size(23, 22)
        Me.miAddDim3Pt.Text = "Add Dimension Line By Three Points"
        '
        'miMeasure
        '
        Me.miMeasure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miMeasure.Image = CType(resources.GetObject("miMeasure.Image"), System.Drawing.Image)
        Me.miMeasure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miMeasure.Name = "miMeasure"
        Me.miMeasure.Size = New System.Drawing.Size(23, 22)
        Me.miMeasure.Text = "Measure Length"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'miBringToFront
        '
        Me.miBringToFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miBringToFront.Image = CType(resources.GetObject("miBringToFront.Image"), System.Drawing.Image)
        Me.miBringToFront.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miBringToFront.Name = "miBringToFront"
        Me.miBringToFront.Size = New System.Drawing.Size(23, 22)
        Me.miBringToFront.Text = "Bring to Front"
        '
        'miSendBackward
        '
        Me.miSendBackward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSendBackward.Image = CType(resources.GetObject("miSendBackward.Image"), System.Drawing.Image)
        Me.miSendBackward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSendBackward.Name = "miSendBackward"
        Me.miSendBackward.Size = New System.Drawing.Size(23, 22)
        Me.miSendBackward.Text = "Send Backwards"
        '
        'miSendToBack
        '
        Me.miSendToBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSendToBack.Image = CType(resources.GetObject("miSendToBack.Image"), System.Drawing.Image)
        Me.miSendToBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSendToBack.Name = "miSendToBack"
        Me.miSendToBack.Size = New System.Drawing.Size(23, 22)
        Me.miSendToBack.Text = "Send to Back"
        '
        'miViewInFront
        '
        Me.miViewInFront.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miViewInFront.Image = CType(resources.GetObject("miViewInFront.Image"), System.Drawing.Image)
        Me.miViewInFront.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miViewInFront.Name = "miViewInFront"
        Me.miViewInFront.Size = New System.Drawing.Size(23, 22)
        Me.miViewInFront.Text = "Draw View First"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'miTextProps
        '
        Me.miTextProps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miTextProps.Image = CType(resources.GetObject("miTextProps.Image"), System.Drawing.Image)
        Me.miTextProps.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miTextProps.Name = "miTextProps"
        Me.miTextProps.Size = New System.Drawing.Size(23, 22)
        Me.miTextProps.Text = "Text Properties"
        '
        'miDimLineProps1
        '
        Me.miDimLineProps1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miDimLineProps1.Image = CType(resources.GetObject("miDimLineProps1.Image"), System.Drawing.Image)
        Me.miDimLineProps1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miDimLineProps1.Name = "miDimLineProps1"
        Me.miDimLineProps1.Size = New System.Drawing.Size(23, 22)
        Me.miDimLineProps1.Text = "Line and Arrow Properties"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'miShowGrid
        '
        Me.miShowGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miShowGrid.Image = CType(resources.GetObject("miShowGrid.Image"), System.Drawing.Image)
        Me.miShowGrid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miShowGrid.Name = "miShowGrid"
        Me.miShowGrid.Size = New System.Drawing.Size(23, 22)
        Me.miShowGrid.Text = "Show Grid"
        '
        'miSnapGrid
        '
        Me.miSnapGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSnapGrid.Image = CType(resources.GetObject("miSnapGrid.Image"), System.Drawing.Image)
        Me.miSnapGrid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSnapGrid.Name = "miSnapGrid"
        Me.miSnapGrid.Size = New System.Drawing.Size(23, 22)
        Me.miSnapGrid.Text = "Snap to Grid"
        '
        'miSnapIntersection
        '
        Me.miSnapIntersection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSnapIntersection.Image = CType(resources.GetObject("miSnapIntersection.Image"), System.Drawing.Image)
        Me.miSnapIntersection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSnapIntersection.Name = "miSnapIntersection"
        Me.miSnapIntersection.Size = New System.Drawing.Size(23, 22)
        Me.miSnapIntersection.Text = "Snap to Intersection Points"
        '
        'miSnapLines
        '
        Me.miSnapLines.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSnapLines.Image = CType(resources.GetObject("miSnapLines.Image"), System.Drawing.Image)
        Me.miSnapLines.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSnapLines.Name = "miSnapLines"
        Me.miSnapLines.Size = New System.Drawing.Size(23, 22)
        Me.miSnapLines.Text = "Snap to Lines/Edges"
        '
        'miSnapMidPt
        '
        Me.miSnapMidPt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miSnapMidPt.Image = CType(resources.GetObject("miSnapMidPt.Image"), System.Drawing.Image)
        Me.miSnapMidPt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miSnapMidPt.Name = "miSnapMidPt"
        Me.miSnapMidPt.Size = New System.Drawing.Size(23, 22)
        Me.miSnapMidPt.Text = "Snap to Line Mid Points"
        '
        'miPoints
        '
        Me.miPoints.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.miPoints.Image = CType(resources.GetObject("miPoints.Image"), System.Drawing.Image)
        Me.miPoints.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miPoints.Name = "miPoints"
        Me.miPoints.Size = New System.Drawing.Size(23, 22)
        Me.miPoints.Text = "Snap to Points"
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
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'miOK
        '
        Me.miOK.Image = CType(resources.GetObject("miOK.Image"), System.Drawing.Image)
        Me.miOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.miOK.Name = "miOK"
        Me.miOK.Size = New System.Drawing.Size(44, 22)
        Me.miOK.Text = "OK"
        '
        'mnuNoItem
        '
        Me.mnuNoItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miPaste1})
        Me.mnuNoItem.Name = "mnuNoItem"
        Me.mnuNoItem.Size = New System.Drawing.Size(121, 26)
        '
        'miPaste1
        '
        Me.miPaste1.Name = "miPaste1"
        Me.miPaste1.Size = New System.Drawing.Size(120, 22)
        Me.miPaste1.Text = "Paste"
        '
        'mnuManyItems
        '
        Me.mnuManyItems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCut3, Me.miCopy3, Me.miPaste5, Me.miDelete3, Me.ToolStripSeparator11, Me.miTextProps3, Me.miDimLineProps3})
        Me.mnuManyItems.Name = "mnuManyItems"
        Me.mnuManyItems.Size = New System.Drawing.Size(251, 142)
        '
        'miCut3
        '
        Me.miCut3.Name = "miCut3"
        Me.miCut3.Size = New System.Drawing.Size(250, 22)
        Me.miCut3.Text = "Cut"
        '
        'miCopy3
        '
        Me.miCopy3.Name = "miCopy3"
        Me.miCopy3.Size = New System.Drawing.Size(250, 22)
        Me.miCopy3.Text = "Copy"
        '
        'miPaste5
        '
        Me.miPaste5.Name = "miPaste5"
        Me.miPaste5.Size = New System.Drawing.Size(250, 22)
        Me.miPaste5.Text = "Paste"
        '
        'miDelete3
        '
        Me.miDelete3.Name = "miDelete3"
        Me.miDelete3.Size = New System.Drawing.Size(250, 22)
        Me.miDelete3.Text = "Delete"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(247, 6)
        '
        'miTextProps3
        '
        Me.miTextProps3.Name = "miTextProps3"
        Me.miTextProps3.Size = New System.Drawing.Size(250, 22)
        Me.miTextProps3.Text = "Text Properties..."
        '
        'miDimLineProps3
        '
        Me.miDimLineProps3.Name = "miDimLineProps3"
        Me.miDimLineProps3.Size = New System.Drawing.Size(250, 22)
        Me.miDimLineProps3.Text = "Line and Arrow Properties..."
        '
        'fCDEditorText
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(997, 475)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.stbMain)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDEditorText"
        Me.ShowInTaskbar = False
        Me.Text = "Text Editing"
        Me.mnuOneTextDim.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.mnuNoItem.ResumeLayout(False)
        Me.mnuManyItems.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents stbMain As System.Windows.Forms.StatusStrip
    Friend WithEvents mnuOneTextDim As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miCut2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCopy2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDelete2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miTextProps1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDimLineProps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tbrMain As System.Windows.Forms.ToolStrip
    Friend WithEvents miUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents miCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents miCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents miPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents miDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomWindow As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZomPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents miZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSelectByPointer As System.Windows.Forms.ToolStripButton
    Friend WithEvents miAddText As System.Windows.Forms.ToolStripButton
    Friend WithEvents miAddTextPointer As System.Windows.Forms.ToolStripButton
    Friend WithEvents miMeasure As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miBringToFront As System.Windows.Forms.ToolStripButton
    Friend WithEvents miViewInFront As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miTextProps As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSnapIntersection As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSnapLines As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSnapMidPt As System.Windows.Forms.ToolStripButton
    Friend WithEvents miPoints As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNoItem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miPaste1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManyItems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miCut3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCopy3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDelete3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miTextProps3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDimLineProps3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miTxtAlign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miAlignAlongX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miAlignAlongY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miAlignAlongLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miAlignAlongHLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miAlignAlongVLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miAlignAlong45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miAlignAlongPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miSendBackward As System.Windows.Forms.ToolStripButton
    Friend WithEvents miSendToBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents miDimLineProps1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miAddDim3Pt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miShowGrid As System.Windows.Forms.ToolStripButton
    Private WithEvents miSnapGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtPic As System.Windows.Forms.TextBox
    Friend WithEvents miPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
    Friend WithEvents miPaste4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPaste5 As System.Windows.Forms.ToolStripMenuItem
End Class
