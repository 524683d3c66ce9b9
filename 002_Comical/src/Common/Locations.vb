Namespace Common

    Friend Class Locations

#Region " Properties "

        Friend Class Path

            ''' <summary>
            ''' Per-user application-data folder; the comics, versions, virtual comics and settings
            ''' files sit directly under it.
            ''' </summary>
            Friend Shared ApplicationData As String = _
                IO.Path.Combine( _
                    Environment.GetFolderPath( _
                        Environment.SpecialFolder.ApplicationData), _
                    "Comical")

            ''' <summary>
            ''' The default ArchivePath; every folder in it that no definition names lists as a
            ''' virtual comic.
            ''' </summary>
            Friend Shared ComicsArchive As String = _
                IO.Path.Combine(ApplicationData, "Archive")

            ''' <summary>
            ''' The folder of Comical.exe, where the shipped Comics.xml and Comical.txt are.
            ''' </summary>
            Friend Shared Application As String = _
                IO.Path.GetDirectoryName(GetType(Locations).Assembly.Location)

        End Class

        Friend Class File

            Friend Shared Comics As String = _
                IO.Path.Combine(Path.ApplicationData, "Comics.xml")

            Friend Shared ComicsUser As String = _
                IO.Path.Combine(Path.ApplicationData, "ComicsUser.xml")

            Friend Shared ComicsVersions As String = _
                IO.Path.Combine(Path.ApplicationData, "ComicsVersions.xml")

            ''' <summary>
            ''' INI file with one section per linked folder, its key Path holding the folder.
            ''' </summary>
            Friend Shared ComicsVirtual As String = _
                IO.Path.Combine(Path.ApplicationData, "ComicsVirtual.ini")

            Friend Shared Settings As String = _
                IO.Path.Combine(Path.ApplicationData, "Settings.xml")

            ''' <summary>
            ''' The comics database shipped beside the program.
            ''' </summary>
            Friend Shared DefaultComics As String = _
                IO.Path.Combine(Path.Application, "Comics.xml")

            Friend Shared ReadMe As String = _
                IO.Path.Combine(Path.Application, "Comical.txt")

        End Class

#End Region

#Region " Methods "

        Friend Shared Sub InitialiseApplicationDataDirectory()
            VellaZa.Libraries.Comic.Utility.Path.Create(Path.ApplicationData)
            VellaZa.Libraries.Comic.Utility.Path.Create(Path.ComicsArchive)
        End Sub

        ''' <summary>
        ''' Copies the shipped Comics.xml into ApplicationData when the user has none, or always
        ''' when overwrite is True. False when nothing was copied.
        ''' </summary>
        Friend Shared Function CopyDefaultComicsToApplicationDataDirectory(ByVal overwrite As Boolean) As Boolean
            If Not VellaZa.Libraries.Comic.Utility.File.Exists(File.DefaultComics) Then Return False
            If Not overwrite AndAlso VellaZa.Libraries.Comic.Utility.File.Exists(File.Comics) Then Return False

            Try
                IO.File.Copy(File.DefaultComics, File.Comics, True)
                Return True
            Catch ex As Exception
                Logging.Add(Enumeration.LogType.Warning, "Copying the default comics to " & File.Comics & " failed: " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when the shipped Comics.xml holds a higher Database.Version than the user's; the
        ''' user's is then replaced and the comics reloaded.
        ''' </summary>
        Friend Shared Function UpdateDefaultComicsAfterComicalInstallation() As Boolean
            Dim shipped As VellaZa.Libraries.Comic.Database = VellaZa.Libraries.Comic.Utility.File.Load(Of VellaZa.Libraries.Comic.Database)(File.DefaultComics)
            If shipped Is Nothing Then Return False

            Dim current As VellaZa.Libraries.Comic.Database = VellaZa.Libraries.Comic.Utility.File.Load(Of VellaZa.Libraries.Comic.Database)(File.Comics)
            ' An unreadable user file counts as version 0, so any shipped database replaces it.
            If current IsNot Nothing AndAlso shipped.Version <= current.Version Then Return False

            If Not CopyDefaultComicsToApplicationDataDirectory(True) Then Return False

            If Global.Comical.Comics.Comic.Service IsNot Nothing Then
                Global.Comical.Comics.Comic.Service.Load()
            End If

            Return True
        End Function

        ''' <summary>
        ''' Removes the temporary files of this run: the library's download file and any settings
        ''' file left half-written.
        ''' </summary>
        Friend Shared Sub CleanUp()
            Try
                If Global.Comical.Comics.Comic.Service IsNot Nothing Then
                    VellaZa.Libraries.Comic.Utility.File.Delete(Global.Comical.Comics.Comic.Service.Settings.ImageFilename, False)
                End If

                If IO.Directory.Exists(Path.ApplicationData) Then
                    For Each temporary As String In IO.Directory.GetFiles(Path.ApplicationData, "*.bqsxmltemp")
                        VellaZa.Libraries.Comic.Utility.File.Delete(temporary, False)
                    Next
                End If
            Catch ex As Exception
                Logging.Add(Enumeration.LogType.Warning, "Cleaning up temporary files failed: " & ex.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
