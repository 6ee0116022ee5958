''' <summary>
''' A 3D line segment stored as two end points, with conversion to and from a plan line that keeps a
''' single level. Alongside it is a 1-based list of segments in which slot 0 is unused and Count is
''' the upper bound. The list's indexer reads only within 1 to Count and grows the array when a
''' write goes past the end.
''' </summary>
Public Structure sLine3D
    Public Pt1 As sPoint3D
    Public Pt2 As sPoint3D

    ''' <summary>
    ''' Reads a 1-based array and sets only the coordinates present; missing ones stay zero.
    ''' </summary>
    Public Sub New(ByVal inVars() As Double)
        Dim n As Double
        n = inVars.GetUpperBound(0)
        If n > 0 Then Pt1.X = inVars(1)
        If n > 1 Then Pt1.Y = inVars(2)
        If n > 2 Then Pt1.Z = inVars(3)
        If n > 3 Then Pt2.X = inVars(4)
        If n > 4 Then Pt2.Y = inVars(5)
        If n > 5 Then Pt2.Z = inVars(6)
    End Sub

    Public Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inZ1 As Double, _
                   ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ2 As Double)
        Pt1 = New sPoint3D(inX1, inY1, inZ1)
        Pt2 = New sPoint3D(inX2, inY2, inZ2)
    End Sub

    ''' <summary>
    ''' The plan line at its level: both ends take LevelZ as Z (the reverse of ToLine2D).
    ''' </summary>
    Public Sub New(ByVal inLine As sLine2D)
        Me.New(inLine.Pt1.X, inLine.Pt1.Y, inLine.LevelZ, inLine.Pt2.X, inLine.Pt2.Y, inLine.LevelZ)
    End Sub

    Public Function Length() As Double
        Length = Math.Sqrt((Pt2.X - Pt1.X) ^ 2 + (Pt2.Y - Pt1.Y) ^ 2 + (Pt2.Z - Pt1.Z) ^ 2)
    End Function

    ''' <summary>
    ''' Both end heights collapse into their mean as LevelZ, so converting back gives both ends that
    ''' level: heights 2 and 6 become 4 at each end.
    ''' </summary>
    Public Function ToLine2D() As sLine2D
        Dim l2d As New sLine2D(Pt1.ToPoint2D, Pt2.ToPoint2D)
        l2d.LevelZ = (Pt1.Z + Pt2.Z) / 2
        Return l2d
    End Function


    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "X1", cApp.DblToStr(Pt1.X), "Y1", cApp.DblToStr(Pt1.Y), "Z1", cApp.DblToStr(Pt1.Z), "X2", cApp.DblToStr(Pt2.X), "Y2", cApp.DblToStr(Pt2.Y), "Z2", cApp.DblToStr(Pt2.Z))
    End Function
End Structure

Public Structure sLines3D
    Public Lines() As sLine3D
    Public XMLTag As String

    Public Sub New(ByVal inCount As Integer)
        ReDim Lines(inCount)
    End Sub

    Public Function Count() As Integer
        If Not Lines Is Nothing Then Count = Lines.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sLine3D
        Get
            ' Out of range, including index 0, the getter returns a default sLine3D.
            If Index > 0 And Index <= Count() Then
                Item = Lines(Index)
            End If
        End Get
        Set(ByVal Value As sLine3D)
            If (Index > 0 And Index <= Count()) Then
                Lines(Index) = Value
            ElseIf Index >= 0 Then
                If Lines Is Nothing OrElse Index > Count() Then ReDim Preserve Lines(Index)
                Lines(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Appends the other list's items 1 to its Count after this list's last item.
    ''' </summary>
    Public Sub Add(ByVal inLins As sLines3D)
        Dim C0 As Integer
        Dim nLins As Integer
        Dim L As Integer
        nLins = inLins.Count()
        C0 = Count()
        ReDim Preserve Lines(C0 + nLins)
        For L = 1 To nLins
            Lines(C0 + L) = inLins.Item(L)
        Next L
    End Sub

    Public Sub Add(ByVal inLin As sLine3D)
        Dim C0 As Integer
        C0 = Count()
        ReDim Preserve Lines(C0 + 1)
        Lines(C0 + 1) = inLin
    End Sub

End Structure
