' Holds structures for reinforced-concrete design data read from an XML file: beam lists, column
' design points, point rebars and cross-section rebar layouts. Each collection keeps a 1-based
' array with slot 0 unused, so Count is the upper bound and loops run 1 To Count. The ReadFromXML
' methods share one pattern: read lines from a cXMLFile, branch on the tag text, hand each nested
' element to the item's own ReadFromXML with that element's closing tag, and stop at the caller's
' end tag. GenerateContBeams turns the beam list into continuous beams grouped by story. Option
' Compare Text makes the tag matches and the layout comparisons case-insensitive.
Option Compare Text

Imports ZENLELIX.MathPrecision
Imports ZENLELIX.GlobalModule


''' <summary>
''' Growable 1-based list of beams; Items(0) is never filled by Add or ReadFromXML.
''' </summary>
Public Structure sEDBeamsRC
    Public Items() As sEDBeamRC
    Public Function Count() As Integer
        ' An array holding only Items(0) also gives 0, the same as Nothing, so an empty list may
        ' still hold one unused slot.
        If Items IsNot Nothing Then Return Items.GetUpperBound(0)
        Return 0
    End Function
    Default Public Property Item(ByVal Index As Integer) As sEDBeamRC
        Get
            ' Index 0 passes this check although it holds no beam; an out-of-range index returns
            ' the default structure instead of throwing.
            If Index >= 0 AndAlso Index <= Me.Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As sEDBeamRC)
            ' Out-of-range writes are silently dropped and the setter never grows the array, so
            ' appending must go through Add.
            If Index >= 0 AndAlso Index <= Me.Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Sub Add(ByVal inObj As sEDBeamRC)
        Dim n As Integer

        ' Example: with Items(0..3), Count is 3, so the array grows to 0..4 and the beam lands at
        ' 4; when Items is Nothing, Count is 0 and ReDim creates 0..1.
        n = Me.Count() + 1
        ReDim Preserve Items(n)
        Items(n) = inObj
    End Sub
    Public Sub Add(ByVal inObjs As sEDBeamsRC)
        Dim i As Integer
        Dim n2 As Integer
        Dim n As Integer

        n = inObjs.Count()
        n2 = Me.Count()
        ReDim Preserve Items(n2 + n)
        ' Source slots 1..n go to n2+1..n2+n; the source's slot 0 is skipped, which keeps the
        ' 1-based layout.
        For i = 1 To n
            Items(n2 + i) = inObjs(i)
        Next
    End Sub
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Starts with 10 slots and adds 10 past the current index whenever it runs out, then trims
        ' to exactly i at the end tag so Count matches the beams read.
        Dim n As Integer = 10
        Dim i As Integer
        Dim tagStr As String
        ReDim Items(n)
        i = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            tagStr = inFile.TagText
            Select Case tagStr
                Case "EDBeamRC"
                    i += 1
                    If i > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(i + 10)
                    End If
                    ' The item reads its own child lines up to its closing tag, so this loop
                    ' resumes after that beam's element.
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ' Lines with any other tag are ignored.
                    ReDim Preserve Items(i)
                    Exit Do
            End Select
        Loop
    End Function
    ''' <summary>
    ''' Joins the beams of each story that meet end to end in line into continuous beams, as
    ''' sSDRCBeams.GetContinuousBeams does, and gives each its story. Stories come in the order
    ''' their first beam appears; the continuous beams are numbered over all stories.
    ''' </summary>
    Public Function GenerateContBeams() As sSDRCContBeams
        Dim outBeams As New sSDRCContBeams(0)
        Dim n As Integer = Me.Count()
        ' isDone(j) marks beams already placed in a story group; indexes 1..n match Items.
        Dim isDone(n) As Boolean
        Dim i As Integer, j As Integer, k As Integer
        For i = 1 To n
            If Not isDone(i) Then
                Dim tStory As Integer = Items(i).StoryID
                Dim tBeams As New sSDRCBeams(0)
                Dim tCount As Integer = 0
                ' Starting at i is enough, because every earlier beam was marked when its own
                ' story's group was built. Example: stories 2,1,2 give a first group of beams 1
                ' and 3 for story 2, then beam 2 alone for story 1.
                For j = i To n
                    If Not isDone(j) AndAlso Items(j).StoryID = tStory Then
                        isDone(j) = True
                        tCount += 1
                        ' tBeams keeps the same 1-based layout, with slot 0 empty.
                        ReDim Preserve tBeams.Items(tCount)
                        tBeams.Items(tCount) = Items(j).ToSDRCBeam()
                    End If
                Next j
                Dim tConts As sSDRCContBeams = tBeams.GetContinuousBeams()
                For k = 1 To tConts.Count()
                    tConts.Items(k).StoryID = tStory
                Next k
                outBeams.Add(tConts)
            End If
        Next i
        ' Names are overwritten after all stories are merged, so numbering runs 1..n over the
        ' whole result rather than restarting for each story; the total n goes to FormatSeqNumber
        ' with each k.
        n = outBeams.Count()
        For k = 1 To n
            outBeams.Items(k).IDName = cApp.FormatSeqNumber("", k, n)
            outBeams.Items(k).Caption = cApp.FormatSeqNumber("CB-", k, n)
        Next k
        Return outBeams
    End Function
End Structure
''' <summary>
''' One bar of a cross section: its designation, position, diameter and area.
''' </summary>
Public Structure sEDPointRebar
    Public Desig As String
    Public Location As sPoint2D
    Public Dia As Double
    Public Area As Double
    Public Sub New(ByVal inDesig As String, ByVal inX As Double, ByVal inY As Double)
        Desig = inDesig
        Location = New sPoint2D(inX, inY)
    End Sub
End Structure
''' <summary>
''' A row of bars of one designation along a line of a cross section (only the type is used).
''' </summary>
Public Structure sEDLineRebar
    Public Desig As String
End Structure
Public Structure sEDPointRebars
    Public Rebars() As sEDPointRebar
    Public Tag As String
    Public Function Count() As Integer
        ' Count also allocates an empty Rebars(0) when the array is Nothing, so Move, GetPoints
        ' and the indexer can run on a fresh structure after any Count call.
        If Rebars IsNot Nothing Then Return Rebars.GetUpperBound(0)
        Dim n As Integer = 0
        ReDim Rebars(n)
        Return 0
    End Function
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        Dim i As Integer
        Dim n As Integer
        n = Me.Count()
        For i = 1 To n
            Me.Rebars(i).Location.Move(inDx, inDy)
        Next
    End Sub
    Public Function GetPoints() As sPoints2D
        Dim i As Integer
        Dim n As Integer
        Dim p As sPoints2D
        n = Me.Count()
        p = New sPoints2D(n)
        For i = 1 To n
            p.Points(i) = Rebars(i).Location
            ' Every returned point gets Dia 1.0 regardless of the bar's own Dia.
            p.Points(i).Dia = 1.0#
        Next
        GetPoints = p
    End Function
    Default Public Property Item(ByVal Index As Integer) As sEDPointRebar
        Get
            ' Unlike sEDBeamsRC, there is no range check here; an index past the upper bound
            ' raises IndexOutOfRangeException.
            Return Rebars(Index)
        End Get
        Set(ByVal value As sEDPointRebar)
            Rebars(Index) = value
        End Set
    End Property
End Structure
Public Structure sEDRCColDesignPoint
    Public Location As sGMPoint
    Public Dist As Double
    Public AstLong As Double
    Public AstTrans2 As Double
    Public AstTrans3 As Double
    Public Tag As String
    ''' <summary>
    ''' Unlisted tags, including IDName, are skipped; Location and Tag are never set from the file.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tagStr As String
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            tagStr = inFile.TagText
            Select Case tagStr
                Case "" 'do nothing.
                Case "IDName"
                Case "Dist"
                    Dist = inFile.ValDouble
                Case "AstLong"
                    AstLong = inFile.ValDouble
                ' The minor shear area goes to AstTrans3 and the major one to AstTrans2.
                Case "AstVuMinor"
                    AstTrans3 = inFile.ValDouble
                Case "AstVuMajor"
                    AstTrans2 = inFile.ValDouble
                Case inEndTag
                    Exit Do
            End Select
        Loop
    End Function
End Structure
Public Structure sEDRCColDesignPoints
    Public Items() As sEDRCColDesignPoint
    Public Function Count() As Integer
        If Items IsNot Nothing Then Return Items.GetUpperBound(0)
        Return 0
    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim n As Integer = 10
        Dim i As Integer
        Dim tagStr As String
        ReDim Items(n)
        i = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            tagStr = inFile.TagText
            Select Case tagStr
                ' Same grow-by-10-then-trim pattern as sEDBeamsRC.ReadFromXML, keyed on the
                ' element tag sEDRCColDesignPoint.
                Case "sEDRCColDesignPoint"
                    i += 1
                    If i > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(i + 10)
                    End If
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ReDim Preserve Items(i)
                    Exit Do
            End Select
        Loop
    End Function
End Structure

Public Structure sEDXSRebarLayout
    Implements IComparable 'because dup. names are nat allowed.
    Public RebarSetName As String
    Public LongBars As String
    Public TransBarsMid As String
    Public TransBarsEnd As String
    Public TiesType As String
    Public BarPattern As String 'rectangular or general
    Public YBarList As String
    Public XBarList As String
    Public CornerBars As String
    Public PointBars As sEDPointRebars 'not yet considered.
    Public LineBars() As sEDLineRebar 'not yet coonsidered.
    Public TotalBars As String 'Not inputable, used for rpts.
    ''' <summary>
    ''' Only the listed tags are read; LongBars, TransBarsMid, TransBarsEnd, PointBars and LineBars
    ''' are not set here.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tagStr As String
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            tagStr = inFile.TagText
            Select Case tagStr
                Case "" 'nothing.
                Case "RebarSetName"
                    RebarSetName = inFile.ValString
                ' File tag names differ from field names: Pattern fills BarPattern, Lateral fills
                ' TiesType, and BarsAlongX and BarsAlongY fill XBarList and YBarList.
                Case "Pattern"
                    BarPattern = inFile.ValString
                Case "Lateral"
                    TiesType = inFile.ValString
                Case "BarsAlongX"
                    XBarList = inFile.ValString
                Case "BarsAlongY"
                    YBarList = inFile.ValString
                ' Both spellings of the corner tag are accepted.
                Case "BarsAtCorners", "BarsAtCornesr"
                    CornerBars = inFile.ValString
                Case "TotalBars" '(not inputable)
                    TotalBars = inFile.ValString
                Case inEndTag
                    Exit Do
            End Select
        Loop
    End Function
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim reply As ObjectCompareResults = ObjectCompareResults.None
        Dim Tol As Double
        Try
            With CType(obj, sEDXSRebarLayout)
                Tol = cApp.Tol.PointMerge

                ' Five string fields must be equal, compared without case under Option Compare
                ' Text. RebarSetName is not compared, so two differently named sets with the same
                ' bars still match. And evaluates every comparison.
                If Me.BarPattern = .BarPattern And _
                    Me.TotalBars = .TotalBars And _
                    Me.XBarList = .XBarList And _
                    Me.YBarList = .YBarList And _
                    Me.CornerBars = .CornerBars Then
                    ' reply is an ObjectCompareResults value returned as Integer, not a sort
                    ' order; only None or PartailMatch can come out.
                    reply = ObjectCompareResults.PartailMatch

                End If
            End With
        Catch ex As System.Exception
            'does nothing. System is too slow in rreporting errors.
        End Try
        ' An obj of another type makes CType throw, and the empty catch leaves reply at None.
        Return reply
    End Function
End Structure
