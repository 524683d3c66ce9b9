' The main editor form records itself in Common.Forms.Main on load and has Common.Gui set it up.
' Choosing a source in cboSource asks Common.Locations.LoadComics to load that list. Selecting a
' row in lvwComics reads the Definition from the row's Tag and passes it to SelectedDefinition,
' whose setter fills or clears the name, URL and publisher boxes.
Namespace Forms
    Partial Friend Class Main
        Private _selectedDefinition As VellaZa.Libraries.Comic.Definition
        Friend Comics As VellaZa.Libraries.Comic.Comics
        Friend InRegExBuilder As Boolean

        Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            ' The form is stored first, so it is already in place when SetupMain runs.
            Common.Forms.Main = Me
            Common.Gui.SetupMain()
        End Sub

        Private Sub cboSource_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSource.SelectedIndexChanged
            ' The combo item order must match LoadComics: Comics.xml, then ComicsUser.xml.
            Common.Locations.LoadComics(cboSource.SelectedIndex)
        End Sub

        Public Property SelectedDefinition() As VellaZa.Libraries.Comic.Definition
            Get
                Return _selectedDefinition
            End Get
            Set(ByVal value As VellaZa.Libraries.Comic.Definition)
                _selectedDefinition = value
                ' Nothing clears all three boxes, so no details from an earlier selection remain.
                If value IsNot nothing
                    txtComic_Name.Text = value.Name
                    txtComic_Url.Text = value.LatestComicUrl
                    txtComic_Publisher.Text = value.PublisherUrl
                Else
                    txtComic_Name.Clear()
                    txtComic_Url.Clear()
                    txtComic_Publisher.Clear()
                End If
            End Set
        End Property


        Private Sub lvwComics_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwComics.SelectedIndexChanged
            Dim selectedDef As VellaZa.Libraries.Comic.Definition = Nothing

            ' With no selection, selectedDef stays Nothing, so the setter clears the fields.
            If lvwComics.SelectedItems.Count > 0 Then
                ' Only the first selected row counts, and a Tag of another type makes CType throw.
                selectedDef = CType(lvwComics.SelectedItems(0).Tag, VellaZa.Libraries.Comic.Definition)
            Else
                Common.Gui.HeaderText = "Please select a definition or add a new one"
            End If

            SelectedDefinition = selectedDef
        End Sub

        Private Sub graBottom_Button1Clicked(sender As Object, e As EventArgs) Handles graBottom.Button1Clicked
            Me.Close()
        End Sub

        Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
            MessageBox.Show("To be implemented, mang.", "Comic Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class
End Namespace
