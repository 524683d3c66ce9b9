Namespace Helpers

    Friend Module Numeric

        ''' <summary>
        ''' Formats a byte count into mask, where %s is the number and %u its unit (which carries
        ''' its leading space): FormatBytes("%s%u", 1536) gives "1.50 KB".
        ''' </summary>
        Friend Function FormatBytes(ByVal mask As String, ByVal bytes As Long) As String
            Dim units As String() = {" bytes", " KB", " MB", " GB", " TB"}
            Dim size As Double = bytes
            Dim unit As Integer

            While size >= 1024 AndAlso unit < units.Length - 1
                size /= 1024
                unit += 1
            End While

            Dim number As String = If(unit = 0, size.ToString("N0"), size.ToString("N2"))
            Return mask.Replace("%s", number).Replace("%u", units(unit))
        End Function

    End Module

End Namespace
