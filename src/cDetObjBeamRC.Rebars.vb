Option Compare Text

Partial Public Class cDetObjBeamRC

    ''' <summary>
    ''' A beam of the detailing model, with the slab object of its story; the slab gives the
    ''' concrete background of the elevation and section views and may be Nothing.
    ''' </summary>
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes, ByVal inSlab As cDetailedObject)
        MyBase.New()
        XMLTag = "DetObjBeamRC"
        ClassName = "DetObjBeamRC"
        IDName = inIDName
        MemberType = inType
        mySlab = inSlab
    End Sub

    ''' <summary>
    ''' Lays the stirrups span by span from the shear profile of the design points. Each half span
    ''' is laid from midspan out to its support face, where the runs end StartStirrupX from it:
    ''' backward to the left face and forward to the right face, tightening the spacing where the
    ''' required shear steel rises. The runs start at the preferred stirrup size and at the
    ''' largest spacing allowed (MaxSpacing): AddStirrupExtentsFromProfile tightens the spacing by
    ''' one SpacingIncr before its first try, so it is handed MaxSpacing plus that increment. Where
    ''' the required shear steel stays below what that spacing gives, each half span is one run at
    ''' MaxSpacing.
    ''' </summary>
    Private Function GenerateStirrups() As FunctionResponse
        myAVProf = mySDObj.DesignPts.GetAvProfile(myTol.MinAstVal)
        ' Points at the support faces, as the top profile gets them, so that the search from
        ' midspan out to a face sees the rise of the shear steel up to that face.
        myAVProf.AddPointsForSupports(mySupports)
        myAVProf.Sort()
        Dim nSpans As Integer = mySpans.Count
        Dim startNo As Integer = cApp.RebarSet.Item(myDetPref.BarSelect.PrefSizeV)
        Dim startS As Double = myDetPref.BarSelect.MaxSpacing + myTol.SpacingIncr
        Dim nRuns As Integer = 0
        ' AddStirrupExtentsFromProfile fills the slots after nRuns without growing the array, so
        ' it is sized first for far more runs than a half span can give (one per spacing tried),
        ' and trimmed to the runs made at the end.
        myWebBarExts = New sRebarExtents(nSpans * 2 * 200)
        For i As Integer = 1 To nSpans
            Dim midX As Double = mySpans(i).MidSpanDist
            AddStirrupExtentsFromProfile(nRuns, i, midX, startS, startNo, mySpans(i).X1)
            AddStirrupExtentsFromProfile(nRuns, i, midX, startS, startNo, mySpans(i).X2)
        Next i
        ReDim Preserve myWebBarExts.Items(nRuns)
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' All bars of this beam as 3D polylines in the beam's own axes: X along the beam from its
    ''' start, Y up (the heights of the elevation and section views) and Z across. Top and bottom
    ''' bars are their elevation shapes placed at their origins, top bars flipped so their bends
    ''' point down. Every stirrup of each run is its shape turned into the YZ plane, centred on the
    ''' run's line, at Spacing from its start up to its end.
    ''' </summary>
    Private Function GetPlinesFromAllRebars() As sRebarPlines3D
        Dim outBars As New sRebarPlines3D(0)
        AddProfileBarsTo3D(outBars, myTopProf, Rebar3DLocation.TopBar)
        AddProfileBarsTo3D(outBars, myBotProf, Rebar3DLocation.BotBar)
        For i As Integer = 1 To myWebBarExts.Count
            Dim stirr As sRebarExtentStirrup = CType(myWebBarExts.Item(i), sRebarExtentStirrup)
            Dim shapeBounds As New sBounds3D(0)
            stirr.Rebar.Pline.UpdateBounds3D(shapeBounds, CoordinateTypes.Model)
            Dim cx As Double = (shapeBounds.MinX + shapeBounds.MaxX) / 2.0#
            Dim cy As Double = (shapeBounds.MinY + shapeBounds.MaxY) / 2.0#
            Dim x1 As Double = Math.Min(stirr.CLine.Pt1.X, stirr.CLine.Pt2.X)
            Dim x2 As Double = Math.Max(stirr.CLine.Pt1.X, stirr.CLine.Pt2.X)
            Dim x As Double = x1
            Do While x <= x2
                Dim tie As New sRebarPline3D
                tie.PLine = stirr.Rebar.Pline.Duplicate
                For p As Integer = 1 To tie.PLine.Points.Count
                    With tie.PLine.Points.Points(p)
                        Dim px As Double = .Model.X
                        Dim py As Double = .Model.Y
                        .Model.X = x
                        .Model.Y = stirr.CLine.Pt1.Y + py - cy
                        .Model.Z = stirr.CLine.Pt1.Z + px - cx
                    End With
                Next p
                tie.Dia = stirr.Rebar.Dia
                outBars.Add(tie)
                If stirr.Spacing <= 0 Then Exit Do
                x += stirr.Spacing
            Loop
        Next i
        Return outBars
    End Function

    Private Sub AddProfileBarsTo3D(ByRef inBars As sRebarPlines3D, ByVal inProf As sSDAstProfile, ByVal inLoc As Rebar3DLocation)
        For i As Integer = 1 To inProf.Peaks.Count
            Dim exts As sRebarExtents = inProf.Peaks(i).BarExts
            For j As Integer = 1 To exts.Count
                Dim ext As sRebarExtentSingle = CType(exts.Item(j), sRebarExtentSingle)
                Dim bar As New sRebarPline3D
                bar.PLine = ext.Rebar.Pline.Duplicate
                If ext.FlipX Then bar.PLine.MirrorAboutX()
                bar.PLine.Move(ext.Origin.Point.X, ext.Origin.Point.Y, ext.Origin.Point.Z)
                bar.Dia = ext.Rebar.Dia
                bar.RebarLocation = inLoc
                inBars.Add(bar)
            Next j
        Next i
    End Sub

End Class
