#Region " Imports "

Imports System.IO
Imports System.Threading
Imports VellaZa.Libraries.Comic

#End Region

Namespace Comics

  ''' <summary>
  ''' Downloads strips of a comic: the latest one, or the previous or next one that Main found,
  ''' archives them per ArchiveComics and shows them.
  ''' </summary>
  Friend Module Download

#Region " Classes "

    ''' <summary>
    ''' Carries one download request to DoDownload or DownloadComic. Item is required, and a Nothing
    ''' ComicItem means the latest strip is fetched.
    ''' </summary>
    Friend Class ComicDownloadParameters
      ''' <summary>
      ''' The comic's list item; its Tag is the Definition.
      ''' </summary>
      Friend Property Item As ListViewItem
      ''' <summary>
      ''' The strip to download, or Nothing for the latest one.
      ''' </summary>
      Friend Property ComicItem As Definition.ComicItem
      ''' <summary>
      ''' Downloaded for later reading (Download All Unread): not shown, marked unread-downloaded.
      ''' </summary>
      Friend Property IsBackground As Boolean

      ''' <summary>
      ''' IsBackground isn't a constructor argument; DownloadAll sets it with an object initializer.
      ''' </summary>
      Friend Sub New(item As ListViewItem, Optional comicItem As Definition.ComicItem = Nothing)
        Me.Item = item
        Me.ComicItem = comicItem
      End Sub
    End Class

#End Region

#Region " Properties "

    ''' <summary>
    ''' DownloadSelectedComic and DownloadAll set it, and their Finally blocks clear it.
    ''' SelectNextNewComic and DownloadAllUnreadComics read it so they don't start another download
    ''' while one is running.
    ''' </summary>
    Friend Property IsDownloadingComic As Boolean

#End Region

#Region " Methods "

    ''' <summary>
    ''' Downloads the strip on a worker thread (a worker thread's own call runs on that thread).
    ''' </summary>
    Friend Sub DownloadSelectedComic(parameters As ComicDownloadParameters)
      ' Requests without a Definition tag are dropped before the flag is set, so the flag isn't
      ' left true with nothing running.
      If parameters Is Nothing OrElse parameters.Item Is Nothing OrElse TypeOf parameters.Item.Tag IsNot Definition Then Return
      IsDownloadingComic = True

      Dim main As Form = Common.Forms.Main
      ' A new thread is started only when the call comes from the main form's UI thread after its
      ' handle exists. A call from a worker thread, or before the handle is created, runs the
      ' download on the caller's thread.
      If main IsNot Nothing AndAlso main.IsHandleCreated AndAlso Not main.InvokeRequired Then
        ' A background thread doesn't keep the process alive when the window closes.
        Dim worker As New Thread(AddressOf DoDownload) With {.Name = "Comic Downloader", .IsBackground = True}
        worker.Start(parameters)
      Else
        DoDownload(parameters)
      End If
    End Sub

    ''' <summary>
    ''' Takes Object because Thread.Start passes its argument that way.
    ''' </summary>
    Private Sub DoDownload(parameters As Object)
      Dim options As ComicDownloadParameters = DirectCast(parameters, ComicDownloadParameters)
      Dim comicExists As Boolean

      Try
        comicExists = DownloadComic(options)
      Catch ex As Exception
        Common.Logging.Add(Enumeration.LogType.Fatal, "Download failed: " & ex.ToString)
        Common.Gui.SetProgressDisplayPanel(False)
        StopContinuing()
        Return
      Finally
        ' The flag is cleared before ContinueDownloading runs, so the chained next step doesn't
        ' find a download still marked as running.
        IsDownloadingComic = False
      End Try

      ' Reached after a normal return, including the failure paths that return False. Those have
      ' already ended both chaining modes through StopContinuing, so ContinueDownloading then
      ' returns without asking for another strip.
      ContinueDownloading(options, comicExists)
    End Sub

    ''' <summary>
    ''' True when the strip was already in the archive. A failure stops catching up and the web
    ''' archive download.
    ''' </summary>
    Private Function DownloadComic(options As ComicDownloadParameters) As Boolean
      Dim def As Definition = DirectCast(options.Item.Tag, Definition)
      Dim comicItem As Definition.ComicItem = options.ComicItem
      Dim isLatest As Boolean = comicItem Is Nothing

      ' Background downloads leave the progress bar and the Stop item alone; DownloadAll shows its
      ' own counter instead.
      If Not options.IsBackground Then
        Comic.RunOnForm(Sub()
                          Common.Forms.Main.prgDownload.Style = ProgressBarStyle.Marquee
                          If Update.IsCatchingUp OrElse ArchiveBrowser.IsDownloadingWebArchive Then
                            Common.Forms.Main.mnuStop.Enabled = True
                            Common.Forms.Main.mnuStop.Visible = True
                          End If
                        End Sub)
        Common.Gui.SetProgressDisplayPanel(True, "Checking " & def.Name & "...")
      End If

      If isLatest Then comicItem = def.GetComicLatestUrl()

      ' No item or no image URL means the page gave nothing to download.
      If comicItem Is Nothing OrElse String.IsNullOrEmpty(comicItem.ImageUrl) Then
        Common.Gui.SetProgressDisplayPanel(False)
        ' A latest-strip check inside the cache timeout is not treated as a failure: no Fail icon
        ' and no error splash.
        If isLatest AndAlso def.WithinCacheTimeout Then
          ' Checked moments ago: the archived strip is as new as it gets.
          If Not options.IsBackground AndAlso def Is Comic.CurrentComic Then Archive.DisplayLastComic()
        Else
          SetItemImage(options.Item, Enumeration.ListviewItemImage.Fail)
          If Not options.IsBackground Then
            Common.Gui.SplashText("Comic Parse Error", "There was an error while attempting to get the comic " & def.Name & ".||The comic's definition probably isn't matching anything on its web page.", Enumeration.SplashTextType.Fatal)
          End If
        End If
        StopContinuing()
        Return False
      End If

      ' For a comic that isn't archived, folder and existing stay Nothing, so the strip is always
      ' fetched and no file is looked up.
      Dim archiveIt As Boolean = IsArchived(def)
      Dim folder As String = If(archiveIt, Archive.GetComicPath(def.NameOsFriendly), Nothing)
      Dim existing As String = If(archiveIt, Archive.FindStrip(folder, def, comicItem.ImageUrl), Nothing)

      ' The strip is already archived, so nothing is fetched. A background run skips loading the
      ' image because it is never shown.
      If existing IsNot Nothing Then
        comicItem.DownloadedFile = existing
        If Not options.IsBackground Then comicItem.Image = Utility.Imaging.LoadImage(existing, def)
      Else
        Dim progress As New Definition.DownloadFileInfo
        AddHandler progress.DownloadStarting, AddressOf Download_Starting
        AddHandler progress.DownloadPercentage, AddressOf Download_Percentage
        Common.Gui.SetProgressDisplayPanel(True, "Downloading " & def.Name & "...")

        ' A setting of the whole service is set just before each call. Archived comics keep the
        ' downloaded file and other comics don't.
        Comic.Service.Settings.DeleteImageAfterDownload = Not archiveIt
        Dim downloaded As Definition.ComicItem = def.Download(progress, folder, comicItem)

        ' A result without an image counts as a failure, even when some file came back.
        If downloaded Is Nothing OrElse downloaded.Image Is Nothing Then
          Common.Gui.SetProgressDisplayPanel(False)
          SetItemImage(options.Item, Enumeration.ListviewItemImage.Fail)
          If Not options.IsBackground Then
            Common.Gui.SplashText("Comic Download Error", "There was an error while downloading the comic " & def.Name & ".||" & def.LastError, Enumeration.SplashTextType.Fatal)
          End If
          StopContinuing()
          Return False
        End If
        If Not archiveIt Then downloaded.DownloadedFile = Nothing
      End If

      ' Only the latest strip moves the stored version and read state. A previous or next strip
      ' leaves them as they are. An archived background download is also flagged as
      ' downloaded-new.
      If isLatest Then
        ' The latest strip is now read.
        def.Version = def.ProcessImageUrlForVersioning(comicItem.ImageUrl)
        def.MarkAsRead()
        If options.IsBackground AndAlso archiveIt Then def.IsDownloadedNew = True
      End If

      ' The web page of the strip, for the next previous or next strip.
      Dim version As VellaZa.Libraries.Comic.Version = GetVersion(def)
      ' The strip's source page is stored so the next previous or next step starts from it.
      If version IsNot Nothing Then version.ComicWebVersion = comicItem.DownloadedFrom

      Common.Gui.SetProgressDisplayPanel(False)

      ' Only a foreground download of the comic still being shown changes the display. If another
      ' comic was selected meanwhile, only the list icon and the versions are updated.
      If Not options.IsBackground AndAlso def Is Comic.CurrentComic Then
        If archiveIt Then
          ' The archive is scanned again before Display, so the new file is in Archive.List and
          ' UpdateNavigation finds its index.
          Archive.Scan(def.NameOsFriendly, True)
          Archive.Display(comicItem.DownloadedFile)
        Else
          ' A strip that isn't archived is shown directly. With CurrentFilename Nothing,
          ' UpdateNavigation gets index -1, hides the indicator and disables all four Go items.
          Comic.RunOnForm(Sub()
                            Common.Gui.SetComicImage(comicItem)
                            Comic.CurrentFilename = Nothing
                            Archive.UpdateNavigation()
                          End Sub)
        End If
        ' Alt text is shown only when the definition allows it and the strip has title text.
        Common.Gui.DisplayComicAltText(If(def.AltText = AltText.None OrElse String.IsNullOrEmpty(comicItem.TitleText), Nothing, comicItem.TitleText))
      End If

      Common.Gui.SetListviewItemImage(options.Item, False)
      Comic.Service.SaveVersions()
      ' True only when the strip was already on disk; ContinueDownloading counts these while
      ' catching up.
      Return existing IsNot Nothing
    End Function

    ''' <summary>
    ''' While catching up or downloading the web archive, the next previous strip is asked for.
    ''' </summary>
    Private Sub ContinueDownloading(options As ComicDownloadParameters, comicExists As Boolean)
      ' Only foreground downloads of a given strip chain on. A latest-strip download never starts
      ' a chain.
      If options.IsBackground OrElse options.ComicItem Is Nothing Then Return

      If Update.IsCatchingUp Then
        If comicExists Then Update.CatchingUpExistsCount += 1
        ' For example, with CatchUpCount 3, the third strip found already archived ends catching
        ' up with the success splash. A pressed Stop ends it without the splash.
        If Update.StopPressed OrElse Update.CatchingUpExistsCount >= Common.Settings.Main.CatchUpCount Then
          If Not Update.StopPressed Then
            Common.Gui.SplashText("Catch-Up", DirectCast(options.Item.Tag, Definition).Name & " has caught up: " & Update.CatchingUpExistsCount.ToString & " strips were already in the archive.", Enumeration.SplashTextType.Success)
          End If
          StopContinuing()
          Return
        End If
      ElseIf Not ArchiveBrowser.IsDownloadingWebArchive Then
        ' Neither mode is running: it was a single download and nothing follows.
        Return
      End If

      ' DownloadComic has set the version's web page to this strip, where the next step starts.
      Common.Forms.Main.BeginInvoke(Sub() Common.Forms.Main.mnuGoWebsitePrevious.PerformClick())
    End Sub

    ''' <summary>
    ''' Ends catching up and the web archive download.
    ''' </summary>
    Private Sub StopContinuing()
      ' The web archive download is stopped whether or not catching up is running.
      If ArchiveBrowser.IsDownloadingWebArchive Then ArchiveBrowser.StopAutomatedPreviousComicDownload()
      ' When not catching up, the category box and Stop item keep their current state.
      If Not Update.IsCatchingUp Then Return

      Update.IsCatchingUp = False
      Update.StopPressed = False
      EnableCategories()
    End Sub

    ''' <summary>
    ''' Catching up or downloading all unread has ended: the category box takes choices again.
    ''' </summary>
    Private Sub EnableCategories()
      Comic.RunOnForm(Sub()
                        Common.Forms.Main.cboCategory.Enabled = True
                        ' The Stop item stays visible while an update check still needs it.
                        If Not Update.IsCheckingForUpdates Then Common.Forms.Main.mnuStop.Visible = False
                      End Sub)
    End Sub

    ''' <summary>
    ''' Downloads every new comic of the list that is archived, one after another, on a worker
    ''' thread; they are marked unread-downloaded.
    ''' </summary>
    Friend Sub DownloadAllUnreadComics()
      ' Only one bulk run at a time, and none while a single download is running.
      If Update.IsDownloadingAllUnread OrElse IsDownloadingComic Then Return
      Dim items As New List(Of ListViewItem)

      For Each item As ListViewItem In Common.Forms.Main.lvwComics.Items
        ' Comics that are new but not archived are skipped.
        If TypeOf item.Tag Is Definition AndAlso DirectCast(item.Tag, Definition).IsNew AndAlso IsArchived(DirectCast(item.Tag, Definition)) Then items.Add(item)
      Next

      If items.Count = 0 Then
        Common.Gui.SplashText("Download All Unread", "There are no unread comics to download (only archived comics are downloaded, see ArchiveComics in the settings).", Enumeration.SplashTextType.Information)
        Return
      End If

      ' DownloadAll reads IsDownloadingAllUnread before each item, so clearing it ends the run
      ' after the current strip.
      Update.IsDownloadingAllUnread = True
      Update.StopPressed = False
      Common.Forms.Main.cboCategory.Enabled = False
      Common.Forms.Main.mnuStop.Enabled = True
      Common.Forms.Main.mnuStop.Visible = True

      ' The item list is gathered here on the UI thread; the worker only walks this copy.
      Dim worker As New Thread(Sub() DownloadAll(items)) With {.Name = "Comic Downloader", .IsBackground = True}
      worker.Start()
    End Sub

    Private Sub DownloadAll(items As List(Of ListViewItem))
      Dim count As Integer

      For Each item As ListViewItem In items
        If Not Update.IsDownloadingAllUnread Then Exit For
        ' count grows only when DownloadComic doesn't throw. With five items and a throw on the
        ' second, "Downloading 2 of 5" shows twice and the final splash says 4.
        Common.Gui.SetProgressDisplayPanel(True, "Downloading " & (count + 1).ToString & " of " & items.Count.ToString & "...")
        IsDownloadingComic = True
        Try
          ' A parse or download failure returns False without throwing, so it is still counted.
          DownloadComic(New ComicDownloadParameters(item) With {.IsBackground = True})
          count += 1
        Catch ex As Exception
          Common.Logging.Add(Enumeration.LogType.Fatal, "Download failed: " & ex.ToString)
        Finally
          IsDownloadingComic = False
        End Try
      Next

      Common.Gui.SetProgressDisplayPanel(False)
      EnableCategories()
      Common.Gui.SplashText("Download All Unread", count.ToString & " unread comic(s) downloaded.", Enumeration.SplashTextType.Success)
      ' The flags are cleared only after the summary, so no new bulk run starts during the
      ' wrap-up.
      Update.IsDownloadingAllUnread = False
      Update.StopPressed = False
    End Sub

    ''' <summary>
    ''' Whether ArchiveComics keeps this comic's strips.
    ''' </summary>
    Friend Function IsArchived(def As Definition) As Boolean
      Select Case Common.Settings.Main.ArchiveComics
        Case Enumeration.ArchiveComicsType.All
          Return True
        Case Enumeration.ArchiveComicsType.Favourites
          Return def.IsFavourite
      End Select
      ' Any other ArchiveComics value keeps nothing.
      Return False
    End Function

    ''' <summary>
    ''' The comic's entry in the versions, made first where it has none.
    ''' </summary>
    Friend Function GetVersion(def As Definition) As VellaZa.Libraries.Comic.Version
      Dim version As VellaZa.Libraries.Comic.Version = Comic.Service.GetVersionByName(def.Name)
      If version Is Nothing Then
        ' SaveVersions gives every definition its entry.
        Comic.Service.SaveVersions()
        version = Comic.Service.GetVersionByName(def.Name)
      End If
      Return version
    End Function

    Friend Sub SetItemImage(item As ListViewItem, image As Enumeration.ListviewItemImage)
      ' The image key is the enum member's name, for example Fail gives "Fail", so the list's
      ' image keys must match those names.
      Comic.RunOnForm(Sub() item.ImageKey = image.ToString)
    End Sub

    Private Sub Download_Starting(url As Uri, localFileName As String, webResponse As System.Net.WebResponse)
      ' When the response gives no length, ContentLength is not positive and the bar stays in
      ' marquee mode.
      Dim length As Long = webResponse.ContentLength
      Comic.RunOnForm(Sub()
                        With Common.Forms.Main.prgDownload
                          If length > 0 Then
                            .Style = ProgressBarStyle.Continuous
                            ' The maximum is clamped to Integer.MaxValue, so responses over about
                            ' 2 GB show a capped bar.
                            .Maximum = CInt(Math.Min(length, Integer.MaxValue))
                            .Value = 0
                          Else
                            .Style = ProgressBarStyle.Marquee
                          End If
                        End With
                      End Sub)
    End Sub

    Private Sub Download_Percentage(definition As Definition, uri As Uri, localFileName As String, bytesRead As Long)
      Comic.RunOnForm(Sub()
                        With Common.Forms.Main.prgDownload
                          ' Progress is shown only in continuous mode. Clamping to Maximum keeps a
                          ' response longer than its announced length from setting an out-of-range
                          ' value.
                          If .Style = ProgressBarStyle.Continuous Then .Value = CInt(Math.Min(bytesRead, .Maximum))
                        End With
                      End Sub)
    End Sub

#End Region

  End Module

End Namespace
