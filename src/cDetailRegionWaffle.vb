' Holds 1-based growable arrays of 2D views, cell views and waffle detail regions, where slot 0 of
' each array is left unused and Count returns the upper bound. A cell view fills a grid cell range
' with either a vector view or an image file. ScaleToFitRectangle must run before Draw2D, because
' a zero ScaleX means nothing is drawn. A cell view also writes and reads itself as XML. A waffle
' detail region turns its ribs into elevation lines and section polygons for a cutting line.
Imports CSINAControls.Graphic
Imports System.Drawing
Imports Microsoft.DirectX
Imports SelteVo.CDConst

Public Structure sViews2D
    Dim Items() As sView2D
    ''' <summary>
    '''  Returns the number of the items in the array
    ''' </summary>
    Function Count() As Integer
        ' Creating a one-slot array here means an empty collection reports 0 and the Items field
        ' stays allocated afterwards.
        If Items Is Nothing Then ReDim Items(0)
        Return Items.GetUpperBound(0)
    End Function
    Sub Add(ByVal inView As sView2D)
        If Items Is Nothing Then
            ' Slot 0 is skipped, so the first view lands at index 1 and Count returns 1.
            ReDim Items(1)
            Items(1) = inView
        Else
            Dim i As Integer = Items.GetUpperBound(0) + 1
            ReDim Preserve Items(i)
            Items(i) = inView
        End If
    End Sub
End Structure


Public Structure sCellView2D
    Dim Row1 As Integer
    Dim Row2 As Integer
    Dim Col1 As Integer
    Dim Col2 As Integer
    Dim Margins As sMargins2D
    Dim View2D As sView2D
    Dim ImageFile As String
    Sub New(ByVal inRow1 As Integer, ByVal inRow2 As Integer, _
            ByVal inCol1 As Integer, ByVal inCol2 As Integer,
            ByVal inView As sView2D)
        Row1 = inRow1
        Row2 = inRow2
        Col1 = inCol1
        Col2 = inCol2
        View2D = inView
    End Sub
    Sub New(ByVal inRow1 As Integer, ByVal inRow2 As Integer, _
            ByVal inCol1 As Integer, ByVal inCol2 As Integer, _
            ByVal inImageFile As String)
        Row1 = inRow1
        Row2 = inRow2
        Col1 = inCol1
        Col2 = inCol2
        ImageFile = inImageFile
    End Sub
    ''' <summary>
    '''  Scales the view and all lines in it to fit inside the input rectangle [Absolute Scaling]
    ''' </summary>
    Sub ScaleToFitRectangle(ByVal inRect As sRectangle2D, _
                            Optional ByVal KeepAspectRatio As Boolean = True)
        ' A zero ScaleX is taken as a view that has never been scaled or has no content, so it is
        ' left untouched.
        If View2D.ScaleX = 0 Then Exit Sub

        'View2D Move X and Y into calculations
        View2D.ComputeBounds()
        ' The view is shifted so its lower-left bound sits at the origin, and its bounds are
        ' recomputed before the width and height are read.
        View2D.Move(-View2D.Bounds.MinX, -View2D.Bounds.MinY)
        View2D.ComputeBounds()
        Dim dX As Double, dY As Double, sX As Double,
            sY As Double, modDpth As Double, modW As Double
        modDpth = View2D.Bounds.Height
        modW = View2D.Bounds.Width

        ' compute the factors...
        If KeepAspectRatio = True Then
            Dim scaleX As Double = inRect.Width / modW  'Warning!!! potential overflow
            Dim scaleY As Double = inRect.Height / modDpth
            ' The smaller ratio is used on both axes so the whole view fits. The leftover space is
            ' split evenly to centre it. For example, a 100x50 rectangle and a 20x20 view give
            ' ratios 5 and 2.5, so s=2.5, dX=0.5*(100-50)=25 and dY=0.
            If scaleX < scaleY Then
                sX = scaleX
                sY = scaleX
            Else
                sX = scaleY
                sY = scaleY
            End If
            dX = 0.5 * (inRect.Width - modW * sX)
            dY = 0.5 * (inRect.Height - modDpth * sY)
        Else
            sX = inRect.Width / modW
            sY = inRect.Height / modDpth
            dX = -View2D.Bounds.MinX
            dY = -View2D.Bounds.MinY
        End If
        ' The offsets so far are relative to the rectangle, so its corner is added to place the
        ' view in absolute coordinates.
        dX += inRect.X1
        dY += inRect.Y1
        View2D.Scale(sX, sY)
        ' Storing the applied factor makes ScaleX non-zero, which is what Draw2D checks before
        ' drawing.
        View2D.ScaleX = sX
        View2D.Move(dX, dY)

        View2D.ComputeBounds()
    End Sub
    Function Draw2D(ByVal inPaper As Graphics, _
                    ByVal inViewer As cGraphicViewerGDI) As Boolean

        ' A view is drawn only after a non-zero scale has been set. The result is never assigned.
        If View2D.ScaleX = 0 Then
        Else
            View2D.Draw2D(inPaper, inViewer)
        End If
    End Function
    Function DrawImage(ByVal inRect As sRectangle2D, ByVal inPaper As Graphics, _
                       ByVal inViewer As cGraphicViewerGDI, _
                       Optional ByVal KeepAspectRatio As Boolean = True) As Boolean
        Try
            ' The Using block disposes the bitmap after drawing. Any load or draw exception, such
            ' as a missing or unreadable file, is swallowed and the image is simply not drawn.
            Using bmp As Image = System.Drawing.Image.FromFile(ImageFile)
            ' The target rectangle is converted from projected to device units. Sizes stay as
            ' widths and heights.
            Dim fX1 As Single = inViewer.ProjectedToDeviceX(inRect.X1)
            Dim fY1 As Single = inViewer.ProjectedToDeviceY(inRect.Y1)
            Dim dOWidth As Single = inViewer.ProjectedToDeviceW(inRect.Width)
            Dim dOHeight As Single = inViewer.ProjectedToDeviceH(inRect.Height)
            Dim modW As Double = bmp.Width
            Dim modDpth As Double = bmp.Height
            Dim X1 As Single = 0.0, Y1 As Single = 0.0
            Dim scale As Single
            If KeepAspectRatio = True Then
                Dim iX As Single = CSng(dOWidth / modW) 'Warning!!! potential overflow
                Dim iY As Single = CSng(dOHeight / modDpth)
                ' Scale the image
                If iX < iY Then
                    scale = iX
                Else
                    scale = iY
                End If
                ' X1 centres the image horizontally. Y1 is the distance from the projected Y1 edge
                ' up to the image's top, which is subtracted below. For example, a 200x100 device
                ' rectangle and a 50x50 image give iX=4, iY=2, scale=2, X1=50 and Y1=100, so a
                ' 100x100 image is drawn at (fX1+50, fY1-100).
                X1 = CSng(0.5 * (dOWidth - modW * scale))
                Y1 = dOHeight - CSng(0.5 * (dOHeight - modDpth * scale))
                dOWidth = CSng(modW * scale)
                dOHeight = CSng(modDpth * scale)
            Else
                ' Without aspect ratio the image is stretched over the whole rectangle. Its top is
                ' one full height above fY1.
                Y1 = dOHeight
            End If
            fX1 += X1
            fY1 -= Y1

            inPaper.DrawImage(bmp, fX1, fY1, dOWidth, dOHeight)
            End Using
        Catch ex As Exception

        End Try
    End Function
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' The tags written here (Location, Margins, ViewInCell, ImageFile) are the ones
        ' ReadFromXML matches, so a name change must be made in both methods.
        inFile.WriteNodeStart("CellView", inTabs)
        inFile.WriteAttributeLine("Location", inTabs + 1, _
                                  "Row1", cApp.DblToStr(Row1), "Row2", cApp.DblToStr(Row2), _
                                  "Col1", cApp.DblToStr(Col1), "Col2", cApp.DblToStr(Col2))
        ' The view's tag is forced to ViewInCell so that the reader's case for that tag picks it
        ' up.
        View2D.XMLTag = "ViewInCell"
        Margins.WriteAttributesToXML(inFile, inTabs + 1, "Margins")
        View2D.WriteToXML(inFile, inTabs + 1)
        inFile.WriteValueLine("ImageFile", ImageFile, inTabs + 1)
        inFile.WriteNodeEnd("CellView", inTabs)
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes, after the opening tag has been read.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tA() As String
        ' Lines are read until the caller's end tag or end of file. Unknown tags are skipped, and
        ' missing attributes fall back to 0 or False. The result is always True.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Location"
                    tA = inFile.AttributesPairString(",")
                    Row1 = cXMLFile.FindIntAttrFromPairList(tA, "Row1", 0)
                    Row2 = cXMLFile.FindIntAttrFromPairList(tA, "Row2", 0)
                    Col1 = cXMLFile.FindIntAttrFromPairList(tA, "Col1", 0)
                    Col2 = cXMLFile.FindIntAttrFromPairList(tA, "Col2", 0)
                Case "Margins"
                    tA = inFile.AttributesPairString(",")
                    Margins = New sMargins2D(cXMLFile.FindDblAttrFromPairList(tA, "L", 0), cXMLFile.FindDblAttrFromPairList(tA, "T", 0), _
                                             cXMLFile.FindDblAttrFromPairList(tA, "R", 0), cXMLFile.FindDblAttrFromPairList(tA, "B", 0), _
                                             cXMLFile.FindBoolAttrFromPairList(tA, "Abs", False))
                Case "ViewInCell"
                    ' A fresh view is built before reading, so no data from a previous view
                    ' survives. The view consumes lines up to /ViewInCell.
                    View2D = New sView2D("ViewInCell")
                    View2D.XMLTag = "ViewInCell"
                    View2D.ReadFromXML(inFile, "/ViewInCell")
                Case "ImageFile" : ImageFile = inFile.ValString
                Case inEndTag : Exit Do
            End Select
        Loop
        Return True
    End Function
End Structure
Public Structure sCellViews2D
    Dim Items() As sCellView2D
    Sub New(ByVal inCount As Integer)
        ' Slots 1 to inCount are usable and slot 0 stays unused, matching Count and Item.
        ReDim Items(inCount)
    End Sub
    Function Count() As Integer
        If Items Is Nothing Then
            Return 0
        Else
            Return Items.GetUpperBound(0)
        End If
    End Function
    Default Property Item(ByVal Index As Integer) As sCellView2D
        Get
            ' An index outside 1..Count returns a default cell view instead of throwing. The
            ' setter ignores it in the same way.
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sCellView2D)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property
    Sub Add(ByVal inCall As sCellView2D)
        Dim nCnt As Integer = Count() + 1
        ' With no array yet, Count is 0 and ReDim Preserve creates slot 1. Each call copies the
        ' whole array to grow it by one.
        ReDim Preserve Items(nCnt)
        Items(nCnt) = inCall
    End Sub
End Structure

Public Structure sDetailRegionWaffle
    Dim IDName As String 'Must Be unique for every detail 'default is <ObjType><location>
    Dim Caption As String     ' default is TheRibConfig & DimLeft & x & DimRight
    Dim DetObj As cDetObjSlabRC  'The building object in which this detail is made
    Dim CLOrginal As sLine2D    'The original line passed from the objSlab2D that corresponds to this detail
    Dim OLine As sPolygon2D
    Dim SlabPart As sSDSlabPortion
    Dim Ribs As sDetailedRibs
    Dim Waffle As sSDWaffleOutline
    Dim LayerID As RebarStripLayerTypes
    Dim StripModelID As Integer                'Where it belongs to 
    Dim SegmentID As Integer               'Where what part it is
    Dim XMLTag As String

    Function GenerateTopSlabRebars() As Boolean

    End Function
    Function GenerateElevationLinesForSection(ByVal inLine As sLine2D, _
                                              ByVal inVDepth As Double) As sLines2D
        Dim minLen As Double = 12
        Dim NewRibs As New sLines2D(0)
        For ie As Integer = 1 To Ribs.Count
            Dim RibN As sDetailedRib = Ribs(ie)
            Dim Angle As Double = RibN.CLine.AngleDeg
            ' The copy is moved so the rib's start point becomes the origin and then rotated by
            ' the rib's angle. Its angle and Y position are then read relative to the rib.
            Dim tL As sLine2D = inLine.Duplicate 
            tL.Move(-RibN.CLine.Pt1.X, -RibN.CLine.Pt1.Y)
            tL.Rotate(Angle)
            Dim ltAngle As Double = tL.AngleDeg
            Dim tLen As Double = RibN.CLine.Length
            ' The rib's bottom level is the slab level minus the rib depth. It gives the height at
            ' which the elevation line is placed.
            Dim ovLev As Double = RibN.SlabZLevel - RibN.Depth
            Dim midPt As Double = tL.GetMidPoint.Y
            ' Only cuts within 10 degrees of the rib direction are used. The cut's midpoint must
            ' lie between 0 and inVDepth in local Y.
            If ltAngle < 10 Or ltAngle > 350 Then
                If midPt > 0 And midPt < inVDepth Then
                    ' The overlap with the rib span 0..tLen is clipped and measured from the cut's
                    ' start. For example, Pt1.X=-5, Pt2.X=30 and tLen=20 give X1a=5 and X2a=25,
                    ' which makes a 20-long line that passes the minLen of 12.
                    Dim X1a As Double = Math.Max(0, tL.Pt1.X) - tL.Pt1.X
                    Dim X2a As Double = Math.Min(tLen, tL.Pt2.X) - tL.Pt1.X
                    If X2a - X1a > minLen Then
                        Dim newLine As New sLine2D(X1a, ovLev, X2a, ovLev)
                        NewRibs.Add(newLine)
                    End If
                End If
            ElseIf ltAngle > 170 And ltAngle < 190 Then
                If midPt > 0 And midPt < inVDepth Then
                    ' When the cut runs opposite to the rib, Pt2 is its low-X end, so the roles of
                    ' the two points swap.
                    Dim X1a As Double = Math.Max(0, tL.Pt2.X) - tL.Pt2.X
                    Dim X2a As Double = Math.Min(tLen, tL.Pt1.X) - tL.Pt2.X
                    If X2a - X1a > minLen Then
                        Dim newLine As New sLine2D(X1a, ovLev, X2a, ovLev)
                        NewRibs.Add(newLine)
                    End If
                End If
            End If
        Next
        Return NewRibs
    End Function
    Sub AddRibSectionsToSection(ByVal inLine As sLine2D,
                                ByRef inPgs As sPolygons2D)
        Dim slAngle As Double = inLine.AngleDeg
        Dim bnds As New sBounds2D(0)
        Dim slLen As Double = inLine.Length
        For ie As Integer = 1 To Ribs.Count
            ' Each rib adds its own section polygons for the cutting line to the shared list
            ' passed in by reference.
            Ribs(ie).AddSectionToPolygons(inLine, inPgs)
        Next
    End Sub
End Structure
Public Structure sDetailRegionsWaffle
    Dim Items() As sDetailRegionWaffle
    Dim XMLTag As String
    Function Count() As Integer
        If Items Is Nothing Then
            Return 0
        Else
            Return Items.GetUpperBound(0)
        End If
    End Function
    Default Property Item(ByVal Index As Integer) As sDetailRegionWaffle
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sDetailRegionWaffle)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the index of the appended region, which is the new Count.
    ''' </summary>
    Function Add(ByVal inVal As sDetailRegionWaffle) As Integer
        Dim oCnt As Integer = Count()
        Dim NewCnt As Integer = oCnt + 1
        ReDim Preserve Items(NewCnt)
        Items(NewCnt) = inVal
        Return NewCnt
    End Function
    ''' <summary>
    ''' Copies the other collection's items 1..Count after the existing ones in order, then returns
    ''' the new total. An empty source leaves the items unchanged.
    ''' </summary>
    Function Add(ByVal inVal As sDetailRegionsWaffle) As Integer
        Dim NewCnt As Integer = inVal.Count
        Dim oCnt As Integer = Count()
        ReDim Preserve Items(oCnt + NewCnt)
        For ie As Integer = 1 To NewCnt
            Items(oCnt + ie) = inVal(ie)
        Next
        Return oCnt + NewCnt
    End Function
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

    End Function
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

    End Function
End Structure
