' Turns preference text into rebar end and stirrup codes, returning the caller's fallback whenever
' parsing fails.
Option Compare Text

Imports CSINAControls

Module mDetailingPrefernces

    Public Function GetRebarEndCodeFromText(ByVal inTxt As String, ByVal inDef As RebarEndCodes) As RebarEndCodes

        Try
            ' Enum.Parse is case-sensitive here; empty or unknown text throws, and the fallback is
            ' returned.
            Return [Enum].Parse(GetType(RebarEndCodes), inTxt)
        Catch ex As System.Exception
            Return inDef
        End Try

    End Function

    Public Function GetRebarStirrupCodeFromText(ByVal inTxt As String, ByVal inDef As RebarStirrupShapes) As RebarStirrupShapes

        Try
            Return [Enum].Parse(GetType(RebarStirrupShapes), inTxt)
        Catch ex As System.Exception
            Return inDef
        End Try

    End Function


End Module
