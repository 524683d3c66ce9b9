' Handles the main window's menu bar, its notification-area icon and the context menus on the
' comic list and comic image. Most handlers pass the work on to the shared Comics, Gui, Helpers
' and Common.Forms modules. Some reuse another handler through PerformClick or a direct call; for
' example, removing a virtual comic ends by clicking the reload-definitions item. Shared state
' includes Gui.IsFullscreen, the Previous* colour and window-state fields saved on entering full
' screen, and txtDocumentation, whose presence marks the documentation view as open. List handlers
' read each selected item's Tag, which holds either a Comic.Definition or a Types.VirtualComic,
' and save versions once per click after changing read or favourite state.
Imports VellaZa.Libraries
Imports Comical.Common

Namespace Forms
Partial Friend Class Main
    Inherits System.Windows.Forms.Form

#Region "Menu"

    ''' <summary>
    ''' Reloads the definition files, then rebuilds the list through the category combo and
    ''' reselects the item that was at the same position before. Nothing happens while a comic
    ''' update check is running.
    ''' </summary>
    Private Sub mnuComics_Definitions_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_Definitions_Reload.Click
        If Comics.Update.IsCheckingForUpdates Then Exit Sub

        If Comics.Comic.Service.Load Then
            ' The selection is remembered by position, not by item, because the list is refilled.
            ' If item 5 was selected and the reloaded list has at least 6 items, whatever comic is
            ' now at position 5 gets selected.
            Dim selectedIndex As Integer = 0

            If lvwComics.SelectedItems.Count > 0 Then
                selectedIndex = lvwComics.SelectedItems(0).Index
            End If

            ' Uses the stored category index, and falls back to the first category when that index
            ' is greater than the combo's item count.
            If Comics.Comic.CurrentCategory <= cboCategory.Items.Count Then
                cboCategory.SelectedIndex = Comics.Comic.CurrentCategory
            Else
                cboCategory.SelectedIndex = 0
            End If

            ' Called directly because setting SelectedIndex to the value it already has raises no
            ' SelectedIndexChanged event. Without this call the list would keep showing the
            ' definitions from before the reload.
            cboCategory_SelectedIndexChanged(cboCategory, Nothing)

            ' Position 0 is never restored; the list is left as the category handler set it. A
            ' remembered position past the new end of the list is also skipped: with 4 items the
            ' highest index accepted is 3.
            If selectedIndex > 0 AndAlso selectedIndex <= (lvwComics.Items.Count - 1) Then
                ' Clearing first leaves exactly one item selected. Focus and EnsureVisible then
                ' scroll that item into view.
                lvwComics.SelectedItems.Clear()
                lvwComics.Items.Item(selectedIndex).Selected = True
                lvwComics.Items.Item(selectedIndex).Focused = True
                lvwComics.Items.Item(selectedIndex).EnsureVisible()
            End If
        Else
            MessageBox.Show("Comical wasn't able to reload the comic definition files. They may contain XML errors.", "Reload Definitions", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub mnuComics_ThisComic_CatchUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_ThisComic_CatchUp.Click
        CatchUp()
    End Sub

    Private Sub mnuComics_ThisComic_DownloadPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_ThisComic_DownloadPrevious.Click
        ' Opens the archive browser if needed and checks again in case it still isn't available.
        ' It then clicks the browser's own download-previous button so that the button's logic
        ' does the work.
        If Common.Forms.ArchiveBrowser Is Nothing Then
            Common.Forms.ShowArchiveBrowser()
        End If

        If Common.Forms.ArchiveBrowser Is Nothing Then Exit Sub
        Common.Forms.ArchiveBrowser.tbrWebArchive_DownloadPrevious.PerformClick()
    End Sub

    Private Sub mnuComics_ThisComic_ArchiveBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_ThisComic_ArchiveBrowser.Click
        ' Forwards to the main menu item so both entries share one handler.
        mnuArchiveBrowser.PerformClick()
    End Sub

    Private Sub mnuComics_DownloadAllUnread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_DownloadAllUnread.Click
        Comics.Download.DownloadAllUnreadComics()
    End Sub

    Private Sub mnuComics_NewsChangelog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComics_NewsChangelog.Click
        Common.Forms.ShowDatabase()
    End Sub

    Private Sub mnuTools_DisplayLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_DisplayLog.Click
        Common.Forms.ShowLog()
    End Sub

    ''' <summary>
    ''' Toggles full screen. Entering saves the menu colours and window state, paints the menu and
    ''' picture area black, hides the archive browser and removes the border. Leaving undoes each
    ''' step in reverse and shows the browser again.
    ''' </summary>
    Private Sub mnuTools_FullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_FullScreen.Click
        If Not Gui.IsFullscreen Then
            mnuTools_FullScreen.Text = "Exit Full Screen"
            ' These saved colours are the only record of the menu's look before full screen; the
            ' else branch restores from them.
            PreviousMenuBackColor = MenuStrip.BackColor
            PreviousMenuForeColor = MenuStrip.ForeColor
            MenuStrip.BackColor = Color.Black
            mnuStop.ForeColor = Color.Red
            mnuArchiveIndicator.ForeColor = Color.Lime
            picComic.BackColor = Color.Black
            panelContainer.BackColor = Color.Black

            If Common.Forms.ArchiveBrowser IsNot Nothing Then
                Common.Forms.ArchiveBrowser.Hide()
            End If

            ' Saved before the border and size change, so leaving full screen returns to the state
            ' the user had, for example Normal.
            PreviousWindowState = WindowState
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

            ' Setting Maximized when the window is already maximized changes nothing, so the
            ' window is first set to Normal. Re-maximizing then makes the borderless form
            ' recompute its bounds and cover the whole screen.
            If Me.WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
            End If

            Me.WindowState = FormWindowState.Maximized
        Else
            mnuTools_FullScreen.Text = "Full Screen"
            MenuStrip.BackColor = PreviousMenuBackColor
            ' Both the stop item and the archive indicator get back the menu strip's saved text
            ' colour.
            mnuStop.ForeColor = PreviousMenuForeColor
            mnuArchiveIndicator.ForeColor = PreviousMenuForeColor
            ' The picture and container backgrounds are not saved on entry; Gui reapplies the
            ' configured background colour instead.
            Gui.UpdateBackgroundColor()
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Me.WindowState = PreviousWindowState

            If Common.Forms.ArchiveBrowser IsNot Nothing Then
                Common.Forms.ArchiveBrowser.Show()
            End If
        End If

        ' These lines still read the old flag, so they must run before it is flipped: entering
        ' full screen collapses the list panel and shows the title.
        SplitContainer.Panel1Collapsed = Not Gui.IsFullscreen
        mnuComicTitle.Visible = Not Gui.IsFullscreen
        Gui.IsFullscreen = Not Gui.IsFullscreen

        ' The visible area has changed size, so a shown image is repositioned; with no image there
        ' is nothing to place.
        If Not picComic.Image Is Nothing Then
            Gui.SetImagePosition()
        End If

        Gui.SetWelcomeColours()
    End Sub

    Private Sub mnuTools_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Settings.Click
        Common.Forms.ShowSettings()
    End Sub

    Private Sub mnuHelp_CheckForApplicationUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_CheckForApplicationUpdates.Click
        ' Processes pending window messages, such as repainting after the menu closes, before the
        ' update check starts.
        Application.DoEvents()
        Helpers.Update.CheckForUpdate(False, False)
    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click
        Common.Forms.ShowAbout()
    End Sub

    Private Sub mnuHelp_Donate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Donate.Click
        ' Only a Yes answer opens the browser; the label text changes for either answer.
        If MessageBox.Show("If you like this software, you are encouraged to give a donation via Paypal to the author (that's me - hello!). Would you like to donate?", "Donate", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Helpers.General.LaunchBrowser("http://www.author.example/home/software/donation/")
            labDonate.Text = "Yay. I'm happy now! You've made a blue pig happy! See? :o}"
        Else
            labDonate.Text = "Awww. I'm crying now. You've made a blue pig cry. See? :'{"
        End If
    End Sub

    Private Sub mnuHelp_OnTheWeb_AuthorWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_OnTheWeb_AuthorWebsite.Click
        Helpers.General.LaunchBrowser("http://www.author.example")
    End Sub

    Private Sub mnuHelp_OnTheWeb_AuthorTwitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_OnTheWeb_AuthorTwitter.Click
        Helpers.General.LaunchBrowser("http://twitter.com/exampleauthor")
    End Sub

    Private Sub mnuHelp_OnTheWeb_ComicalWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_OnTheWeb_ComicalWebsite.Click
        Helpers.General.LaunchBrowser("http://software.author.example/?id=comical")
    End Sub

    Private Sub mnuHelp_OnTheWeb_Forum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_OnTheWeb_Forum.Click
        Helpers.General.LaunchBrowser("http://software.author.example/?id=comical&view=forum")
    End Sub

    Private Sub mnuHelp_OnTheWeb_Wiki_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_OnTheWeb_Wiki.Click
        Helpers.General.LaunchBrowser("http://software.author.example/?id=comical&view=wiki")
    End Sub

    Private Sub mnuHelp_Documentation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Documentation.Click
        ' Toggles the documentation view. When txtDocumentation is Nothing the view is closed, so
        ' a text box is built; otherwise the existing box is removed and disposed, and the picture
        ' is shown again.
        If txtDocumentation Is Nothing Then
            txtDocumentation = New TextBox
            txtDocumentation.Dock = DockStyle.Fill
            txtDocumentation.Multiline = True
            txtDocumentation.ScrollBars = ScrollBars.Vertical
            txtDocumentation.ReadOnly = True
        Else
            panelContainer.Controls.Remove(txtDocumentation)
            txtDocumentation.Dispose()
            txtDocumentation = Nothing
            picComic.Visible = True

            ' The picture is brought back in front only if it actually holds an image.
            If Not picComic.Image Is Nothing Then
                picComic.BringToFront()
            End If
            Exit Sub
        End If

        Try
            ' The text starts with a hint on closing the view, followed by the readme file's
            ' contents. If the file can't be read, an error is shown and the view is not added to
            ' the panel.
            txtDocumentation.Text = "[Close this documentation view by pressing the F1 or Escape key]" & vbNewLine & vbNewLine & Helpers.IO.FileToString(Locations.File.ReadMe)
        Catch ex As Exception
            MessageBox.Show("There was an error loading the Comical.txt file from Comical's directory." & vbNewLine & vbNewLine & "  Error: " & ex.Message, "Documentation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            ' Any failure while setting this font is ignored, and the text box keeps its default
            ' font.
            txtDocumentation.Font = New Font("Lucida Console", 10)
        Catch ex As Exception
        End Try

        ' Hides any splash text first so it doesn't stay over the documentation. The box is then
        ' added, focused and given a caret at position 0 so it opens at the top.
        Gui.SplashText(Nothing, Nothing, Enumeration.SplashTextType.Hide)
        panelContainer.Controls.Add(txtDocumentation)
        txtDocumentation.Focus()
        txtDocumentation.SelectionStart = 0
        txtDocumentation.SelectionLength = 0
        txtDocumentation.BringToFront()
        ' The picture stays hidden until the close branch above makes it visible again.
        picComic.Visible = False
    End Sub

    ''' <summary>
    ''' The four Go items move through the locally archived strips by way of Comics.Archive.
    ''' </summary>
    Private Sub mnuGoFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoFirst.Click
        Comics.Archive.DisplayFirstComic()
    End Sub

    Private Sub mnuGoPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoPrevious.Click
        Comics.Archive.DisplayPrevious()
    End Sub

    Private Sub mnuGoNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoNext.Click
        Comics.Archive.DisplayNext()
    End Sub

    Private Sub mnuGoLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoLast.Click
        Comics.Archive.DisplayLastComic()
    End Sub

    ''' <summary>
    ''' The website items call this form's DownloadPreviousComic and DownloadNextComic rather than
    ''' the local archive.
    ''' </summary>
    Private Sub mnuGoWebsitePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoWebsitePrevious.Click
        DownloadPreviousComic()
    End Sub

    Private Sub mnuGoWebsiteNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoWebsiteNext.Click
        DownloadNextComic()
    End Sub

    Private Sub mnuArchiveBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuArchiveBrowser.Click
        Common.Forms.ShowArchiveBrowser()
    End Sub

#End Region

#Region "Systray"

    ''' <summary>
    ''' A click on the tray icon, or a balloon tip closing, puts the default Comical icon back.
    ''' </summary>
    Private Sub Systray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Systray.Click
        Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.Comical, False)
    End Sub

    Private Sub Systray_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Systray.DoubleClick
        ToggleWindow()
    End Sub

    Private Sub Systray_BalloonTipClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Systray.BalloonTipClosed
        Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.Comical, False)
    End Sub

    ''' <summary>
    ''' Only a hidden window is brought back. If the window is already visible, both the window and
    ''' the tray icon are left unchanged.
    ''' </summary>
    Private Sub Systray_BalloonTipClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Systray.BalloonTipClicked
        If Not Me.Visible Then
            ToggleWindow()
            Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.Comical, False)
        End If
    End Sub

    ''' <summary>
    ''' The tray menu items click their main-menu counterparts, so each action keeps a single
    ''' implementation.
    ''' </summary>
    Private Sub ctxSystray_CheckForComicUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSystray_CheckForComicUpdates.Click
        mnuComics_CheckForUpdates.PerformClick()
    End Sub

    Private Sub ctxSystray_ToggleWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSystray_ToggleWindow.Click
        ToggleWindow()
    End Sub

    Private Sub ctxSystray_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxSystray_Exit.Click
        mnuFile_Exit.PerformClick()
    End Sub

#End Region

#Region "ContextMenu"

    ''' <summary>
    ''' Sets up the list context menu from the first selected item. isDownloadedNew starts as True
    ''' so that, with no definition selected, the mark-as-unread-downloaded item stays disabled.
    ''' </summary>
    Private Sub ctxComics_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxComics.Opening
        Dim validComic As Boolean = lvwComics.SelectedItems.Count > 0
        Dim isNew As Boolean
        Dim isDownloadedNew As Boolean = True
        Dim isVirtual As Boolean
        Dim hasArchive As Boolean
        If validComic Then
            With lvwComics.SelectedItems(0)
                ' A Tag that is not a Comic.Definition is treated as a virtual comic. Virtual
                ' comics get the Remove items, and the comic-specific items are disabled.
                If TypeOf .Tag Is Comic.Definition Then
                    Dim thisComic As Comic.Definition = DirectCast(.Tag, Comic.Definition)
                    With thisComic
                        isNew = .IsNew
                        isDownloadedNew = .IsDownloadedNew
                        validComic = thisComic IsNot Nothing

                        ' The toggle item's caption and heart icon show the action that a click
                        ' would perform.
                        If .IsFavourite Then
                            ctxComics_ToggleFavourite.Text = "Unmark as " & Gui.Word_FavouriteInitialCap
                            ctxComics_ToggleFavourite.Image = My.Resources.heart_delete
                        Else
                            ctxComics_ToggleFavourite.Text = "Mark as " & Gui.Word_FavouriteInitialCap
                            ctxComics_ToggleFavourite.Image = My.Resources.heart_add
                        End If

                        ' The image matches the list icon the item would get once marked as unread
                        ' and downloaded.
                        If .IsFavourite Then
                            ctxComics_Advanced_MarkAsUnreadDownloaded.Image = imlImages.Images(Enumeration.ListviewItemImage.FavouriteUpdatedDownloaded.ToString)
                        Else
                            ctxComics_Advanced_MarkAsUnreadDownloaded.Image = imlImages.Images(Enumeration.ListviewItemImage.UpdatedDownloaded.ToString)
                        End If

                        ' If the archive settings keep no download for this comic, isDownloadedNew
                        ' is forced to True so the option is disabled. For example, with
                        ' ArchiveComics set to Favourites and a comic that isn't a favourite, the
                        ' item is greyed out.
                        If Common.Settings.Main.ArchiveComics = Enumeration.ArchiveComicsType.Favourites _
                            AndAlso Not .IsFavourite Then isDownloadedNew = True
                        If Common.Settings.Main.ArchiveComics = Enumeration.ArchiveComicsType.None Then isDownloadedNew = True

                        ' An archive exists when a folder named after the comic's NameOsFriendly
                        ' is present under the archive path.
                        hasArchive = Helpers.Path.DirectoryExists(System.IO.Path.Combine(Common.Settings.Main.ArchivePath, .NameOsFriendly))
                    End With
                Else
                    ctxComics_ToggleFavourite.Text = "Mark as " & Gui.Word_FavouriteInitialCap
                    ctxComics_ToggleFavourite.Enabled = False
                    isVirtual = True
                    validComic = False
                End If
            End With
        End If

        ' Enable or disable the appropriate menu options where necessary
        ctxComics_ToggleFavourite.Enabled = validComic
        ' Both Remove entries are shown only for a virtual comic. For a virtual comic validComic
        ' is False, so the items below it stay disabled.
        ctxComics_Remove.Visible = isVirtual
        ctxComics_RemoveSeperator2.Visible = isVirtual

        ctxComics_CheckForUpdate.Enabled = validComic
        ctxComics_ViewWebsite.Enabled = validComic
        ctxComics_Advanced_CopyDefinitionToClipboard.Enabled = validComic
        ctxComics_Advanced_CopyForumDefinitionToClipboard.Enabled = validComic
        ' The mark-as-read item depends only on the comic being new, and the archive-removal item
        ' only on the folder check above.
        ctxComics_Advanced_MarkAsRead.Enabled = isNew
        ctxComics_Advanced_MarkAsUnreadDownloaded.Enabled = Not isDownloadedNew
        ctxComics_Advanced_RemoveArchive.Enabled = hasArchive
        ctxComics_Report_NotWorking.Enabled = validComic
        ctxComics_Report_Ended.Enabled = validComic
    End Sub

    ''' <summary>
    ''' Flips the favourite flag of every selected definition and refreshes each item's icon. Each
    ''' virtual comic in the selection shows a message instead. thisComic ends as the last
    ''' definition handled, so the details refresh and the version save run once, and only if at
    ''' least one definition changed.
    ''' </summary>
    Private Sub ctxComics_ToggleFavourite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_ToggleFavourite.Click
        If lvwComics.SelectedItems.Count = 0 Then Exit Sub
        Dim thisComic As Comic.Definition = Nothing

        For Each item As ListViewItem In lvwComics.SelectedItems
            If TypeOf item.Tag Is Comic.Definition Then
                thisComic = DirectCast(item.Tag, Comic.Definition)
                If thisComic IsNot Nothing Then
                    thisComic.IsFavourite = Not thisComic.IsFavourite
                    Gui.SetListviewItemImage(Helpers.Update.FindListviewItemByComic(thisComic), False)
                End If
            Else
                MessageBox.Show("Favouriting a Virtual comic is not yet implemented.", "Why? Why do this to me?", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Next

        If thisComic IsNot Nothing Then
            lvwComics_SelectedIndexChanged(Nothing, Nothing)
            Comics.Comic.Service.SaveVersions()
        End If
    End Sub

    Private Sub ctxComics_CheckForUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_CheckForUpdate.Click
        ' The selected items are copied into a new list rather than handing over the live
        ' SelectedItems collection, which changes whenever the selection does.
        Dim items As New List(Of ListViewItem)
        For Each item As ListViewItem In lvwComics.SelectedItems
            items.Add(item)
        Next

        Comics.Update.CheckForComicUpdates(items)
    End Sub

    Private Sub ctxComics_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Remove.Click
        If lvwComics.SelectedItems.Count = 0 Then Exit Sub
        ' Only virtual comics can be removed this way; the action depends on whether the virtual
        ' comic is a copy or a link.
        If Not TypeOf lvwComics.SelectedItems(0).Tag Is Types.VirtualComic Then Exit Sub

        Dim virtualComic As Types.VirtualComic = DirectCast(lvwComics.SelectedItems(0).Tag, Types.VirtualComic)
        Dim comicType As Enumeration.VirtualType = Comics.Comic.GetVirtualComicType(virtualComic.Name)
        ' This text is shown for an unknown type. Answering Yes then matches no Case below, so
        ' nothing happens.
        Dim message As String = "This virtual comic is of an UNKNOWN type. Clicking YES below will have no affect."

        If comicType = Enumeration.VirtualType.Link Then
            message = "This virtual comic is a link. This means the comic doesn't physically reside within Comical but instead it is located elsewhere on your system and the link is merely pointing at it. You can safely remove this virtual comic from Comical without the original directory being deleted."
        End If

        If comicType = Enumeration.VirtualType.Copy Then
            message = "This virtual comic ISN'T a link. This means that the comic physically resides within Comical, so removing this comic will delete it from disk (and place it in the system's recycle bin)."
        End If

        If MessageBox.Show(message & vbNewLine & vbNewLine & vbTab & virtualComic.Name.ToUpper & vbNewLine & vbNewLine & "Are you sure you want to remove this comic?", "Remove Virtual Comic", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        Select Case comicType
            Case Enumeration.VirtualType.Copy
                ' A copy is moved to the recycle bin. Once that works, the item is removed,
                ' pending messages are processed and the definitions are reloaded through the menu
                ' item.
                If Helpers.IO.DeleteDirectoryToRecycleBin(virtualComic.Directory) Then
                    lvwComics.SelectedItems(0).Remove()
                    Application.DoEvents()
                    mnuComics_Definitions_Reload.PerformClick()
                Else
                    MessageBox.Show("There was a problem deleting the virtual comic's directory. Is it in-use?" & vbNewLine & vbNewLine & "  Directory: " & virtualComic.Directory, "Remove Virtual Comic - Copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Case Enumeration.VirtualType.Link
                ' A link is removed by deleting its section, named after the comic, from the
                ' virtual comics INI file. After that the item is removed and the definitions
                ' reloaded, as for a copy.
                If Helpers.INI.DeleteSection(virtualComic.Name, Locations.File.ComicsVirtual) Then
                    lvwComics.SelectedItems(0).Remove()
                    Application.DoEvents()
                    mnuComics_Definitions_Reload.PerformClick()
                Else
                    MessageBox.Show("There was a problem deleting the virtual comic's link entry from within " & System.IO.Path.GetFileName(Locations.File.ComicsVirtual) & ".", "Remove Virtual Comic - Link", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
        End Select
    End Sub

    Private Sub ctxComics_ViewWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_ViewWebsite.Click
        ' Opens the comic's latest strip page, but only when the definition has a non-empty URL.
        Dim thisComic As Comic.Definition = Gui.GetSelectedComic

        If thisComic Is Nothing Then Exit Sub

        If thisComic.LatestComicUrl.Length > 0 Then
            Helpers.General.LaunchBrowser(thisComic.LatestComicUrl)
        End If
    End Sub


    Private Sub ctxComics_Advanced_CopyDefinitionToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_CopyDefinitionToClipboard.Click
        Dim thisComic As Comic.Definition = Gui.GetSelectedComic
        If thisComic Is Nothing Then Exit Sub

        ' A Nothing result from GetComicDefinition means nothing is copied. The clipboard is
        ' cleared and then set inside a Try, because clipboard calls can throw when another
        ' process holds the clipboard.
        Dim definition As String = Helpers.IO.GetComicDefinition(thisComic)

        If definition Is Nothing Then Exit Sub

        Try
            Clipboard.Clear()
            Clipboard.SetText(definition)
        Catch ex As Exception
            MessageBox.Show("There was an error copying the comic's definition to the clipboard." & vbNewLine & vbNewLine & "  Error: " & ex.Message, "Copy Definition to Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ctxComics_Advanced_CopyForumDefinitionToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_CopyForumDefinitionToClipboard.Click
        Dim thisComic As Comic.Definition = Gui.GetSelectedComic
        If thisComic Is Nothing Then Exit Sub
        ' Wraps the definition in forum markup: a bold heading, a list holding a link to the
        ' latest strip under the comic's name, then the definition inside a code block.
        Dim definition As String = "[b]Comic:[/b]" & vbNewLine & "[list]" & "[url=" & thisComic.LatestComicUrl & "]" & thisComic.Name & "[/url]" & "[/list]" & vbNewLine & vbNewLine & "[b]Definition:[/b]" & vbNewLine & "[code]" & Helpers.IO.GetComicDefinition(thisComic) & "[/code]"

        If definition Is Nothing Then Exit Sub

        Try
            Clipboard.Clear()
            Clipboard.SetText(definition)
        Catch ex As Exception
            MessageBox.Show("There was an error copying the comic's forum definition to the clipboard." & vbNewLine & vbNewLine & "  Error: " & ex.Message, "Copy Forum Definition to Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ctxComics_Advanced_MarkAsRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_MarkAsRead.Click
        ' When called from a thread other than the UI thread, this handler queues itself onto the
        ' main form with the same arguments and returns. The work then runs on the UI thread,
        ' where list items can be changed.
        If Common.Forms.Main.InvokeRequired Then
            Dim d As New MarkAsReadCB(AddressOf ctxComics_Advanced_MarkAsRead_Click)
            Common.Forms.Main.BeginInvoke(d, New Object() {sender, e})
        Else
            If lvwComics.SelectedItems.Count = 0 Then Exit Sub
            Dim thisComic As Comic.Definition = Nothing

            ' Marks each selected definition as read and refreshes its icon. Versions are then
            ' saved once, through the parent of the last definition handled.
            For Each item As ListViewItem In lvwComics.SelectedItems
                If TypeOf item.Tag Is Comic.Definition Then
                    thisComic = DirectCast(item.Tag, Comic.Definition)
                    If thisComic IsNot Nothing Then
                        thisComic.MarkAsRead()
                        Gui.SetListviewItemImage(item, False)
                    End If
                End If
            Next

            If thisComic IsNot Nothing Then
                thisComic.Parent.SaveVersions()
            End If
        End If
    End Sub

    Private Sub ctxComics_Advanced_MarkAsUnread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_MarkAsUnread.Click
        ' Same pattern as mark-as-read: marshal to the UI thread if needed, mark each selected
        ' definition unread, refresh icons, then save once.
        If Common.Forms.Main.InvokeRequired Then
            Dim d As New MarkAsUnreadCB(AddressOf ctxComics_Advanced_MarkAsUnread_Click)
            Common.Forms.Main.BeginInvoke(d, New Object() {sender, e})
        Else
            If lvwComics.SelectedItems.Count = 0 Then Exit Sub
            Dim thisComic As Comic.Definition = Nothing
            For Each item As ListViewItem In lvwComics.SelectedItems
                If TypeOf item.Tag Is Comic.Definition Then
                    thisComic = DirectCast(item.Tag, Comic.Definition)
                    If thisComic IsNot Nothing Then
                        thisComic.MarkAsUnread()
                        Gui.SetListviewItemImage(item, False)
                    End If
                End If
            Next
            If thisComic IsNot Nothing Then
                thisComic.Parent.SaveVersions()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets IsDownloadedNew on each selected definition, without marshalling to the UI thread.
    ''' Versions are saved once after the loop if any definition was handled.
    ''' </summary>
    Private Sub ctxComics_Advanced_MarkAsUnreadDownloaded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_MarkAsUnreadDownloaded.Click
        If lvwComics.SelectedItems.Count = 0 Then Exit Sub
        Dim thisComic As Comic.Definition = Nothing

        For Each item As ListViewItem In lvwComics.SelectedItems
            If TypeOf item.Tag Is Comic.Definition Then
                thisComic = DirectCast(item.Tag, Comic.Definition)
                If thisComic IsNot Nothing Then
                    thisComic.IsDownloadedNew = True
                    Gui.SetListviewItemImage(item, False)
                End If
            End If
        Next

        If thisComic IsNot Nothing Then
            thisComic.Parent.SaveVersions()
        End If
    End Sub

    Private Sub ctxComics_Advanced_RemoveArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Advanced_RemoveArchive.Click
        ' Works on Comics.Comic.CurrentComic, not on the list selection. It stops if there is no
        ' current comic or its archive folder doesn't exist.
        If Comics.Comic.CurrentComic Is Nothing Then Exit Sub
        Dim archive As String = System.IO.Path.Combine(Common.Settings.Main.ArchivePath, Comics.Comic.CurrentComic.NameOsFriendly)
        If Not Helpers.Path.DirectoryExists(archive) Then Exit Sub

        Dim fileList As List(Of String) = Helpers.Path.GetFiles(archive, Helpers.Imaging.SupportedFormats, True, System.IO.SearchOption.AllDirectories)
        ' A Nothing file list is treated as empty, so the summary reports 0 strips.
        If fileList Is Nothing Then
            fileList = New List(Of String)
        End If
        ' The size counts only files in supported image formats, including subfolders. It is shown
        ' in KB using integer division: 1,536,000 bytes gives 1,500 KB, and 1,500 bytes gives 1
        ' KB.
        Dim message As String = "Comic: " & Comics.Comic.CurrentComic.Name & vbNewLine & "Total Strips: " & fileList.Count.ToString("N0") & vbNewLine & "Used Diskspace: " & (Helpers.Path.GetSize(archive, Helpers.Imaging.SupportedFormats, System.IO.SearchOption.AllDirectories) \ 1024).ToString("N0") & " KB" & vbNewLine & vbNewLine & "Are you sure you want to remove this entire comic's archive?" & vbNewLine & "It will be placed in the recycle bin for later recovery, if required."
        If MessageBox.Show(message, "Remove Comic", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            If Helpers.Path.DeleteToRecycleBin(archive) Then
                ' After the folder goes to the recycle bin, the comic's version is cleared and
                ' saved. The selection handler then runs again so the displayed details match.
                If Comics.Comic.CurrentComic IsNot Nothing Then
                    Comics.Comic.CurrentComic.Version = String.Empty
                End If
                Comics.Comic.Service.SaveVersions()
                lvwComics_SelectedIndexChanged(Nothing, Nothing)
            Else
                MessageBox.Show("There was an error removing the comic archive.", "Remove Comic", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both report items pass the report type to Comics.Comic.ReportComics.
    ''' </summary>
    Private Sub ctxComics_Report_Ended_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Report_Ended.Click
        Comics.Comic.ReportComics(Enumeration.ReportType.Ended)
    End Sub

    Private Sub ctxComics_Report_NotWorking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComics_Report_NotWorking.Click
        Comics.Comic.ReportComics(Enumeration.ReportType.NotWorking)
    End Sub

    Private Sub ctxComicImage_ViewPublisher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComicImage_ViewPublisher.Click
        Dim thisComic As Comic.Definition = Gui.GetSelectedComic

        If thisComic Is Nothing Then Exit Sub

        ' The publisher page opens only when the definition has a non-empty publisher URL.
        If thisComic.PublisherUrl.Length > 0 Then
            Helpers.General.LaunchBrowser(thisComic.PublisherUrl)
        End If
    End Sub

    Private Sub ctxComicImage_ViewWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComicImage_ViewWebPage.Click
        Dim thisComic As Comic.Definition = Gui.GetSelectedComic

        If thisComic Is Nothing Then Exit Sub

        If thisComic.LatestComicUrl.Length > 0 Then
            Helpers.General.LaunchBrowser(thisComic.LatestComicUrl)
        End If
    End Sub

    Private Sub ctxComicImage_ViewAltText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxComicImage_ViewAltText.Click
        ' The alt-text is kept as a String in the label's Tag; with no Tag, no dialog is shown.
        If labAltText.Tag Is Nothing Then Exit Sub
        MessageBox.Show(DirectCast(labAltText.Tag, String), "Alt-Text", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

End Class
End Namespace
