Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports wyswietlacz

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts MainForm in the test host as the program does, with these command-line arguments.</summary>
Friend Module Uruchomienie
    Function Token() As String
        Return CStr(pWalidacja.IleSekund() Xor 5918)
    End Function

    Function Uruchom(ByVal ParamArray args() As String) As MainForm
        Directory.CreateDirectory("c:\")
        GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .SetValue(Global.wyswietlacz.My.MyProject.Application, New ReadOnlyCollection(Of String)(args))
        Dim f As New MainForm
        f.Show()
        Windows.Forms.Application.DoEvents()
        Return f
    End Function
End Module
