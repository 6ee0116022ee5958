' Loads a DXF drawing as text, line by line, into arrays of layers, lines, lightweight polylines,
' circles and multiline texts, then hands them out as layer names, entity kinds, view options and
' a 2D view. ReadNativeModel reads one open file in two passes: it scans to the LAYER table and
' reads its records, then continues from that point to the ENTITIES section, where ReadEntities
' passes each entity name to a reader. All readers share the current line in myExp through
' ReadNextLine, which also raises FileReadProgress, and each reader stops once it has read the
' next group code 0, so the caller's next read gives the following record name. The colour table
' is loaded before any layer is read, because layer colours are looked up in it. Every array is
' used from index 1, with slot 0 left empty, and Option Compare Text makes every keyword and
' layer-name comparison ignore case.
Option Compare Text
Option Explicit On 
Option Strict Off

Imports CSINAControls
Imports System.Drawing

Public Class cDXFReader
    Inherits cGraphicFileReader

    ''' <summary>
    ''' The line most recently read by ReadNextLine: a cursor that all the readers share. Each
    ''' reader expects it to hold the record name or group code it was called on.
    ''' </summary>
    Private myExp As String = ""
    ''' <summary>
    ''' Set only once ReadNativeModel has finished both passes; until then GetViewOptionsFromLayers
    ''' returns empty options.
    ''' </summary>
    Private myModelAvailable As Boolean = False
    Private myCounter As Integer = 0
    ''' <summary>
    ''' Lines read since the last FileReadProgress event. ReadNextLine resets it to 0 each time it
    ''' raises the event.
    ''' </summary>
    Private myLineProgCounter As Integer
    ''' <summary>
    ''' File length divided by 25, taking 25 bytes as an average line, so the real line count can be
    ''' higher or lower.
    ''' </summary>
    Private myLinesEstimate As Integer
    ''' <summary>
    ''' One hundredth of the estimate, so about a hundred progress events are raised over a file.
    ''' </summary>
    Private myLineCountStep As Integer
    ''' <summary>
    ''' Each count is the number of filled entries in its array and the index of the last one, since
    ''' slot 0 is never filled.
    ''' </summary>
    Private myLayerCount As Integer = 0
    Private myPointCount As Integer = 0
    Private myLineCount As Integer = 0
    Private myPLineCount As Integer = 0
    Private myCircleCount As Integer = 0
    Private my3DFaceCount As Integer = 0
    Private myMTextCount As Integer = 0

    ''' <summary>
    ''' Each array starts at one empty slot in Initialize and grows by one with ReDim Preserve for
    ''' each record read.
    ''' </summary>
    Private dxfLayers() As sDxfLayer
    Private dxfPoints() As sDXFPoint
    Private dxfLines() As sDxfLine
    Private dxfPLines() As sDxfPLine
    Private dxfCircles() As sDXFCircle
    Private dxfMTexts() As sDXFMText
    Private dxfTDFaces() As sDxfTDFace
    ''' <summary>
    ''' Entry n holds the RGB of line n of the colour file, so a group 62 colour id is used directly
    ''' as the index. Entry 0 is never read from the file.
    ''' </summary>
    Private dxfColors() As Color

    ''' <summary>
    ''' ColorID keeps the raw group 62 value. Color is set only when that id is within the colour
    ''' table; otherwise it stays the empty Color.
    ''' </summary>
    Private Structure sDxfLayer
        Dim Name As String
        Dim Handle As String
        Dim Color As Color
        Dim ColorID As Integer
    End Structure

    Private Structure sDXFCircle
        Dim Center As sDXFPoint
        Dim Rad As Double
        Dim Layer As String
        Dim Handle As String
        Dim No As Integer
        ''' <summary>
        ''' The circle is made flat: Center.Z is dropped, and the radius is passed before the centre
        ''' coordinates.
        ''' </summary>
        Public Function ToCircle2D() As sCircle2D
            Return New sCircle2D(Rad, Center.X, Center.Y)
        End Function
        ''' <summary>
        ''' Turns the circle into a closed outline of inPtCount points taken from
        ''' sCircle2D.GetPoints, and marks it unfilled.
        ''' </summary>
        Public Function ToPolygon(ByVal inPtCount As Integer) As sPolygon2D
            Dim cir1 As sCircle2D = ToCircle2D()
            Dim pol1 As New sPolygon2D(inPtCount)
            pol1.Points = cir1.GetPoints(inPtCount, True, True)
            pol1.DrawProps.Filled = False
            Return pol1
        End Function
    End Structure

    ''' <summary>
    ''' Angle is stored as read from group 50, and Align holds the group 71 attachment code;
    ''' GetView2D converts both.
    ''' </summary>
    Private Structure sDXFMText
        Dim RefPt As sDXFPoint
        Dim Angle As Double
        Dim Size As Double
        Dim Text As String
        Dim Layer As String
        Dim RectW As Double
        Dim RectH As Double
        Dim Align As Double
    End Structure

    Private Structure sDxfLine
        Dim Pt1 As sDXFPoint
        Dim Pt2 As sDXFPoint
        Dim Layer As String
        Dim Handle As String
        Dim No As Integer
        Dim Color As Integer
        ''' <summary>
        ''' Only X and Y of both ends are kept. Tag carries the layer name so the line can later be
        ''' grouped by layer.
        ''' </summary>
        Public Function ToLine2D() As sLine2D
            Dim res As sLine2D = New sLine2D(Pt1.ToPoint2D, Pt2.ToPoint2D)
            res.Tag = Layer
            Return res
        End Function

    End Structure

    Private Structure sDxfTDFace
        Dim Pt1 As sDXFPoint
        Dim Pt2 As sDXFPoint
        Dim pt3 As sDXFPoint
        Dim pt4 As sDXFPoint
        Dim Layer As String
        Dim Handle As String
        Dim No As Integer
        Dim Color As Integer
    End Structure

    ''' <summary>
    ''' Serves both as a point of its own and as each coordinate of the other entities, which mostly
    ''' fill only X, Y and Z.
    ''' </summary>
    Private Structure sDXFPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Color As Integer
        Dim Layer As String
        Dim No As Integer
        Dim Handle As String
        Public Function ToPoint2D() As sPoint2D
            Return New sPoint2D(X, Y)
        End Function
    End Structure

    Private Structure sDxfPLine
        Dim Pts() As sDXFPoint
        Dim Layer As String
        Dim Handle As String
        Dim No As Integer
        Dim Closed As Boolean
        Dim Color As Integer
        ''' <summary>
        ''' Copies vertices 1 to the upper bound of Pts into a polyline of the same size; Pts(0) is
        ''' never copied. Example: 4 vertices with Closed set give 5 points, and the 5th equals the
        ''' 1st.
        ''' </summary>
        Public Function ToPolyline2D() As sPolyLine2D
            Dim i As Integer
            Dim ptUB As Integer = Pts.GetUpperBound(0)
            Dim res As New sPolyLine2D(ptUB)
            For i = 1 To ptUB
                res.Points(i) = Pts(i).ToPoint2D()
            Next i
            res.Tag = Layer
            If Closed Then
                ' The inner array grows by one slot so the first vertex can be repeated at the
                ' end, closing the outline.
                ReDim Preserve res.Points.Points(ptUB + 1)
                res.Points.Points(ptUB + 1) = res.Points(1)
            End If
            Return res
        End Function

    End Structure

    ''' <summary>
    ''' TotalLines is the estimate from file length, so CurrentLine can exceed it. CurrentLine
    ''' counts every line this instance has read.
    ''' </summary>
    Public Event FileReadProgress(ByVal CurrentLine As Integer, ByVal TotalLines As Integer)

    ''' <summary>
    ''' Each entity array is cut back to its single unused slot 0, so later ReDim Preserve and
    ''' GetUpperBound calls work on it. The colour table is then reloaded from the resource file.
    ''' </summary>
    Private Function Initialize() As FunctionResponse
        Dim i As Integer = 0
        ReDim dxfLayers(i)
        ReDim dxfPoints(i)
        ReDim dxfLines(i)

        ReDim dxfPLines(i)
        ReDim dxfCircles(i)
        ReDim dxfMTexts(i)
        ReDim dxfTDFaces(i)

        Call InitializeACADColors()
    End Function

    ''' <summary>
    ''' The error handler is active only when cApp.ForRelease is set. Otherwise any read or
    ''' conversion error goes up to the caller instead of returning NotOK.
    ''' </summary>
    Public Overrides Function ReadNativeModel(ByVal inFileName As String) As FunctionResponse
        If cApp.ForRelease Then On Error GoTo Err
        Initialize()
        Me.myFileName = inFileName

        myFileNo = FreeFile()
        FileOpen(myFileNo, inFileName, OpenMode.Input)
        Dim aLen As Long = FileLen(inFileName)
        ' Example: a 250,000-byte file gives an estimate of 10,000 lines and a progress step of
        ' 100. The divisions are rounded on assignment to Integer.
        myLinesEstimate = aLen / 25
        myLineCountStep = myLinesEstimate / 100
        myLineProgCounter = 0
        ' First pass. It stops after the first LAYER table, so a file without one is read to its
        ' end here, and the second pass then finds nothing.
        While Not EOF(myFileNo)
            Call ReadNextLine()
            Select Case myExp
                Case "TABLE"
                    ' In DXF a TABLE record is followed by a group code line and then the table
                    ' name, so the second read brings the name into myExp.
                    Call ReadNextLine()
                    Call ReadNextLine()
                    Select Case myExp
                        Case "LAYER"
                            ' The table's own header is passed over, so that ReadLayers counts
                            ' only the LAYER records.
                            Call ReadNextLine()
                            Call ReadLayers()
                            Exit While
                        Case Else
                    End Select
                Case Else
            End Select
        End While

        ' Second pass. It resumes where the layer reading stopped, so only an ENTITIES section
        ' that comes after the LAYER table is found.
        While Not EOF(myFileNo)
            Call ReadNextLine()
            Select Case myExp
                Case "SECTION"
                    Call ReadNextLine()
                    Call ReadNextLine()
                    Select Case myExp
                        Case "ENTITIES"
                            ' Each ENTITIES section found is read; it returns at ENDSEC, and the
                            ' scan then goes on.
                            Call ReadEntities()
                        Case Else
                    End Select
                Case Else
            End Select
        End While

        FileClose(myFileNo)
        ' Reached only when no error was raised, and it enables GetViewOptionsFromLayers.
        myModelAvailable = True
        Return FunctionResponse.OK
Err:
        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' Runs until ENDSEC or end of file, switching on the name in myExp. Each reader consumes its
    ''' group code and value pairs up to and including the next group code 0, so the read at the
    ''' bottom of the loop gives the next entity name.
    ''' </summary>
    Private Function ReadEntities() As FunctionResponse
        While Not EOF(myFileNo)
            Select Case myExp
                Case "ENDSEC"
                    Exit While
                ' POINT and 3DFACE are matched but not read; their lines are stepped over one at a
                ' time by the read at the bottom of the loop, like any unknown entity.
                Case "POINT"
                Case "LWPOLYLINE"
                    Call ReadPLine()
                Case "LINE"
                    Call ReadLine()
                Case "CIRCLE"
                    Call ReadCircle()
                Case "MTEXT"
                    Call ReadMText()
                Case "3DFACE"
            End Select
            Call ReadNextLine()
        End While
    End Function

    Public Overrides Function GetLayerNames() As String()
        ' One more slot than layers, with slot 0 left as Nothing; names are in table order from
        ' index 1.
        Dim res(myLayerCount) As String
        For i As Integer = 1 To myLayerCount
            res(i) = dxfLayers(i).Name
        Next i
        Return res
    End Function

    Public Overrides Function GetEntityNames() As String()
        Dim lCount As Integer = 0
        ' Starts with an empty slot 0, so AddToList puts the first name at index 1. Circles and 3D
        ' faces are both reported as "Polygon Faces".
        Dim res(0) As String
        If myPointCount > 0 Then Call AddToList(res, "Points")
        If myLineCount > 0 Then Call AddToList(res, "Lines")
        If myPLineCount > 0 Then Call AddToList(res, "Polylines")
        If myCircleCount + my3DFaceCount > 0 Then Call AddToList(res, "Polygon Faces")
        If myMTextCount > 0 Then Call AddToList(res, "Text Items")
        Return res
    End Function

    ''' <summary>
    ''' Grows the caller's array by one and puts inVal in the new last slot. The array must already
    ''' exist, because its upper bound is read.
    ''' </summary>
    Private Sub AddToList(ByRef inList() As String, ByVal inVal As String)
        Dim lCount As Integer = inList.GetUpperBound(0) + 1
        ReDim Preserve inList(lCount)
        inList(lCount) = inVal
    End Sub

    ''' <summary>
    ''' Lists each distinct layer used by lines, polylines, circles and texts, in that order of
    ''' first use, with a caption and the layer's colour. Before a model is read it returns empty
    ''' options.
    ''' </summary>
    Public Overrides Function GetViewOptionsFromLayers() As sViewOptions
        If myModelAvailable Then

            ' Room is made for as many names as the LAYER table had entries. The distinct layers
            ' in use must not outnumber them.
            Dim lCount As Integer = Me.dxfLayers.GetUpperBound(0)
            Dim lNames(lCount) As String
            Dim lCount2 As Integer = 0
            For i As Integer = 1 To Me.myLineCount
                ' Unfilled slots are still Nothing, which VB's = treats as an empty string. So an
                ' entity with no layer name counts as already listed while free slots remain.
                If Not CheckItemExits(Me.dxfLines(i).Layer, lNames) Then
                    lCount2 += 1
                    lNames(lCount2) = Me.dxfLines(i).Layer
                End If
            Next i

            For i As Integer = 1 To Me.myPLineCount
                If Not CheckItemExits(Me.dxfPLines(i).Layer, lNames) Then
                    lCount2 += 1
                    lNames(lCount2) = Me.dxfPLines(i).Layer
                End If
            Next i

            For i As Integer = 1 To Me.myCircleCount
                If Not CheckItemExits(Me.dxfCircles(i).Layer, lNames) Then
                    lCount2 += 1
                    lNames(lCount2) = Me.dxfCircles(i).Layer
                End If
            Next i

            For i As Integer = 1 To Me.myMTextCount
                If Not CheckItemExits(Me.dxfMTexts(i).Layer, lNames) Then
                    lCount2 += 1
                    lNames(lCount2) = Me.dxfMTexts(i).Layer
                End If
            Next i

            Dim res As New sViewOptions(lCount2)

            ' DispTag gets the same layer name that GetView2D stores in each entity's Tag.
            For i As Integer = 1 To lCount2
                res.Items(i).DispTag = lNames(i)
                res.Items(i).Caption = "DXF-" & lNames(i)
                res.Items(i).DrawProps = Me.GetDrawPeopsFromLayer(lNames(i))
            Next i
            Return res
        Else
            Return New sViewOptions(0)
        End If
    End Function

    ''' <summary>
    ''' The lines, polylines, circles (as 36-point outlines) and texts read, as one view. Each
    ''' entity's Tag is its layer name, and it is drawn in that layer's colour.
    ''' </summary>
    Public Overrides Function GetView2D() As cGrView2D
        Dim aView2D As New sView2D(Me.myFileName)
        For i As Integer = 1 To Me.myLineCount
            Dim aLine As sLine2D = Me.dxfLines(i).ToLine2D()
            aLine.DrawProps = Me.GetDrawPeopsFromLayer(Me.dxfLines(i).Layer)
            aView2D.Lines.Add(aLine)
        Next i
        For i As Integer = 1 To Me.myPLineCount
            Dim aPLine As sPolyLine2D = Me.dxfPLines(i).ToPolyline2D()
            aPLine.DrawProps = Me.GetDrawPeopsFromLayer(Me.dxfPLines(i).Layer)
            aView2D.Plines.Add(aPLine)
        Next i
        For i As Integer = 1 To Me.myCircleCount
            ' Each circle is turned into a 36-point outline, one point every 10 degrees.
            Dim aPg As sPolygon2D = Me.dxfCircles(i).ToPolygon(36)
            aPg.DrawProps = Me.GetDrawPeopsFromLayer(Me.dxfCircles(i).Layer)
            aPg.Tag = Me.dxfCircles(i).Layer
            aView2D.Areas.Add(aPg)
        Next i
        For i As Integer = 1 To Me.myMTextCount
            ' MTEXT group 50 is in radians; a text box angle is in degrees.
            Dim aText As New sTextBox(Me.dxfMTexts(i).Text, Me.dxfMTexts(i).RefPt.ToPoint2D(), cApp.RadToDegDouble(Me.dxfMTexts(i).Angle))
            aText.Tag = Me.dxfMTexts(i).Layer
            ' The text is given the layer's line colour, so white layers show black here too.
            aText.TextProps.Color = Me.GetDrawPeopsFromLayer(Me.dxfMTexts(i).Layer).LineColor
            ' Group 40 is the height in drawing units; text size 10 is the view's basic text height.
            aText.TextProps.Size = 10 * Me.dxfMTexts(i).Size / aView2D.BasicTextH
            ' Group 71 is where the point is on the text, 1 to 9 from top left to bottom right, so a
            ' top attachment puts the text below the point and a left one to its right.
            Dim tAttach As Integer = Math.Max(CInt(Me.dxfMTexts(i).Align), 1) - 1
            ' Example: group 71 = 9 (bottom right) gives tAttach 8, row 8 \ 3 = 2 (Top) and column
            ' 8 Mod 3 = 2 (Right). A missing group leaves Align at 0, which is raised to 1 (Bot,
            ' Left). The code must be at most 9, to stay within the three-entry arrays.
            aText.TextProps.VAlign = New VerAlignTypes() {VerAlignTypes.Bot, VerAlignTypes.Mid, VerAlignTypes.Top}(tAttach \ 3)
            aText.TextProps.HAlign = New HorAlignTypes() {HorAlignTypes.Left, HorAlignTypes.Mid, HorAlignTypes.Right}(tAttach Mod 3)
            aView2D.Annotations.Add(aText)
        Next i
        aView2D.FinalizeView()
        Dim res As New cGrView2D
        res.View2D = aView2D
        Return res
    End Function

    ''' <summary>
    ''' Linear search of slots 1 to the upper bound, ignoring slot 0; with Option Compare Text the
    ''' match ignores case.
    ''' </summary>
    Private Function CheckItemExits(ByVal inLayer As String, ByVal inLayers() As String) As Boolean
        Dim lCount As Integer = inLayers.GetUpperBound(0)
        Dim res As Boolean = False
        For i As Integer = 1 To lCount
            If inLayer = inLayers(i) Then
                res = True
                Exit For
            End If
        Next i
        Return res
    End Function

    ''' <summary>
    ''' Returns black at width 1 for a layer that is not found. Otherwise it returns the colour of
    ''' the first layer with that name. A layer without a usable group 62 keeps the empty Color,
    ''' whose R, G and B are 0.
    ''' </summary>
    Private Function GetDrawPeopsFromLayer(ByVal inLayerName As String) As sDrawProperties
        Dim lCount As Integer = dxfLayers.GetUpperBound(0)
        Dim res As New sDrawProperties(Color.Black, 1)
        For i As Integer = 1 To lCount
            If Me.dxfLayers(i).Name = inLayerName Then
                res.LineColor = Me.dxfLayers(i).Color
                ' A pure white layer is switched to black, keeping its lines visible on a white
                ' ground.
                If res.LineColor.R = 255 And res.LineColor.G = 255 And res.LineColor.B = 255 Then
                    res.LineColor = Color.Black
                End If
                Return res
            End If
        Next i
        Return res
    End Function

    ''' <summary>
    ''' Reads the next line into myExp and also returns it, so callers can either assign the value
    ''' or test the shared state.
    ''' </summary>
    Private Function ReadNextLine() As String
        myCounter = myCounter + 1
        myExp = LineInput(myFileNo)
        myLineProgCounter = myLineProgCounter + 1
        ' The event fires once the counter exceeds the step, so with a step of 100 it fires every
        ' 101 lines. A step of 0, for files under about 2,500 bytes, fires it on every line.
        If myLineProgCounter > myLineCountStep Then
            RaiseEvent FileReadProgress(myCounter, Me.myLinesEstimate)
            myLineProgCounter = 0
        End If
        Return myExp
    End Function

    ''' <summary>
    ''' Steps through the table one line at a time until ENDTAB. Each line equal to LAYER opens a
    ''' new layer record, read as group code and value pairs up to the next group code 0.
    ''' </summary>
    Private Sub ReadLayers()
        While Not EOF(myFileNo)
            Select Case myExp
                Case "ENDTAB"
                    Exit While
                Case "LAYER"
                    myLayerCount = myLayerCount + 1
                    ReDim Preserve dxfLayers(myLayerCount)
                    While Not EOF(myFileNo)
                        Call ReadNextLine()
                        ' Group codes are accepted right-aligned with one or two leading spaces.
                        ' The value line after each code is consumed inside its own If.
                        If myExp = " 0" Or myExp = "  0" Then
                            Exit While
                        End If
                        If myExp = " 5" Or myExp = "  5" Then ' Handle
                            dxfLayers(myLayerCount).Handle = ReadNextLine()
                        End If
                        If myExp = " 2" Or myExp = "  2" Then ' Name
                            dxfLayers(myLayerCount).Name = ReadNextLine()
                        End If
                        If myExp = " 62" Or myExp = "  62" Then ' Color
                            Call ReadNextLine()
                            ' CInt raises an error on a value that is not a number, which ends the
                            ' whole read.
                            Dim aColorId As Integer = CInt(myExp)
                            dxfLayers(myLayerCount).ColorID = aColorId
                            ' Ids above the colour table's size leave Color unset. An id of 0 or a
                            ' negative id takes entry 2 of the table.
                            If aColorId <= dxfColors.GetUpperBound(0) Then
                                If aColorId > 0 Then
                                    dxfLayers(myLayerCount).Color = dxfColors(aColorId)
                                Else
                                    dxfLayers(myLayerCount).Color = dxfColors(2)
                                End If
                            End If
                        End If
                    End While
                Case Else
            End Select
            ' After a record ends on its group 0 line, this read brings in the next record name,
            ' LAYER or ENDTAB.
            ReadNextLine()
        End While
    End Sub

    ''' <summary>
    ''' Adds one point at the caller's counter, which is raised through ByRef, and fills it from
    ''' codes 5, 8, 62 and 10, 20, 30. EOF is tested on File1 while lines come from myFileNo, so
    ''' both must be the same file.
    ''' </summary>
    Private Sub ReadPoint(ByRef File1 As Integer, ByRef file2 As Integer, ByRef pointCounter As Integer, ByRef Counter As Integer)
        pointCounter = pointCounter + 1
        ReDim Preserve dxfPoints(pointCounter)
        dxfPoints(pointCounter).No = pointCounter
        While Not EOF(File1)
            Call ReadNextLine()
            If myExp = " 0" Or myExp = "  0" Then
                Exit While
            End If
            If myExp = " 5" Or myExp = "  5" Then ' Handle
                dxfPoints(pointCounter).Handle = ReadNextLine()
            End If
            If myExp = " 8" Or myExp = "  8" Then ' Layer
                dxfPoints(pointCounter).Layer = ReadNextLine()
            End If
            If myExp = " 62" Or myExp = "  62" Then ' Color
                Call ReadNextLine()
                dxfPoints(pointCounter).Color = CInt(myExp)
            End If
            If myExp = " 10" Or myExp = "  10" Then ' X Pt 1
                Call ReadNextLine()
                dxfPoints(pointCounter).X = Val(myExp)
            End If
            If myExp = " 20" Or myExp = "  20" Then ' Y Pt 1
                Call ReadNextLine()
                dxfPoints(pointCounter).Y = Val(myExp)
            End If
            If myExp = " 30" Or myExp = "  30" Then ' Z Pt 1
                Call ReadNextLine()
                dxfPoints(pointCounter).Z = Val(myExp)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Adds one line, with start point from codes 10, 20, 30 and end point from codes 11, 21, 31,
    ''' plus handle, layer and colour. It stops after the next group code 0.
    ''' </summary>
    Private Sub ReadLine()
        myLineCount = myLineCount + 1
        ReDim Preserve dxfLines(myLineCount)
        dxfLines(myLineCount).No = myLineCount
        While Not EOF(myFileNo)
            Call ReadNextLine()
            If myExp = " 0" Or myExp = "  0" Then
                Exit While
            End If
            If myExp = " 5" Or myExp = "  5" Then ' Handle
                dxfLines(myLineCount).Handle = ReadNextLine()
            End If
            If myExp = " 8" Or myExp = "  8" Then ' Layer
                dxfLines(myLineCount).Layer = ReadNextLine()
            End If
            If myExp = " 62" Or myExp = "  62" Then ' Color
                Call ReadNextLine()
                dxfLines(myLineCount).Color = CInt(myExp)
            End If
            If myExp = " 10" Or myExp = "  10" Then ' X Pt 1
                Call ReadNextLine()
                dxfLines(myLineCount).Pt1.X = Val(myExp)
            End If
            If myExp = " 20" Or myExp = "  20" Then ' Y Pt 1
                Call ReadNextLine()
                dxfLines(myLineCount).Pt1.Y = Val(myExp)
            End If
            If myExp = " 30" Or myExp = "  30" Then ' Z Pt 1
                Call ReadNextLine()
                dxfLines(myLineCount).Pt1.Z = Val(myExp)
            End If
            If myExp = " 11" Or myExp = "  11" Then ' X Pt 2
                Call ReadNextLine()
                dxfLines(myLineCount).Pt2.X = Val(myExp)
            End If
            If myExp = " 21" Or myExp = "  21" Then ' Y Pt 2
                Call ReadNextLine()
                dxfLines(myLineCount).Pt2.Y = Val(myExp)
            End If
            If myExp = " 31" Or myExp = "  31" Then ' Z Pt 2
                Call ReadNextLine()
                dxfLines(myLineCount).Pt2.Z = Val(myExp)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Reads one LWPOLYLINE: layer from code 8, closed flag from code 70, and vertices from each
    ''' code 10 that is followed at once by code 20. Pts ends sized to the number of vertices read,
    ''' with slot 0 unused.
    ''' </summary>
    Private Sub ReadPLine()
        Dim myClosed As Integer
        Dim myPtCount As Integer
        Dim myNumPts As Integer

        myPLineCount = myPLineCount + 1
        Dim aPolyLineIndex As Integer = myPLineCount

        ReDim Preserve Me.dxfPLines(aPolyLineIndex)
        Me.dxfPLines(aPolyLineIndex).No = aPolyLineIndex
        While Not EOF(Me.myFileNo)
            Call Me.ReadNextLine()
            Select Case myExp
                Case " 0"
                    Exit While
                Case "  0"
                    Exit While
                ' Only the right-aligned three-character codes are matched here, unlike the two
                ' forms accepted by ReadLine.
                Case "  8" ' Layer
                    Me.dxfPLines(aPolyLineIndex).Layer = Me.ReadNextLine()
                ' Bit 1 of the flag marks the polyline closed, whatever other bits are set.
                Case " 70"
                    myClosed = CInt(Me.ReadNextLine())
                    If (myClosed And 1) = 1 Then Me.dxfPLines(aPolyLineIndex).Closed = True
                ' The vertex count from code 90 is not used for sizing; the code only resets Pts
                ' to its single slot 0, while myPtCount keeps counting.
                Case " 90"
                    myNumPts = CInt(Me.ReadNextLine())
                    ReDim Me.dxfPLines(aPolyLineIndex).Pts(0)
                Case " 10"
                    myPtCount = myPtCount + 1
                    ' Capacity doubles when a vertex does not fit. Example: vertex 1 grows the
                    ' array to upper bound 2, vertex 3 to 6, and vertex 7 to 14.
                    If Me.dxfPLines(aPolyLineIndex).Pts Is Nothing OrElse myPtCount > Me.dxfPLines(aPolyLineIndex).Pts.GetUpperBound(0) Then
                        ReDim Preserve Me.dxfPLines(aPolyLineIndex).Pts(myPtCount * 2)
                    End If
                    ' Val reads the file's dot decimal whatever the culture, and gives 0 for text that
                    ' is not a number.
                    Me.dxfPLines(aPolyLineIndex).Pts(myPtCount).X = Val(Me.ReadNextLine())
                    ' The Y value must follow its X directly. Any other code ends this polyline,
                    ' leaving that vertex's Y at 0, and ReadEntities steps over the rest of the
                    ' record.
                    If Me.ReadNextLine() <> " 20" Then Exit While
                    Me.dxfPLines(aPolyLineIndex).Pts(myPtCount).Y = Val(Me.ReadNextLine())
                Case Else
            End Select
        End While
        ' Trims the spare capacity left by doubling, so GetUpperBound equals the vertex count in
        ' ToPolyline2D.
        If Me.dxfPLines(aPolyLineIndex).Pts IsNot Nothing AndAlso Me.dxfPLines(aPolyLineIndex).Pts.GetUpperBound(0) > myPtCount Then
            ReDim Preserve Me.dxfPLines(aPolyLineIndex).Pts(myPtCount)
        End If
    End Sub

    ''' <summary>
    ''' Reads one circle: layer from code 8, centre from codes 10, 20, 30 and radius from code 40.
    ''' Handle and colour are not stored.
    ''' </summary>
    Private Sub ReadCircle()
        Me.myCircleCount += 1
        Dim aIndex As Integer = Me.myCircleCount

        ReDim Preserve Me.dxfCircles(aIndex)
        Me.dxfCircles(aIndex).No = aIndex
        While Not EOF(Me.myFileNo)
            Call Me.ReadNextLine()
            Select Case Me.myExp
                Case " 0"
                    Exit While
                Case "  0"
                    Exit While
                Case "  8" ' Layer
                    Me.dxfCircles(aIndex).Layer = Me.ReadNextLine()
                Case " 10"
                    dxfCircles(aIndex).Center.X = Val(Me.ReadNextLine())
                Case " 20"
                    dxfCircles(aIndex).Center.Y = Val(Me.ReadNextLine())
                Case " 30"
                    Me.dxfCircles(aIndex).Center.Z = Val(Me.ReadNextLine())
                Case " 40"
                    Me.dxfCircles(aIndex).Rad = Val(Me.ReadNextLine())
                Case Else
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Reads one MTEXT, accepting each code both right-aligned and unpadded. It stops at group 0 in
    ''' any of the three forms.
    ''' </summary>
    Private Sub ReadMText()
        Me.myMTextCount += 1
        Dim aIndex As Integer = myMTextCount
        ReDim Preserve Me.dxfMTexts(aIndex)
        While Not EOF(Me.myFileNo)
            Call Me.ReadNextLine()
            Select Case Me.myExp
                Case " 0"
                    Exit While
                Case "  0"
                    Exit While
                Case "0"
                    Exit While
                ' Only the group 1 line is stored as the text; any other group, such as 3, falls
                ' through to Case Else.
                Case "  1", "1"
                    Me.dxfMTexts(aIndex).Text = Me.ReadNextLine()
                Case "  8", "8"
                    Me.dxfMTexts(aIndex).Layer = Me.ReadNextLine()
                Case " 10", "10"
                    Me.dxfMTexts(aIndex).RefPt.X = Val(Me.ReadNextLine())
                Case " 20", "20"
                    Me.dxfMTexts(aIndex).RefPt.Y = Val(Me.ReadNextLine())
                Case " 30", "30"
                    Me.dxfMTexts(aIndex).RefPt.Z = Val(Me.ReadNextLine())
                Case " 40", "40"
                    Me.dxfMTexts(aIndex).Size = Val(Me.ReadNextLine())
                Case " 50", "50"
                    Me.dxfMTexts(aIndex).Angle = Val(Me.ReadNextLine())
                Case " 41", "41"
                    Me.dxfMTexts(aIndex).RectW = Val(Me.ReadNextLine())
                Case " 71", "71"
                    ' CDbl, unlike Val, raises an error on a value that is not a number.
                    Me.dxfMTexts(aIndex).Align = CDbl(Me.ReadNextLine())
                Case Else
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Adds one 3D face with four corners from codes 10 to 13, 20 to 23 and 30 to 33, plus handle,
    ''' layer and colour. It uses the same counter and EOF rules as ReadPoint.
    ''' </summary>
    Private Sub Read3DFace(ByRef File1 As Integer, ByRef file2 As Integer, ByRef tDFaceCounter As Integer, ByRef Counter As Integer)
        tDFaceCounter = tDFaceCounter + 1
        ReDim Preserve dxfTDFaces(tDFaceCounter)
        dxfTDFaces(tDFaceCounter).No = tDFaceCounter
        While Not EOF(File1)
            Call ReadNextLine()
            If myExp = " 0" Or myExp = "  0" Then
                Exit While
            End If
            If myExp = " 5" Or myExp = "  5" Then ' Handle
                dxfTDFaces(tDFaceCounter).Handle = ReadNextLine()
            End If
            If myExp = " 8" Or myExp = "  8" Then ' Layer
                dxfTDFaces(tDFaceCounter).Layer = ReadNextLine()
            End If
            If myExp = " 62" Or myExp = "  62" Then ' Color
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Color = CInt(myExp)
            End If
            If myExp = " 10" Or myExp = "  10" Then ' X Pt 1
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt1.X = Val(myExp)
            End If
            If myExp = " 20" Or myExp = "  20" Then ' Y Pt 1
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt1.Y = Val(myExp)
            End If
            If myExp = " 30" Or myExp = "  30" Then ' Z Pt 1
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt1.Z = Val(myExp)
            End If
            If myExp = " 11" Or myExp = "  11" Then ' X Pt 2
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt2.X = Val(myExp)
            End If
            If myExp = " 21" Or myExp = "  21" Then ' Y Pt 2
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt2.Y = Val(myExp)
            End If
            If myExp = " 31" Or myExp = "  31" Then ' Z Pt 2
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).Pt2.Z = Val(myExp)
            End If
            If myExp = " 12" Or myExp = "  12" Then ' X Pt 3
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt3.X = Val(myExp)
            End If
            If myExp = " 22" Or myExp = "  22" Then ' Y Pt 3
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt3.Y = Val(myExp)
            End If
            If myExp = " 32" Or myExp = "  32" Then ' Z Pt 3
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt3.Z = Val(myExp)
            End If
            If myExp = " 13" Or myExp = "  13" Then ' X Pt 4
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt4.X = Val(myExp)
            End If
            If myExp = " 23" Or myExp = "  23" Then ' Y Pt 4
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt4.Y = Val(myExp)
            End If
            If myExp = " 33" Or myExp = "  33" Then ' Z Pt 4
                Call ReadNextLine()
                dxfTDFaces(tDFaceCounter).pt4.Z = Val(myExp)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Rebuilds dxfColors from a resource text file, one colour per line, so colour id n is the
    ''' file's nth line.
    ''' </summary>
    Private Function InitializeACADColors() As FunctionResponse
        Dim iCount As Integer
        Dim fName As String = cApp.ResurcePath & "General\ACADColorCodes.ssf"
        Dim file1 As Integer = FreeFile()
        FileOpen(file1, fName, OpenMode.Input)
        While Not EOF(file1)
            iCount += 1
            Dim aStr As String = LineInput(file1)
            ' Fields 1 to 3 are read as red, green and blue, and field 0 is skipped. A line with
            ' fewer than four fields, or a value outside 0 to 255, raises an error.
            Dim sArr() As String = aStr.Split(",".ToCharArray)
            Dim r As Integer = CInt(sArr(1))
            Dim g As Integer = CInt(sArr(2))
            Dim b As Integer = CInt(sArr(3))
            ' Grows the table by one per line, so its upper bound ends equal to the number of
            ' lines read.
            ReDim Preserve Me.dxfColors(iCount)
            dxfColors(iCount) = Color.FromArgb(r, g, b)
        End While
        FileClose(file1)
    End Function

End Class
