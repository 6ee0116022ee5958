' Builds the drawing views for a reinforced-concrete wall group: one plan view of the whole group
' and one elevation view for each panel large enough to reinforce. Assigning SDWallObject stores
' the design object, reads its material properties and creates the views. GenerateNewView later
' fills each view: it draws outline geometry, dimensions and level markers, then overlays rebar
' call-outs taken from the per-panel horizontal and vertical rebar collections. Elevation views
' find their panel through the view's IDTag, which holds the panel's 1-based index. Plan geometry
' is shifted so the combined outline's minimum corner sits at the origin, and ProjectedBounds
' carries that shift to the rebar plan overlay, so the plan outline must be generated before its
' rebars.
Option Compare Text
Option Explicit On

Imports System.Math
Imports SelteVo.cAppDet

Partial Public Class cDetObjWallGroupRC
    Inherits cDetObjectWall

#Region " Local Structures "

    ''' <summary>
    ''' One leg of a wall joint; GenerateRebarJointView uses the first leg's Thickness, less
    ''' concrete cover on both faces, as the width across which the joint bars are spread.
    ''' </summary>
    Private Structure sWallJointLeg
        Dim IDNo As Integer
        Dim CLine As sLine2D
        Dim Thickness As Double
    End Structure

    ''' <summary>
    ''' In GenerateRebarJointView only Closed joints reach the drawing code; Bend90 and every other
    ''' value, None included, jump to the end of the loop.
    ''' </summary>
    Private Enum WallJointTypes
        None = 0
        Closed
        Bend90
        Tee90
        Plus90
        Bend
        Tee
        Plus
        General
    End Enum

    ''' <summary>
    ''' NBars, BarDia and BarDesig set the count, dot diameter and call-out text of a joint's bars,
    ''' while BaseLine gives their plan position (Pt1) and rotation (its angle).
    ''' </summary>
    Private Structure sWallJoint
        Dim Center As sPoint2D
        Dim Legs() As sWallJointLeg
        Dim BaseLine As sLine2D
        Dim JointType As WallJointTypes
        Dim NBars As Integer
        Dim BarDesig As String
        Dim BarDia As Double
    End Structure

#End Region

#Region " Local Member Variables "

    ''' <summary>
    ''' Every view and bounds method reads panels from this object, so it must be assigned through
    ''' SDWallObject before any view is generated.
    ''' </summary>
    Private mySDObj As sEDWallGroup           'design object for the detailing object
    Private myPanelCLBounds As sBounds2D
    ''' <summary>
    ''' Indexed by 1-based panel number: GenerateRebarEleView takes item i for panel i, and
    ''' GenerateRebarSchedule walks all items.
    ''' </summary>
    Private myPanelVerRebarEC As sEDRebarExtCalls         'all vertical rebars of the wall group
    Private myPanelHorRebarEC As sEDRebarExtCalls         'all horizontal rebars of the wall group
    ''' <summary>
    ''' When false the elevation gets only the overall height and the vertical segment dimensions;
    ''' the overall width and horizontal segment dimensions are added only when true.
    ''' </summary>
    Private myShowEleDims As Boolean = False         'true to show the dimensions in the elevation view
    'when true, then show only the door/window openings in elvation view
    Private myShowQuickEle As Boolean = False
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Both constructors set the same XMLTag; the design object still has to be supplied through
    ''' SDWallObject afterwards.
    ''' </summary>
    Sub New()
        MyBase.New()
        XMLTag = "DetObjWallGroupRC"
    End Sub

    ''' <summary>
    ''' Sets identity and member type only; no views exist until SDWallObject is assigned.
    ''' </summary>
    Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.New()
        XMLTag = "DetObjWallGroupRC"
        IDName = inIDName
        MemberType = inType
    End Sub

#End Region

#Region " Public Properties "

    Public Property SDWallObject() As sEDWallGroup
        Get
            SDWallObject = mySDObj
        End Get

        Set(ByVal inSDObj As sEDWallGroup)
            ' The order matters: mySDObj must be stored before GetMatProps and DefineDefaultViews,
            ' which both read it; each assignment runs DefineDefaultViews again.
            mySDObj = inSDObj
            myMatProps = mySDObj.GetMatProps()
            DefineDefaultViews()
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Creates one plan view at the cross-section scale (ScaleXsX) and one elevation view per
    ''' qualifying panel at ScaleX. Example: with four panels where panel 2 is too thin, the views
    ''' are "Caption: Panel-1", "Panel-2" and "Panel-3" with IDTags "1", "3" and "4", and panels 1,
    ''' 3 and 4 get IDNames "1", "2" and "3".
    ''' </summary>
    Private Sub DefineDefaultViews()

        Dim aViewNo As Integer
        Dim aScaleX As Double
        Dim aScaleY As Double
        Dim aName As String
        Dim aNum As String
        ' The same zero-sized bounds, line and point are handed to every view created here.
        Dim aBounds As New sBounds3D(0, 0, 0, 0, 0, 0)
        Dim aLine As New sLine3D
        Dim aPt As New sPoint3D
        Dim aDefaultTol As sDetTolWalls
        Dim aNoPanels As Integer
        Dim aCount As Integer
        'define default views of the wall group

        aScaleX = PrefMain.Memb.WallGroup.DefScales.ScaleXsX
        ' Equal X and Y scales keep the views undistorted.
        aScaleY = aScaleX
        AddNewBaseView(GenerateDetItemID(DetItemTypes.BaseView) _
            , Caption & ":Plan" _
            , MemberDetViewTypes.Plan, aScaleX, aScaleY, aBounds, aLine, aPt)

        aScaleX = PrefMain.Memb.WallGroup.DefScales.ScaleX
        aScaleY = aScaleX

        aNoPanels = mySDObj.Panels.Count
        aCount = 0

        aDefaultTol = PrefMain.Tol.Walls 'default tolerance for walls

        For aViewNo = 1 To aNoPanels
            ' All three tests must pass and each is a strict greater-than, so a panel exactly at a
            ' tolerance gets no elevation view; height is tested against the length tolerance
            ' MinLForRebar.
            If mySDObj.Panels(aViewNo).MaxThickness > aDefaultTol.MinTForRebar _
                    And mySDObj.Panels(aViewNo).CLine.Length > aDefaultTol.MinLForRebar _
                    And mySDObj.Panels(aViewNo).Height > aDefaultTol.MinLForRebar Then
                aCount += 1
                aNum = CStr(aCount)
                aName = Caption & ": Panel-" & aNum
                Dim aView As cDetBaseView
                aView = AddNewBaseView(GenerateDetItemID(DetItemTypes.BaseView) _
                                            , aName, MemberDetViewTypes.Elevation, aScaleX, aScaleY, aBounds, aLine, aPt)
                ' IDTag keeps the panel index used to find the panel again, while IDName receives
                ' the sequential view number that GeneratePlanView prints as "Panel-n", so plan
                ' labels match elevation captions.
                aView.IDTag = CStr(aViewNo)
                mySDObj.Panels.Items(aViewNo).IDName = CStr(aCount)
            End If
        Next

        ' Called once all views exist so each is linked back to this detailing object.
        myBaseViews.SetDetObject(Me)
    End Sub

    ''' <summary>
    ''' Always returns a new sBounds2D(0.0#) independent of the panels; the geometric extents come
    ''' from Bounds.
    ''' </summary>
    Public Overrides Function PlaneBounds() As sBounds2D
        Dim aBounds As sBounds2D
        aBounds = New sBounds2D(0.0#)
        Return aBounds
    End Function

    ''' <summary>
    ''' Geometry is drawn before rebars so the rebar overlay is appended to an existing view; for
    ''' plans the order is also needed because GeneratePlanView sets ProjectedBounds, which
    ''' GenerateRebarPlanView reads. Table views receive nothing, and the result is always OK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse

        Select Case inView.ViewType
            Case MemberDetViewTypes.Elevation
                Call GenerateElevationView(inView)
                Call AddRebarsToElevationView(inView, False, True, True)

            Case MemberDetViewTypes.Plan
                Call GeneratePlanView(inView)
                Call AddRebarsToPlanView(inView)

            Case MemberDetViewTypes.Table
        End Select
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Draws one panel's elevation: the outline (quick polygons or the panel's full view), overall
    ''' and segment dimensions derived from the outline bounds, and top and bottom level markers
    ''' with story names and elevations to the left.
    ''' </summary>
    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse

        Dim aView2D As New sView2D("Test")
        Dim i As Integer
        Dim aNoPanels As Integer
        Dim aPanelNo As Integer
        Dim aScaleX As Double
        Dim aScaleY As Double
        Dim aBounds As sBounds2D

        Dim aDimLine As sDimLine2D
        Dim aDimLines As sDimLines2D
        Dim aOffset As Double
        Dim l As Integer
        Dim aNPts As Integer
        Dim aLine As sLine2D
        Dim aLines As sLines2D
        Dim numChar As Integer
        Dim aPoints As sPoints2D
        Dim aText As sTextBox
        Dim aNum As String
        Dim aSNStory As String
        Dim aTopEL As String
        Dim aBotEL As String
        Dim aWSize As Double
        Dim anAnnotations As sAnnotations2D

        aScaleX = inView.ScaleX
        aScaleY = inView.ScaleY
        aNoPanels = mySDObj.Panels.Count()

        ' DefineDefaultViews stored the panel index here; if no panel matches, nothing is drawn
        ' and aBounds keeps its initial value.
        aPanelNo = CInt(inView.IDTag)
        aBounds = New sBounds2D(0.0#)
        'define the annotations

        For i = 1 To aNoPanels
            If i = aPanelNo Then
                ' Quick mode draws only the panel's elevation polygons tagged as wall outline and
                ' grows aBounds from them.
                If myShowQuickEle = True Then
                    Dim aPolys As sPolygons2D
                    aPolys = mySDObj.Panels(i).GetPolygonsInElevation()
                    aPolys.AssignDispTag(RCDetViewItems.WallOL.ToString)
                    aView2D.Areas.Add(aPolys)
                    aPolys.UpdateBounds(aBounds)
                Else
                    ' FinalizeView must run before Bounds is read so the bounds cover the finished
                    ' panel view.
                    Dim aView As sView2D
                    aView = mySDObj.Panels(i).GenerateElevationView()
                    aView.FinalizeView()
                    aBounds = aView.Bounds
                    aView2D.Add(aView)
                End If
                Exit For
            End If
        Next

        'define lines for dim
        aDimLines = New sDimLines2D(0)
        ' The overall height dimension sits 18 units left of the outline; segment dimensions use
        ' 12, so they fall between the outline and the overall dimension.
        aOffset = 18.0#
        Dim aMinX, aMaxX, aMinY, aMaxY As Double


        aMinX = aBounds.MinX
        aMinY = aBounds.MinY
        aMaxX = aBounds.MaxX
        aMaxY = aBounds.MaxY
        aPoints = New sPoints2D()
        ' Overall sizes are formatted as XSSize, whereas segment lengths below use the Length
        ' type.
        aNum = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(aMaxY - aMinY), DataTypes.XSSize)

        aDimLine = New sDimLine2D(aNum, aMinX - aOffset, aMinY, aMinX - aOffset, aMaxY)
        aDimLine.DispTag = RCDetViewItems.SlabXSDim.ToString
        aDimLines.Add(aDimLine)

        If myShowEleDims Then
            aNum = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(aMaxX - aMinX), DataTypes.XSSize)
            aDimLine = New sDimLine2D(aNum, aMinX, aMaxY + aOffset, aMaxX, aMaxY + aOffset)
            aDimLine.DispTag = RCDetViewItems.SlabXSDim.ToString
            aDimLines.Add(aDimLine)

            'add rebar dimension line
            aPoints = aView2D.Areas.GetUniquePoints()

            aOffset = 12.0#
            ' Points are sorted by X and their Y set to 0, so points sharing an X become equal and
            ' RemoveDuplicates leaves one per distinct X station.
            aPoints.SortByCordinate("X")
            aNPts = aPoints.Count()
            For l = 1 To aNPts
                aPoints.Points(l).Y = 0.0#
            Next
            aPoints.RemoveDuplicates()
            aNPts = aPoints.Count
            ' More than two stations are needed, since with only two the overall width dimension
            ' already covers the span; example: stations 0, 36 and 120 give dimensions of 36 and
            ' 84.
            If aNPts > 2 Then
                Dim aVal As Double
                For l = 1 To aNPts - 1
                    aVal = System.Math.Abs(aPoints(l + 1).X - aPoints(l).X)
                    ' Gaps of 12 or less are not dimensioned; example: stations 0, 10 and 120 give
                    ' only the 110 dimension.
                    If aVal > 12.0# Then
                        aNum = cApp.WorkUnits.ConvertUnitAndFormatNumber(aVal, DataTypes.Length)
                        aDimLine = New sDimLine2D(aNum, aPoints(l).X, aMaxY + aOffset, aPoints(l + 1).X, aMaxY + aOffset)
                        aDimLine.DispTag = RCDetViewItems.WallDim.ToString
                        aDimLines.Add(aDimLine)
                    End If
                Next
            End If
        End If
        'add wall dimension line
        aPoints = aView2D.Areas.GetUniquePoints()
        ' Same approach for the vertical segment dimensions: X is set to 0, distinct Y
        ' stations are kept, and the dimensions are placed 12 units left of the outline.

        aOffset = 12.0#
        ' Unlike the horizontal segments, these vertical segment dimensions are added whether or
        ' not myShowEleDims is set.
        aPoints.SortByCordinate("Y")
        aNPts = aPoints.Count()
        For l = 1 To aNPts
            aPoints.Points(l).X = 0.0#
        Next
        aPoints.RemoveDuplicates()
        aNPts = aPoints.Count
        If aNPts > 2 Then
            Dim aVal As Double
            For l = 1 To aNPts - 1
                aVal = System.Math.Abs(aPoints(l + 1).Y - aPoints(l).Y)
                If aVal > 12.0# Then
                    aNum = cApp.WorkUnits.ConvertUnitAndFormatNumber(aVal, DataTypes.Length)
                    ' Placed at aMinX - 12, inside the overall height dimension at aMinX - 18.
                    aDimLine = New sDimLine2D(aNum, aMinX - aOffset, aPoints(l).Y, aMinX - aOffset, aPoints(l + 1).Y)
                    aDimLine.DispTag = RCDetViewItems.WallDim.ToString
                    aDimLines.Add(aDimLine)
                End If
            Next
        End If

        aView2D.DimLines.Add(aDimLines)

        aLines = New sLines2D(0)
        anAnnotations = New sAnnotations2D
        ' Text size in inches, scaled by the view's ScaleX and 0.9, serves as an estimated width
        ' per character for sizing the level marker lines.
        aWSize = cApp.CurrentTextSizeInInch
        aSNStory = DetModel.StoryName(mySDObj.Panels(aPanelNo).StoryID)
        aTopEL = "(EL. " & cApp.WorkUnits.ConvertUnitAndFormatNumber(aMaxY, DataTypes.Length) & ")"
        ' The elevation labels use the outline bounds, so they show the panel's own Y
        ' coordinates.
        aBotEL = "(EL. " & cApp.WorkUnits.ConvertUnitAndFormatNumber(aMinY, DataTypes.Length) & ")"
        'add text for top story num
        aWSize *= inView.ScaleX * 0.9
        ' numChar stays 0 when the story name is empty, leaving the width to the elevation labels
        ' or the 8-character minimum.
        If aSNStory <> "" Then
            numChar = aSNStory.Length
        End If
        ' The marker width uses the longest of the story name, 80% of each elevation label and 8
        ' characters; example: a 12-character label gives CInt(9.6) = 10, which beats a
        ' 2-character story name and the minimum of 8.
        numChar = Max(numChar, CInt(aBotEL.Length * 0.8))
        numChar = Max(numChar, CInt(aTopEL.Length * 0.8))
        numChar = Max(numChar, 8)
        ' The marker line ends exactly at the outline's left edge and extends leftward by the
        ' estimated text width; aMinX is overwritten, so later code sees the marker's left end,
        ' not the outline's edge.
        aMinX = aMinX - aWSize * numChar
        aMaxX = aMinX + aWSize * numChar
        aLine = New sLine2D(aMinX, aMaxY, aMaxX, aMaxY)
        aLine.DispTag = RCDetViewItems.WallEle.ToString
        aLines.Add(aLine)
        ' The line's midpoint anchors two labels, the story name tagged StoryID and the elevation
        ' tagged StoryLevel, and a level symbol is placed on the same line.
        aText = New sTextBox(aSNStory, aLine.GetMidPoint)
        aText.DisplayTag = RCDetViewItems.StoryID.ToString
        anAnnotations.Add(aText)
        aText.Text = aTopEL
        aText.RefPoint = aLine.GetMidPoint
        aText.DisplayTag = RCDetViewItems.StoryLevel.ToString
        anAnnotations.Add(aText)
        Dim aSymbol As sSymbol2D
        aSymbol = New sSymbol2D(Symbol2DTypes.LevelSymbol, "", aLine)
        aSymbol.DisplayTag = RCDetViewItems.WallDim.ToString
        anAnnotations.Add(aSymbol)

        ' The bottom marker is labelled with the story name for StoryID + 1, while the top marker
        ' uses StoryID.
        aSNStory = DetModel.StoryName(mySDObj.Panels(aPanelNo).StoryID + 1)
        aLine = New sLine2D(aMinX, aMinY, aMaxX, aMinY)
        aLine.DispTag = RCDetViewItems.WallEle.ToString
        aLines.Add(aLine)
        aText = New sTextBox(aSNStory, aLine.GetMidPoint)
        aText.DisplayTag = RCDetViewItems.StoryID.ToString
        anAnnotations.Add(aText)
        aText.Text = aBotEL
        aText.RefPoint = aLine.GetMidPoint
        aText.DisplayTag = RCDetViewItems.StoryLevel.ToString
        anAnnotations.Add(aText)
        aSymbol = New sSymbol2D(Symbol2DTypes.LevelSymbol, "", aLine)
        aSymbol.DisplayTag = RCDetViewItems.WallDim.ToString
        anAnnotations.Add(aSymbol)

        aView2D.Lines.Add(aLines)
        aView2D.Annotations.Add(anAnnotations)
        aView2D.Caption.MainText = inView.Caption
        aView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        ' This replaces the view's drawing; rebar call-outs are appended afterwards through
        ' AddToView2D.
        inView.View2D = aView2D
    End Function

    ''' <summary>
    ''' Draws the whole group in plan: the outline from the design object, panel centre lines, panel
    ''' labels, endpoint chain dimensions along X and Y and a thickness dimension on each panel, all
    ''' shifted so the combined outline's minimum corner is at the origin.
    ''' </summary>
    Private Function GeneratePlanView(ByVal inView As cDetBaseView) As FunctionResponse

        Dim aView2D As New sView2D("Test")
        Dim i As Integer
        Dim aNoPanels As Integer
        Dim aScaleX As Double
        Dim aScaleY As Double
        Dim aBounds As sBounds2D
        Dim aDimLines As sDimLines2D
        Dim aOffset As Double
        Dim l As Integer
        Dim aLines As sLines2D
        Dim aNBound As Integer
        Dim aPoints As sPoints2D
        Dim aDefaultTol As sDetTolWalls

        aScaleX = inView.ScaleX
        aScaleY = inView.ScaleY
        Dim aPolys As sPolygons2D
        aPolys = mySDObj.GetCombinedPolygonsInPlan(mySDObj.ZOffset)
        aBounds = New sBounds2D(0.0#)
        aPolys.UpdateBounds(aBounds)
        ' ProjectedBounds holds unshifted coordinates; GenerateRebarPlanView and
        ' GenerateRebarJointView subtract its minimum so their bars line up with the shifted plan.
        ProjectedBounds = aBounds

        aNoPanels = mySDObj.Panels.Count()

        aView2D = mySDObj.GeneratePlanView()
        aView2D.Move(-aBounds.MinX, -aBounds.MinY)

        ' The centre lines are adjusted at both ends by the general ObjShrink tolerance before
        ' being tagged as wall centre lines.
        aOffset = PrefMain.Tol.Gen.ObjShrink
        aDefaultTol = PrefMain.Tol.Walls 'default tolerance for walls

        aLines = New sLines2D(aNoPanels) 'stores the center lines
        For i = 1 To aNoPanels
            aLines(i) = mySDObj.Panels(i).CLine
            aLines.Lines(i).ExpandShrink(aOffset, aOffset, False)
        Next
        aLines.AssignDispTag(RCDetViewItems.WallCL.ToString)
        aLines.Move(-aBounds.MinX, -aBounds.MinY)
        aView2D.Lines.Add(aLines)

        ' With a single panel no label is drawn; the caption gets " (Panel-1)" instead.
        If aNoPanels > 1 Then
            'add lines for the wall panels
            For i = 1 To aNoPanels
                If mySDObj.Panels(i).CLine.Length > aDefaultTol.MinLForRebar _
                    And mySDObj.Panels(i).MaxThickness > aDefaultTol.MinTForRebar _
                    And mySDObj.Panels(i).Height > aDefaultTol.MinLForRebar Then
                    Dim aNo As String
                    Dim aT As Double
                    Dim aPt As sPoint2D
                    Dim aAngle As Double

                    ' The label sits half the thickness plus 6 off the centre line, 60% along it
                    ' and rotated to its angle; example: an 8-unit-thick panel gets its label 10
                    ' units off.
                    aT = mySDObj.Panels(i).MaxThickness / 2.0 + 6

                    aLines(i) = aLines.Lines(i).GetOffsetLine(-aT)
                    aPt = aLines(i).GetPointAtXFraction(0.6)
                    aAngle = aLines(i).AngleDeg()

                    Dim aText As sTextBox
                    ' Same three tests as DefineDefaultViews, so only panels that got an elevation
                    ' view are labelled, using the IDName assigned there.
                    aText = New sTextBox("Panel-" & mySDObj.Panels(i).IDName, aPt, aAngle)
                    aText.DispTag = RCDetViewItems.WallNo.ToString
                    aView2D.Annotations.Add(aText)
                End If
            Next
        End If
        'add dimension line
        aOffset = 15.0#
        aDimLines = New sDimLines2D(0)
        Dim aString As String
        Dim aVal As Double
        Dim aDimLine As sDimLine2D
        Dim aDY As Double
        Dim j As Integer
        aPoints = New sPoints2D()
        ' Horizontal chain dimensions sit 15 above the shifted outline's top edge; vertical ones
        ' sit at x = -15, left of the outline.
        aDY = aBounds.Height + aOffset

        ' Each panel fills two 1-based slots with its centre-line endpoints, j starting at 0;
        ' example: panel 1 fills slots 1 and 2, panel 2 fills slots 3 and 4.
        aNBound = aNoPanels * 2
        aPoints = New sPoints2D(aNBound)
        For i = 1 To aNoPanels
            j = j + 2
            aPoints(j - 1) = mySDObj.Panels(i).CLine.Pt1
            aPoints(j) = mySDObj.Panels(i).CLine.Pt2
        Next

        aPoints.Move(-aBounds.MinX, -aBounds.MinY)

        ' Endpoints shared where panels meet collapse to one point, so a joint gives one dimension
        ' station.
        aPoints.RemoveDuplicates()
        aNBound = aPoints.Count()

        ' The same points are chained once sorted by X and once by Y, skipping gaps at or below
        ' MinLForDim; example: if MinLForDim were 1, X stations 0, 0.5 and 240 would give only the
        ' 239.5 dimension.
        If aNBound > 1 Then
            aPoints.SortByCordinate("X")
            For l = 1 To aNBound - 1
                aVal = System.Math.Abs(aPoints(l + 1).X - aPoints(l).X) 'compute the distance between pts
                If aVal > aDefaultTol.MinLForDim Then
                    aString = cApp.WorkUnits.ConvertUnitAndFormatNumber(aVal, DataTypes.Length)
                    aDimLine = New sDimLine2D(aString, aPoints(l).X, aDY, aPoints(l + 1).X, aDY)
                    aDimLine.DispTag = RCDetViewItems.SlabXSDim.ToString
                    aDimLines.Add(aDimLine)
                End If
            Next
            aPoints.SortByCordinate("Y")
            For l = 1 To aNBound - 1
                aVal = System.Math.Abs(aPoints(l + 1).Y - aPoints(l).Y) 'compute the distance between pts
                If aVal > aDefaultTol.MinLForDim Then
                    aString = cApp.WorkUnits.ConvertUnitAndFormatNumber(aVal, DataTypes.Length)
                    aDimLine = New sDimLine2D(aString, -aOffset, aPoints(l).Y, -aOffset, aPoints(l + 1).Y)
                    aDimLine.DispTag = RCDetViewItems.SlabXSDim.ToString
                    aDimLines.Add(aDimLine)
                End If
            Next
        End If

        'add the thickness dimension for all walls
        For i = 1 To aNoPanels
            ' Uses MinLForDim for length rather than MinLForRebar, so a panel without an elevation
            ' view can still get a thickness dimension.
            If mySDObj.Panels(i).CLine.Length > aDefaultTol.MinLForDim _
                        And mySDObj.Panels(i).MaxThickness > aDefaultTol.MinTForRebar Then
                Dim aT, aX, aY, aAngle As Double
                Dim aPt As sPoint2D
                Dim aLine As sLine2D
                Dim aStr As String
                aT = mySDObj.Panels(i).MaxThickness / 2
                ' A line of full thickness centred on the origin is rotated by -(angle + 90)
                ' degrees to lie across the panel, then moved to the point 20% along the shifted
                ' centre line.
                aLine = New sLine2D(-aT, 0, aT, 0)
                aAngle = mySDObj.Panels(i).CLine.AngleDeg()
                aLine.Rotate(-(aAngle + 90))
                aPt = mySDObj.Panels(i).CLine.GetPointAtXFraction(0.2)
                aPt.Move(-aBounds.MinX, -aBounds.MinY)
                aLine.Move(aPt.X, aPt.Y)
                aStr = cApp.WorkUnits.ConvertUnitAndFormatNumber(aT * 2, DataTypes.XSSize)
                aDimLine = New sDimLine2D(aStr, aLine.Pt1.X, aLine.Pt1.Y, aLine.Pt2.X, aLine.Pt2.Y)
                aDimLine.DispTag = RCDetViewItems.SlabXSDim.ToString
                aDimLines.Add(aDimLine)
            End If
        Next
        aView2D.DimLines.Add(aDimLines)

        ' Finalized and bounded only after all items, dimensions included, have been added.
        aView2D.FinalizeView()
        aView2D.ComputeBounds()
        aView2D.ScaleX = aScaleX
        aView2D.ScaleY = aScaleY
        If aNoPanels = 1 Then
            aView2D.Caption.MainText = inView.Caption & " (Panel-1)"
        Else
            aView2D.Caption.MainText = inView.Caption
        End If
        aView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = aView2D
    End Function

    ''' <summary>
    ''' inShowAllBars chooses the builder and the top and bottom flags are passed through; the
    ''' result is appended to the view's existing drawing.
    ''' </summary>
    Private Function AddRebarsToElevationView(ByVal inView As cDetBaseView, _
        ByVal inShowAllBars As Boolean, _
        ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As FunctionResponse

        Dim aView2D As sView2D

        If inShowAllBars = True Then
            aView2D = GenerateAllRebarEleView(inView, inAddTopBars, inAddBotBars)
        Else
            aView2D = GenerateRebarEleView(inView, inAddTopBars, inAddBotBars)
        End If
        inView.AddToView2D(aView2D)
    End Function

    Private Function AddRebarsToPlanView(ByVal inView As cDetBaseView) As FunctionResponse

        Dim aView2D As sView2D

        aView2D = GenerateRebarPlanView(inView)
        inView.AddToView2D(aView2D)
    End Function

    ''' <summary>
    ''' Initializes the schedule, then assigns bar marks with the parent as context to each
    ''' extension of each horizontal rebar and then each vertical rebar; an exception from one bar
    ''' is swallowed so the remaining bars are still marked.
    ''' </summary>
    Private Function GenerateRebarSchedule() As FunctionResponse
        Dim i, j, k, m As Integer
        Dim aNBars, aNRebars As Integer
        Dim aDO As cDetailedObject
        InitializeRebarSchedule()
        aDO = Parent
        'first configure the horizontal rebars
        aNRebars = myPanelHorRebarEC.Count()
        For i = 1 To aNRebars
            aNBars = myPanelHorRebarEC.Items(i).Exts.Count()
            For j = 1 To aNBars
                Try
                    myPanelHorRebarEC.Items(i).Exts(j).AssignBarMark(aDO, 1)
                Catch ex As Exception

                End Try
            Next
        Next

        'now configure the vertical bars
        aNRebars = myPanelVerRebarEC.Count()
        For i = 1 To aNRebars
            aNBars = myPanelVerRebarEC.Items(i).Exts.Count()
            For j = 1 To aNBars
                Try
                    myPanelVerRebarEC.Items(i).Exts(j).AssignBarMark(aDO, 1)
                Catch ex As Exception

                End Try
            Next
        Next

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Collects the horizontal and vertical rebar call-outs stored at this view's panel index, sets
    ''' per-line tags, then applies a collection tag: FF for horizontal and NF for vertical.
    ''' </summary>
    Private Function GenerateRebarEleView(ByVal inView As cDetBaseView, _
        ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D

        Dim aStartIDNo As Integer
        Dim aNoPanels As Integer
        Dim aView2D As sView2D
        Dim i As Integer
        Dim aBounds As sBounds2D
        Dim aPanelNo As Integer
        Dim aCos As sLineDotCalls

        ' Sets the shared CurrentDetObj to this object before the call-outs are tagged.
        CurrentDetObj = Me
        aNoPanels = mySDObj.Panels.Count()
        aPanelNo = CInt(inView.IDTag)
        aBounds = New sBounds2D(0.0#)
        aView2D = New sView2D("Temp")

        'add horizontal bars
        For i = 1 To aNoPanels
            If i = aPanelNo Then
                aCos = myPanelHorRebarEC.Item(i).Calls
                AssignDispTagToBars(aCos)
                aCos.AssignDispTag(RCDetViewItems.RebarWallEleFF.ToString)
                aView2D.RebarCalls.Add(aCos)                                  'add the rebars for the specified wall within the view box
                Exit For
            End If
        Next
        'add vertical bars
        For i = 1 To aNoPanels
            If i = aPanelNo Then
                aCos = myPanelVerRebarEC.Item(i).Calls
                AssignDispTagToBars(aCos)
                aCos.AssignDispTag(RCDetViewItems.RebarWallEleNF.ToString)
                aView2D.RebarCalls.Add(aCos)
                Exit For
            End If
        Next
        Return aView2D

    End Function

    ''' <summary>
    ''' Maps each polyline Tag of "NF" to the near-face layer and every other value, "FF" and empty
    ''' included, to the far-face layer; with Option Compare Text the match ignores case. Each
    ''' call-out gets the elevation call-out tag.
    ''' </summary>
    Private Sub AssignDispTagToBars(ByRef inCos As sLineDotCalls)
        Dim i, j As Integer
        For i = 1 To inCos.Count
            For j = 1 To inCos.Items(i).Lines.Count
                Dim aStr As String = inCos.Items(i).Lines.PLines(j).Tag
                If aStr = "NF" Then
                    inCos.Items(i).Lines.PLines(j).DispTag = RCDetViewItems.RebarWallEleNF.ToString
                ElseIf aStr = "FF" Then
                    inCos.Items(i).Lines.PLines(j).DispTag = RCDetViewItems.RebarWallEleFF.ToString
                Else
                    inCos.Items(i).Lines.PLines(j).DispTag = RCDetViewItems.RebarWallEleFF.ToString
                End If
            Next
            inCos.Items(i).CallOut.DispTag = RCDetViewItems.RebarWallEleCall.ToString
        Next
    End Sub

    ''' <summary>
    ''' For each panel near the group's level, generates horizontal bars as lines and vertical bars
    ''' as dots in panel-local coordinates, rotates them by the negative centre-line angle and moves
    ''' them to the centre line's start minus the ProjectedBounds minimum so they sit on the shifted
    ''' plan.
    ''' </summary>
    Private Function GenerateRebarPlanView(ByVal inView As cDetBaseView) As sView2D

        Dim aStartIDNo As Integer
        Dim aNoPanels As Integer
        Dim aView2D As sView2D 'view to be generated
        Dim i As Integer
        Dim aBounds As sBounds2D
        Dim aPX, aPY As Double
        Dim aNBars As Integer 'total bars of the selected wall
        Dim aNRebars As Integer 'total rebars
        Dim aCos As sLineDotCalls
        Dim aCo As sLineDotCall

        CurrentDetObj = Me
        aNoPanels = mySDObj.Panels.Count()
        aView2D = New sView2D("Temp")

        aPX = ProjectedBounds.MinX
        aPY = ProjectedBounds.MinY

        For i = 1 To aNoPanels
            Dim aAngle As Double
            Dim aLine As sLine2D
            Dim aCos1, aCos2 As sLineDotCalls
            Dim aCall1, aCall2 As sEDRebarExtCall
            Dim j, k As Integer
            aLine = mySDObj.Panels(i).CLine
            aAngle = aLine.AngleDeg()
            'add horizontal bars
            If Abs(mySDObj.Panels(i).ZOffset - mySDObj.ZOffset) < 12 Then 'only show in plan those loc within 12 inches difference

                aCall1 = mySDObj.Panels(i).DetQuadsHor.GenerateRebarCallsInPlan()
                aCos1 = aCall1.Calls
                aCos1.Rotate(-aAngle)
                aCos1.Move(aLine.Pt1.X - aPX, aLine.Pt1.Y - aPY)

                For j = 1 To aCos1.Count
                    ' Only the first polyline of each horizontal call gets the per-line tag here.
                    aCos1.Items(j).Lines.PLines(1).DispTag = RCDetViewItems.RebarWallXSEle.ToString
                    aCos1.Items(j).CallOut.DispTag = RCDetViewItems.RebarWallXSCall.ToString
                Next
                aCos1.AssignDispTag(RCDetViewItems.RebarWallXSEle.ToString)
                aView2D.RebarCalls.Add(aCos1)

                'add vertical bars

                aCall2 = mySDObj.Panels(i).DetQuadsVer.GenerateRebarCallsInPlan()
                aCos2 = aCall2.Calls
                aCos2.Rotate(-aAngle)
                aCos2.Move(aLine.Pt1.X - aPX, aLine.Pt1.Y - aPY)
                For k = 1 To aCos2.Count
                    aCos2.Items(k).Dots.AssignDispTag(RCDetViewItems.RebarWallXSXs.ToString)
                    aCos2.Items(k).CallOut.DispTag = RCDetViewItems.RebarWallXSCall.ToString
                Next
                aCos2.AssignDispTag(RCDetViewItems.RebarWallXSXs.ToString)
                aView2D.RebarCalls.Add(aCos2)
            End If
        Next

        Return aView2D
    End Function

    ''' <summary>
    ''' Places joint bars for Closed joints: dots spread across the first leg's thickness less 2
    ''' units of cover per face, with a call-out carrying the joint's bar designation, then rotated
    ''' to the joint's base line and shifted to plan coordinates. Example: a 10-unit leg gives a bar
    ''' width of 6.
    ''' </summary>
    Private Function GenerateRebarJointView(ByVal inView As cDetBaseView) As sView2D

        Dim aNoPanels As Integer
        Dim aView2D As sView2D
        Dim i As Integer
        Dim aBounds As sBounds2D
        Dim aCO As sCallOut2D
        Dim aDotDia As Double
        Dim aAngle, aPX, aPY As Double
        Dim aDots As sPoints2D
        Dim aCoDX As Double
        Dim aCoDY As Double
        Dim aNBars As Integer
        Dim aLeg As sWallJointLeg
        Dim aJoints() As sWallJoint
        Dim aMaxIDNo As Integer
        Dim aSWY As Double
        Dim aConcCov As Double
        Dim aBarSlot As sSDXSBarSlots
        Dim aParentLine As sLineDotCall
        Dim aCenter As sPoint2D

        aNoPanels = mySDObj.Panels.Count()
        aView2D = New sView2D("Temp")

        aJoints = GenerateJoints()

        ' The loop runs from 1 to the upper bound, so element 0 of the joint array is never drawn.
        aMaxIDNo = aJoints.GetUpperBound(0)

        aPX = ProjectedBounds.MinX
        aPY = ProjectedBounds.MinY
        aCoDX = 6.0#
        aCoDY = 6.0#

        aSWY = 2.0
        aConcCov = 2.0

        For i = 1 To aMaxIDNo
            aNBars = aJoints(i).NBars
            aSWY = aJoints(i).BarDia * 2
            aDotDia = aJoints(i).BarDia
            Select Case aJoints(i).JointType
                ' Closed has an empty body, so control leaves the Select and reaches the drawing
                ' code; every other type jumps to NextI.
                Case WallJointTypes.Closed
                Case WallJointTypes.Bend90
                    GoTo NextI
                Case Else
                    GoTo NextI
            End Select
            Dim aT As Double
            Dim aNDots As Integer
            Dim j As Integer
            aT = aJoints(i).Legs(1).Thickness - aConcCov * 2
            ' The bar-slot layout takes the clear width, the joint's bar count and twice the bar
            ' diameter; rotating 90 degrees turns it to run across the leg.
            aBarSlot = New sSDXSBarSlots(aT, aNBars, aSWY)
            aBarSlot.Rotate(90)
            aDots = aBarSlot.Slots
            aNDots = aBarSlot.Slots.Count
            For j = 1 To aNDots
                aDots.Points(j).Dia = aDotDia
            Next
            ' The callout text is the joint's own bar designation.
            aCO = New sCallOut2D(aJoints(i).BarDesig, 0, -aT / 2, aCoDX, aT / 2 + aCoDY)
            aCO.DispTag = RCDetViewItems.RebarWallXSCall.ToString

            aDots.AssignDispTag(RCDetViewItems.RebarWallXSXs.ToString)
            aParentLine = New sLineDotCall(aCO, aDots)
            ' Shifted in X by the cover plus one bar diameter before rotation, so the offset is
            ' measured along the base line from its start point.
            aParentLine.Move(aConcCov + aDotDia, 0)
            aAngle = aJoints(i).BaseLine.AngleDeg()
            aPX = aJoints(i).BaseLine.Pt1.X - ProjectedBounds.MinX
            aPY = aJoints(i).BaseLine.Pt1.Y - ProjectedBounds.MinY
            aParentLine.Rotate(aAngle)
            aParentLine.Move(aPX, aPY)
            aView2D.RebarCalls.Add(aParentLine)
NextI:
        Next
        Return aView2D
    End Function

    Private Function GenerateAllRebarEleView(ByVal inView As cDetBaseView, _
        ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D


    End Function

#End Region

#Region " Overrides from the base class "

    ''' <summary>
    ''' Covers only the panel centre lines in X and Y, so wall thickness is not included, and both Z
    ''' limits equal the group's ZOffset.
    ''' </summary>
    Public Overrides Function Bounds() As sBounds3D
        Dim aBounds As sBounds2D
        Dim aBounds3D As sBounds3D
        Dim i As Integer

        aBounds = New sBounds2D(0.0#)
        For i = 1 To mySDObj.Panels.Count
            mySDObj.Panels(i).CLine.UpdateBounds(aBounds)
        Next
        aBounds3D = New sBounds3D(aBounds.MinX, aBounds.MinY, mySDObj.ZOffset, aBounds.MaxX, aBounds.MaxY, mySDObj.ZOffset)
        Return aBounds3D
    End Function

#End Region

End Class
