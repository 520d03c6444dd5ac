''' <summary>
''' Appends tab-separated log lines to a per-day text file next to the running assembly, with one
''' shared lock serialising all writers; also formats times to milliseconds and reads the LogSerwis
''' switch.
''' </summary>
Module FunkcjePomocnicze
    Public Class FP
        Private Shared threadLock As New Object
        Public Shared Sub ZapiszLogApp(ByVal Zrodlo As String, ByVal Tekst As String)
            ' Read once so the file name and the line's timestamp agree, even across midnight.
            Dim czas As DateTime = DateTime.Now
            Dim LogPath As String = IO.Path.Combine( _
                    IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), _
                    czas.ToString("yyyy\-MM\-dd") & ".txt")
            ' Shared lock keeps concurrent callers from interleaving lines or colliding when
            ' opening the same file.
            SyncLock threadLock
                Using swLog As New IO.StreamWriter(LogPath, True)
                    swLog.WriteLine(FormatCzasMs(czas) & vbTab & _
                                    Zrodlo & vbTab & _
                                    Tekst)
                    swLog.Flush()
                    swLog.Close()
                End Using
            End SyncLock
        End Sub
        Public Shared Function FormatCzasMs(ByVal dt As DateTime) As String
            Return dt.ToString("HH\:mm\:ss\.fff")
        End Function
        Public Shared Function LogSerwis() As Boolean
            ' Only the exact value "1" enables it; a missing key yields False.
            Return (System.Configuration.ConfigurationManager.AppSettings("LogSerwis") = "1")
        End Function
    End Class
End Module
