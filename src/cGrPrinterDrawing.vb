Option Compare Text

''' <summary>
''' Prints a drawing sheet or report page (GraphicModel) through a PrintDocument. The document's
''' PrintPage event draws the page with the viewer's own GDI+ drawing code, the sheet fitted to the
''' paper (keeping its shape) and centred on it. The page is drawn into a picture of the paper at
''' two dots per printer unit (200 dots per inch), as the screen viewer draws into its picture,
''' and the picture is put on the paper: Mono's printer graphics place and size text in points
''' whatever the page unit, so text drawn on them straight would not land where the lines are.
''' </summary>
Public Class cGrPrinterDrawing
    Inherits cGraphicViewerGDI

    Private myPrintDoc As System.Drawing.Printing.PrintDocument

    Public Sub New(ByVal inDoc As System.Drawing.Printing.PrintDocument)
        MyBase.New()
        myPrintDoc = inDoc
    End Sub

    Public Property PrinterDocument() As System.Drawing.Printing.PrintDocument
        Get
            Return myPrintDoc
        End Get
        Set(ByVal Value As System.Drawing.Printing.PrintDocument)
            myPrintDoc = Value
        End Set
    End Property

    ''' <summary>
    ''' Prints GraphicModel as one page. NotOK when there is nothing to print or printing failed.
    ''' </summary>
    Public Function Print() As FunctionResponse
        If myModel Is Nothing OrElse myPrintDoc Is Nothing Then Return FunctionResponse.NotOK
        ' The document is shared by every printer object made on it, so only this one draws its pages.
        AddHandler myPrintDoc.PrintPage, AddressOf myPrintDoc_PrintPage
        Try
            myPrintDoc.Print()
        Catch ex As Exception
            Return FunctionResponse.NotOK
        Finally
            RemoveHandler myPrintDoc.PrintPage, AddressOf myPrintDoc_PrintPage
        End Try
        Return FunctionResponse.OK
    End Function

    Private Sub myPrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The printer's origin is the corner of its printable area; it is moved back to the paper
        ' corner so that the page is centred on the paper.
        If Not myPrintDoc.OriginAtMargins Then
            e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY)
        End If
        ' Mono gives the paper upright whatever the orientation; a landscape page lies on its side.
        Dim tPaper As Rectangle = e.PageBounds
        If e.PageSettings.Landscape And tPaper.Width < tPaper.Height Then tPaper = New Rectangle(0, 0, tPaper.Height, tPaper.Width)
        Using tBM As New Bitmap(tPaper.Width * 2, tPaper.Height * 2)
            Using tG As Graphics = Graphics.FromImage(tBM)
                tG.Clear(Color.White)
                Call DrawPage(tG, New Rectangle(0, 0, tBM.Width, tBM.Height))
            End Using
            e.Graphics.DrawImage(tBM, tPaper)
        End Using
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' The sheet of a report page or drawing; for other models the bounds of what they hold.
    ''' </summary>
    Private Function GetPageRect() As sRectangle2D
        If TypeOf myModel Is cReportPage Then
            Dim tPage As sRectangle2D = DirectCast(myModel, cReportPage).PageSize
            If tPage.Width > 0 And tPage.Height > 0 Then Return tPage
        End If
        myModel.UpdateBounds()
        Return myModel.ProjectedBounds.ToRectangle
    End Function

    ''' <summary>
    ''' Sets the viewer's mapping so that the page fills inPaper (device units) keeping its shape,
    ''' centred, and draws the model through it.
    ''' </summary>
    Private Sub DrawPage(ByVal inG As Graphics, ByVal inPaper As Rectangle)
        Dim tPage As sRectangle2D = GetPageRect()
        If tPage.Width <= 0 Or tPage.Height <= 0 Then Exit Sub
        Dim tScale As Double = Math.Min(inPaper.Width / tPage.Width, inPaper.Height / tPage.Height)
        ' Device Y runs down from the top of the paper; model Y runs up from the page bottom, which
        ' lands half the spare height above the paper bottom.
        myCurrWin.ScaleX = tScale
        myCurrWin.ScaleY = tScale
        myCurrWin.Width = inPaper.Width
        myCurrWin.Height = inPaper.Bottom
        myCurrWin.OffsetX = inPaper.X + (inPaper.Width - tPage.Width * tScale) / 2 - tPage.X1 * tScale
        myCurrWin.OffsetY = (inPaper.Height - tPage.Height * tScale) / 2 - tPage.Y1 * tScale
        myCurrWin.ZoomFact = 1
        ' The drawing code sizes text, arrows and lines from the page units that 100 device units
        ' span, as on screen.
        cApp.CurrentPaperCordForOneInch = 100 / tScale
        inG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        myModel.Draw2D(inG, Me)
    End Sub

End Class
