' Runs a dialog that edits a beam bar-curtailment rule set and draws a schematic of it. On load,
' GenerateForm places text boxes, unit labels and captions at computed pixel positions over
' picMain. RefreshDisplay then fills them from myRules, which the caller must set through
' CurtailRules before the form loads. Each box is range-checked on Validating. OK copies every
' field back into myRules and sets UserResponse, while Cancel closes without writing anything.
' Option Compare Text makes the string Select Case blocks below case-insensitive.
Option Compare Text

Imports System.ComponentModel

Public Class fCDPrefRebarCurtailmentBeams
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Stays Ignore if the form is closed without pressing OK or Cancel, for example from the title
    ''' bar.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True while Form_Load builds and fills the controls, then False.
    ''' </summary>
    Private myInternal As Boolean = True
    ''' <summary>
    ''' Vertical layout in picMain pixels, where each row is offset from the previous one. Traced:
    ''' myYBT1=40, myYBT2=40+30+30+10=110, myYm=140, myYBB1=180, myYBB2=240, myYD1=290, myYD2=315,
    ''' myY2=345. GenerateForm repeats these formulas, so any change here must also be made there.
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
    ''' <summary>
    ''' GenerateForm resets this to 125, so after load myX2 is 425 rather than the initializer's
    ''' 400.
    ''' </summary>
    Private myX1 As Single = 100
    Private mySpanLC As Single = 300
    Private myX2 As Single = myX1 + mySpanLC
    ''' <summary>
    ''' Half-width of each support, drawn on both sides of a support centreline.
    ''' </summary>
    Private mySupDx As Single = 10
    Private myRules As sDOBarCurtailRulesBeam
    ''' <summary>
    ''' These boxes are created at runtime by GenerateForm. They are declared WithEvents so the
    ''' Handles clauses below attach once each field is assigned.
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
    ''' <summary>
    ''' Stored lap lengths are multiplied by this factor for display and divided by it on OK. With
    ''' metric units, a stored 12 shows as 304.8 "mm" and converts back to 12.
    ''' </summary>
    Private myUnitFact As Double = 1.0#
    Private myUnitLabel As String = "in"

    ''' <summary>
    ''' Must be set before the form loads, because Form_Load reads it through RefreshDisplay. After
    ''' OK it holds the edited values.
    ''' </summary>
    Public Property CurtailRules() As sDOBarCurtailRulesBeam
        Get
            Return myRules
        End Get
        Set(ByVal value As sDOBarCurtailRulesBeam)
            myRules = value
        End Set
    End Property

    Private Sub Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        myInternal = True
        ' GenerateForm must run before RefreshDisplay, since the text box fields are Nothing until
        ' it creates them.
        GenerateForm()
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True
        RefreshDisplay()
        mDetHelp.SetSafeHelp(Me, HelpProvider1, 803)
        myInternal = False
    End Sub

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Private Sub GenerateForm()
        Dim aMainUnits As String = CStr(cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits))
        ' Any value other than these two, including an empty one, falls back to inches with a
        ' factor of 1.
        Select Case aMainUnits
            Case "Metric", "SI"
                myUnitFact = 25.4
                myUnitLabel = "mm"
            Case Else
                myUnitFact = 1.0#
                myUnitLabel = "in"
        End Select

        ' Recomputes the layout fields so the paint handler and the control positions share the
        ' same coordinates.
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

        ' Anchors for the three text box columns. With X1=125: aXt1=141, just right of the left
        ' support; aXm1=295, 120 px before the right support; aXt2=441, right of the right
        ' support. Rows: aYTop1=15, aYTop2=45, aYTop3=85, aY1=155, aY2=185, aY3=245.
        Dim aXt1 As Integer = CInt(myX1 + mySupDx + 6)
        Dim aXm1 As Integer = CInt(myX1 + mySpanLC - mySupDx - 120)
        Dim aXt2 As Integer = CInt(myX1 + mySpanLC + mySupDx + 6)
        Dim aYTop1 As Integer = CInt(myYBT1 - 25)
        Dim aYTop2 As Integer = CInt(myYBT1 + 5)
        Dim aYTop3 As Integer = CInt(myYBT2 - 25)
        Dim aY1 As Integer = CInt(myYBB1 - 25)
        Dim aY2 As Integer = CInt(myYBB1 + 5)
        Dim aY3 As Integer = CInt(myYBB2 + 5)

        ' Batches the control additions. ResumeLayout(False) skips an immediate layout pass
        ' because the positions are absolute.
        picMain.SuspendLayout()
        ' The default texts are placeholders that RefreshDisplay overwrites with the rule values.
        txtTB1LE = AddTextBoxGroup("txtTB1LE", aXt1, aYTop1, "0.1", "x L", 1)
        txtTB1LIL = AddTextBoxGroup("txtTB1LIL", aXm1, aYTop1, "0.1", "x L", 1)
        txtTB1LIR = AddTextBoxGroup("txtTB1LIR", aXt2, aYTop1, "0.1", "x L", 1)
        txtTB1PE = AddTextBoxGroup("txtTB1PE", aXt1, aYTop2, "0.1", "% of Ast", 1)
        txtTB1PIL = AddTextBoxGroup("txtTB1PIL", aXm1, aYTop2, "0.1", "% of Ast", 1)
        txtTB1PIR = AddTextBoxGroup("txtTB1PIR", aXt2, aYTop2, "0.1", "% of Ast", 1)

        txtTB2LE = AddTextBoxGroup("txtTB2LE", aXt1, aYTop3, "0.1", "x L", 1)
        txtTB2LIL = AddTextBoxGroup("txtTB2LIL", aXm1, aYTop3, "0.1", "x L", 1)
        txtTB2LIR = AddTextBoxGroup("txtTB2LIR", aXt2, aYTop3, "0.1", "x L", 1)

        txtBB1LE = AddTextBoxGroup("txtBB1LE", aXt1, aY1, "0.1", "x L", 1)
        txtBB1LIL = AddTextBoxGroup("txtBB1LIL", aXm1, aY1, "0.1", "x L", 1)
        txtBB1LIR = AddTextBoxGroup("txtBB1LIR", aXt2, aY1, "0.1", "x L", 1)

        txtBB1PE = AddTextBoxGroup("txtBB1PE", aXt1, aY2, "0.1", "% of Ast", 1)
        txtBB1PIL = AddTextBoxGroup("txtBB1PIL", aXm1, aY2, "0.1", "% of Ast", 1)
        txtBB1PIR = AddTextBoxGroup("txtBB1PIR", aXt2, aY2, "0.1", "% of Ast", 1)

        txtBB2LE = AddTextBoxGroup("txtBB2LE", aXt1, aY3, "6", myUnitLabel, 1)
        ' Placed at 415, under the interior support, because this row has only two boxes.
        txtBB2LI = AddTextBoxGroup("txtBB2LI", aXm1 + 120, aY3, "6", myUnitLabel, 1)
        picMain.ResumeLayout(False)

        ' Each combo sits 12 px below its bar row: 52, 122, 192 and 252.
        cboEndTop1.Top = CInt(myYBT1) + 12
        cboEndTop2.Top = CInt(myYBT2) + 12
        cboEndBot1.Top = CInt(myYBB1) + 12
        cboEndBot2.Top = CInt(myYBB2) + 12

        AddLabel("lblTop", "Top Bars", 0, 0, 80)
        AddLabel("lblBot", "Bottom Bars", 0, CInt(myYm + 2), 80)

        ' Centred on the exterior span: (125+425)*0.5-50 = 225. The interior labels start 40 px
        ' right of the right support.
        AddLabel("lbl11", "Clear Span - Ln", CInt((myX1 + myX2) * 0.5 - 50), CInt(myYD1 - 18), 110)
        AddLabel("lbl13", "Clear Span - Ln", CInt(myX2 + 40), CInt(myYD1 - 18), 110)
        AddLabel("lbl14", "C/C Span - Lo", CInt((myX1 + myX2) * 0.5 - 50), CInt(myYD2 - 18), 110)
        AddLabel("lbl15", "C/C Span - Lo", CInt(myX2 + 40), CInt(myYD2 - 18), 110)
        AddLabel("lbl16", "Exterior Span", CInt((myX1 + myX2) * 0.5 - 50), CInt(myYD2 + 15), 110)
        AddLabel("lbl17", "Interior Span", CInt(myX2 + 40), CInt(myYD2 + 15), 100)
        ' The item order Straight, 90 Deg, 180 Deg must match indices 0, 1, 2 in
        ' SetBarEndComboItem and GetBarEndFromComboItem. DrawBarEnds matches these item texts.
        cboEndTop1.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndTop2.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndBot1.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        cboEndBot2.Items.AddRange(New String() {"Straight", "90 Deg", "180 Deg"})
        ' Each assignment raises SelectedIndexChanged, which only invalidates picMain.
        cboEndTop1.SelectedIndex = 0
        cboEndTop2.SelectedIndex = 0
        cboEndBot1.SelectedIndex = 0
        cboEndBot2.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Adds a 50x20 text box and a unit label 55 px to its right and 3 px lower, named "lbl_" plus
    ''' the box name. It returns the box so the caller can assign it to its WithEvents field.
    ''' </summary>
    Private Function AddTextBoxGroup(ByVal inName As String, ByVal inX1 As Integer, ByVal inY1 As Integer, _
                                     ByVal inText As String, ByVal inLabText As String, ByVal inTab As Integer) As TextBox

        '  Add Edit Box
        Dim aNewTB As New TextBox
        With aNewTB
            .Location = New System.Drawing.Point(inX1, inY1)
            .Name = inName
            .Size = New System.Drawing.Size(50, 20)
            .TabIndex = inTab
            .Text = inText
        End With
        picMain.Controls.Add(aNewTB)

        Dim aNewLab As New Label
        With aNewLab
            .Location = New System.Drawing.Point(inX1 + 55, inY1 + 3)
            .Name = "lbl_" & inName
            .RightToLeft = System.Windows.Forms.RightToLeft.No
            .Size = New System.Drawing.Size(60, 14)
            .Text = inLabText
        End With
        picMain.Controls.Add(aNewLab)

        Return aNewTB

    End Function

    ''' <summary>
    ''' Adds a single caption label 14 px high at an absolute position in picMain.
    ''' </summary>
    Private Sub AddLabel(ByVal inName As String, ByVal inText As String, ByVal inX1 As Integer, ByVal inY1 As Integer, ByVal inWidth As Integer)
        '  Add Dim label
        Dim aNewLab As New Label
        With aNewLab
            .Location = New System.Drawing.Point(inX1, inY1)
            .Name = inName
            .RightToLeft = System.Windows.Forms.RightToLeft.No
            .Size = New System.Drawing.Size(inWidth, 14)
            .Text = inText
        End With
        picMain.Controls.Add(aNewLab)
    End Sub

    ''' <summary>
    ''' Draws a fixed schematic of an exterior span and the start of an interior span. Bar lengths
    ''' use set proportions, not the entered values, so only the bar-end combos change the picture.
    ''' </summary>
    Private Sub picMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMain.Paint
        Dim DetGr As Graphics = e.Graphics
        Dim aPen As Pen
        Dim aXR As Single = myX2
        Dim aWidth As Single = picMain.Width

        Dim aSupX(6) As Single
        Dim aSX1(4) As Single, aSx2(4) As Single 'Span Ligne X1 - X2 Top/bot Beam
        Dim aXB1(4) As Single 'Span Ligne X1 - X2 Top/bot Beam
        Dim aSXB1(4) As Single 'Span Ligne X1 - X2 Top/bot Beam
        Dim aXd1(4) As Single, aXd2(4) As Single 'Span Ligne X1 - X2 Top/bot Beam
        Dim aXDc1(5) As Single ' X1 - X2 Dim Lines x1,x2,x3 Top  x1,x2,x3 Bot

        ' Indices 1 to 3 hold the left support's face, centre and face (115, 125, 135). Indices 4
        ' to 6 hold the right support's (415, 425, 435).
        aSupX(1) = myX1 - mySupDx
        aSupX(2) = myX1
        aSupX(3) = myX1 + mySupDx

        aSupX(4) = aXR - mySupDx
        aSupX(5) = aXR
        aSupX(6) = aXR + mySupDx

        '*****************************************************************************************
        '*****************************************************************************************

        aPen = New Pen(Color.Black)
        aPen.Width = 1
        aPen.Color = Color.DarkGray
        ' Support faces are solid gray and centrelines are dash-dot-dot, each running from myY1 to
        ' myY2 (10 to 345).
        DetGr.DrawLine(aPen, aSupX(1), myY1, aSupX(1), myY2)
        DetGr.DrawLine(aPen, aSupX(3), myY1, aSupX(3), myY2)
        DetGr.DrawLine(aPen, aSupX(4), myY1, aSupX(4), myY2)
        DetGr.DrawLine(aPen, aSupX(6), myY1, aSupX(6), myY2)
        aPen.DashStyle = Drawing2D.DashStyle.DashDotDot
        DetGr.DrawLine(aPen, aSupX(2), myY1, aSupX(2), myY2)
        DetGr.DrawLine(aPen, aSupX(5), myY1, aSupX(5), myY2)

        aPen.DashStyle = Drawing2D.DashStyle.Solid
        ' Separates the top-bar zone from the bottom-bar zone at y=140.
        DetGr.DrawLine(aPen, 0, myYm, picMain.Width, myYm)

        Dim aVert As Boolean = True

        If aVert Then
            ' Span Ligne 
            '**********************
            Dim aFX As Single = mySpanLC - (mySupDx * 2)

            ' Bar lines
            aSX1(1) = myX1
            ' aFX is the clear span, 300-20 = 280. The first top row runs 125 to 135+84=219 and
            ' then 331 to 519 across the support. The second row uses 0.2: 125 to 191, then 369 to
            ' 491.
            aSx2(1) = CSng(myX1 + mySupDx + aFX * 0.3)
            aSX1(2) = CSng(myX2 - mySupDx - aFX * 0.3)
            aSx2(2) = CSng(myX2 + mySupDx + aFX * 0.3)

            aSX1(3) = myX1
            aSx2(3) = CSng(myX1 + mySupDx + aFX * 0.2)
            aSX1(4) = CSng(myX2 - mySupDx - aFX * 0.2)
            aSx2(4) = CSng(myX2 + mySupDx + aFX * 0.2)

            'Arrows Text Lines
            '***************************
            aXB1(1) = myX1
            ' The first bottom row stops 42 px (0.15*280) before the right support at 373 and
            ' resumes at 477. The second row runs 125 to 430 and 420 to the edge, drawn 4 px
            ' higher so the overlap reads as a lap.
            aSXB1(1) = CSng(myX2 - mySupDx - aFX * 0.15)
            aXB1(2) = CSng(myX2 + mySupDx + aFX * 0.15)
            aSXB1(2) = aWidth
            aXB1(3) = myX1
            aSXB1(3) = CSng(myX2 + 0.5 * mySupDx)
            aXB1(4) = CSng(myX2 - mySupDx * 0.5)
            aSXB1(4) = aWidth
        End If
        'dimension Lines
        aXd1(1) = myX1 + mySupDx
        aXd2(1) = myX2 - mySupDx
        aXd1(2) = myX2 + mySupDx
        aXd2(2) = aWidth

        aXd1(3) = myX1
        aXd2(3) = myX2
        aXd1(4) = myX2
        aXd2(4) = aWidth

        '***********************************************
        aPen.DashStyle = Drawing2D.DashStyle.Solid
        aPen.Color = Color.DarkBlue
        aPen.Width = 2
        'Draw Bars
        DetGr.DrawLine(aPen, aSX1(1), myYBT1, aSx2(1), myYBT1)
        DetGr.DrawLine(aPen, aSX1(2), myYBT1, aSx2(2), myYBT1)
        DetGr.DrawLine(aPen, aSX1(3), myYBT2, aSx2(3), myYBT2)
        DetGr.DrawLine(aPen, aSX1(4), myYBT2, aSx2(4), myYBT2)
        DetGr.DrawLine(aPen, aXB1(1), myYBB1, aSXB1(1), myYBB1)
        DetGr.DrawLine(aPen, aXB1(2), myYBB1, aSXB1(2), myYBB1)
        DetGr.DrawLine(aPen, aXB1(3), myYBB2, aSXB1(3), myYBB2)
        DetGr.DrawLine(aPen, aXB1(4), myYBB2 - 4, aSXB1(4), myYBB2 - 4)

        'Draw Bar Ends 
        DrawBarEnds(DetGr, aPen, myX1, myYBT1, cboEndTop1.Text, False)
        DrawBarEnds(DetGr, aPen, myX1, myYBT2, cboEndTop2.Text, False)
        DrawBarEnds(DetGr, aPen, myX1, myYBB1, cboEndBot1.Text, True)
        DrawBarEnds(DetGr, aPen, myX1, myYBB2, cboEndBot2.Text, True)
        '***********************************************
        aPen.Color = Color.FromArgb(80, 80, 80)
        aPen.Width = 1
        'Draw Dimension Lines

        DrawDimLine(DetGr, aPen, aXd1(1), aXd2(1), myYD1, True, True)
        DrawDimLine(DetGr, aPen, aXd1(2), aXd2(2), myYD1, True, False)
        DrawDimLine(DetGr, aPen, aXd1(3), aXd2(3), myYD2, True, True)
        DrawDimLine(DetGr, aPen, aXd1(4), aXd2(4), myYD2, True, False)
        ' Releases the pen created in this handler. The Graphics object belongs to the paint event
        ' and is not disposed here.
        aPen.Dispose()
        '***********************************************
    End Sub

    ''' <summary>
    ''' Each arrowhead is two 8 px strokes angled 3 px above and below the line end.
    ''' </summary>
    Private Sub DrawDimLine(ByVal inG As Graphics, ByVal inPen As Pen, ByVal inX1 As Single, ByVal inX2 As Single, _
                           ByVal inY1 As Single, ByVal inLeftArrow As Boolean, ByVal inRightArrow As Boolean)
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
    ''' aD is 7 px. A 180 hook is a left-hand half circle from (x0,y0) to (x0,y0±14) with a 7 px
    ''' return leg. A 90 hook is a quarter arc from (x0,y0) to (x0-7,y0±7), then a tail down to
    ''' y0+17.5 or up to y0-17.5. Anything else is a straight 7 px stub to the left.
    ''' </summary>
    Private Sub DrawBarEnds(ByVal inG As Graphics, ByVal inPen As Pen, _
                            ByVal inX0 As Single, ByVal inY0 As Single, _
                            ByVal inEnd As String, ByVal inReverse As Boolean)
        Dim aD As Single = mySupDx - 3
        Select Case inEnd
            Case "Bend 180", "180 Deg"
                If inReverse Then
                    inG.DrawArc(inPen, inX0 - aD, inY0 - aD * 2, aD * 2, aD * 2, 90, 180)
                    inG.DrawLine(inPen, inX0, inY0 - 2 * aD, inX0 + aD, inY0 - 2 * aD)
                Else
                    inG.DrawArc(inPen, inX0 - aD, inY0, aD * 2, aD * 2, 90, 180)
                    inG.DrawLine(inPen, inX0, inY0 + 2 * aD, inX0 + aD, inY0 + 2 * aD)
                End If
            Case "Bend 90", "90 Deg"
                If inReverse Then
                    inG.DrawArc(inPen, inX0 - aD, inY0 - aD * 2, aD * 2, aD * 2, 180, -90)
                    inG.DrawLine(inPen, inX0 - aD, inY0 - aD, inX0 - aD, inY0 - CSng(2.5 * aD))
                Else
                    inG.DrawArc(inPen, inX0 - aD, inY0, aD * 2, aD * 2, 180, 90)
                    inG.DrawLine(inPen, inX0 - aD, inY0 + aD, inX0 - aD, inY0 + CSng(2.5 * aD))
                End If
            Case Else
                inG.DrawLine(inPen, inX0, inY0, inX0 - aD, inY0)
        End Select

    End Sub

    ''' <summary>
    ''' "#0.0##" keeps one to three decimals, so 0.1 shows "0.1" and 0.125 shows "0.125". "#0.0#"
    ''' turns 33.333 into "33.33".
    ''' </summary>
    Private Sub RefreshDisplay()
        '  Refresh Data
        '  ************************
        txtTB1LE.Text = Format(myRules.TopBars.ExtL.FracLen1, "#0.0##")
        txtTB1LIL.Text = Format(myRules.TopBars.Int1.FracLen1, "#0.0##")
        txtTB1LIR.Text = Format(myRules.TopBars.Int2.FracLen1, "#0.0##")
        txtTB1PE.Text = Format(myRules.TopBars.ExtL.Percent1, "#0.0#")
        txtTB1PIL.Text = Format(myRules.TopBars.Int1.Percent1, "#0.0#")
        txtTB1PIR.Text = Format(myRules.TopBars.Int2.Percent1, "#0.0#")

        txtTB2LE.Text = Format(myRules.TopBars.ExtL.FracLen2, "#0.0##")
        txtTB2LIL.Text = Format(myRules.TopBars.Int1.FracLen2, "#0.0##")
        txtTB2LIR.Text = Format(myRules.TopBars.Int2.FracLen2, "#0.0##")

        ' The bottom rows show the second fraction and percent, while the top rows show the first
        ' ones.
        txtBB1LE.Text = Format(myRules.BotBars.ExtL.FracLen2, "#0.0##")
        txtBB1LIL.Text = Format(myRules.BotBars.Int1.FracLen2, "#0.0##")
        txtBB1LIR.Text = Format(myRules.BotBars.Int2.FracLen2, "#0.0##")

        txtBB1PE.Text = Format(myRules.BotBars.ExtL.Percent2, "#0.0#")
        txtBB1PIL.Text = Format(myRules.BotBars.Int1.Percent2, "#0.0#")
        txtBB1PIR.Text = Format(myRules.BotBars.Int2.Percent2, "#0.0#")
        ' Stored lap lengths are converted to display units. A stored 12 shows as "304.8" in
        ' metric and "12.0" in inches.
        txtBB2LE.Text = Format(myRules.BotBars.ExtL.MinLap * myUnitFact, "##0.0")
        txtBB2LI.Text = Format(myRules.BotBars.Int1.MinLap * myUnitFact, "##0.0")

        '  Refresh Controls
        '  ************************
        SetBarEndComboItem(cboEndTop1, myRules.TopBars.ExtL.StartBend1)
        SetBarEndComboItem(cboEndTop2, myRules.TopBars.ExtL.StartBend2)
        '  REVERSE STARTBEND
        SetBarEndComboItem(cboEndBot1, myRules.BotBars.ExtL.StartBend2)
        SetBarEndComboItem(cboEndBot2, myRules.BotBars.ExtL.StartBend1)
        ' Only the top-bar flag is shown. On OK its state is written to both top and bottom.
        optSpanL.Checked = myRules.TopBars.UseLn
    End Sub

    ''' <summary>
    ''' Any end code other than Bend180 or Bend90 displays as Straight.
    ''' </summary>
    Private Sub SetBarEndComboItem(ByVal inCbo As ComboBox, ByVal inEnd As RebarEndCodes)
        Dim aInd As Integer = 0
        Select Case inEnd
            Case RebarEndCodes.Bend180
                aInd = 2
            Case RebarEndCodes.Bend90
                aInd = 1
            Case Else
                aInd = 0
        End Select
        inCbo.SelectedIndex = aInd
    End Sub

    ''' <summary>
    ''' Each CDbl uses the current culture. Non-numeric text raises an exception out of the OK
    ''' handler instead of returning a response. The Validating handlers normally stop such text
    ''' before OK.
    ''' </summary>
    Private Function UpdateObject() As FunctionResponse
        myRules.TopBars.UseLn = optSpanL.Checked
        myRules.BotBars.UseLn = optSpanL.Checked
        '  Update Object data

        '  Top Bars
        '  ************************
        myRules.TopBars.ExtL.FracLen1 = CDbl(txtTB1LE.Text)
        myRules.TopBars.Int1.FracLen1 = CDbl(txtTB1LIL.Text)
        myRules.TopBars.Int2.FracLen1 = CDbl(txtTB1LIR.Text)
        myRules.TopBars.ExtL.Percent1 = CDbl(txtTB1PE.Text)
        myRules.TopBars.Int1.Percent1 = CDbl(txtTB1PIL.Text)
        myRules.TopBars.Int2.Percent1 = CDbl(txtTB1PIR.Text)

        myRules.TopBars.ExtL.FracLen2 = CDbl(txtTB2LE.Text)
        myRules.TopBars.Int1.FracLen2 = CDbl(txtTB2LIL.Text)
        myRules.TopBars.Int2.FracLen2 = CDbl(txtTB2LIR.Text)

        myRules.TopBars.ExtL.StartBend1 = GetBarEndFromComboItem(cboEndTop1)
        myRules.TopBars.ExtL.StartBend2 = GetBarEndFromComboItem(cboEndTop2)

        myRules.BotBars.UseLn = optSpanL.Checked
        myRules.BotBars.ExtL.FracLen2 = CDbl(txtBB1LE.Text)
        myRules.BotBars.Int1.FracLen2 = CDbl(txtBB1LIL.Text)
        myRules.BotBars.Int2.FracLen2 = CDbl(txtBB1LIR.Text)

        myRules.BotBars.ExtL.Percent2 = CDbl(txtBB1PE.Text)
        myRules.BotBars.Int1.Percent2 = CDbl(txtBB1PIL.Text)
        myRules.BotBars.Int2.Percent2 = CDbl(txtBB1PIR.Text)
        ' The first bottom percent is not edited directly but derived. A second percent of 30
        ' gives 70.
        myRules.BotBars.ExtL.Percent1 = 100 - myRules.BotBars.ExtL.Percent2
        myRules.BotBars.Int1.Percent1 = 100 - myRules.BotBars.Int1.Percent2
        myRules.BotBars.Int2.Percent1 = 100 - myRules.BotBars.Int2.Percent2

        ' Converts back to stored units, so 304.8 mm / 25.4 = 12. The factor is 1 or 25.4, never
        ' zero.
        myRules.BotBars.ExtL.MinLap = CDbl(txtBB2LE.Text) / myUnitFact
        myRules.BotBars.Int1.MinLap = CDbl(txtBB2LI.Text) / myUnitFact
        myRules.BotBars.ExtL.StartBend1 = GetBarEndFromComboItem(cboEndBot2)
        myRules.BotBars.ExtL.StartBend2 = GetBarEndFromComboItem(cboEndBot1)

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' SelectedIndex -1, meaning no selection, maps to Cut like index 0.
    ''' </summary>
    Private Function GetBarEndFromComboItem(ByVal inCbo As ComboBox) _
                                        As RebarEndCodes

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
    ''' Shared by all four bar-end combos. It repaints picMain so the hook shapes follow the
    ''' selection.
    ''' </summary>
    Private Sub cboEndBot2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEndTop1.SelectedIndexChanged, cboEndBot1.SelectedIndexChanged, cboEndTop2.SelectedIndexChanged, cboEndBot2.SelectedIndexChanged
        picMain.Invalidate()
    End Sub

    Private Sub CTL11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CTL11.Click
        ' The form closes only when UpdateObject reports OK, leaving the dialog open otherwise.
        If UpdateObject() = FunctionResponse.OK Then
            myResponse = UserResponseTypes.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes without calling UpdateObject, so no field is written to myRules.
    ''' </summary>
    Private Sub CTL12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CTL12.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Length fractions are limited to the range 0 to 0.4.
    ''' </summary>
    Private Sub ValidateLength(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtTB1LE.Validating, txtTB1LIL.Validating, txtTB1LIR.Validating, txtTB2LE.Validating, txtTB2LIL.Validating, txtTB2LIR.Validating, txtBB1LE.Validating, txtBB1LIL.Validating, txtBB1LIR.Validating
        ValidateNumberTextBox(sender, e, 0, 0.4)
    End Sub
    ''' <summary>
    ''' Percentages must lie between 0 and 100.
    ''' </summary>
    Private Sub ValidatePercentage(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtTB1PE.Validating, txtTB1PIL.Validating, txtTB1PIR.Validating, txtBB1PE.Validating, txtBB1PIL.Validating, txtBB1PIR.Validating
        ValidateNumberTextBox(sender, e, 0, 100)
    End Sub
    ''' <summary>
    ''' The maximum follows the display unit: 60 in, or 1524 mm in metric.
    ''' </summary>
    Private Sub ValidateLap(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtBB2LE.Validating, txtBB2LI.Validating
        ValidateNumberTextBox(sender, e, 0, 60 * myUnitFact)
    End Sub
    ''' <summary>
    ''' Validated runs only when Validating was not cancelled, so this clears any error icon left by
    ''' an earlier failed entry.
    ''' </summary>
    Private Sub txtMargin_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtTB1LE.Validated, txtTB1LIL.Validated, txtTB1LIR.Validated, txtTB2LE.Validated, txtTB2LIL.Validated, txtTB2LIR.Validated, txtBB1LE.Validated, txtBB1LIL.Validated, txtBB1LIR.Validated, txtTB1PE.Validated, txtTB1PIL.Validated, txtTB1PIR.Validated, txtBB1PE.Validated, txtBB1PIL.Validated, txtBB1PIR.Validated, txtBB2LE.Validated, txtBB2LI.Validated
        Dim aBox As Control = DirectCast(sender, Control)
        ErrorProvider1.SetError(aBox, "")

    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the offending box, and the ErrorProvider shows the message
    ''' returned by cApp.ValidateTextBox.
    ''' </summary>
    Private Sub ValidateNumberTextBox(ByVal sender As Object, ByVal e As CancelEventArgs, _
            ByVal inMinVal As Double, ByVal inMaxVal As Double)
        '********************************************************************
        Dim aErrMess As String = ""
        Dim aBox As Control = DirectCast(sender, Control)
        If Not cApp.ValidateTextBox(aBox, DataTypes.GenNumber, _
                inMinVal, inMaxVal, aErrMess) Then
            e.Cancel = True
            ErrorProvider1.SetError(aBox, aErrMess)
        End If
    End Sub

End Class
