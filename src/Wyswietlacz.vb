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
