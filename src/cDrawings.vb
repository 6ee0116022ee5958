' Holds a set of drawings and turns it into 2D table views for a sheet list and a cover sheet, a
' plain string array and an XML block. Add and AddNew number each drawing's IDName from the
' current highest value, and ReadFromXML sends every loaded drawing through Add, so a reload
' renumbers the set in file order. The sheet list, the string array and the XML writer include
' only drawings whose Alive flag is set, while numbering, lookup by drawing number and Remove work
' on every stored entry. The table views depend on cGrEntTable building a text table, which is
' then placed in an sView2D and wrapped in a cGrView2D.
Option Compare Text
Option Explicit On
Imports System
Imports System.Drawing

Public Class cDrawings
    Inherits cBaseCollection

    ''' <summary>
    ''' inObj's IDName is overwritten with one more than the highest IDName in the set, so the third
    ''' drawing added gets 3. Remove does not renumber the rest, so numbers can have gaps until the
    ''' set is reloaded.
    ''' </summary>
    Public Overloads Function Add(ByVal inObj As cDrawing, Optional ByVal inKey As String = "") As cDrawing

        If inKey = "" Then
            inKey = inObj.IDName
        End If
        ' The next number is taken before inObj joins the list, so inObj's own earlier IDName has
        ' no effect on it. For example, a set holding 1 and 2 gives 3 even if inObj arrived as 9.
        Dim newID As Integer = NextIDName()
        Me.List.Add(inObj)
        inObj.IDName = newID
        Return inObj

    End Function
    ''' <summary>
    ''' Scans every stored entry, dead or alive, and returns the highest numeric IDName plus one.
    ''' Val reads only the leading number, so a non-numeric IDName counts as 0. An empty set returns
    ''' 1, and IDNames "1", "4" and "x" give 5.
    ''' </summary>
    Private Function NextIDName() As Integer
        Dim maxID As Integer = 0
        For i As Integer = 0 To Me.Count - 1
            If CInt(Val(Me(i).IDName)) > maxID Then maxID = CInt(Val(Me(i).IDName))
        Next
        Return maxID + 1
    End Function
    ''' <summary>
    ''' Numbered the same way as Add: the new drawing's IDName is one more than the highest IDName
    ''' in the set.
    ''' </summary>
    Public Shadows Function AddNew(Optional ByVal inKey As String = "") As cDrawing
        Dim tmp As New cDrawing
        If inKey = "" Then
            inKey = tmp.IDName
        End If
        ' The new drawing is numbered before it is added, so its default IDName has no effect on
        ' the result.
        Dim newID As Integer = NextIDName()
        Me.List.Add(tmp)
        tmp.IDName = newID
        Return tmp
    End Function
    ''' <summary>
    ''' An out-of-range index is ignored silently. A valid index removes the entry itself rather
    ''' than clearing its Alive flag, so later indexes shift down by one.
    ''' </summary>
    Public Shadows Sub Remove(ByVal Index As Integer)
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        Me.List.RemoveAt(Index)
    End Sub
    ''' <summary>
    ''' The index is not range-checked here, so a bad index fails in the underlying list, and the
    ''' cast assumes every stored item is a cDrawing.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cDrawing
        Get
            Return CType(Me.List.Item(Index), cDrawing)
        End Get
    End Property
    ''' <summary>
    ''' Returns True at the first drawing, alive or not, whose DrawingNo matches. Under Option
    ''' Compare Text the match ignores case, so "a-101" finds "A-101".
    ''' </summary>
    Public Function CheckDrawingExits(ByVal inDrgNo As String) As Boolean
        Dim ret As Boolean = False
        For icount As Integer = 0 To Me.Count - 1
            If Me(icount).DrawingNo = inDrgNo Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Builds a five-column sheet list with a header row and one row per alive drawing. The serial
    ''' number counts only the rows written, so dead drawings and gaps in IDName never show. With
    ''' three drawings and the second dead, the table has 3 rows and the serials read 1 and 2.
    ''' </summary>
    Public Function GenerateListView() As cGrView2D

        Dim ListView As New cGrView2D
        Dim ListTbl As sView2D
        ListTbl = New sView2D("List of Drawings")

        ' The row count is the header plus AliveCount, and it also sets the table height, so it
        ' has to agree with the number of drawings that pass the Alive test in the loop.
        Dim NoRows As Integer = Me.AliveCount + 1, NoCols As Integer = 5, icount As Integer
        Dim GrEntTbl As cGrEntTable
        Dim Height As Double = NoRows * 0.3, Width As Double = 7
        Dim i As Integer
        GrEntTbl = New cGrEntTable(0.0#, 0.0#, Width, Height, NoRows, NoCols, True, True, True, "1111", False)
        GrEntTbl.HeaderLines = 1
        icount = 1

        With GrEntTbl
            .Caption = "Drawing Sheet List"
            .BorderFormat = New sDrawProperties(Color.Black, 2)
            .DefineColumn(1, 0.6, "Sr. No", HorAlignTypes.Mid)
            .DefineColumn(2, 3, "Sheet Title", HorAlignTypes.Left)
            .DefineColumn(3, 1, "Sheet No.", HorAlignTypes.Mid)
            .DefineColumn(4, 1, "Rev. No", HorAlignTypes.Mid)
            .DefineColumn(5, 1.5, "Remarks", HorAlignTypes.Mid)
            ' The header is row 1, at 0.5 high against 0.3 for the body rows. icount starts at 1,
            ' so the first drawing lands on row 2 with serial icount - 1 = 1.
            .DefineRow(icount, 0.5, VerAlignTypes.Mid, "Sr. No.", "Sheet Title", "Sheet No.", "Rev. No", "Remarks")
            .SetRowFormat(icount, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)
            For i = 0 To Me.Count - 1
                If Me(i).Alive = True Then
                    icount += 1
                    GrEntTbl.DefineRow(icount, 0.3, VerAlignTypes.Mid, (icount - 1).ToString(), Me(i).Caption, Me(i).DrawingNo, Me(i).RevisionID, Me(i).Remarks)
                End If
            Next
        End With

        Dim netheight As Double = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 6.0#
        ListTbl.Tables.Add(GrEntTbl.TextTable)

        ListTbl.Caption.Visible = False

        ListTbl.ScaleX = 1
        ListTbl.ScaleY = 1

        ' These run after the table is added and the scale is set, so the entity list and bounds
        ' include the table.
        ListTbl.UpdateEntitiesList()
        ListTbl.ComputeBounds()
        With ListView
            .MemberType = MemberTypes.SubModel
            .ViewType = MemberDetViewTypes.Table
            .View2D = ListTbl
            .IsCurrent = True
        End With

        Return ListView

    End Function

    ''' <summary>
    ''' Returns a 1-based array in which row 0 and column 0 stay Nothing. With two alive drawings
    ''' the array is ReDim'd to (3, 5), data fills rows 1 and 2, and row 3 stays empty.
    ''' </summary>
    Public Function GetListTable(Optional ByVal inIncludeSrNo As Boolean = True) As String(,)
        Dim NoRows As Integer = Me.AliveCount + 1, NoCols As Integer = 5, redcond As Integer = 0
        Dim outArr(,) As String
        ' With the serial column, column 1 holds the running count. Without it, the caption
        ' through the remarks move left into columns 1 to 4 and the array has one column fewer.
        If inIncludeSrNo Then
            ReDim outArr(NoRows, NoCols)
            For i As Integer = 0 To Me.Count - 1
                If Me(i).Alive = True Then
                    redcond += 1
                    outArr(redcond, 1) = redcond.ToString()
                    outArr(redcond, 2) = Me(i).Caption
                    outArr(redcond, 3) = Me(i).DrawingNo
                    outArr(redcond, 4) = Me(i).RevisionID
                    outArr(redcond, 5) = Me(i).Remarks
                End If
            Next
        Else
            ReDim outArr(NoRows, 4)
            For i As Integer = 0 To Me.Count - 1
                If Me(i).Alive = True Then
                    redcond += 1
                    outArr(redcond, 1) = Me(i).Caption
                    outArr(redcond, 2) = Me(i).DrawingNo
                    outArr(redcond, 3) = Me(i).RevisionID
                    outArr(redcond, 4) = Me(i).Remarks
                End If
            Next
        End If

        Return outArr

    End Function

    ''' <summary>
    ''' Builds a single-column, 23-row table that fills the drawing's net area inside fixed margins.
    ''' It carries a logo, a title block, and notice text set in black and then red, with every grid
    ''' line hidden.
    ''' </summary>
    Public Function GenerateCoverSheetView(ByVal inDrg As cDrawing) As cGrView2D

        Dim CoverNoteView As New cGrView2D
        Dim CoverNoteTable As sView2D
        CoverNoteTable = New sView2D("Cover Note")

        Dim drwarea As sRectangle2D = inDrg.GetNetArea
        Dim Margins As New sMargins2D(0.2, 0.1, 0.2, 0.1, False)

        Dim icount As Integer
        ' The average size is taken before the margins are applied, so the text scale follows the
        ' full net area. Only the table size uses the reduced area.
        Dim avgsize As Double = ((drwarea.Width + drwarea.Height) / 2)
        drwarea.AdjustByMargins(Margins)
        Dim Width As Double = drwarea.Width
        Dim Height As Double = drwarea.Height
        ' Font sizes scale linearly with the sheet: a 60 by 20 area averages 40, giving factor
        ' 3.5. The title then gets 24 × 3.5 = 84, black notice rows 42 and red rows 31.5.
        Dim factor As Double = 3.5 * (avgsize / 40)
        Dim GrEntTbl As cGrEntTable

        Dim LogoFile As String = cAppDet.PrefMain.Drg.Setup.LogoFile

        GrEntTbl = New cGrEntTable(0.0#, 0.0#, Width, Height, 23, 1, True, True, True)
        GrEntTbl.HeaderLines = 1

        With GrEntTbl
            .Caption = ""
            .BorderFormat = New sDrawProperties(Color.Black, 1, Color.White, False)
            .DefineColumn(1, 1, "", HorAlignTypes.Mid)
            .DefineRow(1, 1.0#, VerAlignTypes.Mid, "")
            .DefineRow(2, 1.5, VerAlignTypes.Mid, "SAFE v12.0.0")
            .DefineRow(3, 2.0, VerAlignTypes.Mid, "SCHEMATIC DESIGN DRAWINGS")
            .DefineRow(4, 0.5, VerAlignTypes.Mid, "THESE DRAWINGS HAVE BEEN AUTOMATICALLY GENERATED BASED ON CALCULATED")
            .DefineRow(5, 0.5, VerAlignTypes.Mid, "STRENGTH REQUIREMENTS. THEY REPRESENT THE DESIGN OUTPUT IN SCHEMATIC FORM AND")
            .DefineRow(6, 0.5, VerAlignTypes.Mid, "ARE NOT INTENDED FOR CONSTRUCTION. ALL DETAILS SHOULD BE REVIEWED FOR")
            .DefineRow(7, 0.5, VerAlignTypes.Mid, "COMPLIANCE WITH LOCAL DETAILING CODES AND REQUIREMENTS.")
            .DefineRow(8, 0.5, VerAlignTypes.Mid, "")
            .DefineRow(9, 0.5, VerAlignTypes.Mid, "")
            .DefineRow(10, 0.25, VerAlignTypes.Mid, "_____________________")
            .DefineRow(11, 0.25, VerAlignTypes.Mid, "")
            .DefineRow(12, 0.25, VerAlignTypes.Mid, "THESE DRAWINGS HAVE BEEN AUTOMATICALLY GENERATED FROM INFORMATION THAT IS BASED ONLY ON")
            .DefineRow(13, 0.25, VerAlignTypes.Mid, "CALCULATED STRENGTH REQUIREMENTS. THE DRAWING SHEETS ARE A REPRESENTATION OF THE DESIGN OUTPUT ")
            .DefineRow(14, 0.25, VerAlignTypes.Mid, "IN A SCHEMATIC FORM AND ARE NOT FOR CONSTRUCTION. ALL DETAILS SHOULD BE REVIEWED FOR COMPLIANCE")
            .DefineRow(15, 0.25, VerAlignTypes.Mid, "WITH LOCAL DETAILING CODES AND OTHER REQUIREMENTS.")
            .DefineRow(16, 0.5, VerAlignTypes.Mid, "")
            .DefineRow(17, 0.25, VerAlignTypes.Mid, "THE INFORMATION ON THESE DRAWINGS MUST BE CHECKED BY A QUALIFIED AND EXPERIENCED ENGINEER. THE")
            .DefineRow(18, 0.25, VerAlignTypes.Mid, "ENGINEER MUST INDEPENDENTLY VERIFY THE RESULTS AND TAKE PROFESSIONAL RESPONSIBILITY FOR THE")
            .DefineRow(19, 0.25, VerAlignTypes.Mid, "FINAL INFORMATION THAT IS PRESENTED.")
            .DefineRow(20, 0.25, VerAlignTypes.Mid, "")
            .DefineRow(21, 0.25, VerAlignTypes.Mid, "CONSIDERABLE TIME, EFFORT AND EXPENSE HAVE GONE INTO THE DEVELOPMENT AND TESTING OF THIS")
            .DefineRow(22, 0.25, VerAlignTypes.Mid, "SOFTWARE. HOWEVER, THE USER ACCEPTS AND UNDERSTANDS THAT NO WARRANTY IS EXPRESSED OR IMPLIED BY")
            .DefineRow(23, 0.25, VerAlignTypes.Mid, "THE DEVELOPERS OR THE DISTRIBUTORS ON THE ACCURACY OR THE RELIABILITY OF THIS PRODUCT. ")
            .CellIDName(2, 1) = "Project"
            .SetRowFormat(2, Color.Black, Color.White, 18 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(3, Color.Black, Color.White, 24 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(4, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(5, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(6, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(7, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(8, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(9, Color.Black, Color.White, 12 * factor, True, False, VerAlignTypes.Mid, False)
            .SetRowFormat(10, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(11, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(12, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(13, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(14, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(15, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(16, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(17, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(18, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(19, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(20, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(21, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(22, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetRowFormat(23, Color.Red, Color.White, 9 * factor, False, False, VerAlignTypes.Mid, False)
            .SetHGridFormat(Color.White, False)
            .SetCellImage(LogoFile, 1, 1, 2, 2)

            ' Line hiding is done on the local TxTbl and assigned back through TextTable, so the
            ' change reaches the table even if the property hands out a copy.
            Dim RowNo As Integer, ColNo As Integer, TxTbl As sTextTable
            TxTbl = GrEntTbl.TextTable
            For ColNo = 1 To TxTbl.NCols
                TxTbl.Cols(ColNo).NoLine = True
            Next
            For RowNo = 1 To TxTbl.NRows
                TxTbl.Rows(RowNo).NoLine = True
            Next
            GrEntTbl.TextTable = TxTbl


            ' The table is added only after the write-back, so the view gets the version with the
            ' lines hidden.
            CoverNoteTable.Tables.Add(GrEntTbl.TextTable)

            CoverNoteTable.Caption.Visible = False

            CoverNoteTable.ScaleX = 1
            CoverNoteTable.ScaleY = 1

            CoverNoteTable.UpdateEntitiesList()
            CoverNoteTable.ComputeBounds()
            With CoverNoteView
                .MemberType = MemberTypes.SubModel
                .ViewType = MemberDetViewTypes.Table
                .View2D = CoverNoteTable
                .IsCurrent = True
            End With
        End With

        Return CoverNoteView

    End Function

    ''' <summary>
    ''' Writes a Drawings node holding DrawingCount, taken from AliveCount, and then one child block
    ''' per alive drawing, each indented one tab deeper than the node.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim icount As Integer
        Dim icount1 As Integer = Me.Count - 1, icount2 As Integer = Me.AliveCount
        inFile.WriteNodeStart("Drawings", inTabs)
        inFile.WriteValueLine("DrawingCount", icount2, inTabs + 1)
        For icount = 0 To icount1
            If Me(icount).Alive Then
                ' An exception from one drawing is passed on, so the caller knows the save
                ' failed.
                Try
                    Me(icount).WriteToXML(inFile, inTabs + 1)
                Catch ex As Exception
                    Throw
                End Try
            End If
        Next
        inFile.WriteNodeEnd("Drawings", inTabs)

    End Function
    ''' <summary>
    ''' Reads lines until "/Drawings", the caller's end tag or the end of the file, whichever comes
    ''' first. Tags other than Drawing, including the DrawingCount line, are skipped.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tmpDrg As cDrawing
        Do Until inFile.EOF()
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Drawing"
                    ' Each drawing starts from the application's drawing setup and then reads its
                    ' own block up to "/Drawing". Add then replaces its IDName with the next
                    ' number, so saved IDNames are not kept.
                    tmpDrg = New cDrawing("New", cAppDet.PrefMain.Drg.Setup)
                    tmpDrg.ReadFromXML(inFile, "/Drawing")
                    Me.Add(tmpDrg)
                Case "/Drawings"
                    Exit Do
                Case inEndTag
                    Exit Do
            End Select
        Loop

    End Function


End Class
