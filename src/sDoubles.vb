''' <summary>
''' A list of values, 1-based (Values(0) is not used).
''' </summary>
Public Structure sDoubles

    Public Values() As Double

End Structure
