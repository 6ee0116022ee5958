Option Compare Text
''' <summary>
''' Detailing object for a steel frame in elevation. It holds the frame of the source model; the
''' frames sub-model draws it.
''' </summary>
Public Class cDetObjFrame
    Inherits cDetailedObject
    Private mySDObj As sEDFrame

    Public Sub New()
        MyBase.New()
        XMLTag = "DetObjFrame"
        ClassName = "DetObjFrame"
    End Sub
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.New()
        XMLTag = "DetObjFrame"
        ClassName = "DetObjFrame"
        IDName = inIDName
        MemberType = inType
    End Sub

    Public Property SDFrameObject() As sEDFrame
        Get
            Return mySDObj
        End Get
        Set(ByVal Value As sEDFrame)
            mySDObj = Value
        End Set
    End Property
End Class
