#Region " Imports "

Imports System.IO
Imports VellaZa.Libraries.Comic

#End Region

Namespace Comics

  ''' <summary>
  ''' The archived strips of the comic being shown: its folder's image files, the one on screen, and
  ''' the archive indicator and Go items that walk them.
  ''' </summary>
  Friend Module Archive

#Region " Properties "

    ''' <summary>
    ''' The image files of the scanned folder, sorted by name (the names hold the strips' versions).
    ''' </summary>
    Friend Property List As New List(Of String)
    ''' <summary>
    ''' The folder that was scanned, or Nothing.
    ''' </summary>
    Friend Property Folder As String
    Friend Property IsVirtual As Boolean

    Friend ReadOnly Property CurrentFilename As String
      Get
        Return Comic.CurrentFilename
      End Get
    End Property

#End Region

#Region " Scanning "

    ''' <summary>
    ''' No comic: the archive is emptied.
    ''' </summary>
    Friend Sub Scan()
      ScanFolder(Nothing, False)
    End Sub

    Friend Sub Scan(virtualComic As Types.VirtualComic)
      ScanFolder(virtualComic.Directory, True)
    End Sub

    ''' <summary>
    ''' Scans the comic's folder in ArchivePath; refreshBrowser also refreshes the open archive
    ''' browser's list.
    ''' </summary>
    Friend Sub Scan(nameOsFriendly As String, refreshBrowser As Boolean)
      ScanFolder(GetComicPath(nameOsFriendly), False, refreshBrowser)
    End Sub

    ''' <summary>
    ''' Scans the same folder again.
    ''' </summary>
    Friend Sub Rescan()
      ScanFolder(Folder, IsVirtual)
    End Sub

    Private Sub ScanFolder(path As String, isVirtualComic As Boolean, Optional refreshBrowser As Boolean = True)
      Dim files As List(Of String) = Helpers.Path.GetFiles(path, Utility.Imaging.SupportedFormats, True, SearchOption.AllDirectories)

      List = If(files, New List(Of String))
      Folder = path
      IsVirtual = isVirtualComic
      If Not List.Contains(Comic.CurrentFilename) Then Comic.CurrentFilename = Nothing

      Comic.RunOnForm(Sub()
                        UpdateNavigation()
                        If refreshBrowser AndAlso Common.Forms.ArchiveBrowser IsNot Nothing Then Common.Forms.ArchiveBrowser.RefreshList()
                      End Sub)
    End Sub

    ''' <summary>
    ''' The folder of a comic within ArchivePath.
    ''' </summary>
    Friend Function GetComicPath(nameOsFriendly As String) As String
      Dim archivePath As String = Common.Settings.Main.ArchivePath
      If archivePath Is Nothing OrElse archivePath.Length = 0 Then archivePath = Common.Locations.Path.ComicsArchive
      Return Path.Combine(archivePath, nameOsFriendly)
    End Function

    ''' <summary>
    ''' The name, without extension, that the library gives the downloaded strip: the comic's
    ''' lower-cased name without spaces, a dash, then the strip's version.
    ''' </summary>
    Friend Function GetStripName(definition As Definition, imageUrl As String) As String
      Return Path.GetFileNameWithoutExtension(Utility.File.ValidateFileName(definition.Name.Replace(" ", "").ToLower) & "-" & definition.ProcessImageUrlForVersioning(imageUrl))
    End Function

    ''' <summary>
    ''' The archived file of that strip in the folder, or Nothing.
    ''' </summary>
    Friend Function FindStrip(folder As String, definition As Definition, imageUrl As String) As String
      If Not Directory.Exists(folder) Then Return Nothing
      Dim name As String = GetStripName(definition, imageUrl)

      For Each file As String In Directory.GetFiles(folder)
        If Path.GetExtension(file).Length > 0 AndAlso Path.GetFileNameWithoutExtension(file) = name Then Return file
      Next
      Return Nothing
    End Function

#End Region

#Region " Display "

    ''' <summary>
    ''' Shows the file (Nothing shows no strip) and updates the indicator.
    ''' </summary>
    Friend Sub Display(file As String)
      Comic.RunOnForm(Sub()
                        Comic.CurrentFilename = file

                        If file Is Nothing Then
                          Common.Gui.SetComicImage(Nothing)
                        Else
                          Dim item As New Definition.ComicItem With {.DownloadedFile = file, .Image = Utility.Imaging.LoadImage(file)}
                          Common.Gui.SetComicImage(item)
                        End If

                        UpdateNavigation()
                        If Common.Forms.ArchiveBrowser IsNot Nothing Then Common.Forms.ArchiveBrowser.SelectFile(file)
                      End Sub)
    End Sub

    ''' <summary>
    ''' Shows that file of the archive, or the last strip when it isn't there.
    ''' </summary>
    Friend Sub DisplayComic(file As String)
      If List.Contains(file) Then
        Display(file)
      Else
        DisplayLastComic()
      End If
    End Sub

    Friend Sub DisplayFirstComic()
      DisplayIndex(0)
    End Sub

    Friend Sub DisplayLastComic()
      DisplayIndex(List.Count - 1)
    End Sub

    Friend Sub DisplayPrevious()
      DisplayIndex(List.IndexOf(Comic.CurrentFilename) - 1)
    End Sub

    Friend Sub DisplayNext()
      Dim index As Integer = List.IndexOf(Comic.CurrentFilename)
      ' Nothing on screen yet: start from the first strip.
      DisplayIndex(If(index = -1, 0, index + 1))
    End Sub

    Private Sub DisplayIndex(index As Integer)
      If List.Count = 0 Then Return
      If index < 0 Then index = 0
      If index > List.Count - 1 Then index = List.Count - 1
      ' The alt text bar goes first, so the strip is placed without it.
      Common.Gui.DisplayComicAltText(Nothing)
      Display(List(index))
    End Sub

    ''' <summary>
    ''' Fills ArchiveDisplayText's tags and enables the Go items to match the strip shown.
    ''' </summary>
    Friend Sub UpdateNavigation()
      Dim main As Forms.Main = Common.Forms.Main
      If main Is Nothing Then Return

      Dim index As Integer = List.IndexOf(Comic.CurrentFilename)
      Dim text As String = ""

      If index > -1 Then
        text = Common.Settings.Main.ArchiveDisplayText
        If text Is Nothing Then text = ""
        text = text.Replace("$filename", Path.GetFileName(Comic.CurrentFilename)) _
                   .Replace("$path", Path.GetDirectoryName(Comic.CurrentFilename)) _
                   .Replace("$current", (index + 1).ToString) _
                   .Replace("$total", List.Count.ToString)
      End If

      main.mnuArchiveIndicator.Text = text.Replace("&", "&&")
      main.mnuArchiveIndicator.Visible = index > -1
      main.mnuGoFirst.Enabled = index > 0
      main.mnuGoPrevious.Enabled = index > 0
      main.mnuGoNext.Enabled = index > -1 AndAlso index < List.Count - 1
      main.mnuGoLast.Enabled = index > -1 AndAlso index < List.Count - 1
    End Sub

#End Region

  End Module

End Namespace
