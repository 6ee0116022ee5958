Option Compare Text

#Region "EDSectionDesigs"
''' <summary>
''' A single reinforcement collection of line bars
''' </summary>
''' <remarks></remarks>
Public Structure sEDLineBars
    ''' <summary>
    ''' The bar designation name
    ''' </summary>
    ''' <remarks></remarks>
    Public Desig As String
    ''' <summary>
    ''' The spacing between bars
    ''' </summary>
    ''' <remarks></remarks>
    Public Spacing As Double
    ''' <summary>
    ''' The covering distance to the the first bar
    ''' </summary>
    ''' <remarks></remarks>
    Public Cover As Double

    Public Sub New(ByVal inDesig As String, _
                      ByVal inSpacing As Double, _
                      ByVal inCover As Double)
        Desig = inDesig
        Spacing = inSpacing
        Cover = inCover
    End Sub
    Public Sub New(ByVal inList() As String)
        Desig = cXMLFile.FindStrAttrFromPairList(inList, "Size", "")
        ' Missing Spacing or Cover attributes read as 0, and a missing Size gives an empty
        ' Desig. CDbl parses with the current culture, so the decimal separator in the file
        ' must match it, and non-numeric text throws.
        Spacing = CDbl(cXMLFile.FindStrAttrFromPairList(inList, "Spacing", "0"))
        Cover = CDbl(cXMLFile.FindStrAttrFromPairList(inList, "Cover", "0"))
    End Sub

End Structure

''' <summary>
''' A reinforcement collection of point bars
''' </summary>
''' <remarks></remarks>
Public Structure sEDPointBar
    ''' <summary>
    ''' The bar designation name
    ''' </summary>
    ''' <remarks></remarks>
    Public Desig As String

    Public Sub New(ByVal inDesig As String)
        Desig = inDesig
    End Sub
    Public Sub New(ByVal inList() As String)
        ' A missing Size attribute leaves Desig empty.
        Desig = cXMLFile.FindStrAttrFromPairList(inList, "Size", "")
    End Sub

End Structure

#End Region

''' <summary>
''' Structure to store an object based on information entered in a Section Designer Section
''' </summary>
''' <remarks>An object represented in the SDModeler as an Area, point, line, bar or tendon</remarks>
Public Structure sEDSDXSObject
    ''' <summary>
    ''' ID of the SD CrossSectionObject
    ''' </summary>
    ''' <remarks></remarks>
    Public SectObjID As String
    ''' <summary>
    ''' Object type: Area, Point, Rcbar, Line or Tendon
    ''' </summary>
    ''' <remarks></remarks>
    Public ObjectType As String

    ''' <summary>
    ''' Shape type (valid for Area and Rebar objects only)
    ''' </summary>
    ''' <remarks></remarks>
    Public ShapeType As ADIBeamSectionTypes
    ''' <summary>
    ''' Length of a Concrete Rectangle or Steel section depth
    ''' </summary>
    ''' <remarks></remarks>
    Public DimX As Double
    ''' <summary>
    ''' Width of a Concrete Rectangle or Steel section width
    ''' </summary>
    ''' <remarks></remarks>
    Public DimY As Double
    ''' <summary>
    ''' Diameter of a Circle area
    ''' </summary>
    ''' <remarks></remarks>
    Public DimD As Double
    ''' <summary>
    ''' Number of bars in a bar collection
    ''' </summary>
    ''' <remarks></remarks>
    Public NBars As Integer
    ''' <summary>
    ''' Number of rows of bars in a type 2 barlayout
    ''' </summary>
    ''' <remarks></remarks>
    Public NBarsX As Integer
    ''' <summary>
    ''' Number of bars in a bar collection
    ''' </summary>
    ''' <remarks></remarks>
    Public NBarsY As Integer
    ''' <summary>
    ''' The angle from the X-direction which reinforcement bars are laid
    ''' </summary>
    ''' <remarks></remarks>
    Public BarTheta As Double
    ''' <summary>
    ''' Cover depth to start of a bar collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Cover As Double
    ''' <summary>
    ''' Spacing between unspecified spaced bars in a bar collection
    ''' </summary>
    ''' <remarks></remarks>
    Public BarSpacing As Double
    ''' <summary>
    ''' Location of the object relative to the LocalRefPoint
    ''' </summary>
    ''' <remarks></remarks>
    Public RefPoint As sPoint3D
    ''' <summary>
    ''' Collection of sEDLineBars composing a Linear Bar Collection object
    ''' </summary>
    ''' <remarks>Valid only for Linear Bar Collection objects</remarks>
    Public LineBars() As sEDLineBars
    ''' <summary>
    ''' Collection of sEDPointBars composing a Point Bar Collection Object
    ''' </summary>
    ''' <remarks></remarks>
    Public PointBars() As sEDPointBar
    ''' <summary>
    ''' Size of bars located in the corners of the section
    ''' </summary>
    ''' <remarks></remarks>
    Public CornerBarSize As String
    ''' <summary>
    ''' Size of bars located on the edges of the section 
    ''' </summary>
    ''' <remarks></remarks>
    Public EdgeBarSize As String
    ''' <summary>
    ''' The area polygonal shape
    ''' </summary>
    ''' <remarks>Valid only for Area Objects</remarks>
    Public Area As sPolygon2D
    ''' <summary>
    ''' The location
    ''' </summary>
    ''' <remarks>Valid only for Point Objects</remarks>
    Public Point As sPoint2D
    ''' <summary>
    ''' The line object
    ''' </summary>
    ''' <remarks>Valid only for Line Objects</remarks>
    Public Line As sLine2D

    ''' <summary>
    ''' Reads the object until inEndTag. RefPoint is an X, Y, Z attribute line, each LineBar and
    ''' PointBar an attribute line of its bar collection, Point and Line attribute lines of their
    ''' coordinates, and Area a node of Point3D lines.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aVals() As Double
        Dim aNLine As Integer = 0, aNPoint As Integer = 0
        ReDim LineBars(0)
        ReDim PointBars(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "SectObjID" : SectObjID = inFile.ValString
                Case "ObjectType" : ObjectType = inFile.ValString
                Case "ShapeType"
                    Try
                        ShapeType = CType([Enum].Parse(GetType(ADIBeamSectionTypes), inFile.ValString), ADIBeamSectionTypes)
                    Catch ex As Exception
                        ShapeType = ADIBeamSectionTypes.Rectangular
                    End Try
                Case "DimX" : DimX = inFile.ValDouble
                Case "DimY" : DimY = inFile.ValDouble
                Case "DimD" : DimD = inFile.ValDouble
                Case "NBars" : NBars = inFile.ValInteger
                Case "NBarsX" : NBarsX = inFile.ValInteger
                Case "NBarsY" : NBarsY = inFile.ValInteger
                Case "BarTheta" : BarTheta = inFile.ValDouble
                Case "Cover" : Cover = inFile.ValDouble
                Case "BarSpacing" : BarSpacing = inFile.ValDouble
                Case "CornerBarSize" : CornerBarSize = inFile.ValString
                Case "EdgeBarSize" : EdgeBarSize = inFile.ValString
                Case "RefPoint"
                    aVals = inFile.AttributesDouble(",")
                    RefPoint.X = aVals(1)
                    RefPoint.Y = aVals(2)
                    RefPoint.Z = aVals(3)
                Case "LineBar"
                    aNLine += 1
                    ReDim Preserve LineBars(aNLine)
                    LineBars(aNLine) = New sEDLineBars(inFile.AttributesPairString(","))
                Case "PointBar"
                    aNPoint += 1
                    ReDim Preserve PointBars(aNPoint)
                    PointBars(aNPoint) = New sEDPointBar(inFile.AttributesPairString(","))
                Case "Point" : Point = New sPoint2D(inFile.AttributesDouble(","))
                Case "Line" : Line = New sLine2D(inFile.AttributesDouble(","))
                Case "Area" : Area = ReadAreaObjectFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Callouts for this object's bars that lie inside inPg (section coordinates): one call for the
    ''' object, a dot at each such bar, its text the bar count and designation.
    ''' </summary>
    Public Function GenerateRebarCallsInPlanWithinPolygon(ByVal inPg As sPolygon2D) As sLineDotCalls
        Dim outCalls As New sLineDotCalls(0)
        Dim aDesig As String = ""
        Dim aPts As sPoints2D = GetBarPointsWithinPolygon(inPg, aDesig)
        If aPts.Count > 0 Then
            Dim aCo As New sCallOut2D(aPts.Count.ToString & "-" & aDesig, aPts.Points(1).X, aPts.Points(1).Y, 6, 6)
            outCalls.Add(New sLineDotCall(aCo, aPts))
        End If
        Return outCalls
    End Function

    ''' <summary>
    ''' The same bars seen in the elevation of the wall quad inQuad: each a vertical line over the
    ''' quad's height, at its distance along the wall. The wall runs along inPg's longest edge,
    ''' which is measured from the polygon's first point along it; inPg reaches 3 beyond the quad at
    ''' each end, as GetRebarExtCallInElevationForDetQuad builds it. The callout stands at inYBar of
    ''' the quad's height.
    ''' </summary>
    Public Function GenerateRebarCallsInElevationWithinPlanPolygon(ByVal inPg As sPolygon2D, ByVal inQuad As sEDWallDetQuad, ByVal inYBar As Double) As sLineDotCalls
        Dim outCalls As New sLineDotCalls(0)
        Dim aDesig As String = ""
        Dim aPts As sPoints2D = GetBarPointsWithinPolygon(inPg, aDesig)
        If aPts.Count > 0 Then
            Dim aEdges As sLines2D = inPg.GetLines
            Dim aAxis As sLine2D = aEdges(1)
            For i As Integer = 2 To aEdges.Count
                If aEdges(i).Length > aAxis.Length Then aAxis = aEdges(i)
            Next i
            Dim aL As Double = aAxis.Length
            Dim aUX As Double = (aAxis.Pt2.X - aAxis.Pt1.X) / aL
            Dim aUY As Double = (aAxis.Pt2.Y - aAxis.Pt1.Y) / aL
            Dim aTMin As Double = Double.MaxValue
            For i As Integer = 1 To inPg.Points.Count
                aTMin = Math.Min(aTMin, (inPg.Points(i).X - aAxis.Pt1.X) * aUX + (inPg.Points(i).Y - aAxis.Pt1.Y) * aUY)
            Next i
            Dim aB As New sBounds2D(0)
            inQuad.Quad.UpdateBounds(aB)
            Dim aPls As New sPolyLines2D(0)
            Dim aX As Double, aX1 As Double
            For i As Integer = 1 To aPts.Count
                aX = aB.MinX - 3 + ((aPts.Points(i).X - aAxis.Pt1.X) * aUX + (aPts.Points(i).Y - aAxis.Pt1.Y) * aUY - aTMin)
                If i = 1 Then aX1 = aX
                aPls.Add(New sPolyLine2D(New sLine2D(aX, aB.MinY, aX, aB.MaxY)))
            Next i
            Dim aCo As New sCallOut2D(aPts.Count.ToString & "-" & aDesig, aX1, aB.MinY + inYBar * aB.Height, 6, 0)
            outCalls.Add(New sLineDotCall(aCo, aPls))
        End If
        Return outCalls
    End Function

    ''' <summary>
    ''' Where this object's bars are and which of them lie inside inPg: a rebar or point object has
    ''' one bar at Point; a line object has the bars of each LineBar along Line from its cover at
    ''' its spacing; an area object has NBarsX bars on its bottom and top faces and NBarsY on its
    ''' sides, Cover in from the area's bounds, corner bars CornerBarSize and the others
    ''' EdgeBarSize. outDesig is the designation of the first bar found.
    ''' </summary>
    Private Function GetBarPointsWithinPolygon(ByVal inPg As sPolygon2D, ByRef outDesig As String) As sPoints2D
        Dim aAll As New sPoints2D(0)
        Dim aPt As sPoint2D
        Select Case ObjectType
            Case "Rebar", "Rcbar", "Point"
                aPt = Point
                aPt.Tag = EdgeBarSize
                If PointBars IsNot Nothing AndAlso PointBars.GetUpperBound(0) > 0 Then aPt.Tag = PointBars(1).Desig
                aAll.Add(aPt)
            Case "Line"
                Dim aL As Double = Line.Length
                If LineBars IsNot Nothing And aL > 0 Then
                    For k As Integer = 1 To LineBars.GetUpperBound(0)
                        If LineBars(k).Spacing > 0 Then
                            Dim aD As Double = LineBars(k).Cover
                            Do While aD <= aL - LineBars(k).Cover
                                aPt = Line.GetPointAtDistanceFromP1(aD)
                                aPt.Tag = LineBars(k).Desig
                                aAll.Add(aPt)
                                aD += LineBars(k).Spacing
                            Loop
                        End If
                    Next k
                End If
            Case "Area"
                Dim aB As New sBounds2D(0)
                Area.UpdateBounds(aB)
                Dim aX1 As Double = aB.MinX + Cover, aX2 As Double = aB.MaxX - Cover
                Dim aY1 As Double = aB.MinY + Cover, aY2 As Double = aB.MaxY - Cover
                Dim aNX As Integer = Math.Max(NBarsX, 2), aNY As Integer = Math.Max(NBarsY, 2)
                For i As Integer = 1 To aNX
                    For Each aY As Double In New Double() {aY1, aY2}
                        aPt = New sPoint2D(aX1 + (aX2 - aX1) * (i - 1) / (aNX - 1), aY)
                        If i = 1 Or i = aNX Then aPt.Tag = CornerBarSize Else aPt.Tag = EdgeBarSize
                        aAll.Add(aPt)
                    Next
                Next i
                For j As Integer = 2 To aNY - 1
                    For Each aX As Double In New Double() {aX1, aX2}
                        aPt = New sPoint2D(aX, aY1 + (aY2 - aY1) * (j - 1) / (aNY - 1))
                        aPt.Tag = EdgeBarSize
                        aAll.Add(aPt)
                    Next
                Next j
        End Select
        Dim outPts As New sPoints2D(0)
        For i As Integer = 1 To aAll.Count
            aPt = aAll.Points(i)
            If inPg.CheckPointInside(aPt) Then
                If outDesig = "" Then outDesig = aPt.Tag
                aPt.Dia = cApp.RebarSet.Dia(aPt.Tag)
                outPts.Add(aPt)
            End If
        Next i
        Return outPts
    End Function

    Private Function ReadAreaObjectFromXML(ByVal inFile As cXMLFile, ByVal inEndTag As String) As sPolygon2D
        Dim Count As Integer = 10
        Dim outObject As sPolygon2D = New sPolygon2D(Count)
        ' Points are stored from index 1. The array grows to ten past the count when full and
        ' is trimmed to Count at the end tag. If the file ends first, the loop exits and the
        ' function returns a default sPolygon2D.
        Count = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Point3D"
                    Count += 1
                    If Count > outObject.Points.Count Then
                        ReDim Preserve outObject.Points.Points(Count + 10)
                    End If
                    ' Each Point3D tag is read as a comma-separated list of numbers and stored
                    ' as a 2D point.
                    outObject.Points.Item(Count) = New sPoint2D(inFile.AttributesDouble(","))

                Case inEndTag
                    ReDim Preserve outObject.Points.Points(Count)
                    Return outObject

            End Select
        Loop
    End Function

End Structure

''' <summary>
''' structure to hold everything in a Section Designer Section model
''' </summary>
''' <remarks></remarks>
Public Structure sEDSDSection
    ''' <summary>
    ''' The Local reference point for the model (Normally x=0, y=0, Z is the top of the Section Model) 
    ''' See Doc. on Section Design
    ''' </summary>
    ''' <remarks></remarks>
    Public LocalRefPoint As sPoint3D
    ''' <summary>
    ''' Number of X-Section Objects in the model
    ''' </summary>
    ''' <remarks></remarks>
    Public XSObjCount As Integer
    ''' <summary>
    ''' List of X-Section objects in the Model
    ''' </summary>
    ''' <remarks>Indexed 1-> XSObjCount</remarks>
    Public XSObjects() As sEDSDXSObject

    ''' <summary>
    ''' Updates a ModelX-Bounds structure based on the bounding extents of the Section
    ''' </summary>
    ''' <param name="inB"></param>
    ''' <remarks></remarks>
    Public Sub UpdateBounds(ByRef inB As sBounds2D)
    End Sub
    ''' <summary>
    ''' Reads the section until inEndTag: LocalRefPoint (an X, Y, Z attribute line) and its
    ''' EDSDXSObject nodes, which set XSObjCount.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aVals() As Double
        XSObjCount = 0
        ReDim XSObjects(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "LocalRefPoint"
                    aVals = inFile.AttributesDouble(",")
                    LocalRefPoint.X = aVals(1)
                    LocalRefPoint.Y = aVals(2)
                    LocalRefPoint.Z = aVals(3)
                Case "EDSDXSObject"
                    XSObjCount += 1
                    ReDim Preserve XSObjects(XSObjCount)
                    XSObjects(XSObjCount).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Generates the Rebar calls arrows for the section within the inpg structural member
    ''' </summary>
    ''' <param name="inPg">The polygon which encloses the Structural member</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateRebarCallsInPlanWithinPolygon(ByVal inPg As sPolygon2D) As sLineDotCalls

        Dim i As Integer
        Dim locCells As sLineDotCalls = New sLineDotCalls(0)

        ' The loop runs to XSObjCount rather than the array bound, so XSObjCount must not
        ' exceed the upper bound of XSObjects. Callouts are collected in XSObjects order.
        For i = 1 To Me.XSObjCount
            locCells.Add(XSObjects(i).GenerateRebarCallsInPlanWithinPolygon(inPg))
        Next
        Return locCells
    End Function

    Public Function GenerateRebarCallsInElevationWithinPlanPolygon(ByVal inPg As sPolygon2D, ByVal inQuad As sEDWallDetQuad, ByVal inYBar As Double) As sLineDotCalls
        Dim i As Integer
        Dim locCells As sLineDotCalls = New sLineDotCalls(0)

        ' This walks the objects like the plan version, passing inQuad and inYBar unchanged to
        ' each one.
        For i = 1 To Me.XSObjCount
            locCells.Add(XSObjects(i).GenerateRebarCallsInElevationWithinPlanPolygon(inPg, inQuad, inYBar))
        Next
        Return locCells
    End Function
End Structure

#Region "ED Wall Structures for Panels"
''' <summary>
''' Used to collect the start and end bars for showing in detailing
''' </summary>
''' <remarks></remarks>
Public Structure sEDWallObject
    ''' <summary>
    ''' The ModelID of the wall element (an IDGIndex in the model)
    ''' </summary>
    ''' <remarks></remarks>
    Public ModelID As Integer
    ''' <summary>
    ''' The name of the wall object in the model
    ''' </summary>
    ''' <remarks></remarks>
    Public IDName As String
    ''' <summary>
    ''' The area object
    ''' </summary>
    ''' <remarks></remarks>
    Public AreaObj As sEDAreaObj
    ''' <summary>
    ''' A line which represents the wall path
    ''' </summary>
    ''' <remarks></remarks>
    Public CLine As sLine2D
    ''' <summary>
    ''' The offset for the top  of the wall
    ''' </summary>
    ''' <remarks></remarks>
    Public ZOffset As Double
    ''' <summary>
    ''' Thhe wall height
    ''' </summary>
    ''' <remarks></remarks>
    Public Height As Double
    ''' <summary>
    ''' The StoryID for its current location
    ''' </summary>
    ''' <remarks></remarks>
    Public StoryID As Integer
    ''' <summary>
    ''' A tag for tagging specific sections
    ''' </summary>
    ''' <remarks></remarks>
    Public Tag As String

    ''' <summary>
    ''' Makes a duplicate copy of the wall
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Duplicate() As sEDWallObject
        ' Returning Me from a Structure hands back a field-by-field copy. Reference-type
        ' members inside it are shared with the original, not cloned.
        Return Me
    End Function

    ''' <summary>
    ''' Updates a bounds structure
    ''' </summary>
    ''' <param name="inBound"></param>
    ''' <remarks></remarks>
    Sub UpdateBounds3D(ByRef inBound As sBounds3D)
        Me.AreaObj.MidPlane.UpdateBounds3D(inBound, CoordinateTypes.Model)
    End Sub


    Property Thickness() As Double
        Get
            ' Thickness lives on AreaObj. GetConnectedList compares this value when deciding
            ' whether two walls join.
            Return Me.AreaObj.Thickness
        End Get
        Set(ByVal value As Double)
            Me.AreaObj.Thickness = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the wall's area until inEndTag (ids, story, thickness and mid-plane, as sEDAreaObj
    ''' reads them) and takes from the mid-plane its plan line (between the two points farthest
    ''' apart in plan), its base level and its height.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aB As New sBounds3D(0)
        Dim aPts As sGMPoints
        Dim aMax As Double = -1, aD As Double
        AreaObj.ReadFromXML(inFile, inEndTag)
        ModelID = AreaObj.ModelID
        IDName = AreaObj.IDName
        StoryID = AreaObj.StoryID
        AreaObj.MidPlane.UpdateBounds3D(aB, CoordinateTypes.Model)
        ZOffset = aB.MinZ
        Height = aB.MaxZ - aB.MinZ
        aPts = AreaObj.MidPlane.Points
        For i As Integer = 1 To aPts.Count
            For j As Integer = i + 1 To aPts.Count
                aD = (aPts(i).Model.X - aPts(j).Model.X) ^ 2 + (aPts(i).Model.Y - aPts(j).Model.Y) ^ 2
                If aD > aMax Then
                    aMax = aD
                    CLine = New sLine2D(aPts(i).Model.X, aPts(i).Model.Y, aPts(j).Model.X, aPts(j).Model.Y)
                End If
            Next j
        Next i
        Return True
    End Function

End Structure 'sEDWallObject

''' <summary>
''' A list of all wall objects in the model, either a specific name or a group or stories
''' </summary>
''' <remarks></remarks>
Public Structure sEDWallObjects
    Public IDName As String
    Public Items() As sEDWallObject
    ''' <summary>
    ''' The number of wall objects (indexed 1-> Count)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Gets or sets a wall object
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Item(ByVal Index As Integer) As sEDWallObject
        Get
            If Index >= 0 And Index <= Me.Count() Then
                ' sEDWallObject is a Structure, so this returns a copy. Change a wall through
                ' Items(i) for the change to stick.
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sEDWallObject)
            If Index >= 0 And Index <= Me.Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a new wall segment to the list
    ''' </summary>
    ''' <param name="inObj"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObj As sEDWallObject)
        Dim i As Integer = Me.Count() + 1
        ReDim Preserve Me.Items(i)
        Me.Items(i) = inObj
    End Sub

    ''' <summary>
    ''' Adds additional wall segments to the list
    ''' </summary>
    ''' <param name="inObjs"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObjs As sEDWallObjects)
        Dim i As Integer
        Dim iAdd As Integer = inObjs.Count()
        Dim iStart As Integer = Me.Count()
        ReDim Preserve Me.Items(iStart + iAdd)
        For i = 1 To iAdd
            Me.Items(iStart + i) = inObjs.Item(i)
        Next
    End Sub

    ''' <summary>
    ''' Returns the Connected List of IDs, given it has a object ID list and the current index in the list
    ''' </summary>
    ''' <param name="inObjList">The list of object IDs</param>
    ''' <param name="inConList">The growing connected list, created recursively</param>
    ''' <param name="inID">The current element in the ObjList</param>
    ''' <param name="isJoined">An array for marking the index in the ObjList that has already been added</param>
    ''' <param name="inCheckPlane">True if the planed.o.f. match is checked before allowing two planar members to be consider a match</param>
    ''' <remarks>The path list is constructed recursively. When invoking from the main code, intialize inConList to be ""</remarks>
    Private Function GetConnectedList(ByVal inObjList() As Integer, _
                               ByRef inConList As String, _
                               ByVal inID As Integer, _
                               ByRef isJoined() As Boolean, _
                               ByVal inCheckPlane As Boolean) As FunctionResponse
        ' nMbr comes from isJoined, so isJoined and inObjList must share the same upper bound.
        Dim nMbr As Integer = UBound(isJoined)
        Dim i, j, iMatch As Integer
        Dim pt As sGMPoint

        'find which end of the member is connected to the last member
        Dim eID As Integer = inObjList(inID)
        ' inID and the isJoined indices are positions in inObjList, while eID and iMatch are
        ' indices into Items. inConList receives the Items indices, not the positions.
        Dim colPts As sGMPoints = Me.Items(eID).AreaObj.MidPlane.Points
        Dim nPts As Integer = colPts.Count
        ' A plane needs three points. A wall whose mid-plane has two points or fewer joins
        ' nothing and ends the search on this branch.
        If nPts > 2 Then
            'Create a plane for the curId test
            'we only do this when there is more than two points.
            pt = colPts(1)
            Dim mPlane As sPlane = New sPlane(pt.Model, colPts(2).Model, colPts(3).Model)

            For i = 1 To nMbr
                If Not isJoined(i) Then
                    Dim anyFound As Boolean = False
                    iMatch = inObjList(i)
                    'don't use midpt() data because distances to the ends are important
                    'and not half those distances
                    If Math.Abs(Me.Items(eID).Thickness - Me.Items(iMatch).Thickness) <= 1.0 Then
                        Dim pts As sGMPoints = Me.Items(iMatch).AreaObj.MidPlane.Points
                        'cycle through all the points of the source and match to the 
                        Dim nPts2 As Integer = pts.Count()
                        For j = 1 To nPts
                            For k = 1 To nPts2
                                ' One shared mid-plane point within Tol.PointMerge is enough
                                ' to connect two walls. Their edges need not coincide along
                                ' their length.
                                If Not anyFound AndAlso colPts(j).CheckOnPoint(pts(k), Tol.PointMerge) Then

                                    ' With inCheckPlane set, the planes through the first
                                    ' three points of each wall must match. A candidate with
                                    ' two points or fewer joins on the shared point alone.
                                    If inCheckPlane And nPts2 > 2 Then

                                        Dim mPlane2 As sPlane = New sPlane(pts(1).Model, _
                                                                           pts(2).Model, _
                                                                           pts(3).Model)

                                        If CompareObjectsMatch(mPlane, mPlane2, False) Then
                                            inConList = inConList & " " & Str(iMatch)
                                            isJoined(i) = True
                                            ' Recursion follows each new wall before this loop
                                            ' resumes, and walls it marks in isJoined are
                                            ' skipped here when the outer loop reaches them. The
                                            ' list is therefore built in depth-first order.
                                            Call GetConnectedList(inObjList, inConList, i, isJoined, inCheckPlane)
                                            anyFound = True
                                        End If
                                    Else
                                        inConList = inConList & " " & Str(iMatch)
                                        isJoined(i) = True
                                        Call GetConnectedList(inObjList, inConList, i, isJoined, inCheckPlane)
                                        anyFound = True
                                    End If


                                End If
                            Next
                        Next
                    End If

                End If
            Next 'i
        End If 'nPts>2

    End Function
    ''' <summary>
    ''' Makes the wall panels. On each story, walls that share a point, lie in one plane and are
    ''' about as thick (see GetConnectedList) form one panel, sized from its walls. Panels are
    ''' numbered in the order of their first wall.
    ''' </summary>
    Public Function GenerateWallPanels() As sEDWallPanels
        Dim outPanels As New sEDWallPanels(0)
        Dim n As Integer = Me.Count()
        Dim isUsed(n) As Boolean
        Dim i, j, k, m As Integer
        For i = 1 To n
            If Not isUsed(i) Then
                Dim aStory As Integer = Me.Items(i).StoryID
                Dim aList(0) As Integer
                Dim aCnt As Integer = 0
                For j = i To n
                    If Not isUsed(j) AndAlso Me.Items(j).StoryID = aStory Then
                        aCnt += 1
                        ReDim Preserve aList(aCnt)
                        aList(aCnt) = j
                        isUsed(j) = True
                    End If
                Next j
                Dim isJoined(aCnt) As Boolean
                For k = 1 To aCnt
                    If Not isJoined(k) Then
                        isJoined(k) = True
                        Dim aConList As String = Str(aList(k))
                        Call GetConnectedList(aList, aConList, k, isJoined, True)
                        Dim aIDs() As Integer = ParseListToArray(aConList)
                        Dim aPanel As New sEDWallPanel("", aStory)
                        For m = 1 To UBound(aIDs)
                            aPanel.WallObjects.Add(Me.Items(aIDs(m)))
                        Next m
                        aPanel.GenerateSize()
                        outPanels.Add(aPanel)
                    End If
                Next k
            End If
        Next i
        n = outPanels.Count()
        For i = 1 To n
            outPanels.Items(i).IDName = FormatSeqNumber("", i, n)
        Next i
        Return outPanels
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Items starts with slots 0 to 10 and grows to ten past the count when full. Only the
        ' end tag trims it, so the collection must be closed by inEndTag for Count() to equal
        ' the number of walls read.
        Dim Count As Integer = 10
        ReDim Me.Items(Count)
        Count = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "EDWallObject"
                    Count = Count + 1
                    If Count > Me.Items.GetUpperBound(0) Then
                        ReDim Preserve Me.Items(Count + 10)
                    End If
                    ' Calling ReadFromXML on the array element fills the stored wall in place.
                    Me.Items(Count).ReadFromXML(inFile, inFile.TagTextEnd)

                Case inEndTag
                    ReDim Preserve Me.Items(Count)
                    Return True
            End Select
        Loop
    End Function


End Structure 'sEDWallObjects


''' <summary>
''' Used to store and item and its edge 1 or 2
''' </summary>
''' <remarks></remarks>
Public Structure sEDWallPanelEdge
    Public EdgeType As WallPanelEdgeTypes
    Public PanelID As String
    Public CLine As sLine2D
    Public Thickness As Double
    Public TOffset As Double

    Public Sub New(ByVal inType As WallPanelEdgeTypes, _
                    ByVal inID As String, _
                    ByVal inCL As sLine2D, _
                    ByVal inT As Double, _
                    ByVal inOffSet As Double)
        EdgeType = inType
        PanelID = inID
        CLine = inCL
        Thickness = inT
        TOffset = inOffSet
    End Sub

End Structure 'sEDWallPanelEdge

''' <summary>
''' Collects the walls closest to a given point
''' </summary>
Public Structure sEDWallPanelEdges
    Public Items() As sEDWallPanelEdge
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
        ' Only slots 1 to inCount start as Closed, and slot 0 keeps the default EdgeType.
        For i = 1 To inCount
            Items(i).EdgeType = WallPanelEdgeTypes.Closed
        Next
    End Sub

    ''' <summary>
    ''' Return the number of Edges (0 or 2 by design)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Get or set the Edge
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Item(ByVal Index As WallEdgeLocations) As sEDWallPanelEdge
        Get
            ' Index is a WallEdgeLocations value used directly as the array index.
            If Index >= 0 And Index <= Me.Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sEDWallPanelEdge)
            If Index >= 0 And Index <= Me.Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds an edge (0,1 by design)
    ''' </summary>
    ''' <param name="inObj"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObj As sEDWallPanelEdge)
        ' Add appends after the last slot. After New(2), a new edge goes to slot 3 and the two
        ' preset edges remain.
        Dim i As Integer = Me.Count() + 1
        ReDim Preserve Me.Items(i)
        Me.Items(i) = inObj
    End Sub

End Structure 'sEDWallPanelEdges


''' <summary>
''' Data to hold the wall Cross Locations and distaince
''' </summary>
''' <remarks></remarks>
Public Structure sEDWallPanelCross
    Public PanelID As String
    Public CLine As sLine2D
    Public Thickness As Double
    Public MinZ As Double
    Public MaxZ As Double
    Public DistX As Double

    Public Sub New(ByVal inID As String, _
                    ByVal inCL As sLine2D, _
                    ByVal inT As Double, _
                    ByVal inZ1 As Double, _
                    ByVal inZ2 As Double, _
                    ByVal inDist As Double)
        PanelID = inID
        CLine = inCL
        Thickness = inT
        MinZ = inZ1
        MaxZ = inZ2
        DistX = inDist
    End Sub
End Structure

''' <summary>
''' Collection of Wall Panel Crossings
''' </summary>
''' <remarks></remarks>
Public Structure sEDWallPanelCrossings
    Public Items() As sEDWallPanelCross
    Public Sub New(ByVal inCount As Integer)
        ' Slots 0 to inCount start at default values, and Add appends after them.
        ReDim Items(inCount)
    End Sub

    ''' <summary>
    ''' Returns the number of crossings (counting from 1)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Count() As Integer
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Gets or sets the crossing
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Property Item(ByVal Index As Integer) As sEDWallPanelCross
        Get
            If Index >= 0 And Index <= Me.Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sEDWallPanelCross)
            If Index >= 0 And Index <= Me.Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a crossing
    ''' </summary>
    ''' <param name="inObj"></param>
    ''' <remarks></remarks>
    Sub Add(ByVal inObj As sEDWallPanelCross)
        Dim i As Integer = Me.Count() + 1
        ReDim Preserve Me.Items(i)
        Me.Items(i) = inObj
    End Sub

End Structure 'sEDWallPanelCrossings
#End Region
