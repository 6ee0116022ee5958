' Holds one node of a preference tree and the Windows Forms controls that edit it, with every
' string comparison in the file case-insensitive because of Option Compare Text. ReadFromXML fills
' the node's value, data type, UI control descriptions and children from an XML stream, recursing
' for nested SubPref and Parameter tags. Lookups and writes by enum code check this node first and
' then walk the children in order. GetControls picks a UI control entry for the current interface
' level, builds the control and records it in myCtrl and myCurrUID, and the event handlers below
' use that record to write user input back into myValue. SaveValsInBuffer and ReadValsFromBuffer
' copy values to and from a temp file so a dialog's changes can be undone on Cancel.
Option Compare Text

Imports CSINAControls

Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

Partial Public Class cDetPreferance
    Inherits cBaseObject

    '**************  Property Variables   ****************************
    Dim myPrefs As New cDetPreferences

    ''' <summary>
    ''' Set from the PrefType tag, or forced to Parameter when the node is read from a Parameter
    ''' tag, whatever PrefType the child itself carried.
    ''' </summary>
    Dim myPrefType As DetPrefTypes
    ''' <summary>
    ''' Chooses unit conversion, rebar and scale matching, stirrup caption mapping, text box
    ''' validation and the unit caption shown beside a text group. It falls back to GenString when
    ''' the DataType tag is not a known name.
    ''' </summary>
    Dim myDataType As DataTypes
    ''' <summary>
    ''' The node's value, always kept as text. Check box and radio button handlers store
    ''' Boolean.ToString, so "True" or "False", and the combo handler stores the selected item's
    ''' text or a mapped stirrup code.
    ''' </summary>
    Dim myValue As String
    ''' <summary>
    ''' When non-empty at the end tag, it replaces any Value read earlier. It may hold five
    ''' pipe-separated unit variants, one of which is picked for the current length unit.
    ''' </summary>
    Dim myDefValue As String
    ''' <summary>
    ''' Starts True. Both the Editable and Enabled tags write it, and GetControls uses it to enable
    ''' TextBox and ComboGroup controls.
    ''' </summary>
    Dim myEditable As Boolean = True
    Dim myVisible As Boolean
    ''' <summary>
    ''' Kept as text and converted to Double only when a text box is validated. At read time the
    ''' text is narrowed to the variant for the current length unit.
    ''' </summary>
    Dim myMinVal As String
    Dim myMaxVal As String
    Dim myUnits As String
    Dim myIsModified As Boolean
    ''' <summary>
    ''' Held in "Category.Code" form. GetEnumCategory returns the part before the first dot and
    ''' GetEnumCode the part after it.
    ''' </summary>
    Dim myFullEnumCode As String
    ''' <summary>
    ''' Empty or "ALL" lets the node build controls in any program. Any other text must equal the
    ''' activation's ProgName, compared without regard to case.
    ''' </summary>
    Dim myProgName As String
    ''' <summary>
    ''' Index 0 is a placeholder created by ReDim at the start of ReadFromXML, and each UIControl
    ''' tag is appended from index 1 on. This is why the level searches start at 1 and why an upper
    ''' bound of 0 means no controls.
    ''' </summary>
    Dim myUICtrls() As sUIControl
    ''' <summary>
    ''' The collection most recently returned by GetControls. It already includes controls of
    ''' children that were flattened into it, and EnableControls and SetFocusOnControls work on it.
    ''' </summary>
    Dim myControls As cWinControls
    ''' <summary>
    ''' Index into myUICtrls that GetControls selected. The event handlers and RefreshControlValue
    ''' read ClassName through it, so until GetControls succeeds it points at the placeholder entry.
    ''' </summary>
    Dim myCurrUID As Integer

    ''' <summary>
    ''' ActType and ActArgs decide what the click and combo selection handlers do.
    ''' </summary>
    Dim myAction As sUIAction
    ''' <summary>
    ''' Created on the first Image tag. Only the first image is ever drawn.
    ''' </summary>
    Dim myImages As cGrEntImages
    Dim myImageFile As String
    Dim myHelpURL As String

    ''' <summary>
    ''' Set True while a main-combo unit change refreshes the form, so RefreshControlValue skips
    ''' this node and its whole subtree.
    ''' </summary>
    Dim myInternal As Boolean = False
    Dim myShowInTree As Boolean
    Dim myShowInTable As Boolean

    Dim myCreateNewControls As Boolean = True


    '**************  WinControls   *********************************
    Private WithEvents myCtrl As Control


    ''' <summary>
    ''' Declared WithEvents, so assigning one of these fields attaches the matching handler below to
    ''' the new control and detaches it from the old one.
    ''' </summary>
    Private WithEvents myUIRB As RadioButton
    Private WithEvents myUICB As ComboBox
    Private WithEvents myUIChk As CheckBox

    ''' <summary>
    ''' The ComboGroup and CheckCombo branches assign myCB, and its SelectedIndexChanged handler
    ''' writes the chosen item back to myValue.
    ''' </summary>
    Private WithEvents myCB As ComboBox
    Private WithEvents myRB As RadioButton
    Private WithEvents myChk As CheckBox


    '***************************************************************
    '******************  Enumerations   ****************************
    '***************************************************************

    Public Property CreateNewControls() As Boolean
        Get
            Return myCreateNewControls
        End Get
        Set(ByVal Value As Boolean)
            myCreateNewControls = Value
        End Set
    End Property

    ''' <summary>
    ''' Example: "Beam.Cover" splits into two parts with upper bound 1 and returns "Beam". "Cover"
    ''' has no dot, so the upper bound is 0 and the result is "".
    ''' </summary>
    Public Function GetEnumCategory() As String
        If myFullEnumCode <> "" Then
            Dim enumArr As String()
            enumArr = myFullEnumCode.Split(".".ToCharArray())
            Dim ind As Integer = enumArr.GetUpperBound(0)
            If ind > 0 Then
                Return enumArr(0)
            End If
            Return ""
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Example: "Beam.Cover" returns "Cover". For "A.B.C" the result is "B", because only the
    ''' second part is taken. Item, CurrentControl and FindPreferncesForEnum all match on this
    ''' value.
    ''' </summary>
    Public Function GetEnumCode() As String
        If myFullEnumCode <> "" Then
            Dim enumArr As String()
            enumArr = myFullEnumCode.Split(".".ToCharArray())
            Dim ind As Integer = enumArr.GetUpperBound(0)
            If ind > 0 Then
                Return enumArr(1)
            End If

        Else
            Return ""
        End If
    End Function


    '***************************************************************
    '******************  Properties   ****************************
    '***************************************************************
    Public ReadOnly Property DataType() As DataTypes
        Get
            Return myDataType
        End Get
    End Property

    Public Property PreferenceType() As DetPrefTypes
        Get
            Return myPrefType
        End Get
        Set(ByVal Value As DetPrefTypes)
            myPrefType = Value
        End Set
    End Property

    '***************************************************************
    '******************  Functions   *******************************
    '***************************************************************

    Public Function GetPrefValue(ByVal inEnum As String, ByVal inOldVal As Object) As Object
        Dim outVal As Object
        ' This is the same lookup as Item. inOldVal is returned when no node in the subtree
        ' supplies a value.
        If Me.GetEnumCode = inEnum Then
            outVal = myValue
        Else
            ' The search is depth-first in child order. Each child applies its own Item lookup, so
            ' the first node in pre-order that yields a non-Nothing value wins.
            For counter = 0 To Me.myPrefs.Count - 1
                outVal = myPrefs(counter)(inEnum)
                If Not (outVal Is Nothing) Then Exit For
            Next
        End If
        ' Nothing from the whole subtree, including a matching node that never got a Value, falls
        ' back to the caller's inOldVal.
        If Not (outVal Is Nothing) Then
            Return outVal
        Else
            Return inOldVal
        End If
    End Function

    ''' <summary>
    ''' Get returns this node's value when its code matches, otherwise the first non-Nothing result
    ''' from the children in order. Set stops at this node when it matches. Otherwise it pushes the
    ''' value into every child, so every matching node in the subtree receives it. Example: a root
    ''' with code "X" and two children that each contain "Y" gives both "Y" nodes the new value.
    ''' </summary>
    Default Public Property Item(ByVal inEnum As String) As Object
        Get
            If Me.GetEnumCode = inEnum Then
                Return myValue
            End If
            Dim outVal As Object
            For counter As Integer = 0 To Me.myPrefs.Count - 1
                outVal = myPrefs(counter)(inEnum)
                If Not (outVal Is Nothing) Then Return outVal
            Next
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            Dim enumCode As String = GetEnumCode()
            If enumCode = inEnum Then
                ' The value is stored through ToString, so True becomes "True" and 2.5 becomes its
                ' culture-formatted text.
                myValue = Value.ToString
                Exit Property
            End If
            For counter As Integer = 0 To Me.myPrefs.Count - 1
                myPrefs(counter)(inEnum) = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Item(inEnum) as text; Nothing when no node has the code.
    ''' </summary>
    Public Function ValueS(ByVal inEnum As String) As String
        Return CStr(Item(inEnum))
    End Function
    ''' <summary>
    ''' Item(inEnum) as a Boolean; False when no node has the code.
    ''' </summary>
    Public Function ValueB(ByVal inEnum As String) As Boolean
        Return CBool(Item(inEnum))
    End Function
    ''' <summary>
    ''' Item(inEnum) as a Double; 0 when no node has the code.
    ''' </summary>
    Public Function ValueD(ByVal inEnum As String) As Double
        Return CDbl(Item(inEnum))
    End Function
    ''' <summary>
    ''' Item(inEnum) as an Integer; 0 when no node has the code.
    ''' </summary>
    Public Function ValueI(ByVal inEnum As String) As Integer
        Return CInt(Item(inEnum))
    End Function

    ''' <summary>
    ''' Uses the same search as Item, but over each node's myCtrl. The setter replaces the matching
    ''' node's myCtrl, which through WithEvents moves that node's handlers to the new control.
    ''' </summary>
    Public Property CurrentControl(ByVal inEnum As String) As Control
        Get
            If Me.GetEnumCode = inEnum Then
                Return myCtrl
            End If
            Dim outCtrl As Control
            For counter As Integer = 0 To Me.myPrefs.Count - 1
                outCtrl = myPrefs(counter).CurrentControl(inEnum)
                If Not (outCtrl Is Nothing) Then Return outCtrl
            Next
            Return Nothing
        End Get
        Set(ByVal Value As Control)
            Dim enumCode As String = GetEnumCode()
            If enumCode = inEnum Then
                myCtrl = Value
                Exit Property
            End If
            For counter As Integer = 0 To Me.myPrefs.Count - 1
                myPrefs(counter).CurrentControl(inEnum) = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns the first node in pre-order whose code matches. When nothing matches, the function
    ''' ends without a Return and its result is Nothing, which the loop above tests for in each
    ''' child.
    ''' </summary>
    Public Function FindPreferncesForEnum(ByVal inEnum As String) As cDetPreferance
        Dim outPref As cDetPreferance
        If Me.GetEnumCode = inEnum Then
            Return Me
        Else
            For counter = 0 To Me.myPrefs.Count - 1
                outPref = myPrefs(counter).FindPreferncesForEnum(inEnum)
                If Not (outPref Is Nothing) Then Return outPref
            Next
        End If
    End Function

    Public Property HelpURL() As String
        Get
            Return myHelpURL
        End Get
        Set(ByVal Value As String)
            myHelpURL = Value
        End Set
    End Property

    ''' <summary>
    ''' Read from the ShowInTree tag. PopulateTreeViewNode adds a node only when this flag is set
    ''' and IsAvailable is true.
    ''' </summary>
    Public Property ShowInTree() As Boolean
        Get
            Return myShowInTree
        End Get
        Set(ByVal Value As Boolean)
            myShowInTree = Value
        End Set
    End Property

    Public Property ShowInTable() As Boolean
        Get
            Return myShowInTable
        End Get
        Set(ByVal Value As Boolean)
            myShowInTable = Value
        End Set
    End Property


    ''' <summary>
    ''' Converts only Length values through WorkUnits and then recurses, so each Length node in the
    ''' subtree is converted once per call. CType throws if the value text is not numeric.
    ''' </summary>
    Public Function UpdateForUnitChangeAToB() As FunctionResponse
        ' Called whenever a main unit system is changed.
        '
        Select Case myDataType
            Case DataTypes.Length
                Dim temp As Double = CType(myValue, Double)
                temp = cApp.WorkUnits.ConvertUnitFromAToB(temp, DataTypes.Length)
                myValue = temp.ToString
            Case Else
        End Select

        Dim count As Integer = Me.myPrefs.Count
        For ct As Integer = 0 To count - 1
            Dim tempPref As cDetPreferance = myPrefs(ct)
            tempPref.UpdateForUnitChangeAToB()
        Next

    End Function

    ''' <summary>
    ''' Replaces each RebarDia value in the subtree with the matching designation from the current
    ''' rebar set.
    ''' </summary>
    Public Function UpdateForRebarSetChange() As FunctionResponse
        Select Case myDataType
            Case DataTypes.RebarDia
                myValue = cApp.RebarSet.FindMatchingDesig(myValue)
            Case Else
        End Select

        Dim count As Integer = Me.myPrefs.Count
        For ct As Integer = 0 To count - 1
            Dim tempPref As cDetPreferance = myPrefs(ct)
            tempPref.UpdateForRebarSetChange()
        Next
    End Function


    ''' <summary>
    ''' Replaces each DrawingScale value in the subtree with the matching caption from the current
    ''' scale list.
    ''' </summary>
    Public Function UpdateForDrawingScalesChange() As FunctionResponse
        Select Case myDataType
            Case DataTypes.DrawingScale
                myValue = cAppDet.DrgScales.FindMatchingScaleCaption(myValue)
            Case Else
        End Select

        Dim count As Integer = Me.myPrefs.Count
        For ct As Integer = 0 To count - 1
            Dim tempPref As cDetPreferance = myPrefs(ct)
            tempPref.UpdateForDrawingScalesChange()
        Next
    End Function

    Public Property IsModified() As Boolean
        Get
            Return myIsModified
        End Get
        Set(ByVal Value As Boolean)
            myIsModified = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes one attribute line per node that has both a value and a non-empty enum code, in
    ''' pre-order. Nodes without a value still recurse. For RebarDia the line holds the bar's
    ''' section area from the rebar set rather than its designation, and ReadValsFromBuffer passes
    ''' that text through FindMatchingDesig.
    ''' </summary>
    Sub WriteValueToXML(ByVal inFile As cXMLFile, ByVal inTag As String, ByVal inTabs As Integer)
        If Not (myValue Is Nothing) Then
            Dim enumCode As String = GetEnumCode()
            If enumCode <> "" Then
                Dim sectArea As Double
                If myDataType = DataTypes.RebarDia Then
                    'Write Rebar Section Area
                    sectArea = cApp.RebarSet.Area(myValue)
                    inFile.WriteAttributeLine(inTag, inTabs, enumCode, cApp.DblToStr(sectArea))
                Else
                    inFile.WriteAttributeLine(inTag, inTabs, enumCode, myValue.ToString)
                End If
            End If
        End If

        For ct As Integer = 0 To Me.myPrefs.Count - 1
            Dim tempPref As cDetPreferance = myPrefs(ct)
            tempPref.WriteValueToXML(inFile, inTag, inTabs)
        Next
    End Sub

    ''' <summary>
    ''' The node itself is not added, only its children. Each new tree node's Tag holds the
    ''' preference so it can be found from the tree. A child that is hidden or unavailable also
    ''' hides its whole subtree.
    ''' </summary>
    Public Sub PopulateTreeViewNode(ByVal inNode As TreeNode)
        For ct As Integer = 0 To Me.myPrefs.Count - 1
            Dim tempPref As cDetPreferance = myPrefs(ct)
            If tempPref.IsAvailable And tempPref.ShowInTree Then
                Dim newNode As TreeNode = inNode.Nodes.Add(tempPref.Caption)
                newNode.Tag = tempPref
                tempPref.PopulateTreeViewNode(newNode)

            End If
        Next
    End Sub

    Function UpdateGridView(ByVal inGr As CSINAControls.ZENLELIXGridEditor, ByRef inRow As Integer, ByVal inCol As Integer, ByVal inLevel As Integer) As FunctionResponse
        ' Add this preference to the gridview
        Dim maxrow As Integer = inGr.Rows.Count - 1


    End Function


    ''' <summary>
    ''' Writes this preference into the table from row inRow: its caption in column inLevel and,
    ''' when it holds a value, the value in the column after. Its children follow on the next rows,
    ''' one column further in. inRow ends on the next free row; rows past the table are dropped.
    ''' </summary>
    Public Sub UpdateTextTable(ByRef inTable As sTextTable, ByRef inRow As Integer, ByVal inCol As Integer, ByVal inLevel As Integer)
        ' Either guard stops this node and its subtree without advancing inRow, so later siblings
        ' at the same level stop at the same check.
        If inRow > inTable.NRows() Or inLevel + 1 > inTable.NCols() Then Exit Sub
        inTable.Text(inRow, inLevel).Text = Me.Caption
        ' Worked example: a root at level 0 with two children starts at row 0. The root's caption
        ' goes to (0,0), the first child to (1,1) with its value at (1,2), the second child to
        ' (2,1), and inRow ends at 3.
        If GetEnumCode() <> "" And Not (myValue Is Nothing) Then
            inTable.Text(inRow, inLevel + 1).Text = myValue
        End If
        inRow += 1
        For ct As Integer = 0 To myPrefs.Count - 1
            myPrefs(ct).UpdateTextTable(inTable, inRow, inCol, inLevel + 1)
        Next
    End Sub

    ''' <summary>
    ''' Adds one for each child of an available node and recurses, so the node itself adds nothing.
    ''' A root with two children that each have one child adds 4 when all are available. An
    ''' unavailable node contributes nothing for its whole subtree.
    ''' </summary>
    Public Sub UpdateTableRowCount(ByRef inCount As Integer)
        If Me.IsAvailable = True Then
            For ct As Integer = 0 To myPrefs.Count - 1
                inCount += 1
                myPrefs(ct).UpdateTableRowCount(inCount)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one UIControl entry past the placeholder. It then looks for the first entry
    ''' whose Level is "Basic" or "Advance", matching the current interface level without regard to
    ''' case. Other interface levels and unmatched levels give False. With no entries no Return
    ''' runs, so the Boolean result is False.
    ''' </summary>
    Function IsAvailable() As Boolean
        If (myUICtrls Is Nothing = False) AndAlso (myUICtrls.GetUpperBound(0) > 0) Then
            ' Determine which user control gets priority
            Dim usedUID As Integer
            Dim ct As Integer

            usedUID = myUICtrls.GetUpperBound(0)

            ' Select the control with the correct level or the highest disc level
            ' For example if Basic is the level of the control and the current level
            'is Advance then use the Advance version of the control.
            '
            ' If there are two controls of the same level use either

            ' Find the user control that gets priority
            ' This control should exist in all leveles but maybe stretched depending on the level.
            ' Supposed to have five levels (Basic, Advance, Very Advance, Scholar, expert)
            ' Only one level should be used actually for now. (Basic, Advance, Very Advance)
            usedUID = 0
            Select Case cApp.UserInterfaceLevel
                Case UserInterfaceLevels.Basic
                    ' The search starts at 1 to skip the placeholder, and Exit For keeps the first
                    ' match when several entries share a level.
                    For ct = 1 To myUICtrls.GetUpperBound(0)
                        If myUICtrls(ct).Level = "Basic" Then
                            usedUID = ct
                            Exit For
                        End If
                    Next
                Case UserInterfaceLevels.Advance
                    For ct = 1 To myUICtrls.GetUpperBound(0)
                        If myUICtrls(ct).Level = "Advance" Then
                            usedUID = ct
                            Exit For
                        End If
                    Next
            End Select
            If usedUID > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    '*************************************
    Function HasImages() As Boolean
        'Function Returns True if there is at least one
        'suitable image to represent the preference.
        '
        If (myImages Is Nothing = False) AndAlso (myImages.Count > 0) Then
            ' Only the count is checked here. GetImages loads the file when it is needed.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each call loads the first image from the image folder and returns a new collection of at
    ''' most one image. The Paint handler calls it whenever it draws.
    ''' </summary>
    Function GetImages() As cGrEntImages
        Dim outImages As New cGrEntImages
        If HasImages() Then
            myImages(0).GetFromFile(cAppDet.GetPathImageFiles())
            outImages.Add(myImages(0), "")
        End If
        Return outImages
    End Function
    '*************************************

    Function GetControls(ByVal inHelpProvider As HelpProvider) As cWinControls
        ' This function opens the UI control for this Preference class.
        ' If there are more than one UIControl class, then the control selected depends
        ' on the user level as in below.  If levels are not exclusive stretch the control.

        Dim winCtrlColl As New cWinControls
        ' A node meant for another program returns an empty collection, and its children are never
        ' visited.
        If CheckProgram() = True Then
            ' Uses the same placeholder rule as IsAvailable: an upper bound of 0 means no
            ' UIControl entries were read.
            If (myUICtrls Is Nothing = False) AndAlso (myUICtrls.GetUpperBound(0) > 0) Then
                Dim usedUID As Integer
                Dim ct As Integer

                usedUID = myUICtrls.GetUpperBound(0)

                ' Select the control with the correct level or the highest disc level
                ' For example if Basic is the level of the control and the current level
                'is Advance then use the Advance version of the control.
                '
                ' If there are two controls of the same level use either
                usedUID = 0
                ' Uses the same level selection as IsAvailable. If no entry matches, usedUID stays
                ' 0 and an empty collection is returned without touching myCtrl or myCurrUID.
                Select Case cApp.UserInterfaceLevel
                    Case UserInterfaceLevels.Basic
                        For ct = 1 To myUICtrls.GetUpperBound(0)
                            If myUICtrls(ct).Level = "Basic" Then
                                usedUID = ct
                                Exit For
                            End If
                        Next
                    Case UserInterfaceLevels.Advance
                        For ct = 1 To myUICtrls.GetUpperBound(0)
                            If myUICtrls(ct).Level = "Advance" Then
                                usedUID = ct
                                Exit For
                            End If

                        Next
                End Select
                Dim newCtrl As Control
                If usedUID > 0 Then
                    ' Recorded so the handlers and RefreshControlValue look up the same entry that
                    ' built the control.
                    myCurrUID = usedUID
                    Select Case myUICtrls(usedUID).ClassName
                        ' Container classes build each child's controls recursively and nest them
                        ' inside the new container. "Frame" is built the same way as "GroupBox".
                        Case "Frame", "GroupBox", "TabPage", "TabGroup", "Panel"
                            Select Case myUICtrls(usedUID).ClassName
                                Case "Frame", "GroupBox"
                                    ' Xp style interface

                                    newCtrl = New GroupBox
                                    newCtrl.ForeColor = Drawing.Color.DarkBlue
                                    ' Assigning the WithEvents field hooks this node's Click,
                                    ' Paint, TextChanged and validation handlers to the group box.
                                    myCtrl = newCtrl
                                    ' SetControlSize sizes the container before children are
                                    ' added, and each child sizes itself through its own entry.
                                    myUICtrls(usedUID).SetControlSize(newCtrl)
                                    newCtrl.Text = Me.Caption

                                    Dim grpConts As cWinControls
                                    For it = 0 To myPrefs.Count - 1
                                        grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                        If grpConts Is Nothing = False Then
                                            For itt = 0 To grpConts.Count - 1
                                                newCtrl.Controls.Add(grpConts(itt))
                                            Next
                                        End If

                                    Next
                                    winCtrlColl.Add(newCtrl, "")
                                Case "Panel"
                                    ' Same as the group box branch, but the panel gets no caption
                                    ' and no colour.
                                    newCtrl = New Panel
                                    myCtrl = newCtrl
                                    myUICtrls(usedUID).SetControlSize(newCtrl)
                                    Dim grpConts As cWinControls
                                    For it = 0 To myPrefs.Count - 1
                                        grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                        If grpConts Is Nothing = False Then
                                            For itt = 0 To grpConts.Count - 1
                                                newCtrl.Controls.Add(grpConts(itt))
                                            Next
                                        End If

                                    Next
                                    winCtrlColl.Add(newCtrl, "")
                                Case "TabPage"
                                    ' The tab page takes the node caption as its tab text and
                                    ' holds its children's controls.
                                    Dim newTabCtrl As New TabPage
                                    newCtrl = newTabCtrl
                                    myCtrl = newCtrl
                                    myUICtrls(usedUID).SetControlSize(newCtrl)
                                    newCtrl.Text = Me.Caption

                                    Dim grpConts As cWinControls
                                    For it = 0 To myPrefs.Count - 1
                                        grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                        If grpConts Is Nothing = False Then
                                            For itt = 0 To grpConts.Count - 1
                                                newCtrl.Controls.Add(grpConts(itt))
                                            Next
                                        End If
                                    Next
                                    winCtrlColl.Add(newCtrl, "")
                                Case "TabGroup"
                                    '********************************************
                                    '*********** Property Page Implementation ***********
                                    '********************************************
                                    newCtrl = New TabControl
                                    ' The TabControl is built with the same steps as the other
                                    ' containers, but its children go into TabPages instead of
                                    ' Controls.
                                    Dim myTabCtrl As TabControl
                                    ' Xp style interface

                                    myCtrl = newCtrl
                                    myUICtrls(usedUID).SetControlSize(newCtrl)
                                    newCtrl.Text = Me.Caption
                                    'Add to cWinControls
                                    Dim grpConts As cWinControls
                                    For it = 0 To myPrefs.Count - 1
                                        myTabCtrl = CType(newCtrl, TabControl)
                                        grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                        If grpConts Is Nothing = False Then
                                            For itt = 0 To grpConts.Count - 1
                                                Try

                                                    Dim nTP As TabPage
                                                    ' Only children built as TabPage can be added. Any
                                                    ' other control fails the cast and is skipped by the
                                                    ' Catch, so a child built as a Panel does not
                                                    ' appear.
                                                    nTP = CType(grpConts(itt), TabPage)
                                                    myTabCtrl.TabPages.Add(nTP)
                                                Catch ex As Exception
                                                    Dim test As Integer = 1
                                                End Try
                                            Next
                                        End If

                                    Next
                                    winCtrlColl.Add(newCtrl, "")
                                Case Else
                            End Select
                        ' The button is only created and captioned here. What a click does comes
                        ' from myAction in myCtrl_Click.
                        Case "Button"
                            newCtrl = New Button
                            Dim ctlBtn As Button
                            ctlBtn = CType(newCtrl, Button)
                            ctlBtn.UseVisualStyleBackColor = True
                            newCtrl.ForeColor = SystemColors.ControlText
                            myUICtrls(usedUID).SetControlSize(newCtrl)
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")
                            myCtrl = newCtrl
                            AttachControlToHlpProv(inHelpProvider, newCtrl)
                        Case "RadioButton"
                            ' The XP style wires the button to myUIRB, which handles
                            ' CheckedChanged. The other style wires it to myRB. In the XP branch a value that does
                            ' not convert is ignored; in the other branch the conversion error is
                            ' not caught.
                            Select Case cApp.UserInterfaceStyle
                                Case UserInterfaceStyle.XP
                                    Dim nRB As New RadioButton
                                    If Me.myDataType = DataTypes.TrueFalse Then
                                        Try
                                            nRB.Checked = CType(myValue, Boolean)
                                        Catch ex As Exception
                                            '
                                        End Try
                                    End If

                                    newCtrl = nRB
                                    myUIRB = nRB

                                Case Else
                                    Dim nRB As New RadioButton

                                    ' Old Style Interface
                                    If Me.myDataType = DataTypes.TrueFalse Then
                                        nRB.Checked = CType(myValue, Boolean)
                                    End If
                                    newCtrl = nRB
                                    myRB = nRB

                            End Select
                            ' The radio button also becomes myCtrl, so myCtrl_Click handles clicks
                            ' on it and reads Checked from the sender.
                            AttachControlToHlpProv(inHelpProvider, newCtrl)
                            newCtrl.ForeColor = SystemColors.ControlText
                            myCtrl = newCtrl
                            ' Both newCtrl and myCtrl refer to the radio button at this point, so
                            ' either can be passed to SetControlSize.
                            myUICtrls(usedUID).SetControlSize(myCtrl)
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")
                            ' If radio button add any subnodes to collection
                            Dim grpConts As cWinControls
                            ' A radio button's children are appended to the same flat collection
                            ' as siblings, not nested, so the parent container places them beside
                            ' it. EnableSubControls toggles them later.
                            For it = 0 To myPrefs.Count - 1
                                grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                If grpConts Is Nothing = False Then
                                    For itt = 0 To grpConts.Count - 1
                                        winCtrlColl.Add(grpConts(itt), "")
                                    Next
                                End If

                            Next

                        ' Both interface styles build a plain TextBox. Its text starts as the
                        ' caption, and RefreshControlValue puts myValue into it later.
                        Case "TextBox"
                            Select Case cApp.UserInterfaceStyle
                                Case UserInterfaceStyle.XP
                                    ' XP style
                                    newCtrl = New TextBox

                                Case Else
                                    ' Old Style Interface
                                    newCtrl = New TextBox

                            End Select
                            newCtrl.ForeColor = SystemColors.ControlText
                            myUICtrls(usedUID).SetControlSize(newCtrl)
                            ' The text is set before myCtrl is assigned on the next lines, so the
                            ' TextChanged handler is not yet attached and myValue is not
                            ' overwritten by the caption.
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")
                            myCtrl = newCtrl
                            ' Editing is disabled when the node was read with Editable or Enabled
                            ' set to False.
                            myCtrl.Enabled = myEditable
                            AttachControlToHlpProv(inHelpProvider, newCtrl)
                        Case "Label"
                            ' A label is not assigned to myCtrl, so myCtrl keeps whatever control
                            ' it held before.
                            newCtrl = New Label
                            newCtrl.ForeColor = SystemColors.ControlText
                            myUICtrls(usedUID).SetControlSize(newCtrl)
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")
                            ' Label may incure members if radio buttons
                            Dim grpConts As cWinControls
                            ' Children of a label are added flat beside it, as for radio buttons.
                            For it = 0 To myPrefs.Count - 1
                                grpConts = Me.myPrefs(it).GetControls(inHelpProvider)
                                If grpConts Is Nothing = False Then
                                    For itt = 0 To grpConts.Count - 1
                                        winCtrlColl.Add(grpConts(itt), "")
                                    Next
                                End If

                            Next
                            AttachControlToHlpProv(inHelpProvider, newCtrl)
                        ' A check box is captioned and its children are added before its checked
                        ' state is set.
                        Case "CheckBox"

                            Select Case cApp.UserInterfaceStyle
                                Case UserInterfaceStyle.XP
                                    ' XP style
                                    newCtrl = New CheckBox

                                Case Else
                                    ' Old Style Interface
                                    newCtrl = New CheckBox

                            End Select
                            newCtrl.ForeColor = SystemColors.ControlText
                            myUICtrls(usedUID).SetControlSize(newCtrl)
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")

                            AttachControlToHlpProv(inHelpProvider, newCtrl)
                            ' Add any nodes to collection
                            Dim grpConts As cWinControls
                            For i = 0 To myPrefs.Count - 1
                                grpConts = Me.myPrefs(i).GetControls(inHelpProvider)
                                If grpConts Is Nothing = False Then
                                    For j = 0 To grpConts.Count - 1
                                        winCtrlColl.Add(grpConts(j), "")
                                    Next
                                End If

                            Next

                            Select Case cApp.UserInterfaceStyle
                                Case UserInterfaceStyle.XP
                                    ' XP style
                                    Dim nChk As CheckBox
                                    ' Checked is set before myUIChk is assigned, so CheckedChanged
                                    ' does not fire for the initial value. If the value does not
                                    ' convert to Boolean, neither myUIChk nor myCtrl is set and
                                    ' the box has no handlers.
                                    nChk = CType(newCtrl, CheckBox)
                                    Try
                                        Dim temp As Boolean = CType(myValue, Boolean)
                                        nChk.Checked = temp
                                        myUIChk = nChk
                                        myCtrl = nChk
                                    Catch ex As Exception
                                        '
                                    End Try
                                Case Else
                                    ' Old Style Interface
                                    Dim nChk As CheckBox
                                    nChk = CType(newCtrl, CheckBox)
                                    nChk.Checked = CType(myValue, Boolean)
                                    ' The old style sets both myChk and myUIChk, so the
                                    ' CheckedChanged handler on myUIChk handles this box too.
                                    myChk = nChk
                                    myUIChk = nChk
                                    myCtrl = nChk
                            End Select

                        Case "ComboGroup"
                            ' indx is the last index before AddComboGroupControls runs, and the
                            ' combo is later taken from indx + 2. With an empty collection indx is
                            ' -1 and the combo is element 1, the second control that call appends.
                            Dim indx As Integer = winCtrlColl.Count - 1
                            Dim dataStr As String = myUICtrls(usedUID).DataSource

                            Dim dataArr() As String
                            ' The DataSource name picks the item list. SectionNumbering and
                            ' MainUnits use fixed two-item lists, and a name not listed here
                            ' leaves dataArr as Nothing.
                            Select Case dataStr
                                Case "RebarSet"
                                    dataArr = cApp.RebarSet.Designations(True)
                                Case "SectionNumbering"
                                    Dim pArr(1) As String
                                    pArr(0) = "1,2,3"
                                    pArr(1) = "A,B,C"
                                    dataArr = pArr
                                Case "DrawingScales"
                                    dataArr = cAppDet.DrgScales.CurrentScaleList(True)
                                Case "LengthUnits"
                                    dataArr = cApp.WorkUnits.GetLengthUnitList
                                Case "AreaUnits"
                                    dataArr = cApp.WorkUnits.GetAreaUnitList
                                Case "VolumeUnits"
                                    dataArr = cApp.WorkUnits.GetVolumeUnitList
                                Case "WeightUnits"
                                    dataArr = cApp.WorkUnits.GetWeightUnitList
                                Case "FtUnits"
                                    dataArr = cApp.WorkUnits.GetFeetUnitList
                                Case "InUnits"
                                    dataArr = cApp.WorkUnits.GetInchUnitList
                                Case "ForceUnits"
                                    dataArr = cApp.WorkUnits.GetForceUnitList
                                Case "DetStandards"
                                    dataArr = cAppDet.GetDetailingStandardList(True)
                                Case "RebarSets"
                                    dataArr = cApp.RebarSet.GetRebarSetTypesWithSample(True)
                                Case "BarMarkTypes"
                                    dataArr = cApp.RebarSet.GetRebarMarkTypes(True)
                                Case "BarSpacingSep"
                                    dataArr = cApp.RebarSet.GetRebarSpacingSep(True)
                                Case "BarNumbSep"
                                    dataArr = cApp.RebarSet.GetRebarNumberSep(True)
                                Case "BarMarkSep"
                                    dataArr = cApp.RebarSet.GetRebarMarkSep(True)
                                Case "MainUnits"
                                    Dim pArr(1) As String
                                    pArr(0) = "US"
                                    pArr(1) = "Metric"
                                    dataArr = pArr
                                Case "BarSpRoundM"
                                    dataArr = cApp.RebarSet.GetRebarSpRoundListM(True)
                                Case "BarSpRoundCM"
                                    dataArr = cApp.RebarSet.GetRebarSpRoundListCM(True)
                                Case "BarSpRoundMM"
                                    dataArr = cApp.RebarSet.GetRebarSpRoundListMM(True)
                                Case "BarSpRoundFT"
                                    dataArr = cApp.RebarSet.GetRebarSpRoundListFT(True)
                                Case "BarSpRoundIN"
                                    dataArr = cApp.RebarSet.GetRebarSpRoundListIN(True)
                                Case "StirrupTypesBS"
                                    dataArr = cApp.RebarSet.GetStirrupRebarShapeList(DesignCodesRC.BS_810_97)
                                Case "StirrupTypesACI"
                                    dataArr = cApp.RebarSet.GetStirrupRebarShapeList(DesignCodesRC.ACI_318_02)
                            End Select

                            ' Stirrup values are stored as codes but shown as captions, so the
                            ' code is mapped to its caption here. myCB_SelectedIndexChanged maps
                            ' the caption back. A stored code outside the four listed passes "".
                            Select Case myDataType
                                Case DataTypes.StirrupType
                                    Dim valstr As String = ""
                                    Select Case myValue
                                        Case "Rectangle90" : valstr = "90 Deg Bend, One End"
                                        Case "Rectangle135" : valstr = "135 Deg Bend, One End"
                                        Case "RectLap90" : valstr = "90 Deg Bend, Two Ends"
                                        Case "RectLap135" : valstr = "135 Deg Bend, Two Ends"
                                    End Select
                                    myUICtrls(usedUID).AddComboGroupControls(winCtrlColl, Me.Caption, dataArr, valstr)
                                Case Else
                                    myUICtrls(usedUID).AddComboGroupControls(winCtrlColl, Me.Caption, dataArr, Me.myValue)
                            End Select

                            'Return control from collection
                            myCtrl = winCtrlColl(indx + 2)
                            myCB = CType(myCtrl, ComboBox)
                            ' The combo follows the Editable setting. The CheckCombo branch below
                            ' does not set Enabled.
                            myCB.Enabled = Me.myEditable
                            AttachControlToHlpProv(inHelpProvider, myCtrl)

                        Case "CheckCombo"
                            ' Uses the same indx + 2 rule as ComboGroup, but with only two list
                            ' sources.
                            Dim indx As Integer = winCtrlColl.Count - 1
                            Dim dataStr As String = myUICtrls(usedUID).DataSource

                            Dim dataArr() As String
                            Select Case dataStr
                                Case "RebarSet"
                                    dataArr = cApp.RebarSet.Designations(True)
                                Case "DrawingScales"
                                    dataArr = cAppDet.DrgScales.CurrentScaleList(True)
                            End Select
                            myUICtrls(usedUID).AddCheckedComboControls(winCtrlColl, Me.Caption, dataArr, Me.myValue)

                            'Return control from collection
                            myCtrl = winCtrlColl(indx + 2)
                            myCB = CType(myCtrl, ComboBox)
                            AttachControlToHlpProv(inHelpProvider, myCtrl)

                        ' The unit caption depends on the data type. Area shows "sq " plus the
                        ' length unit name, Length, XSSize and RebarSpacing show the length unit
                        ' name, Force shows the force unit name, and other types show "".
                        Case "TextGroup"
                            Dim indx As Integer = winCtrlColl.Count - 1
                            Dim str As String = ""
                            Select Case myDataType
                                Case DataTypes.Area
                                    str = "sq " + cApp.WorkUnits.LengthName
                                Case DataTypes.Length, DataTypes.XSSize
                                    str = cApp.WorkUnits.LengthName
                                Case DataTypes.Force
                                    str = cApp.WorkUnits.ForceName
                                Case DataTypes.RebarSpacing
                                    str = cApp.WorkUnits.LengthName
                            End Select

                            myUICtrls(usedUID).AddTextGroupControls(winCtrlColl, Me.Caption, Me.myValue, str)

                            ' Element indx + 2 is the text control, so typing in it updates
                            ' myValue through myCtrl_TextChanged.
                            myCtrl = winCtrlColl(indx + 2)
                            AttachControlToHlpProv(inHelpProvider, myCtrl)
                        Case "GRViewer"
                            ' A picture box with a white background and a single border. It is not
                            ' assigned to myCtrl, so it gets no click or paint handling.
                            Dim gRViewer As New PictureBox

                            gRViewer.BackColor = Drawing.Color.White
                            gRViewer.BorderStyle = BorderStyle.FixedSingle

                            newCtrl = gRViewer
                            If myImageFile <> "" Then
                                ' If the image cannot be loaded from resources, the picture box
                                ' stays blank.
                                Try
                                    gRViewer.Image = cApp.GetImageFromResources(myImageFile)
                                Catch ex As Exception

                                End Try
                            End If

                            myUICtrls(usedUID).SetControlSize(newCtrl)
                            newCtrl.Text = Me.Caption
                            winCtrlColl.Add(newCtrl, "")

                        Case Else
                            ' Unknown control.  Do Nothing
                    End Select

                    ' Kept so EnableControls and SetFocusOnControls can reach this node's
                    ' controls, including the flattened child controls.
                    myControls = winCtrlColl
                    ' Runs after children are built, so a False value disables the children's
                    ' controls straight away. Value text that is not Boolean leaves them as built.
                    If Me.myDataType = DataTypes.TrueFalse Then
                        Try
                            Me.EnableSubControls(CType(Me.myValue, Boolean))
                        Catch ex As Exception
                        End Try
                    End If

                End If
            End If
        End If
        ' Empty when the program check, the entry check or the level search fails.
        Return winCtrlColl
    End Function

    ''' <summary>
    ''' Pushes myValue into the control according to the ClassName of the entry chosen by
    ''' GetControls, then refreshes children. Any exception, such as a control that was never built
    ''' or value text that is not Boolean, is swallowed so the children are still refreshed.
    ''' </summary>
    Function RefreshControlValue() As FunctionResponse

        ' Temporary Subroutine
        If myInternal = False Then
            Try

                Select Case myUICtrls(myCurrUID).ClassName
                    Case "Frame", "GroupBox", "TabPage"

                    Case "Button"
                    Case "RadioButton"
                        ' Setting Checked or Text here raises the change handlers below. They
                        ' write the same value back into myValue and, for TrueFalse nodes, enable
                        ' or disable the children again.
                        CType(myCtrl, RadioButton).Checked = CType(myValue, Boolean)

                    Case "TextBox"
                        myCtrl.Text = myValue

                    Case "Label"
                        myCtrl.Text = Me.Caption

                    Case "CheckBox"
                        CType(myCtrl, CheckBox).Checked = CType(myValue, Boolean)

                    Case "ComboGroup"
                        ' Get the index in the combobox for the current value.
                        Dim ct As Integer
                        ' Items are matched to myValue without regard to case. If none matches,
                        ' the current selection is kept. Setting SelectedIndex raises
                        ' myCB_SelectedIndexChanged.
                        For ct = 0 To Me.myCB.Items.Count - 1
                            If myCB.Items(ct).ToString = myValue Then
                                myCB.SelectedIndex = ct
                                Exit For
                            End If
                        Next

                    Case "CheckCombo"
                        Dim ct As Integer
                        For ct = 0 To Me.myCB.Items.Count - 1
                            If myCB.Items(ct).ToString = myValue Then
                                myCB.SelectedIndex = ct
                                Exit For
                            End If
                        Next

                    Case "TextGroup"

                        myCtrl.Text = myValue

                    Case Else
                        ' Unknown control.  Do Nothing
                End Select
            Catch ex As Exception

            End Try

            For ct As Integer = 0 To Me.myPrefs.Count - 1
                Dim tempPref As cDetPreferance = myPrefs(ct)
                tempPref.RefreshControlValue()
            Next
        End If

    End Function

    ''' <summary>
    ''' The help text is the description when there is one, otherwise the caption, and help display
    ''' is switched on either way.
    ''' </summary>
    Private Function AttachControlToHlpProv(ByVal inHlpProv As HelpProvider, ByVal inCtl As Control) As FunctionResponse
        If Not (inCtl Is Nothing) Then
            If Me.Description <> "" Then
                inHlpProv.SetHelpString(inCtl, Me.Description)
                inHlpProv.SetShowHelp(inCtl, True)
            Else
                inHlpProv.SetHelpString(inCtl, Me.Caption)
                inHlpProv.SetShowHelp(inCtl, True)
            End If
        End If
    End Function

    Sub AssignEnumCodesFromIDName(ByVal inPrefix As String)
        ' Example: prefix "Beam" and IDName "Cover" give "Beam.Cover". Each descendant gets the
        ' same prefix with its own IDName, replacing any EnumType read from XML.
        Me.myFullEnumCode = inPrefix + "." + Me.IDName
        For ct As Integer = 0 To Me.myPrefs.Count - 1
            Me.myPrefs(ct).AssignEnumCodesFromIDName(inPrefix)
        Next

    End Sub

    ''' <summary>
    ''' Each TextBox in the collection is focused, its text selected and its background coloured;
    ''' with several, the last one keeps focus. The type is matched by its full name, so classes
    ''' derived from TextBox are skipped.
    ''' </summary>
    Public Sub SetFocusOnControls(ByVal inVal As Boolean)
        If myControls Is Nothing = False Then
            Dim ctlFullName As String
            For ct As Integer = 0 To myControls.Count - 1
                ctlFullName = myControls(ct).GetType.FullName
                Select Case ctlFullName
                    Case "System.Windows.Forms.TextBox"
                        Dim tempTb As TextBox
                        tempTb = CType(myControls(ct), TextBox)
                        tempTb.Focus()
                        tempTb.SelectAll()
                        tempTb.BackColor = Color.LightBlue
                    Case Else
                End Select
            Next

        End If
    End Sub

    ''' <summary>
    ''' Blank means no restriction. Otherwise the name must be "ALL" or the active program's name,
    ''' compared without regard to case.
    ''' </summary>
    Function CheckProgram() As Boolean
        If myProgName <> "" Then
            Select Case myProgName
                Case cAppDet.DetActivation.ProgName
                    Return True

                Case "ALL"
                    Return True

                Case Else
                    Return False

            End Select
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Toggles this node's own collection, which already holds any flattened child controls, and
    ''' then recurses so nested containers follow too.
    ''' </summary>
    Sub EnableControls(ByVal inVal As Boolean)
        If myControls Is Nothing = False Then
            myControls.Enable(inVal)
        End If
        EnableSubControls(inVal)
    End Sub

    ''' <summary>
    ''' Only the children are toggled and this node's own control keeps its state, so a check box or
    ''' radio button can switch its dependents on and off.
    ''' </summary>
    Sub EnableSubControls(ByVal inVal As Boolean)
        For ct As Integer = 0 To Me.myPrefs.Count - 1
            Me.myPrefs(ct).EnableControls(inVal)
        Next

    End Sub

    ''' <summary>
    ''' The setter replaces the whole child list, so lookups and writes then walk the new list.
    ''' </summary>
    Public Property SubPrefs() As cDetPreferences
        Get
            Return myPrefs
        End Get
        Set(ByVal Value As cDetPreferences)
            myPrefs = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads lines until one whose tag equals inEndTag. Nested Parameter, SubPref, UIControl, Image
    ''' and Action tags call their own readers on the same file, which consume lines up to their own
    ''' end tags before this loop continues.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim newPref As cDetPreferance

        Dim i As Integer = 0
        ' Resets the UI entries to the single placeholder, so entries from an earlier read are
        ' discarded.
        ReDim myUICtrls(i)
        Dim lastLenUnit As String
        ' The length unit is captured once, so every unit-specific Min, Max and Default text in
        ' this node is narrowed with the same unit.
        lastLenUnit = cApp.WorkUnits.LengthName
        While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName"
                    Me.IDName = inFile.ValString
                ' Caption, Label and FormCaption all set the caption, and whichever is read last
                ' wins.
                Case "Caption", "Label"

                    Me.Caption = inFile.ValString

                Case "FormCaption"
                    Me.Caption = inFile.ValString
                Case "Alive"
                    Me.Alive = CType(inFile.ValString, Boolean)
                Case "Discription", "Desc"
                    Me.Description = inFile.ValString

                Case "Value"
                    myValue = inFile.ValString
                Case "Unit"
                    myUnits = inFile.ValString
                Case "DefValue"
                    myDefValue = inFile.ValString
                Case "Editable"
                    myEditable = inFile.ValBool
                Case "Enabled"
                    myEditable = inFile.ValBool
                Case "Visible"
                    myVisible = inFile.ValBool

                Case "MinValue"
                    ' The chosen text is kept as a string and converted only during validation.
                    myMinVal = GetLengthValueForUnits(inFile.ValString, lastLenUnit)
                Case "MaxValue"
                    myMaxVal = GetLengthValueForUnits(inFile.ValString, lastLenUnit)
                Case "EnumType"
                    myFullEnumCode = inFile.ValString
                Case "Program"
                    myProgName = inFile.ValString
                Case "ShowInTree"
                    myShowInTree = inFile.ValBool
                Case "ShowInTable"
                    myShowInTable = inFile.ValBool
                Case "HelpURL"
                    myHelpURL = inFile.ValString
                Case "ImageFile"
                    myImageFile = inFile.ValString

                Case "Image"

                    Dim newImage As cGrEntImage
                    Try
                        ' The collection is created lazily, so a node with no Image tags keeps
                        ' myImages as Nothing and HasImages returns False.
                        If Me.myImages Is Nothing Then
                            myImages = New cGrEntImages
                        End If

                        newImage = New cGrEntImage
                        ' If reading or adding the image throws, the error is swallowed and the
                        ' image is not added.
                        newImage.ReadFromXML(inFile, "/Image")
                        myImages.Add(newImage, "")

                    Catch ex As Exception

                    End Try

                Case "PrefType"
                    Try
                        ' Enum.Parse is case-sensitive by default here, and text it rejects gives
                        ' None.
                        myPrefType = CType([Enum].Parse(GetType(DetPrefTypes), inFile.ValString), DetPrefTypes)
                    Catch ex As Exception

                        myPrefType = DetPrefTypes.None
                    End Try
                Case "DataType"
                    Select Case inFile.ValString

                        ' Older type names are mapped by hand and compared without regard to case.
                        ' Every other name goes to Enum.Parse, and a failure gives GenString.
                        Case "Drawscale"
                            myDataType = DataTypes.DrawingScale
                        Case "RebarSize"
                            myDataType = DataTypes.RebarDia
                            ' Patch  June 22, 2013
                        Case "BarSpacing"
                            myDataType = DataTypes.RebarSpacing
                        Case "StirrupType"
                            myDataType = DataTypes.StirrupType

                        Case Else
                            Try
                                myDataType = CType([Enum].Parse(GetType(DataTypes), inFile.ValString), DataTypes)
                            Catch ex As Exception
                                myDataType = DataTypes.GenString
                            End Try

                    End Select
                Case "Parameter"
                    newPref = New cDetPreferance
                    newPref.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' Set after the child's own read, so it overrides any PrefType tag inside the
                    ' child.
                    newPref.PreferenceType = DetPrefTypes.Parameter
                    Me.myPrefs.Add(newPref, "")
                Case "UIControl"
                    ' The array grows by one per UIControl tag, with the new entry read in place
                    ' at the next index.
                    i += 1
                    ReDim Preserve myUICtrls(i)
                    myUICtrls(i).ReadFromXML(inFile, inFile.TagTextEnd)

                Case "Action", "UIAction"
                    ' Both Action and UIAction tags fill the same action, and a later one
                    ' overwrites an earlier one.
                    myAction.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "ParamFileName"
                    ' The file is AppPath plus the given name plus ".txt". Its SubPref entries are
                    ' appended to this node's children in file order.
                    Dim fileName As String = cApp.AppPath + inFile.ValString + ".txt"
                    ReadPrefsFromFile(fileName)

                Case "SubPref"
                    newPref = New cDetPreferance
                    newPref.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.myPrefs.Add(newPref, "")

                Case inEndTag

                    ' Runs in this order: DefValue replaces any Value read and resets the units to
                    ' the current length unit name, then the decimal separator is corrected, then
                    ' RebarDia values are matched to a designation. Example: DefValue "1|2|3|4|5"
                    ' read with unit "mm" gives "3".
                    If Me.myDefValue <> "" Then
                        myValue = GetLengthValueForUnits(myDefValue, lastLenUnit)
                        myUnits = cApp.WorkUnits.LengthName
                    End If
                    ' Applied to every value, whether or not it is numeric.
                    myValue = cApp.CorrectForRegionalDecimal(myValue)

                    If Me.myDataType = DataTypes.RebarDia Then
                        myValue = cApp.RebarSet.FindMatchingDesig(myValue)
                    End If


                    ' If the file ends before inEndTag appears, the loop stops without running any
                    ' of these finishing steps.
                    Exit While
                Case Else

            End Select
        End While
    End Function

    Private Function GetLengthValueForUnits(ByVal inValList As String, ByVal inLenUnit As String) As String
        ' Please note this function is specific to the CD application and should eventually be moved.
        If inValList <> "" Then
            Dim vals As String()
            ' The parts are ordered inch, foot, millimetre, centimetre, metre. Example:
            ' "1|2|3|4|5" with unit "cm" gives "4", and "Ft" also matches "ft" under Option
            ' Compare Text.
            vals = inValList.Split("|".ToCharArray())
            Dim ind As Integer
            Dim outVal As String
            ind = vals.GetUpperBound(0)
            If ind = 4 Then
                Select Case inLenUnit
                    Case "in", "Inch"
                        outVal = vals(0)
                    Case "Ft", "Foot"
                        outVal = vals(1)
                    Case "mm", "Millimeter"
                        outVal = vals(2)
                    Case "cm", "Centimeter"
                        outVal = vals(3)
                    Case "m", "Meter"
                        outVal = vals(4)

                End Select
            Else
                ' Text that does not have exactly five parts is returned whole, so a single plain
                ' number passes through unchanged.
                outVal = inValList
            End If

            Return outVal
        End If
    End Function

    Private Function ReadPrefsFromFile(ByVal inFile As String) As Boolean
        Dim newPref As cDetPreferance
        ' Every SubPref tag found anywhere in the file is read as a child. Other lines are
        ' skipped.
        Dim procFile As New cXMLFile(inFile, OpenMode.Input)

        Try
        Do Until procFile.EOF = True
            procFile.ReadNextLine()
            Select Case procFile.TagText
                Case "SubPref"
                    newPref = New cDetPreferance
                    ' Read the subpref information from
                    ' the parameter file
                    newPref.ReadFromXML(procFile, procFile.TagTextEnd)
                    myPrefs.Add(newPref, "")
                Case Else

            End Select
        Loop
        Finally
        ' The file is closed even when reading a child throws, and the exception then passes up to
        ' ReadFromXML's caller.
        procFile.CloseFile()
        End Try
        procFile = Nothing

    End Function

    Private Sub myCtrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCtrl.Click
        Dim myRes As UserResponseTypes
        Dim scWidth As Short
        Dim sampleCall As String
        ' The action depends on the ClassName of the entry chosen when the control was built.
        Select Case Me.myUICtrls(myCurrUID).ClassName
            Case "Frame"
            Case "GroupBox"
            Case "TabPage"
            Case "TabPage"
            Case "Button"
                Select Case Me.myAction.ActType
                    Case "Open Form"
                        Try
                            Dim argVal As String = myAction.ActArgs
                            ' ActArgs must name a DetPrefOptsMain member. Otherwise Parse throws
                            ' and the Catch shows the "Could Not Open Form." message.
                            Dim actArg As DetPrefOptsMain = CType([Enum].Parse(GetType(DetPrefOptsMain), argVal), DetPrefOptsMain)

                            Dim curForm As frmRCDGeneralXMLBasedForm

                            curForm = cAppDet.CurrentXMLForm


                            ' scWidth stays 0 unless this option is chosen, and it then becomes
                            ' the new form's HelpTopicID.
                            If actArg = DetPrefOptsMain.DetDimUnitFormatCombined Then
                                scWidth = 806
                            End If

                            Dim nxForm As New frmRCDGeneralXMLBasedForm
                            nxForm.HelpTopicID = scWidth
                            Dim argPref As cDetPreferance
                            ' The dialog edits the preference set in place, so only the buffer
                            ' written first lets Cancel put the old values back.
                            argPref = cAppDet.PrefSets(actArg)
                            ' The target preference set is saved to the "Temp2" buffer before the
                            ' dialog opens, so Cancel can restore it afterwards. The buffer is
                            ' deleted either way, and each dialog uses its own buffer name.
                            Dim bufID As String = "Temp2" + Guid.NewGuid().ToString("N")
                            argPref.SaveValsInBuffer(bufID)

                            nxForm.DetPrefernce = cAppDet.PrefSets(actArg)
                            nxForm.ShowDialog()
                            If nxForm.UserResponse = UserResponseTypes.Cancel Then
                                argPref.ReadValsFromBuffer(bufID)
                            End If
                            nxForm.Dispose()

                            argPref.KillBufferFile(bufID)

                            ' The form that was current before the dialog is made current again
                            ' once the dialog is closed.
                            cAppDet.CurrentXMLForm = curForm
                        Catch ex2 As Exception
                            cApp.ShowMsgBox("Could Not Open Form.")

                        End Try
                    Case "Open Form Directly"

                        Select Case myAction.ActArgs
                            Case "SlabCurtailmentRules"

                                Dim respVal2 As fCDPrefRebarCurtailmentSlabs
                                respVal2 = New fCDPrefRebarCurtailmentSlabs
                                respVal2.Text = "Slab Rebar Curtailment Rules"
                                ' The current curtailment rules are handed to the dialog and
                                ' stored back in the preferences only when the user answers OK.
                                respVal2.CurtailRules = cAppDet.PrefMain.Memb.Slab.BarCurtail

                                respVal2.ShowDialog()
                                myRes = respVal2.UserResponse

                                If myRes = UserResponseTypes.OK Then
                                    cAppDet.PrefMain.Memb.Slab.BarCurtail = respVal2.CurtailRules
                                End If


                            Case "BeamCurtailmentRules"

                                Dim respVal2 As fCDPrefRebarCurtailmentBeams
                                respVal2 = New fCDPrefRebarCurtailmentBeams
                                respVal2.Text = "Beam Rebar Curtailment Rules"
                                ' The beam rules work the same way as the slab rules, on the
                                ' BeamRC member's curtailment rules.
                                respVal2.CurtailRules = cAppDet.PrefMain.Memb.BeamRC.BarCurtail

                                respVal2.ShowDialog()
                                myRes = respVal2.UserResponse

                                If myRes = UserResponseTypes.OK Then
                                    cAppDet.PrefMain.Memb.BeamRC.BarCurtail = respVal2.CurtailRules
                                End If


                        End Select

                End Select


            Case "CheckBox"

                Select Case Me.myAction.ActType
                    Case "Call"
                        Select Case Me.myAction.ActArgs
                            Case "UpdateSlabBarCallSample"
                                ' The member type selects the sample to generate, and any
                                ' non-empty text ends the handler.
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Slab)
                            Case "UpdateBeamBarCallSample"
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Beam)
                            Case "UpdateMatBarCallSample"
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Mat)
                            Case "UpdateWallBarCallSample"
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Wall)
                            Case "UpdateColumnBarCallSample"
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Column)
                            Case "UpdateFootingBarCallSample"
                                sampleCall = GenerateSampleRebarCall(MemberTypes.Footing)
                        End Select
                        If sampleCall <> "" Then
                            Exit Sub
                        End If
                End Select
            Case "RadioButton"
                ' Determine check value
                ' from a radio button
                Select Case cApp.UserInterfaceStyle
                    ' Both interface styles do the same work: for TrueFalse nodes the sender's
                    ' checked state becomes the value and drives the children's enabled state.
                    Case UserInterfaceStyle.XP
                        Dim checkBtn As RadioButton
                        checkBtn = CType(sender, RadioButton)
                        ' Assign Value
                        If Me.myDataType = DataTypes.TrueFalse Then
                            Me.myValue = checkBtn.Checked.ToString
                            EnableSubControls(CType(myValue, Boolean))
                        End If

                    Case Else

                        Dim checkBtn As RadioButton
                        checkBtn = CType(sender, RadioButton)
                        ' Assign Value
                        If Me.myDataType = DataTypes.TrueFalse Then
                            Me.myValue = checkBtn.Checked.ToString
                            EnableSubControls(CType(myValue, Boolean))
                        End If

                End Select
            Case "ComboGroup"

            Case "TextGroup"

            Case Else

        End Select
    End Sub

    Private Sub myCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles myCtrl.Paint
        ' Only container classes draw images. The image is drawn on each paint, after GetImages
        ' loads it again.
        Select Case Me.myUICtrls(myCurrUID).ClassName
            Case "Frame", "GroupBox", "TabPage"
                ' Get images.
                Dim imgs As cGrEntImages
                imgs = Me.GetImages()
                Dim indx As Integer = imgs.Count - 1
                Dim c As Integer
                For c = 0 To indx
                    imgs(c).DrawOnControl(myCtrl)
                Next

        End Select
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking. When another button in the same
    ''' container is checked, this handler still runs and stores "False".
    ''' </summary>
    Private Sub myUIRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myUIRB.CheckedChanged

        Dim checkBtn As RadioButton
        checkBtn = CType(sender, RadioButton)
        ' Assign Value
        If Me.myDataType = DataTypes.TrueFalse Then
            Me.myValue = checkBtn.Checked.ToString
            EnableSubControls(CType(myValue, Boolean))
        End If
    End Sub

    ''' <summary>
    ''' Stores "True" or "False" and enables or disables the children to match, whenever the box
    ''' changes after it was wired.
    ''' </summary>
    Private Sub myUIChk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myUIChk.CheckedChanged

        Dim checkBtn As CheckBox
        checkBtn = CType(sender, CheckBox)
        ' Assign Value
        If Me.myDataType = DataTypes.TrueFalse Then
            Me.myValue = checkBtn.Checked.ToString
            EnableSubControls(CType(myValue, Boolean))
        End If
    End Sub

    ''' <summary>
    ''' myValue follows every keystroke before validation runs, so text that later fails validation
    ''' is already stored.
    ''' </summary>
    Private Sub myCtrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCtrl.TextChanged
        Select Case Me.myUICtrls(myCurrUID).ClassName
            Case "TextBox", "TextGroup"
                Me.myValue = myCtrl.Text
        End Select
    End Sub

    Private Sub myCtrl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles myCtrl.Validating
        ' Series of if then else conditions to describe what to check

        Select Case Me.myUICtrls(myCurrUID).ClassName
            Case "TextBox", "TextGroup"
                Dim errorMsg As String
                ' Validate the text box
                Select Case Me.myDataType
                    ' Sizes, spacings, angles, areas, forces, lengths, moments and stresses all
                    ' use the node's Min and Max values. If ValidateTextBox rejects the text,
                    ' e.Cancel keeps focus in the control and the error provider shows its
                    ' message.
                    Case DataTypes.XSSize, DataTypes.RebarSpacing, DataTypes.Angle, DataTypes.Area, DataTypes.RebarArea, DataTypes.RebarAreaPerL, DataTypes.Force, DataTypes.Length, DataTypes.Moment, DataTypes.Stress

                        Dim minVal As Double
                        Dim maxVal As Double
                        minVal = CType(Me.myMinVal, Double)
                        maxVal = CType(Me.myMaxVal, Double)
                        If cApp.ValidateTextBox(myCtrl, Me.myDataType, minVal, maxVal, errorMsg) = False Then
                            ' Error Message
                            e.Cancel = True
                            cApp.ErrorProvider.SetError(myCtrl, errorMsg)
                        End If
                    ' Plain numbers and percentages use the same range check, with their own data
                    ' type passed to ValidateTextBox.
                    Case DataTypes.GenNumber, DataTypes.Percentage
                        Dim minVal As Double
                        Dim maxVal As Double
                        minVal = CType(Me.myMinVal, Double)
                        maxVal = CType(Me.myMaxVal, Double)
                        If cApp.ValidateTextBox(myCtrl, Me.myDataType, minVal, maxVal, errorMsg) = False Then
                            ' Error Message
                            e.Cancel = True
                            cApp.ErrorProvider.SetError(myCtrl, errorMsg)
                        End If
                    Case Else
                        ' Unknown type, validate:
                End Select

        End Select
    End Sub

    Private Sub myCtrl_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCtrl.Validated
        Select Case Me.myUICtrls(myCurrUID).ClassName
            Case "TextBox", "TextGroup"
                Dim errorCtrl As Control
                errorCtrl = CType(sender, Control)
                ' After a successful validation the error mark next to the control is cleared.
                cApp.ErrorProvider.SetError(errorCtrl, "")
        End Select
    End Sub

    Private Sub myCB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myCB.SelectedIndexChanged
        ' Assign Value
        Try
            Dim ind As Integer = myCB.SelectedIndex
            Select Case Me.myDataType
                Case DataTypes.StirrupType
                    Dim str As String
                    ' Stirrup captions map back to the stored codes, the reverse of the mapping in
                    ' GetControls. An unknown caption leaves myValue unchanged, and a cleared
                    ' selection of -1 throws and is ignored.
                    str = myCB.Items(ind).ToString
                    Select Case str
                        Case "90 Deg Bend, One End" : myValue = "Rectangle90"
                        Case "135 Deg Bend, One End" : myValue = "Rectangle135"
                        Case "90 Deg Bend, Two Ends" : myValue = "RectLap90"
                        Case "135 Deg Bend, Two Ends" : myValue = "RectLap135"
                    End Select
                Case Else
                    myValue = myCB.Items(ind).ToString
            End Select

            Select Case Me.myAction.ActType
                Case "CodeChangeFromMainCombo"
                    Exit Sub
                Case "UnitChangeFromMainCombo"
                    If cAppDet.CurrentXMLForm Is Nothing = False Then
                        ' myInternal is set while the unit defaults are applied and the form is
                        ' refreshed, so RefreshControlValue skips this combo and its children
                        ' while this event is still running.
                        Me.myInternal = True
                        Dim val As String = myValue
                        cAppDet.SetDetUnitsDefaults(val)

                        cAppDet.CurrentXMLForm.RefreshControlsFromPrefs()
                        Me.myInternal = False
                    End If
                Case Else
            End Select

        Catch ex As Exception

        End Try

    End Sub

    Private Function GenerateSampleRebarCall(ByVal inMembType As MemberTypes) As String
        ' The same text is returned for every member type.
        Dim demoString As String = "<Test Call>"

        Return demoString
    End Function

    '***********************************************
    ' Save and Get Values
    '***********************************************
    Public Function SaveValsInBuffer(ByVal inBufID As String) As Boolean
        ' The buffer file is TempPath plus the buffer ID plus ".CSTMP". Every value line is
        ' written with the category as its tag, which is what ReadValsFromBuffer filters on.
        Dim toFile As String = cApp.TempPath + inBufID + ".CSTMP"
        Dim outFile As New cXMLFile(toFile, OpenMode.Output)
        Me.WriteValueToXML(outFile, Me.GetEnumCategory, 0)
        outFile.CloseFile()
    End Function


    Public Function ReadValsFromBuffer(ByVal inBufID As String) As Boolean
        Dim fromFile As String = cApp.TempPath + inBufID + ".CSTMP"
        ' Only lines whose tag equals the category are read, and each is expected to give the enum
        ' code at index 1 and the value at index 2.
        Dim strFilt As String = GetEnumCategory()
        Dim inFile As New cXMLFile(fromFile, OpenMode.Input)
        Do Until inFile.EOF = True
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case strFilt
                    Try
                        Dim retVals As String()
                        retVals = inFile.AttributesPairString(",")

                        Dim enumStr As String = retVals(1)
                        Dim enumVal As String = retVals(2)
                        ' If the code is not found, detPref is Nothing, the DataType check throws,
                        ' and the Catch skips that line.
                        Dim detPref As cDetPreferance = Me.FindPreferncesForEnum(enumStr)
                        If detPref.DataType = DataTypes.RebarDia Then
                            enumVal = cApp.RebarSet.FindMatchingDesig(enumVal)
                        End If
                        ' This writes through Item, so every node in the subtree with this
                        ' enum code receives the value.
                        Me.Item(enumStr) = enumVal

                    Catch ex As Exception

                    End Try
                ' Reading stops at a closing tag for the category, or otherwise at the end of the
                ' file.
                Case "/" + GetEnumCategory()
                    Exit Do
                Case Else
            End Select
        Loop
        inFile.CloseFile()
    End Function

    Public Sub KillBufferFile(ByVal inBufID As String)
        Try
            ' The file is deleted only when ForRelease is set, otherwise it stays in the temp
            ' folder. Any error while deleting is ignored.
            Dim toFile As String = cApp.TempPath + inBufID + ".CSTMP"
            If cApp.ForRelease Then
                Kill(toFile)
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
