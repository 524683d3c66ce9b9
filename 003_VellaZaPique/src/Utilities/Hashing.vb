' Hashes a string with MD5 over its UTF-16 bytes and returns the 16-byte digest as a 32-character
' uppercase hexadecimal string.
Option Explicit On
Imports System.Text

Namespace Utilities
Friend Class Hashing
    Friend Shared Function MD5HashString(ByVal data As String) As String
        'Returns the MD5 hash of a string
        Dim TmpHash As String = ""
        Dim Hash As String = ""
        Dim TmpBuffer As Byte()
        Dim C As Integer
        Dim ByteArray As Byte()
        'Unicode encoder
        Dim u As New UnicodeEncoding
        TmpBuffer = u.GetBytes(data)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        ByteArray = md5.ComputeHash(TmpBuffer)
        For Each C In ByteArray
            TmpHash = Hex(C)
            ' Hex omits leading zeros, so byte 10 yields "A" and gets a "0" first.
            If TmpHash.Length = 1 Then Hash = Hash & "0"
            Hash = Hash & TmpHash
        Next C
        Return Hash.ToUpper
    End Function
End Class
End Namespace
