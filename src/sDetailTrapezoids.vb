' Holds a growable list of sDetailTrapezoid records, indexed from 1 with slot 0 unused, and writes
' them to or reads them from a cXMLFile as one node with a child per item. Option Compare Text
' makes the tag matches in ReadFromXML case-insensitive. ReadFromXML replaces any existing items.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Public Structure sDetailTrapezoids
    Public Items() As sDetailTrapezoid
    Public XMLTag As String
    '----------------------------------------------------
    'used for the collection object

    Public Function Count() As Integer
        ' Because slot 0 is unused, the upper bound equals the item count; when Items is Nothing,
        ' Count keeps its default of 0.
        If Items Is Nothing = False Then Count = Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sDetailTrapezoid
        Get
            ' Indexes outside 1 to Count return an empty structure, and the setter ignores them.
            If Index > 0 And Index <= Count() Then
                Item = Items(Index)
            End If
        End Get
        Set(ByVal value As sDetailTrapezoid)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property

    Public Function Add(ByVal inVal As sDetailTrapezoid) As Integer
        Dim lCount As Integer = Me.Count + 1
        ' Grows by one: with 3 items the array is resized to bound 4, the item goes in slot 4, and
        ' 4 is returned.
        ReDim Preserve Items(lCount)
        Items(lCount) = inVal
        Add = lCount
    End Function
    Public Function Add(ByVal inVal As sDetailTrapezoids) As Integer
        Dim lNewCount As Integer = inVal.Count
        Dim lCount As Integer = Me.Count
        Dim i As Integer
        ' With 3 items plus 2 new ones the bound becomes 5, and the new items fill slots 4 and 5.
        ReDim Preserve Items(lCount + lNewCount)
        For i = 1 To lNewCount
            Items(lCount + i) = inVal.Item(i)
        Next
        Return lCount + lNewCount
    End Function
    '----------------------------------------------------
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        ' This default tag is also the closing tag that ReadFromXML looks for.
        If XMLTag = "" Then XMLTag = "DetailTrapezoids"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            For i As Integer = 1 To Count()
                Items(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    '----------------------------------------------------
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        'called when leader tag xmlDetailTrapezoids is encountered
        Dim i As Integer
        ' The array grows in steps of 10 and is trimmed to the number read once reading stops.
        Dim lCount As Integer = 10
        i = 0
        ReDim Items(lCount)
        Do While inFile.EOF() = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DetailTrapezoid"
                    i = i + 1
                    If i > lCount Then
                        lCount = lCount + 10
                        ReDim Preserve Items(lCount)
                    End If
                    ' Each child reads lines up to its own end tag, so the loop resumes after that
                    ' child.
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag, "/" & XMLTag
                    ReDim Preserve Items(i)
                    Exit Do
            End Select
        Loop
        ' This trim also applies when the end of the file is reached before any end tag.
        ReDim Preserve Items(i)
    End Function

End Structure
