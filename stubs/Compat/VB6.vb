' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which isn't to be had
' here: CopyArray alone, the one member the program calls.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        'Gives a copy of the array.
        Public Function CopyArray(ByVal SourceArray As Array) As Array
            Return CType(SourceArray.Clone(), Array)
        End Function

    End Module

End Namespace
