''' <summary>
''' iPersistence under the name its graphic-entity implementers use.
''' </summary>
Public Interface iXMLFileIO
    Inherits iPersistence
End Interface
