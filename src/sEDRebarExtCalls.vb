' ******************************************************************************
' ******************************************************************************
' ***
' *** Class: sEDRebarExtCalls
' ***
Option Strict On
Option Explicit On

Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel

#Region " sEDRebarExtCalls Structure "
'''<summary>
'''Columns of sEDRebarExtCall
'''</summary>
'''<remarks>
'''This structure includes functions for reading to and writing from external sources.
'''</remarks>
Public Structure sEDRebarExtCalls
  ''' <summary>
  ''' 1-based like the other collections. Slot 0 is unused and Count is the upper bound.
  ''' </summary>
  Public Items() As sEDRebarExtCall

#Region " Create -- Init "
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub

#End Region 'Create -- Init 

#Region " Methods"
  Public Function Count() As Integer
    If Not (Items Is Nothing) Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function 'Count

  ''' <summary>
  ''' Grows by one slot per call. An empty collection gets slots 0 and 1.
  ''' </summary>
  Public Sub Add(ByVal inObj As sEDRebarExtCall)
    Dim tInt As Integer = Me.Count + 1
    ReDim Preserve Items(tInt)
    Items(tInt) = inObj
  End Sub '(inDec)

  Public Sub Add(ByVal inObjs As sEDRebarExtCalls)
    Dim tNewCnt As Integer = inObjs.Count
    Dim tOldCnt As Integer = Me.Count
    '---
    ReDim Preserve Items(tOldCnt + tNewCnt)
    For i As Integer = 1 To tNewCnt
      Items(tOldCnt + i) = inObjs(i)
    Next i
  End Sub '(inDec)

  ''' <summary>
  ''' Index 0 reads the unused slot. Out-of-range reads return a default item, and out-of-range
  ''' writes are ignored.
  ''' </summary>
  Default Public Property Item(ByVal Index As Integer) As sEDRebarExtCall
    Get
      If Index >= 0 AndAlso Index <= Me.Count Then
        Return Items(Index)
      End If
      '--- if you get to here, then it's invalid
      Return Nothing
    End Get
    Set(ByVal Value As sEDRebarExtCall)
      If Index >= 0 AndAlso Index <= Me.Count Then
        Items(Index) = Value
      End If
    End Set
  End Property 'Item

#End Region 'Methods

End Structure 'sEDRebarExtCalls

#End Region 'sEDRebarExtCalls Structure
