' Holds a growable, 1-based list of detail region slabs and saves or loads it as an XML node
' through cXMLFile. Slot 0 of the array is never filled, so the array's upper bound doubles as the
' item count, which the indexer, both Add overloads and the loops rely on. Under Option Compare
' Text, the tag comparisons in ReadFromXML ignore case.
Option Compare Text

Public Structure sDetailRegions
    Dim Items() As sDetailRegionSlab
    Dim XMLTag As String
    Public Sub New(ByVal inCount As Integer)
        ' Allocates slots 0 to inCount, so Count afterwards returns inCount.
        Items = New sDetailRegionSlab(inCount) {}
    End Sub 'New
    Public Function Count() As Integer
        ' An array that was never created counts as 0, so Add can start from an empty structure.
        If Not Items Is Nothing Then
            Return Items.GetUpperBound(0)
        End If
        Return 0
    End Function 'Count
    Default Public Property Item(ByVal Index As Integer) As sDetailRegionSlab
        Get
            ' Out-of-range indexes, including 0, return an empty slab, and the setter ignores
            ' them.
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal Value As sDetailRegionSlab)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property
    Public Function Add(ByVal inVal As sDetailRegionSlab) As Integer
        Dim c As Integer
        c = Count() + 1
        ReDim Preserve Items(c)
        Items(c) = inVal
        Return c
    End Function 'Add
    ''' <summary>
    ''' Appends the other list's items after the current ones and returns the new count, for example
    ''' 3 plus 2 gives 5.
    ''' </summary>
    Public Function Add(ByVal inVal As sDetailRegions) As Integer
        Dim i, n, base As Integer
        n = inVal.Count
        base = Count()
        ReDim Preserve Items((base + n))
        For i = 1 To n
            Items(base + i) = inVal.Item(i)
        Next i
        Return base + n
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim n, i As Integer

        ' Defaults the tag, which ReadFromXML also uses to recognise the closing node.
        If XMLTag = "" Then XMLTag = "DetailRegions"

        n = Count()
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Count", n, inTabs + 1)
            For i = 1 To n
                Items(i).WriteToXML(inFile, inTabs + 1)
            Next i
            .WriteNodeEnd(XMLTag, inTabs)
        End With 'inFile
    End Function 'WriteToXML
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String, ByVal inRegionXMLTag As String) As Boolean
        Dim n As Integer = 100
        Dim i As Integer = 0
        Dim tag As String

        ' Room for 100 regions, grown by 10 when full; the array is trimmed to the
        ' regions read when reading stops.
        ReDim Items(n)

        With inFile
            Do While Not .EOF
                .ReadNextLine()
                'Get the node
                tag = .TagText
                'check if we can read it
                If tag = inRegionXMLTag Then
                    i = i + 1
                    ' For example, the 101st region raises the capacity from 100 to 110.
                    If i > n Then
                        n = n + 10

                        ReDim Preserve Items(n)
                    End If
                    ' The slab reads its own lines, given the end text of the tag just found.
                    Items(i).ReadFromXML(inFile, .TagTextEnd)
                    'check if we have to end
                ElseIf tag = inEndTag OrElse tag = "/" & XMLTag Then
                    ' Trims the spare slots so the upper bound again equals the number of regions
                    ' read.
                    ReDim Preserve Items(i)
                    Exit Do
                End If
            Loop
            ' Also trims when the file ends before any end tag is seen.
            ReDim Preserve Items(i)

        End With 'inFile
    End Function 'ReadFromXML
End Structure 'sDetailRegions
