Option Compare Text

Public Structure sSDTendonBOQList

    Public Items() As sSDTendonBOQItem
Public XMLTag As String

Sub New(ByVal inCount As Integer)
ReDim Items(inCount)
End Sub

''' <summary>
''' Items are 1-based and slot 0 is unused, so the upper bound is the count; no array gives
''' 0.
''' </summary>
Public Function Count() As Integer
If Not Items Is Nothing Then
Count = Items.GetUpperBound(0)
Else
Count = 0
End If
End Function

Default Public Property Item(ByVal Index As Integer) As sSDTendonBOQItem
Get
If Index > 0 And Index <= Count() Then
	Item = Items(Index)
Else
	' Out-of-range reads give an empty item instead of failing.
	Dim T As sSDTendonBOQItem
	Item = T
End If
End Get
Set(ByVal Value As sSDTendonBOQItem)
If Index > 0 And Index <= Count() Then
	Items(Index) = Value
End If
End Set
End Property

Public Sub Add(ByVal inItem As sSDTendonBOQItem, ByVal inCheckDuplicate As Boolean)
        'If we are "creating" the BOQ then we dont want to check for duplicates anymore
        'as we have all our summary stuff there!
        If inCheckDuplicate = False Then
            Add(inItem)
            Exit Sub
        End If

Dim N As Integer = Count()
Dim I As Integer

        ' A zero count is taken as one item.
        If inItem.Number = 0 Then inItem.Number = 1

'Now we must check for duplicate types
Dim DupAdded As Boolean = False
' Every matching entry takes the count, as the loop does not stop at the first match.
For I = 1 To N
If Items(I).CompareIsSameType(inItem) Then
	'It is the same so add the number of the item passed into the list
                Items(I).Number += inItem.Number
	DupAdded = True
End If
Next
If DupAdded = False Then
'need to add the item to the list
ReDim Preserve Me.Items(N + 1)
Me.Items(N + 1) = inItem
End If
End Sub

Public Sub Add(ByVal inLin As sSDTendonBOQItem)
Dim N As Integer = Count()
ReDim Preserve Me.Items(N + 1)
Me.Items(N + 1) = inLin
End Sub

Public Sub Add(ByVal inLins As sSDTendonBOQList)
Dim N As Integer = Count()
Dim M As Integer = inLins.Count()

ReDim Preserve Me.Items(N + M)


Dim I As Integer
For I = 1 To M
Me.Items(N + I) = inLins(I)
Next
End Sub

Public Sub AddForSectionSummary(ByVal inItem As sSDTendonBOQItem)
Dim N As Integer = Count()
Dim I As Integer

        If inItem.Number = 0 Then inItem.Number = 1

'Now we must check for duplicate types
Dim DupAdded As Boolean = False
For I = 1 To N
If Items(I).SectID = inItem.SectID Then
	'It is the same so add the length of the item passed into the list
                Items(I).Length += (inItem.Length * inItem.Number)
	DupAdded = True
End If
Next
If DupAdded = False Then
'need to add the item to the list
ReDim Preserve Me.Items(N + 1)
Me.Items(N + 1) = inItem
' Length becomes the total for the entry, e.g. 3 off at 12.5 gives 37.5, so Number
' is set to 1 to avoid counting it twice.
Me.Items(N + 1).Length = Me.Items(N + 1).Length * Me.Items(N + 1).Number
Me.Items(N + 1).Number = 1
End If
End Sub

Public Sub AssignIDName(ByVal inPreFix As String, ByVal inAddXS As Boolean, ByVal inAddLength As Boolean)
Dim I As Integer
Dim IDName As String
Dim LenStr As Integer
Dim N As Integer = Count()
For I = 1 To N
IDName = inPreFix & Format$(I, "0#")
If inAddXS = True Then
	IDName = IDName & "-" & Items(I).SectID
End If
If inAddLength = True Then
	' Length is taken as metres and written as a whole number, e.g. 12.345 gives
	' 12345, "T03-12345".
	LenStr = Items(I).Length * 1000
	IDName = IDName & "-" & LenStr
End If
Items(I).IDName = IDName
Next
End Sub


Public Function GetSectionLengthSummary() As sSDTendonBOQList
' Items starts as Nothing, so Count is 0 and the first add creates the array.
Dim SumList As sSDTendonBOQList

Dim I As Integer
Dim N As Integer = Count()
For I = 1 To N
SumList.AddForSectionSummary(Items(I))
Next

GetSectionLengthSummary = SumList
End Function

Public Function GetAnchorCount(ByVal inType As DetTendonEndTypes) As Integer
        Dim N As Integer = Count()
        Dim Ans As Integer = 0


Dim I As Integer
        Dim tTendon As sSDTendonBOQItem
For I = 1 To N
tTendon = Items(I)
' Each list entry adds at most 2, one per end; Number is not applied.
If (tTendon.End1 = inType) Then
                Ans = Ans + 1
End If
If (tTendon.End2 = inType) Then
                Ans = Ans + 1
End If
Next

        GetAnchorCount = Ans
End Function

End Structure
