Namespace Forms

    ''' <summary>
    ''' Help > About: the program's name, version, description and copyright.
    ''' </summary>
    Friend Class About
        Inherits Form

        ''' <summary>
        ''' These three controls are created in the constructor below, which sets the whole layout
        ''' in code.
        ''' </summary>
        Friend WithEvents picIcon As PictureBox
        Friend WithEvents labAbout As Label
        Friend WithEvents btnOK As Button

        Public Sub New()
            Me.Text = "About " & My.Application.Info.Title
            Me.ClientSize = New Size(400, 170)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.MaximizeBox = False

            ' The Zoom mode fits the icon resource into the 32 by 32 box whatever its own size.
            picIcon = New PictureBox With {.Location = New Point(12, 12), .Size = New Size(32, 32), .SizeMode = PictureBoxSizeMode.Zoom, .Image = My.Resources.film32}
            labAbout = New Label With {.Location = New Point(56, 12), .Size = New Size(332, 110), .Text = _
                My.Application.Info.Title & " " & My.Application.Info.Version.ToString & vbNewLine & vbNewLine & _
                "A comic reader: it downloads, archives and browses comic strips." & vbNewLine & vbNewLine & My.Application.Info.Copyright}
            ' Setting DialogResult on the button closes the modal dialog without a Click handler.
            btnOK = New Button With {.Text = "OK", .Location = New Point(313, 135), .DialogResult = DialogResult.OK}

            Me.Controls.AddRange(New Control() {picIcon, labAbout, btnOK})
            ' OK serves as both accept and cancel button, so Enter and Escape both close the
            ' dialog with DialogResult.OK.
            Me.AcceptButton = btnOK
            Me.CancelButton = btnOK
        End Sub

    End Class

End Namespace
