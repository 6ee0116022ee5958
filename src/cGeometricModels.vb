' Keeps an indexed list of geometric models on top of the shared base collection. Add appends and
' returns the model, giving it an IDName when it has none.
Option Compare Text
Public Class cGeometricModels
    Inherits SelteVo.cBaseCollection

    Public Sub New()
        MyBase.new()

    End Sub

    Public Overloads Function Add(ByVal inObj As cGeometricModel, Optional ByVal inKey As String = "") As cGeometricModel
        If inKey = "" Then inKey = inObj.IDName
        List.Add(inObj)

        If inObj.IDName = "" Then
            ' The name is the list size after adding, so a third model added without an IDName
            ' becomes "3".
            inObj.IDName = CStr(List.Count)
        End If
        Return inObj

    End Function
    Public Overloads Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored rather than raising.
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        List.RemoveAt(Index)

    End Sub

    Default Public Overloads ReadOnly Property Item(ByVal Index As Integer) As cGeometricModel
        Get
            Item = CType(List.Item(Index), cGeometricModel)
        End Get
    End Property

End Class
