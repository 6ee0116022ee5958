' Defines the cross-section class family and the parametric shapes that turn named dimensions into
' a closed 2D outline and dimension lines. Most of the section, point and collection classes
' declare only a base type and a field. Each parametric shape constructor registers its dimensions
' with AddParameter and then calls its GenPolygons. GenPolygons reads the dimensions back through
' the default Parameter property and passes corner coordinates to SetOutline, which builds
' Polygons. GetDimLines reads the same parameters to place the height line to the left of the
' shape and the width line above it, with texts formatted in the working units. Changing a
' parameter through Parameter does not by itself rebuild Polygons.
Option Compare Text
Option Explicit On

''' <summary>
''' Section properties of a cross section (only the type is used).
''' </summary>
Public Structure sXSProperties
  Public Area As Double
End Structure

''' <summary>
''' One named dimension of a parametric shape, e.g. B = 300 "Width".
''' </summary>
Public Structure sXSParameter
  ''' <summary>
  ''' IDName is the key that Parameter looks up; the shape code here reads only IDName and Value.
  ''' </summary>
  Public IDName As String
  Public Caption As String
  Public Desc As String
  Public Value As Double
End Structure

''' <summary>
''' What a point of a cross section holds: a bar or a cable (only the type is used).
''' </summary>
Public Structure sXSPointProperties
  Public Desig As String
End Structure

''' <summary>
''' A section is itself a shape, through cXSShape, and also holds a collection of shapes in
''' myShapes.
''' </summary>
Public Class cXSection
  Inherits cXSShape

  Private myShapes As cXSShapes


End Class

Public Class cXSectionRC
  Inherits cXSection



End Class

Public Class cXSectionPSC
  Inherits cXSection

End Class

Public Class cXSectionHRS
  Inherits cXSection

End Class

Public Class cXSectionCFS
  Inherits cXSection

End Class

Public Class cXSectionComposite
  Inherits cXSection

End Class

Public Class cXSections
  Inherits cBaseCollection

End Class

Public Class cXSPoint
  Inherits cGraphicEntity

  Private myProps As sXSPointProperties

End Class

Public Class cXSPointRebar
  Inherits cXSPoint

  Public Sub New()

  End Sub

  Public Sub New(ByVal inDesig As String, ByVal inDia As Double, ByVal inArea As Double)

  End Sub

End Class

Public Class cXSPointPSCable
  Inherits cXSPoint


End Class

Public Class cXSPoints
  Inherits cBaseCollection

  Private myProps As sXSProperties

End Class

Public Class cXSShape
  Inherits cGRShape2D

  ' cross section properties
  Private myProps As sXSProperties

End Class

Public Class cXSShapeParametric
  Inherits cXSShape

  ''' <summary>
  ''' Index 0 is a placeholder made by New; the real parameters fill 1 to the upper bound, in the
  ''' order AddParameter was called.
  ''' </summary>
  Protected myParams() As sXSParameter
  ''' <summary>
  ''' The tee and L GenPolygons read this flag to put the flange at the bottom instead of the top.
  ''' </summary>
  Protected myUpturn As Boolean
  ''' <summary>
  ''' The shape's outline, made by GenPolygons with its bounding box from (0, 0) to (width, height).
  ''' </summary>
  Public Polygons As sPolygons2D

  ''' <summary>
  ''' This runs before every derived constructor body, so myParams already has its one empty slot
  ''' before the first AddParameter. Without it, GetUpperBound in AddParameter would be called on
  ''' Nothing.
  ''' </summary>
  Public Sub New()
    Dim i As Integer
    i = 0
    ReDim myParams(i)
  End Sub

  Public Sub AddParameter(ByVal inID As String, ByVal inCap As String, ByVal inDefVal As Double, ByVal inDesc As String)
    Dim inDx As Integer
    ' The array grows by one and the new last slot is filled. After New the upper bound is 0, so
    ' the first parameter lands at 1. A repeated inID is appended again, not merged.
    inDx = myParams.GetUpperBound(0) + 1
    ReDim Preserve myParams(inDx)
    With myParams(inDx)
      .Caption = inCap
      .IDName = inID
      .Desc = inDesc
      .Value = inDefVal
    End With
  End Sub

  ''' <summary>
  ''' The lookup is a linear scan from index 1. Get returns the first match. With no match Get ends
  ''' without Return and gives 0, which the tee and L rely on for an absent BwB. Set writes every
  ''' entry with that name and does nothing when none matches.
  ''' </summary>
  Default Public Property Parameter(ByVal inID As String) As Double
    Get
      Dim i As Integer
      For i = 1 To myParams.GetUpperBound(0)
        ' Under Option Compare Text this comparison ignores case, so Me("bw") finds "Bw".
        If myParams(i).IDName = inID Then
          Return myParams(i).Value
        End If
      Next
    End Get
    Set(ByVal Value As Double)
      Dim i As Integer
      For i = 1 To myParams.GetUpperBound(0)
        If myParams(i).IDName = inID Then
          myParams(i).Value = Value
        End If
      Next
    End Set
  End Property

  ''' <summary>
  ''' Makes Polygons one closed polygon through the corners given as x1, y1, x2, y2, ...
  ''' </summary>
  Protected Sub SetOutline(ByVal ParamArray inXY() As Double)
    ' Integer division pairs the values, so an odd trailing value is ignored; eight values give n
    ' = 4 corners.
    Dim n As Integer = (inXY.GetUpperBound(0) + 1) \ 2
    ' Slot 0 stays unused and slot n+1 repeats the first corner, so the polygon is stored closed.
    ' For a 300 by 500 rectangle the points are (0,0), (300,0), (300,500), (0,500), (0,0).
    Dim aPts(n + 1) As sPoint2D
    For i As Integer = 1 To n
      aPts(i) = New sPoint2D(inXY(2 * i - 2), inXY(2 * i - 1))
    Next
    aPts(n + 1) = aPts(1)
    ' Any earlier outline is replaced by a set that holds this one polygon at position 1.
    Polygons = New sPolygons2D(1)
    Polygons.Polygons(1) = New sPolygon2D(aPts)
  End Sub

  ''' <summary>
  ''' This is the layout for shapes with B and H. Item 1 is the height, a vertical line at x =
  ''' -inGap from y = 0 to H. Item 2 is the width, a horizontal line at y = H + inGap from x = 0 to
  ''' B. A shape lacking B or H gets 0 for it from Parameter.
  ''' </summary>
  Public Overridable Function GetDimLines(ByVal inGap As Double) As sDimLines2D
    Dim aDims As New sDimLines2D(2)
    Dim B, H As Double
    Dim DB, DH As String
    B = Me("B")
    H = Me("H")
    DH = cApp.WorkUnits.ConvertUnitAndFormatNumber(H, DataTypes.XSSize)
    DB = cApp.WorkUnits.ConvertUnitAndFormatNumber(B, DataTypes.XSSize)
    aDims.Items(1) = New sDimLine2D(DH, New sPoint2D(-inGap, 0), _
                                        New sPoint2D(-inGap, H), _
                                        New sPoint2D(0, 0))
    aDims.Items(2) = New sDimLine2D(DB, New sPoint2D(0, H + inGap), _
                                        New sPoint2D(B, H + inGap), _
                                        New sPoint2D(0, 0))
    Return aDims
  End Function

End Class

Public Partial Class cXSShapeParamRect
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  Public Sub New(ByVal inB As Double, ByVal inH As Double)
    AddParameter("B", "B", inB, "Width")
    AddParameter("H", "H", inH, "Height")
    GenPolygons()
  End Sub

  Private Sub GenPolygons()
    Dim B As Double = Me("B"), H As Double = Me("H")
    SetOutline(0, 0, B, 0, B, H, 0, H)
  End Sub

  ''' <summary>
  ''' Builds the same two lines as the base method: the height at x = -inGap and the width at y = H
  ''' + inGap.
  ''' </summary>
  Public Overrides Function GetDimLines(ByVal inGap As Double) As sDimLines2D
    Dim aDims As New sDimLines2D(2)
    Dim B, H As Double
    Dim DB, DH As String
    B = Me("B")
    H = Me("H")
    DB = cApp.WorkUnits.ConvertUnitAndFormatNumber(B, DataTypes.XSSize)
    DH = cApp.WorkUnits.ConvertUnitAndFormatNumber(H, DataTypes.XSSize)
    aDims.Items(1) = New sDimLine2D(DH, New sPoint2D(-inGap, 0), _
                                        New sPoint2D(-inGap, H), _
                                        New sPoint2D(0, 0))
    aDims.Items(2) = New sDimLine2D(DB, New sPoint2D(0, H + inGap), _
                                        New sPoint2D(B, H + inGap), _
                                        New sPoint2D(0, 0))
    Return aDims
  End Function

End Class

Public Partial Class cXSShapeParamTrepzoid
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  Public Sub New(ByVal inTopB As Double, ByVal inBotB As Double, ByVal inH As Double)
    AddParameter("B1", "B1", inTopB, "Width Top")
    AddParameter("B2", "B2", inBotB, "Width Bot")
    AddParameter("H", "H", inH, "Height")
    GenPolygons()
  End Sub

  ''' <summary>
  ''' Top width B1 and bottom width B2 are centred on the wider of the two.
  ''' </summary>
  Private Sub GenPolygons()
    Dim B1 As Double = Me("B1"), B2 As Double = Me("B2"), H As Double = Me("H")
    ' C is half the wider width, so the wider edge spans 0 to its full width and the narrower edge
    ' is inset equally at both ends. For example, B1 = 400, B2 = 200, H = 300 gives C = 200, a
    ' bottom edge from 100 to 300 and a top edge from 0 to 400.
    Dim C As Double = Math.Max(B1, B2) / 2
    SetOutline(C - B2 / 2, 0, C + B2 / 2, 0, C + B1 / 2, H, C - B1 / 2, H)
  End Sub

  Public Overrides Function GetDimLines(ByVal inGap As Double) As sDimLines2D
    Dim aDims As New sDimLines2D(2)
    Dim B1, B2, H As Double
    Dim DB, DH As String
    B1 = Me("B1")
    B2 = Me("B2")
    H = Me("H")
    DB = cApp.WorkUnits.ConvertUnitAndFormatNumber(B1, DataTypes.XSSize)
    Dim aX0 As Double
    DH = cApp.WorkUnits.ConvertUnitAndFormatNumber(H, DataTypes.XSSize)
    aX0 = 0
    ' The top-width line has to follow the top edge. When the bottom is wider, the top is inset by
    ' (B2 - B1) / 2: B1 = 200, B2 = 400 gives aX0 = 100 and a line from 100 to 300. Otherwise the
    ' top starts at 0.
    If B2 > B1 Then
      aX0 = (B2 - B1) / 2
    End If
    aDims.Items(1) = New sDimLine2D(DH, New sPoint2D(-inGap, 0), _
                                        New sPoint2D(-inGap, H), _
                                        New sPoint2D(0, 0))
    aDims.Items(2) = New sDimLine2D(DB, New sPoint2D(aX0, H + inGap), _
                                        New sPoint2D(aX0 + B1, H + inGap), _
                                        New sPoint2D(0, 0))
    Return aDims
  End Function

End Class

Public Partial Class cXSShapeParamTee
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  ''' <summary>
  ''' This four-value form adds no BwB parameter, so GenPolygons reads 0 for it and uses a straight
  ''' web of width Bw.
  ''' </summary>
  Public Sub New(ByVal inTopB As Double, ByVal inH As Double, ByVal inWeb As Double, ByVal inHf As Double, Optional ByVal isUpturn As Boolean = False)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("Bw", "Bw", inWeb, "Web Width")
    AddParameter("Hf", "Hf", inHf, "Flange Thickness")
    ' The flag has to be set before GenPolygons, which chooses the flange side from it.
    myUpturn = isUpturn
    GenPolygons()
  End Sub

  Public Sub New(ByVal inTopB As Double, ByVal inH As Double, ByVal inWebTop As Double, ByVal inHf As Double, _
                  ByVal inWebBot As Double, Optional ByVal isUpturn As Boolean = False)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("Bw", "Bw", inWebTop, "Top Web Width")
    AddParameter("BwB", "BwB", inWebBot, "Bot Web Width")
    AddParameter("Hf", "Hf", inHf, "Flange Thickness")
    myUpturn = isUpturn
    GenPolygons()
  End Sub

  ''' <summary>
  ''' Web of width BwB at its flange-free end and Bw where it meets the flange (BwB defaults to
  ''' Bw), centred under a flange B wide and Hf thick: on top, or at the bottom for an upturn.
  ''' </summary>
  Private Sub GenPolygons()
    Dim B As Double = Me("B"), H As Double = Me("H"), Bw As Double = Me("Bw"), Hf As Double = Me("Hf")
    Dim BwB As Double = Me("BwB")
    ' A missing BwB reads as 0; that value and any negative one are replaced by Bw, which gives a
    ' web of constant width.
    If BwB <= 0 Then BwB = Bw
    ' The outline is centred on the wider of the flange and the web foot. For example, B = 1000, H
    ' = 600, Bw = BwB = 300, Hf = 150, not upturned, gives C = 500. The web then runs from x 350
    ' to 650 up to y = 450, and the flange runs from 0 to 1000 between y 450 and 600.
    Dim C As Double = Math.Max(B, BwB) / 2
    If myUpturn Then
      ' In the upturned outline the flange runs from y = 0 to Hf, and the web is BwB wide at y =
      ' Hf and Bw wide at the top, y = H.
      SetOutline(C - B / 2, 0, C + B / 2, 0, C + B / 2, Hf, C + BwB / 2, Hf, C + Bw / 2, H, C - Bw / 2, H, C - BwB / 2, Hf, C - B / 2, Hf)
    Else
      SetOutline(C - BwB / 2, 0, C + BwB / 2, 0, C + Bw / 2, H - Hf, C + B / 2, H - Hf, C + B / 2, H, C - B / 2, H, C - B / 2, H - Hf, C - Bw / 2, H - Hf)
    End If
  End Sub

End Class

Public Partial Class cXSShapeParamL
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  ''' <summary>
  ''' In this overload the first argument is the web width and the third is the flange width, the
  ''' reverse of the five-value overload below.
  ''' </summary>
  Public Sub New(ByVal inWeb As Double, ByVal inH As Double, ByVal inTopB As Double, ByVal inHf As Double, _
                   Optional ByVal isUpturn As Boolean = False)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("Bw", "Bw", inWeb, "Web Width")
    AddParameter("Hf", "Hf", inHf, "Flange Thickness")
    myUpturn = isUpturn
    GenPolygons()
  End Sub

  Public Sub New(ByVal inTopB As Double, ByVal inH As Double, ByVal inWebTop As Double, ByVal inHf As Double, _
                 ByVal inWebBot As Double, Optional ByVal isUpturn As Boolean = False)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("Bw", "Bw", inWebTop, "Top Web Width")
    AddParameter("BwB", "BwB", inWebBot, "Bot Web Width")
    AddParameter("Hf", "Hf", inHf, "Flange Thickness")
    myUpturn = isUpturn
    GenPolygons()
  End Sub

  ''' <summary>
  ''' Like the tee, but the web stands at the left edge (x = 0) under a flange running right.
  ''' </summary>
  Private Sub GenPolygons()
    Dim B As Double = Me("B"), H As Double = Me("H"), Bw As Double = Me("Bw"), Hf As Double = Me("Hf")
    Dim BwB As Double = Me("BwB")
    If BwB <= 0 Then BwB = Bw
    ' For example, B = 600, H = 500, Bw = BwB = 200, Hf = 100, not upturned, gives the corners
    ' (0,0), (200,0), (200,400), (600,400), (600,500), (0,500).
    If myUpturn Then
      SetOutline(0, 0, B, 0, B, Hf, BwB, Hf, Bw, H, 0, H)
    Else
      SetOutline(0, 0, BwB, 0, Bw, H - Hf, B, H - Hf, B, H, 0, H)
    End If
  End Sub

End Class

Public Partial Class cXSShapeParamI
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Both flange thicknesses start as inHf and the bottom flange width as inTopB, so a new section
  ''' is symmetric. HfT, HfB and BfB are separate parameters that can later be set apart through
  ''' Parameter.
  ''' </summary>
  Public Sub New(ByVal inTopB As Double, ByVal inH As Double, ByVal inWeb As Double, ByVal inHf As Double)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("HfT", "HfT", inHf, "Top Flange Thickness")
    AddParameter("Bw", "Bw", inWeb, "Web Width")
    AddParameter("HfB", "HfB", inHf, "Bot Flange Thickness")
    AddParameter("BfB", "BfB", inTopB, "Bot Flange Width")
    GenPolygons()
  End Sub

  ''' <summary>
  ''' Bottom flange BfB by HfB, web Bw wide, top flange B by HfT, all centred on the widest part.
  ''' </summary>
  Private Sub GenPolygons()
    Dim B As Double = Me("B"), H As Double = Me("H"), Bw As Double = Me("Bw")
    Dim HfT As Double = Me("HfT"), HfB As Double = Me("HfB"), BfB As Double = Me("BfB")
    ' For example, B = 300 and BfB = 500 give C = 250. The top flange then runs from 100 to 400,
    ' the bottom flange from 0 to 500, and the web is centred at 250.
    Dim C As Double = Math.Max(B, BfB) / 2
    SetOutline(C - BfB / 2, 0, C + BfB / 2, 0, C + BfB / 2, HfB, C + Bw / 2, HfB, C + Bw / 2, H - HfT, C + B / 2, H - HfT, _
               C + B / 2, H, C - B / 2, H, C - B / 2, H - HfT, C - Bw / 2, H - HfT, C - Bw / 2, HfB, C - BfB / 2, HfB)
  End Sub

End Class

Public Partial Class cXSShapeParamC
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  Public Sub New(ByVal inTopB As Double, ByVal inH As Double, ByVal inWeb As Double, ByVal inHf As Double)
    AddParameter("B", "B", inTopB, "Top Width")
    AddParameter("H", "H", inH, "Height")
    AddParameter("HfT", "HfT", inHf, "Top Flange Thickness")
    AddParameter("Bw", "Bw", inWeb, "Web Width")
    AddParameter("HfB", "HfB", inHf, "Bot Flange Thickness")
    AddParameter("BfB", "BfB", inTopB, "Bot Flange Width")
    GenPolygons()
  End Sub

  ''' <summary>
  ''' Channel: web Bw wide at the left edge, flanges B (top) and BfB (bottom) running right.
  ''' </summary>
  Private Sub GenPolygons()
    Dim B As Double = Me("B"), H As Double = Me("H"), Bw As Double = Me("Bw")
    Dim HfT As Double = Me("HfT"), HfB As Double = Me("HfB"), BfB As Double = Me("BfB")
    ' The web's outer face is the outline's left edge at x = 0 from bottom to top, so nothing is
    ' centred.
    SetOutline(0, 0, BfB, 0, BfB, HfB, Bw, HfB, Bw, H - HfT, B, H - HfT, B, H, 0, H)
  End Sub

End Class

Public Partial Class cXSShapeParamCircle
  Inherits cXSShapeParametric

  Public Sub New()

  End Sub

  ''' <summary>
  ''' The centre (0, 0) is passed straight to GenPolygons and is not stored as a parameter; only D
  ''' is.
  ''' </summary>
  Public Sub New(ByVal inDia As Double, Optional ByVal inNPoints As Integer = 16)
    AddParameter("D", "D", inDia, "Diameter")
    GenPolygons(0, 0, inNPoints)
  End Sub

  Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inDia As Double, Optional ByVal inNPoints As Integer = 16)
    AddParameter("D", "D", inDia, "Diameter")
    GenPolygons(inX0, inY0, inNPoints)
  End Sub

  ''' <summary>
  ''' inNPoints points on the circle of diameter D about (inX0, inY0), the first on +X.
  ''' </summary>
  Private Sub GenPolygons(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inNPoints As Integer)
    ' With the default 16 points the angle steps by 2π/16, that is 22.5 degrees, starting at 0.
    ' With D = 200, point 1 is (100, 0) and point 5 is (0, 100) about the centre. Slot n+1 repeats
    ' point 1 to close the polygon, as SetOutline does.
    Dim R As Double = Me("D") / 2
    Dim aPts(inNPoints + 1) As sPoint2D
    For i As Integer = 1 To inNPoints
      Dim A As Double = 2 * Math.PI * (i - 1) / inNPoints
      aPts(i) = New sPoint2D(inX0 + R * Math.Cos(A), inY0 + R * Math.Sin(A))
    Next
    aPts(inNPoints + 1) = aPts(1)
    Polygons = New sPolygons2D(1)
    Polygons.Polygons(1) = New sPolygon2D(aPts)
  End Sub


  ''' <summary>
  ''' There is only one dimension: the diameter, as a vertical line at x = -inGap from y = 0 to y =
  ''' D, whatever centre was passed to the constructor.
  ''' </summary>
  Public Overrides Function GetDimLines(ByVal inGap As Double) As sDimLines2D
    Dim aDims As New sDimLines2D(1)
    Dim D As Double
    Dim DD As String
    D = Me("D")
    DD = cApp.WorkUnits.ConvertUnitAndFormatNumber(D, DataTypes.XSSize)
    aDims.Items(1) = New sDimLine2D(DD, New sPoint2D(-inGap, 0), _
                                        New sPoint2D(-inGap, D), _
                                        New sPoint2D(0, 0))
    Return aDims
  End Function

End Class

Public Class cXSShapes
  Inherits cBaseCollection

End Class
