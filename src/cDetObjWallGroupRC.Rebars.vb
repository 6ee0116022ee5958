Option Compare Text
Option Explicit On

Partial Public Class cDetObjWallGroupRC

    ''' <summary>
    ''' Builds the bars of every panel that passes the wall tolerances (the panels that get an
    ''' elevation view): the horizontal bars of its horizontal detail quads, called out at 0.2 of
    ''' their height, and the vertical bars of its vertical quads, called out at 0.25 of their
    ''' width on even panels and 0.3 on odd ones so the callouts of neighbouring panels do not meet.
    ''' The lists keep the panel numbering of mySDObj.Panels; a panel without bars keeps an empty
    ''' slot. The bars are then entered in the rebar schedule.
    ''' </summary>
    Public Overrides Function GenerateRebars() As FunctionResponse
        Dim aNoPanels As Integer
        Dim aTol As sDetTolWalls
        Dim aDimFact As Double
        Dim i As Integer

        CurrentDetObj = Me
        aTol = PrefMain.Tol.Walls
        aNoPanels = mySDObj.Panels.Count
        myPanelHorRebarEC = New sEDRebarExtCalls(aNoPanels)
        myPanelVerRebarEC = New sEDRebarExtCalls(aNoPanels)
        For i = 1 To aNoPanels
            If mySDObj.Panels(i).MaxThickness > aTol.MinTForRebar _
                    And mySDObj.Panels(i).CLine.Length > aTol.MinLForRebar _
                    And mySDObj.Panels(i).Height > aTol.MinLForRebar Then
                If i Mod 2 = 0 Then
                    aDimFact = 0.25
                Else
                    aDimFact = 0.3
                End If
                myPanelHorRebarEC.Items(i) = mySDObj.Panels(i).DetQuadsHor.GenerateRebarCallsInElevation(0.2)
                myPanelVerRebarEC.Items(i) = mySDObj.Panels(i).DetQuadsVer.GenerateRebarCallsInElevation(aDimFact)
            End If
        Next
        GenerateRebarSchedule()
        IsRebarGenerated = True
        IsDetailed = True
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Finds where the panel centre lines end: panel ends closer than half the thicker of the two
    ''' panels are one joint. Each joint lists its panels as legs, every leg line running from the
    ''' joint into its panel, and its base line is the first leg. The type follows from the legs:
    ''' one leg is a closed (free) end; two legs a bend, three a tee and four a cross, each "90"
    ''' when its legs meet at right angles or in line (within a degree), a bend only at a right
    ''' angle; more legs are General. Every joint
    ''' takes two bars, one at each face, of the vertical bar of its first panel. The joints are
    ''' read from index 1.
    ''' </summary>
    Private Function GenerateJoints() As sWallJoint()
        Dim aNoPanels As Integer = mySDObj.Panels.Count
        Dim aJoints(0) As sWallJoint
        Dim aNJoints As Integer = 0
        Dim i, j, k As Integer

        For i = 1 To aNoPanels
            Dim aCL As sLine2D = mySDObj.Panels(i).CLine
            For k = 1 To 2
                Dim aPt As sPoint2D
                Dim aLeg As sWallJointLeg
                aLeg.IDNo = i
                aLeg.Thickness = mySDObj.Panels(i).MaxThickness
                If k = 1 Then
                    aPt = aCL.Pt1
                    aLeg.CLine = New sLine2D(aCL.Pt1.X, aCL.Pt1.Y, aCL.Pt2.X, aCL.Pt2.Y)
                Else
                    aPt = aCL.Pt2
                    aLeg.CLine = New sLine2D(aCL.Pt2.X, aCL.Pt2.Y, aCL.Pt1.X, aCL.Pt1.Y)
                End If
                Dim aFound As Integer = 0
                For j = 1 To aNJoints
                    Dim aTol As Double = Math.Max(aLeg.Thickness, aJoints(j).Legs(1).Thickness) / 2.0#
                    If aJoints(j).Center.DistanceFromPoint(aPt) <= aTol Then
                        aFound = j
                        Exit For
                    End If
                Next
                If aFound = 0 Then
                    aNJoints += 1
                    ReDim Preserve aJoints(aNJoints)
                    aJoints(aNJoints).Center = aPt
                    ReDim aJoints(aNJoints).Legs(0)
                    aFound = aNJoints
                End If
                Dim aNLegs As Integer = aJoints(aFound).Legs.GetUpperBound(0) + 1
                ReDim Preserve aJoints(aFound).Legs(aNLegs)
                aJoints(aFound).Legs(aNLegs) = aLeg
            Next
        Next

        For j = 1 To aNJoints
            With aJoints(j)
                Dim aNLegs As Integer = .Legs.GetUpperBound(0)
                .BaseLine = .Legs(1).CLine
                Dim aAll90 As Boolean = True
                Dim m, n As Integer
                For m = 1 To aNLegs - 1
                    For n = m + 1 To aNLegs
                        Dim aDiff As Double = Math.Abs(.Legs(m).CLine.AngleDeg() - .Legs(n).CLine.AngleDeg()) Mod 90.0#
                        If aDiff > 1.0# And aDiff < 89.0# Then aAll90 = False
                    Next
                Next
                Select Case aNLegs
                    Case 1
                        .JointType = WallJointTypes.Closed
                    Case 2
                        ' Two legs in line (180 apart) are a bend too, but not a right-angled one.
                        Dim aTurn As Double = Math.Abs(.Legs(1).CLine.AngleDeg() - .Legs(2).CLine.AngleDeg()) Mod 180.0#
                        If Math.Abs(aTurn - 90.0#) <= 1.0# Then .JointType = WallJointTypes.Bend90 Else .JointType = WallJointTypes.Bend
                    Case 3
                        If aAll90 Then .JointType = WallJointTypes.Tee90 Else .JointType = WallJointTypes.Tee
                    Case 4
                        If aAll90 Then .JointType = WallJointTypes.Plus90 Else .JointType = WallJointTypes.Plus
                    Case Else
                        .JointType = WallJointTypes.General
                End Select
                .NBars = 2
                If mySDObj.Panels(.Legs(1).IDNo).DetQuadsVer.Count > 0 Then
                    .BarDesig = mySDObj.Panels(.Legs(1).IDNo).DetQuadsVer(1).BarDesig
                End If
                If .BarDesig = "" Then .BarDesig = cApp.RebarSet.FindMatchingDesig("")
                .BarDia = cApp.RebarSet.Dia(.BarDesig)
            End With
        Next
        Return aJoints
    End Function

End Class
