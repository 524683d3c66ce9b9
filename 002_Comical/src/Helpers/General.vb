Namespace Helpers

    Friend Module General

        ''' <summary>
        ''' Opens a URL in the system's web browser; a failure is shown, not thrown.
        ''' </summary>
        Friend Sub LaunchBrowser(ByVal url As String)
            Try
                ' Mono's shell execute fails here for URLs, so on Linux the desktop's opener is run.
                If Common.Settings.OSPlatform = Enumeration.OsPlatform.Linux Then
                    Process.Start("xdg-open", ControlChars.Quote & url & ControlChars.Quote)
                Else
                    Process.Start(url)
                End If
            Catch ex As Exception
                MessageBox.Show("There was an error while launching the default web browser." & vbNewLine & vbNewLine & "  URL: " & url & vbNewLine & "  Error: " & ex.Message, "Launch Browser", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Module

End Namespace
