Option Explicit On
Option Strict On

'*******************************************************************************
'** This structure is a warapper for Microsoft DirectX 9.0 Matrix structure. **
'All matrix mathematical functionality has been moved to Microsoft DirectX 9.0 Matrix
'structure although this structure remained same to allow coding to reamin independant
'************************************************************************************
Public Class sMatrix

    ''' <summary>
    ''' Must stay a field: the setters below write MatDx.M11 and the like in place, which Visual
    ''' Basic does not allow through a property that returns a structure.
    ''' </summary>
    Public MatDx As Microsoft.DirectX.Matrix

    ''' <summary>
    ''' Starts as the identity matrix, not all zeros, so a new instance leaves points unchanged.
    ''' </summary>
    Public Sub New()
        MatDx = Microsoft.DirectX.Matrix.Identity
    End Sub

    Public Sub New(ByVal inMatDx As Microsoft.DirectX.Matrix)
        'sets MtDx value from copy of existing Microsoft matrix structure
        MatDx = inMatDx

    End Sub

#Region "prperties"
    ''' <summary>
    ''' Values are held as Single. Each setter narrows with CSng, so a value read back can differ
    ''' from what was set: setting 0.1 returns 0.100000001490116. Only M11 to M43 are exposed; the
    ''' fourth column is reachable only through MatDx.
    ''' </summary>
    Public Property M11() As Double
        Get
            Return MatDx.M11
        End Get
        Set(ByVal value As Double)
            MatDx.M11 = CSng(value)
        End Set
    End Property
    Public Property M12() As Double
        Get
            Return MatDx.M12
        End Get
        Set(ByVal value As Double)
            MatDx.M12 = CSng(value)
        End Set
    End Property
    Public Property M13() As Double
        Get
            Return MatDx.M13
        End Get
        Set(ByVal value As Double)
            MatDx.M13 = CSng(value)
        End Set
    End Property
    Public Property M21() As Double
        Get
            Return MatDx.M21
        End Get
        Set(ByVal value As Double)
            MatDx.M21 = CSng(value)
        End Set
    End Property
    Public Property M22() As Double
        Get
            Return MatDx.M22
        End Get
        Set(ByVal value As Double)
            MatDx.M22 = CSng(value)
        End Set
    End Property
    Public Property M23() As Double
        Get
            Return MatDx.M23
        End Get
        Set(ByVal value As Double)
            MatDx.M23 = CSng(value)
        End Set
    End Property
    Public Property M31() As Double
        Get
            Return MatDx.M31
        End Get
        Set(ByVal value As Double)
            MatDx.M31 = CSng(value)
        End Set
    End Property
    Public Property M32() As Double
        Get
            Return MatDx.M32
        End Get
        Set(ByVal value As Double)
            MatDx.M32 = CSng(value)
        End Set
    End Property
    Public Property M33() As Double
        Get
            Return MatDx.M33
        End Get
        Set(ByVal value As Double)
            MatDx.M33 = CSng(value)
        End Set
    End Property
    Public Property M41() As Double
        Get
            Return MatDx.M41
        End Get
        Set(ByVal value As Double)
            MatDx.M41 = CSng(value)
        End Set
    End Property
    Public Property M42() As Double
        Get
            Return MatDx.M42
        End Get
        Set(ByVal value As Double)
            MatDx.M42 = CSng(value)
        End Set
    End Property
    Public Property M43() As Double
        Get
            Return MatDx.M43
        End Get
        Set(ByVal value As Double)
            MatDx.M43 = CSng(value)
        End Set
    End Property
#End Region

#Region "Methods"

    Public Sub Scale(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double)
        ' appends a scale transformation to this matrix. 
        MatDx.Scale(CSng(inX), CSng(inY), CSng(inZ))
    End Sub

    ''' <summary>
    ''' Angles are in radians, as DirectX expects, so 90 degrees is Math.PI / 2.
    ''' </summary>
    Public Sub RotateX(ByVal inAng As Double)
        ' This method rotates the matrix by the specifed angle around the x-axis.
        MatDx.RotateX(CSng(inAng))
    End Sub

    Public Sub RotateZ(ByVal inAng As Double)
        'This method rotates the matrix by the specifed angle around the z-axis.
        MatDx.RotateZ(CSng(inAng))
    End Sub

    Public Sub RotateY(ByVal inAng As Double)
        ' This method rotates the matrix by the specifed angle around the y-axis.
        MatDx.RotateY(CSng(inAng))
    End Sub

    Public Sub Translate(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double)

        ' appends a translation transformation to this matrix.
        MatDx.Translate(CSng(inX), CSng(inY), CSng(inZ))
    End Sub


#End Region

#Region "Shared Method"

    ''' <summary>
    ''' The result depends only on the two arguments. This instance is neither read nor changed,
    ''' though one is needed to make the call.
    ''' </summary>
    Public Function Add(ByVal inMat1 As sMatrix, ByVal inMat2 As sMatrix) As sMatrix
        ' performs an addition on two matrices.
        ' returns summed matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Add(inMat1.MatDx, inMat2.MatDx))
    End Function

    Public Function Subtract(ByVal inMat1 As sMatrix, ByVal inMat2 As sMatrix) As sMatrix
        ' performs a subtraction on two matrices.
        ' returns difference matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Subtract(inMat1.MatDx, inMat2.MatDx))
    End Function

    Public Shared Function Identity() As sMatrix
        'creates an identity matrix.
        ' returns identity matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Identity)
    End Function

    ''' <summary>
    ''' The offset lands in M41, M42 and M43 under the DirectX row-vector layout, so Translation(5,
    ''' 0, 0).M41 is 5.
    ''' </summary>
    Public Shared Function Translation(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) As sMatrix
        'creates a translation matrix.
        'returns translation matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Translation(CSng(inX), CSng(inY), CSng(inZ)))
    End Function

    Public Shared Function Scaling(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) As sMatrix
        ' creates a scale matrix.
        'returns scale matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Scaling(CSng(inX), CSng(inY), CSng(inZ)))
    End Function

    ''' <summary>
    ''' Order matters. DirectX uses row vectors, so inMat1 is applied first: Multiply(Scaling(2, 2,
    ''' 2), Translation(5, 0, 0)) takes (1, 0, 0) to (7, 0, 0), while the reverse order gives (12,
    ''' 0, 0).
    ''' </summary>
    Public Shared Function Multiply(ByVal inMat1 As sMatrix, ByVal inMat2 As sMatrix) As sMatrix
        '   takes the matrix product of two matrices.
        ' returns product matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.Multiply(inMat1.MatDx, inMat2.MatDx))
    End Function

    Public Shared Function RotationX(ByVal inAng As Double) As sMatrix
        ' creates a matrix for rotating around the x-axis.
        'returns matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.RotationX(CSng(inAng)))
    End Function

    Public Shared Function RotationY(ByVal inAng As Double) As sMatrix
        ' creates a matrix for rotating around the y-axis.
        'returns matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.RotationY(CSng(inAng)))
    End Function

    Public Shared Function RotationZ(ByVal inAng As Double) As sMatrix
        'creates a matrix for rotating around the z-axis.
        'returns matrix
        Return New sMatrix(Microsoft.DirectX.Matrix.RotationZ(CSng(inAng)))
    End Function

    ''' <summary>
    ''' Replaces the matrix inside the instance passed in, so every reference to that object sees
    ''' the transposed values.
    ''' </summary>
    Public Shared Sub Transpose(ByRef inMat As sMatrix)
        ' transposes the matrix.
        inMat.MatDx = Microsoft.DirectX.Matrix.TransposeMatrix(inMat.MatDx)
    End Sub

#End Region

End Class
