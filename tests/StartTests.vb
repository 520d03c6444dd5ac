Public Class StartTests
    <Fact>
    Public Sub ValidTokenOpensTheFormForTheDisplayType()
        Dim f = Uruchom(Path.Combine(Path.GetTempPath(), "PLIK.TXT"), Token(), "0")
        Assert.True(f.Visible)
        Assert.Equal("Wyświetlacz CD 7220", f.Text)
        f.Close()
    End Sub
End Class
