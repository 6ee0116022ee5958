' Holds table entities in list order and reaches them by zero-based position. The AddNew overloads
' build a table with a border, both grids and all four border sides shown and all-caps off, then
' add it; one of them also sets header lines. Draw2D draws only the tables flagged Alive, in list
' order.
Option Compare Text

Public Class cGrEntTables
    Inherits cBaseCollection

    '********************************************* New
    Public Sub New()
        MyBase.New()
    End Sub
    '********************************************* Add 
    Public Overloads Function Add(ByVal inObj As cGrEntTable, Optional ByVal inKey As String = "") As cGrEntTable
        If inKey = "" Then inKey = inObj.IDName
        MyBase.List.Add(inObj)
        ' A table with no name is named by its position after the add, so the first unnamed table
        ' put into an empty collection becomes "1".
        If inObj.IDName = "" Then inObj.IDName = List.Count
        Add = inObj

    End Function

    Public Overloads Function AddNew(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, ByVal inRows As Integer, ByVal inCols As Integer) As cGrEntTable
        ' Add new table object to collection (no properites set)
        Dim NewTable As cGrEntTable

        ' Add in default boolean values
        NewTable = New cGrEntTable(inX0, inY0, inW, inH, inRows, inCols, True, True, True, "1111", False)

        ' Add to collection
        Call Me.Add(NewTable)
        AddNew = NewTable

    End Function

    '***************************************** AddNew (Overloaded)
    Public Overloads Function AddNew(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, ByVal inRows As Integer, ByVal inCols As Integer, ByVal inHeadLines As Integer) As cGrEntTable
        ' Add new table object to collection (no properites set)
        Dim NewTable As cGrEntTable

        ' Add in default boolean values
        NewTable = New cGrEntTable(inX0, inY0, inW, inH, inRows, inCols, True, True, True, "1111", False)

        ' Set header lines
        NewTable.HeaderLines = inHeadLines

        ' Add to collection
        Call Me.Add(NewTable)
        AddNew = NewTable

    End Function

    '******************************************** Remove
    Public Sub Remove(ByVal Index As Integer)
        ' An index outside 0 to Count - 1 is ignored without raising an error.
        If Index > Me.Count - 1 Or Index < 0 Then

        Else
            MyBase.List.RemoveAt(Index)
        End If
    End Sub


    Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As cGrEntTable
        Get
            ' DirectCast throws if the stored item is not a cGrEntTable.
            Item = DirectCast(MyBase.List.Item(Index), cGrEntTable)
        End Get
    End Property

    '******************************************** Draw2D
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim CtrTable As Integer

        For CtrTable = 0 To Count - 1
            ' Tables not marked Alive are skipped; the rest are drawn in list order, so later
            ' tables are drawn over earlier ones.
            If Me(CtrTable).Alive = True Then Call Me(CtrTable).Draw2D(inPaper, inViewer)
        Next
    End Function


End Class
