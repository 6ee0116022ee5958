''' <summary>
''' Rectangle kept as a center point (myX0, myY0) plus width and height. Its mesh is one polygon
''' that GenerateMesh rebuilds from these fields after any change to geometry.
''' </summary>
Public Class cGrEntRectangle
    Inherits cGraphicEntity
    Protected myW As Double
    Protected myH As Double

    '******************************** New
    Public Sub New()
        ' This constructor builds no mesh, so ToPolygon and the sizing handles have nothing to
        ' read until GenerateMesh runs.
        Call Initialize()
    End Sub

    '******************************** New
    Public Sub New(ByVal inW As Double, ByVal inH As Double)
        ' Width and height must be set before GenerateMesh, because the polygon is built from
        ' them.
        myW = inW
        myH = inH
        Call Initialize()
        Call GenerateMesh()
    End Sub
    '******************************** New
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double)
        myW = inW
        myH = inH
        myX0 = inX0
        myY0 = inY0
        Call Initialize()
        Call GenerateMesh()
    End Sub


    '******************************** Initialize
    Private Sub Initialize()
        'Initialize all basic properties and define
        ' Variables and Data Elements

        ClassCode = "Rectangle"                     ' String representing name of Class Code
        ClassName = "GrEntRectangle"                ' String representing name this class type
        IDName = cApp.GenerateUniqueObjectID(Me)    ' String representing instance of this object
        XMLTag = "Rectangle"
        TextProperties = New sTextProperties(Color.Black, "Arial", 8)
        Call InitializeSizingHandles()

    End Sub

    '************************************ Width
    Public Property Width() As Double
        Get
            Width = myW
        End Get
        Set(ByVal Value As Double)
            myW = Value
        End Set
    End Property


    '************************************ Height
    Public Property Height() As Double
        Get
            Height = myH
        End Get
        Set(ByVal Value As Double)
            myH = Value
        End Set
    End Property


    '************************* ToRectangle2D
    Public Function ToRectangle2D() As sRectangle2D

        ' Converts center form to corner form. Example: center (10,5), W 4, H 2 gives corner
        ' (8,4) and size 4x2. Rotation is ignored here.
        ToRectangle2D = New sRectangle2D(myX0 - myW / 2, myY0 - myH / 2, myW, myH)

    End Function
    '************************************ GetDiagonalUpLine
    Function GetDiagonalUpLine() As sLine2D
        ' Gets Up,Left Corner to Down, Right corner

        Dim MyRec As sRectangle2D

        MyRec = ToRectangle2D()
        ' Built from the unrotated ToRectangle2D, so the diagonal ignores any local Rz
        ' rotation.
        GetDiagonalUpLine = New sLine2D(MyRec.X1, MyRec.Y1, MyRec.GetX2, MyRec.GetY2)

    End Function
    '******************************** FromBounds2D
    Public Sub FromBounds2D(ByVal inBounds As sBounds2D)
        ' Define rectangle from bounds
        Me.X0 = inBounds.MinX + inBounds.Width / 2
        ' Bounds are corner based and the entity is center based. Example: MinX 0, Width 6
        ' gives X0 3.
        Me.Y0 = inBounds.MinY + inBounds.Height / 2
        Me.Width = inBounds.Width
        Me.Height = inBounds.Height


        Call GenerateMesh()

    End Sub
    ''' <summary>
    ''' Handle order is fixed. SetSizingHandles positions Item(0) to Item(3) by index, so adding
    ''' or reordering handles here shifts which edge each one follows.
    ''' </summary>
    Private Sub InitializeSizingHandles()
        ' Upper left > UpDown
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Rectangle, SizingDirectionTypes.AlongX)
        ' Lower right > UpDown
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Rectangle, SizingDirectionTypes.AlongX)
        ' Upper left > LeftRight
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Rectangle, SizingDirectionTypes.AlongY)
        ' Lower right > LeftRight
        Call Me.SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Rectangle, SizingDirectionTypes.AlongY)

        Call Me.SizingHandles.SetVisible(False)
    End Sub

    '******************************** GenerateMesh
    Public Overridable Sub GenerateMesh()
        ' Creates polygon for rectangle and rotates to proper location and orientation

        Dim MyRec As sRectangle2D
        Dim MyPolyFinal As sPolygon2D

        ' Create rectangle and convert to polygon
        MyRec = New sRectangle2D(-0.5 * myW, -0.5 * myH, myW, myH)

        ' The polygon is built around the origin, rotated, and only then moved. Moving first
        ' would rotate it about the global origin instead of its own center.
        MyPolyFinal = New sPolygon2D(MyRec)
        MyPolyFinal.Rotate(TransformsLocal.Rz)
        MyPolyFinal.Move(myX0, myY0)


        ' InitializeMesh runs before AddToPolygons, so the rectangle is always the only
        ' polygon. ToPolygon and SetSizingHandles depend on it being Polygons(1).
        Call Me.InitializeMesh()
        Call Me.AddToPolygons(MyPolyFinal)
        Call SetSizingHandles()

    End Sub


    Private Function SetSizingHandles() As Boolean


        Dim MyIndex As Integer

        ' Polygon points are 1-based. Each handle sits at the midpoint of one edge, between
        ' points 1-2, 4-3, 2-3 and 1-4, so the handles follow the rotated outline.
        MyIndex = 1
        ' Upper left > UpDown
        Call Me.SizingHandles.Item(0).SetPosition((myPgs.Polygons(MyIndex).Points(1).X + myPgs.Polygons(MyIndex).Points(2).X) * 0.5, (myPgs.Polygons(MyIndex).Points(1).Y + myPgs.Polygons(MyIndex).Points(2).Y) * 0.5)
        ' Lower right > UpDown
        Call Me.SizingHandles.Item(1).SetPosition((myPgs.Polygons(MyIndex).Points(4).X + myPgs.Polygons(MyIndex).Points(3).X) * 0.5, (myPgs.Polygons(MyIndex).Points(4).Y + myPgs.Polygons(MyIndex).Points(3).Y) * 0.5)
        ' Upper left > LeftRight
        Call Me.SizingHandles.Item(2).SetPosition((myPgs.Polygons(MyIndex).Points(2).X + myPgs.Polygons(MyIndex).Points(3).X) * 0.5, (myPgs.Polygons(MyIndex).Points(2).Y + myPgs.Polygons(MyIndex).Points(3).Y) * 0.5)
        ' Lower right > LeftRight
        Call Me.SizingHandles.Item(3).SetPosition((myPgs.Polygons(MyIndex).Points(1).X + myPgs.Polygons(MyIndex).Points(4).X) * 0.5, (myPgs.Polygons(MyIndex).Points(1).Y + myPgs.Polygons(MyIndex).Points(4).Y) * 0.5)



    End Function

    '************************************ ToPolygon
    Public Function ToPolygon() As sPolygon2D
        ' Return entity polygon

        Return myPgs.Polygons(1)

    End Function

    '******************************** SelectAtPoint (Overrides)
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' Determines if selected at target point (inX,inY)

        ' Determine if any sizing handles are selected.
        If Me.SizingHandles.Item(0).Visible = True Then
            ' Handles are hit-tested only while visible, and they become visible only when
            ' Draw2D runs on a selected entity.
            Call Me.SizingHandles.SelectAtPoint(inX, inY)
        End If

        ' If a handle is selected then entity is selected
        If Me.SizingHandles.SelectedHandle IsNot Nothing Then
            ' A handle hit counts as selecting the entity without testing its body.
            SelectAtPoint = True
            Me.Selected = True
            Exit Function
        End If

        ' Now check if entity has been selected
        If MyBase.SelectAtPoint(inX, inY) = True Then
            ' If neither test hits, the function returns False and Selected is left as it was.
            Me.Selected = True
            Return True
        End If

    End Function

    '******************************** SizeByRefLine
    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        ' The definitional line is to be used as one side (or the diagonal) of the rectangle.  

        myX0 = (inX1 + inX2) / 2
        ' The line is taken as the diagonal, and LockAspect is ignored. Example: (0,0)-(4,-2)
        ' gives center (2,-1), W 4, H 2. Abs makes the direction of the drag irrelevant.
        myY0 = (inY1 + inY2) / 2
        myW = Math.Abs(inX2 - inX1)
        myH = Math.Abs(inY2 - inY1)

        Call Me.GenerateMesh()


    End Sub


    '******************************** FitInRectangle
    Public Overrides Sub FitInRectangle(ByVal inRect As sRectangle2D, Optional ByVal KeepAspect As Boolean = True)
        ' Fits the shapes bounding rectangle inside of the passed rectangle
        ' and returns the resulting in shape, which would be same as entity

        Dim Ang As Double
        ' Angles within 1 degree of 0, 180 or 360 fit directly. Within 1 degree of 90 or 270,
        ' width and height swap so the rotated shape covers inRect.
        Dim CosVal As Double
        Dim SinVal As Double

        ' Get the angle with +Y GCS axis
        Ang = -TransformsLocal.Rz

        ' Determine needed rotation
        If Math.Abs(Ang) < 1 Or Math.Abs(Math.Abs(Ang) - 360) < 1 Or Math.Abs(Math.Abs(Ang) - 180) < 1 Then
            ' 0 Degrees no rotation
            myX0 = inRect.X1 + inRect.Width / 2
            myY0 = inRect.Y1 + inRect.Height / 2
            myW = inRect.Width
            myH = inRect.Height
        ElseIf Math.Abs(Math.Abs(Ang) - 90) < 1 Or Math.Abs(Math.Abs(Ang) - 270) < 1 Then
            myX0 = inRect.X1 + inRect.Width / 2
            myY0 = inRect.Y1 + inRect.Height / 2
            myW = inRect.Height
            myH = inRect.Width
        ElseIf Math.Abs((Math.Abs(Ang) Mod 90) - 45) < 1 Then
            ' Within 1 degree of 45 or an odd multiple of it the relations below are singular,
            ' so a square whose rotated bounds fit the smaller side of inRect is used.
            CosVal = Math.Abs(Math.Cos(cApp.DegToRadDouble(Ang)))
            SinVal = Math.Abs(Math.Sin(cApp.DegToRadDouble(Ang)))
            myW = Math.Min(inRect.Width, inRect.Height) / (CosVal + SinVal)
            myH = myW
            myX0 = inRect.X1 + inRect.Width / 2
            myY0 = inRect.Y1 + inRect.Height / 2
        Else
            ' Set sin and cos values
            CosVal = Math.Cos(cApp.DegToRadDouble(Ang))
            SinVal = Math.Sin(cApp.DegToRadDouble(Ang))

            ' For other angles the height solves the rotated bounding-box relations Wr = W*cos
            ' + H*sin and Hr = W*sin + H*cos. At 45 degrees and odd multiples of it, the
            ' divisor sin^2 - cos^2 is zero.
            myH = (inRect.Width * SinVal - inRect.Height * CosVal) / (SinVal ^ 2 - CosVal ^ 2)
            myW = inRect.Height - (inRect.Width * SinVal * CosVal + inRect.Height * CosVal ^ 2) / (SinVal ^ 2 - CosVal ^ 2)
            myW = myW / SinVal

            myX0 = inRect.X1 + inRect.Width / 2
            myY0 = inRect.Y1 + inRect.Height / 2
        End If

        Call Me.GenerateMesh()
    End Sub
    '****************************** Draw2D(GDI) 
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' Truly is called from cObjectDetail.Draw method

        Dim myText As String
        Dim myWStr As String
        Dim myHStr As String
        Dim myTextBox As sTextBox

        ' Draw surface
        MyBase.Draw2D(inPaper, inViewer)


        If Me.Selected = True Then

            ' Display Sizing Handles
            ' ****************************************
            Me.SizingHandles.SetVisible(True)
            ' Handles are repositioned on every selected draw, so they follow moves and
            ' rotations made since the last GenerateMesh.
            Call SetSizingHandles()

            Call Me.SizingHandles.Draw2D(inPaper, inViewer)

            ' Write Text Box
            ' ****************************************
            myWStr = cApp.WorkUnits.ConvertUnitAndFormatNumber(Me.Width * myScaleFact, DataTypes.Length)
            ' The label shows the size times myScaleFact in work units, centered on the
            ' unrotated rectangle.
            myHStr = cApp.WorkUnits.ConvertUnitAndFormatNumber(Me.Height * myScaleFact, DataTypes.Length)
            myText = "(" & myWStr & "x" & myHStr & ")"
            myTextBox = New sTextBox(myText)

            myTextBox.RefPoint = Me.ToRectangle2D.GetMidPoint
            myTextBox.TextProps = Me.TextProperties
            Call myTextBox.Draw2D(inPaper, inViewer)
        Else
            Me.SizingHandles.SetVisible(False)
        End If


    End Function

    '******************************** Clone
    Public Overrides Function Clone() As cBaseObject

        ' Starts from an empty 0x0 rectangle; CloneObject then copies this entity's state onto
        ' it.
        Dim MyRect As cBaseObject = New cGrEntRectangle(0, 0)

        Call cApp.CloneObject(Me, MyRect)
        Clone = MyRect

    End Function

    '******************************** WriteToXML
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        ' Set global trans origin to rectangle center
        myTransGlobal.Dx = myX0
        ' This overwrites the global translation with the center, so the written transform
        ' carries the position. The change stays on the object after saving.
        myTransGlobal.Dy = myY0

        ' Now write
        With inFile
            ' Start Node
            Call .WriteNodeStart(XMLTag, inTabs)
            Call .WriteValueLine("Caption", Me.Caption, inTabs + 1)
            ' Only size is written; the position travels in TransformsGlobal.
            Call .WriteValueLine("Width", myW, inTabs + 1)  ' Outter only
            Call .WriteValueLine("Height", myH, inTabs + 1)  ' Outter only
            ' ZOrder is omitted when zero.
            If ZOrder <> 0 Then Call .WriteValueLine("ZOrder", ZOrder, inTabs + 1)

            ' Write transforms and properties
            Call Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
            Call Me.TransformsGlobal.WriteToXML(inFile, inTabs + 1)

            Call .WriteNodeEnd(XMLTag, inTabs)
        End With


    End Function
    '******************************** ReadFromXML
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Reads what WriteToXML writes; the centre comes back from the global translation.
        Dim tAr() As String
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"
                    Me.Caption = inFile.ValString
                Case "Width"
                    myW = inFile.ValDouble
                Case "Height"
                    myH = inFile.ValDouble
                Case "ZOrder"
                    ZOrder = inFile.ValInteger
                Case "DrawProperties"
                    Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
                Case "Transforms2D"
                    tAr = inFile.AttributesPairString(",")
                    Call SetTransformsGlobal(cXMLFile.FindDblAttrFromPairList(tAr, "Dx", 0), cXMLFile.FindDblAttrFromPairList(tAr, "Dy", 0), _
                                             cXMLFile.FindDblAttrFromPairList(tAr, "Rz", 0), cXMLFile.FindDblAttrFromPairList(tAr, "Sx", 1), _
                                             cXMLFile.FindDblAttrFromPairList(tAr, "Sy", 1))
                    myX0 = myTransGlobal.Dx
                    myY0 = myTransGlobal.Dy
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Call Me.GenerateMesh()
        Return True
    End Function
    '******************************** Scale
    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        ' Applies scale changes to entity

        Dim Ang As Double

        ' Get the angle with +Y GCS axis
        Ang = -TransformsLocal.Rz

        ' Step 1 > Base class scale method handles some basic global scale tasks
        Call MyBase.Scale(Sx, Sy, Sz)

        ' Step 2 > Scale Origin
        Me.myX0 = myX0 * Sx
        ' The base scale runs first; then the center is scaled about the global origin, not
        ' about itself.
        Me.myY0 = myY0 * Sy

        ' Step 3 > Local Scale
        If Math.Abs(Ang) < 1 Or Math.Abs(Math.Abs(Ang) - 360) < 1 Or Math.Abs(Math.Abs(Ang) - 180) < 1 Then
            myW = myW * Sx
            myH = myH * Sy
        ElseIf Math.Abs(Math.Abs(Ang) - 90) < 1 Or Math.Abs(Math.Abs(Ang) - 270) < 1 Then
            ' Near 90 or 270 degrees the local axes are swapped, so Sy scales the width and Sx
            ' the height.
            myW = myW * Sy
            myH = myH * Sx
        Else
            ' For now > If arbitrary rotation angle
            myW = myW * Sx
            myH = myH * Sy
        End If

        Call Me.GenerateMesh()

    End Sub


    '******************************** Offset 
    Public Overrides Sub Offset(ByVal inOffset As Double)
        ' Expands or contact the entity based on inOffset

        Me.myW = Me.myW + inOffset * 2
        ' The offset is applied on each side. Example: W 10 with offset 1 becomes 12. A
        ' negative offset larger than half a side gives a negative size.
        Me.myH = Me.myH + inOffset * 2

        Call Me.GenerateMesh()

    End Sub

    '******************************** Offset (Overrides) NOT USED
    Public Overrides Sub Offset(ByVal inOffset As Double, ByVal inPt As sPoint2D)
        ' Not Used
    End Sub

End Class
