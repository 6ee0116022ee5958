''' <summary>
''' Detailing tolerances for slabs and mats, in model units (inches, square inches); the slab
''' detail objects take them from cAppDet.PrefMain.Tol.Slabs.
''' </summary>
Public Structure sDetTolSlabs
    ''' <summary>
    ''' Supports closer than this along a strip are one support, and peaks of the required steel
    ''' profile within it of a support belong to that support.
    ''' </summary>
    Public SuppDistTol As Double
    Public Rebars As sDetTolSlabRebars
End Structure

''' <summary>
''' Rebar tolerances for slab strips: required areas within AstValTol are equal, and bars of
''' MinBarLength or less are not placed.
''' </summary>
Public Structure sDetTolSlabRebars
    Public AstValTol As Double
    Public MinBarLength As Double
End Structure
