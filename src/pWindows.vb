Imports System.Runtime.InteropServices

Module pWindows
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" _
     (ByVal hwnd As Long, ByVal nIndex As Long) As Long
    Public Declare Function SetWindowPos Lib "user32" _
    (ByVal hWnd As Long, ByVal hWndInsertAfter As Long, ByVal X As Long, ByVal Y As Long, ByVal cx As Long, _
    ByVal cy As Long, ByVal wFlags As Long) As Long

    Const GWL_STYLE As Long = -16
    Const WS_MAXIMIZEBOX As Long = &H10000    '/* Is there a maximize box  */
    Const WS_MINIMIZEBOX As Long = &H20000    '/* Is there a minimize box  */

    Public Function CzyOknoOtwarte(ByVal uchwyt As Long) As Boolean
        CzyOknoOtwarte = IIf(GetWindowLong(uchwyt, 0) <> 0, True, False)
    End Function

    Public Sub pSleep(ByVal IloscMilisekund As Long)
        Dim stop_ As Long = My.Computer.Clock.TickCount + IloscMilisekund - 5
        Do Until My.Computer.Clock.TickCount >= stop_
        Loop
    End Sub
End Module
