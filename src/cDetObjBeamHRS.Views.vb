Option Compare Text

Partial Public Class cDetObjBeamHRS

    ''' <summary>
    ''' The beam in elevation from its start: the section strips along the clear length, the
    ''' length dimension below them, a cut mark for every section view at its cut line, and the
    ''' member size below the middle of the beam.
    ''' </summary>
    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim inSx As Double = inView.ScaleX
        Dim inSy As Double = inView.ScaleY
        Dim inView2D As New sView2D("Test")
        Dim inPolys As sPolygons2D = mySDObj.GetPolygonsInElevation()
        Dim inBounds As New sBounds2D(0.0#)
        inPolys.AssignDispTag(RCDetViewItems.BeamEle.ToString)
        inView2D.Areas.Add(inPolys)
        inPolys.UpdateBounds(inBounds)

        Dim inLength As Double = mySDObj.CLine.Length
        ' The dimension and the size text sit 6 and 12 below the beam, as the section view does.
        Dim inDimY As Double = inBounds.MinY - 6
        Dim inDimText As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inLength, DataTypes.Length)
        Dim inDim As New sDimLine2D(inDimText, 0, inDimY, inLength, inDimY)
        inDim.DispTag = RCDetViewItems.BeamDim.ToString
        inView2D.DimLines.Add(inDim)

        Dim inCuts As New sAnnotations2D(0)
        For i As Integer = 0 To myBaseViews.Count - 1
            With myBaseViews.Item(i)
                If .ViewType = MemberDetViewTypes.Section Then
                    Dim inX As Double = .ViewLine.Pt1.X
                    Dim inCutLine As New sLine2D(inX, inBounds.MinY - 3, inX, inBounds.MaxY + 3)
                    Dim inMark As String = cAppDet.PrefMain.Memb.BeamHRS.DefScales.GetSectionName(CType(.IDTag, Integer))
                    Dim inCut As New sSectionCut2D(inMark, DetModelTypes.BeamsHRS, .IDName, inCutLine)
                    inCut.DisplayTag = RCDetViewItems.SectionMarkBeam.ToString
                    inCuts.Add(inCut)
                End If
            End With
        Next
        inView2D.Annotations.Add(inCuts)

        Dim inTitle As New sTextBox(mySDObj.XSection.IDName, New sPoint2D(inLength / 2, inBounds.MinY - 12), 0)
        inTitle.DisplayTag = RCDetViewItems.BeamNo.ToString
        inView2D.Annotations.Add(inTitle)

        inView2D.FinalizeView()
        inView2D.ComputeBounds()
        inView2D.ScaleX = inSx
        inView2D.ScaleY = inSy
        inView2D.Caption.MainText = inView.Caption
        inView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = inView2D
        Return FunctionResponse.OK
    End Function

End Class
