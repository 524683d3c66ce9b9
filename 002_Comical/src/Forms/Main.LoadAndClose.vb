Imports System.ComponentModel
Imports System.Windows.Forms

Imports VellaZa.Suite.Controls

Imports Comical.Comics
Imports Comical.Common
Imports Comical.Enumeration

Namespace Forms
Partial Friend Class Main
	Inherits System.Windows.Forms.Form

	Private Property Title As String = "Comical"
	Friend Property IsStartingUp As Boolean = True
	Private Property UserFired As Boolean
	Private Property DoHideOnShow As Boolean
	Friend Property UserIsRenamingComic As Boolean

#Region "Form Methods"

	Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		'Make the main form available to children forms
		Common.Forms.Main = Me

		Me.Text = Me.Title
		Me.Icon = Icon.FromHandle(My.Resources.film32.GetHicon())

		Me.graInformation.Parent = Me
		Me.RepositionSplash()

		'Assign ImageList to each control
		Me.picWelcome_CheckingForUpdate.Image = Me.imlImages.Images.Item("Checking")
		Me.picWelcome_NewDownloaded.Image = Me.imlImages.Images.Item("UpdatedDownloaded")
		Me.picWelcome_UpdateError.Image = Me.imlImages.Images.Item("Failed")
		Me.mnuComics_DownloadAllUnread.Image = Me.imlImages.Images.Item("Updated")

		'DetectOS should be called as soon as possible
		Settings.DetectOS()

		If (Settings.OSPlatform <> OSPlatform.MacOSX) Then
			'Gui icons
			Gui.SystrayIcon = Icon.FromHandle(My.Resources.film.GetHicon())
			Gui.SystrayIconNew = Icon.FromHandle(My.Resources.film_new.GetHicon())

			'Systray icon
			Me.Systray = New NotifyIcon With
			{
				.Text = "Comical",
				.Icon = Gui.SystrayIcon,
				.ContextMenuStrip = Me.ctxSystray
			}
		End If

		'Compensate Windows XP has a broken rendering of Windows 7 svg icons
		If (Settings.OSPlatform = OSPlatform.Windows AndAlso
			My.Computer.Info.OSVersion.StartsWith("5.1.")) Then

			ToolStripManager.RenderMode = ToolStripManagerRenderMode.System
		End If

		'Create the comic controller library
		Comic.Service = New VellaZa.Libraries.Comic.Comics(Locations.File.Comics, Locations.File.ComicsUser, Locations.File.ComicsVersions)

		'Setup the users language
		Gui.SetupLanguage()
		Gui.SetLanguage()
		Gui.SetupCategoriesCombobox()

		' Log startup data
		Logging.LogStartupInformation()

		' Copy files to ApplicationData if they don't exist
		Locations.InitialiseApplicationDataDirectory()
		Locations.CopyDefaultComicsToApplicationDataDirectory(False)

		'set the default splash colours
		Gui.SetWelcomeColours()

		'initially hide the splash panel
		Gui.SplashText(Nothing, Nothing, SplashTextType.Hide)

		Gui.SetComicImage(Nothing)

		' Load users settings
		Settings.Load()
		Settings.Apply()

		' The top limit is read before the panel moves. For example, Height 600, caption 23 and
		' menu 24 give a bottom position of 600 - 23 - 24 + 10 = 563.
		Gui.statusBarMaxTopPosition = graDownload.Top
		Me.graDownload.Top = Height - SystemInformation.CaptionHeight - MenuStrip.Height + 10
		Gui.statusBarMaxBottomPosition = graDownload.Top

		' Load the comics XML document
		Comic.Service.Load()
		If Locations.UpdateDefaultComicsAfterComicalInstallation() = True Then
			Logging.Add(LogType.Information, "New comics database found within the Comical directory. Existing Comics.xml has been upgraded.")
		End If

		If Settings.Main.EnableUnsafeHeaderParsing Then
			'Enable unsafe header parsing so the WebRequest doesn't throw exceptions during a WebResponse
			Comic.Service.EnableUnsafeHeaderParsing()
		End If

		If Settings.Main.ArchiveBrowserOpen Then
			Me.mnuArchiveBrowser.PerformClick()
		End If

		Dim StartCommand As String = Environment.CommandLine

		'if comical is starting from command line or set to start minimised...
		If (Settings.OSPlatform <> OSPlatform.MacOSX) Then
			' The argument check is a case-insensitive substring match. The setting only applies
			' with the tray icon shown, because the form is hidden as well as minimised.
			If (StartCommand.ToLower.Contains("-minimise") = True) Or (StartCommand.ToLower.Contains("-minimize") = True) Or _
				(Settings.Main.StartMinimised = True And Settings.Main.ShowTrayIcon = True) Then

				Me.WindowState = FormWindowState.Minimized
				Me.Hide()

				If Common.Forms.ArchiveBrowser IsNot Nothing Then Common.Forms.ArchiveBrowser.Hide()

				Me.tmrMinimiseOnStartup.Enabled = True
			ElseIf Settings.Main.Maximised Then
				Me.WindowState = FormWindowState.Maximized
			End If
		End If

		' Set only after settings and comics are loaded, so the category change below is the first
		' one that reaches DisplayComics; earlier changes are ignored by the handler.
		Me.UserFired = True

		'Select the last used category
		If (CInt(Comic.CurrentCategory) < cboCategory.Items.Count) Then
			cboCategory.SelectedIndex = CInt(Comic.CurrentCategory)
		Else
			cboCategory.SelectedIndex = 0
		End If

		'Start the startup update checks timer
		If (Settings.Main.CheckForApplicationUpdate Or Settings.Main.CheckForNewComics) Then Me.tmrStartupUpdateChecks.Enabled = True

		AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf PowerModeChanged

		IsStartingUp = False
	End Sub

	Private Sub Main_Resize(sender As Object, e As EventArgs) Handles Me.Resize

		Gui.SetImagePosition()
	End Sub

	Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

		' Bounds are stored only in the normal state, so minimised or maximised bounds never
		' replace the restore rectangle.
		If (Me.WindowState = FormWindowState.Normal) Then
			Settings.Main.MainWindow = New Rectangle(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
		End If

		'Stop checking for updated comics
		tmrComicUpdateCheck.Enabled = False
		tmrComicUpdatesAvailable.Enabled = False

		Settings.Main.Maximised = (Me.WindowState = FormWindowState.Maximized)

		' Save users settings
		Settings.Save()

		' Save comics versions
		Comic.Service.SaveVersions()

		' Cleanup files and directories
		Locations.CleanUp()

		'alert the comic service we are closing
		Comic.Service.Dispose()

		' Systray is only created when not on Mac OS X, so it is Nothing there.
		If (Settings.OSPlatform <> OSPlatform.MacOSX) Then
			Me.Systray.Dispose()
		End If

		' Cleared last, after every step above that may still use the main form.
		Common.Forms.Main = Nothing
	End Sub

	Private Sub cboCategory_KeyUp(sender As Object, e As KeyEventArgs) Handles cboCategory.KeyUp

		' Up and Down keep focus so the arrows can still change category; any other key moves
		' focus to the list.
		If Not (e.KeyCode = Keys.Up) And Not (e.KeyCode = Keys.Down) Then
			Me.lvwComics.Focus()
		End If
	End Sub

	Private Sub cboCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCategory.SelectedIndexChanged

		' Ignores index changes made while the form is still loading.
		If Not Me.UserFired Then Return

		' -1 means nothing is selected.
		If (cboCategory.SelectedIndex = -1) Then Return

		Dim current As ImageComboItem = CType(cboCategory.Items(cboCategory.SelectedIndex), ImageComboItem)

		'always set boolean IsSeperator of the selected item
		'selectedIndexChanged will pass every item!
		If current.IsSeperator = True Then
			' A separator cannot stay selected; this re-fires the handler with index 0, so this
			' call just returns.
			cboCategory.SelectedIndex = 0
			Return
		End If

		Dim category As ComicsCategory = ComicsCategory.AllComics

		' The category is picked by the item's lower-cased text, so an unlisted text silently maps
		' to 0, the all-comics category. Values 5 and 7 are never produced.
		Select Case current.Text.ToLower
			Case "all comics"
				category = ComicsCategory.AllComics
			Case "default comics"
				category = ComicsCategory.DefaultComics
			Case "my comics"
				category = ComicsCategory.MyComics
			Case "my favourite comics", "my favorite comics"
				category = ComicsCategory.MyFavouriteComics
			Case "imported comics"
				category = ComicsCategory.VirtualComics
			Case "editor's picks"
				category = ComicsCategory.EditorPicks
			Case "everyone comics"
				category = ComicsCategory.RatingEveryone
			Case "teen comics"
				category = ComicsCategory.RatingTeen
			Case "adult comics"
				category = ComicsCategory.RatingAdult
		End Select

		'Enumerate the new comic category
		Comic.CurrentCategory = category

		Settings.Main.LastSelectedCategory = CInt(Comic.CurrentCategory)

		DisplayComics(category)
	End Sub

	Private Sub picComic_DoubleClick(sender As Object, e As EventArgs) Handles picComic.DoubleClick

		' A zero Y offset means the view is at the top. Setting Y to the image height scrolls as
		' far down as the panel allows, keeping the horizontal offset (read back negative);
		' otherwise it returns to the top.
		If Me.panelContainer.AutoScrollPosition.Y = 0 Then
			Me.panelContainer.AutoScrollPosition = New Point(-Me.panelContainer.AutoScrollPosition.X, Me.picComic.Height)
		Else
			Me.panelContainer.AutoScrollPosition = Point.Empty
		End If
	End Sub

#End Region

End Class
End Namespace
