' String helpers: quoting, cutting text before or after a marker, counting and splitting on a
' separator, character/byte round trips, repetition, remapping Polish diacritics through per-type
' tables, regex matching and number formatting. pRozdziel is the shared field splitter, used here
' by pSrednik and by the date parsers in pWalidacja. FormLiczby rounds with pWalidacja.Zaokr
' before it formats.
Imports System.Text.RegularExpressions
Imports System.Text

'   Funkcje Dodatkowe
Public Module pTekst
    '   DZIAŁANIA NA TEKŚCIE
    Public Enum T_TypKonwersji
        BezOgonkow = 1
        Mazowia = 2
        Latin2 = 3
        ISOLatin2 = 4
        IMB = 5
        Cd7200 = 20
        DSP5xx = 21
        DSP8xx = 22
        Dib_K255 = 23
        Inna = 255
    End Enum

    '   Cudzysłowy. Domyślnie cudzysłów, można wprowadzić inny znak
    Public Function CudzySl(ByVal str As String, Optional ByVal znak As String = "") As String
        ' An empty znak falls back to the double quote; CudzySl("x", "'") gives 'x'.
        If znak = "" Then znak = Chr(34)
        CudzySl = znak & str & znak
    End Function
    '   Wytnij wyraz do wybranego znaku
    Public Function WytnijDoZnaku(ByVal nazwa As String, ByVal Do_znaku As String) As String
        Dim dsz As Integer
        Dim pozycja As Integer
        WytnijDoZnaku = ""
        dsz = Len(Do_znaku)
        ' Tries every start where the marker still fits and returns the text before the first
        ' match: ("ab;cd", ";") gives "ab". No match gives "".
        For pozycja = 1 To Len(nazwa) - dsz + 1
            If Mid(nazwa, pozycja, dsz) = Do_znaku Then
                WytnijDoZnaku = Mid(nazwa, 1, pozycja - 1)
                Exit For
            End If
        Next pozycja
    End Function

    '   Wytnij wyraz od znaku
    Public Function WytnijOdZnaku(ByVal nazwa As String, ByVal Od_Znaku As String) As String
        Dim dsz As Integer
        Dim pozycja As Integer
        WytnijOdZnaku = ""
        dsz = Len(Od_Znaku)
        ' Returns the text after the first match: ("ab;cd", ";") gives "cd". A missing marker
        ' gives "".
        For pozycja = 1 To Len(nazwa) - dsz
            If Mid(nazwa, pozycja, dsz) = Od_Znaku Then
                WytnijOdZnaku = Mid(nazwa, pozycja + dsz)
                Exit For
            End If
        Next pozycja
    End Function

    '   IlośćwWyrazie>>IleZnakow>>Zlicza ile znaków Znak występują we frazie Tekst
    Public Function pIleZnakowWwyrazie(ByVal Wyraz As String, ByVal Znak As String) As Integer
        Dim ile As Integer
        Dim i As Integer

        ile = 0
        i = 0
        Try
            Do
                '   Wyrażenie zwraca 0 gdy nie znajduje danego
                i = InStr(i + 1, Wyraz, Znak, CompareMethod.Binary)
                ile = ile + 1
            Loop Until i <= 0   ' i = 0 - nie było więcej, i>0 - wystapiło jeszcze 
            pIleZnakowWwyrazie = ile - 1
        Catch
            pIleZnakowWwyrazie = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the 1-based ktory-th field of a semicolon-separated string.
    ''' </summary>
    Public Function pSrednik(ByVal Wyraz As String, ByVal ktory As Byte) As String
        pSrednik = pRozdziel(Wyraz, ktory, ";")
    End Function

    '   rozdziela wyraz w oparciu o znak
    Public Function pRozdziel(ByVal Wyraz As String, ByVal ktory As Byte, ByVal znak As String) As String
        Dim ile As Integer
        Dim i As Integer
        Dim po As Integer
        Dim przes As Integer
        pRozdziel = ""
        ' ktory 0 returns "" at once; a field number past the last field ends the loop with "".
        If ktory <> 0 Then
            ile = 0
            i = 0
            po = 1
            przes = 0
            Try
                Do
                    i = InStr(i + 1, Wyraz, znak, CompareMethod.Binary)
                    ile = ile + 1
                    ' Example "a;b;c" with field 2: the first hit at 2 sets po to 3, and the
                    ' second hit at 4 gives Mid(3, 1) = "b". With no further hit, the field runs
                    ' to the end of the text.
                    If ile = ktory Then
                        ' po points one past the separator's first character, so for longer
                        ' separators przes skips the remaining Len - 1 characters; the first field
                        ' needs no skip.
                        przes = IIf(ile > 1, Len(znak) - 1, 0)
                        If i > 0 Then
                            pRozdziel = Mid(Wyraz, po + przes, i - po - przes)
                        Else
                            pRozdziel = Mid(Wyraz, po + przes)
                        End If
                        Exit Do
                    End If
                    po = i + 1                                            '   do odpowiedniego miejsca 
                Loop While (i > 0) And (ile < ktory)   ' i = 0 - nie było więcej, i>0 - wystapiło jeszcze 
            Catch ex As Exception
            End Try
        End If
    End Function

    Public Function pUsunZnakZTekstu(ByVal TekstPszeszukiwany As String, ByVal NiePozadanyZnak As String) As String
        Return Replace(TekstPszeszukiwany, NiePozadanyZnak, "")
    End Function

    '   ZWRACAJĄCE LICZBA - BYTE
    Function CharToBytes(ByVal str As String) As Byte()
        Dim ip As Integer, iK As Integer = Len(str) - 1
        Dim bytB(iK) As Byte
        For ip = 0 To iK
            ' Asc maps through the current ANSI code page; an empty str gives an empty array
            ' because iK is -1.
            bytB(ip) = Asc(Mid(str, ip + 1, 1))
        Next ip
        Return bytB
    End Function
    Function BytesToChar(ByVal bstr As Byte()) As String
        Dim ip As Integer, iK As Integer = bstr.Length - 1
        BytesToChar = ""
        For ip = 0 To iK
            ' Chr uses the same ANSI code page that Asc uses in CharToBytes.
            BytesToChar &= Chr(bstr(ip))
        Next ip
    End Function

    ''' <summary>
    ''' Powtórzenie występowania frazy X razy
    ''' </summary>
    Public Function PowtorzNrazy(ByVal Wyraz As String, ByVal n As Integer) As String
        Dim ret As String = ""
        Dim i As Integer
        ' n of zero or less gives ""; ("ab", 3) gives "ababab".
        For i = 1 To n
            ret &= Wyraz
        Next
        Return ret
    End Function


    '   Konwersja na tablicę bajtów
    Public Function KonwersjaZnakowB(ByVal Tekst As String, ByVal typKonwersji As T_TypKonwersji) As Byte()
        Select Case typKonwersji
            Case T_TypKonwersji.Latin2
                Return Encoding.GetEncoding(852).GetBytes(Tekst)
            Case T_TypKonwersji.ISOLatin2
                Return Encoding.GetEncoding("iso-8859-2").GetBytes(Tekst)
            Case T_TypKonwersji.BezOgonkow
                ' Encoding.ASCII writes "?" for each non-ASCII character, whereas KonwersjaZnakow
                ' with BezOgonkow keeps the base letter.
                Return Encoding.ASCII.GetBytes(Tekst)
            Case Else
                Throw New System.NotImplementedException("Nieobsłużone kodowanie znaków")
        End Select

    End Function

    '   Konwertowanie po kodowania
    Public Function KonwersjaZnakow(ByVal WyrazPrzed As String, ByVal typKonwersji As T_TypKonwersji, Optional ByVal Konwersja As String = "" _
                                    , Optional ByVal polskie As String = "ŚŹśźŁĄŻłążĆĘŃÓćęńó") As String
        ' Null and empty input both give String.Empty.
        If String.IsNullOrEmpty(WyrazPrzed) Then Return String.Empty
        Dim konw_po As String                           '   konwersja na
        Dim konw_z As String                            '   konwersja z
        Dim i As Integer
        '   NOWE KOSNWERSJE
        Select Case typKonwersji
            Case T_TypKonwersji.BezOgonkow
                konw_z = "SZszLAZlazCENOceno"
            Case T_TypKonwersji.Mazowia
                ' An empty table makes the replacement loop run zero times, so Mazowia and IMB
                ' return the text unchanged.
                konw_z = ""
            Case T_TypKonwersji.Latin2
                konw_z = "—Ť" & ChrW(152) & "«ť¤˝" & ChrW(136) & "ĄľŹ¨ăŕ†©ä˘"
            Case T_TypKonwersji.ISOLatin2
                konw_z = "¦¬¶ĽŁˇŻł±żĆĘŃÓćęńó"
            Case T_TypKonwersji.IMB
                konw_z = ""
            Case T_TypKonwersji.Cd7200
                konw_z = "—Ť—Ť" & ChrW(136) & "Ą¦" & ChrW(136) & "Ą¦†©äŕ†©äŕ"
            Case T_TypKonwersji.DSP5xx
                konw_z = "{}{}]@|]@|[\^_[\^_"
            Case T_TypKonwersji.DSP8xx
                konw_z = "')|~$!(^[}""#%&\]_{"
            Case T_TypKonwersji.Dib_K255
                '   Ś Ź  ś  ź  Ł  ą  ł  ł  ż  Ć  Ę  ć  ę ń  ó
                konw_z = "—Ť" & ChrW(152) & "«ť¤˝" & ChrW(136) & "ĄľŹ¨ăŕ†©ä˘"
            Case T_TypKonwersji.Inna
                ' For Inna the caller's Konwersja string is matched position by position against
                ' polskie.
                konw_z = Konwersja
            Case Else
                Return WyrazPrzed
        End Select
        '   WŁAŚCIWE SZUKANIE
        Dim WyrazPo As String = WyrazPrzed  '  kolejne iteracje
        konw_po = polskie                   '   polskie znaki
        ' Each character of polskie is replaced everywhere by the character at the same position
        ' in konw_z, up to the length of the shorter string; with BezOgonkow "Łódź" becomes
        ' "Lodz".
        For i = 1 To IIf(Len(konw_po) > Len(konw_z), Len(konw_z), Len(konw_po))
            WyrazPo = Replace(WyrazPo, Mid(konw_po, i, 1), Mid(konw_z, i, 1))
        Next
        Return WyrazPo
    End Function


    '   REGULAR EXPRESSION. Służy do sprawdzania czy łańcuch jest zgodny ze wzorcem maski
    Public Function vbLike(ByVal Wyraz As String, ByVal WzorWyrazeniaRegularnego As String) As Boolean
        '   UWAGA. Jak chcecie sprawdzać całą treść za pomocą Like, to musi być ^(...)$
        Dim Slownik As New Regex(WzorWyrazeniaRegularnego)
        ' IsMatch succeeds on a match anywhere in the text unless the pattern is anchored; an
        ' invalid pattern throws ArgumentException when the Regex is built.
        Return Slownik.IsMatch(Wyraz)
    End Function


    '   FORMATOWANIE LICZBY
    Public Function FormLiczby(ByVal liczba As Double, ByVal iloscMiejsc As Byte, Optional ByVal ObetnijZera As Boolean = False) As String
        ' Rounds with Zaokr, then pads to iloscMiejsc decimals with "0", or drops trailing zeros
        ' with "#" when ObetnijZera is set. (2.5, 2) gives "2.50" or "2.5", with the decimal
        ' separator of the current culture.
        FormLiczby = Format(pWalidacja.Zaokr(liczba, iloscMiejsc), "#0." & New String(IIf(ObetnijZera, "#", "0"), iloscMiejsc))
    End Function


End Module
