' Builds the drawing views for the tendon sub-model. DefineDefaultViews fills myBaseViews with two
' tendon plan views for each story that holds a tendon object, plus one bill-of-quantities view.
' GenerateNewView later picks a builder by each view's type, and that builder writes the view's 2D
' drawing. Both plan builders first have the first slab object draw a PlanNoBars framing plan as
' the backdrop. They then overlay tendon centre lines and labels read from the shared model
' returned by GetSDModel. The quantities table comes from this sub-model's own tendon objects,
' totalled by section, and is split into side-by-side pieces when it is too tall for the sheet.
Option Compare Text

Imports System.Math
Imports SelteVo.DrawingService


Partial Public Class cDetSubModelTendons
    Inherits cDetailedSubModel

#Region "Constructors"
    ''' <summary>
    ''' Sets the member type to SubModel and builds the XML tag from the enum name, which gives
    ''' "DetSubModelTendons".
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        Me.XMLTag = "DetSubModel" & DetModelTypes.Tendons.ToString
    End Sub

    ''' <summary>
    ''' Passes the caption and model type straight to the base; unlike the parameterless
    ''' constructor, it sets neither MemberType nor XMLTag.
    ''' </summary>
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New(inCap, inType)
    End Sub
#End Region

#Region "Overridden Methods"
    ''' <summary>
    ''' Only creates view records with their type, scales and story tag; their drawings are produced
    ''' later by GenerateNewView.
    ''' </summary>
    Public Overrides Sub DefineDefaultViews()
        Dim scHrz, scVrt As Double
        Dim lastf As Integer
        Dim lastobj As Integer
        Dim itag As Integer
        Dim flagf As Boolean
        Dim i As Integer

        ' Both plan axes use the slab framing default scale, so the tendon plans match the framing
        ' plan they are drawn over.
        scHrz = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleFraming
        scVrt = scHrz
        lastf = cAppDet.DetModel.Storys.Count
        lastobj = Me.myObjs.Count - 1

        'For plan views define 1 view per story if there is
        'an object on that story

        For itag = 1 To lastf
            flagf = False
            ' Stories are numbered from 1 and objects are indexed from 0; the search stops at the
            ' first object on this story, so a story gets its views only once however many tendons
            ' it holds.
            For i = 0 To lastobj
                If Me.myObjs.Item(i).StoryID = itag Then
                    flagf = True
                    Exit For
                End If
            Next
            ' For example, with three stories and tendon objects only on stories 1 and 3, this
            ' adds four plan views, and the later BOQ brings the count to five.
            If flagf Then
                Dim cap As String = "Tendon Layout Plan "
                Dim aView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), cap, MemberDetViewTypes.PlanTendons, scHrz, scVrt, Me)
                aView.DetModelType = Me.ModelType
                ' The story number is kept as text in Tag, and both views of a story carry the
                ' same tag.
                aView.Tag = itag.ToString
                Me.myBaseViews.Add(aView, "")

                cap = "Tendon Layout Plan - All Tendons"
                aView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), cap, MemberDetViewTypes.PlanAllTendons, scHrz, scVrt, Me)
                aView.DetModelType = Me.ModelType
                aView.Tag = itag.ToString
                Me.myBaseViews.Add(aView, "")
            End If
        Next

        'define a bill of quantities

        Dim ln3d As New sLine3D
        Dim pln3d As New sPoint3D
        Dim bnds3d As New sBounds3D(0, 0, 0, 0, 0, 0)

        ' The BOQ is not a geometric view: it gets unit scales, a default line and point, and zero
        ' bounds, and its table is built by GenerateBOQView.
        Dim aBOQ As cDetBaseView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView),
                    "Tendon Bill of Quantities", MemberDetViewTypes.BOQ, 1, 1,
                    bnds3d, ln3d, pln3d, "BOQ")


        Me.myBaseViews.SetDetObject(Me)

        Me.myIsDefViewDefined = True

    End Sub

    ''' <summary>
    ''' Each builder writes its result into inView.View2D; a view type with no case here, such as
    ''' PlanNoBars, gets NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As DrawingService.FunctionResponse

        Select Case inView.ViewType
            Case MemberDetViewTypes.PlanTendons
                Return AddIndicativeTendonsToPlanView(inView)

            Case MemberDetViewTypes.PlanAllTendons
                Return AddTendonsToPlanView(inView)

            Case MemberDetViewTypes.TendonSchedule
                Return GenerateRebarTableView(inView)

            Case MemberDetViewTypes.BOQ
                Return GenerateBOQView(inView)

            Case Else
                Return FunctionResponse.NotOK

        End Select

    End Function

    Private Function GenerateFramingView(ByRef inView As cDetBaseView) As FunctionResponse
        Return GenerateBeamFramingView(inView)
    End Function

    ''' <summary>
    ''' Draws the framing plan with every tendon's plan centre line, end symbols at both ends, a
    ''' type label on the first segment and a jacking-force label at each jacked end.
    ''' </summary>
    Private Function AddTendonsToPlanView(ByRef inView As cDetBaseView) As FunctionResponse
        Dim aRes As FunctionResponse

        Dim csitot As Integer
        Dim indcsi As Integer
        Dim wd As Double
        Dim ht As Double
        Dim annot As sAnnotations2D
        Dim angDeg As Double
        Dim cls As sPolyLines2D
        Dim obj As cDetSubModelSlabs
        Dim slbs As sSDModel
        Dim oSlab As cDetObjectSlab
        Dim vwaux As sView2D
        Dim vw As sView2D
        Dim emptybnds As New sBounds3D
        Dim aView As cDetBaseView

        Dim ln3d As New sLine3D
        Dim pln3d As New sPoint3D
        Dim ln2d As sLine2D
        Dim aSymb As sLine2D
        Dim txtTitle As String
        Dim txtBox As sTextBox
        Dim txtLoc As String
        Dim aTitle As sTextBox

        wd = inView.ScaleX
        ht = inView.ScaleY
        ' This temporary PlanNoBars view at the target scales is rendered by the first slab object
        ' (index 0), and its 2D content is then added to the new view.
        aView = New cDetBaseView("ID", "Slab Framing Plan", MemberDetViewTypes.PlanNoBars, wd, ht, emptybnds, Me, ln3d, pln3d)

        obj = cAppDet.DetModel.Item(DetModelTypes.Slabs)
        oSlab = obj.DetObjects.Item(0)
        oSlab.GenerateNewView(aView)
        vwaux = aView.View2D
        vw = New sView2D("")
        vw.Add(vwaux)

        slbs = cAppDet.DetModel.GetSDModel
        csitot = slbs.Tendons.Count
        ' Tendons, polylines and annotations are indexed from 1. Each tendon needs at most five
        ' slots: its type label, two end symbols and up to two force labels.
        cls = New sPolyLines2D(csitot)
        annot = New sAnnotations2D(csitot * 5)
        indcsi = 0
        ' angDeg is the amount passed to ExpandShrink on the jacked side of the end segment, and
        ' the force label is placed at that stretched point.
        angDeg = 48

        For Ifr As Integer = 1 To csitot
            cls.Item(Ifr) = slbs.Tendons.Item(Ifr).CLPlan.Duplicate
        Next

        cls.AssignDispTag(RCDetViewItems.TendonCLine.ToString)

        ' Slots are filled with a moving index. Each force label takes the next slot, then indcsi
        ' jumps by 3: the type label goes at indcsi, the start symbol at indcsi-1 and the end
        ' symbol at indcsi-2. A tendon jacked at its start only uses slots 1 to 4 (label 1, end 2,
        ' start 3, text 4). A following tendon jacked at both ends then uses slots 5 to 9.
        For ifr As Integer = 1 To csitot
            Dim nPts As Integer

            Dim pl As sPolyLine2D = cls.Item(ifr)
            nPts = pl.Points.Count
            Dim startSym As New sSymbol2D
            Dim endSym As New sSymbol2D

            ' The label text is the jacking force converted to working units and followed by the
            ' force unit label; both ends of one tendon share the same text.
            txtLoc = cApp.WorkUnits.ConvertUnitAndFormatNumber(slbs.Tendons.Item(ifr).JackingForce, DataTypes.Force)
            txtLoc &= " " & cApp.WorkUnits.UnitLabel(DataTypes.Force, False)

            Select Case slbs.Tendons.Item(ifr).StartType
                Case DetTendonEndTypes.Anchor

                    ' An anchored start is drawn with the Column symbol, laid on the first segment
                    ' from point 1 toward point 2.
                    startSym = New sSymbol2D(Symbol2DTypes.Column, "", New sLine2D(cls.Item(ifr).Points.Item(1), cls.Item(ifr).Points.Item(2)))

                Case DetTendonEndTypes.Jack

                    startSym = New sSymbol2D(Symbol2DTypes.TendonJack2, "", New sLine2D(cls.Item(ifr).Points.Item(1), cls.Item(ifr).Points.Item(2)))
                    ' The first segment is stretched through the first ExpandShrink argument, and
                    ' the label sits at its Pt1 at the segment's angle.
                    aSymb = New sLine2D(cls.Item(ifr).Points.Item(1), cls.Item(ifr).Points.Item(2))
                    aSymb.ExpandShrink(angDeg, 0)
                    aTitle = New sTextBox(txtLoc, aSymb.Pt1, aSymb.AngleDeg)

                    aTitle.DisplayTag = RCDetViewItems.TendonForceL.ToString
                    indcsi = indcsi + 1
                    annot.Items(indcsi) = aTitle

            End Select

            Select Case slbs.Tendons.Item(ifr).EndType

                Case DetTendonEndTypes.Anchor

                    ' The end symbol runs from the last point back toward the one before it,
                    ' mirroring the start symbol, so the centre line needs at least two points.
                    endSym = New sSymbol2D(Symbol2DTypes.Column, "", New sLine2D(cls.Item(ifr).Points.Item(nPts), cls.Item(ifr).Points.Item(nPts - 1)))

                Case DetTendonEndTypes.Jack

                    endSym = New sSymbol2D(Symbol2DTypes.TendonJack2, "", New sLine2D(cls.Item(ifr).Points.Item(nPts), cls.Item(ifr).Points.Item(nPts - 1)))
                    ' Here the last segment keeps its forward direction and is stretched through
                    ' the second argument, so the label goes at Pt2.
                    aSymb = New sLine2D(cls.Item(ifr).Points.Item(nPts - 1), cls.Item(ifr).Points.Item(nPts))
                    aSymb.ExpandShrink(0, angDeg)
                    aTitle = New sTextBox(txtLoc, aSymb.Pt2, aSymb.AngleDeg)

                    aTitle.DisplayTag = RCDetViewItems.TendonForceR.ToString
                    indcsi = indcsi + 1
                    annot.Items(indcsi) = aTitle

            End Select

            ' For an end type other than Anchor or Jack, the symbol stays a default sSymbol2D, but
            ' it is still tagged and stored like the others.
            startSym.DisplayTag = RCDetViewItems.TendonEnds.ToString
            endSym.DisplayTag = RCDetViewItems.TendonEnds.ToString

            startSym.ScaleY = 1.25
            endSym.ScaleY = 1.25

            txtTitle = slbs.Tendons.Item(ifr).PropType
            ln2d = New sLine2D(cls.Item(ifr).Points.Item(1), cls.Item(ifr).Points.Item(2))
            txtBox = New sTextBox(txtTitle, ln2d.GetMidPoint, ln2d.AngleDeg)
            txtBox.DisplayTag = RCDetViewItems.BeamNo.ToString
            indcsi = indcsi + 3
            annot.Items(indcsi) = txtBox

            annot.Items(indcsi - 1) = startSym
            annot.Items(indcsi - 2) = endSym
        Next

        ' Trims the array to the slots actually used, for example 4 for a single tendon jacked at
        ' one end.
        ReDim Preserve annot.Items(indcsi)
        vw.Annotations.Add(annot)
        vw.Plines.Add(cls)

        vw.FinalizeView()

        inView.View2D = vw
        Return aRes

    End Function

    ''' <summary>
    ''' The slab framing plan with one indicative line per group of similar tendons: the plan
    ''' centre line of each master tendon (of every tendon when none is grouped), labelled with the
    ''' number of tendons it stands for and their type at the middle of its first segment.
    ''' </summary>
    Private Function AddIndicativeTendonsToPlanView(ByRef inView As cDetBaseView) As FunctionResponse
        Dim emptybnds As New sBounds3D
        Dim ln3d As New sLine3D
        Dim pln3d As New sPoint3D
        Dim aView As New cDetBaseView("ID", "Slab Framing Plan", MemberDetViewTypes.PlanNoBars, inView.ScaleX, inView.ScaleY, emptybnds, Me, ln3d, pln3d)
        Dim obj As cDetSubModelSlabs = cAppDet.DetModel.Item(DetModelTypes.Slabs)
        Dim oSlab As cDetObjectSlab = obj.DetObjects.Item(0)
        oSlab.GenerateNewView(aView)
        Dim vw As New sView2D("")
        vw.Add(aView.View2D)

        Dim slbs As sSDModel = cAppDet.DetModel.GetSDModel
        ' If no tendon is marked master, anyMaster stays False and the test below draws every
        ' tendon instead of none.
        Dim anyMaster As Boolean = False
        For ifr As Integer = 1 To slbs.Tendons.Count
            If slbs.Tendons.Item(ifr).IsMaster Then anyMaster = True
        Next
        Dim cls As New sPolyLines2D(0)
        Dim annot As New sAnnotations2D(0)
        For ifr As Integer = 1 To slbs.Tendons.Count
            Dim tdn As sSDTendon = slbs.Tendons.Item(ifr)
            ' A tendon whose plan line has fewer than two points is skipped, because its label is
            ' placed on the segment between points 1 and 2.
            If (tdn.IsMaster Or Not anyMaster) And tdn.CLPlan.Points.Count > 1 Then
                cls.Add(tdn.CLPlan.Duplicate)
                Dim nos As Integer = 1
                ' The count is the number of comma-separated entries, so "A,B,C" gives the label
                ' "3 x " followed by the type; an empty list counts as 1.
                If tdn.SimilarList <> "" Then nos = tdn.SimilarList.Split(","c).Length
                Dim ln2d As New sLine2D(tdn.CLPlan.Points.Item(1), tdn.CLPlan.Points.Item(2))
                Dim txtBox As New sTextBox(nos.ToString & " x " & tdn.PropType, ln2d.GetMidPoint, ln2d.AngleDeg)
                txtBox.DisplayTag = RCDetViewItems.BeamNo.ToString
                annot.Add(txtBox)
            End If
        Next
        cls.AssignDispTag(RCDetViewItems.TendonCLine.ToString)
        vw.Annotations.Add(annot)
        vw.Plines.Add(cls)
        vw.FinalizeView()
        inView.View2D = vw
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Returns the level of the first outline whose mid-plane contains the point: OffsetZ for the
    ''' top, or OffsetZ minus Thickness for the bottom (3.0 and 0.25 give 2.75). If no outline
    ''' matches, the loop ends without a Return and the result is the Double default, 0.
    ''' </summary>
    Private Function GetSlabSurfaceLevel(ByVal inOls As sSDSlabOutlines, ByVal inPt As sPoint2D, ByVal inBot As Boolean) As Double

        For I As Integer = 1 To inOls.Count
            If inOls.Items(I).MidPlane.CheckPointInside(inPt) Then
                Dim lvl As Double = inOls.Items(I).OffsetZ
                If inBot Then lvl = lvl - inOls.Items(I).Thickness
                Return lvl
            End If
        Next

    End Function

    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarTableView(inView.Caption)

    End Function

    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)

    End Function

    ''' <summary>
    ''' Lays out a three-column table with one row per section and then the sheath, jacking-end and
    ''' anchor-end rows, and splits it when its estimated height exceeds the sheet's net height less
    ''' 3.
    ''' </summary>
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        Dim boq As sSDTendonBOQList = GenerateBOQ()
        Dim boqsum As sSDTendonBOQList = boq.GetSectionLengthSummary
        ' Apart from the header, the table has one row per section plus three fixed rows; for 2
        ' sections that is 5 item rows and 6 rows in all.
        Dim lastitem As Integer = boqsum.Count + 3
        Dim rowsPerCol As Integer = lastitem + 1
        If rowsPerCol = 1 Then rowsPerCol = 2
        Dim ncols As Integer = 3


        ' Estimated at 0.25 per row plus 0.5, so 6 rows give 2.0.
        Dim ht As Double = (rowsPerCol * 0.25) + 0.5
        Dim ht1 As Double = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 3

        Dim grtb As cGrEntTable
        Dim wd As Double = 3
        Dim lenUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, False)
        Dim wpLU As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWPerL, False)
        Dim wtUn As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWeight, False)

        grtb = New cGrEntTable(0.0, 0.0, wd, ht, rowsPerCol, ncols, True, True, True, "1111", False)
        grtb.HeaderLines = 1
        Dim row As Integer = 1

        With grtb
            .UseAllCapText = False
            .Caption = inView.Caption

            .BorderFormat = New sDrawProperties(Color.Black, 2)
            .DefineColumn(1, 0.7, "Sr. No", HorAlignTypes.Mid)
            .DefineColumn(2, 2, "Item", HorAlignTypes.Left)
            .DefineColumn(3, 1, "Quantity", HorAlignTypes.Left)

            .DefineRow(row, 1.25, VerAlignTypes.Mid, "Sr. No.", "Item", "Quantity")
            .SetRowFormat(row, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid)

            Dim dSet As DetStandards = cAppDet.DetActivation.DetStandards

            Dim total As Double = 0
            Dim totlen As Double = 0
            Dim totlenPart As String

            ' Serial numbers are row - 1, so they start at 1 under the header and continue through
            ' the three fixed rows.
            For itag As Integer = 1 To boqsum.Count
                row = row + 1
                Dim len As Double = boqsum(itag).Length
                Dim lenPart As String = cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(len)
                .DefineRow(row, 0.5, VerAlignTypes.Mid, (row - 1).ToString, boqsum(itag).SectID, lenPart)

                ' This running sum becomes the sheath row, which totals the lengths of all
                ' sections.
                totlen += len
            Next

            row = row + 1
            totlenPart = cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(totlen)
            .DefineRow(row, 0.5, VerAlignTypes.Mid, (row - 1).ToString, "Sheeth", totlenPart)

            row = row + 1
            ' End counts are taken from the full per-tendon list, not the section summary, because
            ' each item carries its tendon's start and end types.
            .DefineRow(row, 0.5, VerAlignTypes.Mid, (row - 1).ToString, "Jacking Ends", boq.GetAnchorCount(DetTendonEndTypes.Jack).ToString)

            row = row + 1
            .DefineRow(row, 0.5, VerAlignTypes.Mid, (row - 1).ToString, "Anchor Ends", boq.GetAnchorCount(DetTendonEndTypes.Anchor).ToString)

        End With

        Dim vw As New sView2D("")
        vw.Caption.Visible = False
        Dim txtTblNet As sTextTable

        Dim ntbs As sTextTables

        If ht > ht1 Then
            txtTblNet = grtb.TextTable
            ' The piece count rounds up: ht 10.5 against ht1 7 gives 2 pieces. Each piece is
            ' shifted right by the table width plus 0.5, so they sit at x 0 and 3.5.
            Dim nsplit As Integer = Ceiling(ht / ht1)
            ntbs = txtTblNet.SplitEqually(nsplit)
            For I As Integer = 1 To ntbs.Count
                ntbs.Tables(I).TransLocal.Dx = (I - 1) * (wd + 0.5)
                ntbs.Tables(I).Border.X1 = (I - 1) * (wd + 0.5)
                vw.Tables.Add(ntbs.Tables(I))
            Next

        Else
            vw.Tables.Add(grtb.TextTable)
        End If
        vw.UpdateEntitiesList()
        vw.ComputeBounds()

        inView.View2D = vw

    End Function

    ''' <summary>
    ''' Makes one item per tendon object, in zero-based order with the index as its ID (three
    ''' objects give "0", "1", "2"). Each item carries the tendon's type, the length of its 3D curve
    ''' and its two end types.
    ''' </summary>
    Private Function GenerateBOQ() As sSDTendonBOQList
        Dim aRes As New sSDTendonBOQList(0)
        Dim slLen As Double
        Dim sldObj As cDetObjTendon
        Dim sSlD As sSDTendon

        For I As Integer = 0 To Me.DetObjects.Count - 1
            sldObj = Me.DetObjects.Item(I)
            sSlD = sldObj.SDTendonObject

            slLen = sSlD.Curve3D.ComputeLength
            Dim boqI As New sSDTendonBOQItem(I.ToString, sSlD.PropType, slLen, sSlD.StartType, sSlD.EndType)

            aRes.Add(boqI)
        Next

        Return aRes
    End Function


#End Region


End Class
