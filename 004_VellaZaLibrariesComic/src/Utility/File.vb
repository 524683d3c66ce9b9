' Handles XML file persistence and small file-system tasks. Load reads a file into a given type
' with XmlSerializer. Save writes an object to a temporary sibling file, then swaps it in with
' Delete and Move. Exists and Delete turn errors into Boolean results, and ValidateFileName strips
' characters the platform forbids in file names. Errors while building the serializer are rethrown
' wrapped in a new Exception, while read, write and move errors become a Nothing result or a
' returned message.
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Xml.Serialization
Imports System.Text
Imports System.Xml

Namespace Utility
Public Class File

    Public Shared Function Load(Of T)(ByVal fileName As String) As T

        ' A missing file returns Nothing, which is the default of T, so a value type T gives its
        ' zero value instead.
        If Not IO.File.Exists(fileName) Then
            Return Nothing
        End If

        Dim xs As XmlSerializer

        Dim xmlSettings As New XmlReaderSettings()
        ' With XmlResolver set to Nothing, the reader does not resolve external DTDs or entities
        ' referenced by the file.
        xmlSettings.XmlResolver = Nothing

        Try
            xs = New XmlSerializer(GetType(T))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

        Try
            Using xtr As XmlReader = XmlReader.Create(fileName, xmlSettings)
                Return CType(xs.Deserialize(xtr), T)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Serializes an object to an XML document. Will return an error message on failure, or nothing otherwise.
    ''' </summary>
    Public Shared Function Save(ByVal objectToSave As Object, ByVal fileName As String) As String

        If fileName Is Nothing OrElse fileName.Length = 0 Then
            Throw New Exception("fileName does not contain a valid path and file.")
        End If

        Dim xmlSerializer As XmlSerializer

        ' The temporary file sits beside the target, so "C:\data\list.xml" is first written to
        ' "C:\data\list.bqsxmltemp". The target is replaced only after serialization completes.
        Dim safeFileName As String = IO.Path.ChangeExtension(fileName, ".bqsxmltemp")

        Try
            xmlSerializer = New XmlSerializer(objectToSave.GetType)
        Catch Ex As Exception
            Throw New Exception(Ex.Message, Ex)
        End Try

        Try
            Using streamWriter As XmlTextWriter = New XmlTextWriter(safeFileName, Encoding.UTF8)
                streamWriter.Formatting = Formatting.Indented
                streamWriter.Indentation = 1
                streamWriter.IndentChar = vbTab
                xmlSerializer.Serialize(streamWriter, objectToSave)
            End Using

            ' The result of Delete is not checked. If the old file remains, Move throws because
            ' the target exists, and that message is returned.
            Delete(fileName, False)
            System.IO.File.Move(safeFileName, fileName)

        Catch ex As Exception
            Return ex.Message
        End Try

        Return Nothing

    End Function

    ''' <summary>
    '''	Returns a boolean value representing whether a file exists or not.
    ''' </summary>
    Public Shared Function Exists(ByVal fileName As String) As Boolean
        If fileName Is Nothing OrElse fileName.Length = 0 Then Return False

        Try
            Dim fl As New FileInfo(fileName)
            Dim value As Boolean = fl.Exists
            fl = Nothing
            Return value
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    '''	Deletes a file and returns a boolean value representing whether the deletion was successful or not.
    ''' </summary>
    Public Shared Function Delete(ByVal fileName As String, ByVal deleteToRecycleBin As Boolean) As Boolean

        ' Inside this class, File.Exists is the method defined above, so a Nothing, empty or
        ' absent name counts as already deleted.
        If Not File.Exists(fileName) Then Return True

        Try
            If deleteToRecycleBin Then
                My.Computer.FileSystem.DeleteFile(fileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)
            Else
                My.Computer.FileSystem.DeleteFile(fileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing gives Nothing and empty gives empty. Otherwise every invalid file-name character is
    ''' removed, so on Windows "a:b?.txt" becomes "ab.txt", and a name made only of invalid
    ''' characters becomes empty.
    ''' </summary>
    Public Shared Function ValidateFileName(ByVal fileName As String) As String

        If fileName Is Nothing Then
            Return Nothing
        End If

        If fileName.Length = 0 Then
            Return ""
        End If

        Dim invalidChars As Char() = IO.Path.GetInvalidFileNameChars()

        Dim validFileName As String = fileName

        For Each character As Char In invalidChars
            If validFileName.IndexOf(character) <> -1 Then
                validFileName = validFileName.Replace(character, "")
            End If
        Next

        Return validFileName
    End Function

End Class
End Namespace
