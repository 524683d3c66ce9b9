' Holds a virtual comic's name, directory, kind and new flag as plain read-write properties that
' do no validation.
Namespace Types

Friend Class VirtualComic
    Private _name As String = ""
    Private _directory As String = ""
    Private _virtualType As Enumeration.VirtualType = Enumeration.VirtualType.Unknown
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _Name = Value
        End Set
    End Property
    Public Property Directory() As String
        Get
            Return _directory
        End Get
        Set(ByVal value As String)
            _directory = Value
        End Set
    End Property
    Public Property VirtualType() As Enumeration.VirtualType
        Get
            Return _virtualType
        End Get
        Set(ByVal value As Enumeration.VirtualType)
            _virtualType = Value
        End Set
    End Property

    Private _isNew As Boolean
    Public Property IsNew() As Boolean
        Get
            Return _isNew
        End Get
        Set(ByVal value As Boolean)
            _isNew = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets only the name and directory, so VirtualType stays Unknown and IsNew stays False until
    ''' assigned. VB names ignore case, so _Name is the _name field and Name here is the parameter.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal path As String)
        _Name = Name
        _Directory = path
    End Sub
End Class

End Namespace
