Namespace Common

    Friend Module Settings

#Region " Declarations "

        ''' <summary>
        ''' The user's settings: defaults until Load reads Settings.xml, edited by the settings
        ''' window's grid.
        ''' </summary>
        Friend Main As New Types.Settings

        ''' <summary>
        ''' Windows until DetectOS has run.
        ''' </summary>
        Friend OSPlatform As Enumeration.OsPlatform = Enumeration.OsPlatform.Windows

#End Region

#Region " Methods "

        Friend Sub DetectOS()
            Select Case Environment.OSVersion.Platform
                Case PlatformID.MacOSX
                    OSPlatform = Enumeration.OsPlatform.MacOSX
                Case PlatformID.Unix
                    ' Mono reports Unix on Mac OS X too; only the Mac has this folder.
                    If IO.Directory.Exists("/System/Library/CoreServices") Then
                        OSPlatform = Enumeration.OsPlatform.MacOSX
                    Else
                        OSPlatform = Enumeration.OsPlatform.Linux
                    End If
                Case Else
                    OSPlatform = Enumeration.OsPlatform.Windows
            End Select
        End Sub

        ''' <summary>
        ''' Reads Settings.xml from ApplicationData; a missing or unreadable file gives the
        ''' defaults. The serializer goes through the setters, so their clamps hold.
        ''' </summary>
        Friend Sub Load()
            Dim loaded As Types.Settings = Nothing

            Try
                loaded = VellaZa.Libraries.Comic.Utility.File.Load(Of Types.Settings)(Locations.File.Settings)
            Catch ex As Exception
                Logging.Add(Enumeration.LogType.Warning, "The settings could not be read: " & ex.Message)
            End Try

            If loaded Is Nothing Then loaded = New Types.Settings
            Main = loaded
        End Sub

        Friend Sub Save()
            Main.ComicalVersion = My.Application.Info.Version.ToString

            Dim message As String = Nothing
            Try
                message = VellaZa.Libraries.Comic.Utility.File.Save(Main, Locations.File.Settings)
            Catch ex As Exception
                message = ex.Message
            End Try

            If message IsNot Nothing Then
                Logging.Add(Enumeration.LogType.Warning, "The settings could not be saved: " & message)
            End If
        End Sub

        ''' <summary>
        ''' Puts the settings into effect on the main window, its timers and tray icon, and the
        ''' comics library. The window's bounds are only set before it is first shown, so applying
        ''' after the settings window does not move it.
        ''' </summary>
        Friend Sub Apply()
            Dim form As Global.Comical.Forms.Main = Forms.Main
            If form Is Nothing Then Return

            If form.IsStartingUp AndAlso Not Main.MainWindow.IsEmpty Then
                ' Bounds that no longer touch any screen (a monitor removed) are ignored.
                For Each display As Screen In Screen.AllScreens
                    If display.WorkingArea.IntersectsWith(Main.MainWindow) Then
                        form.StartPosition = FormStartPosition.Manual
                        form.Bounds = Main.MainWindow
                        Exit For
                    End If
                Next
            End If

            Try
                form.SplitContainer.SplitterDistance = Main.SplitterX
            Catch ex As Exception
                ' Out of the container's range; the splitter stays where it is.
            End Try

            If form.Systray IsNot Nothing Then
                form.Systray.Visible = Main.ShowTrayIcon
            End If
            form.mnuMinimiseToSystay.Enabled = Main.ShowTrayIcon

            ' The interval is in minutes; 0 switches the automatic check off.
            If Main.ComicUpdateCheckInterval > 0 Then
                form.tmrComicUpdateCheck.Interval = Main.ComicUpdateCheckInterval * 60000
                form.tmrComicUpdateCheck.Enabled = True
            Else
                form.tmrComicUpdateCheck.Enabled = False
            End If
            form.tmrScheduledDownloading.Enabled = Main.ScheduledUpdates

            If Comics.Comic.Service IsNot Nothing Then
                With Comics.Comic.Service.Settings
                    ' The library counts its time-out in milliseconds.
                    .NetworkTimeout = Main.NetworkTimeout * 1000
                    .NetworkReadBuffer = Main.NetworkReadBuffer
                    .CacheDuration = Main.ComicImageCacheTimeout
                End With
            End If

            Comics.Comic.CurrentCategory = CType(Main.LastSelectedCategory, Enumeration.ComicsCategory)

            Gui.SetImagePosition()
        End Sub

#End Region

    End Module

End Namespace
