Option Compare Text
''' <summary>
''' The detail object of a slab system: floor slabs, drops and waffles with their design strips.
''' It is drawn, scheduled and saved as its sibling cDetObjMatRC is, but details each strip segment
''' through a slab detail region (sDetailRegionSlab). It keeps those regions and hands the base the
''' same regions as mat regions, which share their quads, bars and profiles.
''' </summary>
Public Class cDetObjSlabRC
    Inherits cDetObjMatRC

    Private myDetRegionsSlab As sDetailRegions

    Public Sub New()
        MyBase.New()
        Me.XMLTag = "DetObjSlabRC"
        Me.MemberType = MemberTypes.Slab
    End Sub
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.New(inIDName, inType)
        Me.XMLTag = "DetObjSlabRC"
    End Sub

    Public Overrides Function GenerateRebars() As FunctionResponse
        myDetRegionsSlab = New sDetailRegions(0)
        Return MyBase.GenerateRebars()
    End Function

    ''' <summary>
    ''' Builds the slab detail region of one strip segment in the frame of the strip, cuts its
    ''' quads, places the bars and makes their plan lines. The region is kept, and returned to the
    ''' base as a mat region with the provided steel summed into its profiles.
    ''' </summary>
    Protected Overrides Function GenDetailRegion(ByVal inSeg As sSDRebarStripSegment, ByVal inType As SlabRegionTypes, _
                                                 ByVal inLayer As RebarStripLayerTypes, ByVal inCovT As Double, _
                                                 ByVal inCovB As Double, ByVal inID As String) As sDetailRegionMat
        Dim aDR As New sDetailRegionSlab(inID, inType, inLayer)
        Dim aMin As Double = myDetTol.Rebars.MinBarLength
        aDR.Caption = inID
        aDR.DetObj = Me
        aDR.CLOrginal = inSeg.GetCLine
        Call FindStripOfSegment(inSeg, aDR.StripID, aDR.SegmentID)
        aDR.StripModelID = aDR.StripID
        Call GenRegionGeometry(inSeg, aDR.CLine, aDR.OLine, aDR.SlabPart, aDR.Cols, aDR.TopProf, aDR.BotProf, aDR.TopPgs, aDR.BotPgs)
        aDR.GenerateDetQuads(aDR.StripID, aDR.SegmentID, aMin, aMin, inCovT, inCovB, GetZPlanesForRegion(aDR.CLOrginal))
        aDR.GenerateRebars()
        For j = 1 To aDR.TopQuads.Count
            aDR.TopQuads.Items(j).GenerateAllBarsAsLines()
        Next
        For j = 1 To aDR.BotQuads.Count
            aDR.BotQuads.Items(j).GenerateAllBarsAsLines()
        Next
        myDetRegionsSlab.Add(aDR)
        Dim aMat As sDetailRegionMat = ToRegionMat(aDR)
        aMat.UpdateProvidedProfile()
        Return aMat
    End Function

    ''' <summary>
    ''' The same region as a mat region: every field is shared, and the slab object is its owner.
    ''' </summary>
    Private Function ToRegionMat(ByVal inDR As sDetailRegionSlab) As sDetailRegionMat
        Dim aDR As sDetailRegionMat
        aDR.IDName = inDR.IDName
        aDR.Caption = inDR.Caption
        aDR.DetObj = Me
        aDR.CLOrginal = inDR.CLOrginal
        aDR.CLine = inDR.CLine
        aDR.OLine = inDR.OLine
        aDR.SlabPart = inDR.SlabPart
        aDR.Cols = inDR.Cols
        aDR.TopProf = inDR.TopProf
        aDR.BotProf = inDR.BotProf
        aDR.TopPgs = inDR.TopPgs
        aDR.BotPgs = inDR.BotPgs
        aDR.TopQuads = inDR.TopQuads
        aDR.BotQuads = inDR.BotQuads
        aDR.RegionType = inDR.RegionType
        aDR.LayerID = inDR.LayerID
        aDR.Supports = inDR.Supports
        aDR.Spans = inDR.Spans
        aDR.StripModelID = inDR.StripModelID
        aDR.SegmentID = inDR.SegmentID
        aDR.StripID = inDR.StripID
        Return aDR
    End Function

    ''' <summary>
    ''' Each region takes the bars of every earlier region whose original centre line matches;
    ''' the bar lines and provided steel are then made again and handed to the base.
    ''' </summary>
    Public Overloads Function SynchoriseRebarRegions(ByVal inPrevRegs As sDetailRegions) As FunctionResponse
        Dim aCount As Integer = myDetRegionsSlab.Count
        For i = 1 To aCount
            For j = 1 To inPrevRegs.Count
                If cApp.CompareObjectsMatch(myDetRegionsSlab.Items(i).CLOrginal, inPrevRegs.Items(j).CLOrginal, False) Then
                    myDetRegionsSlab.Items(i).SynchoriseWithPrevious(inPrevRegs.Items(j))
                End If
            Next
        Next
        myDetRegions = New sDetailRegionsMat(aCount)
        For i = 1 To aCount
            For j = 1 To myDetRegionsSlab.Items(i).TopQuads.Count
                myDetRegionsSlab.Items(i).TopQuads.Items(j).GenerateAllBarsAsLines()
            Next
            For j = 1 To myDetRegionsSlab.Items(i).BotQuads.Count
                myDetRegionsSlab.Items(i).BotQuads.Items(j).GenerateAllBarsAsLines()
            Next
            myDetRegions.Items(i) = ToRegionMat(myDetRegionsSlab.Items(i))
            myDetRegions.Items(i).UpdateProvidedProfile()
        Next
        Return FunctionResponse.OK
    End Function

    Public Overrides Function SynchronizeWithPrevious(ByVal inObj As cDetObjectSlab) As FunctionResponse
        Dim aPrev As cDetObjSlabRC = TryCast(inObj, cDetObjSlabRC)
        If aPrev Is Nothing Then Return MyBase.SynchronizeWithPrevious(inObj)
        Return SynchoriseRebarRegions(aPrev.myDetRegionsSlab)
    End Function

    ''' <summary>
    ''' The base view generation marks the object as a mat; a slab stays a slab.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Dim aResp As FunctionResponse = MyBase.GenerateNewView(inView)
        Me.MemberType = MemberTypes.Slab
        Return aResp
    End Function
    Public Overrides Function GenerateRebarPlanForEditing() As FunctionResponse
        Dim aResp As FunctionResponse = MyBase.GenerateRebarPlanForEditing()
        Me.MemberType = MemberTypes.Slab
        Return aResp
    End Function

    ''' <summary>
    ''' The slab object and the slab detail regions (tags DetailRegionsSlab and DetailRegionSlab,
    ''' which a later run reads back to keep edited bars).
    ''' </summary>
    Protected Overrides Sub WriteLocalObjectsToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
        Me.mySDObj.WriteToXML(inFile, inTabs, "SDSlabObject")
        myDetRegionsSlab.XMLTag = "DetailRegionsSlab"
        myDetRegionsSlab.WriteToXML(inFile, inTabs)
    End Sub
    Protected Overrides Sub ReadLocalObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
        With inFile
            Do Until .EOF
                .ReadNextLine()
                Select Case .TagText
                    Case "SDSlabObject" : Me.mySDObj.ReadFromXML(inFile, .TagTextEnd)
                    Case "DetailRegionsSlab"
                        myDetRegionsSlab.XMLTag = "DetailRegionsSlab"
                        myDetRegionsSlab.ReadFromXML(inFile, .TagTextEnd, "DetailRegionSlab")
                        myDetRegions = New sDetailRegionsMat(myDetRegionsSlab.Count)
                        For i = 1 To myDetRegionsSlab.Count
                            myDetRegions.Items(i) = ToRegionMat(myDetRegionsSlab.Items(i))
                        Next
                    Case inEndTag : Exit Do
                End Select
            Loop
        End With
    End Sub

End Class
