' Holds application options as plain properties, with each starting value set on the field. The
' Browsable, Category and DefaultValue attributes serve property-grid editing. The
' System.Xml.Serialization attributes govern how an instance is written to XML, and XmlSerializer
' leaves out any value equal to its DefaultValue.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO

Public Class Settings

    ''' <summary>
    ''' Starts True, and because that equals its DefaultValue, XmlSerializer writes it only when it
    ''' is set to False.
    ''' </summary>
    Private _DeleteImageAfterDownload As Boolean = True
    <Browsable(True), Description(""), Category(""), DefaultValue(True)>
    Public Property DeleteImageAfterDownload() As Boolean
        Get
            Return Me._DeleteImageAfterDownload
        End Get
        Set(ByVal value As Boolean)
            Me._DeleteImageAfterDownload = value
        End Set
    End Property

    ''' <summary>
    ''' Each new instance calls GetTempFileName, which creates an empty, uniquely named file in the
    ''' temp folder and returns its path. XmlIgnore keeps this path out of saved XML, so an instance
    ''' rebuilt from XML also gets a fresh temp file.
    ''' </summary>
    Private _imageFilename As String = Path.GetTempFileName
    <Browsable(True), Description(""), Category(""), XmlIgnore(), DefaultValue("")>
    Public Property ImageFilename() As String
        Get
            Return Me._imageFilename
        End Get
        Set(ByVal value As String)
            Me._imageFilename = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the Integer setters below accept any value, including zero or negatives,
    ''' with no range check.
    ''' </summary>
    Private _cacheDuration As Integer = 300
    <Browsable(True), Description(""), Category("Network"), DefaultValue(300)>
    Public Property CacheDuration As Integer
        Get
            Return Me._cacheDuration
        End Get
        Set(ByVal value As Integer)
            Me._cacheDuration = value
        End Set
    End Property

    Private _networkTimeout As Integer = 10000
    <Browsable(True), Description(""), Category("Network"), DefaultValue(10000)>
    Public Property NetworkTimeout As Integer
        Get
            Return Me._networkTimeout
        End Get
        Set(ByVal value As Integer)
            Me._networkTimeout = value
        End Set
    End Property

    Private _networkReadBuffer As Integer = 16384
    <Browsable(True), Description(""), Category("Network"), DefaultValue(16384)>
    Public Property NetworkReadBuffer As Integer
        Get
            Return Me._networkReadBuffer
        End Get
        Set(ByVal value As Integer)
            Me._networkReadBuffer = value
        End Set
    End Property

    Private _networkPipelined As Boolean = True
    <Browsable(True), Description("Gets or sets whether to pipeline the request to the internet resource. Default is True."), Category("Network"),
        DefaultValue(True)>
    Public Property NetworkPipelined As Boolean
        Get
            Return Me._networkPipelined
        End Get
        Set(ByVal value As Boolean)
            Me._networkPipelined = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it starts at False, which matches its DefaultValue.
    ''' </summary>
    Private _debugLogging As Boolean
    <Browsable(True), Description("Gets or sets whether debug logging events should be captured. Default is False."), Category("Debug"), DefaultValue(False)>
    Public Property DebugLogging As Boolean
        Get
            Return Me._debugLogging
        End Get
        Set(ByVal value As Boolean)
            Me._debugLogging = value
        End Set
    End Property

End Class
