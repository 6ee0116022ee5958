Option Compare Text

''' <summary>
''' A list of all columns with the same Shape and Inplane X-Section Angle, and which
''' are either continuous with or in contact with other End of Column members in the model
''' </summary>
''' <remarks></remarks>
Public Structure sEDColumnsRC
    ''' <summary>
    ''' List of sEDColumnRC Columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Items() As sEDColumnRC

    ''' <summary>
    ''' Returns the number of columns in the list (Items indexed from 1 to nn)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Count() As Integer
        ' Lists in this file are 1-based: slot 0 exists but is unused, so the upper bound is
        ' the count. An unallocated or single-slot array counts as 0.
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Gets/Sets a column from the list of columns
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Item(ByVal Index As Integer) As sEDColumnRC
        Get
            ' Index 0 is accepted and returns the unused slot 0. Out-of-range reads return
            ' Nothing, and out-of-range writes are ignored without error.
            If Index >= 0 And Index <= Me.Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sEDColumnRC)
            If Index >= 0 And Index <= Me.Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a column to end of the list
    ''' </summary>
    ''' <param name="inObj"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObj As sEDColumnRC)
        Dim i As Integer = Me.Count() + 1
        ' Each Add copies the whole array to grow it by one, so appending n items one at a
        ' time costs O(n²) copies. An empty list becomes slots 0 and 1.
        ReDim Preserve Me.Items(i)
        Me.Items(i) = inObj
    End Sub

    ''' <summary>
    ''' Adds a list of columns to end of the list
    ''' </summary>
    ''' <param name="inObjs"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObjs As sEDColumnsRC)
        Dim i As Integer
        Dim iAdd As Integer = inObjs.Count()
        Dim iStart As Integer = Me.Count()
        ReDim Preserve Me.Items(iStart + iAdd)
        ' Copying starts at 1, so slot 0 of inObjs is never taken.
        For i = 1 To iAdd
            Me.Items(iStart + i) = inObjs.Item(i)
        Next
    End Sub

    ''' <summary>
    ''' Examines all contact and continuous columns and groups them into single column stacks
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GenerateColumnStacks() As sEDColumnStacks

        Dim outStacks As sEDColumnStacks
        Dim joinedList(0) As String
        Dim ljl() As Integer
        Dim Used() As Boolean
        ReDim Used(0)
        Dim i, il As Integer, iul As Integer
        Dim joinCount As Integer
        Dim conList, ich As String
        Dim Index As Integer

        il = Me.Count()
        ' Used is indexed like Items, from 1 to Count, and slot 0 is never read.
        ReDim Used(il)
        For i = 1 To il
            If Not Used(i) Then
                Used(i) = True
                joinCount = joinCount + 1
                ReDim Preserve joinedList(joinCount)
                ' Str puts a leading space before non-negative numbers, so the list holds
                ' space-separated indices such as " 4". The searches below append higher
                ' columns and prepend lower ones, which leaves the list ordered from bottom to
                ' top.
                conList = Str(i)
                'Search connected stacks
                Call FindContColumnAbove(conList, i, Used)
                ' Both searches mark columns in the shared Used array. Every column ends up in
                ' exactly one stack, and a claimed column never seeds another.
                Call FindContColumnsBelow(conList, i, Used)

                'Add it
                joinedList(joinCount) = conList
            End If
        Next

        ' Stacks are numbered 1 to joinCount in the order their seed columns appear in Items.
        outStacks = New sEDColumnStacks(joinCount)
        For i = 1 To joinCount
            ich = joinedList(i)
            'use bound check due to rare crash
            ljl = ParseListToArray(ich)
            iul = UBound(ljl)
            ' A list that parses to no entries leaves this stack slot at its default, with no
            ' IDName and no columns.
            If iul > 0 Then

                With outStacks
                    Index = i
                    .Items(Index).IDName = FormatSeqNumber("", i, joinCount)
                    .Items(Index).Caption = FormatSeqNumber("CS-", i, joinCount)
                    ' Sizing Columns.Items to iul makes its Count equal the number of joined
                    ' columns, with slot 0 left empty.
                    ReDim .Items(Index).Columns.Items(iul)
                    For j = 1 To iul
                        ' Index is reused here for the column index, which is why the stack is
                        ' addressed by i from this point on.
                        Index = ljl(j)
                        .Items(i).Columns.Item(j) = Me.Items(Index)
                    Next j
                    ' Because the list runs bottom to top, the stack centreline goes from the
                    ' start of the lowest column to the end of the highest. Joined indices 7,
                    ' 2, 9 give Pt1 from column 7 and Pt2 from column 9.
                    .Items(i).CLine.Pt1 = Me.Items(ljl(1)).CLine.Pt1
                    .Items(i).CLine.Pt2 = Me.Items(ljl(iul)).CLine.Pt2
                End With
            End If
        Next

        Return outStacks

    End Function

    ''' <summary>
    ''' Searches for columns/pedestals Above to create a continuous Detailer path
    ''' </summary>
    ''' <param name="oldConList">The growing list of continuous column ids</param>
    ''' <param name="curIndex">The index of the current base column</param>
    ''' <param name="isJoined">The Array which marks joined columns</param>
    ''' <remarks></remarks>
    Private Sub FindContColumnAbove(ByRef oldConList As String, _
                                    ByRef curIndex As Integer, _
                                     ByRef isJoined() As Boolean)
        Dim nCol As Integer = UBound(isJoined)
        Dim i As Integer
        Dim ptStart, ptTo, ptStart2 As sPoint3D
        ptStart = Me.Items(curIndex).CLine.Pt1
        ptTo = Me.Items(curIndex).CLine.Pt2

        For i = 1 To nCol
            If Not isJoined(i) Then
                ptStart2 = Me.Items(i).CLine.Pt1
                ' A column continues this one only if its start lies on this column's end.
                ' Stacks therefore form only from members that run the same way, Pt1 to Pt2,
                ' upward as IsValid expects.
                If ptTo.CheckOnPoint(ptStart2) Then
                    'The start of the line (i) is coincident with the end of 
                    'the current member. it may be in continuance with i
                    Dim ptnext As sPoint3D
                    ptnext = Me.Items(i).CLine.Pt2
                    If CheckThreePointsColinear2D(ptStart, ptTo, ptnext) Then
                        'and we also have a match in the X-Section Rotation angle
                        If IsEqual(Me.Items(curIndex).XSAngle, Me.Items(i).XSAngle) Then
                            'and the X-Section Specification and Material properties are identical
                            With Me
                                ' Sections must agree in SectionType, Depth2 and BotB, and the
                                ' materials must match. This is what lets GeneratePlanPolygons
                                ' and GetMatProps read the first column for the whole stack.
                                If .Items(curIndex).XSection.SectionType = .Items(i).XSection.SectionType _
                                AndAlso .Items(curIndex).XSection.Depth2 = .Items(i).XSection.Depth2 _
                                AndAlso .Items(curIndex).XSection.BotB = .Items(i).XSection.BotB _
                                AndAlso CompareObjectsMatch(Me.Items(curIndex).MatProps, _
                                                            Me.Items(i).MatProps, _
                                                            False) Then
                                    'we have a match
                                    oldConList = oldConList & " " & Str(i)
                                    isJoined(i) = True
                                    ' curIndex is only read, so passing the loop variable i by
                                    ' reference does not disturb this loop. Recursion depth
                                    ' equals the number of columns chained above the seed.
                                    Call FindContColumnAbove(oldConList, i, isJoined)
                                    ' Only the first matching column is chained. Once the
                                    ' recursive call has extended the stack upward, this level
                                    ' stops. A member with two candidates above keeps one and
                                    ' leaves the other to start a stack of its own.
                                    Exit For
                                End If
                            End With
                        End If
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Searches for columns/pedestals below to create a continuous Detailer path
    ''' </summary>
    ''' <param name="oldConList">The growing list of continuous column ids</param>
    ''' <param name="curIndex">The index of the current base column</param>
    ''' <param name="isJoined">The Array which marks joined columns</param>
    ''' <remarks></remarks>
    Private Sub FindContColumnsBelow(ByRef oldConList As String, _
                                     ByRef curIndex As Integer, _
                                     ByRef isJoined() As Boolean)
        Dim nCol As Integer = UBound(isJoined)
        Dim i As Integer
        Dim ptStart, ptTo, ptEnd2 As sPoint3D
        ptStart = Me.Items(curIndex).CLine.Pt1
        ptTo = Me.Items(curIndex).CLine.Pt2

        'Search for a get stack below
        For i = 1 To nCol
            If Not isJoined(i) Then
                ptEnd2 = Me.Items(i).CLine.Pt2
                ' This mirrors the search above. A candidate continues this column downward
                ' when its end lies on this column's start and its start is collinear with
                ' this column.
                If ptStart.CheckOnPoint(ptEnd2) Then
                    'The start of the line is coincident with the end of 
                    'the current member. it may be in continuance with i
                    Dim ptPrev As sPoint3D
                    ptPrev = Me.Items(i).CLine.Pt1
                    If CheckThreePointsColinear2D(ptPrev, ptStart, ptTo) Then
                        'and we also have a match in the X-Section Rotation angle
                        If IsEqual(Me.Items(curIndex).XSAngle, Me.Items(i).XSAngle) Then
                            'and the X-Section Specification and Material properties are identical
                            With Me
                                If .Items(curIndex).XSection.SectionType = .Items(i).XSection.SectionType _
                                AndAlso .Items(curIndex).XSection.Depth2 = .Items(i).XSection.Depth2 _
                                AndAlso .Items(curIndex).XSection.BotB = .Items(i).XSection.BotB _
                                AndAlso CompareObjectsMatch(Me.Items(curIndex).MatProps, _
                                                            Me.Items(i).MatProps, _
                                                            False) Then
                                    'we have a match
                                    oldConList = Str(i) & " " & oldConList
                                    ' The column was prepended on the line above so the list
                                    ' stays ordered bottom to top. GenerateColumnStacks takes
                                    ' the stack's Pt1 from the first entry.
                                    isJoined(i) = True
                                    Call FindContColumnsBelow(oldConList, i, isJoined)
                                    Exit For
                                End If
                            End With
                        End If
                    End If
                End If
            End If
        Next i

    End Sub 'FindContColumnsBelow
    ''' <summary>
    ''' Fills the structure from an XML File
    ''' </summary>
    ''' <param name="inFile">An XML file</param>
    ''' <param name="inEndTag">The End Tag which signifies the end of the collection</param>
    ''' <returns></returns>
    ''' <remarks>The structure should be empty</remarks>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Items starts with slots 0 to 10 and grows to ten past the current count when full.
        ' Only the end tag trims it, so the collection must be closed by inEndTag for Count()
        ' to equal the number of columns read.
        Dim Count As Integer = 10
        ReDim Me.Items(Count)
        Count = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            ' Option Compare Text makes these tag comparisons, and every other string = in
            ' this file, ignore case.
            Select Case inFile.TagText
                Case "EDColumnRC"
                    Count = Count + 1
                    If Count > Me.Items.GetUpperBound(0) Then
                        ReDim Preserve Me.Items(Count + 10)
                    End If
                    ' Calling ReadFromXML on the array element fills the stored item in place.
                    ' Each element reads up to its own closing tag before this loop resumes.
                    Me.Items(Count).ReadFromXML(inFile, inFile.TagTextEnd)

                Case inEndTag
                    ReDim Preserve Me.Items(Count)
                    Return True
            End Select
        Loop
    End Function

End Structure 'sEDColumnsRC

''' <summary>
''' A Structure used to collect all continuous column stacks together
''' </summary>
''' <remarks></remarks>
Public Structure sEDColumnStack
    Implements IComparable
    ''' <summary>
    ''' ID to identify a stack e.g. CS-1
    ''' </summary>
    ''' <remarks></remarks>
    Public IDName As String
    ''' <summary>
    ''' Master ID Tag for detailing
    ''' </summary>
    ''' <remarks></remarks>
    Public Caption As String
    ''' <summary>
    ''' The Detailing Group identification. Used to group columns under a heading (e.g. base1, base 2, main, helix)
    ''' </summary>
    ''' <remarks></remarks>
    Public GroupID As String
    ''' <summary>
    ''' List of sEDColumnRC Columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Columns As sEDColumnsRC
    ''' <summary>
    ''' The centreline of the length of the column stack (a stacklined for all columns in the list)
    ''' </summary>
    ''' <remarks></remarks>
    Public CLine As sLine3D
    ''' <summary>
    ''' True if this column stack is the master stack which represents all other similar stacks 
    ''' in the list
    ''' </summary>
    ''' <remarks></remarks>
    Public IsMaster As Boolean
    ''' <summary>
    ''' The IDName of the master stack which represents this one or the "" if this is the master stack
    ''' </summary>
    ''' <remarks></remarks>
    Public MasterID As String
    ''' <summary>
    ''' Contains a coma-delimited list of all
    ''' </summary>
    ''' <remarks></remarks>
    Public SimilarList As String
    ''' <summary>
    ''' A list of all the similar column centerlines XY
    ''' </summary>
    ''' <remarks></remarks>
    Public SimilarCLines As sLines3D

    ''' <summary>
    ''' Returns the sum of the column heights
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Height() As Double
        Dim i, iCount As Integer
        iCount = Columns.Count()
        Height = 0
        ' An empty stack gives 0.
        For i = 1 To iCount
            Height = Height + Columns.Item(i).Height()
        Next i
    End Function

    ''' <summary>
    ''' Checks if the data is filled in
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>True if the CLine.Length > 0, the CLine is vertical and points upward</remarks>
    Function IsValid() As Boolean
        'is vertical?
        If CLine.Length > 0 And IsEqual(CLine.Pt1.X, CLine.Pt2.X) And IsEqual(CLine.Pt1.Y, CLine.Pt2.Y) And CLine.Pt2.Z > CLine.Pt1.Z Then
            ' Any other line, whether zero-length, sloped or pointing downward, falls through
            ' and returns False.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the Top Story's ID even if the stack stats lower down
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function TopStoryID() As Integer
        Dim count As Integer = Me.Columns.Count
        ' The top story is the smallest StoryID, so IDs grow downward. An empty stack returns
        ' 100000.
        Dim min As Integer = 100000
        For i = 1 To count
            min = Math.Min(min, Columns.Item(i).StoryID)
        Next

        Return min
    End Function

    ''' <summary>
    ''' Return the lowest story ID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LowestStoryID() As Integer
        Dim count As Integer = Me.Columns.Count
        ' The lowest story is the largest StoryID. An empty stack returns 0.
        Dim max As Integer = 0
        For i = 1 To count
            max = Math.Max(max, Columns.Item(i).StoryID)
        Next

        Return max
    End Function


    ''' <summary>
    ''' Gets the rotation angle of WF columns. AC Column for detailing on stacks is understood to be in the direction of the web
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetBaseAngle() As Double
        Dim i, iCount, Story As Integer
        Dim tmpCol As sEDColumnRC
        iCount = Me.Columns.Count()
        ' The angle comes from the first column found on the lowest story. Story is taken from
        ' these same columns, so a non-empty stack always finds one.
        Story = LowestStoryID()
        If iCount > 0 Then
            'Return the angle of the base column
            For i = 1 To iCount
                tmpCol = Me.Columns.Item(i)
                If tmpCol.StoryID = Story Then
                    Return Me.Columns.Item(i).XSAngle
                End If
            Next
        Else
            Return 0.0
        End If

    End Function

    ''' <summary>
    ''' Gets the MatRCProps of the column. Assume that all members in the list have the same column material properties
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetMatProps() As sMatPropRC
        Dim iCount As Integer
        iCount = Me.Columns.Count()
        ' GenerateColumnStacks only joins columns whose MatProps match, so the first column
        ' stands for the stack. An empty stack returns the default sMatPropRC.
        If iCount > 0 Then
            Return Me.Columns.Item(1).MatProps
        End If
    End Function

    ''' <summary>
    ''' Gets the similar detailer objects and returns a single array of ids representing a similar list
    ''' </summary>
    ''' <param name="inZeroBased">True to begin the list of similar objects at element zero. If false, these are returned as a 1-based array</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean) As String()
        Dim tSimilarList As String = SimilarList
        Dim i, iLast As Integer
        Dim iOffset As Integer
        ' An empty SimilarList gives Nothing rather than an empty array.
        If Not tSimilarList = "" Then

            Dim similars() As String = tSimilarList.Split(",".ToCharArray)
            If Not similars Is Nothing Then
                iLast = similars.GetUpperBound(0)
                If inZeroBased Then
                    iOffset = 0
                Else
                    iOffset = -1
                End If

                Dim NList(iLast - iOffset) As String
                Dim iNew As Integer = -1 - iOffset 'to add zero if servies
                For i = 0 To iLast
                    ' Empty entries and this stack's own IDName are dropped, compared without
                    ' case, so the result lists only the other stacks.
                    If Not similars(i) = "" AndAlso Not similars(i) = IDName Then
                        iNew = iNew + 1
                        NList(iNew) = (similars(i))
                    End If
                Next
                ReDim Preserve NList(iNew)
                Return NList

            Else
                'Error
                Return Nothing
            End If
        Else
            'Error
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the outline of the column section based on the first column in the stack
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GeneratePlanPolygons() As sPolygons2D
        Dim tCol As sEDColumnRC
        Dim tPgs As sPolygons2D
        ' Only the first column's section is used. GenerateColumnStacks joins columns only
        ' when SectionType, Depth2 and BotB agree, so that column stands for the whole stack.
        tCol = Columns.Item(1)
        tPgs = tCol.XSection.GetPolygons(True)
        Return tPgs
    End Function

    ''' <summary>
    ''' Returns 1 if the objects do not match, a multiple of 2 if they do
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' The result is an ObjectCompareResults level, not a sort order. It stays None when
        ' the centreline lengths or base angles differ, or when obj is not a sEDColumnStack,
        ' since the cast exception is swallowed.
        Dim _return As Integer = ObjectCompareResults.None
        Try
            Dim toObject As sEDColumnStack
            toObject = CType(obj, sEDColumnStack)
            If IsEqual(CLine.Length, toObject.CLine.Length) And _
               IsEqual(GetBaseAngle, toObject.GetBaseAngle) Then
                Dim bNoMatch As Boolean = (Me.Columns.Count <> toObject.Columns.Count)
                If Me.Columns.Count = toObject.Columns.Count Then
                    For i = 1 To Me.Columns.Count
                        ' Columns are compared position by position, so two stacks match only
                        ' if their columns agree in the same bottom-to-top order.
                        If CompareObjectsMatch(Me.Columns.Item(i), toObject.Columns.Item(i), False) = False Then
                            bNoMatch = True
                            Exit For
                        End If
                    Next
                End If
                If bNoMatch Then
                    _return = ObjectCompareResults.NoMatch
                Else
                    _return = ObjectCompareResults.PartailMatch
                End If
            End If
        Catch ex As Exception

        End Try

        Return _return
    End Function
End Structure


''' <summary>
''' A list of all the continuous column stacks from the model
''' </summary>
''' <remarks></remarks>
Public Structure sEDColumnStacks
    ''' <summary>
    ''' List of sEDColumnStack column stacks
    ''' </summary>
    ''' <remarks></remarks>
    Public Items() As sEDColumnStack

    ''' <summary>
    ''' Allocates slots 0 to inCount, all at default values, so Count() returns inCount.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub 'new


    ''' <summary>
    ''' The number of stacks (array indexed from 1 to nn)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Gets/Sets the column stack item
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Item(ByVal Index As Integer) As sEDColumnStack
        Get
            If Index >= 0 And Index <= Me.Count() Then
                ' sEDColumnStack is a Structure, so this returns a copy. Change a stack
                ' through Items(i) for the change to stick.
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sEDColumnStack)
            If Index >= 0 And Index <= Me.Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Adds an item to the list of stacks
    ''' </summary>
    ''' <param name="inObj"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObj As sEDColumnStack)
        Dim i As Integer = Me.Count() + 1
        ReDim Preserve Me.Items(i)
        Me.Items(i) = inObj
    End Sub

    ''' <summary>
    ''' Adds additional items to the list of stacks
    ''' </summary>
    ''' <param name="inObjs"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObjs As sEDColumnStacks)
        Dim i As Integer
        Dim iAdd As Integer = inObjs.Count()
        Dim iStart As Integer = Me.Count()
        ReDim Preserve Me.Items(iStart + iAdd)
        For i = 1 To iAdd
            Me.Items(iStart + i) = inObjs.Item(i)
        Next
    End Sub

    ''' <summary>
    ''' returns a group of column stacks which are reduced by groupings of similar stacks
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GroupSimilarStacks() As sEDColumnStacks
        Dim i, ii, iGroup, iStacks As Integer
        Dim similar() As Boolean

        iStacks = Me.Count()
        Dim outStacks As sEDColumnStacks = New sEDColumnStacks(iStacks)
        ReDim similar(iStacks)
        Dim newBaseName As String = CStr(PrefSets.GetDetPrefVal(DetPrefOptsMainColumn.MemberIDPrefix))
        iGroup = 0


        ' IDNames are renumbered before grouping so the SimilarList entries built below refer
        ' to these new names.
        For i = 1 To iStacks
            Me.Items(i).IDName = FormatSeqNumber("", i, iStacks)
        Next

        For i = 1 To iStacks

            If Not similar(i) Then
                'Start a new stack
                iGroup += 1
                ' This copies the structure, so the Caption, MasterID and SimilarList set on
                ' Me.Items(i) below reach the returned master through the copy made again
                ' after the search for similar stacks.
                outStacks(iGroup) = Me.Items(i)
                similar(i) = True
                outStacks.Items(iGroup).IsMaster = True
                Me.Items(i).IsMaster = True
                ' MasterID is the master's position in this list as text, not its IDName. It
                ' only identifies the master while the order of Items is kept.
                Me.Items(i).MasterID = CType(i, String)
                ' Caption is the preference prefix plus the group number with no padding. With
                ' a prefix of C, the third group is C3.
                Me.Items(i).Caption = newBaseName & CType(iGroup, String)
                Me.Items(i).SimilarList = Me.Items(i).IDName
                Me.Items(i).SimilarCLines.Add(Me.Items(i).CLine)
                ' Starting at 1 is harmless because the master and every earlier stack are
                ' already flagged in similar. Only later unclaimed stacks can join, each to
                ' the first master it matches, in list order.
                For ii = 1 To iStacks
                    If Not similar(ii) Then

                        If CompareObjectsMatch(Me.Items(i), Me.Items(ii), False) Then

                            outStacks.Items(iGroup).SimilarList += "," & Me.Items(ii).IDName
                            Me.Items(i).SimilarList += "," & Me.Items(ii).IDName
                            Me.Items(i).SimilarCLines.Add(Me.Items(ii).CLine)
                            Me.Items(ii).MasterID = Me.Items(i).MasterID
                            Me.Items(ii).Caption = Me.Items(i).Caption
                            similar(ii) = True

                        End If
                    End If
                Next ii
                outStacks.Items(iGroup) = Me.Items(i)
            End If
        Next
        ' Trims the result to one entry per group. The non-master stacks stay only in this
        ' list, where MasterID and Caption point them to their master.
        ReDim Preserve outStacks.Items(iGroup)
        Return outStacks
    End Function

    ''' <summary>
    ''' Uses the prefs to submit the caption for each master stack and all its derived stacks
    ''' </summary>
    ''' <remarks></remarks>
    Sub AssignIDNameFromPrefs()
        Dim newBaseName As String = CStr(PrefSets.GetDetPrefVal(DetPrefOptsMainColumn.MemberIDPrefix))
        Dim cc As Integer = Me.Count()
        Dim iGroup As Integer = 0
        ' Masters are numbered in list order, and every stack sharing a master's MasterID, the
        ' master included, takes the same caption. Followers are only reached when this is the
        ' list GroupSimilarStacks ran on, not the trimmed list it returned.
        For i = 1 To cc
            If Me.Items(i).IsMaster Then
                iGroup += 1

                Me.Items(i).Caption = newBaseName & CType(iGroup, String)

                For ii = 1 To cc
                    If Me.Items(ii).MasterID = Me.Items(i).MasterID Then
                        Me.Items(ii).Caption = newBaseName & CType(iGroup, String)
                    End If
                Next

            End If
        Next
    End Sub

End Structure 'sEDColumnStacks
