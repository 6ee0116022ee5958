Option Compare Text

''' <summary>
''' A sheet of paper holding views and tables: the base of the drawing sheets (cDrawing) and the
''' page a view or a design report is printed on. Sizes are in page units (inches for printed
''' pages); the origin is the lower-left corner of the sheet. The page's graphic objects are its
''' views (GrObjects and GrViews are the same list); the tables and the page header are drawn with
''' them.
''' </summary>
Public Class cReportPage
    Inherits cGraphicModel

    Protected mySize As sRectangle2D
    Protected myMargins As sMargins2D

    Private myGrViews As cGrViews2D
    Private myTables As cGrEntTables
    ''' <summary>
    ''' Header across the top of the client area (report page header title block); Nothing on
    ''' sheets made without a style, such as drawings.
    ''' </summary>
    Private myHeader As cGrView2D
    Private myAlignLines As sLines2D

    ''' <summary>
    ''' Height of the page header in page units.
    ''' </summary>
    Private Const HeaderHeight As Double = 0.75

    Public Sub New()
        MyBase.New()
        XMLTag = "ReportPage"
        myGrViews = New cGrViews2D
        GrObjects = myGrViews
        myTables = New cGrEntTables
    End Sub

    ''' <summary>
    ''' A page inW wide and inH high with the given margins. The SingleView style puts the report
    ''' header (project, title, page number, date, names) across the top inside the margins.
    ''' </summary>
    Public Sub New(ByVal inW As Double, ByVal inH As Double, ByVal inMargins As sMargins2D, ByVal inStyle As StdReportPageStyles)
        Me.New()
        mySize = New sRectangle2D(0, 0, inW, inH)
        myMargins = inMargins
        Select Case inStyle
            Case StdReportPageStyles.SingleView
                Dim tArea As sRectangle2D = mySize
                tArea.AdjustByMargins(myMargins)
                Dim tHeader As New cGrEntTitleBlock(tArea.X1, tArea.GetY2 - HeaderHeight, tArea.Width, HeaderHeight, _
                                                   StdTitleBlockStyles.ReportPageHeader, False)
                myHeader = tHeader.GetGrView2D
                myHeader.ComputeBounds()
                myHeader.Selectable = False
        End Select
    End Sub

#Region " Properties "

    ''' <summary>
    ''' The page's views; the same list as GrObjects.
    ''' </summary>
    Public ReadOnly Property GrViews() As cGrViews2D
        Get
            Return myGrViews
        End Get
    End Property

    Public ReadOnly Property Tables() As cGrEntTables
        Get
            Return myTables
        End Get
    End Property

    ''' <summary>
    ''' The sheet itself, from 0, 0 to its width and height.
    ''' </summary>
    Public ReadOnly Property PageSize() As sRectangle2D
        Get
            Return mySize
        End Get
    End Property

    ''' <summary>
    ''' Text of a header cell by its cell ID ("Project", "Title", "PageNo", "Date", "Designed",
    ''' "Drawn", "Checked", "Approved").
    ''' </summary>
    Public Property HeaderText(ByVal inCellID As String) As String
        Get
            Return myHeader(inCellID)
        End Get
        Set(ByVal Value As String)
            myHeader(inCellID) = Value
        End Set
    End Property

    ''' <summary>
    ''' The area inside the margins, less the page header.
    ''' </summary>
    Public Overridable ReadOnly Property ClientArea() As sRectangle2D
        Get
            Dim outRect As sRectangle2D = mySize
            outRect.AdjustByMargins(myMargins)
            If myHeader IsNot Nothing Then outRect.Height = outRect.Height - HeaderHeight
            Return outRect
        End Get
    End Property

#End Region

#Region " Layout "

    ''' <summary>
    ''' Moves the views together so the middle of their bounds is the middle of the client area.
    ''' </summary>
    Public Sub CenterObjects()
        Dim tBounds As sBounds2D = GetObjectsBounds()
        If Not tBounds.IsValid Then Exit Sub
        Dim tArea As sRectangle2D = ClientArea
        Dim tDx As Double = tArea.GetMidX - (tBounds.MinX + tBounds.MaxX) / 2
        Dim tDy As Double = tArea.GetMidY - (tBounds.MinY + tBounds.MaxY) / 2
        For i As Integer = 0 To GrObjects.Count - 1
            GrObjects.Item(i).Move(tDx, tDy, 0)
        Next
    End Sub

    ''' <summary>
    ''' Records the scale the page is laid out at in its local transform; the views have already
    ''' been brought to that scale, so their geometry is not changed here.
    ''' </summary>
    Public Sub ScaleLocal(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        myTransLocal.Sx = Sx
        myTransLocal.Sy = Sy
    End Sub

    ''' <summary>
    ''' Union of the projected bounds of the alive objects.
    ''' </summary>
    Private Function GetObjectsBounds() As sBounds2D
        Dim tBounds As New sBounds2D(0)
        For i As Integer = 0 To GrObjects.Count - 1
            If GrObjects.Item(i).Alive Then tBounds.Update(GrObjects.Item(i).ProjectedBounds)
        Next
        Return tBounds
    End Function

    ''' <summary>
    ''' Lines along the edges and middles of every alive view that is not selected, across the
    ''' client area, for a moved view to line up with.
    ''' </summary>
    Protected Overridable Sub GenerateObjectAlignLines()
        Dim tArea As sRectangle2D = ClientArea
        Dim tB As sBounds2D
        myAlignLines = New sLines2D(0)
        For i As Integer = 0 To GrObjects.Count - 1
            If GrObjects.Item(i).Alive And Not GrObjects.Item(i).Selected Then
                tB = GrObjects.Item(i).ProjectedBounds
                For Each tX As Double In New Double() {tB.MinX, (tB.MinX + tB.MaxX) / 2, tB.MaxX}
                    myAlignLines.Add(New sLine2D(tX, tArea.Y1, tX, tArea.GetY2))
                Next
                For Each tY As Double In New Double() {tB.MinY, (tB.MinY + tB.MaxY) / 2, tB.MaxY}
                    myAlignLines.Add(New sLine2D(tArea.X1, tY, tArea.GetX2, tY))
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Bounds start from the sheet and grow with each alive object, so the whole sheet is shown.
    ''' </summary>
    Public Overrides Function UpdateBounds() As sGMBounds
        Dim tBounds As New sBounds2D(0)
        mySize.UpdateBounds(tBounds)
        tBounds.Update(GetObjectsBounds())
        If tBounds.IsValid Then ProjectedBounds = tBounds
        Dim outBounds As sGMBounds
        outBounds.Proj = ProjectedBounds
        Return outBounds
    End Function

#End Region

#Region " Drawing "

    ''' <summary>
    ''' The views, then the tables and the header on top.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        MyBase.Draw2D(inPaper, inViewer)
        myTables.Draw2D(inPaper, inViewer)
        If myHeader IsNot Nothing Then myHeader.Draw2D(inPaper, inViewer)
        Return True
    End Function

#End Region

End Class
