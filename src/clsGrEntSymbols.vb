' Represents a section-cut symbol as a line entity: a sSectionCut2D holds the caption, member tag,
' view depth and text settings, while the inherited myLin is the line actually drawn, hit-tested
' and written out. The SizingDirection setter rebuilds the sizing handles, and OnMouseMove,
' SelectAtPoint and Draw2D pick their behaviour from the same mode, so they rely on the handle
' indices it creates. With AlongX, the single handle moves the whole line sideways. With any mode
' except AlongX and AlongY, the third handle sets the view depth across the line. Text comparisons
' in the file ignore case.
Option Compare Text

Public Class cGRSymSectionLine 
    Inherits cGrEntLine
    Private mySymb As sSectionCut2D
    Private mySizing As SizingDirectionTypes
    ''' <summary>
    ''' Lower bound that OnMouseMove applies to the view depth while the depth handle is dragged.
    ''' </summary>
    Private myMinVdepth As Double
    Private myScale As Double
    ''' <summary>
    ''' Each set clears the handles and rebuilds them: AlongX and AlongY get one rectangle at index
    ''' 0, and every other mode gets two circles plus a differently coloured rectangle at index 2,
    ''' the depth handle.
    ''' </summary>
    Public Property SizingDirection() As SizingDirectionTypes
        Get
            Return mySizing
        End Get
        Set(ByVal Value As SizingDirectionTypes)
            mySizing = Value
            Select Case mySizing
                Case SizingDirectionTypes.AlongX, SizingDirectionTypes.AlongY
                    SizingHandles.Clear()
                    SizingHandles.AddNew(0, 0, 0.1, BasicShapeTypes.Rectangle, mySizing)
                Case Else
                    SizingHandles.Clear()
                    SizingHandles.AddNew(0, 0, 0.1, BasicShapeTypes.Circle, mySizing)
                    SizingHandles.AddNew(0, 0, 0.1, BasicShapeTypes.Circle, mySizing)
                    SizingHandles.AddNew(0, 0, 0.1, BasicShapeTypes.Rectangle, mySizing)
                    SizingHandles(2).DrawProperties = New sDrawProperties(Color.DarkBlue, 1, Color.Aquamarine, True, True)
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Sets mySizing directly rather than through SizingDirection, so no handles exist until the
    ''' property is assigned.
    ''' </summary>
    Private Sub Initialize()
        ClassCode = "SectionLine"
        ClassName = "GrEntSymbXSLine"
        IDName = cApp.GenerateUniqueObjectID(Me) 'use this object to create a unique name
        XMLTag = "SymbXSLine"
        mySizing = SizingDirectionTypes.All
    End Sub
    Public Sub New()
        MyBase.new()
        Initialize()
    End Sub
    Public Sub New(ByVal inSymb As sSectionCut2D)
        ' The base line is built from the cut line, so myLin and mySymb.CLine start out equal.
        MyBase.new(inSymb.CLine)
        mySymb = inSymb
        Me.Caption = inSymb.Caption
        Initialize()
    End Sub
    ''' <summary>
    ''' A section line between two points of the drawn plan or elevation. The view depth comes in
    ''' model units and is held in drawing units (divided by inScale); inMinX and inMinY are the
    ''' drawing's origin in the model, which the points already have taken off.
    ''' </summary>
    Public Sub New(ByVal inCaption As String, ByVal inMembTag As String, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, _
                   ByVal inViewDepth As Double, ByVal inScale As Double, ByVal inMinX As Double, ByVal inMinY As Double)
        ' The chained constructor already runs Initialize. For example, a view depth of 120 at a
        ' scale of 50 is stored as 2.4; with a scale of zero, the depth keeps whatever value the
        ' new sSectionCut2D has.
        Me.New(New sSectionCut2D(inCaption, DetModelTypes.Main, "", New sLine2D(inPt1, inPt2)))
        mySymb.MembTag = inMembTag
        myScale = inScale
        If inScale <> 0 Then mySymb.ViewDepth = inViewDepth / inScale
    End Sub
    Public Property Symbol2D() As sSectionCut2D
        Get
            Return mySymb
        End Get
        Set(ByVal Value As sSectionCut2D)
            mySymb = Value
        End Set
    End Property
    Public Overrides Property TextProperties() As sTextProperties
        Get
            Return mySymb.TextProps
        End Get
        Set(ByVal Value As sTextProperties)
            mySymb.TextProps = Value
            ' Setting the text properties also clears DispTag.
            mySymb.DispTag = ""
        End Set
    End Property
    Public Overrides Function Clone() As cBaseObject
        Dim myObj As cBaseObject = New cGRSymSectionLine(mySymb)
        ' The copy takes its cut line from myLin, because dragging along X changes only myLin.
        ' CloneObject then copies the remaining state.
        CType(myObj, cGRSymSectionLine).SetCutLine(myLin)
		cApp.CloneObject(Me, myObj)
		Return myObj
	End Function
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Select Case mySizing
            Case SizingDirectionTypes.AlongX
                'move or resize the entire line
                Dim aLin As sLine2D = myLin
                Dim blnReDraw As Boolean = False
                If SizingHandles(0).Selected Then
                    ' Both ends take the mouse X, so the line becomes vertical at that X, with the
                    ' handle at its mid height.
                    SizingHandles(0).SetPosition(inArgs.X, myLin.GetMidPoint.Y)
                    aLin.Pt1.X = inArgs.X
                    aLin.Pt2.X = inArgs.X
                    blnReDraw = True
                    myLin = aLin
                End If
            Case Else
                ' AndAlso stops index 2 from being read in AlongY mode, where only one handle
                ' exists.
                If mySizing <> SizingDirectionTypes.AlongY AndAlso SizingHandles(2).Selected Then
                    Dim aPt As New sPoint2D(inArgs.X, inArgs.Y)
                    ' Moves the mouse point into a frame with its origin at Pt1, aligned with the
                    ' line, so Y is the distance across the line. For a line from (0,0) to (10,0)
                    ' and the mouse at (3,4), the depth becomes 4 and the handle sits at (5,4).
                    aPt.Move(-myLin.Pt1.X, -myLin.Pt1.Y)
                    aPt.Rotate(myLin.AngleDeg)
                    aPt.X = myLin.Length / 2
                    If aPt.Y < myMinVdepth Then
                        aPt.Y = myMinVdepth
                    End If
                    mySymb.ViewDepth = aPt.Y
                    aPt.Rotate(-myLin.AngleDeg)
                    aPt.Move(myLin.Pt1.X, myLin.Pt1.Y)
                    SizingHandles(2).SetPosition(aPt.X, aPt.Y)
                Else
                    MyBase.OnMouseMove(inArgs, inDrawMode)
                End If
        End Select
    End Sub
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Select Case mySizing
            Case SizingDirectionTypes.AlongX
                'check the handles
                If SizingHandles(0).Visible Then
                    ' Handles are tested only while visible. If neither the handle nor the line is
                    ' hit, Selected is left unchanged and False is returned.
                    SizingHandles.SelectAtPoint(inX, inY)
                End If
                If SizingHandles(0).Selected Then
                    Selected = True
                    Return True
                ElseIf myLin.SelectAtPoint(inX, inY) Then
                    Selected = True
                    Return True
                End If
            Case Else
                If MyBase.SelectAtPoint(inX, inY) Then
                    Selected = True
                    Return True
                End If
        End Select
    End Function
    ''' <summary>
    ''' A line sized along X has its one handle at its middle, where OnMouseMove puts it; the line
    ''' itself is drawn as the base line, whose end handles it does not have.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        If mySizing <> SizingDirectionTypes.AlongX Then Return MyBase.Draw2D(inPaper, inViewer)
        Dim tSizeable As Boolean = Sizeable
        ' The real Sizeable value is restored before the test below, so the midpoint handle still
        ' shows when the entity is sizeable.
        Sizeable = False
        MyBase.Draw2D(inPaper, inViewer)
        Sizeable = tSizeable
        If Selected And Sizeable Then
            SizingHandles(0).SetPosition(myLin.GetMidPoint.X, myLin.GetMidPoint.Y)
            SizingHandles.SetVisible(True)
            SizingHandles.Draw2D(inPaper, inViewer)
        End If
        Return True
    End Function
    Private myOffsetX As Double = 0  'The offsets for the associated text of a tagged symbol
    Private myOffsetY As Double = 0
    Public Property OffsetX() As Double
        Get
            Return myOffsetX
        End Get
        Set(ByVal Value As Double)
            myOffsetX = Value
        End Set
    End Property
    Public Property OffsetY() As Double
        Get
            Return myOffsetY
        End Get
        Set(ByVal Value As Double)
            myOffsetY = Value
        End Set
    End Property
    Public Sub SetCutLine(ByVal inLin As sLine2D)
        ' Keeps both copies of the line equal, which Clone relies on.
        mySymb.CLine = inLin
        myLin = inLin
    End Sub
    Public Sub SetViewdepth(ByVal inVal As Double)
        ' Stores the value as given: unlike the constructor, it does not divide by the scale or
        ' apply myMinVdepth.
        mySymb.ViewDepth = inVal
    End Sub
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            ' The end points come from myLin, the line as drawn. LevelID and ZOrder are written
            ' only when they differ from their empty or zero defaults.
            .WriteAttributeLine("Pt1", inTabs + 1, New String() {"X", myLin.Pt1.X.ToString, "Y", myLin.Pt1.Y.ToString})
            .WriteAttributeLine("Pt2", inTabs + 1, New String() {"X", myLin.Pt2.X.ToString, "Y", myLin.Pt2.Y.ToString})
            If LevelID <> "" Then .WriteValueLine("LevelID", LevelID, inTabs + 1)
            If ZOrder <> 0 Then .WriteValueLine("ZOrder", CDbl(ZOrder), inTabs + 1)
            DirectCast(Me, cGraphicObject).DrawProperties.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
	End Function
End Class
''' <summary>
''' A graphic entity subclass with no members of its own.
''' </summary>
Public Class cGRSymNorth
	Inherits cGraphicEntity


End Class
