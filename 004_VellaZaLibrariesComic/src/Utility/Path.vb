Option Explicit On
Option Infer Off

Imports Microsoft.VisualBasic
Imports System.IO

Namespace Utility
Public Class Path

    ''' <summary>
    ''' Checks directories only, so a path to an existing file returns False.
    ''' </summary>
    Public Shared Function Exists(ByVal path As String) As Boolean
        If path Is Nothing Then Return False
        If path.Length = 0 Then Return False

        Try
            Return Directory.Exists(path)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a file path, and it's parent directories if the file path does not exist, and if they do not exist.
    ''' </summary>
    Public Shared Function Create(ByVal path As String) As Boolean

        If path Is Nothing OrElse path.Length = 0 Then Return False
        ' If a file occupies the path, Exists is False and CreateDirectory throws, so the result
        ' is False.
        If Exists(path) Then Return True

        Try
            Directory.CreateDirectory(path)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Shared Function AppendBackslash(ByVal path As String) As String

        If Not path.EndsWith(IO.Path.DirectorySeparatorChar) Then path = path & IO.Path.DirectorySeparatorChar
        ' Collapses doubled separators after appending; for example, "C:\a\\b" becomes "C:\a\b\".
        ' The first character is kept apart, so a network path's leading "\\" stays.
        Return path.Substring(0, 1) & path.Substring(1).Replace(IO.Path.DirectorySeparatorChar & IO.Path.DirectorySeparatorChar, IO.Path.DirectorySeparatorChar)

    End Function

    Public Shared Function GetLastPath(ByVal path As String) As String

        Dim directorySeperator As Char = "\"c

        If path.Contains("/") Then
            directorySeperator = "/"c
        End If

        If path.EndsWith(directorySeperator, StringComparison.OrdinalIgnoreCase) Then
            path = path.Substring(0, path.Length - 1)
        End If

        If path.IndexOf(directorySeperator) <> -1 Then
            Dim segments As String() = path.Split(directorySeperator)
            Return segments(segments.Length - 1)
        Else
            Return path
        End If

    End Function

    Public Shared Function BackOnePath(ByVal path As String) As String

        Dim backed As String = ""
        path = AppendBackslash(path)
        Dim segments As String() = path.Split(New Char() {IO.Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)

        If path.StartsWith(IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
            backed = IO.Path.DirectorySeparatorChar
        End If

        ' Drops the last segment: "C:\a\b" becomes "C:\a\b\", splits into "C:", "a", "b", and the
        ' first two join to "C:\a\".
        backed = backed & AppendBackslash(String.Join(IO.Path.DirectorySeparatorChar, segments, 0, segments.Length - 1))

        Return backed

    End Function

End Class
End Namespace
