Option Compare Text

''' <summary>
''' List of picture entities, indexed from 0.
''' </summary>
Public Class cGrEntImages
    Inherits cGraphicEntities

    Public Overloads Function Add(ByVal inImage As cGrEntImage, Optional ByVal inKey As String = "") As cGrEntImage
        ' Returns the entity passed in so the caller can keep using it; the key is optional.
        Call MyBase.Add(inImage, inKey)
        Return inImage
    End Function

    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cGrEntImage
        Get
            ' Throws an InvalidCastException if the entry at Index is not a picture entity.
            Return DirectCast(Me.List(Index), cGrEntImage)
        End Get
    End Property

End Class
