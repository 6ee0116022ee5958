''' <summary>
''' A line graphic entity that keeps the grid line passed to its constructor; the parameterless
''' constructor leaves that grid line at its default value.
''' </summary>
Public Class cGRGridLine
	Inherits cGrEntLine
	Private myGL As sGridLine2D
	Public Sub New()
		MyBase.new()
	End Sub
    Public Sub New(ByVal inGL As sGridLine2D)
        myGL = inGL
    End Sub
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    End Function
End Class
