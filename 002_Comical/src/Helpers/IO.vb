Imports System.Xml
Imports System.Xml.Serialization

Namespace Helpers

    ''' <summary>
    ''' File helpers for the main form. The existence checks hand on to the comic library's
    ''' Utility classes.
    ''' </summary>
    Friend Module IO

        ''' <summary>
        ''' Returns the definition as the XML element it has in Comics.xml, or Nothing when it
        ''' cannot be serialized.
        ''' </summary>
        Friend Function GetComicDefinition(ByVal definition As VellaZa.Libraries.Comic.Definition) As String
            If definition Is Nothing Then Return Nothing

            Try
                Dim serializer As New XmlSerializer(GetType(VellaZa.Libraries.Comic.Definition))
                Dim namespaces As New XmlSerializerNamespaces()
                namespaces.Add("", "")

                Dim writerSettings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True, .IndentChars = vbTab}
                Using text As New System.IO.StringWriter()
                    Using writer As XmlWriter = XmlWriter.Create(text, writerSettings)
                        serializer.Serialize(writer, definition, namespaces)
                    End Using
                    Return text.ToString()
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The size of a file in bytes; 0 when it is missing or cannot be read.
        ''' </summary>
        Friend Function Filesize(ByVal fileName As String) As Long
            If Not FileExists(fileName) Then Return 0

            Try
                Return New System.IO.FileInfo(fileName).Length
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Reads a whole text file. A missing or unreadable file throws, for the caller to report.
        ''' </summary>
        Friend Function FileToString(ByVal fileName As String) As String
            Return System.IO.File.ReadAllText(fileName)
        End Function

        Friend Function FileExists(ByVal fileName As String) As Boolean
            Return VellaZa.Libraries.Comic.Utility.File.Exists(fileName)
        End Function

        Friend Function DirectoryExists(ByVal path As String) As Boolean
            Return VellaZa.Libraries.Comic.Utility.Path.Exists(path)
        End Function

        ''' <summary>
        ''' Deletes a directory and everything in it, through the system's recycle bin where it has
        ''' one. Returns False when the directory could not be deleted.
        ''' </summary>
        Friend Function DeleteDirectoryToRecycleBin(ByVal path As String) As Boolean
            If Not DirectoryExists(path) Then Return False

            Try
                My.Computer.FileSystem.DeleteDirectory(path, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)
                Return Not DirectoryExists(path)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Copies a file. An existing destination is not overwritten, and gives False.
        ''' </summary>
        Friend Function CopyFile(ByVal sourceFileName As String, ByVal destinationFileName As String) As Boolean
            Try
                System.IO.File.Copy(sourceFileName, destinationFileName, False)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Module

End Namespace
