''' <summary>
''' iXMLRoutines under the name its rebar-extent implementers use.
''' </summary>
Public Interface IXMLRead
    Inherits iXMLRoutines
End Interface
