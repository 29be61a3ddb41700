Imports System.IO

''' <summary>
''' Startet eines der neben den Tests gebauten Programme unter mono, wie es sein README-Befehl tut.
''' </summary>
Friend Module Programm

    Friend Function Starten(ByVal Exe As String, ByVal Argument As String, ByRef Ausgabe As String) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Exe) & """ """ & Argument & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Ausgabe = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Friend Function NeuerOrdner() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(d)
        Return d
    End Function

End Module
