Public Structure sGMBounds
    '****************************************************************************
    'sGMBounds
    '
    'History:
    '   09/10/01: INITIAL
    '
    'Description:Holds Model, Proj, Device Extents for 3d model
    '****************************************************************************
    Public Model As sBounds3D
    Public Proj As sBounds2D
    Public Device As sBounds2D

    ''' <summary>
    ''' Only the model widths are refreshed. Proj and Device are left as they are.
    ''' </summary>
    Public Sub ComputeSize()
        Model.ComputeSize()
    End Sub

End Structure
