''' <summary>
''' Example of VellaZa.Pique: hands the handler's two methods to the error events, then raises an
''' exception from a nested call while the main window loads, so the crash report window opens.
''' Given "worker", it raises it on a worker thread, so AppDomain.UnhandledException receives it.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim handler As New PiqueExceptionHandler(ConfigurationManager.AppSettings("SubmissionURL"), "Pique Example", "1.0", "VellaZa")
        AddHandler Application.ThreadException, AddressOf handler.OnThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf handler.OnThreadExceptionAppDomain
        Dim main As New Form With {.Text = "Pique Example"}
        If args.Length > 0 AndAlso args(0) = "worker" Then
            AddHandler main.Load, Sub() Call New Threading.Thread(Sub() LoadSettings("example.ini")).Start()
        Else
            AddHandler main.Load, Sub() LoadSettings("example.ini")
        End If
        Application.Run(main)
    End Sub

    Sub LoadSettings(ByVal file As String)
        Try
            ReadCount(file)
        Catch ex As FormatException
            Throw New InvalidOperationException("The settings in " & file & " could not be loaded.", ex)
        End Try
    End Sub

    Function ReadCount(ByVal file As String) As Integer
        Return Integer.Parse("not a number")
    End Function
End Module
