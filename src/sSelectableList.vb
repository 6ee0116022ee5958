' Keeps a 1-based list of string items, each with a tag and a selection flag, and extracts values,
' selected values or selected tags as string arrays. Option Compare Text makes every string
' comparison in this file case-insensitive, which decides what the duplicate check in Add treats
' as equal. Count is the array's upper bound and slot 0 is unused, so loops run from 1 to Count.
' The returned arrays keep that 1-based layout unless Values is asked for a zero-based one.
Option Compare Text

Public Structure sSelectableItem
    Public Value As String
    Public Tag As String
    Public Selected As Boolean

    Public Sub New(ByVal inVal As String, ByVal inSelected As Boolean)
        Value = inVal
        Selected = inSelected
    End Sub

    Public Sub New(ByVal inVal As String, ByVal inSelected As Boolean, ByVal inTag As String)
        Value = inVal
        Selected = inSelected
        Tag = inTag
    End Sub
End Structure

Public Structure sSelectableList
    Public Items() As sSelectableItem

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    ''' <summary>
    ''' Copies items 1 to Count into a new array of the same size, so the copy does not share this
    ''' list's array.
    ''' </summary>
    Public Function Duplicate() As sSelectableList
        Dim L As sSelectableList
        Dim I As Integer
        L = New sSelectableList
        ReDim L.Items(Count)
        For I = 1 To Count()
            L.Items(I) = Items(I)
        Next I
        Duplicate = L
    End Function

    Public Function Count() As Integer
        If Items Is Nothing Then
            Count = 0
        Else
            Count = UBound(Items)
        End If
    End Function

    Public Sub Add(ByVal inItem As sSelectableItem)
        Dim C0 As Integer
        C0 = Count()
        ReDim Preserve Items(C0 + 1)
        Items(C0 + 1) = inItem
    End Sub

    Public Sub Add(ByVal inVal As String, ByVal inSelected As Boolean, ByVal inTag As String)
        Call Add(New sSelectableItem(inVal, inSelected, inTag))
    End Sub

    Public Sub Add(ByVal inVal As String, ByVal inSelected As Boolean, ByVal inTag As String, ByVal inCheckDuplicate As Boolean)
        Dim LFound As Boolean
        Dim I As Integer
        Dim N As Integer
        ' The scan includes slot 0, and the Try swallows the error raised when no array exists
        ' yet, so the first item is then added. An empty inVal matches the default slot 0, because
        ' VB treats a Nothing string as equal to an empty one, so it is not added once an array
        ' exists. Under Option Compare Text, "abc" and "ABC" count as duplicates.
        If inCheckDuplicate Then
            LFound = False
            For I = 0 To Count()
                Try
                    If Items(I).Value = inVal Then LFound = True : Exit For
                Catch ex As Exception
                End Try
            Next I
            If LFound = False Then
                Call Add(New sSelectableItem(inVal, inSelected, inTag))
            End If
        Else
            Call Add(New sSelectableItem(inVal, inSelected, inTag))
        End If
    End Sub

    Public Sub Add(ByVal inVal As String)
        Call Add(New sSelectableItem(inVal, True, ""))
    End Sub

    Default Public Property Item(ByVal Index As Integer) As sSelectableItem
        Get
            If Index > 0 And Index <= Count() Then
                Item = Items(Index)
            End If
        End Get
        Set(ByVal Value As sSelectableItem)
            If (Index > 0 And Index <= Count()) Then
                Items(Index) = Value
            ElseIf Index >= 0 Then
                If Items Is Nothing OrElse Index > Count() Then ReDim Preserve Items(Index)
                Items(Index) = Value
            End If
        End Set
    End Property

    Public Function Values(ByVal isZeroBased As Boolean) As String()
        Dim nItems As Integer
        Dim I0 As Integer
        Dim I As Integer
        Dim N As Integer
        Dim Vals() As String
        nItems = Count()
        ' Zero-based output starts N at -1 and sizes the array for nItems - 1; otherwise N starts
        ' at 0 and slot 0 stays empty. Empty or Nothing values are skipped, and the final ReDim
        ' trims the unused tail. Items "a", "", "b" give ("a","b") zero-based, or (empty,"a","b")
        ' 1-based.
        If isZeroBased Then
            I0 = 1
            N = -1
        Else
            N = 0
        End If
        ReDim Vals(nItems - I0)
        For I = 1 To nItems
            If Items(I).Value = "" = False Then
                N = N + 1
                Vals(N) = Items(I).Value
            End If
        Next I
        ReDim Preserve Vals(N)
        Values = Vals
    End Function

    Public Function SelectedValues() As String()
        Dim nItems As Integer
        Dim I0 As Integer
        Dim I As Integer
        Dim N As Integer
        Dim Vals() As String
        nItems = Count()
        ' The result is 1-based with slot 0 empty, and with nothing selected it has only that
        ' slot. Empty values are kept.
        ReDim Vals(nItems)
        For I = 1 To nItems
            If Items(I).Selected Then N = N + 1 : Vals(N) = Items(I).Value
        Next I
        ReDim Preserve Vals(N)
        SelectedValues = Vals
    End Function

    Public Function SelectedTags() As String()
        Dim nItems As Integer
        Dim I0 As Integer
        Dim I As Integer
        Dim N As Integer
        Dim Vals() As String
        nItems = Count()
        ReDim Vals(nItems)
        For I = 1 To nItems
            If Items(I).Selected Then N = N + 1 : Vals(N) = Items(I).Tag
        Next I
        ReDim Preserve Vals(N)
        SelectedTags = Vals
    End Function

    Public Property SelectAll() As Boolean
        Get
            Dim LSel As Boolean
            Dim I As Integer
            LSel = False
            For I = 1 To Count()
                If Not Items(I).Selected Then LSel = True : Exit For
            Next I
            ' The getter is True only when every item is selected, so an empty list reports True.
            ' The setter applies the flag to all items.
            If LSel Then SelectAll = False Else SelectAll = True
        End Get
        Set(ByVal inVal As Boolean)
            Dim I As Integer
            For I = 1 To Count()
                Items(I).Selected = inVal
            Next I
        End Set
    End Property
End Structure
