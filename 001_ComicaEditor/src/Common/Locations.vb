' Builds the per-user paths of the two comics databases and loads one of them into the main form.
' LoadComics assigns a new Comics object to the main form before calling Load. If Load fails, that
' new object stays assigned and the displayed list is not rebuilt.
Namespace Common

    Friend Class Locations

#Region " Properties "

        Friend Class Path

            ''' <summary>
            ''' Set once when the class is first used, and both database file paths below are built
            ''' under this folder.
            ''' </summary>
            Friend Shared ApplicationData As String = _
                IO.Path.Combine( _
                    Environment.GetFolderPath( _
                        Environment.SpecialFolder.ApplicationData), _
                    "Comical")

        End Class

        Friend Class File

            Friend Shared Comics As String = _
                IO.Path.Combine(Path.ApplicationData, "Comics.xml")

            Friend Shared ComicsUser As String = _
                IO.Path.Combine(Path.ApplicationData, "ComicsUser.xml")

        End Class

        Friend Class Web

            Friend Const Comical As String = _
                "http://software.author.example/?id=comical"

            Friend Const Author As String = _
                "http://www.author.example"

        End Class

#End Region

#Region " Methods "

        Friend Shared Sub LoadComics(ByVal comicIndex As Integer)
            Dim strComics As String = File.Comics

            ' Only index 1 picks the user file, and any other value, such as -1 or 2, falls back
            ' to Comics.xml.
            If comicIndex = 1 Then
                strComics = File.ComicsUser
            End If

            Forms.Main.Comics = _
                New VellaZa.Libraries.Comic.Comics(strComics, Nothing, Nothing)
            If Not Forms.Main.Comics.Load Then
                MessageBox.Show( _
                    "Error loading selected comics database.", "LoadComics", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Gui.DisplayComics()
        End Sub

#End Region

    End Class

End Namespace
