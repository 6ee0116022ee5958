''' <summary>
''' The names of what a model point or line is assigned to, 1-based (Items(0) is not used).
''' </summary>
Public Structure sObjectAsignments

    Public Items() As String

End Structure
