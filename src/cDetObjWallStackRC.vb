' Builds the elevation drawings for a wall made of stacked panels, with the panels' rebar shown
' either as callouts or as plain bar lines. Assigning SDWallObject splits the panels into
' elevation views that each fit the drawing height, and records each view's panel numbers as a
' space-separated list in its Tag. GenerateNewView later reads that Tag to draw those panels with
' their height dimensions and story-level markers, then adds the rebar. Panels are shifted
' vertically by their ZOffset, so outlines and bar lines stay aligned. The 3D bounds come from the
' stack's base line and lowest panel, and the rebar cage and OpenGL rendering come from the
' inherited global mesh.
Option Compare Text
Imports System.Math

Partial Public Class cDetObjWallStackRC
	Inherits cDetObjectWall
	''' <summary>
	''' The stack being drawn. Its Panels collection is indexed from 1, and each panel's ZOffset is
	''' the vertical shift applied to it in the elevation.
	''' </summary>
	Private mySDObj As sEDWallPanelStack
	''' <summary>
	''' Rebar call sets for the vertical bars, one per panel, read by GenerateRebarEleView by panel
	''' number and bar-marked by GenerateRebarSchedule.
	''' </summary>
	Private myPanelVerRebarEC As sEDRebarExtCalls
	Private myPanelHorRebarEC As sEDRebarExtCalls
	''' <summary>
	''' Starts False. When True, GenerateElevationView draws only each panel's outline polygons
	''' instead of its full generated elevation view.
	''' </summary>
	Private myShowQuickEle As Boolean = False


#Region "Construction Destruction Initialization"
	Public Sub New()
		MyBase.New()
		XMLTag = "DetObjWallStackRC"
	End Sub
	Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
		MyBase.New
		XMLTag = "DetObjWallStackRC"
		IDName = inIDName
		MemberType = inType
	End Sub
#End Region
#Region "SDObj Binding"
	Public Property SDWallObject() As sEDWallPanelStack
		Get
			Return mySDObj
		End Get
		Set(ByVal Value As sEDWallPanelStack)
			mySDObj = Value
			' Views are built straight from the new stack, so mySDObj must be assigned before
			' DefineDefaultViews runs, because that method reads it.
			DefineDefaultViews()
		End Set
	End Property
	''' <summary>
	''' Creates one set of Elevation views and then one set of ElevationAllBars views. Each set
	''' packs consecutive panels into a view while the scaled running height stays below the usable
	''' sheet height.
	''' </summary>
	Private Sub DefineDefaultViews() 
		'Add Defulat Elevation Views
		Dim aViewIndex, aTotalStories, aPanelIndex As Integer
		Dim aScaleX, aScaleY As Double
		Dim aViewName As String
		Dim aHeight, aDrawingHeight As Double
		Dim aObjLine As New sLine3D
		Dim aObjLocali As New sPoint3D
		Dim aViewBounds As New sBounds3D(0, 0, 0, 0, 0, 0)
		
		aScaleX = cAppDet.PrefMain.Memb.WallStack.DefScales.ScaleX 
		aScaleY = aScaleX
		aTotalStories = cAppDet.PrefMain.Memb.WallStack.DefScales.NoOfXS
		
		aDrawingHeight = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 4
			
		Dim aPanelCount As Integer 
		aPanelCount = mySDObj.Panels.Count
		aViewIndex = 0
		If aPanelCount > 0 Then
			' When the whole scaled stack is taller than the usable height, more views are
			' expected, so the first view gets a "-1" suffix.
			If (mySDObj.Height / aScaleY) > aDrawingHeight Then
				aViewName = Caption & ":Elevation-" & "1"
			Else
				aViewName = Caption & ":Elevation"
			End If
			AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
				aViewName, MemberDetViewTypes.Elevation, aScaleX, aScaleY, aViewBounds, aObjLine, aObjLocali, "")
			BaseViews(aViewIndex).Tag = "1"
			aHeight = mySDObj.Panels(1).Height / aScaleY
			' Example: usable height 20, scale 10, panel heights 80, 90 and 70 give 8, 17 and then
			' 24. The first view's Tag becomes "1 2", and panel 3 starts a new view tagged "3"
			' with a running height of 7. Panel 1 always lands in the first view, even if it is
			' taller than the usable height on its own.
			For aPanelIndex = 2 To aPanelCount
				aHeight = aHeight + mySDObj.Panels(aPanelIndex).Height / aScaleY
				If aHeight < aDrawingHeight Then
					BaseViews(aViewIndex).Tag = BaseViews(aViewIndex).Tag.ToString & " " & aPanelIndex.ToString
				Else
					aViewName = Caption & ":Elevation-" & (aViewIndex + 2).ToString
					AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
						aViewName, MemberDetViewTypes.Elevation, aScaleX, aScaleY, aViewBounds, aObjLine, aObjLocali, "")
					aHeight = mySDObj.Panels(aPanelIndex).Height / aScaleY
					aViewIndex = aViewIndex + 1
					BaseViews(aViewIndex).Tag = aPanelIndex.ToString
				End If
			Next
			'Add Defulat Elevation with all Bars Views
			aViewIndex = BaseViews.Count
			' aViewIndex was just set to BaseViews.Count, which is the index this call appends at.
			' This first all-bars view reuses whatever name the elevation pass left in aViewName.
			AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), aViewName, MemberDetViewTypes.ElevationAllBars, _
				aScaleX, aScaleY, aViewBounds, aObjLine, aObjLocali, "")
			BaseViews(aViewIndex).Tag = "1"
			aHeight = mySDObj.Panels(1).Height / aScaleY
			For aPanelIndex = 2 To aPanelCount
				aHeight = aHeight + mySDObj.Panels(aPanelIndex).Height / aScaleY
				If aHeight < aDrawingHeight Then
					BaseViews(aViewIndex).Tag = BaseViews(aViewIndex).Tag.ToString & " " & aPanelIndex.ToString
				Else
					aViewName = Caption & ":Elevation-" & (aViewIndex + 2).ToString
					AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
						aViewName, MemberDetViewTypes.ElevationAllBars, aScaleX, aScaleY, aViewBounds, aObjLine, aObjLocali, "")
					aHeight = mySDObj.Panels(aPanelIndex).Height / aScaleY
					aViewIndex = aViewIndex + 1
					BaseViews(aViewIndex).Tag = aPanelIndex.ToString
				End If
			Next
		End If
		' Runs even when the stack has no panels and no views were added.
		myBaseViews.SetDetObject(Me) 
	End Sub
#End Region
	Public Overrides Function PlaneBounds() As sBounds2D
		Return New sBounds2D(0.0)
	End Function
	''' <summary>
	''' Both elevation types draw the tagged panels first. They differ only in whether the rebar is
	''' shown as callouts (Elevation) or as every bar line (ElevationAllBars).
	''' </summary>
	Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
		Select Case inView.ViewType
			Case MemberDetViewTypes.Elevation 	
				GenerateElevationView(inView)
				AddRebarsToElevationView(inView, False, True, True) 	
			Case MemberDetViewTypes.ElevationAllBars
				GenerateElevationView(inView)
				AddRebarsToElevationView(inView, True, True, True) 	
			' Tendon, section and table views draw nothing here, yet still return OK.
			Case MemberDetViewTypes.ElvationTendonCurve 		'Elevation Curve of the post tension or draped tendon
			Case MemberDetViewTypes.Section 
			Case MemberDetViewTypes.SectionNoBars
			Case MemberDetViewTypes.Table 
		End Select
		Return FunctionResponse.OK
	End Function

	''' <summary>
	''' Draws each panel named in inView.Tag, shifted by its ZOffset. Beside each panel it adds a
	''' height dimension and a story-level line with its name, elevation text and level symbol, then
	''' assigns the result to inView.View2D.
	''' </summary>
	Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse
		Dim aView2D As New sView2D("Test")
		Dim i, aStoryCount, aPanelIndex As Integer
		Dim aVOS, aHOS, aOffset As Double
		Dim aDimLines As sDimLines2D
		Dim aStoryHeight, aSum As Double
		Dim aFoundungBotLine As sLines2D
		Dim aCaptions As sAnnotations2D
		
		aHOS = inView.ScaleX 
		aVOS = inView.ScaleY 
		aStoryCount = mySDObj.Panels.Count
		Dim aArrString As String()
		Dim aArrLength As Integer 
		aStoryHeight = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits 
	
		aSum = 0
		' The Tag holds 1-based panel numbers separated by single spaces, as written by
		' DefineDefaultViews. Each token is converted with CInt.
		aArrString = CStr(inView.Tag).Split(" ".ToCharArray)
		aArrLength = aArrString.GetUpperBound(0)
		' The outer loop runs over panel numbers, so panels are drawn in ascending order whatever
		' the order of the Tag.
		For i = 1 To aStoryCount
			For aPanelIndex = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then
					Dim aBounds2D As sBounds2D = New sBounds2D(0.0)
					aOffset = mySDObj.Panels.Item(i).ZOffset
					If myShowQuickEle Then
						Dim aPLines As sPolygons2D
						aPLines = mySDObj.Panels.Item(i).GetPolygonsInElevation
						aPLines.AssignDispTag(RCDetViewItems.WallOL.ToString)
						' In both branches the bounds are taken before the move by ZOffset, which
						' is why aOffset is added to the Y values of the dimension below.
						aPLines.UpdateBounds(aBounds2D)
						aPLines.Move(0, aOffset)
						aView2D.Areas.Add(aPLines)
					Else
						Dim aView2DTemp As sView2D
						aView2DTemp = mySDObj.Panels.Item(i).GenerateElevationView
						aView2DTemp.FinalizeView()
						aBounds2D = aView2DTemp.Bounds
						aView2DTemp.Move(0, aOffset)
						aView2D.Add(aView2DTemp)
					End If
					
					'Add Dimension
					Dim aTextNew As String
					Dim aX1, aY1, aX2, aY2 As Double
					' The dimension line stands one text gap to the left of the panel and spans
					' its shifted height.
					aX1 = aBounds2D.MinX - aStoryHeight 
					aY1 = aBounds2D.MinY + aOffset
					aX2 = aBounds2D.MaxX
					aY2 = aBounds2D.MaxY + aOffset
					' Example: shifted bounds from Y 3000 to Y 6000 give a label of 3000,
					' converted to work units.
					aTextNew = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(aY2 - aY1), DataTypes.Length)
					aDimLines.Add(New sDimLine2D(aTextNew, aX1, aY1, aX1, aY2) With {.DispTag = RCDetViewItems.SlabXSDim.ToString()})
					
					Dim aTextHeight As Double
					aTextHeight = cApp.CurrentTextSizeInInch
					Dim aElevation As Double
					aElevation = cAppDet.DetModel.StoryElevation(mySDObj.Panels(i).StoryID)
					Dim aStoryDispName As String
					aStoryDispName = cAppDet.DetModel.StoryName(mySDObj.Panels(i).StoryID)
					
					' Example: a text size of 0.1 at ScaleX 48 gives 4.32 drawing units per
					' character.
					aTextHeight = aTextHeight * inView.ScaleX * 0.9
					Dim aLength As Integer 
					If aStoryDispName <> "" Then
						aLength = aStoryDispName.Length
					End If
					aLength = Math.Max(aLength, 8)
					' The level line ends at the dimension line and extends to its left.
					aX1 = aX1 - aTextHeight * aLength
					aX2 = aX1 + aTextHeight * aLength
					' The level line sits at the story's model elevation, not at the panel's
					' ZOffset position.
					Dim aLine As New sLine2D(aX1, aElevation, aX2, aElevation)
					aLine.DispTag = RCDetViewItems.WallEle.ToString 
					aFoundungBotLine.Add(aLine)
					Dim aTBox As New sTextBox(aStoryDispName, aLine.GetMidPoint(), 0) 
					aTBox.DisplayTag = RCDetViewItems.StoryID.ToString()
					aCaptions.Add(aTBox) 
					' The elevation caption shares the line midpoint with the story name but
					' carries a separate display tag.
					aTBox.Text = "(EL. " & cApp.WorkUnits.ConvertUnitAndFormatNumber(aElevation, DataTypes.Length) & ")"
					aTBox.RefPoint = aLine.GetMidPoint()
					aTBox.DisplayTag = RCDetViewItems.StoryLevel.ToString()
					aCaptions.Add(aTBox) 
					aCaptions.Add(New sSymbol2D(Symbol2DTypes.LevelSymbol, "", aLine) With {.DisplayTag = RCDetViewItems.WallDim.ToString()}) 
				End If
			Next
		Next
		' Dimensions, level lines and captions are collected across all panels and added to the
		' view once.
		aView2D.DimLines.Add(aDimLines)
		aView2D.Lines.Add(aFoundungBotLine)
		aView2D.Annotations.Add(aCaptions)
		aView2D.Caption.MainText = inView.Caption
		aView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString()
		inView.View2D = aView2D
	End Function
	
	''' <summary>
	''' GenerateNewView calls this after GenerateElevationView has set inView.View2D, so the rebar
	''' is merged into that view. inShowAllBars selects bar lines over callouts.
	''' </summary>
	Private Function AddRebarsToElevationView(ByVal inView As cDetBaseView, ByVal inShowAllBars As Boolean, _
		ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As FunctionResponse
		'Always Find rebars in element view 
		Dim aView2D As sView2D
		If inShowAllBars Then
			aView2D = GenerateAllRebarEleView(inView, inAddTopBars, inAddBotBars)
		Else
			aView2D = GenerateRebarEleView(inView, inAddTopBars, inAddBotBars)
		End If
		inView.AddToView2D(aView2D)
	End Function

	''' <summary>
	''' Clears the schedule, then marks every extension of the horizontal call sets, then every
	''' extension of the vertical ones, all against the parent object.
	''' </summary>
	Private Function GenerateRebarSchedule() As FunctionResponse
		InitializeRebarSchedule()	
		Dim aIndex, aSubIndex, aCallsCount, aExtraCount As Integer
		Dim aParent As cDetailedObject = Me.Parent
		aCallsCount = myPanelHorRebarEC.Count
		For aIndex = 1 To aCallsCount
			aExtraCount = myPanelHorRebarEC.Items(aIndex).Exts.Count
			For aSubIndex = 1 To aExtraCount
				' A failed mark on one extension is swallowed, so the remaining extensions are
				' still marked.
				Try
					myPanelHorRebarEC.Items(aIndex).Exts(aSubIndex).AssignBarMark(aParent, 1)
				Catch aE As Exception 
				End Try
			Next
		Next
		aCallsCount = myPanelVerRebarEC.Count
		For aIndex = 1 To aCallsCount
			aExtraCount = myPanelVerRebarEC.Items(aIndex).Exts.Count
			For aSubIndex = 1 To aExtraCount
				Try
					myPanelVerRebarEC.Items(aIndex).Exts(aSubIndex).AssignBarMark(aParent, 1)
				Catch aE As Exception 
				End Try
			Next
		Next
		Return FunctionResponse.OK
	End Function
	''' <summary>
	''' Gathers the stored rebar callouts for the panels in the view's Tag. Horizontal calls get the
	''' far-face tag and vertical calls get the near-face tag, after their per-line tags are set.
	''' </summary>
	Private Function GenerateRebarEleView(ByVal inView As cDetBaseView, _
		ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
		cAppDet.CurrentDetObj = Me 
		Dim aPanelCount As Integer 
		aPanelCount = mySDObj.Panels.Count
		Dim aBoundsTemp As New sBounds2D(0)
		Dim aViewTemp As New sView2D("Temp")
		Dim aArrString As String()
		Dim aArrLength As Integer 

		aArrString = CStr(inView.Tag).Split(" ".ToCharArray)
		aArrLength = aArrString.GetUpperBound(0)

		For i As Integer = 1 To aPanelCount
			For aPanelIndex As Integer = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then
					Dim aCall As sLineDotCalls = myPanelHorRebarEC.Item(i).Calls
					' The rebar-call collections are assumed to use the same 1-based index as
					' Panels.
					AssignDispTAgToBars(aCall)
					aCall.AssignDispTag(RCDetViewItems.RebarWallEleFF.ToString())
					aViewTemp.RebarCalls.Add(aCall)
				End If
			Next
		Next
		'Add Vertical Bars
		For i As Integer = 1 To aPanelCount
			For aPanelIndex As Integer = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then
					Dim aCall As sLineDotCalls = myPanelVerRebarEC.Item(i).Calls
					AssignDispTAgToBars(aCall)
					aCall.AssignDispTag(RCDetViewItems.RebarWallEleNF.ToString())
					aViewTemp.RebarCalls.Add(aCall)
					' Stops scanning the Tag once the panel matches, so a panel listed twice adds
					' its vertical calls only once.
					Exit For
				End If
			Next
		Next
		Return aViewTemp
	End Function
	''' <summary>
	''' Instead of callouts, copies every horizontal and vertical bar line of each tagged panel, all
	''' tagged as far face.
	''' </summary>
	Private Function GenerateAllRebarEleView(ByVal inView As cDetBaseView, _
		ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
		cAppDet.CurrentDetObj = Me 
		Dim aPanelCount As Integer 
		aPanelCount = mySDObj.Panels.Count
		Dim aBoundsTemp As New sBounds2D(0)
		Dim aViewTemp As New sView2D("Temp")
		Dim aArrString As String()
		Dim aArrLength As Integer

		aArrString = CStr(inView.Tag).Split(" ".ToCharArray)
		aArrLength = aArrString.GetUpperBound(0)

		For i As Integer = 1 To aPanelCount
			For aPanelIndex As Integer = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then
					With mySDObj.Panels.Item(i)
						Dim aQuadLinesCount As Integer = .DetQuadsHor.Count
						For j As Integer = 1 To aQuadLinesCount
							Dim aBarLinesHor As sLines2D = .DetQuadsHor(j).BarLines
							' Shifts the lines by the same ZOffset used for the panel outlines, so
							' the bars line up with the outlines.
							aBarLinesHor.Move(0, .ZOffset)
							aBarLinesHor.AssignDispTag(RCDetViewItems.RebarWallEleFF.ToString())
							aViewTemp.Lines.Add(aBarLinesHor)
						Next
						aQuadLinesCount = .DetQuadsVer.Count
						For j As Integer = 1 To aQuadLinesCount
							Dim aBarLinesVer As sLines2D = .DetQuadsVer(j).BarLines
							aBarLinesVer.Move(0, .ZOffset)
							aBarLinesVer.AssignDispTag(RCDetViewItems.RebarWallEleFF.ToString())
							aViewTemp.Lines.Add(aBarLinesVer)
						Next
					End With
				End If
			Next
		Next
		Return aViewTemp
	End Function

	''' <summary>
	''' Generates callouts from each tagged panel's quads on the fly and shifts them by ZOffset.
	''' Horizontal callouts use a factor of 0.2.
	''' </summary>
	Private Function GenerateRebarEleViewOLd(ByVal inView As cDetBaseView, _
		ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
		cAppDet.CurrentDetObj = Me
		Dim aPanelCount As Integer 
		aPanelCount = mySDObj.Panels.Count
		Dim aBoundsTemp As New sBounds2D(0)
		Dim aViewTemp As New sView2D("Temp")
		
		Dim i As Integer 
		Dim aArrString As String()
		Dim aArrLength As Integer 
		aArrString = CStr(inView.Tag).Split(" ".ToCharArray)
		aArrLength = aArrString.GetUpperBound(0)


		Dim aQuadLinesCount As Integer 
		Dim aExt As sEDRebarExtCall
		Dim aCall As sLineDotCalls

		Dim aOff As Double
		
		For i = 1 To aPanelCount
			For aPanelIndex As Integer = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then	'found a panelin previous view
					aQuadLinesCount = mySDObj.Panels(i).DetQuadsHor.Count
					aExt = mySDObj.Panels(i).DetQuadsHor.GenerateRebarCallsInElevation(0.2)
					aCall = aExt.Calls
					AssignDispTAgToBars(aCall)
					aCall.AssignDispTag(RCDetViewItems.RebarWallEleFF.ToString())
					aOff = mySDObj.Panels.Item(i).ZOffset
					aCall.Move(0, aOff)
					aViewTemp.RebarCalls.Add(aCall)
				End If
			Next
		Next
		'Add Vertical Bars
		For i = 1 To aPanelCount
			For aPanelIndex As Integer = 0 To aArrLength
				If CInt(aArrString(aPanelIndex)) = i Then	'found a panelin previous view
					aQuadLinesCount = mySDObj.Panels(i).DetQuadsVer.Count
					Dim aDimFact As Double
					' This tests whether the panel number is even. For example, i = 4 gives 2 = 2,
					' so the factor is 0.25, while i = 3 gives CInt(1.5) = 2, which is not 1.5, so
					' the factor is 0.3. The factor alternates between neighbouring panels.
					If CInt(i / 2) = i / 2 Then
						aDimFact = 0.25
					Else
						aDimFact = 0.3
					End If
					aExt = mySDObj.Panels(i).DetQuadsVer.GenerateRebarCallsInElevation(aDimFact)
					aCall = aExt.Calls
					AssignDispTAgToBars(aCall)
					aCall.AssignDispTag(RCDetViewItems.RebarWallEleNF.ToString())
					aOff = mySDObj.Panels.Item(i).ZOffset
					aCall.Move(0, aOff)
					aViewTemp.RebarCalls.Add(aCall)
				End If
			Next
		Next
		Return aViewTemp
	End Function

	''' <summary>
	''' Tags each callout's lines as near face when their Tag is "NF" and as far face otherwise,
	''' then tags the callout text itself.
	''' </summary>
	Private Sub AssignDispTAgToBars(ByRef inCos As sLineDotCalls)
		Dim j, aLineCount As Integer 
		For j = 1 To inCos.Count
			For aLineCount = 1 To inCos.Item(j).Lines.Count
				' Because of Option Compare Text, "nf" or "Nf" also match the near-face case.
				Select Case inCos.Item(j).Lines.Item(aLineCount).Tag
					Case "NF" 
						inCos.Items(j).Lines.PLines(aLineCount).DispTag = RCDetViewItems.RebarWallEleNF.ToString()
					Case "FF" 
						inCos.Items(j).Lines.PLines(aLineCount).DispTag = RCDetViewItems.RebarWallEleFF.ToString()
					Case Else
						inCos.Items(j).Lines.PLines(aLineCount).DispTag = RCDetViewItems.RebarWallEleFF.ToString()
				End Select

			Next
			inCos.Items(j).CallOut.DispTag = RCDetViewItems.RebarWallEleCall.ToString()
		Next
	End Sub

#Region "Interface Implementation"
	''' <summary>
	''' Plan extents come from the base line. Both Z limits are the lowest panel ZOffset, so the
	''' result is flat in Z.
	''' </summary>
	Public Overrides Function Bounds() As sBounds3D
		Dim aBounds As New sBounds2D(0.0) 
		Dim ZOff As Double 
		' Starting at Single.MaxValue lets the first panel's ZOffset replace it. A stack read from a
		' detailing file has no panels (the file keeps only its ObjectBounds): it gives the bounds read.
		ZOff = System.Single.MaxValue
		If mySDObj.Panels.Count = 0 Then Return PreviousBounds
		mySDObj.BaseCLine.UpdateBounds(aBounds) 
		Dim aPanelCount As Integer 
		aPanelCount = mySDObj.Panels.Count
		For j As Integer = 1 To aPanelCount
			ZOff = Min(ZOff, mySDObj.Panels(j).ZOffset)
		Next
		' Example: panels with ZOffset 3000 and 0 give MinZ = MaxZ = 0.
		Bounds = New sBounds3D(aBounds.MinX, aBounds.MinY, ZOff, aBounds.MaxX, aBounds.MaxY, ZOff)
	End Function

	Public Overrides Function GetRebarCage() As sRebarPlines3D
		' Returns the rebar held by the inherited global mesh, not bars built from the panels.
		GetRebarCage = myMeshGlobal.Rebars
	End Function


	Public Overrides Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
		myMeshGlobal.RenderOnOGL(inViewer)
	End Function
#End Region
End Class
