''' <summary>
''' A product line and the total with the change on each display model: the command bytes that reach
''' the display and the form's two lines. The name's "ł" shows each model's character table.
''' </summary>
Public Class ModeleTests
    <Theory>
    <InlineData(0, "Wyświetlacz CD 7220", "{1b}@{1b}QAMas{88}o extra     2szt{0d}{1b}QB4,99            9,98{0d}", "Masło extra     2szt", "4,99            9,98")>
    <InlineData(1, "Wyświetlacz Elzab Omega", "{19}Mas{88}o extra     2szt{0a}{0c}4,99            9,98{0a}", "Masło extra     2szt", "4,99            9,98")>
    <InlineData(2, "Wyświetlacz Aclas CD 5240", "{1b}@{0c}{0b}{1b}QAMas{b3}o extra     2szt{0d}{1b}QB4,99            9,98{0d}", "Masło extra     2szt", "4,99            9,98")>
    <InlineData(3, "Wyświetlacz Aclas CD 8", "{0c}Mas{b3}o extra 2szt4,99        9,98", "Masło extra 2szt", "4,99        9,98")>
    <InlineData(4, "Wyświetlacz Posnet POS", "{1f}${01}{01}Mas{b3}o extra         {1f}${01}{02}                    {1f}${01}{03}2szt x 4,99 =       {1f}${01}{04}                9,98", "Masło extra  2szt x 4,99 =", "                9,98")>
    <InlineData(5, "Wyświetlacz Posnet POS - wariant 2", "{1f}${01}{01}Mas{b3}o extra         {1f}${01}{02}2szt x 4,99 =       {1f}${01}{03}                9,98{1f}${01}{04}RAZEM          25,40", "Masło extra 2szt x 4,99 =                 9,98", "RAZEM          25,40")>
    <InlineData(6, "Wyświetlacz VD1220", "{1b}@{0c}{0b}{1b}UMas{88}o extra     2szt{0d}{1b}D4,99            9,98{0d}", "Masło extra     2szt", "4,99            9,98")>
    Public Sub ProductLine(ByVal typ As Integer, ByVal tytul As String, ByVal bajty As String, ByVal linia1 As String, ByVal linia2 As String)
        Dim plik = NowyPlik()
        ' The first line holds the port, the speed and the flag 0 for a product line. Then come
        ' the name, price, value, quantity, unit and document total; only model 5 sends the total.
        Zapisz(plik, Port & ",9600,0", "Masło extra", "4,99", "9,98", "2", "szt", "25,40")
        ' The third argument picks the display model.
        Using f = Uruchom(plik, Token(), CStr(typ))
            Assert.Equal(tytul, f.Text)
            Assert.Equal(B(bajty), Odebrane())
            Assert.Equal(linia1, f.lbl_linia1.Text)
            Assert.Equal(linia2, f.lbl_linia2.Text)
            ' The control file is deleted once it has been read.
            Assert.False(File.Exists(plik))
        End Using
    End Sub

    ''' <summary>
    ''' Model 6 sends 20 spaces for the empty first line, where models 0 and 2 send nothing. The
    ''' value 0 still goes out as 0,00.
    ''' </summary>
    <Theory>
    <InlineData(0, "{1b}@{1b}QA{0d}{1b}QB4,99            0,00{0d}")>
    <InlineData(2, "{1b}@{0c}{0b}{1b}QA{0d}{1b}QB4,99            0,00{0d}")>
    <InlineData(6, "{1b}@{0c}{0b}{1b}U                    {0d}{1b}D4,99            0,00{0d}")>
    Public Sub EmptyNameAndQuantityZeroClearTheFirstLine(ByVal typ As Integer, ByVal bajty As String)
        Dim plik = NowyPlik()
        Zapisz(plik, Port & ",9600,0", "", "4,99", "0", "0", "", "")
        Using f = Uruchom(plik, Token(), CStr(typ))
            Assert.Equal(B(bajty), Odebrane())
            Assert.Equal("", f.lbl_linia1.Text)
            ' An empty name with quantity 0 leaves nothing but spaces in the error label.
            Assert.Equal("", f.lbl_blad.Text.Trim())
        End Using
    End Sub

    ''' <summary>
    ''' Under flag 1, models 4 and 5 send the same bytes, blanking both middle lines. Model 3 pads
    ''' to 16 columns instead of 20.
    ''' </summary>
    <Theory>
    <InlineData(0, "{1b}@{1b}QARAZEM        25,40z{88}{0d}{1b}QBRESZTA        0,60z{88}{0d}")>
    <InlineData(1, "{19}RAZEM        25,40z{88}{0a}{0c}RESZTA        0,60z{88}{0a}")>
    <InlineData(2, "{1b}@{0c}{0b}{1b}QARAZEM        25,40z{b3}{0d}{1b}QBRESZTA        0,60z{b3}{0d}")>
    <InlineData(3, "{0c}RAZEM    25,40z{b3}RESZTA    0,60z{b3}")>
    <InlineData(4, "{1f}${01}{01}RAZEM        25,40z{b3}{1f}${01}{02}                    {1f}${01}{03}                    {1f}${01}{04}RESZTA        0,60z{b3}")>
    <InlineData(5, "{1f}${01}{01}RAZEM        25,40z{b3}{1f}${01}{02}                    {1f}${01}{03}                    {1f}${01}{04}RESZTA        0,60z{b3}")>
    <InlineData(6, "{1b}@{0c}{0b}{1b}URAZEM        25,40z{88}{0d}{1b}DRESZTA        0,60z{88}{0d}")>
    Public Sub TotalAndChange(ByVal typ As Integer, ByVal bajty As String)
        Dim plik = NowyPlik()
        ' Flag 1 turns the price field 0,60 into the change and the value field 25,40 into the
        ' total.
        Zapisz(plik, Port & ",9600,1", "", "0,60", "25,40", "", "", "")
        Using f = Uruchom(plik, Token(), CStr(typ))
            Assert.Equal(B(bajty), Odebrane())
            ' With "zł" the amounts take 7 and 6 characters. At width 20, RAZEM is padded to 13
            ' and RESZTA to 14; at width 16, to 9 and 10.
            Dim szerokosc = If(typ = 3, 16, 20)
            Assert.Equal("RAZEM".PadRight(szerokosc - 7) & "25,40zł", f.lbl_linia1.Text)
            Assert.Equal("RESZTA".PadRight(szerokosc - 6) & "0,60zł", f.lbl_linia2.Text)
        End Using
    End Sub

End Class
