Imports System.Net
Imports System.Xml
Imports System.Xml.Serialization

Namespace Helpers

    ''' <summary>
    ''' The application update check. The author's server (My.Settings.AuthorServerUrl) answers
    ''' GET comical/version with the newest Comical version as plain text ("1.5.0.0"), and GET
    ''' comical/comics.xml with the newest comics database, a Comics.xml whose Database Version is
    ''' compared with the one loaded.
    ''' </summary>
    Friend Module Update

        ''' <summary>
        ''' Opened in the browser only when the user accepts the offer of a newer application
        ''' version.
        ''' </summary>
        Private Const ComicalWebsite As String = "http://software.author.example/?id=comical"

        ''' <summary>
        ''' The comics list's item whose Tag is the definition, or Nothing.
        ''' </summary>
        Friend Function FindListviewItemByComic(ByVal definition As VellaZa.Libraries.Comic.Definition) As ListViewItem
            ' When called from a worker thread, the same lookup is run again on the main form's
            ' thread through Invoke and its result is handed back, because the list view may only
            ' be read there. On the form's own thread InvokeRequired is False and the loop below
            ' runs directly.
            If Common.Forms.Main.InvokeRequired Then
                Return DirectCast(Common.Forms.Main.Invoke(New Func(Of VellaZa.Libraries.Comic.Definition, ListViewItem)(AddressOf FindListviewItemByComic), definition), ListViewItem)
            End If

            For Each item As ListViewItem In Common.Forms.Main.lvwComics.Items
                ' The match is by reference with Is, so only the very Definition object stored in
                ' the Tag is found. An equal but separate Definition gives Nothing.
                If item.Tag Is definition Then Return item
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Asks the author's server for the newest Comical version and comics database. A newer
        ''' version is offered through the Comical website; a newer database is installed over
        ''' Comics.xml and the list reloaded, without asking when this is the startup check and
        ''' AutoInstallNewComicsDatabase is set. A silent check shows neither a failure nor the
        ''' "newest version" message; both are logged.
        ''' </summary>
        Friend Sub CheckForUpdate(ByVal isStartupCheck As Boolean, ByVal isSilent As Boolean)
            Dim serverUrl As String = My.Settings.AuthorServerUrl
            ' Adds the slash the relative paths below need: a setting ending in "/api" becomes
            ' "/api/", and the version request then goes to "/api/comical/version". A setting that
            ' already ends in a slash is left alone.
            If Not serverUrl.EndsWith("/") Then serverUrl &= "/"

            Dim newestVersion As System.Version
            Dim databaseData As Byte()
            Dim newestDatabase As VellaZa.Libraries.Comic.Database

            Try
                ' All three steps share one Try. A failed request, a version text System.Version
                ' can't parse (it needs two to four numeric parts, and Trim first drops a trailing
                ' newline) or an XML that isn't a database ends the whole check with neither offer
                ' made.
                newestVersion = New System.Version(Text.Encoding.UTF8.GetString(Download(serverUrl & "comical/version")).Trim())
                databaseData = Download(serverUrl & "comical/comics.xml")
                ' The raw bytes are kept alongside the parsed database, so what gets installed is
                ' exactly what was downloaded rather than a re-serialized copy.
                newestDatabase = ReadDatabase(databaseData)
            Catch ex As Exception
                Common.Logging.Add(Enumeration.LogType.Warning, "The application update check at " & serverUrl & " failed: " & ex.Message)
                If Not isSilent Then
                    MessageBox.Show("Comical wasn't able to check for updates." & vbNewLine & vbNewLine & "  Error: " & ex.Message, "Check for Application Updates", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                Exit Sub
            End Try

            ' Stays True only when neither the application nor the database is newer. Any offer
            ' clears it even if the user declines, so the "newest" message is then not shown.
            Dim isNewest As Boolean = True
            Dim currentVersion As System.Version = GetType(Update).Assembly.GetName().Version

            If newestVersion > currentVersion Then
                isNewest = False
                Common.Logging.Add(Enumeration.LogType.Information, "Comical " & newestVersion.ToString & " is available; this is " & currentVersion.ToString & ".")
                If MessageBox.Show("A new version of Comical is available." & vbNewLine & vbNewLine & "  Your version: " & currentVersion.ToString & vbNewLine & "  New version: " & newestVersion.ToString & vbNewLine & vbNewLine & "Would you like to visit the Comical website to download it?", "Comical Update", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    General.LaunchBrowser(ComicalWebsite)
                End If
            End If

            Dim currentDatabaseVersion As Integer = Comics.Comic.Service.Database.Version
            If newestDatabase.Version > currentDatabaseVersion Then
                isNewest = False
                Common.Logging.Add(Enumeration.LogType.Information, "Comics database version " & newestDatabase.Version & " is available; this is " & currentDatabaseVersion & ".")
                ' OrElse short-circuits: on the startup check with auto-install on, the question
                ' is never shown and the database is installed at once. Otherwise only a Yes
                ' answer installs it.
                If (isStartupCheck AndAlso Common.Settings.Main.AutoInstallNewComicsDatabase) OrElse _
                   MessageBox.Show("A new comics database is available." & vbNewLine & vbNewLine & "  Your version: " & currentDatabaseVersion & vbNewLine & "  New version: " & newestDatabase.Version & vbNewLine & vbNewLine & "Would you like to install it? Your own comics (ComicsUser.xml) are kept.", "Comics Database Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    InstallDatabase(databaseData, newestDatabase.Version)
                End If
            End If

            If isNewest Then
                Common.Logging.Add(Enumeration.LogType.Information, "Comical " & currentVersion.ToString & " and comics database version " & currentDatabaseVersion & " are the newest.")
                If Not isSilent Then
                    MessageBox.Show("You have the newest version of Comical (" & currentVersion.ToString & ") and of the comics database (version " & currentDatabaseVersion & ").", "Check for Application Updates", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Sub

#Region "Private Methods"

        Private Sub InstallDatabase(ByVal databaseData As Byte(), ByVal version As Integer)
            Try
                ' Overwrites the comics database file with the downloaded bytes. ComicsUser.xml is
                ' a separate file and is not written here.
                System.IO.File.WriteAllBytes(Common.Locations.File.Comics, databaseData)
            Catch ex As Exception
                Common.Logging.Add(Enumeration.LogType.Fatal, "Installing comics database version " & version & " failed: " & ex.Message)
                MessageBox.Show("There was an error installing the new comics database." & vbNewLine & vbNewLine & "  Error: " & ex.Message, "Comics Database Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' On failure the list is not reloaded and no success splash is shown.
                Exit Sub
            End Try

            Common.Logging.Add(Enumeration.LogType.Information, "Comics database version " & version & " has been installed.")
            ' Clicking the reload menu item runs the same reload a user would, so the list picks
            ' up the newly written Comics.xml. It must come after the write has succeeded.
            Common.Forms.Main.mnuComics_Definitions_Reload.PerformClick()
            Common.Gui.SplashText("Comics database updated", "Version " & version & " of the comics database has been installed.", Enumeration.SplashTextType.Success)
        End Sub

        Private Function Download(ByVal url As String) As Byte()
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            ' NetworkTimeout is in seconds and the request takes milliseconds, so a setting of 30
            ' gives 30000. ReadWriteTimeout then applies the same limit to each read of the
            ' response stream.
            request.Timeout = Common.Settings.Main.NetworkTimeout * 1000
            request.ReadWriteTimeout = request.Timeout

            ' A connection failure or an HTTP error status throws from GetResponse, which
            ' CheckForUpdate catches. Otherwise the whole body is copied into memory and returned
            ' as bytes.
            Using response As WebResponse = request.GetResponse()
                Using stream As System.IO.Stream = response.GetResponseStream()
                    Using memory As New System.IO.MemoryStream()
                        stream.CopyTo(memory)
                        Return memory.ToArray()
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads a downloaded Comics.xml; a document that isn't one throws.
        ''' </summary>
        Private Function ReadDatabase(ByVal data As Byte()) As VellaZa.Libraries.Comic.Database
            ' With no XmlResolver, external entities and DTDs that the downloaded document refers
            ' to are not fetched.
            Dim readerSettings As New XmlReaderSettings With {.XmlResolver = Nothing}
            Using reader As XmlReader = XmlReader.Create(New System.IO.MemoryStream(data), readerSettings)
                ' Deserialize throws when the root element is not a Database, which is how a
                ' document of the wrong kind fails.
                Return DirectCast(New XmlSerializer(GetType(VellaZa.Libraries.Comic.Database)).Deserialize(reader), VellaZa.Libraries.Comic.Database)
            End Using
        End Function

#End Region

    End Module

End Namespace
