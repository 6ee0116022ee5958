' Reads the model's wall pier names from the XML file into a 1-based array whose slot 0 stays
' empty, so sections can look a pier up by index.
Option Compare Text

''' <summary>
''' A wall pier of the model, known by its name. Wall sections point to it by its index (PierID).
''' </summary>
Public Structure sEDWallPier
    Public IDName As String
End Structure

''' <summary>
''' Count is the upper bound, and out-of-range reads return an empty pier.
''' </summary>
Public Structure sEDWallPiers
    Public Items() As sEDWallPier

    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sEDWallPier
        Get
            If (Index >= 0) And (Index <= Count()) Then Return Items(Index)
        End Get
        Set(ByVal value As sEDWallPier)
            If (Index >= 0) And (Index <= Count()) Then Items(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with 10 slots and grows to 10 past the needed index; the end tag trims the array to
    ''' the count read. True is returned only when the end tag is met, and running out of file
    ''' leaves False.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim AllocRecs As Integer = 10
        ReDim Items(AllocRecs)
        AllocRecs = 0

        While inFile.EOF() = False

            inFile.ReadNextLine()

            Select Case inFile.TagText

            Case "EDWallPier"
                AllocRecs += 1
                If AllocRecs > Items.GetUpperBound(0) Then ReDim Preserve Items(AllocRecs + 10)
                Dim attr() As String = inFile.AttributesString(",")
                ' The name is the second attribute; a pier with fewer attributes keeps a Nothing
                ' name but still takes its index.
                If attr.GetUpperBound(0) > 0 Then Items(AllocRecs).IDName = attr(1)

            Case inEndTag
                ReDim Preserve Items(AllocRecs)
                ReadFromXML = True
                Exit While

            End Select

        End While

    End Function

End Structure
