' Holds the design points along a slab strip, each with a distance and required top and bottom
' steel areas. Points are read from XML either as a single attribute line or as a node with child
' tags. The collection uses a 1-based array with slot 0 unused. It can merge points that lie
' within a tolerance of each other and then compact the survivors with Purge. It also turns the
' points into a top or bottom steel profile. Option Compare Text makes the tag matching in the
' Select Case blocks case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' Alive is a working flag for RemoveDuplicates and Purge and is not read from XML.
''' </summary>
Public Structure sSDSlabDsnPoint
    Public Dist As Double
    Public AstB As Double
    Public AstT As Double
    Public AstBMin As Double
    Public AstTMin As Double
    Public Alive As Boolean

    ''' <summary>
    ''' Each missing attribute falls back to 0. The attribute names here differ from the child tag
    ''' names read by ReadFromXML.
    ''' </summary>
    Public Sub New(ByVal inAttrPairs() As String)
        Dist = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "Dist", 0)
        AstB = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AsB", 0)
        AstT = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AsT", 0)
        AstBMin = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AsBMin", 0)
        AstTMin = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AsTMin", 0)
    End Sub

    ''' <summary>
    ''' Reads child lines until inEndTag or "/DesignPoint" and skips unknown tags. The minimum areas
    ''' are not read in this form and keep their earlier values. The result stays False if the file
    ''' ends first.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        'such a tag should be read
        Do While inFile.EOF() = False
            'get next line
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Distance"
                    Dist = inFile.ValDouble
                Case "AstT"
                    AstT = inFile.ValDouble
                Case "AstB"
                    AstB = inFile.ValDouble
                Case inEndTag
                    ReadFromXML = True
                    Exit Do
                Case "/DesignPoint"
                    ReadFromXML = True
                    Exit Do
            End Select
        Loop
    End Function

End Structure

Public Structure sSDSlabDsnPoints
    Public Items() As sSDSlabDsnPoint
    Public Function Count() As Integer
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sSDSlabDsnPoint
        Get
            ' Indices outside 1 to Count return a default point instead of raising an error.
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal Value As sSDSlabDsnPoint)
            ' Writes to indices out of range are ignored.
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example with inTol 0.1 and distances 1.00, 1.05 and 1.12: point 1 absorbs point 2 and moves
    ''' to 1.025, then absorbs point 3 because 0.095 is within tolerance, ending at 1.0725. The
    ''' survivor's distance shifts with each merge, so the result depends on point order. Merged
    ''' points keep the larger AstB and AstT; the minimum areas are not merged.
    ''' </summary>
    Public Sub RemoveDuplicates(ByVal inTol As Double)
        Dim i As Integer, j As Integer, mCount As Integer, mDiff As Double
        mCount = Count()
        ' Every point is marked alive first, because Purge drops any point whose flag is False.
        For i = 1 To mCount
            Items(i).Alive = True
        Next i
        For i = 1 To mCount
            If Items(i).Alive = True Then
                For j = i + 1 To mCount
                    If Items(j).Alive = True Then
                        mDiff = Math.Abs(Items(j).Dist - Items(i).Dist)
                        If mDiff <= inTol Then
                            Items(j).Alive = False
                            Items(i).Dist = (Items(i).Dist + Items(j).Dist) / 2
                            Items(i).AstB = Math.Max(Items(i).AstB, Items(j).AstB)
                            Items(i).AstT = Math.Max(Items(i).AstT, Items(j).AstT)
                        End If
                    End If
                Next j
            End If
        Next i
        Purge()
    End Sub

    Public Sub Purge()
        Dim i As Integer, mCount As Integer, mPtr As Integer
        mCount = Count()
        Dim mPoints(mCount) As sSDSlabDsnPoint
        For i = 1 To mCount
            If Items(i).Alive = True Then
                mPtr = mPtr + 1
                mPoints(mPtr) = Items(i)
            End If
        Next i
        ' Trims the array to the survivors and keeps their order. With no survivors, Items holds
        ' only slot 0.
        ReDim Preserve mPoints(mPtr)
        Items = mPoints
    End Sub

    ''' <summary>
    ''' Reads DesignPoint items until inEndTag: a DesignPoint attribute line (Dist, AsB, AsT, AsBMin,
    ''' AsTMin) or a DesignPoint node, which the point reads itself.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim mCount As Integer = 0
        ' Any points already held are discarded before reading.
        ReDim Items(0)
        Do While inFile.EOF() = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DesignPoint"
                    mCount = mCount + 1
                    ReDim Preserve Items(mCount)
                    If inFile.GetLineType = XMLLineTypes.Attributes Then
                        Items(mCount) = New sSDSlabDsnPoint(inFile.AttributesPairString(","))
                    Else
                        ' A node-form point reads until its own closing tag, as given by
                        ' TagTextEnd.
                        Items(mCount).ReadFromXML(inFile, inFile.TagTextEnd)
                    End If
                Case inEndTag
                    Exit Do
            End Select
        Loop
        ' Returns True in every case, including when the file ends before inEndTag.
        Return True
    End Function

    ''' <summary>
    ''' Point i of the profile takes its distance and AstT from design point i, keeping the 1-based
    ''' layout. GetBotAstProfile does the same using AstB.
    ''' </summary>
    Public Function GetTopAstProfile() As sSDAstProfile
        Dim i As Integer, mCount As Integer
        mCount = Count()
        Dim mProfile As New sSDAstProfile
        Dim mPoints As New sSDAstPoint
        ReDim mProfile.Points(mCount)
        For i = 1 To mCount
            mProfile.Points(i).Dist = Items(i).Dist
            mProfile.Points(i).Req = Items(i).AstT
        Next i
        Return mProfile
    End Function

    Public Function GetBotAstProfile() As sSDAstProfile
        Dim i As Integer, mCount As Integer
        mCount = Count()
        Dim mProfile As New sSDAstProfile
        Dim mPoints As New sSDAstPoint
        ReDim mProfile.Points(mCount)
        For i = 1 To mCount
            mProfile.Points(i).Dist = Items(i).Dist
            mProfile.Points(i).Req = Items(i).AstB
        Next i
        Return mProfile
    End Function

End Structure
