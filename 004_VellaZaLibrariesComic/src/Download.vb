' Holds one error message string for a download; it starts empty and returns whatever was last
' set.
Option Explicit On
Option Infer Off

Public Class Download

    Private _errorMessage As String = ""
    Public Property ErrorMessage As String
        Get
            Return Me._errorMessage
        End Get
        Set(ByVal value As String)
            Me._errorMessage = value
        End Set
    End Property

End Class
