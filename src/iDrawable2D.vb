''' <summary>
''' Anything that draws itself on a GDI+ surface through a viewer's transforms.
''' </summary>
Public Interface iDrawable2D
    Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
End Interface
