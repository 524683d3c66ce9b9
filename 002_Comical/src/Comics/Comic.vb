#Region " Imports "

Imports System.IO
Imports VellaZa.Libraries.Comic

#End Region

Namespace Comics

  ''' <summary>
  ''' The comic controller of the program: the library's Comics object, the category, comic and
  ''' strip being shown, and the comic-wide actions of the menus.
  ''' </summary>
  Friend Module Comic

#Region " Properties "

    ''' <summary>
    ''' Created by Main_Load; Logging.LogStartupInformation takes its DebugLog event.
    ''' </summary>
    Friend Service As VellaZa.Libraries.Comic.Comics
    Friend Property CurrentCategory As Enumeration.ComicsCategory = Enumeration.ComicsCategory.AllComics
    Friend Property CurrentComic As Definition
    ''' <summary>
    ''' The file of the strip on screen, or Nothing when no archived strip is shown.
    ''' </summary>
    Friend Property CurrentFilename As String

#End Region

#Region " Methods "

    ''' <summary>
    ''' Runs the action on the main form's thread, waiting for it; worker threads use it for every
    ''' change to the window.
    ''' </summary>
    Friend Sub RunOnForm(action As Action)
      Dim form As Form = Common.Forms.Main
      If form IsNot Nothing AndAlso form.IsHandleCreated AndAlso form.InvokeRequired Then
        form.Invoke(action)
      Else
        action()
      End If
    End Sub

    ''' <summary>
    ''' Link when the virtual comics file has a section of that name, Copy when it is a folder of
    ''' the archive, else Unknown.
    ''' </summary>
    Friend Function GetVirtualComicType(name As String) As Enumeration.VirtualType
      Dim sections As List(Of String) = Helpers.INI.GetSectionNames(Common.Locations.File.ComicsVirtual)
      If sections IsNot Nothing AndAlso sections.Contains(name) Then Return Enumeration.VirtualType.Link
      If Directory.Exists(Path.Combine(Common.Locations.Path.ComicsArchive, name)) Then Return Enumeration.VirtualType.Copy
      Return Enumeration.VirtualType.Unknown
    End Function

    ''' <summary>
    ''' Selects the next new comic after the selected one (wrapping round), and downloads it when
    ''' asked.
    ''' </summary>
    Friend Sub SelectNextNewComic(download As Boolean)
      Dim list As ListView = Common.Forms.Main.lvwComics
      If list.Items.Count = 0 Then Return
      Dim start As Integer = If(list.SelectedItems.Count > 0, list.SelectedItems(0).Index, -1)

      For n As Integer = 1 To list.Items.Count
        Dim item As ListViewItem = list.Items((start + n) Mod list.Items.Count)
        If TypeOf item.Tag Is Definition AndAlso DirectCast(item.Tag, Definition).IsNew Then
          list.SelectedItems.Clear()
          item.Selected = True
          item.Focused = True
          item.EnsureVisible()
          If download AndAlso Not Comics.Download.IsDownloadingComic Then
            Comics.Download.DownloadSelectedComic(New Comics.Download.ComicDownloadParameters(item))
          End If
          Return
        End If
      Next

      Common.Gui.SplashText("View Next New Comic", "There are no new comics in this category.", Enumeration.SplashTextType.Information)
    End Sub

    ''' <summary>
    ''' Sends a report for each selected comic to the author's server.
    ''' </summary>
    Friend Sub ReportComics(reportType As Enumeration.ReportType)
      Dim names As New List(Of String)

      Try
        For Each item As ListViewItem In Common.Forms.Main.lvwComics.SelectedItems
          If TypeOf item.Tag Is Definition Then
            Dim def As Definition = DirectCast(item.Tag, Definition)
            Dim values As New Specialized.NameValueCollection From {
              {"type", reportType.ToString},
              {"comic", def.Name},
              {"url", def.LatestComicUrl},
              {"version", def.Version},
              {"comical", My.Application.Info.Version.ToString}
            }
            Using client As New System.Net.WebClient
              client.UploadValues(My.Settings.AuthorServerUrl.TrimEnd("/"c) & "/comics", values)
            End Using
            names.Add(def.Name)
          End If
        Next
      Catch ex As Exception
        Common.Logging.Add(Enumeration.LogType.Warning, "Comic report failed: " & ex.Message)
        Common.Gui.SplashText("Report Comic", "The report couldn't be sent.||" & ex.Message, Enumeration.SplashTextType.Fatal)
        Return
      End Try

      If names.Count > 0 Then
        Common.Gui.SplashText("Report Comic", "Thank you. Reported as " & reportType.ToString & ":||" & String.Join(", ", names), Enumeration.SplashTextType.Success)
      End If
    End Sub

#End Region

  End Module

End Namespace
