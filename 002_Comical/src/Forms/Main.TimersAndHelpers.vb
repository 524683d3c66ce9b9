' Handles the main form's small UI events, its timers and the helpers that fill the comics listing
' and download comics one step backward or forward. Timers start work by calling PerformClick on
' menu items, so a timed action runs the same handler as a user click. The shared flags in
' Comics.Update, Comics.Download and Comics.ArchiveBrowser decide whether a timer may start new
' work. DisplayComics fills lvwComics, and its first item becomes the selection that the download
' helpers act on. DownloadPreviousComic and DownloadNextComic pass that selected item to a
' background thread, which reads and then advances the comic's stored web version.
Imports System.Threading
Imports VellaZa.Libraries
Imports VellaZa.Libraries.Comic

Namespace Forms
Partial Class Main
    Inherits System.Windows.Forms.Form

#Region "Delegates"

    Private Delegate Sub MarkAsReadCB(ByVal sender As Object, ByVal e As EventArgs)
    Private Delegate Sub MarkAsUnreadCB(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Class Declarations and Properties"

#End Region

#Region "Event Implementations"

    ''' <summary>
    ''' Copies the full alt text kept in the label's Tag, not the label's Text, which may hold the
    ''' hover prompt or escaped ampersands. A clipboard held by another process makes these calls
    ''' throw, and so does a missing or empty Tag, because SetText rejects null or empty text; both
    ''' cases end in the error box.
    ''' </summary>
    Private Sub ctxAltText_CopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxAltText_CopyToClipboard.Click
        Try
            Clipboard.Clear()
            Clipboard.SetText(labAltText.Tag)

        Catch ex As Exception
            MessageBox.Show("There was a problem accessing the clipboard. Please try again." & vbCrLf & vbCrLf & _
                            "    Error: " & ex.Message, _
                            "Alt-Text: Copy to Clipboard", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Form Events"

    Private Sub panelContainer_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelContainer.DoubleClick
        mnuEdit_ClearComicImage.PerformClick()
    End Sub

    Private Sub labHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labHeader.Click
        Common.Gui.SplashText(Nothing, Nothing, Enumeration.SplashTextType.Hide)
    End Sub

    Private Sub labBody_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labBody.Click
        Common.Gui.SplashText(Nothing, Nothing, Enumeration.SplashTextType.Hide)
    End Sub

    Private Sub labDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labDownload.Click
        Common.Gui.SetProgressDisplayPanel(False)
    End Sub

    Private Sub prgDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles prgDownload.Click
        Common.Gui.SetProgressDisplayPanel(False)
    End Sub

    Private Sub txtDocumentation_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDocumentation.KeyPress
        ' Chr(27) is the Escape character, so Escape closes the documentation box and shows the
        ' comic picture again.
        If e.KeyChar = Chr(27) Then
            Dim txt As TextBox = sender

            Me.panelContainer.Controls.Remove(txt)
            Me.picComic.Visible = True
            ' Brings the picture forward only when there is an image, so an empty picture box does
            ' not cover other panel content.
            If Me.picComic.Image IsNot Nothing Then Me.picComic.BringToFront()

            txt.Dispose()
            ' Clears the field after disposal so the form keeps no reference to the removed box.
            txtDocumentation = Nothing
        End If
    End Sub

    Private Sub labAltText_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles labAltText.MouseEnter
        ' A label treats a single ampersand as a mnemonic prefix, so it is doubled to show it
        ' literally; for example "cats & dogs" becomes "cats && dogs" and displays as "cats &
        ' dogs".
        If (labAltText.Tag IsNot Nothing) Then labAltText.Text = CStr(labAltText.Tag).Replace(" & ", " && ")
    End Sub

    Private Sub labAltText_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles labAltText.MouseLeave
        labAltText.Text = "Hover here for the Alt text to this comic"
    End Sub

    Private Sub labAltText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labAltText.Click
        ' Reverses the doubling done on hover, because a message box shows ampersands literally.
        MessageBox.Show(labAltText.Text.Replace(" && ", " & "), "Alt-Title Text", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region "Timer Events"

    Private Sub tmrComicUpdateCheck_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrComicUpdateCheck.Tick
        ' Skips this tick while an update check or a web archive download is running, so checks
        ' never overlap; the skip is only logged.
        If Not Comics.Update.IsCheckingForUpdates AndAlso Not Comics.ArchiveBrowser.IsDownloadingWebArchive Then
            ' Marks the check as automatic before running the same menu handler a user would
            ' click.
            Comics.Update.IsAutoComicUpdateCheck = True

            mnuComics_CheckForUpdates.PerformClick()
        Else
            Common.Logging.Add(Enumeration.LogType.Information, "A previous comics update check appears to be in-progress. Aborting new check. Interval is " & Common.Settings.Main.ComicUpdateCheckInterval.ToString & " seconds.")
        End If
    End Sub

    Private CurrentSystrayIcon As Enumeration.SystrayIcon
    Private Sub tmrComicUpdatesAvailable_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrComicUpdatesAvailable.Tick
        ' Disables itself at once, so each tick runs once and the next tick happens only if the
        ' timer is enabled again.
        tmrComicUpdatesAvailable.Enabled = False

        If Common.Settings.OsPlatform = Enumeration.OsPlatform.MacOSX Then
            Return
        End If

        ' CurrentSystrayIcon alternates between Comical and ComicalNew on each tick, so successive
        ' ticks flip between two tray icons.
        If CurrentSystrayIcon = Enumeration.SystrayIcon.Comical Then
            CurrentSystrayIcon = Enumeration.SystrayIcon.ComicalNew
        Else
            CurrentSystrayIcon = Enumeration.SystrayIcon.Comical
        End If

        Common.Gui.DisplaySystrayIcon(CurrentSystrayIcon, True)
    End Sub

    Private Sub tmrScheduledDownloading_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrScheduledDownloading.Tick
        ' A missing or empty schedule turns scheduled updates off instead of leaving the timer
        ' ticking with nothing to match.
        If Common.Settings.Main.ScheduledUpdateTime Is Nothing OrElse _
            Common.Settings.Main.ScheduledUpdateTime.Length = 0 Then

            Common.Settings.Main.ScheduledUpdates = False

            Return
        End If

        ' Any catch-up, update check, bulk unread download or single comic download already in
        ' progress means this tick does nothing.
        If Comics.Update.IsCatchingUp Then
            'Fall-through
        ElseIf Comics.Update.IsCheckingForUpdates Then
            'Fall-through
        ElseIf Comics.Update.IsDownloadingAllUnread Then
            'Fall-through
        ElseIf Comics.Download.IsDownloadingComic Then
            'Fall-through
        Else
            ' The setting is a comma-separated list of times; each entry is compared as written,
            ' without trimming, against the current short time string.
            Dim Times() As String = Common.Settings.Main.ScheduledUpdateTime.Split(","c)

            For Each Time As String In Times
                ' LastCheckedTime stops the same time from firing twice when the timer ticks more
                ' than once in a minute; for example with "08:00,18:30", the first tick at 08:00
                ' starts the download and later ticks in that minute see LastCheckedTime = "08:00"
                ' and skip.
                If DateTime.Now.ToShortTimeString = Time AndAlso LastCheckedTime <> Time Then
                    LastCheckedTime = Time

                    mnuComics_DownloadAllUnread.PerformClick()

                    'Exit the loop as we just want to do this only once on the first match of the day/time
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub tmrStartupUpdateChecks_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStartupUpdateChecks.Tick
        ' One-shot timer: it disables itself so the startup checks run only once.
        tmrStartupUpdateChecks.Enabled = False
        ' Lets pending window messages be processed before the update checks start.
        Application.DoEvents()

        If Common.Settings.Main.CheckForApplicationUpdate Then
            Helpers.Update.CheckForUpdate(True, True)
        End If

        If Common.Settings.Main.CheckForNewComics Then
            mnuComics_CheckForUpdates.PerformClick()
        End If

        tmrStartupUpdateChecks.Enabled = False
    End Sub

    Private Sub tmrMinimiseOnStartup_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrMinimiseOnStartup.Tick
        ' One-shot timer used to minimise the window once, after startup.
        tmrMinimiseOnStartup.Enabled = False

        ToggleWindow()
    End Sub

#End Region

#End Region

#Region "Class Helper Methods"

    ''' <summary>
    ''' Rebuilds the listing from three sources in order: built-in definitions filtered by category,
    ''' virtual comics from the INI file, and archive folders that match no definition. Redraw is
    ''' suspended between BeginUpdate and EndUpdate.
    ''' </summary>
    Friend Sub DisplayComics(ByVal category As Enumeration.ComicsCategory)
        ' Declared outside the loop, so it keeps its value between comics and must be reset after
        ' each added item.
        Dim IsValidEntry As Boolean

        lvwComics.BeginUpdate()
        lvwComics.Items.Clear()

        For Each Comic As Comic.Definition In Comics.Comic.Service.Database.Definitions
            Dim Item As New ListViewItem(Comic.Name)
            Item.Tag = Comic

            Select Case category
                Case Enumeration.ComicsCategory.AllComics           ' All comics
                    IsValidEntry = True

                Case Enumeration.ComicsCategory.DefaultComics       ' Default comics
                    If Comic.IsCustom = False Then IsValidEntry = True

                Case Enumeration.ComicsCategory.MyFavouriteComics   ' User favourite comics
                    If Comic.IsFavourite Then IsValidEntry = True

                Case Enumeration.ComicsCategory.MyComics            ' User downloaded comics
                    If Comic.IsCustom Then IsValidEntry = True

                Case Enumeration.ComicsCategory.EditorPicks         ' Editor's picks
                    ' Editor's picks are the definitions whose Data text contains an asterisk.
                    If Comic.Data.Contains("*") Then IsValidEntry = True

                Case Enumeration.ComicsCategory.RatingEveryone
                    If Comic.Rating = Rating.Everyone Then IsValidEntry = True

                Case Enumeration.ComicsCategory.RatingTeen
                    If Comic.Rating = Rating.Teen Then IsValidEntry = True

                Case Enumeration.ComicsCategory.RatingAdult
                    If Comic.Rating = Rating.Adult Then IsValidEntry = True
            End Select

            If IsValidEntry Then
                lvwComics.Items.Add(Item)

                Common.Gui.SetListviewItemImage(Item, False)
                ' Reset here because a True left over from this comic would otherwise add the next
                ' comic whatever its category.
                IsValidEntry = False
            End If
        Next

        'Comics from virtual file
        If category <> Enumeration.ComicsCategory.DefaultComics Then
            'Process virtually defined comics
            Dim Sections As List(Of String) = Helpers.INI.GetSectionNames(Common.Locations.File.ComicsVirtual)

            If Sections IsNot Nothing Then
                For Each Section As String In Sections
                    ' Only INI sections with a non-empty Path become entries; a section without
                    ' one is skipped.
                    Dim Path As String = Helpers.INI.ReadString(Section, "Path", "", Common.Locations.File.ComicsVirtual)

                    If Path IsNot Nothing AndAlso Path.Length > 0 Then
                        Dim vc As New Types.VirtualComic(Section, Path)
                        vc.VirtualType = Comics.Comic.GetVirtualComicType(Section)

                        'Add to the listing
                        Dim Item As New ListViewItem(Section)
                        Item.Tag = vc

                        If Common.Settings.Main.VirtualComicSorting = Enumeration.VirtualGrouping.Bottom Then
                            lvwComics.Items.Add(Item)
                        Else
                            ' Top grouping inserts each entry at index 0, so virtual entries end
                            ' up in reverse order; sections A then B give B above A.
                            lvwComics.Items.Insert(0, Item)
                        End If

                        Common.Gui.SetListviewItemImage(Item, False)
                    End If
                Next
            End If
        End If

        'Comics from own folder
        Dim Directories As List(Of String) = Helpers.Path.GetDirectories(Common.Locations.Path.ComicsArchive, True)

        If Directories IsNot Nothing Then
            For Each Directory As String In Directories
                ' A local declared inside a loop body keeps its value across iterations in Visual
                ' Basic, which is why the Else branch below resets it.
                Dim IsComicAdded As Boolean

                'Check if comic is already added to the listing
                For Each Comic As Comic.Definition In Comics.Comic.Service.Database.Definitions
                    ' Matches the folder's last path segment against definition names
                    ' case-insensitively; "Dilbert" and "dilbert" count as the same comic.
                    If Comic.Name.ToLower = Helpers.Path.GetLastPath(Directory).ToLower Then
                        IsComicAdded = True
                    End If
                Next

                If IsComicAdded = False Then
                    Dim vc As New Types.VirtualComic(Helpers.Path.GetLastPath(Directory), Directory)

                    'Add to the listing
                    Dim Item As New ListViewItem(vc.Name)
                    Item.Tag = vc

                    If Common.Settings.Main.VirtualComicSorting = Enumeration.VirtualGrouping.Bottom Then
                        lvwComics.Items.Add(Item)
                    Else
                        lvwComics.Items.Insert(0, Item)
                    End If

                    ' Archive folders are added for every category, DefaultComics included, unlike
                    ' the INI-defined virtual comics above.
                    Common.Gui.SetListviewItemImage(Item, False)
                Else
                    'Reset as we've found a comic in the listing (inbuilt or virtual)
                    IsComicAdded = False
                End If
            Next
        End If

        'Lastly, update the buttons Enabled state
        mnuComics_DownloadAllUnread.Enabled = (lvwComics.Items.Count > 0)

        'Set the 1st item as selected and show its comic
        If lvwComics.Items.Count > 0 Then
            ' Selecting and focusing the first item gives the download helpers a selected item to
            ' work on.
            lvwComics.Items(0).Selected = (lvwComics.Items.Count > 0)
            lvwComics.Items(0).Focused = (lvwComics.Items.Count > 0)
        Else
            ' With an empty listing there is nothing to show, so the displayed comic is cleared.
            Common.Forms.Main.mnuEdit_ClearComicImage.PerformClick()
        End If

        colComics_Comic.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvwComics.EndUpdate()
    End Sub

    ''' <summary>
    ''' Each of Escape, Space, F12 and Delete has its own setting that chooses one of five actions;
    ''' other keys, or an action not listed, do nothing.
    ''' </summary>
    Private Sub PerformKeyboardAction(ByVal key As Keys)
        If key = keys.Escape Then
            Select Case Common.Settings.Main.KeyEscape
                Case Enumeration.Action.ViewNextNewComic
                    Comics.Comic.SelectNextNewComic(Common.Settings.Main.AutoDownloadOnViewNextNewComic)

                Case Enumeration.Action.ViewComicWebsite
                    ctxComicImage_ViewWebPage.PerformClick()

                Case Enumeration.Action.ClearComic
                    mnuEdit_ClearComicImage.PerformClick()

                Case Enumeration.Action.Minimise
                    ToggleWindow()

                Case Enumeration.Action.Exit
                    mnuFile_Exit.PerformClick()
            End Select
        End If

        If key = keys.Space Then
            Select Case Common.Settings.Main.KeySpace
                Case Enumeration.Action.ViewNextNewComic
                    Comics.Comic.SelectNextNewComic(Common.Settings.Main.AutoDownloadOnViewNextNewComic)

                Case Enumeration.Action.ViewComicWebsite
                    ctxComicImage_ViewWebPage.PerformClick()

                Case Enumeration.Action.ClearComic
                    mnuEdit_ClearComicImage.PerformClick()

                Case Enumeration.Action.Minimise
                    ToggleWindow()

                Case Enumeration.Action.Exit
                    mnuFile_Exit.PerformClick()
            End Select
        End If

        If key = keys.F12 Then
            Select Case Common.Settings.Main.KeyF12
                Case Enumeration.Action.ViewNextNewComic
                    Comics.Comic.SelectNextNewComic(Common.Settings.Main.AutoDownloadOnViewNextNewComic)

                Case Enumeration.Action.ViewComicWebsite
                    ctxComicImage_ViewWebPage.PerformClick()

                Case Enumeration.Action.ClearComic
                    mnuEdit_ClearComicImage.PerformClick()

                Case Enumeration.Action.Minimise
                    ToggleWindow()

                Case Enumeration.Action.Exit
                    mnuFile_Exit.PerformClick()
            End Select
        End If

        If key = keys.Delete Then
            Select Case Common.Settings.Main.KeyDelete
                Case Enumeration.Action.ViewNextNewComic
                    Comics.Comic.SelectNextNewComic(Common.Settings.Main.AutoDownloadOnViewNextNewComic)

                Case Enumeration.Action.ViewComicWebsite
                    ctxComicImage_ViewWebPage.PerformClick()

                Case Enumeration.Action.ClearComic
                    mnuEdit_ClearComicImage.PerformClick()

                Case Enumeration.Action.Minimise
                    ToggleWindow()

                Case Enumeration.Action.Exit
                    mnuFile_Exit.PerformClick()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The toggle menu item's text serves as the visibility state: "Hide Window" means the window
    ''' is shown and will now be hidden. Mac OS X is left alone.
    ''' </summary>
    Private Sub ToggleWindow()
        If Common.Settings.OsPlatform = Enumeration.OsPlatform.MacOSX Then
            Return
        End If

        If ctxSystray_ToggleWindow.Text = "Hide Window" Then
            ctxSystray_ToggleWindow.Text = "Show Window"

            Me.WindowState = FormWindowState.Minimized
            Common.Gui.IsHidden = True

            ' The window is hidden fully only when a tray icon exists to bring it back; otherwise
            ' it stays minimised.
            If Common.Settings.Main.ShowTrayIcon Then
                Me.Hide()

                If Common.Settings.Main.ClearComicOnHide Then
                    mnuEdit_ClearComicImage.PerformClick()
                End If
            End If
        Else
            ctxSystray_ToggleWindow.Text = "Hide Window"

            Me.Show()

            ' Restores to maximised when in fullscreen mode, otherwise to normal size.
            If Common.Gui.IsFullscreen Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
            End If

            Common.Gui.IsHidden = False
            ' Showing the window puts back the plain tray icon, replacing an alternating
            ' new-comics icon.
            Common.Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.Comical, False)
            lvwComics.Focus()
        End If
    End Sub

    Private Sub SetMouseCursor()
        ' Shows the move cursor while the mouse button is held on the picture.
        If IsMouseDown Then
            picComic.Cursor = Cursors.SizeAll
        Else
            picComic.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub RepositionSplash()
        ' Centres the information box over the right-hand panel; the divisions give Doubles that
        ' are converted to Integer on assignment. With Panel2.Left 200, width 600 and box width
        ' 300: 200 + (300 - 150) - 1 = 349.
        graInformation.Left = SplitContainer.Panel2.Left + ((SplitContainer.Panel2.Width / 2) - (graInformation.Width / 2)) - 1
        ' The top is shifted down by half the menu strip height; with a menu height of 24, panel
        ' height 400 and box height 100: 12 + (200 - 50) + 2 = 164.
        graInformation.Top = MenuStrip.Height / 2 + ((SplitContainer.Panel2.Height / 2) - (graInformation.Height / 2)) + 2

        graInformation.BringToFront()
    End Sub

    Private Function GetUnreadComicsCount() As Integer
        ' Counts through the implicit function return variable, which starts at 0. Only built-in
        ' definitions currently shown in the listing are counted; virtual comics and filtered-out
        ' comics are not.
        For Each Item As ListViewItem In lvwComics.Items
            If TypeOf (Item.Tag) Is Comic.Definition Then
                If CType(Item.Tag, Comic.Definition).IsNew Then
                    GetUnreadComicsCount += 1
                End If
            End If
        Next
    End Function

    Private Sub PowerModeChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.PowerModeChangedEventArgs)
        If Common.Settings.Main.CheckForUpdatesOnPowerResume AndAlso e.Mode = Microsoft.Win32.PowerModes.Resume Then
            ' Calls the update-check tick handler directly, so the same overlap guard applies
            ' after a resume.
            tmrComicUpdateCheck_Tick(Nothing, Nothing)
        End If
    End Sub

    Private Sub picDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picDonate.Click
        Me.mnuHelp_Donate.PerformClick()
    End Sub

    Private Sub labDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labDonate.Click
        Me.mnuHelp_Donate.PerformClick()
    End Sub

    Friend Sub CatchUp()
        ' Nothing is done without a current comic, because the version lookup below needs its
        ' name.
        If Comics.Comic.CurrentComic Is Nothing Then Return

        cboCategory.Enabled = False
        ' These flags mark a catch-up run as active; the scheduled-download timer checks
        ' IsCatchingUp and stays idle while it is set.
        Comics.Update.IsCatchingUp = True
        Comics.Update.StopPressed = False
        Comics.Update.CatchingUpExistsCount = 0 'Reset

        'Reset the version information for the selected comic
        Dim Version As Comic.Version = Comics.Comic.Service.GetVersionByName(Comics.Comic.CurrentComic.Name)

        If Version IsNot Nothing Then
            ' Clears the stored web version, so the previous-comic lookup in
            ' doDownloadPreviousComicItem receives Nothing instead of the last saved position.
            Version.ComicWebVersion = Nothing
        End If

        DownloadPreviousComic()
    End Sub

    Private Sub DownloadPreviousComic()
        ' Needs a selected listing item, because that item is what the download thread gets.
        If lvwComics.SelectedItems.Count = 0 Then Return

        prgDownload.Style = ProgressBarStyle.Marquee
        Common.Gui.SetProgressDisplayPanel(True, "Checking...")

        Dim lvItem As ListViewItem = lvwComics.SelectedItems(0)

        ' The selected item goes to the thread as its start argument; a background thread does not
        ' keep the process alive when the application exits.
        Dim thread As New Thread(AddressOf doDownloadPreviousComicItem)
        thread.Name = "Comic Downloader"
        thread.IsBackground = True
        thread.Start(lvItem)
    End Sub

    ''' <summary>
    ''' Runs on the download thread. It finds the comic before the stored web version, downloads it
    ''' and then stores that comic's source as the new version, so repeated calls walk backward one
    ''' strip at a time.
    ''' </summary>
    Private Sub doDownloadPreviousComicItem(ByVal lvItem As ListViewItem)
        'Determine previous comic
        Dim Version As Comic.Version = Comics.Comic.Service.GetVersionByName(Comics.Comic.CurrentComic.Name)

        ' Without a stored version there is no place to step back from, so any automated archive
        ' run is stopped and catch-up is ended.
        If Version Is Nothing Then
            Common.Gui.SetProgressDisplayPanel(False, "Done")
            Common.Gui.SplashText("Notice", "Please download at least one strip for this comic by double-clicking on its name within the comics listing to the left.||Once done, previous comics can then be downloaded.", Enumeration.SplashTextType.Information)

            If Comics.ArchiveBrowser.IsDownloadingWebArchive Then
                Comics.ArchiveBrowser.StopAutomatedPreviousComicDownload()
            End If

            Comics.Update.IsCatchingUp = False
            Return
        End If

        Dim ComicItem As Comic.Definition.ComicItem = Comics.Comic.CurrentComic.GetPreviousComicUrl(Version.ComicWebVersion)

        ' A missing item or an empty image URL means the page could not be parsed; the run ends in
        ' the same way as above.
        If ComicItem Is Nothing OrElse _
            (ComicItem.ImageUrl Is Nothing OrElse ComicItem.ImageUrl.Length = 0) Then

            Common.Gui.SetProgressDisplayPanel(False, "Done")
            Common.Gui.SplashText("Comic Parse Error", "There was an error while attempting to get the previous comic.||The attribute for the Previous entry probably isn't matching anything or the ComicImage attribute has run into something unexpected that it is failing to match.", _
                                  Enumeration.SplashTextType.Fatal)

            System.Media.SystemSounds.Exclamation.Play()

            If Comics.ArchiveBrowser.IsDownloadingWebArchive Then
                Comics.ArchiveBrowser.StopAutomatedPreviousComicDownload()
            End If

            Comics.Update.IsCatchingUp = False
            Return
        End If

        'Check if the web archive is actively downloading and the given strip has already been downloaded; if so, then inform the user and stop the downloading of web archive
        If Comics.ArchiveBrowser.IsDownloadingWebArchive AndAlso _
            Comics.ArchiveBrowser.HaveAlreadyDownloadedThisComic(ComicItem.ImageUrl) Then

            'Lastly ensure we actually downloaded the comic before declaring we got them all
            If Comics.ArchiveBrowser.IsDownloadingWebArchiveDoneRetryCheck = False Then
                Comics.ArchiveBrowser.IsDownloadingWebArchiveDoneRetryCheck = True
            Else
                Common.Gui.SplashText("Archive Downloaded", "It appears that all previous strips for the selected comic have been downloaded.||If you think that there are more comics to download and Comical ended prematurely, then you can try downloading previous comics again.", _
                                      Enumeration.SplashTextType.Success)

                If Common.Forms.ArchiveBrowser IsNot Nothing Then
                    Comics.ArchiveBrowser.StopAutomatedPreviousComicDownload()
                End If

                Comics.ArchiveBrowser.FinishedDownloadingArchive()
                System.Media.SystemSounds.Asterisk.Play()
                Return
            End If
        End If

        Dim DownloadParameters As New Comics.Download.ComicDownloadParameters(lvItem, ComicItem)

        Comics.Download.DownloadSelectedComic(DownloadParameters)
        ' Saved after the download call so the next step starts from the strip just fetched.
        Version.ComicWebVersion = ComicItem.DownloadedFrom
    End Sub

    ''' <summary>
    ''' Same as DownloadPreviousComic, but the thread steps forward.
    ''' </summary>
    Private Sub DownloadNextComic()
        If lvwComics.SelectedItems.Count = 0 Then Return

        prgDownload.Style = ProgressBarStyle.Marquee
        Common.Gui.SetProgressDisplayPanel(True, "Checking...")

        Dim lvItem As ListViewItem = lvwComics.SelectedItems(0)
        Dim thread As New Thread(AddressOf doDownloadNextComicItem)

        thread.Name = "Comic Downloader"
        thread.IsBackground = True

        thread.Start(lvItem)
    End Sub

    ''' <summary>
    ''' Forward counterpart of doDownloadPreviousComicItem; it does not touch the catch-up or retry
    ''' flags, and with no stored version it ends quietly.
    ''' </summary>
    Private Sub doDownloadNextComicItem(ByVal lvItem As ListViewItem)
        'Determine next comic
        Dim Version As Comic.Version = Comics.Comic.Service.GetVersionByName(Comics.Comic.CurrentComic.Name)

        If Version Is Nothing Then
            Common.Gui.SetProgressDisplayPanel(False, "Done")
            Return
        End If

        Dim ComicItem As Comic.Definition.ComicItem = Comics.Comic.CurrentComic.GetNextComicUrl(Version.ComicWebVersion)

        If ComicItem Is Nothing OrElse _
            (ComicItem.ImageUrl Is Nothing OrElse ComicItem.ImageUrl.Length = 0) Then

            Common.Gui.SetProgressDisplayPanel(False, "Done")
            Common.Gui.SplashText("Comic Parse Error", "There was an error while attempting to get the next comic.||The attribute for the Next entry probably isn't matching anything or the ComicImage attribute has run into something unexpected that it is failing to match.", _
                                  Enumeration.SplashTextType.Fatal)

            Media.SystemSounds.Exclamation.Play()
            Return
        End If

        'Check if the web archive is actively downloading and the given strip has already been downloaded; if so, then inform the user and stop the downloading of web archive
        If Comics.ArchiveBrowser.IsDownloadingWebArchive AndAlso _
            Comics.ArchiveBrowser.HaveAlreadyDownloadedThisComic(ComicItem.ImageUrl) Then

            Common.Gui.SplashText("Archive Downloaded", "It appears that all 'next' strips for the selected comic have been downloaded.||If you think that there are more comics to download and Comical ended prematurely, then you can try downloading 'next' comics again.", _
                                  Enumeration.SplashTextType.Success)

            If Common.Forms.ArchiveBrowser IsNot Nothing Then
                Comics.ArchiveBrowser.StopAutomatedPreviousComicDownload()
            End If

            Return
        End If

        Dim DownloadParameters As New Comics.Download.ComicDownloadParameters(lvItem, ComicItem)

        Comics.Download.DownloadSelectedComic(DownloadParameters)
        ' Storing the downloaded source lets the next call step forward from this strip.
        Version.ComicWebVersion = ComicItem.DownloadedFrom
    End Sub

#End Region

End Class
End Namespace
