Namespace Common

    Friend Module Logging

#Region " Declarations "

        Friend Class Entry
            Friend Time As Date
            Friend Type As Enumeration.LogType
            Friend Text As String
        End Class

        ''' <summary>
        ''' Every entry of this run, oldest first; the log window lists them. Worker threads add
        ''' to it, so it is locked while written or copied.
        ''' </summary>
        Friend Entries As New List(Of Entry)

#End Region

#Region " Methods "

        Friend Sub Add(ByVal logType As Enumeration.LogType, ByVal text As String)
            SyncLock Entries
                Entries.Add(New Entry With {.Time = Date.Now, .Type = logType, .Text = text})
            End SyncLock
        End Sub

        ''' <summary>
        ''' A copy of the entries, safe to walk while workers go on logging.
        ''' </summary>
        Friend Function GetEntries() As List(Of Entry)
            SyncLock Entries
                Return New List(Of Entry)(Entries)
            End SyncLock
        End Function

        ''' <summary>
        ''' Logs the program, system and folders, and from here on takes the library's own log;
        ''' Main_Load calls it once Comic.Service exists.
        ''' </summary>
        Friend Sub LogStartupInformation()
            Add(Enumeration.LogType.Information, My.Application.Info.Title & " " & My.Application.Info.Version.ToString & " started.")
            Add(Enumeration.LogType.Information, "System: " & Environment.OSVersion.ToString & ", runtime " & Environment.Version.ToString & If(Type.GetType("Mono.Runtime") IsNot Nothing, " (Mono)", ""))
            Add(Enumeration.LogType.Information, "ApplicationData: " & Locations.Path.ApplicationData)
            Add(Enumeration.LogType.Information, "Culture: " & Globalization.CultureInfo.CurrentCulture.DisplayName)

            If Comics.Comic.Service IsNot Nothing Then
                RemoveHandler Comics.Comic.Service.DebugLog, AddressOf Service_DebugLog
                AddHandler Comics.Comic.Service.DebugLog, AddressOf Service_DebugLog
            End If
        End Sub

        ''' <summary>
        ''' The library's LogType values 0 to 3 are the same as Enumeration.LogType's.
        ''' </summary>
        Private Sub Service_DebugLog(ByVal logType As VellaZa.Libraries.Comic.LogType, ByVal definition As VellaZa.Libraries.Comic.Definition, ByVal data As String)
            If definition IsNot Nothing Then data = definition.Name & ": " & data
            Add(CType(logType, Enumeration.LogType), data)
        End Sub

#End Region

    End Module

End Namespace
