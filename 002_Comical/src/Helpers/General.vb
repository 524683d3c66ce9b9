Namespace Helpers

    Friend Module General

        ''' <summary>
        ''' Opens a URL in the system's web browser; a failure is shown, not thrown.
        ''' </summary>
        Friend Sub LaunchBrowser(ByVal url As String)
            Try
                Open(url)
            Catch ex As Exception
                MessageBox.Show("There was an error while launching the default web browser." & vbNewLine & vbNewLine & "  URL: " & url & vbNewLine & "  Error: " & ex.Message, "Launch Browser", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Opens a URL, folder or file in the application the system associates with it. Mono's
        ''' shell execute fails here for all three, so on Linux the desktop's opener is run. A
        ''' failure throws.
        ''' </summary>
        Friend Sub Open(ByVal target As String)
            If Common.Settings.OSPlatform = Enumeration.OsPlatform.Linux Then
                Process.Start("xdg-open", ControlChars.Quote & target & ControlChars.Quote)
            Else
                Process.Start(target)
            End If
        End Sub

    End Module

End Namespace
