Imports System.Threading
Imports Renci.SshNet

' EXE-Treiber "Siveillance Intrusion PRO/ADV" (Kanaltyp 113). CALROZO startet ihn mit "<Projektpfad> /NR=<Kanal>";
' Aufträge, Status und Init-Daten kommen über die Shared-Memory-Blöcke DRANETRA_*_<Kanal+1>.
' Die Zentrale liefert ihre Listen als ";"-getrennte Zeilen auf einen SSH-Befehl (Globalname); siehe MappedElements.
Module Mod_DRANETRA

    Public Command_Debug As String = ""
    Public resString As String = ""
    Public Debug_infos As String = ""
    Public DRANETRA_DEBUG As String = ""
    Public DebugString As String = ""
    Public glb_Info As String = ""
    Public StringInfo As String = "INIT"
    Public BeendenFlag As Boolean = False
    Public ShowDebugWindow As Boolean = False
    Public LZ_DRANETRA As Integer
    Public LZ_CALROZO As Integer
    Public IntKanalNR As Integer = 0
    Public m_Masterauftragszähler As Integer
    Public VKKInit(19) As Short

    Public Areas As New AreaList
    Public AreaTypes As New AreaTypesList
    Public AreaStates As New AreaStatesList
    Public AreaGroups As New AreaGroupsList
    Public Inputs As New InputList
    Public Alarms As New AlarmList

    Private strDriverName As String = "Siveillance Intrusion PRO/ADV"
    Private Ssh As SshClient
    Private MemoryMap_DRANETRA_Job_Read As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Job_Write As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_CB As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Status As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Init As ModSharedMemory.MemoryMap

    Public Sub Main()
        ' Kommandozeile: alles nach dem Programmnamen, z.B. "C:\Projekt /NR=3" -> Kanal 4
        Dim CMD As String = Environment.CommandLine
        Dim i As Integer = InStr(1, CMD.ToLower, ".exe")
        If i > 0 Then CMD = Mid(CMD, i + 5)
        If InStr(1, CMD, "/NR=") > 0 Then IntKanalNR = CInt(Mid(CMD, InStr(1, CMD, "/NR=") + 4)) + 1

        Dim BearbeitungsThread As New Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()
    End Sub

    Private Sub OpenSM(ByRef Map As ModSharedMemory.MemoryMap, ByVal Name As String, ByVal Länge As Integer)
        Map.strName = "DRANETRA_" & Name & "_" & IntKanalNR.ToString
        Map.MemoryLength = Länge
        ModSharedMemory.OpenMemory(Map)
    End Sub

    Sub Bearbeiten()
        Dim Status(1023) As Short   ' 1 Start, 3 CallBack, 4 Beenden, 5 StringInfo, 6/7 Lebenszähler, 8 Debug, 9 Fehlercode
        Dim Job(2047) As Short
        Dim LetzteSekunde As Integer = Now.Second
        Dim T2_CALROZO As Integer = 0

        OpenSM(MemoryMap_DRANETRA_Job_Read, "JOB_R", 4096)
        OpenSM(MemoryMap_DRANETRA_Job_Write, "JOB_W", 4096)
        OpenSM(MemoryMap_DRANETRA_CB, "CB", 8192)
        OpenSM(MemoryMap_DRANETRA_Status, "STATUS", 2048)
        OpenSM(MemoryMap_DRANETRA_Init, "INIT", 1024)

        While BeendenFlag = False
            Dim bStatusGeändert As Boolean = False
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, Status, 0, Status.Length)
            If Status(4) <> 0 Then BeendenFlag = True
            ShowDebugWindow = Status(8) <> 0

            ' CALROZO hat gestartet: Info lesen, Treibername zurückgeben, Init-Daten holen
            If Status(1) = 1 Then
                Status(1) = 0
                StringInfo = LeseText(Status, 512)
                SchreibeText(Status, 768, strDriverName)
                Status(5) = 1
                ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)
                bStatusGeändert = True
            End If

            ' Lebenszähler; ohne Lebenszeichen von CALROZO nach 30 s beenden
            If LetzteSekunde <> Now.Second Then
                LetzteSekunde = Now.Second
                LZ_DRANETRA = LZ_DRANETRA Mod 32767 + 1
                Status(6) = LZ_DRANETRA
                bStatusGeändert = True
                If LZ_CALROZO <> Status(7) Then
                    LZ_CALROZO = Status(7)
                    T2_CALROZO = 0
                Else
                    T2_CALROZO += 1
                    If T2_CALROZO > 30 Then BeendenFlag = True
                End If
            End If
            If bStatusGeändert Then ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, Status, 0, Status.Length)

            ' neuer Auftrag, wenn sich Wort 3 ändert; Servername, Topic und Globalname ab Wort 1024, 1280, 1536
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, Job, 0, Job.Length)
            If m_Masterauftragszähler <> Job(3) Then
                m_Masterauftragszähler = Job(3)
                Dim iVKKDat(299) As Short
                Array.Copy(Job, 0, iVKKDat, 0, 300)
                DRANETRA_Auftrag(m_Masterauftragszähler, iVKKDat, LeseText(Job, 1024), LeseText(Job, 1280), LeseText(Job, 1536))
            End If
            Thread.Sleep(50)
        End While

        If Ssh IsNot Nothing Then Ssh.Dispose()
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Read)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Write)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_CB)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Status)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Init)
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
        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
    End Sub

    ' 256 Wörter Text, zwei Zeichen je Wort, unteres Byte zuerst
    Private Function LeseText(ByVal Daten() As Short, ByVal Start As Integer) As String
        Dim Text As New System.Text.StringBuilder
        For i As Integer = 0 To 255
            For Each b As Byte In BitConverter.GetBytes(Daten(Start + i))
                Text.Append(If(b = 0, " "c, Chr(b)))
            Next
        Next
        Return Text.ToString.Trim
    End Function

    ' Treibername für CALROZO, erstes Zeichen im oberen Byte
    Private Sub SchreibeText(ByRef Daten() As Short, ByVal Start As Integer, ByVal Text As String)
        Text = Text.PadRight(512)
        For i As Integer = 0 To 255
            Daten(Start + i) = CShort(Asc(Text(i * 2)) * 256 + Asc(Text(i * 2 + 1)) - If(Asc(Text(i * 2)) > 127, 65536, 0))
        Next
    End Sub

    Public Function XOREncryptDecrypt(ByVal s As String) As String
        Dim sbOut As New System.Text.StringBuilder(s.Length)
        For Each u As Char In s
            sbOut.Append(ChrW(AscW(u) Xor 129))
        Next
        Return sbOut.ToString()
    End Function

End Module
