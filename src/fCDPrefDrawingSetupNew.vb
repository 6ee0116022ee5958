' Lets the user edit the drawing-sheet preferences and previews them on a sample drawing. These
' cover sheet type and size, scale set and default view scales, margins, text, symbol and line
' sizes, view gaps and title block. Form_Load copies the stored setup into the controls. After
' that, the combo handlers update the zero-based current indexes, refill dependent lists and call
' UpdateDisplay, which reloads the text boxes from cAppDet.PrefMain in the sheet's display unit
' and rebuilds the preview. Lengths are stored in inches and converted with myUnitFactor on every
' read and write. The flags calledInternal and myInternal stop handlers from reacting to the
' form's own control changes, and OK writes the form back through UpdateObject.
Option Compare Text
Option Strict On
Option Explicit On

Imports SelteVo.CSINAControls
Public Class fCDPrefDrawingSetupNew

    ''' <summary>
    ''' Stays Ignore unless OK or Cancel is clicked, so closing the window any other way reports
    ''' Ignore through UserResponse.
    ''' </summary>
    Dim myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True while Form_Load runs. Only the four view-scale combo handlers check it, so filling
    ''' those lists during load does not overwrite the factors read from the preferences.
    ''' </summary>
    Dim myInternal As Boolean = True

    'drawing related
    Dim myDrawing As cDrawing
    ''' <summary>
    ''' Renders myDrawing inside picDrawing; UpdateDrawingDisplay gives it a new model on every
    ''' preview refresh.
    ''' </summary>
    Dim myViewer As cGrViewerDrawing
    Dim currDrgSizesID As Integer 'zero based
    Dim currDrgSize As Integer   'zero based
    Dim currDrgScalesID As Integer 'zero based
    Dim currDrgScale As Integer  'zero based

    ''' <summary>
    ''' Inches per display unit of the selected size type, for example 0.03937 for mm. A display
    ''' value times this gives the stored value, and a stored value divided by it gives the text
    ''' shown.
    ''' </summary>
    Dim myUnitFactor As Double
    ''' <summary>
    ''' Rounded form of myUnitFactor, used only to turn the inch limits of the Validating handlers
    ''' into display-unit limits.
    ''' </summary>
    Dim myApproxUnitFact As Double
    ''' <summary>
    ''' Decimal places shown for lengths; text, symbol and line sizes get one more.
    ''' </summary>
    Dim myNDigit As Integer
    Dim myDrgWid As Double
    Dim myDrgHt As Double

    'object related
    Dim myObjScales As sDODefObjScales


    ''' <summary>
    ''' True while the form sets selections itself, so the type, size, scale-type and title handlers
    ''' exit instead of treating the change as a user choice.
    ''' </summary>
    Dim calledInternal As Boolean
    ''' <summary>
    ''' Read only in Form_Load to enable OK, so it must be set before the form is shown.
    ''' </summary>
    Public AllowEditing As Boolean = True
    ''' <summary>
    ''' The four mySclID fields hold scale factors, not list positions. UpdateCurrentDrawingScales
    ''' maps each factor back to an index, so a choice survives a change of scale set when the new
    ''' set offers the same factor.
    ''' </summary>
    Dim mySclIDSlabPlan As Double
    Dim mySclIDSlabXS As Double
    Dim mySclIDBeamEle As Double
    Dim mySclIDBeamXs As Double

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        cApp.ConfromFormToZENLELIXStandards(Me)
        myViewer = New cGrViewerDrawing(picDrawing)
        With myViewer
            .ShowGrid = False
            .BackColor = picDrawing.BackColor
            .ShowHover = False
            .AutoPanOff = True
            .AllowSelect = False
        End With
        cboDrgTypes.Items.AddRange(cAppDet.DrgSizes.Captions(True))
        cboScaleTypes.Items.AddRange(cAppDet.DrgScales.Captions(True))
        ' Raised before the SelectedIndex assignments below so the type handlers return at once;
        ' UpdateCurrentDrawingSizes later reaches UpdateDisplay, which sets it back to False.
        calledInternal = True
        currDrgSizesID = cAppDet.PrefMain.Drg.Setup.DrgSizesID - 1          'currently selected drawing size ID zero based
        currDrgSize = cAppDet.PrefMain.Drg.Setup.DrgSizeID - 1              'currently selected drawing size index zero based
        currDrgScalesID = cAppDet.PrefMain.Drg.Setup.DrgScalesID - 1        'currently selected drawing scale ID zero based
        currDrgScale = cAppDet.PrefMain.Drg.Setup.DrgScaleID - 1            'currently selected drawing scale index zero based
        cboDrgTypes.SelectedIndex = currDrgSizesID
        cboScaleTypes.SelectedIndex = currDrgScalesID
        myDrgWid = cAppDet.PrefMain.Drg.Setup.GetWidth
        myDrgHt = cAppDet.PrefMain.Drg.Setup.GetHeight
        ' The active scale set is switched to the stored one before the caption-to-factor lookups
        ' further down.
        cAppDet.DrgScales.ScalesID = currDrgScalesID + 1
        cboTitle.Items.Add("Right")
        cboTitle.Items.Add("Right Small")
        cboTitle.Items.Add("Bottom")
        ' Maps the stored style onto the three list entries; any other style, User included, shows
        ' the first entry.
        Select Case cAppDet.PrefMain.Drg.Setup.TitleBlockStyle
            Case StdTitleBlockStyles.DrawingTitleRightFull
                cboTitle.SelectedIndex = 0
            Case StdTitleBlockStyles.DrawingTitleRight
                cboTitle.SelectedIndex = 1
            Case StdTitleBlockStyles.DrawingTitleBottom
                cboTitle.SelectedIndex = 2
            Case Else
                cboTitle.SelectedIndex = 0
        End Select

        'object settings
        myObjScales = cAppDet.PrefMain.Memb.GetDefObjScales()

        Dim prefO As cDetPreferance
        Dim prefC As cDetPreferance
        Dim slabPlan As String
        Dim slabSection As String
        Dim beamElevation As String
        Dim beamSection As String

        ' The slab and beam member preferences keep their default view scales as caption strings;
        ' GetFactor turns each into a numeric factor.
        prefO = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
        prefC = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam)
        slabPlan = CStr(prefO.Item("SlabPlan"))
        slabSection = CStr(prefO.Item("SlabSection"))
        beamElevation = CStr(prefC.Item("BeamElevation"))
        beamSection = CStr(prefC.Item("BeamSection"))

        mySclIDSlabPlan = cAppDet.DrgScales.GetFactor(slabPlan)
        mySclIDSlabXS = cAppDet.DrgScales.GetFactor(slabSection)
        mySclIDBeamEle = cAppDet.DrgScales.GetFactor(beamElevation)
        mySclIDBeamXs = cAppDet.DrgScales.GetFactor(beamSection)


        ' Sizes come before scales because UpdateDisplay calls ComputeUnitFactor, so myUnitFactor
        ' and myApproxUnitFact are set before any Validating handler divides by them.
        UpdateCurrentDrawingSizes()
        UpdateCurrentDrawingScales()
        mDetHelp.SetSafeHelp(Me, hlpMain, 808)
        cmdOK.Enabled = AllowEditing
        myInternal = False
    End Sub

    ''' <summary>
    ''' Read after the form closes; see myResponse.
    ''' </summary>
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property
#Region " drawing related "
    ''' <summary>
    ''' Resets only text, symbol and line sizes to those of a new sDODrawingSetup(0), writing
    ''' straight into the stored setup. UpdateDisplay then reloads every text box from the stored
    ''' setup, so unsaved edits in the other boxes are replaced too.
    ''' </summary>
    Private Sub cmdRestoreDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreDef.Click
        Dim myDef As New sDODrawingSetup(0)

        cAppDet.PrefMain.Drg.Setup.BasicTextH = myDef.BasicTextH
        cAppDet.PrefMain.Drg.Setup.BasicSymbH = myDef.BasicSymbH
        cAppDet.PrefMain.Drg.Setup.BasicLineTh = myDef.BasicLineTh
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Runs on a user pick of sheet type: keeps the size index inside the new list, refills the
    ''' sizes, then selects the scale set tied to the type.
    ''' </summary>
    Private Sub cboDrgTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrgTypes.SelectedIndexChanged
        If calledInternal Then Exit Sub
        currDrgSizesID = cboDrgTypes.SelectedIndex
        ' Clamps the kept size index to the new type's list. The largest allowed index is
        ' GetUpperBound, so an upper bound of 4 allows indexes 0 to 4.
        Dim item As Integer = cAppDet.DrgSizes.Item(currDrgSizesID + 1).Captions(True).GetUpperBound(0)
        If currDrgSize > item Then currDrgSize = item
        ' With calledInternal False, refilling the list and setting SelectedIndex here normally
        ' raises cboDrgSizes_SelectedIndexChanged, which resets margins and sizes to the presets
        ' for the new sheet.
        UpdateCurrentDrawingSizes()
        ' Sync Drg Scale

        Select Case currDrgSizesID + 1
            Case 1 : currDrgScalesID = 0
            Case 2 : currDrgScalesID = 1
            Case 3 : currDrgScalesID = 0
            Case 4 : currDrgScalesID = 2
        End Select
        ' Runs cboScaleTypes_SelectedIndexChanged when the index changes, refilling the view-scale
        ' lists; ScalesID is assigned below in either case.
        cboScaleTypes.SelectedIndex = currDrgScalesID
        cAppDet.DrgScales.ScalesID = currDrgScalesID + 1
    End Sub

    ''' <summary>
    ''' Applies preset margins, text, symbol and line sizes, title block size and view gaps by sheet
    ''' width, writing straight into cAppDet.PrefMain, then reloads the form.
    ''' </summary>
    Private Sub cboDrgSizes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrgSizes.SelectedIndexChanged
        If calledInternal Then Exit Sub
        currDrgSize = cboDrgSizes.SelectedIndex
        Dim fact As Double
        'get units and set unit factor
        fact = cAppDet.DrgSizes.Item(currDrgSizesID + 1).Items(currDrgSize + 1).Width
        ComputeUnitFactor()
        fact *= myUnitFactor


        ' Option Compare Text already makes "mm" match either case. Only mm sheets scale the
        ' presets by myUnitFactor; every other unit gets the fixed inch values of the Case Else.
        Select Case cAppDet.DrgSizes.Item(currDrgSizesID + 1).Units
            Case "mm", "MM"
                ' Cases are tested in order, so a boundary falls in the earlier tier. A 420 mm
                ' sheet gives 420 × 0.03937 = 16.5 in and takes the 12 To 20 tier; exactly 20 in
                ' takes 20 To 30.
                Select Case fact
                    Case Is >= 30
                        ' Example: 25 × 0.03937 = 0.984 in is stored, and UpdateDisplay divides it
                        ' back to show 25.0.
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 25 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 4 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 2 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.3 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 100 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 50 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 50 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 30 * myUnitFactor
                    Case 20 To 30
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 20 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 12 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 12 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 12 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 3 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 1.5 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.25 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 80 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 40 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 40 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 25 * myUnitFactor
                    Case 12 To 20
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 2.5 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 1.2 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 60 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 30 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 30 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 20 * myUnitFactor
                    Case Is < 12
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 15 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 10 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 1.8 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 1 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.11 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 50 * myUnitFactor
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 25 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 25 * myUnitFactor
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 15 * myUnitFactor
                End Select
            Case Else
                ' Fixed inch values, not scaled by myUnitFactor, used for in, ft, m, cm and any
                ' other unit.
                Select Case fact
                    Case Is >= 30
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 1
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 0.5
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 0.15
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 0.08
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.01
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 4
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 2
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 2
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 1.5
                    Case 20 To 30
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 0.75
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 0.5
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 0.13
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 0.06
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.008
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 3
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 1.5
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 1.5
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 1.2
                    Case 12 To 20
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 0.75
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 0.5
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 0.1
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 0.05
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.006
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 2.5
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 1.2
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 1.2
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 1
                    Case Is < 12
                        cAppDet.PrefMain.Drg.Setup.Margins.Left = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Top = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Right = 0.5
                        cAppDet.PrefMain.Drg.Setup.Margins.Bottom = 0.5
                        cAppDet.PrefMain.Drg.Setup.BasicTextH = 0.08
                        cAppDet.PrefMain.Drg.Setup.BasicSymbH = 0.03
                        cAppDet.PrefMain.Drg.Setup.BasicLineTh = 0.005
                        cAppDet.PrefMain.Drg.Setup.TitleBlockWid = 2
                        cAppDet.PrefMain.Drg.Setup.TitleBlockHt = 1
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = 1
                        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = 0.75
                End Select
        End Select


        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Only the view-scale lists depend on the scale set; sizes and margins are left alone.
    ''' </summary>
    Private Sub cboScaleTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleTypes.SelectedIndexChanged
        If calledInternal Then Exit Sub
        currDrgScalesID = cboScaleTypes.SelectedIndex
        UpdateCurrentDrawingScales()
    End Sub

    ''' <summary>
    ''' Refills the size list for the current type, reselects currDrgSize and refreshes. currDrgSize
    ''' must already fit the new list, as cboDrgTypes_SelectedIndexChanged ensures.
    ''' </summary>
    Private Sub UpdateCurrentDrawingSizes()
        cboDrgSizes.Items.Clear()
        cboDrgSizes.Items.AddRange(cAppDet.DrgSizes.Item(currDrgSizesID + 1).Captions(True))
        cboDrgSizes.SelectedIndex = currDrgSize
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Makes the chosen set active, gives all four view-scale lists its captions and reselects each
    ''' kept factor.
    ''' </summary>
    Private Sub UpdateCurrentDrawingScales()
        cAppDet.DrgScales.ScalesID = currDrgScalesID + 1
        cboSclBeamEle.Items.Clear()
        cboSclBeamXS.Items.Clear()
        cboSclSlabPlan.Items.Clear()
        cboSclSlabXS.Items.Clear()
        cboSclSlabPlan.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))
        cboSclSlabXS.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))
        cboSclBeamEle.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))
        cboSclBeamXS.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))

        ' GetIndex is one based. A failing lookup or out-of-range index skips the remaining
        ' selections and the exception is discarded, so those lists stay without a selection.
        Try
            ' After load these assignments also run the cboScl handlers, which read the factor
            ' back from the new position.
            cboSclSlabPlan.SelectedIndex = cAppDet.DrgScales.GetIndex(mySclIDSlabPlan) - 1
            cboSclSlabXS.SelectedIndex = cAppDet.DrgScales.GetIndex(mySclIDSlabXS) - 1
            cboSclBeamEle.SelectedIndex = cAppDet.DrgScales.GetIndex(mySclIDBeamEle) - 1
            cboSclBeamXS.SelectedIndex = cAppDet.DrgScales.GetIndex(mySclIDBeamXs) - 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Derives the conversion from the current type's Units. The match is case-insensitive under
    ''' Option Compare Text, and unknown units behave as inches. Example: mm gives 1/25.4 = 0.03937
    ''' in per unit with one decimal shown.
    ''' </summary>
    Private Sub ComputeUnitFactor()
        Try
            Dim mysz As sDODrawingSizes = cAppDet.DrgSizes.Item(currDrgSizesID + 1)
            Select Case mysz.Units
                Case "mm"
                    myNDigit = 1
                    myUnitFactor = 0.03937007874015748
                    myApproxUnitFact = 0.04
                Case "m"
                    myNDigit = 2
                    myUnitFactor = 39.37007874015748
                    myApproxUnitFact = 40
                Case "in"
                    myNDigit = 2
                    myUnitFactor = 1
                    myApproxUnitFact = 1
                Case "ft"
                    myNDigit = 2
                    myUnitFactor = 12
                    myApproxUnitFact = 12
                Case "cm"
                    myNDigit = 1
                    myUnitFactor = 0.39370078740157477
                    myApproxUnitFact = 0.4
                Case Else
                    myNDigit = 2
                    myUnitFactor = 1
                    myApproxUnitFact = 1
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills every box and unit label from the stored setup, not from the boxes' current text, and
    ''' then rebuilds the preview.
    ''' </summary>
    Private Function UpdateDisplay() As FunctionResponse
        Dim units As String
        Dim myH As Double
        Dim myW As Double
        units = cAppDet.DrgSizes.Item(currDrgSizesID + 1).Units

        ComputeUnitFactor()
        ' Both take the one-based type and size IDs; the results are divided by myUnitFactor below
        ' for display.
        myH = cAppDet.DrgSizes.GetDrawingHeight(currDrgSizesID + 1, currDrgSize + 1)
        myW = cAppDet.DrgSizes.GetDrawingWidth(currDrgSizesID + 1, currDrgSize + 1)


        'get the display 
        txtH.Text = FormatNumber(myH / myUnitFactor, myNDigit, , , TriState.False)
        txtW.Text = FormatNumber(myW / myUnitFactor, myNDigit, , , TriState.False)
        ' Only a "Custom" sheet may be edited, and UpdateDrawingSetup writes those two boxes back
        ' into the size table.
        If cboDrgSizes.Text = "Custom" Then
            txtH.Enabled = True
            txtW.Enabled = True
        Else
            txtH.Enabled = False
            txtW.Enabled = False
        End If
        lbldrgUnits10.Text = units
        lbldrgUnits11.Text = units
        lbldrgUnits42.Text = units
        lbldrgUnits45.Text = units
        lbldrgUnits46.Text = units
        lbldrgUnits47.Text = units
        lbldrgUnits48.Text = units
        lbldrgUnits49.Text = units
        lbldrgUnits110.Text = units
        lbldrgUnits111.Text = units
        lbldrgUnits112.Text = units
        lbldrgUnits113.Text = units
        ' One more decimal than lengths: with mm, 0.15748 / 0.03937 shows 4.00.
        txtTxtH.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicTextH / myUnitFactor, myNDigit + 1, , , TriState.False)
        txtSymbH.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicSymbH / myUnitFactor, myNDigit + 1, , , TriState.False)
        txtLineTh.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicLineTh / myUnitFactor, myNDigit + 1, , , TriState.False)
        txtBot.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.Margins.Bottom / myUnitFactor, myNDigit, , , TriState.False)
        txtLeft.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.Margins.Left / myUnitFactor, myNDigit, , , TriState.False)
        txtRight.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.Margins.Right / myUnitFactor, myNDigit, , , TriState.False)
        txtTop.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.Margins.Top / myUnitFactor, myNDigit, , , TriState.False)

        txtDrgNoPrefix.Text = cAppDet.PrefMain.Drg.Setup.DrgNoPrefix
        ' Silences the cboTitle handler while the title fields reload. The option buttons'
        ' handlers do not check this flag and still run EnableTitleControls and a preview.
        calledInternal = True
        ' Right-side styles show the title block width, and the bottom style shows its height.
        Select Case cboTitle.SelectedIndex
            Case 0
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockWid / myUnitFactor, myNDigit, , , TriState.False)
            Case 1
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockWid / myUnitFactor, myNDigit, , , TriState.False)
            Case 2
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockHt / myUnitFactor, myNDigit, , , TriState.False)
            Case Else
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockWid / myUnitFactor, myNDigit, , , TriState.False)
        End Select

        ' With ShowTitleBlock off, "none" is selected; otherwise ImportedTitle chooses between the
        ' user and predefined blocks.
        If cAppDet.PrefMain.Drg.Setup.ShowTitleBlock Then
            If cAppDet.PrefMain.Drg.Setup.ImportedTitle Then
                optBlockUser.Checked = True
            Else
                optBlockPre.Checked = True
            End If
        Else
            optBlockNone.Checked = True
        End If

        calledInternal = False

        txtDx.Text = FormatNumber(cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX / myUnitFactor, myNDigit, , , TriState.False)
        txtDy.Text = FormatNumber(cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY / myUnitFactor, myNDigit, , , TriState.False)
        UpdateDrawingDisplay()
    End Function
    '-----------
    Private Function UpdateDrawingDisplay() As FunctionResponse
        Try
            Dim displaysetup As sDODrawingSetup = UpdateDrawingSetup()
            myDrawing = New cDrawing("Sample", displaysetup)
            myViewer.GraphicModel = myDrawing
            myViewer.ResetView(True)
            myViewer.RefreshDisplay()
        Catch ex As Exception

        End Try
    End Function
#End Region

    ''' <summary>
    ''' Saves first so the response is OK only after the preferences hold the form's values.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the shared cApp sizes from the stored setup, because each preview wrote the form's
    ''' values into them. Values other handlers already wrote into cAppDet.PrefMain are not reverted
    ''' here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        cApp.CurrentTextSizeInInch = cAppDet.PrefMain.Drg.Setup.BasicTextH
        cApp.CurrentArrowSizeInInch = cAppDet.PrefMain.Drg.Setup.BasicSymbH
        cApp.CurrentLineThicknessInInch = cAppDet.PrefMain.Drg.Setup.BasicLineTh
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Function UpdateObject() As FunctionResponse
        'update drawing setup
        cAppDet.PrefMain.Drg.Setup = UpdateDrawingSetup()
        'update view preferance
        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX = (CDbl(txtDx.Text) * myUnitFactor)
        cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY = (CDbl(txtDy.Text) * myUnitFactor)

        ' Runs after Setup is replaced so the global scale and size sets follow the saved IDs.
        cAppDet.DrgScales.ScalesID = cAppDet.PrefMain.Drg.Setup.DrgScalesID
        cAppDet.DrgSizes.SizesID = cAppDet.PrefMain.Drg.Setup.DrgSizesID

        Dim prefO As cDetPreferance
        Dim prefC As cDetPreferance

        prefO = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
        prefC = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam)

        ' Stores the selected captions, the same strings Form_Load turns into factors;
        ' UpdateFromPrefs then applies them to the slab and beam default scales.
        prefO.Item("SlabPlan") = cboSclSlabPlan.Text
        prefO.Item("SlabSection") = cboSclSlabXS.Text
        prefC.Item("BeamElevation") = cboSclBeamEle.Text
        prefC.Item("BeamSection") = cboSclBeamXS.Text
        cAppDet.PrefMain.Memb.Slab.DefScales.UpdateFromPrefs(prefO)
        cAppDet.PrefMain.Memb.BeamRC.DefScales.UpdateFromPrefs(prefC)


    End Function

    ''' <summary>
    ''' Starts from the stored setup and lays the form's values over it, multiplying display values
    ''' by myUnitFactor. Preview and OK both use it.
    ''' </summary>
    Private Function UpdateDrawingSetup() As sDODrawingSetup
        Dim mydrg As sDODrawingSetup
        mydrg = cAppDet.PrefMain.Drg.Setup
        mydrg.DrgSizesID = currDrgSizesID + 1
        mydrg.DrgSizeID = currDrgSize + 1
        mydrg.DrgScalesID = currDrgScalesID + 1
        ' No handler in this form changes currDrgScale, so the scale ID loaded in Form_Load is
        ' written back as loaded.
        mydrg.DrgScaleID = currDrgScale + 1
        If cboDrgSizes.Text = "Custom" Then
            ' Custom width and height go into the shared size table on every call, preview
            ' refreshes included. Item and Items are both one based.
            cAppDet.DrgSizes.Item(mydrg.DrgSizesID).Items(mydrg.DrgSizeID).Width = CDbl(txtW.Text)
            cAppDet.DrgSizes.Item(mydrg.DrgSizesID).Items(mydrg.DrgSizeID).Height = CDbl(txtH.Text)
        End If
        ' Example with mm: 4.00 × 0.03937 = 0.157 in.
        mydrg.BasicSymbH = CDbl(txtSymbH.Text) * myUnitFactor
        mydrg.BasicTextH = CDbl(txtTxtH.Text) * myUnitFactor
        mydrg.BasicLineTh = CDbl(txtLineTh.Text) * myUnitFactor

        ' The border and title block are both shown unless "none" is chosen.
        mydrg.ShowBorder = Not optBlockNone.Checked
        mydrg.ShowTitleBlock = Not optBlockNone.Checked
        mydrg.DrgNoPrefix = txtDrgNoPrefix.Text
        mydrg.ImportedTitle = optBlockUser.Checked
        ' Only the dimension for the chosen style is updated, and the other keeps its stored
        ' value; with no selection the style is left as stored.
        Select Case cboTitle.SelectedIndex
            Case 0
                mydrg.TitleBlockStyle = StdTitleBlockStyles.DrawingTitleRightFull
                mydrg.TitleBlockWid = CDbl(txtTitle.Text) * myUnitFactor
            Case 1
                mydrg.TitleBlockStyle = StdTitleBlockStyles.DrawingTitleRight
                mydrg.TitleBlockWid = CDbl(txtTitle.Text) * myUnitFactor
            Case 2
                mydrg.TitleBlockStyle = StdTitleBlockStyles.DrawingTitleBottom
                mydrg.TitleBlockHt = CDbl(txtTitle.Text) * myUnitFactor
        End Select
        ' An imported title overrides any standard style chosen above.
        If mydrg.ImportedTitle Then
            mydrg.TitleBlockStyle = StdTitleBlockStyles.User
        End If

        mydrg.Margins.Bottom = CDbl(txtBot.Text) * myUnitFactor
        mydrg.Margins.Left = CDbl(txtLeft.Text) * myUnitFactor
        mydrg.Margins.Top = CDbl(txtTop.Text) * myUnitFactor
        mydrg.Margins.Right = CDbl(txtRight.Text) * myUnitFactor

        ' Published on every call, previews included, which is why Cancel resets them.
        cApp.CurrentTextSizeInInch = mydrg.BasicTextH
        cApp.CurrentArrowSizeInInch = mydrg.BasicSymbH
        cApp.CurrentLineThicknessInInch = mydrg.BasicLineTh
        Return mydrg
    End Function

    ''' <summary>
    ''' Shows the stored width or height for the picked style rather than what was typed, then
    ''' refreshes the preview.
    ''' </summary>
    Private Sub cboTitle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTitle.SelectedIndexChanged
        If calledInternal Then Exit Sub
        Select Case cboTitle.SelectedIndex
            Case 0
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockWid / myUnitFactor, myNDigit, , , TriState.False)
            Case 1
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockWid / myUnitFactor, myNDigit, , , TriState.False)
            Case 2
                txtTitle.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.TitleBlockHt / myUnitFactor, myNDigit, , , TriState.False)
        End Select

        UpdateDrawingDisplay()
    End Sub

    ''' <summary>
    ''' Switching options raises CheckedChanged on both buttons involved, so the preview is rebuilt
    ''' for each of them.
    ''' </summary>
    Private Sub optBlockPre_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBlockPre.CheckedChanged
        EnableTitleControls()
        UpdateDrawingDisplay()
    End Sub

    Private Sub optBlockUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBlockUser.CheckedChanged
        EnableTitleControls()
        UpdateDrawingDisplay()
    End Sub

    Private Sub optBlockNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBlockNone.CheckedChanged
        EnableTitleControls()
        UpdateDrawingDisplay()
    End Sub

    ''' <summary>
    ''' Style and size apply only to the predefined block, and import applies only to the user
    ''' block; "none" disables all of them.
    ''' </summary>
    Private Sub EnableTitleControls()
        cboTitle.Enabled = optBlockPre.Checked
        txtTitle.Enabled = optBlockPre.Checked
        lblTitleSize.Enabled = optBlockPre.Checked
        lbldrgUnits113.Enabled = optBlockPre.Checked
        cmdImportBorder.Enabled = optBlockUser.Checked
    End Sub

    ''' <summary>
    ''' On OK the imported view and client area go straight into the stored setup and the title is
    ''' marked imported; any other response clears ImportedTitle.
    ''' </summary>
    Private Sub cmdImportBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportBorder.Click
        Dim myfrm As New fCDFileImportDrawingTitle
        myfrm.ShowDialog()
        If myfrm.Userresponse = UserResponseTypes.OK Then
            cAppDet.PrefMain.Drg.Setup.ImportedTitleView = myfrm.GetTitleView
            cAppDet.PrefMain.Drg.Setup.ImportedTitle = True
            cAppDet.PrefMain.Drg.Setup.ImportedClinetArea = myfrm.GetClinetRectangle
            UpdateDrawingDisplay()
        Else
            cAppDet.PrefMain.Drg.Setup.ImportedTitle = False
        End If
        myfrm.Dispose()
    End Sub

    ''' <summary>
    ''' GetFactor takes a one-based position here and a caption in Form_Load; either way it returns
    ''' a factor from the active set.
    ''' </summary>
    Private Sub cboSclBeamEle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSclBeamEle.SelectedIndexChanged
        If myInternal Then Exit Sub
        mySclIDBeamEle = cAppDet.DrgScales.GetFactor(cboSclBeamEle.SelectedIndex + 1)
    End Sub

    Private Sub cboSclBeamXS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSclBeamXS.SelectedIndexChanged
        If myInternal Then Exit Sub
        mySclIDBeamXs = cAppDet.DrgScales.GetFactor(cboSclBeamXS.SelectedIndex + 1)
    End Sub

    Private Sub cboSclSlabPlan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSclSlabPlan.SelectedIndexChanged
        If myInternal Then Exit Sub
        mySclIDSlabPlan = cAppDet.DrgScales.GetFactor(cboSclSlabPlan.SelectedIndex + 1)
    End Sub

    Private Sub cboSclSlabXS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSclSlabXS.SelectedIndexChanged
        If myInternal Then Exit Sub
        mySclIDSlabXS = cAppDet.DrgScales.GetFactor(cboSclSlabXS.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Clears the error mark and rebuilds the preview. Validated follows only a Validating that was
    ''' not cancelled, so only accepted values reach the preview.
    ''' </summary>
    Private Sub txtMargin_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBot.Validated, txtTop.Validated, txtLeft.Validated, txtRight.Validated, txtTitle.Validated, txtSymbH.Validated, txtTxtH.Validated, txtDx.Validated, txtDy.Validated, txtH.Validated, txtW.Validated, txtLineTh.Validated
        With CType(sender, Control)
            ErrorProvider1.SetError(CType(sender, Control), "")
        End With
        'Update display when focus changes
        UpdateDrawingDisplay()
    End Sub


    ''' <summary>
    ''' Limits are inches divided by myApproxUnitFact to give display units: margins may be 0 to 10
    ''' in, or 0 to 10 / 0.04 = 250 for mm.
    ''' </summary>
    Private Sub txtMargin_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtBot.Validating, txtTop.Validating, txtLeft.Validating, txtRight.Validating

        ValidateNumberTextBox(sender, e, 0, 10 / myApproxUnitFact)
    End Sub
    Private Sub txtTitle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtTitle.Validating

        ' 1 to 10 in; with mm, 25 to 250.
        ValidateNumberTextBox(sender, e, 1 / myApproxUnitFact, 10 / myApproxUnitFact)
    End Sub

    Private Sub txtSizes_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtTxtH.Validating, txtSymbH.Validating
        ' 0.01 to 1 in; with mm, 0.25 to 25.
        ValidateNumberTextBox(sender, e, 0.01 / myApproxUnitFact, 1 / myApproxUnitFact)
    End Sub
    Private Sub txtLineTh_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtLineTh.Validating
        ' 0.001 to 0.1 in; with mm, 0.025 to 2.5.
        ValidateNumberTextBox(sender, e, 0.001 / myApproxUnitFact, 0.1 / myApproxUnitFact)
    End Sub

    Private Sub txtGaps_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtDx.Validating, txtDy.Validating
        ' 0.25 to 6 in; with ft, 0.25 / 12 = 0.021 to 0.5.
        ValidateNumberTextBox(sender, e, 0.25 / myApproxUnitFact, 6 / myApproxUnitFact)
    End Sub

    Private Sub txtDrgSize_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
    txtH.Validating, txtW.Validating
        ' 8 to 100 in; with mm, 200 to 2500; with m, 0.2 to 2.5.
        ValidateNumberTextBox(sender, e, 8 / myApproxUnitFact, 100 / myApproxUnitFact)
    End Sub

    ''' <summary>
    ''' Checks the box as a general number within the limits. On failure it cancels, so focus stays
    ''' and Validated does not run, and shows the message beside the box.
    ''' </summary>
    Private Sub ValidateNumberTextBox(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs, ByVal inMinVal As Double, ByVal inMaxVal As Double)
        Dim errormsg As String = ""
        With CType(sender, Control)
            If Not cApp.ValidateTextBox(CType(sender, Control), DataTypes.GenNumber, inMinVal, inMaxVal, errormsg) Then
                e.Cancel = True
                ErrorProvider1.SetError(CType(sender, Control), errormsg)
            End If
        End With

    End Sub
End Class
