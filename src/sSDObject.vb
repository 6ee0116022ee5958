Option Compare Text

''' <summary>
''' Identity shared by the objects of a slab model: model ID, name, caption and group.
''' </summary>
Public Structure sSDObject
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public GroupID As Integer
End Structure
