''' <summary>
''' Dialog for editing the cutting line and view window of a section view, showing lengths in the
''' current work units and storing them in internal units. The caller sets BaseView, and optionally
''' IsForBeam, before the form loads. Load rearranges the layout for beam mode and fills the boxes
''' from the view. OK converts the text back, applies minimum sizes and writes the line and bounds
''' to the view, while Cancel leaves the view as it was. UserResponse tells the caller which button
''' closed the form, and stays Ignore if the form is closed any other way.
''' </summary>
Public Class fCDSectionLineProps

    Private myView As cDetBaseView
    Private myIsForBeam As Boolean = False
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Public Property BaseView() As cDetBaseView
        Get
            BaseView = myView
        End Get
        Set(ByVal Value As cDetBaseView)
            myView = Value
        End Set
    End Property
    Public Property IsForBeam() As Boolean
        Get
            IsForBeam = myIsForBeam
        End Get
        Set(ByVal value As Boolean)
            myIsForBeam = value
        End Set
    End Property
    Private Sub fCDSectionLineProps_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In beam mode only a distance and the limits are edited, so the unused boxes and labels
        ' are hidden and the group, buttons and form are resized to close the gap.
        If myIsForBeam Then
            lblX1.Text = "Distance"
            lblY1.Text = "Left Limit"
            lblX2.Text = "Right Limit"
            lblY1.Visible = False
            txtY1.Visible = False
            lblBox2.Visible = False
            lblU2.Visible = False
            lblX2.Visible = False
            txtX2.Visible = False
            lblBox3.Visible = False
            lblU3.Visible = False
            lblY2.Visible = False
            txtY2.Visible = False
            txtY2.CausesValidation = False
            lblBox4.Visible = False
            lblU4.Visible = False
            Me.grpCord.Height = 57
            Me.grpWindow.Top = 150
            Me.cmdCancel.Top = 288
            Me.cmdOK.Top = 288
            Me.GroupBox1.Height = 329
            Me.Height = 379
        End If
        cApp.ConfromFormToZENLELIXStandards(Me)
        Call Me.InitializeDisplay()
    End Sub
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property
    Private Sub InitializeDisplay()
        Dim bndWin As sBounds3D
        ' One length unit label is shared by every unit label on the form.
        Dim sLen As String = cApp.WorkUnits.UnitLabel(DataTypes.Length, False)
        Me.txtCap.Text = myView.Caption
        ' In beam mode txtX2 holds the second point's Y, because the beam line keeps both points
        ' at the same X (see UpdateObject).
        If myIsForBeam Then
            Me.txtX1.Text = FormatCord(myView.ViewLine.Pt1.X)
            Me.txtY1.Text = FormatCord(myView.ViewLine.Pt1.Y)
            Me.txtX2.Text = FormatCord(myView.ViewLine.Pt2.Y)
        Else
            Me.txtX1.Text = FormatCord(myView.ViewLine.Pt1.X)
            Me.txtY1.Text = FormatCord(myView.ViewLine.Pt1.Y)
            Me.txtX2.Text = FormatCord(myView.ViewLine.Pt2.X)
            Me.txtY2.Text = FormatCord(myView.ViewLine.Pt2.Y)
        End If
        bndWin = myView.ViewBounds
        Me.txtVDepth.Text = FormatCord(bndWin.MaxZ)
        Me.txtVHTop.Text = FormatCord(bndWin.MaxY)
        Me.txtVHBot.Text = FormatCord(bndWin.MinY)

        Me.lblU1.Text = sLen
        Me.lblU2.Text = sLen
        Me.lblU3.Text = sLen
        Me.lblU4.Text = sLen
        Me.lblU5.Text = sLen
        Me.lblU6.Text = sLen
        Me.lblU7.Text = sLen
    End Sub
    Private Function FormatCord(ByVal inVal As Double) As String
        Dim nCnv As Double = cApp.WorkUnits.GetnCurrentConversionFactor(DataTypes.Length)
        ' Converts an internal length to display units and rounds it to two decimals. For example,
        ' 3 with a factor of 1 gives "3.0", and 1.005 with a factor of 10 gives "10.05".
        FormatCord = Format(Math.Round(inVal * nCnv, 2), "####0.0#")
    End Function
    Private Sub UpdateObject()
        Dim lin As sLine3D
        Dim bndWin As sBounds3D
        lin = myView.ViewLine
        If myIsForBeam Then
            lin.Pt1.X = GetCord(Me.txtX1.Text)
            lin.Pt1.Y = GetCord(Me.txtY1.Text)
            ' Pt2.X reuses txtX1 so the beam line stays perpendicular at the entered distance.
            lin.Pt2.X = GetCord(Me.txtX1.Text)
            lin.Pt2.Y = GetCord(Me.txtX2.Text)
        Else
            lin.Pt1.X = GetCord(Me.txtX1.Text)
            lin.Pt1.Y = GetCord(Me.txtY1.Text)
            lin.Pt2.X = GetCord(Me.txtX2.Text)
            lin.Pt2.Y = GetCord(Me.txtY2.Text)
        End If
        bndWin = myView.ViewBounds
        bndWin.MaxZ = GetCord(Me.txtVDepth.Text)
        bndWin.MaxY = GetCord(Me.txtVHTop.Text)
        bndWin.MinY = GetCord(Me.txtVHBot.Text)
        ' Enforces a minimum line length of 24 internal units by moving Pt2 along X. For example,
        ' Pt1 (0,0) and Pt2 (0,10) give a length of 10, so Pt2 becomes (24,10).
        If lin.Length() < 24 Then lin.Pt2.X = lin.Pt1.X + 24
        ' Depth is never less than 24.
        bndWin.MaxZ = Math.Max(24, bndWin.MaxZ)
        ' Keeps at least 12 units of window height. For example, MaxY 50 and MinY 45 give 57 > 50,
        ' so MinY becomes 38.
        If bndWin.MinY + 12 > bndWin.MaxY Then bndWin.MinY = (bndWin.MaxY - 12)
        ' The edited bounds and line are handed to the view only here, after all limits are
        ' applied.
        myView.ViewBounds = bndWin
        myView.ViewLine = lin
    End Sub
    Private Function GetCord(ByVal inVal As String) As Double
        Dim nCnv As Double = cApp.WorkUnits.GetnCurrentConversionFactor(DataTypes.Length)
        ' Inverse of FormatCord: display value divided by the factor, so 25.4 with a factor of
        ' 2.54 gives 10.
        GetCord = CDbl(inVal) / nCnv
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The view is updated before the response is set, so the caller sees OK only with the new
        ' values in place.
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub Cords_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtX1.Validated, txtX2.Validated, txtY1.Validated, txtY2.Validated, txtVHBot.Validated, txtVDepth.Validated, txtVHTop.Validated
        Dim ctrl As Control
        ctrl = CType(sender, Control)
        ' Clears any earlier error mark once the box passes validation.
        Me.ErrorProvider1.SetError(ctrl, "")
    End Sub
    Private Sub Cords_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtX1.Validating, txtX2.Validating, txtY1.Validating, txtY2.Validating, txtVDepth.Validating, txtVHBot.Validating, txtVHTop.Validating
        ' Accepts numbers between -10,000,000 and 10,000,000 in display units.
        ValidateNumberTextBox(sender, e, -10000000.0R, 10000000.0R)
    End Sub
    Private Sub ValidateNumberTextBox(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, _
                           ByVal inMinVal As Double, ByVal inMaxVal As Double)
        Dim errString As String = ""
        Dim myCtrlX As Control
        myCtrlX = CType(sender, Control)
        If Not cApp.ValidateTextBox(myCtrlX, DataTypes.GenNumber, inMinVal, inMaxVal, errString) Then
            ' Cancelling the event keeps focus in the invalid box until it is corrected.
            e.Cancel = True
            Me.ErrorProvider1.SetError(myCtrlX, errString)
        End If
    End Sub


End Class
