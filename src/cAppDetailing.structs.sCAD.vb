' Defines the records exchanged and stored around a detailing run: the closing reply to the
' analysis program, drawing revisions and their list, and the run options. Each writes itself as a
' named XML node through cXMLFile, and each reader consumes tag lines until its end tag, ignoring
' tags it does not know. sRevisions keeps its items 1-based with slot 0 unused. For that reason
' Count is the array's upper bound, and the loops, the table grid and the XML count all follow
' that numbering.
Option Compare Text

Public Structure sDetAppClosing
    Public ProgName As String
    Public ProgVersion As String

    Public ADIFileStamp As String 'Give the File Name WO Ext.
    Public DateStamp As String 'Same as the Model File Stamp on Date
    Public DetAvailable As Boolean
    Public DetCurrent As Boolean
    Public DetOptsChanged As Boolean
    Public DrgOptsChanged As Boolean
    Public ReturnMessage As String

    Public PreviousDetFile As String 'This file name has a list of all other files in open state
    Public CurrentDetFile As String 'This file name has a list of all other files in open state
    Public Tag As String
    Public XMLTag As String

    ''' <summary>
    ''' Writes the reply's four values at the same indent as its node tags, not one tab deeper as
    ''' the other writers do.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        inFile.WriteNodeStart("ZENLELIXDetAppClosing", inTabs)
        inFile.WriteValueLine("ReturnMessage", Me.ReturnMessage, inTabs)
        inFile.WriteValueLine("DetAvailable", Me.DetAvailable.ToString, inTabs)
        inFile.WriteValueLine("DetCurrent", Me.DetCurrent.ToString, inTabs)
        inFile.WriteValueLine("CurrentDetFile", Me.CurrentDetFile, inTabs)
        inFile.WriteNodeEnd("ZENLELIXDetAppClosing", inTabs)
    End Function

End Structure

''' <summary>
''' One revision entry; RevType is kept in memory, but the XML methods neither write nor read it.
''' </summary>
Public Structure sRevison

    Public IDName As String
    Public Desc As String
    Public RevDate As String
    Public DoneBy As String
    Public CheckBy As String
    Public RevType As String

    Public Sub New(ByVal inID As String, ByVal inDesc As String, ByVal inDate As String, _
                   ByVal inBy As String, ByVal inChk As String, ByVal inType As String)
        Me.IDName = inID
        Me.Desc = inDesc
        Me.RevDate = inDate
        Me.DoneBy = inBy
        Me.CheckBy = inChk
        Me.RevType = inType
    End Sub

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteNodeStart("Revision", inTabs)
        inFile.WriteValueLine("IDName", Me.IDName, inTabs + 1)
        inFile.WriteValueLine("Desc", Me.Desc, inTabs + 1)
        inFile.WriteValueLine("RevDate", Me.RevDate, inTabs + 1)
        inFile.WriteValueLine("DoneBy", Me.DoneBy, inTabs + 1)
        inFile.WriteValueLine("CheckBy", Me.CheckBy, inTabs + 1)
        inFile.WriteNodeEnd("Revision", inTabs)

    End Function
    ''' <summary>
    ''' Reads tag lines until inEndTag, which sRevisions.ReadFromXML sets to the close tag of this
    ''' Revision node; unmatched tags are skipped.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim sTmpStr As String
        Do Until inFile.EOF
            inFile.ReadNextLine()
            sTmpStr = inFile.TagText
            Select Case sTmpStr
                Case "IDName" : Me.IDName = inFile.ValString
                Case "Desc" : Me.Desc = inFile.ValString
                Case "RevDate" : Me.RevDate = inFile.ValString
                Case "DoneBy" : Me.DoneBy = inFile.ValString
                Case "CheckBy" : Me.CheckBy = inFile.ValString
                Case inEndTag : Exit Do
            End Select
        Loop

    End Function

End Structure

Public Structure sRevisions


    ''' <summary>
    ''' Slot 0 is never used; entries live at 1 through the upper bound.
    ''' </summary>
    Public Items() As sRevison
    Public XMLTag As String


    ''' <summary>
    ''' Creates inCount blank entries at 1 through inCount; with 0 only the unused slot exists and
    ''' Count is 0.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ReDim Me.Items(inCount)
    End Sub

    ''' <summary>
    ''' The upper bound equals the number of entries because slot 0 is unused; an array never
    ''' allocated counts as 0.
    ''' </summary>
    Public Function Count() As Integer
        If Me.Items Is Nothing Then
            Return 0
        Else
            Return Me.Items.GetUpperBound(0)
        End If
    End Function


    ''' <summary>
    ''' Appends by growing the array one slot at a time, so each addition copies the whole array.
    ''' </summary>
    Public Sub Add(ByVal inItem As sRevison)
        Dim iPrevCount As Integer = Me.Count()
        ReDim Preserve Me.Items(iPrevCount + 1)
        Me.Items(iPrevCount + 1) = inItem
    End Sub
    Public Sub Add(ByVal inID As String, ByVal inCap As String, ByVal inDate As String, _
                   ByVal inBy As String, ByVal inChk As String, ByVal inType As String)
        Me.Add(New sRevison(inID, inCap, inDate, inBy, inChk, inType))
    End Sub

    ''' <summary>
    ''' Out-of-range reads return a blank revision. Writing past the end grows the array to Index
    ''' and leaves skipped slots blank: setting Index 5 on a list of 2 leaves 3 and 4 empty. Index 0
    ''' or below is ignored.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sRevison
        Get
            If Index > 0 And Index <= Me.Count() Then
                Return Me.Items(Index)
            End If
        End Get
        Set(ByVal Value As sRevison)
            If Index > 0 And Index <= Me.Count() Then
                Me.Items(Index) = Value
            ElseIf Index > 0 Then
                ReDim Preserve Me.Items(Index)
                Me.Items(Index) = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' The grid is (Count+1) by 6 so rows and columns are used from 1. Column 1 holds the row
    ''' number and 2 to 5 hold IDName, Desc, RevDate and DoneBy; row 0 and column 0 stay empty.
    ''' </summary>
    Public Property ListTable() As String(,)
        Get
            Dim NumRows As Integer = Me.Count()
            Dim numCols As Integer = 5

            Dim sArray(NumRows, numCols) As String

            For irow As Integer = 1 To NumRows
                sArray(irow, 1) = irow.ToString
                sArray(irow, 2) = Me.Items(irow).IDName
                sArray(irow, 3) = Me.Items(irow).Desc
                sArray(irow, 4) = Me.Items(irow).RevDate
                sArray(irow, 5) = Me.Items(irow).DoneBy
            Next

            Return sArray
        End Get
        Set(ByVal Value As String(,))
            ' A grid whose column upper bound is not 5 is ignored. Otherwise the list is rebuilt
            ' from rows 1 onward, column 1 is not read, and CheckBy and RevType come back empty
            ' because the items are freshly allocated.
            If Value Is Nothing Then Exit Property

            Dim iToCount As Integer = Value.GetUpperBound(0)
            Dim iColCount As Integer = Value.GetUpperBound(1)


            If iColCount <> 5 Then 'Col one is excluded
                Exit Property
            Else
                ReDim Me.Items(iToCount)
                For irow As Integer = 1 To iToCount

                    Me.Items(irow).IDName = Value(irow, 2)
                    Me.Items(irow).Desc = Value(irow, 3)
                    Me.Items(irow).RevDate = Value(irow, 4)
                    Me.Items(irow).DoneBy = Value(irow, 5)
                Next
            End If
        End Set
    End Property


    ''' <summary>
    ''' Passes the current count, so the new ID depends on how many revisions already exist.
    ''' </summary>
    Public Function GenerateNewID() As String
        Return cApp.IntegerToAlpabet(Me.Count())
    End Function
    ''' <summary>
    ''' Writes a Count line ahead of the entries; ReadFromXML does not read it and counts Revision
    ''' nodes instead. An empty XMLTag becomes 'Revisions' and stays set.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim iCount As Integer = Me.Count()
        If Me.XMLTag = "" Then Me.XMLTag = "Revisions"

        With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("Count", iCount, inTabs + 1)

            For irow As Integer = 1 To iCount
                Me.Items(irow).WriteToXML(inFile, inTabs + 1)
            Next

            .WriteNodeEnd(Me.XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Starts from an empty list, grows the array ten slots at a time as Revision nodes arrive, and
    ''' trims it to the real count at inEndTag. For three revisions, the first grows the array to
    ''' bound 11, the next two fit, and the end tag trims it to bound 3, so Count is 3.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean


        Dim iToCount As Integer = 0
        ReDim Me.Items(iToCount)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Dim sTmpStr As String = inFile.TagText
            Select Case sTmpStr
                Case "Revision"
                    iToCount += 1
                    If iToCount > Me.Count Then
                        ReDim Preserve Me.Items(iToCount + 10)
                    End If
                    ' The entry reads up to the close tag of the node just opened, so its fields
                    ' are not taken as the list's own tags.
                    Me.Items(iToCount).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ReDim Preserve Me.Items(iToCount)
                    Exit Do

            End Select
        Loop
    End Function

End Structure

<System.Runtime.InteropServices.ComVisible(False)> _
Public Structure sDetailRunOptions
    Public RunNewDetailing As Boolean
    Public PutOnTree As Boolean
    Public MakePDF As Boolean
    Public MakeDWG As Boolean
    Public PrintDrawings As Boolean

    Public DetAvailable As Boolean
    Public DetCurrent As Boolean

    Public MergeAreas As Boolean
    Public AreaMergeTolerance As Double
    Public GenAllBarsInPlan As Boolean
    Public GenRebarCage As Boolean

    ''' <summary>
    ''' The argument is unused; it only lets the structure declare a constructor with these
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal inDef As Double)
        Me.RunNewDetailing = False
        Me.PutOnTree = True
        Me.MakePDF = False
        Me.MakeDWG = False
        Me.PrintDrawings = False

        Me.DetAvailable = False
        Me.DetCurrent = False

        Me.MergeAreas = True
        Me.AreaMergeTolerance = 0.001
        Me.GenAllBarsInPlan = True
        Me.GenRebarCage = True
    End Sub

    ''' <summary>
    ''' sNodeName starts empty, so the node is always named DetRunOptions. RunNewDetailing,
    ''' DetAvailable and DetCurrent are not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        Dim sNodeName As String
        If sNodeName = "" Then sNodeName = "DetRunOptions"
        With inFile
            .WriteNodeStart(sNodeName, inTabs)
            .WriteValueLine("PutOnTree", Me.PutOnTree.ToString, inTabs + 1)
            .WriteValueLine("MakePDF", Me.MakePDF.ToString, inTabs + 1)
            .WriteValueLine("MakeDWG", Me.MakeDWG.ToString, inTabs + 1)
            .WriteValueLine("PrintDrawings", Me.PrintDrawings.ToString, inTabs + 1)

            .WriteValueLine("MergeAreas", Me.MergeAreas.ToString, inTabs + 1)
            .WriteValueLine("AreaMergeTolerance", Me.AreaMergeTolerance.ToString, inTabs + 1)
            .WriteValueLine("GenAllBarsInPlan", Me.GenAllBarsInPlan.ToString, inTabs + 1)
            .WriteValueLine("GenRebarCage", Me.GenRebarCage.ToString, inTabs + 1)

            .WriteNodeEnd(sNodeName, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Stops at inEndTag or the DetRunOptions close tag, whichever comes first; fields without a
    ''' tag keep their current values.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim sTmpStr As String

        Dim sNodeName As String
        If sNodeName = "" Then sNodeName = "DetRunOptions"
        With inFile
            Do Until .EOF
                .ReadNextLine()
                sTmpStr = .TagText
                Select Case sTmpStr
                    Case "PutOnTree" : Me.PutOnTree = .ValBool
                    Case "MakePDF" : Me.MakePDF = .ValBool
                    Case "MakeDWG" : Me.MakeDWG = .ValBool
                    Case "PrintDrawings" : Me.PrintDrawings = .ValBool

                    Case "MergeAreas" : Me.MergeAreas = .ValBool
                    Case "AreaMergeTolerance" : Me.AreaMergeTolerance = .ValDouble
                    Case "GenAllBarsInPlan" : Me.GenAllBarsInPlan = .ValBool
                    Case "GenRebarCage" : Me.GenRebarCage = .ValBool

                    Case inEndTag
                        Exit Do
                    Case "/" & sNodeName
                        Exit Do
                End Select

            Loop

        End With
    End Function


End Structure
