Option Compare Text

Partial Public Class cDetObjColumnStackRC

    ''' <summary>
    ''' The ties of one story in elevation: the lowest and highest tie as lines across the column
    ''' from inX1 to inX2 at inY1 and inY2, and a line at inXCall between them marking the height
    ''' they are spread over. The callout, with inCaption (bar and spacing), marks the middle of
    ''' that line and its text sits past the face at inX2.
    ''' </summary>
    Private Function GetTieCalloutInElevation(ByVal inX1 As Double, ByVal inX2 As Double, ByVal inXCall As Double, _
                                              ByVal inY1 As Double, ByVal inY2 As Double, ByVal inCaption As String) As sLineDotCall
        Dim tieLines As New sPolyLines2D(0)
        tieLines.Add(New sPolyLine2D(New sLine2D(inX1, inY1, inX2, inY1)))
        tieLines.Add(New sPolyLine2D(New sLine2D(inX1, inY2, inX2, inY2)))
        tieLines.Add(New sPolyLine2D(New sLine2D(inXCall, inY1, inXCall, inY2)))
        tieLines.AssignDispTag(RCDetViewItems.RebarColWeb.ToString)
        Dim textGap As Double = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits
        Dim tieCall As New sCallOut2D(inCaption, inXCall, (inY1 + inY2) / 2.0#, inX2 - inXCall + textGap, 0)
        tieCall.DisplayTag = RCDetViewItems.RebarColCall.ToString
        tieCall.PointsGlobal = True
        Return New sLineDotCall(tieCall, tieLines)
    End Function

End Class
