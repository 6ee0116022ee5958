' Stands in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library), which can't be had
' under Mono. Only CopyArray is called: modMeshing2D.vb, sGMLines.vb and modGeneral.vb return copies of arrays.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>Returns a shallow copy of the array (Nothing stays Nothing).</summary>
        Public Function CopyArray(ByVal inSource As System.Array) As System.Array
            If inSource Is Nothing Then Return Nothing
            Return CType(inSource.Clone(), System.Array)
        End Function

    End Module

End Namespace
