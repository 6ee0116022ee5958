' Reads slab rebar strips from XML. Each strip has a model ID, an outline polygon, centre line
' points with left and right widths, and its design points. The strip list and each strip's centre
' line are read into 1-based arrays that are over-allocated while reading and trimmed when the
' closing tag arrives. GetCLPline then turns the centre line into a polyline.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System

Imports System.Math

''' <summary>
''' WLeft and WRight default to 1 when the WL or WR attribute is missing, while X and Y default to
''' 0.
''' </summary>
Public Structure sSDSlabSripCLPoint
    Public X As Double
    Public Y As Double
    Public WLeft As Double
    Public WRight As Double

    Public Sub FromAttrPairList(ByVal inList() As String)
        X = cXMLFile.FindDblAttrFromPairList(inList, "X", 0)
        Y = cXMLFile.FindDblAttrFromPairList(inList, "Y", 0)
        WLeft = cXMLFile.FindDblAttrFromPairList(inList, "WL", 1)
        WRight = cXMLFile.FindDblAttrFromPairList(inList, "WR", 1)
    End Sub

    Public Function ToPoint() As sPoint2D
        Return New sPoint2D(X, Y)
    End Function
End Structure

Public Structure sSDSlabRebarStrip
    'Direction is "+x", "-x", "+y", "-y" this defines the orientation
    'orientation = CCW angle from +ve y axis. Set in post-processing
    'NOTE: x,y coord values are used only to sort strips level wise
    Public ModelID As String

    Public Direction As String
    Public Outline As sPolygon2D
    Public CLPoints() As sSDSlabSripCLPoint 'centre line points
    Public DsnPoints As sSDSlabDsnPoints

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Space for ten points is reserved up front; mCount is then reset to count the points
        ' actually read.
        Dim mCount As Integer = 10
        ReDim CLPoints(mCount)
        mCount = 0
        Do While inFile.EOF() = False
            'get next line
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID"
                    ModelID = inFile.ValString
                Case "Outline"
                    Outline.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "StripPt"
                    mCount = mCount + 1
                    ' Past the reserve, the array grows by one slot for each extra point.
                    If mCount > CLPoints.GetUpperBound(0) Then ReDim Preserve CLPoints(mCount)
                    CLPoints(mCount).FromAttrPairList(inFile.AttributesPairString(","))
                Case "SDSlabDesignPoints"
                    ' The design point list is replaced by the contents of this node.
                    DsnPoints.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ' Trims off the unused reserve. If the file ends before inEndTag, the trailing
                    ' empty slots remain.
                    ReDim Preserve CLPoints(mCount)
                    Exit Do
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Copies each centre line point in order. When no points were read, an empty polyline of size
    ''' 0 is returned.
    ''' </summary>
    Public Function GetCLPline() As sPolyLine2D
        If CLPoints Is Nothing = False Then

            Dim i As Integer, mCount As Integer = CLPoints.GetUpperBound(0)
            Dim mPline As New sPolyLine2D(mCount)

            For i = 1 To mCount
                mPline.Points.Points(i) = CLPoints(i).ToPoint()
            Next i
            Return mPline
        Else
            Return New sPolyLine2D(0)
        End If
    End Function

End Structure

Public Structure sSDSlabRebarStrips
    Public Items() As sSDSlabRebarStrip
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sSDSlabRebarStrip
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal Value As sSDSlabRebarStrip)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        ' Strips are allocated in blocks of 20. For example, the 21st strip grows the array to 41
        ' slots, so one resize covers the next 20 strips.
        Dim mCount As Integer = 20, mInc As Integer = 20
        ReDim Items(mCount)
        mCount = 0
        Do While inFile.EOF() = False
            'get next line
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "SDSlabRebarStrip"
                    mCount = mCount + 1
                    If mCount > Items.GetUpperBound(0) Then ReDim Preserve Items(mCount + mInc)
                    Items(mCount).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ' Trims the array to the strips actually read; the reserve stays if the file
                    ' ends before inEndTag.
                    ReDim Preserve Items(mCount)
                    Exit Do
            End Select
        Loop
    End Function

End Structure

Public Structure sSDRebarStripSegPoint 'defines a point on the rebar strip for spacing rebars
    Public Dist As Double
    Public X As Double
    Public Y As Double
    Public WLeft As Double
    Public WRight As Double

    Public Function GetPoint() As sPoint2D
        Return New sPoint2D(X, Y)
    End Function

    ''' <summary>
    ''' Works like the centre line point but also reads Dist. Widths again default to 1 and all
    ''' other values to 0.
    ''' </summary>
    Public Sub FromAttrPairList(ByVal inList() As String)
        Dist = cXMLFile.FindDblAttrFromPairList(inList, "Dist", 0)
        X = cXMLFile.FindDblAttrFromPairList(inList, "X", 0)
        Y = cXMLFile.FindDblAttrFromPairList(inList, "Y", 0)
        WLeft = cXMLFile.FindDblAttrFromPairList(inList, "WL", 1)
        WRight = cXMLFile.FindDblAttrFromPairList(inList, "WR", 1)
    End Sub

End Structure
