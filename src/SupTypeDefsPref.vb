' Holds the detailing preferences as value structures grouped under sDetailingPrefMain, which
' passes each of its three interface calls on to the general, units, drawing, member, project and
' tolerance parts in a fixed order. Values come in from cAppDet.PrefSets through
' UpdateFromDetPrefSets and are scaled by ConvertToModelUnits. InitializeForStandards seeds values
' the preference sets do not supply, such as the tolerances. The drawing-size and drawing-scale
' lists keep their entries from index 1 and leave slot 0 empty, so each Count is simply the
' array's upper bound. The drawing-unit helpers read the active drawing setup through the shared
' cAppDet state rather than their own fields, and Option Compare Text makes every string Select
' Case here ignore case.
Option Compare Text

''' <summary>
''' Because this is a structure, its parts are stored inline, and a method called on a copy of it
''' changes only that copy.
''' </summary>
Public Structure sDetailingPrefMain
    Implements iDetPrefStructure
    Public Gen As sDetPrefGeneral
    Public Units As sDetPrefUnits
    Public Drg As sDetPrefDrawing
    Public Memb As sDetPrefMember
    Public Proj As sDetProjInfo
    Public Tol As sDetTolerences
    ''' <summary>
    ''' GenNotes takes no part in ConvertToModelUnits or InitializeForStandards; it is only rebuilt
    ''' at the end of UpdateFromDetPrefSets.
    ''' </summary>
    Public GenNotes As sGenNotes
    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        ' Parts are refreshed in declaration order. Units comes before the drawing and member
        ' parts, and its own update also recomputes the application's work-unit conversion
        ' factors.
        Gen.UpdateFromDetPrefSets()
        Units.UpdateFromDetPrefSets()
        Drg.UpdateFromDetPrefSets()
        Memb.UpdateFromDetPrefSets()
        Proj.UpdateFromDetPrefSets()
        Tol.UpdateFromDetPrefSets()
        GenNotes.GenerateFromModel() 'Generate Notes from General Notes in the detailing Standards and Stored in the Model.

    End Sub
    ''' <summary>
    ''' Only Memb's conversion has a body; the Gen, Units, Drg, Proj and Tol conversions are empty,
    ''' and GenNotes is not called.
    ''' </summary>
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
        Gen.ConvertToModelUnits()
        Units.ConvertToModelUnits()
        Drg.ConvertToModelUnits()
        Memb.ConvertToModelUnits()
        Proj.ConvertToModelUnits()
        Tol.ConvertToModelUnits()
    End Sub
    ''' <summary>
    ''' Only Drg, Memb and Tol do anything on this call, and Tol sets the same values whatever
    ''' standard is passed; Gen, Units and Proj ignore it.
    ''' </summary>
    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
        Gen.InitializeForStandards(inStandards)
        Units.InitializeForStandards(inStandards)
        Drg.InitializeForStandards(inStandards)
        Memb.InitializeForStandards(inStandards)
        Proj.InitializeForStandards(inStandards)
        Tol.InitializeForStandards(inStandards)
    End Sub
    ''' <summary>
    ''' Refreshes only the RC beam, slab and mat preferences after they have been edited; the other
    ''' member blocks are left as they are.
    ''' </summary>
    Public Sub UpdatePrefsAfterEdit()
        With Me.Memb
            .BeamRC.UpdatePrefsAfterEdit()
            .Slab.UpdatePrefsAfterEdit()
            .Mat.UpdatePrefsAfterEdit()
        End With
    End Sub

    '++++++++++++++++++++++++++++++++++++ WRITE ++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inXMLTag As String) As Boolean
        ' Only the default drawing setup is written, one tab deeper under inXMLTag as
        ' DefDrawingSetup; no other part of the preferences is saved here.
        inFile.WriteNodeStart(inXMLTag, inTabs)

        Drg.Setup.WriteToXML(inFile, inTabs + 1, "DefDrawingSetup")

        inFile.WriteNodeEnd(inXMLTag, inTabs)
    End Function
End Structure

#Region " General "
''' <summary>
''' The bar-mark fields keep the display text of the chosen option, as the constructor defaults
''' show, for example "- (Dash)" rather than the bare separator.
''' </summary>
Public Structure sDetPrefGeneral
    Implements iDetPrefStructure
#Region " Properties "
    Public DetStandards As DetStandards
    Public RebarSetName As String
    Public BarMarkStyle As String 'e.g. "MK-XX"
    Public BarMarkSepMark As String '"-"
    Public BarMarkSepNos As String '", no spaces"
    Public BarMarkSepSps As String '"@"
#End Region
#Region " Property Get "
#End Region

#Region " Property Set "
#End Region
#Region " Methods "
    ''' <summary>
    ''' VB structures cannot declare a parameterless constructor, so inDef only selects this one and
    ''' its value is never read; the defaults are ACI 315-05 with the ASTM rebar set.
    ''' </summary>
    Public Sub New(ByVal inDef As Double)
        DetStandards = DetStandards.ACI_315_05
        RebarSetName = "ASTM"
        BarMarkStyle = "MK-01, MK02..."
        BarMarkSepMark = "- (Dash)"
        BarMarkSepNos = ", (Comma)"
        BarMarkSepSps = "@ (At)"
    End Sub
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
    End Sub

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        ' Each field takes the string stored under its DetDimensionUnitMain key in the shared
        ' preference sets, overwriting the constructor defaults.
        BarMarkStyle = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.RebarMarkType)
        RebarSetName = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.RebarSet)
        BarMarkSepNos = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.BarMarkNumbSep)
        BarMarkSepMark = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.BarMarkMarkSep)
        BarMarkSepSps = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.BarMarkSpacingSep)
        Dim myDetStd As String = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.DetStandard)
        ' Both the code name and the regional name are accepted, and because of Option Compare
        ' Text "british" also selects BS_8666_05. Anything else, including an empty value, falls
        ' back to ACI_315_05.
        Select Case myDetStd
            Case "ACI_315_05", "American" : DetStandards = DetStandards.ACI_315_05
            Case "BS_8666_05", "British" : DetStandards = DetStandards.BS_8666_05
            Case "Indian" : DetStandards = DetStandards.Indian
            Case Else 'ACI_315_05
                DetStandards = DetStandards.ACI_315_05
        End Select
    End Sub

    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
    End Sub

#End Region

End Structure
#End Region
#Region " Units "
''' <summary>
''' Only DetItemUnits and DimFormats are refreshed by this structure; none of its methods sets
''' ModelItemUnits or UnitConvertors.
''' </summary>
Public Structure sDetPrefUnits
    Implements iDetPrefStructure
#Region " Properties "
    Public ModelItemUnits As sDOItemUnits 'Define the default or chosen or display
    ' in the Detailing Units Tab. and Display in the Structure Units Fields
    Public DetItemUnits As sDOItemUnits ' The sDOItemUnits House Default Units of Each Type - Imperal or Metric.
    Public UnitConvertors As sDOUnitConvertors  'Defines the conversion to Model Units.
    Public DimFormats As sDODimDispFormat
#End Region
#Region " Property Get "
#End Region

#Region " Property Set "
#End Region
#Region " Methods "
    ''' <summary>
    ''' The parameter exists only so that a structure constructor can be declared; all four fields
    ''' keep their default values.
    ''' </summary>
    Public Sub New(ByVal inDef As Double)

    End Sub

    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
    End Sub

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        DetItemUnits.UpdateFromPrefs()
        DimFormats.UpdateFromPrefs()
        ' This runs after the two refreshes, but it reads the Units held by cAppDet.PrefMain
        ' rather than Me. The factors therefore reflect this update only when this instance is the
        ' one held there.
        cApp.WorkUnits.ComputeCurrentUnitConversionFactors(cAppDet.PrefMain.Units)
    End Sub

    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
    End Sub
#End Region
End Structure
#End Region
#Region " Drawing "
''' <summary>
''' Groups the drawing setup, symbols and view placement options; only ViewPlaceOpts is reloaded
''' from the preference sets, and Setup is the part sDetailingPrefMain.WriteToXML saves.
''' </summary>
Public Structure sDetPrefDrawing
    Implements iDetPrefStructure
    Public Setup As sDODrawingSetup
    Public Symbols As sDrawingSymbols
    Public ViewPlaceOpts As sDOViewPlaceOpts
#Region " Property Get "
#End Region
#Region " Property Set "
#End Region
#Region " Methods "
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits

    End Sub

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        ViewPlaceOpts.UpdateFromPrefs()
    End Sub

    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
        Setup.GetNetWidth()
    End Sub
#End Region

End Structure
#End Region
#Region " Member "
''' <summary>
''' Only Slab, BeamRC, Mat and Footing carry the default scales exchanged by GetDefObjScales and
''' SetDefObjScales; the other blocks take part only in the interface calls.
''' </summary>
Public Structure sDetPrefMember
    Implements iDetPrefStructure
#Region " Properties "
    '++++++++++++++++++++++++++++++++ Slabs beams and Columns +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Slab As sDOPrefSlab
    Public BeamRC As sDOPrefBeam
    Public ColumnRC As sDOPrefColumn
    '++++++++++++++++++++++++++++++++ Steel +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public BeamHRS As sDOPrefBeamHRS 'Beams
    Public ColumnHRS As sDOPrefColHRS ' Columns
    '++++++++++++++++++++++++++++++++ Other +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public WallGroup As sDOPrefWall
    Public WallStack As sDOPrefWall
    Public FrameHRS As sDOPrefFrameHRS
    Public Footing As sDOPrefFooting
    Public Mat As sDOPrefMat
#End Region
#Region " Property Get "
    Public Function GetDefObjScales() As sDODefObjScales
        ' The array gets slots 0 to 10. Slots 1 to 4 hold, in order, the slab, RC beam, mat and
        ' footing scales, which SetDefObjScales reads back from the same positions; slot 0 and
        ' slots 5 to 10 stay at their defaults.
        Dim maxObjs As Integer = 10
        Dim myOut As sDODefObjScales = Nothing
        ReDim myOut.Items(maxObjs)

        myOut.Items(1) = Me.Slab.DefScales
        myOut.Items(2) = Me.BeamRC.DefScales
        myOut.Items(3) = Me.Mat.DefScales
        myOut.Items(4) = Me.Footing.DefScales
        Return myOut
    End Function
#End Region
#Region " Property Set "
    Public Sub SetDefObjScales(ByVal inObj As sDODefObjScales)

        Dim myItemCount As Integer = inObj.Count
        ' The four scales are copied back only when inObj.Count is 10 or more; a smaller set
        ' leaves every member's scales unchanged.
        If myItemCount >= 10 Then
            Me.Slab.DefScales = inObj.Items(1)
            Me.BeamRC.DefScales = inObj.Items(2)
            Me.Mat.DefScales = inObj.Items(3)
            Me.Footing.DefScales = inObj.Items(4)
        End If
    End Sub
#End Region

#Region " Methods "
    Public Sub New(ByVal inDef As Double)

    End Sub
    ''' <summary>
    ''' The slab, RC beam, footing, mat, RC column and wall preferences are converted; steel members
    ''' hold no lengths. Columns and walls are converted too, since with metric units their splice
    ''' and kicker lengths are read in mm.
    ''' </summary>
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
        Me.Slab.ConvertToModelUnits()
        Me.BeamRC.ConvertToModelUnits()
        Me.Footing.ConvertToModelUnits()
        Me.Mat.ConvertToModelUnits()
        Me.ColumnRC.ConvertToModelUnits()
        Me.WallGroup.ConvertToModelUnits()
        Me.WallStack.ConvertToModelUnits()
    End Sub
    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        ' Every block except FrameHRS is reloaded. The RC and wall blocks go in the same order as
        ' ConvertToModelUnits, and the steel blocks are reloaded although they are never
        ' converted.
        Me.Slab.UpdateFromPrefs()
        Me.BeamRC.UpdateFromPrefs()
        Me.Footing.UpdateFromPrefs()
        Me.Mat.UpdateFromPrefs()
        Me.ColumnRC.UpdateFromPrefs()
        Me.WallGroup.UpdateFromPrefs()
        Me.WallStack.UpdateFromPrefs()
        Me.BeamHRS.UpdateFromPrefs()
        Me.ColumnHRS.UpdateFromPrefs()
    End Sub
    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
        ' Only the slab and RC beam blocks receive standard-dependent defaults; no other member
        ' block is touched by this call.
        Slab.InitialzeForStandards(inStandards)
        Me.BeamRC.InitialzeForStandards(inStandards)
    End Sub
#End Region
End Structure
#End Region
#Region " Def Scale Structures "
Public Structure sDODrawingSize
    '********************************************************************
    'Defines a Drawing Size Component
    'e.g. A0 (841 x 1189 mm)
    '     C   (17,22)
    '     24X36
    '********************************************************************
    Public Caption As String 'e.g. A0  
    ''' <summary>
    ''' Width and Height are in the Units of the sDODrawingSizes set that holds this size;
    ''' GetDrawingWidth and GetDrawingHeight turn mm values into inches.
    ''' </summary>
    Public Width As Double
    Public Height As Double
    Public Sub New(ByVal inCap As String, ByVal inW As Double, ByVal inH As Double)
        Caption = inCap
        Width = inW
        Height = inH
    End Sub
End Structure
Public Structure sDODrawingSizes
    '********************************************************************
    'Defines a Set of Drawing Sizes of the same units and category
    'e.g. A0 (841 x 1189 mm)
    '     C   (17,22)
    '     24X36
    '********************************************************************
    Public Caption As String
    Public Units As String
    ''' <summary>
    ''' AddNew fills this array from index 1 and never sets index 0, so a set with n sizes has an
    ''' upper bound of n.
    ''' </summary>
    Public Items() As sDODrawingSize
    Public Sub New(ByVal inCap As String, ByVal inUnits As String)
        Caption = inCap
        Units = inUnits
    End Sub
    ''' <summary>
    ''' Appends a size after the last one (slot 0 stays unused).
    ''' </summary>
    Public Sub AddNew(ByVal inCap As String, ByVal inW As Double, ByVal inH As Double)
        ' Count is the current upper bound, so the first call grows a Nothing array to slots 0 and
        ' 1 and stores the size at 1.
        Dim n As Integer = Count() + 1
        ReDim Preserve Items(n)
        Items(n) = New sDODrawingSize(inCap, inW, inH)
    End Sub
    Public Function Count() As Integer
        ' Items stays Nothing until the first AddNew, and that case counts as 0 rather than
        ' raising an error.
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' With inZeroBased the captions fill indexes 0 to n-1. Without it the array has n+1 slots,
    ''' slot 0 stays Nothing and caption i sits at index i, so three sizes give 3 or 4 entries. With
    ''' no sizes, True gives an empty array and False gives one Nothing.
    ''' </summary>
    Public Function Captions(ByVal inZeroBased As Boolean) As String()
        Dim MaxItems As Integer = Count()
        Dim myLB As Integer = 0
        If inZeroBased Then
            myLB = 1
        End If
        'Now add names to string array
        Dim myOut(MaxItems - myLB) As String
        For i As Integer = 1 To MaxItems
            myOut(i - myLB) = Items(i).Caption
        Next
        Return myOut
    End Function
End Structure
''' <summary>
''' Holds the drawing-size families from index 1; SizesID picks the current family, set to 3 by the
''' constructor and to 2 or 3 by InitializeForUnits.
''' </summary>
Public Structure sDODrawingSizesList
    Public Items() As sDODrawingSizes
    Public SizesID As Integer

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++ METHODS  +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Sub New(ByVal inDef As Double)

        'Inch
        AddNew("in", "Standard")
        ' myInd must follow the order of the AddNew calls, because each family's sizes go into the
        ' slot it was just appended at: 1 is standard inch, 2 ISO mm, 3 ANSI engineering and 4
        ' ANSI architectural.
        Dim myInd As Integer = 1
        Items(myInd).AddNew("Letter", 8.5, 11)
        Items(myInd).AddNew("Folio", 8.5, 13)
        Items(myInd).AddNew("Legal", 8.5, 14)
        Items(myInd).AddNew("Tabloid", 11, 17)
        ' Each family's Custom entry starts as a copy of the size listed just before it, here
        ' Tabloid's 11 x 17.
        Items(myInd).AddNew("Custom", 11, 17)
        'Metric
        AddNew("mm", "Metric (ISO)")
        myInd = 2
        Items(myInd).AddNew("A4", 210, 297)
        Items(myInd).AddNew("A3", 297, 420)
        Items(myInd).AddNew("A2", 420, 594)
        Items(myInd).AddNew("A1", 594, 841)
        Items(myInd).AddNew("A0", 841, 1189)
        Items(myInd).AddNew("Custom", 841, 1189) 'Default to A0

        'Inch
        AddNew("in", "ANSI Engineering")
        myInd = 3
        Items(myInd).AddNew("A", 8.5, 11)
        Items(myInd).AddNew("B", 11, 17)
        Items(myInd).AddNew("C", 17, 22)
        Items(myInd).AddNew("D", 22, 34)
        Items(myInd).AddNew("E", 34, 44)
        Items(myInd).AddNew("Custom", 34, 44) 'Default to E
        'Inch
        AddNew("in", "ANSI Architectural")
        myInd = 4
        Items(myInd).AddNew("A", 9, 12)
        Items(myInd).AddNew("B", 12, 18)
        Items(myInd).AddNew("C", 18, 24)
        Items(myInd).AddNew("D", 24, 36)
        Items(myInd).AddNew("E", 36, 48)
        Items(myInd).AddNew("E1", 30, 42)
        Items(myInd).AddNew("Custom", 30, 42)
        SizesID = 3 'ANSI Engineering
    End Sub
    ''' <summary>
    ''' Appends an empty set of sizes in the given units, e.g. AddNew("mm", "Metric (ISO)").
    ''' </summary>
    Public Sub AddNew(ByVal inUnits As String, ByVal inCap As String)
        Dim n As Integer = Count() + 1
        ReDim Preserve Items(n)
        Items(n) = New sDODrawingSizes(inCap, inUnits)
    End Sub
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    Public Default Property Item(ByVal Index As Integer) As sDODrawingSizes
        Get
            ' An out-of-range index, including 0, reads as an empty sDODrawingSizes, and a write
            ' to it is dropped. GetDrawingSize and the width and height getters index the array
            ' directly instead.
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal inItem As sDODrawingSizes)
            If Index > 0 And Index <= Count() Then
                Items(Index) = inItem
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like sDODrawingSizes.Captions, but over the family captions, "Standard" through "ANSI
    ''' Architectural" after the constructor.
    ''' </summary>
    Public Function Captions(ByVal inZeroBased As Boolean) As String()

        Dim MaxItems As Integer = Count()
        Dim myLB As Integer = 0
        If inZeroBased Then
            myLB = 1
        End If
        'Now add names to string array
        Dim myOut(MaxItems - myLB) As String
        For i As Integer = 1 To MaxItems
            myOut(i - myLB) = Items(i).Caption
        Next
        Return myOut
    End Function
    Public Function GetDrawingSize(ByVal inSizesID As Integer, ByVal inSizeID As Integer) As sDODrawingSize
        ' Neither index is checked, so a value outside the filled range raises an exception rather
        ' than returning an empty size.
        Return Items(inSizesID).Items(inSizeID)
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++ Get Dimensions in Inches for a Particular Size  ++++++++++++++++++++++++++++++++++
    Public Function GetDrawingWidth(ByVal inSizesID As Integer, ByVal inSizeID As Integer) As Double
        ' Sizes stored in "mm" are divided by 25.4 to give inches, so the 297 mm A3 width becomes
        ' about 11.69 in. Any other units are returned as stored, and the constructor's other
        ' families are in inches.
        Dim myUnits As String = Items(inSizesID).Units
        Select Case myUnits
            Case "mm" : Return Items(inSizesID).Items(inSizeID).Width / 25.4
            Case Else
                Return Items(inSizesID).Items(inSizeID).Width
        End Select
    End Function
    ''' <summary>
    ''' Uses the same conversion as GetDrawingWidth, applied to the height; A0's 1189 mm gives about
    ''' 46.81 in.
    ''' </summary>
    Public Function GetDrawingHeight(ByVal inSizesID As Integer, ByVal inSizeID As Integer) As Double
        Dim myUnits As String = Items(inSizesID).Units
        Select Case myUnits
            Case "mm" : Return Items(inSizesID).Items(inSizeID).Height / 25.4
            Case Else
                Return Items(inSizesID).Items(inSizeID).Height
        End Select
    End Function
    Public Function GetCurrentWidth() As Double
    End Function

    Public Function GetCurrentHeight() As Double
    End Function
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++ Get Scale Conversion factor from Page Units to Drawing Units - to be used on the Drawing ONLY!
    Public Function UnitFactor() As Double
        ' The family comes from the shared cAppDet drawing setup and size list, not from this
        ' instance's SizesID or Items, so the result follows whichever drawing setup is active.
        Dim LastID1 As Integer = cAppDet.PrefMain.Drg.Setup.DrgSizesID
        Dim myDS As sDODrawingSizes = cAppDet.DrgSizes.Item(LastID1)
        Dim myUnits As String = myDS.Units
        ' The factor turns a length in the family's units into inches: mm gives 1/25.4, cm 1/2.54,
        ' m 39.37, ft 12 and in 1. A 420 mm A2 width therefore becomes about 16.54 in, and unknown
        ' units count as inches.
        Select Case myUnits
            Case "mm" : Return 0.03937007874015748 'The DrawingUnits = mm
            Case "m" : Return 39.37
            Case "in" : Return 1
            Case "ft" : Return 12
            Case "cm" : Return 0.39370078740157477
            Case Else
                Return 1
        End Select
    End Function
    Public Function SigniDigits() As Integer
        ' Sets the decimal places for the active family's units: 1 for mm and cm, and 2 for in,
        ' ft, m or any other units.
        Dim LastID1 As Integer = cAppDet.PrefMain.Drg.Setup.DrgSizesID
        Dim myDS As sDODrawingSizes = cAppDet.DrgSizes.Item(LastID1)
        Dim myUnits As String = myDS.Units
        Select Case myUnits
            Case "mm" : Return 1 'The DrawingUnits = mm
            Case "m" : Return 2
            Case "in" : Return 2
            Case "ft" : Return 2
            Case "cm" : Return 1
            Case Else
                Return 2
        End Select
    End Function
    Public Function ApproxUnitFactor() As Double
        Dim LastID1 As Integer = cAppDet.PrefMain.Drg.Setup.DrgSizesID
        Dim myDS As sDODrawingSizes = cAppDet.DrgSizes.Item(LastID1)
        Dim myUnits As String = myDS.Units
        ' For mm and cm these are the UnitFactor values rounded to one significant figure, for
        ' example 0.04 in place of 0.03937; in and ft keep their exact factors.
        Select Case myUnits
            Case "mm" : Return 0.04 'The DrawingUnits = mm
            Case "m" : Return 0.025
            Case "in" : Return 1
            Case "ft" : Return 12
            Case "cm" : Return 0.4
            Case Else
                Return 1
        End Select
    End Function
    Public Sub InitializeForUnits(ByVal inUnitCode As Integer)
        ' The four English database unit codes select family 3 (ANSI Engineering); every other
        ' code selects family 2 (ISO mm).
        Select Case inUnitCode
            Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
                SizesID = 3
            Case Else
                SizesID = 2
        End Select
    End Sub

End Structure
Public Structure sDODrawingScale
    Public Caption As String
    Public Factor As Double
    Public Sub New(ByVal inCap As String, ByVal inFact As Double)
        Caption = inCap
        Factor = inFact
    End Sub
End Structure
''' <summary>
''' IDName and ScaleType both start as inScaleType, and sDODrawingScalesList.AddNew then replaces
''' IDName with the units tag; no method of this structure sets ScaleID.
''' </summary>
Public Structure sDODrawingScales
    Public IDName As String      'TypeID
    Public ScaleType As String 'e.g. "Default Text Scales" - Defined in the Prefrences
    Public Units As String 'e.g. Metric or Imperial
    Public ScaleID As Integer
    Public Items() As sDODrawingScale
    Public Sub New(ByVal inScaleType As String, ByVal inUnits As String)
        IDName = inScaleType
        ScaleType = inScaleType
        Units = inUnits
    End Sub
    ''' <summary>
    ''' Appends a scale after the last one (slot 0 stays unused).
    ''' </summary>
    Public Sub AddNew(ByVal inCap As String, ByVal inFact As Double)
        Dim n As Integer = Count() + 1
        ReDim Preserve Items(n)
        Items(n) = New sDODrawingScale(inCap, inFact)
    End Sub
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' isZeroBased defaults to False, so a plain call leaves slot 0 empty and puts caption i at
    ''' index i.
    ''' </summary>
    Public Function Captions(Optional ByVal isZeroBased As Boolean = False) As String()
        Dim MaxItems As Integer = Count()
        Dim myLB As Integer = 0
        If isZeroBased Then
            myLB = 1
        End If
        'Now add names to string array
        Dim myOut(MaxItems - myLB) As String
        For i As Integer = 1 To MaxItems
            myOut(i - myLB) = Items(i).Caption
        Next
        Return myOut
    End Function
End Structure
Partial Public Structure sDODrawingScalesList
    ''' <summary>
    ''' Appends an empty scale list whose IDName is the unit tag, e.g. AddNew("SI", "Metric").
    ''' </summary>
    Public Sub AddNew(ByVal inUnits As String, ByVal inScaleType As String)
        Dim n As Integer = Count() + 1
        ReDim Preserve Items(n)
        Items(n) = New sDODrawingScales(inScaleType, inUnits)
        ' This overwrites the scale type that sDODrawingScales.New put in IDName, so the list's
        ' IDName carries the units tag while ScaleType keeps the type name.
        Items(n).IDName = inUnits
    End Sub
End Structure
#End Region
#Region " Project "
''' <summary>
''' Project information for the title blocks, taken from the ProjectInfo preferences.
''' </summary>
Public Structure sDetProjInfo
    Implements iDetPrefStructure
    Public ProjectName As String
    Public ProjectNo As String
    Public JobTitle As String
    Public Client As String
    Public Consultant As String
    Public DesignBy As String
    Public DrawnBy As String
    Public CheckedBy As String
    Public ApprovedBy As String
    ''' <summary>
    ''' New drawings get this information in their title blocks.
    ''' </summary>
    Public ForNewDrawings As Boolean

    ''' <summary>
    ''' The getters return the fields unchanged, that is, whatever the last UpdateFromDetPrefSets
    ''' read.
    ''' </summary>
    Public Function GetProjectName() As String
        Return ProjectName
    End Function
    Public Function GetProjectNo() As String
        Return ProjectNo
    End Function
    Public Function GetJobTitle() As String
        Return JobTitle
    End Function
    Public Function GetClient() As String
        Return Client
    End Function
    Public Function GetConsultant() As String
        Return Consultant
    End Function
    Public Function GetDesignBy() As String
        Return DesignBy
    End Function
    Public Function GetDrawnBy() As String
        Return DrawnBy
    End Function
    Public Function GetCheckedBy() As String
        Return CheckedBy
    End Function
    Public Function GetApprovedBy() As String
        Return ApprovedBy
    End Function
    Public Function GetForNewDrawings() As Boolean
        Return ForNewDrawings
    End Function

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
        With cAppDet.PrefSets
            ' Text fields go through CStr and ForNewDrawings through CBool, which accepts "True",
            ' "False" or a number. Other text makes CBool throw InvalidCastException, and the
            ' fields assigned before it keep their new values.
            ProjectName = CStr(.GetPrefValProjInfo(DetProjectInfo.ProjectName))
            ProjectNo = CStr(.GetPrefValProjInfo(DetProjectInfo.ProjectNo))
            JobTitle = CStr(.GetPrefValProjInfo(DetProjectInfo.JobTitle))
            Client = CStr(.GetPrefValProjInfo(DetProjectInfo.Client))
            Consultant = CStr(.GetPrefValProjInfo(DetProjectInfo.Consultant))
            DesignBy = CStr(.GetPrefValProjInfo(DetProjectInfo.DesignBy))
            DrawnBy = CStr(.GetPrefValProjInfo(DetProjectInfo.DrawnBy))
            CheckedBy = CStr(.GetPrefValProjInfo(DetProjectInfo.CheckedBy))
            ApprovedBy = CStr(.GetPrefValProjInfo(DetProjectInfo.ApprovedBy))
            ForNewDrawings = CBool(.GetPrefValProjInfo(DetProjectInfo.ForNewDrawings))
        End With
    End Sub
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
    End Sub
    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
    End Sub
End Structure
#End Region
#Region " Tolerances "
''' <summary>
''' General detailing tolerances, in model units (inches).
''' </summary>
Public Structure sDetTolGen
    Public PointMerge As Double
    ''' <summary>
    ''' Outlines (openings, wall panels) are shrunk by this much before marking.
    ''' </summary>
    Public ObjShrink As Double
    ''' <summary>
    ''' Width of the band of slab taken into a section.
    ''' </summary>
    Public SlabWidthForXS As Double
End Structure
''' <summary>
''' Column sections outside MinXSSize..MaxXSSize (model units) get no bars.
''' </summary>
Public Structure sDetTolCols
    Public MinXSSize As Double
    Public MaxXSSize As Double
End Structure
''' <summary>
''' Detailing tolerances per member type, in model units (inches, square inches). They do not come
''' from the preference files; InitializeForStandards sets them.
''' </summary>
Public Structure sDetTolerences
    Implements iDetPrefStructure
    Public Gen As sDetTolGen
    Public Beams As sDetTolBeams
    Public Slabs As sDetTolSlabs
    Public Walls As sDetTolWalls
    Public Cols As sDetTolCols

    Public Sub UpdateFromDetPrefSets() Implements iDetPrefStructure.UpdateFromDetPrefSets
    End Sub
    Public Sub ConvertToModelUnits() Implements iDetPrefStructure.ConvertToModelUnits
        ' Nothing to convert: the tolerances are set in inches, the units the model is detailed in
        ' whatever the activation's units (cDetModelSAFE.GenerateMainModelFromFile scales a model).
    End Sub
    ''' <summary>
    ''' inStandards is not read, so every detailing standard gets the same values. They are in
    ''' inches, so MaxDepth 240 is 20 ft and SlabWidthForXS 24 is a 2 ft band.
    ''' </summary>
    Public Sub InitializeForStandards(ByVal inStandards As DetStandards) Implements iDetPrefStructure.InitializeForStandards
        Gen.PointMerge = 0.01
        Gen.ObjShrink = 0.5
        Gen.SlabWidthForXS = 24

        ' Beam depth and width both accept 4 to 240, the same range as the column section limits
        ' set at the end.
        Beams.SuppDistTol = 12
        Beams.AstDistTol = 1
        Beams.AstValTol = 0.01
        Beams.MinAstVal = 0.001
        Beams.AvValTol = 0.001
        Beams.AvgStirrupDia = 0.5
        Beams.SpacingIncr = 1
        Beams.MinDepth = 4
        Beams.MaxDepth = 240
        Beams.MinWidth = 4
        Beams.MaxWidth = 240
        Beams.DrawGapFromCol = 12

        Slabs.SuppDistTol = 12
        Slabs.Rebars.AstValTol = 0.001
        Slabs.Rebars.MinBarLength = 24

        Walls.MinLForRebar = 12
        Walls.MinTForRebar = 4
        Walls.MinLForDim = 6

        Cols.MinXSSize = 4
        Cols.MaxXSSize = 240
    End Sub
End Structure
#End Region

