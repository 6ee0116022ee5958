''' <summary>
''' A point of a centre-line path (sGMCLPath).
''' </summary>
Public Structure sGMCLPoint

    Public Point As sGMPoint

End Structure
