Namespace Helpers

    Friend Module General

        ''' <summary>
        ''' Opens a URL in the system's web browser; a failure is shown, not thrown.
        ''' </summary>
        Friend Sub LaunchBrowser(ByVal url As String)
            Try
                Process.Start(url)
            Catch ex As Exception
                MessageBox.Show("There was an error while launching the default web browser." & vbNewLine & vbNewLine & "  URL: " & url & vbNewLine & "  Error: " & ex.Message, "Launch Browser", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Module

End Namespace
