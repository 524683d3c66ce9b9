''' <summary>
''' Holds a set of comic definitions together with descriptive text such as publisher details, news
''' and a changelog. Comics reads and writes whole instances through File.Load and File.Save. While
''' loaded, it mixes user definitions into the Definitions list and takes them out again before
''' saving. Every field starts non-null, so a new instance has empty strings, a zero version and an
''' empty list.
''' </summary>
<Serializable()>
Public Class Database
    Private _name As String = ""
    ''' <summary>
    ''' Integer version of the database as a whole, separate from the per-comic version strings that
    ''' Comics keeps in its own versions file.
    ''' </summary>
    Private _version As Integer = 0
    Private _publisherName As String = ""
    Private _publisherUrl As String = ""
    Private _publishUrl As String = ""
    Private _news As String = ""
    Private _changelog As String = ""
    ''' <summary>
    ''' The list is shared by reference: Comics adds, removes and sorts its entries in place, and
    ''' its Dispose clears it, so anyone holding this list sees those changes.
    ''' </summary>
    Private _definitions As New List(Of Definition)

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Version() As Integer
        Get
            Return _version
        End Get
        Set(value As Integer)
            _version = value
        End Set
    End Property


    <System.ComponentModel.Category("")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("")> _
    Public Property PublisherName() As String
        Get
            Return _publisherName
        End Get
        Set(value As String)
            _publisherName = value
        End Set
    End Property


    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property PublisherUrl() As String
        Get
            Return _publisherUrl
        End Get
        Set(value As String)
            _publisherUrl = value
        End Set
    End Property


    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property PublishUrl() As String
        Get
            Return _publishUrl
        End Get
        Set(value As String)
            _publishUrl = value
        End Set
    End Property


    ''' <summary>
    ''' Comics.Dispose blanks News and Changelog to empty strings whether or not disposing is True.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property News() As String
        Get
            Return _news
        End Get
        Set(value As String)
            _news = value
        End Set
    End Property


    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property Changelog() As String
        Get
            Return _changelog
        End Get
        Set(value As String)
            _changelog = value
        End Set
    End Property


    ''' <summary>
    ''' Setting this replaces the whole collection, and the new list is the one Comics later sorts,
    ''' iterates and saves.
    ''' </summary>
    Public Property Definitions() As List(Of Definition)
        Get
            Return _definitions
        End Get
        Set(value As List(Of Definition))
            _definitions = value
        End Set
    End Property
End Class
