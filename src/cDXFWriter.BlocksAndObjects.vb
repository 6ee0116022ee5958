' Builds pieces of a DXF file. Make42BLOCKS splits a bundled resource file into two temporary text
' files, a block file and a dimension file, and leaves both open through the class fields
' BlockFileNumber and DimFileNumber for later writes. Make6OBJECTS writes a fixed OBJECTS section.
' Make7THUMBNAILIMAGE writes the end-of-file marker, so it comes last in the output.
Imports System.Drawing.Printing
Imports CSINAControls.DataGridLookUp

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter


#Region "Convert SSF"
    ''' <summary>
    ''' Group 6 linetype name, so each MLINESTYLE element follows its layer's linetype.
    ''' </summary>
    Private Const LineType_Layer As String = "BYLAYER"
#End Region

#Region "Custom Line & Text Styles"
    Private Sub Make42BLOCKS()
        Dim LineIn, BlockFileDoesSpecify As String
        Dim i, BlockFileLineInNumber As Integer
        Dim BlockFileNumberIn As Integer

        ' FreeFile is called just before each FileOpen because a number counts as free only until
        ' it is opened; two calls before opening would return the same number.
        BlockFileNumberIn = FreeFile()
        TempDirectory = cApp.TempPath
        BlockFileDoesSpecify = cApp.ResurcePath & "General\DXFBlocks.ssf"

        FileOpen(BlockFileNumberIn, BlockFileDoesSpecify, OpenMode.Input)
        BlockFileNumber = FreeFile()
        FileOpen(BlockFileNumber, TempDirectory & "BlkFile.txt", OpenMode.Output)

        DimFileNumber = FreeFile()
        FileOpen(DimFileNumber, TempDirectory & "DimFile.txt", OpenMode.Output)

        For BlockFileLineInNumber = 1 To 140
            LineIn = LineInput(BlockFileNumberIn)
            PrintLine(BlockFileNumber, LineIn)
        Next BlockFileLineInNumber

        For i = 1 To 7958
            LineIn = LineInput(BlockFileNumberIn)
            PrintLine(DimFileNumber, LineIn)
        Next
        ' Only the input is closed here; both output files stay open.
        FileClose(BlockFileNumberIn)


    End Sub

    ''' <summary>
    ''' Hex handles are hard-coded. Root dictionary C maps ACAD_GROUP to D and ACAD_MLINESTYLE to E
    ''' through group 350. D and E name C as owner in their 330 reactor entries, and the STANDARD
    ''' style 1C names E.
    ''' </summary>
    Private Sub Make6OBJECTS(ByRef f2n As Integer)

        PrintLine(f2n, "  0")
        PrintLine(f2n, "SECTION")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "OBJECTS")
        PrintLine(f2n, "  0")
        PrintLine(f2n, "DICTIONARY")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "C")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbDictionary")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "ACAD_GROUP")
        PrintLine(f2n, "350")
        PrintLine(f2n, "D")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "ACAD_MLINESTYLE")
        PrintLine(f2n, "350")
        PrintLine(f2n, "E")
        PrintLine(f2n, "  0")
        PrintLine(f2n, "DICTIONARY")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "D")
        PrintLine(f2n, "102")
        PrintLine(f2n, "{ACAD_REACTORS")
        PrintLine(f2n, "330")
        PrintLine(f2n, "C")
        PrintLine(f2n, "102")
        PrintLine(f2n, "}")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbDictionary")
        PrintLine(f2n, "  0")
        PrintLine(f2n, "DICTIONARY")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "E")
        PrintLine(f2n, "102")
        PrintLine(f2n, "{ACAD_REACTORS")
        PrintLine(f2n, "330")
        PrintLine(f2n, "C")
        PrintLine(f2n, "102")
        PrintLine(f2n, "}")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbDictionary")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "STANDARD")
        PrintLine(f2n, "350")
        PrintLine(f2n, "1C")
        PrintLine(f2n, "  0")
        PrintLine(f2n, "MLINESTYLE")
        PrintLine(f2n, "  5")
        PrintLine(f2n, "1C")
        PrintLine(f2n, "102")
        PrintLine(f2n, "{ACAD_REACTORS")
        PrintLine(f2n, "330")
        PrintLine(f2n, "E")
        PrintLine(f2n, "102")
        PrintLine(f2n, "}")
        PrintLine(f2n, "100")
        PrintLine(f2n, "AcDbMlineStyle")
        PrintLine(f2n, "  2")
        PrintLine(f2n, "STANDARD")
        ' Flags 0, empty description, fill colour 0 and start and end angles of 90. Group 71 gives
        ' two elements, at offsets 0.5 and -0.5, each with colour 256, which means BYLAYER.
        PrintLine(f2n, " 70")
        PrintLine(f2n, "     0")
        PrintLine(f2n, "  3")
        PrintLine(f2n, "")
        PrintLine(f2n, " 62")
        PrintLine(f2n, "     0")
        PrintLine(f2n, " 51")
        PrintLine(f2n, "90.0")
        PrintLine(f2n, " 52")
        PrintLine(f2n, "90.0")
        PrintLine(f2n, " 71")
        PrintLine(f2n, "     2")
        PrintLine(f2n, " 49")
        PrintLine(f2n, "0.5")
        PrintLine(f2n, " 62")
        PrintLine(f2n, "   256")
        PrintLine(f2n, "  6")
        PrintLine(f2n, LineType_Layer)
        PrintLine(f2n, " 49")
        PrintLine(f2n, "-0.5")
        PrintLine(f2n, " 62")
        PrintLine(f2n, "   256")
        PrintLine(f2n, "  6")
        PrintLine(f2n, LineType_Layer)
        PrintLine(f2n, "  0")
        PrintLine(f2n, "ENDSEC")
    End Sub

#End Region

#Region "Thumbnail"
    ''' <summary>
    ''' No image data is written. The method only ends the DXF with 0/EOF.
    ''' </summary>
    Private Sub Make7THUMBNAILIMAGE(ByRef f2n As Integer)
        PrintLine(f2n, "  0")
        PrintLine(f2n, "EOF")
    End Sub

#End Region

End Class
