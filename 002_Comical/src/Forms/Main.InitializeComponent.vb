Namespace Forms
Partial Friend Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure creates and places the controls declared in Main.vb and
    'Main.Designer.vb. Images that the code does not set itself are left blank.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.imlImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.panelMenu = New System.Windows.Forms.Panel()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.cboCategory = New VellaZa.Suite.Controls.ImageComboBox()
        Me.lvwComics = New VellaZa.Suite.Controls.ListView()
        Me.colComics_Comic = New System.Windows.Forms.ColumnHeader()
        Me.panelContainer = New System.Windows.Forms.Panel()
        Me.picComic = New System.Windows.Forms.PictureBox()
        Me.panelWelcome = New VellaZa.Suite.Controls.GradientPanel()
        Me.labWelcome_Title = New System.Windows.Forms.Label()
        Me.labWelcome_Body = New System.Windows.Forms.Label()
        Me.picWelcome_CheckingForUpdate = New System.Windows.Forms.PictureBox()
        Me.labWelcome_Legend_CheckingForUpdate = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.labWelcome_Legend_NewComic = New System.Windows.Forms.Label()
        Me.picWelcome_NewDownloaded = New System.Windows.Forms.PictureBox()
        Me.labWelcome_Legend_NewDownloaded = New System.Windows.Forms.Label()
        Me.picWelcome_Downloading = New System.Windows.Forms.PictureBox()
        Me.labWelcome_Legend_Downloading = New System.Windows.Forms.Label()
        Me.picWelcome_UpdateError = New System.Windows.Forms.PictureBox()
        Me.labWelcome_Legend_Error = New System.Windows.Forms.Label()
        Me.picDonate = New System.Windows.Forms.PictureBox()
        Me.labDonate = New System.Windows.Forms.Label()
        Me.picWelcome1 = New System.Windows.Forms.PictureBox()
        Me.picWelcome2 = New System.Windows.Forms.PictureBox()
        Me.picWelcome3 = New System.Windows.Forms.PictureBox()
        Me.picWelcome4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.picWatermark = New System.Windows.Forms.PictureBox()
        Me.graAltText = New VellaZa.Suite.Controls.GradientPanel()
        Me.labAltText = New System.Windows.Forms.Label()
        Me.graDownload = New VellaZa.Suite.Controls.GradientPanel()
        Me.prgDownload = New System.Windows.Forms.ProgressBar()
        Me.labDownload = New System.Windows.Forms.Label()
        Me.graInformation = New VellaZa.Suite.Controls.GradientPanel()
        Me.labHeader = New System.Windows.Forms.Label()
        Me.labBody = New System.Windows.Forms.Label()
        Me.tmrComicUpdateCheck = New System.Windows.Forms.Timer(Me.components)
        Me.tmrComicUpdatesAvailable = New System.Windows.Forms.Timer(Me.components)
        Me.tmrScheduledDownloading = New System.Windows.Forms.Timer(Me.components)
        Me.tmrStartupUpdateChecks = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()

        'Menu items
        Me.mnuFile = New ToolStripMenuItem("&File")
        Me.mnuFile_ImportDirectory = New ToolStripMenuItem("Import &Directory...")
        Me.mnuFile_ImportImage = New ToolStripMenuItem("Import &Images...")
        Me.ToolStripSeparator1 = New ToolStripSeparator()
        Me.mnuFile_SaveComicImage = New ToolStripMenuItem("&Save Comic Image As...")
        Me.ToolStripSeparator8 = New ToolStripSeparator()
        Me.mnuFile_Exit = New ToolStripMenuItem("E&xit")
        Me.mnuEdit = New ToolStripMenuItem("&Edit")
        Me.mnuEdit_CopyComicToClipboard = New ToolStripMenuItem("&Copy Comic to Clipboard")
        Me.mnuEdit_PasteImageFromClipboard = New ToolStripMenuItem("&Paste Image from Clipboard")
        Me.mnuEdit_Seperator = New ToolStripSeparator()
        Me.mnuEdit_ClearComicImage = New ToolStripMenuItem("C&lear Comic Image")
        Me.ToolStripSeparator4 = New ToolStripSeparator()
        Me.mnuEdit_Rotation = New ToolStripMenuItem("&Rotation")
        Me.mnuEdit_Rotation_Clockwise = New ToolStripMenuItem("Rotate &Clockwise")
        Me.mnuEdit_Rotation_AntiClockwise = New ToolStripMenuItem("Rotate &Anti-Clockwise")
        Me.mnuEdit_Rotation_Seperator = New ToolStripSeparator()
        Me.mnuEdit_Rotation_FlipHorizontal = New ToolStripMenuItem("Flip &Horizontal")
        Me.mnuEdit_Rotation_FlipVertical = New ToolStripMenuItem("Flip &Vertical")
        Me.mnuEdit_Zoom = New ToolStripMenuItem("&Zoom")
        Me.mnuEdit_Zoom_In = New ToolStripMenuItem("Zoom &In")
        Me.mnuEdit_Zoom_Out = New ToolStripMenuItem("Zoom &Out")
        Me.mnuComics = New ToolStripMenuItem("&Comics")
        Me.mnuComics_ThisComic = New ToolStripMenuItem("This Comic")
        Me.mnuComics_ThisComic_CatchUp = New ToolStripMenuItem("&Catch-Up")
        Me.mnuComics_ThisComic_DownloadPrevious = New ToolStripMenuItem("Download &Previous Comics")
        Me.mnuComics_ThisComic_Seperator = New ToolStripSeparator()
        Me.mnuComics_ThisComic_ArchiveBrowser = New ToolStripMenuItem("&Archive Browser")
        Me.mnuComics_Seperator1 = New ToolStripSeparator()
        Me.mnuComics_CheckForUpdates = New ToolStripMenuItem("&Check for Updates")
        Me.mnuComics_ForceStopUpdateCheck = New ToolStripMenuItem("&Force Stop Update Check")
        Me.mnuComics_DownloadAllUnread = New ToolStripMenuItem("Download All &Unread")
        Me.mnuComics_Seperator2 = New ToolStripSeparator()
        Me.mnuComics_NewsChangelog = New ToolStripMenuItem("&News and Changelog")
        Me.mnuComics_Seperator3 = New ToolStripSeparator()
        Me.mnuComics_Definitions = New ToolStripMenuItem("&Definitions")
        Me.mnuComics_Definitions_EditUser = New ToolStripMenuItem("Edit &Your Comics")
        Me.mnuComics_Definitions_EditDefault = New ToolStripMenuItem("Edit &Default Comics")
        Me.ToolStripSeparator11 = New ToolStripSeparator()
        Me.mnuComics_Definitions_Reload = New ToolStripMenuItem("&Reload")
        Me.mnuTools = New ToolStripMenuItem("&Tools")
        Me.mnuTools_Settings = New ToolStripMenuItem("&Settings")
        Me.mnuTools_DisplayLog = New ToolStripMenuItem("Display &Log")
        Me.mnuTools_Seperator2 = New ToolStripSeparator()
        Me.mnuTools_FullScreen = New ToolStripMenuItem("Full Screen")
        Me.mnuMinimiseToSystay = New ToolStripMenuItem("&Minimise to System Tray")
        Me.mnuHelp = New ToolStripMenuItem("&Help")
        Me.mnuHelp_Documentation = New ToolStripMenuItem("&Documentation")
        Me.ToolStripSeparator5 = New ToolStripSeparator()
        Me.mnuHelp_OnTheWeb = New ToolStripMenuItem("On the &Web")
        Me.mnuHelp_OnTheWeb_ComicalWebsite = New ToolStripMenuItem("Comical &Website")
        Me.mnuHelp_OnTheWeb_Forum = New ToolStripMenuItem("&Forum")
        Me.mnuHelp_OnTheWeb_Wiki = New ToolStripMenuItem("W&iki")
        Me.ToolStripSeparator2 = New ToolStripSeparator()
        Me.mnuHelp_OnTheWeb_AuthorWebsite = New ToolStripMenuItem("&Author's Website")
        Me.mnuHelp_OnTheWeb_AuthorTwitter = New ToolStripMenuItem("Author's &Twitter")
        Me.ToolStripSeparator6 = New ToolStripSeparator()
        Me.mnuHelp_CheckForApplicationUpdates = New ToolStripMenuItem("Check for Application &Updates")
        Me.mnuHelp_Donate = New ToolStripMenuItem("D&onate")
        Me.ToolStripSeparator7 = New ToolStripSeparator()
        Me.mnuHelp_About = New ToolStripMenuItem("&About")
        Me.mnuGoFirst = New ToolStripMenuItem("|<")
        Me.mnuGoPrevious = New ToolStripMenuItem("<")
        Me.mnuGoNext = New ToolStripMenuItem(">")
        Me.mnuGoLast = New ToolStripMenuItem(">|")
        Me.mnuGoWebsiteFirst = New ToolStripMenuItem("Web |<")
        Me.mnuGoWebsitePrevious = New ToolStripMenuItem("Web <")
        Me.mnuGoWebsiteNext = New ToolStripMenuItem("Web >")
        Me.mnuGoWebsiteLast = New ToolStripMenuItem("Web >|")
        Me.mnuStop = New ToolStripMenuItem("Stop")
        Me.mnuArchiveBrowser = New ToolStripMenuItem("Archive")
        Me.mnuArchiveIndicator = New ToolStripMenuItem()
        Me.mnuComicTitle = New ToolStripMenuItem()

        'Context menu items
        Me.ctxComics = New ContextMenuStrip(Me.components)
        Me.ctxComics_ToggleFavourite = New ToolStripMenuItem("Mark as Favourite")
        Me.ctxComics_CheckForUpdate = New ToolStripMenuItem("&Check for Update")
        Me.ctxComics_ViewWebsite = New ToolStripMenuItem("View &Website")
        Me.ctxComics_RemoveSeperator1 = New ToolStripSeparator()
        Me.ctxComics_Report = New ToolStripMenuItem("&Report")
        Me.ctxComics_Report_NotWorking = New ToolStripMenuItem("&Not Working")
        Me.ctxComics_Report_Ended = New ToolStripMenuItem("&Ended")
        Me.ctxComics_RemoveSeperator3 = New ToolStripSeparator()
        Me.ctxComics_Advanced = New ToolStripMenuItem("&Advanced")
        Me.ctxComics_Advanced_CopyDefinitionToClipboard = New ToolStripMenuItem("Copy &Definition to Clipboard")
        Me.ctxComics_Advanced_CopyForumDefinitionToClipboard = New ToolStripMenuItem("Copy &Forum Definition to Clipboard")
        Me.ctxComics_Advanced_Seperator1 = New ToolStripSeparator()
        Me.ctxComics_Advanced_MarkAsRead = New ToolStripMenuItem("Mark as &Read")
        Me.ctxComics_Advanced_MarkAsUnread = New ToolStripMenuItem("Mark as &Unread")
        Me.ctxComics_Advanced_MarkAsUnreadDownloaded = New ToolStripMenuItem("Mark as Unread (&Downloaded)")
        Me.ctxComics_Advanced_Seperator2 = New ToolStripSeparator()
        Me.ctxComics_Advanced_RemoveArchive = New ToolStripMenuItem("Remove &Archive")
        Me.ctxComics_RemoveSeperator2 = New ToolStripSeparator()
        Me.ctxComics_Remove = New ToolStripMenuItem("Re&move")
        Me.ctxComicImage = New ContextMenuStrip(Me.components)
        Me.ctxComicImage_ViewWebPage = New ToolStripMenuItem("View &Web Page")
        Me.ctxComicImage_ViewPublisher = New ToolStripMenuItem("View &Publisher")
        Me.ctxComicImage_Seperator = New ToolStripSeparator()
        Me.ctxComicImage_ViewAltText = New ToolStripMenuItem("View &Alt-Text")
        Me.ctxAltText = New ContextMenuStrip(Me.components)
        Me.ctxAltText_CopyToClipboard = New ToolStripMenuItem("&Copy to Clipboard")
        Me.ctxSystray = New ContextMenuStrip(Me.components)
        Me.ctxSystray_ToggleWindow = New ToolStripMenuItem("Hide Window")
        Me.ctxSystray_CheckForComicUpdates = New ToolStripMenuItem("&Check for Comic Updates")
        Me.ctxSystray_Separator1 = New ToolStripSeparator()
        Me.ctxSystray_Exit = New ToolStripMenuItem("E&xit")

        Me.SplitContainer.Dock = DockStyle.Fill
        Me.SplitContainer.FixedPanel = FixedPanel.Panel1
        Me.SplitContainer.Size = New Size(960, 616)
        Me.SplitContainer.SplitterDistance = 250
        Me.MenuStrip.SuspendLayout()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlImages: the keys that the code reads
        '
        Me.imlImages.ColorDepth = ColorDepth.Depth32Bit
        Me.imlImages.ImageSize = New Size(16, 16)
        For Each key As String In [Enum].GetNames(GetType(Enumeration.ListviewItemImage))
            Me.imlImages.Images.Add(key, New Bitmap(16, 16))
        Next
        Me.imlImages.Images.Add("Failed", New Bitmap(16, 16))
        '
        'MenuStrip
        '
        Me.mnuFile.DropDownItems.AddRange(New ToolStripItem() {Me.mnuFile_ImportDirectory, Me.mnuFile_ImportImage, Me.ToolStripSeparator1, Me.mnuFile_SaveComicImage, Me.ToolStripSeparator8, Me.mnuFile_Exit})
        Me.mnuEdit_Rotation.DropDownItems.AddRange(New ToolStripItem() {Me.mnuEdit_Rotation_Clockwise, Me.mnuEdit_Rotation_AntiClockwise, Me.mnuEdit_Rotation_Seperator, Me.mnuEdit_Rotation_FlipHorizontal, Me.mnuEdit_Rotation_FlipVertical})
        Me.mnuEdit_Zoom.DropDownItems.AddRange(New ToolStripItem() {Me.mnuEdit_Zoom_In, Me.mnuEdit_Zoom_Out})
        Me.mnuEdit.DropDownItems.AddRange(New ToolStripItem() {Me.mnuEdit_CopyComicToClipboard, Me.mnuEdit_PasteImageFromClipboard, Me.mnuEdit_Seperator, Me.mnuEdit_ClearComicImage, Me.ToolStripSeparator4, Me.mnuEdit_Rotation, Me.mnuEdit_Zoom})
        Me.mnuComics_ThisComic.DropDownItems.AddRange(New ToolStripItem() {Me.mnuComics_ThisComic_CatchUp, Me.mnuComics_ThisComic_DownloadPrevious, Me.mnuComics_ThisComic_Seperator, Me.mnuComics_ThisComic_ArchiveBrowser})
        Me.mnuComics_Definitions.DropDownItems.AddRange(New ToolStripItem() {Me.mnuComics_Definitions_EditUser, Me.mnuComics_Definitions_EditDefault, Me.ToolStripSeparator11, Me.mnuComics_Definitions_Reload})
        Me.mnuComics.DropDownItems.AddRange(New ToolStripItem() {Me.mnuComics_ThisComic, Me.mnuComics_Seperator1, Me.mnuComics_CheckForUpdates, Me.mnuComics_ForceStopUpdateCheck, Me.mnuComics_DownloadAllUnread, Me.mnuComics_Seperator2, Me.mnuComics_NewsChangelog, Me.mnuComics_Seperator3, Me.mnuComics_Definitions})
        Me.mnuTools.DropDownItems.AddRange(New ToolStripItem() {Me.mnuTools_Settings, Me.mnuTools_DisplayLog, Me.mnuTools_Seperator2, Me.mnuTools_FullScreen, Me.mnuMinimiseToSystay})
        Me.mnuHelp_OnTheWeb.DropDownItems.AddRange(New ToolStripItem() {Me.mnuHelp_OnTheWeb_ComicalWebsite, Me.mnuHelp_OnTheWeb_Forum, Me.mnuHelp_OnTheWeb_Wiki, Me.ToolStripSeparator2, Me.mnuHelp_OnTheWeb_AuthorWebsite, Me.mnuHelp_OnTheWeb_AuthorTwitter})
        Me.mnuHelp.DropDownItems.AddRange(New ToolStripItem() {Me.mnuHelp_Documentation, Me.ToolStripSeparator5, Me.mnuHelp_OnTheWeb, Me.ToolStripSeparator6, Me.mnuHelp_CheckForApplicationUpdates, Me.mnuHelp_Donate, Me.ToolStripSeparator7, Me.mnuHelp_About})
        Me.MenuStrip.Items.AddRange(New ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuComics, Me.mnuTools, Me.mnuHelp, Me.mnuGoFirst, Me.mnuGoPrevious, Me.mnuGoNext, Me.mnuGoLast, Me.mnuGoWebsiteFirst, Me.mnuGoWebsitePrevious, Me.mnuGoWebsiteNext, Me.mnuGoWebsiteLast, Me.mnuStop, Me.mnuArchiveBrowser, Me.mnuComicTitle, Me.mnuArchiveIndicator})
        Me.MenuStrip.Dock = DockStyle.Fill
        Me.mnuFile_SaveComicImage.ShortcutKeys = Keys.Control Or Keys.S
        Me.mnuEdit_CopyComicToClipboard.ShortcutKeys = Keys.Control Or Keys.C
        Me.mnuEdit_PasteImageFromClipboard.ShortcutKeys = Keys.Control Or Keys.V
        Me.mnuHelp_Documentation.ShortcutKeys = Keys.F1
        'The comics list handles these keys itself (lvwComics_KeyUp); the menu only shows them
        Me.mnuComics_Definitions_Reload.ShortcutKeyDisplayString = "F5"
        Me.mnuGoFirst.ToolTipText = "First archived strip (Shift+Left)"
        Me.mnuGoPrevious.ToolTipText = "Previous archived strip (Left)"
        Me.mnuGoNext.ToolTipText = "Next archived strip (Right)"
        Me.mnuGoLast.ToolTipText = "Last archived strip (Shift+Right)"
        Me.mnuGoWebsitePrevious.ToolTipText = "Download the previous strip from the website (Ctrl+Left)"
        Me.mnuGoWebsiteNext.ToolTipText = "Download the next strip from the website (Ctrl+Right)"
        For Each item As ToolStripItem In New ToolStripItem() {Me.mnuGoFirst, Me.mnuGoPrevious, Me.mnuGoNext, Me.mnuGoLast}
            item.Enabled = False
        Next
        Me.mnuGoWebsiteFirst.Visible = False
        Me.mnuGoWebsitePrevious.Visible = False
        Me.mnuGoWebsiteNext.Visible = False
        Me.mnuGoWebsiteLast.Visible = False
        Me.mnuStop.Visible = False
        Me.mnuArchiveIndicator.Alignment = ToolStripItemAlignment.Right
        Me.mnuComicTitle.Alignment = ToolStripItemAlignment.Right
        Me.mnuComicTitle.Visible = False
        Me.mnuComics_ThisComic_CatchUp.Enabled = False
        '
        'panelMenu
        '
        Me.panelMenu.Controls.Add(Me.MenuStrip)
        Me.panelMenu.Dock = DockStyle.Top
        Me.panelMenu.Height = 24
        '
        'Context menus
        '
        Me.ctxComics_Report.DropDownItems.AddRange(New ToolStripItem() {Me.ctxComics_Report_NotWorking, Me.ctxComics_Report_Ended})
        Me.ctxComics_Advanced.DropDownItems.AddRange(New ToolStripItem() {Me.ctxComics_Advanced_CopyDefinitionToClipboard, Me.ctxComics_Advanced_CopyForumDefinitionToClipboard, Me.ctxComics_Advanced_Seperator1, Me.ctxComics_Advanced_MarkAsRead, Me.ctxComics_Advanced_MarkAsUnread, Me.ctxComics_Advanced_MarkAsUnreadDownloaded, Me.ctxComics_Advanced_Seperator2, Me.ctxComics_Advanced_RemoveArchive})
        Me.ctxComics.Items.AddRange(New ToolStripItem() {Me.ctxComics_ToggleFavourite, Me.ctxComics_CheckForUpdate, Me.ctxComics_ViewWebsite, Me.ctxComics_RemoveSeperator1, Me.ctxComics_Report, Me.ctxComics_RemoveSeperator3, Me.ctxComics_Advanced, Me.ctxComics_RemoveSeperator2, Me.ctxComics_Remove})
        Me.ctxComicImage.Items.AddRange(New ToolStripItem() {Me.ctxComicImage_ViewWebPage, Me.ctxComicImage_ViewPublisher, Me.ctxComicImage_Seperator, Me.ctxComicImage_ViewAltText})
        Me.ctxAltText.Items.Add(Me.ctxAltText_CopyToClipboard)
        Me.ctxSystray.Items.AddRange(New ToolStripItem() {Me.ctxSystray_ToggleWindow, Me.ctxSystray_CheckForComicUpdates, Me.ctxSystray_Separator1, Me.ctxSystray_Exit})
        '
        'SplitContainer.Panel1: the categories over the comics list
        '
        Me.cboCategory.Dock = DockStyle.Top
        Me.cboCategory.ImageList = Me.imlImages
        Me.colComics_Comic.Text = "Comic"
        Me.colComics_Comic.Width = 200
        Me.lvwComics.Columns.Add(Me.colComics_Comic)
        Me.lvwComics.Dock = DockStyle.Fill
        Me.lvwComics.View = View.Details
        Me.lvwComics.HeaderStyle = ColumnHeaderStyle.None
        Me.lvwComics.FullRowSelect = True
        Me.lvwComics.HideSelection = False
        Me.lvwComics.SmallImageList = Me.imlImages
        Me.lvwComics.ContextMenuStrip = Me.ctxComics
        Me.lvwComics.AllowDrop = True
        Me.SplitContainer.Panel1.Controls.Add(Me.lvwComics)
        Me.SplitContainer.Panel1.Controls.Add(Me.cboCategory)
        '
        'panelWelcome: shown while no comic image is
        '
        Me.panelWelcome.Dock = DockStyle.Fill
        Me.labWelcome_Title.AutoSize = True
        Me.labWelcome_Title.BackColor = Color.Transparent
        Me.labWelcome_Title.Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
        Me.labWelcome_Title.Location = New Point(20, 20)
        Me.labWelcome_Title.Text = "Welcome to Comical"
        Me.labWelcome_Body.BackColor = Color.Transparent
        Me.labWelcome_Body.Location = New Point(22, 56)
        Me.labWelcome_Body.Size = New Size(440, 60)
        Me.labWelcome_Body.Text = "Select a comic from the list on the left to view its archived strips, and double-click it (or press Enter) to download its latest strip. The icons in the list mean:"
        Me.panelWelcome.Controls.Add(Me.labWelcome_Title)
        Me.panelWelcome.Controls.Add(Me.labWelcome_Body)
        Dim legend() As Control = {Me.picWelcome_CheckingForUpdate, Me.labWelcome_Legend_CheckingForUpdate, Me.PictureBox1, Me.labWelcome_Legend_NewComic,
                                   Me.picWelcome_NewDownloaded, Me.labWelcome_Legend_NewDownloaded, Me.picWelcome_Downloading, Me.labWelcome_Legend_Downloading,
                                   Me.picWelcome_UpdateError, Me.labWelcome_Legend_Error, Me.picDonate, Me.labDonate}
        Me.labWelcome_Legend_CheckingForUpdate.Text = "Checking for an update"
        Me.labWelcome_Legend_NewComic.Text = "New comic available"
        Me.labWelcome_Legend_NewDownloaded.Text = "New comic downloaded"
        Me.labWelcome_Legend_Downloading.Text = "Downloading"
        Me.labWelcome_Legend_Error.Text = "Update check failed"
        Me.labDonate.Text = "Like Comical? Click here to donate."
        For i As Integer = 0 To legend.Length - 1 Step 2
            legend(i).Location = New Point(24, 124 + i * 12)
            legend(i).Size = New Size(16, 16)
            legend(i).BackColor = Color.Transparent
            legend(i + 1).Location = New Point(46, 125 + i * 12)
            legend(i + 1).AutoSize = True
            legend(i + 1).BackColor = Color.Transparent
            Me.panelWelcome.Controls.Add(legend(i))
            Me.panelWelcome.Controls.Add(legend(i + 1))
        Next
        Me.picDonate.Cursor = Cursors.Hand
        Me.labDonate.Cursor = Cursors.Hand
        Dim pictures() As PictureBox = {Me.picWelcome1, Me.picWelcome2, Me.picWelcome3, Me.picWelcome4, Me.PictureBox2}
        For i As Integer = 0 To pictures.Length - 1
            pictures(i).Location = New Point(24 + i * 40, 200 + 6 * 12)
            pictures(i).Size = New Size(32, 32)
            pictures(i).BackColor = Color.Transparent
            Me.panelWelcome.Controls.Add(pictures(i))
        Next
        Me.picWatermark.BackColor = Color.Transparent
        Me.picWatermark.Location = New Point(260, 280)
        Me.picWatermark.Size = New Size(128, 128)
        Me.panelWelcome.Controls.Add(Me.picWatermark)
        '
        'panelContainer: the comic image, scrolled when larger than the pane
        '
        Me.panelContainer.AutoScroll = True
        Me.panelContainer.Dock = DockStyle.Fill
        Me.picComic.Location = New Point(0, 0)
        Me.picComic.ContextMenuStrip = Me.ctxComicImage
        Me.panelContainer.Controls.Add(Me.panelWelcome)
        Me.panelContainer.Controls.Add(Me.picComic)
        '
        'graAltText
        '
        Me.graAltText.Dock = DockStyle.Bottom
        Me.graAltText.Height = 24
        Me.graAltText.Visible = False
        Me.labAltText.BackColor = Color.Transparent
        Me.labAltText.Dock = DockStyle.Fill
        Me.labAltText.TextAlign = ContentAlignment.MiddleCenter
        Me.labAltText.Text = "Hover here for the Alt text to this comic"
        Me.labAltText.ContextMenuStrip = Me.ctxAltText
        Me.graAltText.Controls.Add(Me.labAltText)
        '
        'graDownload: the progress panel at the bottom of the picture pane
        '
        Me.graDownload.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.graDownload.Bounds = New Rectangle(0, Me.SplitContainer.Panel2.Height - 28, Me.SplitContainer.Panel2.Width, 28)
        Me.prgDownload.Bounds = New Rectangle(6, 5, 150, 18)
        Me.labDownload.AutoSize = True
        Me.labDownload.BackColor = Color.Transparent
        Me.labDownload.Location = New Point(162, 7)
        Me.graDownload.Controls.Add(Me.prgDownload)
        Me.graDownload.Controls.Add(Me.labDownload)
        '
        'SplitContainer
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.graDownload)
        Me.SplitContainer.Panel2.Controls.Add(Me.panelContainer)
        Me.SplitContainer.Panel2.Controls.Add(Me.graAltText)
        '
        'graInformation: the splash, placed over the picture pane by RepositionSplash
        '
        Me.graInformation.Size = New Size(360, 110)
        Me.graInformation.Visible = False
        Me.labHeader.BackColor = Color.Transparent
        Me.labHeader.Font = New Font(Me.Font, FontStyle.Bold)
        Me.labHeader.Bounds = New Rectangle(10, 8, 340, 20)
        Me.labBody.BackColor = Color.Transparent
        Me.labBody.Bounds = New Rectangle(10, 32, 340, 70)
        Me.graInformation.Controls.Add(Me.labHeader)
        Me.graInformation.Controls.Add(Me.labBody)
        '
        'Timers
        '
        Me.tmrComicUpdateCheck.Interval = 3600000
        Me.tmrComicUpdatesAvailable.Interval = 1000
        Me.tmrScheduledDownloading.Interval = 10000
        Me.tmrStartupUpdateChecks.Interval = 2000
        '
        'Main
        '
        Me.ClientSize = New Size(1080, 640)
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.panelMenu)
        Me.Controls.Add(Me.graInformation)
        Me.MainMenuStrip = Me.MenuStrip
        Me.MinimumSize = New Size(480, 360)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MenuStrip.ResumeLayout(False)
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
End Namespace
