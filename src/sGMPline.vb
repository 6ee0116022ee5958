Option Compare Text

''' <summary>
''' A polyline value type whose point array is used from index 1, with slot 0 left unused. Plain
''' assignment copies only the structure, so use Duplicate when the copy's points must change
''' independently.
''' </summary>
Public Structure sGMPline

    Dim IDName As String 'unique name for this polyline  if applicable
    Dim Points As sGMPoints 'coordinates in various coordinate systems
    Dim DrawProps As sDrawProperties ' drawing properties
    Dim Length As Double 'length of polyline
    Dim Factor As Double 'depends on what the area represents
    Dim MembTag As String 'associated member tag if applicable
    Dim DispTag As String 'display tag if applicable
    Dim Alive As Boolean 'true if currently in scope
    Dim Selected As Boolean  'true if currently selected
    Dim Tag As String 'freely used by the code for temporary designation
    Dim XMLTag As String 'node name used when writing to XML

    ''' <summary>
    ''' Builds the polyline from a 2D polyline, taking one point per 2D point and placing each at
    ''' the polyline's level.
    ''' </summary>
    Sub New(ByVal inPL As sPolyLine2D)
        'copy from 2d polyline
        Dim N2D As Integer
        Dim ii As Integer
        N2D = inPL.Points.Count
        ReDim Points.Points(N2D)
        For ii = 1 To N2D
            Points.Points(ii) = inPL.Points(ii).ToGMPoint
            ' Z is the absolute height, the level plus the point's own W; for example LevelZ 3000
            ' and W 150 give Z 3150.
            Points.Points(ii).Z = inPL.LevelZ + inPL.Points(ii).W
        Next
        DispTag = inPL.DisplayTag
        DrawProps = inPL.DrawProps
        Alive = True
        ' If the first 2D point can't be read, for example on an empty polyline, Factor stays 0
        ' and construction carries on.
        Try
            Factor = inPL.Points(1).Dia
        Catch ex As Exception
            'don't care
        End Try

    End Sub
    Sub New(ByVal inLin As sGMLine)
        Dim N2D As Integer = 2
        ReDim Points.Points(N2D)
        Points.Points(1) = inLin.Pt1 : Points.Points(2) = inLin.Pt2
        DispTag = inLin.DispTag
        DrawProps = inLin.DrawProps
        Factor = inLin.Factor
        Alive = True

    End Sub
    ''' <summary>
    ''' W receives the full Model.Z, so the level is not taken back out of the height.
    ''' </summary>
    Function ToPLine2D() As sPolyLine2D
        ToPLine2D = Nothing
        Dim N As Integer
        N = Points.Count
        Dim OutPL As New sPolyLine2D(N)
        Dim ii As Integer
        For ii = 1 To N
            OutPL.Points(ii) = Points(ii).ToPoint2D
            OutPL.Points.Points(ii).W = Points(ii).Model.Z
        Next ii
        Return OutPL
    End Function
    ''' <summary>
    ''' Sums the straight segment lengths between consecutive points; with zero or one point the
    ''' result is 0. The Length field is not updated.
    ''' </summary>
    Function ComputeLength() As Double
        ComputeLength = 0
        For ii = 1 To Points.Count - 1
            ComputeLength += Points(ii).DistanceFromPoint(Points(ii + 1))
        Next
    End Function
    ''' <summary>
    ''' Only plan distance (X and Y) sets the slope; any existing Z has no effect on it. inN1Flat +
    ''' inN2Flat must not exceed the point count.
    ''' </summary>
    Sub AddJoggleZOffset(ByVal inTotDz As Double, ByVal inN1Flat As Integer, ByVal inN2Flat As Integer)

        'add joggle offset that is zero from start point up to
        'inN1Flat number of points and value of inTotDz
        'after last inN2Flat number of points.
        'The z value of all points supplied from sPolyLine2D
        'assumed to contain value equal to just 1 raon value at the
        'start any beyond inN1Flat number of points.

        'stage 0. Validate
        Dim N As Integer = Points.Count

        'stage 1. set z to zero for first inN1Flat number of points
        Dim kk As Integer
        For kk = 1 To inN1Flat
            Points.Points(kk).Model.Z = 0
        Next

        'stage2. compute total length
        Dim ii As Integer
        Dim TotLen As Double = 0
        Dim SegLen As Double
        ' Segment length is measured in plan only, so a sloped segment counts by its horizontal
        ' run.
        For ii = inN1Flat + 1 To N - inN2Flat - 1
            SegLen = Math.Sqrt((Points.Points(ii + 1).X - Points.Points(ii).X) ^ 2 + _
              (Points.Points(ii + 1).Y - Points.Points(ii).Y) ^ 2)
            TotLen += SegLen
        Next

        'stage3. Compute offset
        If TotLen > 0 Then
            Dim TotOff As Double
            ' TotOff is the rise per unit of plan length; for example inTotDz 60 over TotLen 1200
            ' gives 0.05.
            TotOff = (inTotDz) / TotLen
            Dim CumLen As Double
            CumLen = 0
            For ii = inN1Flat + 1 To N - inN2Flat - 1
                Points.Points(ii).Model.Z = (CumLen) * TotOff
                SegLen = Math.Sqrt((Points.Points(ii + 1).X - Points.Points(ii).X) ^ 2 + _
                          (Points.Points(ii + 1).Y - Points.Points(ii).Y) ^ 2)
                CumLen = CumLen + SegLen
            Next
            'give remaining part of the line correct ZPS value
            For ii = N - inN2Flat To N
                ' This loop starts at N - inN2Flat, so that point, the end of the ramp, takes
                ' the full offset.
                Points.Points(ii).Model.Z = inTotDz
            Next

        End If

    End Sub
    ''' <summary>
    ''' The copy gets its own point array, and each point is duplicated into it. With no points, the
    ''' copy keeps whatever Points held.
    ''' </summary>
    Function Duplicate() As sGMPline
        Dim ii, NP As Integer
        Duplicate = Nothing
        NP = Points.Count
        Duplicate = Me
        If NP > 0 Then
            ReDim Duplicate.Points.Points(NP)
            For ii = 1 To NP
                Duplicate.Points(ii) = Points(ii).Duplicate
            Next
        End If
     End Function
    ''' <summary>
    ''' Flags points that continue in the same direction from the current anchor point, then purges
    ''' them. The first and last points are never flagged, because jj runs only from ii + 1 to N -
    ''' 1.
    ''' </summary>
    Sub RemoveIntermediatePoints()
        Dim N As Integer
        Dim ii As Integer
        N = Points.Count
        ' Flags are reset first so that stale Alive values can't remove extra points.
        For ii = 1 To N
            Points.Points(ii).Alive = True
        Next
        Dim jj As Integer
        Dim Passes As Integer
        ii = 1
        Do
            'look for jj such that slope from i to kk is
            'same as that from i to mm. Then purge all points
            'between kk and mm
            For jj = ii + 1 To N - 1
                Dim V1 As sVector3
                Dim V2 As sVector3
                V1 = sVector3.Subtract(Points(jj).ToVector3, Points(ii).ToVector3)
                V2 = sVector3.Subtract(Points(jj + 1).ToVector3, Points(ii).ToVector3)
                V1.Normalize()
                V2.Normalize()
                ' The check compares directions, not lines, so a point where the path doubles back
                ' on itself is kept.
                If cApp.IsEqual(V1.X, V2.X) AndAlso cApp.IsEqual(V1.Y, V2.Y) _
                    AndAlso cApp.IsEqual(V1.Z, V2.Z) Then
                    Points.Points(jj).Alive = False
                Else
                    ' The first point that breaks the direction becomes the new anchor, and the
                    ' scan restarts from it.
                    ii = jj
                    Exit For
                End If
            Next jj
            Passes += 1
            ' If a scan reaches the end without a break, ii is unchanged, so only the pass count
            ' ends the loop.
            If Passes > N Or ii > N - 1 Then Exit Do
        Loop
        Points.Purge()
    End Sub
    Sub CopyModelToProj()
        For ii = 1 To Points.Count
            Points.Points(ii).CopyModelToProj()
        Next
    End Sub
    Function ProjectByMatrix(inMat As sMatrix) As Boolean
        For ii = 1 To Points.Count
            Points.Points(ii).ProjectByMatrix(inMat)
        Next
    End Function
    Function TransformByMatrix(inMat As sMatrix) As Boolean
        For ii = 1 To Points.Count
            Points.Points(ii).TransformByMatrix(inMat)
        Next
    End Function
    Sub UpdateBounds3D(ByRef inBound As sBounds3D, _
           Optional CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim N As Integer = Points.Count
        For ii = 1 To N
            Points.Points(ii).UpdateBounds3D(inBound, CoordType)
        Next ii
    End Sub

    Sub UpdateBounds2D(ByRef inBound As sBounds2D, _
           Optional CoordType As CoordinateTypes = CoordinateTypes.Model)
        For ii = 1 To Points.Count
            Points.Points(ii).UpdateBounds2D(inBound, CoordType)
        Next ii

    End Sub
    ''' <summary>
    ''' Device positions are refreshed for every point even when nothing is drawn (DrawInvisible set,
    ''' not outlined, or SetDrawProps False, which leaves no pen).
    ''' </summary>
    Function Draw2D(ByVal inPaper As System.Drawing.Graphics, _
                ByVal inViewer As cGraphicViewerGDI, _
                Optional SetDrawProps As Boolean = True, _
                Optional DrawInvisible As Boolean = False) As Boolean
        Dim N As Integer
        N = Points.Count
        Dim APen As System.Drawing.Pen = Nothing
        If N > 0 Then
            If SetDrawProps Then
                APen = DrawProps.GetPen
            End If
            N = Points.Count
            ' Pts is zero-based while Points starts at 1, hence the ii - 1 index.
            Dim Pts(N - 1) As System.Drawing.PointF
            For ii = 1 To N
                Points.Points(ii).Device = inViewer.ProjectedToDevice(Points(ii))
                Pts(ii - 1) = Points(ii).Device
            Next
            If Not DrawInvisible AndAlso DrawProps.Outlined AndAlso APen IsNot Nothing Then _
                      inPaper.DrawLines(APen, Pts)

        End If
    End Function
    Function RenderOnOGL(inViewer As cGraphicViewrOGL) As FunctionResponse
        inViewer.RenderPLine(Me, DrawProps)
    End Function
    Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        For ii = 1 To Points.Count
            Points.Points(ii).Scale(inDX, inDy, inDz)
        Next
    End Sub
    Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        For ii = 1 To Points.Count
            Points.Points(ii).Move(inDX, inDy, inDz)
        Next
    End Sub
    Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        For ii = 1 To Points.Count
            Points.Points(ii).RotateAboutZ(CX, CY)
        Next
    End Function
    Function RotateAboutX(ByRef CY As Double, ByRef CZ As Double)
        For ii = 1 To Points.Count
            Points.Points(ii).RotateAboutX(CY, CZ)
        Next
    End Function
    Sub MirrorAboutX()
        For ii = 1 To Points.Count
            Points.Points(ii).Model.Y = -Points(ii).Model.Y
        Next
     End Sub
    Sub MirrorAboutY()
        For ii = 1 To Points.Count
            Points.Points(ii).Model.X = -Points(ii).Model.X
        Next
    End Sub
    ''' <summary>
    ''' The node name comes from the XMLTag field, not from inTag, so XMLTag must be set before
    ''' writing.
    ''' </summary>
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, _
                        ByVal inTag As String) As Boolean
        WriteToXML = Nothing

        Dim N As Integer = Points.Count

        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("DispTag", DispTag, inTabs + 1)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            ' CordCount is written before the points because ReadFromXML sizes the array when it
            ' meets this tag.
            .WriteValueLine("CordCount", N.ToString, inTabs + 1)
            'iterate thru the points
            For ii As Integer = 1 To N
                .WriteAttributeLine("GMPoint", inTabs + 1, _
                                    "X", cApp.DblToStr(Me.Points(ii).X), _
                                    "Y", cApp.DblToStr(Me.Points(ii).Y), _
                                    "Z", cApp.DblToStr(Me.Points(ii).Z))

            Next

            .WriteNodeEnd(XMLTag, inTabs)

        End With

    End Function
    ''' <summary>
    ''' Option Compare Text makes these tag matches case-insensitive. "DisplayTag" and "DispTag"
    ''' both load, so files from either writer read back. A CordCount line must come before any
    ''' GMPoint line, with no more GMPoint lines than its value. Reading stops at inEndTag or at end
    ''' of file.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim TotPts, PtCount As Integer
        Dim xyz() As Double
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName"
                    IDName = inFile.ValString
                Case "DisplayTag", "DispTag"
                    DispTag = inFile.ValString
                Case "CordCount"
                    TotPts = inFile.ValInteger
                    ReDim Points.Points(TotPts)
                Case "GMPoint"
                    PtCount += 1
                    ' Coordinates are taken from attribute indices 1 to 3.
                    xyz = inFile.AttributesDouble(",")
                    Points.Points(PtCount).Model.X = xyz(1)
                    Points.Points(PtCount).Model.Y = xyz(2)
                    Points.Points(PtCount).Model.Z = xyz(3)
                Case inEndTag
                    Exit Do
            End Select
        Loop

    End Function
    ''' <summary>
    ''' Writes only the inner elements; the caller writes the enclosing node. AreaViewOptsID and
    ''' MemberTag are fixed values. Numbers are concatenated in the current culture's format.
    ''' </summary>
#Region "Tie shapes"
    ''' <summary>
    ''' Adds the points of an arc in the XY plane (Z 0) about (inCX, inCY), radius inR, from angle
    ''' inA1 to inA2 in degrees (counter-clockwise when inA2 is larger), ends included, in 22.5
    ''' degree steps.
    ''' </summary>
    Private Sub AddArcXY(ByVal inCX As Double, ByVal inCY As Double, ByVal inR As Double, ByVal inA1 As Double, ByVal inA2 As Double)
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Abs(inA2 - inA1) / 22.5)))
        For i As Integer = 0 To n
            Dim a As Double = cApp.DegToRadDouble(inA1 + (inA2 - inA1) * i / n)
            AddPointXY(inCX + inR * Math.Cos(a), inCY + inR * Math.Sin(a))
        Next
    End Sub

    ''' <summary>
    ''' Adds (inX, inY, 0) unless it lies on the last point.
    ''' </summary>
    Private Sub AddPointXY(ByVal inX As Double, ByVal inY As Double)
        Dim tPt As New sGMPoint(inX, inY, 0)
        Dim n As Integer = Points.Count
        If n > 0 AndAlso Points.Points(n).CheckOnPoint(tPt, cApp.Tol.PointMerge) Then Exit Sub
        Points.Add(tPt)
    End Sub

    Private Sub StartShape()
        Points = New sGMPoints(0)
        Alive = True
    End Sub

    ''' <summary>
    ''' A closed rectangular tie, inW by inH from the origin, with corners bent to radius inR, its
    ''' two ends lapping at the top-left corner and turned 45 degrees into the tie as lips inLip
    ''' long (135 degree hooks).
    ''' </summary>
    Sub MakeRectRoundLiped45XY(ByVal inW As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim d As Double = inLip / Math.Sqrt(2)
        StartShape()
        AddPointXY(inR + d, inH - d)
        AddArcXY(inR, inH - inR, inR, 90, 180)
        AddArcXY(inR, inR, inR, 180, 270)
        AddArcXY(inW - inR, inR, inR, 270, 360)
        AddArcXY(inW - inR, inH - inR, inR, 0, 90)
        AddArcXY(inR, inH - inR, inR, 90, 180)
        AddPointXY(d, inH - inR - d)
    End Sub

    ''' <summary>
    ''' An L tie: a straight inL long along X from the origin, bent up at its far end (radius inR)
    ''' into a leg reaching inLeg high, with a lip inLip long turned back 45 degrees at its start.
    ''' </summary>
    Sub MakeLRoundLippedXY(ByVal inL As Double, ByVal inLeg As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim d As Double = inLip / Math.Sqrt(2)
        StartShape()
        AddPointXY(d, d)
        AddPointXY(0, 0)
        AddArcXY(inL - inR, inR, inR, 270, 360)
        AddPointXY(inL, inLeg)
    End Sub

    ''' <summary>
    ''' A U tie: a base inWidth long along X from the origin with legs inDepth high at both ends,
    ''' bent to radius inR, each leg ending in a lip inLip long turned 45 degrees into the U.
    ''' </summary>
    Sub MakeURoundLippedXY(ByVal inDepth As Double, ByVal inWidth As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim d As Double = inLip / Math.Sqrt(2)
        StartShape()
        AddPointXY(d, inDepth - d)
        AddPointXY(0, inDepth)
        AddArcXY(inR, inR, inR, 180, 270)
        AddArcXY(inWidth - inR, inR, inR, 270, 360)
        AddPointXY(inWidth, inDepth)
        AddPointXY(inWidth - d, inDepth - d)
    End Sub
#End Region

    Function WriteToXML(ByVal inFileNo As Integer, ByVal inIndent As String) As Boolean
        Dim subIndent As String = inIndent & vbTab
        Dim N As Integer
        WriteToXML = Nothing
        N = Points.Count
        PrintLine(inFileNo, subIndent & "<IDName>" & IDName & "</IDName>")
        PrintLine(inFileNo, subIndent & "<AreaViewOptsID>VOpt1</AreaViewOptsID>")
        PrintLine(inFileNo, subIndent & "<DisplayTag>" & DispTag & "</DisplayTag>")
        PrintLine(inFileNo, subIndent & "<MemberTag>S1</MemberTag>")
        PrintLine(inFileNo, subIndent & "<AreaCords>")
        PrintLine(inFileNo, subIndent & vbTab & "<CordCount>" & N & "</CordCount>")
        Dim tabs As String
        tabs = subIndent & vbTab & vbTab
        For ii = 1 To N
            PrintLine(inFileNo, subIndent & vbTab & "<AreaCord>")
            With Points(ii)
                PrintLine(inFileNo, tabs & "<X>" & .Model.X & "</X>")
                PrintLine(inFileNo, tabs & "<Y>" & .Model.Y & "</Y>")
                PrintLine(inFileNo, tabs & "<Z>" & .Model.Z & "</Z>")
            End With
            PrintLine(inFileNo, subIndent & vbTab & "</AreaCord>")
        Next
        PrintLine(inFileNo, subIndent & "</AreaCords>")

    End Function


End Structure
