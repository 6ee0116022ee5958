''' <summary>
''' Stores bar shapes in a 1-based growable array with slot 0 unused, so Count is the upper bound
''' and 0 when empty. Add appends one shape, or every shape of another list after the current last,
''' using ReDim Preserve. The indexer returns a default shape, and ignores writes, for indices above
''' Count or below 0.
''' </summary>
Public Structure sRebarShapes
    Public Items() As sRebarShape
#Region "Class Methods"
    Public Function Count() As Integer
        If Not Items Is Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    '----------------------------------------
    Default Public Property Item(ByVal Index As Integer) As sRebarShape
        Get
            If Index < 0 Or Index > Count() Then
                Dim dummy As sRebarShape
                Return dummy
            End If
            Return Items(Index)
        End Get
        Set(ByVal value As sRebarShape)
            If Index < 0 Or Index > Count() Then
                Exit Property
            End If
            Items(Index) = value
        End Set
    End Property
    '----------------------------------------
    Public Sub Add(ByVal inObj As sRebarShape)
        Dim n As Integer = Count()
        n += 1  'the new reinforcing shape is n
        ReDim Preserve Items(n)
        Items(n) = inObj
    End Sub
    '----------------------------------------
    Public Sub Add(ByVal inObjs As sRebarShapes)
        Dim i As Integer
        Dim cnt As Integer = inObjs.Count()
        Dim n As Integer = Count()
        ReDim Preserve Items(n + cnt)
        For i = 1 To cnt
            Items(n + i) = inObjs(i)
        Next
    End Sub
#End Region
End Structure
