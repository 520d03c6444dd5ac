Public Module zzDodatki

    Public Function NaLiczbe(ByVal LiczbaStr As String) As String
        NaLiczbe = Replace(LiczbaStr, ",", ".")
    End Function
    Public Function TekstNaLiczbe(ByVal str As String)
        '   Kurde mało eleganckie niestety
        Dim ret As String = ""
        Dim zn As Integer
        For i = 1 To str.Length
            zn = Asc(Mid(str, i, 1))
            If zn >= 32 Then
                Select Case zn
                    Case 48 To 57
                    Case 44, 46
                        zn = 46
                        If InStr(ret, ".") > 0 Then zn = 0
                    Case Else
                        zn = 0
                End Select
            End If
            If zn > 32 Then
                ret &= Chr(zn)
            End If
        Next
        If str <> "" Then
            Return ret
        Else
            Return 0
        End If

    End Function

    Public Function ValidacjaLuhn(ByVal numer As String) As Boolean
        '   Biorę numer
        '   Cyfry od prawej
        '   Co druga cyfra mnożona przez dwa
        '       jeśli liczba jest dwucyfrowa to odejmowane jest 9, co daje sumę cyfr.
        '   Wszystko musi być podzielne przez 10
        Dim suma As Integer = 0 'przechowuje sumę obliczeń powstałych w wyniku działania algorytmu
        Dim czerwone As Boolean = (numer.Length Mod 2 = 0) 'zawiera informacje czy mnożyć aktualną cyfrę przez 2 czy nie
        Dim cyfra As Integer = 0 'liczba musi być przechowywana. Inicjalizacja zabezpiecza przed kompilatorem.

        For Each lit In numer
            cyfra = Integer.Parse(lit)

            If czerwone Then
                cyfra = cyfra * 2
                'suma cyfr (dla 9* 11..18 -> 2..9)
                If cyfra > 9 Then
                    cyfra = (cyfra - 9)
                End If
            End If

            'sumowanie w locie
            suma = suma + cyfra

            czerwone = Not czerwone
        Next

        Return ((suma Mod 10) = 0)
    End Function

End Module
