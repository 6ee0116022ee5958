''' <summary>
''' A 2-D drawing item held in value form (lines, points, arcs, symbols, grid systems, views,
''' text boxes, callouts, dimension lines, tables): drawable, transformable, clippable, comparable
''' and stored through XML and drawing files (the members of iFileIO and iXMLFileIO).
''' </summary>
Public Interface iGraphicEntity2D
    Inherits IComparable, iFileIO, iXMLFileIO

    Property ArrowStart() As sArrowHead
    Property ArrowEnd() As sArrowHead
    Property DrawProperties() As sDrawProperties
    Property TextProperties() As sTextProperties
    Property IsAlive() As Boolean
    Property Edited() As Boolean
    Property Tag() As String
    Property DisplayTag() As String
    Function EntityType() As String
    Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    Function GetBounds() As sBounds2D
    Sub UpdateBounds(ByRef inBound As sBounds2D)
    Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
    Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean
    Sub Move(ByVal inDx As Double, ByVal inDy As Double)
    Sub Rotate(ByVal inAngle As Double)
    Sub Rotate(ByVal inCX As Double, ByVal inCY As Double)
    Sub Scale(ByVal inDx As Double, ByVal inDy As Double)
    Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean)
    Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes)
    Sub FlipAboutLine(ByVal inLine As sLine2D)
    Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double)
    Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes)
    Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes)
    Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes)
End Interface
