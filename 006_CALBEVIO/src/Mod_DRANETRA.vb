Imports Renci.SshNet

' EXE-Treiber "Siveillance Intrusion PRO/ADV" (Kanaltyp 113). CALROZO startet ihn mit "<Projektpfad> /NR=<Kanal>";
' Aufträge, Status und Init-Daten kommen über die Shared-Memory-Blöcke DRANETRA_*_<Kanal+1> (Schleife: DRANETRA_Schleife.vb).
' Die Zentrale liefert ihre Listen als ";"-getrennte Zeilen auf einen SSH-Befehl (Globalname); siehe MappedElements.
Partial Module Mod_DRANETRA

    Public Command_Debug As String = ""
    Public resString As String = ""
    Public Debug_infos As String = ""
    Public DRANETRA_DEBUG As String = ""
    Public DebugString As String = ""
    Public glb_Info As String = ""
    Public StringInfo As String = "INIT"
    Public ShowDebugWindow As Boolean = False

    Public Areas As New AreaList
    Public AreaTypes As New AreaTypesList
    Public AreaStates As New AreaStatesList
    Public AreaGroups As New AreaGroupsList
    Public Inputs As New InputList
    Public Alarms As New AlarmList

    Private strDriverName As String = "Siveillance Intrusion PRO/ADV"
    Private Ssh As SshClient

    ' Status-Wörter für das Debug-Fenster: 8 Debug, beim Start (1) die Info ab Wort 512
    Private Sub DRANETRA_Status(ByVal Status() As Short)
        ShowDebugWindow = Status(8) <> 0
        If Status(1) = 1 Then StringInfo = LeseText(Status, 512)
    End Sub

    Private Sub DRANETRA_Beenden()
        If Ssh IsNot Nothing Then Ssh.Dispose()
    End Sub

    ' Lesen (Typ 2): Globalname = Befehl an die Zentrale, Datenbereich wählt die Liste:
    ' 0 Bereiche, 1 Bereichstypen, 2 Bereichszustände, 3 Bereichsgruppen, 4 Eingänge, 5 Alarme.
    ' Wort 30 = Zustand des Bereichs/Eingangs mit der ID Offset, bei den anderen Listen die Anzahl der Einträge.
    ' Antwort im Job-Write-Block: Wort 7 = AuftragNR (0 bei Fehler), Wort 8 = Fehlercode.
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Try
            DRANETRA_DEBUG = iVKKDat(13) & "/" & iVKKDat(14) & ":" & sGlobalName & " " & iVKKDat(1) & " " & iVKKDat(23) & vbCrLf & DRANETRA_DEBUG
            ' Topic: Port Chr(255) Benutzer Chr(255) Passwort (XOR)
            If Ssh Is Nothing OrElse Not Ssh.IsConnected Then
                Dim s() As String = Split(sTopicName, Chr(255))
                Ssh = New SshClient(sServerName, If(IsNumeric(s(0)), CInt(s(0)), 22), If(s.Length > 1, s(1), ""), If(s.Length > 2, XOREncryptDecrypt(s(2)), ""))
                Ssh.Connect()
            End If
            iVKKDat(7) = 0
            If iVKKDat(1) = 2 Then
                Dim Text As String = Ssh.RunCommand(sGlobalName).Result
                Dim ID As Integer = iVKKDat(24)
                Select Case iVKKDat(23)
                    Case 0
                        Areas.Deserialize(Text)
                        iVKKDat(30) = CShort(Val(Areas.Areas(ID).CurrentState))
                    Case 1
                        AreaTypes.Deserialize(Text)
                        iVKKDat(30) = AreaTypes.AreaTypes.Count
                    Case 2
                        AreaStates.Deserialize(Text)
                        iVKKDat(30) = AreaStates.AreaStates.Count
                    Case 3
                        AreaGroups.Deserialize(Text)
                        iVKKDat(30) = AreaGroups.AreaGroupes.Count
                    Case 4
                        Inputs.Deserialize(Text)
                        iVKKDat(30) = Inputs.InputsList(ID).CurrentState
                    Case 5
                        Alarms.Deserialize(Text)
                        iVKKDat(30) = Alarms.AlarmsList.Count
                End Select
                iVKKDat(7) = AuftragNR
            End If
        Catch ex As Exception
            resString = "EX Auftrag: " & ex.ToString & vbCrLf & resString
            iVKKDat(7) = 0
            iVKKDat(8) = 10001
        End Try
    End Sub

End Module
