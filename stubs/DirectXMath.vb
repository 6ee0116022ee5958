' Stands in for the Matrix and Vector3 math types of Managed DirectX (Microsoft.DirectX.dll), which can't
' be had on Linux/Mono. Only the members that sMatrix.vb and sVector3.vb call are here. Values are Single,
' as in DirectX, and the row-vector convention is kept: a point is transformed as v * M, translations sit
' in M41..M43, and Multiply(A, B) applies A first, then B.
Namespace Microsoft.DirectX

    Public Structure Matrix
        Public M11 As Single
        Public M12 As Single
        Public M13 As Single
        Public M14 As Single
        Public M21 As Single
        Public M22 As Single
        Public M23 As Single
        Public M24 As Single
        Public M31 As Single
        Public M32 As Single
        Public M33 As Single
        Public M34 As Single
        Public M41 As Single
        Public M42 As Single
        Public M43 As Single
        Public M44 As Single

        Public Shared ReadOnly Property Identity() As Matrix
            Get
                Dim m As New Matrix
                m.M11 = 1 : m.M22 = 1 : m.M33 = 1 : m.M44 = 1
                Return m
            End Get
        End Property

        Public Shared Function Translation(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Matrix
            Dim m As Matrix = Identity
            m.M41 = x : m.M42 = y : m.M43 = z
            Return m
        End Function

        Public Shared Function Scaling(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Matrix
            Dim m As Matrix = Identity
            m.M11 = x : m.M22 = y : m.M33 = z
            Return m
        End Function

        Public Shared Function RotationX(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle))
            Dim s As Single = CSng(Math.Sin(angle))
            Dim m As Matrix = Identity
            m.M22 = c : m.M23 = s
            m.M32 = -s : m.M33 = c
            Return m
        End Function

        Public Shared Function RotationY(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle))
            Dim s As Single = CSng(Math.Sin(angle))
            Dim m As Matrix = Identity
            m.M11 = c : m.M13 = -s
            m.M31 = s : m.M33 = c
            Return m
        End Function

        Public Shared Function RotationZ(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle))
            Dim s As Single = CSng(Math.Sin(angle))
            Dim m As Matrix = Identity
            m.M11 = c : m.M12 = s
            m.M21 = -s : m.M22 = c
            Return m
        End Function

        Private Function GetItem(ByVal r As Integer, ByVal c As Integer) As Single
            Select Case r * 10 + c
                Case 11 : Return M11
                Case 12 : Return M12
                Case 13 : Return M13
                Case 14 : Return M14
                Case 21 : Return M21
                Case 22 : Return M22
                Case 23 : Return M23
                Case 24 : Return M24
                Case 31 : Return M31
                Case 32 : Return M32
                Case 33 : Return M33
                Case 34 : Return M34
                Case 41 : Return M41
                Case 42 : Return M42
                Case 43 : Return M43
                Case Else : Return M44
            End Select
        End Function

        Private Sub SetItem(ByVal r As Integer, ByVal c As Integer, ByVal v As Single)
            Select Case r * 10 + c
                Case 11 : M11 = v
                Case 12 : M12 = v
                Case 13 : M13 = v
                Case 14 : M14 = v
                Case 21 : M21 = v
                Case 22 : M22 = v
                Case 23 : M23 = v
                Case 24 : M24 = v
                Case 31 : M31 = v
                Case 32 : M32 = v
                Case 33 : M33 = v
                Case 34 : M34 = v
                Case 41 : M41 = v
                Case 42 : M42 = v
                Case 43 : M43 = v
                Case Else : M44 = v
            End Select
        End Sub

        Public Shared Function Multiply(ByVal left As Matrix, ByVal right As Matrix) As Matrix
            Dim m As New Matrix
            For r As Integer = 1 To 4
                For c As Integer = 1 To 4
                    Dim v As Single = 0
                    For k As Integer = 1 To 4
                        v += left.GetItem(r, k) * right.GetItem(k, c)
                    Next
                    m.SetItem(r, c, v)
                Next
            Next
            Return m
        End Function

        Public Shared Function Add(ByVal left As Matrix, ByVal right As Matrix) As Matrix
            Dim m As New Matrix
            For r As Integer = 1 To 4
                For c As Integer = 1 To 4
                    m.SetItem(r, c, left.GetItem(r, c) + right.GetItem(r, c))
                Next
            Next
            Return m
        End Function

        Public Shared Function Subtract(ByVal left As Matrix, ByVal right As Matrix) As Matrix
            Dim m As New Matrix
            For r As Integer = 1 To 4
                For c As Integer = 1 To 4
                    m.SetItem(r, c, left.GetItem(r, c) - right.GetItem(r, c))
                Next
            Next
            Return m
        End Function

        Public Shared Function TransposeMatrix(ByVal source As Matrix) As Matrix
            Dim m As New Matrix
            For r As Integer = 1 To 4
                For c As Integer = 1 To 4
                    m.SetItem(r, c, source.GetItem(c, r))
                Next
            Next
            Return m
        End Function

        Private Sub CopyFrom(ByVal m As Matrix)
            For r As Integer = 1 To 4
                For c As Integer = 1 To 4
                    SetItem(r, c, m.GetItem(r, c))
                Next
            Next
        End Sub

        ' The instance methods append the transformation to this matrix (Me = Me * T), so it is applied
        ' after what the matrix already does.
        Public Sub Translate(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            CopyFrom(Multiply(Me, Translation(x, y, z)))
        End Sub

        Public Sub Scale(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            CopyFrom(Multiply(Me, Scaling(x, y, z)))
        End Sub

        Public Sub RotateX(ByVal angle As Single)
            CopyFrom(Multiply(Me, RotationX(angle)))
        End Sub

        Public Sub RotateY(ByVal angle As Single)
            CopyFrom(Multiply(Me, RotationY(angle)))
        End Sub

        Public Sub RotateZ(ByVal angle As Single)
            CopyFrom(Multiply(Me, RotationZ(angle)))
        End Sub
    End Structure

    Public Structure Vector3
        Public X As Single
        Public Y As Single
        Public Z As Single

        Public Sub New(ByVal valueX As Single, ByVal valueY As Single, ByVal valueZ As Single)
            X = valueX
            Y = valueY
            Z = valueZ
        End Sub

        Public Shared Function Add(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.X + right.X, left.Y + right.Y, left.Z + right.Z)
        End Function

        Public Shared Function Subtract(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.X - right.X, left.Y - right.Y, left.Z - right.Z)
        End Function

        Public Shared Function Cross(ByVal left As Vector3, ByVal right As Vector3) As Vector3
            Return New Vector3(left.Y * right.Z - left.Z * right.Y,
                               left.Z * right.X - left.X * right.Z,
                               left.X * right.Y - left.Y * right.X)
        End Function

        Public Shared Function Dot(ByVal left As Vector3, ByVal right As Vector3) As Single
            Return left.X * right.X + left.Y * right.Y + left.Z * right.Z
        End Function

        Public Shared Function Multiply(ByVal source As Vector3, ByVal f As Single) As Vector3
            Return New Vector3(source.X * f, source.Y * f, source.Z * f)
        End Function

        Public Function Length() As Single
            Return CSng(Math.Sqrt(X * X + Y * Y + Z * Z))
        End Function

        ' A zero vector stays zero.
        Public Sub Normalize()
            Dim l As Single = Length()
            If l > 0 Then
                X /= l
                Y /= l
                Z /= l
            End If
        End Sub
    End Structure

End Namespace
