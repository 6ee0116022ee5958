' Keeps a named set of detailing preferences as a collection of cDetPreferance items and applies
' work to each item in index order, from 0 to Count - 1. ReadFromXML builds the collection from
' Preference elements. WriteValuesToXML and ReadValuesFromXML save and restore only the values,
' grouped under each item's enum category, so the items must be loaded before their values are
' read back. The other methods pass unit, rebar-set and scale changes to every item, find an item
' by category, and show the set in a tree view or a 2D text table.
Option Compare Text
Imports System.Windows.Forms
Imports CSINAControls

Partial Public Class cDetailingPrefSet
    Inherits cBaseObject
    Private myPrefs As New cDetPreferences
    ''' <summary>
    ''' Starts as "General" and changes only when ReadFromXML meets a DetailingCodes tag.
    ''' </summary>
    Private myDetStds As String = "General"
    Public ReadOnly Property DetailingStandards() As String
        Get
            Return myDetStds
        End Get
    End Property
    Public Property Preferences() As cDetPreferences
        Get
            Return myPrefs
        End Get
        Set(ByVal Value As cDetPreferences)
            myPrefs = Value
        End Set
    End Property
    Public Function UpdateForUnitChangeAToB() As FunctionResponse
        Dim MaxPref As Integer = myPrefs.Count()
        For i As Integer = 0 To MaxPref - 1
            myPrefs.Item(i).UpdateForUnitChangeAToB()
        Next
    End Function
    Public Function UpdateForRebarSetChange() As FunctionResponse
        Dim MaxPref As Integer = myPrefs.Count()
        For i As Integer = 0 To MaxPref - 1
            myPrefs.Item(i).UpdateForRebarSetChange()
        Next
    End Function
    Public Function UpdateForDrawingScalesChange() As FunctionResponse
        Dim MaxPref As Integer = myPrefs.Count()
        For i As Integer = 0 To MaxPref - 1
            myPrefs.Item(i).UpdateForDrawingScalesChange()
        Next
    End Function
    ''' <summary>
    ''' Categories are compared as text with the enum member's name, ignoring case under Option
    ''' Compare Text; if nothing matches, the loop ends and the function returns Nothing.
    ''' </summary>
    Public Function GetMainPreference(ByVal inType As DetPrefOptsMain) As cDetPreferance
        Dim MaxPref As Integer = myPrefs.Count()
        For i As Integer = 0 To MaxPref - 1
            Dim myTP As String = myPrefs.Item(i).GetEnumCategory
            If myTP = inType.ToString Then Return myPrefs.Item(i)
        Next
    End Function
    Public Sub PopulateTreeView(ByVal inTree As TreeView)
        For i As Integer = 0 To myPrefs.Count - 1
            ' Items whose CheckProgram is False get no node; each node that is added keeps its
            ' preference in Tag, so the node leads back to it.
            If myPrefs.Item(i).CheckProgram() Then
                Dim mytn As TreeNode = inTree.Nodes.Add(myPrefs.Item(i).Caption)
                mytn.Tag = myPrefs.Item(i)
                myPrefs.Item(i).PopulateTreeViewNode(mytn)
            End If

        Next
    End Sub
    Public Function GenerateView() As cGrView2D
        Dim myView As New cGrView2D
        Dim mys2dv As New sView2D("Preferences:" & Caption())
        Dim myr As Integer = 1 : Dim myc As Integer = 1
        Dim myr1, myC1, i As Integer
        ' Every row and column line is hidden so the table shows as plain text; each preference
        ' then adds its own rows through UpdateTextTable.
        Dim myPref As New sTextTable(0.0, 0.0, 10.0, 20.0, 90, 30, True, False, False, "1111")
        For myr1 = 1 To myPref.NRows()
            myPref.Rows(myr1).NoLine = True
        Next
        For myC1 = 1 To myPref.NCols
            myPref.Cols(myC1).NoLine = True
        Next

        For i = 0 To myPrefs.Count - 1
            myPrefs.Item(i).UpdateTextTable(myPref, myr, myc, myc)
        Next

        mys2dv.Tables.Add(myPref)
        mys2dv.UpdateEntitiesList()

        mys2dv.Move(6, 6)
        myView.View2D = mys2dv
        Return myView
    End Function
    Public Function GenerateTextTable() As sTextTable
        Return Nothing
    End Function
    Public Function WriteValuesToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        inFile.WriteNodeStart(XMLTag, inTabs)
        For i As Integer = 0 To (myPrefs.Count - 1)
            Dim myPref As cDetPreferance = myPrefs.Item(i)
            Dim myType As String = myPref.GetEnumCategory
            ' Items with an empty category are not written; ReadValuesFromXML could not reach them
            ' anyway, since it activates an item only when a tag equals its category.
            If myType <> "" Then
                inFile.WriteNodeStart(myType, inTabs + 1)
                myPrefs.Item(i).WriteValueToXML(inFile, "Pref", inTabs + 2)
                inFile.WriteNodeEnd(myType, inTabs + 1)
            End If
        Next
        inFile.WriteNodeEnd(XMLTag, inTabs)
    End Function
    Public Function ReadValuesFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim myActivePref As cDetPreferance = Nothing
        While Not inFile.EOF
            inFile.ReadNextLine()
            Dim myStr As String = inFile.TagText
            Select Case myStr
                Case "Pref"
                    Try
                        ' Index 1 of the pair list is the enum key and index 2 the value. Any
                        ' failure on this line, for example a Pref met before any category tag
                        ' while myActivePref is still Nothing, is swallowed and the line is
                        ' skipped.
                        Dim myAP() As String = inFile.AttributesPairString(",")
                        Dim EnumCat As String = myAP(1)
                        Dim myVal As String = myAP(2)
                        Dim myPref As cDetPreferance = myActivePref.FindPreferncesForEnum(EnumCat)
                        '++++++++++++++ Correct For RegionalDecimal ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        Select Case myPref.DataType
                            ' Numeric types, and any type not listed, have their decimal separator
                            ' corrected for the current region; the listed text, integer, yes/no
                            ' and scale types keep the stored string.
                            Case DataTypes.XSSize, DataTypes.Stress, DataTypes.Area, DataTypes.Angle, DataTypes.Force, _
                                 DataTypes.Moment, DataTypes.RebarDia, DataTypes.RebarArea, DataTypes.RebarAreaPerL, _
                                 DataTypes.RebarSpacing, DataTypes.BOQWeight, DataTypes.BOQArea, DataTypes.BOQVol, DataTypes.BOQWPerL, DataTypes.BOQWPerV
                                myVal = cApp.CorrectForRegionalDecimal(myVal)
                            Case DataTypes.DrawingScale, DataTypes.GenString, DataTypes.IntNumber, DataTypes.Percentage, _
                                 DataTypes.YesNo, DataTypes.TrueFalse, DataTypes.StirrupType
                            Case Else
                                myVal = cApp.CorrectForRegionalDecimal(myVal)
                        End Select
                        ' Bar diameters are then replaced by the matching designation in the
                        ' current rebar set, after the decimal correction.
                        If myPref.DataType = DataTypes.RebarDia Then myVal = cApp.RebarSet.FindMatchingDesig(myVal)
                        '------------------------------------------------------------------------------------------------------------------------
                        myActivePref(EnumCat) = myVal
                    Catch ex As Exception
                    End Try
                Case inEndTag
                    Exit While
                Case "/" & XMLTag
                    Exit While
                Case Else
                    ' Any other tag equal to an item's category makes that item the target of the
                    ' Pref lines that follow; if several items share the category, the last one
                    ' wins.
                    Dim myCount As Integer = myPrefs.Count - 1
                    For i As Integer = 0 To myCount
                        Dim myPref As cDetPreferance = myPrefs.Item(i)
                        Dim myType As String = myPref.GetEnumCategory
                        If myType = inFile.TagText Then
                            myActivePref = myPref
                        End If
                    Next
            End Select
        End While
    End Function
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

    End Function
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        While Not inFile.EOF
            inFile.ReadNextLine()
            Dim myStr As String = inFile.TagText
            Select Case myStr
                ' Option Compare Text makes these tag matches, and the end-tag checks below,
                ' ignore case.
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "Alive" : Alive = CBool(inFile.ValString)
                Case "Discription" : Description = inFile.ValString
                Case "DetailingCodes" : myDetStds = inFile.ValString
                Case "Preference"
                    ' Each Preference element becomes a new item, read up to its own end tag and
                    ' appended. myPrefs is not cleared first, so a second read adds to the items
                    ' already there.
                    Dim myPref As New cDetPreferance
                    myPref.ReadFromXML(inFile, inFile.TagTextEnd)
                    myPrefs.Add(myPref, "")
                Case inEndTag
                    Exit While
                Case "/Root"
                    Exit While
            End Select
        End While
    End Function
End Class
