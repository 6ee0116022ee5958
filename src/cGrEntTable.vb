' Wraps a text table as a graphic entity that can be drawn, selected and written to a graphic
' file. Cell text, formatting and column and row definitions pass through to myTable, and each
' cell format written here gets the table-wide all-caps setting. Draw2D and WriteToGraphicFile
' first copy the entity's transforms into the table and render it. They then capture the column
' and row boundary coordinates that SelectAtPoint and GetRectFromTableCells read, so a draw or
' file write must come before hit-testing. SelectAtPoint picks the current cell; the in-place
' editor myText is drawn over that cell while the entity is selected, and its TextChanged event
' writes back into it.
Option Compare Text

Partial Public Class cGrEntTable
    Inherits cGraphicEntity

    ''' <summary>
    ''' Holds the rows, columns, cell texts and formats; the public setters here write through to
    ''' it, and Draw2D, UpdateBounds and WriteToGraphicFile push the entity's transforms into it
    ''' before using it.
    ''' </summary>
    Private myTable As sTextTable
    ''' <summary>
    ''' Column boundary X values captured from the table after each Draw2D or WriteToGraphicFile;
    ''' entries k and k+1 bound column k, with X rising left to right.
    ''' </summary>
    Private myColX() As Double
    ''' <summary>
    ''' Row boundary Y values captured alongside myColX; row k lies between myRowY(k) above and the
    ''' smaller myRowY(k+1) below.
    ''' </summary>
    Private myRowY() As Double
    ''' <summary>
    ''' Current cell chosen by SelectAtPoint, used by the edit box in Draw2D and by
    ''' myText_TextChanged; the pending-text commits only run when both row and column are above 0.
    ''' </summary>
    Private myCurRow As Integer
    Private myCurCol As Integer
    ''' <summary>
    ''' Pending cell text; when not empty it is written into the current cell at the start of
    ''' SelectAtPoint and whenever Selected is set.
    ''' </summary>
    Private myCurrText As String
    ''' <summary>
    ''' When False, Draw2D skips the in-place edit box even while the table is selected.
    ''' </summary>
    Private myAllowTextEdit As Boolean = True
    ''' <summary>
    ''' In-place editor drawn over the current cell; declared WithEvents so its TextChanged event
    ''' reaches myText_TextChanged.
    ''' </summary>
    Private WithEvents myText As cGrEntTextInRect
    ''' <summary>
    ''' Views added by AddNewCellView, refitted into their cell span on every Draw2D and
    ''' WriteToGraphicFile; the DirectCast there requires every item to be a cGrView2DCell.
    ''' </summary>
    Private myViews As cGrViews2D
    '********************** myAllCap
    Protected myAllCap As Boolean = False

    '********************************* New
    Public Sub New()
        ' Each constructor calls InitializeState first, so the editor exists before anything else
        ' runs.
        Call InitializeState()
        myViews = New cGrViews2D()
    End Sub

    '********************************* New
    Public Sub New(ByVal inTab As sTextTable)

        Call InitializeState()

        ' Set table attributes
        myTable = inTab
        ' Both transforms come from the supplied table, so the entity starts where that table was
        ' placed.
        myTransGlobal = inTab.TransGlobal
        myTransLocal = inTab.TransLocal

        ' Set views
        myViews = New cGrViews2D()

    End Sub

    '********************************* New
    Public Sub New(ByVal inRows As Integer, ByVal inCols As Integer)

        Call InitializeState()

        ' Set table dimensioning and default properties
        ReDim myTable.Rows(inRows)
        ' ReDim takes an upper bound, so indices run 0 to inCols; the code here works from index
        ' 1, so inCols 4 yields usable columns 1 to 4.
        ReDim myTable.Cols(inCols)
        myTable.Alive = True

        myViews = New cGrViews2D()

    End Sub

    '********************************* New
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, ByVal inRows As Integer, ByVal inCols As Integer, ByVal inShowBorder As Boolean, ByVal inShowHGrid As Boolean, ByVal inShowVGrid As Boolean, Optional ByVal inBorderSides As String = "1111", Optional ByVal inAllCap As Boolean = False)

        Call InitializeState()

        ' The table is laid out in the rectangle inX0, inY0, inW, inH with inRows by inCols cells.
        myTable = New sTextTable(inX0, inY0, inW, inH, inRows, inCols, inShowBorder, inShowHGrid, inShowVGrid, inBorderSides)
        ' Only the local transform is taken from the new table; the global transform is left as
        ' the base entity has it.
        myTransLocal = myTable.TransLocal
        ' Must follow the table's creation, because the property also writes myTable.AllCap and
        ' the constructor call above is not given inAllCap.
        Me.UseAllCapText = inAllCap

        myViews = New cGrViews2D()

    End Sub

    '********************************* InitializeState
    Private Function InitializeState() As FunctionResponse
        ' Initailize abilty to write values to table
        myText = New cGrEntTextInRect(0, 0, "A")
        ' The editor starts with placeholder text and position; Draw2D swaps in the current cell's
        ' text box before drawing it.
        myText.Rotatable = False

    End Function

    '********************************* SetIDName
    Public Sub SetIDName(ByVal inVal As String)

        ' Change both table and graphic entity name
        myTable.IDName = inVal
        Me.IDName = inVal

    End Sub

    '********************************* AllCap
    Public Property UseAllCapText() As Boolean
        ' Autocapitalizes all letters

        Get
            UseAllCapText = myAllCap
        End Get
        Set(ByVal Val As Boolean)

            myAllCap = Val
            ' Kept both here, where the cell setters read it, and on the table.
            myTable.AllCap = Val

        End Set
    End Property

    '********************************* TextTable
    Public Property TextTable() As sTextTable
        Get
            ' Set caption property of table
            myTable.Caption = Me.Caption
            ' The entity's caption is copied in first, so the caller sees it; the setter copies
            ' the table's caption back the other way.
            TextTable = myTable
        End Get

        Set(ByVal Value As sTextTable)
            myTable = Value
            Me.Caption = myTable.Caption
        End Set

    End Property

    '********************************* DefineColumn
    Public Sub DefineColumn(ByVal inID As Integer, ByVal inW As Double, ByVal inCap As String, ByVal inAlign As HorAlignTypes)
        ' Assumes index starts at one for col count

        ' Get the last valid index
        Dim LastIndex As Integer
        ' Upper bound of Cols; with Cols sized 0 to 4, inID 5 is ignored while 1 to 4 are written.
        LastIndex = Me.myTable.Cols.GetUpperBound(0)

        ' Validate incoming data
        If inID > LastIndex Then Exit Sub

        ' Set alignment and caption text
        Me.myTable.Cols(inID).Align = inAlign
        Me.myTable.Cols(inID).Width = inW
        Me.myTable.Cols(inID).Caption.Text = inCap
    End Sub
    '********************************* DefineRow
    Public Sub DefineRow(ByVal inID As Integer, ByVal inH As Double, ByVal inAlign As VerAlignTypes, ByVal ParamArray inTexts() As String)
        ' Texts fill columns 1, 2, ... of the row in order; the table grows to hold the row.
        Call Me.myTable.DefineRow(inID, inH, inAlign, inTexts)
    End Sub

    '********************************* DefineRow
    Public Sub DefineRow(ByVal inID As Integer, ByVal inH As Double, ByVal inAlign As VerAlignTypes, ByVal inNoLine As Boolean, ByVal inTexts() As String)
        ' inNoLine leaves out the grid line of the row, so a label row and the value row below it
        ' read as one box.
        Call Me.DefineRow(inID, inH, inAlign, inTexts)
        ' Runs after the delegate call because that call is what grows the table to hold row inID.
        Me.myTable.Rows(inID).NoLine = inNoLine
    End Sub
    '********************************* AddNewCellView
    Public Function AddNewCellView(ByVal inRow1 As Integer, ByVal inRow2 As Integer, ByVal inCol1 As Integer, ByVal inCol2 As Integer) As cGrView2DCell
        ' Add a new view to cell
        Dim myView As New cGrView2DCell(inRow1, inRow2, inCol1, inCol2)

        ' Stored on the entity, not the table, so Draw2D's view loop positions and draws it;
        ' AddCellView instead hands a view to myTable.
        Call myViews.Add(myView)

        ' Returned so the caller can fill in the view after it is added.
        AddNewCellView = myView

    End Function

    Public Sub AddCellView(ByVal inRow1 As Integer, ByVal inRow2 As Integer, ByVal inCol1 As Integer, ByVal inCol2 As Integer, ByVal inView As sView2D, ByVal inMar As sMargins2D)
        ' Add a new view to cell
        Call Me.myTable.AddCellView(inRow1, inRow2, inCol1, inCol2, inView, inMar)

    End Sub
    '********************************* HeaderLines
    Public Property HeaderLines() As Integer

        Get
            HeaderLines = myTable.HeaderLines
        End Get

        Set(ByVal Value As Integer)
            myTable.HeaderLines = Value
        End Set

    End Property


    '********************************* CellText
    Default Public Property CellText(ByVal inRow As Integer, ByVal inCol As Integer) As String
        Get
            ' Reads the cell's Text member, while the Cell property reads through
            ' myTable.CellText; both setters go through SetCellText.
            CellText = myTable.Text(inRow, inCol).Text
        End Get
        Set(ByVal Value As String)
            Call Me.SetCellText(inRow, inCol, Value)
        End Set
    End Property
    '********************************* Cell
    Public Property Cell(ByVal inRow As Integer, ByVal inCol As Integer) As String
        Get
            Cell = myTable.CellText(inRow, inCol)
        End Get
        Set(ByVal Value As String)
            Call Me.SetCellText(inRow, inCol, Value)
        End Set
    End Property
    '********************************* SetCellText
    Public Sub SetCellText(ByVal inRow As Integer, ByVal inCol As Integer, ByVal inText As String)
        ' The table grows to hold the cell. AllCaps follows the table setting, as in CellFormat.
        myTable.CellText(inRow, inCol) = inText
        ' Set after the assignment, which may create the cell, so every write reapplies the
        ' table-wide all-caps choice.
        myTable.Text(inRow, inCol).Fmt.AllCaps = Me.myAllCap
    End Sub
    '********************************* CellText
    Default Public Property CellText(ByVal inIDName As String) As String
        Get
            CellText = myTable.CellText(inIDName)
        End Get

        Set(ByVal Value As String)
            ' The cell is found by its ID name, and the all-caps choice is passed along with the
            ' text.
            Call Me.myTable.SetCellText(inIDName, Value, Me.myAllCap)
        End Set

    End Property
    '********************************* Cell IDNames
    Public Property CellIDName(ByVal inRow As Integer, ByVal inCol As Integer) As String
        Get
            CellIDName = myTable.Text(inRow, inCol).IDName
        End Get

        Set(ByVal Value As String)
            myTable.Text(inRow, inCol).IDName = Value
        End Set

    End Property

    '********************************* CellFormat
    Public Property CellFormat(ByVal inRow As Integer, ByVal inCol As Integer) As sTextProperties
        Get
            CellFormat = myTable.Text(inRow, inCol).Fmt
        End Get

        Set(ByVal Value As sTextProperties)
            myTable.Text(inRow, inCol).Fmt = Value
            ' The whole format is replaced first, then AllCaps is forced back to the table
            ' setting, so the caller's AllCaps value never sticks.
            myTable.Text(inRow, inCol).Fmt.AllCaps = Me.myAllCap
        End Set

    End Property

    '********************************* BorderFormat
    Public Property BorderFormat() As sDrawProperties
        Get
            BorderFormat = myTable.BorderFmt
        End Get

        Set(ByVal Value As sDrawProperties)
            myTable.BorderFmt = Value
        End Set

    End Property
    '********************************* SetBorderFormat
    Public Sub SetBorderFormat(ByVal LineColor As Color, ByVal FillColor As Color, Optional ByVal Outlined As Boolean = True, Optional ByVal LineWidth As Double = 1, Optional ByVal Filled As Boolean = False, Optional ByVal Transparency As Integer = 0)

        myTable.BorderFmt.Filled = Filled
        myTable.BorderFmt.FillColor1 = FillColor
        myTable.BorderFmt.LineColor = LineColor
        myTable.BorderFmt.LineWidth = LineWidth
        myTable.BorderFmt.Outlined = Outlined
        myTable.BorderFmt.Transparancy = Transparency

    End Sub

    '********************************* SetVGridFormat
    Public Sub SetVGridFormat(ByVal LineColor As Color, Optional ByVal Outlined As Boolean = True, Optional ByVal LineWidth As Double = 1, Optional ByVal LineStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid)

        myTable.VGridFmt.LineColor = LineColor
        myTable.VGridFmt.LineWidth = LineWidth
        myTable.VGridFmt.Outlined = Outlined
        myTable.VGridFmt.LineStyle = LineStyle
        ' Visibility follows Outlined, so passing Outlined False hides the vertical grid lines.
        myTable.VGridFmt.Visible = Outlined

    End Sub
    '********************************* SetHGridFormat
    Public Sub SetHGridFormat(ByVal LineColor As Color, Optional ByVal Outlined As Boolean = True, Optional ByVal LineWidth As Double = 1, Optional ByVal LineStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid)

        myTable.HGridFmt.LineColor = LineColor
        myTable.HGridFmt.LineWidth = LineWidth
        myTable.HGridFmt.Outlined = Outlined
        myTable.HGridFmt.LineStyle = LineStyle
        ' As for the vertical grid, Outlined False hides these lines.
        myTable.HGridFmt.Visible = Outlined

    End Sub
    '********************************* CellFormat
    Public Sub SetColumnFormat(ByVal inID As Integer, ByVal TextColor As Color, ByVal FillColor As Color, Optional ByVal FontSize As Double = 8, Optional ByVal IsBold As Boolean = False, Optional ByVal IsItalic As Boolean = False, Optional ByVal Alignment As HorAlignTypes = HorAlignTypes.Left, Optional ByVal Filled As Boolean = False, Optional ByVal Transparency As Integer = 0)

        Dim LastRow As Integer
        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ' Get last row index
        LastRow = Me.myTable.Rows.GetUpperBound(0)

        ' Set fill 
        ColIndex = inID
        ' ****** Set horizontal alignment
        Me.myTable.Cols(ColIndex).Align = Alignment
        ' Alignment and fill are stored on the column only; each cell's HAlign is left as it was,
        ' unlike SetColumnAlignment.
        Me.myTable.Cols(ColIndex).FillColor = FillColor
        Me.myTable.Cols(ColIndex).Filled = Filled
        Me.myTable.Cols(ColIndex).Transparancy = Transparency

        ' Loop through cells to set format
        For RowIndex = 1 To LastRow
            ' Row 0 is skipped; with Rows bounded at 5, rows 1 to 5 of column inID get these font
            ' settings and the table's all-caps choice.
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Bold = IsBold
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Italic = IsItalic
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Size = FontSize
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Color = TextColor
            Me.myTable.Text(RowIndex, ColIndex).Fmt.AllCaps = Me.myAllCap

        Next
    End Sub

    '********************************* CellFormat
    Public Sub SetRowFormat(ByVal inID As Integer, ByVal TextColor As Color, ByVal FillColor As Color, Optional ByVal FontSize As Double = 8, Optional ByVal IsBold As Boolean = False, Optional ByVal IsItalic As Boolean = False, Optional ByVal Alignment As VerAlignTypes = VerAlignTypes.Mid, Optional ByVal Filled As Boolean = False, Optional ByVal Transparency As Integer = 0)

        Dim LastCol As Integer
        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ' Get last column index
        LastCol = Me.myTable.Cols.GetUpperBound(0)

        ' Set fill 
        RowIndex = inID
        ' ****** Set vertical alignment
        Me.myTable.Rows(RowIndex).Align = Alignment
        ' Mirrors SetColumnFormat: vertical alignment and fill go on the row, font settings on
        ' cells 1 to the last column.
        Me.myTable.Rows(RowIndex).FillColor = FillColor
        Me.myTable.Rows(RowIndex).Filled = Filled
        Me.myTable.Rows(RowIndex).Transparancy = Transparency

        ' Loop through cells to set format
        For ColIndex = 1 To LastCol
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Bold = IsBold
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Italic = IsItalic
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Size = FontSize
            Me.myTable.Text(RowIndex, ColIndex).Fmt.Color = TextColor
            Me.myTable.Text(RowIndex, ColIndex).Fmt.AllCaps = Me.myAllCap

        Next
    End Sub

    Public Function SetColumnAlignment(ByVal inID As Integer, ByVal inAlign As HorAlignTypes) As FunctionResponse

        Dim LastRow As Integer
        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ' Get last row index
        LastRow = Me.myTable.Rows.GetUpperBound(0)

        ' Set fill 
        ColIndex = inID
        ' ****** Set horizontal alignment
        Me.myTable.Cols(ColIndex).Align = inAlign

        ' Loop through cells to set alignment
        For RowIndex = 1 To LastRow
            ' Unlike SetColumnFormat, each cell's own HAlign is also set, for rows 1 to LastRow.
            Me.myTable.Text(RowIndex, ColIndex).Fmt.HAlign = inAlign
        Next
    End Function

    '********************************* CellFormat
    Public Sub SetCellImage(ByVal inFile As String, ByVal inRow1 As Integer, ByVal inRow2 As Integer, ByVal inCol1 As Integer, ByVal inCol2 As Integer)

        Dim myView As New sCellView2D(inRow1, inRow2, inCol1, inCol2, inFile)

        ' Goes into the table's CellViews, not myViews, so Draw2D's view loop does not fit it.
        myTable.CellViews.Add(myView)

    End Sub


    '******************************** SelectAtPoint (Overrides)
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' Determines if selected at target point (inX,inY)

        Dim LastRowIndex As Integer
        Dim LastColIndex As Integer
        Dim RowIndex As Integer
        Dim ColIndex As Integer
        ' Shadows the Selected property inside this method; the property is set only at the end,
        ' through MyBase.
        Dim Selected As Boolean

        LastRowIndex = Me.myRowY.GetUpperBound(0)
        LastColIndex = Me.myColX.GetUpperBound(0)
        Selected = False

        ' Before 
        If Me.myCurRow > 0 And Me.myCurCol > 0 Then
            ' Pending text is committed to the previously picked cell before a new cell is
            ' searched for.
            If Me.myCurrText <> "" Then
                Call Me.SetCellText(Me.myCurRow, Me.myCurCol, Me.myCurrText)
            End If

        End If

        ' Rows are tested between consecutive boundaries with strict comparisons, so a point
        ' exactly on a grid line hits nothing. Example: myRowY values 10, 8, 6 at indices 1 to 3
        ' give rows 1 and 2, and inY 7 falls in row 2.
        For RowIndex = 1 To LastRowIndex - 1
            If inY < myRowY(RowIndex) And inY > Me.myRowY(RowIndex + 1) Then
                ' We are in a row
                For ColIndex = 1 To LastColIndex - 1
                    If inX > Me.myColX(ColIndex) And inX < Me.myColX(ColIndex + 1) Then
                        ' We have found cell
                        Selected = True
                        ' Only a hit changes the current cell; a miss returns False but leaves the
                        ' earlier row and column in place.
                        Me.myCurRow = RowIndex
                        Me.myCurCol = ColIndex
                        Exit For
                    End If
                Next
                If Selected Then Exit For
            End If
        Next
        SelectAtPoint = Selected
        ' Set through MyBase so the overridden Selected setter, which would commit pending text a
        ' second time, is bypassed.
        MyBase.Selected = Selected

    End Function


    '****************************** Draw2D(GDI) 
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' Truly is called from cObjectDetail.Draw method

        Dim Ctr As Integer
        Dim Cnt As Integer
        Dim MyRect As sRectangle2D
        Dim myView As cGrView2DCell

        ' Write graphic entities for table here. No providing
        If Me.Selected = True AndAlso Me.myAllowTextEdit = True Then
            ' Draw text box
            Me.myText.Selected = True
            ' The editor takes the current cell's text box from the table before drawing.
            Dim myTextBox As sTextBox = myTable.GetCellTextBox(Me.myCurRow, Me.myCurCol)
            Me.myText.TextBox = myTextBox
            Me.myText.Draw2D(inPaper, inViewer)
        End If

        ' Draw table 
        myTable.TransGlobal = Me.TransformsGlobal
        ' Together with the line above, pushes the entity's transforms into the table so moves and
        ' rotations of the entity show in the drawn table.
        myTable.TransLocal = Me.TransformsLocal
        Call myTable.Draw2D(inPaper, inViewer)

        ' Table Column and Row Positions
        myColX = myTable.ColXCords
        ' Read after drawing, so SelectAtPoint and GetRectFromTableCells use the positions from
        ' the latest draw.
        myRowY = myTable.RowYCords


        ' Draw Views at 
        Cnt = Me.myViews.Count

        For Ctr = 0 To Cnt - 1
            myView = DirectCast(myViews.Item(Ctr), cGrView2DCell)
            With myView
                ' The view's cell span becomes a rectangle, shrunk by its margins, and the view is
                ' scaled into it keeping its aspect before drawing.
                MyRect = GetRectFromTableCells(.RowStart, .RowEnd, .ColStart, .ColEnd)
                Call MyRect.AdjustByMargins(.Margins)
                Call myViews.Item(Ctr).ScaleToFitRectangle(MyRect, True)
                Call myViews.Item(Ctr).Draw2D(inPaper, inViewer)
            End With
        Next


    End Function

    ''' <summary>
    ''' Builds a rectangle from boundary indices inC1 to inC2 and inR1 to inR2 using the captured
    ''' coordinates; Y1 comes from inR2, the lower boundary since Y falls downward. Example:
    ''' myColX(1)=0, myColX(3)=40, myRowY(1)=10, myRowY(2)=8 give X1 0, width 40, Y1 8, height 2.
    ''' </summary>
    Private Function GetRectFromTableCells(ByVal inR1 As Integer, ByVal inR2 As Integer, ByVal inC1 As Integer, ByVal inC2 As Integer) As sRectangle2D

        GetRectFromTableCells.X1 = Me.myColX(inC1)
        GetRectFromTableCells.Width = Me.myColX(inC2) - Me.myColX(inC1)
        GetRectFromTableCells.Y1 = Me.myRowY(inR2)
        GetRectFromTableCells.Height = Math.Abs(Me.myRowY(inR1) - Me.myRowY(inR2))
    End Function
    '******************************** UpdateBounds
    Public Overrides Sub UpdateBounds(ByRef inBound As sBounds2D, Optional ByVal ReCompute As Boolean = True)
        ' The table is placed by the entity's transforms, as in Draw2D.
        myTable.TransGlobal = Me.TransformsGlobal
        myTable.TransLocal = Me.TransformsLocal
        Call myTable.UpdateBounds(inBound)
    End Sub
    '**************************** SelectInRectangle APP DEFINED
    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    End Function


    Private Sub myText_TextChanged(ByVal Source As cGraphicEntity, ByVal outText As String) Handles myText.TextChanged

        ' Empty text is ignored, so the editor cannot clear a cell through this event.
        If outText <> "" Then
            Call Me.SetCellText(Me.myCurRow, Me.myCurCol, outText)
        End If

    End Sub

    '******************************** WriteToGraphicFile
    Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse

        Dim Ctr As Integer
        Dim Cnt As Integer
        Dim MyRect As sRectangle2D
        Dim myView As cGrView2DCell

        ' Write table
        myTable.TransGlobal = Me.TransformsGlobal
        myTable.TransLocal = Me.TransformsLocal
        ' Same sequence as Draw2D: sync transforms, write the table, capture boundaries, then fit
        ' and write each entity view.
        Call myTable.WriteToGraphicFile(inGRFile)

        ' Table Column and Row Positions
        myColX = myTable.ColXCords
        myRowY = myTable.RowYCords

        ' Draw Views 
        Cnt = Me.myViews.Count

        For Ctr = 0 To Cnt - 1
            myView = DirectCast(myViews.Item(Ctr), cGrView2DCell)
            With myView
                MyRect = GetRectFromTableCells(.RowStart, .RowEnd, .ColStart, .ColEnd)
                Call MyRect.AdjustByMargins(.Margins)
                Call myViews.Item(Ctr).ScaleToFitRectangle(MyRect, True)
                Call myViews.Item(Ctr).WriteToGraphicFile(inGRFile)
            End With
        Next


    End Function  ' WriteToGraphicFile

    '****************************** Selected
    Public Overrides Property Selected() As Boolean
        Get
            Selected = MyBase.Selected
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Selected = Value

            ' Setting Selected either way commits pending text to the current cell, once a cell
            ' has been picked.
            If Me.myCurRow > 0 And Me.myCurCol > 0 Then
                If Me.myCurrText <> "" Then
                    Call Me.SetCellText(Me.myCurRow, Me.myCurCol, Me.myCurrText)
                End If
            End If
        End Set
    End Property

End Class
