Option Compare Text

''' <summary>
''' A dimension: the dimension line runs from Pt1 to Pt2 with Arrow1 and Arrow2 at its ends and
''' Caption written along it. Pt3 is a point on the dimensioned object: extension lines run from
''' the line ends across to the parallel through Pt3 (none when Pt3 lies on the line, as when it is
''' Pt2). Pt1Prev and Pt2Prev are the ends as they were before editing.
''' </summary>
Public Structure sDimLine2D
    Implements iGraphicEntity2D

    Public IDName As String
    Public Caption As String
    Public Pt1 As sPoint2D
    Public Pt2 As sPoint2D
    Public Pt3 As sPoint2D
    Public Pt1Prev As sPoint2D
    Public Pt2Prev As sPoint2D
    Public Arrow1 As sArrowHead
    Public Arrow2 As sArrowHead
    Public DrawProps As sDrawProperties
    Public TextProps As sTextProperties
    Public DispTag As String
    Public Tag As String
    Public Alive As Boolean
    Public Selected As Boolean
    Public XMLTag As String
    Private myEdited As Boolean

#Region " Constructors "
    ''' <summary>
    ''' Only the caption is set. Alive stays False, and the points, arrows and properties keep their
    ''' default values, so this dimension is not drawn, written to graphic files or counted in
    ''' bounds until the caller fills it in and sets Alive.
    ''' </summary>
    Public Sub New(ByVal inCaption As String)
        Caption = inCaption
    End Sub

    ''' <summary>
    ''' A dimension from (inX1, inY1) to (inX2, inY2) with no extension lines.
    ''' </summary>
    Public Sub New(ByVal inCaption As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)
        ' The second end is passed again as Pt3, so the object point lies on the line, GetOffset
        ' returns 0 and Draw2D skips the extension lines.
        Me.New(inCaption, MakePoint(inX1, inY1), MakePoint(inX2, inY2), MakePoint(inX2, inY2))
    End Sub

    ''' <summary>
    ''' The previous ends start equal to the current ends. Both arrows are triangles, the line is
    ''' black with width 1, and the caption is black Arial at size 8.
    ''' </summary>
    Public Sub New(ByVal inCaption As String, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D)
        Caption = inCaption
        Pt1 = inPt1
        Pt2 = inPt2
        Pt3 = inPt3
        Pt1Prev = inPt1
        Pt2Prev = inPt2
        Arrow1 = New sArrowHead(ArrowHeadTypes.Triangle)
        Arrow2 = New sArrowHead(ArrowHeadTypes.Triangle)
        DrawProps = New sDrawProperties(Color.Black, 1)
        TextProps = New sTextProperties(Color.Black, "Arial", 8)
        DispTag = ""
        Tag = ""
        IDName = ""
        Alive = True
        XMLTag = "DimLine2D"
    End Sub

    ''' <summary>
    ''' Sets the point's Alive flag, which a plain Dim'd sPoint2D would leave False.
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
    ''' Draw2D passes this line to the viewer to place the caption, and it carries the dimension's
    ''' DrawProps.
    ''' </summary>
    Public Function GetLine() As sLine2D
        Dim tL As sLine2D
        tL.Pt1 = Pt1
        tL.Pt2 = Pt2
        tL.DrawProps = DrawProps
        tL.Alive = True
        Return tL
    End Function

    ''' <summary>
    ''' Signed distance from the dimension line to Pt3, along the left normal of Pt1 to Pt2.
    ''' </summary>
    Public Function GetOffset() As Double
        Dim tDx As Double = Pt2.X - Pt1.X
        Dim tDy As Double = Pt2.Y - Pt1.Y
        Dim tL As Double = Math.Sqrt(tDx * tDx + tDy * tDy)
        If tL = 0 Then Return 0
        Return ((Pt3.X - Pt1.X) * -tDy + (Pt3.Y - Pt1.Y) * tDx) / tL
    End Function

    ''' <summary>
    ''' The object-side ends of the two extension lines.
    ''' </summary>
    Private Sub GetExtensionEnds(ByRef outE1 As sPoint2D, ByRef outE2 As sPoint2D)
        Dim tDx As Double = Pt2.X - Pt1.X
        Dim tDy As Double = Pt2.Y - Pt1.Y
        Dim tL As Double = Math.Sqrt(tDx * tDx + tDy * tDy)
        Dim tD As Double = GetOffset()
        outE1 = Pt1
        outE2 = Pt2
        If tL = 0 Then Exit Sub
        outE1.X = Pt1.X - tD * tDy / tL : outE1.Y = Pt1.Y + tD * tDx / tL
        outE2.X = Pt2.X - tD * tDy / tL : outE2.Y = Pt2.Y + tD * tDx / tL
    End Sub

    ''' <summary>
    ''' Direction of Pt1→Pt2 in degrees, folded into 0 to 360. For (0,0)→(0,-5), Atan2 gives -90,
    ''' which becomes 270.
    ''' </summary>
    Private Function AngleDeg() As Double
        Dim tA As Double = Math.Atan2(Pt2.Y - Pt1.Y, Pt2.X - Pt1.X) * 180 / Math.PI
        If tA < 0 Then tA += 360
        Return tA
    End Function

    ''' <summary>
    ''' Inside and OnBoudary keep an entity whose test point is inside. Outside keeps one whose test
    ''' point is outside. Any other retain type keeps everything.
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
#End Region

#Region " Drawing "
    ''' <summary>
    ''' Draws the extension lines, the dimension line with its arrows, and the caption above the
    ''' middle of the line.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        If Not Alive Or Not DrawProps.Visible Then Return False
        ' The pen and brush made here are disposed at the end of the method. An exception raised
        ' while drawing would skip that disposal.
        Dim tPen As Pen = DrawProps.GetPen
        Dim tBrush As Brush = New SolidBrush(DrawProps.LineColor)
        Dim tP1 As PointF = inViewer.ProjectedToDevice(Pt1)
        Dim tP2 As PointF = inViewer.ProjectedToDevice(Pt2)
        Dim tE1, tE2 As sPoint2D
        Call GetExtensionEnds(tE1, tE2)
        ' Extension lines are drawn only when Pt3 is off the dimension line. They run from the
        ' object-side ends to the line ends.
        If Math.Abs(GetOffset) > 0 Then
            inPaper.DrawLine(tPen, inViewer.ProjectedToDevice(tE1), tP1)
            inPaper.DrawLine(tPen, inViewer.ProjectedToDevice(tE2), tP2)
        End If
        inPaper.DrawLine(tPen, tP1, tP2)
        Dim tAng As Double = AngleDeg()
        ' Arrow1 sits at Pt1 and is turned 180 degrees from Arrow2's angle, so the two heads face
        ' opposite ways along the line.
        If Arrow1.HeadType <> ArrowHeadTypes.None Then Arrow1.Draw2D(inPaper, inViewer, Pt1, False, -(tAng + 180), DrawProps.LineColor, tPen, tBrush)
        If Arrow2.HeadType <> ArrowHeadTypes.None Then Arrow2.Draw2D(inPaper, inViewer, Pt2, False, -tAng, DrawProps.LineColor, tPen, tBrush)
        If Caption <> "" And TextProps.Visible Then
            ' Works on a copy, so an automatic or missing vertical alignment becomes Top only for
            ' this drawing and the stored TextProps keep their setting.
            Dim tTP As sTextProperties = TextProps
            If tTP.VAlign = VerAlignTypes.FullAuto Or tTP.VAlign = VerAlignTypes.None Then tTP.VAlign = VerAlignTypes.Top
            Dim tText As String = Caption
            ' AllCaps changes only the drawn text. Caption itself keeps its case.
            If tTP.AllCaps Then tText = tText.ToUpper
            inViewer.DrawTextAlongLine(inPaper, tText, tTP, GetLine)
        End If
        tPen.Dispose()
        tBrush.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' A dead dimension writes nothing but still reports OK, so a caller writing many entities
    ''' carries on.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        If Not Alive Then Return FunctionResponse.OK
        Return inGRF.WriteDimLine2D(Me)
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        Return FunctionResponse.None
    End Function
#End Region

#Region " Interface properties "
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return "sDimLine2D"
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
    ''' Exposes the public Tag field through the interface under another member name, because the
    ''' field already uses the name Tag.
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

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            Return TextProps
        End Get
        Set(ByVal value As sTextProperties)
            TextProps = value
        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return Arrow1
        End Get
        Set(ByVal value As sArrowHead)
            Arrow1 = value
        End Set
    End Property

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            Return Arrow2
        End Get
        Set(ByVal value As sArrowHead)
            Arrow2 = value
        End Set
    End Property
#End Region

#Region " Bounds and selection "
    ''' <summary>
    ''' Bounds are seeded from Pt1, not left at their initial values, so UpdateBounds widens from a
    ''' real point. A dead dimension therefore reports just Pt1 as its bounds.
    ''' </summary>
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        Dim tB As New sBounds2D(0)
        tB.MinX = Pt1.X : tB.MaxX = Pt1.X : tB.MinY = Pt1.Y : tB.MaxY = Pt1.Y
        Call UpdateBounds(tB)
        Return tB
    End Function

    ''' <summary>
    ''' The extension-line ends are included, so an offset dimension is bounded on the object side
    ''' too. With Pt1 (0,0), Pt2 (10,0) and Pt3 (4,3), the bounds grow to (0,0)-(10,3).
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        If Not Alive Then Exit Sub
        Dim tE1, tE2 As sPoint2D
        Call GetExtensionEnds(tE1, tE2)
        For Each tPt As sPoint2D In New sPoint2D() {Pt1, Pt2, tE1, tE2}
            inBound.MinX = Math.Min(inBound.MinX, tPt.X)
            inBound.MinY = Math.Min(inBound.MinY, tPt.Y)
            inBound.MaxX = Math.Max(inBound.MaxX, tPt.X)
            inBound.MaxY = Math.Max(inBound.MaxY, tPt.Y)
        Next
    End Sub

    ''' <summary>
    ''' A hit on the dimension line, within the mouse pick tolerance.
    ''' </summary>
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        ' Projects the click onto the segment and clamps the parameter to 0..1, then measures to
        ' that nearest point. For line (0,0)-(10,0) and click (12,1), t = 120/100 clamps to 1, the
        ' nearest point is (10,0) and the distance is about 2.24. A zero-length line measures to
        ' Pt1. Extension lines and caption are not hit-tested, and Selected is set here but never
        ' cleared.
        Dim tDx As Double = Pt2.X - Pt1.X
        Dim tDy As Double = Pt2.Y - Pt1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        Dim tT As Double = 0
        If tL2 > 0 Then tT = Math.Max(0, Math.Min(1, ((inX - Pt1.X) * tDx + (inY - Pt1.Y) * tDy) / tL2))
        Dim tD As Double = Math.Sqrt((Pt1.X + tT * tDx - inX) ^ 2 + (Pt1.Y + tT * tDy - inY) ^ 2)
        If tD <= cApp.Tol.MousePickModel Then
            Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both ends must be inside. Pt3 and the extension lines are not checked.
    ''' </summary>
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        If inRect.CheckPointInside(Pt1) And inRect.CheckPointInside(Pt2) Then
            Selected = True
            Return True
        End If
        Return False
    End Function
#End Region

#Region " Transforms "
    ''' <summary>
    ''' Pt1Prev and Pt2Prev are not moved. CopyCurrentToPrevious is what sets them.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        Pt1.Move(inDx, inDy)
        Pt2.Move(inDx, inDy)
        Pt3.Move(inDx, inDy)
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        Pt1.Rotate(inAngle)
        Pt2.Rotate(inAngle)
        Pt3.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        Pt1.Rotate(inCX, inCY)
        Pt2.Rotate(inCX, inCY)
        Pt3.Rotate(inCX, inCY)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        Pt1.Scale(inDx, inDy)
        Pt2.Scale(inDx, inDy)
        Pt3.Scale(inDx, inDy)
    End Sub

    ''' <summary>
    ''' Scales about the lower-left corner of the bounds so they fill inRect (by the smaller factor
    ''' when inKeepAspect is set).
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        ' Shifts the bounds' lower-left corner to the origin, scales, then shifts it to inRect's
        ' first corner. For bounds (0,0)-(10,3) and a 20 by 12 rectangle at (5,5), the factors are
        ' 2 and 4. With inKeepAspect both become 2, giving bounds (5,5)-(25,11). A zero width or
        ' height keeps factor 1 on that axis.
        Dim tB As sBounds2D = GetBounds()
        Dim tW As Double = tB.MaxX - tB.MinX
        Dim tH As Double = tB.MaxY - tB.MinY
        Dim tSx As Double = 1, tSy As Double = 1
        If tW > 0 Then tSx = inRect.Width / tW
        If tH > 0 Then tSy = inRect.Height / tH
        If inKeepAspect Then
            tSx = Math.Min(tSx, tSy) : tSy = tSx
        End If
        Call Move(-tB.MinX, -tB.MinY)
        Call Scale(tSx, tSy)
        Call Move(inRect.X1, inRect.Y1)
    End Sub

    ''' <summary>
    ''' Mirrors through the global axes, with GlobalX negating Y and GlobalY negating X. Other axis
    ''' values leave the dimension unchanged. Because Pt3 is mirrored too, the extension lines
    ''' follow. The signed offset changes sign: Pt3 (4,3) becomes (4,-3), and the offset goes from 3
    ''' to -3.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Select Case inAxis
            Case FlipAxisTypes.GlobalX
                Pt1.Y = -Pt1.Y : Pt2.Y = -Pt2.Y : Pt3.Y = -Pt3.Y
            Case FlipAxisTypes.GlobalY
                Pt1.X = -Pt1.X : Pt2.X = -Pt2.X : Pt3.X = -Pt3.X
        End Select
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Pt1 = Reflect(Pt1, inLine)
        Pt2 = Reflect(Pt2, inLine)
        Pt3 = Reflect(Pt3, inLine)
    End Sub

    ''' <summary>
    ''' Finds the foot of the perpendicular and mirrors the point through it. Other fields of the
    ''' point are kept because the result starts as a copy of inPt. For the line (0,0)-(0,10) and
    ''' point (3,4), t = 0.4, the foot is (0,4) and the result is (-3,4). A zero-length line returns
    ''' the point unchanged.
    ''' </summary>
    Private Shared Function Reflect(ByVal inPt As sPoint2D, ByVal inLine As sLine2D) As sPoint2D
        Dim tDx As Double = inLine.Pt2.X - inLine.Pt1.X
        Dim tDy As Double = inLine.Pt2.Y - inLine.Pt1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        If tL2 = 0 Then Return inPt
        Dim tT As Double = ((inPt.X - inLine.Pt1.X) * tDx + (inPt.Y - inLine.Pt1.Y) * tDy) / tL2
        Dim tPt As sPoint2D = inPt
        tPt.X = 2 * (inLine.Pt1.X + tT * tDx) - inPt.X
        tPt.Y = 2 * (inLine.Pt1.Y + tT * tDy) - inPt.Y
        Return tPt
    End Function

    ''' <summary>
    ''' The previous ends become the current ends shifted by (inDx, inDy). Pt3 has no previous copy.
    ''' </summary>
    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
        Pt1Prev = Pt1
        Pt1Prev.Move(inDx, inDy)
        Pt2Prev = Pt2
        Pt2Prev.Move(inDx, inDy)
    End Sub

    ''' <summary>
    ''' A dimension is kept or dropped whole, by its midpoint.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        ' The midpoint test includes the boundary. Clipping can only set Alive to False, never
        ' revive a dimension.
        Dim tX As Double = (Pt1.X + Pt2.X) / 2, tY As Double = (Pt1.Y + Pt2.Y) / 2
        If Not ClipKeeps(tX >= inBounds.MinX And tX <= inBounds.MaxX And tY >= inBounds.MinY And tY <= inBounds.MaxY, inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        If Not ClipKeeps(inPg.CheckPointInside(MakePoint((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)), inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        If Not ClipKeeps(inRect.CheckPointInside(MakePoint((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)), inRetain) Then Alive = False
    End Sub
#End Region

#Region " Compare and XML "
    ''' <summary>
    ''' 0 when the other dimension has the same ends, otherwise 1.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Only Pt1 and Pt2 are compared, each coordinate within 0.000001. Caption, Pt3 and
        ' properties are ignored. The same ends in reverse order give 1, and -1 is never returned,
        ' so this tests equality, not order.
        If obj Is Nothing OrElse obj.GetType IsNot GetType(sDimLine2D) Then Return 1
        Dim tOth As sDimLine2D = CType(obj, sDimLine2D)
        If Math.Abs(tOth.Pt1.X - Pt1.X) < 0.000001 And Math.Abs(tOth.Pt1.Y - Pt1.Y) < 0.000001 And _
           Math.Abs(tOth.Pt2.X - Pt2.X) < 0.000001 And Math.Abs(tOth.Pt2.Y - Pt2.Y) < 0.000001 Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' Only X and Y are written. ReadPoint rebuilds the point with Alive set, so any other sPoint2D
    ''' fields are not kept.
    ''' </summary>
    Private Shared Sub WritePoint(ByRef inFile As cXMLFile, ByVal inTag As String, ByVal inPt As sPoint2D, ByVal inTabs As Integer)
        inFile.WriteAttributeLine(inTag, inTabs, "X", inPt.X.ToString, "Y", inPt.Y.ToString)
    End Sub

    Private Shared Function ReadPoint(ByRef inFile As cXMLFile) As sPoint2D
        Dim tA() As String = inFile.AttributesPairString(",")
        Return MakePoint(cXMLFile.FindDblAttrFromPairList(tA, "X", 0), cXMLFile.FindDblAttrFromPairList(tA, "Y", 0))
    End Function

    ''' <summary>
    ''' IDName, DispTag and Tag are written only when non-empty. On reading, a missing node leaves
    ''' that field as it was, not cleared.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        Dim tTag As String = XMLTag
        If tTag = "" Then tTag = "DimLine2D"
        With inFile
            .WriteNodeStart(tTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            WritePoint(inFile, "Pt1", Pt1, inTabs + 1)
            WritePoint(inFile, "Pt2", Pt2, inTabs + 1)
            WritePoint(inFile, "Pt3", Pt3, inTabs + 1)
            WritePoint(inFile, "Pt1Prev", Pt1Prev, inTabs + 1)
            WritePoint(inFile, "Pt2Prev", Pt2Prev, inTabs + 1)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            .WriteValueLine("Alive", Alive, inTabs + 1)
            .WriteValueLine("Edited", myEdited, inTabs + 1)
            Arrow1.WriteToXML("Arrow1", inFile, inTabs + 1)
            Arrow2.WriteToXML("Arrow2", inFile, inTabs + 1)
            TextProps.WriteToXML("TextProperties", inFile, inTabs + 1)
            DrawProps.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(tTag, inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Unknown tags are skipped. Reading stops at inEndTag or at the end tag of XMLTag, and under
    ''' Option Compare Text these tag matches ignore case. Arrows and text properties are updated in
    ''' place from their attributes, while DrawProps is replaced whole.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption" : Caption = inFile.ValString
                Case "IDName" : IDName = inFile.ValString
                Case "Pt1" : Pt1 = ReadPoint(inFile)
                Case "Pt2" : Pt2 = ReadPoint(inFile)
                Case "Pt3" : Pt3 = ReadPoint(inFile)
                Case "Pt1Prev" : Pt1Prev = ReadPoint(inFile)
                Case "Pt2Prev" : Pt2Prev = ReadPoint(inFile)
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "Alive" : Alive = inFile.ValBool
                Case "Edited" : myEdited = inFile.ValBool
                Case "Arrow1" : Arrow1.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Arrow2" : Arrow2.FromAttrPairList(inFile.AttributesPairString(","))
                Case "TextProperties" : TextProps.FromAttrPairList(inFile.AttributesPairString(","))
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#End Region

End Structure
