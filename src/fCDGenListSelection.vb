' Lets the user tick any number of strings in a checked list and reports the ticked ones, plus a
' new-drawing flag, once OK is pressed. The caller fills the list with SetDataList, shows the
' form, then reads UserResponse, GetSelectedList and AddNewDrawingOption. Results are captured
' only by UpdateObject on OK. Cancel sets UserResponse to Cancel, and closing the window any other
' way leaves it at Ignore.
Imports ZENLELIX.MathUI
Imports ZENLELIX.ListUI
Imports ZENLELIX.ConstraintUI
Public Class fCDGenListSelection
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private mySelList() As String
    Private myNewDrg As Boolean = False
    Private myHelpID As Int32

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        ConfromFormToZENLELIXStandards(Me)
        myInternal = False
        ' Runs on load, so HelpTopicID must be set before the form is shown.
        SetSafeHelp(Me, hlpMain, myHelpID)
    End Sub

    Public Property HelpTopicID() As Int32
        Get
            Return myHelpID
        End Get
        Set(ByVal Value As Int32)
            myHelpID = Value
        End Set
    End Property

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Public Sub SetDataList(ByVal inList() As String)

        lstMain.Items.Clear()

        ' Input is 1-based: element 0 is skipped, so {x, "A", "B"} adds only A and B.
        For Cntr As Int32 = 1 To inList.GetUpperBound(0) Step 1

            lstMain.Items.Add(inList(Cntr))
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing until OK has been pressed at least once.
    ''' </summary>
    Public Overloads Function GetSelectedList() As String()

        Return mySelList
    End Function

    Public Property ShowDrawingOption() As Boolean
        Get
            Return chkNewDrg.Visible
        End Get
        Set(ByVal Value As Boolean)
            chkNewDrg.Visible = Value
        End Set
    End Property

    Public Property AddNewDrawingOption() As Boolean
        Get
            ' The setter ticks the box, but the getter reports myNewDrg, which takes the box state
            ' only when OK runs UpdateObject.
            Return myNewDrg
        End Get
        Set(ByVal Value As Boolean)
            chkNewDrg.Checked = Value
        End Set
    End Property

    Private Function UpdateObject() As FunctionResponse
        Dim numItems As Int32 = lstMain.Items.Count

        ' Slot 0 stays empty to match the 1-based input. For items A, B, C with A and C ticked,
        ' selCount ends at 2 and the trim leaves {Nothing, A, C}. If none are ticked, only slot 0
        ' remains.
        ReDim mySelList(numItems)

        Dim selected As Int32
        Dim selCount As Int32

        For selected = 0 To numItems - 1 Step 1
            If lstMain.GetItemChecked(selected) Then
                selCount += 1
                mySelList(selCount) = lstMain.Items(selected).ToString
            End If
        Next

        ReDim Preserve mySelList(selCount)

        myNewDrg = chkNewDrg.Checked
    End Function

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Cntr As Int32 = 0 To lstMain.Items.Count - 1 Step 1
            lstMain.SetItemChecked(Cntr, True)
        Next
    End Sub

    Private Sub cmdDeSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Cntr As Int32 = 0 To lstMain.Items.Count - 1 Step 1
            lstMain.SetItemChecked(Cntr, False)
        Next
    End Sub

    ''' <summary>
    ''' Sets every row to match this box, then relabels it to offer the opposite action.
    ''' </summary>
    Private Sub chkList2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkList2.CheckedChanged
        For Cntr As Int32 = 0 To lstMain.Items.Count - 1 Step 1
            lstMain.SetItemChecked(Cntr, chkList2.Checked)
        Next
        If chkList2.Checked Then
            chkList2.Text = "Deselect All Views"
        Else
            chkList2.Text = "Select All Views"
        End If
    End Sub

    Private Sub cmdOK_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub
End Class
