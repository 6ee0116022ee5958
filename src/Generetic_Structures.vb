' Tendon and cable-span records for a detailing model: comparison by key fields, 2D elevation
' profiles unfolded from 3D curves, peak finding on a profile, 3D jack and anchor glyphs, and XML
' read/write. The collection structures keep their items in arrays indexed from 1 with slot 0
' unused, so Count is the upper bound and an out-of-range index reads as a blank item.
' sSDTendons.GroupSimilarTendons renumbers the tendons and marks a master for each similar set;
' GetCallGroups builds on that, splitting each set by plan chord direction into call groups.
' sSDTendonCallInPlan builds the force caption for a band of tendons in plan. Option Compare Text
' makes every string comparison here case-insensitive, including the Select Case tag matching in
' the XML readers.
Option Compare Text
Imports ZenlelixDLL
Imports System.Math


Public Structure sPSParamData
  Implements IComparable
  Public A As Double
  Public B As Double
  Public C As Double
  Public D As Double
  Public ZL As Double
  Public ZR As Double
  Public ZC As Double
  Public ZD As Double
  ''' <summary>
  ''' All arguments are ByRef but are only read; each value is copied into the matching field.
  ''' </summary>
  Public Sub New(ByRef inA As Double, ByRef inB As Double, ByRef inC As Double, ByRef inD As Double, ByRef inZL As Double, ByRef inZR As Double, ByRef inZB As Double, ByRef inZC As Double, _
                 ByRef inZD As Double)
    A = inA
    B = inB
    C = inC
    D = inD
    ZL = inZL
    ZC = inZC
    ZR = inZR
    ZD = inZD
  End Sub
  Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    Dim outR As ObjectCompareResults = ObjectCompareResults.None
    Dim Tol As Double
    Dim inPSData As sPSCableSpan
    Try
      inPSData = CType(obj, sPSCableSpan)
      Tol = cApp.Tol.PointMerge

    Catch ex As Exception
    End Try
    Return outR
  End Function
End Structure
''' <summary>
''' One cable span: its profile type, parameters, polylines and length, compared with another span
''' through IComparable.
''' </summary>
Public Structure sPSCableSpan
  Implements IComparable
  Public IDName As String
  Public ProfType As String
  Public ParamData As sPSParamData
  Public Pline As sPolyLine2D
  Public Curve As sPolyLine2D
  Public Alive As Boolean
  Public Length As Double
  '--------------------------------
  Private mySpanL As Double
  Private myX0 As Double
  '----------
  Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    ' With the default None, a span of different length or profile type, or an argument that fails
    ' the cast and is swallowed by the Catch, reports None.
    Dim outR As ObjectCompareResults = ObjectCompareResults.None
    Dim Tol As Double
    Dim inPSData As sPSCableSpan
    Dim IsPartialMatch As Boolean
    Try
      inPSData = CType(obj, sPSCableSpan)
      Tol = cApp.Tol.PointMerge
      If IsEqual(Length, inPSData.Length) AndAlso ProfType = inPSData.ProfType Then
        IsPartialMatch = False

        ' Equal length and type give PartailMatch when the parameter sets match and NoMatch when
        ' they differ; the IsPartialMatch flag is set for the differing case.
        If CompareObjectsMatch(ParamData, inPSData.ParamData, False) = False Then
          IsPartialMatch = True
        End If

        If IsPartialMatch = True Then
          outR = ObjectCompareResults.NoMatch
        Else
          outR = ObjectCompareResults.PartailMatch
        End If
      End If
    Catch ex As Exception
    End Try
    Return outR
  End Function
End Structure 'sPSCableSpan
'===============================================
Public Structure sSDTendon
  Implements IComparable
  ''' <summary>
  ''' Identity fields: IDName is overwritten with a sequence number by
  ''' sSDTendons.GroupSimilarTendons, and GetCallGroups later parses it back as an index into the
  ''' collection.
  ''' </summary>
  Public ModelID As String
  Public IDName As String
  Public Caption As String
  Public GroupID As Integer
  '-------------------------
  Public PropType As String
  Public Layer As String
  ''' <summary>
  ''' Plan centreline; its first and last points define the tendon's chord in GetCLine2D and
  ''' GetCallGroups.
  ''' </summary>
  Public CLPlan As sPolyLine2D
  Public DatumOffset As Double
  Public StartType As DetTendonEndTypes
  Public EndType As DetTendonEndTypes

  ''' <summary>
  ''' 3D profile whose points are read from index 1 upward by the elevation, comparison and
  ''' jack/anchor methods.
  ''' </summary>
  Public Curve3D As sGMPline
  '---------------------
  Public JackingForce As Double
  Public NStrands As Integer
  '------------------ for ease of listing in similar tendons 
  Public IsMaster As Boolean
  Public MasterID As String
  Public SimilarList As String
  '------------------------------------------------------------
  Public Function Duplicate() As sSDTendon
    ' Assigning Me copies the structure's fields by value, so the New on the previous line is
    ' replaced; any reference held in a field is shared rather than cloned.
    Dim outPS As sSDTendon
    outPS = New sSDTendon
    outPS = Me
    Return outPS
  End Function
  ''' <summary>
  ''' Chord from the first to the last plan point; points are 1-based, so the plan needs at least
  ''' one point.
  ''' </summary>
  Public Function GetCLine2D() As sLine2D
    Dim PC As Integer
    PC = CLPlan.Points.Count
    Return New sLine2D(CLPlan.Points(1), CLPlan.Points(PC))
  End Function
  ''' <summary>
  ''' Unfolds the 3D curve into an elevation: X is the running plan (XY) distance along the curve
  ''' and Y is the point's Z. For points (0,0,5), (3,4,6), (3,4,7) the result is (0,5), (5,6),
  ''' (5,7). A curve of fewer than two points gives an empty view.
  ''' </summary>
  Public Function GenerateElevationView(ByVal inScaleX As Double, ByVal inScaleY As Double) As sView2D
    Dim outV As New sView2D("")
    Dim outCurvePL As New sPolyLine2D(0)
    Dim PC3D As Integer
    Dim CX As Double = 0.0
    Dim Cz As Double
    PC3D = Curve3D.Points.Count
    If PC3D > 1 Then
      CX = 0.0#
      outCurvePL.Points.Add(New sPoint2D(CX, Curve3D.Points(1).Z))
      For i As Integer = 2 To PC3D
        CX += Sqrt((Curve3D.Points(i).X - Curve3D.Points(i - 1).X) ^ 2.0# + (Curve3D.Points(i).Y - Curve3D.Points(i - 1).Y) ^ 2.0#)
        Cz = Curve3D.Points(i).Z
        outCurvePL.Points.Add(New sPoint2D(CX, Cz))
      Next i
      '-----------------------
      outCurvePL.Points.RemoveDuplicates()
      outCurvePL.DisplayTag = RCDetViewItems.TendonCLine.ToString
      outV.Plines.Add(outCurvePL)
      outV.FinalizeView()
    End If
    Return outV
  End Function
  ''' <summary>
  ''' Same unfolding as GenerateElevationView, returning the bare polyline with no view wrapper or
  ''' display tag.
  ''' </summary>
  Public Function GenerateElevationPline(ByVal inScaleX As Double, ByVal inScaleY As Double) As sPolyLine2D
    Dim outCurvePL As sPolyLine2D
    Dim outV As New sView2D("")
    Dim PC3D As Integer
    Dim CX As Double = 0.0
    Dim Cz As Double
    PC3D = Curve3D.Points.Count
    If PC3D > 1 Then
      CX = 0.0#
      outCurvePL.Points.Add(New sPoint2D(CX, Curve3D.Points(1).Z))
      For i As Integer = 2 To PC3D
        CX += Sqrt((Curve3D.Points(i).X - Curve3D.Points(i - 1).X) ^ 2.0# + (Curve3D.Points(i).Y - Curve3D.Points(i - 1).Y) ^ 2.0#)
        Cz = Curve3D.Points(i).Z
        outCurvePL.Points.Add(New sPoint2D(CX, Cz))
      Next i
      '-----------------------
      outCurvePL.Points.RemoveDuplicates()
    End If
    Return outCurvePL
  End Function
  ''' <summary>
  ''' Finds the high points of a profile. The polyline is first shifted so its lowest Y is 0, and
  ''' the threshold is the top Y times inPercentTol/100; with a top of 10 and 50 percent the
  ''' threshold is 5. An interior point counts when it is reached by a rise or flat step and left by
  ''' a fall, one of those steps exceeds 0.15 times the threshold, and its Y reaches the threshold.
  ''' An end point counts when it is above its only neighbour. Profiles of three points or fewer
  ''' yield no peaks.
  ''' </summary>
  Public Function GetTopPeakYPoints(ByVal inPL As sPolyLine2D, ByVal inPercentTol As Double, ByVal inDistTol As Double) As sPoints2D
    Dim Cnt As Integer = inPL.Points.Count
    ' Sized to the point count, which bounds the number of peaks; it is trimmed to the real count
    ' afterwards.
    Dim outPts As New sPoints2D(Cnt)
    Dim GotMinPeak As Double = -100000.0#
    Dim GotPeakCnt As Integer = 0
    Dim CBnds As sBounds2D = New sBounds2D(0.0#)
    inPL.UpdateBounds(CBnds)
    inPL.Move(0.0#, -CBnds.MinY)

    Dim DY1 As Double
    Dim DY2 As Double
    Dim tPts() As sPoint2D

    If Cnt > 3 Then
      tPts = inPL.Points.Points
      For i As Integer = 1 To Cnt
        GotMinPeak = Max(tPts(i).Y, GotMinPeak)
      Next i
      GotMinPeak = GotMinPeak * inPercentTol / 100.0#
      'See if first point is a peak
      If tPts(1).Y > tPts(2).Y Then
        GotPeakCnt += 1
        outPts.Points(GotPeakCnt).X = tPts(1).X
        outPts.Points(GotPeakCnt).Y = tPts(1).Y
      End If
      For i As Integer = 2 To (Cnt - 1)
        DY1 = tPts(i).Y - tPts(i - 1).Y
        DY2 = tPts(i + 1).Y - tPts(i).Y
        If DY1 >= 0.0# And DY2 < 0.0# AndAlso (Abs(DY1) > 0.15 * GotMinPeak Or Abs(DY2) > 0.15 * GotMinPeak) AndAlso tPts(i).Y >= GotMinPeak Then
          GotPeakCnt += 1
          outPts.Points(GotPeakCnt).X = tPts(i).X
          outPts.Points(GotPeakCnt).Y = tPts(i).Y
        End If
      Next i
      'LastPoint
      If tPts(Cnt).Y > tPts(Cnt - 1).Y Then
        GotPeakCnt += 1
        outPts.Points(GotPeakCnt).X = tPts(Cnt).X
        outPts.Points(GotPeakCnt).Y = tPts(Cnt).Y
      End If
      ReDim Preserve outPts.Points(GotPeakCnt)
    Else  'Nothing Can Be resolved
      ReDim outPts.Points(GotPeakCnt)
    End If

    For i As Integer = 1 To GotPeakCnt
      outPts.Points(i).Alive = True
    Next i

    ' Merges peaks closer than inDistTol in X into the earlier one. With a threshold of 5, peaks
    ' (10,8) and (12,9) with a tolerance of 3 differ in Y by 1, so they merge to X 11 and Y 9. A
    ' much higher later peak lends its X instead. Because the earlier peak's X is updated in
    ' place, later comparisons use the merged position.
    For i As Integer = 1 To GotPeakCnt
      If outPts.Points(i).Alive Then
        For j As Integer = (i + 1) To GotPeakCnt
          If Abs(outPts.Points(j).X - outPts.Points(i).X) <= inDistTol Then
            outPts.Points(j).Alive = False
            If Abs(outPts.Points(j).Y - outPts.Points(i).Y) <= GotMinPeak Then
              outPts.Points(i).X = (outPts.Points(j).X + outPts.Points(i).X) / 2.0#
            ElseIf outPts.Points(j).Y > outPts.Points(i).Y Then
              outPts.Points(i).X = outPts.Points(j).X
            End If
            outPts.Points(i).Y = Max(outPts.Points(j).Y, outPts.Points(i).Y)
          End If
        Next j
      End If
    Next i
    ' Merged-away peaks were marked not Alive above before this call; the move then restores the
    ' original Y datum removed at the start.
    outPts.Purge()
    outPts.Move(0.0#, CBnds.MinY)
    Return outPts
  End Function
  ''' <summary>
  ''' Samples each plan segment at its start, midpoint and end and reports True at the first sample
  ''' inside the bounds; only these three points per segment are tested.
  ''' </summary>
  Public Function CheckCrossesBounds(ByVal inBounds As sBounds2D) As Boolean
    Dim CL As sLines2D = CLPlan.GetLines
    Dim TL As sLine2D
    For i As Integer = 1 To CL.Count
      TL = CL(i)
      If inBounds.CheckPointInside(TL.Pt1) Or inBounds.CheckPointInside(TL.GetMidPoint) Or inBounds.CheckPointInside(TL.Pt2) Then
        Return True
      End If
    Next i
    Return False
  End Function
  ''' <summary>
  ''' Tendons are candidates only if their plan lengths agree within ten times the point-merge
  ''' tolerance and their 3D curves have the same point count. Equal jacking force then gives
  ''' PartailMatch, unequal gives NoMatch, and anything else, including a failed cast, gives None.
  ''' </summary>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    Dim outR As ObjectCompareResults = ObjectCompareResults.None
    Dim Tol As Double
    Dim inSDT As sSDTendon
    Dim IsPartialMatch As Boolean
    Try
      inSDT = CType(obj, sSDTendon)
      Tol = cApp.Tol.PointMerge * 10.0#
      If IsEqual(CLPlan.Length, inSDT.CLPlan.Length, Tol) AndAlso Curve3D.Points.Count = inSDT.Curve3D.Points.Count Then
        IsPartialMatch = True
        If IsEqual(JackingForce, inSDT.JackingForce) Then
          IsPartialMatch = False
        End If
        If IsPartialMatch = True Then
          outR = ObjectCompareResults.NoMatch
        Else
          outR = ObjectCompareResults.PartailMatch
        End If
      End If
    Catch ex As Exception
    End Try
    Return outR
  End Function
  ''' <summary>
  ''' Needs more than two curve points. The jack glyph is aimed along the first segment and placed
  ''' at the first point; the anchor glyph is aimed from the last point back toward the second-last
  ''' and placed at the last point. Each glyph is transformed while still at the origin and only
  ''' then moved, so the rotation does not shift its position.
  ''' </summary>
  Public Function JanckAnchor3D() As sGMAreas
    Dim outAII As sGMAreas = New sGMAreas(0)
    Dim PC3D As Integer

    PC3D = Curve3D.Points.Count
    If PC3D > 2 Then
      Dim Edge1 As New sGMLine(Curve3D.Points(1), Curve3D.Points(2), "")
      Dim Edge2 As New sGMLine(Curve3D.Points(PC3D), Curve3D.Points(PC3D - 1), "")

      Dim RxAreas As sGMAreas = Get3DJackView()
      Dim AxAreas As sGMAreas = Get3DAnchorView()
      Dim JMX As sMatrix
      Dim VX1 As sVector3 = Edge1.ToVector
      VX1.Normalize()
      JMX = GetMatrixForGlobalZToVector(VX1)
      RxAreas.TransformByMatrix(JMX)
      RxAreas.Move(Edge1.Pt1.X, Edge1.Pt1.Y, Edge1.Pt1.Z)
      outAII.AddAreas(RxAreas)

      VX1 = Edge2.ToVector
      VX1.Normalize()
      JMX = GetMatrixForGlobalZToVector(VX1)
      AxAreas.TransformByMatrix(JMX)
      AxAreas.Move(Edge2.Pt1.X, Edge2.Pt1.Y, Edge2.Pt1.Z)
      outAII.AddAreas(AxAreas)
    End If

    Return outAII
  End Function

  ''' <summary>
  ''' Jack glyph: a 4 by 4 plate of depth 1 on the negative Z side, plus a cone scaled by (4-1)/2 =
  ''' 1.5 across and 9 along Z, then raised by 4.5, all tagged "Jack".
  ''' </summary>
  Private Function Get3DJackView() As sGMAreas
    Dim outV As sGMAreas = New sGMAreas(0)
    Dim BW As Double = 4.0#
    Dim RL2 As Double = (BW - 1.0#) / 2.0#
    Dim JHT As Double = 9.0#
    Dim Rx1 As New sGMSolid
    Rx1.MakeCube()
    Rx1.Scale(BW, BW, -1.0#)
    outV.AddAreas(Rx1.Faces)
    Dim Jek1 As New sGMSolid
    Jek1.MakeCone(2.0#, 16)
    Jek1.Scale(RL2, RL2, -JHT)
    Jek1.Move(0.0#, 0.0#, JHT / 2.0#)
    outV.AddAreas(Jek1.Faces)
    outV.AssignDispTag("Jack")
    Return outV
  End Function
  ''' <summary>
  ''' Anchor glyph: the same plate with a smaller cone scaled by 3 across and 3 along Z, raised by
  ''' 1.5, tagged "Anchor".
  ''' </summary>
  Private Function Get3DAnchorView() As sGMAreas
    Dim outV As sGMAreas = New sGMAreas(0)
    Dim BW As Double = 4.0#
    Dim RL2 As Double = (BW - 1.0#)
    Dim JHT As Double = 3.0#
    Dim Ax1 As New sGMSolid
    Ax1.MakeCube()
    Ax1.Scale(BW, BW, -1.0#)
    outV.AddAreas(Ax1.Faces)
    Dim Jek1 As New sGMSolid
    Jek1.MakeCone(1.0#, 16)
    Jek1.Scale(RL2, RL2, -JHT)
    Jek1.Move(0.0#, 0.0#, JHT / 2.0#)
    outV.AddAreas(Jek1.Faces)
    outV.AssignDispTag("Anchor")
    Return outV
  End Function
  ''' <summary>
  ''' Writes scalar fields as value lines, then the plan and 3D curves as child nodes inside inTag.
  ''' Setting CLPlan.XMLTag here makes the child tag "CLPlan", which is the name ReadFromXML
  ''' matches. SimilarList is written only when it is non-empty.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
    Dim outB As Boolean = False
    CLPlan.XMLTag = "CLPlan"
    Curve3D.XMLTag = "Curve3D"
    With inFile
      .WriteNodeStart(inTag, inTabs)
      .WriteValueLine("ModelID", ModelID, inTabs + 1)
      .WriteValueLine("IDName", IDName, inTabs + 1)
      .WriteValueLine("Caption", Caption, inTabs + 1)
      .WriteValueLine("GroupID", GroupID, inTabs + 1)
      .WriteValueLine("IsMaster", IsMaster, inTabs + 1)
      .WriteValueLine("MasterID", MasterID, inTabs + 1)
      ' END_DETAILER_VERSION_10_8_0
      .WriteValueLine("PropType", PropType, inTabs + 1) 'END_DETAILER_VERSION_10_9_0
      .WriteValueLine("Layer", Layer, inTabs + 1) 'END_DETAILER_VERSION_10_9_0

      .WriteValueLine("DatumOffset", DblToStr(DatumOffset), inTabs + 1) 'END_DETAILER_VERSION_10_9_0
      .WriteValueLine("JackingForce", DblToStr(JackingForce), inTabs + 1) 'END_DETAILER_VERSION_10_9_0
      .WriteValueLine("NStrands", DblToStr(NStrands), inTabs + 1) 'END_DETAILER_VERSION_10_9_0

      .WriteValueLine("StartType", StartType.ToString, inTabs + 1) 'END_DETAILER_VERSION_10_10_0
      .WriteValueLine("EndType", EndType.ToString, inTabs + 1) 'END_DETAILER_VERSION_10_10_0
      If SimilarList <> "" Then .WriteValueLine("SimilarList", SimilarList, inTabs + 1)

      CLPlan.WriteToXML(inFile, inTabs + 1)
      Curve3D.WriteToXML(inFile, inTabs + 1, "Curve3D")
      .WriteNodeEnd(inTag, inTabs)
    End With
    Return outB
  End Function
  ''' <summary>
  ''' Reads lines until inEndTag or end of file and assigns each recognised tag; tags may come in
  ''' any order, and unknown ones are skipped. Child curves consume their lines up to their own end
  ''' tag. Enum.Parse throws on a name that is not a DetTendonEndTypes member, and nothing here
  ''' catches it.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim outB As Boolean
    While inFile.EOF = False
      Call inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "ModelID"
          ModelID = inFile.ValString
        Case "IDName"
          IDName = inFile.ValString
        Case "Caption"
          Caption = inFile.ValString
        Case "GroupID"
          GroupID = inFile.ValInteger
        Case "PropType"
          PropType = inFile.ValString
        Case "Layer"
          Layer = inFile.ValString
        Case "DatumOffset"
          DatumOffset = inFile.ValDouble
        Case "JackingForce"
          JackingForce = inFile.ValDouble
        Case "NStrands"
          NStrands = inFile.ValInteger
        Case "IsMaster"
          IsMaster = inFile.ValBool
        Case "MasterID"
          MasterID = inFile.ValString
        Case "SimilarList"
          SimilarList = inFile.ValString
        Case "EndType"   'BEGIN_DETAILER_VERSION_10_10_0
          EndType = CType([Enum].Parse(GetType(DetTendonEndTypes), inFile.ValString), DetTendonEndTypes) 'END_DETAILER_VERSION_10_10_0
        Case "StartType"   'BEGIN_DETAILER_VERSION_10_10_0
          StartType = CType([Enum].Parse(GetType(DetTendonEndTypes), inFile.ValString), DetTendonEndTypes) 'END_DETAILER_VERSION_10_10_0
        Case "CLPlan"
          CLPlan.ReadFromXML(inFile, inFile.TagTextEnd)
          'BEGIN_DETAILER_VERSION_10_9_0
        Case "Curve3D"
          Curve3D.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          Exit While
      End Select
    End While
    Return outB
  End Function
End Structure
''' <summary>
''' Tendon collection in a 1-based array: New(n) gives n usable slots, and slot 0 is never filled.
''' </summary>
Public Structure sSDTendons
  Public Items() As sSDTendon
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub
  '--------------------------------------------------
  Public Function Count() As Integer
    ' The upper bound is the count because slot 0 is unused; an array that was never created
    ' counts as 0.
    If Not (Items Is Nothing) Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function
  ''' <summary>
  ''' Reads outside 1..Count return a blank tendon, and writes outside that range are ignored
  ''' silently.
  ''' </summary>
  Default Public Property Item(ByVal Index As Integer) As sSDTendon
    Get
      If Index > 0 And Index <= Count() Then
        Return Items(Index)
      Else
        Return New sSDTendon
      End If
    End Get
    Set(ByVal Value As sSDTendon)
      If Index > 0 And Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property
  '------------------------------------------------------
  Public Function GroupSimilarTendons(ByVal inCheckForceOnly As Boolean) As sSDTendons
    ' Renumbers every tendon, then walks them in order: each tendon not yet claimed becomes a
    ' master, and every later unclaimed tendon similar to it joins its set. Similar means jacking
    ' forces within 1.0 when inCheckForceOnly is set, otherwise CompareObjectsMatch. With forces
    ' 100, 200 and 100.5, tendon 1 masters tendons 1 and 3, and tendon 2 masters itself. The
    ' result holds one copy per master; MasterID, Caption and SimilarList are also updated on this
    ' collection's own items.
    Dim PC As Integer = Count()
    Dim NewPC As Integer
    Dim outTs As New sSDTendons(PC)
    Dim MstrList() As Boolean
    ReDim MstrList(PC)

    Dim MbrIDPrefix As String = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix))
    NewPC = 0

    For i As Integer = 1 To PC
      Items(i).IDName = FormatSeqNumber("", i, PC)
    Next i
    Dim SeqStr As String
    For i As Integer = 1 To PC
      If MstrList(i) = False Then
        NewPC += 1
        ' The copy is taken before the master's fields are updated below, so the output item
        ' receives only IsMaster and SimilarList from these updates.
        outTs(NewPC) = Items(i)
        MstrList(i) = True
        outTs.Items(NewPC).IsMaster = True 'will turn it on for all members
        Items(i).IsMaster = True
        Items(i).MasterID = i.ToString
        Items(i).Caption = MbrIDPrefix & NewPC.ToString
        Items(i).SimilarList = Items(i).IDName
        outTs.Items(NewPC).SimilarList = Items(i).IDName

        For j As Integer = 1 To PC
          If MstrList(j) = False Then
            Dim SameNow As Boolean = False
            If inCheckForceOnly Then
              If IsEqual(Items(i).JackingForce, Items(j).JackingForce, 1.0#) = True Then SameNow = True
            Else
              If CompareObjectsMatch(Items(i), Items(j), False) = True Then SameNow = True
            End If
            If SameNow Then
              outTs.Items(NewPC).SimilarList = outTs.Items(NewPC).SimilarList & "," & Items(j).IDName
              Items(i).SimilarList = Items(i).SimilarList & "," & Items(j).IDName
              Items(j).MasterID = Items(i).MasterID
              Items(j).Caption = Items(i).Caption
              MstrList(j) = True
            End If
          End If
        Next j
      End If
    Next i
    ' Trims the output to the number of masters found.
    ReDim Preserve outTs.Items(NewPC)
    For i As Integer = 1 To NewPC
      SeqStr = outTs.Items(i).SimilarList
      If SeqStr <> "" Then
        Dim Ast1() As String = SeqStr.Split(",".ToCharArray)
        Dim Anum As Integer = Ast1.GetUpperBound(0)
        Dim Bnum As Integer
        For j As Integer = 0 To Anum
          If Ast1(j) <> "" Then Bnum = CInt(Ast1(j))
        Next j
      End If
    Next i

    Return outTs

  End Function
  ''' <summary>
  ''' Groups by jacking force first, since it calls GroupSimilarTendons(True), which also renumbers
  ''' this collection. Each set is then split by chord direction: |dx|/length of the plan chord lies
  ''' in 0..1 and is bucketed as CInt(value*10)+1, giving buckets 1 to 11. A chord at 60 degrees
  ''' gives 0.5, which becomes bucket 6. Each non-empty bucket becomes one call group, taking its
  ''' tendons from this collection by index.
  ''' </summary>
  Public Function GetCallGroups() As sSDTendonCallGroups
    Dim outGs As sSDTendonCallGroups
    Dim sList As sSDTendons = GroupSimilarTendons(True)
    Dim GCnt As Integer = 0

    Dim NDash() As Double
    Dim IDs() As Integer
    Dim Values() As String
    Dim MemCnt As Integer
    Dim Mid As Integer
    For i As Integer = 1 To sList.Count
      Dim SS As sSDTendon = sList(i)
      Dim SeqStr As String = SS.SimilarList
      Dim Ast1() As String = SeqStr.Split(",".ToCharArray)
      Dim Anum As Integer = Ast1.GetUpperBound(0)
      ReDim NDash(Anum + 1)
      ReDim IDs(Anum + 1)

      For j As Integer = 0 To Anum
        ' Relies on GroupSimilarTendons having set each IDName to a numeric sequence string that
        ' equals the tendon's index.
        Dim SBmNum As Integer = CInt(Ast1(j))
        MemCnt = Items(SBmNum).CLPlan.Points.Count
        Dim Ln As New sLine2D(Items(SBmNum).CLPlan.Points(1), Items(SBmNum).CLPlan.Points(MemCnt))
        NDash(j + 1) = Abs(Ln.GetDx / Ln.Length)
        IDs(j + 1) = SBmNum
      Next j
      ReDim Values(11)
      For j As Integer = 1 To (Anum + 1)
        Mid = CInt(NDash(j) * 10) + 1
        ' Each bucket string starts with a comma, so splitting it gives an empty element 0; the
        ' member loop below therefore starts at 1, and BBst equals the member count.
        Values(Mid) = Values(Mid) & "," & CStr(IDs(j))
      Next j
      For j As Integer = 1 To 11
        If Values(j) <> "" Then
          Dim oneG As sSDTendonCallGroup = New sSDTendonCallGroup()
          Dim Ast2() As String = Values(j).Split(",".ToCharArray)
          Dim BBst As Integer = Ast2.GetUpperBound(0)
          ReDim oneG.Tendons.Items(BBst)
          For k As Integer = 1 To BBst
            oneG.Tendons.Items(k) = Items(CInt(Ast2(k)))
          Next k
          GCnt += 1
          ' The group array grows one slot at a time and keeps slot 0 unused; with no groups it
          ' stays Nothing, which Count reports as 0.
          ReDim Preserve outGs.Items(GCnt)
          outGs.Items(GCnt) = oneG
        End If
      Next j
    Next i
    Return outGs

  End Function
  ''' <summary>
  ''' Each tendon is written under the tag "RCBeam", the tag ReadFromXML looks for.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
    Dim outB As Boolean
    With inFile
      .WriteNodeStart(inTag, inTabs)
      For i As Integer = 1 To Count()
        Items(i).WriteToXML(inFile, inTabs + 1, "RCBeam")
      Next i
      .WriteNodeEnd(inTag, inTabs)
    End With
    Return outB
  End Function
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim outB As Boolean
    ' Reading replaces the contents: the array is reset to the empty slot 0, and each "RCBeam"
    ' node appends one tendon read in place.
    ReDim Items(0)
    While inFile.EOF = False
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "RCBeam"
          ReDim Preserve Items(Count() + 1)
          Items(Count()).ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          Exit While
      End Select
    End While
    Return outB
  End Function
  ''' <summary>
  ''' Sets Factor to 1.25 on every stored tendon's curve before duplicating it, so the change also
  ''' stays on this collection's tendons.
  ''' </summary>
  Public Function GetPlines3D() As sGMPlines
    Dim outPLs As sGMPlines = New sGMPlines(Count)
    Dim TChordWidth As Double = 1.0#

    For i As Integer = 1 To Count()
      Items(i).Curve3D.Factor = 1.25
      outPLs.Item(i) = Items(i).Curve3D.Duplicate
    Next i
    '-------------------------
    outPLs.AssignDispTag("Tendon")
    Return outPLs
  End Function
  ''' <summary>
  ''' Concatenates each tendon's jack and anchor glyphs; tendons with two or fewer curve points add
  ''' nothing.
  ''' </summary>
  Public Function GetJackAnchor3D() As sGMAreas
    Dim outAII As sGMAreas = New sGMAreas(0)
    For i As Integer = 1 To Count()
      outAII.AddAreas(Items(i).JanckAnchor3D)
    Next i
    Return outAII
  End Function
End Structure
'=====================================
Public Structure sSDTendonCallInPlan
  ''' <summary>
  ''' A labelled band in plan: CLine is the reference line, and YLeft and YRight are the extents on
  ''' either side that set the band width.
  ''' </summary>
  Public Caption As String
  Public CLine As sLine2D   'PLan level
  Public YLeft As Double
  Public YRight As Double
  Public Tendons As sSDTendons
  Public RefTendon As sSDTendon
  '---------------------------------
  Public Function GetWidth() As Double
    Return (YLeft + YRight)
  End Function
  ''' <summary>
  ''' With tendons present and a positive width, spacing is width over tendon count. Below
  ''' inMaxSpacing the caption is the total force; otherwise it is force per length in drawing
  ''' units. Four tendons of 100 in a width of 8 have spacing 2: a max of 3 shows 400, while a max
  ''' of 1.5 shows 400/8 = 50 before unit conversion. The single-tendon branch is reached only when
  ''' the width is not positive. Any other case returns Nothing.
  ''' </summary>
  Public Function GetForceCaption(ByVal inMaxSpacing As Double) As String
    Dim outStr, OneV As String
    Dim TForce, TH As Double
    Dim YC As Integer
    TH = YLeft + YRight
    YC = Tendons.Count
    If YC > 0 And TH > 0.0# Then
      Dim TSP As Double = TH / YC
      TForce = 0.0#

      For i As Integer = 1 To YC
        TForce += Tendons(i).JackingForce
      Next i
      If TSP < inMaxSpacing Then
        OneV = WorkUnits.ConvertUnitAndFormatNumber(TForce, DataTypes.Force)
        outStr = OneV & " " & WorkUnits.UnitLabel(DataTypes.Force, True)
      Else
        TForce *= cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Force
        TH *= cAppDet.PrefMain.Units.UnitConvertors.ModelToDrg.Length

        TForce /= TH
        outStr = Format(TForce, "###,###,##0.0#")
        outStr &= " (" & WorkUnits.UnitLabel(DataTypes.Force, False) & "/" & WorkUnits.UnitLabel(DataTypes.Length, False) & ")"
      End If
      Return outStr
    ElseIf YC = 1 Then
      Dim TForce1 As Double
      TForce1 = Tendons(1).JackingForce
      OneV = WorkUnits.ConvertUnitAndFormatNumber(TForce1, DataTypes.Force)
      outStr = OneV & " " & WorkUnits.UnitLabel(DataTypes.Force, True)
      Return outStr
    End If
    Return Nothing
  End Function
End Structure
''' <summary>
''' List of plan calls in a 1-based array, with the same slot-0 convention as sSDTendons.
''' </summary>
Public Structure sSDTendonCallsInPlan
  Public Items() As sSDTendonCallInPlan
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub
  '--------------------------------------------------
  Public Function Count() As Integer
    If Not (Items Is Nothing) Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function
  Default Public Property Item(ByVal Index As Integer) As sSDTendonCallInPlan
    Get
      If Index > 0 And Index <= Count() Then
        Return Items(Index)
      Else
        Return New sSDTendonCallInPlan
      End If
    End Get
    Set(ByVal Value As sSDTendonCallInPlan)
      If Index > 0 And Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property
  '------------------
  Public Function Add(ByVal inPg As sSDTendonCallInPlan) As Integer
    ' Appends by growing the array one slot and returns the new 1-based index.
    Dim nPg As Integer = Count() + 1
    ReDim Preserve Items(nPg)
    Items(nPg) = inPg
    Return nPg
  End Function
  '------------------------
End Structure
''' <summary>
''' Tendons that share one plan call: similar tendons whose chords run in the same direction band.
''' </summary>
Public Structure sSDTendonCallGroup
  ''' <summary>
  ''' GetCallGroups sizes this array to the member count, so Count gives the number of tendons in
  ''' the group.
  ''' </summary>
  Public Tendons As sSDTendons
End Structure
''' <summary>
''' Call groups as produced by sSDTendons.GetCallGroups, in a 1-based array with slot 0 unused.
''' </summary>
Public Structure sSDTendonCallGroups
  Public Items() As sSDTendonCallGroup
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub
  '--------------------------------------------------
  Public Function Count() As Integer
    If Not (Items Is Nothing) Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function
  Default Public Property Item(ByVal Index As Integer) As sSDTendonCallGroup
    Get
      If Index > 0 And Index <= Count() Then
        Return Items(Index)
      Else
        Return New sSDTendonCallGroup
      End If
    End Get
    Set(ByVal Value As sSDTendonCallGroup)
      If Index > 0 And Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property
  '------------------
End Structure
''' <summary>
''' One bill-of-quantities line for tendons of one section and end-type pair, with Number as the
''' tally.
''' </summary>
Public Structure sSDTendonBOQItem
  Public IDName As String
  Public Length As Double
  Public SectID As String
  Public Number As Integer
  Public End1 As DetTendonEndTypes
  Public End2 As DetTendonEndTypes
  Public Remarks As String
  Public XMLTag As String
  '-------------------------------------
  Public Sub New(ByVal inID As String, ByVal inXSID As String, ByVal inLength As Double, ByVal inEnd1 As DetTendonEndTypes, ByVal inEnd2 As DetTendonEndTypes)
    ' Number starts at 1, so each new item counts itself.
    IDName = inID
    SectID = inXSID
    Length = inLength
    End1 = inEnd1
    End2 = inEnd2
    '------------------------------------------
    Number = 1
  End Sub
  ''' <summary>
  ''' Length and IDName are ignored; only section and end types decide the match, and the ends are
  ''' compared in order, so swapped end types count as a different type.
  ''' </summary>
  Public Function CompareIsSameType(ByVal inItem As sSDTendonBOQItem) As Boolean
    If SectID = inItem.SectID And End1 = inItem.End1 And End2 = inItem.End2 Then
      Return True
    End If
    Return False
  End Function
End Structure
