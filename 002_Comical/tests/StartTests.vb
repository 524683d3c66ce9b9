Imports System.Reflection
Imports System.Windows.Forms
Imports Comical
Imports VellaZa.Libraries.Comic

''' <summary>
''' Comical started as the program starts it, through My.MyApplication, with ApplicationData in a
''' folder of its own and the Comics.xml shipped beside the program.
''' </summary>
<Collection("Comical window")>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' Starts Comical the way the program does and checks what its main window shows, then drags
    ''' the comic image and checks how far the view scrolls. The test objects are created through
    ''' the program's own classes. They share Common.Locations and Common.Settings with each other.
    ''' The xUnit collection attribute keeps these tests from running alongside other tests in the
    ''' "Comical window" collection. Each test begins in the constructor and ends in Dispose.
    ''' </summary>
    Private ReadOnly Root As String = ComicalWindow.UseNewFolder("start-tests")
    Private ReadOnly Shipped As String = Path.Combine(Path.GetDirectoryName(GetType(Forms.Main).Assembly.Location), "Comics.xml")

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts with the default comics
        ' pointing at the shipped file.
        Common.Locations.File.DefaultComics = Shipped
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the program saves settings, so the settings are replaced here to keep one test's
        ' values out of the next.
        Common.Settings.Main = New Types.Settings
        ComicalWindow.DeleteFolder(Root)
    End Sub

    ''' <summary>
    ''' The program's start, which looks at its window once it is shown and then closes it.
    ''' </summary>
    Friend Class StartedComical
        Inherits Global.Comical.My.MyApplication

        Friend Listed As String()
        Friend Caption As String
        Friend StillStarting As Boolean = True

        Protected Overrides Sub OnCreateMainForm()
            MyBase.OnCreateMainForm()
            ' Shown fires after start-up has filled the window, so the list, caption and start-up
            ' flag are read at that moment.
            AddHandler MainForm.Shown, Sub()
                                           Dim main As Forms.Main = DirectCast(MainForm, Forms.Main)
                                           Listed = main.lvwComics.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                                           Caption = main.Text
                                           StillStarting = main.IsStartingUp
                                           ' The Close is queued instead of called, so it runs
                                           ' after the Shown handler returns; closing the main
                                           ' form then ends Run.
                                           main.BeginInvoke(New MethodInvoker(AddressOf main.Close))
                                       End Sub
        End Sub
    End Class

    <Fact>
    Public Sub StartListsTheShippedComicsAndClosingSavesTheSettings()
        Dim comical As New StartedComical
        comical.Run(New String() {})

        Dim database As Database = Utility.File.Load(Of Database)(Shipped)
        Assert.NotEmpty(database.Definitions)
        ' The window must list the shipped definition names in sorted order and nothing else.
        Assert.Equal(database.Definitions.Select(Function(d) d.Name).OrderBy(Function(n) n), comical.Listed)
        Assert.Equal("Comical", comical.Caption)
        Assert.False(comical.StillStarting)
        ' These two files only exist if closing the window saved the comics and the settings.
        Assert.True(File.Exists(Common.Locations.File.Comics))
        Assert.True(File.Exists(Common.Locations.File.Settings))
    End Sub

    <Fact>
    Public Sub DraggingTheComicImagePansIt()
        Dim main As New Forms.Main
        main.Show()
        Try
            ' The 3000 by 3000 image is bigger than the panel, so the panel has room to scroll;
            ' DoEvents lets the layout take the new size.
            Common.Gui.SetComicImage(New Definition.ComicItem With {.Image = New Drawing.Bitmap(3000, 3000)})
            Application.DoEvents()
            Dim raise = Sub(name As String, x As Integer, y As Integer)
                            ' OnMouseDown, OnMouseMove and OnMouseUp are protected members of
                            ' Control, so reflection raises them on the picture box.
                            GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main.picComic, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                        End Sub

            raise("OnMouseDown", 200, 200)
            raise("OnMouseMove", 150, 120)
            raise("OnMouseUp", 150, 120)

            ' The drag moves by 150-200 = -50 and 120-200 = -80. AutoScrollPosition reports a
            ' scrolled view as negative numbers, so (-50, -80) means the view moved 50 right and
            ' 80 down.
            Assert.Equal(New Drawing.Point(-50, -80), main.panelContainer.AutoScrollPosition)
        Finally
            main.Close()
        End Try
    End Sub

End Class
