' Keeps cDesignedObject entries in the inherited List: Add renumbers the added object, Remove
' ignores bad indexes, and Item casts back to cDesignedObject.
Option Compare Text

Public Class cDesignedObjects
    Inherits cBaseCollection

    Public Function Add(ByVal inObj As cDesignedObject, Optional ByVal inKey As String = "") As cDesignedObject

        If inKey = "" Then inKey = inObj.IDName
        List.Add(inObj)
        ' IDName becomes the new count, so the first object added gets 1 and the second gets 2.
        inObj.IDName = List.Count

    End Function


    Public Sub Remove(ByVal Index As Integer)
        Dim nCount As Integer

        nCount = Count
        If Index > nCount - 1 Or Index < 0 Then
            Exit Sub
        End If
        List.RemoveAt(Index)
    End Sub


    Default ReadOnly Property Item(ByVal Index As Integer) As cDesignedObject
        Get
            Item = List(Index)
        End Get
    End Property

End Class
