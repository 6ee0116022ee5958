' Writes DXF text output in two ways. The entity writers emit LINE, XLINE, POINT and CIRCLE
' records, and MakeZ8EndOfFile assembles the finished file from an existing file plus temporary
' block, dimension and entity files. Each entity writer uses the shared counter Jhandle as its
' handle, prints it in hex and then advances it by one, so entities written one after another get
' distinct handles. Coordinates pass through Str, and the leading space it gives non-negative
' numbers is stripped before printing.
Option Compare Text

Partial Public Class cDXFWriter
    Inherits SelteVo.cGraphicFileWriter

    'end file = section 1
    Private Function MakeZ6FinalDXFfile(ByRef f2n As Integer) As Integer


        ' Ends the open section in both the dimension file and f2n with group code 0 and ENDSEC.
        ' The objects and thumbnail sections must come after that and before FileClose, because
        ' both write to f2n.
        PrintLine(DimFileNumber, "  0")
        PrintLine(DimFileNumber, "ENDSEC")
        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDSEC")
        Make6OBJECTS(f2n)
        Make7THUMBNAILIMAGE(f2n)
        FileClose(f2n)
    End Function
    Private Function MakeZ8EndOfFile(ByRef OldFileName As String, ByRef EndFileName As String) As Boolean
        ' Any error while opening, reading or writing jumps to ErrorExit, and the caller gets False
        ' instead of an exception.
        On Error GoTo ErrorExit
        Dim EndFileNumber As Integer
        Dim DataIn As String 'each line
        Dim f2n As Integer
        Dim id As Integer
        Dim J As Integer

        ' Ten above the current handle counter. This replaces one line of the copied file further
        ' down.
        id = Jhandle + 10
        ' Releases the block and dimension file numbers before any temporary file is reopened for
        ' reading.
        FileClose(BlockFileNumber)
        FileClose(DimFileNumber)
        FileClose(EndFileNumber)
        f2n = FreeFile()
        FileOpen(f2n, OldFileName, OpenMode.Input)
        EndFileNumber = FreeFile() + 1
        FileOpen(EndFileNumber, EndFileName, OpenMode.Output)

        For J = 1 To 495
            DataIn = LineInput(f2n)
            PrintLine(EndFileNumber, DataIn)
        Next J

        DataIn = LineInput(f2n)
        PrintLine(EndFileNumber, Hex(id))
        ' The rest of the old file is copied through to end of file, so the output keeps its
        ' trailing lines.
        While Not EOF(f2n)
            DataIn = LineInput(f2n)

            PrintLine(EndFileNumber, DataIn)
        End While
        FileClose(f2n)
        f2n = FreeFile()
        ' The temporary files are appended in a fixed order: blocks, then dimensions, then
        ' entities. Changing this order changes where each part lands in the output.
        FileOpen(f2n, TempDirectory & "BlkFile.txt", OpenMode.Input)
        While Not EOF(f2n)
            DataIn = LineInput(f2n)
            PrintLine(EndFileNumber, DataIn)
        End While
        FileClose(f2n)

        f2n = FreeFile()
        FileOpen(f2n, TempDirectory & "DimFile.txt", OpenMode.Input)
        While Not EOF(f2n)
            DataIn = LineInput(f2n)
            PrintLine(EndFileNumber, DataIn)
        End While
        FileClose(f2n)
        f2n = FreeFile()
        FileOpen(f2n, TempDirectory & "EntitiesFile.txt", OpenMode.Input) 'Entities Section
        While Not EOF(f2n)
            DataIn = LineInput(f2n)
            PrintLine(EndFileNumber, DataIn)
        End While
        FileClose(f2n)
        FileClose(EndFileNumber)
        Return True
' Resume Next lets both FileClose calls run even when a file number was never opened, so the
' cleanup cannot raise a second error.
ErrorExit:
        On Error Resume Next
        FileClose(f2n)
        FileClose(EndFileNumber)
        Return False
    End Function

    ''' <summary>
    ''' Writes one LINE entity to f2n. The layer, linetype and color go under the AcDbEntity marker,
    ''' the start point goes in 10/20/30 and the end point in 11/21/31. The handle is taken from
    ''' Jhandle, and the return value is never assigned.
    ''' </summary>
    Private Function MakeZ52AddLine(ByRef f2n As Integer, ByRef xx1cor As Single, ByRef yy1cor As Single, _
                        ByRef zz1cor As Single, ByRef xx2cor As Single, ByRef yy2cor As Single, _
                        ByRef zz2cor As Single, ByRef LineLayer As String, ByRef LineColor As Short, _
                        ByRef LineType As String) As Short
        Dim xx2 As Single
        Dim yy2 As Single
        xx2 = xx2cor
        yy2 = yy2cor
        Dim zz2 As Single
        zz2 = zz2cor
        Dim xcorstr As String
        'start line 
        Dim LineHandle As Integer
        LineHandle = Jhandle

        PrintLine(f2n, "  0")
        PrintLine(f2n, "LINE")
        PrintLine(f2n, "  5") 'handle
        PrintLine(f2n, Hex(LineHandle))

        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbEntity") 'subclass marker

        PrintLine(f2n, "  8")
        PrintLine(f2n, LineLayer)
        PrintLine(f2n, "  6")
        PrintLine(f2n, LineType)
        PrintLine(f2n, " 62") 'colors
        PrintLine(f2n, LineColor)

        ' this section for STR uses right shifted string without the blank
        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbLine") 'Object Name!  ALSO goes as subclass marker
        PrintLine(f2n, " 10")
        ' Str gives a non-negative number a leading space and a negative one a minus sign. So 2.5
        ' becomes " 2.5", and Right$ with length minus one leaves "2.5". Likewise 0 becomes " 0"
        ' and then "0", while -2.5 stays "-2.5".
        If xx1cor < 0 Then
            xcorstr = Str(xx1cor)
        Else
            xcorstr = Right$(Str(xx1cor), Len(Str(xx1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 20")
        If yy1cor < 0 Then
            xcorstr = Str(yy1cor)
        Else
            xcorstr = Right$(Str(yy1cor), Len(Str(yy1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 30")
        If zz1cor < 0 Then
            xcorstr = Str(zz1cor)
        Else
            xcorstr = Right$(Str(zz1cor), Len(Str(zz1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 11")
        If xx2 < 0 Then
            xcorstr = Str(xx2)
        Else
            xcorstr = Right$(Str(xx2), Len(Str(xx2)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 21")
        If yy2 < 0 Then
            xcorstr = Str(yy2)
        Else
            xcorstr = Right$(Str(yy2), Len(Str(yy2)) - 1)
        End If
        PrintLine(f2n, xcorstr)

        PrintLine(f2n, " 31")
        If zz2 < 0 Then
            xcorstr = Str(zz2)
        Else
            xcorstr = Right$(Str(zz2), Len(Str(zz2)) - 1)
        End If
        PrintLine(f2n, xcorstr)

        ' Advances the shared counter so the next entity gets the next handle. For example, with
        ' Jhandle = 47 this line is written with handle 2F, and Jhandle becomes 48.
        LineHandle += 1
        Jhandle = LineHandle
    End Function
    ''' <summary>
    ''' Writes one XLINE entity with the same point layout as MakeZ52AddLine but without a linetype
    ''' group. DXF readers read 11/21/31 of an XLINE as its direction vector rather than as a second
    ''' point.
    ''' </summary>
    Private Function MakeZ54AddGridLine(ByRef f2n As Short, ByRef xx1cor As Single, ByRef yy1cor As Single, _
                                        ByRef zz1cor As Single, ByRef xx2cor As Single, ByRef yy2cor As Single, _
                                        ByRef zz2cor As Single, ByRef GridLineLayer As String, ByRef GridLineColor As Short) As Short
        Dim xx2 As Single
        Dim yy2 As Single
        xx2 = xx2cor
        yy2 = yy2cor
        Dim zz2 As Single
        zz2 = zz2cor
        Dim xcorstr As String
        'start line 
        Dim LineHandle As Integer
        LineHandle = Jhandle
        PrintLine(f2n, "  0")
        PrintLine(f2n, "XLINE")
        PrintLine(f2n, "  5") 'handle
        PrintLine(f2n, Hex(LineHandle))

        'set display propoerties
        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbEntity")
        PrintLine(f2n, "  8") 'layer
        PrintLine(f2n, GridLineLayer)
        PrintLine(f2n, " 62") 'colors
        PrintLine(f2n, GridLineColor)

        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbXline") 'Object Name!  ALSO goes as subclass marker
        'now print line points

        PrintLine(f2n, " 10")
        ' Same sign handling as the LINE writer: a non-negative value loses the leading space from
        ' Str.
        If xx1cor < 0 Then
            xcorstr = Str(xx1cor)
        Else
            xcorstr = Right$(Str(xx1cor), Len(Str(xx1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 20")
        If yy1cor < 0 Then
            xcorstr = Str(yy1cor)
        Else
            xcorstr = Right$(Str(yy1cor), Len(Str(yy1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 30")
        If zz1cor < 0 Then
            xcorstr = Str(zz1cor)
        Else
            xcorstr = Right$(Str(zz1cor), Len(Str(zz1cor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 11")
        If xx2 < 0 Then
            xcorstr = Str(xx2)
        Else
            xcorstr = Right$(Str(xx2), Len(Str(xx2)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 21")
        If yy2 < 0 Then
            xcorstr = Str(yy2)
        Else
            xcorstr = Right$(Str(yy2), Len(Str(yy2)) - 1)
        End If
        PrintLine(f2n, xcorstr)

        PrintLine(f2n, " 31")
        If zz2 < 0 Then
            xcorstr = Str(zz2)
        Else
            xcorstr = Right$(Str(zz2), Len(Str(zz2)) - 1)
        End If
        PrintLine(f2n, xcorstr)

        ' The handle is advanced here too, so lines and grid lines draw from one handle sequence.
        LineHandle += 1
        Jhandle = LineHandle

    End Function
    ''' <summary>
    ''' Writes one POINT entity at the given coordinates on JointLayer with color Jcolor. The
    ''' coordinates are passed by value, so the caller's values are never touched.
    ''' </summary>
    Private Function MakeZ51AddPoint(ByRef f2n As Integer, ByVal Xcor As Single, _
                        ByVal Ycor As Single, ByVal Zcor As Single, ByRef JointLayer As String, _
                        ByRef Jcolor As Short) As Short
        Dim xcorstr As String
        Dim JointHandle As Integer
        JointHandle = Jhandle
        PrintLine(f2n, "  0")
        PrintLine(f2n, "POINT")
        PrintLine(f2n, "5")
        PrintLine(f2n, Hex(JointHandle))
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbEntity")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbPoint")
        PrintLine(f2n, "8")
        PrintLine(f2n, JointLayer)
        PrintLine(f2n, " 62")
        PrintLine(f2n, Jcolor)
        PrintLine(f2n, "  10")

        ' Negative values keep the minus sign from Str, and other values drop the leading space.
        If Xcor < 0 Then
            xcorstr = Str(Xcor)
        Else
            xcorstr = Right$(Str(Xcor), Len(Str(Xcor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, "  20")
        If Ycor < 0 Then
            xcorstr = Str(Ycor)
        Else
            xcorstr = Right$(Str(Ycor), Len(Str(Ycor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, "  30")
        If Zcor < 0 Then
            xcorstr = Str(Zcor)
        Else
            xcorstr = Right$(Str(Zcor), Len(Str(Zcor)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        ' Moves Jhandle on by one after the point is written.
        JointHandle += 1
        Jhandle = JointHandle
    End Function
    ''' <summary>
    ''' Writes one CIRCLE entity. The center comes from the fields of an sPoint3D, followed by
    ''' layer, linetype, color and the radius under group code 40.
    ''' </summary>
    Private Function AddCircle(ByRef f2n As Short, ByRef center As sPoint3D, ByRef Radius As Single, _
                          ByRef CircleLayer As String, ByRef CircleColor As Short, ByRef CircleLineType As String) As Short

        Dim xcorstr As String
        Dim x As Double
        Dim y As Double
        Dim z As Double
        ' The center fields are copied into Doubles, so Str here formats Double values, not
        ' Single.
        x = center.X
        y = center.Y
        z = center.Z
        'start circle 
        Dim CircleHandle As Integer
        CircleHandle = Jhandle

        PrintLine(f2n, "  0")
        PrintLine(f2n, "CIRCLE")
        PrintLine(f2n, "  5") 'handle
        PrintLine(f2n, Hex(CircleHandle))

        'set display propoerties
        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbEntity")
        PrintLine(f2n, "  8") 'layer
        PrintLine(f2n, CircleLayer)
        PrintLine(f2n, "  6")
        PrintLine(f2n, CircleLineType) 'Line Type
        PrintLine(f2n, " 62") 'colors
        PrintLine(f2n, CircleColor)

        'draw circle
        PrintLine(f2n, "100") 'subclass marker
        PrintLine(f2n, "AcDbCircle") 'Object Name! ALSO goes as subclass marker

        'now print circle points

        PrintLine(f2n, " 10")
        If x < 0 Then
            xcorstr = Str(x)
        Else
            xcorstr = Right$(Str(x), Len(Str(x)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 20")
        If y < 0 Then
            xcorstr = Str(y)
        Else
            xcorstr = Right$(Str(y), Len(Str(y)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        PrintLine(f2n, " 30")
        If z < 0 Then
            xcorstr = Str(z)
        Else
            xcorstr = Right$(Str(z), Len(Str(z)) - 1)
        End If
        PrintLine(f2n, xcorstr)

        ' The radius is formatted with the same sign rule as the coordinates. A non-negative
        ' radius such as 1.5 prints as "1.5".
        PrintLine(f2n, " 40") 'circle radius
        If Radius < 0 Then
            xcorstr = Str(Radius)
        Else
            xcorstr = Right$(Str(Radius), Len(Str(Radius)) - 1)
        End If
        PrintLine(f2n, xcorstr)
        ' Advances the shared handle counter after the circle record, just as the other entity
        ' writers do.
        CircleHandle += 1
        Jhandle = CircleHandle

    End Function


End Class
