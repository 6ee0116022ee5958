' Stands in for the maker's control library CSINAControls (its image combo box and grid editors),
' which can't be had. Only the members the program calls are here: ZENLELIXComboBox is a ComboBox
' that draws each item with the image of the same index from its ImageList; ZENLELIXGridEditor and
' CSIGridEditor are DataGridViews addressed by (row, column) like a flex grid, with a drop-down
' list for the cell being edited (ComboList) and a PropertyChanged event after a user edit.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace CSINAControls

    Public Enum CSIGridEditorStyles
        Standard = 0
    End Enum

    ''' <summary>
    ''' Raised by ZENLELIXGridEditor.PropertyChanged: PropName is the caption in the cell left of
    ''' the edited one, OldValue and NewValue the cell value before and after the edit.
    ''' </summary>
    Public Class PropEventArgs
        Inherits EventArgs
        Private myName As String
        Private myOld, myNew As Object

        Public Sub New(ByVal inPropName As String, ByVal inOldValue As Object, ByVal inNewValue As Object)
            myName = inPropName
            myOld = inOldValue
            myNew = inNewValue
        End Sub
        Public ReadOnly Property PropName() As String
            Get
                Return myName
            End Get
        End Property
        Public ReadOnly Property OldValue() As Object
            Get
                Return myOld
            End Get
        End Property
        Public ReadOnly Property NewValue() As Object
            Get
                Return myNew
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A combo box that draws image i of ImageList before the text of item i.
    ''' </summary>
    Public Class ZENLELIXComboBox
        Inherits ComboBox
        Private myImages As ImageList

        Public Sub New()
            MyBase.New()
            Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            ' A list to pick from, its box drawn by OnDrawItem: Mono shows an editable box's text in
            ' a text box only the font's height tall, which cuts the bottom off the letters.
            Me.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub
        Public Sub New(ByVal inContainer As IContainer)
            Me.New()
            inContainer.Add(Me)
        End Sub

        Public Property ImageList() As ImageList
            Get
                Return myImages
            End Get
            Set(ByVal value As ImageList)
                myImages = value
                If myImages IsNot Nothing AndAlso myImages.ImageSize.Height > Me.ItemHeight Then
                    Me.ItemHeight = myImages.ImageSize.Height
                End If
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Me.Items.Count Then
                Dim myX As Integer = e.Bounds.Left + 1
                If myImages IsNot Nothing AndAlso e.Index < myImages.Images.Count Then
                    myImages.Draw(e.Graphics, myX, e.Bounds.Top + (e.Bounds.Height - myImages.ImageSize.Height) \ 2, e.Index)
                    myX += myImages.ImageSize.Width + 2
                End If
                Dim myRect As New Rectangle(myX, e.Bounds.Top, e.Bounds.Right - myX, e.Bounds.Height)
                TextRenderer.DrawText(e.Graphics, Me.GetItemText(Me.Items(e.Index)), e.Font, myRect, e.ForeColor, _
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>
    ''' A DataGridView addressed as ItemVal(row, column). Setting a cell beyond the grid adds the
    ''' rows and columns it needs. Row and Col are the current cell. While ComboList holds
    ''' "a|b|c", editing a cell shows those choices in a drop-down list instead of a text box.
    ''' </summary>
    Public Class ZENLELIXGridEditor
        Inherits DataGridView
        Private myRow, myCol As Integer
        Private myComboList As String
        Private myExtendLast As Boolean
        Private myOldValue As Object
        Private WithEvents myDropList As ComboBox
        Private myDropRow, myDropCol As Integer

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropEventArgs)

        Public Sub New()
            MyBase.New()
            Me.AllowUserToAddRows = False
            Me.AllowUserToDeleteRows = False
        End Sub

        Public Property ItemVal(ByVal inRow As Integer, ByVal inCol As Integer) As Object
            Get
                Return Me.Rows(inRow).Cells(inCol).Value
            End Get
            Set(ByVal value As Object)
                If inCol >= Me.ColumnCount Then Me.ColumnCount = inCol + 1
                If inRow >= Me.RowCount Then Me.RowCount = inRow + 1
                Me.Rows(inRow).Cells(inCol).Value = value
            End Set
        End Property

        Public Property Row() As Integer
            Get
                Return myRow
            End Get
            Set(ByVal value As Integer)
                myRow = value
                MoveToCurrent()
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return myCol
            End Get
            Set(ByVal value As Integer)
                myCol = value
                MoveToCurrent()
            End Set
        End Property

        Public Property ComboList() As String
            Get
                Return myComboList
            End Get
            Set(ByVal value As String)
                myComboList = value
            End Set
        End Property

        ''' <summary>
        ''' When True the last column fills the width the other columns leave.
        ''' </summary>
        Public Property ExtendLastColumn() As Boolean
            Get
                Return myExtendLast
            End Get
            Set(ByVal value As Boolean)
                myExtendLast = value
                SetLastColumnFill()
            End Set
        End Property

        Private Sub MoveToCurrent()
            If myRow >= 0 AndAlso myRow < Me.RowCount AndAlso myCol >= 0 AndAlso myCol < Me.ColumnCount Then
                Me.CurrentCell = Me.Rows(myRow).Cells(myCol)
            End If
        End Sub

        Private Sub SetLastColumnFill()
            Dim i As Integer
            For i = 0 To Me.ColumnCount - 1
                If myExtendLast AndAlso i = Me.ColumnCount - 1 Then
                    Me.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ElseIf Me.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then
                    Me.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                End If
            Next
        End Sub

        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnAdded(e)
            If myExtendLast Then SetLastColumnFill()
        End Sub

        ' Row and Col follow the cell being entered before the handlers run, so a RowEnter
        ' handler reads the row being entered.
        Protected Overrides Sub OnRowEnter(ByVal e As DataGridViewCellEventArgs)
            myRow = e.RowIndex
            myCol = e.ColumnIndex
            MyBase.OnRowEnter(e)
        End Sub

        Protected Overrides Sub OnCellEnter(ByVal e As DataGridViewCellEventArgs)
            myRow = e.RowIndex
            myCol = e.ColumnIndex
            MyBase.OnCellEnter(e)
        End Sub

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            myOldValue = Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            ' The handlers may set ComboList for this cell.
            MyBase.OnCellBeginEdit(e)
            If Not e.Cancel AndAlso Not String.IsNullOrEmpty(myComboList) Then
                e.Cancel = True
                ShowDropList(e.RowIndex, e.ColumnIndex)
            End If
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            Dim myNew As Object = Me.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Dim myName As Object = Me.Rows(e.RowIndex).Cells(Math.Max(e.ColumnIndex - 1, 0)).Value
            Dim myOld As Object = myOldValue
            MyBase.OnCellEndEdit(e)
            If Not Object.Equals(myOld, myNew) Then
                RaiseEvent PropertyChanged(Me, New PropEventArgs(CStr(myName), myOld, myNew))
            End If
        End Sub

        Private Sub ShowDropList(ByVal inRow As Integer, ByVal inCol As Integer)
            If myDropList Is Nothing Then
                myDropList = New ComboBox
                myDropList.DropDownStyle = ComboBoxStyle.DropDownList
                myDropList.Visible = False
                Me.Controls.Add(myDropList)
            End If
            myDropRow = inRow
            myDropCol = inCol
            myDropList.Items.Clear()
            myDropList.Items.AddRange(myComboList.Split("|"c))
            myDropList.SelectedIndex = myDropList.Items.IndexOf(CStr(Me.Rows(inRow).Cells(inCol).Value))
            myDropList.Bounds = Me.GetCellDisplayRectangle(inCol, inRow, False)
            myDropList.Visible = True
            myDropList.Focus()
            myDropList.DroppedDown = True
        End Sub

        ' A pick from the list, or leaving it, writes the choice to the cell and ends the edit.
        Private Sub myDropList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles myDropList.SelectionChangeCommitted
            CloseDropList()
        End Sub

        Private Sub myDropList_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles myDropList.Leave
            CloseDropList()
        End Sub

        Private Sub CloseDropList()
            If Not myDropList.Visible Then Exit Sub
            myDropList.Visible = False
            If myDropList.SelectedIndex >= 0 Then
                Me.Rows(myDropRow).Cells(myDropCol).Value = myDropList.SelectedItem
            End If
            OnCellEndEdit(New DataGridViewCellEventArgs(myDropCol, myDropRow))
            Me.Focus()
        End Sub
    End Class

    ''' <summary>
    ''' The table editor's grid: a ZENLELIXGridEditor with a preset look.
    ''' </summary>
    Public Class CSIGridEditor
        Inherits ZENLELIXGridEditor

        Public Sub InitializeStyle(ByVal inStyle As CSIGridEditorStyles)
            Select Case inStyle
                Case CSIGridEditorStyles.Standard
                    Me.SelectionMode = DataGridViewSelectionMode.CellSelect
                    Me.MultiSelect = False
                    Me.AllowUserToResizeRows = False
                    Me.ColumnHeadersVisible = True
                    Me.RowHeadersVisible = True
                    Me.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            End Select
        End Sub
    End Class

End Namespace
