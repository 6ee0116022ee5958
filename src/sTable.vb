Option Compare Text
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZENLELIX.MathLib
Imports System.Math

Public Structure sTableRow
    '
    ' This defines a Table Row
    '
    Public RowID As Integer
    Public Height As Double
    Public Align As VerAlignTypes
    Public Caption As sCellText
    Public FillColor As Color
    Public Transparancy As Integer
    Public Filled As Boolean
    Public NoLine As Boolean
    Public Tag As String
    '
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        '
        ' Function to read in the values from the XML file
        '
        Dim sTg As String
        Dim tAr() As String
        '
        Do While Not inFile.EOF
            '
            ' read until end of file
            '
            inFile.ReadNextLine()
            sTg = inFile.TagText
            '
            Select Case sTg
                Case "Attributes"
                    tAr = inFile.AttributesPairString(",")
                    ' Missing attributes default to RowID 1 and Height 1, with Filled and NoLine
                    ' False; FillColor, Transparancy and Tag are not read here.
                    Me.RowID = cXMLFile.FindIntAttrFromPairList(tAr, "RowID", 1)
                    Me.Height = cXMLFile.FindDblAttrFromPairList(tAr, "Height", 1)
                    ' Enum.Parse throws when the Align text is not a member name; it is
                    ' case-sensitive even under Option Compare Text.
                    Me.Align = CType([Enum].Parse(GetType(VerAlignTypes), cXMLFile.FindStrAttrFromPairList(tAr, "Align", "FullAuto")), VerAlignTypes)
                    Me.Filled = cXMLFile.FindBoolAttrFromPairList(tAr, "Filled", False)
                    Me.NoLine = cXMLFile.FindBoolAttrFromPairList(tAr, "NoLine", False)
                ' The caption is read until /Caption.
                Case "Caption"
                    Call Me.Caption.ReadFromXML(inFile, "/Caption")
                ' The loop stops at either /TableRow or inEndTag, whichever comes first.
                Case "/TableRow"
                    Exit Do
                Case inEndTag
                    Exit Do
            End Select
        Loop
        '
        '
    End Function


End Structure
'
Public Structure sTableCol
    '
    ' This defines a Table column
    '
    Public ColID As Integer
    Public Width As Double
    Public Align As HorAlignTypes
    Public Caption As sCellText
    Public FillColor As Color
    Public Transparancy As Integer
    Public Filled As Boolean
    Public NoLine As Boolean
    Public Tag As String
    '
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        '
        ' Function to read in the values from the XML file
        '
        Dim sTg As String
        Dim tAr() As String
        '
        Do While Not inFile.EOF
            '
            ' read until end of file
            '
            inFile.ReadNextLine()
            sTg = inFile.TagText
            '
            Select Case sTg
                Case "Attributes"
                    tAr = inFile.AttributesPairString(",")
                    ' Missing attributes default to ColID 1 and Width 1; Align parsing throws on a
                    ' name that is not a member, as for rows.
                    Me.ColID = cXMLFile.FindIntAttrFromPairList(tAr, "ColID", 1)
                    Me.Width = cXMLFile.FindDblAttrFromPairList(tAr, "Width", 1)
                    Me.Align = CType([Enum].Parse(GetType(HorAlignTypes), cXMLFile.FindStrAttrFromPairList(tAr, "Align", "FullAuto")), HorAlignTypes)
                    Me.Filled = cXMLFile.FindBoolAttrFromPairList(tAr, "Filled", False)
                    Me.NoLine = cXMLFile.FindBoolAttrFromPairList(tAr, "NoLine", False)
                Case "Caption"
                    Call Me.Caption.ReadFromXML(inFile, "/Caption")
                Case "/TableColumn"
                    Exit Do
                Case inEndTag
                    Exit Do
            End Select
        Loop
        '
        '
    End Function


End Structure

Public Structure sCellText
    '
    ' Text in a cell of a table
    '
    Public IDName As String   'ID string for this text element
    Public Text As String   'string of text to write
    Public Fmt As sTextProperties   'text formatting data
    Public ColID As Integer
    Public RowID As Integer
    Public NCols As Integer
    Public NRows As Integer
    Public Tag As String
    '
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        '
        ' Function to read in the values from the XML file
        '
        Dim bTxt As Boolean
        Dim sTg As String
        Dim tAr() As String
        '
        bTxt = False
        '
        Do While Not inFile.EOF
            '
            ' read until end of file
            '
            inFile.ReadNextLine()
            sTg = inFile.TagText
            '
            Select Case sTg
                ' Reading Text resets the cell to a single cell at column 1, row 1, so an
                ' Attributes line read before it loses its spans.
                Case "Text"
                    Me.Text = inFile.ValString
                    ' Once set, a later Attributes line no longer overwrites Text, though it still
                    ' sets the IDs and spans.
                    bTxt = True
                    Me.ColID = 1
                    Me.RowID = 1
                    Me.NCols = 1
                    Me.NRows = 1
                Case "IDName"   'ID string for this text element
                    Me.IDName = inFile.ValString

                Case "Attributes"
                    ' Errors are swallowed; fields assigned before the failing lookup keep their
                    ' new values.
                    Try
                        tAr = inFile.AttributesPairString(",")
                        'need to deal if text as read in the text
                        'Text is passed in the general field
                        'see above "Text" case
                        'with loop we will read it in twice
                        If Not bTxt Then Me.Text = cXMLFile.FindStrAttrFromPairList(tAr, "Text", "")
                        Me.ColID = cXMLFile.FindIntAttrFromPairList(tAr, "ColID", 1)
                        Me.RowID = cXMLFile.FindIntAttrFromPairList(tAr, "RowID", 1)
                        Me.NCols = cXMLFile.FindIntAttrFromPairList(tAr, "NCols", 1)
                        Me.NRows = cXMLFile.FindIntAttrFromPairList(tAr, "NRows", 1)

                    Catch ex As Exception

                    End Try

                Case "Format"
                    ' Format attributes are passed straight to the text properties as
                    ' comma-separated pairs.
                    Me.Fmt.FromAttrPairList(inFile.AttributesPairString(","))
                Case "/CellText"
                    Exit Do
                Case inEndTag
                    Exit Do
            End Select
        Loop
        '
        '
    End Function


End Structure
'
'
