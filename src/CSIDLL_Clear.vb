' Holds the detailing preferences for each member type, from concrete slabs, beams, walls, mats,
' footings and columns to steel beams and columns, plus helpers for bar area per length, callout
' offsets and flags, and default drawing scales with section naming. Each preference structure's
' UpdateFromPrefs fetches its preference set from cAppDet.PrefSets.Memb, reads its own fields,
' then hands the same set to its nested DefScales, BarSelect and BarCall. Where
' ConvertToModelUnits exists it runs after that read, and InitialzeForStandards seeds the values
' the preference files lack. UpdatePrefsAfterEdit writes the end codes back as enum names, the
' same form UpdateFromPrefs parses. Option Compare Text makes the string tests and Select Case on
' strings here case-insensitive, and Option Strict Off lets preference values convert implicitly
' to Boolean, Double and Integer.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.DirectX

''' <summary>
''' Typical bar layout for each face and direction: sizes are keys into cApp.RebarSet, spacings are
''' numbers. The four Get functions turn these into bar area per unit length.
''' </summary>
Public Structure sDOTypicalBarRule
    Dim TopXSize As String
    Dim TopYSize As String
    Dim TopXSpacing As Double
    Dim TopYSpacing As Double
    Dim BotXSize As String
    Dim BotYSize As String
    Dim BotXSpacing As Double
    Dim BotYSpacing As Double
    'strip members
    Dim ColStripTopSize As String
    Dim MidStripTopSize As String
    Dim ColStripBotSize As String
    Dim MidStripBotSize As String
    Dim EnforceMinAst As Boolean
    ''' <summary>
    ''' Area per length is the bar area divided by the spacing. With a bar area of 200 and a spacing
    ''' of 0.2 the result is 1000. When the spacing is zero or negative, the return variable is
    ''' never assigned, so the result is 0 and no division by zero happens. The other three
    ''' functions work the same way for their own face and direction.
    ''' </summary>
    Function GetTopXAstPerL() As Double
        If TopXSpacing > 0.0# Then
            GetTopXAstPerL = cApp.RebarSet(TopXSize) / TopXSpacing
        End If
    End Function
    Function GetTopYAstPerL() As Double
        If TopYSpacing > 0.0# Then
            GetTopYAstPerL = cApp.RebarSet(TopYSize) / TopYSpacing
        End If
    End Function
    Function GetBotXAstPerL() As Double
        If BotXSpacing > 0.0# Then
            GetBotXAstPerL = cApp.RebarSet(BotXSize) / BotXSpacing
        End If
    End Function
    Function GetBotYAstPerL() As Double
        If BotYSpacing > 0.0# Then
            GetBotYAstPerL = cApp.RebarSet(BotYSize) / BotYSpacing
        End If
    End Function
End Structure
''' <summary>
''' Offsets used to place bar callouts. Each constructor sets only its own subset, so the other
''' fields keep the structure default of 0. The two-argument form leaves CallX, BarY and BarDy at 0,
''' and the three-argument form leaves Dx and Dy at 0.
''' </summary>
Public Structure sDOBarCallOffsets
    Dim CallX As Double
    Dim BarY As Double
    Dim BarDy As Double
    Dim Dy As Double
    Dim Dx As Double
    Public Sub New(ByVal inDx As Double, ByVal inDy As Double)
        Me.Dx = inDx
        Me.Dy = inDy
    End Sub
    Public Sub New(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inBarDy As Double)
        Me.CallX = inCallX
        Me.BarY = inBarY
        Me.BarDy = inBarDy
    End Sub
    Public Sub New(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inBarDy As Double, ByVal inDx As Double, ByVal inDy As Double)
        Me.CallX = inCallX
        Me.BarY = inBarY
        Me.BarDy = inBarDy
        Me.Dx = inDx
        Me.Dy = inDy
    End Sub
End Structure
''' <summary>
''' Flags that pick which parts of a rebar callout are drawn. A variable declared without New has
''' every flag False.
''' </summary>
Public Structure sDOBarCallRule
    Dim ShowNumber As Boolean
    Dim ShowSpacing As Boolean
    Dim ShowBarMark As Boolean
    Dim ShowDesig As Boolean
    Dim ShowPlacement As Boolean
    Dim ShowTBMark As Boolean
    Dim ShowExtents As Boolean
    Dim ShowBars As Boolean
    Dim ShowAllBars As Boolean
    Dim MakeBarTable As Boolean
    ''' <summary>
    ''' The argument is never read and serves only to give the structure a constructor. ShowNumber,
    ''' ShowSpacing and ShowTBMark start off, the mark, designation, extents, bars and placement
    ''' start on, and ShowAllBars is left False.
    ''' </summary>
    Public Sub New(ByVal inDef As Integer)
        ShowNumber = False
        ShowSpacing = False
        ShowBarMark = True
        ShowDesig = True
        ShowTBMark = False

        ShowExtents = True
        ShowBars = True
        MakeBarTable = False
        ShowPlacement = True
    End Sub
    ''' <summary>
    ''' Each flag is read through GetPrefValue with its key and its current value. MakeBarTable is
    ''' not touched here, so it keeps whatever it had. The function has no Return, so callers get
    ''' the zero value of FunctionResponse.
    ''' </summary>
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        Me.ShowNumber = inPref.GetPrefValue("IncludeBarNo", Me.ShowNumber)
        Me.ShowSpacing = inPref.GetPrefValue("IncludeBarSp", Me.ShowSpacing)
        Me.ShowBarMark = inPref.GetPrefValue("IncludeBarMark", Me.ShowBarMark)
        Me.ShowDesig = inPref.GetPrefValue("IncludeBarDesignation", Me.ShowDesig)
        Me.ShowTBMark = inPref.GetPrefValue("IncludeBarIndication", Me.ShowTBMark)
        Me.ShowExtents = inPref.GetPrefValue("ShowBarExtents", Me.ShowExtents)

        Me.ShowBars = inPref.GetPrefValue("IncludeIndicativeBars", Me.ShowBars)
        Me.ShowAllBars = inPref.GetPrefValue("ShowEveryStirrup", Me.ShowAllBars)
        Me.ShowPlacement = inPref.GetPrefValue("IncludeShapePlace", Me.ShowPlacement)

    End Function
End Structure


''' <summary>
''' Default drawing scales for one member type: elevation (ScaleX), cross-section (ScaleXsX) and
''' framing. It also holds how sections are numbered and captioned.
''' </summary>
Public Structure sDODefObjScale
    'scales
    Dim ScaleX As Double 'scale
    Dim ScaleXsX As Double 'scale to scale
    Dim ScaleFraming As Double
    'xsections
    Dim NoOfXS As Integer
    Dim SectFormat As String
    Dim SectPrefix As String
    Dim MembIDPrefix As String 'object specific format
    ''' <summary>
    ''' The section format starts as "A,B,C" with the prefix "Section-". UpdateFromPrefs later
    ''' replaces that prefix with "Sect:".
    ''' </summary>
    Public Sub New(ByVal inSx As Double, ByVal inXSSx As Double, ByVal inSFraming As Double, ByVal inNSect As Integer)
        ScaleX = inSx
        ScaleXsX = inXSSx
        ScaleFraming = inSFraming
        NoOfXS = inNSect
        SectFormat = "A,B,C"
        SectPrefix = "Section-"
        MembIDPrefix = "B"
    End Sub
    'scales
    Public Sub ModifyUsingFactor(ByRef inFact As Single)
        ScaleX = ScaleX * inFact
        ScaleXsX = ScaleXsX * inFact
        ScaleFraming = ScaleFraming * inFact
    End Sub
    ''' <summary>
    ''' Scales each value by the factor, then snaps the product to the nearest scale known to
    ''' cAppDet.DrgScales. The stored scales therefore stay on standard values, unlike
    ''' ModifyUsingFactor.
    ''' </summary>
    Public Sub FindMatchUsingFactor(ByRef inFact As Single)
        ScaleX = cAppDet.DrgScales.FindClosestScaleFact(ScaleX * inFact)
        ScaleXsX = cAppDet.DrgScales.FindClosestScaleFact(ScaleXsX * inFact)
        ScaleFraming = cAppDet.DrgScales.FindClosestScaleFact(ScaleFraming * inFact)
    End Sub

    ''' <summary>
    ''' The section scale for a cut inLength long: ScaleXsX or, for a cut longer than the sheet's
    ''' drawing area is wide at that scale, the next standard scale that fits it.
    ''' </summary>
    Public Function GetSectionScale(ByVal inLength As Double) As Double
        ' A temporary drawing is built from the main drawing setup only to read the net drawing
        ' width. Example: with ScaleXsX 20, a net width of 0.8 and a length of 20, 20/20 = 1
        ' exceeds 0.8, so the scale becomes the closest higher standard scale to 20/0.8 = 25.
        Dim aNetW As Double = New cDrawing("Temp", cAppDet.PrefMain.Drg.Setup).GetNetArea.Width
        GetSectionScale = ScaleXsX
        If inLength / ScaleXsX > aNetW Then GetSectionScale = cAppDet.DrgScales.FindClosestHigherScaleFact(inLength / aNetW)
    End Function

    ''' <summary>
    ''' The locals MembIDPrefix and NoOfXS share their names with fields, so the assignments below
    ''' must use Me. to reach the fields. Empty strings and non-positive counts leave the current
    ''' field values in place.
    ''' </summary>
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        'Preferences are used to update data required for views
        'use base prefrences first these might be used by individal objects to update their values
        Dim elv As String
        Dim sect As String
        Dim sectNoFormat As String
        Dim MembIDPrefix As String
        Dim NoOfXS As Integer
        Dim NoOfEachMemb As Integer

        elv = inPref.Item("Elevation")
        sect = inPref.Item("Section")
        sectNoFormat = inPref.Item("SectionNoFormat")
        ' Under Option Strict Off the preference value converts implicitly to Integer. A value
        ' that cannot convert throws an InvalidCastException.
        NoOfXS = inPref.Item("SectEachDirection")

        MembIDPrefix = inPref.Item("MemberIDPrefix")
        NoOfEachMemb = inPref.Item("SectEachSpan")

        If elv <> "" Then
            ' The current ScaleX goes in as the second argument to GetFactor.
            Me.ScaleX = cAppDet.DrgScales.GetFactor(elv, Me.ScaleX) 'handles scale1
        End If
        If sect <> "" Then
            Me.ScaleXsX = cAppDet.DrgScales.GetFactor(sect, Me.ScaleXsX) 'handles scale 1
        End If

        If sectNoFormat <> "" Then
            Me.SectFormat = sectNoFormat
        End If

        If MembIDPrefix <> "" Then
            Me.MembIDPrefix = MembIDPrefix
        End If

        If NoOfXS > 0 Then
            Me.NoOfXS = NoOfXS
        End If
        If NoOfEachMemb > 0 Then
            'member number in drawing differs per object type
        End If
        ' Every read sets the prefix to "Sect:", replacing the constructor's "Section-".
        ' GetSectionCaption then strips this same prefix when it parses old captions.
        Me.SectPrefix = "Sect:"

        ' Framing scale is always recomputed as twice the elevation scale, so the framing value
        ' given to the constructor is lost once preferences are read. An elevation scale of 100
        ' gives a framing scale of 200.
        ScaleFraming = 2 * ScaleX
        'prefs do not have framing scales
    End Function


    ''' <summary>
    ''' Because of Option Compare Text the format match ignores case, so "a,b,c" also selects the
    ''' letter form. Any unknown format falls back to plain decimal numbers.
    ''' </summary>
    Public Function GetSectionName(ByVal inID As Integer) As String
        'returns a letter corrsponding to a section number
        Dim tstr As String
        tstr = ""
        Select Case SectFormat
            Case "1,2,3"
                tstr = inID.ToString
            Case "A,B,C"
                tstr = cApp.IntegerToAlpabet(inID)
            Case Else
                tstr = inID.ToString
        End Select
        GetSectionName = tstr
    End Function
    Public Function GetSectionCaption(ByVal inID As Integer) As String
        'returns a the caption for a section number
        GetSectionCaption = SectPrefix & GetSectionName(inID)
    End Function
    ''' <summary>
    ''' Builds a caption numbered above every section already in inOldList, using at least inID. n
    ''' starts at 1 and ends as Max(inID, highest found + 1), so even an empty or Nothing list gives
    ''' a number of at least 2.
    ''' </summary>
    Public Function GetSectionCaption(ByVal inID As Integer, ByVal inOldList As String()) As String
        'creates a new caption with highest existing number+1
        Dim tstr As String
        Dim n As Integer
        n = 1
        GetSectionCaption = ""
        If Not (inOldList Is Nothing) Then
            Dim UB1 As Integer
            UB1 = inOldList.GetUpperBound(0)
            For i As Integer = 0 To UB1
                tstr = inOldList(i)
                Dim L As Integer
                If tstr <> "" Then
                    L = tstr.Length
                    Dim J As Integer
                    ' IndexOf and Replace are .NET string methods and match case exactly, unlike
                    ' the Select Case below, which Option Compare Text makes case-insensitive.
                    J = tstr.IndexOf(SectPrefix)
                    If J >= 0 Then
                        ' Keeps the text from the prefix to the end, dropping anything before it.
                        ' An entry that lacks the prefix is parsed whole.
                        tstr = tstr.Substring(J, L - J)
                    End If
                    tstr = tstr.Replace(SectPrefix, "") 'remove prefix
                    If tstr <> "" Then
                        'get ID assumse section format
                        Dim tSN As Integer
                        Select Case SectFormat
                            Case "1,2,3"
                                ' CInt throws on text that is not numeric, for example a letter
                                ' caption read while the format is "1,2,3".
                                tSN = CInt(tstr)
                            Case "A,B,C"
                                ' Only the first character counts, and 64 is subtracted from its
                                ' character code, so "A" gives 1 and "C" gives 3. Lower-case
                                ' letters give values above 26, which still feed the maximum.
                                ' Example: {"Sect:A","Sect:C"} with inID 1 gives n = 3, then
                                ' Max(1, 4) = 4.
                                tSN = Asc(tstr) - 64
                            Case Else
                                tSN = CInt(tstr)
                        End Select
                        If tSN > 0 Then 'use it
                            n = Max(tSN, n)
                        End If
                    End If
                End If
            Next
        End If
        n = Max(inID, n + 1)
        GetSectionCaption = SectPrefix & GetSectionName(n)
    End Function
End Structure
''' <summary>
''' One sDODefObjScale for each member type, indexed by DetModelTypes values. All loops run from
''' index 1 to the upper bound, so slot 0 is never visited.
''' </summary>
Public Structure sDODefObjScales
    Public Items() As sDODefObjScale
    ''' <summary>
    ''' The new array has the same upper bound, and elements 1 to n are copied into it. Slot 0 of
    ''' the copy keeps the structure default rather than the source's slot 0.
    ''' </summary>
    Public Function Duplicate() As sDODefObjScales
        Dim n As Integer
        Dim list() As sDODefObjScale
        n = Count()
        ReDim list(n)
        For i As Integer = 1 To n
            list(i) = Items(i)
        Next
        Duplicate.Items = list
    End Function
    ''' <summary>
    ''' Returns the upper bound, not the length: for Items(0 To 10) it returns 10. It throws if
    ''' Items has not been allocated.
    ''' </summary>
    Public Function Count() As Integer
        Count = Items.GetUpperBound(0)
    End Function
    Public Default Property Item(ByVal Index As DetModelTypes) As sDODefObjScale
        Get
            Item = Items(Index)
        End Get
        Set(ByVal Value As sDODefObjScale)
            Items(Index) = Value
        End Set
    End Property
    Public Sub ModifyUsingFactor(ByRef inFact As Single)
        'modifies all values in the array to a new value
        Dim n As Integer
        n = Count()
        For i As Integer = 1 To n
            ' Calling a method on an array element changes the stored element in place. The same
            ' call made through the Item property would only change a returned copy.
            Items(i).ModifyUsingFactor(inFact)
        Next
    End Sub
    Public Sub FindMatchUsingFactor(ByRef inFact As Single)
        'modifies all values in the array somer existing scale
        'interprets as+/-
        Dim n As Integer
        n = Count()
        For i As Integer = 1 To n
            Items(i).FindMatchUsingFactor(inFact)
        Next
    End Sub
    ''' <summary>
    ''' Each member type reads from its main preference set. Openings share the wall set, and piers
    ''' share the column set.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        With cAppDet.PrefSets.Memb
            Items(DetModelTypes.Slabs).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab))
            Items(DetModelTypes.BeamsRC).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam))
            Items(DetModelTypes.Mats).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainMat))
            Items(DetModelTypes.Footings).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainFooting))
            Items(DetModelTypes.ColumnsRC).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainColumn))
            Items(DetModelTypes.WallGroup).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainWall))
            Items(DetModelTypes.Opening).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainWall))
            Items(DetModelTypes.Pier).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainColumn))
            Items(DetModelTypes.BeamsHRS).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSBeam))
            Items(DetModelTypes.ColumnsHRS).UpdateFromPrefs(.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSColumn))
        End With
    End Function

End Structure


''' <summary>
''' Slab detailing settings, with curtailment rules for column and middle strips and their WDP
''' variants.
''' </summary>
Public Structure sDOPrefSlab
    Dim UseRules As Boolean
    Dim UseAst As Boolean
    Dim DetailAllBars As Boolean
    Dim DetailAboveTypical As Boolean 'extrabars
    Dim RebarEndCode As RebarEndCodes
    Dim RebarCurtailCode As RebarEndCodes
    Dim RebarLapCode As RebarEndCodes
    Dim RebarCutCode As RebarEndCodes
    Dim ShowTwoLayersInXS As Boolean
    Dim ShowXSBarsInSection As Boolean
    Dim DefScales As sDODefObjScale
    Dim BarSelect As sDOBarSelectRuleSlab
    Dim BarCurtail As sDOBarCurtailRulesSlabStrip
    Dim BarCall As sDOBarCallRule
    Dim TopCallOffsets As sDOBarCallOffsets
    Dim BotCallOffsets As sDOBarCallOffsets

    ''' <summary>
    ''' Reads the slab preference set: rule flags, the end codes (stored as enum names, as
    ''' UpdatePrefsAfterEdit writes them), scales, bar selection and callout options. Run
    ''' ConvertToModelUnits after this.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        ' The current value of each end code is passed along with the stored text, so a code
        ' missing from the file can fall back to what is already set.
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
        UseRules = Pref.ValueB("CurtUsingRules")
        UseAst = Pref.ValueB("CurtUsingArea")
        DetailAllBars = Pref.ValueB("DetailAllBars")
        DetailAboveTypical = Pref.ValueB("DetailAboveTypical")
        ' The text is the enum name written by UpdatePrefsAfterEdit, so renaming a RebarEndCodes
        ' member would break the round trip.
        RebarEndCode = GetRebarEndCodeFromText(Pref.ValueS("RebarEndCode"), RebarEndCode)
        RebarCurtailCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCurtailCode"), RebarCurtailCode)
        RebarLapCode = GetRebarEndCodeFromText(Pref.ValueS("RebarLapCode"), RebarLapCode)
        RebarCutCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCutCode"), RebarCutCode)
        ShowTwoLayersInXS = Pref.ValueB("ShowTwoLayersInXS")
        ShowXSBarsInSection = Pref.ValueB("ShowXSBarsInSection")

        ' The nested parts are filled from the same preference set, in the order scales, bar
        ' selection, callouts.
        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Defaults that the preference files do not hold: end codes, curtailment rules per strip
    ''' (fractions of the span and percentages of the bars), callout offsets and scales.
    ''' </summary>
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
        RebarEndCode = RebarEndCodes.Bend90
        RebarCurtailCode = RebarEndCodes.Cut
        RebarLapCode = RebarEndCodes.Joggle
        RebarCutCode = RebarEndCodes.Cut
        TopCallOffsets = New sDOBarCallOffsets(0.3, 0.5, 0.1)
        BotCallOffsets = New sDOBarCallOffsets(0.7, 0.5, 0.1)
        ' Gives an elevation scale of 100, a section scale of 20, a framing scale of 200 and one
        ' section per direction. A later UpdateFromPrefs recomputes framing as 2 × ScaleX.
        DefScales = New sDODefObjScale(100, 20, 200, 1)
        Dim tTop, tTopWDP, tBot As sDOBarCurtailRule
        ' BS_8666_05 and Indian share one set of top, top WDP and bottom rules. Every other
        ' standard, including ACI, gets the Case Else values.
        Select Case inStandards
            Case DetStandards.BS_8666_05, DetStandards.Indian
                tTop = New sDOBarCurtailRule(0.3, 0.15, 50, 50, 12)
                tTopWDP = New sDOBarCurtailRule(0.3, 0.2, 50, 50, 12)
                tBot = New sDOBarCurtailRule(0.0, 0.2, 40, 60, 12)
            Case Else
                tTop = New sDOBarCurtailRule(0.3, 0.2, 50, 50, 12)
                tTopWDP = New sDOBarCurtailRule(0.33, 0.2, 50, 50, 12)
                tBot = New sDOBarCurtailRule(0.0, 0.125, 50, 50, 12)
        End Select
        ' The middle-strip top rule is the same for every standard.
        Dim tMidTop As New sDOBarCurtailRule(0.22, 0.22, 100, 0, 12)
        BarCurtail.ColTop = New sDOBarCurtailRulesSpan(tTop, tTop, tTop, tTop, True)
        BarCurtail.ColBot = New sDOBarCurtailRulesSpan(tBot, tBot, tBot, tBot, True)
        BarCurtail.MidTop = New sDOBarCurtailRulesSpan(tMidTop, tMidTop, tMidTop, tMidTop, True)
        BarCurtail.MidBot = New sDOBarCurtailRulesSpan(tBot, tBot, tBot, tBot, True)
        BarCurtail.ColTopWDP = New sDOBarCurtailRulesSpan(tTopWDP, tTopWDP, tTopWDP, tTopWDP, True)
        ' Only the column-strip top rule has a separate WDP value. The other three WDP entries
        ' reuse the rules for their strip and face.
        BarCurtail.ColBotWDP = BarCurtail.ColBot
        BarCurtail.MidTopWDP = BarCurtail.MidTop
        BarCurtail.MidBotWDP = BarCurtail.MidBot
    End Sub
    Public Sub UpdatePrefsAfterEdit()
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
        ' End codes are stored by enum name, the same text that UpdateFromPrefs parses back.
        Pref.Item("RebarEndCode") = RebarEndCode.ToString
        Pref.Item("RebarCurtailCode") = RebarCurtailCode.ToString
        Pref.Item("RebarLapCode") = RebarLapCode.ToString
        Pref.Item("RebarCutCode") = RebarCutCode.ToString


        ' Boolean.ToString writes "True" or "False". ShowXSBarsInSection and the other flags are
        ' not written back.
        Pref.Item("ShowTwoLayersInXS") = ShowTwoLayersInXS.ToString
    End Sub
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
    End Sub
    ''' <summary>
    ''' Overrides the callout flags while editing, to show spacing, extents and designation but
    ''' neither number nor marks. ReSetRebarCallOpts restores them from the slab preferences
    ''' afterwards. ShowBars, ShowPlacement and ShowAllBars are left as they are.
    ''' </summary>
    Public Sub SetRebarCallOptsForEditing()
        BarCall.ShowNumber = False
        BarCall.ShowSpacing = True
        BarCall.ShowExtents = True
        BarCall.ShowDesig = True
        BarCall.ShowBarMark = False
        BarCall.ShowTBMark = False
    End Sub
    Public Sub ReSetRebarCallOpts()
        Dim tPref As cDetPreferance
        tPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
        BarCall.UpdateFromPrefs(tPref)
    End Sub

End Structure
''' <summary>
''' Beam detailing settings: the same kinds of values as for slabs, plus a stirrup shape.
''' Curtailment is split only into top and bottom bars.
''' </summary>
Public Structure sDOPrefBeam
    Dim UseRules As Boolean 'always
    Dim CheckCurt As Boolean
    Dim DetailAllBars As Boolean
    Dim DetailAboveTypical As Boolean
    Dim PlanDispSeqID As Boolean
    Dim RebarEndCode As RebarEndCodes
    Dim RebarCurtailCode As RebarEndCodes
    Dim RebarLapCode As RebarEndCodes
    Dim RebarCutCode As RebarEndCodes
    Dim RebarStirrupCode As RebarStirrupShapes 'not required
    Dim DefScales As sDODefObjScale
    Dim BarSelect As sDOBarSelectRuleBeam
    Dim BarCurtail As sDOBarCurtailRulesBeam
    Dim BarCall As sDOBarCallRule
    Dim TopCallOffsets As sDOBarCallOffsets
    Dim BotCallOffsets As sDOBarCallOffsets

    ''' <summary>
    ''' Reads the beam preference set as the slab version does, plus the stirrup code. Run
    ''' ConvertToModelUnits after this.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam)
        ' These keys are the enum member names of DetPrefOptsMainBeam, so renaming a member
        ' changes the key that is looked up.
        UseRules = Pref.ValueB(DetPrefOptsMainBeam.CurtUsingRules.ToString)
        CheckCurt = Pref.ValueB(DetPrefOptsMainBeam.CheckCurt.ToString)
        DetailAllBars = Pref.ValueB(DetPrefOptsMainBeam.DetailAllBars.ToString)
        DetailAboveTypical = Pref.ValueB(DetPrefOptsMainBeam.DetailAboveTypical.ToString)
        PlanDispSeqID = Pref.ValueB(DetPrefOptsMainBeam.SeqID.ToString)
        ' The end and stirrup code keys are literal strings that match those written in
        ' UpdatePrefsAfterEdit.
        RebarEndCode = GetRebarEndCodeFromText(Pref.ValueS("RebarEndCode"), RebarEndCode)
        RebarCurtailCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCurtailCode"), RebarCurtailCode)
        RebarLapCode = GetRebarEndCodeFromText(Pref.ValueS("RebarLapCode"), RebarLapCode)
        RebarCutCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCutCode"), RebarCutCode)
        RebarStirrupCode = GetRebarStirrupCodeFromText(Pref.ValueS("RebarStirrupCode"), RebarStirrupCode)

        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Defaults that the preference files do not hold: end codes, curtailment rules (fractions of
    ''' the span and percentages of the bars; the top exterior ends hook), callout offsets and
    ''' scales.
    ''' </summary>
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
        RebarEndCode = RebarEndCodes.Bend90
        RebarCurtailCode = RebarEndCodes.Cut
        RebarLapCode = RebarEndCodes.Joggle
        RebarCutCode = RebarEndCodes.Cut
        RebarStirrupCode = RebarStirrupShapes.Rectangle135
        ' BS_8666_05 uses 90° stirrup hooks, and every other standard keeps Rectangle135.
        If inStandards = DetStandards.BS_8666_05 Then RebarStirrupCode = RebarStirrupShapes.Rectangle90
        TopCallOffsets = New sDOBarCallOffsets(0.3, 0.5, 0.1)
        BotCallOffsets = New sDOBarCallOffsets(0.7, 0.5, 0.1)
        ' Beams default to an elevation scale of 50, a section scale of 20 and a framing scale of
        ' 100.
        DefScales = New sDODefObjScale(50, 20, 100, 1)
        Dim tTopExt, tTopInt, tBotExt, tBotInt As sDOBarCurtailRule
        Select Case inStandards
            Case DetStandards.BS_8666_05, DetStandards.Indian
                ' The exterior rules add four end codes: top bars bend at the ends, bottom bars
                ' are cut, and both are curtailed at their other ends. Interior rules use the
                ' constructor's defaults.
                tTopExt = New sDOBarCurtailRule(0.25, 0.15, 20, 80, 12, RebarEndCodes.Bend90, RebarEndCodes.Bend90, RebarEndCodes.Curtail, RebarEndCodes.Curtail)
                tTopInt = New sDOBarCurtailRule(0.25, 0.15, 20, 80, 12)
                tBotExt = New sDOBarCurtailRule(0.0, 0.1, 30, 70, 12, RebarEndCodes.Cut, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Curtail)
                tBotInt = New sDOBarCurtailRule(0.0, 0.2, 30, 70, 12)
            Case Else
                tTopExt = New sDOBarCurtailRule(0.3, 0.2, 50, 50, 12, RebarEndCodes.Bend90, RebarEndCodes.Bend90, RebarEndCodes.Curtail, RebarEndCodes.Curtail)
                tTopInt = New sDOBarCurtailRule(0.3, 0.2, 50, 50, 12)
                tBotExt = New sDOBarCurtailRule(0.0, 0.125, 50, 50, 12, RebarEndCodes.Cut, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Curtail)
                tBotInt = New sDOBarCurtailRule(0.0, 0.125, 50, 50, 12)
        End Select
        ' The span constructor takes two exterior rules followed by two interior rules.
        BarCurtail.TopBars = New sDOBarCurtailRulesSpan(tTopExt, tTopExt, tTopInt, tTopInt, True)
        BarCurtail.BotBars = New sDOBarCurtailRulesSpan(tBotExt, tBotExt, tBotInt, tBotInt, True)
    End Sub
    Public Sub UpdatePrefsAfterEdit()
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam)
        Pref.Item("RebarEndCode") = RebarEndCode.ToString
        Pref.Item("RebarCurtailCode") = RebarCurtailCode.ToString
        Pref.Item("RebarLapCode") = RebarLapCode.ToString
        Pref.Item("RebarCutCode") = RebarCutCode.ToString
        ' The stirrup code is saved by enum name so that GetRebarStirrupCodeFromText can read it
        ' back.
        Pref.Item("RebarStirrupCode") = RebarStirrupCode.ToString
    End Sub
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
    End Sub
End Structure

''' <summary>
''' Wall detailing settings: splice position, kicker and minimum splice lengths, and which walls to
''' detail.
''' </summary>
Public Structure sDOPrefWall
    Dim SpliceAboveFloor As Boolean 'always
    Dim KickerLength As Double
    Dim SpliceAtMidheight As Boolean
    Dim MinSpliceL As Double 'optionally
    Dim DetAllWalls As Boolean
    Dim DetSimilarWalls As Boolean
    Dim ShowSeqID As Boolean 'optionally
    Dim DefScales As sDODefObjScale
    Dim BarCall As sDOBarCallRule
    Dim BarSelect As sDOBarSelectRuleWall
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
    End Sub
    ''' <summary>
    ''' Each Pref.Item value converts implicitly to the field's type under Option Strict Off. A
    ''' value that cannot convert throws. The function has no Return, so callers get the zero value
    ''' of FunctionResponse.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainWall)
        SpliceAboveFloor = Pref.Item(DetPrefOptsMainWall.SpliceAboveFloor.ToString)
        KickerLength = Pref.Item(DetPrefOptsMainWall.KickerLength.ToString)
        SpliceAtMidheight = Pref.Item(DetPrefOptsMainWall.SpliceAtMidheight.ToString)
        MinSpliceL = Pref.Item(DetPrefOptsMainWall.MinSpliceL.ToString)
        DetAllWalls = Pref.Item(DetPrefOptsMainWall.DetAllWalls.ToString)
        DetSimilarWalls = Pref.Item(DetPrefOptsMainWall.DetSimilarWalls.ToString)
        ShowSeqID = Pref.Item(DetPrefOptsMainWall.SeqID.ToString)

        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
    End Function
    ''' <summary>
    ''' Converts the two lengths read from preferences into model units. Each call converts the
    ''' current value again, so it belongs once after each UpdateFromPrefs.
    ''' </summary>
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
        KickerLength = cApp.WorkUnits.ConvertToModelUnits(KickerLength, DataTypes.Length)
        MinSpliceL = cApp.WorkUnits.ConvertToModelUnits(MinSpliceL, DataTypes.Length)
    End Sub
End Structure
''' <summary>
''' Mat foundation detailing settings, read and written much like the slab settings.
''' </summary>
Public Structure sDOPrefMat

    Dim DetailAllBars As Boolean
    Dim DetailAboveTypical As Boolean 'extrabars
    Dim UseRules As Boolean
    Dim CheckCurt As Boolean
    Dim RebarEndCode As RebarEndCodes
    Dim RebarCurtailCode As RebarEndCodes
    Dim RebarLapCode As RebarEndCodes
    Dim RebarCutCode As RebarEndCodes
    Dim ShowTwoLayersInXS As Boolean
    Dim DefScales As sDODefObjScale
    Dim BarCall As sDOBarCallRule
    Dim BarSelect As sDOBarSelectRuleMat
    Dim TopCallOffsets As sDOBarCallOffsets
    Dim BotCallOffsets As sDOBarCallOffsets

    ''' <summary>
    ''' The three listed standards set identical end codes. Any other standard leaves the codes
    ''' unchanged, and unlike the slab and beam versions this sets no offsets, scales or curtailment
    ''' rules.
    ''' </summary>
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
        With Me
            Select Case inStandards
                Case DetStandards.ACI_315_05
                    .RebarEndCode = RebarEndCodes.Bend90
                    .RebarCurtailCode = RebarEndCodes.Cut
                    .RebarLapCode = RebarEndCodes.Joggle
                    .RebarCutCode = RebarEndCodes.Cut
                Case DetStandards.BS_8666_05
                    .RebarEndCode = RebarEndCodes.Bend90
                    .RebarCurtailCode = RebarEndCodes.Cut
                    .RebarLapCode = RebarEndCodes.Joggle
                    .RebarCutCode = RebarEndCodes.Cut
                Case DetStandards.Indian
                    .RebarEndCode = RebarEndCodes.Bend90
                    .RebarCurtailCode = RebarEndCodes.Cut
                    .RebarLapCode = RebarEndCodes.Joggle
                    .RebarCutCode = RebarEndCodes.Cut
            End Select

        End With
    End Sub
    ''' <summary>
    ''' Reads the mat preference set as the slab version does. Run ConvertToModelUnits after this.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainMat)
        UseRules = Pref.ValueB("CurtUsingRules")
        CheckCurt = Pref.ValueB("CheckCurt")
        DetailAllBars = Pref.ValueB("DetailAllBars")
        DetailAboveTypical = Pref.ValueB("DetailAboveTypical")
        RebarEndCode = GetRebarEndCodeFromText(Pref.ValueS("RebarEndCode"), RebarEndCode)
        RebarCurtailCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCurtailCode"), RebarCurtailCode)
        RebarLapCode = GetRebarEndCodeFromText(Pref.ValueS("RebarLapCode"), RebarLapCode)
        RebarCutCode = GetRebarEndCodeFromText(Pref.ValueS("RebarCutCode"), RebarCutCode)
        ShowTwoLayersInXS = Pref.ValueB("ShowTwoLayersInXS")

        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
        Return FunctionResponse.OK
    End Function
    Public Sub UpdatePrefsAfterEdit()
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainMat)
        Pref.Item("RebarEndCode") = RebarEndCode.ToString
        Pref.Item("RebarCurtailCode") = RebarCurtailCode.ToString
        Pref.Item("RebarLapCode") = RebarLapCode.ToString
        Pref.Item("RebarCutCode") = RebarCutCode.ToString

        Pref.Item("ShowTwoLayersInXS") = ShowTwoLayersInXS.ToString
    End Sub
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
    End Sub
    ''' <summary>
    ''' For mats, editing shows bar number, spacing and extents but hides the designation, unlike
    ''' the slab editing options. Call ReSetRebarCallOpts to restore the preference values.
    ''' </summary>
    Public Sub SetRebarCallOptsForEditing()
        BarCall.ShowNumber = True
        BarCall.ShowSpacing = True
        BarCall.ShowExtents = True
        BarCall.ShowDesig = False
        BarCall.ShowBarMark = False
        BarCall.ShowTBMark = False
    End Sub
    ''' <summary>
    ''' Reloads the mat callout options from the mat preference set.
    ''' </summary>
    Public Sub ReSetRebarCallOpts()
        Dim tPref As cDetPreferance
        tPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainMat)
        BarCall.UpdateFromPrefs(tPref)
    End Sub
End Structure
''' <summary>
''' Footing detailing settings: detail flags, sequence ID display, scales, bar selection and
''' callouts.
''' </summary>
Public Structure sDOPrefFooting
    Dim DetailAllBars As Boolean
    Dim DetailAboveTypical As Boolean
    Dim ShowSeqID As Boolean
    Dim DefScales As sDODefObjScale
    Dim BarCall As sDOBarCallRule
    Dim BarSelect As sDOBarSelectRuleFooting
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
    End Sub
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainFooting)
        ' Keys come from DetPrefOptsMainFooting member names and convert implicitly to Boolean.
        DetailAllBars = Pref.Item(DetPrefOptsMainFooting.DetailAllBars.ToString)
        DetailAboveTypical = Pref.Item(DetPrefOptsMainFooting.DetailAboveTypical.ToString)
        ShowSeqID = Pref.Item(DetPrefOptsMainFooting.SeqID.ToString)

        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
    End Function
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
    End Sub
End Structure
''' <summary>
''' Column detailing settings, including hoop and tie lengths and spacings that need unit
''' conversion.
''' </summary>
Public Structure sDOPrefColumn
    Dim SpliceAboveFloor As Boolean
    Dim KickerLength As Double
    Dim SpliceAtMidheight As Boolean
    Dim MinSpliceL As Double 'optional
    Dim DetAllCols As Boolean
    Dim DetSimilarCols As Boolean
    Dim HoopLength As Double
    Dim HoopSp As Double
    Dim TieSP As Double
    Dim PlanDispSeqID As Boolean
    Dim DefScales As sDODefObjScale
    Dim BarCall As sDOBarCallRule
    Dim BarSelect As sDOBarSelectRuleColumn
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
    End Sub
    ''' <summary>
    ''' Reads from the column preference set, which sDODefObjScales.UpdateFromPrefs also uses for
    ''' piers.
    ''' </summary>
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainColumn)
        SpliceAboveFloor = Pref.Item(DetPrefOptsMainColumn.SpliceAboveFloor.ToString)
        KickerLength = Pref.Item(DetPrefOptsMainColumn.KickerLength.ToString)
        SpliceAtMidheight = Pref.Item(DetPrefOptsMainColumn.SpliceAtMidheight.ToString)
        MinSpliceL = Pref.Item(DetPrefOptsMainColumn.MinSpliceL.ToString)
        DetAllCols = Pref.Item(DetPrefOptsMainColumn.DetAllCols.ToString)
        DetSimilarCols = Pref.Item(DetPrefOptsMainColumn.DetSimilarCols.ToString)
        HoopLength = Pref.Item(DetPrefOptsMainColumn.HoopLength.ToString)
        HoopSp = Pref.Item(DetPrefOptsMainColumn.HoopSp.ToString)
        TieSP = Pref.Item(DetPrefOptsMainColumn.TieSP.ToString)
        PlanDispSeqID = Pref.Item(DetPrefOptsMainColumn.SeqID.ToString)

        DefScales.UpdateFromPrefs(Pref)
        BarSelect.UpdateFromPrefs(Pref)
        BarCall.UpdateFromPrefs(Pref)
    End Function
    ''' <summary>
    ''' Converts all five length fields into model units. Like the wall version, each call converts
    ''' again, so it should follow each read exactly once.
    ''' </summary>
    Public Sub ConvertToModelUnits()
        BarSelect.ConvertToModelUnits()
        KickerLength = cApp.WorkUnits.ConvertToModelUnits(KickerLength, DataTypes.Length)
        MinSpliceL = cApp.WorkUnits.ConvertToModelUnits(MinSpliceL, DataTypes.Length)
        HoopLength = cApp.WorkUnits.ConvertToModelUnits(HoopLength, DataTypes.Length)
        HoopSp = cApp.WorkUnits.ConvertToModelUnits(HoopSp, DataTypes.Length)
        TieSP = cApp.WorkUnits.ConvertToModelUnits(TieSP, DataTypes.Length)
    End Sub
End Structure
''' <summary>
''' Steel beam settings: which beams to detail and which labels appear in plan and elevation. There
''' is no bar selection or callout part.
''' </summary>
Public Structure sDOPrefBeamHRS
    Dim DetAllBeams As Boolean
    Dim DetSimilarBeams As Boolean
    Dim PlanDisplayBeamID As Boolean
    Dim PlanDisplayGroupID As Boolean
    Dim PlanDisplaySectionID As Boolean
    Dim PlanDispComposite As Boolean
    Dim PlanDispSeqID As Boolean
    Dim PlanDispFy As Boolean
    Dim PlanDispBolts As Boolean
    Dim PlanDispCamber As Boolean
    Dim PlanDispReactions As Boolean
    Dim ElevDisplayBeamID As Boolean
    Dim ElevDisplayGroupID As Boolean
    Dim ElevDisplaySectionID As Boolean
    Dim DefScales As sDODefObjScale
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
    End Sub
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSBeam)
        DetAllBeams = Pref.Item(DetPrefOptsMainBeamHRS.DetAllBeams.ToString)
        DetSimilarBeams = Pref.Item(DetPrefOptsMainBeamHRS.DetSimilarBeams.ToString)
        PlanDisplayBeamID = Pref.Item(DetPrefOptsMainBeamHRS.PlanBeamID.ToString)
        PlanDisplayGroupID = Pref.Item(DetPrefOptsMainBeamHRS.PlanGroupID.ToString)
        PlanDisplaySectionID = Pref.Item(DetPrefOptsMainBeamHRS.PlanSectionID.ToString)
        PlanDispFy = Pref.Item(DetPrefOptsMainBeamHRS.ShowStrength.ToString)
        ' PlanDispBolts is read from the ShowNumber key.
        PlanDispBolts = Pref.Item(DetPrefOptsMainBeamHRS.ShowNumber.ToString)
        PlanDispCamber = Pref.Item(DetPrefOptsMainBeamHRS.ShowCamber.ToString)
        PlanDispReactions = Pref.Item(DetPrefOptsMainBeamHRS.ShowReactions.ToString)

        ElevDisplayBeamID = Pref.Item(DetPrefOptsMainBeamHRS.ElevBeamID.ToString)
        ElevDisplayGroupID = Pref.Item(DetPrefOptsMainBeamHRS.ElevGroupID.ToString)
        ElevDisplaySectionID = Pref.Item(DetPrefOptsMainBeamHRS.ElevSectionID.ToString)
        DefScales.UpdateFromPrefs(Pref)
    End Function
    Public Sub ConvertToModelUnits()
    End Sub
End Structure
''' <summary>
''' Steel frame settings: only the default scales.
''' </summary>
Public Structure sDOPrefFrameHRS
    Dim DefScales As sDODefObjScale
End Structure
''' <summary>
''' Steel column settings: which columns to detail and which labels appear in plan and elevation.
''' </summary>
Public Structure sDOPrefColHRS
    Dim DetAllCols As Boolean
    Dim DetSimilarCols As Boolean
    Dim PlanDispColumnID As Boolean
    Dim PlanDispSeqID As Boolean
    Dim PlanDispSectionID As Boolean
    Dim ElevDispColumnID As Boolean
    Dim ElevDispSeqID As Boolean
    Dim ElevDispSectionID As Boolean
    Dim DefScales As sDODefObjScale
    Public Sub InitialzeForStandards(ByVal inStandards As DetStandards)
    End Sub
    Public Function UpdateFromPrefs() As FunctionResponse
        'Preferences are used to update data required for views
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSColumn)
        DetAllCols = Pref.Item(DetPrefOptsMainColumnHRS.DetAllCols.ToString)
        DetSimilarCols = Pref.Item(DetPrefOptsMainColumnHRS.DetSimilarCols.ToString)
        PlanDispColumnID = Pref.Item(DetPrefOptsMainColumnHRS.PlanColumnID.ToString)
        ' Both sequence-ID flags are read from the GroupID keys of DetPrefOptsMainColumnHRS.
        PlanDispSeqID = Pref.Item(DetPrefOptsMainColumnHRS.PlanGroupID.ToString)
        PlanDispSectionID = Pref.Item(DetPrefOptsMainColumnHRS.PlanSectionID.ToString)

        ElevDispColumnID = Pref.Item(DetPrefOptsMainColumnHRS.ElevColumnID.ToString)
        ElevDispSeqID = Pref.Item(DetPrefOptsMainColumnHRS.ElevGroupID.ToString)
        ElevDispSectionID = Pref.Item(DetPrefOptsMainColumnHRS.ElevSectionID.ToString)
        DefScales.UpdateFromPrefs(Pref)
    End Function
    ''' <summary>
    ''' Has no body, since this structure holds no lengths to convert.
    ''' </summary>
    Public Sub ConvertToModelUnits()
    End Sub
End Structure
