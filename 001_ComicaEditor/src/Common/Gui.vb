' Fills and reads controls on the shared main form, so Forms.Main must be assigned before any
' member here runs. The order of the source list matters, because LoadComics turns its selected
' index into a database file.
Namespace Common

    Friend Class Gui

#Region " Properties "

        ''' <summary>
        ''' Main window header.
        ''' </summary>
        ''' <value>The text to display.</value>
        ''' <returns>The current text of the header.</returns>
        Public Shared Property HeaderText() As String
            Get
                Return Forms.Main.graHeader.Title
            End Get
            Set(ByVal value As String)
                Forms.Main.graHeader.Title = value
            End Set
        End Property

#End Region

#Region " Methods "

        Friend Shared Sub SetupMain()
            Forms.Main.cboSource.Items.AddRange( _
                New Object() {"Comics.xml", "ComicsUser.xml"})
            With Forms.Main.cboSource
                ' Index 0 selects Comics.xml, and LoadComics treats index 1 as the user database,
                ' so these two entries must keep this order.
                .SelectedIndex = 0
            End With
            With Forms.Main.cboComic_Rating
                .Items.AddRange(New Object() _
                    {"Everyone", "Teen", "Adult"})
                .SelectedIndex = 0
            End With
        End Sub

        Friend Shared Sub DisplayComics()
            Dim itmComic As VellaZa.Libraries.Comic.Definition
            Dim itmComics As ListViewItem

            ' BeginUpdate and EndUpdate hold back repainting, so the list redraws once after every
            ' item has been added.
            Forms.Main.lvwComics.BeginUpdate()

            Forms.Main.lvwComics.Items.Clear()
            ' Mono's Clear raises no SelectedIndexChanged, so the boxes are emptied here.
            Forms.Main.SelectedDefinition = Nothing

            For Each itmComic In Forms.Main.Comics.Database.Definitions
                itmComics = New ListViewItem(itmComic.Name)
                ' Each item keeps its definition in Tag, so the definition can be read back from
                ' the item rather than looked up by name.
                itmComics.Tag = itmComic
                Forms.Main.lvwComics.Items.Add(itmComics)
            Next

            Forms.Main.lvwComics.EndUpdate()
        End Sub

#End Region

    End Class

End Namespace
