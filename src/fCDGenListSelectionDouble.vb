''' <summary>
''' A dialog form that shows two checked lists and returns the ticked entries of each as string
''' arrays. The caller fills the lists with SetDataLists, shows the form, then reads UserResponse.
''' After OK it reads GetSelectedList1, GetSelectedList2 and AddNewDrawingOption. Only the OK button
''' runs UpdateObject, so the selection arrays and the new-drawing flag are set only there. Cancel
''' sets UserResponse to Cancel, and closing the window any other way leaves it at Ignore.
''' </summary>
Public Class fCDGenListSelectionDouble

    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private mySelList1() As String
    Private mySelList2() As String
    Private myNewDrg As Boolean = False

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        cApp.ConfromFormToZENLELIXStandards(Me)     'make conform to ZENLELIX standards
        myInternal = False
    End Sub
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property
    ''' <summary>
    ''' Both input arrays are treated as 1-based, so element 0 is skipped. An array with upper bound
    ''' 3 adds elements 1 to 3, and one with upper bound 0 adds nothing.
    ''' </summary>
    Public Sub SetDataLists(ByVal inList1() As String, ByVal inList2() As String)
        Dim nEnt As Integer
        Dim nCount As Integer
        Dim k As Integer
        lstMain.Items.Clear()
        nCount = inList1.GetUpperBound(0)
        For k = 1 To nCount
            lstMain.Items.Add(inList1(k))
        Next k
        lstViews.Items.Clear()
        nEnt = inList2.GetUpperBound(0)
        For k = 1 To nEnt
            lstViews.Items.Add(inList2(k))
        Next k
        Return
    End Sub
    Public Function GetSelectedList1() As String()
        Return mySelList1
    End Function
    Public Function GetSelectedList2() As String()
        Return mySelList2
    End Function
    Public Property ShowDrawingOption() As Boolean
        Get
            Return chkNewDrg.Visible
        End Get
        Set(ByVal value As Boolean)
            chkNewDrg.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the value captured by UpdateObject, not the live checkbox. Setting it
    ''' True and reading it before OK still returns False.
    ''' </summary>
    Public Property AddNewDrawingOption() As Boolean
        Get
            Return myNewDrg
        End Get
        Set(ByVal value As Boolean)
            chkNewDrg.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' The result arrays keep the 1-based layout of the input, with element 0 left empty. For
    ''' example, three items with the second and third checked give nEnt 3 and nSel 2, and the array
    ''' is trimmed to upper bound 2 with those items at 1 and 2. With nothing checked, the upper
    ''' bound is 0.
    ''' </summary>
    Private Function UpdateObject() As FunctionResponse
        Dim myResultant As FunctionResponse

        'get the strings if the boxes are checked 
        Dim nEnt As Integer
        Dim nSel As Integer = 0
        Dim j As Integer
        'get strings from the first selection
        nEnt = lstMain.Items.Count
        ' Sizing to the item count keeps nSel within bounds even when every item is checked,
        ' because nSel can reach at most nEnt.
        ReDim mySelList1(nEnt)
        For j = 0 To nEnt - 1
            If lstMain.GetItemChecked(j) Then
                'extract this one
                nSel += 1
                mySelList1(nSel) = lstMain.Items(j).ToString
            End If
        Next j
        ReDim Preserve mySelList1(nSel)
        'get strings from the second selection
        nEnt = lstViews.Items.Count
        Dim nSel2 As Integer = 0
        ReDim mySelList2(nEnt)
        For j = 0 To nEnt - 1
            If lstViews.GetItemChecked(j) Then
                'extract this one
                nSel2 += 1
                mySelList2(nSel2) = lstViews.Items(j).ToString
            End If
        Next j
        ReDim Preserve mySelList2(nSel2)
        myNewDrg = chkNewDrg.Checked

        Return myResultant
    End Function
    ''' <summary>
    ''' Sets every item in lstMain to this checkbox's state, then relabels the checkbox with the
    ''' opposite action.
    ''' </summary>
    Private Sub chkList1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkList1.CheckedChanged
        Dim j As Integer
        For j = 0 To lstMain.Items.Count - 1
            lstMain.SetItemChecked(j, chkList1.Checked)
        Next j
        If chkList1.Checked Then
            chkList1.Text = "Deselect All Objects"
        Else
            chkList1.Text = "Select All Objects"
        End If
    End Sub

    Private Sub chkList2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkList2.CheckedChanged
        Dim j As Integer
        For j = 0 To lstViews.Items.Count - 1
            lstViews.SetItemChecked(j, chkList2.Checked)
        Next j
        If chkList2.Checked Then
            chkList2.Text = "Deselect All Views"
        Else
            chkList2.Text = "Select All Views"
        End If
    End Sub

    Private Sub cmdOK_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' This must run before Close so that the getters return this dialog's selections.
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

End Class
