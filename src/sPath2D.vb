''' <summary>
''' The points a mouse has clicked or dragged through, 1-based (Points(0) is not used).
''' </summary>
Public Structure sPath2D

    Public Points() As sPoint2D

    Default Public ReadOnly Property Point(ByVal Index As Integer) As sPoint2D
        Get
            Return Points(Index)
        End Get
    End Property

    Public Function Count() As Integer
        If Points Is Nothing Then Return 0
        Return Points.GetUpperBound(0)
    End Function

    Public Sub Clear()
        ReDim Points(0)
    End Sub

    Public Sub AddNew(ByVal inX As Double, ByVal inY As Double)
        Dim n As Integer = Count() + 1
        ReDim Preserve Points(n)
        Points(n) = New sPoint2D(inX, inY)
    End Sub

End Structure
