''' <summary>
''' Stand-in for the author's web server, which cannot be had. It listens on 127.0.0.1 (port from
''' the command line, default 8077) and keeps every form posted to it as a report, one file a
''' report, in a folder (second argument, default "reports"): a post to /pique (VellaZa.Pique's
''' crash report) or /comics (Comical's comic report) is stored as pique-N.txt or comics-N.txt, its
''' fields URL-decoded, one "name=value" a field. The answer is one line that names the file.
''' GET /comical/... is Comical's update check (UpdateCheck.vb). Other requests get 404.
''' Usage: mono AuthorServer.exe [port] [folder]
''' </summary>
Module AuthorServer
    Dim Folder As String

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8077)
        Folder = Path.GetFullPath(If(args.Length > 1, args(1), "reports"))
        Directory.CreateDirectory(Folder)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Listening on http://127.0.0.1:" & port & "/, reports in " & Folder)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Handle(context)
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        Loop
    End Sub

    Sub Handle(ByVal context As HttpListenerContext)
        Dim kind As String = context.Request.Url.AbsolutePath.Trim("/"c).ToLowerInvariant
        Select Case True
            Case context.Request.HttpMethod = "POST" AndAlso (kind = "pique" OrElse kind = "comics")
                Answer(context, "Thank you, the report was stored as " & StoreReport(context, kind) & ".")
            Case context.Request.HttpMethod = "GET" AndAlso kind.StartsWith("comical/")
                UpdateCheck.Serve(context, kind)
            Case Else
                context.Response.StatusCode = 404
                Answer(context, "Not found: " & context.Request.Url.AbsolutePath)
        End Select
    End Sub

    ''' <summary>Writes the posted form to the next free KIND-N.txt and returns that name.</summary>
    Function StoreReport(ByVal context As HttpListenerContext, ByVal kind As String) As String
        Dim body As String
        Using reader As New StreamReader(context.Request.InputStream, context.Request.ContentEncoding)
            body = reader.ReadToEnd()
        End Using
        Dim fields = System.Web.HttpUtility.ParseQueryString(body)
        Dim text As New Text.StringBuilder
        For Each key As String In fields.AllKeys
            text.Append(key & "=" & fields(key) & vbLf)
        Next
        Dim n As Integer = 1
        While File.Exists(Path.Combine(Folder, kind & "-" & n & ".txt"))
            n += 1
        End While
        Dim name = kind & "-" & n & ".txt"
        File.WriteAllText(Path.Combine(Folder, name), text.ToString)
        Console.WriteLine("Stored " & name)
        Return name
    End Function

    Sub Answer(ByVal context As HttpListenerContext, ByVal line As String)
        Dim bytes = Text.Encoding.UTF8.GetBytes(line)
        context.Response.ContentType = "text/plain; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
