Imports Microsoft.DirectX

''' <summary>
''' This is a structure, so assignment and ByVal passing copy it. The X, Y and Z setters and
''' Normalize change only the copy they are called on; calling them on a value returned by a
''' property or function leaves the source unchanged.
''' </summary>
Public Structure sVector3


    Public DxV3 As Vector3


    Public Sub New(ByVal inV3 As Vector3)
        DxV3 = inV3
    End Sub

    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double)
        DxV3 = New Vector3(CSng(inX), CSng(inY), CSng(inZ))
    End Sub

    Public Property X() As Single
        Get
            Return DxV3.X
        End Get
        Set(ByVal value As Single)
            DxV3.X = value
        End Set
    End Property

    Public Property Y() As Single
        Get
            Return DxV3.Y
        End Get
        Set(ByVal value As Single)
            DxV3.Y = value
        End Set
    End Property

    Public Property Z() As Single
        Get
            Return DxV3.Z
        End Get
        Set(ByVal value As Single)
            DxV3.Z = value
        End Set
    End Property


    Public Shared Function Subtract(ByVal inV1 As sVector3, ByVal inV2 As sVector3) As sVector3
        'vector1 minus vector2
        'returns subtracted vector
        Subtract = New sVector3(Vector3.Subtract(inV1.DxV3, inV2.DxV3))
    End Function

    Public Shared Function Add(ByVal inV1 As sVector3, ByVal inV2 As sVector3) As sVector3
        'adds two vectors
        'returns added vector
        Add = New sVector3(Vector3.Add(inV1.DxV3, inV2.DxV3))
    End Function

    ''' <summary>
    ''' Operand order sets the sign: Cross((1, 0, 0), (0, 1, 0)) is (0, 0, 1), and swapping the
    ''' operands gives (0, 0, -1).
    ''' </summary>
    Public Shared Function Cross(ByVal inV1 As sVector3, ByVal inV2 As sVector3) As sVector3
        'takes cross product of two vectors.
        'returns resultant vector
        Cross = New sVector3(Vector3.Cross(inV1.DxV3, inV2.DxV3))
    End Function

    Public Shared Function Multiply(ByVal inV1 As sVector3, ByVal inFact As Single) As sVector3
        'scales this vector
        ' returns scaled vector
        Multiply = New sVector3(Vector3.Multiply(inV1.DxV3, inFact))
    End Function

    ''' <summary>
    ''' Computed in Single precision and only then widened to Double.
    ''' </summary>
    Public Shared Function Dot(ByVal inV1 As sVector3, ByVal inV2 As sVector3) As Double
        'takes scalar dot product of two vectors.
        'returns a single number
        Dot = Vector3.Dot(inV1.DxV3, inV2.DxV3)
    End Function


    Public Sub Normalize()
        'makes this in to a unit vector.
        DxV3.Normalize()
    End Sub

    Public Function Length() As Double
        'compute the length of the vector.
        Length = DxV3.Length
    End Function

End Structure
