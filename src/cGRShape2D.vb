Option Compare Text

''' <summary>
''' A 2-D shape entity: the base of the cross-section shapes, which build their own outlines from
''' their parameters (GenPolygons in each shape class).
''' </summary>
Public Class cGRShape2D
    Inherits cGraphicEntity

    Public Sub New()
        MyBase.New()
        ClassCode = "Shape2D"
        ClassName = "GrShape2D"
        XMLTag = "Shape2D"
    End Sub

End Class
