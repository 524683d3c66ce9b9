#Region " Imports "

Imports System.IO
Imports VellaZa.Libraries.Comic

#End Region

Namespace Comics

  ''' <summary>
  ''' The state behind the archive browser window: the bookmark of the current comic and the
  ''' automated download of its previous strips from the website.
  ''' </summary>
  Friend Module ArchiveBrowser

#Region " Properties "

    Friend Property IsDownloadingWebArchive As Boolean
    ''' <summary>
    ''' Set when a strip already on disk is met once; the second one ends the download.
    ''' </summary>
    Friend Property IsDownloadingWebArchiveDoneRetryCheck As Boolean

    ''' <summary>
    ''' The bookmarked strip of the current comic (a file of its archive), or Nothing. Kept as the
    ''' file's name in the comic's Version.BookmarkedStrip, so it is saved with the versions.
    ''' </summary>
    Friend Property BookmarkedFilename As String
      Get
        If Comic.CurrentComic Is Nothing OrElse Comic.Service Is Nothing Then Return Nothing
        Dim version As VellaZa.Libraries.Comic.Version = Comic.Service.GetVersionByName(Comic.CurrentComic.Name)
        If version Is Nothing OrElse String.IsNullOrEmpty(version.BookmarkedStrip) Then Return Nothing

        Dim file As String = Path.Combine(Archive.GetComicPath(Comic.CurrentComic.NameOsFriendly), version.BookmarkedStrip)
        Return If(System.IO.File.Exists(file), file, Nothing)
      End Get
      Set(value As String)
        If Comic.CurrentComic Is Nothing Then Return
        Dim version As VellaZa.Libraries.Comic.Version = Download.GetVersion(Comic.CurrentComic)
        version.BookmarkedStrip = If(value Is Nothing, Nothing, Path.GetFileName(value))
        Comic.Service.SaveVersions()
      End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' True when the strip of that image URL is already in the current comic's archive.
    ''' </summary>
    Friend Function HaveAlreadyDownloadedThisComic(imageUrl As String) As Boolean
      If Comic.CurrentComic Is Nothing OrElse String.IsNullOrEmpty(imageUrl) Then Return False
      Return Archive.FindStrip(Archive.GetComicPath(Comic.CurrentComic.NameOsFriendly), Comic.CurrentComic, imageUrl) IsNot Nothing
    End Function

    ''' <summary>
    ''' Starts downloading previous strips one after another, through Main's website-previous path.
    ''' </summary>
    Friend Sub StartAutomatedPreviousComicDownload()
      If Comic.CurrentComic Is Nothing Then Return
      IsDownloadingWebArchive = True
      IsDownloadingWebArchiveDoneRetryCheck = False
      Update.StopPressed = False

      Comic.RunOnForm(Sub()
                        SetButtons()
                        Common.Forms.Main.mnuStop.Enabled = True
                        Common.Forms.Main.mnuStop.Visible = True
                        Common.Forms.Main.mnuGoWebsitePrevious.PerformClick()
                      End Sub)
    End Sub

    Friend Sub StopAutomatedPreviousComicDownload()
      IsDownloadingWebArchive = False
      IsDownloadingWebArchiveDoneRetryCheck = False

      Comic.RunOnForm(Sub()
                        SetButtons()
                        If Not Update.IsCheckingForUpdates AndAlso Not Update.IsCatchingUp Then Common.Forms.Main.mnuStop.Visible = False
                      End Sub)
    End Sub

    ''' <summary>
    ''' Every previous strip is on disk: the download ends and the archive is read again.
    ''' </summary>
    Friend Sub FinishedDownloadingArchive()
      If IsDownloadingWebArchive Then StopAutomatedPreviousComicDownload()
      Common.Gui.SetProgressDisplayPanel(False)
      If Comic.CurrentComic IsNot Nothing Then Archive.Scan(Comic.CurrentComic.NameOsFriendly, True)
    End Sub

    Private Sub SetButtons()
      If Common.Forms.ArchiveBrowser IsNot Nothing Then Common.Forms.ArchiveBrowser.SetButtons()
    End Sub

#End Region

  End Module

End Namespace
