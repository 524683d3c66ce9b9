Option Explicit On
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Contains information about a specific comic, and its associated properties. All comic sources that VellaZa.Comic 
''' is to support needs to be in the form of a comic definition.
''' </summary>
Public Class Definition
#Region "Properties"
    ''' <summary>
    ''' Parent is not serialized and must be assigned after loading, since settings, logging and the
    ''' version database are all reached through it.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Parent() As Comics
    ''' <summary>
    ''' Within this class only Download writes this, through DownloadFileWithProgress, and no method
    ''' clears it.
    ''' </summary>
    Private _lastError As String = ""
    ''' <summary>
    ''' Contains the last error that occured during one of the functions in the Definition class.
    ''' </summary>
    ''' <remarks>Note that this property isn't automatically cleared, so reading this property when a function hasn't returned an 
    ''' error will retain the last error that occured whenever that function was run in the past. A good way to check if a function 
    ''' returned an error, is if that function returned Null (Nothing in VB.NET). Only read this property if the called function 
    ''' returns a fault value e.g. "If returnValue Is Nothing Then ... Else ... End If".</remarks>
    Public ReadOnly Property LastError() As String
        Get
            Return Me._lastError
        End Get
    End Property
    Private _name As String = ""
    Private _nameOsFriendly As String = ""
    ''' <summary>
    ''' The name for the comic synonymous with the comic's file name (Name.xml) in the Definitions directory.
    ''' </summary>
    ''' <remarks>The naming convention for comic definitions is to use the comic's name in lower case. For example, a comic called 
    ''' The Dilbert Zone would be saved as thedilbertzone.xml in the Definitions directory.</remarks>
    <Description("The name of the comic. This shouldn't be changed after the comic definition has been distributed as the Favourites and Version Checking systems use it for IDing comics."), DefaultValue(""), Browsable(True), Category("Information"), XmlAttribute()> _
    Public Property Name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = value
            ' NameOsFriendly is recomputed on every set, so the two values never differ.
            Me._nameOsFriendly = Utility.File.ValidateFileName(value)
        End Set
    End Property
    ''' <summary>The name modified so that it can be used as a valid filename.</summary>
    <DefaultValue(""), Description("The filename-friendly name of the comic. This is the same as Name, but with any file-system invalid characters removed."), Browsable(False), Category("Information"), XmlIgnore()> _
    Public ReadOnly Property NameOsFriendly() As String
        Get
            Return Me._nameOsFriendly
        End Get
    End Property
    Private _version As String = ""
    ''' <summary>Contains the comic image's URL which is used as a version identifier for checking if new versions are available.</summary>
    ''' <remarks>Note that this property is linked to the version database; setting it also updates the comic's entry in the version database.</remarks>
    <Description("Contains the comic image's URL which is used as a version identifier for checking if new versions are available."), DefaultValue(""), Browsable(True), Category("Metadata"), XmlIgnore(), XmlAttribute()> _
    Public Property Version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value

            ' Parent must be assigned before this setter runs, because the database lookup goes
            ' through it.
            Dim currentVersion As Version = Me.Parent.GetVersionByName(Me._name)

            ' When the version database has no entry for this name, only the local field changes.
            If Not currentVersion Is Nothing Then currentVersion.ComicVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Defines the comparer used to determine whether a comic has a new version. You use this option due to some sites changing their 
    ''' basename (the first path in the URL):
    ''' Full compares the complete URL path and query after replacing invalid characters with a hyphen.
    ''' </summary>
    ''' <remarks>This option needs to be set to Full as most sites have a date in the path e.g. www.comicsite.com/20021015.gif. In the 
    ''' event that a site uses a timestamp as the image name only, you need to use LastFragment. Note that you shouldn't need to use the 
    ''' LastFragment option, instead, you should use a regular expression on the comic definition to match a relevant part of the URL 
    ''' for the latest comic.
    ''' LastFragment uses only the file name in the URL's string e.g. for www.comicsite.com/comics/20030415.gif, only 
    ''' "20030415" is compared.</remarks>
    <DefaultValue(GetType(VellaZa.Libraries.Comic.VersionMode), "Full"), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property VersionMode() As VersionMode = VersionMode.Full
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property Notes() As String = ""
    <DefaultValue("Miscellaneous"), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property Genre() As String = "Miscellaneous"
    ''' <summary>The publisher's website URL for the comic. Note that this isn't the URL to the comic's page, but whoever publishes the comic.</summary>
    <Description("The publisher's website URL for the comic. Note that this isn't the URL to the comic's page, but whoever publishes the comic."), DefaultValue(""), Browsable(True), Category("Information"), XmlAttribute()> _
    Public Property PublisherUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property FirstComicUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property FirstRedirectUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property FirstRedirectUrlIndex() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property PreviousComicUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property PreviousRedirectUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property PreviousRedirectUrlIndex() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property NextComicUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property NextRedirectUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property NextRedirectUrlIndex() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property LastComicUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property LastRedirectUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property LastRedirectUrlIndex() As String = ""
    ''' <summary>LatestComicUrl contains the URL for the comic's webpage e.g. http://www.dilbert.com</summary>
    ''' <remarks>This is the comic webpage that VellaZa.Comic will search for comic image matches (per the comic definition), these matches 
    ''' provide a way to access the latest comic image. Therefore, you will usually use the latest comic's webpage as LatestComicUrl.</remarks>
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property LatestComicUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property RedirectUrl() As String = ""
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property RedirectUrlIndex() As String = ""
    ''' <summary>The age rating for the comic.</summary>
    <Description("The age rating for the comic."), Browsable(True), Category("Information"), XmlAttribute()> _
    Public Property Rating() As Rating = Rating.Everyone
    ''' <summary>The number of paths stripped from the end of the page's URL before relative image links are resolved against it.</summary>
    <DefaultValue(0), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property GoUpPath() As Integer = 0
#End Region

    ''' <summary>Gets or sets the value stored in the title of the comic image.</summary>
    ''' <remarks>The title is displayed as a tooltip when you hover your mouse over the comic image.</remarks>
    <DefaultValue(GetType(AltText), "None"), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property AltText() As AltText = AltText.None
    ''' <remarks>Uselful for sites that don't block the DoubleClick banner ads! Separate each string using the ; character.</remarks>
    <DefaultValue(""), Browsable(True), Category(""), Description(""), XmlAttribute()> _
    Public Property IgnoreImages() As String = ""
    ''' <remarks>Useful for use when a site has a weird URL scheme that is easier to strip invalid characters from.
    '''      Separate each value by using the ; character.</remarks>
    <Description(""), DefaultValue(""), Browsable(True), Category(""), XmlAttribute()> _
    Public Property StripStrings() As String = ""
    ''' <summary>ComicImage contains a regular expression pattern that matches the relevant part of the page Definition.LatestComicUrl</summary>
    ''' <remarks>A comic definition's ComicImage is used to find a matched comic image URL from a web document defined by the LatestComicUrl. 
    ''' VellaZa.Comic will check each image URL within the webpage, if the URL matches the ComicImage pattern, then it knows the matched URL 
    ''' is a comic image.</remarks>
    <Description(""), DefaultValue(""), Browsable(True), Category(""), XmlAttribute()> _
    Public Property ComicImage() As String = ""
    <Description(""), DefaultValue(""), Browsable(True), Category(""), XmlAttribute()> _
    Public Property ComicImageIndex() As String = ""
    Private _isFavourite As Boolean
    ''' <summary>This is regarded as a property, but only because it can be worked with like one.</summary>
    <Browsable(True), Category(""), DefaultValue(False), Description(""), XmlIgnore()> _
    Public Property IsFavourite() As Boolean
        Get
            Return Me._isFavourite
        End Get
        Set(ByVal value As Boolean)
            Me._isFavourite = value

            ' Same rules as the Version setter: Parent must be set, and a name missing from the
            ' version database changes only the local flag.
            Dim currentVersion As Version = Me.Parent.GetVersionByName(Me._name)

            If Not currentVersion Is Nothing Then currentVersion.IsFavourite = value
        End Set
    End Property
    <DefaultValue(False), Description(""), Browsable(True), Category(""), XmlIgnore()> _
    Public Property IsCustom() As Boolean = False
    <Browsable(True), Category(""), DefaultValue(False), Description(""), XmlIgnore()> _
    Public Property IsNew() As Boolean = False
    <Browsable(True), Category(""), DefaultValue(False), Description(""), XmlIgnore()> _
    Public Property IsDownloadedNew() As Boolean = False
    Private _lastUpdateCheck As Date = Date.MinValue
    ''' <remarks>If the cache duration is set (more than 0 in value), then use of the comic definition within a period of time 
    ''' equal to or less than the cache duration since the last check will result in no update check happening.</remarks>
    <Description(""), XmlIgnore(), Category(""), Browsable(True)> _
    Public ReadOnly Property LastUpdateCheck() As Date
        Get
            Return Me._lastUpdateCheck
        End Get
    End Property
    <DefaultValue(""), Browsable(True), Description(""), Category(""), XmlIgnore()> _
    Public Property AlreadyExists() As Boolean = False
    ''' <remarks>Set when the LastUpdateCheck falls within the cache duration. When true, no update check occurs. 
    ''' When false it means the cache duration has been reached, and an update check will occur.</remarks>
    <Browsable(True), Description(""), DefaultValue(False), Category(""), XmlIgnore()> _
    Public Property WithinCacheTimeout() As Boolean = False
    ''' <summary>Used to retrieve data from the comic definition to override the base definition's value.</summary>
    ''' <remarks>The most common use is to set the name of a sub-comic from a parent definition that contains multiple comics.</remarks>
    <DefaultValue(""), Description(""), Category(""), Browsable(True), XmlAttribute()> _
    Public Property Data() As String = ""
#Region "Methods"
    ''' <remarks>This constructor is for use by the XMLSerializer</remarks>
    Public Sub New()
    End Sub
    ''' <remarks>This constructor is the one you use to create a new comic definition by scripting using a PreGenerateDefinition.</remarks>
    Public Sub New(ByVal name As String, ByVal publisherUrl As String, ByVal latestComicUrl As String, _
                   ByVal rating As Rating, ByVal comicRegularExpression As String)
        ' Assigned through the property so that NameOsFriendly is filled too. Parent stays Nothing
        ' until the owner sets it.
        Me.Name = name
        Me.PublisherUrl = publisherUrl
        Me.LatestComicUrl = latestComicUrl
        Me.Rating = rating
        Me.ComicImage = comicRegularExpression
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' Never returns False: a missing Parent throws instead, so callers that test the result only
    ''' ever pass through.
    ''' </summary>
    Private Function IsParentValid() As Boolean
        If Parent Is Nothing Then
            Throw New Exception("The Parent property for the " & Name & " comic is null (Nothing in Visual Basic). The Parent property needs to be set to the parent Comic object when the definition is added to its database definitions.")
        End If
        Return True
    End Function
    ''' <summary>Checks if a comic update is available with the comic definition. If available, sets the IsNew property to true.</summary>
    ''' <remarks>When this function is called, the parent Comics object raises its checking-for-update started event, and once the check 
    ''' is completed, its checking-for-update finished event.</remarks>
    ''' <param name="parentComics">The Comics object that owns the comic definition. An ArgumentException is 
    ''' thrown if the parentComics argument is Null (Nothing in VB.NET).</param>
    Public Sub CheckForUpdate(ByRef parentComics As Comics)
        Dim currentVersion As Version
        Dim thisVersion As String
        Dim comicItem As ComicItem

        If parentComics Is Nothing Then
            Throw New ArgumentException("Argument is null (Nothing in VB). This parameter needs to be the Comics object that owns this comic definition.", "parentComics")
        End If

        ' The started event fires before the lookup. The finished event at the end fires on every
        ' path that does not throw.
        parentComics.RaiseEventCheckingForUpdatedStarted(Me)

        currentVersion = parentComics.GetVersionByName(Me._name)
        ' Check if the comic hasn't been downloaded and added to favourites
        If currentVersion Is Nothing Then
            currentVersion = New Version(Me._name)
        End If

        ' GetComicLatestUrl reads settings and logs through Me.Parent, not parentComics, so Parent
        ' must be set as well. Inside the cache window it returns Nothing, and IsNew is left as it
        ' was.
        comicItem = Me.GetComicLatestUrl

        If Not comicItem Is Nothing Then
            If Not comicItem.ImageUrl Is Nothing Then
                thisVersion = Me.ProcessImageUrlForVersioning(comicItem.ImageUrl)

                ' The backing field is set, not the Version property, so the version database is
                ' not changed here. The stored version still holds the last read comic for the
                ' comparison below.
                Me._version = thisVersion

                If Not thisVersion Is Nothing Then
                    If thisVersion.Length > 0 Then
                        If thisVersion <> currentVersion.ComicVersion Then
                            ' IsNew is only ever raised here; MarkAsRead is what clears it.
                            Me._isNew = True
                        End If
                    End If
                End If
            End If
        End If

        parentComics.RaiseEventCheckingForUpdatedFinished(Me)
    End Sub
    ''' <summary>
    ''' Extracts the latest comic URL for the comic definition and returns its value.
    ''' </summary>
    ''' <remarks>Use this function versus using the Definition.LatestComicUrl property if any redirection has been defined in the 
    ''' comic definition via the RedirectUrl and RedirectUrlIndex properties. The ComicItem's DownloadedFile property won't be set.
    ''' If the last check was performed within the cache duration, no check is made and Nothing is returned.
    ''' </remarks>
    ''' <returns>
    ''' The latest comic as a ComicItem, or Nothing if it couldn't be found.
    ''' </returns>
    Public Function GetComicLatestUrl() As Definition.ComicItem
        Dim returnComicItem As Definition.ComicItem
        Dim comicItems As List(Of Definition.ComicItem)
        Dim match As System.Text.RegularExpressions.Match
        Dim searchComicItems As List(Of Definition.ComicItem)
        Dim timeSpan As TimeSpan
        Dim redirectUrlPages As List(Of String)
        Dim redirectUrlPage As String
        Dim useUrl As String

        ' Only Nothing is stopped here. An empty LatestComicUrl reaches GetDocumentImages, which
        ' returns Nothing, and ends in the "No images" failure below.
        useUrl = Me._latestComicUrl
#Region "Pre-Checks"
        If useUrl Is Nothing Then
            ' Resetting to Date.MinValue makes the next call skip the cache check.
            Me._lastUpdateCheck = Nothing
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "The comic does not appear to have a ComicUrl associated with it.")
            Return Nothing
        End If

        ' CacheDuration is in seconds and only applies after a successful check. Date.MinValue,
        ' which is what Nothing gives a Date, means no check yet. With CacheDuration 300 and a
        ' check 120 seconds ago, this method returns Nothing.
        If Me.Parent.Settings.CacheDuration > 0 AndAlso Not Me._lastUpdateCheck = Nothing Then
            timeSpan = Date.Now - Me._lastUpdateCheck

            If timeSpan.TotalSeconds <= Me.Parent.Settings.CacheDuration Then
                ' A cached Nothing looks like a failed lookup, so callers read WithinCacheTimeout
                ' to tell the two apart.
                Me.WithinCacheTimeout = True
                Me.Parent.RaiseEvent_DebugLog(LogType.Information, Me, "Cache duration is " & Me.Parent.Settings.CacheDuration.ToString & _
                                             " and the last check was performed " & timeSpan.TotalSeconds.ToString & " seconds ago. Aborting.")

                Return Nothing
            End If
        End If

        ' Cleared before any network work so that a failure below does not look cached.
        Me.WithinCacheTimeout = False
#End Region
        ' Has redirect url been set? If so, search the page for it.
        If Me._redirectUrl.Length > 0 Then
            If Me._redirectUrlIndex.Length = 0 Then
                redirectUrlPage = Me.GetRedirectUrlPage()
                If Not redirectUrlPage Is Nothing Then
                    useUrl = redirectUrlPage
                End If
            Else
                redirectUrlPages = Me.GetRedirectUrlPages()

                Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrls, redirectUrlPages)

                If Not redirectUrlPages Is Nothing Then
                    If redirectUrlPages.Count > 0 Then
                        ' Val reads the leading number and gives 0 for text, so "first" and "last"
                        ' yield 0 here and "2" yields 2. Negative values are clamped to 0.
                        Dim intIndex As Integer = Val(Me._redirectUrlIndex)

                        If intIndex < 0 Then intIndex = 0

                        Select Case Me._redirectUrlIndex.ToLower
                            Case "first", "0"
                                useUrl = redirectUrlPages(0)
                            Case "last"
                                useUrl = redirectUrlPages(redirectUrlPages.Count - 1)
                            ' An index past the last match leaves useUrl at LatestComicUrl: "5"
                            ' with three matches falls back to the latest page.
                            Case Else
                                If intIndex <= redirectUrlPages.Count - 1 Then
                                    useUrl = redirectUrlPages(intIndex)
                                End If
                        End Select

                        ' The logged index is 0 for "first" and "last", even when the last entry
                        ' was used.
                        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrlsMatch, "[" & intIndex.ToString & "]: " & useUrl)
                    End If
                End If
            End If

            ' With an empty ComicImage, a redirect target that is itself an image is returned
            ' without being fetched. Otherwise the empty pattern matches every URL, and the first
            ' collected image is chosen.
            If Me._comicImage.Length = 0 Then
                If Utility.Imaging.IsSupportedImage(useUrl) Then
                    ' Doesn't need anymore pre-processing, therefore just return that
                    Me._lastUpdateCheck = Date.Now
                    Return New ComicItem(useUrl)
                End If
            End If
        End If

        comicItems = Me.GetDocumentImages(useUrl)

        If Not comicItems Is Nothing AndAlso comicItems.Count > 0 Then
            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFiles, comicItems)

            searchComicItems = New List(Of ComicItem)

            For Each comicItem As Definition.ComicItem In comicItems
                ' An invalid ComicImage pattern makes Regex.Match throw ArgumentException, which
                ' this method does not catch.
                match = System.Text.RegularExpressions.Regex.Match(comicItem.ImageUrl, Me._comicImage, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If match.Success Then
                    ' With no ComicImageIndex the first match in document order wins and the loop
                    ' stops.
                    If Me._comicImageIndex.Length = 0 Then
                        ' Select comicItem
                        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFilesMatch, comicItem)

                        Me._lastUpdateCheck = Date.Now
                        comicItem.DownloadedFrom = useUrl
                        returnComicItem = comicItem
                        GoTo eFunction
                    Else
                        ' Search by ComicImageIndex value
                        searchComicItems.Add(comicItem)
                    End If
                End If
            Next comicItem

            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFilesMatches, searchComicItems)

            If searchComicItems.Count > 0 AndAlso Not searchComicItems Is Nothing Then
                If searchComicItems.Count > 0 Then
                    ' "first", "last" or a number from 0 selects a match here; Val gives 0 for the
                    ' words. A negative number, or one past the last match, falls through to the
                    ' failure path below.
                    If Val(Me._comicImageIndex) >= 0 Then
                        Dim intIndex As Integer = Val(Me._comicImageIndex)
                        Dim selected As Definition.ComicItem = Nothing

                        If intIndex < 0 Then intIndex = 0

                        Select Case Me._comicImageIndex.ToLower
                            Case "first"
                                selected = searchComicItems(0)
                            Case "last"
                                selected = searchComicItems(searchComicItems.Count - 1)
                            Case Else
                                If intIndex <= searchComicItems.Count - 1 Then
                                    selected = searchComicItems(intIndex)
                                End If
                        End Select

                        If selected IsNot Nothing Then
                            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFilesMatch, selected)

                            selected.DownloadedFrom = useUrl

                            Me._lastUpdateCheck = Date.Now
                            Return selected
                        End If
                    End If
                End If
            End If
            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFiles, New List(Of ComicItem))
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Definition.GetComicLatestUrl: No ComicImage regex matches were found within " & useUrl)
            ' A failed lookup clears the check time, so the next call is not held back by the
            ' cache.
            Me._lastUpdateCheck = Nothing
            Return Nothing
        Else
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Definition.GetComicLatestUrl: No images were found within " & useUrl)
            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.ImageFiles, New List(Of ComicItem))

            Me._lastUpdateCheck = Nothing
            Return Nothing
        End If
eFunction:
        Return returnComicItem
    End Function
    ''' <summary>Extracts the latest comic URL for the comic definition, then downloads the comic image file and saves it to disk.</summary>
    ''' <remarks>A filename is generated based on the comic definition's name and the comic's version. If a local comic of the same 
    ''' version already exists on disk, the comic isn't downloaded again.
    ''' 
    ''' If a ComicItem object is passed along with the function's call, GetComicLatestUrl isn't called and the comic isn't marked 
    ''' as read after the download.
    ''' </remarks>
    ''' <param name="downloadFileInfoCallBack">The callbacks that receive the download's progress.</param>
    ''' <param name="destinationPath">The destination path where the newly downloaded comic image is saved to. If this argument 
    ''' is Nothing, the current user's temporary folder is selected (path created if needed).</param>
    ''' <param name="comicItem">A ComicItem object as returned by the GetComicLatestUrl function.</param>
    ''' <returns>A ComicItem that represents the downloaded comic image's URL and the file.</returns>
    Public Function Download(ByVal downloadFileInfoCallBack As DownloadFileInfo, ByVal destinationPath As String, Optional ByVal comicItem As ComicItem = Nothing) As Definition.ComicItem
        Dim comicLatestUrl As Definition.ComicItem
        Dim versionPath As String

        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.Started, Me)

        If Not Me.IsParentValid Then Return Nothing

        If comicItem Is Nothing Then
            comicLatestUrl = Me.GetComicLatestUrl()
        Else
            comicLatestUrl = comicItem
        End If

        If comicLatestUrl Is Nothing Then
            Return Nothing
        Else
            ' The temp-folder default is applied only once a comic has been found.
            If destinationPath Is Nothing Then destinationPath = IO.Path.GetTempPath()
        End If

        versionPath = Me.ProcessImageUrlForVersioning(comicLatestUrl.ImageUrl)

        ' The file name is the lower-cased name without spaces, a dash, then the version string.
        ' For "The Zone" the prefix is "thezone-" before ValidateFileName.
        Dim fileNamePrefix As String = Utility.File.ValidateFileName(Me._name.Replace(" ", "").ToLower) & "-"

        versionPath = fileNamePrefix & versionPath
        versionPath = IO.Path.Combine(destinationPath, versionPath)
        versionPath = IO.Path.ChangeExtension(versionPath, Utility.Imaging.GetImageFormatExtension(versionPath))

        ' Check if file actually exists (perhaps version db is corrupt)
        If Utility.File.Exists(versionPath) Then
            comicLatestUrl.DownloadedFile = versionPath
            Me.AlreadyExists = True

            Me.Parent.RaiseEvent_DebugLog(LogType.Information, Me, "Already exists on disk: " & comicLatestUrl.ImageUrl)

            Return comicLatestUrl
        End If

        ' The folder is created only when a download is actually going to happen.
        If Not Utility.Path.Exists(destinationPath) Then Utility.Path.Create(destinationPath)

        ' The download region
        comicLatestUrl.DownloadedFile = versionPath

        Me.Parent.RaiseEvent_DebugLog(LogType.Information, Me, "Downloading: " & comicLatestUrl.ImageUrl)

        ' No flags are passed, so the referer, timeout and pipelining come from the parent's
        ' settings. Error text lands in LastError, and the item is still returned on failure.
        If Me.DownloadFileWithProgress(New System.Uri(comicLatestUrl.ImageUrl), comicLatestUrl.DownloadedFile, downloadFileInfoCallBack, , Me._lastError) Then
            comicLatestUrl.Image = Utility.Imaging.LoadImage(comicLatestUrl.DownloadedFile, Me)

            ' Read state and version change only when Download looked up the latest comic itself.
            ' A passed-in item, such as a previous or next strip, leaves them alone, and
            ' MarkAsRead runs only if the file loaded as an image.
            If comicItem Is Nothing Then
                ' Set through the backing field, so the version database entry is not updated
                ' here.
                Me._version = Me.ProcessImageUrlForVersioning(comicLatestUrl.ImageUrl)
                If Not comicLatestUrl.Image Is Nothing Then
                    Me.MarkAsRead()
                End If
            End If

            ' The returned item still names the deleted file.
            If Me.Parent.Settings.DeleteImageAfterDownload Then
                Utility.File.Delete(comicLatestUrl.DownloadedFile, False)
            Else
                Dim originalFilename As String
                Dim outputFilename As String

                originalFilename = comicLatestUrl.DownloadedFile

                If originalFilename.Contains(".") Then originalFilename &= ".jpg"

                outputFilename = IO.Path.ChangeExtension(originalFilename, Utility.Imaging.GetImageFormatExtension(comicLatestUrl.DownloadedFile))

                ' If the target name already exists the file stays where it is, and DownloadedFile
                ' keeps the old path.
                If Not Utility.File.Exists(outputFilename) Then
                    IO.File.Move(comicLatestUrl.DownloadedFile, outputFilename)
                    comicLatestUrl.DownloadedFile = outputFilename
                End If
            End If
        End If

        Return comicLatestUrl
    End Function
    ''' <summary>
    ''' Extracts the previous comic for the comic definition from the specified source page, or from the comic definition's 
    ''' LatestComicUrl if no source page is specified. If the previous comic can't be found or is invalid, Nothing is returned.
    ''' 
    ''' Use this function versus using the Definition.PreviousComicUrl property if any redirection has been defined in the comic 
    ''' definition via the PreviousRedirectUrl and PreviousRedirectUrlIndex properties. The ComicItem's DownloadedFile property 
    ''' won't be set.
    ''' </summary>
    ''' <param name="sourcePage">A page that contains a link to the previous comic URL.</param>
    Public Function GetPreviousComicUrl(Optional ByVal sourcePage As String = Nothing) As Definition.ComicItem
        Dim returnComicItem As Definition.ComicItem
        Dim comicItems As List(Of Definition.ComicItem)
        Dim match As System.Text.RegularExpressions.Match
        Dim searchComicItems As List(Of Definition.ComicItem)
        Dim redirectUrlPage As String
        Dim redirectUrlPages As List(Of String)
        Dim useUrl As String
        ' If we have a sourcePage (next or previous page) assigned, then use that address
        ' otherwise use Me._latestComicUrl
        useUrl = Me._latestComicUrl

        ' A given sourcePage replaces LatestComicUrl and is also the page searched for the
        ' redirect link. Unlike GetComicLatestUrl, stepping to another strip neither checks nor
        ' records the cache time.
        If Not sourcePage Is Nothing Then useUrl = sourcePage

        If useUrl Is Nothing Then
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "The comic does not appear to have a comic Url associated with it.")
            Return Nothing
        End If
        ' Has redirect url been set? If so, search the page for it.
        If Me._previousRedirectUrl.Length > 0 Then
            If Me._previousRedirectUrlIndex.Length = 0 Then
                redirectUrlPage = Me.GetPreviousRedirectUrlPage(sourcePage)
                If Not redirectUrlPage Is Nothing Then
                    useUrl = redirectUrlPage
                End If
            Else
                redirectUrlPages = Me.GetPreviousRedirectUrlPages(sourcePage)

                If Not redirectUrlPages Is Nothing Then
                    If redirectUrlPages.Count > 0 Then
                        Dim intIndex As Integer = Val(Me._previousRedirectUrlIndex)

                        If intIndex < 0 Then intIndex = 0

                        Select Case Me._previousRedirectUrlIndex.ToLower
                            Case "first", "0"
                                useUrl = redirectUrlPages(0)
                            Case "last"
                                useUrl = redirectUrlPages(redirectUrlPages.Count - 1)
                            Case Else
                                If intIndex <= redirectUrlPages.Count - 1 Then
                                    useUrl = redirectUrlPages(intIndex)
                                End If
                        End Select

                    End If
                End If
            End If

            If Me._comicImage.Length = 0 Then
                If Utility.Imaging.IsSupportedImage(useUrl) Then
                    ' Doesn't need anymore pre-processing, therefore just return that
                    Return New ComicItem(useUrl)
                End If
            End If
        End If

        comicItems = Me.GetDocumentImages(useUrl)

        ' Nothing is returned without a log entry when the page yields no images.
        If comicItems Is Nothing OrElse comicItems.Count = 0 Then Return Nothing

        searchComicItems = New List(Of ComicItem)

        ' Any exception while matching, such as an invalid ComicImage pattern, yields Nothing
        ' here.
        Try
            For Each comicItem As Definition.ComicItem In comicItems
                match = System.Text.RegularExpressions.Regex.Match(comicItem.ImageUrl, Me._comicImage, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If match.Success Then
                    If Me._comicImageIndex.Length = 0 Then
                        comicItem.DownloadedFrom = useUrl
                        returnComicItem = comicItem
                        GoTo eFunction
                    Else
                        ' Search by ComicImageIndex value
                        searchComicItems.Add(comicItem)
                    End If
                End If
            Next comicItem
        Catch ex As Exception
            Return Nothing
        End Try

        If searchComicItems.Count > 0 AndAlso Not searchComicItems Is Nothing Then
            If searchComicItems.Count > 0 Then
                If Val(Me._comicImageIndex) >= 0 Then
                    Dim intIndex As Integer = Val(Me._comicImageIndex)
                    Dim selected As Definition.ComicItem = Nothing

                    If intIndex < 0 Then intIndex = 0

                    Select Case Me._comicImageIndex.ToLower
                        Case "first"
                            selected = searchComicItems(0)
                        Case "last"
                            selected = searchComicItems(searchComicItems.Count - 1)
                        Case Else
                            If intIndex <= searchComicItems.Count - 1 Then
                                selected = searchComicItems(intIndex)
                            End If
                    End Select

                    If selected Is Nothing Then Return Nothing
                    selected.DownloadedFrom = useUrl
                    Return selected
                End If
            End If
        End If
eFunction:
        Return returnComicItem
    End Function
    ''' <summary>
    ''' Extracts the next comic for the comic definition from the specified source page, or from the comic definition's 
    ''' LatestComicUrl if no source page is specified. If the next comic can't be found or is invalid, Nothing is returned.
    ''' 
    ''' Use this function versus using the Definition.NextComicUrl property if any redirection has been defined in the comic 
    ''' definition via the NextRedirectUrl and NextRedirectUrlIndex properties. The ComicItem's DownloadedFile property 
    ''' won't be set.
    ''' </summary>
    ''' <param name="sourcePage">A page that contains a link to the next comic URL.</param>
    Public Function GetNextComicUrl(Optional ByVal sourcePage As String = Nothing) As Definition.ComicItem
        Dim returnComicItem As Definition.ComicItem
        Dim comicItems As List(Of Definition.ComicItem)
        Dim match As System.Text.RegularExpressions.Match
        Dim searchComicItems As List(Of Definition.ComicItem)
        Dim redirectUrlPage As String
        Dim redirectUrlPages As List(Of String)
        Dim useUrl As String
        ' If we have a sourcePage (next or previous page) assigned, then use that address
        ' otherwise use Me._latestComicUrl
        useUrl = Me._latestComicUrl

        ' Same rules as GetPreviousComicUrl, except that the match loop below has no Try, so an
        ' invalid ComicImage pattern throws to the caller.
        If Not sourcePage Is Nothing Then useUrl = sourcePage

        If useUrl Is Nothing Then
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "The comic does not appear to have a comic Url associated with it.")
            Return Nothing
        End If
        ' Has redirect url been set? If so, search the page for it.
        If Me._nextRedirectUrl.Length > 0 Then
            If Me._nextRedirectUrlIndex.Length = 0 Then
                redirectUrlPage = Me.GetNextRedirectUrlPage(sourcePage)
                If Not redirectUrlPage Is Nothing Then
                    useUrl = redirectUrlPage
                End If
            Else
                redirectUrlPages = Me.GetNextRedirectUrlPages(sourcePage)

                If Not redirectUrlPages Is Nothing Then
                    If redirectUrlPages.Count > 0 Then
                        Dim intIndex As Integer = Val(Me._nextRedirectUrlIndex)

                        If intIndex < 0 Then intIndex = 0

                        Select Case Me._nextRedirectUrlIndex.ToLower
                            Case "first", "0"
                                useUrl = redirectUrlPages(0)
                            Case "last"
                                useUrl = redirectUrlPages(redirectUrlPages.Count - 1)
                            Case Else
                                If intIndex <= redirectUrlPages.Count - 1 Then
                                    useUrl = redirectUrlPages(intIndex)
                                End If
                        End Select

                    End If
                End If
            End If

            If Me._comicImage.Length = 0 Then
                If Utility.Imaging.IsSupportedImage(useUrl) Then
                    ' Doesn't need anymore pre-processing, therefore just return that
                    Return New ComicItem(useUrl)
                End If
            End If
        End If

        comicItems = Me.GetDocumentImages(useUrl)

        If comicItems Is Nothing OrElse comicItems.Count = 0 Then Return Nothing

        searchComicItems = New List(Of ComicItem)

        For Each comicItem As Definition.ComicItem In comicItems
            match = System.Text.RegularExpressions.Regex.Match(comicItem.ImageUrl, Me._comicImage, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If match.Success Then
                If Me._comicImageIndex.Length = 0 Then
                    comicItem.DownloadedFrom = useUrl
                    returnComicItem = comicItem
                    GoTo eFunction
                Else
                    ' Search by ComicImageIndex value
                    searchComicItems.Add(comicItem)
                End If
            End If
        Next comicItem

        If searchComicItems.Count > 0 AndAlso Not searchComicItems Is Nothing Then
            If searchComicItems.Count > 0 Then
                If Val(Me._comicImageIndex) >= 0 Then
                    Dim intIndex As Integer = Val(Me._comicImageIndex)
                    Dim selected As Definition.ComicItem = Nothing

                    If intIndex < 0 Then intIndex = 0

                    Select Case Me._comicImageIndex.ToLower
                        Case "first"
                            selected = searchComicItems(0)
                        Case "last"
                            selected = searchComicItems(searchComicItems.Count - 1)
                        Case Else
                            If intIndex <= searchComicItems.Count - 1 Then
                                selected = searchComicItems(intIndex)
                            End If
                    End Select

                    If selected Is Nothing Then Return Nothing
                    selected.DownloadedFrom = useUrl
                    Return selected
                End If
            End If
        End If
eFunction:
        Return returnComicItem
    End Function
    ''' <summary>
    ''' Extracts the first redirect page in the comic definition's LatestComicUrl that matches the comic definition's RedirectUrl 
    ''' property. If the page doesn't contain a matching link, Nothing is returned.
    ''' </summary>
    ''' <returns>The redirect page to follow for the latest comic URL.</returns>
    Private Function GetRedirectUrlPage() As String
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match
        ' Get the latest page (index.php)
        documentLinks = Me.GetDocumentLinks(Me._latestComicUrl)

        If documentLinks Is Nothing Then
            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrl, New List(Of String))
            Return Nothing
        End If

        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrls, documentLinks)

        For Each link As String In documentLinks
            ' The link matches the comic definition's RedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._redirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then
                Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrlMatch, link)

                Return link
            End If
        Next link
        ' No matched link, therefore returns Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Extracts the redirect pages in the comic definition's LatestComicUrl that match the comic definition's RedirectUrl property. 
    ''' If the page doesn't contain a matching link, an empty list is returned.
    ''' </summary>
    ''' <returns>The redirect pages that match the RedirectUrl property.</returns>
    Private Function GetRedirectUrlPages() As List(Of String)
        Dim returnLinks As List(Of String)
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match

        returnLinks = New List(Of String)
        ' Get the latest page (index.php)
        documentLinks = Me.GetDocumentLinks(Me._latestComicUrl)

        If documentLinks Is Nothing Then
            Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrls, New List(Of String))
            ' An empty list is returned rather than Nothing; the caller checks Count.
            Return returnLinks
        End If

        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrls, documentLinks)

        For Each link As String In documentLinks
            ' The link matches the comic definition's RedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._redirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then returnLinks.Add(link)
        Next link

        Me.Parent.RaiseEvent_DeveloperLog(DevelopersLogType.RedirectUrlsMatches, returnLinks)

        Return returnLinks
    End Function
    ''' <summary>
    ''' Extracts the previous redirect page to follow for the specified page (if set) for the comic definition. If the specified 
    ''' page (previousPage argument) is set to Nothing (VB.NET) then the value of the comic definition's LatestComicUrl is 
    ''' used instead. If the specified page doesn't contain the previous redirect URL, Nothing is returned.
    ''' </summary>
    ''' <param name="previousPage">The specified page that contains a link to the previous redirect page required to download the comic image for the given comic definition.</param>
    ''' <returns>The previous redirect page to follow for the previous comic URL.</returns>
    Private Function GetPreviousRedirectUrlPage(Optional ByVal previousPage As String = Nothing) As String
        Dim usePreviousPage As String
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match
        ' If "previousPage" is filled with an address, use its value versus the Me._latestComicUrl
        usePreviousPage = Me._latestComicUrl
        If Not previousPage Is Nothing Then usePreviousPage = previousPage
        ' Get the latest page (index.php) or if previous page is set, get that one
        documentLinks = Me.GetDocumentLinks(usePreviousPage)

        If documentLinks Is Nothing Then Return Nothing

        For Each link As String In documentLinks
            ' The link matches the comic definition's PreviousRedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._previousRedirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then Return link
        Next link
        ' No matched link, therefore returns Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Extracts the previous redirect page(s) that match the comic definition's PreviousRedirectUrl property in the specified page 
    ''' (if set). If the specified page (sourcePage argument) is set to Nothing (VB.NET) then the value of the comic definition's 
    ''' LatestComicUrl is used instead. If the specified page doesn't contain a match, an empty list is returned.
    ''' </summary>
    ''' <param name="sourcePage">The specified page that contains links to the previous redirect page required to download the comic image for the given comic definition.</param>
    ''' <returns>The previous redirect pages that match.</returns>
    Private Function GetPreviousRedirectUrlPages(Optional ByVal sourcePage As String = Nothing) As List(Of String)
        Dim returnLinks As List(Of String)
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match
        ' If "sourcePage" is filled with an address, use its value versus the Me._latestComicUrl
        Dim usePreviousPage As String = Me._latestComicUrl
        If Not sourcePage Is Nothing Then usePreviousPage = sourcePage
        returnLinks = New List(Of String)
        ' Get the latest page (index.php) or if source page is set, get that one
        documentLinks = Me.GetDocumentLinks(usePreviousPage)

        If documentLinks Is Nothing Then Return returnLinks

        For Each link As String In documentLinks
            ' The link matches the comic definition's PreviousRedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._previousRedirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then returnLinks.Add(link)
        Next link

        Return returnLinks
    End Function
    ''' <summary>
    ''' Extracts the next redirect page to follow for the specified page (if set) for the comic definition. If the specified 
    ''' page (nextPage argument) is set to Nothing (VB.NET) then the value of the comic definition's LatestComicUrl is 
    ''' used instead. If the specified page doesn't contain the next redirect URL, Nothing is returned.
    ''' </summary>
    ''' <param name="nextPage">The specified page that contains a link to the next redirect page required to download the comic image for the given comic definition.</param>
    ''' <returns>The next redirect page to follow for the next comic URL.</returns>
    Private Function GetNextRedirectUrlPage(Optional ByVal nextPage As String = Nothing) As String
        Dim useNextPage As String
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match
        ' If "nextPage" is filled with an address, use its value versus the Me._latestComicUrl
        useNextPage = Me._latestComicUrl
        If Not nextPage Is Nothing Then useNextPage = nextPage
        ' Get the latest page (index.php) or if next page is set, get that one
        documentLinks = Me.GetDocumentLinks(useNextPage)

        If documentLinks Is Nothing Then Return Nothing

        For Each link As String In documentLinks
            ' The link matches the comic definition's NextRedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._nextRedirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then Return link
        Next link
        ' No matched link, therefore returns Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Extracts the next redirect page(s) that match the comic definition's NextRedirectUrl property in the specified page 
    ''' (if set). If the specified page (currentPage argument) is set to Nothing (VB.NET) then the value of the comic definition's 
    ''' LatestComicUrl is used instead. If the specified page doesn't contain a match, an empty list is returned.
    ''' </summary>
    ''' <param name="currentPage">The specified page that contains links to the next redirect page required to download the comic image for the given comic definition.</param>
    ''' <returns>The next redirect pages that match.</returns>
    Private Function GetNextRedirectUrlPages(Optional ByVal currentPage As String = Nothing) As List(Of String)
        Dim returnLinks As List(Of String)
        Dim useCurrentPage As String
        Dim documentLinks As List(Of String)
        Dim match As System.Text.RegularExpressions.Match
        ' If "currentPage" is filled with an address, use its value versus the Me._latestComicUrl
        useCurrentPage = Me._latestComicUrl
        If Not currentPage Is Nothing Then useCurrentPage = currentPage
        returnLinks = New List(Of String)
        ' Get the latest page (index.php) or if current page is set, get that one
        documentLinks = Me.GetDocumentLinks(useCurrentPage)

        If documentLinks Is Nothing Then Return returnLinks

        For Each link As String In documentLinks
            ' The link matches the comic definition's NextRedirectUrl property, therefore use the matched link.
            match = System.Text.RegularExpressions.Regex.Match(link, Me._nextRedirectUrl, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If match.Success Then returnLinks.Add(link)
        Next link

        Return returnLinks
    End Function
    ''' <summary>Extracts the image(s) contained with the URL source page <paramref name="url">url</paramref>, and puts them in a ComicItem object.</summary>
    ''' <param name="url">The source page that contains the image(s).</param>
    Private Function GetDocumentImages(ByVal url As String) As List(Of ComicItem)
        If url Is Nothing Then Return Nothing
        If url.Length = 0 Then Return Nothing

        Dim hwd As New HtmlAgilityPack.HtmlWeb
        ' Page fetches for images use the configured buffer size, while GetDocumentLinks keeps
        ' HtmlWeb's default.
        hwd.StreamBufferSize = Me.Parent.Settings.NetworkReadBuffer

        Dim hdoc As HtmlAgilityPack.HtmlDocument

        Try
            hdoc = hwd.Load(url)
        Catch ex As Exception
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Definition.GetDocumentImages.hw.Load: " & ex.Message & "; " & url)
            ' A load failure is logged and turned into Nothing, so callers end on their "no
            ' images" path instead of throwing.
            Return Nothing
        End Try

        Dim imageItems As New List(Of ComicItem)
        ' Every element with a src attribute is collected, not only img, so script and frame
        ' sources also reach the ComicImage filter. The pattern has to tell the strip apart from
        ' them.
        Dim nodeList As HtmlAgilityPack.HtmlNodeCollection = hdoc.DocumentNode.SelectNodes("//*[@src]")

        If nodeList IsNot Nothing Then
            For Each node As HtmlAgilityPack.HtmlNode In nodeList
                Me.ParseLink(node, "src", url, imageItems)
            Next

            ' An empty list (every src was ignored) and Nothing (no src at all) are both possible
            ' results, and callers check for both.
            Return imageItems
        Else
            ' If no images were found in the web document, just return Nothing.
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Definition.GetDocumentImages: No images were matched within " & url)
            Return Nothing
        End If
    End Function
    ''' <summary>Extracts the links in the source <paramref name="url">url</paramref>, and puts them in a list for a return value.</summary>
    ''' <param name="url">The source HTML document or page that contains the links to be extracted from.</param>
    Private Function GetDocumentLinks(ByVal url As String) As List(Of String)
        Dim hwd As New HtmlAgilityPack.HtmlWeb
        Dim hdoc As HtmlAgilityPack.HtmlDocument

        Try
            hdoc = hwd.Load(url)
        Catch ex As Exception
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Definition.GetDocumentLinks.hw.Load: " & ex.Message & "; " & url)
            Return Nothing
        End Try

        Dim links As New List(Of String)
        Dim nodeList As HtmlAgilityPack.HtmlNodeCollection = hdoc.DocumentNode.SelectNodes("//*[@href]")

        If nodeList IsNot Nothing Then
            For Each node As HtmlAgilityPack.HtmlNode In nodeList
                Me.ParseDocumentLink(node, "href", url, links)
            Next

            Return links
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>Checks a HtmlAgilityPack.HtmlNode that contains an URL as per the defined name, and adds it to the list of links(List(Of ComicItem) in the <paramref name="links">links</paramref> argument. Also make sure the link is complied with the RFC, and contains the scheme and the protocol portions if a relative path is found in the URL.</summary>
    ''' <param name="node">The HTML node to be checked and added to the links list.</param>
    ''' <param name="name">The attribute name to check for the URL in.</param>
    ''' <param name="url">The current HTML source page used for constructing a compliant link.</param>
    ''' <param name="links">The list of links to add the node to.</param>
    Private Sub ParseLink(ByVal node As HtmlAgilityPack.HtmlNode, ByVal name As String, ByVal url As String, ByRef links As List(Of ComicItem))
        Dim href As HtmlAgilityPack.HtmlAttribute = node.Attributes(name)

        If href Is Nothing Then Exit Sub
        If name = "href" AndAlso node.Name = "link" Then Exit Sub

        ' GoUpPath removes that many trailing segments from the page URL before relative links are
        ' resolved; 0 leaves the URL as it is.
        If Me.GoUpPath > 0 Then
            Dim currentPath As String

            For i As Integer = 1 To Me.GoUpPath
                currentPath = Utility.Path.GetLastPath(url)

                If Not currentPath Is Nothing Then
                    If currentPath.Length > 0 Then
                        url = url.Replace(currentPath, "")

                        ' Dropping a segment can leave a double slash at the end, which is cut
                        ' back to a single one.
                        If url.EndsWith("//") Then url = url.Substring(0, url.Length - 1)
                    End If
                End If
            Next i
        End If

        Dim pageUri As New Uri(url)

        If pageUri.Query.Length > 0 Then url = url.Replace(pageUri.Query, "")

        If url.LastIndexOf("/"c) > 10 Then
            Select Case True
                Case url.Substring(url.Length - 4, 1) = "." Or url.Substring(url.Length - 5, 1) = "." Or url.Substring(url.Length - 6, 1) = "."
                    url = url.Substring(0, url.LastIndexOf("/"c) + 1)
            End Select
        End If

        Dim item As New ComicItem()

        ' TitleText stays empty when AltText is None or the chosen attribute is missing from the
        ' element.
        Select Case Me.AltText
            Case AltText.Alt
                Dim attribute As HtmlAgilityPack.HtmlAttribute = node.Attributes("alt")

                If Not attribute Is Nothing Then item.TitleText = attribute.Value
            Case AltText.Title
                Dim attribute As HtmlAgilityPack.HtmlAttribute = node.Attributes("title")

                If Not attribute Is Nothing Then item.TitleText = attribute.Value
        End Select
        ' A workaround for sites where relative URL paths start with "./" instead of "/". 
        ' If detected, the first period (the dot) is stripped out.
        Dim path As String = href.Value

        ' After the dot is dropped the path starts with "/", so the branch below resolves it from
        ' the host root, not from the page folder.
        If path.StartsWith("./") Then path = path.Substring(1)

        If href.Value.StartsWith("mailto:") Then Exit Sub

        If pageUri.Query.Length > 0 Then url = url.Replace(pageUri.Query, "")
        ' A path starting with the scheme is an absolute path and can be used as is.
        If path.StartsWith(pageUri.Scheme) = True Then
            url = path
        Else
            ' Otherwise append the link's path to the base URL.
            If url.EndsWith("/") = False _
            AndAlso path.StartsWith("/") = False Then
                url &= "/" & path
            ElseIf path.StartsWith("/") = True Then
                ' A root-relative path replaces the whole path of the page, keeping only its
                ' scheme, host and port.
                url = pageUri.Scheme & Uri.SchemeDelimiter & pageUri.Authority & path
            ElseIf path.StartsWith("/") Then
                If path.StartsWith("/") Then
                    url = pageUri.Scheme & Uri.SchemeDelimiter & pageUri.Host & path
                Else
                    url = pageUri.Scheme & Uri.SchemeDelimiter & pageUri.Host & "/" & path
                End If
            Else
                url &= path
            End If
        End If

        ' HttpUtility.UrlDecode turns "+" into a space, so a URL holding "+" is kept encoded to
        ' preserve that character. Any other URL is decoded, e.g. "strip%20one.gif" becomes "strip
        ' one.gif".
        If Not url.Contains("+") Then
            item.ImageUrl = System.Web.HttpUtility.UrlDecode(url)
        Else
            item.ImageUrl = url
        End If

        ' IgnoreImages is matched against the decoded URL and before StripStrings runs. Ignore
        ' entries must be written in decoded form, and stripping cannot cause or prevent a match.
        If Me.IsIgnoredItem(Me.IgnoreImages, item.ImageUrl) Then Exit Sub

        If Not Me._stripStrings.Length = 0 Then item.ImageUrl = Me.DoStripStrings(item.ImageUrl)

        item.ImageUrl = item.ImageUrl.Replace(vbCr, "")
        item.ImageUrl = item.ImageUrl.Replace(vbLf, "")

        ' Duplicates are compared case-insensitively and the first occurrence is kept. The list
        ' therefore stays in document order, which the ComicImageIndex positions depend on.
        If Me.IsImageItemUnique(item, links) Then links.Add(item)
    End Sub
    ''' <summary>Checks a HtmlAgilityPack.HtmlNode that contains an URL as per the defined name, and adds it to the list of links(List(Of String)) in the <paramref name="links">links</paramref> argument. Also make sure the link is complied with the RFC, and contains the scheme and the protocol portions if a relative path is found in the URL.</summary>
    ''' <param name="node">The HTML node to be checked and added to the links list.</param>
    ''' <param name="name">The href name to check for the URL in.</param>
    ''' <param name="url">The current HTML source page used for constructing a compliant link.</param>
    ''' <param name="links">The list of links to add the node to.</param>
    Private Sub ParseDocumentLink(ByVal node As HtmlAgilityPack.HtmlNode, ByVal name As String, ByVal url As String, ByRef links As List(Of String))
        Dim href As HtmlAgilityPack.HtmlAttribute = node.Attributes(name)

        If href Is Nothing Then Exit Sub
        ' Checks if the href attribute is a mailto: link as it can fail the conditional statement that
        ' checks if the path will be appended to the URL later in this subroutine (this was detected 
        ' in v1.1b testing)
        If href.Value.StartsWith("mailto:") Then Exit Sub
        ' <link> elements are skipped, so stylesheets and icons never become redirect candidates.
        If name = "href" AndAlso node.Name = "link" Then Exit Sub

        Dim pageUri As New Uri(url)

        If pageUri.Query.Length > 0 Then url = url.Replace(pageUri.Query, "")

        If url.LastIndexOf("/"c) > 10 Then
            Select Case True
                Case url.Substring(url.Length - 4, 1) = "." Or url.Substring(url.Length - 5, 1) = "." Or url.Substring(url.Length - 6, 1) = "."
                    url = url.Substring(0, url.LastIndexOf("/"c) + 1)
            End Select
        End If

        Dim path As String = href.Value

        If path.StartsWith("./") Then path = path.Substring(1)

        If path.StartsWith(pageUri.Scheme) Then
            url = path
        Else
            If Not url.EndsWith("/") AndAlso Not path.StartsWith("/") Then
                url &= "/" & path
            ElseIf path.StartsWith("/") Then
                url = pageUri.Scheme & Uri.SchemeDelimiter & pageUri.Authority & path
            ElseIf url.EndsWith("/") AndAlso path.StartsWith("/") Then
                url &= path.Substring(1)
            Else
                url &= path
            End If
        End If

        ' Here CR and LF are removed before the ignore check and decoding, the reverse of
        ' ParseLink's order.
        url = url.Replace(vbCr, "")
        url = url.Replace(vbLf, "")

        If Me.IsIgnoredItem(Me.IgnoreImages, url) Then Exit Sub

        If Not url.Contains("+") Then
            url = System.Web.HttpUtility.UrlDecode(url)
        Else
            url = url
        End If

        ' Unlike image items, links are de-duplicated with a case-sensitive exact comparison.
        If Not links.Contains(url) Then links.Add(url)
    End Sub
    ''' <summary>Deletes each of the strings in StripStrings from the <paramref name="url">url</paramref> argument.</summary>
    Private Function DoStripStrings(ByVal url As String) As String
        ' Empty entries from a trailing or doubled ";" are dropped, as String.Replace throws
        ' ArgumentException for an empty search string. Entries are removed in list order.
        Dim stripStrings() As String = Me._stripStrings.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim returnUrl As String = url

        For Each stripString As String In stripStrings
            returnUrl = returnUrl.Replace(stripString, "")
        Next stripString

        Return returnUrl
    End Function
    ''' <summary>Checks to see if a delimited string has an item that is contained in the <paramref name="url">URL</paramref> argument.</summary>
    ''' <param name="ignoreList">The delimited string that contains text that the function attempts to match against the <paramref name="url">URL</paramref> argument.</param>
    ''' <param name="url">The string to be checked for any matches with the ignoreList argument.</param>
    ''' <remarks>The comparison between the ignoreList and url arguments is case-insensitive. In the ignoreList argument, semi-colons are used to seperate each item. Details of this property can be found in Definition.IgnoreImages.</remarks>
    Private Function IsIgnoredItem(ByVal ignoreList As String, ByVal url As String) As Boolean
        If ignoreList Is Nothing Then Return False
        If ignoreList.Length = 0 Then Return False

        url = url.ToLower()

        ' Empty entries from a trailing or doubled ";" are dropped, as every string contains "".
        Dim ignoredItems() As String = ignoreList.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

        For Each ignoredImage As String In ignoredItems
            If url.Contains(ignoredImage.ToLower()) Then Return True
        Next ignoredImage

        Return False
    End Function
    ''' <summary>
    ''' Checks if the imageItem's URL is unique within the links list.
    ''' </summary>
    ''' <remarks>If the list isn't populated (Nothing or Null in VB.NET), then the imageItem is deemed as unique and the method 
    ''' also returns True.</remarks>
    ''' <param name="imageItem">The link to be checked.</param>
    ''' <param name="links">The list of links to search.</param>
    Private Function IsImageItemUnique(ByVal imageItem As ComicItem, ByVal links As List(Of ComicItem)) As Boolean
        If links Is Nothing Then Return True

        For Each item As ComicItem In links
            If item.ImageUrl.ToLower = imageItem.ImageUrl.ToLower Then Return False
        Next item
        ' The path isn't in the list, so the value may be added to the list.
        Return True
    End Function
    ''' <summary>Marks the comic as read. If no version is set, the latest comic's version is used.</summary>
    Public Sub MarkAsRead()
        If Me._version Is Nothing OrElse Me._version.Length = 0 Then
            ' This lookup honours the cache, so inside the cache window it returns Nothing and the
            ' comic stays new.
            Dim comicItem As Definition.ComicItem = Me.GetComicLatestUrl

            If comicItem Is Nothing Then Exit Sub

            ' Set through the backing field, so the version database is left unchanged.
            Me._version = Me.ProcessImageUrlForVersioning(comicItem.ImageUrl)
        End If

        Me.IsNew = False
        Me.IsDownloadedNew = False
    End Sub
    ''' <summary>Marks the comic version as new regardless if the current version is the latest or not.</summary>
    ''' <remarks>When MarkAsUnread is called, the comic's version is simply cleared; meaning, the comic is marked as new.</remarks>
    Public Sub MarkAsUnread()
        ' Goes through the Version property, so the database entry is cleared too and Parent must
        ' be set. Any version found later differs from "", so CheckForUpdate marks the comic new
        ' again.
        Me.Version = ""
        Me.IsNew = True
    End Sub
    ''' <summary>Converts the ComicItem's URL to a valid filename.</summary>
    ''' <param name="imageUrl">The URL to be processed.</param>
    Public Function ProcessImageUrlForVersioning(ByVal imageUrl As String) As String
        Dim versionFilePart As String

        ' The result is both the version identifier compared in CheckForUpdate and part of the
        ' downloaded file name. Changing this mapping makes every stored version look new and
        ' makes existing files download again under new names.
        Select Case Me._versionMode
            Case VersionMode.Full
                Dim uri As New Uri(imageUrl)
                ' Clean up the URL first before sending it to the ValidateFileName function
                ' This helps balance the names of the files
                versionFilePart = Utility.File.ValidateFileName(uri.PathAndQuery.Replace("/"c, "-"c).Replace("="c, "-"c).Replace(".php", "").Replace(".asp", "").Replace(".aspx", "").Replace(".html", "").Replace(".htm", ""))
                ' If version file part starts with "-", clear it out
                ' (because the "path" of the url - pathandquery.. is removed leaving the dash at the start
                If versionFilePart.StartsWith("-") AndAlso versionFilePart.Length > 1 Then versionFilePart = versionFilePart.Substring(1)
                ' Up to three leading dashes are removed in total, and at least one character is
                ' always kept.
                If versionFilePart.StartsWith("-") AndAlso versionFilePart.Length > 1 Then versionFilePart = versionFilePart.Substring(1)
                If versionFilePart.StartsWith("-") AndAlso versionFilePart.Length > 1 Then versionFilePart = versionFilePart.Substring(1)
            Case Else
                ' LastFragment, and any other mode, use only the file name without its extension:
                ' ".../comics/20030415.gif" gives "20030415".
                versionFilePart = Utility.File.ValidateFileName(IO.Path.GetFileNameWithoutExtension(imageUrl))
        End Select

        Return versionFilePart
    End Function
    ''' <summary>Downloads the file with progress reporting through the download callbacks.</summary>
    ''' <param name="uri">The URI address of the file to be downloaded.</param>
    ''' <param name="localFileName">The filename of the file to be saved to.</param>
    ''' <param name="downloadFileInfoCallback">The callbacks that are raised during the download.</param>
    ''' <param name="flags">A DownloadFileFlags object that contains <i>within</i> its properties the settings to configure the download of the file, such as setting the "Referer" value.</param>
    ''' <param name="ErrorMsg">The error message that is returned if the function returns false.</param>
    ''' <returns>True if the file is successfully downloaded, otherwise the function returns False</returns>
    Private Function DownloadFileWithProgress(ByVal uri As Uri, ByVal localFileName As String, ByVal downloadFileInfoCallback As DownloadFileInfo, Optional ByVal flags As DownloadFileFlags = Nothing, Optional ByRef ErrorMsg As String = Nothing) As Boolean
        Dim sizeOfRequest As Integer = Me.Parent.Settings.NetworkReadBuffer
        ' VB sizes an array by its upper bound, so this buffer holds NetworkReadBuffer + 1 bytes.
        ' With 4096 it holds 4097, and the Read below asks for exactly that many, so it never runs
        ' past the end.
        Dim byteBuffer(sizeOfRequest) As Byte
        Dim bytesRead As Integer

        ' Cancel is reset at the start, so a cancel requested before the call has no effect.
        If Not downloadFileInfoCallback Is Nothing Then downloadFileInfoCallback.Cancel = False
        ' Delete original file if exists
        Try
            ' A failed delete is ignored because File.Create below truncates an existing file
            ' anyway.
            If IO.File.Exists(localFileName) Then IO.File.Delete(localFileName)
        Catch ex As Exception
            ' If can't delete the file, it's probably locked. So let us try to overwrite it with our new data
        End Try

        Dim httpWebRequest As System.Net.HttpWebRequest
        Dim fileDataStream As System.IO.Stream
        Dim webResponse As System.Net.WebResponse
        Dim outStream As System.IO.Stream

        Try
            ' Create returns a WebRequest. For a non-HTTP scheme such as ftp, the implicit
            ' conversion to HttpWebRequest fails, and the error is caught here.
            httpWebRequest = System.Net.HttpWebRequest.Create(uri)
        Catch ex As Exception
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Error requesting comic image: " & ex.Message)
            ErrorMsg = ex.Message
            Return False
        End Try

        If Not flags Is Nothing Then
            ' Timeout is in milliseconds; DownloadFileFlags defaults to 5000, five seconds.
            httpWebRequest.Timeout = flags.Timeout
            httpWebRequest.UserAgent = flags.UserAgent
            httpWebRequest.Pipelined = flags.Pipelined
            If flags.Referer.Length > 0 Then httpWebRequest.Referer = flags.Referer
        Else
            httpWebRequest.Referer = "http://" & uri.Host & "/"
            httpWebRequest.Timeout = Me.Parent.Settings.NetworkTimeout
            httpWebRequest.Pipelined = Me.Parent.Settings.NetworkPipelined
        End If
        httpWebRequest.AllowAutoRedirect = True
        httpWebRequest.KeepAlive = False
        httpWebRequest.UnsafeAuthenticatedConnectionSharing = True

        Try
            webResponse = httpWebRequest.GetResponse()
            fileDataStream = webResponse.GetResponseStream()
        Catch ex As Exception
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Error getting request response. Url: " & uri.ToString & ". Error: " & ex.Message)
            ErrorMsg = ex.Message
            Return False
        End Try

        ' DownloadStarting fires once the response is in hand and before the local file is
        ' created.
        If Not downloadFileInfoCallback Is Nothing Then downloadFileInfoCallback.EventDownloadStarting(uri, localFileName, webResponse)

        ' A zero length is only logged and the download still runs. An unknown length (-1) is not
        ' logged.
        If webResponse.ContentLength = 0 Then _
            Me.Parent.RaiseEvent_DebugLog(LogType.Warning, Me, "Server reports that the comic image has a filesize of " & webResponse.ContentLength.ToString & ".")

        Try
            outStream = System.IO.File.Create(localFileName)
        Catch ex As Exception
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Error creating initial comic file: " & ex.Message)
            webResponse.Close()
            ErrorMsg = ex.Message
            Return False
        End Try

        Dim totalBytesRead As Integer

        Try
            Do
                ' Nothing passed as the offset converts to 0, so each chunk lands at the start of
                ' the buffer. Read returns 0 only at the end of the stream, which is what ends the
                ' loop.
                bytesRead = fileDataStream.Read(byteBuffer, Nothing, sizeOfRequest + 1)

                If bytesRead > 0 Then
                    outStream.Write(byteBuffer, Nothing, bytesRead)
                    totalBytesRead += bytesRead

                    If Not downloadFileInfoCallback Is Nothing Then
                        ' The callback receives the running total of bytes so far.
                        downloadFileInfoCallback.EventDownloadPercentage(Me, uri, localFileName, totalBytesRead)

                        ' Cancel is checked after each chunk is written. The partial file stays on
                        ' disk, and the method returns False.
                        If downloadFileInfoCallback.Cancel = True Then Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            fileDataStream.Close()
            outStream.Close()

            ErrorMsg = ex.Message
            Me.Parent.RaiseEvent_DebugLog(LogType.Fatal, Me, "Error during read/write of comic image data. Url: " & uri.ToString & ". Error: " & ex.Message)
            Return False
        End Try

        Try
            ' Errors while closing are ignored; the result then depends only on Cancel.
            fileDataStream.Close()
            outStream.Close()
        Catch ex As Exception
            ' Nothing to do here
        End Try

        If Not downloadFileInfoCallback Is Nothing Then
            Return Not downloadFileInfoCallback.Cancel
        Else
            Return True
        End If
    End Function
#End Region
#Region "Classes, Enumerations"
    ''' <summary>The callbacks associated with a comic image download being performed within the comic definiton.</summary>
    Public Class DownloadFileInfo
        Public URL As String = ""
        ''' <summary>
        ''' Shared between Download and its caller: the caller sets Cancel from a DownloadPercentage
        ''' handler to stop the transfer after the current chunk.
        ''' </summary>
        Private _cancel As Boolean
        Public Event DownloadStarting(ByVal url As System.Uri, ByVal localFileName As String, ByVal webResponse As System.Net.WebResponse)
        Public Event DownloadPercentage(ByVal definition As Definition, ByVal uri As System.Uri, ByVal localFileName As String, ByVal bytesRead As Long)
        Public Property Cancel() As Boolean
            Get
                Return Me._cancel
            End Get
            Set(ByVal value As Boolean)
                Me._cancel = value
            End Set
        End Property
        ''' <remarks>Used to call the callback event for the download file</remarks>
        Public Sub EventDownloadStarting(ByVal uri As System.Uri, ByVal localFileName As String, ByVal webResponse As System.Net.WebResponse)
            RaiseEvent DownloadStarting(uri, localFileName, webResponse)
        End Sub
        ''' <remarks>Used to call the callback event for the download file</remarks>
        Public Sub EventDownloadPercentage(ByVal definition As Definition, ByVal uri As System.Uri, ByVal localFileName As String, ByVal bytesRead As Long)
            RaiseEvent DownloadPercentage(definition, uri, localFileName, bytesRead)
        End Sub
    End Class
    ''' <summary>Contains some of the HTTP request flags used by the comic definition to download the comic image. This class is used 
    ''' by the DownloadFileWithProgress function.</summary>
    Public Class DownloadFileFlags
        ''' <remarks>Defines the Timeout used for the connection to the server.</remarks>
        Public Timeout As Integer = 5000
        ''' <remarks>Defines the URI of the webpage that is used as the referer of the comic image.</remarks>
        Public Referer As String = ""
        Public UserAgent As String = ""
        ''' <remarks>Pipelined connections attempt to reuse a single TCP connection to the server for multiple HTTP requests.</remarks>
        Public Pipelined As Boolean = True

        ''' <remarks>This constructor sets the Timeout, Referer, UserAgent, and Pipelined properties to their default values (as done in 
        ''' the class' declarations).</remarks>
        Public Sub New()
        End Sub
        ''' <remarks>This constructor sets the Timeout, Referer, UserAgent, and Pipelined properties to the specified values.</remarks>
        Public Sub New(ByVal timeOut As Integer, ByVal referer As String, ByVal userAgent As String, ByVal pipelined As Boolean)
            Me.Timeout = timeOut
            Me.Referer = referer
            Me.UserAgent = userAgent
            Me.Pipelined = pipelined
        End Sub
    End Class
#End Region
#Region "ComicItems"

    ''' <remarks>The class is used solely for holding items of type ComicItem collected by the functions within the Definition class.</remarks>
    Public Class ComicItems
        Private _items As New List(Of Definition.ComicItem)
        Public Property Items() As List(Of Definition.ComicItem)
            Get
                Return Me._items
            End Get
            Set(ByVal value As List(Of Definition.ComicItem))
                Me._items = value
            End Set
        End Property
        Public Sub New()
        End Sub
    End Class
    ''' <summary>Stores the downloaded comic's information collected during a GetComicLatestUrl call.</summary>
    Public Class ComicItem
        <Category(""), Description(""), DefaultValue(""), Browsable(True)> _
        Public Property DownloadedFrom() As String = ""
        <Browsable(True), Category(""), Description(""), DefaultValue("")> _
        Public Property DownloadedFile() As String = ""
        <Browsable(True), Description(""), XmlAttribute(), Category("")> _
        Public Property ImageUrl() As String = ""
        <Category(""), XmlIgnore(), Browsable(True), Description("")> _
        Public Property Image() As System.Drawing.Image
        <DefaultValue(""), Browsable(True), Category(""), Description("")> _
        Public Property TitleText() As String = ""
        ''' <param name="imageUrl">The URL of the comic.</param>
        Public Sub New(ByVal imageUrl As String)
            Me._imageUrl = imageUrl
        End Sub
        Public Sub New()
        End Sub
        Public Overrides Function ToString() As String
            Return Me._imageUrl
        End Function
    End Class
#End Region
End Class
