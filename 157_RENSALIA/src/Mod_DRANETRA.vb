' EXE-Treiber "Honeywell MB Secure ISOM" (Kanaltyp 91). CALROZO startet ihn mit "<Projektpfad> /NR=<Kanal>";
' Aufträge, Status und Init-Daten kommen über die Shared-Memory-Blöcke DRANETRA_*_<Kanal+1> (Schleife: 006_CALBEVIO/src/DRANETRA_Schleife.vb).
Partial Module Mod_DRANETRA

    Public EXLog As String = ""
    Public DebugTxt As String = ""
    Public glb_Info As String = ""
    Public mb1 As New MBSec
    Public DebugModeDRANETRA As Boolean = False
    Public DRANETRA_Protokoll As Boolean = False

    Private strDriverName As String = "Honeywell MB Secure ISOM"

    ' Status-Wörter für das Fenster: 8 Debug, beim Start (1) die Info ab Wort 512
    Private Sub DRANETRA_Status(ByVal Status() As Short)
        DebugModeDRANETRA = Status(8) <> 0
        If Status(1) = 1 Then glb_Info = LeseText(Status, 512)
    End Sub

    Private Sub DRANETRA_Beenden()
        mb1.Disconnect()
    End Sub

    ' Lesen (Typ 2): Globalname = ISOM-ID, Datenbereich 0 Gruppe / 1 Partition, Werte ab Wort 30.
    ' Antwort im Job-Write-Block: Wort 7 = AuftragNR (0 bei Fehler), Wort 8 = Fehlercode.
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Try
            ' Topic: Port Chr(255) Benutzer Chr(255) Passwort (XOR)
            If Not mb1.connectDone Then
                Dim s() As String = Split(sTopicName, Chr(255))
                mb1.doConnect(sServerName, If(s.Length > 1, s(1), ""), If(s.Length > 2, XOREncryptDecrypt(s(2)), ""))
            End If
            iVKKDat(7) = 0
            If iVKKDat(1) = 2 Then
                Dim Werte() As UInt16 = mb1.DoWork(sGlobalName, iVKKDat(23), iVKKDat(25), VKKInit(4))
                If Werte IsNot Nothing Then
                    For i As Integer = 0 To Math.Min(Werte.Length, 270) - 1
                        iVKKDat(30 + i) = BitConverter.ToInt16(BitConverter.GetBytes(Werte(i)), 0)
                    Next
                    iVKKDat(7) = AuftragNR
                Else
                    iVKKDat(8) = mb1.errornumber
                End If
            End If
        Catch ex As Exception
            EXLog = Date.Now.ToLongTimeString & ": EX Auftrag - " & ex.ToString & vbCrLf & EXLog
            iVKKDat(7) = 0
            iVKKDat(8) = 10001
        End Try
    End Sub

End Module
