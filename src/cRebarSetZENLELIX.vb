' Keeps a catalog of reinforcing-bar sets and one current bar type drawn from it, and answers size
' questions against that current type: designation to 1-based position, area, diameter, nearest
' bar by area, and proposed bar counts for a required steel area or spacing. InitializeFromFile or
' InitializeFromZENLELIXRebarSet must run first. Both fill myRebarSets with every bar of every
' type, then build myCurrBarSet from the live bars of type myPrefType; ChangeRebarSet later swaps
' that type. Bar lists travel as text such as "2-#5+3-#4", which the list helpers split and
' rebuild. Option Compare Text makes the = tests on names and captions here case-insensitive.
Option Compare Text

Imports CSINAControls.ZENLELIXMath

Public Class cRebarSetZENLELIX

    ''' <summary>
    ''' Bounds on bar positions (1-based, in the current set) tried by BarListForAst, the
    ''' spacing-based GetBarChoiceForAst and GetSlabBarChoiceForAst. With the defaults 2 and 8,
    ''' position 1 and positions above 8 are left out of those searches, except in the last pass of
    ''' GetSlabBarChoiceForAst.
    ''' </summary>
    Public MaxBarSize As Int32
    Public MinBarSize As Int32
    ''' <summary>
    ''' Bounds on the stirrup bar positions that SelectAvBarSize tries, smallest first.
    ''' </summary>
    Public MinAvBarSize As Int32
    Public MaxAvBarSize As Int32
    ''' <summary>
    ''' SelectAvBarSize needs a stirrup spacing that exceeds MinAvSpacing, and uses MaxAvSpacing in
    ''' place of an sMax of 0.
    ''' </summary>
    Public MinAvSpacing As Double
    Public MaxAvSpacing As Double
    ''' <summary>
    ''' Allowed excess over the required area, in percent. BarListForAst triples it below an area of
    ''' 1 and multiplies it by 1.5 from 1 to 2, so the default 20 gives windows of +60%, +30% and
    ''' +20%.
    ''' </summary>
    Public PercentExs As Double
    ''' <summary>
    ''' Range of bar counts that BarListForAst tries for each size. MaxNoBars also caps the total
    ''' count of a two-size mix and sizes the work array for that mix.
    ''' </summary>
    Public MinNoBars As Integer
    Public MaxNoBars As Integer
    ''' <summary>
    ''' A slab choice's spacing must fall in this window, where spacing is SpacingWidth divided by
    ''' the bar count. A MaxSlabBarSpacing of 0 disables the sparse-bar fallback.
    ''' </summary>
    Public MaxSlabBarSpacing As Double
    Public MinSlabBarSpacing As Double
    ''' <summary>
    ''' Strip width over which slab bars are counted.
    ''' </summary>
    Public SpacingWidth As Double
    ''' <summary>
    ''' Position of the bar that GetSlabBarChoiceForAst tries before any other.
    ''' </summary>
    Public PrefBarSize As Int32
    ''' <summary>
    ''' BarListForAst lists single-size options when this is at least 1, and two-size mixes when it
    ''' is at least 2.
    ''' </summary>
    Public MaxBarMix As Integer
    ''' <summary>
    ''' Cap on the options BarListForAst returns; the search stops as soon as one more would exceed
    ''' it.
    ''' </summary>
    Public MaxBarOpt As Integer
    ''' <summary>
    ''' Leg counts that SelectAvBarSize tries, fewest first.
    ''' </summary>
    Public MinAvLegs As Int32
    Public MaxAvLegs As Int32
    Public MinSlabBarSize As Integer
    Public MaxSlabBarSize As Integer
    Public MinSpacing As Double
    Public MaxSpacing As Double

    Private myChrFi As String = Chr(&HED)
    ''' <summary>
    ''' Position number of the current bar type, compared with each bar's RType. After a file load
    ''' it is the place of the set in the file, counted from 1.
    ''' </summary>
    Private myPrefType As RebarSetTypesZENLELIX
    ''' <summary>
    ''' Every bar of every loaded type, together with the type captions and samples.
    ''' FindMatchingDesig and IsDesigValid search it across all types.
    ''' </summary>
    Private myRebarSets As sRebarSetZENLELIX
    ''' <summary>
    ''' Live bars of the current type only, as GetSortedRebarSet builds them. Area, Dia, Desig and
    ''' Index all address this set, starting from position 1.
    ''' </summary>
    Private myCurrBarSet As sRebarSetZENLELIX

    ''' <summary>
    ''' Stores the catalog and builds the current set for inPrefType, then resets every selection
    ''' limit to its default. Limits changed before this call, or before InitializeFromFile (which
    ''' calls it), are therefore lost.
    ''' </summary>
    Public Sub InitializeFromZENLELIXRebarSet(ByVal inSet As sRebarSetZENLELIX, ByVal inPrefType As Integer)
        'sets Me from the given RebarSet
        myRebarSets = inSet
        myPrefType = inPrefType
        ' Must follow the assignment of myRebarSets, since GetSortedRebarSet reads that field.
        myCurrBarSet = GetSortedRebarSet(myPrefType)
        SpacingWidth = 12.0#
        MaxSpacing = 18.0#
        MinSpacing = 2.0#
        MinAvSpacing = 3.0#
        MinSlabBarSpacing = 3.0#
        MaxSlabBarSpacing = 18.0#
        MaxBarOpt = 20
        MaxBarMix = 2
        MinBarSize = 2
        MaxBarSize = 8
        PercentExs = 20.0#
        MaxNoBars = 200
        MinNoBars = 1
        MinAvLegs = 2
        MaxAvLegs = 4
        MinAvBarSize = 1
        MaxAvBarSize = 3
        MinSlabBarSize = 2
        MaxSlabBarSize = 5
        PrefBarSize = 3
    End Sub


    ''' <summary>
    ''' Reads every set of a rebar table file into one sRebarSetZENLELIX and makes setName the
    ''' current set; a name not in the file leaves the first set current. The layout is the one
    ''' cRebarSet reads: the number of sets, a caption and a sample per set, then per set its name,
    ''' its bar count and per bar two numbers, a name, the designation, diameter (in), area (sq in)
    ''' and weight. Bar types are numbered by the place of their set in the file, from 1. A file
    ''' that cannot be read raises "Resource Files Not Found.".
    ''' </summary>
    Public Function InitializeFromFile(ByRef File1 As String, ByRef setName As String) As Boolean
        ' Built in full before it replaces the catalog, so a read error leaves the earlier catalog
        ' and current set untouched.
        Dim tSet As New sRebarSetZENLELIX
        Dim fNum As Integer
        Dim i, j, k, n, nBars As Integer
        Dim itemName As String = ""
        Dim tDummy As Integer
        Dim tWeight As Double

        ' Any error from opening or reading jumps to L0, which closes the file and raises the
        ' single message. A successful read returns before reaching L0.
        On Error GoTo L0
        fNum = FreeFile()
        FileOpen(fNum, File1, OpenMode.Input)

        Input(fNum, k)
        tSet.NumberBarTypes = k
        ' Captions and samples fill positions 1 to k; position 0 stays empty.
        ReDim tSet.BarSizeTypes(k)
        ReDim tSet.BarSamples(k)
        ReDim tSet.BarSizeTypeUnit(k)
        For i = 1 To k
            Input(fNum, tSet.BarSizeTypes(i))
            Input(fNum, tSet.BarSamples(i))
        Next
        ' BarSizes grows by each set's bar count, and n is one running 1-based count over all
        ' sets. For sets of 3 and 4 bars the array is redimensioned to 3, then to 7; bars 1-3 get
        ' RType 1 and bars 4-7 get RType 2.
        ReDim tSet.BarSizes(0)
        n = 0
        j = 0
        ' Set blocks are read until end of file, so j counts the blocks actually present,
        ' independent of the header count k.
        While Not EOF(fNum)
            j = j + 1
            Input(fNum, itemName)
            Input(fNum, nBars)
            ReDim Preserve tSet.BarSizes(n + nBars)
            For i = 1 To nBars
                n = n + 1
                ' The two leading numbers and the per-bar name are read only to advance through
                ' the record and are then discarded, as is the weight below.
                Input(fNum, tDummy)
                Input(fNum, tDummy)
                Input(fNum, itemName)
                Input(fNum, tSet.BarSizes(n).Name)
                Input(fNum, tSet.BarSizes(n).Diameter)
                Input(fNum, tSet.BarSizes(n).Area)
                Input(fNum, tWeight)
                tSet.BarSizes(n).RType = j
                tSet.BarSizes(n).Alive = True
            Next
        End While
        FileClose(fNum)
        ' Turns the handler off before the current set is built, so later errors surface as
        ' themselves instead of as the missing-file message.
        On Error GoTo 0
        ' Both counts hold the bars of all types together; GetSortedRebarSet later narrows them to
        ' one type.
        tSet.NumberBarSizes = n
        tSet.TotalBarSizes = n

        ' Type 1, the first set in the file, becomes current. ChangeRebarSet switches away from it
        ' only if setName matches a caption, and its result is ignored.
        InitializeFromZENLELIXRebarSet(tSet, 1)
        ChangeRebarSet(setName)
        Return True
L0:
        FileClose(fNum)
        Throw New Exception("Resource Files Not Found.")
    End Function

    ''' <summary>
    ''' Accepts either a bare caption or the "caption (sample)" text that GetRebarSetTypesWithSample
    ''' produces: text from the first "(" on is cut and the rest trimmed. A "(" at position 0 is not
    ''' cut. When no caption matches, nothing changes and False is returned.
    ''' </summary>
    Public Function ChangeRebarSet(ByVal inSetName As String) As Boolean
        'looks for inSetName, and sets Me

        Dim pos As Integer
        Dim actualName As String
        If inSetName.IndexOf("(") > 0 Then
            pos = inSetName.IndexOf("(")
            actualName = inSetName.Substring(0, pos)
            actualName = actualName.Trim
        Else
            actualName = inSetName
        End If

        Dim n As Integer 'log setnos start at zero
        For n = 0 To myRebarSets.NumberBarTypes
            ' A match sets myPrefType to the caption's position and rebuilds the current set.
            ' After a file load, that position equals the RType given to that set's bars.
            If myRebarSets.BarSizeTypes(n) = actualName Then
                myPrefType = n
                myCurrBarSet = GetSortedRebarSet(myPrefType)
                ChangeRebarSet = True
                Exit For
            End If
        Next n
    End Function

    ''' <summary>
    ''' Names come from the current set only, as its GetBarNames produces them.
    ''' </summary>
    Public Function Designations(Optional ByVal isZeroBased As Boolean = False) As String()
        'returns a bar set list for current set

        Return myCurrBarSet.GetBarNames(isZeroBased)
    End Function

    ''' <summary>
    ''' inZeroBased True shifts every caption down one slot, giving count entries starting at index
    ''' 0. False leaves slot 0 empty, so caption i sits at index i, the same number myPrefType uses.
    ''' With three sets, True gives indexes 0-2 and False gives 0-3.
    ''' </summary>
    Public Function GetRebarSetTypesWithSample(Optional ByVal inZeroBased As Boolean = True) As String()

        Dim count As Integer
        Dim startNo As Integer
        Dim currName As String = ""

        count = myRebarSets.NumberBarTypes
        If inZeroBased Then
            startNo = 1
        Else
            startNo = 0
        End If
        Dim newList(count - startNo) As String
        For i As Integer = 1 To count
            currName = myRebarSets.BarSizeTypes(i) & " (" & _
                        myRebarSets.BarSamples(i) & ")"
            newList(i - startNo) = currName
        Next i

        Return newList

    End Function
    ''' <summary>
    ''' The current set as GetRebarSetTypesWithSample lists it, e.g. "ASTM (#3, #4, #5...)".
    ''' </summary>
    Public Function GetCurrentSetTypeWithSample() As String
        ' The one-based form is used so that myPrefType indexes the list directly.
        Return GetRebarSetTypesWithSample(False)(myPrefType)
    End Function
    ''' <summary>
    ''' Default property, reached as Me(x) by the helpers below. Text containing "." or "," is read
    ''' as an area and mapped to the position of the nearest area. Other text is matched by name,
    ''' then through FindMatchingDesig, and position 1 is the last resort.
    ''' </summary>
    Default Public Readonly Property Index(ByVal inDesig As String) As Integer
        Get

            'returns "closest" match to the given designation
            Dim DoubleArea As Double
            Dim MinArea As Double, MaxArea As Double
            Dim i As Integer

            ' A bare "1" is turned into an area of 1.0 rather than looked up as a bar name.
            If inDesig = "1" Then inDesig = "1.0"
            If inDesig.IndexOf(".") >= 0 Or inDesig.IndexOf(",") >= 0 Then
                Try
                    'try reading Ast
                    DoubleArea = inDesig

                    'use min and max from range presented
                    MinArea = myCurrBarSet.BarSizes(1).Area
                    MaxArea = myCurrBarSet.BarSizes(myCurrBarSet.NumberBarSizes).Area

                    ' Position 1 is taken as the smallest area and NumberBarSizes as the largest,
                    ' so the current set is expected in increasing area order. Areas below the
                    ' first give position 1, and areas at or above the last give the last
                    ' position.
                    If DoubleArea < MinArea Then
                        Index = 1
                        Exit Property
                    End If
                    If DoubleArea >= MaxArea Then
                        Index = myCurrBarSet.NumberBarSizes
                        Exit Property
                    End If

                    ' Finds the pair of neighbours that brackets the area and returns the closer
                    ' one, with ties going to the larger. With neighbours 0.20 and 0.31, an area
                    ' of 0.25 is 0.05 and 0.06 away and gives position i, while 0.26 gives i + 1.
                    For i = 1 To myCurrBarSet.NumberBarSizes - 1
                        MinArea = myCurrBarSet.BarSizes(i).Area
                        MaxArea = myCurrBarSet.BarSizes(i + 1).Area
                        If DoubleArea >= MinArea And DoubleArea < MaxArea Then
                            If DoubleArea - MinArea < MaxArea - DoubleArea Then
                                Index = i
                                Exit Property
                            Else
                                Index = i + 1
                                Exit Property
                            End If
                        End If
                    Next i


                Catch e As Exception
                    Return 1
                End Try
            Else
                For i = 1 To myCurrBarSet.NumberBarSizes
                    If myCurrBarSet.BarSizes(i).Name = inDesig Then Return i
                Next i

                'designation not found - try to match closest bar size
                Dim matchingName As String
                ' A name not found in the current type is mapped by area through the whole
                ' catalog, so a designation from another bar type lands on the nearest bar here.
                matchingName = FindMatchingDesig(inDesig)
                For i = 1 To myCurrBarSet.NumberBarSizes
                    If myCurrBarSet.BarSizes(i).Name = matchingName Then Return i
                Next i

                ' Reached when even the matched name is not found.
                Return 1

            End If

        End Get
    End Property

    ''' <summary>
    ''' Rebar, Rbar and Item are the names callers also use for Index: the 1-based position of a
    ''' designation in the current set.
    ''' </summary>
    Public ReadOnly Property Rebar(ByVal inDesig As String) As Integer
        Get
            Return Me(inDesig)
        End Get
    End Property
    Public ReadOnly Property Rbar(ByVal inDesig As String) As Integer
        Get
            Return Me(inDesig)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal inDesig As String) As Integer
        Get
            Return Me(inDesig)
        End Get
    End Property

    ''' <summary>
    ''' An empty input gives the first, smallest bar. Text with "." or "," is read as an area, as in
    ''' Index. Any other text is looked up by name across every loaded type to obtain its area.
    ''' </summary>
    Public Function FindMatchingDesig(ByVal inDesig As String) As String

        'returns bar designation from this set with area closest to the given designation

        Dim DoubleArea As Double
        Dim MinArea As Double, MaxArea As Double
        Dim i As Integer

        If inDesig = "" Then
            Return myCurrBarSet.BarSizes(1).Name
        End If
        If inDesig = "1" Then inDesig = "1.0"
        If inDesig.IndexOf(".") >= 0 Or inDesig.IndexOf(",") >= 0 Then
            Try
                'try reading Ast
                DoubleArea = inDesig

                'use min and max from range presented
                MinArea = myCurrBarSet.BarSizes(1).Area
                MaxArea = myCurrBarSet.BarSizes(myCurrBarSet.NumberBarSizes).Area

                If DoubleArea < MinArea Then
                    Return myCurrBarSet.BarSizes(1).Name
                End If
                If DoubleArea >= MaxArea Then
                    Return myCurrBarSet.BarSizes(myCurrBarSet.NumberBarSizes).Name
                End If

                ' Same bracketing rule as in Index, with ties going to the larger bar.
                For i = 1 To myCurrBarSet.NumberBarSizes - 1
                    MinArea = myCurrBarSet.BarSizes(i).Area
                    MaxArea = myCurrBarSet.BarSizes(i + 1).Area
                    If DoubleArea >= MinArea And DoubleArea < MaxArea Then
                        If DoubleArea - MinArea < MaxArea - DoubleArea Then
                            Return myCurrBarSet.BarSizes(i).Name
                        Else
                            Return myCurrBarSet.BarSizes(i + 1).Name
                        End If
                    End If
                Next i


            Catch e As Exception
                Return myCurrBarSet.BarSizes(1).Name
            End Try
        Else
            Dim j As Integer
            Dim inArea As Double
            inArea = 0.0#
            ' The length check keeps Substring(0, 2) from throwing on one-character input. Replace
            ' removes every occurrence of "d ", not only the leading one.
            If inDesig.Length > 1 Then
                If inDesig.Substring(0, 2) = "d " Then
                    inDesig = inDesig.Replace("d ", "")
                End If
            End If
            ' If several bars share the name, the last one's area is kept. An unknown name leaves
            ' inArea at 0, which falls below the first area and yields the smallest bar.
            For j = 1 To myRebarSets.TotalBarSizes
                If myRebarSets.BarSizes(j).Name = inDesig Then
                    inArea = myRebarSets.BarSizes(j).Area
                End If
            Next j
            MinArea = myCurrBarSet.BarSizes(1).Area
            MaxArea = myCurrBarSet.BarSizes(myCurrBarSet.NumberBarSizes).Area

            If inArea < MinArea Then
                Return myCurrBarSet.BarSizes(1).Name
            End If
            If inArea >= MaxArea Then
                Return myCurrBarSet.BarSizes(myCurrBarSet.NumberBarSizes).Name
            End If

            ' Example: a bar of area 0.31 from another type, with current neighbours 0.20 and
            ' 0.40, is 0.11 and 0.09 away and so maps to the 0.40 bar.
            For i = 1 To myCurrBarSet.NumberBarSizes - 1
                MinArea = myCurrBarSet.BarSizes(i).Area
                MaxArea = myCurrBarSet.BarSizes(i + 1).Area
                If inArea >= MinArea And inArea < MaxArea Then
                    If inArea - MinArea < MaxArea - inArea Then
                        Return myCurrBarSet.BarSizes(i).Name
                    Else
                        Return myCurrBarSet.BarSizes(i + 1).Name
                    End If
                End If
            Next i

        End If
    End Function

    ''' <summary>
    ''' inIndex is a 1-based position in the current set; a position outside the set throws.
    ''' </summary>
    Public Readonly Property Area(ByVal inIndex As Integer) As Double
        Get
            Return myCurrBarSet.BarSizes(inIndex).Area
        End Get
    End Property
    ''' <summary>
    ''' The text is resolved through Index first, so a name, an area written with "." or ",", or an
    ''' unknown name (through the fallbacks) all give a value.
    ''' </summary>
    Public Readonly Property Area(ByVal inDesig As String) As Double
        Get
            Return Area(Me(inDesig))
        End Get
    End Property

    Public Readonly Property Dia(ByVal inIndex As Integer) As Double
        Get
            Return myCurrBarSet.BarSizes(inIndex).Diameter
        End Get
    End Property
    ''' <summary>
    ''' Uses the same resolution through Index as the text overload of Area.
    ''' </summary>
    Public Readonly Property Dia(ByVal inDesig As String) As Double
        Get
            Return Dia(Me(inDesig))
        End Get
    End Property

    Public Readonly Property Desig(ByVal inIndex As Integer) As String
        Get
            Return myCurrBarSet.BarSizes(inIndex).Name
        End Get
    End Property

    ''' <summary>
    ''' Expands "qty-size" terms joined by "+" into one entry per bar, 1-based with slot 0 left
    ''' empty: "2-#5+3-#4" gives entries 1-2 as "#5" and entries 3-5 as "#4". Empty input returns a
    ''' one-slot array with upper bound 0, which callers loop over as no bars.
    ''' </summary>
    Public Function ExpandBarListToArray(ByRef inList As String) As String()
        Dim n, k As Int32
        Dim arr() As String
        Dim i, numBarLists As Int32
        Dim numBarRows As Int32
        Dim BarQty As Int32
        Dim BarSize As String
        Dim stringArr() As String
        Dim outList() As String

        'converts barlist to zero-based array
        ReDim outList(0)
        If inList = "" Then
            Return outList
        End If
        ' Working buffer of 10000 entries, trimmed at the end; a list that expands to more bars
        ' than that does not fit.
        ReDim outList(10000)
        numBarLists = 0
        arr = inList.Split("+".ToCharArray)

        n = arr.GetUpperBound(0)
        For i = 0 To n
            stringArr = arr(i).Split("-".ToCharArray)
            ' A term without exactly one "-" counts as one bar with an empty size. The quantity
            ' text is converted implicitly and throws if it is not numeric.
            k = stringArr.GetUpperBound(0) 'should be 1
            BarQty = 1
            BarSize = ""
            If k = 1 Then
                BarQty = stringArr(0)
                BarSize = stringArr(1)
            End If
            For numBarRows = 1 To BarQty
                numBarLists += 1
                outList(numBarLists) = BarSize
            Next numBarRows
        Next i

        ReDim Preserve outList(numBarLists)
        Return outList

    End Function

    ''' <summary>
    ''' Checks every bar of every loaded type, not only the current one, comparing names
    ''' case-insensitively.
    ''' </summary>
    Public Function IsDesigValid(ByVal inDesig As String) As Boolean

        'tests if given designation is valid in current set
        Dim i As Integer

        For i = 1 To myRebarSets.NumberBarSizes
            If inDesig = myRebarSets.BarSizes(i).Name Then Return True
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Sums the area of each expanded entry through Index. With bars of area 0.31 and 0.20,
    ''' "2-#5+3-#4" gives 0.62 + 0.60 = 1.22. An empty entry resolves to position 1 through
    ''' FindMatchingDesig, so it adds the smallest area.
    ''' </summary>
    Public Function AreaForBarList(ByRef inList As String) As Double
        Dim arr() As String
        Dim n As Int32
        Dim sumArea As Double
        Dim i As Int32
        Dim Index As Int32
        Dim DiaArr() As Double

        'takes the given bar list and computes area
        arr = ExpandBarListToArray(inList)
        n = arr.GetUpperBound(0)
        ReDim DiaArr(n)
        sumArea = 0

        For i = 1 To n
            Index = Me(arr(i))
            sumArea = sumArea + Area(Index)
            DiaArr(i) = Dia(Index)
        Next i

        Return sumArea
    End Function

    ''' <summary>
    ''' Takes the part after a single "-" ("3-#5" gives "#5"), or the whole text when there is no
    ''' dash or more than one. The result is returned only if IsDesigValid accepts it; otherwise the
    ''' function returns "".
    ''' </summary>
    Public Function GetBarDesignation(ByVal inBarList As String) As String
        Dim nameArr() As String
        Dim areaDesig As String = ""
        If inBarList = "" Then Return areaDesig

        'break into components
        nameArr = inBarList.Split("-".ToCharArray)
        If nameArr.GetUpperBound(0) = 1 Then
            areaDesig = nameArr(1)
        Else
            areaDesig = inBarList
        End If

        'validate bar designation
        If IsDesigValid(areaDesig) Then Return areaDesig

        Return ""
    End Function

    ''' <summary>
    ''' Returns the quantity before a single "-" ("3-#5" gives 3). No dash, more than one dash, or a
    ''' non-numeric quantity gives 0.
    ''' </summary>
    Public Function GetBarNumbers(ByVal inBarList As String) As Integer
        Dim nameArr() As String
        Dim numBars As Integer = 0
        If inBarList = "" Then Return numBars

        'break into components
        nameArr = inBarList.Split("-".ToCharArray)
        If nameArr.GetUpperBound(0) = 1 Then
            Try
                numBars = nameArr(0)
            Catch ex As Exception
                'ignore exception
            End Try
        End If

        'return number of bars
        Return numBars
    End Function

    ''' <summary>
    ''' Trims the type's symbol according to myPrefType. Canadian drops the last character,
    ''' USCustomary drops the first ("#5" gives "5"), USSoftMetric drops the first and the last two,
    ''' SI keeps the text, and User or any other type gives "". Input shorter than the trim makes
    ''' Substring throw.
    ''' </summary>
    Public Function GetDesigWithoutSymbol(ByVal inDesig As String) As String
        If inDesig = "" Then Return ""
        Dim l As Integer
        l = inDesig.Length
        Dim outDesig As String = ""
        Select Case myPrefType
            Case RebarSetTypesZENLELIX.Canadian
                outDesig = inDesig.Substring(0, l - 1)
            Case RebarSetTypesZENLELIX.SI
                outDesig = inDesig
            Case RebarSetTypesZENLELIX.USCustomary
                outDesig = inDesig.Substring(1, l - 1)
            Case RebarSetTypesZENLELIX.USSoftMetric
                outDesig = inDesig.Substring(1, l - 3)
            Case RebarSetTypesZENLELIX.User
                'ignore
        End Select
        Return outDesig
    End Function

    ''' <summary>
    ''' Counts designations per position through Index, reading inDesig from index 1 (element 0 is
    ''' skipped), and writes the counts in position order. With "#4" at position 2 and "#5" at
    ''' position 3, elements holding "#5", "#4", "#5" give "1-#4+2-#5". Positions above 30 do not
    ''' fit the count array.
    ''' </summary>
    Public Function BarListForDesigArray(ByRef inDesig() As String) As String
        Dim n As Integer
        Dim i As Integer
        Dim arr(30) As Integer
        Dim bList As String

        'takes array of designations, and produces a bar list
        For i = 1 To UBound(inDesig)
            n = Me(inDesig(i))
            arr(n) = arr(n) + 1
        Next

        bList = ""
        For i = 1 To 30
            If arr(i) > 0 Then bList = bList & CStr(arr(i)) & "-" & Desig(i) & "+"
        Next i

        ' Drops the trailing "+"; an input with no elements after index 0 gives "".
        If bList <> "" Then
            bList = Left(bList, Len(bList) - 1)
        End If

        Return bList

    End Function

    ''' <summary>
    ''' Takes the options from BarListForAst and returns the first whose text contains the
    ''' designation at inBarSizeIndex. Failing that it returns the first option, which may be the
    ''' "&lt;No Choice&gt;" or "&lt;Not Required&gt;" placeholder, since BarListForAst always fills
    ''' index 1.
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, _
                ByRef inBarSizeIndex As Integer) As String
        Dim i As Integer
        Dim numFound As Integer
        Dim prefDesig As String
        Dim barList() As String
        Dim barAreas() As Double

        'returns Bar designation from given list, if possible
        barList = BarListForAst(inAst, barAreas)
        numFound = barList.GetUpperBound(0)

        prefDesig = Desig(inBarSizeIndex)
        If prefDesig <> "" Then
            For i = 1 To numFound
                If barList(i) <> "" Then
                    If barList(i).IndexOf(prefDesig) >= 0 Then
                        Return barList(i)
                    End If
                End If
            Next i
        End If

        If numFound > 0 Then
            Return barList(1)
        Else
            Return "<No Choice>"
        End If
    End Function

    ''' <summary>
    ''' Returns 1-based option texts, with their areas in outAreas at the same index. Each option
    ''' must give at least inArea and no more than inArea times the excess factor; a zero area gives
    ''' only "&lt;Not Required&gt;". Single sizes come first, larger bars first, then two-size
    ''' mixes, and the search stops at MaxBarOpt options.
    ''' </summary>
    Public Function BarListForAst(ByRef inArea As Double, _
        ByRef outAreas() As Double) As String()
        Dim numOpts As Integer
        Dim i As Integer, j As Integer
        Dim Billo(MaxNoBars) As Integer
        Dim n As Integer, k As Integer
        Dim exsFactor As Double
        Dim DesASTMin As Double, desAstMax As Double
        Dim AstPerBar As Double
        Dim arr() As String
        Dim arr2() As Double
        Dim inArea1 As Double

        'Find possibilities for bar lists that provide selected reinforcement
        inArea1 = inArea

        If inArea = 0 Then
            ReDim Preserve arr(1)
            arr(1) = "<Not Required>"
            ReDim Preserve arr2(1)
            arr2(1) = 0
            BarListForAst = arr
            outAreas = arr2
            Exit Function
        End If

        ' With PercentExs 20, an area of 1.5 gets factor 1.3, so options must lie between 1.5 and
        ' 1.95.
        If inArea < 1 Then
            exsFactor = 1 + Me.PercentExs * 3 / 100
        ElseIf inArea >= 1 And inArea <= 2 Then
            exsFactor = 1 + Me.PercentExs * 1.5 / 100
        Else
            exsFactor = 1 + Me.PercentExs / 100
        End If

        ' Slot 1 holds "<No Choice>" until an option overwrites it, so the result always has at
        ' least index 1.
        ReDim Preserve arr(1)
        arr(1) = "<No Choice>"
        ReDim Preserve arr2(1)
        arr2(1) = 0
        DesASTMin = inArea1
        desAstMax = inArea1 * exsFactor

        'prefer one bar type options
        If Me.MaxBarMix >= 1 Then
            ' For each size, the smallest count that reaches the minimum is tested and the size is
            ' then left, so each size contributes at most one option. With a bar of area 0.31 and
            ' a required area of 1.5, counts 1-4 fall short and 5 gives 1.55, listed as " 5-" plus
            ' the name (Str adds a leading space).
            For i = Me.MaxBarSize To Me.MinBarSize Step -1
                For j = Me.MinNoBars To Me.MaxNoBars
                    AstPerBar = j * Me.Area(i)
                    If AstPerBar >= DesASTMin And AstPerBar <= desAstMax Then
                        numOpts = numOpts + 1
                        If numOpts > Me.MaxBarOpt Then
                            BarListForAst = arr
                            outAreas = arr2
                            Exit Function
                        End If
                        ReDim Preserve arr(numOpts)
                        ReDim Preserve arr2(numOpts)
                        arr(numOpts) = Str(j) & "-" & _
                                Me.Desig(i)
                        arr2(numOpts) = AstPerBar
                        Exit For
                    ElseIf AstPerBar >= desAstMax Then
                        ' When the very first count of the smallest size already overshoots and
                        ' nothing has been found, that overshooting list is kept as the single
                        ' option in place of "<No Choice>".
                        If i = Me.MinBarSize And numOpts = 0 And j = Me.MinNoBars Then
                            numOpts = 1
                            arr(numOpts) = Str(j) & "-" & _
                                    Me.Desig(i)
                            arr2(numOpts) = AstPerBar
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next j
            Next i
        End If

        'mixes of two bar sizes A>=d+2
        If Me.MaxBarMix >= 2 Then
            ' Pairs each size with the size two positions below it. For each count j of the larger
            ' bar, ReBarComb supplies candidate counts of the smaller one. The first total inside
            ' the window (upper bound exclusive here) and within MaxNoBars is kept for each j.
            For i = Me.MaxBarSize To Me.MinBarSize + 2 Step -1
                For j = Me.MinNoBars To Me.MaxNoBars
                    Call ReBarComb(j, n, Billo)
                    ' k starts at MinNoBars as an index into Billo, so with the default of 1 every
                    ' candidate is tried.
                    For k = Me.MinNoBars To n
                        AstPerBar = j * Me.Area(i) + Billo(k) * Me.Area(i - 2)
                        If AstPerBar >= DesASTMin And _
                        AstPerBar < desAstMax And _
                        j + Billo(k) <= Me.MaxNoBars Then
                            numOpts = numOpts + 1
                            If numOpts > Me.MaxBarOpt Then
                                BarListForAst = arr
                                outAreas = arr2
                                Exit Function
                            End If
                            ReDim Preserve arr(numOpts)
                            ReDim Preserve arr2(numOpts)
                            ' Produces text such as " 2-#8+4-#6": RTrim and LTrim keep the joins
                            ' tight, but the leading space from Str(j) stays.
                            arr(numOpts) = Str(j) & "-" & _
                                    RTrim(Me.Desig(i)) & _
                                    "+" & LTrim(Str(Billo(k))) & _
                                    "-" & Me.Desig(i - 2)
                            arr2(numOpts) = AstPerBar
                            Exit For
                        ElseIf AstPerBar >= desAstMax Then
                            Exit For
                        End If
                    Next k
                Next j
            Next i
        End If
        BarListForAst = arr
        outAreas = arr2

    End Function

    ''' <summary>
    ''' Fills comb(1..n) with counts of the smaller bar to pair with j of the larger. An even j
    ''' gives 1 to j (j = 4 gives 1, 2, 3, 4); an odd j gives the even numbers below it and then j
    ''' itself (j = 5 gives 2, 4, 5). comb needs an upper bound of at least j.
    ''' </summary>
    Private Sub ReBarComb(ByRef j As Int32, ByRef n As Int32, ByRef comb() As Integer)
        Dim i As Int32

        'Determine range of possibilities for mixing 2 bar diameters
        'provides number of possibilities "n" and the array "comb" with these numbers
        If j Mod 2 = 0 Then
            n = j
            For i = 1 To j
                comb(i) = i
            Next i
        Else
            n = j \ 2 + 1
            For i = 1 To n - 1
                comb(i) = i * 2
            Next i
            comb(n) = j
        End If
    End Sub

    ''' <summary>
    ''' The bar count is inAst divided by the bar's diameter, rounded to an Integer, and the spacing
    ''' is inWid over that count. The preferred size is tried first, then positions MinBarSize to
    ''' MaxBarSize upward. For inAst 2.0, diameter 0.5 and inWid 12, the count is 4 and the spacing
    ''' 3. If nothing fits, the function returns Nothing.
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, _
                ByVal inPrefSize As String, _
                ByVal inWid As Double, _
                ByVal inMinSpacing As Double, _
                ByVal inMaxSpacing As Double) As String

        Dim useDesig As String
        Dim useDia As Double
        Dim numBars As Integer
        Dim spac As Double
        Dim i As Integer

        useDesig = FindMatchingDesig(inPrefSize)
        useDia = Dia(useDesig)
        numBars = inAst / useDia
        spac = inWid / numBars
        If spac >= inMinSpacing And spac <= inMaxSpacing Then
            ' The answer carries inPrefSize as given, not the name that FindMatchingDesig matched.
            Return Str(numBars) & "-" & inPrefSize
        End If
        For i = Me.MinBarSize To Me.MaxBarSize
            useDia = Me.Dia(i)
            numBars = inAst / useDia
            spac = inWid / numBars
            If spac >= inMinSpacing And spac <= inMaxSpacing Then
                Return Str(numBars) & "-" & Me.Desig(i)
            End If
        Next i
    End Function

    ''' <summary>
    ''' Picks the first BarListForAst option that contains inPrefSize, compared case-insensitively.
    ''' Failing that it returns option 1, which may be a placeholder text.
    ''' </summary>
    Public Function GetBarChoiceForAst(ByRef inAst As Double, _
    ByVal inPrefSize As String) As String

        'returns Bar designation from given list, if possible
        Dim barList() As String
        Dim barAreas() As Double, numFound As Integer, i As Integer
        Dim myChoice As String

        myChoice = ""
        barList = BarListForAst(inAst, barAreas)
        numFound = barList.GetUpperBound(0)

        For i = 1 To numFound
            If InStr(barList(i), inPrefSize, CompareMethod.Text) > 0 Then
                myChoice = barList(i)
                Exit For
            End If
        Next i
        If myChoice = "" Then
            myChoice = barList(1)
        End If

        Return myChoice
    End Function

    ''' <summary>
    ''' The bar count is inAst over the bar diameter, rounded, and the spacing is SpacingWidth over
    ''' that count. Sizes are tried in this order: PrefBarSize, then MaxBarSize down to MinBarSize,
    ''' then a sparse fallback, then every bar of the current set from the largest down. outCheck
    ''' reports whether a choice was made and, if not, which way the last spacing missed.
    ''' </summary>
    Public Function GetSlabBarChoiceForAst(ByRef inAst As Double, _
    ByRef outCheck As RebarAstSelectionChecks) As String
        Dim useDia As Double
        Dim numBars As Integer
        Dim spac As Double
        Dim i As Integer
        Dim myChoice As String

        ' With inAst 3.0 and diameter 0.375, the count is 8 and the spacing 12 / 8 = 1.5, below
        ' the default minimum of 3, so this size is rejected.
        useDia = Me.Dia(Me.PrefBarSize)
        numBars = inAst / useDia
        spac = Me.SpacingWidth / numBars
        If spac >= Me.MinSlabBarSpacing And spac <= Me.MaxSlabBarSpacing Then
            myChoice = Str(numBars) & "-" & Me.Desig(Me.PrefBarSize)
        End If
        ' myChoice is still Nothing when no size has matched, and Nothing = "" is True in Visual
        ' Basic.
        If myChoice = "" Then
            For i = Me.MaxBarSize To Me.MinBarSize Step -1
                useDia = Me.Dia(i)
                numBars = inAst / useDia
                spac = Me.SpacingWidth / numBars
                If spac >= Me.MinSlabBarSpacing And spac <= Me.MaxSlabBarSpacing Then
                    myChoice = Str(numBars) & "-" & Me.Desig(i)
                    Exit For
                End If
            Next i
            ' spac here comes from the last size tried, MinBarSize. When even that spacing was too
            ' wide, bars are placed at MaxSlabBarSpacing: 12 / 18 rounds to 1 bar of size
            ' MinBarSize.
            If myChoice = "" AndAlso (spac > Me.MaxSlabBarSpacing And Me.MaxSlabBarSpacing > 0) Then
                useDia = Me.Dia(Me.MinBarSize)
                numBars = Me.SpacingWidth / Me.MaxSlabBarSpacing
                myChoice = Str(numBars) & "-" & Me.Desig(Me.MinBarSize)
            End If
        End If

        'if can't find any solution above, find one using all bar sizes
        If myChoice = "" Then
            For i = myCurrBarSet.NumberBarSizes To 1 Step -1
                useDia = Me.Dia(i)
                numBars = inAst / useDia
                spac = Me.SpacingWidth / numBars
                If spac >= Me.MinSlabBarSpacing And spac <= Me.MaxSlabBarSpacing Then
                    myChoice = Str(numBars) & "-" & Me.Desig(i)
                    Exit For
                End If
            Next i
        End If

        'if another solution cannot be found, return empty string
        outCheck = RebarAstSelectionChecks.None

        ' spac comes from position 1, the last size tried. Spacing below the minimum means too
        ' many bars (area too large); spacing above the maximum means too few (area too small).
        If myChoice = "" Then
            'use appropriate return status to indicate why solution cannot be found
            If spac < Me.MinSlabBarSpacing Then
                outCheck = RebarAstSelectionChecks.AstTooLarge
            End If
            If spac > Me.MaxSlabBarSpacing Then
                outCheck = RebarAstSelectionChecks.AstTooSmall
            End If
        Else
            outCheck = RebarAstSelectionChecks.WithinLimits
        End If
        Return myChoice
    End Function

    ''' <summary>
    ''' Tries leg counts fewest first and, for each, stirrup positions from MinAvBarSize upward. It
    ''' takes the first whose spacing, 0.98 × bar area × legs / inAvs, exceeds MinAvSpacing; that
    ''' spacing is then capped at sMax and the provided Avs recomputed. For inAvs 0.02, area 0.11, 2
    ''' legs and sMax 8: 10.78 &gt; 3, capped to 8, giving outAvs = 0.22 / 8 = 0.0275.
    ''' </summary>
    Public Function SelectAvBarSize(ByVal inAvs As Double, _
                ByVal sMax As Double, ByRef outS As Double, _
                ByRef outAvs As Double) As String

        Dim app As Boolean = False
        Dim legs As Integer
        Dim bnumb As Integer

        'finds best bar size given axial shear, s and number
        'to be used in cut section
        Dim selAv As Double
        Dim selS As Double


        Dim oneAv As Double
        Dim minS As Double

        selAv = Nothing
        selS = Nothing

        'This function determines the stirrup bar size,s,Av
        'for shear reinf for diameters requiring shear reinf
        minS = Me.MinAvSpacing
        If sMax = 0 Then sMax = Me.MaxAvSpacing
        For legs = Me.MinAvLegs To Me.MaxAvLegs
            For bnumb = Me.MinAvBarSize To Me.MaxAvBarSize
                oneAv = Me.Area(bnumb)
                selS = 0.98 * (oneAv * legs / inAvs)
                If selS > minS Then
                    app = True
                    Exit For
                End If
            Next
            If app = True Then Exit For
        Next
        If app = True Then
            'if solution exists
            If selS > sMax Then selS = sMax
            selAv = oneAv * legs / selS
            outS = selS
            outAvs = selAv
            Return Me.Desig(bnumb)
        Else
            ' On failure, outS is left as passed in.
            outAvs = 0.0#
            Return "<No Choice>"
        End If

    End Function

    ''' <summary>
    ''' The one-based forms of these list helpers put "" in slot 0, so item i sits at index i.
    ''' </summary>
    Public Function GetRebarMarkTypes(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"MK-01, MK02...", _
                                        "801, T16-01...", _
                                        "A, B, AB..."}
        Else
            Return New String() {"", "MK-01, MK02...", _
                                        "801, T16-01...", _
                                        "A, B, AB..."}
        End If
    End Function

    Public Function GetRebarNumberSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"  (Space)", ", (Comma)", "- (Dash)"}
        Else
            Return New String() {"", "  (Space)", ", (Comma)", "- (Dash)"}
        End If
    End Function

    Public Function GetRebarMarkSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", "  (Space)", ", (Comma)", "- (Dash)"}
        Else
            Return New String() {"", "None", "  (Space)", ", (Comma)", "- (Dash)"}
        End If
    End Function

    Public Function GetRebarSpacingSep(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"  (Space)", "@ (At)", "- (Dash)"}
        Else
            Return New String() {"", "  (Space)", "@ (At)", "- (Dash)"}
        End If
    End Function

    Public Function GetRebarSpRoundListM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", _
                                "0.005", "0.01", "0.02", "0.025", "0.05", "0.075", "0.1"}
        Else
            Return New String() {"", "None", _
                    "0.005", "0.01", "0.02", "0.025", "0.05", "0.075", "0.1"}
        End If

    End Function

    Public Function GetRebarSpRoundListCM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", _
                                "0.5", "1.0", "2.0", "2.5", "5.0", "7.5", "10.0"}
        Else
            Return New String() {"", "None", "0.5", "1.0", "2.0", "2.5", "5.0", "7.5", "10.0"}
        End If

    End Function

    Public Function GetRebarSpRoundListMM(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", _
                                "5", "10", "20", "25", "50", "75", "100"}
        Else
            Return New String() {"", "None", "5", "10", "20", "25", "50", "75", "100"}
        End If

    End Function

    Public Function GetRebarSpRoundListFT(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", "None", _
                    "1/4", "1/2", "1", "2", "3", "4"}
        Else
            Return New String() {"", "None", "None", _
                "1/4", "1/2", "1", "2", "3", "4"}
        End If
    End Function

    Public Function GetRebarSpRoundListIN(Optional ByVal inZeroBased As Boolean = True) As String()
        If inZeroBased Then
            Return New String() {"None", "None", _
                    "1/4", "1/2", "1", "2", "3", "4"}
        Else
            Return New String() {"", "None", "None", _
                "1/4", "1/2", "1", "2", "3", "4"}
        End If
    End Function

    ''' <summary>
    ''' Only the two listed codes have shapes; any other code returns Nothing.
    ''' </summary>
    Public Function GetStirrupRebarShapeList(ByVal inCode As DesignCodesRC) As String()
        'set up values for stirrup shape
        Select Case inCode
            Case DesignCodesRC.ACI_318_02
                Return New String() {"90 Deg Bend, One End", "90 Deg Bend, Two Ends", _
                                        "135 Deg Bend, One End", "135 Deg Bend, Two Ends"}

            Case DesignCodesRC.BS_810_97
                Return New String() {"90 Deg Bend, One End", "90 Deg Bend, Two Ends"}

        End Select
    End Function

    ''' <summary>
    ''' Collects the live bars of the given type from the catalog through Duplicate and trims the
    ''' array to their count n, with slot 0 unused. It then orders them through SortByArea(False). A
    ''' type with no live bars gives n = 0, so position 1 has no entry.
    ''' </summary>
    Private Function GetSortedRebarSet(ByVal inBarType As RebarSetTypesZENLELIX) As sRebarSetZENLELIX
        'returns sorted copy of current ZENLELIX rebar set
        GetSortedRebarSet = New sRebarSetZENLELIX
        ReDim GetSortedRebarSet.BarSizes(myRebarSets.NumberBarSizes)
        Dim i As Integer, n As Integer
        n = 0
        For i = 1 To myRebarSets.NumberBarSizes
            If myRebarSets.BarSizes(i).RType = inBarType AndAlso _
            myRebarSets.BarSizes(i).Alive Then
                n += 1
                GetSortedRebarSet.BarSizes(n) = myRebarSets.BarSizes(i).Duplicate()
            End If
        Next i
        GetSortedRebarSet.NumberBarSizes = n
        ReDim Preserve GetSortedRebarSet.BarSizes(n)

        GetSortedRebarSet.SortByArea(False)
    End Function

End Class
