''' <summary>
''' Detailing tolerances for RC walls, in model units (inches). Panels thinner than MinTForRebar, or
''' shorter or lower than MinLForRebar, get no views and no bars; plan dimensions of MinLForDim or
''' less are left out.
''' </summary>
Public Structure sDetTolWalls
    Public MinLForRebar As Double
    Public MinTForRebar As Double
    Public MinLForDim As Double
End Structure
