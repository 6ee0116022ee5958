' Writes drawing entities as DXF group-code and value line pairs into a temporary file, then
' builds the output file when writing ends. Initialize opens the temporary file and writes the
' header through MakeZ0IntialDXFfile. Each Write call then works out the layer, the ACI color and
' the line type before emitting its entity. FinalizeWrite closes the sections, builds the target
' file from the temporary one, and deletes the helper files. The entity writers shown here take
' their group 5 handle from the shared Jhandle counter and advance it by one, so handles come out
' in write order.
Option Compare Text

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter

#Region "Data"
#End Region

    ''' <summary>
    ''' Emits one 3DFACE whose four corners are read from indexes 1 to 4 of each array, so index 0
    ''' is ignored. Corners go out as groups 10/20/30 to 13/23/33; to draw a triangle, pass the
    ''' third corner again as the fourth.
    ''' </summary>
    Private Function MakeZ53Add3DFace(ByRef f2n As Short _
        , ByRef xx() As Single _
        , ByRef yy() As Single _
        , ByRef zz() As Single _
        , ByRef Layer As String _
        , ByRef Color As Short _
        , ByRef LineType As String _
        ) As Short
        Dim cSign As String
        Dim handl As Integer


        'Add 3d face
        Dim x1, y1, z1 As Single
        Dim x2, y2, z2 As Single
        Dim x3, y3, z3 As Single
        Dim X4, Y4, Z4 As Single
        x1 = xx(1) : y1 = yy(1) : z1 = zz(1)
        x2 = xx(2) : y2 = yy(2) : z2 = zz(2)
        x3 = xx(3) : y3 = yy(3) : z3 = zz(3)
        X4 = xx(4) : Y4 = yy(4) : Z4 = zz(4)

        ' The current Jhandle is written in hex as this entity's handle; for example, 255 is
        ' written as "FF". The counter is advanced only after the whole entity is written.
        handl = Jhandle

        PrintLine(f2n, "  0")
        PrintLine(f2n, "3DFACE")
        PrintLine(f2n, "  5")
        PrintLine(f2n, Hex(handl))

        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbEntity")
        PrintLine(f2n, "  8")
        PrintLine(f2n, Layer)
        PrintLine(f2n, "  6")
        PrintLine(f2n, LineType)
        PrintLine(f2n, " 62")
        PrintLine(f2n, Color)

        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbFace")
        '1
        PrintLine(f2n, "  10")
        ' Str gives a non-negative number a leading space, and Right(...) removes it: Str(3.5) is
        ' " 3.5", which is written as "3.5". A negative value keeps its minus sign, so Str(-2)
        ' stays "-2". The same pattern is used for every coordinate below.
        If x1 < 0 Then
            cSign = Str(x1)
        Else : cSign = Right(Str(x1), Len(Str(x1)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  20")
        If y1 < 0 Then
            cSign = Str(y1)
        Else : cSign = Right(Str(y1), Len(Str(y1)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  30")
        If z1 < 0 Then
            cSign = Str(z1)
        Else : cSign = Right(Str(z1), Len(Str(z1)) - 1)
        End If
        PrintLine(f2n, cSign)
        '2
        PrintLine(f2n, "  11")
        If x2 < 0 Then
            cSign = Str(x2)
        Else : cSign = Right(Str(x2), Len(Str(x2)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  21")
        If y2 < 0 Then
            cSign = Str(y2)
        Else : cSign = Right(Str(y2), Len(Str(y2)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  31")
        If z2 < 0 Then
            cSign = Str(z2)
        Else : cSign = Right(Str(z2), Len(Str(z2)) - 1)
        End If
        PrintLine(f2n, cSign)
        '3
        PrintLine(f2n, "  12")
        If x3 < 0 Then
            cSign = Str(x3)
        Else : cSign = Right(Str(x3), Len(Str(x3)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  22")
        If y3 < 0 Then
            cSign = Str(y3)
        Else : cSign = Right(Str(y3), Len(Str(y3)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  32")
        If z3 < 0 Then
            cSign = Str(z3)
        Else : cSign = Right(Str(z3), Len(Str(z3)) - 1)
        End If
        PrintLine(f2n, cSign)
        '4
        PrintLine(f2n, "  13")
        If X4 < 0 Then
            cSign = Str(X4)
        Else : cSign = Right(Str(X4), Len(Str(X4)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  23")
        If Y4 < 0 Then
            cSign = Str(Y4)
        Else : cSign = Right(Str(Y4), Len(Str(Y4)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "  33")
        If Z4 < 0 Then
            cSign = Str(Z4)
        Else : cSign = Right(Str(Z4), Len(Str(Z4)) - 1)
        End If
        PrintLine(f2n, cSign)
        ' Storing the next value back into Jhandle keeps the next entity from reusing this handle.
        handl = handl + 1
        Jhandle = handl
    End Function

    ''' <summary>
    ''' Emits an INSERT entity that places the named block at the given WCS point, with scale,
    ''' rotation in degrees and a fixed extrusion. The block itself must be defined elsewhere in the
    ''' file under the same name. Returns 0.
    ''' </summary>
    Private Function InsertBlock(ByRef f2n As Short _
        , ByRef blkname As String _
        , ByRef XXcor As Single, ByRef YYcor As Single _
        , ByRef ZZcor As Single _
        , ByRef blklayer As String _
        , ByRef blkcolor As Short _
        , ByRef rotation As Single _
        , ByRef scalx As Single _
        , ByRef scaly As Single _
        , ByRef scalz As Single) As Short
        Dim cSign As String
        Dim x1, y1, z1, nxx, nyy, nzz As Single
        Dim blkhandle As Integer

        x1 = XXcor
        y1 = YYcor
        z1 = ZZcor
        '10,20,30    Insert point in WCS
        nxx = 0
        nyy = 0
        nzz = 1
        '210,220,230 Extrusion direction if the entity's object coordinate system (OCS).
        blkhandle = Jhandle

        PrintLine(f2n, "  0")
        PrintLine(f2n, "Insert")
        PrintLine(f2n, "5")
        PrintLine(f2n, Hex(blkhandle))

        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbEntity")
        PrintLine(f2n, "8")
        PrintLine(f2n, blklayer)
        PrintLine(f2n, " 62")
        PrintLine(f2n, blkcolor)

        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbBlockReference")
        PrintLine(f2n, "2")
        PrintLine(f2n, blkname)

        '10,20,30    Insert point in WCS
        PrintLine(f2n, "10")
        If x1 < 0 Then
            cSign = Str(x1)
        Else : cSign = Right(Str(x1), Len(Str(x1)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "20")
        If y1 < 0 Then
            cSign = Str(y1)
        Else : cSign = Right(Str(y1), Len(Str(y1)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "30")
        If z1 < 0 Then
            cSign = Str(z1)
        Else : cSign = Right(Str(z1), Len(Str(z1)) - 1)
        End If
        PrintLine(f2n, cSign)

        ' 41,42,43    X,Y,Z scale factors (optional; default is 1)
        cSign = Str(scalx)
        ' The scale values are written exactly as Str returns them, without removing the space, so
        ' a scale of 2 is written as " 2".
        PrintLine(f2n, "41")
        PrintLine(f2n, cSign)

        cSign = Str(scaly)
        PrintLine(f2n, "42")
        PrintLine(f2n, cSign)

        cSign = Str(scalz)
        PrintLine(f2n, "43")
        PrintLine(f2n, cSign)

        ' 50    Rotation angle in degrees (optional; default is 0)
        cSign = Str(rotation)
        ' Only the value chosen by the sign test below is written, with the leading space removed
        ' as for the coordinates.
        PrintLine(f2n, "50")
        If rotation < 0 Then
            cSign = Str(rotation)
        Else : cSign = Right(Str(rotation), Len(Str(rotation)) - 1)
        End If
        PrintLine(f2n, cSign)

        PrintLine(f2n, "210")
        If nxx < 0 Then
            cSign = Str(nxx)
        Else : cSign = Right(Str(nxx), Len(Str(nxx)) - 1)
        End If
        PrintLine(f2n, cSign)
        PrintLine(f2n, "220")
        If nyy < 0 Then
            cSign = Str(nyy)
        Else : cSign = Right(Str(nyy), Len(Str(nyy)) - 1)
        End If
        PrintLine(f2n, cSign)

        PrintLine(f2n, "230")
        If nzz < 0 Then
            cSign = Str(nzz)
        Else : cSign = Right(Str(nzz), Len(Str(nzz)) - 1)
        End If
        PrintLine(f2n, cSign)

        ' The handle moves forward exactly as in MakeZ53Add3DFace, so both methods share one
        ' sequence of handles.
        blkhandle = blkhandle + 1
        Jhandle = blkhandle
        Return 0
    End Function

    ''' <summary>
    ''' Looks up the ACI color for a layer in the parallel arrays myLayers and myColors. Both arrays
    ''' must exist and have the same upper bound, or the lookup is skipped. The inColor argument
    ''' does not affect the result.
    ''' </summary>
    Private Function GetColorFromLayer(ByVal inLayer As String, ByVal inColor As System.Drawing.Color) As Short
        If Not myLayers Is Nothing And Not myColors Is Nothing Then
            If myColors.GetUpperBound(0) = myLayers.GetUpperBound(0) Then
                'match layer to color
                Dim i As Integer
                ' The scan starts at 1, so slot 0 of both arrays is never matched. The first match
                ' wins, and under Option Compare Text "Walls" matches "WALLS".
                For i = 1 To myLayers.GetUpperBound(0)
                    If inLayer = myLayers(i) Then

                        Return myColors(i)
                    End If
                Next
            End If
        End If
        ' Missing arrays, arrays of different lengths and unknown layers all fall back to ACI 2.
        Return 2 'Yellow
    End Function

    ''' <summary>
    ''' Maps a .NET dash style to one of the line-type names. Custom and any style not listed are
    ''' written as continuous. DashDot and DashDotDot both become the center type.
    ''' </summary>
    Private Function GetACADLineType(ByVal inStyle As System.Drawing.Drawing2D.DashStyle) As String

        Select Case inStyle
            Case Drawing2D.DashStyle.Solid, Drawing2D.DashStyle.Custom
                Return LineType_Cont
            Case Drawing2D.DashStyle.Dash
                Return LineType_Dashed
            Case Drawing2D.DashStyle.DashDot
                Return LineType_Center
            Case Drawing2D.DashStyle.DashDotDot
                Return LineType_Center
            Case Drawing2D.DashStyle.Dot
                Return LineType_Hidden
            Case Else
                Return LineType_Cont
        End Select
    End Function

    ''' <summary>
    ''' Must run before any Write call, because every writer prints to myTempFileNo. The layer and
    ''' color arrays must already be set, since the header is written from them.
    ''' </summary>
    Public Overrides Function Initialize() As FunctionCodes.FunctionResponse
        'create a temporary file
        TempDirectory = cApp.TempPath
        myTempFile = TempDirectory & "TempDXF.DXF"
        ' FreeFile supplies an unused file number. Output mode truncates any TempDXF.DXF left over
        ' from an earlier run.
        myTempFileNo = FreeFile() 'open the file
        FileOpen(myTempFileNo, myTempFile, OpenMode.Output)
        MakeZ0IntialDXFfile(myTempFileNo, myLayers, myColors)
    End Function

    Public Overrides Function FinalizeWrite() As FunctionCodes.FunctionResponse
        MakeZ6FinalDXFfile(myTempFileNo)
        ' Called without arguments, FileClose closes every file opened with FileOpen, not only the
        ' temporary DXF.
        FileClose()
        ' A True result from MakeZ8EndOfFile, after it works from the temporary file and the
        ' target name, gives OK. Any other result gives NotOK, and the same helper files are
        ' removed on both paths.
        If MakeZ8EndOfFile(myTempFile, myFileName) = True Then
            Try
                ' The three deletions share one Try block, so if one Kill throws (for example,
                ' because the file is missing), the deletions after it are skipped and the
                ' exception is swallowed.
                Kill(TempDirectory & "EntitiesFile.txt")
                Kill(TempDirectory & "DimFile.txt")
                Kill(TempDirectory & "BlkFile.txt")
            Catch ex As Exception

            End Try
            Return FunctionResponse.OK
        End If
        Try
            Kill(TempDirectory & "EntitiesFile.txt")
            Kill(TempDirectory & "DimFile.txt")
            Kill(TempDirectory & "BlkFile.txt")
        Catch ex As Exception

        End Try

        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' Multiplies both endpoints by ScaleFactor, narrows them to Single and writes them at Z = 0
    ''' through MakeZ52AddLine. For example, a point at (10, 4) with a scale of 2.5 is written at
    ''' (25, 10, 0).
    ''' </summary>
    Public Overrides Function WriteLine2D(ByVal inObj As sLine2D) As FunctionCodes.FunctionResponse
        Dim myScale As Double = ScaleFactor
        Dim LineColor As Short = GetColorFromLayer(inObj.DrawProps.Layer, inObj.DrawProps.LineColor)
        Dim LineType As String = GetACADLineType(inObj.DrawProps.LineStyle)
        Dim LayerName As String = inObj.DrawProps.Layer
        ' An empty layer name is written as "General", so the entity always carries a layer; the
        ' color, however, was already looked up with the empty name.
        If LayerName = "" Then LayerName = "General"
        MakeZ52AddLine(myTempFileNo _
                                , CSng(inObj.Pt1.X * myScale) _
                                , CSng(inObj.Pt1.Y * myScale) _
                                , 0 _
                                , CSng(inObj.Pt2.X * myScale) _
                                , CSng(inObj.Pt2.Y * myScale) _
                                , 0 _
                                , LayerName _
                                , LineColor _
                                , LineType)
    End Function

    ''' <summary>
    ''' Turns two corner points into an sRectangle2D with origin (inX1, inY1) and size (inX2 - inX1,
    ''' inY2 - inY1). For example, corners (2,3) and (5,7) give a width of 3 and a height of 4.
    ''' Reversed corners give a negative size. Scaling is left to WritePolygon2D.
    ''' </summary>
    Public Overrides Function WriteRectangle(ByVal inFmt As sDrawProperties _
                                       , ByVal inX1 As Double _
                                       , ByVal inY1 As Double _
                                       , ByVal inX2 As Double _
                                       , ByVal inY2 As Double) As FunctionCodes.FunctionResponse

        Dim prop1 As Double = 1
        Dim r As New sRectangle2D(inX1 * prop1, inY1 * prop1, (inX2 - inX1) * prop1, (inY2 - inY1) * prop1)

        Dim pat As New sPolygon2D(r)
        pat.DrawProps = inFmt
        Return Me.WritePolygon2D(pat)
    End Function

    Public Overrides Function WriteArrowPointer(ByVal inPt1 As SelteVo.sPoint2D _
                                               , ByVal inPt2 As SelteVo.sPoint2D _
                                               , ByVal inPt3 As SelteVo.sPoint2D _
                                               , ByVal inArrow As SelteVo.sArrowHead _
                                               , ByVal inFmt As SelteVo.sDrawProperties) As FunctionCodes.FunctionResponse


        Dim myline As New sLine2D(inPt2, inPt3)
        ' The angle of the segment from inPt2 to inPt3 decides the arrowhead's flag. Because And
        ' binds tighter than Or, the flag is True for an angle strictly between 170 and 190, or
        ' exactly 0 or 360. So 180 gives True, 90 gives False, and 0.5 gives False.
        Dim angle_inpt2inpt3 As Double = myline.AngleDeg
        Dim lin As New sPolyLine2D(3)
        lin.Points(1) = inPt1
        lin.Points(2) = inPt2
        lin.Points(3) = inPt3
        lin.DrawProps = inFmt
        WritePolyline2D(lin)
        'Determine whether Arrow Head is pointing up or down
        If angle_inpt2inpt3 > 170 And angle_inpt2inpt3 < 190 Or angle_inpt2inpt3 = 360 Or angle_inpt2inpt3 = 0 Then
            'pointing down
            WriteArrowHead(inArrow, inPt3, True, angle_inpt2inpt3, inFmt)
        Else
            'pointing up
            WriteArrowHead(inArrow, inPt3, False, angle_inpt2inpt3, inFmt)
        End If

    End Function


    ''' <summary>
    ''' Writes the polygon as one closed LWPOLYLINE. Each vertex is multiplied by ScaleFactor and
    ''' written as X/Y pairs. The layer, line type and color are resolved as in WriteLine2D.
    ''' </summary>
    Public Overrides Function WritePolygon2D(ByVal inObj As SelteVo.sPolygon2D) As FunctionCodes.FunctionResponse
        Dim myTempFileNo2 As Integer = myTempFileNo
        Dim lyr, lineT, cSignT As String
        Dim lineColor As Short
        Dim elevation, thickness, myScale As Double
        Dim tmpX, tmpY As Single
        Dim handlPl As Integer
        Dim i As Integer
        Dim totVerts As Integer
        lyr = inObj.DrawProps.Layer
        lineT = GetACADLineType(inObj.DrawProps.LineStyle)
        lineColor = GetColorFromLayer(inObj.DrawProps.Layer, inObj.DrawProps.LineColor)
        If lyr = "" Then lyr = "General"


        elevation = 0
        thickness = 0

        myScale = ScaleFactor
        ' The vertex loop reads Points(1) through Points(Count), so the points are treated as
        ' 1-based.
        totVerts = inObj.Points.Count
        handlPl = Jhandle

        PrintLine(myTempFileNo2, "  0")
        PrintLine(myTempFileNo2, "LWPOLYLINE")
        PrintLine(myTempFileNo2, "  5")
        PrintLine(myTempFileNo2, Hex(handlPl))

        PrintLine(myTempFileNo2, "100")
        PrintLine(myTempFileNo2, "AcDbEntity")
        PrintLine(myTempFileNo2, "  8")
        PrintLine(myTempFileNo2, lyr)
        PrintLine(myTempFileNo2, "  6")
        PrintLine(myTempFileNo2, lineT)
        PrintLine(myTempFileNo2, " 62")
        PrintLine(myTempFileNo2, lineColor)

        PrintLine(myTempFileNo2, "100")
        PrintLine(myTempFileNo2, "AcDbPolyline")
        PrintLine(myTempFileNo2, "90")
        ' Str leaves a leading space on the count, so 4 vertices are written as " 4".
        PrintLine(myTempFileNo2, Str(totVerts))
        ' The code is padded like the others, and the values of 38 and 39 carry no leading space:
        ' a line-by-line reader such as cDXFReader takes a value line " 0" for a group 0 code.
        PrintLine(myTempFileNo2, " 70")
        ' Setting bit 1 of group 70 marks the polyline as closed, so the last vertex is joined
        ' back to the first without writing the first point twice.
        PrintLine(myTempFileNo2, Str(1))
        PrintLine(myTempFileNo2, "38")
        PrintLine(myTempFileNo2, Trim(Str(elevation)))
        PrintLine(myTempFileNo2, "39")
        PrintLine(myTempFileNo2, Trim(Str(thickness)))

        ' Only X and Y are written for each vertex. The polyline's height comes from the single
        ' elevation in group 38, which is always 0 here.
        For i = 1 To totVerts
            tmpX = inObj.Points(i).X * myScale
            tmpY = inObj.Points(i).Y * myScale
            PrintLine(myTempFileNo2, " 10")
            If tmpX < 0 Then
                cSignT = Str(tmpX)
            Else
                cSignT = Right(Str(tmpX), Len(Str(tmpX)) - 1)
            End If
            PrintLine(myTempFileNo2, cSignT)
            PrintLine(myTempFileNo2, " 20")
            If tmpY < 0 Then
                cSignT = Str(tmpY)
            Else
                cSignT = Right(Str(tmpY), Len(Str(tmpY)) - 1)
            End If
            PrintLine(myTempFileNo2, cSignT)
        Next i
        ' The polyline takes only one handle, however many vertices it has.
        handlPl = handlPl + 1
        Jhandle = handlPl
        Return Nothing


    End Function


End Class
