' Builds drawing views and a 3D rebar cage for a reinforced-concrete column stack, with one story
' per entry of the stack's 1-based Columns collection. Assigning SDColumnObject creates the
' default views: elevation views that pack consecutive stories into the usable sheet height, and
' one cross-section view for the first story. Each view's Tag or IDTag records which stories it
' shows, and GenerateNewView later reads it to draw the 2D geometry. GenerateRebars designs bars
' per story through application-wide rebar and design-code settings, assigns bar marks, then
' rebuilds the 3D mesh from those bars. Option Compare Text makes every string = and <> test here
' case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports CSinaGraph
Imports BaseGraphClasses
Imports ZenleLixExtGraphicClasses
Imports ZentaTiaGraphics
Imports System.Math
Imports SectionCutCallOut

Partial Public Class cDetObjColumnStackRC
    Inherits cDetObjectColumn
    ''' <summary>
    ''' The detailed column stack. Almost every method reads its Columns collection by 1-based story
    ''' index, so it must be assigned through SDColumnObject before any view or rebar generation
    ''' runs.
    ''' </summary>
    Private mySDObj As sEDColumnStack
    Private myPanelCLBounds As sBounds2D
    ''' <summary>
    ''' Column preferences, read again in the SDColumnObject setter and at the start of
    ''' GenerateRebars so that bar limits follow the current application preferences.
    ''' </summary>
    Private myDetPref As sDOPrefColumn

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        XMLTag = "DetObjColumnStackRC"
        ClassName = "DetObjColumnStackRC"
    End Sub
    ''' <summary>
    ''' Same as the parameterless constructor, but also sets the identity and member type. It does
    ''' not assign a column stack.
    ''' </summary>
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        MyBase.new()
        XMLTag = "DetObjColumnStackRC"
        ClassName = "DetObjColumnStackRC"
        IDName = inIDName
        MemberType = inType
    End Sub
#End Region
#Region " Properties "
    Public Property SDColumnObject() As sEDColumnStack
        Get
            Return mySDObj
        End Get
        Set(ByVal value As sEDColumnStack)
            ' The order matters: the field must be set before DefineDefaultViews runs, because
            ' that method sizes and tags the views from mySDObj.Columns and mySDObj.Height.
            mySDObj = value
            myMatProps = mySDObj.GetMatProps
            myDetPref = cAppDet.PrefMain.Memb.ColumnRC
            Call DefineDefaultViews()
            IsDetailed = True
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Creates the default views. Consecutive stories are packed into elevation views until their
    ''' scaled height would reach the usable sheet height, and a single section view is created for
    ''' story 1. Each elevation view's Tag is a space-separated list of story indices that
    ''' GenerateElevationView later parses. An empty Columns collection gives no elevation view, but
    ''' the section view is still added.
    ''' </summary>
    Private Sub DefineDefaultViews()
        Dim i As Integer
        Dim k As Integer
        Dim NoOfXS As Integer
        Dim myParentW As Double
        Dim StoryIDAt As Integer = 0
        Dim CurrentZOffset2DView As Double = 0
        Dim AvailableHeight2DView As Double
        Dim AnRefLine As sLine3D
        Dim AnRefPoint As sPoint3D
        Dim myTempViewPtr As cDetBaseView
        Dim myCaption As String
        Dim myViewBounds As sBounds3D

        '-- C2-S Define Column Elevation Views
        myParentW = cAppDet.PrefMain.Memb.ColumnRC.DefScales.ScaleX
        ' ScaleX doubles as the drawing scale: model heights are divided by it to get sheet
        ' heights, which are compared against AvailableHeight2DView.
        NoOfXS = cAppDet.PrefMain.Memb.ColumnRC.DefScales.NoOfXS
        myViewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        AnRefLine = New sLine3D
        AnRefPoint = New sPoint3D

        k = mySDObj.Columns.Count
        ' Four units are kept back from the net sheet height.
        AvailableHeight2DView = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 4

        StoryIDAt = 0
        If (k > 0) Then
            ' The caption gets a "-1" suffix only when the whole stack, scaled, is taller than the
            ' usable height. Only then can further numbered views follow.
            CurrentZOffset2DView = mySDObj.Height
            If (CurrentZOffset2DView / myParentW > AvailableHeight2DView) Then
                myCaption = Me.Caption & ":" & "Elevation-1"
            Else
                myCaption = Me.Caption & ":" & "Elevation"
            End If
            Call AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), myCaption, MemberDetViewTypes.Elevation, myParentW, myParentW, _
                                myViewBounds, AnRefLine, AnRefPoint, "")
            ' Tags are written by position, with StoryIDAt counting from 0. This relies on the
            ' elevation views being the first entries of BaseViews.
            BaseViews.Item(StoryIDAt).Tag = "1"

            ' Running scaled height of the current view. Example: scale 48, usable height 26,
            ' stories of 144 each. Each story adds 3, so stories 1 to 8 reach 24 and stay in view
            ' 1 with Tag "1 2 3 4 5 6 7 8". Story 9 would reach 27, which is not below 26, so it
            ' opens "Elevation-2" with Tag "9", and the running height restarts at 3.
            CurrentZOffset2DView = mySDObj.Columns(1).Height / myParentW
            For i = 2 To k
                CurrentZOffset2DView = CurrentZOffset2DView + mySDObj.Columns(i).Height / myParentW
                If (CurrentZOffset2DView < AvailableHeight2DView) Then
                    BaseViews.Item(StoryIDAt).Tag = BaseViews.Item(StoryIDAt).Tag.ToString & " " & i.ToString
                Else
                    ' StoryIDAt is still the index of the previous view here, so +2 gives the new
                    ' view's 1-based number.
                    myCaption = Me.Caption & ":" & "Elevation-" & (StoryIDAt + 2).ToString
                    Call AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), myCaption, MemberDetViewTypes.Elevation, myParentW, myParentW, _
                                    myViewBounds, AnRefLine, AnRefPoint, "")
                    CurrentZOffset2DView = mySDObj.Columns(i).Height / myParentW

                    StoryIDAt = StoryIDAt + 1
                    BaseViews.Item(StoryIDAt).Tag = i.ToString
                End If
            Next i

        End If


        '-- C3-S  Define Column XSection
        myParentW = cAppDet.PrefMain.Memb.ColumnRC.DefScales.ScaleXsX
        ' Only the first story gets a section view. Its IDTag "1" is later converted back to a
        ' column index by GenerateSectionView.
        AnRefPoint = New sPoint3D(500, 600, 0)
        myViewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)

        k = mySDObj.Columns.Count
        i = 1
        Dim strSectionIDTag As String = CStr(i)
        myCaption = Me.Caption & ":" & cAppDet.PrefMain.Memb.ColumnRC.DefScales.GetSectionCaption(i)

        myTempViewPtr = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), myCaption, MemberDetViewTypes.Section, myParentW, myParentW,
                            myViewBounds, AnRefLine, AnRefPoint, "")
        myTempViewPtr.IDTag = strSectionIDTag
        myBaseViews.SetDetObject(Me)
    End Sub
#Region " Generate New View  and Determine Simerlar Items "
    ''' <summary>
    ''' Sets this object as the current detailed object, then draws the view according to its type.
    ''' Section-without-bars and table views draw nothing here, and OK is returned in every case.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        cAppDet.CurrentDetObj = Me
        Select Case inView.ViewType
            Case MemberDetViewTypes.Elevation
                Call GenerateElevationView(inView)
            Case MemberDetViewTypes.Section
                Call GenerateSectionView(inView)
            Case MemberDetViewTypes.SectionNoBars
            Case MemberDetViewTypes.Table
        End Select

        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Splits the master's comma-separated SimilarList into an ID array. Blank entries are dropped,
    ''' and the stack's own IDName is dropped unless inIncludeSelf is set. With inZeroBased the
    ''' first ID lands at index 0; otherwise it lands at 1 and index 0 stays empty. Example: list
    ''' "C1,C2,C3", own name C2, zero-based → {C1, C3}. Returns Nothing for an empty list and for a
    ''' stack that is not a master.
    ''' </summary>
    Public Overrides Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean, Optional ByVal inIncludeSelf As Boolean = False) As String()
        If (mySDObj.IsMaster = True) Then
            Dim tempList As String = mySDObj.SimilarList
            If (tempList = "") Then Return Nothing
            Dim tempIDNames As String() = tempList.Split((",").ToCharArray)
            If (tempIDNames Is Nothing = False) Then
                Dim UB As Integer = tempIDNames.GetUpperBound(0)
                Dim BaseIndex As Integer
                If (inZeroBased = True) Then
                    BaseIndex = -1
                Else
                    BaseIndex = 0
                End If
                ' Sized for every entry up front, with upper bound UB zero-based or UB+1
                ' one-based. The ReDim Preserve below then trims the array to the last filled slot
                ' j. If nothing is kept in zero-based mode, j stays -1 and the result is an empty
                ' array.
                Dim TotalSimilars() As String = New String(UB + BaseIndex + 1) {}
                Dim i As Integer
                Dim j As Integer = BaseIndex
                For i = 0 To UB
                    If (tempIDNames(i) = "") Then Continue For
                    If (inIncludeSelf = True) Then
                        j = j + 1
                        TotalSimilars(j) = tempIDNames(i)
                    Else
                        ' Case-insensitive because of Option Compare Text, so "c2" is treated as
                        ' the stack's own "C2".
                        If (tempIDNames(i) <> mySDObj.IDName) Then
                            j = j + 1
                            TotalSimilars(j) = tempIDNames(i)
                        End If
                    End If
                Next i
                ReDim Preserve TotalSimilars(j)
                Return TotalSimilars
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' The box spans only the two end points of the stack's center line; cross-section width plays
    ''' no part.
    ''' </summary>
    Public Overrides Function Bounds() As sBounds3D
        Dim myLine As sLine3D = mySDObj.CLine
        Dim Bounds3D As New sBounds3D(myLine.Pt1.X, myLine.Pt1.Y, myLine.Pt1.Z, myLine.Pt2.X, myLine.Pt2.Y, _
                                        myLine.Pt2.Z)
        Return Bounds3D
    End Function

#End Region
#Region " Generate Column Elevation View "
    ''' <summary>
    ''' Draws the elevation for the stories listed in inView.Tag. For each story it draws the
    ''' concrete outline shifted up by the column's ZOffset, a height dimension, a story-level line
    ''' with name, elevation and level symbol, vertical bar polylines with lead and splice
    ''' dimensions, a tie callout and a bar callout. Story 1 also gets a base line and a section-cut
    ''' mark. Everything is collected into a new sView2D that replaces inView.View2D.
    ''' </summary>
    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim iBay As Integer
        Dim StoryCount As Integer
        Dim j As Integer
        Dim StoryIDAtH As Integer
        Dim ScaleX, ScaleY As Double
        Dim RebarCalls As sAnnotations2D
        Dim DimLines As sDimLines2D
        Dim ID As String
        Dim GapFromFace As Double
        Dim OffsetZ As Double
        Dim BotBarLead As Double
        Dim MinSpliceLength As Double
        Dim CLine As sLine2D
        Dim myLines As sLines2D
        Dim AvIDNamesA() As String
        Dim SplicesAtMidheight As Boolean
        Dim TiePLines As sPolyLines2D
        Dim myColPref As sDOPrefColumn
        Dim Annotations As sAnnotations2D
        Dim View2D As New sView2D("Test")
        Dim ColStartPoint As sPoint2D
        Dim myXSBounds As sBounds2D
        Dim TotalLayoutBars As String
        Dim TLine2D As sLine2D
        Dim ColumnLen As Integer
        Dim LayerXS As sPolygons2D
        Dim StoryLevel As sTextBox
        Dim TempS As String
        Dim AvgTextheightInInch As Double
        Dim X1, Y1, X2, Y2 As Double
        Dim DetSectionName As String
        Dim myViewSectionName As String
        Dim SectionCut2D As sSectionCut2D
        Dim StoryIDAt As Integer
        Dim BottomBarCode As RebarEndCodes
        Dim TopBarCode As RebarEndCodes
        Dim TCaption As String
        Dim TieCaption As String
        Dim EleBarCall As sCallOut2D
        Dim DimCallout As sCallOut2D
        Dim ConcreteCover As Double
        Dim Diam As Double
        Dim TextExtension As Double
        Dim BotBarLength As Double
        Dim TopBarLength As Double
        Dim LapLength As Double
        Dim StrBarsSet() As String
        Dim myBarView As sRebarShape
        Dim TieBarCall As sLineDotCall
        Dim LowerColHt As Double
        Dim UpperColHt As Double
        Dim CutDimLength As Double
        Dim SplicesStartFromFace As Double
        Dim WebBots As sPolyLine2D
        Dim StoryHeight As Double
        Dim myXSDimText As String
        Dim tempColXS As sEDColumnRC

        ScaleX = inView.ScaleX
        ScaleY = inView.ScaleY

        StoryCount = mySDObj.Columns.Count

        myColPref = cAppDet.PrefMain.Memb.ColumnRC
        GapFromFace = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits
        OffsetZ = 0
        ' The Tag written by DefineDefaultViews, e.g. "1 2 3". Each entry must parse as an
        ' integer, or CInt throws.
        AvIDNamesA = CStr(inView.Tag).Split((" ").ToCharArray)
        StoryIDAtH = AvIDNamesA.GetUpperBound(0)

        If (StoryCount > 0) Then
            ColStartPoint = mySDObj.CLine.Pt1.ToPoint2D
            ' A 200-unit horizontal cutting line one unit below the stack's start point. It is
            ' passed to each column to produce that story's elevation outline.
            CLine = New sLine2D(ColStartPoint.X - 100, ColStartPoint.Y - 1, ColStartPoint.X + 100, ColStartPoint.Y - 1)
        End If

        ' Starting lead from the floor to the bar start. The mid-height splice branch overwrites
        ' BotBarLead for multi-story stacks, and the value carries into later stories of this
        ' loop.
        BotBarLead = myColPref.KickerLength
        MinSpliceLength = myColPref.MinSpliceL
        SplicesAtMidheight = myColPref.SpliceAtMidheight

        ID = RCDetViewItems.RebarColEle.ToString
        For iBay = 1 To StoryCount
            For j = 0 To StoryIDAtH
                ' Stories not listed in this view's Tag are skipped, so every view draws only its
                ' own stories while keeping the stack's absolute Z offsets.
                If (CInt(AvIDNamesA(j)) = iBay) Then
                    tempColXS = mySDObj.Columns(iBay)
                    LayerXS = tempColXS.GetPolygonsInElevation(CLine, 24)

                    LayerXS.AssignDispTag(RCDetViewItems.ColumnEle.ToString)

                    myXSBounds = New sBounds2D(0)
                    ' The bounds are taken before the Move below, so Y values from myXSBounds need
                    ' OffsetZ added to reach the story's drawn position.
                    LayerXS.UpdateBounds(myXSBounds)
                    tempColXS = mySDObj.Columns(iBay)
                    OffsetZ = tempColXS.ZOffset
                    LayerXS.Move(0, OffsetZ)
                    View2D.Areas.Add(LayerXS)

                    X1 = myXSBounds.MinX - GapFromFace
                    Y1 = myXSBounds.MinY + OffsetZ
                    X2 = myXSBounds.MaxX
                    Y2 = myXSBounds.MaxY + OffsetZ
                    TempS = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(Y2 - Y1), DataTypes.Length)
                    DimLines.Add(New sDimLine2D(TempS, X1, Y1, X1, Y2) With {.DispTag = RCDetViewItems.ColumnDim.ToString})

                    AvgTextheightInInch = cApp.CurrentTextSizeInInch

                    Y1 = cAppDet.DetModel.StoryElevation(mySDObj.Columns(iBay).StoryID)
                    TempS = cAppDet.DetModel.StoryName(mySDObj.Columns(iBay).StoryID)
                    ' The level line width is estimated from text size. Example: text height 0.1
                    ' at scale 48 gives 0.1*48*0.9 = 4.32 per character. With at least 8
                    ' characters, the line spans 34.56 units to the left of the dimension line.
                    AvgTextheightInInch = AvgTextheightInInch * inView.ScaleX * 0.9
                    If (TempS <> "") Then
                        ColumnLen = TempS.Length
                    End If
                    ' ColumnLen is not reset for each story, so an empty story name reuses the
                    ' previous story's length, with 8 as the floor.
                    ColumnLen = Max(ColumnLen, 8)
                    X1 = X1 - AvgTextheightInInch * ColumnLen
                    X2 = X1 + AvgTextheightInInch * ColumnLen

                    TLine2D = New sLine2D(X1, Y1, X2, Y1)
                    TLine2D.DispTag = RCDetViewItems.WallEle.ToString
                    myLines.Add(TLine2D)

                    StoryLevel = New sTextBox(TempS, TLine2D.GetMidPoint, 0)
                    StoryLevel.DisplayTag = RCDetViewItems.StoryID.ToString
                    Annotations.Add(StoryLevel)
                    StoryLevel.Text = "(EL. " & cApp.WorkUnits.ConvertUnitAndFormatNumber(Y1, DataTypes.Length) & ")"
                    StoryLevel.RefPoint = TLine2D.GetMidPoint
                    StoryLevel.DisplayTag = RCDetViewItems.StoryLevel.ToString
                    ' The same text box is added a second time with its text changed to the
                    ' elevation and its tag changed to StoryLevel.
                    Annotations.Add(StoryLevel)

                    Annotations.Add(New sSymbol2D(Symbol2DTypes.LevelSymbol, "", TLine2D) With {.DisplayTag = RCDetViewItems.ColumnDim.ToString})

                    If (iBay = 1) Then
                        Y1 = myXSBounds.MinY + OffsetZ
                        myLines.Add(New sLine2D(X1, Y1, myXSBounds.MaxX + GapFromFace, Y1) _
                            With {.DispTag = RCDetViewItems.WallEle.ToString})

                        X1 = myXSBounds.MinX - GapFromFace / 2
                        Y1 = myXSBounds.MinY + OffsetZ + myXSBounds.Height * 2 / 3
                        X2 = myXSBounds.MaxX + GapFromFace
                        Y2 = Y1

                        ' The cut mark points to the first Section view found in myBaseViews. If
                        ' there is none, myViewSectionName stays unset.
                        For StoryIDAt = 0 To myBaseViews.Count - 1
                            If (myBaseViews.Item(StoryIDAt).ViewType = MemberDetViewTypes.Section) Then
                                myViewSectionName = myBaseViews.Item(StoryIDAt).IDName
                                Exit For
                            End If
                        Next StoryIDAt
                        TLine2D = New sLine2D(X1, Y1, X2, Y2)
                        DetSectionName = cAppDet.PrefMain.Memb.ColumnRC.DefScales.GetSectionName(1)
                        SectionCut2D = New sSectionCut2D(DetSectionName, DetModelTypes.ColumnsRC, myViewSectionName, TLine2D)
                        SectionCut2D.DisplayTag = RCDetViewItems.SectionMarkCol.ToString
                        View2D.Annotations.Add(SectionCut2D)
                    End If

                    tempColXS = mySDObj.Columns(iBay)
                    TotalLayoutBars = tempColXS.RebarLayout.TotalBars

                    If (TotalLayoutBars <> "") Then
                        ' The bar diameter comes from the second entry of the expanded bar list
                        ' when there is more than one entry; otherwise it falls back to 1. It
                        ' drives the compression development length used for every splice and lap
                        ' below.
                        StrBarsSet = cApp.RebarSet.ExpandBarListToArray(TotalLayoutBars)
                        If (StrBarsSet.GetUpperBound(0) > 0) Then
                            Diam = cApp.RebarSet.Dia(StrBarsSet(1))
                        Else
                            Diam = 1
                        End If
                        BotBarLength = cApp.DesignCodeRC.DevelopmentLengthInCompBasic(Diam, 6)
                        BotBarLength = Max(BotBarLength, MinSpliceLength)
                        ' A fixed cover of 2 is used for drawing only. GenerateRebars computes its
                        ' own cover per story.
                        ConcreteCover = 2

                        myBarView = New sRebarShape("#9", 1)
                        If (SplicesAtMidheight = True) Then

                            If (StoryCount = 1) Then

                                CutDimLength = mySDObj.Columns.Items(iBay).Height
                                ' Single story: one hooked bar from the kicker up to just under
                                ' the top. Example: H 144, development 30, cover 2, kicker 12
                                ' gives (144+30)/2 - 2 - 12 = 73. The right-hand bar is drawn 1.5
                                ' shorter.
                                LowerColHt = (CutDimLength + BotBarLength) / 2 - ConcreteCover - BotBarLead
                                myBarView.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Bend90, LowerColHt)
                                WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ + BotBarLead, ID)
                                View2D.Plines.Add(WebBots)

                                myBarView.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Bend90, LowerColHt - 1.5)
                                WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ + BotBarLead, ID)
                                View2D.Plines.Add(WebBots)

                            Else
                                Select Case iBay
                                    Case 1
                                        LowerColHt = mySDObj.Columns.Items(iBay).Height
                                        UpperColHt = mySDObj.Columns.Items(iBay + 1).Height
                                        ' Bottom story with splices at mid-height. Example: H1 =
                                        ' H2 = 144 and development 30. The starter bars run from
                                        ' the floor to 72 + 15 = 87. The spliced bar starts at
                                        ' lead (144-30)/2 = 57 and is (144+144)/2 + 30 = 174 long.
                                        ' It therefore overlaps the starter over 57..87, exactly
                                        ' one development length, and ends at 231, which is 15
                                        ' past the next story's mid-height.
                                        SplicesStartFromFace = LowerColHt / 2 + BotBarLength / 2
                                        CutDimLength = (LowerColHt + UpperColHt) / 2 + BotBarLength
                                        BotBarLead = (LowerColHt - BotBarLength) / 2
                                        myBarView.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Curtail, SplicesStartFromFace)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ, ID)
                                        View2D.Plines.Add(WebBots)
                                        myBarView.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Curtail, SplicesStartFromFace)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ, ID)
                                        View2D.Plines.Add(WebBots)
                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Curtail, CutDimLength)
                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)
                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Curtail, CutDimLength)
                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)

                                    Case StoryCount
                                        LowerColHt = mySDObj.Columns.Items(iBay).Height
                                        ' Top story: the bar starts at the splice lead and ends
                                        ' with a 90° bend one cover below the top. Example: H 144
                                        ' and development 30 give lead 57 and length 85, so the
                                        ' bar reaches 142 = 144 - 2.
                                        UpperColHt = (LowerColHt + BotBarLength) / 2 - ConcreteCover
                                        BotBarLead = (LowerColHt - BotBarLength) / 2

                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Bend90, UpperColHt)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)

                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Bend90, UpperColHt - 1.5)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)

                                    Case Else
                                        LowerColHt = mySDObj.Columns.Items(iBay).Height
                                        UpperColHt = mySDObj.Columns.Items(iBay + 1).Height
                                        ' Intermediate story: same length and lead formulas as the
                                        ' spliced bar of the bottom story, using the next story's
                                        ' height.
                                        CutDimLength = (LowerColHt + UpperColHt) / 2 + BotBarLength
                                        BotBarLead = (LowerColHt - BotBarLength) / 2
                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Curtail, CutDimLength)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)
                                        myBarView.MakeStraight(RebarEndCodes.Curtail, RebarEndCodes.Curtail, CutDimLength)

                                        WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ + BotBarLead, ID)
                                        View2D.Plines.Add(WebBots)

                                End Select
                                ' Only the multi-story path sets this; the single-story path
                                ' leaves TopBarLength at its default of 0, so no splice dimension
                                ' is drawn there.
                                TopBarLength = BotBarLength
                            End If

                            ' Two stacked dimensions on the left: floor to lead, then lead to lead
                            ' plus splice length.
                            If (BotBarLead > 0) Then
                                X1 = myXSBounds.MinX - GapFromFace / 2
                                Y1 = myXSBounds.MinY + OffsetZ
                                X2 = myXSBounds.MinX - GapFromFace / 2
                                Y2 = myXSBounds.MinY + OffsetZ + BotBarLead
                                myXSDimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(Y2 - Y1), DataTypes.Length)
                                DimLines.Add(New sDimLine2D(myXSDimText, X1, Y1, X1, Y2) With {.DispTag = RCDetViewItems.ColumnDim.ToString})
                            End If
                            If (TopBarLength > 0) Then
                                X1 = myXSBounds.MinX - GapFromFace / 2
                                Y1 = myXSBounds.MinY + OffsetZ + BotBarLead
                                X2 = myXSBounds.MinX - GapFromFace / 2
                                Y2 = myXSBounds.MinY + OffsetZ + TopBarLength + BotBarLead
                                myXSDimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(Y2 - Y1), DataTypes.Length)
                                DimLines.Add(New sDimLine2D(myXSDimText, X1, Y1, X1, Y2) With {.DispTag = RCDetViewItems.ColumnDim.ToString})
                            End If
                        Else

                            ' Splices just above the floor: the first story's bars start with a
                            ' cut end and upper stories start with a curtailed end. The top story
                            ' ends with a 90° bend, and the others lap upward into the next story
                            ' by max(development length, MinSpliceLength).
                            If (iBay = 1) Then
                                BottomBarCode = RebarEndCodes.Cut
                            Else
                                BottomBarCode = RebarEndCodes.Curtail
                            End If
                            If (iBay = StoryCount) Then
                                ' A negative lap shortens the top story's bar. Example: H 144,
                                ' kicker 3, cover 2 gives 144 - 5 = 139, so the bar runs from 3 to
                                ' 142.
                                LapLength = -(BotBarLead + ConcreteCover)
                                TopBarCode = RebarEndCodes.Bend90
                            Else
                                LapLength = cApp.DesignCodeRC.DevelopmentLengthInCompBasic(Diam, 6)
                                LapLength = Max(LapLength, MinSpliceLength)
                                TopBarCode = RebarEndCodes.Curtail
                            End If

                            If (iBay = 1) Then
                                TopBarLength = 0
                            Else
                                TopBarLength = cApp.DesignCodeRC.DevelopmentLengthInCompBasic(Diam, 6)
                                TopBarLength = Max(TopBarLength, MinSpliceLength)
                            End If

                            StoryHeight = mySDObj.Columns.Items(iBay).Height + LapLength
                            myBarView.MakeStraight(BottomBarCode, TopBarCode, StoryHeight)

                            WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.GlobalX, -90, myXSBounds.MinX + ConcreteCover, OffsetZ + BotBarLead, ID)
                            View2D.Plines.Add(WebBots)
                            If (iBay = StoryCount) Then
                                ' Only in the top story is the right-hand bar made 1.5 shorter
                                ' than the left-hand one.
                                StoryHeight = StoryHeight - 1.5
                            End If
                            myBarView.MakeStraight(BottomBarCode, TopBarCode, StoryHeight)

                            WebBots = myBarView.GetElevationViewPline(FlipAxisTypes.None, -90, myXSBounds.MaxX - ConcreteCover, OffsetZ + BotBarLead, ID)
                            View2D.Plines.Add(WebBots)

                            If (TopBarLength > 0) Then
                                X1 = myXSBounds.MinX - GapFromFace / 2
                                Y1 = myXSBounds.MinY + OffsetZ + BotBarLead
                                X2 = myXSBounds.MinX - GapFromFace / 2
                                Y2 = myXSBounds.MinY + OffsetZ + TopBarLength + BotBarLead
                                myXSDimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(Y2 - Y1), DataTypes.Length)
                                DimLines.Add(New sDimLine2D(myXSDimText, X1, Y1, X1, Y2) With {.DispTag = RCDetViewItems.ColumnDim.ToString})
                            End If
                            If (BotBarLead > 0) Then
                                X1 = myXSBounds.MinX - GapFromFace / 2
                                Y1 = myXSBounds.MinY + OffsetZ
                                X2 = myXSBounds.MinX - GapFromFace / 2
                                Y2 = myXSBounds.MinY + OffsetZ + BotBarLead
                                myXSDimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Abs(Y2 - Y1), DataTypes.Length)
                                DimLines.Add(New sDimLine2D(myXSDimText, X1, Y1, X1, Y2) With {.DispTag = RCDetViewItems.ColumnDim.ToString})
                            End If
                        End If

                        X1 = myXSBounds.MinX
                        Y1 = myXSBounds.MinY + OffsetZ
                        X2 = myXSBounds.MaxX
                        Y2 = myXSBounds.MaxY + OffsetZ
                        tempColXS = mySDObj.Columns(iBay)
                        TieCaption = tempColXS.TransBarCapMid
                        DimCallout = New sCallOut2D(TieCaption)

                        ' The tie callout sits at 70% of the width and spans the story height less
                        ' 6 at each end.
                        TieBarCall = GetTieCalloutInElevation(X1, X2, X1 + myXSBounds.Width * 0.7, Y1 + 6, Y2 - 6, TieCaption)

                        RebarCalls.Add(TieBarCall.CallOut)
                        TiePLines.Add(TieBarCall.Lines)

                        tempColXS = mySDObj.Columns(iBay)
                        TCaption = tempColXS.RebarLayout.TotalBars
                        tempColXS = mySDObj.Columns(iBay)
                        ' Only this second assignment reaches the callout; the TotalBars value
                        ' read just above is overwritten.
                        TCaption = tempColXS.GetEleBarCalloutCaption

                        TextExtension = 6
                        X1 = myXSBounds.MinX + ConcreteCover
                        X2 = myXSBounds.Width
                        Y1 = OffsetZ + myXSBounds.Height / 3
                        ' The bar callout is anchored one cover in from the left face at one third
                        ' of the story height, with its leader run out to the section width plus
                        ' 6.
                        EleBarCall = New sCallOut2D(TCaption, X1, Y1, X2 + TextExtension, 0)
                        EleBarCall.DisplayTag = RCDetViewItems.RebarColCall.ToString
                        View2D.Annotations.Add(EleBarCall)
                    End If
                End If
            Next j
        Next iBay

        ' The per-story collections are merged into the view only after all stories are processed.
        View2D.DimLines.Add(DimLines)
        View2D.Lines.Add(myLines)
        View2D.Annotations.Add(Annotations)
        View2D.Annotations.Add(RebarCalls)
        View2D.Plines.Add(TiePLines)
        View2D.Caption.MainText = inView.Caption
        View2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = View2D

    End Function
    Private Function AddRebarsToElevationView(ByVal inView As cDetBaseView, ByVal inShowAllBars As Boolean, _
                                    ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) _
                                    As FunctionResponse

    End Function



#End Region
#Region " Generate Column XS View "
    ''' <summary>
    ''' Draws the cross-section of the column whose 1-based index is the view's IDTag. The outline
    ''' and its dimensions are always drawn. Bar points, ties and bar callouts are added only when
    ''' both the width and the height of the outline lie within the column tolerance range
    ''' [MinXSSize, MaxXSSize].
    ''' </summary>
    Private Function GenerateSectionView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim i As Integer
        Dim SCount As Integer
        Dim ScaleX, ScaleY As Double
        Dim tempColXS As sEDColumnRC
        Dim Generate As Boolean
        Dim View2D As New sView2D("Test")
        Dim myXSDims As sDimLines2D
        Dim myXSPoints As sPoints2D
        Dim LayerXS As sPolygons2D
        Dim myRebarCalls As sLineDotCalls
        Dim InViewIDTag As Integer
        Dim myWebDims As sPolyLines2D
        Dim myBounds As sBounds2D
        Dim LayerCount As Integer


        ' CInt throws if IDTag does not hold an integer. DefineDefaultViews sets it to "1".
        InViewIDTag = CInt(inView.IDTag)
        ScaleX = inView.ScaleX
        ScaleY = inView.ScaleY
        SCount = mySDObj.Columns.Count

        '-- Now create the XSection view
        tempColXS = mySDObj.Columns(InViewIDTag)
        LayerXS = tempColXS.XSection.GetPolygons(True)
        LayerXS.AssignDispTag(RCDetViewItems.ColumnXS.ToString)
        View2D.Areas.Add(LayerXS)

        tempColXS = mySDObj.Columns(InViewIDTag)
        ' The arguments 12, 12 are passed unchanged to the section's dimension builder.
        myXSDims = tempColXS.XSection.GetDimLines(12, 12)
        myXSDims.AssignDispTag(RCDetViewItems.ColumnDimXS.ToString)
        View2D.DimLines.Add(myXSDims)
        Generate = True

        myBounds = New sBounds2D(0)
        LayerXS.UpdateBounds(myBounds)
        If (myBounds.Height < cAppDet.PrefMain.Tol.Cols.MinXSSize) Then
            Generate = False
        End If
        If (myBounds.Height > cAppDet.PrefMain.Tol.Cols.MaxXSSize) Then
            Generate = False
        End If
        If (myBounds.Width < cAppDet.PrefMain.Tol.Cols.MinXSSize) Then
            Generate = False
        End If
        If (myBounds.Width > cAppDet.PrefMain.Tol.Cols.MaxXSSize) Then
            Generate = False
        End If

        If (Generate = True) Then
            tempColXS = mySDObj.Columns(InViewIDTag)
            myXSPoints = tempColXS.RebarLayout.PointBars.GetPoints()
            myXSPoints.AssignDispTag(RCDetViewItems.RebarColXS.ToString)
            View2D.Points.Add(myXSPoints)

            tempColXS = mySDObj.Columns(InViewIDTag)
            myWebDims = tempColXS.GetTiePlines()
            myWebDims.AssignDispTag(RCDetViewItems.RebarColWeb.ToString)
            View2D.Plines.Add(myWebDims)

            tempColXS = mySDObj.Columns(InViewIDTag)
            myRebarCalls = tempColXS.GetRebarCalls()
            LayerCount = myRebarCalls.Count
            ' Callouts are indexed from 1, and each one gets the callout display tag so it can be
            ' shown or hidden with the other bar callouts.
            For i = 1 To LayerCount
                myRebarCalls.Items(i).CallOut.DisplayTag = RCDetViewItems.RebarColCall.ToString
            Next i
            View2D.RebarCalls.Add(myRebarCalls)

        End If
        View2D.Caption.MainText = inView.Caption
        View2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = View2D


    End Function
    ''' <summary>
    ''' Builds one section view per run of consecutive stories whose rebar layouts match. Each view
    ''' is drawn from the first story of its run, with Tag set to the lowest and highest StoryID in
    ''' the run, e.g. "3,4". The runs break at the first mismatch: layouts A, A, B, A give the
    ''' groups "1,2", "3" and "4", so a layout that returns after a change is not merged with its
    ''' earlier match.
    ''' </summary>
    Public Function GenerateSectionViewsForTable() As sViews2D
        Dim i As Integer
        Dim ColCount As Integer
        Dim StoryCount As Integer
        Dim iCol As Integer

        '-- Now create the XSection view
        Dim View2D As New sView2D("")
        Dim tempStdViews As New sViews2D

        ColCount = mySDObj.Columns.Count
        iCol = 1
        Dim ScaleX As Double = 50
        Dim ScaleY As Double = 50
        Dim myListHeader As New sSelectableList
        ' Sized 0..ColCount so that it can be indexed by the 1-based story number. It marks
        ' stories already absorbed into an earlier group.
        Dim ColAdded(ColCount) As Boolean
        Dim myHeaderCaption As String

        i = 0
        For StoryCount = 1 To ColCount
            If (ColAdded(StoryCount) = True) Then Continue For
            myListHeader.Add(StoryCount.ToString, True, StoryCount.ToString)
            ColAdded(StoryCount) = True
            i = i + 1
            For iCol = StoryCount + 1 To ColCount
                If (cApp.CompareObjectsMatch(mySDObj.Columns(StoryCount).RebarLayout, mySDObj.Columns(iCol).RebarLayout, False)) Then
                    ' The group's entry, at index i, keeps the comma-separated story indices. Its
                    ' first number is the story used to draw the group's section.
                    myListHeader.Items(i).Tag = myListHeader.Items(i).Tag & "," & iCol
                    ColAdded(iCol) = True
                Else
                    Exit For
                End If
            Next
        Next StoryCount

        For StoryCount = 1 To ColCount

            ' Loops over story numbers but reads the header list by that index. Entries with an
            ' empty tag are skipped.
            myHeaderCaption = myListHeader.Item(StoryCount).Tag
            If (myHeaderCaption = "") Then Continue For
            View2D = New sView2D("")
            Dim AllIDs As String() = myHeaderCaption.Split((",").ToCharArray)
            iCol = CInt(AllIDs(0))
            Dim tempColXS As sEDColumnRC = mySDObj.Columns(iCol)
            Dim LayerXS As sPolygons2D = tempColXS.XSection.GetPolygons(True)
            LayerXS.AssignDispTag(RCDetViewItems.ColumnXS.ToString)
            View2D.Areas.Add(LayerXS)

            tempColXS = mySDObj.Columns(iCol)
            Dim myXSDims As sDimLines2D = tempColXS.XSection.GetDimLines(12, 12)
            myXSDims.AssignDispTag(RCDetViewItems.ColumnDimXS.ToString)
            View2D.DimLines.Add(myXSDims)

            tempColXS = mySDObj.Columns(iCol)
            Dim myXSPoints As sPoints2D = tempColXS.RebarLayout.PointBars.GetPoints()
            myXSPoints.AssignDispTag(RCDetViewItems.RebarColXS.ToString)
            View2D.Points.Add(myXSPoints)

            tempColXS = mySDObj.Columns(iCol)
            Dim myWebDims As sPolyLines2D = tempColXS.GetTiePlines()
            myWebDims.AssignDispTag(RCDetViewItems.RebarColWeb.ToString)
            View2D.Plines.Add(myWebDims)

            tempColXS = mySDObj.Columns(iCol)
            Dim myRebarCalls As sLineDotCalls = tempColXS.GetRebarCalls()
            Dim LayerCount As Integer = myRebarCalls.Count
            For i = 1 To LayerCount
                myRebarCalls.Items(i).CallOut.DisplayTag = RCDetViewItems.RebarColCall.ToString
            Next i
            View2D.RebarCalls.Add(myRebarCalls)
            ' 2000 is only a starting value for the minimum, replaced by the first StoryID found.
            Dim LowestStoryAt As Integer = 2000
            Dim HighestStoryAt As Integer = 0
            For i = 0 To AllIDs.GetUpperBound(0)
                iCol = CInt(AllIDs(i))
                LowestStoryAt = Min(LowestStoryAt, mySDObj.Columns(iCol).StoryID)
                HighestStoryAt = Max(HighestStoryAt, mySDObj.Columns(iCol).StoryID)
            Next
            View2D.UpdateEntitiesList()
            View2D.ComputeBounds()
            View2D.Tag = LowestStoryAt & "," & HighestStoryAt
            tempStdViews.Add(View2D)

        Next StoryCount

        Return tempStdViews
    End Function
#End Region
#Region " Generate Rebar and Rebar Schedule "
    ''' <summary>
    ''' Designs the bars for every story, then builds the bar schedule and the 3D view, which both
    ''' read the bars generated here. The bar size and spacing limits are written into the
    ''' application-wide rebar set, so they apply to every caller until changed again.
    ''' </summary>
    Public Overrides Function GenerateRebars() As FunctionResponse
        cAppDet.CurrentDetObj = Me
        myDetPref = cAppDet.PrefMain.Memb.ColumnRC
        Dim i As Integer
        Dim StoryCount As Integer
        Dim StoryIDAt As Integer
        Dim ConcreteCover As Double
        With cApp.RebarSet
            .MaxBarSize = .Rbar(myDetPref.BarSelect.LMaxSize)
            .MinBarSize = .Rbar(myDetPref.BarSelect.LMinSize)
            .MinAvBarSize = .Rbar(myDetPref.BarSelect.TMinSize)
            .MaxAvBarSize = .Rbar(myDetPref.BarSelect.TMaxSize)
            .MaxAvSpacing = myDetPref.BarSelect.TMaxSpacing
            .MinAvSpacing = myDetPref.BarSelect.TMinSpacing
        End With

        StoryCount = mySDObj.Columns.Count()
        StoryIDAt = 0
        For i = 1 To StoryCount
            Dim tempColXS As sEDColumnRC = mySDObj.Columns(i)
            ' The cover is the smallest section dimension divided by 6, clamped to the range 2..4.
            ' Examples: 18 → 3, 9 → 1.5 raised to 2, 30 → 5 capped at 4.
            ConcreteCover = tempColXS.XSection.MinDimension
            ConcreteCover = Max(ConcreteCover / 6, 2)
            ConcreteCover = Min(ConcreteCover, 4)
            mySDObj.Columns.Items(i).MatProps.CheckAndFix(1, ConcreteCover)
            ' The shared design-code object is loaded with this story's material strengths before
            ' its bars are generated, so each story is designed with its own concrete and steel
            ' values.
            cApp.DesignCodeRC.ConcFc = mySDObj.Columns(i).MatProps.ConcFc
            cApp.DesignCodeRC.RebarFy = mySDObj.Columns(i).MatProps.RebarFy
            cApp.DesignCodeRC.RebarFys = mySDObj.Columns(i).MatProps.RebarFys
            mySDObj.Columns.Items(i).GenerateBarsInXS()
        Next i
        Call GenerateRebarSchedule()
        Call Generate3DView()

        IsRebarGenerated = True
        IsDetailed = True
    End Function
    ''' <summary>
    ''' Marks all bars of the stack, first the vertical bars of every story and then the ties of
    ''' every story, so the vertical bars receive their marks before any tie. similarCount is the
    ''' number of entries in SimilarList for a master with a list, and 1 otherwise. An empty list
    ''' still splits into one entry and gives 1.
    ''' </summary>
    Private Function GenerateRebarSchedule() As FunctionResponse
        Dim i As Integer
        Dim j As Integer
        Dim StoryCount As Integer
        Dim similarCount As Integer
        Dim myDetObject As cDetailedObject
        Dim myIDNames() As String
        Dim BarCount As Integer
        InitializeRebarSchedule()
        If (Me.IsMaster = True) Then
            If (mySDObj.SimilarList Is Nothing = False) Then
                myIDNames = mySDObj.SimilarList.Split((",").ToCharArray)
                similarCount = myIDNames.GetUpperBound(0) + 1
            Else
                similarCount = 1
            End If
        Else
            similarCount = 1
        End If


        ' The parent is passed to every mark assignment as a cDetailedObject.
        myDetObject = Parent
        StoryCount = mySDObj.Columns.Count()

        For i = 1 To StoryCount
            BarCount = mySDObj.Columns.Items(i).EleBarExts.Count()
            For j = 1 To BarCount
                Call mySDObj.Columns.Items(i).EleBarExts.Items(j).AssignBarMark(myDetObject, similarCount)
            Next j
        Next i

        For i = 1 To StoryCount
            BarCount = mySDObj.Columns.Items(i).TieBarExts.Count()
            For j = 1 To BarCount
                Call mySDObj.Columns.Items(i).TieBarExts.Items(j).AssignBarMark(myDetObject, similarCount)
            Next j
        Next i

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Returns the bars of the global mesh, not the local mesh that Generate3DView fills.
    ''' </summary>
    Public Overrides Function GetRebarCage() As sRebarPlines3D
        Return Me.myMeshGlobal.Rebars
    End Function
    ''' <summary>
    ''' Refills the local mesh with the stack's bars. For a master, one copy is added for each
    ''' similar center line from the second entry onward. Transform is called only once all copies
    ''' are in the local mesh.
    ''' </summary>
    Private Function Generate3DView() As FunctionResponse
        myMeshLocal.Initialize()
        Dim i As Integer
        Dim ZPos As Double


        '-- Print the first column in the list
        ZPos = mySDObj.CLine.Pt1.Z
        Call AddColumnTo3DView(mySDObj.CLine, ZPos, 0)

        '-- Now See if we should print other similar columns 
        If (Me.IsMaster = True) Then
            For i = 2 To mySDObj.SimilarCLines.Count
                ZPos = mySDObj.SimilarCLines(i).Pt1.Z
                Call AddColumnTo3DView(mySDObj.SimilarCLines(i), ZPos, 0)
            Next i
        End If

        Call Transform()

    End Function
    ''' <summary>
    ''' Regenerates the full bar polyline set on every call. It rotates the set 90° about Y,
    ''' translates it to the center line's start X, Y and to inZOffset, then scales it by 1/10. The
    ''' scaling happens after the translation, so the placement offset is scaled as well. inXSAng is
    ''' not used.
    ''' </summary>
    Private Function AddColumnTo3DView(ByVal inCL As sLine3D, ByVal inZOffset As Double, _
                                                ByVal inXSAng As Double) As FunctionResponse
        Dim MyXV As Single
        Dim MyYV As Single
        Dim ZV As Single

        ' A fresh set is built on each call, so the transforms below never accumulate on polylines
        ' added earlier.
        Dim myMeshWs As sGMPlines = GetPlinesFromAllRebars()


        Dim myTmatrix As sMatrix
        Dim ScaleV As Double

        MyXV = CSng(inCL.Pt1.X)
        MyYV = CSng(inCL.Pt1.Y)

        ZV = CSng(inZOffset)
        ScaleV = 1 / 10

        '*****Apply Local Transformation
        'Rotate Objects by 90 degree to transform Local Axes into Global Axes
        myTmatrix = sMatrix.Identity()
        myTmatrix.RotateY(System.Math.PI / 2)
        Call myMeshWs.TransformByMatrix(myTmatrix)

        'Translate the object to XYZ
        myTmatrix = sMatrix.Identity()
        myTmatrix.Translate(MyXV, MyYV, ZV)
        Call myMeshWs.TransformByMatrix(myTmatrix)

        'Scale the object to fit within the view box
        Call myMeshWs.Scale(ScaleV, ScaleV, ScaleV)
        'Add it to the total mesh for the view
        Call myMeshLocal.AddPLines(myMeshWs.Plines)
    End Function
    Private Function GetPlinesFromAllRebars() As sGMPlines
        Dim i As Integer
        Dim StoryCount As Integer
        Dim k As Integer
        Dim BarGroupIDAt As Integer
        Dim RebarTotalL As Integer = 100
        Dim TotalRebars As Integer
        Dim cage As sGMPlines
        Dim ZOffset As Double
        Dim myEleBarExt As sRebarExtentSingle
        Dim SimpleRebar As sGMPline
        Dim iStirrup As Integer
        Dim myTieBarExt As sRebarExtentStirrup
        Dim SpacingR As Double
        Dim NoOfBar As Integer
        Dim fromStation As Double
        Dim toStation As Double
        Dim StirrupGroup As sGMPlines
        Dim Mtr As sMatrix
        Dim CombinedRotZ As Double
        '** Rotation of 90deg around z
        Dim RotationCosineZ90 As Double
        Dim RotationSineZ90 As Double
        Dim XShift As Double


        '** Initialize Rebar Cage
        RebarTotalL = 100
        TotalRebars = 0
        cage = New sGMPlines(RebarTotalL)


        StoryCount = mySDObj.Columns.Count()
        '-- Assume constant level in story
        For i = 1 To StoryCount
            ' Vertical bars are built along local X. Each bar is shifted along X by its story's
            ' start Z and placed in Y and Z from its own origin.
            BarGroupIDAt = mySDObj.Columns.Items(i).EleBarExts.Count
            ZOffset = mySDObj.Columns.Items(i).CLine.Pt1.Z
            For k = 1 To BarGroupIDAt
                myEleBarExt = CType(mySDObj.Columns.Items(i).EleBarExts(k), sRebarExtentSingle)

                SimpleRebar = myEleBarExt.Rebar.Pline.Duplicate
                SimpleRebar.DispTag = RCDetViewItems.RebarBeamBot.ToString
                SimpleRebar.Move(ZOffset, myEleBarExt.Origin.Point.Y, myEleBarExt.Origin.Point.Z)

                TotalRebars = TotalRebars + 1
                ' The array grows in blocks of 100. Slots are filled from index 1, so index 0
                ' stays unused. Example: the 101st bar raises the bound to 200, and the final
                ' ReDim trims it to the real count.
                If (TotalRebars > RebarTotalL) Then
                    RebarTotalL = RebarTotalL + 100
                    ReDim Preserve cage.Plines(RebarTotalL)
                End If
                cage.Plines(TotalRebars) = SimpleRebar

            Next k
        Next i
        ReDim Preserve cage.Plines(TotalRebars)
        '------------------------------------------------------------------
        TotalRebars = 0
        RebarTotalL = 100
        StirrupGroup = New sGMPlines(RebarTotalL)
        Mtr = New sMatrix
        Mtr.RotateY(System.Math.PI / 2)
        For i = 1 To StoryCount
            BarGroupIDAt = mySDObj.Columns.Items(i).TieBarExts.Count
            XShift = mySDObj.Columns.Items(i).CLine.Pt1.Z
            For k = 1 To BarGroupIDAt
                myTieBarExt = CType(mySDObj.Columns.Items(i).TieBarExts(k), sRebarExtentStirrup)
                fromStation = myTieBarExt.CLine.Pt1.X
                toStation = myTieBarExt.CLine.Pt2.X
                SpacingR = myTieBarExt.Spacing
                If (SpacingR > 0) Then
                    ' The tie count is the zone length divided by the spacing, rounded by CInt,
                    ' which rounds halves to even. The spacing is then recomputed so that the
                    ' first and last ties sit at the zone ends. Example: zone 0..120 at spacing 6
                    ' gives 20 ties at 120/19 ≈ 6.32. A zero spacing places two ties, one at each
                    ' end, and a count of 0 places none.
                    NoOfBar = CInt((toStation - fromStation) / SpacingR)
                Else
                    NoOfBar = 2
                End If
                If (NoOfBar > 1) Then
                    SpacingR = (toStation - fromStation) / (NoOfBar - 1)
                End If

                '*****Apply Local Transformation
                'Rotate Objects by 90 degree to transform Local Axes into Global Axes

                '------------------------------------------------------------------
                For iStirrup = 1 To NoOfBar
                    SimpleRebar = myTieBarExt.Rebar.Pline.Duplicate
                    SimpleRebar.DispTag = RCDetViewItems.RebarBeamBot.ToString
                    ' Each tie is turned about Z by its origin's rotation, given in degrees. It is
                    ' then moved to its origin, rotated 90° about Y with Mtr, and finally shifted
                    ' along X to the story start plus its station.
                    RotationCosineZ90 = Math.Cos(cApp.DegToRadDouble(myTieBarExt.Origin.Rot.Z))
                    RotationSineZ90 = Math.Sin(cApp.DegToRadDouble(myTieBarExt.Origin.Rot.Z))
                    SimpleRebar.RotateAboutZ(RotationCosineZ90, RotationSineZ90)

                    SimpleRebar.Move(myTieBarExt.Origin.Point.X, myTieBarExt.Origin.Point.Y, _
                                     myTieBarExt.Origin.Point.Z)
                    SimpleRebar.TransformByMatrix(Mtr)

                    CombinedRotZ = XShift + fromStation + (iStirrup - 1) * SpacingR
                    SimpleRebar.Move(CombinedRotZ, 0, 0)

                    TotalRebars = TotalRebars + 1
                    If (TotalRebars > RebarTotalL) Then
                        RebarTotalL = RebarTotalL + 100
                        ReDim Preserve StirrupGroup.Plines(RebarTotalL)

                    End If
                    StirrupGroup.Plines(TotalRebars) = SimpleRebar
                Next iStirrup
            Next
        Next i

        ReDim Preserve StirrupGroup.Plines(TotalRebars)

        ' Ties are appended after the vertical bars into the same cage.
        Call cage.AddPlines(StirrupGroup.Plines)

        GetPlinesFromAllRebars = cage
    End Function
#End Region
    ''' <summary>
    ''' Renders the global mesh, the same one GetRebarCage reads.
    ''' </summary>
    Public Overrides Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        Call myMeshGlobal.RenderOnOGL(inViewer)
    End Function

End Class
