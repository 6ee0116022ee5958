' Defines value-type records for reinforced concrete material properties, the general-notes table
' built from them, and slab outlines. sMatPropRC holds strengths and covers, which it reads and
' writes as XML nodes, clamps, scales and compares. sGenNoteMatPropList collects one material per
' member, and Consolidate groups the equal ones and builds a governing default with the largest
' strengths and smallest covers. sGenNotes runs this for each detailed submodel and renders one
' table row per submodel. sSDSlabOutline derives plan, section and elevation polygons from a
' slab's mid-plane polygon, thickness and vertical offset. Option Compare Text makes string
' comparisons case-insensitive, including the Select Case on XML tag names.
Option Compare Text
Option Strict Off
Option Explicit On

Imports CSINAControls.Trig
Imports System.Math

''' <summary>
''' As a Structure, assigning it copies every field, so each sGenNoteMatProp or slab outline holding
''' one has its own independent values.
''' </summary>
Public Structure sMatPropRC
        Implements IComparable


    Public MatType As String
    Public ConcFc As Double
    Public RebarFy As Double 'main rebar yield stress
    Public RebarFys As Double 'stirrup rebar yield stress
    Public CoverT As Double
    Public CoverB As Double
    Public CoverS As Double 'Side cover. applies to beam stirrups and column concrete cover
    Public RebarPrefix As String
    Public RebarSuffix As String
    Public MatStdName As String

    ''' <summary>
    ''' The argument is unused; it only provides a defaulting constructor, since a Structure cannot
    ''' declare a parameterless Sub New. These defaults are the same values CheckAndFix falls back
    ''' to, and MatType is left as Nothing.
    ''' </summary>
    Public Sub New(ByVal inDefault As Double)
        CoverT = 1
        CoverB = 1
        CoverS = 1
        ConcFc = 3
        RebarFy = 60
        RebarFys = 40
        RebarPrefix = ""
        RebarSuffix = ""
        MatStdName = ""
    End Sub
    ''' <summary>
    ''' Covers are multiplied by inL and strengths by inS (see sSDModel.Scale).
    ''' </summary>
    Public Sub Scale(ByVal inL As Double, ByVal inS As Double)
        ' Example: with inL = 2 a cover of 1 becomes 2, and with inS = 0.5 an f'c of 3 becomes
        ' 1.5.
        CoverT *= inL : CoverB *= inL : CoverS *= inL
        ConcFc *= inS : RebarFy *= inS : RebarFys *= inS
    End Sub
    ''' <summary>
    ''' Reads tag/value lines until inEndTag or end of file, skipping empty tags and ignoring
    ''' unknown ones. The cover tags are CoverB1/CoverT1, matching WriteToXML. No tag sets CoverS,
    ''' so it keeps its prior value.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case ""
                Case "MatType" : MatType = inFile.ValString
                Case "CoverB1" : CoverB = inFile.ValDouble
                Case "CoverT1" : CoverT = inFile.ValDouble
                Case "ConcFc" : ConcFc = inFile.ValDouble
                Case "RebarFy" : RebarFy = inFile.ValDouble
                Case "RebarFys" : RebarFys = inFile.ValDouble
                Case "RebarPrefix" : RebarPrefix = inFile.ValString
                Case "RebarSuffix" : RebarSuffix = inFile.ValString
                Case "MatStdName" : MatStdName = inFile.ValString
                Case inEndTag
                    ' A zero side cover, as on a fresh structure, takes the bottom cover. This
                    ' runs only when the end tag is reached, not when the file ends first.
                    If CoverS = 0 Then CoverS = CoverB
                    Exit Do
            End Select
        Loop
    End Function
    ''' <summary>
    ''' Writes the same tag names ReadFromXML recognizes, all at inTabs. CoverS is not written, so
    ''' on reading it comes back from CoverB whenever it was zero beforehand.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            .WriteValueLine("MatType", MatType, inTabs)
            .WriteValueLine("CoverB1", cApp.DblToStr(CoverB), inTabs)
            .WriteValueLine("CoverT1", cApp.DblToStr(CoverT), inTabs)
            .WriteValueLine("ConcFc", cApp.DblToStr(ConcFc), inTabs)
            .WriteValueLine("RebarFy", cApp.DblToStr(RebarFy), inTabs)
            .WriteValueLine("RebarFys", cApp.DblToStr(RebarFys), inTabs)
            .WriteValueLine("RebarPrefix", RebarPrefix, inTabs)
            .WriteValueLine("RebarSuffix", RebarSuffix, inTabs)
            .WriteValueLine("MatStdName", MatStdName, inTabs)
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Clamps covers with Max before Min, so if inMinCov exceeds inMaxCov the result is inMaxCov.
    ''' Example with limits 0.75 and 3: a cover of 0.5 becomes 0.75 and a cover of 4 becomes 3. Side
    ''' cover is capped at a fixed 1.5 rather than inMaxCov. Strengths below the thresholds reset to
    ''' the constructor defaults.
    ''' </summary>
    Public Sub CheckAndFix(ByVal inMinCov As Double, ByVal inMaxCov As Double)
        CoverT = Max(inMinCov, CoverT)
        CoverB = Max(inMinCov, CoverB)
        CoverS = Max(inMinCov, CoverS)

        CoverT = Min(inMaxCov, CoverT)
        CoverB = Min(inMaxCov, CoverB)
        CoverS = Min(1.5R, CoverS)

        If ConcFc < 1 Then ConcFc = 3
        If RebarFy < 20 Then RebarFy = 60
        If RebarFys < 20 Then RebarFys = 40
    End Sub

#Region "operators"
    ''' <summary>
    ''' Reports only match or no match, not an ordering. It gives ExactMatch when the three
    ''' strengths and the top and bottom covers agree under IsEqual, and ignores side cover, MatType
    ''' and the name strings. A failed cast, e.g. from a different type, is swallowed and yields
    ''' None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim aRet As ObjectCompareResults = ObjectCompareResults.None
        Try
            Dim inA As sMatPropRC = CType(obj, sMatPropRC)
            If IsEqual(ConcFc, inA.ConcFc) And IsEqual(RebarFy, inA.RebarFy) And IsEqual(RebarFys, inA.RebarFys) And
                IsEqual(CoverT, inA.CoverT) And IsEqual(CoverB, inA.CoverB) Then
                aRet = ObjectCompareResults.ExactMatch
            End If
        Catch ex As Exception

        End Try
        Return aRet
    End Function
#End Region
End Structure
''' <summary>
''' One member's material, plus the IDs of the members Consolidate finds to have the same material.
''' SameList is filled from index 1, and Alive is cleared on entries absorbed into an earlier one.
''' </summary>
Public Structure sGenNoteMatProp
    Implements IComparable

    Public MembID As String
    Public SameCount As Integer
    Public SameList() As String
    Public MatProp As sMatPropRC
    Public Alive As Boolean
    Public Sub New(ByVal inMembID As String, ByVal inProp As sMatPropRC)
        MembID = inMembID
        MatProp = inProp
    End Sub
    Public Function CheckIsAvailable() As Boolean
        With MatProp
            ' A default structure with every value zero gives False; any positive f'c, top cover
            ' or fy gives True.
            If (.ConcFc + .CoverT + .RebarFy) > 0 Then Return True
            Return False
        End With
    End Function
    ''' <summary>
    ''' The note texts of this material, from index 1: concrete strength, rebar yield strength,
    ''' stirrup yield strength, and the top and bottom covers.
    ''' </summary>
    Public Function GetNoteTexts() As String()
        ' Slot 0 is left empty so that slots 1 to 4 line up with the columns GenerateView fills
        ' from them.
        Return New String() {"", FormtMatProp("f'c", MatProp.ConcFc), FormtMatProp("fy", MatProp.RebarFy), _
                             FormtMatProp("fys", MatProp.RebarFys), _
                             FormtCovers("Top", MatProp.CoverT) & ", " & FormtCovers("Bottom", MatProp.CoverB)}
    End Function
    Private Function FormtMatProp(ByVal inCap As String, ByVal inVal As Double) As String
        FormtMatProp = inCap & " = " &
                        cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.Stress)
        FormtMatProp &= " " & cApp.WorkUnits.UnitLabel(DataTypes.Stress, False)
    End Function
    Private Function FormtCovers(ByVal inCap As String, ByVal inVal As Double) As String
        ' Symbols are forced on only while the cover number is formatted, and the caller's
        ' previous preference is put back afterwards.
        Dim aPrevShowAllSymbols As Boolean = cAppDet.PrefMain.Units.DimFormats.ShowAllSymbols
        cAppDet.PrefMain.Units.DimFormats.ShowAllSymbols = True
        FormtCovers = inCap & " = " &
                        cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.XSSize)
        cAppDet.PrefMain.Units.DimFormats.ShowAllSymbols = aPrevShowAllSymbols
    End Function
#Region "operators"
    ''' <summary>
    ''' Two entries match when their MatProp values match through CompareObjectsMatch; the member ID
    ''' and SameList are not compared.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim aRet As ObjectCompareResults = ObjectCompareResults.None
        Try
            Dim inA As sGenNoteMatProp = CType(obj, sGenNoteMatProp)
            If CompareObjectsMatch(Me.MatProp, inA.MatProp, False) Then
                aRet = ObjectCompareResults.ExactMatch
            End If
        Catch ex As Exception

        End Try
        Return aRet
    End Function
#End Region
End Structure
''' <summary>
''' Items is used from index 1, with slot 0 unused. DefVal holds the governing material that
''' Consolidate computes over all items.
''' </summary>
Public Structure sGenNoteMatPropList
    Public ModelType As DetModelTypes
    Public Caption As String
    Public Items() As sGenNoteMatProp
    Public DefVal As sGenNoteMatProp


    Public Sub New(ByVal inModelType As DetModelTypes, ByVal inCap As String)
        ModelType = inModelType
        Caption = inCap
    End Sub
    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        ' Because slot 0 stays empty, the upper bound equals the item count: after three Adds the
        ' bounds are 0 to 3 and Count is 3.
        Return Items.GetUpperBound(0)
    End Function
    ''' <summary>
    ''' Appends the material of member inMembID after the last item.
    ''' </summary>
    Public Sub Add(ByVal inMembID As String, ByVal inProp As sMatPropRC)
        ' On the first call Count is 0, so aN is 1 and Items becomes 0 to 1 with the new entry in
        ' slot 1.
        Dim aN As Integer = Count() + 1
        ReDim Preserve Items(aN)
        Items(aN) = New sGenNoteMatProp(inMembID, inProp)
    End Sub
    ''' <summary>
    ''' Marks every item alive. For each item it then moves the later live items that match it into
    ''' that item's SameList and marks them not alive, so each group is represented by its first
    ''' member. DefVal is then built over all items, alive or not. One item is copied as DefVal; an
    ''' empty list leaves DefVal unchanged.
    ''' </summary>
    Public Function Consolidate() As FunctionResponse
        Dim cListCnt As Integer = Count()
        If cListCnt > 1 Then
            Dim defCnt As Integer = 1 '"Default"
            Dim aJ As Integer
            Dim newList(0 To defCnt) As sGenNoteMatProp
            For aI As Integer = 1 To cListCnt
                Items(aI).Alive = True
            Next
            newList(defCnt) = Items(1)
            For aI As Integer = 1 To cListCnt
                For aJ = aI + 1 To cListCnt
                    If Items(aJ).Alive Then
                        If CompareObjectsMatch(Items(aI), Items(aJ), False) Then
                            Items(aI).SameCount += 1
                            ReDim Preserve Items(aI).SameList(0 To Items(aI).SameCount)
                            Items(aI).SameList(Items(aI).SameCount) = Items(aJ).MembID
                            Items(aJ).Alive = False
                        End If
                    End If
                Next
            Next
            ' Resetting DefVal zeroes the strengths, so Max picks the largest value. Covers start
            ' at 1,000,000 so Min picks the smallest real one. Example: items with f'c 4 and 5 and
            ' bottom covers 1.5 and 2 give f'c 5 and cover 1.5.
            DefVal = Nothing
            DefVal.MatProp.CoverB = 1000000
            DefVal.MatProp.CoverT = 1000000
            DefVal.MatProp.CoverS = 1000000
            ' defCnt is reused here as the item index over all items, including those marked not
            ' alive.
            For defCnt = 1 To cListCnt
                With DefVal.MatProp
                    .ConcFc = Max(.ConcFc, Items(defCnt).MatProp.ConcFc)
                    .RebarFy = Max(.RebarFy, Items(defCnt).MatProp.RebarFy)
                    .RebarFys = Max(.RebarFys, Items(defCnt).MatProp.RebarFys)
                    .CoverB = Min(.CoverB, Items(defCnt).MatProp.CoverB)
                    .CoverT = Min(.CoverT, Items(defCnt).MatProp.CoverT)
                    .CoverS = Min(.CoverS, Items(defCnt).MatProp.CoverS)

                End With
            Next
        ElseIf cListCnt = 1 Then
            ' The single item is taken whole, so DefVal keeps that member's ID.
            DefVal = Items(1)
        End If
    End Function

End Structure
Public Structure sGenNotes
    Dim Units As Single
    ''' <summary>
    ''' Indexed by submodel index; slots for submodels without detail objects stay default, with
    ''' Count 0.
    ''' </summary>
    Dim MatProps() As sGenNoteMatPropList
    Dim Symbols As String
    Public Sub New(ByVal inDef As Double)
    End Sub
    ''' <summary>
    ''' Sizes MatProps to 0 to SubModelCount, then fills and consolidates a list for each existing
    ''' submodel that has detail objects. An exception stops the loop silently, leaving the slots
    ''' filled so far.
    ''' </summary>
    Public Function GenerateFromModel() As Boolean
        Try
            Dim aCnt As Integer
            With cAppDet.DetModel
                aCnt = .SubModelCount()
                ReDim MatProps(0 To aCnt)
                For aI As Integer = 0 To aCnt
                    Dim aSM As cDetailedSubModel = cAppDet.DetModel(aI)
                    If (Not aSM Is Nothing) Then
                        If aSM.DetObjects.Count > 0 Then
                            MatProps(aI) = cAppDet.DetModel(aI).GetMatPropList()
                            ' Consolidate is called on the array element itself, so it updates the
                            ' stored list in place rather than a copy.
                            MatProps(aI).Consolidate()

                        End If
                    End If
                Next
            End With

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' The general notes as a table view: after the header, one row per kind of detailed member
    ''' in MatProps (made by GenerateFromModel), with the concrete, the reinforcement and the covers
    ''' of its common material (DefVal).
    ''' </summary>
    Public Function GenerateView() As cGrView2D
        Dim aView As New cGrView2D
        Dim aView2D As New sView2D("General Notes")
        ' The first pass counts the header plus one row per non-empty list, to size the table
        ' height at 0.3 per row. Example: two filled submodels give 3 rows and a height of 0.9.
        Dim aRows As Integer = 1
        Dim aI As Integer
        If MatProps IsNot Nothing Then
            For aI = 0 To MatProps.GetUpperBound(0)
                If MatProps(aI).Count > 0 Then aRows += 1
            Next
        End If
        ' The total width of 7 equals the four column widths defined below: 1.5 + 1.5 + 2 + 2.
        Dim aTbl As New cGrEntTable(0.0#, 0.0#, 7.0#, aRows * 0.3, aRows, 4, True, True, True, "1111", False)
        aTbl.HeaderLines = 1
        With aTbl
            .Caption = "General Notes"
            .DefineColumn(1, 1.5, "Members", HorAlignTypes.Left)
            .DefineColumn(2, 1.5, "Concrete", HorAlignTypes.Left)
            .DefineColumn(3, 2.0, "Reinforcement", HorAlignTypes.Left)
            .DefineColumn(4, 2.0, "Cover", HorAlignTypes.Left)
            .DefineRow(1, 0.5, VerAlignTypes.Mid, "Members", "Concrete", "Reinforcement", "Cover")
        End With
        ' The counter is reset so data rows start at 2, using the same filter and order as the
        ' counting pass so the rows fit the table's declared count.
        aRows = 1
        If MatProps IsNot Nothing Then
            For aI = 0 To MatProps.GetUpperBound(0)
                If MatProps(aI).Count > 0 Then
                    Dim aTexts() As String = MatProps(aI).DefVal.GetNoteTexts()
                    aRows += 1
                    ' The reinforcement cell joins the fy and fys texts; the cover cell already
                    ' holds the top and bottom texts.
                    aTbl.DefineRow(aRows, 0.3, VerAlignTypes.Mid, MatProps(aI).Caption, aTexts(1), aTexts(2) & ", " & aTexts(3), aTexts(4))
                End If
            Next
        End If
        ' Bounds are computed after the table is added so that they include it.
        aView2D.Tables.Add(aTbl.TextTable)
        aView2D.UpdateEntitiesList()
        aView2D.ComputeBounds()
        With aView
            .MemberType = MemberTypes.SubModel
            .ViewType = MemberDetViewTypes.Table
            .View2D = aView2D
            .IsCurrent = True
        End With
        Return aView
    End Function
End Structure

''' <summary>
''' A slab piece described by its mid-plane polygon. Per GetSurfaceInPlan, its top lies at OffsetZ
''' and its bottom at OffsetZ - Thickness.
''' </summary>
Public Structure sSDSlabOutline
    Implements IComparable


    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public SectionID As String
    Public GroupID As Integer
    Public Thickness As Double
    Public OffsetZ As Double
    Public SectionType As ADISlabSectionTypes
    Public MatProps As sMatPropRC
    Public MidPlane As sPolygon2D

    Public XMLTag As String
    Public Alive As Boolean
    Public Tag As String


    Public Function Duplicate() As sSDSlabOutline
        ' Assigning Me copies every field; MidPlane is then replaced by its own Duplicate, so the
        ' copy gets a polygon produced by that method rather than only the field copy.
        Duplicate = Me
        Duplicate.MidPlane = MidPlane.Duplicate()
    End Function
    ''' <summary>
    ''' Always returns two polygons, in slots 1 and 2, each a CheckAndFix'ed copy of the mid-plane.
    ''' When OffsetZ is 0 they sit at 0 and -Thickness, e.g. 0 and -8 for an 8 thick slab. When
    ''' OffsetZ is positive, the first is shrunk by Thickness and flagged as a hole at 0, and the
    ''' second sits at OffsetZ. When OffsetZ is negative, the first is a hole at 0 and the second is
    ''' grown by Thickness at OffsetZ.
    ''' </summary>
    Public Function GetPolygonsInPlan() As sPolygons2D

        With Me
            GetPolygonsInPlan = Nothing
            If IsEqual(.OffsetZ, 0) Then
                GetPolygonsInPlan = New sPolygons2D(2)
                Dim aPoly As Integer
                '-------TOP
                GetPolygonsInPlan.Polygons(1) = .MidPlane.Duplicate()
                aPoly = 1
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .LevelZ = 0
                End With
                '-------BOTTOM
                GetPolygonsInPlan.Polygons(2) = .MidPlane.Duplicate()
                aPoly = 2
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .LevelZ = -Thickness
                End With

            ElseIf .OffsetZ > 0 Then
                GetPolygonsInPlan = New sPolygons2D(2)
                Dim aPoly As Integer
                '-------TOP
                GetPolygonsInPlan.Polygons(1) = .MidPlane.Duplicate()
                aPoly = 1
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .Expand(-Thickness)
                    .LevelZ = 0
                    .IsHole = True
                End With
                '-------BOTTOM
                GetPolygonsInPlan.Polygons(2) = .MidPlane.Duplicate()
                aPoly = 2
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .LevelZ = OffsetZ
                End With
            Else
                GetPolygonsInPlan = New sPolygons2D(2)
                Dim aPoly As Integer
                '-------TOP
                GetPolygonsInPlan.Polygons(1) = .MidPlane.Duplicate()
                aPoly = 1
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .LevelZ = 0
                    .IsHole = True
                End With
                '-------BOTTOM
                GetPolygonsInPlan.Polygons(2) = .MidPlane.Duplicate()
                aPoly = 2
                With GetPolygonsInPlan.Polygons(aPoly)
                    .CheckAndFix()
                    .Expand(Thickness)
                    .LevelZ = OffsetZ
                End With
            End If
        End With
    End Function
    Public Function GetSurfaceInPlan(ByVal inLevel As SurfaceLocations) As sPolygon2D
        ' Example: with OffsetZ -2 and Thickness 8, Bottom is -10, Middle is -6 and Top is -2. Any
        ' other location keeps the copied polygon's own LevelZ.
        GetSurfaceInPlan = Me.MidPlane.Duplicate()
        With GetSurfaceInPlan
            Select Case inLevel
                Case SurfaceLocations.Bottom : .LevelZ = Me.OffsetZ - Me.Thickness
                Case SurfaceLocations.Middle : .LevelZ = Me.OffsetZ - Me.Thickness / 2
                Case SurfaceLocations.Top : .LevelZ = Me.OffsetZ
            End Select
        End With
    End Function
    Public Function GetPolygonsInSection(ByVal inLine As sLine2D) As sPolygons2D
        ' Moves the mid-plane so the cut line starts at the origin and rotates it by the line
        ' angle. The checks below then treat the cut as running along X from 0 to the line length.
        Dim aAng As Double = inLine.AngleDeg()
        Dim aRect As sBounds2D
        Dim aPG As sPolygon2D = MidPlane.Duplicate()
        Dim aLng As Double
        aRect = New sBounds2D(0)
        aLng = inLine.Length()
        aPG.CheckAndFix()
        aPG.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aPG.Rotate(aAng)
        aPG.UpdateBounds(aRect)
        Dim aCnt As Integer
        ' Proceeds only when the polygon overlaps that X range and straddles Y = 0; otherwise the
        ' result is empty.
        If aRect.MaxX > 0 And aRect.MinX < aLng Then
            If aRect.MinY < 0 And aRect.MaxY > 0 Then
                ' The clipping line spans the polygon's whole X range with margins, so every
                ' crossing of Y = 0 comes back as a segment.
                Dim aExLine As New sLine2D(aRect.MinX - 10.0, 0, aRect.MaxX + 100, 0)
                Dim aCPGs As sLines2D = aPG.ClipLine(aExLine)

                aCnt = aCPGs.Count
                GetPolygonsInSection = New sPolygons2D(aCnt)
                ' Each clipped segment becomes a rectangle covering that segment's X span from the
                ' slab bottom to the slab top.
                Dim ZBot As Double = OffsetZ - Thickness
                Dim ZTop As Double = OffsetZ
                For aI As Integer = 1 To aCnt
                    GetPolygonsInSection.Polygons(aI) = MakeSectionPolygonFromLine(aCPGs(aI), ZBot, ZTop)
                Next
                'Interior
                Dim aLstCnt As Integer = aCnt

                ' A nonzero offset adds two rectangles per segment, Thickness wide and aSldH tall:
                ' one ends at the segment start and one begins at its end. The array grows to
                ' three times the segment count to hold them.
                If Me.OffsetZ <> 0 Then

                    Dim aSldTH As Double = Me.Thickness
                    Dim aSldH As Double
                    Dim aSldBase As Double
                    Dim aIContTH As Double
                    Dim aIContBase As Double


                    ReDim Preserve GetPolygonsInSection.Polygons(0 To aCnt + aCnt * 2)
                    ' Positive offset: height OffsetZ, rising from 0. Negative offset: height
                    ' Thickness - OffsetZ, hanging below 0; e.g. Thickness 8 and OffsetZ -4 give a
                    ' height of 12, from -12 to 0.
                    If OffsetZ > 0 Then
                        aSldH = OffsetZ
                        aIContBase = 0
                        aIContTH = -aSldTH
                        aSldBase = 0
                    Else
                        aSldH = aSldTH - OffsetZ
                        aIContBase = -aSldH
                        aIContTH = -aSldTH
                        aSldBase = 0
                    End If
                    For aI As Integer = 1 To aCnt
                        aLstCnt += 1
                        GetPolygonsInSection.Polygons(aLstCnt) = New sPolygon2D(New sRectangle2D(0, 0, aSldTH, aSldH))
                        GetPolygonsInSection.Polygons(aLstCnt).Move(aCPGs(aI).Pt1.X + aIContTH, aCPGs(aI).Pt1.Y + aIContBase)
                        aLstCnt += 1


                        GetPolygonsInSection.Polygons(aLstCnt) = New sPolygon2D(New sRectangle2D(0, 0, aSldTH, aSldH))
                        GetPolygonsInSection.Polygons(aLstCnt).Move(aCPGs(aI).Pt2.X + aSldBase, aCPGs(aI).Pt2.Y + aIContBase)
                    Next
                End If

            Else
                GetPolygonsInSection = New sPolygons2D(0)
            End If
        Else
            GetPolygonsInSection = New sPolygons2D(0)
        End If
    End Function
    Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolygons2D
        '1. Get Vis Polygons
        '2. inLine & vis points
        '3. Get ELevation

        Dim aLng As Double
        Dim aAng As Double = inLine.AngleDeg()
        Dim aRect As New sBounds2D(0)
        aLng = inLine.Length()
        GetPolygonsInElevation = New sPolygons2D(0)
        ' Starts from the two plan polygons and moves and rotates them into the cut line's frame,
        ' as GetPolygonsInSection does.
        GetPolygonsInElevation = Me.GetPolygonsInPlan()

        If GetPolygonsInElevation.Count > 0 Then
            GetPolygonsInElevation.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
            GetPolygonsInElevation.Rotate(aAng)
            GetPolygonsInElevation.UpdateBounds(aRect)
            ' Continues only when the nearest point of the plan lies in front of the line, between
            ' 0 and the view depth; otherwise the result is empty.
            If aRect.MinY > 0 And aRect.MinY < inViewDepth Then
                Dim aZB As Double = Me.OffsetZ - Me.Thickness
                Dim aZT As Double = Me.OffsetZ
                Dim aVisCnt As Integer
                ' Only the first plan polygon supplies the visible points along the X axis.
                Dim aVisPts As sPoints2D = GetPolygonsInElevation.Polygons(1).GetVisiblePointsOnXAxis()
                aVisCnt = aVisPts.Count
                ' ReDim without Preserve discards the plan polygons. Each consecutive pair of
                ' visible points then becomes a panel from slab bottom to top, so 4 points give
                ' panels in slots 1 to 3.
                ReDim GetPolygonsInElevation.Polygons(0 To aVisCnt - 1)
                Dim aI As Integer
                For aI = 1 To aVisCnt - 1
                    GetPolygonsInElevation.Polygons(aI).MakeFromLineAlongX(New sLine2D(aVisPts(aI), aVisPts(aI + 1)), aZB, aZT, False)
                Next
            Else
                GetPolygonsInElevation = New sPolygons2D(0)

            End If
        Else
            GetPolygonsInElevation = New sPolygons2D(0)

        End If


    End Function
    ''' <summary>
    ''' Builds a rectangle spanning the line's X extent between the two levels, optionally flagged
    ''' as a hole.
    ''' </summary>
    Private Function MakeSectionPolygonFromLine(ByVal inLine As sLine2D, ByVal inZ1 As Double, ByVal inZ2 As Double, Optional ByVal inIsHole As Boolean = False) As sPolygon2D
        MakeSectionPolygonFromLine = New sPolygon2D(5)
        MakeSectionPolygonFromLine.MakeFromLineAlongX(inLine, inZ1, inZ2, inIsHole)
    End Function

    ''' <summary>
    ''' Each piece of the mid-plane inside inPG becomes a full copy of this outline, with the same
    ''' IDs, thickness, offset and materials, and that piece as its MidPlane. No overlap gives an
    ''' empty collection.
    ''' </summary>
    Public Function ClipByPolygon(ByVal inPG As sPolygon2D) As sSDSlabOutlines
        Dim aCRPG As sPolygons2D = inPG.ClipPolygon(Me.MidPlane)
        Dim aCnt As Integer = aCRPG.Count
        ClipByPolygon = New sSDSlabOutlines(aCnt)
        For aI As Integer = 1 To aCnt
            ClipByPolygon.Items(aI) = Me.Duplicate()
            ClipByPolygon.Items(aI).MidPlane = aCRPG(aI)
        Next

    End Function

    Public ReadOnly Property PointCordList() As String
        Get
            PointCordList = Me.MidPlane.Points.PointCordList
        End Get
    End Property
    Public Sub UpdateBounds(ByRef inBounds As sBounds2D)
        MidPlane.UpdateBounds(inBounds)
    End Sub

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        ' On a structure this stores the tag in the instance being written, so later writes reuse
        ' the first tag.
        If Me.XMLTag = "" Then Me.XMLTag = inTag
        With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("ModelID", ModelID, inTabs + 1)
            .WriteValueLine("GroupID", GroupID, inTabs + 1)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteValueLine("SectionType", SectionType.ToString(), inTabs + 1)
            .WriteValueLine("SectionID", SectionID, inTabs + 1)
            .WriteValueLine("Thickness", DblToStr(Thickness), inTabs + 1)
            .WriteValueLine("OffsetZ", DblToStr(OffsetZ), inTabs + 1)
            ' Tagging MidPlane "MidPlane" lets ReadFromXML route that node back to
            ' MidPlane.ReadFromXML.
            MidPlane.XMLTag = "MidPlane"
            MidPlane.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(Me.XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes, and the RCMaterialProps node the waffle outlines read.
    ''' A SectionType name that does not parse gives Regular.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Nested nodes are handed to their own readers with TagTextEnd as the end tag, so their
        ' lines are consumed before this loop continues. It returns True even if the file ends
        ' before inEndTag.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID" : ModelID = inFile.ValString
                Case "GroupID" : GroupID = inFile.ValInteger
                Case "Caption" : Caption = inFile.ValString
                Case "SectionType"
                    Try
                        SectionType = CType([Enum].Parse(GetType(ADISlabSectionTypes), inFile.ValString), ADISlabSectionTypes)
                    Catch ex As Exception
                        SectionType = ADISlabSectionTypes.Regular
                    End Try
                Case "SectionID" : SectionID = inFile.ValString
                Case "Thickness" : Thickness = inFile.ValDouble
                Case "OffsetZ" : OffsetZ = inFile.ValDouble
                Case "RCMaterialProps" : MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "MidPlane" : MidPlane.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#Region "operators"
    ''' <summary>
    ''' Requires the same section type, equal thickness and the same group, then defers to the
    ''' mid-plane comparison; offset, IDs and materials are ignored. Any cast failure gives None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim aRet As ObjectCompareResults = ObjectCompareResults.None
        Try
            Dim inA As sSDSlabOutline = CType(obj, sSDSlabOutline)
            If inA.SectionType = SectionType Then
                If IsEqual(inA.Thickness, Thickness) AndAlso inA.GroupID = GroupID Then
                    aRet = inA.MidPlane.CompareTo(CType(Me.MidPlane, Object))
                End If
            End If
        Catch ex As Exception

        End Try
        Return aRet
    End Function
#End Region
End Structure
