' Builds the drawing views for a stack of hot-rolled steel columns. The stack is held in an
' sEDColumnStackHRS object. Assigning that object through SDColumnObject triggers
' DefineDefaultViews, which creates elevation base views and one section base view. Column numbers
' are recorded in each view's Tag or IDTag. GenerateNewView later reads those tags back, so
' GenerateElevationView and GenerateSectionView draw only the columns each view was given.
' GetSimilarDetObjIDs and Bounds expose the similar-object list and the 3D extent of the stack's
' centre line.
Option Compare Text
Public Class cDetObjColumnStackHRS
    Inherits cDetObjectColumn
    Private mySDObj As sEDColumnStackHRS
#Region " Constructors "
    Public Sub New()
        XMLTag = "DetObjColumnStackHRS"
        ClassName = "DetObjColumnStackHRS"
    End Sub
    ''' <summary>
    ''' Same setup as the parameterless constructor, and also records the identifier and member type
    ''' passed in.
    ''' </summary>
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes)
        XMLTag = "DetObjColumnStackHRS"
        ClassName = "DetObjColumnStackHRS"
        IDName = inIDName
        MemberType = inType
    End Sub
#End Region
#Region " Properties & Public MustOverrides "
    ''' <summary>
    ''' The setter rebuilds the default views straight away. Because of that, SDColumnObject should
    ''' be assigned only once the stack's columns, heights and caption data are in place.
    ''' </summary>
    Public Property SDColumnObject() As sEDColumnStackHRS
        Get
            Return mySDObj
        End Get
        Set(ByVal Value As sEDColumnStackHRS)
            mySDObj = Value
            DefineDefaultViews()
            IsDetailed = ToBeDetailed
        End Set
    End Property
#End Region
#Region " Default Views Generator"
    ''' <summary>
    ''' Splits the stack into elevation views that each fit the sheet's net height less 4. Each
    ''' view's Tag gets the 1-based column numbers it shows, separated by spaces. It then adds one
    ''' cross-section view for column 1. BaseViews.Item(cntr) is taken to be the view just added,
    ''' which holds only when the collection starts empty.
    ''' </summary>
    Private Sub DefineDefaultViews()
        Dim aCount, cntr, xsCount As Integer
        Dim j, sScale As Double
        Dim aCaption As String
        Dim eleScale, lenOnSheet As Double
        Dim viewTag As String
        Dim aSecCut As sLine3D
        Dim aRefPt As sPoint3D
        Dim bnds As sBounds3D
        sScale = cAppDet.PrefMain.Memb.ColumnHRS.DefScales.ScaleX
        j = sScale
        xsCount = cAppDet.PrefMain.Memb.ColumnHRS.DefScales.NoOfXS
        ' lenOnSheet is in sheet units, while column heights divided by the view scale j are
        ' compared against it.
        lenOnSheet = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 4
        aSecCut = New sLine3D
        aRefPt = New sPoint3D
        bnds = New sBounds3D(0, 0, 0, 0, 0, 0)
        '=== Define the elevation views
        aCount = mySDObj.Columns.Count
        cntr = 0
        If aCount > 0 Then
            ' The stack's total scaled height decides whether the first view is captioned with a
            ' "-1" suffix, that is, whether more than one elevation view is expected.
            eleScale = mySDObj.Height / j
            If eleScale > lenOnSheet Then
                aCaption = Me.Caption & ":Elevation-1"
            Else
                aCaption = Me.Caption & ":Elevation"
            End If
            AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), aCaption, _
                    MemberDetViewTypes.Elevation, sScale, j, bnds, aSecCut, aRefPt, "")
            BaseViews.Item(cntr).Tag = "1"
            eleScale = mySDObj.Columns(1).Height / j
            ' Worked example: scale 48, three columns of height 144 and lenOnSheet 7. Column 1
            ' gives 3. Column 2 gives 6, which is below 7, so the tag becomes "1 2". Column 3
            ' gives 9, so "Elevation-2" is added with tag "3" and the running total restarts at 3.
            For cnt As Integer = 2 To aCount
                eleScale = eleScale + mySDObj.Columns(cnt).Height / j
                ' A running total exactly equal to lenOnSheet also starts a new view, because the
                ' test is strictly less-than.
                If eleScale < lenOnSheet Then
                    BaseViews.Item(cntr).Tag = BaseViews.Item(cntr).Tag.ToString & " " & cnt.ToString
                Else
                    aCaption = Me.Caption & ":Elevation-" & (cntr + 2).ToString
                    AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), aCaption, _
                                    MemberDetViewTypes.Elevation, sScale, j, bnds, aSecCut, aRefPt, "")
                    ' The running total restarts from the column that opened the new view, so that
                    ' column counts toward the new sheet's length.
                    eleScale = mySDObj.Columns(cnt).Height / j
                    cntr = cntr + 1
                    BaseViews.Item(cntr).Tag = cnt.ToString
                End If
            Next
        End If
        '==== Define just the first X-Section View
        sScale = cAppDet.PrefMain.Memb.ColumnHRS.DefScales.ScaleXsX
        j = sScale
        ' The section view gets a fixed reference point and its own cross-section scale, separate
        ' from the elevation scale.
        aRefPt = New sPoint3D(500, 600, 0)
        bnds = New sBounds3D(0, 0, 0, 0, 0, 0)
        xsCount = mySDObj.Columns.Count
        cntr = 1
        viewTag = cntr
        aCaption = Me.Caption & ":" & cAppDet.PrefMain.Memb.ColumnHRS.DefScales.GetSectionCaption(cntr)
        Dim aDetView As cDetBaseView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                        aCaption, MemberDetViewTypes.Section, sScale, j, bnds, aSecCut, aRefPt, "")
        ' IDTag "1" is read back by GenerateSectionView as the column index whose cross-section is
        ' drawn.
        aDetView.IDTag = viewTag
        myBaseViews.SetDetObject(Me)
    End Sub
#End Region
#Region " Detailed Views Generators "
    ''' <summary>
    ''' Only Elevation and Section views produce geometry. SectionNoBars and Table views are
    ''' accepted but left unchanged, and OK is returned in every case.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Elevation
                GenerateElevationView(inView)
            Case MemberDetViewTypes.Section
                GenerateSectionView(inView)
            Case MemberDetViewTypes.SectionNoBars
            Case MemberDetViewTypes.Table
        End Select
        Return FunctionResponse.OK
    End Function
    '=== View Generator Procedures
    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim itm, itmCount, cntr, maxCounts, viewCntr As Integer
        Dim xScale, yScale, textGap As Double
        Dim aView2D As New sView2D("Test")
        Dim someStrings As String()
        Dim dimlines As sDimLines2D
        Dim aLine As sLine2D, theScale As Double
        Dim aBounds As sBounds2D
        Dim aPolys As sPolygons2D
        Dim aString As String
        '=== Note:  aBounds are the bounds of an individual DetObject
        '===        bottomY is the bottom Y of the aggregate of bounds
        Dim x1, y As Double
        Dim bottomY As Double
        Dim aLines As sLines2D
        Dim aSymLine As sLine2D, nameTextLength As Integer
        Dim someAnnos As sAnnotations2D
        Dim aTextPt As sPoint2D
        Dim aText As sTextBox
        Dim aSecCut As sSectionCut2D
        Dim secMarkStory, secMarkCaption As String
        '=== Start the view to be generated
        '=== Get the areas into the viewArea straight from the column object(s)
        xScale = inView.ScaleX
        yScale = inView.ScaleY
        '=== First do the elevation of columns in the model
        maxCounts = mySDObj.Columns.Count
        textGap = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits
        bottomY = 0
        ' The view's Tag, for example "1 2", is split into column numbers. cntr becomes the last
        ' index of that list.
        someStrings = CStr(inView.Tag).Split(" ".ToCharArray)
        cntr = someStrings.GetUpperBound(0)
        '=== Snap a line from the mid point of the story level below and above the columns
        '===  to the ends of the columns
        If maxCounts > 0 Then
            aTextPt = mySDObj.CLine.Pt1.ToPoint2D
            ' The cut line for elevation polygons is horizontal, 200 units wide, and sits 1 unit
            ' below the first point of the stack centre line.
            aLine = New sLine2D(aTextPt.X - 100, aTextPt.Y - 1, aTextPt.X + 100, aTextPt.Y - 1)
        End If
        '=== Draw the columns
        For itmCount = 1 To maxCounts
            ' A column is drawn only when its number appears in this view's tag, so each elevation
            ' shows just its own share of the stack.
            For itm = 0 To cntr
                If CInt(someStrings(itm)) = itmCount Then
                    aPolys = mySDObj.Columns(itmCount).GetPolygonsInElevation(aLine, 24)
                    aPolys.AssignDispTag(RCDetViewItems.ColumnEle.ToString)
                    aBounds = New sBounds2D(0)
                    aPolys.UpdateBounds(aBounds)
                    bottomY = mySDObj.Columns(itmCount).ZOffset
                    ' Polygons are shifted up by the column's ZOffset. The dimension and
                    ' section-cut heights below add the same bottomY so they line up with the
                    ' moved shapes.
                    aPolys.Move(0, bottomY)
                    aView2D.Areas.Add(aPolys)
                    '=== Now the Dimensions for the columns
                    x1 = aBounds.MinX - textGap
                    y = aBounds.MinY + bottomY
                    Dim x2 As Double = aBounds.MaxX
                    Dim y1 As Double = aBounds.MaxY + bottomY
                    aString = cApp.WorkUnits.ConvertUnitAndFormatNumber(Math.Abs(y1 - y), DataTypes.Length)
                    dimlines.Add(New sDimLine2D(aString, x1, y, x1, y1) With {.DispTag = RCDetViewItems.ColumnDim.ToString})
                    '=== Now the story text
                    theScale = cApp.CurrentTextSizeInInch
                    ' Story name and elevation come from the model using the column's StoryID. The
                    ' level line is drawn at that elevation, not at the column's own geometry.
                    y = cAppDet.DetModel.StoryElevation(mySDObj.Columns(itmCount).StoryID)
                    aString = cAppDet.DetModel.StoryName(mySDObj.Columns(itmCount).StoryID)
                    theScale = theScale * inView.ScaleX * 0.9
                    If aString <> "" Then nameTextLength = aString.Length
                    ' The level line's width is based on at least 8 characters. Example: text size
                    ' 0.1 and ScaleX 48 give 4.32 per character, so an 8-character minimum makes a
                    ' 34.56-unit line. That line ends at the dimension line's x.
                    nameTextLength = Math.Max(nameTextLength, 8)
                    x1 = x1 - theScale * nameTextLength
                    x2 = x1 + theScale * nameTextLength
                    aSymLine = New sLine2D(x1, y, x2, y)
                    aSymLine.DispTag = RCDetViewItems.WallEle.ToString
                    aLines.Add(aSymLine)
                    aText = New sTextBox(aString, aSymLine.GetMidPoint, 0)
                    aText.DisplayTag = RCDetViewItems.StoryID.ToString
                    someAnnos.Add(aText)
                    ' The same text box is reused for the elevation label, "(EL. value)", placed
                    ' at the level line's midpoint.
                    aText.Text = "(EL. " & cApp.WorkUnits.ConvertUnitAndFormatNumber(y, DataTypes.Length) & ")"
                    aText.RefPoint = aSymLine.GetMidPoint
                    aText.DisplayTag = RCDetViewItems.StoryLevel.ToString
                    someAnnos.Add(aText)
                    '=== Now the Level Symbol
                    someAnnos.Add(New sSymbol2D(Symbol2DTypes.LevelSymbol, "", aSymLine) With {.DisplayTag = RCDetViewItems.ColumnDim.ToString})
                    '=== Now lets generate the Section Cut
                    '===  for only the 1 st Column
                    If itmCount = 1 Then
                        x1 = aBounds.MinX - textGap / 2
                        y = aBounds.MinY + bottomY + aBounds.Height / 2
                        x2 = aBounds.MaxX + textGap
                        y1 = y
                        aSymLine = New sLine2D(x1, y, x2, y1)
                        ' The section mark is linked to the first Section base view found. If none
                        ' exists, secMarkStory stays empty.
                        For viewCntr = 0 To myBaseViews.Count - 1
                            If myBaseViews.Item(viewCntr).ViewType = MemberDetViewTypes.Section Then
                                secMarkStory = myBaseViews.Item(viewCntr).IDName
                                Exit For
                            End If
                        Next
                        secMarkCaption = cAppDet.PrefMain.Memb.ColumnHRS.DefScales.GetSectionName(1)
                        aSecCut = New sSectionCut2D(secMarkCaption, DetModelTypes.ColumnsHRS, secMarkStory, aSymLine)
                        aSecCut.DisplayTag = RCDetViewItems.SectionMarkCol.ToString
                        aView2D.Annotations.Add(aSecCut)
                    End If
                End If
            Next
        Next
        '=== Store the lines and the annotations
        aView2D.DimLines.Add(dimlines)
        aView2D.Lines.Add(aLines)
        aView2D.Annotations.Add(someAnnos)
        aView2D.Caption.MainText = inView.Caption
        aView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = aView2D
    End Function
    ''' <summary>
    ''' Draws the cross-section of the column whose number is held in IDTag. It adds the shape,
    ''' dimension lines offset by 6, and the section's IDName on a baseline 6 units below the shape.
    ''' </summary>
    Private Function GenerateSectionView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim maxCnt, secNoInt As Integer
        Dim xScale, yScale As Double
        Dim aView2D As New sView2D("Test")
        Dim aBounds As sBounds2D
        Dim dimlines As sDimLines2D
        Dim aSymLine As sLine2D
        Dim aText As sTextBox
        '=== Get the areas into the viewArea straight from the column object(s)
        maxCnt = mySDObj.Columns.Count
        secNoInt = CInt(inView.IDTag)
        xScale = inView.ScaleX
        yScale = inView.ScaleY
        ' IDTag must convert to an integer that is a valid 1-based column index, otherwise the
        ' lookup fails.
        Dim aPolys As sPolygons2D = mySDObj.Columns(secNoInt).XSection.GetPolygons(True)
        aPolys.AssignDispTag(RCDetViewItems.ColumnXS.ToString)
        aView2D.Areas.Add(aPolys)
        aBounds = New sBounds2D(0)
        aPolys.UpdateBounds(aBounds)
        dimlines = mySDObj.Columns(secNoInt).XSection.GetDimLines(6, 6)
        dimlines.AssignDispTag(RCDetViewItems.ColumnDimXS.ToString)
        aView2D.DimLines.Add(dimlines)
        aSymLine = New sLine2D(aBounds.MinX - 6, aBounds.MinY - 6, aBounds.MaxX + 6, aBounds.MinY - 6)
        aView2D.Points.Add(aSymLine.GetMidPoint)
        aText = New sTextBox(mySDObj.Columns(secNoInt).XSection.IDName, aSymLine.GetMidPoint, 0)
        aText.DisplayTag = RCDetViewItems.BeamNo.ToString
        aView2D.Annotations.Add(aText)
        '=== Store the lines and the annotations
        aView2D.Caption.MainText = inView.Caption
        aView2D.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = aView2D
    End Function
#End Region
#Region " Similar DetObjs & Bounds Generators "
    ''' <summary>
    ''' Returns the comma-separated SimilarList only when this object is the master. Otherwise the
    ''' function ends without a value and returns Nothing. Empty entries are skipped, and this
    ''' object's own IDName is skipped unless inIncludeSelf is set.
    ''' </summary>
    Public Overrides Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean, Optional ByVal inIncludeSelf As Boolean = False) As String()
        If mySDObj.IsMaster Then
            Dim aStr As String = mySDObj.SimilarList
            If aStr <> "" Then
                Dim bits As String() = aStr.Split(",".ToCharArray)
                If bits IsNot Nothing Then
                    Dim upperBound As Integer = bits.GetUpperBound(0)
                    Dim offset As Integer
                    ' With inZeroBased the first ID lands at index 0. Otherwise index 0 is left as
                    ' Nothing and IDs start at 1.
                    If inZeroBased Then offset = -1 Else offset = 0
                    Dim response(upperBound + offset + 1) As String
                    Dim newCntr As Integer = offset
                    For cnt As Integer = 0 To upperBound
                        If bits(cnt) <> "" Then
                            If inIncludeSelf Then
                                newCntr = newCntr + 1
                                response(newCntr) = bits(cnt)
                            ElseIf bits(cnt) <> mySDObj.IDName Then
                                newCntr = newCntr + 1
                                response(newCntr) = bits(cnt)
                            End If
                        End If
                    Next
                    ' Example: the list "A,B,C" with self "B", zero-based, gives {"A","C"}.
                    ' One-based, it gives {Nothing,"A","C"}. If every entry is skipped in
                    ' zero-based mode, the ReDim to -1 yields an empty array.
                    ReDim Preserve response(newCntr)
                    Return response
                End If
            End If
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The box spans the two end points of the centre line, so it reflects the column axis only and
    ''' not the section size.
    ''' </summary>
    Public Overrides Function Bounds() As sBounds3D
        Dim pts As sLine3D = mySDObj.CLine
        Bounds = New sBounds3D(pts.Pt1.X, pts.Pt1.Y, pts.Pt1.Z, pts.Pt2.X, pts.Pt2.Y, pts.Pt2.Z)
    End Function
#End Region
End Class
