<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDGenDataGridEditor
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
        Me.flxMain = New CSINAControls.CSIGridEditor()
        Me.TopABDockingPanel = New System.Windows.Forms.Panel()
        Me.BottomABDockingPanel = New System.Windows.Forms.Panel()
        Me.LeftABDockingPanel = New System.Windows.Forms.Panel()
        Me.RightABDockingPanel = New System.Windows.Forms.Panel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.flxMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'flxMain
        '
        Me.flxMain.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.flxMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flxMain.BackgroundColor = System.Drawing.SystemColors.Window
        Me.flxMain.Col = 0
        Me.flxMain.ComboList = Nothing
        Me.flxMain.ExtendLastColumn = False
        Me.flxMain.GridColor = System.Drawing.SystemColors.Control
        Me.flxMain.Location = New System.Drawing.Point(4, 26)
        Me.flxMain.Name = "flxMain"
        Me.flxMain.Row = 0
        Me.flxMain.RowTemplate.Height = 24
        Me.flxMain.Size = New System.Drawing.Size(558, 281)
        Me.flxMain.TabIndex = 0
        '
        'TopABDockingPanel
        '
        Me.TopABDockingPanel.ForeColor = System.Drawing.Color.DarkBlue
        Me.TopABDockingPanel.Location = New System.Drawing.Point(0, 26)
        Me.TopABDockingPanel.Name = "TopABDockingPanel"
        Me.TopABDockingPanel.Size = New System.Drawing.Size(574, 0)
        Me.TopABDockingPanel.TabIndex = 1
        Me.TopABDockingPanel.Text = "TopABDockingPanel"
        '
        'BottomABDockingPanel
        '
        Me.BottomABDockingPanel.ForeColor = System.Drawing.Color.DarkBlue
        Me.BottomABDockingPanel.Location = New System.Drawing.Point(0, 310)
        Me.BottomABDockingPanel.Name = "BottomABDockingPanel"
        Me.BottomABDockingPanel.Size = New System.Drawing.Size(574, 0)
        Me.BottomABDockingPanel.TabIndex = 2
        Me.BottomABDockingPanel.Text = "BottomABDockingPanel"
        '
        'LeftABDockingPanel
        '
        Me.LeftABDockingPanel.ForeColor = System.Drawing.Color.DarkBlue
        Me.LeftABDockingPanel.Location = New System.Drawing.Point(0, 26)
        Me.LeftABDockingPanel.Name = "LeftABDockingPanel"
        Me.LeftABDockingPanel.Size = New System.Drawing.Size(0, 284)
        Me.LeftABDockingPanel.TabIndex = 3
        Me.LeftABDockingPanel.Text = "LeftABDockingPanel"
        '
        'RightABDockingPanel
        '
        Me.RightABDockingPanel.ForeColor = System.Drawing.Color.DarkBlue
        Me.RightABDockingPanel.Location = New System.Drawing.Point(574, 26)
        Me.RightABDockingPanel.Name = "RightABDockingPanel"
        Me.RightABDockingPanel.Size = New System.Drawing.Size(0, 284)
        Me.RightABDockingPanel.TabIndex = 4
        Me.RightABDockingPanel.Text = "RightABDockingPanel"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(292, 319)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(62, 22)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(212, 319)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 22)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(568, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.SaveAsToolStripMenuItem.Text = "Export..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(134, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'fCDGenDataGridEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(568, 353)
        Me.Controls.Add(Me.flxMain)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TopABDockingPanel)
        Me.Controls.Add(Me.BottomABDockingPanel)
        Me.Controls.Add(Me.LeftABDockingPanel)
        Me.Controls.Add(Me.RightABDockingPanel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDGenDataGridEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDataGridEditor"
        CType(Me.flxMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flxMain As CSINAControls.CSIGridEditor
    Friend WithEvents TopABDockingPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomABDockingPanel As System.Windows.Forms.Panel
    Friend WithEvents LeftABDockingPanel As System.Windows.Forms.Panel
    Friend WithEvents RightABDockingPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
