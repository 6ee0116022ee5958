' Models one reinforced-concrete wall panel built from coplanar wall area objects, turning their
' 3D mid-planes into plan, elevation and detailing geometry. GenerateSize must run first: it sets
' CLine, ZOffset, Height and MaxThickness, and the other methods use CLine.Pt1 and ZOffset as the
' elevation origin. Every elevation method uses the same steps: duplicate each mid-plane, move it
' so CLine.Pt1 at ZOffset is the origin, then rotate it with the matrix that turns the first
' object's normal onto global Z. The pier and spandrel generators fill DetQuadsHor and
' DetQuadsVer. They rely on ComputeLocalBounds having filled the private thickness boxes that
' FindThicknessAtPoint reads. Option Compare Text makes string tests such as Tag <> "Section"
' ignore case.
Option Compare Text

#Region "EDWallPanel Structure"
Partial Public Structure sEDWallPanel 'RC Wall Panel (Pier, Sprandel, Beams)
  Implements IComparable

#Region "Main Variables"
  'Structure Description
  Public IDName As String 'Base name of the beam
  ''' <summary>
  ''' Read as a 1-based collection; each item supplies AreaObj.MidPlane, Thickness and ModelID to
  ''' the methods below.
  ''' </summary>
  Public WallObjects As sEDWallObjects
  ''' <summary>
  ''' Set by GenerateSize, with Pt1 at the minimum end of the panel and Pt2 at the maximum end; Pt1
  ''' is the origin of every elevation transform.
  ''' </summary>
  Public CLine As sLine2D

  'Placement Information
  Public ZOffset As Double
  ''' <summary>
  ''' ZOffset and Height come from the 3D bounds in GenerateSize; ZOffset is the base that elevation
  ''' transforms subtract.
  ''' </summary>
  Public Height As Double
  Public StoryID As Integer

  'Sectioning Information
  Public MaxThickness As Double
  Public TOffset As Double

  'Detailed Members
  Public Edges As sEDWallPanelEdges
  ''' <summary>
  ''' The detail quad collections are only appended to by the generators below; nothing here clears
  ''' them, so each call adds more quads.
  ''' </summary>
  Public DetQuadsHor As sEDWallDetQuads
  Public DetQuadsVer As sEDWallDetQuads
  Public CrossPanels As sEDWallPanelCrossings
  Public Tag As String

#End Region

#Region "3D Private Working Variables"
  'Private variables
  Private myThicknessBounds() As sBounds2D
#End Region

  ''' <summary>
  ''' Only the name and story are set; every other field keeps its default value until GenerateSize
  ''' and the generators run.
  ''' </summary>
  Public Sub New(ByVal inIDName As String, ByVal inStoryID As Integer)
    'Constructor routine
    Me.IDName = inIDName
    Me.StoryID = inStoryID
  End Sub

#Region "Properties"
#End Region

#Region "Structure Functions"
  ''' <summary>
  ''' The first loop grows one 3D box over all objects. The second loop records the largest
  ''' thickness and snaps CLine ends to mid-plane points lying on the box extremes. A box with no X
  ''' extent means the wall runs along Y, so the min-Y point becomes Pt1 and the max-Y point becomes
  ''' Pt2; otherwise X is used. Example: objects spanning X 0..4 and 4..10 at Y 2 give Pt1 (0,2) and
  ''' Pt2 (10,2). When several points match an extreme, the later one wins.
  ''' </summary>
  Public Function GenerateSize() As FunctionResponse
    'Generates the size of the RC wall panel
    Dim B As sBounds3D
    Dim maxIPt As Integer

    Dim iObj As Integer
    Dim iObjMax As Integer
    Dim ipt As Integer

    Dim inMax As Double

    iObjMax = WallObjects.Count
    B = New sBounds3D(0.0)
    inMax = 0

    'Find General Bounds for the panel areas
    For iObj = 1 To iObjMax
      WallObjects.Item(iObj).UpdateBounds3D(B)
    Next iObj

    'Look for largest thickness
    For iObj = 1 To iObjMax
      inMax = Math.Max(inMax, WallObjects.Item(iObj).Thickness)
      maxIPt = WallObjects.Item(iObj).AreaObj.MidPlane.Points.Count

      ' Tolerance comparison, so a north-south wall is recognised even when its X coordinates
      ' differ by rounding.
      If cApp.IsEqual(B.MinX, B.MaxX) Then
        'North-South walls
        For ipt = 1 To maxIPt
          With WallObjects.Item(iObj).AreaObj.MidPlane
            If cApp.IsEqual(.Points(ipt).Y, B.MinY) Then
              CLine.Pt1.Y = B.MinY
              CLine.Pt1.X = .Points(ipt).X
            End If

            If cApp.IsEqual(.Points(ipt).Y, B.MaxY) Then
              CLine.Pt2.Y = B.MaxY
              CLine.Pt2.X = .Points(ipt).X
            End If
          End With
        Next ipt
      Else
        'East-West walls
        For ipt = 1 To maxIPt
          With WallObjects.Item(iObj).AreaObj.MidPlane
            If cApp.IsEqual(.Points(ipt).X, B.MinX) Then
              CLine.Pt1.X = B.MinX
              CLine.Pt1.Y = .Points(ipt).Y
            End If

            If cApp.IsEqual(.Points(ipt).X, B.MaxX) Then
              CLine.Pt2.X = B.MaxX
              CLine.Pt2.Y = .Points(ipt).Y
            End If
          End With
        Next ipt
      End If
    Next iObj

    'Generate the size 3D bounds
    B.ComputeSize()
    ' ComputeSize must run before HeightZ is read.
    Me.ZOffset = B.MinZ
    Me.Height = B.HeightZ
    Me.MaxThickness = inMax
  End Function

  ''' <summary>
  ''' Bounds of the panel's wall objects in the panel's elevation frame, the frame of
  ''' GetPolygonsInElevation before its shift to 0,0. Also keeps, for FindThicknessAtPoint, the
  ''' bounds of each object measured from the lower-left corner of these bounds, with the
  ''' object's thickness in Near.
  ''' </summary>
  Public Function ComputeLocalBounds() As sBounds2D
    Dim B As New sBounds2D(0.0)
    Dim iMax As Integer = Me.WallObjects.Count()
    Dim iObj As Integer
    ' ReDim to iMax gives indices 0..iMax. Slot 0 stays unused, matching the 1-based loops here
    ' and in FindThicknessAtPoint.
    ReDim myThicknessBounds(iMax)
    If iMax > 0 Then
      ' The rotation comes from the first object's plane only and is applied to every object, so
      ' the objects are taken to share one plane.
      Dim pl As sPlane = Me.WallObjects.Item(1).AreaObj.MidPlane.ToPlane()
      Dim R As sMatrix = mVectors.GetMatrixForVectorToGlobalZ(pl.UnitNormal)
      For iObj = 1 To iMax
        Dim objGm As sGMArea = Me.WallObjects.Item(iObj).AreaObj.MidPlane.Duplicate()
        objGm.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y, -Me.ZOffset)
        objGm.TransformByMatrix(R)
        myThicknessBounds(iObj) = New sBounds2D(0.0)
        objGm.UpdateBounds2D(myThicknessBounds(iObj), CoordinateTypes.Model)
        B.Update(myThicknessBounds(iObj))
      Next iObj
      For iObj = 1 To iMax
        ' The boxes are re-based on the lower-left of the combined bounds, the same shift the quad
        ' generators apply to each quad with -pt before looking up thickness.
        myThicknessBounds(iObj).Move(-B.MinX, -B.MinY)
        ' Near is reused to carry the object's thickness rather than a depth.
        myThicknessBounds(iObj).Near = Me.WallObjects.Item(iObj).Thickness
      Next iObj
    End If
    Return B
  End Function

  ''' <summary>
  ''' Returns the thickness of the first stored box, in index order, that contains the point, so
  ''' where boxes overlap the lowest index wins. A point outside every box falls back to
  ''' MaxThickness. Must be called after ComputeLocalBounds, which allocates the array.
  ''' </summary>
  Public Function FindThicknessAtPoint(ByVal inPt As sPoint2D) As Double
    'Computes the thickness at a given plan location
    Dim iMax As Integer
    Dim i As Integer

    iMax = Me.myThicknessBounds.GetUpperBound(0)
    For i = 1 To iMax
      If Me.myThicknessBounds(i).CheckPointInside(inPt) Then
        Return Me.myThicknessBounds(i).Near
      End If
    Next i

    Return Me.MaxThickness
  End Function

  ''' <summary>
  ''' Builds one polygon per wall object in the elevation frame, named by the object's ModelID, then
  ''' merges them. When there are no objects it returns an empty collection.
  ''' </summary>
  Public Function GetPolygonsInElevation() As sPolygons2D
    'Generates and returns the 2D polygons in the elevation view
    Dim iMax As Integer
    Dim i As Integer
    Dim pls As sPolygons2D
    Dim B As sBounds2D

    Dim R As sMatrix

    Dim pl As sPlane
    Dim V As sVector3

    Dim iObj As Integer
    Dim objGm As sGMArea 'Design Plane

    iMax = Me.WallObjects.Count()
    pls = New sPolygons2D(iMax)

    If iMax > 0 Then
      'Generate the elevational line
      pl = Me.WallObjects.Item(1).AreaObj.MidPlane.ToPlane()
      V = pl.UnitNormal
      R = mVectors.GetMatrixForVectorToGlobalZ(V)

      'Generate the lines for the origin
      For iObj = 1 To iMax
        objGm = Me.WallObjects.Item(iObj).AreaObj.MidPlane.Duplicate()
        objGm.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y, -Me.ZOffset)
        objGm.TransformByMatrix(R)

        pls(iObj) = objGm.ToPolygon2D(CoordinateTypes.Model)
        pls.Polygons(iObj).IDName = Me.WallObjects.Item(iObj).AreaObj.ModelID.ToString()
      Next iObj

      'Move the polygons back so the minimum origin is 0,0
      B = New sBounds2D(0.0)
      pls.UpdateBounds(B)
      ' Shifts the polygons so the lower-left of their bounds lands on 0,0, making positions
      ' measured from the panel's lowest, leftmost point.
      If Not cApp.IsEqual(B.MinX, 0.0) Then
        pls.Move(-B.MinX, -B.MinY)
      End If

      'Merge and remove all intermediate points
      pls.MergeOneByOneNew()
      For i = 1 To pls.Count
        pls.Polygons(i).RemoveIntermediatePoints()
      Next i
    End If

    Return pls
  End Function

  ''' <summary>
  ''' Builds the panel outline the same way as GetPolygonsInElevation, then adds a rectangle of
  ''' thickness by height for each crossing panel at its DistX along the wall. It also adds centre
  ''' lines and hidden face lines. Crossing panels near either end are merged into the outline;
  ''' interior ones stay separate and only appear as areas when tagged "Section". With no wall
  ''' objects an empty view is returned.
  ''' </summary>
  Public Function GenerateElevationView() As sView2D
    'Generates the rectangular stem elevation 
    Dim iMax As Integer
    Dim out As New sView2D("")
    Dim Cols As sPolygons2D
    Dim B As sBounds2D
    Dim objGm As sGMArea 'Design Plane
    Dim pl As sPlane
    Dim V As sVector3

    Dim LC As sLine2D
    Dim W, Wx As Double
    Dim R As sMatrix

    Dim i As Integer
    Dim len As Double

    Dim Angle As Double
    Dim L2 As sLine2D
    Dim distX, wCr, Hcr, minZ, maxZ As Double
    Dim iPol As Integer
    Dim iObj, iObjMax As Integer
    Dim PolCross As sPolygon2D
    Dim pls, xsNarrow As sPolygons2D
    Dim ln As sLines2D

    iObjMax = Me.WallObjects.Count()
    pls = New sPolygons2D(iObjMax)

    If iObjMax > 0 Then
      'Generate the elevational line
      pl = Me.WallObjects.Item(1).AreaObj.MidPlane.ToPlane()
      V = pl.UnitNormal
      R = mVectors.GetMatrixForVectorToGlobalZ(V)

      'Generate the polygons for the origin
      For iObj = 1 To iObjMax
        objGm = Me.WallObjects.Item(iObj).AreaObj.MidPlane.Duplicate()
        objGm.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y, -Me.ZOffset)
        objGm.TransformByMatrix(R)

        pls(iObj) = objGm.ToPolygon2D(CoordinateTypes.Model)
        pls.Polygons(iObj).IDName = Me.WallObjects.Item(iObj).AreaObj.ModelID.ToString()
      Next iObj

      'Move the polygons back so the minimum origin is 0,0
      B = New sBounds2D(0.0)
      pls.UpdateBounds(B)
      If Not cApp.IsEqual(B.MinX, 0.0) Then
        pls.Move(-B.MinX, -B.MinY)
      End If

      Cols = New sPolygons2D(0)
      xsNarrow = New sPolygons2D(0)
      ln = New sLines2D(0)

      'Generate the cross panels
      iMax = Me.CrossPanels.Count()
      ' len and Angle come from the panel's CLine and are used for the end tests and to turn each
      ' crossing line into the panel's direction.
      len = Me.CLine.Length()
      Angle = Me.CLine.AngleDeg()
      If iMax > 0 Then
        LC = New sLine2D()

        For i = 1 To iMax

          '>>Generate the line
          L2 = Me.CrossPanels.Item(i).CLine
          ' The crossing line is copied, moved to the panel origin and rotated by the panel angle;
          ' its end Y values are then tested against half MaxThickness below.
          L2.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y)
          L2.Rotate(Angle)
          W = L2.AngleRad()
          Wx = Math.Cos(W)
          If Wx < 0.5 Then Wx = 0.5

          '>>Get the thickness and length
          wCr = Me.CrossPanels.Item(i).Thickness
          ' Hcr is the crossing panel's full height, used for both the rectangle and its lines.
          Hcr = Me.CrossPanels.Item(i).MaxZ - Me.CrossPanels.Item(i).MinZ

          '>>Create the panel line
          PolCross = New sPolygon2D()
          ' A width segment centred on 0; the rectangle built from it is then moved by DistX
          ' horizontally and minZ vertically.
          LC = New sLine2D(-wCr / 2, 0, wCr / 2, 0)

          ' minZ is measured from the panel base; for example MinZ 12 with ZOffset 10 gives 2.
          minZ = Me.CrossPanels.Item(i).MinZ - Me.ZOffset
          maxZ = Me.CrossPanels.Item(i).MinZ
          distX = Me.CrossPanels.Item(i).DistX

          PolCross.MakeFromLine(LC, 0, Hcr, False)
          PolCross.Move(Me.CrossPanels.Item(i).DistX, minZ)

          'Check if it is a wall section
          If L2.Pt1.Y < -Me.MaxThickness / 2 Or L2.Pt2.Y < -Me.MaxThickness / 2 Then
            PolCross.Tag = "Section"
          End If

          ' End test using half the crossing thickness. For example, len 10 with thickness 0.3
          ' treats DistX 0.1 (at most 0.15) as the start and DistX 9.9 (above 9.85) as the end.
          If distX <= Me.CrossPanels.Item(i).Thickness * 0.5 Or _
             distX > len - Me.CrossPanels.Item(i).Thickness * 0.5 Then
            If PolCross.Tag <> "Section" Then
              ' Only one hidden face line is drawn, on the inner face: wCr/2 from the start or
              ' len-wCr/2 from the end.
              If Me.CrossPanels.Item(i).DistX <= Me.CrossPanels.Item(i).Thickness * 0.5 Then
                LC = New sLine2D(wCr / 2, minZ, wCr / 2, minZ + Hcr)
              Else
                LC = New sLine2D(len - wCr / 2, minZ, len - wCr / 2, minZ + Hcr)
              End If

              LC.DisplayTag = RCDetViewItems.WallOL.ToString
              LC.Hidden = True
              ln.Add(LC)
            End If

            LC = New sLine2D(distX, minZ, distX, minZ + Hcr)
            LC.DisplayTag = RCDetViewItems.WallCL.ToString
            ln.Add(LC)

            ' End crossing panels go to Cols, which is added to the outline polygons before
            ' merging.
            Cols.Add(PolCross)
          Else
            ' Interior crossing panels that are not sections get hidden lines on both faces at
            ' DistX plus and minus half their thickness.
            If PolCross.Tag <> "Section" Then
              LC = New sLine2D(distX - wCr / 2, minZ, distX - wCr / 2, minZ + Hcr)
              LC.DisplayTag = RCDetViewItems.WallOL.ToString
              LC.Hidden = True
              ln.Add(LC)

              LC = New sLine2D(distX + wCr / 2, minZ, distX + wCr / 2, minZ + Hcr)
              LC.DisplayTag = RCDetViewItems.WallOL.ToString
              LC.Hidden = True
              ln.Add(LC)
            End If

            LC = New sLine2D(distX, minZ, distX, minZ + Hcr)
            LC.DisplayTag = RCDetViewItems.WallCL.ToString
            ln.Add(LC)

            xsNarrow.Add(PolCross)
          End If
        Next i
      End If

      'Merge all the points
      If Cols.Count > 0 Then
        ' Adding Cols before MergeOneByOneNew makes end crossing panels part of the merged
        ' outline.
        pls.Add(Cols)
      End If
      pls.MergeOneByOneNew()
      For i = 1 To pls.Count
        pls.Polygons(i).RemoveIntermediatePoints()
      Next i

      ' Every merged outline polygon is shown as a wall outline.
      pls.AssignDispTag(RCDetViewItems.WallOL.ToString)
      out.Areas.Add(pls)

      ' Crossing panels tagged "Section" from both lists are also added as their own areas with
      ' the section display tag.
      iMax = Cols.Count()
      For iPol = 1 To iMax
        If Cols(iPol).Tag = "Section" Then
          With Cols.Polygons(iPol)
            .DisplayTag = RCDetViewItems.WallXSEle.ToString
          End With
          out.Areas.Add(Cols(iPol))
        End If
      Next iPol

      iMax = xsNarrow.Count()
      For iPol = 1 To iMax
        If xsNarrow(iPol).Tag = "Section" Then
          With xsNarrow.Polygons(iPol)
            .DisplayTag = RCDetViewItems.WallXSEle.ToString
          End With
          out.Areas.Add(xsNarrow(iPol))
        End If
      Next iPol

      ' All centre and face lines gathered above go into the view in one call.
      out.Lines.Add(ln)
    End If

    '>>Return the completed
    Return out
  End Function

  ''' <summary>
  ''' A single rectangle in the panel's own plan frame, from 0,0 to the centre-line length by
  ''' MaxThickness, so thinner objects are drawn at the largest thickness.
  ''' </summary>
  Public Function GeneratePlanPolygons() As sPolygons2D
    'Generates the polygons relative to the plan and returns the pollygon 2D
    Dim iMax As Integer = 1

    Dim len As Double = Me.CLine.Length()
    Dim Re As sRectangle2D
    Dim P As sPolygon2D
    Dim pls As sPolygons2D

    pls = New sPolygons2D(1)

    'Generate the boundary
    Re = New sRectangle2D(0, 0, len, Me.MaxThickness)
    P = New sPolygon2D(Re)

    pls(iMax) = P
    Return pls
  End Function 'GeneratePlanPolygons

  ''' <summary>
  ''' The elevation polygons are turned by -inDir degrees, meshed into strips, and the mesh is
  ''' turned back by inDir. This makes the strips follow inDir relative to the mesh's unrotated
  ''' direction; inDir 0 skips both rotations.
  ''' </summary>
  Public Function GenerateTrepMesh(ByVal inDir As Double) As sPolygons2D
    'Generates the polygons sMatrix mesh
    Dim out As sPolygons2D
    Dim pls As sPolygons2D

    'Compute the normal line
    pls = Me.GetPolygonsInElevation()
    If inDir <> 0 Then
      pls.Rotate(-inDir)
    End If

    'Generate the mesh
    out = pls.GetNetStripMesh()
    If inDir <> 0 Then
      out.Rotate(inDir)
    End If
    Return out
  End Function

  ''' <summary>
  ''' Builds polygons only for objects whose ModelID appears in inSect.ObjIDList, merges them in the
  ''' elevation frame, and meshes them twice. Horizontal quads come from the mesh as it is; vertical
  ''' quads come from polygons turned -90 degrees, with each quad turned back 90. Each quad gets
  ''' edge data, a shift to the local frame, a thickness looked up at its midpoint, and the
  ''' section's type and name.
  ''' </summary>
  Public Function GenerateDetQuadsForPierSection(inSect As sEDWallSection, inDetType As WallDetQuadTypes) As FunctionResponse
    'Generate the pier detailed quads for the section
    Dim maxObj As Integer = Me.WallObjects.Count()

    If maxObj > 0 Then
      Dim maxX, i, iMax As Integer
      Dim barDia, barLen As Double
      ' ComputeLocalBounds also refills the thickness boxes used by FindThicknessAtPoint, so it
      ' must run before any quad is placed.
      Dim bound As sBounds2D = Me.ComputeLocalBounds()
      Dim pt As New sPoint2D(bound.MinX, bound.MinY)



      Dim R As sMatrix
      Dim outVQs, outHQs, outPolys As sPolygons2D

      Dim pl As sPlane
      Dim V As sVector3

      Dim iObj, iID, iSID As Integer
      Dim objGm As sGMArea 'Design Plane
      Dim Pol As sPolygon2D
      Dim iHor As Integer
      Dim iBound As sBounds2D
      Dim HDetQ As sEDWallDetQuad
      Dim iVer As Integer
      Dim VDetQ As sEDWallDetQuad

      'Generate the restricted polygons
      outPolys = New sPolygons2D()
      maxX = inSect.ObjIDList.GetUpperBound(0)

      'Generate the elevational line
      pl = Me.WallObjects(1).AreaObj.MidPlane.ToPlane()
      V = pl.UnitNormal
      R = mVectors.GetMatrixForVectorToGlobalZ(V)

      'Generate the lines for the origin
      For iObj = 1 To maxObj
        iID = Me.WallObjects(iObj).ModelID

        ' ObjIDList is read from index 1; an ID listed twice adds the same object's polygon twice.
        For iSID = 1 To maxX
          If inSect.ObjIDList(iSID) = iID Then
            objGm = Me.WallObjects(iObj).AreaObj.MidPlane.Duplicate()
            objGm.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y, -Me.ZOffset)
            objGm.TransformByMatrix(R)

            Pol = objGm.ToPolygon2D(CoordinateTypes.Model)
            Pol.IDName = Me.WallObjects(iObj).AreaObj.IDName
            outPolys.Add(Pol)
          End If
        Next iSID
      Next iObj
      outPolys.Merge()

      For i = 1 To outPolys.Count()
        outPolys.Polygons(i).RemoveIntermediatePoints()
      Next i

      'Assign the detail quads
      barDia = Math.Max(inSect.TotAstRShearH, 0.003)

      outHQs = outPolys.GetNetStripMesh()
      iMax = outHQs.Count()
      For iHor = 1 To iMax

        HDetQ = New sEDWallDetQuad(barDia, "#4", 0.2, 0.0)
        HDetQ.Quad = outHQs(iHor)
        ' Edge conditions are checked before the move, because bound is still in the unshifted
        ' elevation frame; moving first would make the edge tests miss.
        Me.FindEdgeConditionsForDetQuad(HDetQ, bound)
        HDetQ.Quad.Move(-pt.X, -pt.Y)
        iBound = New sBounds2D(0.0)
        HDetQ.Quad.UpdateBounds(iBound)
        ' The midpoint is taken after the shift, so it is in the same frame as the thickness
        ' boxes.
        HDetQ.Thickness = Me.FindThicknessAtPoint(iBound.GetMidPoint)
        HDetQ.DetType = inDetType
        HDetQ.PanelCL = Me.CLine
        HDetQ.DesignType = inSect.DesignType
        HDetQ.WallSectID = inSect.IDName

        Me.DetQuadsHor.Add(HDetQ)
      Next iHor

      'Generate the vertical quads
      barLen = Math.Max(inSect.TotAstRBot, inSect.TotAstRTop)
      barLen = Math.Max(barLen, 0.003)

      ' outPolys is rotated in place, which is acceptable because it is not used again after
      ' meshing.
      outPolys.Rotate(-90)
      outVQs = outPolys.GetNetStripMesh()
      iMax = outVQs.Count()
      For iVer = 1 To iMax
        VDetQ = New sEDWallDetQuad(barLen, inSect.SideBarDesig, inSect.SideBarArea, 90.0)
        VDetQ.Quad = outVQs(iVer)
        VDetQ.Quad.Rotate(90)
        Me.FindEdgeConditionsForDetQuad(VDetQ, bound)
        VDetQ.Quad.Move(-pt.X, -pt.Y)
        iBound = New sBounds2D(0.0)
        VDetQ.Quad.UpdateBounds(iBound)
        VDetQ.Thickness = Me.FindThicknessAtPoint(iBound.GetMidPoint)
        VDetQ.DetType = inDetType
        VDetQ.PanelCL = Me.CLine
        VDetQ.DesignType = inSect.DesignType
        VDetQ.WallSectID = inSect.IDName

        Me.DetQuadsVer.Add(VDetQ)
      Next iVer
    End If
  End Function

  ''' <summary>
  ''' Follows the same steps as the pier generator with a floor of 0.02. It also fills edge bar
  ''' strings: top steel feeds BarsEdge2 and bottom steel feeds BarsEdge1, each chosen from the bar
  ''' set starting at the #6 match. A zero area instead gives "2-" followed by the #4 match.
  ''' </summary>
  Public Function GenerateDetQuadsForSpandrelSection(inSect As sEDWallSection, inDetType As WallDetQuadTypes) As FunctionResponse
    'Generate the spandrel detailed quads for the section
    Dim maxObj As Integer = Me.WallObjects.Count()
    Dim barNum1, barNum2 As String
    Dim barSet As sDOPrefWall = cAppDet.PrefMain.Memb.WallGroup
    barNum1 = cApp.RebarSet.FindMatchingDesig("#6")
    barNum2 = cApp.RebarSet.FindMatchingDesig("#4")

    If maxObj > 0 Then
      Dim maxX, i, iMax As Integer
      Dim barDia, barLen As Double
      Dim bound As sBounds2D = Me.ComputeLocalBounds()
      Dim pt As New sPoint2D(bound.MinX, bound.MinY)

      Dim R As sMatrix
      Dim outVQs, outHQs, outPolys As sPolygons2D

      Dim pl As sPlane
      Dim V As sVector3

      Dim iObj, iID, iSID As Integer
      Dim objGm As sGMArea 'Design Plane
      Dim iPoly As sPolygon2D
      Dim iHor As Integer
      Dim iBound As sBounds2D
      Dim HDetQ As sEDWallDetQuad
      Dim iVer As Integer
      Dim VBound As sBounds2D
      Dim VDetQ As sEDWallDetQuad

      'Generate the restricted polygons
      outPolys = New sPolygons2D()
      maxX = inSect.ObjIDList.GetUpperBound(0)

      'Generate the elevational line
      pl = Me.WallObjects(1).AreaObj.MidPlane.ToPlane()
      V = pl.UnitNormal
      R = mVectors.GetMatrixForVectorToGlobalZ(V)

      'Generate the lines for the origin
      For iObj = 1 To maxObj
        iID = Me.WallObjects(iObj).ModelID

        For iSID = 1 To maxX
          If inSect.ObjIDList(iSID) = iID Then
            objGm = Me.WallObjects(iObj).AreaObj.MidPlane.Duplicate()
            objGm.Move(-Me.CLine.Pt1.X, -Me.CLine.Pt1.Y, -Me.ZOffset)
            objGm.TransformByMatrix(R)

            iPoly = objGm.ToPolygon2D(CoordinateTypes.Model)
            iPoly.IDName = Me.WallObjects(iObj).AreaObj.IDName
            outPolys.Add(iPoly)
          End If
        Next iSID
      Next iObj
      outPolys.Merge()

      For i = 1 To outPolys.Count()
        outPolys.Polygons(i).RemoveIntermediatePoints()
      Next i

      'Assign the detail quads
      barDia = Math.Max(inSect.TotAstRShearH, 0.02)

      outHQs = outPolys.GetNetStripMesh()
      iMax = outHQs.Count()
      For iHor = 1 To iMax

        HDetQ = New sEDWallDetQuad(barDia, "#4", 0.2, 0.0)
        If inSect.TotAstRTop > 0.0 Then
          HDetQ.BarsEdge2 = cApp.RebarSet.GetBarChoiceForAst(inSect.TotAstRTop, barNum1)
        Else
          HDetQ.BarsEdge2 = "2-" & barNum2
        End If

        If inSect.TotAstRBot > 0.0 Then
          HDetQ.BarsEdge1 = cApp.RebarSet.GetBarChoiceForAst(inSect.TotAstRBot, barNum1)
        Else
          HDetQ.BarsEdge1 = "2-" & barNum2
        End If

        HDetQ.Quad = outHQs(iHor)

        Me.FindEdgeConditionsForDetQuad(HDetQ, bound)
        HDetQ.Quad.Move(-pt.X, -pt.Y)
        iBound = New sBounds2D(0.0)
        HDetQ.Quad.UpdateBounds(iBound)
        HDetQ.Thickness = Me.FindThicknessAtPoint(iBound.GetMidPoint)
        HDetQ.DetType = inDetType
        HDetQ.PanelCL = Me.CLine

        Me.DetQuadsHor.Add(HDetQ)
      Next iHor

      'Generate the vertical quads
      barLen = inSect.TotAstRShearV
      barLen = Math.Max(barLen, 0.02)

      outPolys.Rotate(-90)
      outVQs = outPolys.GetNetStripMesh()
      iMax = outVQs.Count()
      For iVer = 1 To iMax
        VDetQ = New sEDWallDetQuad(barLen, "#4", 0.2, 90.0)
        VDetQ.Quad = outVQs(iVer)
        VDetQ.Quad.Rotate(90)
        Me.FindEdgeConditionsForDetQuad(VDetQ, bound)
        VDetQ.Quad.Move(-pt.X, -pt.Y)
        VBound = New sBounds2D(0.0)
        VDetQ.Quad.UpdateBounds(VBound)
        VDetQ.Thickness = Me.FindThicknessAtPoint(VBound.GetMidPoint)
        VDetQ.DetType = inDetType
        VDetQ.PanelCL = Me.CLine
        Me.DetQuadsVer.Add(VDetQ)
      Next iVer
    End If
  End Function

  ''' <summary>
  ''' Stores the quad's bounds and copies the panel's start, end and above edge data onto the quad
  ''' where it lies within 100 times the point-merge tolerance of the panel bounds. No bottom edge
  ''' is checked. ByRef lets the changes reach the caller's variable even if the quad is a value
  ''' type.
  ''' </summary>
  Private Sub FindEdgeConditionsForDetQuad(ByRef inQd As sEDWallDetQuad, inBound As sBounds2D)
    Dim BodDetQd As sBounds2D
    BodDetQd = New sBounds2D(0.0)
    inQd.Quad.UpdateBounds(BodDetQd)
    Dim eps As Double = cApp.Tol.PointMerge * 100

    ' Stored before the caller shifts the quad, so every quad's Bounds share the unshifted
    ' elevation frame that UpdateQuadConnectivityForAdjQuads compares.
    inQd.Bounds = BodDetQd

    'Check the min bounds
    If Math.Abs(BodDetQd.MinX - inBound.MinX) <= eps Then
      inQd.Edges.Item(WallEdgeLocations.AtStart) = Me.Edges.Item(WallEdgeLocations.AtStart)
    End If

    If Math.Abs(BodDetQd.MaxX - inBound.MaxX) <= eps Then
      inQd.Edges.Item(WallEdgeLocations.AtEnd) = Me.Edges.Item(WallEdgeLocations.AtEnd)
    End If

    'Check the max bounds
    If Math.Abs(BodDetQd.MaxY - inBound.MaxY) <= eps Then
      inQd.Edges.Item(WallEdgeLocations.Above) = Me.Edges.Item(WallEdgeLocations.Above)
    End If
  End Sub

  ''' <summary>
  ''' Compares each horizontal quad with every other one, so the work is quadratic in their number.
  ''' Edges 1, 2 and 3 of a quad become continuous, at MaxThickness, when a neighbour abuts its
  ''' left, right or top side and fully spans that side. Example: quad A at X 0..2, Y 0..3 and quad
  ''' B at X 2..5, Y 0..3 give A edge 2 and B edge 1. Vertical quads are not checked.
  ''' </summary>
  Public Function UpdateQuadConnectivityForAdjQuads() As FunctionResponse
    Dim numD, iQd, iQl As Integer

    Dim BodDetQd, jBound As sBounds2D
    Dim eps As Double = cApp.Tol.PointMerge * 100

    numD = Me.DetQuadsHor.Count()
    'Loop though each quad and check against other quads (Horizontal)
    For iQd = 1 To numD
      BodDetQd = Me.DetQuadsHor.Item(iQd).Bounds
      For iQl = 1 To numD
        If iQd <> iQl Then
          jBound = Me.DetQuadsHor.Item(iQl).Bounds

          'Check the min bounds
          If Math.Abs(BodDetQd.MinX - jBound.MaxX) <= eps Then
            'Check the Y bounds
            If jBound.MinY <= BodDetQd.MinY And jBound.MaxY >= BodDetQd.MaxY Then
              Me.DetQuadsHor.Items(iQd).Edges.Items(1).EdgeType = WallPanelEdgeTypes.Continuous
              Me.DetQuadsHor.Items(iQd).Edges.Items(1).Thickness = Me.MaxThickness
            End If
          End If

          'Check the max bounds
          If Math.Abs(BodDetQd.MaxX - jBound.MinX) <= eps Then
            'Check the Y bounds
            If jBound.MinY <= BodDetQd.MinY And jBound.MaxY >= BodDetQd.MaxY Then
              Me.DetQuadsHor.Items(iQd).Edges.Items(2).EdgeType = WallPanelEdgeTypes.Continuous
              Me.DetQuadsHor.Items(iQd).Edges.Items(2).Thickness = Me.MaxThickness
            End If
          End If

          'Check the max bounds
          If Math.Abs(BodDetQd.MaxY - jBound.MinY) <= eps Then
            'Check the X bounds
            If jBound.MinX <= BodDetQd.MinX And jBound.MaxX >= BodDetQd.MaxX Then
              Me.DetQuadsHor.Items(iQd).Edges.Items(3).EdgeType = WallPanelEdgeTypes.Continuous
              Me.DetQuadsHor.Items(iQd).Edges.Items(3).Thickness = Me.MaxThickness
            End If
          End If
        End If
      Next iQl
    Next iQd
  End Function
#End Region 'End of Structure Functions

#Region "IComparable Implementation"
  ''' <summary>
  ''' Returns PartailMatch only when length, angle, MaxThickness, Height and both quad counts agree
  ''' and every quad matches its counterpart at the same index, so quad order matters. Any other
  ''' case, including an exception such as obj not being a panel, returns None.
  ''' </summary>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
    'Compare the two structures to see if they are the same
    Dim res As ObjectCompareResults
    Dim oth As sEDWallPanel, flagMatch, dQMismatch As Boolean
    Dim i, iMax As Integer

    Try
      res = ObjectCompareResults.None
      oth = CType(obj, sEDWallPanel)

      'Check general plan lines
      If cApp.IsEqual(Me.CLine.Length(), oth.CLine.Length()) And _
         cApp.IsEqual(Me.CLine.AngleDeg(), oth.CLine.AngleDeg()) Then
        ' Reset on each call so an earlier outcome cannot carry into this comparison.
        flagMatch = False

        'Check the thickness and height
        If cApp.IsEqual(Me.MaxThickness, oth.MaxThickness) And
           cApp.IsEqual(Height, oth.Height) Then

          'Check the detailed quad counts
          If Me.DetQuadsHor.Count() = oth.DetQuadsHor.Count() And
             Me.DetQuadsVer.Count() = oth.DetQuadsVer.Count() Then
            'Check all the detailed quads
            dQMismatch = False
            iMax = Me.DetQuadsHor.Count()
            For i = 1 To iMax
              If Not cApp.CompareObjectsMatch(Me.DetQuadsHor.Item(i), oth.DetQuadsHor.Item(i), False) Then
                dQMismatch = True
                Exit For
              End If
            Next i

            iMax = Me.DetQuadsVer.Count()
            For i = 1 To iMax
              If Not cApp.CompareObjectsMatch(Me.DetQuadsVer.Item(i), oth.DetQuadsVer.Item(i), False) Then
                dQMismatch = True
                Exit For
              End If
            Next i

            'Match only if no quad mismatched
            flagMatch = Not dQMismatch
          End If

          'Mark as a partial match if there was a match
          If flagMatch Then
            res = ObjectCompareResults.PartailMatch
          End If
        End If
      End If

    Catch ex As Exception
    End Try

    Return res
  End Function 'CompareTo
#End Region 'IComparable Implementation

End Structure
#End Region
