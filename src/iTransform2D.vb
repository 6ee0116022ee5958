''' <summary>
''' Moves, turns, scales and mirrors a group of 2-D items in its plane.
''' </summary>
Public Interface iTransform2D
    Sub Move(ByVal inDx As Double, ByVal inDy As Double)
    Sub Rotate(ByVal inAngle As Double)
    Sub Rotate(ByVal inCx As Double, ByVal inCy As Double)
    Sub Scale(ByVal inDx As Double, ByVal inDy As Double)
    Sub MirrorAboutX()
    Sub MirrorAboutY()
    Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean)
    Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean)
End Interface
