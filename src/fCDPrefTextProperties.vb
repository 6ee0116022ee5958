' Runs a dialog for editing one sTextProperties value: font, size, colour, bold, italic, all-caps
' and a combined vertical/horizontal alignment. The caller must assign TextProps before showing
' the form, because only that setter fills the lists and then shows the value's settings in the
' controls. After that, each control handler writes the user's change straight into myTP. OK or
' Cancel records the result in UserResponse and closes the form, and the caller then reads
' UserResponse and TextProps. Option Compare Text makes the string tests on the alignment list
' case-insensitive.
Option Compare Text

Public Class fCDPrefTextProperties
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        '
        cApp.ConfromFormToZENLELIXStandards(Me)
        '
        Me.Text = " Text Properties"
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True
        '
        myInternal = False
        '
    End Sub
#Region "Private Variables"
    ''' <summary>
    ''' This holds Ignore until OK or Cancel is clicked, so a form closed any other way reports
    ''' Ignore.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private myUserResponse As UserResponseTypes = UserResponseTypes.Cancel
    ''' <summary>
    ''' This is the value being edited. Control handlers change it in place as the user works.
    ''' </summary>
    Private myTP As sTextProperties
    ''' <summary>
    ''' While True, the combo-box SelectedIndexChanged handlers skip writing into myTP. This lets
    ''' selections made by code leave the edited value alone.
    ''' </summary>
    Private myCalledInternal As Boolean

#End Region
    '
#Region "Public Properties"
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            '
            UserResponse = myResponse
            '
        End Get
    End Property
    ''' <summary>
    ''' Setting this reloads every list and then shows the new value's settings, in that order,
    ''' because InitializeDisplay selects items that InitializeLists must already have added.
    ''' </summary>
    Public Property TextProps() As sTextProperties
        Get
            '
            TextProps = Me.myTP
            '
        End Get
        Set(ByVal Value As sTextProperties)
            '
            myTP = Value
            '
            Call InitializeLists()
            Call InitializeDisplay()
            '
        End Set
    End Property
#End Region
    '
#Region "Private Functions and Subs"
    Private Sub InitializeLists()
        ' Stops the SelectedIndexChanged handlers from copying the default selections below into
        ' myTP. InitializeDisplay runs after the flag is cleared, so its font and size selections do
        ' write back; it sets the flag again around its alignment selection.
        myCalledInternal = True
        Dim i As Integer
        With cboFont
            .Items.Clear()
            .Items.Add("Arial")
            .Items.Add("Arial Narrow")
            .Items.Add("Times New Roman")
            .SelectedIndex = 0
        End With
        With cboFontSize
            .Items.Clear()
            ' The loop starts at 1, so TextSizes(0) is never listed, and list item k shows
            ' TextSizes(k + 1).
            For i = 1 To cApp.TextSizes.GetUpperBound(0)
                .Items.Add(cApp.TextSizes(i).ToString)
            Next i
            ' The default is the third listed size, which is TextSizes(3).
            .SelectedIndex = 2
        End With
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
        myCalledInternal = False
    End Sub
    Private Function InitializeDisplay() As FunctionResponse
        Dim I As Integer
        ' The label's background colour is both the colour swatch and the place the colour picker
        ' starts from.
        lblClrText.BackColor = myTP.Color
        Try
            ' If the name matches a list item, that item becomes selected. If the assignment
            ' throws, the first font is used instead.
            cboFont.Text = myTP.FontName
        Catch ex As Exception
            cboFont.SelectedIndex = 0
        End Try
        Try
            cboFontSize.Text = myTP.Size.ToString
        Catch ex As Exception
            cboFontSize.SelectedIndex = 2
        End Try
        ' The alignment pair is turned into a list index. A FullAuto vertical with a set
        ' horizontal goes to the Mid row (4–6). A FullAuto horizontal with a set vertical goes to
        ' the centre column. OutLeft and OutRight show as Left and Right. For example, Bot with
        ' OutRight gives 9, "Bottom Right". Any pair not handled below stays at 0, "Full Auto".
        I = 0
        Select Case myTP.VAlign
            Case VerAlignTypes.FullAuto
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        I = 0
                    Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                        I = 4
                    Case HorAlignTypes.Mid
                        I = 5
                    Case HorAlignTypes.Right, HorAlignTypes.OutRight
                        I = 6
                End Select
            Case VerAlignTypes.Top
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        I = 2
                    Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                        I = 1
                    Case HorAlignTypes.Mid
                        I = 2
                    Case HorAlignTypes.Right, HorAlignTypes.OutRight
                        I = 3
                End Select
            Case VerAlignTypes.Mid
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        I = 5
                    Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                        I = 4
                    Case HorAlignTypes.Mid
                        I = 5
                    Case HorAlignTypes.Right, HorAlignTypes.OutRight
                        I = 6
                End Select
            Case VerAlignTypes.Bot
                Select Case myTP.HAlign
                    Case HorAlignTypes.FullAuto
                        I = 8
                    Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                        I = 7
                    Case HorAlignTypes.Mid
                        I = 8
                    Case HorAlignTypes.Right, HorAlignTypes.OutRight
                        I = 9
                End Select
        End Select
        ' The flag is needed because the index is only an approximation of the value. Without it,
        ' selecting "Mid Left" for VAlign FullAuto with HAlign Left would write VAlign Mid back
        ' into myTP.
        myCalledInternal = True
        cboTxtAlign.SelectedIndex = I
        myCalledInternal = False
        ' The CheckedChanged handlers run here but only copy back the same values they were given.
        chkBold.Checked = myTP.Bold
        chkItalic.Checked = myTP.Italic
        chkAllCap.Checked = myTP.AllCaps
    End Function
    Private Function UpdateObject() As FunctionResponse

    End Function
#End Region
    '
#Region "Control Events"
    '
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The edits are already in myTP. A caller that gets Cancel must ignore TextProps, because
        ' this form keeps no copy of the original value.
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub chkBold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBold.CheckedChanged
        myTP.Bold = chkBold.Checked
    End Sub

    Private Sub chkItalic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkItalic.CheckedChanged
        myTP.Italic = chkItalic.Checked
    End Sub

    Private Sub chkAllCap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllCap.CheckedChanged
        myTP.AllCaps = chkAllCap.Checked
    End Sub

    Private Sub cboTxtAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTxtAlign.SelectedIndexChanged
        If Not myCalledInternal Then
            ' Each case must match an item added in InitializeLists. Any other text changes
            ' nothing.
            Select Case cboTxtAlign.Text
                Case Is = "Full Auto"
                    myTP.VAlign = VerAlignTypes.FullAuto
                    myTP.HAlign = HorAlignTypes.FullAuto
                Case Is = "Top Left"
                    myTP.VAlign = VerAlignTypes.Top
                    myTP.HAlign = HorAlignTypes.Left
                Case Is = "Top Center"
                    myTP.VAlign = VerAlignTypes.Top
                    myTP.HAlign = HorAlignTypes.Mid
                Case Is = "Top Right"
                    myTP.VAlign = VerAlignTypes.Top
                    myTP.HAlign = HorAlignTypes.Right
                Case Is = "Mid Left"
                    myTP.VAlign = VerAlignTypes.Mid
                    myTP.HAlign = HorAlignTypes.Left
                Case Is = "Mid Center"
                    myTP.VAlign = VerAlignTypes.Mid
                    myTP.HAlign = HorAlignTypes.Mid
                Case Is = "Mid Right"
                    myTP.VAlign = VerAlignTypes.Mid
                    myTP.HAlign = HorAlignTypes.Right
                Case Is = "Bottom Left"
                    myTP.VAlign = VerAlignTypes.Bot
                    myTP.HAlign = HorAlignTypes.Left
                Case Is = "Bottom Center"
                    myTP.VAlign = VerAlignTypes.Bot
                    myTP.HAlign = HorAlignTypes.Mid
                Case Is = "Bottom Right"
                    myTP.VAlign = VerAlignTypes.Bot
                    myTP.HAlign = HorAlignTypes.Right
            End Select
        End If
    End Sub

    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        If Not myCalledInternal Then
            Try
                ' This runs only when the selected index changes, not for typed text. A size that
                ' fails to convert is ignored, so myTP keeps its previous size.
                myTP.Size = CType(cboFontSize.Text, Double)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub cboFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        If Not myCalledInternal Then
            ' This stores the display text of the selected font.
            myTP.FontName = cboFont.Text
        End If
    End Sub

    Private Sub lblClrText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClrText.Click
        ' The colour dialog opens on the current colour. The swatch and myTP change only when the
        ' user confirms with OK.
        dlgColor.Color = CType(sender, Control).BackColor
        If dlgColor.ShowDialog() = DialogResult.OK Then
            CType(sender, Control).BackColor = dlgColor.Color
            myTP.Color = dlgColor.Color
        End If
    End Sub
#End Region

End Class
