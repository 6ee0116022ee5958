''' <summary>
''' Rounded rectangle whose outline is kept as a polyline in myPLs, built in local coordinates
''' with a corner at the origin rather than centered.
''' </summary>
Public Class cGREntRectRounded
    Inherits cGrEntRectangle

    Private myRad As Double

    '******************************** New
    Public Sub New(ByVal inW As Double, ByVal inH As Double, ByVal inRad As Double)
        ' The base parameterless New runs implicitly before this line, so the base Initialize
        ' has already added four handles before this class adds five more.
        myW = inW
        myH = inH
        myRad = inRad
        Call Initialize()
        Call GenerateLocalMesh()
    End Sub

    '******************************** Initialize
    Private Sub Initialize()
        'Initialize all basic properties and define
        ' Variables and Data Elements

        ClassCode = "Rectangle"                     ' String representing name of Class Code
        ClassName = "GrEntRectRounded"              ' String representing name this class type
        IDName = cApp.GenerateUniqueObjectID(Me)    ' String representing instance of this object
        XMLTag = "RectangleRounded"
        Call InitializeSizingHandles()
    End Sub

    '*************************************** InitializeSizingHandles
    Private Sub InitializeSizingHandles()
        ' Upper left > UpDown
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize)
        ' Lower right > UpDown
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize)
        ' Upper left > LeftRight
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize)
        ' Lower right > LeftRight
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize)
        ' Radius
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize)

        Call Me.SizingHandles.SetVisible(False)
    End Sub

    '********************************* GenerateLocalMesh
    Private Sub GenerateLocalMesh()
        ' PolyLine Method

        Dim MyPth As System.Drawing.Drawing2D.GraphicsPath
        Dim ArrowArray() As PointF
        Dim L2 As Double
        Dim Ctr As Integer
        Dim UB As Integer
        Dim MyPSegL2 As sPolyLine2D
        Dim D1 As Double ' Distance of where arc will start

        ' GenerateGeometry Arc Based

        D1 = myW - 2 * myRad
        ' L2 is the corner arc diameter. Example: W 10, H 6, radius 1 puts 2x2 arcs at (0,0),
        ' (8,0), (8,4) and (0,4). A radius above half of W or H makes the arcs overlap.
        L2 = 2 * myRad

        ' Generate path for arrow
        MyPth = New System.Drawing.Drawing2D.GraphicsPath()
        ' Outter Rect
        Call MyPth.AddArc(0, 0, CSng(L2), CSng(L2), 180, 90)          ' C.W. starting at lower left
        Call MyPth.AddArc(CSng(myW - L2), 0, CSng(L2), CSng(L2), 270, 90)   ' C.W. starting at upper left
        Call MyPth.AddArc(CSng(myW - L2), CSng(myH - L2), CSng(L2), CSng(L2), 0, 90) ' C.W. starting at upper right
        Call MyPth.AddArc(0, CSng(myH - L2), CSng(L2), CSng(L2), 90, 90)    ' C.W. starting at lower right Full
        ' Closes the outline up the left side back to the first arc.
        Call MyPth.AddLine(0, CSng(myH - myRad), 0, CSng(myRad))

        ' Flatten turns the arcs into line segments, so PathPoints can be used directly as
        ' polyline vertices.
        Call MyPth.Flatten()
        ArrowArray = MyPth.PathPoints
        Call MyPth.Dispose()
        UB = ArrowArray.GetUpperBound(0)

        ' Define outter polyline
        MyPSegL2 = New sPolyLine2D(UB + 1)
        ' GDI+ points are 0-based and polyline points are 1-based, hence Ctr + 1.
        For Ctr = 0 To UB
            MyPSegL2.Points.Points(Ctr + 1).X = ArrowArray(Ctr).X
            MyPSegL2.Points.Points(Ctr + 1).Y = ArrowArray(Ctr).Y
        Next

        ' Set PolyLine 
        myPLs.PLines = New sPolyLine2D(1) {}
        myPLs(1) = MyPSegL2


    End Sub

    '****************************** Draw2D(GDI) 
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' Truly is called from cObjectDetail.Draw method

        ' Draw surface
        MyBase.Draw2D(inPaper, inViewer)
    End Function
End Class
