' Holds the value types behind view and parameter settings: draw and print options for each
' display tag, projection sizes, a colour scale for contours, arrow heads, named parameter sets
' and point patterns. The arrays kept in fields are 1-based, with slot 0 left empty and the upper
' bound used as the count, so loops run from 1 to GetUpperBound(0). Persistent types read and
' write through cXMLFile: WriteToXML emits a node, and ReadFromXML pulls lines with ReadNextLine
' and dispatches on TagText until an end tag. Nested readers are entered right after the start
' line their parent matched and return at their own end tag. Option Compare Text makes every
' string comparison here ignore case, including tag dispatch, DispTag and IDName lookups.
Option Compare Text

#Region "Imports directives"
#End Region

''' <summary>
''' A named set of view options. Items holds the entries from index 1; Layers and LayerColors are
''' derived from those entries by GenerateLayerList, and XMLTag names the node the set is saved
''' under.
''' </summary>
Public Structure sViewOptions
   Public IDName As String 'unique key for this structure
   Public Caption As String
   Public Items() As sViewOption
   Public Layers As sSelectableList
   Public LayerColors() As String
   Public XMLTag As String
   Public Tag As String

   ''' <summary>
   ''' Creates inCount empty entries at 1 to inCount; ReDim also makes a slot 0 that no loop here
   ''' reads.
   ''' </summary>
   Public Sub New(ByVal inCount As Integer)
      ReDim Items(inCount)
   End Sub

   ''' <summary>
   ''' Appends copies of the entries of inOpts after the last one: with 3 entries here and 2 in
   ''' inOpts, the array grows to upper bound 5 and receives them at 4 and 5.
   ''' </summary>
   Public Sub Add(ByVal inOpts As sViewOptions)
      Dim lastN As Integer = Me.Count
      Dim newN As Integer = inOpts.Count
      ReDim Preserve Me.Items(lastN + newN)
      For i As Integer = 1 To newN
         Me.Items(lastN + i) = inOpts.Item(i)
      Next
   End Sub

   ''' <summary>
   ''' Looks entries up by DispTag, ignoring case. Reading returns the first match's Visible Or its
   ''' DrawProps.Visible, and False when no entry matches; writing sets all five visibility flags on
   ''' every matching entry.
   ''' </summary>
   Default Public Property Visible(ByVal inDispTag As String) As Boolean
      Get
         Dim i As Integer
         For i = 1 To Me.Items.GetUpperBound(0)
            If Me.Items(i).DispTag = inDispTag Then
               Return Items(i).Visible Or Items(i).DrawProps.Visible
            End If
         Next
      End Get
      Set(ByVal value As Boolean)
         Dim i As Integer
         For i = 1 To Me.Items.GetUpperBound(0)
            If Me.Items(i).DispTag = inDispTag Then
               Me.Items(i).Visible = value
               Me.Items(i).DrawProps.Visible = value
               Me.Items(i).TextDraw.Visible = value
               Me.Items(i).TextPrint.Visible = value
               Me.Items(i).PrintProps.Visible = value
            End If
         Next
      End Set
   End Property

   ''' <summary>
   ''' Builds a copy with its own Items array, Layers list and LayerColors array, with entries
   ''' copied by value as structures. XMLTag and Tag are not carried over, so the copy writes under
   ''' the default ViewOptions tag until one is set.
   ''' </summary>
   Public Function Duplicate() As sViewOptions
      With Me
         Dim arg As New sViewOptions()
         arg.Caption = .Caption
         arg.IDName = .IDName
         Dim n As Integer = .Count
         ReDim arg.Items(n)
         For i As Integer = 1 To n
            arg.Items(i) = .Items(i)
         Next
         arg.Layers = .Layers.Duplicate
         arg.LayerColors = .LayerColors.Clone
         Return arg
      End With
   End Function

   ''' <summary>
   ''' The number of entries is the upper bound of Items. When Items has never been created it is
   ''' given a single empty slot 0, so an empty set counts 0 instead of failing.
   ''' </summary>
   Public Function Count() As Integer
      If Me.Items Is Nothing Then
         ReDim Me.Items(0)
      End If
      Return Me.Items.GetUpperBound(0)
   End Function

   ''' <summary>
   ''' Reading accepts 0 through Count and yields an empty entry otherwise. Writing overwrites 1
   ''' through Count; an index beyond Count first grows Items to that index, so setting Item(7) on a
   ''' 5-entry set leaves entry 6 empty.
   ''' </summary>
   Public Property Item(ByVal Index As Integer) As sViewOption
      Get
         If Index >= 0 And Index <= Me.Count Then
            Return Me.Items(Index)
         End If
      End Get
      Set(ByVal Value As sViewOption)
         If Index > 0 And Index <= Me.Count Then
            Me.Items(Index) = Value
         ElseIf Index >= 0 Then 'extend the Items array
            ReDim Preserve Me.Items(Index)
            Me.Items(Index) = Value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Category captions sit at indices 1 to 8, with index 0 left empty like the other 1-based
   ''' lists.
   ''' </summary>
   Public Function GetCategoryList() As String()
      Dim arg(8) As String
      arg(4) = "Beams"
      arg(5) = "Columns"
      arg(7) = "Footings"
      arg(1) = "General"
      arg(2) = "Slab/Mat Plans"
      arg(3) = "Slab/Mat Sections"
      arg(8) = "Tables"
      arg(6) = "Walls"
      Return arg
   End Function

   ''' <summary>
   ''' Collects the entries of category inCat as selectable items in Items order; each is created
   ''' with True and carries the entry's position in Items as text.
   ''' </summary>
   Public Function GetOptionsForCategory(ByVal inCat As ObjViewCategories, _
                     Optional ByVal inSort As Boolean = True) As sSelectableList
      Dim n As Integer
      Dim nFound As Integer = 0
      With Me
         n = .Count
         For i As Integer = 1 To n
            If .Items(i).Category = inCat Then
               Dim aItem As New sSelectableItem(.Items(i).Caption, True, i.ToString)
               GetOptionsForCategory.Add(aItem)
            End If
         Next
      End With

      ' When inSort is set, the items are sorted by the strings from Values(False), and Array.Sort
      ' moves the item array in step with its keys. The range starts at 1 and spans n items, so
      ' slot 0 is never moved.
      If inSort Then
         Dim vals() As String
         With GetOptionsForCategory
            vals = .Values(False)
            n = .Count
         End With
         Array.Sort(vals, GetOptionsForCategory.Items, 1, n)
      End If

   End Function

   ''' <summary>
   ''' Builds a text list with each caption at the same index as its entry, each item created with
   ''' False.
   ''' </summary>
   Public Function GetSelectableList() As sTextItemList
      Dim i As Integer
      Dim n As Integer = Me.Count
      Dim arg As New sTextItemList(n)
      For i = 1 To n
         Dim aTextItem As New sTextItem(Me.Items(i).Caption, False)
         arg(i) = aTextItem
      Next
      Return arg
   End Function

   ''' <summary>
   ''' Reads ViewOption children into a local buffer, then at the closing tag either replaces Items
   ''' with it or, when the file says OnlyEdited, merges it in. The buffer is applied only at the
   ''' end tag, so a file that ends first leaves Items unchanged.
   ''' </summary>
   Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                               ByVal inEndTag As String) As Boolean
      Const NStepInc As Integer = 10
      Dim iread As Integer
      ' The buffer starts with room for 110 entries and grows by NStepInc when full: the 111th
      ' ViewOption raises the bound to 120.
      Dim imax As Integer = 110
      Dim myOptions(imax) As sViewOption
      Dim onlyEdited As Boolean = False
      While Not inFile.EOF
         inFile.ReadNextLine()
         Select Case inFile.TagText
            Case "IDName"
               Me.IDName = inFile.ValString
            Case "Caption"
               Me.Caption = inFile.ValString
            Case "OnlyEdited"
               onlyEdited = inFile.ValBool
            Case "ViewOption"
               iread += 1
               If iread > imax Then 'extend the Items array
                  imax += NStepInc
                  ReDim Preserve myOptions(imax)
               End If
               ' The entry reader consumes lines up to its own /ViewOption, so this loop resumes
               ' at the next sibling.
               myOptions(iread).ReadFromXML(inFile, "/ViewOption")
            ' The node can be closed by the caller's inEndTag or by its own XMLTag end tag.
            Case inEndTag, "/" & Me.XMLTag
               ' Trims the buffer to the entries actually read, so Count afterwards equals the
               ' number of ViewOption nodes.
               ReDim Preserve myOptions(iread)
               ' This is the merge path for files written with inOnlyEdited. Each entry read
               ' replaces the first existing entry with the same DispTag. Entries read with no
               ' match are dropped, and existing entries with no match keep their values.
               If onlyEdited Then
                  For i As Integer = 1 To iread
                     For j As Integer = 1 To Me.Count
                        If myOptions(i).DispTag = Me.Items(j).DispTag Then
                           Me.Items(j) = myOptions(i)
                           Exit For
                        End If
                     Next
                  Next
               Else
                  Me.Items = myOptions
               End If
               Exit While
         End Select
      End While
   End Function

   ''' <summary>
   ''' Writes IDName, Caption and the entries as children of XMLTag, which defaults to ViewOptions
   ''' when empty. With inOnlyEdited, only entries whose Edited flag is set are written, after an
   ''' OnlyEdited marker that makes ReadFromXML merge them into an existing set instead of replacing
   ''' it.
   ''' </summary>
   Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inOnlyEdited As Boolean) As Boolean
      If Me.XMLTag = "" Then
         Me.XMLTag = "ViewOptions"
      End If
      inFile.WriteNodeStart(Me.XMLTag, inTabs)
      inFile.WriteValueLine("IDName", Me.IDName, inTabs + 1)
      inFile.WriteValueLine("Caption", Me.Caption, inTabs + 1)
      If inOnlyEdited Then
         inFile.WriteValueLine("OnlyEdited", "True", inTabs + 1)
         For i As Integer = 1 To Me.Count
            If Me.Items(i).Edited Then
               Me.Items(i).WriteToXML(inFile, inTabs + 1)
            End If
         Next
      Else
         For i As Integer = 1 To Me.Count
            Me.Items(i).WriteToXML(inFile, inTabs + 1)
         Next
      End If
      inFile.WriteNodeEnd(Me.XMLTag, inTabs)
   End Function

   ''' <summary>
   ''' Fills Layers with the distinct layer names of the items, in order of first use and all
   ''' selected, and LayerColors (1-based like Layers, so both have the same upper bound) with the
   ''' AutoCAD colour number nearest to the screen line colour of the first item on each layer.
   ''' </summary>
   Public Sub GenerateLayerList()
      Dim tLayers As New sSelectableList(0)
      Dim tColors(0) As String
      Dim tName As String
      Dim tFound As Boolean
      Dim n As Integer = 0
      ' Empty layer names are skipped. The duplicate check is a linear search over the n names
      ' kept so far, made case-insensitive by Option Compare Text: items on layers A, B and a give
      ' the layers A and B, coloured from the first and second items.
      For i As Integer = 1 To Me.Count
         tName = Me.Items(i).LayerName
         If tName <> "" Then
            tFound = False
            For j As Integer = 1 To n
               If tLayers.Items(j).Value = tName Then
                  tFound = True
                  Exit For
               End If
            Next
            If Not tFound Then
               n += 1
               tLayers.Add(tName, True, "")
               ' tColors grows by one slot per new layer, so colour n pairs with the nth layer
               ' added.
               ReDim Preserve tColors(n)
               tColors(n) = NearestACADColor(Me.Items(i).DrawProps.LineColor).ToString
            End If
         End If
      Next
      Me.Layers = tLayers
      Me.LayerColors = tColors
   End Sub

   ''' <summary>
   ''' Returns the AutoCAD colour number 1 to 9 closest in RGB to inColor. Number 7 draws black on
   ''' a white sheet, so black maps to 7.
   ''' </summary>
   Private Shared Function NearestACADColor(ByVal inColor As Color) As Integer
      ' Row k holds the RGB of colour number k; row 0 is never read because the loop starts at 1.
      Dim tRGB(,) As Integer = {{0, 0, 0}, {255, 0, 0}, {255, 255, 0}, {0, 255, 0}, {0, 255, 255}, _
                                {0, 0, 255}, {255, 0, 255}, {0, 0, 0}, {128, 128, 128}, {192, 192, 192}}
      Dim tBest As Integer = 7
      Dim tBestDist As Double = Double.MaxValue
      Dim tDist As Double
      For k As Integer = 1 To 9
         ' CInt turns each Byte channel into an Integer before the squared distance is summed.
         ' Pure red scores 0 at k = 1 and returns 1; black scores 65025 at k = 1 and 0 at k = 7,
         ' and returns 7.
         tDist = (CInt(inColor.R) - tRGB(k, 0)) ^ 2 + (CInt(inColor.G) - tRGB(k, 1)) ^ 2 + (CInt(inColor.B) - tRGB(k, 2)) ^ 2
         ' The strict less-than keeps the lower colour number on a tie.
         If tDist < tBestDist Then
            tBestDist = tDist
            tBest = k
         End If
      Next
      Return tBest
   End Function
End Structure

''' <summary>
''' One entry of the view options: how the items with display tag DispTag are drawn on screen
''' (DrawProps, TextDraw) and printed (PrintProps, TextPrint), their arrow heads, layer and
''' category. Only entries with Alive set are real entries.
''' </summary>
Public Structure sViewOption
   Public DispTag As String
   Public Caption As String
   Public LayerName As String
   Public Category As ObjViewCategories
   Public Visible As Boolean
   Public Alive As Boolean
   ''' <summary>
   ''' The parent set writes entries with this flag set in its only-edited mode and matches them
   ''' back by DispTag when reading.
   ''' </summary>
   Public Edited As Boolean
   Public HasLine As Boolean
   Public HasFill As Boolean
   Public HasText As Boolean
   Public HasArrows As Boolean
   Public DrawProps As sDrawProperties
   Public PrintProps As sDrawProperties
   Public TextDraw As sTextProperties
   Public TextPrint As sTextProperties
   Public Arrow1 As sArrowHead
   Public Arrow2 As sArrowHead

   ''' <summary>
   ''' Writes one ViewOption node. Edited is written only when set; the draw properties go in
   ''' DrawProps and PrintProps nodes, the text and arrow settings on attribute lines.
   ''' </summary>
   Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
      With inFile
         .WriteNodeStart("ViewOption", inTabs)
         .WriteValueLine("DispTag", Me.DispTag, inTabs + 1)
         .WriteValueLine("Caption", Me.Caption, inTabs + 1)
         .WriteValueLine("LayerName", Me.LayerName, inTabs + 1)
         .WriteValueLine("Category", Me.Category.ToString, inTabs + 1)
         .WriteValueLine("Visible", Me.Visible.ToString, inTabs + 1)
         If Me.Edited Then .WriteValueLine("Edited", Me.Edited.ToString, inTabs + 1)
         .WriteValueLine("HasLine", Me.HasLine.ToString, inTabs + 1)
         .WriteValueLine("HasFill", Me.HasFill.ToString, inTabs + 1)
         .WriteValueLine("HasText", Me.HasText.ToString, inTabs + 1)
         .WriteValueLine("HasArrows", Me.HasArrows.ToString, inTabs + 1)
      End With
      ' Wrapping each property set in its own node gives ReadDrawPropsFromXML an end tag to stop
      ' at.
      inFile.WriteNodeStart("DrawProps", inTabs + 1)
      Me.DrawProps.WriteToXML(inFile, inTabs + 2)
      inFile.WriteNodeEnd("DrawProps", inTabs + 1)
      inFile.WriteNodeStart("PrintProps", inTabs + 1)
      Me.PrintProps.WriteToXML(inFile, inTabs + 2)
      inFile.WriteNodeEnd("PrintProps", inTabs + 1)
      Me.TextDraw.WriteToXML("TextDraw", inFile, inTabs + 1)
      Me.TextPrint.WriteToXML("TextPrint", inFile, inTabs + 1)
      Me.Arrow1.WriteToXML("Arrow1", inFile, inTabs + 1)
      Me.Arrow2.WriteToXML("Arrow2", inFile, inTabs + 1)
      inFile.WriteNodeEnd("ViewOption", inTabs)
      Return True
   End Function

   ''' <summary>
   ''' Reads what WriteToXML writes, up to inEndTag or /ViewOption. An entry read from a file is
   ''' Alive.
   ''' </summary>
   Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
      ' Lines are matched by tag in any order, and unknown tags are skipped. Fields missing from
      ' the node keep their previous values; because Edited is written only when set, reading into
      ' a fresh entry leaves it False.
      Do Until inFile.EOF
         inFile.ReadNextLine()
         Select Case inFile.TagText
            Case "DispTag" : Me.DispTag = inFile.ValString
            Case "Caption" : Me.Caption = inFile.ValString
            Case "LayerName" : Me.LayerName = inFile.ValString
            Case "Category"
               ' Category is stored by member name; Enum.Parse throws for a name that is not a
               ' member of ObjViewCategories.
               Me.Category = CType([Enum].Parse(GetType(ObjViewCategories), inFile.ValString), ObjViewCategories)
            Case "Visible" : Me.Visible = inFile.ValBool
            Case "Edited" : Me.Edited = inFile.ValBool
            Case "HasLine" : Me.HasLine = inFile.ValBool
            Case "HasFill" : Me.HasFill = inFile.ValBool
            Case "HasText" : Me.HasText = inFile.ValBool
            Case "HasArrows" : Me.HasArrows = inFile.ValBool
            ' The nested reader consumes lines up to /DrawProps or /PrintProps, so this loop
            ' resumes after that node.
            Case "DrawProps" : Me.DrawProps = ReadDrawPropsFromXML(inFile, "/DrawProps")
            Case "PrintProps" : Me.PrintProps = ReadDrawPropsFromXML(inFile, "/PrintProps")
            Case "TextDraw" : Me.TextDraw.FromAttrPairList(inFile.AttributesPairString(","))
            Case "TextPrint" : Me.TextPrint.FromAttrPairList(inFile.AttributesPairString(","))
            Case "Arrow1" : Me.Arrow1.FromAttrPairList(inFile.AttributesPairString(","))
            Case "Arrow2" : Me.Arrow2.FromAttrPairList(inFile.AttributesPairString(","))
            ' Alive is set only on reaching the end tag; running out of file returns False with
            ' Alive unchanged.
            Case inEndTag, "/ViewOption"
               Me.Alive = True
               Return True
         End Select
      Loop
      Return False
   End Function

   ' Reads the DrawProperties line that sDrawProperties.WriteToXML writes inside a DrawProps or
   ' PrintProps node, up to the node's end tag inEndTag.
   Private Shared Function ReadDrawPropsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sDrawProperties
      ' The sDrawProperties(Color.Black, 1) default is returned when the node has no
      ' DrawProperties line.
      Dim tProps As New sDrawProperties(Color.Black, 1)
      Do Until inFile.EOF
         inFile.ReadNextLine()
         Select Case inFile.TagText
            ' A later DrawProperties line in the same node replaces an earlier one.
            Case "DrawProperties" : tProps = New sDrawProperties(inFile.AttributesString(","))
            Case inEndTag : Exit Do
         End Select
      Loop
      Return tProps
   End Function
End Structure

''' <summary>
''' How a viewer projects the model (ProjType, ViewPlane) and the basic sizes, in inches on the
''' sheet, of its text, arrows and lines.
''' </summary>
Public Structure sViewSettings
   Public ProjType As ProjectionTypes
   Public ViewPlane As ViewPlanes
   Public TextSizeInInch As Double
   Public ArrowSizeInInch As Double
   Public LineThicknessInInch As Double

   ''' <summary>
   ''' Assigns the three sheet sizes in one call, in inches, as given.
   ''' </summary>
   Public Sub SetBasicSizes(ByVal inTextSize As Double, ByVal inArrowSize As Double, ByVal inLineWidth As Double)
      Me.TextSizeInInch = inTextSize
      Me.ArrowSizeInInch = inArrowSize
      Me.LineThicknessInInch = inLineWidth
   End Sub
End Structure


'for red-green-blue shading contours, 20050108
Public Structure sColorScaleSet
   ''' <summary>
   ''' One palette colour plus RefVal, the threshold set by SetScaleRange that GetColor and
   ''' GetColorIndex compare values against.
   ''' </summary>
   Private Structure sColorRGB
      Public R As Integer
      Public G As Integer
      Public B As Integer
      Public RefVal As Double
      Public Function GetColor() As Drawing.Color
         Return Color.FromArgb(Me.R, Me.G, Me.B)
      End Function
   End Structure
   ''' <summary>
   ''' The palette is 1-based; slot 0 is never filled or read.
   ''' </summary>
   Private myColors() As sColorRGB

   ''' <summary>
   ''' Builds a palette running from purple through red, orange, yellow, green and cyan to dark
   ''' blue. Seven fixed colours are joined by inColorSteps blends between most neighbours and by
   ''' twice that many from orange to yellow and from cyan to blue. With inColorSteps = 1 there are
   ''' 15 colours.
   ''' </summary>
   Public Sub New(ByVal inColorSteps As Integer)
      Dim icolor As Short
      Dim iphase As Short = 4
      Dim iMax As Short = CShort(inColorSteps)
      Dim iMax2 As Short = CShort(inColorSteps * 2)
      ' Seven single entries plus runs of iMax, iMax, 2*iMax, iMax, iMax and 2*iMax entries add up
      ' to nSteps, so the last entry lands exactly on the top slot.
      Dim nSteps As Short = 7 + (8 * iMax)
      ReDim Me.myColors(nSteps)

      icolor = 1
      Me.myColors(icolor).R = 200
      Me.myColors(icolor).G = 0
      Me.myColors(icolor).B = 200
      icolor += 1
      For iphase = 1 To iMax 'red to purple-red
         Me.myColors(icolor).R = 255
         Me.myColors(icolor).G = 0
         ' Each blend step moves a channel by the fraction iphase/(iMax + 1) of its gap, so the
         ' fixed end colours are not repeated. With iMax = 1, B = CInt(255 - 127.5) = 128, because
         ' CInt rounds a half to the even number.
         Me.myColors(icolor).B = CInt(255 + (-255 * iphase) / (iMax + 1))
         icolor += 1
      Next

      Me.myColors(icolor).R = 255
      Me.myColors(icolor).G = 0
      Me.myColors(icolor).B = 0
      icolor += 1
      For iphase = 1 To iMax 'red to red-orange
         Me.myColors(icolor).R = 255
         Me.myColors(icolor).G = CInt(0 + (127 * iphase) / (iMax + 1))
         Me.myColors(icolor).B = 0
         icolor += 1
      Next

      Me.myColors(icolor).R = 255
      Me.myColors(icolor).G = 127
      Me.myColors(icolor).B = 0
      icolor += 1
      For iphase = 1 To iMax2 'red-orange to yellow
         Me.myColors(icolor).R = 255
         ' The orange-to-yellow run takes iMax2 steps over a gap of 126. With iMax = 1 it gives
         ' green values of 169 and 211 before the yellow entry.
         Me.myColors(icolor).G = CInt(127 + (126 * iphase) / (iMax2 + 1))
         Me.myColors(icolor).B = 0
         icolor += 1
      Next

      Me.myColors(icolor).R = 255
      Me.myColors(icolor).G = 255
      Me.myColors(icolor).B = 0
      icolor += 1
      For iphase = 1 To iMax 'yellow to yellow-green
         Me.myColors(icolor).R = CInt(255 + (-255 * iphase) / (iMax + 1))
         Me.myColors(icolor).G = 255
         Me.myColors(icolor).B = 0
         icolor += 1
      Next

      Me.myColors(icolor).R = 0
      Me.myColors(icolor).G = 255
      Me.myColors(icolor).B = 0
      icolor += 1
      For iphase = 1 To iMax 'green to green-cyan
         Me.myColors(icolor).R = 0
         Me.myColors(icolor).G = 255
         Me.myColors(icolor).B = CInt(0 + (255 * iphase) / (iMax + 1))
         icolor += 1
      Next

      Me.myColors(icolor).R = 0
      Me.myColors(icolor).G = 255
      Me.myColors(icolor).B = 255
      icolor += 1
      For iphase = 1 To iMax2 'blue-green to blue
         Me.myColors(icolor).R = 0
         Me.myColors(icolor).G = CInt(255 + (-255 * iphase) / (iMax2 + 1))
         Me.myColors(icolor).B = 255
         icolor += 1
      Next

      Me.myColors(icolor).R = 0
      Me.myColors(icolor).G = 0
      Me.myColors(icolor).B = 187

   End Sub

   ''' <summary>
   ''' The number of colours is the upper bound of myColors; the structure must first be built with
   ''' New(inColorSteps), because a default instance has no array.
   ''' </summary>
   Public Function Count() As Integer
      Return Me.myColors.GetUpperBound(0)
   End Function

   ''' <summary>
   ''' Spreads the thresholds evenly as RefVal(i) = min + (i - 1) * (max - min) / Count. Colour 1
   ''' starts at inMinVal, and the last threshold is one step below inMaxVal: 15 colours over 0 to
   ''' 15 get thresholds 0 through 14.
   ''' </summary>
   Public Sub SetScaleRange(ByVal inMinVal As Double, ByVal inMaxVal As Double)
      Dim imax As Integer = Me.Count()
      Dim dVal As Double = (inMaxVal - inMinVal) / imax
      For i As Integer = 1 To imax
         Me.myColors(i).RefVal = inMinVal + (i - 1) * dVal
      Next
   End Sub

   ''' <summary>
   ''' An index outside 1 to Count returns the default Color value.
   ''' </summary>
   Public Function GetColor(ByVal inIndex As Integer) As Drawing.Color
      Dim imax As Integer = Me.Count
      If inIndex >= 1 And inIndex <= imax Then
         Return Me.myColors(inIndex).GetColor()
      End If
   End Function

   ''' <summary>
   ''' Values at or below the first threshold get colour 1, and values at or above the last get the
   ''' last colour; otherwise the first colour whose threshold exceeds the value is chosen. With
   ''' thresholds 0 to 14, a value of 3.5 gives colour 5 and exactly 4 gives colour 6. Before
   ''' SetScaleRange all thresholds are 0.
   ''' </summary>
   Public Function GetColor(ByVal inValue As Double) As Drawing.Color
      Dim imax As Integer = Me.Count
      If inValue <= Me.myColors(1).RefVal Then
         Return Me.myColors(1).GetColor()
      ElseIf Me.myColors(imax).RefVal <= inValue Then
         Return Me.myColors(imax).GetColor()
      Else
         For i As Integer = 1 To imax
            If Me.myColors(i).RefVal > inValue Then
               Return Me.myColors(i).GetColor()
            End If
         Next
      End If
   End Function

   ''' <summary>
   ''' Uses the same banding as GetColor(Double) but returns the index instead of the colour.
   ''' </summary>
   Public Function GetColorIndex(ByVal inValue As Double) As Integer
      Dim imax As Integer = Me.Count
      If inValue <= Me.myColors(1).RefVal Then
         Return 1
      ElseIf Me.myColors(imax).RefVal <= inValue Then
         Return imax
      Else
         For i As Integer = 1 To imax
            If Me.myColors(i).RefVal > inValue Then
               Return i
            End If
         Next
      End If
   End Function

   ''' <summary>
   ''' An index outside 1 to Count returns 0.
   ''' </summary>
   Public Function GetRefValue(ByVal inIndex As Integer) As Double
      Dim imax As Integer = Me.Count
      If inIndex >= 1 And inIndex <= imax Then
         Return Me.myColors(inIndex).RefVal
      End If
   End Function

End Structure


''' <summary>
''' An arrow head style with scale factors relative to the basic arrow size. Alive is set by all
''' three constructors and by FromAttrPairList.
''' </summary>
Public Structure sArrowHead
   Public HeadType As ArrowHeadTypes
   Public Filled As Boolean
   Public ScaleX As Double
   Public ScaleY As Double
   Public ShowLeader As Boolean
   Public Alive As Boolean

   Public Sub New(ByVal inType As ArrowHeadTypes)
      Me.HeadType = inType
      Me.Filled = True
      Me.ScaleX = 1.0#
      Me.ScaleY = 1.0#
      Me.ShowLeader = True
      Me.Alive = True
   End Sub
   Public Sub New(ByVal inType As ArrowHeadTypes, ByVal inSx As Double, ByVal inSy As Double)
      Me.HeadType = inType
      Me.Filled = True
      Me.ScaleX = inSx
      Me.ScaleY = inSy
      Me.ShowLeader = True
      Me.Alive = True
   End Sub
   ''' <summary>
   ''' In this positional form slot 0 is ignored, and slots 1 to 5 hold the type, Filled, ScaleX,
   ''' ScaleY and ShowLeader. Fields whose slot lies beyond the array's upper bound keep their zero
   ''' or False defaults.
   ''' </summary>
   Public Sub New(ByVal inVars() As String)
      Dim itest As Double = inVars.GetUpperBound(0)
      Try
         If itest > 0 Then
            ' The type is first read as a number. If that conversion throws, the text is parsed as
            ' a member name, and if that fails too the head becomes None.
            Me.HeadType = CInt(inVars(1))
         End If
      Catch ex As Exception
         Try
            Me.HeadType = CInt(System.Enum.Parse(GetType(ArrowHeadTypes), inVars(1)))
         Catch ex2 As Exception
            Me.HeadType = ArrowHeadTypes.None
         End Try
      End Try
      If itest > 1 Then
         Me.Filled = CBool(inVars(2))
      End If
      If itest > 2 Then
         'test for "," instead of ".", 20051110
         Me.ScaleX = CDbl(cApp.CorrectForRegionalDecimal(inVars(3)))
      End If
      If itest > 3 Then
         Me.ScaleY = CDbl(cApp.CorrectForRegionalDecimal(inVars(4)))
      End If
      If itest > 4 Then
         Me.ShowLeader = CBool(inVars(5))
      End If
      Me.Alive = True
   End Sub

   ''' <summary>
   ''' Reads the keys WriteToXML writes. Missing keys give an unfilled head, scales of 1 and a shown
   ''' leader, while the constructors set Filled to True. A HeadType that does not parse as an
   ''' ArrowHeadTypes name gives None.
   ''' </summary>
   Public Function FromAttrPairList(ByVal inList() As String)
      Try
         Dim str As String = cXMLFile.FindStrAttrFromPairList(inList, "HeadType", "Arial")
         Me.HeadType = CInt([Enum].Parse(GetType(ArrowHeadTypes), str))
      Catch
         Me.HeadType = ArrowHeadTypes.None
      End Try
      Me.Filled = cXMLFile.FindBoolAttrFromPairList(inList, "Filled", False)
      Me.ScaleX = cXMLFile.FindDblAttrFromPairList(inList, "Sx", 1.0#)
      Me.ScaleY = cXMLFile.FindDblAttrFromPairList(inList, "Sy", 1.0#)
      Me.ShowLeader = cXMLFile.FindBoolAttrFromPairList(inList, "Leader", True)
      Me.Alive = True
   End Function

   Public Function WriteToXML(ByVal inTag As String, ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
      ' Writes one attribute line under inTag; HeadType is written as its member name, which
      ' FromAttrPairList parses back.
      inFile.WriteAttributeLine(inTag, inTabs, "HeadType", Me.HeadType.ToString, "Filled", Me.Filled.ToString, "Sx", Me.ScaleX.ToString, "Sy", Me.ScaleY.ToString, "Leader", Me.ShowLeader.ToString)
   End Function

   ''' <summary>
   ''' Draws the head with its tip on inPoint. As in cGraphicViewerGDI.DrawLineMarker, the head is
   ''' built in device units with its body along -X (along +X when isLeftSide) and then turned by
   ''' inAngle degrees on the device. Its length and width are the basic arrow size times ScaleX and
   ''' ScaleY. Closed heads are filled with inColor when Filled is set.
   ''' </summary>
   Public Sub Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, ByVal inPoint As sPoint2D, _
                     ByVal isLeftSide As Boolean, ByVal inAngle As Double, ByVal inColor As Color, _
                     ByVal inPen As Pen, ByVal inBrush As Brush)
      ' A head of type None draws nothing and leaves the Graphics transform untouched.
      If Me.HeadType = ArrowHeadTypes.None Then Exit Sub
      Dim L As Single = CSng(cApp.GetBasicArrowSize() * Me.ScaleX)
      Dim H As Single = CSng(cApp.GetBasicArrowSize() * Me.ScaleY)
      ' With a basic size of 10, ScaleX 1 and ScaleY 0.5, a Simple head with isLeftSide False has
      ' L = -10 and H = 5, giving the points (-10, -2.5), (0, 0) and (-10, 2.5). The short
      ' variants stop at L / 2.
      If Not isLeftSide Then L = -L
      Dim lOpen() As PointF = Nothing
      Dim lClosed() As PointF = Nothing
      Select Case Me.HeadType
         Case ArrowHeadTypes.Simple
            lOpen = New PointF() {New PointF(L, -H / 2), New PointF(0, 0), New PointF(L, H / 2)}
         Case ArrowHeadTypes.SimpleShort
            lOpen = New PointF() {New PointF(L / 2, -H / 2), New PointF(0, 0), New PointF(L / 2, H / 2)}
         Case ArrowHeadTypes.Triangle
            lClosed = New PointF() {New PointF(L, -H / 2), New PointF(0, 0), New PointF(L, H / 2)}
         Case ArrowHeadTypes.TriangleShort
            lClosed = New PointF() {New PointF(L / 2, -H / 2), New PointF(0, 0), New PointF(L / 2, H / 2)}
         Case ArrowHeadTypes.HalfUp
            lClosed = New PointF() {New PointF(L, -H / 2), New PointF(0, 0), New PointF(L, 0)}
         Case ArrowHeadTypes.HalfDn
            lClosed = New PointF() {New PointF(L, H / 2), New PointF(0, 0), New PointF(L, 0)}
         Case ArrowHeadTypes.Parallel
            lOpen = New PointF() {New PointF(L, -H / 2), New PointF(0, -H / 2), New PointF(0, H / 2), New PointF(L, H / 2)}
         Case ArrowHeadTypes.Slash
            ' Slash, BackSlash, Tick and Square are centred on the tip and use only H, so
            ' isLeftSide and ScaleX do not change them.
            lOpen = New PointF() {New PointF(-H / 2, H / 2), New PointF(H / 2, -H / 2)}
         Case ArrowHeadTypes.BackSlash
            lOpen = New PointF() {New PointF(-H / 2, -H / 2), New PointF(H / 2, H / 2)}
         Case ArrowHeadTypes.Tick
            lOpen = New PointF() {New PointF(0, -H / 2), New PointF(0, H / 2)}
         Case ArrowHeadTypes.Square
            lClosed = New PointF() {New PointF(-H / 2, -H / 2), New PointF(H / 2, -H / 2), _
                                    New PointF(H / 2, H / 2), New PointF(-H / 2, H / 2)}
      End Select

      ' The Graphics transform is replaced, not combined, with one that rotates the head about its
      ' origin by inAngle and then moves it to the tip's device point. The saved transform is put
      ' back afterwards.
      Dim lOldTransform As Drawing2D.Matrix = inPaper.Transform
      Dim lPt As PointF = inViewer.ProjectedToDevice(inPoint)
      Dim lXF As New Drawing2D.Matrix()
      lXF.Translate(lPt.X, lPt.Y)
      lXF.Rotate(CSng(inAngle))
      inPaper.Transform = lXF
      ' Circle sets neither point array, so it is tested first; it is drawn with diameter H
      ' centred on the tip.
      If Me.HeadType = ArrowHeadTypes.Circle Then
         If Me.Filled Then
            Using lFill As New SolidBrush(inColor)
               inPaper.FillEllipse(lFill, -H / 2, -H / 2, H, H)
            End Using
         End If
         inPaper.DrawEllipse(inPen, -H / 2, -H / 2, H, H)
      ElseIf Not lClosed Is Nothing Then
         ' The fill goes first so that the outline drawn with inPen stays on top.
         If Me.Filled Then
            Using lFill As New SolidBrush(inColor)
               inPaper.FillPolygon(lFill, lClosed)
            End Using
         End If
         inPaper.DrawPolygon(inPen, lClosed)
      ElseIf Not lOpen Is Nothing Then
         inPaper.DrawLines(inPen, lOpen)
      End If
      inPaper.Transform = lOldTransform
      lXF.Dispose()
   End Sub
End Structure


''' <summary>
''' One named parameter whose value, limits and units are kept as text.
''' </summary>
Public Structure sObjParam
   'properties...
   Public IDName As String 'key for identifying the parameter
   Public ParamType As String '"Length","Force"..."L","F"...etc..
   Public Label As String 'name used to display the parameter
   Public Value As String
   Public Units As String
   Public Desc As String
   Public Editable As Boolean
   Public Visible As Boolean
   Public MinVal As String
   Public MaxVal As String
   'these should be keys to the actual data type supplying the values...
   Public DataType As String 'Rectable, Linetable...
   Public IsComputed As Boolean
   Public Tag As String 'added 20060110
   '...............................................................
   'make copy of this paramter...
   Public Function Duplicate() As sObjParam
      With Me
         Return Me
      End With
   End Function
   'convert units of this parameter...
   Public Function ConvertUnits(ByVal inNewLengthUnit As String, _
                                ByVal inNewForceUnit As String, _
                                ByVal inNewTempUnit As String, _
                                Optional ByVal inApproxFactors As Boolean = False) _
                                       As FunctionResponse
      With Me
         ' Only parameters whose DataType is Number, in any case, are converted; ParamType selects
         ' a length, force or temperature conversion from the current Units. Any other ParamType
         ' still has its Value passed through StringToNumber and ToString, so only its text form
         ' may change.
         If .DataType = "Number" Then
            Dim iVal As Double = cApp.StringToNumber(.Value)
            Select Case .ParamType
               Case "Length", "L"
                  iVal = cApp.WorkUnits.ConvertLength(.Units, inNewLengthUnit, iVal, inApproxFactors)
               Case "Force", "F"
                  iVal = cApp.WorkUnits.ConvertForce(.Units, inNewForceUnit, iVal, inApproxFactors)
               Case "Temp", "Temperature", "T"
                  iVal = cApp.WorkUnits.ConvertTemperature(.Units, inNewTempUnit, iVal, inApproxFactors)
            End Select
            .Value = iVal.ToString
         End If
      End With
   End Function

#Region "Read/Write to XML"
   ''' <summary>
   ''' Defaults are left out: Editable and Visible appear only when False, and DataSource only when
   ''' IsComputed.
   ''' </summary>
   Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
      'write a multi-line xml node for this item.
      With inFile
         .WriteNodeStart("ObjParameter", inTabs)
         .WriteValueLine("IDName", Me.IDName, inTabs + 1)
         .WriteValueLine("Type", Me.ParamType, inTabs + 1)
         .WriteValueLine("Label", Me.Label, inTabs + 1)
         .WriteValueLine("Value", Me.Value, inTabs + 1)
         .WriteValueLine("Units", Me.Units, inTabs + 1)
         .WriteValueLine("DataType", Me.DataType, inTabs + 1)
         If Not Me.Editable Then
            .WriteValueLine("Editable", Me.Editable.ToString, inTabs + 1)
         End If
         If Not Me.Visible Then
            .WriteValueLine("Visible", Me.Visible.ToString, inTabs + 1)
         End If
         .WriteValueLine("MinVal", Me.MinVal, inTabs + 1)
         .WriteValueLine("MaxVal", Me.MaxVal, inTabs + 1)
         If Me.IsComputed Then
            .WriteValueLine("DataSource", "Computed", inTabs + 1)
         End If
         .WriteValueLine("Desc", Me.Desc, inTabs + 1)
         .WriteNodeEnd("ObjParameter", inTabs)
      End With
   End Function
   ''' <summary>
   ''' Fields missing from the node keep their current values. Editable and Visible are assigned
   ''' from the text value, which VB converts to Boolean; this reader can set IsComputed but never
   ''' clears it.
   ''' </summary>
   Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                             ByVal inEndTag As String) As Boolean

      While Not inFile.EOF
         inFile.ReadNextLine()
         Select Case inFile.TagText
            Case "IDName"
               Me.IDName = inFile.ValString
            Case "Type"
               Me.ParamType = inFile.ValString
            Case "Label"
               Me.Label = inFile.ValString
            Case "Value"
               Me.Value = inFile.ValString
            Case "Units"
               Me.Units = inFile.ValString
            Case "Editable"
               Me.Editable = inFile.ValString
            Case "Visible"
               Me.Visible = inFile.ValString
            Case "MinVal"
               Me.MinVal = inFile.ValString
            Case "MaxVal"
               Me.MaxVal = inFile.ValString
            Case "DataType"
               Me.DataType = inFile.ValString
            Case "Desc"
               Me.Desc = inFile.ValString
            Case "DataSource"
               If inFile.ValString = "Computed" Then
                  Me.IsComputed = True
               End If
            ' Stops at the caller's end tag or at /ObjParameter.
            Case inEndTag, "/ObjParameter"
               Exit While
         End Select
      End While
   End Function
#End Region
End Structure


''' <summary>
''' A named, 1-based set of sObjParam entries, looked up by IDName without regard to case.
''' </summary>
Public Structure sObjParams
   'properties...
   Public IDName As String 'key for identifying the set of parameters
   Public Params() As sObjParam
   Public Tag As String 'added 20060110
   Public XMLTag As String 'added 20060608

   Public Sub New(ByVal inCount As Integer)
      ReDim Me.Params(inCount)
      Me.XMLTag = "ObjParameters"
   End Sub

   ''' <summary>
   ''' Getting returns the Value of the first parameter whose IDName is inID, or Nothing if none
   ''' matches or Params is Nothing. Setting stores the value as text on every match and does
   ''' nothing when none matches.
   ''' </summary>
   Default Public Property Parameter(ByVal inID As String) As Object
      Get
         If Me.Params Is Nothing Then Return Nothing
         Dim imax As Integer = Me.Params.GetUpperBound(0)
         Dim i As Integer
         For i = 1 To imax
            If Me.Params(i).IDName = inID Then
               Return Me.Params(i).Value
            End If
         Next
      End Get
      Set(ByVal value As Object)
         If Me.Params Is Nothing Then Exit Property
         Dim imax As Integer = Me.Params.GetUpperBound(0)
         Dim i As Integer
         For i = 1 To imax
            If Me.Params(i).IDName = inID Then
               Me.Params(i).Value = CType(value, String)
            End If
         Next
      End Set
   End Property
   'parameter names...
   Public Function ParamNames() As String()
      ' Slot 0 of the result is left empty so that each name has the same index as its parameter.
      Dim n As Integer = Me.Params.GetUpperBound(0)
      Dim strs(n) As String
      For i As Integer = 1 To n
         strs(i) = Me.Params(i).IDName
      Next
      Return strs
   End Function
   'duplicate this parameter set...
   Public Function Duplicate() As sObjParams
      With Me
         ' Copying Me carries over IDName, Tag and XMLTag. The ReDim that follows gives the copy
         ' its own array, because assignment alone would leave both structures pointing at one
         ' Params array.
         Dim arg As sObjParams = Me
         If .Params Is Nothing Then Return arg
         Dim aMax As Integer = .Params.GetUpperBound(0)
         ReDim arg.Params(aMax)
         For i As Integer = 1 To aMax
            arg.Params(i) = .Params(i).Duplicate()
         Next
         Return arg
      End With
   End Function
   'convert units of this parameters...
   Public Function ConvertUnits(ByVal inNewLengthUnit As String, _
                                ByVal inNewForceUnit As String, _
                                ByVal inNewTempUnit As String, _
                                Optional ByVal inApproxFactors As Boolean = False) _
                                                                   As FunctionResponse
      With Me
         If .Params Is Nothing Then Exit Function
         Dim aMax As Integer = .Params.GetUpperBound(0)
         For i As Integer = 1 To aMax
            .Params(i).ConvertUnits(inNewLengthUnit, inNewForceUnit, inNewTempUnit, inApproxFactors)
         Next
      End With
   End Function
#Region "Read/Write to XML"
   ''' <summary>
   ''' Nothing is written when Params is Nothing, and IDName is written only when it is not empty.
   ''' </summary>
   Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
      'write a multi-line xml node for the set of paramters.
      With Me
         If .Params Is Nothing Then Exit Function
         If Me.XMLTag = "" Then Me.XMLTag = "ObjParameters"
         Dim aMax As Integer = .Params.GetUpperBound(0)
         With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            If Me.IDName <> "" Then
               .WriteValueLine("IDName", Me.IDName, inTabs + 1)
            End If
            For i As Integer = 1 To aMax
               Me.Params(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(Me.XMLTag, inTabs)
         End With
      End With
   End Function

   Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                             ByVal inEndTag As String) As Boolean
      ' Starts with room for 100 parameters and, when full, grows to 100 beyond the current count.
      ' At the end tag the array is trimmed to the count.
      Dim nParams As Integer = 100
      ReDim Me.Params(nParams)
      nParams = 0
      While Not inFile.EOF
         inFile.ReadNextLine()
         Select Case inFile.TagText
            Case "IDName"
               Me.IDName = inFile.ValString
            Case "ObjParameter"
               nParams += 1
               If nParams > Me.Params.GetUpperBound(0) Then
                  ReDim Preserve Me.Params(nParams + 100)
               End If
               ' Editable and Visible are stored only when False, so both start as True.
               Me.Params(nParams).Editable = True
               Me.Params(nParams).Visible = True
               Me.Params(nParams).ReadFromXML(inFile, inEndTag)
            Case inEndTag, "/" & Me.XMLTag
               ReDim Preserve Me.Params(nParams)
               Exit While
         End Select
      End While
   End Function
#End Region
End Structure

''' <summary>
''' A point count, diameter and caption; Alive marks a real pattern.
''' </summary>
Public Structure sPointPattern
   Public NPoints As Integer
   Public Dia As Double
   Public Caption As String
   Public Alive As Boolean

   Public Sub New(ByVal inNPoints As Integer, ByVal inDia As Double, ByVal inCap As String)
      Me.NPoints = inNPoints
      Me.Dia = inDia
      Me.Caption = inCap
      Me.Alive = True
   End Sub

   ''' <summary>
   ''' Builds a placeholder with Alive False and every other field at its default.
   ''' </summary>
   Public Sub New(ByVal inDummy As Double)
      Me.Alive = False
   End Sub

   ''' <summary>
   ''' Missing keys give an empty caption, 0 points and a diameter of 1.
   ''' </summary>
   Public Function FromAttrPairList(ByVal inList() As String)
      Me.Caption = cXMLFile.FindStrAttrFromPairList(inList, "Cap", "")
      Me.NPoints = cXMLFile.FindIntAttrFromPairList(inList, "NP", 0)
      Me.Dia = cXMLFile.FindDblAttrFromPairList(inList, "Dia", 1.0)
      Me.Alive = True
   End Function
End Structure
