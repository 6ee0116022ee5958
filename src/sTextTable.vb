Option Compare Text

''' <summary>
''' A table of texts laid out in Border (drawing units, X1/Y1 the lower-left corner). Rows and Cols
''' (1-based) carry relative heights and widths: the row heights are shared out over the border
''' height from the top down, the column widths over its width from the left. Text(r, c) holds the
''' cell texts; a cell with NCols or NRows above 1 spans that many cells. Each drawing places the
''' table through TransLocal (its offset and scale, in the grid units of a title block; the
''' constructor puts the table's position there) and then TransGlobal (scale and offset of the
''' owning entity), and leaves the resulting boundary coordinates in
''' ColXCords (left to right, NCols + 1 values) and RowYCords (top down, NRows + 1 values).
''' HeaderLines rows head every part made by SplitEqually. BorderSides has one "1"/"0" per border
''' side: left, top, right, bottom.
''' </summary>
Public Structure sTextTable
    Implements iGraphicEntity2D

    ''' <summary>
    ''' Identifies the table in CompareTo; it is written and read back as the IDName value line.
    ''' </summary>
    Public IDName As String
    Public Caption As String
    Public Tag As String
    Public DispTag As String
    Public XMLTag As String
    ''' <summary>
    ''' Rectangle in the table's own coordinates, before TransLocal and TransGlobal are applied;
    ''' Move, Scale and the flips change it directly while the transforms stay.
    ''' </summary>
    Public Border As sRectangle2D
    ''' <summary>
    ''' BorderSide reads one character per side; a missing character counts as shown, so a short or
    ''' empty string still draws the remaining sides.
    ''' </summary>
    Public BorderSides As String
    ''' <summary>
    ''' Index 0 is a placeholder: NRows is the upper bound, so ReDim Rows(0) means no rows, and
    ''' every loop over rows starts at 1.
    ''' </summary>
    Public Rows() As sTableRow
    ''' <summary>
    ''' Same 1-based rule as Rows; NCols is the upper bound.
    ''' </summary>
    Public Cols() As sTableCol
    ''' <summary>
    ''' Cell (r, c) for r in 1..NRows and c in 1..NCols; row 0 and column 0 stay unused. Resize and
    ''' EnsureCells keep its bounds at least the row and column counts.
    ''' </summary>
    Public Text(,) As sCellText
    Public BorderFmt As sDrawProperties
    Public HGridFmt As sDrawProperties
    Public VGridFmt As sDrawProperties
    ''' <summary>
    ''' Leading rows repeated at the top of each part by SplitEqually, which clamps the count to
    ''' 0..NRows.
    ''' </summary>
    Public HeaderLines As Integer
    ''' <summary>
    ''' When set, texts given through DefineRow and CellText get AllCaps, and GetCellTextBox forces
    ''' capitals on every cell it builds.
    ''' </summary>
    Public AllCap As Boolean
    ''' <summary>
    ''' Read by GetCellTextBox, which then shrinks a cell's font until the text fits the cell.
    ''' </summary>
    Public ScaleFontToFit As Boolean
    Public Alive As Boolean
    Public Selected As Boolean
    ''' <summary>
    ''' Applied after TransLocal; a scale of 0 in either transform counts as 1 (ScaleOf).
    ''' </summary>
    Public TransGlobal As sTransforms2D
    Public TransLocal As sTransforms2D
    Public CellViews As sCellViews2D
    ''' <summary>
    ''' Filled by ComputeLayout in drawing units: entry c is the left edge of column c and entry
    ''' NCols + 1 the right edge of the last column. The values only change when ComputeLayout runs
    ''' again.
    ''' </summary>
    Public ColXCords() As Double
    ''' <summary>
    ''' Entry r is the top edge of row r and entry NRows + 1 the bottom edge of the table; with
    ''' positive Y scales the values fall from first to last.
    ''' </summary>
    Public RowYCords() As Double
    ''' <summary>
    ''' Only stored and returned through Edited; nothing in this structure sets it.
    ''' </summary>
    Private myEdited As Boolean
    Private myArrowStart As sArrowHead
    Private myArrowEnd As sArrowHead

#Region " Constructors "
    ''' <summary>
    ''' An inRows by inCols table in the rectangle inX0, inY0, inW, inH with equal rows and
    ''' columns; the border and the grid lines are shown as asked. The border starts at its own
    ''' origin and inX0, inY0 become the local offset, which a title block replaces with its grid
    ''' position.
    ''' </summary>
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, _
                   ByVal inRows As Integer, ByVal inCols As Integer, _
                   ByVal inShowBorder As Boolean, ByVal inShowHGrid As Boolean, ByVal inShowVGrid As Boolean, _
                   Optional ByVal inBorderSides As String = "1111")
        ' The border starts at its own origin so the whole position lives in TransLocal; ToDrawing
        ' adds inX0, inY0 before scaling.
        Border = New sRectangle2D(0, 0, inW, inH)
        TransLocal.Dx = inX0 : TransLocal.Sx = 1
        TransLocal.Dy = inY0 : TransLocal.Sy = 1
        BorderSides = inBorderSides
        ' Border lines get width 2 and grid lines width 1, all black; each is shown only as asked.
        BorderFmt = New sDrawProperties(Color.Black, 2)
        BorderFmt.Visible = inShowBorder
        HGridFmt = New sDrawProperties(Color.Black, 1)
        HGridFmt.Visible = inShowHGrid
        VGridFmt = New sDrawProperties(Color.Black, 1)
        VGridFmt.Visible = inShowVGrid
        ' Bound 0 means an empty table; Resize then grows it to inRows by inCols and fills in
        ' weights, IDs and default cell formats.
        ReDim Rows(0)
        ReDim Cols(0)
        ReDim Text(0, 0)
        Call Resize(inRows, inCols)
        Alive = True
        XMLTag = "TextTable"
        IDName = ""
        Caption = ""
        Tag = ""
        DispTag = ""
        ' Starts with no cell views; AddCellView appends to it.
        CellViews = New sCellViews2D(0)
    End Sub
#End Region

#Region " Size "
    Public Function NRows() As Integer
        ' A missing array counts as no rows rather than raising.
        If Rows Is Nothing Then Return 0
        ' The upper bound is the count because index 0 is not a row.
        Return Rows.GetUpperBound(0)
    End Function

    Public Function NCols() As Integer
        ' Same rule for columns: a missing array is 0, otherwise the upper bound.
        If Cols Is Nothing Then Return 0
        Return Cols.GetUpperBound(0)
    End Function

    ''' <summary>
    ''' A cell's text properties as a new cell gets them.
    ''' </summary>
    Private Shared Function DefaultCellFormat() As sTextProperties
        ' Black Arial at relative size 8; Resize and GetCellTextBox use it for any cell without a
        ' font name.
        Return New sTextProperties(Color.Black, "Arial", 8)
    End Function

    ''' <summary>
    ''' Grows (never shrinks) the table to at least inRows by inCols, keeping the cells it has. New
    ''' rows and columns get weight 1 and new cells the default format.
    ''' </summary>
    Public Sub Resize(ByVal inRows As Integer, ByVal inCols As Integer)
        ' Resize only grows: asked for 2 rows on a 3-row table, tR stays 3.
        Dim tOldR As Integer = NRows(), tOldC As Integer = NCols()
        Dim tR As Integer = Math.Max(inRows, tOldR), tC As Integer = Math.Max(inCols, tOldC)
        ' Lets Resize run on a structure whose arrays were never created.
        If Rows Is Nothing Then ReDim Rows(0)
        If Cols Is Nothing Then ReDim Cols(0)
        ReDim Preserve Rows(tR)
        ReDim Preserve Cols(tC)
        For r As Integer = 1 To tR
            ' Weights of 0 are raised to 1 on every Resize, so new rows get weight 1 and a 0
            ' weight does not survive a later Resize.
            If Rows(r).Height = 0 Then Rows(r).Height = 1
            ' IDs are filled only where still 0, so IDs read from a file or set by DefineRow are
            ' kept.
            If Rows(r).RowID = 0 Then Rows(r).RowID = r
        Next
        For c As Integer = 1 To tC
            If Cols(c).Width = 0 Then Cols(c).Width = 1
            If Cols(c).ColID = 0 Then Cols(c).ColID = c
        Next
        ' A new array is built because ReDim Preserve can only change the last dimension of a
        ' two-dimensional array; old cells are copied in by position.
        Dim tNew(tR, tC) As sCellText
        For r As Integer = 1 To tR
            For c As Integer = 1 To tC
                ' Only cells inside the old bounds are copied; the rest start as default sCellText
                ' values.
                If Text IsNot Nothing AndAlso r <= Text.GetUpperBound(0) AndAlso c <= Text.GetUpperBound(1) Then
                    tNew(r, c) = Text(r, c)
                End If
                ' A cell with no font name counts as unformatted and gets the default format; a
                ' cell that has a font keeps its whole format.
                If tNew(r, c).Fmt.FontName = "" Then tNew(r, c).Fmt = DefaultCellFormat()
                ' Row and column IDs always follow the cell's position, whatever they held before.
                tNew(r, c).RowID = r
                tNew(r, c).ColID = c
                ' A span of 0 is read as a single cell.
                If tNew(r, c).NCols = 0 Then tNew(r, c).NCols = 1
                If tNew(r, c).NRows = 0 Then tNew(r, c).NRows = 1
            Next
        Next
        ' Text now has bounds (tR, tC), matching NRows and NCols.
        Text = tNew
    End Sub

    ''' <summary>
    ''' Sets row inID (growing the table when needed): its relative height, its vertical
    ''' alignment, and the texts of its cells from column 1 on.
    ''' </summary>
    Public Sub DefineRow(ByVal inID As Integer, ByVal inH As Double, ByVal inAlign As VerAlignTypes, ByVal ParamArray inTexts() As String)
        Dim tN As Integer = 0
        If inTexts IsNot Nothing Then tN = inTexts.Length
        ' Grows to at least inID rows and as many columns as texts were given; with no texts the
        ' column count stays. DefineRow(5, 2, Top, "a", "b", "c") on a 3 by 2 table gives 5 by 3.
        Call Resize(inID, tN)
        Rows(inID).RowID = inID
        Rows(inID).Height = inH
        Rows(inID).Align = inAlign
        For c As Integer = 1 To tN
            Text(inID, c).Text = inTexts(c - 1)
            ' The row's vertical alignment is copied into each cell that gets a text; cells past
            ' the last text keep their own.
            Text(inID, c).Fmt.VAlign = inAlign
            ' Capitals follow AllCap as it is at this call; changing AllCap later leaves this
            ' flag, though GetCellTextBox forces capitals while AllCap is set.
            Text(inID, c).Fmt.AllCaps = AllCap
        Next
    End Sub

    ''' <summary>
    ''' The text of the first cell whose IDName is inCellIDName, or of cell (inRow, inCol).
    ''' Setting writes every cell with that IDName, or the one cell.
    ''' </summary>
    Public Property CellText(ByVal inCellIDName As String) As String
        Get
            ' Rows or Cols may have been redimensioned without Text, so the cells are brought up
            ' to the counts before the search.
            Call EnsureCells()
            For r As Integer = 1 To NRows()
                For c As Integer = 1 To NCols()
                    ' Cells with an empty IDName never match, so asking for "" gives Nothing;
                    ' under Option Compare Text the match ignores case, and the search goes row by
                    ' row, left to right.
                    If Text(r, c).IDName <> "" AndAlso Text(r, c).IDName = inCellIDName Then Return Text(r, c).Text
                Next
            Next
            ' Nothing, not "", when no cell carries the name, so a caller can tell a missing name
            ' from an empty text.
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' Setting writes every cell with that name and sets its AllCaps from the table's
            ' AllCap.
            Call SetCellText(inCellIDName, value, AllCap)
        End Set
    End Property

    Public Property CellText(ByVal inRow As Integer, ByVal inCol As Integer) As String
        Get
            ' Out of range gives Nothing, and reading never grows the table.
            If inRow < 1 Or inRow > NRows() Or inCol < 1 Or inCol > NCols() Then Return Nothing
            Return Text(inRow, inCol).Text
        End Get
        Set(ByVal value As String)
            ' Setting grows the table so the cell exists: writing (7, 2) on a 5 by 3 table makes
            ' it 7 by 3.
            Call Resize(inRow, inCol)
            Text(inRow, inCol).Text = value
        End Set
    End Property

    Public Sub SetCellText(ByVal inCellIDName As String, ByVal inText As String, ByVal inAllCap As Boolean)
        Call EnsureCells()
        For r As Integer = 1 To NRows()
            For c As Integer = 1 To NCols()
                ' Every matching cell is written, so one name can feed several cells; no match
                ' leaves the table as it is.
                If Text(r, c).IDName <> "" AndAlso Text(r, c).IDName = inCellIDName Then
                    Text(r, c).Text = inText
                    Text(r, c).Fmt.AllCaps = inAllCap
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Puts inView, less the margins, into the cells inRow1..inRow2 by inCol1..inCol2.
    ''' </summary>
    Public Sub AddCellView(ByVal inRow1 As Integer, ByVal inRow2 As Integer, ByVal inCol1 As Integer, ByVal inCol2 As Integer, _
                           ByVal inView As sView2D, ByVal inMargins As sMargins2D)
        ' The view is stored with its cell range; its rectangle is worked out only when drawn or
        ' written, from the layout then, adjusted by inMargins (GetCellViewRectangle).
        Dim tCV As New sCellView2D(inRow1, inRow2, inCol1, inCol2, inView)
        tCV.Margins = inMargins
        CellViews.Add(tCV)
    End Sub

    ''' <summary>
    ''' Splits the table into inParts tables of about the same number of body rows, each headed by
    ''' the HeaderLines rows and as high as its rows' share of the border height.
    ''' </summary>
    Public Function SplitEqually(ByVal inParts As Integer) As sTextTables
        Dim tOut As sTextTables
        ReDim tOut.Tables(0)
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' A negative HeaderLines means no header; one larger than NRows makes every row a header.
        Dim tHead As Integer = Math.Min(Math.Max(HeaderLines, 0), tNR)
        Dim tBody As Integer = tNR - tHead
        ' Fewer than one part is treated as one.
        If inParts < 1 Then inParts = 1
        Dim tTotalH As Double = 0
        For r As Integer = 1 To tNR
            tTotalH += Rows(r).Height
        Next
        ' Keeps the height division below defined when all weights are 0.
        If tTotalH <= 0 Then tTotalH = 1
        ' Body rows per part, rounded up: 8 body rows in 3 parts gives 3, 3 and 2.
        Dim tPer As Integer = CInt(Math.Ceiling(tBody / inParts))
        Dim tStart As Integer = tHead + 1
        For p As Integer = 1 To inParts
            Dim tEnd As Integer = Math.Min(tStart + tPer - 1, tNR)
            ' Stops once the body rows run out, so 2 body rows in 5 parts make 2 tables. The first
            ' part is always made, and with no body rows it holds only the header.
            If tStart > tNR And p > 1 Then Exit For
            ' Sized for the header plus this part's body rows; index 0 stays unused like the
            ' table's own arrays.
            Dim tRowsIn(tHead + Math.Max(tEnd - tStart + 1, 0)) As Integer
            Dim tNIn As Integer = 0
            For r As Integer = 1 To tHead
                tNIn += 1
                tRowsIn(tNIn) = r
            Next
            For r As Integer = tStart To tEnd
                tNIn += 1
                tRowsIn(tNIn) = r
            Next
            ' Starts from a copy so formats, transforms and flags carry over; Rows, Cols, Text and
            ' CellViews are then replaced, so the parts share none of these with this table.
            Dim tPart As sTextTable = Me
            ReDim tPart.Rows(tNIn)
            Dim tText(tNIn, tNC) As sCellText
            Dim tH As Double = 0
            For i As Integer = 1 To tNIn
                tPart.Rows(i) = Rows(tRowsIn(i))
                ' Rows are renumbered from 1 in the part, and the cells' RowID with them.
                tPart.Rows(i).RowID = i
                tH += Rows(tRowsIn(i)).Height
                For c As Integer = 1 To tNC
                    tText(i, c) = Text(tRowsIn(i), c)
                    tText(i, c).RowID = i
                Next
            Next
            ' Cloned so changing one part's columns leaves the other parts and the source alone.
            tPart.Cols = CType(Cols.Clone, sTableCol())
            tPart.Text = tText
            ' Height in proportion to the rows' weights: weights summing to 10, part rows to 4 and
            ' a border 50 high give a part 20 high.
            tPart.Border.Height = Border.Height * tH / tTotalH
            ' Keeps the part's top edge at the source's top edge: in that example Y1 moves up by
            ' 50 - 20 = 30.
            tPart.Border.Y1 = Border.Y1 + Border.Height - tPart.Border.Height
            ' Cell views are not carried into the parts.
            tPart.CellViews = New sCellViews2D(0)
            tOut.Add(tPart)
            ' The next part begins after the last body row taken.
            tStart = tEnd + 1
        Next
        Return tOut
    End Function

    Public Function Duplicate() As sTextTable
        ' A copy of the structure would still point at this table's arrays; cloning each gives the
        ' duplicate its own, so growing or reassigning in one leaves the other alone. Array.Clone
        ' is shallow, so anything the elements refer to is still shared.
        Dim tD As sTextTable = Me
        If Rows IsNot Nothing Then tD.Rows = CType(Rows.Clone, sTableRow())
        If Cols IsNot Nothing Then tD.Cols = CType(Cols.Clone, sTableCol())
        If Text IsNot Nothing Then tD.Text = CType(Text.Clone, sCellText(,))
        If CellViews.Items IsNot Nothing Then tD.CellViews.Items = CType(CellViews.Items.Clone, sCellView2D())
        Return tD
    End Function
#End Region

#Region " Layout "
    Private Shared Function ScaleOf(ByVal inS As Double) As Double
        ' A scale left at 0 counts as 1, so a transform never set places the table unscaled
        ' instead of collapsing it onto its offset.
        If inS = 0 Then Return 1
        Return inS
    End Function

    ''' <summary>
    ''' Gives a table whose rows and columns were dimensioned directly a cell for each of them.
    ''' </summary>
    Private Sub EnsureCells()
        ' Text is rebuilt when it is missing or smaller than the counts in either direction; a
        ' larger Text is left as it is, since Resize never shrinks.
        If Text Is Nothing OrElse Text.GetUpperBound(0) < NRows() OrElse Text.GetUpperBound(1) < NCols() Then
            Call Resize(NRows(), NCols())
        End If
    End Sub

    ''' <summary>
    ''' Drawing coordinates of a point given in the table's own (border) coordinates: offset and
    ''' scaled by TransLocal, then scaled and offset by TransGlobal.
    ''' </summary>
    Public Function ToDrawing(ByVal inX As Double, ByVal inY As Double) As sPoint2D
        Dim tPt As sPoint2D
        ' Local offset first, then both scales, then the global offset: X 10 with local Dx 5,
        ' local Sx 2, global Sx 0 (read as 1) and global Dx 100 gives (10 + 5) * 2 * 1 + 100 =
        ' 130.
        tPt.X = (inX + TransLocal.Dx) * ScaleOf(TransLocal.Sx) * ScaleOf(TransGlobal.Sx) + TransGlobal.Dx
        tPt.Y = (inY + TransLocal.Dy) * ScaleOf(TransLocal.Sy) * ScaleOf(TransGlobal.Sy) + TransGlobal.Dy
        tPt.Alive = True
        Return tPt
    End Function

    ''' <summary>
    ''' Lays the rows and columns out over the border and fills ColXCords and RowYCords.
    ''' </summary>
    Public Sub ComputeLayout()
        ' Text is brought up to the counts before the coordinate arrays are sized from them.
        Call EnsureCells()
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        Dim tTotW As Double = 0, tTotH As Double = 0
        For c As Integer = 1 To tNC
            ' Negative weights count as 0, here and in the loops below.
            tTotW += Math.Max(Cols(c).Width, 0)
        Next
        For r As Integer = 1 To tNR
            tTotH += Math.Max(Rows(r).Height, 0)
        Next
        ' One entry more than columns or rows, for the closing edge; index 0 stays unused.
        ReDim ColXCords(tNC + 1)
        ReDim RowYCords(tNR + 1)
        Dim tAcc As Double = 0
        For c As Integer = 1 To tNC + 1
            Dim tX As Double = Border.X1
            ' Widths share the border width in proportion: weights 1, 2, 1 over a border from 0 to
            ' 40 give edges 0, 10, 30, 40. When every weight is 0 the columns get equal shares.
            If tTotW > 0 Then tX += Border.Width * tAcc / tTotW Else If tNC > 0 Then tX += Border.Width * (c - 1) / tNC
            ' X of the transform does not depend on the Y given, so 0 serves.
            ColXCords(c) = ToDrawing(tX, 0).X
            ' The weight is added after the edge is placed, so entry c sits at the sum of the
            ' widths before column c.
            If c <= tNC Then tAcc += Math.Max(Cols(c).Width, 0)
        Next
        tAcc = 0
        For r As Integer = 1 To tNR + 1
            ' Rows go from the top edge down: weights 1, 1, 2 over a border from 0 to 40 give
            ' edges 40, 30, 20, 0.
            Dim tY As Double = Border.Y1 + Border.Height
            If tTotH > 0 Then tY -= Border.Height * tAcc / tTotH Else If tNR > 0 Then tY -= Border.Height * (r - 1) / tNR
            ' As with columns, Y does not depend on the X given.
            RowYCords(r) = ToDrawing(0, tY).Y
            If r <= tNR Then tAcc += Math.Max(Rows(r).Height, 0)
        Next
    End Sub

    ''' <summary>
    ''' Drawing rectangle of cells inR1..inR2 by inC1..inC2 (clamped to the table), from the last
    ''' layout.
    ''' </summary>
    Public Function GetCellRectangle(ByVal inR1 As Integer, ByVal inR2 As Integer, ByVal inC1 As Integer, ByVal inC2 As Integer) As sRectangle2D
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' Indices are clamped into the table and the end is never before the start: rows 3 to 1
        ' give row 3 alone. It needs at least one row and one column and a computed layout.
        inR1 = Math.Max(1, Math.Min(inR1, tNR)) : inR2 = Math.Max(inR1, Math.Min(inR2, tNR))
        inC1 = Math.Max(1, Math.Min(inC1, tNC)) : inC2 = Math.Max(inC1, Math.Min(inC2, tNC))
        ' Y1 is the bottom edge of the last row and the height runs up to the top of the first, so
        ' with positive scales X1, Y1 is the lower-left corner.
        Return New sRectangle2D(ColXCords(inC1), RowYCords(inR2 + 1), ColXCords(inC2 + 1) - ColXCords(inC1), RowYCords(inR1) - RowYCords(inR2 + 1))
    End Function

    ''' <summary>
    ''' The text box of cell (inRow, inCol) as it is drawn: its text and format, placed in the cell
    ''' by the cell's (or else its column's and row's) alignment, and shrunk to fit the cell when
    ''' ScaleFontToFit is set. An empty text box for a cell outside the table.
    ''' </summary>
    Public Function GetCellTextBox(ByVal inRow As Integer, ByVal inCol As Integer) As sTextBox
        Dim tTB As New sTextBox("")
        ' A cell outside the table gives the empty text box without touching the layout.
        If inRow < 1 Or inRow > NRows() Or inCol < 1 Or inCol > NCols() Then Return tTB
        Call EnsureCells()
        ' The layout is recomputed when it is missing or its sizes no longer match the counts, as
        ' after Resize; otherwise the coordinates of the last ComputeLayout are used as they are.
        If ColXCords Is Nothing OrElse ColXCords.GetUpperBound(0) <> NCols() + 1 OrElse RowYCords.GetUpperBound(0) <> NRows() + 1 Then Call ComputeLayout()
        Dim tCell As sCellText = Text(inRow, inCol)
        ' The rectangle covers the span: a cell at (2, 3) with NCols 2 and NRows 1 takes columns 3
        ' and 4 of row 2.
        Dim tRect As sRectangle2D = GetCellRectangle(inRow, inRow + Math.Max(tCell.NRows, 1) - 1, inCol, inCol + Math.Max(tCell.NCols, 1) - 1)
        Dim tTP As sTextProperties = tCell.Fmt
        ' Unformatted cells are shown in the default format.
        If tTP.FontName = "" Then tTP = DefaultCellFormat()
        If AllCap Then tTP.AllCaps = True
        Dim tH As HorAlignTypes = tTP.HAlign
        ' A cell's own horizontal alignment wins; None or FullAuto hand the choice to the column,
        ' and the vertical choice below goes to the row the same way.
        If tH = HorAlignTypes.None Or tH = HorAlignTypes.FullAuto Then tH = Cols(inCol).Align
        Dim tV As VerAlignTypes = tTP.VAlign
        If tV = VerAlignTypes.None Or tV = VerAlignTypes.FullAuto Then tV = Rows(inRow).Align
        ' The inset from the cell edge is a quarter of the text height but at most a tenth of the
        ' cell width: text height 0.1 and cell width 0.2 give 0.02. Abs because a negative X scale
        ' makes the width negative.
        Dim tPad As Double = Math.Min(tTP.GetTextHeight * 0.25, Math.Abs(tRect.Width) * 0.1)
        Dim tPt As sPoint2D
        tPt.Alive = True
        ' The chosen alignment fixes the anchor point in the cell; the text's own alignment is
        ' then reset to say how the text lies around that anchor
        ' (sTextProperties.GetTextStartPoint).
        Select Case tH
            Case HorAlignTypes.Left, HorAlignTypes.OutLeft
                ' The text starts at the anchor, tPad in from the left edge.
                tPt.X = tRect.X1 + tPad : tTP.HAlign = HorAlignTypes.Left
            Case HorAlignTypes.Right, HorAlignTypes.OutRight
                ' The text ends at the anchor, tPad in from the right edge.
                tPt.X = tRect.X1 + tRect.Width - tPad : tTP.HAlign = HorAlignTypes.Right
            Case Else
                ' Mid, None and FullAuto centre the text on the cell's width.
                tPt.X = tRect.X1 + tRect.Width / 2 : tTP.HAlign = HorAlignTypes.Mid
        End Select
        ' The vertical text alignment is the reverse of the cell's: at the top edge the text must
        ' lie below its anchor, so it gets Bot, and at the bottom edge it gets Top.
        Select Case tV
            Case VerAlignTypes.Top, VerAlignTypes.OutTop
                ' Hangs below the top edge.
                tPt.Y = tRect.Y1 + tRect.Height - tPad : tTP.VAlign = VerAlignTypes.Bot
            Case VerAlignTypes.Bot, VerAlignTypes.Bottom, VerAlignTypes.Low, VerAlignTypes.OutBot
                ' Sits on the bottom edge.
                tPt.Y = tRect.Y1 + tPad : tTP.VAlign = VerAlignTypes.Top
            Case Else
                ' Anything else centres the text on the cell's height.
                tPt.Y = tRect.Y1 + tRect.Height / 2 : tTP.VAlign = VerAlignTypes.Mid
        End Select
        tTB = New sTextBox(tCell.Text, tPt, 0)
        tTB.IDName = tCell.IDName
        tTB.TextProps = tTP
        ' Only shrinks: the factor is the smallest of 1, 95% of the cell width over the text width
        ' and 90% of the cell height over the text height. Text 2 wide in a cell 1 wide gives
        ' 0.475, so size 8 becomes 3.8.
        If ScaleFontToFit And tCell.Text <> "" Then
            ' Measured on the text box's display text with the final format, capitals included
            ' when AllCaps is set.
            Dim tW As Double = tTP.GetTextWidth(tTB.GetDisplayText)
            Dim tF As Double = 1
            If tW > 0 Then tF = Math.Min(tF, 0.95 * Math.Abs(tRect.Width) / tW)
            If tTP.GetTextHeight > 0 Then tF = Math.Min(tF, 0.9 * Math.Abs(tRect.Height) / tTP.GetTextHeight)
            If tF < 1 And tF > 0 Then
                Dim tSize As Double = tTP.Size
                ' A size of 0 or less is shown as 8 (sTextProperties.EffectiveSize), so the
                ' scaling starts from 8 too.
                If tSize <= 0 Then tSize = 8
                tTB.TextProps.Size = tSize * tF
            End If
        End If
        ' The cell rectangle travels with the text box.
        tTB.Rectangle = tRect
        Return tTB
    End Function

    Private Function BorderSide(ByVal inIndex As Integer) As Boolean
        ' Sides are numbered 1 left, 2 top, 3 right, 4 bottom; only "0" hides one and positions
        ' past the end count as shown, so "10" hides just the top.
        If BorderSides Is Nothing OrElse BorderSides.Length < inIndex Then Return True
        Return BorderSides.Substring(inIndex - 1, 1) <> "0"
    End Function

    ''' <summary>
    ''' True when a spanning cell of row inRow covers the boundary before column inCol.
    ''' </summary>
    Private Function VLineCovered(ByVal inRow As Integer, ByVal inCol As Integer) As Boolean
        For c As Integer = 1 To inCol - 1
            ' A cell to the left whose span reaches inCol covers that boundary: (r, 2) with NCols
            ' 3 covers the lines before columns 3 and 4 but not 5.
            If c + Math.Max(Text(inRow, c).NCols, 1) - 1 >= inCol Then
                If Text(inRow, c).Text <> "" Or Text(inRow, c).NCols > 1 Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The lines of the table: grid lines first (skipping NoLine rows and columns and spanned
    ''' cells), then the border sides, each with its format.
    ''' </summary>
    Private Function GetTableLines() As sLines2D
        Dim tLines As New sLines2D(0)
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' Needs a computed layout; Draw2D and WriteToGraphicFile run ComputeLayout first.
        Dim tX1 As Double = ColXCords(1), tX2 As Double = ColXCords(tNC + 1)
        Dim tYTop As Double = RowYCords(1), tYBot As Double = RowYCords(tNR + 1)
        If HGridFmt.Visible Then
            For r As Integer = 2 To tNR
                ' A row's NoLine hides the line under it; horizontal lines always run the full
                ' table width, so row spans do not break them.
                If Not Rows(r - 1).NoLine Then tLines.Add(MakeLine(tX1, RowYCords(r), tX2, RowYCords(r), HGridFmt))
            Next
        End If
        If VGridFmt.Visible Then
            For c As Integer = 2 To tNC
                If Not Cols(c - 1).NoLine Then
                    For r As Integer = 1 To tNR
                        ' Vertical lines go one row segment at a time so a spanning cell drops
                        ' only its own segments; a column's NoLine hides the line on its right.
                        If Not VLineCovered(r, c) Then tLines.Add(MakeLine(ColXCords(c), RowYCords(r), ColXCords(c), RowYCords(r + 1), VGridFmt))
                    Next
                End If
            Next
        End If
        ' The border lines need both Visible and Outlined; a border fill comes from GetFills.
        If BorderFmt.Visible And BorderFmt.Outlined Then
            ' Left side bottom to top, then top, right and bottom, going round the table.
            If BorderSide(1) Then tLines.Add(MakeLine(tX1, tYBot, tX1, tYTop, BorderFmt))
            If BorderSide(2) Then tLines.Add(MakeLine(tX1, tYTop, tX2, tYTop, BorderFmt))
            If BorderSide(3) Then tLines.Add(MakeLine(tX2, tYTop, tX2, tYBot, BorderFmt))
            If BorderSide(4) Then tLines.Add(MakeLine(tX2, tYBot, tX1, tYBot, BorderFmt))
        End If
        Return tLines
    End Function

    Private Function MakeLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, ByVal inFmt As sDrawProperties) As sLine2D
        Dim tL As sLine2D
        tL.Pt1.X = inX1 : tL.Pt1.Y = inY1
        tL.Pt2.X = inX2 : tL.Pt2.Y = inY2
        tL.DrawProps = inFmt
        ' Each line takes the table's DispTag, so it belongs to the same display tag as the table.
        tL.DispTag = DispTag
        tL.Alive = True
        tL.XMLTag = "Line2D"
        Return tL
    End Function

    ''' <summary>
    ''' The filled areas of the table: the border, then filled rows and columns, each with its fill
    ''' colour and transparency as the rectangle's draw properties.
    ''' </summary>
    Private Function GetFills() As sRectangles2D
        Dim tFills As New sRectangles2D(0)
        Dim tRect As sRectangle2D
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' Returns before GetCellRectangle, which needs at least one row and one column.
        If tNR = 0 Or tNC = 0 Then Return tFills
        If BorderFmt.Visible And BorderFmt.Filled Then
            ' The border fill covers all cells and comes first, so row and column fills are
            ' painted over it.
            tRect = GetCellRectangle(1, tNR, 1, tNC)
            tRect.DrawProps = BorderFmt
            tFills.Add(tRect)
        End If
        For r As Integer = 1 To tNR
            If Rows(r).Filled Then
                tRect = GetCellRectangle(r, r, 1, tNC)
                ' Row fills come before column fills, so where both are set the column colour is
                ' painted last.
                tRect.DrawProps = New sDrawProperties(Rows(r).FillColor, 1, Rows(r).FillColor, True, False)
                tRect.DrawProps.Transparancy = Rows(r).Transparancy
                tFills.Add(tRect)
            End If
        Next
        For c As Integer = 1 To tNC
            If Cols(c).Filled Then
                tRect = GetCellRectangle(1, tNR, c, c)
                tRect.DrawProps = New sDrawProperties(Cols(c).FillColor, 1, Cols(c).FillColor, True, False)
                tRect.DrawProps.Transparancy = Cols(c).Transparancy
                tFills.Add(tRect)
            End If
        Next
        Return tFills
    End Function

    Private Function GetCellViewRectangle(ByVal inCV As sCellView2D) As sRectangle2D
        Dim tRect As sRectangle2D = GetCellRectangle(inCV.Row1, inCV.Row2, inCV.Col1, inCV.Col2)
        ' The rectangle of the view's cell range from the current layout, adjusted by the view's
        ' margins.
        tRect.AdjustByMargins(inCV.Margins)
        Return tRect
    End Function
#End Region

#Region " Drawing "
    ''' <summary>
    ''' Draws fills, lines, cell texts and cell views (images or scaled views) of the table.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        ' A dead table, as after Clip, draws nothing and reports False.
        If Not Alive Then Return False
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' The layout is recomputed on every draw so ColXCords and RowYCords follow the current
        ' border and transforms; it runs before the empty check.
        Call ComputeLayout()
        If tNR = 0 Or tNC = 0 Then Return False
        Dim tFills As sRectangles2D = GetFills()
        ' Order matters: fills, then lines, then texts, then views, each painted over what came
        ' before.
        For i As Integer = 1 To tFills.Count
            Dim tBrush As Brush = tFills.Items(i).DrawProps.GetBrush
            inPaper.FillRectangle(tBrush, inViewer.DeviceRectFromRect2D(tFills.Items(i)))
            ' The brush is released as soon as its rectangle is filled.
            tBrush.Dispose()
        Next
        Dim tLines As sLines2D = GetTableLines()
        For i As Integer = 1 To tLines.Count
            inViewer.DrawLine(inPaper, tLines(i))
        Next
        For r As Integer = 1 To tNR
            For c As Integer = 1 To tNC
                ' Empty cells are skipped; a cell covered by a neighbour's span still draws if it
                ' holds text.
                If Text(r, c).Text <> "" Then
                    GetCellTextBox(r, c).Draw2D(inPaper, inViewer)
                End If
            Next
        Next
        For i As Integer = 1 To CellViews.Count
            Dim tRect As sRectangle2D = GetCellViewRectangle(CellViews.Items(i))
            ' An image is drawn into the rectangle; any other view is first fitted to the
            ' rectangle, on each draw, and then drawn.
            If CellViews.Items(i).ImageFile <> "" Then
                CellViews.Items(i).DrawImage(tRect, inPaper, inViewer)
            Else
                CellViews.Items(i).ScaleToFitRectangle(tRect, True)
                CellViews.Items(i).Draw2D(inPaper, inViewer)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the same fills, lines, texts and cell views to a drawing file.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        ' A dead table writes nothing but still reports OK.
        If Not Alive Then Return FunctionResponse.OK
        Dim tNR As Integer = NRows(), tNC As Integer = NCols()
        ' As in Draw2D, the layout is recomputed before anything is written.
        Call ComputeLayout()
        If tNR = 0 Or tNC = 0 Then Return FunctionResponse.OK
        Dim tFills As sRectangles2D = GetFills()
        For i As Integer = 1 To tFills.Count
            With tFills.Items(i)
                ' Each fill goes out as its two opposite corners.
                inGRF.WriteRectangle(.DrawProps, .X1, .Y1, .X1 + .Width, .Y1 + .Height)
            End With
        Next
        Dim tLines As sLines2D = GetTableLines()
        For i As Integer = 1 To tLines.Count
            inGRF.WriteLine2D(tLines(i))
        Next
        For r As Integer = 1 To tNR
            For c As Integer = 1 To tNC
                If Text(r, c).Text <> "" Then
                    Dim tTB As sTextBox = GetCellTextBox(r, c)
                    ' Text boxes take the table's DispTag before writing, as the lines do in
                    ' MakeLine.
                    tTB.DispTag = DispTag
                    inGRF.WriteTextBox2D(tTB)
                End If
            Next
        Next
        For i As Integer = 1 To CellViews.Count
            ' Only views without an image file are written; images are left out of the drawing
            ' file.
            If CellViews.Items(i).ImageFile = "" Then
                CellViews.Items(i).ScaleToFitRectangle(GetCellViewRectangle(CellViews.Items(i)), True)
                ' A view whose X scale is still 0 after fitting is not written.
                If CellViews.Items(i).View2D.ScaleX <> 0 Then CellViews.Items(i).View2D.WriteToGraphicFile(inGRF)
            End If
        Next
        Return FunctionResponse.OK
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        ' Returns None; nothing is read.
        Return FunctionResponse.None
    End Function
#End Region

#Region " Interface properties "
    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        ' The type name other code can test for.
        Return "sTextTable"
    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(ByVal value As Boolean)
            Alive = value
        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Return myEdited
        End Get
        Set(ByVal value As Boolean)
            myEdited = value
        End Set
    End Property

    Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal value As String)
            Tag = value
        End Set
    End Property

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return DispTag
        End Get
        Set(ByVal value As String)
            DispTag = value
        End Set
    End Property

    ''' <summary>
    ''' The border format.
    ''' </summary>
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            ' The border format stands for the table; the grid formats are reached through
            ' HGridFmt and VGridFmt.
            Return BorderFmt
        End Get
        Set(ByVal value As sDrawProperties)
            BorderFmt = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the format of cell (1, 1); setting gives every cell the format, keeping each cell's
    ''' alignment.
    ''' </summary>
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            ' Cell (1, 1) stands for the whole table; an empty table reports the default format.
            If NRows() > 0 And NCols() > 0 Then Return Text(1, 1).Fmt
            Return DefaultCellFormat()
        End Get
        Set(ByVal value As sTextProperties)
            For r As Integer = 1 To NRows()
                For c As Integer = 1 To NCols()
                    ' Each cell keeps its own alignment, which DefineRow and GetCellTextBox work
                    ' with per cell, while the rest of the format becomes the same for all.
                    Dim tH As HorAlignTypes = Text(r, c).Fmt.HAlign
                    Dim tV As VerAlignTypes = Text(r, c).Fmt.VAlign
                    Text(r, c).Fmt = value
                    Text(r, c).Fmt.HAlign = tH
                    Text(r, c).Fmt.VAlign = tV
                Next
            Next
        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return myArrowStart
        End Get
        Set(ByVal value As sArrowHead)
            myArrowStart = value
        End Set
    End Property

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            Return myArrowEnd
        End Get
        Set(ByVal value As sArrowHead)
            myArrowEnd = value
        End Set
    End Property
#End Region

#Region " Bounds and selection "
    Private Function DrawingBorder() As sRectangle2D
        Dim tP1 As sPoint2D = ToDrawing(Border.X1, Border.Y1)
        Dim tP2 As sPoint2D = ToDrawing(Border.X1 + Border.Width, Border.Y1 + Border.Height)
        ' Min and Abs give positive width and height even when a negative scale swaps the corners.
        Return New sRectangle2D(Math.Min(tP1.X, tP2.X), Math.Min(tP1.Y, tP2.Y), Math.Abs(tP2.X - tP1.X), Math.Abs(tP2.Y - tP1.Y))
    End Function

    ''' <summary>
    ''' Bounds come from the border alone, whether or not the table is alive; UpdateBounds skips
    ''' dead tables.
    ''' </summary>
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        Dim tR As sRectangle2D = DrawingBorder()
        Dim tB As New sBounds2D(0)
        tB.MinX = tR.X1 : tB.MinY = tR.Y1 : tB.MaxX = tR.X1 + tR.Width : tB.MaxY = tR.Y1 + tR.Height
        Return tB
    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        If Not Alive Then Exit Sub
        DrawingBorder().UpdateBounds(inBound)
    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        Dim tR As sRectangle2D = DrawingBorder()
        ' Edges count as inside. Only ever sets Selected; a miss leaves it as it was.
        If inX >= tR.X1 And inX <= tR.X1 + tR.Width And inY >= tR.Y1 And inY <= tR.Y1 + tR.Height Then
            Selected = True
            Return True
        End If
        Return False
    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        Dim tR As sRectangle2D = DrawingBorder()
        ' The whole drawing border is tested with inRect's CheckInsideRectangle; a match sets
        ' Selected.
        If inRect.CheckInsideRectangle(tR.X1, tR.Y1, tR.X1 + tR.Width, tR.Y1 + tR.Height) Then
            Selected = True
            Return True
        End If
        Return False
    End Function
#End Region

#Region " Transforms "
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        ' The drawing-space move is divided by both scales so that ToDrawing multiplies them back:
        ' with scales 2 and 1, a move of 10 shifts the border by 5 and the drawn table by 10.
        Border.Move(inDx / (ScaleOf(TransLocal.Sx) * ScaleOf(TransGlobal.Sx)), inDy / (ScaleOf(TransLocal.Sy) * ScaleOf(TransGlobal.Sy)))
    End Sub

    ''' <summary>
    ''' Tables stay upright: only the corner turns about the origin.
    ''' </summary>
    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        ' Only the lower-left corner in drawing space is turned; the table is then moved so that
        ' corner lands on the turned point, keeping its size and staying upright.
        Dim tPt As sPoint2D = ToDrawing(Border.X1, Border.Y1)
        Dim tNew As sPoint2D = tPt
        tNew.Rotate(inAngle)
        Call Move(tNew.X - tPt.X, tNew.Y - tPt.Y)
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        Dim tPt As sPoint2D = ToDrawing(Border.X1, Border.Y1)
        Dim tNew As sPoint2D = tPt
        ' As in the other overload, the corner is turned by sPoint2D.Rotate with the given values
        ' and the table follows it.
        tNew.Rotate(inCX, inCY)
        Call Move(tNew.X - tPt.X, tNew.Y - tPt.Y)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        ' Scales the border in its own coordinates; the transforms stay as they are.
        Border.Scale(inDx, inDy)
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        Dim tR As sRectangle2D = DrawingBorder()
        Dim tSx As Double = 1, tSy As Double = 1
        ' Ratios of target to current drawing size; a border of zero size keeps ratio 1 on that
        ' axis.
        If tR.Width > 0 Then tSx = inRect.Width / tR.Width
        If tR.Height > 0 Then tSy = inRect.Height / tR.Height
        If inKeepAspect Then
            ' Keeping the aspect takes the smaller ratio: a 20 by 10 border into a 10 by 10
            ' rectangle gives 0.5 both ways, so 10 by 5.
            tSx = Math.Min(tSx, tSy) : tSy = tSx
        End If
        ' The ratio is measured in drawing units but applies to the border's own size unchanged,
        ' since the transforms only scale and shift.
        Border.Width *= tSx
        Border.Height *= tSy
        tR = DrawingBorder()
        ' The border is measured again after resizing and its lower-left corner moved onto
        ' inRect's corner.
        Call Move(inRect.X1 - tR.X1, inRect.Y1 - tR.Y1)
    End Sub

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Select Case inAxis
            Case FlipAxisTypes.GlobalX
                ' Mirrors in the table's own coordinates about its local X axis, keeping a
                ' positive height: a border from 2 to 5 goes to -5 to -2. The transforms are not
                ' mirrored.
                Border.Y1 = -(Border.Y1 + Border.Height)
            Case FlipAxisTypes.GlobalY
                ' The same about the local Y axis: a border from 2 to 5 in X goes to -5 to -2.
                Border.X1 = -(Border.X1 + Border.Width)
        End Select
    End Sub

    ''' <summary>
    ''' Moves the table so its centre is reflected about inLine; the table itself stays upright.
    ''' </summary>
    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Dim tR As sRectangle2D = DrawingBorder()
        Dim tCx As Double = tR.X1 + tR.Width / 2, tCy As Double = tR.Y1 + tR.Height / 2
        Dim tDx As Double = inLine.Pt2.X - inLine.Pt1.X, tDy As Double = inLine.Pt2.Y - inLine.Pt1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        ' A line of zero length has no direction, so the table stays put.
        If tL2 = 0 Then Exit Sub
        ' tT is where the centre projects onto the line, as a fraction along it; the move is twice
        ' the step from the centre to that foot. Line (0, 0) to (1, 0) and centre (3, 4) give tT
        ' 3, foot (3, 0), move (0, -8).
        Dim tT As Double = ((tCx - inLine.Pt1.X) * tDx + (tCy - inLine.Pt1.Y) * tDy) / tL2
        Call Move(2 * (inLine.Pt1.X + tT * tDx - tCx), 2 * (inLine.Pt1.Y + tT * tDy - tCy))
    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
    End Sub

    Private Shared Function ClipKeeps(ByVal inInside As Boolean, ByVal inRetain As ClipReturnTypes) As Boolean
        Select Case inRetain
            ' Inside and OnBoudary keep a table whose test point lies inside, Outside keeps one
            ' whose point lies outside, and any other value keeps the table.
            Case ClipReturnTypes.Inside, ClipReturnTypes.OnBoudary
                Return inInside
            Case ClipReturnTypes.Outside
                Return Not inInside
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' A table is kept or dropped whole, by its centre.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Dim tR As sRectangle2D = DrawingBorder()
        Dim tX As Double = tR.X1 + tR.Width / 2, tY As Double = tR.Y1 + tR.Height / 2
        ' Decided by the centre alone, so a table half inside whose centre is outside counts as
        ' outside. Clip only ever sets Alive to False.
        If Not ClipKeeps(tX >= inBounds.MinX And tX <= inBounds.MaxX And tY >= inBounds.MinY And tY <= inBounds.MaxY, inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        ' The same centre rule against a polygon.
        If Not ClipKeeps(inPg.CheckPointInside(DrawingBorder().GetMidPoint), inRetain) Then Alive = False
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        ' The same centre rule against a rectangle.
        If Not ClipKeeps(inRect.CheckPointInside(DrawingBorder().GetMidPoint), inRetain) Then Alive = False
    End Sub
#End Region

#Region " Compare and XML "
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Anything that is not a boxed sTextTable compares as different.
        If obj Is Nothing OrElse obj.GetType IsNot GetType(sTextTable) Then Return 1
        Dim tOth As sTextTable = CType(obj, sTextTable)
        ' Only IDName (case ignored under Option Compare Text) and the row and column counts are
        ' compared; texts and position are not. The result is 0 or 1 only.
        If tOth.IDName = IDName And tOth.NRows = NRows() And tOth.NCols = NCols() Then Return 0
        Return 1
    End Function

    Private Shared Sub WriteCell(ByRef inFile As cXMLFile, ByVal inTag As String, ByVal inCell As sCellText, ByVal inTabs As Integer)
        With inFile
            .WriteNodeStart(inTag, inTabs)
            ' The text line is always written, the IDName line only when set.
            .WriteValueLine("Text", inCell.Text, inTabs + 1)
            If inCell.IDName <> "" Then .WriteValueLine("IDName", inCell.IDName, inTabs + 1)
            ' Spans are written as at least 1, the same value Resize gives a 0 span.
            .WriteAttributeLine("Attributes", inTabs + 1, "ColID", inCell.ColID.ToString, "RowID", inCell.RowID.ToString, _
                                "NCols", Math.Max(inCell.NCols, 1).ToString, "NRows", Math.Max(inCell.NRows, 1).ToString)
            ' The cell format goes in a Format node written by sTextProperties.WriteToXML.
            inCell.Fmt.WriteToXML("Format", inFile, inTabs + 1)
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Sub

    Private Shared Sub WriteFormat(ByRef inFile As cXMLFile, ByVal inTag As String, ByVal inFmt As sDrawProperties, ByVal inTabs As Integer)
        inFile.WriteNodeStart(inTag, inTabs)
        inFmt.WriteToXML(inFile, inTabs + 1)
        inFile.WriteNodeEnd(inTag, inTabs)
    End Sub

    Private Shared Function ReadFormat(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sDrawProperties
        ' Black with width 1 is returned when the section holds no DrawProperties line.
        Dim tFmt As New sDrawProperties(Color.Black, 1)
        Do While Not inFile.EOF
            ' Reads line by line until the end tag or the end of the file; a later DrawProperties
            ' line replaces an earlier one.
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DrawProperties" : tFmt = New sDrawProperties(inFile.AttributesString(","))
                Case inEndTag : Exit Do
            End Select
        Loop
        Return tFmt
    End Function

    ''' <summary>
    ''' Writes the table: its settings, border and formats, then its rows and columns (as
    ''' sTableRow and sTableCol read them back), then its cells (as sCellText reads them back),
    ''' then its cell views (the pictures).
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        Dim tTag As String = XMLTag
        ' An empty XMLTag falls back to TextTable, as in ReadFromXML.
        If tTag = "" Then tTag = "TextTable"
        ' Text is brought up to the counts so every cell written below exists.
        Call EnsureCells()
        With inFile
            .WriteNodeStart(tTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            .WriteValueLine("Alive", Alive, inTabs + 1)
            .WriteValueLine("HeaderLines", HeaderLines, inTabs + 1)
            .WriteValueLine("AllCap", AllCap, inTabs + 1)
            .WriteValueLine("ScaleFontToFit", ScaleFontToFit, inTabs + 1)
            .WriteValueLine("BorderSides", BorderSides, inTabs + 1)
            ' The counts come before the rows and cells so ReadFromXML can size the table first.
            .WriteValueLine("NRows", NRows(), inTabs + 1)
            .WriteValueLine("NCols", NCols(), inTabs + 1)
            Border.WriteAttributesToXML(inFile, inTabs + 1, "Border")
            ' Scales are written through ScaleOf, so an unset 0 is saved as 1.
            .WriteAttributeLine("TransLocal", inTabs + 1, "Dx", TransLocal.Dx.ToString, "Dy", TransLocal.Dy.ToString, _
                                "Sx", ScaleOf(TransLocal.Sx).ToString, "Sy", ScaleOf(TransLocal.Sy).ToString)
            .WriteAttributeLine("TransGlobal", inTabs + 1, "Dx", TransGlobal.Dx.ToString, "Dy", TransGlobal.Dy.ToString, _
                                "Sx", ScaleOf(TransGlobal.Sx).ToString, "Sy", ScaleOf(TransGlobal.Sy).ToString)
            WriteFormat(inFile, "BorderFmt", BorderFmt, inTabs + 1)
            WriteFormat(inFile, "HGridFmt", HGridFmt, inTabs + 1)
            WriteFormat(inFile, "VGridFmt", VGridFmt, inTabs + 1)
            For r As Integer = 1 To NRows()
                .WriteNodeStart("TableRow", inTabs + 1)
                ' RowID is written from the row's position, not from its stored RowID.
                .WriteAttributeLine("Attributes", inTabs + 2, "RowID", r.ToString, "Height", Rows(r).Height.ToString, _
                                    "Align", Rows(r).Align.ToString, "Filled", Rows(r).Filled.ToString, "NoLine", Rows(r).NoLine.ToString)
                WriteCell(inFile, "Caption", Rows(r).Caption, inTabs + 2)
                .WriteNodeEnd("TableRow", inTabs + 1)
            Next
            For c As Integer = 1 To NCols()
                .WriteNodeStart("TableColumn", inTabs + 1)
                ' ColID likewise comes from the column's position.
                .WriteAttributeLine("Attributes", inTabs + 2, "ColID", c.ToString, "Width", Cols(c).Width.ToString, _
                                    "Align", Cols(c).Align.ToString, "Filled", Cols(c).Filled.ToString, "NoLine", Cols(c).NoLine.ToString)
                WriteCell(inFile, "Caption", Cols(c).Caption, inTabs + 2)
                .WriteNodeEnd("TableColumn", inTabs + 1)
            Next
            For r As Integer = 1 To NRows()
                For c As Integer = 1 To NCols()
                    Dim tCell As sCellText = Text(r, c)
                    ' The copy gets its position as IDs, so ReadFromXML puts it back in the same
                    ' cell whatever its stored IDs were; the table itself is unchanged.
                    tCell.RowID = r
                    tCell.ColID = c
                    WriteCell(inFile, "CellText", tCell, inTabs + 1)
                Next
            Next
            For i As Integer = 1 To CellViews.Count
                CellViews.Items(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(tTag, inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Reads what WriteToXML writes, after the opening tag has been read.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim tA() As String
        Dim tNR As Integer = 0, tNC As Integer = 0
        Dim tRow As Integer = 0, tCol As Integer = 0
        ' Set before the loop so the "/" & XMLTag end tag below has a name to match.
        If XMLTag = "" Then XMLTag = "TextTable"
        Alive = True
        ' Starts from an empty table; everything after this grows it, since Resize never shrinks.
        ReDim Rows(0)
        ReDim Cols(0)
        ReDim Text(0, 0)
        CellViews = New sCellViews2D(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "Alive" : Alive = inFile.ValBool
                Case "HeaderLines" : HeaderLines = inFile.ValInteger
                Case "AllCap" : AllCap = inFile.ValBool
                Case "ScaleFontToFit" : ScaleFontToFit = inFile.ValBool
                Case "BorderSides" : BorderSides = inFile.ValString
                ' Each count grows the table as soon as it is read; the other count is 0 until its
                ' own line comes, and Resize keeps the larger of old and new.
                Case "NRows" : tNR = inFile.ValInteger : Call Resize(tNR, tNC)
                Case "NCols" : tNC = inFile.ValInteger : Call Resize(tNR, tNC)
                Case "Border"
                    tA = inFile.AttributesPairString(",")
                    ' A missing corner or size reads as 0.
                    Border = New sRectangle2D(cXMLFile.FindDblAttrFromPairList(tA, "X1", 0), cXMLFile.FindDblAttrFromPairList(tA, "Y1", 0), _
                                              cXMLFile.FindDblAttrFromPairList(tA, "W", 0), cXMLFile.FindDblAttrFromPairList(tA, "H", 0))
                Case "TransLocal"
                    tA = inFile.AttributesPairString(",")
                    TransLocal.Dx = cXMLFile.FindDblAttrFromPairList(tA, "Dx", 0)
                    TransLocal.Dy = cXMLFile.FindDblAttrFromPairList(tA, "Dy", 0)
                    ' Missing scales read as 1; ScaleOf also treats a stored 0 as 1.
                    TransLocal.Sx = cXMLFile.FindDblAttrFromPairList(tA, "Sx", 1)
                    TransLocal.Sy = cXMLFile.FindDblAttrFromPairList(tA, "Sy", 1)
                Case "TransGlobal"
                    tA = inFile.AttributesPairString(",")
                    TransGlobal.Dx = cXMLFile.FindDblAttrFromPairList(tA, "Dx", 0)
                    TransGlobal.Dy = cXMLFile.FindDblAttrFromPairList(tA, "Dy", 0)
                    TransGlobal.Sx = cXMLFile.FindDblAttrFromPairList(tA, "Sx", 1)
                    TransGlobal.Sy = cXMLFile.FindDblAttrFromPairList(tA, "Sy", 1)
                Case "BorderFmt" : BorderFmt = ReadFormat(inFile, "/BorderFmt")
                Case "HGridFmt" : HGridFmt = ReadFormat(inFile, "/HGridFmt")
                Case "VGridFmt" : VGridFmt = ReadFormat(inFile, "/VGridFmt")
                Case "TableRow"
                    ' Rows are numbered by the order of their TableRow nodes, not by the RowID
                    ' attribute inside them.
                    tRow += 1
                    ' Resize(tRow, 0) makes sure the row exists without changing the column count.
                    Call Resize(tRow, 0)
                    Rows(tRow).ReadFromXML(inFile, "/TableRow")
                Case "TableColumn"
                    tCol += 1
                    ' The same for columns, by the order of their TableColumn nodes.
                    Call Resize(0, tCol)
                    Cols(tCol).ReadFromXML(inFile, "/TableColumn")
                Case "CellText"
                    ' New, as a Dim in a loop keeps the previous cell (its IDName) otherwise.
                    Dim tCell As New sCellText
                    tCell.ReadFromXML(inFile, "/CellText")
                    ' Cells are placed by their own RowID and ColID, growing the table as needed;
                    ' a cell without a positive row and column is dropped.
                    If tCell.RowID > 0 And tCell.ColID > 0 Then
                        Call Resize(tCell.RowID, tCell.ColID)
                        Text(tCell.RowID, tCell.ColID) = tCell
                    End If
                Case "CellView"
                    Dim tCV As New sCellView2D
                    tCV.ReadFromXML(inFile, "/CellView")
                    CellViews.Add(tCV)
                ' Either the end tag the caller gave or the table's own closing tag ends reading.
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        ' Returns True even when the file ends before an end tag.
        Return True
    End Function
#End Region

End Structure
