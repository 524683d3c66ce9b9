Namespace Forms

    ''' <summary>
    ''' File > Import Directory (and a folder dropped on the comics list): imports a folder of
    ''' images as a virtual comic, either as a copy inside the archive or as a link written to
    ''' ComicsVirtual.
    ''' </summary>
    Friend Class ImportDirectory
        Inherits Form

        Friend WithEvents labDirectory As Label
        Friend WithEvents labName As Label
        Friend WithEvents txtName As TextBox
        Friend WithEvents optCopy As RadioButton
        Friend WithEvents optLink As RadioButton
        Friend WithEvents btnImport As Button
        Friend WithEvents btnCancel As Button

        ''' <summary>
        ''' The folder to import, fixed when the form is created.
        ''' </summary>
        Private ReadOnly Directory As String

        ''' <summary>
        ''' The name the imported comic lists under.
        ''' </summary>
        Friend ReadOnly Property ComicName As String
            Get
                ' Trimmed, so leading or trailing spaces never reach the name checks in Import.
                Return txtName.Text.Trim()
            End Get
        End Property

        Public Sub New(ByVal directory As String)
            Me.Directory = directory

            Me.Text = "Import Directory"
            Me.ClientSize = New Size(440, 190)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.MaximizeBox = False

            labDirectory = New Label With {.Location = New Point(12, 12), .Size = New Size(416, 32), .Text = "Directory: " & directory}
            labName = New Label With {.Location = New Point(12, 52), .AutoSize = True, .Text = "Comic name:"}
            ' The name starts as the last segment of the directory's path, taken by GetLastPath.
            txtName = New TextBox With {.Location = New Point(100, 49), .Width = 328, .Text = VellaZa.Libraries.Comic.Utility.Path.GetLastPath(directory)}
            ' Copy is checked by default; both options share one container and exclude each other,
            ' so optLink.Checked alone decides the mode.
            optCopy = New RadioButton With {.Location = New Point(12, 82), .Size = New Size(416, 20), .Checked = True, _
                .Text = "Copy: the images are copied into Comical's archive"}
            optLink = New RadioButton With {.Location = New Point(12, 106), .Size = New Size(416, 20), _
                .Text = "Link: Comical browses the directory where it is"}
            ' No DialogResult is set here, so the dialog stays open after a failed import and the
            ' user can change the name.
            btnImport = New Button With {.Text = "&Import", .Location = New Point(272, 152)}
            btnCancel = New Button With {.Text = "Cancel", .Location = New Point(353, 152), .DialogResult = DialogResult.Cancel}

            Me.Controls.AddRange(New Control() {labDirectory, labName, txtName, optCopy, optLink, btnImport, btnCancel})
            Me.AcceptButton = btnImport
            Me.CancelButton = btnCancel
        End Sub

        Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
            ' Import is Shared, so the same checks and work also run without this form.
            Dim failure As String = Import(Directory, ComicName, optLink.Checked)

            If failure IsNot Nothing Then
                MessageBox.Show(failure, "Import Directory", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Setting DialogResult closes the modal dialog only after a successful import.
            Me.DialogResult = DialogResult.OK
        End Sub

        ''' <summary>
        ''' Imports the directory under the name; Nothing on success, else what went wrong.
        ''' </summary>
        Friend Shared Function Import(ByVal directory As String, ByVal name As String, ByVal asLink As Boolean) As String
            ' The name must be non-empty, unchanged by ValidateFileName and free of "]", since it
            ' becomes a folder name or the section name in ComicsVirtual, where "]" would end the
            ' section header.
            If name Is Nothing OrElse name.Length = 0 OrElse name <> VellaZa.Libraries.Comic.Utility.File.ValidateFileName(name) OrElse name.Contains("]") Then
                Return "Please enter a name for the comic that can also be a directory's name."
            End If

            ' The name is checked first, so a bad name is reported even when the directory is also
            ' missing.
            If Not IO.Directory.Exists(directory) Then Return "The directory doesn't exist: " & directory

            ' A name clashes when it is already a virtual comic or a definition of the loaded
            ' service.
            If Comics.Comic.GetVirtualComicType(name) <> Enumeration.VirtualType.Unknown OrElse _
                (Comics.Comic.Service IsNot Nothing AndAlso Comics.Comic.Service.GetComicByName(name) IsNot Nothing) Then
                Return "A comic named " & name & " already exists. Please choose another name."
            End If

            ' A link writes only the INI entry; no image is copied and the directory stays where
            ' it is.
            If asLink Then
                ' The comics list reads the Path key of each section.
                If Not Helpers.INI.WriteString(Common.Locations.File.ComicsVirtual, name, "Path", directory) Then
                    Return "The link could not be written to " & Common.Locations.File.ComicsVirtual & "."
                End If
                Common.Logging.Add(Enumeration.LogType.Information, "Imported " & directory & " as the linked comic " & name & ".")
                Return Nothing
            End If

            ' A copy lives in a folder with the comic's name under the comics archive.
            Dim destination As String = IO.Path.Combine(Common.Locations.Path.ComicsArchive, name)
            Try
                ' CopyDirectory without overwrite throws when a file already exists at the
                ' destination; that and any other error are returned as the message.
                My.Computer.FileSystem.CopyDirectory(directory, destination)
            Catch ex As Exception
                Return "The directory could not be copied into " & destination & ": " & ex.Message
            End Try

            ' Both successful paths log the import before returning Nothing.
            Common.Logging.Add(Enumeration.LogType.Information, "Imported " & directory & " as a copy in " & destination & ".")
            Return Nothing
        End Function

    End Class

End Namespace
