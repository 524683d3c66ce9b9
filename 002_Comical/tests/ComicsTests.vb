Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports Comical
Imports Comical.Comics
Imports VellaZa.Libraries.Comic

''' <summary>
''' The comic jobs of Comical.Comics, run in the main window against a small comic website served
''' here: strips 1 to 5, each page with its image and links to the previous and next page.
''' </summary>
<Collection("Comical window")>
Public Class ComicsTests
    Implements IDisposable

    ''' <summary>
    ''' Serves the test site. Its callbacks run on thread-pool threads, not on the test's thread.
    ''' </summary>
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Site As String
    ''' <summary>
    ''' Field initializers run before the constructor body, so every Common.Locations path already
    ''' points into this test's own temp folder before the site starts.
    ''' </summary>
    Private ReadOnly Root As String = ComicalWindow.UseNewFolder("comics-tests")
    ''' <summary>
    ''' Holds the POST bodies the site received, each as "first path segment?body". It is locked
    ''' because Serve runs on listener threads while the test reads it.
    ''' </summary>
    Private ReadOnly Reports As New List(Of String)
    ''' <summary>Reset, the site holds its answers until it is set again.</summary>
    Private ReadOnly Gate As New ManualResetEvent(True)
    ''' <summary>
    ''' Set by Start. It stays Nothing when a test fails before the window is made, which Dispose
    ''' allows for.
    ''' </summary>
    Private Main As Forms.Main

    Public Sub New()
        Site = ComicalWindow.Listen(Listener, AddressOf Serve)

        ' Points the author's server setting at the local site, so reports sent from the window
        ' reach Serve and land in Reports.
        Global.Comical.My.MySettings.Default("AuthorServerUrl") = Site
        ' These are shared values that outlive a test instance. Clearing them keeps one test's
        ' stop request or shown comic from leaking into the next test of the collection.
        Update.StopPressed = False
        Comic.CurrentComic = Nothing
        Comic.CurrentFilename = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes both windows a test may have opened, so the next test starts without them.
        If Common.Forms.ArchiveBrowser IsNot Nothing Then Common.Forms.ArchiveBrowser.Close()
        If Main IsNot Nothing Then Main.Close() : Main.Dispose()
        ' Releases any Serve call still blocked by a test that reset the gate, before the listener
        ' is closed and the temp folder removed.
        Gate.Set()
        Listener.Close()
        ComicalWindow.DeleteFolder(Root)
    End Sub

#Region "The comic website"

    Private Sub Serve(context As HttpListenerContext)
        ' Blocks while a test holds Gate reset, which keeps requests under way. With Gate set it
        ' returns at once.
        Gate.WaitOne()
        Dim parts() As String = context.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim body As Byte() = New Byte() {}
        ' Takes the strip number from the path: "latest" gives 5 and "s/3" gives 3. "img/4.png"
        ' gives 4 because Val reads only the leading digits, and a path with no second segment
        ' gives 0.
        Dim n As Integer = If(parts(0) = "latest", 5, If(parts.Length > 1, CInt(Val(parts(1))), 0))

        If context.Request.HttpMethod = "POST" Then
            Using reader As New StreamReader(context.Request.InputStream)
                SyncLock Reports
                    Reports.Add(parts(0) & "?" & reader.ReadToEnd)
                End SyncLock
            End Using
        ElseIf parts(0) = "img" Then
            ' The width grows with the strip number (strip 3 is 23 by 10), so no two strips give
            ' the same PNG.
            Using image As New Drawing.Bitmap(20 + n, 10), stream As New MemoryStream
                image.Save(stream, Drawing.Imaging.ImageFormat.Png)
                body = stream.ToArray
            End Using
            context.Response.ContentType = "image/png"
        ElseIf parts(0) = "latest" OrElse parts(0) = "s" Then
            ' Links are absolute and end in ?prev or ?next, the same text the definitions use in
            ' their redirect patterns. Strip 1 has no Previous link and strip 5 no Next, so walks
            ' end at either end.
            Dim html As String = "<html><body><img src=""" & Site & "img/" & n & ".png"">"
            If n > 1 Then html &= "<a href=""" & Site & "s/" & (n - 1) & "?prev"">Previous</a>"
            If n < 5 Then html &= "<a href=""" & Site & "s/" & (n + 1) & "?next"">Next</a>"
            body = Text.Encoding.UTF8.GetBytes(html & "</body></html>")
            context.Response.ContentType = "text/html"
        Else
            ' Every other path, including the Broken comic's start page, gets a page with no
            ' image.
            body = Text.Encoding.UTF8.GetBytes("<html><body><p>Nothing here</p></body></html>")
            context.Response.ContentType = "text/html"
        End If

        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Writes the comics database and settings, then starts the main window as Comical does.
    ''' </summary>
    Private Sub Start(configure As Action(Of Types.Settings), ParamArray favourites() As String)
        Dim database As New Database With {.Version = 999999}
        For Each name As String In {"Strips", "Others", "Broken"}
            ' Strips and Others start at the latest page (strip 5). Broken starts at a page with
            ' no image, so parsing it fails. All three share the same patterns.
            database.Definitions.Add(New Definition(name, Site, Site & If(name = "Broken", "broken", "latest"), Rating.Everyone, "/img/") With {
                .PreviousComicUrl = "prev", .PreviousRedirectUrl = "\?prev", .NextComicUrl = "next", .NextRedirectUrl = "\?next"})
        Next
        Utility.File.Save(database, Common.Locations.File.Comics)

        Dim versions As New List(Of VellaZa.Libraries.Comic.Version)
        For Each name As String In favourites
            versions.Add(New VellaZa.Libraries.Comic.Version(name) With {.IsFavourite = True})
        Next
        ' The versions file is written only when favourites are given. Otherwise the window starts
        ' without one.
        If versions.Count > 0 Then Utility.File.Save(versions, Common.Locations.File.ComicsVersions)

        ' Automatic application and comic checks are off, so nothing runs in the background unless
        ' a test starts it. Every comic is archived into the test folder.
        Dim settings As New Types.Settings With {.CheckForApplicationUpdate = False, .CheckForNewComics = False, .ShowTrayIcon = False,
                                                 .ArchiveComics = Enumeration.ArchiveComicsType.All, .ArchivePath = Common.Locations.Path.ComicsArchive}
        ' configure may be Nothing. It runs last, so a test can override any of these settings.
        configure?.Invoke(settings)
        Main = ComicalWindow.Start(settings)
    End Sub

    Private Function Idle() As Boolean
        ' True only when none of the background jobs a test can start is running. Tests pump
        ' messages until this holds.
        Return Not Comics.Download.IsDownloadingComic AndAlso Not Update.IsCheckingForUpdates AndAlso Not Update.IsCatchingUp AndAlso
               Not Update.IsDownloadingAllUnread AndAlso Not ArchiveBrowser.IsDownloadingWebArchive
    End Function

    Private Function Item(name As String) As ListViewItem
        Return Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name)
    End Function

    Private Sub SelectComic(name As String)
        Main.lvwComics.SelectedItems.Clear()
        Item(name).Selected = True
        ' Waits until the selection change has loaded the comic. After 30 seconds Pump gives up
        ' without failing, and the assertions that follow catch it.
        Pump(Function() Comic.CurrentComic IsNot Nothing AndAlso Comic.CurrentComic.Name = name)
    End Sub

    ''' <summary>
    ''' Puts strips of the test site into the comic's archive as the download names them.
    ''' </summary>
    Private Function ArchiveStrips(name As String, ParamArray strips() As Integer) As String
        Dim folder As String = Path.Combine(Common.Locations.Path.ComicsArchive, name)
        Directory.CreateDirectory(folder)
        Dim def As Definition = Comic.Service.GetComicByName(name)
        For Each n As Integer In strips
            Using image As New Drawing.Bitmap(5, 5)
                ' Names each file as the download would for the site's image URL, so strip 3 of
                ' Strips becomes strips-img-3.png, as the assertions expect.
                image.Save(Path.Combine(folder, Archive.GetStripName(def, Site & "img/" & n & ".png") & ".png"), Drawing.Imaging.ImageFormat.Png)
            End Using
        Next
        Return folder
    End Function

    Private Function Strips(name As String) As String()
        Dim folder As String = Path.Combine(Common.Locations.Path.ComicsArchive, name)
        If Not Directory.Exists(folder) Then Return New String() {}
        ' Returns only the file names, sorted, or an empty array when the comic has no archive
        ' folder yet.
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
    End Function

    Private Sub DownloadSelected()
        ' Calls the list's double-click handler directly, the same path a user's double-click
        ' takes. The test then fails if the download isn't done within 30 seconds.
        Main.lvwComics_DoubleClick(Main.lvwComics, EventArgs.Empty)
        Assert.True(Pump(AddressOf Idle))
    End Sub

#End Region

    <Fact>
    Public Sub SelectingComicShowsBookmarkElseLastStripAndWalksTheArchive()
        Start(Nothing)
        ArchiveStrips("Strips", 1, 2, 3)
        ' Selecting another comic first makes selecting Strips a real change, so the strips just
        ' written are loaded.
        SelectComic("Others")
        SelectComic("Strips")

        ' With no bookmark, the newest strip (3 of 3) is shown and there is nothing after it.
        Assert.EndsWith("strips-img-3.png", Comic.CurrentFilename)
        Assert.Contains("3/3", Main.mnuArchiveIndicator.Text)
        Assert.False(Main.mnuGoNext.Enabled)
        ' Left steps one strip back in the archive, to 2 of 3, which enables Next and First.
        Main.lvwComics_KeyUp(Main.lvwComics, New KeyEventArgs(Keys.Left))
        Pump(Function() True)
        Assert.Contains("2/3", Main.mnuArchiveIndicator.Text)
        Assert.True(Main.mnuGoNext.Enabled AndAlso Main.mnuGoFirst.Enabled)

        ' The bookmark is kept in the versions file (with the comic's version) and shown when the
        ' comic is selected again.
        Comic.CurrentComic.Version = "img-3.png"
        ' Setting the bookmark writes the versions file straight away, and the next assertion
        ' reads that file.
        ArchiveBrowser.BookmarkedFilename = Archive.List(0)
        Assert.Contains("BookmarkedStrip=""strips-img-1.png""", File.ReadAllText(Common.Locations.File.ComicsVersions))
        SelectComic("Others")
        SelectComic("Strips")
        Assert.EndsWith("strips-img-1.png", Comic.CurrentFilename)
    End Sub

    <Fact>
    Public Sub DownloadArchivesTheLatestStripShowsItAndMarksItRead()
        Start(Nothing)
        SelectComic("Strips")
        ' Marked new so the test can see that the download marks it read.
        Comic.CurrentComic.IsNew = True
        DownloadSelected()

        Assert.Equal({"strips-img-5.png"}, Strips("Strips"))
        Assert.EndsWith("strips-img-5.png", Comic.CurrentFilename)
        Assert.Contains("1/1", Main.mnuArchiveIndicator.Text)
        Assert.False(Comic.CurrentComic.IsNew)
        Assert.Equal("img-5.png", Comic.CurrentComic.Version)
        Assert.Contains("img-5.png", File.ReadAllText(Common.Locations.File.ComicsVersions))
    End Sub

    <Fact>
    Public Sub DownloadKeepsOnlyFavouritesWhenArchiveComicsIsFavourites()
        ' Only Others is a favourite, so the Strips download is shown but not kept in the archive.
        Start(Sub(s) s.ArchiveComics = Enumeration.ArchiveComicsType.Favourites, "Others")
        SelectComic("Strips")
        DownloadSelected()
        SelectComic("Others")
        DownloadSelected()

        Assert.Empty(Strips("Strips"))
        Assert.Equal({"others-img-5.png"}, Strips("Others"))
        Assert.NotNull(Main.picComic.Image)
    End Sub

    <Fact>
    Public Sub FailingDefinitionShowsTheParseErrorSplash()
        Start(Nothing)
        SelectComic("Broken")
        DownloadSelected()

        ' The Broken start page has no image, so the parse fails, the header shows the error and
        ' the item gets the Fail icon.
        Assert.Equal("Comic Parse Error", Main.labHeader.Text)
        Assert.Equal(Enumeration.ListviewItemImage.Fail.ToString, Item("Broken").ImageKey)
    End Sub

    <Fact>
    Public Sub CatchUpStopsAfterCatchUpCountStripsAlreadyOnDisk()
        Start(Sub(s) s.CatchUpCount = 2)
        SelectComic("Strips")
        DownloadSelected()
        ' Strip 5 came from the download and strips 1 and 2 are put on disk here. That leaves 3
        ' and 4 for catch-up to fetch before it meets the two stored ones.
        ArchiveStrips("Strips", 1, 2)
        Main.mnuComics_ForceStopUpdateCheck.PerformClick()

        Main.CatchUp()
        Assert.True(Pump(AddressOf Idle))

        Assert.Equal({"strips-img-1.png", "strips-img-2.png", "strips-img-3.png", "strips-img-4.png", "strips-img-5.png"}, Strips("Strips"))
        Assert.Equal("Catch-Up", Main.labHeader.Text)
        Assert.True(Main.cboCategory.Enabled)
    End Sub

    <Fact>
    Public Sub DownloadPreviousGoesOnUntilItMeetsStripsItHas()
        Start(Nothing)
        SelectComic("Strips")
        DownloadSelected()
        ' After strip 5 is downloaded, strips 1 and 2 are placed. Download Previous is then
        ' expected to fetch 4 and 3 and stop at 2, giving five files.
        ArchiveStrips("Strips", 1, 2)

        Main.mnuComics_ThisComic_DownloadPrevious.PerformClick()
        Assert.True(Pump(AddressOf Idle))

        Assert.Equal(5, Strips("Strips").Length)
        Assert.Equal("Archive Downloaded", Main.labHeader.Text)
        Assert.Equal(5, Common.Forms.ArchiveBrowser.lstArchive.Items.Count)
    End Sub

    <Fact>
    Public Sub ArchiveBrowserDeletesAStripAndShowsTheNext()
        Start(Nothing)
        ArchiveStrips("Strips", 1, 2, 3)
        SelectComic("Strips")
        Common.Forms.ShowArchiveBrowser()
        ' Shows strip 1 first, so the Delete below removes it and the browser moves on to strip 2.
        Archive.DisplayFirstComic()

        Common.Forms.ArchiveBrowser.tbrMain_Delete.PerformClick()

        Assert.Equal({"strips-img-2.png", "strips-img-3.png"}, Strips("Strips"))
        Assert.EndsWith("strips-img-2.png", Comic.CurrentFilename)
        Assert.Equal(2, Common.Forms.ArchiveBrowser.lstArchive.Items.Count)
    End Sub

    <Fact>
    Public Sub AutomaticCheckOfFavouritesTakesOnlyFavouritesAndMarksThemNew()
        Start(Nothing, "Others")
        ' Only Others is a favourite, and the test expects this check to look at it alone.
        Main.mnuComics_CheckForUpdates.PerformClick()
        Assert.True(Pump(AddressOf Idle))

        Assert.True(Comic.Service.GetComicByName("Others").IsNew)
        Assert.False(Comic.Service.GetComicByName("Strips").IsNew)
        Assert.False(Update.IsAutoComicUpdateCheck)
        Assert.False(Main.mnuStop.Visible)
    End Sub

    <Fact>
    Public Sub StopEndsTheCheckAfterTheComicsUnderWayAndForceStopEndsItAtOnce()
        Start(Sub(s) s.UpdateCheckerThreads = 2)
        Dim items As New List(Of ListViewItem) From {Item("Strips"), Item("Others"), Item("Broken")}
        ' With the gate reset the site holds every answer, so the two checker threads' requests
        ' stay unanswered. The sleep gives them time to be sent.
        Gate.Reset()
        Update.CheckForComicUpdates(items)
        Thread.Sleep(500)
        ' Stop is pressed while those requests are under way. Once the gate opens, the test
        ' expects Others to be marked new and Broken, which had not begun, to keep the Blank icon.
        Main.mnuStop.PerformClick()
        Gate.Set()
        Assert.True(Pump(AddressOf Idle))
        Assert.True(Comic.Service.GetComicByName("Others").IsNew)
        Assert.Equal(Enumeration.ListviewItemImage.Blank.ToString, Item("Broken").ImageKey)
        Assert.False(Main.mnuStop.Visible)

        ' Force Stop cuts off the requests under way, and the site still answers afterwards.
        Gate.Reset()
        Update.CheckForComicUpdates(items)
        ' Force Stop is pressed with the gate still closed. The pump's 10-second limit shows the
        ' jobs end without waiting for the held requests.
        Main.mnuComics_ForceStopUpdateCheck.PerformClick()
        Assert.True(Pump(AddressOf Idle, 10))
        Gate.Set()
        Assert.False(Main.mnuStop.Visible)
        Assert.True(Main.mnuComics_CheckForUpdates.Enabled)
        Assert.DoesNotContain(items, Function(i) i.ImageKey = Enumeration.ListviewItemImage.Checking.ToString)
        ' Downloading Broken afterwards shows that the site still answers and that the failure is
        ' still reported.
        SelectComic("Broken")
        DownloadSelected()
        Assert.Equal(Enumeration.ListviewItemImage.Fail.ToString, Item("Broken").ImageKey)
    End Sub

    <Fact>
    Public Sub ContextMenuMarksShowInTheIconAndTheVersionsFile()
        Start(Nothing)
        SelectComic("Strips")
        DownloadSelected()
        Main.ctxComics_ToggleFavourite.PerformClick()
        Main.ctxComics_Advanced_MarkAsUnreadDownloaded.PerformClick()
        Assert.Equal(Enumeration.ListviewItemImage.FavouriteUpdatedDownloaded.ToString, Item("Strips").ImageKey)
        Assert.Contains("<IsDownloadedNew>true</IsDownloadedNew>", File.ReadAllText(Common.Locations.File.ComicsVersions))

        Main.ctxComics_Advanced_MarkAsRead.PerformClick()
        Assert.Equal(Enumeration.ListviewItemImage.Favourite.ToString, Item("Strips").ImageKey)
        Assert.DoesNotContain("IsDownloadedNew", File.ReadAllText(Common.Locations.File.ComicsVersions))
        Assert.Contains("IsFavourite=""true""", File.ReadAllText(Common.Locations.File.ComicsVersions))

        ' Remove Archive is offered only for a comic whose archive folder is there.
        Dim opening = Sub() GetType(ToolStripDropDown).GetMethod("OnOpening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.ctxComics, {New System.ComponentModel.CancelEventArgs})
        opening()
        ' Strips has an archive folder from its download; Others has none.
        Assert.True(Main.ctxComics_Advanced_RemoveArchive.Enabled)
        SelectComic("Others")
        opening()
        Assert.False(Main.ctxComics_Advanced_RemoveArchive.Enabled)
    End Sub

    <Fact>
    Public Sub CheckOfBrokenComicMarksItFailed()
        Start(Nothing)
        ' Broken is listed first, and its failure must not keep Strips from being checked and
        ' marked new.
        Update.CheckForComicUpdates(New List(Of ListViewItem) From {Item("Broken"), Item("Strips")})
        Assert.True(Pump(AddressOf Idle))

        Assert.Equal(Enumeration.ListviewItemImage.Fail.ToString, Item("Broken").ImageKey)
        Assert.True(Comic.Service.GetComicByName("Strips").IsNew)
    End Sub

    <Fact>
    Public Sub DownloadAllUnreadArchivesNewComicsAsUnreadDownloaded()
        Start(Nothing)
        ' Only Others is new, so only it should be downloaded, and Strips keeps no archive.
        Comic.Service.GetComicByName("Others").IsNew = True
        Main.mnuComics_DownloadAllUnread.PerformClick()
        Assert.True(Pump(AddressOf Idle))

        Dim others As Definition = Comic.Service.GetComicByName("Others")
        Assert.Equal({"others-img-5.png"}, Strips("Others"))
        Assert.False(others.IsNew)
        Assert.True(others.IsDownloadedNew)
        Assert.Empty(Strips("Strips"))
    End Sub

    <Fact>
    Public Sub ScheduledTimeRunsDownloadAllUnread()
        ' This minute and the next, so the tick matches even when the minute turns.
        Dim times As String = Date.Now.ToShortTimeString & "," & Date.Now.AddMinutes(1).ToShortTimeString
        Start(Sub(s)
                  s.ScheduledUpdates = True
                  s.ScheduledUpdateTime = times
              End Sub)
        ' Turning on scheduled updates in the settings starts the timer when the window opens.
        Assert.True(Main.tmrScheduledDownloading.Enabled)
        Comic.Service.GetComicByName("Others").IsNew = True
        ' A short interval makes the timer tick within the pump's wait.
        Main.tmrScheduledDownloading.Interval = 200

        Assert.True(Pump(Function() Strips("Others").Length > 0 AndAlso Idle()))
        Assert.Equal({"others-img-5.png"}, Strips("Others"))
    End Sub

    <Fact>
    Public Sub ViewNextNewComicSelectsAndDownloadsIt()
        Start(Nothing)
        SelectComic("Broken")
        Comic.Service.GetComicByName("Strips").IsNew = True

        ' With Broken selected, the next new comic is Strips. The test expects Strips to be
        ' selected and its latest strip archived.
        Comic.SelectNextNewComic(True)
        Assert.True(Pump(AddressOf Idle))

        Assert.Equal("Strips", Main.lvwComics.SelectedItems(0).Text)
        Assert.Equal({"strips-img-5.png"}, Strips("Strips"))
    End Sub

    <Fact>
    Public Sub ReportIsSentToTheAuthorsServer()
        Start(Nothing)
        SelectComic("Strips")

        Comic.ReportComics(Enumeration.ReportType.NotWorking)

        ' The report arrives as a POST on a listener thread, so the test pumps until Reports holds
        ' it.
        Assert.True(Pump(Function() Reports.Count > 0))
        Assert.StartsWith("comics?", Reports(0))
        Assert.Contains("type=NotWorking", Reports(0))
        Assert.Contains("comic=Strips", Reports(0))
    End Sub

    <Fact>
    Public Sub VirtualComicTypeIsLinkForIniSectionsAndCopyForArchiveFolders()
        Start(Nothing)
        ' An ini section with a Path makes Linked a link. Copied has only an archive folder and no
        ' section, and Nowhere has neither.
        File.WriteAllText(Common.Locations.File.ComicsVirtual, "[Linked]" & vbLf & "Path=" & Root & vbLf)
        Directory.CreateDirectory(Path.Combine(Common.Locations.Path.ComicsArchive, "Copied"))

        Assert.Equal(Enumeration.VirtualType.Link, Comic.GetVirtualComicType("Linked"))
        Assert.Equal(Enumeration.VirtualType.Copy, Comic.GetVirtualComicType("Copied"))
        Assert.Equal(Enumeration.VirtualType.Unknown, Comic.GetVirtualComicType("Nowhere"))
    End Sub
End Class
