Option Compare Text

Partial Public Class cDetObjWallStackRC

	''' <summary>
	''' Builds the bars of every panel of the stack in elevation, moved up here by the panel's
	''' ZOffset (the elevation views draw them as they are): the horizontal bars of its horizontal
	''' detail quads, called out at 0.2 of their height, and the vertical bars of its vertical quads,
	''' called out at 0.25 of their width on even panels and 0.3 on odd ones. The lists keep the
	''' panel numbering of mySDObj.Panels. The bars are then entered in the rebar schedule.
	''' </summary>
	Public Overrides Function GenerateRebars() As FunctionResponse
		Dim aPanelCount As Integer = mySDObj.Panels.Count
		Dim aDimFact As Double
		cAppDet.CurrentDetObj = Me
		myPanelHorRebarEC = New sEDRebarExtCalls(aPanelCount)
		myPanelVerRebarEC = New sEDRebarExtCalls(aPanelCount)
		For i As Integer = 1 To aPanelCount
			If i Mod 2 = 0 Then
				aDimFact = 0.25
			Else
				aDimFact = 0.3
			End If
			myPanelHorRebarEC.Items(i) = mySDObj.Panels(i).DetQuadsHor.GenerateRebarCallsInElevation(0.2)
			myPanelVerRebarEC.Items(i) = mySDObj.Panels(i).DetQuadsVer.GenerateRebarCallsInElevation(aDimFact)
			myPanelHorRebarEC.Items(i).Calls.Move(0, mySDObj.Panels(i).ZOffset)
			myPanelVerRebarEC.Items(i).Calls.Move(0, mySDObj.Panels(i).ZOffset)
		Next
		GenerateRebarSchedule()
		IsRebarGenerated = True
		IsDetailed = True
		Return FunctionResponse.OK
	End Function

End Class
