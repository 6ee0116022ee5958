''' <summary>
''' Reads and writes itself through the graphic file reader and writer.
''' </summary>
Public Interface iFileIO
    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse
    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse
End Interface
