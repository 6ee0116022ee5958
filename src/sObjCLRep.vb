''' <summary>
''' The centre-line form of a geometric object: its reference points (1-based) and path.
''' </summary>
Public Structure sObjCLRep

    Public RefPoints() As sGMPoint
    Public CLPath As sGMCLPath

End Structure
