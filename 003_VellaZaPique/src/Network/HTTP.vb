Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Text.Encoding

Namespace Network
Friend Class HTTP
    Friend Enum RequestType
        Post
    End Enum


    Friend Shared Function SendRequest(ByVal server As String, ByVal request As String, Optional ByVal Referrer As String = "VellaZa.Network.HTTP") As String
        Dim RStream As StreamWriter
        Dim req As HttpWebRequest
        Dim resp As HttpWebResponse
        Dim sr As StreamReader
        Dim Ret As String = ""

        'Create our request object
        req = HttpWebRequest.Create(server)

        'Set our vars
        req.AllowAutoRedirect = True
        req.Method = "POST"
        req.Referer = Referrer
        ' ContentLength counts the UTF-8 bytes that StreamWriter writes.
        req.ContentLength = UTF8.GetByteCount(request)
        req.ContentType = "application/x-www-form-urlencoded"
        ' The Referrer value is also sent as the user agent.
        req.UserAgent = req.Referer

        'Write the data
        RStream = Nothing
        Try
            RStream = New StreamWriter(req.GetRequestStream)
            RStream.Write(request)
        Catch ex As Exception
            If RStream IsNot Nothing Then RStream.Close()
            ' Write failures come back as text, not an exception. GetResponse below can still
            ' throw.
            Return "Couldn't not send: " + ex.Message
        Finally
            'Clean up
            If RStream IsNot Nothing Then RStream.Close()

        End Try

        'Get the response, and the stream
        resp = req.GetResponse
        sr = New StreamReader(resp.GetResponseStream)

        'Get the response to string
        If sr.Peek > 0 Then Ret = sr.ReadToEnd()
        If Ret Is Nothing Then Ret = ""
        sr.Close()
        resp.Close()

        Return Ret
    End Function
End Class
End Namespace
