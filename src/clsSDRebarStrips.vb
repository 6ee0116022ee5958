' Holds the reinforcement strips of a slab design as nested structures: a strip owns segments
' along its centre line, and each segment owns stations giving required, minimum and provided
' steel along its length. Every collection is a 1-based array whose slot 0 is never used, with
' Count equal to the upper bound. Each level writes itself to a cXMLFile as a node. It reads back
' by scanning lines until its own end tag, handing each nested opening tag to the child reader
' with that tag's closing text. Text comparison makes all tag matching in the Select Case blocks
' case-insensitive. Because every type is a Structure, the default Item property hands out copies,
' so in-place edits go through Items.
Option Compare Text

''' <summary>
''' One station on a segment, with required, minimum and provided bottom and top steel and, for a
''' station on a support, the spans on either side. The strip code reads Dist as the distance along
''' the owning segment's centre line from its Pt1.
''' </summary>
Public Structure sSDRebarStripStation
    Dim IDName As String          'Includes layer and index
    Dim Dist As Double
    Dim Width As Double
    Dim AreaConc As Double
    Dim ReqAstB As Double         'required steel for bottom
    Dim ReqAstT As Double         'required steel for top
    Dim AstMinB As Double         'min bottom steel for cracking
    Dim AstMinT As Double         'min top steel for cracking
    Dim AstMinTot As Double
    Dim ProvAstB As Double        'provided steel bottom
    Dim ProvAstT As Double        'provided steel top
    Dim IndexSpanBefore As Integer 'Index of span located before x dist, only where x lies on support
    Dim IndexSpanAfter As Integer 'Index of span located after x dist, only where x lies on support
    Dim Alive As Boolean          'Use for multi-purposes
    ''' <summary>
    ''' Assigning Me copies every field, because the structure holds only numbers, a Boolean and an
    ''' immutable String, so the copy shares nothing that can change in place.
    ''' </summary>
    Public Function Duplicate() As sSDRebarStripStation
        Dim A As New sSDRebarStripStation

        A = Me

        Return A
    End Function
    ''' <summary>
    ''' The argument order is top before bottom for both required and minimum areas, while the
    ''' fields are filled B then T. IDName, AstMinTot, ProvAstB and ProvAstT stay at their defaults.
    ''' </summary>
    Public Sub New(ByVal inX As Double, ByVal inW As Double, ByVal inAc As Double, ByVal inATop As Double, ByVal inABot As Double, ByVal inAMinT As Double, ByVal inAMinB As Double, ByVal inJ1 As Integer, ByVal inJ2 As Integer)
        Alive = True
        Dist = inX                'in distance from model J1
        Width = inW
        AreaConc = inAc
        ReqAstB = inABot
        ReqAstT = inATop
        AstMinB = inAMinB
        AstMinT = inAMinT
        IndexSpanBefore = inJ1
        IndexSpanAfter = inJ2

    End Sub

    ''' <summary>
    ''' The tag names written here are the ones ReadFromXML matches, so renaming a tag on one side
    ''' only stops that field loading. The span indexes go out as Double values.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)
        inFile.WriteValueLine("IDName", IDName, inTabs + 1)
        inFile.WriteValueLine("Dist", cApp.DblToStr(Dist), inTabs + 1)
        inFile.WriteValueLine("W", cApp.DblToStr(Width), inTabs + 1)
        inFile.WriteValueLine("Ac", cApp.DblToStr(AreaConc), inTabs + 1)
        inFile.WriteValueLine("AstB", cApp.DblToStr(ReqAstB), inTabs + 1)
        inFile.WriteValueLine("AstT", cApp.DblToStr(ReqAstT), inTabs + 1)
        inFile.WriteValueLine("MinB", cApp.DblToStr(AstMinB), inTabs + 1)
        inFile.WriteValueLine("MinT", cApp.DblToStr(AstMinT), inTabs + 1)
        inFile.WriteValueLine("MinTot", cApp.DblToStr(AstMinTot), inTabs + 1)
        inFile.WriteValueLine("PAstB", cApp.DblToStr(ProvAstB), inTabs + 1)
        inFile.WriteValueLine("PAstT", cApp.DblToStr(ProvAstT), inTabs + 1)
        inFile.WriteValueLine("IBefore", CDbl(IndexSpanBefore), inTabs + 1)
        inFile.WriteValueLine("IAfter", CDbl(IndexSpanAfter), inTabs + 1)
        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' Reads until a line tagged inEndTag or the end of the file. Fields whose tags never appear
    ''' keep their current values, and unknown tags are passed over.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "IDName" : IDName = inFile.ValString
                Case Is = "Dist" : Dist = inFile.ValDouble
                Case Is = "W" : Width = inFile.ValDouble
                Case Is = "Ac" : AreaConc = inFile.ValDouble
                Case Is = "AstB" : ReqAstB = inFile.ValDouble
                Case Is = "AstT" : ReqAstT = inFile.ValDouble
                Case Is = "MinB" : AstMinB = inFile.ValDouble
                Case Is = "MinT" : AstMinT = inFile.ValDouble
                Case Is = "MinTot" : AstMinTot = inFile.ValDouble
                Case Is = "PAstB" : ProvAstB = inFile.ValDouble
                Case Is = "PAstT" : ProvAstT = inFile.ValDouble
                Case Is = "IBefore" : IndexSpanBefore = inFile.ValInteger
                Case Is = "IAfter" : IndexSpanAfter = inFile.ValInteger
                Case Is = inEndTag
                    Exit Do
            End Select
        Loop
    End Function

End Structure

''' <summary>
''' The list of stations along one segment. New(3) gives Items(0 To 3) and Count 3, with stations in
''' Items(1) to Items(3).
''' </summary>
Public Structure sSDRebarStripPoints
    Dim Items() As sSDRebarStripStation
    ''' <summary>
    ''' Copies slots 1 to Count through each station's Duplicate; slot 0 is left default in the
    ''' copy.
    ''' </summary>
    Public Function Duplicate() As sSDRebarStripPoints
        Dim A As New sSDRebarStripPoints(Count())

        For J As Integer = 1 To Count()
            A.Items(J) = Items(J).Duplicate
        Next

        Return A
    End Function
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    ''' <summary>
    ''' Returns 0 while Items is Nothing, so every For 1 To Count loop is skipped on an empty list.
    ''' </summary>
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' An index outside 1 to Count gives a default station (zeros, Alive False) instead of raising,
    ''' and a set there is ignored. The getter returns a copy, so changing a field of Item(i) does
    ''' not change the stored station.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sSDRebarStripStation
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As sSDRebarStripStation)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pairs each station's Dist with its ReqAstT in station order; Points(1 To N) line up with
    ''' Items(1 To N), and Points(0) stays default.
    ''' </summary>
    Public Function GetTopAstProfile() As sSDAstProfile
        Dim N As Integer = Count()

        Dim A As New sSDAstProfile
        ReDim A.Points(N)

        For I As Integer = 1 To N
            A.Points(I).Dist = Items(I).Dist
            A.Points(I).Req = Items(I).ReqAstT
        Next

        Return A
    End Function
    ''' <summary>
    ''' Same as the top profile but takes ReqAstB.
    ''' </summary>
    Public Function GetBotAstProfile() As sSDAstProfile
        Dim N As Integer = Count()

        Dim A As New sSDAstProfile
        ReDim A.Points(N)

        For I As Integer = 1 To N
            A.Points(I).Dist = Items(I).Dist
            A.Points(I).Req = Items(I).ReqAstB
        Next

        Return A
    End Function
    ''' <summary>
    ''' Each station becomes a "RebarStripPoint" child, which is the tag ReadFromXML counts.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)

        For I As Integer = 1 To Count()
            Items(I).WriteToXML(inFile, inTabs + 1, "RebarStripPoint")
        Next

        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' Starts with 10 slots, grows by 10 when a new point overflows, and trims to N at the end tag.
    ''' With 23 points it grows to 21 at the 11th, to 32 at the 22nd, then trims to 23. If the file
    ''' ends first, no trim happens and Count includes the empty slots.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim N As Integer = 10
        ReDim Items(N)
        N = 0

        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "RebarStripPoint"
                    N = N + 1
                    If N > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(N + 10)
                    End If
                    ' Giving the station reader this line's closing tag makes it stop on its own
                    ' end, so control returns here for the next sibling.
                    Items(N).ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = inEndTag
                    ReDim Preserve Items(N)
                    Exit Do
            End Select
        Loop
    End Function

    'Trying to avoid writing reading XML for this struct
    'just save the high resolution lists to support the text file
    Public ReadOnly Property BotSteelList() As String
        Get
            ' Appends "Dist,ReqAstB," per station, using cApp.DblToStr with 3. N stations give 2N
            ' values, and the string ends with a comma.
            Dim N As Integer = Count()
            Dim Result As String = ""
            For I As Integer = 1 To N
                Result &= cApp.DblToStr(Items(I).Dist, 3) & ","
                Result &= cApp.DblToStr(Items(I).ReqAstB, 3) & ","
            Next

            Return Result
        End Get
    End Property
    Public ReadOnly Property TopSteelList() As String
        Get
            ' Same layout as BotSteelList but with ReqAstT.
            Dim N As Integer = Count()
            Dim Result As String = ""
            For I As Integer = 1 To N
                Result &= cApp.DblToStr(Items(I).Dist, 3) & ","
                Result &= cApp.DblToStr(Items(I).ReqAstT, 3) & ","
            Next

            Return Result
        End Get
    End Property



End Structure

''' <summary>
''' A straight piece of strip from Pt1 to Pt2. It carries left and right half-widths at each end,
''' its outline polygon, support distances measured from Pt1, and its stations.
''' </summary>
Public Structure sSDRebarStripSegment
    Dim IDName As String
    Dim ModelID As String  'Internal tracking ID for
    Dim Outline As sPolygon2D
    Dim Pt1 As sSDRebarStripSegPoint ' Start and end of Ast data
    Dim Pt2 As sSDRebarStripSegPoint ' Start and end of Ast data
    Dim SupportsDist() As Double  'Distance from pt1, indicates start and end of span portion (currently should be in pairs)
    Dim RebarPoints As sSDRebarStripPoints 'These are the points along the length with required steel, changes with every support
    Dim Tag As String

    ''' <summary>
    ''' Outline, SupportsDist and RebarPoints each get their own copy through Duplicate or Clone.
    ''' Pt1 and Pt2 are copied by assignment.
    ''' </summary>
    Public Function Duplicate() As sSDRebarStripSegment
        Dim A As New sSDRebarStripSegment

        A.IDName = IDName
        A.ModelID = ModelID
        A.Outline = Outline.Duplicate()
        A.Pt1 = Pt1
        A.Pt2 = Pt2
        If SupportsDist IsNot Nothing Then A.SupportsDist = CType(SupportsDist.Clone(), Double())
        A.RebarPoints = RebarPoints.Duplicate()
        A.Tag = Tag

        Return A
    End Function
    Public Function GetLength() As Double
        Return Math.Sqrt((Pt2.X - Pt1.X) ^ 2 + (Pt2.Y - Pt1.Y) ^ 2)
    End Function
    Public Function GetCLine() As sLine2D
        Dim A As New sLine2D(Pt1.X, Pt1.Y, Pt2.X, Pt2.Y)

        Return A
    End Function
    ''' <summary>
    ''' Turns a distance measured from Pt1 along the centre line into a plan point;
    ''' FindMaxAstBoundsInBounds uses this to place stations.
    ''' </summary>
    Public Function GetPointForDist(ByVal inX As Double) As sPoint2D
        Return GetCLine.GetPointAtDistanceFromP1(inX)
    End Function
    ''' <summary>
    ''' Interpolates each half-width linearly from Pt1 to Pt2 and adds them. With WLeft 500 to 300,
    ''' WRight 200 to 200, length 1000 and inX 250, UL is 450 and UR is 200, giving 650. A
    ''' zero-length segment falls through and returns 0.
    ''' </summary>
    Public Function GetTotWidthAtX(ByVal inX As Double) As Double

        Dim L As Double = GetCLine.Length()

        If L > 0 Then
            Dim UL As Double = Pt1.WLeft + (Pt2.WLeft - Pt1.WLeft) * inX / L
            Dim UR As Double = Pt1.WRight + (Pt2.WRight - Pt1.WRight) * inX / L
            Return UL + UR
        End If
    End Function
    ''' <summary>
    ''' True only when the left half-widths match at both ends and the right half-widths match too,
    ''' each within 3 through cApp.IsEqual. Otherwise it falls through to False.
    ''' </summary>
    Public Function CheckIsUniformWidth() As Boolean
        Dim Tol As Double = 3
        If cApp.IsEqual(Pt1.WLeft, Pt2.WLeft, Tol) Then
            If cApp.IsEqual(Pt1.WRight, Pt2.WRight, Tol) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Support distances are written from index 1, so slot 0 is never saved. The outline and
    ''' station list follow as nested nodes.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)
        inFile.WriteValueLine("ModelID", ModelID, inTabs + 1)
        inFile.WriteValueLine("IDName", IDName, inTabs + 1)
        inFile.WriteAttributeLine("Pt1", inTabs + 1, _
                                  "Dist", cApp.DblToStr(Pt1.Dist), _
                                  "X", cApp.DblToStr(Pt1.X), _
                                  "Y", cApp.DblToStr(Pt1.Y), _
                                  "WL", cApp.DblToStr(Pt1.WLeft), _
                                  "WR", cApp.DblToStr(Pt1.WRight))
        inFile.WriteAttributeLine("Pt2", inTabs + 1, _
                                  "Dist", cApp.DblToStr(Pt2.Dist), _
                                  "X", cApp.DblToStr(Pt2.X), _
                                  "Y", cApp.DblToStr(Pt2.Y), _
                                  "WL", cApp.DblToStr(Pt2.WLeft), _
                                  "WR", cApp.DblToStr(Pt2.WRight))
        If SupportsDist IsNot Nothing Then
            For J As Integer = 1 To SupportsDist.GetUpperBound(0)
                inFile.WriteValueLine("SegSupDist", cApp.DblToStr(SupportsDist(J)), inTabs + 1)
            Next
        End If
        ' Naming the node "Outline" before writing is what lets ReadFromXML route it to
        ' Outline.ReadFromXML.
        Outline.XMLTag = "Outline"
        Outline.WriteToXML(inFile, inTabs + 1)

        RebarPoints.WriteToXML(inFile, inTabs + 1, "StripPoints")
        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' SupportsDist is pre-sized to 500 and trimmed to the number read at the end tag. A 501st
    ''' "SegSupDist" line raises an index error.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim N As Integer = 0
        ReDim SupportsDist(500)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "ModelID" : ModelID = inFile.ValString
                Case Is = "IDName" : IDName = inFile.ValString
                ' "PT1" matches the "Pt1" that WriteToXML writes because Option Compare Text makes
                ' these comparisons case-insensitive. The attributes are passed on as one
                ' comma-separated pair list.
                Case Is = "PT1" : Pt1.FromAttrPairList(inFile.AttributesPairString(","))
                Case Is = "PT2" : Pt2.FromAttrPairList(inFile.AttributesPairString(","))
                Case Is = "SegSupDist" : N = N + 1 : SupportsDist(N) = inFile.ValDouble

                ' Each nested reader gets its own closing tag and consumes every line up to it.
                Case Is = "Outline" : Outline.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "StripPoints" : RebarPoints.ReadFromXML(inFile, inFile.TagTextEnd)

                Case Is = inEndTag
                    ReDim Preserve SupportsDist(N)
                    Exit Do
            End Select
        Loop
    End Function

    'Trying to avoid writing reading XML for this struct
    'just save the high resolution lists to support the text file
    Public ReadOnly Property BotSteelList() As String
        Get
            Return RebarPoints.BotSteelList
        End Get
    End Property
    Public ReadOnly Property TopSteelList() As String
        Get
            Return RebarPoints.TopSteelList
        End Get

    End Property


End Structure

''' <summary>
''' The list of segments in one strip, with the same 1-based layout, copy and range rules as the
''' station list.
''' </summary>
Public Structure sSDRebarStripSegments
    Dim Items() As sSDRebarStripSegment
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Duplicate() As sSDRebarStripSegments
        Dim A As New sSDRebarStripSegments(Count())

        For J As Integer = 1 To Count()
            A.Items(J) = Items(J).Duplicate
        Next

        Return A
    End Function
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        End If
        Return 0
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDRebarStripSegment
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As sSDRebarStripSegment)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)

        For I As Integer = 1 To Count()
            Items(I).WriteToXML(inFile, inTabs + 1, "Segment")
        Next

        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' Uses the same grow-by-10-then-trim reading as the station list, counting "Segment" children.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim N As Integer = 10
        ReDim Items(N)
        N = 0

        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "Segment"
                    N = N + 1
                    If N > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(N + 10)
                    End If
                    Items(N).ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = inEndTag
                    ReDim Preserve Items(N)
                    Exit Do
            End Select
        Loop
    End Function
End Structure

''' <summary>
''' One reinforcement strip. It holds its layer and design type, its segments in order along the
''' centre line, support distances from the model start, covers and the steel yield strength.
''' </summary>
Public Structure sSDRebarStrip
    Dim IDName As String
    Dim GroupID As Integer
    Dim ModelID As String  'Internal tracking ID for objects, designmoment, reinforcing etc
    Dim LayerID As RebarStripLayerTypes
    Dim DesignType As SlabRegionTypes
    Dim Segments As sSDRebarStripSegments
    Dim SupportsDist() As Double  'Distance from model pt1 of supports that require jumps in band widths
    Dim CoverTop As Double
    Dim CoverBot As Double
    Dim RebarFy As Double
    Dim Tag As String

    ''' <summary>
    ''' Segments are copied deeply through Duplicate, but SupportsDist is assigned directly. The
    ''' copy therefore shares the same array, unlike the segment copy, which clones it.
    ''' </summary>
    Public Function Duplicate() As sSDRebarStrip
        Dim A As New sSDRebarStrip

        A.DesignType = DesignType
        A.LayerID = LayerID
        A.CoverBot = CoverBot
        A.CoverTop = CoverTop
        A.GroupID = GroupID
        A.IDName = IDName
        A.ModelID = ModelID
        A.Segments = Segments.Duplicate
        A.SupportsDist = SupportsDist
        A.Tag = Tag
        A.RebarFy = RebarFy

        Return A
    End Function

    ''' <summary>
    ''' Takes Pt1 of every segment plus Pt2 of the last, so N segments give N+1 vertices. A gap
    ''' between one segment's end and the next one's start is not represented. With no segments,
    ''' index 0 yields a default segment for the only vertex.
    ''' </summary>
    Public Function GetCLPline() As sPolyLine2D

        Dim N As Integer = Segments.Count + 1
        Dim L As New sPolyLine2D(N)

        For I As Integer = 1 To N - 1
            L.Points(I) = Segments(I).Pt1.GetPoint
        Next

        L.Points(N) = Segments(N - 1).Pt2.GetPoint

        Return L
    End Function


    ''' <summary>
    ''' Merges runs of adjacent segments when both are uniform in width, have matching half-widths
    ''' within 6 (compared at Pt1) and have centre-line angles within 2 degrees. The merged list
    ''' replaces Segments, and fewer than two segments leaves it untouched.
    ''' </summary>
    Public Sub CheckAndCombineSegments()
        Dim N As Integer = Segments.Count
        Dim LenTol As Double = 6
        If N > 1 Then
            ' Sized to N because at most N segments survive; J indexes the last kept segment.
            Dim Nkeep As New sSDRebarStripSegments(N)
            Dim J As Integer = 1
            Nkeep.Items(J) = Segments(1).Duplicate

            For I As Integer = 2 To N
                'First check matching widths
                Dim Trans As Boolean = False
                If Segments(I).CheckIsUniformWidth Then
                    ' The comparison is against kept segment J, which may already hold earlier
                    ' merges, so a run of three matching segments collapses into one.
                    If Nkeep(J).CheckIsUniformWidth Then
                        If cApp.IsEqual(Segments(I).Pt1.WLeft, Nkeep(J).Pt1.WLeft, LenTol) Then
                            If cApp.IsEqual(Segments(I).Pt1.WRight, Nkeep(J).Pt1.WRight, LenTol) Then
                                Dim A1 As Double = Nkeep(J).GetCLine.AngleDeg
                                Dim A2 As Double = Segments(I).GetCLine.AngleDeg
                                If cApp.IsEqual(A1, A2, 2) Then
                                    Trans = True
                                End If
                            End If
                        End If
                    End If
                End If

                If Trans Then 'Combine by extending length of J and append I data to J
                    ' L1 is read before Pt2 moves, so it is the length before extension and the
                    ' offset for everything appended. With a 4000-long kept segment, an incoming
                    ' station at 500 becomes 4500 and a support at 1200 becomes 5200.
                    Dim L1 As Double = Nkeep(J).GetCLine.Length
                    ' Writes through Nkeep.Items, because Nkeep(J) returns a copy and changing a
                    ' field of that copy would not reach the array.
                    Nkeep.Items(J).Pt2 = Segments(I).Pt2
                    'Now increase points array
                    Dim M As Integer = Nkeep(J).RebarPoints.Count
                    Dim N2 As Integer = Segments(I).RebarPoints.Count
                    ' Preserve keeps the M existing stations, and slots M+1 to M+N2 receive
                    ' segment I's stations in order.
                    ReDim Preserve Nkeep.Items(J).RebarPoints.Items(M + N2)

                    For K As Integer = 1 To N2
                        Nkeep.Items(J).RebarPoints.Items(M + K) = Segments(I).RebarPoints(K)
                        ' Shifts the copy already stored in the array, leaving segment I's own
                        ' station unchanged.
                        Nkeep.Items(J).RebarPoints.Items(M + K).Dist = Nkeep.Items(J).RebarPoints.Items(M + K).Dist + L1
                    Next
                    'Append the support distances of I, shifted by the kept length
                    If Segments(I).SupportsDist IsNot Nothing Then
                        Dim S1 As Integer = 0
                        ' S1 stays 0 when the kept segment has no supports, so segment I's
                        ' distances fill from index 1.
                        If Nkeep.Items(J).SupportsDist IsNot Nothing Then S1 = Nkeep.Items(J).SupportsDist.GetUpperBound(0)
                        Dim S2 As Integer = Segments(I).SupportsDist.GetUpperBound(0)
                        ReDim Preserve Nkeep.Items(J).SupportsDist(S1 + S2)
                        For K As Integer = 1 To S2
                            Nkeep.Items(J).SupportsDist(S1 + K) = Segments(I).SupportsDist(K) + L1
                        Next
                    End If
                Else
                    J = J + 1
                    ' A segment that does not match starts a new kept entry; J never exceeds N, so
                    ' the default setter is always in range here.
                    Nkeep(J) = Segments(I).Duplicate
                End If
            Next
            ' Trims the unused tail, leaving exactly J segments.
            ReDim Preserve Nkeep.Items(J)
            Segments = Nkeep
        End If

    End Sub

    ''' <summary>
    ''' Gives every segment its Outline: the band from Pt1 to Pt2, WLeft to the left of the centre
    ''' line and WRight to its right, cut to the outline of the slab under the middle of the
    ''' centre line when there is one.
    ''' </summary>
    Public Sub GenerateSegmentsOutline(ByVal inSlabs As sSDSlabOutlines)
        For I As Integer = 1 To Segments.Count
            With Segments.Items(I)
                Dim L As sLine2D = .GetCLine
                Dim Len As Double = L.Length
                ' A zero-length segment keeps whatever Outline it already had.
                If Len > 0 Then
                    ' Unit normal pointing to the left of the centre line.
                    Dim NX As Double = -(.Pt2.Y - .Pt1.Y) / Len
                    Dim NY As Double = (.Pt2.X - .Pt1.X) / Len
                    Dim Pts(5) As sPoint2D
                    ' Corners run along the right side from Pt1 to Pt2, then back along the left
                    ' side, and close by repeating Pts(1); Pts(0) is unused. In the example above,
                    ' WRight 200 puts Pts(1) at (0,-200), and WLeft 300 puts Pts(4) at (0,300).
                    Pts(1) = New sPoint2D(.Pt1.X - NX * .Pt1.WRight, .Pt1.Y - NY * .Pt1.WRight)
                    Pts(2) = New sPoint2D(.Pt2.X - NX * .Pt2.WRight, .Pt2.Y - NY * .Pt2.WRight)
                    Pts(3) = New sPoint2D(.Pt2.X + NX * .Pt2.WLeft, .Pt2.Y + NY * .Pt2.WLeft)
                    Pts(4) = New sPoint2D(.Pt1.X + NX * .Pt1.WLeft, .Pt1.Y + NY * .Pt1.WLeft)
                    Pts(5) = Pts(1)
                    .Outline = New sPolygon2D(Pts)
                    ' Only the first slab whose mid-plane holds the centre-line midpoint is used,
                    ' and only the first clipped piece is kept. With no such slab, the band stays
                    ' uncut.
                    For J As Integer = 1 To inSlabs.Count
                        If inSlabs(J).MidPlane.CheckPointInside(L.GetMidPoint) Then
                            Dim Clip As sPolygons2D = inSlabs(J).MidPlane.ClipPolygon(.Outline)
                            If Clip.Count > 0 Then .Outline = Clip(1)
                            Exit For
                        End If
                    Next J
                End If
            End With
        Next I
    End Sub

    ''' <summary>
    ''' Tests just each segment's two ends and its midpoint. A segment passing through the bounds
    ''' with all three points outside is not reported.
    ''' </summary>
    Public Function CheckCrossesBounds(ByVal inBounds As sBounds2D) As Boolean
        'Check all dist points are in | cross bounds
        For I As Integer = 1 To Segments.Count
            Dim L As sLine2D = Segments.Items(I).GetCLine
            If inBounds.CheckPointInside(L.Pt1) Or inBounds.CheckPointInside(L.GetMidPoint) Or inBounds.CheckPointInside(L.Pt2) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Gathers the required steel of the stations lying inside inB into a bounds value: the X range
    ''' holds bottom steel and the Y range top steel. The starting values come from sBounds2D(0) and
    ''' take part in every Min and Max. If no station falls inside, the result is that starting
    ''' value.
    ''' </summary>
    Public Function FindMaxAstBoundsInBounds(ByVal inB As sBounds2D) As sBounds2D
        'Check and order min/max B and T astmin
        Dim B As New sBounds2D(0)

        For I As Integer = 1 To Segments.Count
            Dim RPoint As sSDRebarStripStation
            For J As Integer = 1 To Segments(I).RebarPoints.Count
                RPoint = Segments(I).RebarPoints(J)

                ' Each station is placed by its Dist along its own segment's centre line, not
                ' along the whole strip.
                If inB.CheckPointInside(Segments(I).GetPointForDist(RPoint.Dist)) Then
                    B.MinX = Math.Min(B.MinX, RPoint.ReqAstB)
                    B.MaxX = Math.Max(B.MaxX, RPoint.ReqAstB)
                    B.MinY = Math.Min(B.MinY, RPoint.ReqAstT)
                    B.MaxY = Math.Max(B.MaxY, RPoint.ReqAstT)
                End If
            Next
        Next

        Return B
    End Function

    ''' <summary>
    ''' LayerID is written as a number and DesignType by name. ReadFromXML parses both with
    ''' Enum.Parse, which accepts a name or a numeric string.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteNodeStart(inTag, inTabs)
        inFile.WriteValueLine("ModelID", ModelID, inTabs + 1)
        inFile.WriteValueLine("GroupID", CDbl(GroupID), inTabs + 1)
        inFile.WriteValueLine("IDName", IDName, inTabs + 1)
        inFile.WriteValueLine("LayerID", CDbl(LayerID), inTabs + 1)
        inFile.WriteValueLine("DsnType", DesignType.ToString, inTabs + 1)
        inFile.WriteValueLine("CovTop", cApp.DblToStr(CoverTop), inTabs + 1)
        inFile.WriteValueLine("CovBot", cApp.DblToStr(CoverBot), inTabs + 1)
        inFile.WriteValueLine("RebarFy", cApp.DblToStr(RebarFy), inTabs + 1)

        If SupportsDist IsNot Nothing Then
            For J As Integer = 1 To SupportsDist.GetUpperBound(0)
                inFile.WriteValueLine("SupDist", cApp.DblToStr(SupportsDist(J)), inTabs + 1)
            Next
        End If
        Segments.WriteToXML(inFile, inTabs + 1, "Segments")
        inFile.WriteNodeEnd(inTag, inTabs)
    End Function
    ''' <summary>
    ''' SupportsDist has the same 500-value limit and end-tag trim as the segment reader.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim N As Integer = 0
        ReDim SupportsDist(500)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "ModelID" : ModelID = inFile.ValString
                Case Is = "IDName" : IDName = inFile.ValString
                Case Is = "GroupID" : GroupID = inFile.ValInteger
                Case Is = "LayerID"
                    ' A value that Enum.Parse rejects falls back to StripA. Assigning its Object
                    ' result relies on implicit conversion.
                    Try : LayerID = [Enum].Parse(GetType(RebarStripLayerTypes), inFile.ValString)
                    Catch ex As Exception : LayerID = RebarStripLayerTypes.StripA : End Try
                Case Is = "CovTop" : CoverTop = inFile.ValDouble
                Case Is = "CovBot" : CoverBot = inFile.ValDouble
                Case Is = "RebarFy" : RebarFy = inFile.ValDouble
                Case Is = "DsnType"
                    ' A design type that cannot be parsed falls back to ColStrip.
                    Try : DesignType = [Enum].Parse(GetType(SlabRegionTypes), inFile.ValString)
                    Catch ex As Exception : DesignType = SlabRegionTypes.ColStrip : End Try
                Case Is = "SupDist" : N = N + 1 : SupportsDist(N) = inFile.ValDouble
                Case Is = "Segments" : Segments.ReadFromXML(inFile, inFile.TagTextEnd)

                Case Is = inEndTag
                    ReDim Preserve SupportsDist(N)
                    Exit Do
            End Select
        Loop
    End Function
End Structure

''' <summary>
''' The top-level list of strips, with the same 1-based layout and range rules as the other lists.
''' </summary>
Public Structure sSDRebarStrips
    Dim Items() As sSDRebarStrip
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        End If
        Return 0
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDRebarStrip
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As sSDRebarStrip)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For I As Integer = 1 To Count()
                Items(I).WriteToXML(inFile, inTabs + 1, "RebarStrip")
            Next
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Uses the same grow-by-10-then-trim reading, counting "RebarStrip" children.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim N As Integer = 10
        ReDim Items(N)
        N = 0

        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case Is = "RebarStrip"
                    N = N + 1
                    If N > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(N + 10)
                    End If
                    Items(N).ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = inEndTag
                    ReDim Preserve Items(N)
                    Exit Do
            End Select
        Loop
    End Function

    'Trying to avoid writing reading XML for this struct
    'just save the high resolution lists to support the text file
    Public ReadOnly Property BotSteelList() As String
        Get
            Dim N As Integer = Count()
            Dim Result As String = ""

            Return Result
        End Get
    End Property

End Structure
