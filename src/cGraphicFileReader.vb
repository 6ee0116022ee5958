' Base for readers that load a model file and expose its layers, geometry, view, entity names and
' view options; each method here returns its type's default unless a subclass overrides it.
Option Compare Text

Public Class cGraphicFileReader : Inherits cBaseObject
    Protected myFileNo As Integer
    Protected myFileName As String
    Public Overridable Function ReadNativeModel(ByVal inFileName As String) As FunctionResponse
    End Function
    Public Overridable Function GetLayerNames() As String()
    End Function
    Public Overridable Function GetGeometricMode() As cGeometricModel
    End Function
    Public Overridable Function GetView2D() As cGrView2D
    End Function
    Public Overridable Function GetEntityNames() As String()
    End Function

    Public Overridable Function GetViewOptionsFromLayers() As sViewOptions
    End Function

End Class
