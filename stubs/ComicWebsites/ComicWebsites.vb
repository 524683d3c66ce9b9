' Stand-in for the comic websites that VellaZa.Libraries.Comic reads and Comical drives (the real
' sites can't be reached here). An HttpListener on 127.0.0.1 serves, for each comic it knows, a
' page per daily strip (the latest one and each earlier date) holding the strip as an <img> among
' a logo, a banner and a script, with First/Previous/Next/Last links, and the strip images
' themselves, drawn on request (the comic's name and the date on a PNG). A few comics lay their
' pages out differently, so that each feature of a comic definition has a site to work on; the
' definitions in stubs/data/Comics.xml and ComicsUser.xml read them.
' Start: mono ComicWebsites.exe [port, 8087] [date of the latest strips, yyyy-MM-dd, today]

Module Program
    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8087)
        Dim latest As Date = If(args.Length > 1, Date.ParseExact(args(1), "yyyy-MM-dd", Nothing), Date.Today)
        Dim sites As New Server(port, latest)

        sites.Start()
        Console.WriteLine("Comic websites on " & sites.BaseUrl & ", latest strips of " & latest.ToString("yyyy-MM-dd"))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

Public Class Server
    ''' <summary>Slug (first path segment) and title of each comic; each has StripCount daily strips ending on Latest.</summary>
    Public Shared ReadOnly Comics As New Dictionary(Of String, String) From {
        {"ferris", "Ferris & Friends"}, {"gadget", "Gadget Gazette"}, {"pixel", "Pixel Pals"}, {"owls", "Night Owls"},
        {"robot", "Tin Robot"}, {"moon", "Moon Garden"}, {"cactus", "Cactus Corner"}, {"planes", "Paper Planes"}}
    Public Const StripCount As Integer = 10
    Public ReadOnly BaseUrl As String
    Public ReadOnly Latest As Date
    Private ReadOnly _listener As New HttpListener
    Private Shared ReadOnly DrawLock As New Object

    Public Sub New(port As Integer, latest As Date)
        BaseUrl = "http://127.0.0.1:" & port & "/"
        Me.Latest = latest.Date
        _listener.Prefixes.Add(BaseUrl)
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim listenThread As New Threading.Thread(AddressOf Listen) With {.IsBackground = True}
        listenThread.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub Listen()
        Do While _listener.IsListening
            Try
                Threading.ThreadPool.QueueUserWorkItem(AddressOf Answer, _listener.GetContext())
            Catch ex As Exception
                Return
            End Try
        Loop
    End Sub

    Private Sub Answer(state As Object)
        Dim context As HttpListenerContext = state
        Dim path As String = context.Request.Url.AbsolutePath.Trim("/"c)
        Dim p As String() = path.Split("/"c)
        Dim name As String = p(p.Length - 1)
        Dim d As Date? = StripDate(IO.Path.GetFileNameWithoutExtension(name))
        Dim type As String = "text/html; charset=utf-8"
        Dim body As Byte() = Nothing

        Try
            Select Case True
                Case path = ""
                    body = Text(IndexPage())
                Case path = "site.css"
                    type = "text/css" : body = Text("body { font-family: sans-serif } #comic { margin: 1em 0 }")
                Case path = "js/site.js"
                    type = "text/javascript" : body = Text("var site = 'comics';")
                Case path = "ads/banner-468x60.png"
                    type = "image/png" : body = Png(468, 60, Sub(g) g.DrawString("Advertisement", New Font(FontFamily.GenericSansSerif, 20), Brushes.Gray, 140, 15))
                Case p(0) = "images" AndAlso Comics.ContainsKey(name.Replace("-logo.png", ""))
                    type = "image/png" : body = Png(160, 40, Sub(g) g.DrawString(Comics(name.Replace("-logo.png", "")), New Font(FontFamily.GenericSerif, 12, FontStyle.Bold), Brushes.DarkRed, 4, 10))
                Case p(0) = "strips" AndAlso p.Length > 2 AndAlso Comics.ContainsKey(p(1)) AndAlso d.HasValue
                    type = "image/png" : body = Strip(p(1), d.Value, If(p(2) = "thumbs", 0.25F, 1.0F))
                Case path = "moon/images/" & name AndAlso d.HasValue
                    type = "image/png" : body = Strip("moon", d.Value, 1.0F)
                Case path = "gadget" OrElse path = "moon" OrElse path = "moon/archive"
                    body = Text(NewsPage(p(0)))
                Case p.Length = 1 AndAlso Comics.ContainsKey(path)
                    body = Text(StripPage(path, Latest))
                Case d.HasValue AndAlso Comics.ContainsKey(p(0)) AndAlso path = PagePath(p(0), d.Value)
                    body = Text(StripPage(p(0), d.Value))
            End Select
        Catch ex As Exception
            Console.WriteLine(path & ": " & ex.Message)
        End Try

        With context.Response
            If body Is Nothing Then
                .StatusCode = 404
                type = "text/html"
                body = Text("<html><body><h1>Not Found</h1></body></html>")
            End If
            .ContentType = type
            .ContentLength64 = body.Length
            .OutputStream.Write(body, 0, body.Length)
            .Close()
        End With
    End Sub

    ''' <summary>The date of a strip that the sites hold, or Nothing.</summary>
    Private Function StripDate(text As String) As Date?
        Dim d As Date
        If Not Date.TryParseExact(text, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, d) Then Return Nothing
        If d > Latest OrElse d <= Latest.AddDays(-StripCount) Then Return Nothing
        Return d
    End Function

    ''' <summary>The path of a strip's page: Moon Garden keeps its pages one folder down, in archive/.</summary>
    Public Shared Function PagePath(comic As String, d As Date) As String
        Return comic & If(comic = "moon", "/archive/", "/") & d.ToString("yyyy-MM-dd") & ".html"
    End Function

    Private Function Head(comic As String, title As String, Optional extra As String = "") As String
        Return "<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><title>" & Encode(title) & "</title>" & extra &
            "<link rel=""stylesheet"" href=""/site.css""><script src=""/js/site.js""></script></head>" & vbLf & "<body>" &
            "<div id=""header""><a href=""/" & comic & "/""><img src=""/images/" & comic & "-logo.png"" alt=""" & Encode(Comics(comic)) & """></a>" & vbLf &
            "<a href=""/ads/click""><img src=""/ads/banner-468x60.png"" alt=""Advertisement""></a></div>" & vbLf
    End Function

    Private Function StripPage(comic As String, d As Date) As String
        Dim day As String = d.ToString("yyyy-MM-dd")
        Dim html As New StringBuilder(Head(comic, Comics(comic) & " - " & day, If(comic = "moon", "<base href=""/moon/"">", "")))

        ' Pixel Pals shows the newest strip's thumbnail before the strip: two images under strips/pixel/.
        If comic = "pixel" Then html.Append("<div>Newest: <a href=""/" & PagePath(comic, Latest) & """><img src=""/strips/pixel/thumbs/" & Latest.ToString("yyyy-MM-dd") & ".png""></a></div>" & vbLf)

        ' Moon Garden's strip is relative to its <base>; Tin Robot's carries a size query.
        Dim src As String = If(comic = "moon", "images/" & day & ".png", "/strips/" & comic & "/" & day & ".png" & If(comic = "robot", "?size=full", ""))
        html.Append("<div id=""comic""><img src=""" & src & """ alt=""" & Encode(Comics(comic)) & " for " & day & """ title=""" & Encode(Comics(comic)) & ": the joke of " & day & """></div>" & vbLf)

        Return html.Append(Nav(comic, d) & "</body></html>").ToString()
    End Function

    ''' <summary>Links to the first, previous, next and last strip pages that exist around the strip of date d.</summary>
    Private Function Nav(comic As String, d As Date) As String
        Dim html As New StringBuilder("<div id=""nav"">")

        If d > Latest.AddDays(1 - StripCount) Then
            html.Append("<a href=""/" & PagePath(comic, Latest.AddDays(1 - StripCount)) & "?nav=first"">First</a> ")
            html.Append("<a href=""/" & PagePath(comic, d.AddDays(-1)) & "?nav=prev"">Previous</a> ")
        End If
        If d < Latest Then
            html.Append("<a href=""/" & PagePath(comic, d.AddDays(1)) & "?nav=next"">Next</a> ")
            html.Append("<a href=""/" & PagePath(comic, Latest) & "?nav=last"">Last</a>")
        End If
        Return html.Append("</div>" & vbLf).ToString()
    End Function

    ''' <summary>A front page with no strip: links to the three newest strip pages, newest first, then to the first and previous ones.</summary>
    Private Function NewsPage(comic As String) As String
        Dim html As New StringBuilder(Head(comic, Comics(comic) & " - News"))

        html.Append("<h2>News</h2><p>A new strip every day.</p><ul>" & vbLf)
        For i As Integer = 0 To 2
            html.Append("<li><a href=""/" & PagePath(comic, Latest.AddDays(-i)) & """>" & Latest.AddDays(-i).ToString("yyyy-MM-dd") & "</a></li>" & vbLf)
        Next
        Return html.Append("</ul>" & Nav(comic, Latest) & "</body></html>").ToString()
    End Function

    Private Function IndexPage() As String
        Dim html As New StringBuilder("<!DOCTYPE html>" & vbLf & "<html><head><title>Comics</title></head><body><ul>" & vbLf)

        For Each comic As String In Comics.Keys
            html.Append("<li><a href=""/" & comic & "/"">" & Encode(Comics(comic)) & "</a></li>" & vbLf)
        Next
        Return html.Append("</ul></body></html>").ToString()
    End Function

    ''' <summary>Three panels with the comic's name and the strip's date, at full size or as a thumbnail.</summary>
    Private Function Strip(comic As String, d As Date, scale As Single) As Byte()
        Return Png(CInt(600 * scale), CInt(200 * scale),
            Sub(g)
                g.ScaleTransform(scale, scale)
                Using fill As New SolidBrush(Color.FromArgb(255, 255 - d.Day * 3, 200 + d.Month * 4)), font As New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)
                    For i As Integer = 0 To 2
                        g.FillRectangle(fill, 10 + i * 195, 10, 185, 180)
                        g.DrawRectangle(Pens.Black, 10 + i * 195, 10, 185, 180)
                    Next
                    g.DrawString(Comics(comic), font, Brushes.Black, New RectangleF(20, 20, 170, 160))
                    g.DrawString(d.ToString("yyyy-MM-dd"), font, Brushes.DarkBlue, 225, 90)
                    g.DrawString(d.ToString("dddd", Globalization.CultureInfo.InvariantCulture), font, Brushes.DarkGreen, 420, 90)
                End Using
            End Sub)
    End Function

    Private Shared Function Png(width As Integer, height As Integer, draw As Action(Of Graphics)) As Byte()
        SyncLock DrawLock
            Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp), stream As New MemoryStream
                g.Clear(Color.White)
                draw(g)
                bmp.Save(stream, Imaging.ImageFormat.Png)
                Return stream.ToArray()
            End Using
        End SyncLock
    End Function

    Private Shared Function Text(value As String) As Byte()
        Return Encoding.UTF8.GetBytes(value)
    End Function

    Private Shared Function Encode(value As String) As String
        Return WebUtility.HtmlEncode(value)
    End Function
End Class
