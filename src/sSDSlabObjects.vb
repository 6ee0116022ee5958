' Gives slab objects sequence names and groups them by similarity. Each object not yet grouped
' becomes a master. Later objects that are still ungrouped and that cApp.CompareObjectsMatch
' accepts join the master's list and take its caption. A second pass hands mastership within each
' group to the member on the highest story.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System

Public Structure sSDSlabObjects
    Public Items() As sSDSlabObject
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sSDSlabObject
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal Value As sSDSlabObject)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' inPFix prefixes the master captions, which are numbered from 1 in the order masters are
    ''' found; a prefix of "S" gives S1, S2 and so on. The function returns True whenever it
    ''' completes.
    ''' </summary>
    Public Function GroupSimilarObjects(ByVal inPFix As String) As Boolean
        Dim inCount As Integer = Me.Count

        'setup IsMaster; find sameFlags
        Dim sameFlags() As Boolean
        ReDim sameFlags(inCount)
        Dim j As Integer
        Dim nMasters As Integer
        For j = 1 To inCount
            ' IDName is overwritten for every object, and the second pass converts these names
            ' back with CInt to use them as indices into Items.
            Items(j).IDName = cApp.FormatSeqNumber("", j, inCount)
        Next j
        nMasters = 0
        For j = 1 To inCount
            ' sameFlags marks objects already placed in a group, so each object joins at most one
            ' group.
            If sameFlags(j) = False Then
                nMasters = nMasters + 1
                sameFlags(j) = True : Items(j).IsMaster = True
                Items(j).SimilarList = Items(j).IDName
                Items(j).Caption = inPFix & nMasters.ToString
                Dim k As Integer
                ' k runs over all indices, but those up to j are already flagged, so only later
                ' objects can join.
                For k = 1 To inCount
                    If sameFlags(k) = False Then
                        If cApp.CompareObjectsMatch(Items(j), Items(k), False) Then
                            Items(j).SimilarList = Items(j).SimilarList & "," & Items(k).IDName
                            Items(k).MasterID = Items(j).MasterID
                            Items(k).Caption = Items(j).Caption
                            sameFlags(k) = True
                        End If
                    End If
                Next k
            End If
        Next j
        For j = 1 To inCount
            If Items(j).IsMaster = True Then
                Dim mID As Integer = Items(j).StoryID
                Dim bID As Integer = 0
                If Items(j).SimilarList <> "" Then
                    Dim sArray() As String = Items(j).SimilarList.Split(",".ToCharArray)
                    Dim uBound As Integer = sArray.GetUpperBound(0)
                    Dim k As Integer, m As Integer
                    ' Element 0 is the master's own name, so the scan starts at 1. Only a strictly
                    ' higher StoryID moves bID, so on a tie the earlier object wins.
                    For k = 1 To uBound
                        m = CInt(sArray(k))
                        If Items(m).StoryID > mID Then mID = Items(m).StoryID : bID = m
                    Next k
                End If
                ' The member on the highest story takes over the full list and the master flag,
                ' while the old master keeps its caption but loses its list. Example: a master at
                ' story 2 with a member at story 5 hands mastership to that member.
                If bID > 0 Then
                    Items(bID).IsMaster = True
                    Items(bID).SimilarList = Items(j).SimilarList
                    Items(j).IsMaster = False
                    Items(j).SimilarList = ""
                End If
            End If
        Next j
        Return True
    End Function

End Structure
