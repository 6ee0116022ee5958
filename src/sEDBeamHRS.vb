' ******************************************************************************
' ******************************************************************************
' ***
' *** Structure: sEDBeamHRS
' ***
Option Explicit On

Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel

#Region "sEDBeamHRS Structure "

Public Structure sEDBeamHRS : Implements IComparable
  Public ModelID As Integer
  Public IDName As String
  Public Caption As String
  Public StoryID As Integer
  Public CLine As sLine3D
  Public Offset1, Offset2 As Double
  Public XSection As sSDBeamXS
  Public IsMaster As Boolean
  Public MasterID As String
  Public SimilarList As String
  Public IsComposite As Boolean
  Public CompXS As String
  Public CompFy As Double
  Public StudLayout As String
  Public StudDia As Double
  Public Camber As Double
  Public ReacLeft, ReacRight As Double
  Public CompRatio As Double
  Public Shored As Boolean

#Region "      overrides"
  ''' <summary>
  ''' Elevation bounds: X spans 0 to the line length, Y spans -Depth to Depth2 about the reference
  ''' line, and Near/Far come from the flange widths.
  ''' </summary>
  Public Overloads Function ComputeEleBounds() As sBounds2D
    Dim tReturn As New sBounds2D(0)
    Dim tMaxVert As Double = Single.MinValue
    Dim tMinVert As Double = Single.MaxValue
    Dim tZee As Double
    '---
    tReturn.MinX = 0
    tReturn.MaxX = Me.CLine.Length
    tZee = 0
    tReturn.MaxY = tZee + Me.XSection.Depth2
    tReturn.MinY = tZee - Me.XSection.Depth
    tMaxVert = -Me.XSection.BotB / 2
    ' This keeps the larger half width. BotB 8 and TopB 10 give Near -5 and Far 5.
    tMaxVert = System.Math.Min((tMaxVert), (-Me.XSection.TopB / 2)) ' biggie
    tMinVert = -tMaxVert
    tReturn.Far = tMinVert
    tReturn.Near = tMaxVert
    '---
    Return tReturn
  End Function 'ComputeEleBounds for elevation
#End Region 'overrides

#Region "       Create a sSDRCContBeam to find the cell for this beam"
  ''' <summary>
  ''' One section range covering the full line length. XSRange is 1-based, so slot 0 stays empty.
  ''' Offsets are not subtracted here.
  ''' </summary>
  Public Function ToSDRCContBeam() As sSDRCContBeam
    Dim tReturn As New sSDRCContBeam
    '--- init
    tReturn.CLine = Me.CLine.ToLine2D
    ReDim tReturn.XSRange(1)
    tReturn.XSRange(1).XS = Me.XSection
    tReturn.XSRange(1).X1 = 0
    tReturn.XSRange(1).X2 = Me.CLine.Length
    '--- finally
    Return tReturn
  End Function 'ToSDRCContBeam

#End Region '    Create a sSDRCContBeam to find the cell for this beam

#Region "      Generate a polygon with just the XS in Elevation in True Space"

  Public Function GetPolygonsInElevation() As sPolygons2D
    Dim tLen As Integer
    Dim i As Integer
    Dim tBotY, tPY As Double
    Dim tLine As sLine2D = Me.CLine.ToLine2D
    Dim tPolys As sPolygons2D = Me.XSection.GetPolygons(True) ' note sends all the data for the asym XS
    '---
    Dim tLenY As Double = tLine.Length - (Me.Offset1 + Me.Offset2)
    Dim tPtsX As sPoints2D
    Try
      tPY = -Me.XSection.BotB / 2
      tBotY = -Me.XSection.Depth
    Catch ex As Exception
      tPY = 0
      tBotY = -12 '--- theoretically should never happen but code is currently dropping early
    End Try
    tPolys.Rotate(90) ' puts the flanges on the up and down or y
    ' The visible points of the first rotated polygon split the section into strips. n points
    ' give n - 1 strips.
    tPtsX = tPolys.Polygons(1).GetVisiblePointsOnXAxis
    tLen = tPtsX.Count
    ' Replaces the section polygons with the strips. There is no Preserve, so the old shapes are
    ' dropped.
    ReDim tPolys.Polygons(tLen - 1)
    For i = 1 To (tLen - 1)
      tPolys.Polygons(i).MakeFromLineAlongX(New sLine2D(tPtsX.Item(i), tPtsX.Item(i + 1)), tLenY, 0, False)
    Next i
    tPolys.Rotate(90)
    ' Shifts the strips so they begin at Offset1 instead of at the line start.
    tPolys.Move(Me.Offset1, 0)
    '--- we are done
    Return tPolys ' in elevation
  End Function 'GetPolygonsInElevation

#End Region '   Generate a polygon with just the XS in Elevation in True Space

#Region " Read From XML "
  ''' <summary>
  ''' Reads the beam until inEndTag. CLine is one attribute line (X1, Y1, Z1, X2, Y2, Z2, as
  ''' sLine3D.WriteToXML writes it) and the section an SDBeamXS node.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "ModelID", "ObjectID" : Me.ModelID = inFile.ValInteger
        Case "IDName" : Me.IDName = inFile.ValString
        Case "Caption" : Me.Caption = inFile.ValString
        Case "StoryID" : Me.StoryID = inFile.ValInteger
        Case "CLine" : Me.CLine = New sLine3D(inFile.AttributesDouble(","))
        Case "Offset1" : Me.Offset1 = inFile.ValDouble
        Case "Offset2" : Me.Offset2 = inFile.ValDouble
        Case "SDBeamXS" : Me.XSection.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "IsComposite" : Me.IsComposite = inFile.ValBool
        Case "CompXS" : Me.CompXS = inFile.ValString
        Case "CompFy" : Me.CompFy = inFile.ValDouble
        Case "StudLayout" : Me.StudLayout = inFile.ValString
        Case "StudDia" : Me.StudDia = inFile.ValDouble
        Case "Camber" : Me.Camber = inFile.ValDouble
        Case "ReacLeft" : Me.ReacLeft = inFile.ValDouble
        Case "ReacRight" : Me.ReacRight = inFile.ValDouble
        Case "CompRatio" : Me.CompRatio = inFile.ValDouble
        Case "Shored" : Me.Shored = inFile.ValBool
        Case inEndTag
          Exit Do
      End Select
    Loop
    Return True
  End Function 'ReadFromXML
#End Region 'Read From XML

#Region "Icomparable "
  '''<summary>
  ''' Compares this instance to a specified object and returns an indication of their relative values.
  '''</summary>
  ''' <param name="obj">An object to compare, or a null reference</param>
  ''' <returns>-1, this instance is less than <paramref name="obj"/>
  ''' 0 this instance is equal to <paramref name="obj"/>
  ''' 1 this instance is greater than <paramref name="obj"/>
  ''' 2-- this instance whose length is equal.  the crosssection sBounds are overlapping.  <paramref name="obj"/>
  ''' 3-- this instance whose length is equal.  the crosssection match.  <paramref name="obj"/>
  '''</returns>
  '''<remarks></remarks>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    ' Only None or PartailMatch is returned. PartailMatch needs lengths equal per cApp.IsEqual
    ' and matching sections.
    Dim tRtnVal As ObjectCompareResults = ObjectCompareResults.None
    Dim tFromObj As sEDBeamHRS
    Try
      ' A boxed object of another type throws here, and the result stays None.
      tFromObj = CType(obj, sEDBeamHRS)
      If cApp.IsEqual(Me.CLine.Length, tFromObj.CLine.Length) Then
        '--- check the xsection
        If cApp.CompareObjectsMatch(Me.XSection, tFromObj.XSection, False) Then
          tRtnVal = ObjectCompareResults.PartailMatch ' length and xsection
        End If
      End If
    Catch ex As Exception
      '--- if bad object type then just fall through
    End Try
    Return tRtnVal
  End Function 'CompareTo

#End Region ' ICompare

End Structure 'sEDBeamHRS

#End Region 'sEDBeamHRS Struct
