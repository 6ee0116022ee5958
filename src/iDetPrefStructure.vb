''' <summary>
''' A section of the detailing preferences (sDetailingPrefMain and its parts): it refreshes itself
''' from the preference sets, converts its lengths to model units and resets for a detailing
''' standard.
''' </summary>
Public Interface iDetPrefStructure
    Sub UpdateFromDetPrefSets()
    Sub ConvertToModelUnits()
    Sub InitializeForStandards(ByVal inStandards As DetStandards)
End Interface
