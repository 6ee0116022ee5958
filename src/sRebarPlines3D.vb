''' <summary>
''' Holds rebar 3D polylines in a 1-based array with slot 0 unused, so Count is the array's upper
''' bound and New(n) makes n usable slots. The indexer returns an empty item, and ignores writes,
''' outside 1 to Count. Each Add grows the array with ReDim Preserve and copies items in after the
''' current last one; the single-item and collection forms return the new last index, and the array
''' form reads its input from index 1 up. Duplicate copies the structure, then rebuilds the array
''' from each item's own Duplicate. Move, Scale, rotation and matrix calls apply to every item's
''' polyline.
''' </summary>
Public Structure sRebarPlines3D
    Public Items() As sRebarPline3D
#Region "Class Methods"
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    '----------------------------------------

    Public Function Count() As Integer
        If Not Items Is Nothing Then
            Count = Items.GetUpperBound(0)
        Else
            Count = 0
        End If
    End Function
    '----------------------------------------
    Public Function Duplicate() As sRebarPlines3D
        'returns a clone of the current object
        Dim i, n As Integer
        Duplicate = Me
        If Items IsNot Nothing Then
            n = Items.GetUpperBound(0)
            ReDim Duplicate.Items(n)
            For i = 1 To n
                Duplicate.Items(i) = Items(i).Duplicate
            Next i
        End If

    End Function
    '----------------------------------------
    Default Public Property Item(ByVal Index As Integer) As sRebarPline3D
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Dim dummy As sRebarPline3D
                Return dummy
            End If
        End Get
        Set(ByVal value As sRebarPline3D)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    '----------------------------------------
    Public Function Add(ByVal inVal As sRebarPline3D) As Integer
        Dim ans As Integer = Count()
        ans += 1 ' Increase the length of the array
        ReDim Preserve Items(ans)
        Items(ans) = inVal
        Add = ans
    End Function
    '----------------------------------------
    Public Function Add(ByVal inVal As sRebarPlines3D) As Integer
        Dim i As Integer
        Dim n As Integer = inVal.Count
        Dim ans As Integer = Count()
        ReDim Preserve Items(ans + n)
        For i = 1 To n
            Items(ans + i) = inVal(i)
        Next i
        Add = ans + n
    End Function
    '----------------------------------------
    Public Sub Add(ByVal inVal() As sRebarPline3D)
        Dim i As Integer
        Dim n As Integer = inVal.GetUpperBound(0)
        Dim ans As Integer = Count()
        ReDim Preserve Items(ans + n)
        For i = 1 To n
            Items(ans + i) = inVal(i)
        Next i
    End Sub
    '----------------------------------------
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        If Not Items Is Nothing Then
            Dim i, n As Integer
            n = Items.GetUpperBound(0)
            For i = 1 To n
                Items(i).PLine.Move(inDx, inDy, inDz)
            Next
        End If

    End Sub
    '----------------------------------------
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        If Not Items Is Nothing Then
            Dim i, n As Integer
            n = Items.GetUpperBound(0)
            For i = 1 To n
                Items(i).PLine.Scale(inDx, inDy, inDz)
            Next
        End If

    End Sub
    '----------------------------------------
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).PLine.RotateAboutZ(inCx, inCy)
        Next i

    End Sub
    '-------------------------------------------------
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i, n As Integer
        If Not Items Is Nothing Then
            n = Items.GetUpperBound(0)
            For i = 1 To n
                Items(i).PLine.TransformByMatrix(inMat)
            Next i
        End If
    End Function
    '--------------------------------------------------
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i, n As Integer
        If Not Items Is Nothing Then
            n = Items.GetUpperBound(0)
            For i = 1 To n
                Items(i).PLine.ProjectByMatrix(inMat)
            Next i
        End If
    End Function

#End Region
End Structure
