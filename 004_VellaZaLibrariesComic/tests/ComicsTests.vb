''' <summary>The comics database jobs that need no network: loading with the user's database merged in, saving, and versions.</summary>
Public Class ComicsTests
    Implements IDisposable

    ''' <summary>
    ''' Covers loading, merging, saving and version handling of the comics database against files in
    ''' a fresh temporary folder, which Dispose deletes. LoadComics writes a main database holding
    ''' "Shared" and "B Comic", a user database holding "shared" and "A User", and a versions file
    ''' if one is given. It then requires Load to succeed. Each test then checks what Comics made of
    ''' those files.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "comics-tests-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Writes a database file holding the given Definition elements, and returns its path.</summary>
    Friend Shared Function WriteDatabase(folder As String, fileName As String, definitions As String) As String
        Dim fullName As String = Path.Combine(folder, fileName)
        ' The smallest database the loader takes: a name, a version and the given definitions.
        File.WriteAllText(fullName, "<?xml version=""1.0"" encoding=""utf-8""?><Database><Name>Test</Name><Version>2</Version><Definitions>" & definitions & "</Definitions></Database>")
        Return fullName
    End Function

    Private Function LoadComics(Optional versions As String = Nothing) As Comics
        Dim main As String = WriteDatabase(Folder, "Comics.xml", "<Definition Name=""Shared"" Notes=""main"" /><Definition Name=""B Comic"" PublisherUrl=""http://comics.test/b/"" />")
        Dim user As String = WriteDatabase(Folder, "ComicsUser.xml", "<Definition Name=""shared"" Notes=""user"" /><Definition Name=""A User"" />")
        Dim versionsFile As String = Path.Combine(Folder, "ComicsVersions.xml")
        ' Without versions, the versions file is not written, so the comics start with no stored
        ' versions.
        If versions IsNot Nothing Then File.WriteAllText(versionsFile, "<ArrayOfVersion>" & versions & "</ArrayOfVersion>")

        Dim comics As New Comics(main, user, versionsFile)
        Assert.True(comics.Load())
        Return comics
    End Function

    <Fact>
    Public Sub LoadMergesTheUserDatabaseReplacingMainDefinitionsOfTheSameName()
        Using comics As Comics = LoadComics()
            ' The names come back sorted. The user's "shared" replaces the main "Shared" despite
            ' the different case, and keeps the user's spelling.
            Assert.Equal({"A User", "B Comic", "shared"}, comics.Database.Definitions.Select(Function(d) d.Name))
            Assert.Equal({True, False, True}, comics.Database.Definitions.Select(Function(d) d.IsCustom))
            ' A lookup by name ignores case: "Shared" finds "shared".
            Assert.Equal("user", comics.GetComicByName("Shared").Notes)
            Assert.All(comics.Database.Definitions, Sub(d) Assert.Same(comics, d.Parent))
            ' A definition without a latest URL starts from its publisher's.
            Assert.Equal("http://comics.test/b/", comics.GetComicByName("B Comic").LatestComicUrl)
        End Using
    End Sub

    <Fact>
    Public Sub LoadOfAMissingMainFileFailsYetMergesTheUserComics()
        Dim user As String = WriteDatabase(Folder, "ComicsUser.xml", "<Definition Name=""A User"" />")

        Using comics As New Comics(Path.Combine(Folder, "missing.xml"), user, Path.Combine(Folder, "v.xml"))
            ' Load reports False for the missing main file, but the user comics are merged anyway.
            Assert.False(comics.Load())
            Assert.True(comics.GetComicByName("A User").IsCustom)
        End Using
    End Sub

    <Fact>
    Public Sub ExampleStopsOnAMissingFileAndOnAnUnknownName()
        Dim user As String = WriteDatabase(Folder, "ComicsUser.xml", "<Definition Name=""A User"" />")
        Dim output As New StringWriter(), console As TextWriter = System.Console.Out
        ' Console output is redirected so the example's printed lines can be checked, and it is
        ' restored after the two runs.
        System.Console.SetOut(output)
        Assert.Equal(1, Example.Main({Path.Combine(Folder, "missing.xml"), user, Folder}))
        ' The user file serves as the main database too, so Load succeeds, and then no comic is
        ' named "Nobody".
        Assert.Equal(2, Example.Main({user, user, Folder, "Nobody"}))
        System.Console.SetOut(console)
        Assert.StartsWith("Load: False" & Environment.NewLine & "Load: True", output.ToString())
        Assert.EndsWith(Environment.NewLine & "No comic is named Nobody." & Environment.NewLine, output.ToString())
    End Sub

    <Fact>
    Public Sub SaveWritesTheMainDefinitionsWithoutTheUserOnesAndTheVersions()
        Using comics As Comics = LoadComics()
            comics.GetComicByName("B Comic").Version = "b-1.png"
            comics.GetComicByName("A User").Version = "a-1.png"

            comics.Save()

            ' The main definition that a user comic replaces is saved too.
            Dim saved As Database = Utility.File.Load(Of Database)(comics.DefinitionsFilename)
            ' Only the main definitions are saved, and "Shared" keeps the main file's Notes.
            Assert.Equal({"B Comic:", "Shared:main"}, saved.Definitions.Select(Function(d) d.Name & ":" & d.Notes))
            Dim versions As List(Of Version) = Utility.File.Load(Of List(Of Version))(comics.VersionsFilename)
            ' Versions are saved for both main and user comics. Shared, whose version stayed
            ' empty, has no entry.
            Assert.Equal({"A User:a-1.png", "B Comic:b-1.png"}, versions.Select(Function(v) v.ComicName & ":" & v.ComicVersion))
            ' The user comics are back in the loaded database.
            Assert.Equal(3, comics.Database.Definitions.Count)
            Assert.Equal("user", comics.GetComicByName("Shared").Notes)
            comics.Save()
            ' Saving again still writes two definitions, so repeated saves never add the user
            ' comics to the main file.
            Assert.Equal(2, Utility.File.Load(Of Database)(comics.DefinitionsFilename).Definitions.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EntitiesEncodeEachCharacterOnceAndNetworkPathsKeepTheirLeadingSeparators()
        Using comics As New Comics()
            ' Each of &, ', < and > is encoded once; the & of an entity is not encoded again.
            Assert.Equal("Tom &amp; Jerry&apos;s &lt;b&gt;", Utility.String.UrlEncode("Tom & Jerry's <b>"))
            Assert.Equal("Tom & Jerry's <b>", Utility.String.UrlDecode("Tom &amp; Jerry&apos;s &lt;b&gt;"))
        End Using
        Dim separator As Char = Path.DirectorySeparatorChar
        ' A leading pair of separators, as in a network path, survives, while a doubled separator
        ' inside the path becomes one.
        Assert.Equal(separator & separator & "server" & separator & "share" & separator, Utility.Path.AppendBackslash(separator & separator & "server" & separator & "share"))
        Assert.Equal("a" & separator & "b" & separator, Utility.Path.AppendBackslash("a" & separator & separator & "b"))
    End Sub

    <Fact>
    Public Sub LoadVersionsAppliesTheStoredVersionsAndFlags()
        ' The entry's ComicName "b comic" still reaches "B Comic". IsDownloadedNew is read from a
        ' child element, the other flags from attributes.
        Using comics As Comics = LoadComics("<Version ComicName=""b comic"" ComicVersion=""b-7.png"" IsNew=""true"" IsFavourite=""true""><IsDownloadedNew>true</IsDownloadedNew></Version>" &
                                            "<Version ComicName=""A User"" ComicVersion=""a-3.png"" />")
            Dim b As Definition = comics.GetComicByName("B Comic")
            Assert.Equal("b-7.png", b.Version)
            Assert.True(b.IsNew AndAlso b.IsFavourite AndAlso b.IsDownloadedNew)
            Assert.Equal("a-3.png", comics.GetComicByName("A User").Version)
            ' A comic with no stored version has an empty version, not Nothing.
            Assert.Equal("", comics.GetComicByName("Shared").Version)
        End Using
    End Sub

    <Fact>
    Public Sub MarkAsUnreadAndIsFavouriteReachTheVersionEntry()
        Using comics As Comics = LoadComics("<Version ComicName=""B Comic"" ComicVersion=""b-7.png"" IsFavourite=""true"" />")
            Dim b As Definition = comics.GetComicByName("B Comic")

            b.IsFavourite = False
            ' MarkAsUnread clears the stored version to an empty string and sets IsNew. The
            ' favourite flag written above also reaches the stored entry.
            b.MarkAsUnread()

            Dim entry As Version = comics.GetVersionByName("B Comic")
            Assert.False(entry.IsFavourite)
            Assert.Equal("", entry.ComicVersion)
            Assert.True(b.IsNew)
        End Using
    End Sub

End Class
