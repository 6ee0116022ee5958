' Wraps a stored 2D view record (sView2D) as a drawable, selectable, movable graphic object,
' together with a separate list of drawn entities that are moved, scaled, drawn and saved
' alongside it. ExplodeIntoEntities and GetViewEntities turn view items into editable entities.
' Each entity is stamped with a two-letter kind code and a four-digit index, and its source item
' is marked not alive. UpdateViewEntities and ResetViewEntities later decode that tag to write
' edits back or to revive the source items. Move and Scale apply one transform to the view record,
' the global transform and every drawn entity, and ComputeBounds then re-derives the outline and
' projected bounds. Persistence to XML, DXF and DWG goes through the view record first and then
' the drawn entities.
Option Compare Text
Option Explicit On

Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Derives from cGraphicObject, whose global transform myTransGlobal is kept in step here with
''' every Move and Scale and is reseeded by ReadFromXML.
''' </summary>
Public Class cGrView2D
  Inherits cGraphicObject

#Region " Class Member Variables and Constructors "

  ''' <summary>
  ''' The view record holds the geometry, captions, tables, scales and bounds; most properties below
  ''' read or write straight through to it.
  ''' </summary>
  Private myView As sView2D
  ''' <summary>
  ''' Exposed by ViewClips; nothing in this class adds to it.
  ''' </summary>
  Private myViewClips As cGrViews2D
  Private myIconID As Integer
  Private myIconSelID As Integer
  ''' <summary>
  ''' ReadFromXML sets this to True after loading.
  ''' </summary>
  Private myIsCurrent As Boolean
  Private myIsClipped As Boolean
  Private myUseZOrder As Boolean
  ''' <summary>
  ''' When True, Draw2D paints the view record before the drawn entities, so the entities appear on
  ''' top; it is persisted as DrawViewFirst in XML.
  ''' </summary>
  Private myDrawViewFirst As Boolean

  ''' <summary>
  ''' Keeps the base view ID that ExplodeIntoEntities replaces with Library.
  ''' </summary>
  Private myTempBaseViewID As String
  ''' <summary>
  ''' Entities drawn, moved, bounded and saved with the view; the collections built by
  ''' ExplodeIntoEntities and GetViewEntities are returned to the caller, not stored here.
  ''' </summary>
  Private myGrEnts As cGraphicEntities

  ''' <summary>
  ''' Class code, name and XML tag get the same string; the XML tag opens and closes the block in
  ''' WriteToXML and ends the read loop in ReadFromXML. The view starts with an empty ID and both
  ''' collections start empty.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    ClassCode = "GrView2D"
    ClassName = "GrView2D"
    XMLTag = "GrView2D"
    myView = New sView2D("")
    myGrEnts = New cGraphicEntities
    myViewClips = New cGrViews2D
  End Sub

#End Region

#Region " Class Properties "

  Public Property View2D() As sView2D
    Get
      View2D = myView
    End Get
    Set(ByVal Value As sView2D)
      ' Assigns through the overridden Caption property, whose setter stores the text into the new
      ' record's caption main text.
      myView = Value
      Caption = myView.Caption.MainText
    End Set
  End Property

  Public Property DrawViewFirst() As Boolean
    Get
      DrawViewFirst = myDrawViewFirst
    End Get
    Set(ByVal Value As Boolean)
      myDrawViewFirst = Value
    End Set
  End Property

  Public Property DrawnEntities() As cGraphicEntities
    Get
      DrawnEntities = myGrEnts
    End Get
    Set(ByVal Value As cGraphicEntities)
      myGrEnts = Value
    End Set
  End Property

  Public Property IconID() As Integer
    Get
      IconID = myIconID
    End Get
    Set(ByVal Value As Integer)
      myIconID = Value
    End Set
  End Property
  Public Overridable Property IsCurrent() As Boolean
    Get
      IsCurrent = myIsCurrent
    End Get
    Set(ByVal Value As Boolean)
      myIsCurrent = Value
    End Set
  End Property
  Public Property SelectedIconID() As Integer
    Get
      SelectedIconID = myIconSelID
    End Get
    Set(ByVal Value As Integer)
      myIconSelID = Value
    End Set
  End Property

  Public Property ViewType() As MemberDetViewTypes
    Get
      Try
        ' The view stores the type as text, so the name is parsed back into the enum; any text
        ' Enum.Parse rejects reads as General instead of raising.
        ViewType = [Enum].Parse(GetType(MemberDetViewTypes), myView.ViewType)
      Catch ex As Exception
        ViewType = MemberDetViewTypes.General
      End Try
    End Get
    Set(ByVal Value As MemberDetViewTypes)
      ' Stored as the enum member name, which is the form the getter parses back.
      myView.ViewType = Value.ToString
    End Set
  End Property

  Public Property MemberType() As MemberTypes
    Get
      Try
        ' Same text round trip as ViewType, with User as the fallback when parsing fails.
        MemberType = [Enum].Parse(GetType(MemberTypes), myView.ObjType)
      Catch ex As Exception
        MemberType = MemberTypes.User
      End Try
    End Get
    Set(ByVal Value As MemberTypes)
      myView.ObjType = Value.ToString
    End Set
  End Property

  Public Property MemberMaterial() As DetMaterialTypes
    Get
      ' Unlike ViewType and MemberType, the material is stored as the enum value itself, so no
      ' parsing or fallback is involved.
      MemberMaterial = myView.ObjMatType
    End Get
    Set(ByVal Value As DetMaterialTypes)
      myView.ObjMatType = Value
    End Set
  End Property

  Public Property BaseViewID() As String
    Get
      BaseViewID = myView.BaseViewID
    End Get
    Set(ByVal Value As String)
      myView.BaseViewID = Value
    End Set
  End Property

  Public ReadOnly Property IsClipped() As Boolean
    Get
      IsClipped = myIsClipped
    End Get
  End Property

  Public ReadOnly Property ViewClips() As cGrViews2D
    Get
      ViewClips = myViewClips
    End Get
  End Property

  Public ReadOnly Property Outline() As sRectangle2D
    Get
      Outline = myView.Outline
    End Get
  End Property

  ''' <summary>
  ''' Bounds captured when editing began (see PrepareForEditing). GetViewEntities uses their negated
  ''' minimum corner as the offset for previous-position copies, and ReadFromXML takes that corner
  ''' as an edited view's global offset.
  ''' </summary>
  Public Property PreviousBounds() As sBounds2D
    Get
      PreviousBounds = myView.BoundsPrev
    End Get
    Set(ByVal Value As sBounds2D)
      myView.BoundsPrev = Value
    End Set
  End Property

  Public Property Edited() As Boolean
    Get
      Edited = myView.Edited
    End Get
    Set(ByVal Value As Boolean)
      myView.Edited = Value
    End Set
  End Property

  Public Property BasicTextH() As Double
    Get
      BasicTextH = myView.BasicTextH
    End Get
    Set(ByVal Value As Double)
      myView.BasicTextH = Value
    End Set
  End Property

  Public Property BasicSymbH() As Double
    Get
      BasicSymbH = myView.BasicSymbH
    End Get
    Set(ByVal Value As Double)
      myView.BasicSymbH = Value
    End Set
  End Property

  Public Property ScaleFactor() As Double
    Get
      ' Reports the X scale only; the setter keeps X and Y equal, but SetViewScales can make them
      ' differ.
      ScaleFactor = myView.ScaleX
    End Get
    Set(ByVal Value As Double)
      ' Acts only on a real change to a nonzero scale. The geometry is rescaled about the
      ' outline's lower-left corner by the ratio old/new: going from 50 to 100 gives 0.5, so a
      ' point 20 units right of the corner ends up 10 units right while the corner stays put.
      If Not cApp.IsEqual(Value, myView.ScaleX) AndAlso Value <> 0 Then
        ComputeBounds()
        ' Geometry is rescaled only when both bounds sizes are below Single.MaxValue; otherwise
        ' the geometry step is skipped but the new scale is still recorded.
        If myView.Bounds.Width < [Single].MaxValue And myView.Bounds.Height < [Single].MaxValue Then
          Dim vScale As Double = myView.ScaleX / Value
          Dim x1 As Double = myView.Outline.X1
          Dim y1 As Double = myView.Outline.Y1
          ' Moving the corner to the origin first makes Scale act about that corner rather than
          ' about the origin. The corner is captured beforehand because Move recomputes the
          ' outline.
          Move(-x1, -y1, 0)
          Scale(vScale, vScale, 0)
          Move(x1, y1, 0)
          ComputeBounds()
        End If
        ' The scale is stored on both axes even when the geometry step was skipped.
        myView.ScaleX = Value
        myView.ScaleY = Value
      End If
    End Set
  End Property
  Public Function GetScaleCaption() As String
    GetScaleCaption = cApp.WorkUnits.FormatDrawingScale(myView.ScaleX)
  End Function
  ''' <summary>
  ''' Sets the stored scales without touching any geometry, unlike the ScaleFactor setter, and lets
  ''' the two axes differ; bounds and outline are then recomputed.
  ''' </summary>
  Public Sub SetViewScales(ByVal inSx As Double, ByVal inSy As Double)
    myView.ScaleX = inSx
    myView.ScaleY = inSy
    ComputeBounds()
  End Sub

  Public Property BasicLineTh() As Double
    Get
      BasicLineTh = myView.BasicLineTh
    End Get
    Set(ByVal Value As Double)
      myView.BasicLineTh = Value
    End Set
  End Property

  ''' <summary>
  ''' Searches the view's tables in order from 1 and returns the first non-empty text for the named
  ''' cell. When no table has text there, the getter reaches its end without Return and yields
  ''' Nothing.
  ''' </summary>
  Default Public Property TableCellText(ByVal inCellIDName As String) As String
    Get
      Dim vText As String
      For ii As Integer = 1 To myView.Tables.Count
        vText = myView.Tables.Tables(ii).CellText(inCellIDName)
        If vText <> "" Then Return vText
      Next ii
    End Get
    Set(ByVal Value As String)
      ' The setter writes the same text into that cell in every table, not only in the first table
      ' that has it.
      For ii As Integer = 1 To myView.Tables.Count
        myView.Tables.Tables(ii).CellText(inCellIDName) = Value
      Next ii
    End Set
  End Property

  ''' <summary>
  ''' Finds a cell by table ID, row and column. Only upper limits are checked: a row above NRows or
  ''' a column above NCols skips that table. If several tables share the ID, the first non-empty
  ''' match wins.
  ''' </summary>
  Default Public Property TableCellText(ByVal inTabID As String, ByVal inRow As Integer, ByVal inCol As Integer) As String
    Get
      Dim vText As String
      For ii As Integer = 1 To myView.Tables.Count
        If myView.Tables.Tables(ii).IDName = inTabID Then
          If inRow <= myView.Tables.Tables(ii).NRows And inCol <= myView.Tables.Tables(ii).NCols Then
            vText = myView.Tables.Tables(ii).CellText(inRow, inCol)
            If vText <> "" Then
              Return vText
            End If
          End If
        End If
      Next ii
    End Get
    Set(ByVal Value As String)
      ' Writes into every table whose ID matches and whose size admits the row and column.
      For ii As Integer = 1 To myView.Tables.Count
        If myView.Tables.Tables(ii).IDName = inTabID Then
          If inRow <= myView.Tables.Tables(ii).NRows And inCol <= myView.Tables.Tables(ii).NCols Then
            myView.Tables.Tables(ii).CellText(inRow, inCol) = Value
          End If
        End If
      Next ii
    End Set
  End Property

  Public Property UnitsType() As String
    Get
      UnitsType = myView.UnitsType
    End Get
    Set(ByVal Value As String)
      myView.UnitsType = Value
    End Set
  End Property

#End Region

#Region " Class Methods "

  ''' <summary>
  ''' Takes effect only once per editing session. The first call snapshots freshly computed bounds
  ''' into BoundsPrev and sets Edited; later calls keep that snapshot, so the pre-edit position
  ''' survives. GetViewEntities and ReadFromXML read BoundsPrev as the view's original corner.
  ''' </summary>
  Public Function PrepareForEditing() As FunctionResponse
    If Not myView.Edited Then
      myView.ComputeBounds()
      myView.BoundsPrev = myView.Bounds
      myView.Edited = True
    End If

  End Function
  ''' <summary>
  ''' Turns the view's areas, points, polylines, lines, tables and live rebar calls into standalone
  ''' entities for the caller, marking each source item not alive. Each tag is a kind code plus the
  ''' 1-based index formatted with "000#", so the third polyline becomes PL0003. UpdateViewEntities
  ''' and ResetViewEntities decode that tag to reach the source item.
  ''' </summary>
  Public Function ExplodeIntoEntities() As cGraphicEntities
    Dim vNum As Integer
    Dim vGrEnts As New cGraphicEntities

    vNum = myView.Areas.Count
    For ii As Integer = 1 To vNum
      Dim vGrPolygon As New cGrEntPolygon(myView.Areas(ii).Duplicate)
      myView.Areas.Polygons(ii).Alive = False
      ' A display tag on the source item selects styles from the view options; without one, the
      ' item's own styles are used (see AssignViewPropsToEntity).
      AssignViewPropsToEntity(vGrPolygon, myView.Areas(ii).DispTag, myView.Areas(ii))
      vGrPolygon.Tag = "PG" & Format(ii, "000#")
      vGrEnts.Add(vGrPolygon, "")
    Next ii

    vNum = myView.Points.Count
    For ii As Integer = 1 To vNum
      Dim vGrPoint As New cGrEntPoint(myView.Points(ii))
      myView.Points.Points(ii).Alive = False
      AssignViewPropsToEntity(vGrPoint, myView.Points(ii).DispTag, myView.Points(ii))
      vGrPoint.Tag = "PT" & Format(ii, "000#")
      vGrEnts.Add(vGrPoint, "")
    Next ii

    vNum = myView.Plines.Count
    For ii As Integer = 1 To vNum
      Dim vGrPline As New cGrEntPolyLine(myView.Plines(ii).Duplicate)
      myView.Plines.PLines(ii).Alive = False
      AssignViewPropsToEntity(vGrPline, myView.Plines(ii).DispTag, myView.Plines(ii))
      vGrPline.Tag = "PL" & Format(ii, "000#")
      vGrEnts.Add(vGrPline, "")
    Next ii

    vNum = myView.Lines.Count
    For ii As Integer = 1 To vNum
      Dim vGrLine As New cGrEntLine(myView.Lines(ii))
      AssignViewPropsToEntity(vGrLine, myView.Lines(ii).DispTag, myView.Lines(ii))
      myView.Lines.Lines(ii).Alive = False
      vGrLine.Tag = "LN" & Format(ii, "000#")
      vGrEnts.Add(vGrLine, "")
    Next ii

    vNum = myView.Tables.Count
    For ii As Integer = 1 To vNum
      ' Tables get no styles assigned, unlike the other kinds in this method.
      Dim vGrTable As New cGrEntTable(myView.Tables.Tables(ii))
      myView.Tables.Tables(ii).Alive = False
      vGrTable.Tag = "TB" & Format(ii, "000#")
      vGrEnts.Add(vGrTable, "")
    Next ii

    ' Rebar calls that are not alive are skipped. A live call expands into one polyline per line
    ' and one point per dot, all tagged with the call's index (RL or RD), so several entities can
    ' share one tag. The whole call is then marked not alive.
    vNum = myView.RebarCalls.Count
    For ii As Integer = 1 To vNum
      Dim vLineDotCall As sLineDotCall = myView.RebarCalls(ii)
      If vLineDotCall.Alive Then
        Dim vNumL As Integer = vLineDotCall.Lines.Count
        For jj As Integer = 1 To vNumL
          Dim vGrPline As New cGrEntPolyLine(vLineDotCall.Lines(jj))
          If vLineDotCall.Lines(jj).DispTag <> "" Then
            ' Display-tagged rebar parts always take draw properties for GDI+, not the current
            ' output device; only draw properties are set for them.
            vGrPline.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(vLineDotCall.Lines(jj).DisplayTag, OutputDevices.GDIPlus)
          Else
            vGrPline.DrawProperties = vLineDotCall.Lines(jj).DrawProps
          End If
          vGrPline.Tag = "RL" & Format(ii, "000#")
          vGrEnts.Add(vGrPline, "")
        Next jj
        Dim vNumD As Integer = vLineDotCall.Dots.Count
        For jj As Integer = 1 To vNumD
          Dim vGrDot As New cGrEntPoint(vLineDotCall.Dots(jj))
          If vLineDotCall.Dots(jj).DispTag <> "" Then
            vGrDot.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(vLineDotCall.Dots(jj).DisplayTag, OutputDevices.GDIPlus)
          Else
            vGrDot.DrawProperties = vLineDotCall.Dots(jj).DrawProps
          End If
          vGrDot.Tag = "RD" & Format(ii, "000#")
          vGrEnts.Add(vGrDot, "")
        Next jj
        myView.RebarCalls.Items(ii).Alive = False
      End If
    Next ii

    ' The base view ID is kept aside before the view is relabelled Library.
    myTempBaseViewID = myView.BaseViewID
    myView.BaseViewID = "Library"

    ExplodeIntoEntities = vGrEnts
  End Function
  ''' <summary>
  ''' Builds editable entities for the view's live dimension lines, annotations and rebar call-outs,
  ''' hiding each source item. vX and vY are the negated minimum corner of the pre-edit bounds.
  ''' Items not yet edited get CopyCurrentToPrevious with that offset, while edited items keep their
  ''' previous copy untouched.
  ''' </summary>
  Public Function GetViewEntities() As cGraphicEntities
    Dim vNum As Integer
    Dim vGrEnts As New cGraphicEntities
    Dim vX As Double = -myView.BoundsPrev.MinX
    Dim vY As Double = -myView.BoundsPrev.MinY

    '''''''''''''''''$ Add all Dimension Lines to list
    vNum = myView.DimLines.Count
    For ii As Integer = 1 To vNum
      If myView.DimLines.DimLines(ii).Alive Then
        Dim vGrDimLine As New cGrEntDimLine(myView.DimLines(ii))
        AssignViewPropsToEntity(vGrDimLine, myView.DimLines(ii).DisplayTag, myView.DimLines(ii))
        ' Dimension line entities carry the view's X scale.
        vGrDimLine.ScaleFactor = myView.ScaleX
        myView.DimLines.DimLines(ii).Alive = False
        If Not myView.DimLines(ii).Edited Then
          myView.DimLines.DimLines(ii).CopyCurrentToPrevious(vX, vY)
        End If
        ' The same tag goes on both the source item and the entity, so either side can be matched
        ' by index.
        myView.DimLines.DimLines(ii).Tag = "DL" & Format(ii, "000#")
        vGrDimLine.Tag = "DL" & Format(ii, "000#")
        vGrEnts.Add(vGrDimLine, "")
      End If
    Next ii

    '''''''''''''''''$ Add all Annotation Call outs to list
    vNum = myView.Annotations.Count
    For ii As Integer = 1 To vNum
      Dim vBaseEnt As iGraphicEntity2D = myView.Annotations.Items(ii)
      Dim vGrEnt As cGraphicEntity = Nothing
      If vBaseEnt.IsAlive Then
        ' Entity type names are compared as strings; under Option Compare Text, case is ignored.
        Select Case vBaseEnt.EntityType
          Case "sCallOut2D"
            Dim vAnCallOut As sCallOut2D = CType(vBaseEnt, sCallOut2D)
            If Not vAnCallOut.Edited Then
              vAnCallOut.CopyCurrentToPrevious(vX, vY)
            End If

            ' Of the listed call-out types, only TextPointer yields an entity. For the others
            ' vGrEnt stays Nothing, so that annotation stays alive and is left out of the result.
            Select Case vAnCallOut.COType
              Case CallOutTypes.TextPointer
                vGrEnt = New cGrEntCOTextPointer(vAnCallOut)
              Case CallOutTypes.ExtentWithDots
              Case CallOutTypes.Extents
              Case CallOutTypes.TwoDotCall
              Case CallOutTypes.MultiPoint
              Case CallOutTypes.LoopCall
            End Select
            ' Annotation call-outs are fixed in place; text boxes keep their default Moveable
            ' setting.
            If vGrEnt IsNot Nothing Then vGrEnt.Moveable = False

          Case "sTextBox"
            Dim vAnTextBox As sTextBox = CType(vBaseEnt, sTextBox)
            If Not vAnTextBox.Edited Then
              vAnTextBox.CopyCurrentToPrevious(vX, vY)
            End If
            vGrEnt = New cGrEntTextInRect(vAnTextBox)

        End Select
        If vGrEnt IsNot Nothing Then
          myView.Annotations.Items(ii).IsAlive = False
          If Not myView.Annotations.Items(ii).Edited Then myView.Annotations.Items(ii).CopyCurrentToPrevious(vX, vY)
          myView.Annotations.Items(ii).Tag = "An" & Format(ii, "000#")
          vGrEnt.Tag = "An" & Format(ii, "000#")
          AssignViewPropsToEntity(vGrEnt, myView.Annotations.Items(ii).DisplayTag, myView.Annotations.Items(ii))
          vGrEnts.Add(vGrEnt, "")
        End If
      End If
    Next ii

    ' Each live rebar call contributes its call-out as one entity, with the entity class chosen by
    ' call-out type; MultiPoint is shown as a text pointer and LoopCall yields none. Only the
    ' call-out is hidden here; the rebar call's own Alive flag is left alone, unlike in
    ' ExplodeIntoEntities.
    vNum = myView.RebarCalls.Count
    For ii As Integer = 1 To vNum
      Dim vLineDotCall As sLineDotCall = myView.RebarCalls(ii)
      If vLineDotCall.Alive Then

        Dim vGrEnt As cGraphicEntity = Nothing
        Dim vCallOut As sCallOut2D = myView.RebarCalls.Items(ii).CallOut

        If Not vCallOut.Edited Then
          vCallOut.CopyCurrentToPrevious(vX, vY)
        End If
        vLineDotCall = myView.RebarCalls(ii)
        Select Case vLineDotCall.CallOut.COType
          Case CallOutTypes.TextPointer
            vGrEnt = New cGrEntCOTextPointer(vCallOut, False, False)
          Case CallOutTypes.ExtentWithDots
            vGrEnt = New cGrEntCOExtentWithDots(vCallOut, False, True, False)
          Case CallOutTypes.Extents
            vGrEnt = New cGrEntCOExtents(vCallOut, False, True, False)
          Case CallOutTypes.TwoDotCall
            vLineDotCall = myView.RebarCalls(ii)
            vGrEnt = New cGrEntCOTwoDotCall(vLineDotCall.CallOut, False, False, False)
          Case CallOutTypes.MultiPoint
            vGrEnt = New cGrEntCOTextPointer(vCallOut, False, False)
          Case CallOutTypes.LoopCall

        End Select

        If vGrEnt IsNot Nothing Then
          vGrEnt.Moveable = False
          myView.RebarCalls.Items(ii).CallOut.Alive = False
          If Not myView.RebarCalls.Items(ii).CallOut.Edited Then myView.RebarCalls.Items(ii).CallOut.CopyCurrentToPrevious(vX, vY)

          myView.RebarCalls.Items(ii).CallOut.Tag = "RC" & Format(ii, "000#")
          ' Styles come from the call-out's display tag, but the untagged fallback copies from the
          ' whole rebar call item rather than from the call-out.
          AssignViewPropsToEntity(vGrEnt, myView.RebarCalls.Items(ii).CallOut.DisplayTag, myView.RebarCalls.Items(ii))
          vGrEnt.Tag = myView.RebarCalls.Items(ii).CallOut.Tag
          vGrEnts.Add(vGrEnt, "")
        End If
      End If
    Next ii

    GetViewEntities = vGrEnts
  End Function
  Public Sub UpdateViewEntities(ByVal inEnts As cGraphicEntities)
    For ii As Integer = 0 To inEnts.Count - 1
      If inEnts.Item(ii).Tag IsNot Nothing Then

        Dim vTag As String = inEnts.Item(ii).Tag
        ' The four-digit text is converted implicitly to Integer; a tag shorter than six
        ' characters throws from Substring.
        Dim vNum As Integer = vTag.Substring(2, 4)

        Select Case vTag.Substring(0, 2)
          Case "DL"
            Dim vGrDimLine As cGrEntDimLine = CType(inEnts.Item(ii), cGrEntDimLine)
            Dim vDimLine As sDimLine2D = vGrDimLine.GetDimLine2D
            myView.DimLines.DimLines(vNum).Pt1 = vDimLine.Pt1
            myView.DimLines.DimLines(vNum).Pt2 = vDimLine.Pt2
            myView.DimLines.DimLines(vNum).Pt3 = vDimLine.Pt3
            myView.DimLines.DimLines(vNum).Caption = vDimLine.Caption
            myView.DimLines.DimLines(vNum).Alive = inEnts.Item(ii).Alive
            myView.DimLines.DimLines(vNum).Edited = True
            ' Style values are copied back only for untagged dimension lines; tagged ones take
            ' their style from the view options, so only the tag itself is stored.
            If vGrDimLine.DisplayTag = "" Then
              myView.DimLines.DimLines(vNum).DrawProps = vDimLine.DrawProps
              myView.DimLines.DimLines(vNum).TextProps = vDimLine.TextProps
              myView.DimLines.DimLines(vNum).Arrow1 = vGrDimLine.GetArrowStart
              myView.DimLines.DimLines(vNum).Arrow2 = vGrDimLine.GetArrowEnd
            End If
            myView.DimLines.DimLines(vNum).DispTag = vDimLine.DispTag

          ' The entity is read as a text-pointer call-out. Its call-out replaces the stored one
          ' whole and is marked edited, so later GetViewEntities calls skip its previous-position
          ' copy.
          Case "RC"
            Dim vGrEntCOTextPointer As cGrEntCOTextPointer = CType(inEnts.Item(ii), cGrEntCOTextPointer)
            Dim vNewCO As sCallOut2D = vGrEntCOTextPointer.Callout2D
            vNewCO.Edited = True
            vNewCO.Alive = inEnts.Item(ii).Alive
            myView.RebarCalls.Items(vNum).CallOut = vNewCO

          Case "An"
            ' The stored annotation's type, not the entity's, decides how the entity is read back.
            Dim vBaseEnt As iGraphicEntity2D = myView.Annotations.Items(vNum)
            Select Case vBaseEnt.EntityType
              Case "sCallOut2D"

                Dim vGrEntCOTextPointer As cGrEntCOTextPointer = CType(inEnts.Item(ii), cGrEntCOTextPointer)
                Dim vNewCO As sCallOut2D = vGrEntCOTextPointer.Callout2D
                vNewCO.Edited = True
                vNewCO.Alive = inEnts.Item(ii).Alive
                myView.Annotations.Items(vNum) = vNewCO

              Case "sTextBox"
                Dim vGrEntTextInRect As cGrEntTextInRect = CType(inEnts.Item(ii), cGrEntTextInRect)
                Dim vTextBox As sTextBox = vGrEntTextInRect.TextBox
                vTextBox.Edited = True
                vTextBox.Alive = inEnts.Item(ii).Alive
                myView.Annotations.Items(vNum) = vTextBox

            End Select

          ' Geometric kinds replace the stored item whole, then take the entity's Alive flag.
          Case "PG"
            Dim vGrEntPolygon As cGrEntPolygon = CType(inEnts.Item(ii), cGrEntPolygon)
            Dim vPoly As sPolygon2D = vGrEntPolygon.Polygon
            myView.Areas.Polygons(vNum) = vPoly
            myView.Areas.Polygons(vNum).IsAlive = inEnts.Item(ii).Alive

          Case "PT"
            Dim vGrEntPoint As cGrEntPoint = CType(inEnts.Item(ii), cGrEntPoint)
            Dim vPoint As sPoint2D = vGrEntPoint.Point2D
            myView.Points.Points(vNum) = vPoint
            myView.Points.Points(vNum).IsAlive = inEnts.Item(ii).Alive

          Case "PL"
            Dim vGrEntPline As cGrEntPolyLine = CType(inEnts.Item(ii), cGrEntPolyLine)
            Dim vPline As sPolyLine2D = vGrEntPline.PLine
            myView.Plines.PLines(vNum) = vPline
            myView.Plines.PLines(vNum).IsAlive = inEnts.Item(ii).Alive

          Case "LN"
            Dim vGrEntLine As cGrEntLine = CType(inEnts.Item(ii), cGrEntLine)
            Dim vLine As sLine2D = vGrEntLine.Line
            myView.Lines.Lines(vNum) = vLine
            myView.Lines.Lines(vNum).IsAlive = inEnts.Item(ii).Alive

          Case "TB"
            Dim vGrEntTable As cGrEntTable = CType(inEnts.Item(ii), cGrEntTable)
            Dim vTable As sTextTable = vGrEntTable.TextTable
            myView.Tables.Tables(vNum) = vTable
            myView.Tables.Tables(vNum).IsAlive = inEnts.Item(ii).Alive
        End Select

      End If
    Next ii
    ComputeBounds()
  End Sub
  ''' <summary>
  ''' Undoes the hiding done when entities were built: each recognised tag makes its source item
  ''' alive again, and no geometry is copied back. For RC, only the call-out is revived.
  ''' </summary>
  Public Sub ResetViewEntities(ByVal inEnts As cGraphicEntities)
    For ii As Integer = 0 To inEnts.Count - 1
      If inEnts.Item(ii).Tag IsNot Nothing Then
        Dim vTag As String = inEnts.Item(ii).Tag
        Dim vNum As Integer = vTag.Substring(2, 4)
        Select Case vTag.Substring(0, 2)
          Case "DL" : myView.DimLines.DimLines(vNum).Alive = True
          Case "RC" : myView.RebarCalls.Items(vNum).CallOut.Alive = True
          Case "An" : myView.Annotations.Items(vNum).IsAlive = True
          Case "PG" : myView.Areas.Polygons(vNum).IsAlive = True
          Case "PT" : myView.Points.Points(vNum).IsAlive = True
          Case "PL" : myView.Plines.PLines(vNum).IsAlive = True
          Case "LN" : myView.Lines.Lines(vNum).IsAlive = True
          Case "TB" : myView.Tables.Tables(vNum).IsAlive = True
        End Select

      End If
    Next ii
  End Sub

#End Region

#Region " Overridden Properties "

  ''' <summary>
  ''' Shifts the view so its bounds start at the origin, then scales it into inRect. With the aspect
  ''' kept, the smaller of the two ratios is used for both axes and the leftover space is split
  ''' evenly. Example: a 200 x 100 view into a 100 x 100 rectangle gives ratios 0.5 and 1, so scale
  ''' 0.5 and a scaled size of 100 x 50; then Dx = 0 and Dy = 25, which centres the view vertically.
  ''' </summary>
  Public Overrides Sub ScaleToFitRectangle(ByVal inRect As sRectangle2D, Optional ByVal KeepAspectRatio As Boolean = True)
    myView.ComputeBounds()
    Move(-myView.Bounds.MinX, -myView.Bounds.MinY, 0)
    myView.ComputeBounds()
    Dim W As Double = myView.Bounds.Width
    Dim H As Double = myView.Bounds.Height
    Dim ViewHORatio, ViewVertRatio As Double
    Dim SX, SY As Double
    Dim Dx, Dy As Double

    If KeepAspectRatio Then
      ViewHORatio = inRect.Width / W
      ViewVertRatio = inRect.Height / H
      If ViewHORatio < ViewVertRatio Then
        SX = ViewHORatio
        SY = ViewHORatio
      Else
        SX = ViewVertRatio
        SY = ViewVertRatio
      End If
      Dx = 0.5 * (inRect.Width - W * SX)
      Dy = 0.5 * (inRect.Height - H * SY)
    Else
      SX = inRect.Width / W
      SY = inRect.Height / H
      ' Without the aspect kept, the offset is the negated minimum of the bounds as they stand
      ' after the first move.
      Dx = -myView.Bounds.MinX
      Dy = -myView.Bounds.MinY
    End If
    ' Both branches finish by adding the rectangle's lower-left corner.
    Dx += inRect.X1
    Dy += inRect.Y1
    ' Scale acts about the origin, where the view's corner now sits, so the corner stays put until
    ' Move places it.
    Scale(SX, SY, 1)
    Move(Dx, Dy, 0.0#)
    myView.ComputeBounds()
  End Sub

  ''' <summary>
  ''' Recomputes the view record's bounds, passes them to each drawn entity's UpdateBounds, then
  ''' derives the outline rectangle and projected bounds from them. Outline-based selection and
  ''' Draw2D's outline therefore follow this result.
  ''' </summary>
  Public Function ComputeBounds() As sGMBounds
    Dim vBounds As sGMBounds
    myView.ComputeBounds()
    For ii As Integer = 0 To myGrEnts.Count() - 1
      myGrEnts.Item(ii).UpdateBounds(myView.Bounds, True)
    Next ii
    myView.Outline = myView.Bounds.ToRectangle
    ' The setter stores into the base class, but the getter always answers with the view's bounds.
    ProjectedBounds = myView.Bounds
    Return vBounds
  End Function

#End Region

#Region " Overridden Methods "

  ''' <summary>
  ''' Gives an entity its draw, text and arrow styles. With a display tag, they come from the view
  ''' options for the current output device and the tag is kept. With none, they are copied from the
  ''' source item and the tag is cleared. Any exception ends the assignment silently and leaves
  ''' whatever was set before it.
  ''' </summary>
  Private Function AssignViewPropsToEntity(ByVal inEnt As cGraphicEntity, ByVal inTag As String, ByVal inSGrEnt As iGraphicEntity2D) As FunctionResponse
    Try
      Dim vOp As OutputDevices = cApp.OutputDevice

      If inTag <> "" Then
        inEnt.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(inTag, cApp.OutputDevice)
        inEnt.TextProperties = cApp.GetTextPropertiesFromViewOpts(inTag, cApp.OutputDevice)
        inEnt.SetArrowStart(cApp.GetArrow1PropsFromViewOpts(inTag))
        inEnt.SetArrowEnd(cApp.GetArrow1PropsFromViewOpts(inTag))
        inEnt.DisplayTag = inTag
      Else
        inEnt.DrawProperties = inSGrEnt.DrawProperties
        inEnt.TextProperties = inSGrEnt.TextProperties
        inEnt.SetArrowStart(inSGrEnt.ArrowStart)
        inEnt.SetArrowEnd(inSGrEnt.ArrowEnd)
        inEnt.DisplayTag = ""
      End If
    Catch ex As Exception

    End Try

  End Function

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Refreshes styles after the view options change. The view record re-derives its own styles
  ''' first. Then each drawn entity that has a display tag takes draw and text properties for the
  ''' current device; untagged entities keep theirs. The Ghost setter calls this when ghosting is
  ''' turned off.
  ''' </summary>
  Public Sub AssignViewPropsFromViewOpts()
    myView.UpdateEntitiesList()
    myView.AssignDrawPropertiesFromViewOpts()
    myView.AssignTextPropertiesFromViewOpts()

    Dim vNum As Integer
    Dim vDisplayTag As String
    Dim vOp As OutputDevices = cApp.OutputDevice
    vNum = myGrEnts.Count - 1
    For ii As Integer = 0 To vNum
      vDisplayTag = myGrEnts(ii).DisplayTag
      If vDisplayTag <> "" Then
        myGrEnts(ii).DrawProperties = cApp.GetDrawPropertiesFromViewOpts(vDisplayTag, vOp)
        myGrEnts(ii).TextProperties = cApp.GetTextPropertiesFromViewOpts(vDisplayTag, vOp)
      End If
    Next ii
  End Sub

#End Region

#Region " Overriden Graphic Object Method Implementations "

  ''' <summary>
  ''' X0 and Y0 report the running translation of the global transform: Move adds to it, and
  ''' ReadFromXML seeds it from the outline or the pre-edit corner.
  ''' </summary>
  Public ReadOnly Property X0() As Double
    Get
      X0 = MyBase.myTransGlobal.Dx
    End Get
  End Property
  Public ReadOnly Property Y0() As Double
    Get
      Y0 = MyBase.myTransGlobal.Dy
    End Get
  End Property
  ''' <summary>
  ''' Moves only the view record. Unlike Move, it leaves the global transform, the drawn entities
  ''' and the bounds as they were.
  ''' </summary>
  Public Sub MoveView(ByVal Dx As Double, ByVal Dy As Double)
    myView.Move(Dx, Dy)
  End Sub
  ''' <summary>
  ''' Moves the view record and every drawn entity by the same amount, keeps a running total in the
  ''' global transform, then recomputes bounds. inDz is not used; entities get 0.
  ''' </summary>
  Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal inDz As Double)
    myView.Move(Dx, Dy)

    MyBase.myTransGlobal.Dx += Dx
    MyBase.myTransGlobal.Dy += Dy

    For ii As Integer = 0 To myGrEnts.Count() - 1
      myGrEnts.Item(ii).Move(Dx, Dy, 0)
    Next ii
    ComputeBounds()
  End Sub

  ''' <summary>
  ''' Scales the view record and the drawn entities about the origin and multiplies them into the
  ''' global scale. A zero factor on either axis makes the whole call do nothing. Bounds are not
  ''' recomputed here; the callers in this class follow with Move or ComputeBounds.
  ''' </summary>
  Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
    If Sx <> 0 And Sy <> 0 Then
      myView.Scale(Sx, Sy)
      MyBase.myTransGlobal.Sx *= Sx
      MyBase.myTransGlobal.Sy *= Sy
      For ii As Integer = 0 To myGrEnts.Count() - 1
        myGrEnts.Item(ii).Scale(Sx, Sy, Sz)
      Next ii
    End If
  End Sub
  Public Overrides Property ProjectedBounds() As sBounds2D
    Get
      ProjectedBounds = myView.Bounds
    End Get
    Set(ByVal Value As sBounds2D)
      MyBase.ProjectedBounds = Value
    End Set
  End Property
  ''' <summary>
  ''' Draws the view items and the drawn entities; DrawViewFirst puts the view items underneath. A
  ''' selected view shows its outline on the screen, never on a printed sheet.
  ''' </summary>
  Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    If myDrawViewFirst Then myView.Draw2D(inPaper, inViewer)
    myGrEnts.Draw2D(inPaper, inViewer)
    If Not myDrawViewFirst Then myView.Draw2D(inPaper, inViewer)
    ' The printer viewer is recognised by its type, so the outline appears only on screen viewers.
    If Selected AndAlso Not TypeOf inViewer Is cGrPrinterDrawing Then
      Dim vOutline As sRectangle2D = myView.Outline
      vOutline.DrawProps = New sDrawProperties(Color.Blue, 1)
      vOutline.Draw2D(inPaper, inViewer)
    End If
    Return True
  End Function
  ''' <summary>
  ''' Drags the whole view by the mouse delta, but only while it is both selected and moveable;
  ''' inDrawMode is not consulted.
  ''' </summary>
  Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    If Me.Selected And Me.Moveable Then
      Dim vDx As Double = inArgs.DeltaX
      Dim vDy As Double = inArgs.DeltaY
      Move(vDx, vDy, 0)
    End If
  End Sub
  ''' <summary>
  ''' Selects when the point lies inside the outline. A miss, or an object that is not selectable,
  ''' returns False and leaves Selected unchanged.
  ''' </summary>
  Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
    If Selectable Then
      If myView.Outline.CheckPointInside(New sPoint2D(inX, inY)) Then
        Selected = True
        SelectAtPoint = True
      End If
    End If
  End Function
  ''' <summary>
  ''' Selection follows the outline's CheckInsideRectangle test; Selectable is not checked here.
  ''' </summary>
  Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    If myView.Outline.CheckInsideRectangle(inX1, inY1, inX2, inY2) Then
      Selected = True
      SelectInRectangle = True
    End If
  End Function
  ''' <summary>
  ''' Starts from a newly constructed view, so the constructor's codes and empty collections are in
  ''' place, then hands both objects to cApp.CloneObject.
  ''' </summary>
  Public Overrides Function Clone() As cBaseObject
    Dim vCopy As cBaseObject = New cGrView2D()
    Dim vOrig As cBaseObject = Me
    cApp.CloneObject(vOrig, vCopy)
    Clone = vCopy
  End Function

  ''' <summary>
  ''' Writes the flag, then the view record, then a GREntities block only when drawn entities exist.
  ''' Entities that are not alive are left out, so the block can still be empty. ReadFromXML accepts
  ''' the same child tags.
  ''' </summary>
  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    inFile.WriteNodeStart(XMLTag, inTabs)
    inFile.WriteValueLine("DrawViewFirst", myDrawViewFirst.ToString, inTabs + 1)
    myView.WriteToXML(inFile, inTabs + 1)
    If myGrEnts.Count > 0 Then
      inFile.WriteNodeStart("GREntities", inTabs + 1)
      For ii As Integer = 0 To myGrEnts.Count() - 1
        If myGrEnts(ii).Alive Then
          myGrEnts(ii).WriteToXML(inFile, inTabs + 2)
        End If
      Next ii
      inFile.WriteNodeEnd("GREntities", inTabs + 1)
    End If
    inFile.WriteNodeEnd(XMLTag, inTabs)
  End Function
  Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim vStr As String

    ' Reads line by line until inEndTag, this class's closing tag, or end of file. Unknown tags
    ' are skipped, and nested blocks are passed to the view and entity readers along with their
    ' closing tag.
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      vStr = inFile.TagText
      Select Case vStr
        Case "DrawViewFirst"
          myDrawViewFirst = inFile.ValBool
        Case "View2D"
          myView.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "GREntities"
          myGrEnts.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag : Exit Do
        Case "/" & XMLTag : Exit Do
      End Select
    Loop
    ' After loading, the global offset is taken from the outline corner, so later moves add to the
    ' stored position; an edited view's outline also holds its added notes, so its offset is the
    ' corner of its bounds before editing. The view is marked current.
    IDName = myView.IDName
    Caption = myView.Caption.MainText
    myIsCurrent = True
    myTransGlobal.Dx = myView.Outline.X1
    myTransGlobal.Dy = myView.Outline.Y1
    If myView.Edited Then myTransGlobal.Dx = myView.BoundsPrev.MinX : myTransGlobal.Dy = myView.BoundsPrev.MinY
  End Function
  ''' <summary>
  ''' Writes the view record, then every drawn entity, to the same writer; unlike WriteToXML,
  ''' entities that are not alive are included.
  ''' </summary>
  Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
    myView.WriteToGraphicFile(inGRFile)
    For ii As Integer = 0 To myGrEnts.Count() - 1
      myGrEnts.Item(ii).WriteToGraphicFile(inGRFile)
    Next ii
  End Function

  ''' <summary>
  ''' Turning ghosting on restyles the view record only; turning it off restores view-option styles
  ''' for both the view and the tagged drawn entities. The base flag is set last.
  ''' </summary>
  Public Overrides Property Ghost() As Boolean
    Get
      Ghost = MyBase.Ghost
    End Get

    Set(ByVal Value As Boolean)
      If Value Then
        AssignGhostProperties()
      Else
        AssignViewPropsFromViewOpts()
      End If

      MyBase.Ghost = Value
    End Set
  End Property
  Private Function AssignGhostProperties() As FunctionResponse
    myView.AssignGhostProperties()
  End Function

#End Region

#Region " DXF, DWG, and XML File Methods "

  ''' <summary>
  ''' The writer gets the view options' selected layers and colours and the scale factor. It must be
  ''' initialised before the geometry is written and finalised afterwards. OK is returned whenever
  ''' nothing throws.
  ''' </summary>
  Public Function SavetoDXF(ByVal inFile As String, ByVal inScaleFactor As Double) As FunctionResponse
    Dim vLayers As String() = cApp.ViewOptions.Layers.SelectedValues
    Dim vLayerColors As String() = cApp.ViewOptions.LayerColors
    Dim vDXFwriter As cDXFWriter = New cDXFWriter(inFile, vLayers, vLayerColors)
    vDXFwriter.ScaleFactor = inScaleFactor
    vDXFwriter.Initialize()
    Me.WriteToGraphicFile(vDXFwriter)
    vDXFwriter.FinalizeWrite()
    Return FunctionResponse.OK
  End Function

  ''' <summary>
  ''' Same sequence as SavetoDXF, using the DWG writer.
  ''' </summary>
  Public Function SavetoDWG(ByVal inFile As String, ByVal inScaleFactor As Double) As FunctionResponse
    Dim vLayers As String() = cApp.ViewOptions.Layers.SelectedValues
    Dim vLayerColors As String() = cApp.ViewOptions.LayerColors
    Dim vDWGwriter As cDWGWriter = New cDWGWriter(inFile, vLayers, vLayerColors)
    vDWGwriter.ScaleFactor = inScaleFactor
    vDWGwriter.Initialize()
    Me.WriteToGraphicFile(vDWGwriter)
    vDWGwriter.FinalizeWrite()
    Return FunctionResponse.OK
  End Function

  ''' <summary>
  ''' Writes from tab level 0. The file is closed on both paths, and NotOK means the file did not
  ''' open.
  ''' </summary>
  Public Function SavetoXML(ByVal inFile As String) As FunctionResponse
    Dim vXML As cXMLFile
    vXML = New cXMLFile(inFile, OpenMode.Output)
    If vXML.IsFileOpen Then
      WriteToXML(vXML, 0)
      vXML.CloseFile()
      Return FunctionResponse.OK
    Else
      vXML.CloseFile()
      Return FunctionResponse.NotOK
    End If

  End Function

#End Region

#Region " Class-Specific Methods "

  Public Overrides Property Caption() As String
    Get
      Caption = myView.Caption.MainText
    End Get
    Set(ByVal Value As String)
      myView.Caption.MainText = Value
    End Set
  End Property
  ''' <summary>
  ''' Reads and writes the caption's sub text, kept beside the main text used by Caption.
  ''' </summary>
  Public Property SubCaption() As String
    Get
      SubCaption = myView.Caption.SubText
    End Get
    Set(ByVal Value As String)
      myView.Caption.SubText = Value
    End Set
  End Property
  Public Function UpdateCaption(ByVal inCap As String) As FunctionResponse
    Dim vOldCaption As String = myView.Caption.MainText
    myView.Caption.MainText = myView.Caption.MainText.Replace(vOldCaption, inCap)
  End Function
  ''' <summary>
  ''' Fits the view into inRect by picking a standard drawing scale rather than an exact factor. The
  ''' outline-to-rectangle ratio along the limiting side is multiplied into the current scale and
  ''' rounded up to the closest higher standard. The geometry then shrinks by old/new. Example:
  ''' scale 20 and an outline width of 300 into a width of 100 gives 3 and so 60; if the closest
  ''' higher standard is 75, the geometry is divided by 3.75 and the scale becomes 75.
  ''' </summary>
  Public Overrides Sub FitInRectangle(ByVal inRect As sRectangle2D, Optional ByVal LockAspect As Boolean = True)
    Dim vWHRatio As Double
    Dim vViewRatio As Double
    Dim vOutline As sRectangle2D
    vOutline = myView.Outline
    vWHRatio = inRect.Width / inRect.Height
    vViewRatio = vOutline.Width / vOutline.Height

    Dim vSX, vSY As Double
    Dim vScale As Double
    If vViewRatio > vWHRatio Then
      Dim vHeight As Double = inRect.Width / vWHRatio
      vSX = inRect.Width / vHeight
      vSX = vOutline.Width / inRect.Width
      vSY = vSX
    Else
      vSX = vOutline.Height / inRect.Height
      vSY = vSX
    End If

    vScale = myView.ScaleX * vSX
    vScale = cAppDet.DrgScales.FindClosestHigherScaleFact(vScale)
    vSX = vScale / myView.ScaleX
    vSY = vSX
    ' Only the view record is scaled; the drawn entities and the global transform stay as they
    ' were, unlike in Scale.
    myView.Scale(1.0# / vSX, 1.0# / vSY)
    myView.ScaleX = myView.ScaleX * vSX
    myView.ScaleY = myView.ScaleX
    ' When the new scale exceeds the drawing setup's scale, base line thickness, symbol height and
    ' text height are divided by their ratio; for example, 75 against a setup of 50 divides each
    ' by 1.5.
    If myView.ScaleX > cAppDet.PrefMain.Drg.Setup.ScaleFactor Then
      vScale = myView.ScaleX / cAppDet.PrefMain.Drg.Setup.ScaleFactor
      myView.BasicLineTh = myView.BasicLineTh / vScale
      myView.BasicSymbH = myView.BasicSymbH / vScale
      myView.BasicTextH = myView.BasicTextH / vScale
    End If

    ' This calls the view record's ComputeBounds, not this class's, so the drawn entities are not
    ' taken into account.
    myView.ComputeBounds()
  End Sub
  ''' <summary>
  ''' Snap lines and snap points come from the view record alone; the drawn entities contribute
  ''' none.
  ''' </summary>
  Public Overrides Function GetSnapLines() As sLines2D
    GetSnapLines = myView.GetSnapLines
  End Function
  Public Overrides Function GetSnapPoints() As sPoints2D
    GetSnapPoints = myView.GetSnapPoints
  End Function

#End Region

End Class
