' Defines a 2D drafting symbol: section cut lines, north arrows, level markers, and tendon jack
' and anchor marks. The symbol is drawn on a GDI+ Graphics through a viewer, written as lines,
' circles and text boxes to a graphic file, and saved to and read from XML. Draw2D and
' WriteToGraphicFile pick a per-type routine by SymbType, and every shape is anchored on CLine's
' Pt1 and turned by CLine's angle. Screen routines either set a Graphics transform or map
' drawing-unit points through the viewer, while file routines rotate and move the geometry in
' drawing units. Option Compare Text makes every string comparison here case-insensitive,
' including the XML tag matching.
Option Compare Text
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports CSINAControls
Imports Microsoft.DirectX
Imports Graphics2DInterface
Imports CADGeometry

Partial Public Structure sSymbol2D
  Implements iGraphicEntity2D, IComparable
  Public IDName As String
  Public Caption As String
  ''' <summary>
  ''' Centre line of the symbol: Pt1 is the anchor point, its angle orients the shape, and for a
  ''' section line its length is the width of the cut.
  ''' </summary>
  Public CLine As sLine2D
  ''' <summary>
  ''' Selects the draw and write routine; CutLine and GridMarker have empty branches in both
  ''' dispatchers.
  ''' </summary>
  Public SymbType As Symbol2DTypes

  Public DrawProps As sDrawProperties
  Public TextProps As sTextProperties
  ''' <summary>
  ''' Multiplies the size of north, jack and anchor symbols; a value of 0 is treated as 1. ScaleY is
  ''' only stored and saved.
  ''' </summary>
  Public ScaleX As Double
  Public ScaleY As Double

  ''' <summary>
  ''' For section lines, parsed with CInt as the index into the section-start preferences; empty or
  ''' Nothing selects index 0, and non-numeric text makes CInt throw.
  ''' </summary>
  Public MembTag As String
  Public DispTag As String
  Public Alive As Boolean
  ''' <summary>
  ''' XML element name; Read and Write both fall back to "Symbol2D" when it is empty.
  ''' </summary>
  Public XMLTag As String

  Public Tag As String
  ''' <summary>
  ''' Filled only by DrawNorthSymbol and read by UpdateBounds for north symbols, so it reflects the
  ''' most recent draw.
  ''' </summary>
  Public myBounds As sBounds2D
  ''' <summary>
  ''' Unit scales keep the ScaleX multiplier neutral; the remaining fields keep their defaults, and
  ''' Nothing strings compare equal to "" in the checks below.
  ''' </summary>
  Public Sub New(ByVal inSymbType As Symbol2DTypes, ByVal inCap As String, ByVal inLine As sLine2D)
    Caption = inCap
    CLine = inLine
    SymbType = inSymbType
    ScaleX = 1.0
    ScaleY = 1.0
    Alive = True
  End Sub

  Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
    Select Case SymbType
      Case Symbol2DTypes.SectionLine : Call DrawSectionLine(inPaper, inViewer)
      Case Symbol2DTypes.CutLine
      Case Symbol2DTypes.GridMarker
      Case Symbol2DTypes.NorthSymbol : Call DrawNorthSymbol(inPaper, inViewer)
      Case Symbol2DTypes.LevelSymbol : Call DrawLevelSymbol(inPaper, inViewer)
      Case Symbol2DTypes.TendonJack : Call DrawTendonJackSymbol(inPaper, inViewer)
      Case Symbol2DTypes.TendonAnchor : Call DrawTendonAnchorSymbol(inPaper, inViewer)
    End Select
  End Function

  Private Function DrawSectionLine(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    Dim i As Integer
    Dim CRot As Double
    Dim inLine As sLine2D = CLine
    ' Whole degrees only: Int floors, so 37.8 becomes 37 and -12.3 becomes -13. The sign is then
    ' flipped before it reaches the device transform.
    CRot = Int(inLine.AngleDeg)
    CRot = -CRot
    If DrawProps.Visible = True Then
      ' Device (pixel) copy of the centre line; its length TempW is the drawn width of the cut on
      ' screen.
      Dim TempLine As sLine2D = inViewer.DeviceLineFromLine2D(inLine)
      ' The same arrow size serves as tick spacing (aLen) and tick height (aHt).
      Dim aLen As Double = GetBasicArrowSize()
      Dim aHt As Double = GetBasicArrowSize()
      Dim TempW As Double = TempLine.Length
      Dim TempF As System.Drawing.Font = TextProps.GetFont
      Dim TempBr As System.Drawing.Brush = TextProps.GetBrush
      Dim myPen As System.Drawing.Pen = DrawProps.GetPen

      Dim sCap As String = Caption
      If TextProps.AllCaps = True Then sCap = sCap.ToUpper
      '==============================================================
      Dim TempMatrix As Drawing2D.Matrix = New Drawing2D.Matrix()
      ' After this transform the origin sits at Pt1 on screen and x runs along the line, so all
      ' shapes below use local coordinates with negative y off to one side.
      TempMatrix.Translate(CSng(TempLine.Pt1.X), CSng(TempLine.Pt1.Y))
      TempMatrix.Rotate(CSng(CRot))
      inPaper.Transform = TempMatrix
      '==============================================================
      'start with a marker
      Dim SectPosIndx As Integer
      If MembTag = "" Then
        SectPosIndx = 0
      Else
        SectPosIndx = CInt(MembTag)
      End If
      Dim SectStart As SectionMarkTypes = cAppDet.PrefMain.Drg.Symbols.SectSymbStart(SectPosIndx)

      Select Case SectStart
        Case SectionMarkTypes.Simple
          ' Simple mark: the cut line extended cX past both ends plus two ticks at each end. With
          ' aLen = aHt = 8 and TempW = 100, cX = 2 and cY = -16, giving a line from -2 to 102 and
          ' ticks at x = -2, 2, 98, 102 down to y = -16.
          Dim aLines As New sLines2D(5)
          Dim cX As Double = aLen / 4
          Dim cY As Double = -aHt * 2
          aLines(1) = New sLine2D(-cX, 0, TempW + cX, 0)
          aLines(2) = New sLine2D(-cX, 0, -cX, cY)
          aLines(3) = New sLine2D(cX, 0, cX, cY)
          aLines(4) = New sLine2D(TempW - cX, 0, TempW - cX, cY)
          aLines(5) = New sLine2D(TempW + cX, 0, TempW + cX, cY)
          For i = 1 To 5
            inPaper.DrawLine(myPen, aLines.Item(i).Pt1F, aLines.Item(i).Pt2F)
          Next i
          ' Captions sit half a tick height beyond the tick ends: one starts at the inner left
          ' tick, the other is shifted left by its measured width so it ends at the inner right
          ' tick.
          cY = -aHt * 2.5
          Dim aPT As PointF = New PointF(CSng(cX), CSng(cY))
          inPaper.DrawString(sCap, TempF, TempBr, aPT)
          Dim aWH As SizeF = inPaper.MeasureString(sCap, TempF)
          aPT = New PointF(CSng(TempW - cX - aWH.Width), CSng(cY))
          inPaper.DrawString(sCap, TempF, TempBr, aPT)
        ' The main line spans exactly 0 to TempW; the two end stubs only give the mark routine a
        ' start point and a length of 2 × aHt.
        Case SectionMarkTypes.TriLine, SectionMarkTypes.CircTriLine
          Dim aLines As New sLines2D(3)
          Dim cY As Double = -aHt * 2
          aLines(1) = New sLine2D(0, 0, TempW, 0)
          aLines(2) = New sLine2D(0, 0, 0, cY)
          aLines(3) = New sLine2D(TempW, 0, TempW, cY)
          inPaper.DrawLine(myPen, aLines.Item(1).Pt1F, aLines.Item(1).Pt2F)
          ' The circle-and-triangle marks are drawn with a 1-pixel pen after the main line has
          ' been drawn at its own width.
          myPen.Width = 1
          Call DrawCicleTriangleTextMark(inPaper, inViewer, aLines(2), myPen, TempBr, TempF, aLen, SectStart)
          Call DrawCicleTriangleTextMark(inPaper, inViewer, aLines(3), myPen, TempBr, TempF, aLen, SectStart)
      End Select

      TempF.Dispose()
      myPen.Dispose()
      TempBr.Dispose()

      ' The transform must be reset so that entities drawn later on the same Graphics are not
      ' shifted and rotated; when the symbol is invisible, the transform is never changed.
      inPaper.ResetTransform()
      TempMatrix.Dispose()
    End If
  End Function

  ''' <summary>
  ''' Level marker: a circle of diameter 2 × arrow size centred on Pt1, with two opposite quadrants
  ''' filled, turned with the floored line angle; ScaleX is not applied.
  ''' </summary>
  Private Function DrawLevelSymbol(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    Dim CRot As Double
    Dim inLine As sLine2D = CLine
    CRot = Int(inLine.AngleDeg)
    CRot = -CRot
    If DrawProps.Visible = True Then
      Dim TempLine As sLine2D = inViewer.DeviceLineFromLine2D(inLine)

      Dim aLen As Double = GetBasicArrowSize()
      Dim myDrawProps As sDrawProperties = DrawProps
      myDrawProps.Filled = True
      ' The fill colour is set to the line colour so that the filled quadrants match the outline.
      myDrawProps.FillColor1 = myDrawProps.LineColor
      Dim aBrush As Brush = myDrawProps.GetBrush
      Dim myPen As System.Drawing.Pen = myDrawProps.GetPen

      '==============================================================
      Dim TempMatrix As Drawing2D.Matrix = New Drawing2D.Matrix()
      TempMatrix.Translate(CSng(TempLine.Pt1.X), CSng(TempLine.Pt1.Y))
      TempMatrix.Rotate(CSng(CRot))
      inPaper.Transform = TempMatrix
      '==============================================================
      'start with a marker
      Dim aSiz As Single = CSng(aLen * 2)
      ' With an arrow size of 8, aSiz = 16 and cSiz = 8, so the bounding rectangle (-8, -8, 16,
      ' 16) is centred on Pt1. The pies cover 0–90° and 180–270°, measured clockwise in GDI+.
      Dim cSiz As Single = CSng(0.5 * aSiz)
      inPaper.FillPie(aBrush, -cSiz, -cSiz, aSiz, aSiz, 0, 90)
      inPaper.FillPie(aBrush, -cSiz, -cSiz, aSiz, aSiz, 180, 90)
      inPaper.DrawEllipse(myPen, -cSiz, -cSiz, aSiz, aSiz)
      myPen.Dispose()
      aBrush.Dispose()

      inPaper.ResetTransform()
      TempMatrix.Dispose()
    End If
  End Function


  ''' <summary>
  ''' North arrow at Pt1 of the centre line, pointing along the line: a circle of twice the basic
  ''' arrow size, a filled arrow from its centre to the rim and an "N" beyond the tip. myBounds
  ''' receives the drawn extent in drawing units.
  ''' </summary>
  Private Function DrawNorthSymbol(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    If Not DrawProps.Visible Then Return False
    Dim TempLine As sLine2D = inViewer.DeviceLineFromLine2D(CLine)
    ' Radius in pixels, for example arrow size 6 with ScaleX 1.5 gives R = 18.
    Dim R As Single = CSng(2 * GetBasicArrowSize() * IIf(ScaleX = 0, 1, ScaleX))
    Dim myPen As Pen = DrawProps.GetPen
    Dim aBrush As Brush = New SolidBrush(DrawProps.LineColor)
    Dim TempF As Font = TextProps.GetFont
    Dim TempBr As Brush = TextProps.GetBrush
    Dim TempMatrix As New Drawing2D.Matrix()
    TempMatrix.Translate(CSng(TempLine.Pt1.X), CSng(TempLine.Pt1.Y))
    ' Unlike the section and level symbols, the angle is not floored here, so the arrow follows
    ' the line exactly.
    TempMatrix.Rotate(CSng(-CLine.AngleDeg))
    inPaper.Transform = TempMatrix
    inPaper.DrawEllipse(myPen, -R, -R, 2 * R, 2 * R)
    ' Arrow polygon: tip on the rim at (R, 0), barbs at (-R/2, ±R/3), and a notch at (-R/3, 0).
    ' With R = 18 that is (18, 0), (-9, ±6) and (-6, 0).
    inPaper.FillPolygon(aBrush, New PointF() {New PointF(R, 0), New PointF(-R / 2, -R / 3), New PointF(-R / 3, 0), New PointF(-R / 2, R / 3)})
    Dim aWH As SizeF = inPaper.MeasureString("N", TempF)
    ' The "N" starts 10% beyond the rim and is centred vertically on the arrow axis.
    inPaper.DrawString("N", TempF, TempBr, New PointF(R * 1.1F, -aWH.Height / 2))
    inPaper.ResetTransform()
    ' Bounds: the circle and the letter, in drawing units about Pt1.
    Dim aExt As Double = inViewer.DeviceToProjectedW(R * 1.1F + aWH.Width)
    myBounds = New sBounds2D(CLine.Pt1.X - aExt, CLine.Pt1.Y - aExt, CLine.Pt1.X + aExt, CLine.Pt1.Y + aExt)
    TempF.Dispose()
    TempBr.Dispose()
    aBrush.Dispose()
    myPen.Dispose()
    Return True
  End Function

  ''' <summary>
  ''' The corners of the jack symbol in drawing units: a triangle with its tip on Pt1 pointing
  ''' along the centre line, backed by the jack body, both inSize deep.
  ''' </summary>
  Private Function GetTendonJackLines(ByVal inSize As Double) As sLines2D
    Dim s As Double = inSize
    Dim aLines As New sLines2D(7)
    aLines(1) = New sLine2D(0, 0, -s, s / 2)
    aLines(2) = New sLine2D(-s, s / 2, -s, -s / 2)
    aLines(3) = New sLine2D(-s, -s / 2, 0, 0)
    aLines(4) = New sLine2D(-s, s / 3, -2 * s, s / 3)
    aLines(5) = New sLine2D(-2 * s, s / 3, -2 * s, -s / 3)
    aLines(6) = New sLine2D(-2 * s, -s / 3, -s, -s / 3)
    aLines(7) = New sLine2D(-2 * s, 0, -3 * s, 0)
    ' Rotate runs while the shape is still at the local origin, before Move places it on Pt1.
    aLines.Rotate(-CLine.AngleDeg)
    aLines.Move(CLine.Pt1.X, CLine.Pt1.Y)
    Return aLines
  End Function

  ''' <summary>
  ''' The anchor symbol in drawing units: a plate across the centre line at Pt1, inSize long each
  ''' side, with a short stub of the tendon behind it.
  ''' </summary>
  Private Function GetTendonAnchorLines(ByVal inSize As Double) As sLines2D
    Dim s As Double = inSize
    Dim aLines As New sLines2D(5)
    ' The plate spans -s to s across the line and is s/4 thick behind it, and the stub runs to x =
    ' -s. With s = 4, the plate is 8 long and 1 thick, and the stub runs from -1 to -4.
    aLines(1) = New sLine2D(0, -s, 0, s)
    aLines(2) = New sLine2D(0, s, -s / 4, s)
    aLines(3) = New sLine2D(-s / 4, s, -s / 4, -s)
    aLines(4) = New sLine2D(-s / 4, -s, 0, -s)
    aLines(5) = New sLine2D(-s / 4, 0, -s, 0)
    aLines.Rotate(-CLine.AngleDeg)
    aLines.Move(CLine.Pt1.X, CLine.Pt1.Y)
    Return aLines
  End Function

  ''' <summary>
  ''' Lines arrive in drawing units and each endpoint is mapped through ProjectedToDevice, so no
  ''' Graphics transform is set here; an invisible symbol returns False without drawing.
  ''' </summary>
  Private Function DrawSymbolLines(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, ByVal inLines As sLines2D) As Boolean
    If Not DrawProps.Visible Then Return False
    Dim myPen As Pen = DrawProps.GetPen
    For i As Integer = 1 To inLines.Count
      Dim aL As sLine2D = inLines(i)
      inPaper.DrawLine(myPen, inViewer.ProjectedToDevice(aL.Pt1), inViewer.ProjectedToDevice(aL.Pt2))
    Next
    myPen.Dispose()
    Return True
  End Function

  ''' <summary>
  ''' The jack symbol at Pt1, sized by the basic arrow size at the current zoom.
  ''' </summary>
  Private Function DrawTendonJackSymbol(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    ' The pixel size (arrow size × ScaleX) is converted to drawing units, the shape is built
    ' there, and it is mapped back to pixels, so the symbol keeps the same on-screen size at any
    ' zoom.
    Return DrawSymbolLines(inPaper, inViewer, GetTendonJackLines(inViewer.DeviceToProjectedW(CSng(GetBasicArrowSize() * IIf(ScaleX = 0, 1, ScaleX)))))
  End Function

  Private Function DrawTendonAnchorSymbol(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    Return DrawSymbolLines(inPaper, inViewer, GetTendonAnchorLines(inViewer.DeviceToProjectedW(CSng(GetBasicArrowSize() * IIf(ScaleX = 0, 1, ScaleX)))))
  End Function

  ''' <summary>
  ''' The jack symbol written to a drawing file, sized by the arrow size of the sheet.
  ''' </summary>
  Private Function WriteTendonJackSymbolToGrFile(ByVal inGRF As cGraphicFileWriter) As Boolean
    ' For files, the size comes from the sheet arrow size in inches rather than from the viewer.
    ' Each written line takes the symbol's DrawProps and DispTag and is marked alive.
    Dim aLines As sLines2D = GetTendonJackLines(cApp.CurrentArrowSizeInInch * IIf(ScaleX = 0, 1, ScaleX))
    For i As Integer = 1 To aLines.Count
      Dim aL As sLine2D = aLines(i)
      aL.DrawProps = DrawProps
      aL.DispTag = DispTag
      aL.Alive = True
      Call inGRF.WriteLine2D(aL)
    Next
    Return True
  End Function

  Private Function WriteTendonAnchorSymbolToGrFile(ByVal inGRF As cGraphicFileWriter) As Boolean
    ' Same pattern as the jack: anchor lines sized from the sheet arrow size and written with the
    ' symbol's style and display tag.
    Dim aLines As sLines2D = GetTendonAnchorLines(cApp.CurrentArrowSizeInInch * IIf(ScaleX = 0, 1, ScaleX))
    For i As Integer = 1 To aLines.Count
      Dim aL As sLine2D = aLines(i)
      aL.DrawProps = DrawProps
      aL.DispTag = DispTag
      aL.Alive = True
      Call inGRF.WriteLine2D(aL)
    Next
    Return True
  End Function

  ''' <summary>
  ''' Reads back what WriteToXML writes, after the opening tag has been read; left-out fields get
  ''' the defaults of New (empty, scale 1), and the symbol is alive.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
    Dim tA() As String
    ' Setting the default tag first lets the closing "/Symbol2D" line end the loop.
    If XMLTag = "" Then XMLTag = "Symbol2D"
    ScaleX = 1.0
    ScaleY = 1.0
    Alive = True
    ' Reads one line at a time until EOF or a closing tag; tags not listed here are skipped.
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "Caption" : Caption = inFile.ValString
        Case "IDName" : IDName = inFile.ValString
        Case "DispTag" : DispTag = inFile.ValString
        Case "MembTag" : MembTag = inFile.ValString
        Case "Tag" : Tag = inFile.ValString
        Case "ScaleX" : ScaleX = inFile.ValDouble
        Case "ScaleY" : ScaleY = inFile.ValDouble
        ' Enum.Parse throws if the stored name is not a Symbol2DTypes member.
        Case "SymbType" : SymbType = CType([Enum].Parse(GetType(Symbol2DTypes), inFile.ValString), Symbol2DTypes)
        Case "CLine"
          tA = inFile.AttributesPairString(",")
          ' Any coordinate missing from the attribute list reads as 0.
          CLine.Pt1.X = cXMLFile.FindDblAttrFromPairList(tA, "X1", 0)
          CLine.Pt1.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y1", 0)
          CLine.Pt2.X = cXMLFile.FindDblAttrFromPairList(tA, "X2", 0)
          CLine.Pt2.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y2", 0)
          CLine.Alive = True
        ' Either the caller's end tag or this symbol's own closing tag stops reading.
        Case inEndTag, "/" & XMLTag
          Exit Do
      End Select
    Loop
    Return True
  End Function


  ''' <summary>
  ''' Expects inPaper to already carry the section line's local transform. It uses only inLine's Pt1
  ''' and length, and it sizes the mark from the measured width and height of "Z".
  ''' </summary>
  Public Function DrawCicleTriangleTextMark(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, ByRef inLine As sLine2D, _
       ByVal inPen As Pen, ByVal inBr As Brush, ByVal inFont As Font, ByRef inMarkW As Double, ByVal inType As SectionMarkTypes) As Boolean
    Dim i As Integer
    Dim ctx, x1 As Double
    Dim Th, tf, tw, C, aL1, aL2, A As Double

    Dim aSig As SizeF = inPaper.MeasureString("Z", inFont)
    Dim aPT As PointF
    tw = 0.5 * aSig.Width
    ' tw is half the letter width and tf is 1.1 × its height; C, their diagonal, is the radius of
    ' the circle around the letter.
    tf = aSig.Height * 1.1
    ctx = inMarkW / 4
    A = inLine.Length
    '=============================================
    '=============================================
    Dim nL As Integer = 6 ' number of lines to draw
    Dim tmPA As New sLines2D(nL) 'temporary polyline
    Select Case inType
      Case SectionMarkTypes.Simple
      Case SectionMarkTypes.CircTriLine
        ' With "Z" 8 × 12, tw = 4, tf = 13.2 and C ≈ 13.79. With inMarkW 8, ctx = 2 and Th ≈ 1.414
        ' × 15.79 ≈ 22.33, so a 16-long stub grows to 22.33 and the stem stops C short, at about
        ' -8.54, where it meets the circle.
        C = Math.Sqrt(tw ^ 2 + tf ^ 2)
        Th = Math.Sqrt(2 * (C + ctx) ^ 2)
        If A < Th Then A = Th
        tmPA(1) = New sLine2D(0, 0, 0, -(A - C))
      Case SectionMarkTypes.TriLine
        C = Math.Sqrt(tw ^ 2 + tf ^ 2)
        ' Th = √2 × C ≈ 19.50 in the same example. The stem is at least half of that (9.75) and
        ' runs the full length A.
        Th = Math.Sqrt(2 * (C) ^ 2)
        If A < 0.5 * Th Then A = 0.5 * Th
        tmPA(1) = New sLine2D(0, 0, 0, -A)
    End Select

    '=============================================
    tw = 0.5 * aSig.Width
    ' The triangle has half-width Th, with its base across the stem end at y = -A and its apex Th
    ' further out.
    tmPA(2) = New sLine2D(-Th, -A, Th, -A)
    tmPA(3) = New sLine2D(-Th, -A, 0, -(A + Th))
    tmPA(4) = New sLine2D(0, -(A + Th), Th, -A)
    tmPA(5) = New sLine2D(0, -A, -tw, -(A + tf))
    tw = 0.5 * aSig.Width * 0.75
    tmPA(6) = New sLine2D(-tw, A, 0, 0)

    '=============================================
    'now move the symbol to origin of input line
    tmPA.Move(inLine.Pt1.X, inLine.Pt1.Y)
    '=============================================
    '=============================================
    For i = 1 To nL - 2
      inPaper.DrawLine(inPen, tmPA.Item(i).Pt1F, tmPA(i).Pt2F)
    Next i
    If inType = SectionMarkTypes.CircTriLine Then
      Dim x, y As Single
      x1 = tmPA(nL - 1).Pt1.X - C
      y = CSng(tmPA(nL - 1).Pt1.Y - C)
      x = CSng(x1)
      inPaper.DrawEllipse(inPen, x, y, CSng(C * 2), CSng(C * 2))
    End If
    '=============================================
    Dim X2, Y2 As Single
    X2 = CSng(tmPA(nL).Pt1.X)
    Y2 = CSng(-tmPA(nL).Pt1.Y - aSig.Height)
    aPT = New PointF(X2, Y2)
    Dim sCap As String = Caption
    If TextProps.AllCaps = True Then sCap = sCap.ToUpper
    inPaper.DrawString(sCap, inFont, inBr, aPT)
  End Function

  Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
    Get
      Return DrawProps
    End Get
    Set(ByVal Value As sDrawProperties)
      DrawProps = Value
    End Set
  End Property

  Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
  End Function

  ''' <summary>
  ''' Only CLine moves; a north symbol's myBounds keeps its old position until it is drawn again.
  ''' </summary>
  Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
    CLine.Move(inDx, inDy)
  End Sub

  Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
    CLine.Rotate(inAngle)
  End Sub

  Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
    CLine.Rotate(inCX, inCY)
  End Sub

  ''' <summary>
  ''' Scales only the centre line; ScaleX and ScaleY, and so the symbol size, are unchanged.
  ''' </summary>
  Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
    CLine.Scale(inDx, inDy)
  End Sub

  Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

  End Sub

  Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
  End Function

  Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
  End Function

  ''' <summary>
  ''' North symbols use the extent saved by the last draw, because their size depends on text and
  ''' zoom. Every other type grows the bounds by its centre line alone.
  ''' </summary>
  Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
    Select Case SymbType
      Case Symbol2DTypes.NorthSymbol : Call inBound.Update(myBounds)
      Case Else
        CLine.UpdateBounds(inBound)
    End Select
  End Sub

  ''' <summary>
  ''' Empty strings and unit scales are omitted, matching ReadFromXML's defaults. SymbType is always
  ''' written by enum name so Enum.Parse can read it back.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
    If XMLTag = "" Then XMLTag = "Symbol2D"
    With inFile
      .WriteNodeStart(XMLTag, inTabs)
      If Caption <> "" Then .WriteValueLine("Caption", Caption, inTabs + 1)
      If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
      If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
      If MembTag <> "" Then .WriteValueLine("MembTag", MembTag, inTabs + 1)
      If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)

      If ScaleX <> 1.0 Then .WriteValueLine("ScaleX", DblToStr(ScaleX), inTabs + 1)
      If ScaleY <> 1.0 Then .WriteValueLine("ScaleY", DblToStr(ScaleY), inTabs + 1)
      .WriteValueLine("SymbType", SymbType.ToString, inTabs + 1)

      ' The whole centre line is stored on one attribute line as X1, Y1, X2, Y2.
      .WriteAttributeLine("CLine", inTabs + 1, "X1", DblToStr(CLine.Pt1.X), "Y1", DblToStr(DblToStr(CLine.Pt1.Y)), "X2", DblToStr(CLine.Pt2.X), "Y2", DblToStr(DblToStr(CLine.Pt2.Y)))

      Call .WriteNodeEnd(XMLTag, inTabs)
    End With
    Return Nothing
  End Function

  Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
    Get
      Return TextProps
    End Get
    Set(ByVal Value As sTextProperties)
      TextProps = Value
    End Set
  End Property

  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

  End Function

  Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
    Get
      Return DispTag
    End Get
    Set(ByVal Value As String)
      DispTag = Value
    End Set
  End Property

  Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

  End Function

  ''' <summary>
  ''' Only section lines, jacks and anchors produce output; the other types write nothing.
  ''' </summary>
  Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
    Select Case SymbType
      Case Symbol2DTypes.SectionLine : WriteSectionLineToGrFile(inGRF)
      Case Symbol2DTypes.CutLine
      Case Symbol2DTypes.GridMarker
      Case Symbol2DTypes.NorthSymbol
      Case Symbol2DTypes.LevelSymbol
      Case Symbol2DTypes.TendonJack : Call WriteTendonJackSymbolToGrFile(inGRF)
      Case Symbol2DTypes.TendonAnchor : Call WriteTendonAnchorSymbolToGrFile(inGRF)
    End Select
  End Function

  ''' <summary>
  ''' Mirrors DrawSectionLine in drawing units: each piece is built in the line's local frame,
  ''' rotated by the floored angle, and moved to Pt1, instead of using a Graphics transform.
  ''' </summary>
  Private Function WriteSectionLineToGrFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse
    Dim i As Integer
    Dim sliceRot As Double
    Dim inLine As sLine2D = CLine
    sliceRot = Int(inLine.AngleDeg)
    sliceRot = -sliceRot
    If DrawProps.Visible = True Then
      ' Stays in drawing units with no device conversion, although the offsets still come from
      ' GetBasicArrowSize.
      Dim tmpLine As sLine2D = inLine
      Dim aLen As Double = GetBasicArrowSize()
      Dim aHt As Double = GetBasicArrowSize()
      Dim TempW As Double = tmpLine.Length

      '=============================================
      Dim sCap As String = Caption
      If TextProps.AllCaps = True Then sCap = sCap.ToUpper
      '=============================================
      'start with a marker
      Dim SectPosIndx As Integer
      If MembTag = "" Then
        SectPosIndx = 0
      Else
        SectPosIndx = CInt(MembTag)
      End If
      Dim SectStart As SectionMarkTypes = cAppDet.PrefMain.Drg.Symbols.SectSymbStart(SectPosIndx)

      Select Case SectStart
        Case SectionMarkTypes.Simple
          Dim aLines As New sLines2D(5)
          Dim cX As Double = aLen / 4
          Dim cY As Double = -aHt * 2
          aLines(1) = New sLine2D(-cX, 0, TempW + cX, 0)
          aLines(2) = New sLine2D(-cX, 0, -cX, cY)
          aLines(3) = New sLine2D(cX, 0, cX, cY)
          aLines(4) = New sLine2D(TempW - cX, 0, TempW - cX, cY)
          aLines(5) = New sLine2D(TempW + cX, 0, TempW + cX, cY)
          For i = 1 To 5
            ' Each line is taken out, rotated and moved to Pt1, stored back, and then written.
            Dim segLine As sLine2D = aLines(i)
            segLine.Rotate(sliceRot)
            segLine.Move(inLine.Pt1.X, inLine.Pt1.Y)
            aLines(i) = segLine
            Call inGRF.WriteLine2D(aLines.Item(i))
          Next i
          cY = -aHt * 2.5
          Dim eaPT As New sPoint2D(cX, cY)
          eaPT.Rotate(sliceRot)
          eaPT.Move(inLine.Pt1.X, inLine.Pt1.Y)
          ' The text boxes carry the same angle so the captions lie along the cut line.
          Dim etb As New sTextBox(sCap, eaPT, sliceRot)
          etb.TextProps = TextProps
          Call inGRF.WriteTextBox2D(etb)
          ' Uses the text-property width in place of MeasureString to right-align the second
          ' caption at TempW - cX.
          Dim hsiz As Double = TextProps.GetTextWidth(sCap)
          eaPT = New sPoint2D(TempW - cX - hsiz, cY)
          eaPT.Rotate(sliceRot)
          eaPT.Move(inLine.Pt1.X, inLine.Pt1.Y)
          etb = New sTextBox(sCap, eaPT, sliceRot)
          etb.TextProps = TextProps
          Call inGRF.WriteTextBox2D(etb)
        Case SectionMarkTypes.TriLine, SectionMarkTypes.CircTriLine
          Dim aLines As New sLines2D(3)
          Dim cY As Double = -aHt * 2
          aLines(1) = New sLine2D(0, 0, TempW, 0)
          aLines(2) = New sLine2D(0, 0, 0, cY)
          aLines(3) = New sLine2D(TempW, 0, TempW, cY)
          ' All three lines are transformed, but only the main line is written directly; the stubs
          ' give the mark writer its start points and length.
          For i = 1 To 3
            Dim segLine As sLine2D = aLines(i)
            segLine.Rotate(sliceRot)
            segLine.Move(tmpLine.Pt1.X, tmpLine.Pt1.Y)
            aLines(i) = segLine
          Next i
          Call inGRF.WriteLine2D(aLines.Item(1))
          Call WriteCicleTriangleTextMarkToGrFile(inGRF, aLines(2), aLen, SectStart)
          Call WriteCicleTriangleTextMarkToGrFile(inGRF, aLines(3), aLen, SectStart)
      End Select
    End If
  End Function

  ''' <summary>
  ''' File version of the circle-and-triangle mark. Here tf is the text height and C = 1.1 × tf, aL1
  ''' (the circle radius) plays the role of C on screen, and aL2 plays the role of Th.
  ''' </summary>
  Private Function WriteCicleTriangleTextMarkToGrFile(ByVal inGRF As cGraphicFileWriter, ByRef inLine As sLine2D, _
                 ByRef inMarkW As Double, ByVal inType As SectionMarkTypes) As Boolean
    Dim i As Integer
    Dim ctx As Double
    Dim Th, tf, tw, C, aL1, aL2, A, slicE As Double

    Dim tb As sTextBox
    Dim zW As Double = TextProps.GetTextWidth("Z")
    tf = TextProps.GetTextHeight
    Dim pt As sPoint2D
    tw = 0.5 * zW
    C = tf * 1.1
    ctx = inMarkW / 4
    A = inLine.Length
    '=============================================
    '=============================================
    Dim nL As Integer = 6 ' number of lines to draw
    Dim tmPA As New sLines2D(nL) 'temporary polyline
    Select Case inType
      Case SectionMarkTypes.Simple
      Case SectionMarkTypes.CircTriLine
        ' With "Z" width 8 and height 12: tw = 4, C = 13.2 and aL1 ≈ 13.79. With inMarkW 8, ctx =
        ' 2 and aL2 ≈ 22.33, the same figures as the screen routine.
        aL1 = Math.Sqrt(tw ^ 2 + C ^ 2)
        aL2 = Math.Sqrt(2 * (aL1 + ctx) ^ 2)
        If A < aL2 Then A = aL2
        tmPA(1) = New sLine2D(0, 0, 0, -(A - aL1))
      Case SectionMarkTypes.TriLine
        aL1 = Math.Sqrt(tw ^ 2 + C ^ 2)
        aL2 = Math.Sqrt(2 * (aL1) ^ 2)
        If A < 0.5 * aL2 Then A = 0.5 * aL2
        tmPA(1) = New sLine2D(0, 0, 0, -A)
    End Select

    '=============================================
    tw = 0.5 * zW
    tmPA(2) = New sLine2D(-aL2, -A, aL2, -A)
    tmPA(3) = New sLine2D(-aL2, -A, 0, -(A + aL2))
    tmPA(4) = New sLine2D(0, -(A + aL2), aL2, -A)
    tmPA(5) = New sLine2D(0, -A, -tw, -(A + C))
    tw = 0.5 * zW * 0.75
    tmPA(6) = New sLine2D(-tw, A, 0, 0)

    '=============================================
    slicE = inLine.AngleDeg
    tmPA.Move(inLine.Pt1.X, inLine.Pt1.Y)
    For i = 1 To nL - 2
      Call inGRF.WriteLine2D(tmPA(i))
    Next i
    If inType = SectionMarkTypes.CircTriLine Then
      Dim x1, y1 As Single
      x1 = CSng(tmPA.Item(nL - 1).Pt1.X)
      y1 = CSng(tmPA.Item(nL - 1).Pt1.Y)
      pt = New sPoint2D(x1, y1)
      Call inGRF.WriteCircle2D(pt, aL1, DrawProps)
    End If
    '=============================================
    Dim X2, Y2 As Single
    X2 = CSng(tmPA(nL).Pt1.X)
    ' The caption's y is one text height beyond the stem end, measured from the stub's own start
    ' y.
    Y2 = CSng(inLine.Pt1.Y - A - tf)
    pt = New sPoint2D(X2, Y2)
    tb = New sTextBox(Caption, pt, slicE)
    ' AllCaps is applied after the box is built, so only the written text changes.
    If TextProps.AllCaps = True Then tb.Text = tb.Text.ToUpper
    Call inGRF.WriteTextBox2D(tb)
  End Function

  Public Overloads Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
  End Sub

  Public Overloads Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
  End Sub

  Public Overloads Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
  End Sub

  Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
    Return GraphicEntityTypes.Symbol
  End Function

  Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
    Get
      Return Alive
    End Get
    Set(ByVal Value As Boolean)
      Alive = Value
    End Set
  End Property

  Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

  End Sub

  Public Sub FlipAboutLine(ByVal inLine As CADGeometry.sLine2D) Implements iGraphicEntity2D.FlipAboutLine

  End Sub

  ''' <summary>
  ''' Exposes the Tag field through the interface's Tag member under another name, because a
  ''' structure cannot have a field and a property that share a name.
  ''' </summary>
  Public Property Tag_NA() As String Implements iGraphicEntity2D.Tag
    Get
      Return Tag
    End Get
    Set(ByVal Value As String)
      Tag = Value
    End Set
  End Property

  Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
    Get

    End Get
    Set(ByVal Value As Boolean)

    End Set
  End Property

  Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

  End Sub

  Public Property ArrowEnd() As CADGeometry.sArrowHead Implements iGraphicEntity2D.ArrowEnd
    Get

    End Get
    Set(ByVal Value As CADGeometry.sArrowHead)

    End Set
  End Property

  Public Property ArrowStart() As CADGeometry.sArrowHead Implements iGraphicEntity2D.ArrowStart
    Get

    End Get
    Set(ByVal Value As CADGeometry.sArrowHead)

    End Set
  End Property
End Structure
