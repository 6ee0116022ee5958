' Lets the user send drawing sheets to the printer: the current drawing, every live drawing, or
' drawings picked by caption from a list. Loading fills the printer, paper and orientation
' controls from the drawing print document's settings while myInternal is raised, so the change
' handlers stay quiet until the form is ready. After that, each handler writes the user's choice
' straight into myPs. PrintDrawings puts myPs on that document, switches the application output
' device to the printer, hands each drawing to the cGrPrinterDrawing object in turn and then
' switches back. Option Compare Text makes the string comparisons here case-insensitive, including
' printer names, unit names and drawing captions.
Option Compare Text

Imports System.Drawing.Printing

Public Class fCDFilePrintDrawings


#Region " Form Level Constants and Variables "

    Dim myDrawing As cDrawing
    Dim myDrgs As cDrawings
    ''' <summary>
    ''' Captions of the live drawings, kept from index 1 upward; slot 0 is left empty.
    ''' </summary>
    Dim myDrgList() As String
    ''' <summary>
    ''' Selected captions, using the same 1-based layout, so an upper bound of 0 means nothing is
    ''' selected.
    ''' </summary>
    Dim mySelList() As String

    Dim myDrgPrinter As cGrPrinterDrawing

    ''' <summary>
    ''' Inches per drawing unit, so a size in inches divided by it gives the size in the drawing's
    ''' units.
    ''' </summary>
    Dim myUnitFactor As Double
    Dim myApproxUnitFact As Double
    Dim myNDigit As Integer

    Dim myPs As Drawing.Printing.PrinterSettings

    Dim myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' While True, every change handler returns at once, so filling the lists and option buttons
    ''' does not write back into myPs.
    ''' </summary>
    Dim myInternal As Boolean = True

    ''' <summary>
    ''' PaperSize objects stored in the same order as the cboPaperSize items, so a combo index can
    ''' be used directly as an array index.
    ''' </summary>
    Dim myPapSizes() As Object
    Dim myPapSources() As Object

#End Region

#Region "  "
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Raised before any control is filled; it is cleared only at the end of Load.
        myInternal = True
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "Print Drawings: Initializing..."

        cApp.ConfromFormToZENLELIXStandards(Me)

        Me.Cursor = Cursors.WaitCursor
        EnableButtons(False)
        Me.Refresh()

        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor

        Me.Cursor = Cursors.WaitCursor
        myPs = cApp.PrintDocDrg.PrinterSettings
        myDrgs = cAppDet.Drawings
        Dim j As Integer
        Dim nD As Integer
        For j = 0 To myDrgs.Count - 1
            If myDrgs.Item(j).Alive Then
                nD = nD + 1
                ' The array grows by one for each live drawing, so the first live caption lands in
                ' slot 1.
                ReDim Preserve myDrgList(nD)
                myDrgList(nD) = myDrgs.Item(j).Caption
            End If
        Next
        ' Starts the selection empty (upper bound 0), which PrintDrawings reports as "No Drawings
        ' are selected."
        ReDim mySelList(0)

        ' One printer object is bound to the shared print document and reused for every drawing
        ' printed from this form.
        myDrgPrinter = New cGrPrinterDrawing(cApp.PrintDocDrg)


        Call InitializeDisplay()

        EnableButtons(True)

        Me.Cursor = Cursors.Default
        Me.Refresh()
        ' From here on, control changes update myPs.
        myInternal = False

        Call mDetHelp.SetSafeHelp(Me, hlpMain, 833)

        Me.Text = "Print Drawings"
    End Sub


    ''' <summary>
    ''' Must be set before the form loads, because InitializeDisplay reads it to decide whether the
    ''' Current option is offered.
    ''' </summary>
    Public WriteOnly Property CurrentDrawing() As cDrawing
        Set(ByVal Value As cDrawing)
            myDrawing = Value
        End Set
    End Property
#End Region

    Private Sub fCDGenPrintDrawings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Cursor = Cursors.Default
    End Sub

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property

    ''' <summary>
    ''' Fills the printer list, the paper lists, the orientation and the drawing size labels. Any
    ''' exception is swallowed, so the controls filled before the failure stay filled.
    ''' </summary>
    Private Function InitializeDisplay() As FunctionResponse
        Try
            Dim i As Integer
            ' Stays -1 when the saved printer name is not among the installed printers, so no
            ' printer appears selected.
            Dim cIndex As Integer = -1
            Dim col As Drawing.Printing.PrinterSettings.StringCollection
            col = Drawing.Printing.PrinterSettings.InstalledPrinters
            For i = 0 To col.Count - 1
                cboPrinter.Items.Add(col.Item(i))
                ' Under Option Compare Text this match ignores case.
                If col.Item(i) = myPs.PrinterName Then cIndex = i
            Next
            cboPrinter.SelectedIndex = cIndex

            Call UpdatePaperSizeSource()
            optLandscape.Checked = myPs.DefaultPageSettings.Landscape
            picLandscape.Visible = optLandscape.Checked
            picPortrait.Visible = Not optLandscape.Checked


            ' Next Set Units     
            Call ComputeUnitFactor()  ' specific to units we would like to work with.

            ' Without a current drawing the Current option is disabled, so PrintDrawings only
            ' reaches the current-drawing path when myDrawing is set.
            If Not (myDrawing Is Nothing) Then
                optCurrent.Checked = True
            Else
                optCurrent.Enabled = False
                optAll.Checked = True
            End If

            Dim DrgW As Double, DrgH As Double
            ' Example: a width of 11 with units "mm" is 11 / (1 / 25.4) = 279.4, shown with one
            ' digit as "Width 279.4 mm".
            DrgW = cAppDet.PrefMain.Drg.Setup.GetWidth() / myUnitFactor
            DrgH = cAppDet.PrefMain.Drg.Setup.GetHeight() / myUnitFactor

            lblDrgW.Text = "Width " & FormatNumber(DrgW, myNDigit, , , TriState.False) & " " & cAppDet.PrefMain.Drg.Setup.DrgUnits
            lblDrgH.Text = "Height " & FormatNumber(DrgH, myNDigit, , , TriState.False) & " " & cAppDet.PrefMain.Drg.Setup.DrgUnits
        Catch ex As Exception
        End Try
    End Function

    Private Function ComputeUnitFactor()
        Try
            ' The match ignores case. A unit not listed falls to Case Else and is treated as
            ' inches with two digits.
            Select Case cAppDet.PrefMain.Drg.Setup.DrgUnits
                Case "mm"
                    myNDigit = 1
                    ' 25.4 mm make an inch, so one millimetre is 1/25.4 inch. The "m" and "cm"
                    ' factors follow the same rule.
                    myUnitFactor = 1 / 25.4
                    myApproxUnitFact = 1 / 25
                Case "m"
                    myNDigit = 2
                    myUnitFactor = 39.37
                    myApproxUnitFact = 1 / 40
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
                    myUnitFactor = 1 / 2.54
                    myApproxUnitFact = 1 / 2.5
                Case Else
                    myNDigit = 2
                    myUnitFactor = 1
                    myApproxUnitFact = 1
            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reloads the size and source lists from myPs, showing the size it holds. When this runs
    ''' after loading, setting SelectedIndex fires the change handlers, which set the page settings
    ''' to that size and the first source.
    ''' </summary>
    Private Function UpdatePaperSizeSource() As FunctionResponse
        Try
            Dim i As Integer

            cboPaperSize.Items.Clear()
            Dim pa As Drawing.Printing.PrinterSettings.PaperSizeCollection
            Dim cIndex As Integer = -1
            pa = myPs.PaperSizes
            ' Sized one slot larger than the list. The loop fills slots 0 to Count - 1, matching
            ' the combo positions.
            ReDim myPapSizes(pa.Count)
            For i = 0 To pa.Count - 1
                cboPaperSize.Items.Add(pa.Item(i).PaperName)
                cIndex = cIndex + 1
                myPapSizes(cIndex) = myPs.PaperSizes(i)
            Next
            ' The size myPs holds is shown, so what is shown is what is printed; -1 (no selection)
            ' when its name is not in the list.
            cboPaperSize.SelectedIndex = cboPaperSize.Items.IndexOf(myPs.DefaultPageSettings.PaperSize.PaperName)


            cboPaperSource.Items.Clear()
            cIndex = -1
            Dim pc As Drawing.Printing.PrinterSettings.PaperSourceCollection
            pc = myPs.PaperSources
            ReDim myPapSources(pc.Count)
            For i = 0 To pc.Count - 1
                cboPaperSource.Items.Add(pc.Item(i).SourceName)
                cIndex = cIndex + 1
                myPapSources(cIndex) = myPs.PaperSources(i)
            Next
            ' The first source is always the one shown after a reload, whatever source myPs held
            ' before.
            cboPaperSource.SelectedIndex = 0

        Catch ex As Exception
        End Try
    End Function

#Region "Other Form Controls"
    Private Sub cboPaperSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPaperSize.SelectedIndexChanged
        ' With no selection SizeIndex is -1, the array lookup throws, and the Catch leaves the
        ' page's paper size as it was.
        If myInternal Then Exit Sub
        Dim SizeIndex As Integer = cboPaperSize.SelectedIndex
        Try
            myPs.DefaultPageSettings.PaperSize = CType(myPapSizes(SizeIndex), Printing.PaperSize)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboPaperSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPaperSource.SelectedIndexChanged
        If myInternal Then Exit Sub
        Dim SrcIndex As Integer = cboPaperSource.SelectedIndex
        Try
            myPs.DefaultPageSettings.PaperSource = CType(myPapSources(SrcIndex), Printing.PaperSource)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPrinter.SelectedIndexChanged
        If myInternal Then Exit Sub
        ' The name is set on both the print document's settings and myPs, so the two agree
        ' whichever one is read later.
        cApp.PrintDocDrg.PrinterSettings.PrinterName = cboPrinter.Text
        myPs.PrinterName = cboPrinter.Text
        ' Paper sizes and sources depend on the printer, so both lists are rebuilt. Because
        ' myInternal is False, the reselection also pushes the new size and source into myPs.
        UpdatePaperSizeSource()
    End Sub

    Private Sub optLandscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLandscape.Click
        If myInternal Then Exit Sub
        myPs.DefaultPageSettings.Landscape = True
        Me.picLandscape.Visible = True
        Me.picPortrait.Visible = False
    End Sub

    Private Sub optPortrait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPortrait.Click
        If myInternal Then Exit Sub
        myPs.DefaultPageSettings.Landscape = False
        Me.picLandscape.Visible = False
        Me.picPortrait.Visible = True
    End Sub
#End Region

#Region "Buttons"
    Private Sub btnStartPrinting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartPrinting.Click
        Try
            Call PrintDrawings()
        Catch ex As Exception
            Call cApp.HandleException(ex, "PrintDrawings", "Drawing Sheets Could Not be Printed.", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Warning)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The print loops read this flag after each Application.DoEvents, so a click during
        ' printing stops them at the next drawing.
        cApp.UserAction = UserResponseTypes.Cancel
        EnableButtons(True)
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Checking the option also fires optSelected_CheckedChanged, which enables this button.
        optSelected.Checked = True
        Dim fSel As New fCDGenListSelection
        With fSel
            .SetDataList(myDrgList)
            .Text = " Select Drawings to Print"
            .chkNewDrg.Visible = False
            .ShowDialog()
            If .UserResponse = UserResponseTypes.OK Then
                ' The earlier selection is replaced only when the dialog returns OK; cancelling
                ' keeps it.
                mySelList = .GetSelectedList
            End If
        End With
    End Sub

    Private Sub optSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelected.CheckedChanged
        btnSelect.Enabled = optSelected.Checked
    End Sub

#End Region

    Private Function PrintDrawings() As FunctionResponse
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim nPrinted As Integer

        ' Reset first so a Cancel left over from an earlier run does not stop this one at its
        ' first drawing.
        cApp.UserAction = UserResponseTypes.OK

        cApp.PrintDocDrg.PrinterSettings = myPs
        ' The document prints with its own page settings, so it takes the paper and orientation chosen.
        cApp.PrintDocDrg.DefaultPageSettings = myPs.DefaultPageSettings
        myDrgPrinter.PrinterDocument = cApp.PrintDocDrg

        If optCurrent.Checked Then
            ' A current drawing with no live graphic objects is skipped silently, and the status
            ' label is left unchanged.
            If myDrawing.GrObjects.AliveCount > 0 Then
                Me.lblStatus.Text = "Printing Drawing: "
                Me.Refresh()
                cApp.OutputDevice = OutputDevices.Printer
                ' Called after each output-device switch, here and again after switching back to
                ' GDIPlus, so the drawing's view properties are set under the current device.
                myDrawing.AssignViewPropsFromViewOpts()
                myDrgPrinter.GraphicModel = myDrawing
                If myDrgPrinter.Print = FunctionResponse.OK Then
                    Me.lblStatus.Text = "Ready"
                Else
                    Me.lblStatus.Text = "Drawing Sheet could NOT be printed!"
                End If
                cApp.OutputDevice = OutputDevices.GDIPlus
                myDrawing.AssignViewPropsFromViewOpts()
            End If
        ElseIf optAll.Checked Then
            EnableButtons(False)
            Me.prgMain.Minimum = 0
            Me.prgMain.Maximum = myDrgs.Count
            Me.prgMain.Visible = True
            cApp.OutputDevice = OutputDevices.Printer
            ' Counts only live drawings, for the "n of k" label. For example, with 3 live drawings
            ' out of 5, the second one printed shows "Printing Drawing: 2 of 3".
            k = myDrgs.AliveCount
            For i = 0 To myDrgs.Count - 1
                If myDrgs.Item(i).Alive Then
                    If myDrgs.Item(i).GrObjects.AliveCount >= 0 Then
                        nPrinted = nPrinted + 1
                        Me.prgMain.Value = nPrinted
                        Me.lblStatus.Text = "Printing Drawing: " & nPrinted.ToString & " of " & k.ToString
                        myDrgs.Item(i).AssignViewPropsFromViewOpts()
                        myDrgPrinter.GraphicModel = myDrgs.Item(i)
                        If myDrgPrinter.Print = FunctionResponse.OK Then
                        Else
                        End If
                        ' Lets pending clicks, including Cancel, run between drawings, since
                        ' printing happens on the UI thread.
                        Application.DoEvents()
                        If cApp.UserAction = UserResponseTypes.Cancel Then
                            EnableButtons(True)
                            Exit For
                        End If
                    End If

                End If
            Next

            If cApp.UserAction = UserResponseTypes.Cancel Then
                Me.lblStatus.Text = "Print Cancelled"
            Else
                Me.lblStatus.Text = "Ready"
            End If
            cApp.OutputDevice = OutputDevices.GDIPlus
            ' Every live drawing gets its view properties reassigned under GDIPlus, including any
            ' drawing not reached before a cancel.
            For i = 0 To myDrgs.Count - 1
                If myDrgs.Item(i).Alive Then
                    If myDrgs.Item(i).GrObjects.AliveCount >= 0 Then
                        myDrgs.Item(i).AssignViewPropsFromViewOpts()
                    End If
                End If
            Next
        Else
            ' Exits through ExitPoint before any buttons are disabled, so the form stays usable.
            If UBound(mySelList) = 0 Then
                Call cApp.ShowMsgBox("No Drawings are selected.")
                GoTo ExitPoint
            End If
            EnableButtons(False)
            Me.prgMain.Minimum = 0
            Me.prgMain.Maximum = UBound(mySelList)
            Me.prgMain.Visible = True
            cApp.OutputDevice = OutputDevices.Printer
            l = UBound(mySelList)
            ' For each selected caption, all drawings are scanned (not just live ones). Every
            ' drawing whose caption matches, ignoring case, is printed, so duplicate captions
            ' print more than once.
            For j = 1 To l
                For i = 0 To myDrgs.Count - 1
                    If myDrgs(i).Caption = mySelList(j) Then
                        nPrinted = nPrinted + 1
                        Me.prgMain.Value = nPrinted
                        Me.lblStatus.Text = "Printing Drawing: " & nPrinted.ToString & " of " & l.ToString
                        myDrgs(i).AssignViewPropsFromViewOpts()
                        myDrgPrinter.GraphicModel = myDrgs(i)
                        If myDrgPrinter.Print = FunctionResponse.OK Then
                        Else
                        End If
                        Application.DoEvents()
                        If cApp.UserAction = UserResponseTypes.Cancel Then
                            EnableButtons(True)
                            Exit For
                        End If
                    End If
                Next i
                ' The inner Exit For leaves only the scan of drawings, so the cancel flag is
                ' checked again here to stop the outer loop.
                If cApp.UserAction = UserResponseTypes.Cancel Then
                    Exit For
                End If

            Next j
            cApp.OutputDevice = OutputDevices.GDIPlus
            For i = 0 To myDrgs.Count - 1
                If myDrgs.Item(i).Alive Then
                    If myDrgs.Item(i).GrObjects.AliveCount >= 0 Then
                        myDrgs.Item(i).AssignViewPropsFromViewOpts()
                    End If
                End If
            Next
            If cApp.UserAction = UserResponseTypes.Cancel Then
                Me.lblStatus.Text = "Export Cancelled"
                lblStatus.Visible = True
            Else
                Me.lblStatus.Text = "Ready"
            End If
        End If
        ' Reached by the All and Selected paths, and by the Current path, which never showed the
        ' bar.
        Me.prgMain.Visible = False
        EnableButtons(True)
ExitPoint:
    End Function
    Private Function EnableButtons(ByRef inVal As Boolean)
        Me.btnCancel.Enabled = inVal
        Me.btnStartPrinting.Enabled = inVal

        ' This assignment overrides the one above, so Cancel is enabled only while the other
        ' controls are disabled, that is, while printing.
        Me.btnCancel.Enabled = Not inVal
        Me.btnSelect.Enabled = inVal

        Me.fraPrinter.Enabled = inVal
        Me.fraPaper.Enabled = inVal
        Me.fraOrientation.Enabled = inVal
        Me.fraDrawings.Enabled = inVal
    End Function

End Class
