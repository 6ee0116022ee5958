' Supplies concrete detailing rules (stirrup and bar spacing, development and lap lengths, bend
' radii and lips, steel ratios and bar sizes) behind one set of overridable methods:
' cDesignCodeConc holds the defaults and the ACI, BS and IS classes override them. Callers pass
' and receive model units. Each code class converts to its own design units with the
' ConvertFromModelToDesignUnits multiplier, and ConvertFromDesignToModelUnits divides by that same
' multiplier taken at 1, so only one table sets a code's units. Material strengths live in
' protected fields, in design units, and subclasses read them directly. The property setters
' convert into those fields, while the parameterless BS and IS constructors write the fields
' directly in design units. BS_97 must fill its anchorage table before any anchorage lookup, and
' both its constructors do so.
Option Compare Text
Option Explicit On
Option Strict On

''' <summary>
''' Both conversions return the value unchanged, so any class that overrides neither one works
''' directly in model units.
''' </summary>
Public Class cDesignCode
    Public Overridable Function ConvertFromModelToDesignUnits( _
              ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        Return inVal
    End Function
    ' Make this function an instance function to avoid problems with different forms of the design code
    Public Overridable Function ConvertFromDesignToModelUnits( _
              ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        Return inVal
    End Function
#Region " Conversion CONSTS "
    Private myCaption As String
    Private myDesignUnits As Integer
#End Region
End Class

''' <summary>
''' Holds the default rule set for concrete codes. These methods do no unit conversion, so their
''' constants are in model units, and any rule a code class does not override falls back to them.
''' </summary>
Public Class cDesignCodeConc
    Inherits cDesignCode
    ''' <summary>
    ''' Strengths are held in design units, whatever the class's Stress multiplier makes them (psi
    ''' for ACI, MPa for BS and IS), and subclass formulas read these fields without converting.
    ''' </summary>
    Protected myConcFc As Double
    Protected myRebarFy As Double
    Protected myRebarFys As Double
    Protected myRebarFu As Double
    ''' <summary>
    ''' Read by the BS anchorage lookups and the IS bond modifier to choose a bar class.
    ''' </summary>
    Protected myRebarType As RebarTypesForLd
    ''' <summary>
    ''' Read by the ACI 05 seismic stirrup spacing; the other classes ignore it.
    ''' </summary>
    Protected mySeismicLevel As DesignSeismicLevels

    ' Public properties
    Public Property ConcFc() As Double ' specified in the model units
        Get
            ' The getter reverses the setter's conversion through the virtual pair, so the caller
            ' gets back model units; under ACI, 4000 stored returns 4.
            Return ConvertFromDesignToModelUnits(myConcFc, DataTypes.Stress)
        End Get
        Set(value As Double)
            ' Stores in design units through the virtual conversion, so the concrete subclass
            ' decides the units: 4 becomes 4000 under ACI and 27.58 under BS or IS.
            myConcFc = ConvertFromModelToDesignUnits(value, DataTypes.Stress)
        End Set
    End Property
    Public Property RebarFy() As Double  ' specified in the model units
        Get
            Return ConvertFromDesignToModelUnits(myRebarFy, DataTypes.Stress)
        End Get
        Set(value As Double)
            myRebarFy = ConvertFromModelToDesignUnits(value, DataTypes.Stress)
        End Set
    End Property
    Public Property RebarFys() As Double  ' specified in the model units
        Get
            Return ConvertFromDesignToModelUnits(myRebarFys, DataTypes.Stress)
        End Get
        Set(value As Double)
            myRebarFys = ConvertFromModelToDesignUnits(value, DataTypes.Stress)
        End Set
    End Property
    ''' <summary>
    ''' An enum, stored and returned without conversion.
    ''' </summary>
    Public Property SeismicLevel() As DesignSeismicLevels
        Get
            Return mySeismicLevel
        End Get
        Set(value As DesignSeismicLevels)
            mySeismicLevel = value
        End Set
    End Property
    Public Property RebarType() As RebarTypesForLd
        Get
            Return myRebarType
        End Get
        Set(value As RebarTypesForLd)
            myRebarType = value
        End Set
    End Property
    ''' <summary>
    ''' Returns 18 for any section; ACI 05, BS and IS replace it.
    ''' </summary>
    Public Overridable Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inAv As Double, ByVal inAvt As Double) As Double
        Const cResult As Double = 18 ' dummy return
        Return cResult
    End Function
    ''' <summary>
    ''' Twelve diameters of the smaller bar; for a bar of 0.75 that is 9.
    ''' </summary>
    Public Overridable Function MaxBeamStirrupSpacingSeismic(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inDbSmall As Double, ByVal inDbStirrup As Double, ByVal inDistX As Double, ByVal inSpanL As Double) As Double
        Return inDbSmall * 12
    End Function
    ''' <summary>
    ''' Forty bar diameters; the spacing argument plays no part here.
    ''' </summary>
    Public Overridable Function DevelopmentLengthInTensionBasic( _
                ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Return inDb * 40
    End Function
    ''' <summary>
    ''' The neutral multiplier 1, so the basic length passes through unchanged unless a code class
    ''' overrides this.
    ''' </summary>
    Public Overridable Function DevLengthInTensionMidfier( _
                ByVal inDb As Double, ByVal inCover As Double, _
                ByVal inSpacing As Double, _
                ByVal inLoc As RebarLocations, _
                ByVal inCoating As RebarCoatingForLd, _
                ByVal isLightWeight As Boolean) As Double
        Const cResult As Double = 1
        Return cResult
    End Function
    ''' <summary>
    ''' Thirty bar diameters, spacing ignored.
    ''' </summary>
    Public Overridable Function DevelopmentLengthInCompBasic( _
                ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Return inDb * 30
    End Function
    ''' <summary>
    ''' Angles below 120 give 3 diameters and all others 4; a bar of 1 bent at 90 gets 3, and at 135
    ''' it gets 4.
    ''' </summary>
    Public Overridable Function RebarBendRadius(ByVal inDb As Double, ByVal inAngle As Double) As Double
        If inAngle < 120 Then
            Return inDb * 3
        Else
            Return inDb * 4
        End If
    End Function
    ''' <summary>
    ''' Six diameters for any angle or usage.
    ''' </summary>
    Public Overridable Function RebarBendExtension(ByVal inDb As Double, ByVal inAngle As Double, ByVal inType As RebarUsageTypes) As Double
        Return inDb * 6
    End Function
    ''' <summary>
    ''' Fifteen bar diameters; a bar of 0.75 needs 11.25.
    ''' </summary>
    Public Overridable Function MinLapLength(ByVal inDb As Double) As Double
        Return 15 * inDb
    End Function
    ''' <summary>
    ''' A flat 18 for every member type and location.
    ''' </summary>
    Public Overridable Function MaxBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Const cResult As Double = 18  ' dummy value
        Return cResult
    End Function
    ''' <summary>
    ''' Beams get the larger of 1 and the bar diameter (0.5 gives 1, 1.27 gives 1.27); every other
    ''' member type gets 3.
    ''' </summary>
    Public Overridable Function MinBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Dim s As Double = 3
        Select Case inMembType
            Case RCMemberTypes.Beams
                s = Math.Max(1.0#, inDb)
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Returns 0.002 for every member type; code classes start from this and replace the types they
    ''' list.
    ''' </summary>
    Public Overridable Function MinAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Const cResult As Double = 2 / 1000
        Return cResult
    End Function
    ''' <summary>
    ''' Returns 0.02 for every member type.
    ''' </summary>
    Public Overridable Function MaxAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Const cResult As Double = 2 / 100
        Return cResult
    End Function
    ''' <summary>
    ''' Returns 0.5 whatever the member type or location.
    ''' </summary>
    Public Overridable Function MinRebarDia(ByVal inMembType As RCMemberTypes, ByVal inLocation As RebarLocations) As Double
        Const cResult As Double = 1 / 2
        Return cResult
    End Function
    ''' <summary>
    ''' Returns 1.5 whatever the member type or location.
    ''' </summary>
    Public Overridable Function MaxRebarDia(ByVal inMembType As RCMemberTypes, ByVal inLocation As RebarLocations) As Double
        Const cResult As Double = 3 / 2
        Return cResult
    End Function
End Class

''' <summary>
''' Adds no rules; it groups the reinforced-concrete codes under one base.
''' </summary>
Public Class cDsnCodeConcRC
    Inherits cDesignCodeConc
End Class

''' <summary>
''' Multiplies only stress and force-type values: Stress, Force and Moment are multiplied by 1000
''' and every length and area by 1, so ACI design lengths stay in the model's length units.
''' </summary>
Public Class cDsnCodeConcRC_ACI
    Inherits cDsnCodeConcRC
    ''' <summary>
    ''' Leaves every strength at 0 until the properties are set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Square root of the stored fc in design units; with the ACI multiplier, 4 ksi is stored as
    ''' 4000, which gives 63.25. It is 0 while fc is unset.
    ''' </summary>
    Protected Function FcSqrt() As Double
        Return Math.Sqrt(myConcFc)
    End Function

    ''' <summary>
    ''' Every data type yields a nonzero multiplier (the default is 1), so the division is always
    ''' defined; a stress of 4000 comes back as 4.
    ''' </summary>
    Public Overrides Function ConvertFromDesignToModelUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ' divide by the model-to-design multiplier
        Dim lcDummy As Double
        lcDummy = ConvertFromModelToDesignUnits(1, inItemType)

        Return inVal / lcDummy
    End Function
    ''' <summary>
    ''' A data type not listed keeps a multiplier of 1, so it passes through unchanged.
    ''' </summary>
    Public Overrides Function ConvertFromModelToDesignUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        Dim lcMult As Double = 1
        Select Case inItemType
            Case DataTypes.RebarDia, DataTypes.XSSize, DataTypes.RebarSpacing, DataTypes.Length
                lcMult = 1
            Case DataTypes.Force
                lcMult = 1000
            Case DataTypes.Moment
                lcMult = 1000
            Case DataTypes.RebarArea
                lcMult = 1
            Case DataTypes.RebarAreaPerL
                lcMult = 1
            Case DataTypes.Stress
                lcMult = 1000 ' ksi to psi
        End Select
        Return inVal * lcMult
    End Function

End Class

''' <summary>
''' Adds no rules of its own; it takes the ACI unit conversion and every cDesignCodeConc default.
''' </summary>
Public Class cDsnCodeConcRC_ACI_99
    Inherits cDsnCodeConcRC_ACI
    Public Sub New()

    End Sub
End Class


''' <summary>
''' Overrides the spacing, development, bend and ratio rules. The compression length, minimum
''' spacing and bar-diameter limits still come from cDesignCodeConc.
''' </summary>
Public Class cDsnCodeConcRC_ACI_05
    Inherits cDsnCodeConcRC_ACI
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Goes through the properties, so the strengths are given in model units and stored ×1000. The
    ''' seismic level stays at its enum default until it is set.
    ''' </summary>
    Public Sub New(ByVal inFc As Double, ByVal inFy As Double, ByVal inFys As Double)
        ConcFc = inFc
        RebarFy = inFy
        RebarFys = inFys
        ' these are default values
        RebarType = RebarTypesForLd.Deformed1
    End Sub
    ''' <summary>
    ''' Example without torsion: depth 20, width 12, fc 4000, Av 0.4, fys 60000 give Vs 24000 and Vc
    ''' 4 × 63.25 × 20 × 12 = 60720. Vs does not exceed Vc, so the spacing is min(24, 10) = 10.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inAv As Double, ByVal inAvt As Double) As Double
        Dim dLimitSpacing As Double = inDepth
        Dim dConfineSpacing As Double = 2 * inDepth + 2 * (inBw - inCover)
        Dim s As Double
        ' Any torsion steel takes the confinement path and ignores Av and the shear comparison.
        If inAvt > 0 Then
            s = Math.Min(12, dConfineSpacing / 8)
        Else
            Dim dVc As Double
            Dim dVs As Double
            ' Both sides are in design units because myRebarFys and FcSqrt read the ×1000 stored
            ' strengths.
            dVs = inAv * myRebarFys
            dVc = 4 * Me.FcSqrt() * inDepth * inBw
            ' Only a Vs strictly above Vc halves the limits, to depth/4 and 12; equality keeps
            ' depth/2 and 24.
            If dVs > dVc Then
                s = Math.Min(12, dLimitSpacing / 4)
            Else
                s = Math.Min(24, dLimitSpacing / 2)
            End If
        End If
        ' MyBase here is the ACI class, whose XSSize multiplier is 1, so s returns unchanged.
        Return MyBase.ConvertFromDesignToModelUnits(s, DataTypes.XSSize)
    End Function
    ''' <summary>
    ''' High seismic near either end: depth 20, a small bar of 0.75 and a stirrup of 0.375 give
    ''' min(5, 6, 9, 12) = 5. Elsewhere, or at any other level, the result is min(10, 24) = 10.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacingSeismic(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inDbSmall As Double, ByVal inDbStirrup As Double, ByVal inDistX As Double, ByVal inSpanL As Double) As Double
        Dim s As Double
        Select Case mySeismicLevel
            Case DesignSeismicLevels.High
                ' The end zone is two depths measured from either support, so both the distance to
                ' the start and the span remaining are tested.
                If inDistX <= 2 * inDepth Or inSpanL - inDistX <= 2 * inDepth Then
                    s = Math.Min(inDepth / 4, 8 * inDbSmall)
                    s = Math.Min(s, 24 * inDbStirrup)
                    s = Math.Min(s, 12)
                Else
                    s = Math.Min(inDepth / 2, 24)
                End If
            Case Else
                s = Math.Min(inDepth / 2, 24)
        End Select
        Return MyBase.ConvertFromDesignToModelUnits(s, DataTypes.XSSize)
    End Function
    Public Overrides Function DevelopmentLengthInTensionBasic(ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Dim d As Double
        Dim dMult As Double
        Dim dCs As Double = 0
        Dim dLambda As Double

        ' With dCs fixed at 0, the ratio is spacing over diameter, capped at 2.5. A zero spacing
        ' makes the ratio 0, and the division by it makes the length infinite.
        d = (inSpacing + dCs) / (inDb)
        d = Math.Min(2.5, d)
        ' Bars of 0.75 (#6) or smaller take the 0.8 size factor.
        If inDb <= 0.75 Then
            dLambda = 0.8
        Else
            dLambda = 1
        End If
        ' Example: fy 60000, fc 4000, spacing 1.5 and bar 0.75 give a ratio of 2. Then 0.075 ×
        ' 60000 / 63.25 / 2 = 35.6, and × 0.8 = 28.5 bar diameters, 21.3 long; the length is
        ' floored at 12.
        dMult = 0.075 * (myRebarFy / Me.FcSqrt()) * (1 / d)
        dMult *= dLambda * inDb
        ' The 12 floor is in design units, which equal model lengths under ACI.
        dMult = Math.Max(dMult, 12)
        Return MyBase.ConvertFromDesignToModelUnits(dMult, DataTypes.XSSize)
    End Function
    ''' <summary>
    ''' The factors multiply, then cap, then take lightweight. Top plus epoxy with tight cover gives
    ''' 1.3 × 1.5 = 1.95, capped to 1.7, and lightweight concrete then makes it 2.21, so the result
    ''' can exceed the cap.
    ''' </summary>
    Public Overrides Function DevLengthInTensionMidfier(ByVal inDb As Double, ByVal inCover As Double, ByVal inSpacing As Double, ByVal inLoc As RebarLocations, ByVal inCoating As RebarCoatingForLd, ByVal isLightWeight As Boolean) As Double
        Dim lcLoc As Double  'top factor
        Dim lcCoating As Double  'epox factor
        Dim lcLW As Double  'light weight
        Dim lcTotal As Double  'lc to return

        Select Case inLoc
            Case RebarLocations.Top
                lcLoc = 1.3
            Case Else
                lcLoc = 1
        End Select
        Select Case inCoating
            Case RebarCoatingForLd.Eppoxy
                ' Epoxy takes 1.5 when either the cover is under 3 diameters or the spacing under
                ' 6; both must be met to drop to 1.2.
                If inCover < 3 * inDb Or inSpacing < 6 * inDb Then
                    lcCoating = 1.5
                Else
                    lcCoating = 1.2
                End If
            Case RebarCoatingForLd.None
                lcCoating = 1
        End Select
        lcTotal = lcLoc * lcCoating
        lcTotal = Math.Min(lcTotal, 1.7)  'cap
        If isLightWeight = True Then
            lcLW = 1.3
        Else
            lcLW = 1
        End If
        lcTotal = lcTotal * lcLW
        Return lcTotal
    End Function
    ''' <summary>
    ''' All three diameter bands give 12 × inDb, so the lip is 12 diameters for any size, angle or
    ''' usage.
    ''' </summary>
    Public Overrides Function RebarBendExtension(ByVal inDb As Double, ByVal inAngle As Double, ByVal inType As RebarUsageTypes) As Double
        Dim lcExt As Double
        Select Case inDb
            Case Is < 1.02
                lcExt = 12 * inDb
            Case 1.02 To 1.4
                lcExt = 12 * inDb
            Case Else
                lcExt = 12 * inDb
        End Select
        Return lcExt
    End Function
    ''' <summary>
    ''' The bands choose 4, 5 or 6 diameters and then one diameter is removed: 0.75 gives 3 − 0.75 =
    ''' 2.25, 1.27 gives 6.35 − 1.27 = 5.08, and 1.41 gives 8.46 − 1.41 = 7.05. The angle is not
    ''' used.
    ''' </summary>
    Public Overrides Function RebarBendRadius(ByVal inDb As Double, ByVal inAngle As Double) As Double
        Dim lcRad As Double
        Select Case inDb
            Case Is < 1.02
                lcRad = 4 * inDb
            Case 1.02 To 1.4
                lcRad = 5 * inDb
            Case Else
                lcRad = 6 * inDb
        End Select
        Return lcRad - inDb
    End Function

    ''' <summary>
    ''' Starts from the base 0.002, which any member type not listed keeps.
    ''' </summary>
    Public Overrides Function MinAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = MyBase.MinAstRatioFlexure(inMembType)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                lcResult = 0.0018
            Case RCMemberTypes.Beams
                lcResult = 2 / 1000
            Case RCMemberTypes.Columns
                lcResult = 1 / 100
            Case RCMemberTypes.Walls
                lcResult = 0.0018
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Columns get 8 %; every other member type gets 4 %.
    ''' </summary>
    Public Overrides Function MaxAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = 4 / 100
        Select Case inMembType
            Case RCMemberTypes.Columns
                lcResult = 8 / 100
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' A fixed 12 whatever the bar diameter.
    ''' </summary>
    Public Overrides Function MinLapLength(ByVal inDb As Double) As Double
        Return 12
    End Function
    ''' <summary>
    ''' Slabs take min(3h, 24) and walls min(3h, 18), so a depth of 5 gives 15 for both and a depth
    ''' of 8 gives 24 and 18. Other types keep the base 18.
    ''' </summary>
    Public Overrides Function MaxBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Dim lcResult As Double
        lcResult = MyBase.MaxBarSpacing(inMembType, inDb, inDepth, inLocation)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                lcResult = Math.Min(inDepth * 3, 24)
            Case RCMemberTypes.Walls
                lcResult = Math.Min(inDepth * 3, 18)
        End Select
        Return lcResult
    End Function
End Class

''' <summary>
''' Adds no rules; it groups the BS editions.
''' </summary>
Public Class cDsnCodeConcRC_BS
    Inherits cDsnCodeConcRC
End Class


''' <summary>
''' Works in millimetres, newtons and MPa internally and converts on entry and exit. Tension and
''' compression anchorage come from a table of diameter multiples.
''' </summary>
Public Class cDsnCodeConcRC_BS_97
    Inherits cDsnCodeConcRC_BS
    ''' <summary>
    ''' Rows hold the concrete band and action and columns the bar class, as listed in
    ''' InitializeData; each entry is a multiple of the bar diameter.
    ''' </summary>
    Private myAnchorLength(,) As Int16
    ''' <summary>
    ''' Writes the fields directly, so 25, 500 and 250 are already MPa and bypass the conversion.
    ''' The table is then filled so that anchorage lookups work.
    ''' </summary>
    Public Sub New()
        myConcFc = 25.0#
        myRebarFy = 500.0#
        myRebarFys = 250.0#
        RebarType = RebarTypesForLd.Deformed1
        Me.InitializeData()
    End Sub
    ''' <summary>
    ''' Values go through the properties as model units, so 4 ksi is stored as 27.58 MPa.
    ''' </summary>
    Public Sub New(ByVal inFc As Double, ByVal inFy As Double, ByVal inFys As Double)
        ConcFc = inFc
        RebarFy = inFy
        RebarFys = inFys
        RebarType = RebarTypesForLd.Deformed1
        Me.InitializeData()
    End Sub
    Private Function InitializeData() As FunctionResponse
        Dim lcResult As FunctionResponse
        ' ReDim takes upper bounds, giving 12 rows by 5 columns, and it allocates a fresh zeroed
        ' array on every call.
        ReDim myAnchorLength(11, 4) 'concshapes, rebar types
        ' concShapes
        '   0       25MPa and less, tension
        '   1       25MPa and less, compression
        '   2       25MPa and less, compression lap
        '   3       30MPa and less, tension
        '   4       30MPa and less, compression
        '   5       30MPa and less, compression lap
        '   6       35MPa and less, tension
        '   7       35MPa and less, compression
        '   8       35MPa and less, compression lap
        '   9       Greater  35MPa, tension
        '   10      Greater  35MPa, compression
        '   11      Greater  35MPa, compression lap
        ' rebarTypes
        '   0       Yield <= 275
        '   1       plain
        '   2       deformed type 1
        '   3       deformed type 2
        '   4       welded fabric
        ' = the constant from the table * Bar Diameter
        myAnchorLength(0, 0) = 43
        myAnchorLength(0, 1) = 79
        myAnchorLength(0, 2) = 55
        myAnchorLength(0, 3) = 44
        myAnchorLength(0, 4) = 34


        myAnchorLength(1, 0) = 34
        myAnchorLength(1, 1) = 63
        myAnchorLength(1, 2) = 44
        myAnchorLength(1, 3) = 35
        myAnchorLength(1, 4) = 28


        myAnchorLength(2, 0) = 43
        myAnchorLength(2, 1) = 79
        myAnchorLength(2, 2) = 55
        myAnchorLength(2, 3) = 44
        myAnchorLength(2, 4) = 34


        myAnchorLength(3, 0) = 39
        myAnchorLength(3, 1) = 72
        myAnchorLength(3, 2) = 50
        myAnchorLength(3, 3) = 40
        myAnchorLength(3, 4) = 31


        myAnchorLength(4, 0) = 32
        myAnchorLength(4, 1) = 58
        myAnchorLength(4, 2) = 40
        myAnchorLength(4, 3) = 32
        myAnchorLength(4, 4) = 25


        myAnchorLength(5, 0) = 39
        myAnchorLength(5, 1) = 72
        myAnchorLength(5, 2) = 50
        myAnchorLength(5, 3) = 40
        myAnchorLength(5, 4) = 31


        myAnchorLength(6, 0) = 36
        myAnchorLength(6, 1) = 67
        myAnchorLength(6, 2) = 47
        myAnchorLength(6, 3) = 38
        myAnchorLength(6, 4) = 29


        myAnchorLength(7, 0) = 29
        myAnchorLength(7, 1) = 53
        myAnchorLength(7, 2) = 38
        myAnchorLength(7, 3) = 30
        myAnchorLength(7, 4) = 23


        myAnchorLength(8, 0) = 36
        myAnchorLength(8, 1) = 67
        myAnchorLength(8, 2) = 47
        myAnchorLength(8, 3) = 38
        myAnchorLength(8, 4) = 29


        myAnchorLength(9, 0) = 34
        myAnchorLength(9, 1) = 62
        myAnchorLength(9, 2) = 44
        myAnchorLength(9, 3) = 35
        myAnchorLength(9, 4) = 27


        myAnchorLength(10, 0) = 27
        myAnchorLength(10, 1) = 50
        myAnchorLength(10, 2) = 35
        myAnchorLength(10, 3) = 28
        myAnchorLength(10, 4) = 22


        myAnchorLength(11, 0) = 34
        myAnchorLength(11, 1) = 62
        myAnchorLength(11, 2) = 44
        myAnchorLength(11, 3) = 35
        myAnchorLength(11, 4) = 27
        Return lcResult
    End Function

    ''' <summary>
    ''' A Boolean overload next to the five-argument override; the caller's argument list picks it.
    ''' Depth 20, width 12 and cover 1.5 become 508, 304.8 and 38.1 mm, so the confinement term is
    ''' 1549.4. Torsion gives min(300, 193.7) = 193.7, and no torsion gives min(600, 254) = 254.
    ''' </summary>
    Overloads Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inIncludeTorsion As Boolean) As Double
        ' all values internal
        ' convert to original units
        Dim dLimitSpacing As Double = ConvertFromModelToDesignUnits(inDepth, DataTypes.XSSize)
        Dim dConfineSpacing As Double
        Dim b As Double = ConvertFromModelToDesignUnits(inBw, DataTypes.XSSize)
        Dim lcCover As Double = ConvertFromModelToDesignUnits(inCover, DataTypes.XSSize)
        dConfineSpacing = 2 * dLimitSpacing + 2 * (b - lcCover)
        Dim s As Double
        If inIncludeTorsion Then
            s = Math.Min(300, dConfineSpacing / 8)
        Else
            s = Math.Min(600, dLimitSpacing / 2)
        End If
        Return MyBase.ConvertFromDesignToModelUnits(s, DataTypes.XSSize)
    End Function
    ''' <summary>
    ''' Returns the depth itself, in model units, whatever the seismic inputs.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacingSeismic(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inDbSmall As Double, ByVal inDbStirrup As Double, ByVal inDistX As Double, ByVal inSpanL As Double) As Double
        Return inDepth
    End Function
    ''' <summary>
    ''' Spacing is ignored; the length is a table multiple of the diameter.
    ''' </summary>
    Public Overrides Function DevelopmentLengthInTensionBasic(ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Return Me.BasicTensionAnchorageLength(inDb)
    End Function
    ''' <summary>
    ''' Each factor applies only when the cover is under two diameters. A top bar of 1 with cover
    ''' 1.5 gets 2, a corner bar gets 1.4, and every other case gets 1.
    ''' </summary>
    Public Overrides Function DevLengthInTensionMidfier(ByVal inDb As Double, ByVal inCover As Double, ByVal inSpacing As Double, ByVal inLoc As RebarLocations, ByVal inCoating As RebarCoatingForLd, ByVal isLightWeight As Boolean) As Double
        ' Note : the modifier is applied once for both straight bars and bends
        Dim lcResult As Double = 1
        Select Case inLoc
            Case RebarLocations.Top
                If inCover < inDb * 2 Then lcResult = 2
            Case RebarLocations.Corner
                If inCover < inDb * 2 Then lcResult = 1.4
            Case RebarLocations.CornerTop
                If inCover < inDb * 2 Then lcResult = 2
        End Select


        Return lcResult
    End Function
    ''' <summary>
    ''' A fixed 18 whatever the arguments; the Boolean overload is the one that works from the
    ''' section.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inAv As Double, ByVal inAvt As Double) As Double
        Return 18
    End Function
    ''' <summary>
    ''' Example: a bar of 0.5 in is 12.7 mm, CInt gives 13, and the allowance is 130. The bend
    ''' radius is 38.35 mm, so the lip is 130 − 38.35 − 6.35 = 85.3 mm, or 3.36 in. Both angle
    ''' branches hold the same table, so the angle does not change the result.
    ''' </summary>
    Public Overrides Function RebarBendExtension(ByVal inDb As Double, ByVal inAngle As Double, ByVal inType As RebarUsageTypes) As Double
        ' refer to BS 8110.1997 Table 3.1 Minimum Bend Diameters
        Dim dDia As Double
        Dim dDiaBarAlt As Double
        Dim ld As Double
        Dim lcResult As Double
        dDia = ConvertFromModelToDesignUnits(inDb, DataTypes.RebarDia)
        ' The angle 12 passed on is ignored by RebarBendRadius. Its model-unit radius is converted
        ' back to millimetres here.
        ld = ConvertFromModelToDesignUnits(Me.RebarBendRadius(inDb, 12), DataTypes.RebarDia)
        ' <150 and >=150 are the same
        If inAngle < 150 Then
            ' max bend
            Select Case CInt(dDia)
                ' CInt rounds to the nearest integer, with halves going to even, and Select takes
                ' the first matching case, so 40 falls in 33 To 40 and only 41 and above reach the
                ' last case.
                Case Is <= 8
                    dDiaBarAlt = 110
                Case 9 To 10
                    dDiaBarAlt = 115
                Case 11 To 12
                    dDiaBarAlt = 125
                Case 13 To 16
                    dDiaBarAlt = 130
                Case 17 To 20
                    dDiaBarAlt = 190
                Case 21 To 25
                    dDiaBarAlt = 240
                Case 26 To 32
                    dDiaBarAlt = 305
                Case 33 To 40
                    dDiaBarAlt = 380
                Case Is >= 40
                    dDiaBarAlt = 475
            End Select
        Else
            ' generic
            Select Case CInt(dDia)
                Case Is <= 8
                    dDiaBarAlt = 110
                Case 9 To 10
                    dDiaBarAlt = 115
                Case 11 To 12
                    dDiaBarAlt = 125
                Case 13 To 16
                    dDiaBarAlt = 130
                Case 17 To 20
                    dDiaBarAlt = 190
                Case 21 To 25
                    dDiaBarAlt = 240
                Case 26 To 32
                    dDiaBarAlt = 305
                Case 33 To 40
                    dDiaBarAlt = 380
                Case Is >= 40
                    dDiaBarAlt = 475
            End Select
        End If
        lcResult = dDiaBarAlt - ld - dDia / 2
        ' return model units
        Return ConvertFromDesignToModelUnits(lcResult, DataTypes.RebarDia)
    End Function
    ''' <summary>
    ''' The bands use the rounded millimetre diameter and then half a diameter is added. A bar of
    ''' 0.5 in (12.7 mm, band 13 To 16) gives 32 + 6.35 = 38.35 mm, returned as 1.51 in. The angle
    ''' is not used.
    ''' </summary>
    Public Overrides Function RebarBendRadius(ByVal inDb As Double, ByVal inAngle As Double) As Double
        ' refer to BS 8110.1997 Table 3.1 Minimum Bend Diameters
        Dim dRadius As Double
        Dim dDia As Double
        dDia = ConvertFromModelToDesignUnits(inDb, DataTypes.RebarDia)
        Select Case CInt(dDia)
            Case Is <= 6
                dRadius = 12
            Case 7 To 8
                dRadius = 16
            Case 9 To 10
                dRadius = 20
            Case 11 To 12
                dRadius = 24
            Case 13 To 16
                dRadius = 32
            Case 17 To 20
                dRadius = 70
            Case 21 To 25
                dRadius = 87
            Case 26 To 32
                dRadius = 112
            Case 33 To 40
                dRadius = 140
            Case Is >= 40
                dRadius = 175
        End Select
        dRadius += 0.5 * dDia
        ' return model units
        Return ConvertFromDesignToModelUnits(dRadius, DataTypes.RebarDia)
    End Function
    ''' <summary>
    ''' Divides by the multiplier for 1 of the same type, so a length of 254 mm returns as 10 in.
    ''' The inverse therefore holds for every data type.
    ''' </summary>
    Public Overrides Function ConvertFromDesignToModelUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ' divide by the model-to-design multiplier
        Dim lcDummy As Double
        lcDummy = ConvertFromModelToDesignUnits(1, inItemType)

        Return inVal / lcDummy
    End Function
    ''' <summary>
    ''' The multipliers take inches to millimetres, square inches to square millimetres, kips to
    ''' newtons and kip-inches to newton-millimetres. A data type not listed keeps 1.
    ''' </summary>
    Public Overrides Function ConvertFromModelToDesignUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ' ********** this is for BS
        ' return metric values
        Dim lcMult As Double = 1.0#
        Select Case inItemType
            Case DataTypes.RebarDia, DataTypes.XSSize, DataTypes.RebarSpacing, DataTypes.Length
                lcMult = 25.4
            Case DataTypes.Force
                lcMult = 4448.222
            Case DataTypes.Moment
                lcMult = 112984.83879999998
            Case DataTypes.RebarArea
                lcMult = 645.16
            Case DataTypes.RebarAreaPerL
                lcMult = 25.4
            Case DataTypes.Stress
                lcMult = 6.894757889515779  'ksi to mpa
        End Select
        Return inVal * lcMult
    End Function
    ''' <summary>
    ''' The compression anchorage multiple is scaled by 1.25, so a table multiple of 44 on a bar of
    ''' 1 gives 55.
    ''' </summary>
    Public Overrides Function DevelopmentLengthInCompBasic(ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Dim mLd As Double
        mLd = Me.BasicCompAnchorageLength(inDb)
        Return mLd * 1.25
    End Function
    ''' <summary>
    ''' A bar of 0.75 in gives 11.25 in, or 285.75 mm, which is raised to 300 mm and returned as
    ''' 11.81 in.
    ''' </summary>
    Public Overrides Function MinLapLength(ByVal inDb As Double) As Double
        Dim lcResult As Double = inDb * 15
        lcResult = Me.ConvertFromModelToDesignUnits(lcResult, DataTypes.Length)
        lcResult = Math.Max(lcResult, 300)
        Return Me.ConvertFromDesignToModelUnits(lcResult, DataTypes.Length)
    End Function

    ''' <summary>
    ''' myConcFc is in MPa here. CInt rounds it, and the first match wins, so 25 gives row 0, 26 to
    ''' 30 give row 3, 31 to 35 give row 6 and above 35 gives row 9.
    ''' </summary>
    Private Function BasicTensionAnchorageLength(ByVal inDb As Double) As Double
        Dim concShape As Integer, rebarType As Integer
        Dim mLd As Double
        mLd = 50
        Select Case CInt(myConcFc) 'concrete strength
            Case Is <= 25
                concShape = 0
            Case 25 To 30
                concShape = 3
            Case 30 To 35
                concShape = 6
            Case Is > 35
                concShape = 9
        End Select

        ' A yield of 275 MPa or less selects column 0 whatever the bar type.
        If myRebarFy <= 275 Then
            rebarType = 0
        Else
            Select Case myRebarType
                Case RebarTypesForLd.Plain
                    rebarType = 1
                Case RebarTypesForLd.Deformed1
                    rebarType = 2
                Case RebarTypesForLd.Deformed2
                    rebarType = 3
                Case RebarTypesForLd.Fabric
                    rebarType = 4
            End Select
        End If
        mLd = myAnchorLength(concShape, rebarType)
        Return mLd * inDb
    End Function
    ''' <summary>
    ''' Same selection as tension, but it uses the compression rows 1, 4, 7 and 10.
    ''' </summary>
    Private Function BasicCompAnchorageLength(ByVal inDb As Double) As Double
        Dim concShape As Integer, rebarType As Integer
        Dim mLd As Double
        mLd = 50

        Select Case CInt(myConcFc) 'concrete strength
            Case Is <= 25
                concShape = 1
            Case 25 To 30
                concShape = 4
            Case 30 To 35
                concShape = 7
            Case Is > 35
                concShape = 10
        End Select
        If myRebarFy <= 275 Then
            rebarType = 0
        Else
            Select Case myRebarType
                Case RebarTypesForLd.Plain
                    rebarType = 1
                Case RebarTypesForLd.Deformed1
                    rebarType = 2
                Case RebarTypesForLd.Deformed2
                    rebarType = 3
                Case RebarTypesForLd.Fabric
                    rebarType = 4
            End Select
        End If
        mLd = myAnchorLength(concShape, rebarType)
        Return mLd * inDb
    End Function
    ''' <summary>
    ''' Same selection again, on the compression-lap rows 2, 5, 8 and 11.
    ''' </summary>
    Private Function BasicCompLapLength(ByVal inDb As Double) As Double
        Dim concShape As Integer, rebarType As Integer
        Dim mLd As Double
        mLd = 50

        Select Case CInt(myConcFc) 'concrete strength
            Case Is <= 25
                concShape = 2
            Case 25 To 30
                concShape = 5
            Case 30 To 35
                concShape = 8
            Case Is > 35
                concShape = 11
        End Select
        If myRebarFy <= 275 Then
            rebarType = 0
        Else
            Select Case myRebarType
                Case RebarTypesForLd.Plain
                    rebarType = 1
                Case RebarTypesForLd.Deformed1
                    rebarType = 2
                Case RebarTypesForLd.Deformed2
                    rebarType = 3
                Case RebarTypesForLd.Fabric
                    rebarType = 4
            End Select
        End If
        mLd = myAnchorLength(concShape, rebarType)
        Return mLd * inDb
    End Function

    ''' <summary>
    ''' Slabs 0.0024, beams 0.002, columns and walls 0.004; any other type keeps the base 0.002.
    ''' </summary>
    Public Overrides Function MinAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = MyBase.MinAstRatioFlexure(inMembType)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                lcResult = 0.0024
            Case RCMemberTypes.Beams
                lcResult = 2 / 1000
            Case RCMemberTypes.Columns
                lcResult = 4 / 1000
            Case RCMemberTypes.Walls
                lcResult = 4 / 1000
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Columns get 6 %; everything else gets 4 %.
    ''' </summary>
    Public Overrides Function MaxAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = 4 / 100
        Select Case inMembType
            Case RCMemberTypes.Columns
                lcResult = 6 / 100
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Keeps the base rule: beams get the larger of 1 and the diameter, and others get 3.
    ''' </summary>
    Public Overrides Function MinBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Return MyBase.MinBarSpacing(inMembType, inDb, inDepth, inLocation)
    End Function
    Public Overrides Function MaxBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Dim lcResult As Double = MyBase.MaxBarSpacing(inMembType, inDb, inDepth, inLocation)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                ' For slabs the limit is three times the depth, converted to mm and capped at 750.
                ' For example, depth 12 in gives 914.4 mm, capped to 750 mm and returned as 29.53 in.
                ' Other member types keep the base 18.
                lcResult = inDepth * 3
                lcResult = Me.ConvertFromModelToDesignUnits(lcResult, DataTypes.XSSize)
                lcResult = Math.Min(lcResult, 750)
                lcResult = Me.ConvertFromDesignToModelUnits(lcResult, DataTypes.XSSize)
        End Select
        Return lcResult
    End Function

    ''' <summary>
    ''' Stirrups get 0.25. Columns and every other location give 0.5, the same as the base.
    ''' </summary>
    Public Overrides Function MinRebarDia(ByVal inMembType As RCMemberTypes, ByVal inLocation As RebarLocations) As Double
        Dim lcResult As Double = MyBase.MinRebarDia(inMembType, inLocation)
        Select Case inLocation
            Case RebarLocations.Stirrups
                lcResult = 0.25
            Case Else
                Select Case inMembType
                    Case RCMemberTypes.Columns
                        lcResult = 0.5
                End Select
        End Select

        Return lcResult
    End Function

End Class

''' <summary>
''' Adds no rules; it groups the IS editions.
''' </summary>
Public Class cDsnCodeConcRC_IS
    Inherits cDsnCodeConcRC
End Class


''' <summary>
''' Works in millimetres and MPa internally. Development lengths come from a bond-stress formula
''' instead of a table.
''' </summary>
Public Class cDsnCodeConcRC_IS_456_2000
    Inherits cDsnCodeConcRC_IS

    ''' <summary>
    ''' Writes MPa values straight into the fields, bypassing the conversion, as BS_97 does.
    ''' </summary>
    Public Sub New()
        myConcFc = 25
        myRebarFy = 500.0#
        myRebarFys = 250.0#
        RebarType = RebarTypesForLd.Deformed1
        Me.InitializeData()
    End Sub
    ''' <summary>
    ''' Inputs are model units converted by the properties, so 4 ksi is stored as 27.58 MPa.
    ''' </summary>
    Public Sub New(ByVal inFc As Double, ByVal inFy As Double, ByVal inFys As Double)
        ConcFc = inFc
        RebarFy = inFy
        RebarFys = inFys
        RebarType = RebarTypesForLd.Deformed1
        Me.InitializeData()
    End Sub
    Private Function InitializeData() As FunctionResponse
        Dim lcResult As FunctionResponse
        Return lcResult

    End Function

    ''' <summary>
    ''' A depth of 20 in is 508 mm, giving min(300, 381) = 300 mm.
    ''' </summary>
    Overloads Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inIncludeTorsion As Boolean) As Double
        ' all values internal
        ' convert to original units
        Dim d As Double = ConvertFromModelToDesignUnits(inDepth, DataTypes.XSSize)
        Dim s As Double = Math.Min(300, 0.75 * d)
        Return MyBase.ConvertFromDesignToModelUnits(s, DataTypes.XSSize)
    End Function
    ''' <summary>
    ''' The same formula as the non-seismic overload: the seismic level, end distance and bar sizes
    ''' do not change it.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacingSeismic(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inDbSmall As Double, ByVal inDbStirrup As Double, ByVal inDistX As Double, ByVal inSpanL As Double) As Double
        Dim d As Double = ConvertFromModelToDesignUnits(inDepth, DataTypes.XSSize)
        Dim s As Double = Math.Min(300, 0.75 * d)
        Return MyBase.ConvertFromDesignToModelUnits(s, DataTypes.XSSize)

    End Function
    ''' <summary>
    ''' Spacing is ignored; the bond formula gives the basic length.
    ''' </summary>
    Public Overrides Function DevelopmentLengthInTensionBasic(ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Return Me.BasicAnchorageLength(inDb)
    End Function
    ''' <summary>
    ''' Deformed1 bars have a 60 % higher bond stress, so their length is divided by 1.6; every
    ''' other bar type takes 1.
    ''' </summary>
    Public Overrides Function DevLengthInTensionMidfier(ByVal inDb As Double, ByVal inCover As Double, ByVal inSpacing As Double, ByVal inLoc As RebarLocations, ByVal inCoating As RebarCoatingForLd, ByVal isLightWeight As Boolean) As Double
        Dim dMult As Double = 1
        Select Case myRebarType
            Case RebarTypesForLd.Plain
                dMult = 1
            Case RebarTypesForLd.Deformed1
                dMult = 1 / 1.6
        End Select
        Return dMult
    End Function
    ''' <summary>
    ''' A fixed 12 whatever the arguments; the Boolean overload computes from the depth.
    ''' </summary>
    Public Overrides Function MaxBeamStirrupSpacing(ByVal inDepth As Double, ByVal inBw As Double, ByVal inCover As Double, ByVal inAv As Double, ByVal inAvt As Double) As Double
        Return 12
    End Function
    ''' <summary>
    ''' Example: a bar of 0.5 in is 12.7 mm. At 90° the bend counts 4 × 12.7 × 2 = 101.6, less the
    ''' 31.75 radius and 6.35, giving 63.5 mm, returned as 2.5 in.
    ''' </summary>
    Public Overrides Function RebarBendExtension(ByVal inDb As Double, ByVal inAngle As Double, ByVal inType As RebarUsageTypes) As Double
        Dim dDia As Double
        Dim le As Double
        Dim ld As Double
        Dim Lb As Double
        Dim s As Double
        Dim Kmult As Double
        dDia = ConvertFromModelToDesignUnits(inDb, DataTypes.RebarDia)
        le = ConvertFromModelToDesignUnits(Me.RebarBendRadius(inDb, 12), DataTypes.RebarDia)

        Lb = BasicAnchorageLength(inDb)
        ' Initialize
        Kmult = 4 * dDia * (inAngle / 45)
        s = 1

        Select Case inType
            Case RebarUsageTypes.Any
            Case RebarUsageTypes.Compression
            Case RebarUsageTypes.Shear
        End Select


        ' A bend is worth 4 bar diameters for each 45 degrees (IS 456 26.2.2.1); less the bend
        ' radius and half the bar, in millimetres, that leaves the straight lip.
        ld = Kmult - le - dDia / 2
        Return ConvertFromDesignToModelUnits(ld, DataTypes.RebarDia)

    End Function
    ''' <summary>
    ''' The rounded millimetre diameter picks the multiple: 16 and below take 2.5, and the larger
    ''' bands take about 4. A bar of 12.7 mm gives 31.75 mm and 20 mm gives 80 mm. The angle is not
    ''' used.
    ''' </summary>
    Public Overrides Function RebarBendRadius(ByVal inDb As Double, ByVal inAngle As Double) As Double
        Dim dDiaIn As Double
        Dim dReturn As Double

        ' get values to deal with
        dDiaIn = ConvertFromModelToDesignUnits(inDb, DataTypes.RebarDia)

        Select Case CInt(dDiaIn)
            Case Is <= 16
                dReturn = dDiaIn * 2.5
            Case 17 To 24
                dReturn = dDiaIn * 4
            Case 25 To 31
                dReturn = dDiaIn * (3.98)
            Case 32 To 39
                dReturn = dDiaIn * (4)
            Case 40 To 49
                dReturn = dDiaIn * (4)
            Case Is >= 50
                dReturn = dDiaIn * (4)
        End Select
        Return ConvertFromDesignToModelUnits(dReturn, DataTypes.RebarDia)
    End Function
    ''' <summary>
    ''' Divides by the multiplier for 1, so each model-to-design factor below is undone exactly.
    ''' </summary>
    Public Overrides Function ConvertFromDesignToModelUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ' divide by the model-to-design multiplier
        Dim lcDummy As Double

        lcDummy = ConvertFromModelToDesignUnits(1, inItemType)

        Return inVal / lcDummy
    End Function
    ''' <summary>
    ''' Same factors as BS_97: inches to millimetres, kips to newtons, and ksi to MPa for stress.
    ''' </summary>
    Public Overrides Function ConvertFromModelToDesignUnits(ByVal inVal As Double, ByVal inItemType As DataTypes) As Double
        ' return metric values
        Dim lcMult As Double = 1
        Select Case inItemType
            Case DataTypes.RebarDia, DataTypes.XSSize, DataTypes.RebarSpacing, DataTypes.Length
                lcMult = 25.4
            Case DataTypes.Force
                lcMult = 4448.222
            Case DataTypes.Moment
                lcMult = 112984.83879999998
            Case DataTypes.RebarArea
                lcMult = 645.16
            Case DataTypes.RebarAreaPerL
                lcMult = 25.4

            Case DataTypes.Stress
                lcMult = 6.894757889515779  'ksi to mpa

        End Select
        Return inVal * lcMult
    End Function
    ''' <summary>
    ''' Compression uses the same bond formula as tension, so both return the same length.
    ''' </summary>
    Public Overrides Function DevelopmentLengthInCompBasic(ByVal inDb As Double, ByVal inSpacing As Double) As Double
        Return Me.BasicAnchorageLength(inDb)
    End Function
    ''' <summary>
    ''' Fifteen diameters, raised to at least 300 mm; a bar of 0.5 in gives 190.5 mm, which is
    ''' lifted to 300 mm, or 11.81 in.
    ''' </summary>
    Public Overrides Function MinLapLength(ByVal inDb As Double) As Double
        Dim lcResult As Double = inDb * 15
        lcResult = Me.ConvertFromModelToDesignUnits(lcResult, DataTypes.Length)
        lcResult = Math.Max(lcResult, 300)
        Return Me.ConvertFromDesignToModelUnits(lcResult, DataTypes.Length)
    End Function

    ''' <summary>
    ''' CInt rounds first, and each grade takes its own bond stress up to the next grade. So
    ''' below 25 gives 1.2 (M20), 25 to 29 give 1.4, 30 to 34 give 1.5, 35 to 39 give 1.7, and 40
    ''' and above give 1.9.
    ''' </summary>
    Private Function BasicAnchorageLength(ByVal inDb As Double) As Double
        Dim mLd As Double
        Dim tau_bm As Double
        ' IS 456:2000 design bond stress by concrete strength
        Select Case CInt(myConcFc) 'concrete strength
            Case Is < 25
                tau_bm = 1.2
            Case 25 To 29
                tau_bm = 1.4
            Case 30 To 34
                tau_bm = 1.5
            Case 35 To 39
                tau_bm = 1.7
            Case Is >= 40
                tau_bm = 1.9
        End Select


        mLd = 0.87 * myRebarFy
        ' Bar stress 0.87 fy and bond stress are both in MPa, so the ratio is a pure multiple and
        ' the result keeps inDb's units. For example, fy 500 and fc 25 give 435 / 5.6 = 77.7 × inDb.
        Return (inDb * mLd) / (4 * tau_bm)



    End Function
    Private Function BasicCompLapLength(ByVal inDb As Double) As Double
        Dim lcResult As Double

        Return lcResult
    End Function

    ''' <summary>
    ''' Slabs 0.0024, beams 0.002, columns and walls 0.004; other types keep the base 0.002.
    ''' </summary>
    Public Overrides Function MinAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = MyBase.MinAstRatioFlexure(inMembType)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                lcResult = 0.0024
            Case RCMemberTypes.Beams
                lcResult = 0.002
            Case RCMemberTypes.Columns
                lcResult = 0.004
            Case RCMemberTypes.Walls
                lcResult = 0.004
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Columns get 6 %; every other member type gets 4 %.
    ''' </summary>
    Public Overrides Function MaxAstRatioFlexure(ByVal inMembType As RCMemberTypes) As Double
        Dim lcResult As Double = 0.04
        Select Case inMembType
            Case RCMemberTypes.Columns
                lcResult = 0.06
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Keeps the base rule: beams get the larger of 1 and the diameter, and others get 3.
    ''' </summary>
    Public Overrides Function MinBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Return MyBase.MinBarSpacing(inMembType, inDb, inDepth, inLocation)
    End Function
    ''' <summary>
    ''' Slabs take three times the depth, capped at 300 mm (IS 456 26.3.3). Other member types
    ''' keep the base 18.
    ''' </summary>
    Public Overrides Function MaxBarSpacing(ByVal inMembType As RCMemberTypes, ByVal inDb As Double, ByVal inDepth As Double, ByVal inLocation As RebarLocations) As Double
        Dim lcResult As Double = MyBase.MaxBarSpacing(inMembType, inDb, inDepth, inLocation)
        Select Case inMembType
            Case RCMemberTypes.Slabs
                lcResult = inDepth * 3
                lcResult = Me.ConvertFromModelToDesignUnits(lcResult, DataTypes.XSSize)
                lcResult = Math.Min(lcResult, 300)
                lcResult = Me.ConvertFromDesignToModelUnits(lcResult, DataTypes.XSSize)
        End Select
        Return lcResult
    End Function
    ''' <summary>
    ''' Stirrups get 0.25. Columns and all other locations get 0.5, matching the base.
    ''' </summary>
    Public Overrides Function MinRebarDia(ByVal inMembType As RCMemberTypes, ByVal inLocation As RebarLocations) As Double
        Dim lcResult As Double = MyBase.MinRebarDia(inMembType, inLocation)
        Select Case inLocation
            Case RebarLocations.Stirrups
                lcResult = 0.25
            Case Else
                Select Case inMembType
                    Case RCMemberTypes.Columns
                        lcResult = 0.5
                End Select
        End Select

        Return lcResult
    End Function
End Class

''' <summary>
''' Declares no overrides, so every rule and both conversions come unchanged from cDesignCodeConc
''' and cDesignCode, in model units.
''' </summary>
Public Class cDsnCodeConcPS
    Inherits cDesignCodeConc
End Class
