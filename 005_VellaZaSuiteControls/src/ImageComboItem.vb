''' <summary>
''' One entry of an ImageComboBox: its text, the index of its image in the box's ImageList, or a
''' separator line.
''' </summary>
Public Class ImageComboItem

#Region "Properties"
    Private _text As String = ""
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no image. ImageComboBox also skips any index outside its ImageList.
    ''' </summary>
    Private _imageIndex As Integer = -1
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(value As Integer)
            _imageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the box draws a line and ignores Text and ImageIndex.
    ''' </summary>
    Private _isSeperator As Boolean = False
    Public Property IsSeperator() As Boolean
        Get
            Return _isSeperator
        End Get
        Set(value As Boolean)
            _isSeperator = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Keeps the defaults: empty text, image index -1 and no separator.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(text As String, Optional imageIndex As Integer = -1, Optional isSeperator As Boolean = False)
        _text = text
        _imageIndex = imageIndex
        _isSeperator = isSeperator
    End Sub

    ''' <summary>
    ''' The box displays this, and it is the text GetItemText returns.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class
