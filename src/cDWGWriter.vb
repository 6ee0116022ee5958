' Exports the program's 2D drawing primitives into an AutoCAD drawing by driving an AutoCAD
' instance through late-bound COM automation. Initialize must run first: it starts AutoCAD,
' creates one layer per entry of the layer and color arrays plus a fallback General layer, caches
' model space and loads the line types that the dash-style mapping can return. Each Write method
' then scales program coordinates by ScaleFactor, flattens them to x, y, z values with z set to
' zero, adds the entity to model space and assigns its layer, leaving the color to follow that
' layer. FinalizeWrite saves to the file name given at construction and shuts AutoCAD down. Option
' Compare Text makes string comparisons here, such as layer-name matching, case-insensitive.
Option Compare Text

Public Class cDWGWriter
    Inherits cGraphicFileWriter

    ''' <summary>
    ''' Late-bound COM references, so every member call on them resolves at run time; acadApp and
    ''' acadDoc are set in Initialize and used until FinalizeWrite quits the application.
    ''' </summary>
    Private acadApp As Object
    Private acadDoc As Object
    ''' <summary>
    ''' Model space of the active document, assigned in Initialize; every entity writer adds to it,
    ''' so the writers rely on Initialize having run first.
    ''' </summary>
    Private moSpace As Object
    Private paSpace As Object

    ''' <summary>
    ''' Line type names as defined in the standard acad.lin file; DWGLoadLineType loads them by name
    ''' and GetACADLineType returns some of them for entity line styles.
    ''' </summary>
    Private Const DWG_ISO_DASH As String = "ACAD_ISO02W100"
    Private Const DWG_ISO_DASH_SPACE As String = "ACAD_ISO03W100"
    Private Const DWG_ISO_LONG_DASH_DOT As String = "ACAD_ISO04W100"
    Private Const DWG_ISO_LONG_DASH_DOUBLE_DOT As String = "ACAD_ISO05W100"
    Private Const DWG_ISO_LONG_DASH_TRIPLE_DOT As String = "ACAD_ISO06W100"
    Private Const DWG_ISO_DOT As String = "ACAD_ISO07W100"
    Private Const DWG_DASH_DOT As String = "ACAD_ISO10W100"

    ' line types for AutoCAD LT
    Private Const DWG_CONTINUOUS As String = "CONTINUOUS"
    Private Const DWG_DASHED As String = "DASHED"
    Private Const DWG_DASHED2 As String = "DASHED2"
    Private Const DWG_DASHEDX2 As String = "DASHEDX2"
    Private Const DWG_CENTER As String = "CENTER"
    Private Const DWG_CENTER2 As String = "CENTER2"
    Private Const DWG_CENTERX2 As String = "CENTERX2"
    Private Const DWG_DASHDOT As String = "DASHDOT"
    Private Const DWG_DASHDOT2 As String = "DASHDOT2"
    Private Const DWG_DASHDOTX2 As String = "DASHDOTX2"
    Private Const DWG_DIVIDE As String = "DIVIDE"
    Private Const DWG_DIVIDE2 As String = "DIVIDE2"
    Private Const DWG_DIVIDEX2 As String = "DIVIDEX2"
    Private Const DWG_HIDDEN As String = "HIDDEN"
    Private Const DWG_HIDDEN2 As String = "HIDDEN2"
    Private Const DWG_HIDDENX2 As String = "HIDDENX2"
    Private Const DWG_ZIGZAG As String = "ZIGZAG"

    Private Const acAlignmentMiddleCenter As Long = 10
    Private Const acAlignmentBottomCenter As Long = 13

    Private myFileName As String
    Private myLayers() As String
    Private myColors() As String

    ''' <summary>
    ''' Keeps layer names and their colors as parallel arrays: entry j of inColors is the color for
    ''' layer j, and the code reads both from index 1, so index 0 is never used as a layer.
    ''' </summary>
    Public Sub New(ByVal inFileName As String, ByVal inLayers() As String, ByVal inColors() As String)
        Dim Mode As OpenMode = OpenMode.Output
        myFileName = inFileName
        myLayers = inLayers
        myColors = inColors
    End Sub

    ''' <summary>
    ''' Starts a new AutoCAD instance and works in its active document; layers are created before
    ''' any entity so the writers can assign them by name.
    ''' </summary>
    Public Overrides Function Initialize() As FunctionResponse
        Dim layIndex As Integer

        acadApp = CreateObject("AutoCAD.Application")
        acadDoc = acadApp.ActiveDocument

        ' set up layers
        For layIndex = 1 To myLayers.GetUpperBound(0)
            With acadDoc.Layers.Add(myLayers(layIndex))
                .Color = myColors(layIndex)
            End With
        Next
        ' Fallback layer for text with no layer; its color 2 matches the default returned by
        ' GetColorFromLayer.
        With acadDoc.Layers.Add("General")
            .Color = "2"
        End With

        moSpace = acadDoc.ModelSpace
        ' Loads every name GetACADLineType can return, so a Linetype assignment on a line finds it
        ' in the drawing.
        DWGLoadLineType(DWG_CONTINUOUS)
        DWGLoadLineType(DWG_DASHED)
        DWGLoadLineType(DWG_DASH_DOT)
        DWGLoadLineType(DWG_DASHDOT2)
        DWGLoadLineType(DWG_ISO_DOT)
        DWGLoadLineType(DWG_CONTINUOUS)

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Finally quits AutoCAD even when SaveAs throws, so the instance does not stay running; the
    ''' exception still reaches the caller.
    ''' </summary>
    Public Overrides Function FinalizeWrite() As FunctionResponse
        Try
            acadDoc.SaveAs(myFileName)
        Finally
            acadApp.Quit()
        End Try
    End Function

    ''' <summary>
    ''' Maps a .NET dash style to one of the line types loaded in Initialize; Solid, Custom and any
    ''' unlisted style all become a continuous line.
    ''' </summary>
    Private Function GetACADLineType(ByVal inStyle As System.Drawing.Drawing2D.DashStyle) As String
        Select Case inStyle
            Case Drawing2D.DashStyle.Custom, Drawing2D.DashStyle.Solid
                Return DWG_CONTINUOUS
            Case Drawing2D.DashStyle.Dash
                Return DWG_DASHED
            Case Drawing2D.DashStyle.DashDot
                Return DWG_DASH_DOT
            Case Drawing2D.DashStyle.DashDotDot
                Return DWG_DASHDOT2
            Case Drawing2D.DashStyle.Dot
                Return DWG_ISO_DOT
            Case Else
                Return DWG_CONTINUOUS
        End Select

    End Function

    ''' <summary>
    ''' Loads one line type from the given .lin file into the document; any exception from the load
    ''' is swallowed so one failed load does not abort Initialize.
    ''' </summary>
    Private Function DWGLoadLineType(ByRef LineTypeName As String, Optional ByRef Filename As String = "acad.lin") As Object
        Dim ex As Exception
        Dim i As Integer

        Try
            acadDoc.Linetypes.Load(LineTypeName, Filename)
        Catch ex
            i = 0 'ignore errors
        End Try

    End Function

    ''' <summary>
    ''' Looks up a layer's color by name, case-insensitively under Option Compare Text; it searches
    ''' only when both arrays exist and share an upper bound, skips index 0, and returns 2 when
    ''' nothing matches. The stored color string is converted to Short, so a non-numeric entry
    ''' throws.
    ''' </summary>
    Private Function GetColorFromLayer(ByVal inLayer As String) As Short
        If Not (myLayers Is Nothing) And Not (myColors Is Nothing) Then
            If myColors.GetUpperBound(0) = myLayers.GetUpperBound(0) Then
                Dim j As Integer
                For j = 1 To myLayers.GetUpperBound(0)
                    If inLayer = myLayers(j) Then Return CType(myColors(j), Short)
                Next
            End If
        End If
        Return 2
    End Function

    ''' <summary>
    ''' Scaled point at z = 0; the layer name is taken straight from DrawProps rather than through
    ''' GetLayer, and any exception is swallowed.
    ''' </summary>
    Public Overrides Function WritePoint2D(ByVal inObj As sPoint2D) As FunctionResponse
        Dim pointObj As Object
        Dim sFac As Double = ScaleFactor
        Try
            Dim iCoords(2) As Double
            iCoords(0) = inObj.X * sFac
            iCoords(1) = inObj.Y * sFac
            iCoords(2) = 0
            pointObj = moSpace.AddPoint(iCoords)
            With pointObj
                .Layer = inObj.DrawProps.Layer
                .TrueColor.ColorIndex = 256 'ByLayer
            End With
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Line between the two scaled endpoints; setting the line type has its own Try so a line type
    ''' that fails to apply still leaves the line on its layer, and any other failure is caught.
    ''' </summary>
    Public Overrides Function WriteLine2D(ByVal inObj As sLine2D) As FunctionResponse
        Dim i As Integer
        Try
            Dim lineObj As Object
            Dim iCoords1(2) As Double
            Dim iCoords2(2) As Double
            Dim c As Double = 1.0
            Dim sFac As Double = ScaleFactor
            iCoords1(0) = inObj.Pt1.X * sFac
            iCoords1(1) = inObj.Pt1.Y * sFac
            iCoords1(2) = 0
            iCoords2(0) = inObj.Pt2.X * sFac
            iCoords2(1) = inObj.Pt2.Y * sFac
            iCoords2(2) = 0
            lineObj = moSpace.AddLine(iCoords1, iCoords2)
            With lineObj
                .Layer = GetLayer(inObj.DrawProps)
                .TrueColor.ColorIndex = 256 'ByLayer
                Try
                    .Linetype = GetACADLineType(inObj.DrawProps.LineStyle)
                Catch ex As Exception
                    i = 1 'ignore errors
                End Try
            End With
        Catch ex As Exception
            i = 1
        End Try
    End Function

    ''' <summary>
    ''' Closed outline from a 1-based point collection, stored as a 3D polyline with z = 0.
    ''' </summary>
    Public Overrides Function WritePolygon2D(ByVal inObj As sPolygon2D) As FunctionResponse
        Dim polyObj As Object
        Dim i As Integer
        Dim sFac As Double = ScaleFactor
        Try
            Dim iNumPoints As Integer = inObj.Points.Count()
            ' Flat array of x, y, z triples: with 3 points it holds 9 values at indices 0 to 8,
            ' and point 2 fills indices 3, 4 and 5.
            Dim iPoints((3 * iNumPoints) - 1) As Double
            For i = 1 To iNumPoints
                iPoints(3 * (i - 1)) = inObj.Points(i).X * sFac
                iPoints(3 * (i - 1) + 1) = inObj.Points(i).Y * sFac
                iPoints(3 * (i - 1) + 2) = 0
            Next
            polyObj = moSpace.Add3DPoly(iPoints)
            ' Closing joins the last vertex back to the first, so the point list need not repeat
            ' the first point.
            polyObj.Closed = True
            polyObj.Layer = GetLayer(inObj.DrawProps)
            polyObj.TrueColor.ColorIndex = 256 'ByLayer
        Catch ex As Exception
            i = 1
        End Try
    End Function

    ''' <summary>
    ''' Same flattening as WritePolygon2D but left open; a failure while setting layer or color
    ''' keeps the polyline already added to model space.
    ''' </summary>
    Public Overrides Function WritePolyline2D(ByVal inObj As sPolyLine2D) As FunctionResponse
        Dim polyObj As Object
        Dim i As Integer
        Dim c As Double = 1
        Dim sFac As Double = ScaleFactor
        Try
            Dim iNumPoints As Integer = inObj.Points.Count()
            Dim iPoints(3 * iNumPoints - 1) As Double
            For i = 1 To iNumPoints
                iPoints(3 * (i - 1)) = inObj.Points(i).X * sFac
                iPoints(3 * (i - 1) + 1) = inObj.Points(i).Y * sFac
                iPoints(3 * (i - 1) + 2) = 0
            Next
            polyObj = moSpace.Add3DPoly(iPoints)
            Try
                polyObj.Layer = GetLayer(inObj.DrawProps)
                polyObj.TrueColor.ColorIndex = 256 'ByLayer
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Single-line text placed relative to RefPoint; text flagged FitInRect goes to the MText path
    ''' instead.
    ''' </summary>
    Public Overrides Function WriteTextBox2D(ByVal inObj As sTextBox) As FunctionResponse
        Dim offsetLen As Double
        Dim offsetVert As Double
        If inObj.FitInRect Then Return WriteTextBox2DFitInRect(inObj)

        Dim i As Integer
        Try
            Dim textObj As Object
            Dim curXPos As Double
            Dim curYPos As Double
            Dim textHeight As Double
            Dim textWidth As Double
            Dim insPt(2) As Double
            Dim sFac As Double = ScaleFactor
            Dim angle As Double

            curXPos = (inObj.RefPoint.X * sFac)
            curYPos = (inObj.RefPoint.Y * sFac)
            textHeight = GetTextSize(inObj.TextProps.Size)
            ' Width is estimated as one text height per character, since no font metrics are read
            ' here.
            textWidth = inObj.Text.Length * textHeight

            'Switch on alignment
            Select Case inObj.TextProps.HAlign
                ' Offsets shift the insertion point, which AddText uses as the text's left
                ' baseline point, so the reference point lands at the requested alignment; an
                ' alignment not listed leaves the offset at zero.
                Case HorAlignTypes.None, HorAlignTypes.FullAuto, HorAlignTypes.Mid
                    offsetLen = -(textWidth) / 2
                Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                    offsetLen = 0
                Case HorAlignTypes.Right, HorAlignTypes.OutRight
                    offsetLen = -(textWidth)
            End Select

            Select Case inObj.TextProps.VAlign
                Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                    offsetVert = -(textHeight) / 2
                Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                    offsetVert = 0
                Case VerAlignTypes.Top, VerAlignTypes.OutTop
                    offsetVert = -(textHeight)
            End Select
            angle = cApp.DegToRadDouble(inObj.Angle)
            ' Rotates the offset (offsetLen, offsetVert) by the text angle. Example: text "AB" at
            ' height 2 is 4 wide; centered both ways gives offsets (-2, -1), so at 0 degrees the
            ' point moves by (-2, -1) and at 90 degrees by (+1, -2).
            curXPos = curXPos + (offsetLen * System.Math.Cos(angle)) - (offsetVert * System.Math.Sin(angle))
            curYPos = curYPos + (offsetLen * System.Math.Sin(angle)) + (offsetVert * System.Math.Cos(angle))
            insPt(0) = curXPos
            insPt(1) = curYPos
            insPt(2) = 0.0
            textObj = moSpace.AddText(inObj.Text, insPt, textHeight)
            With textObj
                ' AutoCAD takes rotation in radians, so the converted angle is used here.
                .Rotation = angle
                .TrueColor.ColorIndex = 256 'ByLayer
                Try
                    .Layer = inObj.DrawProps.Layer
                Catch ex As Exception
                End Try
            End With
        Catch ex As Exception
            i = 1
        End Try
    End Function

    ''' <summary>
    ''' Builds a rectangle from two corners as origin plus width and height, then writes it as a
    ''' closed polygon so it shares that path's scaling and layer handling.
    ''' </summary>
    Public Overrides Function WriteRectangle(ByVal inFmt As sDrawProperties, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As FunctionResponse
        Try
            Dim rect As New sRectangle2D(inX1, inY1, inX2 - inX1, inY2 - inY1)
            Dim p2d As New sPolygon2D(rect)
            p2d.DrawProps = inFmt
            Return WritePolygon2D(p2d)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Draws a two-segment leader through the three points and an arrowhead at the last one, using
    ''' the angle in degrees of the final segment from inPt2 to inPt3.
    ''' </summary>
    Public Overrides Function WriteArrowPointer(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D, ByVal inArrow As sArrowHead, ByVal inFmt As sDrawProperties) As FunctionResponse
        Dim curAngle As Double
        Dim theLine As New sLine2D(inPt2, inPt3)
        curAngle = theLine.AngleDeg
        Dim thePoly As New sPolyLine2D(3)
        thePoly.Points(1) = inPt1
        thePoly.Points(2) = inPt2
        thePoly.Points(3) = inPt3
        thePoly.DrawProps = inFmt
        WritePolyline2D(thePoly)
        ' The flag passed to WriteArrowHead is True when that angle lies strictly between 170 and
        ' 190 or is exactly 0 or 360; for example 175 gives True, while 90 or 5 gives False.
        If (curAngle > 170 And curAngle < 190) Or curAngle = 360 Or curAngle = 0 Then
            Call WriteArrowHead(inArrow, inPt3, True, curAngle, inFmt)
        Else
            Call WriteArrowHead(inArrow, inPt3, False, curAngle, inFmt)
        End If
    End Function

    ''' <summary>
    ''' AddCircle sits outside the Try, so a failure creating the circle reaches the caller; only
    ''' layer and color errors are swallowed. The radius is scaled along with the center.
    ''' </summary>
    Public Overrides Function WriteCircle2D(ByVal inPt As sPoint2D, ByVal inRadius As Double, ByVal inFmt As sDrawProperties) As FunctionResponse
        Dim circleObj As Object
        Dim iCenter(2) As Double
        Dim sFac As Double = ScaleFactor
        iCenter(0) = inPt.X * sFac
        iCenter(1) = inPt.Y * sFac
        iCenter(2) = 0
        circleObj = moSpace.AddCircle(iCenter, (inRadius * sFac))
        Try
            circleObj.Layer = GetLayer(inFmt)
            circleObj.TrueColor.ColorIndex = 256 'ByLayer
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Estimates how far the text must be scaled to fit the rectangle by word-wrapping it, then
    ''' taking the tighter of the width and height limits; empty text returns Single.MaxValue,
    ''' meaning no limit.
    ''' </summary>
    Public Overrides Function ComputeTextScaleToFitRectangle(ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inRect As sRectangle2D) As Double
        Dim myText(0) As String
        Dim myScale As Double = Single.MaxValue
        If inText = "" Then Return myScale '9/12/05
        Dim myVals() As String
        Dim myUBound As Integer
        Dim colIndex As Integer
        Dim lineIndex As Integer
        Dim tempValue As Double
        Dim sFac As Double = ScaleFactor
        Dim myHeight As Double
        Dim myWidth As Double
        Dim temp As Double
        ' Splitting on single spaces always yields at least one element, and runs of spaces give
        ' empty words that the loop skips.
        myVals = inText.Split(" ".ToCharArray())
        myUBound = UBound(myVals)
        If myUBound >= 0 Then
            myWidth = inRect.Width * sFac
            myHeight = inRect.Height * sFac
            ' myText is filled from index 1; temp tracks the measured width of the current line,
            ' with an extra X per word standing in for the following space.
            lineIndex = 1
            ReDim myText(lineIndex)
            temp = GetTextWidth(myVals(0) & "X", inTProps.Size)
            myText(lineIndex) = myVals(0)
            For colIndex = 1 To myUBound
                If myVals(colIndex) <> "" Then
                    ' A word starting with | forces a new line, and the rest of that word, if any,
                    ' begins it.
                    If Left(myVals(colIndex), 1) = "|" Then
                        Dim newLeng As Integer = Len(myVals(colIndex))
                        lineIndex = lineIndex + 1
                        ReDim Preserve myText(lineIndex)
                        temp = 0
                        If newLeng > 1 Then
                            myText(lineIndex) = Right(myVals(colIndex), newLeng - 1)
                        End If
                    Else
                        Dim len As Double = GetTextWidth(myVals(colIndex) & "X", inTProps.Size)
                        ' Greedy wrap: the word joins the current line while the total stays below
                        ' the scaled rectangle width, otherwise it opens a new line; wrapping
                        ' stops once more than 5 lines exist.
                        If temp + len < myWidth Then
                            temp = temp + len
                            myText(lineIndex) = myText(lineIndex) & " " & myVals(colIndex)
                        Else
                            lineIndex = lineIndex + 1
                            ReDim Preserve myText(lineIndex)
                            myText(lineIndex) = myVals(colIndex)
                            temp = len
                            If lineIndex > 5 Then Exit For
                        End If
                    End If
                End If
            Next
        End If
        Dim textWidth As Double
        For colIndex = 1 To lineIndex
            ' The trailing W adds one wide character of margin; each line gives rectangle width
            ' divided by its measured width, and the smallest ratio wins.
            textWidth = GetTextWidth(myText(colIndex) & "W", inTProps.Size)
            If textWidth > 0 Then
                tempValue = myWidth / textWidth
                myScale = System.Math.Min(myScale, tempValue)
            End If
        Next
        ' Height needed is the line count plus a quarter-line gap between lines, in text sizes.
        ' Example: 3 lines at size 2 need (3 + 0.5) * 2 = 7, so a rectangle 14 high allows scale
        ' 2.
        tempValue = (lineIndex + (lineIndex - 1) * 0.25) * GetTextSize(inTProps.Size)
        tempValue = myHeight / tempValue
        myScale = System.Math.Min(myScale, tempValue)
        Return myScale
    End Function

    ''' <summary>
    ''' Writes multi-line text inside the scaled rectangle by picking one of nine anchor points on
    ''' its edges and the matching MText attachment point, so the text grows away from that anchor.
    ''' </summary>
    Private Function WriteTextBox2DFitInRect(ByVal inObj As sTextBox) As FunctionResponse
        Try
            Dim textObj As Object
            Dim sFac As Double = ScaleFactor
            Dim AcadTextHeight As Double
            Dim AcadTextAngle As Double
            Dim AcadTextLayer As String
            Dim AcadTextColor As Integer

            Dim insPt(2) As Double
            AcadTextHeight = inObj.TextProps.Size * sFac
            AcadTextLayer = inObj.DrawProps.Layer
            If AcadTextLayer = "" Then AcadTextLayer = "General" '9/12/05
            AcadTextColor = GetColorFromLayer(inObj.DrawProps.Layer)  '9/12/05
            AcadTextAngle = inObj.Angle
            Dim tWidth, tHeight As Double
            tWidth = inObj.Rectangle.Width * sFac
            tHeight = inObj.Rectangle.Height * sFac

            Dim iPoint As sPoint2D
            ' Starts at the top-left corner of the rectangle, scaled; the moves below are relative
            ' to it and use already scaled sizes.
            iPoint = New sPoint2D(inObj.Rectangle.X1, inObj.Rectangle.Y1 + inObj.Rectangle.Height)
            iPoint.Scale(sFac, sFac)
            Dim inOffsetX, inOffsetY As Double
            ' Inset of a quarter text height from the edges, applied horizontally on left and
            ' right and vertically only at the top.
            inOffsetX = AcadTextHeight * 0.25
            inOffsetY = AcadTextHeight * 0.25
            ' Attachment code in AutoCAD's numbering: 1 to 3 are top left, center and right, 4 to
            ' 6 middle, 7 to 9 bottom. Example: rectangle at (0, 0), 10 wide and 4 high, scale 1,
            ' size 2 gives inset 0.5; right-bottom moves (0, 4) by (9.5, -4) to (9.5, 0) with code
            ' 9.
            Dim myVAlign As String = "    1"
            ' An alignment combination not listed leaves the point at the top-left corner with
            ' attachment code 1.
            Select Case inObj.TextProperties.HAlign
                Case HorAlignTypes.None, HorAlignTypes.FullAuto, HorAlignTypes.Left, HorAlignTypes.OutLeft
                    Select Case inObj.TextProperties.VAlign
                        Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                            iPoint.Move(inOffsetX, -tHeight)
                            myVAlign = "    7"
                        Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                            iPoint.Move(inOffsetX, -tHeight * 0.5)
                            myVAlign = "    4"
                        Case VerAlignTypes.Top, VerAlignTypes.OutTop
                            iPoint.Move(inOffsetX, -inOffsetY)
                            myVAlign = "    1"
                    End Select
                Case HorAlignTypes.Mid
                    Select Case inObj.TextProperties.VAlign
                        Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                            iPoint.Move(tWidth * 0.5, -tHeight)
                            myVAlign = "    8"
                        Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                            iPoint.Move(tWidth * 0.5, -tHeight * 0.5)
                            myVAlign = "    5"
                        Case VerAlignTypes.Top, VerAlignTypes.OutTop
                            iPoint.Move(tWidth * 0.5, -inOffsetY)
                            myVAlign = "    2"
                    End Select
                Case HorAlignTypes.Right, HorAlignTypes.OutRight
                    Select Case inObj.TextProperties.VAlign
                        Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                            iPoint.Move(tWidth - inOffsetX, -tHeight)
                            myVAlign = "    9"
                        Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                            iPoint.Move(tWidth - inOffsetX, -tHeight * 0.5)
                            myVAlign = "    6"
                        Case VerAlignTypes.Top, VerAlignTypes.OutTop
                            iPoint.Move(tWidth - inOffsetX, -inOffsetY)
                            myVAlign = "    3"
                    End Select
            End Select
            Dim tboxHeight As Double = inObj.Rectangle.Height * sFac
            Dim tboxWidth As Double = inObj.Rectangle.Width * sFac
            Dim tCornerX As Double
            Dim tCornerY As Double
            tCornerX = iPoint.X
            tCornerY = iPoint.Y
            insPt(0) = tCornerX
            insPt(1) = tCornerY
            insPt(2) = 0

            ' The MText width is the full scaled rectangle width, so AutoCAD wraps the text at
            ' that width.
            textObj = moSpace.AddMText(insPt, tboxWidth, inObj.Text)
            With textObj
                Try
                    .Layer = GetLayer(inObj.DrawProps)
                Catch ex As Exception
                End Try
                .TrueColor.ColorIndex = 256 'ByLayer
                .Height = AcadTextHeight
                .Rotation = cApp.DegToRadDouble(AcadTextAngle)
                ' The attachment point follows the alignment, so insPt is the matching point of
                ' the text block.
                .AttachmentPoint = CInt(Trim(myVAlign))
            End With
        Catch ex As Exception
        End Try
    End Function

End Class
