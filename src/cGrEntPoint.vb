' Models a graphic entity that is a single point, stored in the first slot of the inherited point
' collection. Draw2D copies that point into the inherited X0/Y0 fields, and SelectAtPoint and
' SelectInRectangle test against those copied values, so hit-testing uses the position from the
' last draw. When the entity is selected and has a caption, the caption is drawn at the point.
' Dragging a selected point goes through the base Move, which shifts the base object, X0/Y0 and
' all geometry together.
Option Compare Text

Public Class cGrEntPoint
    Inherits cGraphicEntity

    Public Sub New()
        Call Me.Initialize()
    End Sub

    Public Sub New(ByVal inPt As sPoint2D)
        Me.Point2D = inPt
        Call Me.Initialize()
    End Sub

#Region " Procedures & Functions "

    Public Property Point2D() As sPoint2D
        Get
            Return Me.myPoints(1)
        End Get
        Set(ByVal Value As sPoint2D)
            Me.myPoints(1) = Value
        End Set
    End Property


    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean


    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean


    End Function


#End Region

#Region " Overidden Procedures & Functions "

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim myTxtBox As sTextBox

        Call MyBase.Draw2D(inPaper, inViewer)

        ' Caches the location that both selection tests read, so an entity that has not been drawn
        ' yet is tested against whatever X0/Y0 held before.
        Me.myX0 = Me.myPoints(1).X
        Me.myY0 = Me.myPoints(1).Y

        'Draw caption
        If (Me.Selected AndAlso Me.Caption <> "") Then
            myTxtBox = New sTextBox(Me.Caption)
            myTxtBox.RefPoint = Me.myPoints(1)
            myTxtBox.TextProps = Me.myTextProps
            ' Top alignment places the text's top edge at the point, whatever alignment the
            ' entity's own text properties carry.
            myTxtBox.TextProps.VAlign = VerAlignTypes.Top

            Call myTxtBox.Draw2D(inPaper, inViewer)
        End If

    End Function

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim myDist As Double
        ' The hit area is a square of side Dia centred on the cached point. For example, Dia 4 at
        ' (10,10) accepts X and Y from 8 to 12 inclusive.
        myDist = Me.myPoints(1).Dia / 2
        If (inX >= Me.myX0 - myDist And inX <= Me.myX0 + myDist And inY >= Me.myY0 - myDist And inY <= Me.myY0 + myDist) Then
            Me.Selected = True
            Return True
        End If

    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        ' The left and bottom edges are exclusive and the right and top edges inclusive: a point
        ' with X0 equal to inX1 is missed, and one with X0 equal to inX2 is caught. A miss returns
        ' the Boolean default, False.
        If (Me.myX0 > inX1 And Me.myX0 <= inX2 And Me.myY0 > inY1 And Me.myY0 <= inY2) Then
            Me.Selected = True
            Return Me.Selected
        End If
    End Function

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim myX0 As Double
        Dim myY0 As Double

        If Me.Selected Then
            myX0 = Me.myPoints(1).X
            myY0 = Me.myPoints(1).Y

            ' The current coordinates go to DeltaX/DeltaY to get the drag offset, and the Z offset
            ' is zero.
            Call MyBase.Move(inArgs.DeltaX(myX0), inArgs.DeltaY(myY0), 0)
        End If

    End Sub

#End Region

End Class
