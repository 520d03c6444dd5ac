' Win32 window-style lookup plus a wait helper: CzyOknoOtwarte reads a window's style through
' GetWindowLongA, and pSleep waits by polling the tick counter.
Imports System.Runtime.InteropServices

Module pWindows
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" _
     (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" _
    (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, _
    ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Const GWL_STYLE As Long = -16
    Const WS_MAXIMIZEBOX As Long = &H10000    '/* Is there a maximize box  */
    Const WS_MINIMIZEBOX As Long = &H20000    '/* Is there a minimize box  */

    Public Function CzyOknoOtwarte(ByVal uchwyt As Long) As Boolean
        ' GetWindowLong returns 0 for an invalid handle, so any nonzero style counts as an open
        ' window.
        CzyOknoOtwarte = IIf(GetWindowLong(uchwyt, GWL_STYLE) <> 0, True, False)
    End Function

    Public Sub pSleep(ByVal IloscMilisekund As Long)
        ' Busy-waits on the calling thread and ends 5 ms before the requested interval.
        Dim stop_ As Long = My.Computer.Clock.TickCount + IloscMilisekund - 5
        Do Until My.Computer.Clock.TickCount >= stop_
        Loop
    End Sub
End Module
