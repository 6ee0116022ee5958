' Dialog that edits a 2D drawing view's caption, sub-caption, scale and basic text, symbol and
' line sizes. Setting GRView2D stores the view and fills the controls: unit factors come from the
' sheet size's units, the scale list is built, and UpdateDisplay copies the view's values into the
' form in sheet units. The controls are written back to the view only on OK, through UpdateObject,
' and Cancel leaves the view as it was. A view holding only tables uses a fixed percentage list
' instead of the configured scale set.
Option Compare Text
Option Strict Off
Option Explicit On

Public Class fCDEditViewProperties

    ''' <summary>
    ''' Stays Ignore unless the OK or Cancel button closes the form.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    ''' <summary>
    ''' Zero-based position of the sheet size set, so every lookup adds 1.
    ''' </summary>
    Private currDrgSizesID As Integer
    Private currDrgScalesID As Integer
    ''' <summary>
    ''' Zero-based index into cboDrgScales, written back as the view's scale on OK. It is -1 when
    ''' the view's scale matched no entry.
    ''' </summary>
    Private currDrgScale As Integer
    ''' <summary>
    ''' True while code fills or selects in the combo, so the selection handler does not overwrite
    ''' currDrgScale.
    ''' </summary>
    Private calledInternal As Boolean
    ''' <summary>
    ''' Inches per sheet unit ("in" gives 1, "ft" gives 12). View sizes are divided by it for
    ''' display and multiplied by it on save.
    ''' </summary>
    Private myUnitFactor As Double = 1
    ''' <summary>
    ''' Rounded form of myUnitFactor, used only to scale the validation ranges.
    ''' </summary>
    Private myApproxUnitFact As Double = 1
    Private myNDigit As Integer = 2 ' number of digits


    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True

        cApp.ConfromFormToZENLELIXStandards(Me)

        Me.Text = " View Properties"

        myInternal = False
        mDetHelp.SetSafeHelp(Me, Me.hlpMain, 819)
    End Sub

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Private myView As cGrView2D
    Public Property GRView2D() As cGrView2D
        Get
            Return Me.myView
        End Get
        Set(ByVal value As cGrView2D)
            myView = value
            ' Rebuilds every control from the view, so the value must not be Nothing;
            ' UpdateCurrentDrawingScales reads it at once.
            InitializeDisplay()
        End Set
    End Property


    Private Function InitializeDisplay() As FunctionResponse

        Try
            ' currDrgSizesID is the sheet setup's size set, zero-based, and the collection starts
            ' at 1. If the lookup fails, the unit fields keep their present values.
            currDrgSizesID = cAppDet.PrefMain.Drg.Setup.DrgSizesID - 1
            Dim sinfo As sDODrawingSizes = cAppDet.DrgSizes.Item(currDrgSizesID + 1)

            With sinfo
                ' For "mm", a stored 0.1 in shows as 0.1 / (1/25.4) = 2.54 with 2 decimals.
                Select Case .Units
                    Case "mm"
                        myNDigit = 2
                        myUnitFactor = 1 / 25.4
                        myApproxUnitFact = 0.04
                    Case "m"
                        myNDigit = 4
                        myUnitFactor = 100 / 2.54
                        myApproxUnitFact = 40
                    Case "in"
                        myNDigit = 3
                        myUnitFactor = 1
                        myApproxUnitFact = 1
                    Case "ft"
                        myNDigit = 4
                        myUnitFactor = 12
                        myApproxUnitFact = 12
                    Case "cm"
                        myNDigit = 2
                        myUnitFactor = 1 / 2.54
                        myApproxUnitFact = 0.4
                    Case Else
                        myNDigit = 3
                        myUnitFactor = 1
                        myApproxUnitFact = 1
                End Select
            End With
        Catch ex As Exception
        End Try

        ' Suppresses cboDrgScales_SelectedIndexChanged while the list is rebuilt and selected.
        calledInternal = True

        currDrgScalesID = cAppDet.PrefMain.Drg.Setup.DrgScalesID - 1
        ' Default index for the configured scale set; UpdateDisplay then replaces it with the
        ' view's own scale position.
        currDrgScale = 7

        Me.UpdateCurrentDrawingScales()

        calledInternal = False

    End Function
    Private Function UpdateDisplay() As FunctionResponse

        Me.txtCaption.Text = Me.myView.Caption
        If Me.myView.SubCaption = "" Then
            Me.txtSubCap.Text = "<View Scale>"
        Else
            Me.txtSubCap.Text = Me.myView.SubCaption
        End If

        Dim ndx As Integer


        ' A view with ScaleFactor 0.5 gives factorInv 2, so 200 selects ndx 7, combo item "200%".
        ' A percentage not in the list leaves ndx 0, which clears the selection.
        Dim factorInv As Double = 1 / Me.myView.ScaleFactor


        ndx = 0
        If Me.myView.View2D.CheckOnlyHasTables Then
            Select Case CInt(factorInv * 100)
                Case 10
                    ndx = 1
                Case 25
                    ndx = 2
                Case 50
                    ndx = 3
                Case 75
                    ndx = 4
                Case 100
                    ndx = 5
                Case 150
                    ndx = 6
                Case 200
                    ndx = 7
                Case 300
                    ndx = 8
                Case 400
                    ndx = 9
            End Select
        Else
            ' GetIndex's result is treated as one-based, hence the ndx - 1 below.
            ndx = cAppDet.DrgScales.GetIndex(1 / factorInv)
        End If

        ' An out-of-range index is swallowed, leaving the selection and currDrgScale as
        ' UpdateCurrentDrawingScales set them.
        Try
            Me.cboDrgScales.SelectedIndex = ndx - 1
            currDrgScale = ndx - 1
        Catch ex As Exception
        End Try

        ' Group digits are off, so the text has no thousands separators when CDbl reads it back in
        ' UpdateObject.
        Me.txtTxtH.Text = FormatNumber(Me.myView.BasicTextH / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)
        Me.txtSymbol.Text = FormatNumber(Me.myView.BasicSymbH / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)
        Me.txtLineThickness.Text = FormatNumber(Me.myView.BasicLineTh / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)

        Dim myUnit As String = cAppDet.DrgSizes.Item(currDrgSizesID + 1).Units
        Me.lblDrgUnits2.Text = myUnit
        Me.lblDrgUnits3.Text = myUnit
        Me.lblDrgUnits5.Text = myUnit

    End Function
    Private Function UpdateObject() As FunctionResponse

        Dim idx As Integer
        Dim tmpFac As Double
        With Me.myView


            .Caption = Me.txtCaption.Text
            ' Reverses UpdateDisplay: the placeholder shown for an empty sub-caption is saved as
            ' empty again.
            If Me.txtSubCap.Text = "<View Scale>" Then
                .SubCaption = ""
            Else
                .SubCaption = Me.txtSubCap.Text
            End If
            .UnitsType = cAppDet.PrefMain.Drg.Setup.DrgSizeUnits

            If Me.myView.View2D.CheckOnlyHasTables Then
                ' Inverse of UpdateDisplay's mapping. Combo index 6 ("200%") gives idx 7 and
                ' tmpFac 2, so ScaleFactor becomes 0.5. An index of -1 leaves tmpFac at 1.
                idx = currDrgScale + 1
                tmpFac = 1
                Select Case idx
                    Case 1
                        tmpFac = 0.1
                    Case 2
                        tmpFac = 0.25
                    Case 3
                        tmpFac = 0.5
                    Case 4
                        tmpFac = 0.75
                    Case 5
                        tmpFac = 1
                    Case 6
                        tmpFac = 1.5
                    Case 7
                        tmpFac = 2
                    Case 8
                        tmpFac = 3
                    Case 9
                        tmpFac = 4
                End Select
                .ScaleFactor = 1 / tmpFac
            Else
                ' Uses the same one-based offsets as UpdateCurrentDrawingScales' list, so the
                ' combo index maps straight to a scale item.
                .ScaleFactor = cAppDet.DrgScales.Item(currDrgScalesID + 1).Items(currDrgScale + 1).Factor
            End If
            ' Converts sheet units back to inches: 2.54 mm times 1/25.4 gives 0.1.
            .BasicTextH = CDbl(Me.txtTxtH.Text) * myUnitFactor
            .BasicSymbH = CDbl(Me.txtSymbol.Text) * myUnitFactor
            .BasicLineTh = CDbl(Me.txtLineThickness.Text) * myUnitFactor

        End With

    End Function
    Private Sub UpdateCurrentDrawingScales()
        Me.cboDrgScales.Items.Clear()

        If Me.myView.View2D.CheckOnlyHasTables Then
            Me.cboDrgScales.Items.AddRange(New String() {"10%", "25%", "50%", "75%", "100%", "150%", "200%", "300%", "400%"})
            currDrgScale = 4
        Else
            Me.cboDrgScales.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))
        End If
        Me.cboDrgScales.SelectedIndex = currDrgScale
        Me.UpdateDisplay()
    End Sub

    Private Sub cboDrgScales_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrgScales.SelectedIndexChanged
        If calledInternal = True Then Exit Sub
        ' Records the user's pick, which UpdateObject reads only when OK is clicked.
        currDrgScale = Me.cboDrgScales.SelectedIndex

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Writes the controls into the view before reporting OK, so the caller sees the edited
        ' view.
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes without calling UpdateObject, so nothing typed reaches the view.
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub


    Private Sub ValidateNumberTextBox(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs, _
    ByVal inMinVal As Double, ByVal inMaxVal As Double)
        Dim errorMessage As String = ""
        Dim NumberTextBox As Control = CType(sender, Control)
        If cApp.ValidateTextBox(NumberTextBox, DataTypes.GenNumber, _
            inMinVal, inMaxVal, errorMessage) = False Then
            ' Cancelling keeps focus in the box until its value falls inside the range.
            e.Cancel = True
            Me.ErrorProvider1.SetError(NumberTextBox, errorMessage)
        End If
    End Sub

    Private Sub txtLineThickness_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLineThickness.Validating
        ' For "mm" (factor 0.04), the line thickness must lie between 0.025 and 2.5.
        Me.ValidateNumberTextBox(sender, e, 0.001 / myApproxUnitFact, 0.1 / myApproxUnitFact)
    End Sub
    Private Sub txtSymbol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSymbol.Validating
        Me.ValidateNumberTextBox(sender, e, 0.01 / myApproxUnitFact, 1 / myApproxUnitFact)
    End Sub
    Private Sub txtTxtH_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTxtH.Validating
        Me.ValidateNumberTextBox(sender, e, 0.01 / myApproxUnitFact, 1 / myApproxUnitFact)
    End Sub

    ''' <summary>
    ''' One handler for all three boxes clears the error left by a failed validation.
    ''' </summary>
    Private Sub txtLineThickness_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLineThickness.Validated, txtSymbol.Validated, txtTxtH.Validated

        Dim TextBoxVariable As Control = CType(sender, Control)
        Me.ErrorProvider1.SetError(TextBoxVariable, "")

    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        ' Sizes return to the preference defaults, while the scale is re-derived from the view's
        ' current ScaleFactor rather than reset.
        Me.txtTxtH.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicTextH / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)
        Me.txtSymbol.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicSymbH / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)
        Me.txtLineThickness.Text = FormatNumber(cAppDet.PrefMain.Drg.Setup.BasicLineTh / myUnitFactor, myNDigit, TriState.UseDefault, TriState.UseDefault, TriState.False)

        If Me.myView.View2D.CheckOnlyHasTables Then
            ' A ScaleFactor of 2 gives "50%", found at index 2. A value with no exact match gives
            ' -1.
            currDrgScale = Me.cboDrgScales.FindStringExact(CStr(CInt(100 / Me.myView.ScaleFactor)) & "%")
        Else
            currDrgScale = cAppDet.DrgScales.GetIndex(Me.myView.ScaleFactor) - 1
        End If


        ' calledInternal is False here, so the selection handler also runs and stores the same
        ' index.
        Me.cboDrgScales.SelectedIndex = currDrgScale

    End Sub
End Class
