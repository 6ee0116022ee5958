' Supplies the pieces for building preference forms: typed collections of preferences and of
' Windows Forms controls, a structure that reads a control's layout from XML and builds
' label-and-input rows from it, and a structure that reads an action description. A layout is read
' first with sUIControl.ReadFromXML. The Add...Controls methods then place new controls at tab
' stop offsets from Location and append them to a cWinControls collection, which can enable or
' disable them together. String comparisons here follow Option Compare Text and ignore case.
Option Compare Text
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
''' <summary>
''' Typed collection of cDetPreferance objects built on cBaseCollection.
''' </summary>
Public Class cDetPreferences
    Inherits cBaseCollection
    Sub PopulateTreeView(ByVal inTree As TreeView)
        For I As Integer = 0 To Count - 1

        Next
    End Sub
    Overloads Function Add(ByVal inObj As cDetPreferance, Optional ByVal inKey As String = "") As cDetPreferance
        ' Returns the object added; one with no IDName gets the new list count as text, such as
        ' "3" when it becomes the third item.
        If inKey = "" Then inKey = inObj.IDName
        List.Add(inObj)
        If inObj.IDName = "" Then inObj.IDName = CStr(List.Count)
        Return inObj
    End Function

    Overloads Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored.
        If Index > Me.Count - 1 Or Index < 0 Then
        Else
            List.RemoveAt(Index)
        End If
    End Sub


    ''' <summary>
    ''' Shadows the base indexer to return cDetPreferance and, as the default property, allows
    ''' prefs(i); an item of another type fails the cast.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cDetPreferance
        Get
            Return CType(List.Item(Index), cDetPreferance)
        End Get
    End Property

End Class

''' <summary>
''' Describes one control row read from a layout file. Because it is a value type, ReadFromXML fills
''' only the variable it is called on, and the builder methods use the fields of that same copy.
''' </summary>
Public Structure sUIControl
    Dim ClassName As String
    Dim Size As System.Drawing.Size
    Dim Location As System.Drawing.Point
    Dim DataSource As String
    Dim Level As String
    ''' <summary>
    ''' Column offsets in pixels from Location.X: TabStop(1) starts the caption, TabStop(2) the
    ''' input, and TabStop(3) the unit label.
    ''' </summary>
    Dim Tabs() As Integer
    Dim BackColor As System.Drawing.Color
    Public Sub SetControlSize(ByRef inCtrl As Control)
        With inCtrl
            .Width = Size.Width
            .Height = Size.Height
            .Left = Location.X
            .Top = Location.Y
            ' The back color is applied only when one was read, since Color.Empty marks that none
            ' was.
            If BackColor.Equals(Color.Empty) = False Then
                .BackColor = BackColor
            End If
        End With
    End Sub
    Public Function AddComboGroupControls(ByVal inCtrls As cWinControls, ByVal inLblCap As String, ByVal inList() As String, inText As String) As cWinControls
        Dim LblCtrl As Control
        Dim CboCtrl As ComboBox

        LblCtrl = New Label
        With LblCtrl
            ' With tab stops 0, 10, 130 and Location.X 8, the label starts at 18 and is 130-10-4 =
            ' 116 wide, leaving a 4 pixel gap before the combo at 138.
            .Width = TabStop(2) - TabStop(1) - 4
            .Height = 17
            .Left = Location.X + TabStop(1)
            ' The label is shifted down 3 pixels so its 17 pixel height sits level with the taller
            ' input beside it.
            .Top = Location.Y + 3
            .Text = inLblCap
            .ForeColor = SystemColors.ControlText
        End With
        inCtrls.Add(LblCtrl, "")

        CboCtrl = New ComboBox
        With CboCtrl
            ' The combo runs from TabStop(2) to the row's right edge: Size.Width 300 with
            ' TabStop(2) 130 gives 170.
            .Width = Size.Width - TabStop(2)
            .Height = Size.Height
            .Left = Location.X + TabStop(2)
            .Top = Location.Y
            .ForeColor = SystemColors.ControlText
            .DropDownStyle = ComboBoxStyle.DropDownList
            ' Items are filled when the list has at least one entry.
            If Not inList Is Nothing AndAlso inList.GetUpperBound(0) >= 0 Then
                .Items.AddRange(inList)
                Try
                    'Change Text to Item Index
                    If inText <> "" Then
                        Dim iSel As Integer = -1
                        ' Looks for an item equal to inText, ignoring case. With no match or empty
                        ' text the first item is selected, and any exception during selection also
                        ' falls back to the first item. With an empty or missing list, nothing is
                        ' selected.
                        For I As Integer = 0 To .Items.Count - 1
                            If CStr(.Items.Item(I)) = inText Then
                                iSel = I
                                Exit For
                            End If
                        Next I
                        If iSel > -1 Then
                            .SelectedIndex = iSel
                        Else
                            .SelectedIndex = 0
                        End If
                    Else
                        .SelectedIndex = 0
                    End If
                Catch ex As Exception
                    .SelectedIndex = 0
                End Try
            End If
        End With
        inCtrls.Add(CboCtrl, "")
        Return inCtrls
    End Function
    Public Function AddCheckedComboControls(ByVal inCtrls As cWinControls, ByVal inLblCap As String, ByVal inList() As String, ByVal inText As String) As cWinControls
        Dim LblCtrl As Control
        Dim CboCtrl As ComboBox

        ' Both branches create a CheckBox, so the caption is a checkbox in every interface style.
        Select Case cApp.UserInterfaceStyle
            Case UserInterfaceStyle.XP
                LblCtrl = New CheckBox
            Case Else
                LblCtrl = New CheckBox
        End Select
        With LblCtrl
            .Width = TabStop(2) - TabStop(1) - 4
            ' Unlike the plain label, the checkbox is as tall as the row and is not shifted down.
            .Height = Me.Size.Height
            .Left = Location.X + TabStop(1)
            .Top = Location.Y
            .Text = inLblCap
            .ForeColor = SystemColors.ControlText
        End With
        inCtrls.Add(LblCtrl, "")

        CboCtrl = New ComboBox
        With CboCtrl
            .Width = Size.Width - TabStop(2)
            .Height = Size.Height
            .Left = Location.X + TabStop(2)
            .Top = Location.Y
            If Not inList Is Nothing AndAlso inList.GetUpperBound(0) >= 0 Then
                .Items.AddRange(inList)
                Try
                    If inText <> "" Then
                        ' inText is written through SelectedText rather than matched to an item
                        ' index; DropDownStyle is left at the ComboBox default here.
                        .SelectedText = inText
                    Else
                        .SelectedIndex = 0
                    End If
                Catch ex As Exception
                    .SelectedIndex = 0
                End Try
            End If
        End With
        inCtrls.Add(CboCtrl, "")
    End Function
    Public Function AddTextGroupControls(ByVal inCtrls As cWinControls, ByVal inLblCap As String, ByVal inText As String, ByVal inUnit As String) As Integer
        Dim LblCtrl As Control
        Dim TxtCtrl As Control
        Dim LWidth As Integer

        LblCtrl = New Label
        With LblCtrl
            .Width = TabStop(2) - TabStop(1) - 4
            .Height = 17
            .Left = Location.X + TabStop(1)
            .Top = Location.Y + 3
            .Text = inLblCap
            .ForeColor = SystemColors.ControlText
        End With
        inCtrls.Add(LblCtrl, "")

        TxtCtrl = New TextBox
        With TxtCtrl
            ' The text box spans TabStop(2) to TabStop(3), less a 4 pixel gap.
            .Width = TabStop(3) - TabStop(2) - 4
            .Height = Me.Size.Height
            .Left = Location.X + TabStop(2)
            .Top = Location.Y
            .Text = inText
            .ForeColor = SystemColors.ControlText
        End With
        inCtrls.Add(TxtCtrl, "")

        If inUnit <> "" Then
            LblCtrl = New Label
            With LblCtrl
                ' The unit label fills from TabStop(3) to the right edge with a 30 pixel floor:
                ' Size.Width 300 with TabStop(3) 280 gives 16, which is raised to 30.
                LWidth = Me.Size.Width - TabStop(3) - 4
                If LWidth < 30 Then LWidth = 30
                .Width = LWidth
                .Height = 17
                .Left = Location.X + TabStop(3)
                .Top = Location.Y + 3
                .Text = inUnit
                .ForeColor = SystemColors.ControlText
            End With
            inCtrls.Add(LblCtrl, "")
        End If
    End Function
    ''' <summary>
    ''' Returns 0 when Tabs is Nothing or inID is past its end, because the function then falls
    ''' through to its default; a missing tab stop therefore places a control at Location.X.
    ''' </summary>
    Public Function TabStop(ByVal inID As Integer) As Integer
        If Not Tabs Is Nothing AndAlso inID <= Tabs.GetUpperBound(0) Then
            Return Tabs(inID)
        End If
    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim sAtts() As String
        ' Level defaults to Advance when the element is absent; the Size attributes W and H
        ' default to 24, and the Location attributes X and Y default to 0.
        Level = "Advance"
        Do While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ClassName" : ClassName = inFile.ValString
                Case "Level" : Level = inFile.ValString
                Case "Size"
                    sAtts = inFile.AttributesPairString(",")
                    Size.Width = cXMLFile.FindDblAttrFromPairList(sAtts, "W", 24)
                    Size.Height = cXMLFile.FindDblAttrFromPairList(sAtts, "H", 24)
                Case "Location"
                    sAtts = inFile.AttributesPairString(",")
                    Location.X = cXMLFile.FindDblAttrFromPairList(sAtts, "X", 0)
                    Location.Y = cXMLFile.FindDblAttrFromPairList(sAtts, "Y", 0)
                Case "DataSource" : DataSource = inFile.ValString
                ' BackColor is looked up by color name.
                Case "BackColor" : BackColor = System.Drawing.Color.FromName(inFile.ValString)
                Case "TabStops" : Me.Tabs = modGeneral.ParseListToArray(inFile.ValString)
                Case inEndTag : Exit Do
            End Select
        Loop
    End Function
End Structure

Public Structure sUIAction
    Dim ActType As String
    Dim ActArgs As String
    ''' <summary>
    ''' Reads ActionType and ActionArgs until inEndTag; other tags are skipped, and a missing tag
    ''' leaves its field unchanged.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ActionType" : ActType = inFile.ValString
                Case "ActionArgs" : ActArgs = inFile.ValString
                Case inEndTag : Exit Do
            End Select
        Loop
    End Function
End Structure

''' <summary>
''' Collection of the controls built by sUIControl, so a whole preference row can be switched on or
''' off at once.
''' </summary>
Public Class cWinControls
    Inherits cBaseCollection
    Public Sub Enable(ByVal inVal As Boolean)
        For I As Integer = 0 To Count - 1
           Me.Item(I).Enabled = inVal
        Next
    End Sub
    Overloads Function Add(ByVal inObj As Control, Optional ByVal inKey As String = "") As Control
        ' Appends the control only; no key is stored.
        List.Add(inObj)
    End Function

    Overloads Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored.
        If Index > Me.Count - 1 Or Index < 0 Then
        Else
            List.RemoveAt(Index)
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base indexer to return Control, which Enable relies on to set Enabled.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As Control
        Get
            Return CType(List.Item(Index), Control)
        End Get
    End Property

End Class
