Imports SharpCompress.Archives
Imports SharpCompress.Common

Namespace Helpers

    Friend Module Cbr

        ''' <summary>
        ''' Unpacks a .cbr comic archive (rar or zip inside) into the comics archive folder, in a
        ''' folder named after the file, where it lists as a virtual comic. The entries' own folders
        ''' are left out, so every strip sits in that one folder. A failure is logged and shown.
        ''' </summary>
        Friend Function Import(ByVal fileName As String) As Boolean
            Dim directory As String = System.IO.Path.Combine(Common.Locations.Path.ComicsArchive, System.IO.Path.GetFileNameWithoutExtension(fileName))

            Try
                Dim options As New ExtractionOptions With {.ExtractFullPath = False, .Overwrite = True}
                Using archive As IArchive = ArchiveFactory.Open(fileName)
                    ' Made once the archive opens, so a broken one leaves no empty comic.
                    VellaZa.Libraries.Comic.Utility.Path.Create(directory)
                    For Each entry As IArchiveEntry In archive.Entries
                        If Not entry.IsDirectory Then entry.WriteToDirectory(directory, options)
                    Next
                End Using

                Common.Logging.Add(Enumeration.LogType.Information, "Imported the comic archive " & fileName & " into " & directory & ".")
                Return True
            Catch ex As Exception
                Common.Logging.Add(Enumeration.LogType.Warning, "Importing the comic archive " & fileName & " failed: " & ex.Message)
                MessageBox.Show("There was a problem importing the comic archive." & vbNewLine & vbNewLine & "  File: " & fileName & vbNewLine & "  Error: " & ex.Message, "Import Comic Archive", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function

    End Module

End Namespace
