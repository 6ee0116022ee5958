''' <summary>
''' A distance, in model units.
''' </summary>
Public Structure sDistance

    Public Value As Double

End Structure
