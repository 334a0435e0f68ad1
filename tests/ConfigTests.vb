Imports SolbeLio.CommTeaching.Extensions.Config
Imports Xunit

Public Class ConfigTests

    <Fact>
    Public Sub UserFileKeepsPartsNameAndPassword()
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString() & ".ctc")
        ' Many cipher texts are not valid UTF-16 text; the password must come back all the same.
        For Each Password As String In New String() {"", "admin", "geheim ä", "Kennwort 2005!", "lehrer", "xyz"}
            Dim Saved As New Config With {.UserName = "Lehrer", .UserPassword = Password}
            Saved.AddConfigPart("RV", "PCs", New Byte() {1, 2, 3})
            Saved.AddConfigPart("RV", "Conts", New Byte() {})
            Saved.AddConfigPart("Soft", "Plugins", New Byte() {9})
            Assert.True(Saved.SaveToFile(Path))
            Assert.False(Saved.HasChanged)

            Dim Loaded As New Config
            Assert.True(Loaded.LoadFromFile(Path))
            Assert.Equal("Lehrer", Loaded.UserName)
            Assert.Equal(Password, Loaded.UserPassword)
            Assert.Equal(New Byte() {1, 2, 3}, Loaded.GetConfigPart("RV", "PCs"))
            Assert.Empty(Loaded.GetConfigPart("RV", "Conts"))
            Assert.Equal(New Byte() {9}, Loaded.GetConfigPart("Soft", "Plugins"))
            Assert.Null(Loaded.GetConfigPart("RV", "Certificate"))
            Assert.False(Loaded.HasChanged)
            Loaded.AddConfigPart("RV", "PCs", New Byte() {1, 2, 3})
            Assert.False(Loaded.HasChanged)
        Next

        IO.File.WriteAllText(Path, "kein Benutzer")
        Assert.False(New Config().LoadFromFile(Path))
        IO.File.Delete(Path)
        Assert.True(New Config().LoadFromFile(Path))
        Assert.True(IO.File.Exists(Path))
        IO.File.Delete(Path)
    End Sub

End Class
