Namespace Forms

    ''' <summary>
    ''' Comics > News &amp; Changelog: the News and Changelog of the loaded comics database.
    ''' </summary>
    Friend Class DatabaseNews
        Inherits Form

        Friend WithEvents tabDatabase As TabControl
        Friend WithEvents txtNews As TextBox
        Friend WithEvents txtChangelog As TextBox
        Friend WithEvents btnClose As Button

        Public Sub New()
            ' The service's database is used when there is one; otherwise a new Database is
            ' created so the title and tabs are built without null checks.
            Dim database As VellaZa.Libraries.Comic.Database = Nothing
            If Comics.Comic.Service IsNot Nothing Then database = Comics.Comic.Service.Database
            If database Is Nothing Then database = New VellaZa.Libraries.Comic.Database

            Me.Text = "News & Changelog - " & database.Name & " (version " & database.Version.ToString & ")"
            Me.ClientSize = New Size(560, 420)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False

            txtNews = NewTextBox(database.News)
            txtChangelog = NewTextBox(database.Changelog)
            tabDatabase = New TabControl With {.Dock = DockStyle.Fill}
            tabDatabase.TabPages.Add("News")
            tabDatabase.TabPages.Add("Changelog")
            ' Tab indexes 0 and 1 follow the order in which the pages were added.
            tabDatabase.TabPages(0).Controls.Add(txtNews)
            tabDatabase.TabPages(1).Controls.Add(txtChangelog)
            ' The button is added after the tab control, so it docks first at the bottom and the
            ' tabs fill the rest.
            btnClose = New Button With {.Text = "&Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

            Me.Controls.Add(tabDatabase)
            Me.Controls.Add(btnClose)
            Me.AcceptButton = btnClose
            Me.CancelButton = btnClose
        End Sub

        ''' <summary>
        ''' Lone line feeds of the XML file become the line breaks a text box shows.
        ''' </summary>
        Private Function NewTextBox(ByVal text As String) As TextBox
            ' Nothing becomes an empty string so the Replace calls below can't fail.
            If text Is Nothing Then text = ""
            ' CRLF is first reduced to LF so existing pairs don't become CR CR LF. Example: "a"
            ' CRLF "b" LF "c" becomes "a" LF "b" LF "c", then "a" CRLF "b" CRLF "c"; Trim drops
            ' leading and trailing whitespace.
            text = text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf).Trim()
            Return New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Text = text}
        End Function

    End Class

End Namespace
