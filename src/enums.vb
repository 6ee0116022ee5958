''' <summary>
''' An unassigned field holds 0, which reads as Required.
''' </summary>
Public Enum AstProfileTypes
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
    MainUnits = 1
    RebarSet = 2
    RebarMarkType = 3
    BarMarkNumbSep = 4
    BarMarkMarkSep = 5
    BarMarkSpacingSep = 6
    Length = 7
    Sections = 8
    BarSpacing = 9
    Force = 10
    BarDimension = 11
    BarLength = 12
    SlabArea = 13
    ConcVolume = 14
    SteelWt = 15
    FormatM = 16
    FormatCm = 17
    FormatMm = 18
    FormatFt = 19
    FormatIn = 20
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
    ClrRedLight = 8421631
    clrRed = 255
    ClrRedDark = 191
    ClrYellowLight = 8454143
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
    ClrCyan = 16776960
    ClrCyanDark = 16760576
    ClrSeaLight = 12582720
    ClrSea = 12566336
    ClrSeaDark = 12550208
    clrWhite = 16777215
End Enum

Public Enum CoordinateTypes
    Model = 0
    Projected = 1
    Device = 2
End Enum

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
End Enum

''' <summary>
''' Values run 0 to 58 without gaps. DetPrintDrawing (20) and DetPrintDrawings (48) are distinct
''' members, as are DetExportDrawing (21) and DetExportDrawings (35).
''' </summary>
Public Enum DetPrefOptsMain
    Main = 0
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
