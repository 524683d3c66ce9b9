' VellaZa.Libraries.Comic's example: loads a comics database with the user's merged into it,
' checks every comic for a new strip, downloads the latest strip of one, steps to its previous and
' next strips, marks it read and saves the versions, printing what each step returned.
' mono VellaZa.Libraries.Comic.Example.exe Comics.xml ComicsUser.xml WORK-FOLDER [COMIC NAME]
' Exits with 1 when the definitions don't load, 2 when no comic has the name.
Public Module Example
    Function Main(args As String()) As Integer
        Dim work As String = args(2)
        Directory.CreateDirectory(work)

        Using comics As New Comics(args(0), args(1), Path.Combine(work, "ComicsVersions.xml"))
            AddHandler comics.DebugLog, Sub(logType, definition, data) Console.WriteLine("  log " & logType.ToString & ": " & definition.Name & ": " & data)

            Dim loaded As Boolean = comics.Load()
            Console.WriteLine("Load: " & loaded)
            If Not loaded Then Return 1
            Console.WriteLine("  " & comics.Database.Name & " version " & comics.Database.Version & ": " & comics.Database.Definitions.Count & " comics")
            Dim name As String = If(args.Length > 3, args(3), comics.Database.Definitions(0).Name)
            Dim comic As Definition = comics.GetComicByName(name)
            If comic Is Nothing Then
                Console.WriteLine("No comic is named " & name & ".")
                Return 2
            End If
            ' The download below looks the strip up again right after the check, so no cache; the strips stay in the work folder.
            comics.Settings.CacheDuration = 0
            comics.Settings.DeleteImageAfterDownload = False

            Console.WriteLine("CheckForComicUpdates:")
            comics.CheckForComicUpdates()
            For Each definition As Definition In comics.Database.Definitions
                Console.WriteLine(String.Format("  {0,-18} custom={1,-5} new={2,-5} version={3}", definition.Name, definition.IsCustom, definition.IsNew, definition.Version))
            Next

            Dim latest As Definition.ComicItem = comic.Download(Nothing, work)
            Show("Download " & comic.Name, latest)
            Console.WriteLine("  AlreadyExists=" & comic.AlreadyExists & ", IsNew=" & comic.IsNew)

            Dim previous As Definition.ComicItem = comic.GetPreviousComicUrl()
            Show("GetPreviousComicUrl", previous)
            If previous IsNot Nothing Then
                Show("Download previous", comic.Download(Nothing, work, previous))
                Show("GetNextComicUrl from the previous page", comic.GetNextComicUrl(previous.DownloadedFrom))
            End If

            comic.MarkAsRead()
            comics.SaveVersions()
            Console.WriteLine("MarkAsRead, SaveVersions: IsNew=" & comic.IsNew & ", stored version " & comics.GetVersionByName(comic.Name).ComicVersion)
        End Using
        Return 0
    End Function

    Private Sub Show(title As String, item As Definition.ComicItem)
        Console.WriteLine(title & ":")
        If item Is Nothing Then
            Console.WriteLine("  Nothing")
            Return
        End If
        Console.WriteLine("  image " & item.ImageUrl & If(item.TitleText.Length > 0, " (""" & item.TitleText & """)", ""))
        Console.WriteLine("  page  " & item.DownloadedFrom)
        If item.DownloadedFile.Length > 0 Then Console.WriteLine("  file  " & item.DownloadedFile & If(File.Exists(item.DownloadedFile), ", " & New FileInfo(item.DownloadedFile).Length & " bytes", ", missing"))
        If item.Image IsNot Nothing Then Console.WriteLine("  " & item.Image.Width & "x" & item.Image.Height & " image")
    End Sub
End Module
