''' <summary>
''' The drawing, text and arrow settings of a dimension line, as edited together in the dimension
''' line properties form.
''' </summary>
Public Structure sDimLineProps
    Public DrawProps As sDrawProperties
    Public TextProps As sTextProperties
    Public Arrow1 As sArrowHead
    Public Arrow2 As sArrowHead

    Public Sub New(ByVal inDrawProps As sDrawProperties, ByVal inTextProps As sTextProperties, _
                   ByVal inArrow1 As sArrowHead, ByVal inArrow2 As sArrowHead)
        DrawProps = inDrawProps
        TextProps = inTextProps
        Arrow1 = inArrow1
        Arrow2 = inArrow2
    End Sub
End Structure
