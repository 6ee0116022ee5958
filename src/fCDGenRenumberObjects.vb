' Renames the master, detailed objects of a detailed submodel and returns the user's choice
' through UserResponse. Assigning DetModel loads those objects' captions into a list, with a
' parallel array mapping each list position back to its index in DetObjects. In manual mode, edits
' stay in the caption array until OK. In auto mode, OK numbers the objects from a template with
' Format. OK writes the captions to the model and passes each one to
' AssignCaptionToSimilarObjects. Option Compare Text makes the label comparisons below
' case-insensitive.
Option Compare Text

Public Class fCDGenRenumberObjects
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        cApp.ConfromFormToZENLELIXStandards(Me)
        Me.Text = " Object Labels"
        myInternal = False
    End Sub

#End Region

#Region "Objects and Variables"
    ''' <summary>
    ''' Stays Ignore unless cmdOK finishes writing captions, so Cancel or closing the window reports
    ''' Ignore.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private myModel As cDetailedSubModel
    Private myObjIndex As Int32
    ''' <summary>
    ''' Parallel to myObjCaps: entry k is the DetObjects index of the object shown at list position
    ''' k.
    ''' </summary>
    Private myObjIDs() As Int32
    Private myObjCaps() As String
#End Region

#Region "Properties"
    ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Property DetModel() As cDetailedSubModel
        Get
            Return myModel
        End Get
        Set(ByVal oModel As cDetailedSubModel)
            myModel = oModel
            UpdateDisplay()
        End Set
    End Property
#End Region

#Region "Methods"
    Private Function UpdateDisplay() As FunctionResponse
        Dim i As Int32
        Dim numDetObjs As Int32
        Dim DefTemplate As String
        ' Starts at -1 so the first match lands at slot 0 and, after the loop, tIndex is the last
        ' filled slot.
        Dim tIndex As Int32 = -1

        Select Case myModel.ModelType
            Case DetModelTypes.BeamsHRS : DefTemplate = "SB-00#"
            Case DetModelTypes.BeamsRC : DefTemplate = "B-00#"
            Case DetModelTypes.ColumnsHRS : DefTemplate = "SC-00#"
            Case DetModelTypes.ColumnsRC : DefTemplate = "C-00#"
            Case DetModelTypes.Footings : DefTemplate = "F-00#"
            Case DetModelTypes.WallGroup : DefTemplate = "WG-00#"
            Case DetModelTypes.WallStack : DefTemplate = "WS-00#"
            Case DetModelTypes.Frame : DefTemplate = "FR-00#"
        End Select
        txtFormat.Text = DefTemplate

        numDetObjs = myModel.DetObjects.Count
        ' Sized to hold every object, then trimmed at the ReDim Preserve below. For example, 5
        ' objects with 3 qualifying at 0, 2 and 4 give three captions and myObjIDs {0, 2, 4}.
        ReDim myObjCaps(numDetObjs)
        ReDim myObjIDs(numDetObjs)

        For i = 0 To numDetObjs - 1
            If myModel.DetObjects(i).IsMaster And myModel.DetObjects(i).IsDetailed Then
                tIndex += 1
                myObjCaps(tIndex) = myModel.DetObjects(i).Caption
                myObjIDs(tIndex) = i
            End If
        Next i
        ' With no match tIndex is -1, which leaves zero-length arrays, the case cmdUpdate tests
        ' with Length = 0.
        ReDim Preserve myObjCaps(tIndex)
        ReDim Preserve myObjIDs(tIndex)

        If tIndex >= 0 Then
            lstObjects.Items.AddRange(CType(myObjCaps, Object()))
            ' The first caption goes into the edit box without changing the list's own selection.
            myObjIndex = 0
            txtLabel.Text = lstObjects.Items(myObjIndex).ToString
        End If
    End Function
#End Region

#Region "Events"
    '<<<<<<< lists >>>>>>>>>>>>
    Private Sub lstObjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstObjects.SelectedIndexChanged
        Try
            myObjIndex = lstObjects.SelectedIndex
            ' When the selection is cleared, SelectedIndex is -1, so Items throws and the Catch
            ' leaves the label box unchanged.
            txtLabel.Text = lstObjects.Items(myObjIndex).ToString
        Catch ex As Exception
            Dim i As Int32 = 0
        End Try
    End Sub
    '<<<<<<< option buttons >>>>>>
    Private Sub optManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optManual.CheckedChanged
        lstObjects.Enabled = optManual.Checked
        cmdUpdate.Enabled = optManual.Checked
        txtLabel.Enabled = optManual.Checked
    End Sub

    Private Sub optAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuto.CheckedChanged
        txtFormat.Enabled = optAuto.Checked
        lblSample.Enabled = optAuto.Checked
        Label1.Enabled = optAuto.Checked
        Label2.Enabled = optAuto.Checked
    End Sub
    '<<<<<<< textbox >>>>>>
    Private Sub txtFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormat.TextChanged
        Dim sTemplate As String = txtFormat.Text
        ' Previews the label for 1. For example, "B-###" gives "B-1" and "B-00#" gives "B-001". A
        ' template Format cannot read (a lone letter such as "W" while typing) shows no sample.
        Try
            lblSample.Text = Format(1, sTemplate)
        Catch ex As Exception
            lblSample.Text = ""
        End Try
    End Sub
    '<<<<<<< buttons >>>>>>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim sLabel As String = txtLabel.Text
        Dim i As Int32

        ' Because comparison ignores case, changing only the case of a label, such as "b-001" for
        ' "B-001", returns here with no change.
        If myObjCaps.Length = 0 OrElse sLabel = myObjCaps(myObjIndex) Then
            Return
        ElseIf sLabel = "" Then
            MessageBox.Show("Blank Labels are not allowed.", "Blank Label", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim dupFound As Boolean = False
        ' The scan runs over all cached captions, including manual edits that have not yet been
        ' saved.
        For i = 0 To myObjCaps.GetUpperBound(0)
            If myObjCaps(i) = sLabel Then
                dupFound = True
                Exit For
            End If
        Next i

        If dupFound Then
            MessageBox.Show("This Label already exists. Duplcate Labels are not allowed.", "Duplicate Label", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        Else
            ' Only the cached array and list change here; the model itself is written in cmdOK.
            myObjCaps(myObjIndex) = sLabel
            lstObjects.Items(myObjIndex) = CType(sLabel, Object)
            lstObjects.Refresh()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim j As Int32
        Dim numDetObjs As Int32
        Dim iName As String
        Dim tLabel As String
        If optAuto.Checked = True Then
            iName = txtFormat.Text
            Try
                ' Checks the template before any caption is written, so an invalid template leaves
                ' the model untouched.
                Format(1, iName)
            Catch ex As Exception
                MessageBox.Show("This Label Template is not valid.", "Invalid Template", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            numDetObjs = myModel.DetObjects.Count
            ' j counts only qualifying objects in DetObjects order, so with "B-00#" objects at 0,
            ' 2 and 4 become B-001, B-002 and B-003; manual edits are ignored in this mode.
            j = 0
            For i As Int32 = 0 To numDetObjs - 1
                If myModel.DetObjects(i).IsMaster And myModel.DetObjects(i).IsDetailed Then
                    j += 1
                    tLabel = Format(j, iName)
                    myModel.DetObjects(i).Caption = tLabel
                    myModel.DetObjects(i).AssignCaptionToSimilarObjects(tLabel, myModel.DetObjects)
                End If
            Next i
        Else
            Dim tmpID As Int32
            ' Writes back every cached caption, changed or not, through the myObjIDs mapping; with
            ' no qualifying objects the upper bound is -1 and the loop is skipped.
            For i As Int32 = 0 To myObjCaps.GetUpperBound(0)
                tmpID = myObjIDs(i)
                myModel.DetObjects(tmpID).Caption = myObjCaps(i)
                myModel.DetObjects(tmpID).AssignCaptionToSimilarObjects(myObjCaps(i), myModel.DetObjects)
            Next i
        End If
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes without writing, so manual edits held in myObjCaps are discarded and UserResponse
        ' stays Ignore.
        Me.Close()
    End Sub
#End Region
End Class
