Option Compare Text

''' <summary>
''' Identity shared by the objects of a slab model (only the type is used).
''' </summary>
Public Structure sSDObject
    Public IDName As String
End Structure
