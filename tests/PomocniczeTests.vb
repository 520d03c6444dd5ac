Imports wyswietlacz

''' <summary>The public helpers of pTekst, pWalidacja, pPliki and zzDodatki on the rules the control file and the layouts use.</summary>
Public Class PomocniczeTests
    <Fact>
    Public Sub pTekstRules()
        ' The character tables the drivers and the form use: Cd7200 has one code for a letter and
        ' its capital, Latin2 two; Inna with an empty table leaves the text as it is.
        Assert.Equal("Ťd" & "Ť" & "b" & ChrW(136) & "o", KonwersjaZnakow("Źdźbło", T_TypKonwersji.Cd7200))
        Assert.Equal("Ťd«b" & ChrW(136) & "o", KonwersjaZnakow("Źdźbło", T_TypKonwersji.Latin2))
        Assert.Equal("Źdźbło", KonwersjaZnakow("Źdźbło", T_TypKonwersji.Inna, ""))
        Assert.Equal("Zdzblo", KonwersjaZnakow("Źdźbło", T_TypKonwersji.BezOgonkow))
        Assert.Equal("", KonwersjaZnakow("", T_TypKonwersji.Cd7200))
        ' pRozdziel counts from 1; 0 or a part past the last gives "".
        Dim tekst = "7,9600,1" & vbCrLf & "Chleb" & vbCrLf & "3,50"
        Assert.Equal("7,9600,1", pRozdziel(tekst, 1, vbCrLf))
        Assert.Equal("Chleb", pRozdziel(tekst, 2, vbCrLf))
        Assert.Equal("3,50", pRozdziel(tekst, 3, vbCrLf))
        Assert.Equal("", pRozdziel(tekst, 4, vbCrLf))
        Assert.Equal("", pRozdziel(tekst, 0, vbCrLf))
        Assert.Equal("1", pRozdziel("7,9600,1", 3, ","))
        ' WytnijDoZnaku gives the text before the separator, of any length and at the very end too.
        Assert.Equal("ab", WytnijDoZnaku("ab::cd", "::"))
        Assert.Equal("abc", WytnijDoZnaku("abc,", ","))
        ' FormLiczby rounds, and drops trailing zeros only when asked.
        Assert.Equal("2", FormLiczby(2, 6, True))
        Assert.Equal("1,5", FormLiczby(1.5, 6, True))
        Assert.Equal("4,50", FormLiczby(4.5, 2, False))
        Assert.Equal("-0,01", FormLiczby(-0.005, 2, False))
    End Sub

    <Fact>
    Public Sub pWalidacjaRules()
        ' Numbers take a comma or a point; anything else is 0.
        Assert.Equal(4.99, StrNaDbl("4.99"))
        Assert.Equal(4.99, StrNaDbl("4,99"))
        Assert.Equal(0.0, StrNaDbl("abc"))
        Assert.Equal(0.0, StrNaDbl(""))
        Assert.Equal(300L, StrNaLng("300"))
        Assert.Equal(0L, StrNaLng("x"))
        Assert.Equal(0L, StrNaLng(""))
        ' Halves round away from zero, and the sign stays.
        Assert.Equal(2.35, Zaokr(2.345, 2))
        Assert.Equal(-2.35, Zaokr(-2.345, 2))
        Assert.Equal(2.34, Zaokr(2.344, 2))
        Dim teraz = Date.Now
        Assert.InRange(IleSekund() - (teraz.Hour * 3600 + teraz.Minute * 60 + teraz.Second), 0, 1)
        Assert.Equal(3723.25, IleMiliSek(New Date(2026, 12, 16, 1, 2, 3, 250)))
    End Sub

    <Fact>
    Public Sub pPlikiRules()
        Dim z = Path.DirectorySeparatorChar
        Assert.Equal(z & "a" & z & "b.txt", KatalogPlusNazwa(z & "a", "b.txt"))
        Assert.Equal(z & "a" & z & "b.txt", KatalogPlusNazwa(z & "a" & z, "b.txt"))
        ' FindFiles lists the files that fit the mask, with the folder when asked, and no folder.
        Dim katalog = Path.GetDirectoryName(NowyPlik())
        For Each nazwa In {"a.txt", "b.log", "c.txt"}
            File.WriteAllText(Path.Combine(katalog, nazwa), "")
        Next
        Directory.CreateDirectory(Path.Combine(katalog, "d.txt"))
        Dim oczekiwane = {Path.Combine(katalog, "a.txt"), Path.Combine(katalog, "c.txt")}
        Assert.Equal(oczekiwane, FindFiles(katalog, "*.txt", True).Cast(Of String)().OrderBy(Function(n) n))
        Dim plik = NowyPlik()
        Assert.Equal(CByte(1), bCzyPlikIstnieje(plik))
        Assert.True(ZapiszDoPliku(plik, "a"))
        Assert.True(ZapiszDoPliku(plik, "b", True))
        Assert.Equal("ab", File.ReadAllText(plik))
        Assert.Equal(CByte(0), bCzyPlikIstnieje(plik))
        Assert.False(ZapiszDoPliku(Path.Combine(plik, "x"), "a"))
    End Sub

    <Fact>
    Public Sub zzDodatkiRules()
        Assert.Equal("1.5", NaLiczbe("1,5"))
        ' Keeps digits and the first decimal mark; a clean number stays, and empty text gives 0.
        Assert.Equal("12.5", TekstNaLiczbe("12,5 zł"))
        Assert.Equal("1.23", TekstNaLiczbe("1,2,3"))
        Assert.Equal("125", TekstNaLiczbe("125"))
        Assert.Equal(0, TekstNaLiczbe(""))
        Assert.True(ValidacjaLuhn("79927398713"))
        Assert.False(ValidacjaLuhn("79927398710"))
    End Sub
End Class
