''' <summary>Starts the comic websites stand-in (stubs/ComicWebsites) on a free port of this machine, its latest strips of 2024-03-10.</summary>
Public Class ComicWebsitesFixture
    Implements IDisposable

    ''' <summary>
    ''' The one server that every test in this class shares. xUnit builds the fixture once for the
    ''' class and disposes it after the last test.
    ''' </summary>
    Public ReadOnly Sites As ComicWebsites.Server

    Public Sub New()
        ' Binding to port 0 makes the operating system choose a free port. Reading that port and
        ' stopping the probe frees it, so the server can listen on it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()

        ' The date fixes which strip the server counts as the latest, so the expected file names
        ' and versions below stay the same on every run.
        Sites = New ComicWebsites.Server(port, New Date(2024, 3, 10))
        Sites.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs once, after all tests in the class, and shuts the shared server down.
        Sites.Stop()
    End Sub
End Class

''' <summary>The definition jobs that read comic web pages, against the comic websites stand-in.</summary>
Public Class DefinitionTests
    Implements IClassFixture(Of ComicWebsitesFixture), IDisposable

    ''' <summary>
    ''' The server's base URL. LoadComics puts it in place of {0}, and the assertions prefix
    ''' expected URLs with it.
    ''' </summary>
    Private ReadOnly Base As String
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty temp folder. The
    ''' "N" format gives a GUID as 32 hex digits with no hyphens.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "definition-tests-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Collects each DebugLog message as "LogType: data", so a test can assert on what was logged.
    ''' </summary>
    Private ReadOnly Log As New List(Of String)

    Public Sub New(fixture As ComicWebsitesFixture)
        Base = fixture.Sites.BaseUrl
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the folder and everything in it: the database, the versions file and any
        ' downloaded images.
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Loads a database of the given Definition elements, where {0} stands for the stand-in's address.</summary>
    Private Function LoadComics(definitions As String, Optional versions As String = "") As Comics
        ' The versions file is rewritten on every load. With the default empty versions it holds
        ' only the root element, so no comic has a recorded version.
        Dim versionsFile As String = Path.Combine(Folder, "ComicsVersions.xml")
        File.WriteAllText(versionsFile, "<ArrayOfVersion>" & versions & "</ArrayOfVersion>")

        ' String.Format puts Base in place of {0}. Any literal brace in a definition must
        ' therefore be doubled: a RedirectUrl written as \d{{4}} reaches the regex as \d{4}.
        Dim comics As New Comics(ComicsTests.WriteDatabase(Folder, "Comics.xml", String.Format(definitions, Base)), Path.Combine(Folder, "none.xml"), versionsFile)
        ' The handler is attached before Load, so messages raised while loading are recorded too.
        AddHandler comics.DebugLog, Sub(logType, definition, data) Log.Add(logType.ToString & ": " & data)
        ' A failed load stops the test here, not at a later, less clear assertion.
        Assert.True(comics.Load())
        Return comics
    End Function

    ''' <summary>
    ''' Returns the first definition's latest item, or Nothing when none is found. The tests read
    ''' the item's properties after the database has been disposed.
    ''' </summary>
    Private Function Latest(definition As String) As Definition.ComicItem
        Using comics As Comics = LoadComics(definition)
            Return comics.Database.Definitions(0).GetComicLatestUrl()
        End Using
    End Function

    <Fact>
    Public Sub CheckForUpdateSetsIsNewOnlyWhenTheStripsVersionDiffers()
        ' Read's stored version equals the latest strip's version, but Unread's names an earlier
        ' strip. So only Unread should come out new. As the expected values show, a version is the
        ' image path with its slashes turned into hyphens.
        Using comics As Comics = LoadComics("<Definition Name=""Read"" LatestComicUrl=""{0}ferris/"" ComicImage=""strips/ferris/"" />" &
                                            "<Definition Name=""Unread"" LatestComicUrl=""{0}cactus/"" ComicImage=""strips/cactus/"" />",
                                            "<Version ComicName=""Read"" ComicVersion=""strips-ferris-2024-03-10.png"" /><Version ComicName=""Unread"" ComicVersion=""strips-cactus-2024-03-09.png"" />")
            comics.CheckForComicUpdates()

            Assert.False(comics.GetComicByName("Read").IsNew)
            Assert.True(comics.GetComicByName("Unread").IsNew)
            Assert.Equal("strips-cactus-2024-03-10.png", comics.GetComicByName("Unread").Version)
        End Using
    End Sub

    <Fact>
    Public Sub GetComicLatestUrlFollowsTheRedirectUrlAtItsIndex()
        ' RedirectUrlIndex counts from zero, so index 1 follows the second link that matches
        ' RedirectUrl. The expected page is the strip one day before the latest.
        Dim item As Definition.ComicItem = Latest("<Definition Name=""Gadget"" LatestComicUrl=""{0}gadget/"" RedirectUrl=""gadget/\d{{4}}-\d\d-\d\d\.html$"" RedirectUrlIndex=""1"" ComicImage=""strips/gadget/"" />")

        Assert.Equal(Base & "strips/gadget/2024-03-09.png", item.ImageUrl)
        Assert.Equal(Base & "gadget/2024-03-09.html", item.DownloadedFrom)
    End Sub

    <Fact>
    Public Sub GetComicLatestUrlTakesTheFirstComicImageMatchOrTheOneAtComicImageIndex()
        ' The page has two images that match: a thumbnail first and the full strip second. Index 0
        ' or "first" picks the thumbnail, 1 or "last" picks the full strip, and 2 matches nothing.
        Assert.Equal(Base & "strips/pixel/thumbs/2024-03-10.png", Latest("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" />").ImageUrl)
        Assert.Equal(Base & "strips/pixel/2024-03-10.png", Latest("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" ComicImageIndex=""1"" />").ImageUrl)
        Assert.Equal(Base & "strips/pixel/thumbs/2024-03-10.png", Latest("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" ComicImageIndex=""first"" />").ImageUrl)
        Assert.Equal(Base & "strips/pixel/2024-03-10.png", Latest("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" ComicImageIndex=""last"" />").ImageUrl)
        ' An index past the matches finds nothing.
        Assert.Null(Latest("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" ComicImageIndex=""2"" />"))
    End Sub

    <Fact>
    Public Sub GetComicLatestUrlSkipsIgnoreImages()
        ' The bare \.png$ pattern matches the site logo first. A semicolon-separated IgnoreImages
        ' list skips any image whose URL contains one of its entries.
        Assert.Equal(Base & "images/owls-logo.png", Latest("<Definition Name=""Owls"" LatestComicUrl=""{0}owls/"" ComicImage=""\.png$"" />").ImageUrl)
        Assert.Equal(Base & "strips/owls/2024-03-10.png", Latest("<Definition Name=""Owls"" LatestComicUrl=""{0}owls/"" ComicImage=""\.png$"" IgnoreImages=""/images/;/ads/"" />").ImageUrl)
        ' Empty entries of the list ignore nothing.
        Assert.Equal(Base & "strips/owls/2024-03-10.png", Latest("<Definition Name=""Owls"" LatestComicUrl=""{0}owls/"" ComicImage=""\.png$"" IgnoreImages=""/images/;;/ads/;"" />").ImageUrl)
    End Sub

    <Fact>
    Public Sub GetComicLatestUrlResolvesRelativeImagesAndAppliesStripStringsAndAltText()
        ' GoUpPath 2 makes the relative image resolve under moon/ rather than moon/archive/, as
        ' the expected URL shows. With AltText set to Title, the strip's caption text ends up in
        ' TitleText.
        Dim moon As Definition.ComicItem = Latest("<Definition Name=""Moon"" LatestComicUrl=""{0}moon/archive/2024-03-08.html"" ComicImage=""moon/images/"" GoUpPath=""2"" AltText=""Title"" />")
        Assert.Equal(Base & "moon/images/2024-03-08.png", moon.ImageUrl)
        Assert.Equal("Moon Garden: the joke of 2024-03-08", moon.TitleText)
        ' StripStrings removes the listed text from the image URL. In the next case the trailing
        ' semicolon adds an empty entry, which removes nothing.
        Assert.Equal(Base & "strips/robot/2024-03-10.png", Latest("<Definition Name=""Robot"" LatestComicUrl=""{0}robot/"" ComicImage=""strips/robot/"" StripStrings=""?size=full"" />").ImageUrl)
        Assert.Equal(Base & "strips/robot/2024-03-10.png", Latest("<Definition Name=""Robot"" LatestComicUrl=""{0}robot/"" ComicImage=""strips/robot/"" StripStrings=""?size=full;"" />").ImageUrl)
    End Sub

    <Fact>
    Public Sub GetComicLatestUrlHonoursTheCacheDuration()
        Using comics As Comics = LoadComics("<Definition Name=""Ferris"" LatestComicUrl=""{0}ferris/"" ComicImage=""strips/ferris/"" />")
            Dim ferris As Definition = comics.Database.Definitions(0)

            ' The first call fetches the page. A second call within CacheDuration returns Nothing
            ' and leaves WithinCacheTimeout True.
            Assert.NotNull(ferris.GetComicLatestUrl())
            Assert.Null(ferris.GetComicLatestUrl())
            Assert.True(ferris.WithinCacheTimeout)

            ' A duration of 0 turns the cache off, so every call fetches again.
            comics.Settings.CacheDuration = 0
            Assert.NotNull(ferris.GetComicLatestUrl())
            Assert.False(ferris.WithinCacheTimeout)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadWritesTheFileNamedFromTheVersionAndFindsItTheSecondTime()
        Using comics As Comics = LoadComics("<Definition Name=""Ferris Wheel"" LatestComicUrl=""{0}ferris/"" ComicImage=""strips/ferris/"" />")
            Dim ferris As Definition = comics.Database.Definitions(0)
            ' The cache is off so Download really fetches. DeleteImageAfterDownload is False so
            ' the file stays on disk for the assertions.
            comics.Settings.CacheDuration = 0
            comics.Settings.DeleteImageAfterDownload = False
            ' The file name is the definition name, lower-cased with its space removed ("Ferris
            ' Wheel" becomes "ferriswheel"), then a hyphen, then the version.
            Dim expected As String = Path.Combine(Folder, "ferriswheel-strips-ferris-2024-03-10.png")

            Dim first As Definition.ComicItem = ferris.Download(Nothing, Folder)
            Assert.Equal(expected, first.DownloadedFile)
            ' 600 is the width of the image the server sends for this strip.
            Assert.Equal(600, first.Image.Width)
            Assert.True(File.Exists(expected))
            ' A fresh download means AlreadyExists is False, and the download also clears IsNew.
            Assert.False(ferris.AlreadyExists)
            Assert.False(ferris.IsNew)

            ' A second Download finds the same file already on disk and reports AlreadyExists.
            Assert.Equal(expected, ferris.Download(Nothing, Folder).DownloadedFile)
            Assert.True(ferris.AlreadyExists)
        End Using
    End Sub

    <Fact>
    Public Sub GetPreviousAndNextComicUrlWalkTheStrips()
        Using comics As Comics = LoadComics("<Definition Name=""Ferris"" LatestComicUrl=""{0}ferris/"" ComicImage=""strips/ferris/"" PreviousRedirectUrl=""nav=prev"" NextRedirectUrl=""nav=next"" />")
            Dim ferris As Definition = comics.Database.Definitions(0)

            ' Without an argument the walk starts from LatestComicUrl. It follows the link whose
            ' URL contains "nav=prev", and DownloadedFrom keeps that query string.
            Dim previous As Definition.ComicItem = ferris.GetPreviousComicUrl()
            Assert.Equal(Base & "strips/ferris/2024-03-09.png", previous.ImageUrl)
            Assert.Equal(Base & "ferris/2024-03-09.html?nav=prev", previous.DownloadedFrom)

            ' Passing the previous page's URL steps back one more strip. GetNextComicUrl from
            ' there comes forward again.
            previous = ferris.GetPreviousComicUrl(previous.DownloadedFrom)
            Assert.Equal(Base & "strips/ferris/2024-03-08.png", previous.ImageUrl)
            Assert.Equal(Base & "strips/ferris/2024-03-09.png", ferris.GetNextComicUrl(previous.DownloadedFrom).ImageUrl)
        End Using

        ' An index past the matches finds nothing either way.
        Using comics As Comics = LoadComics("<Definition Name=""Pixel"" LatestComicUrl=""{0}pixel/"" ComicImage=""strips/pixel/"" ComicImageIndex=""2"" PreviousRedirectUrl=""nav=prev"" NextRedirectUrl=""nav=next"" />")
            ' ComicImageIndex 2 is past the page's two matches, so both directions return Nothing.
            Assert.Null(comics.Database.Definitions(0).GetPreviousComicUrl())
            Assert.Null(comics.Database.Definitions(0).GetNextComicUrl(Base & "pixel/2024-03-08.html"))
        End Using
    End Sub

    <Fact>
    Public Sub APageWithNoMatchLogsThroughDebugLogAndGivesNothing()
        Assert.Null(Latest("<Definition Name=""Ferris"" LatestComicUrl=""{0}ferris/"" ComicImage=""strips/nobody/"" />"))
        ' The handler joins the log type and the data with ": ", which gives this exact line for a
        ' page with no ComicImage match.
        Assert.Contains("Fatal: Definition.GetComicLatestUrl: No ComicImage regex matches were found within " & Base & "ferris/", Log)
    End Sub

End Class
