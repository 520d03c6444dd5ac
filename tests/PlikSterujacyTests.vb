Imports System.Reflection
Imports wyswietlacz

''' <summary>How the control file is picked up, read and deleted, and its error paths.</summary>
Public Class PlikSterujacyTests
    ''' <summary>
    ''' The file is picked up whether its name is in capitals or lower case.
    ''' </summary>
    <Theory>
    <InlineData("PLIK.TXT")>
    <InlineData("plik.txt")>
    Public Sub DroppedFileIsRenamedReadDeletedShownAndLogged(ByVal nazwa As String)
        Dim plik = Path.Combine(Path.GetDirectoryName(NowyPlik()), nazwa)
        Using f = Uruchom(plik, Token(), "1")
            ' The file is dropped after the form is up, so it must be noticed by watching the
            ' folder, not read at startup.
            Upusc(plik, Port & ",9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
            Czekaj(Function() f.lbl_linia2.Text.Trim() <> "")
            Assert.Equal("Chleb           2szt", f.lbl_linia1.Text)
            Assert.Equal("3,50            7,00", f.lbl_linia2.Text)
            ' The status label repeats the port, speed and flag from the first line.
            Assert.Equal("COM 7 prędkość 9600 plik 1", f.lbl_param.Text)
            Assert.Equal(B("{19}Chleb           2szt{0a}{0c}3,50            7,00{0a}"), Odebrane())
            ' The copy renamed with the 0_ prefix is deleted as well, so the folder ends up empty.
            Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(plik)))
            ' The log file is named by today's date and lies beside the program's assembly.
            Dim log = Path.Combine(Path.GetDirectoryName(GetType(MainForm).Assembly.Location), Date.Now.ToString("yyyy\-MM\-dd") & ".txt")
            ' The rename from the dropped path to the 0_ path is logged tab-separated under
            ' DodajPlik.
            Assert.Contains(vbTab & "DodajPlik" & vbTab & plik & " -> " & Path.Combine(Path.GetDirectoryName(plik), "0_" & nazwa), File.ReadAllText(log))
        End Using
    End Sub

    ''' <summary>
    ''' A port of 0 hides the form, deletes the file and sends nothing to the display.
    ''' </summary>
    <Fact>
    Public Sub PortZeroIsTheStopCommand()
        Dim plik = NowyPlik()
        Zapisz(plik, "0,9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
        Using f = Uruchom(plik, Token(), "0")
            Assert.False(File.Exists(plik))
            Assert.False(f.Visible)
            Assert.Equal("", Odebrane())
        End Using
    End Sub

    <Fact>
    Public Sub PortAbove255IsAnErrorAndTheFileIsDeleted()
        Dim plik = NowyPlik()
        Using f = Uruchom(plik, Token(), "0")
            Upusc(plik, "300,9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
            Czekaj(Function() f.lbl_blad.Text.Trim() <> "")
            ' The error names the renamed path, so the rename comes before the failing read, and
            ' the file is removed anyway.
            Assert.Equal("Podczas czytania pliku wystąpił błąd " & Path.Combine(Path.GetDirectoryName(plik), "0_PLIK.TXT"), f.lbl_blad.Text)
            Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(plik)))
        End Using
    End Sub

    <Fact>
    Public Sub ShortFileFallsBackToSpeed9600AndAnEmptyProductLine()
        Dim plik = NowyPlik()
        ' Only the port is given, so the speed falls back to 9600 and the flag to 0. The missing
        ' price and value show as 0,00.
        Zapisz(plik, Port & "")
        Using f = Uruchom(plik, Token(), "0")
            Assert.Equal("COM 7 prędkość 9600 plik 0", f.lbl_param.Text)
            Assert.Equal("", f.lbl_linia1.Text)
            Assert.Equal("0,00            0,00", f.lbl_linia2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MissingSeventhLineGivesDocumentTotalZero()
        Dim plik = NowyPlik()
        Zapisz(plik, Port & ",9600,0", "Chleb", "3,50", "7", "2", "szt")
        ' Model 5 shows the document total on the second line; here it is 0,00, padded to 20
        ' columns.
        Using f = Uruchom(plik, Token(), "5")
            Assert.Equal("RAZEM           0,00", f.lbl_linia2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnreachablePortIsReported()
        Dim plik = NowyPlik()
        Zapisz(plik, "9,9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
        Using f = Uruchom(plik, Token(), "0")
            Assert.Equal("Brak połączenia z portem COM9", f.lbl_blad.Text)
            Assert.False(File.Exists(plik))
        End Using
    End Sub

    <Fact>
    Public Sub SecondCallIsTurnedAwayWhileOneRuns()
        Dim plik = NowyPlik()
        Using f = Uruchom(plik, Token(), "0")
            Zapisz(plik, Port & ",9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
            ' Setting PlikDodawany stands for a read already in progress. The call then shows
            ' "Błąd pliku" and leaves the file in place.
            GetType(MainForm).GetField("PlikDodawany", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, True)
            Assert.True(f.DodajPlik(plik, 1))
            Assert.Equal("Błąd pliku", f.lbl_blad.Text)
            Assert.True(File.Exists(plik))
        End Using
    End Sub
End Class
