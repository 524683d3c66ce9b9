Public Class ComicsTests

    <Fact>
    Public Sub NewComicsHasNoDefinitionsFile()
        Using comics As New VellaZa.Libraries.Comic.Comics()
            Assert.Equal("", comics.DefinitionsFilename)
        End Using
    End Sub

End Class
