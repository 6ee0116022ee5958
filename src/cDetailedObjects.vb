' An ordered list of detailed objects with typed access by index and one-based caption arrays.
Option Compare Text
Public Class cDetailedObjects
    Inherits cBaseCollection
	Default Public ReadOnly Property Item(ByVal Index As Integer) As cDetailedObject
		Get
			Item = List.Item(Index)
		End Get
	End Property
	Public ReadOnly Property Captions() As String()
		Get
            Dim I As Integer, CNt As Integer = Count()
            ' Sized Count+1 and filled from index 1, leaving slot 0 as Nothing; for example, three
            ' objects fill slots 1 to 3.
            Dim strArr(CNt) As String
            For I = 0 To CNt - 1
                strArr(I + 1) = Item(I).Caption
            Next I
            Return strArr
        End Get
	End Property

    ''' <summary>
    ''' Lists only objects that are both master and detailed, from index 1. The array is then cut
    ''' back to the last slot filled, so with no such objects it has just slot 0.
    ''' </summary>
    Public ReadOnly Property Captions(ByVal inIsDetailed As Boolean) As String()
        Get
            Dim I As Integer, J As Integer, K As Integer = Count()
            Dim strArr(K) As String
            J = 0
            For I = 0 To K - 1
                With Item(I)
                    If .IsMaster = True And .IsDetailed = True Then
                        J = J + 1
                        strArr(J) = .Caption
                    End If
                End With
            Next I
            ReDim Preserve strArr(J)
            Return strArr
        End Get
    End Property

    Public Function Add(ByVal inObj As cDetailedObject, Optional ByVal inKey As String = "") As cDetailedObject
		List.Add(inObj)
		Add = inObj
	End Function
	''' <summary>
	''' An out-of-range index is ignored rather than raising an error.
	''' </summary>
	Public Sub Remove(ByVal Index As Integer)
		If Index > Count() - 1 Or Index < 0 Then Exit Sub
		List.RemoveAt(Index)
    End Sub
End Class
