' Shows a crash-report window for an error caught by the handler and can post that report to the
' handler's submission address. The constructor stores the handler. Load then reads the handler's
' application details and exceptions, preferring the thread exception over the AppDomain one. It
' writes the full report into txtReport and stores the system details back on the handler. The OK
' button checks the email field, calls SendReport when reporting is ticked, and may end the
' application. SendReport reads the SystemInformation that Load stored, so Load must run first.
Imports VellaZa.Pique.Enumerations

Public Class ExceptionDetails
#Region " Fields "
    ''' <summary>Holds the current pique version.</summary>
    Dim PiqueVersion As String = "100"

    ''' <summary>
    ''' Source of every value the form shows or sends, such as application name, company, version,
    ''' exceptions, submission URL and defaults. Load also writes SystemInformation back to it.
    ''' </summary>
    Public PiqueHandler As PiqueExceptionHandler
#End Region

    ''' <summary>
    ''' The handler is stored after InitializeComponent, and every later event reads it, so it must
    ''' be passed in before the form is shown.
    ''' </summary>
    Public Sub New(ByVal Handler As PiqueExceptionHandler)

        'In the constructor, initialize the components:
        ' this calls the build-in initialization sub
        ' in the Designer.vb class:
        InitializeComponent()
        ' mono's TextBox sets its own ContextMenu, which would win over ctxReport
        Me.txtReport.ContextMenu = Nothing

        'save any arguments
        Me.PiqueHandler = Handler

    End Sub

    ''' <summary>
    ''' Builds the whole report text in sTxt, section by section, and assigns it to txtReport once
    ''' at the end. The controls are set first so the report reflects the handler's settings.
    ''' </summary>
    Private Sub frmException_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' assumptions:
        '   * pique handler exists
        '   * all variables on start-form are accessible
        '
        '
        ' the form should enter with just this information
        ' - the submissionURL to check whether we can do our thing or not
        ' - the applicationName, applicationCompany
        ' - the otherInformation parameter if set

#Region " Enable state of controls "
        '
        ' the submission url must exist
        Dim sTxt As String = ""
        ' Placeholder kept under OTHER INFORMATION when the handler's OtherInformation is empty.
        Dim sOtherInformation As String = "None."
        Dim sApplicationName As String = ""
        Dim sApplicationCompany As String = ""

        ' An empty SubmissionURL turns the form into a read-only viewer. The report checkbox is
        ' disabled, the what-is-sent link and picture are hidden, and comments are cleared and
        ' locked.
        If Me.PiqueHandler IsNot Nothing Then
            '
            ' only enable reporting when we have a submission url
            Me.chkReportError.Enabled = Me.PiqueHandler.SubmissionURL.Length > 0
            Me.lnkWhatIsSent.Visible = Me.PiqueHandler.SubmissionURL.Length > 0
            Me.picWhatIsSent.Visible = Me.PiqueHandler.SubmissionURL.Length > 0
            '
            ' only enable comments input when we are reporting
            If Me.PiqueHandler.SubmissionURL.Length = 0 Then Me.txtComments.Clear()
            Me.txtComments.ReadOnly = (Me.PiqueHandler.SubmissionURL.Length = 0)
            '
            ' any other information
            If Me.PiqueHandler.OtherInformation.Length > 0 Then sOtherInformation = Me.PiqueHandler.OtherInformation
            '
            ' set application details
            sApplicationName = Me.PiqueHandler.ApplicationName
            sApplicationCompany = Me.PiqueHandler.ApplicationCompany
        End If
#End Region

#Region " Explanation text of form "
        ' set all labels, checks and text-boxes with the correct
        ' information; first go through the text-body which describes
        ' what is happening
        sTxt = "An error seems to have occurred within " & sApplicationName & ". Below is information "
        sTxt &= "on what happened; please send this information to us at " & sApplicationCompany & " so "
        sTxt &= "we can try to prevent this happening in the future. Please accept our apologies for this inconvience."

        Me.labBody.Text = sTxt

        ' set options on whether to send etc
        Me.chkReportError.Checked = Me.PiqueHandler.PrecheckSubmitError
        ' When this option is ticked, cmdOkay_Click calls Application.Exit after any send.
        Me.optActionExit.Checked = (Me.PiqueHandler.DefaultAction = Action.ExitImmediately)
#End Region

#Region " Exception & Program Information "
        '
        ' do exception log
        sTxt = "EXCEPTION MESSAGE" & vbNewLine
        ' The message comes from the thread exception when it carries an Exception, otherwise from
        ' the AppDomain exception. If neither exists, a fixed text is used.
        If Me.PiqueHandler.ThreadException IsNot Nothing _
            AndAlso Me.PiqueHandler.ThreadException.Exception IsNot Nothing _
            Then
            sTxt &= "   " & Me.PiqueHandler.ThreadException.Exception.Message & vbNewLine & vbNewLine
        ElseIf Me.PiqueHandler.ThreadExceptionAppDomain IsNot Nothing Then
            '
            ' perhaps the same
            sTxt &= "   " & Me.PiqueHandler.ThreadExceptionAppDomain.Message & vbNewLine & vbNewLine
        Else
            ' else couldnt find
            sTxt &= "   Could not obtain exception message." & vbNewLine & vbNewLine

        End If
        '
        ' do we have an "inner" exception? if so, fetch that information first
        Dim sSource As String = ""
        ' These stay empty when no exception is found, so the INFORMATION and STACKTRACE sections
        ' below print with blank values.
        Dim sTargetSite As String = ""
        Dim sStacktrace As String = ""
        '

        If Me.PiqueHandler.ThreadException IsNot Nothing Then
            ' When an inner exception exists, its message is added and its source, target site and
            ' stack trace replace the outer ones. Only the outer message then appears in the
            ' report.
            If Me.PiqueHandler.ThreadException.Exception IsNot Nothing Then
                If Me.PiqueHandler.ThreadException.Exception.InnerException IsNot Nothing Then
                    sTxt &= "INNER EXCEPTION MESSAGE" & vbNewLine
                    sTxt &= "   " & Me.PiqueHandler.ThreadException.Exception.InnerException.Message & vbNewLine & vbNewLine
                    sSource = Me.PiqueHandler.ThreadException.Exception.InnerException.Source
                    sTargetSite = Me.PiqueHandler.ThreadException.Exception.InnerException.TargetSite.Name
                    sStacktrace = Me.PiqueHandler.ThreadException.Exception.InnerException.StackTrace
                Else
                    sSource = Me.PiqueHandler.ThreadException.Exception.Source
                    sTargetSite = Me.PiqueHandler.ThreadException.Exception.TargetSite.Name
                    sStacktrace = Me.PiqueHandler.ThreadException.Exception.StackTrace
                End If
            End If

        ElseIf Me.PiqueHandler.ThreadExceptionAppDomain IsNot Nothing Then

            ' Same selection as the thread branch, applied to the AppDomain exception. It is
            ' reached only when ThreadException itself is Nothing.
            If Me.PiqueHandler.ThreadExceptionAppDomain.InnerException IsNot Nothing Then
                sTxt &= "INNER EXCEPTION MESSAGE" & vbNewLine
                sTxt &= "   " & Me.PiqueHandler.ThreadExceptionAppDomain.InnerException.Message & vbNewLine & vbNewLine
                sSource = Me.PiqueHandler.ThreadExceptionAppDomain.InnerException.Source
                sTargetSite = Me.PiqueHandler.ThreadExceptionAppDomain.InnerException.TargetSite.Name
                sStacktrace = Me.PiqueHandler.ThreadExceptionAppDomain.InnerException.StackTrace
            Else
                sSource = Me.PiqueHandler.ThreadExceptionAppDomain.Source
                sTargetSite = Me.PiqueHandler.ThreadExceptionAppDomain.TargetSite.Name
                sStacktrace = Me.PiqueHandler.ThreadExceptionAppDomain.StackTrace
            End If
        End If
        '
        ' build log
        sTxt &= "EXCEPTION INFORMATION" & vbNewLine
        ' Both fields come from whichever exception the branches above chose, so they describe the
        ' inner exception when one was present.
        sTxt &= "   Source: " & sSource & vbNewLine
        sTxt &= "   TargetSite: " & sTargetSite & vbNewLine & vbNewLine
        sTxt &= "EXCEPTION STACKTRACE" & vbNewLine
        sTxt &= "" & sStacktrace & vbNewLine & vbNewLine
        sTxt &= "OTHER INFORMATION" & vbNewLine
        sTxt &= "   " & sOtherInformation & vbNewLine & vbNewLine
        '
        ' log more information
        sTxt &= "SYSTEM INFORMATION" & vbNewLine
        '
        ' find if administrator
        Dim sIsAdministrator As String = "Unknown"
        ' Any failure while querying the Windows identity or role is swallowed, leaving the value
        ' "Unknown" instead of stopping the report.
        Try
            '
            ' detect win7 uac elevation
            Dim wid As System.Security.Principal.WindowsIdentity
            Dim wip As System.Security.Principal.WindowsPrincipal
            '
            wid = System.Security.Principal.WindowsIdentity.GetCurrent()
            wip = New System.Security.Principal.WindowsPrincipal(wid)
            If wip.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
                sIsAdministrator = "Yes"
            Else
                sIsAdministrator = "No"
            End If
        Catch eUac As Exception
            ' ignore
        End Try

        ' other systeminfo variables
        Me.PiqueHandler.SystemInformation = "   Windows: " & Environment.OSVersion.ToString & vbNewLine
        ' These lines go onto the handler's SystemInformation rather than straight onto sTxt,
        ' because SendReport posts that property as the systeminfo field. The line above assigns
        ' instead of appending, so showing the form again rebuilds the value rather than doubling
        ' it.
        Me.PiqueHandler.SystemInformation &= "   UI Culture: " & System.Globalization.CultureInfo.CurrentCulture.EnglishName & vbNewLine
        Me.PiqueHandler.SystemInformation &= "   Screen Dimensions: " & My.Computer.Screen.Bounds.Width.ToString & "x" & My.Computer.Screen.Bounds.Height.ToString & "x" & My.Computer.Screen.BitsPerPixel.ToString & vbNewLine
        Me.PiqueHandler.SystemInformation &= "   Is Administrator: " & sIsAdministrator & vbNewLine
        Me.PiqueHandler.SystemInformation &= "   CPU Count: " & Environment.ProcessorCount.ToString & " (" & My.Computer.Name & ")" & vbNewLine
        '
        Me.PiqueHandler.SystemInformation &= "   Physical Memory: " & _
            Format((My.Computer.Info.AvailablePhysicalMemory \ 1024 \ 1024), "###,###,###") & "MB of " & _
            Format(((My.Computer.Info.TotalPhysicalMemory \ 1024 \ 1024) + 1), "###,###,###") & "MB free" & _
            vbNewLine
        ' Byte counts become whole megabytes through two integer divisions by 1024, and the total
        ' gets 1 added. For example, 4,294,967,296 bytes gives 4096, which is shown as 4,097.
        Me.PiqueHandler.SystemInformation &= "   Virtual Memory: " & _
            Format((My.Computer.Info.AvailableVirtualMemory \ 1024 \ 1024), "###,###,###") & "MB of " & _
            Format(((My.Computer.Info.TotalVirtualMemory \ 1024 \ 1024) + 1), "###,###,###") & "MB free" & _
            vbNewLine
        ' The working set is rounded down to megabytes and then increased by 1, so a process under
        ' 1 MB reports 1MB.
        Me.PiqueHandler.SystemInformation &= "   Working Set: " & Format(((Environment.WorkingSet \ 1024 \ 1024) + 1), "###,###,##0") & "MB"
        '
        ' add to log
        sTxt &= Me.PiqueHandler.SystemInformation
#End Region

        '
        ' load text into the content tabs
        Me.txtReport.Text = sTxt

        ' if we have a user invoked error, disable status checks
        If Me.PiqueHandler.ThreadException IsNot Nothing _
            AndAlso Me.PiqueHandler.ThreadException.Exception IsNot Nothing _
            AndAlso Me.PiqueHandler.ThreadException.Exception.Message.ToLowerInvariant = "user_invoked_exception" Then
            ' A thread exception whose message is "user_invoked_exception", in any letter case,
            ' forces reporting off. This runs after PrecheckSubmitError was applied, so it
            ' overrides that default.
            Me.chkReportError.Checked = False
            Me.chkReportError.Enabled = False
        End If
        '
        ' set the focus shortly after showing
        Me.tmrSetFocus.Enabled = True
    End Sub

#Region " Send Report Features "
#Region " Form Element Events "
    ''' <summary>
    ''' Escape closes the form without sending anything. F1 shows the what-is-sent dialog; Nothing
    ''' is passed as event args, which that handler never reads.
    ''' </summary>
    Private Sub txtComments_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtComments.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F1
                Me.lnkWhatIsSent_LinkClicked(sender, Nothing)
        End Select
    End Sub
    ''' <summary>
    ''' Validation applies only when reporting is ticked and an email is typed, and it checks only
    ''' for an "@". On failure the feedback tab is opened, the email text is selected, and nothing
    ''' is sent or closed.
    ''' </summary>
    Private Sub cmdOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
        '
        ' submit bug report?
        If Me.chkReportError.Checked AndAlso Me.txtEmail.TextLength > 0 AndAlso Me.txtEmail.Text.Contains("@") = False Then
            MessageBox.Show("The entered email address does not appear to be valid.", "Send Report", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.tabMain.SelectedTab = Me.pagFeedback
            Me.txtEmail.SelectionStart = 0
            Me.txtEmail.SelectionLength = Me.txtEmail.TextLength
            Me.txtEmail.Focus()
            '
            Exit Sub
        End If


        ' The report is sent before any application exit, so choosing exit still submits first. A
        ' No answer inside SendReport skips only the send, not the exit or close.
        If Me.chkReportError.Checked Then SendReport()
        '
        ' exit code
        If Me.optActionExit.Checked Then Application.Exit()
        '
        ' close
        Me.Close()
    End Sub
#End Region
    ''' <summary>
    ''' Uses only the handler's company name. The text is fixed and is not built from the actual
    ''' post fields.
    ''' </summary>
    Private Sub lnkWhatIsSent_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWhatIsSent.LinkClicked
        ''
        '' tell the user what we send in order to report the error.
        Dim sTxt As String = ""
        sTxt = "When submitting exception data to the " & Me.PiqueHandler.ApplicationCompany & " server, " & vbNewLine
        sTxt &= "the only data that is sent is your IP address, contents of the " & vbNewLine
        sTxt &= "report as listed in the exception window, and your email address if" & vbNewLine
        sTxt &= "it has been entered. No other information is sent."
        MessageBox.Show(sTxt, "What is sent with the report?", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Copies the visible report plus a USER COMMENTS section. Comments starting with "[" count as
    ''' the placeholder and become "None.", a looser rule than SendReport's "[optional" prefix.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        '
        ' put the current report on the clipboard
        Dim sTxt As String = ""
        '
        sTxt = Me.txtReport.Text & vbNewLine & vbNewLine & "USER COMMENTS" & vbNewLine & "   "
        '
        Dim sUserComments As String = "None."
        If Me.txtComments.Text.StartsWith("[") = False Then sUserComments = Me.txtComments.Text
        sTxt &= sUserComments
        '
        ' put in clipboard
        Try
            ' Clipboard failures are shown to the user instead of being thrown out of the menu
            ' handler.
            Clipboard.SetText(sTxt)
        Catch eClipboardError As Exception
            MessageBox.Show("Couldn't copy report to the clipboard: " & eClipboardError.Message, "Copy to Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the button caption in step with the checkbox, whether the user toggles it or Load sets
    ''' it.
    ''' </summary>
    Private Sub chkReportError_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReportError.CheckedChanged
        If Me.chkReportError.Checked Then
            Me.cmdOkay.Text = "Send"
        Else
            Me.cmdOkay.Text = "Close"
        End If
    End Sub
    Private Sub lnkPiqueSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPiqueSite.LinkClicked
        Try
            ' The address is the link label's own text, with the application name appended as the
            ' id query value. That name is not URL-encoded.
            Process.Start(Me.lnkPiqueSite.Text & "/?id=" & Me.PiqueHandler.ApplicationName)
        Catch eFailedToLoadWebPage As Exception
            MessageBox.Show("There was an error trying to launch your web-browser." & vbNewLine & vbNewLine & _
                            "    Error: " & eFailedToLoadWebPage.Message, "Pique Website", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub lnkWhatIsPique_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWhatIsPique.LinkClicked
        Try
            ' Any failure to start the browser is caught and shown, and the address is repeated in
            ' the message so the user can open it manually.
            Process.Start("http://software.example/?id=pique")
        Catch eFailedToLoadWebPage As Exception
            MessageBox.Show("There was an error trying to launch your web-browser." & vbNewLine & vbNewLine & _
                            "    Website: http://software.example/?id=pique" & vbNewLine & _
                            "    Error: " & eFailedToLoadWebPage.Message, "Pique Website", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The timer turns itself off on the first tick, so focus moves to the comments box only once,
    ''' after Load has finished and the form is visible.
    ''' </summary>
    Private Sub tmrSetFocus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSetFocus.Tick
        Me.tmrSetFocus.Enabled = False
        Me.txtComments.Focus()
    End Sub
#End Region

#Region " Send Report "
    ''' <summary>
    ''' Collects comments and email, builds a url-encoded form body with an MD5 checksum, and asks
    ''' the user to confirm. It then posts the body synchronously and shows the server's reply or
    ''' the error.
    ''' </summary>
    Friend Sub SendReport()
        '
        ' automatically send the report
        Dim sPostBody As String = ""
        Dim sComments As String = ""
        Dim sEmail As String = ""
        Dim sCheckSum As String = ""
        '
        ' get comments
        If Me.txtComments.Text.StartsWith("[optional", StringComparison.OrdinalIgnoreCase) = False Then
            sComments = Me.txtComments.Text
        End If
        '
        ' get email
        If Me.txtEmail.Text.IndexOf("@"c) > -1 Then
            sEmail = Me.txtEmail.Text
        End If
        '
        ' clean comments
        If sComments.Length > 0 Then
            ' do some cleaning
            sComments = sComments.Replace("INSERT", "")
            ' Removal is case-sensitive and also hits parts of words. For example, "SELECTION"
            ' becomes "ION", while "select" is left alone.
            sComments = sComments.Replace("SELECT", "")
            sComments = sComments.Replace("DROP", "")
            sComments = sComments.Replace("TRUNCATE", "")

            ' Trimming comes after the removals, so spaces left behind by removed words at either
            ' end are dropped. Text longer than 512 characters keeps only its first 512, and the
            ' checksum uses this cut version.
            sComments = sComments.Trim
            'max length
            If sComments.Length > 512 Then sComments = sComments.Substring(0, 512)
        End If
        '
        ' clean email
        If sEmail.Length > 0 Then
            ' do some cleaning
            sEmail = sEmail.Replace("INSERT ", "")
            ' Unlike the comments, email removal matches each keyword only when followed by a
            ' space, and it adds UPDATE. The result is capped at 256 characters.
            sEmail = sEmail.Replace("SELECT ", "")
            sEmail = sEmail.Replace("DROP ", "")
            sEmail = sEmail.Replace("TRUNCATE ", "")
            sEmail = sEmail.Replace("UPDATE ", "")
            sEmail = sEmail.Trim
            'max length
            If sEmail.Length > 256 Then sEmail = sEmail.Substring(0, 256)
        End If
        '
        '
        ' the error the window shows: the thread exception first, else the AppDomain one
        Dim eException As Exception = If(Me.PiqueHandler.ThreadException?.Exception, Me.PiqueHandler.ThreadExceptionAppDomain)
        '
        ' take the first two methods of the stack trace
        Dim iTrimChars() As Char = {" "c, ControlChars.Cr, ControlChars.Lf}
        ' Splitting on LF leaves a CR at the end of CRLF lines. iTrimChars removes it
        ' along with spaces. The first two frames feed the checksum together with name, version,
        ' message and comments, so the same crash with the same comments yields the same crc.
        Dim sMethods() As String = eException.StackTrace.Split({ControlChars.Lf})
        '
        Dim sStackMethod1 As String = sMethods(0).Trim(iTrimChars)
        ' Expects the chosen exception to have a stack trace of at least two lines. Only the two
        ' topmost frames go into the checksum.
        Dim sStackMethod2 As String = sMethods(1).Trim(iTrimChars)
        '
        If sStackMethod1.Contains(" ") Then sStackMethod1 = sStackMethod1.Substring(sStackMethod1.IndexOf(" ") + 1)
        ' Drops everything up to the first space, which strips the leading word of a frame. For
        ' example, "   at App.Main()" trims to "at App.Main()", which becomes "App.Main()".
        If sStackMethod2.Contains(" ") Then sStackMethod2 = sStackMethod2.Substring(sStackMethod2.IndexOf(" ") + 1)
        '
        ' create checksum data from data provided
        sCheckSum = Utilities.Hashing.MD5HashString(Me.PiqueHandler.ApplicationName & Me.PiqueHandler.ApplicationVersion & _
        eException.Message & sStackMethod1 & sStackMethod2 & sComments)
        ' The inner message is sent as its own field and stays empty when there is no inner
        ' exception.
        Dim sInnerMessage As String = ""
        If eException.InnerException IsNot Nothing Then
            sInnerMessage = eException.InnerException.Message
        End If

        '
        'build send data
        sPostBody = "apptitle=" & System.Web.HttpUtility.UrlEncode(Me.PiqueHandler.ApplicationName.Replace("&", ""))
        ' Each value has "&" removed and edges trimmed before encoding. The crc field is appended
        ' without encoding.
        sPostBody &= "&appversion=" & System.Web.HttpUtility.UrlEncode(Me.PiqueHandler.ApplicationVersion.Replace("&", ""))
        sPostBody &= "&appmessage=" & System.Web.HttpUtility.UrlEncode(eException.Message.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&appinnermessage=" & System.Web.HttpUtility.UrlEncode(sInnerMessage.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&appstacktrace=" & System.Web.HttpUtility.UrlEncode(eException.StackTrace.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&appother=" & System.Web.HttpUtility.UrlEncode(Me.PiqueHandler.OtherInformation.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&systeminfo=" & System.Web.HttpUtility.UrlEncode(Me.PiqueHandler.SystemInformation.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&cname=" & System.Web.HttpUtility.UrlEncode(My.Computer.Name.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&comments=" & System.Web.HttpUtility.UrlEncode(sComments.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&email=" & System.Web.HttpUtility.UrlEncode(sEmail.Replace("&", "").Trim(iTrimChars))
        sPostBody &= "&pv=" & System.Web.HttpUtility.UrlEncode(Me.PiqueVersion)
        sPostBody &= "&crc=" & sCheckSum
        sPostBody = sPostBody.Replace("   ", "") ' remove whitespace
        '
        '
        ' confirm we want to send the report
        If MessageBox.Show("Do you want to submit this crash report?" & vbNewLine & vbNewLine & _
                           "If Yes, " & Me.PiqueHandler.ApplicationName & " will contact the " & _
                           Me.PiqueHandler.ApplicationCompany & vbNewLine & "server and submit this information.", "Submit", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
        ' disable control
        Me.cmdOkay.Enabled = False
        ' Inputs are locked only after the user confirms. DoEvents lets the form process pending
        ' messages and repaint the locked state before SendRequest is called.
        Me.txtComments.Enabled = False
        Me.txtEmail.Enabled = False
        Application.DoEvents()
        '
        ' send result.
        Dim sResult As String
        ' Any "|" in the server reply becomes a line break for display. An exception whose message
        ' contains "404" gets a server-not-accepting notice, and any other failure shows its own
        ' message.
        Try
            'send report.
            sResult = Network.HTTP.SendRequest( _
                                               Me.PiqueHandler.SubmissionURL, _
                                               sPostBody, _
                                               Me.PiqueHandler.ApplicationName _
                                               ).Replace("|", vbNewLine)
            'if nothing, then failed
            If sResult Is Nothing Then sResult = "Could not connect to server."
            '
            'output results.
            MessageBox.Show(sResult, "Result", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch eHTTP As Exception
            ' is 404 page not found?
            If eHTTP.Message.Contains("404") Then
                ' cannot find the server
                MessageBox.Show( _
                    "It appears the " & Me.PiqueHandler.ApplicationCompany & " server isn't currently accepting error submissions at this time. Please check the " & Me.PiqueHandler.ApplicationName & " website for any further information.", _
                    "Couldn't Send Report", MessageBoxButtons.OK, MessageBoxIcon.Exclamation _
                    )
                '
            Else
                ' general error
                MessageBox.Show("Could not send the error report: " & eHTTP.Message & ".", "Couldn't Send Report", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                '
            End If
        End Try
        '
        ' enable
        Me.cmdOkay.Enabled = True
        ' Inputs are unlocked after both success and failure. A No at the confirmation exits
        ' before they were ever locked.
        Me.txtComments.Enabled = True
        Me.txtEmail.Enabled = True
    End Sub
#End Region

End Class
