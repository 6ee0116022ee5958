Option Compare Text

''' <summary>
''' Extent callout: a text pointer drawn like a dimension over the extent of a bar group (the
''' callout's own type draws the ends). It edits and moves as the extent with dots does.
''' </summary>
Public Class cGrEntCOExtents
    Inherits cGrEntCOExtentWithDots

    Public Sub New(ByVal inCO As sCallOut2D, ByVal inEditText As Boolean, ByVal inMoveText As Boolean, ByVal inEditMark As Boolean)
        MyBase.New(inCO, inEditText, inMoveText, inEditMark)
        Me.ClassName = "GrEntCOExtents"
        Me.XMLTag = "GrEntCOExtents"
    End Sub

End Class
