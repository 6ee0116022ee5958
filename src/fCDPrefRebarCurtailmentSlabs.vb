' Lets the user view and edit bar curtailment rules for four slab strip types, one strip at a
' time, next to a drawn elevation of an exterior and an interior span. The CurtailRules setter
' takes the master rule set, fills the strip list and copies the selected strip's top and bottom
' bar rules into myRules. Form_Load then builds the text boxes on picMain, and RefreshDisplay
' fills them from myRules. Switching strips first writes the edits back through UpdateObject and
' UpdateRules, then loads the new strip; OK does the same write-back before closing, leaving the
' edited set in CurtailRules and the outcome in UserResponse. Option Compare Text makes every
' string comparison here case-insensitive, including the Select Case tests on unit names and bar
' end text.
Option Compare Text

#Region " Imports "
Imports System.Drawing.Drawing2D
#End Region 'Imports

Public Class fCDPrefRebarCurtailmentSlabs

#Region " Private data members "
    ''' <summary>
    ''' Stays Ignore unless the OK or Cancel handler sets it, so closing the form any other way
    ''' reports Ignore.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True while code is changing controls, so cboStripType's change handler does not save and
    ''' reload rules for a selection the code made itself.
    ''' </summary>
    Private myInternal As Boolean = True

    ''' <summary>
    ''' Picture layout in pixels, with rows going down from myY1 in steps of myYGap: myYBT1 = 40,
    ''' myYBT2 = 110, myYm = 140, myYBB1 = 180, myYBB2 = 240, myYD1 = 290, myYD2 = 315 and myY2 =
    ''' 345. GenerateForm assigns all of these again, with myX1 = 125 instead of 100.
    ''' </summary>
    Private myY1 As Single = 10
    Private myYGap As Single = 30
    Private myYBT1 As Single = myY1 + myYGap
    Private myYBT2 As Single = myYBT1 + myYGap + myYGap + 10
    Private myYm As Single = myYBT2 + myYGap
    Private myYBB1 As Single = myYm + myYGap + 10
    Private myYBB2 As Single = myYBB1 + myYGap + myYGap
    Private myYD1 As Single = myYBB2 + myYGap + 20
    Private myYD2 As Single = myYD1 + 25
    Private myY2 As Single = myYD2 + myYGap
    Private myX1 As Single = 100
    ''' <summary>
    ''' Centre-to-centre span as drawn. myX1 and myX2 are the two support centrelines, and mySupDx
    ''' is the half-width of each support.
    ''' </summary>
    Private mySpanLC As Single = 300
    Private myX2 As Single = myX1 + mySpanLC
    Private mySupDx As Single = 10

    ''' <summary>
    ''' Top and bottom bar rules of the strip now shown; edits land here first and reach myFullRules
    ''' only through UpdateRules.
    ''' </summary>
    Private myRules As sDOBarCurtailRulesBeam 'current BC rules selected
    Private myFullRules As sDOBarCurtailRulesSlabStrip 'master BC Rules (may only show part of these rules)
    ''' <summary>
    ''' Index into cboStripType and the case key for InitializeRules and UpdateRules; the strip
    ''' names added in InitilaizeStripList are in the same 0 to 3 order.
    ''' </summary>
    Private myStripID As Integer = 0 'id of current strip being viewed (0,1,2, or 3)

    ''' <summary>
    ''' Declared WithEvents so that assigning the boxes built in GenerateForm attaches the
    ''' Validating and Validated handlers listed at the end of the class. The first nine boxes edit
    ''' the top bar rows, the next six the first bottom row, and the last two hold lap lengths in
    ''' display units.
    ''' </summary>
    Private WithEvents txtTB1LE As TextBox
    Private WithEvents txtTB1LIL As TextBox
    Private WithEvents txtTB1LIR As TextBox
    Private WithEvents txtTB1PE As TextBox
    Private WithEvents txtTB1PIL As TextBox
    Private WithEvents txtTB1PIR As TextBox
    Private WithEvents txtTB2LE As TextBox
    Private WithEvents txtTB2LIL As TextBox
    Private WithEvents txtTB2LIR As TextBox
    Private WithEvents txtBB1LE As TextBox
    Private WithEvents txtBB1LIL As TextBox
    Private WithEvents txtBB1LIR As TextBox
    Private WithEvents txtBB1PE As TextBox
    Private WithEvents txtBB1PIL As TextBox
    Private WithEvents txtBB1PIR As TextBox
    Private WithEvents txtBB2LE As TextBox
    Private WithEvents txtBB2LI As TextBox

#End Region 'Private data members

#Region " Properties "

    ''' <summary>
    ''' Setting rebuilds the strip list and loads the strip given by myStripID into myRules. Reading
    ''' returns the master set, which holds edits only after UpdateObject has run, on a strip change
    ''' or on OK.
    ''' </summary>
    Public Property CurtailRules() As sDOBarCurtailRulesSlabStrip
        Get
            Return myFullRules
        End Get
        Set(ByVal Value As sDOBarCurtailRulesSlabStrip)
            myFullRules = Value
            InitilaizeStripList()
            InitializeRules()
        End Set
    End Property
#End Region 'Properties

#Region " Event Procedures "

    ''' <summary>
    ''' Multiplier from stored lap lengths to displayed ones, and the label for those boxes.
    ''' GenerateForm sets 25.4 and mm for metric main units, otherwise 1 and in.
    ''' </summary>
    Private myUnitFact As Double = 1.0
    Private myUnitLabel As String = "in"

    ''' <summary>
    ''' GenerateForm must run before RefreshDisplay, because the text boxes RefreshDisplay fills
    ''' exist only after GenerateForm creates them. myInternal stays True throughout, so selection
    ''' changes made during setup don't trigger a save.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        GenerateForm()
        Icon = cApp.AppIcon
        HelpButton = True
        RefreshDisplay()

        mDetHelp.SetSafeHelp(Me, HelpProvider1, 818)
        myInternal = False
    End Sub

#End Region 'Event Procedures

#Region " Public Functions "
    ''' <summary>
    ''' Ignore until OK or Cancel is clicked.
    ''' </summary>
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property
#End Region 'Public Procedues

#Region " Private Functions "
    ''' <summary>
    ''' The item order must match the strip IDs 0 to 3 used by InitializeRules and UpdateRules.
    ''' </summary>
    Private Sub InitilaizeStripList()
        cboStripType.Items.Clear()

        cboStripType.Items.AddRange(New String() {"Column Strip", _
                        "Middle Strip", "Column Strip - WIth Drop Panels", _
                        "Middle Strip - WIth Drop Panels"})

        ' Guarded so that selecting the current strip doesn't run the change handler, which would
        ' copy the text boxes over the rules being loaded.
        myInternal = True
        cboStripType.SelectedIndex = myStripID
        myInternal = False

    End Sub

    ''' <summary>
    ''' Sets the units, recomputes the layout and builds every text box and label on picMain; it is
    ''' called from Form_Load before any value is shown.
    ''' </summary>
    Private Sub GenerateForm()
        Dim units As String = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits)

        ' Because of Option Compare Text this matches regardless of case. With the metric factor,
        ' a stored lap of 12 in shows as 304.8 mm.
        Select Case units
            Case "Metric", "SI"
                myUnitFact = 25.4
                myUnitLabel = "mm"
            Case Else
                myUnitFact = 1.0
                myUnitLabel = "in"
        End Select

        myY1 = 10
        myYGap = 30
        myYBT1 = myY1 + myYGap
        myYBT2 = myYBT1 + myYGap + myYGap + 10
        myYm = myYBT2 + myYGap
        myYBB1 = myYm + myYGap + 10
        myYBB2 = myYBB1 + myYGap + myYGap
        myYD1 = myYBB2 + myYGap + 20
        myYD2 = myYD1 + 25
        myY2 = myYD2 + myYGap
        myX1 = 125
        mySpanLC = 300
        myX2 = myX1 + mySpanLC
        mySupDx = 10

        ' Text box anchors taken from the layout. With myX1 = 125, mySpanLC = 300 and mySupDx =
        ' 10: x1 = 141, right of the exterior support; x3 = 295, left of the interior support,
        ' leaving 120 px for a box and its label; x2 = 441, right of the interior support.
        Dim x1, x3, x2, y1, y2, y3, y4, y5, y6 As Integer
        x1 = myX1 + mySupDx + 6 'exterior support side 
        x3 = myX1 + mySpanLC - mySupDx - 120 'int support left  side 
        x2 = myX1 + mySpanLC + mySupDx + 6 'int support right side 
        ' Length boxes sit 25 px above their bar line and percent boxes 5 px below it: y5 = 15, y1
        ' = 45, y6 = 85, y2 = 155, y3 = 185, y4 = 245.
        y5 = myYBT1 - 25 'extra B2x for row 1 
        y1 = myYBT1 + 5 'first text line for row 2 
        y6 = myYBT2 - 25 'extra B2x for row 2 

        y2 = myYBB1 - 25 'extra B2x for row 1 
        y3 = myYBB1 + 5 'first text line for row 2 
        y4 = myYBB2 + 5 'extra B2x for row 2 
        ' Layout is suspended while the controls are added, then resumed without forcing a layout
        ' pass.
        picMain.SuspendLayout()
        txtTB1LE = AddTextBoxGroup("txtTB1LE", x1, y5, "0.1", "x L", 1)
        txtTB1LIL = AddTextBoxGroup("txtTB1LIL", x3, y5, "0.1", "x L", 1)
        txtTB1LIR = AddTextBoxGroup("txtTB1LIR", x2, y5, "0.1", "x L", 1)
        txtTB1PE = AddTextBoxGroup("txtTB1PE", x1, y1, "0.1", "% of Ast", 1)
        txtTB1PIL = AddTextBoxGroup("txtTB1PIL", x3, y1, "0.1", "% of Ast", 1)
        txtTB1PIR = AddTextBoxGroup("txtTB1PIR", x2, y1, "0.1", "% of Ast", 1)

        txtTB2LE = AddTextBoxGroup("txtTB2LE", x1, y6, "0.1", "x L", 1)
        txtTB2LIL = AddTextBoxGroup("txtTB2LIL", x3, y6, "0.1", "x L", 1)
        txtTB2LIR = AddTextBoxGroup("txtTB2LIR", x2, y6, "0.1", "x L", 1)

        txtBB1LE = AddTextBoxGroup("txtBB1LE", x1, y2, "0.1", "x L", 1)
        txtBB1LIL = AddTextBoxGroup("txtBB1LIL", x3, y2, "0.1", "x L", 1)
        txtBB1LIR = AddTextBoxGroup("txtBB1LIR", x2, y2, "0.1", "x L", 1)

        txtBB1PE = AddTextBoxGroup("txtBB1PE", x1, y3, "0.1", "% of Ast", 1)
        txtBB1PIL = AddTextBoxGroup("txtBB1PIL", x3, y3, "0.1", "% of Ast", 1)
        txtBB1PIR = AddTextBoxGroup("txtBB1PIR", x2, y3, "0.1", "% of Ast", 1)

        ' The two lap boxes show the unit label instead of a fraction or percent. The interior one
        ' is moved 120 px right, to x = 415, over the interior support.
        txtBB2LE = AddTextBoxGroup("txtBB2LE", x1, y4, "0.1", myUnitLabel, 1)
        txtBB2LI = AddTextBoxGroup("txtBB2LI", x3 + 120, y4, "0.1", myUnitLabel, 1)
        picMain.ResumeLayout(False)

        ' Each end-type combo is placed 45 px below its bar row.
        cboEndTop1.Top = CInt(myYBT1) + 45
        cboEndTop2.Top = CInt(myYBT2) + 45
        cboEndBot1.Top = CInt(myYBB1) + 45
        cboEndBot2.Top = CInt(myYBB2) + 45

        AddLabel("lblTop", "Top Bars", 0, 0, 80)
        AddLabel("lblBot", "Bottom Bars", 0, myYm + 2, 80)

        AddLabel("lbl11", "Clear Span - Ln", _
            (myX1 + myX2) / 2 - 50, myYD1 - 18, 110)
        AddLabel("lbl13", "Clear Span - Ln", _
            myX2 + 40, myYD1 - 18, 110)
        AddLabel("lbl14", "C/C Span - Lo", _
            (myX1 + myX2) / 2 - 50, myYD2 - 18, 110)
        AddLabel("lbl15", "C/C Span - Lo", _
            myX2 + 40, myYD2 - 18, 110)

        AddLabel("lbl16", "Exterior Span", _
            (myX1 + myX2) / 2 - 50, myYD2 + 15, 110)
        AddLabel("lbl17", "Interior Span", _
            myX2 + 40, myYD2 + 15, 100)

        ' Item order is the index mapping used by SetBarEndComboItem and GetBarEndFromComboItem: 0
        ' straight, 1 90 degree, 2 180 degree. DrawBarEnds compares against these texts, so
        ' renaming an item changes the drawing.
        cboEndTop1.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndTop2.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndBot1.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndBot2.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})

        ' Setting SelectedIndex raises the shared end-type handler, which only invalidates
        ' picMain.
        cboEndTop1.SelectedIndex = 0
        cboEndTop2.SelectedIndex = 0
        cboEndBot1.SelectedIndex = 0
        cboEndBot2.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Adds a 50 x 20 text box at the given point, plus a 60 px unit label 55 px to its right named
    ''' lbl_ followed by the box name, both on picMain. Only the box is returned, so the caller
    ''' keeps the reference that hooks its events.
    ''' </summary>
    Private Function AddTextBoxGroup(ByVal inName As String, _
            ByVal inX1 As Integer, ByVal inY1 As Integer, _
            ByVal inText As String, ByVal inLabText As String, _
            ByVal inTab As Integer) As TextBox

        Dim txt As New TextBox
        With txt
            .Location = New Point(inX1, inY1)
            .Name = inName
            .Size = New Size(50, 20)
            .TabIndex = inTab
            .Text = inText
        End With
        picMain.Controls.Add(txt)

        Dim lab As New Label
        With lab
            .Location = New Point(inX1 + 55, inY1 + 3)
            .Name = "lbl_" & inName
            .RightToLeft = RightToLeft.No
            .Size = New Size(60, 14)
            .Text = inLabText
        End With
        picMain.Controls.Add(lab)


        Return txt
    End Function
    ''' <summary>
    ''' Adds a 14 px high label to picMain. Callers pass computed positions that are converted to
    ''' Integer; for example, (125 + 425) / 2 - 50 gives 225.
    ''' </summary>
    Private Sub AddLabel(ByVal inName As String, _
            ByVal inText As String, _
            ByVal inX1 As Integer, ByVal inY1 As Integer, ByVal inWidth As Integer)

        Dim lab As New Label
        With lab
            .Location = New Point(inX1, inY1)
            .Name = inName
            .RightToLeft = RightToLeft.No
            .Size = New Size(inWidth, 14)
            .Text = inText
        End With
        picMain.Controls.Add(lab)
    End Sub
    ''' <summary>
    ''' Draws the schematic: grey support faces and dash-dot centrelines, the mid-height divider,
    ''' bar extents, exterior-end hooks and span dimension lines. The bar extents come from fixed
    ''' proportions and the combo texts, not from the text box values, so only the end-type combos
    ''' trigger a repaint.
    ''' </summary>
    Private Sub picMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMain.Paint
        Dim g As Graphics = e.Graphics


        Dim supX1 As Single = myX2

        Dim xW As Single = picMain.Width

        Dim x(6) As Single
        Dim xL1p1(4) As Single
        Dim xL1p2(4) As Single
        Dim xL2p1(4) As Single
        Dim xL2p2(4) As Single
        Dim xD1(4) As Single
        Dim xD2(4) As Single

        ' x(1) to x(3) are the face, centreline and face of the exterior support, and x(4) to x(6)
        ' those of the interior one. With the values from GenerateForm they are 115, 125, 135,
        ' 415, 425 and 435.
        x(1) = myX1 - mySupDx
        x(2) = myX1
        x(3) = myX1 + mySupDx
        x(4) = supX1 - mySupDx
        x(5) = supX1
        x(6) = supX1 + mySupDx

        Dim p As New Pen(Color.Black)
        p.Width = 1
        p.Color = Color.DarkGray
        '
        'final paint grey support/span lines
        g.DrawLine(p, x(1), myY1, x(1), myY2)
        g.DrawLine(p, x(3), myY1, x(3), myY2)
        g.DrawLine(p, x(4), myY1, x(4), myY2)
        g.DrawLine(p, x(6), myY1, x(6), myY2)

        p.DashStyle = DashStyle.DashDotDot
        g.DrawLine(p, x(2), myY1, x(2), myY2)
        g.DrawLine(p, x(5), myY1, x(5), myY2)

        p.DashStyle = DashStyle.Solid
        g.DrawLine(p, 0, myYm, picMain.Width, myYm)

        Dim myShowCC As Boolean = True
        If myShowCC Then
            ' spanLOP = 300 - 20 = 280. The first top row runs from 125 to 125 + 10 + 84 = 219,
            ' and over the interior support from 331 to 519. The second top row uses 0.2 instead,
            ' giving 125 to 191 and 359 to 491.
            Dim spanLOP As Single
            spanLOP = mySpanLC - mySupDx * 2
            xL1p1(1) = myX1
            xL1p2(1) = myX1 + mySupDx + (spanLOP * 0.3)

            xL1p1(2) = myX2 - mySupDx - (spanLOP * 0.3)
            xL1p2(2) = myX2 + mySupDx + (spanLOP * 0.3)

            xL1p1(3) = myX1
            xL1p2(3) = myX1 + mySupDx + (spanLOP * 0.2)

            xL1p1(4) = myX2 - mySupDx - (spanLOP * 0.2)
            xL1p2(4) = myX2 + mySupDx + (spanLOP * 0.2)

            ' The first bottom row stops 0.15 x 280 = 42 px short of each interior face, at 373
            ' and 477. The second is split at the interior support, 125 to 430 and 420 to the
            ' edge, with the right piece drawn 4 px higher so the 10 px overlap shows as a lap.
            xL2p1(1) = myX1
            xL2p2(1) = myX2 - mySupDx - (spanLOP * 0.15)

            xL2p1(2) = myX2 + mySupDx + (spanLOP * 0.15)
            xL2p2(2) = xW

            xL2p1(3) = myX1
            xL2p2(3) = myX2 + (0.5) * mySupDx

            xL2p1(4) = myX2 - mySupDx * 0.5
            xL2p2(4) = xW
        Else
            Dim spanClearOC As Single
            spanClearOC = mySpanLC

            xL1p1(1) = myX1
            xL1p2(1) = myX1 + spanClearOC * 0.3
        End If

        ' Row myYD1 spans clear faces, 135 to 415 and 435 to the edge. Row myYD2 spans
        ' centrelines, 125 to 425 and 425 to the edge. The interior lines get no right arrow
        ' because they run to the picture edge.
        xD1(1) = myX1 + mySupDx
        xD2(1) = myX2 - mySupDx
        xD1(2) = myX2 + mySupDx
        xD2(2) = xW

        xD1(3) = myX1
        xD2(3) = myX2

        xD1(4) = myX2
        xD2(4) = xW

        p.DashStyle = DashStyle.Solid
        p.Color = Color.DarkBlue
        p.Width = 2
        g.DrawLine(p, xL1p1(1), myYBT1, xL1p2(1), myYBT1)
        g.DrawLine(p, xL1p1(2), myYBT1, xL1p2(2), myYBT1)

        g.DrawLine(p, xL1p1(3), myYBT2, xL1p2(3), myYBT2)
        g.DrawLine(p, xL1p1(4), myYBT2, xL1p2(4), myYBT2)

        g.DrawLine(p, xL2p1(1), myYBB1, xL2p2(1), myYBB1)
        g.DrawLine(p, xL2p1(2), myYBB1, xL2p2(2), myYBB1)

        g.DrawLine(p, xL2p1(3), myYBB2, xL2p2(3), myYBB2)
        g.DrawLine(p, xL2p1(4), myYBB2 - 4, xL2p2(4), myYBB2 - 4)

        ' Hooks are drawn at the exterior support centreline. Top rows hook downward and bottom
        ' rows, drawn reversed, hook upward.
        DrawBarEnds(g, p, myX1, myYBT1, cboEndTop1.Text, False)
        DrawBarEnds(g, p, myX1, myYBT2, cboEndTop2.Text, False)
        DrawBarEnds(g, p, myX1, myYBB1, cboEndBot1.Text, True)
        DrawBarEnds(g, p, myX1, myYBB2, cboEndBot2.Text, True)

        p.Color = Color.FromArgb(80, 80, 80)
        p.Width = 1

        DrawDimLine(g, p, xD1(1), xD2(1), myYD1, True, True)
        DrawDimLine(g, p, xD1(2), xD2(2), myYD1, True, False)
        DrawDimLine(g, p, xD1(3), xD2(3), myYD2, True, True)
        DrawDimLine(g, p, xD1(4), xD2(4), myYD2, True, False)
        ' Only the pen is disposed, because it was created here; the Graphics belongs to the paint
        ' event.
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a horizontal line with optional open arrowheads, each made of two strokes running 8 px
    ''' back and 3 px to either side of the end point.
    ''' </summary>
    Private Sub DrawDimLine(ByVal inG As Graphics, ByVal inPen As Pen, _
                    ByVal inX1 As Single, ByVal inX2 As Single, ByVal inY1 As Single, _
                ByVal inLeftArrow As Boolean, ByVal inRightArrow As Boolean)

        inG.DrawLine(inPen, inX1, inY1, inX2, inY1)
        If inLeftArrow Then
            inG.DrawLine(inPen, inX1, inY1, inX1 + 8, inY1 + 3)
            inG.DrawLine(inPen, inX1, inY1, inX1 + 8, inY1 - 3)
        End If
        If inRightArrow Then
            inG.DrawLine(inPen, inX2, inY1, inX2 - 8, inY1 + 3)
            inG.DrawLine(inPen, inX2, inY1, inX2 - 8, inY1 - 3)
        End If
    End Sub

    ''' <summary>
    ''' Radius r = mySupDx - 3, which is 7 px. For 180 degrees, not reversed, the arc runs from (x0,
    ''' y0 + 14) round through (x0 - 7, y0 + 7) to (x0, y0), and a 7 px tail returns along y0 + 14;
    ''' reversed mirrors this above the bar. For 90 degrees, a quarter arc turns off the bar and a
    ''' leg runs to 17.5 px below it, or above it when reversed. Any other text draws a plain 7 px
    ''' stub to the left.
    ''' </summary>
    Private Sub DrawBarEnds(ByVal inG As Graphics, ByVal inPen As Pen, _
                    ByVal inX0 As Single, ByVal inY0 As Single, _
                        ByVal inEnd As String, ByVal inReverse As Boolean)
        Dim r As Single = mySupDx - 3
        Select Case inEnd
            ' Both the combo texts and the Bend forms are accepted, matched without regard to
            ' case.
            Case "Bend 180", "180 Deg"
                If inReverse Then
                    inG.DrawArc(inPen, inX0 - r, inY0 - (r * 2), r * 2, r * 2, 90, 180)
                    inG.DrawLine(inPen, inX0, inY0 - (2 * r), inX0 + r, inY0 - (2 * r))
                Else
                    inG.DrawArc(inPen, inX0 - r, inY0, r * 2, r * 2, 90, 180)
                    inG.DrawLine(inPen, inX0, inY0 + (2 * r), inX0 + r, inY0 + (2 * r))
                End If

            Case "Bend 90", "90 Deg"
                If inReverse Then
                    inG.DrawArc(inPen, inX0 - r, inY0 - (r * 2), r * 2, r * 2, 180, -90)
                    inG.DrawLine(inPen, inX0 - r, inY0 - r, inX0 - r, inY0 - (2.5F * r))
                Else
                    inG.DrawArc(inPen, inX0 - r, inY0, r * 2, r * 2, 180, 90)
                    inG.DrawLine(inPen, inX0 - r, inY0 + r, inX0 - r, inY0 + (2.5F * r))
                End If
            Case Else
                inG.DrawLine(inPen, inX0, inY0, inX0 - r, inY0)
        End Select

    End Sub
#End Region 'Private Procedures

#Region " Private Procedures "
    ''' <summary>
    ''' Copies the selected strip's top and bottom rules from the master set. An ID outside 0 to 3
    ''' leaves myRules as it was.
    ''' </summary>
    Private Sub InitializeRules()
        Select Case myStripID
            Case 0
                myRules.TopBars = myFullRules.ColTop
                myRules.BotBars = myFullRules.ColBot
            Case 1
                myRules.TopBars = myFullRules.MidTop
                myRules.BotBars = myFullRules.MidBot
            Case 2
                myRules.TopBars = myFullRules.ColTopWDP
                myRules.BotBars = myFullRules.ColBotWDP
            Case 3
                myRules.TopBars = myFullRules.MidTopWDP
                myRules.BotBars = myFullRules.MidBotWDP
        End Select
    End Sub

    ''' <summary>
    ''' Top row 1 shows FracLen1 and Percent1, top row 2 shows FracLen2, and bottom row 1 shows
    ''' FracLen2 and Percent2; UpdateObject reads each back into the same field. The fraction format
    ''' shows 0.3 as 0.3 and 0.125 as 0.125, and the percent format shows 50 as 50.0.
    ''' </summary>
    Private Sub RefreshDisplay()
        txtTB1LE.Text = Format(myRules.TopBars.ExtL.FracLen1, "#0.0##")
        txtTB1LIL.Text = Format(myRules.TopBars.Int1.FracLen1, "#0.0##")
        txtTB1LIR.Text = Format(myRules.TopBars.Int2.FracLen1, "#0.0##")
        txtTB1PE.Text = Format(myRules.TopBars.ExtL.Percent1, "#0.0#")
        txtTB1PIL.Text = Format(myRules.TopBars.Int1.Percent1, "#0.0#")
        txtTB1PIR.Text = Format(myRules.TopBars.Int2.Percent1, "#0.0#")

        txtTB2LE.Text = Format(myRules.TopBars.ExtL.FracLen2, "#0.0##")
        txtTB2LIL.Text = Format(myRules.TopBars.Int1.FracLen2, "#0.0##")
        txtTB2LIR.Text = Format(myRules.TopBars.Int2.FracLen2, "#0.0##")


        txtBB1LE.Text = Format(myRules.BotBars.ExtL.FracLen2, "#0.0##")
        txtBB1LIL.Text = Format(myRules.BotBars.Int1.FracLen2, "#0.0##")
        txtBB1LIR.Text = Format(myRules.BotBars.Int2.FracLen2, "#0.0##")

        txtBB1PE.Text = Format(myRules.BotBars.ExtL.Percent2, "#0.0#")
        txtBB1PIL.Text = Format(myRules.BotBars.Int1.Percent2, "#0.0#")
        txtBB1PIR.Text = Format(myRules.BotBars.Int2.Percent2, "#0.0#")

        ' Laps are scaled for display only: a stored 12 shows as 304.8 with the mm factor.
        txtBB2LE.Text = Format(myRules.BotBars.ExtL.MinLap * myUnitFact, "##0.0")
        txtBB2LI.Text = Format(myRules.BotBars.Int1.MinLap * myUnitFact, "##0.0")


        ' The bottom combos map crosswise, cboEndBot1 to StartBend2 and cboEndBot2 to StartBend1,
        ' and UpdateObject uses the same pairing.
        SetBarEndComboItem(cboEndTop1, myRules.TopBars.ExtL.StartBend1)
        SetBarEndComboItem(cboEndTop2, myRules.TopBars.ExtL.StartBend2)
        SetBarEndComboItem(cboEndBot1, myRules.BotBars.ExtL.StartBend2)
        SetBarEndComboItem(cboEndBot2, myRules.BotBars.ExtL.StartBend1)

        ' Both option buttons follow one flag read from the top bars; UpdateObject writes the
        ' choice to the top and bottom bars.
        optSpanL.Checked = myRules.TopBars.UseLn
        optLC.Checked = Not myRules.TopBars.UseLn
    End Sub

    ''' <summary>
    ''' Any end code other than Bend180 or Bend90 selects Straight, so such a code comes back as Cut
    ''' after a round trip through GetBarEndFromComboItem.
    ''' </summary>
    Private Sub SetBarEndComboItem(ByVal inCbo As ComboBox, _
                    ByVal inEnd As RebarEndCodes)
        Dim myI As Integer = 0
        Select Case inEnd
            Case RebarEndCodes.Bend180
                myI = 2
            Case RebarEndCodes.Bend90
                myI = 1
            Case Else
                myI = 0
        End Select
        inCbo.SelectedIndex = myI
    End Sub

    ''' <summary>
    ''' Order matters: the current strip's edits are saved under the old myStripID before it
    ''' changes, then the new strip is loaded and shown. Swapping the first two steps would store
    ''' the edits under the new strip.
    ''' </summary>
    Private Sub cboStripType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStripType.SelectedIndexChanged
        If Not myInternal Then
            UpdateObject()
            myStripID = cboStripType.SelectedIndex
            InitializeRules()
            RefreshDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Inverse of InitializeRules: writes myRules back into the master slots for the current strip
    ''' ID.
    ''' </summary>
    Private Sub UpdateRules()
        Select Case myStripID
            Case 0
                myFullRules.ColTop = myRules.TopBars
                myFullRules.ColBot = myRules.BotBars
            Case 1
                myFullRules.MidTop = myRules.TopBars
                myFullRules.MidBot = myRules.BotBars
            Case 2
                myFullRules.ColTopWDP = myRules.TopBars
                myFullRules.ColBotWDP = myRules.BotBars
            Case 3
                myFullRules.MidTopWDP = myRules.TopBars
                myFullRules.MidBotWDP = myRules.BotBars
        End Select
    End Sub


    ''' <summary>
    ''' Reads every box into myRules and then into the master set. CType to Double raises an
    ''' exception on text that isn't a number, so this relies on the Validating handlers having kept
    ''' the boxes numeric. Every path through this code returns OK.
    ''' </summary>
    Private Function UpdateObject() As FunctionResponse
        myRules.TopBars.UseLn = optSpanL.Checked
        myRules.TopBars.ExtL.FracLen1 = CType(txtTB1LE.Text, Double)
        myRules.TopBars.Int1.FracLen1 = CType(txtTB1LIL.Text, Double)
        myRules.TopBars.Int2.FracLen1 = CType(txtTB1LIR.Text, Double)

        myRules.TopBars.ExtL.Percent1 = CType(txtTB1PE.Text, Double)
        myRules.TopBars.Int1.Percent1 = CType(txtTB1PIL.Text, Double)
        myRules.TopBars.Int2.Percent1 = CType(txtTB1PIR.Text, Double)

        myRules.TopBars.ExtL.FracLen2 = CType(txtTB2LE.Text, Double)
        myRules.TopBars.Int1.FracLen2 = CType(txtTB2LIL.Text, Double)
        myRules.TopBars.Int2.FracLen2 = CType(txtTB2LIR.Text, Double)

        myRules.TopBars.ExtL.StartBend1 = GetBarEndFromComboItem(cboEndTop1)
        myRules.TopBars.ExtL.StartBend2 = GetBarEndFromComboItem(cboEndTop2)

        myRules.BotBars.UseLn = optSpanL.Checked
        myRules.TopBars.UseLn = optSpanL.Checked

        myRules.BotBars.ExtL.FracLen2 = CType(txtBB1LE.Text, Double)
        myRules.BotBars.Int1.FracLen2 = CType(txtBB1LIL.Text, Double)
        myRules.BotBars.Int2.FracLen2 = CType(txtBB1LIR.Text, Double)

        myRules.BotBars.ExtL.Percent2 = CType(txtBB1PE.Text, Double)
        myRules.BotBars.Int1.Percent2 = CType(txtBB1PIL.Text, Double)
        myRules.BotBars.Int2.Percent2 = CType(txtBB1PIR.Text, Double)

        ' Only the second share of the bottom bars is edited; the first is derived as its
        ' complement, so typing 30 gives Percent1 = 70.
        myRules.BotBars.ExtL.Percent1 = 100.0# - myRules.BotBars.ExtL.Percent2
        myRules.BotBars.Int1.Percent1 = 100.0# - myRules.BotBars.Int1.Percent2
        myRules.BotBars.Int2.Percent1 = 100.0# - myRules.BotBars.Int2.Percent2

        ' Laps are typed in display units and stored divided by myUnitFact, so 304.8 mm is stored
        ' as 12.
        myRules.BotBars.ExtL.MinLap = CType(txtBB2LE.Text, Double) / myUnitFact
        myRules.BotBars.Int1.MinLap = CType(txtBB2LI.Text, Double) / myUnitFact

        myRules.BotBars.ExtL.StartBend1 = GetBarEndFromComboItem(cboEndBot2)
        myRules.BotBars.ExtL.StartBend2 = GetBarEndFromComboItem(cboEndBot1)

        UpdateRules()
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Index 2 gives Bend180 and 1 gives Bend90; anything else, including -1 for no selection,
    ''' gives Cut.
    ''' </summary>
    Private Function GetBarEndFromComboItem(ByVal inCbo As ComboBox) As RebarEndCodes
        Select Case inCbo.SelectedIndex
            Case 2
                Return RebarEndCodes.Bend180
            Case 1
                Return RebarEndCodes.Bend90
            Case Else
                Return RebarEndCodes.Cut
        End Select
    End Function

    ''' <summary>
    ''' Shared by all four end-type combos; repainting picMain redraws the hooks from the new texts.
    ''' </summary>
    Private Sub cboEndBot2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEndBot1.SelectedIndexChanged, cboEndBot2.SelectedIndexChanged, cboEndTop1.SelectedIndexChanged, cboEndTop2.SelectedIndexChanged
        picMain.Invalidate()
    End Sub


    ''' <summary>
    ''' Saves the current strip, and sets OK and closes only if UpdateObject reports OK.
    ''' </summary>
    Private Sub CTL11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CTL11.Click
        If UpdateObject() = FunctionResponse.OK Then
            myResponse = UserResponseTypes.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes without calling UpdateObject, so the master rules keep any strips already saved by
    ''' earlier strip changes but not the current strip's edits.
    ''' </summary>
    Private Sub CTL12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CTL12.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub
#End Region 'Private Procedures

#Region "Validation routines"
    ''' <summary>
    ''' Curtailment lengths are fractions of the span, limited to 0 to 0.4.
    ''' </summary>
    Private Sub ValidateLength(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles txtTB1LE.Validating, txtTB1LIL.Validating, txtTB1LIR.Validating, txtTB2LE.Validating, txtTB2LIL.Validating, txtTB2LIR.Validating, txtBB1LE.Validating, txtBB1LIL.Validating, txtBB1LIR.Validating
        ValidateNumberTextBox(sender, e, 0, 0.4)
    End Sub

    ''' <summary>
    ''' Percentages are limited to 0 to 100.
    ''' </summary>
    Private Sub ValidatePercentage(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles txtTB1PE.Validating, txtTB1PIL.Validating, txtTB1PIR.Validating, txtBB1PE.Validating, txtBB1PIL.Validating, txtBB1PIR.Validating
        ValidateNumberTextBox(sender, e, 0, 100)
    End Sub
    ''' <summary>
    ''' The lap limit scales with the units: 60 in, or 60 x 25.4 = 1524 mm.
    ''' </summary>
    Private Sub ValidateLap(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles txtBB2LE.Validating, txtBB2LI.Validating
        ValidateNumberTextBox(sender, e, 0, 60.0# * myUnitFact)
    End Sub

    ''' <summary>
    ''' Clears the error icon once a box passes validation.
    ''' </summary>
    Private Sub txtMargin_Validated(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles txtTB1LE.Validated, txtTB1LIL.Validated, txtTB1LIR.Validated, txtTB1PE.Validated, txtTB1PIL.Validated, txtTB1PIR.Validated, txtTB2LE.Validated, txtTB2LIL.Validated, txtTB2LIR.Validated, txtBB1LE.Validated, txtBB1LIL.Validated, txtBB1LIR.Validated, txtBB1PE.Validated, txtBB1PIL.Validated, txtBB1PIR.Validated, txtBB2LE.Validated, txtBB2LI.Validated
        ErrorProvider1.SetError(CType(sender, System.Windows.Forms.Control), "")
    End Sub
    ''' <summary>
    ''' Delegates the range check to cApp.ValidateTextBox. On failure it cancels the Validating
    ''' event, which keeps focus in the box, and shows the message beside it.
    ''' </summary>
    Private Sub ValidateNumberTextBox(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs, _
            ByVal inMinVal As Double, ByVal inMaxVal As Double)

        Dim inControl As Control = CType(sender, System.Windows.Forms.Control)
        Dim errMessage As String = ""
        If Not cApp.ValidateTextBox(inControl, DataTypes.GenNumber, inMinVal, inMaxVal, errMessage) Then
            e.Cancel = True
            Me.ErrorProvider1.SetError(inControl, errMessage)
        End If
    End Sub

#End Region
End Class
