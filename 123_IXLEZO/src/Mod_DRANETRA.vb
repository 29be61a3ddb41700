' Runs one driver channel that connects a host process to a cFlexC connection through named
' shared-memory blocks. Main takes the project path and channel number from the command line.
' LoadVDF reads VDF.bin into the VDF table and into four dictionaries keyed by offset. Bearbeiten
' then loops on its own thread: it exchanges heartbeats, texts and flags in the status block,
' answers jobs from the job blocks via DRANETRA_Auftrag, and sends queued value changes in the
' callback block. Replies and events arrive on background threads, update dictionary values and
' queue them through Create_CB_Array under a lock on Aufträge_CallBack.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.Encoding
Imports System.Reflection

''' <summary>
''' Module state is shared by the Bearbeiten thread, the cFlexC event handlers and the background
''' threads those handlers start. The code takes SyncLock on Aufträge_CallBack and, in some places,
''' on AreaDict.
''' </summary>
Public Module Mod_DRANETRA

    ''' <summary>
    ''' Maximales ID für Gruppen
    ''' </summary>
    Public Const MaxGR As Integer = 256

    ''' <summary>
    ''' Maximales ID für Prozessvariable
    ''' </summary>
    Public Const MaxPV As Integer = 256


#Region "Member"
    Public glb_Info As String = ""
    ''' <summary>
    ''' True from the start of Bearbeiten until DRANETRA_Auftrag has started a cFlexC connection.
    ''' While it is True, each job rebuilds the connection, and the timed polls in Bearbeiten wait
    ''' for it to turn False.
    ''' </summary>
    Private DriverInit As Boolean = False
    ''' <summary>
    ''' Text of the command line before "/NR=", trimmed. It is copied to strProjektDotNetPfad and
    ''' used as the folder for VDF.bin and for the .FENC file.
    ''' </summary>
    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    Public strKanalNR As String = ""
    ''' <summary>
    ''' Channel number from the command line plus one, e.g. "/NR=3" gives 4. It is the suffix of
    ''' every shared-memory name and of the .FENC file name, and LoadVDF keeps only variables whose
    ''' Kopplung byte equals it.
    ''' </summary>
    Public IntKanalNR As Integer = 0
    Public MaxKanäle As Integer = 255
    Public GlobalName_hashtable As New Hashtable
    ''' <summary>
    ''' Pending callback entries (VDF_VAR values). Create_CB_Array adds them from reply threads and
    ''' Bearbeiten drains them in batches. Both sides lock on this list, and entries leave from the
    ''' front in the order they were added.
    ''' </summary>
    Public Aufträge_CallBack As New ArrayList
    ''' <summary>
    ''' Text padded to 512 characters and written to status words 768 onward when the host raises
    ''' the Starting word.
    ''' </summary>
    Private strDriverName As String = "Vanderbilt FlexC v1.0"
    ''' <summary>
    ''' Host text taken from status words 512 to 767 on each Starting request. Zero bytes become
    ''' spaces and the result is trimmed.
    ''' </summary>
    Public StringInfo As String = "INIT"
    Public DebugMode As Integer = 0
    ''' <summary>
    ''' Latest error code from FlexCError. Bearbeiten copies a nonzero value into the Fehlercode
    ''' status word and resets this field to zero. Codes raised between two passes therefore
    ''' overwrite each other, and only the last one is reported.
    ''' </summary>
    Public glbFehlercode As Integer = 0
    ''' <summary>
    ''' The log texts Debug_infos, resString and DRANETRA_DEBUG grow by prepending the new line plus
    ''' vbCrLf, so the newest entry is always at the front.
    ''' </summary>
    Public Debug_infos As String = ""
    Public resString As String = ""
    ''' <summary>
    ''' Debug texts waiting for the host. DebugMeldung stops queueing at 1024 entries, and
    ''' Bearbeiten sends one entry per loop pass.
    ''' </summary>
    Dim Debugmeldungen As New Queue(Of String)
    Public DRANETRA_DEBUG As String = ""
    Public ShowDebugWindow As Boolean = False
    Private AnzahlTexte As Integer

    ''' <summary>
    ''' Descriptors of the five named maps opened by StartSM. Each map's matching bMemoryMap_ flag
    ''' below holds the result of its OpenMemory call, and StopSM closes only the maps whose flag is
    ''' True.
    ''' </summary>
    Private MemoryMap_DRANETRA_Job_Read As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Job_Write As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_CB As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Status As ModSharedMemory.MemoryMap
    Private MemoryMap_DRANETRA_Init As ModSharedMemory.MemoryMap
    Private bMemoryMap_DRANETRA_Job_Read As Boolean  'DRANETRA-Treiber
    Private bMemoryMap_DRANETRA_Job_Write As Boolean
    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean    'DRANETRA-Treiber mit Status
    Private bMemoryMap_DRANETRA_Init As Boolean

    Private BearbeitungsThread As System.Threading.Thread
    ''' <summary>
    ''' Loop condition of Bearbeiten. It is set when the host writes a nonzero Ending word or when
    ''' the host heartbeat times out. Once it is set, the loop finishes its current pass and StopSM
    ''' runs.
    ''' </summary>
    Public BeendenFlag As Boolean = False
    ''' <summary>
    ''' Port, user and PW outlive a single job. Each reconnect in DRANETRA_Auftrag therefore starts
    ''' from the values of the last topic that carried all three parts.
    ''' </summary>
    Private user As String
    Private PW As String
    Private Port As Integer

    ''' <summary>
    ''' Own heartbeat, written to the Lebenscounter_DRANETRA word. It rises by one whenever the
    ''' wall-clock second differs from the last one seen and wraps from 32767 to 1. Bearbeiten sets
    ''' it to -1 when the host asks the driver to end.
    ''' </summary>
    Public LZ_DRANETRA As Integer
    ''' <summary>
    ''' Last host heartbeat read from the Lebenscounter_CALROZO word. Each pass compares it with the
    ''' status block to detect a stalled host.
    ''' </summary>
    Public LZ_CALROZO As Integer
    Public OfflineMode As Boolean
    ''' <summary>
    ''' Last value seen in word 3 of the job read block. A job runs only when that word differs from
    ''' this value, by any amount and in either direction. For example, 16 then 17 runs one job, and
    ''' the host writing 17 again runs none.
    ''' </summary>
    Public m_Masterauftragszähler As Integer

#End Region
#Region "Enumerationen"

    ''' <summary>
    ''' The members are Int16 indexes into sm_Inhalt, the status block copied from offset 0 of the
    ''' status map. Word 0 has no name here, and words 512 onward and 768 onward hold the two text
    ''' areas.
    ''' </summary>
    Private Enum SM_DRANETRA_Status
        Starting = 1
        Working = 2
        CallBack = 3
        [Ending] = 4
        StringInfo = 5
        Lebenscounter_DRANETRA = 6
        Lebenscounter_CALROZO = 7
        DebugMode = 8
        Fehlercode = 9
    End Enum

#End Region
#Region "Variablen"
    ''' <summary>
    ''' Heartbeat watch: T1_CALROZO holds the second of the last check, and T2_CALROZO counts the
    ''' second changes since the host counter last moved.
    ''' </summary>
    Private T1_CALROZO As Integer
    Private T2_CALROZO As Integer
    ''' <summary>
    ''' Twenty words copied from the init map when the host raises Starting. DRANETRA_Auftrag reads
    ''' element 14.
    ''' </summary>
    Public VKKInit(19) As Int16
    Private sTopicName As String
    ''' <summary>
    ''' Active connection. It is Nothing before the first job and after an offline job.
    ''' DRANETRA_Auftrag ends and replaces it whenever DriverInit is True, and both the timed polls
    ''' and the event handlers call it.
    ''' </summary>
    Public mFlexC As cFlexC
    ''' <summary>
    ''' Times of the last area and zone polls. Bearbeiten compares them with AreaPollIntervall and
    ''' ZonePollIntervall, which are given in minutes.
    ''' </summary>
    Private LastAreaUpdate As DateTime
    Private LastZoneUpdate As DateTime
    ''' <summary>
    ''' Channel variables keyed by their VDF Offset, one dictionary for each DatenBereich 0 to 3.
    ''' The values are PV_Struct copies, but a structure copy shares its Wert array reference.
    ''' Writing myKey.Wert(i) therefore also changes the array held by VDF(GR, PV) and by the
    ''' dictionary entry.
    ''' </summary>
    Private ZoneDict As New Dictionary(Of Int32, PV_Struct)
    Private AreaDict As New Dictionary(Of Int32, PV_Struct)
    Private MGDict As New Dictionary(Of Int32, PV_Struct)
    Private DoorDict As New Dictionary(Of Int32, PV_Struct)
    ''' <summary>
    ''' Minutes between timed area and zone polls. LoadVDF overwrites them only with a Vorgabe above
    ''' 5; otherwise 10 and 5 stay.
    ''' </summary>
    Private AreaPollIntervall As Integer = 10
    Private ZonePollIntervall As Integer = 5
    ''' <summary>
    ''' Definition table indexed (group, variable). It has 257 slots per dimension because VB array
    ''' bounds are inclusive. LoadVDF fills variables 0 to 255 of each group found in the file.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct
    Private gsGlobalName As String
    ''' <summary>
    ''' Fields of the job being run. Each DRANETRA_Auftrag call overwrites them, and the method's
    ''' closing log line reads them again.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    ''' <summary>
    ''' Number of cFlexC events received, wrapping from above 32000 back to 1. The eventcounter job
    ''' and the Datenbereich 10 / Offset 2 read job report it.
    ''' </summary>
    Private eventCounter As Int16 = 0
#End Region

    ''' <summary>
    ''' Queues a text for the host. Once 1024 texts are waiting, new ones are dropped, which bounds
    ''' the queue while the host is not taking texts.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        If Debugmeldungen.Count < 1024 Then
            Debugmeldungen.Enqueue(Instring)
        End If
    End Sub


    ''' <summary>
    ''' Opens the five per-channel maps with fixed byte sizes: job read and job write 4096, callback
    ''' 8192, status 2048, init 1024. The names end in IntKanalNR, so with /NR=3 the status map is
    ''' "DRANETRA_STATUS_4". Bearbeiten calls this before its first read. Main must have set
    ''' IntKanalNR first, otherwise all names end in 0.
    ''' </summary>
    Public Sub StartSM()

        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 4096
        ' Each open result is kept so StopSM can skip maps that failed to open.
        bMemoryMap_DRANETRA_Job_Read = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Read)

        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Write = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Write)

        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_CB.MemoryLength = 8192
        bMemoryMap_DRANETRA_CB = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_CB)

        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 2048
        bMemoryMap_DRANETRA_Status = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Status)

        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Init.MemoryLength = 1024
        bMemoryMap_DRANETRA_Init = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Init)
        Dim VKKInit_map((MemoryMap_DRANETRA_Init.MemoryLength \ 2) - 1) As Int16


    End Sub

    ''' <summary>
    ''' Releases the maps opened by StartSM; Bearbeiten calls it after its loop. The status map is
    ''' cleared first. Each map is then closed only if its open flag is set, and every flag is
    ''' reset, so a second call does nothing.
    ''' </summary>
    Public Sub StopSM()


        If bMemoryMap_DRANETRA_Status = True Then
            ' p has 11 elements (0 to 10) and only ever holds zeros. The copy below therefore
            ' writes zeros over the first status words, among them Starting, Working, CallBack,
            ' Ending, both heartbeats, DebugMode and Fehlercode.
            Static p(10) As Int16
            p(0) = 0
            p(1) = 0
            p(2) = 0
            p(3) = 0
            p(4) = 0

            ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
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
    ''' Entry point. It strips the executable part from the raw command line, reads the project path
    ''' and channel from "/NR=", loads VDF.bin and starts Bearbeiten. Example: for "prog.exe" proj
    ''' /NR=3 the rest after the .exe cut is " proj /NR=3". That gives strProjektPfad "proj",
    ''' strKanalNR "3" and IntKanalNR 4.
    ''' </summary>
    Public Sub Main()
        Dim Kommandozeile As String = Environment.CommandLine
        Dim i As Integer = 0

        ' The .vshost.exe part is 11 characters long and Left keeps i + 11 characters. The cut
        ' therefore also takes the next character, typically a closing quote or a space.
        i = InStr(1, Kommandozeile.ToLower, ".vshost.exe", CompareMethod.Binary)
        If i > 0 Then
            Dim sRestString As String = Left(Kommandozeile, i + 11)
            Kommandozeile = Right(Kommandozeile, Kommandozeile.Length - sRestString.Length)
        End If

        ' Same cut for the real executable: ".exe" spans positions i to i + 3, and Left keeps i +
        ' 4 characters, one past it. The search runs on the lowercased text, so "PROG.EXE" matches
        ' too.
        i = InStr(1, Kommandozeile.ToLower, ".exe", CompareMethod.Binary)
        If i > 0 Then
            Dim sRestString As String = Left(Kommandozeile, i + 4)
            Kommandozeile = Right(Kommandozeile, Kommandozeile.Length - sRestString.Length)
        End If

        ' The /NR= search is case-sensitive and runs on the original text. Without the marker, the
        ' path stays empty and IntKanalNR stays 0. The maps and the .FENC name then end in 0, and
        ' VDF.bin is looked up relative to the working folder.
        If InStr(1, Kommandozeile, "/NR=", CompareMethod.Binary) > 0 Then
            strProjektPfad = Left(Kommandozeile, InStr(1, Kommandozeile, "/NR=", CompareMethod.Binary) - 1).Trim
            ' Everything after "/NR=" is the channel text: the marker starts at position p, so
            ' Length - p - 3 characters remain. CInt needs that text to be an integer.
            strKanalNR = Right(Kommandozeile, Kommandozeile.Length - InStr(1, Kommandozeile, "/NR=", CompareMethod.Binary) - 3)
            IntKanalNR = CInt(strKanalNR) + 1
        End If

        strProjektDotNetPfad = strProjektPfad
        ' VDF.bin must be loaded before the thread starts, because the first job reads the
        ' dictionaries and poll settings it fills.
        LoadVDF(IO.Path.Combine(strProjektDotNetPfad, "VDF.bin"))
        ' A new Thread is a foreground thread by default, so the process keeps running after Main
        ' returns, until Bearbeiten ends.
        BearbeitungsThread = New System.Threading.Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()
    End Sub

    ''' <summary>
    ''' Reads an INI-style file and returns False when the file is missing or reading throws, True
    ''' otherwise. The text is split at "[" and each part at CRLF. The first line, minus "]" and
    ''' lowercased, is the section type; e.g. "[FENC-INI]" gives "fenc-ini".
    ''' </summary>
    Public Function LoadINI(ByVal Filename As String) As Boolean
        Try
            Dim INIString As String = ""
            If System.IO.File.Exists(Filename) Then
                Using inF As New System.IO.StreamReader(Filename)
                    INIString = inF.ReadToEnd
                End Using


                If INIString.Length > 0 Then
                    Dim ArrayINISection As String() = INIString.Split(New String() {"["}, StringSplitOptions.RemoveEmptyEntries)
                    For i As Integer = 0 To ArrayINISection.Length - 1
                        Dim ArrayINISectionElement As String() = ArrayINISection(i).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                        If ArrayINISectionElement.Length > 0 Then
                            Dim SectionType As String = ArrayINISectionElement(0).Replace("]", "").ToLower
                            Select Case SectionType
                                Case "fenc-ini"
                            End Select
                        End If
                    Next
                End If
            Else
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds VDF and the four channel dictionaries from VDF.bin. The file holds one 3840-byte
    ''' block per group, and inside a block each field is a table of 256 bytes or 256 two-byte words
    ''' indexed by variable number. Returns True after parsing, False when reading throws, and the
    ''' default False when the file is missing. Errors for single variables are logged to resString
    ''' and parsing continues.
    ''' </summary>
    Public Function LoadVDF(ByVal FilenameB As String) As Boolean
        Try
            Dim FileSize As Integer
            Dim VDF_File_Variante As Short = 8
            If System.IO.File.Exists(FilenameB) = True Then
                Dim VDF_FileStream As System.IO.FileStream
                VDF_FileStream = New System.IO.FileStream(FilenameB, IO.FileMode.Open, IO.FileAccess.Read)
                Dim byVDF_FileArray(2) As Byte
                FileSize = VDF_FileStream.Length

                ' The group count is FileSize / 3840, rounded by CShort: 7680 bytes give 2 groups.
                ' A 5760-byte file (1.5) also gives 2 by banker's rounding. The reads for its
                ' second group then run past the data and throw inside the per-variable Try, which
                ' logs them as EX99.1.
                VDF_File_Variante = CShort(FileSize / 3840)
                Dim StartOffset As Integer
                ' VB array bounds are inclusive, so the buffer has FileSize + 1 bytes and the last
                ' byte stays 0.
                Dim buffer_As_byte(FileSize) As Byte
                VDF_FileStream.Read(buffer_As_byte, 0, FileSize)
                VDF_FileStream.Close()
                For GR As Short = 0 To VDF_File_Variante - 1
                    StartOffset = GR * 6912 + 3840

                    ' Each group starts at GR * 3840; e.g. group 1 starts at byte 3840.
                    StartOffset = GR * 3840
                    For PV As Short = 0 To CShort(MaxPV - 1)
                        Try
                            With VDF(GR, PV)
                                .PV = PV
                                .GR = GR
                                ' Byte tables, each indexed by PV: type at +0, Kopplung at +256,
                                ' station at +512, Anzahl at +1536, Modus at +1792, Intervall at
                                ' +2048.
                                .VariablenTyp = buffer_As_byte(PV + StartOffset)
                                .Kopplung = buffer_As_byte(PV + 256 + StartOffset)
                                .StationsNR = buffer_As_byte(PV + 512 + StartOffset)
                                .DatenBereich = B2I(buffer_As_byte(PV + 768 + StartOffset), buffer_As_byte(PV * 2 + 2816 + StartOffset + 1))
                                ' Word tables use two bytes per PV, low byte first via B2I: Offset
                                ' at +1024, Vorgabe at +2304, array length at +3328. For group 1,
                                ' PV 5 the Offset bytes are at 3840 + 1024 + 10 = 4874 and 4875.
                                .Offset = B2I(buffer_As_byte(PV * 2 + 1024 + StartOffset), buffer_As_byte(PV * 2 + 1024 + StartOffset + 1))
                                ' An array-of-integer variable stores its length minus one, so a
                                ' stored 3 gives Anzahl 4 and Wert(0 To 3). Every other type gets
                                ' a one-element Wert, whatever its Anzahl byte says.
                                If .VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                    .Anzahl = CShort(B2I(buffer_As_byte(PV * 2 + 3328 + StartOffset), buffer_As_byte(PV * 2 + 1 + 3328 + StartOffset)) + 1)
                                    ReDim .Wert(.Anzahl - 1)
                                Else
                                    .Anzahl = buffer_As_byte(PV + 1024 + 512 + StartOffset)
                                    ReDim .Wert(0)
                                End If
                                .Vorgabe = B2I(buffer_As_byte(PV * 2 + 2304 + StartOffset), buffer_As_byte(PV * 2 + 1 + 2304 + StartOffset))
                                .Modus = buffer_As_byte(PV + 1792 + StartOffset)
                                .Intervall = buffer_As_byte(PV + 2048 + StartOffset)
                            End With
                        Catch ex As Exception
                            resString = "EX99.1: " & ex.ToString & vbCrLf & resString
                        End Try

                        Try
                            ' Only variables coupled to this channel and with an Offset above 0
                            ' are used. DatenBereich 0 to 3 select the zone, area, mapping gate or
                            ' door dictionary, keyed by Offset. For a repeated Offset the first
                            ' variable in group/variable order wins. DatenBereich 10 holds
                            ' settings, selected by Offset.
                            If VDF(GR, PV).Kopplung = IntKanalNR And VDF(GR, PV).Offset > 0 Then
                                Select Case VDF(GR, PV).DatenBereich
                                    Case 0
                                        If Not ZoneDict.ContainsKey(VDF(GR, PV).Offset) Then
                                            ZoneDict.Add(VDF(GR, PV).Offset, VDF(GR, PV))
                                            DRANETRA_DEBUG = "ZONE (" & CStr(VDF(GR, PV).VariablenTyp) & "): " & CStr(GR) & "/" & CStr(PV) & "/" & VDF(GR, PV).Offset & "/" & VDF(GR, PV).Anzahl & " " & VDF(GR, PV).Wert.Length & vbCrLf & DRANETRA_DEBUG
                                        End If
                                    Case 1 'Bereich
                                        If Not AreaDict.ContainsKey(VDF(GR, PV).Offset) Then
                                            AreaDict.Add(VDF(GR, PV).Offset, VDF(GR, PV))
                                            DRANETRA_DEBUG = "AREA (" & CStr(VDF(GR, PV).VariablenTyp) & "): " & CStr(GR) & "/" & CStr(PV) & "/" & VDF(GR, PV).Offset & "/" & VDF(GR, PV).Anzahl & " " & VDF(GR, PV).Wert.Length & vbCrLf & DRANETRA_DEBUG
                                        End If
                                    Case 2 'Mapping Gate
                                        If Not MGDict.ContainsKey(VDF(GR, PV).Offset) Then
                                            MGDict.Add(VDF(GR, PV).Offset, VDF(GR, PV))
                                            DRANETRA_DEBUG = "MG (" & CStr(VDF(GR, PV).VariablenTyp) & "): " & CStr(GR) & "/" & CStr(PV) & "/" & VDF(GR, PV).Offset & "/" & VDF(GR, PV).Anzahl & " " & VDF(GR, PV).Wert.Length & vbCrLf & DRANETRA_DEBUG
                                        End If
                                    Case 3 'Tür
                                        If Not DoorDict.ContainsKey(VDF(GR, PV).Offset) Then
                                            DoorDict.Add(VDF(GR, PV).Offset, VDF(GR, PV))
                                            DRANETRA_DEBUG = "DOOR (" & CStr(VDF(GR, PV).VariablenTyp) & "): " & CStr(GR) & "/" & CStr(PV) & "/" & VDF(GR, PV).Offset & "/" & VDF(GR, PV).Anzahl & " " & VDF(GR, PV).Wert.Length & vbCrLf & DRANETRA_DEBUG
                                        End If
                                    Case 10
                                        Select Case VDF(GR, PV).Offset
                                            Case 3 'Poll Intervall
                                                ' Offset 3 sets cFlexC.PollIntervall on the class
                                                ' itself, so it applies before any connection
                                                ' exists. A Vorgabe of 7 or less falls back to 30.
                                                If VDF(GR, PV).Vorgabe > 7 Then
                                                    cFlexC.PollIntervall = CInt(VDF(GR, PV).Vorgabe)
                                                Else
                                                    cFlexC.PollIntervall = 30
                                                End If
                                            ' Offset 5: a Vorgabe of 1 shows the debug window, and
                                            ' any other value hides it.
                                            Case 5
                                                If VDF(GR, PV).Vorgabe = 1 Then
                                                    ShowDebugWindow = True
                                                Else
                                                    ShowDebugWindow = False
                                                End If
                                                DRANETRA_DEBUG = "max. Poll Intervall = " & cFlexC.PollIntervall & vbCrLf & DRANETRA_DEBUG
                                            ' Offsets 300 and 301 set the area and zone poll
                                            ' minutes. Values of 5 or less keep the current
                                            ' setting.
                                            Case 300
                                                If VDF(GR, PV).Vorgabe > 5 Then
                                                    AreaPollIntervall = VDF(GR, PV).Vorgabe
                                                End If
                                                DRANETRA_DEBUG = "Area Poll Intervall = " & AreaPollIntervall & vbCrLf & DRANETRA_DEBUG
                                            Case 301
                                                If VDF(GR, PV).Vorgabe > 5 Then
                                                    ZonePollIntervall = VDF(GR, PV).Vorgabe
                                                End If
                                                DRANETRA_DEBUG = "Zone Poll Intervall = " & ZonePollIntervall & vbCrLf & DRANETRA_DEBUG
                                            ' Offset 404: a Vorgabe of 1 starts in offline mode,
                                            ' in which DRANETRA_Auftrag answers jobs without any
                                            ' connection.
                                            Case 404
                                                If VDF(GR, PV).Vorgabe = 1 Then
                                                    OfflineMode = True
                                                    Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos

                                                Else
                                                    OfflineMode = False
                                                    Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos
                                                End If
                                        End Select
                                End Select
                            End If
                        Catch ex As Exception
                            resString = "EX99.2: " & ex.ToString & vbCrLf & resString
                        End Try
                    Next
                Next
                Return True
            End If
        Catch ex As Exception
            resString = "EX98: " & ex.ToString & vbCrLf & resString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Joins two bytes little-endian: Byte1 is the low byte and Byte2 the high byte. B2I(&amp;H34,
    ''' &amp;H12) is &amp;H1234 = 4660, and B2I(255, 255) is -1. ToInt16 does not read the third
    ''' array byte.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

        Return BitConverter.ToInt16(New Byte() {Byte1, Byte2, 0}, 0)
    End Function

    ''' <summary>
    ''' XORs each character code with 129. Because x Xor k Xor k = x, the same function both encodes
    ''' and decodes. Example: "A" (65) becomes character 192, which turns back into 65.
    ''' DRANETRA_Auftrag uses it on the third topic part.
    ''' </summary>
    Public Function XOREncryptDecrypt(ByVal s As [String]) As [String]
        Dim key As Integer = 129
        Dim chs As New StringBuilder(s)
        Dim res As New StringBuilder(s.Length)
        Dim x As [Char]

        For i As Integer = 0 To s.Length - 1
            x = chs(i)
            x = ChrW(AscW(x) Xor key)
            res.Append(x)
        Next

        Return res.ToString()
    End Function

    ''' <summary>
    ''' Worker loop of the channel, running about every 5 ms until BeendenFlag is set. Each pass
    ''' reads the status block and handles the stop request, debug texts, the Starting handshake,
    ''' both heartbeats, error codes and one callback batch. It writes the status block back if
    ''' anything changed, then runs a new job from the job read block and the timed polls. StopSM
    ''' releases the maps when the loop ends.
    ''' </summary>
    Public Sub Bearbeiten()
        Dim Ereignissekunde As Integer = Second(Now)
        ' 1024 words match the 2048-byte status map, and 2048 words match the 4096-byte job map.
        Dim sm_Inhalt(1023), sm_Inhalt2(2047), sm_Init_Inhalt(2047) As Int16
        Dim StatusChanged As Boolean
        ' DriverInit True makes the first job build the connection.
        DriverInit = True
        StartSM()
        ' The poll clocks start now, so the first timed area and zone polls come one interval
        ' after start. DRANETRA_Auftrag sends the initial polls when it connects.
        LastAreaUpdate = DateTime.Now
        LastZoneUpdate = DateTime.Now

        Do Until BeendenFlag = True

            StatusChanged = False

            ' sm_Inhalt is edited in place during the pass and written back only when
            ' StatusChanged is set. On quiet passes the host's words are not rewritten.
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, sm_Inhalt, 0, sm_Inhalt.Length)

            ' The SM_DRANETRA_Status members are word indexes into the status map. A nonzero Ending
            ' word ends the loop, and LZ_DRANETRA = -1 marks the stop.
            If sm_Inhalt(SM_DRANETRA_Status.Ending) <> 0 Then
                LZ_DRANETRA = -1
                BeendenFlag = True
            End If

            DebugMode = sm_Inhalt(SM_DRANETRA_Status.DebugMode)

            ' One queued debug text per pass goes to words 768 to 1023, the same area the driver
            ' name uses. StringInfo = 2 tells the host it is a debug text, while 1 marks the name.
            If Debugmeldungen.Count > 0 Then

                Dim sBasis As Integer = 768 'StringInfo
                Dim s As String = Debugmeldungen.Dequeue.PadRight(512)
                Dim byHigh As Byte, byLow As Byte, int16index As Int16

                ' Packs two characters per word, the first into the high byte: "AB" becomes
                ' &H4142. Mid is 1-based, so word ik takes characters 2*ik+1 and 2*ik+2. Padding
                ' to 512 fills all 256 words.
                For ik As Integer = 0 To 255
                    byHigh = Asc(Mid(s, ik * 2 + 1, 1))
                    byLow = Asc(Mid(s, ik * 2 + 2, 1))
                    int16index = CInt(Val("&H" & Right("00" & Hex(byHigh), 2) & Right("00" & Hex(byLow), 2)))
                    sm_Inhalt(sBasis + ik) = int16index
                Next

                sm_Inhalt(SM_DRANETRA_Status.StringInfo) = 2
                StatusChanged = True

            End If

            ' Starting handshake: the host sets the Starting word to 1. In the same pass the
            ' driver clears it, reads the host text, writes its own name with StringInfo = 1 and
            ' loads VKKInit from the init map.
            If sm_Inhalt(SM_DRANETRA_Status.Starting) = 1 Then
                sm_Inhalt(SM_DRANETRA_Status.Starting) = 0
                Dim sStringInfo As String = ""
                Dim High_low(2) As Byte, IB_Low As Char, IB_High As Char
                Dim ibasis As Integer = 512 'StringInfo
                For i As Integer = 0 To 255
                    ' Reading uses the opposite byte order to writing: the low byte of each word
                    ' is the first character. Word &H4241 gives "AB". Zero bytes become spaces,
                    ' and Trim removes the padding.
                    High_low = BitConverter.GetBytes(sm_Inhalt(ibasis + i))
                    IB_High = Chr(High_low(0))
                    If High_low(0) = 0 Then IB_High = " "
                    IB_Low = Chr(High_low(1))
                    If High_low(1) = 0 Then IB_Low = " "
                    If IB_High <> Nothing Then sStringInfo &= IB_High
                    If IB_Low <> Nothing Then sStringInfo &= IB_Low
                Next
                StringInfo = sStringInfo.Trim

                Dim sBasis As Integer = 768 'StringInfo
                Dim s1 As String = strDriverName.PadRight(512)
                Dim byHigh As Byte, byLow As Byte, int16index As Int16

                For ik As Integer = 0 To 255
                    byHigh = Asc(Mid(s1, ik * 2 + 1, 1))
                    byLow = Asc(Mid(s1, ik * 2 + 2, 1))
                    int16index = CInt(Val("&H" & Right("00" & Hex(byHigh), 2) & Right("00" & Hex(byLow), 2)))
                    sm_Inhalt(sBasis + ik) = int16index
                Next

                sm_Inhalt(SM_DRANETRA_Status.StringInfo) = 1
                StatusChanged = True
                ' VKKInit is refreshed only here, so its values change only when the host raises
                ' Starting again.
                ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)
            End If


            ' Counts second changes, not elapsed seconds. Each pass compares Second(Now) with the
            ' last value, so with a pass every 5 ms the counter rises by one per second; 32767
            ' wraps to 1.
            If Ereignissekunde <> Second(Now) Then
                Ereignissekunde = Second(Now)
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                sm_Inhalt(SM_DRANETRA_Status.Lebenscounter_DRANETRA) = LZ_DRANETRA
                StatusChanged = True
            End If

            ' The host heartbeat is watched here. Each time the second changes while the host
            ' counter stays the same, T2_CALROZO grows. After more than 30 such ticks the driver stops
            ' and releases the maps. Any change of the host counter resets the wait.
            If LZ_CALROZO <> sm_Inhalt(SM_DRANETRA_Status.Lebenscounter_CALROZO) Then
                LZ_CALROZO = sm_Inhalt(SM_DRANETRA_Status.Lebenscounter_CALROZO)
                T1_CALROZO = Second(Now)
                T2_CALROZO = 0
            Else
                If T1_CALROZO <> Second(Now) Then
                    T1_CALROZO = Second(Now)
                    T2_CALROZO += 1
                    If T2_CALROZO > 30 Then
                        BeendenFlag = True
                    End If
                End If
            End If

            ' A nonzero code from FlexCError is handed over once and then cleared, so each code is
            ' reported in only one pass.
            If glbFehlercode <> 0 Then
                sm_Inhalt(SM_DRANETRA_Status.Fehlercode) = glbFehlercode
                glbFehlercode = 0
                StatusChanged = True
            End If


            SyncLock Aufträge_CallBack
                ' A batch is built only when entries are waiting and the host has cleared the
                ' CallBack word to 0, e.g. through ClearCB. A nonzero word means the previous
                ' batch is still unread, so new entries stay queued.
                If Aufträge_CallBack.Count > 0 AndAlso sm_Inhalt(SM_DRANETRA_Status.CallBack) = 0 Then

                    ' The callback block layout is: word 0 holds the number of words used
                    ' including itself, then for each entry GR, PV, Anzahl, then Offset (only for
                    ' array-of-integer variables), then Anzahl values. Example: one scalar entry
                    ' GR 1, PV 5, value 3 gives 5, 1, 5, 1, 3. Entries that do not fit into the
                    ' 4096 words of the 8192-byte map wait for the next batch.
                    Dim sm_Inhalt_CB((MemoryMap_DRANETRA_CB.MemoryLength \ 2) - 1) As Int16
                    Dim CallBackAdress As Integer = 0
                    Dim AuftragErledigt As Integer = 0
                    For Each Parameter As VDF_VAR In Aufträge_CallBack
                        ' Words needed for one entry: GR, PV and Anzahl, plus the values, plus one
                        ' for Offset when VDF marks the variable as type 8 (VDF_ARRAY_OF_INTEGER).
                        ' A scalar entry needs 4 words, and a 4-value array needs 8.
                        Dim Länge As Integer = 3 + Parameter.Anzahl
                        If VDF(Parameter.GR, Parameter.PV).VariablenTyp = 8 Then Länge += 1
                        ' CallBackAdress is the last written index. With CallBackAdress at 4090, a
                        ' 4-word entry ends at 4094 and fits. A 6-word entry would end at 4096,
                        ' beyond index 4095, so the batch closes.
                        If CallBackAdress + Länge > sm_Inhalt_CB.Length - 1 Then Exit For
                        CallBackAdress += 1
                        sm_Inhalt_CB(CallBackAdress) = CInt(Parameter.GR)
                        CallBackAdress += 1
                        sm_Inhalt_CB(CallBackAdress) = CInt(Parameter.PV)
                        CallBackAdress += 1
                        sm_Inhalt_CB(CallBackAdress) = CInt(Parameter.Anzahl)
                        If VDF(Parameter.GR, Parameter.PV).VariablenTyp = 8 Then
                            CallBackAdress += 1
                            sm_Inhalt_CB(CallBackAdress) = CInt(Parameter.Offset)
                        End If
                        ' Values come from Parameter.Array in order. An entry with Anzahl 0 writes
                        ' only its header words.
                        For i As Integer = 0 To CInt(Parameter.Anzahl - 1)
                            CallBackAdress += 1
                            Dim WertInd As Int16
                            If Not Parameter.Array Is Nothing Then
                                If i < Parameter.Array.Length Then
                                    WertInd = Parameter.Array(i)
                                End If
                            End If
                            sm_Inhalt_CB(CallBackAdress) = WertInd
                        Next
                        AuftragErledigt += 1
                    Next
                    ' Word 0 is written last because only now is the length known: last index plus
                    ' one.
                    sm_Inhalt_CB(0) = CallBackAdress + 1
                    ' The CallBack word gets the number of entries in the block. The host takes a
                    ' nonzero count as the signal to read the callback map.
                    sm_Inhalt(SM_DRANETRA_Status.CallBack) = CInt(AuftragErledigt)
                    ' Math.Max removes at least one entry. If even the first entry is too long for
                    ' the block, it is dropped, so it cannot hold back the rest of the queue.
                    Aufträge_CallBack.RemoveRange(0, Math.Max(AuftragErledigt, 1))
                    StatusChanged = True

                    ' The callback block is written here, inside the lock. The CallBack count
                    ' reaches the status map only at the status write below, so the data is in
                    ' place before the host sees the count.
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_CB, sm_Inhalt_CB, 0, sm_Inhalt_CB.Length)

                End If
            End SyncLock


            If Ereignissekunde <> Second(Now) Then
                Ereignissekunde = Second(Now)
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                sm_Inhalt(SM_DRANETRA_Status.Lebenscounter_DRANETRA) = LZ_DRANETRA
                StatusChanged = True
            End If
            ' Status is written at most once per pass, after all of the changes above.
            If StatusChanged = True Then '@ Status
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, sm_Inhalt, 0, sm_Inhalt.Length)
            End If

            'Aufträge holen

            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, sm_Inhalt2, 0, sm_Inhalt2.Length)
            ' Word 3 of the job read block is the host's job counter.
            If m_Masterauftragszähler <> sm_Inhalt2(3) Then
                m_Masterauftragszähler = sm_Inhalt2(3)

                Dim sServerName, sGlobalName As String
                Dim sTypeDescr As String


                ' Job layout in words: 300 header words from index 0, then three texts of 256
                ' words (512 characters) at 1024, 1280 and 1536. These constants are used as Int16
                ' indexes into sm_Inhalt2. iVKKDat has 300 elements because VB bounds are
                ' inclusive.
                Const VKKMAuftragLänge = 299
                Const VKKMAuftragAdrAuftrag = 0
                Const VKKMAuftragAdrServerName = 1024
                Const VKKMAuftragAdrTopicName = 1280
                Const VKKMAuftragAdrGlobalName = 1536


                Dim iVKKDat(VKKMAuftragLänge) As Int16

                'Zu bearbeitendes Array füllen
                Dim High_low(2) As Byte, IB_Low As Char, IB_High As Char

                Dim ibasis As Integer

                sTypeDescr = ""

                '*************************************************************************************************
                'eigenen Auftragsinhalt
                ibasis = VKKMAuftragAdrServerName 'Byteoffset im Shar. Memory Job_Write
                sTypeDescr = ""
                ' Same decoding as the Starting text: low byte first, zero bytes as spaces,
                ' trimmed afterwards. The text at 1024 becomes the server name, the one at 1280
                ' the topic, and the one at 1536 the global name.
                For i As Integer = 0 To 255
                    High_low = BitConverter.GetBytes(sm_Inhalt2(ibasis + i))
                    IB_High = Chr(High_low(0))
                    If High_low(0) = 0 Then IB_High = " "
                    IB_Low = Chr(High_low(1))
                    If High_low(1) = 0 Then IB_Low = " "
                    If IB_High <> Nothing Then sTypeDescr &= IB_High
                    If IB_Low <> Nothing Then sTypeDescr &= IB_Low
                Next


                '*************************************************************************************************
                '*************************************************************************************************
                sServerName = sTypeDescr.Trim

                'eigenen Auftragsinhalt
                ibasis = VKKMAuftragAdrTopicName 'Byteoffset im Shar. Memory Job_Write
                sTypeDescr = ""
                For i As Integer = 0 To 255
                    High_low = BitConverter.GetBytes(sm_Inhalt2(ibasis + i))
                    IB_High = Chr(High_low(0))
                    If High_low(0) = 0 Then IB_High = " "
                    IB_Low = Chr(High_low(1))
                    If High_low(1) = 0 Then IB_Low = " "
                    If IB_High <> Nothing Then sTypeDescr &= IB_High
                    If IB_Low <> Nothing Then sTypeDescr &= IB_Low
                Next


                '*************************************************************************************************
                '*************************************************************************************************
                sTopicName = sTypeDescr.Trim

                'eigenen Auftragsinhalt
                ibasis = VKKMAuftragAdrGlobalName 'Byteoffset im Shar. Memory Job_Write
                sTypeDescr = ""
                For i As Integer = 0 To 255
                    High_low = BitConverter.GetBytes(sm_Inhalt2(ibasis + i))
                    IB_High = Chr(High_low(0))
                    If High_low(0) = 0 Then IB_High = " "
                    IB_Low = Chr(High_low(1))
                    If High_low(1) = 0 Then IB_Low = " "
                    If IB_High <> Nothing Then sTypeDescr &= IB_High
                    If IB_Low <> Nothing Then sTypeDescr &= IB_Low
                Next

                '*************************************************************************************************
                '*************************************************************************************************
                sGlobalName = sTypeDescr.Trim
                '*************************************************************************************************

                Array.Copy(sm_Inhalt2, 0, iVKKDat, 0, iVKKDat.Length)
                ' Runs the job on this thread, so a reconnect or the 500 ms wait of an offline job
                ' delays the whole loop, heartbeats included. The counter is cast to Short to
                ' serve as the job number.
                DRANETRA_Auftrag(CShort(m_Masterauftragszähler), iVKKDat, sServerName, sTopicName, sGlobalName)

            End If

            ' Timed polls run only once a connection exists. AreaPollIntervall 10 means more than
            ' 600 seconds since LastAreaUpdate. Because each poll resets its clock, requests then
            ' repeat about once per interval.
            If DriverInit = False AndAlso Not mFlexC Is Nothing Then
                If (DateTime.Now - LastAreaUpdate).TotalSeconds > AreaPollIntervall * 60 Then
                    mFlexC.SendMessage(REQUESTTYPE.REQ_AREA_STATUS, 0)
                    LastAreaUpdate = DateTime.Now
                    Debug_infos = "POLL AREA STATUS" & vbCrLf & Debug_infos
                End If
                If (DateTime.Now - LastZoneUpdate).TotalSeconds > ZonePollIntervall * 60 Then
                    mFlexC.SendMessage(REQUESTTYPE.REQ_ZONE_STATUS, 0)
                    LastZoneUpdate = DateTime.Now
                    Debug_infos = "POLL ZONE STATUS" & vbCrLf & Debug_infos
                End If
            End If

            ' The 5 ms pause sets the pass rate. Heartbeats and the host timeout follow the wall
            ' clock, not the number of passes.
            System.Threading.Thread.Sleep(5)
        Loop
        ' Reached by either exit: the host's Ending word or the heartbeat timeout.
        StopSM()

    End Sub

    ''' <summary>
    ''' Frees the callback handshake from the driver side by zeroing the CallBack word. It reads and
    ''' writes back only the first 101 status words, leaving the others alone.
    ''' </summary>
    Public Sub ClearCB()
        Dim sm_Inhalt(100) As Int16
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, sm_Inhalt, 0, sm_Inhalt.Length)
        sm_Inhalt(SM_DRANETRA_Status.CallBack) = 0
        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, sm_Inhalt, 0, sm_Inhalt.Length)
    End Sub
    ''' <summary>
    ''' Returns the CallBack word: the entry count of a batch the host has not yet cleared, or 0
    ''' when a new batch may be sent.
    ''' </summary>
    Public Function ReadCB() As Integer
        Dim sm_Inhalt(10) As Int16

        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, sm_Inhalt, 0, sm_Inhalt.Length)
        Return sm_Inhalt(SM_DRANETRA_Status.CallBack)
    End Function

    ''' <summary>
    ''' Handler for mFlexC.NewError. It stores the code for Bearbeiten to publish.
    ''' </summary>
    Private Sub FlexCError(ByVal sender As Object, ByVal e As NewFlexCErrorEventArgs)
        glbFehlercode = e.ErrorCode
    End Sub

    ''' <summary>
    ''' Runs one host job from iVKKDat and answers in the job write map. Words read: 1 job type, 13
    ''' GR, 14 PV, 15 variable type, 22 station, 23 data area, 24 offset, 25 count, 26 to 28 mode,
    ''' interval and array index; values start at word 30. Answers set word 7 to the job number (0
    ''' on failure) and word 8 to a result code: 0, 10000 for a failed connect, or 10001 for other
    ''' exceptions. Type 2 fills values and type 3 applies settings.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat As Int16(), ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Try

            ' Offline: the connection is ended and dropped after a 500 ms pause. Every job is then
            ' acknowledged with result 0, with words 7 and 8 set and the rest of the block echoed
            ' back.
            If OfflineMode = True Then
                If Not mFlexC Is Nothing Then
                    mFlexC.EndServer()
                    System.Threading.Thread.Sleep(500)
                    mFlexC = Nothing
                End If
                iVKKDat(7) = AuftragNR
                iVKKDat(8) = 0
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Exit Sub
            End If

            Dim VKKMAuftragAdrVarTypen As Integer = VKKInit(14)

            gAuftrag.AuftragNR = AuftragNR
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
            gAuftrag.AuffrischModus = iVKKDat(26)
            gAuftrag.Intervall = iVKKDat(27)
            gAuftrag.ArrayIndex = iVKKDat(28)
            gAuftrag.Auftragstyp = iVKKDat(1)
            DRANETRA_DEBUG = CStr(gAuftrag.GR) & "/" & CStr(gAuftrag.PV) & ":" & CStr(gAuftrag.AuftragNR) & " " & CStr(gAuftrag.Auftragstyp) & " " & gAuftrag.ArrayIndex & vbCrLf & DRANETRA_DEBUG

            Dim ZeilenNR As Integer = 0
            ' While DriverInit is True, every job first ends any old connection and builds a new
            ' one. DriverInit turns False only when StartServer returns, so a failed start is
            ' tried again on the next job.
            If DriverInit = True Then
                Try
                    If Not mFlexC Is Nothing Then
                        mFlexC.EndServer()
                        mFlexC = Nothing
                    End If

                    ' ZeilenNR marks how far setup got, and an exception is logged as
                    ' EX1.1.<ZeilenNR>. For example, a port text that CInt cannot convert gives
                    ' EX1.1.3.
                    ZeilenNR = 1
                    Dim sUser As String = ""
                    Dim sPW As String = ""
                    Debug_infos = "sServer: " & sServerName.Trim & " sTopic: " & sTopicName & vbCrLf & Debug_infos
                    ZeilenNR = 2
                    ' The topic format is port, user and password separated by Chr(255). All three
                    ' parts must be present, otherwise sUser and sPW stay empty. In that case the
                    ' earlier user and password fields are kept and passed to StartServer.
                    If InStr(1, sTopicName, Chr(255), CompareMethod.Binary) > 0 Then
                        ZeilenNR = 2
                        Dim sArray() As String = Split(sTopicName, Chr(255))
                        ZeilenNR = 3
                        If sArray.Length > 2 Then
                            Debug_infos = "init Auftrag -> " & sArray(0) & " " & sArray(1) & vbCrLf & Debug_infos
                            Port = CInt(sArray(0).Trim)
                            sUser = sArray(1).Trim
                            ZeilenNR = 4
                            ' The password part goes through XOREncryptDecrypt before use; the
                            ' port and user parts are only trimmed.
                            sPW = XOREncryptDecrypt(sArray(2))
                            ZeilenNR = 5
                        End If
                    End If

                    If sUser.Length > 0 Then user = sUser
                    If sPW.Length > 0 Then PW = sPW
                    ZeilenNR = 6
                    ' The three handlers are attached before StartServer runs, so they are already
                    ' in place for anything the connection raises during startup.
                    mFlexC = New cFlexC
                    AddHandler mFlexC.NewError, AddressOf FlexCError
                    AddHandler mFlexC.NewReply, AddressOf newFlexCReply
                    AddHandler mFlexC.NewEventMessage, AddressOf newFlexCEvent
                    ZeilenNR = 7
                    ' Looks for IXLEZO_<channel>.FENC in the project folder, then in the
                    ' application folder; e.g. IntKanalNR 4 gives IXLEZO_4.FENC. The fallback path
                    ' is used even if the file is not there either.
                    mFlexC.FilePath = strProjektDotNetPfad & "\IXLEZO_" & IntKanalNR & ".FENC"
                    If Not System.IO.File.Exists(mFlexC.FilePath) Then
                        mFlexC.FilePath = My.Application.Info.DirectoryPath.TrimEnd("\"c) & "\IXLEZO_" & IntKanalNR & ".FENC"
                    End If
                    ZeilenNR = 8
                    Debug_infos = mFlexC.FilePath & vbCrLf & Debug_infos
                    ZeilenNR = 9
                    ' If(a, b) returns a unless it is Nothing. user and PW start as Nothing, so
                    ' until a complete topic has arrived the empty sUser and sPW are passed.
                    mFlexC.StartServer(Port, If(user, sUser), If(PW, sPW))
                    ZeilenNR = 10
                    ' Cleared after StartServer, so later jobs reuse the connection and Bearbeiten
                    ' begins its timed polls.
                    DriverInit = False
                    ZeilenNR = 11
                    LastAreaUpdate = DateTime.Now
                    LastZoneUpdate = DateTime.Now
                    ' Initial status requests go out only for categories with configured
                    ' variables, so an empty dictionary causes no request.
                    If ZoneDict.Count > 0 Then
                        mFlexC.SendMessage(REQUESTTYPE.REQ_ZONE_STATUS, 0)
                        Debug_infos = "POLL ZONE STATUS" & vbCrLf & Debug_infos
                    End If
                    ZeilenNR = 12
                    If AreaDict.Count > 0 Then
                        mFlexC.SendMessage(REQUESTTYPE.REQ_AREA_STATUS, 0)
                        Debug_infos = "POLL AREA STATUS" & vbCrLf & Debug_infos
                    End If
                    ZeilenNR = 13
                    If MGDict.Count > 0 Then
                        mFlexC.SendMessage(REQUESTTYPE.REQ_MG_STATUS, 0)
                        Debug_infos = "POLL MAPPING GATE STATUS" & vbCrLf & Debug_infos
                    End If
                    ZeilenNR = 14
                    If DoorDict.Count > 0 Then
                        mFlexC.SendMessage(REQUESTTYPE.REQ_DOOR_STATUS, 0)
                        Debug_infos = "POLL DOOR STATUS" & vbCrLf & Debug_infos
                    End If
                    ZeilenNR = 15
                Catch ex As Exception
                    ' A setup failure answers with job number 0 and code 10000 and skips the job
                    ' itself.
                    resString = "EX1.1." & ZeilenNR & ": " & ex.ToString & vbCrLf & resString
                    iVKKDat(7) = 0
                    iVKKDat(8) = 10000
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                End Try
            End If

            ' Type 2 reads values into words 30 onward, and type 3 applies word 30 to driver
            ' settings. Any other type falls through to the end of the method without an answer.
            Select Case gAuftrag.Auftragstyp
                Case 2 'Statusvariable SPS Treiber
                    ' Named driver values are chosen by the global name, case-insensitively, and
                    ' written to word 30.
                    Select Case gAuftrag.GlobalName.ToLower
                        Case "serverstate"
                            iVKKDat(30) = cFlexC.ServerState
                        Case "lastpoll"
                            If cFlexC.LastPollMessage <> Nothing Then
                                ' Seconds since the last poll message, clamped to 0..32001 and
                                ' rounded by CInt: 12.6 s gives 13, and 40000 s gives 32001. When
                                ' LastPollMessage equals the default date, word 30 keeps the value
                                ' the host sent.
                                Dim diffseconds As Integer = CInt(Math.Max(0, Math.Min(32001, (DateTime.Now - cFlexC.LastPollMessage).TotalSeconds)))
                                If diffseconds > 32000 Then
                                    iVKKDat(30) = 32001
                                Else
                                    iVKKDat(30) = CShort(diffseconds)
                                End If
                            End If
                        Case "eventcounter"
                            iVKKDat(30) = eventCounter
                        Case "polltimeout"
                            iVKKDat(30) = CShort(cFlexC.PollIntervall)
                        Case "sendbuffercount"
                            iVKKDat(30) = CShort(cFlexC.SendMessageBuffer.Count)
                        Case "debugmode"
                            If ShowDebugWindow = True Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "offlinemode"
                            If OfflineMode = True Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        ' Other names address channel variables by Datenbereich and Offset. An
                        ' unknown key answers -32768 in word 30; for counts above 1, each missing
                        ' word gets -32768.
                        Case Else 'KANAL 1/0/0
                            ' Type 8 copies the whole stored Wert array to words 30 onward; e.g. a
                            ' 4-element array fills words 30 to 33. The Anzahl from the job is not
                            ' used here.
                            If gAuftrag.VarTyp = 8 Then
                                Select Case gAuftrag.Datenbereich
                                    Case 0 'VDH_ZONE
                                        Dim myKey As New PV_Struct
                                        If ZoneDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                            For i As Integer = 0 To myKey.Wert.Length - 1
                                                iVKKDat(30 + i) = myKey.Wert(0 + i)
                                            Next
                                        Else
                                            iVKKDat(30) = -32768
                                        End If
                                    Case 1 'VDH_AREA
                                        Dim myKey As New PV_Struct
                                        If AreaDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                            For i As Integer = 0 To myKey.Wert.Length - 1
                                                iVKKDat(30 + i) = myKey.Wert(0 + i)
                                            Next
                                        Else
                                            iVKKDat(30) = -32768
                                        End If
                                    Case 2 'VDH_MAPPING_GATE
                                        Dim myKey As New PV_Struct
                                        If MGDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                            For i As Integer = 0 To myKey.Wert.Length - 1
                                                iVKKDat(30 + i) = myKey.Wert(0 + i)
                                            Next
                                        Else
                                            iVKKDat(30) = -32768
                                        End If
                                    Case 3 'VDH_DOOR
                                        Dim myKey As New PV_Struct
                                        If DoorDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                            For i As Integer = 0 To myKey.Wert.Length - 1
                                                iVKKDat(30 + i) = myKey.Wert(0 + i)
                                            Next
                                        Else
                                            iVKKDat(30) = -32768
                                        End If
                                End Select
                            Else
                                ' Scalars with Anzahl above 1 read consecutive offsets: Offset 10
                                ' with Anzahl 3 reads keys 10, 11 and 12 into words 30, 31 and 32.
                                If gAuftrag.Anzahl > 1 Then
                                    For i As Integer = 0 To gAuftrag.Anzahl - 1
                                        Select Case gAuftrag.Datenbereich
                                            Case 0 'VDH_ZONE
                                                Dim myKey As New PV_Struct
                                                If ZoneDict.TryGetValue(gAuftrag.Offset + i, myKey) Then
                                                    iVKKDat(30 + i) = myKey.Wert(0)
                                                Else
                                                    iVKKDat(30 + i) = -32768
                                                End If
                                            Case 1 'VDH_AREA
                                                Dim myKey As New PV_Struct
                                                If AreaDict.TryGetValue(gAuftrag.Offset + i, myKey) Then
                                                    iVKKDat(30 + i) = myKey.Wert(0)
                                                Else
                                                    iVKKDat(30 + i) = -32768
                                                End If
                                            Case 2 'VDH_MAPPING_GATE
                                                Dim myKey As New PV_Struct
                                                If MGDict.TryGetValue(gAuftrag.Offset + i, myKey) Then
                                                    iVKKDat(30 + i) = myKey.Wert(0)
                                                Else
                                                    iVKKDat(30 + i) = -32768
                                                End If
                                            Case 3 'VDH_DOOR
                                                Dim myKey As New PV_Struct
                                                If DoorDict.TryGetValue(gAuftrag.Offset + i, myKey) Then
                                                    iVKKDat(30 + i) = myKey.Wert(0)
                                                Else
                                                    iVKKDat(30 + i) = -32768
                                                End If
                                        End Select
                                    Next
                                Else
                                    Select Case gAuftrag.Datenbereich
                                        Case 0 'VDH_ZONE
                                            Dim myKey As New PV_Struct
                                            If ZoneDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                                iVKKDat(30) = myKey.Wert(0)
                                            Else
                                                iVKKDat(30) = -32768
                                            End If
                                        Case 1 'VDH_AREA
                                            Dim myKey As New PV_Struct
                                            If AreaDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                                iVKKDat(30) = myKey.Wert(0)
                                            Else
                                                iVKKDat(30) = -32768
                                            End If
                                        Case 2 'VDH_MAPPING_GATE
                                            Dim myKey As New PV_Struct
                                            If MGDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                                iVKKDat(30) = myKey.Wert(0)
                                            Else
                                                iVKKDat(30) = -32768
                                            End If
                                        Case 3 'VDH_DOOR
                                            Dim myKey As New PV_Struct
                                            If DoorDict.TryGetValue(gAuftrag.Offset, myKey) Then
                                                iVKKDat(30) = myKey.Wert(0)
                                            Else
                                                iVKKDat(30) = -32768
                                            End If
                                        ' Datenbereich 10 returns the same values as the named
                                        ' globals, chosen by Offset: 0 server state, 1 seconds
                                        ' since last poll, 2 event counter, 3 poll interval, 4
                                        ' send buffer count, 5 debug window flag.
                                        Case 10
                                            'Konstante
                                            Select Case gAuftrag.Offset
                                                Case 0
                                                    iVKKDat(30) = cFlexC.ServerState
                                                Case 1
                                                    If cFlexC.LastPollMessage <> Nothing Then
                                                        Dim diffseconds As Integer = CInt(Math.Max(0, Math.Min(32001, (DateTime.Now - cFlexC.LastPollMessage).TotalSeconds)))
                                                        If diffseconds > 32000 Then
                                                            iVKKDat(30) = 32001
                                                        Else
                                                            iVKKDat(30) = CShort(diffseconds)
                                                        End If
                                                    End If
                                                Case 2
                                                    iVKKDat(30) = eventCounter
                                                Case 3
                                                    iVKKDat(30) = CShort(cFlexC.PollIntervall)
                                                Case 4
                                                    iVKKDat(30) = CShort(cFlexC.SendMessageBuffer.Count)
                                                Case 5
                                                    If ShowDebugWindow = True Then
                                                        iVKKDat(30) = 1
                                                    Else
                                                        iVKKDat(30) = 0
                                                    End If
                                            End Select
                                    End Select
                                End If

                            End If

                    End Select
                    ' Answer for type 2: the job number and result 0, together with the filled
                    ' block.
                    iVKKDat(7) = AuftragNR
                    iVKKDat(8) = 0
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                ' Type 3: the poll interval changes only for values above 7. Debug window and
                ' offline mode turn on for any nonzero word 30 and off for 0.
                Case 3
                    Select Case gAuftrag.GlobalName.ToLower
                        Case "polltimeout"
                            If iVKKDat(30) > 7 Then
                                cFlexC.PollIntervall = CInt(iVKKDat(30))
                                Debug_infos = "POLL Timeout changed to: " & cFlexC.PollIntervall & vbCrLf & Debug_infos
                            End If
                        Case "debugmode"
                            If iVKKDat(30) = 0 Then
                                ShowDebugWindow = False
                            Else
                                ShowDebugWindow = True
                            End If
                        Case "offlinemode"
                            If iVKKDat(30) = 0 Then
                                OfflineMode = False
                                Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos

                            Else
                                OfflineMode = True
                                Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos
                            End If
                        Case Else 'KANAL 1/0/0
                            ' Datenbereich 10 with Offset 3, 5 or 404 does the same as the named
                            ' settings above.
                            If gAuftrag.Datenbereich = 10 And gAuftrag.Offset = 3 AndAlso iVKKDat(30) > 7 Then
                                cFlexC.PollIntervall = CInt(iVKKDat(30))
                                Debug_infos = "POLL Timeout changed to: " & cFlexC.PollIntervall & vbCrLf & Debug_infos

                            End If
                            If gAuftrag.Datenbereich = 10 And gAuftrag.Offset = 5 Then
                                If iVKKDat(30) = 0 Then
                                    ShowDebugWindow = False
                                Else
                                    ShowDebugWindow = True
                                End If
                            End If
                            If gAuftrag.Datenbereich = 10 And gAuftrag.Offset = 404 Then
                                If iVKKDat(30) = 0 Then
                                    OfflineMode = False
                                    Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos

                                Else
                                    OfflineMode = True
                                    Debug_infos = "Offline Mode: " & OfflineMode & vbCrLf & Debug_infos
                                End If
                            End If
                    End Select
                    iVKKDat(7) = AuftragNR
                    iVKKDat(8) = 0
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                Case Else
            End Select
        Catch ex As Exception
            resString = "EX1: " & ex.ToString & vbCrLf & resString
            iVKKDat(7) = 0
            iVKKDat(8) = 10001
            ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
        End Try


        ' Reached only when the job type is neither 2 nor 3, or after the Catch above has already
        ' answered with 10001. In the first case nothing is written to the job write map, and this
        ' log entry is the only trace of the job.
        resString = "kein copy to memory: " & gAuftrag.AuftragNR & " " & gAuftrag.Auftragstyp & " " & gAuftrag.GlobalName & vbCrLf & resString

    End Sub

    ''' <summary>
    ''' Counts each event and hands its XML to a new background thread running HandelReplyEvent, so
    ''' the handler returns at once. Background threads do not keep the process alive.
    ''' </summary>
    Private Sub newFlexCEvent(ByVal sender As Object, ByVal e As NewFlexCEventMessageEventArgs)
        Try
            eventCounter = CShort(eventCounter + 1)
            If eventCounter > 32000 Then eventCounter = 1
            Dim newThread As New System.Threading.Thread(AddressOf HandelReplyEvent)
            newThread.IsBackground = True

            newThread.Start(e.EventXML)
        Catch ex As Exception
            resString = "EX111.7: " & ex.ToString & vbCrLf & resString
        End Try
    End Sub

    ''' <summary>
    ''' One reply may carry several status sections. Each section present is processed on its own
    ''' background thread, so several dictionary updates can run at the same time.
    ''' </summary>
    Private Sub newFlexCReply(ByVal sender As Object, ByVal e As NewFlexXMLReplyEventArgs)
        Try
            If e.XML_Data.REPLY_GET_AREA_STATUS IsNot Nothing Then
                Debug_infos = "AREA STATUS" & vbCrLf & Debug_infos
                Dim newThread As New System.Threading.Thread(AddressOf HandelReplyArea)
                newThread.IsBackground = True
                newThread.Start(e.XML_Data.REPLY_GET_AREA_STATUS)
            End If
            If e.XML_Data.REPLY_GET_ZONE_STATUS IsNot Nothing Then
                Debug_infos = "ZONE STATUS" & vbCrLf & Debug_infos
                Dim newThread As New System.Threading.Thread(AddressOf HandelReplyGroup)
                newThread.IsBackground = True
                newThread.Start(e.XML_Data.REPLY_GET_ZONE_STATUS)
            End If
            If e.XML_Data.REPLY_GET_MG_STATUS IsNot Nothing Then
                Debug_infos = "Mg STATUS" & vbCrLf & Debug_infos
                Dim newThread As New System.Threading.Thread(AddressOf HandelReplyMG)
                newThread.IsBackground = True
                newThread.Start(e.XML_Data.REPLY_GET_MG_STATUS)
            End If
            If e.XML_Data.REPLY_GET_DOOR_STATUS IsNot Nothing Then
                Debug_infos = "Door STATUS" & vbCrLf & Debug_infos
                Dim newThread As New System.Threading.Thread(AddressOf HandelReplyDoor)
                newThread.IsBackground = True
                newThread.Start(e.XML_Data.REPLY_GET_DOOR_STATUS)
            End If
        Catch ex As Exception
            resString = "EX111.6: " & ex.ToString & vbCrLf & resString
        End Try
    End Sub

    ''' <summary>
    ''' Turns one event into stored values. Area events set the whole value (0, 1, 2 or 3). Zone
    ''' events change one byte of the value word: the high byte for the 21xx events and the low byte
    ''' for the 1xxx ranges. Door events change bytes of Wert(0), Wert(1) or Wert(2). Each change is
    ''' written back to its dictionary and queued via Create_CB_Array. Array-typed area and zone
    ''' variables are skipped.
    ''' </summary>
    Private Sub HandelReplyEvent(ByVal Reply As EVENT_XML)
        Try
            ' Logging has its own Try, so a failure there does not stop the handling below.
            Debug_infos = "EVENT (" & Reply.EV_ID & "): " & Reply.EV_DESC & ", " & Reply.ZONE_ID & vbCrLf & Debug_infos
        Catch ex As Exception

        End Try

        Try
            If Not Reply Is Nothing Then
                Select Case Reply.EV_ID
                    ' 7004 requests the status of every configured category again, as
                    ' DRANETRA_Auftrag does after a connect.
                    Case 7004 'Driver connected
                        If ZoneDict.Count > 0 Then
                            mFlexC.SendMessage(REQUESTTYPE.REQ_ZONE_STATUS, 0)
                            Debug_infos = "POLL ZONE STATUS" & vbCrLf & Debug_infos
                        End If
                        If AreaDict.Count > 0 Then
                            mFlexC.SendMessage(REQUESTTYPE.REQ_AREA_STATUS, 0)
                            Debug_infos = "POLL AREA STATUS" & vbCrLf & Debug_infos
                        End If
                        If MGDict.Count > 0 Then
                            mFlexC.SendMessage(REQUESTTYPE.REQ_MG_STATUS, 0)
                            Debug_infos = "POLL MAPPING GATE STATUS" & vbCrLf & Debug_infos
                        End If
                        If DoorDict.Count > 0 Then
                            mFlexC.SendMessage(REQUESTTYPE.REQ_DOOR_STATUS, 0)
                            Debug_infos = "POLL DOOR STATUS" & vbCrLf & Debug_infos
                        End If
                    ' Only non-array area variables take these one-word states.
                    Case 3501, 3505 'Area OK
                        Dim myKey As New PV_Struct
                        If AreaDict.TryGetValue(Reply.AREA_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                myKey.Wert(0) = 0
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {0})
                                SyncLock AreaDict
                                    ' Wert is already shared with the dictionary entry; storing
                                    ' the copy back also updates the entry's other fields.
                                    AreaDict(Reply.AREA_ID) = myKey
                                End SyncLock
                            End If
                        End If
                    Case 3502, 3506 'Area Disarmed
                        Dim myKey As New PV_Struct
                        If AreaDict.TryGetValue(Reply.AREA_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                myKey.Wert(0) = 1
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {1})
                                SyncLock AreaDict
                                    AreaDict(Reply.AREA_ID) = myKey
                                End SyncLock
                            End If
                        End If
                    Case 3503, 3507 'Area Partial
                        Dim myKey As New PV_Struct
                        If AreaDict.TryGetValue(Reply.AREA_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                myKey.Wert(0) = 2
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {2})
                                SyncLock AreaDict
                                    AreaDict(Reply.AREA_ID) = myKey
                                End SyncLock
                            End If
                        End If
                    Case 3504, 3508 'Area Armed
                        Dim myKey As New PV_Struct
                        If AreaDict.TryGetValue(Reply.AREA_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                myKey.Wert(0) = 3
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {3})
                                SyncLock AreaDict
                                    AreaDict(Reply.AREA_ID) = myKey
                                End SyncLock
                            End If
                        End If
                    Case 3522
                        SyncLock AreaDict
                            ' 3522 and 3521 set every non-array area to 0 or 3 respectively, and
                            ' only areas whose value changes are queued. Changing Wert(0) inside
                            ' the For Each is allowed because only an array element changes, not
                            ' the dictionary.
                            For Each Bereichedict In AreaDict.Values
                                If Not Bereichedict.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                    If Not Bereichedict.Wert(0) = 0 Then
                                        Bereichedict.Wert(0) = 0
                                        Create_CB_Array(Bereichedict.GR, Bereichedict.PV, 0, 1, New Int16() {0})
                                    End If
                                End If
                            Next
                        End SyncLock

                    Case 3521
                        SyncLock AreaDict
                            For Each Bereichedict In AreaDict.Values
                                If Not Bereichedict.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                    If Not Bereichedict.Wert(0) = 3 Then
                                        Bereichedict.Wert(0) = 3
                                        Create_CB_Array(Bereichedict.GR, Bereichedict.PV, 0, 1, New Int16() {3})
                                    End If
                                End If
                            Next
                        End SyncLock

                    Case 2100, 2110 'Zone OK
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                ' ToInt16 takes the low byte first. Keeping byBlocked(0) and
                                ' putting 1 in the high byte turns &H0005 into &H0105. The 21xx
                                ' events below set that high byte to 0, 2, 3, 4, 10, 11 or 12.
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 1}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2101, 2111 'Zone Alarm
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 0}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2102, 2112 'Zone Sabotage
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 2}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2103, 2113 'Zone Short
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 3}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2104, 2114 'Zone Masking
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 4}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2105, 2115 'Zone Open in Arming
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 10}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2106, 2116 'Zone Start
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 11}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If
                    Case 2107, 2117 'Zone hold off
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 12}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1008, 1200 To 1223 'Input Removed
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                ' The 1xxx groups change the low byte instead and keep the high
                                ' byte; here a value of &H0105 becomes &H0104.
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {4, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1108, 1300 To 1323 'Zone Locked Out
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1005, 1019, 1020, 1800 To 1823
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {7, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1105, 1119, 1120, 1900 To 1923
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1600 To 1623
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {2, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1700 To 1723
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1400 To 1423
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {1, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1500 To 1523
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If


                    Case 1000 To 1004, 1006, 1007, 1009 To 1017, 1021 To 1029
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {5, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                    Case 1100 To 1104, 1106, 1107, 1109 To 1117, 1121 To 1129
                        Dim myKey As New PV_Struct
                        If ZoneDict.TryGetValue(Reply.ZONE_ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                                myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                                ZoneDict(Reply.ZONE_ID) = myKey
                            End If
                        End If

                        'DOORS-------------------------------------------------------

                    Case 3004 'DPS_OPEN
                        ' Door events work on any door variable, array or not. DPS events set the
                        ' low byte of Wert(0) to 1, 0, 2 or 3.
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {1, byBlocked(1)}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3013 'DPS_CLOSE
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3005 'DPS_HELD_OPEN
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {2, byBlocked(1)}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3006 'DPS_FORCED
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {3, byBlocked(1)}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3007 'DRS_OPEN
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            ' DRS events set the high byte of Wert(0) to 0, 1 or 2 and keep the
                            ' low byte.
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 0}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3008 'DRS_CLOSE
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 1}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If

                    Case 3009 'DRS_HELD_OPEN
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(0))
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {byBlocked(0), 2}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(Reply.DOOR_ID) = myKey
                        End If
                    Case 3010 'LOCKED Status
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            ' Lock state lives in the low byte of Wert(1), so only array variables
                            ' with at least two elements take it. Only that word is queued, at
                            ' offset 1.
                            If myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER And myKey.Anzahl > 1 Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(1))
                                myKey.Wert(1) = BitConverter.ToInt16(New Byte() {1, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 1, 1, New Int16() {myKey.Wert(1)})
                                DoorDict(Reply.DOOR_ID) = myKey
                            End If
                        End If
                    Case 3011 'UNLOCKED Status
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            If myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER And myKey.Anzahl > 1 Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(1))
                                myKey.Wert(1) = BitConverter.ToInt16(New Byte() {0, byBlocked(1)}, 0)
                                Create_CB_Array(myKey.GR, myKey.PV, 1, 1, New Int16() {myKey.Wert(1)})
                                DoorDict(Reply.DOOR_ID) = myKey
                            End If
                        End If
                    Case 3000 'GRANTED Status
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            If myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER And myKey.Anzahl > 2 Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(2))
                                ' Granted access puts USER_ID in the low byte of Wert(2). CByte
                                ' throws above 255, and the outer Catch logs that as EX111.5.
                                myKey.Wert(2) = BitConverter.ToInt16(New Byte() {CByte(Reply.USER_ID), byBlocked(1)}, 0)
                                If myKey.Anzahl > 3 Then
                                    If Reply.USER_NAME.Length > 0 Then
                                        Dim sUserName As String = Reply.USER_NAME
                                        ' The user name is cut to 15 characters, padded to an even
                                        ' length, and packed two characters per word from Wert(3)
                                        ' on, the first character in the high byte. "Max" becomes
                                        ' "Max " and then the words &H4D61 and &H7820.
                                        If sUserName.Length > 15 Then sUserName = sUserName.Remove(15)
                                        If sUserName.Length Mod 2 <> 0 Then sUserName &= " "
                                        Dim buffer8() As Byte = System.Text.Encoding.Default.GetBytes(sUserName)
                                        For i As Integer = 0 To buffer8.Length \ 2
                                            Try
                                                If i + 3 <= myKey.Wert.Length Then
                                                    myKey.Wert(3 + i) = BitConverter.ToInt16(New Byte() {buffer8(2 * i + 1), buffer8(2 * i)}, 0)
                                                End If
                                            Catch
                                            End Try

                                        Next
                                        ' With a name, the whole array is queued from offset 0;
                                        ' without one, only Wert(2) is queued, at offset 2.
                                        Create_CB_Array(myKey.GR, myKey.PV, 0, myKey.Wert.Length, myKey.Wert)
                                    Else
                                        Create_CB_Array(myKey.GR, myKey.PV, 2, 1, New Int16() {myKey.Wert(2)})
                                    End If
                                Else
                                    Create_CB_Array(myKey.GR, myKey.PV, 2, 1, New Int16() {myKey.Wert(2)})
                                End If

                                DoorDict(Reply.DOOR_ID) = myKey
                            End If
                        End If
                    Case 3001 'DENIED Status
                        Dim myKey As New PV_Struct
                        If DoorDict.TryGetValue(Reply.DOOR_ID, myKey) Then
                            If myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER And myKey.Anzahl > 2 Then
                                Dim byBlocked() As Byte = BitConverter.GetBytes(myKey.Wert(2))
                                ' Denied access puts USER_ID in the high byte of Wert(2). The name
                                ' goes to Wert(11) on, which needs more than 11 elements.
                                myKey.Wert(2) = BitConverter.ToInt16(New Byte() {byBlocked(0), CByte(Reply.USER_ID)}, 0)
                                If myKey.Anzahl > 11 Then
                                    If Reply.USER_NAME.Length > 0 Then
                                        Dim sUserName As String = Reply.USER_NAME
                                        If sUserName.Length > 15 Then sUserName = sUserName.Remove(15)
                                        If sUserName.Length Mod 2 <> 0 Then sUserName &= " "
                                        Dim buffer8() As Byte = System.Text.Encoding.Default.GetBytes(sUserName)
                                        For i As Integer = 0 To buffer8.Length \ 2
                                            Try
                                                If i + 11 <= myKey.Wert.Length Then
                                                    myKey.Wert(11 + i) = BitConverter.ToInt16(New Byte() {buffer8(2 * i + 1), buffer8(2 * i)}, 0)
                                                End If
                                            Catch
                                            End Try

                                        Next
                                        Create_CB_Array(myKey.GR, myKey.PV, 0, myKey.Wert.Length, myKey.Wert)
                                    Else
                                        Create_CB_Array(myKey.GR, myKey.PV, 2, 1, New Int16() {myKey.Wert(2)})
                                    End If
                                Else
                                    Create_CB_Array(myKey.GR, myKey.PV, 2, 1, New Int16() {myKey.Wert(2)})
                                End If
                                DoorDict(Reply.DOOR_ID) = myKey
                            End If
                        End If
                    Case Else

                End Select


            End If
        Catch ex As Exception
            resString = "EX111.5: " & ex.ToString & vbCrLf & resString
        End Try
    End Sub

    ''' <summary>
    ''' Area poll reply: each listed area's MODE becomes the value of its non-array variable and is
    ''' queued. A failing item is logged as EX111.4, and the rest continue.
    ''' </summary>
    Private Sub HandelReplyArea(ByVal Reply As REPLYGETAREASTATUS)

        If Not Reply Is Nothing Then
            If Not Reply.AREASTATUS Is Nothing Then
                For Each aStatus As AREASTATUS In Reply.AREASTATUS
                    Try
                        Dim areaname As String = aStatus.AREANAME
                        Dim ID As Integer = aStatus.AREAID
                        Dim stat As Integer = aStatus.MODE
                        Dim myKey As New PV_Struct
                        If AreaDict.TryGetValue(ID, myKey) Then
                            If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                myKey.Wert(0) = CShort(stat)
                                Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {CShort(stat)})
                                SyncLock AreaDict
                                    AreaDict(ID) = myKey
                                End SyncLock
                            End If
                        End If
                    Catch ex As Exception
                        resString = "EX111.4: " & ex.ToString & vbCrLf & resString
                    End Try
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zone poll reply: the value word is STATUS in the low byte and INPUT in the high byte, the
    ''' layout the zone events later edit byte by byte. For example, STATUS 5 and INPUT 1 give
    ''' &amp;H0105 = 261. CByte throws for values above 255, logged per item as EX111.3.
    ''' </summary>
    Private Sub HandelReplyGroup(ByVal Reply As REPLYGETZONESTATUS)

        If Not Reply Is Nothing AndAlso Not Reply.ZONE_STATUS Is Nothing Then
            For Each aStatus As ZONESTATUS In Reply.ZONE_STATUS
                Try
                    Dim Groupname As String = aStatus.ZONENAME
                    Dim ID As Integer = aStatus.ZONEID
                    Dim Input As Byte = CByte(aStatus.INPUT)
                    Dim groupType As Byte = CByte(aStatus.TYPE)
                    Dim groupStatus As Byte = CByte(aStatus.STATUS)
                    Dim areaname As String = aStatus.AREANAME
                    Dim areaID As String = aStatus.AREAID
                    Dim myKey As New PV_Struct
                    If ZoneDict.TryGetValue(ID, myKey) Then
                        If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {groupStatus, Input}, 0)

                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            ZoneDict(ID) = myKey
                        End If
                    End If
                Catch ex As Exception
                    resString = "EX111.3: " & ex.ToString & vbCrLf & resString
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Mapping gate reply: STATE, as a byte, becomes the whole value of non-array variables.
    ''' Failures are logged per item as EX111.2.
    ''' </summary>
    Private Sub HandelReplyMG(ByVal Reply As REPLYGETMGSTATUS)

        If Not Reply Is Nothing AndAlso Not Reply.MG_STATUS Is Nothing Then
            For Each aStatus As MGSTATUS In Reply.MG_STATUS
                Try
                    Dim MGname As String = aStatus.MGNAME
                    Dim ID As Integer = aStatus.MGID
                    Dim Mgstat As Byte = CByte(aStatus.STATE)

                    Dim myKey As New PV_Struct
                    If MGDict.TryGetValue(ID, myKey) Then
                        If Not myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                            myKey.Wert(0) = Mgstat
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {Mgstat})
                            MGDict(ID) = myKey
                        End If
                    End If
                Catch ex As Exception
                    resString = "EX111.2: " & ex.ToString & vbCrLf & resString
                End Try
            Next
        End If

    End Sub
    ''' <summary>
    ''' Door poll reply: Wert(0) gets STATUS in the low byte and MODE in the high byte. Array
    ''' variables with at least two elements also get DPSINPUT low and DRSINPUT high in Wert(1), and
    ''' both words are queued. Example: STATUS 1 and MODE 2 give &amp;H0201 = 513.
    ''' </summary>
    Private Sub HandelReplyDoor(ByVal Reply As REPLYGETDOORSTATUS)

        If Not Reply Is Nothing AndAlso Not Reply.DOOR_STATUS Is Nothing Then
            For Each aStatus As DOORSTATUS In Reply.DOOR_STATUS
                Try
                    Dim doorid As Integer = aStatus.DOORID
                    Dim status As Integer = aStatus.STATUS
                    Dim dpsInput As Integer = aStatus.DPSINPUT
                    Dim drsInput As Integer = aStatus.DRSINPUT
                    Dim mode As Integer = aStatus.MODE
                    Dim myKey As New PV_Struct
                    If DoorDict.TryGetValue(doorid, myKey) Then
                        If myKey.VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER And myKey.Anzahl > 1 Then
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {status, mode}, 0)
                            myKey.Wert(1) = BitConverter.ToInt16(New Byte() {dpsInput, drsInput}, 0)

                            Create_CB_Array(myKey.GR, myKey.PV, 0, 2, New Int16() {myKey.Wert(0), myKey.Wert(1)})
                            DoorDict(doorid) = myKey
                        Else
                            myKey.Wert(0) = BitConverter.ToInt16(New Byte() {status, mode}, 0)
                            Create_CB_Array(myKey.GR, myKey.PV, 0, 1, New Int16() {myKey.Wert(0)})
                            DoorDict(doorid) = myKey
                        End If
                    End If
                Catch ex As Exception
                    resString = "EX111.1: " & ex.ToString & vbCrLf & resString
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Queues one value change for the next callback batch in Bearbeiten, which sends Offset only
    ''' for type 8 variables. The array is stored by reference, not copied, so when myKey.Wert
    ''' itself is passed, any change to it before the batch is built is what gets sent. Myint16
    ''' needs at least one element for the log line.
    ''' </summary>
    Public Sub Create_CB_Array(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer, ByVal Anzahl As Integer, ByVal Myint16() As Int16)

        Dim ERCB As New VDF_VAR
        ERCB.GR = gr
        ERCB.PV = pv
        ERCB.Offset = offset
        ERCB.Anzahl = Anzahl
        ERCB.Array = Myint16
        SyncLock Aufträge_CallBack
            Aufträge_CallBack.Add(ERCB)
        End SyncLock

        DRANETRA_DEBUG = "EVENT (" & gr & "/" & pv & "/" & offset & "/" & Anzahl & ") --> " & CStr(Myint16(0)) & vbCrLf & DRANETRA_DEBUG
    End Sub

    ''' <summary>
    ''' Mehrere INT16-Werte im Prozessabbild übertragen
    ''' </summary>
    ''' <param name="int16Array">Zu übertragende INT16-Werte</param>
    ''' <param name="startindex">Startadresse innerhalb der Werte</param>
    ''' <param name="Anzahl">zu kopierende Werte</param>
    Private Function Int16ArrayToByteArray(ByVal int16Array() As Int16, Optional ByVal startindex As Integer = 0, Optional ByVal Anzahl As Integer = 300) As Byte()
        ' Turns words into bytes, high byte first, with zero bytes replaced by spaces: &H4100
        ' gives "A" and " ". The result has (Anzahl + startindex) * 2 + 1 elements, of which the
        ' first Anzahl * 2 are filled. An index error returns Nothing.
        Try
            Dim kopierString((Anzahl + startindex) * 2) As Byte


            For i As Integer = startindex To Anzahl + startindex - 1
                Dim byarr() As Byte = System.BitConverter.GetBytes(int16Array(i))
                If byarr(0) = 0 Then byarr(0) = Asc(" ")
                If byarr(1) = 0 Then byarr(1) = Asc(" ")
                kopierString((i - startindex) * 2) = byarr(1)
                kopierString((i - startindex) * 2 + 1) = byarr(0)
            Next
            Return kopierString
        Catch ex As Exception
            resString = "EX2: " & ex.ToString & vbCrLf & resString
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads little-endian byte pairs with B2I. For an even length, e.g. 4 bytes, the result has 3
    ''' elements and the last one is 0. For an odd length no pair is read and every element stays 0.
    ''' </summary>
    Private Function ByteArrayToInt16Array(Bytes As Byte())
        Dim int16Array((Bytes.Length / 2)) As Int16
        If Bytes.Length Mod 2 = 0 Then
            For i As Integer = 0 To (Bytes.Length / 2 - 1)
                Dim int16Value As Int16 = B2I(Bytes(i * 2), Bytes(i * 2 + 1))
                int16Array(i) = int16Value
            Next
        End If
        Return int16Array
    End Function

    ''' <summary>
    ''' Writes a text into array from index, two characters per word with the first in the high
    ''' byte. LSet pads or cuts the text to length * 2 characters: length 2 with "AB" gives "AB  ",
    ''' i.e. &amp;H4142 and &amp;H2020. The caller's array is changed in place and also returned;
    ''' errors are logged as EX12.
    ''' </summary>
    Private Function FillTextToInt16Array(ByVal array() As Int16, ByVal index As Integer, ByVal length As Integer, ByVal value As String) As Int16()
        Try
            Dim buffer8() As Byte = System.Text.Encoding.Default.GetBytes(LSet(value, length * 2))
            For i As Integer = 0 To length - 1
                array(index + i) = BitConverter.ToInt16(New Byte() {buffer8(i * 2 + 1), buffer8(i * 2)}, 0)
            Next
        Catch ex As Exception
            resString = "EX12: " & ex.ToString & vbCrLf & resString
        End Try
        Return array
    End Function

    ''' <summary>
    ''' One variable definition together with its value buffer. Because this is a structure, copies
    ''' share only the Wert array. Changes to any other field of a copy must be stored back, which
    ''' the reply handlers do with dictionary assignments.
    ''' </summary>
    Public Structure PV_Struct
        Public GlobalName As String
        Public VariablenTyp As Byte
        Public Kopplung As Byte
        Public StationsNR As Byte
        Public DatenBereich As Int16
        Public Offset As Int16
        Public Anzahl As Int16
        Public Modus As Byte
        Public Intervall As Byte
        Public Vorgabe As Int16
        Public GeändertFlag As Boolean
        Public SchreibenFlag As Boolean
        Public SchreibenZeitstempel As Int64
        Public Reserve As Int16
        Public Wert() As Int16
        Public PV As Integer
        Public GR As Integer
        Public RemanentWert As Int16
        Public LastChangeDate As DateTime
        Public Monitoring As Boolean
        Public ValidOnlineValue As Boolean
    End Structure

    ''' <summary>
    ''' Members count from 0, so VDF_ARRAY_OF_INTEGER is 8, the literal 8 tested in Bearbeiten and
    ''' DRANETRA_Auftrag.
    ''' </summary>
    Public Enum VDF_VarTypen As Byte
        VDF_Absolut
        VDF_Boolean
        VDF_Byte
        VDF_Integer
        VDF_DINT
        VDF_REAL
        VDF_STRING
        VDF_WORD
        VDF_ARRAY_OF_INTEGER
        VDF_ARRAY_OF_WORD
        VDF_QUAD
        VDF_DOUBLE
        VDF_ARRAY_OF_BIT
        VDF_ARRAY_OF_BYTE
        VDF_ARRAY_OF_DINT
        VDF_ARRAY_OF_REAL
        VDF_ARRAY_OF_STRING
        VDF_ARRAY_OF_QUAD
        VDF_ARRAY_OF_DOUBLE
    End Enum

    Public Enum VDF_Modus As Byte
        Zyklisch
        StartBildbezogenZyklisch
        Ereignis
        Fifo_Tabelle
        Nur_Schreiben
        Schreiben_1mal_lesen
        DDE_Block
        BildbezogenZyklisch
        BildbezogenZyklisch_Index
    End Enum


    ''' <summary>
    ''' Serves as a callback queue entry. Create_CB_Array sets GR, PV, Offset, Anzahl and Array, and
    ''' Bearbeiten reads those fields when it builds a batch.
    ''' </summary>
    Public Structure VDF_VAR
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
        Public Timestamp As DateTime
        Public Array() As Int16
    End Structure

    ''' <summary>
    ''' Holds the job fields that DRANETRA_Auftrag copies from fixed word indexes of the job block.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public AuftragNR As Int16           'Extern / intern
        Public GR As Int16                  'extern
        Public PV As Int16                  'extern
        Public Offset As Int16              'extern
        Public Anzahl As Int16              'extern
        Public VarTyp As Int16              'extern
        Public AuffrischModus As Int16      'Extern
        Public Intervall As Int16           'Extern
        Public Datenbereich As Int16        'extern
        Public Station As Int16             'Extern
        Public VarZeit As Int16             'Extern
        Public ServerName As String         'Extern
        Public TopicName As String          'Extern
        Public GlobalName As String         'Extern
        Public Auftragstyp As Int16         '..
        Public Zeitstempel As Int64        'extern
        Public Daten() As Int16             'extern / intern
        Public Inhalt As String             'Intern
        Public ArrayIndex As Int16
    End Structure
End Module
