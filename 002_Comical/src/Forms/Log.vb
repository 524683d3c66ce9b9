Namespace Forms

    ''' <summary>
    ''' Tools > Display Log: the entries of Common.Logging, the library's own log among them.
    ''' </summary>
    Friend Class Log
        Inherits Form

        Friend WithEvents lvwLog As System.Windows.Forms.ListView
        Friend WithEvents btnClose As Button

        Public Sub New()
            Me.Text = "Log"
            Me.ClientSize = New Size(720, 400)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False

            ' Details view shows the three columns, and FullRowSelect highlights a whole entry.
            lvwLog = New System.Windows.Forms.ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
            lvwLog.Columns.Add("Time", 70)
            lvwLog.Columns.Add("Type", 80)
            lvwLog.Columns.Add("Entry", 550)
            btnClose = New Button With {.Text = "&Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

            ' Entries are read once, when the form is built, so entries logged later appear only
            ' after reopening it.
            For Each entry As Common.Logging.Entry In Common.Logging.GetEntries()
                ' Sub-items follow the column order: time of day, the type's enum name and the
                ' text.
                lvwLog.Items.Add(New ListViewItem(New String() {entry.Time.ToLongTimeString, entry.Type.ToString, entry.Text}))
            Next

            Me.Controls.Add(lvwLog)
            Me.Controls.Add(btnClose)
            ' Close acts as both accept and cancel button, so Enter and Escape close the form.
            Me.AcceptButton = btnClose
            Me.CancelButton = btnClose
        End Sub

    End Class

End Namespace
