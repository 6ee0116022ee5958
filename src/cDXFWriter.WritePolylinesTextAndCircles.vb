' Writes 2D drawing objects as DXF group-code and value line pairs. Open lightweight polylines and
' text go to the temporary entity file myTempFileNo, points and circles are passed to helper
' methods, and dimension line segments go to DimFileNumber. The polyline, text and circle writers
' scale coordinates by the class's ScaleFactor and use layer "General" when none is set. Each
' entity written directly here takes its handle from the shared counter Jhandle and advances it by
' one, so both files draw from one sequence. ComputeTextScaleToFitRectangle word-wraps text to a
' rectangle's width and returns the largest scale at which the wrapped lines fit.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter

    ''' <summary>
    ''' Linetype for dimension lines, so they take the linetype of the block that contains them.
    ''' </summary>
    Private Const LineType_Block As String = "BYBLOCK"


    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Write Polyline 2D
    Public Overrides Function WritePolyline2D(ByVal inObj As sPolyLine2D) As FunctionResponse
        ' Writes one open LWPOLYLINE with zero elevation and width and one vertex pair per point;
        ' no response value is set.
        Dim FileNo As Integer

        Dim Layer, Ltype As String, I As Integer
        Dim X, Y As Double
        Dim ScaleFactor As Double
        Dim ColorIndex As Short
        Dim MainString As String

        FileNo = myTempFileNo

        Layer = inObj.DrawProps.Layer
        Ltype = GetACADLineType(inObj.DrawProps.LineStyle)
        ' Colour is looked up from the layer as given, before an empty layer is replaced by
        ' "General" below.
        ColorIndex = GetColorFromLayer(inObj.DrawProps.Layer, inObj.DrawProps.LineColor)
        'check for no layer
        If Layer = "" Then
            Layer = "General"
        End If

        ScaleFactor = Me.ScaleFactor

        Dim Elevation As Double = 0
        Dim ConstantWidth As Double = 0

        Dim nPts As Integer

        nPts = inObj.Points.Count

        ' The handle is captured before writing, and the shared counter is advanced only once all
        ' vertices are out.
        Dim MyHand As Integer = Jhandle

        PrintLine(FileNo, "  0")
        PrintLine(FileNo, "LWPOLYLINE")


        'Handle
        PrintLine(FileNo, "  5")
        ' Hex gives uppercase hexadecimal, e.g. handle 255 is written as FF.
        PrintLine(FileNo, Hex(MyHand))

        PrintLine(FileNo, "100")
        PrintLine(FileNo, "AcDbEntity")

        'Layer, linetype and colour index
        PrintLine(FileNo, "  8")
        PrintLine(FileNo, Layer)
        PrintLine(FileNo, "  6")
        PrintLine(FileNo, Ltype)
        PrintLine(FileNo, " 62")
        PrintLine(FileNo, ColorIndex)

        'Begin Polyline specific code 
        PrintLine(FileNo, "100")
        PrintLine(FileNo, "AcDbPolyline")

        'Number of vertices in lwpolyline

        PrintLine(FileNo, "90")
        ' Str keeps a leading space for the non-negative count, e.g. 4 vertices are written as "
        ' 4".
        PrintLine(FileNo, Str(nPts))

        'Polyline flag (bit-coded);
        'default is 0; 1 = closed; 128 = plinegen
        ' The code is padded like the others, and the values of 38 and 39 carry no leading space:
        ' a line-by-line reader such as cDXFReader takes a value line " 0" for a group 0 code.
        PrintLine(FileNo, " 70")
        ' Flag 0 leaves the polyline open, so the last point is not joined to the first.
        PrintLine(FileNo, Str(0))

        'Elevation (optional)
        PrintLine(FileNo, "38")
        PrintLine(FileNo, Trim(Str(Elevation)))

        'Constant width (default 0.0)
        PrintLine(FileNo, "39")
        PrintLine(FileNo, Trim(Str(ConstantWidth)))

        ' Points are read as a 1-based collection, items 1 to nPts; an empty collection writes the
        ' header with count 0 and no vertices.
        For I = 1 To nPts
            X = inObj.Points.Item(I).X * ScaleFactor
            Y = inObj.Points.Item(I).Y * ScaleFactor

            PrintLine(FileNo, " 10")

            ' Str puts a space in place of the sign of a non-negative number, so that character is
            ' cut off; e.g. 2.5 scaled by 10 gives Str " 25", written as "25", while -25 stays
            ' "-25".
            If X < 0 Then
                MainString = Str(X)
            Else
                MainString = Right(Str(X), Len(Str(X)) - 1)
            End If
            PrintLine(FileNo, MainString)

            PrintLine(FileNo, " 20")

            If Y < 0 Then
                MainString = Str(Y)
            Else
                MainString = Right(Str(Y), Len(Str(Y)) - 1)
            End If
            PrintLine(FileNo, MainString)
        Next I

        Jhandle = Jhandle + 1


    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Write Point 2D
    Public Overrides Function WritePoint2D(ByVal inObj As sPoint2D) As FunctionResponse
        Dim ScaleFactor As Double
        ScaleFactor = Me.ScaleFactor

        Dim ColorIndex As Short
        ColorIndex = GetColorFromLayer(inObj.DrawProps.Layer, inObj.DrawProps.LineColor)

        ' The point is written through MakeZ51AddPoint at z 0 with the layer as given; no
        ' "General" default is applied here.
        Call MakeZ51AddPoint(myTempFileNo, inObj.X * ScaleFactor, inObj.Y * ScaleFactor, 0.0, inObj.DrawProps.Layer, ColorIndex)

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Write textbox 2D
    Public Overrides Function WriteTextBox2D(ByVal inObj As sTextBox) As FunctionResponse


        ' Writes a single-line TEXT entity centred on the middle of an estimated text box, so the
        ' requested alignment becomes an offset from the reference point.
        Dim TextToWrite As String = inObj.Text
        Dim AngleInDegrees As Double 'in degrees
        Dim AngleInRadians As Double
        Dim TextHeight As Double
        Dim ColorIndex As Integer
        Dim HorizontalOffset As Double
        Dim VerticalOffset As Double
        Dim XL, YB As Double
        Dim xO, yO, zO As Double
        Dim ScaleFactor As Double
        Dim MainString As String
        Dim Layer As String = inObj.DrawProps.Layer
        If Layer = "" Then Layer = "General"

        ' A zero size is replaced by 8 on the passed object before the height is derived, and this
        ' also happens before the fit-in-rectangle branch.
        If (inObj.TextProps.Size = 0) Then inObj.TextProps.Size = 8.0#

        TextHeight = GetTextSize(inObj.TextProps.Size)
        ' Colour comes from TextProperties.Color, not the line colour used for polylines and
        ' circles.
        ColorIndex = GetColorFromLayer(inObj.DrawProps.Layer, inObj.TextProperties.Color)

        AngleInDegrees = inObj.Angle
        ScaleFactor = Me.ScaleFactor

        If inObj.FitInRect Then
            ' Fitted text is handled entirely by WriteTextBox2DFitInRect; nothing below runs for
            ' it, and no handle is taken here.
            Call WriteTextBox2DFitInRect(inObj)
            Return FunctionResponse.OK
        End If

        xO = inObj.RefPoint.X * ScaleFactor
        yO = inObj.RefPoint.Y * ScaleFactor
        zO = 0.0#

        Dim TextWidth As Double
        Dim TextHeightBoxY As Double

        'Calculate bounding box for fit code
        TextWidth = inObj.Text.Length * TextHeight + TextHeight
        ' Width is estimated as one height per character plus one more, and height as 1.5 heights;
        ' e.g. "ABC" at height 2 gives a box 8 wide and 3 high.
        TextHeightBoxY = TextHeight * 1.5

        'Calculate auxillary offsets to bounding box
        'May have to be made width sensitive in the future

        'HORIZONTAL
        Select Case inObj.TextProps.HAlign
            Case HorAlignTypes.FullAuto, HorAlignTypes.Mid
                HorizontalOffset = 0.0#
            ' A left-aligned reference point is the box's left edge, so the centre lies half a
            ' width to the right, e.g. offset 4 for width 8; right alignment mirrors this.
            Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                HorizontalOffset = TextWidth / 2.0#
            Case HorAlignTypes.Right, HorAlignTypes.OutRight
                HorizontalOffset = -TextWidth / 2.0#
        End Select

        'VERTICAL
        Select Case inObj.TextProps.VAlign
            Case VerAlignTypes.FullAuto, VerAlignTypes.Mid
                VerticalOffset = 0.0#
            Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                ' Bottom alignment puts the centre half the box height above the point, e.g. 1.5
                ' for height 3; top alignment puts it below.
                VerticalOffset = TextHeightBoxY / 2.0#
            Case VerAlignTypes.Top, VerAlignTypes.OutTop
                VerticalOffset = -TextHeightBoxY / 2.0#
        End Select

        'Begin rotation transformations

        'Requires trig functions radians
        AngleInRadians = cApp.DegToRadDouble(AngleInDegrees)

        'All transformations from a rotation matrix

        XL = xO + HorizontalOffset * Math.Cos(AngleInRadians) - VerticalOffset * Math.Sin(AngleInRadians)
        ' The offset turns with the text; e.g. at 90 degrees an offset of (4, 0) moves the centre
        ' to (xO, yO + 4).
        YB = yO + HorizontalOffset * Math.Sin(AngleInRadians) + VerticalOffset * Math.Cos(AngleInRadians)

        ' The handle is captured here, and the counter is advanced once the entity is complete.
        Dim MyHand As Integer = Jhandle

        PrintLine(myTempFileNo, "  0")
        PrintLine(myTempFileNo, "TEXT")

        'handle
        PrintLine(myTempFileNo, "5")
        PrintLine(myTempFileNo, Hex(MyHand))
        PrintLine(myTempFileNo, "100")
        PrintLine(myTempFileNo, "AcDbEntity")

        'layer
        PrintLine(myTempFileNo, "8")
        PrintLine(myTempFileNo, Layer)

        'Colour index 
        PrintLine(myTempFileNo, "62")
        PrintLine(myTempFileNo, ColorIndex)

        PrintLine(myTempFileNo, "100")
        PrintLine(myTempFileNo, "AcDbText")


        'insertion point
        PrintLine(myTempFileNo, " 10")
        ' The same sign-space stripping as for polyline vertices is applied to every coordinate
        ' and to the height.
        If XL < 0 Then
            MainString = Str(XL)
        Else
            MainString = Right(Str(XL), Len(Str(XL)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        PrintLine(myTempFileNo, " 20")

        If YB < 0 Then
            MainString = Str(YB)
        Else
            MainString = Right(Str(YB), Len(Str(YB)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        PrintLine(myTempFileNo, " 30")
        If zO < 0 Then
            MainString = Str(zO)
        Else
            MainString = Right(Str(zO), Len(Str(zO)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)


        'text height
        PrintLine(myTempFileNo, "40")
        If TextHeight < 0 Then
            MainString = Str(TextHeight)
        Else
            MainString = Right(Str(TextHeight), Len(Str(TextHeight)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        'text value
        PrintLine(myTempFileNo, "1")
        PrintLine(myTempFileNo, TextToWrite)

        'rotation
        PrintLine(myTempFileNo, "50")
        ' Rotation is written in degrees, while the offsets above used radians.
        If AngleInDegrees < 0 Then
            MainString = Str(AngleInDegrees)
        Else
            MainString = Right(Str(AngleInDegrees), Len(Str(AngleInDegrees)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        'alignment flags
        PrintLine(myTempFileNo, " 72")
        ' Value 4 is DXF's Middle alignment, which centres the text horizontally and vertically on
        ' the group 11 point; group 10 repeats the same point.
        PrintLine(myTempFileNo, "4")

        'Required second alignment point when flags = 4
        PrintLine(myTempFileNo, " 11")
        If XL < 0 Then
            MainString = Str(XL)
        Else
            MainString = Right(Str(XL), Len(Str(XL)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        PrintLine(myTempFileNo, " 21")

        If YB < 0 Then
            MainString = Str(YB)
        Else
            MainString = Right(Str(YB), Len(Str(YB)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        PrintLine(myTempFileNo, " 31")
        If zO < 0 Then
            MainString = Str(zO)
        Else
            MainString = Right(Str(zO), Len(Str(zO)) - 1)
        End If
        PrintLine(myTempFileNo, MainString)

        'Normal vector (required since version R13)
        '*******************************************************************************************
        PrintLine(myTempFileNo, "210")
        ' The extrusion direction (0, 0, 1) keeps the text in the ordinary XY plane.
        PrintLine(myTempFileNo, "0")

        PrintLine(myTempFileNo, "220")
        PrintLine(myTempFileNo, "0")

        PrintLine(myTempFileNo, "230")
        PrintLine(myTempFileNo, "1")


        'Text value and modifications
        PrintLine(myTempFileNo, "100")
        ' In the format, the second AcDbText marker comes before the vertical-alignment group;
        ' that group is not written, so the entity ends here.
        PrintLine(myTempFileNo, "AcDbText")


        Jhandle = Jhandle + 1


    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Write Circle 2D
    Public Overrides Function WriteCircle2D(ByVal inPt As sPoint2D, ByVal inRadius As Double, ByVal inFmt As sDrawProperties) As FunctionResponse
        ' Colour is taken from the layer as given, before the "General" default; the circle itself
        ' is written by AddCircle at z 0.
        Dim ColorIndex As Short
        ColorIndex = GetColorFromLayer(inFmt.Layer, inFmt.LineColor)

        Dim Layer As String, Ltype As String
        Ltype = GetACADLineType(inFmt.LineStyle)

        Dim ScaleFactor As Double
        Layer = inFmt.Layer
        'check for no layer
        If Layer = "" Then
            Layer = "General"
        End If

        ScaleFactor = Me.ScaleFactor
        ' The radius is scaled like the centre, e.g. radius 5 with scale 10 becomes 50.
        Call Me.AddCircle(CShort(myTempFileNo), New sPoint3D(inPt.X * ScaleFactor, inPt.Y * ScaleFactor, 0.0#), inRadius * ScaleFactor, Layer, ColorIndex, Ltype)
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Overriden function ComputeTextScaleToFitRectangle
    Public Overrides Function ComputeTextScaleToFitRectangle(ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inRect As sRectangle2D) As Double
        ' Word-wraps the text to the rectangle's width, then returns the smallest of the per-line
        ' width ratios and the height ratio, which is the largest scale at which all wrapped lines
        ' fit.
        Dim CurrScale As Double
        Dim WordWidth As Double

        Dim I As Integer
        Dim TotalWidth As Double
        Dim TotalHeight As Double
        Dim NewStr(0) As String
        Dim LineCount As Integer
        Dim WidthNeeded As Double
        Dim WidthTrial As Double
        Dim WordLength As Integer

        ' Starting at Single.MaxValue lets each Math.Min only lower the result; empty text returns
        ' this value unchanged.
        ComputeTextScaleToFitRectangle = Global.System.Single.MaxValue

        Dim ScaleFactor As Double = Me.ScaleFactor
        If inText = "" Then Exit Function

        Dim OrigStrings() As String
        Dim SSis As Integer

        ' Words are split on single spaces, so runs of spaces give empty items, which are skipped
        ' below.
        OrigStrings = inText.Split(" ".ToCharArray)

        SSis = UBound(OrigStrings)
        If SSis < 0 Then GoTo end1200

        TotalWidth = (inRect.Width * ScaleFactor)
        TotalHeight = (inRect.Height * ScaleFactor)

        LineCount = 1
        ReDim Preserve NewStr(LineCount)
        ' Each word is measured with an "X" appended, which accounts for the space after it.
        WordWidth = GetTextWidth(OrigStrings(0) + "X", inTProps.Size)
        NewStr(LineCount) = OrigStrings(0)

        For I = 1 To SSis
            If OrigStrings(I) = "" Then GoTo 1230
            ' A word beginning with "|" forces a line break, and the rest of that word starts the
            ' new line, but the running width restarts at 0 without it.
            If Left(OrigStrings(I), 1) = "|" Then
                WordLength = Len(OrigStrings(I))
                LineCount = LineCount + 1
                ReDim Preserve NewStr(LineCount)
                WordWidth = 0
                If WordLength > 1 Then
                    NewStr(LineCount) = Right(OrigStrings(I), WordLength - 1)
                End If
            Else
                WidthNeeded = GetTextWidth(OrigStrings(I) + "X", inTProps.Size)
                ' The comparison is strict, so a word that would exactly reach the width starts a
                ' new line.
                If (WordWidth + WidthNeeded) < TotalWidth Then
                    WordWidth = WordWidth + WidthNeeded
                    NewStr(LineCount) = NewStr(LineCount) & " " & OrigStrings(I)
                Else
                    LineCount = LineCount + 1
                    ReDim Preserve NewStr(LineCount)
                    If WidthNeeded > WordWidth Then
                        NewStr(LineCount) = OrigStrings(I)
                        WordWidth = WidthNeeded
                    Else
                        LineCount = LineCount + 1
                        ReDim Preserve NewStr(LineCount)
                        WordWidth = 0
                        I = I - 1
                    End If
                    ' Once more than five lines exist, wrapping stops and the remaining words are
                    ' left out of the measurement.
                    If LineCount > 5 Then GoTo end1200
                End If
            End If
1230:
        Next

end1200:
        'LineCount: current number of lines
        For I = 1 To LineCount
            ' Each line is measured with a trailing "W" as a margin; e.g. a rectangle width of 100
            ' and a measured line of 40 give scale 2.5. An empty line measures as "W" alone.
            WidthTrial = GetTextWidth(NewStr(I) + "W", inTProps.Size)

            If WidthTrial > 0 Then
                CurrScale = TotalWidth / WidthTrial
                ComputeTextScaleToFitRectangle = Math.Min(ComputeTextScaleToFitRectangle, CurrScale)
            End If
        Next I

        ' Stacked height counts each line, a quarter line of spacing between lines and 0.2 of
        ' margin; e.g. 3 lines of text height 2 need (3 + 0.5 + 0.2) x 2 = 7.4, so a rectangle
        ' height of 37 gives scale 5.
        CurrScale = (LineCount + (LineCount - 1) * 0.25 + 0.2) * GetTextSize(inTProps.Size)
        CurrScale = TotalHeight / CurrScale
        ComputeTextScaleToFitRectangle = Math.Min(ComputeTextScaleToFitRectangle, CurrScale)


        Return ComputeTextScaleToFitRectangle
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'utilities
    Private Sub WriteDimLineLine(ByVal DimLayer As String, ByVal inLine As sLine2D)

        ' Unpacks the segment's end points for the coordinate overload.
        Call WriteDimLineLine(DimLayer, inLine.Pt1.X, inLine.Pt1.Y, inLine.Pt2.X, inLine.Pt2.Y)
    End Sub

    ''' <summary>
    ''' Writes one LINE entity to DimFileNumber rather than the temporary entity file; coordinates
    ''' are written as given, without ScaleFactor, at z 0.0.
    ''' </summary>
    Private Sub WriteDimLineLine(ByVal DimLayer As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)


        PrintLine(DimFileNumber, "  0")

        PrintLine(DimFileNumber, "LINE")

        'handle
        PrintLine(DimFileNumber, "5")
        ' The handle is taken and the shared counter advanced at once, so dimension lines use the
        ' same sequence as entities in the other file.
        PrintLine(DimFileNumber, Hex(Jhandle))
        Jhandle = Jhandle + 1


        PrintLine(DimFileNumber, "100")
        PrintLine(DimFileNumber, "AcDbEntity")

        PrintLine(DimFileNumber, "  8")
        PrintLine(DimFileNumber, DimLayer)

        PrintLine(DimFileNumber, "  6")
        PrintLine(DimFileNumber, LineType_Block)

        PrintLine(DimFileNumber, "62")
        ' Colour 0 means BYBLOCK, matching the linetype, so the line takes its colour from the
        ' enclosing block.
        PrintLine(DimFileNumber, "     0")


        PrintLine(DimFileNumber, "100")
        PrintLine(DimFileNumber, "AcDbLine")

        PrintLine(DimFileNumber, " 10")
        ' Trim removes Str's sign space, e.g. 3 is written as "3"; negative values keep their
        ' minus sign.
        PrintLine(DimFileNumber, Trim(Str(inX1)))

        PrintLine(DimFileNumber, " 20")
        PrintLine(DimFileNumber, Trim(Str(inY1)))

        PrintLine(DimFileNumber, " 30")
        PrintLine(DimFileNumber, "0.0")

        PrintLine(DimFileNumber, " 11")
        PrintLine(DimFileNumber, Trim(Str(inX2)))

        PrintLine(DimFileNumber, " 21")
        PrintLine(DimFileNumber, Trim(Str(inY2)))

        PrintLine(DimFileNumber, " 31")
        PrintLine(DimFileNumber, "0.0")


    End Sub

End Class
