' Loads and inspects image files through System.Drawing. IsSupportedImage checks a name against
' the semicolon-separated extension list. LoadImage reads a file into an Image and, when given a
' Definition that has a Parent, reports failures through that parent's debug log.
' GetImageFormatExtension picks an extension from the decoded format rather than from the file
' name.
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Drawing

Namespace Utility
Public Class Imaging

    Private Shared _supportedFormats As String = "png;gif;jpg;jpeg;jpe;bmp;tif;tiff;ico;wmf;emf"

    Public Shared ReadOnly Property SupportedFormats() As String
        Get
            Return _supportedFormats
        End Get
    End Property

    Friend Shared Function IsSupportedImage(ByVal fileName As String) As Boolean

        'Force compare to lowercase
        Dim formats As String() = _supportedFormats.Split(";"c)
        fileName = fileName.ToLower()

        For Each format As String In formats
            ' Matches by suffix with no dot, so "PAGE.JPG" lowercases to "page.jpg" and matches
            ' "jpg", and a name ending in "png" without a dot also matches.
            If fileName.EndsWith(format) Then Return True
        Next

        Return False

    End Function

    Public Shared Function LoadImage(ByVal fileName As String, Optional ByVal def As Definition = Nothing) As Image

        If fileName Is Nothing Then Return Nothing
        If fileName.Length = 0 Then Return Nothing

        Try
            ' Reading into a byte array leaves no handle open on the file. The MemoryStream is
            ' left open because GDI+ needs the source stream for the lifetime of the image.
            Dim byteArray As Byte() = IO.File.ReadAllBytes(fileName)
            Dim memoryStream As New MemoryStream(byteArray)
            Return Image.FromStream(memoryStream)
        Catch ex As OutOfMemoryException
            If def IsNot Nothing AndAlso def.Parent IsNot Nothing Then
                def.Parent.RaiseEvent_DebugLog(LogType.Fatal, def, "Error loading image. It may be corrupted or not an image at all. Open AppData\Comical\LastDownloaded.tmp in an image viewer to verify.")
            End If
            Return Nothing
        Catch ex As Exception
            If def IsNot Nothing AndAlso def.Parent IsNot Nothing Then
                def.Parent.RaiseEvent_DebugLog(LogType.Fatal, def, "Error loading image. It may be corrupted or not an image at all. Error: " & ex.Message)
            End If
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns a the file image extension for a valid local image file.
    ''' </summary>
    ''' <remarks>This function will open the image and view it's RawFormat.</remarks>
    Public Shared Function GetImageFormatExtension(ByVal fileName As String) As String

        If Not File.Exists(fileName) Then Return Nothing

        Try
            Using bmp As New Bitmap(fileName)
                Dim format As System.Drawing.Imaging.ImageFormat = bmp.RawFormat

                If format.Equals(System.Drawing.Imaging.ImageFormat.Png) Then Return ".png"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Gif) Then Return ".gif"
                ' The decoded content decides, so PNG data saved as "x.jpg" returns ".png". Jpeg
                ' maps to ".jpg" and Tiff to ".tif", and any other RawFormat gives Nothing.
                If format.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then Return ".jpg"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Bmp) Then Return ".bmp"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Tiff) Then Return ".tif"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Icon) Then Return ".ico"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then Return ".emf"
                If format.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then Return ".wmf"

                Return Nothing

            End Using
        Catch ex As Exception
            'Invalid or corrupted image. Assume no format.
            Return Nothing
        End Try

    End Function

End Class
End Namespace
