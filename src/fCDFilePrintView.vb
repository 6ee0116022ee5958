' Shows a print dialog for one 2D view: the user picks printer, paper, orientation, margins and
' either scale-to-fit or a fixed scale, and the preview picture box is rebuilt after each change.
' GrView must be set before the form loads, because Form_Load and InitializeDisplay read myView.
' The change handlers skip their work while myInternal is True, and PrintView does nothing until
' the first Activated event sets myEnablePrint. PrintView builds a cReportPage from the model's
' alive objects and sends it to the GDI viewer for a preview or to the printer drawing for output.
' Views holding only tables go to the table handlers when scale-to-fit is chosen, and those
' handlers build their own pages.
Option Compare Text
Option Strict Off
Option Explicit On

Public Class fCDFilePrintView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returned by UserResponse; the code shown never assigns it, so it stays at its initial value.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True while Form_Load runs, so that control values set in code do not start their handlers'
    ''' page rebuilds; Form_Load clears it at the end.
    ''' </summary>
    Private myInternal As Boolean = True
    Private myModel As cGraphicModel
    Private myPage As cReportPage
    Private myDrgs As cDrawings
    ''' <summary>
    ''' Sends a finished page to cApp.PrintDocView when printing; myViewer draws the same page in
    ''' picPreview.
    ''' </summary>
    Private myViewPrinter As cGrPrinterDrawing
    Private myViewer As cGraphicViewerGDI
    ''' <summary>
    ''' Stored one lower than the preference ID; the code adds 1 again whenever it reads the
    ''' DrgScales or DrgSizes collections.
    ''' </summary>
    Private currDrgScalesID As Integer
    ''' <summary>
    ''' Zero-based index into cboScale, kept in step with the combo by cboScale_SelectedIndexChanged
    ''' and used with +1 to pick a factor from the scale set.
    ''' </summary>
    Private currDrgScale As Integer
    Private currDrgSizesID As Integer
    ''' <summary>
    ''' Printer settings edited by the controls; PrintView assigns them, with their page settings,
    ''' to the print document before each page is built.
    ''' </summary>
    Private myPs As System.Drawing.Printing.PrinterSettings
    ''' <summary>
    ''' Inches per displayed unit, set by ComputeUnitFactor; margin text is multiplied by it to get
    ''' inches and divided by it for display.
    ''' </summary>
    Private myUnitFactor As Double
    Private myApproxUnitFact As Double
    ''' <summary>
    ''' Decimal places used when the margins are first formatted for display.
    ''' </summary>
    Private myNDigit As Integer
    ''' <summary>
    ''' Gate for PrintView, so the InitializeDisplay call during load draws nothing; set by
    ''' Activated and by the print button.
    ''' </summary>
    Private myEnablePrint As Boolean = False
    ''' <summary>
    ''' Parallel to cboPaperSize: slot i holds the PaperSize shown at combo index i.
    ''' </summary>
    Private myPapSizes() As Object
    Private myPapSources() As Object
    ''' <summary>
    ''' The clone stored by the GrView setter; it is also the only object placed in myModel.
    ''' </summary>
    Private myView As cGrView2D

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "   Form Events "

    ''' <summary>
    ''' Builds the dialog with myInternal set and the controls disabled, fills them through
    ''' InitializeDisplay, then enables them and sets the caption.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        cApp.ConfromFormToZENLELIXStandards(Me)
        Me.Text = " Print View: Initializing..."

        Me.Cursor = Cursors.WaitCursor
        EnableButtons(False)
        myViewPrinter = New cGrPrinterDrawing(cApp.PrintDocView)

        ' Every later change is made to myPs and reaches the print document only when PrintView
        ' assigns it back.
        myPs = cApp.PrintDocView.PrinterSettings
        Refresh()
        Me.Cursor = Cursors.WaitCursor
        InitializeDisplay()
        EnableButtons(True)
        Me.Refresh()
        Me.Cursor = Cursors.Default
        ' myView is Nothing if GrView was never set, and then the caption falls back to the plain
        ' title.
        Try
            Me.Text = " Print View:" & myView.Caption
        Catch ex As Exception
            Me.Text = " Print View"
        End Try
        mDetHelp.SetSafeHelp(Me, hlpMain, eHelp.cHelpFilePrintView)
        myInternal = False
    End Sub

    ''' <summary>
    ''' Runs on each activation, so the preview is rebuilt whenever the dialog regains focus; the
    ''' first time, it also opens the gate PrintView checks.
    ''' </summary>
    Private Sub fCDGenPrintView_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Cursor = Cursors.Default
        Try
            myEnablePrint = True
            PrintView(True)
            Refresh()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "   Show "
    ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property
#End Region


#Region "   Properties "
    ''' <summary>
    ''' Get returns the stored clone, not the object passed in; the setter also replaces myModel, so
    ''' PrintView draws only this view.
    ''' </summary>
    Public Property GrView() As cGrView2D
        Get
            Return myView
        End Get
        Set(ByVal Value As cGrView2D)
            myView = Value.Clone
            myModel = New cGraphicModel
            myModel.GrObjects.Add(myView, "")
        End Set
    End Property
#End Region

#Region "   Initialize Display"
    ''' <summary>
    ''' Fills the printer, paper, orientation, scale and margin controls from myPs and the drawing
    ''' preferences, then creates the preview viewer. Any exception skips every remaining step, so a
    ''' failure early on leaves later controls empty and myViewer unset.
    ''' </summary>
    Private Function InitializeDisplay() As FunctionResponse
        'initializes the Current Settings portion of this dialog

        Try
            Dim drgScaleID As Integer
            Dim drgScale As Double
            Dim scaleCollection As System.Drawing.Printing.PrinterSettings.StringCollection
            Dim margins As sMargins2D
            Dim i As Integer
            Dim j As Integer

            'printer names
            j = -1
            ' The installed printer names are loaded into cboPrinter, and j records the position
            ' of the current printer, or stays -1 if it is not found.
            scaleCollection = System.Drawing.Printing.PrinterSettings.InstalledPrinters
            For i = 0 To scaleCollection.Count - 1
                cboPrinter.Items.Add(scaleCollection.Item(i))
                ' Option Compare Text makes this name match case-insensitive.
                If scaleCollection.Item(i) = myPs.PrinterName Then
                    j = i
                End If
            Next i
            ' Setting the index fires cboPrinter_SelectedIndexChanged, which copies the name into
            ' myPs and refills the paper lists even while myInternal is True.
            cboPrinter.SelectedIndex = j
            'paper sizes and paper sources
            UpdatePaperSizeSource()
            optLandscape.Checked = myPs.DefaultPageSettings.Landscape
            picLandscape.Visible = optLandscape.Checked
            picPortrait.Visible = Not optLandscape.Checked

            'All IDs for this dialog are global System IDs

            currDrgScalesID = cAppDet.PrefMain.Drg.Setup.DrgScalesID - 1
            ' ComputeUnitFactor below reads this size set, so it must be assigned first.
            currDrgSizesID = cAppDet.PrefMain.Drg.Setup.DrgSizesID - 1

            ComputeUnitFactor()

            'scale of current drawing (initial default 1:120)
            currDrgScale = 7
            drgScale = myView.ScaleFactor

            'determine index of the standard scale that is nearest to the current drawing scale

            drgScaleID = cAppDet.DrgScales.GetIndex(drgScale)
            ' GetIndex is treated as 1-based; a result of 0 or less is clamped to the first scale
            ' in the list.
            currDrgScale = drgScaleID - 1
            If currDrgScale < 0 Then currDrgScale = 0

            'update list of drawing scales
            UpdateCurrentDrawingScales()

            'margin set
            margins = New sMargins2D(0.5, 0.5, 0.5, 0.5, True)
            ' The default half-inch margins are shown in the drawing unit. For example, with "mm"
            ' the factor is 1/25.4, so 0.5 / (1/25.4) = 12.7, and with one digit the text is
            ' "12.7".
            txtBot.Text = FormatNumber(margins.Bottom / myUnitFactor, myNDigit)
            txtLeft.Text = FormatNumber(margins.Left / myUnitFactor, myNDigit)
            txtRight.Text = FormatNumber(margins.Right / myUnitFactor, myNDigit)
            txtTop.Text = FormatNumber(margins.Top / myUnitFactor, myNDigit)
            ' The unit labels name the unit ComputeUnitFactor converts from (the designer says "in").
            For Each tLbl As Label In {_lbldrgUnits_6, _lbldrgUnits_7, _lbldrgUnits_8, _lbldrgUnits_9}
                tLbl.Text = cAppDet.DrgSizes.Item(currDrgSizesID + 1).Units
            Next

            'preview
            myViewer = New cGraphicViewerGDI(picPreview)

            ' The preview is display-only, with no grid, hover or selection.
            With myViewer
                .ShowGrid = False
                .BackColor = picPreview.BackColor
                .ShowHover = False
                .AllowSelect = False
            End With

            ' Returns at once during load because myEnablePrint is still False.
            PrintView(True)

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds both paper combos and their parallel arrays from myPs's current printer. It is
    ''' called at load and again whenever the printer changes.
    ''' </summary>
    Private Function UpdatePaperSizeSource() As FunctionResponse
        Dim i, j, id As Integer
        Dim tPaperSizeCollection As System.Drawing.Printing.PrinterSettings.PaperSizeCollection
        Dim tPaperSourceCollection As System.Drawing.Printing.PrinterSettings.PaperSourceCollection

        Try
            'paper sizes
            cboPaperSize.Items.Clear()
            id = -1
            tPaperSizeCollection = myPs.PaperSizes
            ' ReDim with Count gives Count+1 slots; entries 0 to Count-1 match the combo indexes
            ' one to one.
            ReDim myPapSizes(tPaperSizeCollection.Count)
            For i = 0 To tPaperSizeCollection.Count - 1
                cboPaperSize.Items.Add(tPaperSizeCollection.Item(i).PaperName)
                id = id + 1
                myPapSizes(id) = myPs.PaperSizes(i)
            Next i
            ' The size myPs holds is shown, so what is shown is what is printed; -1 (no selection)
            ' when its name is not in the list. This fires cboPaperSize_SelectedIndexChanged, which
            ' after loading applies that size to myPs.
            cboPaperSize.SelectedIndex = cboPaperSize.Items.IndexOf(myPs.DefaultPageSettings.PaperSize.PaperName)

            'paper sources
            cboPaperSource.Items.Clear()
            id = -1
            tPaperSourceCollection = myPs.PaperSources
            ReDim myPapSources(tPaperSourceCollection.Count)
            For i = 0 To tPaperSourceCollection.Count - 1
                cboPaperSource.Items.Add(tPaperSourceCollection.Item(i).SourceName)
                id = id + 1
                myPapSources(id) = myPs.PaperSources(i)
            Next i
            ' Always selects the first source. After load, this applies that source to myPs
            ' through cboPaperSource_SelectedIndexChanged. An empty source list makes this throw,
            ' and the catch ends the method.
            cboPaperSource.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Fills cboScale with percentages for table-only views, or with the captions of the chosen
    ''' drawing scale set otherwise. It then selects currDrgScale, which must be a valid index for
    ''' the list just loaded.
    ''' </summary>
    Private Sub UpdateCurrentDrawingScales()
        '//10% 25% 50% 75% 100% 150% 200% 300% 400%

        cboScale.Items.Clear()
        If myView.View2D.CheckOnlyHasTables() Then
            cboScale.Items.AddRange(New String() {"10%", "25%", "50%", "75%", "100%", "150%", "200%", "300%", "400%"})
            ' Table-only views always start at 100%, whatever scale the view had.
            currDrgScale = 4 'index of 100%
        Else
            'Deal with paperspace scale. Only a prefined subset of scales are used.
            cboScale.Items.AddRange(cAppDet.DrgScales.Item(currDrgScalesID + 1).Captions(True))
        End If
        ' An index past the end of the list throws; the exception reaches InitializeDisplay's
        ' catch and skips the rest of that method.
        cboScale.SelectedIndex = currDrgScale

    End Sub
#End Region

#Region "   Orientation"
    ''' <summary>
    ''' Stores the orientation in myPs, swaps the orientation icon, and rebuilds the preview, which
    ''' swaps the page width and height.
    ''' </summary>
    Private Sub optPortrait_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPortrait.CheckedChanged
        If Not myInternal Then

            Try
                myPs.DefaultPageSettings.Landscape = False
                picLandscape.Visible = False
                picPortrait.Visible = True
                Me.Refresh()

                PrintView(True)

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub optLandscape_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLandscape.CheckedChanged
        If Not myInternal Then

            Try
                myPs.DefaultPageSettings.Landscape = True
                picLandscape.Visible = True
                picPortrait.Visible = False
                Me.Refresh()

                PrintView(True)

            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "    Paper Size and Source"
    ''' <summary>
    ''' Applies the size at the chosen combo index through the parallel array. An index of -1 (no
    ''' selection) makes GetValue throw, and the catch leaves myPs unchanged.
    ''' </summary>
    Private Sub cboPaperSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPaperSize.SelectedIndexChanged
        If Not myInternal Then

            Try
                Dim paperSizeID As Integer
                paperSizeID = cboPaperSize.SelectedIndex
                myPs.DefaultPageSettings.PaperSize = myPapSizes.GetValue(paperSizeID)
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets only the paper source; the page size does not change, so no preview rebuild follows.
    ''' </summary>
    Private Sub cboPaperSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPaperSource.SelectedIndexChanged
        If Not myInternal Then

            Try
                Dim paperSourceID As Integer
                paperSourceID = cboPaperSource.SelectedIndex
                myPs.DefaultPageSettings.PaperSource = myPapSources.GetValue(paperSourceID)
            Catch ex As Exception
            End Try

        End If
    End Sub
#End Region

#Region "    Printer"
    ''' <summary>
    ''' Runs even while myInternal is True, because the paper lists must reflect the chosen printer.
    ''' After load, refilling the lists also fires the paper handlers, so the preview can be rebuilt
    ''' more than once for one printer change.
    ''' </summary>
    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPrinter.SelectedIndexChanged
        'change to chosen printer

        myPs.PrinterName = cboPrinter.Text
        UpdatePaperSizeSource()

        If Not myInternal Then
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "   Print and Quit"
    ''' <summary>
    ''' The dialog stays open after printing; only btnDone closes it.
    ''' </summary>
    Private Sub btnStartPrinting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartPrinting.Click
        'start printing and quit dialog
        Try
            myEnablePrint = True
            PrintView(False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns every input group and the print button on or off together; Form_Load turns them off
    ''' while it fills them.
    ''' </summary>
    Private Function EnableButtons(ByRef inVal As Boolean)
        btnStartPrinting.Enabled = inVal
        fraPrinter.Enabled = inVal
        fraPaper.Enabled = inVal
        fraOrientation.Enabled = inVal
        fraDrawings.Enabled = inVal
        Frame4.Enabled = inVal
        GroupBox1.Enabled = inVal
    End Function
#End Region

#Region "    Print and Preview"
    ''' <summary>
    ''' Builds myPage from the current control values and either previews it (True) or prints it
    ''' (False). The page size comes from PaperSize in hundredths of an inch, divided by 100 to get
    ''' inches; landscape swaps the two. Errors are reported to the user only when printing.
    ''' </summary>
    Private Function PrintView(ByVal inPreviewOnly As Boolean) As FunctionResponse
        'puts the appropriate things in the printdocsdi and 
        'decides what to do with the printdocsdi in out
        'inPreviewOnly is true if we just want a preview update
        'false if we actually are printing to a printer

        If Not myEnablePrint Then Exit Function 'do not update preview first time.

        Try
            ' The output device is Printer while the page is built, and the Finally block below
            ' restores GDIPlus. This holds on every exit, including the Returns into the table
            ' handlers.
            cApp.OutputDevice = OutputDevices.Printer
            myView.AssignViewPropsFromViewOpts()
            Dim numObj As Integer
            Dim desc As String
            Dim paperWidth, paperHeight As Double
            Dim availableMargins As sMargins2D
            Dim paperName As String
            Dim viewCopy As cGrView2D
            Dim i As Integer
            Dim o As Object

            viewCopy = New cGrView2D
            desc = ""
            ' Option Strict Off converts the text implicitly. Empty or partial entries such as ""
            ' or "." throw, the catch below ends the update (telling the user when printing), and
            ' the preview keeps its last image.
            availableMargins.Left = txtLeft.Text * myUnitFactor
            availableMargins.Right = txtRight.Text * myUnitFactor
            availableMargins.Top = txtTop.Text * myUnitFactor
            availableMargins.Bottom = txtBot.Text * myUnitFactor
            availableMargins.Absolute = True
            ' Both the settings and the page settings go to the print document, and the table
            ' handlers read myPs directly.
            cApp.PrintDocView.PrinterSettings = myPs
            ' The document prints with its own page settings, so it takes the paper and orientation chosen.
            cApp.PrintDocView.DefaultPageSettings = myPs.DefaultPageSettings


            'define the page
            paperName = myPs.DefaultPageSettings.PaperSize.PaperName
            paperWidth = myPs.DefaultPageSettings.PaperSize.Width / 100.0#
            paperHeight = myPs.DefaultPageSettings.PaperSize.Height / 100.0#

            If myPs.DefaultPageSettings.Landscape Then
                ' For landscape, the height is passed as the page width. For example, Letter at
                ' 850x1100 becomes an 11 x 8.5 page.
                myPage = New cReportPage(paperHeight, paperWidth, availableMargins, StdReportPageStyles.SingleView)
            Else
                myPage = New cReportPage(paperWidth, paperHeight, availableMargins, StdReportPageStyles.SingleView)
            End If


            ' Only alive objects are added to the page, and desc ends up holding the caption of
            ' the last one, which becomes the header title.
            numObj = myModel.GrObjects.Count
            For i = 0 To numObj - 1
                If myModel.GrObjects.Item(i).Alive Then
                    o = myModel.GrObjects.Item(i).Clone
                    myPage.GrObjects.Add(o, "")
                    desc = CType(o, cGraphicObject).Caption
                End If
            Next i

            ' With no alive objects nothing is built, and the preview keeps its previous image.
            If myPage.GrObjects.AliveCount > 0 Then  'Any work to do??

                If optScaleToFit.Checked Then
                    Dim drawingRect As sRectangle2D
                    Dim dfltMargins As sMargins2D
                    Dim keepRatio As Boolean
                    Dim v As sView2D

                    'definition of the page drawing area

                    drawingRect = myPage.ClientArea
                    ' These inner margins are created with the Absolute flag False, whereas the
                    ' user margins set it True.
                    dfltMargins = New sMargins2D(0.05, 0.05, 0.1, 0.05, False)
                    drawingRect.AdjustByMargins(dfltMargins)

                    keepRatio = chkAspectRatio.Checked

                    ' Table-only views are laid out by the table handlers, which read
                    ' myPage.ClientArea from the page built above. Their result is returned
                    ' straight away, so the centring, header and shift below do not apply to them.
                    If myView.View2D.CheckOnlyHasTables Then
                        v = myView.View2D
                        If v.Tables.Count = 1 Then
                            Return HandleSinglePageTablePrinting(inPreviewOnly)
                        Else
                            Return HandleMultiPageTablePrinting(inPreviewOnly)
                        End If
                    End If

                    myPage.FitInRectangle(drawingRect, keepRatio)

                Else
                    Dim currentScaleIndex As Integer
                    Dim drgScaleToUse As Double
                    Dim v As sView2D

                    ' Fixed-scale branch: a single scale factor is chosen, and then every page
                    ' object is rescaled to it.
                    currentScaleIndex = cboScale.SelectedIndex

                    'set the text scale size to the same as detailer
                    drgScaleToUse = 1

                    v = myView.View2D
                    If v.CheckOnlyHasTables Then
                        'For scaling printing of a 2d view with only table(s), 
                        'use same scales as in model space(12/20/06).
                        Dim str As String = cboScale.Items(currentScaleIndex).ToString
                        Dim leng As Integer = str.Length
                        str = str.Substring(0, leng - 1)
                        ' A percentage caption becomes a scale by stripping the "%" sign. For
                        ' example, "150%" gives "150", then 1 / (150/100) ≈ 0.667, so larger
                        ' percentages give smaller scale factors.
                        drgScaleToUse = 1 / (CDbl(str) / 100)
                    Else
                        'Deal with paperspace scale. Only a prefined subset of scales are used.
                        drgScaleToUse = cAppDet.DrgScales.Item(currDrgScalesID + 1).Items(currDrgScale + 1).Factor
                    End If
                    'now reset all the scales in the page to this,
                    'move vertically down by 0.5 inch

                    Dim drgScaleFactor As Double
                    With myPage
                        For i = 0 To numObj - 1
                            If .GrObjects.Item(i).Alive Then
                                viewCopy = CType(.GrObjects.Item(i), cGrView2D)

                                ' The ratio of the old scale to the new one keeps text, symbols
                                ' and lines the same size relative to the geometry. For example,
                                ' ScaleFactor 96 and drgScaleToUse 48 give a ratio of 2, so a text
                                ' height of 0.1 becomes 0.2.
                                drgScaleFactor = viewCopy.ScaleFactor / drgScaleToUse
                                viewCopy.ScaleFactor = drgScaleToUse
                                viewCopy.BasicTextH = viewCopy.BasicTextH * drgScaleFactor
                                viewCopy.BasicSymbH = viewCopy.BasicSymbH * drgScaleFactor
                                viewCopy.BasicLineTh = viewCopy.BasicLineTh * drgScaleFactor

                            End If
                        Next i

                        ' The page is scaled after each view's own factor has been set, so both
                        ' match drgScaleToUse.
                        myPage.ScaleLocal(drgScaleToUse, drgScaleToUse, 1)

                    End With
                End If

                ' Centring comes after scaling, so it uses the final size; the 0.5 shift in Y
                ' below is applied after centring.
                myPage.CenterObjects()

                'add description to the header
                myPage.HeaderText("PageNo") = "1"
                myPage.HeaderText("Title") = desc

                With myPage
                    For i = 0 To numObj - 1
                        viewCopy = CType(.GrObjects.Item(i), cGrView2D)
                        viewCopy.Move(0, 0.5, 0)
                    Next i

                End With


                'printing vs previewing
                If inPreviewOnly Then
                    UpdatePreview()
                    Me.Refresh()
                Else
                    Me.myViewPrinter.PrinterDocument = cApp.PrintDocView
                    Me.myViewPrinter.GraphicModel = myPage

                    ' A non-OK result shows a message; an exception instead reaches the catch,
                    ' which logs it and shows it only when printing.
                    If myViewPrinter.Print <> FunctionResponse.OK Then
                        'failure
                        Call cApp.ShowMsgBox("View could NOT be printed!")
                    Else
                        'success
                    End If
                End If

            End If
        Catch ex As Exception
            If Not inPreviewOnly Then Call cApp.HandleException(ex, "PrintView", "View Could Not be Printed.", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Warning)
        Finally
            cApp.OutputDevice = OutputDevices.GDIPlus
        End Try
    End Function
    ''' <summary>
    ''' Lays out each table of the view on its own page, fitted to the page's inner area. When
    ''' printing, each page is sent through a separate Print call. When previewing, each page
    ''' replaces the last in the viewer, so only the final table's page stays visible. It relies on
    ''' myPage having been built by PrintView.
    ''' </summary>
    Private Function HandleMultiPageTablePrinting(ByVal inPreviewOnly As Boolean) As FunctionResponse
        Dim desc As String = ""
        Dim paperWidth, paperHeight As Double
        Dim keepRatio As Boolean

        Dim availableMargins As sMargins2D
        Dim i As Integer

        availableMargins.Left = txtLeft.Text * myUnitFactor
        availableMargins.Right = txtRight.Text * myUnitFactor
        availableMargins.Top = txtTop.Text * myUnitFactor
        availableMargins.Bottom = txtBot.Text * myUnitFactor
        availableMargins.Absolute = True


        'define the page
        paperWidth = myPs.DefaultPageSettings.PaperSize.Width / 100.0#
        paperHeight = myPs.DefaultPageSettings.PaperSize.Height / 100.0#

        'check and see how many pages we will need for the table
        'If we need more than 1 page we will need to modify the page
        'set for this page view and the tables

        Dim newSView2D As sView2D
        Dim tblSize As Integer

        ' The table layout is done on a duplicate of the view, and each new page gets a view built
        ' from it.
        newSView2D = myView.View2D.Duplicate
        Dim stt As sTextTables = newSView2D.Tables
        tblSize = stt.Count

        If tblSize > 1 Then
            ' With more than one table, the label tells the user how many pages will be printed.
            Me.lblTables.Text = "(Table will be printed on " & tblSize.ToString & " pages.)"
            Me.lblTables.Visible = True
        Else
            Me.lblTables.Visible = False
        End If
        Dim pRect As sRectangle2D
        pRect = myPage.ClientArea

        Dim margins2 As New sMargins2D(0.05, 0.05, 0.1, 0.05, False)
        pRect.AdjustByMargins(margins2)
        keepRatio = chkAspectRatio.Checked
        Dim ar, pa As Double
        Dim lDiv, wDiv As Double
        Dim newTApp As sTextTable

        For i = 1 To tblSize
            newTApp = stt.Tables(i).Duplicate

            'move tapp to correct location
            'get top left point of newTApp
            newTApp.Move(-newTApp.Border.X1, -newTApp.Border.Y1)

            'clear trans app and global since we will put table app 
            'in the desired position and we are done with it and before
            'reassigning  a rect to it
            newTApp.TransGlobal.Dx = 0
            newTApp.TransGlobal.Dy = 0
            newTApp.TransLocal.Dx = 0
            newTApp.TransLocal.Dy = 0

            'get a reference to the table rect
            Dim r As sRectangle2D = newTApp.Border

            ' The aspect ratios decide which side limits the fit. Example: an inner area of 7.5 x
            ' 10 has ar 0.75. A 15 x 10 table has pa 1.5, which is greater than 0.75, so the
            ' divisor is 15/7.5 = 2 and the table becomes 7.5 x 5. A 3 x 12 table has pa 0.25, so
            ' the divisor is 12/10 = 1.2 and the table becomes 2.5 x 10.
            ar = pRect.Width / pRect.Height
            pa = r.Width / r.Height
            If pa > ar Then
                'page rect is wider
                Dim width As Double
                width = pRect.Width / ar
                wDiv = pRect.Width / width

                ' The width ratio is the divisor that takes effect when the table is relatively
                ' wider than the page.
                wDiv = r.Width / pRect.Width
                lDiv = wDiv
            Else
                'page rect is longer
                Dim height As Double
                height = r.Height / pRect.Height
                lDiv = height
                wDiv = lDiv
            End If

            '1 scale the table rect to fit on the page
            newTApp.Scale(1 / lDiv, 1 / wDiv)
            ScaleTableText(newTApp, lDiv)
            'set up the soon to be cloned view to have just the current table
            newSView2D.Tables.Tables = New sTextTable(1) {}
            newSView2D.Tables.Tables(1) = newTApp
            newSView2D.UpdateEntitiesList()
            'create a new viewer and add it to the page
            Dim newV As New cGrView2D
            newV.IsCurrent = True
            newV.View2D = newSView2D
            newV.ComputeBounds()
            Dim pg As cReportPage
            If myPs.DefaultPageSettings.Landscape Then
                pg = New cReportPage(paperHeight, paperWidth, availableMargins, StdReportPageStyles.SingleView)
            Else
                pg = New cReportPage(paperWidth, paperHeight, availableMargins, StdReportPageStyles.SingleView)
            End If
            pg.GrObjects.Add(newV, "")
            pg.CenterObjects()
            'add description to the header
            pg.HeaderText("PageNo") = "1"
            pg.HeaderText("Title") = desc
            ' The shift is applied after centring, as on the main page.
            newV.Move(0, 0.5, 0)
            If inPreviewOnly Then
                Me.myViewer.GraphicModel = pg
                Me.myViewer.ResetView(True)
                Me.myViewer.RefreshDisplay()
                Refresh()
            Else
                Me.myViewPrinter.PrinterDocument = cApp.PrintDocView
                Me.myViewPrinter.GraphicModel = pg
                If myViewPrinter.Print <> FunctionResponse.OK Then
                    'failure
                    Call cApp.ShowMsgBox("View could NOT be printed!")
                Else
                    'success
                End If
            End If

        Next i
    End Function
    ''' <summary>
    ''' Fits the view's one table to the inner area of myPage, using the same ratio rule as the
    ''' multi-page handler but measured on the whole view outline. It then previews or prints that
    ''' single page, and it hides the page-count label.
    ''' </summary>
    Private Function HandleSinglePageTablePrinting(ByVal inPreviewOnly As Boolean) As FunctionResponse
        Dim desc As String = ""
        Dim paperWidth, paperHeight As Double
        Dim keepRatio As Boolean
        Dim availableMargins As sMargins2D
        Dim wDiv, lDiv, pa, ar As Double
        Me.lblTables.Visible = False
        availableMargins.Left = txtLeft.Text * myUnitFactor
        availableMargins.Right = txtRight.Text * myUnitFactor
        availableMargins.Top = txtTop.Text * myUnitFactor
        availableMargins.Bottom = txtBot.Text * myUnitFactor
        availableMargins.Absolute = True


        'define the page
        paperWidth = myPs.DefaultPageSettings.PaperSize.Width / 100.0#
        paperHeight = myPs.DefaultPageSettings.PaperSize.Height / 100.0#
        Dim newSView2D As sView2D
        Dim newV As cGrView2D
        Dim pg As cReportPage

        newSView2D = myView.View2D.Duplicate
        Dim outline2D As sRectangle2D = newSView2D.Outline
        Dim pRect As sRectangle2D = myPage.ClientArea
        Dim margins2 As New sMargins2D(0.05, 0.05, 0.1, 0.05, False)
        pRect.AdjustByMargins(margins2)
        keepRatio = chkAspectRatio.Checked
        ar = pRect.Width / pRect.Height
        pa = outline2D.Width / outline2D.Height

        If pa > ar Then
            'page rect is wider
            Dim width As Double
            width = pRect.Width / ar
            wDiv = pRect.Width / width

            wDiv = outline2D.Width / pRect.Width
            lDiv = wDiv
        Else
            'page rect is longer
            Dim height As Double
            height = outline2D.Height / pRect.Height
            lDiv = height
            wDiv = lDiv
        End If


        ' The whole duplicated view is scaled by the divisor, and then only table 1's cell text is
        ' scaled by it as well.
        newSView2D.Scale(1 / lDiv, 1 / wDiv)
        ScaleTableText(newSView2D.Tables.Tables(1), lDiv)
        newV = New cGrView2D
        newV.IsCurrent = True
        newV.View2D = newSView2D
        newV.ComputeBounds()


        If myPs.DefaultPageSettings.Landscape Then
            pg = New cReportPage(paperHeight, paperWidth, availableMargins, StdReportPageStyles.SingleView)
        Else
            pg = New cReportPage(paperWidth, paperHeight, availableMargins, StdReportPageStyles.SingleView)
        End If

        pg.GrObjects.Add(newV, "")

        pg.CenterObjects()

        'add description to the header
        pg.HeaderText("PageNo") = "1"
        pg.HeaderText("Title") = desc

        newV.Move(0, 0.5, 0)

        'printing vs previewing
        If inPreviewOnly Then
            Me.myViewer.GraphicModel = pg
            Me.myViewer.ResetView(True)
            Me.myViewer.RefreshDisplay()
            Me.Refresh()
        Else
            Me.myViewPrinter.PrinterDocument = cApp.PrintDocView
            Me.myViewPrinter.GraphicModel = pg

            If myViewPrinter.Print <> FunctionResponse.OK Then
                'failure
                Call cApp.ShowMsgBox("View could NOT be printed!")
            Else
                'success
            End If
        End If
    End Function

    ''' <summary>
    ''' Cell text sizes are absolute, so a table scaled to the page has its text scaled by hand.
    ''' </summary>
    Private Sub ScaleTableText(ByRef inTable As sTextTable, ByVal inDiv As Double)
        ' Rows and columns are 1-based. Each cell size is divided by inDiv; for example, with
        ' inDiv 2, size 10 becomes 5.
        For r As Integer = 1 To inTable.NRows
            For c As Integer = 1 To inTable.NCols
                inTable.Text(r, c).Fmt.Size = inTable.Text(r, c).Fmt.Size / inDiv
            Next
        Next
    End Sub
#End Region

#Region "Compute Unit Factor"
    ''' <summary>
    ''' Chooses the conversion factor and display digits for the unit of the current drawing size
    ''' set. Option Compare Text makes the Case labels match regardless of case, and any other unit
    ''' is treated as inches.
    ''' </summary>
    Private Sub ComputeUnitFactor()
        Try

            Dim drgSizes As sDODrawingSizes
            drgSizes = cAppDet.DrgSizes.Item(currDrgSizesID + 1)
            Select Case drgSizes.Units
                Case "mm"
                    myNDigit = 1
                    myUnitFactor = 1 / 25.4
                    myApproxUnitFact = 0.04
                Case "m"
                    myNDigit = 2
                    ' For metres, 0.5 inch shows as 0.5/39.37 ≈ 0.0127, which becomes "0.01" with
                    ' two digits.
                    myUnitFactor = 39.37
                    myApproxUnitFact = 0.025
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
                    myApproxUnitFact = 0.4
                Case Else
                    myNDigit = 2
                    myUnitFactor = 1
                    myApproxUnitFact = 1
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Done "
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub
#End Region

#Region "   scaling"
    ''' <summary>
    ''' Turning on the fixed scale enables the scale list, and the preview is rebuilt for the chosen
    ''' mode.
    ''' </summary>
    Private Sub optUseScale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseScale.CheckedChanged
        If Not myInternal Then

            cboScale.Enabled = optUseScale.Checked
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws myPage in picPreview; ResetView fits the whole page into the picture box.
    ''' </summary>
    Private Function UpdatePreview() As FunctionResponse
        With myViewer
            .GraphicModel = myPage
            .ResetView(True)
            .RefreshDisplay()
        End With
    End Function
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If Not myInternal Then

            ' Keeping currDrgScale in step matters because PrintView reads the factor through this
            ' index for views that are not table-only.
            currDrgScale = cboScale.SelectedIndex
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub chkAspectRatio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAspectRatio.CheckedChanged
        If Not myInternal Then
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub optScaleToFit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optScaleToFit.CheckedChanged
        If Not myInternal Then
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "    Margins"

    ''' <summary>
    ''' Handles all four margin boxes; each keystroke rebuilds the preview.
    ''' </summary>
    Private Sub txtTop_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBot.TextChanged, txtLeft.TextChanged, txtRight.TextChanged, txtTop.TextChanged
        If Not myInternal Then
            Try
                PrintView(True)
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region

End Class
