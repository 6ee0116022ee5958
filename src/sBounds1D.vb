''' <summary>
''' A range of values, the 1-D sibling of sBounds2D. New(0) gives an empty range (Min at the largest
''' Single, Max at the smallest), so the first value taken sets both.
''' </summary>
Public Structure sBounds1D

    Public Min As Double
    Public Max As Double

    Public Sub New(ByVal inDummy As Double)
        Min = System.Single.MaxValue
        Max = System.Single.MinValue
    End Sub

    Public Sub UpdateFromValue(ByVal inVal As Double)
        Min = Math.Min(Min, inVal)
        Max = Math.Max(Max, inVal)
    End Sub

    ''' <summary>
    ''' Widens this range to hold inBound; an empty inBound changes nothing.
    ''' </summary>
    Public Sub Update(ByVal inBound As sBounds1D)
        If inBound.Min > inBound.Max Then Exit Sub
        Min = Math.Min(Min, inBound.Min)
        Max = Math.Max(Max, inBound.Max)
    End Sub

End Structure
