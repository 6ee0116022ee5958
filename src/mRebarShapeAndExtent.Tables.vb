Option Compare Text
Option Explicit On

Partial Friend Module mRebarShapeAndExtent
    '---------------------------------------------------------------------------------
    Private Function GetText(ByVal inCap As String, ByVal inX1 As Double, ByVal inY1 As Double, _
                             ByVal inColor As Color, ByVal inSize As Double, _
                             ByVal inHAlign As HorAlignTypes, ByVal inVAlign As VerAlignTypes) As sTextBox
        'this function makes a text box of the given colour, size and alignment.
        GetText = New sTextBox(inCap, New sPoint2D(inX1, inY1), 0.0#)
        GetText.TextProps = New sTextProperties(inColor, "Arial", inSize, 0.0#, inVAlign, inHAlign, False, False, 0)
    End Function
    '---------------------------------------------------------------------------------
    Private Function GetDimLine(ByVal inCap As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, _
                                ByVal inColor As Color, ByVal inSize As Double, _
                                ByVal inHAlign As HorAlignTypes, ByVal inVAlign As VerAlignTypes) As sDimLine2D
        'this function makes a dimension line whose text has the given colour, size and alignment.
        GetDimLine = New sDimLine2D(inCap, inX1, inY1, inX2, inY2)
        GetDimLine.TextProps = New sTextProperties(inColor, "Arial", inSize, 0.0#, inVAlign, inHAlign, False, False, 0)
    End Function
    '----------------------------------------------------------------------
    ''' <summary>
    ''' The shape codes of ACI 315 that the detailer makes, each with a sample #4 bar drawn with its
    ''' dimensions, and the bar call notation.
    ''' </summary>
    Private Function RebarShapesTable_ACI_315_05(ByVal inCap As String) As sView2D
        Dim codes() As String = {"00", "11", "12", "13", "15", "51", "52", "63", "62"}
        Dim shapes() As RebarShapeCodes = {RebarShapeCodes.Straight, RebarShapeCodes.Straight, RebarShapeCodes.Straight, _
                                           RebarShapeCodes.Straight, RebarShapeCodes.Straight, RebarShapeCodes.Rectangular, _
                                           RebarShapeCodes.Rectangular, RebarShapeCodes.RectangularLapped, RebarShapeCodes.RectangularLapped}
        Dim ends1() As RebarEndCodes = {RebarEndCodes.Cut, RebarEndCodes.Bend90, RebarEndCodes.Bend90, RebarEndCodes.Bend180, _
                                        RebarEndCodes.Bend180, RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend90, RebarEndCodes.Bend135}
        Dim ends2() As RebarEndCodes = {RebarEndCodes.Cut, RebarEndCodes.Cut, RebarEndCodes.Bend90, RebarEndCodes.Cut, _
                                        RebarEndCodes.Bend90, RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend90, RebarEndCodes.Bend135}
        Return RebarShapesTable(inCap, codes, shapes, ends1, ends2)
    End Function
    ''' <summary>
    ''' The shape codes of BS 8666 that the detailer makes, each with a sample bar drawn with its
    ''' dimensions, and the bar call notation.
    ''' </summary>
    Private Function RebarShapesTable_BS_8666_05(ByVal inCap As String) As sView2D
        Dim codes() As String = {"00", "11", "13", "21", "22", "51", "63"}
        Dim shapes() As RebarShapeCodes = {RebarShapeCodes.Straight, RebarShapeCodes.Straight, RebarShapeCodes.Straight, _
                                           RebarShapeCodes.Straight, RebarShapeCodes.Straight, RebarShapeCodes.Rectangular, _
                                           RebarShapeCodes.RectangularLapped}
        Dim ends1() As RebarEndCodes = {RebarEndCodes.Cut, RebarEndCodes.Bend90, RebarEndCodes.Bend180, RebarEndCodes.Bend90, _
                                        RebarEndCodes.Bend180, RebarEndCodes.Bend135, RebarEndCodes.Bend135}
        Dim ends2() As RebarEndCodes = {RebarEndCodes.Cut, RebarEndCodes.Cut, RebarEndCodes.Cut, RebarEndCodes.Bend90, _
                                        RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend135}
        Return RebarShapesTable(inCap, codes, shapes, ends1, ends2)
    End Function
    ''' <summary>
    ''' A three column table: the code in the first column and its sample bar over the other two.
    ''' Each entry takes two rows, the second holding the lower half of the drawing; the bar call
    ''' notation rows follow the shapes.
    ''' </summary>
    Private Function RebarShapesTable(ByVal inCap As String, ByVal inCodes() As String, ByVal inShapes() As RebarShapeCodes, _
                                      ByVal inEnds1() As RebarEndCodes, ByVal inEnds2() As RebarEndCodes) As sView2D
        Dim nShapes As Integer = inCodes.Length
        Dim notations() As String = {"Slab/Mat Plan", "Beam/Column Elevation"}
        Dim nRows As Integer = 1 + 2 * (nShapes + notations.Length)
        Dim h As Double = nRows * 0.4
        Dim mar As New sMargins2D(0.1, 0.1, 0.1, 0.1, False)
        Dim tab As New sTextTable(0, 0, 5.0, h, nRows, 3, True, True, True)
        tab.Caption = inCap
        tab.HeaderLines = 1
        tab.DefineRow(1, 0.5, VerAlignTypes.Mid, "Code", "Shape", "")
        Dim row As Integer = 2
        For i As Integer = 0 To nShapes - 1
            AddRowToShapeTable(tab, row, inCodes(i), inShapes(i), inEnds1(i), inEnds2(i), mar)
            tab.DefineRow(row + 1, 0.8, VerAlignTypes.Mid, "", "")
            row += 2
        Next
        For i As Integer = 0 To notations.Length - 1
            AddRowToNotationTable(tab, row, notations(i), mar)
            tab.DefineRow(row + 1, 0.8, VerAlignTypes.Mid, "", "")
            row += 2
        Next
        Dim aView As New sView2D(inCap)
        aView.Caption.Visible = False
        aView.Tables.Add(tab)
        aView.UpdateEntitiesList()
        aView.ComputeBounds()
        Return aView
    End Function
End Module
