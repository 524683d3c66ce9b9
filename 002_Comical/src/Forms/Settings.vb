Namespace Forms

    ''' <summary>
    ''' Tools > Settings: a property grid on Common.Settings.Main. The grid writes through the
    ''' properties' setters, so their clamps hold; Common.Forms.ShowSettings applies and saves on
    ''' close.
    ''' </summary>
    Friend Class SettingsGrid
        Inherits Form

        Friend WithEvents grdSettings As PropertyGrid
        Friend WithEvents btnClose As Button

        Public Sub New()
            Me.Text = "Settings"
            Me.ClientSize = New Size(460, 560)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False

            grdSettings = New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = Common.Settings.Main}
            btnClose = New Button With {.Text = "&Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

            Me.Controls.Add(grdSettings)
            Me.Controls.Add(btnClose)
            Me.AcceptButton = btnClose
            Me.CancelButton = btnClose
        End Sub

    End Class

End Namespace
