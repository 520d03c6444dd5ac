' Drives a customer pole display from a small control file. Load reads the file path, a launch
' token, the display type and the tray options from the command line. It accepts the launch only
' if the token matches a value derived from pWalidacja.IleSekund, then points FileSystemWatcher1
' at that one file. Each time the file appears or changes, DodajPlik renames it and PobierzZPliku
' parses its lines, deletes it and fills the form fields. The WyswietlTowar and WyswietlReszte
' dispatchers then route those fields to one per-device method, which opens the serial port,
' formats lines for its width, mirrors them on the form through WyswietlLinie and closes the port.
Imports System.IO.Ports
Imports System.IO
Imports System.ComponentModel

Friend Class MainForm
    Implements IWyswietlacz
    ''' <summary>
    ''' Full path of the watched control file, from the first command-line argument; Tplik_Tick
    ''' polls this path.
    ''' </summary>
    Dim SciezkaPliku As String = ""
    ''' <summary>
    ''' File name part of SciezkaPliku; it is the watcher filter and the name the Changed and
    ''' Renamed handlers compare against, ignoring case.
    ''' </summary>
    Dim NazwaPliku As String = ""
    ''' <summary>
    ''' Directory part of SciezkaPliku; Load replaces an empty value with the application directory.
    ''' </summary>
    Dim KatalogPliku As String = ""
    ''' <summary>
    ''' Raw display-type number from the third argument; 0 leaves TypWyswietlacza at its PT_CD7220
    ''' default.
    ''' </summary>
    Dim NrTypuWyswietlacza As Integer
    ''' <summary>
    ''' Passed to the CD7220 OpenPort call, and also read by WyswietlLinie to decide whether the
    ''' on-form text loses its Polish letters, whatever display type is active.
    ''' </summary>
    Dim Typ_Konwersji_CD7220 As T_TypKonwersji = T_TypKonwersji.Cd7200 ' domyslna wartosc dla WP5 sprawdzona
    Dim Typ_Konwersji_CD5240 As T_TypKonwersji = T_TypKonwersji.Inna

    Const GDEBUG As Boolean = False
    ''' <summary>
    ''' Counter used as the prefix of the renamed control file, e.g. 0_name, then 1_name; it is
    ''' raised after every rename and shown in lbl_param.
    ''' </summary>
    Private NrDlaPliku As Long = 0

    ''' <summary>
    ''' One object per supported device is created up front; only the one matching TypWyswietlacza
    ''' is used for sending, but FormClosed disconnects all of them.
    ''' </summary>
    Dim comCD7220 As cd7220
    Dim comElzabOM As WyswietlaczElzab
    Dim comCD5240 As AclassCD5240
    Dim comACLASCD8 As AclasCD8
    Dim comPosnetPos As PosnetPOS
    ''' <summary>
    ''' Second PosnetPOS instance, built with True, whose Wariant2 flag selects the alternative
    ''' four-line layout in WyswietlTowar_PosnetPOS.
    ''' </summary>
    Dim comPosnetPos2 As PosnetPOS
    Dim comVD1220 As VD1220
    Dim TypWyswietlacza As TypWyswietlaczaEnum = TypWyswietlaczaEnum.PT_CD7220

    Dim SysTray As Byte = 0 ' zachowanie po uruchomieniu 1-zminimalizuj do ikony, 2 schowaj całkowicie
    Dim Dymek As Byte = 0 ' wyswietlaj wiadomość w postaci dymka po otrzymaniu nowego towaru

    ''' <summary>
    ''' Port number, speed and mode are overwritten by every PobierzZPliku call from the first line
    ''' of the control file; a port of 0 there ends the application.
    ''' </summary>
    Dim NrPortu As Byte = 0
    Dim Predkosc As Integer = 9600
    ''' <summary>
    ''' Nonzero means the file carries a total and change screen rather than an item.
    ''' </summary>
    Dim Wyswiet As Byte = 0
    Dim TowNazwa As String = ""
    Dim TowJedn As String = ""
    Dim TowCena As Double = 0
    Dim TowRazem As Double = 0
    Dim TowIlosc As Double = 0
    Dim DokRazem As Double = 0
    ''' <summary>
    ''' Releases every device's port on close, because each per-device method may have left its port
    ''' open if it failed between OpenPort and Rozlacz.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        comCD7220.Rozlacz()
        comElzabOM.Rozlacz()
        comCD5240.Rozlacz()
        comACLASCD8.Rozlacz()
        comPosnetPos.Rozlacz()
        comPosnetPos2.Rozlacz()
        comVD1220.Rozlacz()
    End Sub

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' If any device object cannot be constructed, the failure is logged and the same handler
        ' as the Exit menu item closes the application.
        Try
            comCD7220 = New cd7220
            comElzabOM = New WyswietlaczElzab
            comCD5240 = New AclassCD5240
            comACLASCD8 = New AclasCD8
            comPosnetPos = New PosnetPOS(False)
            comPosnetPos2 = New PosnetPOS(True)
            comVD1220 = New VD1220
        Catch ex As Exception
            If FP.LogSerwis() Then FP.ZapiszLogApp("New", ex.ToString)
            ZakonczToolStripMenuItem_Click(Nothing, Nothing)
        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Tekst As String = ""
        Dim token As Long = 0
        Try
            Me.Icon = My.Resources.KCIcon
            NotifyIcon1.Icon = My.Resources.KCIcon
            ' Fewer than three arguments leaves Tekst empty and token at 0, so the checks below
            ' end the application.
            If My.Application.CommandLineArgs.Count >= 3 Then
                Tekst = My.Application.CommandLineArgs.Count
                SciezkaPliku = n_z(My.Application.CommandLineArgs(0), "")
                token = StrNaLng(n_z(My.Application.CommandLineArgs(1), ""))
                ' The number is cast straight to TypWyswietlaczaEnum, so it must equal one of the
                ' enum's numeric values for a display to be selected; any other value falls to the
                ' empty Case Else branches and nothing is sent.
                NrTypuWyswietlacza = StrNaLng(n_z(My.Application.CommandLineArgs(2), 0))
                If NrTypuWyswietlacza <> 0 Then TypWyswietlacza = CType(NrTypuWyswietlacza, TypWyswietlaczaEnum)
                If My.Application.CommandLineArgs.Count > 3 Then
                    ' Optional fourth and fifth arguments give SysTray and Dymek; when absent they
                    ' keep 0, which means stay visible and show no balloon.
                    SysTray = StrNaLng(n_z(My.Application.CommandLineArgs(3), ""))
                End If
                If My.Application.CommandLineArgs.Count > 4 Then
                    Dymek = StrNaLng(n_z(My.Application.CommandLineArgs(4), ""))
                End If

                NazwaPliku = Path.GetFileName(SciezkaPliku)
                KatalogPliku = Path.GetDirectoryName(SciezkaPliku)
            End If
            ' The token is accepted if it equals IleSekund, IleSekund plus one or IleSekund minus
            ' one, each XORed with 5918, so a token computed one unit earlier or later still
            ' matches.
            Dim iSekund As Long = pWalidacja.IleSekund

            If Not (token = (iSekund Xor 5918) Or token = ((iSekund + 1) Xor 5918) Or token = ((iSekund - 1) Xor 5918)) Then
                GoTo koniec
            End If

            If Tekst = "" Then
                System.Windows.Forms.Application.Exit()
            End If

            ' A bare file name without a directory is looked for in the application's own
            ' directory.
            If KatalogPliku.Length = 0 Then KatalogPliku = My.Application.Info.DirectoryPath

            If System.IO.Directory.Exists(KatalogPliku) Then
                ' The designer starts the watcher; Mono's keeps the filter it started with, so it
                ' is stopped here and started again below with the new path and filter.
                FileSystemWatcher1.EnableRaisingEvents = False
                FileSystemWatcher1.Path = KatalogPliku
                FileSystemWatcher1.Filter = NazwaPliku
                FileSystemWatcher1.EnableRaisingEvents = True
            Else
                ' The missing directory is quoted in the message box, then the application exits
                ' through koniec.
                MsgBox("Nie istnieje wskazany katalog." & vbNewLine & CudzySl(KatalogPliku, "'"))
                GoTo koniec
            End If

            ' Clears both preview lines first so the form never shows stale text before the first
            ' file is read.
            WyswietlLinie(1, "")
            WyswietlLinie(2, "")
            If SysTray = 2 Or SysTray = 1 Then Hide()

            ' A control file already present at start raises no watcher event, so it is read here
            ' directly.
            If File.Exists(SciezkaPliku) Then PobierzZPliku(SciezkaPliku)

            ' Timer1 fires once after 150 ms to apply the SysTray setting, then disables itself.
            Timer1.Interval = 150
            Timer1.Enabled = True
            Timer1.Start()

            ' The window title names the display type and is copied to the tray icon tooltip; an
            ' unknown type leaves the designer title.
            Select Case TypWyswietlacza
                Case TypWyswietlaczaEnum.PT_CD7220
                    Me.Text = "Wyświetlacz CD 7220"
                Case TypWyswietlaczaEnum.ELZAB_OM
                    Me.Text = "Wyświetlacz Elzab Omega"
                Case TypWyswietlaczaEnum.ACLAS_CD5240
                    Me.Text = "Wyświetlacz Aclas CD 5240"
                Case TypWyswietlaczaEnum.ACLAS_CD8
                    Me.Text = "Wyświetlacz Aclas CD 8"
                Case TypWyswietlaczaEnum.POSNET_POS
                    Me.Text = "Wyświetlacz Posnet POS"
                Case TypWyswietlaczaEnum.POSNET_POS_2
                    Me.Text = "Wyświetlacz Posnet POS - wariant 2"
                Case TypWyswietlaczaEnum.VD1220
                    Me.Text = "Wyświetlacz VD1220"
                Case Else

            End Select
            NotifyIcon1.Text = Me.Text
        Catch ex As Exception
            If FP.LogSerwis() Then FP.ZapiszLogApp("Load", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            GoTo koniec
        End Try
        Exit Sub
' Reached on a rejected token, a missing directory or any exception in Load.
koniec:
        System.Windows.Forms.Application.Exit()
    End Sub


    ''' <summary>
    ''' IWyswietlacz entry for an item line: dispatches on TypWyswietlacza, and only the Posnet
    ''' layouts use dokRazem. An unmatched type does nothing.
    ''' </summary>
    Sub WyswietlTowar(ByVal nazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double, ByVal dokRazem As Double) Implements IWyswietlacz.WyswietlTowar
        Select Case TypWyswietlacza
            Case TypWyswietlaczaEnum.PT_CD7220
                WyswietlTowar_cd7220(nazwaTowaru, jednostka, cena, wartosc, ilosc)
            Case TypWyswietlaczaEnum.ELZAB_OM
                WyswietlTowar_Elzab(nazwaTowaru, jednostka, cena, wartosc, ilosc)
            Case TypWyswietlaczaEnum.ACLAS_CD5240
                WyswietlTowar_AclasCD5240(nazwaTowaru, jednostka, cena, wartosc, ilosc)
            Case TypWyswietlaczaEnum.ACLAS_CD8
                WyswietlTowar_AclasCD8(nazwaTowaru, jednostka, cena, wartosc, ilosc)
            Case TypWyswietlaczaEnum.POSNET_POS
                WyswietlTowar_PosnetPOS(comPosnetPos, nazwaTowaru, jednostka, cena, wartosc, ilosc, dokRazem)
            Case TypWyswietlaczaEnum.POSNET_POS_2
                WyswietlTowar_PosnetPOS(comPosnetPos2, nazwaTowaru, jednostka, cena, wartosc, ilosc, dokRazem)
            Case TypWyswietlaczaEnum.VD1220
                WyswietlTowar_VD1220(comVD1220, nazwaTowaru, jednostka, cena, wartosc, ilosc)
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' IWyswietlacz entry for the total and change screen, dispatched the same way as
    ''' WyswietlTowar; note the argument order, change first and then total.
    ''' </summary>
    Sub WyswietlReszte(ByVal Reszta As Double, ByVal wartosc As Double) Implements IWyswietlacz.WyswietlReszte
        Select Case TypWyswietlacza
            Case TypWyswietlaczaEnum.PT_CD7220
                WyswietlReszte_cd7220(Reszta, wartosc)
            Case TypWyswietlaczaEnum.ELZAB_OM
                WyswietlReszte_Elzab(Reszta, wartosc)
            Case TypWyswietlaczaEnum.ACLAS_CD5240
                WyswietlReszte_AclasCD5240(Reszta, wartosc)
            Case TypWyswietlaczaEnum.ACLAS_CD8
                WyswietlReszte_AclasCD8(Reszta, wartosc)
            Case TypWyswietlaczaEnum.POSNET_POS
                WyswietlReszte_PosnetPOS(comPosnetPos, Reszta, wartosc)
            Case TypWyswietlaczaEnum.POSNET_POS_2
                WyswietlReszte_PosnetPOS(comPosnetPos2, Reszta, wartosc)
            Case TypWyswietlaczaEnum.VD1220
                WyswietlReszte_VD1220(comVD1220, Reszta, wartosc)
            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Opens the port for each message and closes it afterwards, so the port is not held between
    ''' files. Rozlacz is called first in case a previous failure left it open.
    ''' </summary>
    Sub WyswietlTowar_cd7220(ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comCD7220.Rozlacz()
            If comCD7220.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 250, Typ_Konwersji_CD7220) Then
                ' A name starting with a NUL character counts as empty; with zero quantity the
                ' first line is left blank.
                If (NazwaTowaru = "" OrElse Asc(NazwaTowaru) = 0) And ilosc = 0 Then
                    line1 = ""
                Else
                    ' ile is the quantity text followed by the unit. The name is cut to 19 minus
                    ' Len(ile) characters and padded to 20 minus Len(ile), so at least one space
                    ' separates it from the quantity. With a 4-character ile, the name keeps 15
                    ' characters, is padded to 16, and the line ends at exactly 20.
                    ile = FormLiczby(ilosc, 6, True) & jednostka
                    line1 = Mid(NazwaTowaru, 1, 19 - Len(ile))
                    line1 = line1.PadRight(20 - Len(ile)) & ile
                End If
                ' The unit price sits on the left and the line value is right-aligned to column
                ' 20. A 5-character price and a 5-character value give 5 + 10 spaces + 5.
                ile = FormLiczby(wartosc, 2, False)
                line2 = FormLiczby(cena, 2, False)
                line2 = line2.PadRight(20 - Len(ile)) & ile

                ' PadRight never shortens, so a very long price or value could exceed 20
                ' characters; the line is cut back to the display width.
                If line2.Length > 20 Then line2 = Mid(line2, 1, 20)

                WyswietlLinie(1, line1)
                comCD7220.WyslijLinie1(line1, False)
                WyswietlLinie(2, line2)
                comCD7220.WyslijLinie2(line2)

                comCD7220.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlTowar_cd7220", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comCD7220.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_cd7220(ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comCD7220.Rozlacz()
            If comCD7220.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 250, Typ_Konwersji_CD7220) Then
                ' The total and change amounts each get a zł suffix and are right-aligned after
                ' the labels. With a value text of 25.00, ile is 25.00zł (7 characters) and RAZEM
                ' is padded to 13, giving 20.
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                line1 = line1.PadRight(20 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(20 - Len(ile)) & ile
                WyswietlLinie(1, line1)
                comCD7220.WyslijLinie1(line1, False)
                WyswietlLinie(2, line2)
                comCD7220.WyslijLinie2(line2)
                comCD7220.Rozlacz()

            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_cd7220", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comCD7220.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    Sub WyswietlTowar_Elzab(ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comElzabOM.Rozlacz()
            ' The Elzab display is opened with even parity and 8 data bits, while the CD7220,
            ' CD5240 and VD1220 use no parity.
            If comElzabOM.OpenPort(NrPortu, Predkosc, Parity.[Even], StopBits.One, 8) Then
                ' Same 20-column layout as the CD7220 item line, but a name starting with a NUL
                ' character is not treated as empty here.
                If NazwaTowaru = "" And ilosc = 0 Then
                    line1 = ""
                Else
                    ile = FormLiczby(ilosc, 6, True) & jednostka
                    line1 = Mid(NazwaTowaru, 1, 19 - Len(ile))
                    line1 = line1.PadRight(20 - Len(ile)) & ile
                End If

                ile = FormLiczby(wartosc, 2, False)
                line2 = FormLiczby(cena, 2, False)
                line2 = line2.PadRight(20 - Len(ile)) & ile

                If line2.Length > 20 Then line2 = Mid(line2, 1, 20)

                WyswietlLinie(1, line1)
                ' The Boolean passed to WyslijLinie distinguishes the first line (True) from the
                ' second (False).
                comElzabOM.WyslijLinie(line1, True)
                WyswietlLinie(2, line2)
                comElzabOM.WyslijLinie(line2, False)
                comElzabOM.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlTowar_Elzab", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comElzabOM.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_Elzab(ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comElzabOM.Rozlacz()
            If comElzabOM.OpenPort(NrPortu, Predkosc, Parity.[Even], StopBits.One, 8) Then
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                line1 = line1.PadRight(20 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(20 - Len(ile)) & ile
                WyswietlLinie(1, line1)
                comElzabOM.WyslijLinie(line1, True)
                WyswietlLinie(2, line2)
                comElzabOM.WyslijLinie(line2, False)
                comElzabOM.Rozlacz()

            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_Elzab", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comElzabOM.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub


    Sub WyswietlTowar_AclasCD8(ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comACLASCD8.Rozlacz()
            ' The CD8 is a 16-column display, so every width below is 16 instead of 20.
            If comACLASCD8.OpenPort(NrPortu, Predkosc, Parity.[Even], StopBits.One, 8) Then
                If NazwaTowaru = "" And ilosc = 0 Then
                    line1 = ""
                Else
                    ile = FormLiczby(ilosc, 6, True) & jednostka
                    ' The name is cut and padded to the same width, 16 minus Len(ile), so it can
                    ' run right up to the quantity with no separating space. With a 6-character
                    ' ile, 10 name characters are followed directly by ile.
                    line1 = Mid(NazwaTowaru, 1, 16 - Len(ile))
                    line1 = line1.PadRight(16 - Len(ile)) & ile
                End If

                ile = FormLiczby(wartosc, 2, False)
                line2 = FormLiczby(cena, 2, False)
                line2 = line2.PadRight(16 - Len(ile)) & ile

                If line2.Length > 16 Then line2 = Mid(line2, 1, 16)

                WyswietlLinie(1, line1)
                WyswietlLinie(2, line2)
                comACLASCD8.WyslijLinie(line1.PadRight(16) & line2)
                comACLASCD8.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlTowar_AclasCD8", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comACLASCD8.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_AclasCD8(ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comACLASCD8.Rozlacz()
            If comACLASCD8.OpenPort(NrPortu, Predkosc, Parity.[Even], StopBits.One, 8) Then
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                ' RAZEM and RESZTA are aligned to 16 columns here. A 7-character amount such as
                ' 25.00zł leaves RAZEM padded to 9.
                line1 = line1.PadRight(16 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(16 - Len(ile)) & ile
                WyswietlLinie(1, line1)
                WyswietlLinie(2, line2)
                comACLASCD8.WyslijLinie(line1.PadRight(16) & line2)
                comACLASCD8.Rozlacz()
            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_AclasCD8", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comACLASCD8.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub


    Sub WyswietlTowar_AclasCD5240(ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comCD5240.Rozlacz()
            ' The CD5240 gets 1000 as the sixth OpenPort argument on the item path, while its
            ' change path below passes 300.
            If comCD5240.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 1000, Typ_Konwersji_CD5240) Then
                If (NazwaTowaru = "" OrElse Asc(NazwaTowaru) = 0) And ilosc = 0 Then
                    line1 = ""
                Else
                    ile = FormLiczby(ilosc, 6, True) & jednostka
                    line1 = Mid(NazwaTowaru, 1, 19 - Len(ile))
                    line1 = line1.PadRight(20 - Len(ile)) & ile
                End If
                ile = FormLiczby(wartosc, 2, False)
                line2 = FormLiczby(cena, 2, False)
                line2 = line2.PadRight(20 - Len(ile)) & ile

                If line2.Length > 20 Then line2 = Mid(line2, 1, 20)

                ' The display is cleared before both lines are sent, so a shorter new line leaves
                ' no characters from the previous one.
                comCD5240.Czysc()
                WyswietlLinie(1, line1)
                comCD5240.WyslijLinie1(line1, False)
                WyswietlLinie(2, line2)
                comCD5240.WyslijLinie2(line2)
                comCD5240.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlTowar_AclasCD5240", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comCD5240.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_AclasCD5240(ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            comCD5240.Rozlacz()
            If comCD5240.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 300, Typ_Konwersji_CD5240) Then
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                line1 = line1.PadRight(20 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(20 - Len(ile)) & ile
                comCD5240.Czysc()
                WyswietlLinie(1, line1)
                comCD5240.WyslijLinie1(line1, False)
                WyswietlLinie(2, line2)
                comCD5240.WyslijLinie2(line2)
                comCD5240.Rozlacz()

            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_AclasCD5240", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                comCD5240.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Posnet displays get four separate lines. The strings are built before the Try, so an
    ''' exception while formatting reaches the caller's handler rather than this one.
    ''' </summary>
    Sub WyswietlTowar_PosnetPOS(ByVal pp As PosnetPOS, ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double, ByVal dokRazem As Double)
        Dim liniaA As String = ""
        Dim liniaB As String = ""
        Dim liniaC As String = ""
        Dim liniaD As String = ""

        ' Empty name and zero quantity: only the value is shown, right-aligned on the fourth line,
        ' and the other three lines are cleared.
        If NazwaTowaru = "" And ilosc = 0 Then
            liniaA = ""
            liniaB = ""
            liniaC = ""
            liniaD = FormLiczby(wartosc, 2, False).PadLeft(20)
        ElseIf pp.Wariant2 Then
            liniaA = Mid(NazwaTowaru, 1, 20)
            ' In variant 2 the name takes one line, then quantity x price =, then the value, and
            ' the last line is RAZEM plus the document total padded to 14, making 20 characters.
            ' The price is shown as its absolute value, so only the line value carries a minus
            ' sign.
            liniaB = FormLiczby(ilosc, 6, True) & jednostka & " x " & FormLiczby(Math.Abs(cena), 2, False) & " ="
            liniaC = FormLiczby(wartosc, 2, False).PadLeft(20)
            liniaD = "RAZEM " & FormLiczby(dokRazem, 2, False).PadLeft(14)
        Else
            ' In the first variant a name of up to 40 characters wraps over lines A and B. For
            ' example, a 30-character name gives 20 characters on A and the remaining 10 on B.
            If NazwaTowaru.Length > 20 Then
                liniaA = Mid(NazwaTowaru, 1, 20)
                liniaB = Mid(Mid(NazwaTowaru, 21), 1, 20)
            Else
                liniaA = NazwaTowaru
                liniaB = ""
            End If
            liniaC = FormLiczby(ilosc, 6, True) & jednostka & " x " & FormLiczby(Math.Abs(cena), 2, False) & " ="
            liniaD = FormLiczby(wartosc, 2, False).PadLeft(20)
        End If

        Try
            pp.Rozlacz()
            If pp.OpenPort(NrPortu, Predkosc) Then
                ' The two-line form preview joins the first three display lines with spaces and
                ' shows the fourth on its own.
                WyswietlLinie(1, liniaA & " " & liniaB & " " & liniaC)
                WyswietlLinie(2, liniaD)

                pp.WyslijLinie(liniaA, 1)
                pp.WyslijLinie(liniaB, 2)
                pp.WyslijLinie(liniaC, 3)
                pp.WyslijLinie(liniaD, 4)


                pp.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis() Then FP.ZapiszLogApp("WyswietlTowar_PosnetPOS", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                pp.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_PosnetPOS(ByVal pp As PosnetPOS, ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            pp.Rozlacz()
            If pp.OpenPort(NrPortu, Predkosc) Then
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                line1 = line1.PadRight(20 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(20 - Len(ile)) & ile

                WyswietlLinie(1, line1)
                WyswietlLinie(2, line2)

                pp.WyslijLinie(line1, 1)
                pp.WyslijLinie("", 2)
                pp.WyslijLinie("", 3)
                pp.WyslijLinie(line2, 4)

                pp.Rozlacz()

            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_PosnetPOS", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                pp.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    Sub WyswietlTowar_VD1220(ByVal dev As VD1220, ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            dev.Rozlacz()
            ' The VD1220 always uses Latin2 conversion, regardless of the Typ_Konwersji fields.
            If dev.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 1000, T_TypKonwersji.Latin2) Then
                If (NazwaTowaru = "" OrElse Asc(NazwaTowaru) = 0) And ilosc = 0 Then
                    line1 = ""
                Else
                    ile = FormLiczby(ilosc, 6, True) & jednostka
                    line1 = Mid(NazwaTowaru, 1, 19 - Len(ile))
                    line1 = line1.PadRight(20 - Len(ile)) & ile
                End If
                ile = FormLiczby(wartosc, 2, False)
                line2 = FormLiczby(cena, 2, False)
                line2 = line2.PadRight(20 - Len(ile)) & ile

                If line2.Length > 20 Then line2 = Mid(line2, 1, 20)

                dev.Czysc()
                WyswietlLinie(1, line1)
                dev.WyslijLinie1(line1.PadRight(20), False)
                WyswietlLinie(2, line2)
                dev.WyslijLinie2(line2)
                dev.Rozlacz()
            Else
                WypiszBlad("Brak połączenia z portem COM" & NrPortu)
            End If

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlTowar_VD1220", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                dev.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    Sub WyswietlReszte_VD1220(ByVal dev As VD1220, ByVal Reszta As Double, ByVal wartosc As Double)
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim ile As String
        Try
            dev.Rozlacz()
            ' As with the CD5240, the change path passes 300 where the item path passes 1000.
            If dev.OpenPort(NrPortu, Predkosc, Parity.None, StopBits.One, 8, 300, T_TypKonwersji.Latin2) Then
                ile = FormLiczby(wartosc, 2, False) & "zł"
                line1 = "RAZEM"
                line1 = line1.PadRight(20 - Len(ile)) & ile
                ile = FormLiczby(Reszta, 2, False) & "zł"
                line2 = "RESZTA"
                line2 = line2.PadRight(20 - Len(ile)) & ile
                dev.Czysc()
                WyswietlLinie(1, line1)
                dev.WyslijLinie1(line1, False)
                WyswietlLinie(2, line2)
                dev.WyslijLinie2(line2)
                dev.Rozlacz()

            End If
        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("WyswietlReszte_VD1220", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Try
                dev.Rozlacz()
            Catch ex2 As Exception
            End Try
        End Try
    End Sub


    Private Sub btn_ikona_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ikona.Click
        ' Sends the window to the tray; PokażFormularzToolStripMenuItem_Click reverses this.
        Me.Hide()
        NotifyIcon1.Visible = True
        Refresh()

    End Sub


    Private Sub ZakonczToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Zakoncz.Click
        ' The tray icon is hidden before exiting so it is removed from the notification area.
        NotifyIcon1.Visible = False
        System.Windows.Forms.Application.Exit()
    End Sub

    Private Sub PokażFormularzToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PokażFormularzToolStripMenuItem.Click
        Me.Show()
        NotifyIcon1.Visible = False

    End Sub

    Sub WyswietlLinie(ByVal NrLini As Byte, ByVal tekst As String)
        ' With BezOgonkow conversion the preview uses the same diacritic-free text as the device.
        If Typ_Konwersji_CD7220 = T_TypKonwersji.BezOgonkow Then tekst = KonwersjaZnakow(tekst, T_TypKonwersji.BezOgonkow, "", "ŚŹśźŁĄŻłążĆĘŃÓćęńó")
        If NrLini = 1 Then
            Me.lbl_linia1.Text = tekst
            TSMI_linia1.Text = tekst
        Else
            Me.lbl_linia2.Text = tekst
            TSMI_linia2.Text = tekst
            If Dymek > 0 Then NotifyIcon1.ShowBalloonTip(50, " Wyświetlacz", lbl_linia1.Text & vbNewLine & lbl_linia2.Text, ToolTipIcon.Info)
        End If

    End Sub

    ''' <summary>
    ''' Blocks re-entry while one file is being handled, because the watcher can raise several
    ''' events for one write.
    ''' </summary>
    Private PlikDodawany As Boolean = False 'jeżeli true to nie dodawaj kolejnego plików, bo są błędy

    ''' <summary>
    ''' Handles one watcher or timer notification. zd is 1 from Created, 2 from Changed, 3 from
    ''' Renamed and 4 from Tplik. The method returns True when the file was handled, skipped or
    ''' handed over to the polling timer, and False after a failed attempt, whose retry it has
    ''' already made.
    ''' </summary>
    Function DodajPlik(ByVal Sciezka_Do_Pliku As String, ByVal zd As Byte, Optional ByVal powtorka As Byte = 0) As Boolean
        If PlikDodawany Then
            WypiszBlad("Błąd pliku")
            Return True
        ElseIf Not File.Exists(Sciezka_Do_Pliku) Then
            Return True
        End If
        ' After the third retry the file is left for Tplik, which keeps calling DodajPlik while
        ' the file exists.
        If powtorka > 2 Then Tplik.Start()

        If powtorka > 2 Then
            Return True
        End If

        ' The flag is cleared again on both the success path and the exception path, so one failed
        ' file does not block later ones.
        PlikDodawany = True
        WypiszBlad("")

        Try
            Dim pa As String
            Dim NazwaPliku2 As String
            pa = Path.GetDirectoryName(Sciezka_Do_Pliku)
            ' The file is moved aside under a numbered name in the same directory. For example,
            ' C:\k\wysw.txt becomes C:\k\0_wysw.txt while NrDlaPliku is 0, so a new write to the
            ' original name cannot collide with the file being read.
            NazwaPliku2 = Path.Combine(pa, CStr(NrDlaPliku) & "_" & Path.GetFileName(Sciezka_Do_Pliku))
            If File.Exists(NazwaPliku2) Then File.Delete(NazwaPliku2)
            If FP.LogSerwis() Then FP.ZapiszLogApp("DodajPlik", Sciezka_Do_Pliku & " -> " & NazwaPliku2)
            Rename(Sciezka_Do_Pliku, NazwaPliku2)
            ' The counter is raised right after the rename so that a file arriving before the next
            ' call gets a different prefix.
            NrDlaPliku += 1 'na wypadek szybkiego wywołania FileSystemWatchera
            If File.Exists(NazwaPliku2) Then
                ' PobierzZPliku deletes the file itself on success; on failure the renamed copy is
                ' deleted here so it does not pile up.
                If Not PobierzZPliku(NazwaPliku2) Then
                    WypiszBlad("Podczas czytania pliku wystąpił błąd " & NazwaPliku2)
                    File.Delete(NazwaPliku2)
                End If
            End If
            PlikDodawany = False
            Return True

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("DodajPlik", ex.ToString)
            PlikDodawany = False
            ' Waits 20 ms before retrying, typically while another process still has the file
            ' open. The retry runs recursively with powtorka one higher.
            pWindows.pSleep(20)
            DodajPlik(Sciezka_Do_Pliku, zd, CByte(powtorka + 1))
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Expected layout, one value per line: port,speed,mode; name; price; line value; quantity;
    ''' unit; and an optional document total. In change mode the third line is the change and the
    ''' fourth the total.
    ''' </summary>
    Function PobierzZPliku(ByVal Sciezka_Do_Pliku As String) As Boolean 'odczytuje dane z pliku sterującego
        Try
            Dim pLen As Long = FileLen(Sciezka_Do_Pliku)
            Dim pFS As New FileStream(Sciezka_Do_Pliku, FileMode.Open)
            ' At most 500 bytes are read. The array has an upper bound of pLen, so it holds one
            ' more byte than is read, and that last element stays zero.
            If pLen > 500 Then pLen = 500
            Dim paBajty(pLen) As Byte
            pFS.Read(paBajty, 0, pLen)
            pFS.Close()
            TowNazwa = ""
            TowCena = 0
            TowRazem = 0
            Wyswiet = 0
            NrPortu = 0
            Predkosc = 0
            Dim tekst As String = BytesToChar(paBajty)
            Dim p As Byte = 0
            Dim pozycja As String
            p += 1
            ' pRozdziel takes the p-th field, counting from 1; the first line is split again on
            ' commas into port, speed and mode.
            pozycja = pRozdziel(tekst, p, vbNewLine)
            NrPortu = StrNaLng(pRozdziel(pozycja, 1, ","))
            Predkosc = StrNaLng(pRozdziel(pozycja, 2, ","))
            Wyswiet = StrNaLng(pRozdziel(pozycja, 3, ",")) 'uaktualnianie kwoty reszty

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            TowNazwa = pozycja

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            TowCena = StrNaDbl(pozycja)

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            TowRazem = StrNaDbl(pozycja)

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            TowIlosc = StrNaDbl(pozycja)

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            TowJedn = pozycja

            p += 1
            pozycja = pRozdziel(tekst, p, vbNewLine)
            ' The seventh line may be missing, in which case the document total is 0.
            If Not String.IsNullOrEmpty(pozycja) Then
                DokRazem = StrNaDbl(pozycja)
            Else
                DokRazem = 0
            End If

            ' A missing or zero speed falls back to 9600.
            If Predkosc = 0 Then Predkosc = 9600

            ' The file is deleted before the display is driven, so a display error does not cause
            ' it to be read again.
            File.Delete(Sciezka_Do_Pliku)

            lbl_param.Text = "COM " & NrPortu & " prędkość " & Predkosc & " plik " & NrDlaPliku
            ' A port of 0 is the signal to close the application; nothing is displayed.
            If NrPortu = 0 Then
                ZakonczToolStripMenuItem_Click(Nothing, Nothing)
                GoTo koniec
            End If
            If Wyswiet = 0 Then
                WyswietlTowar(TowNazwa, TowJedn, TowCena, TowRazem, TowIlosc, DokRazem)
            Else
                ' Change mode passes the third line as the change and the fourth as the total.
                WyswietlReszte(TowCena, TowRazem)
            End If
            Return True

        Catch ex As Exception
            If FP.LogSerwis Then FP.ZapiszLogApp("PobierzZPliku", ex.ToString)
            WypiszBlad("Wystąpił błąd: " & ex.Message)
            Return False
        End Try
        Exit Function
koniec:

    End Function

    ''' <summary>
    ''' Runs once, 150 ms after load. With SysTray 1 it hides the form and shows the tray icon, with
    ''' SysTray 2 it only hides the form; doing it here instead of in Load lets the form finish showing first.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        If SysTray = 1 Then
            btn_ikona_Click(Nothing, Nothing)
        ElseIf SysTray = 2 Then
            Hide()
        End If
        Timer1.Enabled = False
        Timer1.Stop()
    End Sub


    Private Sub FileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        ' Change events fire only for the watched name, compared without regard to case.
        If String.Compare(e.Name, NazwaPliku, True) = 0 Then DodajPlik(e.FullPath, 2)
    End Sub

    Private Sub FileSystemWatcher1_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Created
        ' Created relies on the watcher filter alone and does not compare names.
        DodajPlik(e.FullPath, 1)
    End Sub

    Private Sub FileSystemWatcher1_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
        ' Only a rename whose new name is the watched name is handled, so a rename to a numbered
        ' name does not re-enter DodajPlik.
        If String.Compare(e.Name, NazwaPliku, True) = 0 Then DodajPlik(e.FullPath, 3)
    End Sub


    ''' <summary>
    ''' Shows status or error text in lbl_blad; an empty string clears it.
    ''' </summary>
    Sub WypiszBlad(ByVal blad As String)
        lbl_blad.Text = blad
    End Sub

    ''' <summary>
    ''' Polling fallback started by DodajPlik after repeated failures; it stops once the control
    ''' file no longer exists.
    ''' </summary>
    Private Sub Tplik_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tplik.Tick
        If File.Exists(SciezkaPliku) Then
            DodajPlik(SciezkaPliku, 4)
        Else
            Tplik.Stop()
        End If
    End Sub

End Class
