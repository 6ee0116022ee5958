''' <summary>
''' An entity that carries a pattern of points along its path (see sPointPatternPolyline).
''' </summary>
Public Interface IPointPattern
    Property PointPattern() As sPointPatternPolyline
    Property DrawProperties() As sDrawProperties
    Property Alive() As Boolean
    Function InsertPoint(ByVal inPt As sPoint2D) As Boolean
    Function RemovePoint(ByVal inPt As sPoint2D) As Boolean
End Interface
