Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices
Imports wyswietlacz

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the pole display stand-in on port 7 as the far end of the port (in the
''' test host's folder, where Mono opens "COM7"), control files, and MainForm started in the test
''' host as the program starts it.
''' </summary>
Friend Module Uruchomienie
    Public Const Port As Integer = 7
    Private ReadOnly Odbior As String = "COM" & Port & ".out"
    Private Wyswietlacz As Process

    Function Token() As String
        Return CStr(pWalidacja.IleSekund() Xor 5918)
    End Function

    ''' <summary>The control file's path, in a new folder.</summary>
    Function NowyPlik() As String
        Dim katalog = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(katalog)
        Return Path.Combine(katalog, "PLIK.TXT")
    End Function

    ''' <summary>Writes the control file's lines, each ended by CR LF, in code page 1250.</summary>
    Sub Zapisz(ByVal plik As String, ByVal ParamArray linie() As String)
        File.WriteAllBytes(plik, Encoding.GetEncoding(1250).GetBytes(String.Join(vbCrLf, linie) & vbCrLf))
    End Sub

    ''' <summary>Drops the control file as a till does: written under another name, then, after a while, moved onto the watched one.</summary>
    Sub Upusc(ByVal plik As String, ByVal ParamArray linie() As String)
        Dim tymczasowy = Path.Combine(Path.GetDirectoryName(plik), "nowy.tmp")
        Zapisz(tymczasowy, linie)
        Czekaj(Function() Not File.Exists(tymczasowy), 0.5)
        File.Move(tymczasowy, plik)
    End Sub

    ''' <summary>Makes the folder "c:\" here, starts the display stand-in once and empties what it received.</summary>
    Sub Przygotuj()
        Directory.CreateDirectory("c:\")
        If Wyswietlacz Is Nothing Then
            File.Delete("COM" & Port)
            Wyswietlacz = Process.Start(New ProcessStartInfo("sh", "../../../../stubs/wyswietlacz.sh " & Port) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Wyswietlacz.Kill()
            Do Until File.Exists("COM" & Port)
                Thread.Sleep(50)
            Loop
        End If
        File.WriteAllBytes(Odbior, {})
    End Sub

    ''' <summary>Shows a MainForm started with these command-line arguments, after Przygotuj.</summary>
    Function Uruchom(ByVal ParamArray args() As String) As MainForm
        Przygotuj()
        GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .SetValue(Global.wyswietlacz.My.MyProject.Application, New ReadOnlyCollection(Of String)(args))
        Dim f As New MainForm
        f.Show()
        Windows.Forms.Application.DoEvents()
        Return f
    End Function

    ''' <summary>Handles the form's events until the condition holds, for 5 s at the most.</summary>
    Sub Czekaj(ByVal warunek As Func(Of Boolean), Optional ByVal sekundy As Double = 5)
        Dim koniec = DateTime.Now.AddSeconds(sekundy)
        Do Until warunek() OrElse DateTime.Now > koniec
            Windows.Forms.Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The bytes the display stand-in received, one character each, once no more arrive.</summary>
    Function Odebrane() As String
        Dim dlugosc As Long = -1
        Czekaj(Function()
                   Thread.Sleep(200)
                   Dim teraz = New FileInfo(Odbior).Length
                   Dim stale = teraz > 0 AndAlso teraz = dlugosc
                   dlugosc = teraz
                   Return stale
               End Function)
        Return Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Odbior))
    End Function

    ''' <summary>Text with {hh} standing for the byte hh.</summary>
    Function B(ByVal tekst As String) As String
        Return Regex.Replace(tekst, "\{(..)\}", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
    End Function
End Module
