' Shows the entries of an sSelectableList in a list box and writes the user's pick back onto that
' same object. Setting EntityList fills the box, so it must be assigned before the form is shown.
' The first selection change copies each row's state back and closes with OK. Cancel closes with
' UserResponse left at Ignore.
Imports ZENLELIX.MathUI
Imports ZENLELIX.ListUI
Imports ZENLELIX.ConstraintUI
Public Class fCDGenGRSelectedList
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private myEnts As sSelectableList

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' myInternal is held True only while the standard styling pass runs.
        myInternal = True
        ConfromFormToZENLELIXStandards(Me)
        myInternal = False
    End Sub

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Public Property EntityList() As sSelectableList
        Get
            Return myEnts
        End Get
        Set(ByVal Value As sSelectableList)
            myEnts = Value
            UpdateEntityDisplay()
        End Set
    End Property

    Private Function UpdateEntityDisplay() As FunctionResponse
        With lstEnts.Items
            .Clear()
            .AddRange(myEnts.Values(True))
            lstEnts.SelectedIndex = -1
        End With
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub lstEnts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstEnts.SelectedIndexChanged

        For TempI As Int32 = 0 To lstEnts.Items.Count - 1 Step 1

            ' List rows are 0-based but myEnts.Items is indexed from 1, so row 0 maps to item 1.
            myEnts.Items(TempI + 1).Selected = lstEnts.GetSelected(TempI)
        Next
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub
End Class
