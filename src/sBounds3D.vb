''' <summary>
''' An axis-aligned 3D box kept as a minimum and maximum per axis, with the size along each axis
''' cached in WidthX, WidthY and HeightZ, plus a list of such boxes. Only ComputeSize refreshes the
''' cached sizes. The six-value constructor and ExpandShrink call it, so code that writes the
''' Min/Max fields directly must call it before reading the widths. The array constructor and the
''' list both index from 1 and leave slot 0 unused. CompareTo reports only whether two boxes match
''' extent by extent; it does not order them.
''' </summary>
Public Structure sBounds3D
    Implements IComparable

    Public MinX As Double
    Public MinY As Double
    Public MinZ As Double

    Public MaxX As Double
    Public MaxY As Double
    Public MaxZ As Double

    Public WidthX As Double
    Public WidthY As Double
    Public HeightZ As Double

    ''' <summary>
    ''' The argument is ignored. Each minimum starts at the largest single-precision value and each
    ''' maximum at the smallest, so Min exceeds Max on every axis, and all widths are zero.
    ''' </summary>
    Public Sub New(ByVal inDummy As Double)
        MinX = System.Single.MaxValue
        MinY = System.Single.MaxValue
        MinZ = System.Single.MaxValue

        MaxX = System.Single.MinValue
        MaxY = System.Single.MinValue
        MaxZ = System.Single.MinValue

        WidthX = 0
        WidthY = 0
        HeightZ = 0
    End Sub

    Public Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inZ1 As Double, _
                    ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ2 As Double)
        MinX = inX1
        MinY = inY1
        MinZ = inZ1
        MaxX = inX2
        MaxY = inY2
        MaxZ = inZ2
        ComputeSize()
    End Sub

    ''' <summary>
    ''' Reads a 1-based array and takes only the entries present: an array with upper bound 3 sets
    ''' MinX, MinY and MinZ and leaves the maxima at zero. The widths are not computed here.
    ''' </summary>
    Public Sub New(ByVal inVars() As Double)
        Dim n As Double
        n = inVars.GetUpperBound(0)
        If n > 0 Then MinX = inVars(1)
        If n > 1 Then MinY = inVars(2)
        If n > 2 Then MinZ = inVars(3)
        If n > 3 Then MaxX = inVars(4)
        If n > 4 Then MaxY = inVars(5)
        If n > 5 Then MaxZ = inVars(6)
    End Sub

    Public Function MidX() As Double
        MidX = (MaxX + MinX) / 2.0#
    End Function

    Public Function MidY() As Double
        MidY = (MaxY + MinY) / 2.0#
    End Function


    Public Function MidZ() As Double
        MidZ = (MaxZ + MinZ) / 2.0#
    End Function

    ''' <summary>
    ''' Abs keeps the widths non-negative even when a Min field exceeds its Max.
    ''' </summary>
    Public Sub ComputeSize()
        WidthX = Math.Abs(MaxX - MinX)
        WidthY = Math.Abs(MaxY - MinY)
        HeightZ = Math.Abs(MaxZ - MinZ)
    End Sub

    ''' <summary>
    ''' When Absolute, each face moves outward by the given amount, and a negative amount shrinks
    ''' the box. Otherwise the amount is a fraction of the current size applied to each side: inDx =
    ''' 0.1 on a width of 10 moves both X faces out by 1, giving a width of 12.
    ''' </summary>
    Public Sub ExpandShrink(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double, Optional ByVal Absolute As Boolean = True)
        If Absolute Then
            MinX = MinX - inDx
            MaxX = MaxX + inDx
            MinY = MinY - inDy
            MaxY = MaxY + inDy
            MinZ = MinZ - inDz
            MaxZ = MaxZ + inDz
        Else
            ' Refreshes the widths first so the fractions use the current extents rather than
            ' stale cached sizes.
            Call ComputeSize()
            MinX = MinX - inDx * WidthX
            MaxX = MaxX + inDx * WidthX
            MinY = MinY - inDy * WidthY
            MaxY = MaxY + inDy * WidthY
            MinZ = MinZ - inDz * HeightZ
            MaxZ = MaxZ + inDz * HeightZ
        End If
        ComputeSize()
    End Sub

    Public Function ToBounds2D() As sBounds2D
        ToBounds2D = New sBounds2D
        ToBounds2D.MinX = MinX
        ToBounds2D.MaxX = MaxX
        ToBounds2D.MinY = MinY
        ToBounds2D.MaxY = MaxY
    End Function

    ''' <summary>
    ''' Returns ExactMatch when all six extents agree under IsEqual, otherwise None. An argument
    ''' that is not an sBounds3D fails the cast and also yields None. The cached widths are not
    ''' compared.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        CompareTo = ObjectCompareResults.None

        Try
            Dim vp As sBounds3D = CType(obj, sBounds3D)

            If _
                              IsEqual(MinX, vp.MinX) AndAlso _
                              IsEqual(MaxX, vp.MaxX) AndAlso _
                              IsEqual(MinY, vp.MinY) AndAlso _
                              IsEqual(MaxY, vp.MaxY) AndAlso _
                              IsEqual(MinZ, vp.MinZ) AndAlso _
                              IsEqual(MaxZ, vp.MaxZ) _
                              Then CompareTo = ObjectCompareResults.ExactMatch : Exit Function

        Catch ex As Exception

        End Try

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "MinX", cApp.DblToStr(MinX), "MinY", cApp.DblToStr(MinY), "MinZ", cApp.DblToStr(MinZ), _
                               "MaxX", cApp.DblToStr(MaxX), "MaxY", cApp.DblToStr(MaxY), "MaxZ", cApp.DblToStr(MaxZ))
    End Function
End Structure
''' <summary>
''' Count is the upper bound, so it is zero both for no array and for a one-slot array. The first
''' Add on an empty list creates Items(0 To 1) and stores the item at 1.
''' </summary>
Public Structure sBounds3DList
    Public IDName As String
    Public Items() As sBounds3D

    Public Function Count() As Integer
        If Items Is Nothing Then
            Count = 0
        Else
            Count = UBound(Items)
        End If
    End Function

    Public Sub Add(ByVal inItem As sBounds3D)
        Dim C0 As Integer
        C0 = Count()
        ReDim Preserve Items(C0 + 1)
        Items(C0 + 1) = inItem
    End Sub
End Structure
