Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports VellaZa.Pique

''' <summary>
''' The crash report window as a program joins it: the handler's OnThreadException is registered
''' with Application.ThreadException, and the buttons are clicked. Message boxes are answered by a
''' timer that keeps their captions.
''' </summary>
Public Class ExceptionDetailsTests
    ''' <summary>
    ''' Opens the crash report window of the handler under test and acts on it like a user. Open
    ''' passes an exception to Application.OnThreadException while the handler is attached, then
    ''' takes the newest report window. Answering runs an action while a timer closes the modal
    ''' dialogs that appear, and records each caption in Captions; the tests compare Captions with
    ''' the expected sequence. The sending tests start AuthorServer.exe under mono on a free port
    ''' and read the report file it stores. Captions belongs to the instance, and xUnit creates one
    ''' instance per test, so each test sees only its own dialogs.
    ''' </summary>
    Private ReadOnly Captions As New List(Of String)

    ''' <summary>
    ''' Produces an exception with a real stack trace and an inner FormatException, both of which
    ''' the report shows.
    ''' </summary>
    Private Shared Sub LoadSettings(ByVal message As String)
        Try
            Integer.Parse("not a number")
        Catch ex As FormatException
            Throw New InvalidOperationException(message, ex)
        End Try
    End Sub

    ''' <summary>Returns what a nested call threw: an error wrapping the inner one.</summary>
    Private Shared Function Raise(ByVal message As String) As Exception
        Try
            LoadSettings(message)
        Catch ex As Exception
            Return ex
        End Try
        Return Nothing
    End Function

    Private Shared Function Open(ByVal handler As PiqueExceptionHandler, ByVal ex As Exception) As ExceptionDetails
        ' The handler is attached only around this one raise, so it never receives exceptions from
        ' other tests. The window it opens is taken from OpenForms afterwards.
        AddHandler Application.ThreadException, AddressOf handler.OnThreadException
        Try
            Application.OnThreadException(ex)
        Finally
            RemoveHandler Application.ThreadException, AddressOf handler.OnThreadException
        End Try
        Return Application.OpenForms.OfType(Of ExceptionDetails).Last
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Searches nested containers too. If no control has the name, indexing the empty result
        ' throws, which fails the test.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs the action while a timer answers each message box in turn, OK once answers run out.</summary>
    Private Sub Answering(ByVal action As Action, ParamArray answers() As DialogResult)
        ' Answers are used in the order the dialogs appear.
        Dim queue As New Queue(Of DialogResult)(answers)
        Using timer As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' A Windows Forms timer ticks on the UI thread, so it only
                                       ' runs while the action pumps messages, for example inside
                                       ' a modal dialog's loop. Setting DialogResult closes a
                                       ' modal form. ToList takes a copy first, because closing
                                       ' changes OpenForms.
                                       For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso TypeOf f IsNot ExceptionDetails).ToList
                                           Captions.Add(box.Text)
                                           box.DialogResult = If(queue.Count > 0, queue.Dequeue, DialogResult.OK)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system choose a free port. The listener is stopped so the server can
        ' bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    <Fact>
    Public Sub WindowShowsReportOfThreadException()
        Dim ex = Raise("The settings could not be loaded.")
        Using form = Open(New PiqueExceptionHandler("http://127.0.0.1:1/pique") With {.OtherInformation = "Build 7"}, ex)
            Dim report = Find(Of TextBox)(form, "txtReport").Text
            ' Each report section is a heading followed by its text on the next line, indented by
            ' three spaces.
            Assert.Contains("EXCEPTION MESSAGE" & vbNewLine & "   The settings could not be loaded.", report)
            Assert.Contains("INNER EXCEPTION MESSAGE" & vbNewLine & "   " & ex.InnerException.Message, report)
            Assert.Contains("Source: " & ex.InnerException.Source, report)
            Assert.Contains(ex.InnerException.StackTrace, report)
            Assert.Contains("OTHER INFORMATION" & vbNewLine & "   Build 7", report)
            Assert.Contains("SYSTEM INFORMATION" & vbNewLine & "   Windows: ", report)
        End Using
    End Sub

    <Fact>
    Public Sub SendRefusesEmailWithoutAt()
        Using form = Open(New PiqueExceptionHandler("http://127.0.0.1:1/pique"), Raise("Failed"))
            ' With no @ in the address, sending is refused: one "Send Report" dialog appears and
            ' the window stays open.
            Find(Of TextBox)(form, "txtEmail").Text = "reader.example.com"
            Answering(AddressOf Find(Of Button)(form, "cmdOkay").PerformClick)
            Assert.Equal({"Send Report"}, Captions)
            Assert.True(form.Visible)
        End Using
    End Sub

    ''' <summary>Starts the author's-server stand-in on a free port, keeping reports in folder.</summary>
    Private Shared Function StartAuthorServer(ByVal folder As String, ByRef port As Integer) As Process
        port = FreePort()
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(ExceptionDetailsTests).Assembly.Location), "AuthorServer.exe")
        ' The server's first output line must say it is listening, so no report is posted before
        ' it can accept one.
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.StartsWith("Listening on", server.StandardOutput.ReadLine())
        Return server
    End Function

    Private Sub Send(ByVal submissionURL As String, ByVal email As String)
        Using form = Open(New PiqueExceptionHandler(submissionURL, "Pique Tests", "1.0", "VellaZa"), Raise("Failed & stopped"))
            Dim comments = Find(Of TextBox)(form, "txtComments"), emailBox = Find(Of TextBox)(form, "txtEmail")
            comments.Text = "It broke while loading."
            emailBox.Text = email
            ' Yes answers the first dialog, which the callers expect to be "Submit". Any later
            ' dialog gets OK.
            Answering(AddressOf Find(Of Button)(form, "cmdOkay").PerformClick, DialogResult.Yes)
            ' the fields locked while sending are open again
            Assert.True(comments.Enabled AndAlso emailBox.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SendPostsReportThatAuthorServerStores()
        Dim port As Integer, folder = Path.Combine(Path.GetTempPath, "pique-reports-" & Guid.NewGuid.ToString("N"))
        Dim server = StartAuthorServer(folder, port)
        Try
            Send("http://127.0.0.1:" & port & "/pique", "reader@example.com")
            Assert.Equal({"Submit", "Result"}, Captions)
            ' The server names its first stored report pique-1.txt.
            Dim report = File.ReadAllText(Path.Combine(folder, "pique-1.txt"))
            Assert.Contains("apptitle=Pique Tests" & vbLf, report)
            ' The & in "Failed & stopped" is missing from the stored field, which leaves two
            ' spaces.
            Assert.Contains("appmessage=Failed  stopped" & vbLf, report)
            Assert.Contains("comments=It broke while loading." & vbLf, report)
            Assert.Contains("email=reader@example.com" & vbLf, report)
            ' The report carries a checksum of 32 uppercase hex digits.
            Assert.Matches("crc=[0-9A-F]{32}\n", report)
            ' a server that does not take reports at that address answers 404
            Captions.Clear()
            Send("http://127.0.0.1:" & port & "/elsewhere", "")
            ' The 404 answer shows "Couldn't Send Report" after "Submit".
            Assert.Equal({"Submit", "Couldn't Send Report"}, Captions)
        Finally
            server.Kill()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub SendFromAppDomainErrorWindowPostsThatError()
        Dim port As Integer, folder = Path.Combine(Path.GetTempPath, "pique-reports-" & Guid.NewGuid.ToString("N"))
        Dim server = StartAuthorServer(folder, port), ex = Raise("Worker failed")
        ' The timer's default interval of 100 ms applies. Its first tick comes while
        ' OnThreadExceptionAppDomain has the window open.
        Using handler As New PiqueExceptionHandler("http://127.0.0.1:" & port & "/pique"), timer As New Windows.Forms.Timer With {.Enabled = True}
            AddHandler timer.Tick, Sub()
                                       ' The timer is stopped first, so it cannot tick again
                                       ' during the nested message loop that Answering's dialogs
                                       ' run.
                                       timer.Stop()
                                       Answering(AddressOf Find(Of Button)(Application.OpenForms.OfType(Of ExceptionDetails).Last, "cmdOkay").PerformClick, DialogResult.Yes)
                                   End Sub
            handler.OnThreadExceptionAppDomain(Nothing, New UnhandledExceptionEventArgs(ex, True))
        End Using
        ' The report is read after the server is killed, from the file it already wrote.
        server.Kill()
        Dim report = File.ReadAllText(Path.Combine(folder, "pique-1.txt"))
        Directory.Delete(folder, True)
        Assert.Contains("appmessage=Worker failed" & vbLf, report)
        Assert.Contains("appstacktrace=" & ex.StackTrace.Trim & vbLf, report)
    End Sub

    <Fact>
    Public Sub CopyPutsReportAndCommentsOnClipboard()
        Using form = Open(New PiqueExceptionHandler("http://127.0.0.1:1/pique"), Raise("Copied failure"))
            Find(Of TextBox)(form, "txtComments").Text = "Seen twice."
            Dim report = Find(Of TextBox)(form, "txtReport")
            ' a right-click sends the report WM_CONTEXTMENU
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(report, {Message.Create(report.Handle, &H7B, report.Handle, New IntPtr(-1))})
            Assert.True(report.ContextMenuStrip.Visible)
            report.ContextMenuStrip.Items(0).PerformClick()
            Dim text = Clipboard.GetText()
            ' The copied text is the report followed by a USER COMMENTS section holding the
            ' comments typed in.
            Assert.StartsWith(report.Text, text)
            Assert.EndsWith("USER COMMENTS" & vbNewLine & "   Seen twice.", text)
        End Using
    End Sub

    <Fact>
    Public Sub WhatIsSentIsShown()
        Using form = Open(New PiqueExceptionHandler("http://127.0.0.1:1/pique"), Raise("Failed"))
            Dim link = Find(Of LinkLabel)(form, "lnkWhatIsSent")
            ' OnLinkClicked is protected, so the click is raised through reflection with the
            ' label's first link.
            Dim onLinkClicked = GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Answering(Sub() onLinkClicked.Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))}))
            Assert.Equal({"What is sent with the report?"}, Captions)
        End Using
    End Sub

    <Fact>
    Public Sub UserInvokedExceptionCannotBeSent()
        Using form = Open(New PiqueExceptionHandler("http://127.0.0.1:1/pique"), Raise("User_Invoked_Exception"))
            Dim report = Find(Of CheckBox)(form, "chkReportError")
            ' Or on Booleans is false only when both are false: the box is unchecked and cannot be
            ' changed.
            Assert.False(report.Checked Or report.Enabled)
            Answering(AddressOf Find(Of Button)(form, "cmdOkay").PerformClick)
            Assert.Empty(Captions)
            ' For this message, OK closes and disposes the window without asking anything.
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim handler As New PiqueExceptionHandler("http://127.0.0.1:1/pique")
        Dim main As New Form, clicked, closedByTest As Boolean
        ' The exception thrown in Load reaches Application.ThreadException while Run is in
        ' progress.
        AddHandler main.Load, Sub() LoadSettings("Failed while loading")
        Using timer As New Windows.Forms.Timer With {.Interval = 500, .Enabled = True}
            AddHandler timer.Tick, Sub()
                                       Dim form = Application.OpenForms.OfType(Of ExceptionDetails).LastOrDefault
                                       ' If the window is gone, or OK was already clicked, the
                                       ' test ends the loop itself and sets closedByTest. The
                                       ' assertion below then fails, so the test passes only when
                                       ' the Exit choice ends Run on its own.
                                       If form Is Nothing OrElse clicked Then closedByTest = True : timer.Stop() : main.Close() : Return
                                       clicked = True
                                       Find(Of RadioButton)(form, "optActionExit").Checked = True
                                       Find(Of CheckBox)(form, "chkReportError").Checked = False
                                       Find(Of Button)(form, "cmdOkay").PerformClick()
                                   End Sub
            AddHandler Application.ThreadException, AddressOf handler.OnThreadException
            Try
                Application.Run(main)
            Finally
                RemoveHandler Application.ThreadException, AddressOf handler.OnThreadException
            End Try
        End Using
        Assert.False(closedByTest)
        ' Exit must close every form, including the report window.
        Assert.Empty(Application.OpenForms.Cast(Of Form))
    End Sub
End Class
