Imports System.IO

Namespace Forms

''' <summary>
''' The archive browser window (Common.Forms.ArchiveBrowser): the strips of the comic's archive, and
''' a toolbar to open their folder, delete or bookmark a strip and download the comic's previous
''' strips from its website.
''' </summary>
Friend Class ArchiveBrowser
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Friend WithEvents tbrMain As ToolStrip
    Friend WithEvents tbrMain_OpenContainingFolder As ToolStripButton
    Friend WithEvents tbrMain_Delete As ToolStripButton
    Friend WithEvents tbrMain_Bookmark As ToolStripButton
    Friend WithEvents tbrWebArchive_DownloadPrevious As ToolStripButton
    ''' <summary>
    ''' Holds only file names, in the same order as Comics.Archive.List, so a list index is also an
    ''' index into that list.
    ''' </summary>
    Friend WithEvents lstArchive As ListBox

    ''' <summary>
    ''' Set while the list is filled or selected in code, so no strip is displayed for it.
    ''' </summary>
    Private IsRefreshing As Boolean

#End Region

    Public Sub New()
        Me.tbrMain_OpenContainingFolder = New ToolStripButton("Open Folder") With {.ToolTipText = "Open the containing folder (F3)"}
        Me.tbrMain_Delete = New ToolStripButton("Delete") With {.ToolTipText = "Delete this strip (Shift+Delete)"}
        Me.tbrMain_Bookmark = New ToolStripButton("Bookmark") With {.ToolTipText = "Bookmark this strip (Ctrl+B)"}
        Me.tbrWebArchive_DownloadPrevious = New ToolStripButton("Download Previous") With {.ToolTipText = "Download the previous strips from the comic's website"}
        Me.tbrMain = New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Me.tbrMain.Items.AddRange(New ToolStripItem() {Me.tbrMain_OpenContainingFolder, Me.tbrMain_Delete, Me.tbrMain_Bookmark, New ToolStripSeparator, Me.tbrWebArchive_DownloadPrevious})
        Me.lstArchive = New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

        Me.Controls.Add(Me.lstArchive)
        ' The toolbar is added last, so it docks first and takes the top edge; the Fill list then
        ' gets the space that is left.
        Me.Controls.Add(Me.tbrMain)
        Me.Text = "Archive Browser"
        Me.ClientSize = New Size(480, 480)
        Me.ShowInTaskbar = False
        ' KeyPreview lets the form's KeyUp see the shortcut keys even while the list has focus.
        Me.KeyPreview = True
    End Sub

#Region "Form Methods"

    Private Sub ArchiveBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty rectangle means no bounds were saved, so the default start position is kept.
        Dim bounds As Rectangle = Common.Settings.Main.ArchiveBrowser
        If Not bounds.IsEmpty Then
            ' Bounds set with a non-manual StartPosition would be moved when the form is shown, so
            ' Manual comes first.
            Me.StartPosition = FormStartPosition.Manual
            Me.Bounds = bounds
        End If

        Me.RefreshList()
    End Sub

    ''' <summary>
    ''' Bounds are saved only in the Normal state, so closing while minimised or maximised keeps the
    ''' last normal size and place.
    ''' </summary>
    Private Sub ArchiveBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Common.Forms clears ArchiveBrowser and ArchiveBrowserOpen once it has closed.
        If Me.WindowState = FormWindowState.Normal Then Common.Settings.Main.ArchiveBrowser = Me.Bounds
    End Sub

    Private Sub ArchiveBrowser_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.F3
                Me.tbrMain_OpenContainingFolder.PerformClick()
            ' Delete acts here with or without Shift; only the B shortcut checks a modifier.
            Case Keys.Delete
                Me.tbrMain_Delete.PerformClick()
            Case Keys.B
                If e.Control Then Me.tbrMain_Bookmark.PerformClick()
        End Select
    End Sub

    Private Sub lstArchive_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstArchive.SelectedIndexChanged
        ' Code-driven changes and a cleared selection, which gives -1, display nothing.
        If Me.IsRefreshing OrElse Me.lstArchive.SelectedIndex = -1 Then Return
        ' The list index maps straight into Comics.Archive.List, because RefreshList fills both in
        ' the same order.
        Comics.Archive.Display(Comics.Archive.List(Me.lstArchive.SelectedIndex))
        Common.Gui.DisplayComicAltText(Nothing)
    End Sub

#End Region

#Region "Toolbar"

    Private Sub tbrMain_OpenContainingFolder_Click(sender As Object, e As EventArgs) Handles tbrMain_OpenContainingFolder.Click
        ' The archive folder is the fallback; when a strip is shown, its own folder is opened
        ' instead.
        Dim folder As String = Comics.Archive.Folder
        If Comics.Comic.CurrentFilename IsNot Nothing Then folder = Path.GetDirectoryName(Comics.Comic.CurrentFilename)
        ' With no folder, or one that no longer exists, nothing happens and no message is shown.
        If folder Is Nothing OrElse Not Directory.Exists(folder) Then Return

        Try
            Helpers.General.Open(folder)
        Catch ex As Exception
            MessageBox.Show("There was a problem opening the comic's folder." & ControlChars.NewLine & ControlChars.NewLine & _
                            "    Error: " & ex.Message, "Open Containing Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub tbrMain_Delete_Click(sender As Object, e As EventArgs) Handles tbrMain_Delete.Click
        Dim file As String = Comics.Comic.CurrentFilename
        If file Is Nothing Then Return
        ' The index is taken before deletion so the strip that moves into this slot can be shown
        ' after the rescan; it is -1 when the file isn't listed.
        Dim index As Integer = Comics.Archive.List.IndexOf(file)

        ' The strip goes to the recycle bin where the system has one.
        If Not VellaZa.Libraries.Comic.Utility.File.Delete(file, True) AndAlso Not VellaZa.Libraries.Comic.Utility.File.Delete(file, False) Then
            ' Both the recycle-bin delete and the permanent delete failed, so the archive is left
            ' as it was.
            MessageBox.Show("The strip couldn't be deleted. Is it in use?" & ControlChars.NewLine & ControlChars.NewLine & "    File: " & file, "Delete Strip", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Comics.Archive.Rescan()
        If Comics.Archive.List.Count = 0 Then
            Comics.Archive.Display(Nothing)
        Else
            ' The index is clamped into the shorter list. Example: five strips, index 4 deleted,
            ' four remain, Min(Max(4, 0), 3) = 3 shows the new last strip; deleting index 2 shows
            ' the strip that was at 3; -1 becomes 0.
            Comics.Archive.Display(Comics.Archive.List(Math.Min(Math.Max(index, 0), Comics.Archive.List.Count - 1)))
        End If
    End Sub

    Private Sub tbrMain_Bookmark_Click(sender As Object, e As EventArgs) Handles tbrMain_Bookmark.Click
        Dim file As String = Comics.Comic.CurrentFilename
        ' Same condition under which SetButtons enables the button: a shown file, a non-virtual
        ' archive and a current definition.
        If file Is Nothing OrElse Comics.Archive.IsVirtual OrElse Comics.Comic.CurrentComic Is Nothing Then Return

        ' A second click on the bookmarked strip removes the bookmark.
        If file = Comics.ArchiveBrowser.BookmarkedFilename Then
            Comics.ArchiveBrowser.BookmarkedFilename = Nothing
        Else
            Comics.ArchiveBrowser.BookmarkedFilename = file
        End If
        ' SetButtons updates the button's Checked state to match the new bookmark.
        Me.SetButtons()
    End Sub

    Private Sub tbrWebArchive_DownloadPrevious_Click(sender As Object, e As EventArgs) Handles tbrWebArchive_DownloadPrevious.Click
        ' The button toggles: while a web download runs it stops it, otherwise it starts one, but
        ' only for archives that aren't virtual.
        If Comics.ArchiveBrowser.IsDownloadingWebArchive Then
            Comics.ArchiveBrowser.StopAutomatedPreviousComicDownload()
        ElseIf Not Comics.Archive.IsVirtual Then
            Comics.ArchiveBrowser.StartAutomatedPreviousComicDownload()
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Lists the archive's strips and selects the one shown.
    ''' </summary>
    Friend Sub RefreshList()
        ' Clearing and refilling the list raise SelectedIndexChanged; the flag keeps those events
        ' from displaying strips.
        Me.IsRefreshing = True
        Me.lstArchive.BeginUpdate()
        Me.lstArchive.Items.Clear()
        For Each file As String In Comics.Archive.List
            Me.lstArchive.Items.Add(Path.GetFileName(file))
        Next
        Me.lstArchive.EndUpdate()
        Me.IsRefreshing = False

        ' SelectFile sets its own guard, so it runs after the fill is finished and the flag is
        ' reset.
        Me.SelectFile(Comics.Comic.CurrentFilename)
    End Sub

    ''' <summary>
    ''' Selects the file's entry without displaying it again.
    ''' </summary>
    Friend Sub SelectFile(file As String)
        Me.IsRefreshing = True
        ' A Nothing file or one missing from the archive gives -1, which clears the selection.
        Dim index As Integer = If(file Is Nothing, -1, Comics.Archive.List.IndexOf(file))
        ' An index past the items, as when the archive changed but the list wasn't refilled,
        ' leaves the selection as it was instead of failing.
        If index < Me.lstArchive.Items.Count Then Me.lstArchive.SelectedIndex = index
        Me.IsRefreshing = False

        ' Only the last part of the archive folder's path is added to the title.
        Me.Text = "Archive Browser" & If(Comics.Archive.Folder Is Nothing, "", " - " & Path.GetFileName(Comics.Archive.Folder))
        Me.SetButtons()
    End Sub

    Friend Sub SetButtons()
        Dim file As String = Comics.Comic.CurrentFilename
        ' True only for an archive that belongs to a comic definition, not a virtual one.
        Dim isComic As Boolean = Not Comics.Archive.IsVirtual AndAlso Comics.Comic.CurrentComic IsNot Nothing

        Me.tbrMain_Delete.Enabled = file IsNot Nothing
        Me.tbrMain_Bookmark.Enabled = file IsNot Nothing AndAlso isComic
        ' Checked only when the shown strip is the bookmarked one.
        Me.tbrMain_Bookmark.Checked = file IsNot Nothing AndAlso isComic AndAlso file = Comics.ArchiveBrowser.BookmarkedFilename
        Me.tbrWebArchive_DownloadPrevious.Checked = Comics.ArchiveBrowser.IsDownloadingWebArchive
        Me.tbrWebArchive_DownloadPrevious.Text = If(Comics.ArchiveBrowser.IsDownloadingWebArchive, "Stop Downloading", "Download Previous")
    End Sub

#End Region

End Class
End Namespace
