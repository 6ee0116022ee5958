Option Compare Text

''' <summary>
''' A pattern of points (Pattern: how many, their diameter and a caption) spread evenly along a
''' line, such as the bar dots along a rebar line. DiaScale scales the diameter for the drawing.
''' </summary>
Public Structure sPointPatternPolyline
    Public Pattern As sPointPattern
    Public Line As sLine2D
    Public DiaScale As Double
    Public Alive As Boolean

    Public Sub AssignLine(ByVal inLine As sLine2D)
        Line = inLine
    End Sub

    ''' <summary>
    ''' Pattern.NPoints points evenly along inLine, ends included (one point goes to the middle),
    ''' each of diameter Pattern.Dia times DiaScale.
    ''' </summary>
    Public Function GeneratePoints(ByVal inLine As sLine2D) As sPoints2D
        Dim tN As Integer = Pattern.NPoints
        Dim tPts As New sPoints2D(0)
        Dim tScale As Double = DiaScale
        If tScale = 0 Then tScale = 1
        For i As Integer = 1 To tN
            Dim tF As Double = 0.5
            If tN > 1 Then tF = (i - 1) / (tN - 1)
            Dim tPt As sPoint2D
            tPt.X = inLine.Pt1.X + tF * (inLine.Pt2.X - inLine.Pt1.X)
            tPt.Y = inLine.Pt1.Y + tF * (inLine.Pt2.Y - inLine.Pt1.Y)
            tPt.Dia = Pattern.Dia * tScale
            tPt.DrawProps = inLine.DrawProps
            tPt.DrawProps.Filled = True
            tPt.DrawProps.FillColor1 = inLine.DrawProps.LineColor
            tPt.Alive = True
            tPts.Add(tPt)
        Next
        Return tPts
    End Function

    ''' <summary>
    ''' One attribute line inTag with the names sPointPattern.FromAttrPairList reads, and the
    ''' diameter scale.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "Cap", Pattern.Caption, "NP", Pattern.NPoints.ToString, _
                                  "Dia", Pattern.Dia.ToString, "DiaScale", DiaScale.ToString)
        Return True
    End Function
End Structure
