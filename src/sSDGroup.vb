Option Compare Text

''' <summary>
''' A named group of objects in a slab model. GroupID matches the GroupID of the slabs, waffles
''' and openings that belong to it, and GroupFor says what the group is detailed as (slab, mat or
''' footing).
''' </summary>
Public Structure sSDGroup
    Public GroupID As Integer
    Public Name As String
    Public GroupFor As MemberTypes
End Structure
