Partial Public Module ModGlobal
    ''' <summary>
    ''' Startet eine Befehlszeile aus einem Aufruf-Feld oder Skript (AppRun): das Programm, in
    ''' Anführungszeichen, wenn es Leerzeichen enthält, danach die Argumente.
    ''' </summary>
    Public Sub glbAufruf(ByVal Befehlszeile As String)
        Dim s As String = Befehlszeile.Trim
        Dim programm As String = s, argumente As String = ""
        If s.StartsWith("""") Then
            Dim ende As Integer = s.IndexOf(""""c, 1)
            If ende < 0 Then ende = s.Length
            programm = s.Substring(1, ende - 1)
            If ende + 1 < s.Length Then argumente = s.Substring(ende + 1).Trim
        ElseIf s.Contains(" ") Then
            programm = s.Substring(0, s.IndexOf(" "c))
            argumente = s.Substring(s.IndexOf(" "c) + 1).Trim
        End If
        Process.Start(programm, argumente)
    End Sub
End Module
