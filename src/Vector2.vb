''' <summary>
''' Double-precision 2D vector, unlike sVector3, which stores Single. Because it is a structure,
''' calling Normalize on a copy leaves the original unchanged.
''' </summary>
Public Structure Vector2

    Dim X As Double
    Dim Y As Double

    Public Sub New(ByVal inX As Double, ByVal inY As Double)
        Me.X = inX
        Me.Y = inY
    End Sub

    Public Function Length() As Double
        'Computes the length of this vector.
        Return (Math.Sqrt(Math.Pow(X, 2) + Math.Pow(Y, 2)))
    End Function

    ''' <summary>
    ''' Avoids the square root; compare against a squared distance, e.g. LengthSq() &lt; 25 for a
    ''' length under 5.
    ''' </summary>
    Public Function LengthSq() As Double
        'Computes the square of the length of this vector.
        Return (X * X + Y * Y)
    End Function

    Public Shared Function LengthSq(ByVal inV As Vector2) As Double
        'Computes the square of the length of this vector.
        Return (inV.X * inV.X + inV.Y * inV.Y)
    End Function

    Public Shared Function Dot(ByVal inV1 As Vector2, ByVal inV2 As Vector2) As Double
        'Gets the dot product of this vector with another.
        Return (inV1.X * inV2.X + inV1.Y * inV2.Y)
    End Function

    Public Shared Function Subtract(ByVal inV1 As Vector2, ByVal inV2 As Vector2) As Vector2
        Subtract.X = inV1.X - inV2.X
        Subtract.Y = inV1.Y - inV2.Y
    End Function

    Public Shared Function Add(ByVal inV1 As Vector2, ByVal inV2 As Vector2) As Vector2
        Add.X = inV1.X + inV2.X
        Add.Y = inV1.Y + inV2.Y
    End Function

    Public Shared Function Scale(ByVal inV As Vector2, ByVal inFact As Double) As Vector2
        Scale.X = inV.X * inFact
        Scale.Y = inV.Y * inFact
    End Function

    Public Sub Normalize()
        Dim mLength As Double

        'Scales this vector to be of unit length.
        mLength = Length()

        ' A zero vector is left as (0, 0) rather than divided by zero. (3, 4) has length 5 and
        ' becomes (0.6, 0.8).
        If mLength > 0 Then
            X /= mLength
            Y /= mLength
        End If
    End Sub

End Structure
