' Runs one coupling channel as a background worker that talks to a partner process through five
' named shared-memory maps and forwards that process's jobs to the REST client held in AVASYS.
' Main reads the channel number from the command line and starts Bearbeiten on its own thread.
' Bearbeiten opens the maps through StartSM, then polls every 50 ms: it trades heartbeats, flags
' and text through the status map, and when the job counter in the read map changes it passes the
' job to DRANETRA_Auftrag, which writes its answer to the write map. DRANETRA_Auftrag and
' Ruhekommunikation share the connection state (username, password, initAndConnectDone, AVASYS).
' Once BeendenFlag stops the loop, StopSM closes the maps.
Imports System.IO

Module Mod_DRANETRA

    '----------------------------------------------------------------
    '
    ' Rückmeldung Online Werte ( Variablan Rückmeldung )
    '
    '----------------------------------------------------------------
    Public VDF(MaxGR, MaxPV) As PV_Struct

    '----------------------------------------------------------------
    '
    ' Zentrale Strukturen Anfang
    '
    '----------------------------------------------------------------

    'Strukturen'
    Public Structure PV_Struct
        ''' <summary>
        ''' One entry of the VDF table. GlobalName and the addressing fields describe one variable;
        ''' Wert, RemanentWert, LastChangeDate and the flags hold its current online state.
        ''' </summary>
        Dim GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Short '(eigentlich Byte) erweitert auf Short um Konflikt mit dem Zeitstempel in DRANETRA_CB-Struktur aufzulösen
        Dim Offset As Short
        Dim Anzahl As Short
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Short
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Reserve As Short
        Dim Wert As Short
        Dim PV As Integer
        Dim GR As Integer
        Dim RemanentWert As Short
        Dim LastChangeDate As Date
        Dim Monitoring As Boolean
        Dim ValidOnlineValue As Boolean
    End Structure

    ' Hier werden die Strukturen für die Kommunikation untereinander festgelegt
    ' CalrozoJob'en sind an die DRANETRA_CB-Struktur angelehnt
    Public Structure VDF_VAR
        ''' <summary>
        ''' Variable description with every numeric field widened to Integer and the value carried
        ''' as text (Value) with a Timestamp. It mirrors the addressing fields of PV_Struct.
        ''' </summary>
        Public Name As String
        Public ID As Integer
        Public PartName As String
        Public GR As Integer
        Public PV As Integer
        Public VariablenTyp As Integer
        Public StationsNR As Integer
        Public Datenbereich As Integer
        Public Offset As Integer
        Public Anzahl As Integer
        Public Modus As Integer
        Public Intervall As Integer
        Public Index As Integer
        Public Value As String
        Public Timestamp As Date
    End Structure

    ''' <summary>
    ''' Decoded form of one job. DRANETRA_Auftrag fills the module-level gAuftrag from fixed slots
    ''' of the 300-Short job array, so the slot mapping there must stay in step with the partner's
    ''' layout.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public AuftragNR As Short                                                       'Index in Daten
        Public GR As Short                                                              'Index in Daten
        Public PV As Short                                                              'Index in Daten
        Public Offset As Short                                                          'Index in Daten
        Public Anzahl As Short                                                          'Index in Daten
        Public VarTyp As Short                                                          'Index in Daten
        Public AuffrischModus As Short                                                  'Index in Daten
        Public Intervall As Short                                                       'Index in Daten
        Public Datenbereich As Short                                                    'Index in Daten '(eigentlich Byte) erweitert auf Short um Konflikt mit dem Zeitstempel in DRANETRA_CB-Struktur aufzulösen
        Public Station As Short                                                         'Index in Daten
        Public VarZeit As Short                                                         'keine entsprechung in Vorgabestruktur (passender wäre: Variablenzeit i.S. von Gültigkeitszeitraum)
        Public ServerName As String                                                     'nur viertelbyte in Variablentabelle
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
        Public Zeitstempel As Long
        Public Daten() As Short
        Public Inhalt As String
    End Structure

    'Aufträge Constanten'
    Public Const MaxGR As Integer = 256
    ''' <summary>
    ''' VDF is declared with these bounds. VB bounds are inclusive, so each dimension holds indices
    ''' 0 to 256, which is 257 entries.
    ''' </summary>
    Public Const MaxPV As Integer = 256


    Private AnzahlTexte As Integer 'Anzahl Texte, die wir als Feedback erhalten'


    '----------------------------------------------------------------
    '
    ' Zentrale Strukturen Ende
    '
    '----------------------------------------------------------------

    '----------------------------------------------------------------
    '
    ' Shared Memory Enden
    '
    '----------------------------------------------------------------
    Private MemoryMap_DRANETRA_Job_Read As ModSharedMemory.MemoryMap     ' Die MemoryMap für Read Darf nicht geändert werden, wenn der Thread es nicht weiss !! Müssen wir uns noch was überlegen !!
    ''' <summary>
    ''' The job read map is polled by Bearbeiten. The job write map receives every answer that
    ''' DRANETRA_Auftrag writes back.
    ''' </summary>
    Private MemoryMap_DRANETRA_Job_Write As ModSharedMemory.MemoryMap    ' Die MemoryMap für Write Darf nicht geändert werden, wenn der Thread es nicht weiss !! Müssen wir uns noch was überlegen !!
    ''' <summary>
    ''' Opened and closed with the other maps. No code in this module copies data into it or out of
    ''' it.
    ''' </summary>
    Private MemoryMap_DRANETRA_CB As ModSharedMemory.MemoryMap           ' Callbackstruct in diesen Speicher kann der DRANETRA schreiben und der CALROZO lesen.
    ''' <summary>
    ''' Slot layout as used by Bearbeiten: 1 start flag, 3 read by ReadCB and cleared by ClearCB, 4
    ''' end request, 5 marker for the outbound text, 6 own heartbeat, 7 partner heartbeat, 8 debug
    ''' mode, 9 error code, 512–767 inbound text, 768–1023 outbound text.
    ''' </summary>
    Private MemoryMap_DRANETRA_Status As ModSharedMemory.MemoryMap       ' Statusinformationen für den Kopplungsmanager ( Kopplung Start / Stopp und Statusinfos, auch zwischen COM Threads )

    '----------------------------------------------------------------
    '
    ' Shared Memory für Initialisierung
    '
    '----------------------------------------------------------------
    Private MemoryMap_DRANETRA_Init As ModSharedMemory.MemoryMap         ' Kopplungsdaten mit denen die DRANETRA gestartet wird
    '----------------------------------------------------------------
    '
    ' Shared Memory für Initialisierung Ende
    '
    '----------------------------------------------------------------


    Private bMemoryMap_DRANETRA_Job_Read As Boolean
    ''' <summary>
    ''' Each flag records whether OpenMemory succeeded for its map. StopSM closes and writes only
    ''' the maps whose flag is True, and then resets the flag.
    ''' </summary>
    Private bMemoryMap_DRANETRA_Job_Write As Boolean
    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean
    Private bMemoryMap_DRANETRA_Init As Boolean

    Private BearbeitungsThread As System.Threading.Thread
    ''' <summary>
    ''' Twenty Shorts copied from the init map each time the partner raises the start flag.
    ''' </summary>
    Public VKKInit(19) As Short
    ''' <summary>
    ''' Own heartbeat. Bearbeiten counts it up once per new wall-clock second and wraps it from
    ''' 32767 back to 1 so it always fits a Short slot. It is set to -1 when an end request arrives.
    ''' </summary>
    Public LZ_DRANETRA As Integer
    ''' <summary>
    ''' Last partner heartbeat seen in status slot 7. Each change restarts the watchdog kept in
    ''' T1_CALROZO and T2_CALROZO.
    ''' </summary>
    Public LZ_CALROZO As Integer
    Public glb_Info As String = ""            'Rückmeldung an CALROZO'
    Public writeReturn As String = ""            'Rückmeldung an CALROZO'
    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    Public GlobalName_hashtable As New Hashtable
    Public Aufträge_CallBack As New ArrayList()
    Public strKanalNR As String = "" ' speichert in dieser Variablen den Inhalt von den Kommandozeilenparametern ( nach /NR= )
    ''' <summary>
    ''' Holds the /NR= value plus one. It forms the suffix of every shared-memory map name, so it
    ''' must be set before Bearbeiten calls StartSM.
    ''' </summary>
    Public IntKanalNR As Integer = 0 ' strKanalNR wird in eine Intervariable umgewandelt, da wir es als nummer weiter benutzen
    Public MaxKanäle As Integer = 255 ' Maximale Anzahl von Kanälen die wir als Kopplungen
    Public DebugMode As Integer = 0 ' DebugMODE wird aus dem Status-Memorymap geholt. MODE=1 syslogging EIN MODE=0 syslogging AUS
    ''' <summary>
    ''' Last job counter taken from read-map slot 3. A job runs only when the slot differs from this
    ''' value, so a counter equal to the starting value 0 never starts a job.
    ''' </summary>
    Private m_Masterauftragszähler As Integer

    Public glbFehlercode As Integer = 0
    Public BeendenFlag As Boolean = False

    Private T1_CALROZO As Integer   ' Merkzellen um festzustellen, ob die CALROZO aktiv ist
    ''' <summary>
    ''' T1 holds the last second seen. T2 counts the seconds that pass without a new partner
    ''' heartbeat; it is reset whenever slot 7 changes.
    ''' </summary>
    Private T2_CALROZO As Integer

    Private sTopicName As String
    ''' <summary>
    ''' Set by Main and by each new job. Ruhekommunikation resets neither it nor the job counter.
    ''' </summary>
    Private lastAuftragTime As DateTime
    Private gsGlobalName As String
    ''' <summary>
    ''' Shared by all jobs. DRANETRA_Auftrag overwrites its fields for each job before using them.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure

    Private strDriverName As String = "AVASYS REST v1.0"
    ''' <summary>
    ''' These values match the status-map slot indices that Bearbeiten, StopSM and ClearCB access
    ''' with literal numbers.
    ''' </summary>
    Private Enum SM_DRANETRA_Status
        Starting = 1
        Working = 2
        CallBack = 3
        Ending = 4
        StringInfo = 5
        Lebenscounter_DRANETRA = 6
        Lebenscounter_CALROZO = 7
        DebugMode = 8
        Fehlercode = 9
    End Enum

    ''' <summary>
    ''' Type codes for a variable's data, matching the numeric VariablenTyp and VarTyp fields of the
    ''' structures above.
    ''' </summary>
    Public Enum VDF_VarTypen As Byte
        VDF_Absolut = 0
        VDF_Boolean = 1
        VDF_Byte = 2
        VDF_Integer = 3
        VDF_DINT = 4            ' 32Bit integer
        VDF_REAL = 5            ' 32Bit Float
        VDF_STRING = 6
        VDF_WORD = 7            ' Positve 16Bit Integer
        VDF_ARRAY_OF_INTEGER = 8
        VDF_ARRAY_OF_WORD = 9
        VDF_QUAD = 10           ' 64Bit Integer
        VDF_DOUBLE = 11         ' 64Bit Float
        VDF_ARRAY_OF_BIT = 12
        VDF_ARRAY_OF_BYTE = 13
        VDF_ARRAY_OF_DINT = 14
        VDF_ARRAY_OF_REAL = 15
        VDF_ARRAY_OF_STRING = 16
        VDF_ARRAY_OF_QUAD = 17
        VDF_ARRAY_OF_DOUBLE = 18
    End Enum
    ''' <summary>
    ''' Refresh modes for a variable, matching the Modus field of the structures above.
    ''' </summary>
    Public Enum VDF_Modus As Byte
        Zyklisch = 0                    'Die Variable wird als Trendvariable gelesen
        StartBildbezogenZyklisch = 1    'Die Variable wird zyklisch gelesen andernfalls Startswert
        Ereignis = 2                    'Ein Event führt zur Abfrage
        Fifo_Tabelle = 3                'Für schnell Loggen (Lesen) Das ist noch in Arbeit
        Nur_Schreiben = 4               'Hier ist die Indexvariable im Vokjob entscheidend
        Schreiben_1mal_lesen = 5        'Die Zelle wird einma zum Start gelesen
        DDE_Block = 6

        BildbezogenZyklisch = 7
        BildbezogenZyklisch_Index = 8
    End Enum


    ''' <summary>
    ''' Queues a text for the status map's outbound area. Once 1024 texts are waiting, further texts
    ''' are dropped. Bearbeiten sends one text per pass of its loop.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        If Debugmeldungen.Count < 1024 Then Debugmeldungen.Enqueue(Instring)
    End Sub
    Private Debugmeldungen As New Queue(Of String)

    ''' <summary>
    ''' Text the partner puts in status slots 512–767. Bearbeiten decodes it each time the start
    ''' flag is seen.
    ''' </summary>
    Public StringInfo As String = "NOT DEFINED"

    ''' <summary>
    ''' Opens the five channel maps. Each name ends with IntKanalNR, so Main must have parsed /NR=
    ''' first. Each MemoryLength is a byte count, twice the number of Short slots: 2048 slots for
    ''' job read, 2048 for job write, 4096 for callback, 1024 for status and 512 for init.
    ''' </summary>
    Public Sub StartSM()
        ' Initialisierung und Start vom Memorymap 
        ' **********************************************************(

        ' Initialisierung CALROZO_Job_Read Memortmap
        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 2048 * 2
        bMemoryMap_DRANETRA_Job_Read = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Read)

        ' Initialisierung CALROZO_Job_Write Memortmap
        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 2048 * 2
        bMemoryMap_DRANETRA_Job_Write = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Write)

        ' Initialisierung CallBack Memortmap
        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_CB.MemoryLength = 4096 * 2
        bMemoryMap_DRANETRA_CB = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_CB)

        ' Initialisierung der Statusinformationen
        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 1024 * 2
        bMemoryMap_DRANETRA_Status = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Status)

        ' Initialisierung Init-Daten
        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Init.MemoryLength = 512 * 2
        bMemoryMap_DRANETRA_Init = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Init)
        ' The size is half the init map's byte length minus one, which gives 512 Shorts, indices 0
        ' to 511.
        Dim DRANETRA_Init((MemoryMap_DRANETRA_Init.MemoryLength \ 2) - 1) As Short ' Hier sind alle Parameter ab denen wir liefern müssen enthalten

        ' Shared Memoery Initialisierung ENDE
        ' **********************************************************)

    End Sub

    ''' <summary>
    ''' Runs when Bearbeiten leaves its loop. It writes zeros to the first 11 status slots, which
    ''' clears the start and end flags, the text marker and both heartbeats. It does this before
    ''' closing the status map.
    ''' </summary>
    Public Sub StopSM()
        If bMemoryMap_DRANETRA_Status = True Then
            ' Static, so the same 11-element array (indices 0 to 10) is kept between calls.
            Static NewSMStatusArray(10) As Short       ' Diese Struktur besteht immer aus dem Kanal und dem Status ( Start = 1 Arbeiten = 2 Ende = 4 )
            NewSMStatusArray(0) = 0
            NewSMStatusArray(1) = 0  ' Starten starten WorkerThread ( noch nicht implementiert
            NewSMStatusArray(2) = 0  ' Arbeiten erst ab diesem Zeitpunkt können keine Aufträge mehr eingelesen werden.
            NewSMStatusArray(3) = 0
            NewSMStatusArray(4) = 0  ' Beenden nach letztem Auftrag abarbeiten und Kanal beenden
            ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, NewSMStatusArray, 0, NewSMStatusArray.Length)
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Status)
            bMemoryMap_DRANETRA_Status = False
        End If
        If bMemoryMap_DRANETRA_Job_Read = True Then
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Read)
            bMemoryMap_DRANETRA_Job_Read = False
        End If
        If bMemoryMap_DRANETRA_Job_Write = True Then
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Job_Write)
            bMemoryMap_DRANETRA_Job_Write = False
        End If
        If bMemoryMap_DRANETRA_CB = True Then
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_CB)
            bMemoryMap_DRANETRA_CB = False
        End If
        If bMemoryMap_DRANETRA_Init = True Then
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Init)
            bMemoryMap_DRANETRA_Init = False
        End If
    End Sub

    ''' <summary>
    ''' Entry point. It strips the executable path from the raw command line, splits the rest at
    ''' /NR= into a project path and a channel number, and starts Bearbeiten on a new thread.
    ''' </summary>
    Public Sub Main()

        Dim strParams As String = System.Environment.CommandLine

        'Kommandozeilentexte löschen
        Dim lVshostexe As Integer = 0
        ' The debug host executable is cut first. Left keeps the match position plus 11
        ' characters: the 11-character extension plus one more character, such as a closing quote.
        lVshostexe = InStr(1, strParams.ToLower(), ".vshost.exe")
        If lVshostexe > 0 Then
            Dim strExeName As String = Left(strParams, lVshostexe + 11)
            strParams = Right(strParams, strParams.Length - strExeName.Length)
        End If
        lVshostexe = InStr(1, strParams.ToLower(), ".exe")

        If lVshostexe > 0 Then
            ' Example: '"C:\x\prog.exe" D:\proj /NR=3'. Keeping the ".exe" position plus 4
            ' characters also removes the closing quote, which leaves ' D:\proj /NR=3'.
            Dim strExeName As String = Left(strParams, lVshostexe + 4)
            strParams = Right(strParams, strParams.Length - strExeName.Length)
        End If

        If InStr(1, strParams, "/NR=") > 0 Then
            strProjektPfad = Left(strParams, InStr(1, strParams, "/NR=") - 1).Trim
            ' The count of characters taken from the right is the length minus the marker position
            ' minus 3, which is everything after "/NR=". In the example this gives "3", and
            ' IntKanalNR becomes 4. A value that is not numeric makes CInt throw.
            strKanalNR = Right(strParams, strParams.Length - InStr(1, strParams, "/NR=") - 3)
            IntKanalNR = CInt(strKanalNR) + 1 ' hier merken wir uns die Kanalnummer aus /NR= als Interger'
        End If

        lastAuftragTime = DateTime.Now
        BearbeitungsThread = New System.Threading.Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()

    End Sub

    ''' <summary>
    ''' XORs each character code with 129. Calling the function twice on the same text returns the
    ''' original, so one function both encodes and decodes. Characters that are not ASCII also pass
    ''' through, because the XOR acts on the whole UTF-16 code.
    ''' </summary>
    Public Function XOREncryptDecrypt(ByVal s As String) As String
        Dim iPwChar As Integer = 129
        Dim sbIn As System.Text.StringBuilder = New System.Text.StringBuilder(s)
        Dim sbOut As System.Text.StringBuilder = New System.Text.StringBuilder(s.Length)
        Dim i As Integer, u As Char
        For i = 0 To s.Length - 1
            u = sbIn(i)
            u = ChrW(AscW(u) Xor iPwChar)
            sbOut.Append(u)
        Next
        Return sbOut.ToString()
    End Function

    ''' <summary>
    ''' Worker loop. It runs StartSM once, then polls about every 50 ms until BeendenFlag is set,
    ''' and finally runs StopSM. Within each pass, status changes are collected in SMStatusArray and
    ''' written back in one copy, only if bStatusGeändert was set.
    ''' </summary>
    Public Sub Bearbeiten()
        Dim LastSecond As Integer = Second(Now)
        Dim SMStatusArray(1023) As Short ' Diese Struktur besteht immer aus dem Kanal und dem Status ( Start = 1 Arbeiten = 2 Ende = 4 )
        Dim SMJobArray_R(2047) As Short

        StartSM()

        While BeendenFlag = False ' Schleife, in der nach Aufträge gescuht wird

            Dim bStatusGeändert As Boolean = False
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMStatusArray, 0, SMStatusArray.Length)    'Kanalstatus auslesen'

            ' A nonzero end request in slot 4 sets LZ_DRANETRA to -1. The rest of the pass still
            ' runs before the loop stops.
            If SMStatusArray(4) <> 0 Then ' Wenn Beenden Flag gesetzt wird, Kopplungsthread beenden'
                LZ_DRANETRA = -1
                BeendenFlag = True
            End If

            DebugMode = SMStatusArray(8)

            ' Packs one queued text into slots 768–1023, two characters per Short. The text is
            ' padded or cut to 512 characters. The first character goes into the high byte: for
            ' "AB", the hex string "&H4142" is built, and Val turns it into 16706. Slot 5 = 2
            ' marks this text as a debug message.
            If Debugmeldungen.Count > 0 Then
                Dim Startpos As Integer = 768
                Dim InfoString As String = Debugmeldungen.Dequeue.PadRight(512)
                Dim a As Byte, b As Byte, ilWert As Short
                For I = 0 To 255
                    a = Asc(Mid$(InfoString, I * 2 + 1, 1))
                    b = Asc(Mid$(InfoString, I * 2 + 2, 1))
                    ilWert = Val("&H" & Right$("00" & Hex(a), 2) + Right$("00" & Hex(b), 2))
                    SMStatusArray(Startpos + I) = ilWert
                Next
                SMStatusArray(5) = 2
                bStatusGeändert = True
            End If

            ' Shared Memoery in das Memoery kopieren'
            ' **********************************************************
            ' Prüfen, ob Aufträge im Shared Memory sind
            ' Hinweis: Aufträge die ausgelesen werden, müssen vom Shared Memory gelöscht werden, sonst wird er mehrfach durchgeführt.
            ' **********************************************************
            If SMStatusArray(1) = 1 Then ' SMStatusArray(1) wird im Javacode auf 1 gesetzt, wenn die Plattform gestartet wurde'
                SMStatusArray(1) = 0
                Dim Text As String = ""
                Dim bytAry(2) As Byte
                Dim Startpos As Integer = 512
                Dim a As Char
                Dim b As Char

                Dim i = 0
                While i <= 255

                    ' On a little-endian machine, GetBytes returns the low byte first, so the low
                    ' byte is appended before the high byte. This is the opposite of the packing
                    ' order used for outbound text.
                    bytAry = System.BitConverter.GetBytes(SMStatusArray(Startpos + i))

                    a = Chr(bytAry(0))
                    ' Zero bytes become spaces, so the Trim below removes zero padding.
                    If bytAry(0) = 0 Then a = " "
                    b = Chr(bytAry(1))
                    If bytAry(1) = 0 Then b = " "

                    If a <> Nothing Then Text = Text + a
                    If b <> Nothing Then Text = Text + b

                    i = i + 1
                End While
                StringInfo = Text.Trim
                Startpos = 768
                Dim InfoString As String = strDriverName.PadRight(512)
                Dim aa As Byte, bb As Byte, ilWert As Short
                For I = 0 To 255
                    aa = Asc(Mid$(InfoString, I * 2 + 1, 1))
                    bb = Asc(Mid$(InfoString, I * 2 + 2, 1))
                    ilWert = Val("&H" & Right$("00" & Hex(aa), 2) + Right$("00" & Hex(bb), 2))
                    SMStatusArray(Startpos + I) = ilWert
                Next
                SMStatusArray(5) = 1
                bStatusGeändert = True

                ' The init map is read only at this point, when the partner signals a start.
                ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)
            End If
            ' **********************************************************

            If LastSecond <> Second(Now) Then
                LastSecond = Second(Now)
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                SMStatusArray(6) = LZ_DRANETRA
                bStatusGeändert = True
            End If

            ' Watchdog. Each new wall-clock second without a change in slot 7 adds 1 to
            ' T2_CALROZO. On the 11th such second, T2 exceeds 10 and the loop ends, so a partner
            ' heartbeat that stalls for about 11 seconds shuts this channel down.
            If LZ_CALROZO <> SMStatusArray(7) Then
                LZ_CALROZO = SMStatusArray(7)
                T1_CALROZO = Second(Now)
                T2_CALROZO = 0
            Else
                If T1_CALROZO <> Second(Now) Then
                    T1_CALROZO = Second(Now)
                    T2_CALROZO += 1
                    If T2_CALROZO > 10 Then BeendenFlag = True
                End If
            End If

            ' The error code is reported once and then reset, so each error set in glbFehlercode
            ' reaches slot 9 a single time.
            If glbFehlercode <> 0 Then
                SMStatusArray(9) = glbFehlercode
                glbFehlercode = 0
                bStatusGeändert = True
            End If

            If bStatusGeändert = True Then
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, SMStatusArray, 0, SMStatusArray.Length)
            End If

            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, SMJobArray_R, 0, SMJobArray_R.Length)
            ' A new job is signalled only by a change of read-map slot 3. The partner must change
            ' the counter for every job, because an unchanged value is taken as already handled.
            If m_Masterauftragszähler <> SMJobArray_R(3) Then
                m_Masterauftragszähler = SMJobArray_R(3)
                Dim Text As String
                Dim GlobalName As String
                Dim strProjekt As String
                Dim LocalArray(299) As Short
                Dim bytAry(2) As Byte
                Dim i As Integer
                ' Three 256-slot text fields follow in the read map, starting at slots 1024, 1280
                ' and 1536. They are decoded the same way as the status text.
                Dim Startpos As Integer = 1024


                Text = ""
                i = 0
                Startpos = 1024
                Text = ""
                While i <= 255
                    bytAry = System.BitConverter.GetBytes(SMJobArray_R(Startpos + i))

                    Dim a As Char = Chr(bytAry(0))
                    If bytAry(0) = 0 Then a = " "
                    Dim b As Char = Chr(bytAry(1))
                    If bytAry(1) = 0 Then b = " "

                    If a <> Nothing Then Text = Text + a
                    If b <> Nothing Then Text = Text + b

                    i = i + 1
                End While
                ' The text from slot 1024 is passed to DRANETRA_Auftrag as its server-name
                ' argument. The address, and an optional ":port", are taken from it there.
                strProjekt = Text.Trim


                Startpos = 1280
                Text = ""
                i = 0
                While i <= 255
                    bytAry = System.BitConverter.GetBytes(SMJobArray_R(Startpos + i))

                    Dim a As Char = Chr(bytAry(0))
                    If bytAry(0) = 0 Then a = " "
                    Dim b As Char = Chr(bytAry(1))
                    If bytAry(1) = 0 Then b = " "

                    If a <> Nothing Then Text = Text + a
                    If b <> Nothing Then Text = Text + b

                    i = i + 1
                End While
                ' This topic text can carry login data separated by Chr(255). DRANETRA_Auftrag
                ' splits it.
                sTopicName = Text.Trim

                Startpos = 1536
                Text = ""
                i = 0
                While i <= 255
                    bytAry = System.BitConverter.GetBytes(SMJobArray_R(Startpos + i))

                    Dim a As Char = Chr(bytAry(0))
                    If bytAry(0) = 0 Then a = " "
                    Dim b As Char = Chr(bytAry(1))
                    If bytAry(1) = 0 Then b = " "

                    If a <> Nothing Then Text = Text + a
                    If b <> Nothing Then Text = Text + b

                    i = i + 1
                End While
                ' This text becomes gAuftrag.GlobalName. Its "%%" parts select the request target,
                ' a property and a seconds offset.
                GlobalName = Text.Trim


                ' Hier wird das Array für den Auftrag abgefüllt'
                Array.Copy(SMJobArray_R, 0, LocalArray, 0, 300)

                lastAuftragTime = DateTime.Now

                DRANETRA_Auftrag(m_Masterauftragszähler, LocalArray, strProjekt, sTopicName, GlobalName)


            End If

            ' lastAuftragTime is reset only by a new job. So once more than a minute has passed
            ' without a job while connected, Ruhekommunikation runs on every pass until a job
            ' arrives or the connection flag is cleared.
            If (DateTime.Now - lastAuftragTime).TotalMinutes > 1 And initAndConnectDone Then
                Ruhekommunikation()
            End If
            ' **********************************************************
            System.Threading.Thread.Sleep(50)
        End While
        StopSM()

    End Sub

    ''' <summary>
    ''' Reads the first 101 status slots, zeroes slot 3 and writes the 101 slots back. A change the
    ''' partner makes to those slots between the read and the write is overwritten.
    ''' </summary>
    Public Sub ClearCB()
        Dim SMCB_Array(100) As Short
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMCB_Array, 0, SMCB_Array.Length)
        SMCB_Array(3) = 0
        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, SMCB_Array, 0, SMCB_Array.Length)
    End Sub
    ''' <summary>
    ''' Returns status slot 3 as last written to the map. It reads only the first 11 slots.
    ''' </summary>
    Public Function ReadCB() As Integer
        Dim SMCB_Array(10) As Short
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, SMCB_Array, 0, SMCB_Array.Length)
        Return SMCB_Array(3)
    End Function

    ''' <summary>
    ''' Runs one job and answers in place. The answer uses slot 7 (the job number on success, 0 on
    ''' failure), slot 8 (error code), slot 25 (Anzahl echoed back) and slot 30 (value). The whole
    ''' array is then copied to the job write map. Job types other than 2 and 3 write no answer.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Try
            ' The error flag is cleared first, so a failure from an earlier request cannot mark
            ' this job as failed.
            AVASYS.errorFlag = False

            Dim ServerName As String = ""
            Dim iPort As Integer = 8585
            Dim Steuerbase As String = "0"
            Dim Station As String = "0"
            ' Defaults that remain if the job text gives no override: port 8585, and for the
            ' holding read, "0" and "100".
            Dim Reserve As String = "100"

            Dim blPropertyName As String = ""
            Dim ilMBVar As String = ""
            Dim ReadCounter As Integer = 0

            glb_Info = "Auftrag mit : " & AuftragNR.ToString() & vbCrLf & "#" & sServerName & "#" & vbCrLf & vbCrLf & "#" & sTopicName & "#" & vbCrLf & vbCrLf & "#" & sGlobalName & "#"

            '************************************************************************************
            ' Hier wird von der DRANETRASteuerplattform nur noch der Treibername mitgegeben

            gAuftrag.AuftragNR = AuftragNR
            ' Slot mapping from the job array: 22 station, 13 GR, 14 PV, 15 type, 23 data area, 24
            ' offset, 25 count, 26 refresh mode, 27 interval, 1 job type.
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.AuffrischModus = iVKKDat(26) ' 1 = Daten auslesen   2= auch nach Wandel
            gAuftrag.Intervall = iVKKDat(27)     ' Freigabeparameter
            gAuftrag.Auftragstyp = iVKKDat(1)

            Try
                ' With at least three parts separated by Chr(255), part 1 is the user name and
                ' part 2 the password, decoded by XOREncryptDecrypt. Otherwise the values from the
                ' previous job stay in use, because both are module fields.
                If sTopicName.Length > 0 AndAlso InStr(1, sTopicName, Chr(255)) > 0 Then
                    Dim arstrTopicName As String() = Split(sTopicName, Chr(255))
                    If arstrTopicName.Length > 2 Then
                        Dim Port As String = arstrTopicName(0)
                        username = arstrTopicName(1)
                        password = XOREncryptDecrypt(arstrTopicName(2))
                    End If
                End If
                If username.Length < 1 Then username = ""
                If password.Length < 1 Then password = ""

                ' The global name has the form base%%property%%seconds. Example: "A%%B%%30" gives
                ' Steuerbase "A", property "B" and ReadCounter 30. With one marker, everything
                ' after it is the property. With no marker, the whole name is the base. A seconds
                ' part that is not numeric leaves ReadCounter at 0.
                Dim blMarker As Integer = gAuftrag.GlobalName.IndexOf("%%")
                If blMarker > -1 Then
                    Steuerbase = gAuftrag.GlobalName.Substring(0, blMarker).Trim
                    Dim ilMarker As Integer = gAuftrag.GlobalName.IndexOf("%%", blMarker + 2) ' Suche am Ende den zweiten Marker'
                    If ilMarker > -1 Then
                        blPropertyName = gAuftrag.GlobalName.Substring(blMarker + 2, ilMarker - blMarker - 2)
                        ilMBVar = gAuftrag.GlobalName.Substring(ilMarker + 2, gAuftrag.GlobalName.Length - ilMarker - 2)
                        If IsNumeric(ilMBVar) Then ReadCounter = CInt(ilMBVar)
                    Else
                        blPropertyName = gAuftrag.GlobalName.Substring(blMarker + 2, gAuftrag.GlobalName.Length - blMarker - 2)
                    End If
                Else
                    Steuerbase = gAuftrag.GlobalName
                End If

                ServerName = gAuftrag.ServerName.Trim
                ' "host:9000" gives the host "host" and port 9000. If the part after the colon is
                ' not numeric, CInt throws, and the job is answered with 401.
                If ServerName.IndexOf(":") > -1 Then
                    ServerName = ServerName.Substring(0, ServerName.IndexOf(":")).Trim
                    iPort = CInt(gAuftrag.ServerName.Substring(gAuftrag.ServerName.IndexOf(":") + 1, gAuftrag.ServerName.Length - gAuftrag.ServerName.IndexOf(":") - 1).Trim)
                End If

            Catch ex As Exception
                ' A parse failure is answered with job number 0 and code 401 before any request is
                ' sent.
                iVKKDat(7) = 0
                iVKKDat(8) = 401
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Exit Sub
            End Try

            Try
                ' The connection is rebuilt only when the flag is False. It starts False, and it
                ' is cleared after error 999 or after a failed idle check. Errors from closing the
                ' old TCP client are ignored.
                If initAndConnectDone = False Then 'Prüfen, ob Avasys TCP Verbindung noch offen ist
                    Try
                        AVASYS.TCPClient.Close() 'schließen, falls möglich
                    Catch
                    End Try
                    AVASYS = New AvasysRestClass
                    AVASYS.SetVarsDoConnect(username, password, ServerName, iPort) 'neu verbinden
                    initAndConnectDone = True
                End If
            Catch ex As Exception
                ' A failed connect leaves initAndConnectDone False, so the next job tries again.
                ' This job is answered with 401.
                iVKKDat(7) = 0
                iVKKDat(8) = 401
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Exit Sub
            End Try

            Select Case gAuftrag.Auftragstyp

                ' Read job. Data area 0 sends a status request for Steuerbase and puts the
                ' "status" field of the response in slot 30. Data area 2 reads using Offset and
                ' Anzahl as text arguments and leaves -1 in slot 30. Any other area sends no
                ' request: the response stays empty, so the job is answered with 400.
                Case 2 ' Lesen der Variablen
                    Try
                        Dim httpResponse As String = ""
                        Dim myStatus As Short = -1

                        Select Case gAuftrag.Datenbereich
                            Case 0 'Status Daten
                                myStatus = -1
                                httpResponse = AVASYS.ReadCommand(True, Steuerbase, "", "")
                                myStatus = CInt(AVASYS.GetOutOfResponse(httpResponse, "status", True))
                                iVKKDat(30) = myStatus
                            Case 2 'Holding-Bereich
                                myStatus = -1
                                Station = gAuftrag.Offset
                                Reserve = gAuftrag.Anzahl
                                httpResponse = AVASYS.ReadCommand(False, "", Station, Reserve)
                                iVKKDat(30) = myStatus
                        End Select
                        If DebugMode <> 0 Then
                            glb_Info = "ReadCB Auftrag " & gAuftrag.GlobalName
                        End If

                        If AVASYS.errorFlag = False Then
                            ' Success is decided by finding the HTTP 200 status line in the raw
                            ' response text.
                            If httpResponse.Contains("HTTP/1.1 200 OK") Then
                                iVKKDat(25) = gAuftrag.Anzahl
                                iVKKDat(7) = AuftragNR
                            Else
                                iVKKDat(7) = 0
                                iVKKDat(8) = 400
                            End If
                        Else
                            iVKKDat(7) = 0
                            iVKKDat(8) = AVASYS.errorNumber
                            ' Error 999 clears the connection flag, so the next job, or
                            ' Ruhekommunikation's caller, reconnects.
                            If (AVASYS.errorNumber = 999) Then
                                initAndConnectDone = False
                            End If
                        End If
                        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)

                    Catch
                        ' An exception during the read is answered with 400 without touching
                        ' initAndConnectDone.
                        iVKKDat(7) = 0
                        iVKKDat(8) = 400
                        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    End Try
                ' Write job. It sends slot 30 as the value to Steuerbase, with the property name
                ' taken from the global name.
                Case 3 'Schreiben

                    Try
                        Dim ValBol As Integer
                        ValBol = 1
                        Dim responseString As String = "HTTP Response:"
                        Dim httpwert As String = ""

                        ' A nonzero seconds part sends a time value as well. For example, 30 gives
                        ' the current UTC time plus 30 s, formatted like 2000-01-01T12:00:30.
                        If ReadCounter <> 0 Then
                            Dim utcSomeTime As Date = DateTime.UtcNow 'jetzt utc Zeit holen, die Sekunden aus dem Globalnamen addieren und formatieren
                            utcSomeTime = utcSomeTime.AddSeconds(ReadCounter)
                            httpwert = utcSomeTime.ToString("yyyy-MM-ddTHH:mm:ss")
                        End If

                        responseString = AVASYS.WriteCommand(Steuerbase, CStr(iVKKDat(30)), Nothing, httpwert, blPropertyName)

                        If AVASYS.errorFlag = False Then
                            If responseString.Contains("HTTP/1.1 200 OK") Then
                                iVKKDat(25) = gAuftrag.Anzahl
                                iVKKDat(7) = AuftragNR
                            Else
                                ValBol = 0
                                iVKKDat(7) = 0
                                iVKKDat(8) = 400
                            End If
                        Else
                            ValBol = 0
                            iVKKDat(7) = 0
                            iVKKDat(8) = AVASYS.errorNumber
                            If (AVASYS.errorNumber = 999) Then
                                initAndConnectDone = False
                            End If
                        End If

                        ' ValBol stays 1 only when no error was flagged and the 200 line was
                        ' found. It only chooses the text appended to glb_Info.
                        If ValBol Then
                            glb_Info = glb_Info + vbCrLf + "Schreibauftrag ok "
                        Else
                            glb_Info = glb_Info + vbCrLf + "Fehler Schreibauftrag"
                        End If

                    Catch ex As Exception
                    End Try
                    ' This copy runs even after an exception in the write block, so the partner
                    ' gets whatever slots had been set by then.
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)

            End Select

        Catch ex As Exception

        End Try


    End Sub


    Dim username As String = ""
    Dim password As String = ""
    ''' <summary>
    ''' initAndConnectDone is shared by DRANETRA_Auftrag, Ruhekommunikation and the idle check in
    ''' Bearbeiten. Each place that finds a broken connection clears it, and only DRANETRA_Auftrag
    ''' sets it again.
    ''' </summary>
    Dim initAndConnectDone As Boolean = False
    Dim AVASYS As AvasysRestClass = New AvasysRestClass


    ''' <summary>
    ''' Idle keep-alive. It sends a holding read with arguments "0" and "1". A flagged error or an
    ''' empty response clears initAndConnectDone, which stops the idle calls until the next job
    ''' reconnects. Exceptions are swallowed.
    ''' </summary>
    Public Sub Ruhekommunikation()
        Try
            Dim y As Integer = 0        'Ruhekommunikation
            Dim n As Integer = 1        'Ruhekommunikation
            Dim httpResponse As String = AVASYS.ReadCommand(False, "", CStr(y), CStr(n))

            Debug.Print(httpResponse)

            If AVASYS.errorFlag = False Then

                If httpResponse.Length <= 0 Then initAndConnectDone = False

            Else
                initAndConnectDone = False
            End If

        Catch
        End Try
    End Sub


    ' Umrechnungsroutinen sind momentan hier noch enthalten.
    Public Function UInt16ToInt16(ByVal unsignedValue As UInt16) As Int16
        ' Keeps the bit pattern and changes only the sign interpretation: 65535 becomes -1, and
        ' 32768 becomes -32768.
        Return BitConverter.ToInt16(BitConverter.GetBytes(unsignedValue), 0)
    End Function

    ''' <summary>
    ''' Splits the 4 bytes of a Single into two Shorts, w1 from bytes 0–1 and w2 from bytes 2–3. On
    ''' a little-endian machine, 1.0 (bits 3F800000 hex) gives w1 = 0 and w2 = 16256.
    ''' </summary>
    Public Sub SingleToInt16(ByVal s As Single, ByRef w1 As Short, ByRef w2 As Short)
        Dim bt(3) As Byte
        bt = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(bt, 0)
        w2 = BitConverter.ToInt16(bt, 2)
    End Sub

    ''' <summary>
    ''' Same split for an Integer. On a little-endian machine, 65537 (00010001 hex) gives w1 = 1 and
    ''' w2 = 1.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        ' no test for size
        Try
            Dim bt(3) As Byte
            bt = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(bt, 0)
            w2 = BitConverter.ToInt16(bt, 2)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Byte1 is read as the low byte and Byte2 as the high byte on a little-endian machine, so
    ''' B2I(1, 2) returns 513.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim bytes() As Byte = New Byte() {Byte1, Byte2, 0}
        Return BitConverter.ToInt16(bytes, 0)
    End Function
    ''' <summary>
    ''' Treats a file as Unicode when its second byte is 0, as with UTF-16 little-endian text that
    ''' starts with an ASCII character. A missing file, or a file shorter than 2 bytes, gives False.
    ''' </summary>
    Public Function IsUniCode(ByVal Filename As String) As Boolean
        If IO.File.Exists(Filename) Then
            Dim rdr As FileStream = New FileStream(Filename, FileMode.Open, FileAccess.Read)
            If rdr.Length >= 2 Then
                Dim bytBuf(2) As Byte
                rdr.Read(bytBuf, 0, 2)
                rdr.Close()
                If bytBuf(1) = 0 Then
                    Return True
                End If
            End If
            rdr.Close()
        End If
        Return False
    End Function

End Module
