' Keeps a keyed set of display units, each with a caption, label, scale factor and decimal count,
' and converts and formats numbers between those units and the data base units. InitializeFromFile
' loads the base units of one unit system from a comma-separated file. DerivedUnits then builds
' area, volume, stiffness, section and cost units from them, so ConvertTO, ConvertBack and
' UnitFormat work for a key only after that load or after Add. Separately, two fixed tables built
' in the constructor convert lengths between inch, foot, millimeter, centimeter and meter, either
' exactly or with rounded factors, while forces are converted through each caption's size in
' pounds. The Overridable members return identity values or plain defaults. Option Compare Text
' makes the caption matching and the system-name test ignore case.
Option Compare Text

Public Class CWorkUnits

    ''' <summary>
    ''' Upper index of UnitsNames; GetMainUnitList returns entries 1 to 16, so its list always has
    ''' 16 items.
    ''' </summary>
    Const MaxUnits As Short = 16
    Dim myName As String
    Dim myCaption As String
    Dim myParent As Object
    ''' <summary>
    ''' Units keyed by their key string (L, F, A, EI and so on); Collection keys ignore case, and
    ''' the members of the stored objects are read late bound.
    ''' </summary>
    Dim myUnits As New Collection
    ''' <summary>
    ''' Set only by InitializeFromFile from the L and F units; MomentFactor is their product, since
    ''' a moment is a force times a length.
    ''' </summary>
    Public LengthFactor As Double
    Public ForceFactor As Double
    Public MomentFactor As Double
    Public LengthName As String
    Public ForceName As String
    ''' <summary>
    ''' Length factors indexed (from, to) by LengthUnitTypes: a length in the from unit times the
    ''' cell gives it in the to unit. myLFactsApprox has the same shape and holds rounded
    ''' metric-imperial factors.
    ''' </summary>
    Dim myLFacts(,) As Double
    Dim myLFactsApprox(,) As Double

    Public DataBaseUnits As Integer
    Public PresentUnits As Integer
    Public DesignCodeUnits As Integer
    ''' <summary>
    ''' GetMainUnitList leaves out index 0.
    ''' </summary>
    Public UnitsNames(MaxUnits) As String

    Public Sub New()
        MyBase.New()
        ' The length tables must exist before any ConvertLength call, so they are built here.
        GenerateGenUnitFactors()
    End Sub

    Public Sub Clear()
        ' Removing from the last index down keeps the 1-based positions of the remaining items
        ' valid; counting up would skip every other item and then run past the end.
        For i As Short = myUnits.Count To 1 Step -1
            myUnits.Remove(i)
        Next
    End Sub
    ''' <summary>
    ''' The cell is read as (from, to), so Foot to Inch with inVal 2 gives 12 × 2 = 24, and with
    ''' inUseApprox Inch to Millimeter gives 25 instead of 25.4.
    ''' </summary>
    Public Function ConvertLength(ByVal inOld As LengthUnitTypes, ByVal inNew As LengthUnitTypes, ByVal inVal As Double, Optional ByVal inUseApprox As Boolean = False) As Double
        If inUseApprox Then
            ConvertLength = myLFactsApprox(inOld, inNew) * inVal
        Else
            ConvertLength = myLFacts(inOld, inNew) * inVal
        End If
    End Function
    ''' <summary>
    ''' Captions go through GetLengthEnumFromCaption, so "ft" and "Foot" give the same result; an
    ''' unknown caption becomes LengthUnitTypes.None, which is then used as the table index.
    ''' </summary>
    Public Function ConvertLength(ByVal inOld As String, ByVal inNew As String, ByVal inVal As Double, Optional ByVal inUseApprox As Boolean = False) As Double
        Dim iOld As LengthUnitTypes, iNew As LengthUnitTypes
        iOld = GetLengthEnumFromCaption(inOld) : iNew = GetLengthEnumFromCaption(inNew)
        If inUseApprox Then
            ConvertLength = myLFactsApprox(iOld, iNew) * inVal
        Else
            ConvertLength = myLFacts(iOld, iNew) * inVal
        End If
    End Function

    ''' <summary>
    ''' Both captions become pounds per unit and their ratio scales the value: Kip to Pound with 3
    ''' gives 1000 / 1 × 3 = 3000, and Kilonewton to Kip gives about 224.81 / 1000 = 0.2248 per kN.
    ''' </summary>
    Public Function ConvertForce(ByVal inOld As String, ByVal inNew As String, ByVal inVal As Double, Optional ByVal inUseApprox As Boolean = False) As Double
        ' Forces have no rounded factors, so inUseApprox gives the exact value too.
        ConvertForce = GetForcePoundsFromCaption(inOld) / GetForcePoundsFromCaption(inNew) * inVal
    End Function
    Public Function ConvertTemperature(ByVal inOld As String, ByVal inNew As String, ByVal inVal As Double, Optional ByVal inUseApprox As Boolean = False) As Double
        If inUseApprox Then
            ConvertTemperature = myLFactsApprox(inOld, inNew) * inVal
        Else
            ConvertTemperature = myLFacts(inOld, inNew) * inVal
        End If
    End Function

    ''' <summary>
    ''' Every cell starts at 1, so any pair not set below returns the value unchanged; the exact
    ''' factors then follow from 2.54 cm per inch and 12 inches per foot.
    ''' </summary>
    Private Sub GenerateGenUnitFactors()
        Dim i As Integer, j As Integer, tMaxIdx As Integer = 5

        ' tMaxIdx 5 gives rows and columns 0 to 5, and every LengthUnitTypes value used below must
        ' fall within that range.
        ReDim myLFacts(tMaxIdx, tMaxIdx), myLFactsApprox(tMaxIdx, tMaxIdx)

        For i = 0 To tMaxIdx : For j = 0 To tMaxIdx
                myLFacts(i, j) = 1# : myLFactsApprox(i, j) = 1.0#             'All Units are Identical
            Next : Next
        ' Each row is one source unit, and inverse cells are written out rather than computed, so
        ' changing a factor means changing its mirror cell too, e.g. Inch-Foot 1/12 and Foot-Inch
        ' 12.
        myLFacts(LengthUnitTypes.Inch, LengthUnitTypes.Inch) = 1.0#        'Now generate the known Factors
        myLFacts(LengthUnitTypes.Inch, LengthUnitTypes.Foot) = 1.0# / 12.0#
        myLFacts(LengthUnitTypes.Inch, LengthUnitTypes.Millimeter) = 2.54 * 10.0#
        myLFacts(LengthUnitTypes.Inch, LengthUnitTypes.Centimeter) = 2.54
        myLFacts(LengthUnitTypes.Inch, LengthUnitTypes.Meter) = 2.54 / 100.0#
        myLFacts(LengthUnitTypes.Foot, LengthUnitTypes.Inch) = 12.0#
        myLFacts(LengthUnitTypes.Foot, LengthUnitTypes.Foot) = 1.0#
        myLFacts(LengthUnitTypes.Foot, LengthUnitTypes.Millimeter) = 2.54 * 10.0# * 12.0#
        myLFacts(LengthUnitTypes.Foot, LengthUnitTypes.Centimeter) = 2.54 * 12.0#
        myLFacts(LengthUnitTypes.Foot, LengthUnitTypes.Meter) = 2.54 / 100.0# * 12.0#
        myLFacts(LengthUnitTypes.Millimeter, LengthUnitTypes.Inch) = 1.0# / 2.54 / 10.0#
        myLFacts(LengthUnitTypes.Millimeter, LengthUnitTypes.Foot) = 1.0# / 2.54 / 10.0# / 12.0#
        myLFacts(LengthUnitTypes.Millimeter, LengthUnitTypes.Millimeter) = 1#
        myLFacts(LengthUnitTypes.Millimeter, LengthUnitTypes.Centimeter) = 1.0# / 10.0#
        myLFacts(LengthUnitTypes.Millimeter, LengthUnitTypes.Meter) = 1.0# / 1000.0#
        myLFacts(LengthUnitTypes.Centimeter, LengthUnitTypes.Inch) = 1.0# / 2.54
        myLFacts(LengthUnitTypes.Centimeter, LengthUnitTypes.Foot) = 1.0# / 2.54 / 12.0#
        myLFacts(LengthUnitTypes.Centimeter, LengthUnitTypes.Millimeter) = 10.0#
        myLFacts(LengthUnitTypes.Centimeter, LengthUnitTypes.Centimeter) = 1.0#
        myLFacts(LengthUnitTypes.Centimeter, LengthUnitTypes.Meter) = 1.0# / 100.0#
        myLFacts(LengthUnitTypes.Meter, LengthUnitTypes.Inch) = 100.0# / 2.54
        myLFacts(LengthUnitTypes.Meter, LengthUnitTypes.Foot) = 100.0# / 2.54 / 12.0#
        myLFacts(LengthUnitTypes.Meter, LengthUnitTypes.Millimeter) = 1000.0#
        myLFacts(LengthUnitTypes.Meter, LengthUnitTypes.Centimeter) = 100.0#
        myLFacts(LengthUnitTypes.Meter, LengthUnitTypes.Meter) = 1.0#

        ' The approximate table starts as a copy of the exact one, so metric-to-metric and
        ' same-unit cells stay exact; only the cells below are replaced.
        For i = 0 To tMaxIdx : For j = 0 To tMaxIdx
                myLFactsApprox(i, j) = myLFacts(i, j)
            Next : Next
        ' The rounded factors take an inch as 25 mm or 2.5 cm, a foot as 10 inches or 25 cm, and a
        ' meter as 40 inches or 4 feet; e.g. 3 m to ft gives 12 instead of about 9.84.
        myLFactsApprox(LengthUnitTypes.Inch, LengthUnitTypes.Foot) = 1.0# / 10.0#
        myLFactsApprox(LengthUnitTypes.Inch, LengthUnitTypes.Millimeter) = 25.0#
        myLFactsApprox(LengthUnitTypes.Inch, LengthUnitTypes.Centimeter) = 2.5
        myLFactsApprox(LengthUnitTypes.Inch, LengthUnitTypes.Meter) = 1.0# / 40.0#
        myLFactsApprox(LengthUnitTypes.Foot, LengthUnitTypes.Inch) = 10.0#
        myLFactsApprox(LengthUnitTypes.Foot, LengthUnitTypes.Millimeter) = 10.0# * 25.0#
        myLFactsApprox(LengthUnitTypes.Foot, LengthUnitTypes.Centimeter) = 25.0#
        myLFactsApprox(LengthUnitTypes.Foot, LengthUnitTypes.Meter) = 1.0# / 4.0#
        myLFactsApprox(LengthUnitTypes.Millimeter, LengthUnitTypes.Inch) = 1.0# / 25.0#
        myLFactsApprox(LengthUnitTypes.Millimeter, LengthUnitTypes.Foot) = 1.0# / 25.0# / 10.0#
        myLFactsApprox(LengthUnitTypes.Centimeter, LengthUnitTypes.Inch) = 0.4
        myLFactsApprox(LengthUnitTypes.Centimeter, LengthUnitTypes.Foot) = 0.04
        myLFactsApprox(LengthUnitTypes.Meter, LengthUnitTypes.Inch) = 1.0# * 40.0#
        myLFactsApprox(LengthUnitTypes.Meter, LengthUnitTypes.Foot) = 4.0#

    End Sub
    ''' <summary>
    ''' Matching ignores case because of Option Compare Text, so "M" and "m" both give Meter and
    ''' "MM" gives Millimeter.
    ''' </summary>
    Public Function GetLengthEnumFromCaption(ByVal inCap As String) As LengthUnitTypes
        ' If inCaption is None, LengthUnitTypes.None is returned
        Select Case inCap
            Case "In", "Inch" : Return LengthUnitTypes.Inch
            Case "Ft", "Foot" : Return LengthUnitTypes.Foot
            Case "mm", "Millimeter" : Return LengthUnitTypes.Millimeter
            Case "cm", "Centimeter" : Return LengthUnitTypes.Centimeter
            Case "m", "Meter" : Return LengthUnitTypes.Meter
        End Select
        Return LengthUnitTypes.None
    End Function
    ''' <summary>
    ''' MTon ≈ 2204.6 lb, Kilogram ≈ 2.2046 lb, Kilonewton ≈ 224.81 lb and Newton ≈ 0.2248 lb;
    ''' matching ignores case, so "kn" works like "kN".
    ''' </summary>
    Public Function GetForcePoundsFromCaption(ByVal inCap As String) As Double
        ' One unit in pounds, for the names GetForceUnitList gives and their short forms. MTon is
        ' the metric ton of 1000 kg and Ton, listed with the English units, 2000 lb. Any other
        ' caption counts as a pound.
        Select Case inCap
            Case "MTon" : Return 1000.0# / 0.4535924
            Case "Kilogram", "Kgf" : Return 1.0# / 0.4535924
            Case "Kilonewton", "kN" : Return 1000.0# / 4.448222
            Case "Newton", "N" : Return 1.0# / 4.448222
            Case "Ton" : Return 2000.0#
            Case "Kip" : Return 1000.0#
        End Select
        Return 1.0#
    End Function
    ''' <summary>
    ''' Default property, so units(key) reads a factor. A key not in the collection raises from the
    ''' lookup. Setting a factor here recomputes neither the derived units nor LengthFactor,
    ''' ForceFactor and MomentFactor.
    ''' </summary>
    Default Public Property Factor(ByVal key1 As String) As Double
        Get
            Factor = myUnits(key1).factor
        End Get
        Set(ByVal Value As Double)
            myUnits(key1).factor = Value
        End Set
    End Property
    Public ReadOnly Property Label(ByVal key1 As String) As String
        Get
            ' A missing key gives Nothing instead of raising, unlike Factor and Decimals.
            On Error Resume Next
            Label = myUnits(key1).Label
        End Get
    End Property
    Public ReadOnly Property Decimals(ByVal key1 As String) As Short
        Get
            ' Raises for a key not in the collection.
            Decimals = myUnits(key1).Decimals
        End Get
    End Property

    ''' <summary>
    ''' Returns the live collection, not a copy, so items added or removed through it change this
    ''' object.
    ''' </summary>
    Public ReadOnly Property Units() As Collection
        Get
            Units = myUnits
        End Get
    End Property
    Public Property Caption() As String
        Get
            Caption = myCaption
        End Get
        Set(ByVal Value As String)
            myCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Adding a key that already exists makes Collection.Add raise error 457; the handler then
    ''' updates the stored unit in place, so a second Add for a key replaces its caption, label,
    ''' factor and decimals. A key repeated in the file therefore keeps its last line, and
    ''' DerivedUnits overwrites any derived key the file lists. Any other error returns without
    ''' adding and without raising.
    ''' </summary>
    Public Sub Add(ByRef key1 As String, ByRef cap As String, ByRef Label1 As String, ByRef fact As Double, ByRef decs As Short)
        Dim tempunit As CWorkUnit
        On Error GoTo Handle
        tempunit = New CWorkUnit
        myUnits.Add(tempunit.Create(key1, cap, Label1, fact, decs), key1)
        Exit Sub
Handle:
        If Err.Number = 457 Then
            tempunit = myUnits.Item(key1)
            tempunit.Caption = cap
            tempunit.Label = Label1
            tempunit.Factor = fact
            tempunit.Decimals = decs
        Else
        End If
    End Sub

    ''' <summary>
    ''' A key not in the collection raises.
    ''' </summary>
    Public Sub Remove(ByRef key1 As String)
        myUnits.Remove(key1)
    End Sub
    ''' <summary>
    ''' Replaces the units with those the work units file lists for inSystem, then adds the derived
    ''' units. Each line is System,Key,Caption,Label,Factor,Decimals; lines of other systems, such as
    ''' the heading line, are skipped. Factor is the size of the shown unit in data base (kip-inch)
    ''' units, as ConvertTO and ConvertBack use it. The system must list the base units L, M, SF, X
    ''' and R, and F for the force. Returns False when the file lists nothing for inSystem; a file
    ''' that cannot be read raises "Resource Files Not Found.".
    ''' </summary>
    Public Function InitializeFromFile(ByVal inFile As String, ByVal inSystem As WorkUnitTypes) As Boolean
        Dim fNum As Integer
        Dim aStr As String
        Dim sArr() As String
        Dim nFound As Integer

        On Error GoTo L0
        ' The file is opened before Clear, so a file that cannot be opened jumps to L0 with the
        ' old units still in place.
        fNum = FreeFile()
        FileOpen(fNum, inFile, OpenMode.Input)
        Clear()
        While Not EOF(fNum)
            aStr = LineInput(fNum)
            ' Fields are split on every comma, so a caption or label that contains a comma shifts
            ' the later fields.
            sArr = aStr.Split(",".ToCharArray)
            ' At least six fields are needed; extra fields are ignored and shorter lines skipped.
            ' A Decimals field too large for a Short raises and ends at L0 with the same message
            ' as a missing file.
            If sArr.GetUpperBound(0) >= 5 AndAlso sArr(0).Trim = inSystem.ToString Then
                ' Val reads "." as the decimal point whatever the regional settings.
                Add(sArr(1).Trim, sArr(2).Trim, sArr(3).Trim, Val(sArr(4)), CShort(Val(sArr(5))))
                ' Counts matched lines, including lines that update a repeated key.
                nFound += 1
            End If
        End While
        FileClose(fNum)
        ' From here on, errors from DerivedUnits or the lookups below, such as a missing L or F
        ' unit, raise as they are instead of being reported as a missing file.
        On Error GoTo 0

        ' The units were already cleared, so on False the collection is empty and the length and
        ' force fields keep their earlier values.
        If nFound = 0 Then Return False
        DerivedUnits()
        LengthName = Label("L")
        ForceName = Label("F")
        ' Raises if the system lacks L or F; L and F factors of 12 and 1000 give a MomentFactor of
        ' 12000.
        LengthFactor = Me.Factor("L")
        ForceFactor = Me.Factor("F")
        MomentFactor = Me.Factor("F") * Me.Factor("L")
        Return True
L0:
        FileClose(fNum)
        Throw New Exception("Resource Files Not Found.")
    End Function
    ''' <summary>
    ''' Each derived factor is built from the base factors, so it scales with its dimension: an L
    ''' factor of 12 gives A 144 and V 1728, and CL 1/12 because the length is in the denominator.
    ''' Order matters: EL reads EI, and CA and CV read A and V, so those must be added first. A
    ''' missing M, SF, X or R raises out of InitializeFromFile.
    ''' </summary>
    Private Sub DerivedUnits()
        Dim cap As String
        cap = "$"
        Add("A", "Area", Label("L") & "^2", Me.Factor("L") ^ 2, Decimals("L"))
        Add("V", "Volume", Label("L") & "^3", Me.Factor("L") ^ 3, Decimals("L"))
        Add("ML", "Mass/Length", Label("M") & "/" & Label("L"), Me.Factor("M") / Me.Factor("L"), 2)
        Add("EI", "Modulus-Inertia", Label("SF") & "-" & Label("X") & "^2", Me.Factor("SF") * Me.Factor("X") ^ 2, 0)
        Add("EA", "Modulus-Area", Label("SF"), Me.Factor("SF"), 0)
        Add("EL", "Stiffness", Label("SF") & "-" & Label("X"), Me.Factor("EI") / Me.Factor("X"), 0)
        Add("XA", "XSArea", Label("X") & "^2", Me.Factor("X") ^ 2, Decimals("R"))
        ' Decimals("R") / 2 is a Double passed to a Short parameter, so it rounds to even: 3
        ' decimals give 1.5 → 2, and 5 give 2.5 → 2.
        Add("SX", "Modulus", Label("X") & "^3", Me.Factor("X") ^ 3, Decimals("R") / 2)
        Add("ESX", "Modulus-Modulus", Label("SF") & "-" & Label("X"), Me.Factor("SF") / Me.Factor("X"), 0)
        Add("MI", "Moment-Inertia", Label("X") & "^4", Me.Factor("X") ^ 4, Decimals("R") / 2)
        Add("WC", "Warping-Constant", Label("X") & "^6", Me.Factor("X") ^ 6, Decimals("R") / 2)

        Add("D", "Deformation", Label("X"), Me.Factor("X"), 2)
        ' Cost has factor 1, so values in "$" pass through ConvertTO and ConvertBack unchanged.
        Add("C", "Cost", cap, 1, 2)
        'add a cost per unit length, unit area,unit volume, unit mass
        'no factor needed for cost units
        Add("CL", "Cost/Length", cap & "/" & Label("L"), 1 / Me.Factor("L"), 2)
        Add("CA", "Cost/Area", cap & "/" & Label("A"), 1 / Me.Factor("A"), 2)
        Add("CV", "Cost/Volume", cap & "/" & Label("V"), 1 / Me.Factor("V"), 2)
        Add("CM", "Cost/Mass", cap & "/" & Label("M"), 1 / Me.Factor("M"), 2)
    End Sub


    ''' <summary>
    ''' The decimal count picks the pattern; leading # placeholders add no padding. With showLabel
    ''' the pattern adds the current culture's group separators and the label follows a space, so
    ''' 1234.5 at 2 decimals gives "1,234.50" plus the label; without it the result is "1234.50".
    ''' Counts above 7, or negative, use 8 decimals, and a missing key raises.
    ''' </summary>
    Public Function UnitFormat(ByRef var1 As Double, ByRef key1 As String, Optional ByRef showLabel As Boolean = False) As String
        Dim tempFormat As String, tempString As String
        If showLabel Then
            Select Case myUnits(key1).Decimals
                Case 0 : tempFormat = "###,###,##0"
                Case 1 : tempFormat = "#,###,##0.0"
                Case 2 : tempFormat = "####,##0.00"
                Case 3 : tempFormat = "###,##0.000"
                Case 4 : tempFormat = "##,##0.0000"
                Case 5 : tempFormat = "#,##0.00000"
                Case 6 : tempFormat = "###0.000000"
                Case 7 : tempFormat = "##0.0000000"
                Case Else : tempFormat = "#0.00000000"
            End Select
        Else
            Select Case myUnits(key1).Decimals
                Case 0 : tempFormat = "########0"
                Case 1 : tempFormat = "######0.0"
                Case 2 : tempFormat = "######0.00"
                Case 3 : tempFormat = "#####0.000"
                Case 4 : tempFormat = "####0.0000"
                Case 5 : tempFormat = "###0.00000"
                Case 6 : tempFormat = "###0.000000"
                Case 7 : tempFormat = "##0.0000000"
                Case Else : tempFormat = "#0.00000000"
            End Select
        End If
        tempString = Format(var1, tempFormat)
        If showLabel Then tempString = tempString & " " & myUnits(key1).Label

        UnitFormat = tempString
    End Function
    ''' <summary>
    ''' Gives the same patterns and output as UnitFormat in every case.
    ''' </summary>
    Public Function UnitFormatD(ByRef var1 As Double, ByRef key1 As String, Optional ByRef showLabel As Boolean = False) As String
        Dim tempFormat As String, tempString As String
        If showLabel Then
            Select Case myUnits(key1).Decimals
                Case 0 : tempFormat = "###,###,##0"
                Case 1 : tempFormat = "#,###,##0.0"
                Case 2 : tempFormat = "####,##0.00"
                Case 3 : tempFormat = "###,##0.000"
                Case 4 : tempFormat = "##,##0.0000"
                Case 5 : tempFormat = "#,##0.00000"
                Case 6 : tempFormat = "###0.000000"
                Case 7 : tempFormat = "##0.0000000"
                Case Else : tempFormat = "#0.00000000"
            End Select
        Else
            Select Case myUnits(key1).Decimals
                Case 0 : tempFormat = "########0"
                Case 1 : tempFormat = "######0.0"
                Case 2 : tempFormat = "######0.00"
                Case 3 : tempFormat = "#####0.000"
                Case 4 : tempFormat = "####0.0000"
                Case 5 : tempFormat = "###0.00000"
                Case 6 : tempFormat = "###0.000000"
                Case 7 : tempFormat = "##0.0000000"
                Case Else : tempFormat = "#0.00000000"
            End Select
        End If
        tempString = Format(var1, tempFormat)
        If showLabel Then tempString = tempString & " " & myUnits(key1).Label

        UnitFormatD = tempString
    End Function


    Public Function ConvertBack(ByRef var1 As Double, ByRef key1 As String) As Double
        ' Simply a lightly disguised linear function for converting between displayed units and what is here called
        ' data base units which is simply the units used for a certain set of data.
        ConvertBack = var1 / Me.Factor(key1)
    End Function

    ''' <summary>
    ''' ConvertBack divides by the same factor, so the two undo each other: a factor of 12 turns 2
    ''' into 24 and back. A zero factor makes ConvertBack return infinity or NaN rather than raise.
    ''' </summary>
    Public Function ConvertTO(ByRef var1 As Double, ByRef key1 As String) As Double
        ConvertTO = var1 * Me.Factor(key1)
    End Function

    ''' <summary>
    ''' The base class keeps every conversion at factor 1 or identity and formats with fixed
    ''' patterns.
    ''' </summary>
    Overridable Function GetnCurrentConversionFactor(ByVal inItemType As DataTypes) As Double
        GetnCurrentConversionFactor = 1.0#
    End Function

    Overridable Function UnitLabel(ByVal inItemType As DataTypes, ByVal inShowParenthesis As Boolean) As String
        'based on the present unit I should be able to retrieve the units for a given data type
        UnitLabel = ""
    End Function

    Overridable Function ConvertUnitAndFormatNumber(ByVal inVal As Double, ByVal inItemType As DataTypes) As String
        ' "####.0##" has no 0 before the point, so 12 shows as "12.0" and 0.25 as ".25".
        ConvertUnitAndFormatNumber = Format(inVal, "####.0##")
    End Function

    Overridable Function ConvertUnitAndFormatBarLength(ByVal inVal As Double) As String
        'the type here is assumed to be length so there is no need to specify?
        ConvertUnitAndFormatBarLength = Format(inVal, "####.0##")
    End Function

    Overridable Function ConvertUnitAndFormatBarLengthForBOQ(ByVal inVal As Double) As String
        'the type here is assumed to be length so there is no need to specify?
        ConvertUnitAndFormatBarLengthForBOQ = Format(inVal, "####.0##")
    End Function


    ''' <summary>
    ''' CDbl parses with the current culture and raises for text that is not a number.
    ''' </summary>
    Overridable Function GetNumberFromFormat(ByVal inVal As String, ByVal inItemType As DataTypes) As Double
        'The inverse of convertunitandFormatnumber
        GetNumberFromFormat = CDbl(inVal)
    End Function


    Overridable Sub AssignUnitCodes(ByRef inPref As sDOItemUnits, ByRef inUnitCode As Integer)
    End Sub

    Overridable Sub ComputeCurrentUnitConversionFactors(ByRef inPref As sDetPrefUnits)
    End Sub

    Overridable Sub ComputeUnitConversionFactorsAToB(ByVal inUnitA As Integer, ByVal inUnitB As Integer, ByRef inPref As sDetPrefUnits)
    End Sub

    Overridable Function ConvertUnitFromDetToModel(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ConvertUnitFromDetToModel = inVal
    End Function


    Overridable Function ConvertUnitFromModelToDet(ByRef inVal As Double, ByRef inItemType As DataTypes) As Double
        ConvertUnitFromModelToDet = inVal
    End Function

    Overridable Function ConvertUnitFromAToB(ByRef inVal As Double, ByRef inItemType As DataTypes) As Double
        ConvertUnitFromAToB = inVal
    End Function


    Overridable Function ConvertToModelUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ConvertToModelUnits = inVal
    End Function


    Overridable Sub InitializeDimFormats(ByRef tmpFt As sDODimDispFormat)
    End Sub

    Overridable Function FormatDrawingScale(ByVal inScaleFact As Double) As String
        FormatDrawingScale = ""
    End Function

    ''' <summary>
    ''' inShowUnit has no effect here; "####0.0#" keeps one or two decimals, so 3 gives "3.0".
    ''' </summary>
    Overridable Function FormatLengthCords(ByVal inVal As Double, Optional ByVal inShowUnit As Boolean = True) As String
        'the type here is assumed to be length so there is no need to specify?
        FormatLengthCords = Format(inVal, "####0.0#")
    End Function



    ''' <summary>
    ''' Item i of the result is UnitsNames(i + 1), and entries never assigned come back as Nothing.
    ''' </summary>
    Overridable Function GetMainUnitList() As String()
        Dim ret(MaxUnits - 1) As String, i As Integer
        For i = 1 To MaxUnits
            ret(i - 1) = UnitsNames(i)
        Next
        GetMainUnitList = ret
    End Function

    ''' <summary>
    ''' GetLengthEnumFromCaption matches every name here.
    ''' </summary>
    Overridable Function GetLengthUnitList() As String()
        GetLengthUnitList = New String() {"Meter", "Centimeter", "Millimeter", "Foot", "Inch"}
    End Function
    ''' <summary>
    ''' Each name is a case in GetForcePoundsFromCaption except Pound, which gets 1 through its
    ''' default.
    ''' </summary>
    Overridable Function GetForceUnitList() As String()
        GetForceUnitList = New String() {"MTon", "Kilogram", "Kilonewton", "Newton", "Ton", "Kip", "Pound"}

    End Function
    Overridable Function GetAreaUnitList() As String()
        GetAreaUnitList = New String() {"Sq m", "Sq cm", "Sq mm", "Sq ft", "Sq in"}
    End Function
    Overridable Function GetVolumeUnitList() As String()
        GetVolumeUnitList = New String() {"Cu m", "Cu cm", "Cu mm", "Cu ft", "Cu in"}
    End Function

    ''' <summary>
    ''' All four names are also force captions, so ConvertForce converts between them as weights.
    ''' </summary>
    Overridable Function GetWeightUnitList() As String()
        GetWeightUnitList = New String() {"MTon", "Kilogram", "Ton", "Pound"}

    End Function

    ''' <summary>
    ''' Of these, GetLengthEnumFromCaption matches only Foot and Ft; "Feet" and "'" give None, as do
    ''' "Inches" and "''" in the inch list.
    ''' </summary>
    Overridable Function GetFeetUnitList() As String()
        GetFeetUnitList = New String() {"Feet", "Foot", "Ft", "'"}
    End Function

    Overridable Function GetInchUnitList() As String()
        GetInchUnitList = New String() {"Inches", "Inch", "In", "''"}
    End Function

End Class
