' Holds two 2D collections and a grid-line entity: a list of text tables, a single grid line with
' an optional captioned bubble, and a list of grid lines. Both collections keep their items in
' arrays used from index 1, with slot 0 left unused, so Count is the array's upper bound and loops
' run from 1 to Count. The collections forward drawing, moving, scaling, bounds and file output to
' their items, mostly skipping items whose Alive flag is False. The XML writers record a Count
' that still includes dead items while writing only the living ones. A grid line's drawn and
' exported geometry comes from CLine, not from Cord, StartPt or EndPt.
Option Compare Text
Option Strict On
Imports System.Math

''' <summary>
''' Keeps text tables in Tables from index 1 upward and implements the collection interface by
''' looping over them.
''' </summary>
Public Structure sTextTables
  Implements iGraphicEntities2D
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  declarations               '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Tables() As sTextTable
  
  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Count()                     '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function Count() As Integer Implements iGraphicEntities2D.Count
    ' Count has a side effect: when Tables is Nothing it creates a one-slot array, so after any
    ' call Tables exists and holds slot 0. The upper bound equals the number of used slots because
    ' slot 0 is never filled.
    If Me.Tables IsNot Nothing Then
      Count = Me.Tables.GetUpperBound(0)
    Else
      ReDim Me.Tables(0)
      Count = 0
    End If
  End Function

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Add                    '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub Add(ByVal inTab As sTextTable)
    ' Grows the array by exactly one slot per call; on an empty collection Count() first creates
    ' slot 0, so the first table lands at index 1.
    Dim NewN As Integer = Count() + 1
    ReDim Preserve Me.Tables(NewN)
    Me.Tables(NewN) = inTab
  End Sub
  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Draw2D                     '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
    Dim i As Integer
    For i = 1 To Me.Count
      If Me.Tables(i).Alive Then
        Call Me.Tables(i).Draw2D(inPaper, inViewer)
      End If
    Next i
  End Function


	''' <summary>
	''' Index is used as given with no range check, so valid indexes are 1 to Count, and an index
	''' outside the array throws.
	''' </summary>
	Public Function Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
		Return Me.Tables(Index)
	End Function
  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    FindTable                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function FindTable(ByVal inTabID As String) As sTextTable
    Dim i As Integer
    ' Linear search that returns the first table whose IDName matches, dead tables included; under
    ' Option Compare Text the match ignores case, so "T1" finds "t1". When nothing matches, the
    ' result is the default value of sTextTable.
    For i = 1 To Me.Count
      If inTabID = Me.Tables(i).IDName Then
        FindTable = Me.Tables(i)
        Exit Function
      End If
    Next i
  End Function

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  ''''' Move
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
    Dim i As Integer
    ' Unlike Draw2D, Scale and UpdateBounds, Move shifts every table, including those whose Alive
    ' flag is False.
    For i = 1 To Me.Count()
      Call Me.Tables(i).Move(inDx, inDy)
    Next i
  End Sub
  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    ReadFromXML                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
    ' Reads the body of a TextTables node as WriteToXML writes it: Count presizes the array, each
    ' TextTable node fills the next slot, and the closing tag trims unused slots. The loop also
    ' stops at end of file.
    Dim i, n As Integer
    Dim tg, filt, disptg As String

    While Not inFile.EOF
      Call inFile.ReadNextLine()
      tg = inFile.TagText
      Select Case tg
        Case "Caption" : Continue While
        ' A Count line discards any tables already held, since ReDim without Preserve makes a new
        ' array of n + 1 empty slots.
        Case "Count" : n = inFile.ValInteger : ReDim Me.Tables(n)
        Case "TextTable" : i += 1
          ' When more TextTable nodes arrive than Count announced, the array grows ten slots at a
          ' time; e.g. with Count 3 the fourth table raises n to 13. With no Count line, n is 0
          ' and the first table raises it to 10.
          If i > n Then
            n += 10
            ReDim Preserve Me.Tables(n)
          End If
          ' A new sTextTable per node means a table never inherits values left in the slot.
          Me.Tables(i) = New sTextTable
          Call Me.Tables(i).ReadFromXML(inFile, "/TextTable")
        Case inEndTag, "/TextTables"
          ' If exactly n tables were read, nothing is trimmed; otherwise the array shrinks to i.
          ' e.g. Count 3 followed by five tables: n became 13 and the array is cut back to 5. This
          ' also absorbs WriteToXML's Count, which includes dead tables it doesn't write.
          If i >= n Then Exit While
          ReDim Preserve Me.Tables(i)
          Exit While
      End Select
    End While

  End Function
  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Rotate
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
  End Sub


  Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntities2D.Rotate
  End Sub

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Scale
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
    Dim i As Integer
    For i = 1 To Count()
      If Me.Tables(i).Alive Then
        Call Me.Tables(i).Scale(inDx, inDy)
      End If
    Next i
  End Sub

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  ScaleToFitInRectangle
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle
    Dim i As Integer
    For i = 1 To Count()
      If Me.Tables(i).Alive Then Call Me.Tables(i).ScaleToFitInRectangle(inRect, inKeepAspect)
    Next i
  End Sub

    
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  SetItemDrawProperties
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
  End Sub

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  UpdateBounds                 '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
    Dim i, n As Integer
    n = Me.Count
    For i = 1 To n
      ' inBound is passed ByRef to each living table in turn so every one can widen the same
      ' bounds; dead tables don't contribute.
      If Me.Tables(i).Alive Then
        Call Me.Tables(i).UpdateBounds(inBound)
      End If
    Next i
  End Sub

  
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    SaveInCSVFile                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
    
  Public Function SaveInCSVFile(ByVal inFile As String, ByVal inUseTabForComma As Boolean) As Boolean
    'Saves all tables to a CSV file. Only writes the first header row
    Dim n As Integer
    n = Me.Count

    ' An empty collection returns before the file is opened, so no file is created or overwritten.
    If n <= 0 Then Exit Function

    Dim fr As Integer
    fr = FreeFile()
    ' FreeFile supplies an unused file number for the VB file functions, and OpenMode.Output
    ' truncates any existing file.
    FileOpen(fr, inFile, OpenMode.Output)

    Dim r, c, cHead, rHead As Integer
    Dim NC, NR As Integer
    ' Table 1 fixes the column count and is written whole, header rows included.
    NC = Me.Tables(1).NCols
    NR = Me.Tables(1).NRows
    
    Dim L, LL As String, drawLine As Boolean

    For r = 1 To NR
      LL = ""
      For c = 1 To NC
        ' Cell text is written as it is, with no quoting or escaping, separated by a tab or a
        ' comma.
        LL += Me.Tables(1).Text(r, c).Text
        If c < NC Then
          If inUseTabForComma Then
            LL += ControlChars.Tab
          Else
            LL += ","
          End If
        End If
      Next c
      PrintLine(fr, LL)
    Next r


    'we will try to write out all rows that qualify
    For r = 2 To n
      cHead = Me.Tables(r).NCols
      rHead = Me.Tables(r).NRows
      ' A later table is appended only if it has the same column count and its row 1 matches table
      ' 1's row 1 cell by cell; under Option Compare Text this comparison ignores case.
      If cHead = NC Then
        drawLine = True
        'check that the headers are the same
        For c = 1 To NC
          If Me.Tables(1).Text(1, c).Text <> Me.Tables(r).Text(1, c).Text Then
            drawLine = False
            Exit For
          End If
        Next c
        If drawLine Then
          ' cHead is reused here as the row index; rows up to HeaderLines are skipped. e.g.
          ' HeaderLines 1 and 4 rows writes rows 2 to 4 directly below the rows already written.
          For cHead = Me.Tables(r).HeaderLines + 1 To rHead
            LL = ""
            For c = 1 To NC
              LL += Me.Tables(r).Text(cHead, c).Text
              If c < NC Then
                If inUseTabForComma Then
                  LL += ControlChars.Tab
                Else
                  LL += ","
                End If
              End If
            Next c
            PrintLine(fr, LL)
          Next cHead
        End If
      End If
    Next r

    FileClose(fr)
  End Function

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    WriteToXML                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
    Dim i, n As Integer
    n = Me.Count
    If n > 0 Then
      Call inFile.WriteNodeStart("TextTables", inTabs)
      ' Count is the upper bound and includes dead tables, while the loop writes only living ones;
      ' nothing at all is written for an empty collection.
      Call inFile.WriteValueLine("Count", CDbl(n), inTabs + 1)
      For i = 1 To n
        If Me.Tables(i).Alive Then Call Me.Tables(i).WriteToXML(inFile, inTabs + 1)
      Next i
      Call inFile.WriteNodeEnd("TextTables", inTabs)
    End If

  End Function

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    ReadFromGraphicFile                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile

  End Function

  

  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''    WriteToGraphicFile                  '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
    Dim i, n As Integer
    n = Me.Count
    If n > 0 Then
      For i = 1 To n
        If Me.Tables(i).Alive Then
          Me.Tables(i).WriteToGraphicFile(inGRF)
        End If
      Next i
    End If

  End Function

  Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties

  End Sub

  ''' <summary>
  ''' Reports OK without examining or changing the tables.
  ''' </summary>
  Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
    Return FunctionResponse.OK
  End Function

  Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag

  End Sub

  Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

  End Sub

    Public Sub Clip1(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub Clip2(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

  Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis

  End Sub

  Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine

  End Sub

  Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
    ' CType throws InvalidCastException when inVal holds anything other than an sTextTable; Index
    ' isn't range-checked.
    Me.Tables(Index) = CType(inVal, sTextTable)
  End Sub

  Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious

  End Sub

  Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

  End Sub
End Structure

''' <summary>
''' One grid line placed at Cord along an axis, drawn through CLine with an optional circular bubble
''' holding Caption at the start or end of that line. Draw and text properties are private and
''' reached through DrawProperties and TextProperties.
''' </summary>
Public Structure sGridLine2D
  Implements iGraphicEntity2D
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  declarations               '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public IDName As String
  Public Caption As String
  Public Direction As GridLineDirections
  Public GridType As GridLineTypes
  Public BubbleLoc As GridBubleLocations
  Public BubbleType As BasicShapeTypes
  Public BubbleSize As Double
  ''' <summary>
  ''' Position of the line: an X line sits at x = Cord and a Y line at y = Cord, as GetRayLine and
  ''' Move use it.
  ''' </summary>
  Public Cord As Double

  Public StartPt As sPoint2D
  Public EndPt As sPoint2D
  Public Snap, Glue As Boolean

  Public Selctable, Selected As Boolean
  Public Deletable As Boolean
  Public Alive As Boolean
  Public CLine, CLLocal, CLGlobal As sLine2D               'used for glue
  Public Tag As String

  ''' <summary>
  ''' Copied onto CLine before each draw or export; WriteToGraphicFile also overwrites its Layer.
  ''' </summary>
  Private myDrawProps As sDrawProperties
  Private myTextProps As sTextProperties

  ''' <summary>
  ''' Defaults for a new grid line: circular bubble at the start, size 24, primary type, snapping
  ''' on, glue off, selectable, deletable and alive. IDName, the points and the three lines keep
  ''' their default values.
  ''' </summary>
  Sub New(ByVal inCap As String, ByVal inDir As GridLineDirections, ByVal inCord As Double)
    Me.Caption = inCap
    Me.Direction = inDir
    Me.Cord = inCord
    Me.BubbleLoc = GridBubleLocations.AtStart
    Me.BubbleType = BasicShapeTypes.Circle
    Me.GridType = GridLineTypes.Primary
    Me.Snap = True
    Me.Glue = False
    Me.Selctable = True
    Me.Deletable = True
    Me.Alive = True
    Me.BubbleSize = 24
  End Sub

  ''' <summary>
  ''' Same defaults as the three-argument constructor, except that GridType comes from inType.
  ''' </summary>
  Sub New(ByVal inCap As String, ByVal inDir As GridLineDirections, ByVal inCord As Double, ByVal inType As GridLineTypes)
    Me.Caption = inCap
    Me.Direction = inDir
    Me.Cord = inCord
    Me.BubbleLoc = GridBubleLocations.AtStart
    Me.BubbleType = BasicShapeTypes.Circle
    Me.GridType = inType
    Me.Snap = True
    Me.Glue = False
    Me.Selctable = True
    Me.Deletable = True
    Me.Alive = True
    Me.BubbleSize = 24
  End Sub

  ''' <summary>
  ''' Returns a long axis-aligned segment starting on the other axis: for X with Cord 5 it runs from
  ''' (5,0) to (5,100000). Any other Direction value leaves the result at the default sLine2D.
  ''' </summary>
  Public Function GetRayLine() As sLine2D
    Select Case Me.Direction
      Case GridLineDirections.X
        GetRayLine = New sLine2D(Cord, 0.0, Cord, 100000)
      Case GridLineDirections.Y
        GetRayLine = New sLine2D(0.0, Cord, 100000, Cord)
    End Select
  End Function

  ''' <summary>
  ''' Starts from a memberwise copy of the structure, then replaces the point and line fields with
  ''' the results of their own Duplicate methods.
  ''' </summary>
  Public Function Duplicate() As sGridLine2D
    Duplicate = Me
    Duplicate.StartPt = Me.StartPt.Duplicate
    Duplicate.EndPt = Me.EndPt.Duplicate
    Duplicate.CLine = Me.CLine.Duplicate
    Duplicate.CLGlobal = Me.CLGlobal.Duplicate
    Duplicate.CLLocal = Me.CLLocal.Duplicate
  End Function

  Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
    Get

    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
    Dim p As Pen
    p = Me.myDrawProps.GetPen
    ' The draw properties are copied onto CLine on every call, so the line uses this grid line's
    ' current settings.
    Me.CLine.DrawProperties = Me.myDrawProps
    Call Me.CLine.Draw2D(inPaper, inViewer)
    ' Only CLine is drawn, not StartPt or EndPt. The bubble is drawn only when there is a caption
    ' and a bubble location.
    If Me.Caption <> "" And Me.BubbleLoc <> GridBubleLocations.None Then Call Me.DrawGridMarker(inPaper, inViewer)
  End Function
    
    ''' <summary>
    ''' Draws the bubble circle and caption in device space through a transform that places them
    ''' just past the chosen end of CLine. Draw2D is the only caller and calls it only when
    ''' BubbleLoc isn't None, so pt is always set.
    ''' </summary>
    Private Sub DrawGridMarker(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI)
        Dim DX As Single
        Dim Ang As Double
        Dim m As System.Drawing.Drawing2D.Matrix
        Dim pt As System.Drawing.PointF
        Dim tmpStr As String = Me.Caption
        If Me.myTextProps.AllCaps Then tmpStr = tmpStr.ToUpper()
        Dim bOff As Double

        Dim tp As Pen = myTextProps.GetPen
        Dim tb As New SolidBrush(myTextProps.Color)
        Dim tf As Font = Me.myTextProps.GetFont
        ' Measured in device pixels with the text font; AllCaps affects both what is measured and
        ' what is drawn.
        Dim sz As SizeF = inPaper.MeasureString(tmpStr, tf)

        'Diameter of the bubble
        Ang = Me.CLine.AngleDeg
        Dim scl As Double
        ' scl is at least 12. The text-based diameter DX, times scl, is converted to projected
        ' units; if that exceeds BubbleSize, DX is recomputed from BubbleSize / scl instead. e.g.
        ' with BubbleSize 24 and scl 12 the diameter becomes the device width of 2 projected
        ' units.
        scl = Max(cApp.CurrDrawScale, 12.0)
        ' e.g. a caption measuring 20 by 10 pixels gives DX = 22.
        DX = CSng(1.1 * Max(sz.Width, sz.Height))
        Dim bc As Double = inViewer.DeviceToProjectedW(CSng(DX * scl))
        If bc > Me.BubbleSize Then
            DX = inViewer.ProjectedToDeviceW(CSng(Me.BubbleSize / scl))
        End If
        m = New System.Drawing.Drawing2D.Matrix

        Dim x, y, d1 As Single
        Dim sgn As Double
        ' x and y centre the circle's bounding box on the local origin; d1 shifts that origin half
        ' a diameter along the rotated x axis, negative at the start and positive at the end, so
        ' the circle sits against the line end.
        Select Case Me.BubbleLoc
            Case GridBubleLocations.AtStart
                pt = inViewer.ProjectedToDevice(Me.CLine.Pt1)
                x = -DX / 2 : y = -DX / 2 : d1 = -DX / 2
                ' sgn sets which way the caption is turned: at the start, angles from 31 to 150
                ' give -1 and the others 1.
                Select Case Ang
                    Case 0 To 30 : sgn = 1
                    Case 31 To 150 : sgn = -1
                    Case Else : sgn = 1
                End Select

            Case GridBubleLocations.AtEnd
                pt = inViewer.ProjectedToDevice(Me.CLine.Pt2)
                x = -DX / 2 : y = -DX / 2 : d1 = DX / 2
                ' At the end, angles from 0 to 150 give -1 and the rest 1.
                Select Case Ang
                    Case 0 To 150 : sgn = -1
                    Case 151 To 190 : sgn = 1
                    Case Else : sgn = 1
                End Select
            Case GridBubleLocations.None
        End Select

        ''''''''''''

        m.Translate(pt.X, pt.Y)
        ' The angle is negated because device y grows downward, so a positive GDI+ rotation turns
        ' clockwise on screen.
        m.Rotate(CSng(-Ang))
        m.Translate(d1, 0)
        inPaper.Transform = m
        inPaper.DrawEllipse(tp, x, y, DX, DX)
        inPaper.ResetTransform()

        '''''''''
        m.Rotate(CSng(-90 * sgn))
        inPaper.Transform = m
        x = -sz.Width / 2 : y = -sz.Height / 2
        inPaper.DrawString(tmpStr, tf, tb, x, y)
        inPaper.ResetTransform()

        ' Pen, brush and font are created on each call, so they are disposed here.
        tp.Dispose() : tf.Dispose() : tb.Dispose()

    End Sub

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            Return Me.myDrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            Me.myDrawProps = Value
        End Set
  End Property

  Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

  End Function

  ''' <summary>
  ''' Only the coordinate matching Direction changes; e.g. moving by (2,3) takes an X line from Cord
  ''' 5 to 7 and a Y line from 5 to 8. StartPt, EndPt and CLine aren't moved.
  ''' </summary>
  Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
    If Me.Direction = GridLineDirections.X Then
      Me.Cord += inDx
    Else
      Me.Cord += inDy
    End If
  End Sub

  Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

  End Function


  Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

  End Sub

  Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

  End Sub

  Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
    Dim k As Integer = 0
  End Sub

  Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

  End Sub
  Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
  End Function

  Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
  End Function

  Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
    Get
      Return Me.myTextProps
    End Get
    Set(ByVal Value As sTextProperties)
      Me.myTextProps = Value
    End Set
  End Property

  Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds

  End Sub


  Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
    ' Setting Layer on the stored draw properties changes this grid line's value itself, so the
    ' layer stays "GridLines" after the call.
    Me.myDrawProps.Layer = "GridLines"
        Me.CLine.DrawProps = Me.myDrawProps

        Call Me.CLine.WriteToGraphicFile(inGRF)
        If Me.Caption <> "" And Me.BubbleLoc <> GridBubleLocations.None Then Call Me.WriteGridMarkerToGraphicFile(inGRF)
    End Function

    ''' <summary>
    ''' Exports the bubble in drawing units as a text box and a circle. The diameter is 1.5 times
    ''' the larger of text height and width, e.g. height 2.5 and width 5 give r = 3.75. The centre
    ''' pt is the chosen end of CGL after ExpandShrink has been applied with r.
    ''' </summary>
    Private Sub WriteGridMarkerToGraphicFile(ByVal inGRF As cGraphicFileWriter)
        Dim r As Double
        Dim pt As sPoint2D
        Dim tmpStr As String = Me.Caption
        If Me.myTextProps.AllCaps Then tmpStr = tmpStr.ToUpper()
        Dim cDP As sDrawProperties
        Dim CGL As sLine2D
        Dim CTB As sTextBox

        Dim textHt As Double = Me.myTextProps.GetTextHeight()
        Dim textWd As Double = Me.myTextProps.GetTextWidth(tmpStr)
        Dim dimR As Double = 1.5 * Max(textHt, textWd)
        r = dimR / 2
        CGL = Me.CLine
        Select Case Me.BubbleLoc
            Case GridBubleLocations.AtStart
                CGL.ExpandShrink(r, 0, False)
                pt = CGL.Pt1
            Case GridBubleLocations.AtEnd
                CGL.ExpandShrink(0, r, False)
                pt = CGL.Pt2
            Case GridBubleLocations.None
        End Select

        Dim Ang As Double = 0
        ' The upper-cased tmpStr is used only for measuring; the text box receives Caption and is
        ' written with angle 0.
        CTB = New sTextBox(Me.Caption, pt, Ang)
        CTB.TextProps = Me.myTextProps
        Call inGRF.WriteTextBox2D(CTB)

        cDP = Me.myDrawProps
        ' The circle is drawn solid whatever line style the grid line has.
        cDP.LineStyle = Drawing.Drawing2D.DashStyle.Solid
        Call inGRF.WriteCircle2D(pt, r, cDP)

    End Sub

  ''' <summary>
  ''' IDName is written only when non-empty and each Boolean flag only when True, so a False flag is
  ''' absent from the file and ReadFromXML leaves that field unchanged. Enums are written by name
  ''' for ReadFromXML to parse back; Alive isn't written.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
    With inFile
      Call .WriteNodeStart("GridLine2D", inTabs)
      If Me.IDName <> "" Then Call .WriteValueLine("IDName", Me.IDName, inTabs + 1)
      Call .WriteValueLine("Caption", Me.Caption, inTabs + 1)
      Call .WriteValueLine("Direction", Me.Direction.ToString, inTabs + 1)
      Call .WriteValueLine("Cord", cApp.DblToStr(Me.Cord), inTabs + 1)
      Call .WriteValueLine("BubbleSize", cApp.DblToStr(Me.BubbleSize), inTabs + 1)
      Call .WriteValueLine("BubbleLoc", Me.BubbleLoc.ToString, inTabs + 1)
      Call .WriteValueLine("GridType", Me.GridType.ToString, inTabs + 1)
      Call .WriteAttributeLine("StartPt", inTabs + 1, "X", cApp.DblToStr(Me.StartPt.X), "Y", cApp.DblToStr(Me.StartPt.Y))
      Call .WriteAttributeLine("EndPt", inTabs + 1, "X", cApp.DblToStr(Me.EndPt.X), "Y", cApp.DblToStr(Me.EndPt.Y))
      ' XMLTag is set on each line before writing so the three lines can be told apart by tag when
      ' read back.
      Me.CLine.XMLTag = "CLine" : Call Me.CLine.WriteToXML(inFile, inTabs)
      Me.CLLocal.XMLTag = "CLLocal" : Call Me.CLLocal.WriteToXML(inFile, inTabs)
      Me.CLGlobal.XMLTag = "CLGlobal" : Call Me.CLGlobal.WriteToXML(inFile, inTabs)
      If Me.Snap Then Call .WriteValueLine("Snap", Me.Snap.ToString, inTabs + 1)
      If Me.Glue Then Call .WriteValueLine("Glue", Me.Glue.ToString, inTabs + 1)
      If Me.Selctable Then Call .WriteValueLine("Selctable", Me.Selctable.ToString, inTabs + 1)
      If Me.Deletable Then Call .WriteValueLine("Deletable", Me.Deletable.ToString, inTabs + 1)

      Call .WriteNodeEnd("GridLine2D", inTabs)
    End With
  End Function

  ''' <summary>
  ''' Reads back what WriteToXML writes, after the opening tag has been read. A grid line read
  ''' from a file is alive.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
    Dim tA() As String
    Me.Alive = True
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "IDName" : Me.IDName = inFile.ValString
        Case "Caption" : Me.Caption = inFile.ValString
        ' Enum.Parse throws ArgumentException when the name in the file isn't a member of the
        ' enum; fields missing from the file keep their current values.
        Case "Direction" : Me.Direction = CType([Enum].Parse(GetType(GridLineDirections), inFile.ValString), GridLineDirections)
        Case "Cord" : Me.Cord = inFile.ValDouble
        Case "BubbleSize" : Me.BubbleSize = inFile.ValDouble
        Case "BubbleLoc" : Me.BubbleLoc = CType([Enum].Parse(GetType(GridBubleLocations), inFile.ValString), GridBubleLocations)
        Case "GridType" : Me.GridType = CType([Enum].Parse(GetType(GridLineTypes), inFile.ValString), GridLineTypes)
        Case "StartPt"
          tA = inFile.AttributesPairString(",")
          ' A missing X or Y attribute gives 0.
          Me.StartPt.X = cXMLFile.FindDblAttrFromPairList(tA, "X", 0)
          Me.StartPt.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y", 0)
        Case "EndPt"
          tA = inFile.AttributesPairString(",")
          Me.EndPt.X = cXMLFile.FindDblAttrFromPairList(tA, "X", 0)
          Me.EndPt.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y", 0)
        Case "CLine" : Me.CLine.XMLTag = "CLine" : Call Me.CLine.ReadFromXML(inFile, "/CLine")
        Case "CLLocal" : Me.CLLocal.XMLTag = "CLLocal" : Call Me.CLLocal.ReadFromXML(inFile, "/CLLocal")
        Case "CLGlobal" : Me.CLGlobal.XMLTag = "CLGlobal" : Call Me.CLGlobal.ReadFromXML(inFile, "/CLGlobal")
        Case "Snap" : Me.Snap = inFile.ValBool
        Case "Glue" : Me.Glue = inFile.ValBool
        Case "Selctable" : Me.Selctable = inFile.ValBool
        Case "Deletable" : Me.Deletable = inFile.ValBool
        ' The loop ends at inEndTag, at /GridLine2D, or at end of file, and True is returned in
        ' every case.
        Case inEndTag, "/GridLine2D"
          Exit Do
      End Select
    Loop
    Return True
  End Function

  Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

  End Sub

  Public Sub Clip1(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

  End Sub

  Public Sub Clip2(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

  End Sub

  Public Function CompareTo(ByVal obj As Object) As Integer Implements iGraphicEntity2D.CompareTo

  End Function

  Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
    Return CStr(4 + 4)
  End Function

  Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
    Get
      Return Me.Alive
    End Get
    Set(ByVal Value As Boolean)
      Me.Alive = Value
    End Set
  End Property

  Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

  End Sub

  Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

  End Sub
  ''' <summary>
  ''' Implements the interface's Tag through the public Tag field.
  ''' </summary>
  Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
    Get
      Return Me.Tag
    End Get
    Set(ByVal Value As String)
      Me.Tag = Value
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

  Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
    Get

    End Get
    Set(ByVal Value As sArrowHead)

    End Set
  End Property

  Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
    Get

    End Get
    Set(ByVal Value As sArrowHead)

    End Set
  End Property
End Structure

''' <summary>
''' List of grid lines stored from index 1 with slot 0 unused; it supports adding, filtering by
''' direction, sorting by Cord, merging lines with nearly equal Cord, and XML input and output.
''' Items are structures, so the GridLine getter returns a copy and any change must be written back
''' through the setter.
''' </summary>
Public Structure sGridLines2D
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  declarations               '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public IDName As String
  Public GridLines() As sGridLine2D

  Public XMLTag, Tag As String

  ''' <summary>
  ''' Creates inCount default grid lines at indexes 1 to inCount; their Alive is False, so Purge or
  ''' RemoveDuplicate would drop them.
  ''' </summary>
  Sub New(ByVal inCount As Integer)
    ReDim Me.GridLines(inCount)
  End Sub
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Count                        '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Function Count() As Integer
    ' Unlike sTextTables.Count, a Nothing array is left as it is and 0 is returned.
    If Me.GridLines Is Nothing Then Return 0
    Count = Me.GridLines.GetUpperBound(0)
  End Function
  ''''''''''''''''''''''''''''''''''  '''''''''''''''''''
  '''''  Clear                        '''''''''''''''''''
  ''''''''''''''''''''''''''''''''' '''''''''''''''''''
  Public Sub Clear()
    ' Leaves only the unused slot 0, so Count becomes 0.
    ReDim Me.GridLines(0)
  End Sub

  Default Public Property GridLine(ByVal Index As Integer) As sGridLine2D
    Get
      ' Out-of-range indexes such as 0 or Count + 1 don't throw: Get returns a default sGridLine2D
      ' and Set does nothing.
      If Index <= Me.Count And Index > 0 Then
        Return Me.GridLines(Index)
      Else
        Exit Property
      End If
    End Get
    Set(ByVal Value As sGridLine2D)
      If Index <= Me.Count And Index > 0 Then
        Me.GridLines(Index) = Value
      Else
        Exit Property
      End If

    End Set
  End Property


  Public Sub Add(ByRef inLine As sGridLine2D)
    Dim NewI As Integer
    ' On a Nothing array, slots 0 and 1 are created so the first line lands at index 1; inLine is
    ' ByRef but isn't changed.
    If Me.GridLines Is Nothing Then
      NewI = 1
      ReDim Preserve Me.GridLines(NewI)
    Else
      NewI = Me.GridLines.GetUpperBound(0) + 1
      ReDim Preserve Me.GridLines(NewI)
    End If
    Me.GridLines(NewI) = inLine
  End Sub

  Public Sub Add(ByRef inLines As sGridLines2D)
    Dim NC, NN, i As Integer
    NC = Me.Count()
    NN = inLines.Count()
    ' When this list is empty, Count() is 0 and the array gets NN + 1 slots; items are read
    ' through inLines' default property, so each is a copy.
    ReDim Preserve Me.GridLines(NC + NN)
    For i = 1 To NN
      Me.GridLines(NC + i) = inLines(i)
    Next i

  End Sub

  ''' <summary>
  ''' The returned value is a separate copy of the stored line, so changing it doesn't change the
  ''' list.
  ''' </summary>
  Public Function AddNew(ByVal inCap As String, ByVal inDir As GridLineDirections, ByVal inCord As Double) As sGridLine2D
    Dim gL As New sGridLine2D(inCap, inDir, inCord)
    Call Me.Add(gL)
    Return gL
  End Function

  ''' <summary>
  ''' Copies the lines with the given Direction into a new list, dead ones included, in their
  ''' current order.
  ''' </summary>
  Public Function GetGridLinesAlong(ByVal inDir As GridLineDirections) As sGridLines2D
    Dim i As Integer
    Dim GL As New sGridLines2D
    For i = 1 To Me.Count
      If Me.GridLines(i).Direction = inDir Then
        GL.Add(Me.GridLines(i))
      End If
    Next i
    Return GL
  End Function
  ''' <summary>
  ''' Starts with a memberwise copy, then gives the copy its own new array filled by each line's
  ''' Duplicate; slot 0 is left default.
  ''' </summary>
  Public Function Duplicate() As sGridLines2D
    Duplicate = Me
    Dim j, i As Integer
    If Me.GridLines IsNot Nothing Then
      j = Me.GridLines.GetUpperBound(0)
      ReDim Duplicate.GridLines(j)
      For i = 1 To j
        Duplicate.GridLines(i) = Me.GridLines(i).Duplicate
      Next i
    End If
  End Function

  ''' <summary>
  ''' Bubble sort on Cord in which NotDone records the last swap position, so each pass stops where
  ''' the order is already settled. Cords 5, 1, 3 ascending: the first pass swaps twice to give 1,
  ''' 3, 5 with NotDone 2; the second pass swaps nothing and NotDone 0 ends the loop. With zero or
  ''' one line, the first pass is empty.
  ''' </summary>
  Public Sub Sort(Optional ByRef Descending As Boolean = False)
    'Sort on the coordinate, ascending unless Descending is set.
    Dim i, n, j, k, NotDone As Integer
    Dim tmpCurrGL As sGridLine2D
    Dim tmpCurrX, tmpNextX As Double

    n = Me.Count

    'sort here
    j = 1
    NotDone = n
    Do
      i = NotDone - 1 : NotDone = 0
      For k = j To i
        tmpCurrGL = Me.GridLines(k).Duplicate
        tmpCurrX = tmpCurrGL.Cord
        tmpNextX = Me.GridLines(k + 1).Cord
        ' Comparison binds tighter than Xor, so Descending inverts the test; in descending mode
        ' equal Cords are swapped too, so ties don't keep their order, while ascending mode leaves
        ' them in place.
        If tmpCurrX > tmpNextX Xor Descending Then
          'swap
          Me.GridLines(k) = Me.GridLines(k + 1).Duplicate
          Me.GridLines(k + 1) = tmpCurrGL.Duplicate
          NotDone = k
        End If
      Next k
    Loop Until NotDone = 0

  End Sub

  ''' <summary>
  ''' Each living line marks every later living line dead when their Cords lie within ten times the
  ''' point-merge tolerance, whatever their Directions. e.g. with a tolerance of 0.001, Cords 10.000
  ''' and 10.005 merge and the earlier line stays. Purge then removes these lines and any that were
  ''' already dead.
  ''' </summary>
  Public Function RemoveDuplicate() As FunctionResponse
    Dim i, j As Integer

    For i = 1 To Me.Count
      If Me.GridLines(i).Alive Then
        For j = i + 1 To Me.Count

          If Me.GridLines(j).Alive Then
            If Math.Abs(Me.GridLines(i).Cord - Me.GridLines(j).Cord) < cApp.Tol.PointMerge * 10 Then
              Me.GridLines(j).Alive = False
            End If
          End If
        Next j
      End If
    Next i

    Call Me.Purge()

  End Function

  ''' <summary>
  ''' Copies living lines into a new array of the same size, keeping their order, then trims it to
  ''' the number kept; with none alive only slot 0 remains.
  ''' </summary>
  Public Sub Purge()
    Dim IX() As sGridLine2D
    ReDim IX(Me.Count())
    Dim ni, i As Integer
    For i = 1 To Me.Count
      If Me.GridLines(i).Alive Then
        ni += 1
        IX(ni) = Me.GridLines(i)
      End If
    Next i
    ReDim Preserve IX(ni)
    Me.GridLines = IX
  End Sub

  ''' <summary>
  ''' The Count written includes dead lines, though only living lines get a GridLine2D node;
  ''' ReadFromXML ignores Count and adds each node it finds.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    If Me.XMLTag = "" Then Me.XMLTag = "GridLines2D"
    With inFile
      Call .WriteNodeStart(Me.XMLTag, inTabs)
      Call .WriteValueLine("Count", CDbl(Me.Count), inTabs + 1)
      Dim i As Integer
      For i = 1 To Me.Count
        If Me.GridLines(i).Alive Then
          Call Me.GridLines(i).WriteToXML(inFile, inTabs + 1)
        End If
      Next i
      Call .WriteNodeEnd(Me.XMLTag, inTabs)
    End With

  End Function

  ''' <summary>
  ''' Lines are appended to whatever the list already holds, so call Clear first to replace it. Only
  ''' inEndTag or end of file stops the loop, so the caller must pass the closing tag that
  ''' WriteToXML writes, such as /GridLines2D.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim tLine As sGridLine2D
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "GridLine2D"
          ' A fresh grid line per node gives fields absent from the file their default values
          ' rather than values left over from the previous node.
          tLine = New sGridLine2D
          tLine.ReadFromXML(inFile, "/GridLine2D")
          Me.Add(tLine)
        Case inEndTag
          Exit Do
      End Select
    Loop
    Return True
  End Function

End Structure
