Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports Comical

''' <summary>
''' What the tests of the main window share: ApplicationData in a folder of the test's own, and
''' the window's messages served while a test waits.
''' </summary>
Friend Module ComicalWindow

    ''' <summary>
    ''' Points every Common.Locations path into a new folder named from prefix, and returns it.
    ''' </summary>
    Friend Function UseNewFolder(prefix As String) As String
        Dim root As String = Path.Combine(Path.GetTempPath(), prefix & "-" & Guid.NewGuid.ToString("N"))
        Common.Locations.Path.ApplicationData = root
        Common.Locations.Path.ComicsArchive = Path.Combine(root, "Archive")
        Common.Locations.File.Comics = Path.Combine(root, "Comics.xml")
        Common.Locations.File.ComicsUser = Path.Combine(root, "ComicsUser.xml")
        Common.Locations.File.ComicsVersions = Path.Combine(root, "ComicsVersions.xml")
        Common.Locations.File.ComicsVirtual = Path.Combine(root, "ComicsVirtual.ini")
        Common.Locations.File.Settings = Path.Combine(root, "Settings.xml")
        Directory.CreateDirectory(Common.Locations.Path.ComicsArchive)
        Return root
    End Function

    ''' <summary>
    ''' Saves the settings and starts the main window as Comical does.
    ''' </summary>
    Friend Function Start(settings As Types.Settings) As Forms.Main
        Common.Settings.Main = settings
        Common.Settings.Save()
        Dim main As New Forms.Main
        main.Show()
        Pump(Function() True)
        Return main
    End Function

    ''' <summary>
    ''' Serves the window's messages until done is True or the seconds have passed.
    ''' </summary>
    Friend Function Pump(done As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If done() Then Return True
            Thread.Sleep(20)
        Loop While Date.Now < until
        Return False
    End Function

    ''' <summary>
    ''' Starts the listener on a free port of this machine, handing each request to serve, and
    ''' returns its address.
    ''' </summary>
    Friend Function Listen(listener As HttpListener, serve As Action(Of HttpListenerContext)) As String
        Dim address As String = "http://127.0.0.1:" & New Random().Next(20000, 40000) & "/"
        listener.Prefixes.Add(address)
        listener.Start()
        Dim accept As AsyncCallback = Nothing
        accept = Sub(result As IAsyncResult)
                     Dim context As HttpListenerContext
                     Try
                         context = listener.EndGetContext(result)
                         listener.BeginGetContext(accept, Nothing)
                     Catch
                         Return
                     End Try
                     serve(context)
                 End Sub
        listener.BeginGetContext(accept, Nothing)
        Return address
    End Function

    Friend Sub DeleteFolder(root As String)
        Try
            Directory.Delete(root, True)
        Catch
        End Try
    End Sub

End Module
