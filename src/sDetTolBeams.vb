''' <summary>
''' Detailing tolerances for RC beams, in model units (inches, square inches). The beam detailer
''' reads them from cAppDet.PrefMain.Tol.Beams when it generates bars.
''' </summary>
Public Structure sDetTolBeams
    ''' <summary>
    ''' Supports closer than this along the beam are one support; half of it is the margin kept at
    ''' each beam end and the width searched either side of a support for the top peak.
    ''' </summary>
    Public SuppDistTol As Double
    ''' <summary>
    ''' Design points closer than this along the beam are merged.
    ''' </summary>
    Public AstDistTol As Double
    ''' <summary>
    ''' Required areas within this of each other are equal when bar ends are searched.
    ''' </summary>
    Public AstValTol As Double
    ''' <summary>
    ''' Required areas at or below this are taken as zero.
    ''' </summary>
    Public MinAstVal As Double
    ''' <summary>
    ''' Required shear areas per length within this of each other are equal.
    ''' </summary>
    Public AvValTol As Double
    ''' <summary>
    ''' Stirrup diameter allowed for between the cover and the main bars.
    ''' </summary>
    Public AvgStirrupDia As Double
    ''' <summary>
    ''' Step by which stirrup spacings are tightened.
    ''' </summary>
    Public SpacingIncr As Double
    ''' <summary>
    ''' Beams outside these depths and bottom widths get no bars.
    ''' </summary>
    Public MinDepth As Double
    Public MaxDepth As Double
    Public MinWidth As Double
    Public MaxWidth As Double
    ''' <summary>
    ''' Gap kept between beam lines and their texts in the framing plans.
    ''' </summary>
    Public DrawGapFromCol As Double
End Structure
