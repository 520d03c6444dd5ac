Imports wyswietlacz

''' <summary>The till starts the built program as a process, with a control file already waiting.</summary>
Public Class StartTests
    <Fact>
    Public Sub ValidTokenShowsTheWaitingFileAndWrongTokenEnds()
        Przygotuj()
        Dim exe = Path.GetFullPath("../../../../src/bin/Debug/net48/wyswietlacz.exe")
        Dim plik = NowyPlik()
        Zapisz(plik, Port & ",9600,0", "Chleb", "3,50", "7", "2", "szt", "7")
        Using bledny = Process.Start(New ProcessStartInfo("mono", exe & " " & plik & " 1 0") With {.UseShellExecute = False})
            Try
                Assert.True(bledny.WaitForExit(10000))
                Assert.True(File.Exists(plik))
            Finally
                If Not bledny.HasExited Then bledny.Kill()
            End Try
        End Using
        ' The token passes for one second either side, so a start slower than that is tried again.
        Dim bajty = ""
        For proba = 1 To 3
            If bajty <> "" Then Exit For
            Using program = Process.Start(New ProcessStartInfo("mono", exe & " " & plik & " " & Token() & " 0") With {.UseShellExecute = False})
                Try
                    bajty = Odebrane()
                Finally
                    If Not program.HasExited Then program.Kill()
                End Try
            End Using
        Next
        Assert.Contains("Chleb", bajty)
        Assert.False(File.Exists(plik))
    End Sub
End Class
