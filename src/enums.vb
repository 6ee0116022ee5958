''' <summary>
''' An unassigned field holds 0, which reads as Required.
''' </summary>
Public Enum AstProfileTypes
    ''' <summary>
    ''' Members 3 to 5 each pair two of the names 0 to 2 as a member of their own. The values are
    ''' consecutive, not bit flags, so Required Or Provided is 1, which is just Provided, and no
    ''' pair can be built by combining others.
    ''' </summary>
    Required = 0
    Provided = 1
    Minimum = 2
    ProvOverReq = 3
    ProvOverMin = 4
    ReqOverMin = 5
End Enum

''' <summary>
''' Renumbering or inserting a member here without changing the Interop enum the same way breaks the
''' match. The name is also a member of DetPrefOptsMain, so references may need qualifying.
''' </summary>
Public Enum DetDimensionUnitMain
    'This enum must match the complimentary enum in Interop
    'This is the union of the beam, slab, col XS and length and weight units enums
    DetStandard = 0
    ''' <summary>
    ''' Values run 0 to 22 without gaps. CType accepts any Integer, so a number read from elsewhere
    ''' must be checked against 0 to 22 before it is cast.
    ''' </summary>
    MainUnits = 1
    RebarSet = 2
    RebarMarkType = 3
    BarMarkNumbSep = 4
    BarMarkMarkSep = 5
    BarMarkSpacingSep = 6
    ''' <summary>
    ''' Length (7) has the same value as DataTypes.Length, but Force here is 10 while
    ''' DataTypes.Force is 9. Casting a value between these two enums keeps a name only by chance.
    ''' </summary>
    Length = 7
    Sections = 8
    BarSpacing = 9
    Force = 10
    BarDimension = 11
    BarLength = 12
    SlabArea = 13
    ConcVolume = 14
    SteelWt = 15
    ''' <summary>
    ''' The five formats run m, cm, mm, ft, in. BasicUnitTypes runs mm, cm, m, in, ft, and
    ''' LengthUnitTypes runs in, ft, mm, cm, m. For example, FormatM minus 16 is 0, but Meter is 3
    ''' in BasicUnitTypes and 5 in LengthUnitTypes.
    ''' </summary>
    FormatM = 16
    FormatCm = 17
    FormatMm = 18
    FormatFt = 19
    FormatIn = 20
    ''' <summary>
    ''' Ok and Cancel take the last two values here. They are 8 and 9 in DetDimensionFormatMetric
    ''' and 11 and 12 in DetDimensionFormatImperial, so a result must be compared with the Ok of the
    ''' enum that produced it.
    ''' </summary>
    Ok = 21
    Cancel = 22
End Enum
Public Enum DetItemTypes
    General = 0
    Model = 1
    SubModel = 2
    DetObject = 3
    BaseView = 4
    ViewCopy = 5
End Enum

Public Enum DataTypes
    GenNumber = 0
    GenString = 1
    IntNumber = 2
    Percentage = 3
    YesNo = 4
    TrueFalse = 5
    XSSize = 6
    Length = 7
    Area = 8
    Force = 9
    Stress = 10
    Moment = 11
    RebarDia = 12
    RebarArea = 13
    RebarAreaPerL = 14
    RebarSpacing = 15
    StirrupType = 16
    Angle = 17
    BOQLength = 18
    BOQWeight = 19
    BOQWPerL = 20
    BOQArea = 21
    BOQVol = 22
    BOQWPerV = 23
    DrawingScale = 24
    MouseCord = 25
End Enum
Public Enum BasicEntOperations
    None = 0
    Move = 1
    Replicate = 2
    Devide = 3
    LineSplit = 4
    LineTrimExtend = 5
    Offset = 6
    Convert = 7
    Combine = 8
    ShapeBoolean = 9
End Enum
''' <summary>
''' Each closed variant comes right after its open one: Cardinal 7 then CardinalClosed 8, and
''' BSpline 9 then BSplineClosed 10. None is 0, so an unset field means no curve.
''' </summary>
Public Enum CurveTypes
    None = 0
    Linear = 1
    Circular = 2
    Multilinear = 3
    Hermite = 4
    Bezier4Pt = 5
    BezierCont = 6
    Cardinal = 7
    CardinalClosed = 8
    BSpline = 9
    BSplineClosed = 10
End Enum
''' <summary>
''' Because the values must equal the DesOpt enum, new units go at the end with new numbers. An
''' unassigned field holds 0, which reads as None.
''' </summary>
Public Enum BasicUnitTypes
    'must be equal to the same enum in DesOpt
    None = 0
    ''' <summary>
    ''' Lengths take 1 to 5 and force or weight units take 6 to 12. eDetUnitsSystem uses the same
    ''' numbers in the same order, Metric_mm 1 through MTon 12, so CType between the two pairs
    ''' Millimeter with Metric_mm, Foot with Eng_ft and Pound with Pound.
    ''' </summary>
    Millimeter = 1
    Centimeter = 2
    Meter = 3
    Inch = 4
    Foot = 5
    Pound = 6
    Kip = 7
    Ton = 8
    Newton = 9
    KiloNewton = 10
    Kilogram = 11
    MTon = 12
End Enum

Public Enum BasicShapeTypes
    None = 0
    Triangle = 1
    Rectangle = 2
    Diamond = 3
    Hexagon = 4
    Octagon = 5
    Circle = 6
    Ellipse = 7
    Trapezoid = 8
    AlmostRectangle = 9
    Square = 10
    AlmostSquare = 11
    QuadTriangle = 12
End Enum

Public Enum ADIBeamSectionTypes
    General = 0
    Rectangular = 1
    Tee = 2
    angle = 3
    Rib = 4
    Upturn = 5
    Circular = 6
    Isection = 7
    Box = 8
    Channel = 9
    LSection = 10
    DLSection = 11
    Pipe = 12
    PieArc = 13
    Pie = 14
    Polygon = 15
    Point = 16
    Line = 17
End Enum
Public Enum ADISlabSectionTypes
    Regular = 0
    Drop = 1
    Other = 2
    Waffle = 3
    Ribs = 4
    Mat = 5
    Footing = 6
    Opening = 7
End Enum


''' <summary>
''' Members 2 to 13 form three rows of four, Top, Mid and Bot, each ordered Auto, Left, Mid, Right.
''' For MidRight = 9 the row is (9 - 2) \ 4 = 1 and the column is (9 - 2) Mod 4 = 3. Inserting a
''' member breaks this grouping.
''' </summary>
Public Enum BoxAlignTypes
    ''' <summary>
    ''' None and FullAuto lie outside the grid of rows and columns. The formula still yields numbers
    ''' for them: for FullAuto, (1 - 2) \ 4 = 0 and (1 - 2) Mod 4 = -1. They must be handled before
    ''' a row and column are worked out.
    ''' </summary>
    None = 0
    FullAuto = 1
    TopAuto = 2
    TopLeft = 3
    TopMid = 4
    TopRight = 5
    MidAuto = 6
    MidLeft = 7
    MidMid = 8
    MidRight = 9
    BotAuto = 10
    BotLeft = 11
    BotMid = 12
    BotRight = 13
End Enum

Public Enum CallOutTypes
    TextPointer = 0
    Extents = 1
    ExtentWithDots = 2
    TwoDotCall = 3
    MultiPoint = 4
    LoopCall = 5
End Enum
''' <summary>
''' Values pack a colour as red + green * 256 + blue * 65536, the order used by the Visual Basic RGB
''' function: RGB(221, 221, 221) is 221 + 56576 + 14483456 = 14540253.
''' </summary>
Public Enum ColorTypes
    clrBlack = 0
    clrGreyLight = 14540253 ' RGB(221, 221, 221)
    clrGrey = 12303291 ' RGB(187, 187, 187)
    clrGreyDark = 7829367 ' RGB(119, 119, 119)
    ''' <summary>
    ''' By the packing rule, 8421631 is 255 + 128 * 256 + 128 * 65536, that is RGB(255, 128, 128).
    ''' </summary>
    ClrRedLight = 8421631
    ''' <summary>
    ''' clrRed is 255, RGB(255, 0, 0). The full-intensity green is ClrGreenLight (65280 = 255 *
    ''' 256), not clrGreen, which is 48896 = 191 * 256.
    ''' </summary>
    clrRed = 255
    ClrRedDark = 191
    ClrYellowLight = 8454143
    ''' <summary>
    ''' 65535 is 255 + 255 * 256, that is RGB(255, 255, 0).
    ''' </summary>
    ClrYellow = 65535
    ClrYellowDark = 49151
    ClrGreenLight = 65280
    clrGreen = 48896
    ClrGreenDark = 32768
    ClrPurpleLight = 16744703
    ClrPurple = 12517631
    ClrPurpleDark = 12517567
    ''' <summary>
    ''' Has the same value as ClrYellowDark, 49151. Converting that number back to a name, or
    ''' matching it in Select Case, cannot tell the two apart.
    ''' </summary>
    ClrOrangeLight = 49151
    ClrOrange = 33023
    ClrOrangeDark = 16639
    ClrBrownLight = 8437759
    ClrBrown = 32959
    ClrBrownDark = 16512
    ClrBlueLight = 16760640
    clrBlue = 16711680 ' RGB(0, 0, 255)
    ClrBlueDark = 12517376
    ClrCyanLight = 16777151
    ''' <summary>
    ''' 16776960 is 255 * 256 + 255 * 65536, that is RGB(0, 255, 255).
    ''' </summary>
    ClrCyan = 16776960
    ClrCyanDark = 16760576
    ClrSeaLight = 12582720
    ClrSea = 12566336
    ClrSeaDark = 12550208
    ''' <summary>
    ''' 16777215 = 255 + 255 * 256 + 255 * 65536 is the largest value the packing allows. Every
    ''' member lies between clrBlack (0) and this value, which fits in the Integer the enum is
    ''' stored as.
    ''' </summary>
    clrWhite = 16777215
End Enum

Public Enum CoordinateTypes
    Model = 0
    Projected = 1
    Device = 2
End Enum

''' <summary>
''' Each short form follows its full form by one: Simple 1 then SimpleShort 2, and Triangle 3 then
''' TriangleShort 4. DimMarkerTypes numbers its markers differently, with ArrowTriangle 1 and
''' ArrowTriangleShort 7.
''' </summary>
Public Enum ArrowHeadTypes
    None = 0
    Simple = 1
    SimpleShort = 2
    Triangle = 3
    TriangleShort = 4
    Parallel = 5
    Slash = 6
    BackSlash = 7
    HalfUp = 8
    HalfDn = 9
    Circle = 10
    Square = 11
    Tick = 12
End Enum


Public Enum ClipReturnTypes
    None = 0
    Inside = 1
    Outside = 2
    OnBoudary = 3
    All = 4
End Enum
Public Enum BeamSupportTypes
    None = 0
    Column = 1
    Wall = 2
    Beam = 3
    FromAst = 4
End Enum
#Region "Detailing"
''' <summary>
''' An unassigned value is 0, which means ACI_318_99, not "no code".
''' </summary>
Public Enum DesignCodesRC
    ACI_318_99 = 0
    ACI_318_02 = 1
    BS_810_97 = 2
End Enum

Public Enum AstPeakLocationTypes
    First = 0
    Intermediate = 1
    Last = 2
    SingleSpan = 3
End Enum
Public Enum DetMaterialTypes
    None = 0
    RC = 1
    PSC = 2
    HRS = 3
    CFS = 4
    ALUM = 5
End Enum

Public Enum DetAreaGroupTypes
    None = 0
    Slabs = 1
    Mats = 2
    Footings = 3
End Enum

''' <summary>
''' Slabs, Mats and Footings are 1, 3 and 4 here, while DetAreaGroupTypes numbers the same names 1,
''' 2 and 3. A cast between the two enums therefore turns Mats into Footings, and Footings into a
''' value with no name.
''' </summary>
Public Enum DetModelTypes
    Main = 0
    Slabs = 1
    BeamsRC = 2
    Mats = 3
    Footings = 4
    Tendons = 5
    ColumnsRC = 6
    WallGroup = 7
    WallStack = 8
    Frame = 9
    BeamsHRS = 10
    ColumnsHRS = 11
    Opening = 12
    Pier = 13
End Enum

''' <summary>
''' Values run 0 to 58 without gaps. DetPrintDrawing (20) and DetPrintDrawings (48) are distinct
''' members, as are DetExportDrawing (21) and DetExportDrawings (35).
''' </summary>
Public Enum DetPrefOptsMain
    Main = 0
    ''' <summary>
    ''' Several members share their names with enums in this file, among them DetPrefOptsMainSlab,
    ''' DetPrefOptsMainBeam, DetViewPlaceOptsMain, DetDimensionFormatMetric,
    ''' DetDimensionFormatImperial and DetProjectInfo. Where both are in scope, the type or the
    ''' member must be qualified.
    ''' </summary>
    DetPrefOptsMainSlab = 1
    DetPrefOptsMainBeam = 2
    DetPrefOptsMainSBeam = 3
    DetPrefOptsMainFooting = 4
    DetPrefOptsMainMat = 5
    DetPrefOptsMainWall = 6
    DetPrefOptsMainColumn = 7
    DetPrefOptsMainSColumn = 8
    DetPrefOptsMainSFrame = 9
    DetViewPlaceOptsMain = 10
    DetDimensionUnitMain = 11
    DetDimUnitFormatCombined = 12
    DetDimensionFormatMetric = 13
    DetDimensionFormatImperial = 14
    DetQuick = 15
    DetGroupBeams = 16
    DetGroupColumns = 17
    DetGroupWalls = 18
    DetProjectInfo = 19
    DetPrintDrawing = 20
    DetExportDrawing = 21
    DetBeamSectionEditor = 22
    DetDimensionLineProps = 23
    DetAppStartStatus = 24
    DetDXFImportOptions = 25
    DetGRDrawControls = 26
    DetGRMoveLiner = 27
    DetGROffsetEntities = 28
    DetActivityStatus = 29
    DetAddBarsAlongShape = 30
    DetApplicationStart = 31
    DetBeamGrouping = 32
    DetColumnGrouping = 33
    DetDrawingLibrary = 34
    DetExportDrawings = 35
    DetFileImport = 36
    DetPaperGridSetup = 37
    DetSlabPlanEditor = 38
    DetSymbols = 39
    DetTextProperties = 40
    DetViewEditor = 41
    DetViewLibrary = 42
    DetViewLibraryAdd = 43
    DetSlabSectionEditor = 44
    DetAssignDisplayTags = 45
    DetDivideLines = 46
    DetReplicateObjects = 47
    DetPrintDrawings = 48
    DetPrintTables = 49
    DetPrintView = 50
    DetSelectiveDetailing = 51
    DetViewProperties = 52
    DetBeamRebarEditor = 53
    DetRenumberObjects = 54
    DetViewItemOptions = 55
    DetTableViewer = 56
    DrawingSetup = 57
    ErrorMessage = 58
End Enum

''' <summary>
''' An unset value reads as 0, which is DetailingMethod.
''' </summary>
Public Enum DetPrefOptsGeneral
    'This enum must match the complimentary enum in Interop
    'This is the union of the general tab in beam, slab, col
    DetailingMethod = 0
    CurtailmentMethod = 1
End Enum
Public Enum DetDimensionFormatMetric
    ''' <summary>
    ''' DigitsM, DigitsCM and DigitsMM follow the same m, cm, mm order as FormatM, FormatCm and
    ''' FormatMm in DetDimensionUnitMain, but at 0 to 2 rather than 16 to 18.
    ''' </summary>
    DigitsM = 0
    DigitsCM = 1
    DigitsMM = 2
    ShowSymbolMetric = 3
    LCase = 4
    UCase = 5
    GroupByThousands = 6
    BarSpRoundMetric = 7
    Ok = 8
    Cancel = 9
End Enum
Public Enum DetDimensionFormatImperial
    UseDecimal = 0
    DigitsFt = 1
    DigitsIn = 2
    UseFraction = 3
    InchFraction = 4
    MaxInch = 5
    Separator = 6
    ShowSymbol = 7
    FtSymbol = 8
    InSymbol = 9
    BarSpRound = 10
    Ok = 11
    Cancel = 12
End Enum
''' <summary>
''' SectionNoFormat, MemberIDPrefix and SeqID are 0, 1 and 17 here but 8, 9 and 41 in
''' DetPrefOptsMainBeam, so a stored value must be read with its own enum.
''' </summary>
Public Enum DetPrefOptsMainBeamHRS
    SectionNoFormat = 0
    MemberIDPrefix = 1
    Elevation = 2
    Section = 3
    DetAllBeams = 4
    DetSimilarBeams = 5
    PlanBeamID = 6
    PlanGroupID = 7
    PlanSectionID = 8
    Composite = 9
    ShowStrength = 10
    ShowCamber = 11
    ShowReactions = 12
    ShowNumber = 13
    ElevBeamID = 14
    ElevGroupID = 15
    ElevSectionID = 16
    SeqID = 17
End Enum
Public Enum DetPrefOptsMainBeam
    CurtUsingRules = 0
    CheckCurt = 1
    CurtUsingArea = 2
    DetailAllBars = 3
    DetailAboveTypical = 4
    MinLapL = 5
    BeamElevation = 6
    BeamSection = 7
    SectionNoFormat = 8
    MemberIDPrefix = 9
    IncludeBarNo = 10
    IncludeBarMark = 11
    IncludeBarDesignation = 12
    IncludeBarSp = 13
    ''' <summary>
    ''' IncludeShapePlace (14) has no counterpart in DetPrefOptsMainColumn. Values 8 to 13 hold the
    ''' same names in both enums, but from here on they drift apart: SampleCall is 15 here and 14
    ''' there.
    ''' </summary>
    IncludeShapePlace = 14
    SampleCall = 15
    ShowEveryStirrup = 16
    SectEachDirection = 17
    SmallestBarSize = 18
    LargestBarSize = 19
    MaxBarNo = 20
    MaxExcessArea = 21
    SmallestBarLength = 22
    TopBarSize = 23
    BotBarSize = 24
    StirrupSize = 25
    SmallestStirrupSize = 26
    LargestStirrupSize = 27
    MinStirrupSp = 28
    MaxStirrupSp = 29
    EnforceMinAst = 30
    TopBarPercent = 31
    BotBarPercent = 32
    MinTopBarSize = 33
    MinTopBarNo = 34
    MinBotBarSize = 35
    MinBotBarNo = 36
    TypTopBarSize = 37
    TypTopBarNo = 38
    TypBotBarSize = 39
    TypBotBarNo = 40
    ''' <summary>
    ''' SeqID is the last member here (41), in DetPrefOptsMainColumn (36) and in
    ''' DetPrefOptsMainBeamHRS (17). In the footing and wall enums it sits inside the alphabetical
    ''' run, at 20 and 19.
    ''' </summary>
    SeqID = 41
End Enum

Public Enum DetPrefOptsMainColumn
    SpliceAboveFloor = 0
    KickerLength = 1
    SpliceAtMidheight = 2
    MinSpliceL = 3
    DetAllCols = 4
    DetSimilarCols = 5
    Elevation = 6
    Section = 7
    SectionNoFormat = 8
    MemberIDPrefix = 9
    IncludeBarNo = 10
    IncludeBarMark = 11
    IncludeBarDesignation = 12
    IncludeBarSp = 13
    SampleCall = 14
    ShowEveryTie = 15
    SectEachSpan = 16
    LSmallestBarSize = 17
    LLargestBarSize = 18
    LMinBarNo = 19
    LMaxBarNo = 20
    LMinBarSp = 21
    LMaxBarSp = 22
    TSmallestBarSize = 23
    TLargestBarSize = 24
    MinTransSp = 25
    MaxTransSp = 26
    LongBarSize = 27
    TransBarSize = 28
    EnforceMinAst = 29
    EnforceTransBarSize = 30
    EnforceTransBarSp = 31
    LongBarPercent = 32
    HoopLength = 33
    HoopSp = 34
    TieSP = 35
    SeqID = 36
End Enum


Public Enum DesignSeismicLevels
    None = 0
    Low = 1
    Intermediate = 2
    High = 3
End Enum

#End Region

Public Enum DetailingRunOpts
    NewModelRunNew = 0
    OldModelRunNew = 1
    OldModelSynchronize = 2
End Enum

Public Enum DetPrefOptsMainColumnHRS
    ''' <summary>
    ''' The first three members have the same layout as the first three of DetPrefOptsMainWall:
    ''' MemberIDPrefix at 0, then the all and similar options at 1 and 2. DetPrefOptsMainColumn
    ''' instead places DetAllCols and DetSimilarCols at 4 and 5 and MemberIDPrefix at 9.
    ''' </summary>
    MemberIDPrefix = 0
    DetAllCols = 1
    DetSimilarCols = 2
    ElevColumnID = 3
    ElevGroupID = 4
    ElevSectionID = 5
    PlanColumnID = 6
    PlanGroupID = 7
    PlanSectionID = 8
End Enum

Public Enum DetPrefOptsMainFooting
    MemberIDPrefix = 0
    ''' <summary>
    ''' After MemberIDPrefix the names run in alphabetical order, ignoring case. That is why
    ''' TopBarsYDirSp (25) comes before TopBarXDirSize (26).
    ''' </summary>
    BotBarPercent = 1
    BotBarSize = 2
    BotBarXDirSize = 3
    BotBarXDirSp = 4
    BotBarYDirSize = 5
    BotBatYDirSp = 6
    DetailAboveTypical = 7
    DetailAllBars = 8
    EnforceMinAst = 9
    LargestBarSize = 10
    MaxBarLength = 11
    MaxBarNo = 12
    MaxBarSp = 13
    MaxExcessArea = 14
    MinBarNo = 15
    MinBarSp = 16
    OpeningsBarExtension = 17
    OpeningsBarSize = 18
    OpeningsEdgeBarNo = 19
    SeqID = 20
    SmallestBarLength = 21
    SmallestBarSize = 22
    TopBarPercent = 23
    TopBarSize = 24
    TopBarsYDirSp = 25
    TopBarXDirSize = 26
    TopBarXDirSp = 27
    TopBarYDirSize = 28
End Enum

Public Enum DetPrefOptsMainMat
    ''' <summary>
    ''' Holds the footing names except MemberIDPrefix, DetailAboveTypical, DetailAllBars and SeqID,
    ''' so shared names move. BotBarPercent is 0 here and 1 in DetPrefOptsMainFooting, and
    ''' EnforceMinAst is 6 here and 9 there.
    ''' </summary>
    BotBarPercent = 0
    BotBarSize = 1
    BotBarXDirSize = 2
    BotBarXDirSp = 3
    BotBarYDirSize = 4
    BotBatYDirSp = 5
    EnforceMinAst = 6
    LargestBarSize = 7
    MaxBarLength = 8
    MaxBarNo = 9
    MaxBarSp = 10
    MaxExcessArea = 11
    MinBarNo = 12
    MinBarSp = 13
    OpeningsBarExtension = 14
    OpeningsBarSize = 15
    OpeningsEdgeBarNo = 16
    SmallestBarLength = 17
    SmallestBarSize = 18
    TopBarPercent = 19
    TopBarSize = 20
    TopBarsYDirSp = 21
    TopBarXDirSize = 22
    TopBarXDirSp = 23
    TopBarYDirSize = 24
End Enum

Public Enum DetPrefOptsMainSlab
    ''' <summary>
    ''' All members run in alphabetical order. Unlike the other member preference enums, this one
    ''' has no MemberIDPrefix or SeqID.
    ''' </summary>
    BotBarXDirSize = 0
    BotBarXDirSp = 1
    BotBarYDirSize = 2
    BotBarYDirSp = 3
    ColStripBot = 4
    ColStripBotPercent = 5
    ColStripTop = 6
    ColStripTopPercent = 7
    EnforceMinAst = 8
    LargestBarSize = 9
    MaxBarNo = 10
    MaxBarSp = 11
    MaxExcessArea = 12
    MidStripBot = 13
    MidStripBotPercent = 14
    MidStripTop = 15
    MidStripTopPercent = 16
    MinBarNo = 17
    MinBarSp = 18
    OpeningsBarExtension = 19
    OpeningsBarSize = 20
    OpeningsEdgeBarNo = 21
    RibBotBarNo = 22
    RibBotBarSize = 23
    RibStirrupNo = 24
    RibStirrupSize = 25
    RibTopBarNo = 26
    RibTopBarSize = 27
    SmallestBarLength = 28
    SmallestBarSize = 29
    TopBarXDirSize = 30
    TopBarXDirSp = 31
    TopBarYDirSize = 32
    TopBarYDirSp = 33
    WaffleTopSlabBarSize = 34
    WaffleTopSlabBarSp = 35
End Enum

Public Enum DetPrefOptsMainWall
    ''' <summary>
    ''' After the first three, the names are alphabetical, from EnforceMinAst 3 through VtBarSize
    ''' 25.
    ''' </summary>
    MemberIDPrefix = 0
    DetAllWalls = 1
    DetSimilarWalls = 2
    EnforceMinAst = 3
    HzBarPercent = 4
    HzBarSize = 5
    JointBarPercent = 6
    JointBarSize = 7
    KickerLength = 8
    LargestBarSize = 9
    MaxBarNo = 10
    MaxBarSp = 11
    MaxExcessArea = 12
    MinBarNo = 13
    MinBarSp = 14
    MinDevLength = 15
    MinSpliceL = 16
    OpeningsBarSize = 17
    OpeningsEdgeBarNo = 18
    SeqID = 19
    SmallestBarLength = 20
    SmallestBarSize = 21
    SpliceAboveFloor = 22
    SpliceAtMidheight = 23
    VtBarPercent = 24
    VtBarSize = 25
End Enum

Public Enum DetPrefTypes
    None = 0
    Parameter = 1
End Enum

Public Enum DetProjectInfo
    None = 0
    ProjectName = 1
    ProjectNo = 2
    JobTitle = 3
    Client = 4
    Consultant = 5
    DesignBy = 6
    DrawnBy = 7
    CheckedBy = 8
    ApprovedBy = 9
    ForNewDrawings = 10
End Enum

Public Enum DetQuadEdgeTypes
    None = 0
    Expand = 1
    QuadAbove = 2
    QuadBelow = 3
    QuadSame = 4
    Opening = 5
    SlabEdge = 6
End Enum

Public Enum DetStandards
    ACI_315_05 = 0
    BS_8666_05 = 1
    Indian = 2
    European = 3
End Enum

Public Enum DetTendonEndTypes
    ''' <summary>
    ''' Anchor and Jack are 0 and 1 here but 2 and 6 in Symbol2DTypes, where TendonAnchor and
    ''' TendonJack are 8 and 9.
    ''' </summary>
    Anchor = 0
    Jack = 1
End Enum

Public Enum DetViewPlaceOpts
    None = 0
    AutoWrap = 1
    ScaleToFit = 2
End Enum

Public Enum DetViewPlaceOptsMain
    ''' <summary>
    ''' Three groups of three, Plan, Sects and Table, each ordered DivideToFit, KeepView,
    ''' ScaleToFit, so value = group * 3 + option. SectsScaleToFit is 1 * 3 + 2 = 5, and 5 \ 3 = 1
    ''' and 5 Mod 3 = 2 recover the group and the option.
    ''' </summary>
    PlanDivideToFit = 0
    PlanKeepView = 1
    PlanScaleToFit = 2
    SectsDivideToFit = 3
    SectsKeepView = 4
    SectsScaleToFit = 5
    TableDivideToFit = 6
    TableKeepView = 7
    TableScaleToFit = 8
End Enum

Public Enum DimMarkerTypes
    ArrowSimpleFilled = 0
    ArrowTriangle = 1
    MarkCircle = 2
    ArrowParallel = 3
    ArrowShort = 4
    ArrowShortFilled = 5
    ArrowSimple = 6
    ArrowTriangleShort = 7
    ''' <summary>
    ''' FullAuto has a different value in each enum that holds it: 8 here, 1 in BoxAlignTypes,
    ''' GrDrawContraintTypes and GrDrawEndModes, 3 in HorAlignTypes and 4 in VerAlignTypes.
    ''' </summary>
    FullAuto = 8
    MarkSquare = 9
    TickInclined = 10
    TickInclShort = 11
    TickVerticle = 12
    TickVertLong = 13
End Enum

Public Enum DrawingTypes
    BeamElevations = 0
    CoverSheet = 1
    GeneralNotes = 2
    BeamFraming = 3
    ColElevations = 4
    WallGroupPlans = 5
    BeamFramingHRS = 6
    ColEleTableHRS = 7
    ColumnFraming = 8
    ColumnFramingHRS = 9
    FootingFraming = 10
    FootingPlan = 11
    FootingTable = 12
    FrameFraming = 13
    MatFraming = 14
    MatPlanBot = 15
    MatPlanTop = 16
    MatSections = 17
    SlabFraming = 18
    SlabPlanBot = 19
    SlabPlanTop = 20
    SlabSections = 21
    TendonLayout = 22
    WallGroupFraming = 23
    WallStackElevations = 24
    WallStackFraming = 25
    BeamEleTable = 26
    BeamElevationsHRS = 27
    Blank = 28
    ColEleTable = 29
    ColElevationsHRS = 30
    MatPlan = 31
    SlabPlan = 32
End Enum

Public Enum DrgSnapGridModes
    ''' <summary>
    ''' With a single member at 0, every unassigned field of this type already holds OnViewMoved.
    ''' The same holds for each enum below whose only member is 0.
    ''' </summary>
    OnViewMoved = 0
End Enum

Public Enum eDataBaseUnits
    ''' <summary>
    ''' No member has 0, so a field that was never assigned matches no name: Enum.IsDefined returns
    ''' False for it and ToString gives "0". From 1 to 12, odd values end in in or mm and even
    ''' values end in ft or m, for example Met_Ton_m is 12. Values 13 to 16 all end in cm.
    ''' </summary>
    Eng_lb_in = 1
    Eng_lb_ft = 2
    Eng_Kip_in = 3
    Eng_Kip_ft = 4
    Met_KN_mm = 5
    Met_KN_m = 6
    Met_Kgf_mm = 7
    Met_Kgf_m = 8
    Met_N_mm = 9
    Met_N_m = 10
    Met_Ton_mm = 11
    Met_Ton_m = 12
    MetAlt_KN_cm = 13
    MetAlt_Kgf_cm = 14
    MetAlt_N_cm = 15
    MetAlt_Ton_cm = 16
End Enum

Public Enum eDetUnitsSystem
    None = 0
    Metric_mm = 1
    Metric_cm = 2
    Metric_m = 3
    Eng_in = 4
    Eng_ft = 5
    Pound = 6
    Kip = 7
    Ton = 8
    Newton = 9
    KiloNewton = 10
    Kilogram = 11
    MTon = 12
End Enum

Public Enum eHelp
    cHelpFilePrintView = 0
End Enum

Public Enum ExceptionActions
    ShowMessageAndLog = 0
    AddToLog = 1
    ShowMessage = 2
End Enum

Public Enum ExceptionLevels
    ''' <summary>
    ''' Values do not rise with the names' severity. Information 3, Warning 4 and Question 5 are all
    ''' above Fatal 2, so a test such as level &gt;= Serious also accepts them.
    ''' </summary>
    None = 0
    Serious = 1
    Fatal = 2
    Information = 3
    Warning = 4
    Question = 5
End Enum

Public Enum fHelp
    ePrefDimLineProps = 0
End Enum

Public Enum FlipAxisTypes
    None = 0
    GlobalX = 1
    GlobalY = 2
    LocalX = 3
    LocalY = 4
End Enum

Public Enum FunctionResponse
    ''' <summary>
    ''' OK is 0, so an unset result reads as OK. In UserResponseTypes, OK is 1 and 0 is None.
    ''' </summary>
    OK = 0
    NotOK = 1
    Cancelled = 2
    Aborted = 3
    None = 4
End Enum

Public Enum GraphicEntityTypes
    RebarCall = 0
    SpecialFittings = 1
    Symbol = 2
End Enum

Public Enum GraphicObjectsDrawModes
    OutlineOnly = 0
    AllObjects = 1
End Enum

Public Enum GrCursorTypes
    DefaultType = 0
    DrawPlus = 1
    MoveX = 2
    MoveXY = 3
    NotMoveable = 4
    Pan = 5
    Previous = 6
    SizeRotate = 7
    SizeX = 8
    SizeXY = 9
    SizeY = 10
    Wait = 11
    ZoomWin = 12
    MoveY = 13
End Enum

Public Enum GrDrawContraintTypes
    None = 0
    FullAuto = 1
    Angle = 2
    DxDy = 3
    Length = 4
    LengthAndAngle = 5
    X = 6
    Y = 7
    A45 = 8
    XY = 9
    XY45 = 10
End Enum

Public Enum GrDrawEndModes
    ''' <summary>
    ''' Values do not equal click counts. TwoClick is 0 and so is the default, OneClick is 2 and
    ''' ThreeClick is 3.
    ''' </summary>
    TwoClick = 0
    FullAuto = 1
    OneClick = 2
    ThreeClick = 3
End Enum

Public Enum GrEntityTypes
    sLine2D = 0
    sPoint2D = 1
    sPolyLine2D = 2
    sPolygon2D = 3
End Enum

Public Enum GridBubleLocations
    None = 0
    AtStart = 1
    AtEnd = 2
End Enum

Public Enum GridLineDirections
    X = 0
    Y = 1
    T = 2
End Enum

Public Enum GridLineTypes
    Primary = 0
    Guide = 1
End Enum

Public Enum GridSystemTypes
    Ortho = 0
    Cylindrical = 1
    ObliqueXY = 2
End Enum

Public Enum GrViewerModes
    MovePan = 0
    ZoomWindow = 1
    DrawLine = 2
    SelectGen = 3
    DrawObject = 4
    DrawPolygon = 5
    DrawPolyline = 6
    DrawCurveGen = 7
    DrawRectangle = 8
    DrawBezier4Pt = 9
    DrawBezierCont = 10
    DrawDimLine3Pt = 11
    DrawPoint = 12
    RotateCamera = 13
    ZoomInOut = 14
    SlectInRect2D = 15
    MoveWalk = 16
    SelectAtPoint = 17
End Enum

Public Enum HelpContextIDs
    idhIramFileExportDrawings = 0
End Enum

Public Enum HelpTopicIDs
    ZenleLixSAP_FormCallRebarEditorBeam = 0
    ZenleLixSAP_FormCallRebarEditorBeamOptions = 1
End Enum

Public Enum HorAlignTypes
    None = 0
    Mid = 1
    Left = 2
    FullAuto = 3
    Right = 4
    OutLeft = 5
    OutRight = 6
End Enum

Public Enum LengthUnitTypes
    None = 0
    ''' <summary>
    ''' Here 1 is Inch and 3 is Millimeter, while in BasicUnitTypes 1 is Millimeter and 4 is Inch. A
    ''' unit must be matched by name, not cast by number.
    ''' </summary>
    Inch = 1
    Foot = 2
    Millimeter = 3
    Centimeter = 4
    Meter = 5
End Enum

Public Enum LineLineChecks
    Intersect = 0
    SameRay = 1
    OutofSegment = 2
    Parallel = 3
End Enum

Public Enum LineOffsetChecks
    OnLevel = 0
    FullyAbove = 1
    FullyBelow = 2
    Intersect = 3
End Enum

Public Enum LocalLanguages
    Chinese = 0
    English = 1
    Thai = 2
End Enum

Public Enum MemberDetViewTypes
    Section = 0
    Framing = 1
    Elevation = 2
    BOQ = 3
    SectionNoBars = 4
    Table = 5
    Plan = 6
    RebarSchedule = 7
    RebarTable = 8
    PlanNoBars = 9
    ElevationAllBars = 10
    PlanBot = 11
    PlanTop = 12
    PlanAllBars = 13
    PlanAllBarsBot = 14
    ''' <summary>
    ''' AstProfileA (15) and AstProfileB (27) are not adjacent, so one cannot be reached from the
    ''' other by adding 1.
    ''' </summary>
    AstProfileA = 15
    ElvationTendonCurve = 16
    PlanAllBarsTop = 17
    PlanTendons = 18
    PlanAllTendons = 19
    TabBeamCurtailment = 20
    TabDrawingList = 21
    TabGeneralNotes = 22
    TabRebarShapeSymbols = 23
    TabSlabCurtailmentCol = 24
    TabSlabCurtailmentMid = 25
    TendonCurvePointsTable = 26
    AstProfileB = 27
    General = 28
    TabDisclaimer = 29
    TendonSchedule = 30
End Enum

Public Enum MemberTypes
    SubModel = 0
    Mat = 1
    Slab = 2
    BeamCont = 3
    Footing = 4
    Beam = 5
    ColStack = 6
    WallGroup = 7
    WallStack = 8
    Tendon = 9
    Column = 10
    User = 11
    Frame = 12
    Wall = 13
End Enum

Public Enum MeshTypes
    Lines = 0
End Enum

Public Enum ModelEntityTypes
    tSectionCut2D = 0
End Enum

Public Enum NorthSymbolTypes
    ArrowCircle = 0
End Enum

Public Enum ObjectAlignTypes
    Bottom = 0
    Center = 1
    Left = 2
    Middle = 3
    Right = 4
    Top = 5
End Enum

Public Enum ObjectCompareResults
    None = 0
    PartailMatch = 1
    ExactMatch = 2
    NoMatch = 3
End Enum

Public Enum ObjViewCategories
    None = 0
    ''' <summary>
    ''' Members are listed out of value order. Each has an explicit value, so the listing does not
    ''' matter, and Enum.GetValues returns them sorted: None, General, SlabPlan, Beam, Column, Wall,
    ''' Footing, Table. No member has 3, so CType(3, ObjViewCategories) gives an unnamed value.
    ''' </summary>
    SlabPlan = 2
    Beam = 4
    General = 1
    Wall = 6
    Footing = 7
    Column = 5
    Table = 8
End Enum

Public Enum OutputDevices
    GDIPlus = 0
    Printer = 1
End Enum

Public Enum PointLineChecks
    OnLine = 0
    OnPt1 = 1
    RightOfRay = 2
    LeftOfRay = 3
    OnPt2 = 4
    OnRay = 5
End Enum

Public Enum ProjectionTypes
    None = 0
    ModelXY = 1
    Perspective = 2
    Planner = 3
End Enum

''' <summary>
''' One member for each slot of the view item list cDetailer.InitializeViewProperties builds, in slot
''' order: slot i takes the name of member i as its display tag.
''' </summary>
Public Enum RCDetViewItems
    GridLine = 0
    GridLineDim = 1
    SlabOL = 2
    SlabDim = 3
    SlabXS = 4
    SlabXSDim = 5
    SlabXSEle = 6
    OpeningOL = 7
    OpeningDim = 8
    ''' <summary>
    ''' Reserved members keep their slots so that every later member keeps its value. Removing
    ''' Reserved9 would move DropPanelOL from 10 to 9 and put every later tag one slot off. Values
    ''' run 0 to 117 without gaps.
    ''' </summary>
    Reserved9 = 9
    DropPanelOL = 10
    DropPanelDim = 11
    ColumnOL = 12
    ColumnEle = 13
    ColumnDim = 14
    ColumnNo = 15
    ColumnXS = 16
    Reserved17 = 17
    ColumnDimXS = 18
    BeamCL = 19
    BeamOL = 20
    BeamEle = 21
    BeamXS = 22
    BeamDim = 23
    BeamDimXS = 24
    BeamNo = 25
    BeamFraming = 26
    RibCL = 27
    RibOL = 28
    FootingOL = 29
    FootingXS = 30
    FootingDim = 31
    FootingDimXS = 32
    FootingNo = 33
    WallOL = 34
    WallXS = 35
    WallDim = 36
    WallNo = 37
    WallCL = 38
    WallFill = 39
    WallXSDim = 40
    WallEle = 41
    WallXSEle = 42
    RebarStripOL = 43
    RebarStripDim = 44
    RebarStripNo = 45
    Reserved46 = 46
    RebarSlabPlanTop = 47
    RebarSlabPlanBot = 48
    RebarSlabPlanDim = 49
    RebarSlabPlanCall = 50
    RebarSlabXSXs = 51
    RebarSlabXSEle = 52
    RebarSlabXSDim = 53
    RebarSlabXSCall = 54
    RebarStripQuad = 55
    RebarStripQuadNo = 56
    RebarBeamTop = 57
    RebarBeamStirrup = 58
    RebarBeamBot = 59
    RebarBeamWeb = 60
    RebarBeamDim = 61
    RebarBeamCall = 62
    RebarColEle = 63
    RebarColWeb = 64
    RebarColXS = 65
    RebarColDim = 66
    RebarColCall = 67
    RebarFootTop = 68
    RebarFootBot = 69
    RebarFootPlanDim = 70
    RebarFootPlanCall = 71
    RebarFootXSXs = 72
    RebarFootXSEle = 73
    RebarFootXSDim = 74
    RebarFootXSCall = 75
    Reserved76 = 76
    Reserved77 = 77
    RebarWallEleNF = 78
    RebarWallEleFF = 79
    RebarWallEleDim = 80
    RebarWallEleCall = 81
    RebarWallXSXs = 82
    RebarWallXSEle = 83
    RebarWallXSDim = 84
    RebarWallXSCall = 85
    TendonCLine = 86
    TendonEnds = 87
    TendonForceL = 88
    TendonForceR = 89
    TendonEleCordX = 90
    TendonEleCordy = 91
    SectionMarkSlab = 92
    SectionMarkBeam = 93
    SectionMarkCol = 94
    SectionMarkFooting = 95
    TableOutline = 96
    TableLines = 97
    TableHeadText = 98
    TableText = 99
    Reserved100 = 100
    ViewCaption = 101
    ViewScale = 102
    ViewCutLine = 103
    NorthSymbol = 104
    AstProfileMin = 105
    AstProfileReq = 106
    AstProfileAct = 107
    AstProfileDiff = 108
    RebarStripsA = 109
    RebarStripsB = 110
    DetRegionAng = 111
    StoryID = 112
    StoryLevel = 113
    MemberDesc = 114
    MembDataDn = 115
    MembDataUp = 116
    Ghost = 117
End Enum

Public Enum RCMemberTypes
    ''' <summary>
    ''' Numbering differs from MemberTypes, where Column is 10, Slab 2 and Beam 5, so the two do not
    ''' convert by cast.
    ''' </summary>
    Columns = 0
    Slabs = 1
    Beams = 2
    Walls = 3
    Footings = 4
    Mats = 5
End Enum

Public Enum Rebar3DLocation
    ''' <summary>
    ''' The order is the opposite of RebarLocations, where Top is 0 and Bottom is 1. Here BotBar is
    ''' 0 and TopBar is 1.
    ''' </summary>
    BotBar = 0
    TopBar = 1
End Enum

Public Enum Rebar3DMemberType
    SlabStrip = 0
    Tendon = 1
End Enum

Public Enum RebarAstSelectionChecks
    None = 0
    AstTooLarge = 1
    AstTooSmall = 2
    WithinLimits = 3
End Enum

Public Enum RebarCoatingForLd
    None = 0
    Eppoxy = 1
End Enum

Public Enum RebarEndCodes
    None = 0
    Cut = 1
    ''' <summary>
    ''' The bends are not in angle order: Bend90 2, Bend180 4, Bend135 6, Bend45 7. Value order
    ''' cannot stand in for angle order.
    ''' </summary>
    Bend90 = 2
    Curtail = 3
    Bend180 = 4
    Joggle = 5
    Bend135 = 6
    Bend45 = 7
End Enum

Public Enum RebarLocations
    Top = 0
    Bottom = 1
    Middle = 2
    Stirrups = 3
    Corner = 4
    CornerTop = 5
End Enum

Public Enum RebarPlacementCodes
    None = 0
    BE1 = 1
    BE2 = 2
    TE1 = 3
    TE2 = 4
    BI1 = 5
    BI2 = 6
    TI1 = 7
    TI2 = 8
End Enum

Public Enum RebarSetTypesZENLELIX
    Canadian = 0
    SI = 1
    USCustomary = 2
    User = 3
    USSoftMetric = 4
End Enum

Public Enum RebarShapeCodes
    Straight = 0
    Rectangular = 1
    JoggleDouble = 2
    JoggleSingle = 3
    UEqual = 4
    RectangularLapped = 5
    UunEqqual = 6
    Circle = 7
    Diamond = 8
    Spiral = 9
End Enum

Public Enum RebarStirrupShapes
    Rectangle135 = 0
    Rectangle90 = 1
End Enum

Public Enum RebarStripLayerTypes
    StripA = 0
    StripB = 1
End Enum

Public Enum RebarTypesForLd
    Deformed1 = 0
    Plain = 1
    Deformed2 = 2
    Fabric = 3
End Enum

Public Enum RebarUsageTypes
    Any = 0
    Compression = 1
    Shear = 2
End Enum

Public Enum RevisionCodes
    None = 0
    Modified = 1
    UnChanged = 2
    Deleted = 3
    NewItem = 4
End Enum

Public Enum SectionCardinalPoints
    ''' <summary>
    ''' Centroid (4) and ShearCenter (8) sit between the Bot, Mid and Top triples at 1 to 3, 5 to 7
    ''' and 9 to 11. Each triple is ordered Center, Left, Right, unlike the Left, Mid, Right order
    ''' of BoxAlignTypes. An unset value reads as AxesIntersection.
    ''' </summary>
    AxesIntersection = 0
    BotCenter = 1
    BotLeft = 2
    BotRight = 3
    Centroid = 4
    MidCenter = 5
    MidLeft = 6
    MidRight = 7
    ShearCenter = 8
    TopCenter = 9
    TopLeft = 10
    TopRight = 11
End Enum

Public Enum SectionMarkTypes
    None = 0
    CircTriLine = 1
    Simple = 2
    TriLine = 3
End Enum

Public Enum SizingDirectionTypes
    AlongX = 0
    AlongXY = 1
    AlongY = 2
    Locked = 3
    All = 4
End Enum

Public Enum SlabRegionTypes
    None = 0
    ColStrip = 1
    MidStrip = 2
    Genral = 3
End Enum

Public Enum StatusLevelTypes
    ''' <summary>
    ''' Warning is 0, so an unset status reads as Warning, not Ready.
    ''' </summary>
    Warning = 0
    Ready = 1
End Enum

Public Enum StdReportPageStyles
    SingleView = 0
End Enum

Public Enum StdTitleBlockStyles
    DrawingTitleRightFull = 0
    DrawingTitleBottom = 1
    DrawingTitleRight = 2
    ReportPageHeader = 3
    User = 4
    ViewTitleBottom = 5
End Enum

Public Enum SurfaceLocations
    None = 0
    Top = 1
    Bottom = 2
    Middle = 3
    Both = 4
    Far = 5
    Near = 6
End Enum

Public Enum Symbol2DTypes
    LevelSymbol = 0
    NorthSymbol = 1
    Anchor = 2
    Column = 3
    CutLine = 4
    GridMarker = 5
    Jack = 6
    SectionLine = 7
    TendonAnchor = 8
    TendonJack = 9
    TendonJack2 = 10
End Enum

Public Enum UserInterfaceLevels
    Advance = 0
    Basic = 1
End Enum

Public Enum UserInterfaceStyle
    XP = 0
End Enum

Public Enum UserResponseTypes
    None = 0
    OK = 1
    Cancel = 2
    Ignore = 3
End Enum

Public Enum VerAlignTypes
    None = 0
    Mid = 1
    Bot = 2
    Top = 3
    FullAuto = 4
    OutBot = 5
    OutTop = 6
    ''' <summary>
    ''' Bot (2) and Bottom (7) are separate members with different values, so a test for one does
    ''' not match the other. Mid is 1 here as in HorAlignTypes.
    ''' </summary>
    Bottom = 7
    Low = 8
End Enum

Public Enum VIEW_TAGS
    DefaultTag = 0
End Enum

Public Enum ViewPlanes
    XY = 0
    YZ = 1
End Enum

Public Enum ViewTagTypes
    ObjectType = 0
End Enum

Public Enum ViwCapTypes
    CircleScale = 0
End Enum

Public Enum WallColLocationTypes
    Below = 0
    Above = 1
End Enum

Public Enum WallDesignTypes
    SDSection = 0
    Uniform = 1
End Enum

Public Enum WallDetQuadTypes
    Pier = 0
    Spandral = 1
End Enum

Public Enum WallEdgeLocations
    AtStart = 0
    AtEnd = 1
    ''' <summary>
    ''' Above is 2 here but 1 in WallColLocationTypes.
    ''' </summary>
    Above = 2
End Enum

Public Enum WallPanelEdgeTypes
    Closed = 0
    Continuous = 1
    Junction = 2
End Enum

Public Enum WorkUnitTypes
    Metric = 0
    US = 1
    MetricM = 2
    SI = 3
    SIM = 4
    USFt = 5
End Enum

Public Enum XMLLineTypes
    ''' <summary>
    ''' Attributes is 0 and None is 4, so an unset field reads as Attributes rather than None.
    ''' </summary>
    Attributes = 0
    NodeEnd = 1
    NodeStart = 2
    ValPair = 3
    None = 4
End Enum

Public Enum XSBarPointerTypes
    Simple = 0
End Enum
