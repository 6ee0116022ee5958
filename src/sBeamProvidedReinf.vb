''' <summary>
''' Top and bottom steel areas a detailed RC beam provides at one point, with their covers. Found
''' is set only when the point lies on the beam's centre line; IDNo is the caller's number of that
''' point.
''' </summary>
Public Structure sBeamProvidedReinf
    Public Found As Boolean
    Public IDNo As Integer
    Public T1 As Double
    Public B1 As Double
    Public T1Cover As Double
    Public B1Cover As Double
End Structure
