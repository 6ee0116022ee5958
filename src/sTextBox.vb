Option Compare Text

''' <summary>
''' A text placed at RefPoint, turned by Angle (degrees, counter-clockwise) and aligned to the point
''' by its text properties; with FitInRect set it is instead scaled to fill Rectangle. DrawProps,
''' when visible, gives the box drawn behind the text. DrawnRect is the drawing-unit rectangle the
''' text took in the last draw. RefPtPrev is RefPoint as it was before editing.
''' </summary>
Public Structure sTextBox
    Implements iGraphicEntity2D

    Public IDName As String
    Public Text As String
    Public RefPoint As sPoint2D
    Public RefPtPrev As sPoint2D
    Public Angle As Double
    Public TextProps As sTextProperties
    Public DrawProps As sDrawProperties
    Public FitInRect As Boolean
    Public Rectangle As sRectangle2D
    Public DrawnRect As sRectangle2D
    Public DispTag As String
    Public Tag As String
    Public Alive As Boolean
    Public Selected As Boolean
    Public XMLTag As String
    Private myEdited As Boolean
    Private myArrowStart As sArrowHead
    Private myArrowEnd As sArrowHead

#Region " Constructors "
    Public Sub New(ByVal inText As String)
        Me.New(inText, New sPoint2D, 0)
    End Sub

    Public Sub New(ByVal inText As String, ByVal inPt As sPoint2D)
        Me.New(inText, inPt, 0)
    End Sub

    Public Sub New(ByVal inText As String, ByVal inPt As sPoint2D, ByVal inAngle As Double, Optional ByVal inDispTag As String = "")
        Text = inText
        RefPoint = inPt
        RefPtPrev = inPt
        Angle = inAngle
        DispTag = inDispTag
        TextProps = New sTextProperties(Color.Black, "Arial", 8)
        Alive = True
        XMLTag = "TextBox"
        Tag = ""
        IDName = ""
    End Sub
#End Region

#Region " Geometry "
    ''' <summary>
    ''' The text with capitals applied when the properties ask for them.
    ''' </summary>
    Public Function GetDisplayText() As String
        ' Uppercases only when the text properties ask for all caps; the text itself is never
        ' changed, so WriteToXML still saves the typed case.
        If TextProps.AllCaps And Text <> "" Then Return Text.ToUpper
        Return Text
    End Function

    ''' <summary>
    ''' Unturned rectangle of the text in drawing units, from the text height and measured width
    ''' and the alignment; the fitting rectangle when FitInRect is set.
    ''' </summary>
    Public Function GetTextRectangle() As sRectangle2D
        ' A fitted text reports its fitting rectangle rather than a measured one, so bounds,
        ' picking and centring all use that rectangle.
        If FitInRect Then Return Rectangle
        Dim tW As Double = TextProps.GetTextWidth(GetDisplayText)
        Dim tH As Double = TextProps.GetTextHeight
        Dim tX As Double = RefPoint.X
        Dim tY As Double = RefPoint.Y
        ' X1 becomes the left edge: Mid and FullAuto centre the text on the point, Right and
        ' OutLeft put the point at the right edge, and any other alignment leaves the point as the
        ' left edge; for a width of 4 at X = 10, Mid gives X1 = 8.
        Select Case TextProps.HAlign
            Case HorAlignTypes.Mid, HorAlignTypes.FullAuto
                tX -= tW / 2
            Case HorAlignTypes.Right, HorAlignTypes.OutLeft
                tX -= tW
        End Select
        ' Y1 becomes the lower edge: for a height of 2 at Y = 5, Mid gives 4 to 6, Top and OutTop
        ' leave Y1 at 5 (spanning 5 to 7), and every other alignment gives 3 to 5.
        Select Case TextProps.VAlign
            Case VerAlignTypes.Mid, VerAlignTypes.FullAuto
                tY -= tH / 2
            Case VerAlignTypes.Top, VerAlignTypes.OutTop
            Case Else
                tY -= tH
        End Select
        ' Angle is not applied, so bounds and selection of a turned text use this unturned
        ' rectangle.
        Return New sRectangle2D(tX, tY, tW, tH)
    End Function

    ''' <summary>
    ''' Decides whether a clipped text survives: Inside and OnBoudary keep a point that is inside,
    ''' Outside keeps a point that is outside, and any other retain type keeps the text.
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
    ''' Draws the text (and its box when DrawProps is visible) through the viewer's transforms.
    ''' Nothing is drawn for a dead or empty text box or invisible text properties.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        Dim tText As String = GetDisplayText()
        ' A dead text box, empty display text or hidden text properties return False with nothing
        ' drawn and DrawnRect left as it was.
        If Not Alive Or tText = "" Or Not TextProps.Visible Then Return False
        Dim tFont As Font = TextProps.GetFont
        ' Measured in device units with the paper's own Graphics, so the fit factor and the box
        ' below match what DrawString draws.
        Dim tSize As SizeF = inPaper.MeasureString(tText, tFont)
        Dim tPt As PointF
        Dim tStart As PointF
        ' The font scale is the smaller of the width and height ratios, so the text fits both
        ' ways; a 300 by 20 rectangle and a 100 by 10 text give min(3, 2) = 2, turning size 8 into
        ' 16, never below 1. The old font is disposed because it is replaced, and the text is
        ' measured again with the new font.
        If FitInRect Then
            Dim tRect As RectangleF = inViewer.DeviceRectFromRect2D(Rectangle)
            If tSize.Width > 0 And tSize.Height > 0 And tRect.Width > 0 And tRect.Height > 0 Then
                Dim tF As Single = Math.Min(tRect.Width / tSize.Width, tRect.Height / tSize.Height)
                Dim tFitted As New Font(tFont.FontFamily, Math.Max(tFont.Size * tF, 1), tFont.Style, tFont.Unit)
                tFont.Dispose()
                tFont = tFitted
                tSize = inPaper.MeasureString(tText, tFont)
            End If
            ' Fitted text is centred in the device rectangle; when either size is zero the
            ' unscaled font is centred instead.
            tPt = New PointF(tRect.X + tRect.Width / 2, tRect.Y + tRect.Height / 2)
            tStart = New PointF(tPt.X - tSize.Width / 2, tPt.Y - tSize.Height / 2)
        Else
            ' Anchored text projects RefPoint to the device, and the text properties choose the
            ' start point from it and the measured size.
            tPt = inViewer.ProjectedToDevice(RefPoint)
            tStart = TextProps.GetTextStartPoint(tPt, tSize)
        End If
        ' Saving and restoring the graphics state keeps the rotation from leaking into entities
        ' drawn later on the same paper.
        Dim tState As Drawing2D.GraphicsState = inPaper.Save()
        ' Rotation is about the anchor point; the sign is negated because device Y points down, so
        ' a positive Angle turns the text counter-clockwise on screen.
        If Angle <> 0 Then
            inPaper.TranslateTransform(tPt.X, tPt.Y)
            inPaper.RotateTransform(CSng(-Angle))
            inPaper.TranslateTransform(-tPt.X, -tPt.Y)
        End If
        ' The box has exactly the measured text size and is filled and outlined before the string,
        ' so it sits behind the text.
        If DrawProps.Visible Then
            Dim tBox As New RectangleF(tStart, tSize)
            If DrawProps.Filled Then
                Dim tBr As Brush = DrawProps.GetBrush
                inPaper.FillRectangle(tBr, tBox)
                tBr.Dispose()
            End If
            If DrawProps.Outlined Then
                Dim tPen As Pen = DrawProps.GetPen
                inPaper.DrawRectangle(tPen, tBox.X, tBox.Y, tBox.Width, tBox.Height)
                tPen.Dispose()
            End If
        End If
        Dim tBrush As Brush = TextProps.GetBrush
        inPaper.DrawString(tText, tFont, tBrush, tStart)
        inPaper.Restore(tState)
        ' Called after Restore with the unturned start and size, so DrawnRect ignores Angle.
        Call SetDrawnRect(inViewer, tStart, tSize)
        tBrush.Dispose()
        tFont.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' DrawnRect of a text drawn at inStart in inSize (device units): the rectangle in drawing units
    ''' (unturned), X1/Y1 at the lower left.
    ''' </summary>
    Friend Sub SetDrawnRect(ByVal inViewer As cGraphicViewerGDI, ByVal inStart As PointF, ByVal inSize As SizeF)
        ' Device Y grows downward, so the bottom of the text (start plus height) becomes the lower
        ' Y1 in drawing units.
        DrawnRect = New sRectangle2D(inViewer.DeviceToProjectedX(inStart.X), _
                                     inViewer.DeviceToProjectedY(inStart.Y + inSize.Height), _
                                     inViewer.DeviceToProjectedW(inSize.Width), _
                                     inViewer.DeviceToProjectedH(inSize.Height))
    End Sub

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        ' Dead or empty text is reported as OK without being written, so callers see no failure
        ' for skipped entities.
        If Not Alive Or Text = "" Then Return FunctionResponse.OK
        Return inGRF.WriteTextBox2D(Me)
    End Function

    ''' <summary>
    ''' Drawing files hold no text boxes that are read back into a view.
    ''' </summary>
    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        Return FunctionResponse.None
    End Function
#End Region

#Region " Interface properties "
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return "sTextBox"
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
    ''' Implemented privately because the public field already takes the name Tag.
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
        ' Unlike UpdateBounds, this is computed even for a dead text box.
        Dim tB As New sBounds2D(0)
        Dim tR As sRectangle2D = GetTextRectangle()
        tB.MinX = tR.X1 : tB.MinY = tR.Y1
        tB.MaxX = tR.X1 + tR.Width : tB.MaxY = tR.Y1 + tR.Height
        Return tB
    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        ' Dead text boxes do not widen the bounds.
        If Not Alive Then Exit Sub
        Dim tR As sRectangle2D = GetTextRectangle()
        tR.UpdateBounds(inBound)
    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        Dim tR As sRectangle2D = GetTextRectangle()
        Dim tTol As Double = cApp.Tol.MousePickModel
        ' The pick tolerance widens every side; a rectangle from 0 to 4 with tolerance 0.1 picks X
        ' = 4.05. Selected is set on a hit and never cleared here, and Alive is not checked.
        If inX >= tR.X1 - tTol And inX <= tR.X1 + tR.Width + tTol And inY >= tR.Y1 - tTol And inY <= tR.Y1 + tR.Height + tTol Then
            Selected = True
            Return True
        End If
        Return False
    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        Dim tR As sRectangle2D = GetTextRectangle()
        ' The unturned rectangle's corners are passed to inRect for the inside test.
        If inRect.CheckInsideRectangle(tR.X1, tR.Y1, tR.X1 + tR.Width, tR.Y1 + tR.Height) Then
            Selected = True
            Return True
        End If
        Return False
    End Function
#End Region

#Region " Transforms "
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        ' Both the anchor and the fitting rectangle move, so the text stays in place whichever
        ' placement FitInRect uses.
        RefPoint.Move(inDx, inDy)
        Rectangle.Move(inDx, inDy)
    End Sub

    ''' <summary>
    ''' Turns the point about the origin the way sPoint2D.Rotate does (clockwise for a positive
    ''' angle); the text angle turns with it.
    ''' </summary>
    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        ' The point turns clockwise while Angle counts counter-clockwise, so the angle is reduced;
        ' rotating by 30 turns an upright text to -30. The fitting rectangle is not turned.
        RefPoint.Rotate(inAngle)
        Angle -= inAngle
    End Sub

    ''' <summary>
    ''' Fast rotate from the cosine and sine of the angle.
    ''' </summary>
    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        RefPoint.Rotate(inCX, inCY)
        ' Atan2 recovers the angle in degrees from its cosine and sine; (0, 1) gives 90, so Angle
        ' drops by 90, as in the other overload.
        Angle -= Math.Atan2(inCY, inCX) * 180 / Math.PI
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        ' Only positions scale; the font size in TextProps stays the same.
        RefPoint.Scale(inDx, inDy)
        Rectangle.Scale(inDx, inDy)
    End Sub

    ''' <summary>
    ''' Moves the text to the centre of inRect (the size of a text does not scale).
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        Dim tR As sRectangle2D = GetTextRectangle()
        ' Shifts by the difference between the two centres; a text centred at (2, 1) and a target
        ' centred at (10, 5) move by (8, 4).
        Call Move(inRect.X1 + inRect.Width / 2 - (tR.X1 + tR.Width / 2), inRect.Y1 + inRect.Height / 2 - (tR.Y1 + tR.Height / 2))
    End Sub

    ''' <summary>
    ''' Global flips move the point to the other side of the axis; text is never written
    ''' mirrored, so local flips leave it as it is.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        ' Only the global axes do anything. The fitting rectangle takes the negated far edge as
        ' its new Y1 or X1 so it covers the mirrored span: Y1 = 2 with height 3 (2 to 5) becomes
        ' Y1 = -5 (-5 to -2).
        Select Case inAxis
            Case FlipAxisTypes.GlobalX
                RefPoint.Y = -RefPoint.Y
                Rectangle.Y1 = -(Rectangle.Y1 + Rectangle.Height)
            Case FlipAxisTypes.GlobalY
                RefPoint.X = -RefPoint.X
                Rectangle.X1 = -(Rectangle.X1 + Rectangle.Width)
        End Select
    End Sub

    ''' <summary>
    ''' Reflects the reference point about inLine.
    ''' </summary>
    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Dim tDx As Double = inLine.Pt2.X - inLine.Pt1.X
        Dim tDy As Double = inLine.Pt2.Y - inLine.Pt1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        ' A zero-length line has no direction, so the text is left where it is.
        If tL2 = 0 Then Exit Sub
        ' tT is the projection of the point onto the line, the foot is Pt1 plus tT times the
        ' direction, and the reflection is twice the foot minus the point; for a line from (0, 0)
        ' to (1, 0) and a point at (3, 2), tT = 3, the foot is (3, 0) and the new point is (3,
        ' -2).
        Dim tT As Double = ((RefPoint.X - inLine.Pt1.X) * tDx + (RefPoint.Y - inLine.Pt1.Y) * tDy) / tL2
        Dim tNx As Double = 2 * (inLine.Pt1.X + tT * tDx) - RefPoint.X
        Dim tNy As Double = 2 * (inLine.Pt1.Y + tT * tDy) - RefPoint.Y
        ' Done through Move so the fitting rectangle is shifted by the same offset rather than
        ' mirrored.
        Call Move(tNx - RefPoint.X, tNy - RefPoint.Y)
    End Sub

    ''' <summary>
    ''' Keeps the current place, shifted by the offset, as the place before editing.
    ''' </summary>
    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
        RefPtPrev = RefPoint
        RefPtPrev.Move(inDx, inDy)
    End Sub

    ''' <summary>
    ''' The text lives or dies with its reference point: it is kept when the point is on the side
    ''' of the clip region that inRetain asks for.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        ' The bounds are inclusive, so a point on the edge counts as inside.
        Dim tIn As Boolean = RefPoint.X >= inBounds.MinX And RefPoint.X <= inBounds.MaxX And RefPoint.Y >= inBounds.MinY And RefPoint.Y <= inBounds.MaxY
        If Not ClipKeeps(tIn, inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        ' The polygon's own inside test decides; the text never gets partly clipped.
        If Not ClipKeeps(inPg.CheckPointInside(RefPoint), inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        If Not ClipKeeps(inRect.CheckPointInside(RefPoint), inRetain) Then Alive = False
    End Sub
#End Region

#Region " Compare and XML "
    ''' <summary>
    ''' 0 when the other text box has the same text at the same point, otherwise 1.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Any other type gives 1, and the result is never negative, so it only tells equal from
        ' unequal.
        If obj Is Nothing OrElse obj.GetType IsNot GetType(sTextBox) Then Return 1
        Dim tOther As sTextBox = CType(obj, sTextBox)
        ' Under Option Compare Text the texts compare case-insensitively, and the points must
        ' agree within 0.000001 on both axes.
        If tOther.Text = Text And Math.Abs(tOther.RefPoint.X - RefPoint.X) < 0.000001 And Math.Abs(tOther.RefPoint.Y - RefPoint.Y) < 0.000001 Then Return 0
        Return 1
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        ' An empty XMLTag falls back to "TextBox", so the node always has a name.
        Dim tTag As String = XMLTag
        If tTag = "" Then tTag = "TextBox"
        With inFile
            .WriteNodeStart(tTag, inTabs)
            .WriteValueLine("Text", Text, inTabs + 1)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteAttributeLine("RefPoint", inTabs + 1, "X", RefPoint.X.ToString, "Y", RefPoint.Y.ToString)
            .WriteAttributeLine("RefPtPrev", inTabs + 1, "X", RefPtPrev.X.ToString, "Y", RefPtPrev.Y.ToString)
            .WriteValueLine("Angle", Angle, inTabs + 1)
            .WriteValueLine("FitInRect", FitInRect, inTabs + 1)
            ' The rectangle is saved only for fitted text; on reading, a missing Rectangle leaves
            ' the current value.
            If FitInRect Then Rectangle.WriteAttributesToXML(inFile, inTabs + 1, "Rectangle")
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            .WriteValueLine("Alive", Alive, inTabs + 1)
            .WriteValueLine("Edited", myEdited, inTabs + 1)
            ' Written under the "TextProperties" tag that ReadFromXML matches.
            TextProps.WriteToXML("TextProperties", inFile, inTabs + 1)
            DrawProps.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(tTag, inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Reads what WriteToXML writes, after the opening tag has been read.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim tA() As String
        ' Lines are read until the end tag or the end of the file; unknown tags are skipped, and
        ' fields with no line keep their current values. True is returned in every case.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Text" : Text = inFile.ValString
                Case "IDName" : IDName = inFile.ValString
                Case "RefPoint"
                    tA = inFile.AttributesPairString(",")
                    RefPoint.X = cXMLFile.FindDblAttrFromPairList(tA, "X", 0)
                    RefPoint.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y", 0)
                Case "RefPtPrev"
                    tA = inFile.AttributesPairString(",")
                    RefPtPrev.X = cXMLFile.FindDblAttrFromPairList(tA, "X", 0)
                    RefPtPrev.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y", 0)
                Case "Angle" : Angle = inFile.ValDouble
                Case "FitInRect" : FitInRect = inFile.ValBool
                Case "Rectangle"
                    tA = inFile.AttributesPairString(",")
                    Rectangle = New sRectangle2D(cXMLFile.FindDblAttrFromPairList(tA, "X1", 0), cXMLFile.FindDblAttrFromPairList(tA, "Y1", 0), _
                                                 cXMLFile.FindDblAttrFromPairList(tA, "W", 0), cXMLFile.FindDblAttrFromPairList(tA, "H", 0))
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "Alive" : Alive = inFile.ValBool
                Case "Edited" : myEdited = inFile.ValBool
                Case "TextProperties" : TextProps.FromAttrPairList(inFile.AttributesPairString(","))
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                ' Both the caller's end tag and the closing of this box's own XMLTag end the read.
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#End Region

End Structure
