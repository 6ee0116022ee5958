Option Compare Text

''' <summary>
''' Viewer for drawing sheets shown on a PictureBox (the drawing setup and dimension-line dialogs):
''' the GDI+ viewer as it is.
''' </summary>
Public Class cGrViewerDrawing
    Inherits cGraphicViewerGDI

    Public Sub New(ByVal inPic As PictureBox)
        MyBase.New(inPic)
    End Sub

End Class
