Option Compare Text

''' <summary>
''' List of 2-D views, indexed from 0. Detailing hands its views out in it, and a report page or
''' drawing keeps its views in it (the page's GrObjects are this same list).
''' </summary>
Public Class cGrViews2D
    Inherits cGraphicObjects

    Public Sub New()
        MyBase.New()
        ClassCode = "GrViews2D"
        ClassName = "GrViews2D"
        XMLTag = "GrViews2D"
    End Sub

    Public Overloads Function Add(ByVal inView As cGrView2D, Optional ByVal inKey As String = "") As cGrView2D
        Call MyBase.Add(inView, inKey)
        Return inView
    End Function

    ''' <summary>
    ''' Adds an empty view with the given ID and caption.
    ''' </summary>
    Public Overloads Function AddNew(ByVal inIDName As String, ByVal inCaption As String) As cGrView2D
        Dim tView As New cGrView2D
        tView.IDName = inIDName
        tView.Caption = inCaption
        Return Me.Add(tView, inIDName)
    End Function

    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cGrView2D
        Get
            Return DirectCast(List.Item(Index), cGrView2D)
        End Get
    End Property

End Class
