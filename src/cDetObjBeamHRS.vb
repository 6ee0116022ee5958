' Represents a beam detail object built from structural beam data (mySDObj) and owned by a parent
' slab object. Assigning that data through SDBeamObject creates two default base views: an
' elevation and one cross section cut at a third of the centre line. GenerateNewView later turns a
' base view into 2D drawing content, building sections from the cross-section polygons, dimension
' lines and a title. GetSimilarDetObjIDs reads the same data to list the IDs of similar beams.
Option Compare Text

Imports System.Math
Imports CSIDDServicesDLL
Imports CSIDDServicesDLL.GraphicServicesDLL.GraphicServices

Partial Public Class cDetObjBeamHRS
    Inherits cDetObjectBeam

    ''' <summary>
    ''' Source beam data: the view definitions, the section drawing and the similar-ID list all read
    ''' from it, so it must be assigned before views are defined or generated.
    ''' </summary>
    Private mySDObj As sEDBeamHRS
    Private mySlab As cDetailedObject
    Private mySupports As sSDBeamSupports
    Private mySpans As sSDBeamSpans

    Public Sub New()
        XMLTag = "DetObjBeamHRS"
        ClassName = "DetObjBeamHRS"
    End Sub

    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes, ByVal inParentSlab As cDetailedObject)
        XMLTag = "DetObjBeamHRS"
        ClassName = "DetObjBeamHRS"
        IDName = inIDName
        MemberType = inType
        ' Only this constructor stores the parent slab; the parameterless one leaves it Nothing.
        mySlab = inParentSlab
    End Sub

    Public Property SDBeamObject() As sEDBeamHRS
        Get
            Return mySDObj
        End Get
        Set(ByVal Value As sEDBeamHRS)
            ' The value is stored before DefineDefaultViews runs, because that method reads
            ' mySDObj.CLine.Length to place the section cut.
            mySDObj = Value
            DefineDefaultViews()
            Me.IsDetailed = ToBeDetailed
        End Set
    End Property


    Private Sub DefineDefaultViews()
        Dim inWidth, inDepth As Double
        inWidth = cAppDet.PrefMain.Memb.BeamHRS.DefScales.ScaleX
        inDepth = inWidth

        Dim inNoOfXs As Integer
        inNoOfXs = cAppDet.PrefMain.Memb.BeamHRS.DefScales.NoOfXS

        Dim inBounds As New sBounds3D(0, 0, 0, 0, 0, 0)
        Dim inLocation As New sPoint3D

        ' Elevation uses zero bounds, a default line and origin location, with width and depth
        ' both taken from the X scale preference.
        MyBase.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
             Me.Caption & ":Elevation", MemberDetViewTypes.Elevation, _
             inWidth, inDepth, inBounds, New sLine3D(), inLocation, "")

        inWidth = cAppDet.PrefMain.Memb.BeamHRS.DefScales.ScaleXsX
        inDepth = inWidth
        inLocation = New sPoint3D(500, 600, 0)
        inBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        Dim inXsNo As Integer
        Dim inLoc As Double
        Dim inCaption As String
        Dim inKey As String
        inXsNo = 1
        ' The cut sits at a third of the centre line length, so a 9000 long beam is cut at 3000,
        ' giving the zero-length line (3000,0,0)-(3000,0,0).
        inLoc = mySDObj.CLine.Length / 3
        inCaption = Me.Caption & ":" & cAppDet.PrefMain.Memb.BeamHRS.DefScales.GetSectionCaption(inXsNo)
        inKey = CStr(inXsNo)

        Dim inNewView As cDetBaseView
        inNewView = MyBase.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
        inCaption, MemberDetViewTypes.Section, inWidth, inDepth, inBounds, _
        New sLine3D(inLoc, 0, 0, inLoc, 0, 0), inLocation, "")
        ' The section number, here "1", becomes the view's key.
        inNewView.IDTag = inKey

        ' Runs after both views are added.
        myBaseViews.SetDetObject(Me)

    End Sub
   

    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Elevation
                GenerateElevationView(inView)
            Case MemberDetViewTypes.Section
                GenerateSectionView(inView)
            Case MemberDetViewTypes.SectionNoBars
            Case MemberDetViewTypes.Table
        End Select
        Return FunctionResponse.OK
    End Function
    Private Function GenerateSectionView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim inSx As Double = inView.ScaleX
        Dim inSy As Double = inView.ScaleY
        Dim inView2D As New sView2D("Test")
        Dim inPolys As sPolygons2D = mySDObj.XSection.GetPolygons(True)
        Dim inBounds As sBounds2D
        inPolys.AssignDispTag(RCDetViewItems.BeamXS.ToString)
        inView2D.Areas.Add(inPolys)
        ' Bounds start at zero and are widened by the polygons. The caption line below runs 6
        ' under the lowest Y and 6 past each X side; a section spanning 0..300 by 0..500 gives
        ' (-6,-6)-(306,-6) with midpoint (150,-6), where the title is placed.
        inBounds = New sBounds2D(0.0#)
        inPolys.UpdateBounds(inBounds)

        Dim inDimLinesXS As sDimLines2D = mySDObj.XSection.GetDimLines(6.0, 6.0)
        inDimLinesXS.AssignDispTag(RCDetViewItems.BeamDimXS.ToString)
        inView2D.DimLines.Add(inDimLinesXS)
        'Add Member Caption Auto
        Dim inLineLoc As New sLine2D(inBounds.MinX - 6, inBounds.MinY - 6, inBounds.MaxX + 6, inBounds.MinY - 6)

        inView2D.Points.Add(inLineLoc.GetMidPoint)

        Dim inTitle As New sTextBox(mySDObj.XSection.IDName, inLineLoc.GetMidPoint, 0)
        inTitle.DisplayTag = RCDetViewItems.BeamNo.ToString
        inView2D.Annotations.Add(inTitle)

        ' The view is finalized and its bounds computed before the base view's scales and caption
        ' are copied on.
        inView2D.FinalizeView()
        inView2D.ComputeBounds()
        inView2D.ScaleX = inSx
        inView2D.ScaleY = inSy
        inView2D.Caption.MainText = Me.Caption & "-" & inView.Caption
        inView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = inView2D
    End Function


    ''' <summary>
    ''' Returns IDs only when this beam is the master and its comma list is non-empty, otherwise
    ''' Nothing. Empty entries are skipped, and the own ID is skipped unless inIncludeSelf is set.
    ''' For "B1,B2,,B3" with self B2 and inZeroBased True, the counter starts at -1 and the result
    ''' is {"B1","B3"}. With inZeroBased False the counter starts at 0, so index 0 stays empty and
    ''' IDs begin at index 1.
    ''' </summary>
    Public Overrides Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean, Optional ByVal inIncludeSelf As Boolean = False) As String()
        If Me.mySDObj.IsMaster = True Then
            Dim inStr As String = Me.mySDObj.SimilarList
            If inStr <> "" Then
                Dim inArray As String() = inStr.Split(",".ToCharArray)
                If inArray Is Nothing = False Then
                    Dim inMember As Integer = inArray.GetUpperBound(0)
                    Dim inOffSet As Integer
                    If inZeroBased Then
                        inOffSet = -1
                    Else
                        inOffSet = 0
                    End If
                    Dim inSimilarList As String()
                    ReDim inSimilarList(inMember + inOffSet + 1)
                    Dim inCounter As Integer
                    inCounter = inOffSet
                    Dim I As Integer
                    For I = 0 To inMember
                        If inArray(I) <> "" Then
                            If inIncludeSelf Then
                                inCounter = inCounter + 1
                                inSimilarList(inCounter) = inArray(I)
                            Else
                                If inArray(I) <> Me.mySDObj.IDName Then
                                    inCounter = inCounter + 1
                                    inSimilarList(inCounter) = inArray(I)
                                End If

                            End If
                        End If
                    Next
                    ReDim Preserve inSimilarList(inCounter)
                    Return inSimilarList
                Else
                    Return Nothing
                End If
            End If
        End If
    End Function 'GetSimilarDetObjIDs
End Class 'cDetObjBeamHRS
