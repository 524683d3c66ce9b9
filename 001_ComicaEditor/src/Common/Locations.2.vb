Namespace Common
Public Module Locations
    Private _comicsPath As String
    Public Function GetComicsPath() As String
        Return _comicsPath
    End Function

    Public Sub LoadComics(selectedIndex As Int32)
        GetComicsPath()
        ' Needs Common.Forms.Main, which Main_Load sets.
        Comica.Editor.Common.Forms.Main.Comics.LoadDefinitions(_comicsPath, Int2SourceTypes(selectedIndex))
    End Sub

    ''' <summary>
    ''' Index 0 is BackUp and 1 is Core; any other value, including -1 for no selection, gives
    ''' Custom.
    ''' </summary>
    Private Function Int2SourceTypes(index As Int32) As VellaZa.Libraries.Comic.SourceTypes
        Select case index
            Case 0
                Return VellaZa.Libraries.Comic.SourceTypes.BackUp
            Case 1
                Return VellaZa.Libraries.Comic.SourceTypes.Core
            Case Else
                Return VellaZa.Libraries.Comic.SourceTypes.Custom
        End Select
    End Function

End Module
End Namespace
