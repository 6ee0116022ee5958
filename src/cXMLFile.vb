Option Compare Text

''' <summary>
''' Line-per-tag XML file: every line holds one tag, indented with tabs (one per level).
'''   &lt;?xml version="1.0" encoding="utf-8"?&gt;   header (WriteHeaderLine); its text follows as &lt;!--text--&gt;
'''   &lt;Tag&gt;                                   node start (WriteNodeStart)
'''   &lt;Tag&gt;value&lt;/Tag&gt;                        value pair (WriteValueLine)
'''   &lt;Tag a="1" b="2"/&gt;                      attribute line (WriteAttributeLine)
'''   &lt;/Tag&gt;                                  node end (WriteNodeEnd)
''' Text is escaped (&amp;amp; &amp;lt; &amp;gt; &amp;quot; and &amp;#13; &amp;#10; for line breaks), so any value reads
''' back as written. Names are escaped the same way, with spaces and tabs as &amp;#32; and &amp;#9;.
''' TagText gives the tag of the line read last, with a leading "/" on a node end, so readers stop at
''' "/" &amp; tag. Header, comment, blank and other lines have the type None and an empty TagText.
''' An input file is read whole when opened; a file that can't be opened leaves IsFileOpen False and
''' EOF True.
''' </summary>
Public Class cXMLFile

    Public Event FileReadProgress(ByVal TotLines As Long, ByVal CurrLineCount As Long, ByVal Percentage As Double, ByVal CurrLine As String)

    Private myFileName As String
    Private myIsOpen As Boolean
    Private myWriter As System.IO.StreamWriter
    Private myText As String = ""
    Private myLines() As String
    Private myLineCount As Integer
    Private myRaiseProgressEvents As Boolean

    ' The line read last, taken apart
    Private myLine As String = ""
    Private myLineType As XMLLineTypes = XMLLineTypes.None
    Private myTagText As String = ""
    Private myValue As String = ""
    Private myAttrNames() As String = New String() {}
    Private myAttrVals() As String = New String() {}

#Region "Open and Close"
    ''' <summary>
    ''' OpenMode.Input reads the whole file; OpenMode.Output creates (or overwrites) it in UTF-8.
    ''' </summary>
    Public Sub New(ByVal inFileName As String, ByVal inMode As OpenMode)
        myFileName = inFileName
        Try
            Select Case inMode
                Case OpenMode.Input
                    myText = System.IO.File.ReadAllText(inFileName)
                    myLines = myText.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
                    ' A final line break ends the last line; it does not start another one.
                    If myLines(myLines.Length - 1) = "" Then ReDim Preserve myLines(myLines.Length - 2)
                    myIsOpen = True
                Case OpenMode.Output
                    myWriter = New System.IO.StreamWriter(inFileName, False, New System.Text.UTF8Encoding(False))
                    myIsOpen = True
            End Select
        Catch ex As Exception
            myIsOpen = False
        End Try
    End Sub

    Public ReadOnly Property IsFileOpen() As Boolean
        Get
            Return myIsOpen
        End Get
    End Property

    Public Sub CloseFile()
        If myWriter IsNot Nothing Then
            myWriter.Close()
            myWriter = Nothing
        End If
        myLines = Nothing
        myIsOpen = False
    End Sub

    Public ReadOnly Property FileSizeInBytes() As Long
        Get
            If System.IO.File.Exists(myFileName) Then Return New System.IO.FileInfo(myFileName).Length
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The number of lines of an input file (read whole when opened).
    ''' </summary>
    Public ReadOnly Property EstimatedLines() As Long
        Get
            If myLines Is Nothing Then Return 0
            Return myLines.Length
        End Get
    End Property

    ''' <summary>
    ''' When set, ReadNextLine raises FileReadProgress at every whole percent of the lines read.
    ''' </summary>
    Public Property RaiseProgressEvents() As Boolean
        Get
            Return myRaiseProgressEvents
        End Get
        Set(ByVal value As Boolean)
            myRaiseProgressEvents = value
        End Set
    End Property

    ''' <summary>
    ''' The whole text of an input file.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return myText
    End Function
#End Region

#Region "Reading"
    Public ReadOnly Property EOF() As Boolean
        Get
            Return myLines Is Nothing OrElse myLineCount >= myLines.Length
        End Get
    End Property

    ''' <summary>
    ''' Reads the next line and takes it apart. At the end of the file the line is empty (type None).
    ''' </summary>
    Public Sub ReadNextLine()
        If EOF Then
            ParseLine("")
            Return
        End If
        myLine = myLines(myLineCount)
        myLineCount += 1
        ParseLine(myLine)
        If myRaiseProgressEvents Then
            Dim tTotal As Integer = myLines.Length
            Dim tStep As Integer = Math.Max(1, tTotal \ 100)
            If myLineCount Mod tStep = 0 OrElse myLineCount = tTotal Then
                RaiseEvent FileReadProgress(tTotal, myLineCount, 100.0# * myLineCount / tTotal, myLine)
            End If
        End If
    End Sub

    Public Function GetLineType() As XMLLineTypes
        Return myLineType
    End Function

    ''' <summary>
    ''' The tag name of the line; "/" and the name on a node end; "" on other lines.
    ''' </summary>
    Public ReadOnly Property TagText() As String
        Get
            Return myTagText
        End Get
    End Property

    ''' <summary>
    ''' The end tag that closes the line's node: "/" and the TagText.
    ''' </summary>
    Public ReadOnly Property TagTextEnd() As String
        Get
            Return "/" & myTagText
        End Get
    End Property

    ''' <summary>
    ''' The tag in brackets as in the file, e.g. "&lt;X&gt;" or "&lt;/Point&gt;"; "" on lines without a tag.
    ''' </summary>
    Public ReadOnly Property Tag() As String
        Get
            If myTagText = "" Then Return ""
            Return "<" & myTagText & ">"
        End Get
    End Property

    ''' <summary>
    ''' The value of a value pair. On an attribute line it is the attribute text as written
    ''' (a="1" b="2"), which WriteAttributeLine takes back as its single argument.
    ''' </summary>
    Public Function ValString() As String
        Select Case myLineType
            Case XMLLineTypes.ValPair
                Return Unescape(myValue)
            Case XMLLineTypes.Attributes
                Return myValue
        End Select
        Return ""
    End Function

    Public Function ValDouble() As Double
        Return StrToDouble(ValString)
    End Function

    Public Function ValInteger() As Integer
        Return CInt(StrToDouble(ValString))
    End Function

    Public Function ValBool() As Boolean
        Dim tStr As String = ValString.Trim
        If tStr = "" Then Return False
        Return CBool(tStr)
    End Function

    ''' <summary>
    ''' Element 0 is the TagText; elements 1 to n are the attribute values in order. On a value
    ''' pair they are the parts of the value split at inSep.
    ''' </summary>
    Public Function AttributesString(ByVal inSep As String) As String()
        Dim tVals() As String
        If myLineType = XMLLineTypes.Attributes Then
            tVals = myAttrVals
        Else
            tVals = SplitValue(inSep)
        End If
        Dim tRet(tVals.Length) As String
        tRet(0) = myTagText
        Array.Copy(tVals, 0, tRet, 1, tVals.Length)
        Return tRet
    End Function

    ''' <summary>
    ''' As AttributesString, converted to numbers; element 0 is 0.
    ''' </summary>
    Public Function AttributesDouble(ByVal inSep As String) As Double()
        Dim tStr() As String = AttributesString(inSep)
        Dim tRet(tStr.GetUpperBound(0)) As Double
        For i As Integer = 1 To tStr.GetUpperBound(0)
            tRet(i) = StrToDouble(tStr(i))
        Next
        Return tRet
    End Function

    ''' <summary>
    ''' Element 0 is the TagText; for n attributes, elements 1 to n are the names and n+1 to 2n the
    ''' values in the same order (one attribute gives name at 1 and value at 2). On a value pair the
    ''' pairs are the parts of the value split at inSep, each "name=value". The Find...FromPairList
    ''' functions read this list.
    ''' </summary>
    Public Function AttributesPairString(ByVal inSep As String) As String()
        Dim tNames() As String = myAttrNames
        Dim tVals() As String = myAttrVals
        If myLineType <> XMLLineTypes.Attributes Then
            Dim tParts() As String = SplitValue(inSep)
            ReDim tNames(tParts.Length - 1), tVals(tParts.Length - 1)
            For i As Integer = 0 To tParts.Length - 1
                Dim tEq As Integer = tParts(i).IndexOf("="c)
                If tEq < 0 Then
                    tNames(i) = tParts(i).Trim
                    tVals(i) = ""
                Else
                    tNames(i) = tParts(i).Substring(0, tEq).Trim
                    tVals(i) = tParts(i).Substring(tEq + 1)
                End If
            Next
        End If
        Dim n As Integer = tNames.Length
        Dim tRet(2 * n) As String
        tRet(0) = myTagText
        Array.Copy(tNames, 0, tRet, 1, n)
        Array.Copy(tVals, 0, tRet, n + 1, n)
        Return tRet
    End Function

    ''' <summary>
    ''' Looks inName up (ignoring case) in a list made by AttributesPairString; inDefault when it is
    ''' not there.
    ''' </summary>
    Public Shared Function FindStrAttrFromPairList(ByVal inList() As String, ByVal inName As String, ByVal inDefault As String) As String
        If inList Is Nothing Then Return inDefault
        Dim n As Integer = inList.GetUpperBound(0) \ 2
        For i As Integer = 1 To n
            If inList(i) = inName Then Return inList(i + n)
        Next
        Return inDefault
    End Function

    Public Shared Function FindDblAttrFromPairList(ByVal inList() As String, ByVal inName As String, ByVal inDefault As Double) As Double
        Dim tStr As String = FindStrAttrFromPairList(inList, inName, "")
        If tStr.Trim = "" Then Return inDefault
        Return StrToDouble(tStr)
    End Function

    Public Shared Function FindIntAttrFromPairList(ByVal inList() As String, ByVal inName As String, ByVal inDefault As Integer) As Integer
        Dim tStr As String = FindStrAttrFromPairList(inList, inName, "")
        If tStr.Trim = "" Then Return inDefault
        Return CInt(StrToDouble(tStr))
    End Function

    Public Shared Function FindBoolAttrFromPairList(ByVal inList() As String, ByVal inName As String, ByVal inDefault As Boolean) As Boolean
        Dim tStr As String = FindStrAttrFromPairList(inList, inName, "")
        If tStr.Trim = "" Then Return inDefault
        Return CBool(tStr.Trim)
    End Function

    Private Sub ParseLine(ByVal inLine As String)
        myLineType = XMLLineTypes.None
        myTagText = ""
        myValue = ""
        myAttrNames = New String() {}
        myAttrVals = New String() {}
        Dim s As String = inLine.Trim
        If s.Length < 3 OrElse s(0) <> "<"c OrElse s(s.Length - 1) <> ">"c Then Return
        If s(1) = "?"c OrElse s(1) = "!"c Then Return
        If s(1) = "/"c Then
            myLineType = XMLLineTypes.NodeEnd
            myTagText = "/" & Unescape(s.Substring(2, s.Length - 3).Trim)
        ElseIf s.EndsWith("/>") Then
            myLineType = XMLLineTypes.Attributes
            Dim tBody As String = s.Substring(1, s.Length - 3)
            Dim tSpace As Integer = tBody.IndexOfAny(New Char() {" "c, vbTab(0)})
            If tSpace < 0 Then
                myTagText = Unescape(tBody)
            Else
                myTagText = Unescape(tBody.Substring(0, tSpace))
                myValue = tBody.Substring(tSpace).Trim
                ParseAttributes(myValue)
            End If
        Else
            Dim tOpen As Integer = s.IndexOf(">"c)
            myTagText = Unescape(s.Substring(1, tOpen - 1))
            If tOpen = s.Length - 1 Then
                myLineType = XMLLineTypes.NodeStart
            Else
                myLineType = XMLLineTypes.ValPair
                Dim tClose As Integer = s.LastIndexOf("</")
                If tClose < tOpen Then tClose = s.Length
                myValue = s.Substring(tOpen + 1, tClose - tOpen - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes name="value" pairs apart.
    ''' </summary>
    Private Sub ParseAttributes(ByVal inText As String)
        Dim tNames(-1) As String
        Dim tVals(-1) As String
        Dim tN As Integer = 0
        Dim i As Integer = 0
        Do
            Dim tEq As Integer = inText.IndexOf("=""", i)
            If tEq < 0 Then Exit Do
            Dim tEnd As Integer = inText.IndexOf(""""c, tEq + 2)
            If tEnd < 0 Then Exit Do
            ReDim Preserve tNames(tN)
            ReDim Preserve tVals(tN)
            tNames(tN) = Unescape(inText.Substring(i, tEq - i).Trim)
            tVals(tN) = Unescape(inText.Substring(tEq + 2, tEnd - tEq - 2))
            tN += 1
            i = tEnd + 1
        Loop
        myAttrNames = tNames
        myAttrVals = tVals
    End Sub

    Private Function SplitValue(ByVal inSep As String) As String()
        Dim tStr As String = ValString()
        If tStr = "" Then Return New String() {}
        Return tStr.Split(New String() {inSep}, StringSplitOptions.None)
    End Function
#End Region

#Region "Writing"
    ''' <summary>
    ''' Writes the XML declaration and, when inText is given, a comment line holding it.
    ''' </summary>
    Public Sub WriteHeaderLine(Optional ByVal inText As String = "")
        myWriter.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        If inText <> "" Then myWriter.WriteLine("<!--" & inText.Replace("--", "- -") & "-->")
    End Sub

    Public Sub WriteNodeStart(ByVal inTag As String, ByVal inTabs As Integer)
        WriteTabbedLine(inTabs, "<" & EscapeName(inTag) & ">")
    End Sub

    Public Sub WriteNodeEnd(ByVal inTag As String, ByVal inTabs As Integer)
        WriteTabbedLine(inTabs, "</" & EscapeName(inTag) & ">")
    End Sub

    Public Sub WriteValueLine(ByVal inTag As String, ByVal inValue As String, ByVal inTabs As Integer)
        Dim tName As String = EscapeName(inTag)
        WriteTabbedLine(inTabs, "<" & tName & ">" & Escape(inValue) & "</" & tName & ">")
    End Sub

    Public Sub WriteValueLine(ByVal inTag As String, ByVal inValue As Double, ByVal inTabs As Integer)
        WriteValueLine(inTag, inValue.ToString("R"), inTabs)
    End Sub

    Public Sub WriteValueLine(ByVal inTag As String, ByVal inValue As Integer, ByVal inTabs As Integer)
        WriteValueLine(inTag, inValue.ToString, inTabs)
    End Sub

    Public Sub WriteValueLine(ByVal inTag As String, ByVal inValue As Boolean, ByVal inTabs As Integer)
        WriteValueLine(inTag, inValue.ToString, inTabs)
    End Sub

    ''' <summary>
    ''' inVals are name, value, name, value... A single argument is attribute text as ValString
    ''' gives it for an attribute line, and is written as it is.
    ''' </summary>
    Public Sub WriteAttributeLine(ByVal inTag As String, ByVal inTabs As Integer, ByVal ParamArray inVals() As String)
        Dim tLine As New System.Text.StringBuilder("<" & EscapeName(inTag))
        If inVals.Length = 1 Then
            If inVals(0) <> "" Then tLine.Append(" ").Append(inVals(0))
        Else
            For i As Integer = 0 To inVals.Length - 1 Step 2
                tLine.Append(" ").Append(EscapeName(inVals(i))).Append("=""")
                If i + 1 < inVals.Length Then tLine.Append(Escape(inVals(i + 1)))
                tLine.Append("""")
            Next
        End If
        tLine.Append("/>")
        WriteTabbedLine(inTabs, tLine.ToString)
    End Sub

    ''' <summary>
    ''' Names and values from two parallel arrays that are 1-based (slot 0 unused).
    ''' </summary>
    Public Sub WriteAttributeLine(ByVal inTag As String, ByVal inTabs As Integer, ByVal inNames() As String, ByVal inVals() As Double)
        Dim n As Integer = inNames.GetUpperBound(0)
        Dim tPairs(2 * n - 1) As String
        For i As Integer = 1 To n
            tPairs(2 * i - 2) = inNames(i)
            tPairs(2 * i - 1) = inVals(i).ToString("R")
        Next
        WriteAttributeLine(inTag, inTabs, tPairs)
    End Sub

    Private Sub WriteTabbedLine(ByVal inTabs As Integer, ByVal inText As String)
        myWriter.Write(New String(vbTab(0), Math.Max(0, inTabs)))
        myWriter.WriteLine(inText)
    End Sub
#End Region

#Region "Text"
    Private Shared Function Escape(ByVal inText As String) As String
        If inText Is Nothing Then Return ""
        Return inText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;") _
                     .Replace(vbCr, "&#13;").Replace(vbLf, "&#10;")
    End Function

    Private Shared Function EscapeName(ByVal inName As String) As String
        Return Escape(inName).Replace(" ", "&#32;").Replace(vbTab, "&#9;")
    End Function

    Private Shared Function Unescape(ByVal inText As String) As String
        If inText.IndexOf("&"c) < 0 Then Return inText
        Dim tOut As New System.Text.StringBuilder
        Dim i As Integer = 0
        Do While i < inText.Length
            Dim tAmp As Integer = inText.IndexOf("&"c, i)
            Dim tSemi As Integer = -1
            If tAmp >= 0 Then tSemi = inText.IndexOf(";"c, tAmp)
            If tAmp < 0 OrElse tSemi < 0 Then
                tOut.Append(inText, i, inText.Length - i)
                Exit Do
            End If
            tOut.Append(inText, i, tAmp - i)
            Dim tName As String = inText.Substring(tAmp + 1, tSemi - tAmp - 1)
            Dim tChar As String = Nothing
            Select Case tName
                Case "amp" : tChar = "&"
                Case "lt" : tChar = "<"
                Case "gt" : tChar = ">"
                Case "quot" : tChar = """"
                Case "apos" : tChar = "'"
                Case Else
                    Dim tCode As Integer
                    If tName.StartsWith("#x") AndAlso Integer.TryParse(tName.Substring(2), Globalization.NumberStyles.HexNumber, Nothing, tCode) Then
                        tChar = ChrW(tCode)
                    ElseIf tName.StartsWith("#") AndAlso Integer.TryParse(tName.Substring(1), tCode) Then
                        tChar = ChrW(tCode)
                    End If
            End Select
            If tChar Is Nothing Then
                tOut.Append("&")
                i = tAmp + 1
            Else
                tOut.Append(tChar)
                i = tSemi + 1
            End If
        Loop
        Return tOut.ToString
    End Function

    ''' <summary>
    ''' Numbers are written in the current culture (as cApp.DblToStr does); a "." or "," decimal
    ''' separator is taken for the current culture's one. Empty text is 0.
    ''' </summary>
    Private Shared Function StrToDouble(ByVal inText As String) As Double
        Dim tStr As String = inText.Trim
        If tStr = "" Then Return 0
        Dim tSep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If tSep = "." Then
            tStr = tStr.Replace(",", ".")
        Else
            tStr = tStr.Replace(".", tSep)
        End If
        Return Double.Parse(tStr, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture)
    End Function
#End Region

End Class
