' Holds one comic's saved state (name, version strings, bookmark, data and flags) as properties
' shaped for XmlSerializer. Every property except IsDownloadedNew is marked XmlAttribute and is
' written as an attribute, while IsDownloadedNew becomes a child element. XmlSerializer leaves out
' any value equal to its DefaultValue, so empty strings, Nothing strings and False flags are not
' written and come back as the field initializers on load.
Option Explicit On
Option Infer Off

Imports System.Xml.Serialization
Imports System.ComponentModel

Public Class Version

    Private _comicName As String = ""
    <Category(""), DefaultValue(""), XmlAttribute(), Browsable(True), Description("")>
    Public Property ComicName As String
        Get
            Return Me._comicName
        End Get
        Set(ByVal value As String)
            Me._comicName = value
        End Set
    End Property

    Private _comicVersion As String = ""
    <Category(""), DefaultValue(""), XmlAttribute(), Browsable(True), Description("")>
    Public Property ComicVersion As String
        Get
            Return Me._comicVersion
        End Get
        Set(ByVal value As String)
            Me._comicVersion = value
        End Set
    End Property

    Private _comicWebVersion As String = Nothing
    ''' <summary>
    ''' The typed DefaultValue form makes the default Nothing rather than an empty string, so only a
    ''' value that has been set is written.
    ''' </summary>
    <Category(""), DefaultValue(GetType(String), Nothing), XmlAttribute(), Browsable(True), Description("")>
    Public Property ComicWebVersion As String
        Get
            Return Me._comicWebVersion
        End Get
        Set(ByVal value As String)
            Me._comicWebVersion = value
        End Set
    End Property

    Private _bookmarkedStrip As String = Nothing
    <Category(""), DefaultValue(GetType(String), Nothing), XmlAttribute(), Browsable(True), Description("")>
    Public Property BookmarkedStrip As String
        Get
            Return Me._bookmarkedStrip
        End Get
        Set(ByVal value As String)
            Me._bookmarkedStrip = value
        End Set
    End Property

    Private _data As String = ""
    <Category(""), DefaultValue(""), XmlAttribute(), Browsable(True), Description("")>
    Public Property Data As String
        Get
            Return Me._data
        End Get
        Set(ByVal value As String)
            Me._data = value
        End Set
    End Property

    Private _isFavourite As Boolean
    <Category(""), DefaultValue(False), XmlAttribute(), Browsable(True), Description("")>
    Public Property IsFavourite As Boolean
        Get
            Return Me._isFavourite
        End Get
        Set(ByVal value As Boolean)
            Me._isFavourite = value
        End Set
    End Property

    ''' <summary>
    ''' Without XmlAttribute this is serialized as an element, and like the other flags it is
    ''' written only when True.
    ''' </summary>
    Private _isDownloadedNew As Boolean
    <Category(""), DefaultValue(False), Browsable(True), Description("")>
    Public Property IsDownloadedNew As Boolean
        Get
            Return Me._isDownloadedNew
        End Get
        Set(ByVal value As Boolean)
            Me._isDownloadedNew = value
        End Set
    End Property

    Private _isNew As Boolean
    <Category(""), DefaultValue(False), XmlAttribute(), Browsable(True), Description("")>
    Public Property IsNew As Boolean
        Get
            Return Me._isNew
        End Get
        Set(ByVal value As Boolean)
            Me._isNew = value
        End Set
    End Property

#Region "  Constructors  "

    ''' <summary>
    ''' XmlSerializer requires a public parameterless constructor to rebuild instances on load.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String)
        _comicName = name
    End Sub

    ''' <summary>
    ''' Copies only Name, Version, IsNew and IsFavourite, so ComicWebVersion and BookmarkedStrip
    ''' stay Nothing and Data stays empty. The definition argument must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal definition As Definition)
        _comicName = definition.Name
        _comicVersion = definition.Version
        _isNew = definition.IsNew
        _isFavourite = definition.IsFavourite
    End Sub

#End Region

End Class
