' Edits dimension-line preferences (line colour, width and dash style, both arrowheads, and label
' font, size, colour, style and alignment) while showing a live sample drawing. Setting
' DimLineProps splits the value into working copies myTP and myDP, fills every list, and then
' selects the entries that match the incoming values. After that, each control handler writes its
' choice into myProps, myTP or myDP and calls UpdateDrawing to redraw the sample. OK folds the
' working copies back into myProps before closing, so callers read DimLineProps and UserResponse
' once the dialog has closed. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Public Class fCDPrefDimLineProperties

    '**********************************************************
    '   Interface for Dimension Line Props
    '**********************************************************

    '-------------------------------------------------------------------
    ' Declares

    ' Variables
    Dim myUserResponse As UserResponseTypes = UserResponseTypes.Cancel
    ''' <summary>
    ''' Holds the arrowhead settings, which the handlers edit in place; its text and draw parts are
    ''' only refreshed from myTP and myDP when OK is pressed.
    ''' </summary>
    Dim myProps As sDimLineProps
    ''' <summary>
    ''' Working copy of the label settings, edited by the text controls and pushed to the sample on
    ''' every UpdateDrawing.
    ''' </summary>
    Dim myTP As sTextProperties
    Dim myDP As sDrawProperties

    ' Lists of Props available when form loads
    Dim myLType As sSelectableList
    ''' <summary>
    ''' Thickness choices, read 1-based through Item; each entry's Tag holds the line width as text,
    ''' for example "3" for 3-Thick.
    ''' </summary>
    Dim myLThick As sSelectableList

    ' Display Members
    Dim myDL As cGrEntDimLine     ' Arrow Sample
    Dim myModel As cGraphicModel
    Dim myViewer As cGraphicViewerGDI

    ''' <summary>
    ''' Parallel to the combo items: element i holds the value behind combo item i, so a
    ''' SelectedIndex can index straight into the array.
    ''' </summary>
    Dim myDatArTypeStart() As Object
    Dim myDatArTypeEnd() As Object
    Dim myDatArSizeStart() As Object
    Dim myDatArSizeEnd() As Object

    ''' <summary>
    ''' Set while InitializeLists fills the combos so the handlers that test it do not write the
    ''' initial SelectedIndex = 0 choices into myProps. It is clear again during InitializeDisplay,
    ''' so handlers fire there and write back the values being shown, except the text alignment.
    ''' </summary>
    Dim myCalledInternal As Boolean

    '-------------------------------------------------------------------
    ' Property Wrappers to Data Members

    Public Property DimLineProps() As sDimLineProps
        Set(ByVal Value As sDimLineProps)
            ' Lists must be filled before InitializeDisplay runs, because the display step selects
            ' combo entries by index and by matching values.
            myProps = Value
            myTP = myProps.TextProps         ' Text Props
            myDP = myProps.DrawProps        ' Draw Props
            ' Initialize the controls to display data
            Call InitializeLists()
            ' Initialize the controls to display data
            Call InitializeDisplay()
        End Set
        Get
            ' Arrowhead edits land here as soon as they are made, so a caller must check
            ' UserResponse to know whether the user cancelled.
            Return myProps
        End Get
    End Property
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myUserResponse
        End Get
    End Property

    '--------------------------------------------------------------------------
    ' Form Event Procedures
    Private Sub fRCDDimLineProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the form icon and wires context help for this dialog.
        Icon = cApp.AppIcon
        HelpButton = True
        mDetHelp.SetSafeHelp(Me, Me.HelpProvider1, fHelp.ePrefDimLineProps)
    End Sub

    Private Sub fRCDDimLineProperties_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' myViewer only exists after DimLineProps has been set, so the property must be assigned
        ' before the form is shown and painted.
        myViewer.RefreshDisplay()
    End Sub

    '--------------------------------------------------------------------------
    ' Display Procedures

    Private Sub InitializeLists()
        Dim i As Integer, iUB As Integer
        Dim P As sDimLine2D
        ' Quick Flag
        myCalledInternal = True
        ' Begin Sample
        ' Create Model
        P = New sDimLine2D("5.3", 0, 0, 1.1, 0)
        ' The sample entity receives every later property change through UpdateDrawing; it is the
        ' only object in the model.
        myDL = New cGrEntDimLine(P)
        ' Model
        myModel = New cGraphicModel()
        myModel.GrObjects.Add(myDL)
        ' Fixes the visible extent around the sample, a band 0.4 high about the x axis.
        myModel.ProjectedBounds = New sBounds2D(0, -0.2, 1, 0.2)
        ' Attach Picture Box to Viewer Declared and Initialize Viewer to interact with drawing
        myViewer = New cGrViewerDrawing(Me.picMain)
        With myViewer
            .ShowGrid = False
            .BackColor = picMain.BackColor

            ' Selection
            .ShowHover = False
            .AllowSelect = False
            ' Selection is turned off, but the viewer is still given a selection list form.
            .SelectionListForm = New fCDGenGRSelectedList()
            ' Assign myModel that Viewer shows and refresh drawing
            .GraphicModel() = myModel  ' Displays New Arrow
        End With

        ' End Sample
        ' set values from thick cboThickLine
        myLThick.Add("1-Nomal", True, "1")
        myLThick.Add("2-Double", True, "2")
        myLThick.Add("3-Thick", True, "3")
        myLThick.Add("4-Very Thick", True, "4")
        ' cboThickLine for Thickness
        With cboThickLine
            iUB = myLThick.Count
            For i = 1 To iUB
                .Items.Add(myLThick.Item(i).Value)
            Next i
            ' This selection is overwritten by InitializeDisplay; the flag keeps the handler from
            ' storing it.
            cboThickLine.SelectedIndex = 0
        End With
        ' cboTypeLine
        With cboTypeLine
            .Items.Clear()
            ' GetNames lists the DashStyle names in value order (Solid=0 up to Custom=5), so a
            ' combo index equals the enum value, which the cboTypeLine handler relies on.
            .Items.AddRange([Enum].GetNames(GetType(System.Drawing.Drawing2D.DashStyle)))
            .SelectedIndex = 0    ' Set to First Item
        End With
        ' Font Props
        With cboFont
            .Items.Clear()
            .Items.Add("Arial")
            .Items.Add("Arial Narrow")
            .Items.Add("Times New Roman")
            .SelectedIndex = 0
        End With
        ' Size
        With cboFontSize
            .Items.Clear()
            ' Starts at index 1, so element 0 of cApp.TextSizes never appears; combo index 2
            ' therefore shows TextSizes(3).
            For i = 1 To cApp.TextSizes.GetUpperBound(0)
                .Items.Add(cApp.TextSizes(i).ToString)
            Next i
            cboFontSize.SelectedIndex = 2    ' Normal Setting
        End With
        ' Alignment, applies only to Texas Tag
        With cboTxtAlign
            .Items.Clear()
            .Items.Add("Full Auto")
            .Items.Add("Top Left")
            .Items.Add("Top Center")
            .Items.Add("Top Right")
            .Items.Add("Mid Left")
            .Items.Add("Mid Center")
            .Items.Add("Mid Right")
            .Items.Add("Bottom Left")
            .Items.Add("Bottom Center")
            .Items.Add("Bottom Right")
            .SelectedIndex = 0
        End With

        ' Arrows, Set picture for choosing arrow head
        cboArrowStart.ImageList = imlArrowLeft
        ' Arrow Type
        cboArrowStart.Items.Clear()
        ' Each call appends one label and records its ArrowHeadTypes value at the same position in
        ' myDatArTypeStart.
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.None, "None", 0)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Simple, "Simple", 1)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.SimpleShort, "Simple Short", 2)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Triangle, "Triangle", 3)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.TriangleShort, "Triangle Short", 4)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.HalfDn, "Half Up", 5)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.HalfUp, "Half Down", 6)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.BackSlash, "Slash", 7)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Slash, "Back Slash", 8)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Circle, "Circle", 9)
        Call AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Square, "Square", 10)
        cboArrowStart.SelectedIndex = 0

        ' Picture for choosing arrow head
        cboArrowEnd.ImageList = imlArrowRight
        ' Arrow Type
        cboArrowEnd.Items.Clear()
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.None, "None", 0)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Simple, "Simple", 1)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.SimpleShort, "Simple Short", 2)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Triangle, "Triangle", 3)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.TriangleShort, "Triangle Short", 4)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.HalfUp, "Half Up", 5)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.HalfDn, "Half Down", 6)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Slash, "Slash", 7)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.BackSlash, "Back Slash", 8)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Circle, "Circle", 9)
        Call AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Square, "Square", 10)
        cboArrowEnd.SelectedIndex = 0

        ' Arrow Sizing
        With cboArrowSizeStart.Items ' Symbol Tags
            cboArrowSizeStart.Items.Clear()
            ' The stored numbers are scale factors applied to ScaleX and ScaleY; for example,
            ' Large stores 1.5.
            Call AddToCBox(cboArrowSizeStart, myDatArSizeStart, 0.5, "Small", 0)
            Call AddToCBox(cboArrowSizeStart, myDatArSizeStart, 1.0, "Normal", 0)
            Call AddToCBox(cboArrowSizeStart, myDatArSizeStart, 1.5, "Large", 0)
            Call AddToCBox(cboArrowSizeStart, myDatArSizeStart, 2.0, "Extra Large", 0)
        End With
        cboArrowSizeStart.SelectedIndex = 0

        ' End Arrow Sizing
        cboArrowSizeEnd.Items.Clear()
        Call AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 0.5, "Small", 0)
        Call AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 1.0, "Normal", 0)
        Call AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 1.5, "Large", 0)
        Call AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 2.0, "Extra Large", 0)
        cboArrowSizeEnd.SelectedIndex = 0
        ' Exit
        myCalledInternal = False
    End Sub


    Private Sub AddToCBox(ByVal inCbo As System.Windows.Forms.ComboBox, ByRef inData() As Object, ByVal inDat As Object, ByVal inVal As Object, Optional ByVal inID As Integer = 0)
        Dim c As Integer
        inCbo.Items.Add(inVal)
        c = inCbo.Items.Count
        ' Grows the array to match the combo's new count. Because the combo is cleared first, a
        ' second fill resizes back from a single element and stays aligned.
        ReDim Preserve inData(0 To c - 1)
        inData(c - 1) = inDat
    End Sub


    Private Function InitializeDisplay() As FunctionResponse
        ' Begin with line props
        Dim myThick As Integer = 0
        Dim i As Integer, iUB As Integer
        Dim idAlign As Integer
        ' Set Line color
        lblclrLine.BackColor = myDP.LineColor
        ' set values on cboThickLine from thick list
        iUB = myLThick.Count
        For i = 1 To iUB
            If myDP.LineWidth = CDbl(myLThick.Item(i).Tag) Then
                myThick = i - 1
            End If
        Next i
        Me.cboThickLine.SelectedIndex = myThick
        ' Selects by name, so a style whose name is not in the list leaves the earlier selection
        ' in place.
        Me.cboTypeLine.Text = CType(myDP.LineStyle, System.Drawing.Drawing2D.DashStyle).ToString
        ' Arrow head information
        With myProps
            ' Arrow Start
            Call SetComboOptionFromItemData(cboArrowStart, myDatArTypeStart, .Arrow1.HeadType)
            ' Matching is on ToString; for example, ScaleX 1.5 gives "1.5", which equals the
            ' stored 1.5 at index 2 and selects Large.
            Call SetComboOptionFromItemData(cboArrowSizeStart, myDatArSizeStart, .Arrow1.ScaleX)
            Me.chkLeaderStart.Checked = .Arrow1.ShowLeader
            Me.chkFillStart.Checked = .Arrow1.Filled

            ' Arrow End
            Call SetComboOptionFromItemData(cboArrowEnd, myDatArTypeEnd, .Arrow2.HeadType)
            Call SetComboOptionFromItemData(cboArrowSizeEnd, myDatArSizeEnd, .Arrow2.ScaleX)
            Me.chkLeaderEnd.Checked = .Arrow2.ShowLeader
            Me.chkFillEnd.Checked = .Arrow2.Filled
        End With

        ' Text Information
        ' Color of Text
        lblClrText.BackColor = myTP.Color
        ' Font Name
        Try
            ' Setting Text triggers SelectedIndexChanged when it changes the selection, and the
            ' handler writes the name back into myTP.FontName; any exception falls back to the
            ' first font.
            cboFont.Text = myTP.FontName
        Catch ex As Exception
            cboFont.SelectedIndex = 0
        End Try
        ' Size
        Try
            cboFontSize.Text = myTP.Size.ToString
        Catch ex As Exception
            cboFontSize.SelectedIndex = 2  ' Set to Large
        End Try
        idAlign = 0
        ' Alignment, applies only to Texas Tag
        Select Case myTP.VAlign
            Case VerAlignTypes.FullAuto
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        idAlign = 0
                    Case HorAlignTypes.OutLeft, HorAlignTypes.Left
                        idAlign = 4
                    Case HorAlignTypes.Mid
                        idAlign = 5
                    Case HorAlignTypes.OutRight, HorAlignTypes.Right
                        idAlign = 6
                End Select
            Case VerAlignTypes.Top
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        idAlign = 2
                    Case HorAlignTypes.OutLeft, HorAlignTypes.Left
                        idAlign = 1
                    Case HorAlignTypes.Mid
                        idAlign = 2
                    Case HorAlignTypes.OutRight, HorAlignTypes.Right
                        idAlign = 3
                End Select
            Case VerAlignTypes.Mid
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        idAlign = 5
                    Case HorAlignTypes.OutLeft, HorAlignTypes.Left
                        idAlign = 4
                    Case HorAlignTypes.Mid
                        idAlign = 5
                    Case HorAlignTypes.OutRight, HorAlignTypes.Right
                        idAlign = 6
                End Select
            Case VerAlignTypes.Bot
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        idAlign = 8
                    Case HorAlignTypes.OutLeft, HorAlignTypes.Left
                        idAlign = 7
                    Case HorAlignTypes.Mid
                        idAlign = 8
                    Case HorAlignTypes.OutRight, HorAlignTypes.Right
                        idAlign = 9
                End Select
        End Select
        myCalledInternal = True
        Me.cboTxtAlign.SelectedIndex = idAlign
        myCalledInternal = False
        ' chkBold is wired to Click, so setting Checked here does not fire its handler, whereas
        ' the italic and caps boxes fire and write the same value back.
        chkBold.Checked = myTP.Bold
        chkItalic.Checked = myTP.Italic
        chkAllCap.Checked = myTP.AllCaps
        ' Assign Properties to Drawing Object
        Call UpdateDrawing()
    End Function

    Private Function SetComboOptionFromItemData(ByVal inCbo As System.Windows.Forms.ComboBox, ByVal inItemAr() As Object, ByVal inItem As Object) As Integer
        Dim i As Integer, iUB As Integer
        iUB = inCbo.Items.Count - 1
        For i = 0 To iUB
            ' Compares by string form against the parallel array; returns the matched index, or 0
            ' with the selection untouched when nothing matches.
            If inItemAr(i).ToString = inItem.ToString Then
                inCbo.SelectedIndex = i
                Return i
            End If
        Next i
    End Function

    '--------------------------------------------------------------------------
    ' Change Drawing Object Procedures
    Private Sub chkBold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBold.Click
        myTP.Bold = Me.chkBold.Checked
        Call UpdateDrawing()
    End Sub
    Private Sub cboFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        If Not myCalledInternal Then
            myTP.FontName = cboFont.Text
            Call UpdateDrawing()
        End If
    End Sub

    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        If Not myCalledInternal Then
            ' Converts the shown size text back to a number, for example "12" to 12.0.
            myTP.Size = CDbl(cboFontSize.Text)
            Call UpdateDrawing()
        End If
    End Sub
    Private Sub chkItalic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkItalic.CheckedChanged
        myTP.Italic = Me.chkItalic.Checked
        Call UpdateDrawing()
    End Sub

    Private Sub chkAllCap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllCap.CheckedChanged
        myTP.AllCaps = Me.chkAllCap.Checked
        Call UpdateDrawing()
    End Sub

    Private Sub cboTxtAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTxtAlign.SelectedIndexChanged
        If Not myCalledInternal Then
            Dim s As String
            s = cboTxtAlign.Text
            ' Only exact list labels (case-insensitive) set alignment; any other text leaves both
            ' values as they were but still redraws.
            If s = "Full Auto" Then
                myTP.VAlign = VerAlignTypes.FullAuto
                myTP.HAlign = HorAlignTypes.FullAuto
            ElseIf s = "Top Left" Then
                myTP.VAlign = VerAlignTypes.Top
                myTP.HAlign = HorAlignTypes.Left
            ElseIf s = "Top Center" Then
                myTP.VAlign = VerAlignTypes.Top
                myTP.HAlign = HorAlignTypes.Mid
            ElseIf s = "Top Right" Then
                myTP.VAlign = VerAlignTypes.Top
                myTP.HAlign = HorAlignTypes.Right
            ElseIf s = "Mid Left" Then
                myTP.VAlign = VerAlignTypes.Mid
                myTP.HAlign = HorAlignTypes.Left
            ElseIf s = "Mid Center" Then
                myTP.VAlign = VerAlignTypes.Mid
                myTP.HAlign = HorAlignTypes.Mid
            ElseIf s = "Mid Right" Then
                myTP.VAlign = VerAlignTypes.Mid
                myTP.HAlign = HorAlignTypes.Right
            ElseIf s = "Bottom Left" Then
                myTP.VAlign = VerAlignTypes.Bot
                myTP.HAlign = HorAlignTypes.Left
            ElseIf s = "Bottom Center" Then
                myTP.VAlign = VerAlignTypes.Bot
                myTP.HAlign = HorAlignTypes.Mid
            ElseIf s = "Bottom Right" Then
                myTP.VAlign = VerAlignTypes.Bot
                myTP.HAlign = HorAlignTypes.Right
            End If
            Call UpdateDrawing()
        End If
    End Sub

    Private Sub LabelLineColorChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblclrLine.Click
        ' Opens the colour dialog at the label's current colour; the label itself serves as the
        ' colour swatch that is shown.
        dlgColor.Color = CType(sender, Control).BackColor
        If dlgColor.ShowDialog() = DialogResult.OK Then
            CType(sender, Control).BackColor = dlgColor.Color
            myDP.LineColor = dlgColor.Color
            Call UpdateDrawing()
        End If
    End Sub
    Private Sub lblClrText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClrText.Click
        dlgColor.Color = CType(sender, Control).BackColor
        If dlgColor.ShowDialog() = DialogResult.OK Then
            CType(sender, Control).BackColor = dlgColor.Color
            myTP.Color = dlgColor.Color
            Call UpdateDrawing()
        End If
    End Sub

    Private Sub cboThickLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboThickLine.SelectedIndexChanged
        If myCalledInternal Then Return
        ' The list is 1-based while SelectedIndex is 0-based; for example, index 3 reads Item(4),
        ' whose Tag "4" gives width 4.0.
        Dim myIX As Integer = cboThickLine.SelectedIndex + 1
        myDP.LineWidth = CDbl(myLThick.Item(myIX).Tag)
        Call UpdateDrawing()
    End Sub

    Private Sub cboTypeLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTypeLine.SelectedIndexChanged
        If myCalledInternal Then Return
        ' Relies on the combo order matching DashStyle values, as set up in InitializeLists.
        myDP.LineStyle = CType(cboTypeLine.SelectedIndex, System.Drawing.Drawing2D.DashStyle)
        Call UpdateDrawing()
    End Sub

    Private Sub cboArrowEnd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArrowEnd.SelectedIndexChanged
        If myCalledInternal Then Return
        Dim myIX As Integer = Me.cboArrowEnd.SelectedIndex
        ' The parallel array turns the row into the head type, independent of how the row is
        ' labelled.
        myProps.Arrow2.HeadType = CType(myDatArTypeEnd(myIX), ArrowHeadTypes)
        Call UpdateDrawing()
    End Sub
    Private Sub cboArrowSizeEnd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArrowSizeEnd.SelectedIndexChanged
        If myCalledInternal Then Return
        Dim myIX As Integer = Me.cboArrowSizeEnd.SelectedIndex
        ' One factor drives both axes so the arrowhead scales uniformly.
        myProps.Arrow2.ScaleX = CDbl(myDatArSizeEnd(myIX))
        myProps.Arrow2.ScaleY = myProps.Arrow2.ScaleX
        Call UpdateDrawing()
    End Sub

    Private Sub cboArrowSizeStart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArrowSizeStart.SelectedIndexChanged
        If myCalledInternal Then Return
        Dim myIX As Integer = Me.cboArrowSizeStart.SelectedIndex
        myProps.Arrow1.ScaleX = CDbl(myDatArSizeStart(myIX))
        myProps.Arrow1.ScaleY = myProps.Arrow1.ScaleX
        Call UpdateDrawing()
    End Sub

    Private Sub cboArrowStart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArrowStart.SelectedIndexChanged
        If myCalledInternal Then Return
        Dim myIX As Integer = Me.cboArrowStart.SelectedIndex
        myProps.Arrow1.HeadType = CType(myDatArTypeStart(myIX), ArrowHeadTypes)
        Call UpdateDrawing()
    End Sub

    Private Sub chkLeaderEnd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLeaderEnd.CheckedChanged
        ' The leader and fill boxes are not guarded by the flag, so they also run while
        ' InitializeDisplay loads the current values.
        myProps.Arrow2.ShowLeader = Me.chkLeaderEnd.Checked
        Call UpdateDrawing()
    End Sub

    Private Sub chkLeaderStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLeaderStart.CheckedChanged
        myProps.Arrow1.ShowLeader = Me.chkLeaderStart.Checked
        Call UpdateDrawing()
    End Sub

    Private Sub chkFillStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFillStart.CheckedChanged
        myProps.Arrow1.Filled = Me.chkFillStart.Checked
        Call UpdateDrawing()
    End Sub

    Private Sub chkFillEnd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFillEnd.CheckedChanged
        myProps.Arrow2.Filled = Me.chkFillEnd.Checked
        Call UpdateDrawing()
    End Sub

    '--------------------------------------------------------------------------
    ' Draw Object Procedures
    Private Function UpdateObject() As FunctionResponse
        ' Copies the working text and draw settings back into myProps so DimLineProps returns them
        ' after OK.
        myProps.DrawProps = myDP
        myProps.TextProps = myTP
        ' Arrow Props Assigned when selected
        myProps.Arrow1.HeadType = CType(myDatArTypeStart(Me.cboArrowStart.SelectedIndex), ArrowHeadTypes)
        myProps.Arrow2.HeadType = CType(myDatArTypeEnd(Me.cboArrowEnd.SelectedIndex), ArrowHeadTypes)
    End Function
    Private Function UpdateDrawing() As FunctionResponse
        ' Update the sample object displayed on fRCDDimLineProperties to relect the choice
        myDL.SetArrowStart(myProps.Arrow1)
        myDL.SetArrowEnd(myProps.Arrow2)
        ' Assgin values
        myDL.DrawProperties = myDP
        myDL.TextProperties = myTP
        ' Pushes every current setting to the sample entity, then resets the view and redraws it.
        myViewer.ResetView(True)
        myViewer.RefreshDisplay()
    End Function

    '--------------------------------------------------------------------------
    ' Cancel and accepting changes procedures
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Only the response flag changes here; the edits already written into myProps stay there.
        myUserResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Must run before closing so the text and draw edits are part of DimLineProps when the
        ' caller reads it.
        Call UpdateObject()
        myUserResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    '--------------------------------------------------------------------------
    ' Advanced Setting : GVOs to view if required
    Private Sub miAdvanced_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miAdvanced.Click
        Dim frm As New fCDPrefViewOpts
        With frm
            .Text = " Display Options: Screen"
            .OutPutDevice = OutputDevices.GDIPlus   ' Set Screen Option
            .ShowDialog()
            If .UserResponse = UserResponseTypes.OK Then
                ' Update Drawing Options GVO
                Dim iDwg, cDwg As Integer
                ' On OK, reapplies the screen view options to each open drawing in
                ' cAppDet.Drawings, which is indexed from 0.
                cDwg = cAppDet.Drawings.Count
                For iDwg = 0 To cDwg - 1
                    cAppDet.Drawings(iDwg).AssignViewPropsFromViewOpts()
                Next iDwg
            End If
        End With
        frm.Dispose()
    End Sub

End Class
