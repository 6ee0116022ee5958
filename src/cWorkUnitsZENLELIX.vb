' Converts values between a model's unit system, a kip-inch database system and the detailing
' display units, and turns them into display text or back into numbers. InitializeUnits fills
' per-system name and factor tables that CalculateUnitsFactors divides into present-to-database
' ratios. A second set of coefficient tables (ComputeLengthConverionFactor and its relatives)
' fills the ModelToDrg, DrgToModel and FromAToB records in a preferences structure. The
' ConvertUnit… functions later read those factors back from cAppDet.PrefMain.Units, so the
' Compute… subs must run first or every conversion uses whatever the preferences already hold.
' Text output goes through FormatDimension, which takes decimals, grouping and symbols from
' DimFormats, or builds feet-inch-fraction text for imperial units when decimal display is off.
#Region " Imports "

Imports SelteVo.cGlobals

#End Region

''' <summary>
''' Overrides the CWorkUnits conversion and formatting members. The constructor fixes the database,
''' present and design-code systems all to kip-inch, so the ratios from CalculateUnitsFactors are
''' all 1 until one of those systems is changed.
''' </summary>
Public Class cWorkUnitsZENLELIX
    Inherits CWorkUnits

    ' ZENLELIX DataBase is in Kip-Inch Units..

#Region "Local DataMembers..."

    ''' <summary>
    ''' The arrays below are declared with upper bound MaxUnits, so they hold indexes 0 to 16, and
    ''' every eDataBaseUnits value used to index them must be 16 or less.
    ''' </summary>
    Private Const MaxUnits As Short = 16

    ''' <summary>
    ''' Ratios of the present system's factor to the database system's factor, set only by
    ''' CalculateUnitsFactors. With present KN-m and database Kip-in, Force = 0.004448222 / 0.001 =
    ''' 4.448222 and ULength = 0.0254 / 1 = 0.0254.
    ''' </summary>
    Private Force, ULength, Temperature As Double
    ''' <summary>
    ''' Second, third and fourth powers of ULength for area, volume and fourth-power quantities,
    ''' kept so callers need not recompute them.
    ''' </summary>
    Private Length2, Length3, Length4 As Double
    ''' <summary>
    ''' Compound ratios built from Force and ULength: force times length, and force over length to
    ''' the first through fourth power.
    ''' </summary>
    Private FtimesL, FoverL, FoverL2, FoverL3, FoverL4 As Double
    ''' <summary>
    ''' Design-code-to-database ratios. ANI is a length ratio; ANP starts as a force ratio and is
    ''' then divided by ANI squared, so it ends up as a force-per-area ratio.
    ''' </summary>
    Private ANI, ANP As Double
    ''' <summary>
    ''' Label text and scale factor for reinforcement area and area per length, chosen in
    ''' CalculateUnitsFactors.
    ''' </summary>
    Private RebarString, RebarPerLengthString As String
    Private RebarFactor, RebarPerLengthFactor As Double
    ''' <summary>
    ''' Unit name and factor tables, indexed by eDataBaseUnits value and filled by InitializeUnits.
    ''' Each factor is the value of one base unit (lb for force, inch for length) in that system, so
    ''' the ratio of two entries converts between the two systems.
    ''' </summary>
    Private ForceUnitName(MaxUnits) As String
    Private LengthUnitName(MaxUnits) As String
    Private ForceFactors(MaxUnits) As Double
    Private LengthFactors(MaxUnits) As Double
    Private TemperatureFactors(MaxUnits) As Double


    'Technical Data
    Private DBUnitless As String
    ''' <summary>
    ''' Fixed labels for quantities with no force or length dimension. They are set at the end of
    ''' InitializeUnits.
    ''' </summary>
    Private DBAngles As String
    Private DBTextIn As String  'Text
    Private DBFrequency As String
    Private DBSec As String

    Private GettingUnitsOnly As Boolean

#End Region

#Region " Initialization"
    ''' <summary>
    ''' InitializeUnits must run before CalculateUnitsFactors, because the factor tables read there
    ''' are all zero until it runs. The constructor does not call CalculateUnitsFactors, so Force,
    ''' ULength and the other ratios stay zero until a caller does.
    ''' </summary>
    Public Sub New()

        InitializeUnits()

        DataBaseUnits = eDataBaseUnits.Eng_kip_in
        PresentUnits = eDataBaseUnits.Eng_kip_in
        DesignCodeUnits = eDataBaseUnits.Eng_kip_in

    End Sub

    ''' <summary>
    ''' Fills the display name, force name, length name and three factor tables for all sixteen unit
    ''' systems. Each entry is a plain assignment, so calling it again leaves the same values.
    ''' </summary>
    Public Sub InitializeUnits()
        UnitsNames(eDataBaseUnits.Eng_lb_in) = "lb-in"
        UnitsNames(eDataBaseUnits.Eng_lb_ft) = "lb-ft"
        UnitsNames(eDataBaseUnits.Eng_Kip_in) = "Kip-in"
        UnitsNames(eDataBaseUnits.Eng_Kip_ft) = "Kip-ft"

        UnitsNames(eDataBaseUnits.Met_KN_mm) = "KN-mm"
        UnitsNames(eDataBaseUnits.Met_KN_m) = "KN-m"
        UnitsNames(eDataBaseUnits.Met_Kgf_mm) = "Kgf-mm"
        UnitsNames(eDataBaseUnits.Met_Kgf_m) = "Kgf-m"
        UnitsNames(eDataBaseUnits.Met_N_mm) = "N-mm"
        UnitsNames(eDataBaseUnits.Met_N_m) = "N-m"
        UnitsNames(eDataBaseUnits.Met_Ton_mm) = "Ton-mm"
        UnitsNames(eDataBaseUnits.Met_Ton_m) = "Ton-m"


        UnitsNames(eDataBaseUnits.MetAlt_KN_cm) = "KN-cm"
        UnitsNames(eDataBaseUnits.MetAlt_Kgf_cm) = "Kgf-cm"
        UnitsNames(eDataBaseUnits.MetAlt_N_cm) = "N-cm"
        UnitsNames(eDataBaseUnits.MetAlt_Ton_cm) = "Ton-cm"

        ' Systems that differ only in length unit share a force name, so the lb-in and lb-ft
        ' entries both read "LB".
        ForceUnitName(eDataBaseUnits.Eng_lb_in) = "LB"
        ForceUnitName(eDataBaseUnits.Eng_lb_ft) = "LB"
        ForceUnitName(eDataBaseUnits.Eng_Kip_in) = "Kip"
        ForceUnitName(eDataBaseUnits.Eng_Kip_ft) = "Kip"

        ForceUnitName(eDataBaseUnits.Met_KN_mm) = "KN"
        ForceUnitName(eDataBaseUnits.Met_KN_m) = "KN"
        ForceUnitName(eDataBaseUnits.Met_Kgf_mm) = "Kgf"
        ForceUnitName(eDataBaseUnits.Met_Kgf_m) = "Kgf"
        ForceUnitName(eDataBaseUnits.Met_N_mm) = "N"
        ForceUnitName(eDataBaseUnits.Met_N_m) = "N"
        ForceUnitName(eDataBaseUnits.Met_Ton_mm) = "Ton"
        ForceUnitName(eDataBaseUnits.Met_Ton_m) = "Ton"

        ForceUnitName(eDataBaseUnits.MetAlt_KN_cm) = "KN"
        ForceUnitName(eDataBaseUnits.MetAlt_Kgf_cm) = "Kgf"
        ForceUnitName(eDataBaseUnits.MetAlt_N_cm) = "N"
        ForceUnitName(eDataBaseUnits.MetAlt_Ton_cm) = "Ton"

        LengthUnitName(eDataBaseUnits.Eng_lb_in) = "IN"
        LengthUnitName(eDataBaseUnits.Eng_lb_ft) = "FT"
        LengthUnitName(eDataBaseUnits.Eng_Kip_in) = "IN"
        LengthUnitName(eDataBaseUnits.Eng_Kip_ft) = "FT"

        LengthUnitName(eDataBaseUnits.Met_KN_mm) = "mm"
        LengthUnitName(eDataBaseUnits.Met_KN_m) = "m"
        LengthUnitName(eDataBaseUnits.Met_Kgf_mm) = "mm"
        LengthUnitName(eDataBaseUnits.Met_Kgf_m) = "m"
        LengthUnitName(eDataBaseUnits.Met_N_mm) = "mm"
        LengthUnitName(eDataBaseUnits.Met_N_m) = "m"
        LengthUnitName(eDataBaseUnits.Met_Ton_mm) = "mm"
        LengthUnitName(eDataBaseUnits.Met_Ton_m) = "m"

        LengthUnitName(eDataBaseUnits.MetAlt_KN_cm) = "cm"
        LengthUnitName(eDataBaseUnits.MetAlt_Kgf_cm) = "cm"
        LengthUnitName(eDataBaseUnits.MetAlt_N_cm) = "cm"
        LengthUnitName(eDataBaseUnits.MetAlt_Ton_cm) = "cm"


        ' Force factors relative to the lb systems, whose entry is 1. For example, a force of 1000
        ' in an lb system becomes 1000 × 0.001 / 1 = 1 in a Kip system through the ratio taken in
        ' CalculateUnitsFactors.
        ForceFactors(eDataBaseUnits.Eng_lb_in) = 1  'LB-IN
        ForceFactors(eDataBaseUnits.Eng_lb_ft) = 1  'LB-FT
        ForceFactors(eDataBaseUnits.Eng_Kip_in) = 0.001
        ForceFactors(eDataBaseUnits.Eng_Kip_ft) = 0.001

        ForceFactors(eDataBaseUnits.Met_KN_mm) = 0.004448222
        ForceFactors(eDataBaseUnits.Met_KN_m) = 0.004448222
        ForceFactors(eDataBaseUnits.Met_Kgf_mm) = 0.4535924
        ForceFactors(eDataBaseUnits.Met_Kgf_m) = 0.4535924
        ForceFactors(eDataBaseUnits.Met_N_mm) = 4.448222
        ForceFactors(eDataBaseUnits.Met_N_m) = 4.448222
        ForceFactors(eDataBaseUnits.Met_Ton_mm) = 0.0004535924
        ForceFactors(eDataBaseUnits.Met_Ton_m) = 0.0004535924

        ForceFactors(eDataBaseUnits.MetAlt_KN_cm) = 0.004448222
        ForceFactors(eDataBaseUnits.MetAlt_Kgf_cm) = 0.4535924
        ForceFactors(eDataBaseUnits.MetAlt_N_cm) = 4.448222
        ForceFactors(eDataBaseUnits.MetAlt_Ton_cm) = 0.0004535924

        ' Length factors relative to the inch systems, whose entry is 1. The foot entry is
        ' approximately 1/12, the same ratio ConvertToModelUnits writes as 1 / 12, so a length of
        ' 120 in becomes 120 × 0.0833… ≈ 10 in a foot system.
        LengthFactors(eDataBaseUnits.Eng_lb_in) = 1
        LengthFactors(eDataBaseUnits.Eng_lb_ft) = 0.0833333358168602

        LengthFactors(eDataBaseUnits.Eng_Kip_in) = 1
        LengthFactors(eDataBaseUnits.Eng_Kip_ft) = 0.0833333358168602

        LengthFactors(eDataBaseUnits.Met_KN_mm) = 25.4
        LengthFactors(eDataBaseUnits.Met_KN_m) = 0.0254
        LengthFactors(eDataBaseUnits.Met_Kgf_mm) = 25.4
        LengthFactors(eDataBaseUnits.Met_Kgf_m) = 0.0254
        LengthFactors(eDataBaseUnits.Met_N_mm) = 25.4
        LengthFactors(eDataBaseUnits.Met_N_m) = 0.0254
        LengthFactors(eDataBaseUnits.Met_Ton_mm) = 25.4
        LengthFactors(eDataBaseUnits.Met_Ton_m) = 0.0254


        LengthFactors(eDataBaseUnits.MetAlt_KN_cm) = 2.54
        LengthFactors(eDataBaseUnits.MetAlt_Kgf_cm) = 2.54
        LengthFactors(eDataBaseUnits.MetAlt_N_cm) = 2.54
        LengthFactors(eDataBaseUnits.MetAlt_Ton_cm) = 2.54

        ' Temperature factors scale temperature differences only. The English systems are 1 and
        ' every metric system holds the same value near 5/9. Absolute temperatures need the offset
        ' applied in ConvertAbsTempUnits.
        TemperatureFactors(eDataBaseUnits.Eng_lb_in) = 1
        TemperatureFactors(eDataBaseUnits.Eng_lb_ft) = 1
        TemperatureFactors(eDataBaseUnits.Eng_Kip_in) = 1
        TemperatureFactors(eDataBaseUnits.Eng_Kip_ft) = 1

        TemperatureFactors(eDataBaseUnits.Met_KN_mm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_KN_m) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_Kgf_mm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_Kgf_m) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_N_mm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_N_m) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_Ton_mm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.Met_Ton_m) = 0.5555555820465088

        TemperatureFactors(eDataBaseUnits.MetAlt_KN_cm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.MetAlt_Kgf_cm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.MetAlt_N_cm) = 0.5555555820465088
        TemperatureFactors(eDataBaseUnits.MetAlt_Ton_cm) = 0.5555555820465088


        DBUnitless = "Unitless"
        DBAngles = "Degrees"
        DBTextIn = "Text"
        DBFrequency = "Cyc/sec"
        DBSec = "Sec"
    End Sub
    ''' <summary>
    ''' Sorts both unit codes into an English group and a metric group. Within one group the value
    ''' passes through unchanged. Metric to English uses 9·T/5 + 32, so 100 gives 212; English to
    ''' metric uses 5·(T − 32)/9, so 212 gives 100. The ByRef arguments are only read.
    ''' </summary>
    Private Function ConvertAbsTempUnits(ByRef AbsTemp As Double, ByRef FromUnits As Integer, ByRef ToUnits As Integer) As Double
        Dim OutAbsTemp As Double
        Dim ErrFlag As Boolean

        ErrFlag = False

        Select Case ToUnits
            Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
                Select Case FromUnits
                    Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
                        OutAbsTemp = AbsTemp
                    Case eDataBaseUnits.Met_KN_mm, eDataBaseUnits.Met_KN_m, eDataBaseUnits.Met_Kgf_mm, eDataBaseUnits.Met_Kgf_m, _
                        eDataBaseUnits.Met_N_mm, eDataBaseUnits.Met_N_m, eDataBaseUnits.Met_Ton_mm, eDataBaseUnits.Met_Ton_m, _
                        eDataBaseUnits.MetAlt_KN_cm, eDataBaseUnits.MetAlt_Kgf_cm, eDataBaseUnits.MetAlt_N_cm, eDataBaseUnits.MetAlt_Ton_cm
                        OutAbsTemp = (9 * AbsTemp / 5) + 32
                    Case Else
                        ErrFlag = True
                End Select
            Case eDataBaseUnits.Met_KN_mm, eDataBaseUnits.Met_KN_m, eDataBaseUnits.Met_Kgf_mm, eDataBaseUnits.Met_Kgf_m, _
                eDataBaseUnits.Met_N_mm, eDataBaseUnits.Met_N_m, eDataBaseUnits.Met_Ton_mm, eDataBaseUnits.Met_Ton_m, _
                eDataBaseUnits.MetAlt_KN_cm, eDataBaseUnits.MetAlt_Kgf_cm, eDataBaseUnits.MetAlt_N_cm, eDataBaseUnits.MetAlt_Ton_cm
                Select Case FromUnits
                    Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
                        OutAbsTemp = 5 * (AbsTemp - 32) / 9
                    Case eDataBaseUnits.Met_KN_mm, eDataBaseUnits.Met_KN_m, eDataBaseUnits.Met_Kgf_mm, eDataBaseUnits.Met_Kgf_m, _
                        eDataBaseUnits.Met_N_mm, eDataBaseUnits.Met_N_m, eDataBaseUnits.Met_Ton_mm, eDataBaseUnits.Met_Ton_m, _
                        eDataBaseUnits.MetAlt_KN_cm, eDataBaseUnits.MetAlt_Kgf_cm, eDataBaseUnits.MetAlt_N_cm, eDataBaseUnits.MetAlt_Ton_cm
                        OutAbsTemp = AbsTemp
                    Case Else
                        ErrFlag = True
                End Select
            Case Else
                ErrFlag = True
        End Select

        ' A code outside both groups shows a message box but still returns. OutAbsTemp was never
        ' assigned on those paths, so the result is 0.
        If ErrFlag = True Then
            Call cApp.ShowMsgBox("Error occurred converting temperature units!")
        End If
        ConvertAbsTempUnits = OutAbsTemp
    End Function

    ''' <summary>
    ''' Reads PresentUnits, DataBaseUnits and DesignCodeUnits from the tables and must be called
    ''' again after any of them changes. With present Kip-ft and database Kip-in: Force = 1, ULength
    ''' ≈ 0.08333, Length2 ≈ 0.006944, FtimesL ≈ 0.08333 and FoverL = 12.
    ''' </summary>
    Public Sub CalculateUnitsFactors()
        Force = ForceFactors(PresentUnits) / ForceFactors(DataBaseUnits)
        ULength = LengthFactors(PresentUnits) / LengthFactors(DataBaseUnits)
        Temperature = TemperatureFactors(PresentUnits) / TemperatureFactors(DataBaseUnits) ''Needed to connect to solid database
        ' Powers are built by repeated multiplication from ULength, so they all follow the same
        ' ratio and stay consistent with it.
        Length2 = ULength * ULength
        Length3 = Length2 * ULength
        Length4 = Length3 * ULength
        FtimesL = Force * ULength
        FoverL = Force / ULength
        FoverL2 = Force / Length2
        FoverL3 = Force / Length3
        FoverL4 = Force / Length4


        ' With design code KN-mm and database Kip-in, ANI = 25.4 / 1 = 25.4, and ANP =
        ' (0.004448222 / 0.001) / 25.4² = 4.448222 / 645.16 ≈ 0.0068948.
        ANI = LengthFactors(DesignCodeUnits) / LengthFactors(DataBaseUnits) ''lengthunits of database in code units
        ANP = ForceFactors(DesignCodeUnits) / ForceFactors(DataBaseUnits)   'forceunits of database in code units
        ANP = ANP / (ANI * ANI)

        Select Case 1 ''mDefaultRebarOptions 
            Case 1
                RebarString = "Sq-in"
                RebarPerLengthString = "Sq-in/ft"
                ' RebarFactor squares the ratio of length-table entry 1 to the database entry.
                ' RebarPerLengthFactor divides that area ratio by the length ratio of entry 2.
                ' Both depend only on DataBaseUnits, not on PresentUnits.
                RebarFactor = ((LengthFactors(1) / LengthFactors(DataBaseUnits)) ^ 2)
                RebarPerLengthFactor = ((LengthFactors(1) / LengthFactors(DataBaseUnits)) ^ 2) / (LengthFactors(2) / LengthFactors(DataBaseUnits))
            Case 2
                RebarString = "Sq-cm"
                RebarPerLengthString = "Sq-cm/meter"
                RebarFactor = ((LengthFactors(13) / LengthFactors(DataBaseUnits)) ^ 2)
                RebarPerLengthFactor = ((LengthFactors(13) / LengthFactors(DataBaseUnits)) ^ 2) / (LengthFactors(6) / LengthFactors(DataBaseUnits))
            Case 3
                RebarString = "Sq-mm"
                RebarPerLengthString = "Sq-mm/meter"
                RebarFactor = ((LengthFactors(5) / LengthFactors(DataBaseUnits)) ^ 2)
                RebarPerLengthFactor = ((LengthFactors(5) / LengthFactors(DataBaseUnits)) ^ 2) / (LengthFactors(6) / LengthFactors(DataBaseUnits))
        End Select
    End Sub

    ''' <summary>
    ''' Returns the model-to-drawing factor that ComputeCurrentUnitConversionFactors stored in the
    ''' preferences for this item type. Types without a case here (for example Area, Volume, Weight,
    ''' BarLength or BarDim) get 1.0, even though ModelToDrg has fields for several of them.
    ''' </summary>
    Public Overloads Overrides Function GetnCurrentConversionFactor(ByVal inItemType As DataTypes) As Double
        Select Case inItemType
            Case DataTypes.Length
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length
            Case DataTypes.XSSize
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.XSSize
            Case DataTypes.RebarDia
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.RebarDia
            Case DataTypes.RebarSpacing
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BarSpacing
            Case DataTypes.RebarArea
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AreaSteel
            Case DataTypes.Stress
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Stress
            Case DataTypes.Moment
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Moment
            Case DataTypes.RebarAreaPerL
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AstPerL
            Case DataTypes.Force
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Force
            Case DataTypes.BOQArea
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQArea
            Case DataTypes.BOQWPerV
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerV
            Case DataTypes.BOQLength
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQLength
            Case DataTypes.BOQVol
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQVol
            Case DataTypes.BOQWPerL
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerL
            Case DataTypes.BOQWeight
                Return cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWeight
            Case Else
                Return 1.0
        End Select
    End Function
#End Region

#Region "Unit Conversion for LayOut"

    ''' <summary>
    ''' Works in four stages. It picks the model-to-drawing factor, picks the display unit code,
    ''' optionally rounds bar spacing, then formats through FormatDimension. Item types with no case
    ''' get factor 1 and the sentinel unit 99, which skips the unit and rounding stages.
    ''' </summary>
    Public Overloads Overrides Function ConvertUnitAndFormatNumber(ByVal inVal As Double, ByVal inItemType As DataTypes) As String
        Dim OutVal As String
        Dim NumVal As Double
        Dim NumDigi As Integer
        Dim ItemUnit As Integer
        '' Convert to meteric..
        Select Case inItemType
            Case DataTypes.Length
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length
            Case DataTypes.XSSize
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.XSSize
            Case DataTypes.RebarDia
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.RebarDia
            Case DataTypes.RebarSpacing
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BarSpacing
            Case DataTypes.RebarArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AreaSteel
            Case DataTypes.Stress
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Stress
            Case DataTypes.Moment
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Moment
            Case DataTypes.RebarAreaPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AstPerL
            Case DataTypes.Force
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Force
            Case DataTypes.BOQArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQArea
            Case DataTypes.BOQWPerV
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerV
            Case DataTypes.BOQLength
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQLength
            Case DataTypes.BOQVol
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQVol
            Case DataTypes.BOQWPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerL
            Case DataTypes.BOQWeight
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWeight
            Case Else
                NumVal = 1.0
        End Select

        '' Get Display Units 
        Select Case inItemType
            Case DataTypes.Length
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Length
            Case DataTypes.XSSize
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.XSSize
            Case DataTypes.RebarDia
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.RebarDia
            Case DataTypes.RebarSpacing
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BarSpacing
            Case DataTypes.RebarArea
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.AreaSteel
            Case DataTypes.RebarAreaPerL
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.AstPerL
            Case DataTypes.Force
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Force
            Case DataTypes.Stress
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Stress
            Case DataTypes.Moment
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Moment
            Case DataTypes.BOQArea
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQArea
            Case DataTypes.BOQWPerV
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWPerV
            Case DataTypes.BOQLength
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQLength
            Case DataTypes.BOQVol
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQVol
            Case DataTypes.BOQWPerL
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWPerL
            Case DataTypes.BOQWeight
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWeight
            Case Else
                ItemUnit = 99 '' No Need to show unit for dimension
        End Select
        '' Convert To Current Units
        NumVal = inVal * NumVal

        ''Do We Need To Show Unit
        If ItemUnit = 99 Then
            ' The sentinel path formats to exactly two decimals with no unit. For example, a value
            ' of 3.14159 gives "3.14".
            OutVal = FormatNumber(NumVal, 2)
            Return OutVal  '' Do not show unit for dimension
        End If


        '' Rounded Off Value for Spacing
        If inItemType = DataTypes.RebarSpacing Then
            ' The spacing-rounding preference is stored as text in the metric or imperial format
            ' block. The metric value is divided by 10 for cm and by 1000 for m, and the imperial
            ' value by 12 for feet, so the step is expressed in the display unit. Only the inch
            ' and millimetre branches pass the preference text through unchanged, so the named
            ' strings below are matched from those two. A display unit outside these five keeps
            ' "None" and no rounding happens.
            Dim BarSpacingRound As String = "None"
            Dim BarSpacingRoundMulti As Double = 1.0#
            Select Case ItemUnit
                Case eDetUnitsSystem.Metric_cm
                    BarSpacingRound = CStr(CDbl(cAppDet.PrefMain.Units.DimFormats.DispMetric.BarSpacingRound) / 10)
                Case eDetUnitsSystem.Eng_ft
                    BarSpacingRound = CStr(CDbl(cAppDet.PrefMain.Units.DimFormats.DispImp.BarSpacingRound) / 12)
                Case eDetUnitsSystem.Eng_in
                    BarSpacingRound = cAppDet.PrefMain.Units.DimFormats.DispImp.BarSpacingRound
                Case eDetUnitsSystem.Metric_m
                    BarSpacingRound = CStr(CDbl(cAppDet.PrefMain.Units.DimFormats.DispMetric.BarSpacingRound) / 1000)
                Case eDetUnitsSystem.Metric_mm
                    BarSpacingRound = cAppDet.PrefMain.Units.DimFormats.DispMetric.BarSpacingRound
            End Select
            ' "None" gives a zero step, which the check below treats as no rounding. "1/4" and
            ' "1/2" are matched as text because CDbl would not read them as fractions.
            Select Case BarSpacingRound
                Case "None"
                    BarSpacingRoundMulti = 0
                Case "1/4"
                    BarSpacingRoundMulti = 0.25
                Case "1/2"
                    BarSpacingRoundMulti = 0.5
                Case Else
                    BarSpacingRoundMulti = CDbl(BarSpacingRound)
            End Select
            If BarSpacingRoundMulti <> 0 Then
                ' Rounds to the nearest multiple of the step. CInt rounds halves to even: with a
                ' 25 mm step, 153 gives CInt(6.12) × 25 = 150, and 162.5 gives CInt(6.5) = 6, so
                ' 150 rather than 175.
                NumVal = CInt(NumVal / BarSpacingRoundMulti) * BarSpacingRoundMulti
            End If
        End If
        '' Get Number Digi from Preference Dialog for Display Units
        OutVal = FormatDimension(NumVal, ItemUnit)
        Return OutVal
    End Function
#End Region

#Region "Unit Conversion Utility Functions"

    ''' <summary>
    ''' Converts a model length to drawing units, snaps it to a fixed increment for that unit, then
    ''' formats it. The increments are 2 cm, 2/24 ft (one inch), 1 in, 0.02 m and 25 mm. For
    ''' example, 1234 mm gives CInt(49.36) × 25 = 1225, and 10.47 ft gives CInt(125.64) / 12 = 10.5
    ''' ft.
    ''' </summary>
    Public Overrides Function ConvertUnitAndFormatBarLength(ByVal inVal As Double) As String
        Dim OutVal As Double
        Dim inc As Double
        Dim ItemUnit As Integer

        OutVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length
        ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Length

        OutVal = inVal * OutVal
        inc = 1

        ' Any other unit code keeps an increment of 1, so the value is rounded to a whole number.
        Select Case ItemUnit
            Case eDetUnitsSystem.Metric_cm
                inc = 2
            Case eDetUnitsSystem.Eng_ft
                inc = 2 / 24
            Case eDetUnitsSystem.Eng_in
                inc = 1
            Case eDetUnitsSystem.Metric_m
                inc = 2 / 100
            Case eDetUnitsSystem.Metric_mm
                inc = 25
        End Select
        ' CInt rounds halves to even, as in ConvertUnitAndFormatNumber, so a value exactly halfway
        ' between two steps goes to the even multiple.
        OutVal = CInt(OutVal / inc) * inc

        Return FormatDimension(OutVal, ItemUnit)
    End Function


    ''' <summary>
    ''' Same snapping as ConvertUnitAndFormatBarLength, but it uses the BOQ length factor and BOQ
    ''' display unit. It passes SuppressSymbol so decimal output carries no unit text. The feet-inch
    ''' fraction branches of FormatDimension do not consult SuppressSymbol, so their symbols still
    ''' follow ShowSymbols.
    ''' </summary>
    Public Overrides Function ConvertUnitAndFormatBarLengthForBOQ(ByVal inVal As Double) As String
        Dim OutVal As Double
        Dim inc As Double
        Dim ItemUnit As Integer

        OutVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQLength
        ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQLength

        OutVal = inVal * OutVal
        inc = 1

        Select Case ItemUnit
            Case eDetUnitsSystem.Metric_cm
                inc = 2
            Case eDetUnitsSystem.Eng_ft
                inc = 2 / 24
            Case eDetUnitsSystem.Eng_in
                inc = 1
            Case eDetUnitsSystem.Metric_m
                inc = 2 / 100
            Case eDetUnitsSystem.Metric_mm
                inc = 25
        End Select
        OutVal = CInt(OutVal / inc) * inc

        Return FormatDimension(OutVal, ItemUnit, True)
    End Function
    ''' <summary>
    ''' Inverts ConvertUnitFromModelToDet by dividing by the same ModelToDrg factor rather than
    ''' reading DrgToModel. With a model in inches and a drawing in mm (factor 25.4), 254 gives 10.
    ''' An unset zero factor gives Infinity or NaN, because Double division does not throw.
    ''' </summary>
    Public Overrides Function ConvertUnitFromDetToModel(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        Dim NumVal As Double
        ' Convert to Eng..
        Select Case inItemType
            Case DataTypes.Length
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length
            Case DataTypes.XSSize
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.XSSize
            Case DataTypes.RebarDia
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.RebarDia
            Case DataTypes.RebarSpacing
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BarSpacing
            Case DataTypes.RebarArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AreaSteel
            Case DataTypes.Stress
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Stress
            Case DataTypes.Moment
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Moment
            Case DataTypes.RebarAreaPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AstPerL
            Case DataTypes.Force
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Force
            Case DataTypes.BOQArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQArea
            Case DataTypes.BOQWPerV
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerV
            Case DataTypes.BOQLength
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQLength
            Case DataTypes.BOQVol
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQVol
            Case DataTypes.BOQWPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerL
            Case DataTypes.BOQWeight
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWeight
            Case Else
                NumVal = 1.0
        End Select
        Return inVal / NumVal
    End Function
    ''' <summary>
    ''' Multiplies by the ModelToDrg factor for the item type; unmatched types pass through
    ''' unchanged. Both parameters are ByRef but are only read.
    ''' </summary>
    Public Overrides Function ConvertUnitFromModelToDet(ByRef inVal As Double, ByRef inItemType As DataTypes) As Double
        Dim OutVal As Double
        Dim NumVal As Double
        ' Convert to Eng..
        Select Case inItemType
            Case DataTypes.Length
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length
            Case DataTypes.XSSize
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.XSSize
            Case DataTypes.RebarDia
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.RebarDia
            Case DataTypes.RebarSpacing
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BarSpacing
            Case DataTypes.RebarArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AreaSteel
            Case DataTypes.Stress
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Stress
            Case DataTypes.Moment
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Moment
            Case DataTypes.RebarAreaPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.AstPerL
            Case DataTypes.Force
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Force
            Case DataTypes.BOQArea
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQArea
            Case DataTypes.BOQWPerV
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerV
            Case DataTypes.BOQLength
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQLength
            Case DataTypes.BOQVol
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQVol
            Case DataTypes.BOQWPerL
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWPerL
            Case DataTypes.BOQWeight
                NumVal = cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.BOQWeight
            Case Else
                NumVal = 1.0
        End Select

        OutVal = inVal * NumVal

        Return OutVal
    End Function

    ''' <summary>
    ''' Multiplies by the FromAToB factor that ComputeUnitConversionFactorsAToB filled. RebarDia has
    ''' no case here, so it takes the Case Else factor of 1.0 and passes through unchanged.
    ''' </summary>
    Public Overrides Function ConvertUnitFromAToB(ByRef inVal As Double, ByRef inItemType As DataTypes) As Double
        Dim OutVal As Double

        Select Case inItemType
            Case DataTypes.Length
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.Length
            Case DataTypes.XSSize
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.XSSize
            Case DataTypes.RebarSpacing
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BarSpacing
            Case DataTypes.RebarArea
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.AreaSteel
            Case DataTypes.Stress
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.Stress
            Case DataTypes.Moment
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.Moment
            Case DataTypes.RebarAreaPerL
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.AstPerL
            Case DataTypes.Force
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.Force
            Case DataTypes.BOQArea
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQArea
            Case DataTypes.BOQWPerV
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQWPerV
            Case DataTypes.BOQLength
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQLength
            Case DataTypes.BOQVol
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQVol
            Case DataTypes.BOQWPerL
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQWPerL
            Case DataTypes.BOQWeight
                OutVal = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.BOQWeight
            Case Else
                OutVal = 1.0
        End Select

        OutVal = inVal * OutVal

        Return OutVal
    End Function

    ''' <summary>
    ''' Handles only Length. It divides by the ratio for the unit named in LengthName, the text
    ''' AssignUnitCodes last wrote. The ratios are relative to the inch entry of 1, so "mm" turns
    ''' 254 into 10. The name is upper-cased before matching, and an unknown name leaves the divisor
    ''' at 1.
    ''' </summary>
    Public Overrides Function ConvertToModelUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        Select Case inItemType

            Case DataTypes.Length
                Dim unit As Double = 1
                Select Case UCase(LengthName)
                    Case "M"
                        unit = 0.0254
                    Case "CM"
                        unit = 2.54
                    Case "MM"
                        unit = 25.4
                    Case "FT", "FEET", "FOOT"
                        unit = 1 / 12
                    Case "INCH", "IN"
                        unit = 1
                End Select
                Return inVal / unit
        End Select
    End Function

    ''' <summary>
    ''' Converts a model length to drawing units and formats it with the digit count from
    ''' GetSigniDigitForDetUnit. When the unit is shown, the patterns include thousands grouping and
    ''' the symbol is appended with no space. For example, 1234.5 in cm with 2 digits gives
    ''' "1,234.50cm". Digit counts of 8 or more, or negative ones, fall to the eight-decimal
    ''' pattern.
    ''' </summary>
    Public Overloads Overrides Function FormatLengthCords(ByVal inVal As Double, Optional ByVal inShowUnit As Boolean = True) As String
        Dim tmp As Double
        Dim NumDigi As Integer
        Dim FormatStr As String
        Dim UnitSymbol As String
        Dim UnitCoeff As BasicUnitTypes

        tmp = ConvertUnitFromModelToDet(inVal, DataTypes.Length)
        NumDigi = GetSigniDigitForDetUnit(DataTypes.Length)

        UnitCoeff = cAppDet.PrefMain.Units.DetItemUnits.Length

        If inShowUnit = True Then
            Select Case NumDigi
                Case 0
                    FormatStr = "###,###,##0"
                Case 1
                    FormatStr = "#,###,##0.0"
                Case 2
                    FormatStr = "####,##0.00"
                Case 3
                    FormatStr = "###,##0.000"
                Case 4
                    FormatStr = "##,##0.0000"
                Case 5
                    FormatStr = "#,##0.00000"
                Case 6
                    FormatStr = "###0.000000"
                Case 7
                    FormatStr = "##0.0000000"
                Case Else
                    FormatStr = "#0.00000000"   '''default
            End Select

            ' UnitCoeff is typed BasicUnitTypes and compared with BasicUnitTypes members. Any
            ' other value, such as a force unit, yields no symbol.
            Select Case UnitCoeff
                Case BasicUnitTypes.Centimeter
                    UnitSymbol = "cm"
                Case BasicUnitTypes.Foot
                    UnitSymbol = "ft"
                Case BasicUnitTypes.Inch
                    UnitSymbol = "in"
                Case BasicUnitTypes.Meter
                    UnitSymbol = "m"
                Case BasicUnitTypes.Millimeter
                    UnitSymbol = "mm"
                Case Else
                    UnitSymbol = ""
            End Select
        Else
            ' Without a unit the patterns use no grouping separators, so the text can be parsed
            ' back as a plain number. From 6 digits upward the patterns match the shown-unit ones.
            Select Case NumDigi
                Case 0
                    FormatStr = "########0"
                Case 1
                    FormatStr = "######0.0"
                Case 2
                    FormatStr = "######0.00"
                Case 3
                    FormatStr = "#####0.000"
                Case 4
                    FormatStr = "####0.0000"
                Case 5
                    FormatStr = "###0.00000"
                Case 6
                    FormatStr = "###0.000000"
                Case 7
                    FormatStr = "##0.0000000"
                Case Else
                    FormatStr = "#0.00000000"   '''default
            End Select

            UnitSymbol = ""
        End If
        Return Format(tmp, FormatStr) & UnitSymbol
    End Function
    ''' <summary>
    ''' Maps the item type to its display unit, then reads that unit's decimal-digit preference.
    ''' Only the five length display units have a preference. Force and other units, and the 99
    ''' sentinel, all get 2 digits.
    ''' </summary>
    Public Function GetSigniDigitForDetUnit(ByRef inItemType As DataTypes) As Integer
        Dim NumDigi As Integer
        Dim Dim_UnitFormat As sDODimDispFormat
        Dim ItemUnit As Integer
        ' Get Display Units 
        Select Case inItemType
            Case DataTypes.Length
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Length
            Case DataTypes.XSSize
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.XSSize
            Case DataTypes.RebarDia
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.RebarDia
            Case DataTypes.RebarSpacing
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BarSpacing
            Case DataTypes.RebarArea
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.AreaSteel
            Case DataTypes.RebarAreaPerL
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.AstPerL
            Case DataTypes.Force
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Force
            Case DataTypes.Stress
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Stress
            Case DataTypes.Moment
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.Moment
            Case DataTypes.BOQArea
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQArea
            Case DataTypes.BOQWPerV
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWPerV
            Case DataTypes.BOQLength
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQLength
            Case DataTypes.BOQVol
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQVol
            Case DataTypes.BOQWPerL
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWPerL
            Case DataTypes.BOQWeight
                ItemUnit = cAppDet.PrefMain.Units.DetItemUnits.BOQWeight
            Case Else
                ItemUnit = 99 '' No Need to show unit for dimension
        End Select

        Dim_UnitFormat = cAppDet.PrefMain.Units.DimFormats

        Select Case ItemUnit
            Case eDetUnitsSystem.Metric_m
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitM
            Case eDetUnitsSystem.Metric_mm
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitMM
            Case eDetUnitsSystem.Metric_cm
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitCM
            Case eDetUnitsSystem.Eng_ft
                NumDigi = Dim_UnitFormat.DispImp.DecDisplay.DecimalDigitFt
            Case eDetUnitsSystem.Eng_in
                NumDigi = Dim_UnitFormat.DispImp.DecDisplay.DecimalDigitIn
            Case Else
                NumDigi = 2
        End Select

        Return NumDigi
    End Function
    ''' <summary>
    ''' In metric branches FormatNumber is called with the unit's digits, the default leading digit,
    ''' 0 for no parentheses on negatives, and the grouping flag. With the InitializeDimFormats
    ''' defaults, 1234.4 mm formats as "1,234". A symbol is added after a space when ShowSymbols or
    ''' ShowAllSymbols is set and SuppressSymbol is False.
    ''' </summary>
    Public Function FormatDimension(ByRef inVal As Double, ByRef inUnitCode As Integer, _
                            Optional ByVal SuppressSymbol As Boolean = False) As String
        Dim OutVal As String
        Dim NumDigi As Integer
        Dim UseGroupDisplay As Boolean
        Dim sp As String
        Dim Dim_UnitFormat As sDODimDispFormat
        sp = " "
        Dim_UnitFormat = cAppDet.PrefMain.Units.DimFormats

        Select Case inUnitCode
            Case eDetUnitsSystem.Metric_m
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitM
                UseGroupDisplay = Dim_UnitFormat.DispMetric.DecDisplay.UseGroup
                OutVal = FormatNumber(inVal, NumDigi, , 0, UseGroupDisplay)
                If (Dim_UnitFormat.DispMetric.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) And Not (SuppressSymbol) Then
                    OutVal = OutVal & sp & Dim_UnitFormat.DispMetric.UnitSymbolM
                End If
            Case eDetUnitsSystem.Metric_mm
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitMM
                UseGroupDisplay = Dim_UnitFormat.DispMetric.DecDisplay.UseGroup
                OutVal = FormatNumber(inVal, NumDigi, , 0, UseGroupDisplay)
                If (Dim_UnitFormat.DispMetric.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) And Not (SuppressSymbol) Then
                    OutVal = OutVal & sp & Dim_UnitFormat.DispMetric.UnitSymbolMM
                End If
            Case eDetUnitsSystem.Metric_cm
                NumDigi = Dim_UnitFormat.DispMetric.DecDisplay.DecimalDigitCM
                UseGroupDisplay = Dim_UnitFormat.DispMetric.DecDisplay.UseGroup
                OutVal = FormatNumber(inVal, NumDigi, , 0, UseGroupDisplay)
                If (Dim_UnitFormat.DispMetric.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) And Not (SuppressSymbol) Then
                    OutVal = OutVal & sp & Dim_UnitFormat.DispMetric.UnitSymbolCM
                End If
            ' Feet use decimal text only when UseDecDisplay is set. Otherwise the value is built
            ' as feet, inches and a fraction, where 10.5 ft with the defaults gives 10' - 6".
            Case eDetUnitsSystem.Eng_ft
                If Dim_UnitFormat.DispImp.UseDecDisplay Then
                    NumDigi = Dim_UnitFormat.DispImp.DecDisplay.DecimalDigitFt
                    UseGroupDisplay = Dim_UnitFormat.DispImp.DecDisplay.UseGroup
                    OutVal = FormatNumber(inVal, NumDigi, , 0, UseGroupDisplay)
                    If (Dim_UnitFormat.DispImp.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) And Not (SuppressSymbol) Then
                        OutVal = OutVal & sp & Dim_UnitFormat.DispImp.FtSymbol
                    End If
                Else
                    ' In fraction mode symbols depend only on ShowSymbols and ShowAllSymbols, not
                    ' SuppressSymbol. The feet separator is always included.
                    If (Dim_UnitFormat.DispImp.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) Then
                        OutVal = ConvertFeetToFtInFrac(inVal, Dim_UnitFormat.DispImp.InFractOf, _
                                            Dim_UnitFormat.DispImp.FtSymbol, Dim_UnitFormat.DispImp.FtSeperator, _
                                            Dim_UnitFormat.DispImp.InSymbol)

                    Else
                        OutVal = ConvertFeetToFtInFrac(inVal, Dim_UnitFormat.DispImp.InFractOf, _
                                            "", Dim_UnitFormat.DispImp.FtSeperator, _
                                            "")
                    End If
                End If
            ' Inches follow the same rules as feet. In fraction mode they are split into feet only
            ' above DispImp.MaxInch (see ConvertInchToFtInFrac).
            Case eDetUnitsSystem.Eng_in
                If Dim_UnitFormat.DispImp.UseDecDisplay Then
                    NumDigi = Dim_UnitFormat.DispImp.DecDisplay.DecimalDigitIn
                    UseGroupDisplay = Dim_UnitFormat.DispImp.DecDisplay.UseGroup
                    OutVal = FormatNumber(inVal, NumDigi, , 0, UseGroupDisplay)
                    If (Dim_UnitFormat.DispImp.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) And Not (SuppressSymbol) Then
                        OutVal = OutVal & sp & Dim_UnitFormat.DispImp.InSymbol
                    End If
                Else
                    If (Dim_UnitFormat.DispImp.ShowSymbols Or Dim_UnitFormat.ShowAllSymbols) Then
                        OutVal = ConvertInchToFtInFrac(inVal, Dim_UnitFormat.DispImp.MaxInch, _
                                            Dim_UnitFormat.DispImp.InFractOf, _
                                            Dim_UnitFormat.DispImp.FtSymbol, Dim_UnitFormat.DispImp.FtSeperator, _
                                            Dim_UnitFormat.DispImp.InSymbol)

                    Else
                        OutVal = ConvertInchToFtInFrac(inVal, Dim_UnitFormat.DispImp.MaxInch, _
                                            Dim_UnitFormat.DispImp.InFractOf, "", _
                                            Dim_UnitFormat.DispImp.FtSeperator, "")
                    End If
                End If
            ' Unit codes other than the five length units, such as force codes or the 99 sentinel,
            ' get two decimals and no symbol.
            Case Else
                OutVal = FormatNumber(inVal, 2)
        End Select
        FormatDimension = OutVal

    End Function
    ''' <summary>
    ''' Reads the number before the first unit suffix it finds. The checks run in the order mm, cm,
    ''' m, because "m" also occurs inside the longer suffixes. For example, "150 mm" finds "mm" at
    ''' index 4 and parses "150 ", giving 150. A suffix at index 0 has no number before it and falls
    ''' through to the later checks. An empty string skips everything and returns the Double default
    ''' of 0.
    ''' </summary>
    Public Overrides Function GetNumberFromFormat(ByVal inVal As String, ByVal inItemType As DataTypes) As Double
        Dim Idx As Integer, IdxTemp As Integer, blank As Double
        Dim MinVal, MaxVal As Integer
        If inVal <> "" Then
            MinVal = 0 : MaxVal = inVal.Length - 1
            Idx = inVal.IndexOf("mm")
            If Idx > 0 Then
                Return GetNumberFromString(inVal, MinVal, Idx - 1)
            End If
            Idx = inVal.IndexOf("cm")
            If Idx > 0 Then
                Return GetNumberFromString(inVal, MinVal, Idx - 1)
            End If
            Idx = inVal.IndexOf("m")
            If Idx > 0 Then
                Return GetNumberFromString(inVal, MinVal, Idx - 1)
            End If

            ' A value with only "ft" or only "in" parses the text before it. Text containing both
            ' returns blank, a Double never assigned here, so 0.
            Idx = inVal.IndexOf("ft")
            IdxTemp = inVal.IndexOf("in")
            If Idx > 0 And IdxTemp < 0 Then
                Return GetNumberFromString(inVal, MinVal, Idx - 1)
            ElseIf Idx < 0 And IdxTemp > 0 Then
                Return GetNumberFromString(inVal, MinVal, IdxTemp - 1)
            ElseIf Idx > 0 And IdxTemp > 0 Then
                Return blank
            End If


            ' Handles foot and inch marks. When the first single quote is the start of a doubled
            ' quote (an inch mark such as 6''), the number before it is read. A foot mark followed
            ' later by an inch mark, as in 5'-6'', returns 0.
            Idx = inVal.IndexOf("'")
            IdxTemp = inVal.IndexOf("''")
            If Idx > 0 And IdxTemp < 0 Then
                Return GetNumberFromString(inVal, MinVal, Idx - 1)
            ElseIf Idx > 0 And IdxTemp > 0 Then
                If IdxTemp = Idx Then
                    Return GetNumberFromString(inVal, MinVal, Idx - 1)
                Else
                    Return blank
                End If
            End If
            ' Plain numbers fall through to CDbl, which uses the current culture's separators. Any
            ' text CDbl cannot read becomes 0 instead of raising an error.
            Dim dbl As Double
            Try
                dbl = CDbl(inVal)
            Catch objException As System.Exception
                dbl = 0
            End Try
            Return dbl
        End If
    End Function

    ''' <summary>
    ''' Takes the inclusive substring from inStart to inEnd and converts it with CDbl. Trailing
    ''' spaces, as in "150 ", are accepted. Text CDbl cannot convert, or an end index before the
    ''' start, gives 0.
    ''' </summary>
    Private Function GetNumberFromString(ByVal inStr As String, ByVal inStart As Integer, ByVal inEnd As Integer) As Double
        If inEnd >= inStart Then
            Dim tmp As String
            tmp = inStr.Substring(inStart, inEnd - inStart + 1)
            If tmp <> "" Then
                Try
                    GetNumberFromString = CDbl(tmp)
                Catch objException As System.Exception
                    GetNumberFromString = 0
                End Try
            End If
        Else
            Return 0
        End If
    End Function


#End Region

#Region "Variables Shared by Solid and 3d Detailing"

    ''' <summary>
    ''' Maps a unit-system code from 1 to 16 onto the unit of every item field, and records
    ''' LengthName and ForceName for ConvertToModelUnits. Length is chosen by the first Select and
    ''' force by the second, so one code sets both halves. Codes outside 1 to 16 leave inPref and
    ''' both names untouched.
    ''' </summary>
    Public Overrides Sub AssignUnitCodes(ByRef inPref As sDOItemUnits, ByRef inUnitCode As Integer)
        ' Length Units
        Select Case inUnitCode
            Case 1, 3
                inPref.Length = BasicUnitTypes.Inch
                inPref.AreaSteel = BasicUnitTypes.Inch
                inPref.XSSize = BasicUnitTypes.Inch
                inPref.RebarDia = BasicUnitTypes.Inch
                inPref.BarSpacing = BasicUnitTypes.Inch
                inPref.BarDim = BasicUnitTypes.Inch
                inPref.MomentL = BasicUnitTypes.Inch
                inPref.StressL = BasicUnitTypes.Inch
                inPref.BarLength = BasicUnitTypes.Foot

                inPref.Area = BasicUnitTypes.Foot
                inPref.Volume = BasicUnitTypes.Foot
                inPref.AstPerL = BasicUnitTypes.Inch
                inPref.BOQLength = BasicUnitTypes.Foot
                LengthName = "in"

            ' Foot systems still keep section size and bar spacing in inches. All other lengths,
            ' including Area and Volume, use feet.
            Case 2, 4
                inPref.Length = BasicUnitTypes.Foot
                inPref.AreaSteel = BasicUnitTypes.Foot
                inPref.XSSize = BasicUnitTypes.Inch
                inPref.RebarDia = BasicUnitTypes.Foot
                inPref.BarSpacing = BasicUnitTypes.Inch
                inPref.BarDim = BasicUnitTypes.Foot
                inPref.MomentL = BasicUnitTypes.Foot
                inPref.StressL = BasicUnitTypes.Foot
                inPref.BarLength = BasicUnitTypes.Foot

                inPref.Area = BasicUnitTypes.Foot
                inPref.Volume = BasicUnitTypes.Foot
                inPref.AstPerL = BasicUnitTypes.Foot
                inPref.BOQLength = BasicUnitTypes.Foot
                LengthName = "ft"

            ' Millimetre systems measure the drawing-scale items in mm. Bar length, Area, Volume,
            ' AstPerL and BOQ length use metres.
            Case 5, 7, 9, 11
                inPref.Length = BasicUnitTypes.Millimeter
                inPref.AreaSteel = BasicUnitTypes.Millimeter
                inPref.XSSize = BasicUnitTypes.Millimeter
                inPref.RebarDia = BasicUnitTypes.Millimeter
                inPref.BarDim = BasicUnitTypes.Millimeter
                inPref.BarSpacing = BasicUnitTypes.Millimeter
                inPref.MomentL = BasicUnitTypes.Millimeter
                inPref.StressL = BasicUnitTypes.Millimeter
                inPref.BarLength = BasicUnitTypes.Meter

                inPref.Area = BasicUnitTypes.Meter
                inPref.Volume = BasicUnitTypes.Meter
                inPref.AstPerL = BasicUnitTypes.Meter

                inPref.BOQLength = BasicUnitTypes.Meter
                LengthName = "mm"
            ' Metre systems keep section size and bar spacing in millimetres and put everything
            ' else in metres.
            Case 6, 8, 10, 12
                inPref.Length = BasicUnitTypes.Meter
                inPref.AreaSteel = BasicUnitTypes.Meter
                inPref.XSSize = BasicUnitTypes.Millimeter
                inPref.RebarDia = BasicUnitTypes.Meter
                inPref.BarDim = BasicUnitTypes.Meter
                inPref.BarSpacing = BasicUnitTypes.Millimeter
                inPref.MomentL = BasicUnitTypes.Meter
                inPref.StressL = BasicUnitTypes.Meter
                inPref.BarLength = BasicUnitTypes.Meter

                inPref.Area = BasicUnitTypes.Meter
                inPref.Volume = BasicUnitTypes.Meter
                inPref.AstPerL = BasicUnitTypes.Meter

                inPref.BOQLength = BasicUnitTypes.Meter
                LengthName = "m"

            ' Centimetre systems use cm for all drawing-scale items and metres for bar length and
            ' the quantity items.
            Case 13, 14, 15, 16
                inPref.Length = BasicUnitTypes.Centimeter
                inPref.AreaSteel = BasicUnitTypes.Centimeter
                inPref.XSSize = BasicUnitTypes.Centimeter
                inPref.RebarDia = BasicUnitTypes.Centimeter
                inPref.BarSpacing = BasicUnitTypes.Centimeter
                inPref.BarDim = BasicUnitTypes.Centimeter
                inPref.MomentL = BasicUnitTypes.Centimeter
                inPref.StressL = BasicUnitTypes.Centimeter
                inPref.BarLength = BasicUnitTypes.Meter

                inPref.Area = BasicUnitTypes.Meter
                inPref.Volume = BasicUnitTypes.Meter
                inPref.AstPerL = BasicUnitTypes.Meter

                inPref.BOQLength = BasicUnitTypes.Meter
                LengthName = "cm"

        End Select

        ' Force Units

        Select Case inUnitCode
            ' Force is paired with the length grouping above. Codes 13 to 16 take the same forces
            ' as the KN, Kgf, N and Ton pairs, in that order. Imperial systems always report BOQ
            ' weight in pounds and Weight in Ton. Metric systems always use kilograms for BOQ
            ' weight and MTon for Weight.
            Case 1, 2
                inPref.MomentF = BasicUnitTypes.Pound
                inPref.StressF = BasicUnitTypes.Pound
                inPref.Weight = BasicUnitTypes.Ton
                inPref.Force = BasicUnitTypes.Pound
                inPref.BOQWeight = BasicUnitTypes.Pound
                ForceName = "lb"
            Case 3, 4
                inPref.MomentF = BasicUnitTypes.Kip
                inPref.StressF = BasicUnitTypes.Kip
                inPref.Weight = BasicUnitTypes.Ton
                inPref.Force = BasicUnitTypes.Kip
                inPref.BOQWeight = BasicUnitTypes.Pound
                ForceName = "kip"
            Case 5, 6, 13
                inPref.MomentF = BasicUnitTypes.KiloNewton
                inPref.StressF = BasicUnitTypes.KiloNewton
                inPref.Weight = BasicUnitTypes.MTon
                inPref.Force = BasicUnitTypes.KiloNewton
                inPref.BOQWeight = BasicUnitTypes.Kilogram

                ForceName = "kN"
            Case 7, 8, 14
                inPref.MomentF = BasicUnitTypes.Kilogram
                inPref.StressF = BasicUnitTypes.Kilogram
                inPref.Weight = BasicUnitTypes.MTon
                inPref.Force = BasicUnitTypes.Kilogram
                inPref.BOQWeight = BasicUnitTypes.Kilogram
                ForceName = "kg"
            Case 9, 10, 15
                inPref.MomentF = BasicUnitTypes.Newton
                inPref.StressF = BasicUnitTypes.Newton
                inPref.Weight = BasicUnitTypes.MTon
                inPref.Force = BasicUnitTypes.Newton
                inPref.BOQWeight = BasicUnitTypes.Kilogram
                ForceName = "N"
            Case 11, 12, 16
                inPref.MomentF = BasicUnitTypes.MTon
                inPref.StressF = BasicUnitTypes.MTon
                inPref.Weight = BasicUnitTypes.MTon
                inPref.Force = BasicUnitTypes.MTon
                inPref.BOQWeight = BasicUnitTypes.Kilogram
                ForceName = "Ton"
        End Select
    End Sub
    ''' <summary>
    ''' Fills the model-to-drawing factors from the model and drawing item units, then fills each
    ''' drawing-to-model factor as the reciprocal of the same call. The product of each pair is
    ''' therefore 1. The conversion functions above read these fields, so this must run after either
    ''' unit set changes.
    ''' </summary>
    Public Overrides Sub ComputeCurrentUnitConversionFactors(ByRef inPref As sDetPrefUnits)
        Dim ModelUnits, DrgUnits As sDOItemUnits

        ModelUnits = inPref.ModelItemUnits
        DrgUnits = inPref.DetItemUnits

        ' Compute Model To  Det Units Factor
        With inPref
            .UnitConvertors.ModelToDrg.XSSize = ComputeLengthConverionFactor(ModelUnits.XSSize, DrgUnits.XSSize)
            .UnitConvertors.ModelToDrg.Length = ComputeLengthConverionFactor(ModelUnits.Length, DrgUnits.Length)
            .UnitConvertors.ModelToDrg.RebarDia = ComputeLengthConverionFactor(ModelUnits.RebarDia, DrgUnits.RebarDia)
            .UnitConvertors.ModelToDrg.BarSpacing = ComputeLengthConverionFactor(ModelUnits.RebarDia, DrgUnits.BarSpacing)

            .UnitConvertors.ModelToDrg.AreaSteel = ComputeAreaConverionFactor(ModelUnits.AreaSteel, DrgUnits.AreaSteel)
            .UnitConvertors.ModelToDrg.Moment = ComputeMomentConverionFactor(ModelUnits.MomentF, ModelUnits.MomentL, DrgUnits.MomentF, DrgUnits.MomentL)
            .UnitConvertors.ModelToDrg.Stress = ComputeStressConverionFactor(ModelUnits.StressF, ModelUnits.StressL, DrgUnits.StressF, DrgUnits.StressL)

            .UnitConvertors.ModelToDrg.Area = ComputeAreaConverionFactor(ModelUnits.Area, DrgUnits.Area)
            .UnitConvertors.ModelToDrg.BarLength = ComputeLengthConverionFactor(ModelUnits.BarLength, DrgUnits.BarLength)
            .UnitConvertors.ModelToDrg.Volume = ComputeVolumeConverionFactor(ModelUnits.Volume, DrgUnits.Volume)

            .UnitConvertors.ModelToDrg.Weight = ComputeForceConverionFactor(ModelUnits.Weight, DrgUnits.Weight)

            .UnitConvertors.ModelToDrg.BarDim = ComputeLengthConverionFactor(ModelUnits.BarDim, DrgUnits.BarDim)
            ' Area per length divides the area factor of the AreaSteel units by the length factor
            ' of the BarSpacing units. From in²/in to mm²/m this gives 645.16 / 0.0254 = 25400.
            .UnitConvertors.ModelToDrg.AstPerL = ComputeAstOverLConverionFactor(ModelUnits.AreaSteel, ModelUnits.BarSpacing, DrgUnits.AreaSteel, DrgUnits.BarSpacing)

            .UnitConvertors.ModelToDrg.Force = ComputeForceConverionFactor(ModelUnits.Force, DrgUnits.Force)

            ' BOQ length, area and volume all start from the model's Length unit and square or
            ' cube the BOQ length ratio. From inches to metres they are 0.0254, 0.00064516 and
            ' about 0.000016387.
            .UnitConvertors.ModelToDrg.BOQLength = ComputeLengthConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)
            .UnitConvertors.ModelToDrg.BOQArea = ComputeAreaConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)
            .UnitConvertors.ModelToDrg.BOQVol = ComputeVolumeConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)

            .UnitConvertors.ModelToDrg.BOQWeight = ComputeForceConverionFactor(ModelUnits.BOQWeight, DrgUnits.BOQWeight)

            ' The weight-per-length, -area and -volume factors divide the BOQ weight ratio by the
            ' first, second and third power of the BOQ length ratio.
            .UnitConvertors.ModelToDrg.BOQWPerL = ComputeWOverLConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)
            .UnitConvertors.ModelToDrg.BOQWPerA = ComputeWOverAConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)
            .UnitConvertors.ModelToDrg.BOQWPerV = ComputeWOverVConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)

        End With

        ' Compute Det to Model Units Factor.....
        With inPref
            ' Each drawing-to-model factor repeats the forward computation and takes its
            ' reciprocal, instead of reading the value just stored above.
            .UnitConvertors.DrgToModel.XSSize = 1 / ComputeLengthConverionFactor(ModelUnits.XSSize, DrgUnits.XSSize)
            .UnitConvertors.DrgToModel.Length = 1 / ComputeLengthConverionFactor(ModelUnits.Length, DrgUnits.Length)
            .UnitConvertors.DrgToModel.RebarDia = 1 / ComputeLengthConverionFactor(ModelUnits.RebarDia, DrgUnits.RebarDia)
            .UnitConvertors.DrgToModel.BarSpacing = 1 / ComputeLengthConverionFactor(ModelUnits.RebarDia, DrgUnits.BarSpacing)


            .UnitConvertors.DrgToModel.AreaSteel = 1 / ComputeAreaConverionFactor(ModelUnits.AreaSteel, DrgUnits.AreaSteel)
            .UnitConvertors.DrgToModel.Moment = 1 / ComputeMomentConverionFactor(ModelUnits.MomentF, ModelUnits.MomentL, DrgUnits.MomentF, DrgUnits.MomentL)
            .UnitConvertors.DrgToModel.Stress = 1 / ComputeStressConverionFactor(ModelUnits.StressF, ModelUnits.StressL, DrgUnits.StressF, DrgUnits.StressL)

            .UnitConvertors.DrgToModel.Area = 1 / ComputeAreaConverionFactor(ModelUnits.Area, DrgUnits.Area)
            .UnitConvertors.DrgToModel.BarLength = 1 / ComputeLengthConverionFactor(ModelUnits.BarLength, DrgUnits.BarLength)
            .UnitConvertors.DrgToModel.Volume = 1 / ComputeVolumeConverionFactor(ModelUnits.Volume, DrgUnits.Volume)

            .UnitConvertors.DrgToModel.Weight = 1 / ComputeForceConverionFactor(ModelUnits.Weight, DrgUnits.Weight)

            .UnitConvertors.DrgToModel.BarDim = 1 / ComputeLengthConverionFactor(ModelUnits.BarDim, DrgUnits.BarDim)
            .UnitConvertors.DrgToModel.AstPerL = 1 / ComputeAstOverLConverionFactor(ModelUnits.AreaSteel, ModelUnits.BarSpacing, DrgUnits.AreaSteel, DrgUnits.BarSpacing)

            .UnitConvertors.DrgToModel.Force = 1 / ComputeForceConverionFactor(ModelUnits.Force, DrgUnits.Force)


            .UnitConvertors.DrgToModel.BOQLength = 1 / ComputeLengthConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)
            .UnitConvertors.DrgToModel.BOQArea = 1 / ComputeAreaConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)
            .UnitConvertors.DrgToModel.BOQVol = 1 / ComputeVolumeConverionFactor(ModelUnits.Length, DrgUnits.BOQLength)

            .UnitConvertors.DrgToModel.BOQWeight = 1 / ComputeForceConverionFactor(ModelUnits.BOQWeight, DrgUnits.BOQWeight)

            .UnitConvertors.DrgToModel.BOQWPerL = 1 / ComputeWOverLConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)
            .UnitConvertors.DrgToModel.BOQWPerA = 1 / ComputeWOverAConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)
            .UnitConvertors.DrgToModel.BOQWPerV = 1 / ComputeWOverVConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, DrgUnits.BOQWeight, DrgUnits.BOQLength)

        End With
    End Sub

    ''' <summary>
    ''' Builds an A-to-B factor for each item by going through the model units: first 1 / (model→A),
    ''' then multiplied by (model→B). The second block reads what the first block wrote, so their
    ''' order matters. For example, with model lengths in inches, A in inches and B in mm, Length
    ''' becomes (1 / 1) × 25.4 = 25.4.
    ''' </summary>
    Public Overrides Sub ComputeUnitConversionFactorsAToB(ByVal inUnitA As Integer, ByVal inUnitB As Integer, ByRef inPref As sDetPrefUnits)
        Dim UnitsA, UnitsB As sDOItemUnits

        ' UnitsA and UnitsB are fresh locals filled by AssignUnitCodes. That call also overwrites
        ' LengthName and ForceName, so they are left describing inUnitB afterwards.
        AssignUnitCodes(UnitsA, inUnitA)
        AssignUnitCodes(UnitsB, inUnitB)

        Dim ModelUnits As sDOItemUnits


        ModelUnits = inPref.ModelItemUnits


        ' Compute Model To  Det Units Factor
        With inPref
            .UnitConvertors.FromAToB.XSSize = 1 / ComputeLengthConverionFactor(ModelUnits.XSSize, UnitsA.XSSize)
            .UnitConvertors.FromAToB.Length = 1 / ComputeLengthConverionFactor(ModelUnits.Length, UnitsA.Length)
            .UnitConvertors.FromAToB.RebarDia = 1 / ComputeLengthConverionFactor(ModelUnits.RebarDia, UnitsA.RebarDia)
            .UnitConvertors.FromAToB.BarSpacing = 1 / ComputeLengthConverionFactor(ModelUnits.RebarDia, UnitsA.BarSpacing)

            .UnitConvertors.FromAToB.AreaSteel = 1 / ComputeAreaConverionFactor(ModelUnits.AreaSteel, UnitsA.AreaSteel)
            .UnitConvertors.FromAToB.Moment = 1 / ComputeMomentConverionFactor(ModelUnits.MomentF, ModelUnits.MomentL, UnitsA.MomentF, UnitsA.MomentL)
            .UnitConvertors.FromAToB.Stress = 1 / ComputeStressConverionFactor(ModelUnits.StressF, ModelUnits.StressL, UnitsA.StressF, UnitsA.StressL)

            .UnitConvertors.FromAToB.Area = 1 / ComputeAreaConverionFactor(ModelUnits.Area, UnitsA.Area)
            .UnitConvertors.FromAToB.BarLength = 1 / ComputeLengthConverionFactor(ModelUnits.BarLength, UnitsA.BarLength)
            .UnitConvertors.FromAToB.Volume = 1 / ComputeVolumeConverionFactor(ModelUnits.Volume, UnitsA.Volume)


            .UnitConvertors.FromAToB.Weight = 1 / ComputeForceConverionFactor(ModelUnits.Weight, UnitsA.Weight)

            .UnitConvertors.FromAToB.BarDim = 1 / ComputeLengthConverionFactor(ModelUnits.BarDim, UnitsA.BarDim)
            .UnitConvertors.FromAToB.AstPerL = 1 / ComputeAstOverLConverionFactor(ModelUnits.AreaSteel, ModelUnits.BarSpacing, UnitsA.AreaSteel, UnitsA.BarSpacing)

            .UnitConvertors.FromAToB.Force = 1 / ComputeForceConverionFactor(ModelUnits.Force, UnitsA.Force)

            .UnitConvertors.FromAToB.BOQLength = 1 / ComputeLengthConverionFactor(ModelUnits.BOQLength, UnitsA.BOQLength)
            .UnitConvertors.FromAToB.BOQArea = 1 / ComputeAreaConverionFactor(ModelUnits.BOQLength, UnitsA.BOQLength)
            .UnitConvertors.FromAToB.BOQVol = 1 / ComputeVolumeConverionFactor(ModelUnits.BOQLength, UnitsA.BOQLength)

            .UnitConvertors.FromAToB.BOQWeight = 1 / ComputeForceConverionFactor(ModelUnits.BOQWeight, UnitsA.BOQWeight)

            .UnitConvertors.FromAToB.BOQWPerL = 1 / ComputeWOverLConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsA.BOQWeight, UnitsA.BOQLength)
            .UnitConvertors.FromAToB.BOQWPerA = 1 / ComputeWOverAConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsA.BOQWeight, UnitsA.BOQLength)
            .UnitConvertors.FromAToB.BOQWPerV = 1 / ComputeWOverVConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsA.BOQWeight, UnitsA.BOQLength)

        End With
        ' Compute Det to Model Units Factor.....

        With inPref
            ' Completes each factor by multiplying the stored 1 / (model→A) value by model→B.
            .UnitConvertors.FromAToB.XSSize = inPref.UnitConvertors.FromAToB.XSSize * ComputeLengthConverionFactor(ModelUnits.XSSize, UnitsB.XSSize)
            .UnitConvertors.FromAToB.Length = inPref.UnitConvertors.FromAToB.Length * ComputeLengthConverionFactor(ModelUnits.Length, UnitsB.Length)
            .UnitConvertors.FromAToB.RebarDia = inPref.UnitConvertors.FromAToB.RebarDia * ComputeLengthConverionFactor(ModelUnits.RebarDia, UnitsB.RebarDia)
            .UnitConvertors.FromAToB.BarSpacing = inPref.UnitConvertors.FromAToB.BarSpacing * ComputeLengthConverionFactor(ModelUnits.RebarDia, UnitsB.BarSpacing)

            .UnitConvertors.FromAToB.AreaSteel = inPref.UnitConvertors.FromAToB.AreaSteel * ComputeAreaConverionFactor(ModelUnits.AreaSteel, UnitsB.AreaSteel)
            .UnitConvertors.FromAToB.Moment = inPref.UnitConvertors.FromAToB.Moment * ComputeMomentConverionFactor(ModelUnits.MomentF, ModelUnits.MomentL, UnitsB.MomentF, UnitsB.MomentL)
            .UnitConvertors.FromAToB.Stress = inPref.UnitConvertors.FromAToB.Stress * ComputeStressConverionFactor(ModelUnits.StressF, ModelUnits.StressL, UnitsB.StressF, UnitsB.StressL)

            .UnitConvertors.FromAToB.Area = inPref.UnitConvertors.FromAToB.Area * ComputeAreaConverionFactor(ModelUnits.Area, UnitsB.Area)
            .UnitConvertors.FromAToB.BarLength = inPref.UnitConvertors.FromAToB.BarLength * ComputeLengthConverionFactor(ModelUnits.BarLength, UnitsB.BarLength)
            .UnitConvertors.FromAToB.Volume = inPref.UnitConvertors.FromAToB.Volume * ComputeVolumeConverionFactor(ModelUnits.Volume, UnitsB.Volume)

            .UnitConvertors.FromAToB.Weight = inPref.UnitConvertors.FromAToB.Weight * ComputeForceConverionFactor(ModelUnits.Weight, UnitsB.Weight)

            .UnitConvertors.FromAToB.BarDim = inPref.UnitConvertors.FromAToB.BarDim * ComputeLengthConverionFactor(ModelUnits.BarDim, UnitsB.BarDim)
            .UnitConvertors.FromAToB.AstPerL = inPref.UnitConvertors.FromAToB.AstPerL * ComputeAstOverLConverionFactor(ModelUnits.AreaSteel, ModelUnits.BarSpacing, UnitsB.AreaSteel, UnitsB.BarSpacing)

            .UnitConvertors.FromAToB.Force = inPref.UnitConvertors.FromAToB.Force * ComputeForceConverionFactor(ModelUnits.Force, UnitsB.Force)

            .UnitConvertors.FromAToB.BOQLength = inPref.UnitConvertors.FromAToB.BOQLength * ComputeLengthConverionFactor(ModelUnits.BOQLength, UnitsB.BOQLength)
            .UnitConvertors.FromAToB.BOQArea = inPref.UnitConvertors.FromAToB.BOQArea * ComputeAreaConverionFactor(ModelUnits.BOQLength, UnitsB.BOQLength)
            .UnitConvertors.FromAToB.BOQVol = inPref.UnitConvertors.FromAToB.BOQVol * ComputeVolumeConverionFactor(ModelUnits.BOQLength, UnitsB.BOQLength)

            .UnitConvertors.FromAToB.BOQWeight = inPref.UnitConvertors.FromAToB.BOQWeight * ComputeForceConverionFactor(ModelUnits.BOQWeight, UnitsB.BOQWeight)


            .UnitConvertors.FromAToB.BOQWPerL = inPref.UnitConvertors.FromAToB.BOQWPerL * ComputeWOverLConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsB.BOQWeight, UnitsB.BOQLength)
            .UnitConvertors.FromAToB.BOQWPerA = inPref.UnitConvertors.FromAToB.BOQWPerA * ComputeWOverAConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsB.BOQWeight, UnitsB.BOQLength)
            .UnitConvertors.FromAToB.BOQWPerV = inPref.UnitConvertors.FromAToB.BOQWPerV * ComputeWOverVConverionFactor(ModelUnits.BOQWeight, ModelUnits.BOQLength, UnitsB.BOQWeight, UnitsB.BOQLength)
        End With
    End Sub
    ''' <summary>
    ''' Builds a unit label from the display unit of the item and, for compound items, a second
    ''' unit. Examples: Stress with kN and mm gives "kN/mm^2"; BOQWPerL with kg and m gives "kg/m";
    ''' BOQArea in m gives "sqm". Item types with no case, such as Moment, give an empty label.
    ''' </summary>
    Public Overrides Function UnitLabel(ByVal inItemType As DataTypes, ByVal inShowParenthesis As Boolean) As String
        Dim Tmp1, Tmp2 As Integer
        Dim tmpl, tmpF As String
        Dim Dim_UnitFormat As sDODimDispFormat

        Select Case inItemType
            Case DataTypes.Length
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.Length
            Case DataTypes.XSSize
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.XSSize
            Case DataTypes.RebarDia
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.RebarDia
            Case DataTypes.RebarSpacing
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BarSpacing
            Case DataTypes.RebarArea
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.AreaSteel
            Case DataTypes.RebarAreaPerL
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.AstPerL
            Case DataTypes.Force
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.Force
            Case DataTypes.BOQArea
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQArea
            Case DataTypes.BOQWPerV
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQWeight
                Tmp2 = cAppDet.PrefMain.Units.DetItemUnits.BOQLength
            Case DataTypes.BOQLength
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQLength
            Case DataTypes.BOQVol
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQVol
            Case DataTypes.BOQWPerL
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQWeight
                Tmp2 = cAppDet.PrefMain.Units.DetItemUnits.BOQLength
            Case DataTypes.BOQWeight
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.BOQWeight
            Case DataTypes.Stress
                Tmp1 = cAppDet.PrefMain.Units.DetItemUnits.StressF
                Tmp2 = cAppDet.PrefMain.Units.DetItemUnits.StressL
            Case Else
                Tmp1 = 99
        End Select
        Dim_UnitFormat = cAppDet.PrefMain.Units.DimFormats
        tmpl = ""
        tmpF = ""
        ' The primary code is matched against both length and force members of eDetUnitsSystem,
        ' because weight and force items store a force unit here.
        Select Case Tmp1
            Case eDetUnitsSystem.Metric_m
                tmpl = "m"
            Case eDetUnitsSystem.Metric_mm
                tmpl = "mm"
            Case eDetUnitsSystem.Metric_cm
                tmpl = "cm"
            Case eDetUnitsSystem.Eng_ft
                tmpl = "ft"
            Case eDetUnitsSystem.Eng_in
                tmpl = "in"

            Case eDetUnitsSystem.Kilogram
                tmpl = "kg"
            Case eDetUnitsSystem.KiloNewton
                tmpl = "kN"
            Case eDetUnitsSystem.Kip
                tmpl = "Kip"
            Case eDetUnitsSystem.Newton
                tmpl = "N"
            Case eDetUnitsSystem.Pound
                tmpl = "lb"
            Case eDetUnitsSystem.Ton
                tmpl = "Ton"
            Case eDetUnitsSystem.MTon
                tmpl = "mTon"
            Case Else
                tmpl = ""

        End Select
        ' Tmp2 is set only for the compound types. For the others it stays 0 and the second lookup
        ' is skipped.
        If Tmp2 > 0 Then
            Select Case Tmp2
                Case eDetUnitsSystem.Metric_m
                    tmpF = "m"
                Case eDetUnitsSystem.Metric_mm
                    tmpF = "mm"
                Case eDetUnitsSystem.Metric_cm
                    tmpF = "cm"
                Case eDetUnitsSystem.Eng_ft
                    tmpF = "ft"
                Case eDetUnitsSystem.Eng_in
                    tmpF = "in"

                Case eDetUnitsSystem.Kilogram
                    tmpF = "kg"
                Case eDetUnitsSystem.KiloNewton
                    tmpF = "kN"
                Case eDetUnitsSystem.Kip
                    tmpF = "Kip"
                Case eDetUnitsSystem.Newton
                    tmpF = "N"
                Case eDetUnitsSystem.Pound
                    tmpF = "lb"
                Case eDetUnitsSystem.Ton
                    tmpF = "Ton"
                Case eDetUnitsSystem.MTon
                    tmpF = "mTon"
                Case Else
                    tmpF = ""
            End Select
        End If

        ' Prefixes and suffixes are joined with no space, so cubic metres read "cum" and weight
        ' per volume in kg and m reads "kg/cum".
        Select Case inItemType
            Case DataTypes.BOQArea
                tmpl = "sq" & tmpl
            Case DataTypes.BOQWPerV
                tmpl = tmpl & "/cu" & tmpF
            Case DataTypes.BOQVol
                tmpl = "cu" & tmpl
            Case DataTypes.BOQWPerL
                tmpl = tmpl & "/" & tmpF
            Case DataTypes.Stress
                tmpl = tmpl & "/" & tmpF & "^2"
        End Select

        ' Parentheses are added only around a non-empty label, so unmatched types return "" even
        ' when inShowParenthesis is True.
        If inShowParenthesis = True And tmpl <> "" Then
            tmpl = "(" & tmpl & ")"
        End If
        UnitLabel = tmpl
    End Function

    ''' <summary>
    ''' Rebuilds a coefficient table on each call, relative to the inch entry of 1, and returns to /
    ''' from. From feet to mm this is 25.4 / 0.0833333358 ≈ 304.8. A code outside the five lengths
    ''' reads a zero entry: as the target it gives 0, as the source it gives Infinity or NaN. A code
    ''' above 15 is outside the array.
    ''' </summary>
    Public Function ComputeLengthConverionFactor(ByRef inFrom As Integer, ByRef inTo As Integer) As Double
        Dim LenCoeff(15) As Double
        LenCoeff(eDetUnitsSystem.Metric_m) = 0.0254
        LenCoeff(eDetUnitsSystem.Metric_mm) = 25.4
        LenCoeff(eDetUnitsSystem.Metric_cm) = 2.54
        LenCoeff(eDetUnitsSystem.Eng_ft) = 0.0833333358168602
        LenCoeff(eDetUnitsSystem.Eng_in) = 1

        ComputeLengthConverionFactor = LenCoeff(inTo) / LenCoeff(inFrom)
    End Function
    ''' <summary>
    ''' Force coefficients relative to the pound entry of 1, divided the same way. From Kip to kN
    ''' this is 0.004448222 / 0.001 = 4.448222, and from Ton to Pound it is 1 / 0.0005 = 2000.
    ''' </summary>
    Public Function ComputeForceConverionFactor(ByRef inFrom As Integer, ByRef inTo As Integer) As Double
        Dim ForceCoeff(15) As Double
        ForceCoeff(eDetUnitsSystem.Pound) = 1
        ForceCoeff(eDetUnitsSystem.Kip) = 0.001
        ForceCoeff(eDetUnitsSystem.Ton) = 0.0005
        ForceCoeff(eDetUnitsSystem.MTon) = 0.0004535924
        ForceCoeff(eDetUnitsSystem.Newton) = 4.448222
        ForceCoeff(eDetUnitsSystem.KiloNewton) = 0.004448222
        ForceCoeff(eDetUnitsSystem.Kilogram) = 0.4535924

        ComputeForceConverionFactor = ForceCoeff(inTo) / ForceCoeff(inFrom)

    End Function
    ''' <summary>
    ''' Area and volume factors are the square and cube of the length factor. Inches to mm give
    ''' 645.16 and 16387.064.
    ''' </summary>
    Private Function ComputeAreaConverionFactor(ByRef inFrom As Integer, ByRef inTo As Integer) As Double
        Dim tmp As Double
        tmp = ComputeLengthConverionFactor(inFrom, inTo)
        ComputeAreaConverionFactor = tmp * tmp
    End Function
    Private Function ComputeVolumeConverionFactor(ByRef inFrom As Integer, ByRef inTo As Integer) As Double
        Dim tmp As Double
        tmp = ComputeLengthConverionFactor(inFrom, inTo)
        ComputeVolumeConverionFactor = tmp * tmp * tmp
    End Function
    ''' <summary>
    ''' Moment multiplies the force and length factors. From kip-in to kN-m this is 4.448222 ×
    ''' 0.0254 ≈ 0.11298.
    ''' </summary>
    Private Function ComputeMomentConverionFactor(ByRef inFFrom As Integer, ByRef inLFrom As Integer, ByRef inFTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpL, tmpF As Double
        tmpL = ComputeLengthConverionFactor(inLFrom, inLTo)
        tmpF = ComputeForceConverionFactor(inFFrom, inFTo)
        ComputeMomentConverionFactor = tmpF * tmpL
    End Function
    ''' <summary>
    ''' Stress divides the force factor by the area factor. From kip/in² to N/mm² this is 4448.222 /
    ''' 645.16 ≈ 6.8948.
    ''' </summary>
    Private Function ComputeStressConverionFactor(ByRef inFFrom As Integer, ByRef inLFrom As Integer, ByRef inFTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpA, tmpF As Double
        tmpA = ComputeAreaConverionFactor(inLFrom, inLTo)
        tmpF = ComputeForceConverionFactor(inFFrom, inFTo)
        ComputeStressConverionFactor = tmpF / tmpA
    End Function
    Private Function ComputeAstOverLConverionFactor(ByRef inAstFrom As Integer, ByRef inLFrom As Integer, ByRef inAstTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpA, tmpL As Double
        tmpA = ComputeAreaConverionFactor(inAstFrom, inAstTo)
        tmpL = ComputeLengthConverionFactor(inLFrom, inLTo)
        ComputeAstOverLConverionFactor = tmpA / tmpL
    End Function
    ''' <summary>
    ''' These three divide a weight factor by a length, area or volume factor of the same length
    ''' units, matching the BOQ weight-per-quantity fields.
    ''' </summary>
    Private Function ComputeWOverLConverionFactor(ByRef inWFrom As Integer, ByRef inLFrom As Integer, ByRef inWTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpW, tmpL As Double
        tmpW = ComputeForceConverionFactor(inWFrom, inWTo)
        tmpL = ComputeLengthConverionFactor(inLFrom, inLTo)
        ComputeWOverLConverionFactor = tmpW / tmpL
    End Function
    Private Function ComputeWOverAConverionFactor(ByRef inWFrom As Integer, ByRef inLFrom As Integer, ByRef inWTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpW, tmpA As Double
        tmpW = ComputeForceConverionFactor(inWFrom, inWTo)
        tmpA = ComputeAreaConverionFactor(inLFrom, inLTo)
        ComputeWOverAConverionFactor = tmpW / tmpA
    End Function
    Private Function ComputeWOverVConverionFactor(ByRef inWFrom As Integer, ByRef inLFrom As Integer, ByRef inWTo As Integer, ByRef inLTo As Integer) As Double
        Dim tmpW, tmpV As Double
        tmpW = ComputeForceConverionFactor(inWFrom, inWTo)
        tmpV = ComputeVolumeConverionFactor(inLFrom, inLTo)
        ComputeWOverVConverionFactor = tmpW / tmpV
    End Function

    ''' <summary>
    ''' Returns a String typed as Object. A unit not listed leaves tmpl unassigned, so the result is
    ''' Nothing rather than "".
    ''' </summary>
    Public Function UnitLengthLabel(ByRef inID As BasicUnitTypes) As Object
        Dim tmpl As String
        Select Case inID
            Case BasicUnitTypes.Meter
                tmpl = "m"
            Case BasicUnitTypes.Millimeter
                tmpl = "mm"
            Case BasicUnitTypes.Centimeter
                tmpl = "cm"
            Case BasicUnitTypes.Foot
                tmpl = "ft"
            Case BasicUnitTypes.Inch
                tmpl = "in"


        End Select
        UnitLengthLabel = tmpl
    End Function
    ''' <summary>
    ''' Feet use the short forms "sft" and "cft". The other units use "sq " and "cu " prefixes with
    ''' a space.
    ''' </summary>
    Public Function UnitAreaLabel(ByRef inID As BasicUnitTypes) As Object
        Dim tmpl As String
        Select Case inID
            Case BasicUnitTypes.Meter
                tmpl = "sq m"
            Case BasicUnitTypes.Millimeter
                tmpl = "sq mm"
            Case BasicUnitTypes.Centimeter
                tmpl = "sq cm"
            Case BasicUnitTypes.Foot
                tmpl = "sft"
            Case BasicUnitTypes.Inch
                tmpl = "sq in"
        End Select
        UnitAreaLabel = tmpl
    End Function
    Public Function UnitVolumeLabel(ByRef inID As BasicUnitTypes) As Object
        Dim tmpl As String
        Select Case inID
            Case BasicUnitTypes.Meter
                tmpl = "cu m"
            Case BasicUnitTypes.Millimeter
                tmpl = "cu mm"
            Case BasicUnitTypes.Centimeter
                tmpl = "cu cm"
            Case BasicUnitTypes.Foot
                tmpl = "cft"
            Case BasicUnitTypes.Inch
                tmpl = "cu in"
        End Select
        UnitVolumeLabel = tmpl
    End Function
    ''' <summary>
    ''' MTon is labelled "tonM" here, while UnitLabel writes "mTon" for the same kind of unit.
    ''' </summary>
    Public Function UnitForceLabel(ByRef inID As BasicUnitTypes) As Object
        Dim tmpl As String
        Select Case inID
            Case BasicUnitTypes.Pound
                tmpl = "lb"
            Case BasicUnitTypes.Kip
                tmpl = "kip"
            Case BasicUnitTypes.Ton
                tmpl = "ton"
            Case BasicUnitTypes.MTon
                tmpl = "tonM"
            Case BasicUnitTypes.Kilogram
                tmpl = "kg"
            Case BasicUnitTypes.Newton
                tmpl = "N"
            Case BasicUnitTypes.KiloNewton
                tmpl = "kN"
        End Select
        UnitForceLabel = tmpl
    End Function

#End Region

#Region "Initialize DimFormats"
    ''' <summary>
    ''' Sets default display formats. The m, cm and mm blocks write the same DispMetric.DecDisplay
    ''' grouping fields and the same ShowSymbols flag, so the millimetre block's values stay for all
    ''' three. Metric ends with grouping on and symbols off. Imperial defaults to feet-inch-fraction
    ''' text in eighths of an inch, with symbols shown and inches split into feet above 12.
    ''' </summary>
    Public Overrides Sub InitializeDimFormats(ByRef tmpFt As sDODimDispFormat)
        ' 1. Metric (Meters)
        tmpFt.DispMetric.DecDisplay.DecimalDigitM = 3
        tmpFt.DispMetric.DecDisplay.GroupDigit = 3
        tmpFt.DispMetric.DecDisplay.GroupSymb = ","
        tmpFt.DispMetric.DecDisplay.UseGroup = False
        tmpFt.DispMetric.ShowSymbols = False
        tmpFt.DispMetric.UnitSymbolM = "m"
        tmpFt.DispMetric.BasicSymbolM = "m"

        ' 2. Metric (Centimeters)
        tmpFt.DispMetric.DecDisplay.DecimalDigitCM = 2
        tmpFt.DispMetric.DecDisplay.GroupDigit = 3
        tmpFt.DispMetric.DecDisplay.GroupSymb = ","
        tmpFt.DispMetric.DecDisplay.UseGroup = False
        tmpFt.DispMetric.ShowSymbols = False
        tmpFt.DispMetric.UnitSymbolCM = "cm"
        tmpFt.DispMetric.BasicSymbolCM = "cm"

        ' 3. Metric (Milimeters)
        tmpFt.DispMetric.DecDisplay.DecimalDigitMM = 0
        tmpFt.DispMetric.DecDisplay.GroupDigit = 3
        tmpFt.DispMetric.DecDisplay.GroupSymb = ","
        tmpFt.DispMetric.DecDisplay.UseGroup = True
        tmpFt.DispMetric.ShowSymbols = False
        tmpFt.DispMetric.UnitSymbolMM = "mm"
        tmpFt.DispMetric.BasicSymbolMM = "mm"

        ' 4. Feet
        tmpFt.DispImp.DecDisplay.DecimalDigitFt = 3
        tmpFt.DispImp.DecDisplay.GroupDigit = 3
        tmpFt.DispImp.DecDisplay.GroupSymb = ","
        tmpFt.DispImp.DecDisplay.UseGroup = False
        tmpFt.DispImp.FtSeperator = " - "
        tmpFt.DispImp.FtSymbol = "'"
        tmpFt.DispImp.InFractOf = 8
        tmpFt.DispImp.InSymbol = """"
        tmpFt.DispImp.ShowSymbols = True
        tmpFt.DispImp.UseDecDisplay = False
        tmpFt.DispImp.MaxInch = 12.0#
    End Sub
#End Region

#Region "Convert feet into Feet-Inches Format"
    ''' <summary>
    ''' Splits a foot value into whole feet, whole inches and the inch fraction. The fraction is
    ''' truncated down to the nearest 1/inInFracOF and reduced. For example, 3.3 ft gives Ft 3, Inc
    ''' 3.6, DecVal Int(0.6 × 8) = 4, reduced to 1/2, so 3' - 3 1/2". A fraction within half a step
    ''' of the next inch is rounded up to a whole inch instead.
    ''' </summary>
    Private Function ConvertFeetToFtInFrac(ByRef inVal As Double, ByRef inInFracOF As Integer, _
                ByRef inFtSymbol As String, ByRef inFtSep As String, ByRef inInSymbol As String) As String

        Dim I, Denom, Nume As Integer
        Dim Sign As Integer, Ft, DecVal, Inc As Double
        Const SmallFact As Double = 0.5

        ' Math.Sign gives 0 for zero, which is formatted like a positive value without a minus
        ' sign.
        Sign = Math.Sign(inVal)
        Ft = Int(Math.Abs(inVal))
        Inc = (Math.Abs(inVal) - Ft) * 12
        DecVal = Inc - Int(Inc)
        Inc = Int(Inc)

        If (1 - DecVal) > SmallFact * (1 / inInFracOF) Then
            DecVal = Int(DecVal * inInFracOF)
            ' Searches from the largest divisor down for one that divides both the fraction
            ' denominator and the numerator, which reduces the fraction. A zero numerator stops at
            ' I = inInFracOF, giving 0/1, so no fraction is printed.
            For I = inInFracOF To 1 Step -1
                If Int(inInFracOF / I) = (inInFracOF / I) And Int(DecVal / I) = (DecVal / I) Then
                    Nume = DecVal / I
                    Denom = inInFracOF / I
                    Exit For
                End If
            Next
        ElseIf (1 - DecVal > 0) And (1 - DecVal <= SmallFact * (1 / inInFracOF)) Then
            Nume = 1 : Denom = 1
        Else
            Nume = 0 : Denom = 1
        End If
        If Nume = Denom Then
            Inc = Inc + 1
        End If
        ' An inch count carried up to 12 becomes a foot. For example, 4.995 ft gives Inc 11.94,
        ' rounds up to 12, and prints 5' - 0".
        If Inc >= 12 Then
            Ft = Ft + 1
            Inc = Inc - 12

        End If
        If Sign = -1 Then
            ' Str adds a leading space to non-negative numbers, which is why every piece passes
            ' through Trim. The sign is written separately because Ft and Inc are taken from the
            ' absolute value.
            ConvertFeetToFtInFrac = "-" & Trim(Str(Ft)) & inFtSymbol & inFtSep
        Else
            ConvertFeetToFtInFrac = Trim(Str(Ft)) & inFtSymbol & inFtSep
        End If
        ConvertFeetToFtInFrac = ConvertFeetToFtInFrac & Trim(Str(Inc))
        If (Nume <> Denom) And (Nume > 0) Then
            ConvertFeetToFtInFrac = ConvertFeetToFtInFrac & " " & Trim(Str(Nume)) & "/" & Trim(Str(Denom))
        End If
        ConvertFeetToFtInFrac = ConvertFeetToFtInFrac & inInSymbol

    End Function
    ''' <summary>
    ''' Like ConvertFeetToFtInFrac, but the input is inches. It is split into feet only when its
    ''' absolute value exceeds inMaxInch. With MaxInch 12, a value of 12 prints as 12" and 13.5
    ''' prints as 1' - 1 1/2". Whole feet are omitted when zero.
    ''' </summary>
    Private Function ConvertInchToFtInFrac(ByRef inVal As Double, ByRef inMaxInch As Double, ByRef inInFracOF As Integer, _
               ByRef inFtSymbol As String, ByRef inFtSep As String, ByRef inInSymbol As String) As String

        Dim I, Denom, Nume As Integer
        Dim Sign As Integer, Ft, DecVal, Inc As Double
        Const SmallFact As Double = 0.5

        Sign = Math.Sign(inVal)
        If Math.Abs(inVal) > inMaxInch Then
            Ft = Int(Math.Abs(inVal) / 12)
            Inc = Math.Abs(inVal) - (Ft * 12)
        Else
            Ft = 0
            Inc = Math.Abs(inVal)
        End If

        DecVal = Inc - Int(Inc)
        Inc = Int(Inc)

        If (1 - DecVal) > SmallFact * (1 / inInFracOF) Then
            DecVal = Int(DecVal * inInFracOF)
            For I = inInFracOF To 1 Step -1
                If Int(inInFracOF / I) = (inInFracOF / I) And Int(DecVal / I) = (DecVal / I) Then
                    Nume = DecVal / I
                    Denom = inInFracOF / I
                    Exit For
                End If
            Next
        ElseIf (1 - DecVal > 0) And (1 - DecVal <= SmallFact * (1 / inInFracOF)) Then
            Nume = 1 : Denom = 1
        Else
            Nume = 0 : Denom = 1
        End If
        If Nume = Denom Then
            Inc = Inc + 1
        End If
        ' Carries a foot when the rounded inch count exceeds inMaxInch. When MaxInch is below 12,
        ' this can apply after a split.
        If Inc > inMaxInch Then
            Ft = Ft + 1
            Inc = Inc - 12
        End If


        ' With MaxInch 12, a split remainder rounded up to exactly 12 is not caught above, so it
        ' is carried here. For example, 23.97 in gives Ft 1, Inc rounded up to 12, then 2' - 0".
        If Math.Abs(inVal) > inMaxInch Then
            If Inc >= 11.999 Then '' 11.999 is used for Accuracy
                Ft = Ft + 1
                Inc = 0.0#
            End If
        End If

        ' The minus sign is prefixed only for negative input, and the rest is appended to it. A
        ' zero or positive value starts from the empty function result.
        If Sign = -1 Then
            ConvertInchToFtInFrac = "-"
        End If
        If Ft > 0 Then
            ConvertInchToFtInFrac = ConvertInchToFtInFrac & Trim(Str(Ft)) & inFtSymbol & inFtSep
        End If
        ConvertInchToFtInFrac = ConvertInchToFtInFrac & Trim(Str(Inc))
        If (Nume <> Denom) And (Nume > 0) Then
            ConvertInchToFtInFrac = ConvertInchToFtInFrac & " " & Trim(Str(Nume)) & "/" & Trim(Str(Denom))
        End If
        ConvertInchToFtInFrac = ConvertInchToFtInFrac & inInSymbol

    End Function


#End Region

#Region " Update Drawing Status Bar"

#Region " Math Utility functions "

    ''' <summary>
    ''' Formats the drawing scale according to the preference DrgScalesID. For ID 1, 48 gives 1" = 4
    ''' ft, formatted by FormatDimension (4' - 0" under the defaults). ID 2 gives "(Scale 1:100)"
    ''' for 100. ID 3 gives 1/4 = 1'-0" for 48, using CInt(48 / 12) with half-to-even rounding. Any
    ''' other ID returns Nothing.
    ''' </summary>
    Public Overrides Function FormatDrawingScale(ByVal inScaleFact As Double) As String

        Select Case cAppDet.PrefMain.Drg.Setup.DrgScalesID

            Case 1 ' ft/in
                FormatDrawingScale = "(Scale 1"" = "
                FormatDrawingScale = FormatDrawingScale & FormatDimension(inScaleFact / 12, eDetUnitsSystem.Eng_ft)
                FormatDrawingScale = FormatDrawingScale & ")"

            Case 2 ' 1:
                FormatDrawingScale = "(Scale 1:" & inScaleFact
                FormatDrawingScale = FormatDrawingScale & ")"

            Case 3 ' 1/
                Dim ScaleFt As String

                ScaleFt = CStr(CInt(inScaleFact / 12))
                FormatDrawingScale = "(Scale 1/" & ScaleFt & " = 1'-0"""
                FormatDrawingScale = FormatDrawingScale & ")"

        End Select
    End Function

#End Region

#End Region

End Class
