Option Explicit On
Option Strict On

Imports System.IO.Ports

Public Class WyswietlaczElzab
  Inherits SerialPort
  Private TypKonwersji As pTekst.T_TypKonwersji

  ''' <summary>
  ''' Any failure while setting up or opening the port, such as a busy or missing port, is caught
  ''' and reported as False rather than thrown. A port number of 3 gives "COM3".
  ''' </summary>
  Public Function OpenPort(ByVal NrPortu As Byte, _
                           ByVal predkosc As Integer, _
                           ByVal parzystosc As Parity, _
                           ByVal bitStopu As StopBits, _
                           ByVal BityDanych As Integer) As Boolean
    Try
      Me.BaudRate = predkosc
      Me.DataBits = BityDanych
      Me.Parity = parzystosc
      Me.StopBits = bitStopu
      Me.PortName = "COM" & NrPortu
      Me.ReadTimeout = 100
      Me.DtrEnable = True
      Me.RtsEnable = True
      Me.Encoding = System.Text.Encoding.Default
      ' Always Latin2 for this display, whatever the caller wants; VD1220 takes the conversion
      ' type as a parameter instead.
      Me.TypKonwersji = pTekst.T_TypKonwersji.Latin2
      Me.Open()
      Return Me.IsOpen()
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub Rozlacz()
    If (Me.IsOpen()) Then Me.Close()
  End Sub

  Public Sub Czysc()
    If (Me.IsOpen()) Then Me.Write(ChrW(12))
  End Sub


  Public Function WyslijLinie(ByVal str As String, ByVal LiniaPierwsza As Boolean) As Boolean
    If Not (Me.IsOpen()) Then Return False
    Dim tekst As String = str
    ' Text longer than 20 characters is cut to its first 20, and shorter text is sent unchanged.
    If tekst.Length > 20 Then tekst = Mid(tekst, 1, 20)
    If LiniaPierwsza Then
      Me.Write(ChrW(25) & pTekst.KonwersjaZnakow(tekst, TypKonwersji, "", "ŚŹśźŁĄŻłążĆĘŃÓćęńó") & Chr(10))
    Else
      Me.Write(ChrW(12) & pTekst.KonwersjaZnakow(tekst, TypKonwersji, "", "ŚŹśźŁĄŻłążĆĘŃÓćęńó") & Chr(10))
    End If
    Return True
  End Function
End Class

Public Class VD1220
  Inherits SerialPort
  Private TypKonwersji As pTekst.T_TypKonwersji

  Public Function OpenPort(ByVal NrPortu As Byte, _
                           ByVal predkosc As Integer, _
                           ByVal parzystosc As Parity, _
                           ByVal bitStopu As StopBits, _
                            ByVal BityDanych As Integer, _
                            ByVal czasOdczytu As Integer, _
                           ByVal Typ_Konwersji As pTekst.T_TypKonwersji) As Boolean
    Try
      Me.BaudRate = predkosc
      Me.DataBits = BityDanych
      Me.Parity = parzystosc
      Me.StopBits = bitStopu
      Me.PortName = "COM" & NrPortu
      Me.ReadTimeout = czasOdczytu
      Me.WriteTimeout = czasOdczytu

      Me.DtrEnable = False
      Me.RtsEnable = False
      Me.Encoding = System.Text.Encoding.Default
      Me.TypKonwersji = Typ_Konwersji
      Me.Open()
      ' Must come after Open, because Inicjalizuj writes nothing while the port is closed.
      Me.Inicjalizuj()
      Return Me.IsOpen()
    Catch ex As Exception
      Return False
    End Try
  End Function
  Public Sub Rozlacz()
    If (Me.IsOpen()) Then Me.Close()
  End Sub
  ''' <summary>
  ''' The text must hold at least 20 characters, or 60 when przewijaj is True. Substring throws on
  ''' anything shorter.
  ''' </summary>
  Public Function WyslijLinie1(ByVal str As String, ByVal przewijaj As Boolean) As Boolean
    If Not (Me.IsOpen()) Then Return False
    If Not przewijaj Then
      str = str.Substring(0, 20)
    Else
      str = str.Substring(0, 60)
    End If
    Dim Writetext As String = Chr(27) + "U" + ZnakiPolskie(str) + Chr(13)

    Me.Write(Writetext)
    Return True
  End Function
  Public Function WyslijLinie2(ByVal str As String) As Boolean
    If Not (Me.IsOpen()) Then Return False
    ' The text must hold at least 20 characters, or Substring throws.
    str = str.Substring(0, 20)
    Dim WriteText As String = Chr(27) + "D" + ZnakiPolskie(str) + Chr(13)
    Me.Write(WriteText)

    Return True
  End Function
  Public Sub Czysc()
    If (Me.IsOpen()) Then
      Me.Write(ChrW(12))
      Me.Write(ChrW(11))
      System.Threading.Thread.Sleep(25)
    End If
  End Sub
  Public Sub Inicjalizuj()
    If (Me.IsOpen()) Then Me.Write(Chr(27) + "@")
  End Sub
  Public Function ZnakiPolskie(ByVal wyrazy As String) As String
    Return pTekst.KonwersjaZnakow(wyrazy, TypKonwersji, "", "ŚŹśźŁĄŻłążĆĘŃÓćęńó")
  End Function
End Class

''' <summary>
''' PT CD7220, 2 x 20. It speaks the CD5220 command set: ESC @ initialise (sent by OpenPort),
''' 0x0C clear and 0x0B cursor home (Czysc), ESC Q A text CR upper line, ESC Q D text CR upper line
''' scrolling, ESC Q B text CR lower line. Opening, initialising, clearing and the character
''' conversion are VD1220's; only the two line commands differ.
''' </summary>
Public Class cd7220
  Inherits VD1220

  Public Shadows Function WyslijLinie1(ByVal str As String, ByVal przewijaj As Boolean) As Boolean
    If Not (Me.IsOpen()) Then Return False
    Me.Write(Chr(27) + "Q" + If(przewijaj, "D", "A") + ZnakiPolskie(str) + Chr(13))
    Return True
  End Function

  Public Shadows Function WyslijLinie2(ByVal str As String) As Boolean
    If Not (Me.IsOpen()) Then Return False
    Me.Write(Chr(27) + "QB" + ZnakiPolskie(str) + Chr(13))
    Return True
  End Function
End Class

''' <summary>
''' Aclas CD 5240, 2 x 20, speaks the same CD5220 command set as cd7220.
''' </summary>
Public Class AclassCD5240
  Inherits cd7220
End Class

''' <summary>
''' Aclas CD 8, 2 x 16. Opens and clears (0x0C) as WyswietlaczElzab does. WyslijLinie clears, then
''' sends both lines as one 32-character text, which the display wraps at column 16.
''' </summary>
Public Class AclasCD8
  Inherits WyswietlaczElzab

  Public Overloads Function WyslijLinie(ByVal str As String) As Boolean
    If Not (Me.IsOpen()) Then Return False
    Me.Czysc()
    Me.Write(str)
    Return True
  End Function
End Class

''' <summary>
''' Posnet POS, 4 x 20, in two layouts chosen by Wariant2. Each line is sent as ESC/POS's US $ x y,
''' which moves the cursor to column x of line y, then the text padded to 20.
''' </summary>
Public Class PosnetPOS
  Inherits SerialPort
  Private ReadOnly _Wariant2 As Boolean

  Public Sub New(ByVal Wariant2 As Boolean)
    _Wariant2 = Wariant2
  End Sub

  Public ReadOnly Property Wariant2() As Boolean
    Get
      Return _Wariant2
    End Get
  End Property

  ''' <summary>
  ''' The port keeps SerialPort's own 8 data bits, no parity and one stop bit.
  ''' </summary>
  Public Function OpenPort(ByVal NrPortu As Byte, ByVal predkosc As Integer) As Boolean
    Try
      Me.BaudRate = predkosc
      Me.PortName = "COM" & NrPortu
      Me.Encoding = System.Text.Encoding.Default
      Me.Open()
      Return Me.IsOpen()
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub Rozlacz()
    If (Me.IsOpen()) Then Me.Close()
  End Sub

  Public Function WyslijLinie(ByVal str As String, ByVal NrLinii As Integer) As Boolean
    If Not (Me.IsOpen()) Then Return False
    Me.Write(ChrW(31) & "$" & ChrW(1) & ChrW(NrLinii) & str.PadRight(20))
    Return True
  End Function
End Class
