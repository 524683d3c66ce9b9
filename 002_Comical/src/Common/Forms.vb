Namespace Common

    Friend Module Forms

#Region " Declarations "

        ''' <summary>
        ''' Set by Main_Load and cleared last when it closes; Gui and Settings work on it.
        ''' </summary>
        Friend Main As Global.Comical.Forms.Main

        ''' <summary>
        ''' The open archive browser, or Nothing.
        ''' </summary>
        Friend ArchiveBrowser As Global.Comical.Forms.ArchiveBrowser

#End Region

#Region " Methods "

        Friend Sub ShowArchiveBrowser()
            If ArchiveBrowser IsNot Nothing Then
                ArchiveBrowser.Show()
                ArchiveBrowser.Activate()
                Return
            End If

            ArchiveBrowser = New Global.Comical.Forms.ArchiveBrowser
            AddHandler ArchiveBrowser.FormClosed, AddressOf ArchiveBrowser_FormClosed
            Settings.Main.ArchiveBrowserOpen = True
            ArchiveBrowser.Show()
        End Sub

        Private Sub ArchiveBrowser_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
            ArchiveBrowser = Nothing
            ' While the main window closes, its settings are already saved with the browser open.
            If Main IsNot Nothing Then Settings.Main.ArchiveBrowserOpen = False
        End Sub

        ''' <summary>
        ''' The options window for a folder to import; after an import the list is reloaded and
        ''' the new virtual comic selected.
        ''' </summary>
        Friend Sub ShowImportDirectory(ByVal path As String)
            Using window As New Global.Comical.Forms.ImportDirectory(path)
                If window.ShowDialog(Main) <> DialogResult.OK Then Return
                SelectComic(window.ComicName)
            End Using
        End Sub

        ''' <summary>
        ''' Reloads the comics list and selects the comic of that name, if it lists.
        ''' </summary>
        Private Sub SelectComic(ByVal name As String)
            If Main Is Nothing Then Return
            Main.mnuComics_Definitions_Reload.PerformClick()

            For Each item As ListViewItem In Main.lvwComics.Items
                If String.Compare(item.Text, name, True) = 0 Then
                    Main.lvwComics.SelectedItems.Clear()
                    item.Selected = True
                    item.Focused = True
                    item.EnsureVisible()
                    Exit For
                End If
            Next
        End Sub

        Friend Sub ShowDatabase()
            Using window As New Global.Comical.Forms.DatabaseNews
                window.ShowDialog(Main)
            End Using
        End Sub

        Friend Sub ShowLog()
            Using window As New Global.Comical.Forms.Log
                window.ShowDialog(Main)
            End Using
        End Sub

        ''' <summary>
        ''' The grid edits Settings.Main in place; on close the settings are applied and saved.
        ''' </summary>
        Friend Sub ShowSettings()
            Using window As New Global.Comical.Forms.SettingsGrid
                window.ShowDialog(Main)
            End Using

            Settings.Apply()
            Settings.Save()
        End Sub

        Friend Sub ShowAbout()
            Using window As New Global.Comical.Forms.About
                window.ShowDialog(Main)
            End Using
        End Sub

#End Region

    End Module

End Namespace
