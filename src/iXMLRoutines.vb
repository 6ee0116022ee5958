''' <summary>
''' iPersistence with the tag of the node written.
''' </summary>
Public Interface iXMLRoutines
    Inherits iPersistence
    Property XMLTag() As String
End Interface
