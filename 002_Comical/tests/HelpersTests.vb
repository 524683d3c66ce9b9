Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Comical
Imports Comical.Comics
Imports VellaZa.Libraries.Comic

''' <summary>
''' The jobs that rest on Comical.Helpers, run in the main window: virtual comics, .cbr import,
''' saving the strip, copying a definition and the application update check against a small
''' author's server served here.
''' </summary>
<Collection("Comical window")>
Public Class HelpersTests
    Implements IDisposable

    ''' <summary>
    ''' Listener serves the author's server at Server. ServedVersion and ServedDatabase are what
    ''' Serve returns, and a test may change them between checks.
    ''' </summary>
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Server As String
    Private ReadOnly Root As String = ComicalWindow.UseNewFolder("helpers-tests")
    Private ServedVersion As String = "0.0.0.0"
    Private ServedDatabase As Byte()
    Private Main As Forms.Main

    Public Sub New()
        Server = ComicalWindow.Listen(Listener, AddressOf Serve)

        ' The application setting is pointed at the local server, so the update check asks it. The
        ' current comic and file name are reset so state left by an earlier test does not affect
        ' this one.
        Global.Comical.My.MySettings.Default("AuthorServerUrl") = Server
        Comic.CurrentComic = Nothing
        Comic.CurrentFilename = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then Main.Close() : Main.Dispose()
        Listener.Close()
        ComicalWindow.DeleteFolder(Root)
    End Sub

    ''' <summary>
    ''' The author's server: comical/version and comical/comics.xml, as the update check asks.
    ''' </summary>
    Private Sub Serve(context As HttpListenerContext)
        ' Any other path gets a 404. So does comics.xml while ServedDatabase is Nothing, which the
        ' failing-check test relies on.
        Dim body As Byte() = Nothing
        Select Case context.Request.Url.AbsolutePath
            Case "/comical/version" : body = Text.Encoding.UTF8.GetBytes(ServedVersion)
            Case "/comical/comics.xml" : body = ServedDatabase
        End Select
        If body Is Nothing Then
            context.Response.StatusCode = 404
        Else
            context.Response.OutputStream.Write(body, 0, body.Length)
        End If
        context.Response.Close()
    End Sub

    ''' <summary>
    ''' Each definition uses Server as its address, Server &amp; "latest/" &amp; name as its
    ''' latest-comic URL, and "/img/" as its last argument.
    ''' </summary>
    Private Function NewDatabase(version As Integer, ParamArray names() As String) As Database
        Dim database As New Database With {.Version = version}
        For Each name As String In names
            database.Definitions.Add(New Definition(name, Server, Server & "latest/" & name, Rating.Everyone, "/img/"))
        Next
        Return database
    End Function

    Private Sub Start(Optional configure As Action(Of Types.Settings) = Nothing)
        ' Version 999999 is one below the 1000000 served in the install test, so that served
        ' database counts as newer.
        Utility.File.Save(NewDatabase(999999, "Strips", "Others"), Common.Locations.File.Comics)
        ' Update checks, new-comic checks and the tray icon are off, and the archive path is
        ' fixed, so Start itself asks the server nothing.
        Dim settings As New Types.Settings With {.CheckForApplicationUpdate = False, .CheckForNewComics = False, .ShowTrayIcon = False,
                                                 .ArchivePath = Common.Locations.Path.ComicsArchive}
        configure?.Invoke(settings)
        Main = ComicalWindow.Start(settings)
    End Sub

    ''' <summary>
    ''' The names are not sorted here; callers sort when order does not matter.
    ''' </summary>
    Private Function Listed() As String()
        Return Main.lvwComics.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    ''' <summary>
    ''' Writes a 6×4 picture, creating the folder if needed, in PNG when no format is given, and
    ''' returns the file's full path.
    ''' </summary>
    Private Function Strip(folder As String, name As String, Optional format As Drawing.Imaging.ImageFormat = Nothing) As String
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, name)
        Using image As New Drawing.Bitmap(6, 4)
            image.Save(file, If(format, Drawing.Imaging.ImageFormat.Png))
        End Using
        Return file
    End Function

    <Fact>
    Public Sub VirtualComicsListFromIniAndArchiveFoldersAndReloadFollowsTheirChanges()
        Start()
        ' Linked is written twice, and the second write replaces its Path, so the listed Linked
        ' must point to "moved".
        Helpers.INI.WriteString(Common.Locations.File.ComicsVirtual, "Linked", "Path", Path.Combine(Root, "elsewhere"))
        Helpers.INI.WriteString(Common.Locations.File.ComicsVirtual, "Kept", "Path", Root)
        Helpers.INI.WriteString(Common.Locations.File.ComicsVirtual, "Linked", "Path", Path.Combine(Root, "moved"))
        Directory.CreateDirectory(Path.Combine(Common.Locations.Path.ComicsArchive, "Copied"))
        ' "strips" differs from the definition Strips only in case, yet it is not listed as its
        ' own comic, as the assertion below shows.
        Directory.CreateDirectory(Path.Combine(Common.Locations.Path.ComicsArchive, "strips"))

        ' F5 in the list reloads it. The key handler is called directly instead of sending a key
        ' press.
        Main.lvwComics_KeyUp(Main.lvwComics, New KeyEventArgs(Keys.F5))
        Pump(Function() True)

        ' An archive folder named like a definition is that comic's archive, not a virtual comic.
        Assert.Equal({"Copied", "Kept", "Linked", "Others", "Strips"}, Listed().OrderBy(Function(n) n).ToArray)
        Assert.Equal(Path.Combine(Root, "moved"), DirectCast(Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Linked").Tag, Types.VirtualComic).Directory)

        ' Deleting a section reports True. After the next reload Linked is gone, and Kept keeps
        ' its path.
        Assert.True(Helpers.INI.DeleteSection("Linked", Common.Locations.File.ComicsVirtual))
        Main.lvwComics_KeyUp(Main.lvwComics, New KeyEventArgs(Keys.F5))
        Pump(Function() True)
        Assert.DoesNotContain("Linked", Listed())
        Assert.Equal(Root, Helpers.INI.ReadString("Kept", "Path", "", Common.Locations.File.ComicsVirtual))
    End Sub

    <Fact>
    Public Sub RemovingAVirtualComicDeletesACopysFolderAndOnlyALinksSection()
        Start()
        Dim elsewhere As String = Path.GetDirectoryName(Strip(Path.Combine(Root, "elsewhere"), "1.png"))
        Helpers.INI.WriteString(Common.Locations.File.ComicsVirtual, "Linked", "Path", elsewhere)
        Dim copied As String = Path.GetDirectoryName(Strip(Path.Combine(Common.Locations.Path.ComicsArchive, "Copied"), "1.png"))
        Main.mnuComics_Definitions_Reload.PerformClick()

        ' The question is answered Yes as the user would.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        ' Every 100 ms, each open form titled "Remove Virtual Comic" is answered Yes by setting
        ' its DialogResult, which ends its modal loop.
        AddHandler timer.Tick, Sub()
                                   For Each question As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Remove Virtual Comic").ToArray
                                       question.DialogResult = DialogResult.Yes
                                   Next
                               End Sub
        timer.Start()
        ' Each comic is selected on its own before Remove, so only that comic is removed.
        For Each name As String In {"Copied", "Linked"}
            Main.lvwComics.SelectedItems.Clear()
            Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name).Selected = True
            Main.ctxComics_Remove.PerformClick()
            Pump(Function() True)
        Next
        timer.Dispose()

        ' The copy's archive folder is deleted. For the link, the picture stays and only its INI
        ' section goes, leaving the file with no sections.
        Assert.False(Directory.Exists(copied))
        Assert.True(File.Exists(Path.Combine(elsewhere, "1.png")))
        Assert.Empty(Helpers.INI.GetSectionNames(Common.Locations.File.ComicsVirtual))
        Assert.Equal({"Others", "Strips"}, Listed().OrderBy(Function(n) n).ToArray)
    End Sub

    <Fact>
    Public Sub DroppedCbrUnpacksIntoTheArchiveAndIsSelected()
        Start()
        Dim cbr As String = Path.Combine(Root, "Holiday Special.cbr")
        ' The .cbr is written as a Deflate zip holding two pages inside a "pages/" folder.
        Using zip As SharpCompress.Archives.Zip.ZipArchive = SharpCompress.Archives.Zip.ZipArchive.Create()
            zip.AddEntry("pages/01.png", New MemoryStream(File.ReadAllBytes(Strip(Path.Combine(Root, "src"), "01.png"))), True)
            zip.AddEntry("pages/02.png", New MemoryStream(File.ReadAllBytes(Strip(Path.Combine(Root, "src"), "02.png"))), True)
            Using stream As FileStream = File.Create(cbr)
                zip.SaveTo(stream, New SharpCompress.Writers.WriterOptions(SharpCompress.Common.CompressionType.Deflate))
            End Using
        End Using

        ' The private DragDrop handler is called through reflection with a FileDrop of one path,
        ' as a real drop would pass it.
        Dim drop = Sub(file As String) GetType(Forms.Main).GetMethod("lvwComics_DragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main,
                       New Object() {Main.lvwComics, New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {file}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
        ' A broken archive shows its error, closed here, and leaves no comic.
        File.WriteAllText(Path.Combine(Root, "Broken.cbr"), "not an archive")
        ' Every 200 ms, any modal form, such as the error, is closed so the drop can return.
        ' Disposing the timer stops it after that.
        Using closer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList.ForEach(Sub(f) f.Close())
            drop(Path.Combine(Root, "Broken.cbr"))
        End Using
        Assert.DoesNotContain("Broken", Listed())
        drop(cbr)
        Pump(Function() True)

        Dim folder As String = Path.Combine(Common.Locations.Path.ComicsArchive, "Holiday Special")
        ' The pages are unpacked into a folder named after the .cbr without its extension. No
        ' "pages" subfolder appears there.
        Assert.Equal({"01.png", "02.png"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray)
        Assert.Equal("Holiday Special", Main.lvwComics.SelectedItems(0).Text)
        ' The first page becomes the current file.
        Assert.Equal(Path.Combine(folder, "01.png"), Comic.CurrentFilename)
    End Sub

    <Fact>
    Public Sub SaveComicImageCopiesTheDetectedFormatAsIsElseRecompressesByFilter()
        Start()
        ' The shown file is a GIF, and it is set as the current file.
        Dim shown As String = Strip(Path.Combine(Common.Locations.Path.ComicsArchive, "Strips"), "strip.gif", Drawing.Imaging.ImageFormat.Gif)
        Comic.CurrentFilename = shown
        Dim image As Drawing.Image = Drawing.Image.FromFile(shown)
        ' Each call writes to its own target, named from the filter index and the flag, and
        ' returns that file's bytes.
        Dim save = Function(filterIndex As Integer, detected As Boolean) As Byte()
                       Dim target As String = Path.Combine(Root, "saved-" & filterIndex & detected.ToString)
                       Helpers.Imaging.SaveImage(image, New SaveFileDialog With {.FileName = target, .FilterIndex = filterIndex}, detected)
                       Return File.ReadAllBytes(target)
                   End Function

        ' Filter 1 with a detected format gives a byte-for-byte copy. The other indexes depend on
        ' the flag: index 3 gives JPEG with it and GIF without it.
        Assert.Equal(File.ReadAllBytes(shown), save(1, True))
        Assert.Equal(&H89, save(2, True)(0))       ' PNG
        Assert.Equal(&HFF, save(3, True)(0))       ' JPEG
        Assert.Equal(AscW("B"c), save(5, True)(0)) ' BMP
        Assert.Equal(&H89, save(1, False)(0))      ' PNG first when no format was detected
        Assert.Equal(AscW("G"c), save(3, False)(0)) ' GIF
        image.Dispose()
    End Sub

    <Fact>
    Public Sub CopyDefinitionPutsTheDefinitionsXmlOnTheClipboard()
        Start()
        Main.lvwComics.SelectedItems.Clear()
        Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Others").Selected = True
        ' Waits until selecting Others has loaded the current comic, which the copy command uses.
        Pump(Function() Comic.CurrentComic IsNot Nothing)

        Main.ctxComics_Advanced_CopyDefinitionToClipboard.PerformClick()

        Dim copied As String = Clipboard.GetText()
        Assert.StartsWith("<Definition ", copied)
        ' The clipboard text deserialises back into a Definition with the same name and
        ' latest-comic URL.
        Dim definition As Definition = DirectCast(New Xml.Serialization.XmlSerializer(GetType(Definition)).Deserialize(New StringReader(copied)), Definition)
        Assert.Equal("Others", definition.Name)
        Assert.Equal(Server & "latest/Others", definition.LatestComicUrl)
    End Sub

    <Fact>
    Public Sub StartupCheckInstallsANewerDatabaseWhenAutoInstallIsSetAndReloads()
        ' The served database has version 1000000, newer than 999999, and holds one definition,
        ' Fresh.
        ServedDatabase = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?><Database><Version>1000000</Version><Definitions><Definition Name=""Fresh"" /></Definitions></Database>")
        Start(Sub(s)
                  s.CheckForApplicationUpdate = True
                  s.AutoInstallNewComicsDatabase = True
              End Sub)

        ' Pump's result is True only once the list shows Fresh, that is, once the new database has
        ' been installed and reloaded.
        Assert.True(Pump(Function() Listed().Contains("Fresh")))
        ' The served bytes are saved unchanged as the comics file.
        Assert.Equal(ServedDatabase, File.ReadAllBytes(Common.Locations.File.Comics))
        Assert.Equal(1000000, Comic.Service.Database.Version)
    End Sub

    <Fact>
    Public Sub SilentCheckThatFailsOrFindsNothingNewLeavesTheDatabase()
        Start()
        Dim before As Byte() = File.ReadAllBytes(Common.Locations.File.Comics)

        ' No database served: the check fails, and only the log says so.
        Helpers.Update.CheckForUpdate(True, True)
        Assert.Contains(Common.Logging.GetEntries(), Function(e) e.Text.Contains("update check") AndAlso e.Text.Contains("failed"))

        ' The same database version: nothing to install.
        ServedDatabase = before
        Helpers.Update.CheckForUpdate(True, True)
        Assert.Contains(Common.Logging.GetEntries(), Function(e) e.Text.Contains("are the newest"))
        Assert.Equal(before, File.ReadAllBytes(Common.Locations.File.Comics))
    End Sub

    <Fact>
    Public Sub RemoveArchiveAndComicInformationCountOnlyImagesAndFormatSizes()
        ' Only Helpers are used here, without starting the main window.
        Dim archive As String = Path.Combine(Common.Locations.Path.ComicsArchive, "Strips")
        ' sizes is the total length of b.png and of old\a.jpg, a picture in a subfolder.
        Dim sizes As Long = New FileInfo(Strip(archive, "b.png")).Length + New FileInfo(Strip(Path.Combine(archive, "old"), "a.jpg", Drawing.Imaging.ImageFormat.Jpeg)).Length
        ' This text is 11 bytes, because File.WriteAllText writes UTF-8 without a byte order mark.
        ' The "*.*" total below is therefore sizes + 11.
        File.WriteAllText(Path.Combine(archive, "notes.txt"), "not a strip")

        Dim files As List(Of String) = Helpers.Path.GetFiles(archive, Helpers.Imaging.SupportedFormats, True, SearchOption.AllDirectories)
        ' Only pictures are found: b.png in the folder itself comes before a.jpg from the
        ' subfolder, and notes.txt is skipped.
        Assert.Equal({"b.png", "a.jpg"}, files.Select(Function(f) Path.GetFileName(f)).ToArray)
        Assert.Equal(sizes, Helpers.Path.GetSize(archive, Helpers.Imaging.SupportedFormats, SearchOption.AllDirectories))
        Assert.Equal(sizes + 11, Helpers.Path.GetSize(archive, "*.*", SearchOption.AllDirectories))
        ' A folder that does not exist gives Nothing, not an empty list.
        Assert.Null(Helpers.Path.GetFiles(Path.Combine(Root, "missing"), "*.*", True, SearchOption.AllDirectories))

        ' 512 stays in bytes. 1536 / 1024 = 1.5 KB, and 3 × 1024 × 1024 is 3 MB. The expected
        ' numbers use N2 in the current culture, so the decimal separator matches.
        Assert.Equal("512 bytes", Helpers.Numeric.FormatBytes("%s%u", 512))
        Assert.Equal(1.5.ToString("N2") & " KB", Helpers.Numeric.FormatBytes("%s%u", 1536))
        Assert.Equal(3.0.ToString("N2") & " MB", Helpers.Numeric.FormatBytes("%s%u", 3 * 1024 * 1024))
    End Sub
End Class
