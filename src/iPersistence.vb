''' <summary>
''' Reads and writes itself as a node of a cXMLFile. iXMLFileIO, iXMLRoutines and IXMLRead are the
''' same members under other names (they inherit this one).
''' </summary>
Public Interface iPersistence
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
End Interface
