#Region " Imports "

Imports System.Threading
Imports VellaZa.Libraries.Comic

#End Region

Namespace Comics

  ''' <summary>
  ''' Checks comics for new strips on UpdateCheckerThreads worker threads, and holds the flags of
  ''' the longer comic work (catching up, downloading all unread).
  ''' </summary>
  Friend Module Update

#Region " Properties "

    Friend Property IsCheckingForUpdates As Boolean
    Friend Property IsCatchingUp As Boolean
    Friend Property IsDownloadingAllUnread As Boolean
    ''' <summary>
    ''' Set before a check started by the timers or the menu; such a check takes only favourites
    ''' when UpdateCheckType says so. Cleared when the check ends.
    ''' </summary>
    Friend Property IsAutoComicUpdateCheck As Boolean
    Friend Property StopPressed As Boolean
    ''' <summary>
    ''' While catching up, the strips met that were already in the archive.
    ''' </summary>
    Friend Property CatchingUpExistsCount As Integer

    Private ReadOnly PendingItems As New Queue(Of ListViewItem)
    Private ReadOnly Checked As New List(Of ListViewItem)
    Private ReadOnly Workers As New List(Of Thread)
    Private RunningWorkers As Integer

#End Region

#Region " Methods "

    ''' <summary>
    ''' Checks the comics of these items for a new strip; their icons show Checking, then Updated
    ''' or Failed.
    ''' </summary>
    Friend Sub CheckForComicUpdates(items As List(Of ListViewItem))
      If IsCheckingForUpdates Then Return
      Dim onlyFavourites As Boolean = IsAutoComicUpdateCheck AndAlso Common.Settings.Main.UpdateCheckType = Enumeration.UpdateCheckType.Favourites
      IsAutoComicUpdateCheck = False

      SyncLock PendingItems
        PendingItems.Clear()
        Checked.Clear()
        For Each item As ListViewItem In items
          If TypeOf item.Tag Is Definition Then
            If Not onlyFavourites OrElse DirectCast(item.Tag, Definition).IsFavourite Then
              PendingItems.Enqueue(item)
              item.ImageKey = Enumeration.ListviewItemImage.Checking.ToString
            End If
          End If
        Next
      End SyncLock
      If PendingItems.Count = 0 Then Return

      IsCheckingForUpdates = True
      StopPressed = False
      With Common.Forms.Main
        .mnuStop.Enabled = True
        .mnuStop.Visible = True
        .mnuComics_CheckForUpdates.Enabled = False
        .mnuComics_ForceStopUpdateCheck.Enabled = True
      End With

      Workers.Clear()
      RunningWorkers = Math.Min(Math.Max(Common.Settings.Main.UpdateCheckerThreads, 1), PendingItems.Count)
      For n As Integer = 1 To RunningWorkers
        Dim worker As New Thread(AddressOf CheckComics) With {.Name = "Comic Update Checker", .IsBackground = True}
        Workers.Add(worker)
        worker.Start()
      Next
    End Sub

    Private Sub CheckComics()
      Try
        Do
          Dim item As ListViewItem
          SyncLock PendingItems
            If StopPressed OrElse PendingItems.Count = 0 Then Exit Do
            item = PendingItems.Dequeue()
          End SyncLock

          Dim def As Definition = DirectCast(item.Tag, Definition)
          Try
            def.CheckForUpdate(Comic.Service)
          Catch ex As Exception
            ' A request cut off by ForceStop keeps its connection, and later requests to the site wait for it.
            If TypeOf ex Is ThreadAbortException Then Net.ServicePointManager.FindServicePoint(New Uri(def.LatestComicUrl)).CloseConnectionGroup(Nothing)
            Common.Logging.Add(Enumeration.LogType.Fatal, def.Name & ": update check failed: " & ex.Message)
          End Try

          SyncLock PendingItems
            Checked.Add(item)
          End SyncLock

          If def.LastUpdateCheck = Date.MinValue AndAlso Not def.WithinCacheTimeout Then
            Download.SetItemImage(item, Enumeration.ListviewItemImage.Fail)
          Else
            Common.Gui.SetListviewItemImage(item, False)
          End If
        Loop
      Finally
        If Interlocked.Decrement(RunningWorkers) = 0 Then Finish()
      End Try
    End Sub

    ''' <summary>
    ''' Ends the check at once: its threads are aborted.
    ''' </summary>
    Friend Sub ForceStop()
      If Not IsCheckingForUpdates Then Return
      StopPressed = True

      Dim aborted As Thread() = Workers.ToArray
      For Each worker As Thread In aborted
        If worker.IsAlive AndAlso worker IsNot Thread.CurrentThread Then
          Try
            worker.Abort()
          Catch ex As Exception
          End Try
        End If
      Next

      ' A worker aborted before its Try block began never counts itself out, so the check is
      ' finished for it once every worker has ended.
      Dim ender As New Thread(Sub()
                                For Each worker As Thread In aborted
                                  worker.Join()
                                Next
                                If Interlocked.Exchange(RunningWorkers, 0) > 0 Then Finish()
                              End Sub) With {.IsBackground = True}
      ender.Start()
    End Sub

    Private Sub Finish()
      Dim newComics As Integer
      Dim items As List(Of ListViewItem)

      SyncLock PendingItems
        PendingItems.Clear()
        items = New List(Of ListViewItem)(Checked)
      End SyncLock

      Comic.RunOnForm(Sub()
                        With Common.Forms.Main
                          ' Items left unchecked lose their Checking icon.
                          For Each item As ListViewItem In .lvwComics.Items
                            If item.ImageKey = Enumeration.ListviewItemImage.Checking.ToString Then Common.Gui.SetListviewItemImage(item, False)
                          Next
                          .mnuComics_CheckForUpdates.Enabled = True
                          If Not Download.IsDownloadingComic AndAlso Not IsCatchingUp AndAlso Not IsDownloadingAllUnread AndAlso Not ArchiveBrowser.IsDownloadingWebArchive Then .mnuStop.Visible = False
                        End With
                      End Sub)

      For Each item As ListViewItem In items
        If DirectCast(item.Tag, Definition).IsNew Then newComics += 1
      Next

      Comic.Service.SaveVersions()
      IsCheckingForUpdates = False
      StopPressed = False

      If newComics > 0 AndAlso Common.Gui.IsHidden Then
        Comic.RunOnForm(Sub()
                          Common.Gui.DisplaySystrayIcon(Enumeration.SystrayIcon.ComicalNew, True)
                          If Common.Settings.Main.ShowTrayNotifications AndAlso Common.Forms.Main.Systray IsNot Nothing Then
                            Common.Forms.Main.Systray.ShowBalloonTip(Common.Settings.Main.ShowTrayNotificationsTime * 1000, "Comical", newComics.ToString & " comic(s) have new strips.", ToolTipIcon.Info)
                          End If
                        End Sub)
      End If
    End Sub

#End Region

  End Module

End Namespace
