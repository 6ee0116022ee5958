Option Compare Text

''' <summary>
''' The collection is 1-based. Slot 0 of Items is never read or written, so Count() is the upper
''' bound, not the array length. A default instance has Items = Nothing and Count() = 0. Dim members
''' of a structure are Public.
''' </summary>
Public Structure sDetailedRibs

    Dim Items As sDetailedRib()
    Dim XMLTag As String

#Region "Constructor"
    Public Sub New(ByVal inCount As Integer)
        ' Gives inCount usable slots, 1 to inCount, plus the unused slot 0.
        ReDim Items(inCount)
    End Sub

#End Region  'Constructor

#Region "Methods"

    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    Default Public Property Item(ByVal Index As Integer) As sDetailedRib
        'Returns text item indicated by Index
        '*************************************
        Get
            ' An index of 0 or above Count() returns Nothing on get and is ignored on set; neither
            ' case throws.
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As sDetailedRib)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grows the array by one, copying it on every call, and returns the new item's index, e.g. 1
    ''' on an empty collection.
    ''' </summary>
    Public Function Add(ByVal inVal As sDetailedRib) As Integer
        Dim mCount As Integer = Count() + 1
        ReDim Preserve Items(mCount)
        Items(mCount) = inVal
        Add = mCount
    End Function
    Public Function Add(ByVal inVal As sDetailedRibs) As Integer
        Dim I As Integer
        Dim oldCount As Integer
        Dim newCount As Integer = inVal.Count()

        oldCount = Count()
        ' Appends inVal's items after the existing ones: with 3 held and 2 added, they land at 4
        ' and 5, and 5 is returned.
        ReDim Preserve Items(oldCount + newCount)
        For I = 1 To newCount
            Items(oldCount + I) = inVal(I)
        Next I

        Add = oldCount + newCount
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim I As Integer

        ' Option Compare Text makes this test and the Select Case tag tests below
        ' case-insensitive. The default is stored, so it also sets the closing tag that
        ' ReadFromXML stops on.
        If XMLTag = "" Then XMLTag = "DetailedRibs"

        With inFile
            'write the start of the xml section
            'write the link items
            .WriteNodeStart(XMLTag, inTabs)
            For I = 1 To Count()
                Items(I).WriteToXML(inFile, inTabs + 1)
            Next I
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim mReadResult As Integer = 0
        Dim mRestNoOfVals As Integer

        'function to create a new setup based on the value stored in the streem 
        'exit when the End tag is passed

        mRestNoOfVals = 10
        ' Any items already held are discarded. The array then grows in steps of 10, so the 11th
        ' rib resizes it to 20 slots.
        ReDim Items(mRestNoOfVals)

        Do While Not inFile.EOF()
            inFile.ReadNextLine()

            Select Case inFile.TagText
                Case "DetailTrapezoid" 'add new rib
                    'read file line until the end of line is reached
                    mReadResult += 1
                    If mReadResult > mRestNoOfVals Then
                        mRestNoOfVals += 10
                        ReDim Preserve Items(mRestNoOfVals)
                    End If
                    Items(mReadResult).ReadFromXML(inFile, inFile.TagTextEnd)

                Case inEndTag, "/" & XMLTag
                    'always EXIT on the end tag
                    ReDim Preserve Items(mReadResult)
                    Exit Do

            End Select
        Loop

    End Function


#End Region  'Methods

End Structure
