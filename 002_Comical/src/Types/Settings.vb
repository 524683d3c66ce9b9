Imports System.ComponentModel
Imports System.Drawing.Design
Imports VellaZa.Pique
Imports VellaZa.Suite.Controls

Namespace Types

    ''' <summary>
    ''' Every user preference, with its starting value in the field initializers below. The property
    ''' grid uses the DefaultValue attributes to show changed values in bold and to reset them, so
    ''' each attribute must match its field initializer. Browsable(False) members stay out of the
    ''' grid but are still fields of this serializable object. The range clamps run only in the
    ''' property setters. Field initializers, and anything that restores the fields directly, bypass
    ''' them.
    ''' </summary>
    <Serializable()> Public Class Settings
        ''' <summary>
        ''' Boolean fields with no initializer start as False. That matches the DefaultValue(False)
        ''' on their properties, so a fresh object shows these in plain type in the grid. The same
        ''' holds for _checkForNewComics, _autoInstallNewComicsDatabase, _clearComicOnHide,
        ''' _Maximised, _archiveBrowserOpen, _archivePromptForFilename and _ScheduledUpdates.
        ''' </summary>
        Private _startMinimised As Boolean
        ''' <summary>
        ''' Every Boolean field initialized to True here is paired with DefaultValue(True) on its
        ''' property. Changing either side alone makes the grid treat the untouched value as
        ''' modified, and its reset then restores the attribute value rather than this one.
        ''' </summary>
        Private _checkForApplicationUpdate As Boolean = True
        Private _checkForNewComics As Boolean
        Private _checkForUpdatesOnPowerResume As Boolean = True
        Private _autoInstallNewComicsDatabase As Boolean
        Private _showActiveComicImage As Boolean = True
        Private _showTrayIcon As Boolean = True
        Private _showTrayNotifications As Boolean = True
        ''' <summary>
        ''' Twelve seconds already satisfies the setter's lower bound of 1. The integer
        ''' DefaultValue(12) on ShowTrayNotificationsTime repeats it.
        ''' </summary>
        Private _showTrayNotificationsTime As Integer = 12
        Private _showAltTextOnImageHover As Boolean = True
        ''' <summary>
        ''' $filename, $path, $current and $total are tags in this template. This string is repeated
        ''' in the DefaultValue on ArchiveDisplayText and must stay identical.
        ''' </summary>
        Private _archiveDisplayText As String = "$filename   •   $current/$total"
        Private _clearComicOnHide As Boolean
        ''' <summary>
        ''' The starting position is MiddleCentre. The property's DefaultValue names that member as
        ''' the text "MiddleCentre", so the two are tied by name only.
        ''' </summary>
        Private _comicImagePosition As Enumeration.ImagePosition =
                Enumeration.ImagePosition.MiddleCentre
        ''' <summary>
        ''' The four key fields start as Space to ViewNextNewComic, Escape to Minimise, Delete to
        ''' ClearComic and F12 to ViewComicWebsite. Each pairing is repeated as a member-name string
        ''' in the DefaultValue of KeySpace, KeyEscape, KeyDelete and KeyF12.
        ''' </summary>
        Private _keySpace As Enumeration.Action =
                Enumeration.Action.ViewNextNewComic
        Private _keyEscape As Enumeration.Action =
                Enumeration.Action.Minimise
        Private _keyDelete As Enumeration.Action =
                Enumeration.Action.ClearComic
        Private _keyF12 As Enumeration.Action =
                Enumeration.Action.ViewComicWebsite
        ''' <summary>
        ''' This starts as True. Its property is hidden from the grid but still declares
        ''' DefaultValue(True), so both must change together.
        ''' </summary>
        Private _autoDownloadOnViewNextNewComic As Boolean = True
        ''' <summary>
        ''' Rectangle is a structure, so both window rectangles start as Rectangle.Empty until a
        ''' placement is stored.
        ''' </summary>
        Private _mainWindow As Rectangle
        Private _Maximised As Boolean
        ''' <summary>
        ''' The splitter position starts at 250, the same number as DefaultValue(250) on SplitterX.
        ''' No setter clamp applies to this field, so any integer assigned later, including zero or
        ''' a negative, is stored as given.
        ''' </summary>
        Private _SplitterX As Integer = 250
        Private _archiveBrowser As Rectangle
        Private _archiveBrowserOpen As Boolean
        ''' <summary>
        ''' Top is the starting grouping, named again as the string "Top" in the VirtualComicSorting
        ''' DefaultValue.
        ''' </summary>
        Private _virtualComicSorting As Enumeration.VirtualGrouping =
                Enumeration.VirtualGrouping.Top
        ''' <summary>
        ''' Favourites is the starting archive selection, named again as "Favourites" in the
        ''' DefaultValue on ArchiveComics.
        ''' </summary>
        Private _archiveComics As Enumeration.ArchiveComicsType =
                Enumeration.ArchiveComicsType.Favourites
        ''' <summary>
        ''' This is evaluated for each new Settings object, so the default archive location comes
        ''' from Common.Locations at construction time.
        ''' </summary>
        Private _archivePath As String = Common.Locations.Path.ComicsArchive
        Private _archivePromptForFilename As Boolean
        ''' <summary>
        ''' %s and %d are tags. The same text is the fallback in the RenameDialogMask setter and its
        ''' DefaultValue, and all three must agree.
        ''' </summary>
        Private _renameDialogMask As String = "%s - "
        ''' <summary>
        ''' These initial values never pass through the setters, so they must already sit inside the
        ''' clamps: 25 is within 1..50, 60 within 0..10080, 10 within 1..600, and 32768 within
        ''' 1024..1024000.
        ''' </summary>
        Private _updateCheckerThreads As Integer = 25
        ''' <summary>
        ''' This field also starts at Favourites, but it is a different enum type, UpdateCheckType,
        ''' from the archive setting above. Its own DefaultValue string must name a member of that
        ''' type.
        ''' </summary>
        Private _updateCheckType As Enumeration.UpdateCheckType =
                Enumeration.UpdateCheckType.Favourites
        ''' <summary>
        ''' The interval is in minutes. Sixty fits the setter's 0..10080 range, and 0 is a legal
        ''' stored value.
        ''' </summary>
        Private _comicUpdateCheckInterval As Integer = 60
        ''' <summary>
        ''' Three matches DefaultValue(3). The CatchUpCount setter never clamps, so this is the only
        ''' place a known-sane value is guaranteed.
        ''' </summary>
        Private _catchUpCount As Integer = 3
        ''' <summary>
        ''' Comma-separated 24-hour HH:MM entries, for example "02:00,14:05".
        ''' </summary>
        Private _scheduledUpdateTime As String = "02:00"
        ''' <summary>
        ''' This starts False, matching DefaultValue(False) on ScheduledUpdates. The "02:00" text
        ''' above is stored whether or not this flag is on.
        ''' </summary>
        Private _ScheduledUpdates As Boolean
        Private _enableUnsafeHeaderParsing As Boolean = True
        ''' <summary>
        ''' With no initializer this is 0, matching DefaultValue(0) on ComicImageCacheTimeout. Its
        ''' setter applies no range, so a negative assignment is kept.
        ''' </summary>
        Private _comicImageCacheTimeout As Integer
        Private _networkTimeout As Integer = 10
        Private _networkReadBuffer As Integer = 32768

        ''' <summary>
        ''' Starts at 0, the same as DefaultValue(0). Nothing in this class checks it against an
        ''' actual category list.
        ''' </summary>
        Private _lastSelectedCategory As Integer
        ''' <summary>
        ''' This is initialized to an empty string rather than left as Nothing. The getter on a
        ''' fresh object therefore returns a real string, which matches DefaultValue("").
        ''' </summary>
        Private _comicalVersion As String = ""

        ''' <summary>
        ''' The description ties this to ShowTrayIcon, but the setter stores the flag on its own
        ''' without reading _showTrayIcon. Both can be True or False in any combination here.
        ''' </summary>
        <Browsable(True), DefaultValue(False),
         Category("Startup"),
         Description("If True, Comical will start hidden to the system tray " +
                     "if ShowTrayIcon is also set to True. Default is False.")>
        Public Property StartMinimised As Boolean
            Get
                Return _startMinimised
            End Get
            Set(value As Boolean)
                _startMinimised = value
            End Set
        End Property

        <Browsable(True), DefaultValue(True),
         Category("Startup"),
         Description("If enabled, Comical will check for any application or " +
                     "comic database updates when it starts. Default is True.")>
        Public Property CheckForApplicationUpdate As Boolean
            Get
                Return _checkForApplicationUpdate
            End Get
            Set(ByVal value As Boolean)
                _checkForApplicationUpdate = value
            End Set
        End Property

        <Browsable(True), DefaultValue(False),
         Category("Startup"),
         Description("If enabled, Comical will check for any new comics when " +
                     "it starts. Default is False.")>
        Public Property CheckForNewComics As Boolean
            Get
                Return _checkForNewComics
            End Get
            Set(ByVal value As Boolean)
                _checkForNewComics = value
            End Set
        End Property

        ''' <summary>
        ''' This is hidden from the grid, so it keeps its initializer value of True unless code sets
        ''' it. AutoDownloadOnViewNextNewComic, ArchivePromptForFilename and RenameDialogMask are
        ''' hidden in the same way.
        ''' </summary>
        <Browsable(False), DefaultValue(True),
         Category("Startup"),
         Description("If enabled, Comical will check for any new comics when " +
                     "the system is resumed from a standby/sleep/suspended/hibernate " +
                     "state. Default is True.")>
        Public Property CheckForUpdatesOnPowerResume As Boolean
            Get
                Return _checkForUpdatesOnPowerResume
            End Get
            Set(value As Boolean)
                _checkForUpdatesOnPowerResume = value
            End Set
        End Property

        ''' <summary>
        ''' The description makes this depend on CheckForNewComics. The setter does not consult that
        ''' flag, so this value is stored independently and any dependency must be applied by the
        ''' code that reads it.
        ''' </summary>
        <Browsable(True), DefaultValue(False),
         Category("Startup"),
         Description("If CheckForNewComics is enabled and a new database is " +
                     "available when Comical starts, then enabling this will " +
                     "auto-install the database. Default is False.")>
        Public Property AutoInstallNewComicsDatabase As Boolean
            Get
                Return _autoInstallNewComicsDatabase
            End Get
            Set(value As Boolean)
                _autoInstallNewComicsDatabase = value
            End Set
        End Property

        <Browsable(True), DefaultValue(True),
         Category("Startup"),
         Description("If True, the active comic (the one selected by default " +
                     "at startup) will have its comic image automatically shown. " +
                     "Set to False for a faster startup. Default is True.")>
        Public Property ShowActiveComicImage As Boolean
            Get
                Return _showActiveComicImage
            End Get
            Set(ByVal value As Boolean)
                _showActiveComicImage = value
            End Set
        End Property

        <Browsable(True), DefaultValue(True),
         Category("Interface"),
         Description("If True, Comical will add an icon to the system tray " +
                     "that allows you to optionally hide the main window. " +
                     "Default is True.")>
        Public Property ShowTrayIcon As Boolean
            Get
                Return _showTrayIcon
            End Get
            Set(ByVal value As Boolean)
                _showTrayIcon = value
            End Set
        End Property

        <Browsable(True), DefaultValue(True),
         Category("Interface"),
         Description("If enabled, any notable events (eg. new comic updates) " +
                     "will be displayed as a balloon in the systray if the " +
                     "main window isn't visible. Default is True.")>
        Public Property ShowTrayNotifications As Boolean
            Get
                Return _showTrayNotifications
            End Get
            Set(ByVal value As Boolean)
                _showTrayNotifications = value
            End Set
        End Property

        ''' <summary>
        ''' This is the only Interface integer with a setter clamp. Grid edits below 1 are stored as
        ''' 1, while the initializer value 12 never passes through the setter.
        ''' </summary>
        <Browsable(True), DefaultValue(12),
         Category("Interface"),
         Description("If ShowTrayNotifications is enabled, this is how long " +
                     "- in seconds - to display a notification for. " +
                     "Default is 12.")>
        Public Property ShowTrayNotificationsTime As Integer
            Get
                Return _showTrayNotificationsTime
            End Get
            Set(ByVal value As Integer)
                ' Only a lower bound applies. Values of 0 or -5 are stored as 1 second instead of
                ' being rejected, and there is no upper limit.
                If value < 1 Then value = 1
                _showTrayNotificationsTime = value
            End Set
        End Property

        <Browsable(True), DefaultValue(True),
         Category("Interface"),
         Description("If True, resting the mouse cursor over a comic image " +
                     "will display its alt-text as a tooltip, if it has one. " +
                     "This is in addition to displaying alt-text directly " +
                     "below the image.")>
        Public Property ShowAltTextOnImageHover As Boolean
            Get
                Return _showAltTextOnImageHover
            End Get
            Set(ByVal value As Boolean)
                _showAltTextOnImageHover = value
            End Set
        End Property

        ''' <summary>
        ''' This DefaultValue string must match the _archiveDisplayText initializer character for
        ''' character, spaces and bullet included. Otherwise the grid shows the untouched template
        ''' in bold.
        ''' </summary>
        <Browsable(True), DefaultValue("$filename   •   $current/$total"),
         Category("Interface"),
         Description("The text to display in the archive navigation area. " +
                     "Tags are $filename = filename of the current comic, " +
                     "$path = path of the current comic, " +
                     "$current = current position in list, " +
                     "$total = total comics in list.")>
        Public Property ArchiveDisplayText As String
            Get
                Return _archiveDisplayText
            End Get
            Set(ByVal value As String)
                ' Unlike RenameDialogMask, this setter has no fallback. Nothing or an empty string
                ' is stored exactly as assigned and returned by the getter.
                _archiveDisplayText = value
            End Set
        End Property

        <Browsable(True), DefaultValue(False),
         Category("Interface"),
         Description("If enabled, any displayed comic will be cleared and " +
                     "the Welcome screen will be shown. Enable this to save " +
                     "memory if Comical is always running. Default is False.")>
        Public Property ClearComicOnHide As Boolean
            Get
                Return _clearComicOnHide
            End Get
            Set(ByVal value As Boolean)
                _clearComicOnHide = value
            End Set
        End Property

        ''' <summary>
        ''' The enum default is converted from this string by member name. Renaming an ImagePosition
        ''' member without updating the string leaves the grid with no matching default.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.ImagePosition), "MiddleCentre"),
         Category("Interface"),
         Description("The position to display a comic if it doesn't take up " +
                     "the entire display area.")>
        Public Property ComicImagePosition As Enumeration.ImagePosition
            Get
                Return _comicImagePosition
            End Get
            Set(ByVal value As Enumeration.ImagePosition)
                _comicImagePosition = value
            End Set
        End Property

        ''' <summary>
        ''' The four key shortcut defaults use the same name-based conversion, so each string must
        ''' remain an Action member name.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.Action), "ViewNextNewComic"),
         Category("Keyboard Shortcuts"),
         Description("The action to perform when the Space key is pressed. " +
                     "Default is ViewNextNewComic.")>
        Public Property KeySpace As Enumeration.Action
            Get
                Return _keySpace
            End Get
            Set(ByVal value As Enumeration.Action)
                _keySpace = value
            End Set
        End Property

        ''' <summary>
        ''' The string "Minimise" must stay the exact name of an Action member, because the default
        ''' is converted by member name.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.Action), "Minimise"),
         Category("Keyboard Shortcuts"),
         Description("The action to perform when the Escape key is pressed. " +
                     "Default is Minimise.")>
        Public Property KeyEscape As Enumeration.Action
            Get
                Return _keyEscape
            End Get
            Set(ByVal value As Enumeration.Action)
                _keyEscape = value
            End Set
        End Property

        ''' <summary>
        ''' "ClearComic" is converted to an Action value by name, the same way as the other key
        ''' defaults.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.Action), "ClearComic"),
         Category("Keyboard Shortcuts"),
         Description("The action to perform when the Delete key is pressed. " +
                     "Default is ClearComic.")>
        Public Property KeyDelete As Enumeration.Action
            Get
                Return _keyDelete
            End Get
            Set(ByVal value As Enumeration.Action)
                _keyDelete = value
            End Set
        End Property

        ''' <summary>
        ''' "ViewComicWebsite" follows the same name-based conversion. Renaming that Action member
        ''' breaks only the grid default, not the field initializer.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.Action), "ViewComicWebsite"),
         Category("Keyboard Shortcuts"),
         Description("The action to perform when the F12 key is pressed. " +
                     "Default is ViewComicWebsite.")>
        Public Property KeyF12 As Enumeration.Action
            Get
                Return _keyF12
            End Get
            Set(ByVal value As Enumeration.Action)
                _keyF12 = value
            End Set
        End Property

        <Browsable(False), DefaultValue(True),
         Category("Keyboard Shortcuts"),
         Description("When using the keyboard to select the next new unread " +
                     "comic, enabling this will auto-download the new comic as " +
                     "soon as the comic has been selected by the key press. " +
                     "Default is True.")>
        Public Property AutoDownloadOnViewNextNewComic As Boolean
            Get
                Return _autoDownloadOnViewNextNewComic
            End Get
            Set(ByVal value As Boolean)
                _autoDownloadOnViewNextNewComic = value
            End Set
        End Property

        ''' <summary>
        ''' MainWindow has no DefaultValue, so the grid cannot mark it as changed or offer a default
        ''' reset. This does not matter while it is Browsable(False).
        ''' </summary>
        <Browsable(False),
         Category("Metrics"),
         Description("")>
        Public Property MainWindow As Rectangle
            Get
                ' Rectangle is a structure, so this returns a copy. Changing X or Width on the
                ' returned value leaves the stored placement untouched. Assign a whole new
                ' rectangle through the setter instead.
                Return _mainWindow
            End Get
            Set(value As Rectangle)
                ' The rectangle is stored without any check for size or position. A zero-sized or
                ' off-screen rectangle is kept exactly as given.
                _mainWindow = value
            End Set
        End Property

        ''' <summary>
        ''' Maximised, SplitterX, ArchiveBrowser and ArchiveBrowserOpen are hidden from the grid and
        ''' have empty categories and descriptions. MainWindow and ArchiveBrowser have no
        ''' DefaultValue at all.
        ''' </summary>
        <Browsable(False), DefaultValue(False),
         Category(""),
         Description("")>
        Public Property Maximised As Boolean
            Get
                Return _Maximised
            End Get
            Set(value As Boolean)
                _Maximised = value
            End Set
        End Property

        <Browsable(False), DefaultValue(250),
         Category(""),
         Description("")>
        Public Property SplitterX As Integer
            Get
                Return _SplitterX
            End Get
            Set(value As Integer)
                ' No clamp applies here, unlike the Network integers. A splitter position of -10
                ' or 100000 is stored unchanged.
                _SplitterX = value
            End Set
        End Property

        <Browsable(False),
         Category(""),
         Description("")>
        Public Property ArchiveBrowser As Rectangle
            Get
                ' As with MainWindow, the getter hands back a structure copy. Editing its fields
                ' does not update _archiveBrowser until the modified rectangle is assigned back.
                Return _archiveBrowser
            End Get
            Set(value As Rectangle)
                _archiveBrowser = value
            End Set
        End Property

        <Browsable(False), DefaultValue(False),
         Category(""),
         Description("")>
        Public Property ArchiveBrowserOpen As Boolean
            Get
                Return _archiveBrowserOpen
            End Get
            Set(value As Boolean)
                _archiveBrowserOpen = value
            End Set
        End Property

        ''' <summary>
        ''' The enum default comes from the member name "Top" and must stay in step with the
        ''' _virtualComicSorting initializer.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.VirtualGrouping), "Top"),
         Category("Comics"),
         Description("How the virtual comics are sorted within the comics " +
                     "list in relation to the standard comics. " +
                     "Default is Top.")>
        Public Property VirtualComicSorting As Enumeration.VirtualGrouping
            Get
                Return _virtualComicSorting
            End Get
            Set(value As Enumeration.VirtualGrouping)
                _virtualComicSorting = value
            End Set
        End Property

        ''' <summary>
        ''' "Favourites" here is converted to ArchiveComicsType, which is a separate enum from
        ''' UpdateCheckType even though both use the same member name.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.ArchiveComicsType), "Favourites"),
         Category("Archival"),
         Description("Any comics of the specified type will be archived " +
                     "within the ArchivePath directory setting for " +
                     "offline browsing. " +
                     "Default is Favourites.")>
        Public Property ArchiveComics As Enumeration.ArchiveComicsType
            Get
                Return _archiveComics
            End Get
            Set(value As Enumeration.ArchiveComicsType)
                _archiveComics = value
            End Set
        End Property

        ''' <summary>
        ''' There is deliberately no DefaultValue here. The default folder is a run-time value, so
        ''' ShouldSerializeArchivePath and ResetArchivePath handle comparison and reset instead.
        ''' </summary>
        <Browsable(True),
         Category("Archival"),
         Description("The location of the comic archive. Default is " +
                     "<your_profile>\Comical\Archive.")>
        Public Property ArchivePath As String
            Get
                Return _archivePath
            End Get
            Set(value As String)
                ' The path is stored as given. No check is made that it exists, is rooted or is
                ' non-empty, so any later use must handle an unusable folder.
                _archivePath = value
            End Set
        End Property

        ''' <summary>
        ''' The default archive folder is known only at run time, so the settings grid resets and
        ''' compares ArchivePath through these two instead of a DefaultValue.
        ''' </summary>
        Private Function ShouldSerializeArchivePath() As Boolean
            ' This re-reads Common.Locations.Path.ComicsArchive on every call rather than using
            ' the value from construction. If that location differs from the one the field was
            ' initialized with, the untouched field counts as changed. Typing the exact current
            ' default path makes this return False, so the grid shows it as unmodified.
            Return _archivePath <> Common.Locations.Path.ComicsArchive
        End Function

        Private Sub ResetArchivePath()
            ' Reset copies the current run-time location into the field directly, bypassing the
            ' ArchivePath setter. Any check added to that setter would not run on reset.
            _archivePath = Common.Locations.Path.ComicsArchive
        End Sub

        <Browsable(False), DefaultValue(False),
         Category("Archival"),
         Description("If True, you will be asked to verify the filename of " +
                     "a comic when it is about to be archived to disk. " +
                     "Default is False.")>
        Public Property ArchivePromptForFilename As Boolean
            Get
                Return _archivePromptForFilename
            End Get
            Set(value As Boolean)
                _archivePromptForFilename = value
            End Set
        End Property

        ''' <summary>
        ''' This DefaultValue, the setter fallback and the field initializer all hold "%s - ". A
        ''' change to one of the three must be made in all of them.
        ''' </summary>
        <Browsable(False), DefaultValue("%s - "),
         Category("Archival"),
         Description("When renaming an archived comic (F2), this is the " +
                     "default naming mask to use. " +
                     "Tags: %s = filename, %d = current date. " +
                     "Default is '%s - ' (minus quotes).")>
        Public Property RenameDialogMask As String
            Get
                Return _renameDialogMask
            End Get
            Set(value As String)
                ' Nothing must be tested before Length, because reading Length on Nothing throws a
                ' NullReferenceException. Both Nothing and an empty string fall back to the same
                ' mask as the field initializer.
                If value Is Nothing Then value = "%s - "
                If value.Length = 0 Then value = "%s - "
                ' Only Nothing and a zero-length string are replaced. A single space has Length 1
                ' and is stored as a mask of one space.
                _renameDialogMask = value
            End Set
        End Property

        ''' <summary>
        ''' The integer default 25 must lie inside the setter's 1..50 clamp and match the field
        ''' initializer.
        ''' </summary>
        <Browsable(True), DefaultValue(25),
         Category("Network"),
         Description("The number of simultaneous connections that should be " +
                     "used for checking for updates. Default is 25.")>
        Public Property UpdateCheckerThreads As Integer
            Get
                Return _updateCheckerThreads
            End Get
            Set(value As Integer)
                ' Out-of-range values are clamped silently, not rejected. 0 becomes 1 and 80
                ' becomes 50 simultaneous connections.
                If value < 1 Then value = 1
                If value > 50 Then value = 50
                _updateCheckerThreads = value
            End Set
        End Property

        ''' <summary>
        ''' The default string "Favourites" is converted to UpdateCheckType by member name,
        ''' separately from the ArchiveComics default.
        ''' </summary>
        <Browsable(True), DefaultValue(GetType(Enumeration.UpdateCheckType), "Favourites"),
         Category("Network"),
         Description("What should be checked for updates during an " +
                     "auto-update check. Current Category will check " +
                     "all comics in the selected category. Favourites will " +
                     "check comics marked as Favourites that are in the " +
                     "current category.")>
        Public Property UpdateCheckType As Enumeration.UpdateCheckType
            Get
                Return _updateCheckType
            End Get
            Set(value As Enumeration.UpdateCheckType)
                _updateCheckType = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(60) matches the field. The grid will accept 0 and pass it through the
        ''' setter unchanged, since the lower clamp is 0, not 1.
        ''' </summary>
        <Browsable(True), DefaultValue(60),
         Category("Network"),
         Description("How often, in minutes, to check for updates to the " +
                     "available comics. Set to 0 (zero) to disable. " +
                     "Default is 60 (minutes).")>
        Public Property ComicUpdateCheckInterval As Integer
            Get
                Return _comicUpdateCheckInterval
            End Get
            Set(value As Integer)
                ' A value of 0 is kept and, per the description, disables automatic checks. The
                ' cap of 10080 minutes is 7 × 24 × 60, one week, so 20000 is stored as 10080.
                If value < 0 Then value = 0
                If value > 10080 Then value = 10080
                _comicUpdateCheckInterval = value
            End Set
        End Property

        <Browsable(True), DefaultValue(3),
         Category("Network"),
         Description("When Catching-Up, how many already-downloaded comics " +
                     "that are encountered before it is considered we have " +
                     "caught up. Default is 3.")>
        Public Property CatchUpCount As Integer
            Get
                Return _catchUpCount
            End Get
            Set(ByVal value As Integer)
                ' Unlike the other counts, this is stored as given with no range check, so zero or
                ' negative values reach whatever reads it.
                _catchUpCount = value
            End Set
        End Property

        ''' <summary>
        ''' The empty parentheses after the property name declare no parameters and behave like the
        ''' parameterless form used elsewhere in this class. "02:00" must match the
        ''' _scheduledUpdateTime initializer.
        ''' </summary>
        <Browsable(True), DefaultValue("02:00"),
         Category("Network"),
         Description("When auto-downloading of all unread comics should be " +
                     "performed. Format is HH:MM, in the 24-hour format. " +
                     "Seperate multiple entries with a comma " +
                     "(eg. ""02:00,14:05,21:45""). Default is ""02:00"". " +
                     "Do not include quotes.")>
        Public Property ScheduledUpdateTime() As String
            Get
                Return _scheduledUpdateTime
            End Get
            Set(ByVal value As String)
                ' The value is stored verbatim. Nothing here checks the comma-separated HH:MM
                ' format, so malformed text is kept as entered.
                _scheduledUpdateTime = value
            End Set
        End Property

        ''' <summary>
        ''' This flag and ScheduledUpdateTime are independent fields. Setting this True does not
        ''' validate or populate the time list.
        ''' </summary>
        <Browsable(True), DefaultValue(False),
         Category("Network"),
         Description("Determines if Comical should download all unread " +
                     "comics. Specify the time(s) using ScheduledUpdateTime. " +
                     "Default is False.")>
        Public Property ScheduledUpdates() As Boolean
            Get
                Return _ScheduledUpdates
            End Get
            Set(ByVal value As Boolean)
                _ScheduledUpdates = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(True) pairs with the True initializer. The setter stores the flag only and
        ''' does not apply any network configuration itself.
        ''' </summary>
        <Browsable(True), DefaultValue(True),
         Category("Network"),
         Description("Very rarely, some websites use a broken (and very " +
                     "insecure) server configuration that munges response " +
                     "headers. Enable this to ignore these broken configs. " +
                     "Default is True.")>
        Public Property EnableUnsafeHeaderParsing() As Boolean
            Get
                Return _enableUnsafeHeaderParsing
            End Get
            Set(ByVal value As Boolean)
                _enableUnsafeHeaderParsing = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid with DefaultValue(0), which matches the field's implicit starting
        ''' value. Any integer, including negatives, is stored unchanged.
        ''' </summary>
        <Browsable(False), DefaultValue(0),
         Category("Network"),
         Description("If an attempt to download a comic (image) is attempted " +
                     "before this time-out (in seconds) expires since the " +
                     "previous download, it will be skipped. " +
                     "Default is 300 (five minutes). Set to 0 to disable.")>
        Public Property ComicImageCacheTimeout As Integer
            Get
                Return _comicImageCacheTimeout
            End Get
            Set(ByVal value As Integer)
                _comicImageCacheTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' The default of 10 seconds lies within the setter's 1..600 range. The grid resets to this
        ''' value and shows it in plain type.
        ''' </summary>
        <Browsable(True), DefaultValue(10),
         Category("Network"),
         Description("The time, in seconds, of how long to wait for a " +
                     "network connection to be established before timing out. " +
                     "Default is 10.")>
        Public Property NetworkTimeout() As Integer
            Get
                Return _networkTimeout
            End Get
            Set(ByVal value As Integer)
                ' The value is in seconds and clamped to 1..600, so the longest configurable wait
                ' is ten minutes.
                If value < 1 Then value = 1
                If value > 600 Then value = 600
                _networkTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(32768) matches the field. Grid entries are pushed into 1024..1024000, so
        ''' for example 500 is stored as 1024.
        ''' </summary>
        <Browsable(True), DefaultValue(32768),
         Category("Network"),
         Description("The size of the network read buffer, in bytes. " +
                     "Default is 32768.")>
        Public Property NetworkReadBuffer() As Integer
            Get
                Return _networkReadBuffer
            End Get
            Set(ByVal value As Integer)
                ' The value is in bytes and clamped to 1024..1024000. The cap is 1000 × 1024,
                ' slightly under 1 MiB (1048576). The default of 32768 is 32 KiB.
                If value < 1024 Then value = 1024
                If value > 1024000 Then value = 1024000
                _networkReadBuffer = value
            End Set
        End Property

        ''' <summary>
        ''' This is hidden and stores the selected category as a plain integer. Zero is both the
        ''' starting value and the DefaultValue.
        ''' </summary>
        <Browsable(False), DefaultValue(0),
         Category("Comics"),
         Description("")>
        Public Property LastSelectedCategory As Integer
            Get
                Return _lastSelectedCategory
            End Get
            Set(value As Integer)
                _lastSelectedCategory = value
            End Set
        End Property

        ''' <summary>
        ''' This is hidden and starts as an empty string, per DefaultValue(""). The setter accepts
        ''' any text, including Nothing, without checking.
        ''' </summary>
        <Browsable(False), DefaultValue(""),
         Category(""),
         Description("")>
        Public Property ComicalVersion As String
            Get
                Return _comicalVersion
            End Get
            Set(value As String)
                _comicalVersion = value
            End Set
        End Property

    End Class

End Namespace
