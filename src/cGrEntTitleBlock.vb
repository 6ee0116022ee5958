' Builds and renders a drawing title block as a set of bordered text tables laid out on a grid.
' The styled constructor picks one of five layouts. It creates each table in the shared myTables
' collection, gives it a string ID and a local placement in grid units, then sets the block's
' global transform to the requested origin. The caption, drawing number, revision and project-name
' methods find tables by ID and write to fixed cell positions, so they depend on the layout
' recorded in myStyle. Drawing and file output push the block's global transform into each live
' table before delegating to it, and GetView2D packs the tables into a view of text tables.
Option Compare Text

#Region "Imports"

Imports System.Windows.Forms
Imports System.Drawing

#End Region

''' <summary>
''' Extends cGraphicEntity; the block's own TransformsGlobal is what gets copied into every table
''' when drawing or writing, so tables never need their own global placement.
''' </summary>
Public Class cGrEntTitleBlock
    Inherits cGraphicEntity

#Region "Variables"

    ''' <summary>
    ''' Holds the origin and size passed to the positional constructors.
    ''' </summary>
    Private myBorder As sRectangle2D
	Private myBorderFmt As sDrawProperties
    ''' <summary>
    ''' Owns every table of the block, in creation order; that order fixes draw order and decides
    ''' which table GetTableForID returns first when an ID repeats.
    ''' </summary>
    Private myTables As cGrEntTables
    ''' <summary>
    ''' Set at the end of the styled constructor; UpdateRevisionTable, UpdateFromProjInfo and
    ''' DrgNoRow branch on it to find cells, so it must match the layout actually built.
    ''' </summary>
    Private myStyle As StdTitleBlockStyles

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Every other constructor chains here, so the table collection exists before any layout code
    ''' adds to it.
    ''' </summary>
    Public Sub New()
		MyBase.New()
        myTables = New cGrEntTables
    End Sub

    ''' <summary>
    ''' Records the origin and size in myBorder and sets the local transform at the origin; no
    ''' tables are created, so this form yields an empty block until tables are added through
    ''' Tables.
    ''' </summary>
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double)
        Me.New()
        myBorder.X1 = inX0
        myBorder.Y1 = inY0
        myBorder.Width = inW
        myBorder.Height = inH
        SetTransformsLocal(inX0, inY0, 0, 1, 1)
    End Sub


    ''' <summary>
    ''' Builds one of five fixed layouts. Each table is placed by grid position with the grid cell
    ''' size (inW and inH divided by the unit counts) as the last two SetTransformsLocal arguments,
    ''' so the layout stretches with the requested size. Cell IDs set here are the names later
    ''' methods rely on.
    ''' </summary>
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, _
        ByVal inStyle As StdTitleBlockStyles, ByVal inAllCap As Boolean)

        ' Chains to the positional constructor first so myBorder and the local transform are set
        ' before any table is added.
        Me.New(inX0, inY0, inW, inH)

        ' There is no Case Else: any other style value leaves myTables empty, although myStyle is
        ' still recorded below.
        Select Case inStyle

            Case StdTitleBlockStyles.DrawingTitleBottom

                'Exmple titile block with caption titled to the bottom of the drawing

                Dim numCol As Double = 1
                ' Bottom strip: the width is split into 12 units (numRow divides inW) and tables
                ' are scaled by inW / 12 and by inH / numCol, which is the full height; tables sit
                ' at units 0, 1, 2, 4, 6, 8 and 10.
                Dim numRow As Double = 12
                Dim cw As Double = inW / numRow
                ' rh divides the height by three but feeds only myScale below, not the table
                ' placement.
                Dim rh As Double = inH / (numCol + 2)
                ' The expression equals cw + rh and is capped at 1, so it only ever shrinks fonts.
                ' Example: inW = 6, inH = 0.9 gives cw = 0.5, rh = 0.3, myScale = 0.8, and the
                ' 16-point value rows become 12.8; inW = 24, inH = 3 gives 3, capped to 1.
                Dim myScale As Double = (cw + rh) / 2 * 2
                If myScale > 1 Then myScale = 1

                Dim myTab As cGrEntTable

                'Create Title block
                myTab = myTables.AddNew(0, 0, 1, 1, 1, 1, 0)
                ' Logo and Stamp are empty one-unit boxes at units 0 and 1 carrying only a heavy
                ' border and an ID.
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Logo") : .UseAllCapText = inAllCap
                End With

                myTab = myTables.AddNew(0, 0, 1, 1, 1, 1, 0)
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(1, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Stamp") : .UseAllCapText = inAllCap
                End With

                ' Revisions: row 1 is the header and rows 2 onward are written by
                ' UpdateRevisionTable, whose non-full branch uses these five columns in this
                ' order; the numbers are relative column widths.
                myTab = myTables.AddNew(2, 0, 2, 1, 7, 5, 1)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 0.2, "Sr. No", HorAlignTypes.Mid)
                    .DefineColumn(2, 0.2, "ID", HorAlignTypes.Mid)
                    .DefineColumn(3, 1.2, "Revision", HorAlignTypes.Left)
                    .DefineColumn(4, 0.3, "Date", HorAlignTypes.Left)
                    .DefineColumn(5, 0.3, "Sign", HorAlignTypes.Left)
                    .DefineRow(1, 1, VerAlignTypes.Mid, True, New String() {"Sr. No", "ID", "Revision", "Date", "Sign"})
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(2, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Revisions")
                End With

                ' Rows 1 and 3 are headings and rows 2 and 4 hold values. The value cells are
                ' cleared and named so UpdateFromProjInfo can put the client into (2, 1) and the
                ' consultant into (4, 1); this one table, IDed Consultant, carries both.
                myTab = myTables.AddNew(4, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Client"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Consultant"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Client"
                    .CellIDName(4, 1) = "Consultant"
                    .SetRowFormat(2, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(4, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Consultant")
                End With

                ' UpdateFromProjInfo writes the project name into (2, 1); (4, 1) is named JobTitle
                ' but none of the methods here write it.
                myTab = myTables.AddNew(6, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Project"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Structure"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Project"
                    .CellIDName(4, 1) = "JobTitle"
                    .SetRowFormat(2, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(6, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Project")
                End With

                ' This Title table is the one DrawingCaption reads and writes, at (4, 1) under the
                ' Sheet heading.
                myTab = myTables.AddNew(8, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Title"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Sheet"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Title"
                    .CellIDName(4, 1) = "Drawing"
                    .SetRowFormat(2, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(8, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Title")
                End With

                ' DrgNo uses the last two units. Column 1 holds the labels with the drawing number
                ' at (2, 1) and the date at (4, 1), column 2 the sign-off roles and column 3 their
                ' names; DrawingNo uses (2, 1) and UpdateFromProjInfo fills column 3.
                myTab = myTables.AddNew(10, 0, 2, 1, 4, 3, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Sheet No.", "Designed", ""})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Drawn", ""})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, False, New String() {"Date", "Checked", ""})
                    .DefineRow(4, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Approved", ""})
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Drawing No."
                    .CellIDName(4, 1) = "Date"
                    .CellIDName(1, 3) = "Designed"
                    .CellIDName(2, 3) = "Drawn"
                    .CellIDName(3, 3) = "Checked"
                    .CellIDName(4, 3) = "Approved"
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(10, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("DrgNo")
                End With
                ' The global transform is set only after all tables exist; Draw2D and
                ' WriteToGraphicFile copy it into each table at output time.
                SetTransformsGlobal(inX0, inY0, 0, 1, 1)

            Case StdTitleBlockStyles.DrawingTitleRight

                'Drawing with caption titled to the right of the drawing

                Dim numCol As Double = 6
                ' Vertical stack: six units across (cw = inW / 6) and the height, capped at 12,
                ' split into eight rows (rh = inH / 8). Each table is placed at row rc, which
                ' advances after each one. Example: inW = 6, inH = 16 gives inH = 12, cw = 1, rh =
                ' 1.5.
                Dim numRow As Double = 6
                ' inH is ByVal, so the cap affects only this layout and not the caller; it runs
                ' before rh is derived, so any taller block gets the same row height as 12 would.
                If inH > 12 Then inH = 12
                Dim cw As Double = inW / numRow          'Column Width
                Dim rh As Double = inH / (numCol + 2)    'Row Height
                Dim rc As Double = 0                     'Row Counter (Starting Line)
                ' Same font-scale rule as the bottom style; with the example above cw + rh = 2.5,
                ' capped to 1.
                Dim myScale As Double = (cw + rh) / 2 * 2
                If myScale > 1 Then myScale = 1

                Dim myTab As cGrEntTable

                'Create Drawing No Table
                myTab = myTables.AddNew(0, 0, 6, 1, 4, 3, 0)
                ' Drawing number table goes at row 0; its cells match the bottom style's DrgNo, so
                ' DrawingNo and UpdateFromProjInfo address the same positions.
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Sheet No.", "Designed", ""})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Drawn", ""})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, False, New String() {"Date", "Checked", ""})
                    .DefineRow(4, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Approved", ""})
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Drawing No."
                    .CellIDName(4, 1) = "Date"
                    .CellIDName(1, 3) = "Designed"
                    .CellIDName(2, 3) = "Drawn"
                    .CellIDName(3, 3) = "Checked"
                    .CellIDName(4, 3) = "Approved"
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 0, 0, cw, rh)
                    .SetIDName("DrgNo")
                End With
                rc += 1

                'Create Title block
                myTab = myTables.AddNew(0, 0, 6, 1, 1, 1, 0)
                ' The final SetTransformsLocal call here uses rc = 1 for the logo; the Stamp box
                ' below gets rc = 2.
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 1, 0, cw, rh)
                    .SetIDName("Logo")
                    .UseAllCapText = inAllCap
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                End With
                rc += 1

                myTab = myTables.AddNew(0, 0, 6, 1, 1, 1, 0)
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 1, 0, cw, rh)
                    .SetIDName("Stamp") : .UseAllCapText = inAllCap
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                End With
                rc += 1

                ' Consultant at rc = 3. Heading rows 1 and 3 use 10 × myScale, value rows 2 and 4
                ' use 16 × myScale; UpdateFromProjInfo fills the values as in the bottom style.
                myTab = myTables.AddNew(0, 0, 6, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Client"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Consultant"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Client"
                    .CellIDName(4, 1) = "Consultant"
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                    .SetIDName("Consultant")
                End With
                rc += 1

                ' Project at rc = 4; only (2, 1) is written by UpdateFromProjInfo.
                myTab = myTables.AddNew(0, 0, 6, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Project"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Structure"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Project"
                    .CellIDName(4, 1) = "JobTitle"
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 16 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                    .SetIDName("Project")
                End With
                rc += 1

                ' Title at rc = 5; (4, 1) is the caption DrawingCaption uses. Unlike the tables
                ' above, its value cells are not cleared here, only named.
                myTab = myTables.AddNew(0, 3, 6, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Title"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Sheet"})
                    .CellIDName(2, 1) = "Title"
                    .CellIDName(4, 1) = "Drawing"
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                    .SetIDName("Title")
                End With
                rc += 1

                ' Revisions at rc = 6, the seventh of the eight rh rows, with the same five
                ' columns as the bottom style so UpdateRevisionTable's non-full branch applies.
                myTab = myTables.AddNew(0, 5, 6, 1, 7, 5, 1)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 0.2, "Sr. No", HorAlignTypes.Mid)
                    .DefineColumn(2, 0.2, "ID", HorAlignTypes.Mid)
                    .DefineColumn(3, 1.2, "Revision", HorAlignTypes.Left)
                    .DefineColumn(4, 0.3, "Date", HorAlignTypes.Left)
                    .DefineColumn(5, 0.3, "Sign", HorAlignTypes.Left)
                    .DefineRow(1, 1, VerAlignTypes.Mid, True, New String() {"Sr. No", "ID", "Revision", "Date", "Sign"})
                    .SetRowFormat(1, Color.Black, Color.White, 10 * myScale, False, False, VerAlignTypes.Mid)
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, rc, 0, cw, rh)
                    .SetIDName("Revisions")
                End With

                ' As in the other layouts, the block's origin becomes its global transform once
                ' every table is placed.
                SetTransformsGlobal(inX0, inY0, 0, 1, 1)

            Case StdTitleBlockStyles.DrawingTitleRightFull

                'Example titield drawing titled to the right of drawing border, Drawn to scale

                Dim numCol As Double = 30
                ' Tall right-hand panel: width split into 4.5 units and height into 30. Tables are
                ' stacked by accumulating x, which is passed as the second SetTransformsLocal
                ' argument, the same slot rc uses in the stacked style.
                Dim numRow As Double = 4.5
                Dim cw As Double = inW / numRow          'Column Width
                Dim rh As Double = inH / numCol          'Row Height
                ' lm is kept on both sides, so each inner table is w = 4.5 − 0.16 = 4.34 units
                ' wide; bm separates groups vertically.
                Dim lm As Double = 0.08                  'Left Margin
                Dim bm As Double = 0.08                  'Bottom Margin
                Dim myScale As Double = (cw + rh) / 2 * 2
                If myScale > 1 Then myScale = 1

                'Preliminary widths
                Dim w As Double = numRow - 2 * lm        'Table Width
                ' Stacking starts bm from the edge, at x = 0.08.
                Dim x As Double = bm                     'Table X0
                Dim myTab As cGrEntTable
                Dim myFmt As sDrawProperties

                'Create overall border
                myTab = myTables.AddNew(0, 0, numRow, 30, 1, 1, 0)
                ' The outer border spans the whole 4.5 × 30 grid at the origin and is drawn with
                ' width 2, heavier than the inner tables' 1.
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 0, 0, cw, rh)
                    .SetIDName("Border")
                End With

                'Scale Table
                myTab = myTables.AddNew(0, 0, w, 0.3, 1, 2, 0)
                ' Scale box, 0.3 units high with one row and two columns; only (1, 1) gets the
                ' label text.
                With myTab
                    .Cell(1, 1) = "Scale"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Scale")
                End With
                x += 0.3

                'Create drawing no table
                myTab = myTables.AddNew(0, 0, w, 0.7, 1, 1, 0)
                ' Single 0.7-unit cell named Drawing No.; DrawingNo reaches it at (1, 1) because
                ' DrgNoRow returns 1 in this style, and its font is the largest here, 30 ×
                ' myScale.
                With myTab
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 1, VerAlignTypes.Mid, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 30 * myScale, True, False, VerAlignTypes.Mid)
                    .CellIDName(1, 1) = "Drawing No."
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("DrgNo")
                End With
                x += 0.7

                'Create proj no table
                myTab = myTables.AddNew(0, 0, w, 1.75, 4, 2, 0)
                ' Four label/value rows. UpdateFromProjInfo writes the designer into (3, 2) and
                ' the checker into (4, 2); project number and date are named but not written by
                ' the methods here.
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Project Number", ""})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {"Date", ""})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, False, New String() {"Designed By", ""})
                    .DefineRow(4, 0.5, VerAlignTypes.Mid, False, New String() {"Checked By", ""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(1, 2) = "ProjNo"
                    .CellIDName(2, 2) = "Date"
                    .CellIDName(3, 2) = "Designed"
                    .CellIDName(4, 2) = "Checked"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("ProjNo")
                End With
                ' x after the three top tables: 0.08 + 0.3 = 0.38, + 0.7 = 1.08, + 1.75 + 0.08 =
                ' 2.91.
                x += 1.75 + bm

                'Create Consultant Info
                myTab = myTables.AddNew(0, 0, w, 1.75, 2, 1, 0)
                ' Heading row 0.5 units, value row 1.25 units; UpdateFromProjInfo writes the
                ' consultant into (2, 1) of this table, not the table shared with the client as in
                ' the other styles.
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Consultant"})
                    .DefineRow(2, 1.25, VerAlignTypes.Mid, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 20 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Consultant"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Consultant")
                End With
                ' x = 4.74; each later 1.75-unit block adds 1.83 more.
                x += 1.75 + bm

                'Create Client Info
                myTab = myTables.AddNew(0, 0, w, 1.75, 2, 1, 0)
                ' Client gets its own table here; UpdateFromProjInfo writes (2, 1).
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 0.5, VerAlignTypes.Bottom, False, New String() {"Client"})
                    .DefineRow(2, 1.25, VerAlignTypes.Bottom, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 20 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Client"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Client")
                End With
                ' x = 6.57.
                x += 1.75 + bm


                'Create project name
                myTab = myTables.AddNew(0, 0, w, 1.75, 2, 1, 0)
                ' UpdateFromProjInfo writes the project name into (2, 1).
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 0.5, VerAlignTypes.Bottom, False, New String() {"Project"})
                    .DefineRow(2, 1.25, VerAlignTypes.Bottom, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 20 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Project"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Project")
                End With
                ' x = 8.40.
                x += 1.75 + bm

                'Create job title
                myTab = myTables.AddNew(0, 0, w, 1.75, 2, 1, 0)
                ' JobTitle and the Drawing table below are named, but no method here writes them;
                ' this style has no table IDed Title, so DrawingCaption reads an empty string and
                ' its setter changes nothing.
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 0.5, VerAlignTypes.Bottom, False, New String() {"Structure"})
                    .DefineRow(2, 1.25, VerAlignTypes.Bottom, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 20 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "JobTitle"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("JobTitle")
                End With
                ' x = 10.23.
                x += 1.75 + bm

                'Create Drawing Name
                myTab = myTables.AddNew(0, 0, w, 1.75, 2, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 1, "", HorAlignTypes.Mid)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Drawing"})
                    .DefineRow(2, 1.25, VerAlignTypes.Mid, False, New String() {""})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 20 * myScale, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "Drawing"
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Drawing")
                End With
                ' x = 12.06 after the Drawing table.
                x += 1.75 + bm

                'Create Revisions
                myTab = myTables.AddNew(0, 0, w, 4, 10, 3, 1)
                ' Revisions: header row 1.5 units with three columns No, Description and Date;
                ' UpdateRevisionTable's full branch writes exactly these three and uses topLim =
                ' 30.
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineColumn(1, 0.75, "No", HorAlignTypes.Mid)
                    .DefineColumn(2, 2.5, "Description", HorAlignTypes.Mid)
                    .DefineColumn(3, 0.75, "Date", HorAlignTypes.Mid)
                    .DefineRow(1, 1.5, VerAlignTypes.Mid, True, New String() {"No", "Description", "Date"})
                    .SetRowFormat(1, Color.Black, Color.White, 12 * myScale, False, False, VerAlignTypes.Mid)
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Revisions")
                End With
                ' x = 12.06 + 4 + 0.08 = 16.14.
                x += 4 + bm

                'Create for initials of user
                myTab = myTables.AddNew(0, 0, w, numCol - 2 * bm - 6 - x, 1, 1, 0)
                ' User box fills the gap down to the bottom group: height 30 − 0.16 − 6 − 16.14 =
                ' 7.70, ending at 23.84, which leaves bm before the stamp starts.
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("User")

                End With

                'Setup coordinates from bottom
                x = numCol - bm - 6

                'Create Stamp
                myTab = myTables.AddNew(0, 0, w, 3, 1, 1, 0)
                ' x was reset to 30 − 0.08 − 6 = 23.92, so the bottom six units (stamp, gap, logo)
                ' sit at fixed positions no matter how the stack above grew; UseAllCapText is off
                ' here regardless of inAllCap.
                With myTab
                    .UseAllCapText = False
                    .DefineColumn(1, 1, " ", HorAlignTypes.Mid)
                    .DefineRow(1, 3, VerAlignTypes.Mid, False, New String() {" "})
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Stamp")
                End With
                ' x = 23.92 + 3 + 0.08 = 27.00.
                x += 3 + bm

                'Create Logo
                myTab = myTables.AddNew(0, 0, w, numCol - x - bm, 2, 1, 0)
                ' Logo takes what is left: 30 − 27.00 − 0.08 = 2.92 units, keeping bm at the far
                ' edge; row 1 is a blank 2.5-unit area and row 2 a short text line.
                With myTab
                    .UseAllCapText = False
                    .DefineColumn(1, 1, " ", HorAlignTypes.Mid)
                    .DefineRow(1, 2.5, VerAlignTypes.Mid, False, New String() {" "})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {"www.company.example"})
                    .BorderFormat = New sDrawProperties(Color.Black, 1)
                    .SetTransformsLocal(lm, x, 0, cw, rh)
                    .SetIDName("Logo")
                End With

                SetTransformsGlobal(inX0, inY0, 0, 1, 1)

            Case StdTitleBlockStyles.ReportPageHeader

                'Example report page header

                Dim numCol As Double = 1
                ' Report header: six units across, one full-height row, three 2-unit tables at 0,
                ' 2 and 4. Font sizes here are fixed numbers, not multiplied by a scale factor.
                Dim numRow As Double = 6
                Dim cw As Double = inW / numRow          'Column Width
                Dim rh As Double = inH / numCol          'Row Height
                Dim myTab As cGrEntTable

                myTab = myTables.AddNew(0, 0, 2, 1, 1, 1, 0)
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 0, 0, cw, rh)
                    .SetIDName("Logo")
                End With

                ' Project holds the project at (2, 1) and title at (4, 1); there is no table IDed
                ' Title, so DrawingCaption reads empty in this style.
                myTab = myTables.AddNew(2, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Project"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Title"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Project"
                    .CellIDName(4, 1) = "Title"
                    .SetRowFormat(1, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(2, 0, 0, cw, rh)
                    .SetIDName("Project")
                End With

                ' DrgNo keeps the standard cell positions, so DrawingNo addresses (2, 1), named
                ' PageNo here. Cell (2, 3) starts as "XY" until UpdateFromProjInfo writes the
                ' drawn-by name over it.
                myTab = myTables.AddNew(4, 0, 2, 1, 4, 3, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Page No.", "Designed", ""})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Drawn", "XY"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, False, New String() {"Date", "Checked", ""})
                    .DefineRow(4, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Approved", ""})
                    .SetRowFormat(1, Color.Black, Color.White, 8, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 8, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 8, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 8, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "PageNo"
                    .CellIDName(4, 1) = "Date"
                    .CellIDName(1, 3) = "Designed"
                    .CellIDName(2, 3) = "Drawn"
                    .CellIDName(3, 3) = "Checked"
                    .CellIDName(4, 3) = "Approved"
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(4, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("DrgNo")
                End With

                SetTransformsGlobal(inX0, inY0, 0, 1, 1)

            Case StdTitleBlockStyles.ViewTitleBottom

                Dim numCol As Double = 1
                ' View title: eight units across, four 2-unit tables at 0, 2, 4 and 6, scaled by
                ' inW / 8 and the full height.
                Dim numRow As Double = 8
                Dim cw As Double = inW / numRow          'Column Width
                Dim rh As Double = inH / numCol          'Row Height
                Dim myTab As cGrEntTable

                myTab = myTables.AddNew(0, 0, 2, 1, 1, 1, 0)
                With myTab
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(0, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Logo")
                End With

                ' Same client/consultant cell layout as the bottom style, so UpdateFromProjInfo
                ' fills it the same way.
                myTab = myTables.AddNew(2, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Client"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Consultant"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Client"
                    .CellIDName(4, 1) = "Consultant"
                    .SetRowFormat(1, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(2, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Consultant")
                End With

                ' Project (2, 1) is filled by UpdateFromProjInfo; the title cell (4, 1) is named
                ' but not written by the methods here.
                myTab = myTables.AddNew(4, 0, 2, 1, 4, 1, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, True, New String() {"Project"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, True, New String() {"Title"})
                    .Cell(2, 1) = ""
                    .Cell(4, 1) = ""
                    .CellIDName(2, 1) = "Project"
                    .CellIDName(4, 1) = "Title"
                    .SetRowFormat(1, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 9, False, False, VerAlignTypes.Mid)
                    .SetTransformsLocal(4, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("Project")
                End With

                ' 6-point rows, with the same cell positions as the other DrgNo tables outside the
                ' full style.
                myTab = myTables.AddNew(6, 0, 2, 1, 4, 3, 0)
                With myTab
                    .UseAllCapText = inAllCap
                    .DefineRow(1, 0.5, VerAlignTypes.Mid, False, New String() {"Page.", "Designed", ""})
                    .DefineRow(2, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Drawn", "XY"})
                    .DefineRow(3, 0.5, VerAlignTypes.Mid, False, New String() {"Date", "Checked", ""})
                    .DefineRow(4, 0.5, VerAlignTypes.Mid, False, New String() {" ", "Approved", ""})
                    .SetRowFormat(1, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(2, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(3, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .SetRowFormat(4, Color.Black, Color.White, 6, False, False, VerAlignTypes.Mid)
                    .CellIDName(2, 1) = "PageNo"
                    .CellIDName(4, 1) = "Date"
                    .CellIDName(1, 3) = "Designed"
                    .CellIDName(2, 3) = "Drawn"
                    .CellIDName(3, 3) = "Checked"
                    .CellIDName(4, 3) = "Approved"
                    .BorderFormat = New sDrawProperties(Color.Black, 2)
                    .SetTransformsLocal(6, 0, 0, inW / numRow, inH / numCol)
                    .SetIDName("DrgNo")
                End With

                SetTransformsGlobal(inX0, inY0, 0, 1, 1)

        End Select

        ' Recorded after the layout is built; an unlisted style is still stored even though no
        ' tables were made.
        myStyle = inStyle

    End Sub


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Builds a fresh view with one text table per entry in myTables, including tables whose Alive
    ''' is false, unlike Draw2D. Each gets fit-to-cell fonts, this block's global transform and its
    ''' own local transform, so positions match what Draw2D produces.
    ''' </summary>
    Public Function GetView2D() As sView2D

        GetView2D = New sView2D("")
        Dim myTextTab As sTextTable
        Dim I As Integer
        For I = 0 To myTables.Count - 1
            With myTables(I)
                myTextTab = .TextTable
                myTextTab.ScaleFontToFit = True
                myTextTab.TransGlobal = Me.TransformsGlobal
                myTextTab.TransLocal = myTables(I).TransformsLocal
                GetView2D.Tables.Add(myTextTab)
            End With
        Next I
        ' The entity list is refreshed once, after every table has been added.
        GetView2D.UpdateEntitiesList()

    End Function

    ''' <summary>
    ''' Wraps GetView2D in a viewer object sized from the application's current line, arrow and text
    ''' sizes, at scale factor 1 and marked current.
    ''' </summary>
    Public Function GetGrView2D() As cGrView2D

        GetGrView2D = New cGrView2D
        With GetGrView2D
            .View2D = Me.GetView2D
            .BasicLineTh = cApp.CurrentLineThicknessInInch
            .BasicSymbH = cApp.CurrentArrowSizeInInch
            .BasicTextH = cApp.CurrentTextSizeInInch
            .ScaleFactor = 1
            .IsCurrent = True
        End With

    End Function

#End Region

#Region "Properties"

    ReadOnly Property Style() As StdTitleBlockStyles
        Get
            Style = myStyle
        End Get
    End Property

    ''' <summary>
    ''' Replacing the collection changes what every lookup, draw and write call sees; GetTableForID
    ''' reads through this property rather than the field.
    ''' </summary>
    Public Property Tables() As cGrEntTables
        Get
            Tables = myTables
        End Get
        Set(ByVal Value As cGrEntTables)
            myTables = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes (4, 1) of the table IDed Title, which only the bottom and right drawing
    ''' styles create; elsewhere the getter returns an empty string and the setter does nothing.
    ''' Setting also replaces that cell's text format with a fixed Arial size-16 one, after writing
    ''' the text.
    ''' </summary>
    Public Property DrawingCaption() As String
        Get
            DrawingCaption = GetCellText("Title", 4, 1)
        End Get
        Set(ByVal Value As String)
            'Assume that the drawing caption is in fixed location based on style.... For now
            Me.SetCellText("Title", 4, 1, Value)
            Me.SetCellFormat("Title", 4, 1, New sTextProperties(Color.Black, "Arial", 16, 0, VerAlignTypes.Mid, HorAlignTypes.Left, True, False, 20))
        End Set
    End Property

    ''' <summary>
    ''' Cell (2, 1) of table "DrgNo", or cell (1, 1) in the full right-hand style. In the bottom and
    ''' right drawing styles this is the drawing number; in the report header and view title styles
    ''' it is the page number. An absent table reads as an empty string.
    ''' </summary>
    Public Property DrawingNo() As String
        Get
            DrawingNo = GetCellText("DrgNo", DrgNoRow(), 1)
        End Get
        Set(ByVal inVal As String)
            'Assume that the drawing number is in fixed location based on style.... For now
            Me.SetCellText("DrgNo", DrgNoRow(), 1, inVal)
            ' The cell format is reset to a fixed Arial size-12 one on every set, after the text
            ' is written; both calls silently do nothing if there is no DrgNo table.
            Me.SetCellFormat("DrgNo", DrgNoRow(), 1, New sTextProperties(Color.Black, "Arial", 12, 0, VerAlignTypes.Mid, HorAlignTypes.Left, True, False, 20))
        End Set
    End Property

    ''' <summary>
    ''' Writes revisions into the table IDed Revisions: header in row 1, revision 1 always in row 2,
    ''' then the latest revisions that fit below it. inRevs is read from index 1 upward. Returns
    ''' NotOK only when the table is missing; zero revisions leaves the table untouched and still
    ''' returns OK.
    ''' </summary>
    Public Function UpdateRevisionTable(ByVal inRevs As sRevisions) As FunctionResponse
        'Assume that the Revisions tables id is 'Revisions'
        Dim myTab As cGrEntTable = Me.GetTableForID("Revisions")
        If myTab IsNot Nothing Then
            Dim myRevs As Integer = inRevs.Count
            ' topLim is the largest revision count written with none skipped; the rows written
            ' then reach topLim + 1.
            Dim topLim As Integer = 6

            If myRevs > 0 Then
                '1. Put the first row in
                If myStyle = StdTitleBlockStyles.DrawingTitleRightFull Then
                    ' Full style has three columns and no serial number, so the revision's IDName
                    ' goes first.
                    topLim = 30
                    myTab.Cell(2, 1) = inRevs(1).IDName
                    myTab.Cell(2, 2) = inRevs(1).Desc
                    myTab.Cell(2, 3) = inRevs(1).RevDate
                Else
                    ' Other styles put a serial number first, then the five fields across columns
                    ' 1 to 5.
                    topLim = 6
                    myTab.Cell(2, 1) = "1"
                    myTab.Cell(2, 2) = inRevs(1).IDName
                    myTab.Cell(2, 3) = inRevs(1).Desc
                    myTab.Cell(2, 4) = inRevs(1).RevDate
                    myTab.Cell(2, 5) = inRevs(1).DoneBy
                End If
                '2. Fill rest from the top

                Dim startRow As Integer
                ' Example: 10 revisions with topLim 6 gives startRow = 6, so rows 3-7 get
                ' revisions 6-10, row 2 keeps revision 1 and revisions 2-5 are left out. With 4
                ' revisions startRow is 2 and rows 3-5 get revisions 2-4.
                If myRevs > topLim Then
                    startRow = myRevs - topLim + 2
                Else
                    startRow = 2
                End If

                Dim y As Integer = 2
                Dim i As Integer
                ' With a single revision the loop runs from 2 to 1 and does nothing.
                For i = startRow To myRevs
                    ' y is incremented before use, so the first row written in the loop is 3, just
                    ' below revision 1.
                    y += 1
                    If myStyle = StdTitleBlockStyles.DrawingTitleRightFull Then
                        myTab.Cell(y, 1) = inRevs(i).IDName
                        myTab.Cell(y, 2) = inRevs(i).Desc
                        myTab.Cell(y, 3) = inRevs(i).RevDate
                    Else
                        ' The serial number is the revision index i, not the row, so skipped
                        ' revisions show as a jump in numbering (1, 6, 7, ...).
                        myTab.Cell(y, 1) = i.ToString
                        myTab.Cell(y, 2) = inRevs(i).IDName
                        myTab.Cell(y, 3) = inRevs(i).Desc
                        myTab.Cell(y, 4) = inRevs(i).RevDate
                        myTab.Cell(y, 5) = inRevs(i).DoneBy
                    End If
                Next i
            End If
            Return FunctionResponse.OK
        End If
        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' Copies names from the project settings into fixed cells. Outside the full right-hand style,
    ''' the client goes into row 2 and the consultant into row 4 of table "Consultant", and the
    ''' project name into row 2 of "Project". Sign-off names go into column 3 of "DrgNo". In the full
    ''' right-hand style each name goes into row 2 of its own table, and the designer and checker
    ''' into column 2 of "ProjNo". Each write is skipped without error when its
    ''' table ID is absent.
    ''' </summary>
    Public Function UpdateFromProjInfo() As FunctionResponse
        'Assuming that cellids are there
        With cAppDet.PrefMain.Proj
            ' Names are read from the project preferences under cAppDet at call time, so the cells
            ' reflect whatever is set there when this runs. Drawn-by and approved-by have no cells
            ' in the full style and are not written there.
            If myStyle = StdTitleBlockStyles.DrawingTitleRightFull Then
                SetCellText("Client", 2, 1, .GetClient)
                SetCellText("Consultant", 2, 1, .GetConsultant)
                SetCellText("Project", 2, 1, .GetProjectName)
                SetCellText("ProjNo", 3, 2, .GetDesignBy)
                SetCellText("ProjNo", 4, 2, .GetCheckedBy)
            Else
                ' In these styles one table, IDed Consultant, carries both names: client in row 2,
                ' consultant in row 4.
                SetCellText("Consultant", 2, 1, .GetClient)
                SetCellText("Consultant", 4, 1, .GetConsultant)
                SetCellText("Project", 2, 1, .GetProjectName)
                ' Column 3 of DrgNo holds the names next to the role labels in column 2, one per
                ' row from Designed to Approved.
                SetCellText("DrgNo", 1, 3, .GetDesignBy)
                SetCellText("DrgNo", 2, 3, .GetDrawnBy)
                SetCellText("DrgNo", 3, 3, .GetCheckedBy)
                SetCellText("DrgNo", 4, 3, .GetApprovedBy)
            End If
        End With
    End Function

    Public ReadOnly Property Border() As sRectangle2D
        Get
            Border = New sRectangle2D
        End Get
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Row of the drawing number within DrgNo: 1 in the full right-hand style, where DrgNo is a
    ''' single cell, and 2 elsewhere, where row 1 holds the Sheet No. label.
    ''' </summary>
    Private Function DrgNoRow() As Integer
        If myStyle = StdTitleBlockStyles.DrawingTitleRightFull Then Return 1
        Return 2
    End Function

    ''' <summary>
    ''' A missing table yields an empty string rather than an error, so a caller cannot tell a
    ''' missing table from an empty cell.
    ''' </summary>
    Private Function GetCellText(ByVal inTabID As String, ByVal inRow As Integer, ByVal inCol As Integer) As String

        Dim myTab As cGrEntTable = Me.GetTableForID(inTabID)
        If myTab IsNot Nothing Then
            GetCellText = myTab.Cell(inRow, inCol)
            Exit Function
        End If
        GetCellText = ""

    End Function

    ''' <summary>
    ''' Returns NotOK without raising when the ID is not found; the callers in this class do not
    ''' check the result.
    ''' </summary>
    Private Function SetCellText(ByVal inTabID As String, ByVal inRow As Integer, ByVal inCol As Integer, ByVal inVal As String) As FunctionResponse

        Dim myTab As cGrEntTable = Me.GetTableForID(inTabID)
        If myTab IsNot Nothing Then
            myTab.Cell(inRow, inCol) = inVal
            SetCellText = FunctionResponse.OK
            Exit Function
        End If
        SetCellText = FunctionResponse.NotOK

    End Function

    ''' <summary>
    ''' Same lookup and failure rule as SetCellText, but replaces the cell's text properties instead
    ''' of its text.
    ''' </summary>
    Private Function SetCellFormat(ByVal inTabID As String, ByVal inRow As Integer, ByVal inCol As Integer, ByVal inVal As sTextProperties) As FunctionResponse

        Dim myTab As cGrEntTable = Me.GetTableForID(inTabID)
        If myTab IsNot Nothing Then
            myTab.CellFormat(inRow, inCol) = inVal
            SetCellFormat = FunctionResponse.OK
            Exit Function
        End If
        SetCellFormat = FunctionResponse.NotOK

    End Function

    ''' <summary>
    ''' Linear search in collection order; the first match wins if IDs repeat, and Nothing is
    ''' returned when none match.
    ''' </summary>
    Private Function GetTableForID(ByVal inID As String) As cGrEntTable

        Dim I As Integer
        For I = 0 To Tables.Count - 1
            ' Option Compare Text makes this = ignore case, so an ID such as "drgno" also finds
            ' DrgNo.
            If Tables(I).IDName = inID Then
                Return Tables(I)
            End If
        Next I
        GetTableForID = Nothing

    End Function

#End Region

#Region "Drawing Method"

    ''' <summary>
    ''' Copies this block's global transform into each live table just before it draws, so moving
    ''' the block moves every table while each keeps its own local placement; tables with Alive
    ''' false are skipped.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean

        Dim I As Integer
        ''''''''''''''''''''''''''''''''''''''''''''
        'Draw all components
        ''''''''''''''''''''''''''''''''''''''''''''
        For I = 0 To myTables.Count - 1
            If myTables(I).Alive Then
                myTables(I).TransformsGlobal = Me.TransformsGlobal
                myTables(I).Draw2D(inPaper, inViewer)
            End If
        Next I

    End Function

#End Region

#Region "Output Group Method"

    ''' <summary>
    ''' Same transform hand-off as Draw2D, so file output lands where the screen drawing does;
    ''' tables with Alive false are not written.
    ''' </summary>
    Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
        Dim I As Integer
        For I = 0 To myTables.Count - 1
            If myTables(I).Alive Then
                myTables(I).TransformsGlobal = Me.TransformsGlobal
                myTables(I).WriteToGraphicFile(inGRFile)
            End If
        Next I
    End Function

#End Region

End Class
