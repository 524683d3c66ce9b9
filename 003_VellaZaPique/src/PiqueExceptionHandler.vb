Option Explicit On
Imports System.Threading

''' <summary>
''' Receives unhandled errors and shows them in an ExceptionDetails window. It also holds the
''' settings that window reads. The handler signatures match Application.ThreadException and
''' AppDomain.UnhandledException.
''' </summary>
Public Class PiqueExceptionHandler
    Implements IDisposable
    'Should we use the ExceptionDetails form
    Friend Form As ExceptionDetails
    'Exception information
    Public ThreadException As ThreadExceptionEventArgs
    ''' <summary>
    ''' Each handler sets only one of ThreadException and ThreadExceptionAppDomain. The other keeps
    ''' any value from an earlier error.
    ''' </summary>
    Public ThreadExceptionAppDomain As Exception
    'Customization settings
    Public OtherInformation As String = ""
    Public SystemInformation As String = ""
    Public ApplicationName As String = ""
    Public ApplicationVersion As String = ""
    Public ApplicationCompany As String = ""
    Public SubmissionURL As String = ""
    Public PrecheckSubmitError As Boolean = True
    Public DefaultAction As Enumerations.Action = Enumerations.Action.TryAndContinue
    'Constructors
    Public Sub New(ByVal submissionURL As String)
        'Default constructor, used for error message body creation
        Me.SubmissionURL = submissionURL
    End Sub
    Public Sub New(ByVal submissionURL As String, ByVal applicationName As String, ByVal applicationVersion As String, ByVal applicationCompany As String)
        'Default constructor, if the application information is to be set up front and never changed
        Me.SubmissionURL = submissionURL
        Me.ApplicationName = applicationName
        Me.ApplicationVersion = applicationVersion
        Me.ApplicationCompany = applicationCompany
    End Sub
    'Handle these errors
    Public Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        'Grab details
        Me.ThreadException = e
        'And share the pain with the user
        Me.Form = New ExceptionDetails(Me)
        ' Every error opens a new window and replaces Form, so Dispose releases only the most
        ' recent one.
        Me.Form.Show()
    End Sub
    ''' <summary>
    ''' This handler fills ThreadExceptionAppDomain instead of ThreadException.
    ''' </summary>
    Public Sub OnThreadExceptionAppDomain(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        'Grab details
        Me.ThreadExceptionAppDomain = CType(e.ExceptionObject, Exception)
        'And share the pain with the user
        Me.Form = New ExceptionDetails(Me)
        ' Modal: the throwing thread may have no message loop, and the process ends on return.
        Me.Form.ShowDialog()
    End Sub
    'Disposal
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.Form IsNot Nothing Then Me.Form.Dispose()
            End If
        End If
        ' The handler is marked disposed even when disposing is False, so later calls do nothing.
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
