''' <summary>
''' Callout and dimension offsets for bars drawn in a rib section: the callout leader length and
''' its vertical depth, the second leader length, and the depth of the dimension line.
''' </summary>
Public Structure sDODimBarsRib
    Public CallLen As Double
    Public CallVertDepth As Double
    Public Call2Len As Double
    Public DimVDepth As Double
End Structure
