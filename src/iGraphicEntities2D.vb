''' <summary>
''' A 1-based collection of iGraphicEntity2D items (lines, polylines, polygons, annotations,
''' curve segments, grid systems, dimension lines, text tables, ...), handled as one group; it is
''' drawn (iDrawable2D) and stored (iPersistence) as a whole.
''' </summary>
Public Interface iGraphicEntities2D
    Inherits iDrawable2D, iPersistence

    ''' <summary>
    ''' The collection is 1-based, so the valid indexes for Item and every Set call below run from 1
    ''' to Count.
    ''' </summary>
    Function Count() As Integer
    Function Item(ByVal Index As Integer) As iGraphicEntity2D
    Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D)
    Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties)
    Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties)
    ''' <summary>
    ''' The two arrow heads line up with the item's ArrowStart and ArrowEnd pair.
    ''' </summary>
    Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead)
    Sub AssignDispTag(ByVal inTag As String)
    Function RemoveDuplicates() As FunctionResponse
    ''' <summary>
    ''' inBound is passed ByRef, so the caller's own sBounds2D is updated and one value can gather
    ''' several groups.
    ''' </summary>
    Sub UpdateBounds(ByRef inBound As sBounds2D)
    Sub Move(ByVal inDx As Double, ByVal inDy As Double)
    Sub Rotate(ByVal inAngle As Double)
    Sub Rotate(ByVal inCX As Double, ByVal inCY As Double)
    Sub Scale(ByVal inDx As Double, ByVal inDy As Double)
    Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean)
    ''' <summary>
    ''' Unlike the single-entity FlipAboutAxis, the group form takes inFlipAsGroup.
    ''' </summary>
    Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean)
    Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean)
    Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double)
    Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes)
    Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes)
    Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes)
    ''' <summary>
    ''' These repeat the iFileIO members, which this interface does not inherit, so groups also use
    ''' drawing files beside iPersistence XML.
    ''' </summary>
    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse
    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse
End Interface
