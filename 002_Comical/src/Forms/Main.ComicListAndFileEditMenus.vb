' Handles the main window's comics list, the picture box that shows the current comic image, the
' splitter, and the File, Edit and Comics menu commands. Selecting a list item is the central
' path: lvwComics_SelectedIndexChanged reads the item's Tag (a VirtualComic or a Definition), sets
' the menu state, sets Comics.Comic.CurrentComic, scans the archive and shows one of its files.
' The debounce timer, CBR drag-drop and image import all re-enter that handler directly. Keyboard
' keys and extra mouse buttons call PerformClick on menu items, so they share the menus' handlers.
' A few form flags tie handlers together: HasSelectedIndexChanged with tmrSelectedIndexChanged,
' IsMouseDown and MouseStartPoint for panning, and UserIsRenamingComic between the save dialog and
' KeyUp.
#Region " Imports "

Imports Comical.Common
Imports Comical.Comics
Imports Comical.Enumeration
Imports Comical.Types
Imports System.IO
Imports VellaZa.Libraries.Comic

#End Region

Namespace Forms

  Partial Friend Class Main
    Inherits Form

#Region " Methods "

    ''' <summary>
    ''' Also used by lvwComics_MouseWheel, so turning the wheel over the comics list scrolls the
    ''' image panel as well.
    ''' </summary>
    Private Sub picComic_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picComic.MouseWheel
      ' AutoScrollPosition reads back as negative offsets but is set with positive ones, hence the
      ' negations. Example: scrolled 300 down, the getter gives -300; a wheel-up Delta of 120 gives
      ' -(-300 + 120) = 180, so the view moves up by 120 and keeps its horizontal offset.
      panelContainer.AutoScrollPosition = New Point(-panelContainer.AutoScrollPosition.X, -(panelContainer.AutoScrollPosition.Y + e.Delta))
    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself first, so each arming by the selection handler gives at
    ''' most one deferred call.
    ''' </summary>
    Private Sub tmrSelectedIndexChanged_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSelectedIndexChanged.Tick
      Me.tmrSelectedIndexChanged.Enabled = False
      ' The flag is still True only if no real selection arrived since the timer was armed, so the
      ' handler runs once more and this time takes its deselect path.
      If Me.HasSelectedIndexChanged Then
        ' Raise SelectedIndexChanged
        Me.lvwComics_SelectedIndexChanged(Nothing, Nothing)
      End If
    End Sub

    Private Sub lvwComics_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwComics.MouseWheel
      Me.picComic_MouseWheel(sender, e)
    End Sub

    ''' <summary>
    ''' Shared by the list event, the debounce timer, drag-drop and image import, which pass Nothing
    ''' for both arguments, so neither argument is read.
    ''' </summary>
    Friend Sub lvwComics_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwComics.SelectedIndexChanged
      ' While starting up with ShowActiveComicImage off, selection changes are ignored, so no
      ' comic image is loaded.
      If Me.IsStartingUp AndAlso Not Comical.Common.Settings.Main.ShowActiveComicImage Then Exit Sub
      If Not Me.UserFired Then Exit Sub

      If Me.lvwComics.SelectedItems.Count = 0 AndAlso Not Me.HasSelectedIndexChanged Then
        Me.tmrSelectedIndexChanged.Enabled = True
        Me.HasSelectedIndexChanged = True
        Exit Sub
      End If

      Me.HasSelectedIndexChanged = False
      ' Repaints the list right away, so the new selection shows before the archive scan and image
      ' load below run on this thread.
      Me.lvwComics.Refresh()

      Dim comicView As ListViewItem
      Dim selectedCount As Integer = Me.lvwComics.SelectedItems.Count
      ' A default only; both branches below set Catch-Up again for a single selection.
      Me.mnuComics_ThisComic_CatchUp.Enabled = selectedCount > 0

      ' Zero or several selected items clear the current comic. The IsNot Nothing check makes
      ' repeated deselects do nothing.
      If selectedCount = 0 OrElse selectedCount > 1 Then
        ' Deselect comic or above two
        If Comics.Comic.CurrentComic IsNot Nothing Then
          Comics.Comic.CurrentComic = Nothing
          Archive.Scan()

          Gui.DisplayComicAltText(Nothing)
          Gui.SetComicImage(Nothing)
        End If
      Else
        ' Select comic and display latest
        comicView = Me.lvwComics.SelectedItems(0)
        If TypeOf comicView.Tag Is VirtualComic Then
          ' Virtual Comics
          Dim selectedVirtualComic As VirtualComic = DirectCast(comicView.Tag, VirtualComic)

          ' Disable Navigation
          Common.Forms.Main.mnuGoWebsitePrevious.Visible = False
          ' Virtual comics have no website, so website navigation is hidden and downloading is
          ' disabled.
          Common.Forms.Main.mnuGoWebsiteNext.Visible = False
          Common.Forms.Main.mnuComics_ThisComic_CatchUp.Enabled = False
          Common.Forms.Main.mnuComics_ThisComic.Text = "&Catch-Up"
          Common.Forms.Main.mnuComics_ThisComic_DownloadPrevious.Enabled = False

          ' Setup Archive Environment
          Archive.Scan(selectedVirtualComic)
        Else
          Dim comicDefinition As Definition = DirectCast(comicView.Tag, Definition)

          ' Setup Navigation
          Common.Forms.Main.mnuGoWebsitePrevious.Visible = comicDefinition.PreviousComicUrl.Length > 0 OrElse comicDefinition.PreviousRedirectUrl.Length > 0
          ' A direct URL or a redirect URL is enough. Example: PreviousComicUrl empty and
          ' PreviousRedirectUrl set gives a visible Previous item, with Catch-Up and Download
          ' Previous enabled.
          Common.Forms.Main.mnuGoWebsiteNext.Visible = comicDefinition.NextComicUrl.Length > 0 OrElse comicDefinition.NextRedirectUrl.Length > 0
          Common.Forms.Main.mnuComics_ThisComic_CatchUp.Enabled = comicDefinition.PreviousComicUrl.Length > 0 OrElse comicDefinition.PreviousRedirectUrl.Length > 0
          Common.Forms.Main.mnuComics_ThisComic_DownloadPrevious.Enabled = comicDefinition.PreviousComicUrl.Length > 0 OrElse comicDefinition.PreviousRedirectUrl.Length > 0
          Common.Forms.Main.mnuComics_ThisComic.Text = comicDefinition.Name
          If Common.Forms.Main.mnuComics_ThisComic_CatchUp.Enabled Then
            Common.Forms.Main.mnuComics_ThisComic_CatchUp.Text = "&Catch-Up"
          Else
            Common.Forms.Main.mnuComics_ThisComic_CatchUp.Text = "This comic doesn't support &Catch-Up"
          End If

          ' Setup Comic Info Entry
          Me.mnuComicTitle.Text = comicDefinition.Name

          ' Setup Internal Environment
          Comics.Comic.CurrentComic = comicDefinition
          ' The new-download mark is cleared the first time the comic is viewed, and the list
          ' item's image is updated to match.
          If comicDefinition.IsDownloadedNew Then
            comicDefinition.IsDownloadedNew = False
            Gui.SetListviewItemImage(comicView, True)
          End If

          ' Setup Archive Environment
          Archive.Scan(comicDefinition.NameOsFriendly, True)
        End If

        ' Which file is shown: a virtual comic opens at its first file; a definition opens at the
        ' ArchiveBrowser bookmark if one is set, otherwise at its last file.
        If Not Archive.List Is Nothing AndAlso Archive.List.Count > 0 Then
          If TypeOf comicView.Tag Is VirtualComic Then
            ' View First Comic
            Archive.DisplayFirstComic()
          Else
            If Comics.ArchiveBrowser.BookmarkedFilename Is Nothing Then
              ' View Previous Comic
              Archive.DisplayLastComic()
            Else
              ' View Bookmarked Comic
              Archive.DisplayComic(Comics.ArchiveBrowser.BookmarkedFilename)
            End If
          End If
        Else
          ' An empty or missing archive list clears the picture and the alt text.
          Archive.Display(Nothing)
          Gui.DisplayComicAltText(Nothing)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Only the first selected item is used. Nothing happens while a comic download is already
    ''' running.
    ''' </summary>
    Friend Sub lvwComics_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwComics.DoubleClick
      If Me.lvwComics.SelectedItems.Count = 0 OrElse Comics.Download.IsDownloadingComic Then Exit Sub

      If TypeOf Me.lvwComics.SelectedItems(0).Tag IsNot VirtualComic Then
        ' A Definition item starts a download built from the list item itself.
        Dim options As New Comics.Download.ComicDownloadParameters(Me.lvwComics.SelectedItems(0))
        Comics.Download.DownloadSelectedComic(options)
      Else
        Dim selectedVirtualComic As VirtualComic = DirectCast(Me.lvwComics.SelectedItems(0).Tag, VirtualComic)
        ' A virtual comic opens its folder with the default shell handler; a missing folder is
        ' skipped silently, and a launch failure is reported.
        If Helpers.IO.DirectoryExists(selectedVirtualComic.Directory) Then
          Try
            Helpers.General.Open(selectedVirtualComic.Directory)
          Catch ex As Exception
            MessageBox.Show("There seemed to be a problem trying to open the " & selectedVirtualComic.Name & " comic's directory." & ControlChars.NewLine & ControlChars.NewLine & _
                            "    Error: " & ex.Message, "Open Comic's Directory", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          End Try
        End If
      End If
    End Sub

    ''' <summary>
    ''' The mouse back and forward side buttons step through the archive through the same menu
    ''' commands as the toolbar and keys.
    ''' </summary>
    Private Sub lvwComics_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwComics.MouseUp
      Select Case e.Button
        Case Windows.Forms.MouseButtons.XButton1
          Me.mnuGoPrevious.PerformClick()
        Case Windows.Forms.MouseButtons.XButton2
          Me.mnuGoNext.PerformClick()
      End Select
    End Sub

    ''' <summary>
    ''' Enter reuses DoubleClick, and keys not matched here go to PerformKeyboardAction.
    ''' </summary>
    Friend Sub lvwComics_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvwComics.KeyUp
      ' There are some bugs with ListView keyboard events
      ' that we can work around by using this workaround
      If Me.UserIsRenamingComic Then
        Me.UserIsRenamingComic = False
        Exit Sub
      End If

      Select Case e.KeyCode
        Case Keys.F3
          ' Open Containing Folder in ArchiveBrowser
          If Common.Forms.ArchiveBrowser IsNot Nothing Then
            Common.Forms.ArchiveBrowser.tbrMain_OpenContainingFolder.PerformClick()
          End If

        Case Keys.F5
          ' Refresh Comics
          Me.mnuComics_Definitions_Reload.PerformClick()

        ' Left, Browser Back and [ step backwards. Ctrl goes back on the website, Shift goes to
        ' the first file, no modifier goes to the previous file. All three depend on mnuGoPrevious
        ' being enabled.
        Case Keys.Left, Keys.BrowserBack, Keys.OemOpenBrackets
          If Me.mnuGoPrevious.Enabled Then
            If e.Control Then
              Me.mnuGoWebsitePrevious.PerformClick()
            ElseIf e.Shift Then
              Me.mnuGoFirst.PerformClick()
            Else
              Me.mnuGoPrevious.PerformClick()
            End If
          End If

        ' Mirrors the backward keys: Ctrl goes forward on the website, Shift goes to the last
        ' file, no modifier goes to the next file. All three depend on mnuGoNext being enabled.
        Case Keys.Right, Keys.BrowserForward, Keys.OemCloseBrackets
          If Me.mnuGoNext.Enabled Then
            If e.Control Then
              Me.mnuGoWebsiteNext.PerformClick()
            ElseIf e.Shift Then
              Me.mnuGoLast.PerformClick()
            Else
              Me.mnuGoNext.PerformClick()
            End If
          End If

        ' Passing Nothing is fine, because lvwComics_DoubleClick does not read its event
        ' arguments.
        Case Keys.Enter
          Me.lvwComics_DoubleClick(Me.lvwComics, Nothing)

        ' In fullscreen, Escape leaves fullscreen. Otherwise it is forwarded only when the tray
        ' icon is enabled.
        Case Keys.Escape
          If Not Gui.IsFullscreen Then
            If Comical.Common.Settings.Main.ShowTrayIcon Then
              Me.PerformKeyboardAction(Keys.Escape)
            End If
          Else
            Me.mnuTools_FullScreen.PerformClick()
          End If

        Case Keys.Delete
          ' Shift+Delete deletes through an open ArchiveBrowser. Plain Delete, or any Delete with
          ' no ArchiveBrowser, goes to the generic keyboard handler.
          If e.Shift AndAlso Common.Forms.ArchiveBrowser IsNot Nothing Then
            Common.Forms.ArchiveBrowser.tbrMain_Delete.PerformClick()
          Else
            Me.PerformKeyboardAction(e.KeyCode)
          End If

        Case Keys.B
          ' Ctrl+B bookmarks through an open ArchiveBrowser; otherwise B is handled like any other
          ' key.
          If e.Control AndAlso Common.Forms.ArchiveBrowser IsNot Nothing Then
            Common.Forms.ArchiveBrowser.tbrMain_Bookmark.PerformClick()
          Else
            Me.PerformKeyboardAction(e.KeyCode)
          End If

        Case Else
          Me.PerformKeyboardAction(e.KeyCode)

      End Select
    End Sub

    Private Sub lvwComics_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwComics.DragEnter
      If e.Data.GetDataPresent(DataFormats.FileDrop) Then
        e.Effect = DragDropEffects.Copy
      Else
        e.Effect = DragDropEffects.None
      End If
    End Sub

    Private Sub lvwComics_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwComics.DragDrop
      Dim files() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
      Dim directoryPath As String = Nothing
      Dim cbrItem As String = Nothing

      ' Every dropped .cbr file (extension checked without regard to case) is imported, and
      ' cbrItem keeps only the last one's base name. Example: "a.CBR" then "b.cbr" imports both
      ' and leaves cbrItem = "b".
      For Each item As String In files
        If item.ToLower.EndsWith(".cbr") Then
          Helpers.Cbr.Import(item)
          cbrItem = Path.GetFileNameWithoutExtension(item)
        End If
      Next

      ' Directories are looked at only when no CBR was dropped. The first directory found wins,
      ' and plain files are ignored.
      If cbrItem Is Nothing Then
        For Each item As String In files
          If Not item.ToLower.EndsWith(".cbr") Then
            If Helpers.Path.IsDirectory(item) Then
              directoryPath = item
              Exit For
            End If
          End If
        Next

        ' If no directory was found, the message is shown and the handler returns without
        ' reloading definitions.
        If directoryPath Is Nothing Then
          MessageBox.Show("Only directories can be imported using drag and drop. To import images, please use the File menu.", "Import Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Sub
        Else
          ' The count covers every dropped path, plain files included, so dropping one folder with
          ' one file also shows this note.
          If files.Length > 1 Then MessageBox.Show("Please note that only one directory can be imported at a time. Click on OK to continue.", "Import Directory", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Common.Forms.ShowImportDirectory(directoryPath)
        End If
      End If

      ' The definitions are reloaded after either kind of import, so the new comic can appear in
      ' the list.
      Common.Forms.Main.mnuComics_Definitions_Reload.PerformClick()

      If cbrItem IsNot Nothing Then
        ' Select CBR item
        Me.lvwComics.SelectedItems.Clear()
        ' FindItemWithText returns the first item whose text begins with the CBR base name, so the
        ' match is by prefix.
        Dim item As ListViewItem = Me.lvwComics.FindItemWithText(cbrItem)
        If item IsNot Nothing Then
          item.EnsureVisible()
          item.Selected = True
          item.Focused = True
          ' Calls the selection handler directly to display the imported comic, then pumps pending
          ' messages so the selection and image appear straight away.
          Me.lvwComics_SelectedIndexChanged(Nothing, Nothing)
          Application.DoEvents()
        End If
      End If

    End Sub

    ''' <summary>
    ''' The picture scrolls with the panel, so e is in picture coordinates. The new offset is the
    ''' current offset (the getter's negation) plus the drag distance. Example: offset 200 (getter
    ''' -200), grabbed at x 50, mouse now at 30 gives 50 - 30 + 200 = 220, a 20 pixel scroll that
    ''' keeps the grab point under the cursor.
    ''' </summary>
    Private Sub picComic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picComic.MouseMove
      If Me.IsMouseDown Then
        ' Pan image
        Me.panelContainer.AutoScrollPosition = New Point(Me.MouseStartPoint.X - e.X - Me.panelContainer.AutoScrollPosition.X, Me.MouseStartPoint.Y - e.Y - Me.panelContainer.AutoScrollPosition.Y)
      End If
    End Sub

    ''' <summary>
    ''' Panning is armed only by the left button. Any other button clears IsMouseDown, so the cursor
    ''' is updated after the state changes.
    ''' </summary>
    Private Sub picComic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picComic.MouseDown
      ' The grab point, in picture coordinates, that picComic_MouseMove pans from.
      Me.IsMouseDown = (e.Button = Windows.Forms.MouseButtons.Left)
      Me.MouseStartPoint = e.Location
      Me.SetMouseCursor()
    End Sub

    ''' <summary>
    ''' Releasing any button ends panning.
    ''' </summary>
    Private Sub picComic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picComic.MouseUp
      Me.IsMouseDown = False
      Me.SetMouseCursor()
    End Sub

    ''' <summary>
    ''' The split position is saved to settings, then the splash and the image are re-laid out for
    ''' the new panel width.
    ''' </summary>
    Private Sub SplitContainer_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer.SplitterMoved
      Comical.Common.Settings.Main.SplitterX = e.SplitX
      Me.RepositionSplash()
      Gui.SetImagePosition()
    End Sub

    Private Sub mnuStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStop.Click
      ' One Stop item serves two jobs. During a web archive download with the ArchiveBrowser open,
      ' it hides itself and clicks that window's Download Previous button. Otherwise it stops
      ' updates.
      If Comics.ArchiveBrowser.IsDownloadingWebArchive AndAlso Common.Forms.ArchiveBrowser IsNot Nothing Then
        ' ArchiveBrowser
        Me.mnuStop.Visible = False
        Common.Forms.ArchiveBrowser.tbrWebArchive_DownloadPrevious.PerformClick()
      Else
        ' Update
        Comics.Update.StopPressed = True
        Me.mnuStop.Enabled = False
        Me.mnuStop.Invalidate()
        If Comics.Update.IsDownloadingAllUnread Then
          Comics.Update.IsDownloadingAllUnread = False
          ' Stopping an all-unread download gives the category filter back to the user.
          Me.cboCategory.Enabled = True
        End If
        ' Stop stays visible, but disabled, while an update check or a comic download is still
        ' marked as running.
        If Not Comics.Update.IsCheckingForUpdates AndAlso Not Comics.Download.IsDownloadingComic Then Me.mnuStop.Visible = False
      End If
    End Sub

    Private Sub mnuArchiveIndicator_Click(sender As Object, e As EventArgs) Handles mnuArchiveIndicator.Click
      ' No information is shown in fullscreen, or when no comic is current, and that includes
      ' virtual comics when CurrentComic is Nothing.
      If Gui.IsFullscreen OrElse Comics.Comic.CurrentComic Is Nothing Then Exit Sub

      If Me.lvwComics.SelectedItems.Count = 0 Then
        MessageBox.Show("Please select a comic from the comics list.", "Comic Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Else
        Dim message As String = ""
        If TypeOf Me.lvwComics.SelectedItems(0).Tag Is VirtualComic Then
          Dim vcomic As VirtualComic = DirectCast(Me.lvwComics.SelectedItems(0).Tag, VirtualComic)
          message &= ControlChars.NewLine & vcomic.Name
          ' Path.GetDirectoryName gives the folder that contains the virtual comic's directory.
          ' Example: "Comics\X" shows as "Comics".
          message &= ControlChars.NewLine & "   Path: " & Path.GetDirectoryName(vcomic.Directory)
          message &= ControlChars.NewLine & "   VirtualType: " & vcomic.VirtualType.ToString
          MessageBox.Show(message, "Comic Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Exit Sub
        End If

        Dim comicDefinition As Definition = Comics.Comic.CurrentComic
        ' The current file's size and the recursive size of every file in its folder, both
        ' formatted by FormatBytes.
        Dim fileSize As Long = Helpers.IO.Filesize(Comics.Comic.CurrentFilename)
        Dim dirSize As Long = Helpers.Path.GetSize(Path.GetDirectoryName(Comics.Comic.CurrentFilename), "*.*", SearchOption.AllDirectories)
        Dim usedSpace As String = Helpers.Numeric.FormatBytes("%s%u", dirSize)
        Dim fileSizeFormatted As String = Helpers.Numeric.FormatBytes("%s%u", fileSize)

        ' The message starts with a newline, and each block ends with an extra newline, so the
        ' dialog shows separate sections.
        message &= ControlChars.NewLine & comicDefinition.Name
        message &= ControlChars.NewLine & "   Path: " & Path.GetDirectoryName(Comics.Comic.CurrentFilename)
        message &= ControlChars.NewLine & "   Filename: " & Path.GetFileName(Comics.Comic.CurrentFilename)
        message &= ControlChars.NewLine & "   Filesize: " & fileSizeFormatted
        message &= ControlChars.NewLine & "   Version: " & comicDefinition.Version & ControlChars.NewLine
        message &= ControlChars.NewLine & "Comic Information"
        message &= ControlChars.NewLine & "   Rating: " & comicDefinition.Rating.ToString
        message &= ControlChars.NewLine & "   Genre: " & comicDefinition.Genre
        message &= ControlChars.NewLine & "   Publisher: " & comicDefinition.PublisherUrl
        message &= ControlChars.NewLine & "   Used Space: " & usedSpace & ControlChars.NewLine
        message &= ControlChars.NewLine & "Comic Flags"
        message &= ControlChars.NewLine & "   IsCustom: " & comicDefinition.IsCustom.ToString
        message &= ControlChars.NewLine & "   Is" & Gui.Word_FavouriteInitialCap & ": " & comicDefinition.IsFavourite.ToString
        message &= ControlChars.NewLine & "   IsNew: " & comicDefinition.IsNew.ToString
        message &= ControlChars.NewLine & "   AltText: " & comicDefinition.AltText.ToString
        message &= ControlChars.NewLine & "   GoUpPath: " & comicDefinition.GoUpPath.ToString
        message &= ControlChars.NewLine & "   RedirectUrlIndex: " & comicDefinition.RedirectUrlIndex
        message &= ControlChars.NewLine & "   IgnoreImages: " & comicDefinition.IgnoreImages
        message &= ControlChars.NewLine & "   StripStrings: " & comicDefinition.StripStrings
        message &= ControlChars.NewLine & "   Data: " & comicDefinition.Data
        message &= ControlChars.NewLine & "   Notes: " & comicDefinition.Notes
        MessageBox.Show(message, "Comic Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

    End Sub

    ''' <summary>
    ''' Reuses the tray icon's double-click handler.
    ''' </summary>
    Private Sub mnuMinimiseToSystay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMinimiseToSystay.Click
      Me.Systray_DoubleClick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The dialog starts at the Desktop. Cancelling does nothing; OK opens the import options
    ''' window for the chosen folder.
    ''' </summary>
    Private Sub mnuFile_ImportDirectory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_ImportDirectory.Click
      Dim choosePath As New FolderBrowserDialog
      choosePath.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
      choosePath.Description = "Select the directory (containing images) that you would like to make browseable via Comical. An options window will appear immediately after clicking OK."
      If choosePath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        Common.Forms.ShowImportDirectory(choosePath.SelectedPath)
      End If
    End Sub

    Private Sub mnuFile_ImportImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_ImportImage.Click
      If Me.lvwComics.SelectedItems.Count = 0 Then
        MessageBox.Show("Please select a comic within the comics list first. Any imported images will then be placed within that comic's archive.", "Import Images", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
      Else
        ' If an item is selected but no comic is current, the selection handler is run first so
        ' CurrentComic and CurrentFilename are set for the code below.
        If Comics.Comic.CurrentComic Is Nothing Then lvwComics_SelectedIndexChanged(Nothing, Nothing)
      End If

      Dim comicName As String = ""
      Dim comicDirectory As String = ""
      ' The name and folder come from the Tag type: a virtual comic's own Directory, or the folder
      ' of the current file for a Definition.
      If TypeOf Me.lvwComics.SelectedItems(0).Tag Is VirtualComic Then
        comicName = DirectCast(Me.lvwComics.SelectedItems(0).Tag, VirtualComic).Name
        comicDirectory = DirectCast(Me.lvwComics.SelectedItems(0).Tag, VirtualComic).Directory
      ElseIf TypeOf Me.lvwComics.SelectedItems(0).Tag Is Definition Then
        comicName = Comics.Comic.CurrentComic.Name
        comicDirectory = Path.GetDirectoryName(Comics.Comic.CurrentFilename)
      End If

      ' An empty name or folder means there is nowhere to copy to, so the user is told and nothing
      ' is imported.
      If comicName.Length = 0 OrElse comicDirectory Is Nothing OrElse comicDirectory.Length = 0 Then
        MessageBox.Show("Please ensure ArchiveComics isn't set to None within the Settings window, and that you have downloaded at least one comic for " & Comics.Comic.CurrentComic.Name & " before attempting to import images into its archive.", "Import Images", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Exit Sub
      End If

      Dim filename As String = ""
      Dim filenames As String = ""
      Dim imageFile As String = ""

      dlgOpen.Filter = "Supported Images (*.png;*.jpg;*.gif;*.bmp)|*.png;*.jpg;*.gif;*.bmp|All Files (*.*)|*.*"
      dlgOpen.Title = "Select the image(s) to import into " & comicName & "'s archive ..."
      dlgOpen.Multiselect = True
      dlgOpen.RestoreDirectory = True

      Dim imported As Integer
      If dlgOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        For Each filename In dlgOpen.FileNames
          Try
            ' For both kinds of comic, the destination is the folder of
            ' Comics.Comic.CurrentFilename, keeping each source file's name.
            imageFile = Path.Combine(Path.GetDirectoryName(Comics.Comic.CurrentFilename), Path.GetFileName(filename))
            ' A False return and an exception are treated the same way: the file's name is added
            ' to the failure list with a four-space indent.
            If Helpers.IO.CopyFile(filename, imageFile) Then
              imported += 1
            Else
              filenames &= "    " & Path.GetFileName(filename)
            End If
          Catch ex As Exception
            filenames &= "    " & Path.GetFileName(filename)
          End Try
        Next

        If filenames.Length > 0 Then
          MessageBox.Show("The following files could not be copied to " & comicName & "'s archive folder:" & ControlChars.NewLine & ControlChars.NewLine & filenames, "Import Images", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Definitions are reloaded only if at least one file was copied.
        If imported > 0 Then
          Me.mnuComics_Definitions_Reload.PerformClick()
        End If
      End If
    End Sub

    Private Sub mnuFile_SaveComicImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_SaveComicImage.Click
      ' When the source format is detected, the first filter copies the file unchanged with its
      ' own extension, and the four recompression filters follow. When it isn't detected, only the
      ' recompression filters are offered and SaveImage is told so.
      Dim filters As String = VellaZa.Libraries.Comic.Utility.Imaging.GetImageFormatExtension(Comics.Comic.CurrentFilename)
      Dim isImageFormatDetected As Boolean = True
      If Not filters Is Nothing Then
        filters = "Original Format - File will be copied as-is|*" & filters & "|" & _
                  "PNG - File will be recompressed in this format (*.png)|*.png|" & _
                  "JPEG - File will be recompressed in this format (*.jpg)|*.jpg|" & _
                  "GIF - File will be recompressed in this format (*.gif)|*.gif|" & _
                  "BMP - File will be recompressed in this format (*.bmp)|*.bmp"
      Else
        filters = "PNG (*.png)|*.png|" & _
                  "JPEG (*.jpg)|*.jpg|" & _
                  "GIF (*.gif)|*.gif|" & _
                  "BMP (*.bmp)|*.bmp"
        isImageFormatDetected = False
      End If

      Me.dlgSave.Title = "Enter the filename for the comic image..."
      ' The suggested name comes from Archive.CurrentFilename without its extension, while the
      ' format was detected from Comics.Comic.CurrentFilename.
      Me.dlgSave.FileName = Path.GetFileNameWithoutExtension(Archive.CurrentFilename)
      Me.dlgSave.Filter = filters
      Me.dlgSave.RestoreDirectory = True
      ' Makes lvwComics_KeyUp swallow the next key release, which may come from closing this
      ' dialog.
      Me.UserIsRenamingComic = True
      If Me.dlgSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        ' Saves the picture box's current Image using the chosen dialog settings.
        Helpers.Imaging.SaveImage(Me.picComic.Image, Me.dlgSave, isImageFormatDetected)
      End If
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
      Me.Close()
    End Sub

    Private Sub mnuEdit_Rotation_Clockwise_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Rotation_Clockwise.Click
      Gui.RotateFlipImage(Me.picComic.Image, RotateFlipType.Rotate90FlipNone)
    End Sub

    Private Sub mnuEdit_Rotation_AntiClockwise_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Rotation_AntiClockwise.Click
      Gui.RotateFlipImage(Me.picComic.Image, RotateFlipType.Rotate270FlipNone)
    End Sub

    Private Sub mnuEdit_Rotation_FlipHorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Rotation_FlipHorizontal.Click
      Gui.RotateFlipImage(Me.picComic.Image, RotateFlipType.RotateNoneFlipX)
    End Sub

    Private Sub mnuEdit_Rotation_FlipVertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Rotation_FlipVertical.Click
      ' Rotating 180 degrees and flipping on X is the same as a vertical flip.
      Gui.RotateFlipImage(Me.picComic.Image, RotateFlipType.Rotate180FlipX)
    End Sub

    Private Sub mnuEdit_Zoom_In_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Zoom_In.Click
      Gui.ZoomImage(Direction.In)
    End Sub

    Private Sub mnuEdit_Zoom_Out_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Zoom_Out.Click
      Gui.ZoomImage(Direction.Out)
    End Sub

    Private Sub mnuEdit_CopyComicToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_CopyComicToClipboard.Click
      Try
        ' Clearing first keeps old clipboard data from staying beside the image. Errors, such as a
        ' clipboard held by another process or no image shown, are reported.
        Clipboard.Clear()
        Clipboard.SetImage(Me.picComic.Image)

      Catch ex As Exception
        MessageBox.Show("Error copying comic to the clipboard: " & ex.Message, "Copy Comic to Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Error)

      End Try
    End Sub

    Private Sub mnuEdit_PasteImageFromClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_PasteImageFromClipboard.Click
      Try
        ' Only image data is taken. The image is wrapped in a ComicItem with nothing else set, and
        ' any error is silently ignored.
        Dim pastedImage As Image = Clipboard.GetImage()
        If pastedImage IsNot Nothing Then
          Dim pastedItem As Definition.ComicItem = New Definition.ComicItem With {.Image = pastedImage}
          Gui.SetComicImage(pastedItem)
        End If

      Catch ex As Exception
      End Try
    End Sub

    Private Sub mnuEdit_ClearComicImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_ClearComicImage.Click
      Gui.SetComicImage(Nothing)
    End Sub

    Private Sub mnuComics_CheckForUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuComics_CheckForUpdates.Click
      ' Check For Updates
      Dim items As New List(Of ListViewItem)
      For Each item As ListViewItem In Me.lvwComics.Items
        items.Add(item)
      Next

      Comics.Update.IsAutoComicUpdateCheck = True
      Comics.Update.CheckForComicUpdates(items)
    End Sub

    Private Sub mnuComics_ForceStopUpdateCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuComics_ForceStopUpdateCheck.Click
      ' Stop Update pending thread
      Me.mnuStop.PerformClick()
      Comics.Update.ForceStop()
    End Sub

    Private Sub mnuComics_Definitions_EditDefault_Click(sender As Object, e As EventArgs) Handles mnuComics_Definitions_EditDefault.Click
      Try
        ' Opens the default definitions file with the system's default application for it; a
        ' launch failure is shown as an error.
        Helpers.General.Open(Locations.File.Comics)
      Catch ex As Exception
        MessageBox.Show("There was an error while launching the default system application associated with XML files." & ControlChars.NewLine & ControlChars.NewLine & _
                        "  Error: " & ex.Message, "Edit Default Definitions", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
    End Sub

    Private Sub mnuComics_Definitions_EditUser_Click(sender As Object, e As EventArgs) Handles mnuComics_Definitions_EditUser.Click
      ' If the user definitions file is missing, the user is told how to create it and nothing is
      ' opened.
      If Not Helpers.IO.FileExists(Locations.File.ComicsUser) Then
        MessageBox.Show("The file below doesn't exist. To start adding your own comics to Comical, please make a copy of the Comics.xml file and remove all but one of the <Definition> entries; use that entry as the basis for the comic you would like to add. Simply duplicate and edit that definition to add more comics." & ControlChars.NewLine & ControlChars.NewLine & _
                        "You can take a look at the Comical wiki for more further information, if desired." & ControlChars.NewLine & ControlChars.NewLine & _
                        "ComicsUser: " & Locations.File.ComicsUser, "Edit Your Comics", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Else
        Try
          Helpers.General.Open(Locations.File.ComicsUser)

        Catch ex As Exception
          MessageBox.Show("There was an error while launching the default system application associated with XML files." & ControlChars.NewLine & ControlChars.NewLine & _
                          "  Error: " & ex.Message, "Edit User Definitions", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
      End If

    End Sub

#End Region

  End Class

End Namespace
