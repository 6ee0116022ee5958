''' <summary>
''' Reinforcement provided at one point of a slab: areas per unit width of the top and bottom layers
''' (1 = strip layer A, 2 = strip layer B), the plan angle of each layer's bars in degrees, and each
''' layer's cover. Found is False when no strip of the slab covers the point. IDNo is the caller's
''' index of the point.
''' </summary>
Public Structure sSlabProvidedReinf
    Public IDNo As Integer
    Public Found As Boolean
    Public T1 As Double
    Public T2 As Double
    Public B1 As Double
    Public B2 As Double
    Public T1ang As Double
    Public T2ang As Double
    Public B1ang As Double
    Public B2ang As Double
    Public T1Cover As Double
    Public T2Cover As Double
    Public B1Cover As Double
    Public B2Cover As Double
End Structure
