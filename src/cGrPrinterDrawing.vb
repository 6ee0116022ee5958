Option Compare Text

''' <summary>
''' Prints a drawing sheet or report page (GraphicModel) through a PrintDocument. The document's
''' PrintPage event draws the page with the viewer's own GDI+ drawing code, the sheet fitted to the
''' paper (keeping its shape) and centred on it. Where no printer is installed the document cannot
''' print, so the page is drawn the same way into a picture of letter-size paper (portrait or
''' landscape after the sheet) at 100 dots per inch, saved as PrintedPageN.png in cApp.TempPath.
''' </summary>
Public Class cGrPrinterDrawing
    Inherits cGraphicViewerGDI

    Private WithEvents myPrintDoc As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Numbers the page pictures of a session so that one print does not overwrite another.
    ''' </summary>
    Private Shared myImageCount As Integer
    Private myLastImageFile As String = ""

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
    ''' The picture file the last print went to when no printer was installed; "" otherwise.
    ''' </summary>
    Public ReadOnly Property LastImageFile() As String
        Get
            Return myLastImageFile
        End Get
    End Property

    ''' <summary>
    ''' Prints GraphicModel as one page. NotOK when there is nothing to print or printing failed.
    ''' </summary>
    Public Function Print() As FunctionResponse
        If myModel Is Nothing OrElse myPrintDoc Is Nothing Then Return FunctionResponse.NotOK
        Try
            myLastImageFile = ""
            If myPrintDoc.PrinterSettings.IsValid Then
                myPrintDoc.Print()
            Else
                Call PrintToImage()
            End If
        Catch ex As Exception
            Return FunctionResponse.NotOK
        End Try
        Return FunctionResponse.OK
    End Function

    Private Sub myPrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles myPrintDoc.PrintPage
        ' The printer's origin is the corner of its printable area; it is moved back to the paper
        ' corner so that the page is centred on the paper.
        If Not myPrintDoc.OriginAtMargins Then
            e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY)
        End If
        Call DrawPage(e.Graphics, e.PageBounds)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws the page into a letter-size picture, in hundredths of an inch as a printer's page, and
    ''' saves it.
    ''' </summary>
    Private Sub PrintToImage()
        Dim tPage As sRectangle2D = GetPageRect()
        Dim tW As Integer = 850
        Dim tH As Integer = 1100
        If tPage.Width > tPage.Height Then
            tW = 1100
            tH = 850
        End If
        Using tBM As New Bitmap(tW, tH)
            tBM.SetResolution(100, 100)
            Using tG As Graphics = Graphics.FromImage(tBM)
                tG.Clear(Color.White)
                Call DrawPage(tG, New Rectangle(0, 0, tW, tH))
            End Using
            myImageCount += 1
            myLastImageFile = cApp.TempPath & "PrintedPage" & myImageCount.ToString & ".png"
            Using tFile As New IO.FileStream(myLastImageFile, IO.FileMode.Create)
                tBM.Save(tFile, System.Drawing.Imaging.ImageFormat.Png)
            End Using
        End Using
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
        ' Printer device units are hundredths of an inch, so one printed inch spans 100 / scale
        ' page units; the drawing code sizes text, arrows and lines from it.
        cApp.CurrentPaperCordForOneInch = 100 / tScale
        inG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        myModel.Draw2D(inG, Me)
    End Sub

End Class
