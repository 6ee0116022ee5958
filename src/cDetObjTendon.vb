' Builds detailing views and a 3D mesh for one tendon that belongs to a slab. Setting
' SDTendonObject on an object marked ToBeDetailed stores the tendon data and defines two base
' views. GenerateNewView then draws either a developed elevation or a table of curve points from
' that data. The elevation also needs the slab in mySlab to draw its thickness profile. The slab
' is saved to XML by its ID alone and found again by that ID when read back. GenerateRebarCage
' builds the tendon curve and its end solids into the mesh once. Text comparison mode makes the
' XML tag matching case-insensitive.
Option Compare Text

Public Class cDetObjTendon
    Inherits cDetailedObject

    ''' <summary>
    ''' Tendon data behind every view and the 3D mesh. It is only assigned through SDTendonObject or
    ''' ReadLocalObjectsFromXML.
    ''' </summary>
    Private mySDObj As sSDTendon

    ''' <summary>
    ''' Slab whose thickness profile is drawn under the tendon. GetXSProfile converts it to
    ''' cDetObjSlabRC, so it must hold that type.
    ''' </summary>
    Private mySlab As cDetailedObject

#Region "Public Interface"

    ' Create and initiate the class...
    Public Sub New()
        MyBase.New()
        Me.XMLTag = "DetObjTendon"
        ClassName = "DetObjTendon"
        Me.MemberType = MemberTypes.Tendon
    End Sub

    ''' <summary>
    ''' A tendon named inIDName in the slab inSlab, whose thickness profile its elevation shows.
    ''' </summary>
    Public Sub New(ByVal inIDName As String, ByVal inType As MemberTypes, ByVal inSlab As cDetailedObject)
        ' Chains to the default constructor first, then replaces its Tendon member type with
        ' inType.
        Me.New()
        IDName = inIDName
        Me.MemberType = inType
        mySlab = inSlab
    End Sub

    Public Property SDTendonObject() As sSDTendon
        Get
            SDTendonObject = mySDObj
        End Get
        Set(ByVal value As sSDTendon)

            ' Ignored when the object is not to be detailed, so mySDObj keeps its previous value.
            ' Caption must be copied before DefineDefaultViews, which builds the view names from
            ' it.
            If ToBeDetailed Then
                mySDObj = value
                Caption = mySDObj.Caption
                DefineDefaultViews()
                IsDetailed = True
                IsMaster = True
            End If

        End Set
    End Property

#End Region

#Region "Detailing functions"

    ''' <summary>
    ''' Replaces any existing base views with the elevation and the curve-points table. The
    ''' elevation gets page scale ScaleX / 5 (for example 50 gives 10), and the table gets 1 and 1.
    ''' </summary>
    Private Sub DefineDefaultViews()
        Dim XScale, XPageScale As Double
        Dim XSScale As Double
        Dim NoOfXSs As Integer
        Dim ViewCaption As String
        Dim Drg As New sLine3D
        Dim Ins As New sPoint3D
        Dim Bounds As New sBounds3D(0)

        XScale = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        XPageScale = XScale / 5
        NoOfXSs = cAppDet.PrefMain.Memb.BeamRC.DefScales.NoOfXS
        XSScale = 1

        ViewCaption = Caption

        Dim NoOfViews = BaseViews.Count
        BaseViews.Clear()

        ' Add the required views...

        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Tendon-" & ViewCaption & ":Developed Elevation", _
            MemberDetViewTypes.ElvationTendonCurve, XScale, XPageScale, Bounds, Drg, Ins, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Tendon-" & ViewCaption & ":Curve Points", _
            MemberDetViewTypes.TendonCurvePointsTable, 1, 1, Bounds, Drg, Ins, "")

        ' Links the newly added views back to this object after both are in the list.
        myBaseViews.SetDetObject(Me)

    End Sub

#End Region

#Region "View Examination"

    Public Overrides Function PlaneBounds() As sBounds2D

        Dim LocalBounds As New sBounds2D(0)

        Return LocalBounds

    End Function

    Public Overrides Function Bounds() As sBounds3D

    End Function

#End Region

#Region "View Generation"

    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse

        ' Only the two view types created in DefineDefaultViews are drawn. Any other type is
        ' skipped, and OK is still returned.
        Select Case inView.ViewType

            Case MemberDetViewTypes.ElvationTendonCurve
                GenerateElevationView(inView)

            Case MemberDetViewTypes.TendonCurvePointsTable
                GenerateCurvePointsView(inView)

        End Select

        Return FunctionResponse.OK

    End Function

    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse

        If (inView.IDTag <> "") Then
        End If

        Dim ScaleX, ScaleY As Double

        ScaleX = inView.ScaleX
        ScaleY = inView.ScaleY

        Dim TextHeight As Double
        Dim XSView As sView2D
        Dim Vw As New sView2D("Test") ' Tmp view
        Dim Symbol1 As sSymbol2D
        Dim Symbol2 As sSymbol2D

        Dim Bounds As New sBounds2D(0)

        ' Base elevation from the tendon data. Its first polyline is used below as the tendon
        ' centre line.
        XSView = mySDObj.GenerateElevationView(1, 1)

        Dim Profile As sSDSlabThicknessProfile
        ' Slab thickness profile developed along the tendon's plan line, so its X runs along the
        ' same developed length as the elevation.
        Profile = GetXSProfile(mySDObj.CLPlan)

        Dim I As Integer
        Dim XOrd, YOrd As Double
        Dim textX As sTextBox
        Dim X As Double
        Dim Pt As sPoint2D
        Dim AnnoCaption As String

        Dim J As Integer
        Dim textY As sTextBox
        Dim Y As Double
        Dim Line As sLine2D
        Dim PText As sPoint2D
        Dim YCaption As String
        Dim YDispVal As Double

        ' Change display tags of slab...
        For I = 1 To Profile.Polygons.Count
            Profile.Polygons.Polygons(I).DispTag = RCDetViewItems.SlabXS.ToString
        Next
        ' Bounds grows to cover the slab polygons. The X labels are then placed 2 above its top
        ' and the level labels 2 below its bottom.
        Profile.Polygons.UpdateBounds(Bounds)
        XSView.Areas.Add(Profile.Polygons)

        ' Getting beam centre line...
        Dim CLPoints As sPoints2D
        CLPoints = XSView.Plines.Item(1).Points

        ' Merges near-coincident centre-line points with tolerance 12 before labelling each
        ' station.
        CLPoints.RemoveDuplicates(12.0)

        YOrd = Bounds.MaxY + 2

        ' Add the slab cl plines...
        ' Start with X
        For I = 1 To CLPoints.Count
            ' Each station X is written rotated 90 degrees in a row above the slab.
            X = CLPoints.Item(I).X

            Pt = New sPoint2D(X, YOrd)

            AnnoCaption = cApp.WorkUnits.ConvertUnitAndFormatNumber(X, DataTypes.Length)
            textX = New sTextBox(AnnoCaption, Pt, 90)
            textX.DisplayTag = RCDetViewItems.TendonEleCordX.ToString
            XSView.Annotations.Add(textX)

        Next

        ' Add the slab cl z values
        YOrd = Bounds.MinY - 2
        ' Start with X
        For J = 1 To CLPoints.Count


            X = CLPoints.Item(J).X
            ' Levels are given relative to the datum. A point at Y 150 with DatumOffset 100 is
            ' labelled 50.
            Y = CLPoints.Item(J).Y - mySDObj.DatumOffset

            Pt = New sPoint2D(X, YOrd)

            YDispVal = Y

            YCaption = cApp.WorkUnits.ConvertUnitAndFormatNumber(YDispVal, DataTypes.XSSize)
            textY = New sTextBox(YCaption, Pt, 90)
            textY.DisplayTag = RCDetViewItems.TendonEleCordy.ToString
            XSView.Annotations.Add(textY)

            ' Outer boundary of the slab at rc cover and suppkemental reinforcement line..
            Line = New sLine2D(X, mySDObj.DatumOffset, X, CLPoints.Item(J).Y)
            Line.DispTag = RCDetViewItems.SlabOL.ToString
            XSView.Lines.Add(Line)
        Next
        Line = New sLine2D(0, YOrd - 6, 1, YOrd - 6)
        Line.DispTag = RCDetViewItems.Ghost.ToString
        XSView.Lines.Add(Line)

        ' Grid line representing the datum...
        Line = New sLine2D(CLPoints.Item(1).X - 12, mySDObj.DatumOffset, CLPoints.Item(CLPoints.Count).X + 12, mySDObj.DatumOffset)
        Line.DispTag = RCDetViewItems.GridLine.ToString
        XSView.Lines.Add(Line)


        ' Vw gathers the elevation and the end symbols, then is finalized as one view.
        Vw.Add(XSView)

        Dim TotalDevLength As Double
        Dim Count As Integer

        ' Draw the end...

        Count = CLPoints.Count

        Symbol1 = New sSymbol2D
        Symbol2 = New sSymbol2D

        Dim A As sLine2D

        ' The start symbol is aligned on the first segment, from point 1 towards point 2. End
        ' types other than Anchor or Jack keep the empty symbol created above.
        Select Case mySDObj.StartType
            Case DetTendonEndTypes.Anchor
                A = New sLine2D(CLPoints.Item(1), CLPoints.Item(2))
                Symbol1 = New sSymbol2D(Symbol2DTypes.Anchor, "", A)



            Case DetTendonEndTypes.Jack
                A = New sLine2D(CLPoints.Item(1), CLPoints.Item(2))
                Symbol1 = New sSymbol2D(Symbol2DTypes.Jack, "", A)


        End Select

        Select Case mySDObj.EndType
            Case DetTendonEndTypes.Anchor
                ' The end symbol is aligned on the last segment, reversed from the last point
                ' towards the one before it, so it also points into the tendon.
                A = New sLine2D(CLPoints.Item(Count), CLPoints.Item(Count - 1))
                Symbol2 = New sSymbol2D(Symbol2DTypes.Anchor, "", A)

            Case DetTendonEndTypes.Jack
                A = New sLine2D(CLPoints.Item(Count), CLPoints.Item(Count - 1))
                Symbol2 = New sSymbol2D(Symbol2DTypes.Jack, "", A)

        End Select


        Symbol1.DisplayTag = RCDetViewItems.TendonEnds.ToString
        Symbol2.DisplayTag = RCDetViewItems.TendonEnds.ToString
        Symbol1.ScaleY = 1.25
        Symbol2.ScaleY = 1.25
        Vw.Annotations.Add(Symbol1)
        Vw.Annotations.Add(Symbol2)

        Vw.FinalizeView()
        Vw.Scale(1, 1)
        Vw.Caption.MainText = inView.Caption
        Vw.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        ' The view is marked as generated only after everything is built, and View2D is replaced.
        inView.IsGenerated = True
        inView.View2D = Vw

    End Function

    Private Function GetXSProfile(ByVal inPL As sPolyLine2D) As sSDSlabThicknessProfile
        Dim I As Integer
        Dim NoOfPoints As Integer
        Dim TotalLen, Offset As Double
        Dim dProfile As sSDSlabThicknessProfile
        Dim myObj As cDetObjSlabRC
        Dim dObj As sSDObject
        Dim Line As sLine2D
        Dim TmpProfile As sSDSlabThicknessProfile
        Dim mySDObj As sSDSlabObject

        ' Get the slab object details...
        myObj = mySlab
        mySDObj = myObj.SDSlabObject

        ' Get all the polylines...
        inPL.RemoveIntermediatePoints()
        NoOfPoints = inPL.Points.Count

        ' Start offset
        TotalLen = 0

        I = 1
        ' Each segment's section profile is shifted right by the length already covered, so the
        ' profiles sit end to end. Segments 10 and 15 long are placed at offsets 0 and 10,
        ' developing 25 in total.
        While I < NoOfPoints
            Line = New sLine2D(inPL.Points.Item(I), inPL.Points.Item(I + 1))
            TmpProfile = mySDObj.GetSlabSectionThicknessProfile(Line, True, False, False, False)
            TmpProfile.Move(TotalLen, 0) ' Move it to it's location

            dProfile.Add(TmpProfile)

            TotalLen = TotalLen + Line.Length
            I = I + 1
        End While

        GetXSProfile = dProfile
    End Function

    Private Function GenerateCurvePointsView(ByVal inView As cDetBaseView) As FunctionResponse


        Dim XSView As New sView2D(inView.Caption)


        Dim PL As sPolyLine2D
        Dim NoOfPts As Integer

        ' Uses the same elevation polyline as the drawing, so the table rows match its points.
        PL = mySDObj.GenerateElevationPline(1, 1)

        NoOfPts = PL.Points.Count

        '---------------------------Curve Points Table

        '---------- Making Tables
        Dim CurvePointstable As cGrEntTable
        Dim j As Integer
        Dim NoOfCols As Integer
        Dim NoOfRows As Integer
        Dim BarTableHeight As Double
        Dim availableHeight As Double
        ' One more than the point count (the header row), and at least 2. It sets the table
        ' height: 20 points give 21 * 0.23 + 0.5 = 5.33.
        NoOfCols = NoOfPts + 1
        If (NoOfCols = 1) Then
            NoOfCols = 2
        End If
        NoOfRows = 3
        BarTableHeight = (NoOfCols * 0.23) + 0.5
        ' Drawing net height less 3 is the most one table may take before it is split.
        availableHeight = (cAppDet.PrefMain.Drg.Setup.GetNetHeight() - 3)
        Dim headerHeight As Double = 3

        Dim SpanLengthSymb = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, True)
        Dim UnitSelfWeightLabel = cApp.WorkUnits.UnitLabel(DataTypes.BOQWPerL, True)
        Dim TotalSelfWeightLabel = cApp.WorkUnits.UnitLabel(DataTypes.BOQWeight, True)

        ' Three columns are defined below, and rows are filled from the header onwards.
        CurvePointstable = New cGrEntTable(0, 0, headerHeight, BarTableHeight, NoOfCols, NoOfRows, True, True, True, "1111", False)
        CurvePointstable.HeaderLines = 1
        Dim i As Integer
        i = 1
        With CurvePointstable
            .UseAllCapText = False
            .Caption = inView.Caption
            .BorderFormat = New sDrawProperties(Color.Black, 2)
            .DefineColumn(1, 0.7, "Sr. No", HorAlignTypes.Mid)
            .DefineColumn(2, 1, "Distance-X", HorAlignTypes.Left)
            .DefineColumn(3, 1, "Level", HorAlignTypes.Left)
            .DefineRow(i, 1.25, VerAlignTypes.Mid,
                    "Sr. No.",
                    "Distance-X",
                    "Level")
            .SetRowFormat(i, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)
            With cAppDet.DetActivation.DetStandards
                Dim j1 As Integer
                For j1 = 1 To NoOfPts
                    Dim X, Y As Double
                    Dim Xtext, YText As String
                    X = PL.Points.Item(j1).X
                    Xtext = cApp.WorkUnits.ConvertUnitAndFormatNumber(X, DataTypes.Length)
                    ' Levels are relative to the datum, as in the elevation labels.
                    Y = PL.Points.Item(j1).Y - mySDObj.DatumOffset
                    YText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Y, DataTypes.XSSize)
                    ' Row 1 is the header, so point j1 goes in row j1 + 1, with its number in the
                    ' first cell.
                    CurvePointstable.DefineRow(j1 + 1, 0.5, VerAlignTypes.Mid, j1, Xtext, YText)
                Next
            End With
        End With

        ' The table carries the caption itself, so the view caption is hidden.
        XSView.Caption.Visible = False

        If (BarTableHeight > availableHeight) Then
            Dim textTableL As sTextTable
            Dim noOfTablesL As Integer
            Dim bartables As sTextTables
            Dim T As Integer
            textTableL = CurvePointstable.TextTable

            ' Splits into the ceiling of height over available height. For example, 5.33 over 2.5
            ' gives 2.13, so 3 tables.
            noOfTablesL = System.Math.Ceiling(BarTableHeight / availableHeight)
            bartables = textTableL.SplitEqually(noOfTablesL)
            Dim K As Integer
            For K = 1 To bartables.Count
                ' Puts each split table (headerHeight + 0.5) = 3.5 further right than the one
                ' before, side by side.
                bartables.Tables(K).TransLocal.Dx = (K - 1) * (headerHeight + 0.5)
                bartables.Tables(K).Border.X1 = (K - 1) * (headerHeight + 0.5)
                XSView.Tables.Add(bartables.Tables(K))
            Next
        Else
            XSView.Tables.Add(CurvePointstable.TextTable)
        End If
        XSView.UpdateEntitiesList()
        XSView.ComputeBounds()
        inView.View2D = XSView

    End Function

#End Region

#Region "XML Data Handle"

    Protected Overrides Sub WriteLocalObjectsToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
        Dim MyFile As cXMLFile

        MyFile = inFile

        ' Only the slab's IDName is stored. Reading it back looks the slab up again by that ID.
        If (mySlab IsNot Nothing) Then
            MyFile.WriteValueLine("SlabID", mySlab.IDName, inTabs)
        End If

        ' Tendon data is nested under the SDTendon tag, which ReadLocalObjectsFromXML dispatches
        ' on.
        mySDObj.WriteToXML(inFile, inTabs, "SDTendon")

        MyFile = Nothing

    End Sub

    Protected Overrides Sub ReadLocalObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)

        Dim endDetails As Boolean
        Dim TagText As String
        Dim TmpSlabID As String
        Dim MyDetSubModel As cDetSubModelSlabs
        Dim MyDetSlab As cDetObjSlabRC


        Dim IsSucc As Boolean

        ' Reads line by line until the end tag or end of file. Unknown tags are skipped.
        Do While Not inFile.EOF
            logMsg("Reading Next line")
            inFile.ReadNextLine()

            TagText = inFile.TagText
            Select Case TagText

                Case "SlabID"
                    TmpSlabID = ""
                    Try
                        TmpSlabID = inFile.ValString()

                        ' The slab is looked up in the Slabs sub-model, so slabs must be loaded
                        ' before tendons for the link to resolve. If it is not found, or the
                        ' lookup throws, mySlab stays as it was.
                        MyDetSubModel = cAppDet.DetModel(DetModelTypes.Slabs)
                        MyDetSlab = MyDetSubModel.DetObjects.FindByIDName(TmpSlabID)
                        If MyDetSlab IsNot Nothing Then
                            mySlab = MyDetSlab
                        End If
                    Catch ex As Exception

                    End Try

                Case "SDTendon"

                    ' Hands the stream to the tendon data, with the current tag's end tag as its
                    ' stop marker.
                    mySDObj.ReadFromXML(inFile, inFile.TagTextEnd)

                ' Listed after the literal tags, so SlabID and SDTendon win if inEndTag matches
                ' one of them.
                Case inEndTag
                    If (ToBeDetailed = True) Then

                        Me.MemberType = MemberTypes.Tendon
                    End If

                    ' Rebars are flagged as not generated after every load.
                    IsRebarGenerated = False
                    Exit Do

            End Select

        Loop

    End Sub

#End Region

    ''' <summary>
    ''' Traces a step of reading the tendon to the debug output.
    ''' </summary>
    Private Sub logMsg(ByVal inMsg As String)
        System.Diagnostics.Debug.WriteLine(XMLTag & ": " & inMsg)
    End Sub

#Region "Get Graphic Entity"
    ''' <summary>
    ''' Both getters read myMeshGlobal, whereas Generate3DView writes myMeshLocal and then calls
    ''' Transform.
    ''' </summary>
    Public Overrides Function GetRebarCage() As sRebarPlines3D
        GetRebarCage = myMeshGlobal.Rebars
    End Function

    Public Overrides Function GetConcreteSurfaces() As sGMAreas
        GetConcreteSurfaces = myMeshGlobal.Quads
    End Function

    Public Overrides Function GenerateRebarCage() As FunctionResponse

        ' The mesh is built once. myHas3DView is set at the end of Generate3DView, so later calls
        ' do nothing.
        If Not myHas3DView Then
            Call Generate3DView()
            IsDetailed = True
            IsRebarGenerated = True
        End If

    End Function

    Private Function Generate3DView() As FunctionResponse
        Dim XSView As sView2D
        Dim PL As sPolyLine2D
        Dim StartPT As sPoint3D
        Dim RC3D As sRebarPlines3D
        Dim MembShape As sGMAreas
        Dim AdjustFactor As Double
        Dim A1, A2 As sLine2D
        Dim StartAngle As Double
        Dim CCAreas As sGMAreas

        myMeshLocal.Initialize()

        RC3D = New sRebarPlines3D(1)

        AdjustFactor = my3DModelScale
        ' A factor of 1.25 on the curve is also used as the bar diameter a few lines below.
        mySDObj.Curve3D.Factor = 1.25 ' Rebar thickness
        RC3D.Items(1).PLine = mySDObj.Curve3D
        RC3D.Items(1).MembType = Rebar3DMemberType.Tendon
        ReDim RC3D.Items(1).ModelMembID(1)
        ' CType from String to Integer throws unless IDName is numeric text.
        RC3D.Items(1).ModelMembID(1) = CType(mySDObj.ModelID, Integer)
        RC3D.Items(1).DetMembID = CType(mySDObj.IDName, Integer)
        RC3D.Items(1).Dia = RC3D.Items(1).PLine.Factor
        RC3D.Items(1).ModelMembIDCount = 1

        ' Only the tendon polyline is scaled by the model scale here.
        RC3D.Scale(AdjustFactor, AdjustFactor, AdjustFactor)

        CCAreas = GenerateConcsurfacesIn3D()

        MembShape = CCAreas

        myMeshLocal.Initialize()
        myMeshLocal.AddRebars(RC3D.Items)
        myMeshLocal.AddQuads(MembShape.Areas)

        Transform()
        myHas3DView = True

    End Function


    Private Function GenerateConcsurfacesIn3D() As sGMAreas
        Dim Countt As Integer
        Dim concsurface As New sGMAreas(0)
        Countt = mySDObj.Curve3D.Points.Count
        ' End solids are added only when the curve has more than two points. Otherwise an empty
        ' area set is returned. The start always gets the jack solid and the end the anchor solid,
        ' whatever StartType and EndType say.
        If (Countt > 2) Then
            Dim JackView, AnchorView As sGMAreas
            Dim myStartline, myEndline As sGMLine
            Dim myStart_Zline, myEnd_Zline As sVector3
            Dim MyRotation As sMatrix
            JackView = Get3DJackView()
            AnchorView = Get3DAnchorView()
            myStartline = New sGMLine(mySDObj.Curve3D.Points.Item(1), mySDObj.Curve3D.Points.Item(2), "")
            myEndline = New sGMLine(mySDObj.Curve3D.Points.Item(Countt), mySDObj.Curve3D.Points.Item(Countt - 1), "")

            ' Rotates the solid's local Z onto the unit direction of the first segment, then moves
            ' it to the first curve point.
            myStart_Zline = myStartline.ToVector()
            myStart_Zline.Normalize()
            MyRotation = mVectors.GetMatrixForGlobalZToVector(myStart_Zline)
            JackView.TransformByMatrix(MyRotation)
            JackView.Move(myStartline.Pt1.X, myStartline.Pt1.Y, myStartline.Pt1.Z)

            concsurface.AddAreas(JackView)


            ' Same as the start, but uses the last segment reversed, placed at the last curve
            ' point.
            myStart_Zline = myEndline.ToVector()
            myStart_Zline.Normalize()
            MyRotation = mVectors.GetMatrixForGlobalZToVector(myStart_Zline)
            AnchorView.TransformByMatrix(MyRotation)
            AnchorView.Move(myEndline.Pt1.X, myEndline.Pt1.Y, myEndline.Pt1.Z)

            concsurface.AddAreas(AnchorView)
        End If

        Return concsurface

    End Function

    'Generate 3D solid for tendon start as Jack on Bearing Plate
    Private Function Get3DJackView() As sGMAreas
        Dim MyView As New sGMAreas(0)
        Dim SquareBase, JackBase, Extruded, extrudLen, JackRad As Double
        Dim Back, Cyl As sGMSolid
        SquareBase = 4
        ' With SquareBase 4, the cone is scaled to 1.5 across. The plate is a cube scaled 4 by 4
        ' and -1 in Z.
        JackBase = (SquareBase - 1) / 2
        extrudLen = 9.0
        ' Drawing Cube for 
        Back = New sGMSolid
        Back.MakeCube()
        Back.Scale(SquareBase, SquareBase, -1)
        MyView.AddAreas(Back.Faces)
        JackRad = 2
        Extruded = 16
        Cyl = New sGMSolid
        Cyl.MakeCone(JackRad, Extruded)
        Cyl.Scale(JackBase, JackBase, -extrudLen)
        ' The cone is scaled -9 in Z and moved +4.5 along Z, to sit on the opposite side from the
        ' plate.
        Cyl.Move(0, 0, extrudLen / 2)
        MyView.AddAreas(Cyl.Faces)
        MyView.AssignDispTag("Jack")
        Get3DJackView = MyView
    End Function


    'Generate 3D solid for tendon end as Anchor on Bearing Plate
    Private Function Get3DAnchorView() As sGMAreas
        Dim MyView As New sGMAreas(0)
        Dim SquareBase, JackBase, Extruded, extrudLen, JackRad As Double
        Dim Back, Cyl As sGMSolid
        SquareBase = 4
        ' The anchor cone is scaled to 3 across and -3 in Z, then moved +1.5. That makes it
        ' shorter and wider than the jack, on the same 4 by 4 plate.
        JackBase = SquareBase - 1
        extrudLen = 3.0
        ' Drawing Cube for 
        Back = New sGMSolid
        Back.MakeCube()
        Back.Scale(SquareBase, SquareBase, -1)
        MyView.AddAreas(Back.Faces)
        JackRad = 1
        Extruded = 16
        Cyl = New sGMSolid
        Cyl.MakeCone(JackRad, Extruded)
        Cyl.Scale(JackBase, JackBase, -extrudLen)
        Cyl.Move(0, 0, extrudLen / 2)
        MyView.AddAreas(Cyl.Faces)
        MyView.AssignDispTag("Anchor")
        Get3DAnchorView = MyView
    End Function

#End Region

End Class
