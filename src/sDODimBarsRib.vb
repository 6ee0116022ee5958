''' <summary>
''' Callout and dimension offsets for bars drawn in a rib section (only the type is used).
''' </summary>
Public Structure sDODimBarsRib
    Public CallLen As Double
End Structure
