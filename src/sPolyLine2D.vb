Option Compare Text

Imports System.Drawing

''' <summary>
''' An open chain of points, the element of sPolyLines2D; segment i runs from Points(i) to
''' Points(i + 1) (1-based). DummyLineID lists segment numbers that callers mark as not real.
''' </summary>
Public Structure sPolyLine2D
    Implements iGraphicEntity2D

    Public IDName As String
    Public Points As sPoints2D
    Public DrawProps As sDrawProperties
    Public TextProps As sTextProperties
    Public Alive As Boolean
    Public Selected As Boolean
    Public Edited As Boolean
    Public DispTag As String
    Public Tag As String
    Public XMLTag As String
    Public LevelZ As Double
    Public DummyLineID() As Integer

    ''' <summary>
    ''' inCount default points, filled by index.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        Points = New sPoints2D(inCount)
        ReDim DummyLineID(0)
        Alive = True
    End Sub

    ''' <summary>
    ''' The polyline of one segment, taking the line's draw properties and tags.
    ''' </summary>
    Public Sub New(ByVal inLine As sLine2D)
        Me.New(2)
        Points.Points(1) = inLine.Pt1
        Points.Points(2) = inLine.Pt2
        DrawProps = inLine.DrawProps
        DispTag = inLine.DisplayTag
        LevelZ = inLine.LevelZ
    End Sub

    ''' <summary>
    ''' A 1-based point array, taken as it is.
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Points = New sPoints2D(inPts)
        ReDim DummyLineID(0)
        Alive = True
    End Sub

    ''' <summary>
    ''' The copy has its own point array.
    ''' </summary>
    Public Function Duplicate() As sPolyLine2D
        Dim tPL As sPolyLine2D = Me
        tPL.Points = Points.Duplicate
        If DummyLineID IsNot Nothing Then tPL.DummyLineID = CType(DummyLineID.Clone, Integer())
        Return tPL
    End Function

#Region "Geometry"
    Public Function Length() As Double
        Dim tLen As Double = 0
        For i As Integer = 1 To Points.Count - 1
            tLen += Points.Points(i).DistanceFromPoint(Points.Points(i + 1))
        Next
        Return tLen
    End Function

    ''' <summary>
    ''' True when it has three points or more and the last lies on the first.
    ''' </summary>
    Public Function IsClosed() As Boolean
        Dim n As Integer = Points.Count
        If n < 3 Then Return False
        Return Points.Points(1).CheckOnPoint(Points.Points(n))
    End Function

    ''' <summary>
    ''' The segments as lines, each with this polyline's draw properties, tags and level.
    ''' </summary>
    Public Function GetLines() As sLines2D
        Dim n As Integer = Points.Count
        Dim tLins As New sLines2D(Math.Max(n - 1, 0))
        For i As Integer = 1 To n - 1
            Dim tLin As New sLine2D(Points.Points(i), Points.Points(i + 1))
            tLin.DrawProps = DrawProps
            tLin.DisplayTag = DispTag
            tLin.LevelZ = LevelZ
            tLin.Tag = Tag
            tLins.Lines(i) = tLin
        Next
        Return tLins
    End Function

    ''' <summary>
    ''' The middle of the chain by length (the length-weighted mean of the segment midpoints); a
    ''' single point gives that point.
    ''' </summary>
    Public Function Centroid() As sPoint2D
        Dim n As Integer = Points.Count
        If n = 0 Then Return New sPoint2D(0, 0)
        Dim tLen As Double = Length()
        If tLen <= 0 Then Return Points.Points(1)
        Dim tX, tY As Double
        For i As Integer = 1 To n - 1
            Dim tL As Double = Points.Points(i).DistanceFromPoint(Points.Points(i + 1))
            tX += tL * (Points.Points(i).X + Points.Points(i + 1).X) / 2
            tY += tL * (Points.Points(i).Y + Points.Points(i + 1).Y) / 2
        Next
        Return New sPoint2D(tX / tLen, tY / tLen)
    End Function

    ''' <summary>
    ''' The number of the first segment the point lies on (within Tol.PointMerge), 0 if none.
    ''' </summary>
    Public Function GetLineIDContainingPoint(ByVal inPt As sPoint2D) As Integer
        For i As Integer = 1 To Points.Count - 1
            Dim tLin As New sLine2D(Points.Points(i), Points.Points(i + 1))
            If inPt.CheckOnPoint(tLin.Pt1) Or inPt.CheckOnPoint(tLin.Pt2) Then Return i
            If tLin.IsPointOnLine(inPt, cApp.Tol.PointMerge) Then Return i
        Next
        Return 0
    End Function

    Public Sub Reverse()
        Dim n As Integer = Points.Count
        For i As Integer = 1 To n \ 2
            Dim tPt As sPoint2D = Points.Points(i)
            Points.Points(i) = Points.Points(n - i + 1)
            Points.Points(n - i + 1) = tPt
        Next
    End Sub

    ''' <summary>
    ''' Drops repeated points and points where the chain goes straight on (the middle one of three
    ''' in line, turning back included). The ends are kept.
    ''' </summary>
    Public Sub RemoveIntermediatePoints()
        Points.RemoveDuplicates()
        Dim n As Integer = Points.Count
        If n < 3 Then Exit Sub
        Dim tPts(n) As sPoint2D
        Dim tKeep As Integer = 1
        tPts(1) = Points.Points(1)
        For i As Integer = 2 To n - 1
            If Not IsStraightThrough(tPts(tKeep), Points.Points(i), Points.Points(i + 1)) Then
                tKeep += 1
                tPts(tKeep) = Points.Points(i)
            End If
        Next
        tKeep += 1
        tPts(tKeep) = Points.Points(n)
        ReDim Preserve tPts(tKeep)
        Points.Points = tPts
    End Sub

    ''' <summary>
    ''' True when inMid lies on the straight line through inPrev and inNext (within
    ''' Tol.PointMerge).
    ''' </summary>
    Friend Shared Function IsStraightThrough(ByVal inPrev As sPoint2D, ByVal inMid As sPoint2D, ByVal inNext As sPoint2D) As Boolean
        If inPrev.CheckOnPoint(inNext) Then Return False
        Return mVectors.PointDistFromRay2D(inMid, inPrev, inNext) <= cApp.Tol.PointMerge
    End Function

    ''' <summary>
    ''' Joins a line that meets either end of this polyline (within Tol.PointMerge), turning it round
    ''' as needed. NotOK when it meets neither end.
    ''' </summary>
    Public Function CheckAndAdd(ByVal inLine As sLine2D) As FunctionResponse
        Return CheckAndAdd(New sPolyLine2D(inLine))
    End Function

    Public Function CheckAndAdd(ByVal inPL As sPolyLine2D) As FunctionResponse
        Dim n As Integer = Points.Count
        Dim m As Integer = inPL.Points.Count
        If n = 0 Or m = 0 Then Return FunctionResponse.NotOK
        Dim tAdd As sPolyLine2D = inPL.Duplicate
        Dim tFirst As sPoint2D = Points.Points(1)
        Dim tLast As sPoint2D = Points.Points(n)

        If tLast.CheckOnPoint(tAdd.Points.Points(m)) And Not tLast.CheckOnPoint(tAdd.Points.Points(1)) Then tAdd.Reverse()
        If tLast.CheckOnPoint(tAdd.Points.Points(1)) Then
            For i As Integer = 2 To m
                Points.Add(tAdd.Points.Points(i))
            Next
            Return FunctionResponse.OK
        End If

        If tFirst.CheckOnPoint(tAdd.Points.Points(1)) Then tAdd.Reverse()
        If tFirst.CheckOnPoint(tAdd.Points.Points(m)) Then
            For i As Integer = m - 1 To 1 Step -1
                Points.InsertPoint(tAdd.Points.Points(i), 1)
            Next
            Return FunctionResponse.OK
        End If
        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' The outline of a band of width inWidth along the chain (inWidth / 2 each side), as a closed
    ''' polyline: the left side from the start, then the right side back, then the first point
    ''' again. Corners are mitred.
    ''' </summary>
    Public Function GetDoubleOffsetPLine(ByVal inWidth As Double) As sPolyLine2D
        Dim n As Integer = Points.Count
        Dim tW(Math.Max(n - 1, 0)) As Double
        For i As Integer = 1 To n - 1
            tW(i) = inWidth
        Next
        Return GetDoubleOffsetPLine(tW)
    End Function

    ''' <summary>
    ''' As above with a width for each segment (1-based, one per segment).
    ''' </summary>
    Public Function GetDoubleOffsetPLine(ByVal inWidths() As Double) As sPolyLine2D
        Dim tPL As sPolyLine2D = Me.Duplicate
        tPL.Points.RemoveDuplicates()
        Dim n As Integer = tPL.Points.Count
        Dim tOut As New sPolyLine2D(0)
        tOut.DrawProps = DrawProps
        tOut.DispTag = DispTag
        tOut.Tag = Tag
        tOut.LevelZ = LevelZ
        If n < 2 Then Return tOut

        Dim tLeft(n - 1) As sLine2D
        Dim tRight(n - 1) As sLine2D
        For i As Integer = 1 To n - 1
            Dim tW As Double = 0
            If inWidths IsNot Nothing AndAlso i <= inWidths.GetUpperBound(0) Then tW = inWidths(i)
            Dim tSeg As New sLine2D(tPL.Points.Points(i), tPL.Points.Points(i + 1))
            tLeft(i) = New sLine2D(tSeg.GetNomalPoint(0, tW / 2), tSeg.GetNomalPoint(1, tW / 2))
            tRight(i) = New sLine2D(tSeg.GetNomalPoint(0, -tW / 2), tSeg.GetNomalPoint(1, -tW / 2))
        Next

        Dim tSide As sPoints2D = OffsetSidePoints(tLeft)
        Dim tOther As sPoints2D = OffsetSidePoints(tRight)
        For i As Integer = 1 To tSide.Count
            tOut.Points.Add(tSide.Points(i))
        Next
        For i As Integer = tOther.Count To 1 Step -1
            tOut.Points.Add(tOther.Points(i))
        Next
        tOut.Points.Add(tSide.Points(1))
        Return tOut
    End Function

    ''' <summary>
    ''' The corner points of one side: the start of the first line, the meeting point of each pair
    ''' of neighbouring lines (their common end when they are parallel), and the end of the last.
    ''' </summary>
    Private Shared Function OffsetSidePoints(ByVal inLines() As sLine2D) As sPoints2D
        Dim n As Integer = inLines.GetUpperBound(0)
        Dim tPts As New sPoints2D(0)
        tPts.Add(inLines(1).Pt1)
        For i As Integer = 1 To n - 1
            Dim tPt As New sPoint2D
            If mVectors.RayIntersection2D(inLines(i), inLines(i + 1), tPt) = LineLineChecks.Intersect Then
                tPts.Add(tPt)
            Else
                tPts.Add(inLines(i).Pt2)
                If Not inLines(i).Pt2.CheckOnPoint(inLines(i + 1).Pt1) Then tPts.Add(inLines(i + 1).Pt1)
            End If
        Next
        tPts.Add(inLines(n).Pt2)
        Return tPts
    End Function
#End Region

#Region "Transforms"
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        Points.Move(inDx, inDy)
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inCx, inCy)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        Points.Scale(inDx, inDy)
    End Sub

    Public Sub MirrorAboutX()
        For i As Integer = 1 To Points.Count
            Points.Points(i).MirrorAboutX()
        Next
    End Sub

    Public Sub MirrorAboutY()
        For i As Integer = 1 To Points.Count
            Points.Points(i).MirrorAboutY()
        Next
    End Sub

    ''' <summary>
    ''' Global axes flip about the origin; local axes about the middle of the polyline's bounds.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Points.FlipAboutAxis(inAxis, True)
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Points.FlipAboutLine(inLine, True)
    End Sub

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        Points.UpdateBounds(inBound)
    End Sub

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        Dim tBnd As New sBounds2D(0)
        UpdateBounds(tBnd)
        Return tBnd
    End Function

    ''' <summary>
    ''' Scales about the lower-left corner of the bounds and moves it onto the rectangle's corner.
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        Dim tBnd As sBounds2D = GetBounds()
        If Not tBnd.IsValid Then Exit Sub
        Dim tSx As Double = 1
        Dim tSy As Double = 1
        If tBnd.Width > 0 Then tSx = inRect.Width / tBnd.Width
        If tBnd.Height > 0 Then tSy = inRect.Height / tBnd.Height
        If inKeepAspect Then
            tSx = Math.Min(tSx, tSy)
            tSy = tSx
        End If
        Move(-tBnd.MinX, -tBnd.MinY)
        Scale(tSx, tSy)
        Move(inRect.X1, inRect.Y1)
    End Sub
#End Region

#Region "Selection and clipping"
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        Dim tPt As New sPoint2D(inX, inY)
        For i As Integer = 1 To Points.Count - 1
            If mVectors.PointDistFromLineSegment2D(tPt, Points.Points(i), Points.Points(i + 1)) <= cApp.Tol.MousePickModel Then
                Selected = True
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when every point is inside the rectangle.
    ''' </summary>
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        If Points.Count = 0 Then Return False
        For i As Integer = 1 To Points.Count
            If Not inRect.CheckPointInside(Points.Points(i)) Then Return False
        Next
        Selected = True
        Return True
    End Function

    ''' <summary>
    ''' Inside keeps the points in the bounds, Outside those out of them, None drops all.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Select Case inRetain
            Case ClipReturnTypes.Inside, ClipReturnTypes.Outside
                For i As Integer = 1 To Points.Count
                    Points.Points(i).Alive = (inBounds.CheckPointInside(Points.Points(i)) = (inRetain = ClipReturnTypes.Inside))
                Next
                Points.Purge()
            Case ClipReturnTypes.None
                Points = New sPoints2D(0)
        End Select
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Select Case inRetain
            Case ClipReturnTypes.Inside, ClipReturnTypes.Outside
                For i As Integer = 1 To Points.Count
                    Points.Points(i).Alive = (inPg.CheckPointInside(Points.Points(i)) = (inRetain = ClipReturnTypes.Inside))
                Next
                Points.Purge()
            Case ClipReturnTypes.None
                Points = New sPoints2D(0)
        End Select
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Clip(New sPolygon2D(inRect), inRetain)
    End Sub
#End Region

#Region "Drawing and files"
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        Dim n As Integer = Points.Count
        If n < 2 Or Not DrawProps.Visible Then Return False
        Dim tPF(n - 1) As PointF
        For i As Integer = 1 To n
            tPF(i - 1) = inViewer.ProjectedToDevice(Points.Points(i))
        Next
        Dim tPen As Pen = DrawProps.GetPen
        inPaper.DrawLines(tPen, tPF)
        tPen.Dispose()
        Return True
    End Function

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        Return inGRF.WritePolyline2D(Me)
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' As sLine2D: the display tag when there is one, otherwise the draw properties.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        If XMLTag = "" Then XMLTag = "Polyline2D"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            If LevelZ <> 0 Then .WriteValueLine("LevelZ", cApp.DblToStr(LevelZ), inTabs + 1)
            If DispTag <> "" Then
                .WriteValueLine("DispTag", DispTag, inTabs + 1)
            Else
                DrawProps.WriteToXML(inFile, inTabs + 1)
            End If
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            Points.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Alive = True
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "LevelZ" : LevelZ = inFile.ValDouble
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                Case "Points2D"
                    Points.ReadFromXML(inFile, "/Points2D")
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#End Region

#Region "iGraphicEntity2D"
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            Return DrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            DrawProps = Value
        End Set
    End Property

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            Return TextProps
        End Get
        Set(ByVal Value As sTextProperties)
            TextProps = Value
        End Set
    End Property

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return DispTag
        End Get
        Set(ByVal Value As String)
            DispTag = Value
        End Set
    End Property

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(ByVal Value As Boolean)
            Alive = Value
        End Set
    End Property

    Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal Value As String)
            Tag = Value
        End Set
    End Property

    Private Property iGraphicEntity2D_Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Return Edited
        End Get
        Set(ByVal Value As Boolean)
            Edited = Value
        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return Nothing
        End Get
        Set(ByVal Value As sArrowHead)
        End Set
    End Property

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            Return Nothing
        End Get
        Set(ByVal Value As sArrowHead)
        End Set
    End Property

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return GrEntityTypes.sPolyLine2D.ToString
    End Function

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
    End Sub

    ''' <summary>
    ''' PartailMatch when the other polyline has the same points in the same or reverse order
    ''' (within Tol.PointMerge), otherwise None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Try
            Dim tPL As sPolyLine2D = CType(obj, sPolyLine2D)
            Dim n As Integer = Points.Count
            If n = 0 Or n <> tPL.Points.Count Then Return ObjectCompareResults.None
            Dim tSame As Boolean = True
            Dim tRev As Boolean = True
            For i As Integer = 1 To n
                If Not Points.Points(i).CheckOnPoint(tPL.Points.Points(i)) Then tSame = False
                If Not Points.Points(i).CheckOnPoint(tPL.Points.Points(n - i + 1)) Then tRev = False
            Next
            If tSame Or tRev Then Return ObjectCompareResults.PartailMatch
        Catch ex As Exception
        End Try
        Return ObjectCompareResults.None
    End Function
#End Region

End Structure
