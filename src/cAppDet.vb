' Holds the shared state of the detailing side of the application and the helpers that turn rebar
' data into bar-call text. Per-type object ID counters are seeded from saved values or raised from
' a file, then advanced by GenerateDetItemID. The current drawing, zoom window and preferences are
' written to and read back from an AppDetailing XML node. The GenerateRebarCall overloads read the
' bar-call rule that GetRebarCallOpts picks from CurrentDetObj, and the separator texts in
' PrefMain, so both must be set before any call. SetDetStandardDefaults resets units, separators,
' drawing setup and rebar set for a detailing standard. With Option Compare Text, string
' comparisons here, including Like and Select Case on strings, ignore letter case.
Option Compare Text
Option Explicit On
Imports SelteVo.CDETAILER_CHS
Imports CSDETControls.CSDETCONTROLS_CHS

Partial Public Class cAppDet
    Inherits cApp

    Public Shared DetilerMain As cDetailerMain
    Public Shared Detailer As cDetailer
    Public Shared DetModel As New cDetailedModel
    ''' <summary>
    ''' Counters of issued object IDs, indexed by the numeric value of DetItemTypes. Only the
    ''' instance constructor sizes this array, so a cAppDet must be constructed before the shared ID
    ''' methods are used.
    ''' </summary>
    Private Shared myObjIdCounts() As Integer
    Public Shared Drawings As New cDrawings
    Public Shared DetActivation As sDetAppActivation
    Public Shared DetClosing As sDetAppClosing
    Public Shared SafeModelFileName As String
    Public Shared PrefMain As sDetailingPrefMain
    Public Shared PrefSets As cDetailingPrefSets
    Public Shared DrgSizes As sDODrawingSizesList
    Public Shared DrgScales As sDODrawingScalesList
    ''' <summary>
    ''' Checked by GetLayerSysmbol; while False, no layer symbol such as " (T1)" is added to a bar
    ''' call, even when the rule's ShowTBMark asks for it.
    ''' </summary>
    Public Shared AllowLayerIDInBarCall As Boolean = False
    ''' <summary>
    ''' When True, every GenerateRebarCall overload ignores the bar-call rule and shows only bar
    ''' counts with designations, such as "2-#5".
    ''' </summary>
    Public Shared IsEditingRebars As Boolean = False
    Public Shared DetRunOptions As sDetailRunOptions
    ''' <summary>
    ''' Saved and restored, together with CurrZoomWindow, by WriteStateToXML and ReadStateFromXML.
    ''' </summary>
    Public Shared CurrDrawingID As Integer
    Public Shared CurrZoomWindow As sBounds2D
    ''' <summary>
    ''' Its material and member type choose which member's bar-call rule GetRebarCallOpts returns.
    ''' </summary>
    Public Shared CurrentDetObj As cDetailedObject
    Public Shared CurrentXMLForm As frmRCDGeneralXMLBasedForm
    Public Shared HasAutoCAD As Boolean = False
    Public Shared HasAutoCADChecked As Boolean = False

    Public Sub New()
        ' Six counters, indices 0 to 5. ReDim without Preserve zeroes them, so each new instance
        ' resets the shared counts.
        ReDim myObjIdCounts(5)
    End Sub

    Public Shared Sub AssignStartObjIDCounts(ByVal inVars() As Double)

        Dim nVars As Integer
        ' inVars is read from index 1 on, so inVars(0) is never used. With inVars = {x, 12, 4},
        ' counters 0 and 1 become 12 and 4, and CInt rounds any fraction.
        nVars = inVars.GetUpperBound(0)

        ' Growing clears every counter. The loop then refills indices 0 to nVars-1 and leaves the
        ' new last slot at zero. Without growth, counters at nVars and above keep their values.
        If nVars > myObjIdCounts.GetUpperBound(0) Then
            ReDim myObjIdCounts(nVars)
        End If
        Dim i As Integer
        For i = 1 To nVars
            myObjIdCounts(i - 1) = CInt(inVars(i))
        Next i

    End Sub

    Public Shared Function GetObjectIdCounts() As Integer()
        ' Returns the live array, not a copy, so a caller that changes an element changes the
        ' counter.
        Return myObjIdCounts
    End Function
    ''' <summary>
    ''' Raises each counter to at least the highest ID of its type the file holds ("ID 04-000030"
    ''' raises the base view count to 30), so that no new ID repeats one read from it.
    ''' </summary>
    Public Shared Sub RaiseObjectIdCounts(ByVal inFileName As String)
        ' Only each line's value text is tested, so an ID is found on any line of the file,
        ' whatever its tag.
        Dim tFile As New cXMLFile(inFileName, OpenMode.Input)
        Dim tID As String
        Do Until tFile.EOF
            tFile.ReadNextLine()
            tID = tFile.ValString
            ' Mid(tID, 4, 2) takes the two type digits after "ID " and Mid(tID, 7) the six digits
            ' after the dash. The Like pattern has already ensured both are digits.
            If tID Like "ID ##-######" Then myObjIdCounts(CInt(Mid(tID, 4, 2))) = Math.Max(myObjIdCounts(CInt(Mid(tID, 4, 2))), CInt(Mid(tID, 7)))
        Loop
        tFile.CloseFile()
    End Sub


    ''' <summary>
    ''' Flattens the counters into index/value pairs, with the index at each even position and its
    ''' count at the next one. Counters {3, 0, 7, 0, 0, 0} give 12 strings: "0","3","1","0","2","7"
    ''' and so on.
    ''' </summary>
    Public Shared Function GetObjectIdCountsAttrList() As String()

        Dim nvals As Integer
        nvals = myObjIdCounts.GetUpperBound(0)
        Dim attrVals(nvals * 2 + 1) As String
        Dim n As Integer
        n = -1
        Dim i As Integer
        For i = 0 To nvals
            n = n + 2
            attrVals(n - 1) = i.ToString
            attrVals(n) = myObjIdCounts(i).ToString
        Next i
        Return attrVals

    End Function

    Public Shared Function GenerateDetItemID(ByVal inItemType As DetItemTypes) As String
        ' The counter is advanced before formatting, so the first ID after a zero count ends in
        ' 000001.
        myObjIdCounts(inItemType) = myObjIdCounts(inItemType) + 1
        ' The type is padded to two digits after a space and the count to six digits. Type 4 with
        ' count 30 gives "ID 04-000031", the form RaiseObjectIdCounts parses. A count above 999999
        ' gives seven digits, which that pattern no longer matches.
        GenerateDetItemID = "ID" & Format$(CInt(inItemType), " 0#") & "-" & _
                                   Format$(myObjIdCounts(inItemType), "00000#")
    End Function

    Public Shared Function GetDetailingStandardList(Optional ByVal inZeroBased As Boolean = True) As String()

        ' With inZeroBased False, an empty first entry shifts the names so that the first standard
        ' sits at index 1.
        If inZeroBased Then
            Return New String() {"ACI_315_05", "BS_8666_05", "Indian"}
        Else
            Return New String() {"", "ACI_315_05", "BS_8666_05", "Indian"}
        End If

    End Function

    ''' <summary>
    ''' Maps a stored entity code to a new, empty graphic entity of the matching class, with several
    ''' codes sharing a class (Line2D and Line; PLine, Polyline and Polyline2D). The match ignores
    ''' case. inCategory plays no part in the choice, and an unlisted code returns Nothing.
    ''' </summary>
    Public Overrides Function GetNewObjectInstance(ByVal inCategory As String, ByVal inCode As String) As cBaseObject

        Select Case inCode

            Case Is = "Line2D", "Line"
                Return New cGrEntLine

            Case Is = "PLine", "Polyline", "Polyline2D"
                Return New cGrEntPolyLine

            Case Is = "Polygon2D"
                Return New cGrEntPolygon

            Case Is = "Rectangle"
                Return New cGrEntRectangle

            Case Is = "Trapezoid"
                Return New cGrEntTrapezoid

            Case Is = "CircleInRect"
                Return New cGrEntCircleInRect

            Case Is = "CircleByLine"
                Return New cGrEntCircleByLine

            Case Is = "EllipseInRect"
                Return New cGrEntEllipseInRect

            Case Is = "EllipseCutY"
                Return New cGrEntEllipseCutY

            Case Is = "WedgeRounded"
                Return New cGrEntWedgeRounded

            Case Is = "GrEntImage"
                Return New cGrEntImage

            Case Is = "FourPointBezier"
                Return New cGrEntCurveBezier4

            Case Is = "GeneralCurve"
                Return New cGrEntCurveGeneral

            Case Is = "ClosedCurve"
                Return New cGrEntCurveClosed

            Case Is = "TextInRectangle"
                Return New cGrEntTextInRect

            Case Is = "DimensionLine"
                Return New cGrEntDimLine

            Case Is = "COTextPointer"
                Return New cGrEntCOTextPointer

            Case Is = "COTwoDotCall"
                Return New cGrEntCOTwoDotCall

            Case Is = "RebarShapeStraight"
                Return New cGrEntRSStraight

        End Select

    End Function

    ''' <summary>
    ''' Writes the state as one AppDetailing node: CurrDrawingID as a value line, the zoom window as
    ''' X1/Y1/X2/Y2 attributes, then the preference sets, view options and default drawing setup,
    ''' each one tab deeper. ReadStateFromXML dispatches on these same tag names, so renaming one
    ''' here needs the same change there.
    ''' </summary>
    Public Shared Function WriteStateToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        With inFile
            .WriteNodeStart("AppDetailing", inTabs)
            inFile.WriteValueLine("CurrDrawingID", CurrDrawingID.ToString, _
                                  inTabs + 1)
            inFile.WriteAttributeLine("CurrZoomWindow", inTabs + 1, _
                                      "X1", cApp.DblToStr(CurrZoomWindow.MinX), _
                                      "Y1", cApp.DblToStr(CurrZoomWindow.MinY), _
                                      "X2", cApp.DblToStr(CurrZoomWindow.MaxX), _
                                      "Y2", cApp.DblToStr(CurrZoomWindow.MaxY))
            PrefSets.WriteValuesToXML(inFile, inTabs + 1)
            cApp.ViewOptions.WriteToXML(inFile, inTabs + 1, True)
            PrefMain.Drg.Setup.WriteToXML(inFile, inTabs + 1, "DefDrawingSetup")
            .WriteNodeEnd("AppDetailing", inTabs)
        End With

    End Function

    ''' <summary>
    ''' Reads the named file from its start up to the closing AppDetailing tag. True follows from
    ''' the file opening alone; the result of ReadStateFromXML does not change it, so a file without
    ''' the node also gives True. Any exception gives False.
    ''' </summary>
    Public Shared Function InitializeStateFromXML(ByRef inFileName As String) As Boolean

        Try
            Dim myXML As New cXMLFile(inFileName, OpenMode.Input)
            If myXML.IsFileOpen Then
                cAppDet.ReadStateFromXML(myXML, "/AppDetailing")
                myXML.CloseFile()
                Return True
            Else
                myXML.CloseFile()
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads back what WriteStateToXML writes: the drawing ID, the zoom window, the preference
    ''' values, the view options and the default drawing setup. It reads up to inEndTag, so it may
    ''' start before or after the AppDetailing start tag.
    ''' </summary>
    Public Shared Function ReadStateFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        ' A tag with a subsection reader hands the file to that reader, which consumes lines up to
        ' the section's end tag, so this loop resumes after it. Tags with no case are skipped. The
        ' result is True at inEndTag and False if the file ends first; values read before either
        ' point stay set.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "CurrDrawingID"
                    CurrDrawingID = inFile.ValInteger
                Case "CurrZoomWindow"
                    ' Each corner is read by attribute name with 0 passed as the fallback, so
                    ' attribute order in the file does not matter.
                    Dim tAttrs() As String = inFile.AttributesPairString(",")
                    CurrZoomWindow.MinX = cXMLFile.FindDblAttrFromPairList(tAttrs, "X1", 0)
                    CurrZoomWindow.MinY = cXMLFile.FindDblAttrFromPairList(tAttrs, "Y1", 0)
                    CurrZoomWindow.MaxX = cXMLFile.FindDblAttrFromPairList(tAttrs, "X2", 0)
                    CurrZoomWindow.MaxY = cXMLFile.FindDblAttrFromPairList(tAttrs, "Y2", 0)
                ' Compared at run time with the preference sets' own tag, so PrefSets must exist
                ' before reading. An earlier case with the same text would win.
                Case PrefSets.XMLTag
                    PrefSets.ReadValuesFromXML(inFile, "/" & PrefSets.XMLTag)
                Case "ViewOptions"
                    ' ViewOptions is a property holding a structure, so the options are read into a
                    ' copy that is then stored back.
                    Dim tOpts As sViewOptions = cApp.ViewOptions
                    tOpts.ReadFromXML(inFile, "/ViewOptions")
                    cApp.ViewOptions = tOpts
                Case "DefDrawingSetup"
                    ' Read straight into PrefMain's drawing setup, the same setup WriteStateToXML
                    ' writes under DefDrawingSetup.
                    PrefMain.Drg.Setup.ReadFromXML(inFile, "/DefDrawingSetup")
                Case inEndTag
                    Return True
            End Select
        Loop
        Return False

    End Function

    ''' <summary>
    ''' Builds the language-specific prefix for menu files under ResurcePath. It ends with a dash so
    ''' that a file name can follow, e.g. Localized\English\TM-En- for English. A language other
    ''' than English, Chinese or Thai gives an empty string.
    ''' </summary>
    Public Shared Function GetPathPrefixMenuFile() As String
        Dim path As String = ""

        Select Case LocalLanguage
            Case LocalLanguages.English
                path = ResurcePath & "Localized\English\TM-En-"
            Case LocalLanguages.Chinese
                path = ResurcePath & "Localized\Chinese\TM-Ch-"
            Case LocalLanguages.Thai
                path = ResurcePath & "Localized\Thai\TM-Th-"
        End Select
        Return path
    End Function
    ''' <summary>
    ''' Same scheme as the menu prefix, with Form-En-, Form-Ch- or Form-Th- as the name start, and
    ''' an empty string for any other language.
    ''' </summary>
    Public Shared Function GetPathPrefixFormFile() As String
        Dim path As String = ""

        Select Case LocalLanguage
            Case LocalLanguages.English
                path = ResurcePath & "Localized\English\Form-En-"
            Case LocalLanguages.Chinese
                path = ResurcePath & "Localized\Chinese\Form-Ch-"
            Case LocalLanguages.Thai
                path = ResurcePath & "Localized\Thai\Form-Th-"
        End Select
        Return path
    End Function

    ''' <summary>
    ''' Same scheme for message files, with Msg- name starts, and an empty string for any other
    ''' language.
    ''' </summary>
    Public Shared Function GetPathPrefixMessageFile() As String
        Dim path As String = ""

        Select Case LocalLanguage
            Case LocalLanguages.English
                path = ResurcePath & "Localized\English\Msg-En-"
            Case LocalLanguages.Chinese
                path = ResurcePath & "Localized\Chinese\Msg-Ch-"
            Case LocalLanguages.Thai
                path = ResurcePath & "Localized\Thai\Msg-Th-"
        End Select
        Return path
    End Function
    ''' <summary>
    ''' Returns the language's Images folder itself rather than a prefix, with no trailing
    ''' separator, or an empty string for any other language.
    ''' </summary>
    Public Shared Function GetPathImageFiles() As String
        Dim path As String = ""

        Select Case LocalLanguage
            Case LocalLanguages.English
                path = ResurcePath & "Localized\English\Images"
            Case LocalLanguages.Chinese
                path = ResurcePath & "Localized\Chinese\Images"
            Case LocalLanguages.Thai
                path = ResurcePath & "Localized\Thai\Images"
        End Select
        Return path
    End Function
    ''' <summary>
    ''' Builds one bar call for a group of bars given as three parallel lists split by inSep: marks,
    ''' designations and placement code names such as BE1. Equal entries are merged with their
    ''' counts by ConvertGenListToUniqueList, and the parts are joined with "+". With ShowBarMark,
    ''' ShowNumber, ShowDesig and ShowPlacement on and both separators a dash, marks "A,A,B",
    ''' designations "#5,#5,#6" and places "BE1,BE1,TI2" give "2-A-#5BF+1-B-#6T". If any list is
    ''' empty, outCall is never assigned and Nothing is returned.
    ''' </summary>
    Public Shared Function GenerateRebarCall(ByVal inMarkList As String, ByVal inDesigList As String, _
                                             ByVal inPlaceList As String, ByVal inSep As String) As String

        Dim outCall As String
        ' The rule and separators are fetched once per call, from CurrentDetObj and PrefMain.
        Dim opts As sDOBarCallRule = GetRebarCallOpts()
        Dim barMarkNumbSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepNos)
        Dim barMarktextSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepMark)

        ' placeSep stays empty, so placement text follows the preceding text directly, as in
        ' "#5BF".
        Dim placeSep As String = ""
        Dim nMarks As Integer
        Dim nDesigs As Integer
        Dim nPlaces As Integer
        If inMarkList <> "" And inDesigList <> "" And inPlaceList <> "" Then
            Dim origMarks As String = inMarkList
            Dim origDeisgs As String = inDesigList
            Dim origPlaces As String = inPlaceList

            ' All three lists are split the same way, so entry k of each describes the same bar.
            Dim marks() As String = inMarkList.Split(inSep)
            Dim desigs() As String = inDesigList.Split(inSep)
            Dim places() As String = inPlaceList.Split(inSep)

            nMarks = marks.GetUpperBound(0)
            nDesigs = desigs.GetUpperBound(0)
            nPlaces = places.GetUpperBound(0)

            If (nMarks = nDesigs) And (nMarks = nDesigs) Then
                Dim uniqMarks() As String
                Dim uniqDesigs() As String
                Dim uniqPlaces() As String
                Dim markCount() As Integer
                Dim desigCount() As Integer
                Dim placeCount() As Integer
                Dim nUniqMarks As Integer
                Dim nUniqDesigs As Integer
                Dim nUniqPlaces As Integer

                ' The unique lists start at index 1, with index 0 unused, so their upper bound
                ' equals the number of distinct non-empty entries.
                uniqMarks = ConvertGenListToUniqueList(marks, markCount)
                uniqDesigs = ConvertGenListToUniqueList(desigs, desigCount)
                uniqPlaces = ConvertGenListToUniqueList(places, placeCount)
                nUniqMarks = uniqMarks.GetUpperBound(0)
                nUniqDesigs = uniqDesigs.GetUpperBound(0)
                nUniqPlaces = uniqPlaces.GetUpperBound(0)
                ' nUniqMarks is 0 when every mark is empty, and then no call is built.
                If nUniqMarks > 0 Then
                    ' Editing mode ignores the rule and lists each distinct designation with its
                    ' count, joined by "+" and dashes, e.g. "2-#5+1-#6".
                    If IsEditingRebars Then
                        If nUniqDesigs = 1 Then
                            outCall = desigCount(1) & "-" & uniqDesigs(1)
                        ElseIf nUniqDesigs > 0 Then
                            outCall = desigCount(1) & "-" & uniqDesigs(1)
                            Dim i As Integer
                            For i = 2 To nUniqDesigs
                                If outCall <> "" Then
                                    outCall = outCall & "+" & desigCount(i) & "-" & uniqDesigs(i)
                                Else
                                    outCall = outCall & desigCount(i) & "-" & uniqDesigs(i)
                                End If

                            Next

                        End If

                    ElseIf opts.ShowBarMark Then 'Show BarMark
                        If opts.ShowNumber Then
                            ' One mark at one placement needs only the first unique entries.
                            If nUniqMarks = 1 And nUniqPlaces = 1 Then
                                outCall = markCount(1) & barMarkNumbSep & uniqMarks(1)
                                If opts.ShowDesig And BarDesigAllowed() Then
                                    outCall = outCall & barMarktextSep & uniqDesigs(1)
                                End If
                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If
                                End If
                            Else

                                outCall = markCount(1) & barMarkNumbSep & uniqMarks(1)
                                If opts.ShowDesig And BarDesigAllowed() Then
                                    outCall = outCall & barMarktextSep & uniqDesigs(1)
                                End If
                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If
                                End If

                                Dim i As Integer
                                ' Each further mark takes its designation and placement from its
                                ' first occurrence in the split lists. Starting j at 1 is enough:
                                ' uniqMarks(1) comes from the earliest non-empty mark, so any
                                ' later distinct mark first appears at index 1 or beyond.
                                ' Placement is added only inside this designation step, so with
                                ' ShowDesig off the later marks carry no placement.
                                For i = 2 To nUniqMarks
                                    outCall = outCall & "+" & markCount(i) & barMarkNumbSep & uniqMarks(i)
                                    If opts.ShowDesig And BarDesigAllowed() Then
                                        Dim j As Integer
                                        For j = 1 To nMarks
                                            If uniqMarks(i) = marks(j) Then
                                                outCall = outCall & barMarktextSep & desigs(j)
                                                If Not opts.ShowPlacement Then
                                                    Exit For
                                                End If
                                                If j <= nPlaces Then
                                                    outCall = outCall & placeSep & GetBarPlcementText(places(j))
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next


                            End If

                        Else
                            ' Without ShowNumber, marks appear without counts, and the designation
                            ' here depends on ShowDesig alone, not on BarDesigAllowed.
                            If nUniqMarks = 1 Then
                                outCall = uniqMarks(1)

                                If opts.ShowDesig Then
                                    outCall = outCall & barMarktextSep & uniqDesigs(1)
                                End If
                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If
                                End If
                            Else
                                outCall = uniqMarks(1)
                                If opts.ShowDesig Then
                                    outCall = outCall & barMarktextSep & uniqDesigs(1)
                                End If
                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If
                                End If

                                Dim i As Integer
                                For i = 2 To nUniqMarks
                                    outCall = outCall & "+" & uniqMarks(i)
                                    If opts.ShowDesig Then
                                        Dim j As Integer
                                        For j = 1 To nMarks
                                            If uniqMarks(i) = marks(j) Then
                                                outCall = outCall & barMarktextSep & desigs(j)
                                                If Not opts.ShowPlacement Then
                                                    Exit For
                                                End If
                                                If j <= nPlaces Then
                                                    outCall = outCall & placeSep & GetBarPlcementText(places(j))
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                        End If
                    ElseIf opts.ShowDesig Then 'Show Desig
                        ' Designation mode merges by designation: "#5,#5,#6" gives "2-#5+1-#6"
                        ' with a dash count separator. Each later designation's placement comes
                        ' from its first position via GetPlaceForEntry.
                        If opts.ShowNumber Then
                            If nUniqDesigs = 1 Then
                                outCall = desigCount(1) & barMarkNumbSep & uniqDesigs(1)

                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If

                                End If
                            ElseIf nUniqDesigs > 0 Then
                                outCall = desigCount(1) & barMarkNumbSep & uniqDesigs(1)

                                If opts.ShowPlacement Then
                                    If nUniqPlaces > 0 Then
                                        outCall = outCall & placeSep & GetBarPlcementText(uniqPlaces(1))
                                    End If
                                End If

                                Dim i As Integer
                                For i = 2 To nUniqDesigs
                                    If outCall <> "" Then
                                        outCall = outCall & "+" & desigCount(i) & barMarkNumbSep & uniqDesigs(i)
                                        If opts.ShowPlacement Then
                                            If nUniqPlaces > 0 Then
                                                outCall = outCall & placeSep & GetBarPlcementText(GetPlaceForEntry(uniqDesigs(i), desigs, places))
                                            End If
                                        End If
                                    Else
                                        outCall = outCall & desigCount(i) & barMarkNumbSep & uniqDesigs(i)
                                        If opts.ShowPlacement Then
                                            If nUniqPlaces > 0 Then
                                                outCall = outCall & placeSep & GetBarPlcementText(GetPlaceForEntry(uniqDesigs(i), desigs, places))
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' Without ShowNumber, only the distinct designations are listed,
                            ' joined by "+", with no placements.
                            If nUniqDesigs = 1 Then
                                outCall = uniqDesigs(1)
                            Else
                                outCall = uniqDesigs(1)
                                Dim i As Integer
                                For i = 2 To nUniqDesigs
                                    outCall = outCall & "+" & uniqDesigs(i)
                                Next

                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return outCall
    End Function
    ''' <summary>
    ''' Call for a single bar, without a count or spacing. In editing mode it is just the
    ''' designation. Otherwise the mark and designation are joined by a literal "-" and placement
    ''' text follows directly, so mark A1, designation #5 and BE1 give "A1-#5BF".
    ''' </summary>
    Public Shared Function GenerateRebarCall(ByVal inMark As String, ByVal inDesig As String, _
                                             ByVal inPlaceType As RebarPlacementCodes) As String
        Dim outCall As String
        Dim opts As sDOBarCallRule = GetRebarCallOpts()

        Dim barMarktextSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepMark)

        Dim placeSep As String = ""
        If IsEditingRebars Then 'show only desig without barMark
            outCall = inDesig

        Else 'Show BarMark
            If opts.ShowBarMark Then 'Show BarMark
                outCall = inMark
                If opts.ShowDesig And BarDesigAllowed() Then
                    outCall = outCall & "-" & inDesig
                End If
                If opts.ShowPlacement Then
                    outCall = outCall & placeSep & GetBarPlcementText(inPlaceType)
                End If

            ElseIf opts.ShowDesig Then 'show Desig
                outCall = inDesig
                If opts.ShowPlacement Then
                    outCall = outCall & placeSep & GetBarPlcementText(inPlaceType)
                End If
            End If
        End If

        ' In Visual Basic a Nothing string compares equal to "", so this fallback also covers a
        ' rule that shows neither marks nor designations and leaves outCall unassigned.
        If outCall = "" Then
            outCall = inDesig
        End If

        Return outCall

    End Function

    ''' <summary>
    ''' Call for a run of bars with count and spacing. In editing mode it is count and designation,
    ''' e.g. "5-#5", or only the designation when the count is not positive. Suppose all flags are
    ''' on and the count, mark and spacing separators are "-", "-" and "@". Then 5 bars of mark A1,
    ''' designation #5, placement BE1 give "5-A1-#5BF@" followed by the spacing text that WorkUnits
    ''' formats for DataTypes.RebarSpacing, then any layer symbol.
    ''' </summary>
    Public Shared Function GenerateRebarCall(ByVal inMark As String, ByVal inDesig As String, _
                                                ByVal inNumber As Integer, ByVal inSpacing As Double, _
                                                ByVal inTB As SurfaceLocations, _
                                                ByVal inLayerID As RebarStripLayerTypes, _
                                                ByVal inPlaceType As RebarPlacementCodes) As String
        Dim outCall As String
        Dim opts As sDOBarCallRule = GetRebarCallOpts()

        Dim barMarkNumbSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepNos)
        Dim barMarktextSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepMark)
        Dim barMarkSpacingSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepSps)
        Dim placeSep As String = ""
        If IsEditingRebars Then 'show only desig without barMark
            Select Case inNumber
                Case Is > 0
                    outCall = inNumber.ToString & "-"
                    outCall = outCall & inDesig
                Case Else
                    outCall = inDesig
            End Select
        Else
            'Show BarMark
            If opts.ShowBarMark Then 'Show BarMark
                ' A count of zero or less assigns nothing here. The fallback below then gives
                ' designation and spacing.
                If inNumber > 0 Then
                    If opts.ShowNumber Then
                        outCall = inNumber.ToString & barMarkNumbSep
                    End If
                    outCall = outCall & inMark
                    If opts.ShowDesig And BarDesigAllowed() Then
                        outCall = outCall & barMarktextSep & inDesig
                    End If
                    If opts.ShowPlacement Then
                        outCall = outCall & placeSep & GetBarPlcementText(inPlaceType)
                    End If

                    If opts.ShowSpacing Then
                        If inNumber > 0 Then
                            Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inSpacing, DataTypes.RebarSpacing)
                            outCall = outCall & barMarkSpacingSep & spacing
                        End If
                    End If
                Else
                    'Condition not OK
                End If

            ElseIf opts.ShowDesig Then 'show Desig
                If inNumber > 0 Then
                    If opts.ShowNumber Then
                        outCall = inNumber.ToString & barMarkNumbSep
                    End If
                    outCall = outCall & inDesig
                    If opts.ShowPlacement Then
                        outCall = outCall & placeSep & GetBarPlcementText(inPlaceType)
                    End If

                    ' The spacing is appended only for a positive count, which the enclosing test
                    ' already requires.
                    If opts.ShowSpacing Then
                        If opts.ShowSpacing Then
                            If inNumber > 0 Then
                                Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inSpacing, DataTypes.RebarSpacing)
                                outCall = outCall & barMarkSpacingSep & spacing
                            End If

                        End If
                    End If
                End If
            End If
            ' Appended after either branch. GetLayerSysmbol returns an empty string unless
            ' AllowLayerIDInBarCall is set.
            If opts.ShowTBMark Then
                outCall = outCall & GetLayerSysmbol(inTB, inLayerID)
            End If
            ' Fallback when nothing above produced text, e.g. a zero count under either rule:
            ' designation, spacing separator, then spacing.
            If outCall = "" Then
                Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inSpacing, DataTypes.RebarSpacing)
                outCall = inDesig & barMarkSpacingSep & spacing

            End If
        End If

        Return outCall

    End Function

    ''' <summary>
    ''' Call for two bar groups that share one spacing and layer. In editing mode the counts are
    ''' summed and only inDesig1 is shown, so 3 and 2 bars of #5 give "5-#5". Otherwise equal marks
    ''' with a positive total merge into one call with the summed count, and differing placements
    ''' are both shown, joined by the mark separator: BE1 and TI2 give "BF-T" with a dash. Different
    ''' marks are written group by group.
    ''' </summary>
    Public Shared Function GenerateRebarCall(ByVal inMark1 As String, ByVal inDesig1 As String, _
                                                ByVal inNumber1 As Integer, _
                                                ByVal inMark2 As String, ByVal inDesig2 As String, _
                                                ByVal inNumber2 As Integer, ByVal inSpacing As Double, _
                                                ByVal inTB As SurfaceLocations, _
                                                ByVal inLayerID As RebarStripLayerTypes, _
                                                ByVal inPlaceType1 As RebarPlacementCodes, _
                                                ByVal inPlaceType2 As RebarPlacementCodes) As String
        Dim outCall As String
        Dim opts As sDOBarCallRule = GetRebarCallOpts()

        Dim barMarkNumbSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepNos)
        Dim barMarktextSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepMark)
        Dim barMarkSpacingSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepSps)
        Dim placeSep As String = ""
        If IsEditingRebars Then 'show only desig without barMark
            Select Case inNumber1 + inNumber2
                Case Is > 0
                    outCall = (inNumber1 + inNumber2).ToString & "-"
                    outCall = outCall & inDesig1
                Case Else
                    outCall = inDesig1
            End Select
        Else
            ' Mark equality ignores case under Option Compare Text, so "a1" and "A1" merge into
            ' one call.
            If inMark1 = inMark2 And inNumber1 + inNumber2 > 0 Then
                Dim tnumber As Integer = inNumber1 + inNumber2
                Dim tSpacing As Double = inSpacing

                If opts.ShowBarMark Then 'Show BarMark
                    If tNumber > 0 Then
                        If opts.ShowNumber Then
                            outCall = tNumber.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inMark1
                        If opts.ShowDesig And BarDesigAllowed() Then
                            outCall = outCall & barMarktextSep & inDesig1
                        End If
                        If opts.ShowPlacement Then
                            If inPlaceType1 = inPlaceType2 Then
                                outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1)
                            Else
                                outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1) & _
                                        barMarktextSep & GetBarPlcementText(inPlaceType2)
                            End If
                        End If

                        If opts.ShowSpacing Then
                            If tNumber > 0 Then
                                Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(tSpacing, DataTypes.RebarSpacing)
                                outCall = outCall & barMarkSpacingSep & spacing
                            End If
                        End If
                    Else
                        'Condition not OK
                    End If

                ElseIf opts.ShowDesig Then 'show Desig
                    If tnumber > 0 Then
                        If opts.ShowNumber Then
                            outCall = tNumber.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inDesig1

                        If opts.ShowPlacement Then
                            If inPlaceType1 = inPlaceType2 Then
                                outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1)
                            Else
                                outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1) & _
                                        barMarktextSep & GetBarPlcementText(inPlaceType2)
                            End If
                        End If

                        If opts.ShowSpacing Then
                            If opts.ShowSpacing Then
                                If tNumber > 0 Then
                                    Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(tSpacing, DataTypes.RebarSpacing)
                                    outCall = outCall & barMarkSpacingSep & spacing
                                End If

                            End If
                        End If
                    End If
                End If
                If opts.ShowTBMark Then
                    outCall = outCall & GetLayerSysmbol(inTB, inLayerID)
                End If
            Else
                If opts.ShowBarMark Then 'Show BarMark
                    If inNumber1 > 0 Then
                        If opts.ShowNumber Then
                            outCall = inNumber1.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inMark1
                        If opts.ShowDesig And BarDesigAllowed() Then
                            outCall = outCall & barMarktextSep & inDesig1
                        End If
                        If opts.ShowPlacement Then
                            outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1)
                        End If
                    Else
                        'Condition not OK
                    End If

                ElseIf opts.ShowDesig Then 'show Desig
                    If inNumber1 > 0 Then
                        If opts.ShowNumber Then
                            outCall = inNumber1.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inDesig1
                    End If
                    If opts.ShowPlacement Then
                        outCall = outCall & placeSep & GetBarPlcementText(inPlaceType1)
                    End If
                End If

                ' The second group is written after a "+" only when its count is positive, so a
                ' zero second count leaves the first group alone.
                If opts.ShowBarMark Then 'Show BarMark
                    If inNumber2 > 0 Then
                        outCall = outCall & "+"
                        If opts.ShowNumber Then
                            outCall = outCall & inNumber2.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inMark2
                        If opts.ShowDesig And BarDesigAllowed() Then
                            outCall = outCall & barMarktextSep & inDesig2
                        End If
                        If opts.ShowPlacement Then
                            outCall = outCall & placeSep & GetBarPlcementText(inPlaceType2)
                        End If
                    End If

                ElseIf opts.ShowDesig Then 'show Desig
                    If inNumber2 > 0 Then
                        outCall = outCall & "+"
                        If opts.ShowNumber Then
                            outCall = outCall & inNumber2.ToString & barMarkNumbSep
                        End If
                        outCall = outCall & inDesig2
                        If opts.ShowPlacement Then
                            outCall = outCall & placeSep & GetBarPlcementText(inPlaceType2)
                        End If
                    End If
                End If
                ' For separate groups the spacing is written once, after both groups, and only
                ' when the first group has bars.
                If opts.ShowSpacing Then
                    If inNumber1 > 0 Then
                        Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inSpacing, DataTypes.RebarSpacing)
                        outCall = outCall & barMarkSpacingSep & spacing
                    End If

                End If
                If opts.ShowTBMark Then
                    outCall = outCall & GetLayerSysmbol(inTB, inLayerID)
                End If
            End If

            ' The fallback uses the first group's designation only.
            If outCall = "" Then
                Dim spacing As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(inSpacing, DataTypes.RebarSpacing)
                outCall = inDesig1 & barMarkSpacingSep & spacing

            End If
        End If

        Return outCall

    End Function

    ''' <summary>
    ''' Suffix naming the face and layer, with a leading space so it can be appended directly.
    ''' Bottom with StripA gives " (B1)" and top with StripB " (T2)", while other layers give " (B)"
    ''' or " (T)". Far, near and both faces give " (FF)", " (NF)" and " (EF)". Any other location,
    ''' or AllowLayerIDInBarCall False, gives an empty string.
    ''' </summary>
    Private Shared Function GetLayerSysmbol(ByVal inTB As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As String

        GetLayerSysmbol = ""

        If AllowLayerIDInBarCall Then
            Select Case inTB
                Case SurfaceLocations.Bottom
                    Select Case inLayerID
                        Case RebarStripLayerTypes.StripA
                            GetLayerSysmbol = " (B1)"
                        Case RebarStripLayerTypes.StripB
                            GetLayerSysmbol = " (B2)"
                        Case Else
                            GetLayerSysmbol = " (B)"
                    End Select

                Case SurfaceLocations.Far
                    GetLayerSysmbol = " (FF)"

                Case SurfaceLocations.Near
                    GetLayerSysmbol = " (NF)"

                Case SurfaceLocations.Top
                    Select Case inLayerID
                        Case RebarStripLayerTypes.StripA
                            GetLayerSysmbol = " (T1)"
                        Case RebarStripLayerTypes.StripB
                            GetLayerSysmbol = " (T2)"
                        Case Else
                            GetLayerSysmbol = " (T)"
                    End Select

                Case SurfaceLocations.Both
                    GetLayerSysmbol = " (EF)"

            End Select
        End If

    End Function

    Private Shared Function BarDesigAllowed() As Boolean
        ' False only for the mark style "801, T16-01...", the text SetDetStandardDefaults stores
        ' as the mark type for BS_8666_05. Callers that check this leave the designation out of
        ' mark-based calls.
        Select Case PrefMain.Gen.BarMarkStyle
            Case Is = "801, T16-01..."

                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Returns the placement at the first position where inList matches inEntry, or "".
    ''' </summary>
    Private Shared Function GetPlaceForEntry(ByVal inEntry As String, ByRef inList() As String, ByRef inPlaces() As String) As String
        Dim k As Integer
        ' Compares trimmed texts and stops at the end of the shorter list, so a designation listed
        ' beyond the last placement gives "".
        For k = 0 To Math.Min(inList.GetUpperBound(0), inPlaces.GetUpperBound(0))
            If Trim$(inList(k)) = Trim$(inEntry) Then
                Return inPlaces(k)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Merges repeated captions into counted ones. The text is split on the first character of
    ''' inSep and entries are counted from index 1, so the part before the first separator is not
    ''' included. With a dash count separator, ",A,A,B" split on "," gives "2-A", outSep, then
    ''' "1-B", in order of first appearance. Text with no separator, or an empty inCap or inSep, is
    ''' returned unchanged.
    ''' </summary>
    Public Shared Function CombineBarCaptions(ByVal inCap As String, ByVal inSep As String, ByVal outSep As String) As String

        Dim barMarkNumbSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepNos)
        Dim barMarkSpacingSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepMark)
        Dim barMarkTextSep As String = GetNetBarMarkSep(PrefMain.Gen.BarMarkSepSps)
        If inCap = "" Or inSep = "" Then
            Return inCap
        End If

        Dim barCaps() As String = inCap.Split(inSep.Chars(0))
        Dim nCaps As Integer = barCaps.GetUpperBound(0)

        If nCaps > 0 Then
            Dim theCnt(nCaps) As Integer
            ' theFlg marks later duplicates so that they get no count of their own. Their theCnt
            ' stays 0 and the output loop skips them.
            Dim theFlg(nCaps) As Boolean
            Dim i As Integer, j As Integer
            For i = 1 To nCaps
                If Not theFlg(i) Then
                    theCnt(i) = 1
                    For j = i + 1 To nCaps
                        ' Under Option Compare Text, captions differing only in letter case are
                        ' merged.
                        If barCaps(i) = barCaps(j) Then
                            theCnt(i) += 1
                            theFlg(j) = True
                        End If
                    Next
                End If
            Next i
            Dim outCap As String = ""
            For i = 1 To nCaps
                If theCnt(i) > 0 Then
                    If i = 1 Then
                        outCap = theCnt(i).ToString & barMarkNumbSep & barCaps(i)
                    ElseIf outCap <> "" Then
                        outCap = outCap & outSep & (theCnt(i).ToString) & barMarkNumbSep & barCaps(i)
                    Else
                        outCap = theCnt(i).ToString & barMarkNumbSep & barCaps(i)
                    End If
                End If
            Next i
            Return outCap
        Else
            Return inCap
        End If

    End Function

    ''' <summary>
    ''' Turns a separator preference's display text into the separator itself. Matching ignores case
    ''' but otherwise needs the exact text, including the spaces in "  (Space)". An unlisted text
    ''' returns Nothing, which concatenates as an empty string.
    ''' </summary>
    Public Shared Function GetNetBarMarkSep(ByVal inSep As String) As String

        Select Case inSep
            Case Is = "(None)", "None"
                Return ""
            Case Is = ", (Comma)"
                Return ","
            Case Is = "- (Dash)"
                Return "-"
            Case Is = "  (Space)"
                Return " "
            Case Is = "@ (At)"
                Return "@"
        End Select

    End Function

    ''' <summary>
    ''' Short placement text for each code. The string overload below maps the code names to the
    ''' same texts, so both must change together. None gives "" and an unlisted code returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetBarPlcementText(ByVal inCode As RebarPlacementCodes) As String

        Select Case inCode
            Case Is = RebarPlacementCodes.BE1
                Return "BF"
            Case Is = RebarPlacementCodes.BE2
                Return "BE"
            Case Is = RebarPlacementCodes.BI1
                Return "BC"
            Case Is = RebarPlacementCodes.BI2
                Return "B"
            Case Is = RebarPlacementCodes.None
                Return ""
            Case Is = RebarPlacementCodes.TE1
                Return "TF"
            Case Is = RebarPlacementCodes.TE2
                Return "TE"
            Case Is = RebarPlacementCodes.TI1
                Return "TC"
            Case Is = RebarPlacementCodes.TI2
                Return "T"

        End Select

    End Function

    ''' <summary>
    ''' Takes a placement code by name, as found in the split placement lists, and returns the same
    ''' text as the enum overload.
    ''' </summary>
    Public Shared Function GetBarPlcementText(ByVal inCode As String) As String

        Select Case inCode
            Case Is = "BE1"
                Return "BF"
            Case Is = "BE2"
                Return "BE"
            Case Is = "BI1"
                Return "BC"
            Case Is = "BI2"
                Return "B"
            Case Is = "None"
                Return ""
            Case Is = "TE1"
                Return "TF"
            Case Is = "TE2"
                Return "TE"
            Case Is = "TI1"
                Return "TC"
            Case Is = "TI2"
                Return "T"

        End Select

    End Function

    ''' <summary>
    ''' Picks the bar-call rule from PrefMain by CurrentDetObj's member type. Beams, columns,
    ''' footings and wall groups each have their own rule, and mats share the slab rule. Only RC
    ''' material is handled; any other material or member type returns the default value of
    ''' sDOBarCallRule. CurrentDetObj must be set, since its properties are read.
    ''' </summary>
    Private Shared Function GetRebarCallOpts() As sDOBarCallRule

        Select Case CurrentDetObj.MaterialType

            Case DetMaterialTypes.RC

                Select Case CurrentDetObj.MemberType

                    Case MemberTypes.Beam, MemberTypes.BeamCont
                        Return PrefMain.Memb.BeamRC.BarCall

                    Case MemberTypes.Column, MemberTypes.ColStack
                        Return PrefMain.Memb.ColumnRC.BarCall

                    Case MemberTypes.Footing
                        Return PrefMain.Memb.Footing.BarCall

                    Case MemberTypes.Mat
                        Return PrefMain.Memb.Slab.BarCall

                    Case MemberTypes.Slab
                        Return PrefMain.Memb.Slab.BarCall

                    Case MemberTypes.WallGroup, MemberTypes.WallStack
                        Return PrefMain.Memb.WallGroup.BarCall

                End Select

        End Select

    End Function

    ''' <summary>
    ''' Returns the distinct non-empty entries from index 1 on, with outCount holding how often each
    ''' occurs; index 0 of both arrays is unused. Entries are compared trimmed and kept as first
    ''' written. {"A", " A", "", "B"} gives {Nothing, "A", "B"} with counts {0, 2, 1}. With no
    ''' non-empty entry, both arrays have upper bound 0.
    ''' </summary>
    Private Shared Function ConvertGenListToUniqueList(ByRef inList() As String, ByRef outCount() As Integer) As String()

        Dim nn As Integer = UBound(inList)
        Dim bo(nn) As Boolean
        Dim kk As Integer
        Dim kode As Integer = 0
        Dim i As Integer
        Dim ncnt As Integer

        ' ncnt is still 0 here, so both arrays start with only the unused index 0.
        Dim outlist(ncnt) As String
        Dim outcnt(ncnt) As Integer

        For i = 0 To nn
            ' bo marks entries already counted with an earlier one, so each distinct value is
            ' counted once, at its first position.
            If Not bo(i) And Not inList(i) = "" Then
                ncnt = ncnt + 1
                ReDim Preserve outlist(ncnt)
                ReDim Preserve outcnt(ncnt)

                kode = 1
                outlist(ncnt) = inList(i)
                For kk = i + 1 To nn
                    If Not bo(kk) And Not inList(kk) = "" Then
                        If Trim$(inList(i)) = Trim$(inList(kk)) Then
                            bo(kk) = True
                            kode += 1
                        End If
                    End If
                Next kk
                outcnt(ncnt) = kode
            End If
        Next i
        outCount = outcnt
        Return outlist

    End Function

    ''' <summary>
    ''' Resets preferences for ACI_315_05 or BS_8666_05; any other standard changes nothing.
    ''' "Metric" or "SI" selects metric units and any other text US units. The steps run in order.
    ''' Work units load first, then the rebar set type is sampled and unit preferences set. The
    ''' standard is recorded before PrefMain is reinitialized for it. The rebar set is changed
    ''' before member preferences are reloaded and updated for the new set and scales.
    ''' </summary>
    Public Shared Function SetDetStandardDefaults(ByVal inCode As DetStandards, ByVal inCodeUnits As String, _
                                                  ByVal inMainOnly As Boolean) As FunctionResponse

        Dim theSet As String = "User"
        Dim theFile As String
        Dim thePref As cDetPreferance
        Select Case inCode
            Case Is = DetStandards.ACI_315_05
                ' Both unit systems load from the same WorkUnits.ssf file, selected by
                ' WorkUnitTypes.
                theFile = cApp.ResurcePath & "General\WorkUnits.ssf"
                Select Case inCodeUnits
                    Case Is = "Metric", "SI"
                        cApp.WorkUnits.InitializeFromFile(theFile, WorkUnitTypes.Metric)
                        cApp.CurrentUnitsType = WorkUnitTypes.Metric
                        cApp.WorkUnits.LengthName = "mm"

                    Case Else
                        cApp.WorkUnits.InitializeFromFile(theFile, WorkUnitTypes.US)
                        cApp.CurrentUnitsType = WorkUnitTypes.US
                        cApp.WorkUnits.LengthName = "in"
                End Select

                ' Sampled after the work units are loaded, and passed back to ChangeRebarSet
                ' further down.
                theSet = cApp.RebarSet.GetCurrentSetTypeWithSample()

                SetDetUnitsDefaults(inCodeUnits)
                thePref = PrefSets(DetPrefOptsMain.DetDimensionUnitMain)
                ' Separators and mark type are stored as display texts of the kind
                ' GetNetBarMarkSep converts: dash between count, mark and designation, "@" before
                ' the spacing.
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkMarkSep, "- (Dash)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkNumbSep, "- (Dash)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkSpacingSep, "@ (At)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.RebarMarkType, "MK-01, MK02...")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.RebarSet, theSet)

                DetActivation.DetStandards = inCode
                PrefMain.InitializeForStandards(inCode)

                ' Scale and size list IDs are 2 for metric and 3 for US, the same IDs
                ' SetDetUnitsDefaults stores in the drawing setup.
                Select Case inCodeUnits
                    Case Is = "Metric", "SI"
                        DrgScales.ScalesID = 2
                        DrgSizes.SizesID = 2
                        PrefMain.Drg.Setup.DrgSizeUnits = "mm"
                    Case Else
                        DrgScales.ScalesID = 3
                        DrgSizes.SizesID = 3
                        PrefMain.Drg.Setup.DrgSizeUnits = "in"
                End Select

                cApp.RebarSet.ChangeRebarSet(theSet)

                PrefSets.InitializeMembPrefFromSystemFiles(inCode)
                PrefSets.Memb.UpdateForRebarSetChange()
                PrefSets.Memb.UpdateForDrawingScalesChange()

            ' Same steps as for ACI_315_05, except that the spacing separator is a dash and the
            ' mark type is "801, T16-01...", the style BarDesigAllowed tests for.
            Case Is = DetStandards.BS_8666_05
                theFile = cApp.ResurcePath & "General\WorkUnits.ssf"
                Select Case inCodeUnits
                    Case Is = "Metric", "SI"
                        cApp.WorkUnits.InitializeFromFile(theFile, WorkUnitTypes.Metric)
                        cApp.CurrentUnitsType = WorkUnitTypes.Metric
                        cApp.WorkUnits.LengthName = "mm"

                    Case Else
                        cApp.WorkUnits.InitializeFromFile(theFile, WorkUnitTypes.US)
                        cApp.CurrentUnitsType = WorkUnitTypes.US
                        cApp.WorkUnits.LengthName = "in"
                End Select

                theSet = cApp.RebarSet.GetCurrentSetTypeWithSample()

                SetDetUnitsDefaults(inCodeUnits)
                thePref = PrefSets(DetPrefOptsMain.DetDimensionUnitMain)
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkMarkSep, "- (Dash)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkNumbSep, "- (Dash)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarMarkSpacingSep, "- (Dash)")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.RebarMarkType, "801, T16-01...")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.RebarSet, theSet)

                DetActivation.DetStandards = inCode
                PrefMain.InitializeForStandards(inCode)

                Select Case inCodeUnits
                    Case Is = "Metric", "SI"
                        DrgScales.ScalesID = 2
                        DrgSizes.SizesID = 2
                        PrefMain.Drg.Setup.DrgSizeUnits = "mm"
                    Case Else
                        DrgScales.ScalesID = 3
                        DrgSizes.SizesID = 3
                        PrefMain.Drg.Setup.DrgSizeUnits = "in"
                End Select

                cApp.RebarSet.ChangeRebarSet(theSet)

                PrefSets.InitializeMembPrefFromSystemFiles(inCode)
                PrefSets.Memb.UpdateForRebarSetChange()
                PrefSets.Memb.UpdateForDrawingScalesChange()

        End Select

    End Function

    ''' <summary>
    ''' Sets unit names and drawing-setup defaults: metric for "Metric" or "SI", US for any other
    ''' text. Metric sizes are divided by 25.4 (mm per inch) or 2.54 (cm per inch), so they are held
    ''' in inches like the US values. A 0.25 mm line becomes about 0.0098 and a 20 mm margin about
    ''' 0.787, and the 12 cm title block and 5 cm view gap become about 4.72 and 1.97.
    ''' </summary>
    Public Shared Function SetDetUnitsDefaults(ByVal inUnits As String) As FunctionResponse

        Select Case inUnits
            Case Is = "Metric", "SI"
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarDimension, "Millimeter")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarLength, "Meter")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarSpacing, "Millimeter")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.ConcVolume, "Cu m")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Force, "KiloNewton")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Length, "Meter")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Sections, "Millimeter")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.SlabArea, "Sq m")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.SteelWt, "MTon")
                PrefMain.Drg.Setup.BasicLineTh = 0.25 / 25.4
                PrefMain.Drg.Setup.BasicSymbH = 1.5 / 25.4
                PrefMain.Drg.Setup.BasicTextH = 3 / 25.4
                PrefMain.Drg.Setup.DrgScaleID = 6
                PrefMain.Drg.Setup.DrgScalesID = 2
                PrefMain.Drg.Setup.DrgSizeID = 4
                PrefMain.Drg.Setup.DrgSizesID = 2
                PrefMain.Drg.Setup.DrgSizeUnits = "mm"
                PrefMain.Drg.Setup.DrgUnits = "mm"
                PrefMain.Drg.Setup.Margins.Left = 20 / 25.4
                PrefMain.Drg.Setup.Margins.Right = 20 / 25.4
                PrefMain.Drg.Setup.Margins.Top = 20 / 25.4
                PrefMain.Drg.Setup.Margins.Bottom = 20 / 25.4
                PrefMain.Drg.Setup.TitleBlockWid = 12 / 2.54
                PrefMain.Drg.ViewPlaceOpts.ViewGapX = 5 / 2.54
                PrefMain.Drg.ViewPlaceOpts.ViewGapY = 3.5 / 2.54

                ' MainUnits keeps the unit text as given, so "SI" and "Metric" stay distinct here
                ' though they are handled alike above.
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.MainUnits, inUnits)

            Case Else
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarDimension, "Foot")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarLength, "Foot")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.BarSpacing, "Inch")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.ConcVolume, "Cu ft")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Force, "Kip")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Length, "Foot")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.Sections, "Inch")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.SlabArea, "Sq ft")
                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.SteelWt, "Ton")
                ' US values are already in inches: 0.12 text height, 0.75 margins and a 4.5 title
                ' block width.
                PrefMain.Drg.Setup.BasicLineTh = 0.008
                PrefMain.Drg.Setup.BasicSymbH = 0.06
                PrefMain.Drg.Setup.BasicTextH = 0.12
                PrefMain.Drg.Setup.DrgScaleID = 6
                PrefMain.Drg.Setup.DrgScalesID = 3
                PrefMain.Drg.Setup.DrgSizeID = 4
                PrefMain.Drg.Setup.DrgSizesID = 3
                PrefMain.Drg.Setup.DrgSizeUnits = "in"
                PrefMain.Drg.Setup.DrgUnits = "in"
                PrefMain.Drg.Setup.Margins.Left = 0.75
                PrefMain.Drg.Setup.Margins.Right = 0.75
                PrefMain.Drg.Setup.Margins.Top = 0.75
                PrefMain.Drg.Setup.Margins.Bottom = 0.75
                PrefMain.Drg.Setup.TitleBlockWid = 4.5
                PrefMain.Drg.ViewPlaceOpts.ViewGapX = 1.5
                PrefMain.Drg.ViewPlaceOpts.ViewGapY = 1.5

                PrefSets.SetPrefValUnitMain(DetDimensionUnitMain.MainUnits, inUnits)

        End Select

    End Function

End Class
