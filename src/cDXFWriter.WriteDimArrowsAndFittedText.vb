' Writes DXF group-code and value pairs for two kinds of entity. The first is a filled SOLID
' triangle built from a polygon's first three points, written to DimFileNumber. The second is an
' MTEXT entity anchored inside a text box's rectangle, written to myTempFileNo. Each writer prints
' the current Jhandle in hex as the entity handle and then increments it, so each handle stays
' unique only if every writer advances Jhandle after use. Text geometry is multiplied by
' ScaleFactor before it is written. Option Compare Text makes string comparisons here, such as the
' empty-layer check, case-insensitive.
Option Compare Text

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter

#Region "Attributes"

#End Region

#Region "Special Methods"
    ' Special Methods
    Private Sub WriteDimLineArrowHeadTriangle(ByVal inPg As sPolygon2D)
        ' This writes a solid triangle that is normally used as an arrow head for a dimension line
        ' it would be better if we could use a something like an arrow head block.
        PrintLine(DimFileNumber, "0")
        ' The preceding group 0 starts a new SOLID entity. Its handle (group 5) is Jhandle in hex,
        ' and Jhandle is incremented right away so the next entity gets a fresh handle.
        PrintLine(DimFileNumber, "SOLID")
        PrintLine(DimFileNumber, "  5")
        PrintLine(DimFileNumber, Hex(Jhandle))
        Jhandle = Jhandle + 1
        PrintLine(DimFileNumber, "100")
        PrintLine(DimFileNumber, "AcDbEntity")
        PrintLine(DimFileNumber, "  8")
        PrintLine(DimFileNumber, "0")
        PrintLine(DimFileNumber, "  6")
        PrintLine(DimFileNumber, LineType_Block)
        ' In DXF, colour 0 means BYBLOCK.
        PrintLine(DimFileNumber, " 62")
        PrintLine(DimFileNumber, "0")
        PrintLine(DimFileNumber, "100")
        PrintLine(DimFileNumber, "AcDbTrace")
        PrintLine(DimFileNumber, " 10")
        ' Points are read at indices 1 to 3, so the polygon must hold at least three points from
        ' index 1. Z is always written as 0.0.
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(1).X)))
        PrintLine(DimFileNumber, " 20")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(1).Y)))
        PrintLine(DimFileNumber, " 30")
        PrintLine(DimFileNumber, "0.0")
        PrintLine(DimFileNumber, " 11")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(2).X)))
        PrintLine(DimFileNumber, " 21")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(2).Y)))
        PrintLine(DimFileNumber, " 31")
        PrintLine(DimFileNumber, "0.0")
        PrintLine(DimFileNumber, " 12")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(3).X)))
        PrintLine(DimFileNumber, " 22")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(3).Y)))
        PrintLine(DimFileNumber, " 32")
        PrintLine(DimFileNumber, "0.0")
        ' The fourth corner repeats point 1, so only three distinct vertices are given and the
        ' solid fills a triangle.
        PrintLine(DimFileNumber, " 13")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(1).X)))
        PrintLine(DimFileNumber, " 23")
        PrintLine(DimFileNumber, Trim(Str(inPg.Points.Points(1).Y)))
        PrintLine(DimFileNumber, " 33")
        PrintLine(DimFileNumber, "0.0")
    End Sub
    ' Special Drawing Methods
    Private Function WriteTextBox2DFitInRect(ByVal inObj As sTextBox) As FunctionResponse
        '   Assume colors come in
        Dim FR As FunctionResponse
        Dim curLayer As String
        Dim objID As Integer
        Dim FH As Integer
        Dim curColor As Integer
        Dim curAngle As Double
        Dim curTextSize As Double
        Dim curRectWidth As Double
        Dim curRectHeight As Double
        Dim ulPoint As sPoint2D
        Dim curXmove As Double
        Dim curYmove As Double
        Dim halign As String

        ' An empty layer name falls back to "General". The colour lookup below still receives the
        ' layer exactly as given.
        curLayer = inObj.DrawProps.Layer
        If curLayer = "" Then curLayer = "General"

        curColor = Me.GetColorFromLayer(inObj.DrawProps.Layer, inObj.TextProperties.Color)
        curAngle = inObj.Angle
        curTextSize = inObj.TextProperties.Size * ScaleFactor


        curRectWidth = inObj.Rectangle.Width * ScaleFactor
        curRectHeight = inObj.Rectangle.Height * ScaleFactor

        ' The upper-left corner is built in unscaled units and then scaled. For example, X1=2,
        ' Y1=3, Height=4 and ScaleFactor 10 give (20, 70).
        ulPoint = New sPoint2D(inObj.Rectangle.X1, inObj.Rectangle.Y1 + inObj.Rectangle.Height)

        'Scale the rect
        ulPoint.Scale(ScaleFactor, ScaleFactor)


        ' The inset is a quarter of the scaled text height. For example, Size 1 with ScaleFactor
        ' 10 gives a text height of 10 and an inset of 2.5, used on the left or right side and at
        ' the top.
        curXmove = curTextSize * 0.25
        curYmove = curTextSize * 0.25

        ' This default attachment code 1 (top left) stays in place, with the point unmoved,
        ' whenever no alignment case below matches.
        halign = "    1"
        ' Group 71 codes run 1-3 for top left/centre/right, 4-6 for middle and 7-9 for bottom. The
        ' insertion point moves from the upper-left corner to the matching spot. For example,
        ' Mid/Mid on a 100x40 scaled rectangle moves (50, -20) with code 5.
        Select Case inObj.TextProperties.HAlign
            Case HorAlignTypes.None, HorAlignTypes.FullAuto, HorAlignTypes.Left, HorAlignTypes.OutLeft
                '  @@could adjust if inside or outside (out ones are not inside rect because the drawing coords might still go inside)
                Select Case inObj.TextProperties.VAlign
                    ' Bottom alignment drops the full height with no vertical inset, while top
                    ' alignment uses curYmove.
                    Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                        ulPoint.Move(curXmove, -curRectHeight)
                        halign = "    7"
                    Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                        ulPoint.Move(curXmove, -curRectHeight * 0.5)
                        halign = "    4"
                    Case VerAlignTypes.Top, VerAlignTypes.OutTop
                        ulPoint.Move(curXmove, -curYmove)
                        halign = "    1"
                End Select
            ' Centred text gets no horizontal inset.
            Case HorAlignTypes.Mid
                Select Case inObj.TextProperties.VAlign
                    Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                        ulPoint.Move(curRectWidth * 0.5, -curRectHeight)
                        halign = "    8"
                    Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                        ulPoint.Move(curRectWidth * 0.5, -curRectHeight * 0.5)
                        halign = "    5"
                    Case VerAlignTypes.Top, VerAlignTypes.OutTop
                        ulPoint.Move(curRectWidth * 0.5, -curYmove)
                        halign = "    2"
                End Select
            ' Right alignment sits one inset in from the right edge.
            Case HorAlignTypes.Right, HorAlignTypes.OutRight
                Select Case inObj.TextProperties.VAlign
                    Case VerAlignTypes.Bot, VerAlignTypes.OutBot
                        ulPoint.Move(curRectWidth - curXmove, -curRectHeight)
                        halign = "    9"
                    Case VerAlignTypes.None, VerAlignTypes.FullAuto, VerAlignTypes.Mid
                        ulPoint.Move(curRectWidth - curXmove, -curRectHeight * 0.5)
                        halign = "    6"
                    Case VerAlignTypes.Top, VerAlignTypes.OutTop
                        ulPoint.Move(curRectWidth - curXmove, -curYmove)
                        halign = "    3"
                End Select
        End Select


        'Draw the text box
        FH = myTempFileNo
        ' The handle is read here and advanced only after the whole entity is written.
        objID = Me.Jhandle

        PrintLine(FH, "  0")
        PrintLine(FH, "MTEXT")
        PrintLine(FH, "  5")
        PrintLine(FH, Hex(objID))
        PrintLine(FH, "100")
        PrintLine(FH, "AcDbEntity")
        PrintLine(FH, "  8")
        PrintLine(FH, curLayer)
        PrintLine(FH, "62")
        PrintLine(FH, curColor)
        PrintLine(FH, "100")
        PrintLine(FH, "AcDbMText")
        PrintLine(FH, " 10")

        PrintLine(FH, Str(ulPoint.X))
        PrintLine(FH, " 20")
        PrintLine(FH, Str(ulPoint.Y))
        PrintLine(FH, " 30")
        PrintLine(FH, "0.0")
        PrintLine(FH, " 40")
        PrintLine(FH, Str(curTextSize))
        PrintLine(FH, " 41")
        ' Group 41 is the reference rectangle width, so MTEXT wraps lines within the scaled
        ' rectangle.
        PrintLine(FH, Str(curRectWidth))
        PrintLine(FH, " 71")
        PrintLine(FH, halign)

        ' Group 72 value 5 sets the drawing direction to "by style".
        PrintLine(FH, " 72")
        PrintLine(FH, "    5")
        ' CRLF is replaced first so that a pair becomes one \P paragraph break, not two.
        Dim mText As String = Replace(Replace(Replace(inObj.Text, vbCrLf, "\P"), vbCr, "\P"), vbLf, "\P")
        ' Text longer than 250 characters goes out in group 3 chunks, with the remainder last in
        ' group 1. For example, 600 characters give two 250-character chunks and then 100
        ' characters. Empty text yields only an empty group 1.
        Do While Len(mText) > 250
            PrintLine(FH, "3")
            PrintLine(FH, mText.Substring(0, 250))
            mText = mText.Substring(250)
        Loop
        PrintLine(FH, "1")
        PrintLine(FH, mText)
        ' Group 73 value 1 sets the "at least" line spacing style, and group 44 sets the spacing
        ' factor to 1.0.
        PrintLine(FH, " 73")
        PrintLine(FH, "    1")
        PrintLine(FH, " 44")
        PrintLine(FH, "1.0")
        ' Group 50 is the rotation, converted from degrees to radians.
        PrintLine(FH, "50")
        PrintLine(FH, Str(cApp.DegToRadDouble(curAngle)))
        ' Extended data under the ACAD application wraps the 73 and 44 values between the
        ' MTEXTBEGIN and MTEXTEND markers as 1070 integers.
        PrintLine(FH, "1001")
        PrintLine(FH, "ACAD")
        PrintLine(FH, "1000")
        PrintLine(FH, "MTEXTBEGIN")
        PrintLine(FH, "1070")
        PrintLine(FH, "    73")
        PrintLine(FH, "1070")
        PrintLine(FH, "     1")
        PrintLine(FH, "1070")
        PrintLine(FH, "    44")
        PrintLine(FH, "1070")
        PrintLine(FH, "     0")
        PrintLine(FH, "1000")
        PrintLine(FH, "MTEXTEND")
        objID = objID + 1 : Me.Jhandle = objID
        Return FR
    End Function
#End Region

End Class
