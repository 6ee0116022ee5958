' ******************************************************************************
' ******************************************************************************
' ***
' *** Class: sEDColumnHRS
' ***
Option Strict Off
Option Explicit On


Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel

#Region " sEDColumnHRS structure "

Public Structure sEDColumnHRS : Implements System.IComparable
  Public ModelID As Integer
  Public IDName As String
  Public Caption As String
  Public StoryID As Integer
  Public CLine As sLine3D
  Public XSAngle As Double ' in degrees
  Public XSection As sSDBeamXS ' sSDRect2X2
  Public IsMaster As Boolean
  Public SimilarList As String
  Public MasterID As String

  ''' <summary>
  ''' Base elevation. This takes Pt1 as the bottom end, as IsValid requires.
  ''' </summary>
  Public Function ZOffset() As Double
    Return Me.CLine.Pt1.Z
  End Function 'ZOffset

  Public Function Height() As Double
    Return Math.Abs(Me.CLine.Pt2.Z - Me.CLine.Pt1.Z)
  End Function 'Height

  '''<summary>
  ''' Determines if this sEDColumnHRS is valid
  ''' all we check here is does it really exist and is it vertical
  '''</summary>
  '''<return>True if valid</return>
  Public Function IsValid() As Boolean
    ' Valid only for a nonzero vertical line with Pt2 above Pt1. Any other case falls through
    ' and returns False.
    If (Me.CLine.Length > 0) AndAlso _
    ((cApp.IsEqual(Me.CLine.Pt1.X, Me.CLine.Pt2.X)) And _
    (cApp.IsEqual(Me.CLine.Pt1.Y, Me.CLine.Pt2.Y)) And _
    (Me.CLine.Pt2.Z > Me.CLine.Pt1.Z)) Then
      Return True
    End If
  End Function

  Public Function ToSDRCColumn() As sSDRCColumn
    Dim tReturn As New sSDRCColumn
    ' The plan position comes from Pt1 only, and Location is always Below.
    tReturn.Center = Me.CLine.Pt1.ToPoint2D
    tReturn.Height = Me.Height
    tReturn.Location = WallColLocationTypes.Below
    tReturn.XSection = Me.XSection
    Return tReturn
  End Function 'ToSDRCColumn

#Region "       Generate a polygon with just the XS in Plan in True Space"

  Public Function GetPolygonsInPlan() As sPolygons2D
    Dim tPolys As sPolygons2D = Me.XSection.GetPolygons(True) ' note sends all the data for the asym XS
    '--- turned by -(XSAngle + 90) as the framing plans turn the section, then moved
    tPolys.Rotate(-(Me.XSAngle + 90))
    tPolys.Move(Me.CLine.Pt1.X, Me.CLine.Pt1.Y)
    '--- we are done
    Return tPolys ' in plan
  End Function 'GetPolygonsInPlan

#End Region '   Generate a polygon with just the XS in Plan in True Space

  ''' <summary>
  ''' The column seen in elevation along inLine (X along the line from Pt1, Y from 0 up to its
  ''' height), when it stands partly in front of the line within inViewDepth.
  ''' </summary>
  Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolygons2D
    Return mDetailingETABS.GetPolygonsInElevationFromPlan(Me.GetPolygonsInPlan(), inLine, inViewDepth, 0, Me.Height)
  End Function 'GetPolygonsInElevation

  ''' <summary>
  ''' Reads the column until inEndTag: ids, story, CLine attribute line, XSAngle and the
  ''' SDBeamXS section node.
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
        Case "XSAngle" : Me.XSAngle = inFile.ValDouble
        Case "SDBeamXS" : Me.XSection.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          Exit Do
      End Select
    Loop
    Return True
  End Function 'ReadFromXML

#Region "       Icomparable "
  ''' <summary>
  ''' Same rule as the beam comparison: None or PartailMatch, where PartailMatch needs equal
  ''' length and matching sections.
  ''' </summary>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    Dim tRtnVal As ObjectCompareResults = ObjectCompareResults.None
    Dim tTol As Double
    Dim tFromObj As sEDColumnHRS
    Dim tBool As Boolean
    Try
      tFromObj = CType(obj, sEDColumnHRS)
      tTol = cApp.Tol.PointMerge
      If cApp.IsEqual(Me.CLine.Length, tFromObj.CLine.Length) Then
        '--- check the xsection
        tBool = False
        If cApp.CompareObjectsMatch(Me.XSection, tFromObj.XSection, False) Then
          tRtnVal = ObjectCompareResults.PartailMatch ' length and xsection
        End If
      End If
    Catch ex As Exception
      '--- if bad object type then just fall through
    End Try
    Return tRtnVal
  End Function 'CompareTo
#End Region 'Icomparable

End Structure 'sEDColumnHRS

#End Region ' sEDColumnHRS structure
