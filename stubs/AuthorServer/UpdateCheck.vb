''' <summary>
''' Stand-in for the author's server's update check for Comical (Comical.Helpers.Update). It serves
''' the files it is given, read from the folder in the environment variable AUTHORSERVER_UPDATES
''' (default "updates" in the working folder) at each request, so replacing a file changes the
''' answer:
'''   GET /comical/version     the text of ComicalVersion.txt: the newest Comical version, e.g.
'''                            "1.5.0.0", compared with the running program's assembly version;
'''   GET /comical/comics.xml  Comics.xml as it is: the newest comics database, whose Database
'''                            Version attribute is compared with the one loaded, and which is
'''                            installed over the user's Comics.xml when newer.
''' A missing file gives 404.
''' </summary>
Module UpdateCheck

    Sub Serve(ByVal context As HttpListenerContext, ByVal kind As String)
        Dim folder As String = Path.GetFullPath(If(Environment.GetEnvironmentVariable("AUTHORSERVER_UPDATES"), "updates"))
        Dim name As String = Nothing
        Select Case kind
            Case "comical/version"
                name = "ComicalVersion.txt"
            Case "comical/comics.xml"
                name = "Comics.xml"
        End Select

        If name Is Nothing OrElse Not File.Exists(Path.Combine(folder, name)) Then
            context.Response.StatusCode = 404
            AuthorServer.Answer(context, "Not found: " & context.Request.Url.AbsolutePath)
            Return
        End If

        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(folder, name))
        context.Response.ContentType = If(name.EndsWith(".xml"), "text/xml", "text/plain; charset=utf-8")
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        Console.WriteLine("Served " & name)
    End Sub

End Module
