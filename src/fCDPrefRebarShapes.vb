' Implements a modal dialog for editing a member's rebar drawing preferences: end hooks,
' curtailment and lap shapes for slabs, beams and mats, beam stirrup shape, and single or double
' layer cross sections. The caller passes the settings in with SetData before showing the form,
' and the load handler fills each combo box and selects the entry that matches the stored code. On
' OK, UpdateObject reads every control back into the same field, and the caller reads UserResponse
' and then GetData. Option Compare Text makes the label comparisons below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Public Class fCDPrefRebarShapes
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Stays Ignore unless OK or Cancel is clicked, so a caller can tell when the dialog was closed
    ''' some other way.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private myData As sDetPrefMember
#Region "The Interface"
    ''' <summary>
    ''' Must be called before the form loads, because the load handler reads these fields to choose
    ''' the initial selections.
    ''' </summary>
    Public Sub SetData(ByVal inData As sDetPrefMember)
        myData = inData
    End Sub
    ''' <summary>
    ''' Returns the field as UpdateObject left it after OK; after Cancel it holds what SetData
    ''' supplied.
    ''' </summary>
    Public Function GetData() As sDetPrefMember
        GetData = myData
    End Function
#End Region
    ''' <summary>
    ''' Sets up the window and then fills the controls from the data given to SetData.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myInternal = True
        Me.Text = " Rebar Shapes"
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True

        Me.CenterToScreen()
        Me.InitializeDisplay()
        myInternal = False
    End Sub
#Region " Public Interface"
    ''' <summary>
    ''' Read by the caller after the dialog closes to decide whether to take GetData.
    ''' </summary>
    ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property
    ''' <summary>
    ''' Each combo is cleared before it is filled, so calling this again does not duplicate entries.
    ''' The item labels here must match the strings used by GetIndexForCombo and the two
    ''' GetCodeForCombo functions, because codes are mapped to and from the visible text, not by
    ''' position.
    ''' </summary>
    Public Function InitializeDisplay() As Boolean
        '____________create the end codes for sabs and beams

        With Me.cboSlabEnd
            .Items.Clear()
            .ImageList = Me.imlEndHook
            .Items.Add("Straight")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            ' Every selection is set to an index of zero or higher, because GetIndexForCombo falls
            ' back to 0. The GetCodeForCombo functions depend on this when they index Items by
            ' SelectedIndex.
            .SelectedIndex = GetIndexForCombo(Me.cboSlabEnd, myData.Slab.RebarEndCode)
        End With

        With Me.cboSlabCurtail
            .Items.Clear()
            .ImageList = Me.imlCurtails
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboSlabCurtail, myData.Slab.RebarCurtailCode)
        End With

        With Me.cboSlabOverlap
            .Items.Clear()
            .ImageList = Me.imlOverlap
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .SelectedIndex = GetIndexForCombo(Me.cboSlabOverlap, myData.Slab.RebarLapCode)
        End With

        ' The two option buttons are set to opposite states from one flag, so exactly one of them
        ' starts checked.
        Me.optSlabSingle.Checked = Not myData.Slab.ShowTwoLayersInXS
        Me.optSlabDouble.Checked = myData.Slab.ShowTwoLayersInXS

        '_________________________beams
        With Me.cboBeamEnds
            .Items.Clear()
            .ImageList = Me.imlEndHook
            .Items.Add("Straight")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboBeamEnds, myData.BeamRC.RebarEndCode)
        End With

        With Me.cboBeamCurtail
            .Items.Clear()
            .ImageList = Me.imlCurtails
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboBeamCurtail, myData.BeamRC.RebarCurtailCode)
        End With

        With Me.cboBeamOverlap
            .Items.Clear()
            .ImageList = Me.imlOverlap
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .SelectedIndex = GetIndexForCombo(Me.cboBeamOverlap, myData.BeamRC.RebarLapCode)
        End With

        ' Stirrups use a separate enum, so this call resolves to the RebarStirrupShapes overload.
        With Me.cboBeamStirrups
            .Items.Clear()
            .ImageList = Me.imlStirrups
            .Items.Add("Rectangle 90 Deg")
            .Items.Add("Rectangle 135 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboBeamStirrups, myData.BeamRC.RebarStirrupCode)
        End With

        '____________mats

        With Me.cboMatEnd
            .Items.Clear()
            .ImageList = Me.imlEndHook
            .Items.Add("Straight")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboMatEnd, myData.Mat.RebarEndCode)
        End With

        With Me.cboMatCurtailed
            .Items.Clear()
            .ImageList = Me.imlCurtails
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .Items.Add("Bend 90 Deg")
            .Items.Add("Bend 180 Deg")
            .SelectedIndex = GetIndexForCombo(Me.cboMatCurtailed, myData.Mat.RebarCurtailCode)
        End With

        With Me.cboMatOverlap
            .Items.Clear()
            .ImageList = Me.imlOverlap
            .Items.Add("Straight")
            .Items.Add("Oblique")
            .Items.Add("Joggle")
            .SelectedIndex = GetIndexForCombo(Me.cboMatOverlap, myData.Mat.RebarLapCode)
        End With

        Me.optMatSingle.Checked = Not myData.Mat.ShowTwoLayersInXS
        Me.optMatDoubles.Checked = myData.Mat.ShowTwoLayersInXS
    End Function
    ''' <summary>
    ''' Converts a stored code to its label and then searches the combo for that label. For example,
    ''' Bend180 finds index 2 in an end-hook list and index 4 in a curtail list. A code with no Case
    ''' here, or whose label is not in this combo (such as Joggle in an end-hook list), returns the
    ''' Integer default 0, which is the first item.
    ''' </summary>
    Private Function GetIndexForCombo(ByVal inCB As CSINAControls.ZENLELIXComboBox, ByVal inRebarCode As RebarEndCodes) As Integer
        Select Case inRebarCode
            Case RebarEndCodes.Bend90
                Return GetIndex1(inCB, "Bend 90 Deg")
            Case RebarEndCodes.Curtail
                Return GetIndex1(inCB, "Oblique")
            Case RebarEndCodes.Cut
                Return GetIndex1(inCB, "Straight")
            Case RebarEndCodes.Joggle
                Return GetIndex1(inCB, "Joggle")
            Case RebarEndCodes.Bend180
                Return GetIndex1(inCB, "Bend 180 Deg")
        End Select
    End Function
    ''' <summary>
    ''' Same lookup for stirrups. Rectangle135 gives index 1, and an unmatched value falls back to
    ''' 0, which is "Rectangle 90 Deg".
    ''' </summary>
    Private Function GetIndexForCombo(ByVal inCB As CSINAControls.ZENLELIXComboBox, ByVal inRebarCode As RebarStirrupShapes) As Integer
        Select Case inRebarCode
            Case RebarStirrupShapes.Rectangle135
                Return GetIndex1(inCB, "Rectangle 135 Deg")
            Case RebarStirrupShapes.Rectangle90
                Return GetIndex1(inCB, "Rectangle 90 Deg")
        End Select
    End Function
    ''' <summary>
    ''' Linear search for the first item whose text equals inTxt. If nothing matches, the loop ends
    ''' without assigning, so the result is 0.
    ''' </summary>
    Private Function GetIndex1(ByVal inCb As CSINAControls.ZENLELIXComboBox, ByVal inTxt As String) As Integer
        Dim i As Integer

        For i = 0 To inCb.Items.Count - 1
            If inCb.Items(i).ToString = inTxt Then
                GetIndex1 = i
                Exit Function
            End If
        Next i
    End Function
    ''' <summary>
    ''' Writes every combo and option button back into myData, then always reports OK.
    ''' </summary>
    Private Function UpdateObject() As FunctionResponse
        'here we take the stuff from the form and plug it back into the members and finally
        'return them
        myData.Slab.RebarEndCode = Me.GetCodeForCombo1(Me.cboSlabEnd)
        myData.Slab.RebarLapCode = Me.GetCodeForCombo1(Me.cboSlabOverlap)
        myData.Slab.RebarCurtailCode = Me.GetCodeForCombo1(Me.cboSlabCurtail)

        myData.BeamRC.RebarEndCode = Me.GetCodeForCombo1(Me.cboBeamEnds)
        myData.BeamRC.RebarLapCode = Me.GetCodeForCombo1(Me.cboBeamOverlap)
        myData.BeamRC.RebarCurtailCode = Me.GetCodeForCombo1(Me.cboBeamCurtail)
        myData.BeamRC.RebarStirrupCode = Me.GetCodeForCombo2(Me.cboBeamStirrups)

        myData.Mat.RebarEndCode = Me.GetCodeForCombo1(Me.cboMatEnd)
        myData.Mat.RebarLapCode = Me.GetCodeForCombo1(Me.cboMatOverlap)
        myData.Mat.RebarCurtailCode = Me.GetCodeForCombo1(Me.cboMatCurtailed)

        ' Only the "double" button is read, because the paired "single" button is its complement.
        myData.Mat.ShowTwoLayersInXS = Me.optMatDoubles.Checked
        myData.Slab.ShowTwoLayersInXS = Me.optSlabDouble.Checked

        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' The reverse of GetIndexForCombo: it maps the selected label back to an end code, so
    ''' "Oblique" becomes Curtail and "Straight" becomes Cut.
    ''' </summary>
    Private Function GetCodeForCombo1(ByVal inCB As CSINAControls.ZENLELIXComboBox) As RebarEndCodes
        Dim mytxt As String = inCB.Items(inCB.SelectedIndex).ToString
        Select Case mytxt
            Case "Bend 90 Deg"
                Return RebarEndCodes.Bend90
            Case "Oblique"
                Return RebarEndCodes.Curtail
            Case "Straight"
                Return RebarEndCodes.Cut
            Case "Joggle"
                Return RebarEndCodes.Joggle
            Case "Bend 180 Deg"
                Return RebarEndCodes.Bend180
        End Select
        ' Reached only when the selected text matches none of the labels above.
        Return RebarEndCodes.None
    End Function
    ''' <summary>
    ''' When no label matches, the function ends without a Return and yields the enum's zero value.
    ''' </summary>
    Private Function GetCodeForCombo2(ByVal inCB As CSINAControls.ZENLELIXComboBox) As RebarStirrupShapes
        Dim mytxt As String = inCB.Items(inCB.SelectedIndex).ToString
        Select Case mytxt
            Case "Rectangle 135 Deg"
                Return RebarStirrupShapes.Rectangle135
            Case "Rectangle 90 Deg"
                Return RebarStirrupShapes.Rectangle90
        End Select
    End Function
#End Region
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Both the response assignment and Close sit on the single-line If, so they run only when
        ' UpdateObject succeeds. UpdateObject always returns OK here.
        If Me.UpdateObject() = FunctionResponse.OK Then myResponse = UserResponseTypes.OK : Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The edits are not written back, so GetData still returns the values given to SetData.
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub
End Class
