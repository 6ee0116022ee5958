''' <summary>
''' Pairs bar shapes with 2D centerlines in a 1-based array with slot 0 unused, and Count as its
''' upper bound. It turns them into centerlines with invalid ones removed, elevation polylines, or
''' 3D polylines. AddToRebar3DPlines writes into a caller's sRebarPlines3D after the running
''' inCount, grows its array when needed and advances inCount once per item. It tags each entry with
''' location, member type, IDs and the diameter carried in the polyline's Factor. Move, Scale,
''' Rotate and tag changes act only on the centerlines. Purge keeps alive centerlines in order,
''' leaving one empty slot if none survive.
''' </summary>
Public Structure sRebarShapeClines
    Public Items() As sRebarShapeCline
#Region "Class Methods"
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    '----------------------------------------
    Public Function Duplicate() As sRebarShapeClines
        'returns a clone of the current object
        Dim i As Integer
        Dim n As Integer = Count()
        Duplicate = New sRebarShapeClines(n)
        For i = 1 To n
            Duplicate.Items(i) = Items(i).Duplicate
        Next i
    End Function
    '------------------------------------
    'returns raw clone lines - may reside inside bar circle
    '-----------------------------------------------------
    Public Function GetLines() As sLines2D
        Dim i As Integer
        Dim n As Integer = Count()
        GetLines = New sLines2D(n)
        For i = 1 To n
            GetLines.Lines(i) = Items(i).CLine
        Next i
        GetLines.RemoveInvalid()

    End Function
    '----------------------------------------
    Public Function GetElevationPLines() As sPolyLines2D
        Dim i As Integer
        Dim n As Integer = Count()
        GetElevationPLines = New sPolyLines2D(n)
        For i = 1 To n
            GetElevationPLines.PLines(i) = Items(i).GetElevationPLine
        Next i

    End Function
    '----------------------------------------
    Public Function Get3DPLines() As sGMPlines
        Dim i As Integer
        Dim n As Integer = Count()
        Get3DPLines = New sGMPlines(n)
        For i = 1 To n
            Get3DPLines.Plines(i) = Items(i).Get3DPLine
        Next i

    End Function
    '----------------------------------------
    Public Function GetRebar3DPLines() As sRebarPlines3D
        Dim i As Integer
        Dim n As Integer = Count()
        GetRebar3DPLines = New sRebarPlines3D(n)
        For i = 1 To n
            GetRebar3DPLines.Items(i).PLine = Items(i).Get3DPLine
        Next i
    End Function
    'from a rebar clines, generage 3d plines for detailing
    '----------------------------------------
    Public Sub AddToRebar3DPlines(ByRef inObjs As sRebarPlines3D, ByRef inCount As Integer, _
                                  ByVal inLoc As Rebar3DLocation, ByVal inMemb As Rebar3DMemberType, _
                                  ByVal inDetObjID As Integer, ByVal inModelID As Integer)
        'this function adds generated 3d plines to the existing set
        Dim ans, i As Integer
        ans = inCount + Count()
        If ans > inObjs.Count Then
            ReDim Preserve inObjs.Items(ans)
        End If
        For i = 1 To Count()
            inCount = inCount + 1
            Dim n As Integer = inCount
            inObjs.Items(n).PLine = Items(i).Get3DPLine
            inObjs.Items(n).RebarLocation = inLoc
            inObjs.Items(n).MembType = inMemb
            inObjs.Items(n).DetMembID = inDetObjID
            inObjs.Items(n).Dia = inObjs.Items(n).PLine.Factor
            ReDim inObjs.Items(n).ModelMembID(1)
            inObjs.Items(n).ModelMembID(1) = inModelID
            inObjs.Items(n).ModelMembIDCount = 1

        Next i

    End Sub
    '----------------------------------------
    Public Function Count() As Integer
        If Not Items Is Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    '----------------------------------------
    Default Public Property Item(ByVal Index As Integer) As sRebarShapeCline
        Get
            If Index < 0 Or Index > Count() Then
                Dim dummy As sRebarShapeCline
                Return dummy
            End If
            Return Items(Index)
        End Get
        Set(ByVal value As sRebarShapeCline)
            If Index < 0 Or Index > Count() Then
                Exit Property
            End If
            Items(Index) = value
        End Set
    End Property
    '----------------------------------------
    Public Sub Add(ByVal inObj As sRebarShapeCline)
        Dim n As Integer = Count()
        n += 1  'the new reinforcing shape is n
        ReDim Preserve Items(n)
        Items(n) = inObj
    End Sub
    '----------------------------------------
    Public Sub Add(ByVal inObjs As sRebarShapeClines)
        Dim i As Integer
        Dim cnt As Integer = inObjs.Count()
        Dim n As Integer = Count()
        ReDim Preserve Items(n + cnt)
        For i = 1 To cnt
            Items(n + i) = inObjs(i)
        Next
    End Sub
    '----------------------------------------
    Public Sub UpdateBounds(ByRef inBound As sBounds2D)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.UpdateBounds(inBound)
        Next i
    End Sub
    '----------------------------------------
    Public Sub Rotate(ByVal inAngle As Double)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.Rotate(inAngle)
        Next i
    End Sub
    '----------------------------------------
    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.Rotate(inCx, inCy)
        Next i
    End Sub
    '----------------------------------------
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.Move(inDx, inDy)
        Next i
    End Sub
    '----------------------------------------
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.Scale(inDx, inDy)
        Next i
    End Sub
    '----------------------------------------
    Public Sub AssignDispTag(ByVal inTag As String)
        Dim i As Integer
        For i = 1 To Count()
            Items(i).CLine.DisplayTag = inTag
        Next i

    End Sub
    '----------------------------------------
    Public Sub Purge()
        'remove all dead lines
        Dim i As Integer
        Dim ans As Integer

        Dim Temp(0) As sRebarShapeCline
        If Count() > 0 Then
            ReDim Temp(Count)
            For i = 1 To Count()
                If Items(i).CLine.Alive Then
                    ans += 1
                    Temp(ans) = Items(i)
                End If
            Next i
            If ans > 0 Then
                ReDim Preserve Temp(ans)
            Else
                ReDim Temp(ans)
            End If
        End If
        Items = Temp
    End Sub
#End Region
End Structure
