Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter

#Region " Methods "

#Region " Called By Sheet Write Methods "

#Region " Table Output Methods "

    ''' <summary>
    ''' f2n must be a file number already opened for output, since every line goes straight to it
    ''' through PrintLine; none of the three ByRef parameters is reassigned here. The method opens
    ''' the TABLES section and closes each table with ENDTAB, but it writes no ENDSEC, so the caller
    ''' has to close the section afterwards. Tables is read from index 1 to UBound(Tables) and index
    ''' 0 is skipped. An array with no entry above 0 yields only layer 0. Colors must reach at least
    ''' the same upper bound, or the layer loop throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub MakeZ3TABLES(ByRef f2n As Integer, ByRef Tables() As String, ByRef Colors() As String)
        'MakeZ3TABLES is a standard block of information for all DXF files
        '(at least for all DXF files I make) so I load it from this routine
        'at the start of each new file.  Standard table definitions create
        'the line types and the layers.

        'first assign some variables
        Dim I As Integer        'counter
        Dim Dash As Double      'dash size (2 symbols)
        Dim Dot As Double       'dot  size (1/2 symbol)
        Dim Space As Double     'space size (1 symbol)
        Dim Symbol As Double    'symbol size

        ' Every patterned line type length below is a multiple of the symbol size, so the patterns
        ' grow and shrink with it. With a symbol size of 1, Dash is 2, Dot is 0.5 and Space is 1.
        Symbol = Me.GetSymbolSize()
        Dash = 2 * Symbol
        Dot = 0.5 * Symbol
        Space = Symbol

        'NOTE: to conserve space I have reduced the extensive standard AutoCad
        'listing to a small number of necessary elements.
        'for easier run on text displays I have grouped items that are
        'required together

        'begin file header By Printing some reused control words
        'SECTION TABLES
        PrintLine(f2n, "  0")
        ' Each PrintLine writes exactly one line, and DXF reads lines strictly as group code then
        ' value. Adding or dropping a single line anywhere below shifts every later pair out of
        ' step and corrupts the rest of the output.
        PrintLine(f2n, "SECTION")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "TABLES")

        '*VPORT     MUST be present in all files read by productivity version
        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "VPORT")

        ' In each table header, group 5 is the handle of the table object and group 70 its maximum
        ' entry count. Handles are hex strings that must not repeat within the file.
        PrintLine(f2n, "  5")
        PrintLine(f2n, "8")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     3")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "VPORT")
        PrintLine(f2n, "  5")
        ' Handle 5A belongs to this viewport record, which is why the layer loop further down
        ' steps over that value.
        PrintLine(f2n, "5A")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbViewportTableRecord")

        ' The viewport values from here to the ENDTAB are fixed literals in DXF group order. They
        ' depend neither on the symbol size nor on the layers passed in.
        PrintLine(f2n, "  2")
        PrintLine(f2n, "*ACTIVE")
        PrintLine(f2n, " 70")    'phase 1 change v. 9 to v 10
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 10")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 20")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 11")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, " 21")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, " 12")
        PrintLine(f2n, "7.623626")

        PrintLine(f2n, " 22")
        PrintLine(f2n, "4.5")
        PrintLine(f2n, " 13")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 23")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 14")
        PrintLine(f2n, "0.5")
        PrintLine(f2n, " 24")
        PrintLine(f2n, "0.5")
        PrintLine(f2n, " 15")
        PrintLine(f2n, "0.5")

        PrintLine(f2n, " 25")
        PrintLine(f2n, "0.5")
        PrintLine(f2n, " 16")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 26")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 36")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, " 17")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 27")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 37")
        PrintLine(f2n, "0.0")

        PrintLine(f2n, " 40")
        PrintLine(f2n, "9.0")
        PrintLine(f2n, " 41")
        PrintLine(f2n, "1.694139")
        PrintLine(f2n, " 42")
        PrintLine(f2n, "50.0")
        PrintLine(f2n, " 43")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 44")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 50")
        PrintLine(f2n, "0.0")

        PrintLine(f2n, " 51")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 71")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 72")
        PrintLine(f2n, "   100")
        PrintLine(f2n, " 73")
        PrintLine(f2n, "     1")
        PrintLine(f2n, " 74")
        PrintLine(f2n, "     1")
        PrintLine(f2n, " 75")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 76")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 77")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 78")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "LTYPE")

        ' The line type table follows: three records with no dash pattern, then three patterned
        ' ones whose lengths come from the symbol size.
        PrintLine(f2n, "  5")
        PrintLine(f2n, "5")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     1")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "13")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "  2")
        ' The first three line type records differ only in handle, name and description. Their
        ' names come from LineType_Block, LineType_Layer and LineType_Cont. Each declares 73 = 0
        ' elements and a total length of 0.0, so none of them carries a dash pattern.
        PrintLine(f2n, LineType_Block)

        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "")
        ' Group 72 is the DXF alignment code, 65 (the character A), and group 73 gives how many 49
        ' element entries follow.
        PrintLine(f2n, " 72")
        PrintLine(f2n, "    65")
        PrintLine(f2n, " 73")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 40")
        PrintLine(f2n, "0.0")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "14")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "  2")
        PrintLine(f2n, LineType_Layer)

        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "")
        PrintLine(f2n, " 72")
        PrintLine(f2n, "    65")
        PrintLine(f2n, " 73")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 40")
        PrintLine(f2n, "0.0")

        'continuous LINE DEFINITION
        PrintLine(f2n, "  0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "15")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "  2")
        ' LineType_Cont is also the line type that layer 0 and every user layer refer to through
        ' group 6 further down.
        PrintLine(f2n, LineType_Cont)
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "Solid line")
        PrintLine(f2n, " 72")
        PrintLine(f2n, "    65")
        PrintLine(f2n, " 73")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 40")
        PrintLine(f2n, "0.0")

        PrintLine(f2n, "0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "5")
        'I set up layer types for all layers so the AutoCad plotter style
        'will work
        PrintLine(f2n, Hex(76))         'start Hex sequencing
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "2")

        PrintLine(f2n, "Center")
        PrintLine(f2n, "70")
        PrintLine(f2n, "0")
        PrintLine(f2n, "3")
        PrintLine(f2n, "Center ____ _ ____ _ ____ _ ____ _ ____ _ ____")
        PrintLine(f2n, "72")
        PrintLine(f2n, "65")
        PrintLine(f2n, "73")
        ' Four elements follow, each a 49 length paired with a 74 of 0, which marks a plain dash
        ' or gap with no embedded shape or text. Positive lengths are dashes and negative lengths
        ' are gaps.
        PrintLine(f2n, "4")
        PrintLine(f2n, "40")
        ' Group 40 is the total pattern length and equals the sum of the absolute element lengths
        ' below. With a symbol size of 1 it is 2*2 + 1 + 0.5 + 1 = 6.5, matching the elements 4,
        ' -1, 0.5 and -1. InvariantCulture keeps the decimal separator a period whatever the
        ' machine locale, as DXF numbers require.
        PrintLine(f2n, (2 * Dash + Space + Dot + Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "49")
        PrintLine(f2n, (2 * Dash).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "49")
        PrintLine(f2n, (-Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "49")
        PrintLine(f2n, Dot.ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "49")
        PrintLine(f2n, (-Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "5")
        PrintLine(f2n, Hex(77))         'continue hex sequence
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "2")

        PrintLine(f2n, "Dashed")
        PrintLine(f2n, "70")
        PrintLine(f2n, "0")
        PrintLine(f2n, "3")
        PrintLine(f2n, "Dashed __ __ __ __ __ __ __ __ __ __ __ __ __ _")
        PrintLine(f2n, "72")
        PrintLine(f2n, "65")
        PrintLine(f2n, "73")
        ' Two elements: with a symbol size of 1 the total of 3 is a dash of 2 followed by a gap of
        ' 1.
        PrintLine(f2n, "2")

        PrintLine(f2n, "40")
        PrintLine(f2n, (Dash + Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "49")
        PrintLine(f2n, Dash.ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "49")
        PrintLine(f2n, (-Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "0")
        PrintLine(f2n, "LTYPE")
        PrintLine(f2n, "5")
        PrintLine(f2n, Hex(78))         'continue hex sequence
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLinetypeTableRecord")
        PrintLine(f2n, "2")

        PrintLine(f2n, "Hidden")
        PrintLine(f2n, "70")
        PrintLine(f2n, "0")
        PrintLine(f2n, "3")
        PrintLine(f2n, "Hidden __ __ __ __ __ __ __ __ __ __ __ __ __ _")

        PrintLine(f2n, "72")
        PrintLine(f2n, "65")
        PrintLine(f2n, "73")
        ' Hidden has the same two-element layout as Dashed, but each piece is doubled.
        PrintLine(f2n, "2")

        PrintLine(f2n, "40")
        ' With a symbol size of 1 the total is 2*2 + 2*1 = 6, made of a dash of 4 and a gap of 2.
        ' If the count in 73 or the total in 40 is edited, the 49 entries must change to match,
        ' and the reverse.
        PrintLine(f2n, (2 * Dash + 2 * Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "49")
        PrintLine(f2n, (2 * Dash).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")

        PrintLine(f2n, "49")
        PrintLine(f2n, (-2 * Space).ToString(System.Globalization.CultureInfo.InvariantCulture))

        PrintLine(f2n, "74")
        PrintLine(f2n, "0")


        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "LAYER")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "2")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "    10")
        PrintLine(f2n, "  0")
        ' Layer 0 is written first, with color 7 and the continuous line type, before any user
        ' layer.
        PrintLine(f2n, "LAYER")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "F")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbLayerTableRecord")

        PrintLine(f2n, "  2")
        PrintLine(f2n, "0")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 62")
        PrintLine(f2n, "     7")
        PrintLine(f2n, "  6")
        PrintLine(f2n, LineType_Cont)

        'one layer for each passed layer name
        Dim TableValue As Integer = 79  'starting value for user layer extension
        For I = 1 To UBound(Tables)
            ' 5A is the only fixed handle in this method at or above 4F, so it is the one value
            ' the counter must step over. Layers 1 to 11 take 4F through 59. The twelfth would
            ' land on 5A and moves to 5B, and the sequence carries on from there.
            If TableValue = &H5A Then TableValue += 1 'handle 5A belongs to the active viewport
            PrintLine(f2n, "  0")
            PrintLine(f2n, "LAYER")
            PrintLine(f2n, "  5")
            PrintLine(f2n, Hex(TableValue))   'continue Hex Sequence
            PrintLine(f2n, "100")
            PrintLine(f2n, "AcDbSymbolTableRecord")
            PrintLine(f2n, "100")
            PrintLine(f2n, "AcDbLayerTableRecord")
            PrintLine(f2n, "  2")
            ' Names go out exactly as stored, so an empty or repeated entry in Tables becomes an
            ' empty or repeated layer record.
            PrintLine(f2n, Tables(I))
            'write out the correct layer color below
            PrintLine(f2n, " 70")
            PrintLine(f2n, "     0")
            PrintLine(f2n, " 62")
            ' Colors(I) is written as text straight into group 62, so each entry is expected to
            ' already hold a DXF color number for the layer at the same index in Tables.
            PrintLine(f2n, Colors(I))           'get from the stored array
            PrintLine(f2n, "  6")
            PrintLine(f2n, LineType_Cont)
            ' The counter advances only after a layer is written, so a skipped 5A is never reused
            ' by the next layer.
            TableValue += 1
        Next I

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        '* The TEXT_STYLE TABLE must be present in all autocad files

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        ' The text style table holds a single STANDARD record.
        PrintLine(f2n, "STYLE")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "3")

        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     1")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "STYLE")
        PrintLine(f2n, "  5")
        ' Handle 10 of this text style is referenced again by group 340 in the dimension style, so
        ' the two values must change together.
        PrintLine(f2n, "10")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbTextStyleTableRecord")

        PrintLine(f2n, "  2")
        PrintLine(f2n, "STANDARD")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        ' A group 40 height of 0.0 leaves the text height unfixed. Group 41 is the width factor,
        ' and group 3 names the font file txt.
        PrintLine(f2n, " 40")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 41")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, " 50")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 71")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 42")
        PrintLine(f2n, "0.2")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "txt")
        PrintLine(f2n, "  4")
        PrintLine(f2n, "")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        'Added phase1 required tables

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        ' VIEW and UCS are written as empty tables: a header with a count of 0 and no records,
        ' followed directly by ENDTAB.
        PrintLine(f2n, "VIEW")


        PrintLine(f2n, "  5")
        PrintLine(f2n, "6")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "UCS")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "7")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "APPID")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "9")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     1")

        PrintLine(f2n, "  0")
        ' The single application id record registers the ACAD name under handle 11.
        PrintLine(f2n, "APPID")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "11")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbRegAppTableRecord")

        PrintLine(f2n, "  2")
        PrintLine(f2n, "ACAD")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDTAB")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "TABLE")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "DIMSTYLE")

        PrintLine(f2n, "  5")
        PrintLine(f2n, "A")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTable")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     1")

        PrintLine(f2n, "  0")
        PrintLine(f2n, "DIMSTYLE")
        ' Dimension style records carry their handle in group 105 rather than group 5, as DXF
        ' specifies for this table.
        PrintLine(f2n, "105")
        PrintLine(f2n, "1D")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbSymbolTableRecord")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbDimStyleTableRecord")

        PrintLine(f2n, "  2")
        PrintLine(f2n, "STANDARD")
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "")
        PrintLine(f2n, "  4")
        PrintLine(f2n, "")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "")
        PrintLine(f2n, "  6")
        PrintLine(f2n, "")
        PrintLine(f2n, "  7")
        PrintLine(f2n, "")

        ' The dimension style values from here to the ENDTAB are fixed literals with no link to
        ' the symbol size or the layers.
        PrintLine(f2n, " 40")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, " 41")
        PrintLine(f2n, "0.18")
        PrintLine(f2n, " 42")
        PrintLine(f2n, "0.0625")
        PrintLine(f2n, " 43")
        PrintLine(f2n, "0.38")
        PrintLine(f2n, " 44")
        PrintLine(f2n, "0.18")
        PrintLine(f2n, " 45")       'copied acad's creation
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 46")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 47")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, " 48")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, "140")
        PrintLine(f2n, "0.18")
        PrintLine(f2n, "141")
        PrintLine(f2n, "0.09")
        PrintLine(f2n, "142")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, "143")
        PrintLine(f2n, "25.4")
        PrintLine(f2n, "144")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, "145")
        PrintLine(f2n, "0.0")
        PrintLine(f2n, "146")
        PrintLine(f2n, "1.0")
        PrintLine(f2n, "147")
        PrintLine(f2n, "0.09")

        PrintLine(f2n, " 71")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 72")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 73")
        PrintLine(f2n, "     1")
        PrintLine(f2n, " 74")
        PrintLine(f2n, "     1")
        PrintLine(f2n, " 75")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 76")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 77")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 78")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "170")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "171")
        PrintLine(f2n, "     2")
        PrintLine(f2n, "172")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "173")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "174")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "175")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "176")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "177")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "178")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "270")
        PrintLine(f2n, "     2")
        PrintLine(f2n, "271")
        PrintLine(f2n, "     4")
        PrintLine(f2n, "272")
        PrintLine(f2n, "     4")
        PrintLine(f2n, "273")
        PrintLine(f2n, "     2")
        PrintLine(f2n, "274")
        PrintLine(f2n, "     2")

        PrintLine(f2n, "340")
        ' Group 340 points to the dimension text style by handle. Here that is 10, the STANDARD
        ' text style written above.
        PrintLine(f2n, "10")
        PrintLine(f2n, "275")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "280")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "281")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "282")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "283")
        PrintLine(f2n, "     1")
        PrintLine(f2n, "284")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "285")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "286")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "287")
        PrintLine(f2n, "     3")
        PrintLine(f2n, "288")
        PrintLine(f2n, "     0")

        PrintLine(f2n, "  0")
        ' This last ENDTAB closes the DIMSTYLE table, while the TABLES section opened at the start
        ' is left open for the caller.
        PrintLine(f2n, "ENDTAB")


    End Sub

#End Region         'End of Table Output Methods

#Region " BlockWrite Methods "

#End Region         'End OF BlockWrite Methods

#End Region         'End of called by Sheet Write methods

#End Region         'End of Methods region

End Class
