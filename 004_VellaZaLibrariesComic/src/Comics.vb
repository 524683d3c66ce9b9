Imports System.Web.HttpUtility
Imports VellaZa.Libraries.Comic.Utility

''' <summary>
''' Holds the main catalogue with the user's own definitions merged into it while loaded; Save
''' takes them out for writing and puts them back afterwards.
''' </summary>
Public Class Comics : Implements IDisposable
    Private ComicSorterObject As New ComicSorter
    Private ComicVersionSorterObject As New ComicVersionSorter

    'Database objects
    Private ComicVersions As New List(Of Version)
    'Main definitions that user comics of the same name replace while loaded
    Private ReplacedDefinitions As New List(Of Definition)

    'Events
    Public Event CheckingForUpdateStarted(ByRef comics As Comics, ByRef comicDefinition As Definition)
    ''' <summary>
    ''' CheckForComicUpdates raises the Started and Finished events once each per definition, in
    ''' list order, on the calling thread.
    ''' </summary>
    Public Event CheckingForUpdateFinished(ByRef comics As Comics, ByRef comicDefinition As Definition)
    Public Event DebugLog(logType As LogType, definition As Definition, data As String)
    Public Event DeveloperLog(method As DevelopersLogType, data As Object)

    ''' <summary>
    ''' Visual Basic events can only be raised inside the declaring class, so these Friend
    ''' wrappers let other types in the library raise them.
    ''' </summary>
    Friend Sub RaiseEvent_DebugLog(entryType As LogType, comicDefinition As Definition, data As String)
        RaiseEvent DebugLog(entryType, comicDefinition, data)
    End Sub
    Friend Sub RaiseEvent_DeveloperLog(method As DevelopersLogType, data As Object)
        RaiseEvent DeveloperLog(method, data)
    End Sub

#Region "Properties"
    Private _settings As New Settings
    Public Property Settings() As Settings
        Get
            Return _settings
        End Get
        Set(value As Settings)
            _settings = value
        End Set
    End Property

    Private _definitionsFilename As String = ""
    ''' <summary>
    ''' Location of where the Comic definitions file is located.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <filterpriority>1</filterpriority>
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property DefinitionsFilename() As String
        Get
            Return _definitionsFilename
        End Get
        Set(value As String)
            _definitionsFilename = value
        End Set
    End Property

    Private _userDefinitionsFilename As String = ""
    ''' <summary>
    ''' The location of where the user's Comic definitions file is located.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <filterpriority>1</filterpriority>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Category("")> _
    Public Property UserDefinitionsFilename() As String
        Get
            Return _userDefinitionsFilename
        End Get
        Set(value As String)
            _userDefinitionsFilename = value
        End Set
    End Property

    Private _versionsFilename As String = ""
    ''' <summary>
    ''' Location of where the versions of each comic is located.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <filterpriority>1</filterpriority>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("")> _
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property VersionsFilename() As String
        Get
            Return _versionsFilename
        End Get
        Set(value As String)
            _versionsFilename = value
        End Set
    End Property

    Private _database As New Database
    Public Property Database() As Database
        Get
            Return _database
        End Get
        Set(value As Database)
            _database = value
        End Set
    End Property

    Private _userDatabase As New Database
    Public Property UserDatabase() As Database
        Get
            Return _userDatabase
        End Get
        Set(value As Database)
            _userDatabase = value
        End Set
    End Property

    Private _tag As String = ""
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Tag() As String
        Get
            Return _tag
        End Get
        Set(value As String)
            _tag = value
        End Set
    End Property
#End Region

    Public Sub New()
        Utility.[String].SetupHtmlEntities()
    End Sub
    ''' <summary>
    ''' The parameterless constructor leaves all three filenames as empty strings; both
    ''' constructors run SetupHtmlEntities.
    ''' </summary>
    Public Sub New(definitions As String, userDefinitions As String, versions As String)
        _definitionsFilename = definitions
        _userDefinitionsFilename = userDefinitions
        _versionsFilename = versions
        Utility.[String].SetupHtmlEntities()
    End Sub

    ''' <summary>
    ''' Loads and returns the Database that contains all the comic definitions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Load() As Boolean
        ReplacedDefinitions.Clear()
        'Load the main database and the user's database
        Me.Database = File.Load(Of Database)(_definitionsFilename)

        'Check to see if the database was loaded
        If Me.Database IsNot Nothing Then
            'Yes, associate it with this Comics object
            'and also load/associate the user's comic database
            AssociateDefinitionsWithParent(Database)
            ' Merges the user comics into Database, replacing main entries with the same name.
            ' The next call then reaches those same objects through UserDatabase and gives
            ' them this parent.
            LoadUserComics()
            AssociateDefinitionsWithParent(UserDatabase)

            'Load the versions that have been retrieved previously
            LoadVersions()

            ' Versions are applied before sorting, so the user comics also receive their
            ' stored versions and flags.
            Me.Database.Definitions.Sort(ComicSorterObject)
            Return True
        End If

        ' Even when the main file fails to load, the user comics are still merged into the new
        ' empty database, but the result is False.
        Me.Database = New Database
        LoadUserComics()

        Return False
    End Function

    ''' <summary>
    ''' Saves the main database and user database to their respective files.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save()
        'Take out the custom comics from the database
        'This is so that they are not saved with the main Database
        RemoveUserComicsFromMainDatabase()

        ' Custom comics are already removed here and the main definitions they replaced are
        ' back, so only main definitions are sorted and written.
        Me.Database.Definitions.Sort(ComicSorterObject)

        'Save the main database
        File.Save(Me.Database, _definitionsFilename)

        'Re-add the user comics back into the main database
        IntegrateUserComicsIntoMainDatabase()

        'Save the version file, the user comics' versions included
        SaveVersions()
    End Sub

    ''' <summary>
    ''' Load the user's custom comic definitions.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadUserComics() As Boolean

        ' Only a Nothing filename skips loading and leaves UserDatabase unchanged. An empty
        ' string is still passed to File.Load.
        If _userDefinitionsFilename Is Nothing Then
            Return False
        End If

        'Load the user database
        UserDatabase = File.Load(Of Database)(_userDefinitionsFilename)

        If UserDatabase IsNot Nothing Then
            IntegrateUserComicsIntoMainDatabase()
            Return True
        End If

        ' A failed load leaves an empty user database, so later loops over
        ' UserDatabase.Definitions have a list to walk.
        UserDatabase = New Database
        Return False
    End Function

    Private Sub SaveUserComics()
        'Save the user database
        File.Save(UserDatabase, UserDefinitionsFilename)
    End Sub

    ''' <summary>
    ''' Allows unsafe header parsing so that certain pages can be read
    ''' that contain bad headers.
    ''' 
    ''' NOTE: this technique is 2.0 specific, but can still be used in 3.5.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EnableUnsafeHeaderParsing() As Boolean
        'Get the Assembly that contains the internal class
        Dim _assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(System.Net.Configuration.SettingsSection))
        ' Each lookup returns False when its member is not found, rather than throwing. The
        ' field it sets belongs to a shared static instance, so the setting applies to all
        ' System.Net requests in the AppDomain.
        If _assembly IsNot Nothing Then

            'Use the assembly in order to get the internal type for the internal class
            Dim _settingsSectionType As Type = _assembly.GetType("System.Net.Configuration.SettingsSectionInternal")
            If _settingsSectionType IsNot Nothing Then
                'Use the internal static property to get an instance of the internal settings class.
                'If the static instance isn't created already - invoking the property will create it :)
                Dim _anInstance As Object = _settingsSectionType.InvokeMember("Section", Reflection.BindingFlags.Static Or Reflection.BindingFlags.GetProperty Or Reflection.BindingFlags.NonPublic, Nothing, Nothing, New Object() {})
                If _anInstance IsNot Nothing Then
                    'Locate the private bool field that tells the framework if unsafe header parsing is allowed
                    Dim _fieldInfo As Reflection.FieldInfo = _settingsSectionType.GetField("useUnsafeHeaderParsing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If _fieldInfo IsNot Nothing Then
                        _fieldInfo.SetValue(_anInstance, True)
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Integrate the user's custom comics into the main database.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub IntegrateUserComicsIntoMainDatabase()
        'Add the user comics back into the main database
        Dim oldComicDefinition As Definition
        ' GetComicByName matches names ignoring case, so a user comic replaces a main comic
        ' with the same name, which is kept aside until RemoveUserComicsFromMainDatabase puts it
        ' back. With duplicate user names the last one stays. Running this again after
        ' RemoveUserComicsFromMainDatabase adds no duplicates.
        For Each userComicDefinition In UserDatabase.Definitions
            oldComicDefinition = GetComicByName(userComicDefinition.Name)
            If oldComicDefinition IsNot Nothing Then
                Database.Definitions.Remove(oldComicDefinition)
                If Not oldComicDefinition.IsCustom Then ReplacedDefinitions.Add(oldComicDefinition)
            End If

            userComicDefinition.IsCustom = True
            Database.Definitions.Add(userComicDefinition)
        Next
    End Sub

    ''' <summary>
    ''' Remove the user's custom comics from the main database.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveUserComicsFromMainDatabase()
        Dim tempDefinition As Definition = Nothing

        ' The loop runs backwards so removing an entry does not shift the items still to be
        ' visited.
        For n = Database.Definitions.Count - 1 To 0 Step -1
            tempDefinition = Database.Definitions(n)

            If tempDefinition IsNot Nothing AndAlso tempDefinition.IsCustom Then
                Database.Definitions.Remove(tempDefinition)
                Console.WriteLine("Removed: " & tempDefinition.Name)
            End If
        Next

        'Put back the main definitions that the user comics replaced
        Database.Definitions.AddRange(ReplacedDefinitions)
        ReplacedDefinitions.Clear()
    End Sub

    ''' <summary>
    ''' Make sure each Definition contained in the database is linked to a Comics parent
    ''' </summary>
    ''' <param name="comicDatabase">The database to associate the Definitions with</param>
    ''' <remarks></remarks>
    Private Sub AssociateDefinitionsWithParent(ByVal comicDatabase As Database)
        For Each ComicDefinition As Definition In comicDatabase.Definitions
            ComicDefinition.Parent = Me

            ' In Visual Basic, comparing a String to Nothing is also true for "". A definition
            ' with no latest URL therefore starts from its publisher URL.
            If ComicDefinition.LatestComicUrl = Nothing OrElse ComicDefinition.LatestComicUrl.Length = 0 Then
                ComicDefinition.LatestComicUrl = ComicDefinition.PublisherUrl
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs each definition to check if there is a new version.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckForComicUpdates()
        'Make sure we have some comic definitions to update
        If Me.Database.Definitions Is Nothing Then
            Return
        End If

        ' An empty list means no events are raised at all.
        If Me.Database.Definitions.Count = 0 Then
            Return
        End If

        ' A handler or CheckForUpdate must not add or remove definitions during this loop,
        ' because List enumeration throws once the list changes.
        For Each def As Definition In Me.Database.Definitions
            ' Raise an event indicating that we started to look for an update for the comic
            RaiseEvent CheckingForUpdateStarted(Me, def)

            ' Check to see if there is a new version
            def.CheckForUpdate(Me)

            ' Raise an event indicating that we finished looking for an update for the comic
            RaiseEvent CheckingForUpdateFinished(Me, def)
        Next
    End Sub

    ''' <summary>
    ''' Both bounds are inclusive in the For loop that reads them.
    ''' </summary>
    Private Class ComicUpdateCheckerParameterStart
        Private _startIndex As Integer = 0
        Private _endIndex As Integer = 0
        Public Property StartIndex() As Integer
            Get
                Return _startIndex
            End Get
            Set(value As Integer)
                _startIndex = value
            End Set
        End Property
        Public Property EndIndex() As Integer
            Get
                Return _endIndex
            End Get
            Set(value As Integer)
                _endIndex = value
            End Set
        End Property

        Public Sub New(firstIndex As Integer, lastIndex As Integer)
            _startIndex = firstIndex
            _endIndex = lastIndex
        End Sub
    End Class
    Private Sub doCheckForComicUpdates(parameters As ComicUpdateCheckerParameterStart)
        For n As Integer = parameters.StartIndex To parameters.EndIndex
        Next
    End Sub

    ''' <summary>
    ''' Loads the comic versions that are on the local computer.  Each
    ''' version represents a version of each different comic downloaded.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadVersions()
        'Load the index file
        ComicVersions = File.Load(Of List(Of Version))(_versionsFilename)

        'Check to see if we were able to load the Index file
        If ComicVersions Is Nothing Then
            ' A missing or unreadable versions file gives an empty index, so every definition
            ' keeps its current version and flags.
            ComicVersions = New List(Of Version)
        End If

        Dim tempVersion As Version
        For Each comicDefinition In Me.Database.Definitions
            'Find the version for this comic
            tempVersion = GetVersionByName(comicDefinition.Name)

            'Found a version?
            If tempVersion IsNot Nothing Then
                'Yes, assign the version number to the comic definition
                comicDefinition.Version = tempVersion.ComicVersion
                comicDefinition.IsNew = tempVersion.IsNew
                comicDefinition.IsFavourite = tempVersion.IsFavourite
                comicDefinition.IsDownloadedNew = tempVersion.IsDownloadedNew
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the versions of each comic version to the Index file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveVersions()
        ' A definition without an index entry gets a new Version built from it. An empty
        ' definition version is filled from the index instead of overwriting it. Otherwise the
        ' definition's values are copied into the index.
        Dim tempVersion As Version
        For Each comicDefinition In Me.Database.Definitions

            If comicDefinition IsNot Nothing Then
                tempVersion = GetVersionByName(comicDefinition.Name)
                'If tempVersion is nothing, then the comic does not have a version file
                'assigned to it.
                If tempVersion Is Nothing Then
                    'Add a new Version object reflecting the comic
                    ComicVersions.Add(New Version(comicDefinition))

                    'Or else, we need to get the version from the Index file,
                    'so load it
                ElseIf comicDefinition.Version.Length = 0 Then
                    'Simply copying data from the index above
                    comicDefinition.Version = tempVersion.ComicVersion
                    comicDefinition.IsNew = tempVersion.IsNew
                    comicDefinition.IsFavourite = tempVersion.IsFavourite
                    comicDefinition.IsDownloadedNew = tempVersion.IsDownloadedNew
                Else
                    'Find the version for this comic in the index
                    tempVersion.ComicVersion = comicDefinition.Version
                    tempVersion.IsNew = comicDefinition.IsNew
                    tempVersion.IsFavourite = comicDefinition.IsFavourite
                    tempVersion.IsDownloadedNew = comicDefinition.IsDownloadedNew
                End If
            End If
        Next

        'Make sure there are versions to save
        If Me.ComicVersions.Count > 0 Then
            Dim versions As New List(Of Version)
            For Each savedVersion In Me.ComicVersions
                ' Entries with no version and no flags set are left out of the file but remain
                ' in ComicVersions.
                If savedVersion.ComicVersion.Length > 0 Or savedVersion.IsNew Or savedVersion.IsDownloadedNew Or savedVersion.IsFavourite Then
                    versions.Add(savedVersion)
                End If
            Next

            ' With an empty ComicVersions nothing is written, so any earlier versions file
            ' stays as it was.
            versions.Sort(ComicVersionSorterObject)
            File.Save(versions, _versionsFilename)
        End If
    End Sub

    ''' <summary>
    ''' Searches the database for a comic definition by name.
    ''' </summary>
    ''' <param name="name">The name of the comic to find.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComicByName(ByVal name As String) As Definition
        If name Is Nothing Then
            Return Nothing
        End If

        ' ToLower uses the current culture. The first case-insensitive match is returned.
        name = name.ToLower

        For Each comicDefinition In Me.Database.Definitions
            If name = comicDefinition.Name.ToLower Then
                Return comicDefinition
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the list of version objects for a specific version
    ''' </summary>
    ''' <param name="name">The name of the comic to find a version for</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVersionByName(ByVal name As String) As Version
        If name Is Nothing Then
            Return Nothing
        End If

        name = name.ToLower
        ' The lock is on the list instance. LoadVersions replaces that instance, so later
        ' lookups lock the new list.
        SyncLock ComicVersions
            For Each currentVersion In ComicVersions
                If name = currentVersion.ComicName.ToLower Then
                    Return currentVersion
                End If
            Next
        End SyncLock

        Return Nothing
    End Function

#Region "Friend Code"
    ''' <summary>
    ''' Let definitions announce checks on their own while reporting this Comics object as the
    ''' sender.
    ''' </summary>
    Friend Sub RaiseEventCheckingForUpdatedStarted(comic As Definition)
        RaiseEvent CheckingForUpdateStarted(Me, comic)
    End Sub

    Friend Sub RaiseEventCheckingForUpdatedFinished(comic As Definition)
        RaiseEvent CheckingForUpdateFinished(Me, comic)
    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes later calls do nothing. Definitions are cleared only when
        ' disposing is True, while News and Changelog are blanked on both paths.
        If Not Me.disposedValue Then
            If disposing Then
                'The optional disposing parameter should be set to True when Dispose is called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
                If Database IsNot Nothing Then
                    Database.Definitions.Clear()
                End If
            End If
            If Database IsNot Nothing Then
                Database.News = ""
                Database.Changelog = ""
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Class ComicSorter
        Implements IComparer(Of Definition)

        Public Function Compare(x As Definition, y As Definition) As Integer Implements IComparer(Of Definition).Compare
            ' String.Compare here is culture-sensitive and case-sensitive, and a Nothing name
            ' sorts before any other.
            Return String.Compare(x.Name, y.Name)
        End Function

    End Class
    Private Class ComicVersionSorter
        Implements IComparer(Of Version)

        Public Function Compare(x As Version, y As Version) As Integer Implements IComparer(Of Version).Compare
            Return String.Compare(x.ComicName, y.ComicName)
        End Function
    End Class
End Class
