' Holds one 2D drawing view as a value type: its entity collections (points, lines, polylines,
' areas, dimension lines, tables, annotations, grid systems and rebar calls), its scale, bounds
' and caption, and the routines that serialize, transform, style and draw them. The Entities array
' gathers those collections into fixed slots so most operations loop over one list. After a
' collection field is reassigned, Entities still holds the earlier collection until
' UpdateEntitiesList runs again. ReadFromXML and FinalizeView rebuild that list and then look up
' draw and text properties from the view options by each item's display tag. Duplicate round-trips
' the view through a temp XML file, and GetClip builds on such copies. Option Compare Text makes
' every string comparison below case-insensitive, including XML tag matching, layer names and the
' "<Skip>" caption marker.
Option Compare Text

Imports System.Drawing

Partial Public Structure sView2D
    Implements iGraphicEntity2D
    Implements IComparable

    ''' <summary>
    ''' Slot indexes into Entities. This order is also the order in which Draw2D and
    ''' WriteToGraphicFile visit the collections, so areas are painted first and rebar calls last.
    ''' GridLines has a slot, but UpdateEntitiesList never fills it, so that slot stays Nothing and
    ''' every loop skips it.
    ''' </summary>
    Private Enum EntTypes
        Areas
        GridLines
        GridSystems
        Points
        Lines
        PLines
        DimLines
        Tables
        Annotations
        RebarCalls
    End Enum

    ''' <summary>
    ''' Set only by the constructor. WriteToXML does not write it, so a view read back from XML
    ''' keeps whatever name it was constructed with.
    ''' </summary>
    Public IDName As String
    Public Caption As sViewCaption
    Public ViewType As String
    Public ObjType As String
    Public ObjMatType As Integer
    Public BaseViewID As String
    Public ScaleX As Double
    Public ScaleY As Double
    Public Outline As sRectangle2D
    Public Bounds As sBounds2D
    ''' <summary>
    ''' Bounds from before editing. It is written to XML only when Edited is True.
    ''' SynchorizeWithEditedView uses its lower-left corner as the offset that brings edited items
    ''' back into this view's coordinates.
    ''' </summary>
    Public BoundsPrev As sBounds2D
    Public GridLines As sGridLines2D
    Public GridSystems As sGridSystems2D
    Public Points As sPoints2D
    Public Lines As sLines2D
    Public Plines As sPolyLines2D
    Public Areas As sPolygons2D
    Public Annotations As sAnnotations2D
    Public DimLines As sDimLines2D
    Public Tables As sTextTables
    Public RebarCalls As sLineDotCalls
    ''' <summary>
    ''' OutlineOnly makes Draw2D paint only the outline and caption. This mode is not written to
    ''' XML, and ReadFromXML turns OutlineOnly back into AllObjects.
    ''' </summary>
    Public DrawObjectMode As GraphicObjectsDrawModes
    Public IsChild As Boolean
    ''' <summary>
    ''' Element name for the opening and closing node in WriteToXML. ReadFromXML also stops on its
    ''' closing tag and resets it to View2D when it is empty.
    ''' </summary>
    Public XMLTag As String
    Public MembTag As String
    ''' <summary>
    ''' Public flag written and read as the "Edited" node. It is separate from the interface's
    ''' Edited property further down, which has its own empty implementation.
    ''' </summary>
    Public Edited As Boolean
    ''' <summary>
    ''' Copied from the edited view in SynchorizeWithEditedView, but not written to XML.
    ''' </summary>
    Public Tag As String


    Public UnitsType As String

    ''' <summary>
    ''' Base text height, symbol height and line thickness. They are seeded from the sheet setup in
    ''' the constructor and then carried through XML and edit synchronization.
    ''' </summary>
    Public BasicTextH As Double
    Public BasicSymbH As Double
    Public BasicLineTh As Double
    ''' <summary>
    ''' One slot per EntTypes value, each holding one collection field as iGraphicEntities2D, and
    ''' loops over 0..myNEnts skip Nothing slots. A view declared without the String constructor has
    ''' this array Nothing, and ComputeBounds and ReadFromXML rebuild it before use.
    ''' </summary>
    Public Entities() As iGraphicEntities2D
    ''' <summary>
    ''' Upper bound of Entities, equal to EntTypes.RebarCalls (9), so the array has ten slots.
    ''' </summary>
    Private myNEnts As Integer


    ''' <summary>
    ''' An empty view named inIDName, drawn with all its objects at scale 1 and the sheet setup's
    ''' basic text, symbol and line sizes, with its entity list set up.
    ''' </summary>
    Public Sub New(ByVal inIDName As String)
        IDName = inIDName
        XMLTag = "View2D"
        ScaleX = 1
        ScaleY = 1
        ' The sizes are copied from the preferences at construction time, so later preference
        ' changes do not alter an existing view.
        BasicTextH = cAppDet.PrefMain.Drg.Setup.BasicTextH
        BasicSymbH = cAppDet.PrefMain.Drg.Setup.BasicSymbH
        BasicLineTh = cAppDet.PrefMain.Drg.Setup.BasicLineTh
        DrawObjectMode = GraphicObjectsDrawModes.AllObjects
        Caption.Visible = True
        Points = New sPoints2D(0)
        Lines = New sLines2D(0)
        Plines = New sPolyLines2D(0)
        Areas = New sPolygons2D(0)
        Annotations = New sAnnotations2D(0)
        DimLines = New sDimLines2D(0)
        GridSystems = New sGridSystems2D(0)
        RebarCalls = New sLineDotCalls(0)
        ReDim Tables.Tables(0)
        Bounds = New sBounds2D(0)
        BoundsPrev = New sBounds2D(0)
        ' The last slot index is set before the array is sized, because UpdateEntitiesList writes
        ' into fixed slots and would throw on an array that is Nothing.
        myNEnts = EntTypes.RebarCalls
        ReDim Entities(myNEnts)
        Call UpdateEntitiesList()
    End Sub

    ''' <summary>
    ''' Makes a separate copy by writing the view to a fixed temp file and reading it back into a
    ''' new view. Only what WriteToXML writes is carried over: the copy's IDName is "A", and
    ''' IsChild, Tag and DrawObjectMode take their constructor defaults. ReadFromXML also reassigns
    ''' draw and text properties from the current view options. If any step throws, the method
    ''' returns this view's own value instead.
    ''' </summary>
    Public Function Duplicate() As sView2D
        Try
            Const xTempFile As String = "a1.xml"

            Dim sPath As String = cApp.TempPath & xTempFile
            Dim xVT As cXMLFile
            Dim rtnV As sView2D


            xVT = New cXMLFile(sPath, OpenMode.Output)
            WriteToXML(xVT, 1)
            xVT.CloseFile()

            xVT = New cXMLFile(sPath, OpenMode.Input)
            ' The end tag "/View2d" matches the written "/View2D" closing node because comparison
            ' is case-insensitive.
            rtnV = New sView2D("A")
            rtnV.ReadFromXML(xVT, "/View2d")
            xVT.CloseFile()

            ' The temp file is deleted only when running as a release build; otherwise it is left
            ' on disk.
            If cApp.ForRelease Then Kill(sPath)

            rtnV.UpdateEntitiesList()

            Return rtnV

        Catch ex As Exception
            Return Me
        End Try
    End Function

    ''' <summary>
    ''' Bounds with zero or negative width or height cannot clip, so they yield an unclipped copy.
    ''' For example, width 10 and height 0 returns Duplicate() unchanged.
    ''' </summary>
    Public Function GetClip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) As sView2D
        If inBounds.Width > 0 And inBounds.Height > 0 Then
            Dim rect As sRectangle2D = inBounds.ToRectangle
            Return GetClip(rect, inRetain)
        End If
        Return Duplicate()

    End Function
    Public Function GetClip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) As sView2D
        Dim pg1 As New sPolygon2D(inRect)
        Return GetClip(pg1, inRetain)
    End Function
    ''' <summary>
    ''' Clips a copy and never this view. Only Lines and Areas are cut by the polygon, with inRetain
    ''' passed on to their own Clip methods. Points, polylines, annotations, dimension lines,
    ''' tables, grid systems and rebar calls come through untouched.
    ''' </summary>
    Public Function GetClip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) As sView2D
        Dim rtnV As sView2D

        rtnV = Duplicate()

        rtnV.Lines.Clip(inPg, inRetain)

        rtnV.Areas.Clip(inPg, inRetain)

        Return rtnV

    End Function
    ''' <summary>
    ''' Sets each item dead, then alive again if its DisplayTag equals one of the layer names. The
    ''' inner loop starts at 1, so inLayers(0) is never compared and the array is used as 1-based.
    ''' With {"", "Beams", "Slabs"}, an item tagged "beams" is set alive because comparison ignores
    ''' case, and one tagged "Walls" is set dead. Collections are read from item 1 to Count, and
    ''' Nothing slots are skipped.
    ''' </summary>
    Public Function SetAliveForLayers(ByVal inLayers() As String) As Boolean
        Dim n, i As Integer
        Dim nEnts As Integer
        Dim nLayers As Integer

        nLayers = inLayers.GetUpperBound(0)

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    Entities(n).Item(i).IsAlive = False
                    For j = 1 To nLayers
                        If (Entities(n).Item(i).DisplayTag = inLayers(j)) Then
                            Entities(n).Item(i).IsAlive = True
                            Exit For
                        End If
                    Next j
                Next i
            End If
        Next n
    End Function


    ''' <summary>
    ''' Same pattern as SetAliveForLayers, but it matches each item's EntityType() string against
    ''' inTypes(1) upward. inTypes(0) is ignored, and an array with only slot 0 matches nothing
    ''' after every item's IsAlive has been set False.
    ''' </summary>
    Public Function SetAliveForEntityTypes(ByVal inTypes() As String) As Boolean
        Dim n, i As Integer
        Dim nEnts As Integer
        Dim nTypes As Integer

        nTypes = inTypes.GetUpperBound(0)

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    Entities(n).Item(i).IsAlive = False
                    For j = 1 To nTypes
                        If (Entities(n).Item(i).EntityType() = inTypes(j)) Then
                            Entities(n).Item(i).IsAlive = True
                            Exit For
                        End If
                    Next j
                Next i
            End If
        Next n
    End Function


    ''' <summary>
    ''' Copies each item's Tag into its DisplayTag. The item is read into a local, changed, and
    ''' handed back with SetItem so the collection receives the changed item.
    ''' </summary>
    Public Function AssignEntityTagToDisplayTag() As Boolean
        Dim n, i As Integer
        Dim nEnts As Integer
        Dim xEnt As iGraphicEntity2D
        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count
                For i = 1 To nEnts
                    xEnt = Entities(n).Item(i)
                    xEnt.DisplayTag = xEnt.Tag
                    Entities(n).SetItem(i, xEnt)
                Next i
            End If
        Next n
    End Function

    ''' <summary>
    ''' An item is alive only when its EntityType() is in inTypes and its Tag is in inLayers. Note
    ''' that it checks Tag, not DisplayTag as SetAliveForLayers does, and both arrays are read from
    ''' index 1. With types {"", "sTextBox"} and layers {"", "Beams"}, a text box tagged "Beams"
    ''' becomes alive, while a callout tagged "Beams" or a text box tagged "Slabs" becomes dead.
    ''' </summary>
    Public Function SetAliveForLayerAndEntityTypes(ByVal inLayers() As String, ByVal inTypes() As String) As Boolean
        Dim n, i As Integer
        Dim nEnts As Integer
        Dim nTypes As Integer
        Dim nLayers As Integer
        Dim xEnt As iGraphicEntity2D
        Dim goodType, goodLayer As Boolean
        Dim p, k As Integer

        nTypes = inTypes.GetUpperBound(0)
        nLayers = inLayers.GetUpperBound(0)

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    Entities(n).Item(i).IsAlive = False
                    goodLayer = False
                    goodType = False
                    For p = 1 To nTypes
                        If (Entities(n).Item(i).EntityType() = inTypes(p)) Then
                            goodType = True
                            Exit For
                        End If
                    Next p
                    For k = 1 To nLayers
                        If (Entities(n).Item(i).Tag = inLayers(k)) Then
                            goodLayer = True
                            Exit For
                        End If
                    Next k
                    ' The combined result is stored through a local and SetItem, as in
                    ' AssignEntityTagToDisplayTag.
                    xEnt = Entities(n).Item(i)
                    xEnt.IsAlive = goodLayer And goodType
                    Entities(n).SetItem(i, xEnt)
                    goodType = Entities(n).Item(i).IsAlive
                Next i
            End If
        Next n
    End Function

    ''' <summary>
    ''' Sets IsAlive to inVal only on items whose DisplayTag matches. Every other item keeps its
    ''' current state, so calls for several tags accumulate.
    ''' </summary>
    Public Function SetAliveForDispTag(ByVal inDispTag As String, ByVal inVal As Boolean) As Boolean
        Dim n, i As Integer
        Dim nEnts As Integer

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    If (Entities(n).Item(i).DisplayTag = inDispTag) Then
                        Entities(n).Item(i).IsAlive = inVal
                    End If
                Next i
            End If
        Next n
    End Function

    ''' <summary>
    ''' True only when the view has at least one table and Lines, Areas and Plines each hold no more
    ''' than one item; other collections are not checked. For example, 2 tables, 1 line and no areas
    ''' or polylines gives True, and 2 tables with 2 lines gives False. No tables always gives
    ''' False.
    ''' </summary>
    Public Function CheckOnlyHasTables() As Boolean
        If (Tables.Count > 0) Then
            If (Lines.Count > 1 Or Areas.Count > 1 Or Plines.Count > 1) Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes the view as one XMLTag node, with scalar values first and child collections nested
    ''' one tab deeper. Each element name must match a Case label in ReadFromXML; for example,
    ''' ObjType is written as "ObjectType" and Outline uses X1, Y1, W and H. Edited and Bounds2DPrev
    ''' appear only when Edited is True, so an unedited view reads back with Edited False and
    ''' BoundsPrev unchanged. ReadFromXML accepts the nodes in any order.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            Caption.WriteToXML(inFile, inTabs + 1)
            .WriteValueLine("UnitsType", UnitsType, inTabs + 1)
            .WriteValueLine("BasicTextH", BasicTextH, inTabs + 1)
            .WriteValueLine("BasicSymbH", BasicSymbH, inTabs + 1)
            .WriteValueLine("BasicLineTh", BasicLineTh, inTabs + 1)
            .WriteValueLine("ScaleX", ScaleX, inTabs + 1)
            .WriteValueLine("ScaleY", ScaleY, inTabs + 1)
            .WriteValueLine("ObjectType", ObjType, inTabs + 1)
            .WriteValueLine("ObjMatType", ObjMatType, inTabs + 1)
            .WriteValueLine("ViewType", ViewType, inTabs + 1)
            .WriteValueLine("BaseViewID", BaseViewID, inTabs + 1)
            .WriteValueLine("MembTag", MembTag, inTabs + 1)
            If Edited Then
                .WriteValueLine("Edited", Edited.ToString(), inTabs + 1)
                BoundsPrev.WriteAttributesToXML(inFile, inTabs + 1, "Bounds2DPrev")
            End If

            Outline.WriteAttributesToXML(inFile, inTabs + 1, "Outline")
            Bounds.WriteAttributesToXML(inFile, inTabs + 1, "Bounds2D")
            GridSystems.WriteToXML(inFile, inTabs + 1)

            Points.WriteToXML(inFile, inTabs + 1)
            Lines.WriteToXML(inFile, inTabs + 1)
            Areas.WriteToXML(inFile, inTabs + 1)
            Plines.WriteToXML(inFile, inTabs + 1)

            Annotations.WriteToXML(inFile, inTabs + 1)
            DimLines.WriteToXML(inFile, inTabs + 1)
            RebarCalls.WriteToXML(inFile, inTabs + 1)

            Tables.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function


    ''' <summary>
    ''' Sets Bounds to the joint bounds of all alive entities, and Outline to the same rectangle.
    ''' A view with no entities keeps zero-size bounds at its old lower-left corner.
    ''' </summary>
    Public Sub ComputeBounds()
        ' Accumulator that each collection's UpdateBounds widens in turn.
        Dim tB As New sBounds2D(0)
        ' A view declared without the String constructor has no Entities array, so it is built
        ' here to give the loop slots to read.
        If Entities Is Nothing Then
            myNEnts = EntTypes.RebarCalls
            ReDim Entities(myNEnts)
            Call UpdateEntitiesList()
        End If
        For n As Integer = 0 To myNEnts
            If Not (Entities(n) Is Nothing) Then Entities(n).UpdateBounds(tB)
        Next n
        ' For old Bounds with MinX 5 and MinY 3, this gives X from 5 to 5 and Y from 3 to 3. If
        ' that still fails IsValid, the bounds fall back to all zeros at the origin.
        If Not tB.IsValid Then
            tB.MinX = Bounds.MinX : tB.MaxX = Bounds.MinX
            tB.MinY = Bounds.MinY : tB.MaxY = Bounds.MinY
            If Not tB.IsValid Then tB = New sBounds2D(0, 0, 0, 0)
        End If
        Bounds.MinX = tB.MinX : Bounds.MinY = tB.MinY
        Bounds.MaxX = tB.MaxX : Bounds.MaxY = tB.MaxY
        Outline.X1 = tB.MinX
        Outline.Y1 = tB.MinY
        Outline.Width = tB.MaxX - tB.MinX
        Outline.Height = tB.MaxY - tB.MinY
    End Sub

    ''' <summary>
    ''' Reads MinX, MinY, MaxX and MaxY from the current node's comma-separated attribute pairs,
    ''' using 0 for any that is missing.
    ''' </summary>
    Private Shared Function ReadBoundsAttributes(ByRef inFile As cXMLFile) As sBounds2D
        Dim tA() As String = inFile.AttributesPairString(",")
        Dim tB As sBounds2D
        tB.MinX = cXMLFile.FindDblAttrFromPairList(tA, "MinX", 0)
        tB.MinY = cXMLFile.FindDblAttrFromPairList(tA, "MinY", 0)
        tB.MaxX = cXMLFile.FindDblAttrFromPairList(tA, "MaxX", 0)
        tB.MaxY = cXMLFile.FindDblAttrFromPairList(tA, "MaxY", 0)
        Return tB
    End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes, after the opening tag has been read, and rebuilds the
    ''' entity list. Items written with a display tag in place of their draw properties get them
    ''' from the view options again, as FinalizeView gives them. A missing "Edited" node leaves
    ''' the view unedited.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim tA() As String
        ' A view declared without the String constructor has an empty XMLTag and no Entities
        ' array. Both are set here so the closing-tag check and UpdateEntitiesList work.
        If XMLTag = "" Then XMLTag = "View2D"
        If Entities Is Nothing Then
            myNEnts = EntTypes.RebarCalls
            ReDim Entities(myNEnts)
        End If
        ' Reads one line at a time and dispatches on its tag. Each child reader is given its own
        ' closing tag, and tags not listed are passed over. The loop ends at inEndTag, at this
        ' view's closing tag, or at end of file.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ViewCaption" : Caption.ReadFromXML(inFile, "/ViewCaption")
                Case "UnitsType" : UnitsType = inFile.ValString
                Case "BasicTextH" : BasicTextH = inFile.ValDouble
                Case "BasicSymbH" : BasicSymbH = inFile.ValDouble
                Case "BasicLineTh" : BasicLineTh = inFile.ValDouble
                Case "ScaleX" : ScaleX = inFile.ValDouble
                Case "ScaleY" : ScaleY = inFile.ValDouble
                Case "ObjectType" : ObjType = inFile.ValString
                Case "ObjMatType" : ObjMatType = inFile.ValInteger
                Case "ViewType" : ViewType = inFile.ValString
                Case "BaseViewID" : BaseViewID = inFile.ValString
                Case "MembTag" : MembTag = inFile.ValString
                Case "Edited" : Edited = inFile.ValBool
                Case "Bounds2DPrev" : BoundsPrev = ReadBoundsAttributes(inFile)
                Case "Bounds2D" : Bounds = ReadBoundsAttributes(inFile)
                ' Outline attributes use the short names W and H for width and height, with 0 for
                ' any missing value.
                Case "Outline"
                    tA = inFile.AttributesPairString(",")
                    Outline.X1 = cXMLFile.FindDblAttrFromPairList(tA, "X1", 0)
                    Outline.Y1 = cXMLFile.FindDblAttrFromPairList(tA, "Y1", 0)
                    Outline.Width = cXMLFile.FindDblAttrFromPairList(tA, "W", 0)
                    Outline.Height = cXMLFile.FindDblAttrFromPairList(tA, "H", 0)
                Case "GridSystems2D" : GridSystems.ReadFromXML(inFile, "/GridSystems2D")
                Case "Points2D" : Points.ReadFromXML(inFile, "/Points2D")
                Case "Lines2D" : Lines.ReadFromXML(inFile, "/Lines2D")
                Case "Polygons2D" : Areas.ReadFromXML(inFile, "/Polygons2D")
                Case "Polylines2D" : Plines.ReadFromXML(inFile, "/Polylines2D")
                Case "Annotations2D" : Annotations.ReadFromXML(inFile, "/Annotations2D")
                Case "DimLines2D" : DimLines.ReadFromXML(inFile, "/DimLines2D")
                Case "RebarCalls" : RebarCalls.ReadFromXML(inFile, "/RebarCalls")
                Case "TextTables" : Tables.ReadFromXML(inFile, "/TextTables")
                ' Matching ignores case, so an end tag such as "/View2d" also stops the loop here.
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        ' An outline-only mode does not survive a read; any other mode is kept as it was before
        ' reading.
        If DrawObjectMode = GraphicObjectsDrawModes.OutlineOnly Then DrawObjectMode = GraphicObjectsDrawModes.AllObjects
        ' The list must be rebuilt before the property passes below, which reach most collections
        ' only through Entities.
        Call UpdateEntitiesList()
        Call AssignDrawPropertiesFromViewOpts()
        Call AssignTextPropertiesFromViewOpts()
        Return True
    End Function


    ''' <summary>
    ''' Appends the other view's collections into this one. Tables are not merged, and neither
    ''' Bounds nor Entities is refreshed here; FinalizeView refreshes both.
    ''' </summary>
    Public Sub Add(ByVal inV2 As sView2D)
        GridSystems.Add(inV2.GridSystems)
        Points.Add(inV2.Points)
        Lines.Add(inV2.Lines)
        Plines.Add(inV2.Plines)
        Areas.Add(inV2.Areas)
        Annotations.Add(inV2.Annotations)
        RebarCalls.Add(inV2.RebarCalls)
        DimLines.Add(inV2.DimLines)
    End Sub

    ''' <summary>
    ''' Shifts the outline and both bounds by the same offset as the entities, so the bounds stay
    ''' consistent without a ComputeBounds call. The caption's stored bounds are not moved.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        Dim i As Integer

        Outline.Move(inDx, inDy)
        Bounds.Move(inDx, inDy)
        BoundsPrev.Move(inDx, inDy)
        For i = 0 To myNEnts
            If (Entities(i) Is Nothing) Then
            Else : Entities(i).Move(inDx, inDy)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Scales only the entity collections. Outline, Bounds, BoundsPrev and the ScaleX/ScaleY fields
    ''' stay unchanged until ComputeBounds recomputes the bounds from the scaled entities.
    ''' </summary>
    Public Sub Scale(ByVal inSx As Double, ByVal inSy As Double)
        Dim i As Integer
        For i = 0 To myNEnts
            If (Entities(i) Is Nothing) Then
            Else : Entities(i).Scale(inSx, inSy)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Has each collection record its current geometry as its previous state, passing the offset
    ''' along. SynchorizeWithEditedView later matches against these previous positions.
    ''' </summary>
    Public Function CopyCurrentStateToPrvious(ByVal inDx As Double, ByVal inDy As Double) As FunctionResponse
        Dim n As Integer

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                Entities(n).CopyCurrentToPrevious(inDx, inDy)
            End If
        Next n
    End Function

    ''' <summary>
    ''' Copies edits made in another copy of this view back into this one. An edited item in inView
    ''' is matched to an item here whose current points equal the edited item's previous points,
    ''' within a point-merge tolerance. The match is then replaced by the edited item and moved by
    ''' minus inView.BoundsPrev's lower-left corner. Dimension lines match on both end points,
    ''' callouts on their point lists, text boxes on their reference point, and rebar calls on their
    ''' callout points.
    ''' </summary>
    Public Function SynchorizeWithEditedView(ByRef inView As sView2D) As FunctionResponse
        Dim nCCalls, i, p, k As Integer
        Dim xCall As sCallOut2D
        Dim dx, dy As Double


        Dim nLns, xNDimLines As Integer
        nLns = DimLines.Count
        xNDimLines = inView.DimLines.Count
        ' Offset applied to every copied item. For example, BoundsPrev.MinX 100 and MinY 50 moves
        ' each copied item by (-100, -50).
        dx = -inView.BoundsPrev.MinX
        dy = -inView.BoundsPrev.MinY

        Dim myTol As Double
        ' Tolerance scales with the edited view: AverageSize 5000 gives 5, while AverageSize 4
        ' gives 0.004, which is raised to the 0.01 floor. It is set on the shared cApp.Tol for the
        ' comparisons below and reset at the end.
        myTol = inView.Bounds.AverageSize / 1000

        If (myTol < 0.01) Then myTol = 0.01

        cApp.Tol.SetPointMerge(myTol)
        Dim j, xNCalls As Integer
        Dim xCalls As sCallOut2D
        Dim xTxt As sTextBox
        Dim vTxt As sTextBox
        Dim n, m As Integer
        Dim xDmL, yDmL As sDimLine2D

        For m = 1 To xNDimLines
            yDmL = inView.DimLines.Item(m)
            ' Only edited dimension lines are looked up, and only the first matching line here is
            ' replaced.
            If (yDmL.Edited = True) Then
                For n = 1 To nLns
                    xDmL = DimLines.Item(n)
                    If (cApp.CompareObjectsMatch(xDmL.Pt1, inView.DimLines.Item(m).Pt1Prev, False) = True) Then
                        If (cApp.CompareObjectsMatch(xDmL.Pt2, inView.DimLines.Item(m).Pt2Prev, False) = True) Then
                            DimLines.DimLines(n) = inView.DimLines.Item(m)
                            DimLines.DimLines(n).Move(dx, dy)
                            Exit For
                        End If
                    End If
                Next n
            End If
        Next m

        nLns = Annotations.Count
        xNDimLines = inView.Annotations.Count
        ' Annotations are matched only against annotations of the same EntityType. There is no
        ' Exit For here, so every matching annotation is replaced, not just the first.
        For m = 1 To xNDimLines
            If (inView.Annotations.Items(m).Edited() = True) Then
                Select Case inView.Annotations.Items(m).EntityType()
                    Case "sCallOut2D"
                        xCalls = inView.Annotations.Items(m)
                        For n = 1 To nLns
                            Select Case Annotations.Items(n).EntityType()
                                Case "sCallOut2D"
                                    xCall = Annotations.Items(n)
                                    If (cApp.CompareObjectsMatch(xCall.Points, xCalls.PtsPrev, False) = True) Then
                                        Annotations.Items(n) = inView.Annotations.Items(m)
                                        Annotations.Items(n).Move(dx, dy)
                                    End If
                            End Select
                        Next n
                    Case "sTextBox"
                        vTxt = inView.Annotations.Items(m)
                        For n = 1 To nLns
                            Select Case Annotations.Items(n).EntityType()
                                Case "sTextBox"
                                    xTxt = Annotations.Items(n)
                                    If (cApp.CompareObjectsMatch(xTxt.RefPoint, vTxt.RefPtPrev, False) = True) Then
                                        Annotations.Items(n) = inView.Annotations.Items(m)
                                        Annotations.Items(n).Move(dx, dy)
                                    End If
                            End Select
                        Next n
                End Select
            End If
        Next m

        nCCalls = RebarCalls.Count
        xNCalls = inView.RebarCalls.Count
        For k = 1 To xNCalls
            ' For a rebar call, the callout, its lines and its dots are copied as a unit into the
            ' first match, and the call's other fields here are kept.
            If (inView.RebarCalls.Items(k).CallOut.Edited() = True) Then
                For n = 1 To nCCalls
                    If (cApp.CompareObjectsMatch(RebarCalls.Item(n).CallOut.Points, inView.RebarCalls.Item(k).CallOut.PtsPrev, False) = True) Then
                        RebarCalls.Items(n).CallOut = inView.RebarCalls.Item(k).CallOut
                        RebarCalls.Items(n).Lines = inView.RebarCalls.Item(k).Lines
                        RebarCalls.Items(n).Dots = inView.RebarCalls.Item(k).Dots
                        RebarCalls.Items(n).Move(dx, dy)
                        Exit For
                    End If
                Next n
            End If
        Next k
        ' View-level settings are taken from inView; Bounds, Outline, BoundsPrev and Edited are
        ' not.
        ViewType = inView.ViewType
        ObjType = inView.ObjType
        ObjMatType = inView.ObjMatType
        BasicLineTh = inView.BasicLineTh
        BasicSymbH = inView.BasicSymbH
        BasicTextH = inView.BasicTextH
        Caption = inView.Caption
        MembTag = inView.MembTag
        ScaleX = inView.ScaleX
        ScaleY = inView.ScaleY
        Tag = inView.Tag
        cApp.Tol.ReSetPointMerge()
    End Function

    ''' <summary>
    ''' Restyles the view in the Ghost view-option style for the current output device. Every item
    ''' with a non-empty DisplayTag gets the Ghost draw and text properties, whatever its tag is;
    ''' items with no DisplayTag keep theirs. Rebar calls are also in Entities, and the second loop
    ''' additionally sets each call's lines, callout and dots directly when the call has a
    ''' DisplayTag.
    ''' </summary>
    Public Function AssignGhostProperties() As Boolean
        Dim n, i, k, nEnts As Integer
        Dim sTag As String

        Dim sG As String = RCDetViewItems.Ghost.ToString
        Dim xOD As OutputDevices = cApp.OutputDevice
        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    sTag = Entities(n).Item(i).DisplayTag
                    If (sTag <> "") Then
                        Entities(n).SetItemDrawProperties(i, cApp.GetDrawPropertiesFromViewOpts(sG, xOD))
                        Entities(n).SetItemTextProperties(i, cApp.GetTextPropertiesFromViewOpts(sG, xOD))
                    End If
                Next i
            End If
        Next n

        Dim xEnt As sLineDotCall
        For i = 1 To RebarCalls.Count
            sTag = RebarCalls.Items(i).DisplayTag
            If (sTag <> "") Then
                With RebarCalls.Items(i)
                    For k = 1 To .Lines.Count
                        .Lines.PLines(k).DrawProps = cApp.GetDrawPropertiesFromViewOpts(sG, xOD)
                    Next k
                    .CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(sG, xOD)
                    .CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(sG, xOD)
                    For k = 1 To .Dots.Count
                        .Dots.Points(k).DrawProps = cApp.GetDrawPropertiesFromViewOpts(sG, xOD)
                    Next k
                End With
            End If
        Next i
    End Function

    ''' <summary>
    ''' Looks up each tagged item's draw properties and arrowheads from the view options, using that
    ''' item's own DisplayTag and the current output device. Items without a DisplayTag keep what
    ''' they have.
    ''' </summary>
    Public Function AssignDrawPropertiesFromViewOpts() As Boolean
        Dim n, i, nEnts, nPts As Integer
        Dim xDp As sDrawProperties
        Dim xT As sTextProperties
        Dim sTag As String
        Dim xArr1, xArr2 As sArrowHead

        Dim xOD As OutputDevices
        xOD = cApp.OutputDevice

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    sTag = Entities(n).Item(i).DisplayTag
                    If (sTag <> "") Then
                        xArr1 = cApp.GetArrow1PropsFromViewOpts(sTag)
                        xArr2 = cApp.GetArrow2PropsFromViewOpts(sTag)
                        Entities(n).SetItemDrawProperties(i, cApp.GetDrawPropertiesFromViewOpts(sTag, xOD))
                        Entities(n).SetItemArrowProperties(i, xArr1, xArr2)
                    End If
                Next i
            End If
        Next n

        Dim xEnt As sLineDotCall
        ' Each part of a rebar call is styled by its own DispTag and skipped when that tag is
        ' empty. The callout's arrowheads, though, are looked up by the call's DisplayTag held in
        ' sTag, not by the callout's own tag.
        For i = 1 To RebarCalls.Count
            xEnt = RebarCalls.Item(i)
            sTag = xEnt.DisplayTag
            With RebarCalls.Items(i)
                For n = 1 To .Lines.Count
                    If (.Lines.PLines(n).DispTag <> "") Then
                        .Lines.PLines(n).DrawProps = cApp.GetDrawPropertiesFromViewOpts(.Lines.PLines(n).DispTag, xOD)
                    End If
                Next n
                If (.CallOut.DisplayTag <> "") Then
                    .CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(.CallOut.DisplayTag, xOD)
                    .CallOut.ArrowStart = cApp.GetArrow1PropsFromViewOpts(sTag)
                    .CallOut.ArrowEnd = cApp.GetArrow2PropsFromViewOpts(sTag)
                End If
                For n = 1 To .Dots.Count
                    If (.Dots.Points(n).DispTag <> "") Then
                        .Dots.Points(n).DrawProps = cApp.GetDrawPropertiesFromViewOpts(.Dots.Points(n).DispTag, xOD)
                    End If
                Next n
            End With
        Next i
    End Function

    ''' <summary>
    ''' Same traversal as AssignDrawPropertiesFromViewOpts, but it sets only text properties.
    ''' ReadFromXML and FinalizeView call it after the draw pass, and neither pass touches items
    ''' without a display tag.
    ''' </summary>
    Public Function AssignTextPropertiesFromViewOpts() As Boolean
        Dim n, i, nEnts, nPts As Integer
        Dim xT As sTextProperties
        Dim sTag As String

        Dim xOD As OutputDevices
        xOD = cApp.OutputDevice

        For n = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else
                nEnts = Entities(n).Count()
                For i = 1 To nEnts
                    sTag = Entities(n).Item(i).DisplayTag
                    If (sTag <> "") Then
                        Entities(n).SetItemTextProperties(i, cApp.GetTextPropertiesFromViewOpts(sTag, xOD))
                    End If
                Next i
            End If
        Next n

        Dim xEnt As sLineDotCall
        For i = 1 To RebarCalls.Count
            With RebarCalls.Items(i)
                For n = 1 To .Lines.Count
                    If (.Lines.PLines(n).DispTag <> "") Then
                        .Lines.PLines(n).TextProperties = cApp.GetTextPropertiesFromViewOpts(.Lines.PLines(n).DispTag, xOD)
                    End If
                Next n
                If (.CallOut.DisplayTag <> "") Then
                    .CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(.CallOut.DisplayTag, xOD)
                End If
                For n = 1 To .Dots.Count
                    If (.Dots.Points(n).DispTag <> "") Then
                        .Dots.Points(n).TextProperties = cApp.GetTextPropertiesFromViewOpts(.Dots.Points(n).DispTag, xOD)
                    End If
                Next n
            End With
        Next i
    End Function
    ''' <summary>
    ''' Publishes ScaleX as the app-wide draw scale before anything is drawn, so entity drawing in
    ''' this call sees this view's scale. In OutlineOnly mode only the outline and caption are
    ''' painted. Otherwise the collections are painted in slot order, so annotations and rebar calls
    ''' draw over areas, and the caption comes last.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        cApp.CurrDrawScale = ScaleX
        Select Case DrawObjectMode
            Case GraphicObjectsDrawModes.OutlineOnly
                Outline.Draw2D(inPaper, inViewer)
                DrawCaption(inPaper, inViewer)
            Case Else
                For n As Integer = 0 To myNEnts
                    If (Entities(n) Is Nothing) Then
                    Else : Entities(n).Draw2D(inPaper, inViewer)
                    End If
                Next n
                DrawCaption(inPaper, inViewer)
        End Select

    End Function
    ''' <summary>
    ''' Paints the caption in device units. It draws a marker circle with a short line through its
    ''' centre, the main text to its right above an underline that reaches at least the view's right
    ''' edge, and the sub text beneath. Nothing is drawn unless the main text is non-empty, its text
    ''' size is positive and the caption is visible, and any exception ends the drawing silently.
    ''' </summary>
    Private Function DrawCaption(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim xBnds As sBounds2D
        Dim VCTP As sTextProperties
        Dim VCSBTP As sTextProperties
        Dim ODEV As OutputDevices
        Dim bName As String
        Dim frmName As String
        Dim pt As PointF
        Dim xBrush As Brush
        Dim x1 As Single
        Dim xS As Single
        Dim sHt As Double
        Dim xF As Font
        Dim xPn As Pen
        Dim rectFe As RectangleF
        Dim sz As SizeF
        Dim sSBT As String
        Dim sTxt As String

        Dim vcHt As Single
        Dim sX As Single
        Dim sY As Single
        Dim scaleFig As Single

        Try
            ODEV = cApp.OutputDevice
            bName = Caption.MainDispTag
            frmName = Caption.SubDispTag
            ' Empty display tags fall back to the ViewCaption and ViewCaptionSub view-option
            ' entries.
            If (bName = "") Then bName = "ViewCaption"
            If (frmName = "") Then frmName = "ViewCaptionSub"

            VCTP = cApp.GetTextPropertiesFromViewOpts(bName, ODEV)
            VCSBTP = cApp.GetTextPropertiesFromViewOpts(frmName, ODEV)

            If Not (Caption.MainText = "") And VCTP.Size > 0 And Caption.Visible Then
                ' Sets the gap below Bounds.MinY in main-text heights: 5 for the framing and plan
                ' view types when grid systems exist, 3 for other views with grids, and 2 without
                ' grids. For example, text height 2.5 in a plan view with grids places the caption
                ' 12.5 below Bounds.MinY.
                If (GridSystems.Count > 0) Then
                    Select Case ViewType
                        Case MemberDetViewTypes.Framing.ToString, MemberDetViewTypes.PlanAllBars.ToString, MemberDetViewTypes.PlanAllBarsBot.ToString _
                            , MemberDetViewTypes.PlanAllBarsTop.ToString, MemberDetViewTypes.PlanBot.ToString, MemberDetViewTypes.PlanNoBars.ToString, MemberDetViewTypes.PlanTop.ToString
                            scaleFig = 5
                        Case Else
                            scaleFig = 3
                    End Select

                Else
                    scaleFig = 2
                End If

                sHt = VCTP.GetTextHeight
                sTxt = Caption.MainText
                ' sX and sY are both device X values, for the view's left and right edges.
                sX = inViewer.ProjectedToDeviceX(Bounds.MinX)
                sY = inViewer.ProjectedToDeviceX(Bounds.MaxX)
                vcHt = inViewer.ProjectedToDeviceY(Bounds.MinY - sHt * scaleFig)

                xF = VCTP.GetFont
                xBrush = VCTP.GetBrush
                xPn = VCTP.GetPen
                If (VCTP.AllCaps = True) Then sTxt = sTxt.ToUpper
                sz = inPaper.MeasureString(sTxt, xF)
                ' xS, which is 1.6 times the measured main-text height, is both the circle's
                ' diameter and the space reserved left of the text. The text starts a further 0.2
                ' times xS in.
                xS = sz.Height * 1.6
                sX = sX + xS
                pt = New PointF(sX + xS * 0.2, vcHt)
                inPaper.DrawString(sTxt, xF, xBrush, pt)
                xBnds.MinX = sX
                xBnds.MaxX = sX + sz.Width
                xBnds.MaxY = vcHt


                ' The underline runs at the bottom of the main text, from its start to whichever
                ' lies further right, the view's right edge or the text's end. The short line and
                ' the circle then fill the reserved xS space to its left, centred on the
                ' underline's height.
                vcHt = vcHt + sz.Height
                sY = Math.Max(sY, sX + sz.Width)
                inPaper.DrawLine(xPn, sX, vcHt, sY, vcHt)
                sX = sX - xS
                inPaper.DrawLine(xPn, sX, vcHt, sX + xS, vcHt)
                vcHt = vcHt - xS / 2
                rectFe = New RectangleF(sX, vcHt, xS, xS)
                inPaper.DrawEllipse(xPn, rectFe)

                xBnds.MinY = vcHt
                xBnds.MinX = sX
                sSBT = Caption.SubText
                ' A sub text of "<Skip>" hides the sub line, and an empty one shows the drawing
                ' scale formatted from ScaleX.
                If (sSBT <> "<Skip>") Then
                    If (sSBT = "") Then
                        sSBT = cApp.WorkUnits.FormatDrawingScale(ScaleX)
                    End If
                    If (sSBT <> "") Then
                        If (VCSBTP.AllCaps = True) Then sSBT = sSBT.ToUpper
                        ' The main font is disposed before the sub font replaces it. The brush
                        ' from the main text properties is reused for the sub text.
                        xF.Dispose()
                        xF = VCSBTP.GetFont
                        sz = inPaper.MeasureString(sSBT, xF)
                        vcHt = vcHt + sz.Height * 1.25
                        sX = sX + xS
                        pt = New PointF(sX + xS * 0.2, vcHt)
                        inPaper.DrawString(sSBT, xF, xBrush, pt)
                        xBnds.MinY = vcHt
                    End If
                End If
                xPn.Dispose()
                xBrush.Dispose()
                xF.Dispose()
                ' Converts the device box back to projected units only once; later draws leave the
                ' stored caption bounds as they are while the flag stays True.
                If (Caption.MainBoundsUpdated = False) Then
                    Caption.Bounds.MinX = inViewer.DeviceToProjectedX(xBnds.MinX)
                    Caption.Bounds.MinY = inViewer.DeviceToProjectedY(xBnds.MinY)
                    Caption.Bounds.MaxX = inViewer.DeviceToProjectedX(xBnds.MaxX)
                    Caption.Bounds.MaxY = inViewer.DeviceToProjectedY(xBnds.MaxY)
                    xBnds = Caption.Bounds
                    Caption.MainBoundsUpdated = True
                End If
            End If

        Catch ex As Exception
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Prepares a built view for display. Invalid lines and areas are dropped first so they neither
    ''' enter the entity list nor widen the bounds. The list is rebuilt before ComputeBounds reads
    ''' it, and then the view is restyled from the view options, draw properties before text.
    ''' </summary>
    Public Sub FinalizeView()

        Lines.RemoveInvalid()
        Areas.RemoveInvalid()
        UpdateEntitiesList()
        ComputeBounds()
        AssignDrawPropertiesFromViewOpts()
        AssignTextPropertiesFromViewOpts()
    End Sub

    ''' <summary>
    ''' Puts each collection field into its fixed slot. Entities holds what the fields contain at
    ''' the time of this call, and the GridLines slot is left untouched.
    ''' </summary>
    Public Sub UpdateEntitiesList()
        Entities(EntTypes.Points) = Points
        Entities(EntTypes.Lines) = Lines
        Entities(EntTypes.Areas) = Areas
        Entities(EntTypes.PLines) = Plines
        Entities(EntTypes.DimLines) = DimLines
        Entities(EntTypes.Tables) = Tables
        Entities(EntTypes.Annotations) = Annotations
        Entities(EntTypes.GridSystems) = GridSystems
        Entities(EntTypes.RebarCalls) = RebarCalls
    End Sub

    ''' <summary>
    ''' Writes the collections to the graphic file in the same slot order as Draw2D, then the
    ''' caption.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse
        For n As Integer = 0 To myNEnts
            If (Entities(n) Is Nothing) Then
            Else : Entities(n).WriteToGraphicFile(inGRF)
            End If
        Next n
        WriteCaptionToGraphicFile(inGRF)
    End Function

    ''' <summary>
    ''' Writes the same caption layout as DrawCaption, but in projected units, as text boxes, lines
    ''' and a circle, with left and bottom alignment forced. No text is measured: the main text's
    ''' length is estimated as text height times character count, and the marker size xS is 1.6 text
    ''' heights. For example, height 2.5 and 9 characters gives a length of 22.5 and an xS of 4. Any
    ''' exception ends the write silently.
    ''' </summary>
    Private Function WriteCaptionToGraphicFile(ByVal inGRF As cGraphicFileWriter) As Boolean
        Dim xBnds As sBounds2D
        Dim VCTP As sTextProperties
        Dim VCSBTP As sTextProperties
        Dim ODEV As OutputDevices
        Dim bName As String
        Dim frmName As String
        Dim pt As sPoint2D
        Dim VCDP As sDrawProperties
        Dim x1 As Double
        Dim xS As Double
        Dim xL As sLine2D
        Dim sSBT As String
        Dim sTxt As String

        Dim vcHt As Double
        Dim Txt1L As Double
        Dim txtL As Double
        Dim sX As Double
        Dim sY As Double
        Dim scaleFig As Double
        Dim txtH As Double

        Try
            ODEV = cApp.OutputDevice
            bName = Caption.MainDispTag
            frmName = Caption.SubDispTag
            If (bName = "") Then bName = "ViewCaption"
            If (frmName = "") Then frmName = "ViewCaptionSub"

            VCTP = cApp.GetTextPropertiesFromViewOpts(bName, ODEV)
            VCSBTP = cApp.GetTextPropertiesFromViewOpts(frmName, ODEV)
            VCDP = cApp.GetDrawPropertiesFromViewOpts(frmName, ODEV)
            VCTP.HAlign = HorAlignTypes.Left
            VCSBTP.HAlign = HorAlignTypes.Left
            VCTP.VAlign = VerAlignTypes.Bot
            VCSBTP.VAlign = VerAlignTypes.Bot

            If Not (Caption.MainText = "") And VCTP.Size > 0 And Caption.Visible Then
                If (GridSystems.Count > 0) Then
                    Select Case ViewType
                        Case MemberDetViewTypes.Framing.ToString, MemberDetViewTypes.PlanAllBars.ToString, MemberDetViewTypes.PlanAllBarsBot.ToString _
                            , MemberDetViewTypes.PlanAllBarsTop.ToString, MemberDetViewTypes.PlanBot.ToString, MemberDetViewTypes.PlanNoBars.ToString, MemberDetViewTypes.PlanTop.ToString
                            scaleFig = 5
                        Case Else
                            scaleFig = 3
                    End Select
                Else
                    scaleFig = 2
                End If

                sTxt = Caption.MainText
                txtH = VCTP.GetTextHeight
                txtL = txtH * sTxt.Length
                sX = Bounds.MinX
                sY = Bounds.MaxX
                vcHt = Bounds.MinY - txtH * scaleFig


                If (VCTP.AllCaps = True) Then sTxt = sTxt.ToUpper
                xS = txtH * 1.6
                sX = sX + xS
                pt = New sPoint2D(sX + xS * 0.2, vcHt)
                Dim xTE As New sTextBox(sTxt, pt, 0)
                xTE.TextProps = VCTP
                inGRF.WriteTextBox2D(xTE)
                xBnds.MinX = sX
                xBnds.MaxX = sX + txtL
                xBnds.MaxY = vcHt


                ' The underline sits a tenth of a text height below the main text's anchor point.
                ' The circle of radius xS/2 is centred on the midpoint of the short line to its
                ' left.
                vcHt = vcHt - txtH * 0.1
                sY = Math.Max(sY, sX + txtL)
                xL = New sLine2D(sX, vcHt, sY, vcHt)
                xL.DrawProps = VCDP
                inGRF.WriteLine2D(xL)
                sX = sX - xS
                xL = New sLine2D(sX, vcHt, sX + xS, vcHt)
                xL.DrawProps = VCDP
                inGRF.WriteLine2D(xL)
                inGRF.WriteCircle2D(New sPoint2D(sX + xS / 2, vcHt), xS / 2, VCDP)

                xBnds.MinY = vcHt
                xBnds.MinX = sX
                sSBT = Caption.SubText
                If (sSBT <> "<Skip>") Then
                    If (sSBT = "") Then

                        sSBT = cApp.WorkUnits.FormatDrawingScale(ScaleX)
                    End If
                    If (sSBT <> "") Then
                        If (VCSBTP.AllCaps = True) Then sSBT = sSBT.ToUpper
                        ' The sub line drops 1.25 main-text heights, because x1 is taken from VCTP
                        ' and not from the sub-text properties.
                        x1 = VCTP.GetTextHeight
                        Txt1L = txtH * sTxt.Length
                        vcHt = vcHt - x1 * 1.25
                        sX = sX + xS
                        pt = New sPoint2D(sX + xS * 0.2, vcHt)
                        xTE = New sTextBox(sSBT, pt, 0)
                        xTE.TextProps = VCSBTP
                        inGRF.WriteTextBox2D(xTE)
                        xBnds.MinY = vcHt
                    End If
                End If
            End If

        Catch ex As Exception
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Collects candidate snap segments: the view's lines plus the edges of its areas and
    ''' polylines. Dimension lines, annotations and grids are not included.
    ''' </summary>
    Public Function GetSnapLines() As sLines2D
        Dim rtnV As sLines2D

        rtnV = New sLines2D
        rtnV.Add(Lines)
        rtnV.Add(Areas.GetLines)
        rtnV.Add(Plines.GetLines)

        Return rtnV

    End Function


    ''' <summary>
    ''' Collects snap points: the view's points plus the points of its lines, areas and polylines,
    ''' with each collection reduced to its own unique points.
    ''' </summary>
    Public Function GetSnapPoints() As sPoints2D
        Dim rtnV As sPoints2D

        rtnV = New sPoints2D(0)
        rtnV.Add(Points)
        rtnV.Add(Lines.GetUniquePoints)
        rtnV.Add(Areas.GetUniquePoints)
        rtnV.Add(Plines.GetUniquePoints)

        Return rtnV

    End Function

    ''' <summary>
    ''' The members from here down implement iGraphicEntity2D with empty bodies, so property reads
    ''' return the type's default and writes are discarded. The view's working transforms and output
    ''' are the Move, Scale, Draw2D and WriteToGraphicFile methods above.
    ''' </summary>
    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get

        End Get
        Set(ByVal value As sArrowHead)

        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get

        End Get
        Set(ByVal value As sArrowHead)

        End Set
    End Property

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Calling Draw2D through an iGraphicEntity2D reference lands here, not on the view's own
    ''' Draw2D, and draws nothing.
    ''' </summary>
    Public Function Draw2D1(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D

    End Function

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get

        End Get
        Set(ByVal value As sDrawProperties)

        End Set
    End Property

    ''' <summary>
    ''' Separate from the public Edited field; reading Edited through the interface returns False
    ''' whatever the field holds.
    ''' </summary>
    Private Property iGraphicEntity2D_Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType

    End Function

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Move and Scale called through the interface map to Move1 and Scale1, which leave the view
    ''' unchanged.
    ''' </summary>
    Public Sub Move1(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move

    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Scale1(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale

    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    ''' <summary>
    ''' The interface Tag is independent of the public Tag field and reads as Nothing.
    ''' </summary>
    Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get

        End Get
        Set(ByVal value As sTextProperties)

        End Set
    End Property

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds

    End Sub

    Public Function WriteToGraphicFile1(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile

    End Function


    ''' <summary>
    ''' Returns 0 for any argument, so every comparison reports the views as equal.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

    End Function
End Structure
