' Holds one reinforcing-bar set (designation, diameter, area and unit weight per bar) read from a
' delimited data file, together with the preferences used to choose bars for a required steel
' area. InitializeFromFile must run before the lookups and selectors: it fills the 1-based bar
' arrays for the named set, records the list of set names, trims the bar-size preferences to the
' loaded count and then calls InitializeAllSets to cache every set in mySets, which the
' designation lookups fall back to. The selectors walk bar indices between the Min/Max size
' preferences and return call strings such as count-dash-designation, and the parsers turn such
' strings back into areas and per-bar lists. Stored bar values are compared with
' cApp.WorkUnits.ConvertTO results and reported to callers through ConvertBack. Under Option
' Compare Text every "=" and Select Case string test in the class ignores letter case.
Option Compare Text
Imports CStructure

Public Class cRebarSet
    ''' <summary>
    ''' One set as cached by InitializeAllSets: its header caption and sample text, plus its bars in
    ''' a 1-based array whose slot 0 stays empty.
    ''' </summary>
    Private Structure sRebarSet
        Dim Caption As String
        Dim Sample As String
        Dim Bars() As sRebarSize
    End Structure
    ''' <summary>
    ''' One bar record read straight from the file, with no unit conversion applied.
    ''' </summary>
    Private Structure sRebarSize
        Dim Desig As String
        Dim Dia As Double
        Dim Area As Double
        Dim Weight As Double
    End Structure
    ''' <summary>
    ''' Upper index of the active-set arrays: each array declared with it has 16 slots and only
    ''' slots 1 to 15 are used, so a set with more than 15 bars makes InitializeFromFile fail and
    ''' throw.
    ''' </summary>
    Private Const nBars As Short = 15
    ''' <summary>
    ''' Replaces each uppercase F in designations as they are read; Defaults, which the constructor
    ''' calls, overwrites this starting value before any file is loaded.
    ''' </summary>
    Private myChrFi As String = Chr(237)

    Private myName As String
    Private myType As String
    Private myCaption As String
    Private myFileName As String

    Private isDeleted As Boolean
    Private isCreated As Boolean
    Private isDirty As Boolean

    ''' <summary>
    ''' Parallel 1-based arrays for the active set: index i describes the same bar in all four.
    ''' Slots above myCount are blanked on load, and Designations treats the first blank designation
    ''' as the end of the set.
    ''' </summary>
    Private barDesig(nBars) As String
    Private barDia(nBars) As Double
    Private barArea(nBars) As Double
    Private barWeight(nBars) As Double

    ''' <summary>
    ''' Number of bars in the active set; FindMatchingDesig and IsDesigValid stop at this index
    ''' rather than at nBars.
    ''' </summary>
    Private myCount As Short
    Private myRebarFyFactor As Double = 1
    Private myDensity As Double
    ''' <summary>
    ''' Set names from the file header, 1-based with slot 0 empty; GetRebarSetTypes and
    ''' GetRebarSetTypesWithSample read from it.
    ''' </summary>
    Public RebarSetNames() As String
    'Default preferences
    Public MaxBarOpt As Integer
    ''' <summary>
    ''' A value of 1 or more lets BarListForAst list single-size options, and 2 or more also adds
    ''' two-size combinations.
    ''' </summary>
    Public MaxBarMix As Integer
    ''' <summary>
    ''' Min/Max bar-size preferences here and below are indices into the bar arrays, not diameters;
    ''' InitializeFromFile lowers them to fit the loaded count.
    ''' </summary>
    Public MinBarSize As Integer
    Public MaxBarSize As Integer
    ''' <summary>
    ''' Allowed excess of supplied over required area, in percent; the selectors widen it by a
    ''' factor that depends on the size of the required area.
    ''' </summary>
    Public PercentExs As Double
    ''' <summary>
    ''' Also sets the length of the local count arrays in BarListForAst, so it must stay at least as
    ''' large as any count passed to ReBarComb.
    ''' </summary>
    Public MaxNoBars As Integer
    Public MinNoBars As Integer
    ''' <summary>
    ''' Exclusive spacing limits used only by BarSpacingForAst; the slab limits further down serve
    ''' the slab selectors.
    ''' </summary>
    Public MinSpacing As Double
    Public MaxSpacing As Double
    ''' <summary>
    ''' An index into the bar arrays, read by GetSlabBarChoiceForAst as its first choice.
    ''' </summary>
    Public PrefBarSize As Integer
    ''' <summary>
    ''' Decides whether BarListForAstAndSpacing scans from the largest size down or from the
    ''' smallest size up.
    ''' </summary>
    Public FavourLargeBars As Boolean = True
    Public MinAvLegs As Integer
    Public MaxAvLegs As Integer
    Public MinAvBarSize As Integer
    Public MaxAvBarSize As Integer
    Public MinAvSpacing As Double
    Public MaxAvSpacing As Double
    Public MinSlabBarSize As Integer
    Public MaxSlabBarSize As Integer
    ''' <summary>
    ''' Width over which a bar count is spread: a spacing is SpacingWidth divided by a count, so
    ''' with the SI default of 1000 a count of 5 gives a spacing of 200.
    ''' </summary>
    Public SpacingWidth As Double
    Public MaxSlabBarSpacing As Double
    Public MinSlabBarSpacing As Double
    ''' <summary>
    ''' Assigned only in the US branch of Defaults.
    ''' </summary>
    Public EMod As Double
    Private myFy As Double
    Private myFu As Double
    Private myFys As Double
    Private myBarMarkStyle As String
    ''' <summary>
    ''' Every set in the file, 1-based in the file's block order; the designation lookups search it
    ''' when the active set has no match.
    ''' </summary>
    Private mySets() As sRebarSet

    ''' <summary>
    ''' Defaults reads cApp.CurrentUnitsType, so the application units must already be available
    ''' when an instance is built.
    ''' </summary>
    Public Sub New()
        Defaults()
    End Sub

 Public Property RebarFyFactor() As Double
        Get
            RebarFyFactor = myRebarFyFactor
        End Get
        Set(ByVal Value As Double)
            myRebarFyFactor = Value
        End Set
    End Property
    Public Property SteelDensity() As Double
        Get
            SteelDensity = myDensity
        End Get
        Set(ByVal Value As Double)
            myDensity = Value
        End Set
    End Property

    Public Property RebarFy() As Double
        Get
            RebarFy = myFy
        End Get
        Set(ByVal Value As Double)
            myFy = Value
        End Set
    End Property
    Public Property RebarFys() As Double
        Get
            RebarFys = myFys
        End Get
        Set(ByVal Value As Double)
            myFys = Value
        End Set
    End Property
    Public Property RebarFu() As Double
        Get
            RebarFu = myFu
        End Get
        Set(ByVal Value As Double)
            myFu = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the area in the active set first and converts it through ConvertBack with "R". A
    ''' stays 0 when there is no match, or when the stored area is 0, and either case starts the
    ''' search through the cached sets, where the first set holding the designation wins. Returns 0
    ''' when the designation is found nowhere.
    ''' </summary>
    Public ReadOnly Property Area(ByVal desig1 As String) As Double
        Get
            Dim i As Short
            Dim A As Double
            Dim k, j As Integer

            For i = 1 To nBars
                If desig1 = barDesig(i) Then
                    A = cApp.WorkUnits.ConvertBack(barArea(i), "R")
                    Exit For
                End If
            Next
            'if barset not in values, go thru each set in mySets
            If A = 0 Then
                ' UBound needs mySets to be allocated, so this fallback raises an error unless
                ' InitializeAllSets has already filled it.
                For j = 1 To UBound(mySets)

                    For k = 1 To UBound(mySets(j).Bars)

                        If desig1 = mySets(j).Bars(k).Desig Then
                            A = mySets(j).Bars(k).Area
                            A = cApp.WorkUnits.ConvertBack(A, "R")
                            Exit For
                        End If
                    Next

                    ' Stops at the first set that yields a non-zero area; later sets that hold the
                    ' same designation are never read.
                    If A <> 0 Then Exit For
                Next
            End If
            Area = A
        End Get
    End Property

    ''' <summary>
    ''' Direct index into the active set with no range check: valid indices run from 1 to Count, and
    ''' index 0 reads the unused slot.
    ''' </summary>
    Public ReadOnly Property Area(ByVal inIndex As Integer) As Double
        Get
            Area = cApp.WorkUnits.ConvertBack(barArea(inIndex), "R")
        End Get
    End Property

    ''' <summary>
    ''' Returns the position in the active set when the designation is there. Otherwise it returns
    ''' the bar's position inside the first cached set that holds it, or 0 when no set does.
    ''' </summary>
    Public ReadOnly Property Index(ByVal desig1 As String) As Integer
        Get
            Dim i As Integer
            Dim k, j As Integer

            Index = 0
            For i = 1 To nBars
                If desig1 = barDesig(i) Then
                    Index = i
                    Exit For
                End If
            Next
            'if barset not in values, go thru each set in mySets
            If Index = 0 Then
                For j = 1 To UBound(mySets)

                    For k = 1 To UBound(mySets(j).Bars)

                        If desig1 = mySets(j).Bars(k).Desig Then
                            Index = k
                            Exit For
                        End If
                    Next

                    If Index <> 0 Then Exit For
                Next
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same two-stage search as Area(String) but for diameters, converted through ConvertBack with
    ''' "X". The designation is upper-cased first, although Option Compare Text already makes the
    ''' comparisons ignore case.
    ''' </summary>
    Public ReadOnly Property Dia(ByVal desig1 As String) As Double
        Get
            Dim i As Short
            Dim k, j As Integer

            desig1 = desig1.ToUpper
            Dia = 0
            For i = 1 To nBars
                If desig1 = barDesig(i) Then
                    Dia = cApp.WorkUnits.ConvertBack(barDia(i), "X")
                    Exit For
                End If
            Next
            'if barset not in values, go thru each set in mySets
            If Dia = 0 Then
                For j = 1 To UBound(mySets)

                    For k = 1 To UBound(mySets(j).Bars)

                        If desig1 = mySets(j).Bars(k).Desig Then
                            Dia = mySets(j).Bars(k).Dia
                            Dia = cApp.WorkUnits.ConvertBack(Dia, "X")
                            Exit For
                        End If
                    Next

                    If Dia <> 0 Then Exit For
                Next
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unchecked index into the active set, the diameter counterpart of Area(Integer).
    ''' </summary>
    Public ReadOnly Property Dia(ByVal inIndex As Integer) As Double
        Get
            Dia = cApp.WorkUnits.ConvertBack(barDia(inIndex), "X")
        End Get
    End Property

    ''' <summary>
    ''' An index outside 1 to 15 returns the last slot instead of raising an error, and that slot is
    ''' blank whenever the set has fewer than 15 bars.
    ''' </summary>
    Public ReadOnly Property Desig(ByVal i As Integer) As String
        Get
            Dim myDesig As String

            If (i > 0) And (i <= UBound(barDesig)) Then
                myDesig = barDesig(i)
            Else
                myDesig = barDesig(UBound(barDesig))
            End If
            Desig = myDesig
        End Get
    End Property

    Public ReadOnly Property Count() As Short
        Get
            Count = myCount
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw stored weight with no unit conversion and no fallback to cached sets, or 0
    ''' when the designation is not in the active set.
    ''' </summary>
    Public ReadOnly Property Weight(ByVal desig1 As String) As Double
        Get
            Dim i As Short
            For i = 1 To nBars
                If desig1 = barDesig(i) Then
                    Weight = barWeight(i)
                    Exit For
                End If
            Next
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

    Public ReadOnly Property Name() As String
        Get
            Name = myName
        End Get
    End Property

    Public Property BarMarkStyle() As String
        Get
            BarMarkStyle = myBarMarkStyle
        End Get
        Set(ByVal Value As String)
            myBarMarkStyle = Value
        End Set
    End Property

    Public Property ObjectType() As String
        Get
            ObjectType = "RebarSet"
        End Get
        Set(ByVal Value As String)
            myType = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the name, caption and type and re-applies Defaults, then returns the same instance so
    ''' the call can be chained.
    ''' </summary>
    Public Function Create() As cRebarSet
        myName = "RebarSet"
        myCaption = myName
        isCreated = True
        isDeleted = False
        myType = "RebarSet"
        Defaults()

        Create = Me
    End Function

    ''' <summary>
    ''' Calls Defaults again, which also undoes the size trimming done by InitializeFromFile. The
    ''' result is never assigned, so the function returns False.
    ''' </summary>
    Public Function ResetDefaults() As Boolean
        'This could be modified to return true if changed
        Defaults()
    End Function

    ''' <summary>
    ''' Spacing limits depend on the units type: SI and Metric differ by a factor of 10, and the
    ''' SIM/MetricM values are the SI values divided by 1000. A units type not listed keeps its
    ''' earlier spacing values. The bar-size and count preferences are indices and counts, so they
    ''' are set the same way for every units type.
    ''' </summary>
    Private Function Defaults() As Object
        myBarMarkStyle = "Mk-01, Mk-01..."
        Select Case cApp.CurrentUnitsType
            Case WorkUnitTypes.SI
                SpacingWidth = 1000
                MaxSpacing = 500
                MinSpacing = 50
                MinAvSpacing = 80
                MinSlabBarSpacing = 80
                MaxSlabBarSpacing = 450
            Case WorkUnitTypes.Metric
                SpacingWidth = 100
                MaxSpacing = 50
                MinSpacing = 5
                MinAvSpacing = 8
                MinSlabBarSpacing = 8
                MaxSlabBarSpacing = 45
            Case WorkUnitTypes.SIM, WorkUnitTypes.MetricM
                SpacingWidth = 1
                MaxSpacing = 0.5
                MinSpacing = 0.05
                MinAvSpacing = 0.08
                MinSlabBarSpacing = 0.08
                MaxSlabBarSpacing = 0.45
            Case WorkUnitTypes.US
                SpacingWidth = 12
                MaxSpacing = 18
                MinSpacing = 2
                MinAvSpacing = 3
                MinSlabBarSpacing = 3
                MaxSlabBarSpacing = 18
                EMod = 29000
            Case WorkUnitTypes.USFt
                SpacingWidth = 1
                MaxSpacing = 1.5
                MinSpacing = 0.2
                MinAvSpacing = 0.25
                MinSlabBarSpacing = 0.25
                MaxSlabBarSpacing = 1.5
        End Select
        MaxBarOpt = 20
        MaxBarMix = 2
        MinBarSize = 2
        MaxBarSize = 8
        PercentExs = 20
        MaxNoBars = 200
        MinNoBars = 1
        MinAvLegs = 2
        MaxAvLegs = 4
        MinAvBarSize = 1
        MaxAvBarSize = 3
        MinSlabBarSize = 2
        MaxSlabBarSize = 5
        ' Designations loaded after this line get this character in place of F, so lookups must
        ' use the replaced form.
        myChrFi = Chr(216)
        isDirty = True
    End Function

    ''' <summary>
    ''' Strips a trailing " (sample)" of the kind built by GetRebarSetTypesWithSample, so "Name (x)"
    ''' reloads the set "Name". It reuses the file path stored by the last InitializeFromFile, so a
    ''' load must already have run. A name that starts with "(" is passed through unchanged.
    ''' </summary>
    Public Function ChangeRebarSet(ByVal inSetName As String) As Boolean
        If inSetName.IndexOf("(") > 0 Then
            Dim idx As Integer = inSetName.IndexOf("(")
            Dim shortName As String = inSetName.Substring(0, idx)
            shortName = shortName.Trim
            Return InitializeFromFile(myFileName, shortName)
        End If
        Return InitializeFromFile(myFileName, inSetName)
    End Function
    
    ''' <summary>
    ''' Finds the active-set bar whose area is closest to that of inDesig, which may come from
    ''' another cached set. Areas below the first bar give the first bar, and areas at or above the
    ''' last bar give the last. Otherwise the nearer of the two bracketing bars wins and ties go to
    ''' the larger: with neighbours of 100 and 200, a test area of 140 gives the smaller bar and 150
    ''' gives the larger. An unknown designation has area 0 and so returns the first bar.
    ''' </summary>
    Public Function FindMatchingDesig(ByVal inDesig As String) As String
        Dim i As Integer
        Dim testSize As Double
        Dim curArea As Double
        testSize = Area(inDesig)
        curArea = Area(1)
        If testSize < curArea Then Return barDesig(1)
        curArea = cApp.WorkUnits.ConvertBack(barArea(myCount), "R")
        If testSize >= curArea Then Return barDesig(myCount)

        For i = 1 To myCount - 1
            curArea = cApp.WorkUnits.ConvertBack(barArea(i), "R")
            Dim nextA As Double = cApp.WorkUnits.ConvertBack(barArea(i + 1), "R")
            If testSize >= curArea And testSize < nextA Then
                If (testSize - curArea) < nextA - testSize Then
                    Return barDesig(i)
                Else
                    Return barDesig(i + 1)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Case-insensitive exact match against the active set only; returns the default False when
    ''' nothing matches.
    ''' </summary>
    Public Function IsDesigValid(ByVal inDesig As String) As Boolean
        Dim i As Integer
        For i = 1 To myCount
            If inDesig = barDesig(i) Then Return True
        Next
    End Function

    ''' <summary>
    ''' Reads the whole file: a set count, then a caption and a sample for each set, then repeated
    ''' blocks of name, bar count and per-bar records. Blocks are stored in file order, so block j
    ''' is taken to belong to header entry j, which GetRebarSetTypesWithSample relies on. Any read
    ''' error, including more blocks than header entries, goes to L0 and returns False.
    ''' </summary>
    Private Function InitializeAllSets(ByRef File1 As String) As Boolean

        On Error GoTo L0
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim itemName As String

        Dim fNum As Integer

        fNum = FreeFile()
        FileOpen(fNum, File1, OpenMode.Input)

        Input(fNum, k)
        ' Sized by the header count with slot 0 unused; each block's Bars array is sized by the
        ' count given in that block.
        ReDim mySets(k)
        For i = 1 To k
            Input(fNum, mySets(i).Caption)
            Input(fNum, mySets(i).Sample)
        Next
        'now repeated sets of all sizes
        j = 0
        While Not EOF(fNum)
            j = j + 1
            Input(fNum, itemName)
            Input(fNum, k)
            ReDim mySets(j).Bars(k)
            For i = 1 To k
                ' The loop bound was fixed when the For began, so reusing k here to skip two
                ' numeric fields does not change how many bars are read.
                Input(fNum, k) 'dummy
                Input(fNum, k)
                Input(fNum, itemName)

                Input(fNum, mySets(j).Bars(i).Desig)
                Input(fNum, mySets(j).Bars(i).Dia)
                Input(fNum, mySets(j).Bars(i).Area)
                Input(fNum, mySets(j).Bars(i).Weight)

                ' Applies the same F replacement as InitializeFromFile, so designations found
                ' through the fallback match those of the active set.
                If (InStr(mySets(j).Bars(i).Desig, "F", CompareMethod.Text)) > 0 Then
                    mySets(j).Bars(i).Desig = mySets(j).Bars(i).Desig.Replace("F", myChrFi)
                End If
            Next
        End While
        FileClose(fNum)
        'Array stored and populated
        Return True
' Reached only through On Error; the Return True above keeps the success path from falling into
' it.
L0:
        FileClose(fNum)
        Return False
    End Function
    ''' <summary>
    ''' Reads the header to collect the set names, then scans for the block named setName and loads
    ''' its bars into the active arrays. After the scan it trims the size preferences and caches
    ''' every set through InitializeAllSets. Any error on the way closes the file and throws one
    ''' fixed message, whatever the real cause.
    ''' </summary>
    Public Function InitializeFromFile(ByRef File1 As String, ByRef setName As String) As Boolean
        Dim myFNum As Short
        Dim itemName As String
        Dim i As Short
        Dim j As Short
        Dim nRebSets As Short

        On Error GoTo L0

        myFNum = FreeFile()
        FileOpen(myFNum, File1, OpenMode.Input)

        Input(myFNum, nRebSets)
        ' Sized by the header count; slot 0 is left empty so the names stay 1-based.
        Dim rebarSets(nRebSets) As String
        'Array called RebarSets stores all the names of the sets in the rebar file
        For i = 1 To nRebSets
            Input(myFNum, rebarSets(i))
            Input(myFNum, itemName)
        Next
        myCount = 0
        RebarSetNames = rebarSets 'Each app will pick when it creates an instance of a rebarSet.
        ' A field that does not match moves the scan on by just that one field, so the set is
        ' found at the first field after the header whose text equals setName.
        While Not EOF(myFNum)
            Input(myFNum, itemName)
            If itemName = setName Then
                Input(myFNum, j)
                ' All 15 slots are cleared so that bars from a larger, earlier set do not linger
                ' above the new count.
                For i = 1 To nBars
                    barDesig(i) = ""
                    barDia(i) = 0
                    barArea(i) = 0
                    barWeight(i) = 0
                Next

                ' nRebSets is reused as a dummy for the two numeric fields that come before each
                ' designation. A block with more than 15 bars overflows the arrays and ends up in
                ' the throw at L0.
                For i = 1 To j
                    Input(myFNum, nRebSets)
                    Input(myFNum, nRebSets)
                    Input(myFNum, itemName)
                    Input(myFNum, barDesig(i))
                    Input(myFNum, barDia(i))
                    Input(myFNum, barArea(i))
                    Input(myFNum, barWeight(i))
                    myCount = myCount + 1
                    If (InStr(barDesig(i), "F", CompareMethod.Text)) > 0 Then
                        barDesig(i) = barDesig(i).Replace("F", myChrFi)
                    End If
                Next
                Exit While
            End If
        End While
        FileClose(myFNum)

        myCaption = setName
        ' Keeps the size preferences inside the loaded set: with 6 bars, MaxBarSize 8 becomes 6
        ' and MinBarSize 2 stays; with 3 bars, MinBarSize becomes 1 and MaxBarSize becomes 3. When
        ' setName is not found, myCount stays 0 and the limits can go negative.
        If MinBarSize > (myCount - 2) Then MinBarSize = myCount - 2
        If MaxBarSize > myCount Then MaxBarSize = myCount
        If MinAvBarSize > (myCount - 2) Then MinAvBarSize = myCount - 2
        If MaxAvBarSize > myCount Then MaxAvBarSize = myCount
        ' Overrides the Defaults value of 1, so a load makes every selector start its counts at
        ' two bars.
        MinNoBars = 2

        myFileName = File1

        ' The result is that of the full-file pass, so a failure to cache all sets gives False
        ' even after the named set has loaded.
        Return InitializeAllSets(File1)
L0:
        FileClose(myFNum)
        Throw New Exception("Resource Files Not Found.")
    End Function

    ''' <summary>
    ''' Copies the designations up to the first blank slot. Not zero-based: with 10 bars the array
    ''' runs 0 to 10 with slot 0 empty. Zero-based: it runs 0 to 9. When all 15 slots are filled no
    ''' blank is met, and the upper bound stays 15 or 14.
    ''' </summary>
    Public Function Designations(Optional ByVal isZeroBased As Boolean = False) As String()
        Dim i As Integer
        Dim myDesig() As String
        Dim offset As Integer = 0

        'Both default to zero.  If zero based, the array must only be populated with values from 1 up
        If isZeroBased Then offset = 1
        ReDim myDesig(nBars - offset)

        For i = 1 To nBars
            If barDesig(i) = "" Then
                ReDim Preserve myDesig(i - 1 - offset)
                Exit For
            End If
            myDesig(i - offset) = barDesig(i)
        Next
        Designations = myDesig
    End Function

    ''' <summary>
    ''' Writes the given spacings and width into this instance's own slab preferences, so they
    ''' persist after the call. It then builds the options and returns the first one, or the first
    ''' that contains inChoiceCode in any case, falling back to the first.
    ''' </summary>
    Public Function RebarListFromChoices(ByRef inAst As Double, ByRef inWid As Double, ByRef inMaxSpacing As Double, _
                                         ByRef inMinSpacing As Double, Optional ByRef inChoiceCode As String = "First") As String
        Dim myList() As String
        Dim i, nType As Short
        Dim myRebar As String

        With Me
            .MaxSlabBarSpacing = inMaxSpacing
            .MinSlabBarSpacing = inMinSpacing
            .SpacingWidth = inWid
            myList = .BarListForAstAndSpacing(inAst, Nothing)
        End With
        Select Case inChoiceCode
            Case "First", ""
                myRebar = myList(1)
            Case Else
                nType = UBound(myList)
                myRebar = myList(1)
                For i = 1 To nType
                    If InStr(myList(i), inChoiceCode, CompareMethod.Text) > 0 Then
                        myRebar = myList(i)
                        Exit For
                    End If
                Next
        End Select
        RebarListFromChoices = myRebar
    End Function

    ''' <summary>
    ''' Returns the first option that contains inPrefSize as a substring, so a short text matches
    ''' any longer designation that starts with it. Otherwise it returns entry 1, which may be
    ''' "&lt;No Choice&gt;" or "&lt;Not Required&gt;".
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, ByVal inPrefSize As String) As String
        Dim i, nType As Integer
        Dim myList As String = ""
        Dim myAreas() As Double = Nothing

        Dim myListArray() As String = BarListForAst(inAst, myAreas)
        nType = myListArray.GetUpperBound(0)
        For i = 1 To nType
            If InStr(myListArray(i), inPrefSize, CompareMethod.Text) > 0 Then
                myList = myListArray(i)
                Exit For
            End If
        Next
        If myList = "" Then myList = myListArray(1)
        Return myList
    End Function

    ''' <summary>
    ''' Tries four stages in turn: the preferred size, each size from MaxBarSize down, the smallest
    ''' size at the maximum spacing, and finally every bar from largest to smallest. Each stage
    ''' builds count-dash-designation and stops at the first spacing inside the slab limits. The
    ''' result is empty when no stage succeeds.
    ''' </summary>
    Public Function GetSlabBarChoiceForAst(ByRef inAst As Double) As String
        'This function is looking for meshes first and if finds no appropriate meshes then reverts to fixed
        Dim barSpacing As Double
        Dim barA As Double
        Dim nBars As Integer
        Dim myList As String

        barA = Area(PrefBarSize)
        ' Assigning the quotient to an Integer rounds it to the nearest whole number with ties to
        ' even: 1000 / 314 gives 3, so the spacing is SpacingWidth / 3. The local nBars hides the
        ' class constant in this function.
        nBars = inAst / barA

        barSpacing = SpacingWidth / nBars
        If barSpacing >= MinSlabBarSpacing And barSpacing <= MaxSlabBarSpacing Then
            myList = System.Convert.ToString(nBars) & "-" & Desig(Me.PrefBarSize)
        End If
        If myList = "" Then
            Dim i As Integer
            For i = MaxBarSize To MinBarSize Step -1
                barA = Area(i)
                nBars = inAst / barA
                barSpacing = SpacingWidth / nBars
                If barSpacing >= MinSlabBarSpacing And barSpacing <= MaxSlabBarSpacing Then
                    myList = System.Convert.ToString(nBars) & "-" & Desig(i)
                    Exit For
                End If
            Next
        End If
        If myList = "" Then
            ' Uses the spacing left by the last bar tried in the size loop. When even that spacing
            ' is too wide, the count becomes SpacingWidth / MaxSlabBarSpacing, rounded: 1000 / 450
            ' gives 2.
            If barSpacing > MaxSlabBarSpacing And MaxSlabBarSpacing > 0 Then
                barA = Area(MinBarSize)
                nBars = SpacingWidth / MaxSlabBarSpacing
                myList = System.Convert.ToString(nBars) & "-" & Desig(MinBarSize)
            End If
        End If

        If myList = "" Then
            Dim j As Integer
            'can't do any meshes so use them fixed bars
            For j = Me.Count To 1 Step -1
                barA = Area(j)
                nBars = inAst / barA

                barSpacing = SpacingWidth / nBars

                If barSpacing >= MinSlabBarSpacing And barSpacing <= MaxSlabBarSpacing Then
                    myList = System.Convert.ToString(nBars) & "-" & Desig(j)
                    Exit For
                End If
            Next
        End If
        Return myList
    End Function

    ''' <summary>
    ''' Returns the option at position inIndex, the first by default, or "&lt;No Choice&gt;" when
    ''' the list is shorter than that.
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, _
                                    Optional ByRef inIndex As Short = 1) As String
        Dim myList As String = "<No Choice>"
        Dim myAreas() As Double = Nothing

        Dim myListArray() As String = BarListForAst(inAst, myAreas)
        If UBound(myListArray) >= inIndex Then myList = myListArray(inIndex)
        Return myList
    End Function
    ''' <summary>
    ''' Checks the preferred designation first, then sizes from MinBarSize upward, and returns the
    ''' first count-dash-designation whose spacing inWid / count lies within the given limits.
    ''' Nothing is returned when none fits.
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, ByVal inPrefSize As String, _
                                        ByVal inWid As Double, ByVal inMinSpacing As Double, ByVal inMaxSpacing As Double) As String
        Dim barA As Double
        Dim i, nBars As Integer
        Dim barSpacing As Double
        'Search from prefbarsize up

        barA = Area(inPrefSize)
        ' An unknown preferred designation has area 0, so nBars stays 0, the division by it yields
        ' an infinite spacing and the check below fails.
        If barA > 0 Then nBars = inAst / barA

        barSpacing = inWid / nBars
        If barSpacing >= inMinSpacing And barSpacing <= inMaxSpacing Then
            Return System.Convert.ToString(nBars) & "-" & inPrefSize
        End If
        For i = MinBarSize To MaxBarSize
            barA = Area(i)
            nBars = inAst / barA

            barSpacing = inWid / nBars

            If barSpacing >= inMinSpacing And barSpacing <= inMaxSpacing Then
                Return System.Convert.ToString(nBars) & "-" & Desig(i)
            End If
        Next
        'can't do any meshes so go elsewhere
    End Function

    ''' <summary>
    ''' Lists the count-dash-designation options whose area falls in a band from the required area
    ''' up to a tolerance, with the matching areas in outAreas. Single sizes are listed first, from
    ''' largest to smallest, then two-size mixes. Positions run from 1, and the list stops at
    ''' MaxBarOpt entries.
    ''' </summary>
    Private Function BarListForAst(ByRef inArea As Double, ByRef outAreas() As Double) As String()
        Dim i, nBars As Short
        Dim num(MaxNoBars) As Short
        Dim step1 As Double
        Dim k, j, n As Short
        Dim tdblMinArea As Double
        Dim bAra() As Double
        Dim bDesig() As String
        Dim mMax As Double
        Dim ara As Double

        ' The comparisons below use stored bar areas, so the required area is converted with
        ' ConvertTO and each reported area is converted back.
        mMax = cApp.WorkUnits.ConvertTO(inArea, "R")
        ReDim bDesig(1)
        ReDim bAra(1)
        bDesig(1) = "<No Choice>"
        bAra(1) = 0

        ' A zero requirement returns a single "<Not Required>" entry with area 0.
        If inArea = 0 Then
            bDesig(1) = "<Not Required>"
            BarListForAst = bDesig
            outAreas = bAra
            Exit Function
        End If

        ' Smaller requirements get a wider band. With PercentExs at 20, the factor is 1.6 below
        ' 500, 1.3 from just over 500 up to 1000, and 1.2 above 1000. Values from 500 up to
        ' 500.001 fall into the last band.
        Select Case mMax
            Case Is < 500
                step1 = 1 + PercentExs * 3 / 100
            Case 500.001 To 1000
                step1 = 1 + PercentExs * 1.5 / 100
            Case Else
                step1 = 1 + PercentExs / 100
        End Select

        tdblMinArea = mMax * step1

        ' For each size, only the smallest count inside the band is listed. Once a count
        ' overshoots the band, larger counts are not tried: with a requirement of 800 and factor
        ' 1.3 the band is 800 to 1040, so a bar of 201 gives 4 bars and 804.
        If MaxBarMix >= 1 Then
            For i = MaxBarSize To MinBarSize Step -1
                For j = MinNoBars To MaxNoBars
                    ara = j * barArea(i)
                    If ara >= mMax And ara <= tdblMinArea Then
                        k = k + 1
                        ' A match past MaxBarOpt returns the list as it stands, holding exactly
                        ' MaxBarOpt entries.
                        If k > MaxBarOpt Then
                            BarListForAst = bDesig
                            outAreas = bAra
                            Exit Function
                        End If
                        ReDim Preserve bDesig(k), bAra(k)
                        ' Str puts a leading space before a positive count, so these entries start
                        ' with a space; BarListForAstAndSpacing trims its entries but this list
                        ' does not.
                        bDesig(k) = Str(j) & "-" & barDesig(i)
                        bAra(k) = cApp.WorkUnits.ConvertBack(ara, "R")
                        Exit For
                    End If
                    If ara >= tdblMinArea Then
                        ' Fallback: when the smallest size at its minimum count already overshoots
                        ' the band and nothing has been listed yet, that oversized option replaces
                        ' "<No Choice>".
                        If i = MinBarSize And k = 0 And j = MinNoBars Then
                            k = 1
                            bDesig(k) = Str(j) & "-" & barDesig(i)
                            bAra(k) = cApp.WorkUnits.ConvertBack(ara, "R")
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next j
            Next i
        End If

        If MaxBarMix >= 2 Then
            ' Stops two sizes above MinBarSize so that the partner size i - 2 never drops below
            ' it.
            For i = MaxBarSize To MinBarSize + 2 Step -1
                For j = MinNoBars To MaxNoBars
                    ' Fills num(1..nBars) with candidate counts of the smaller bar for j of the
                    ' larger one.
                    Call ReBarComb(j, nBars, num)
                    For n = MinNoBars To nBars
                        ara = j * barArea(i) + num(n) * barArea(i - 2)
                        ' The upper limit is exclusive here, unlike the single-size test, and the
                        ' total count must stay within MaxNoBars. The first fitting partner count
                        ' is listed, and a count that overshoots stops the search for this j.
                        If ara >= mMax And ara < tdblMinArea And (j + num(n)) <= MaxNoBars Then
                            k = k + 1
                            If k > MaxBarOpt Then
                                BarListForAst = bDesig
                                outAreas = bAra
                                Exit Function
                            End If
                            ReDim Preserve bDesig(k), bAra(k)
                            bDesig(k) = Str(j) & "-" & RTrim(barDesig(i)) & "+" & LTrim(Str(num(n))) & "-" & barDesig(i - 2)
                            bAra(k) = cApp.WorkUnits.ConvertBack(ara, "R")
                            Exit For
                        ElseIf ara >= tdblMinArea Then
                            Exit For
                        End If
                    Next n
                Next j
            Next i
        End If
        BarListForAst = bDesig
        outAreas = bAra
    End Function

    ''' <summary>
    ''' Counts each designation by its Index and joins them as count-dash-designation with "+",
    ''' ordered by index: {_, A, A, B} gives "2-A+1-B". Designations not found have index 0 and are
    ''' dropped. The array is read from position 1.
    ''' </summary>
    Public Function BarListForDesigArray(ByRef inDesig() As String) As String
        Dim myArea As Double = 0
        Dim i, j As Short
        Dim nBars(30) As Short
        Dim myList As String

        For i = 1 To UBound(inDesig)
            j = Index(inDesig(i))
            nBars(j) = nBars(j) + 1
        Next
        myList = ""
        For i = 1 To 30
            If nBars(i) > 0 Then myList = myList & nBars(i) & "-" & Desig(i) & "+"
        Next
        If myList <> "" Then myList = Left(myList, Len(myList) - 1)
        BarListForDesigArray = myList
    End Function

    ''' <summary>
    ''' Returns only the area, discarding the per-bar lists built by the full overload.
    ''' </summary>
    Private Function AreaForBarList(ByRef inList As String) As Double
        Dim myArea As Double
        Dim myBarDesig() As String
        Dim myBarDia() As Double
        AreaForBarList = AreaForBarList(inList, myBarDesig, myBarDia)
    End Function

    ''' <summary>
    ''' Parses a bar call into a total area, expanding each group into one entry per bar in
    ''' outBarDesig and outBarDia, which start at position 1. A compact count-dash-designation form
    ''' ending in a marker letter is handled on its own. Anything else goes through a character
    ''' scanner that splits groups on "+" or ",".
    ''' </summary>
    Private Function AreaForBarList(ByRef inList As String, _
                ByRef outBarDesig() As String, ByRef outBarDia() As Double) As Double
        Dim myArea As Double = 0
        Dim ch, myBarCall As String
        Dim myBar As String = ""
        Dim myNum As Integer = 0
        Dim nBars As Short
        Dim i, j As Short
        Dim k, a As Short
        Dim barDia As Double
        Dim d As Double

        ' k is still 0 here, so both outputs become one-slot arrays, and callers get arrays even
        ' on the early exits.
        ReDim Preserve outBarDesig(k), outBarDia(k)
        ' Catches "<No Choice>" and "<Not Required>" in any case and returns area 0.
        If InStr(inList, "<No", CompareMethod.Text) > 0 Then
            Exit Function
        End If

        myBarCall = ""
        k = 0

        If inList = "" Then GoTo L0

        'Alternative simpler form that only allows for numbers and designations to be looped thru
        '20-807 or 20-T20 or 20#07 or 20d07
        Dim ind1 As Integer = inList.IndexOf("-")
        ' The marker is searched for as M, then D, then d, then Ø, and a marker found at position
        ' 0 counts as absent. The compact form needs the dash after the first character and the
        ' marker as the very last character.
        Dim ind2 As Integer = inList.IndexOf("M")
        Dim ln As Integer = inList.Length
        If ind2 <= 0 Then ind2 = inList.IndexOf("D")
        If ind2 <= 0 Then ind2 = inList.IndexOf("d")
        If ind2 < 1 Then ind2 = inList.IndexOf("Ø")

        If (ind1 > 0 And ind2 > 0 And (ind2 + 1 = ln)) Then
            nBars = System.Convert.ToInt16(inList.Substring(0, ind1))
            ' The designation runs from after the dash up to and including the marker: "4-16M"
            ' gives 4 bars of "16M". A non-numeric count makes ToInt16 raise an error that is not
            ' handled here.
            myBarCall = inList.Substring(ind1 + 1, ind2 - ind1)
            barDia = Dia(myBarCall)
            If nBars > 0 And barDia > 0 Then
                ReDim outBarDesig(nBars), outBarDia(nBars)
                For i = 1 To nBars
                    k = k + 1
                    outBarDesig(k) = myBarCall
                    outBarDia(k) = barDia
                Next i
                myArea = nBars * Area(myBarCall)
            End If
            AreaForBarList = myArea
            Exit Function
        End If

        '9#37+6#25+7d##+6M88+4-1200 = 4-1200+6M25+9-37+7-16
        For i = 1 To Len(inList)
            ' Scanner: digits and "/" build the text, and a marker letter ends the count and
            ' starts a designation. Other characters such as "-" are ignored. "4-T16" therefore
            ' becomes 4 bars of "T16", and "7d16" becomes 7 bars of "d 16".
            ch = Mid(inList, i, 1)
            Select Case ch
                Case "0" To "9", "/"
                    myBarCall = myBarCall & ch
                Case "d", "D"
                    nBars = Val(myBarCall)
                    myBarCall = ch & " "
                Case "#"
                    nBars = Val(myBarCall)
                    myBarCall = ch
                Case "M", "T", myChrFi
                    nBars = Val(myBarCall)
                    myBarCall = ch
                Case "+", ","
                    ' A group without a count is taken as one bar.
                    If nBars <= 0 Then nBars = 1
                    barDia = Dia(myBarCall)
                    For j = 1 To nBars
                        k = k + 1
                        ReDim Preserve outBarDesig(k), outBarDia(k)
                        outBarDesig(k) = myBarCall
                        outBarDia(k) = barDia
                    Next j
                    myArea = myArea + nBars * Area(myBarCall)
                    myBarCall = ""
            End Select
        Next i
        ' The final group has no trailing separator, so it is closed here with the same steps as a
        ' "+".
        If nBars <= 0 Then nBars = 1
        barDia = Dia(myBarCall)
        For j = 1 To nBars
            k = k + 1
            ReDim Preserve outBarDesig(k), outBarDia(k)
            outBarDesig(k) = myBarCall
            outBarDia(k) = barDia
        Next j
        myArea = myArea + nBars * Area(myBarCall)
L0:
        outBarDesig = outBarDesig
        outBarDia = outBarDia
        AreaForBarList = myArea
    End Function

    ''' <summary>
    ''' For the default type, returns the per-bar designations from AreaForBarList, whose slot 0 is
    ''' empty.
    ''' </summary>
    Public Function ExpandBarListToArray(ByRef inList As String, _
                        Optional ByRef outVarType As String = "Designation") As String()
        Dim myDes() As String = Nothing
        Dim myDia() As Double = Nothing
        Dim myArea As Double

        myArea = AreaForBarList(inList, myDes, myDia)
        Select Case outVarType
            Case "Designation"
                Return myDes
            Case "Dia"
            Case "Area"
            Case "Weight"
        End Select
    End Function

    ''' <summary>
    ''' Parses designation-at-spacing groups such as "T12@200". The text before "@" becomes the
    ''' designation, and the number after it becomes the spacing. For each group, inWidth / spacing
    ''' bars are added to the area and listed in the outputs.
    ''' </summary>
    Public Function AreaForBarSpacing(ByRef inList As String, _
                    ByRef inWidth As Double, ByRef outBarDesig() As String, _
                    ByRef outBarDia() As Double) As Double
        'Dimension as required
        Dim Desig As String
        Dim barQty As Double
        Dim myArea As Double
        Dim ch, myBarCall As String
        Dim myBar As String = ""
        Dim myNum As Integer = 0
        Dim i As Short
        Dim myNBars, a, j As Short
        Dim myBarDia, Spacing, myNum1 As Double
        Dim myNK As Short = 0

        myBarCall = ""
        If inList <> "" Then
            '9#37+6#25+7d##+3M88+4-1200
            'translate this into 0# or # or ' ' 9-37+6-25+7-16+3-25+4-12
            'if numbers build up string else if = "#" then processes
            'any numeric values stored as changed This saves all the
            'previous character such that when the insertions are done
            'no characters are lost.
            For i = 1 To Len(inList)
                ch = Mid(inList, i, 1)
                Select Case ch
                    Case "d", "D"
                        myBarCall = ch & " "
                    Case "#"
                        myBarCall = ch
                    Case "M", "T", myChrFi
                        myBarCall = ch
                    Case "0" To "9", ".", "/"
                        myBarCall = myBarCall & ch
                    Case "@"
                        ' The designation is kept until the next "@", so a group with a spacing
                        ' but no "@" reuses the previous designation.
                        Desig = myBarCall
                        myBarCall = ""
                    Case "+", ","
                        barQty = Val(myBarCall)
                        If barQty > 0 Then
                            ' The bar count may be fractional, and only the area keeps the
                            ' fraction: width 1000 at spacing 300 adds 3.33 times the bar area but
                            ' lists 3 bars.
                            myNum1 = inWidth / barQty
                            If myNum1 <= 0 Then myNum1 = 1
                            myBarDia = Dia(Desig)

                            For j = 1 To Int(myNum1)
                                myNK = myNK + 1
                                ReDim Preserve outBarDesig(myNK), outBarDia(myNK)
                                outBarDesig(myNK) = Desig
                                outBarDia(myNK) = myBarDia
                            Next j
                            myArea = myArea + myNum1 * Area(Desig)
                            myBarCall = ""
                        End If
                End Select
            Next i
            'last line -
            myNum = Val(myBarCall)
            ' The last group has no trailing separator, so it is processed here after the loop.
            If myNum > 0 Then
                myNum1 = inWidth / myNum
                If myNum1 <= 0 Then myNum1 = 1
                myBarDia = Dia(Desig)
                For j = 1 To Int(myNum1)
                    myNK = myNK + 1
                    ReDim Preserve outBarDesig(myNK), outBarDia(myNK)
                    outBarDesig(myNK) = Desig
                    outBarDia(myNK) = myBarDia
                Next j
                myArea = myArea + myNum1 * Area(Desig)
                myBarCall = ""
            End If
        Else
            myArea = 0
        End If
L0:
        outBarDesig = outBarDesig
        outBarDia = outBarDia
        AreaForBarSpacing = myArea
    End Function

    ''' <summary>
    ''' Parses stirrup groups of legs, designation and spacing, such as "2LT10@150": the digits
    ''' before "L" give the legs, "@" ends the designation and the number after it is the spacing.
    ''' Each group adds legs × (inWidth / spacing) × bar area. A non-zero fixedLegs replaces the
    ''' parsed leg count.
    ''' </summary>
    Public Function AreaForStirrups(ByRef inList As String, ByRef inWidth As Double, _
        Optional ByRef fixedLegs As Short = 0) As Double
        'This function could be significantly improved not to require a separate processing of the final
        'bar data after the loop.

        Dim myDesig As String
        Dim barnL As Short
        Dim myBarCall As String
        Dim ch As String
        Dim myArea As Double
        Dim spacing As Double
        Dim myNum As Double
        Dim myBarDia As Double
        Dim i As Short

        myBarCall = ""
        myArea = 0
        If inList <> "" Then
            For i = 1 To Len(inList)
                ch = Mid(inList, i, 1)
                Select Case ch
                    Case "d", "D"
                        myBarCall = ch & " "
                    Case "#"
                        myBarCall = ch
                    Case "M", "T", myChrFi
                        myBarCall = ch
                    Case "0" To "9", ".", "/"
                        myBarCall = myBarCall & ch
                    Case "@"
                        myDesig = myBarCall
                        myBarCall = ""
                    Case "L", "l"
                        barnL = Val(myBarCall)
                        myBarCall = ""
                    ' A group that lacks legs or a positive spacing resets the running total to 0
                    ' rather than being skipped.
                    Case "+", ","
                        myNum = Val(myBarCall)
                        If myNum > 0 And barnL > 0 Then
                            If fixedLegs Then barnL = fixedLegs
                            myBarDia = Dia(myDesig)
                            ' Despite its name this holds the number of stirrups across inWidth:
                            ' width 1000 at spacing 150 gives 6.67, so 2 legs add 13.3 times the
                            ' bar area.
                            spacing = inWidth / myNum
                            myArea = myArea + barnL * spacing * Area(myDesig)
                            myBarCall = ""
                        Else
                            myArea = 0
                        End If
                End Select
            Next i
            myNum = Val(myBarCall)
            If myNum > 0 And barnL > 0 Then
                If fixedLegs Then barnL = fixedLegs
                spacing = inWidth / myNum
                If spacing <= 0 Then spacing = 1
                myBarDia = Dia(myDesig)
                myArea = myArea + barnL * spacing * Area(myDesig)
                myBarCall = ""
            End If
        Else
            myArea = 0
        End If

        AreaForStirrups = myArea
    End Function

    ''' <summary>
    ''' Returns designation-at-spacing options, as an Object holding a string array. For each size
    ''' from largest down, the smallest count whose area fits the band and whose spacing
    ''' SpacingWidth / count lies strictly between MinSpacing and MaxSpacing is listed. The band
    ''' factor uses 2 times the excess below 500, not the 3 times of BarListForAst.
    ''' </summary>
    Public Function BarSpacingForAst(ByRef inArea As Double, Optional ByRef outAreas As Object = Nothing) As Object
        Dim i As Short
        Dim num(MaxNoBars) As Short
        Dim k, j As Short
        ' Area is a local Double here, so it hides the Area property within this function.
        Dim Area, area1, Spacing As Double
        Dim ara() As Double
        Dim bDesig() As String
        Dim mMax As Double

        ReDim bDesig(1)
        ReDim ara(1)
        bDesig(1) = "<No Choice>"
        ara(1) = 0
        mMax = cApp.WorkUnits.ConvertTO(inArea, "R")

        Select Case mMax
            Case Is < 500
                area1 = 1 + PercentExs * 2 / 100
            Case 501 To 1000
                area1 = 1 + PercentExs * 1.5 / 100
            Case Else
                area1 = 1 + PercentExs / 100
        End Select

        Area = inArea * area1

        For i = MaxBarSize To MinBarSize Step -1
            For j = 1 To MaxNoBars
                ' Areas are compared in caller units, converted back per bar, while only the band
                ' choice used the converted mMax.
                area1 = j * cApp.WorkUnits.ConvertBack(barArea(i), "R")
                Spacing = SpacingWidth / j
                If area1 >= inArea And area1 <= Area And Spacing < MaxSpacing And Spacing > MinSpacing Then
                    k = k + 1
                    If k > MaxBarOpt Then
                        Exit Function
                    End If
                    ReDim Preserve bDesig(k), ara(k)
                    bDesig(k) = barDesig(i) & "@" & cApp.WorkUnits.UnitFormat(Spacing, "X", False)
                    ara(k) = area1
                    Exit For
                ElseIf area1 >= Area Then
                    Exit For
                End If
            Next j
        Next i
        BarSpacingForAst = bDesig
        outAreas = ara
    End Function

    ''' <summary>
    ''' Spacing is bar area × legs / required Av per length. With an area of 78.5, 2 legs and Avs of
    ''' 0.5 it gives 314 before ConvertBack with "X". inAvs is not converted.
    ''' </summary>
    Public Function StirrupSpacingForBarIndex(ByVal inAvs As Double, ByVal inBarID As Integer, Optional ByVal inNL As Integer = 2) As Double
        Dim a As Double = barArea(inBarID)
        Dim s As Double = a * inNL / inAvs
        Return cApp.WorkUnits.ConvertBack(s, "X")
    End Function

    ''' <summary>
    ''' Lists the smallest count per size that lies in the area band and whose spacing falls
    ''' strictly inside the slab spacing limits. The scan direction is chosen by FavourLargeBars.
    ''' Entries are trimmed count-dash-designation strings, with their areas in outAreas.
    ''' </summary>
    Public Function BarListForAstAndSpacing(ByRef inArea As Double, ByRef outAreas() As Double) As String()
        Dim i As Short
        'considers the bar set for bars between MinBarSize and MaxBarSize
        Dim num(MaxNoBars) As Short
        Dim j, k, Start, Finish, ToDo As Short
        Dim Area, area1, Spacing As Double
        Dim ara() As Double
        Dim bDesig() As String
        Dim mMax As Double

        mMax = cApp.WorkUnits.ConvertTO(inArea, "R")
        ReDim bDesig(1)
        ReDim ara(1)
        bDesig(1) = "<No Choice>"
        ara(1) = 0

        Select Case mMax
            Case Is < 500
                area1 = 1 + PercentExs * 2 / 100
            Case 501 To 1000
                area1 = 1 + PercentExs * 1.5 / 100
            Case Else
                area1 = 1 + PercentExs / 100
        End Select
        Area = inArea * area1
        If FavourLargeBars Then
            Start = MaxBarSize
            Finish = MinBarSize
            ToDo = -1
        Else
            Start = MinBarSize
            Finish = MaxBarSize
            ToDo = 1
        End If
        For i = Start To Finish Step ToDo
            For j = MinNoBars To MaxNoBars
                area1 = j * cApp.WorkUnits.ConvertBack(barArea(i), "R")
                ' Spacing counts gaps between bars, so with a width of 1000, 6 bars are 200 apart,
                ' and a single bar is given the full width.
                If j > 1 Then
                    Spacing = SpacingWidth / (j - 1)
                Else
                    Spacing = SpacingWidth / j
                End If
                If area1 >= inArea And area1 <= Area And Spacing < MaxSlabBarSpacing And Spacing > MinSlabBarSpacing Then
                    k = k + 1
                    If k > MaxBarOpt Then
                        BarListForAstAndSpacing = bDesig
                        outAreas = ara
                        Exit Function
                    End If
                    ReDim Preserve bDesig(k), ara(k)

                    bDesig(k) = Trim(Str(j) & "-" & barDesig(i))
                    ara(k) = area1
                    Exit For
                ElseIf area1 >= Area Then
                    ' When the last size scanned produces nothing in range, the first count that
                    ' overshoots the band is taken as the single option, with no spacing check.
                    If k = 0 And i = Finish Then
                        k = 1
                        bDesig(k) = Trim(Str(j) & "-" & barDesig(i))
                        ara(k) = area1
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next j
        Next i
        outAreas = ara
        BarListForAstAndSpacing = bDesig
    End Function

    ''' <summary>
    ''' Builds the partner counts for BarListForAst in comb(1..n). An even j gives 1 to j. An odd j
    ''' gives the even numbers and then j itself, with n = Round(j/2 + 1) using ties-to-even
    ''' rounding: j=3 gives 2,3; j=5 gives 2,4,6,5; j=7 gives 2,4,6,7.
    ''' </summary>
    Private Sub ReBarComb(ByRef j As Short, ByRef n As Short, ByRef comb() As Short)
        Dim i As Short

        If j Mod 2 = 0 Then
            n = j
            For i = 1 To j
                comb(i) = i
            Next i
        Else
            n = System.Math.Round((j / 2 + 1), 0)
            For i = 1 To n - 1
                comb(i) = i * 2
            Next i
            comb(n) = j
        End If
    End Sub

    ''' <summary>
    ''' Tries legs from MinAvLegs up and, for each, sizes from MinAvBarSize up. It takes the first
    ''' pair whose spacing 0.98 × area × legs / Avs exceeds the minimum, which leaves a 2% margin on
    ''' the supplied Av. The spacing is then capped at sMax, outAvS is recomputed from the final
    ''' spacing, and a legs-L-designation-at-spacing string is returned, which BreakUpAVBarlist
    ''' reads back.
    ''' </summary>
    Public Function SelectAvBars(ByRef inAvs As Double, ByRef sMax As Double, ByRef outAvS As Double) As String
        Dim i, nL As Short
        Dim area1 As Double
        Dim ok As Boolean = False
        Dim myMinAvS As Double = cApp.WorkUnits.ConvertTO(MinAvSpacing, "X")
        Dim s1 As Double
        Dim s As String

        ' sMax is ByRef, so replacing a zero with the converted MaxAvSpacing also changes the
        ' caller's variable.
        If sMax = 0 Then sMax = cApp.WorkUnits.ConvertTO(MaxAvSpacing, "X")

        For nL = MinAvLegs To MaxAvLegs
            For i = MinAvBarSize To MaxAvBarSize
                area1 = barArea(i)
                s1 = 0.98 * (area1 * nL / inAvs)
                If s1 > myMinAvS Then
                    ok = True
                    Exit For
                End If
            Next i
            If ok Then Exit For
        Next nL

        If ok Then
            ' Example: area 78.5, 2 legs and Avs 0.5 give a spacing of 307.7. With sMax 300 the
            ' spacing becomes 300, so outAvS = 157 / 300 = 0.523.
            If s1 > sMax Then s1 = sMax
            outAvS = area1 * nL / s1
            s1 = cApp.WorkUnits.ConvertBack(s1, "X")
            s = cApp.WorkUnits.UnitFormat(s1, "X", True)
            SelectAvBars = nL & "L " & barDesig(i) & "@" & s
        Else
            outAvS = 0
            SelectAvBars = "<No Choice>"
        End If
    End Function

    ''' <summary>
    ''' Same search as SelectAvBars, but it returns only the designation. The spacing goes out
    ''' through outS after ConvertBack, and sMax is ByVal, so a zero replacement stays local.
    ''' </summary>
    Public Function SelectAvBarSize(ByVal inAvs As Double, ByVal sMax As Double, ByRef outS As Double, ByRef outAvs As Double) As String
        Dim i, nL As Short
        Dim area1 As Double
        Dim ok As Boolean = False
        Dim myMinAvS As Double = cApp.WorkUnits.ConvertTO(MinAvSpacing, "X")
        Dim s1 As Double

        If sMax = 0 Then sMax = cApp.WorkUnits.ConvertTO(MaxAvSpacing, "X")

        For nL = MinAvLegs To MaxAvLegs
            For i = MinAvBarSize To MaxAvBarSize
                area1 = barArea(i)
                s1 = 0.98 * (area1 * nL / inAvs)
                If s1 > myMinAvS Then
                    ok = True
                    Exit For
                End If
            Next i
            If ok Then Exit For
        Next nL

        If ok Then
            If s1 > sMax Then s1 = sMax
            outAvs = area1 * nL / s1
            s1 = cApp.WorkUnits.ConvertBack(s1, "X")
            outS = s1
            SelectAvBarSize = barDesig(i)
        Else
            outAvs = 0
            Return "<No Choice>"
        End If
    End Function

    ''' <summary>
    ''' Single-leg search: the spacing is 0.98 × area / Ats, with no leg multiplier, while the label
    ''' always reads "2L". Unlike SelectAvBars, smax is applied exactly as passed.
    ''' </summary>
    Public Function SelectAtBars(ByRef inAts As Double, ByRef smax As Double, ByRef outAts As Double) As String
        Dim i, nL As Short
        Dim area1 As Double
        Dim ok As Boolean = False
        Dim s1 As Double

        nL = 2

        For i = MinAvBarSize To MaxAvBarSize
            area1 = barArea(i)
            s1 = 0.98 * (area1 / inAts)
            If s1 > cApp.WorkUnits.ConvertTO(MinAvSpacing, "X") Then
                ok = True
                Exit For
            End If
        Next

        If ok Then
            If s1 > smax Then s1 = smax
            outAts = area1 / s1
            s1 = cApp.WorkUnits.ConvertBack(s1, "X")
            Dim s As String = cApp.WorkUnits.UnitFormat(s1, "X", True)
            SelectAtBars = nL & "L " & barDesig(i) & "@" & s
        Else
            outAts = 0
            SelectAtBars = "<No Choice>"
        End If
    End Function

    ''' <summary>
    ''' Tries slab sizes from smallest up. The count is one more than the whole number of bars
    ''' needed: Avs 1000 with bar area 201 gives Int(4.97) + 1 = 5, so the spacing is 0.98 × 1000 /
    ''' 5 = 196. The first size whose spacing exceeds MinSlabBarSpacing is taken.
    ''' </summary>
    Public Function SelectSlabBars(ByRef inAvs As Double, ByRef outAvS As Double) As String
        Dim i, nL As Short
        Dim barA As Double
        Dim ok As Boolean = False
        Dim s1 As Double

        If inAvs = 0 Then
            outAvS = 0
            SelectSlabBars = "<Not Required>"
            Exit Function
        End If

        For i = MinSlabBarSize To MaxSlabBarSize
            barA = cApp.WorkUnits.ConvertBack(barArea(i), "R")
            nL = Int(inAvs / barA) + 1
            s1 = 0.98 * (SpacingWidth / nL)
            If s1 > MinSlabBarSpacing Then
                ok = True
                Exit For
            End If
        Next
        If ok Then
            If s1 > MaxSlabBarSpacing Then s1 = MaxSlabBarSpacing
            ' After capping, the count is recalculated from the final spacing, so in the example
            ' above it becomes Round(1000 / 196) = 5 and outAvS = 5 × 201 = 1005.
            nL = System.Math.Round(SpacingWidth / s1, 0)
            outAvS = nL * barA
            Dim s As String = cApp.WorkUnits.UnitFormat(s1, "X", True)
            SelectSlabBars = CStr(nL) & "-" & Trim(barDesig(i))
        Else
            outAvS = 0
            SelectSlabBars = "<No Choice>"
        End If
    End Function

    ''' <summary>
    ''' Splits a legs-L-designation-at-spacing string: the text before the first L (in either case)
    ''' goes to outNL, the trimmed text between L and "@" goes to outDesig, and Val of the rest goes
    ''' to outS. Without both markers the whole text goes to outDesig, and outNL and outS are left
    ''' unchanged.
    ''' </summary>
    Public Function BreakUpAVBarlist(ByRef inList As String, ByRef outDesig As String, _
                                ByRef outNL As Short, ByRef outS As Double)
        Dim i1, i2, i3 As Short

        i1 = InStr(1, inList, "L", CompareMethod.Text)
        i2 = InStr(1, inList, "@", CompareMethod.Text)
        i3 = Len(inList)
        If i1 > 0 And i2 > 0 Then
            outNL = Left(inList, i1 - 1)
            outDesig = Trim(Mid(inList, i1 + 1, i2 - i1 - 1))
            outS = Val(Mid(inList, i2 + 1, i3))
        Else
            outDesig = inList
        End If
    End Function

    ''' <summary>
    ''' Takes the trimmed text between the first "-", or the start, and the first "@", or the end:
    ''' "4-T16@200" gives "T16". It returns that text only when it is a designation of the active
    ''' set. A span of one character returns "" because the end index must exceed the start.
    ''' </summary>
    Public Function GetBarDesignation(ByVal inBarCall As String) As String
        If inBarCall = "" Then Return ""
        Dim len1 As Integer = inBarCall.Length
        Dim ind1 As Integer = inBarCall.IndexOf("-")
        Dim ind2 As Integer = inBarCall.IndexOf("@")
        Dim desigText As String
        ind1 += 1
        If ind2 < 0 Then
            ind2 = len1 - 1
        Else
            ind2 = ind2 - 1
        End If

        If ind2 > ind1 Then
            desigText = inBarCall.Substring(ind1, ind2 - ind1 + 1)
            desigText = desigText.Trim()
            If IsDesigValid(desigText) Then
                Return desigText
            Else
                Return ""
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads the number between the first ",", or the start, and the first "-": "4-T16" gives 4 and
    ''' "A,12-T16" gives 12. Returns 0 when there is no dash, when the dash comes first, or when the
    ''' text is not numeric.
    ''' </summary>
    Public Function GetBarNumbers(ByVal inBarCall As String) As Integer
        If inBarCall = "" Then Exit Function
        Dim len1 As Integer = inBarCall.Length
        Dim ind1 As Integer = inBarCall.IndexOf(",")
        Dim ind2 As Integer = inBarCall.IndexOf("-")
        Dim numText As String
        ind1 += 1
        If ind2 > 0 And ind2 > ind1 Then
            ind2 -= 1
            numText = inBarCall.Substring(ind1, ind2 - ind1 + 1)
            numText.Trim()
            If numText <> "" Then
                Try
                    GetBarNumbers = CInt(numText)
                Catch ex As Exception
                    Return 0
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the trimmed text after the first "@", so "T16@200" gives "200". Returns nothing when
    ''' "@" is missing or is the first character.
    ''' </summary>
    Public Function GetBarSpacing(ByVal inBarCall As String) As String
        If inBarCall = "" Then Exit Function
        Dim len1 As Integer = inBarCall.Length
        Dim ind As Integer = inBarCall.IndexOf("@")
        If ind > 0 And ind < len1 Then
            ind += 1
            Dim spacing As String = inBarCall.Substring(ind, len1 - ind)
            spacing = spacing.Trim()
            Return spacing
        End If
    End Function

    Public Function GetBarMark(ByVal inBarCall As String) As String
        'MK-01, Mk-01...
        '801, T16-01...
        'A, B, AB...
    End Function

    Public Function GetDesigWithoutSymbol(ByVal inDesig As String) As String
        'S(Std)/L(Long)
        'B/T/C
        'E(Epoxy)/U(Uncoated)/V(anVized)

        GetDesigWithoutSymbol = inDesig

        ' Markers are tried in a fixed order: #, D, the replacement character, T, M. For "#" the
        ' text after the first "#" is kept. For the others, a leading marker keeps the text after
        ' it and a trailing one keeps the text before it: "T16" gives "16" and "16M" gives "16". A
        ' designation with no marker is returned unchanged.
        If GetDesigWithoutSymbol = "" Then Exit Function

        Dim len1 As Integer = inDesig.Length
        If InStr(inDesig, "#", CompareMethod.Text) > 0 Then
            Dim ind As Integer = inDesig.IndexOf("#")
            GetDesigWithoutSymbol = inDesig.Substring(ind + 1)
            Return GetDesigWithoutSymbol.Trim
        End If

        If InStr(inDesig, "d", CompareMethod.Text) > 0 Or InStr(inDesig, "D", CompareMethod.Text) > 0 Then
            Dim ind As Integer = inDesig.ToUpper.IndexOf("D")
            If ind = 0 Then
                GetDesigWithoutSymbol = inDesig.Substring(ind + 1)
            Else
                GetDesigWithoutSymbol = inDesig.Substring(0, ind)
            End If
            Return GetDesigWithoutSymbol.Trim
        End If

        If InStr(inDesig, myChrFi, CompareMethod.Text) > 0 Then
            Dim ind As Integer = inDesig.IndexOf(myChrFi)
            If ind = 0 Then
                GetDesigWithoutSymbol = inDesig.Substring(ind + 1)
            Else
                GetDesigWithoutSymbol = inDesig.Substring(0, ind)
            End If
            Return GetDesigWithoutSymbol.Trim
        End If

        If InStr(inDesig, "T", CompareMethod.Text) > 0 Then
            Dim ind As Integer = inDesig.IndexOf("T")
            If ind = 0 Then
                GetDesigWithoutSymbol = inDesig.Substring(ind + 1)
            Else
                GetDesigWithoutSymbol = inDesig.Substring(0, ind)
            End If
            Return GetDesigWithoutSymbol.Trim
        End If

        If InStr(inDesig, "M", CompareMethod.Text) > 0 Then
            Dim ind As Integer = inDesig.IndexOf("M")
            If ind = 0 Then
                GetDesigWithoutSymbol = inDesig.Substring(ind + 1)
            Else
                GetDesigWithoutSymbol = inDesig.Substring(0, ind)
            End If
            Return GetDesigWithoutSymbol.Trim
        End If
    End Function

    ''' <summary>
    ''' This and the following option lists share one rule: the non-zero-based form adds an empty
    ''' string at index 0, so the first real choice sits at index 1.
    ''' </summary>
    Public Function GetRebarMarkTypes(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarMarkTypes = New String() {"MK-01, MK02...", "801, T16-01...", _
                                            "A, B, AB..."}
        Else
            GetRebarMarkTypes = New String() {"", "MK-01, MK02...", "801, T16-01...", _
                                            "A, B, AB..."}
        End If
    End Function

    Public Function GetRebarNumberSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarNumberSep = New String() {"None", "  (Space)", ", (Comma)", _
                                        "- (Dash)"}
        Else
            GetRebarNumberSep = New String() {"", "None", "  (Space)", ", (Comma)", _
                                        "- (Dash)"}
        End If
    End Function

    Public Function GetRebarMarkSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarMarkSep = New String() {"None", "  (Space)", ", (Comma)", _
                                            "- (Dash)"}
        Else
            GetRebarMarkSep = New String() {"", "None", "  (Space)", ", (Comma)", _
                                            "- (Dash)"}
        End If
    End Function

    Public Function GetRebarSpacingSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpacingSep = New String() {"None", "  (Space)", "@ (At)", _
                                                "- (Dash)"}
        Else
            GetRebarSpacingSep = New String() {"", "None", "  (Space)", "@ (At)", _
                                                "- (Dash)"}
        End If
    End Function

    ''' <summary>
    ''' The three rounding lists hold the same steps, with the CM values 100 times and the MM values
    ''' 1000 times those of this list.
    ''' </summary>
    Public Function GetRebarSpRoundListM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpRoundListM = New String() {"None", "0.005", "0.01", "0.02", "0.025", _
             "0.05", "0.075", "0.1"}
        Else
            GetRebarSpRoundListM = New String() {"", "None", "0.005", "0.01", "0.02", "0.025", _
             "0.05", "0.075", "0.1"}
        End If
    End Function

    Public Function GetRebarSpRoundListCM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpRoundListCM = New String() {"None", "0.5", "1.0", "2.0", "2.5", _
                                         "5.0", "7.5", "10.0"}
        Else
            GetRebarSpRoundListCM = New String() {"", "None", "0.5", "1.0", "2.0", "2.5", _
                                         "5.0", "7.5", "10.0"}
        End If
    End Function

    Public Function GetRebarSpRoundListMM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpRoundListMM = New String() {"None", "5", "10", "20", "25", _
         "50", "75", "100"}
        Else
            GetRebarSpRoundListMM = New String() {"", "None", "5", "10", "20", "25", _
             "50", "75", "100"}
        End If
    End Function

    ''' <summary>
    ''' The FT and IN lists are identical and both repeat "None" in their first two positions.
    ''' </summary>
    Public Function GetRebarSpRoundListFT(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpRoundListFT = New String() {"None", "None", "1/4", "1/2", "1", _
                                       "2", "3", "4"}
        Else
            GetRebarSpRoundListFT = New String() {"", "None", "None", "1/4", "1/2", "1", _
                                       "2", "3", "4"}
        End If
    End Function

    Public Function GetRebarSpRoundListIN(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            GetRebarSpRoundListIN = New String() {"None", "None", "1/4", "1/2", "1", _
             "2", "3", "4"}
        Else
            GetRebarSpRoundListIN = New String() {"", "None", "None", "1/4", "1/2", "1", _
             "2", "3", "4"}
        End If
    End Function

    ''' <summary>
    ''' Copies the 1-based set names. Zero-based, 3 names become indices 0 to 2. Otherwise the
    ''' result runs from 0 to 3 with slot 0 empty. RebarSetNames is only filled by
    ''' InitializeFromFile, so a load must come first.
    ''' </summary>
    Public Function GetRebarSetTypes(Optional ByVal inZeroBased As Boolean = True) As String()
        Dim nSets As Integer = RebarSetNames.GetUpperBound(0)
        Dim i As Integer
        Dim ind As Integer

        If inZeroBased Then ind = 1 Else ind = 0
        Dim resp(nSets - ind) As String
        For i = 1 To nSets
            resp(i - ind) = RebarSetNames(i)
        Next
        Return resp
    End Function
    Public Function GetRebarSetTypesWithSample(Optional ByVal inZeroBased As Boolean = True) As String()
        Dim nSets As Integer = RebarSetNames.GetUpperBound(0)
        Dim i As Integer
        Dim ind As Integer

        If inZeroBased Then ind = 1 Else ind = 0
        Dim resp(nSets - ind) As String
        For i = 1 To nSets
            ' Pairs header name i with mySets(i), relying on the file's blocks being in the same
            ' order as its header, and builds "Name (sample)", which ChangeRebarSet strips back to
            ' the name.
            resp(i - ind) = RebarSetNames(i) & " (" & mySets(i).Sample & ")"
        Next
        Return resp
    End Function

End Class
