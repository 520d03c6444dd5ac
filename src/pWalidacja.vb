' Validation and conversion helpers: null and empty tests, rounding half away from zero in Zaokr
' (used by the price, VAT and formatting functions), parsing of comma-decimal text, little-endian
' byte packing, VAT rates, margins, and building dates and times. The date parsers split their
' input field by field with pTekst.pRozdziel and assign each piece to an Integer. The SQL date
' helpers quote their output with pTekst.CudzySl.
Imports System.Math
Imports System.Convert


Public Module pWalidacja

    '   WALIDACJA: czy pusty? przyjmuje argumenty null,dbnull,""
    Public Function CzyPusty(ByVal v) As Boolean
        Dim Result As Boolean = True
        ' AndAlso stops before Len when v is Nothing or DBNull; a zero-length string counts as
        ' empty.
        If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso Len(v) <> 0 Then
            Result = False
        End If
        CzyPusty = Result
    End Function

    '   WALIDACJA: wartość NULL zastępym cjstościa lub zerem
    Public Function n_z(ByVal v, Optional a = Nothing)
        ' Only DBNull is replaced; Nothing passes through unchanged.
        Return IIf(IsDBNull(v), a, v)
    End Function

    '   PODAJE WARTOŚĆ NIE PUSTĄ.
    Public Function nPusty(ByVal v As String, Optional a As String = "")
        ' Visual Basic treats Nothing as equal to "", so a Nothing v also returns a.
        Return IIf(v = "", a, v)
    End Function

    '   ZAOKRĄGLANIE
    Public Function Zaokr(ByVal liczba As Double, ByVal Miejsce As Integer) As Double
        ' Rounds the magnitude half up and then restores the sign, so -2.5 to 0 places gives -3.
        ' The small excess over 0.5 absorbs binary error: 2.675 * 100 = 267.49999999999997 still
        ' becomes 268, giving 2.68.
        Return Math.Sign(liczba) * Int(Math.Abs(liczba) * 10 ^ Miejsce + 0.50000000005) / 10 ^ Miejsce
    End Function


    ''' <summary>
    ''' Konwertuje string (z przecinkiem) do liczby double
    ''' </summary>
    Public Function StrNaDbl(ByVal LiczbaTekst As String) As Double
        Dim ret As Double
        ' A String parameter cannot hold DBNull, so this only catches "" or Nothing, which give 0.
        If n_z(LiczbaTekst, "") = "" Then
            ret = 0
        Else
            ' Dots become commas before IsNumeric and CDbl, which follow the current culture, so
            ' "12.5" gives 12.5 where comma is the decimal separator. Text that is still not
            ' numeric gives 0.
            LiczbaTekst = Replace(LiczbaTekst, ".", ",")
            If Not IsNumeric(LiczbaTekst) Then
                ret = 0
            Else
                ret = CDbl(LiczbaTekst)
            End If
        End If
        Return ret
    End Function

    Public Function StrNaLng(ByVal LiczbaTekst As String) As Long
        Dim ret As Long
        If n_z(LiczbaTekst, "") = "" Then
            ' Nothing for a Long is 0, so empty or non-numeric text yields 0.
            ret = Nothing
        Else
            LiczbaTekst = Replace(LiczbaTekst, ".", ",")
            If Not IsNumeric(LiczbaTekst) Then
                ret = Nothing
            Else
                ' CLng rounds halves to even: "2,5" gives 2 and "3,5" gives 4 under a comma
                ' culture.
                ret = CLng(LiczbaTekst)
            End If
        End If
        Return ret
    End Function
    'Ile sekund od 00:00
    Public Function IleSekund() As Long
        Dim x As Date = Now()
        ' Seconds since local midnight, from 0 to 86399.
        Return x.Second + x.Minute * 60 + x.Hour * 3600
    End Function

    ''' <summary>
    ''' Konwersja liczb do stringu z przeliczaniem na cały system.
    ''' </summary>
    Public Function pKonwersjaLiczby(ByVal Liczba As String, ByVal TypPrzed As Byte, ByVal TypPo As Byte) As String
        Dim v As Integer
        Select Case TypPrzed
            Case 2, 8, 10, 16
                ' Any other TypPrzed reads Liczba as decimal text, and the value must fit in an
                ' Integer.
                v = System.Convert.ToInt32(Liczba, TypPrzed)
            Case Else
                v = CLng(Liczba)
        End Select
        Select Case TypPo
            Case 2, 8, 10, 16
                ' Hex output uses lowercase letters: ("255", 10, 16) gives "ff" and ("FF", 16, 2)
                ' gives "11111111".
                pKonwersjaLiczby = System.Convert.ToString(v, TypPo)
            Case Else
                pKonwersjaLiczby = v.ToString
        End Select
    End Function

    '   WYLICZ CENY NETTO Z BRUTTO
    Public Function PodajCeneNetto(ByVal CenaBrutto As Double, ByVal Vat As Double, Optional ByVal PoPrzecinku As Byte = 2) As Double
        ' A non-positive price gives 0 and a non-positive rate only rounds; (123, 23) gives 123 /
        ' 1.23 = 100.
        If CenaBrutto <= 0 Then
            PodajCeneNetto = 0
        ElseIf Vat <= 0 Then
            PodajCeneNetto = Zaokr(CenaBrutto, PoPrzecinku)
        Else
            PodajCeneNetto = Zaokr(CenaBrutto / (1 + Vat / 100), PoPrzecinku)
        End If
    End Function

    '   WYLICZ CENY BRUTTO Z NETTO
    Public Function PodajCeneBrutto(ByVal CenaNetto As Double, ByVal Vat As Double, Optional ByVal PoPrzecinku As Byte = 2) As Double
        If CenaNetto <= 0 Then
            PodajCeneBrutto = 0
        ElseIf Vat <= 0 Then
            PodajCeneBrutto = Zaokr(CenaNetto, PoPrzecinku)
        Else
            ' (100, 23) gives 100 * 1.23 = 123.
            PodajCeneBrutto = Zaokr(CenaNetto * (1 + Vat / 100), PoPrzecinku)
        End If
    End Function

    '   WYLICZ JAKI JEST VAT PRZY WPROWADZANIU CEN z/v w NIELICZENIU VATU
    Public Function OszacujVat(ByVal CenaNetto As Double, ByVal CenaBrutto As Double) As Double
        '   NIE MA VATU
        If CenaNetto <= 0 Or CenaBrutto <= 0 Then
            OszacujVat = 0
        ElseIf CenaNetto = CenaBrutto Then
            OszacujVat = 0
        Else
            ' (100, 123) gives 23; a gross price below the net price gives a negative rate, so
            ' (100, 90) gives -10.
            OszacujVat = Zaokr((CenaBrutto / CenaNetto - 1) * 100, 2)
        End If
    End Function

    ' Zamiana liczby.byte[] na liczbę
    ' Max 2 bajty
    ' Uwaga: żeby wszystko działało przekonwertuj na: object v=IntZBytes(a)
    Public Function IntZBytes(ByVal b As Byte()) As Integer
        If b Is Nothing Then Return Nothing
        If b.Length < 2 Then Return b(0)
        ' Little-endian: {&H34, &H12} gives &H1234 = 4660. Bytes past the second are ignored, and
        ' an empty array throws at b(0).
        Return b(0) + b(1) * 256
    End Function

    ''' <summary>
    ''' Zamiana liczby typu byte[] na Long
    ''' </summary>
    ''' <remarks>Uwaga: W Cs.db trzeba przekonwertować na object v=LongZBytes(a)</remarks>
    Public Function LongZBytes(ByVal b As Byte()) As Long
        '   Maksymalna długość: 2^24
        Dim _s As Long, _x As Long
        If b Is Nothing Then Return Nothing
        _s = 1
        _x = 0
        ' Reads at most the first four bytes, low byte first, so {1, 0, 1} gives 1 + 65536 =
        ' 65537. An empty array gives 0.
        For i = 0 To Min(b.Length - 1, 3)
            _x += b(i) * _s
            _s *= 256
        Next
        Return _x
    End Function

    ''' <summary>
    ''' Zamiana liczby jako Long na określoną ilość bajtów (Little Endian)
    ''' </summary>
    ''' <param name="Liczba">Liczba do konwersji</param>
    ''' <param name="rozmiar">rozmiar w bajtach</param>
    Public Function LiczbaZBytes(ByVal Liczba As Long, ByVal rozmiar As Byte) As Byte()
        Dim ret(rozmiar - 1) As Byte
        Dim pot As Long = 1
        For i = 1 To (rozmiar - 1)
            pot *= 256
        Next
        For i = rozmiar - 1 To 0 Step -1
            ' Bytes are filled from the most significant end, and Liczba must lie in 0 to
            ' 256^rozmiar - 1 or CByte overflows. (65537, 3) gives {1, 0, 1}, the reverse of
            ' LongZBytes.
            ret(i) = CByte(Liczba \ pot)
            Liczba -= ret(i) * pot
            pot /= 256
        Next
        Return ret
    End Function

    '   Stawki VAT
    Public Function StVAT(ByVal idStawki As Byte) As Double
        ' Ids outside 1–11 fall out of the Select and return 0.
        Select Case idStawki
            Case 1
                Return 22
            Case 2
                Return 17
            Case 3
                Return 7
            Case 4, 5, 6    '5, 0 zwolniony, 6 n.dot.
                Return 0
            Case 7
                Return 3
            Case 8
                Return 12
            Case 9
                Return 5
            Case 10
                Return 16
            Case 11
                Return 17.5

        End Select
    End Function

    '   WYLICZ MARŻĘ NA PODSTAWIE:
    Public Function WyliczMarze(ByVal ce_zn As Double, ByVal ce_sn As Double) As Double
        ' Margin as a fraction of the selling price: (80, 100) gives 0.2. A zero ce_sn gives
        ' Infinity or NaN, not an exception.
        Return (ce_sn - ce_zn) / ce_sn
    End Function

    '   WYLICZ CENĘ NA PODSTAWIE MARZY
    Public Function WyliczSn(ByVal ce_zn As Double, ByVal marza As Double) As Double
        ' Capping at 0.9999 keeps the divisor positive: (80, 0.2) gives 100, and any marza of 1 or
        ' more gives 800000.
        If marza >= 1 Then marza = 0.9999
        ' marza = (ce_sn-ce_zn)/ce_sn
        Return ce_zn / (1 - marza)
    End Function

    Public Function IleMiliSek(ByVal d As Date) As Double
        '   Dla daty 00:00 przyjmuje 0
        Return 0 + d.Second + d.Minute * 60 + d.Hour * 3600 + d.Millisecond / 1000
    End Function

    Public Function LiczbaStr(ByVal liczba As Double) As String
        ' ToString follows the current culture, so a comma decimal separator is turned into a dot.
        Return liczba.ToString.Replace(",", ".")
    End Function

    '   SQL Data
    Public Function DataSQL(ByVal d) As String
        DataSQL = "NULL"
        ' Nothing, DBNull and anything IsDate rejects give the unquoted text NULL.
        If Not (d Is Nothing OrElse IsDBNull(d)) AndAlso IsDate(d) Then
            DataSQL = CudzySl(Format(CDate(d), "yyyy-MM-dd"), "'")
        End If
    End Function

    Public Function DateTimeZTekstu(ByVal data As String, Optional ByVal Separatory As String = "- :", Optional ByVal FormatDaty As String = "RMDGMS") As DateTime
        Dim _r, _m, _d, _g, _min, _s As Integer
        Dim cos As String
        Dim czesc As String
        FormatDaty = FormatDaty.ToUpper
        ' y - rok,  m - miesiąc, d - dzień, g-godzina, i-minuta, s-sekunda

        cos = pRozdziel(data, 1, Mid(Separatory, 2, 1))                 '   CZĘŚĆ DATY
        For i = 1 To 3
            czesc = pRozdziel(cos, i, Mid(Separatory, 1, 1))
            ' Letters 1–3 of FormatDaty order the date fields and letters 4–6 order the time
            ' fields, so M means month in the first half and minute in the second.
            Select Case Mid(FormatDaty, i, 1)
                Case "R"
                    ' The conversion to Integer is implicit, so an empty or non-numeric part
                    ' throws, and a field left at 0 makes the DateTime constructor throw.
                    _r = czesc
                Case "M"
                    _m = czesc
                Case "D"
                    _d = czesc
            End Select
        Next

        cos = pRozdziel(data, 2, Mid(Separatory, 2, 1))                 '   CZĘŚĆ GODZIN
        For i = 1 To 3
            czesc = pRozdziel(cos, i, Mid(Separatory, 3, 1))
            Select Case Mid(FormatDaty, i + 3, 1)
                Case "G"
                    _g = czesc
                Case "M"
                    _min = czesc
                Case "S"
                    _s = czesc
            End Select
        Next
        Return New DateTime(_r, _m, _d, _g, _min, _s)

    End Function
    '   KONWERTOWANIE DATY Z NP yyyyMMdd na dd-MM-yyyy
    '   Części separowane separatorem, zadeklatarowane w FormatDaty
    Public Function DataZTekstu(ByVal data As String, Optional ByVal Separator As String = "-", Optional ByVal FormatDaty As String = "RMD") As DateTime
        Dim _r, _m, _d As Integer
        Dim cos As String
        FormatDaty = FormatDaty.ToUpper

        For i = 1 To 3
            cos = pRozdziel(data, i, Separator)
            Select Case Mid(FormatDaty, i, 1)
                Case "R"
                    _r = cos
                Case "M"
                    _m = cos
                Case "D"
                    _d = cos
            End Select
        Next
        Return New DateTime(_r, _m, _d)
    End Function

    Public Function CzasZTekstu(ByVal data As String, Optional ByVal Separator As String = "-", Optional ByVal FormatDaty As String = "GMS") As DateTime
        Dim _g, _m, _s As Integer
        Dim cos As String
        FormatDaty = FormatDaty.ToUpper

        For i = 1 To 3
            cos = pRozdziel(data, i, Separator)
            Select Case Mid(FormatDaty, i, 1)
                Case "G"
                    _g = cos
                Case "M"
                    _m = cos
                Case "S"
                    _s = cos
            End Select
        Next
        ' The time is placed on the DateTime minimum date.
        Return New DateTime(1, 1, 1, _g, _m, _s)
    End Function

    Public Function DataStr(ByVal d) As String
        DataStr = "NULL"
        If Not (d Is Nothing OrElse IsDBNull(d)) AndAlso IsDate(d) Then
            ' Like DataSQL, but with the compact yyyyMMdd digits.
            DataStr = CudzySl(Format(CDate(d), "yyyyMMdd"), "'")
        End If
    End Function
End Module
