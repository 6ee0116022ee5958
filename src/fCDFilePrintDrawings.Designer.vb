<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCDFilePrintDrawings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCDFilePrintDrawings))
        Me.lblStatus = New System.Windows.Forms.Label
        Me.fraMain = New System.Windows.Forms.GroupBox
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnStartPrinting = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.lblDrgH = New System.Windows.Forms.Label
        Me.lblDrgW = New System.Windows.Forms.Label
        Me.fraOrientation = New System.Windows.Forms.GroupBox
        Me.picLandscape = New System.Windows.Forms.PictureBox
        Me.picPortrait = New System.Windows.Forms.PictureBox
        Me.optLandscape = New System.Windows.Forms.RadioButton
        Me.optPortrait = New System.Windows.Forms.RadioButton
        Me.fraPaper = New System.Windows.Forms.GroupBox
        Me.cboPaperSource = New System.Windows.Forms.ComboBox
        Me.cboPaperSize = New System.Windows.Forms.ComboBox
        Me._lb_5 = New System.Windows.Forms.Label
        Me._lb_6 = New System.Windows.Forms.Label
        Me.fraDrawings = New System.Windows.Forms.GroupBox
        Me.btnSelect = New System.Windows.Forms.Button
        Me.optSelected = New System.Windows.Forms.RadioButton
        Me.optAll = New System.Windows.Forms.RadioButton
        Me.optCurrent = New System.Windows.Forms.RadioButton
        Me.fraPrinter = New System.Windows.Forms.GroupBox
        Me.cboPrinter = New System.Windows.Forms.ComboBox
        Me._lb_0 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.prgMain = New System.Windows.Forms.ProgressBar
        Me.hlpMain = New System.Windows.Forms.HelpProvider
        Me.fraMain.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.fraOrientation.SuspendLayout()
        CType(Me.picLandscape, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPortrait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPaper.SuspendLayout()
        Me.fraDrawings.SuspendLayout()
        Me.fraPrinter.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(10, 354)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(230, 20)
        Me.lblStatus.TabIndex = 0
        '
        'fraMain
        '
        Me.fraMain.Controls.Add(Me.btnDone)
        Me.fraMain.Controls.Add(Me.btnCancel)
        Me.fraMain.Controls.Add(Me.btnStartPrinting)
        Me.fraMain.Controls.Add(Me.Frame4)
        Me.fraMain.Controls.Add(Me.fraOrientation)
        Me.fraMain.Controls.Add(Me.fraPaper)
        Me.fraMain.Controls.Add(Me.fraDrawings)
        Me.fraMain.Controls.Add(Me.fraPrinter)
        Me.fraMain.ForeColor = System.Drawing.Color.DarkBlue
        Me.fraMain.Location = New System.Drawing.Point(10, 6)
        Me.fraMain.Name = "fraMain"
        Me.fraMain.Size = New System.Drawing.Size(502, 336)
        Me.fraMain.TabIndex = 1
        Me.fraMain.TabStop = False
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDone.Location = New System.Drawing.Point(416, 296)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(72, 22)
        Me.btnDone.TabIndex = 15
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(124, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 22)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel Printing"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnStartPrinting
        '
        Me.btnStartPrinting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnStartPrinting.Location = New System.Drawing.Point(12, 296)
        Me.btnStartPrinting.Name = "btnStartPrinting"
        Me.btnStartPrinting.Size = New System.Drawing.Size(100, 22)
        Me.btnStartPrinting.TabIndex = 13
        Me.btnStartPrinting.Text = "Start Printing"
        Me.btnStartPrinting.UseVisualStyleBackColor = True
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.lblDrgH)
        Me.Frame4.Controls.Add(Me.lblDrgW)
        Me.Frame4.ForeColor = System.Drawing.Color.DarkBlue
        Me.Frame4.Location = New System.Drawing.Point(320, 176)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(168, 100)
        Me.Frame4.TabIndex = 3
        Me.Frame4.TabStop = False
        Me.Frame4.Text = " Current Drawing Size "
        '
        'lblDrgH
        '
        Me.lblDrgH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrgH.Location = New System.Drawing.Point(12, 52)
        Me.lblDrgH.Name = "lblDrgH"
        Me.lblDrgH.Size = New System.Drawing.Size(128, 21)
        Me.lblDrgH.TabIndex = 0
        '
        'lblDrgW
        '
        Me.lblDrgW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrgW.Location = New System.Drawing.Point(12, 28)
        Me.lblDrgW.Name = "lblDrgW"
        Me.lblDrgW.Size = New System.Drawing.Size(128, 21)
        Me.lblDrgW.TabIndex = 1
        '
        'fraOrientation
        '
        Me.fraOrientation.Controls.Add(Me.picLandscape)
        Me.fraOrientation.Controls.Add(Me.picPortrait)
        Me.fraOrientation.Controls.Add(Me.optLandscape)
        Me.fraOrientation.Controls.Add(Me.optPortrait)
        Me.fraOrientation.ForeColor = System.Drawing.Color.DarkBlue
        Me.fraOrientation.Location = New System.Drawing.Point(320, 82)
        Me.fraOrientation.Name = "fraOrientation"
        Me.fraOrientation.Size = New System.Drawing.Size(168, 82)
        Me.fraOrientation.TabIndex = 6
        Me.fraOrientation.TabStop = False
        Me.fraOrientation.Text = " Paper Orientation "
        '
        'picLandscape
        '
        Me.picLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.picLandscape.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLandscape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLandscape.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picLandscape.Image = CType(resources.GetObject("picLandscape.Image"), System.Drawing.Image)
        Me.picLandscape.Location = New System.Drawing.Point(15, 28)
        Me.picLandscape.Name = "picLandscape"
        Me.picLandscape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLandscape.Size = New System.Drawing.Size(39, 33)
        Me.picLandscape.TabIndex = 26
        Me.picLandscape.TabStop = False
        Me.picLandscape.Visible = False
        '
        'picPortrait
        '
        Me.picPortrait.BackColor = System.Drawing.SystemColors.Control
        Me.picPortrait.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPortrait.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPortrait.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPortrait.Image = CType(resources.GetObject("picPortrait.Image"), System.Drawing.Image)
        Me.picPortrait.Location = New System.Drawing.Point(15, 28)
        Me.picPortrait.Name = "picPortrait"
        Me.picPortrait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPortrait.Size = New System.Drawing.Size(31, 37)
        Me.picPortrait.TabIndex = 25
        Me.picPortrait.TabStop = False
        '
        'optLandscape
        '
        Me.optLandscape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLandscape.Location = New System.Drawing.Point(64, 48)
        Me.optLandscape.Name = "optLandscape"
        Me.optLandscape.Size = New System.Drawing.Size(98, 20)
        Me.optLandscape.TabIndex = 8
        Me.optLandscape.Text = " Landscape"
        '
        'optPortrait
        '
        Me.optPortrait.Checked = True
        Me.optPortrait.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPortrait.Location = New System.Drawing.Point(64, 24)
        Me.optPortrait.Name = "optPortrait"
        Me.optPortrait.Size = New System.Drawing.Size(98, 20)
        Me.optPortrait.TabIndex = 7
        Me.optPortrait.TabStop = True
        Me.optPortrait.Text = " Portrait"
        '
        'fraPaper
        '
        Me.fraPaper.Controls.Add(Me.cboPaperSource)
        Me.fraPaper.Controls.Add(Me.cboPaperSize)
        Me.fraPaper.Controls.Add(Me._lb_5)
        Me.fraPaper.Controls.Add(Me._lb_6)
        Me.fraPaper.ForeColor = System.Drawing.Color.DarkBlue
        Me.fraPaper.Location = New System.Drawing.Point(12, 82)
        Me.fraPaper.Name = "fraPaper"
        Me.fraPaper.Size = New System.Drawing.Size(297, 84)
        Me.fraPaper.TabIndex = 2
        Me.fraPaper.TabStop = False
        Me.fraPaper.Text = " Paper Size "
        '
        'cboPaperSource
        '
        Me.cboPaperSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaperSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboPaperSource.Location = New System.Drawing.Point(87, 48)
        Me.cboPaperSource.Name = "cboPaperSource"
        Me.cboPaperSource.Size = New System.Drawing.Size(193, 21)
        Me.cboPaperSource.TabIndex = 4
        '
        'cboPaperSize
        '
        Me.cboPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaperSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboPaperSize.Location = New System.Drawing.Point(87, 20)
        Me.cboPaperSize.Name = "cboPaperSize"
        Me.cboPaperSize.Size = New System.Drawing.Size(193, 21)
        Me.cboPaperSize.TabIndex = 3
        '
        '_lb_5
        '
        Me._lb_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lb_5.Location = New System.Drawing.Point(16, 24)
        Me._lb_5.Name = "_lb_5"
        Me._lb_5.Size = New System.Drawing.Size(45, 13)
        Me._lb_5.TabIndex = 2
        Me._lb_5.Text = "Size:"
        '
        '_lb_6
        '
        Me._lb_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lb_6.Location = New System.Drawing.Point(16, 52)
        Me._lb_6.Name = "_lb_6"
        Me._lb_6.Size = New System.Drawing.Size(45, 13)
        Me._lb_6.TabIndex = 3
        Me._lb_6.Text = "Source:"
        '
        'fraDrawings
        '
        Me.fraDrawings.Controls.Add(Me.btnSelect)
        Me.fraDrawings.Controls.Add(Me.optSelected)
        Me.fraDrawings.Controls.Add(Me.optAll)
        Me.fraDrawings.Controls.Add(Me.optCurrent)
        Me.fraDrawings.ForeColor = System.Drawing.Color.DarkBlue
        Me.fraDrawings.Location = New System.Drawing.Point(12, 176)
        Me.fraDrawings.Name = "fraDrawings"
        Me.fraDrawings.Size = New System.Drawing.Size(297, 101)
        Me.fraDrawings.TabIndex = 8
        Me.fraDrawings.TabStop = False
        Me.fraDrawings.Text = " Drawings to Print "
        '
        'btnSelect
        '
        Me.btnSelect.Enabled = False
        Me.btnSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSelect.Location = New System.Drawing.Point(208, 68)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(72, 22)
        Me.btnSelect.TabIndex = 12
        Me.btnSelect.Text = "Select..."
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'optSelected
        '
        Me.optSelected.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelected.Location = New System.Drawing.Point(16, 68)
        Me.optSelected.Name = "optSelected"
        Me.optSelected.Size = New System.Drawing.Size(132, 20)
        Me.optSelected.TabIndex = 11
        Me.optSelected.Text = "Selected Drawings"
        '
        'optAll
        '
        Me.optAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAll.Location = New System.Drawing.Point(16, 46)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(132, 20)
        Me.optAll.TabIndex = 10
        Me.optAll.Text = "All Drawings"
        '
        'optCurrent
        '
        Me.optCurrent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCurrent.Location = New System.Drawing.Point(16, 22)
        Me.optCurrent.Name = "optCurrent"
        Me.optCurrent.Size = New System.Drawing.Size(132, 20)
        Me.optCurrent.TabIndex = 9
        Me.optCurrent.Text = "Current Drawing"
        '
        'fraPrinter
        '
        Me.fraPrinter.Controls.Add(Me.cboPrinter)
        Me.fraPrinter.Controls.Add(Me._lb_0)
        Me.fraPrinter.ForeColor = System.Drawing.Color.DarkBlue
        Me.fraPrinter.Location = New System.Drawing.Point(12, 12)
        Me.fraPrinter.Name = "fraPrinter"
        Me.fraPrinter.Size = New System.Drawing.Size(476, 60)
        Me.fraPrinter.TabIndex = 0
        Me.fraPrinter.TabStop = False
        Me.fraPrinter.Text = " Printing Device "
        '
        'cboPrinter
        '
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cboPrinter.Location = New System.Drawing.Point(87, 24)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Size = New System.Drawing.Size(373, 21)
        Me.cboPrinter.TabIndex = 1
        '
        '_lb_0
        '
        Me._lb_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lb_0.Location = New System.Drawing.Point(16, 24)
        Me._lb_0.Name = "_lb_0"
        Me._lb_0.Size = New System.Drawing.Size(48, 13)
        Me._lb_0.TabIndex = 1
        Me._lb_0.Text = "Name:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(12, 351)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 20)
        Me.Label1.TabIndex = 18
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'prgMain
        '
        Me.prgMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.prgMain.Location = New System.Drawing.Point(256, 351)
        Me.prgMain.Name = "prgMain"
        Me.prgMain.Size = New System.Drawing.Size(250, 20)
        Me.prgMain.TabIndex = 17
        Me.prgMain.Visible = False
        '
        'fCDFilePrintDrawings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.btnDone
        Me.ClientSize = New System.Drawing.Size(522, 383)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.prgMain)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.fraMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCDFilePrintDrawings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Drawings"
        Me.fraMain.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.fraOrientation.ResumeLayout(False)
        CType(Me.picLandscape, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPortrait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPaper.ResumeLayout(False)
        Me.fraDrawings.ResumeLayout(False)
        Me.fraPrinter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents fraMain As System.Windows.Forms.GroupBox
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnStartPrinting As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDrgH As System.Windows.Forms.Label
    Friend WithEvents lblDrgW As System.Windows.Forms.Label
    Friend WithEvents fraOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents optLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents optPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents fraPaper As System.Windows.Forms.GroupBox
    Friend WithEvents cboPaperSource As System.Windows.Forms.ComboBox
    Friend WithEvents cboPaperSize As System.Windows.Forms.ComboBox
    Friend WithEvents _lb_5 As System.Windows.Forms.Label
    Friend WithEvents _lb_6 As System.Windows.Forms.Label
    Friend WithEvents fraDrawings As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents optSelected As System.Windows.Forms.RadioButton
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents fraPrinter As System.Windows.Forms.GroupBox
    Friend WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents _lb_0 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents prgMain As System.Windows.Forms.ProgressBar
    Public WithEvents picLandscape As System.Windows.Forms.PictureBox
    Public WithEvents picPortrait As System.Windows.Forms.PictureBox
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
End Class
