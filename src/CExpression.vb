Option Compare Text

''' <summary>
''' Evaluates an arithmetic expression held as text, as cApp.ExpEvaluator does for the parametric
''' objects: numbers, + - * / \ Mod ^, unary signs, parentheses and the functions Abs, Atn, Cos, Exp,
''' Fix, Int, Log, Sgn, Sin, Sqr and Tan. Powers bind tighter than a leading sign, so "-2^2" is -4.
''' A "," in a number is read as the decimal point, as numbers written in other regional settings
''' may carry one. Text that is not a valid expression raises an exception.
''' </summary>
Public Class CExpression

    Private myExpression As String = ""
    Private myPos As Integer

    Public Property Expression() As String
        Get
            Return myExpression
        End Get
        Set(ByVal Value As String)
            myExpression = Value
            If myExpression Is Nothing Then myExpression = ""
        End Set
    End Property

    ''' <summary>
    ''' Evaluates Expression. An empty expression gives 0.
    ''' </summary>
    Public Function Value() As Double
        Dim tVal As Double
        myPos = 0
        SkipBlanks()
        If myPos >= myExpression.Length Then Return 0
        tVal = ReadSum()
        SkipBlanks()
        If myPos < myExpression.Length Then
            Throw New System.Exception("Unexpected '" & myExpression.Substring(myPos) & "' in expression " & myExpression)
        End If
        Return tVal
    End Function

    'sum = term {(+|-) term}
    Private Function ReadSum() As Double
        Dim tVal As Double = ReadTerm()
        Do
            SkipBlanks()
            If NextIs("+") Then
                tVal = tVal + ReadTerm()
            ElseIf NextIs("-") Then
                tVal = tVal - ReadTerm()
            Else
                Return tVal
            End If
        Loop
    End Function

    'term = unary {(*|/|\|Mod) unary}
    Private Function ReadTerm() As Double
        Dim tVal As Double = ReadUnary()
        Dim tDiv As Double
        Do
            SkipBlanks()
            If NextIs("*") Then
                tVal = tVal * ReadUnary()
            ElseIf NextIs("/") Then
                tVal = tVal / ReadUnary()
            ElseIf NextIs("\") Then
                ' Integer division rounds both sides first, as in Visual Basic.
                tDiv = Math.Round(ReadUnary())
                tVal = Fix(Math.Round(tVal) / tDiv)
            ElseIf NextWordIs("Mod") Then
                tVal = tVal Mod ReadUnary()
            Else
                Return tVal
            End If
        Loop
    End Function

    'unary = (+|-) unary | power
    Private Function ReadUnary() As Double
        SkipBlanks()
        If NextIs("-") Then Return -ReadUnary()
        If NextIs("+") Then Return ReadUnary()
        Return ReadPower()
    End Function

    'power = operand [^ unary]; right-associative, so 2^3^2 is 2^9
    Private Function ReadPower() As Double
        Dim tVal As Double = ReadOperand()
        SkipBlanks()
        If NextIs("^") Then
            tVal = tVal ^ ReadUnary()
        End If
        Return tVal
    End Function

    'operand = number | (sum) | function(sum)
    Private Function ReadOperand() As Double
        Dim tVal As Double
        Dim tStart As Integer
        Dim tName As String
        SkipBlanks()
        If myPos >= myExpression.Length Then
            Throw New System.Exception("Expression ends too early: " & myExpression)
        End If
        If NextIs("(") Then
            tVal = ReadSum()
            ReadClosing()
            Return tVal
        End If
        Dim tCh As Char = myExpression.Chars(myPos)
        If Char.IsDigit(tCh) Or tCh = "."c Or tCh = ","c Then
            Return ReadNumber()
        End If
        If Char.IsLetter(tCh) Then
            tStart = myPos
            Do While myPos < myExpression.Length AndAlso Char.IsLetterOrDigit(myExpression.Chars(myPos))
                myPos += 1
            Loop
            tName = myExpression.Substring(tStart, myPos - tStart)
            SkipBlanks()
            If Not NextIs("(") Then
                Throw New System.Exception("Unknown name '" & tName & "' in expression " & myExpression)
            End If
            tVal = ReadSum()
            ReadClosing()
            Select Case tName
                Case "Abs" : Return Math.Abs(tVal)
                Case "Atn" : Return Math.Atan(tVal)
                Case "Cos" : Return Math.Cos(tVal)
                Case "Exp" : Return Math.Exp(tVal)
                Case "Fix" : Return Fix(tVal)
                Case "Int" : Return Int(tVal)
                Case "Log" : Return Math.Log(tVal)
                Case "Sgn" : Return Math.Sign(tVal)
                Case "Sin" : Return Math.Sin(tVal)
                Case "Sqr" : Return Math.Sqrt(tVal)
                Case "Tan" : Return Math.Tan(tVal)
            End Select
            Throw New System.Exception("Unknown function '" & tName & "' in expression " & myExpression)
        End If
        Throw New System.Exception("Unexpected '" & myExpression.Substring(myPos) & "' in expression " & myExpression)
    End Function

    ' Digits with one decimal point and an optional exponent, e.g. 12.5, .5, 1E-3.
    Private Function ReadNumber() As Double
        Dim tStart As Integer = myPos
        Dim tCh As Char
        Do While myPos < myExpression.Length
            tCh = myExpression.Chars(myPos)
            If Char.IsDigit(tCh) Or tCh = "."c Or tCh = ","c Then
                myPos += 1
            ElseIf (tCh = "E"c Or tCh = "e"c) AndAlso myPos + 1 < myExpression.Length AndAlso _
                   (Char.IsDigit(myExpression.Chars(myPos + 1)) Or _
                   ((myExpression.Chars(myPos + 1) = "-"c Or myExpression.Chars(myPos + 1) = "+"c) AndAlso _
                    myPos + 2 < myExpression.Length AndAlso Char.IsDigit(myExpression.Chars(myPos + 2)))) Then
                myPos += 2
                Do While myPos < myExpression.Length AndAlso Char.IsDigit(myExpression.Chars(myPos))
                    myPos += 1
                Loop
                Exit Do
            Else
                Exit Do
            End If
        Loop
        Dim tText As String = myExpression.Substring(tStart, myPos - tStart).Replace(",", ".")
        If tText = "." Or tText.IndexOf(".") <> tText.LastIndexOf(".") Then
            Throw New System.Exception("Invalid number '" & tText & "' in expression " & myExpression)
        End If
        ' Val always reads "." as the decimal point, whatever the regional settings.
        Return Val(tText)
    End Function

    Private Sub ReadClosing()
        SkipBlanks()
        If Not NextIs(")") Then
            Throw New System.Exception("Missing ')' in expression " & myExpression)
        End If
    End Sub

    Private Sub SkipBlanks()
        Do While myPos < myExpression.Length AndAlso Char.IsWhiteSpace(myExpression.Chars(myPos))
            myPos += 1
        Loop
    End Sub

    ' Consumes inSym when the text continues with it.
    Private Function NextIs(ByVal inSym As String) As Boolean
        If String.CompareOrdinal(myExpression, myPos, inSym, 0, inSym.Length) = 0 Then
            myPos += inSym.Length
            Return True
        End If
        Return False
    End Function

    ' Consumes the word inWord (any case) when it is not the start of a longer name.
    Private Function NextWordIs(ByVal inWord As String) As Boolean
        Dim tEnd As Integer = myPos + inWord.Length
        If tEnd > myExpression.Length Then Return False
        If String.Compare(myExpression.Substring(myPos, inWord.Length), inWord, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        If tEnd < myExpression.Length AndAlso Char.IsLetterOrDigit(myExpression.Chars(tEnd)) Then Return False
        myPos = tEnd
        Return True
    End Function

End Class
