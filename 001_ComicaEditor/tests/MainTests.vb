''' <summary>
''' The editor's window as the program starts it, on comics files in a folder of the test's own
''' (XDG_CONFIG_HOME, which mono's ApplicationData folder follows). Shown under Xvfb.
''' </summary>
Public Class MainTests

    Private Shared ReadOnly ComicalFolder As String

    ''' <summary>
    ''' The shared constructor runs before any test, so XDG_CONFIG_HOME points at the test folder
    ''' before the first Main is created and the program reads its comics files from ComicalFolder.
    ''' The process id in the folder name keeps separate test runs apart.
    ''' </summary>
    Shared Sub New()
        Dim home As String = Path.Combine(Path.GetTempPath(), "comicaeditor-tests-" & Process.GetCurrentProcess().Id)
        ComicalFolder = Path.Combine(home, "Comical")
        Directory.CreateDirectory(ComicalFolder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
    End Sub

    Private Shared Sub WriteComics(fileName As String, ParamArray names As String())
        Dim definitions As String = String.Join("", names.Select(Function(n) String.Format(
            "<Definition Name=""{0}"" LatestComicUrl=""http://comics.example/{0}/"" PublisherUrl=""http://publisher.example/{0}"" />", n)))
        File.WriteAllText(Path.Combine(ComicalFolder, fileName), "<Database><Definitions>" & definitions & "</Definitions></Database>")
    End Sub

    Private Shared Function StartMain() As Comica.Editor.Forms.Main
        ' Every test starts from these two files, rewritten each time. Zeta is written before
        ' Alpha, yet the tests expect Alpha then Zeta, so they check that the list is sorted
        ' rather than kept in file order.
        WriteComics("Comics.xml", "Zeta", "Alpha")
        WriteComics("ComicsUser.xml", "Mine")
        Dim main As New Comica.Editor.Forms.Main()
        main.Show()
        ' Pumps the queued window messages so the work started by Show has run before the test
        ' asserts.
        Application.DoEvents()
        Return main
    End Function

    Private Shared Function Listed(main As Comica.Editor.Forms.Main) As String()
        Return main.lvwComics.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' Runs the action and returns the caption of the message box it shows, closing the box.
    ''' </summary>
    Private Shared Function MessageBoxCaption(action As Action) As String
        Dim caption As String = Nothing
        ' A Windows Forms timer ticks on the UI thread. MessageBox runs its own modal message
        ' loop, so the tick still fires while action is blocked inside the box, every 300 ms until
        ' a box is found.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    ' The box is recognised only by its form type's name. Every open form whose
                    ' type name contains "MessageBox" is read and closed on that tick.
                    If box.GetType().Name.Contains("MessageBox") Then
                        caption = box.Text
                        timer.Stop()
                        box.Close()
                    End If
                Next
            End Sub
        timer.Start()
        ' Returns once the box is closed. If the action shows no box, the timer is disposed
        ' afterwards and the caption stays Nothing.
        action()
        timer.Dispose()
        Return caption
    End Function

    <Fact>
    Public Sub SourceBoxListsComicsThenUserComics()
        Using main As Comica.Editor.Forms.Main = StartMain()
            ' Creating Main must register it as Common.Forms.Main, which the comic modules reach
            ' for the window.
            Assert.Same(main, Comica.Editor.Common.Forms.Main)
            Assert.Equal(New String() {"Alpha", "Zeta"}, Listed(main))
            ' A comic is selected first so the next step can show that switching the source clears
            ' the detail boxes.
            main.lvwComics.Items(1).Selected = True

            ' Index 1 of the source box is ComicsUser.xml, which holds only "Mine".
            main.cboSource.SelectedIndex = 1
            Assert.Equal(New String() {"Mine"}, Listed(main))
            ' The three texts are joined, so an empty result means all three boxes are empty.
            Assert.Equal("", main.txtComic_Name.Text & main.txtComic_Url.Text & main.txtComic_Publisher.Text)
            main.lvwComics.Items(0).Selected = True
            Assert.Equal("Mine", main.txtComic_Name.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingShowsTheDefinitionAndClearingEmptiesIt()
        Using main As Comica.Editor.Forms.Main = StartMain()
            main.lvwComics.Items(1).Selected = True
            Assert.Equal("Zeta", main.txtComic_Name.Text)
            Assert.Equal("http://comics.example/Zeta/", main.txtComic_Url.Text)
            Assert.Equal("http://publisher.example/Zeta", main.txtComic_Publisher.Text)

            main.lvwComics.SelectedItems.Clear()
            Assert.Equal("", main.txtComic_Name.Text & main.txtComic_Url.Text & main.txtComic_Publisher.Text)
            Assert.Equal("Please select a definition or add a new one", main.graHeader.Title)
        End Using
    End Sub

    <Fact>
    Public Sub BrokenFileShowsTheErrorBoxAndKeepsTheList()
        Using main As Comica.Editor.Forms.Main = StartMain()
            ' The user file is broken only after the window has loaded. The error shows only when
            ' the source switch reads the file again.
            File.WriteAllText(Path.Combine(ComicalFolder, "ComicsUser.xml"), "<Database><Definitions>")
            Assert.Equal("LoadComics", MessageBoxCaption(Sub() main.cboSource.SelectedIndex = 1))
            ' After the failed load, the earlier list from Comics.xml is still shown.
            Assert.Equal(New String() {"Alpha", "Zeta"}, Listed(main))
        End Using
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheWindow()
        ' No Using block here, because the click must close and dispose the form by itself.
        Dim main As Comica.Editor.Forms.Main = StartMain()
        Dim close As Button = main.graBottom.Controls.OfType(Of Button)().Single()
        Assert.Equal("Close", close.Text)
        ' The button must lie wholly inside the bottom panel's client area, so it isn't laid out
        ' off the visible panel.
        Assert.True(main.graBottom.ClientRectangle.Contains(close.Bounds))

        close.PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub ComicNameLinkShowsItsMessage()
        Using main As Comica.Editor.Forms.Main = StartMain()
            Dim link As LinkLabel = main.LinkLabel3
            ' A click on the link: LinkLabel raises LinkClicked from OnLinkClicked.
            Dim onLinkClicked = GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' OnLinkClicked is invoked through reflection with the label's first link, as a mouse
            ' click would do. The message box it shows must have the caption "Comic Name".
            Assert.Equal("Comic Name", MessageBoxCaption(
                Sub() onLinkClicked.Invoke(link, New Object() {New LinkLabelLinkClickedEventArgs(link.Links(0))})))
        End Using
    End Sub

End Class
