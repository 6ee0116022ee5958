Option Compare Text
Option Explicit On

Imports CSICDDrawDLL.ZENLELIX_Drafting
Imports CSICDDrawDLL

''' <summary>
''' Holds the units chosen for each kind of quantity. UpdateFromPrefs reads some of them from
''' the unit preferences and derives the rest from the force, section and length units.
''' </summary>
Public Structure sDOItemUnits
    Implements iDetPrefStructure
    'basic units
    Public Length As BasicUnitTypes
    Public XSSize As BasicUnitTypes
    Public RebarDia As BasicUnitTypes
    Public BarSpacing As BasicUnitTypes

    Public AreaSteel As BasicUnitTypes
    Public StressF As BasicUnitTypes
    Public StressL As BasicUnitTypes
    Public MomentF As BasicUnitTypes
    Public MomentL As BasicUnitTypes
    Public BarLength As BasicUnitTypes
    Public Area As BasicUnitTypes
    Public Volume As BasicUnitTypes
    Public Weight As BasicUnitTypes
    Public BarDim As BasicUnitTypes
    Public AstPerL As BasicUnitTypes
    Public Force As BasicUnitTypes

    'BOQ
    Public BOQLength As BasicUnitTypes
    Public BOQArea As BasicUnitTypes
    Public BOQVol As BasicUnitTypes
    Public BOQWeight As BasicUnitTypes
    Public BOQWPerL As BasicUnitTypes
    Public BOQWPerA As BasicUnitTypes
    Public BOQWPerV As BasicUnitTypes

    'derived
    Public Stress As BasicUnitTypes
    Public Moment As BasicUnitTypes  'only in FTIn

    Public Function UpdateFromPrefs() As FunctionResponse
        Length = FindUnitType(DetDimensionUnitMain.Length)
        XSSize = FindUnitType(DetDimensionUnitMain.Sections)
        BarSpacing = FindUnitType(DetDimensionUnitMain.BarSpacing)
        Force = FindUnitType(DetDimensionUnitMain.Force)
        Area = FindUnitType(DetDimensionUnitMain.SlabArea)
        Volume = FindUnitType(DetDimensionUnitMain.ConcVolume)
        Weight = FindUnitType(DetDimensionUnitMain.SteelWt)
        ' Weight and BOQWeight come from the same SteelWt preference.
        BOQWeight = FindUnitType(DetDimensionUnitMain.SteelWt)
        BOQLength = FindUnitType(DetDimensionUnitMain.BarLength)

        'derived
        Select Case Force
            ' Stress and moment units are derived from the force unit, not read from
            ' preferences. For example, Force = MTon gives stress in Kilogram per Centimeter
            ' and moment in MTon by Meter. A force unit not listed here leaves the four fields
            ' holding whatever they held before.
            Case BasicUnitTypes.Kilogram
                StressF = BasicUnitTypes.Kilogram
                StressL = BasicUnitTypes.Centimeter
                MomentF = BasicUnitTypes.Kilogram
                MomentL = BasicUnitTypes.Centimeter

            Case BasicUnitTypes.MTon
                StressF = BasicUnitTypes.Kilogram
                StressL = BasicUnitTypes.Centimeter
                MomentF = BasicUnitTypes.MTon
                MomentL = BasicUnitTypes.Meter

            Case BasicUnitTypes.Newton, BasicUnitTypes.KiloNewton
                StressF = BasicUnitTypes.Newton
                StressL = BasicUnitTypes.Millimeter
                MomentF = BasicUnitTypes.KiloNewton
                MomentL = BasicUnitTypes.Meter

            Case BasicUnitTypes.Pound
                StressF = BasicUnitTypes.Pound
                StressL = BasicUnitTypes.Inch
                MomentF = BasicUnitTypes.Pound
                MomentL = BasicUnitTypes.Inch

            Case BasicUnitTypes.Kip
                StressF = BasicUnitTypes.Kip
                StressL = BasicUnitTypes.Inch
                MomentF = BasicUnitTypes.Kip
                MomentL = BasicUnitTypes.Foot

            Case BasicUnitTypes.Ton
                StressF = BasicUnitTypes.Ton
                StressL = BasicUnitTypes.Inch
                MomentF = BasicUnitTypes.Ton
                MomentL = BasicUnitTypes.Foot
        End Select

        ' Bar diameter and steel area follow the section unit. Meter sections still give bar
        ' diameters in Millimeter and steel areas in Centimeter. A unit not listed here leaves
        ' the previous values.
        Select Case XSSize
            Case BasicUnitTypes.Millimeter
                RebarDia = BasicUnitTypes.Millimeter
                AreaSteel = BasicUnitTypes.Millimeter
                AstPerL = BasicUnitTypes.Millimeter

            Case BasicUnitTypes.Centimeter
                RebarDia = BasicUnitTypes.Centimeter
                AreaSteel = BasicUnitTypes.Centimeter
                AstPerL = BasicUnitTypes.Centimeter

            Case BasicUnitTypes.Meter
                RebarDia = BasicUnitTypes.Millimeter
                AreaSteel = BasicUnitTypes.Centimeter
                AstPerL = BasicUnitTypes.Centimeter

            Case BasicUnitTypes.Inch, BasicUnitTypes.Foot
                RebarDia = BasicUnitTypes.Inch
                AreaSteel = BasicUnitTypes.Inch
                AstPerL = BasicUnitTypes.Inch
        End Select

        ' This must run after Length is assigned above, or bar lengths would take the earlier
        ' length unit.
        BarLength = Length
        BarDim = Length

    End Function

    Private Function FindUnitType(ByVal inEnum As DetDimensionUnitMain) As BasicUnitTypes
        Dim stRet As String
        ' Option Compare Text makes these string cases case-insensitive, so "kn" and "KN" both
        ' match. A value matching no case falls out of the Select, and the function returns
        ' the default BasicUnitTypes value (the member equal to 0).
        stRet = cAppDet.PrefSets.GetPrefValUnitMain(inEnum).ToString
        Select Case stRet
            Case "Foot", "Feet" : Return BasicUnitTypes.Foot
            Case "Inch", "Inches" : Return BasicUnitTypes.Inch
            Case "Millimeter" : Return BasicUnitTypes.Millimeter
            Case "Centimeter" : Return BasicUnitTypes.Centimeter
            Case "Meter" : Return BasicUnitTypes.Meter
            Case "Pound", "lb" : Return BasicUnitTypes.Pound
            Case "Kip" : Return BasicUnitTypes.Kip
            Case "TonLong", "Ton" : Return BasicUnitTypes.Ton
            Case "Newton" : Return BasicUnitTypes.Newton
            Case "KilloNewton", "KiloNewton", "Kn" : Return BasicUnitTypes.KiloNewton
            Case "Killogram", "Kilogram", "Kg" : Return BasicUnitTypes.Kilogram
            Case "MTon" : Return BasicUnitTypes.MTon
        End Select

    End Function

    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits

    End Sub

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets

    End Sub

    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards

    End Sub
End Structure

''' <summary>
''' Factors from one set of item units to another, one per kind of quantity (value in the target
''' units = value * factor). cWorkUnitsZENLELIX computes them.
''' </summary>
Public Structure sDOUnitFactors
    Public Length As Double
    Public XSSize As Double
    Public RebarDia As Double
    Public BarSpacing As Double
    Public AreaSteel As Double
    Public Stress As Double
    Public Moment As Double
    Public Area As Double
    Public BarLength As Double
    Public Volume As Double
    Public Weight As Double
    Public BarDim As Double
    Public AstPerL As Double
    Public Force As Double
    Public BOQLength As Double
    Public BOQArea As Double
    Public BOQVol As Double
    Public BOQWeight As Double
    Public BOQWPerL As Double
    Public BOQWPerA As Double
    Public BOQWPerV As Double
End Structure

''' <summary>
''' Model to drawing units, drawing to model units, and unit system A to B (for a change of the
''' main units).
''' </summary>
Public Structure sDOUnitConvertors
    Public ModelToDrg As sDOUnitFactors
    Public DrgToModel As sDOUnitFactors
    Public FromAToB As sDOUnitFactors
End Structure

''' <summary>
''' Decimal places per length unit and digit grouping for displayed numbers.
''' </summary>
Public Structure sDODecimalDisplay
    Public DecimalDigitM As Integer
    Public DecimalDigitCM As Integer
    Public DecimalDigitMM As Integer
    Public DecimalDigitFt As Integer
    Public DecimalDigitIn As Integer
    Public UseGroup As Boolean
    Public GroupDigit As Integer
    Public GroupSymb As String
End Structure

''' <summary>
''' Metric dimension display settings. The Unit symbols are the Basic symbols, upper-cased when
''' the UCase preference is set.
''' </summary>
Public Structure sDOMetricDisplay
    Public DecDisplay As sDODecimalDisplay
    Public ShowSymbols As Boolean

    Public UnitSymbolM As String
    Public UnitSymbolCM As String
    Public UnitSymbolMM As String

    Public BasicSymbolM As String
    Public BasicSymbolCM As String
    Public BasicSymbolMM As String

    Public BarSpacingRound As String
    Public LengthRound As Double

    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        DecDisplay.DecimalDigitM = inPref.Item(DetDimensionFormatMetric.DigitsM.ToString)
        DecDisplay.DecimalDigitCM = inPref.Item(DetDimensionFormatMetric.DigitsCM.ToString)
        DecDisplay.DecimalDigitMM = inPref.Item(DetDimensionFormatMetric.DigitsMM.ToString)
        DecDisplay.UseGroup = inPref.Item(DetDimensionFormatMetric.GroupByThousands.ToString)
        ShowSymbols = inPref.Item(DetDimensionFormatMetric.ShowSymbolMetric.ToString)
        BarSpacingRound = inPref.Item(DetDimensionFormatMetric.BarSpRoundMetric.ToString)

        ' BasicSymbolM, BasicSymbolCM and BasicSymbolMM are not set here; InitializeDimFormats
        ' fills them at the start (mDetailing.InitializeForActivation).
        If inPref.Item(DetDimensionFormatMetric.UCase.ToString) Then
            UnitSymbolM = BasicSymbolM.ToUpper
            UnitSymbolCM = BasicSymbolCM.ToUpper
            UnitSymbolMM = BasicSymbolMM.ToUpper
        Else
            UnitSymbolM = BasicSymbolM
            UnitSymbolCM = BasicSymbolCM
            UnitSymbolMM = BasicSymbolMM
        End If

    End Function

End Structure

''' <summary>
''' Feet-and-inch dimension display settings read from the imperial format preferences.
''' </summary>
Public Structure sDOFTInDisplay
    Public DecDisplay As sDODecimalDisplay
    Public UseDecDisplay As Boolean

    Public InFractOf As Int32   'e.g. 16 for 3/16"
    Public FtSymbol As String
    Public FtSeperator As String
    Public InSymbol As String
    Public MaxInch As Double
    Public ShowSymbols As Boolean
    Public BarSpacingRound As String
    Public LengthRound As Double

    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        DecDisplay.DecimalDigitFt = inPref.Item(DetDimensionFormatImperial.DigitsFt.ToString)
        DecDisplay.DecimalDigitIn = inPref.Item(DetDimensionFormatImperial.DigitsIn.ToString)
        UseDecDisplay = inPref.Item(DetDimensionFormatImperial.UseDecimal.ToString)
        FtSymbol = inPref.Item(DetDimensionFormatImperial.FtSymbol.ToString)
        FtSeperator = inPref.Item(DetDimensionFormatImperial.Separator.ToString)
        InSymbol = inPref.Item(DetDimensionFormatImperial.InSymbol.ToString)
        InFractOf = inPref.Item(DetDimensionFormatImperial.InchFraction.ToString)
        MaxInch = inPref.Item(DetDimensionFormatImperial.MaxInch.ToString)
        ShowSymbols = inPref.Item(DetDimensionFormatImperial.ShowSymbol.ToString)
        BarSpacingRound = inPref.Item(DetDimensionFormatImperial.BarSpRound.ToString)
    End Function

End Structure

''' <summary>
''' Groups the metric and imperial display formats so both can be refreshed in one call.
''' </summary>
Public Structure sDODimDispFormat
    Public DispMetric As sDOMetricDisplay
    Public DispImp As sDOFTInDisplay
    Public ShowAllSymbols As Boolean


    Public Function UpdateFromPrefs() As FunctionResponse
        ' Metric and imperial formats are both read from the same combined preference, so both
        ' stay current whichever unit system is active.
        DispMetric.UpdateFromPrefs(cAppDet.PrefSets.Gen.GetMainPreference(DetPrefOptsMain.DetDimUnitFormatCombined))
        DispImp.UpdateFromPrefs(cAppDet.PrefSets.Gen.GetMainPreference(DetPrefOptsMain.DetDimUnitFormatCombined))

    End Function
End Structure

''' <summary>
''' Holds common Drawing setup information for Detailer Drafting
''' </summary>
Partial Public Structure sDODrawingSetup

#Region "Properties"

    ''' <summary>Units used in Drawing</summary>
    Public DrgUnits As String
    Public DrgSizeUnits As String
    ''' <summary>index in cDrgSizes arrays of current Drawing Size</summary>
    Public DrgSizesID As Int32
    ''' <summary>Orientation of current drawing</summary>
    Public DrgSizeID As Int32
    ''' <summary>Scale of the drawing</summary>
    ''' <remarks> The size of model in Drawing = model size * Scale Factor</remarks>
    Public ScaleFactor As Double
    ''' <summary>index into a list of drawing scales indicated by cDrgSZ.DrgScalesXX</summary>
    Public DrgScalesID As Int32
    ''' <summary>unique ID that can be used to interact with the ListBox</summary>
    Public DrgScaleID As Int32

    ''' <summary>Drawing Margins</summary>
    Public Margins As sMargins2D
    ''' <summary>Basic Text Height</summary>
    Public BasicTextH As Double
    ''' <summary>Basic symbol size</summary>
    Public BasicSymbH As Double
    Public BasicLineTh As Double

    Public ShowBackground As Boolean
    Public ShowBorder As Boolean
    Public ShowTitleBlock As Boolean

    Public TitleBlockHt As Double
    Public TitleBlockWid As Double
    Public TitleBlockStyle As CSICDDrawingSettings.StdTitleBlockStyles

    Public ImportedTitle As Boolean
    Public ImportedTitleView As sView2D
    Public ImportedClinetArea As sRectangle2D

    Public LogoFile As String

    Public DrgNoPrefix As String
    Public XMLTag As String

#End Region

    ''' <summary>
    ''' Sets intital values
    ''' </summary>
    Public Sub New(ByVal inDef As Double)
        ' inDef is not read. A Structure cannot declare a parameterless Sub New, so an
        ' argument is needed to run this initialization from the present work units.
        InitializeForUnits(cApp.WorkUnits.PresentUnits)

    End Sub

    ''' <summary>
    ''' Sets the sheet and scale lists, sheet size and basic text, symbol and line sizes for a unit
    ''' code (eDataBaseUnits): codes 1 to 4 are US, any other is metric. Sizes are held in inches
    ''' either way, as cAppDet.SetDetUnitsDefaults sets them.
    ''' </summary>
    Public Sub InitializeForUnits(ByVal inUnitCode As Integer)
        Select Case inUnitCode
            Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
                DrgUnits = "in"
                DrgSizeUnits = "in"
                DrgSizesID = 3 'ANSI Engineering
                DrgSizeID = 4 'D
                DrgScalesID = 3 'US Architectural
                DrgScaleID = 3 '1/8''=1'-0''
                ScaleFactor = 96
                BasicTextH = 0.12
                BasicSymbH = 0.06
                BasicLineTh = 0.008
                Margins.Left = 0.75
                Margins.Right = 0.75
                Margins.Top = 0.75
                Margins.Bottom = 0.75
                TitleBlockWid = 4.5
                TitleBlockHt = 1.5
            Case Else
                DrgUnits = "mm"
                DrgSizeUnits = "mm"
                DrgSizesID = 2 'Metric (ISO)
                DrgSizeID = 4 'A1
                DrgScalesID = 2 'Metric
                DrgScaleID = 6 '1:100
                ScaleFactor = 100
                BasicTextH = 3 / 25.4
                BasicSymbH = 1.5 / 25.4
                BasicLineTh = 0.25 / 25.4
                Margins.Left = 20 / 25.4
                Margins.Right = 20 / 25.4
                Margins.Top = 20 / 25.4
                Margins.Bottom = 20 / 25.4
                TitleBlockWid = 12 / 2.54
                TitleBlockHt = 4 / 2.54
        End Select
        ShowBorder = True
        ShowTitleBlock = True
        DrgNoPrefix = "S-"
        XMLTag = "DrawingSetup"
    End Sub

    ''' <summary>
    ''' Reinitializes drawing setup information when project standards change
    ''' </summary>
    Public Sub InitializeForStandards(ByVal inStandards As DetStandards)

    End Sub

    ''' <summary>
    ''' Returns the current drawing width including margins
    ''' </summary>
    Public Function GetWidth() As Double
        ' DrgSizesID selects the sheet size and DrgSizeID selects the orientation.
        Return cAppDet.DrgSizes.GetDrawingWidth(DrgSizesID, DrgSizeID)
    End Function

    ''' <summary>
    ''' Returns the current drawing height including margins
    ''' </summary>
    Public Function GetHeight() As Double
        Return cAppDet.DrgSizes.GetDrawingHeight(DrgSizesID, DrgSizeID)
    End Function

    ''' <summary>
    ''' Returns the current drawing client area up to border inside margin
    ''' </summary>
    Public Function GetNetWidth() As Double
        ' For example, a width of 420 with left margin 20 and right margin 10 gives 390.
        Return GetWidth() - Margins.Left - Margins.Right
    End Function

    ''' <summary>
    ''' Returns the current drawing client area up to border inside margin
    ''' </summary>
    Public Function GetNetHeight() As Double
        Return GetHeight() - Margins.Top - Margins.Bottom
    End Function

    ''' <summary>
    ''' returns text height in Model Units for given text size in Drawing Units
    ''' </summary>
    Public Function TextSizeInModelUnits(ByVal inTextSize As Double) As Double
        ' inTextSize 10 equals one basic text height. For example, BasicTextH 2.5, ScaleFactor
        ' 50 and size 10 give 125 model units.
        Return BasicTextH * ScaleFactor * inTextSize / 10
    End Function

    ''' <summary>
    ''' Returns standard symbol size in model unit units
    ''' </summary>
    Public Function SymbolSizeInModelUnits() As Double
        Return BasicSymbH * ScaleFactor
    End Function

    ''' <summary>
    ''' Returns standard symbol size in model unit units
    ''' </summary>
    Public Function SymbolSizeInModelUnits(ByVal inScaleFact As Double) As Double
        Return BasicSymbH * inScaleFact
    End Function


    ''' <summary>
    ''' returns text length in Model Units for given text size in Drawing Units and number of characters
    ''' </summary>
    Public Function TextLengthInModelUnits(ByVal inTextSize As Double, ByVal inNChr As Integer) As Double
        ' Each character is taken as wide as the text is high. Four characters at size 10 with
        ' the same settings give 500.
        Return BasicTextH * ScaleFactor * inNChr * inTextSize / 10
    End Function

    ''' <summary>
    ''' returns size of standard call out in Model Units
    ''' </summary>
    Public Function CallOutSizeInModelUnits() As Double
        ' This overload ignores BasicSymbH and ScaleFactor and always returns 6.
        Return 6
    End Function

    ''' <summary>
    ''' returns size of standard call out in Model Units
    ''' </summary>
    Public Function CallOutSizeInModelUnits(ByVal inScale As Double) As Double
        ' The callout is three symbol sizes. For example, BasicSymbH 2 at scale 50 gives 300.
        Return BasicSymbH * inScale * 3
    End Function

    ''' <summary>
    ''' returns size of standard Gap in Model Units
    ''' </summary>
    Public Function TextGapInModelUnits() As Double
        ' The gap is one basic text height at the current scale.
        Return TextSizeInModelUnits(10)
    End Function

    ''' <summary>
    ''' This function returns the formatted drawing number given the key
    ''' </summary>
    Public Function FormatDrawingNumber(ByVal inID As Int32) As String
        Dim strRet As String = ""
        Dim strFormat As String = ""
        Dim lCount As Int32

        lCount = cAppDet.Drawings.Count

        ' The width depends on how many drawings exist, not on inID. With fewer than 99
        ' drawings, ID 7 gives "07"; otherwise it gives "007". Format never truncates, so ID
        ' 123 gives "123" either way.
        If lCount < 99 Then strFormat = "0#" Else strFormat = "00#"
        strRet = DrgNoPrefix & Format(inID, strFormat)

        Return strRet
    End Function

    Public Function GetDrawingNumberWithoutFormat(ByVal inName As String) As Integer
        'parse number and return value
        Dim lVal As Int32

        Try
            ' Any text before the first occurrence of the prefix is ignored. With prefix "D",
            ' "AD07" gives 7. When the prefix is empty or not found, the whole name must be
            ' numeric. Any conversion failure, including an empty name, returns 0.
            If Not (DrgNoPrefix = "") And Not (inName = "") Then
                Dim iChrNameLen As Integer = inName.Length
                Dim iChrNameIndex As Integer = inName.IndexOf(DrgNoPrefix)
                Dim lSLen As Int32 = DrgNoPrefix.Length
                If iChrNameIndex >= 0 Then
                    lVal = CInt(inName.Substring(iChrNameIndex + lSLen, iChrNameLen - (lSLen + iChrNameIndex)))
                Else
                    lVal = CInt(inName)
                End If
            Else
                lVal = CInt(inName)
            End If

        Catch ex As Exception
            lVal = 0
        End Try

        Return lVal

    End Function

    ''' <summary>
    ''' An unparseable name counts as 0, so the next number is 1, formatted with the prefix.
    ''' </summary>
    Public Function GetNextFormatedDrawingNumber(ByVal inName As String) As String
        'parse number and return value

        Return FormatDrawingNumber(GetDrawingNumberWithoutFormat(inName) + 1)

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Int32, _
    ByVal inXMLTag As String) As Boolean

        ' The tag actually used is kept in XMLTag, and an empty tag falls back to
        ' "DrawingSetup". WriteNodeEnd below relies on the same value to close the node.
        XMLTag = inXMLTag

        If XMLTag = "" Then XMLTag = "DrawingSetup"

        inFile.WriteNodeStart(XMLTag, inTabs)
        inFile.WriteValueLine("DrgUnits", DrgUnits, inTabs + 1)
        inFile.WriteValueLine("DrgSizeUnits", DrgSizeUnits, inTabs + 1)
        inFile.WriteValueLine("DrgSizesID", DrgSizesID, inTabs + 1)
        inFile.WriteValueLine("DrgSizeID", DrgSizeID, inTabs + 1)
        inFile.WriteValueLine("ScaleFactor", ScaleFactor, inTabs + 1)
        inFile.WriteValueLine("DrgScalesID", DrgScalesID, inTabs + 1)
        inFile.WriteValueLine("DrgScaleID", DrgScaleID, inTabs + 1)
        inFile.WriteValueLine("TextH", cApp.DblToStr(BasicTextH), inTabs + 1)
        inFile.WriteValueLine("SymbH", cApp.DblToStr(BasicSymbH), inTabs + 1)
        inFile.WriteValueLine("LineTh", cApp.DblToStr(BasicLineTh), inTabs + 1)
        inFile.WriteValueLine("ShowBackground", ShowBackground, inTabs + 1)
        inFile.WriteValueLine("ShowBorder", ShowBorder, inTabs + 1)
        inFile.WriteValueLine("ShowTitle", ShowTitleBlock, inTabs + 1)

        inFile.WriteValueLine("DrgNoPrefix", DrgNoPrefix, inTabs + 1)
        inFile.WriteValueLine("TitleBlockHt", TitleBlockHt, inTabs + 1)
        inFile.WriteValueLine("TitleBlockWid", TitleBlockWid, inTabs + 1)
        inFile.WriteValueLine("TitleBlockStyle", TitleBlockStyle.ToString, inTabs + 1)
        inFile.WriteValueLine("LogoFile", LogoFile, inTabs + 1)
        Margins.WriteAttributesToXML(inFile, inTabs + 1, "Margins")
        ' The three imported-title entries are written only when ImportedTitle is True. Files
        ' saved without an imported title carry none of them.
        If ImportedTitle = True Then
            inFile.WriteValueLine("ImportedTitle", ImportedTitle.ToString, inTabs + 1)
            ' The view's tag is set before writing so its node is named ImportedTitleView,
            ' whatever tag it held before.
            ImportedTitleView.XMLTag = "ImportedTitleView"
            ImportedTitleView.WriteToXML(inFile, inTabs + 1)
            ImportedClinetArea.WriteAttributesToXML(inFile, inTabs + 1, "ImportedClinetArea")
        End If

        inFile.WriteNodeEnd(XMLTag, inTabs)
    End Function


End Structure
