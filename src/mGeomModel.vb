' Geometry helpers for chaining line segments, comparing points and lines within a tolerance,
' building an arrow head in 3D, and writing or reading a parametric cross-section polygon as XML.
' ReadPolygonFromXML gathers tag values into an sObjParams list through AddParameters, builds an
' area for the named shape, then applies the optional void flag and position offset, which
' ExpandListToDouble parses. Point comparisons fall back to the application-wide merge tolerance
' in cApp.Tol.PointMerge when no tolerance is given. Option Compare Text makes every string
' comparison here ignore case, so tags and shape names such as "rect" or "RECT" still match.
Option Compare Text
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Module mGeomModel


    '******** Start of Old Geom Stuff

    Private Function FindLineSegmentOnRight(ByRef inLines() As sGMLine, ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean) As String

        'Purpose: Adds into a string, all lines whose end might join inLines(curIndex))
        '         Used by CreateConListFromLines2D procedure

        Dim li As Integer

        'Checks all lines for end points
        '       1. connecting to the end of inLines(curIndex))
        '       2. in the same direction

        Dim numLines As Integer
        ' The upper bound of isJoined sets how many lines are scanned, from 1 up, so isJoined and
        ' inLines must share that bound and index 0 is never examined.
        numLines = UBound(isJoined)
        Dim pt21, pt22, pt23, pt24 As sGMPoint
        Dim pt1 As sGMPoint
        pt1 = inLines(curIndex).Pt1
        Dim pt2 As sGMPoint
        pt2 = inLines(curIndex).Pt2
        'Lets consider point 2
        For li = 1 To numLines
            If Not isJoined(li) Then
                pt22 = inLines(li).Pt1
                ' A candidate continues the chain on the right when its start coincides with this
                ' line's end within the merge tolerance and its far end stays collinear. For
                ' example, (0,0)-(1,0) is continued by (1,0)-(2,0) but not by (1,0)-(1,1).
                If CheckTwoPointsSame(pt2, pt22, cApp.Tol.PointMerge) Then
                    pt23 = inLines(li).Pt2
                    If mVectors.CheckThreePointsInLine(pt1, pt2, pt23) Then
                        ' The index is appended and marked joined before recursing, so no line is
                        ' taken twice and the search resumes from the newly added line. Exit For
                        ' keeps one successor per step. Str puts a leading space before positive
                        ' numbers. The chain comes back to the caller through the ByRef oldConList
                        ' and isJoined.
                        oldConList = oldConList & " " & Str(li)
                        isJoined(li) = True
                        FindLineSegmentOnRight(inLines, oldConList, li, isJoined)
                        Exit For
                    End If
                End If
            End If

        Next li

    End Function

    ''' <summary>
    ''' Mirror of FindLineSegmentOnRight that walks backwards from the start of inLines(curIndex),
    ''' looking for a line whose end meets that start and whose own start is collinear with the
    ''' current line.
    ''' </summary>
    Private Function FindLineSegmentOnLeft(ByRef inLines() As sGMLine, ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean) As String

        'Purpose: Adds into a string, all lines whose end might join inLines(curIndex))
        '         Used by CreateConListFromLines2D procedure

        Dim li As Integer

        'Checks all lines for end points
        '       1. connecting to the start of inLines(curIndex))
        '       2. in the same direction

        Dim numLines As Integer
        numLines = UBound(isJoined)
        Dim pt21, pt22, pt23, pt24 As sGMPoint
        Dim pt1 As sGMPoint
        pt1 = inLines(curIndex).Pt1
        Dim pt2 As sGMPoint
        pt2 = inLines(curIndex).Pt2
        'Lets consider point 1
        For li = 1 To numLines
            If Not isJoined(li) Then
                pt22 = inLines(li).Pt2
                If CheckTwoPointsSame(pt1, pt22, cApp.Tol.PointMerge) Then
                    pt21 = inLines(li).Pt1
                    If mVectors.CheckThreePointsInLine(pt21, pt1, pt2) Then
                        ' Prepending instead of appending keeps the space-separated list in path
                        ' order from the first segment to the last.
                        oldConList = Str(li) & " " & oldConList
                        isJoined(li) = True
                        FindLineSegmentOnLeft(inLines, oldConList, li, isJoined)
                        Exit For
                    End If
                End If
            End If

        Next li

    End Function


    Public Function CheckTwoLinesSame(ByRef inLin1 As sGMLine, ByRef inLin2 As sGMLine) As Boolean

        ' And binds tighter than Or, so the lines match when their endpoints agree either in the
        ' same order or reversed. For example, (0,0)-(1,0) matches (1,0)-(0,0).
        If CheckTwoPointsSame(inLin1.Pt1, inLin2.Pt1) And CheckTwoPointsSame(inLin1.Pt2, inLin2.Pt2) Or CheckTwoPointsSame(inLin1.Pt1, inLin2.Pt2) And CheckTwoPointsSame(inLin1.Pt2, inLin2.Pt1) Then
            Return True
        End If

        Return False

    End Function

    Public Function CheckTwoPointsSame(ByRef Pt1 As sGMPoint, ByRef Pt2 As sGMPoint, Optional ByRef inTol As Double = 0) As Boolean

        ' Zero means "use the global merge tolerance". Because inTol is ByRef, a caller's variable
        ' passed in as zero is overwritten with that tolerance.
        If inTol = 0 Then
            inTol = cApp.Tol.PointMerge
        End If
        Return Pt1.CheckOnPoint(Pt2, inTol)

    End Function
    Public Function Make3DArrowHead(ByVal inDir As sVector3, ByVal inL As Double, ByVal inB As Double, _
                                    ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double, Optional ByVal inDispTag As String = "") As sGMArea()

        Dim tMat, WorldMat As sMatrix


        Dim Faces As sGMAreas
        Dim Sol As sGMSolid
        ' A unit pyramid is scaled by inB across and inL along Z, combined with the matrix that
        ' turns global Z onto inDir, and transformed in one step.
        Sol.MakePyramid()
        Faces.Areas = Sol.Faces.Areas

        tMat = sMatrix.Scaling(CSng(inB), CSng(inB), CSng(inL))
        WorldMat = mVectors.GetMatrixForGlobalZToVector(inDir)
        tMat = sMatrix.Multiply(tMat, WorldMat)
        Faces.TransformByMatrix(tMat)

        ' Translation is applied as a separate, later transform, so the position is not itself
        ' scaled or rotated.
        tMat = sMatrix.Translation(CSng(inX), CSng(inY), CSng(inZ))
        Faces.TransformByMatrix(tMat)

        Return Faces.Areas

    End Function

    ''' <summary>
    ''' Writes only the shape name and the six dimensions. Void, Position and Rotation, which
    ''' ReadPolygonFromXML accepts, are not written. A polygon with no parameters produces an empty
    ''' node.
    ''' </summary>
    Function WritePolygonToXML(ByVal inPg As sGMAreas, ByVal inTag As String, ByRef inFile As cXMLFile, ByVal inTabs As Integer)

        inFile.WriteNodeStart(inTag, inTabs)
        If Not inPg.Params.Params Is Nothing Then
            inFile.WriteValueLine("Shape", inPg.Params("Shape"), inTabs + 1)
            inFile.WriteValueLine("B1", inPg.Params("B1"), inTabs + 1)
            inFile.WriteValueLine("B2", inPg.Params("B2"), inTabs + 1)
            inFile.WriteValueLine("B3", inPg.Params("B3"), inTabs + 1)
            inFile.WriteValueLine("H1", inPg.Params("H1"), inTabs + 1)
            inFile.WriteValueLine("H2", inPg.Params("H2"), inTabs + 1)
            inFile.WriteValueLine("H3", inPg.Params("H3"), inTabs + 1)
        End If
        inFile.WriteNodeEnd(inTag, inTabs)
    End Function

    Public Function ReadPolygonFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sGMAreas


        Dim c As sObjParam
        Dim Params As sObjParams

        Dim B1, B2, H1, H2, B3, H3 As Double
        Dim outPG As sGMArea
        Dim outPGs As sGMAreas
        Dim tShape As cXSShapeParametric
        Dim Pt3 As sPoint3D

        Dim Shape, tPrm As String

        ' Reads one tagged line at a time until end of file, a "/Polygon" tag or the caller's end
        ' tag. Unrecognised tags are skipped. Alternate names such as B, Bf, H and Hf are stored
        ' under the same IDs as B1, B2, H1 and H2.
        While Not inFile.EOF
            inFile.ReadNextLine()
            tPrm = inFile.TagText
            Select Case tPrm
                Case "Shape"
                    AddParameters(Params, "Shape", "Shape", inFile.ValString, DataTypes.GenString)
                Case "B1", "B"
                    AddParameters(Params, "B1", "Width", inFile.ValDouble, DataTypes.XSSize)

                Case "B2", "Bf"
                    AddParameters(Params, "B2", "Width-2", inFile.ValDouble, DataTypes.XSSize)

                Case "B3"
                    AddParameters(Params, "B3", "Width-3", inFile.ValDouble, DataTypes.XSSize)

                Case "H1", "H"
                    AddParameters(Params, "H1", "Depth", inFile.ValDouble, DataTypes.XSSize)

                Case "H2", "Hf"
                    AddParameters(Params, "H2", "Depth-2", inFile.ValDouble, DataTypes.XSSize)

                Case "H3"
                    AddParameters(Params, "H3", "Depth-3", inFile.ValDouble, DataTypes.XSSize)

                Case "Void"
                    AddParameters(Params, "Void", "True", inFile.ValString, DataTypes.GenString)

                Case "Position"
                    ' For Position and Rotation, the raw text is stored both as the caption and as
                    ' the value.
                    AddParameters(Params, "Position", inFile.ValString, inFile.ValString, DataTypes.GenString)

                Case "Rotation"
                    AddParameters(Params, "Rotation", inFile.ValString, inFile.ValString, DataTypes.GenString)



                Case "/Polygon"
                    Exit While
                Case inEndTag
                    Exit While
            End Select

        End While

        ' The shape name picks the builder, and each shape reads only the dimensions it needs from
        ' the collected parameters.
        Shape = CStr(Params("Shape"))
        Select Case Shape

            Case "Rectangle", "Rectangular", "Rect"
                B1 = CDbl(Params("B1"))
                H1 = CDbl(Params("H1"))
                outPG.MakeRectangleXY(0, 0, B1, H1, True)
                ' The rectangle is built from the origin corner and then shifted back by half its
                ' size so it is centred. For example, B1=4 and H1=2 give corners (-2,-1) and
                ' (2,1).
                outPG.Move(-0.5 * B1, -0.5 * H1, 0)

            Case "Tee", "T", "T-Shape"
                B1 = CDbl(Params("B1"))
                H1 = CDbl(Params("H1"))
                B3 = CDbl(Params("B3"))
                H2 = CDbl(Params("H2"))
                tShape = New cXSShapeParamTee(B1, H1, B3, H2)
                outPG = tShape.Polygons(1).ToGMArea
                outPG.Move(-0.5 * B1, -0.5 * H1, 0)

            Case "I", "W", "I-Shape"
                B1 = CDbl(Params("B1"))
                H1 = CDbl(Params("H1"))
                B2 = CDbl(Params("B2"))
                H2 = CDbl(Params("H2"))
                B3 = CDbl(Params("B3"))
                H3 = CDbl(Params("H3"))
                ' A zero B2 or H3 falls back to B1 or H2 respectively.
                If B2 = 0 Then B2 = B1
                If H3 = 0 Then H3 = H2
                tShape = New cXSShapeParamI(B1, H1, B3, H2)
                outPG = tShape.Polygons(1).ToGMArea
                outPG.Move(-0.5 * B1, -0.5 * H1, 0)

            Case "C", "C-Shape"
                B1 = CDbl(Params("B1"))
                H1 = CDbl(Params("H1"))
                B2 = CDbl(Params("B2"))
                H2 = CDbl(Params("H2"))
                B3 = CDbl(Params("B3"))
                H3 = CDbl(Params("H3"))
                If B2 = 0 Then B2 = B1
                If H3 = 0 Then H3 = H2
                tShape = New cXSShapeParamC(B1, H1, B3, H2)
                ' Unlike the other shapes, the C section gets no centring move and stays where
                ' cXSShapeParamC places it.
                outPG = tShape.Polygons(1).ToGMArea

        End Select

        ' One slot is allocated and filled at index 1, matching the 1-based collections used
        ' throughout.
        outPGs = New sGMAreas(1)
        If CBool(Params("Void")) = True Then outPG.IsVoid = True
        ' A position such as "10,5,0" is expanded to doubles and added as an offset after any
        ' centring.
        If Not Params("Position") = "" Then
            Pt3 = New sPoint3D(ExpandListToDouble(CStr(Params("Position"))))
            outPG.Move(Pt3.X, Pt3.Y, Pt3.Z)
        End If

        outPGs(1) = outPG

        ' The parameter list is attached to the result so WritePolygonToXML can write the same
        ' values back.
        outPGs.Params = Params
        Return outPGs
    End Function

    ''' <summary>
    ''' Grows a 1-based parameter array by one entry per call. The first call creates slots 0 and 1
    ''' and fills slot 1, leaving slot 0 unused. Every field is stored as text, including the value
    ''' and the type.
    ''' </summary>
    Public Function AddParameters(ByRef inParams As sObjParams, ByVal inID As String, ByVal inCap As String, ByVal inVal As Object, ByVal inParamType As DataTypes, Optional ByVal inDesc As String = "") As sObjParam
        Dim n As Integer
        If inParams.Params Is Nothing Then
            n = 1
            ReDim inParams.Params(n)
        Else
            n = inParams.Params.GetUpperBound(0) + 1
            ReDim Preserve inParams.Params(n)
        End If

        With inParams.Params(n)
            .Label = inCap
            .ParamType = CStr(inParamType)
            .IDName = inID
            .Value = CStr(inVal)
            .Desc = inDesc
        End With
        Return inParams.Params(n)

    End Function

    ''' <summary>
    ''' Splits on any character of inSep and returns a 1-based array with index 0 left at zero. For
    ''' example, "1,2,3" gives elements 1 to 3 equal to 1, 2 and 3. CDbl throws on a non-numeric
    ''' item. Blank input gives an array holding only index 0.
    ''' </summary>
    Public Function ExpandListToDouble(ByVal inVal As String, Optional ByVal inSep As String = ",") As Double()
        Dim realVal() As Double
        Dim i, n As Integer
        Dim tVars() As String
        Dim tSplit() As Char
        tSplit = inSep.ToCharArray
        inVal = inVal.Trim()
        If inVal <> "" Then
            tVars = inVal.Split(tSplit)
            n = tVars.GetUpperBound(0)
            ReDim realVal(n + 1)
            For i = 0 To n
                realVal(i + 1) = CDbl(tVars(i))
            Next
            Return realVal
        Else
            ReDim realVal(n)
            Return realVal
        End If


    End Function

End Module
