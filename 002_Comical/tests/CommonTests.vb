Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Comical
Imports Comical.Comics
Imports VellaZa.Libraries.Comic

''' <summary>
''' The jobs of Comical.Common in the started main window, with ApplicationData in a folder of its
''' own.
''' </summary>
<Collection("Comical window")>
Public Class CommonTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder, which Dispose deletes, so files written by one test are never
    ''' seen by another.
    ''' </summary>
    Private ReadOnly Root As String = ComicalWindow.UseNewFolder("common-tests")
    ''' <summary>
    ''' Set by Start and replaced on each restart; Dispose closes it only if no test has already
    ''' disposed it.
    ''' </summary>
    Private Main As Forms.Main

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. The shipped
    ''' database is pointed into Root\Shipped, and that folder is created so a test can save there.
    ''' The log is cleared so log assertions see only this test's entries.
    ''' </summary>
    Public Sub New()
        Common.Locations.File.DefaultComics = Path.Combine(Root, "Shipped", "Comics.xml")
        Directory.CreateDirectory(Path.Combine(Root, "Shipped"))
        Common.Logging.Entries.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The settings test closes its first window itself; the IsDisposed check keeps Dispose
        ' from closing a window that is already gone.
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then Main.Close() : Main.Dispose()
        ' Settings.Main is shared, so it is reset here to keep one test's values from reaching the
        ' next.
        Common.Settings.Main = New Types.Settings
        ComicalWindow.DeleteFolder(Root)
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' Four definitions: Plain has empty URLs, Starred carries Data "*", Teen is rated Teen and
    ''' Loved is rated Adult. News and Changelog include the version, so version 1 gives "News 1",
    ''' which the news assertions check. The category, icon and log tests all rely on these four.
    ''' </summary>
    Private Shared Function NewDatabase(version As Integer) As Database
        Dim database As New Database With {.Version = version, .News = "News " & version, .Changelog = "Changes " & version}
        database.Definitions.Add(New Definition("Plain", "", "", Rating.Everyone, ""))
        database.Definitions.Add(New Definition("Starred", "http://127.0.0.1:9/", "", Rating.Everyone, "") With {.Data = "*"})
        database.Definitions.Add(New Definition("Teen", "http://127.0.0.1:9/", "", Rating.Teen, ""))
        database.Definitions.Add(New Definition("Loved", "http://127.0.0.1:9/", "", Rating.Adult, ""))
        Return database
    End Function

    ''' <summary>
    ''' Writes the user's comics (unless userVersion is Nothing), Loved as a favourite and the
    ''' settings, then starts the main window as Comical does.
    ''' </summary>
    Private Sub Start(Optional configure As Action(Of Types.Settings) = Nothing, Optional userVersion As Integer? = 1)
        ' When userVersion is Nothing, no user comics file is written, which is the first-start
        ' case of the shipped-comics theory.
        If userVersion.HasValue Then Utility.File.Save(NewDatabase(userVersion.Value), Common.Locations.File.Comics)
        ' The versions file is written only if it is missing. A restart in the same test therefore
        ' keeps the file the earlier window left, and Loved stays a favourite.
        If Not File.Exists(Common.Locations.File.ComicsVersions) Then
            Utility.File.Save(New List(Of VellaZa.Libraries.Comic.Version) From {New VellaZa.Libraries.Comic.Version("Loved") With {.IsFavourite = True}}, Common.Locations.File.ComicsVersions)
        End If
        ' A settings file is written only when configure is given, so a plain Start() reads back
        ' whatever an earlier window saved. Update checking is switched off before configure runs,
        ' so configure can still turn it on.
        If configure IsNot Nothing Then
            Dim settings As New Types.Settings With {.CheckForApplicationUpdate = False}
            configure(settings)
            Utility.File.Save(settings, Common.Locations.File.Settings)
        End If

        Main = New Forms.Main
        Main.Show()
        Pump(Function() True)
    End Sub

    ''' <summary>
    ''' Runs the action on a worker thread while this thread serves the window.
    ''' </summary>
    Private Shared Sub OnWorker(action As ThreadStart)
        ' The action runs off the UI thread while this thread keeps pumping, so window calls the
        ' action makes from the worker can still be handled here.
        Dim worker As New Thread(action)
        worker.Start()
        Pump(Function() Not worker.IsAlive)
        ' If Pump returns before the worker has ended, this assertion fails the test.
        Assert.False(worker.IsAlive)
    End Sub

    ''' <summary>
    ''' Starts a modal window of type T through show, works on it once it is open and closes it.
    ''' </summary>
    Private Shared Sub WithDialog(Of T As Form)(show As Action, work As Action(Of T))
        ' A Windows Forms timer ticks on this thread, and it keeps ticking inside the modal loop
        ' that show() starts, so it can find the dialog once it opens.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim window As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                                   If window Is Nothing Then Return
                                   ' The timer stops before work runs, so a second tick cannot run
                                   ' work again while work is still pumping messages.
                                   timer.Stop()
                                   work(window)
                                   ' If work has set a DialogResult, the modal loop is already
                                   ' ending. Otherwise Close ends it, so show() returns.
                                   If window.DialogResult = DialogResult.None Then window.Close()
                               End Sub
        timer.Start()
        show()
        timer.Dispose()
    End Sub

    ''' <summary>
    ''' The names are sorted, so assertions do not depend on the list's order.
    ''' </summary>
    Private Function Listed() As String()
        Return Main.lvwComics.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray
    End Function

#End Region

    <Fact>
    Public Sub SettingsChangedInTheGridAreClampedAppliedSavedAndReadBackOnTheNextStart()
        ' An interval of 30 minutes should give a timer interval of 30 × 60000 = 1,800,000 ms.
        Start(Sub(s) s.ComicUpdateCheckInterval = 30)
        Assert.Equal(30 * 60000, Main.tmrComicUpdateCheck.Interval)
        ' The location is set here so the restart below can check that it comes back.
        Main.Location = New Drawing.Point(60, 40)

        WithDialog(Of Forms.SettingsGrid)(AddressOf Common.Forms.ShowSettings,
            Sub(window)
                Dim settings As Object = window.grdSettings.SelectedObject
                ' The values are set through TypeDescriptor, the same way the property grid sets
                ' them, so the property setters run. The 5000 set here is read back below as 600.
                TypeDescriptor.GetProperties(settings)("NetworkTimeout").SetValue(settings, 5000)
                TypeDescriptor.GetProperties(settings)("ComicUpdateCheckInterval").SetValue(settings, 0)
                ' the archive folder resets to the profile's, which the grid shows as the default
                Dim archivePath As PropertyDescriptor = TypeDescriptor.GetProperties(settings)("ArchivePath")
                archivePath.SetValue(settings, Root)
                archivePath.ResetValue(settings)
                Assert.Equal(Common.Locations.Path.ComicsArchive, archivePath.GetValue(settings))
                Assert.False(archivePath.ShouldSerializeValue(settings))
            End Sub)

        ' 5000 was stored as 600. The service receives the value in milliseconds: 600 × 1000 =
        ' 600000.
        Assert.Equal(600, Common.Settings.Main.NetworkTimeout)
        ' An interval of 0 leaves the update-check timer disabled.
        Assert.False(Main.tmrComicUpdateCheck.Enabled)
        Assert.Equal(600000, Comic.Service.Settings.NetworkTimeout)

        ' The splitter distance and window location are expected to be saved on close.
        ' Settings.Main is replaced before the restart, so the values checked below can only come
        ' from disk.
        Main.SplitContainer.SplitterDistance = 200
        Main.Close()
        Common.Settings.Main = New Types.Settings
        Start()
        Assert.Equal(600, Common.Settings.Main.NetworkTimeout)
        Assert.Equal(0, Common.Settings.Main.ComicUpdateCheckInterval)
        Assert.Equal(200, Main.SplitContainer.SplitterDistance)
        Assert.Equal(New Drawing.Point(60, 40), Main.Location)
    End Sub

    ''' <summary>
    ''' Rows: Nothing means there is no user file, so the shipped version 7 is copied. Version 5 is
    ''' older than 7, so it is replaced. Version 9 is newer, so the user's database is kept.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, 7)>
    <InlineData(5, 7)>
    <InlineData(9, 9)>
    Public Sub ShippedComicsAreCopiedAtFirstStartAndReplaceOnlyAnOlderDatabase(userVersion As Integer?, expected As Integer)
        Utility.File.Save(NewDatabase(7), Common.Locations.File.DefaultComics)
        Start(userVersion:=userVersion)

        Assert.Equal(expected, Comic.Service.Database.Version)
        Assert.Equal(expected, Utility.File.Load(Of Database)(Common.Locations.File.Comics).Version)
        ' Only the version-5 row expects the "has been upgraded" log entry. GetValueOrDefault
        ' turns Nothing into 0, which does not equal 5.
        Assert.Equal(userVersion.GetValueOrDefault() = 5, Common.Logging.GetEntries().Exists(Function(e) e.Text.Contains("has been upgraded")))
    End Sub

    <Fact>
    Public Sub CategoriesStandAtTheirIndexesInTheCulturesWordAndFilterTheList()
        ' The culture is en-US only while the window builds its category words, which gives "My
        ' Favorite Comics". It is then restored, so later tests run in the usual culture.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
            Start()
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try

        Dim items = Main.cboCategory.Items.Cast(Of VellaZa.Suite.Controls.ImageComboItem).ToList
        Assert.Equal(11, items.Count)
        ' Of the 11 items, only indexes 5 and 7 are separators.
        Assert.Equal({5, 7}, Enumerable.Range(0, 11).Where(Function(n) items(n).IsSeperator).ToArray)
        Assert.Equal("My Favorite Comics", items(3).Text)

        ' Keys are combo indexes and values are the sorted names the list must show for each.
        ' Index 4 lists nothing, and index 5, a separator, lists all four comics.
        Dim expected As New Dictionary(Of Integer, String()) From {
            {3, {"Loved"}}, {6, {"Starred"}}, {9, {"Teen"}}, {10, {"Loved"}}, {4, {}},
            {5, {"Loved", "Plain", "Starred", "Teen"}}}
        For Each pair In expected
            Main.cboCategory.SelectedIndex = pair.Key
            Assert.Equal(pair.Value, Listed())
        Next
        ' The last pair selects separator 5, and the combo is then expected to be back at index 0.
        Assert.Equal(0, Main.cboCategory.SelectedIndex)
    End Sub

    <Fact>
    Public Sub ListIconsFollowTheComicsState()
        Start()
        ' Loved is a favourite through the versions file written by Start, so its icon starts as
        ' "Favourite".
        Dim item As ListViewItem = Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Loved")
        Assert.Equal("Favourite", item.ImageKey)

        Dim loved As Definition = DirectCast(item.Tag, Definition)
        loved.IsNew = True
        ' The same update is checked from a worker thread here and from this thread on the next
        ' call.
        OnWorker(Sub() Common.Gui.SetListviewItemImage(item, False))
        Assert.Equal("FavouriteUpdated", item.ImageKey)

        ' With IsFavourite cleared and IsDownloadedNew set, the key changes to
        ' "UpdatedDownloaded".
        loved.IsDownloadedNew = True
        loved.IsFavourite = False
        Common.Gui.SetListviewItemImage(item, False)
        Assert.Equal("UpdatedDownloaded", item.ImageKey)
        Assert.Equal(Enumeration.ListviewItemImage.Virtual, Common.Gui.GetListviewItemImage(New Types.VirtualComic("v", Root)))
    End Sub

    <Fact>
    Public Sub SplashProgressStripAndAltTextShowFromAWorkerThread()
        Start()
        ' The strip is 40×20 in 24-bit colour, with one red pixel at (0,0) so the flip can be
        ' traced.
        Using strip As New Drawing.Bitmap(40, 20, Drawing.Imaging.PixelFormat.Format24bppRgb)
            strip.SetPixel(0, 0, Drawing.Color.Red)
            OnWorker(Sub()
                         Common.Gui.SplashText("Title", "one||two", Enumeration.SplashTextType.Fatal)
                         Common.Gui.SetProgressDisplayPanel(True, "Downloading")
                         Common.Gui.SetComicImage(New Definition.ComicItem With {.Image = strip})
                         Common.Gui.DisplayComicAltText("alt & text")
                     End Sub)

            Assert.True(Main.graInformation.Visible)
            ' The "||" in the body is shown as a line break.
            Assert.Equal("one" & Environment.NewLine & "two", Main.labBody.Text)
            Assert.True(Main.graDownload.Visible)
            Assert.Equal("Downloading", Main.labDownload.Text)
            Assert.True(Main.picComic.Visible)
            Assert.False(Main.panelWelcome.Visible)
            Assert.True(Main.graAltText.Visible)
            ' The alt text is kept unchanged in the label's Tag, ampersand included.
            Assert.Equal("alt & text", Main.labAltText.Tag)
            ' The strip is centred in the panel: (client width − 40) \ 2, using integer division.
            Assert.Equal((Main.panelContainer.ClientSize.Width - 40) \ 2, Main.picComic.Left)
            ' The strip was given in 24-bit colour and is shown as 32-bit ARGB.
            Assert.Equal(Drawing.Imaging.PixelFormat.Format32bppArgb, Main.picComic.Image.PixelFormat)
            Main.mnuEdit_Rotation_FlipHorizontal.PerformClick()
            ' A horizontal flip moves the red pixel from x = 0 to x = 40 − 1 = 39.
            Assert.Equal(Drawing.Color.Red.ToArgb, DirectCast(Main.picComic.Image, Drawing.Bitmap).GetPixel(39, 0).ToArgb)

            Main.mnuEdit_Rotation_Clockwise.PerformClick()
            Main.mnuEdit_Zoom_In.PerformClick()
            ' Rotating clockwise turns 40×20 into 20×40, and one zoom step makes it 25×50, that is
            ' 1.25 times.
            Assert.Equal(New Drawing.Size(25, 50), Main.picComic.Size)

            Main.mnuEdit_ClearComicImage.PerformClick()
            Common.Gui.SplashText(Nothing, Nothing, Enumeration.SplashTextType.Hide)
            Assert.True(Main.panelWelcome.Visible)
            Assert.False(Main.graInformation.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WheelScrollsALargeStripDownAndKeepsItsHorizontalOffset()
        Start()
        ' A 3000×3000 strip is larger than the panel, so the panel can scroll both ways.
        Using strip As New Drawing.Bitmap(3000, 3000)
            Common.Gui.SetComicImage(New Definition.ComicItem With {.Image = strip})
            ' AutoScrollPosition is set with positive values and read back as negative ones, which
            ' is how Windows Forms reports scroll offsets.
            Main.panelContainer.AutoScrollPosition = New Drawing.Point(500, 0)
            ' OnMouseWheel is protected, so it is called through reflection with a delta of −120,
            ' one notch downward.
            GetType(Control).GetMethod("OnMouseWheel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.picComic, {New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120)})
            ' One notch scrolls 120 pixels down, and the horizontal offset stays at 500.
            Assert.Equal(New Drawing.Point(-500, -120), Main.panelContainer.AutoScrollPosition)
        End Using
    End Sub

    <Fact>
    Public Sub FullScreenTurnsBlackAndBack()
        Start()
        Main.mnuTools_FullScreen.PerformClick()
        Assert.True(Common.Gui.IsFullscreen)
        Assert.Equal(Drawing.Color.Black, Main.panelWelcome.LeftColor)
        Assert.True(Main.SplitContainer.Panel1Collapsed)

        ' Leaving full screen brings back the window colour, the white welcome panel and the list
        ' panel.
        Main.mnuTools_FullScreen.PerformClick()
        Assert.False(Common.Gui.IsFullscreen)
        Assert.Equal(Drawing.SystemColors.Window, Main.panelContainer.BackColor)
        Assert.Equal(Drawing.Color.White, Main.panelWelcome.LeftColor)
        Assert.False(Main.SplitContainer.Panel1Collapsed)
    End Sub

    <Fact>
    Public Sub LogNewsAndAboutShowTheirText()
        Start()
        ' Plain has empty URLs, and its update check is expected to log a Fatal entry that begins
        ' with "Plain: ".
        Dim broken As Definition = Comic.Service.GetComicByName("Plain")
        broken.CheckForUpdate(Comic.Service)

        ' The forms are created but never shown; their text is read straight from their controls.
        ' "News 1" and "Changes 1" come from the version-1 database.
        Using log As New Forms.Log, news As New Forms.DatabaseNews, about As New Forms.About
            Assert.Contains(log.lvwLog.Items.Cast(Of ListViewItem), Function(i) i.SubItems(1).Text = "Fatal" AndAlso i.SubItems(2).Text.StartsWith("Plain: "))
            Assert.Equal("News 1", news.txtNews.Text)
            Assert.Equal("Changes 1", news.txtChangelog.Text)
            Assert.Contains(My.Application.Info.Version.ToString, about.labAbout.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ImportedDirectoriesListAsVirtualComicsAsCopyOrLink()
        Start()
        Dim folder As String = Path.Combine(Root, "Pictures")
        Directory.CreateDirectory(folder)
        Using image As New Drawing.Bitmap(5, 5)
            image.Save(Path.Combine(folder, "1.png"), Drawing.Imaging.ImageFormat.Png)
        End Using

        ' The link option records the folder under a section named after the comic in the virtual
        ' comics INI file, and the new comic is selected.
        WithDialog(Of Forms.ImportDirectory)(Sub() Common.Forms.ShowImportDirectory(folder),
            Sub(window)
                window.txtName.Text = "Linked"
                window.optLink.Checked = True
                window.btnImport.PerformClick()
            End Sub)
        Assert.Equal(folder, Helpers.INI.ReadString("Linked", "Path", "", Common.Locations.File.ComicsVirtual))
        Assert.Equal("Linked", Main.lvwComics.SelectedItems(0).Text)

        ' Copying returns Nothing and puts the picture under the archive. Another import named
        ' Copied, or one named Plain after a definition, returns a value instead of Nothing.
        Assert.Null(Forms.ImportDirectory.Import(folder, "Copied", False))
        Assert.True(File.Exists(Path.Combine(Common.Locations.Path.ComicsArchive, "Copied", "1.png")))
        Assert.NotNull(Forms.ImportDirectory.Import(folder, "Copied", True))
        Assert.NotNull(Forms.ImportDirectory.Import(folder, "Plain", True))

        ' After a reload, both the linked and the copied comic are listed as virtual comics with
        ' the "Virtual" icon.
        Main.mnuComics_Definitions_Reload.PerformClick()
        For Each name As String In {"Linked", "Copied"}
            Dim item As ListViewItem = Main.lvwComics.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name)
            Assert.IsType(Of Types.VirtualComic)(item.Tag)
            Assert.Equal("Virtual", item.ImageKey)
        Next
    End Sub

    <Fact>
    Public Sub TrayIconFollowsTheSettingTogglesTheWindowAndBlinksForNewComics()
        Start(Sub(s) s.ShowTrayIcon = True)
        Assert.True(Main.Systray.Visible)

        Common.Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.ComicalNew, True)
        Assert.Same(Common.Gui.SystrayIconNew, Main.Systray.Icon)
        Assert.True(Main.tmrComicUpdatesAvailable.Enabled)
        Common.Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.Comical, False)
        Assert.Same(Common.Gui.SystrayIcon, Main.Systray.Icon)
        Assert.False(Main.tmrComicUpdatesAvailable.Enabled)

        Main.mnuMinimiseToSystay.PerformClick()
        Assert.True(Common.Gui.IsHidden)
        Assert.False(Main.Visible)
        Main.ctxSystray_ToggleWindow.PerformClick()
        Assert.False(Common.Gui.IsHidden)
        Assert.True(Main.Visible)

        Common.Settings.Main.ShowTrayIcon = False
        Common.Settings.Apply()
        Assert.False(Main.Systray.Visible)
    End Sub

End Class
