''' <summary>The form, the tray icon and the layouts of the lines.</summary>
Public Class FormularzTests
    <Fact>
    Public Sub HideButtonShowsTheTrayIconAndItsItemBringsTheFormBack()
        Using f = Uruchom(NowyPlik(), Token(), "0")
            f.btn_ikona.PerformClick()
            Assert.False(f.Visible)
            Assert.True(f.NotifyIcon1.Visible)
            f.PokażFormularzToolStripMenuItem.PerformClick()
            Assert.True(f.Visible)
            Assert.False(f.NotifyIcon1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SysTrayOneHidesTheFormToTheIconAfterTheStart()
        Using f = Uruchom(NowyPlik(), Token(), "0", "1")
            Czekaj(Function() f.NotifyIcon1.Visible)
            Assert.True(f.NotifyIcon1.Visible)
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SysTrayTwoHidesTheFormWithoutTheTrayIconAfterTheStart()
        Using f = Uruchom(NowyPlik(), Token(), "0", "2")
            Czekaj(Function() Not f.Visible)
            Assert.False(f.Visible)
            Assert.False(f.NotifyIcon1.Visible)
        End Using
    End Sub

    ''' <summary>A long name is cut to fit beside the quantity (20 or 16 columns, or over Posnet's two lines), and price and value together are cut at the line's width.</summary>
    <Theory>
    <InlineData(0, "Kawa ziarnista e 1kg", "12345678,0012345678,")>
    <InlineData(3, "Kawa ziarnist1kg", "12345678,0012345")>
    <InlineData(4, "Kawa ziarnista extra  mocna palona w Krak 1kg x 12345678,00 =", "         12345678,00")>
    Public Sub LongNameAndLongNumbers(ByVal typ As Integer, ByVal linia1 As String, ByVal linia2 As String)
        Dim plik = NowyPlik()
        Zapisz(plik, Port & ",9600,0", "Kawa ziarnista extra mocna palona w Krakowie", "12345678", "12345678", "1", "kg", "0")
        Using f = Uruchom(plik, Token(), CStr(typ))
            Assert.Equal(linia1, f.lbl_linia1.Text)
            Assert.Equal(linia2, f.lbl_linia2.Text)
        End Using
    End Sub
End Class
