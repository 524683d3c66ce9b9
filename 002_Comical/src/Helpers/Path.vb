Namespace Helpers

    ''' <summary>
    ''' Directory helpers for the main form. Formats are the ";" list of extensions that
    ''' Imaging.SupportedFormats gives (e.g. "png;gif;jpg"), or "*.*" for every file.
    ''' </summary>
    Friend Module Path

        ''' <summary>
        ''' The total size in bytes of the files under path that match the formats.
        ''' </summary>
        Friend Function GetSize(ByVal path As String, ByVal formats As String, ByVal searchOption As System.IO.SearchOption) As Long
            Dim files As List(Of String) = GetFiles(path, formats, False, searchOption)
            If files Is Nothing Then Return 0

            Dim size As Long
            For Each file As String In files
                size += IO.Filesize(file)
            Next
            Return size
        End Function

        Friend Function GetLastPath(ByVal path As String) As String
            Return VellaZa.Libraries.Comic.Utility.Path.GetLastPath(path)
        End Function

        Friend Function DirectoryExists(ByVal path As String) As Boolean
            Return VellaZa.Libraries.Comic.Utility.Path.Exists(path)
        End Function

        Friend Function IsDirectory(ByVal path As String) As Boolean
            Return VellaZa.Libraries.Comic.Utility.Path.Exists(path)
        End Function

        ''' <summary>
        ''' The full names of the files under path whose extension is one of the formats, sorted by
        ''' name when sort is True. Nothing when the directory is missing or cannot be read.
        ''' </summary>
        Friend Function GetFiles(ByVal path As String, ByVal formats As String, ByVal sort As Boolean, ByVal searchOption As System.IO.SearchOption) As List(Of String)
            If Not DirectoryExists(path) Then Return Nothing

            Dim extensions As String() = Nothing
            If formats IsNot Nothing AndAlso formats <> "*.*" AndAlso formats.Length > 0 Then
                extensions = formats.ToLower.Split(";"c)
            End If

            Try
                Dim files As New List(Of String)
                For Each file As String In System.IO.Directory.GetFiles(path, "*", searchOption)
                    If extensions Is Nothing OrElse Array.IndexOf(extensions, System.IO.Path.GetExtension(file).TrimStart("."c).ToLower) <> -1 Then
                        files.Add(file)
                    End If
                Next

                If sort Then files.Sort(StringComparer.OrdinalIgnoreCase)
                Return files
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The full names of the directories directly under path, sorted by name when sort is
        ''' True. Nothing when the directory is missing or cannot be read.
        ''' </summary>
        Friend Function GetDirectories(ByVal path As String, ByVal sort As Boolean) As List(Of String)
            If Not DirectoryExists(path) Then Return Nothing

            Try
                Dim directories As New List(Of String)(System.IO.Directory.GetDirectories(path))
                If sort Then directories.Sort(StringComparer.OrdinalIgnoreCase)
                Return directories
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Function DeleteToRecycleBin(ByVal path As String) As Boolean
            Return IO.DeleteDirectoryToRecycleBin(path)
        End Function

    End Module

End Namespace
