Option Compare Text

''' <summary>
''' The ordered list of transform steps (move, rotate, scale, mirror) applied to a graphic object,
''' each with its coordinate system and three values, so it can be stored and replayed.
''' </summary>
Public Class cTransformHistory

    ''' <summary>
    ''' One recorded step: the operation and coordinate system are kept as the strings given, with
    ''' three numeric values.
    ''' </summary>
    Public Structure sTransformStep
        Dim Operation As String
        Dim CoordSys As String
        Dim V1 As Double
        Dim V2 As Double
        Dim V3 As Double
    End Structure

    ''' <summary>
    ''' Slot 0 never holds a step; steps sit from 1 to the upper bound, so an empty history has
    ''' upper bound 0, and two AddStep calls put steps at 1 and 2.
    ''' </summary>
    Private mySteps(0) As sTransformStep
    Private myXMLTag As String = "TransformHistory"

    Public Property XMLTag() As String
        Get
            Return myXMLTag
        End Get
        Set(ByVal Value As String)
            myXMLTag = Value
        End Set
    End Property

    Public Sub AddStep(ByVal inOperation As String, ByVal inCoordSys As String, _
                       ByVal inV1 As Double, ByVal inV2 As Double, ByVal inV3 As Double)
        Dim tStep As sTransformStep
        tStep.Operation = inOperation
        tStep.CoordSys = inCoordSys
        tStep.V1 = inV1
        tStep.V2 = inV2
        tStep.V3 = inV3
        ' Grows the array by one and fills the new last slot, so steps keep the order they were
        ' added in.
        ReDim Preserve mySteps(mySteps.GetUpperBound(0) + 1)
        mySteps(mySteps.GetUpperBound(0)) = tStep
    End Sub

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart(myXMLTag, inTabs)
            ' Starts at 1 so the unused slot 0 is not written.
            For i As Integer = 1 To mySteps.GetUpperBound(0)
                .WriteAttributeLine("Step", inTabs + 1, "Op", mySteps(i).Operation, "Sys", mySteps(i).CoordSys, _
                                    "V1", cApp.DblToStr(mySteps(i).V1), "V2", cApp.DblToStr(mySteps(i).V2), "V3", cApp.DblToStr(mySteps(i).V3))
            Next
            .WriteNodeEnd(myXMLTag, inTabs)
        End With
        Return True
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tAttrs() As String
        ' Resets to the single unused slot, so reading replaces any steps already held instead of
        ' adding to them.
        ReDim mySteps(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Step"
                    tAttrs = inFile.AttributesPairString(",")
                    ' A missing Op or Sys attribute becomes an empty string, and a missing value
                    ' becomes 0.
                    Call Me.AddStep(cXMLFile.FindStrAttrFromPairList(tAttrs, "Op", ""), _
                                    cXMLFile.FindStrAttrFromPairList(tAttrs, "Sys", ""), _
                                    cXMLFile.FindDblAttrFromPairList(tAttrs, "V1", 0), _
                                    cXMLFile.FindDblAttrFromPairList(tAttrs, "V2", 0), _
                                    cXMLFile.FindDblAttrFromPairList(tAttrs, "V3", 0))
                ' Reading stops at the caller's end tag, at this history's own closing tag or at
                ' end of file; lines with any other tag are skipped.
                Case inEndTag, "/" & myXMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

End Class
