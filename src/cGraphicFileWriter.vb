' Serves as the base for writers that put 2D drawing entities into a graphic file. Derived writers
' override the Write methods, and the base versions of those methods return Nothing.
' WriteDimLine2D is the only writer with a body here: it breaks a dimension line into WriteLine2D
' and WriteTextBox2D calls, so a derived writer handles it through its own overrides of those two.
' The protected helpers turn font and arrow settings from cApp into drawing units, each multiplied
' by ScaleFactor.
Option Compare Text
Option Strict On
Option Explicit On

Public Class cGraphicFileWriter

#Region " Local only variables"

    ''' <summary>
    ''' Multiplies every size that GetTextSize and GetSymbolSize return, and so GetTextWidth as
    ''' well; the default of 1.0 leaves them as they are.
    ''' </summary>
    Public ScaleFactor As Double = 1.0

#End Region

#Region " Dxf Parameter reterival functions... to be implimented by the dxf derived class"

    Protected Function GetLayer(ByVal inDP As sDrawProperties) As String
        ' An empty layer name falls back to "General".
        If inDP.Layer = "" Then
            Return "General"
        Else : Return inDP.Layer
        End If
    End Function

    Protected Function GetTextSize(ByVal inFontSize As Double) As Double
        Dim AutoSize As Double = 0.75
        'returns the points text size
        Dim tSize As Double
        ' A font size of zero is treated as 8.
        If inFontSize = 0 Then inFontSize = 8

        'AutoSize is used for a drawings that are scaled in the cad program.
        tSize = AutoSize * cApp.CurrentTextSizeInInch * inFontSize / 10.0
        ' Only an exact zero, for example when the current text size in cApp is zero, is raised to
        ' 0.1; negative results pass through.
        If tSize = 0 Then tSize = 0.1
        Return tSize * ScaleFactor
    End Function

    Protected Function GetTextWidth(ByVal inTxt As String, ByVal inFontSize As Double) As Double
        ' Width is estimated as one text size per character, and empty text counts as one
        ' character; "ABC" at size 0.15 gives 0.45.
        If inTxt = "" Then
            Return GetTextSize(inFontSize)
        Else
            Dim strLen As Integer
            strLen = inTxt.Length
            Return GetTextSize(inFontSize) * strLen
        End If
    End Function

    Protected Function GetSymbolSize() As Double
        Return cApp.CurrentArrowSizeInInch * ScaleFactor
    End Function
#End Region

#Region "Virtual subs/functions to be overloaded by derived class"

    Public Overridable Function Initialize() As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function FinalizeWrite() As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WritePoint2D(ByVal inObj As sPoint2D) As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WriteLine2D(ByVal inObj As sLine2D) As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WritePolyline2D(ByVal inObj As sPolyLine2D) As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WritePolygon2D(ByVal inObj As sPolygon2D) As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WriteTextBox2D(ByVal inObj As sTextBox) As FunctionResponse
        Return Nothing
    End Function

    ''' <summary>
    ''' A dimension line goes out as plain entities: its extension lines when Pt3 is off the line,
    ''' the line from Pt1 to Pt2, and its caption as text at the middle of the line.
    ''' </summary>
    Public Overridable Function WriteDimLine2D(ByVal inObj As sDimLine2D) As FunctionResponse
        Dim tLine As sLine2D = inObj.GetLine()
        Dim tLen As Double = tLine.Length()
        Dim tOff As Double = inObj.GetOffset()
        ' A zero-length line skips the extension lines because the normal below divides by tLen.
        If tOff <> 0 And tLen > 0 Then
            ' The object-side ends lie tOff along the left normal of Pt1 to Pt2.
            Dim tNx As Double = -(tLine.Pt2.Y - tLine.Pt1.Y) / tLen * tOff
            Dim tNy As Double = (tLine.Pt2.X - tLine.Pt1.X) / tLen * tOff
            Dim tExt As New sLine2D(tLine.Pt1.X + tNx, tLine.Pt1.Y + tNy, tLine.Pt1.X, tLine.Pt1.Y)
            tExt.DrawProps = inObj.DrawProps
            WriteLine2D(tExt)
            tExt = New sLine2D(tLine.Pt2.X + tNx, tLine.Pt2.Y + tNy, tLine.Pt2.X, tLine.Pt2.Y)
            tExt.DrawProps = inObj.DrawProps
            WriteLine2D(tExt)
        End If
        WriteLine2D(tLine)
        If inObj.Caption <> "" Then
            ' The text turns with the line but is never upside down.
            Dim tAng As Double = tLine.AngleDeg()
            ' Angles above 90 up to 270 turn by 180, so 200 becomes 20.
            If tAng > 90 And tAng <= 270 Then tAng -= 180
            Dim tText As New sTextBox(inObj.Caption, New sPoint2D((tLine.Pt1.X + tLine.Pt2.X) / 2, (tLine.Pt1.Y + tLine.Pt2.Y) / 2), tAng)
            tText.TextProps = inObj.TextProps
            tText.DrawProps = inObj.DrawProps
            WriteTextBox2D(tText)
        End If
        ' Returns OK whatever WriteLine2D and WriteTextBox2D returned.
        Return FunctionResponse.OK
    End Function
    Public Overridable Function WriteRectangle(ByVal inFmt As sDrawProperties, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As FunctionResponse
        Return Nothing
    End Function

    Public Overridable Function WriteArrowPointer(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D, ByVal inArrow As sArrowHead, ByVal inFmt As sDrawProperties) As FunctionResponse
        Return Nothing
    End Function
    Public Overridable Function WriteArrowHead(ByVal inAr As sArrowHead, ByRef InPoint As sPoint2D, ByRef isLeftSide As Boolean, ByRef inAngle As Double, ByVal inFmt As sDrawProperties) As Boolean
        ' Nothing as a Boolean is False, and the ByRef arguments are left unchanged.
        Return Nothing
    End Function

    Public Overridable Function ComputeTextScaleToFitRectangle(ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inRect As sRectangle2D) As Double
        ' Nothing as a Double gives a scale of 0.
        Return Nothing
    End Function

    Public Overridable Function WriteCircle2D(ByVal inPt As sPoint2D, ByVal inRadius As Double, ByVal inFmt As sDrawProperties) As FunctionResponse
        Return Nothing
    End Function

#End Region

End Class
