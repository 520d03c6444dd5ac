' Path and file helpers built on System.IO and the legacy VB file functions: joining a folder with
' a name, splitting paths, creating folders, testing existence, listing files by mask and writing
' text. KatalogPlusNazwa and FindFiles add the platform separator only when the folder lacks one.
' Most calls let framework exceptions reach the caller, but ZapiszDoPliku turns every failure into
' False.
Imports System.IO

Public Module pPliki

    '   ŁĄCZENIE ŚCIEŻKI Z KATALOGAMI I NAZWĘ PLIKU
    '   ze sprawdzeniem czy katalog już jest zakończony separatorem katalogów (Path.DirectorySeparatorChar)
    Public Function KatalogPlusNazwa(ByVal Katalog As String, ByVal Nazwa As String) As String
        Dim result As String = Katalog
        ' Katalog must not be empty, because Mid with start 0 throws; "C:\dane" and "C:\dane\"
        ' both give "C:\dane\a.txt" for "a.txt".
        If Mid(result, Len(result), 1) <> Path.DirectorySeparatorChar Then result &= Path.DirectorySeparatorChar
        result &= Nazwa
        Return result
    End Function

    '   POBIERANIE KATALOGU ZE ŚCIEŻKI (STRUKTURA KATALOGÓW)
    Public Function bKatalog(ByVal Sciezka As String) As String
        Return Path.GetDirectoryName(Sciezka)
    End Function

    '   POBIERANIE NAZWY PLIKU ZE ŚCIEŻKI
    Public Function bNazwaPliku(ByVal Sciezka As String, Optional ByVal ZRozszerzeniem As Boolean = True) As String
        Dim cos As String
        If ZRozszerzeniem = True Then
            cos = Path.GetFileName(Sciezka)
        Else
            cos = Path.GetFileNameWithoutExtension(Sciezka)
        End If
        Return cos
    End Function

    '   TWORZENIE KATALOGU. Zwraca True jeśli udało się wskazany katalog utworzyć.
    Public Function bTworzKatalog(ByVal Sciezka As String) As Boolean
        ' CreateDirectory also builds any missing parents and does nothing when the folder already
        ' exists; its exceptions for bad paths or denied access are not caught.
        Directory.CreateDirectory(Sciezka)
        Return Directory.Exists(Sciezka)
    End Function

    '   ROZSZERZENIE PLIKU
    Public Function bRozszerzeniePliku(ByVal Sciezka As String) As String
        Return Path.GetExtension(Sciezka)
    End Function

    '   CZY PLIK ISTNIEJE?
    Public Function bCzyPlikIstnieje(ByVal Sciezka As String) As Byte
        ' Returns 0 when the file exists and 1 when it does not.
        bCzyPlikIstnieje = 0
        If System.IO.File.Exists(Sciezka) = False Then
            bCzyPlikIstnieje = 1
        End If
    End Function

    '   Pobiera pliki z folderu
    Public Function FindFiles(ByRef path As String, ByVal mask As String, Optional ByVal fullPath As Boolean = False) As Collection
        Dim fileNames As Collection = New Collection()
        Dim actFile As String
        ' path is ByRef, so the caller's variable keeps the added separator.
        If Mid(path, Len(path), 1) <> IO.Path.DirectorySeparatorChar Then path &= IO.Path.DirectorySeparatorChar

        ' Dir keeps one global search state, and the argument-less Dir() below continues it, so no
        ' other Dir call may run inside this loop.
        actFile = Dir(path & mask, FileAttribute.Normal)
        Do Until actFile = vbNullString
            ' Folders are dropped by testing the Directory attribute; each name is stored bare or,
            ' with fullPath, prefixed by path.
            If actFile <> "." And actFile <> ".." And (GetAttr(path & actFile) And FileAttribute.Directory) <> FileAttribute.Directory Then
                fileNames.Add(IIf(fullPath, path, "") & actFile)
            End If
            actFile = Dir()
        Loop
        FindFiles = fileNames
    End Function

    '   ZAPIS PLIKU
    Public Function ZapiszDoPliku(ByVal Sciezka As String, ByVal bufor As String, Optional ByVal dopisac As Boolean = False) As Boolean
        Dim Result As Boolean
        Try
            ' dopisac True appends and False overwrites; Using closes the writer before Result is
            ' set to True.
            Using objWriter As New System.IO.StreamWriter(Sciezka, dopisac)
                objWriter.Write(bufor)
            End Using
            Result = True
        Catch ex As Exception
            Result = False
        End Try
        ZapiszDoPliku = Result
    End Function
End Module
