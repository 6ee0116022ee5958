' A grid editor for one drawing constraint. Rows 0 to 2 show the entity type, the caption and the
' constraint type name, and rows 3 and 4 show the values that type uses. Setting DrawData stores
' the struct and redraws grdMain through UpdateDisplay, so EntityType and EntityCaption must be
' set beforehand for them to appear. When a user edit ends, UpdateObject reads the grid back into
' myDrawData, then UpdateDisplay redraws and DataChanged is raised with the new data. The
' myInternal flag suppresses that edit handling while the form's own code is running.
Option Compare Text
Option Strict On
Option Explicit On

Public Class fCDGenGRDrawControls
    ''' <summary>
    ''' Public as well as behind DrawData; writing the field directly skips UpdateDisplay.
    ''' </summary>
    Public myDrawData As sDrawConstraintData
    Public EntityType As String
    Public EntityCaption As String

    ''' <summary>
    ''' Pipe-separated choices for the type cell; item order is the index used by both UpdateDisplay
    ''' and UpdateObject, so the list and both Select Case blocks must change together.
    ''' </summary>
    Dim myList As String
    Dim myIsInitialized As Boolean = False
    Dim myCalledInternal As Boolean = False
    Dim myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' Starts True, so cell edits are ignored until Form_Load has finished.
    ''' </summary>
    Dim myInternal As Boolean = True
    Public Event DataChanged(ByVal sender As Object, ByVal e As sDrawConstraintData)

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set around the standards call so any grid events it causes are not treated as user
        ' edits.
        myInternal = True
        cApp.ConfromFormToZENLELIXStandards(Me)
        myInternal = False
    End Sub

    Public Property DrawData() As sDrawConstraintData
        Get
            DrawData = myDrawData
        End Get
        Set(ByVal Value As sDrawConstraintData)
            myDrawData = Value
            UpdateDisplay()
        End Set
    End Property

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property

    ''' <summary>
    ''' Run lazily by the first UpdateDisplay; it writes the fixed row labels once and loads myList.
    ''' </summary>
    Private Function InitializeData() As FunctionResponse
        With grdMain
            'set the rows
            .ItemVal(0, 0) = "Entity Type"
            .ItemVal(1, 0) = "Caption/Label"
            .ItemVal(2, 0) = "Drawing Control Type"
        End With
        myList = "None <space bar>|Parallel to X <X>|Parralel to Y <Y>|Parallel to Angle <A>|Fixed Length <L>|Fixed Lenth and Angle <S>|Fixed dx and dy <D>"
        myIsInitialized = True
    End Function

    Function UpdateDisplay() As FunctionResponse
        Dim i As Integer
        Dim sTemp() As String
        If myIsInitialized = False Then
            InitializeData()
        End If
        sTemp = myList.Split("|".ToCharArray())
        myInternal = True
        With grdMain
            'steup the constraint type and selected entity
            Select Case DrawData.DrawType
                Case GrDrawContraintTypes.Angle
                    i = 3
                Case GrDrawContraintTypes.DxDy
                    i = 6
                Case GrDrawContraintTypes.Length
                    i = 4
                Case GrDrawContraintTypes.LengthAndAngle
                    i = 5
                Case GrDrawContraintTypes.X
                    i = 1
                Case GrDrawContraintTypes.Y
                    i = 2
                Case Else
                    i = 0
            End Select
            .ItemVal(0, 1) = EntityType
            .ItemVal(1, 1) = EntityCaption
            .ItemVal(2, 1) = sTemp(i)

            'set the third info
            .ItemVal(3, 0) = ""
            .ItemVal(4, 0) = ""
            .ItemVal(3, 1) = ""
            .ItemVal(4, 1) = ""

            Select Case myDrawData.DrawType
                Case GrDrawContraintTypes.Angle
                    .ItemVal(3, 0) = "Angle"
                    .ItemVal(3, 1) = " " & DrawData.Angle
                Case GrDrawContraintTypes.DxDy
                    .ItemVal(3, 0) = "Dx"
                    .ItemVal(3, 1) = CStr(myDrawData.Dx)
                    .ItemVal(4, 0) = "Dy"
                    .ItemVal(4, 1) = CStr(myDrawData.Dy)
                Case GrDrawContraintTypes.Length
                    .ItemVal(3, 0) = "Length"
                    .ItemVal(3, 1) = CStr(myDrawData.Length)
                Case GrDrawContraintTypes.LengthAndAngle
                    .ItemVal(3, 0) = "Length"
                    .ItemVal(3, 1) = CStr(myDrawData.Length)
                    .ItemVal(4, 0) = "Angle"
                    .ItemVal(4, 1) = CStr(myDrawData.Angle)
                Case GrDrawContraintTypes.X
                Case GrDrawContraintTypes.Y
                Case Else
                    i = 0
            End Select
            ' Leaves the current cell on the type row.
            .Row = 2
            .Col = 1
        End With
        myInternal = False
    End Function

    Function UpdateObject() As FunctionResponse
        Dim sDrawType As String
        Dim sTemp() As String
        ' Captured before the type is changed so the value rows are read by the type they were
        ' shown for.
        Dim tShownType As GrDrawContraintTypes = myDrawData.DrawType
        With grdMain
            ' Only the caption and type are read back; row 0, the entity type, is display only.
            EntityCaption = CStr(.ItemVal(1, 1))
            sDrawType = CStr(.ItemVal(2, 1))
            sTemp = myList.Split("|".ToCharArray())
            ' Option Compare Text makes these matches case-insensitive; text matching no item
            ' leaves DrawType unchanged.
            Select Case sDrawType
                Case sTemp(0)
                    myDrawData.DrawType = GrDrawContraintTypes.None
                Case sTemp(1)
                    myDrawData.DrawType = GrDrawContraintTypes.X
                Case sTemp(2)
                    myDrawData.DrawType = GrDrawContraintTypes.Y
                Case sTemp(3)
                    myDrawData.DrawType = GrDrawContraintTypes.Angle
                Case sTemp(4)
                    myDrawData.DrawType = GrDrawContraintTypes.Length
                Case sTemp(5)
                    myDrawData.DrawType = GrDrawContraintTypes.LengthAndAngle
                Case sTemp(6)
                    myDrawData.DrawType = GrDrawContraintTypes.DxDy
            End Select

            Try
                ' Rows 3 and 4 hold what was shown for the earlier type, so they are read by that
                ' type; a new type keeps its stored values. A value that does not convert stops
                ' the remaining assignments, and earlier ones are kept.
                Select Case tShownType
                    Case GrDrawContraintTypes.Angle
                        myDrawData.Angle = CDbl(.ItemVal(3, 1))
                    Case GrDrawContraintTypes.DxDy
                        myDrawData.Dx = CDbl(.ItemVal(3, 1))
                        myDrawData.Dy = CDbl(.ItemVal(4, 1))
                    Case GrDrawContraintTypes.Length
                        myDrawData.Length = CDbl(.ItemVal(3, 1))
                    Case GrDrawContraintTypes.LengthAndAngle
                        myDrawData.Length = CDbl(.ItemVal(3, 1))
                        myDrawData.Angle = CDbl(.ItemVal(4, 1))
                End Select
            Catch ex As Exception
                'don't handle any errors
            End Try

        End With

    End Function

    Private Sub grdMain_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdMain.CellBeginEdit
        ' Only the type cell, row 2 column 1, gets the drop-down; clearing ComboList elsewhere
        ' leaves the other cells as plain text.
        If e.ColumnIndex = 1 And e.RowIndex = 2 Then
            grdMain.ComboList = myList
        Else
            grdMain.ComboList = ""
        End If
    End Sub

    Private Sub grdMain_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMain.CellEndEdit
        If myInternal = False Then
            ' Order matters: the grid is read into myDrawData first, then the redraw shows the
            ' value rows for the new type, and only then are listeners given the updated data.
            UpdateObject()
            UpdateDisplay()
            RaiseEvent DataChanged(Me, DrawData)
        End If
    End Sub
End Class
