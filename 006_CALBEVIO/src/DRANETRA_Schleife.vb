Imports System.Threading

' Gemeinsamer Teil der EXE-Treiber 006 (Kanaltyp 113) und 157 (Kanaltyp 91); 157 übersetzt diese Datei mit.
' CALROZO startet den Treiber mit "<Projektpfad> /NR=<Kanal>"; Aufträge, Status und Init-Daten kommen über
' die Shared-Memory-Blöcke DRANETRA_*_<Kanal+1>. Jeder Treiber gibt in seinem Mod_DRANETRA strDriverName,
' DRANETRA_Status (Status-Wörter für sein Fenster), DRANETRA_Auftrag und DRANETRA_Beenden dazu.
Partial Module Mod_DRANETRA

    Public BeendenFlag As Boolean = False
    Public LZ_DRANETRA As Integer
    Public LZ_CALROZO As Integer
    Public IntKanalNR As Integer = 0
    Public m_Masterauftragszähler As Integer
    Public VKKInit(19) As Short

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
            DRANETRA_Status(Status)

            ' CALROZO hat gestartet: Treibername zurückgeben, Init-Daten holen
            If Status(1) = 1 Then
                Status(1) = 0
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

            ' neuer Auftrag, wenn sich Wort 3 ändert; Servername, Topic und Globalname ab Wort 1024, 1280, 1536; Antwort in den Job-Write-Block
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, Job, 0, Job.Length)
            If m_Masterauftragszähler <> Job(3) Then
                m_Masterauftragszähler = Job(3)
                Dim iVKKDat(299) As Short
                Array.Copy(Job, 0, iVKKDat, 0, 300)
                DRANETRA_Auftrag(m_Masterauftragszähler, iVKKDat, LeseText(Job, 1024), LeseText(Job, 1280), LeseText(Job, 1536))
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
            End If
            Thread.Sleep(50)
        End While

        DRANETRA_Beenden()
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Read)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Write)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_CB)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Status)
        ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Init)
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
