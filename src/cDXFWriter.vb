' Starts a DXF drawing in pieces. The constructor keeps the target file name and the layer and
' color arrays. MakeZ0IntialDXFfile writes the opening sections to a file number that is already
' open, then closes that file and runs the block step. It then opens a separate entities file and
' leaves it open through myTempFileNo for later writes.
Option Compare Text
Option Explicit On

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter
    '#INTERNAL;
    '^ FIELDS
    '==================================================================================================
    Const LineType_Cont As String = "CONTINUOUS"
    Const LineType_Center As String = "CENTER"
    Const LineType_Dashed As String = "DASHED"
    Const LineType_Hidden As String = "HIDDEN"
    '==================================================================================================
    Private myFileNo, myTempFileNo As Integer
    Private myTempFile, myFileName As String
    '==================================================================================================
    Dim TempDirectory As String
    '==================================================================================================
    '==================================================================================================
    '==================================================================================================
    Dim myLayers(), myColors() As String
    Dim Jhandle As Integer
    '==================================================================================================
    Private myBlockFile As String
    Private BlockFileNumber As Integer
    Private DimFileNumber As Integer
    Private EntitiesFileNumber As Integer
    Private DimensionNumber As Integer

#Region " METHODS for DXFFILE CREATION  CODE GROUPING FOR ZERO, TWO,  AND THREE"

    ''' <summary>
    ''' The arrays are stored by reference, not copied, so later changes by the caller show up here.
    ''' </summary>
    Public Sub New(ByVal inFileName As String, ByVal inLayers() As String, ByVal inColors() As String)
        Me.myFileName = inFileName
        myLayers = inLayers
        myColors = inColors


    End Sub
    Private Function MakeZ0IntialDXFfile(ByRef inFileNO As Integer, ByRef Layers() As String, ByRef Colors() As String) As Boolean
        Dim fileNo As Integer


        fileNo = inFileNO
        ' Jhandle is reset to 880 before any section writer runs, so every call starts from the
        ' same value.
        Jhandle = 880


        Make1HEADER(fileNo)

        'tables
        '===================================================================
        Make2CLASSES(fileNo)

        MakeZ3TABLES(fileNo, Layers, Colors)
        ' The caller's file is closed after the tables, so inFileNO is no longer usable once this
        ' returns.
        FileClose(fileNo)

        '42 blocks
        '===================================================================

        Make42BLOCKS()

        fileNo = FreeFile()
        ' The file name is appended directly, so TempDirectory must already end with a path
        ' separator.
        FileOpen(fileNo, TempDirectory & "EntitiesFile.txt", OpenMode.Output)
        ' In DXF each group code line is followed by a value line: code 0 starts a section and
        ' code 2 names it ENTITIES.
        PrintLine(fileNo, "  0")
        PrintLine(fileNo, "SECTION")
        PrintLine(fileNo, "  2")
        PrintLine(fileNo, "ENTITIES")

        ' The entities file stays open after the return; no end-of-section pair is written here.
        myTempFileNo = fileNo

        ' Every path returns True; a failed file call raises an error rather than returning False.
        Return True
    End Function


#End Region
End Class
