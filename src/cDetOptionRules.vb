Option Compare Text
Option Strict Off
Option Explicit On

''' <summary>
''' A value declared without calling New(inDef) leaves both arrays as Nothing. WriteToXML and
''' ReadFromXML would then throw NullReferenceException on the first index. inDef is not read; it
''' only selects this constructor.
''' </summary>
Public Structure sDrawingSymbols
    '
    ' special symbols 
    '
    Public DimArrowHead As ArrowHeadTypes
    Public DimArrowFilled As Boolean
    ''' <summary>
    ''' ReDim(11) gives indices 0 to 11, and index 0 is never set or saved. Index 5 gets a default
    ''' in New but has no XML tag, so it keeps that value across a save and load.
    ''' </summary>
    Public SectSymbStart() As SectionMarkTypes     '1=Slabs ... 5==Rebar
    Public SectSymbEnd() As SectionMarkTypes     '1=Slabs ... 5==Rebar
    Public ViewCaption As ViwCapTypes
    Public NorthSymbol As NorthSymbolTypes
    Public XSBarPointer As XSBarPointerTypes
    Public XMLTag As String
    '
    Public Sub New(ByVal inDef As Double)
        ' 11 = number of possible sect symbs
        ReDim SectSymbStart(11)
        ReDim SectSymbEnd(11)
        ' Start marks default to None except slots 7 to 9, which default to Simple; every end mark
        ' defaults to CircTriLine.
        SectSymbStart(1) = SectionMarkTypes.None
        SectSymbStart(2) = SectionMarkTypes.None
        SectSymbStart(3) = SectionMarkTypes.None
        SectSymbStart(4) = SectionMarkTypes.None
        SectSymbStart(5) = SectionMarkTypes.None
        SectSymbStart(6) = SectionMarkTypes.None
        SectSymbStart(7) = SectionMarkTypes.Simple
        SectSymbStart(8) = SectionMarkTypes.Simple
        SectSymbStart(9) = SectionMarkTypes.Simple
        SectSymbStart(10) = SectionMarkTypes.None
        SectSymbStart(11) = SectionMarkTypes.None

        SectSymbEnd(1) = SectionMarkTypes.CircTriLine
        SectSymbEnd(2) = SectionMarkTypes.CircTriLine
        SectSymbEnd(3) = SectionMarkTypes.CircTriLine
        SectSymbEnd(4) = SectionMarkTypes.CircTriLine
        SectSymbEnd(5) = SectionMarkTypes.CircTriLine
        SectSymbEnd(6) = SectionMarkTypes.CircTriLine
        SectSymbEnd(7) = SectionMarkTypes.CircTriLine
        SectSymbEnd(8) = SectionMarkTypes.CircTriLine
        SectSymbEnd(9) = SectionMarkTypes.CircTriLine
        SectSymbEnd(10) = SectionMarkTypes.CircTriLine
        SectSymbEnd(11) = SectionMarkTypes.CircTriLine
        DimArrowHead = ArrowHeadTypes.Triangle
        DimArrowFilled = True
        ViewCaption = ViwCapTypes.CircleScale
        NorthSymbol = NorthSymbolTypes.ArrowCircle
        XSBarPointer = XSBarPointerTypes.Simple
        XMLTag = "DrawingSymbols"
    End Sub
    '
    ' write to XML file
    '
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' Writes an open tag, twenty value lines one indent deeper, and the matching close tag. An
        ' empty XMLTag is reset first so neither tag is blank. Each tag name must match a Case
        ' label in ReadFromXML, or that value is dropped on load.
        Dim i As Integer
        '
        If XMLTag = "" Then XMLTag = "DrawingSymbols"
        '
        inFile.WriteNodeStart(XMLTag, inTabs)
        '
        ' write values
        inFile.WriteValueLine("North", NorthSymbol.ToString, inTabs + 1)
        inFile.WriteValueLine("ViewCaption", ViewCaption.ToString, inTabs + 1)
        inFile.WriteValueLine("SMSlabs", SectSymbStart(1).ToString, inTabs + 1)
        inFile.WriteValueLine("SMBeamsRC", SectSymbStart(2).ToString, inTabs + 1)
        inFile.WriteValueLine("SMMats", SectSymbStart(3).ToString, inTabs + 1)
        inFile.WriteValueLine("SMFootings", SectSymbStart(4).ToString, inTabs + 1)
        inFile.WriteValueLine("SMColumnsRC", SectSymbStart(6).ToString, inTabs + 1)
        inFile.WriteValueLine("SMWallGroup", SectSymbStart(7).ToString, inTabs + 1)
        inFile.WriteValueLine("SMWallStack", SectSymbStart(8).ToString, inTabs + 1)
        inFile.WriteValueLine("SMFrame", SectSymbStart(9).ToString, inTabs + 1)
        inFile.WriteValueLine("SMBeamsHRS", SectSymbStart(10).ToString, inTabs + 1)
        inFile.WriteValueLine("SMColumnsHRS", SectSymbStart(11).ToString, inTabs + 1)
        '
        inFile.WriteValueLine("SMSlabs2", SectSymbEnd(1).ToString, inTabs + 1)
        inFile.WriteValueLine("SMBeamsRC2", SectSymbEnd(2).ToString, inTabs + 1)
        inFile.WriteValueLine("SMMats2", SectSymbEnd(3).ToString, inTabs + 1)
        inFile.WriteValueLine("SMFootings2", SectSymbEnd(4).ToString, inTabs + 1)
        inFile.WriteValueLine("SMColumnsRC2", SectSymbEnd(6).ToString, inTabs + 1)
        inFile.WriteValueLine("SMWallGroup2", SectSymbEnd(7).ToString, inTabs + 1)
        inFile.WriteValueLine("SMWallStack2", SectSymbEnd(8).ToString, inTabs + 1)
        inFile.WriteValueLine("SMFrame2", SectSymbEnd(9).ToString, inTabs + 1)
        inFile.WriteValueLine("SMBeamsHRS2", SectSymbEnd(10).ToString, inTabs + 1)
        inFile.WriteValueLine("SMColumnsHRS2", SectSymbEnd(11).ToString, inTabs + 1)
        '
        inFile.WriteNodeEnd(XMLTag, inTabs)
        '
    End Function
    '
    ' read from XML file
    '
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Reads until EOF, this node's closing tag, or inEndTag, whichever comes first. Unlisted
        ' tags are skipped, and a missing value leaves the current one in place. Option Compare
        ' Text makes the tag match case-insensitive. Enum.Parse here is case-sensitive and throws
        ' ArgumentException on a name that is not in the enum.
        Dim tStr As String
        '
        Do While Not inFile.EOF()
            inFile.ReadNextLine()
            ' TagText is compared against the Case labels below; ValString is the text passed to
            ' Enum.Parse for whichever tag matched.
            tStr = inFile.TagText
            Select Case tStr
                '
                ' FIELD is the field to write the current value to
                Case "North" : NorthSymbol = CType([Enum].Parse(GetType(NorthSymbolTypes), inFile.ValString), NorthSymbolTypes)
                Case "ViewCaption" : ViewCaption = CType([Enum].Parse(GetType(ViwCapTypes), inFile.ValString), ViwCapTypes)
                Case "SMSlabs" : SectSymbStart(1) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMBeamsRC" : SectSymbStart(2) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMMats" : SectSymbStart(3) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMFootings" : SectSymbStart(4) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMColumnsRC" : SectSymbStart(6) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMWallGroup" : SectSymbStart(7) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMWallStack" : SectSymbStart(8) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMFrame" : SectSymbStart(9) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMBeamsHRS" : SectSymbStart(10) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMColumnsHRS" : SectSymbStart(11) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                '
                Case "SMSlabs2" : SectSymbEnd(1) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMBeamsRC2" : SectSymbEnd(2) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMMats2" : SectSymbEnd(3) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMFootings2" : SectSymbEnd(4) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMColumnsRC2" : SectSymbEnd(6) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMWallGroup2" : SectSymbEnd(7) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMWallStack2" : SectSymbEnd(8) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMFrame2" : SectSymbEnd(9) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMBeamsHRS2" : SectSymbEnd(10) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "SMColumnsHRS2" : SectSymbEnd(11) = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                '
                Case "/" & XMLTag : Exit Do
                ' inEndTag lets the loop stop at an enclosing tag even when this node's own
                ' closing tag never appears.
                Case inEndTag : Exit Do
            End Select
        Loop

    End Function
End Structure
'
' structure for view placement options
Public Structure sDOViewPlaceOpts
    ''' <summary>
    ''' ViewGapX and ViewGapY are set only by the constructors; UpdateFromPrefs changes the three
    ''' layout modes and nothing else.
    ''' </summary>
    Public Plans As DetViewPlaceOpts      ' how place placements are to be laid out
    Public Elevations As DetViewPlaceOpts      ' how elevation views should be laid out
    Public Tables As DetViewPlaceOpts      ' how section views should be laid out
    Public ViewGapX As Double   ' space between views - horizontal
    Public ViewGapY As Double   ' space between views - vertical
    Public BeamEleOnNewLine As Boolean     ' take beam elevs onto next line
    '
    ' for structure initialization - default
    '
    Public Sub New(ByVal inDefault As Double)
        '
        Plans = DetViewPlaceOpts.None
        Elevations = DetViewPlaceOpts.AutoWrap
        Tables = DetViewPlaceOpts.AutoWrap
        ViewGapX = 1.5
        ViewGapY = 2.0
        BeamEleOnNewLine = True
        '
    End Sub
    '
    ' for structure initialization
    '
    Public Sub New(ByVal inPlan As DetViewPlaceOpts, ByVal inXS As DetViewPlaceOpts, ByVal inEle As DetViewPlaceOpts, ByVal inTable As DetViewPlaceOpts)
        '
        Plans = inPlan
        Elevations = inXS
        Tables = inTable
        ViewGapX = 1.5
        ViewGapY = 2.0
        BeamEleOnNewLine = True
        '
    End Sub
    ' update view place opts form Prefs
    Public Function UpdateFromPrefs() As FunctionResponse
        ' For each view kind the three checks run in order. If more than one flag is true,
        ' ScaleToFit wins over KeepView, which wins over DivideToFit. If none is true, the field
        ' keeps its current value.
        Dim inPrefs As cDetPreferance
        '
        inPrefs = cAppDet.PrefSets.Gen.GetMainPreference(DetPrefOptsMain.DetViewPlaceOptsMain)
        '
        If inPrefs.ValueB(DetViewPlaceOptsMain.PlanDivideToFit.ToString) = True Then Plans = DetViewPlaceOpts.AutoWrap
        If inPrefs.ValueB(DetViewPlaceOptsMain.PlanKeepView.ToString) = True Then Plans = DetViewPlaceOpts.None
        If inPrefs.ValueB(DetViewPlaceOptsMain.PlanScaleToFit.ToString) = True Then Plans = DetViewPlaceOpts.ScaleToFit
        '
        If inPrefs.ValueB(DetViewPlaceOptsMain.SectsDivideToFit.ToString) = True Then Elevations = DetViewPlaceOpts.AutoWrap
        If inPrefs.ValueB(DetViewPlaceOptsMain.SectsKeepView.ToString) = True Then Elevations = DetViewPlaceOpts.None
        If inPrefs.ValueB(DetViewPlaceOptsMain.SectsScaleToFit.ToString) = True Then Elevations = DetViewPlaceOpts.ScaleToFit
        '
        If inPrefs.ValueB(DetViewPlaceOptsMain.TableDivideToFit.ToString) = True Then Tables = DetViewPlaceOpts.AutoWrap
        If inPrefs.ValueB(DetViewPlaceOptsMain.TableKeepView.ToString) = True Then Tables = DetViewPlaceOpts.None
        If inPrefs.ValueB(DetViewPlaceOptsMain.TableScaleToFit.ToString) = True Then Tables = DetViewPlaceOpts.ScaleToFit
        '
    End Function
End Structure ' for Beam Detailing 
'
' structure for specifiying bar curtailment locations for an end
Public Structure sDOBarCurtailRule
    '
    Public FracLen1 As Double  ' fractional length 01
    ''' <summary>
    ''' FracLen1 with Percent1 and FracLen2 with Percent2 give two curtailment points for one beam
    ''' end. Neither constructor sets XMLTag, so it stays Nothing.
    ''' </summary>
    Public FracLen2 As Double  ' fractional length 02
    Public Percent1 As Double  ' percentage of steel required at len1
    Public Percent2 As Double  ' percentage of steel required at len2
    '
    Public StartBend1 As RebarEndCodes        ' option for bend bars at Start of beam - Section 1
    Public StartBend2 As RebarEndCodes        ' option for bend bars at Start of beam - Section 2
    Public EndBend1 As RebarEndCodes        ' option for bend bars at End of beam - Section 1
    Public EndBend2 As RebarEndCodes        ' option for bend bars at End of beam - Section 2
    '
    Public MinLap As Double ' minim lap distacne to be allowed between bars
    Public XMLTag As String ' XML tags
    '
    Public Sub New(ByVal Len1 As Double, ByVal Len2 As Double, ByVal Perc1 As Double, ByVal Perc2 As Double, inMinLap As Double)
        '
        FracLen1 = Len1
        FracLen2 = Len2
        Percent1 = Perc1
        Percent2 = Perc2
        MinLap = inMinLap
        '
        StartBend1 = RebarEndCodes.Curtail
        ' The five-argument form curtails bars at both sections of both ends; the nine-argument
        ' form sets each end code explicitly.
        StartBend2 = RebarEndCodes.Curtail
        EndBend1 = RebarEndCodes.Curtail
        EndBend2 = RebarEndCodes.Curtail
    End Sub
    '
    Public Sub New(ByVal Len1 As Double, ByVal Len2 As Double, ByVal Perc1 As Double, ByVal Perc2 As Double, inMinLap As Double, inStartBend1 As RebarEndCodes, inStartBend2 As RebarEndCodes, inEndBend1 As RebarEndCodes, inEndBend2 As RebarEndCodes)
        '
        FracLen1 = Len1
        FracLen2 = Len2
        Percent1 = Perc1
        Percent2 = Perc2
        MinLap = inMinLap
        '
        StartBend1 = inStartBend1
        StartBend2 = inStartBend2
        EndBend1 = inEndBend1
        EndBend2 = inEndBend2
    End Sub
End Structure ' for Beam Detailing, curtailment locations for each end of beam
'
Public Structure sDOBarCurtailRulesSpan
    '
    Public ExtL As sDOBarCurtailRule
    ''' <summary>
    ''' The constructor copies each sDOBarCurtailRule by value, so later changes to the arguments do
    ''' not reach this span. XMLTag is not set and stays Nothing.
    ''' </summary>
    Public ExtR As sDOBarCurtailRule
    Public Int1 As sDOBarCurtailRule
    Public Int2 As sDOBarCurtailRule
    Public UseLn As Boolean
    Public XMLTag As String ' XML tags
    '
    Public Sub New(ByVal inExtL As sDOBarCurtailRule, ByVal inExtR As sDOBarCurtailRule, ByVal inInt1 As sDOBarCurtailRule, ByVal inInt2 As sDOBarCurtailRule, inUseLn As Boolean)
        '
        ExtL = inExtL
        ExtR = inExtR
        Int1 = inInt1
        Int2 = inInt2
        UseLn = inUseLn

    End Sub
    '
End Structure ' for Beam Detailing, curtailment locations for each end of beam
'
' curtailment rules of a beam: top and bottom bars
Public Structure sDOBarCurtailRulesBeam
    Public TopBars As sDOBarCurtailRulesSpan
    Public BotBars As sDOBarCurtailRulesSpan
End Structure
'
' curtailment rules of slab strips: column and middle strips, without and with drop panels (WDP)
Public Structure sDOBarCurtailRulesSlabStrip
    Public ColTop As sDOBarCurtailRulesSpan
    Public ColBot As sDOBarCurtailRulesSpan
    Public MidTop As sDOBarCurtailRulesSpan
    Public MidBot As sDOBarCurtailRulesSpan
    Public ColTopWDP As sDOBarCurtailRulesSpan
    Public ColBotWDP As sDOBarCurtailRulesSpan
    Public MidTopWDP As sDOBarCurtailRulesSpan
    Public MidBotWDP As sDOBarCurtailRulesSpan
End Structure
'
Public Structure sDOBarSelectRuleBeam
    '
    Public MinSizeM As String ' smallest bar size
    ''' <summary>
    ''' Bar sizes are stored as text designations, while lengths and spacings stay in working units
    ''' until ConvertToModelUnits runs.
    ''' </summary>
    Public MaxSizeM As String ' largest bar size
    Public MaxBarNo As Double ' most no of bars in a layer
    Public ExcessAst As Double ' percent excess Ast to allow in bar selection


    Public MinBarLen As Double ' length of smallest bar, sections are replaced by longer bar footings are overlayed
    '
    ' typical beam cage bar selection preferred bar size
    Public PrefSizeT As String
    Public PrefSizeB As String
    Public PrefSizeV As String  'stirrup size
    '
    ' smallest stirrup size allowed
    Public MinSizeV As String ' smallest stirrup size
    Public MaxSizeV As String ' largest stirrup size

    Public MinSpacing As Double ' smallest stirrup spacing allowed
    Public MaxSpacing As Double ' largest stirrup spacing alowed
    '
    Public EnforceMinAst As Boolean  'enforce the minumula area of steel
    Public MinAstT As Double 'smallest permissable top steel compression area
    Public MinAstB As Double 'smallest permissable bot steel tension area
    '
    Public UseHangerBar As Boolean ' Use a hanger bar for the end of the section beam -not a discontinuous support end
    '
    Public MinLapL As Double ' min lap split length
    '
    Public MinTopBarSize As String  ' min N and size of top bars at the top of section and beam sides
    Public MinTopBarNo As Integer
    '
    Public MinBotBarSize As String  ' min N and size of bot bars on the N.A. of the section and each side
    Public MinBotBarNo As Integer
    '
    Public TypTopBarSize As String  ' if supplied extra top bars (in addition to Minimum values) are to be this size (size if N is less than zero)
    Public TypTopBarNo As Integer
    '
    Public TypBotBarSize As String  ' if supplied extra bot bars (in addition to Minimum values) are to be this size (size if N is less than zero)
    Public TypBotBarNo As Integer
    '
    Public StartStirrupX As Double ' distance form start of beam to first stirrup in the middle section (can caluclate greater spacing)
    Public XMLTag As String ' XML tags
    '
    Public Sub New(ByVal inDef As Integer)
        '
        MinSizeM = "#4"
        ' New(inDef) fills only the size, spacing, length and count defaults. MinLapL,
        ' StartStirrupX, the minimum steel areas and the Min/Typ bar fields stay zero or Nothing
        ' until UpdateFromPrefs runs. inDef is not read.
        MaxSizeM = "#9"

        MinSizeV = "#3"
        MaxSizeV = "#6"

        ' 20 means 20 percent. A section that needs 2.0 of steel area may take bars giving up to
        ' 2.4.
        ExcessAst = 20 '% excess permitted

        MinSpacing = 3
        MaxSpacing = 24

        MinBarLen = 24
        '
        PrefSizeT = "#6"
        PrefSizeB = "#6"
        PrefSizeV = "#3"
        '
        MaxBarNo = 100
        '
    End Sub
    ''' <summary>
    ''' Every preference-backed field is overwritten here, so the defaults from New are discarded.
    ''' StartStirrupX is always reset to 2.0 and MaxBarNo to 100, whatever the preferences hold.
    ''' Call ConvertToModelUnits after this, because the lengths read here are unconverted.
    ''' </summary>
    Public Function UpdateFromPrefs(inPref As cDetPreferance) As FunctionResponse
        '
        StartStirrupX = 2.0

        ' bar and stirrup sizes
        MinSizeM = inPref.ValueS(DetPrefOptsMainBeam.SmallestBarSize.ToString)
        MaxSizeM = inPref.ValueS(DetPrefOptsMainBeam.LargestBarSize.ToString)
        MinSizeV = inPref.ValueS(DetPrefOptsMainBeam.SmallestStirrupSize.ToString)
        MaxSizeV = inPref.ValueS(DetPrefOptsMainBeam.LargestStirrupSize.ToString)
        ExcessAst = inPref.ValueD(DetPrefOptsMainBeam.MaxExcessArea.ToString)
        MinSpacing = inPref.ValueD(DetPrefOptsMainBeam.MinStirrupSp.ToString)
        '
        MaxSpacing = inPref.ValueD(DetPrefOptsMainBeam.MaxStirrupSp.ToString)
        MinBarLen = inPref.ValueD(DetPrefOptsMainBeam.SmallestBarLength.ToString)
        '
        ' min steel areas
        EnforceMinAst = inPref.ValueB(DetPrefOptsMainBeam.EnforceMinAst.ToString)
        ' MinAstT and MinAstB are read from the percent preferences and keep those values as read.
        MinAstT = inPref.ValueD(DetPrefOptsMainBeam.TopBarPercent.ToString)
        MinAstB = inPref.ValueD(DetPrefOptsMainBeam.BotBarPercent.ToString)
        '
        ' preferred bar sizes
        PrefSizeT = inPref.ValueS(DetPrefOptsMainBeam.TopBarSize.ToString)
        PrefSizeB = inPref.ValueS(DetPrefOptsMainBeam.BotBarSize.ToString)
        PrefSizeV = inPref.ValueS(DetPrefOptsMainBeam.StirrupSize.ToString)
        '
        ' min lap split length
        MinLapL = inPref.ValueD(DetPrefOptsMainBeam.MinLapL.ToString)
        '
        MinTopBarSize = inPref.ValueS(DetPrefOptsMainBeam.MinTopBarSize.ToString)
        ' Bar counts are read as integers and sizes as strings; the Min and Typ pairs are read
        ' independently, so a size may arrive with a count of zero.
        MinTopBarNo = inPref.ValueI(DetPrefOptsMainBeam.MinTopBarNo.ToString)

        MinBotBarSize = inPref.ValueS(DetPrefOptsMainBeam.MinBotBarSize.ToString)
        MinBotBarNo = inPref.ValueI(DetPrefOptsMainBeam.MinBotBarNo.ToString)

        TypTopBarSize = inPref.ValueS(DetPrefOptsMainBeam.TypTopBarSize.ToString)
        TypTopBarNo = inPref.ValueI(DetPrefOptsMainBeam.TypTopBarNo.ToString)

        TypBotBarSize = inPref.ValueS(DetPrefOptsMainBeam.TypBotBarSize.ToString)
        TypBotBarNo = inPref.ValueI(DetPrefOptsMainBeam.TypBotBarNo.ToString)

        ' MaxBarNo ignores the preferences and is fixed at 100 here and in New.
        MaxBarNo = 100

        '
    End Function
    '
    Public Sub ConvertToModelUnits()
        '
        MinSpacing = cApp.WorkUnits.ConvertToModelUnits(MinSpacing, DataTypes.Length)
        ' This runs after MinSpacing and converts MaxSpacing, MinBarLen and MinLapL in place, so a
        ' second call would convert all four again. StartStirrupX and the steel areas are not
        ' converted.
        MaxSpacing = cApp.WorkUnits.ConvertToModelUnits(MaxSpacing, DataTypes.Length)
        MinBarLen = cApp.WorkUnits.ConvertToModelUnits(MinBarLen, DataTypes.Length)
        MinLapL = cApp.WorkUnits.ConvertToModelUnits(MinLapL, DataTypes.Length)
    End Sub
End Structure ' for rule options when make section
