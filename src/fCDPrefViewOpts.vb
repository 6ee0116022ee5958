' A dialog for editing the application's view options one at a time, for either screen drawing
' (GDIPlus) or printing, chosen through OutPutDevice before the form loads. Load takes the option
' set from Duplicate() of cApp.ViewOptions, fills the combo boxes, builds a tree of categories and
' options, and shows option 1. Selecting an option in the tree first writes the drawing, text and
' arrow buffers (myDP, myTP, myArr1, myArr2) back into the set, then loads the new option into
' those buffers and the controls. Most control handlers change only those buffers. OK writes the
' buffers back and hands the set to cApp.ViewOptions, while Cancel leaves cApp untouched.
Option Compare Text

Public Class fCDPrefViewOpts
    ''' <summary>
    ''' The option set being edited. It comes from Duplicate() at load or from the defaults, and
    ''' reaches cApp only in cmdOK_Click.
    ''' </summary>
    Private myOpts As sViewOptions
    ''' <summary>
    ''' Index into myOpts.Item/Items of the option on screen, parsed from the digits of the tree
    ''' node tag. UpdateOptObjects does nothing while it is zero or less.
    ''' </summary>
    Private myOptID As Integer
    ''' <summary>
    ''' Decides which pair of property sets is loaded and saved: DrawProps/TextDraw for GDIPlus,
    ''' PrintProps/TextPrint for Printer. Arrow1/Arrow2 are saved for both devices.
    ''' </summary>
    Private myDevice As OutputDevices
    Private myDP As sDrawProperties, myTP As sTextProperties
    ''' <summary>
    ''' myArr1 backs the start-arrow controls and myArr2 backs the end-arrow controls.
    ''' </summary>
    Private myArr1 As sArrowHead, myArr2 As sArrowHead

    ''' <summary>
    ''' myLThick is 1-based. Combo item k-1 shows entry k, and the entry's Tag is the line width.
    ''' </summary>
    Private myLType As sSelectableList, myLThick As sSelectableList, myFonts As sSelectableList, myTxts As sSelectableList
    ''' <summary>
    ''' Parallel arrays: element i holds the value behind item i of the matching combo. AddToCBox
    ''' builds them, and the SelectedIndexChanged handlers and SetComboOptionFromItemData read them.
    ''' </summary>
    Private myDatArTypeStart() As Object, myDatArTypeEnd() As Object, myDatArSizeStart() As Object, myDatArSizeEnd() As Object
    ''' <summary>
    ''' True only while InitializeLists runs, so the four arrow combo handlers ignore selection
    ''' changes while their data arrays are still being filled.
    ''' </summary>
    Private myCalledInternal As Boolean


    ''' <summary>
    ''' These fallback colors are replaced in Load from designer controls. EnableGroup uses them to
    ''' restore a group's look when it is re-enabled.
    ''' </summary>
    Private myClrTextAll As Color = Color.Black
    Private myClrTextGrp As Color = Color.Black
    Private myClrTextGray As Color = Color.Gray
    Private myClrBackLbl As Color = BackColor, myClrBackCbo As Color = Color.White, myClrBackChk As Color = Color.White

    Private Enum NodeTypes
        Root
        Category
        VOption
    End Enum
    ''' <summary>
    ''' Read by the caller after the form closes. It stays Cancel unless OK is clicked, including
    ''' when the window is closed any other way.
    ''' </summary>
    Public UserResponse As UserResponseTypes = UserResponseTypes.Cancel


    Public Property OutPutDevice() As OutputDevices
        Get
            Return myDevice
        End Get
        Set(ByVal value As OutputDevices)
            myDevice = value
        End Set
    End Property
    ''' <summary>
    ''' Order matters. The colors are captured before EnableGroup can gray anything, and the lists
    ''' are filled before UpdateOptDisplay selects items in them.
    ''' </summary>
    Private Sub fCDViewOptsNew_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        myOpts = cApp.ViewOptions.Duplicate()

        myClrTextAll = Label1.ForeColor()
        myClrTextGrp = grpLine.ForeColor()
        myClrTextGray = lblGray.ForeColor()
        myClrBackLbl = lblGray.BackColor()
        myClrBackCbo = cboThickLine.BackColor
        myClrBackChk = chkVisible.BackColor

        InitializeLists()

        UpdateTreeView()
        ' Option 1 is shown at start even though no tree node is selected yet.
        myOptID = 1
        UpdateOptDisplay()
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from myOpts. Each node tag carries a three-letter kind and a three-digit
    ''' number that trvMain_AfterSelect and GetTreeNodeType read back.
    ''' </summary>
    Private Function UpdateTreeView() As FunctionResponse
        Dim kCat As Integer, kOpt As Integer
        Dim myCats() As String, myOptList As sSelectableList
        Dim maxCat As Integer, maxOpt As Integer
        Dim rootNode As TreeNode, nodeC As TreeNode, nodeO As TreeNode

        myCats = myOpts.GetCategoryList()
        ' Index 0 of the category list is skipped. Categories run from 1 to the upper bound.
        maxCat = myCats.GetUpperBound(0)
        trvMain.BeginUpdate()
        trvMain.Nodes.Clear()
        trvMain.ImageList = ImageListOfTree
        rootNode = trvMain.Nodes.Add("Screen View Settings")
        rootNode.Tag = "Root000"
        rootNode.ImageIndex = 0 : rootNode.SelectedImageIndex = 0

        For kCat = 1 To maxCat
            myOptList = myOpts.GetOptionsForCategory(kCat, True)
            maxOpt = myOptList.Count()
            ' Categories with no options get no node at all.
            If maxOpt > 0 Then
                nodeC = rootNode.Nodes.Add(myCats(kCat))

                ' Format "00#" pads to three digits, so category 4 becomes "Cat004". Option Tag
                ' "12" becomes "Opt012". IDs of 1000 or more would give four digits, which the
                ' three-character read-back in trvMain_AfterSelect cannot hold.
                nodeC.Tag = "Cat" & Format(kCat, "00#")
                nodeC.ImageIndex = 1
                nodeC.SelectedImageIndex = 2

                For kOpt = 1 To maxOpt
                    nodeO = nodeC.Nodes.Add(myOptList(kOpt).Value)
                    nodeO.Tag = "Opt" & Format(CInt(myOptList(kOpt).Tag), "00#")
                    nodeO.ImageIndex = 3
                    nodeO.SelectedImageIndex = 4
                Next
            End If
        Next
        rootNode.Expand()

        trvMain.EndUpdate()


    End Function
    ''' <summary>
    ''' Fills every combo once, with myCalledInternal set so arrow handlers skip the selection
    ''' changes this causes.
    ''' </summary>
    Private Sub InitializeLists()
        myCalledInternal = True

        'Ltype Thick
        myLThick.Add("1-Nomal", True, "1")
        myLThick.Add("2-Double", True, "2")
        myLThick.Add("3-Thick", True, "3")
        myLThick.Add("4-Very Thick", True, "4")

        For k = 1 To myLThick.Count
            cboThickLine.Items.Add(myLThick.Item(k).Value)
        Next
        cboThickLine.SelectedIndex = 0

        With cboTypeLine
            .Items.Clear()
            ' GetNames returns the DashStyle names in value order, so the selected index equals
            ' the DashStyle value that cboTypeLine_SelectedIndexChanged stores.
            .Items.AddRange([Enum].GetNames(GetType(Drawing2D.DashStyle)))
            .SelectedIndex = 0
        End With

        With cboFont
            .Items.Clear()
            .Items.Add("Arial")
            .Items.Add("TimesNewRoman")
            .SelectedIndex = 0
        End With
        With cboFontSize
            .Items.Clear()
            ' TextSizes is read from index 1. Selecting index 3 requires at least four sizes.
            For k = 1 To cApp.TextSizes.GetUpperBound(0)
                .Items.Add(cApp.TextSizes(k).ToString())
            Next
            .SelectedIndex = 3
        End With

        With cboTxtAlign
            Dim myAligns() As String, k As Integer
            myAligns = [Enum].GetNames(GetType(VerAlignTypes))
            .Items.Clear()
            ' Each text must be a VerAlignTypes name, because cboTxtAlign_SelectedIndexChanged
            ' parses the combo text with Enum.Parse.
            .Items.Add("FullAuto")
            .Items.Add("Top")
            .Items.Add("Mid")
            .Items.Add("Bot")
            .SelectedIndex = 0
        End With

        cboArrowStart.ImageList = imlArrowLeft
        With cboArrowStart
            .Items.Clear()
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.None, "None", 0)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Simple, "Simple", 1)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.SimpleShort, "Simple Short", 2)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Triangle, "Triangle", 3)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.TriangleShort, "Triangle Short", 4)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.HalfDn, "Half Up", 5)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.HalfUp, "Half Down", 6)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.BackSlash, "Slash", 7)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Slash, "Back Slash", 8)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Circle, "Circle", 9)
            AddToCBox(cboArrowStart, myDatArTypeStart, ArrowHeadTypes.Square, "Square", 10)
            .SelectedIndex = 0
        End With
        cboArrowEnd.ImageList = imlArrowRight
        With cboArrowEnd
            .Items.Clear()
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.None, "None", 0)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Simple, "Simple", 1)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.SimpleShort, "Simple Short", 2)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Triangle, "Triangle", 3)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.TriangleShort, "Triangle Short", 4)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.HalfUp, "Half Up", 5)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.HalfDn, "Half Down", 6)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Slash, "Slash", 7)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.BackSlash, "Back Slash", 8)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Circle, "Circle", 9)
            AddToCBox(cboArrowEnd, myDatArTypeEnd, ArrowHeadTypes.Square, "Square", 10)
            .SelectedIndex = 0
        End With
        With cboArrowSizeStart.Items
            cboArrowSizeStart.Items.Clear()
            ' Sizes are stored as Double. UpdateOptDisplay finds them again by comparing ToString
            ' results against the arrow's ScaleX.
            AddToCBox(cboArrowSizeStart, myDatArSizeStart, 0.5, "Small", 0)
            AddToCBox(cboArrowSizeStart, myDatArSizeStart, 1.0, "Normal", 0)
            AddToCBox(cboArrowSizeStart, myDatArSizeStart, 1.5, "Large", 0)
            AddToCBox(cboArrowSizeStart, myDatArSizeStart, 2.0, "Extra Large", 0)
            cboArrowSizeStart.SelectedIndex = 0
        End With
        With cboArrowSizeEnd
            .Items.Clear()
            AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 0.5, "Small", 0)
            AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 1.0, "Normal", 0)
            AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 1.5, "Large", 0)
            AddToCBox(cboArrowSizeEnd, myDatArSizeEnd, 2.0, "Extra Large", 0)
            .SelectedIndex = 0
        End With
        myCalledInternal = False
    End Sub
    ''' <summary>
    ''' Appends a display item and grows inData so that inData(i) holds the value for item i. For
    ''' example, the third item makes Count 3, so the value goes to inData(2). The array is passed
    ''' ByRef so the ReDim reaches the form's field. The array is never shrunk, so it stays aligned
    ''' only if each combo is filled once, from empty.
    ''' </summary>
    Private Sub AddToCBox(ByVal inCbo As ComboBox, ByRef inData() As Object, ByVal inDat As Object, ByVal inVal As Object, Optional ByVal inID As Integer = 0)
        inCbo.Items.Add(inVal)
        Dim i As Integer = inCbo.Items.Count
        ReDim Preserve inData(i - 1)
        inData(i - 1) = inDat
    End Sub

    ''' <summary>
    ''' Root and category nodes are ignored. Only option nodes switch the display.
    ''' </summary>
    Private Sub trvMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvMain.AfterSelect
        Dim temp As TreeNode = e.Node
        If temp IsNot Nothing Then
            Dim mytag As String = CStr(temp.Tag)
            If mytag IsNot Nothing Then
                Dim nType As NodeTypes = GetTreeNodeType(mytag)
                Dim myS As String
                If nType = NodeTypes.VOption Then
                    'save old option!!
                    UpdateOptObjects()
                    'change - Update Caption
                    myS = mytag.Substring(3, 3)
                    myOptID = CInt(myS)
                    'update the screen with caption etc...
                    UpdateOptDisplay()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Compares the first three characters of the tag case-insensitively (Option Compare Text).
    ''' "Root000" matches no test and falls through to the enum's default value 0, which is Root. A
    ''' tag shorter than three characters makes Substring throw.
    ''' </summary>
    Private Function GetTreeNodeType(ByVal inTag As String) As NodeTypes
        If inTag IsNot Nothing Then
            Dim myS As String
            myS = inTag.Substring(0, 3)
            If myS = "Rot" Then Return NodeTypes.Root
            If myS = "Cat" Then Return NodeTypes.Category
            If myS = "Opt" Then Return NodeTypes.VOption
        End If
    End Function
    ''' <summary>
    ''' Loads the option's caption, device-specific properties and arrows into the buffers and
    ''' controls. Setting a control's value raises its SelectedIndexChanged or CheckedChanged
    ''' handler, which writes the same value back into the buffer. When myDevice is neither device,
    ''' myDP and myTP keep the previous option's values.
    ''' </summary>
    Private Function UpdateOptDisplay() As FunctionResponse
        grpMain.Text = " " & myOpts.Item(myOptID).Caption & " "
        Select Case myDevice
            Case OutputDevices.GDIPlus
                myDP = myOpts.Item(myOptID).DrawProps
                myTP = myOpts.Item(myOptID).TextDraw
            Case OutputDevices.Printer
                myDP = myOpts.Item(myOptID).PrintProps
                myTP = myOpts.Item(myOptID).TextPrint
        End Select

        myArr1 = myOpts.Item(myOptID).Arrow1
        myArr2 = myOpts.Item(myOptID).Arrow2
        Dim myR As FunctionResponse
        chkVisible.Checked = myOpts.Item(myOptID).Visible
        cboLayer.Text = myOpts.Item(myOptID).LayerName

        Dim k As Integer

        ' A disabled group keeps showing the previous option's values, but the buffers still hold
        ' this option's values and are saved unchanged.
        If myOpts.Item(myOptID).HasLine = True Then
            EnableGroup(grpLine, True)
            chkLine.Checked = myDP.Outlined
            lblclrLine.BackColor() = myDP.LineColor
            Dim mynum As Integer = 0
            For k = 1 To myLThick.Count
                ' The matching entry sets the index. For example, LineWidth 3 matches entry 3,
                ' giving index 2. With no match the index stays 0, the first thickness.
                If myDP.LineWidth = myLThick.Item(k).Tag Then mynum = k - 1
            Next
            cboThickLine.SelectedIndex = mynum
            cboTypeLine.Text = myDP.LineStyle.ToString()
        Else
            EnableGroup(grpLine, False)
        End If
        If myOpts.Item(myOptID).HasFill = True Then
            EnableGroup(grpFill, True)
            chkFill.Checked = myDP.Filled
            ' The texture box can only be ticked when a texture file is named. Unticking it here
            ' doesn't touch myDP.Textured, since chkTextue writes only on Click.
            If myDP.TextureFile <> "" Then
                chkTextue.Enabled = True
                chkTextue.Checked = myDP.Textured
            Else
                chkTextue.Enabled = False
                chkTextue.Checked = False
            End If
            ' This assignment raises sldTransperancy_ValueChanged, which tints the label and
            ' writes Transparancy back. The next line then sets the label to FillColor1 as stored.
            sldTransperancy.Value = myDP.Transparancy
            lblClrFill.BackColor = myDP.FillColor1

        Else
            EnableGroup(grpFill, False)
        End If
        If myOpts.Item(myOptID).HasText = True Then
            EnableGroup(grpText, True)
            lblClrText.BackColor = myTP.Color
            chkBold.Checked = myTP.Bold
            chkItalic.Checked = myTP.Italic
            cboFont.Text = myTP.FontName
            cboFontSize.Text = myTP.Size.ToString()
            cboTxtAlign.Text = myTP.VAlign.ToString()
            chkAllCap.Checked = myTP.AllCaps
        Else
            EnableGroup(grpText, False)
        End If
        If myOpts.Item(myOptID).HasArrows = True Then
            EnableGroup(grpArrows, True)
            ' Selection is found by comparing ToString results. When nothing matches, the combo
            ' keeps its previous selection.
            SetComboOptionFromItemData(cboArrowStart, myDatArTypeStart, myArr1.HeadType)
            SetComboOptionFromItemData(cboArrowSizeStart, myDatArSizeStart, myArr1.ScaleX)
            chkLeaderStart.Checked = myArr1.ShowLeader
            chkFillStart.Checked = myArr1.Filled
            SetComboOptionFromItemData(cboArrowEnd, myDatArTypeEnd, myArr2.HeadType)
            SetComboOptionFromItemData(cboArrowSizeEnd, myDatArSizeEnd, myArr2.ScaleX)
            chkLeaderEnd.Checked = myArr2.ShowLeader
            chkFillEnd.Checked = myArr2.Filled
        Else
            EnableGroup(grpArrows, False)
        End If
    End Function
    ''' <summary>
    ''' Writes the buffers back into the current option and marks it Edited, whether or not anything
    ''' changed.
    ''' </summary>
    Private Function UpdateOptObjects() As FunctionResponse

        If myOptID > 0 Then
            myOpts.Items(myOptID).Edited = True
            Select Case myDevice
                Case OutputDevices.GDIPlus
                    myOpts.Items(myOptID).DrawProps = myDP
                    myOpts.Items(myOptID).TextDraw = myTP
                    myOpts.Items(myOptID).Arrow1 = myArr1
                    myOpts.Items(myOptID).Arrow2 = myArr2
                Case OutputDevices.Printer
                    myOpts.Items(myOptID).PrintProps = myDP
                    myOpts.Items(myOptID).TextPrint = myTP
                    myOpts.Items(myOptID).Arrow1 = myArr1
                    myOpts.Items(myOptID).Arrow2 = myArr2
            End Select

        End If
    End Function
    ''' <summary>
    ''' Enables or disables the direct children of a group and recolors them. Every child is grayed
    ''' first. Disabling then takes the group's back color, and enabling restores colors by the
    ''' child's runtime type name. Each block sits in its own Try so a control that refuses a color
    ''' change doesn't stop the loop.
    ''' </summary>
    Private Sub EnableGroup(ByVal inGrp As GroupBox, ByVal inVal As Boolean)
        Dim k As Integer
        inGrp.Enabled = inVal
        For k = 0 To inGrp.Controls.Count - 1
            inGrp.Controls(k).Enabled = inVal
            Try
                inGrp.Controls.Item(k).ForeColor = myClrTextGray
            Catch ex As Exception
            End Try
            Try
                If inVal = False Then
                    inGrp.Controls.Item(k).BackColor = inGrp.BackColor
                Else
                    Dim myS As String = inGrp.Controls.Item(k).GetType.ToString()
                    ' Type names must match exactly, apart from case. A control subclass not
                    ' listed here takes the label branch.
                    If myS = "System.Windows.Forms.GroupBox" Then
                        inGrp.Controls.Item(k).ForeColor = myClrTextGrp
                    ElseIf myS = "System.Windows.Forms.CheckBox" Then
                        inGrp.Controls.Item(k).ForeColor = myClrTextAll
                        inGrp.Controls.Item(k).BackColor = myClrBackChk
                    ElseIf myS = "System.Windows.Forms.ComboBox" Then
                        inGrp.Controls.Item(k).ForeColor = myClrTextAll
                        inGrp.Controls.Item(k).BackColor = myClrBackCbo
                    ElseIf myS = "CSINAControls.ZENLELIXComboBox" Then
                        ' we also have custom combos
                        inGrp.Controls.Item(k).ForeColor = myClrTextAll
                        inGrp.Controls.Item(k).BackColor = myClrBackCbo
                    Else
                        'its probably a label
                        inGrp.Controls.Item(k).ForeColor = myClrTextAll
                        inGrp.Controls.Item(k).BackColor = myClrBackLbl
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Selects the first item whose data value has the same ToString as inItem and returns its
    ''' index. With no match the selection is left alone and the function returns 0, the same result
    ''' as a match at index 0. inItemAr needs at least as many elements as the combo has items.
    ''' </summary>
    Private Function SetComboOptionFromItemData(ByVal inCbo As ComboBox, ByVal inItemAr() As Object, ByVal inItem As Object) As Integer
        Dim k As Integer
        Dim mymax As Integer = inCbo.Items.Count()
        For k = 0 To mymax - 1
            If inItemAr(k).ToString() = inItem.ToString() Then
                inCbo.SelectedIndex = k
                Return k
            End If
        Next
    End Function
    Private Sub LabelLineColorChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblclrLine.Click
        ' The dialog opens on the label's current color. Only OK changes the label and the buffer.
        dlgColor.Color = CType(sender, Label).BackColor
        If dlgColor.ShowDialog = Windows.Forms.DialogResult.OK Then
            CType(sender, Label).BackColor = dlgColor.Color
            myDP.LineColor() = dlgColor.Color
        End If
    End Sub

    Private Sub LabelTextColorChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClrText.Click
        dlgColor.Color = CType(sender, Label).BackColor
        If dlgColor.ShowDialog = Windows.Forms.DialogResult.OK Then
            CType(sender, Label).BackColor = dlgColor.Color
            myTP.Color() = dlgColor.Color
        End If
    End Sub
    ''' <summary>
    ''' Picks a fill color and shows it on the label with alpha 255 minus the transparency. For
    ''' example, Transparancy 100 gives alpha 155. FillColor1 stores the picked color as the dialog
    ''' returned it.
    ''' </summary>
    Private Sub LabelColorChange2(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClrFill.Click
        dlgColor.Color = CType(sender, Label).BackColor
        If dlgColor.ShowDialog = Windows.Forms.DialogResult.OK Then
            CType(sender, Label).BackColor = dlgColor.Color
            Dim rr As Color = dlgColor.Color()
            Dim tt As Byte
            ' Setting the slider can raise sldTransperancy_ValueChanged with the old FillColor1.
            ' The label is then repainted with the new color two lines below.
            sldTransperancy.Value = myDP.Transparancy()
            tt = 255 - sldTransperancy.Value
            lblClrFill.BackColor = Color.FromArgb(tt, rr.R, rr.G, rr.B)
            myDP.FillColor1() = rr
        End If
    End Sub
    Private Sub sldTransperancy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sldTransperancy.ValueChanged
        Dim rr As Color = myDP.FillColor1
        Dim tt As Byte
        ' Alpha is 255 minus the slider value, so a slider at 40 gives alpha 215. The slider
        ' value itself is what gets stored in Transparancy.
        tt = 255 - sldTransperancy.Value
        lblClrFill.BackColor = Color.FromArgb(tt, rr.R, rr.G, rr.B)
        myDP.Transparancy() = sldTransperancy.Value
    End Sub

    ''' <summary>
    ''' These handlers use Click, not CheckedChanged, so they fire only on user clicks.
    ''' UpdateOptDisplay setting Checked doesn't write back through them.
    ''' </summary>
    Private Sub chkTextue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTextue.Click
        myDP.Textured() = chkTextue.Checked
    End Sub

    Private Sub chkFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFill.Click
        myDP.Filled() = chkFill.Checked
    End Sub

    Private Sub chkItalic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkItalic.Click
        myTP.Italic() = chkItalic.Checked
    End Sub

    Private Sub chkLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLine.Click
        myDP.Outlined() = chkLine.Checked
    End Sub

    Private Sub chkText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkText.Click
        myTP.Visible() = chkText.Checked
    End Sub

    ''' <summary>
    ''' Visibility goes straight into the option as well as into the draw buffer, so the
    ''' option-level value changes without waiting for a save.
    ''' </summary>
    Private Sub chkVisible_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible.Click
        myOpts.Items(myOptID).Visible = chkVisible.Checked
        myDP.Visible() = chkVisible.Checked
    End Sub
    Private Sub chkBold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBold.Click
        myTP.Bold() = chkBold.Checked
    End Sub
    Private Sub cboFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        myTP.FontName() = cboFont.Text
    End Sub

    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        ' Items come from TextSizes ToString, so CDbl reads them back as numbers.
        myTP.Size() = CDbl(cboFontSize.Text)
    End Sub

    Private Sub cboLayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLayer.SelectedIndexChanged
        ' Written straight to the option, not the buffer. Only a list selection raises this event,
        ' so typed text that leaves the selection alone is not stored.
        myOpts.Items(myOptID).LayerName = cboLayer.Text
    End Sub

    Private Sub cboThickLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboThickLine.SelectedIndexChanged
        ' Add 1 because myLThick is 1-based. For example, combo index 2 reads entry 3, whose Tag
        ' is "3".
        Dim myIndex As Integer = cboThickLine.SelectedIndex + 1
        myDP.LineWidth() = myLThick.Item(myIndex).Tag
    End Sub
    Private Sub cboTypeLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTypeLine.SelectedIndexChanged
        myDP.LineStyle() = cboTypeLine.SelectedIndex()
    End Sub
    Private Sub cboTxtAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTxtAlign.SelectedIndexChanged
        ' Enum.Parse throws if the combo text is not a VerAlignTypes name.
        myTP.VAlign = CType([Enum].Parse(GetType(VerAlignTypes), cboTxtAlign.Text()), VerAlignTypes)
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when UpdateOptDisplay sets the box, writing the same value back.
    ''' </summary>
    Private Sub chkAllCap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllCap.CheckedChanged
        myTP.AllCaps = chkAllCap.Checked()
    End Sub

    Private Sub cboArrowEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboArrowEnd.SelectedIndexChanged
        If myCalledInternal Then Exit Sub
        Dim myIndex As Integer = cboArrowEnd.SelectedIndex
        myArr2.HeadType = myDatArTypeEnd(myIndex)
    End Sub

    Private Sub cboArrowSizeEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboArrowSizeEnd.SelectedIndexChanged
        If myCalledInternal Then Exit Sub
        Dim myIndex As Integer = cboArrowSizeEnd.SelectedIndex
        ' One chosen size scales the arrow equally in X and Y.
        myArr2.ScaleX = myDatArSizeEnd(myIndex)
        myArr2.ScaleY = myArr2.ScaleX
    End Sub

    Private Sub cboArrowSizeStart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboArrowSizeStart.SelectedIndexChanged
        If myCalledInternal Then Exit Sub
        Dim myIndex As Integer = cboArrowSizeStart.SelectedIndex
        myArr1.ScaleX = myDatArSizeStart(myIndex)
        myArr1.ScaleY = myArr1.ScaleX
    End Sub

    Private Sub cboArrowStart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboArrowStart.SelectedIndexChanged
        If myCalledInternal Then Exit Sub
        Dim myIndex As Integer = cboArrowStart.SelectedIndex
        myArr1.HeadType = myDatArTypeStart(myIndex)
    End Sub

    Private Sub chkLeaderEnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeaderEnd.CheckedChanged
        myArr2.ShowLeader = chkLeaderEnd.Checked
    End Sub
    Private Sub chkLeaderStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeaderStart.CheckedChanged
        myArr1.ShowLeader = chkLeaderStart.Checked
    End Sub

    Private Sub chkFillStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFillStart.CheckedChanged
        myArr1.Filled = chkFillStart.Checked
    End Sub

    Private Sub chkFillEnd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFillEnd.CheckedChanged
        myArr2.Filled = chkFillEnd.Checked
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' myOpts is dropped, so cApp.ViewOptions keeps its earlier contents.
        UserResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saves the option on screen first, so its edits are included in the set handed to cApp.
        UpdateOptObjects()
        cApp.ViewOptions = myOpts
        UserResponse = UserResponseTypes.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Replaces the whole set with the defaults and reloads the current option. myOptID and the
    ''' tree stay as they are, and the buffered edits are overwritten.
    ''' </summary>
    Private Sub cmdDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefaults.Click
        myOpts = cApp.ViewOptionsDefault.Duplicate()
        UpdateOptDisplay()
    End Sub

    ''' <summary>
    ''' For every option from 1 to Count, copies the other device's draw and text properties onto
    ''' the current device. Arrows are shared by both devices and are not copied. The buffers are
    ''' not saved first, so the reload at the end replaces any pending edits to the option on
    ''' screen.
    ''' </summary>
    Private Sub cmdSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSame.Click
        'if its gdi then its the same as screen
        Dim maxK As Integer, k As Integer, j As Integer, z As Integer
        If myDevice = OutputDevices.GDIPlus Then
            maxK = myOpts.Count
            For k = 1 To maxK
                myOpts.Items(k).DrawProps = myOpts.Item(k).PrintProps
                myOpts.Items(k).TextDraw = myOpts.Item(k).TextPrint
            Next
        ElseIf myDevice = OutputDevices.Printer Then
            j = myOpts.Count()
            For z = 1 To j
                myOpts.Items(z).PrintProps = myOpts.Item(z).DrawProps
                myOpts.Items(z).TextPrint = myOpts.Item(z).TextDraw
            Next
        End If

        UpdateOptDisplay()
    End Sub
End Class
