''' <summary>
''' A point in space. W is a spare weight: sGMPoint.TransformByMatrix takes a W of zero as 1.
''' </summary>
Public Structure sPoint3D

    Public X As Double
    Public Y As Double
    Public Z As Double
    Public W As Double

    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double)
        X = inX
        Y = inY
        Z = inZ
    End Sub

    ''' <summary>
    ''' As sGMPoint's: slot 0 is ignored and X, Y, Z come from 1 to 3; missing slots stay zero.
    ''' </summary>
    Public Sub New(ByVal inVars() As Double)
        Dim UB As Integer = inVars.GetUpperBound(0)
        If UB > 0 Then X = inVars(1)
        If UB > 1 Then Y = inVars(2)
        If UB > 2 Then Z = inVars(3)
    End Sub

    Public Function ToPoint2D() As sPoint2D
        Return New sPoint2D(X, Y)
    End Function

    Public Function ToVector3() As sVector3
        Return New sVector3(X, Y, Z)
    End Function

    ''' <summary>
    ''' Takes X and Y of the plan point; Z is kept.
    ''' </summary>
    Public Sub FromPoint2D(ByVal inPt As sPoint2D)
        X = inPt.X
        Y = inPt.Y
    End Sub

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        X += inDx
        Y += inDy
        Z += inDz
    End Sub

    ''' <summary>
    ''' Turns about the Z axis by the cosine inCX and sine inCY, as sGMPoint.RotateAboutZ.
    ''' </summary>
    Public Sub RotateAboutZ(ByVal inCX As Double, ByVal inCY As Double)
        Dim tX As Double = X
        Dim tY As Double = Y
        X = tX * inCX + tY * inCY
        Y = -tX * inCY + tY * inCX
    End Sub

    Public Function DistanceFromPoint(ByVal inPt As sPoint3D) As Double
        Return Math.Sqrt((X - inPt.X) ^ 2 + (Y - inPt.Y) ^ 2 + (Z - inPt.Z) ^ 2)
    End Function

    ''' <summary>
    ''' Within Tol.PointMerge, inclusive, as sPoint2D.CheckOnPoint.
    ''' </summary>
    Public Function CheckOnPoint(ByVal inPt As sPoint3D) As Boolean
        Return DistanceFromPoint(inPt) <= cApp.Tol.PointMerge
    End Function

    ''' <summary>
    ''' One attribute line, &lt;Point3D X=".." Y=".." Z=".."/&gt; unless another tag is given.
    ''' FromAttrPairList reads it back.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, Optional ByVal inTag As String = "Point3D") As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "X", cApp.DblToStr(X), "Y", cApp.DblToStr(Y), "Z", cApp.DblToStr(Z))
        Return True
    End Function

    ''' <summary>
    ''' Takes X, Y and Z from a list made by cXMLFile.AttributesPairString; a missing one gives 0.
    ''' </summary>
    Public Sub FromAttrPairList(ByVal inList() As String)
        X = cXMLFile.FindDblAttrFromPairList(inList, "X", 0)
        Y = cXMLFile.FindDblAttrFromPairList(inList, "Y", 0)
        Z = cXMLFile.FindDblAttrFromPairList(inList, "Z", 0)
    End Sub

End Structure
