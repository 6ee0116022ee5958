Option Compare Text
''' <summary>
''' The detail object of one footing: a slab object holding the footing outline and the design
''' strips over it. It is detailed, drawn and saved as a mat is; GetBotBarsInLayer gives the bottom
''' bars of a strip layer for the footings table.
''' </summary>
Public Class cDetObjFootingRC
    Inherits cDetObjMatRC

    Public Sub New()
        MyBase.New()
        Me.XMLTag = "DetObjFootingRC"
        Me.MemberType = MemberTypes.Footing
    End Sub
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.New(inIDName, inType)
        Me.XMLTag = "DetObjFootingRC"
    End Sub

    ''' <summary>
    ''' The bottom bar calls of layer inLayer (1 = strip layer A, 2 = strip layer B), each distinct
    ''' call once, joined by ", ". A footing with no detailed bars in that layer gives the typical
    ''' footing bars of the preferences: layer 1 along X, layer 2 along Y, as size and spacing.
    ''' </summary>
    Public Function GetBotBarsInLayer(ByVal inLayer As Integer) As String
        Dim aLayer As RebarStripLayerTypes = RebarStripLayerTypes.StripA
        If inLayer = 2 Then aLayer = RebarStripLayerTypes.StripB
        Dim aCalls As String = ""
        Dim aExt As iRebarExtent
        Dim aStrip As sRebarExtentStrip
        Dim aCall As String
        ' Bar calls follow the rule of the current object's member type.
        cAppDet.CurrentDetObj = Me
        For i = 1 To myDetRegions.Count
            If myDetRegions(i).LayerID = aLayer Then
                Dim aQuads As sDetailTrapezoids = myDetRegions(i).BotQuads
                For j = 1 To aQuads.Count
                    For k = 1 To aQuads(j).AstProf.Peaks.Count
                        For m = 1 To aQuads(j).AstProf.Peaks(k).BarExts.Count
                            aExt = aQuads(j).AstProf.Peaks(k).BarExts(m)
                            If TypeOf aExt Is sRebarExtentStrip Then
                                aStrip = aExt
                                If Not aStrip.HideInExtents And aStrip.BarDesig <> "" And aStrip.NumbBarsTot > 0 Then
                                    aCall = cAppDet.GenerateRebarCall(aStrip.BarMark, aStrip.BarDesig, aStrip.NumbBarsTot, aStrip.Spacing, _
                                                                      SurfaceLocations.Bottom, aLayer, aStrip.BarPlace)
                                    If aCalls = "" Then
                                        aCalls = aCall
                                    ElseIf Not (", " & aCalls & ", ").Contains(", " & aCall & ", ") Then
                                        aCalls &= ", " & aCall
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next
            End If
        Next
        If aCalls = "" Then
            With cAppDet.PrefMain.Memb.Footing.BarSelect
                If inLayer = 2 Then
                    If .BotBarYDirSize <> "" Then
                        aCalls = cAppDet.GenerateRebarCall("", .BotBarYDirSize, 0, .BotBatYDirSp, SurfaceLocations.Bottom, aLayer, RebarPlacementCodes.None)
                    End If
                Else
                    If .BotBarXDirSize <> "" Then
                        aCalls = cAppDet.GenerateRebarCall("", .BotBarXDirSize, 0, .BotBarXDirSp, SurfaceLocations.Bottom, aLayer, RebarPlacementCodes.None)
                    End If
                End If
            End With
        End If
        Return aCalls
    End Function

End Class
