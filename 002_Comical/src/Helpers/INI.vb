Namespace Helpers

    ''' <summary>
    ''' Reads and writes INI files of [Section] headers and Key=Value lines, such as the virtual
    ''' comics file. Section and key names match without regard to case.
    ''' </summary>
    Friend Module INI

        ''' <summary>
        ''' The value of key in section, or defaultValue when the file, section or key is missing.
        ''' </summary>
        Friend Function ReadString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal fileName As String) As String
            Dim lines As List(Of String) = ReadLines(fileName)
            If lines Is Nothing Then Return defaultValue

            Dim keyIndex As Integer = FindKey(lines, FindSection(lines, section), key)
            If keyIndex = -1 Then Return defaultValue

            Return lines(keyIndex).Substring(lines(keyIndex).IndexOf("="c) + 1).Trim()
        End Function

        ''' <summary>
        ''' The section names in file order, or Nothing when the file is missing.
        ''' </summary>
        Friend Function GetSectionNames(ByVal fileName As String) As List(Of String)
            Dim lines As List(Of String) = ReadLines(fileName)
            If lines Is Nothing Then Return Nothing

            Dim sections As New List(Of String)
            For Each line As String In lines
                If IsSectionHeader(line) Then sections.Add(line.Trim().Trim("["c, "]"c))
            Next
            Return sections
        End Function

        ''' <summary>
        ''' Removes a section and its keys. False when the file or section is missing, or the file
        ''' cannot be written.
        ''' </summary>
        Friend Function DeleteSection(ByVal section As String, ByVal fileName As String) As Boolean
            Dim lines As List(Of String) = ReadLines(fileName)
            If lines Is Nothing Then Return False

            Dim sectionIndex As Integer = FindSection(lines, section)
            If sectionIndex = -1 Then Return False

            lines.RemoveRange(sectionIndex, SectionEnd(lines, sectionIndex) - sectionIndex)
            Return WriteLines(fileName, lines)
        End Function

        ''' <summary>
        ''' Sets key in section to value, adding the section, the key or the file as needed.
        ''' False when the file cannot be written.
        ''' </summary>
        Friend Function WriteString(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
            Dim lines As List(Of String) = ReadLines(fileName)
            If lines Is Nothing Then lines = New List(Of String)

            Dim sectionIndex As Integer = FindSection(lines, section)
            If sectionIndex = -1 Then
                lines.Add("[" & section & "]")
                sectionIndex = lines.Count - 1
            End If

            Dim keyIndex As Integer = FindKey(lines, sectionIndex, key)
            If keyIndex = -1 Then
                lines.Insert(SectionEnd(lines, sectionIndex), key & "=" & value)
            Else
                lines(keyIndex) = key & "=" & value
            End If

            Return WriteLines(fileName, lines)
        End Function

#Region "Private Methods"

        Private Function ReadLines(ByVal fileName As String) As List(Of String)
            If Not IO.FileExists(fileName) Then Return Nothing

            Try
                Return New List(Of String)(System.IO.File.ReadAllLines(fileName))
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function WriteLines(ByVal fileName As String, ByVal lines As List(Of String)) As Boolean
            Try
                System.IO.File.WriteAllLines(fileName, lines)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function IsSectionHeader(ByVal line As String) As Boolean
            line = line.Trim()
            Return line.StartsWith("[") AndAlso line.EndsWith("]")
        End Function

        ''' <summary>
        ''' The index of the section's header line, or -1.
        ''' </summary>
        Private Function FindSection(ByVal lines As List(Of String), ByVal section As String) As Integer
            For index As Integer = 0 To lines.Count - 1
                If IsSectionHeader(lines(index)) AndAlso String.Equals(lines(index).Trim().Trim("["c, "]"c), section, StringComparison.OrdinalIgnoreCase) Then Return index
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The index after the section's last line: the next header, or the end of the file.
        ''' </summary>
        Private Function SectionEnd(ByVal lines As List(Of String), ByVal sectionIndex As Integer) As Integer
            Dim index As Integer = sectionIndex + 1
            While index < lines.Count AndAlso Not IsSectionHeader(lines(index))
                index += 1
            End While
            Return index
        End Function

        ''' <summary>
        ''' The index of the key's line within the section, or -1 (also when the section is -1).
        ''' </summary>
        Private Function FindKey(ByVal lines As List(Of String), ByVal sectionIndex As Integer, ByVal key As String) As Integer
            If sectionIndex = -1 Then Return -1

            For index As Integer = sectionIndex + 1 To SectionEnd(lines, sectionIndex) - 1
                Dim separator As Integer = lines(index).IndexOf("="c)
                If separator > 0 AndAlso String.Equals(lines(index).Substring(0, separator).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return index
            Next
            Return -1
        End Function

#End Region

    End Module

End Namespace
