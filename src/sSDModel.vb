' Holds one model's structural data (grids, slab outlines, openings, waffles, beams, columns,
' walls, strips and tendons) and derives subsets and plan geometry from it. ReadFromXML fills the
' sections from a tagged file, and Scale then converts them to kip-inch units.
' GenerateAdditionalObjets builds ContBeams and CBGroups from Beams. The private 3D-plane routines
' call it themselves, because their beam polygons come from ContBeams. Other methods pick items by
' section type, by group ID, or by a reference point inside plan bounds, or group footing objects
' under shared captions. Option Compare Text makes every string comparison here ignore case,
' including the tag matches in ReadFromXML.
Option Compare Text
Option Strict Off
Option Explicit On

''' <summary>
''' Represents model data from SAFE. Data include slab outlines, openings, waffles, beams, columns, walls and etc. It is the responsibilty of the client to 
''' analyze and interpret what to draw on the screen.
''' </summary>
Partial Public Structure sSDModel

#Region " Data Members "
    ''' <summary>
    ''' Length factoring 
    ''' </summary>
    ''' <remarks>Normally one should never rely on the coordinates read from SAFE data files. 
    '''The following values should be used to convert coordinates to inches.
    ''' <para>For U.S. units</para>
    ''' <list type="bullet">
    ''' <item>Feet: 12.0</item>
    ''' <item>Inch: 1.0</item>
    ''' </list>
    ''' <para>For Metric unites</para>
    ''' <list type="bullet">
    ''' <item>Meter: 39.3700787401575</item>
    ''' <item>Centimeter: 0.393700787401575</item>
    ''' <item>Millimeter: 0.0393700787401575</item>
    ''' </list>
    '''</remarks>
    Public FactLength As Double

    ''' <summary>
    ''' Force factoring 
    ''' </summary>
    ''' <remarks>Normally one should never rely on the forces read from SAFE data files. 
    '''The following values should be used to convert forces to Kips.
    ''' <para>For U.S. units</para>
    ''' <list type="bullet">
    ''' <item>Kip: 1.0</item>
    ''' <item>Pound: 0.0005</item>
    ''' </list>
    ''' <para>For Metric unites</para>
    ''' <list type="bullet">
    ''' <item>Newton: 0.00022480894387096</item>
    ''' <item>KiloNewton: 0.22480894387096</item>
    ''' </list>
    '''</remarks>
    Public FactForce As Double

    ''' <summary>
    ''' Grid systems.
    ''' </summary>
    Public GridSystems As sGridSystems2D

    ''' <summary>
    ''' Slab outlines. Including slabs, drop panels and mats.
    ''' </summary>
    Public Slabs As sSDSlabOutlines

    ''' <summary>
    ''' Slab openings.
    ''' </summary>
    Public Openings As sSDOpeningOutlines

    ''' <summary>
    ''' Waffle outlines
    ''' </summary>
    Public Waffles As sSDWaffleOutlines

    ''' <summary>
    ''' Beams.
    ''' </summary>
    Public Beams As sSDRCBeams

    ''' <summary>
    ''' Columns
    ''' </summary>
    Public Columns As sSDRCColumns

    ''' <summary>
    ''' Walls
    ''' </summary>
    Public Walls As sSDRCWalls

    ''' <summary>
    ''' Rebar strips
    ''' </summary>
    Public RebarStrips As sSDRebarStrips

    ''' <summary>
    ''' Tendons
    ''' </summary>
    Public Tendons As sSDTendons

    ''' <summary>
    ''' Grouped items
    ''' </summary>
    Public Groups() As sSDGroup

    ''' <summary>
    ''' Continuos reinforcements
    ''' </summary>
    Public ContBeams As sSDRCContBeams

    ''' <summary>
    ''' Filled only by GenerateAdditionalObjets and replaced on each call, so it holds nothing until
    ''' that method has run.
    ''' </summary>
    Public CBGroups As sSDRCContBeams

    ''' <summary>
    ''' No method of this structure assigns this member; GroupFootings works on a footing collection
    ''' passed to it instead.
    ''' </summary>
    Public Footings As sSDSlabObjects
#End Region

    ''' <summary>
    ''' Reads tagged lines until the caller's end tag or end of file. Each recognised section tag
    ''' hands the file to that section's reader along with its matching end tag, so the reader
    ''' consumes lines through its own close. Any other tag, including ones for strips, tendons or
    ''' groups, is passed over one line at a time.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        ' EOF is tested before each read, so a missing end tag ends the loop at the end of the
        ' file instead of reading past it.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "GridSystems2D"
                    Me.GridSystems.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDSlabOutlines"
                    Me.Slabs.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDSlabOpenings"
                    Me.Openings.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDWaffleOutlines"
                    Me.Waffles.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDRCBeams"
                    Me.Beams.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDRCColumns"
                    Me.Columns.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDRCWalls"
                    Me.Walls.ReadFromXML(inFile, inFile.TagTextEnd)
                ' Tested after the section names, so the loop stops on the caller's closing tag
                ' rather than on a section's.
                Case inEndTag
                    Exit Do
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Brings a model read in other units to the kip-inch units the detailer works in (those of
    ''' the rebar sets, the preferences after ConvertToModelUnits, the tolerances and the design
    ''' codes). inFact holds the factors from the model's units, e.g. 1 / 25.4 for lengths in mm
    ''' and about 0.145 for stresses in N/mm^2. What a model file holds is scaled: grids, slabs,
    ''' openings, waffles, beams with their design points, columns and walls.
    ''' </summary>
    Public Sub Scale(ByVal inFact As sDOUnitFactors)
        ' ContBeams, strips and tendons are not touched here, so Scale must run before
        ' GenerateAdditionalObjets for the continuous beams to be built in the new units.
        Dim i, j As Integer
        ' One factor serves X and Y alike. Example: with tL = 1 / 25.4, a 5000 mm grid cord
        ' becomes about 196.85 in.
        Dim tL As Double = inFact.Length
        GridSystems.Scale(tL, tL)
        For i = 1 To GridSystems.Count
            ' The origin is read into a local, scaled, and written back so that the change reaches
            ' the stored grid system.
            Dim tOrg As sOriginPoint = GridSystems.GridSys(i).Origin
            tOrg.Point.X *= tL : tOrg.Point.Y *= tL : tOrg.Point.Z *= tL : GridSystems.GridSys(i).Origin = tOrg
            For j = 1 To GridSystems.GridSys(i).GridLines.Count
                With GridSystems.GridSys(i).GridLines.GridLines(j)
                    ' Each grid line's cord, bubble size and both end points are scaled, so
                    ' bubbles keep the same size relative to the grid.
                    .Cord *= tL : .BubbleSize *= tL : .StartPt.Scale(tL, tL) : .EndPt.Scale(tL, tL)
                End With
            Next
        Next
        For i = 1 To Slabs.Count
            With Slabs.Items(i)
                ' Material properties take both the length and the stress factors, e.g. about
                ' 0.145 for N/mm^2 to ksi.
                .MidPlane.Scale(tL, tL) : .Thickness *= tL : .OffsetZ *= tL : .MatProps.Scale(tL, inFact.Stress)
            End With
        Next
        For i = 1 To Openings.Count
            Openings.Items(i).MidPlane.Scale(tL, tL) : Openings.Items(i).Thickness *= tL
        Next
        For i = 1 To Waffles.Count
            With Waffles.Items(i)
                ' Every waffle dimension (depth, top slab, rib widths and spacings) is a length
                ' and takes tL.
                .MidPlane.Scale(tL, tL) : .Depth *= tL : .TopSlab *= tL : .RibTopB *= tL : .RibBotB *= tL
                .RibSpacing1 *= tL : .RibSpacing2 *= tL : .OffsetZ *= tL : .MatProps.Scale(tL, inFact.Stress)
            End With
        Next
        For i = 1 To Beams.Count
            With Beams.Items(i)
                .CLine.Scale(tL, tL) : .OffsetZ *= tL : .OffsetI *= tL : .OffsetJ *= tL : .Offset2 *= tL : .Offset3 *= tL
                .XSection.Scale(tL) : .MatProps.Scale(tL, inFact.Stress)
                For j = 1 To .DesignPts.Count
                    With .DesignPts.Items(j)
                        ' Design point positions take tL. Steel areas take AreaSteel, and the two
                        ' shear quantities take AstPerL, a factor for steel area per length.
                        .X *= tL : .Y *= tL : .Dist *= tL
                        .AstB *= inFact.AreaSteel : .AstT *= inFact.AreaSteel : .AstAL *= inFact.AreaSteel
                        .AstV *= inFact.AstPerL : .AstVT *= inFact.AstPerL
                    End With
                Next
            End With
        Next
        ' Only the geometry of columns and walls is scaled; no material or stress values are
        ' converted for them.
        For i = 1 To Columns.Count
            With Columns.Items(i)
                .Center.Scale(tL, tL) : .Height *= tL : .Offset2 *= tL : .Offset3 *= tL : .XSection.Scale(tL)
            End With
        Next
        For i = 1 To Walls.Count
            With Walls.Items(i)
                .CLine.Scale(tL, tL) : .Height *= tL : .Thickness *= tL : .ZOffset *= tL
            End With
        Next
    End Sub

    ''' <summary>
    ''' Get the number of slabs of specified type from this SAFE model.
    ''' </summary>
    ''' <param name="inSlabType">The type of slabs</param>
    ''' <returns>The number of slabs</returns>
    ''' <remarks></remarks>
    Public Function GetSlabCount(ByVal inSlabType As ADISlabSectionTypes) As Integer
        ' Counts over the whole 1-based slab list; with no slabs, or none of the given type, the
        ' result is 0.
        Dim lSCount As Integer = Me.Slabs.Count
        Dim lI As Integer
        Dim lRet As Integer = 0

        For i As Integer = 1 To lSCount
            If Me.Slabs(i).SectionType = inSlabType Then
                lRet += 1
            End If
        Next
        Return lRet

    End Function

    ''' <summary>
    ''' Get slabs in this SAFE model.
    ''' </summary>
    ''' <returns>The slabs</returns>
    ''' <remarks></remarks>
    Public Function GetSlabs() As sSDSlabOutlines
        'Gets all the slabs in this model
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        ' Only Regular and Drop outlines are returned here; mats and footings are left to GetMats
        ' and GetFootings.
        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                Select Case .SectionType
                    Case ADISlabSectionTypes.Regular, ADISlabSectionTypes.Drop
                        lRet.Add(Slabs(lI))
                    Case Else
                        'Do nothing
                End Select
            End With
        Next

        Return lRet

    End Function
    ''' <summary>
    ''' Get mats in this SAFE model.
    ''' </summary>
    ''' <returns>The mats</returns>
    ''' <remarks></remarks>
    Public Function GetMats() As sSDSlabOutlines
        'Gets all the mats in this model
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        ' Same scan as GetSlabs, but it keeps only Mat outlines.
        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                Select Case .SectionType
                    Case ADISlabSectionTypes.Mat
                        lRet.Add(Slabs(lI))
                    Case Else
                        'Do nothing
                End Select
            End With
        Next

        Return lRet

    End Function
    ''' <summary>
    ''' Get footings in this SAFE model.
    ''' </summary>
    ''' <returns>The footings</returns>
    ''' <remarks></remarks>
    Public Function GetFootings() As sSDSlabOutlines
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        ' Same scan again, keeping only Footing outlines.
        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                Select Case .SectionType
                    Case ADISlabSectionTypes.Footing
                        lRet.Add(Slabs(lI))
                    Case Else
                        'Do nothing
                End Select
            End With
        Next

        Return lRet
    End Function

#Region " Generate Additional Objects "
    ''' <summary>
    ''' Builds the continuous beams from the beams that meet end to end, gives each the columns on
    ''' its line and the walls it crosses, marks where it runs in slab, and sets its end offsets.
    ''' Similar continuous beams are then grouped; CBGroups holds one master per group.
    ''' </summary>
    Public Function GenerateAdditionalObjets() As FunctionResponse
        ' Columns join a beam when their centre lies within this distance of its centre line.
        Dim lColTol As Double = 6
        ' Each call rebuilds ContBeams from Beams, so earlier column, wall or offset assignments
        ' on continuous beams are discarded.
        Dim lK As Integer

        ' Columns, walls and in-slab ranges are attached one beam at a time. End offsets are
        ' computed next over the whole set, and grouping runs last, after the offsets are in
        ' place.
        Me.ContBeams = Me.Beams.GetContinuousBeams
        For lK = 1 To Me.ContBeams.Count
            Me.ContBeams.Items(lK).FindAndAddColumns(Me.Columns, lColTol)
            Me.ContBeams.Items(lK).FindAndAddWalls(Me.Walls)
            Me.ContBeams.Items(lK).UpdateXSRangeForSlabs(Me)
        Next
        Me.ContBeams.ComputeEndOffsets()
        Me.CBGroups = Me.ContBeams.GroupSimilarBeams()
        ' This method returns OK in every case; failures inside the called members are not
        ' reported through it.
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' A slab object for one outline (a footing, say): the outline itself, with the openings,
    ''' waffles, grids, continuous beams, columns, walls, strips and tendons of this model that lie
    ''' within its plan bounds.
    ''' </summary>
    Public Function GetSubSlabObject(ByVal inSlab As sSDSlabOutline) As sSDSlabObject
        ' Openings and waffles are kept when their centroid lies in the plan bounds of the
        ' outline, not in the outline itself. An opening inside the bounds of an L-shaped outline
        ' but outside its shape is therefore still included.
        Dim lRet As New sSDSlabObject
        Dim lB As New sBounds2D(0)
        Dim lK As Integer

        inSlab.UpdateBounds(lB)
        lRet.GroupID = inSlab.GroupID
        lRet.Caption = inSlab.Caption
        ' StoryID is fixed at 1 for each object built here. GroupFootings moves a group's master
        ' only to a member with a higher StoryID, so among objects built here the first footing of
        ' each group stays master.
        lRet.StoryID = 1
        lRet.Slabs = New sSDSlabOutlines(1)
        ' The outline is stored as a duplicate, so edits to the returned object do not reach this
        ' model's slab.
        lRet.Slabs.Items(1) = inSlab.Duplicate
        lRet.Openings = New sSDOpeningOutlines(0)
        For lK = 1 To Me.Openings.Count
            If lB.CheckPointInside(Me.Openings(lK).MidPlane.Centroid) Then lRet.Openings.Add(Me.Openings(lK).Duplicate)
        Next
        lRet.Waffles = New sSDWaffleOutlines(0)
        For lK = 1 To Me.Waffles.Count
            If lB.CheckPointInside(Me.Waffles(lK).MidPlane.Centroid) Then lRet.Waffles.Add(Me.Waffles(lK).Duplicate)
        Next
        lRet.GridSystems = Me.GetGridSystems(lB)
        ' These continuous beams are rebuilt from the beams inside the bounds. They have not
        ' passed through the column, wall and offset steps of GenerateAdditionalObjets.
        lRet.ContBeams = Me.GetContBeams(lB)
        lRet.Columns = Me.GetColumns(lB)
        lRet.Walls = Me.GetWalls(lB)
        lRet.RebarStrips = Me.GetRebarStrips(lB)
        lRet.Tendons = Me.GetTendons(lB)
        Return lRet
    End Function
#End Region

#Region "Assigning IDName"


    ''' <summary>
    ''' Assign beam and wall IDNames
    ''' </summary>
    Public Sub AssignIDNameFromPrefs()
        ' Names are applied only through ContBeams, so GenerateAdditionalObjets must have run
        ' first for the current beams to get names.
        Me.ContBeams.AssignIDNameFromPrefs()

    End Sub
#End Region

#Region " Determine Slab Order based on Z "
    ''' <summary>
    ''' Determine the top order of slabs
    ''' </summary>
    Public Sub AssignTopOrder()
        Dim lI As Integer

        ' Base value 1000, 2000 for a positive OffsetZ, 3000 for a negative one, and 5000 for Drop
        ' slabs whatever their offset, since that test comes last; thickness is then added.
        ' Example: a regular slab with OffsetZ -2 and thickness 8 gets 3008, while a Drop slab of
        ' thickness 10 gets 5010.
        For lI = 1 To Me.Slabs.Count()
            Me.Slabs.Items(lI).MidPlane.TopOrder = 1000
            If Me.Slabs(lI).OffsetZ > 0 Then
                Me.Slabs.Items(lI).MidPlane.TopOrder = 2000
            End If

            If Me.Slabs(lI).OffsetZ < 0 Then
                Me.Slabs.Items(lI).MidPlane.TopOrder = 3000
            End If

            'recess slabs are drawn on top
            If Me.Slabs(lI).SectionType = ADISlabSectionTypes.Drop Then
                Me.Slabs.Items(lI).MidPlane.TopOrder = 5000
            End If

            Me.Slabs.Items(lI).MidPlane.TopOrder += Me.Slabs.Items(lI).Thickness
        Next

        ' Waffles get 10000, 11000 or 12000 with no thickness added, so they rank above any slab
        ' whose thickness is under 5000.
        For lI = 1 To Me.Waffles.Count()
            Me.Waffles.Items(lI).MidPlane.TopOrder = 10000

            If Me.Waffles(lI).OffsetZ > 0 Then
                Me.Waffles.Items(lI).MidPlane.TopOrder = 11000
            End If

            If Me.Waffles(lI).OffsetZ < 0 Then
                Me.Waffles.Items(lI).MidPlane.TopOrder = 12000
            End If


        Next
    End Sub
#End Region

#Region " Determine Similarities "
    ''' <summary>
    ''' Group footings into similar groups
    ''' </summary>
    ''' <param name="inFtngs">The footings to be grouped</param>
    ''' <remarks></remarks>
    Public Sub GroupFootings(ByRef inFtngs As sSDSlabObjects)
        Dim lPrefix As String = "F"
        Dim lFCount As Integer = inFtngs.Count
        Dim lC As Integer
        ' Sized to lFCount with slot 0 unused, matching the 1-based footing list.
        Dim lIsProcessed(lFCount) As Boolean
        Dim lI1 As Integer
        Dim lI2 As Integer

        lC = 0
        For lI1 = 1 To lFCount
            ' IDName is later split out of SimilarList and parsed with CInt as an index into
            ' inFtngs, so these names must stay numeric text equal to the item's index.
            inFtngs.Items(lI1).IDName = cApp.FormatSeqNumber("", lI1, lFCount)
        Next

        ' Grouping is greedy in list order. Each footing not yet taken becomes a master with
        ' caption F1, F2 and so on, and every later footing not yet taken that compares as a match
        ' with it joins its list and caption. Example: if footings 1 and 3 match, 1 becomes F1
        ' with list "1,3" and 2 becomes F2. Members are compared only with their master, never
        ' with each other.
        For lI1 = 1 To lFCount
            If lIsProcessed(lI1) = False Then
                lC += 1
                lIsProcessed(lI1) = True
                inFtngs.Items(lI1).IsMaster = True
                inFtngs.Items(lI1).SimilarList = inFtngs.Items(lI1).IDName
                inFtngs.Items(lI1).Caption = lPrefix & lC.ToString
                ' Starting at 1 is harmless, because the master and all earlier footings are
                ' already marked processed and are skipped.
                For lI2 = 1 To lFCount
                    If lIsProcessed(lI2) = False Then
                        If Me.CompareFootings(inFtngs.Items(lI1), inFtngs.Items(lI2)) = ObjectCompareResults.PartailMatch Then
                            inFtngs.Items(lI1).SimilarList &= "," & inFtngs.Items(lI2).IDName
                            inFtngs.Items(lI2).MasterID = inFtngs.Items(lI1).MasterID
                            inFtngs.Items(lI2).Caption = inFtngs.Items(lI1).Caption
                            lIsProcessed(lI2) = True
                        End If
                    End If
                Next
            End If
        Next

        ' Second pass: within each group, the member with the highest StoryID above the master's
        ' takes over the master flag and the list. Entry 0 of the list is the master itself, so
        ' the scan starts at 1. Example: master on story 1 with members on stories 3 and 2 hands
        ' over to the story-3 member. Ties keep the earlier holder, because the test is strict.
        ' Captions are left as they were.
        For lI1 = 1 To lFCount
            If inFtngs.Items(lI1).IsMaster Then
                Dim lMaxStory As Integer = inFtngs.Items(lI1).StoryID
                Dim lMaxMaster As Integer = 0
                If inFtngs.Items(lI1).SimilarList <> "" Then
                    Dim lLst() As String = inFtngs.Items(lI1).SimilarList.Split(",".ToCharArray)
                    Dim lMax As Integer = lLst.GetUpperBound(0)
                    Dim lM As Integer
                    Dim lN As Integer

                    For lM = 1 To lMax
                        lN = CInt(lLst(lM))
                        If inFtngs.Items(lN).StoryID > lMaxStory Then
                            lMaxStory = inFtngs.Items(lN).StoryID
                            lMaxMaster = lN
                        End If
                    Next
                End If
                If lMaxMaster > 0 Then
                    inFtngs.Items(lMaxMaster).IsMaster = True
                    inFtngs.Items(lMaxMaster).SimilarList = inFtngs.Items(lI1).SimilarList
                    inFtngs.Items(lI1).IsMaster = False
                    inFtngs.Items(lI1).SimilarList = ""
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Footings match only when their counts of slabs, waffles, openings, walls, strips and
    ''' continuous beams all agree. Slabs are then paired by index and must have equal thickness and
    ''' bound widths and heights within ten times the point-merge tolerance (e.g. 0.1 if that
    ''' tolerance were 0.01). Column and tendon counts are not compared.
    ''' </summary>
    Private Function CompareFootings(ByVal inF1 As sSDSlabObject, ByVal inF2 As sSDSlabObject) As ObjectCompareResults
        Dim lRet As ObjectCompareResults = ObjectCompareResults.None

        Try

            Dim lDblTol As Double = cApp.Tol.PointMerge
            Dim lSame As Boolean
            Dim lJ1 As Integer

            ' Width is compared with width and height with height, so a footing turned 90 degrees
            ' with swapped sides does not match.
            If inF1.Slabs.Count = inF2.Slabs.Count And inF1.Waffles.Count = inF2.Waffles.Count And inF1.Openings.Count = inF2.Openings.Count And _
                inF1.Walls.Count = inF2.Walls.Count And inF1.RebarStrips.Count = inF2.RebarStrips.Count And inF1.ContBeams.Count = inF2.ContBeams.Count Then

                lSame = True
                For lJ1 = 1 To inF1.Slabs.Count
                    If cApp.IsEqual(inF1.Slabs(lJ1).Thickness, inF2.Slabs(lJ1).Thickness) Then
                        Dim lB1 As New sBounds2D(0)
                        Dim lB2 As New sBounds2D(0)
                        inF1.Slabs(lJ1).UpdateBounds(lB1)
                        inF2.Slabs(lJ1).UpdateBounds(lB2)
                        If Math.Abs(lB1.Width - lB2.Width) <= cApp.Tol.PointMerge * 10 And _
                            Math.Abs(lB1.Height - lB2.Height) <= cApp.Tol.PointMerge * 10 Then
                        Else
                            lSame = False
                            Exit For
                        End If
                    Else
                        lSame = False
                        Exit For
                    End If
                Next
                If lSame Then
                    lRet = ObjectCompareResults.PartailMatch
                    Exit Try
                Else
                    lRet = ObjectCompareResults.None
                    Exit Try
                End If
            End If

        Catch e As Exception
            'Do nothing
        End Try

        ' Any exception during the comparison leaves the result at None, so such footings fall
        ' into separate groups.
        Return lRet
    End Function

#End Region

    ''' <summary>
    ''' Grows the given bounds by the grids and the slab mid-planes only; openings, beams, columns
    ''' and walls do not widen it.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D)
        Me.GridSystems.UpdateBounds(inBound)
        For i As Integer = 1 To Me.Slabs.Count
            Me.Slabs(i).MidPlane.UpdateBounds(inBound)
        Next
    End Sub
    Public Function GetSlabs(ByVal inGrpID As Integer) As sSDSlabOutlines
        'Gets all the slabs in this model
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        ' Unlike the parameterless GetSlabs, this version also returns Mat outlines, limited to
        ' the given group.
        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                If .GroupID = inGrpID Then
                    Select Case Me.Slabs(lI).SectionType
                        Case ADISlabSectionTypes.Regular, ADISlabSectionTypes.Drop, ADISlabSectionTypes.Mat
                            lRet.Add(Me.Slabs(lI))
                        Case Else
                            'Do nothing
                    End Select
                End If
            End With
        Next
        Return lRet

    End Function

    Public Function GetFootings(ByVal inGrpID As Integer) As sSDSlabOutlines
        'Gets all the slabs in this model
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                If .GroupID = inGrpID AndAlso .SectionType = ADISlabSectionTypes.Footing Then
                    ' Adds every footing in the group.
                    lRet.Add(Me.Slabs(lI))
                End If
            End With
        Next

        Return lRet

    End Function
    ''' <summary>
    ''' Returns every waffle whose GroupID equals inGrpID, with no section-type filter.
    ''' </summary>
    Public Function GetWaffles(ByVal inGrpID As Integer) As sSDWaffleOutlines
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDWaffleOutlines

        lSCount = Me.Waffles.Count
        lRet = New sSDWaffleOutlines
        For lI = 1 To lSCount
            With Me.Waffles(lI)
                If .GroupID = inGrpID Then
                    lRet.Add(Me.Waffles(lI))
                End If
            End With
        Next

        Return lRet

    End Function
    ''' <summary>
    ''' Returns every opening whose GroupID equals inGrpID; with no match the result is an empty
    ''' collection.
    ''' </summary>
    Public Function GetOpenings(ByVal inGrpID As Integer) As sSDOpeningOutlines
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDOpeningOutlines

        lSCount = Me.Openings.Count
        lRet = New sSDOpeningOutlines
        For lI = 1 To lSCount
            With Me.Openings(lI)
                If .GroupID = inGrpID Then
                    lRet.Add(Me.Openings(lI))
                End If
            End With
        Next

        Return lRet

    End Function
    Public Function GetMats(ByVal inGrpID As Integer) As sSDSlabOutlines
        'Gets all the slabs in this model
        Dim lI As Integer
        Dim lSCount As Integer
        Dim lRet As sSDSlabOutlines

        lSCount = Me.Slabs.Count
        lRet = New sSDSlabOutlines
        For lI = 1 To lSCount
            With Me.Slabs(lI)
                If .GroupID = inGrpID AndAlso .SectionType = ADISlabSectionTypes.Mat Then
                    ' Every mat in the group is returned.
                    lRet.Add(Me.Slabs(lI))
                End If
            End With
        Next

        Return lRet
    End Function

#Region " Get Parts In Plan Bounds Data Members "
    ''' <summary>
    ''' Get beams which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Beams within the bounds</returns>
    Public Function GetBeams(ByVal inB As sBounds2D) As sSDRCBeams
        ' Allocated for every beam and then trimmed to the number kept. A beam is kept when the
        ' mid-point of its centre line lies in the bounds, so a beam that only crosses the bounds
        ' is dropped.
        Dim lRet As New sSDRCBeams(Me.Beams.Count)
        Dim lCount As Integer = 0
        Dim lK As Integer
        Dim lBeam As sSDRCBeam

        For lK = 1 To Me.Beams.Count
            lBeam = Me.Beams(lK)
            If inB.CheckPointInside(lBeam.CLine.GetMidPoint) Then
                lCount += 1
                lRet.Items(lCount) = Me.Beams(lK).Duplicate
            End If
        Next
        ' Trims the array to lCount, so with no beam inside, only the unused slot 0 remains.
        ReDim Preserve lRet.Items(lCount)

        Return lRet
    End Function
    ''' <summary>
    ''' Get continuous beams which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Continuous beam within the boundary</returns>
    Public Function GetContBeams(ByVal inB As sBounds2D) As sSDRCContBeams
        ' Continuous beams are chained only from the beams already kept, so a run that crosses the
        ' bounds edge is cut where its outside segments were dropped.
        Dim lB As sSDRCBeams = Me.GetBeams(inB)

        Return lB.GetContinuousBeams
    End Function
    ''' <summary>
    ''' Get columns which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Columns within the boundary</returns>
    Public Function GetColumns(ByVal inB As sBounds2D) As sSDRCColumns
        ' Columns are chosen by centre point, and the kept items are duplicates.
        Dim lRet As New sSDRCColumns(Me.Columns.Count)
        Dim lCount As Integer = 0
        Dim lK As Integer

        For lK = 1 To Me.Columns.Count
            If inB.CheckPointInside(Me.Columns(lK).Center) Then
                lCount += 1
                lRet.Items(lCount) = Me.Columns(lK).Duplicate
            End If
        Next
        ReDim Preserve lRet.Items(lCount)

        Return lRet
    End Function
    ''' <summary>
    ''' Get walls which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Walls within the boundary</returns>
    Public Function GetWalls(ByVal inB As sBounds2D) As sSDRCWalls
        ' Walls are chosen by the mid-point of their centre line, in the same way as beams.
        Dim lRet As New sSDRCWalls(Me.Walls.Count)
        Dim lCount As Integer = 0
        Dim lK As Integer
        Dim lWall As sSDRCWall

        For lK = 1 To Me.Walls.Count
            lWall = Me.Walls(lK)
            If inB.CheckPointInside(lWall.CLine.GetMidPoint) Then
                lCount += 1
                lRet.Items(lCount) = Me.Walls(lK).Duplicate
            End If
        Next
        ReDim Preserve lRet.Items(lCount)

        Return lRet
    End Function
    ''' <summary>
    ''' Get grid lines within the specified boundary
    ''' </summary>
    ''' <param name="inB">The bounds</param>
    ''' <returns>Gridlines</returns>
    ''' <remarks></remarks>
    Public Function GetGridSystems(ByVal inB As sBounds2D) As sGridSystems2D
        ' A grid system is kept only when more than one of its lines falls in the bounds. A copy
        ' of it receives just those lines and then rebuilds its drawing lines from them.
        Dim lSCount As Integer = Me.GridSystems.Count
        Dim lTmpGridSys As New sGridSystems2D(lSCount)
        Dim lCount As Integer = 0
        Dim lI As Integer
        Dim lNewGridLines As sGridLines2D

        For lI = 1 To lSCount
            lNewGridLines = Me.GridSystems.GridSys(lI).GetPlanGridLinesInBounds(inB)
            If lNewGridLines.Count > 1 Then
                lCount += 1
                lTmpGridSys.GridSys(lCount) = Me.GridSystems.GridSys(lI).Duplcate
                lTmpGridSys.GridSys(lCount).SetGridLines(New sGridLines2D(0))
                lTmpGridSys.GridSys(lCount).SetGridLines(lNewGridLines)
                lTmpGridSys.GridSys(lCount).GenerateLinesForGridLines()
            End If
        Next
        ReDim Preserve lTmpGridSys.GridSys(lCount)

        Return lTmpGridSys

    End Function
    ''' <summary>
    ''' Get rebar strips which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Rebar strips within the boundary</returns>
    ''' <remarks></remarks>
    Public Function GetRebarStrips(ByVal inB As sBounds2D) As sSDRebarStrips
        ' Strips are kept when they cross the bounds, not by a single point, so a strip only
        ' partly inside is included.
        Dim lRet As New sSDRebarStrips(Me.RebarStrips.Count)
        Dim lCount As Integer = 0
        Dim lK As Integer

        For lK = 1 To Me.RebarStrips.Count
            If Me.RebarStrips(lK).CheckCrossesBounds(inB) Then
                lCount += 1
                lRet.Items(lCount) = Me.RebarStrips(lK).Duplicate
            End If
        Next
        ReDim Preserve lRet.Items(lCount)

        Return lRet
    End Function
    ''' <summary>
    ''' Get tendons which locate within the specified bound
    ''' </summary>
    ''' <param name="inB">Bounds</param>
    ''' <returns>Tendons within the boundary</returns>
    ''' <remarks></remarks>
    Public Function GetTendons(ByVal inB As sBounds2D) As sSDTendons
        ' Tendons use the same crossing test as strips.
        Dim lRet As New sSDTendons(Me.Tendons.Count)
        Dim lCount As Integer = 0
        Dim lK As Integer

        For lK = 1 To Me.Tendons.Count
            If Me.Tendons(lK).CheckCrossesBounds(inB) Then
                lCount += 1
                lRet.Items(lCount) = Me.Tendons(lK).Duplicate
            End If
        Next
        ReDim Preserve lRet.Items(lCount)

        Return lRet
    End Function
#End Region

#Region "Wall Column In Plan Outlines "
    ''' <summary>
    ''' Rebuilds the continuous beams first, because the beam polygons and web holes below come from
    ''' ContBeams. Waffles are not added to the planes.
    ''' </summary>
    Private Function GenerateZPlanesFor3DView(ByVal inAddSlabs As Boolean, ByVal inAddBeams As Boolean) As sObjectsAtZPlane()
        Me.GenerateAdditionalObjets()

        Dim lPgs As sPolygons2D = Me.GetPlanPolygonsFor3D(inAddSlabs, False, inAddBeams)
        Dim lPlanCount As Integer = lPgs.Count
        Dim lPCtr As Integer = 0
        Dim lPlanPgs() As sPolygons2D
        ' Slot 0 is a placeholder. When there are no polygons, the result has only that slot, and
        ' the opening and web loops below reach no plane.
        Dim lPlanLevels(lPCtr) As sObjectsAtZPlane
        Dim lZLevelLst(lPCtr) As Double
        Dim lP As Integer
        Dim lZLevel As Double
        Dim lK1 As Integer
        Dim lK2 As Integer

        ' Collects the distinct Z levels, with near-equal values merged by IsEqual, then sorts
        ' slots 1 to lPCtr and reverses them so the highest level comes first. Example: levels 0,
        ' -12, 0 give the list 0, -12.
        If lPlanCount > 0 Then
            For lK1 = 1 To lPlanCount
                Dim lFnd As Boolean = False
                lZLevel = lPgs(lK1).LevelZ
                For lK2 = 1 To lPCtr
                    If cApp.IsEqual(lZLevel, lZLevelLst(lK2)) Then
                        lFnd = True
                        Exit For
                    End If
                Next
                If Not lFnd Then
                    lPCtr += 1
                    ReDim Preserve lZLevelLst(lPCtr)
                    lZLevelLst(lPCtr) = lZLevel
                End If
            Next
            Array.Sort(lZLevelLst, 1, lPCtr)
            Array.Reverse(lZLevelLst, 1, lPCtr)
            ReDim lPlanPgs(lPCtr)
            ReDim lPlanLevels(lPCtr)
            ' Each plane receives duplicates of all polygons at its level.
            For lK1 = 1 To lPCtr
                lPlanLevels(lK1).ZLevel = lZLevelLst(lK1)
                For lK2 = 1 To lPlanCount
                    If cApp.IsEqual(lZLevelLst(lK1), lPgs(lK2).LevelZ) Then
                        lPlanPgs(lK1).Add(lPgs(lK2).Duplicate)
                        lPlanLevels(lK1).Pgs.Add(lPgs(lK2).Duplicate)
                    End If
                Next
            Next
        End If

        lPlanCount = Me.Openings.Count
        ' Every opening is added as a hole to every plane, whatever that plane's level is.
        lPCtr = lPlanLevels.GetUpperBound(0)
        For lK1 = 1 To lPlanCount
            Dim lOL As sSDOpeningOutline = Me.Openings(lK1)
            Dim lPg1 As sPolygon2D = lOL.MidPlane.Duplicate
            Dim lC As Integer
            lPg1.CheckAndFix()
            lPg1.IsHole = True
            For lK2 = 1 To lPCtr
                lC = lPlanLevels(lK2).Pgs.Count + 1
                ReDim Preserve lPlanLevels(lK2).Pgs.Polygons(lC)
                lPlanLevels(lK2).Pgs(lC) = lPg1
            Next
        Next

        If inAddBeams Then
            'Cut out web area from the 2D polygons
            lPlanCount = Me.ContBeams.Count
            For lK1 = 1 To lPlanCount
                Dim lWebsPgs As sPolygons2D = Me.ContBeams(lK1).GetWebPolygonsInPlan
                Dim lCoord As sPoint2D
                Dim lLvl As Integer
                Dim lFid As Integer
                Dim lPg As sPolygon2D
                Dim lC As Integer

                ' Each web polygon's centroid, carrying the web's level in W, picks the plane it
                ' is cut from. Webs that find no plane are skipped.
                For lK2 = 1 To lWebsPgs.Count()
                    lCoord = lWebsPgs(lK2).Centroid
                    lCoord.W = lWebsPgs(lK2).LevelZ
                    lLvl = Me.GetNearestPlaneIDForPoint(lPlanLevels, lCoord)
                    If lLvl > 0 Then
                        lPg = lWebsPgs(lK2).Duplicate
                        lPg.CheckAndFix()
                        lPg.IsHole = True
                        lC = lPlanLevels(lLvl).Pgs.Count + 1
                        ReDim Preserve lPlanLevels(lLvl).Pgs.Polygons(lC)
                        lPlanLevels(lLvl).Pgs(lC) = lPg
                    End If
                Next
            Next
        End If
        Return lPlanLevels
    End Function
    ''' <summary>
    ''' For each plane, takes the first of its polygons that, grown by 2, contains the point, and
    ''' records the plane's vertical distance from the point's W. The nearest plane with a non-zero
    ''' distance wins. Example: a web at -6 inside planes at 0 and -12 has distance 6 to both, and
    ''' the strict test keeps the first, which is the higher level. When no plane contains the
    ''' point, the result is 0, the Integer default, which the caller skips.
    ''' </summary>
    Private Function GetNearestPlaneIDForPoint(ByVal inPlanes() As sObjectsAtZPlane, ByVal inPt As sPoint2D) As Integer
        Dim lC As Integer = 0
        Dim lHGT(lC) As Double
        Dim lId(lC) As Integer
        Dim lZClr As Double
        Dim lK1 As Integer
        Dim lK2 As Integer
        Dim lPg As sPolygon2D
        Dim lK3 As Integer
        Dim lZMin As Double

        For lK1 = 1 To inPlanes.GetUpperBound(0)
            For lK2 = 1 To inPlanes(lK1).Pgs.Count
                lPg = inPlanes(lK1).Pgs(lK2).Duplicate
                lPg.Expand(2)
                If lPg.CheckPointInside(inPt) Then
                    lC += 1
                    ReDim Preserve lHGT(lC)
                    ReDim Preserve lId(lC)
                    lHGT(lC) = Math.Abs(inPt.W - inPlanes(lK1).ZLevel)
                    lId(lC) = lK1
                    Exit For
                End If
            Next
        Next

        If lC > 0 Then
            lK3 = 0
            lZMin = 100000000.0
            For lK1 = 1 To lC
                If lHGT(lK1) > 0 And lHGT(lK1) < lZMin Then
                    lZMin = lHGT(lK1)
                    lK3 = lId(lK1)
                End If
            Next
            Return lK3
        End If
    End Function
    ''' <summary>
    ''' Gathers plan faces into one list through AddPolygonFace, which shares the counter lCtr. The
    ''' list is trimmed to that count at the end.
    ''' </summary>
    Private Function GetPlanPolygonsFor3D(ByVal inAddSlabs As Boolean, ByVal inAddWaffles As Boolean, ByVal inAddBeams As Boolean) As sPolygons2D
        Dim lCount As Integer
        Dim lPCount As Integer = 100
        Dim lCtr As Integer = 0
        Dim lPg As sPolygons2D
        Dim lPgC As sPolygons2D
        Dim lI As Integer
        Dim lCPgs As New sPolygons2D(lPCount)

        If inAddSlabs Then
            lCount = Me.Slabs.Count
            For lI = 1 To lCount
                With Me.Slabs(lI)
                    lPg = .GetPolygonsInPlan
                    For lK1 As Integer = 1 To lPg.Count
                        Me.AddPolygonFace(lCPgs, lCtr, lPg(lK1), lPg(lK1).LevelZ, .SectionType.ToString)
                    Next
                End With
            Next
        End If

        If inAddWaffles Then
            lCount = Me.Waffles.Count
            For lI = 1 To lCount
                With Me.Waffles(lI)
                    ' A waffle gives two faces: its top at OffsetZ and its bottom at OffsetZ minus
                    ' Depth.
                    Me.AddPolygonFace(lCPgs, lCtr, .MidPlane, .OffsetZ, .SectionType.ToString)
                    Me.AddPolygonFace(lCPgs, lCtr, .MidPlane, .OffsetZ - .Depth, .SectionType.ToString)
                End With
            Next
        End If

        If inAddBeams Then
            lCount = Me.ContBeams.Count
            For lI = 1 To lCount
                ' Beam faces are built against the slab outlines and tagged "Beams" in ParentID;
                ' slab and waffle faces carry their section type name.
                lPgC = Me.ContBeams(lI).GetPolygonsInPlan(Me.Slabs)
                For lK1 As Integer = 1 To lPgC.Count
                    Me.AddPolygonFace(lCPgs, lCtr, lPgC(lK1), lPgC(lK1).LevelZ, "Beams")
                Next
            Next
        End If
        ReDim Preserve lCPgs.Polygons(lCtr)


        GetPlanPolygonsFor3D = lCPgs

    End Function

    ''' <summary>
    ''' Advances the shared counter and, once it passes inPgs.Count, resizes the array to counter +
    ''' 100. Example: the 101st face with Count 100 resizes to 201 slots. The face's level is stored
    ''' both in LevelZ and in the W of each point.
    ''' </summary>
    Private Sub AddPolygonFace(ByRef inPgs As sPolygons2D, ByRef inK1 As Integer, ByVal inPg As sPolygon2D, ByVal inZ As Double, ByVal inXSType As String)
        inK1 += 1
        If inK1 > inPgs.Count Then
            ReDim Preserve inPgs.Polygons(inK1 + 100)
        End If
        inPgs.Polygons(inK1) = inPg
        inPgs.Polygons(inK1).LevelZ = inZ
        inPgs.Polygons(inK1).ParentID = inXSType
        inPgs.Polygons(inK1).Points.AssignW(inZ)
    End Sub

#End Region

#Region "Beam Column In Plan Outlines "
    Private Function GenerateWallColumnLinesBelowPlan() As sLines2D
        Dim lPCount As Integer = 100
        Dim lCtr As Integer = 0
        Dim lCL As sSDRCColumn
        Dim lPg As sPolygons2D
        Dim lI As Integer
        Dim lJ As Integer
        Dim lCCount As Integer
        Dim lCP As New sPolygons2D(lPCount)
        Dim lDoneL As New sLines2D
        Dim lWall As sLines2D
        Dim lColOL As sLines2D
        Dim lColDisp As sLines2D

        ' Columns placed below the plan become faces at minus their height.
        lCCount = Me.Columns.Count
        For lI = 1 To lCCount
            lCL = Me.Columns(lI)
            If lCL.Location = WallColLocationTypes.Below Then
                lPg = lCL.GetPolygonsInPlan
                For lK1 As Integer = 1 To lPg.Count
                    Me.AddPolygonFace(lCP, lCtr, lPg(lK1), -lCL.Height, "Column")
                Next
            End If
        Next
        ReDim Preserve lCP.Polygons(lCtr)
        lWall = Me.Walls.GetCombinedOutlinesInPlan(WallColLocationTypes.Below)
        ' Wall outlines lose the parts lying inside column faces, and column lines lose the parts
        ' inside wall polygons, so shared edges are not drawn twice. Both line sets are tagged
        ' ColumnOL.
        lWall = lCP.GetLinesOutside(lWall)
        lWall.AssignDispTag(RCDetViewItems.ColumnOL.ToString)
        lDoneL.Add(lWall)

        lColDisp = lCP.GetLines
        lCP = Me.Walls.GetCombinedPolygonsInPlan(WallColLocationTypes.Below)
        lColDisp = lCP.GetLinesOutside(lColDisp)
        lColDisp.AssignDispTag(RCDetViewItems.ColumnOL.ToString)
        lDoneL.Add(lColDisp)

        Return lDoneL
    End Function
    Private Function GenerateWallColumnLinesAbovePlan() As sLines2D
        Dim lPCount As Integer = 100
        Dim lCtr As Integer = 0
        Dim lCL As sSDRCColumn
        Dim lPg As sPolygons2D
        Dim lI As Integer
        Dim lJ As Integer
        Dim lCCount As Integer
        Dim lCP As New sPolygons2D(lPCount)
        Dim lColDisp As sLines2D
        Dim lPgons As sPolygons2D
        Dim lDoneL As New sLines2D
        Dim lColmnL As sLines2D
        Dim lColmnOL As sLines2D

        ' Same method as the below-plan lines, for columns and walls placed above the plan, with
        ' faces at plus the column height.
        lCCount = Me.Columns.Count
        For lI = 1 To lCCount
            lCL = Me.Columns(lI)
            If lCL.Location = WallColLocationTypes.Above Then
                lPg = lCL.GetPolygonsInPlan
                For lK1 As Integer = 1 To lPg.Count
                    Me.AddPolygonFace(lCP, lCtr, lPg(lK1), lCL.Height, "Column")
                Next
            End If
        Next
        ReDim Preserve lCP.Polygons(lCtr)
        lColDisp = lCP.GetLines
        lPgons = Me.Walls.GetCombinedPolygonsInPlan(WallColLocationTypes.Above)
        lColmnOL = Me.Walls.GetCombinedOutlinesInPlan(WallColLocationTypes.Above)
        lColmnOL = lCP.GetLinesOutside(lColmnOL)
        lColDisp = lPgons.GetLinesOutside(lColDisp)
        lDoneL.Add(lColDisp)
        lDoneL.Add(lColmnOL)

        Return lDoneL
    End Function
#End Region

End Structure
