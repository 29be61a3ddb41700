' Runs a driver process that links a partner program, CALROZO, through named shared memory maps to
' a station reached over a serial port or over per-station TCP connections. Main reads the project
' path and channel number from the command line, loads the VDF point table and its global names,
' and only then starts Bearbeiten on its own thread. Bearbeiten opens the maps with StartSM and
' polls the status map about every 25 ms, and it hands each new job to DRANETRA_Auftrag on a task,
' one job at a time. DRANETRA_Auftrag turns a job into an STX/ETX framed text command, sends it
' with WriteString, collects the answer with ReadBuffer and decodes it with Analysiere_Buffer,
' which also routes unsolicited telegrams through EventVars into callback entries queued by
' Create_CB_Array. Module fields are the shared state: the VDF table and EventVars, the callback
' list guarded by its own lock, and the port and sockets guarded by ComLock.
Imports System.IO.Ports
Imports System.IO
Imports System.Text
Module Mod_DRANETRA
    'Info String von Aussen zu erreichen
    Public glb_Info As String = ""
    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    ''' <summary>
    ''' strKanalNR keeps the raw text found after "/NR=", and IntKanalNR is that number plus one.
    ''' IntKanalNR becomes the suffix of every shared memory name and of the INI file name, and it
    ''' is the coupling value LoadVDF compares against when deciding which points this driver names.
    ''' </summary>
    Public strKanalNR As String = ""
    Public IntKanalNR As Integer = 0
    ''' <summary>
    ''' VB array bounds are upper indices, so VDF is 257 × 257 entries (0..256 in both dimensions).
    ''' LoadVDF fills only PV 0..255, and only for the groups the file holds, so the remaining
    ''' entries keep their default values.
    ''' </summary>
    Public Const MaxGR = 256
    Public Const MaxPV = 256
    Public MaxKanäle As Integer = 255
    Public GlobalName_hashtable As New Hashtable 'Hashtable für Suchvorgänge (Schneller als Array)
    ''' <summary>
    ''' Holds VDF_VAR entries queued by Create_CB_Array, mostly from the job task, and drained by
    ''' Bearbeiten into the callback map. Both sides SyncLock on the list itself, so any new code
    ''' that touches it must lock it in the same way.
    ''' </summary>
    Public Aufträge_CallBack As New ArrayList
    ''' <summary>
    ''' Numeric logging level. It is set from the preset of a point named debugwindow or
    ''' debug_window, or by a write job to that name, and any value above 0 turns Debug_Flag on.
    ''' </summary>
    Public DebugMode As Integer = 0
    ''' <summary>
    ''' A nonzero value is copied once into status word 9 by Bearbeiten and then set back to 0
    ''' there.
    ''' </summary>
    Public glbFehlercode As Integer = 0
    ''' <summary>
    ''' Log text appended from almost every method, but only while Debug_Flag is True. It keeps
    ''' growing until something outside these methods takes it.
    ''' </summary>
    Public Debug_Info As String = ""
    Public Debug_Flag As Boolean = False
    Public DRANETRA_DEBUG As String = ""
    Private AnzahlTexte As Integer
    Public MemoryMap_DRANETRA_Job_Read As MemoryMap
    Public MemoryMap_DRANETRA_Job_Write As MemoryMap
    Private MemoryMap_DRANETRA_CB As MemoryMap
    Private MemoryMap_DRANETRA_Status As MemoryMap
    Private MemoryMap_DRANETRA_Init As MemoryMap
    ''' <summary>
    ''' Each flag records whether OpenMemory succeeded for its map in StartSM. StopSM closes only
    ''' the maps whose flag is set and then clears that flag, so a second StopSM call closes
    ''' nothing.
    ''' </summary>
    Private bMemoryMap_DRANETRA_Job_Read As Boolean
    Private bMemoryMap_DRANETRA_Job_Write As Boolean
    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean
    Private bMemoryMap_DRANETRA_Init As Boolean
    ''' <summary>
    ''' Ends the Bearbeiten loop after the pass that set it. It is set when status word 4 is
    ''' nonzero, or when CALROZO's life counter in word 7 stays unchanged for too long.
    ''' </summary>
    Public BeendenFlag As Boolean = False
    Dim BearbeitungsThread As System.Threading.Thread
    ''' <summary>
    ''' This name is written to words 768..1023 of the status map each time CALROZO's string request
    ''' in word 1 is answered.
    ''' </summary>
    Dim strDriverName As String = "Melvera BMS EXE Client v1.0"
    Public StringInfo As String = "INIT"
    Dim DriverInit As Boolean = False
    Dim Port As Integer
    ''' <summary>
    ''' Hold the port name and rate last chosen by VKMINIT, so that ReadBuffer and WriteString can
    ''' build a fresh SerialPort with the same settings when they find the port closed.
    ''' </summary>
    Dim COMPortName As String = ""
    Dim BaudRate As Integer = 9600
    ''' <summary>
    ''' Texts waiting to be handed to CALROZO through status words 768..1023. Bearbeiten takes one
    ''' text per pass, and DebugMeldung stops adding once 1024 texts are waiting.
    ''' </summary>
    Private Debugmeldungen As New Queue(Of String)
    'Lebenscounter für Kommunikation DRANETRA-CALROZO
    Public LZ_DRANETRA As Integer
    Public LZ_CALROZO As Integer
    ''' <summary>
    ''' Copy of the first 30 words of the init map, taken when CALROZO raises status word 1. Words
    ''' read by this module: 11 is the COM port number, 14 the error tolerance, 15 the baud code
    ''' (the rate divided by 10), 17 the mode, where 1 selects TCP, and 29, which is only logged.
    ''' </summary>
    Public VKKInit(29) As Int16
    ''' <summary>
    ''' Last value of job word 3 that was seen. Any different value in the job read map means
    ''' CALROZO has posted a new job.
    ''' </summary>
    Public m_Masterauftragszähler As Integer
    ''' <summary>
    ''' T1_CALROZO is the clock second of the last life counter check, and T2_CALROZO counts the
    ''' second changes that passed without a new value in status word 7.
    ''' </summary>
    Private T1_CALROZO As Integer
    Private T2_CALROZO As Integer
    Private sTopicName As String
    Private eventCounter As Short = 0
    ''' <summary>
    ''' m_Acounter is stepped by Analysiere_Buffer on ACK-only replies and read through the
    ''' JOBCOUNTER name. m_Kcounter is stepped on each read of COUNTER or CHANNELCOUNTER, so both
    ''' names share one count. Starting at -1 makes the first counted read of COUNTER return 0.
    ''' </summary>
    Private m_Acounter As Integer = -1
    Private m_Kcounter As Integer = -1
    ''' <summary>
    ''' Each flag is set when CALROZO writes 999 to the matching counter name, and while it is set
    ''' that counter is not stepped.
    ''' </summary>
    Private jCounterOff As Boolean = False
    Private CounterOff As Boolean = False
    ''' <summary>
    ''' Steps on each reconnect attempt in ReadBuffer and on each write to a closed serial port in
    ''' WriteString, and stops at 30000. It is read and set through the ERRORCOUNTER name.
    ''' </summary>
    Private p_errorcounter As Integer
    ''' <summary>
    ''' True after a 0 was queued for the STATUS event point. The read paths that check it queue a 1
    ''' on the next data and clear it, so a loss and the return after it are each reported once
    ''' there.
    ''' </summary>
    Private BMSStatusFlag As Boolean = False
    ''' <summary>
    ''' Set by a NAK 12 reply and cleared by a READY reply. While it is set, an LMSTAT job reports
    ''' 0.
    ''' </summary>
    Private LMBUS_ErrorFlag As Boolean = False
    ''' <summary>
    ''' Last text sent, without STX and ETX. ReadBuffer stops waiting at a trailing ACK only when
    ''' this text does not end in "?".
    ''' </summary>
    Private LastCommandString As String = ""
    Private cCounterOff As Boolean = False
    Private LastBMSVersionRequest As Date
    ''' <summary>
    ''' Maps a global name to a copy of the point's structure (a structure is copied on assignment),
    ''' so a reply telegram that names a point can be routed to its GR and PV. Filled by LoadVDF and
    ''' DRANETRA_Auftrag. The keys RECEIVE, RECEIVELENGTH, STATUS and LMSTAT, looked up in upper
    ''' case, select the special callbacks.
    ''' </summary>
    Private EventVars As New Dictionary(Of String, Auftrag_Structure)
    ''' <summary>
    ''' Key is GR and PV written with three digits each, so GR 3, PV 22 gives "003022". The value is
    ''' the name from VDF_Globalnamen.txt.
    ''' </summary>
    Private VDFGlobalnameDict As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set by VKMINIT from init word 17. It makes ReadBuffer, WriteString and DRANETRA_Auftrag use
    ''' the sockets in SK instead of SerialPort.
    ''' </summary>
    Private ComModeTCP As Boolean = False
    ''' <summary>
    ''' ReadBuffer and WriteString hold this lock for their whole body, so a send and a read never
    ''' run on the port or on a socket at the same time.
    ''' </summary>
    Private ComLock As Object = New Object
    ''' <summary>
    ''' Set when a DP or DM list write arrives with a nonzero value, and cleared when one arrives
    ''' with 0. While it is set, LMSTAT and STATUS skip their queries and report 1, and other
    ''' commands are sent only if they contain DP or DM.
    ''' </summary>
    Private ActiveDIMCommand As Boolean
    ''' <summary>
    ''' One TCP link per station. Status 0 means no attempt was made yet or the last first connect
    ''' failed, 1 means an address is known but the link must be rebuilt, and 2 means connected.
    ''' Adresse is the station address derived from the server name.
    ''' </summary>
    Public Structure Socket_struct
        Dim SK As System.Net.Sockets.TcpClient
        Dim Status As Int16
        Dim Adresse As String
    End Structure
    ''' <summary>
    ''' Indexed by station number, 0..256.
    ''' </summary>
    Private SK(256) As Socket_struct
    ''' <summary>
    ''' ReadBuffer and WriteString replace this with a new instance when they find the port closed.
    ''' VKMINIT sets 7 data bits, even parity and one stop bit.
    ''' </summary>
    Public WithEvents SerialPort As New System.IO.Ports.SerialPort
    Private Const STX As Byte = 2
    Private Const ETX As Byte = 3
    Private Const EOT As Byte = 4
    Private Const ENQ As Byte = 5
    Private Const ACK As Byte = 6
    Private Const NAK As Byte = 21
    ''' <summary>
    ''' Stored per point in AuffrischModus. Value 2 (Ereignis) together with offset 0 is what makes
    ''' LoadVDF and DRANETRA_Auftrag register a point in EventVars.
    ''' </summary>
    Public Enum VDF_Modus As Byte 'PLA0-PLA5
        Zyklisch = 0
        StartBildbezogenZyklisch = 1
        Ereignis = 2
        Fifo_Tabelle = 3
        Nur_Schreiben = 4
        Schreiben_1mal_lesen = 5
        DDE_Block = 6
        BildbezogenZyklisch = 7
        BildbezogenZyklisch_Index = 8
    End Enum
    ''' <summary>
    ''' Type codes as stored in the VDF file. ARRAY_OF_INTEGER changes how LoadVDF reads the element
    ''' count and adds an offset word to each callback entry, and STRING marks free text writes in
    ''' DRANETRA_Auftrag.
    ''' </summary>
    Public Enum VDF_VarTypen As Byte
        VDF_Absolut = 0
        VDF_Boolean = 1
        VDF_Byte = 2
        VDF_Integer = 3
        VDF_DINT = 4
        VDF_REAL = 5
        VDF_STRING = 6
        VDF_WORD = 7
        VDF_ARRAY_OF_INTEGER = 8
        VDF_ARRAY_OF_WORD = 9
        VDF_QUAD = 10
        VDF_DOUBLE = 11
        VDF_ARRAY_OF_BIT = 12
        VDF_ARRAY_OF_BYTE = 13
        VDF_ARRAY_OF_DINT = 14
        VDF_ARRAY_OF_REAL = 15
        VDF_ARRAY_OF_STRING = 16
        VDF_ARRAY_OF_QUAD = 17
        VDF_ARRAY_OF_DOUBLE = 18
    End Enum
    ''' <summary>
    ''' Member values are word indices into the status map, so p(SM_DRANETRA_Status.CallBack) is
    ''' word 3 and p(SM_DRANETRA_Status.Ending) is word 4.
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
    ''' Describes one point or one job. LoadVDF fills it from the VDF file, DRANETRA_Auftrag fills
    ''' it from job words, and Analysiere_Buffer adds Inhalt and Daten for a decoded reply. Daten
    ''' follows the job telegram layout, so decoded values start at Daten(30) just as values start
    ''' at word 30 of a job.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim AuftragNR As Short
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Intervall As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
        Dim Zeitstempel As Long
        Dim Daten() As Short
        Dim Inhalt As String
        Dim ArrayIndex As Short
        Dim Wert() As Short ' Writewert
        Dim Vorgabe As Short
        Dim Kopplung As Short
    End Structure
    ''' <summary>
    ''' Indexed as VDF(GR, PV). LoadVDF fills it, and Bearbeiten looks a point up again to see
    ''' whether its callback entry needs an offset word.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As Auftrag_Structure
    Private gsGlobalName As String
    Private ersterAuftrag As Boolean = True
    Private Fehlertoleranz As Short
    Private FehlerzaehlerStatus As Integer = 0
    ''' <summary>
    ''' One queued change event; Array holds the values passed to CALROZO.
    ''' </summary>
    Public Structure VDF_VAR
        Dim Name As String
        Dim ID As Integer
        Dim PartName As String
        Dim GR As Integer
        Dim PV As Integer
        Dim VariablenTyp As Integer
        Dim StationsNR As Integer
        Dim Datenbereich As Integer
        Dim Offset As Integer
        Dim Anzahl As Integer
        Dim Modus As Integer
        Dim Intervall As Integer
        Dim Index As Integer
        Dim Value As String
        Dim Timestamp As Date
        Dim Array() As Int16      'Writewert
    End Structure
    Public Structure PV_Struct
        Dim GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Short
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Reserve As Short
        Dim Wert() As Short
        Dim PV As Integer
        Dim GR As Integer
        Dim RemanentWert As Short
        Dim LastChangeDate As Date
        Dim Monitoring As Boolean
        Dim ValidOnlineValue As Boolean  'Kennzeichen, ob der angezeigte Wert schon einmal online war
    End Structure

    ''' <summary>
    ''' Bearbeiten takes one text per pass of about 25 ms, so at most about 40 texts a second leave
    ''' the queue. Anything arriving faster piles up toward the 1024 limit and is then dropped
    ''' without notice.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        'Debug- und History-Meldungen anlegen, höchstens 1024 Meldungen
        If Debugmeldungen.Count < 1024 Then
            Debugmeldungen.Enqueue(Instring)
        Else
            'Buffer überläuft
        End If
    End Sub
    ''' <summary>
    ''' Opens five maps whose names end in the channel number, so channel 2 uses DRANETRA_JOB_R_2,
    ''' DRANETRA_CB_2 and so on, and drivers on different channels use separate maps. Sizes in
    ''' bytes: job read and job write 4096 each (2048 words, matching Job in Bearbeiten), callback
    ''' 8192, status 2048 (1024 words, matching p) and init 1024. The result of each open is kept in
    ''' its flag for StopSM.
    ''' </summary>
    Public Sub StartSM()
        'SharedMemory starten 
        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Read = OpenMemory(MemoryMap_DRANETRA_Job_Read)
        'Shared Memory für Ablaufsteuerung
        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Write = OpenMemory(MemoryMap_DRANETRA_Job_Write)
        'Sharedmemory -Callback automatische Änderungen von BMS
        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_CB.MemoryLength = 8192
        bMemoryMap_DRANETRA_CB = OpenMemory(MemoryMap_DRANETRA_CB)
        ' Shared Memory für Statusinformationen Debug_modus, Komminformationen,....
        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 2048
        bMemoryMap_DRANETRA_Status = OpenMemory(MemoryMap_DRANETRA_Status)
        ' Shared Memory für Initialisierungsinformationen
        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Init.MemoryLength = 1024
        bMemoryMap_DRANETRA_Init = OpenMemory(MemoryMap_DRANETRA_Init)

        Dim VKMINIT_WERTE((MemoryMap_DRANETRA_Init.MemoryLength \ 2) - 1) As Int16
    End Sub
    ''' <summary>
    ''' Writes zeros to status words 0..10 before closing, so the flags CALROZO reads are cleared.
    ''' </summary>
    Public Sub StopSM()
        'Beim Beenden Shared Memory wieder freigeben
        If bMemoryMap_DRANETRA_Status Then
            ' Static, so the same 11-word array is reused on every call. Elements 5..10 are never
            ' assigned and stay 0, so the write clears words 0..10 of the status map.
            Static p(10) As Int16
            p(0) = 0 'DRANETRA_DB_aktiv = aus 
            p(1) = 0 'DRANETRA_STRING von CALROZO aktualisiert = aus
            p(2) = 0 'DRANETRA_CB von CALROZO aktualisiert = aus
            p(3) = 0 ' CALROZO Anzahl CallBack
            p(4) = 0 ' beenden

            ' Only the status map gets this zero write before it is closed. The other maps are
            ' just closed.
            CopyToMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
            'Wieder schließen 
            CloseMemory(MemoryMap_DRANETRA_Status)
            bMemoryMap_DRANETRA_Status = False
        End If

        If bMemoryMap_DRANETRA_Job_Read Then
            CloseMemory(MemoryMap_DRANETRA_Job_Read)
            bMemoryMap_DRANETRA_Job_Read = False
        End If
        If bMemoryMap_DRANETRA_Job_Write Then
            CloseMemory(MemoryMap_DRANETRA_Job_Write)
            bMemoryMap_DRANETRA_Job_Write = False
        End If
        If bMemoryMap_DRANETRA_CB Then
            CloseMemory(MemoryMap_DRANETRA_CB)
            bMemoryMap_DRANETRA_CB = False
        End If

        If bMemoryMap_DRANETRA_Init Then
            CloseMemory(MemoryMap_DRANETRA_Init)
            bMemoryMap_DRANETRA_Init = False
        End If

    End Sub
    Public Sub LoadINI(ByVal Filename As String)
        'INI-Datei einlesen um Projektspezifische Einstellungen zu übernehmen
        Try
            If File.Exists(Filename) Then

            End If
        Catch ex As Exception
            If Debug_Flag Then
                Mod_DRANETRA.Debug_Info &= "EX Load Ini: " & ex.ToString
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the VDF table from VDF.bin and then names points from VDF_Globalnamen.txt, both read
    ''' from the project path. Main runs it on a task and awaits it before Bearbeiten starts. An
    ''' exception in the file handling ends the whole load, while an exception for a single point
    ''' only skips that point.
    ''' </summary>
    Public Sub LoadVDF()
        'VDF einlesen
        Dim vdf_pfad As String
        Dim Arraybytes() As Byte
        Dim PV As Short
        Dim GR As Short
        Dim Bytelv As Short
        Dim VDF_Zeichen As Integer
        Dim AnzahlKanäle As Short = 8
        Try
            vdf_pfad = IO.Path.Combine(strProjektDotNetPfad, "VDF.bin")
            If System.IO.File.Exists(vdf_pfad) Then
                'VDF öffnen
                Dim fs As New System.IO.FileStream(vdf_pfad, IO.FileMode.Open, IO.FileAccess.Read)
                Dim Puffer(2) As Byte
                Dim Dateigroesse As Integer
                Dateigroesse = fs.Length
                ' Each group takes 256 × 15 = 3840 bytes, so the group count is the file size
                ' divided by that; a 30720-byte file gives 8 groups, 0..7. CShort rounds the
                ' quotient instead of cutting off its fraction.
                AnzahlKanäle = CShort(Dateigroesse / (256 * 15))
                Dim AnzahlGR As Integer
                Dim Bytezeiger As Integer
                ReDim Arraybytes(Dateigroesse)
                fs.Read(Arraybytes, 0, Dateigroesse)
                fs.Close()
                AnzahlGR = AnzahlKanäle - 1
                For GR = 0 To AnzahlGR
                    Bytezeiger = GR * (256 * 27) + 3840  '3840 Basisdaten +256*27( 1Kanal) + 256*33 (2Kanäle)
                    ' Start of this group's record. Each field is a block of 256 entries indexed
                    ' by PV. It is one byte per PV, or for two-byte fields two bytes per PV at
                    ' PV*2, low byte first.
                    Bytezeiger = GR * (256 * 15)
                    ' PV runs 0..255 here, so the extra index 256 of VDF stays empty.
                    For PV = 0 To (MaxPV - 1)
                        Try
                            'Infos aus Tabelle lesen vdf_c, vdf_c_beschreib, vdf_pv_struct
                            With VDF(GR, PV)
                                .PV = PV      'Nummer des BMS-Datenpunktes
                                .GR = GR     'Gruppe des BMS-Datenpunktes

                                ' Field blocks by byte offset inside a group record: 0 type, 256
                                ' coupling, 512 station, 1024 offset (2 bytes per PV), 1536 count,
                                ' 1792 refresh mode, 2048 interval, 2304 preset (2 bytes), 3328
                                ' array count (2 bytes). For PV 5 of group 2 the record starts at
                                ' 7680, so the type byte is at 7685 and the offset bytes are at
                                ' 8714 and 8715.
                                .VarTyp = Arraybytes(PV + Bytezeiger)    'Variablentyp, (Byte, Bit, Word, Real) oder Array
                                .Kopplung = Arraybytes(PV + 256 + Bytezeiger)                     'Kopplung, interne Variable =0, Master-Server =1'1Kanal
                                .Station = Arraybytes(PV + 256 * 2 + Bytezeiger)    'Bei MasterServer "Stationsnummer", default ist 1Kanal
                                .Datenbereich = B2I(Arraybytes(PV + 256 * 3 + Bytezeiger), Arraybytes(PV * 2 + 256 * 11 + Bytezeiger + 1))
                                .Offset = B2I(Arraybytes(PV * 2 + 256 * 4 + Bytezeiger), Arraybytes(PV * 2 + 256 * 4 + Bytezeiger + 1))

                                ' For an integer array the file stores the highest index, so a
                                ' stored 3 gives Anzahl 4 and Wert(0..3). Other types read a
                                ' one-byte count and get a single-element Wert.
                                If .VarTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                    .Anzahl = 1 + B2I(Arraybytes(PV * 2 + 256 * 13 + Bytezeiger), Arraybytes(PV * 2 + 1 + 256 * 13 + Bytezeiger))    ' Element-Anzahl
                                    ReDim VDF(GR, PV).Wert(.Anzahl - 1)
                                Else
                                    .Anzahl = Arraybytes(PV + 256 * 4 + 256 * 2 + Bytezeiger)
                                    ReDim VDF(GR, PV).Wert(0)
                                End If

                                ' The preset also supplies DebugMode when the point is named
                                ' debugwindow or debug_window further down.
                                .Vorgabe = B2I(Arraybytes(PV * 2 + 256 * 9 + Bytezeiger), Arraybytes(PV * 2 + 1 + 256 * 9 + Bytezeiger)) 'int16 
                                .AuffrischModus = Arraybytes(PV + 256 * 2 + 256 * 5 + Bytezeiger)    ' Modus, Auffrischmodus, PCUeberschreibt
                                .Intervall = Arraybytes(PV + 256 * 3 + 256 * 5 + Bytezeiger)            ' Intervall
                            End With

                        Catch ex As Exception
                            ' A failure for one point is logged, and the loop goes on with the
                            ' next PV.
                            If Debug_Flag Then
                                Mod_DRANETRA.Debug_Info &= "EX99.1: " & ex.ToString & vbCrLf
                            End If
                        End Try
                    Next
                Next
                ' Each non-empty line is split at colons into GR, PV, a third number and the name,
                ' for example "3:22:-1:Light1". Only lines whose third number is -1 and whose GR
                ' is below 255 change anything. Even then, only points whose coupling byte equals
                ' this driver's channel number are named.
                Dim VDF_Globalnamen_Datei As String = IO.Path.Combine(strProjektDotNetPfad, "VDF_Globalnamen.txt")
                '"GR PV Anz Globalname" -> "00003 00022 00001 GlitzerLicht1"
                If File.Exists(VDF_Globalnamen_Datei) Then
                    Dim Reader As IO.StreamReader
                    ' IsUniCode selects UTF-16 when the second byte of the file is zero; otherwise
                    ' the default encoding is used.
                    If IsUniCode(VDF_Globalnamen_Datei) Then
                        Reader = New IO.StreamReader(VDF_Globalnamen_Datei, System.Text.Encoding.Unicode)
                    Else
                        Reader = New IO.StreamReader(VDF_Globalnamen_Datei, System.Text.Encoding.Default)
                    End If
                    Dim Zl As String = " "
                    Try
                    ' Reader.Close runs in Finally, so the file is closed even when a bad number
                    ' throws. That exception then reaches the outer handler, and the remaining
                    ' lines are not read.
                    While Not Reader.EndOfStream
                        Zl = Reader.ReadLine
                        If Trim(Zl) = "" Then
                            'Leerzeile
                        Else
                            'Zeile auswerten
                            VDF_Zeichen = InStr(1, Zl, ":")
                            If VDF_Zeichen > 0 Then
                                ' Convert.ToInt16 throws on text that is not a number or lies
                                ' outside the Int16 range.
                                GR = Convert.ToInt16(Left(Zl, VDF_Zeichen - 1))
                                ' Right keeps everything after the first colon. After three such
                                ' cuts the name is the whole remainder, so a name may itself
                                ' contain colons.
                                Zl = Right(Zl, Zl.Length - VDF_Zeichen)
                                VDF_Zeichen = InStr(1, Zl, ":")
                                If VDF_Zeichen > 0 Then
                                    PV = Convert.ToInt16(Left(Zl, VDF_Zeichen - 1))
                                    Zl = Right(Zl, Zl.Length - VDF_Zeichen)
                                    VDF_Zeichen = InStr(1, Zl, ":")
                                    If VDF_Zeichen > 0 Then     'Name
                                        Bytelv = Convert.ToInt16(Left(Zl, VDF_Zeichen - 1))
                                        Zl = Right(Zl, Zl.Length - VDF_Zeichen)
                                        ' Lines with any other third value are ignored. GR must
                                        ' stay below 255 for the lookup into VDF.
                                        If Bytelv = -1 AndAlso GR < 255 Then
                                            ' On channel 1, a point whose coupling byte is 1 gets
                                            ' this name. Points coupled to other channels stay
                                            ' unnamed in this driver.
                                            If VDF(GR, PV).Kopplung = IntKanalNR Then  ' Kopplung -1 = KanalNR, auf die Datei angewendet werden soll
                                                VDF(GR, PV).GlobalName = Zl
                                                ' These name checks ignore case. debugwindow and
                                                ' debug_window take DebugMode from the point's
                                                ' preset, so a preset of 2 turns logging on before
                                                ' any job arrives. A preset of 0 leaves Debug_Flag
                                                ' as it was.
                                                If Zl.ToLower = "debugwindow" Then
                                                    DebugMode = VDF(GR, PV).Vorgabe
                                                    If DebugMode > 0 Then
                                                        Debug_Flag = True
                                                    End If
                                                ElseIf Zl.ToLower = "debug_window" Then
                                                    DebugMode = VDF(GR, PV).Vorgabe
                                                    If DebugMode > 0 Then
                                                        Debug_Flag = True
                                                    End If
                                                ElseIf Zl.ToUpper = "RECEIVE" Then
                                                    If EventVars.ContainsKey(VDF(GR, PV).GlobalName) Then
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Duplicate Event Variable changed(" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars(VDF(GR, PV).GlobalName) = VDF(GR, PV)
                                                    Else
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Add Event Variable (" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars.Add(VDF(GR, PV).GlobalName, VDF(GR, PV))
                                                    End If
                                                ElseIf Zl.ToUpper = "RECEIVELENGTH" Then
                                                    If EventVars.ContainsKey(VDF(GR, PV).GlobalName) Then
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Duplicate Event Variable changed(" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars(VDF(GR, PV).GlobalName) = VDF(GR, PV)
                                                    Else
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Add Event Variable (" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars.Add(VDF(GR, PV).GlobalName, VDF(GR, PV))
                                                    End If
                                                ElseIf Zl.ToUpper = "STATUS" Then
                                                    If EventVars.ContainsKey(VDF(GR, PV).GlobalName) Then
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Duplicate Event Variable changed(" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars(VDF(GR, PV).GlobalName) = VDF(GR, PV)
                                                    Else
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Add Event Variable (" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars.Add(VDF(GR, PV).GlobalName, VDF(GR, PV))
                                                    End If
                                                ElseIf Zl.ToUpper = "LMSTAT" Then
                                                    If EventVars.ContainsKey(VDF(GR, PV).GlobalName) Then
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Duplicate Event Variable changed(" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars(VDF(GR, PV).GlobalName) = VDF(GR, PV)
                                                    Else
                                                        If Debug_Flag Then
                                                            Debug_Info &= "Add Event Variable (" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                        End If
                                                        EventVars.Add(VDF(GR, PV).GlobalName, VDF(GR, PV))
                                                    End If
                                                ElseIf VDF(GR, PV).AuffrischModus = VDF_Modus.Ereignis And VDF(GR, PV).Offset = 0 Then                      'AuffrischModus 2 = Ereignisgesteuerte Variable
                                                    If Zl.Length > 0 Then
                                                        If EventVars.ContainsKey(VDF(GR, PV).GlobalName) Then
                                                            If Debug_Flag Then
                                                                Debug_Info &= "Duplicate Event Variable changed(" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                            End If
                                                            EventVars(VDF(GR, PV).GlobalName) = VDF(GR, PV)
                                                        Else
                                                            If Debug_Flag Then
                                                                Debug_Info &= "Add Event Variable (" & GR & "/" & PV & ") " & Zl & vbCrLf
                                                            End If
                                                            EventVars.Add(VDF(GR, PV).GlobalName, VDF(GR, PV))
                                                        End If
                                                    End If

                                                End If

                                                ' Every point named here, special or not, is also
                                                ' recorded under its six-digit key. A later line for
                                                ' the same GR and PV replaces the name.
                                                If VDFGlobalnameDict.ContainsKey(GR.ToString("D3") & PV.ToString("D3")) Then
                                                    VDFGlobalnameDict(GR.ToString("D3") & PV.ToString("D3")) = Zl
                                                Else
                                                    VDFGlobalnameDict.Add(GR.ToString("D3") & PV.ToString("D3"), Zl)
                                                End If
                                            End If

                                        End If
                                    End If

                                End If


                            Else
                                ' Lines without any colon are logged when debugging is on. Lines
                                ' with only one or two colons are skipped without a message.
                                If Debug_Flag Then
                                    Debug_Info &= "Unknown Format Text (" & VDF_Globalnamen_Datei & ") " & Zl & vbCrLf
                                End If
                                'Fehler VDF -Format
                            End If

                        End If

                    End While
                    Finally
                    Reader.Close()
                    End Try

                Else
                    'VDF existiert, keine VDF-Globalnamen Datei vorhanden
                End If

            End If

        Catch ex As Exception
            If Debug_Flag Then
                Debug_Info &= "EX98: " & ex.ToString & vbCrLf
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when the file exists, has at least two bytes and its second byte is 0.
    ''' This matches UTF-16 little-endian text that starts with an ASCII character and has no byte
    ''' order mark, where "3:" is stored as 33 00 3A 00.
    ''' </summary>
    Public Function IsUniCode(ByVal Filename As String) As Boolean
        ' Ermitteln des Codesets im Header einer Datei
        If File.Exists(Filename) Then
            Dim fs As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            If fs.Length >= 2 Then
                Dim Arraybytes(2) As Byte
                fs.Read(Arraybytes, 0, 2)
                fs.Close()
                If Arraybytes(1) = 0 Then
                    Return True
                End If
            End If
            fs.Close()
            Return False
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' XORs each UTF-16 code unit with 129 (&amp;H81), so applying the function twice gives back
    ''' the input. For example "A" (65, &amp;H41) becomes ChrW(&amp;HC0), which is 192, and turns
    ''' back into 65. Only the low 8 bits change, and a Nothing argument throws on s.Length.
    ''' </summary>
    Public Function XOREncryptDecrypt(ByVal s As String) As String
        'SingleByte-XOR-Verschlüsselung
        Dim cryptKey As Integer = 129
        Dim inputText As StringBuilder = New StringBuilder(s)
        Dim cryptText As StringBuilder = New StringBuilder(s.Length)
        Dim cryptChar As Char
        Dim i As Integer
        For i = 0 To s.Length - 1
            cryptChar = inputText(i)
            cryptChar = ChrW(AscW(cryptChar) Xor cryptKey)
            cryptText.Append(cryptChar)
        Next
        Return cryptText.ToString()
    End Function

    ''' <summary>
    ''' Used by the first task Bearbeiten starts, so the log shows when the maps were opened.
    ''' </summary>
    Private Sub writeDebugLine(ByVal text As String)
        If Debug_Flag Then Debug_Info &= (text & vbCrLf)
    End Sub

    ''' <summary>
    ''' Main loop of the driver, one pass about every 25 ms until BeendenFlag is set. Each pass
    ''' reads the status map, hands out debug text, answers the CALROZO string handshake, updates both
    ''' life counters, passes on error codes, flushes queued change events and starts at most one
    ''' job. StopSM runs once the loop ends.
    ''' </summary>
    Public Sub Bearbeiten()
        'Ablaufsteuerung für DRANETRA
        Dim i As Integer = Second(Now)

        ' Status words used: 1 string-info request from CALROZO, 3 number of pending callback entries,
        ' 4 end request, 5 text direction flag, 6 DRANETRA life counter, 7 CALROZO life counter, 9 error
        ' code. Words 512..767 hold text from CALROZO and words 768..1023 hold text to CALROZO.
        Dim p(1023) As Int16       'Statusinformationen
        ' Job mirrors the whole job read map as 2048 words. Word 3 is the job counter, and words
        ' 1024, 1280 and 1536 each start 256 words (512 characters) holding the server name, the
        ' topic and the global name.
        Dim Job(2047) As Int16     'Jobinformationen
        Dim Telegramm(2047) As Int16 'Zwischenspeicher zum Vergleich
        Dim Status As String

        'CALROZO-Kommunikation
        Dim cb As VDF_VAR

        'Jobinformationen
        DriverInit = True

        ' StartSM must run before the first CopyFromMemory, because the maps exist only from here
        ' on.
        StartSM()
        ' This first trivial task makes sure VKMINIT_Task is not Nothing, so the job check can
        ' test IsCompleted from the first pass on. Later the same variable holds either the
        ' VKMINIT task or the running job, which keeps those two from overlapping.
        Dim VKMINIT_Task = Task.Run(Sub()
                                        writeDebugLine("Start SM")
                                    End Sub)
        While Not BeendenFlag

            ' Status words are written back only when this flag is set, so passes with nothing new
            ' leave the words CALROZO wrote untouched.
            Dim DB_GeändertFlag As Boolean = False
            'Statusinformationen von Shared Memory abholen

            CopyFromMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
            ' The loop finishes the current pass before it ends, so a callback block or a job
            ' start that falls into this pass still happens.
            If p(SM_DRANETRA_Status.Ending) <> 0 Then
                LZ_DRANETRA = -1 ' CALROZO soll merken, dass Abschalten unerwünscht ist
                BeendenFlag = True  ' CALROZO hat beenden angemeldet
            End If

            If Debugmeldungen.Count > 0 Then
                'Debugmeldungen
                Dim DebugMeldung_Pointer As Integer = 512 + 256
                Dim DebugMeldung As String
                DebugMeldung = Debugmeldungen.Dequeue()
                DebugMeldung = DebugMeldung.PadRight(512)
                Dim iChar As Integer
                Dim ByteHigh As Byte
                Dim ByteLow As Byte
                Dim h1 As Int16
                For iChar = 0 To 255
                    ByteHigh = Asc(Mid(DebugMeldung, (iChar * 2) + 1, 1))
                    ByteLow = Asc(Mid(DebugMeldung, (iChar * 2) + 2, 1))
                    h1 = Val("&H" & Right("00" & Hex(ByteHigh), 2) & Right("00" & Hex(ByteLow), 2))
                    p(DebugMeldung_Pointer + iChar) = h1
                Next
                p(SM_DRANETRA_Status.StringInfo) = 2 ' Debugmeldungen sollen ausgelesen werden
                DB_GeändertFlag = True
            End If
            ' Word 1 = 1 means CALROZO has put text into words 512..767. It is reset here and written
            ' back with this pass, and VKMINIT then runs with the init map contents.
            If p(1) = 1 Then
                ' Clearing word 1 in p answers the request. The reset reaches CALROZO only when p
                ' is written back at the end of the pass.
                p(1) = 0
                'Status(I610- Info) lesen
                Status = ""
                Dim ByteArray(2) As Byte
                Dim Pointer As Integer = 512
                Dim i2 As Integer
                Dim cinit1, cinit2 As Char
                For i2 = 0 To 255
                    ' BitConverter returns the low byte first, so CALROZO's text is read low byte
                    ' then high byte, the reverse of the order used for outgoing text; word &H4B4F
                    ' reads as "OK". Zero bytes become spaces, and Trim removes the padding.
                    ByteArray = BitConverter.GetBytes(p(Pointer + i2))
                    cinit1 = Chr(ByteArray(0))
                    If ByteArray(0) = 0 Then cinit1 = " "
                    cinit2 = Chr(ByteArray(1))
                    If ByteArray(1) = 0 Then cinit2 = " "
                    If cinit1 <> Chr(0) Then Status &= cinit1
                    If cinit2 <> Chr(0) Then Status &= cinit2
                Next
                ' StringInfo is public and keeps the last text CALROZO sent.
                StringInfo = Status.Trim
                ' Statusstring wieder löschen (sonst beendet sich CALROZO sofort aufgrund falscher Signalisierung)
                Dim iChar As Integer
                Dim ByteHigh As Byte
                Dim ByteLow As Byte
                Dim h1 As Int16
                Pointer = 512 + 256
                For iChar = 0 To 255
                    ' The driver name is packed the same way as debug text, high byte first, and
                    ' replaces whatever was in the area CALROZO reads from.
                    ByteHigh = Asc(Mid(strDriverName.PadRight(512), (iChar * 2) + 1, 1))
                    ByteLow = Asc(Mid(strDriverName.PadRight(512), (iChar * 2) + 2, 1))
                    h1 = Val("&H" & Right("00" & Hex(ByteHigh), 2) & Right("00" & Hex(ByteLow), 2))
                    p(Pointer + iChar) = h1
                Next
                p(SM_DRANETRA_Status.StringInfo) = 1 ' CALROZO anmelden, dass der StringInfo gelöscht wurde
                DB_GeändertFlag = True

                'VKMINIT (Grundparametrierung senden)
                CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)
                VKMINIT_Task = Task.Run(Sub()
                                            VKMINIT(VKKInit)
                                        End Sub)
            End If

            'Lebenscounter DRANETRA
            If i <> Second(Now) Then
                i = Second(Now)
                ' LZ_DRANETRA steps once per change of the clock second and wraps from 32767 to 1, so
                ' wrapping never brings it back to 0.
                LZ_DRANETRA += 1
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                ' Word 6 is written only when the clock second changes, so CALROZO sees at most
                ' one step per second.
                p(6) = LZ_DRANETRA
                DB_GeändertFlag = True
            End If

            'Lebenscounter CALROZO Überwachung
            If LZ_CALROZO <> p(7) Then
                ' Any change of word 7, in either direction, counts as a sign of life and restarts
                ' the count.
                LZ_CALROZO = p(7)
                T1_CALROZO = Second(Now)
                T2_CALROZO = 0
            ElseIf T1_CALROZO = Second(Now) Then
            Else
                T1_CALROZO = Second(Now)
                T2_CALROZO += 1
                ' T2_CALROZO counts second changes during which word 7 kept the same value, so after
                ' 11 such seconds the loop ends. Any change of word 7 starts the count again.
                If T2_CALROZO > 10 Then
                    BeendenFlag = True
                End If
            End If

            'Fehlercode in Status-Memory schreiben
            If glbFehlercode <> 0 Then ' Fehlercode löschen
                p(9) = glbFehlercode
                ' The error code is passed on once and then cleared. Word 9 keeps it until CALROZO
                ' overwrites it.
                glbFehlercode = 0
                DB_GeändertFlag = True
            End If

            ' The list lock is held during packing, so a Create_CB_Array call from the running job
            ' waits until this block ends.
            SyncLock Aufträge_CallBack
                If Aufträge_CallBack.Count > 0 Then 'Keine Aufträge, Schleife verlassen.
                    If p(SM_DRANETRA_Status.CallBack) = 0 Then 'CallBack-Informationen müssen von CALROZO abgearbeitet sein, bevor neue überschrieben werden
                        ' The callback map holds 8192 bytes, which is 4096 words. Each entry is
                        ' written as GR, PV, count, then an offset word if the point is an integer
                        ' array, then the values. One entry for GR 3, PV 22 with the single value
                        ' 7 fills words 1..4 with 3, 22, 1, 7.
                        Dim Cb_Telegramm(MemoryMap_DRANETRA_CB.MemoryLength \ 2 - 1) As Short    'Pufferspeicher müsste ausreichend groß sein
                        Dim CB_Pointer As Integer = 0
                        Dim AuftragsPointer As Integer = 0
                        For Each cb In Aufträge_CallBack
                            ' Länge is the entry's size in words: 3 plus the count, plus 1 for an
                            ' integer array. A two-value array entry therefore needs 6 words.
                            Dim Länge As Integer = 3 + cb.Anzahl
                            If VDF(cb.GR, cb.PV).VarTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then Länge += 1
                            If CB_Pointer + Länge > Cb_Telegramm.Length - 1 Then Exit For
                            CB_Pointer += 1
                            Cb_Telegramm(CB_Pointer) = cb.GR
                            CB_Pointer += 1
                            Cb_Telegramm(CB_Pointer) = cb.PV
                            CB_Pointer += 1
                            Cb_Telegramm(CB_Pointer) = cb.Anzahl
                            If VDF(cb.GR, cb.PV).VarTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                                CB_Pointer += 1
                                Cb_Telegramm(CB_Pointer) = cb.Offset
                            End If
                            For Awc = 0 To cb.Anzahl - 1
                                CB_Pointer += 1
                                Dim v1 As Int16
                                If (cb.Array IsNot Nothing) AndAlso (Awc < cb.Array.Length) Then v1 = cb.Array(Awc)
                                Cb_Telegramm(CB_Pointer) = v1
                            Next
                            AuftragsPointer += 1
                        Next
                        ' CB_Pointer is the last word used, so the count in word 0 includes word 0
                        ' itself; for the single entry above it is 5.
                        Cb_Telegramm(0) = CB_Pointer + 1
                        ' Word 3 gets the entry count. Entries queued while it is nonzero stay in
                        ' the list until CALROZO sets it back to 0 (see ClearCB), as do entries that do not fit.
                        p(SM_DRANETRA_Status.CallBack) = AuftragsPointer 'Zwischenspeicher enthält neue Informationen
                        ' Math.Max removes one entry even when none fitted. An entry too large for
                        ' the map is therefore dropped instead of blocking the list forever; word
                        ' 3 is then 0, and the map is still written.
                        Aufträge_CallBack.RemoveRange(0, Math.Max(AuftragsPointer, 1))
                        DB_GeändertFlag = True
                        ' The callback map is written before p reaches the status map below, so
                        ' CALROZO sees the nonzero count in word 3 only after the entries are in
                        ' place.
                        CopyToMemory(MemoryMap_DRANETRA_CB, Cb_Telegramm, 0, Cb_Telegramm.Length)
                    End If
                End If
            End SyncLock
            ' The whole 1024-word array is written, so the word 1 reset, word 5, both life counter
            ' words and word 9 all reach CALROZO together.
            If DB_GeändertFlag Then CopyToMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length) 'Zwischenspeicher enthält neue Informationen
            'Neue Aufträge von CALROZO synchronisieren
            If VKMINIT_Task.IsCompleted = True Then
                ' Only one job runs at a time. The job area is a single slot, so if CALROZO changes it
                ' more than once while a job runs, only the last contents are seen.
                CopyFromMemory(MemoryMap_DRANETRA_Job_Read, Job, 0, Job.Length)
                ' Any difference counts, not only an increase, so a counter that wraps around or
                ' restarts still starts a job.
                If m_Masterauftragszähler <> Job(3) Then
                    'Neuer Auftrag von CALROZO eingetroffen, Auftrag an neue VerdrahtungsInfo leiten
                    m_Masterauftragszähler = Job(3)

                    Dim Telegramm_DB() As Short
                    ' Only the first 300 words go to the job, and DRANETRA_Auftrag writes these 300
                    ' words back to the write map. The strings beyond them are passed as separate
                    ' arguments.
                    ReDim Telegramm_DB(299)
                    Dim Strg1 As String = ""
                    'Servername wandeln
                    Dim ByteArray1(2) As Byte
                    ' Uses the same decoding as the status text: each word gives its low byte and
                    ' then its high byte, zeros become spaces, and Trim drops them.
                    Dim Pointer1 As Integer = 1024
                    Strg1 = ""
                    Dim i2 As Integer
                    Dim c12, c2 As Char
                    For i2 = 0 To 255
                        ByteArray1 = BitConverter.GetBytes(Job(Pointer1 + i2))
                        c12 = Chr(ByteArray1(0))
                        If ByteArray1(0) = 0 Then c12 = " "
                        c2 = Chr(ByteArray1(1))
                        If ByteArray1(1) = 0 Then c2 = " "
                        If c12 <> Chr(0) Then Strg1 &= c12
                        If c2 <> Chr(0) Then Strg1 &= c2
                    Next
                    Dim sServerName As String = Strg1.Trim

                    'Topic wandeln
                    Pointer1 = 1024 + 256
                    Strg1 = ""
                    For i2 = 0 To 255
                        ByteArray1 = BitConverter.GetBytes(Job(Pointer1 + i2))
                        c12 = Chr(ByteArray1(0))
                        If ByteArray1(0) = 0 Then c12 = " "
                        c2 = Chr(ByteArray1(1))
                        If ByteArray1(1) = 0 Then c2 = " "
                        If c12 <> Chr(0) Then Strg1 &= c12
                        If c2 <> Chr(0) Then Strg1 &= c2
                    Next
                    ' The topic is kept in a module field. The server name and global name stay
                    ' local to this pass and are captured by the task.
                    sTopicName = Strg1.Trim

                    'Globalname konvertieren
                    Pointer1 = 1024 + 256 + 256
                    Strg1 = ""
                    For i2 = 0 To 255
                        ByteArray1 = BitConverter.GetBytes(Job(Pointer1 + i2))
                        c12 = Chr(ByteArray1(0))
                        If ByteArray1(0) = 0 Then c12 = " "
                        c2 = Chr(ByteArray1(1))
                        If ByteArray1(1) = 0 Then c2 = " "
                        If c12 <> Chr(0) Then Strg1 &= c12
                        If c2 <> Chr(0) Then Strg1 &= c2
                    Next
                    Dim sGlobalName As String = Strg1.Trim

                    'Analyse Auftrag erfolgreich
                    Array.Copy(Job, 0, Telegramm_DB, 0, 300)     'Telegramm clonen
                    ' Dispose is called only on a task that has completed, which Task.Dispose
                    ' requires.
                    VKMINIT_Task.Dispose()
                    If (Debug_Flag = True) Then
                        DRANETRA_DEBUG &= "-> " & Date.Now.Second & "." & Date.Now.Millisecond.ToString("D3") & ": " & Telegramm_DB(13) & "/" & Telegramm_DB(14) & " (" & Telegramm_DB(1) & "/" & CStr(m_Masterauftragszähler) & ") Anz= " & CStr(Telegramm_DB(25)) & vbCrLf
                    End If
                    'Auftrag bearbeiten
                    VKMINIT_Task = Task.Run(Sub()
                                                ' m_Masterauftragszähler is read when the task runs,
                                                ' but this thread changes it only after the task has
                                                ' completed, so the task sees the value set above.
                                                ' DRANETRA_Auftrag changes Telegramm_DB in place and
                                                ' writes it to the job write map as its answer.
                                                DRANETRA_Auftrag(m_Masterauftragszähler, Telegramm_DB, sServerName, sTopicName, sGlobalName)
                                            End Sub)

                End If
            End If

            ' The 25 ms pause sets the pass rate. Jobs run on their own task meanwhile, so a slow
            ' reply delays only the next job start, not the status handling.
            Threading.Thread.Sleep(25)
        End While

        ' Runs once the loop has ended, whether CALROZO asked for it or its life counter stopped.
        StopSM()


    End Sub
    ''' <summary>
    ''' Sets up communication from the init words. When word 17 is 1, TCP is selected and
    ''' connections are made later, per station, by DRANETRA_Auftrag. Otherwise it opens COM&lt;word
    ''' 11&gt;, or, if that port is not listed, the first listed port numbered above 2 that opens.
    ''' Runs on a task; an exception here ends the task as faulted, which still counts as completed
    ''' for Bearbeiten's job check.
    ''' </summary>
    Public Sub VKMINIT(ByVal IVKKINIT() As Int16)


        If VKKInit(17) = 1 Then                         'TCP, COM
            'TCP Mode , kein Init sondern Verbindungsaufbau beim ersten Auftrag je Station
            ComModeTCP = True
            If Debug_Flag Then Debug_Info &= "Init: Mode=" & VKKInit(17) & " --> TCP " & vbCrLf
        Else
            'COM-Modus
            Debug_Info = "Init: Mode=" & VKKInit(17) & ", COMPort= " & VKKInit(11) & ", BaudRate=" & VKKInit(15) & ", Ft=" & VKKInit(29) & vbCrLf
            ComModeTCP = False
            Dim ComPorts As New List(Of String) ' Liste aller aktuell erkannten COM-Ports
            ComPorts.AddRange(System.IO.Ports.SerialPort.GetPortNames) 'Com-Ports auflisten
            'Gewünschten Commport öffnen

            If ComPorts.Contains("COM" & VKKInit(11)) Then
                SerialPort.PortName = "COM" & VKKInit(11)
                COMPortName = SerialPort.PortName
                ' An open port is closed first because SerialPort does not accept a new PortName
                ' while it is open.
                If SerialPort.IsOpen Then
                    SerialPort.Close()
                    Threading.Thread.Sleep(500)
                Else
                End If
                Dim l As Integer
                ' The init word holds the rate divided by 10, so 960 means 9600 and 11520 means
                ' 115200. Any code not listed falls back to 9600 and is logged as code × 10.
                Select Case IVKKINIT(15)
                    Case 11
                        SerialPort.BaudRate = 110
                    Case 30
                        SerialPort.BaudRate = 300
                    Case 60
                        SerialPort.BaudRate = 600
                    Case 120
                        SerialPort.BaudRate = 1200
                    Case 240
                        SerialPort.BaudRate = 2400
                    Case 960
                        SerialPort.BaudRate = 9600
                    Case 1440
                        SerialPort.BaudRate = 14400
                    Case 1920
                        SerialPort.BaudRate = 19200
                    Case 3840
                        SerialPort.BaudRate = 38400
                    Case 5760
                        SerialPort.BaudRate = 57600
                    Case 11520
                        SerialPort.BaudRate = 115200
                    Case Else
                        SerialPort.BaudRate = 9600
                        If Debug_Flag Then Debug_Info &= "Baud Rate " & VKKInit(15) * 10 & " not defined, using 9600 instead" & vbCrLf
                End Select
                BaudRate = SerialPort.BaudRate
                ' The line settings are fixed at 7 data bits, even parity, one stop bit and no
                ' handshake. They are repeated wherever the port is rebuilt in ReadBuffer and
                ' WriteString, so any change must be made in all of those places.
                SerialPort.Parity = Parity.Even
                SerialPort.DataBits = 7
                SerialPort.StopBits = StopBits.One
                SerialPort.Handshake = Handshake.None
                SerialPort.WriteBufferSize = 640
                SerialPort.ReadBufferSize = 640
                SerialPort.DiscardNull = False
                SerialPort.Open()
                l = 0
                ' Polls IsOpen every 50 ms, up to 31 times (about 1.5 s), before giving up.
                Do While Not SerialPort.IsOpen
                    l += 1
                    Threading.Thread.Sleep(50)
                    If l > 30 Then
                        Exit Do
                    End If
                Loop
                If SerialPort.IsOpen Then
                    ' RTS and DTR are raised only once the port is open.
                    SerialPort.RtsEnable = True
                    SerialPort.DtrEnable = True
                Else
                    If Debug_Flag = True Then Debug_Info &= "Can't open COM" & VKKInit(11) & vbCrLf
                End If
            Else
                If Debug_Flag Then Debug_Info &= "COM" & VKKInit(11) & " not available" & vbCrLf
                ' Fallback: tries the listed ports in the order GetPortNames returns them and
                ' skips COM1 and COM2. With COM1, COM3 and COM5 listed it tries COM3 first and
                ' stops at the first port that opens. COMPortName ends up as the last port tried.
                If ComPorts.Count > 0 Then  'open any port (>2) available
                    If Debug_Flag Then Debug_Info &= ("Try open different COM Port" & vbCrLf)
                    For Each s In ComPorts
                        If CInt(s.Replace("COM", "")) > 2 Then
                            SerialPort.PortName = s
                            If Debug_Flag Then Debug_Info &= "Try open " & s & vbCrLf
                            COMPortName = SerialPort.PortName
                            If SerialPort.IsOpen Then
                                SerialPort.Close()
                                Threading.Thread.Sleep(500)
                            Else
                            End If
                            Dim l As Integer
                            Select Case IVKKINIT(15)
                                Case 11
                                    SerialPort.BaudRate = 110
                                Case 30
                                    SerialPort.BaudRate = 300
                                Case 60
                                    SerialPort.BaudRate = 600
                                Case 120
                                    SerialPort.BaudRate = 1200
                                Case 240
                                    SerialPort.BaudRate = 2400
                                Case 960
                                    SerialPort.BaudRate = 9600
                                Case 1440
                                    SerialPort.BaudRate = 14400
                                Case 1920
                                    SerialPort.BaudRate = 19200
                                Case 3840
                                    SerialPort.BaudRate = 38400
                                Case 5760
                                    SerialPort.BaudRate = 57600
                                Case 11520
                                    SerialPort.BaudRate = 115200
                                Case Else
                                    SerialPort.BaudRate = 9600
                                    If Debug_Flag Then Debug_Info &= "Baud Rate " & VKKInit(15) * 10 & " not defined, using 9600 instead" & vbCrLf
                            End Select
                            BaudRate = SerialPort.BaudRate
                            SerialPort.Parity = Parity.Even
                            SerialPort.DataBits = 7
                            SerialPort.StopBits = StopBits.One
                            SerialPort.Handshake = Handshake.None
                            SerialPort.WriteBufferSize = 640
                            SerialPort.ReadBufferSize = 640
                            SerialPort.DiscardNull = False
                            SerialPort.Open()
                            l = 0
                            Do While Not SerialPort.IsOpen
                                l += 1
                                Threading.Thread.Sleep(50)
                                If l > 30 Then
                                    Exit Do
                                End If
                            Loop
                            If SerialPort.IsOpen Then
                                SerialPort.RtsEnable = True
                                SerialPort.DtrEnable = True
                                Exit For
                            Else
                                If Debug_Flag = True Then Debug_Info &= "Can't open COM" & VKKInit(11) & vbCrLf
                            End If
                        End If
                    Next
                Else
                    If Debug_Flag = True Then Debug_Info &= "No COM Ports available" & vbCrLf
                End If
            End If
        End If

        LastBMSVersionRequest = Date.Now
    End Sub
    ''' <summary>
    ''' Sets status word 3 back to 0, reading and writing the first 101 words. This tells Bearbeiten
    ''' that the previous callback block has been taken and a new one may be written.
    ''' </summary>
    Public Sub ClearCB()
        'CallBack-Informationen löschen
        Dim p(100) As Int16
        CopyFromMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
        p(SM_DRANETRA_Status.CallBack) = 0 'Value Callback löschen
        CopyToMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
    End Sub
    ''' <summary>
    ''' Returns word 3, the number of callback entries CALROZO has not yet taken.
    ''' </summary>
    Public Function ReadCB() As Integer 'CallBack überwachen, übergibt die Anzahl der geänderten Elemente
        Dim p(10) As Int16
        CopyFromMemory(MemoryMap_DRANETRA_Status, p, 0, p.Length)
        Return p(SM_DRANETRA_Status.CallBack)
    End Function
    ''' <summary>
    ''' Queues one callback entry for Bearbeiten to pack into the callback map. The array reference
    ''' is stored as given, not copied, so the caller must not change the array afterwards. Myint16
    ''' needs at least one element, because the log text reads element 0 after the entry is already
    ''' queued.
    ''' </summary>
    Public Sub Create_CB_Array(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer, ByVal Anzahl As Integer, ByVal Myint16() As Int16)
        'Einen SM CallBack auslösen
        Dim vdf_call As New VDF_VAR    'gefundene Auftragsstelle
        ' Resets every field to its default before the few used fields are set.
        vdf_call = Nothing
        vdf_call.GR = gr
        vdf_call.PV = pv
        vdf_call.Offset = offset
        vdf_call.Anzahl = Anzahl
        vdf_call.Array = Myint16
        SyncLock Aufträge_CallBack
            Aufträge_CallBack.Add(vdf_call)
        End SyncLock
        Dim Infotext As String = "EVENT (" & gr & "/" & pv & "/" & offset & "/" & Anzahl & ") --> " & Myint16(0)
        For i As Integer = 1 To Myint16.Length - 1
            Infotext &= " " & Myint16(i)
        Next
        If Debug_Flag Then Debug_Info &= Infotext & vbCrLf
    End Sub
    ''' <summary>
    ''' Handles one job from CALROZO. iVKKDat words: 1 job type (3 = write, 2 = query with "?"), 13 GR,
    ''' 14 PV, 15 type, 22 station, 23 area, 24 offset, 25 count, 26 refresh mode, 27 interval, 28
    ''' array index, 30 onward values. Every path, the exception path included, sets word 7 to the
    ''' job number and word 8 to 0 and writes the words back, so each job gets an answer.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        Dim Mvar As Auftrag_Structure
        Mvar = Nothing
        Dim Debug_Pointer As Integer = 0
        Try
            ' Init word 14 is the number of consecutive communication failures tolerated before
            ' the STATUS event point gets a 0. It is read again on every job.
            Fehlertoleranz = VKKInit(14)
            With Mvar
                .AuftragNR = AuftragNR
                .Station = iVKKDat(22)                   'Station
                .GR = iVKKDat(13)            'Gruppe
                .PV = iVKKDat(14)            'Punkt
                .VarTyp = iVKKDat(15)
                .Datenbereich = iVKKDat(23)
                .Offset = iVKKDat(24)
                .Anzahl = iVKKDat(25)            'bei Ereignis- und Schreibtelegrammen = Anzahl Variablen
                .ServerName = Trim(sServerName)
                .TopicName = sTopicName
                .GlobalName = sGlobalName
                .AuffrischModus = iVKKDat(26)
                .Intervall = iVKKDat(27)
                .ArrayIndex = iVKKDat(28)
                .Auftragstyp = iVKKDat(1)
            End With  'Mvar

            'Überprüfe ob Verbindung zu Station mit Partner aufgebaut ist
            If ComModeTCP Then
                ' Connecting happens here rather than in VKMINIT: the first job for a station
                ' connects, and later jobs reconnect when Status is 1.
                If SK(Mvar.Station).Status = 0 Then
                    'Status 0 = kein Port vorhanden und noch kein Initialisierungsversuch
                    Dim IPArray() As String = sServerName.Split("."c)
                    'SERVER-Name wird als IP-Adresse interpretiert
                    If IPArray.Length = 4 AndAlso IsNumeric(IPArray(3)) Then
                        ' The station number is added to the last part of the server name. Server
                        ' a.b.c.10 with station 3 connects to a.b.c.13 on the fixed port, and the
                        ' sum must stay below 255.
                        If Mvar.Station + CInt(IPArray(3)) < 255 Then
                            Try
                                Dim StationIP As String = IPArray(0) & "." & IPArray(1) & "." & IPArray(2) & "." & (CInt(IPArray(3)) + Mvar.Station)
                                SK(Mvar.Station).Adresse = StationIP
                                ' If the connect fails, the handler sets Status back to 0, so the
                                ' next job for this station tries again from the server name.
                                SK(Mvar.Station).Status = 1

                                SK(Mvar.Station).SK = New Net.Sockets.TcpClient
                                SK(Mvar.Station).SK.Connect(StationIP, 6850)
                                System.Threading.Thread.Sleep(25)
                                SK(Mvar.Station).Status = 2
                            Catch ex As Exception
                                If Debug_Flag Then Mod_DRANETRA.Debug_Info &= "ERR TCP Init: " & ex.ToString & vbCrLf
                                If SK(Mvar.Station).SK IsNot Nothing Then SK(Mvar.Station).SK.Dispose()
                                SK(Mvar.Station).Status = 0
                            End Try
                        End If
                    End If
                ElseIf SK(Mvar.Station).Status = 1 Then
                    ' With Status 1 the old client is closed and a new one connects to the saved
                    ' address. A failure here sets Status to 0.
                    Try
                        SK(Mvar.Station).SK.Close()
                        SK(Mvar.Station).SK.Dispose()
                    Catch ex As Exception
                        SK(Mvar.Station).SK = Nothing
                    End Try
                    Try
                        SK(Mvar.Station).SK = New Net.Sockets.TcpClient
                        SK(Mvar.Station).SK.Connect(SK(Mvar.Station).Adresse, 6850)
                        System.Threading.Thread.Sleep(25)
                        SK(Mvar.Station).Status = 2
                    Catch ex As Exception
                        If Debug_Flag Then Mod_DRANETRA.Debug_Info &= "ERR TCP Init2: " & ex.ToString & vbCrLf
                        If SK(Mvar.Station).SK IsNot Nothing Then SK(Mvar.Station).SK.Dispose()
                        SK(Mvar.Station).Status = 0
                    End Try
                End If
            End If


            ' Registration mirrors LoadVDF. An existing name is replaced only when it now points
            ' to another GR or PV.
            If Mvar.AuffrischModus = 2 AndAlso (Mvar.GlobalName.Length > 0 And Mvar.Offset = 0) Then  ' Event-Variable
                If EventVars.ContainsKey(Mvar.GlobalName) Then
                    Dim Mvar_Alt As Auftrag_Structure = EventVars(Mvar.GlobalName)
                    If Mvar_Alt.GR <> Mvar.GR Or Mvar_Alt.PV <> Mvar.PV Then
                        EventVars(Mvar.GlobalName) = Mvar
                    End If
                Else
                    EventVars.Add(Mvar.GlobalName, Mvar)
                End If
            End If

            'ACK-Reaktionen 
            Debug_Pointer = 1
            Dim Strg As String = ""
            ' Special names are compared without regard to case. Each branch that ends in Exit Sub
            ' answers the job itself.
            If Mvar.GlobalName.ToLower = "debugwindow" Then
                If Mvar.Auftragstyp = 3 Then
                    DebugMode = iVKKDat(30)
                    If DebugMode > 0 Then
                        Debug_Flag = True
                    Else
                        Debug_Flag = False
                    End If
                Else
                    ' A job that is not a write gets the current DebugMode in word 30.
                    iVKKDat(30) = DebugMode ' Globalname wird DebugModus
                End If
                Debug_Pointer = 2
                'Status-Callback für CALROZO abgelegt vom DRANETRA
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Debug_Pointer = 3
                Exit Sub
            ElseIf Mvar.GlobalName.ToLower = "debug_window" Then
                Debug_Pointer = 4
                If Mvar.Auftragstyp = 3 Then
                    DebugMode = iVKKDat(30)
                    If DebugMode > 0 Then
                        Debug_Flag = True
                    Else
                        Debug_Flag = False
                    End If
                Else
                    iVKKDat(30) = DebugMode ' Globalname wird DebugModus
                End If
                Debug_Pointer = 5
                'Status-Callback für CALROZO abgelegt vom DRANETRA
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Debug_Pointer = 6
                Exit Sub
            ElseIf Mvar.GlobalName.ToUpper = "RECEIVE" Then
                Debug_Pointer = 7
                ' Stored under the upper-case key, which is the key Analysiere_Buffer looks up,
                ' whatever case the job used.
                If EventVars.ContainsKey("RECEIVE") Then
                    Debug_Pointer = 8
                    Dim Mvar_Alt As Auftrag_Structure = EventVars("RECEIVE")
                    If Mvar_Alt.GR <> Mvar.GR Or Mvar_Alt.PV <> Mvar.PV Then
                        EventVars("RECEIVE") = Mvar
                    End If
                    Debug_Pointer = 9
                Else
                    Debug_Pointer = 10
                    EventVars.Add("RECEIVE", Mvar)
                End If
                Debug_Pointer = 11
                'Status-Callback für CALROZO abgelegt vom DRANETRA
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Debug_Pointer = 12
                Exit Sub
            ElseIf Mvar.GlobalName.ToUpper = "RECEIVELENGTH" Then
                Debug_Pointer = 13
                If EventVars.ContainsKey("RECEIVELENGTH") Then
                    Dim Mvar_Alt As Auftrag_Structure = EventVars("RECEIVELENGTH")
                    If Mvar_Alt.GR <> Mvar.GR Or Mvar_Alt.PV <> Mvar.PV Then
                        EventVars("RECEIVELENGTH") = Mvar
                    End If
                    Debug_Pointer = 14
                Else
                    Debug_Pointer = 15
                    EventVars.Add("RECEIVELENGTH", Mvar)
                End If
                'Status-Callback für CALROZO abgelegt vom DRANETRA
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Debug_Pointer = 16
                Exit Sub
            ElseIf Mvar.GlobalName.ToUpper = "LMSTAT" Then
                'Linienmaster-Status lesen
                If ActiveDIMCommand = False Then
                    ' ReadBuffer waits for the reply to LMSTAT?. Word 30 ends as 1 unless
                    ' LMBUS_ErrorFlag is set, which Analysiere_Buffer sets on a NAK 12 reply and
                    ' clears on READY.
                    Strg = "LMSTAT?"
                    Strg = Chr(2) & Strg & Chr(3) 'STX und ETX
                    WriteString(Strg, Mvar.Station)
                    iVKKDat(30) = 0 'Ergebnis erstmal auf 0 setzen 
                    Debug_Pointer = 41  ' LMStat
                    Dim ByteCount As Integer

                    Dim bArray() As Byte = ReadBuffer(ByteCount, True, Mvar.Station)

                    If ByteCount > 0 Then   'Rückmeldung auswerten
                        Analysiere_Buffer(bArray, ByteCount, Mvar, iVKKDat)
                    End If
                    If LMBUS_ErrorFlag Then iVKKDat(30) = 0 Else iVKKDat(30) = 1
                Else
                    'DIM-Befehl vorhanden, keine SM-Abfrage LMStat durchführen
                    iVKKDat(30) = 1
                End If
                'Ergebnis in Shared Memory zurückschreiben
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Exit Sub
            ElseIf Mvar.GlobalName.ToUpper = "COUNTER" Then  'Auftragszähler (Auftragssende- und Abschlußzähler  CALROZO/DRANETRA
                Debug_Pointer = 17
                If Mvar.Auftragstyp = 3 Then
                    ' Writing 999 stops the stepping, but the counter still takes 999 as its
                    ' value. Each read steps the counter by one and wraps values above 30000 to 0,
                    ' so a count of 30000 reads next as 0.
                    If iVKKDat(30) = 999 Then
                        CounterOff = True
                    Else
                        CounterOff = False
                    End If
                    m_Kcounter = iVKKDat(30)
                Else
                    Debug_Pointer = 18
                    If CounterOff = False Then m_Kcounter += 1
                    If m_Kcounter > 30000 Then
                        m_Kcounter = 0
                    End If
                    iVKKDat(30) = m_Kcounter   'Aktuellen Counterstand ausrechnen und übergeben
                End If
            ElseIf Mvar.GlobalName.ToUpper = "CHANNELCOUNTER" Then  'Komm-Kanal Auftrage  CALROZO/REAL
                ' Shares m_Kcounter with COUNTER but has its own stop flag, so reads of either
                ' name step the same count.
                Debug_Pointer = 19
                If Mvar.Auftragstyp = 3 Then
                    If iVKKDat(30) = 999 Then
                        cCounterOff = True
                    Else
                        cCounterOff = False
                    End If
                    Debug_Pointer = 20
                    m_Kcounter = iVKKDat(30)
                Else
                    Debug_Pointer = 21
                    If cCounterOff = False Then m_Kcounter += 1
                    If m_Kcounter > 30000 Then
                        m_Kcounter = 0
                    End If
                    iVKKDat(30) = m_Kcounter   'Aktuellen Counterstand ausrechnen und übergeben
                End If
            ElseIf Mvar.GlobalName.ToUpper = "JOBCOUNTER" Then  'Auftragsende-Zähler  CALROZO/DRANETRA
                Debug_Pointer = 22
                ' Reads do not step m_Acounter. It is stepped by Analysiere_Buffer on ACK-only
                ' replies unless stopped with 999, and reads wrap values above 30000 to 0.
                If Mvar.Auftragstyp = 3 Then
                    If iVKKDat(30) = 999 Then
                        jCounterOff = True
                    Else
                        jCounterOff = False
                    End If

                    m_Acounter = iVKKDat(30)
                    Debug_Pointer = 23
                Else
                    Debug_Pointer = 24
                    If m_Acounter > 30000 Then

                        m_Acounter = 0
                    End If
                    iVKKDat(30) = m_Acounter     'AuftragEnde_zählerAlt
                End If
            ElseIf Mvar.GlobalName.ToUpper = "ERRORCOUNTER" Then  'Error-Zähler Zähler für Kommunikationsfehler
                Debug_Pointer = 25
                If Mvar.Auftragstyp = 3 Then
                    p_errorcounter = iVKKDat(30)
                Else
                    iVKKDat(30) = p_errorcounter
                End If
                Debug_Pointer = 26
                ' After the value is set or read, pending input is drained and handled as
                ' unsolicited telegrams.
                Dim bAnzahl As Integer
                Dim bArray() As Byte = ReadBuffer(bAnzahl, False, Mvar.Station)
                If bAnzahl > 0 Then
                    Analysiere_Buffer(bArray, bAnzahl, Nothing, Nothing)
                End If
            ElseIf Mvar.GlobalName.ToUpper = "REFRESH" Then  'Zyklisches Abholen des Serielleingangs
                ' Only drains input. Polling this name regularly is what delivers unsolicited
                ' change events to CALROZO.
                Debug_Pointer = 27
                Dim bAnzahl As Integer
                Dim bArray() As Byte = ReadBuffer(bAnzahl, False, Mvar.Station)
                If bAnzahl > 0 Then
                    Analysiere_Buffer(bArray, bAnzahl, Nothing, Nothing)
                End If
                Debug_Pointer = 28
            ElseIf Mvar.GlobalName.ToUpper = "STATUS" Then   '"BMS-Anwesend"-Abfrage
                Debug_Pointer = 28
                If ActiveDIMCommand = False Then
                    ' Sends VERSION? to the job's station. Any reply sets word 30 to 1; with no
                    ' reply, word 30 keeps the value that came with the job.
                    Strg = Chr(2) & "VERSION?" & Chr(3) 'STX und ETX
                    WriteString(Strg, Mvar.Station)  ' an die Station des Auftrags
                    Debug_Pointer = 29
                    Dim bAnzahl29 As Integer
                    Dim bArray29() As Byte = ReadBuffer(bAnzahl29, True, Mvar.Station)
                    If bAnzahl29 > 0 Then   'Rückmeldung auswerten
                        Analysiere_Buffer(bArray29, bAnzahl29, Mvar, iVKKDat)
                    End If
                    Debug_Pointer = 30
                    If bAnzahl29 > 0 Then iVKKDat(30) = 1
                Else
                    ' Bei DIM Befehl wird nicht der Status abgefragt
                    iVKKDat(30) = 1
                End If
                iVKKDat(7) = AuftragNR               'Statusbyte
                iVKKDat(8) = 0
                CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                Debug_Pointer = 32
                If Debug_Flag Then Debug_Info &= "STATUS (" & Mvar.GR & "/" & Mvar.PV & ") = " & CStr(iVKKDat(30)) & vbCrLf
                Exit Sub
            Else
                Debug_Pointer = 33
                ' And evaluates both sides, and both must hold: a string point and a write job.
                If Mvar.VarTyp = VDF_VarTypen.VDF_STRING And Mvar.Auftragstyp = 3 Then
                    'Freie Ascii Eingabe
                    'Werte von Shared Memory abholen und erkannte Freie Eingabe durchführen
                    Try
                        Strg = ""
                        Dim iByte As Byte          ' Byte Low und Highteil
                        ' Example: word &H4142 gives "AB". The job array has 300 words, so at most
                        ' 270 values, from word 30 on, can be read.
                        For i As Integer = 0 To (Mvar.Anzahl - 1)
                            ' Werte lesbar machen, nur Zeichen > 29 übernehmen
                            Dim HW() As Byte = BitConverter.GetBytes(iVKKDat(30 + i))
                            ' The high byte holds the first character, the same order as the text
                            ' this driver writes to CALROZO.
                            If HW(1) > 29 Then
                                iByte = HW(1)
                                Strg &= Chr(iByte)
                            End If
                            If HW(0) > 29 Then
                                iByte = HW(0)
                                Strg &= Chr(iByte)
                            End If
                        Next i
                        Debug_Pointer = 34
                        If Debug_Flag Then Debug_Info &= "Manuell W -> " & Strg & vbCrLf
                        ' The text is trimmed and framed as STX text ETX. No reply is read for it.
                        Strg = Chr(2) & Strg.Trim & Chr(3)
                        WriteString(Strg, Mvar.Station)
                        Debug_Pointer = 35
                        For i As Integer = 0 To (Mvar.Anzahl - 1)
                            ' 8224 is &H2020, two spaces, so the answer returns a blank string of
                            ' the same length.
                            iVKKDat(30 + i) = 8224 'Leerzeichen
                        Next i
                        Debug_Pointer = 36
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX freie Ascii: (" & Debug_Pointer & ") " & ex.ToString & vbCrLf
                    End Try
                    iVKKDat(7) = AuftragNR               'Statusbyte
                    iVKKDat(8) = 0
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Debug_Pointer = 37
                    Exit Sub
                ElseIf Left(Mvar.GlobalName.ToUpper, 5) = "FREE:" Then
                    Debug_Pointer = 38
                    Dim bAnzahl38 As Integer
                    ' Old input is drained first so that it is not taken as the reply to this
                    ' command.
                    Dim bArray38() As Byte = ReadBuffer(bAnzahl38, False, Mvar.Station)
                    If bAnzahl38 > 0 Then
                        Analysiere_Buffer(bArray38, bAnzahl38, Nothing, Nothing)
                    End If
                    Debug_Pointer = 39
                    'Freie Ascii Eingabe
                    If Mvar.Auftragstyp = 3 Then
                        If iVKKDat(30) Then
                            'Freie Eingabe erkannt
                            Strg = Right(Mvar.GlobalName.ToUpper, Mvar.GlobalName.Length - 5)
                            If Debug_Flag Then Debug_Info &= "W(Free) -> " & Strg & vbCrLf
                            Debug_Pointer = 40
                            Strg = Chr(2) & Strg & Chr(3)
                            WriteString(Strg, Mvar.Station)
                            ' Word 30 is set to 0 before the reply is read, so it stays 0 unless
                            ' Analysiere_Buffer writes a result.
                            iVKKDat(30) = 0 'Ergebnis erstmal auf 0 setzen
                            Debug_Pointer = 41
                            bAnzahl38 = 0

                            bArray38 = ReadBuffer(bAnzahl38, False, Mvar.Station)
                            If bAnzahl38 > 0 Then   'Rückmeldung auswerten
                                Analysiere_Buffer(bArray38, bAnzahl38, Mvar, iVKKDat)
                            End If
                            Debug_Pointer = 42
                        End If
                    End If
                    iVKKDat(7) = AuftragNR               'Statusbyte
                    iVKKDat(8) = 0
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Debug_Pointer = 43
                    Exit Sub
                End If
                If Mvar.GlobalName.Length > 0 Then
                    Debug_Pointer = 44
                    ' Only offset 0 is registered, as in LoadVDF.
                    If Mvar.Offset = 0 Then
                        If EventVars.ContainsKey(Mvar.GlobalName) Then
                            Dim Mvar_Alt As Auftrag_Structure = EventVars(Mvar.GlobalName)
                            If Mvar_Alt.GR <> Mvar.GR Or Mvar_Alt.PV <> Mvar.PV Then
                                Debug_Pointer = 45
                                If Debug_Flag Then
                                    Debug_Info &= "Change Variable " & Mvar.GlobalName & " (" & Mvar.GR & "/" & Mvar.PV & ") --> (" & Mvar.GR & "/" & Mvar.PV & ")" & vbCrLf
                                End If
                                EventVars(Mvar.GlobalName) = Mvar
                                Debug_Pointer = 46
                            End If
                        Else
                            Debug_Pointer = 47
                            EventVars.Add(Mvar.GlobalName, Mvar)
                            If Debug_Flag Then
                                Debug_Info &= "Add Variable " & Mvar.GlobalName & " (" & Mvar.GR & "/" & Mvar.PV & ")" & vbCrLf
                            End If
                        End If
                    End If

                    'Welche Auftragsart soll es sein?
                    Debug_Pointer = 48
                    ' The command is the upper-case global name. The checks below only add to it
                    ' or cut it.
                    Strg = Mvar.GlobalName.ToUpper
                    Dim DimBefehlFlag As Boolean = False
                    Dim ListFlag As Boolean = False
                    ' Any of these markers makes a write go out without the trailing "!" that
                    ' other writes get.
                    If (InStr(1, Strg, "FADE")) > 0 Then DimBefehlFlag = True       'Hinweis für Zähler, Auslesen auslassen
                    If (InStr(1, Strg, "OFF")) > 0 Then DimBefehlFlag = True
                    If (InStr(1, Strg, "PROGS")) > 0 Then DimBefehlFlag = True
                    If (InStr(1, Strg, "PRG")) > 0 Then DimBefehlFlag = True
                    If (InStr(1, Strg, "TLA")) > 0 Then DimBefehlFlag = True
                    If (InStr(1, Strg, "D+")) > 0 Then DimBefehlFlag = True
                    If (InStr(1, Strg, "D-")) > 0 Then DimBefehlFlag = True
                    Debug_Pointer = 49
                    Dim DPPos As Integer = InStr(1, Strg, "DP")
                    Dim DMPos As Integer = InStr(1, Strg, "DM")
                    ' A DP or DM name is a list. On a write with word 30 = 0, the text is cut at
                    ' that marker and "DS" is appended, so "X1DP5" becomes "X1DS", and
                    ' ActiveDIMCommand is cleared. A nonzero value sets ActiveDIMCommand and sends
                    ' the name unchanged.
                    If DPPos > 0 Or DMPos > 0 Then ' Liste soll gedimmt werden
                        ListFlag = True
                        If Mvar.Auftragstyp = 3 Then
                            Debug_Pointer = 50

                            DimBefehlFlag = True
                            If iVKKDat(30) = 0 Then
                                'funktionale Aufteilung
                                If DMPos > 0 Then Strg = Left(Strg, DMPos - 1) & "DS"   ' von "DM" auf "DS" ändern
                                If DPPos > 0 Then Strg = Left(Strg, DPPos - 1) & "DS"
                                ActiveDIMCommand = False
                                Strg = Strg
                            Else
                                ActiveDIMCommand = True
                            End If
                        End If
                        Debug_Pointer = 60

                    Else

                        Debug_Pointer = 61
                        ' For names ending in S or W, a write appends word 30, so "LG1G12W" with
                        ' 100 becomes "LG1G12W100". Other jobs drop the letter, giving "LG1G12".
                        ' The W check runs on the result of the S check.
                        If Right(Strg, 1) = "S" Then
                            If Mvar.Auftragstyp = 3 Then
                                'kein Auftrag für BMS, wird nur zwischengespeichert 
                                Strg &= iVKKDat(30).ToString 'Schreibwert steht in Shared Memory
                            Else
                                Strg = Left(Strg, Strg.Length - 1)   'Einzelzeichen entfernen 
                            End If
                        End If


                        Debug_Pointer = 62
                        If Right(Strg, 1) = "W" Then
                            If Mvar.Auftragstyp = 3 Then
                                'kein Auftrag für BMS, wird nur zwischengespeichert 
                                Strg &= iVKKDat(30).ToString 'Schreibwert steht in Shared Memory
                            Else
                                Strg = Left(Strg, Strg.Length - 1)   'Einzelzeichen entfernen 
                            End If
                        End If

                    End If
                    Debug_Pointer = 63
                    ' Job type 2 happens to equal the enum value Ereignis, which is why the enum
                    ' is used here.
                    If Mvar.Auftragstyp = VDF_Modus.Ereignis Then 'Abfrage, z.B. "LG1G123345.S1102"
                        Strg = Chr(2) & Strg & "?" & Chr(3) 'STX und ETX
                    End If
                    If Mvar.Auftragstyp = 3 Then 'Schreiben, z.B. LG1G123345W100
                        ' A write is sent only when word 30 is 1 or the name is a list; otherwise
                        ' the job is answered at once and nothing is sent. Dim-type commands go
                        ' out as they are, and all others get "!" appended.
                        If iVKKDat(30) = 1 Or ListFlag = True Then      'Neuer Wert vorhanden
                            If DimBefehlFlag Then
                                'PRG-Gruppe
                                Strg = Chr(2) & Strg & Chr(3) 'STX und ETX 
                            Else
                                'Relaisgruppe -> Bestätigt mit "!" 
                                Strg = Chr(2) & Strg & "!" & Chr(3) 'STX und ETX 
                            End If
                        Else
                            'Nichts zu tun
                            iVKKDat(7) = AuftragNR               'Statusbyte
                            iVKKDat(8) = 0
                            CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                            Exit Sub
                        End If
                    End If
                    Debug_Pointer = 64
                    ' While a dim command is active, only DP and DM commands are sent. Every other
                    ' job just reports count 0 in word 25.
                    If ActiveDIMCommand = False Or Strg.Contains("DP") Or Strg.Contains("DM") Then 'Bei aktivem DIM-Befehl kein Sende-und Lesebefehl
                        'Alten Eingang lesen und verwerfen, auf neuen Warten
                        Dim bAnzahl64 As Integer
                        ' Input that is already waiting is handled as unsolicited first, so a late
                        ' reply to an earlier command is not read as this command's answer.
                        Dim bArray64() As Byte = ReadBuffer(bAnzahl64, False, Mvar.Station)
                        If bAnzahl64 > 0 Then
                            Analysiere_Buffer(bArray64, bAnzahl64, Nothing, Nothing)
                        End If
                        WriteString(Strg, Mvar.Station)
                        Debug_Pointer = 65
                        ' Antwort auswerten
                        bAnzahl64 = 0
                        Dim bArray() As Byte = ReadBuffer(bAnzahl64, True, Mvar.Station)
                        If bAnzahl64 > 0 Then   'Rückmeldung auswerten
                            ' Word 25 set to 0 tells CALROZO that no values came back. This
                            ' happens when nothing arrived or when the reply was not this job's
                            ' own decoded answer.
                            If Not Analysiere_Buffer(bArray, bAnzahl64, Mvar, iVKKDat) Then
                                iVKKDat(25) = 0
                            End If
                        Else
                            iVKKDat(25) = 0

                        End If
                        Debug_Pointer = 66
                    Else
                        iVKKDat(25) = 0
                    End If
                End If
            End If
            ' Common answer for the counter names, REFRESH and ordinary commands.
            iVKKDat(7) = AuftragNR               'Statusbyte
            iVKKDat(8) = 0
            Debug_Pointer = 67
            CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
        Catch ex As Exception
            If Debug_Flag Then Debug_Info &= "EX1: (" & Debug_Pointer & ") " & ex.ToString & vbCrLf
            iVKKDat(7) = AuftragNR               'Statusbyte
            iVKKDat(8) = 0
            CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
        End Try

    End Sub
    ''' <summary>
    ''' Reads one reply from the station's socket or from the serial port. With data waiting it
    ''' reads at once; otherwise it returns Nothing with ByteCount 0, unless waitForAnswer asks it
    ''' to wait up to 3 s for a first byte. After the first read it keeps collecting every 50 ms
    ''' until the last byte is ETX or 2 s pass. A dead socket or closed port is rebuilt here, and
    ''' the returned array has 20001 bytes, of which only the first ByteCount are data.
    ''' </summary>
    Private Function ReadBuffer(ByRef ByteCount As Integer, ByVal waitForAnswer As Boolean, ByVal Station As Byte) As Byte()
        ' Statuszyklen, Rückmeldung auslesen
        ' TCP: wenn ein Kommando geschickt wird, müssen Daten vorhanden sein, dann sofort auslesen
        SyncLock ComLock
            If ComModeTCP Then
                Try
                    ' Stations with Status 0 are skipped, so nothing is read and Nothing is
                    ' returned.
                    If SK(Station).Status > 0 Then
                        If SK(Station).SK.Connected Then

                            If SK(Station).SK.Available > 0 Then
                                Dim stream As Net.Sockets.NetworkStream
                                ' The stream is created with ownsSocket False, so closing it
                                ' leaves the socket open for the next command.
                                stream = New Net.Sockets.NetworkStream(SK(Station).SK.Client, False)
                                Dim readByteArray(20000) As Byte
                                ByteCount = stream.Read(readByteArray, 0, readByteArray.Length)
                                Dim StartTime1 As DateTime = Date.Now
                                ' A lone ACK also ends the wait unless the last command ended in
                                ' "?". After "LG1G12!" an ACK ends it; after "LG1G12?" only ETX or
                                ' the 2 s limit does.
                                Do Until readByteArray(ByteCount - 1) = &H3
                                    Threading.Thread.Sleep(50)
                                    If SK(Station).SK.Available > 0 Then
                                        ' Each further Read appends at ByteCount, so the bytes
                                        ' already collected are kept.
                                        ByteCount += stream.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                    End If
                                    If readByteArray(ByteCount - 1) = &H6 And Right(LastCommandString, 1) <> "?" Then Exit Do
                                    Dim SpannZeit As TimeSpan = (Date.Now - StartTime1)
                                    If SpannZeit.TotalSeconds > 2 Then
                                        Exit Do
                                    End If
                                Loop
                                If ByteCount > 0 Then
                                    ' The logged copy shows control bytes by name, such as {STX},
                                    ' {ETX} and {ACK}.
                                    If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                                End If
                                stream.Close()
                                stream.Dispose()
                                Return readByteArray
                            ElseIf waitForAnswer Then
                                Dim StartTime As DateTime = Date.Now
                                While SK(Station).SK.Available = 0
                                    System.Threading.Thread.Sleep(25)
                                    Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                    If SpannZeit.TotalSeconds > 3 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                        If Debug_Flag Then Debug_Info &= "Timeout Read with wait for answer" & vbCrLf
                                        Exit While
                                    End If
                                End While
                                ' A further 25 ms lets more of the reply arrive before the first
                                ' Read.
                                Threading.Thread.Sleep(25) 'Wenn Daten vorhanden sind, noch warten, bis alle Daten auf dem Buffer empfangen wurden
                                If SK(Station).SK.Available > 0 Then
                                    Dim stream As Net.Sockets.NetworkStream
                                    stream = New Net.Sockets.NetworkStream(SK(Station).SK.Client, False)
                                    Dim readByteArray(20000) As Byte
                                    ByteCount = stream.Read(readByteArray, 0, readByteArray.Length)
                                    Dim StartTime1 As DateTime = Date.Now
                                    Do Until readByteArray(ByteCount - 1) = &H3
                                        System.Threading.Thread.Sleep(50)    'Den restlichen Teil der Nachricht noch auf den Puffer aufsammeln
                                        If SK(Station).SK.Available > 0 Then
                                            ByteCount += stream.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                        End If
                                        If readByteArray(ByteCount - 1) = &H6 And Right(LastCommandString, 1) <> "?" Then Exit Do
                                        Dim SpannZeit As TimeSpan = (Date.Now - StartTime1)
                                        If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                            Exit Do
                                        End If
                                    Loop
                                    If ByteCount > 0 Then
                                        If Debug_Flag Then
                                            Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "w---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                                        End If
                                    End If
                                    stream.Close()
                                    stream.Dispose()
                                    Return readByteArray
                                End If
                            End If

                        Else
                            'Verbindung getrennt, neu aufbauen
                            Try
                                ' Each pass through here counts one more consecutive failure, and
                                ' Analysiere_Buffer resets the count whenever bytes are decoded.
                                ' With Fehlertoleranz 3, the fourth failure in a row queues 0 for
                                ' the STATUS point.
                                FehlerzaehlerStatus += 1
                                Dim a As Auftrag_Structure
                                If FehlerzaehlerStatus > Fehlertoleranz Then
                                    'Meldung abgeben: Keine Verbindung
                                    If EventVars.TryGetValue("STATUS", a) Then
                                        BMSStatusFlag = True
                                        Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                    End If

                                End If
                                p_errorcounter += 1
                                If p_errorcounter > 30000 Then p_errorcounter = 30000
                                Try
                                    SK(Station).SK.Close()
                                Catch ex As Exception
                                End Try
                                SK(Station).SK.Dispose()
                                SK(Station).SK = Nothing
                            Catch ex As Exception
                                If Debug_Flag Then Debug_Info &= "EX ReOpenCOM3: " & ex.ToString & vbCrLf
                            End Try
                            ' Reconnects to the saved address at once and reads whatever the
                            ' station sends within 50 ms.
                            Try
                                SK(Station).SK = New System.Net.Sockets.TcpClient
                                SK(Station).SK.Connect(SK(Station).Adresse, 6850)
                                System.Threading.Thread.Sleep(50)
                                If SK(Station).SK.Available > 0 Then
                                    Dim stream As Net.Sockets.NetworkStream
                                    stream = New Net.Sockets.NetworkStream(SK(Station).SK.Client, False)
                                    Dim readByteArray(20000) As Byte
                                    ByteCount = stream.Read(readByteArray, 0, readByteArray.Length)
                                    Dim StartTime1 As DateTime = Date.Now
                                    Do Until readByteArray(ByteCount - 1) = &H3
                                        System.Threading.Thread.Sleep(50)    'Den restlichen Teil der Nachricht noch auf den Puffer aufsammeln
                                        If SK(Station).SK.Available > 0 Then
                                            ByteCount += stream.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                        End If
                                        Dim SpannZeit As TimeSpan = (Date.Now - StartTime1)
                                        If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                            Exit Do
                                        End If
                                    Loop
                                    If ByteCount > 0 Then
                                        If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                                    End If
                                    ' After a reported loss, the first data read here queues a 1
                                    ' for the STATUS point.
                                    If BMSStatusFlag = True Then
                                        Dim a As Auftrag_Structure
                                        If EventVars.TryGetValue("STATUS", a) Then
                                            Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {1})
                                            BMSStatusFlag = False
                                        End If
                                    End If
                                    stream.Close()
                                    stream.Dispose()
                                    Return readByteArray
                                ElseIf waitForAnswer Then
                                    Dim StartTime As DateTime = Date.Now
                                    While SK(Station).SK.Available = 0
                                        System.Threading.Thread.Sleep(25)
                                        Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                        If SpannZeit.TotalSeconds > 3 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                            If Debug_Flag Then Debug_Info &= "Timeout Read with wait for answer" & vbCrLf
                                            Dim a As Auftrag_Structure
                                            ' After a reconnect, a timeout reports the loss only
                                            ' when the failure count is already past the
                                            ' tolerance.
                                            If FehlerzaehlerStatus > Fehlertoleranz Then
                                                If EventVars.TryGetValue("STATUS", a) Then
                                                    BMSStatusFlag = True
                                                    Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                                End If

                                            End If

                                            Exit While
                                        End If
                                    End While
                                    System.Threading.Thread.Sleep(15) 'Wenn Daten vorhanden sind, noch warten, bis alle Daten auf dem Buffer empfangen wurden
                                    If SK(Station).SK.Available > 0 Then
                                        Dim stream As Net.Sockets.NetworkStream
                                        stream = New Net.Sockets.NetworkStream(SK(Station).SK.Client, False)
                                        Dim readByteArray(20000) As Byte
                                        ByteCount = stream.Read(readByteArray, 0, readByteArray.Length)
                                        Dim StartTime1 As DateTime = Date.Now
                                        Do Until readByteArray(ByteCount - 1) = &H3
                                            System.Threading.Thread.Sleep(50)    'Den restlichen Teil der Nachricht noch auf den Puffer aufsammeln
                                            If SK(Station).SK.Available > 0 Then
                                                ByteCount += stream.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                            End If
                                            Dim SpannZeit As TimeSpan = (Date.Now - StartTime1)
                                            If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                                Exit Do
                                            End If
                                        Loop
                                        If ByteCount > 0 Then
                                            If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "w---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                                        End If
                                        If BMSStatusFlag = True Then
                                            Dim a As Auftrag_Structure
                                            If EventVars.TryGetValue("STATUS", a) Then
                                                BMSStatusFlag = False
                                                Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {1})
                                            End If
                                        End If
                                        stream.Close()
                                        stream.Dispose()
                                        Return readByteArray
                                    End If
                                End If
                            Catch ex As Exception
                                If Debug_Flag Then Debug_Info &= "EX ReOpenCOM4: " & ex.ToString & vbCrLf
                            End Try


                        End If
                    End If

                Catch ex As IO.IOException
                    'TCP-Verbindung trennen, damit im nächsten Versuch eine neue Verbindung aufgebaut wird.
                    SK(Station).Status = 1
                    ' Status 1 makes the next WriteString or job rebuild the connection from the
                    ' saved address.
                    SK(Station).SK.Dispose()
                End Try
            Else
                ' The serial path follows the TCP one: it reads waiting bytes, or waits for a
                ' first byte, and then collects until ETX.
                If SerialPort.IsOpen Then
                    If SerialPort.BytesToRead > 0 Then

                        Dim readByteArray(20000) As Byte
                        ByteCount = SerialPort.Read(readByteArray, 0, readByteArray.Length)
                        'Eventuell noch auf mehr Daten warten, Idealfall auswerten, wenn ETX empfangen wurde
                        Dim StartTime1 As DateTime = Date.Now
                        Do Until readByteArray(ByteCount - 1) = &H3
                            Threading.Thread.Sleep(50)
                            If SerialPort.BytesToRead > 0 Then
                                ByteCount += SerialPort.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)

                            End If
                            If readByteArray(ByteCount - 1) = &H6 And Right(LastCommandString, 1) <> "?" Then Exit Do
                            Dim SpannZeit As TimeSpan = (Date.Now - StartTime1)
                            If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                Exit Do
                            End If
                        Loop
                        If ByteCount > 0 Then
                            If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                        End If
                        If BMSStatusFlag = True Then
                            Dim a As Auftrag_Structure
                            If EventVars.TryGetValue("STATUS", a) Then
                                Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {1})
                                BMSStatusFlag = False
                            End If
                        End If
                        Return readByteArray
                    ElseIf waitForAnswer Then
                        Dim StartTime As DateTime = Date.Now
                        While SerialPort.BytesToRead = 0
                            System.Threading.Thread.Sleep(25)
                            Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                            If SpannZeit.TotalSeconds > 3 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                If Debug_Flag Then Debug_Info &= "Timeout Read with wait for answer" & vbCrLf
                                Dim a As Auftrag_Structure
                                If FehlerzaehlerStatus > Fehlertoleranz Then
                                    If EventVars.TryGetValue("STATUS", a) Then
                                        BMSStatusFlag = True
                                        Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                    End If

                                End If

                                Exit While
                            End If
                        End While
                        System.Threading.Thread.Sleep(25) 'Wenn Daten vorhanden sind, noch warten, bis alle Daten auf dem Buffer empfangen wurden
                        If SerialPort.BytesToRead > 0 Then
                            Dim readByteArray(20000) As Byte
                            ByteCount = SerialPort.Read(readByteArray, 0, readByteArray.Length)
                            ' Here the STATUS point gets its 1 as soon as bytes arrive, before the
                            ' rest of the reply is collected.
                            If BMSStatusFlag = True Then
                                Dim a As Auftrag_Structure
                                If EventVars.TryGetValue("STATUS", a) Then
                                    Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {1})
                                    BMSStatusFlag = False
                                End If
                            End If
                            'Eventuell noch auf mehr Daten warten, Idealfall auswerten, wenn ETX empfangen wurde
                            StartTime = Date.Now
                            Do Until readByteArray(ByteCount - 1) = &H3
                                Threading.Thread.Sleep(50)
                                If SerialPort.BytesToRead > 0 Then
                                    ByteCount += SerialPort.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                End If
                                If readByteArray(ByteCount - 1) = &H6 And Right(LastCommandString, 1) <> "?" Then Exit Do
                                Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                    Exit Do
                                End If
                            Loop
                            If ByteCount > 0 Then
                                If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "w---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                            End If
                            Return readByteArray
                        End If
                    End If
                Else
                    Try
                        FehlerzaehlerStatus += 1
                        Dim Mvar As Auftrag_Structure
                        If FehlerzaehlerStatus > Fehlertoleranz Then
                            If EventVars.TryGetValue("STATUS", Mvar) Then
                                BMSStatusFlag = True
                                Create_CB_Array(Mvar.GR, Mvar.PV, 0, 1, New Int16() {0})
                            End If
                        End If
                        p_errorcounter += 1
                        If p_errorcounter > 30000 Then p_errorcounter = 30000

                        ' The closed port is thrown away and rebuilt from COMPortName and BaudRate
                        ' with the fixed line settings.
                        SerialPort.Dispose()
                        SerialPort = Nothing
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX ReOpenCOM3: " & ex.ToString & vbCrLf
                    End Try
                    Try
                        SerialPort = New System.IO.Ports.SerialPort
                        SerialPort.PortName = COMPortName
                        SerialPort.BaudRate = BaudRate
                        SerialPort.Parity = Parity.Even
                        SerialPort.DataBits = 7
                        SerialPort.StopBits = StopBits.One
                        SerialPort.Handshake = Handshake.None
                        SerialPort.WriteBufferSize = 640
                        SerialPort.ReadBufferSize = 640
                        SerialPort.DiscardNull = False
                        SerialPort.Open()
                        System.Threading.Thread.Sleep(50)
                        If SerialPort.BytesToRead > 0 Then
                            Dim readByteArray(20000) As Byte
                            ByteCount = SerialPort.Read(readByteArray, 0, readByteArray.Length)
                            'Eventuell noch auf mehr Daten warten, Idealfall auswerten, wenn ETX empfangen wurde
                            Dim StartTime = Date.Now
                            Do Until readByteArray(ByteCount - 1) = &H3
                                System.Threading.Thread.Sleep(50)
                                If SerialPort.BytesToRead > 0 Then
                                    ByteCount += SerialPort.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                End If
                                Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                    Exit Do
                                End If
                            Loop
                            If ByteCount > 0 Then
                                If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                            End If
                            Dim Mvar As Auftrag_Structure
                            ' After a reopen that yields data, the STATUS point gets a 1 whether
                            ' or not a loss was reported before.
                            If EventVars.TryGetValue("STATUS", Mvar) Then
                                BMSStatusFlag = False
                                Create_CB_Array(Mvar.GR, Mvar.PV, 0, 1, New Int16() {1})
                            End If
                            Return readByteArray
                        Else
                            If waitForAnswer Then
                                Dim StartTime As DateTime = Date.Now
                                While SerialPort.BytesToRead = 0
                                    System.Threading.Thread.Sleep(25)
                                    Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                    If SpannZeit.TotalSeconds > 3 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                        If Debug_Flag Then Debug_Info &= "Timeout Read with wait for answer" & vbCrLf
                                        Dim a As Auftrag_Structure
                                        If FehlerzaehlerStatus > Fehlertoleranz Then
                                            If EventVars.TryGetValue("STATUS", a) Then
                                                BMSStatusFlag = True
                                                Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                            End If
                                        End If

                                        Exit While
                                    End If
                                End While
                                System.Threading.Thread.Sleep(15) 'Wenn Daten vorhanden sind, noch warten, bis alle Daten auf dem Buffer empfangen wurden
                                If SerialPort.BytesToRead > 0 Then
                                    Dim readByteArray(20000) As Byte
                                    ByteCount = SerialPort.Read(readByteArray, 0, readByteArray.Length)
                                    'Eventuell noch auf mehr Daten warten, Idealfall auswerten, wenn ETX empfangen wurde
                                    StartTime = Date.Now
                                    Do Until readByteArray(ByteCount - 1) = &H3
                                        System.Threading.Thread.Sleep(50)
                                        If SerialPort.BytesToRead > 0 Then
                                            ByteCount += SerialPort.Read(readByteArray, ByteCount, readByteArray.Length - ByteCount)
                                        End If
                                        Dim SpannZeit As TimeSpan = (Date.Now - StartTime)
                                        If SpannZeit.TotalSeconds > 2 Then 'Wenn Lesen vorher versagt hat, kann das hier noch lange dauern
                                            Exit Do
                                        End If
                                    Loop
                                    If ByteCount > 0 Then
                                        If Debug_Flag Then Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "w---->: " & System.Text.Encoding.Default.GetString(readByteArray, 0, ByteCount).Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                                    End If
                                    Dim Mvar As Auftrag_Structure
                                    If EventVars.TryGetValue("STATUS", Mvar) Then
                                        BMSStatusFlag = False
                                        Create_CB_Array(Mvar.GR, Mvar.PV, 0, 1, New Int16() {1})
                                    End If
                                    Return readByteArray
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX ReOpenCOM4: " & ex.ToString & vbCrLf
                    End Try
                End If
            End If
        End SyncLock
        ' Reached when nothing was read or when an exception was caught.
        ByteCount = 0
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends text to a station's socket or to the serial port under ComLock. For TCP, a failed send
    ''' or a lost connection sets Status 1, after which the client is rebuilt and the text is sent
    ''' once more after 50 ms; a station with Status 0 gets nothing. A closed serial port is rebuilt
    ''' and written to after 250 ms. When FehlerzaehlerStatus is already past Fehlertoleranz, a
    ''' failure here also queues a 0 for the STATUS point.
    ''' </summary>
    Private Function WriteString(ByVal text As String, Optional ByVal station As Integer = 0) As Boolean
        ' Kept without framing so that ReadBuffer can test its last character for "?".
        LastCommandString = text.Replace(Chr(&H3), "").Replace(Chr(&H2), "")
        SyncLock ComLock
            If ComModeTCP Then
                If SK(station).Status > 0 Then
                    If SK(station).SK.Connected Then
                        Try

                            Dim stream As Net.Sockets.NetworkStream
                            stream = SK(station).SK.GetStream()
                            Dim damn As [Byte]() = System.Text.Encoding.Default.GetBytes(text)
                            stream.Write(damn, 0, damn.Length)
                        Catch ex As Exception
                            If Debug_Flag = True Then Debug_Info &= "EX ReOpenCOM1: " & ex.ToString & vbCrLf
                            ' The send is retried by the Status 1 branch that runs right after
                            ' this Try.
                            SK(station).Status = 1
                            If FehlerzaehlerStatus > Fehlertoleranz Then
                                'Meldung abgeben: Keine Verbindung
                                Dim a As Auftrag_Structure
                                If EventVars.TryGetValue("STATUS", a) Then
                                    BMSStatusFlag = True
                                    Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                End If

                            End If
                        End Try
                    Else
                        SK(station).Status = 1
                        If FehlerzaehlerStatus > Fehlertoleranz Then
                            'Meldung abgeben: Keine Verbindung
                            Dim a As Auftrag_Structure
                            If EventVars.TryGetValue("STATUS", a) Then
                                BMSStatusFlag = True
                                Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                            End If

                        End If
                    End If
                    ' Runs both after a failed write and when the client was found disconnected. A
                    ' failed reconnect leaves Status at 1 for the next attempt.
                    If SK(station).Status = 1 Then   ' Verbindung neu aufbauen und erneut senden
                        Try
                            SK(station).SK.Close()
                        Catch ex As Exception
                        End Try
                        Try
                            SK(station).SK.Dispose()
                            SK(station).SK = Nothing
                        Catch ex As Exception
                        End Try
                        System.Threading.Thread.Sleep(50)
                        Try
                            SK(station).SK = New System.Net.Sockets.TcpClient
                            SK(station).SK.Connect(SK(station).Adresse, 6850)
                            SK(station).Status = 2
                            Dim stream As Net.Sockets.NetworkStream = SK(station).SK.GetStream()
                            Dim damn As Byte() = System.Text.Encoding.Default.GetBytes(text)
                            stream.Write(damn, 0, damn.Length)
                        Catch ex As Exception
                            SK(station).Status = 1
                            If Debug_Flag Then Debug_Info &= "EX ReOpenCOM2: " & ex.ToString & vbCrLf
                        End Try
                    End If

                End If
            Else
                If SerialPort.IsOpen Then
                    SerialPort.Write(text)
                    System.Threading.Thread.Sleep(15)
                    If Debug_Flag Then
                        Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "<----: " & text.Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & " - " & m_Masterauftragszähler & vbCrLf
                    End If
                Else
                    Try
                        p_errorcounter += 1
                        If p_errorcounter > 30000 Then p_errorcounter = 30000
                        Dim a As Auftrag_Structure
                        If FehlerzaehlerStatus > Fehlertoleranz Then
                            'Meldung abgeben: Keine Verbindung zu Seriellem Anschluss
                            If EventVars.TryGetValue("STATUS", a) Then
                                BMSStatusFlag = True
                                Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                            End If
                        End If
                        SerialPort.Dispose()

                        SerialPort = Nothing
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX ReOpenCOM1: " & ex.ToString & vbCrLf
                    End Try
                    Try

                        ' The new port uses the last name and rate from VKMINIT. If it cannot
                        ' open, the exception is logged and nothing is sent.
                        SerialPort = New System.IO.Ports.SerialPort
                        SerialPort.PortName = COMPortName
                        SerialPort.BaudRate = BaudRate

                        SerialPort.Parity = Parity.Even
                        SerialPort.DataBits = 7
                        SerialPort.StopBits = StopBits.One
                        SerialPort.Handshake = Handshake.None
                        SerialPort.WriteBufferSize = 640
                        SerialPort.ReadBufferSize = 640
                        SerialPort.DiscardNull = False
                        SerialPort.Open()
                        System.Threading.Thread.Sleep(250)
                        SerialPort.Write(text)
                        System.Threading.Thread.Sleep(15)
                        If Debug_Flag Then
                            Debug_Info &= Date.Now.Second.ToString("D2") & "." & Date.Now.Millisecond.ToString("D3") & "<----: " & text.Replace(Chr(&H6), "{ACK}").Replace(Chr(&H15), "{NAK}").Replace(Chr(&H2), "{STX}").Replace(Chr(&H5), "{ENQ}").Replace(Chr(&H3), "{ETX}").Replace(Chr(&H4), "{EOT}").Replace(Chr(0), "{0}") & vbCrLf
                        End If
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX ReOpenCOM2: " & ex.ToString & vbCrLf
                    End Try
                End If
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Decodes the bytes of one read. A call without a job gets a default structure whose Nothing
    ''' name is set to "", so the name comparisons need no null check. It may queue RECEIVELENGTH
    ''' and RECEIVE callbacks with the raw data, then scans for STX/ETX telegrams: NAK codes, BMS or
    ''' READY messages, or point reports matched to EventVars. Only an S/W/E report for the job's
    ''' own name fills ivkkdat words 30 and 31 and returns True.
    ''' </summary>
    Public Function Analysiere_Buffer(ByVal BBuffer() As Byte, ByVal BAnzahl As Integer, ByVal gAuftrag As Auftrag_Structure, ByRef ivkkdat() As Int16)
        ' Achtung gAuftrag kann auch Nothing sein, dann wird keine Auftragsbestätigung abgefertigt
        ' Eingehende Rückmeldungen auswerten - der Buffer kann mehrere Telegramme enthalten - nach STX und ETX suchen

        If gAuftrag.GlobalName Is Nothing Then gAuftrag.GlobalName = ""
        Dim dbg As Integer = 0
        If BAnzahl = 0 Then
            If Debug_Flag Then Debug_Info &= "Anzahl = 0 " & vbCrLf
            Return False
        End If
        ' Any bytes count as a sign that the station answers, so the consecutive failure count
        ' used by ReadBuffer and WriteString starts again from 0.
        FehlerzaehlerStatus = 0
        Try
            dbg = 1
            'Rückgabewert initialisieren, Wert wird True, wenn ein Auftrag erfolgreich ausgeführt wurde 
            Dim ReturnValue As Boolean = False
            Dim BOffset As Integer = BAnzahl
            dbg = 2

            If BOffset > 0 Then
                ' A count larger than the array means the two do not belong together, and nothing
                ' is decoded.
                If BOffset > BBuffer.Length Then
                    If Debug_Flag Then Debug_Info &= "BOffset > BBuffer " & vbCrLf
                    Return False
                End If
                dbg = 3
                If EventVars.ContainsKey("RECEIVELENGTH") Then
                    Try
                        dbg = 4
                        Dim Mvar As Auftrag_Structure = EventVars("RECEIVELENGTH")
                        dbg = 5
                        ' The RECEIVELENGTH point gets the raw byte count as its single value.
                        Create_CB_Array(Mvar.GR, Mvar.PV, 0, 1, New Int16() {BAnzahl})
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX Analysiere Buffer 3." & dbg & ": " & ex.ToString & vbCrLf
                    End Try
                End If
                dbg = 6
                If EventVars.ContainsKey("RECEIVE") Then
                    dbg = 7
                    Try
                        Dim Mvar As Auftrag_Structure = EventVars("RECEIVE")
                        dbg = 8
                        ' The RECEIVE point gets the raw bytes two per word, first byte high. With
                        ' Anzahl 2 and the five bytes "ABCDE", the words hold "AB", "CD" and "E ",
                        ' because an odd byte count adds one word and a missing second byte
                        ' becomes a space. Words past the data hold &H2020, and bytes beyond these
                        ' words are not passed on.
                        Dim iReceive(Mvar.Anzahl - 1) As Int16
                        If BOffset Mod 2 Then ReDim iReceive(iReceive.Length)
                        dbg = 9
                        For i As Integer = 0 To iReceive.Length - 1
                            Try
                                If (2 * i) >= BOffset Then
                                    iReceive(i) = B2I(32, 32)
                                Else
                                    iReceive(i) = B2I(If((2 * i) + 1 < BOffset, BBuffer((2 * i) + 1), CByte(32)), BBuffer((2 * i)))
                                End If
                                dbg = 12
                            Catch

                            End Try
                        Next
                        Create_CB_Array(Mvar.GR, Mvar.PV, 0, iReceive.Length, iReceive)
                        dbg = 13
                    Catch ex As Exception
                        If Debug_Flag Then Debug_Info &= "EX Analysiere Buffer 4." & dbg & ": " & ex.ToString & vbCrLf
                    End Try
                End If

                dbg = 14
                Dim Pos_STX As Integer = -1
                Dim Pos_ETX As Integer
                Dim Rückmeldung As String = ""
                dbg = 15
                ' Rückmeldung collects the nonzero bytes since the last STX, and Pos_STX and
                ' Pos_ETX mark the current frame. An ETX seen before any STX is ignored.
                For i As Integer = 0 To BOffset - 1
                    Select Case BBuffer(i)
                        Case CByte(AscW(Chr(&H6)))   'ACK NAK u.s.w auswerten
                            dbg = 16
                            Rückmeldung = ""
                            ' A reply of at most two bytes that contains an ACK is a plain
                            ' acknowledgement: it steps m_Acounter unless that counter is stopped
                            ' and returns False at once. In a longer buffer an ACK only clears the
                            ' collected text.
                            If BOffset <= 2 Then ' kein Telegramm erhalten 
                                dbg = 161
                                If (jCounterOff = False) Then m_Acounter += 1
                                dbg = 162
                                Return False
                            End If
                        Case CByte(AscW(Chr(&H15))) '"NAK"
                            dbg = 17
                            Rückmeldung = ""
                            ' A short NAK returns False without counting.
                            If BOffset <= 2 Then ' kein Telegramm erhalten 
                                Return False
                            End If
                        Case CByte(AscW(Chr(&H2)))   'STX
                            dbg = 18
                            Rückmeldung = ""
                            Pos_STX = i
                            Pos_ETX = 0
                        Case CByte(AscW(Chr(&H3)))   'ETX
                            ' Each frame has its own handler, so an exception in one telegram is
                            ' logged and the scan goes on with the next byte.
                            Try
                                dbg = 19
                                Pos_ETX = i
                                If Pos_STX > -1 Then
                                    dbg = 20
                                    Dim Found_Event As Boolean = False
                                    If Rückmeldung.Length > 0 Then
                                        dbg = 21
                                        If InStr(1, Rückmeldung, "NAK") > 0 Then ' Fehler gemeldet
                                            dbg = 22
                                            Dim NAKZahl As Integer
                                            Dim NAKErrormeldung As String = ""
                                            ' The code after "NAK" has one or two digits. "NAK12!"
                                            ' reads as 12 because the second character after NAK
                                            ' is a digit, and "NAK8!" reads as 8 because that
                                            ' character is "!". Codes not listed only log an empty
                                            ' text.
                                            If IsNumeric(Mid(Rückmeldung, InStr(1, Rückmeldung, "NAK") + 4, 1)) Then
                                                NAKZahl = CInt(Mid(Rückmeldung, InStr(1, Rückmeldung, "NAK") + 3, 2))
                                            Else
                                                NAKZahl = CInt(Mid(Rückmeldung, InStr(1, Rückmeldung, "NAK") + 3, 1))
                                            End If
                                            Select Case NAKZahl
                                                Case 1
                                                    NAKErrormeldung = "Unknown Room"
                                                Case 2
                                                    NAKErrormeldung = "Unknown Group"
                                                Case 3
                                                    NAKErrormeldung = "Unknown Bus"
                                                Case 4
                                                    NAKErrormeldung = "Unknown TYP"
                                                Case 5
                                                    NAKErrormeldung = "Unknown TLR"
                                                Case 6
                                                    NAKErrormeldung = "Forbidden Data"
                                                Case 8
                                                    NAKErrormeldung = "Unknown Command"
                                                Case 10
                                                    NAKErrormeldung = "Sammelfehler"
                                                Case 11
                                                    NAKErrormeldung = "Name not exists"
                                                Case 12
                                                    NAKErrormeldung = "BUS-Kurzschluss"
                                                    ' Code 12 sets the bus short-circuit flag, so the
                                                    ' next LMSTAT job reports 0, and the LMSTAT point
                                                    ' gets a 0 at once.
                                                    LMBUS_ErrorFlag = True  ' Signalisiert Linienmaster-Statusfehler
                                                    If EventVars.ContainsKey("LMSTAT") Then
                                                        Dim a As Auftrag_Structure = EventVars("LMSTAT")
                                                        Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                                    End If
                                                    dbg = 8
                                                Case 13
                                                    NAKErrormeldung = "INIT ZUSTAND"
                                            End Select
                                            dbg = 23
                                            If Debug_Flag Then Debug_Info &= "NAK -> " & NAKErrormeldung & vbCrLf
                                        Else
                                            dbg = 240
                                            ' A BMS message answers a STATUS job with 1. For any
                                            ' other job it is only logged.
                                            If InStr(1, Rückmeldung, "BMS") > 0 Then    'BMS-Meldung wird empfangen, wenn System ein und ausgeschaltet wird, Fehlerauswertungen u.s.w
                                                If Debug_Flag Then Debug_Info &= "BMS -> " & Rückmeldung & vbCrLf
                                                dbg = 241
                                                If gAuftrag.GlobalName.ToUpper = "STATUS" Then ' Mit BMS-Meldung ist BMS anwesend festgestellt
                                                    ivkkdat(30) = 1
                                                End If
                                                dbg = 242
                                            Else
                                                dbg = 243
                                                ' READY answers a READY or LMSTAT job with 1;
                                                ' otherwise the LMSTAT point gets a 1. In every case
                                                ' the bus short-circuit flag is cleared.
                                                If InStr(1, Rückmeldung, "READY") > 0 Then 'SI03! 
                                                    If Debug_Flag Then Debug_Info &= "SI03 -> " & Rückmeldung & vbCrLf

                                                    dbg = 244
                                                    If gAuftrag.GlobalName.ToUpper = "READY" Then
                                                        ivkkdat(30) = 1
                                                    ElseIf gAuftrag.GlobalName.ToUpper = "LMSTAT" Then
                                                        ivkkdat(30) = 1
                                                    ElseIf EventVars.ContainsKey("LMSTAT") Then
                                                        Dim a As Auftrag_Structure = EventVars("LMSTAT")
                                                        Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {1})
                                                    End If
                                                    dbg = 245
                                                    LMBUS_ErrorFlag = False
                                                ElseIf InStr(1, Rückmeldung, "NAK12!") > 0 Then

                                                    If gAuftrag.GlobalName.ToUpper = "LMSTAT" Then
                                                        ivkkdat(30) = 0
                                                    ElseIf EventVars.ContainsKey("LMSTAT") Then
                                                        Dim a As Auftrag_Structure = EventVars("LMSTAT")
                                                        Create_CB_Array(a.GR, a.PV, 0, 1, New Int16() {0})
                                                    End If
                                                    LMBUS_ErrorFlag = True
                                                Else
                                                    dbg = 246
                                                    ' Everything else is treated as a point report,
                                                    ' which needs either event points or a named job to
                                                    ' match against.
                                                    If EventVars.Count > 0 Or gAuftrag.GlobalName.Length > 0 Then
                                                        dbg = 25
                                                        Dim Mvar As Auftrag_Structure    'gefundene Auftragsstelle
                                                        Dim sTitle As String = ""
                                                        Dim Pos_T As Integer
                                                        Dim summandenTitel As Integer = 32
                                                        ' The title prefix is searched from TLR32 down to
                                                        ' TLR1, so that "TLR12" is taken whole before "TLR1"
                                                        ' could match its start. The prefix found is cut out
                                                        ' of the text and put back in front of every name
                                                        ' built below.
                                                        Do
                                                            dbg = 26
                                                            Dim smdTitel As String = "TLR" & summandenTitel.ToString
                                                            If InStr(1, Rückmeldung, smdTitel) > 0 Then
                                                                dbg = 27
                                                                Rückmeldung = Replace(Rückmeldung, smdTitel, "")
                                                                sTitle = smdTitel
                                                                dbg = 28
                                                                Exit Do
                                                            Else
                                                                summandenTitel -= 1
                                                            End If
                                                        Loop While summandenTitel >= 1
                                                        Pos_T = InStr(1, Rückmeldung, "T")
                                                        dbg = 29
                                                        ' A report without any T is logged as unknown and
                                                        ' dropped.
                                                        If Pos_T > 0 Then
                                                            'Name eines Eventauftrages erkannt
                                                            dbg = 30
                                                            Dim DimName As String = "" 'vereinfachter Name zum Suchen eines Event-Auftrages 
                                                            Dim DimNameRelawPrg As String = ""
                                                            Dim DimNameRelawOff As String = ""
                                                            Dim DimRückmeldeName As String = ""
                                                            Dim TLRName As String = ""
                                                            Dim ApprovedName As String = ""
                                                            Dim Pos_G, Pos_B As Integer ' Gruppe und Basis (Relaisgruppe)
                                                            dbg = 31
                                                            Pos_G = InStr(Rückmeldung, "G")
                                                            Pos_B = InStr(Rückmeldung, "B")
                                                            Pos_T = InStr(Rückmeldung, "T")
                                                            Dim Pos_S As Integer = InStr(1, Rückmeldung, "S")
                                                            dbg = 32
                                                            Dim Pos_I As Integer = InStr(1, Rückmeldung, "I")
                                                            Dim Pos_D As Integer = InStr(1, Rückmeldung, "D")
                                                            'D+A  Prgname+Addition/Beispiel: TLA2T14
                                                            'A-B  Adresse Von - Bis   Beispiel: TLA5-9
                                                            dbg = 33
                                                            ' Key names are built from the text before the first
                                                            ' T and from the part between T and S. For
                                                            ' "G1T14S5W110E23" without a title they are TLRName
                                                            ' "G1T14", DimNameRelawPrg "T14", DimName "G1T14W",
                                                            ' DimRückmeldeName "G1T14S" and ApprovedName
                                                            ' "G1T14S". The first four are looked up in that
                                                            ' order, and each hit replaces the previous one, so
                                                            ' the last matching key wins.
                                                            Dim TLR As String = Left(Rückmeldung, Pos_T - 1)
                                                            If Pos_B > 0 And Pos_G > 0 Then 'TLR beginnt mit Gruppe:  "B46G1L2T20D+1"
                                                                TLRName = Left(TLR, Pos_G - 1) & Right(TLR, Len(TLR) - Pos_B + 1)
                                                            End If
                                                            If Pos_B > 0 Then 'TLR beginnt mit Basis "B46G1L2T20D+1"
                                                                DimNameRelawPrg = Left(TLR, Pos_B - 1) 'Startposition der TLR erkennen
                                                            End If
                                                            If Pos_B = 0 And Pos_G > 0 And Pos_T > 0 Then   'Simulation 
                                                                TLRName = Left(TLR, Pos_T - 1)
                                                            End If
                                                            dbg = 34
                                                            If Pos_T > 0 And Pos_S > 0 AndAlso Pos_S > Pos_T Then
                                                                'Wenn Relaisgruppen gefunden werden, Arraynamen erkennen, sonst leer lassen
                                                                If Not EventVars.ContainsKey(sTitle & TLRName) Then
                                                                    ' The T..S part is added only when the plain prefix
                                                                    ' is not itself an event name.
                                                                    TLRName &= Mid(Rückmeldung, Pos_T, (Pos_S - Pos_T))    'Basisposition der Events suchen
                                                                    DimNameRelawPrg &= Mid(Rückmeldung, Pos_T, (Pos_S - Pos_T)) ' Name eines gefundenen Relaistelegrammes ohne Unterrelaiswert
                                                                    ' Without B or G, the whole text up to S becomes the
                                                                    ' OFF name, so "T5S1" gives "T5".
                                                                    If (Pos_B = 0 And Pos_G = 0) Then DimNameRelawOff = sTitle & Left(Rückmeldung, Pos_S - 1) 'selbst eingetragener Name eines DIM-Telegrammes
                                                                End If
                                                            End If
                                                            dbg = 35


                                                            TLRName = sTitle & TLRName
                                                            DimNameRelawPrg = sTitle & DimNameRelawPrg
                                                            DimName = TLRName & "W"
                                                            DimRückmeldeName = TLRName & "S"
                                                            dbg = 36
                                                            ' ApprovedName keeps the text up to and including S.
                                                            ' If no other key matched, every "G" followed by one
                                                            ' digit is removed and the name is tried again, so
                                                            ' "G1T14S" becomes "T14S".
                                                            ApprovedName = sTitle & Left(Rückmeldung, Pos_S)    'Wenn kein Module-Pointer gefunden wurde, zumindest zum Group-Offset auswerten
                                                            ' sUnterName is the report from its first T on, such
                                                            ' as "T14S5W110E23". It is decoded below and stored
                                                            ' in Inhalt.
                                                            Dim sUnterName As String = Right(Rückmeldung, Rückmeldung.Length - Pos_T + 1) ' G1T14 von G1T14W110D780 abschneiden
                                                            Mvar.GlobalName = ""
                                                            If Mvar.GlobalName = "" Then ' Menügesteuert
                                                                dbg = 50
                                                                Found_Event = True  'Bestätigungstelegramm
                                                                If EventVars.ContainsKey(TLRName) Then   'Event?
                                                                    Mvar = EventVars(TLRName)
                                                                End If

                                                                dbg = 60
                                                                If EventVars.ContainsKey(DimNameRelawPrg) Then      'RelaisName
                                                                    Mvar = EventVars(DimNameRelawPrg)
                                                                End If
                                                                dbg = 61
                                                                If EventVars.ContainsKey(DimName) Then      'DimWert?
                                                                    Mvar = EventVars(DimName)
                                                                End If
                                                                dbg = 62
                                                                If EventVars.ContainsKey(DimRückmeldeName) Then      'DimWert?
                                                                    Mvar = EventVars(DimRückmeldeName)
                                                                End If

                                                                dbg = 63
                                                                If DimNameRelawOff.Length > 0 AndAlso Mvar.GlobalName Is Nothing OrElse Mvar.GlobalName.Length < 1 Then 'Relaiswert OFF
                                                                    If EventVars.ContainsKey(DimNameRelawOff) Then
                                                                        Mvar = EventVars(DimNameRelawOff)
                                                                    End If
                                                                End If

                                                                dbg = 64
                                                                If Mvar.GlobalName = "" Then        ' menügeführter Zugriff ohne Gruppe
                                                                    dbg = 65
                                                                    For i2 As Integer = 0 To 9
                                                                        ApprovedName = Replace(ApprovedName, "G" & i2.ToString, "")
                                                                    Next
                                                                    dbg = 66
                                                                    If EventVars.ContainsKey(ApprovedName) Then
                                                                        Mvar = EventVars(ApprovedName)
                                                                    End If
                                                                    dbg = 67
                                                                End If
                                                                If Mvar.GlobalName = "" Then    ' Gerätespezifische Fehlerkorrektur für Relais
                                                                    dbg = 68
                                                                    If Pos_I > 0 AndAlso Pos_T > Pos_I AndAlso Pos_D > Pos_T Then
                                                                        '1 oder mehrere Summanden nach T aufaddiert
                                                                        dbg = 69
                                                                        TLRName = sTitle & Left(Rückmeldung, Pos_I - 1)   'Basisposition der Events suchen
                                                                        DimNameRelawPrg = Mid(Rückmeldung, Pos_T, (Pos_D - Pos_T))

                                                                        dbg = 70
                                                                        For Each hk As String In EventVars.Keys
                                                                            If Left(hk, TLRName.Length) = TLRName AndAlso InStr(TLRName.Length, hk, DimNameRelawPrg) > 0 Then

                                                                                Mvar = EventVars(hk)
                                                                                Exit For
                                                                            End If
                                                                        Next
                                                                        dbg = 71
                                                                    End If


                                                                End If
                                                            End If
                                                            ' Daten gets 301 words so that decoded values can
                                                            ' sit at index 30 onward, as in a job telegram.
                                                            If Mvar.GlobalName <> "" Then
                                                                dbg = 72
                                                                'Gefundenen Auftrag ausführen
                                                                ReDim Mvar.Daten(300)
                                                                If Debug_Flag Then Debug_Info &= "E[" & Mvar.GR.ToString & "/" & Mvar.PV.ToString & "] " & Rückmeldung & vbCrLf

                                                                dbg = 73
                                                                Mvar.Inhalt = sUnterName
                                                                Dim bS As Integer = 0   ' Byte Start
                                                                Dim bW As Integer = 0   '
                                                                Dim bE As Integer = 0   '
                                                                Dim bD As Integer = 0   '
                                                                dbg = 74
                                                                Dim bS_Inhalt As Integer = 0
                                                                Dim bW_Inhalt As Integer = 0
                                                                Dim bE_Inhalt As Integer = 0
                                                                Dim bT_Inhalt As Integer = 0
                                                                bS = InStr(1, sUnterName, "S")
                                                                bW = InStr(1, sUnterName, "W")
                                                                bE = InStr(bW + 1, sUnterName, "E")
                                                                bD = InStr(1, sUnterName, "D")
                                                                'T23G2  antwort: BS24,5!   antwort b24b: BS24,5btT13!
                                                                '               BS13,23!  bei T23G6 und ohne Zahlen
                                                                dbg = 75
                                                                ' Form D…E carries one number between D and E, such
                                                                ' as "D780E" or "D12.5E".
                                                                If bD > 0 And bE > bD Then                 'Wenn nur ein Analogwert gefunden wurde, die Variablen darauf setzen
                                                                    sUnterName = Mid(sUnterName, bD + 1, bE - bD - 1)
                                                                    dbg = 76
                                                                    Dim iHH1, iHL1 As Int16


                                                                    ' Whichever of "3.14" and "3,14" CDbl reads as 3.14
                                                                    ' under the current culture decides the separator,
                                                                    ' and the text is rewritten to use it. A decimal
                                                                    ' value is stored as a Single split into two words,
                                                                    ' low word first: 12.5 (&H41480000) gives Daten(30)
                                                                    ' = 0 and Daten(31) = &H4148.
                                                                    If InStr(1, sUnterName, ".") > 0 OrElse InStr(1, sUnterName, ",") > 0 Then ' Komma soll erkannt werden
                                                                        Dim f1 As Double = 3.14

                                                                        dbg = 77
                                                                        If CDbl("3.14") = f1 Then
                                                                            sUnterName = sUnterName.Replace(",", ".")
                                                                        ElseIf CDbl("3,14") = f1 Then
                                                                            sUnterName = sUnterName.Replace(".", ",")
                                                                        End If
                                                                        dbg = 78
                                                                        Dim RealValue As Single
                                                                        RealValue = Convert.ToSingle(sUnterName)

                                                                        'Real in 2 Int16 wandeln 
                                                                        Dim iTeil1(3) As Byte
                                                                        iTeil1 = System.BitConverter.GetBytes(RealValue)
                                                                        iHL1 = BitConverter.ToInt16(iTeil1, 0) 'L
                                                                        iHH1 = BitConverter.ToInt16(iTeil1, 2) 'H

                                                                        dbg = 79
                                                                    Else
                                                                        'unterschiedliche Variablentypen unterscheiden
                                                                        dbg = 79
                                                                        ' A whole number is split the same way as an Int32,
                                                                        ' so 780 gives 780 and 0. A value outside the Int32
                                                                        ' range throws and ends this telegram.
                                                                        Dim iPV As Integer = Convert.ToInt32(sUnterName)
                                                                        Dim iTeil1(3) As Byte
                                                                        iTeil1 = System.BitConverter.GetBytes(iPV)
                                                                        iHL1 = BitConverter.ToInt16(iTeil1, 0) 'L
                                                                        iHH1 = BitConverter.ToInt16(iTeil1, 2) 'H

                                                                        dbg = 80
                                                                    End If

                                                                    Mvar.Daten(30) = iHL1
                                                                    dbg = 81

                                                                    ' The high word is kept only for points with more
                                                                    ' than one value.
                                                                    If Mvar.Anzahl > 1 Then
                                                                        Mvar.Daten(31) = iHH1
                                                                    End If

                                                                    dbg = 82
                                                                    If Found_Event Then
                                                                        dbg = 83
                                                                        Dim iCB(Mvar.Anzahl - 1) As Int16

                                                                        For i2 As Integer = 0 To Mvar.Anzahl - 1
                                                                            iCB(i2) = Mvar.Daten(30 + i2)
                                                                        Next
                                                                        dbg = 84
                                                                        Create_CB_Array(Mvar.GR, Mvar.PV, Mvar.Offset, Mvar.Anzahl, iCB)
                                                                    Else
                                                                        dbg = 85
                                                                        For i2 As Integer = 0 To gAuftrag.Anzahl - 1
                                                                            ivkkdat(30 + i2) = Mvar.Daten(30 + i2)
                                                                        Next
                                                                        dbg = 86
                                                                    End If

                                                                Else
                                                                    dbg = 87
                                                                    ' Form S…W…E: after T come the T number, then the S,
                                                                    ' W and E values. For "T14S5W110E23" that is T 14, S
                                                                    ' 5, W 110 and E 23. Daten(30) holds S high and W
                                                                    ' low, 5×256+110 = 1390. Daten(31) holds E high and
                                                                    ' T low, 23×256+14 = 5902, when Anzahl > 1.
                                                                    ' Daten(32) holds E as a full Int16 when Anzahl > 2.
                                                                    If bS > 0 And bW > 0 And bE > 0 Then
                                                                        'S12 W0x E23  Wert von 0-255, x (unbekannt) wird als 255 übersetzt
                                                                        If bS > 0 Then
                                                                            bT_Inhalt = CInt(Mid(sUnterName, 2, bS - 2))

                                                                        End If
                                                                        dbg = 88
                                                                        If bW > 0 Then
                                                                            If bW > bS + 1 Then
                                                                                Dim s1 As String = Mid(sUnterName, bS + 1, bW - bS - 1)
                                                                                ' "x" stands for an unknown value and becomes 255. A
                                                                                ' number is capped at 254, so a real reading never
                                                                                ' equals the 255 used for "x".
                                                                                If s1 = "x" Then
                                                                                    bS_Inhalt = 255

                                                                                Else
                                                                                    bS_Inhalt = CInt(s1)
                                                                                    If bS_Inhalt > 254 Then bS_Inhalt = 254
                                                                                End If
                                                                            End If

                                                                            If bE > 0 Then
                                                                                Dim s1 As String = Mid(sUnterName, bW + 1, bE - bW - 1)
                                                                                If s1 = "x" Then
                                                                                    bW_Inhalt = 255
                                                                                Else
                                                                                    ' For names containing T11, a decimal W value is
                                                                                    ' read as a percentage and mapped as value × 26 +
                                                                                    ' 128, so "1.5" gives 167. A result outside 0..255,
                                                                                    ' or text that is not numeric, leaves W at 0.
                                                                                    If Mvar.GlobalName.IndexOf("T11") > -1 Then ' V1.01 Steuerung
                                                                                        If s1.Length > 0 And IsNumeric(s1) Then
                                                                                            If s1.IndexOf(".") > -1 Or s1.IndexOf(",") > -1 Then
                                                                                                Dim f1 As Double = 3.14
                                                                                                If CDbl("3.14") = f1 Then
                                                                                                    s1 = s1.Replace(",", ".")
                                                                                                ElseIf CDbl("3,14") = f1 Then
                                                                                                    s1 = s1.Replace(".", ",")
                                                                                                End If
                                                                                                Dim RealValue As Single
                                                                                                RealValue = Convert.ToSingle(s1)

                                                                                                RealValue = RealValue * 26 + 128 'Prozent in Bytewert wandeln
                                                                                                If RealValue >= 0 And RealValue <= 255 Then bW_Inhalt = CByte(RealValue)

                                                                                            Else
                                                                                                bW_Inhalt = CInt(s1)
                                                                                            End If

                                                                                        End If

                                                                                    Else
                                                                                        If s1.Length > 0 Then
                                                                                            bW_Inhalt = CInt(s1)
                                                                                            If bW_Inhalt = 255 Then
                                                                                                bW_Inhalt = 254
                                                                                            End If
                                                                                        End If
                                                                                    End If


                                                                                End If
                                                                                dbg = 89
                                                                                ' With more than two values, E is read whole;
                                                                                ' otherwise only its first two characters are used,
                                                                                ' so "E123" gives 12.
                                                                                If Mvar.Anzahl > 2 Then
                                                                                    bE_Inhalt = CInt(Right(sUnterName, sUnterName.Length - bE))
                                                                                Else
                                                                                    Dim sTeil As String = Right(sUnterName, sUnterName.Length - bE)
                                                                                    If sTeil.Length > 2 Then sTeil = Left(sTeil, 2)
                                                                                    bE_Inhalt = CInt(sTeil)
                                                                                End If

                                                                            End If
                                                                            dbg = 90
                                                                        End If
                                                                        If Right(Mvar.GlobalName, 1) = "W" Then bS_Inhalt = 0   'Schreibprüfung
                                                                        dbg = 91
                                                                        If bS_Inhalt < 0 Then bS_Inhalt = 0
                                                                        If bS_Inhalt > 255 Then bS_Inhalt = 255
                                                                        If bW_Inhalt < 0 Then bW_Inhalt = 0
                                                                        If bW_Inhalt > 255 Then bW_Inhalt = 255
                                                                        dbg = 92
                                                                        Mvar.Daten(30) = B2IAlt(bS_Inhalt, bW_Inhalt)
                                                                        dbg = 93
                                                                        If Mvar.Anzahl > 2 Then
                                                                            If bE_Inhalt > 32767 Then bE_Inhalt = 32767
                                                                            If bE_Inhalt < -32768 Then bE_Inhalt = -32768

                                                                            Mvar.Daten(32) = Convert.ToInt16(bE_Inhalt)    'Int16

                                                                        End If
                                                                        dbg = 94
                                                                        If Mvar.Anzahl > 1 Then
                                                                            If bE_Inhalt < 0 Then bE_Inhalt = 0
                                                                            If bE_Inhalt > 255 Then bE_Inhalt = 255

                                                                            If bT_Inhalt < 0 Then bT_Inhalt = 0
                                                                            If bT_Inhalt > 255 Then bT_Inhalt = 255
                                                                            Mvar.Daten(31) = B2IAlt(bE_Inhalt, bT_Inhalt)
                                                                        End If

                                                                        If Debug_Flag Then Debug_Info &= "bS=" & bS_Inhalt & " bW=" & bW_Inhalt & " bE=" & bE_Inhalt & " bT=" & bT_Inhalt & " Event=" & Found_Event.ToString & vbCrLf

                                                                        dbg = 95
                                                                        ' Comparing names decides where the values go: a
                                                                        ' report for another point becomes a callback, while
                                                                        ' the job's own report goes straight into its words.
                                                                        If gAuftrag.GlobalName <> Mvar.GlobalName Then 'Fremder Callback
                                                                            dbg = 96
                                                                            Dim iCB(Mvar.Anzahl - 1) As Int16

                                                                            For i2 As Integer = 0 To Mvar.Anzahl - 1
                                                                                iCB(i2) = Mvar.Daten(30 + i2)
                                                                            Next
                                                                            dbg = 97
                                                                            Create_CB_Array(Mvar.GR, Mvar.PV, Mvar.Offset, Mvar.Anzahl, iCB)
                                                                        Else    'Antwort zum Lesen/Auffrischen eines internen Datenpunktes
                                                                            dbg = 98
                                                                            ivkkdat(30) = B2IAlt(bS_Inhalt, bW_Inhalt)
                                                                            ivkkdat(31) = B2IAlt(bE_Inhalt, bT_Inhalt)

                                                                            ReturnValue = True  'Dim Antwort konnte ausgewertet werden

                                                                        End If
                                                                    End If
                                                                    dbg = 99
                                                                End If

                                                            Else
                                                                If Debug_Flag Then Debug_Info &= "unbek.Event:" & Rückmeldung & vbCrLf
                                                            End If
                                                            dbg = 100
                                                            ' The frame's bytes are zeroed in the caller's
                                                            ' array, because an array passed ByVal still refers
                                                            ' to the same elements.
                                                            For i2 As Integer = Pos_STX To Pos_ETX
                                                                BBuffer(i2) = 0
                                                            Next
                                                            dbg = 101
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                If Debug_Flag Then Debug_Info &= "EX Analysiere Buffer 2." & dbg & ": " & ex.ToString & vbCrLf
                            End Try
                        Case Else
                            'Zeichen für Rückmeldung sammeln
                            dbg = 102
                            ' Zero bytes, including frames already cleared, add nothing to the
                            ' collected text.
                            If BBuffer(i) > 0 Then
                                Rückmeldung &= Chr(BBuffer(i))                    'nur gültige Zeichen einsammeln
                            End If
                    End Select
                Next
            End If
            Return ReturnValue
        Catch ex As Exception
            If Debug_Flag Then Debug_Info &= "EX Analysiere Buffer 1." & dbg & ": " & ex.ToString & vbCrLf
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Joins two bytes into an Int16 with Byte1 as the low byte, so B2I(&amp;H34, &amp;H12) =
    ''' &amp;H1234. A high byte of 128 or more gives a negative result: B2I(0, &amp;HFF) = -256.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16      'Byte1 = Low
        Dim teil(2) As Byte

        teil(0) = Byte1
        teil(1) = Byte2
        Return BitConverter.ToInt16(teil, 0)
    End Function
    ''' <summary>
    ''' Same join with Byte1 as the high byte: B2IAlt(5, 110) = 1390.
    ''' </summary>
    Public Function B2IAlt(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16       'Byte1 = High
        Dim teil(2) As Byte
        teil(0) = Byte2
        teil(1) = Byte1
        Return BitConverter.ToInt16(teil, 0)
    End Function
    ''' <summary>
    ''' Splits an Int32 into its low word w1 and high word w2. 70000 (&amp;H11170) gives 4464
    ''' (&amp;H1170) and 1.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim f(3) As Byte
            f = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(f, 0)
            w2 = BitConverter.ToInt16(f, 2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same split applied to the bits of a Single: 12.5 gives w1 = 0 and w2 = &amp;H4148 (16712).
    ''' </summary>
    Public Sub RealToInt16(ByVal s As Single, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim f(3) As Byte
            f = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(f, 0)
            w2 = BitConverter.ToInt16(f, 2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of Int32ToInt16, low word first: (4464, 1) gives 70000.
    ''' </summary>
    Public Function Int16ToInt32(ByVal w1 As Int16, ByVal w2 As Int16) As Integer
        Dim s1() As Byte
        Dim s2() As Byte

        s1 = BitConverter.GetBytes(w1)
        s2 = BitConverter.GetBytes(w2)
        Dim s(3) As Byte
        s1.CopyTo(s, 0)
        s2.CopyTo(s, 2)
        Int16ToInt32 = BitConverter.ToInt32(s, 0)
    End Function
    ''' <summary>
    ''' Inverse of RealToInt16: (0, 16712) gives 12.5.
    ''' </summary>
    Public Function Int16ToReal(ByVal w1 As Int16, ByVal w2 As Int16) As Single
        Dim s1() As Byte
        Dim s2() As Byte

        s1 = BitConverter.GetBytes(w1)
        s2 = BitConverter.GetBytes(w2)
        Dim s(3) As Byte
        s1.CopyTo(s, 0)
        s2.CopyTo(s, 2)
        Int16ToReal = BitConverter.ToSingle(s, 0)
    End Function
    ''' <summary>
    ''' Reads the same 16 bits as unsigned: -1 gives 65535 and -256 gives 65280.
    ''' </summary>
    Public Function Int16ToUInt16(ByVal w1 As Int16) As UInt16
        Dim s1() As Byte

        s1 = BitConverter.GetBytes(w1)
        Int16ToUInt16 = BitConverter.ToUInt16(s1, 0)
    End Function
    ''' <summary>
    ''' Text containing "." or "," is rewritten to the culture's separator, chosen by the same 3.14
    ''' test as in Analysiere_Buffer, and read with CDbl. Text with no separator is read with the
    ''' invariant culture. Empty text returns False and leaves dbl unchanged, while a parse failure
    ''' or Nothing returns False and sets dbl to -1.
    ''' </summary>
    Public Function DoubleTryParse(ByVal strVal As String, ByRef dbl As Double) As Boolean
        Try
            If strVal.Length < 1 Then Return False
            If InStr(1, strVal, ".") > 0 OrElse InStr(1, strVal, ",") > 0 Then
                'Dezimaltrennzeichen an die Ländereinstellung anpassen
                Dim f1 As Double = 3.14
                If CDbl("3.14") = f1 Then
                    strVal = strVal.Replace(",", ".")
                ElseIf CDbl("3,14") = f1 Then
                    strVal = strVal.Replace(".", ",")
                End If
                dbl = CDbl(strVal)
            Else
                dbl = Double.Parse(strVal, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
            End If
            Return True
        Catch ex As Exception
            'Schlechter Parameter wurde übergeben, Fehlercode abgeben
            dbl = -1
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the project path and channel number from the command line, loads the VDF table and the
    ''' INI file in parallel, and starts Bearbeiten on its own thread only after both loads have
    ''' finished.
    ''' </summary>
    Public Async Sub Main()
        'Parameter aus Startparametern erkennen
        Dim aktpfad As String = System.Environment.CommandLine
        Dim ad As Integer = 0
        ' The text is cut just after the program name: after ".vshost.exe" plus one more
        ' character, then after ".exe" plus one. That extra character drops a closing quote or the
        ' separating space. For "drv.exe" P /NR=2, with the program name quoted, the rest is " P
        ' /NR=2", which gives project path "P", strKanalNR "2" and channel 3.
        ad = InStr(1, aktpfad.ToLower, ".vshost.exe")
        Dim sPfad As String
        If ad > 0 Then
            sPfad = Left(aktpfad, ad + 11)
            aktpfad = Right(aktpfad, aktpfad.Length - sPfad.Length)
        End If
        ad = InStr(1, aktpfad.ToLower, ".exe")
        Dim spfad2 As String
        If ad > 0 Then
            spfad2 = Left(aktpfad, ad + 4)
            aktpfad = Right(aktpfad, aktpfad.Length - spfad2.Length)
        End If

        'Projektpfad und NR ermitteln
        If InStr(1, aktpfad, "/NR=") > 0 Then
            strProjektPfad = Left(aktpfad, InStr(1, aktpfad, "/NR=") - 1).Trim
            ' Takes everything after "/NR=". The channel number used for the shared memory names
            ' and for VDF coupling is that value plus one, so "/NR=0" gives 1 and "DRANETRA_JOB_R_1".
            ' Without "/NR=" the number stays 0 and the project path stays empty.
            strKanalNR = Right(aktpfad, aktpfad.Length - InStr(1, aktpfad, "/NR=") - 3)
            IntKanalNR = CInt(strKanalNR) + 1
        End If
        ' The .NET path equals the project path, so VDF.bin, VDF_Globalnamen.txt and the INI file
        ' are all looked up in that folder.
        strProjektDotNetPfad = strProjektPfad
        'VDF einlesen, global verfügbar
        Dim VDF_Task = Task.Run(Sub() LoadVDF())

        'INI-Datei parallel einlesen
        Dim SharedMemoryDataTask As Task
        Dim ini_pfad As String

        ' Channel 1 gives "MELLADEX_1.ini".
        ini_pfad = IO.Path.Combine(strProjektDotNetPfad, "MELLADEX_" & IntKanalNR & ".ini")
        SharedMemoryDataTask = Task.Run(Sub() LoadINI(ini_pfad))
        ' Both tasks are awaited before the thread starts, so Bearbeiten and the jobs see a
        ' complete VDF table and EventVars.
        Await VDF_Task
        Await SharedMemoryDataTask

        'Bearbeitungsthread initialisieren
        BearbeitungsThread = New System.Threading.Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()
    End Sub
End Module
