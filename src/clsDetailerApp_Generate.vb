' Holds the imported ETABS detailing model and derives further objects from it. ReadFromXML fills
' the imported collections tag by tag. GenerateAdditionalObjets then builds column stacks,
' continuous beams, one floor system per story, wall panels and their mesh, wall groups and
' stacks, and frames on grid lines. It runs these in a fixed order because later steps read what
' earlier ones produced; for example, beams and wall groups look up columns in the floor systems.
' Progress is logged as nested activities, and the user can cancel between stages. The story and
' slab collections below keep 1-based arrays whose Count is the array's upper bound, so slot 0 is
' not counted.
Option Compare Text

Imports CSINAControls


' This file contains procedures to generate additional objects on top
' of those imported.  Additional objects include members generated
' continuous along a line, the "beams-continuous", "columns-stacked",
' and the "walls-groups".
'   This file is distinct from clsSDDLL_ETABSNodes.vb which contains 
' functions which import data and generate additional objects

Public Structure sEDModel
  ''' <summary>
  ''' Grid systems give the model bounds, are handed to every floor system, and supply the X and Y
  ''' grid lines used to detect frames.
  ''' </summary>
  Public GridSystems As sGridSystems2D

  '------------------------------------------------------
  ' Story Data
  '------------------------------------------------------
  Public Storys As sEDStorys

  '------------------------------------------------------
  ' Concrete Detailing Objects
  '------------------------------------------------------

  'Concrete Floor Framing
  '-----------------------------------------
  Public Slabs As sEDSlabOutlines
  ''' <summary>
  ''' Read from its own EDOpenings node and filed by StoryID into each floor system alongside the
  ''' slabs.
  ''' </summary>
  Public Openings As sEDSlabOutlines

  ' beams continuous and columns stacked are additional objects, generally
  ' derived from beamsRC and columnsRC
  Public BeamsRC As sEDBeamsRC
  ''' <summary>
  ''' Imported concrete columns; their stacks are built first, and their StoryID decides which floor
  ''' systems list them.
  ''' </summary>
  Public ColumnsRC As sEDColumnsRC
  ''' <summary>
  ''' Not read from XML; GenerateAdditionalObjets fills this from BeamsRC and then attaches columns
  ''' and wall panels to each beam.
  ''' </summary>
  Public ContBeamsRC As sSDRCContBeams
  ''' <summary>
  ''' Generated from ColumnsRC and grouped by similarity; GetLowestStoryIDForRCColumnStack reads the
  ''' grouping.
  ''' </summary>
  Public ColStacksRC As sEDColumnStacks
  ''' <summary>
  ''' One floor system per story, indexed by StoryID, built by GenerateFloorSystems and read when
  ''' columns are attached to beams and wall groups.
  ''' </summary>
  Public FloorSystems As sSDSlabObjects


  'Concrete Frames
  '-----------------------------------------
  ' frames (desired) and framing (actual buildup of members) 
  Public Frames As sEDFrames

  ' concrete shear walls
  Public WallObjs As sEDWallObjects
  ' wall panels are generated additional object
  Public WallSections As sEDWallSections
  ''' <summary>
  ''' Piers and spandrels are matched to WallSections by their position in these arrays during wall
  ''' panel meshing.
  ''' </summary>
  Public WallPiers As sEDWallPiers
  Public WallSpands As sEDWallSpands
  ''' <summary>
  ''' Generated from WallObjs, then meshed; wall groups, wall stacks and continuous beams all use
  ''' these panels.
  ''' </summary>
  Public WallPanels As sEDWallPanels
  ' wall groups and wall stacks generated additional objects
  '   groups are to be provided to users as suggestion, they
  '   could contain people bias
  Public WallGroups As sEDWallGroups
  ''' <summary>
  ''' Built from the panels together with WallGroups; unlike the groups, these get no column
  ''' matching or similarity grouping here.
  ''' </summary>
  Public WallStacks As sEDWallPanelStacks

  ' framing steel
  '-----------------------------------------
  Public BeamsHRS As sEDBeamsHRS
  ''' <summary>
  ''' Steel columns whose stacks feed the column bill of quantities; they are also searched along
  ''' grid lines for frames.
  ''' </summary>
  Public ColumnsHRS As sEDColumnsHRS
  ''' <summary>
  ''' Generated steel column stacks; their IsMaster and SimilarList drive GenerateBOQHRSColumns and
  ''' GetLowestStoryIDForHRSColumnStack.
  ''' </summary>
  Public ColStacksHRS As sEDColumnStacksHRS
  ''' <summary>
  ''' Steel braces are used only when frames are detected along grid lines.
  ''' </summary>
  Public BracesHRS As sEDBracesHRS


  ''' <summary>
  ''' Runs every generation stage in order and returns OK, or Cancelled at the first checkpoint
  ''' where cApp.UserAction is Cancel. On a cancel inside the wall stages, the child and parent
  ''' activities are both marked and the saved current activity is restored before exit.
  ''' </summary>
  Function GenerateAdditionalObjets() As FunctionResponse
    Dim ThisActivity As cActivity

    ' the generate series are currently performed in order, if multi-threaded
    ' it would call for more complex sequencing.  In the desire to improve
    ' effciency it's also possible develop data for often opened pages (such as
    ' steel or concrete framing) before other pages
    ThisActivity = cApp.ActivityLog.AddToCurrent("Processing Columns, " & CStr(ColumnsRC.Count) & " Objects")
    ' Stacks are grouped by similarity straight after generation, so later lookups and bills of
    ' quantities see master stacks and their similar lists.
    ColStacksRC = ColumnsRC.GenerateColumnStacks
    ' group similar by default
    ColStacksRC.GroupSimilarStacks()
    ColStacksHRS = ColumnsHRS.GenerateColumnStacks
    ' group similar by default
    ColStacksHRS.GroupSimilarStacks()
    ' DoEvents lets the UI handle a pending cancel click before UserAction is tested.
    Application.DoEvents()
    ' Status is set to OK first and overwritten with Cancelled if the user cancelled.
    ThisActivity.ChangeStatus(FunctionResponse.OK)
    If cApp.UserAction = UserResponseTypes.Cancel Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    Else
      ThisActivity.ChangeStatus(FunctionResponse.OK)
    End If

    'Beams & Continous Beam Objs
    '-----------------------------------------------------
    'Still depends on columns
    ThisActivity = cApp.ActivityLog.AddToCurrent("Processing Beams, " & CStr(BeamsRC.Count) & " Objects")
    ' ContBeamsRC is rebuilt from BeamsRC on each run, so any continuous beams from an earlier run
    ' are replaced.
    ContBeamsRC = BeamsRC.GenerateContBeams
    Dim BelowCol As Integer
    Dim AboveCol As Integer
    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim m As Integer
    Dim MT1 As Double
    Dim MT2 As Double
    Dim MT3 As Double
    Dim l As Integer
    Dim StoryID As Integer

    ' Each continuous beam's line takes the elevation of its story; StoryID indexes Storys
    ' directly, so an out-of-range ID yields a default story with elevation 0.
    For i = 1 To ContBeamsRC.Count
      j = ContBeamsRC.Item(i).StoryID
      ContBeamsRC.Items(i).CLine.LevelZ = Storys.Item(j).Elevation
    Next i

    ' generate floor systems to store column information
    GenerateFloorSystems()

    ' This value is passed unchanged to every FindAndAddColumns call on continuous beams and wall
    ' groups.
    MT1 = 6
    ' Must run after GenerateFloorSystems, because each beam searches only the columns stored in
    ' its own story's floor system.
    For k = 1 To ContBeamsRC.Count
      StoryID = ContBeamsRC.Item(k).StoryID
      ContBeamsRC.Items(k).FindAndAddColumns(FloorSystems.Item(StoryID).Columns, MT1)
    Next k

    ' group beams algorithm currently relies on columns
    ' as long as not performed in multiple threads,
    ' should be ok w/ order
    ContBeamsRC.GroupSimilarBeams()
    ' The steel beams are grouped here as well; GenerateBOQHRSBeams later counts only masters and
    ' their SimilarList entries.
    BeamsHRS.GroupSimilarBeams()

    ThisActivity.ChangeStatus(FunctionResponse.OK)
    Application.DoEvents()

    If cApp.UserAction = UserResponseTypes.Cancel Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    Else
      ThisActivity.ChangeStatus(FunctionResponse.OK)
    End If

    'Wall Panels
    '-----------------------------------------------------
    Dim ThisParentActivity As cActivity
    Dim ActivityPresentParent As cActivity
    ' The walls activity becomes current so the following steps nest under it; the previous
    ' current activity is saved and restored on every exit from this section.
    ThisParentActivity = cApp.ActivityLog.AddToCurrent("Processing Walls, " & CStr(WallObjs.Count) & " Objects")
    ActivityPresentParent = cApp.ActivityLog.CurrentActivity
    cApp.ActivityLog.CurrentActivity = ThisParentActivity

    ThisActivity = cApp.ActivityLog.AddToCurrent("Generating Wall Panels")
    ' Edge connectivity is established on the fresh panels before cross-panel connectivity is
    ' generated from it.
    WallPanels = WallObjs.GenerateWallPanels()
    WallPanels.EstablishEdgeConnectivity()

    ' connectivity between panels adds alot of code to generate 
    ' if a situation arrises where it is needed, but to start
    ' avoid development.  Only continuous beams need such connectivity 
    ' and in this case the slab is the primary guide.
    WallPanels.GenerateConnectivityForCrossPanels()

    Application.DoEvents()
    ' Cancelling here marks both the step and its parent as Cancelled and puts the earlier current
    ' activity back before returning.
    If cApp.UserAction = UserResponseTypes.Cancel Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      ThisParentActivity.ChangeStatus(FunctionResponse.Cancelled)
      cApp.ActivityLog.CurrentActivity = ActivityPresentParent
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    Else
      ThisActivity.ChangeStatus(FunctionResponse.OK)
    End If


    ThisActivity = cApp.ActivityLog.AddToCurrent("Generating Panel Mesh, " & CStr(WallPanels.Count) & " Panels")
    ' The meshing routine checks for cancel per pier and spandrel and marks its own activity; only
    ' the two outer activities are updated here.
    If MeshWallPanelsForDetailing() = FunctionResponse.Cancelled Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      ThisParentActivity.ChangeStatus(FunctionResponse.Cancelled)
      cApp.ActivityLog.CurrentActivity = ActivityPresentParent
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    End If

    Application.DoEvents()
    If cApp.UserAction = UserResponseTypes.Cancel Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      ThisParentActivity.ChangeStatus(FunctionResponse.Cancelled)
      cApp.ActivityLog.CurrentActivity = ActivityPresentParent
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    Else
      ThisActivity.ChangeStatus(FunctionResponse.OK)
    End If

    'Wall Groups
    '-----------------------------------------------------
    ThisActivity = cApp.ActivityLog.AddToCurrent("Generating Wall Groups and Stacks")
    ' Groups and stacks come from the meshed panels, so meshing must finish first.
    WallGroups = WallPanels.GenerateWallGroups(True)
    WallStacks = WallPanels.GenerateWallStacks()

    'Finding and add columns
    '------------------------
    MT2 = 6
    ' Wall groups match columns in their story's floor system in the same way continuous beams do,
    ' before groups are compared for similarity.
    For m = 1 To WallGroups.Count
      StoryID = WallGroups.Item(m).StoryID
      WallGroups.Items(m).FindAndAddColumns(FloorSystems.Item(StoryID).Columns, MT1)
    Next m

    'Grouping these members
    WallGroups.GroupSimilarGroups()

    'Finding and add panels as walls
    '-------------------------------
    MT3 = 6
    ' Each continuous beam searches the whole panel collection, so the cost grows with beams times
    ' panels.
    For l = 1 To (ContBeamsRC.Count)
      ContBeamsRC.Items(l).FindAndAddWallPanelsAsWalls(WallPanels, MT3)
    Next l

    'Wall Panel Detailing
    '-----------------------------------------------------
    Application.DoEvents()

    ' The last cancel check in the wall section uses the same exit path as the earlier ones.
    Application.DoEvents()
    If cApp.UserAction = UserResponseTypes.Cancel Then
      ThisActivity.ChangeStatus(FunctionResponse.Cancelled)
      ThisParentActivity.ChangeStatus(FunctionResponse.Cancelled)
      cApp.ActivityLog.CurrentActivity = ActivityPresentParent
      GenerateAdditionalObjets = FunctionResponse.Cancelled
      Exit Function
    Else
      ThisActivity.ChangeStatus(FunctionResponse.OK)
    End If

    'Frames and Framing
    '----------------------
    cApp.ActivityLog.CurrentActivity = ActivityPresentParent
    ' The saved parent was restored just above, so the frames activity is logged beside the walls
    ' activity rather than inside it.
    ThisActivity = cApp.ActivityLog.AddToCurrent("Generating Frames on Grid Lines")
    Frames = GenerateFramesOnGrids()
    ThisActivity.ChangeStatus(FunctionResponse.OK)

    ThisParentActivity.ChangeStatus(FunctionResponse.OK)

    ' Point-merge tolerance state is reset once all generation steps have finished.
    cApp.Tol.ReSetPointMerge()

    Return FunctionResponse.OK

  End Function

  ''' <summary>
  ''' Only grid system extents widen inBound; members and slabs are not considered.
  ''' </summary>
  Sub UpdateBounds(ByRef inBound As sBounds2D)
    GridSystems.UpdateBounds(inBound)
  End Sub

  ''' <summary>
  ''' Reads the ETABS model until inEndTag: each collection node goes to its own reader. Openings
  ''' are slab outlines under their own node. The continuous beams, stacks, panels, groups and
  ''' frames are not read; GenerateAdditionalObjets makes them.
  ''' </summary>
  Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    ' Tags not listed are skipped. Reading stops at inEndTag or at end of file, and the result is
    ' True in both cases.
    Do Until inFile.EOF
      inFile.ReadNextLine()
      ' With Option Compare Text, Select Case matches tag names without regard to case.
      Select Case inFile.TagText
        Case "GridSystems2D" : GridSystems.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDStorys" : Storys.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDSlabOutlines" : Slabs.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDOpenings" : Openings.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDBeamsRC" : BeamsRC.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDColumnsRC" : ColumnsRC.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDWallObjects" : WallObjs.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDWallSections" : WallSections.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDWallPiers" : WallPiers.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDWallSpands" : WallSpands.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDBeamsHRS" : BeamsHRS.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDColumnsHRS" : ColumnsHRS.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "EDBracesHRS" : BracesHRS.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          Exit Do
      End Select
    Loop
    Return True
  End Function

  ''' <summary>
  ''' For a master group, returns the largest StoryID among the master and its similar groups; any
  ''' other group returns its own StoryID. keys(0) is never read, IDs that convert to 0 are ignored,
  ''' and a non-numeric key makes CInt throw. Example: master on story 3, keys(1)="5", keys(2)="2"
  ''' gives Max(3,5,2)=5.
  ''' </summary>
  Function GetLowestStoryIDForWallGroup(ByVal inID As Integer) As Integer

    Dim keys() As String
    Dim UpperKey As Integer
    Dim returnval As Integer
    Dim i As Integer
    Dim sKeyID As Integer

    If WallGroups.Item(inID).IsMaster = True Then
      keys = WallGroups.Item(inID).GetSimilarDetObjIDs(False)
      UpperKey = keys.GetUpperBound(0)
      returnval = WallGroups.Item(inID).StoryID
      For i = 1 To UpperKey
        ' locate next stack
        sKeyID = CInt(keys(i))
        If sKeyID <> 0 Then
          returnval = Math.Max(returnval, WallGroups.Item(sKeyID).StoryID)
        End If
      Next i

      Return returnval
    Else
      Return WallGroups.Item(inID).StoryID
    End If

  End Function

  ''' <summary>
  ''' Same approach as for wall groups, but compares each stack's LowestStoryID. Keys come from
  ''' GetSimilarDetObjIDs(False), and index 0 is skipped.
  ''' </summary>
  Function GetLowestStoryIDForRCColumnStack(ByVal inID As Integer) As Integer

    Dim keys() As String
    Dim UpperKey As Integer
    Dim returnval As Integer
    Dim i As Integer
    Dim sKeyID As Integer

    If ColStacksRC.Item(inID).IsMaster = True Then
      keys = ColStacksRC.Item(inID).GetSimilarDetObjIDs(False)
      UpperKey = keys.GetUpperBound(0)
      returnval = ColStacksRC.Item(inID).LowestStoryID()
      For i = 1 To UpperKey
        ' locate next stack
        sKeyID = CInt(keys(i))
        If sKeyID <> 0 Then
          returnval = Math.Max(returnval, ColStacksRC.Item(sKeyID).LowestStoryID)
        End If
      Next i

      Return returnval
    Else
      Return ColStacksRC.Item(inID).LowestStoryID()
    End If

  End Function

  ''' <summary>
  ''' Steel stacks split SimilarList on commas instead of calling GetSimilarDetObjIDs. Example:
  ''' SimilarList "4,9,12" skips "4" and returns the largest LowestStoryID among the master and
  ''' stacks 9 and 12.
  ''' </summary>
  Function GetLowestStoryIDForHRSColumnStack(ByVal inID As Integer) As Integer

    Dim keys() As String
    Dim UpperKey As Integer
    Dim returnval As Integer
    Dim i As Integer
    Dim sKeyID As Integer

    If ColStacksHRS.Item(inID).IsMaster = True Then
      keys = ColStacksHRS.Item(inID).SimilarList.Split(","c)
      UpperKey = keys.GetUpperBound(0)
      returnval = ColStacksHRS.Item(inID).LowestStoryID()
      For i = 1 To UpperKey
        ' locate next stack
        sKeyID = CInt(keys(i))
        If sKeyID <> 0 Then
          returnval = Math.Max(returnval, ColStacksHRS.Item(sKeyID).LowestStoryID)
        End If
      Next i

      Return returnval
    Else
      Return ColStacksHRS.Item(inID).LowestStoryID()
    End If

  End Function


  Function GetHighestStoryID() As Integer

  End Function


  ''' <summary>
  ''' Rebuilds FloorSystems with one entry per story, from 1 to the story count. Each entry collects
  ''' the continuous beams, columns, slabs and openings whose StoryID matches that story.
  ''' ContBeamsRC must already be generated, or the floor systems get no beams.
  ''' </summary>
  Private Function GenerateFloorSystems() As FunctionResponse
    ' makes groupings of SDModel elements to simplify storage

    Dim j As Integer 'story ID
    Dim i As Integer 'member ID
    Dim k As Integer 'column ID
    Dim l As Integer 'slab ID
    Dim m As Integer 'opening ID

    Dim LastStoryID As Integer
    Dim tContBeam As sSDRCContBeams
    Dim tCol As sSDRCColumns
    Dim tColImported As sSDRCColumn
    Dim tOpning As sSDOpeningOutlines
    Dim tFloorSystem As sSDSlabObject
    Dim tSlab As sSDSlabOutlines

    ' Storys.Count is the upper bound of its array, so story IDs map straight onto FloorSystems
    ' slots and slot 0 stays empty.
    LastStoryID = Storys.Count()
    ' establish storage
    ReDim FloorSystems.Items(LastStoryID)

    For j = 1 To LastStoryID

      ' reset storage
      tFloorSystem = New sSDSlabObject
      ' New collections for each story keep one story's members from carrying into the next.
      tContBeam = New sSDRCContBeams(0)
      tCol = New sSDRCColumns(0)

      ' add continuous Beams which are part of this story
      For i = 1 To ContBeamsRC.Count
        If ContBeamsRC.Item(i).StoryID = j Then
          tContBeam.Add(ContBeamsRC.Item(i))
        End If
      Next i
      ' add columns
      For k = 1 To ColumnsRC.Count
        ' Each column appears in two floor systems: its own story tagged Below and the next story
        ' ID tagged Above. Example: a column with StoryID 4 goes into floor system 4 as Below and
        ' floor system 5 as Above, if story 5 exists.
        If ColumnsRC.Item(k).StoryID = j Or ColumnsRC.Item(k).StoryID = j - 1 Then
          tColImported = ColumnsRC.Item(k).ToSDRCColumn()
          If ColumnsRC.Item(k).StoryID = j Then
            tColImported.Location = WallColLocationTypes.Below
          End If
          If ColumnsRC.Item(k).StoryID = j - 1 Then
            tColImported.Location = WallColLocationTypes.Above
          End If
          tCol.Add(tColImported)
        End If
      Next k
      ' add slabs
      tSlab = New sSDSlabOutlines
      For l = 1 To Slabs.Count
        If Slabs.Item(l).StoryID = j Then
          tSlab.Add(Slabs.Item(l).ToSDSlabOutLine())
        End If
      Next l
      ' add openings
      tOpning = New sSDOpeningOutlines
      For m = 1 To Openings.Count
        If Openings.Item(m).StoryID = j Then
          tOpning.Add(Openings.Item(m).ToSDOpeningOutLine())
        End If
      Next m

      ' finsih and add floor system
      With tFloorSystem
        ' Every floor system gets the model's grid systems along with its per-story member lists.
        .GridSystems = Me.GridSystems
        .ContBeams = tContBeam
        .Columns = tCol
        .Slabs = tSlab
        .Openings = tOpning
      End With
      FloorSystems.Item(j) = tFloorSystem

    Next j

  End Function
  ''' <summary>
  ''' For each pier, finds the wall sections whose PierID equals the pier's position and lets every
  ''' panel generate pier quads for each such section. Spandrels are then handled the same way by
  ''' SpandID. Quad connectivity is updated once all quads exist. The work grows as (piers +
  ''' spandrels) × sections × panels.
  ''' </summary>
  Private Function MeshWallPanelsForDetailing() As FunctionResponse

    Dim SecLeast3 As Integer 'the last value before the splitting of loops
    Dim cntPier As Integer
    Dim cntSpand As Integer
    Dim cntSect As Integer
    Dim cntPan As Integer
    Dim Activity As cActivity

    cntPier = WallPiers.Count()
    cntSpand = WallSpands.Count()
    cntSect = WallSections.Count()
    cntPan = WallPanels.Count()

    Dim j As Integer
    Dim i As Integer
    Dim q As Integer
    Dim sIDName As String
    Dim sSpandIDName As String

    Activity = cApp.ActivityLog.AddToCurrent(" Processing Piers and Spandrels")

    ' Cancel is checked once per pier, so a cancel takes effect only between piers.
    For j = 1 To cntPier
      Activity.Caption = " Pier " & j & " of " & cntPier
      Activity.ChangeStatus(FunctionResponse.None)
      Application.DoEvents()
      If cApp.UserAction = UserResponseTypes.Cancel Then
        Activity.ChangeStatus(FunctionResponse.Cancelled)
        MeshWallPanelsForDetailing = FunctionResponse.Cancelled
        Exit Function
      End If

      sIDName = WallPiers(j).IDName
      For i = 1 To cntSect
        ' PierID is compared with the loop index, so a pier is identified by its slot in
        ' WallPiers, not by its IDName.
        If WallSections(i).PierID = j Then
          For q = 1 To cntPan
            ' Every panel receives every matching section; no panel is filtered out here before
            ' the call.
            WallPanels.Items(q).GenerateDetQuadsForPierSection(WallSections(i), WallDetQuadTypes.Pier)
          Next q
        End If
      Next i
    Next j

    ' Spandrels follow the same pattern as piers, using SpandID and the Spandral quad type.
    For j = 1 To cntSpand
      Activity.Caption = " Spandrel " & j & " of " & cntSpand
      Activity.ChangeStatus(FunctionResponse.None)
      Application.DoEvents()
      If cApp.UserAction = UserResponseTypes.Cancel Then
        Activity.ChangeStatus(FunctionResponse.Cancelled)
        MeshWallPanelsForDetailing = FunctionResponse.Cancelled
        Exit Function
      End If

      sSpandIDName = WallSpands(j).IDName
      For i = 1 To cntSect
        If WallSections(i).SpandID = j Then
          For q = 1 To cntPan
            WallPanels.Items(q).GenerateDetQuadsForSpandrelSection(WallSections(i), WallDetQuadTypes.Spandral)
          Next q
        End If
      Next i
    Next j

    'Need to update the connectivity
    For q = 1 To cntPan
      ' Runs only after both pier and spandrel quads exist, so adjacent quads of either type can
      ' be linked; a cancel above skips this step.
      WallPanels.Items(q).UpdateQuadConnectivityForAdjQuads()
    Next q

    ' The function's return value is set only on cancel, and the caller tests only for Cancelled.
    Activity.ChangeStatus(FunctionResponse.OK)
  End Function

  ''' <summary>
  ''' For each X or Y grid line in every grid system, builds a detection polyline from the line's
  ''' ray. It collects the steel beams, columns and braces found along that polyline into a frame. A
  ''' frame is kept only if it has at least one member, and it is captioned with the grid label.
  ''' </summary>
  Private Function GenerateFramesOnGrids() As sEDFrames


    Dim i As Integer
    Dim j As Integer
    Dim MT1 As Double
    Dim FoundCount As Integer
    Dim GridCount As Integer
    Dim GridLine As sPolyLine2D
    Dim DetectionLine As sPolyLine2D
    Dim GridLabel As String
    Dim GridObject As sGridSystem2D
    Dim tFrame As sEDFrame
    Dim tGridFrames As sEDFrames

    ' Frames are appended directly to the function's return variable, which starts from
    ' tGridFrames.
    GenerateFramesOnGrids = tGridFrames

    GridCount = GridSystems.Count()
    For i = 1 To GridCount
      GridObject = GridSystems.GridSys(i)
      FoundCount = GridObject.GridLines.Count()
      DetectionLine = New sPolyLine2D
      GridLabel = ""
      For j = 1 To FoundCount
        ' Grid lines in any other direction clear the label; DetectionLine keeps the previous
        ' line, but the empty label stops it being used.
        Select Case GridObject.GridLines(j).Direction
          Case GridLineDirections.X, GridLineDirections.Y
            DetectionLine = New sPolyLine2D(GridObject.GridLines(j).GetRayLine())
            GridLabel = GridObject.GridLines(j).Caption
          Case Else
            GridLabel = ""
        End Select
        MT1 = DetectionLine.Length()
        ' Here MT1 holds the line's length, so zero-length or unlabeled lines produce no frame.
        If MT1 > 0 And GridLabel <> "" Then
          tFrame = New sEDFrame(0)
          tFrame.AddIds(BeamsHRS.GetMembIDsAlongPolyline(DetectionLine))
          tFrame.AddIds(ColumnsHRS.GetMembIDsAlongPolyline(DetectionLine))
          tFrame.AddIds(BracesHRS.GetMembIDsAlongPolyline(DetectionLine))
          If tFrame.MembCount() > 0 Then
            tFrame.Caption = "Frame On Grid-" & GridLabel
            tFrame.PLine = DetectionLine
            GenerateFramesOnGrids.Add(tFrame)
          End If
        End If
      Next j
    Next i

  End Function

  ''' <summary>
  ''' Makes one bill-of-quantities row per master steel beam. Number is the count of entries in
  ''' SimilarList, and UnitWt is parsed from the text after the first "X" in the section name. TotWt
  ''' = UnitWt × Length × Number / 12. Example: section "W12X26", length 240 and SimilarList "3,7,9"
  ''' give 26 × 240 × 3 / 12 = 1560.
  ''' </summary>
  Function GenerateBOQHRSBeams() As sSDBOQHRS

    Dim tBOQ As New sSDBOQHRS("Steel Beams")
    Dim i As Integer
    Dim cnt As Integer
    Dim memcnt As Integer
    Dim tMemberCount As Integer
    Dim tSections As String()
    Dim tWtString As String
    Dim tWtStrings As String()
    Dim tWt As Double

    cnt = BeamsHRS.Count()
    memcnt = 0

    ' Room for one row per beam is reserved and later trimmed to the number of masters; row 0 is
    ' not used.
    ReDim tBOQ.Items(cnt)

    For i = 1 To cnt
      With BeamsHRS.Item(i)
        If .IsMaster = True Then

          memcnt = memcnt + 1

          ' count members
          Try
            ' Example: "3,7,9" splits into three items, so Number is 3; if SimilarList is Nothing,
            ' Split throws and the Catch counts the beam as 1.
            tSections = .SimilarList.Split(",".ToCharArray)
            tMemberCount = tSections.GetUpperBound(0) + 1
          Catch ex As Exception
            tMemberCount = 1
          End Try
          tBOQ.Items(memcnt).MarkID = BeamsHRS.Item(i).Caption
          tBOQ.Items(memcnt).SectID = BeamsHRS.Item(i).XSection.IDName
          tBOQ.Items(memcnt).Length = BeamsHRS.Item(i).CLine.Length
          tBOQ.Items(memcnt).Number = tMemberCount

          tWtString = tBOQ.Items(memcnt).SectID
          If tWtString <> "" Then
            tWtStrings = tWtString.Split("X".ToCharArray)
            ' A section name without "X" leaves UnitWt and TotWt at their defaults; a non-numeric
            ' weight part gives 0.
            If tWtStrings.GetUpperBound(0) > 0 Then
              tWt = 0
              Try
                tWt = CDbl(tWtStrings(1))
              Catch ex As Exception
                tWt = 0
              End Try
              tBOQ.Items(memcnt).UnitWt = tWt
              tBOQ.Items(memcnt).TotWt = tWt * tBOQ.Items(memcnt).Length * tBOQ.Items(memcnt).Number / 12
            End If
          End If
        End If
      End With
    Next i

    ' Transfer total number of members
    ReDim Preserve tBOQ.Items(memcnt)

    Return tBOQ

  End Function
  ''' <summary>
  ''' For each master steel column stack, makes one row for every column returned by
  ''' GetSimilarColumns. Number = (entries in the stack's SimilarList) × (entries in that column's
  ''' SimilarList). Example: stack "2,5" and column "8,11,14" give 2 × 3 = 6. Weights are parsed as
  ''' for beams, and rows are trimmed to the count actually written.
  ''' </summary>
  Function GenerateBOQHRSColumns() As sSDBOQHRS

    Dim tBOQ As New sSDBOQHRS("Steel Columns")
    Dim cnt As Integer
    Dim stackMember As Integer
    Dim MemberCount As Integer
    Dim ColumnCount As Integer
    Dim tStkColumns As sEDColumnsHRS
    Dim tSections As String()
    Dim ColumnSections As String()
    Dim tWtString As String
    Dim tWtStrings As String()
    Dim tWt As Double
    Dim i As Integer
    Dim j As Integer

    cnt = ColStacksHRS.Count()
    ' Room is reserved for 20 rows per stack on average. If the master stacks together hold more
    ' columns than that, the array grows as rows are added.
    ReDim tBOQ.Items(cnt * 20)
    MemberCount = 0

    For i = 1 To cnt
      If ColStacksHRS.Item(i).IsMaster Then

        ' count members
        stackMember = 0
        Try
          tSections = ColStacksHRS.Item(i).SimilarList.Split(",".ToCharArray)
          stackMember = tSections.GetUpperBound(0) + 1
        Catch ex As Exception
          stackMember = 1
        End Try

        tStkColumns = ColStacksHRS.Item(i).GetSimilarColumns()
        ' cnt is reused here for the column count; the outer For loop evaluated its end value
        ' once, so the number of stack iterations does not change.
        cnt = tStkColumns.Count()

        For j = 1 To cnt

          ' count members
          ColumnCount = 0
          Try
            With tStkColumns.Item(j)
              ColumnSections = .SimilarList.Split(",".ToCharArray)
              ColumnCount = ColumnSections.GetUpperBound(0) + 1
            End With
          Catch ex As Exception
            ColumnCount = 1
          End Try

          ' add an item if there are some
          MemberCount = MemberCount + 1
          ' When rows run out, the array grows to the current row plus this stack's column count.
          If MemberCount > tBOQ.Items.GetUpperBound(0) Then
            ReDim Preserve tBOQ.Items(MemberCount + cnt)
          End If
          ' Mark IDs are numbered across all stacks and padded to three digits: row 7 gives
          ' "CX007", row 123 gives "CX123".
          tBOQ.Items(MemberCount).MarkID = "CX" & Format(MemberCount, "00#")
          tBOQ.Items(MemberCount).SectID = tStkColumns(j).XSection.IDName
          tBOQ.Items(MemberCount).Length = tStkColumns(j).CLine.Length

          ' record total number of columns
          tBOQ.Items(MemberCount).Number = stackMember * ColumnCount

          tWtString = tBOQ.Items(MemberCount).SectID
          If tWtString <> "" Then
            tWtStrings = tWtString.Split("X".ToCharArray)
            If tWtStrings.GetUpperBound(0) > 0 Then
              tWt = 0
              Try
                tWt = CDbl(tWtStrings(1))
              Catch ex As Exception
                tWt = 0
              End Try
              tBOQ.Items(MemberCount).UnitWt = tWt
              tBOQ.Items(MemberCount).TotWt = tWt * tBOQ.Items(MemberCount).Length * tBOQ.Items(MemberCount).Number / 12
            End If
          End If

        Next j
      End If
    Next i

    ' Transfer total number of members
    ReDim Preserve tBOQ.Items(MemberCount)

    Return tBOQ

  End Function


  ''' <summary>
  ''' Reapplies naming preferences to five collections: continuous beams, both kinds of column
  ''' stacks, wall groups and steel beams.
  ''' </summary>
  Sub AssignIDNameFromPrefs()
    ContBeamsRC.AssignIDNameFromPrefs()
    ColStacksRC.AssignIDNameFromPrefs()
    WallGroups.AssignIDNameFromPrefs()
    BeamsHRS.AssignIDNameFromPrefs()
    ColStacksHRS.AssignIDNameFromPrefs()
  End Sub

End Structure


'==============================================================================
'==============================================================================
Public Structure sEDStory
  '==============================================================================
  '==============================================================================

  ' structure to store story data
  Public Index As Integer
  Public IDName As String
  Public Elevation As Double
  Public Height As Double

  ''' <summary>
  ''' Stores the values as given, with no check on index or elevation.
  ''' </summary>
  Sub New(ByVal inIndex As Integer, ByVal inIDName As String, ByVal inEL As Double, ByVal inHt As Double)
    Index = inIndex
    IDName = inIDName
    Elevation = inEL
    Height = inHt
  End Sub

  ''' <summary>
  ''' Missing attributes fall back to Index 1, Name "None", and Z and H of 0.
  ''' </summary>
  Sub New(ByVal inParamAtrrLIst As String())
    Index = cXMLFile.FindIntAttrFromPairList(inParamAtrrLIst, "Index", 1)
    IDName = cXMLFile.FindStrAttrFromPairList(inParamAtrrLIst, "Name", "None")
    Elevation = cXMLFile.FindDblAttrFromPairList(inParamAtrrLIst, "Z", 0)
    Height = cXMLFile.FindDblAttrFromPairList(inParamAtrrLIst, "H", 0)
  End Sub

  ''' <summary>
  ''' Returns an empty string when no parenthesis is wanted; otherwise the elevation is converted to
  ''' work units, e.g. " (EL. 12.5)".
  ''' </summary>
  Public Function GetElevationLabel(ByVal inAddParenthesis As Boolean) As String
    Dim ELLabel As String = ""
    If inAddParenthesis = True Then
      ELLabel = cApp.WorkUnits.ConvertUnitAndFormatNumber(Me.Elevation, DataTypes.Length)
      ELLabel = " (EL. " & ELLabel & ")"
    End If
    Return ELLabel
  End Function

End Structure

Public Structure sEDStorys
  Public Items() As sEDStory


  ''' <summary>
  ''' Returns the upper bound, so with slots 0 to 5 the count is 5 and slot 0 is excluded.
  ''' </summary>
  Function Count() As Integer
    If Items IsNot Nothing Then Return Items.GetUpperBound(0)
    Return 0
  End Function

  ''' <summary>
  ''' Reading an index outside 0 to Count returns a default story; writing one is ignored.
  ''' </summary>
  Default Public Property Item(ByVal Index As Integer) As sEDStory
    Get
      If Index >= 0 AndAlso Index <= Count() Then
        Return Items(Index)
      End If
      Return New sEDStory
    End Get
    Set(ByVal value As sEDStory)
      If Index >= 0 AndAlso Index <= Count() Then
        Items(Index) = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' One story per EDStory attribute line (Index, Name, Z, H), until inEndTag. A story goes to the
  ''' slot of its Index, so StoryIDs of the members find it.
  ''' </summary>
  Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim tStory As sEDStory
    ' Any stories read earlier are discarded before reading.
    ReDim Items(0)
    Do Until inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "EDStory"
          tStory = New sEDStory(inFile.AttributesPairString(","))
          ' The array grows to the largest Index seen. Gaps keep default stories, and a repeated
          ' Index overwrites the earlier story. Example: indices 1, 2 and 5 give slots 0 to 5,
          ' with slots 3 and 4 default and Count 5.
          If tStory.Index > Count() Then ReDim Preserve Items(tStory.Index)
          Items(tStory.Index) = tStory
        Case inEndTag
          Exit Do
      End Select
    Loop
    Return True
  End Function


End Structure


Public Structure sEDStoryList
  '==============================================================================
  '==============================================================================

  ' a list of whatever is needed to link with story
  Public StoryID As Integer
  Public List() As Integer

  ''' <summary>
  ''' Slot 0 is created empty, so the first Add lands at index 1.
  ''' </summary>
  Sub New(ByVal inStoryID As Integer)
    StoryID = inStoryID
    ReDim List(0)
  End Sub

  ''' <summary>
  ''' Grows the array by one slot per call; List must already exist via the constructor, or
  ''' GetUpperBound on Nothing throws.
  ''' </summary>
  Sub Add(ByVal inObjID As Integer)
    Dim x As Integer
    x = List.GetUpperBound(0) + 1
    ReDim Preserve List(x)
    List(x) = inObjID
  End Sub

End Structure


'==============================================================================
'==============================================================================
Public Structure sEDAreaObj
  '==============================================================================
  '==============================================================================

  Public ModelID As Integer
  Public IDName As String
  Public Caption As String
  Public StoryID As Integer
  Public Thickness As Double
  Public MidPlane As sGMArea

  ''' <summary>
  ''' Reads child tags until inEndTag or end of file; ModelID is taken from either a ModelID or an
  ''' ObjectID tag, whichever appears.
  ''' </summary>
  Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    ReadFromXML = False

    Dim tText As String

    While inFile.EOF = False
      inFile.ReadNextLine()
      tText = inFile.TagText
      If tText = "ModelID" OrElse tText = "ObjectID" Then
        ModelID = inFile.ValInteger
      ElseIf tText = "IDName" Then
        IDName = inFile.ValString
      ElseIf tText = "Caption" Then
        Caption = inFile.ValString
      ElseIf tText = "StoryID" Then
        StoryID = inFile.ValInteger
      ElseIf tText = "Thickness" Then
        Thickness = inFile.ValDouble
      ElseIf tText = "MidPlane" Then
        ' The mid-plane is read through its own end tag, so reading resumes after it.
        MidPlane = mDetailingETABS.ReadMidPlaneFromXML(inFile, inFile.TagTextEnd)
        MidPlane.IsOrderClockwiseXY()
      ElseIf tText = inEndTag Then
        Exit While
      End If
    End While

  End Function

End Structure


'==============================================================================
'==============================================================================
Public Structure sEDSlabOutline
  '==============================================================================
  '==============================================================================

  Public ModelID As Integer
  Public IDName As String
  Public SlabType As String
  Public ZOffset As Double
  Public StoryID As Integer
  Public Tag As String
  Public SectionID As String
  Public Thickness As Double
  Public OffsetZ As Double
  Public SectionType As ADISlabSectionTypes
  Public MatProps As sMatPropRC

  Public AreaObj As sEDAreaObj


  Public XMLTag As String

  ''' <summary>
  ''' Structure assignment copies every field, but reference-type fields in the copy still point to
  ''' the same objects.
  ''' </summary>
  Function Duplicate() As sEDSlabOutline
    Duplicate = Me
  End Function


  ''' <summary>
  ''' Only thickness, ModelID as text and the mid-plane as a 2D polygon in model coordinates carry
  ''' over to the SD outline.
  ''' </summary>
  Function ToSDSlabOutLine() As sSDSlabOutline
    ToSDSlabOutLine = New sSDSlabOutline
    ToSDSlabOutLine.Thickness = AreaObj.Thickness
    ToSDSlabOutLine.ModelID = ModelID.ToString()
    ToSDSlabOutLine.MidPlane = AreaObj.MidPlane.ToPolygon2D(CoordinateTypes.Model)
  End Function

  ''' <summary>
  ''' Same conversion as for slabs, without thickness.
  ''' </summary>
  Function ToSDOpeningOutLine() As sSDOpeningOutline
    ToSDOpeningOutLine = New sSDOpeningOutline
    ToSDOpeningOutLine.ModelID = ModelID.ToString()
    ToSDOpeningOutLine.MidPlane = AreaObj.MidPlane.ToPolygon2D(CoordinateTypes.Model)
  End Function


  Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

    'Type,Name,H,MatProp,MatAngle,DiaphragmType,DiaphragmName,Notional,Seismic,Color,ShellType,ShellThick,BendThick,WeightModifier,MassModifier
    'SHELL,SLABA,0.25,Mtl2,0,Rigid,~GLOBAL~,No,No,Yellow,ThinShell,5,,1,1
    '  1 - slabs
    '  2 - slabs(other)
    '  4 - openings
    '  14 - walls
    ReadFromXML = False

    ' The area object consumes lines up to the end tag of the current element, so this reader does
    ' not read further itself.
    AreaObj.ReadFromXML(inFile, inFile.TagTextEnd)

    Dim sBound As New sBounds3D(0)
    AreaObj.MidPlane.UpdateBounds3D(sBound, CoordinateTypes.Model)


    Dim Vert(2) As sPoint2D
    Dim Center As sPoint2D
    Dim maxDist As Double
    Dim dist As Double
    Dim i As Integer
    'Put each outline in the correct story
    Me.StoryID = AreaObj.StoryID
    ' StoryID and ModelID are copied up from the area object so collections can filter outlines by
    ' story without reaching into AreaObj.
    Me.ModelID = AreaObj.ModelID

  End Function

  ''' <summary>
  ''' Widens inBound by the mid-plane's extent in model coordinates.
  ''' </summary>
  Sub UpdateBounds3D(ByRef inBound As sBounds3D)
    AreaObj.MidPlane.UpdateBounds3D(inBound, CoordinateTypes.Model)
  End Sub

End Structure


'==============================================================================
'==============================================================================
Public Structure sEDSlabOutlines
  '==============================================================================
  '==============================================================================

  ' ids to help catagorize
  Public IDName As String

  ' data
  Public Items() As sEDSlabOutline

  ' xml writing and reading
  Public ObjXMLTag As String

  ''' <summary>
  ''' The tag set here names the item element this collection reads.
  ''' </summary>
  Sub New(ByVal inObjXMLTag As String)
    ObjXMLTag = inObjXMLTag
  End Sub

  ''' <summary>
  ''' Upper bound of the array; an unallocated array counts as 0.
  ''' </summary>
  Function Count() As Integer
    If Not Items Is Nothing Then
      Count = Items.GetUpperBound(0)
    Else
      Count = 0
    End If
  End Function

  Default Public Property Item(ByVal Index As Integer) As sEDSlabOutline
    Get
      If Index >= 0 AndAlso Index <= Count() Then
        Return Items(Index)
      End If
      Return New sEDSlabOutline
    End Get
    Set(ByVal value As sEDSlabOutline)
      If Index >= 0 AndAlso Index <= Count() Then
        Items(Index) = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Grows by one slot; on an empty collection this creates slots 0 and 1 and puts the item at 1.
  ''' </summary>
  Sub Add(ByVal inObj As sEDSlabOutline)
    Dim UpperBnd As Integer
    UpperBnd = Count() + 1

    ReDim Preserve Items(UpperBnd)
    Items(UpperBnd) = inObj
  End Sub

  ''' <summary>
  ''' Appends items 1 to Count of the other list after this list's last item, leaving slot 0 of the
  ''' other list out.
  ''' </summary>
  Sub Add(ByVal inObjs As sEDSlabOutlines)
    ' for adding objs from another list
    Dim UpperBnd As Integer
    Dim ThisCount As Integer
    Dim i As Integer

    ThisCount = inObjs.Count()
    UpperBnd = Count()

    ReDim Preserve Items(UpperBnd + ThisCount)
    For i = 1 To ThisCount
      Items(UpperBnd + i) = inObjs.Item(i)
    Next i

  End Sub

  ''' <summary>
  ''' Pre-sizes Items to slots 0 to 10 and fills from slot 1, growing by 10 spare slots at a time;
  ''' at the end tag the array is trimmed to the count read. Example: on the 11th item the array is
  ''' resized to 21, and with 12 items it is trimmed to 12.
  ''' </summary>
  Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    ReadFromXML = False

    ' start indexing at 1
    Dim cnt As Integer
    Dim tText As String
    Dim tTextEnd As String

    ' establish memory
    cnt = 10
    ReDim Items(cnt)
    cnt = 0

    ' A collection read without a set tag accepts the default item tag; items tagged EDSlabObject
    ' are accepted either way.
    If ObjXMLTag = "" Then ObjXMLTag = "EDSlabObject"

    While inFile.EOF = False
      inFile.ReadNextLine()
      tText = inFile.TagText
      If tText = "EDSlabObject" OrElse tText = ObjXMLTag Then

        cnt += 1
        If cnt > Items.GetUpperBound(0) Then
          ReDim Preserve Items(cnt + 10)
        End If
        Items(cnt).ReadFromXML(inFile, inFile.TagTextEnd)

      ElseIf tText = inEndTag Then
        ReDim Preserve Items(cnt)
        Exit While
      End If
    End While

  End Function


End Structure
