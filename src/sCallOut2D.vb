Option Compare Text

''' <summary>
''' A callout: a leader through Points and a text (TextPt) at its first point. For a text pointer
''' (also multi-point and loop callouts) Points(1) is the text end and the last point is the mark,
''' the point that is called out, where ArrowEnd is drawn (ArrowStart is drawn at Points(1)). A
''' two-dot callout has its dots at Points 1 and 2, joined to the dimension-like line from Points 3
''' to 4 that carries the text. An extent callout runs from Points(1) to Points(2) with arrows
''' (Extents) or dots (ExtentWithDots); its text sits at TextOffset, given as fractions of the
''' extent length along and across it. PtsPrev are the points before editing.
''' </summary>
Public Structure sCallOut2D
    Implements iGraphicEntity2D

    ''' <summary>
    ''' IDName, DispTag and Tag are written to XML only when they are not empty. On reading, a
    ''' missing one keeps whatever the structure already held.
    ''' </summary>
    Public IDName As String
    Public Points As sPoints2D
    Public PtsPrev As sPoints2D
    Public TextPt As sTextBox
    Public TextOffset As sPoint2D
    ''' <summary>
    ''' Picks how Points are read everywhere else: MarkPt, PlaceText, Draw2D and WriteToGraphicFile
    ''' each branch on it. New(inText, inPts) changes it to MultiPoint for more than two points, and
    ''' MakeTwoDotCall sets TwoDotCall.
    ''' </summary>
    Public COType As CallOutTypes
    Public DrawProps As sDrawProperties
    Public DispTag As String
    Public Tag As String
    Public Alive As Boolean
    Public Selected As Boolean
    Public PointsGlobal As Boolean
    ''' <summary>
    ''' Name of the XML node. WriteToXML falls back to "Callout" when it is empty, and ReadFromXML
    ''' also stops on the closing form of this name.
    ''' </summary>
    Public XMLTag As String
    ''' <summary>
    ''' Only the default (leader) branch of Draw2D draws these two heads. WriteToGraphicFile writes
    ''' only the end one.
    ''' </summary>
    Private myArrowStart As sArrowHead
    Private myArrowEnd As sArrowHead
    Private myEdited As Boolean

#Region " Constructors "
    ''' <summary>
    ''' A text pointer with only its text; the points are added later.
    ''' </summary>
    Public Sub New(ByVal inText As String)
        TextPt = New sTextBox(inText)
        ' Both point sets start with a count of 0. Until points are added, MarkPt falls back to
        ' the text's reference point, PlaceText leaves the text where it is, and SelectInRectangle
        ' returns False.
        Points = New sPoints2D(0)
        PtsPrev = New sPoints2D(0)
        COType = CallOutTypes.TextPointer
        ' Black at width 1. MakeTwoDotCall uses the same default when it finds a zero line width.
        DrawProps = New sDrawProperties(Color.Black, 1)
        myArrowStart = New sArrowHead(ArrowHeadTypes.None)
        myArrowEnd = New sArrowHead(ArrowHeadTypes.Circle)
        ' Half way along the extent and nothing across it. PlaceText reads this only for Extents
        ' and ExtentWithDots, and ReadFromXML uses the same values for a missing attribute.
        TextOffset = MakePoint(0.5, 0)
        DispTag = ""
        Tag = ""
        IDName = ""
        Alive = True
        XMLTag = "Callout"
    End Sub

    ''' <summary>
    ''' A text pointer marking (inX, inY): the leader rises by inDy to the elbow and runs inDx
    ''' across to the text, so Points are (inX + inDx, inY + inDy), (inX, inY + inDy), (inX, inY).
    ''' </summary>
    Public Sub New(ByVal inText As String, ByVal inX As Double, ByVal inY As Double, ByVal inDx As Double, ByVal inDy As Double)
        ' The text-only constructor runs first and sets every default, so only the points and text
        ' position are set here. Example: inX=10, inY=5, inDx=3, inDy=2 gives the text end (13,7),
        ' the elbow (10,7) and the mark (10,5).
        Me.New(inText)
        Points = New sPoints2D(3)
        Points.Points(1) = MakePoint(inX + inDx, inY + inDy)
        Points.Points(2) = MakePoint(inX, inY + inDy)
        Points.Points(3) = MakePoint(inX, inY)
        PtsPrev = Points.Duplicate
        ' With these points, a positive inDx puts Points(1) right of Points(2), so PlaceText picks
        ' Left alignment when the current alignment is one it may change.
        Call PlaceText()
    End Sub

    ''' <summary>
    ''' A leader through the given points, text at the first and mark at the last.
    ''' </summary>
    Public Sub New(ByVal inText As String, ByVal inPts As sPoints2D)
        Me.New(inText)
        ' An empty inPts leaves Count at 0, so PlaceText exits and MarkPt uses the text's
        ' reference point. Two points keep the TextPointer type.
        Points = inPts.Duplicate
        If Points.Count > 2 Then COType = CallOutTypes.MultiPoint
        PtsPrev = Points.Duplicate
        Call PlaceText()
    End Sub

    ''' <summary>
    ''' Every point this structure creates passes through here so that Alive is True; a bare
    ''' sPoint2D would have it False.
    ''' </summary>
    Private Shared Function MakePoint(ByVal inX As Double, ByVal inY As Double) As sPoint2D
        Dim tPt As sPoint2D
        tPt.X = inX
        tPt.Y = inY
        tPt.Alive = True
        Return tPt
    End Function
#End Region

#Region " Geometry "
    ''' <summary>
    ''' The mark: the last point of the leader (for two-dot and extent callouts the first dot).
    ''' </summary>
    Public ReadOnly Property MarkPt() As sPoint2D
        Get
            Dim tN As Integer = Points.Count
            ' With no points the text's reference point stands in, so GetBounds, Clip and
            ' CompareTo still have a location to work with.
            If tN = 0 Then Return TextPt.RefPoint
            Select Case COType
                Case CallOutTypes.TwoDotCall, CallOutTypes.Extents, CallOutTypes.ExtentWithDots
                    Return Points.Points(1)
                Case Else
                    Return Points.Points(tN)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Makes this a two-dot callout: dots at inPt1 and inPt2, and the text line between the two
    ''' points shifted by (inDx, inDy).
    ''' </summary>
    Public Sub MakeTwoDotCall(ByVal inText As String, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inDx As Double, ByVal inDy As Double)
        ' A new text box is made only when the font name is empty, as for a callout not set up
        ' through New. Otherwise the existing text properties are kept and only the text is
        ' replaced.
        If TextPt.TextProps.FontName = "" Then TextPt = New sTextBox(inText)
        TextPt.Text = inText
        COType = CallOutTypes.TwoDotCall
        Points = New sPoints2D(4)
        Points.Points(1) = inPt1
        Points.Points(2) = inPt2
        ' The text line is the dot line shifted by (inDx, inDy), so it stays parallel. Example:
        ' dots (0,0) and (4,0) with inDx=0, inDy=2 give (0,2) and (4,2).
        Points.Points(3) = MakePoint(inPt1.X + inDx, inPt1.Y + inDy)
        Points.Points(4) = MakePoint(inPt2.X + inDx, inPt2.Y + inDy)
        PtsPrev = Points.Duplicate
        ' These defaults matter when this is called on a structure that never went through a
        ' constructor.
        If XMLTag = "" Then XMLTag = "Callout"
        If DrawProps.LineWidth = 0 Then DrawProps = New sDrawProperties(Color.Black, 1)
        Alive = True
        Call PlaceText()
    End Sub

    ''' <summary>
    ''' The same two-dot callout with the text line given by its two end points.
    ''' </summary>
    Public Sub MakeTwoDotCall(ByVal inText As String, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D, ByVal inPt4 As sPoint2D)
        ' The offset from inPt1 to inPt3 is passed as the shift, which makes Points(3) equal
        ' inPt3. Points(4) is then replaced by inPt4, so the text line need not be parallel to the
        ' dots.
        MakeTwoDotCall(inText, inPt1, inPt2, inPt3.X - inPt1.X, inPt3.Y - inPt1.Y)
        Points.Points(4) = inPt4
        ' The inner call already stored PtsPrev and placed the text. Both are repeated because
        ' Points(4) changed after that.
        PtsPrev = Points.Duplicate
        Call PlaceText()
    End Sub

    ''' <summary>
    ''' Sets where the text goes for the callout type: at the leader's first point (aligned away
    ''' from the leader), at the middle of the line from Points 3 to 4, or at TextOffset along the
    ''' extent.
    ''' </summary>
    Public Sub PlaceText()
        Dim tN As Integer = Points.Count
        If tN = 0 Then Exit Sub
        Select Case COType
            Case CallOutTypes.TwoDotCall
                ' A two-dot callout with fewer than four points keeps its text where it was.
                If tN >= 4 Then
                    TextPt.RefPoint = MakePoint((Points.Points(3).X + Points.Points(4).X) / 2, (Points.Points(3).Y + Points.Points(4).Y) / 2)
                End If
            Case CallOutTypes.Extents, CallOutTypes.ExtentWithDots
                If tN >= 2 Then
                    Dim tDx As Double = Points.Points(2).X - Points.Points(1).X
                    Dim tDy As Double = Points.Points(2).Y - Points.Points(1).Y
                    ' TextOffset.X runs along Points(1)→Points(2) and TextOffset.Y runs a quarter
                    ' turn counterclockwise from it. Example: (0,0)→(10,0) with offset (0.5, 0.1)
                    ' puts the text at (5,1). For (0,0)→(0,10) it goes to (-1,5).
                    TextPt.RefPoint = MakePoint(Points.Points(1).X + TextOffset.X * tDx - TextOffset.Y * tDy, _
                                                Points.Points(1).Y + TextOffset.X * tDy + TextOffset.Y * tDx)
                End If
            Case Else
                TextPt.RefPoint = Points.Points(1)
                If tN >= 2 Then
                    ' Centred or other alignments are left alone. Since Left and Right are
                    ' themselves in this set, the choice is re-made on every call and follows the
                    ' leader when it is flipped or dragged.
                    If TextPt.TextProps.HAlign = HorAlignTypes.FullAuto Or TextPt.TextProps.HAlign = HorAlignTypes.None Or _
                       TextPt.TextProps.HAlign = HorAlignTypes.Left Or TextPt.TextProps.HAlign = HorAlignTypes.Right Then
                        ' The leader arriving from the left (Points(1) at or right of Points(2))
                        ' gives Left alignment, so the text runs away from the leader. Example:
                        ' Points(1) (13,7), Points(2) (10,7) gives Left.
                        If Points.Points(1).X >= Points.Points(2).X Then
                            TextPt.TextProps.HAlign = HorAlignTypes.Left
                        Else
                            TextPt.TextProps.HAlign = HorAlignTypes.Right
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Inside and OnBoudary both keep an inside mark, and Outside keeps an outside one. Any other
    ''' value keeps everything. Callers only ever set Alive to False from this, never back to True.
    ''' </summary>
    Private Shared Function ClipKeeps(ByVal inInside As Boolean, ByVal inRetain As ClipReturnTypes) As Boolean
        Select Case inRetain
            Case ClipReturnTypes.Inside, ClipReturnTypes.OnBoudary
                Return inInside
            Case ClipReturnTypes.Outside
                Return Not inInside
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Projects the point onto the segment with the parameter clamped to 0..1, so points beyond an
    ''' end measure to that end. A zero-length segment measures to inP1. Example: (0,0)–(10,0)
    ''' against (12,3) clamps 1.2 to 1 and gives 3.606.
    ''' </summary>
    Private Shared Function SegmentDistance(ByVal inP1 As sPoint2D, ByVal inP2 As sPoint2D, ByVal inX As Double, ByVal inY As Double) As Double
        Dim tDx As Double = inP2.X - inP1.X, tDy As Double = inP2.Y - inP1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        Dim tT As Double = 0
        If tL2 > 0 Then tT = Math.Max(0, Math.Min(1, ((inX - inP1.X) * tDx + (inY - inP1.Y) * tDy) / tL2))
        Return Math.Sqrt((inP1.X + tT * tDx - inX) ^ 2 + (inP1.Y + tT * tDy - inY) ^ 2)
    End Function

    ''' <summary>
    ''' Degrees counterclockwise from +X, between -180 and 180. Example: (0,0) to (0,1) gives 90.
    ''' </summary>
    Private Shared Function AngleOf(ByVal inFrom As sPoint2D, ByVal inTo As sPoint2D) As Double
        Return Math.Atan2(inTo.Y - inFrom.Y, inTo.X - inFrom.X) * 180 / Math.PI
    End Function
#End Region

#Region " Drawing "
    ''' <summary>
    ''' Draws the leader, the arrows or dots for the callout type, and the text.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        ' A dead callout draws nothing and returns False. Every other path returns True.
        If Not Alive Then Return False
        Dim tN As Integer = Points.Count
        ' Re-placing the text first means it follows points edited since the last draw.
        Call PlaceText()
        ' With fewer than two points no lines or heads are drawn, but the text is still drawn
        ' below.
        If tN >= 2 And DrawProps.Visible Then
            Dim tPen As Pen = DrawProps.GetPen
            Dim tBrush As Brush = New SolidBrush(DrawProps.LineColor)
            Dim tDot As New sArrowHead(ArrowHeadTypes.Circle)
            ' The device array is zero-based while Points is one-based, hence the i - 1 offset.
            Dim tP(tN - 1) As PointF
            For i As Integer = 1 To tN
                tP(i - 1) = inViewer.ProjectedToDevice(Points.Points(i))
            Next
            Select Case COType
                Case CallOutTypes.TwoDotCall
                    If tN >= 4 Then
                        ' Each dot is joined to its end of the text line, and then the text line
                        ' itself is drawn.
                        inPaper.DrawLine(tPen, tP(0), tP(2))
                        inPaper.DrawLine(tPen, tP(1), tP(3))
                        inPaper.DrawLine(tPen, tP(2), tP(3))
                    End If
                    tDot.Draw2D(inPaper, inViewer, Points.Points(1), False, 0, DrawProps.LineColor, tPen, tBrush)
                    tDot.Draw2D(inPaper, inViewer, Points.Points(2), False, 0, DrawProps.LineColor, tPen, tBrush)
                Case CallOutTypes.Extents, CallOutTypes.ExtentWithDots
                    inPaper.DrawLine(tPen, tP(0), tP(1))
                    If COType = CallOutTypes.ExtentWithDots Then
                        tDot.Draw2D(inPaper, inViewer, Points.Points(1), False, 0, DrawProps.LineColor, tPen, tBrush)
                        tDot.Draw2D(inPaper, inViewer, Points.Points(2), False, 0, DrawProps.LineColor, tPen, tBrush)
                    Else
                        Dim tA As New sArrowHead(ArrowHeadTypes.Triangle)
                        ' Each head's angle points from the other end toward its own, so the
                        ' triangles face outward. Every Draw2D call here negates the angle, while
                        ' WriteToGraphicFile passes it unnegated.
                        tA.Draw2D(inPaper, inViewer, Points.Points(1), False, -AngleOf(Points.Points(2), Points.Points(1)), DrawProps.LineColor, tPen, tBrush)
                        tA.Draw2D(inPaper, inViewer, Points.Points(2), False, -AngleOf(Points.Points(1), Points.Points(2)), DrawProps.LineColor, tPen, tBrush)
                    End If
                Case Else
                    ' One polyline through every projected point, in order.
                    inPaper.DrawLines(tPen, tP)
                    If myArrowEnd.HeadType <> ArrowHeadTypes.None Then
                        ' The end head is turned along the last segment and the start head along
                        ' the first.
                        myArrowEnd.Draw2D(inPaper, inViewer, Points.Points(tN), False, -AngleOf(Points.Points(tN - 1), Points.Points(tN)), DrawProps.LineColor, tPen, tBrush)
                    End If
                    If myArrowStart.HeadType <> ArrowHeadTypes.None Then
                        myArrowStart.Draw2D(inPaper, inViewer, Points.Points(1), False, -AngleOf(Points.Points(2), Points.Points(1)), DrawProps.LineColor, tPen, tBrush)
                    End If
            End Select
            tPen.Dispose()
            tBrush.Dispose()
        End If
        If COType = CallOutTypes.TwoDotCall And tN >= 4 Then
            ' The text of a two-dot callout is written along its line, above it. Its rectangle
            ' (DrawnRect, unturned about the line's middle) is kept also while the text is hidden.
            Dim tTP As sTextProperties = TextPt.TextProps
            ' Automatic or absent vertical alignment is treated as Top for measuring and drawing,
            ' so the text sits above the line.
            If tTP.VAlign = VerAlignTypes.FullAuto Or tTP.VAlign = VerAlignTypes.None Then tTP.VAlign = VerAlignTypes.Top
            Dim tFont As Font = tTP.GetFont
            Dim tSize As SizeF = inPaper.MeasureString(TextPt.GetDisplayText, tFont)
            ' The drawn rectangle is measured in device units from the displayed text and its
            ' font, starting at the device position of the reference point.
            TextPt.SetDrawnRect(inViewer, tTP.GetTextStartPoint(inViewer.ProjectedToDevice(TextPt.RefPoint), tSize), tSize)
            tFont.Dispose()
            Dim tL As sLine2D
            tL.Pt1 = Points.Points(3)
            tL.Pt2 = Points.Points(4)
            If TextPt.Alive And TextPt.TextProps.Visible Then inViewer.DrawTextAlongLine(inPaper, TextPt.GetDisplayText, tTP, tL)
        Else
            TextPt.Draw2D(inPaper, inViewer)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the leader with its end arrow and the text.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        ' A dead callout writes nothing and still reports OK.
        If Not Alive Then Return FunctionResponse.OK
        Dim tN As Integer = Points.Count
        Call PlaceText()
        If tN >= 2 Then
            Select Case COType
                Case CallOutTypes.TwoDotCall, CallOutTypes.Extents, CallOutTypes.ExtentWithDots
                    Dim tPairs(,) As Integer
                    If COType = CallOutTypes.TwoDotCall And tN >= 4 Then
                        ' The indices are one-based into Points: the two legs and then the text
                        ' line. The extent types write only the line from 1 to 2.
                        tPairs = New Integer(,) {{1, 3}, {2, 4}, {3, 4}}
                    Else
                        tPairs = New Integer(,) {{1, 2}}
                    End If
                    For k As Integer = 0 To tPairs.GetUpperBound(0)
                        Dim tL As sLine2D
                        tL.Pt1 = Points.Points(tPairs(k, 0))
                        tL.Pt2 = Points.Points(tPairs(k, 1))
                        tL.DrawProps = DrawProps
                        tL.DispTag = DispTag
                        tL.Alive = True
                        inGRF.WriteLine2D(tL)
                    Next
                    Dim tDot As New sArrowHead(ArrowHeadTypes.Circle)
                    ' Each of the three types gets circle dots at its first two points here.
                    inGRF.WriteArrowHead(tDot, Points.Points(1), False, 0, DrawProps)
                    inGRF.WriteArrowHead(tDot, Points.Points(2), False, 0, DrawProps)
                Case Else
                    ' A separate line is written for each consecutive pair of points.
                    For i As Integer = 1 To tN - 1
                        Dim tL As sLine2D
                        tL.Pt1 = Points.Points(i)
                        tL.Pt2 = Points.Points(i + 1)
                        tL.DrawProps = DrawProps
                        tL.DispTag = DispTag
                        tL.Alive = True
                        inGRF.WriteLine2D(tL)
                    Next
                    If myArrowEnd.HeadType <> ArrowHeadTypes.None Then
                        ' Only the end head is written; ArrowStart is not.
                        inGRF.WriteArrowHead(myArrowEnd, Points.Points(tN), False, AngleOf(Points.Points(tN - 1), Points.Points(tN)), DrawProps)
                    End If
            End Select
        End If
        ' These settings remain on TextPt after the call. The text box's own write result becomes
        ' the result of the whole function.
        TextPt.DrawProps = DrawProps
        TextPt.DrawProps.Visible = False
        TextPt.DispTag = DispTag
        Return TextPt.WriteToGraphicFile(inGRF)
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        ' Reads nothing and reports None.
        Return FunctionResponse.None
    End Function
#End Region

#Region " Interface properties "
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return "sCallOut2D"
    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(ByVal value As Boolean)
            Alive = value
        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Return myEdited
        End Get
        Set(ByVal value As Boolean)
            myEdited = value
        End Set
    End Property

    ''' <summary>
    ''' Private under another name because the public field Tag already uses that name. Callers
    ''' reach it only through the interface.
    ''' </summary>
    Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal value As String)
            Tag = value
        End Set
    End Property

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return DispTag
        End Get
        Set(ByVal value As String)
            DispTag = value
        End Set
    End Property

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            Return DrawProps
        End Get
        Set(ByVal value As sDrawProperties)
            DrawProps = value
        End Set
    End Property

    ''' <summary>
    ''' The properties of the callout text.
    ''' </summary>
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            ' Reads and writes TextPt's properties directly, so changes apply to the callout text.
            Return TextPt.TextProps
        End Get
        Set(ByVal value As sTextProperties)
            TextPt.TextProps = value
        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return myArrowStart
        End Get
        Set(ByVal value As sArrowHead)
            myArrowStart = value
        End Set
    End Property

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            Return myArrowEnd
        End Get
        Set(ByVal value As sArrowHead)
            myArrowEnd = value
        End Set
    End Property
#End Region

#Region " Bounds and selection "
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        ' The box is seeded at the mark rather than left empty. A dead callout (UpdateBounds then
        ' does nothing) or one without points still yields a valid, zero-size box there.
        Dim tB As New sBounds2D(0)
        Dim tPt As sPoint2D = MarkPt
        tB.MinX = tPt.X : tB.MaxX = tPt.X : tB.MinY = tPt.Y : tB.MaxY = tPt.Y
        Call UpdateBounds(tB)
        Return tB
    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        If Not Alive Then Exit Sub
        ' Widens field by field without the validity check in sBounds2D.Update, so an empty
        ' inBound is replaced by the first point.
        For i As Integer = 1 To Points.Count
            inBound.MinX = Math.Min(inBound.MinX, Points.Points(i).X)
            inBound.MinY = Math.Min(inBound.MinY, Points.Points(i).Y)
            inBound.MaxX = Math.Max(inBound.MaxX, Points.Points(i).X)
            inBound.MaxY = Math.Max(inBound.MaxY, Points.Points(i).Y)
        Next
        ' The text is placed before it is measured, so its bounds match the current points. It
        ' counts only when alive and not empty.
        Call PlaceText()
        If TextPt.Alive And TextPt.Text <> "" Then TextPt.UpdateBounds(inBound)
    End Sub

    ''' <summary>
    ''' A hit on a leader segment (within the mouse pick tolerance) or on the text.
    ''' </summary>
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        ' Tests each consecutive pair of Points as a segment within cApp.Tol.MousePickModel, and
        ' the first hit wins. Selected is set on a hit and never cleared here.
        Dim tTol As Double = cApp.Tol.MousePickModel
        For i As Integer = 1 To Points.Count - 1
            If SegmentDistance(Points.Points(i), Points.Points(i + 1), inX, inY) <= tTol Then
                Selected = True
                Return True
            End If
        Next
        Call PlaceText()
        ' AndAlso skips the text test entirely when the text is empty.
        If TextPt.Text <> "" AndAlso TextPt.SelectAtPoint(inX, inY) Then
            Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Selected when all its points lie inside inRect (in either corner order).
    ''' </summary>
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        If Points.Count = 0 Then Return False
        ' Normalises a negative width or height. Example: X1=10, Width=-4 gives the range 6 to 10.
        Dim tX1 As Double = Math.Min(inRect.X1, inRect.X1 + inRect.Width), tX2 As Double = Math.Max(inRect.X1, inRect.X1 + inRect.Width)
        Dim tY1 As Double = Math.Min(inRect.Y1, inRect.Y1 + inRect.Height), tY2 As Double = Math.Max(inRect.Y1, inRect.Y1 + inRect.Height)
        For i As Integer = 1 To Points.Count
            With Points.Points(i)
                ' Edges count as inside. Any single point outside rejects the whole callout; the
                ' text box is not tested.
                If .X < tX1 Or .X > tX2 Or .Y < tY1 Or .Y > tY2 Then Return False
            End With
        Next
        Selected = True
        Return True
    End Function
#End Region

#Region " Transforms "
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        ' Points and the whole text box move together, so the text keeps its place relative to the
        ' leader.
        Points.Move(inDx, inDy)
        TextPt.Move(inDx, inDy)
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inAngle)
        ' Only the text's reference point turns here, not the text box itself.
        TextPt.RefPoint.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inCX, inCY)
        TextPt.RefPoint.Rotate(inCX, inCY)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        Points.Scale(inDx, inDy)
        TextPt.Scale(inDx, inDy)
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        If Points.Count = 0 Then Exit Sub
        Dim tB As New sBounds2D(0)
        ' The box is seeded from the first point, not from the empty values of New(0). Only the
        ' points are used; the text is not.
        tB.MinX = Points.Points(1).X : tB.MaxX = tB.MinX : tB.MinY = Points.Points(1).Y : tB.MaxY = tB.MinY
        For i As Integer = 1 To Points.Count
            tB.MinX = Math.Min(tB.MinX, Points.Points(i).X) : tB.MaxX = Math.Max(tB.MaxX, Points.Points(i).X)
            tB.MinY = Math.Min(tB.MinY, Points.Points(i).Y) : tB.MaxY = Math.Max(tB.MaxY, Points.Points(i).Y)
        Next
        Dim tW As Double = tB.MaxX - tB.MinX, tH As Double = tB.MaxY - tB.MinY
        Dim tSx As Double = 1, tSy As Double = 1
        ' An axis with no extent keeps a factor of 1. Example: points spanning 20 by 10 into a 10
        ' by 10 rectangle give 0.5 and 1; keeping the aspect makes both 0.5.
        If tW > 0 Then tSx = inRect.Width / tW
        If tH > 0 Then tSy = inRect.Height / tH
        If inKeepAspect Then
            tSx = Math.Min(tSx, tSy) : tSy = tSx
        End If
        ' Moving the lower-left corner to the origin, then scaling, then moving to the rectangle's
        ' corner places that corner at (inRect.X1, inRect.Y1).
        Call Move(-tB.MinX, -tB.MinY)
        Call Scale(tSx, tSy)
        Call Move(inRect.X1, inRect.Y1)
    End Sub

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Points.FlipAboutAxis(inAxis, True)
        TextPt.FlipAboutAxis(inAxis)
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Points.FlipAboutLine(inLine, True)
        TextPt.FlipAboutLine(inLine)
    End Sub

    ''' <summary>
    ''' Keeps the current points, shifted by the offset, as the points before editing.
    ''' </summary>
    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
        PtsPrev = Points.Duplicate
        ' The offset is applied to the copy only; Points stays where it is.
        PtsPrev.Move(inDx, inDy)
        TextPt.CopyCurrentToPrevious(inDx, inDy)
    End Sub

    ''' <summary>
    ''' A callout is kept or dropped whole, by its mark.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Dim tPt As sPoint2D = MarkPt
        ' The test uses only the mark, with edges counted as inside, so a leader partly outside
        ' the bounds is kept whole when its mark is inside.
        If Not ClipKeeps(tPt.X >= inBounds.MinX And tPt.X <= inBounds.MaxX And tPt.Y >= inBounds.MinY And tPt.Y <= inBounds.MaxY, inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        If Not ClipKeeps(inPg.CheckPointInside(MarkPt), inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        If Not ClipKeeps(inRect.CheckPointInside(MarkPt), inRetain) Then Alive = False
    End Sub
#End Region

#Region " Compare and XML "
    ''' <summary>
    ''' An ObjectCompareResults value, as cApp.CompareObjectsMatch reads it: ExactMatch when the
    ''' other callout has the same text and mark, otherwise None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Anything that is not an sCallOut2D, including Nothing, gives None.
        If obj Is Nothing OrElse obj.GetType IsNot GetType(sCallOut2D) Then Return ObjectCompareResults.None
        Dim tOth As sCallOut2D = CType(obj, sCallOut2D)
        Dim tA As sPoint2D = tOth.MarkPt, tB As sPoint2D = MarkPt
        ' Under Option Compare Text the text comparison ignores case. The marks must agree within
        ' 0.000001 on each axis.
        If tOth.TextPt.Text = TextPt.Text And Math.Abs(tA.X - tB.X) < 0.000001 And Math.Abs(tA.Y - tB.Y) < 0.000001 Then Return ObjectCompareResults.ExactMatch
        Return ObjectCompareResults.None
    End Function

    Private Shared Sub WritePoints(ByRef inFile As cXMLFile, ByVal inTag As String, ByVal inPts As sPoints2D, ByVal inTabs As Integer)
        ' The points are written as child Pt lines with X and Y from ToString, in Points order.
        inFile.WriteNodeStart(inTag, inTabs)
        For i As Integer = 1 To inPts.Count
            inFile.WriteAttributeLine("Pt", inTabs + 1, "X", inPts.Points(i).X.ToString, "Y", inPts.Points(i).Y.ToString)
        Next
        inFile.WriteNodeEnd(inTag, inTabs)
    End Sub

    ''' <summary>
    ''' Collects Pt lines until the given end tag or the end of the file and ignores any other tag.
    ''' A missing X or Y reads as 0, and every point gets Alive set.
    ''' </summary>
    Private Shared Function ReadPoints(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sPoints2D
        Dim tPts As New sPoints2D(0)
        Dim tA() As String
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Pt"
                    tA = inFile.AttributesPairString(",")
                    tPts.Add(MakePoint(cXMLFile.FindDblAttrFromPairList(tA, "X", 0), cXMLFile.FindDblAttrFromPairList(tA, "Y", 0)))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return tPts
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        Dim tTag As String = XMLTag
        If tTag = "" Then tTag = "Callout"
        With inFile
            .WriteNodeStart(tTag, inTabs)
            ' The order here needs to match nothing special on reading, since ReadFromXML
            ' dispatches by tag name.
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("COType", COType.ToString, inTabs + 1)
            WritePoints(inFile, "Points", Points, inTabs + 1)
            WritePoints(inFile, "PtsPrev", PtsPrev, inTabs + 1)
            .WriteAttributeLine("TextOffset", inTabs + 1, "X", TextOffset.X.ToString, "Y", TextOffset.Y.ToString)
            .WriteValueLine("PointsGlobal", PointsGlobal, inTabs + 1)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            .WriteValueLine("Alive", Alive, inTabs + 1)
            .WriteValueLine("Edited", myEdited, inTabs + 1)
            myArrowStart.WriteToXML("ArrowStart", inFile, inTabs + 1)
            myArrowEnd.WriteToXML("ArrowEnd", inFile, inTabs + 1)
            DrawProps.WriteToXML(inFile, inTabs + 1)
            ' The tag is set here so that ReadFromXML can find the text box; it stays set on
            ' TextPt afterwards.
            TextPt.XMLTag = "TextPt"
            TextPt.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(tTag, inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Reads what WriteToXML writes, after the opening tag has been read.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim tA() As String
        ' A default tag ensures the closing "/Callout" still ends the loop for a structure read
        ' without setup.
        If XMLTag = "" Then XMLTag = "Callout"
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            ' Tags are matched without regard to case because of Option Compare Text. Unknown tags
            ' are skipped.
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                ' [Enum].Parse throws on a name that is not a CallOutTypes member.
                Case "COType" : COType = CType([Enum].Parse(GetType(CallOutTypes), inFile.ValString), CallOutTypes)
                Case "Points" : Points = ReadPoints(inFile, "/Points")
                Case "PtsPrev" : PtsPrev = ReadPoints(inFile, "/PtsPrev")
                Case "TextOffset"
                    tA = inFile.AttributesPairString(",")
                    ' A missing attribute takes the constructor's defaults, 0.5 along and 0
                    ' across.
                    TextOffset = MakePoint(cXMLFile.FindDblAttrFromPairList(tA, "X", 0.5), cXMLFile.FindDblAttrFromPairList(tA, "Y", 0))
                Case "PointsGlobal" : PointsGlobal = inFile.ValBool
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "Alive" : Alive = inFile.ValBool
                Case "Edited" : myEdited = inFile.ValBool
                Case "ArrowStart" : myArrowStart.FromAttrPairList(inFile.AttributesPairString(","))
                Case "ArrowEnd" : myArrowEnd.FromAttrPairList(inFile.AttributesPairString(","))
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                Case "TextPt"
                    ' The text box is rebuilt before reading, so nothing from the previous text
                    ' survives.
                    TextPt = New sTextBox("")
                    TextPt.XMLTag = "TextPt"
                    TextPt.ReadFromXML(inFile, "/TextPt")
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        ' Reaching the end of the file without an end tag still returns True.
        Return True
    End Function
#End Region

End Structure
