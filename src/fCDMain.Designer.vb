<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem("&File")
        Me.miSaveDetailing = New System.Windows.Forms.ToolStripMenuItem("Save Detailing...")
        Me.miSaveSettings = New System.Windows.Forms.ToolStripMenuItem("Save Settings...")
        Me.miSaveProject = New System.Windows.Forms.ToolStripMenuItem("Save Project...")
        Me.miOpenDrawings = New System.Windows.Forms.ToolStripMenuItem("Open Drawings...")
        Me.miReRun = New System.Windows.Forms.ToolStripMenuItem("Re-run and Synchronize Detailing")
        Me.miExport = New System.Windows.Forms.ToolStripMenuItem("Export Drawings...")
        Me.miPrintDrawings = New System.Windows.Forms.ToolStripMenuItem("Print Drawings...")
        Me.miPrintView = New System.Windows.Forms.ToolStripMenuItem("Print View...")
        Me.miExit = New System.Windows.Forms.ToolStripMenuItem("E&xit")
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem("&View")
        Me.miSelect = New System.Windows.Forms.ToolStripMenuItem("Select")
        Me.miZoomWindow = New System.Windows.Forms.ToolStripMenuItem("Zoom Window")
        Me.miZoomAll = New System.Windows.Forms.ToolStripMenuItem("Zoom All")
        Me.miZoomPrevious = New System.Windows.Forms.ToolStripMenuItem("Zoom Previous")
        Me.miZoomIn = New System.Windows.Forms.ToolStripMenuItem("Zoom In")
        Me.miZoomOut = New System.Windows.Forms.ToolStripMenuItem("Zoom Out")
        Me.miPan = New System.Windows.Forms.ToolStripMenuItem("Pan")
        Me.miGraphicsTest = New System.Windows.Forms.ToolStripMenuItem("Graphics Test...")
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem("&Edit")
        Me.miUndo = New System.Windows.Forms.ToolStripMenuItem("&Undo")
        Me.miEditText = New System.Windows.Forms.ToolStripMenuItem("Edit View Text and Dimensions...")
        Me.miViewProps = New System.Windows.Forms.ToolStripMenuItem("View Properties...")
        Me.miAddViews = New System.Windows.Forms.ToolStripMenuItem("Add Views to New Drawings...")
        Me.miRenumber = New System.Windows.Forms.ToolStripMenuItem("Renumber Objects...")
        Me.mnuDetailing = New System.Windows.Forms.ToolStripMenuItem("&Detailing")
        Me.miBeamRebars = New System.Windows.Forms.ToolStripMenuItem("Beam Rebar Editor...")
        Me.miBeamSections = New System.Windows.Forms.ToolStripMenuItem("Beam Section Editor...")
        Me.miSlabRebars = New System.Windows.Forms.ToolStripMenuItem("Slab Rebar Editor...")
        Me.miSlabSections = New System.Windows.Forms.ToolStripMenuItem("Slab Section Editor...")
        Me.mnuPrefs = New System.Windows.Forms.ToolStripMenuItem("&Preferences")
        Me.miSheetSetup = New System.Windows.Forms.ToolStripMenuItem("Sheet Setup...")
        Me.miPrefPages = New System.Windows.Forms.ToolStripMenuItem("Preference Pages...")
        Me.miRebarShapes = New System.Windows.Forms.ToolStripMenuItem("Rebar Shapes...")
        Me.miSlabPrefs = New System.Windows.Forms.ToolStripMenuItem("Slab Preferences...")
        Me.miBeamPrefs = New System.Windows.Forms.ToolStripMenuItem("Beam Preferences...")
        Me.miMatPrefs = New System.Windows.Forms.ToolStripMenuItem("Mat Preferences...")
        Me.miFootingPrefs = New System.Windows.Forms.ToolStripMenuItem("Footing Preferences...")
        Me.miViewOptions = New System.Windows.Forms.ToolStripMenuItem("View Options...")
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.tabTrees = New System.Windows.Forms.TabControl()
        Me.tpDrawings = New System.Windows.Forms.TabPage("Drawings")
        Me.tpLog = New System.Windows.Forms.TabPage("Activity Log")
        Me.tvDrawings = New System.Windows.Forms.TreeView()
        Me.tvLog = New System.Windows.Forms.TreeView()
        Me.picMain = New System.Windows.Forms.PictureBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.sbMain = New System.Windows.Forms.StatusBar()
        Me.sbpStatus = New System.Windows.Forms.StatusBarPanel()
        Me.sbpX = New System.Windows.Forms.StatusBarPanel()
        Me.sbpY = New System.Windows.Forms.StatusBarPanel()
        Me.sbpW = New System.Windows.Forms.StatusBarPanel()
        Me.sbpH = New System.Windows.Forms.StatusBarPanel()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSaveDetailing, Me.miSaveSettings, Me.miSaveProject, Me.miOpenDrawings, Me.miReRun, Me.miExport, Me.miPrintDrawings, Me.miPrintView, Me.miExit})
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSelect, Me.miZoomWindow, Me.miZoomAll, Me.miZoomPrevious, Me.miZoomIn, Me.miZoomOut, Me.miPan, Me.miGraphicsTest})
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miUndo, Me.miEditText, Me.miViewProps, Me.miAddViews, Me.miRenumber})
        Me.miUndo.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z
        Me.mnuDetailing.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miBeamRebars, Me.miBeamSections, Me.miSlabRebars, Me.miSlabSections})
        Me.mnuPrefs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSheetSetup, Me.miPrefPages, Me.miRebarShapes, Me.miSlabPrefs, Me.miBeamPrefs, Me.miMatPrefs, Me.miFootingPrefs, Me.miViewOptions})
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuEdit, Me.mnuDetailing, Me.mnuPrefs})
        Me.mnuMain.Name = "mnuMain"
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.Name = "splMain"
        Me.splMain.Panel1.Controls.Add(Me.tabTrees)
        Me.splMain.Panel2.Controls.Add(Me.picMain)
        Me.splMain.Panel2.Controls.Add(Me.lblMessage)
        Me.splMain.SplitterDistance = 240
        '
        'tabTrees
        '
        Me.tabTrees.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTrees.Controls.Add(Me.tpDrawings)
        Me.tabTrees.Controls.Add(Me.tpLog)
        Me.tpDrawings.Controls.Add(Me.tvDrawings)
        Me.tpLog.Controls.Add(Me.tvLog)
        Me.tvDrawings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvDrawings.Name = "tvDrawings"
        Me.tvLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvLog.Name = "tvLog"
        '
        'picMain
        '
        Me.picMain.BackColor = System.Drawing.Color.White
        Me.picMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMain.Name = "picMain"
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblMessage.Name = "lblMessage"
        '
        'sbMain
        '
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpStatus, Me.sbpX, Me.sbpY, Me.sbpW, Me.sbpH})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Name = "sbMain"
        Me.sbpStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        '
        'fCDMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.splMain)
        Me.Controls.Add(Me.sbMain)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "fCDMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        Me.splMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile, miSaveDetailing, miSaveSettings, miSaveProject, miOpenDrawings, miReRun, miExport, _
        miPrintDrawings, miPrintView, miExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView, miSelect, miZoomWindow, miZoomAll, miZoomPrevious, miZoomIn, miZoomOut, miPan, _
        miGraphicsTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit, miUndo, miEditText, miViewProps, miAddViews, miRenumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDetailing, miBeamRebars, miBeamSections, miSlabRebars, miSlabSections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrefs, miSheetSetup, miPrefPages, miRebarShapes, miSlabPrefs, miBeamPrefs, miMatPrefs, miFootingPrefs, _
        miViewOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents splMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tabTrees As System.Windows.Forms.TabControl
    Friend WithEvents tpDrawings, tpLog As System.Windows.Forms.TabPage
    Friend WithEvents tvDrawings, tvLog As System.Windows.Forms.TreeView
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents sbpStatus, sbpX, sbpY, sbpW, sbpH As System.Windows.Forms.StatusBarPanel
End Class
