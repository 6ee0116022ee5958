Option Compare Text

Public Class fCDGenDataGridEditor
    ''' <summary>
    ''' Stays Ignore if the form is closed any way other than OK, Cancel, Escape or File &gt; Exit,
    ''' for example from the title bar.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myInternal As Boolean = True
    Private myData(,) As String, myCaps() As String, myColWids() As Integer
    Private myNCol As Integer, myNRow As Integer
    Private myAllowSave As Boolean = False, myAllowOpen As Boolean = False
    Private myAllowAdd As Boolean = False, myAllowRemove As Boolean = False
    Private myAllowEdit As Boolean = False
    Private myModelFile As String

    Private myHelpID As Integer

#Region " Help Handlers "

    '**************************************************************************
    '   ********* Application Help and similar Code **********************
    '**************************************************************************



    '**************************************************************************
    '   ********* Begin Private Functions for Form Creation **********************
    '**************************************************************************

    'initialize the form and set the grid
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        myInternal = True

        ' Anchors are pinned to the top left while the standards call runs, so no resizing it does
        ' can stretch or move these controls through anchoring. The designer anchors are restored
        ' right after.
        Dim inAnc1 As AnchorStyles = Me.flxMain.Anchor, _
                inAnc2 As AnchorStyles = Me.cmdCancel.Anchor, _
                inAnc3 As AnchorStyles = Me.cmdOK.Anchor
        flxMain.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        cmdCancel.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        cmdOK.Anchor = AnchorStyles.Left Or AnchorStyles.Top

        ' conform to application standards
        cApp.ConfromFormToZENLELIXStandards(Me)
        flxMain.Anchor = inAnc1
        cmdCancel.Anchor = inAnc2
        cmdOK.Anchor = inAnc3

        'Initialize the column captions and column widths
        Dim inMaxIndex As Integer = 0
        ReDim myCaps(inMaxIndex)
        'set the column widths
        ReDim myColWids(inMaxIndex)

        'set help
        mDetHelp.SetSafeHelp(Me, Me.HelpProvider1, myHelpID)

        myInternal = False

    End Sub

    Public Property HelpTopicID() As Integer
        Get
            Return myHelpID
        End Get
        Set(ByVal Value As Integer)
            myHelpID = Value
        End Set
    End Property

#Region "Properties"

    Public Property MainFileName() As String
        Get
            Return Me.myModelFile
        End Get
        Set(ByVal Value As String)
            myModelFile = Value
        End Set
    End Property

    Public Property AllowEdit() As Boolean
        Get
            Return Me.myAllowEdit
        End Get
        Set(ByVal Value As Boolean)
            myAllowEdit = Value
        End Set
    End Property

    Public Property AllowAddRows() As Boolean
        Get
            Return myAllowAdd
        End Get
        Set(ByVal Value As Boolean)
            myAllowAdd = Value
        End Set
    End Property

    Public Property AllowRemoveRows() As Boolean
        Get
            Return Me.myAllowRemove
        End Get
        Set(ByVal Value As Boolean)
            myAllowRemove = Value
        End Set
    End Property

    Public Property AllowSave() As Boolean
        Get
            Return myAllowSave
        End Get
        Set(ByVal Value As Boolean)
            myAllowSave = Value
        End Set
    End Property

    Public Property AllowOpen() As Boolean
        Get
            Return myAllowOpen
        End Get
        Set(ByVal Value As Boolean)
            myAllowOpen = Value
        End Set
    End Property

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Public Property ColCaps() As String()
        Get
        End Get
        Set(ByVal Value As String())
            'set the column caps
            myCaps = Value
        End Set
    End Property

    Public Property GridData() As String(,)
        Get
            ' Reading first pulls the current grid contents into myData, so the result reflects
            ' the user's edits, not just the array last assigned.
            UpdateObject()
            Return myData
        End Get
        Set(ByVal Value As String(,))

            ' The caller's array is kept by reference, not copied. While rows can be neither added
            ' nor removed, reading GridData or pressing OK writes the edits straight into that
            ' same array.
            myData = Value
            ' InitializeGrid must run first, because UpdateDisplay relies on myNRow, myNCol and
            ' the grid columns it creates. myData must reach at least row myNRow and column
            ' myNCol, counted from 1.
            UpdateDisplay()

        End Set
    End Property

#End Region

    Public Sub SetColumnCaps(ByVal ParamArray inVal() As String)
        'Purpose:   sets the column captions
        'Inputs:    inVal()   an array of column ttile captions corresponding to
        '                       the captions for columns 0 to n
        'Outputs:   sets the column captions
        Dim inMaxIndex As Integer = inVal.GetUpperBound(0)
        ' Captions are stored from index 1 with slot 0 unused, so the upper bound equals the
        ' caption count. UpdateDisplay relies on this.
        ReDim myCaps(inMaxIndex + 1)
        Dim i As Integer
        For i = 0 To inMaxIndex
            myCaps(i + 1) = inVal(i)
        Next

    End Sub

    Public Sub SetColWidths(ByVal ParamArray inVal() As Integer)
        'Purpose:   sets the column widths
        'Inputs:    inVal()   an array of column widths corresponding to
        '                       the values in columns 0 to n
        'Outputs:   sets the column widths
        Dim inMaxIndex As Integer = inVal.GetUpperBound(0)
        ' Same layout as the captions: three widths give an upper bound of 3 with slot 0 unused,
        ' and UpdateDisplay compares that bound against the column count.
        ReDim myColWids(inMaxIndex + 1)
        Dim i As Integer
        For i = 0 To inMaxIndex
            myColWids(i + 1) = inVal(i)
        Next

    End Sub

    Public Function InitializeGrid(ByVal inRows As Integer, ByVal inCols As Integer) As Boolean
        'Purpose:   sets up the basic grid
        'Inputs:    inNRows         the initial number of rows
        '           inNCols         the number of columns to display
        '           myCaps()        column captions
        '           myColWids()     column widths

        '   initialize the style of the grid
        Me.flxMain.InitializeStyle(CSINAControls.CSIGridEditorStyles.Standard)
        Me.myNCol = inCols
        myNRow = inRows

        With Me.flxMain
            .RowCount = Me.myNRow + 1
            .ColumnCount = Me.myNCol
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '   Set the footer column data
            .Columns(0).Width = 50

            '   Set row heights
            .Rows(0).Height = 24
            ' The Allow settings are read only here, so they must be set before InitializeGrid.
            ' Changing them later does not reach the grid, though AllowAddRows and AllowRemoveRows
            ' still choose the branch taken in UpdateObject.
            .ReadOnly = Not Me.myAllowEdit
            .AllowUserToAddRows = Me.myAllowAdd
            .AllowUserToDeleteRows = Me.myAllowRemove
            .AllowUserToOrderColumns = False
            .ExtendLastColumn = True


        End With

    End Function

    Public Function UpdateDisplay() As FunctionResponse
        'Purpose:   updates the grid with the current information from the
        '           grid
        'Inputs:    myData(,)       the current values in the grid
        '           myNCol          number of columns to display
        '           myColWids       the column widths
        '           myCaps()        the column captions

        'declare local variables
        Dim i As Integer, j As Integer

        'set column widths and column captions
        If Me.myColWids.GetUpperBound(0) = Me.myNCol Then
            ' Widths are applied only when exactly myNCol were given through SetColWidths.
            ' Otherwise the grid keeps its own widths. Example: SetColWidths(80, 120) gives
            ' myColWids an upper bound of 2, which matches a two-column grid.
            For i = 1 To myNCol
                Me.flxMain.Columns(i - 1).Width = myColWids(i)
                Me.flxMain.Columns(i - 1).Name = "Col" & i.ToString
            Next
        End If
        For i = 1 To myNCol
            ' Captions are not checked the way widths are, so SetColumnCaps must have been given
            ' at least as many captions as there are columns.
            Me.flxMain.Columns(i - 1).HeaderText = Me.myCaps(i)
            Me.flxMain.Columns(i - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Next

        'fill the grid
        For i = 1 To myNRow
            ' Row headers number the data rows from 1, matching myData's row index, so grid row
            ' i-1 holds data row i.
            Me.flxMain.Rows(i - 1).HeaderCell.Value = i.ToString
            For j = 1 To myNCol
                Me.flxMain.ItemVal(i - 1, j - 1) = myData(i, j)
            Next
        Next

    End Function

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        'Purpose:   this will save the current table
        Dim i As Integer, j As Integer, nrow As Integer, ncol As Integer
        Dim myMsg As String, myFname As String, mypath As String
        Dim myFree As Integer

        ' Export works only when a model file name is set; otherwise this menu item does nothing.
        ' The suggested name Table1.csv is placed in that file's folder.
        If myModelFile <> "" Then
            'get the default file name
            mypath = System.IO.Path.GetDirectoryName(myModelFile)
            myFname = mypath & "\Table1.csv"
            'get the file name
            With Me.SaveFileDialog1
                .Title = " Export Table "
                .FileName = myFname
                .DefaultExt = ".csv"
                .InitialDirectory = cApp.AppPath
                .Filter = "Comma Seperated Values (*.csv)|*.csv|All files (*.*)|*.*"
                .FilterIndex = 0

                If .ShowDialog() = DialogResult.OK Then
                    If .FileName <> "" Then
                        myFname = .FileName
                        'save the table
                        Try
                            myFree = FreeFile()
                            FileOpen(myFree, myFname, OpenMode.Output)
                            ' The file is written from myData, not from the grid, so it holds the
                            ' values as last loaded or read back. Row 0 and column 0 are skipped.
                            nrow = myData.GetUpperBound(0)
                            ncol = myData.GetUpperBound(1)
                            For i = 1 To nrow
                                'print to the file
                                myMsg = ""
                                For j = 1 To ncol
                                    myMsg = myMsg & CsvField(myData(i, j))
                                    If j < ncol Then
                                        myMsg = myMsg & ","
                                    End If
                                Next
                                PrintLine(myFree, myMsg)
                            Next
                            FileClose(myFree)
                        Catch ex As Exception
                            FileClose(myFree)
                            MessageBox.Show("Table could Not be saved.", "SAFE", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End Try
                    End If
                End If
            End With
        End If

    End Sub

    'quotes a value for the csv file when it holds a comma or quote character
    Private Function CsvField(ByVal inVal As String) As String
        If inVal IsNot Nothing AndAlso (inVal.IndexOf(","c) >= 0 OrElse inVal.IndexOf(""""c) >= 0) Then
            Return """" & inVal.Replace("""", """""") & """"
        End If
        Return inVal
    End Function

    '******************************************************************
    'This subroutine tells the form that the operation in canelled and hides
    '   the form for later unloading
    '   Updates:    12-2002     created
    '******************************************************************************
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        'Purpose:   this tells the form that the operation is in cancelled and hides
        '           the form for later unloading
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Public Function UpdateObject() As FunctionResponse
        'Purpose:   updates the shared array with info from the grid
        'Inputs:    myData(,)       the internal copy of the data
        '           myNCol          the number of columns
        '           myNRow          the number of rows in the array
        'Outputs:   myData(,)       the current solution
        'local variables
        Dim i As Integer, j As Integer

        '   load current data to myData array
        If Not myAllowAdd And Not myAllowRemove Then
            For i = 1 To Me.myNRow
                For j = 1 To Me.myNCol
                    myData(i, j) = flxMain.ItemVal(i - 1, j - 1)
                Next
            Next
        Else
            ' The grid holds one row more than the data, as set up in InitializeGrid, so the last
            ' grid row is never copied back.
            myNRow = flxMain.Rows.Count - 1
            ' ReDim without Preserve drops the old values. Every cell is refilled below, and row 0
            ' and column 0 stay empty as in the rest of the class.
            ReDim myData(myNRow, myNCol)
            For i = 1 To Me.myNRow
                For j = 1 To Me.myNCol
                    myData(i, j) = flxMain.ItemVal(i - 1, j - 1)
                Next
            Next
        End If

    End Function

    '******************************************************************
    'This subroutine tells the form that the operation is successful and hides
    '   the form for later unloading
    '   Updates:    12-2002     created

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Purpose:   this tells the form that the operation is successful and hides
        '           the form for later unloading

        '   load the data array with the current grid info
        UpdateObject()
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    '******************************************************************
    'This subroutine tells the form that the operation in canelled and hides
    '   the form for later unloading
    '   Updates:    12-2002     created

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Purpose:   this tells the form that the operation is in cancelled and hides
        '           the form for later unloading
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

#End Region

End Class 'end the object
