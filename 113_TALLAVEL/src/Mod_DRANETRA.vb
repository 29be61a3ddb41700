Imports System.Threading.Thread
Imports System.IO
Imports System.Text.Encoding

Module Mod_DRANETRA
    ''' <summary>
    ''' Type codes as read into PV_Struct.VariablenTyp and taken from word 15 of a job telegram. For
    ''' write jobs DRANETRA_Auftrag accepts only VDF_ARRAY_OF_INTEGER (8) and answers any other code
    ''' with error 50.
    ''' </summary>
    Enum VDF_VarTypen As Byte

        VDF_Absolut = 0     'keine Konvertierung
        VDF_Boolean = 1     ' Boolean =  dReadVal Phys. =  - [1]  0..1 = Aus/an oder Ein
        VDF_Byte = 2        ' Byte = zReadVal Phys. =  -
        VDF_Integer = 3	    ' Integer = iReadVal Phys. =  -
        VDF_DINT = 4        ' double word= llReadVal Phys. =  -
        VDF_REAL = 5	    ' Real = fReadVal  Phys. =  -
        VDF_STRING = 6	    ' String = sReadVal Phys. =  -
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
    ''' One job as taken from the job telegram by DRANETRA_Auftrag.
    ''' </summary>
    Structure Auftrag_Structure

        ''' <summary>
        ''' Job counter from word 3 of the job read area that announced this job; the reply carries
        ''' it back in word 7.
        ''' </summary>
        Dim AuftragNR As Short

        ''' <summary>
        ''' Group and PV number from telegram words 13 and 14; formatted as "GGG/PPP" they are the
        ''' keys of the address lists, so GR 3 and PV 17 give "003/017".
        ''' </summary>
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        ''' <summary>
        ''' Telegram word 15, compared with VDF_VarTypen.
        ''' </summary>
        Dim VarTyp As Short

        ''' <summary>
        ''' Taken from telegram words 26 and 27.
        ''' </summary>
        Dim AuffrischModus As Short
        Dim Intervall As Short

        ''' <summary>
        ''' Telegram word 23, compared with IDOC_Datenbereich to choose how a write job is handled.
        ''' </summary>
        Dim Datenbereich As Short
        ''' <summary>
        ''' Telegram word 22.
        ''' </summary>
        Dim Station As Short

        Dim VarZeit As Short
        ''' <summary>
        ''' Trimmed text from words 1024..1279 of the job read area.
        ''' </summary>
        Dim ServerName As String
        ''' <summary>
        ''' Text from words 1280..1535; on the first job it may also carry user name and password,
        ''' separated by Chr(255).
        ''' </summary>
        Dim TopicName As String
        ''' <summary>
        ''' Text from words 1536..1791; info and write jobs switch on it in lower case.
        ''' </summary>
        Dim GlobalName As String
        ''' <summary>
        ''' Telegram word 1: 2 is an info request, 3 a write; any other value gets no reply.
        ''' </summary>
        Dim Auftragstyp As Short
        Dim Zeitstempel As Long

        Dim Daten() As Short
        Dim Inhalt As String

        ''' <summary>
        ''' Telegram word 28; the IDOC handling of write jobs acts only when it is 0.
        ''' </summary>
        Dim ArrayIndex As Short


    End Structure

    ''' <summary>
    ''' Entry of Aufträge_CallBack. Create_CB_Array sets GR, PV, Offset, Anzahl and Array, and
    ''' Bearbeiten writes them to the CB area as a four-word header followed by Anzahl data words.
    ''' </summary>
    Structure VDF_VAR

        Dim Name As String
        Dim ID As Integer

        Dim PartName As String
        Dim GR As Integer
        Dim PV As Integer


        Dim VariablenTyp As Integer
        Dim StationsNR As Integer
        Dim Datenbereich As Integer
        Dim Offset As Integer
        ''' <summary>
        ''' Number of data words sent for this entry; Bearbeiten uses it to decide whether the entry
        ''' still fits into the current batch.
        ''' </summary>
        Dim Anzahl As Integer
        Dim Modus As Integer
        Dim Intervall As Integer

        Dim Index As Integer

        Dim Value As String
        Dim Timestamp As DateTime

        ''' <summary>
        ''' Data words; Bearbeiten reads at most Anzahl of them.
        ''' </summary>
        Dim Array() As Short

    End Structure

    ''' <summary>
    ''' One cell of the VDF(GR, PV) table; LoadVDF fills the configuration fields from VDF.bin and
    ''' starts Wert at Vorgabe.
    ''' </summary>
    Structure PV_Struct

        Dim GlobalName As String 'VDF Variablenname 64Byte [32] 69..132
        Dim VariablenTyp As Byte 'VDF Variablen Typ 1 Byte Real/Integer/Bool/String etc 133
        ''' <summary>
        ''' LoadVDF compares this byte with IntKanalNR, which is the /NR value plus one, to decide
        ''' whether the variable belongs to this instance.
        ''' </summary>
        Dim Kopplung As Byte    'Kopplung zum Automatisierungsgerät = Kanal Nummer 134
        Dim StationsNR As Byte  'VDF Station 135

        'Daten aus VDF.BIN
        Dim DatenBereich As Short 'Datenbereich 2 Byte [1] 0..1
        ''' <summary>
        ''' Two bytes from VDF.bin joined little-endian by B2I.
        ''' </summary>
        Dim Offset As Short
        ''' <summary>
        ''' Stored from a single byte of VDF.bin, so it is 0..255.
        ''' </summary>
        Dim Anzahl As Short
        Dim Modus As Byte       'Auffrischungs Modus
        Dim Intervall As Byte   'Zeit für Zeitmodus
        ''' <summary>
        ''' Default value, read as two little-endian bytes; LoadVDF also uses it as the start value
        ''' of Wert.
        ''' </summary>
        Dim Vorgabe As Short

        'Kontrollfelder
        Dim GeändertFlag As Boolean        'Steuerfeld für Datenänderung erzeugen eines Ereignisses 141
        Dim SchreibenFlag As Boolean       'Schreibanforderung Flag 142
        Dim SchreibenZeitstempel As Long '8Byte für schreiben 143

        'Online Daten
        Dim Reserve As Short
        ''' <summary>
        ''' Set to Vorgabe by LoadVDF.
        ''' </summary>
        Dim Wert As Short


        'Reserve 2
        Dim PV As Integer              'Program Variablen Nr in der Gruppe 149
        Dim GR As Integer               'Program Variablen Gruppe  150
        Dim RemanentWert As Short       'Remanenter Speicher 151
        Dim LastChangeDate As DateTime  'änderungszeitpunkt des Wert gesetzt als Datum 4 Byte ab byte 304


        'OPC Item die auf diese variable verweisen
        Dim Monitoring As Boolean       'OPC Monitoring ein/aus
        Dim OPC_QUALITY As Integer      'QUALITY 32bit
        Dim OPC_TimeStamp As Long       'TimeStamp 8Byte + 8Byte
        Dim ValidOnlineValue As Boolean 'flag OPC item has valid online value from abb plc

    End Structure


#Region "Puffer"

    ''' <summary>
    ''' Datenbereich codes as stored in VDF.bin and sent in telegram word 23. A write of 1 to
    ''' ZWMIDENT, WMTOCO, WMCATO_MFR or ZWMHUANL builds an outbound entry, while WMTORD, WMCATO_SAP,
    ''' ZWMLAGP and ZNIO are inbound slots that LoadVDF lists and a write of 0 frees again.
    ''' </summary>
    Enum IDOC_Datenbereich
        ZWMIDENT = 1
        WMTORD = 2
        WMTOCO = 3
        WMCATO_MFR = 4
        WMCATO_SAP = 5
        ZWMLAGP = 6
        ZWMHUANL = 7
        ZNIO = 8
    End Enum

    ''' <summary>
    ''' One received document; IDOCInbound chooses the word layout by IDOCTYP and fills the header
    ''' words from Timestamp, DOCNUM and counter.
    ''' </summary>
    Public Structure IDOC
        Public Typ As Integer
        Public IDOCTYP As String
        Public MESTYP As String
        ''' <summary>
        ''' 64-bit, so it takes four words (5..8) of the packed array.
        ''' </summary>
        Public DOCNUM As Long
        Public Timestamp As DateTime
        ''' <summary>
        ''' Copied into word 9 of the packed array, which is a Short.
        ''' </summary>
        Public counter As Integer
        ''' <summary>
        ''' Segments; IDOCInbound takes the segment name from values(1) and the fixed-width data
        ''' from values(4).
        ''' </summary>
        Public Values As List(Of IDOCVALUES)
        Enum IDOCTypen
            ControlRecord
        End Enum
    End Structure

    ''' <summary>
    ''' Used in both directions. Outbound it holds the Typ code for SendIDOC (1 ZWMIDENT, 2 WMTOCO,
    ''' 3 WMCATO_MFR, 4 ZWMHUANL), the field list and the GR/PV that receives the send result;
    ''' inbound it holds one segment.
    ''' </summary>
    Public Structure IDOCVALUES
        Public Typ As Integer
        Public values As List(Of String)
        Public GR As Integer
        Public PV As Integer
        Enum IDOCValues
            SEGMENT
        End Enum
    End Structure

    ''' <summary>
    ''' Filled by DRANETRA_Auftrag and drained by SAPClientHandler; every Enqueue and Dequeue of it
    ''' in this module holds SchreibpufferLock.
    ''' </summary>
    Public Schreibpuffer As New Queue(Of IDOCVALUES)
    Public SchreibpufferLock As New Object

    ''' <summary>
    ''' SAPServerHandler dequeues one IDOC per pass while holding LesepufferLock.
    ''' </summary>
    Public Lesepuffer As New Queue(Of IDOC)
    Public LesepufferLock As New Object

#End Region


#Region "Text"

    Private AnzahlTexte As Integer
    Public glb_Info As String = ""
    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    ''' <summary>
    ''' Text after "/NR=" on the command line.
    ''' </summary>
    Public strKanalNR As String = ""
    ''' <summary>
    ''' /NR value plus one; it is part of every shared-memory name and the only Kopplung value
    ''' LoadVDF registers.
    ''' </summary>
    Public IntKanalNR As Integer = 0
    Public MaxKanäle As Integer = 255

    Public GlobalName_hashtable As New Hashtable '<string,[Zuordungsinformationen]

#End Region

#Region "Haupt Kopplung / Schnittstellen Variablen"
    ''' <summary>
    ''' VDF(MaxGR, MaxPV) has bounds 0..256, so 257 entries per dimension, while LoadVDF reads 256
    ''' PVs per group; Bearbeiten also uses MaxPV as the 256-word length of each text field.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256

#End Region

#Region "Shared Memory"
    ''' <summary>
    ''' Word indices into the status area. Besides these, words 512..767 carry a text from the
    ''' partner and words 768..1023 a text to it.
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
    ''' One map per shared area; StartSM sets name and length before opening it.
    ''' </summary>
    Dim MemoryMap_DRANETRA_Job_Read As ModSharedMemory.MemoryMap
    Dim MemoryMap_DRANETRA_Job_Write As ModSharedMemory.MemoryMap
    Dim MemoryMap_DRANETRA_CB As ModSharedMemory.MemoryMap
    Dim MemoryMap_DRANETRA_Status As ModSharedMemory.MemoryMap
    Dim MemoryMap_DRANETRA_Init As ModSharedMemory.MemoryMap

    ''' <summary>
    ''' True when OpenMemory succeeded; StopSM closes only areas whose flag is set and then clears
    ''' it.
    ''' </summary>
    Dim bMemoryMap_DRANETRA_Job_Read As Boolean
    Dim bMemoryMap_DRANETRA_Job_Write As Boolean
    Dim bMemoryMap_DRANETRA_CB As Boolean
    Dim bMemoryMap_DRANETRA_Status As Boolean
    Dim bMemoryMap_DRANETRA_Init As Boolean
#End Region

    ''' <summary>
    ''' Copied from status word 8 on every pass of Bearbeiten, so the partner decides its value.
    ''' </summary>
    Public DebugMode As Integer = 0
    ''' <summary>
    ''' A nonzero value is written once to status word 9 by Bearbeiten and then reset to 0.
    ''' </summary>
    Public glbFehlercode As Integer = 0

    'Threads
    Dim BearbeitungsThread As Threading.Thread
    ''' <summary>
    ''' The reboot write job in DRANETRA_Auftrag aborts both connection threads and stores new ones
    ''' here.
    ''' </summary>
    Dim SAPClientThread As Threading.Thread
    Dim SAPServerThread As Threading.Thread

    'Lebenszähler und Auftragsverwaltung
    Public LZ_DRANETRA As Integer
    ''' <summary>
    ''' Last value seen in status word 7.
    ''' </summary>
    Public LZ_CALROZO As Integer
    Public lastAuftrag As Auftrag_Structure
    ''' <summary>
    ''' Last value of word 3 in the job read area; any change, up or down, counts as one new job.
    ''' </summary>
    Public m_Masterauftragszähler As Integer
    ''' <summary>
    ''' Watchdog state: second of the minute at the last tick, and the number of ticks without a
    ''' change of the partner counter.
    ''' </summary>
    Private T1_CALROZO As Integer
    Private T2_CALROZO As Integer
    Private sTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' Overwritten field by field by every job; fields DRANETRA_Auftrag does not set keep values
    ''' from earlier jobs.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' Sent padded to 512 characters in status words 768..1023 during the start handshake.
    ''' </summary>
    Dim strDriverName As String = "SAP NCo v1.0"
    ''' <summary>
    ''' Texts waiting for Bearbeiten, which sends one per pass.
    ''' </summary>
    Private Debugmeldungen As New Queue(Of String)

    ''' <summary>
    ''' Trimmed text the partner puts in status words 512..767, read during the start handshake.
    ''' </summary>
    Public StringInfo As String = "INIT"
    ''' <summary>
    ''' Set by the partner's Ending word or by the watchdog; ends the Bearbeiten loop and both
    ''' connection loops.
    ''' </summary>
    Public BeendenFlag As Boolean = False
    ''' <summary>
    ''' True while the reboot write job tears down the connection threads; both their loops end on
    ''' it and the info job "completesapreboot" reports it.
    ''' </summary>
    Public RebootFlag As Boolean = False

    ''' <summary>
    ''' Bound 19 gives 20 elements; the copy from the init area passes VKKInit.Length as its count.
    ''' </summary>
    Public VKKInit(19) As Short '1024Byte Bereich der bei init aus dem Controller Kopiert wird
    ''' <summary>
    ''' VDF_VAR entries waiting for the CB area; Create_CB_Array adds and Bearbeiten removes, both
    ''' under SyncLock on this list.
    ''' </summary>
    Public Aufträge_CallBack As New ArrayList

    ''' <summary>
    ''' Result of ConnectToSAP; set back to False when the client thread ends.
    ''' </summary>
    Public ClientConnected As Boolean = False

    ''' <summary>
    ''' Set after OpenServer and cleared after CloseServer; the reboot job waits on it.
    ''' </summary>
    Public ServerConnected As Boolean = False
    Public ServerState As String = ""
    ''' <summary>
    ''' Reported by the info job "serverstate".
    ''' </summary>
    Public ServerStateInt As Short = 7
    ''' <summary>
    ''' Reported by the info job "inboundcount".
    ''' </summary>
    Public ServerInboundCount As Integer = 0

    ''' <summary>
    ''' Both SAP threads wait on this flag; only DRANETRA_Auftrag clears it.
    ''' </summary>
    Private waitingForUserPW As Boolean = True

    ''' <summary>
    ''' Values from the [connection params client] section of TALLAVEL.ini; SYSNR, ASHOST, GWServ,
    ''' Client, User and PW are also used for the server destination.
    ''' </summary>
    Private Client_Name As String = ""
    Private SYSNR As String = ""
    Private ASHOST As String = ""
    Private GWServ As String = ""
    Private Client As String = ""
    ''' <summary>
    ''' INI values, replaced by the user name and password carried in the first job when those are
    ''' present.
    ''' </summary>
    Private User As String = ""
    Private PW As String = ""
    ''' <summary>
    ''' Used when the client section has no tidstoreimplementation key.
    ''' </summary>
    Private TIDImplementation_Client As Integer = 2
    ''' <summary>
    ''' [tid store] values handed to SetDBConnectionParams.
    ''' </summary>
    Private Server_IP As String = ""
    Private Database_TID As String = ""
    Private User_DB As String = ""
    Private PW_DB As String = ""
    ''' <summary>
    ''' [connection params server] values handed to OpenServer.
    ''' </summary>
    Private Server_Name As String = ""
    Private ASHost_Server As String = ""
    Private SErver_Port As String = ""
    Private Server_ProgrammID As String = ""
    ''' <summary>
    ''' Cast to TIDStore.TIDUnderlyingImplementation when the server opens.
    ''' </summary>
    Private TIDImplementation_Server As Integer = 0

    ''' <summary>
    ''' Each entry is put in front, so the newest line comes first; resString and DRANETRA_DEBUG are
    ''' built the same way.
    ''' </summary>
    Public DEBUG_Infos As String = ""
    Public DRANETRA_DEBUG As String = ""

    ''' <summary>
    ''' Keys "GGG/PPP" of VDF variables on this channel with the matching Datenbereich. True means
    ''' free for the next inbound IDOC, False means holding data the partner has not released yet.
    ''' Zero-padded keys sort like numbers, so "002/010" comes before "010/001" and
    ''' FindFirstFreeVDFVar takes the lowest group, then the lowest PV.
    ''' </summary>
    Public WMTORD_VDFAddress As New SortedList(Of String, Boolean)(200, StringComparer.CurrentCultureIgnoreCase)
    Public WMCATO_VDFAddress As New SortedList(Of String, Boolean)(200, StringComparer.CurrentCultureIgnoreCase)
    Public ZWMLAGP_VDFAddress As New SortedList(Of String, Boolean)(200, StringComparer.CurrentCultureIgnoreCase)
    Public ZNIO_VDFAddress As New SortedList(Of String, Boolean)(200, StringComparer.CurrentCultureIgnoreCase)

    ''' <summary>
    ''' Indexed VDF(GR, PV) and filled by LoadVDF.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct

    Public RAWIDOC As String = ""
    Public resString As String = ""

    ''' <summary>
    ''' A text arriving while 1024 are already waiting is dropped; Bearbeiten removes one per pass.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        If Debugmeldungen.Count < 1024 Then

            Debugmeldungen.Enqueue(Instring)

        End If
    End Sub


    ''' <summary>
    ''' The names carry IntKanalNR, so each channel gets its own five areas; /NR=3 opens
    ''' "DRANETRA_JOB_R_4". Names and sizes must match those used on the control system side.
    ''' </summary>
    Public Sub StartSM()
        'Startet die Speicherbereiche für Shared Memory
        '********************************************************
        '*            Erzeugen/Öffnen des Shared Speichers      *
        '********************************************************

        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        ' Bearbeiten treats these lengths as bytes: it reads the 2048-byte status area as 1024
        ' words and a 4096-byte job area as 2048 words.
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 4096
        ' The result is kept so StopSM closes only the areas that opened.
        bMemoryMap_DRANETRA_Job_Read = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Read)

        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Write = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Job_Write)

        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        ' Twice the size of a job area; Bearbeiten builds its callback telegram as MemoryLength \
        ' 2 = 4096 words.
        MemoryMap_DRANETRA_CB.MemoryLength = 8192
        bMemoryMap_DRANETRA_CB = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_CB)

        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 2048
        bMemoryMap_DRANETRA_Status = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Status)

        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        ' Init area, copied into VKKInit during the start handshake.
        MemoryMap_DRANETRA_Init.MemoryLength = 1024
        bMemoryMap_DRANETRA_Init = ModSharedMemory.OpenMemory(MemoryMap_DRANETRA_Init)
    End Sub

    ''' <summary>
    ''' Clears the status words first, then closes every open area and resets its flag; Bearbeiten
    ''' calls it after its loop ends.
    ''' </summary>
    Public Sub StopSM()
        ' Schließt die Shared Memory Puffer für die Kommunikation

        '******************** Speicher schließen **********************

        If bMemoryMap_DRANETRA_Status = True Then
            ' Static keeps the array between calls; elements 5..10 are never set and stay 0, so
            ' all 11 words written are zero and the partner sees Starting through Fehlercode
            ' cleared.
            Static DRANETRA_Status(10) As Short
            DRANETRA_Status(0) = 0
            DRANETRA_Status(1) = 0
            DRANETRA_Status(2) = 0
            DRANETRA_Status(3) = 0
            DRANETRA_Status(4) = 0
            ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)
            ModSharedMemory.CloseMemory(MemoryMap_DRANETRA_Status)
            bMemoryMap_DRANETRA_Status = False
        End If

        ' Each closed area gets its flag set to False, so a second call closes nothing twice.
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
    ''' Runs on the starting thread and returns right after starting the three worker threads; the
    ''' program then lives on in those threads.
    ''' </summary>
    Public Sub Main() ' Hauptprogramm
        Dim commandLine As String

        commandLine = Environment.CommandLine

        Dim Position_start As Integer = 0
        ' When run under a hosting process the program name ends in ".vshost.exe". InStr gives the
        ' 1-based position P of its dot, the name ends at P + 10, and Left keeps P + 11
        ' characters, one more, which is the closing quote of a quoted path.
        Position_start = InStr(1, commandLine.ToLower, ".vshost.exe")

        If Position_start > 0 Then

            Dim Prog As String

            Prog = Microsoft.VisualBasic.Left(commandLine, Position_start + 11)

            commandLine = Microsoft.VisualBasic.Right(commandLine, commandLine.Length - Prog.Length)

        End If

        ' Same cut for ".exe": with P at the dot, Left keeps P + 4 characters, so a quoted program
        ' path followed by " C:\proj /NR=3" leaves " C:\proj /NR=3".
        Position_start = InStr(1, commandLine.ToLower, ".exe")

        If Position_start > 0 Then

            Dim Prog As String

            Prog = Microsoft.VisualBasic.Left(commandLine, Position_start + 4)

            commandLine = Microsoft.VisualBasic.Right(commandLine, commandLine.Length - Prog.Length)


        End If

        'Kanalnummer herrausfiltern

        If InStr(1, commandLine, "/NR=") > 0 Then
            ' Everything before "/NR=" is the project path, trimmed.
            strProjektPfad = Microsoft.VisualBasic.Left(commandLine, InStr(1, commandLine, "/NR=") - 1).Trim
            ' Right takes Length - P - 3 characters, P being the 1-based position of "/". For "
            ' C:\proj /NR=3" (length 14, P 10) that is one character, "3", so IntKanalNR becomes
            ' 4. A non-numeric value makes CInt throw out of Main before any thread starts;
            ' without "/NR=" the path stays empty and both files are looked for in the current
            ' directory.
            strKanalNR = Microsoft.VisualBasic.Right(commandLine, commandLine.Length - InStr(1, commandLine, "/NR=") - 3)
            IntKanalNR = CInt(strKanalNR) + 1
        End If

        strProjektDotNetPfad = strProjektPfad

        ' Must run after IntKanalNR is set, since LoadVDF registers only variables whose Kopplung
        ' equals it. Its result is not checked; without VDF.bin the address lists stay empty and
        ' every inbound IDOC is logged as having no free variable.
        LoadVDF(IO.Path.Combine(strProjektDotNetPfad, "VDF.bin"))

        Dim Path As String
        Path = IO.Path.Combine(strProjektDotNetPfad, "TALLAVEL.ini")

        DEBUG_Infos = "read ini -> " & Path & vbCrLf & DEBUG_Infos
        ' A failed read is only logged; the threads start with the default settings.
        If LoadINI(Path) = False Then
            DEBUG_Infos = "Can't read INI: " & Path & vbCrLf & DEBUG_Infos
            resString = "Can't read INI: " & Path & vbCrLf & resString
        End If

        ' Bearbeiten opens the shared memory on its own thread; the two connection threads start
        ' now but wait until the first job clears waitingForUserPW.
        BearbeitungsThread = New Threading.Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()

        SAPClientThread = New Threading.Thread(AddressOf SAPClientHandler)
        SAPClientThread.Start()

        SAPServerThread = New Threading.Thread(AddressOf SAPServerHandler)
        SAPServerThread.Start()

    End Sub

    ''' <summary>
    ''' Returns False when the file is missing or any step throws, and settings read before a throw
    ''' stay set. Sections start at "[" and lines end at CRLF; each recognised line has the form
    ''' "key: value".
    ''' </summary>
    Function LoadINI(ByVal Filename As String) As Boolean
        Try
            Dim INIText As String = ""

            If System.IO.File.Exists(Filename) Then

                Using sr As StreamReader = New StreamReader(Filename)
                    INIText = sr.ReadToEnd()
                End Using

                If INIText.Length > 0 Then
                    ' Splitting at "[" leaves each section name with its trailing "]" at the start
                    ' of a piece; text before the first "[" becomes a piece whose first line
                    ' matches no section.
                    Dim lines As String() = INIText.Split(New String() {"["}, StringSplitOptions.RemoveEmptyEntries)

                    For i As Integer = 0 To lines.Length - 1 'Jede Section hat als Start "[" deshalb splitten
                        ' Lines are split only at CRLF, so a file with bare LF line ends gives one
                        ' long line per section and no key matches.
                        Dim Sections As String() = lines(i).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

                        If Sections.Length > 0 Then
                            ' Section names compare in lower case after removing "]"; unknown
                            ' sections are skipped.
                            Select Case Sections(0).Replace("]", "").ToLower
                                Case "connection params client"
                                    DEBUG_Infos = "read connection params client" & vbCrLf & DEBUG_Infos
                                    For a As Integer = 1 To Sections.Length - 1
                                        ' Only Token(1) is used, so a value with its own colon
                                        ' keeps just the part before it: "gwserv: a:b" gives "a".
                                        ' Keys are lower-cased but not trimmed, so "user : x" does
                                        ' not match. A recognised key with no value makes Token(1)
                                        ' throw, ending the read with False.
                                        Dim Token() As String = Sections(a).Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                                        Select Case Token(0).ToLower
                                            Case "name"
                                                Client_Name = Token(1).Trim
                                                DEBUG_Infos = "name: " & Client_Name & vbCrLf & DEBUG_Infos
                                            Case "sysnr"
                                                SYSNR = Token(1).Trim
                                                DEBUG_Infos = "sysnr: " & SYSNR & vbCrLf & DEBUG_Infos
                                            Case "ashost"
                                                ASHOST = Token(1).Trim
                                                DEBUG_Infos = "ashost: " & ASHOST & vbCrLf & DEBUG_Infos
                                            Case "gwserv"
                                                GWServ = Token(1).Trim
                                                DEBUG_Infos = "gwserv: " & GWServ & vbCrLf & DEBUG_Infos
                                            Case "client"
                                                Client = Token(1).Trim
                                                DEBUG_Infos = "client: " & Client & vbCrLf & DEBUG_Infos
                                            Case "user"
                                                User = Token(1).Trim
                                                DEBUG_Infos = "user: " & User & vbCrLf & DEBUG_Infos
                                            Case "password"
                                                PW = Token(1).Trim
                                                ' The password is logged only as stars.
                                                DEBUG_Infos = "pw: ****" & vbCrLf & DEBUG_Infos
                                            Case "tidstoreimplementation"
                                                ' CInt throws on a non-numeric value, which ends the
                                                ' read with False.
                                                TIDImplementation_Client = CInt(Token(1).Trim)
                                                DEBUG_Infos = "Tid: " & TIDImplementation_Client & vbCrLf & DEBUG_Infos
                                        End Select
                                    Next

                                Case "connection params server"
                                    ' Server settings are logged to resString, client settings to
                                    ' DEBUG_Infos.
                                    resString = "connection params server" & vbCrLf & resString
                                    For a As Integer = 1 To Sections.Length - 1
                                        Dim Token() As String = Sections(a).Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                                        Select Case Token(0).ToLower
                                            Case "name"
                                                Server_Name = Token(1).Trim
                                                resString = "name: " & Server_Name & vbCrLf & resString
                                            Case "gwhost"
                                                ASHost_Server = Token(1).Trim
                                                resString = "gwhost: " & ASHost_Server & vbCrLf & resString
                                            Case "rfcport"
                                                SErver_Port = Token(1).Trim
                                                resString = "port: " & SErver_Port & vbCrLf & resString
                                            Case "programmid"
                                                Server_ProgrammID = Token(1).Trim
                                                resString = "ID: " & Server_ProgrammID & vbCrLf & resString
                                            Case "tidstoreimplementation"
                                                TIDImplementation_Server = CInt(Token(1).Trim)
                                                resString = "tid: " & TIDImplementation_Server & vbCrLf & resString
                                        End Select
                                    Next

                                ' Database settings for the TID store; "implementation" and
                                ' "txtpath" are recognised but set nothing.
                                Case "tid store"
                                    For a As Integer = 1 To Sections.Length - 1
                                        Dim Token() As String = Sections(a).Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                                        Select Case Token(0).ToLower
                                            Case "implementation"
                                            Case "dbserver"
                                                Server_IP = Token(1).Trim
                                            Case "dbdatabase"
                                                Database_TID = Token(1).Trim
                                            Case "dbuser"
                                                User_DB = Token(1).Trim
                                            Case "dbpw"
                                                PW_DB = Token(1).Trim
                                            Case "txtpath"
                                        End Select
                                    Next

                            End Select


                        End If

                    Next

                End If
                ' Also True for an empty file or one with no known section.
                Return True

            Else
                Return False

            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads VDF.bin into VDF(GR, PV), sets Wert to Vorgabe and registers this channel's variables
    ''' in the four inbound address lists. Returns False when the file is missing or cannot be read;
    ''' single variables that fail are logged as EX99 and skipped.
    ''' </summary>
    Function LoadVDF(ByVal FilenameB As String) As Boolean
        Dim Index As Short
        Dim index2 As Short
        Dim PVOffset As Integer
        Dim Filelength As Integer
        Dim ByteArray() As Byte
        Dim GrMax As Short = 8

        Try
            If System.IO.File.Exists(FilenameB) Then


                Dim Filename As String = FilenameB
                Dim Datei As New FileStream(Filename, FileMode.Open, FileAccess.Read)

                ReDim ByteArray(2)

                Filelength = Datei.Length

                ' Each group takes a block of 15 * 256 = 3840 bytes. "/" divides as Double and
                ' CShort rounds to the nearest whole number: 30720 bytes give 8 groups, 32000 give
                ' 8.33 and so 8, 34000 give 8.85 and so 9.
                GrMax = CShort(Filelength / (256 * 15))


                ' ReDim(Filelength) gives Filelength + 1 elements, one more than the file holds.
                ReDim ByteArray(Filelength)
                Datei.Read(ByteArray, 0, Filelength)
                Datei.Close()

                For Index = 0 To (GrMax - 1)

                    ' Start of the group's block: group 2 starts at byte 7680, so PV 5's Kopplung
                    ' byte sits at 7680 + 256 + 5 = 7941.
                    PVOffset = (Index * 15 * 256)

                    index2 = 0
                    While index2 <= (MaxPV - 1)
                        Try
                            ' Byte offsets within a block for PV p: type at p, Kopplung at 256 +
                            ' p, station at 512 + p, DatenBereich low byte at 768 + p and high
                            ' byte at 2817 + 2p, Offset as two bytes at 1024 + 2p, Anzahl at 1536
                            ' + p, Modus at 1792 + p, Intervall at 2048 + p, Vorgabe as two bytes
                            ' at 2304 + 2p. A PV whose bytes lie past the end of the array throws
                            ' here and keeps the fields set before the failing read.
                            With VDF(Index, index2)


                                .PV = index2
                                .GR = Index
                                .VariablenTyp = ByteArray(index2 + PVOffset)
                                .Kopplung = ByteArray(index2 + 256 + PVOffset)
                                .StationsNR = ByteArray(index2 + 512 + PVOffset)
                                'Datenbereich
                                .DatenBereich = B2I(ByteArray(index2 + 768 + PVOffset), ByteArray(((index2 * 2) + 2816 + PVOffset + 1)))
                                'Offset

                                .Offset = B2I(ByteArray(((index2 * 2) + 1024 + PVOffset)), ByteArray(((index2 * 2) + 1024 + PVOffset + 1)))
                                'Anzahl Datenelemente
                                .Anzahl = ByteArray(index2 + 1024 + 512 + PVOffset)
                                'Modus
                                .Modus = ByteArray(index2 + 1792 + PVOffset)
                                'Intervall
                                .Intervall = ByteArray(index2 + 2048 + PVOffset)
                                'Vorgabe
                                .Vorgabe = B2I(ByteArray(((index2 * 2) + 2304 + PVOffset)), ByteArray(((index2 * 2) + 1 + 2304 + PVOffset)))
                                ' The online value starts at the default from the file.
                                .Wert = .Vorgabe 'set Online value to default

                                ' Only variables coupled to this channel are registered; with
                                ' /NR=3 that is Kopplung 4. Variables with an outbound or any
                                ' other code are loaded but not listed.
                                If .Kopplung = IntKanalNR Then
                                    Select Case .DatenBereich
                                        Case IDOC_Datenbereich.WMTORD
                                            ' Key is group and PV as three digits each, so group
                                            ' 3, PV 17 gives "003/017", entered as True, i.e.
                                            ' free. Add throws on an existing key, so the check
                                            ' keeps a second load from failing on keys already
                                            ' present.
                                            If WMTORD_VDFAddress.ContainsKey(Index.ToString("D3") & "/" & index2.ToString("D3")) = False Then
                                                SyncLock WMTORD_VDFAddress
                                                    WMTORD_VDFAddress.Add(Index.ToString("D3") & "/" & index2.ToString("D3"), True)
                                                    DRANETRA_DEBUG = "ADD WMTORD " & Index.ToString("D3") & "/" & index2.ToString("D3") & vbCrLf & DRANETRA_DEBUG
                                                End SyncLock
                                            End If


                                        Case IDOC_Datenbereich.WMCATO_SAP
                                            If WMCATO_VDFAddress.ContainsKey(Index.ToString("D3") & "/" & index2.ToString("D3")) = False Then
                                                SyncLock WMTORD_VDFAddress
                                                    WMCATO_VDFAddress.Add(Index.ToString("D3") & "/" & index2.ToString("D3"), True)
                                                    DRANETRA_DEBUG = "ADD WMCATO " & Index.ToString("D3") & "/" & index2.ToString("D3") & vbCrLf & DRANETRA_DEBUG
                                                End SyncLock
                                            End If


                                        Case IDOC_Datenbereich.ZWMLAGP
                                            If ZWMLAGP_VDFAddress.ContainsKey(Index.ToString("D3") & "/" & index2.ToString("D3")) = False Then
                                                SyncLock ZWMLAGP_VDFAddress
                                                    ZWMLAGP_VDFAddress.Add(Index.ToString("D3") & "/" & index2.ToString("D3"), True)
                                                    DRANETRA_DEBUG = "ADD ZWMLAGP " & Index.ToString("D3") & "/" & index2.ToString("D3") & vbCrLf & DRANETRA_DEBUG
                                                End SyncLock
                                            End If


                                        Case IDOC_Datenbereich.ZNIO
                                            If ZNIO_VDFAddress.ContainsKey(Index.ToString("D3") & "/" & index2.ToString("D3")) = False Then
                                                SyncLock ZNIO_VDFAddress
                                                    ZNIO_VDFAddress.Add(Index.ToString("D3") & "/" & index2.ToString("D3"), True)
                                                    DRANETRA_DEBUG = "ADD ZNIO " & Index.ToString("D3") & "/" & index2.ToString("D3") & vbCrLf & DRANETRA_DEBUG
                                                End SyncLock
                                            End If

                                    End Select
                                End If

                            End With
                        Catch ex As Exception
                            ' The error is logged and the loop goes on with the next PV.
                            resString = "EX99: " & ex.ToString & vbCrLf & resString
                        End Try
                        index2 = index2 + 1


                    End While
                Next
                ' True even when single PVs failed.
                Return True
            Else
                Return False

            End If
        Catch ex As Exception
            ' Reached when the file cannot be opened or read.
            resString = "EX98: " & ex.ToString & vbCrLf & resString
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a Short from two bytes, Byte1 low and Byte2 high: B2I(&amp;H34, &amp;H12) is
    ''' &amp;H1234 = 4660, and B2I(0, &amp;HFF) is -256. ToInt16 reads only the first two bytes, so
    ''' the third zero has no effect.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Return BitConverter.ToInt16(New Byte() {Byte1, Byte2, 0}, 0)
    End Function


    ''' <summary>
    ''' XORs every UTF-16 code unit with the same key, so a second call returns the original text:
    ''' 'A' (&amp;H41) becomes &amp;HC0, and &amp;HC0 becomes &amp;H41 again. An empty string gives
    ''' an empty string. DRANETRA_Auftrag applies it to the password part of the first job's topic
    ''' name.
    ''' </summary>
    Function XOREncryptDecrypt(s As String) As String
        Dim key As Integer = &H81
        Dim cArray As System.Text.StringBuilder
        Dim c As Char
        cArray = New System.Text.StringBuilder(s)
        Dim sb As New Text.StringBuilder(s.Length)

        For i As Integer = 0 To s.Length - 1
            c = cArray(i)
            c = ChrW(AscW(c) Xor key)
            sb.Append(c)
        Next
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Main loop of the worker thread. Each pass reads the status area, handles ending, debug text,
    ''' the start handshake, life counters, watchdog, error code and callbacks, writes the status
    ''' area back when something changed, then reads the job area and runs any new job. It ends when
    ''' BeendenFlag is set and then closes the shared memory.
    ''' </summary>
    Sub Bearbeiten() 'Haupt Bearbeitungs Schleife
        Dim Ticks As Integer
        Dim Antwort As Boolean 'wenn TRUE dann Antwort vorhanden

        ' Second of the minute; the life counter steps each time this changes.
        Ticks = Second(Now)
        ' 1024 words for the 2048-byte status area and 2048 words for the 4096-byte job read area.
        Dim DRANETRA_Status(1023) As Short
        Dim CALROZO_Status(2047) As Short

        ' Opened on this thread, so the areas exist before the loop reads them.
        StartSM()


        '********************************************************
        '*            Haupt Bearbeitungs Schleife               *
        '********************************************************

        While BeendenFlag = False
            Antwort = False 'setzen antwort auf Flase wenn es nichts zu antworten gibt

            '************* Auftrag von CALROZO Lesen ********************

            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)

            ' Any nonzero Ending word ends the loop after the current pass.
            If DRANETRA_Status(SM_DRANETRA_Status.Ending) <> 0 Then
                LZ_DRANETRA = -1
                BeendenFlag = True

            End If

            ' The partner sets this word; the value here is replaced on every pass.
            DebugMode = DRANETRA_Status(SM_DRANETRA_Status.DebugMode)

            ' One message per pass; a text longer than 512 characters is cut, since 256 words
            ' carry two characters each.
            If Debugmeldungen.Count > 0 Then
                Dim Index As Integer = 768

                Dim Myt As String = Debugmeldungen.Dequeue.PadRight(512)
                Dim i As Integer

                Dim byte1 As Byte
                Dim byte2 As Byte
                Dim Integer16 As Short

                i = 0

                While i <= (MaxPV - 1)

                    byte1 = Asc(Mid(Myt, (i * 2) + 1, 1))
                    byte2 = Asc(Mid(Myt, (i * 2) + 2, 1))
                    ' Each word carries two characters with the first in the high byte: "AB" gives
                    ' &H41 and &H42 and so &H4142 = 16706.
                    Integer16 = Val("&H" & Microsoft.VisualBasic.Right("00" & Hex(byte1), 2) & Microsoft.VisualBasic.Right("00" & Hex(byte2), 2))
                    DRANETRA_Status(Index + i) = Integer16

                    i = i + 1

                End While


                ' 2 marks debug text in words 768..1023, where the start handshake uses 1 for the
                ' driver name.
                DRANETRA_Status(SM_DRANETRA_Status.StringInfo) = 2
                Antwort = True
            End If

            ' Start handshake: the partner sets Starting to 1; this clears it, reads the partner's
            ' text, answers with the driver name and copies the init area.
            If DRANETRA_Status(SM_DRANETRA_Status.Starting) = 1 Then
                DRANETRA_Status(SM_DRANETRA_Status.Starting) = 0

                Dim M_Txt As String = ""
                Dim ByteArray(2) As Byte
                Dim Index As Integer = 512
                Dim i As Integer = 0
                Dim Asc1 As Char
                Dim Asc2 As Char

                Do
                    ' Partner text comes low byte first: word &H4241 gives bytes &H41, &H42 and so
                    ' "AB", the opposite order to the text sent back. Zero bytes become spaces,
                    ' which Trim then removes at both ends.
                    ByteArray = System.BitConverter.GetBytes(DRANETRA_Status(Index + i))
                    Asc1 = Chr(ByteArray(0)) : If ByteArray(0) = 0 Then Asc1 = " "
                    Asc2 = Chr(ByteArray(1)) : If ByteArray(1) = 0 Then Asc2 = " "

                    If Asc1 <> Nothing Then M_Txt &= Asc1
                    If Asc2 <> Nothing Then M_Txt &= Asc2
                    i = i + 1
                Loop While i <= (MaxPV - 1)

                StringInfo = M_Txt.Trim


                Index = 768
                Dim Myt As String = strDriverName.PadRight(512)


                i = 0

                Dim byte1 As Byte
                Dim byte2 As Byte
                Dim Integer16 As Short

                While i <= (MaxPV - 1)

                    byte1 = Asc(Mid(Myt, (i * 2) + 1, 1))
                    byte2 = Asc(Mid(Myt, (i * 2) + 2, 1))
                    Integer16 = Val("&H" & Microsoft.VisualBasic.Right("00" & Hex(byte1), 2) & Microsoft.VisualBasic.Right("00" & Hex(byte2), 2))
                    DRANETRA_Status(Index + i) = Integer16

                    i = i + 1

                End While


                DRANETRA_Status(SM_DRANETRA_Status.StringInfo) = 1
                Antwort = True
                ' Copied once per handshake.
                ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Init, VKKInit, 0, VKKInit.Length)


            End If

            'Sekunden zählen

            If Ticks <> Second(Now) Then
                Ticks = Second(Now)
                LZ_DRANETRA = LZ_DRANETRA + 1
                ' The status word is a Short, so the counter goes 32766, 32767, then 1.
                If LZ_DRANETRA > 32767 Then LZ_DRANETRA = 1
                DRANETRA_Status(SM_DRANETRA_Status.Lebenscounter_DRANETRA) = LZ_DRANETRA
                Antwort = True
            End If

            'Kontrolle der eigenen lebenszeit
            If LZ_CALROZO <> DRANETRA_Status(SM_DRANETRA_Status.Lebenscounter_CALROZO) Then
                'solange sich CALROZO  bewegt ist alles in Ordnung
                LZ_CALROZO = DRANETRA_Status(SM_DRANETRA_Status.Lebenscounter_CALROZO)
                ' Any movement of the partner counter resets the watchdog.
                T1_CALROZO = Second(Now)
                T2_CALROZO = 0
            Else
                ' Watchdog: while the control system's counter stays unchanged, each change of the
                ' wall-clock second adds 1 to T2_CALROZO, and at 11 the loop ends. Example: if the
                ' counter stops at 12:00:00.3, the exit follows at about 12:00:11.
                If T1_CALROZO <> Second(Now) Then 'Abfragen ob sich die Zeit geändert hat
                    T1_CALROZO = Second(Now)
                    T2_CALROZO = T2_CALROZO + 1
                    If T2_CALROZO > 10 Then BeendenFlag = True  'Beenden des Programms
                End If
            End If

            '**************** Fehlercode Zurückschreiben Schnittstelle DRANETRA->CALROZO *****************
            If glbFehlercode <> 0 Then
                ' Written once and reset, so a later code goes out only when glbFehlercode is set
                ' again.
                DRANETRA_Status(SM_DRANETRA_Status.Fehlercode) = glbFehlercode
                glbFehlercode = 0
                Antwort = True
            End If


            SyncLock Aufträge_CallBack
                If Aufträge_CallBack.Count > 0 Then
                    ' A batch goes out only when the partner has reset the CallBack word to 0
                    ' after taking the previous one.
                    If DRANETRA_Status(SM_DRANETRA_Status.CallBack) = 0 Then 'schaue nach ob der Shared Memory Bereich leer ist
                        ' 8192 bytes give 4096 words. Word 0 is the length, so all entries
                        ' together may use at most 4095 words. Each entry takes 4 + Anzahl words.
                        ' Six WMTORD entries of 624 words (3744) fit; a seventh waits for the next
                        ' batch.
                        Dim CB_MasterTelegramm(MemoryMap_DRANETRA_CB.MemoryLength \ 2 - 1) As Short
                        Dim CB_TeleIndex As Integer = 0
                        Dim CB_Telegramm As Integer = 0
                        Dim Auftrag As Mod_DRANETRA.VDF_VAR
                        Dim Index As Integer
                        For Each Auftrag In Aufträge_CallBack
                            ' The header is GR, PV, Anzahl and Offset, then Anzahl data words; the
                            ' first entry that does not fit ends the batch.
                            If CB_TeleIndex + 4 + Auftrag.Anzahl > CB_MasterTelegramm.Length - 1 Then Exit For
                            CB_TeleIndex = CB_TeleIndex + 1
                            CB_MasterTelegramm(CB_TeleIndex) = Auftrag.GR
                            CB_TeleIndex = CB_TeleIndex + 1
                            CB_MasterTelegramm(CB_TeleIndex) = Auftrag.PV
                            CB_TeleIndex = CB_TeleIndex + 1
                            CB_MasterTelegramm(CB_TeleIndex) = Auftrag.Anzahl
                            CB_TeleIndex = CB_TeleIndex + 1
                            CB_MasterTelegramm(CB_TeleIndex) = Auftrag.Offset
                            For Index = 0 To Auftrag.Anzahl - 1
                                CB_TeleIndex = CB_TeleIndex + 1
                                ' A Dim without initialiser inside a loop keeps its value between
                                ' passes in VB, so a word beyond the end of Array repeats the last
                                ' value assigned, which may come from an earlier entry, or is 0 if
                                ' none was assigned in this call.
                                Dim value As Short
                                If Auftrag.Array IsNot Nothing Then
                                    If Index < Auftrag.Array.Length Then
                                        value = Auftrag.Array(Index)
                                    End If
                                End If
                                CB_MasterTelegramm(CB_TeleIndex) = value
                            Next
                            CB_Telegramm = CB_Telegramm + 1
                        Next
                        ' Word 0 counts the words used, itself included: one ZNIO entry of 20 data
                        ' words fills words 1..24, so word 0 is 25.
                        CB_MasterTelegramm(0) = CB_TeleIndex + 1 ' Länge bestimmen
                        DRANETRA_Status(SM_DRANETRA_Status.CallBack) = CB_Telegramm 'Anzahl der Antwort Telegramme nach unten Schreiben
                        ' Math.Max removes at least one entry: when the first entry alone does not
                        ' fit, nothing is sent, the CallBack word stays 0 and that entry is
                        ' removed.
                        Aufträge_CallBack.RemoveRange(0, Math.Max(CB_Telegramm, 1)) 'lösche die Aufträge Liste
                        Antwort = True
                        ' The telegram is copied to the CB area before the status write below
                        ' makes the CallBack count visible, so the control system never sees a new
                        ' count together with the previous batch. The lock is held from the first
                        ' read until the sent entries are removed, so an entry added by another
                        ' thread cannot be removed without being sent.
                        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_CB, CB_MasterTelegramm, 0, CB_MasterTelegramm.Length)    'Kopieren nach unten in den Shared Memory
                    End If
                End If
            End SyncLock
            '******************* Shared Memory neu Schreiben wenn sich die daten geändert haben *******
            If Antwort = True Then 'Antwort ist True wenn sich Daten im Shared Memory geändert haben
                ' DRANETRA_Status is written back in one piece, and only when Antwort is True. Any
                ' block above that changes a word must also set Antwort, or the next read at the
                ' top of the loop overwrites the change.
                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)
            End If

            '********** Befehle aus Lese Shared Memory holen *****
            ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Job_Read, CALROZO_Status, 0, CALROZO_Status.Length)

            ' Only a change is seen; if the partner advances the counter twice between two passes,
            ' only the later telegram is read.
            If m_Masterauftragszähler <> CALROZO_Status(3) Then 'Masterauftragszähler vergleichen und neunen Auftrag identifizieren
                m_Masterauftragszähler = CALROZO_Status(3)
                Dim M_Txt As String
                Dim sGlobalName As String
                ' The job handler gets words 0..299 of the read area.
                Dim CALROZO_Telegramm(299) As Short
                Dim Meldung As String = ""

                Dim ByteArray(2) As Byte
                Dim Index As Integer
                Dim Asc1 As Char
                Dim Asc2 As Char

                'Topic Name

                Index = 1024

                ' Three text fields of 256 words each, two characters per word with the low byte
                ' first: words 1024..1279 give the server name, 1280..1535 the topic name,
                ' 1536..1791 the global name.
                Meldung = ""
                For i As Integer = 0 To 255

                    ByteArray = System.BitConverter.GetBytes(CALROZO_Status(Index + i))
                    Asc1 = Chr(ByteArray(0)) : If ByteArray(0) = 0 Then Asc1 = " "
                    Asc2 = Chr(ByteArray(1)) : If ByteArray(1) = 0 Then Asc2 = " "

                    If Asc1 <> Nothing Then Meldung = Meldung & Asc1
                    If Asc2 <> Nothing Then Meldung = Meldung & Asc2

                Next

                M_Txt = Meldung.Trim

                'Topic Nach Kernained Kanalnummer

                Index = 1280
                Meldung = ""
                For i As Integer = 0 To 255

                    ByteArray = System.BitConverter.GetBytes(CALROZO_Status(Index + i))
                    Asc1 = Chr(ByteArray(0)) : If ByteArray(0) = 0 Then Asc1 = " "
                    Asc2 = Chr(ByteArray(1)) : If ByteArray(1) = 0 Then Asc2 = " "

                    If Asc1 <> Nothing Then Meldung = Meldung & Asc1
                    If Asc2 <> Nothing Then Meldung = Meldung & Asc2

                Next

                ' On the first job this text may carry the login fields that DRANETRA_Auftrag
                ' splits off.
                sTopicName = Meldung.Trim

                'Global name

                Index = 1536
                Meldung = ""
                For i As Integer = 0 To 255

                    ByteArray = System.BitConverter.GetBytes(CALROZO_Status(Index + i))
                    Asc1 = Chr(ByteArray(0)) : If ByteArray(0) = 0 Then Asc1 = " "
                    Asc2 = Chr(ByteArray(1)) : If ByteArray(1) = 0 Then Asc2 = " "

                    If Asc1 <> Nothing Then Meldung = Meldung & Asc1
                    If Asc2 <> Nothing Then Meldung = Meldung & Asc2

                Next

                sGlobalName = Meldung.Trim


                'Datensatz kopieren
                Array.Copy(CALROZO_Status, 0, CALROZO_Telegramm, 0, 300)

                ' Runs synchronously on this thread. While a job is handled, including the SAP
                ' restart wait in DRANETRA_Auftrag, no status words, life counters or callbacks are
                ' processed. Only the first 300 words are passed; the strings travel as separate
                ' arguments.
                DRANETRA_Auftrag(m_Masterauftragszähler, CALROZO_Telegramm, M_Txt, sTopicName, sGlobalName) 'Kopiere auftag nach oben
            End If

            ' Sets the polling rate to roughly 100 passes a second.
            Sleep(10)
        End While

        ' Reached after BeendenFlag; clears the status words and closes the areas.
        StopSM()
    End Sub

    ''' <summary>
    ''' Lets the next callback batch go out by resetting the CallBack word. Reads words 0..100, sets
    ''' word 3 to 0 and writes the same 101 words back; the rest of the status area is not touched.
    ''' </summary>
    Public Sub ClearCB() 'löschen CallBack Status
        Dim DRANETRA_Status(100) As Short

        'Serverausgänge
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)
        DRANETRA_Status(SM_DRANETRA_Status.CallBack) = 0

        ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)
    End Sub

    ''' <summary>
    ''' Returns the CallBack word: the number of entries in the batch the partner has not taken yet,
    ''' 0 when none is waiting.
    ''' </summary>
    Public Function ReadCB() As Integer 'Auslesen Callback Variable 
        Dim DRANETRA_Status(10) As Short

        'Serverausgänge
        ModSharedMemory.CopyFromMemory(MemoryMap_DRANETRA_Status, DRANETRA_Status, 0, DRANETRA_Status.Length)

        Return DRANETRA_Status(SM_DRANETRA_Status.CallBack)
    End Function

    ''' <summary>
    ''' Decodes one job telegram and answers it in place in iVKKDat, which is then copied to the job
    ''' write area with word 7 set to the job number and word 8 to an error code. Info jobs (type 2)
    ''' return a value in word 30; write jobs (type 3) use word 30 as the value written. Other types
    ''' get no answer.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        'Eingang
        'Sub mit übergabe des Befehls aus dem Array InVKKDat
        Try
            'Auftrag aus Array herrausholen

            gAuftrag.AuftragNR = AuftragNR
            ' Telegram words: 1 type, 13 GR, 14 PV, 15 type code, 22 station, 23 Datenbereich, 24
            ' offset, 25 count, 26 mode, 27 interval, 28 array index, 30 value, and text data from
            ' word 40.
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


            DRANETRA_DEBUG = gAuftrag.GR & "/" & gAuftrag.PV & ":" & gAuftrag.AuftragNR & " " & gAuftrag.Auftragstyp & " " & gAuftrag.ArrayIndex & vbCrLf & DRANETRA_DEBUG

            ' Once the flag is cleared below, later jobs skip this block.
            If waitingForUserPW Then
                Try
                    Dim mUser As String = ""
                    Dim mPW As String = ""

                    ' The topic name carries fields split by Chr(255): part 1 is the user name and
                    ' part 2 the password after XOREncryptDecrypt. "T" & Chr(255) & "u" & Chr(255)
                    ' & p gives three parts with user "u". Empty parts keep the INI values.
                    If InStr(1, sTopicName, Chr(255)) > 0 Then
                        Dim pwStr() As String
                        pwStr = Split(sTopicName, Chr(255))
                        If pwStr.Length > 2 Then
                            mUser = pwStr(1)
                            mPW = XOREncryptDecrypt(pwStr(2))
                        End If
                    End If
                    If mUser.Length > 0 Then User = mUser
                    If mPW.Length > 0 Then PW = mPW
                    ' Cleared even when no login fields were found, so both connection threads
                    ' then start with the INI values.
                    waitingForUserPW = False
                Catch ex As Exception

                End Try
            End If


            Select Case gAuftrag.Auftragstyp
                Case 2 'INFO
                    ' An unknown name sets word 25 to 0 and leaves word 30 as sent.
                    Select Case gAuftrag.GlobalName.ToLower
                        Case "serverstate"
                            iVKKDat(30) = Mod_DRANETRA.ServerStateInt
                        Case "inboundcount"
                            iVKKDat(30) = Mod_DRANETRA.ServerInboundCount
                        Case "showdebugwindow"
                            ' Reports 1 when Form1.allowVisible is True, else 0.
                            If Form1.allowVisible Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "completesapreboot"
                            ' RebootFlag is True only while the reboot write job below is running.
                            If RebootFlag Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case Else
                            iVKKDat(25) = 0
                    End Select

                    iVKKDat(7) = AuftragNR
                    iVKKDat(8) = 0 'Errorcode
                    ' The whole 300-word telegram goes back, with the partner's words unchanged
                    ' except those set above.
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)

                Case 3 'Write
                    Select Case gAuftrag.GlobalName.ToLower
                        ' Handled here and answered at once, whatever the Datenbereich.
                        Case "showdebugwindow"
                            If iVKKDat(30) = 0 Then
                                ' Value 0 hides the debug window, any other value shows it.
                                Form1.HideDebugWindow()
                            Else
                                Form1.ShowDebugWindow()
                            End If
                            iVKKDat(7) = AuftragNR
                            iVKKDat(8) = 0 'Errorcode
                            ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                            Exit Sub
                        Case "completesapreboot"
                            ' Any value other than 1 falls through to the array handling below.
                            If iVKKDat(30) = 1 Then

                                iVKKDat(30) = 0
                                ' Both connection loops end on this flag; SAPServerHandler then
                                ' closes its server and clears ServerConnected.
                                RebootFlag = True
                                DEBUG_Infos = "neustart der SAP Handler - Reboot flag gesetzt" & vbCrLf & DEBUG_Infos
                                Dim dt As DateTime = DateTime.Now
                                ' Waits for ServerConnected to drop; TimeSpan.Seconds is the
                                ' whole-second part, so "> 2" gives up after about 3 s.
                                While ServerConnected
                                    Sleep(5)
                                    If (DateTime.Now - dt).Seconds > 2 Then
                                        DEBUG_Infos = "neustart der SAP Handler - Server Thread abort" & vbCrLf & DEBUG_Infos
                                        Exit While
                                    End If
                                End While
                                Try
                                    ' Abort ends threads still busy in a call; errors, such as for
                                    ' a thread that has already ended, are ignored.
                                    SAPClientThread.Abort()
                                Catch
                                End Try
                                Try
                                    SAPServerThread.Abort()
                                Catch
                                End Try

                                ' New Thread objects are needed, since a thread cannot be started
                                ' twice.
                                SAPClientThread = Nothing
                                SAPServerThread = Nothing

                                DEBUG_Infos = "neustart der SAP Handler - alle laufenden Threads beendet" & vbCrLf & DEBUG_Infos
                                ' Must be cleared before the new threads start, or their loops
                                ' would end at once. waitingForUserPW is already False, so they
                                ' connect right away.
                                RebootFlag = False
                                ' Short pause between the old threads ending and the new ones
                                ' starting.
                                Sleep(50)

                                SAPClientThread = New Threading.Thread(AddressOf SAPClientHandler)
                                SAPClientThread.Start()

                                SAPServerThread = New Threading.Thread(AddressOf SAPServerHandler)
                                SAPServerThread.Start()

                                DEBUG_Infos = "neustart der SAP Handler - threads neu gestartet" & vbCrLf & DEBUG_Infos

                                iVKKDat(7) = AuftragNR
                                iVKKDat(8) = 0 'Errorcode
                                ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                                Exit Sub
                            End If
                    End Select

                    ' Only array-of-integer jobs reach the IDOC handling.
                    If gAuftrag.VarTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                        Select Case gAuftrag.Datenbereich
                            Case IDOC_Datenbereich.ZWMIDENT
                                ' Outbound kinds act only for array index 0 and value 1; any other
                                ' combination is answered with error 0 and nothing is queued.
                                If gAuftrag.ArrayIndex = 0 Then
                                    If iVKKDat(30) = 1 Then

                                        Dim listvalues As New List(Of String)

                                        ' The data block starts at word 40 and has Anzahl words.
                                        ' Each word gives two characters, high byte first, with
                                        ' zero bytes turned into spaces, and the bytes are decoded
                                        ' with the system ANSI code page. If 40 + Anzahl exceeds
                                        ' the 300 telegram words, the conversion returns an empty
                                        ' array and the data is treated as too short.
                                        Dim tmpStr As String = Text.Encoding.Default.GetString(Int16ArrayToByteArray(iVKKDat, 40, gAuftrag.Anzahl))

                                        ' Needs 51 characters to reach R2 at position 50; with a
                                        ' single-byte code page Anzahl 26 gives 52 and passes,
                                        ' Anzahl 25 gives 50 and fails. Fields: LGNUM 0..2, LENUM
                                        ' 4..23, letyp 24..26, pack 28..47, R1 48, R2 50.
                                        If tmpStr.Length > 50 Then
                                            Dim LGNUM As String = tmpStr.Substring(0, 3).Trim
                                            listvalues.Add(LGNUM)
                                            Dim LENUM As String = tmpStr.Substring(4, 20).Trim
                                            listvalues.Add(LENUM)
                                            Dim letyp As String = tmpStr.Substring(24, 3).Trim
                                            listvalues.Add(letyp)
                                            Dim pack As String = tmpStr.Substring(28, 20).Trim
                                            listvalues.Add(pack)
                                            Dim R1 As String = tmpStr.Substring(48, 1).Trim
                                            listvalues.Add(R1)
                                            Dim R2 As String = tmpStr.Substring(50, 1).Trim
                                            listvalues.Add(R2)
                                            ' The fields are cut at fixed character positions.
                                            ' MATNR at 108..125 is taken as far as the data
                                            ' reaches; shorter data gives an empty or cut MATNR.
                                            Dim MATNR As String = Mid(tmpStr, 109, 18).Trim
                                            listvalues.Add(MATNR)

                                            DEBUG_Infos = "W: ZWMIDENT: LGNUM " & LGNUM & " LENUM " & LENUM & " letyp " & letyp & " pack " & pack & " R1 " & R1 & " R2 " & R2 & " MATNr " & MATNR & vbCrLf & DEBUG_Infos

                                            Dim newData As New Mod_DRANETRA.IDOCVALUES

                                            ' Typ tells SendIDOC which document to build; GR and
                                            ' PV name the variable that later gets the send
                                            ' result.
                                            newData.Typ = 1
                                            newData.values = listvalues
                                            newData.GR = gAuftrag.GR
                                            newData.PV = gAuftrag.PV


                                            SyncLock SchreibpufferLock
                                                Schreibpuffer.Enqueue(newData)
                                            End SyncLock

                                            DEBUG_Infos = "Schreibpuffer: ADD IDOC ZWMIDENT" & vbCrLf & DEBUG_Infos

                                            iVKKDat(7) = AuftragNR
                                            iVKKDat(8) = 0 'Errorcode
                                        Else
                                            ' With too-short data nothing is queued and words 7
                                            ' and 8 stay as the partner sent them, though the
                                            ' telegram is still copied back below.
                                            DEBUG_Infos = "toShort: " & tmpStr & vbCrLf & DEBUG_Infos
                                        End If
                                    Else
                                        iVKKDat(7) = AuftragNR
                                        iVKKDat(8) = 0 'Errorcode
                                    End If
                                Else
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode
                                End If

                            Case IDOC_Datenbereich.ZWMHUANL
                                If gAuftrag.ArrayIndex = 0 Then
                                    If iVKKDat(30) = 1 Then


                                        Dim listvalues As New List(Of String)
                                        Dim tmpStr As String = Text.Encoding.Default.GetString(Int16ArrayToByteArray(iVKKDat, 40, gAuftrag.Anzahl))

                                        ' MATNR at 44..61 is taken as far as the data reaches.
                                        If tmpStr.Length > 43 Then
                                            Dim LGNUM As String = tmpStr.Substring(0, 3).Trim
                                            listvalues.Add(LGNUM)
                                            Dim LENUM As String = tmpStr.Substring(4, 20).Trim
                                            listvalues.Add(LENUM)
                                            Dim pack As String = tmpStr.Substring(24, 20).Trim
                                            listvalues.Add(pack)
                                            Dim MATNR As String = Mid(tmpStr, 45, 18).Trim
                                            listvalues.Add(MATNR)


                                            DEBUG_Infos = "W: ZWMHUANL: LGNUM " & LGNUM & " LENUM " & LENUM & " pack " & pack & " MATNr " & MATNR & vbCrLf & DEBUG_Infos

                                            Dim newData As New Mod_DRANETRA.IDOCVALUES

                                            ' Typ 4 marks ZWMHUANL for SendIDOC.
                                            newData.Typ = 4
                                            newData.values = listvalues
                                            newData.GR = gAuftrag.GR
                                            newData.PV = gAuftrag.PV

                                            SyncLock SchreibpufferLock
                                                Schreibpuffer.Enqueue(newData)
                                            End SyncLock

                                            DEBUG_Infos = "Schreibpuffer: ADD IDOC ZWMHUANL" & vbCrLf & DEBUG_Infos
                                            iVKKDat(7) = AuftragNR
                                            iVKKDat(8) = 0 'Errorcode
                                        Else
                                            DEBUG_Infos = "toShort: " & tmpStr & vbCrLf & DEBUG_Infos
                                        End If
                                    Else
                                        iVKKDat(7) = AuftragNR
                                        iVKKDat(8) = 0 'Errorcode
                                    End If
                                Else
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode
                                End If

                            ' Inbound slot release: a write of 0 sets the slot True, i.e. free for
                            ' the next inbound IDOC; a key not in the list is ignored.
                            Case IDOC_Datenbereich.WMTORD
                                Try
                                    If gAuftrag.ArrayIndex = 0 Then
                                        If iVKKDat(30) = 0 Then
                                            SyncLock WMTORD_VDFAddress
                                                ' Key as built by LoadVDF, so GR 3 and PV 17 give
                                                ' "003/017".
                                                If WMTORD_VDFAddress.ContainsKey(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True Then
                                                    WMTORD_VDFAddress(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True
                                                    DEBUG_Infos = "WMTORD_VDFAddresse (" & gAuftrag.GR & "/" & gAuftrag.PV & ") freigegeben" & DEBUG_Infos
                                                End If
                                            End SyncLock
                                        End If
                                    End If
                                Catch ex As Exception
                                    resString = "EX101: " & ex.ToString & vbCrLf & resString
                                End Try
                                ' Answered with error 0 even when the key is unknown or an
                                ' exception was logged.
                                iVKKDat(7) = AuftragNR
                                iVKKDat(8) = 0 'Errorcode


                            Case IDOC_Datenbereich.WMTOCO
                                If gAuftrag.ArrayIndex = 0 Then
                                    If iVKKDat(30) = 1 Then

                                        Dim listvalues As New List(Of String)
                                        Dim tmpStr As String = Text.Encoding.Default.GetString(Int16ArrayToByteArray(iVKKDat, 40, gAuftrag.Anzahl))


                                        ' Needs 61 characters (Anzahl 31) although the last field,
                                        ' NPPOS, ends at position 41. Fields: LGNUM 0..2, TNUM
                                        ' 4..13, TAPOS 14..17, SQUIT 18, ANFQU 20, LETYP 22..24,
                                        ' SPERRGRUND 26, NLPLA 30..39, NPPOS 40..41.
                                        If tmpStr.Length > 60 Then

                                            Dim LGNUM As String = tmpStr.Substring(0, 3).Trim
                                            listvalues.Add(LGNUM)
                                            Dim TNUM As String = tmpStr.Substring(4, 10).Trim
                                            listvalues.Add(TNUM)
                                            Dim TAPOS As String = tmpStr.Substring(14, 4).Trim
                                            listvalues.Add(TAPOS)

                                            Dim SQUIT As String = tmpStr.Substring(18, 1).Trim
                                            listvalues.Add(SQUIT)

                                            Dim ANFQU As String = tmpStr.Substring(20, 1).Trim
                                            listvalues.Add(ANFQU)

                                            Dim LETYP As String = tmpStr.Substring(22, 3).Trim
                                            listvalues.Add(LETYP)

                                            Dim SPERRGRUND As String = tmpStr.Substring(26, 1).Trim
                                            listvalues.Add(SPERRGRUND)

                                            Dim NLPLA As String = tmpStr.Substring(30, 10).Trim
                                            listvalues.Add(NLPLA)

                                            Dim NPPOS As String = tmpStr.Substring(40, 2).Trim
                                            listvalues.Add(NPPOS)


                                            DEBUG_Infos = "W: WMTOCO: LGNUM " & LGNUM & " TANUM " & TNUM & " TAPOS " & TAPOS & " SQUIT " & SQUIT & " LETYP " & LETYP & " SPERRGRUND " & SPERRGRUND & " NLPLA " & NLPLA & " NPPOS " & NPPOS & vbCrLf & DEBUG_Infos


                                            Dim newData As New Mod_DRANETRA.IDOCVALUES

                                            ' Typ 2 marks WMTOCO for SendIDOC.
                                            newData.Typ = 2
                                            newData.values = listvalues
                                            newData.GR = gAuftrag.GR
                                            newData.PV = gAuftrag.PV

                                            SyncLock SchreibpufferLock
                                                Schreibpuffer.Enqueue(newData)
                                            End SyncLock

                                            DEBUG_Infos = "Schreibpuffer: ADD IDOC WMTOCO" & vbCrLf & DEBUG_Infos

                                            iVKKDat(7) = AuftragNR
                                            iVKKDat(8) = 0 'Errorcode
                                        Else
                                            DEBUG_Infos = "toShort: " & tmpStr & vbCrLf & DEBUG_Infos

                                        End If
                                    Else
                                        iVKKDat(7) = AuftragNR
                                        iVKKDat(8) = 0 'Errorcode
                                    End If
                                Else
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode
                                End If

                            Case IDOC_Datenbereich.WMCATO_MFR '4


                                If gAuftrag.ArrayIndex = 0 Then
                                    If iVKKDat(30) = 1 Then

                                        Dim listvalues As New List(Of String)
                                        Dim tmpStr As String = Text.Encoding.Default.GetString(Int16ArrayToByteArray(iVKKDat, 40, gAuftrag.Anzahl))

                                        ' Needs 22 characters (Anzahl 11) so that nlenr at
                                        ' position 20 exists. Fields: LGNUM 0..2, tanum 4..13,
                                        ' cancel 14, tapos 16..19, nlenr 20.
                                        If tmpStr.Length > 21 Then

                                            Dim LGNUM As String = tmpStr.Substring(0, 3).Trim
                                            listvalues.Add(LGNUM)
                                            Dim tanum As String = tmpStr.Substring(4, 10).Trim
                                            listvalues.Add(tanum)
                                            Dim cancel As String = tmpStr.Substring(14, 1).Trim
                                            listvalues.Add(cancel)
                                            Dim tapos As String = tmpStr.Substring(16, 4).Trim
                                            listvalues.Add(tapos)
                                            Dim nlenr As String = tmpStr.Substring(20, 1).Trim
                                            listvalues.Add(nlenr)
                                            ' rfenr at 22..101 is taken as far as the data
                                            ' reaches.
                                            Dim rfenr As String = Mid(tmpStr, 23, 80).Trim
                                            listvalues.Add(rfenr)


                                            DEBUG_Infos = "W: WMCATO: LGNUM " & LGNUM & " TANUM " & tanum & " CANCL " & cancel & " TAPOS " & tapos & vbCrLf & DEBUG_Infos


                                            Dim newData As New Mod_DRANETRA.IDOCVALUES

                                            ' Typ 3 marks WMCATO_MFR for SendIDOC.
                                            newData.Typ = 3
                                            newData.values = listvalues
                                            newData.GR = gAuftrag.GR
                                            newData.PV = gAuftrag.PV

                                            SyncLock SchreibpufferLock
                                                Schreibpuffer.Enqueue(newData)
                                            End SyncLock
                                            DEBUG_Infos = "Schreibpuffer: ADD IDOC WMCATO" & vbCrLf & DEBUG_Infos
                                            iVKKDat(7) = AuftragNR
                                            iVKKDat(8) = 0 'Errorcode
                                        Else
                                            DEBUG_Infos = "toShort: " & tmpStr & vbCrLf & DEBUG_Infos

                                        End If
                                    Else
                                        iVKKDat(7) = AuftragNR
                                        iVKKDat(8) = 0 'Errorcode
                                    End If
                                Else
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode
                                End If


                            ' Same release as for WMTORD, on the WMCATO list; an exception is
                            ' answered with error 52.
                            Case IDOC_Datenbereich.WMCATO_SAP 'Info Down
                                Try
                                    If gAuftrag.ArrayIndex = 0 Then
                                        If iVKKDat(30) = 0 Then
                                            SyncLock WMCATO_VDFAddress

                                                If WMCATO_VDFAddress.ContainsKey(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True Then
                                                    WMCATO_VDFAddress(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True
                                                    DEBUG_Infos = "WMCATO_VDFAddresse (" & gAuftrag.GR & "/" & gAuftrag.PV & ") freigegeben" & DEBUG_Infos
                                                End If
                                            End SyncLock
                                        End If
                                    End If
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode

                                Catch ex As Exception
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 52 'FehlerCode kein Array gefunden 
                                End Try

                            ' Release on the ZWMLAGP list, answered like WMCATO_SAP.
                            Case IDOC_Datenbereich.ZWMLAGP 'Info Down

                                Try
                                    If gAuftrag.ArrayIndex = 0 Then
                                        If iVKKDat(30) = 0 Then
                                            SyncLock ZWMLAGP_VDFAddress

                                                If ZWMLAGP_VDFAddress.ContainsKey(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True Then
                                                    ZWMLAGP_VDFAddress(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True
                                                    DEBUG_Infos = "ZWMLAGP_VDFAddress (" & gAuftrag.GR & "/" & gAuftrag.PV & ") freigegeben" & DEBUG_Infos
                                                End If
                                            End SyncLock
                                        End If
                                    End If
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode

                                Catch ex As Exception
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 52 'FehlerCode kein Array gefunden 
                                End Try

                            ' Release on the ZNIO list, answered like WMCATO_SAP.
                            Case IDOC_Datenbereich.ZNIO 'Info Down

                                Try
                                    If gAuftrag.ArrayIndex = 0 Then
                                        If iVKKDat(30) = 0 Then
                                            SyncLock ZNIO_VDFAddress

                                                If ZNIO_VDFAddress.ContainsKey(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True Then
                                                    ZNIO_VDFAddress(gAuftrag.GR.ToString("D3") & "/" & gAuftrag.PV.ToString("D3")) = True
                                                    DEBUG_Infos = "ZNIO_VDFAddress (" & gAuftrag.GR & "/" & gAuftrag.PV & ") freigegeben" & DEBUG_Infos
                                                End If
                                            End SyncLock
                                        End If
                                    End If
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 0 'Errorcode

                                Catch ex As Exception
                                    iVKKDat(7) = AuftragNR
                                    iVKKDat(8) = 52 'FehlerCode kein Array gefunden 
                                End Try


                            Case Else
                                iVKKDat(7) = AuftragNR
                                ' Datenbereich not handled by write jobs.
                                iVKKDat(8) = 51 'FehlerCode Datenbereich Falsch
                        End Select
                    Else
                        iVKKDat(7) = AuftragNR
                        ' Write job whose type code is not VDF_ARRAY_OF_INTEGER.
                        iVKKDat(8) = 50 'FehlerCode Array erwartet 
                    End If

                    ' One answer for every write job that did not return early above.
                    ModSharedMemory.CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
            End Select

        Catch ex As Exception
            ' An exception before the copy leaves the job without an answer in the write area.
            resString = "EX1: " & ex.ToString & vbCrLf & resString
        End Try
    End Sub

    ''' <summary>
    ''' Queues a callback entry that Bearbeiten later writes to the CB area. Myint16 is an array, so
    ''' the entry refers to the caller's array itself and later changes to it are sent too. Every
    ''' caller in this module passes Offset 0.
    ''' </summary>
    Public Sub Create_CB_Array(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer, ByVal Anzahl As Integer, ByVal Myint16() As Short) 'Wert aus Update Queue in Call Back Queue übertragen
        Dim CB_Auftrag As VDF_VAR = Nothing

        CB_Auftrag.GR = gr
        CB_Auftrag.PV = pv
        CB_Auftrag.Offset = offset
        CB_Auftrag.Anzahl = Anzahl
        CB_Auftrag.Array = Myint16

        ' Same lock as the batch writer in Bearbeiten.
        SyncLock Aufträge_CallBack
            Aufträge_CallBack.Add(CB_Auftrag) 'Telegramm voll in Antwort Queue einfügen
        End SyncLock
    End Sub


    ''' <summary>
    ''' Turns Anzahl words from startindex into text bytes, high byte of each word first and every
    ''' zero byte replaced by a space (32): &amp;H4142 gives "AB", &amp;H4100 gives "A ". A read
    ''' past the end of the array throws, is logged as EX2 and gives an empty array.
    ''' </summary>
    Private Function Int16ArrayToByteArray(int16Array() As Short, Optional startindex As Integer = 0, Optional Anzahl As Integer = 300) As Byte()
        Try
            ' The result holds Anzahl * 2 bytes, all of them filled.
            Dim byteArray((Anzahl * 2) - 1) As Byte

            ' Word i goes to bytes (i - startindex) * 2 and the byte after it.
            For i As Integer = startindex To Anzahl + startindex - 1
                Dim tmpByte() As Byte = BitConverter.GetBytes(int16Array(i))
                If tmpByte(0) = 0 Then tmpByte(0) = 32
                If tmpByte(1) = 0 Then tmpByte(1) = 32
                byteArray((i - startindex) * 2) = tmpByte(1)
                byteArray(((i - startindex) * 2) + 1) = tmpByte(0)
            Next

            Return byteArray
        Catch ex As Exception
            resString = "EX2: " & ex.ToString & vbCrLf & resString
        End Try
        Return New Byte() {}
    End Function

    ''' <summary>
    ''' Splits bytes into little-endian words with B2I. The return type is Object, and the bound
    ''' Length / 2 makes one element more than needed: 8 bytes give 5 words, the last 0. An odd
    ''' length leaves every word 0.
    ''' </summary>
    Private Function ByteArrayToInt16Array(ByVal Bytes() As Byte)
        Dim int16Array((Bytes.Length) / 2) As Short
        If Bytes.Length Mod 2 = 0 Then
            For index As Integer = 0 To Bytes.Length / 2 - 1
                Dim value As Short = B2I(Bytes(index * 2), Bytes(index * 2 + 1))
                int16Array(index) = value
            Next
        End If

        Return int16Array
    End Function

    ''' <summary>
    ''' Connects once, then drains Schreibpuffer every 50 ms until BeendenFlag or RebootFlag is set;
    ''' each entry sent is answered with a one-word callback to its GR/PV.
    ''' </summary>
    Public Sub SAPClientHandler()

        ' Both SAP threads wait here until the first job from the control system clears
        ' waitingForUserPW in DRANETRA_Auftrag.
        While waitingForUserPW 'warte auf user anmeldedaten    
            Threading.Thread.Sleep(50)
        End While

        Dim myClient As New NETConnectorClient
        Try
            ' The loop runs whatever the connect result; only ClientConnected records it.
            ClientConnected = myClient.ConnectToSAP(Client_Name, SYSNR, ASHOST, GWServ, Client, User, PW, TIDImplementation_Client)
            While (BeendenFlag = False) And (RebootFlag = False)
                ' Count is read without the lock; the Dequeue below holds it.
                While (Schreibpuffer.Count > 0)
                    Try
                        Dim Data As IDOCVALUES

                        SyncLock SchreibpufferLock
                            Data = Schreibpuffer.Dequeue
                        End SyncLock

                        ' SendIDOC gets the Typ code and the field list; its Boolean result
                        ' decides the callback value.
                        Dim state As Boolean = myClient.SendIDOC(Data.Typ, Data.values)

                        DEBUG_Infos = "Schreibpuffer: Send IDOC " & Data.Typ & vbCrLf & DEBUG_Infos

                        If state = True Then
                            DEBUG_Infos = "Schreibpuffer: Delete IDOC (" & Data.GR & "/" & Data.PV & "): " & Data.Typ & vbCrLf & DEBUG_Infos
                            ' Success sends word 0, failure word 2, each with Anzahl 1 to the
                            ' variable named by the entry.
                            Create_CB_Array(Data.GR, Data.PV, 0, 1, New Short(0) {})
                        Else
                            DEBUG_Infos = "Schreibpuffer: Error sending IDOC (" & Data.GR & "/" & Data.PV & "): " & Data.Typ & vbCrLf & DEBUG_Infos
                            Create_CB_Array(Data.GR, Data.PV, 0, 1, New Short(0) {2})
                        End If


                    Catch ex As Exception
                        ' An exception after the Dequeue loses the entry, and no callback is sent
                        ' for it.
                        DEBUG_Infos = "Schreibpuffer EX3: " & ex.ToString & vbCrLf & DEBUG_Infos
                    End Try
                End While

                Threading.Thread.Sleep(50)

            End While
        Catch ex As Exception
            DEBUG_Infos = "Schreibpuffer EX3.1: " & ex.ToString & vbCrLf & DEBUG_Infos
        End Try
        ' Also reached when connecting throws.
        ClientConnected = False
        myClient = Nothing
    End Sub

    ''' <summary>
    ''' Opens the server with the client destination values and the TID database settings, then
    ''' handles one queued IDOC per pass until BeendenFlag or RebootFlag is set.
    ''' </summary>
    Public Sub SAPServerHandler()
        While waitingForUserPW 'warte auf user anmeldedaten    
            Threading.Thread.Sleep(50)
        End While

        Dim myServer As New NETConnectorServer
        Try
            ' Uses the client-side SYSNR, ASHOST, GWServ, Client, User and PW, including a user
            ' and password taken from the first job.
            myServer.SetDestinationParams(Server_Name, SYSNR, ASHOST, GWServ, Client, User, PW)
            myServer.SetDBConnectionParams(Server_IP, Database_TID, User_DB, PW_DB)
            myServer.OpenServer(Server_Name, ASHost_Server, SErver_Port, Server_ProgrammID, CType(TIDImplementation_Server, TIDStore.TIDUnderlyingImplementation))
            ' Set only after OpenServer returned without throwing.
            ServerConnected = True

            While (BeendenFlag = False) And (RebootFlag = False)
                Try


                    ' 5 ms pause after an IDOC, 50 ms when the queue is empty.
                    If Lesepuffer.Count > 0 Then

                        ' IDOCInbound runs with LesepufferLock held, so anything that enqueues
                        ' under that lock waits until this IDOC is packed.
                        SyncLock LesepufferLock
                            Dim inbound As Mod_DRANETRA.IDOC = Lesepuffer.Dequeue
                            If IsNothing(inbound) = False Then


                                ' Packs the IDOC and queues its callback before the log line is
                                ' written.
                                IDOCInbound(inbound)
                                resString = inbound.counter & ": " & inbound.MESTYP & " ; " & inbound.IDOCTYP & vbCrLf & resString

                            End If
                        End SyncLock

                        Sleep(5)
                    Else
                        Sleep(50)
                    End If

                Catch ex As Exception
                    resString = "EX4: " & ex.ToString & vbCrLf & resString
                End Try


            End While

        Catch ex As Exception
            resString = "EX4.1: " & ex.ToString & vbCrLf & resString
        End Try

        ' Also runs when opening failed. ServerConnected goes False only after closing, and the
        ' restart in DRANETRA_Auftrag waits for that.
        myServer.CloseServer()

        Threading.Thread.Sleep(50)
        ServerConnected = False
        myServer = Nothing
    End Sub

    ''' <summary>
    ''' Packs one inbound IDOC into a word array and queues it as a callback. All four types share
    ''' the header: word 0 = 1, words 1..4 the Timestamp ticks and 5..8 DOCNUM, each low word first,
    ''' and word 9 the counter. Segment fields follow at fixed word positions, two characters per
    ''' word with the first in the high byte. The array goes to the first free variable of the
    ''' matching address list, which is then marked busy; when none is free, or the type is unknown,
    ''' the data is only logged.
    ''' </summary>
    Private Sub IDOCInbound(ByVal inbound As IDOC)
        Dim VDFValues(1) As Short

        resString = inbound.IDOCTYP.Trim & vbCrLf & resString

        Select Case inbound.IDOCTYP.Trim
            Case "WMTOID02"

                ' Words 0..620; the callback sends Anzahl 620, i.e. words 0..619, 624 words with
                ' the header.
                ReDim VDFValues(620)

                For i As Integer = 0 To 620
                    VDFValues(i) = 0
                Next

                VDFValues(0) = 1 'Lebenszeichen
                ' counter must fit a Short; a larger value throws out of IDOCInbound and
                ' SAPServerHandler logs it as EX4.
                VDFValues(9) = inbound.counter

                Try
                    ' Ticks as 8 little-endian bytes: ticks &H0001000200030004 give words 1..4 =
                    ' 4, 3, 2, 1.
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.Timestamp.Ticks)), Short())

                    VDFValues(1) = intAry(0)
                    VDFValues(2) = intAry(1)
                    VDFValues(3) = intAry(2)
                    VDFValues(4) = intAry(3)


                Catch ex As Exception
                    resString = "EX TimeStamp: " & ex.ToString & vbCrLf & resString
                End Try

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(BitConverter.GetBytes(inbound.DOCNUM)), Short())
                    VDFValues(5) = intAry(0)
                    VDFValues(6) = intAry(1)
                    VDFValues(7) = intAry(2)
                    VDFValues(8) = intAry(3)
                Catch ex As Exception
                    resString = "EX DOCNUM: " & ex.ToString & vbCrLf & resString
                End Try

                For Each data As IDOCVALUES In inbound.Values
                    ' values(1) is read outside the per-segment Try, so a segment with fewer than
                    ' two values ends the whole IDOC without a callback. Each segment kind writes
                    ' its own words: E2LTORH004 10..124, ZE1LTORH_MFR000 125..134, E2LTORI005
                    ' 222..548, ZPAUL000 549..578, ZE1LTORI_MFR001 579..603; a repeated segment
                    ' overwrites its range.
                    Select Case data.values(1)
                        Case "E2LTORH004"
                            Try
                                ' LSet pads with spaces or cuts to 212 characters, so every
                                ' Substring below is in range; a shorter segment yields blank
                                ' trailing fields. The list entry itself is replaced with the
                                ' padded text.
                                data.values(4) = LSet(data.values(4), 212)
                                ' Each field fills the given number of words, padded with spaces:
                                ' three characters "ABC" fill words 10 and 11 as &H4142 and
                                ' &H4320.
                                VDFValues = FillInt16Array(VDFValues, 10, 2, data.values(4).Substring(0, 3))
                                VDFValues = FillInt16Array(VDFValues, 12, 5, data.values(4).Substring(3, 10))
                                VDFValues = FillInt16Array(VDFValues, 17, 2, data.values(4).Substring(13, 3))
                                VDFValues = FillInt16Array(VDFValues, 19, 1, data.values(4).Substring(16, 1))
                                VDFValues = FillInt16Array(VDFValues, 20, 1, data.values(4).Substring(17, 1))
                                VDFValues = FillInt16Array(VDFValues, 21, 5, data.values(4).Substring(18, 10))
                                VDFValues = FillInt16Array(VDFValues, 26, 1, data.values(4).Substring(28, 1))
                                VDFValues = FillInt16Array(VDFValues, 27, 5, data.values(4).Substring(29, 10))
                                VDFValues = FillInt16Array(VDFValues, 32, 1, data.values(4).Substring(39, 1))
                                VDFValues = FillInt16Array(VDFValues, 33, 4, data.values(4).Substring(40, 8))
                                VDFValues = FillInt16Array(VDFValues, 37, 3, data.values(4).Substring(48, 6))
                                VDFValues = FillInt16Array(VDFValues, 40, 10, data.values(4).Substring(54, 20))
                                VDFValues = FillInt16Array(VDFValues, 50, 6, data.values(4).Substring(74, 12))
                                VDFValues = FillInt16Array(VDFValues, 56, 1, data.values(4).Substring(86, 1))
                                VDFValues = FillInt16Array(VDFValues, 57, 1, data.values(4).Substring(87, 1))
                                VDFValues = FillInt16Array(VDFValues, 58, 4, data.values(4).Substring(88, 8))
                                VDFValues = FillInt16Array(VDFValues, 62, 8, data.values(4).Substring(96, 15))
                                VDFValues = FillInt16Array(VDFValues, 70, 8, data.values(4).Substring(111, 15))
                                VDFValues = FillInt16Array(VDFValues, 78, 8, data.values(4).Substring(126, 15))
                                VDFValues = FillInt16Array(VDFValues, 86, 2, data.values(4).Substring(141, 3))
                                VDFValues = FillInt16Array(VDFValues, 88, 4, data.values(4).Substring(144, 8))
                                VDFValues = FillInt16Array(VDFValues, 92, 4, data.values(4).Substring(152, 8))
                                VDFValues = FillInt16Array(VDFValues, 96, 3, data.values(4).Substring(160, 6))
                                VDFValues = FillInt16Array(VDFValues, 99, 3, data.values(4).Substring(166, 6))
                                VDFValues = FillInt16Array(VDFValues, 102, 1, data.values(4).Substring(172, 1))
                                VDFValues = FillInt16Array(VDFValues, 103, 2, data.values(4).Substring(173, 3))
                                VDFValues = FillInt16Array(VDFValues, 105, 5, data.values(4).Substring(176, 10))
                                VDFValues = FillInt16Array(VDFValues, 110, 1, data.values(4).Substring(186, 1))
                                VDFValues = FillInt16Array(VDFValues, 111, 2, data.values(4).Substring(187, 4))
                                VDFValues = FillInt16Array(VDFValues, 113, 2, data.values(4).Substring(191, 4))
                                VDFValues = FillInt16Array(VDFValues, 115, 1, data.values(4).Substring(195, 1))
                                VDFValues = FillInt16Array(VDFValues, 116, 5, data.values(4).Substring(196, 10))
                                VDFValues = FillInt16Array(VDFValues, 121, 1, data.values(4).Substring(206, 1)) 'Anliefernummer
                                VDFValues = FillInt16Array(VDFValues, 122, 1, data.values(4).Substring(207, 2)) 'Codierung Anliefernummer
                                VDFValues = FillInt16Array(VDFValues, 123, 1, data.values(4).Substring(209, 1)) 'Zählart
                                VDFValues = FillInt16Array(VDFValues, 124, 1, data.values(4).Substring(210, 1))


                            Catch ex As Exception
                                resString = "EX5: " & ex.ToString & vbCrLf & resString
                            End Try


                        Case "ZE1LTORH_MFR000"
                            Try
                                ' Padded to 20 characters, all of which go to words 125..134.
                                data.values(4) = LSet(data.values(4), 20)

                                VDFValues = FillInt16Array(VDFValues, 125, 10, data.values(4).Substring(0, 20)) 'NLENR


                            Catch ex As Exception
                                resString = "EX6: " & ex.ToString & vbCrLf & resString
                            End Try


                        Case "E2LTORI005"
                            Try
                                ' Padded to 620 characters; the last field ends at character 616.
                                data.values(4) = LSet(data.values(4), 620)
                                VDFValues = FillInt16Array(VDFValues, 222, 2, data.values(4).Substring(0, 4))
                                VDFValues = FillInt16Array(VDFValues, 224, 9, data.values(4).Substring(4, 18))
                                VDFValues = FillInt16Array(VDFValues, 233, 2, data.values(4).Substring(22, 4))
                                VDFValues = FillInt16Array(VDFValues, 235, 5, data.values(4).Substring(26, 10))
                                VDFValues = FillInt16Array(VDFValues, 240, 1, data.values(4).Substring(36, 1)) 'nlpla status
                                VDFValues = FillInt16Array(VDFValues, 241, 1, data.values(4).Substring(37, 1)) 'vlpla status
                                VDFValues = FillInt16Array(VDFValues, 242, 12, data.values(4).Substring(38, 24))
                                VDFValues = FillInt16Array(VDFValues, 254, 2, data.values(4).Substring(62, 3))
                                VDFValues = FillInt16Array(VDFValues, 256, 2, data.values(4).Substring(65, 3))
                                VDFValues = FillInt16Array(VDFValues, 258, 1, data.values(4).Substring(68, 1))
                                VDFValues = FillInt16Array(VDFValues, 259, 1, data.values(4).Substring(69, 1))
                                VDFValues = FillInt16Array(VDFValues, 260, 6, data.values(4).Substring(70, 12))
                                VDFValues = FillInt16Array(VDFValues, 266, 13, data.values(4).Substring(82, 25)) 'NIDENT
                                VDFValues = FillInt16Array(VDFValues, 279, 4, data.values(4).Substring(107, 8))
                                VDFValues = FillInt16Array(VDFValues, 283, 5, data.values(4).Substring(115, 10))
                                VDFValues = FillInt16Array(VDFValues, 288, 2, data.values(4).Substring(125, 4))
                                VDFValues = FillInt16Array(VDFValues, 290, 5, data.values(4).Substring(129, 10))
                                VDFValues = FillInt16Array(VDFValues, 295, 2, data.values(4).Substring(139, 3))
                                VDFValues = FillInt16Array(VDFValues, 297, 2, data.values(4).Substring(142, 3))
                                VDFValues = FillInt16Array(VDFValues, 299, 5, data.values(4).Substring(145, 10))
                                VDFValues = FillInt16Array(VDFValues, 304, 1, data.values(4).Substring(155, 2)) 'QdNummer Code
                                VDFValues = FillInt16Array(VDFValues, 305, 8, data.values(4).Substring(157, 15)) 'QdNummer
                                VDFValues = FillInt16Array(VDFValues, 313, 2, data.values(4).Substring(172, 3))
                                VDFValues = FillInt16Array(VDFValues, 315, 2, data.values(4).Substring(175, 3))
                                VDFValues = FillInt16Array(VDFValues, 317, 5, data.values(4).Substring(178, 10))
                                VDFValues = FillInt16Array(VDFValues, 322, 1, data.values(4).Substring(188, 2)) 'Ladungsträgercode
                                VDFValues = FillInt16Array(VDFValues, 323, 8, data.values(4).Substring(190, 15)) 'Ladungsträgernummer
                                VDFValues = FillInt16Array(VDFValues, 331, 2, data.values(4).Substring(205, 3))
                                VDFValues = FillInt16Array(VDFValues, 333, 2, data.values(4).Substring(208, 3))
                                VDFValues = FillInt16Array(VDFValues, 335, 5, data.values(4).Substring(211, 10))
                                VDFValues = FillInt16Array(VDFValues, 340, 1, data.values(4).Substring(221, 2)) 'Ladungsträger für Bestandsführung "SERIALNR"
                                VDFValues = FillInt16Array(VDFValues, 341, 8, data.values(4).Substring(223, 15)) 'Ladungsträgernummer für Bestandsführung "SERIALNR" 
                                VDFValues = FillInt16Array(VDFValues, 349, 20, data.values(4).Substring(238, 40))
                                VDFValues = FillInt16Array(VDFValues, 369, 10, data.values(4).Substring(278, 20))
                                VDFValues = FillInt16Array(VDFValues, 379, 10, data.values(4).Substring(298, 20))
                                VDFValues = FillInt16Array(VDFValues, 389, 4, data.values(4).Substring(318, 8))
                                VDFValues = FillInt16Array(VDFValues, 393, 1, data.values(4).Substring(326, 1))
                                VDFValues = FillInt16Array(VDFValues, 394, 6, data.values(4).Substring(327, 12))
                                VDFValues = FillInt16Array(VDFValues, 400, 6, data.values(4).Substring(339, 12))
                                VDFValues = FillInt16Array(VDFValues, 406, 1, data.values(4).Substring(351, 1))
                                VDFValues = FillInt16Array(VDFValues, 407, 2, data.values(4).Substring(352, 3))
                                VDFValues = FillInt16Array(VDFValues, 409, 2, data.values(4).Substring(355, 4))
                                VDFValues = FillInt16Array(VDFValues, 411, 8, data.values(4).Substring(359, 15)) 'Resouce ID
                                VDFValues = FillInt16Array(VDFValues, 419, 2, data.values(4).Substring(374, 3))
                                VDFValues = FillInt16Array(VDFValues, 421, 1, data.values(4).Substring(377, 1))
                                VDFValues = FillInt16Array(VDFValues, 422, 8, data.values(4).Substring(378, 15)) 'Resource ID
                                VDFValues = FillInt16Array(VDFValues, 430, 2, data.values(4).Substring(393, 3))
                                VDFValues = FillInt16Array(VDFValues, 432, 1, data.values(4).Substring(396, 1))
                                VDFValues = FillInt16Array(VDFValues, 433, 1, data.values(4).Substring(397, 1))
                                VDFValues = FillInt16Array(VDFValues, 434, 1, data.values(4).Substring(398, 1))
                                VDFValues = FillInt16Array(VDFValues, 435, 1, data.values(4).Substring(399, 1))
                                VDFValues = FillInt16Array(VDFValues, 436, 1, data.values(4).Substring(400, 1))
                                VDFValues = FillInt16Array(VDFValues, 437, 8, data.values(4).Substring(401, 15)) 'Resource ID
                                VDFValues = FillInt16Array(VDFValues, 445, 2, data.values(4).Substring(416, 3))
                                VDFValues = FillInt16Array(VDFValues, 447, 1, data.values(4).Substring(419, 1))
                                VDFValues = FillInt16Array(VDFValues, 448, 1, data.values(4).Substring(420, 1))
                                VDFValues = FillInt16Array(VDFValues, 449, 1, data.values(4).Substring(421, 1))
                                VDFValues = FillInt16Array(VDFValues, 450, 9, data.values(4).Substring(422, 18))
                                VDFValues = FillInt16Array(VDFValues, 459, 1, data.values(4).Substring(440, 1))
                                VDFValues = FillInt16Array(VDFValues, 460, 1, data.values(4).Substring(441, 1))
                                VDFValues = FillInt16Array(VDFValues, 461, 1, data.values(4).Substring(442, 1))
                                VDFValues = FillInt16Array(VDFValues, 462, 20, data.values(4).Substring(443, 40))
                                VDFValues = FillInt16Array(VDFValues, 482, 5, data.values(4).Substring(483, 10))
                                VDFValues = FillInt16Array(VDFValues, 487, 16, data.values(4).Substring(493, 32))
                                VDFValues = FillInt16Array(VDFValues, 503, 5, data.values(4).Substring(525, 10))
                                VDFValues = FillInt16Array(VDFValues, 508, 20, data.values(4).Substring(535, 40))
                                VDFValues = FillInt16Array(VDFValues, 528, 5, data.values(4).Substring(575, 10))
                                VDFValues = FillInt16Array(VDFValues, 533, 16, data.values(4).Substring(585, 32))
                            Catch ex As Exception
                                resString = "EX7: " & ex.ToString & vbCrLf & resString
                            End Try


                        Case "ZPAUL000"
                            Try
                                ' Three 20-character fields in words 549..578.
                                data.values(4) = LSet(data.values(4), 60)
                                VDFValues = FillInt16Array(VDFValues, 549, 10, data.values(4).Substring(0, 20))
                                VDFValues = FillInt16Array(VDFValues, 559, 10, data.values(4).Substring(20, 20))
                                VDFValues = FillInt16Array(VDFValues, 569, 10, data.values(4).Substring(40, 20))
                            Catch ex As Exception
                                resString = "EX8: " & ex.ToString & vbCrLf & resString
                            End Try


                        Case "ZE1LTORI_MFR001"
                            Try
                                ' Padded to 44 characters; a field of 1 or 2 characters takes one
                                ' word, one of 5 or 6 takes three.
                                data.values(4) = LSet(data.values(4), 44)

                                VDFValues = FillInt16Array(VDFValues, 579, 1, data.values(4).Substring(0, 2))
                                VDFValues = FillInt16Array(VDFValues, 580, 1, data.values(4).Substring(2, 2))
                                VDFValues = FillInt16Array(VDFValues, 581, 1, data.values(4).Substring(4, 1))
                                VDFValues = FillInt16Array(VDFValues, 582, 1, data.values(4).Substring(5, 2))
                                VDFValues = FillInt16Array(VDFValues, 583, 3, data.values(4).Substring(7, 5))
                                VDFValues = FillInt16Array(VDFValues, 586, 3, data.values(4).Substring(12, 6))
                                VDFValues = FillInt16Array(VDFValues, 589, 5, data.values(4).Substring(18, 10))
                                VDFValues = FillInt16Array(VDFValues, 594, 2, data.values(4).Substring(28, 4))
                                VDFValues = FillInt16Array(VDFValues, 596, 3, data.values(4).Substring(32, 5))
                                VDFValues = FillInt16Array(VDFValues, 599, 3, data.values(4).Substring(37, 6))
                                VDFValues = FillInt16Array(VDFValues, 603, 1, data.values(4).Substring(43, 1)) 'Anliefernummer
                            Catch ex As Exception
                                resString = "EX9: " & ex.ToString & vbCrLf & resString
                            End Try

                        ' Unknown segments are logged; the other segments are still packed.
                        Case Else
                            resString = "Unbekantes Segment im IDOC WMTOID02: " & data.values(1) & vbCrLf & resString
                    End Select

                Next

                Dim FoundGR As Integer = 0
                Dim FoundPV As Integer = 0
                Dim Gefunden As Boolean = False

                ' Finding and marking happen under one lock, so a release from DRANETRA_Auftrag
                ' cannot come between them.
                SyncLock WMTORD_VDFAddress
                    Gefunden = FindFirstFreeVDFVar(FoundGR, FoundPV, Mod_DRANETRA.WMTORD_VDFAddress)
                    ' False marks the variable busy until the partner writes 0 to it.
                    If Gefunden Then WMTORD_VDFAddress(FoundGR.ToString("D3") & "/" & FoundPV.ToString("D3")) = False
                End SyncLock

                If Gefunden Then
                    resString = FoundGR & "/" & FoundPV & " WMTORD " & Now.Second & vbCrLf & resString
                    Mod_DRANETRA.Create_CB_Array(FoundGR, FoundPV, 0, 620, VDFValues)
                Else
                    'Logfile
                    resString = "no free VDF Variables at the moment data lost" & vbCrLf & resString
                End If

            ' 51 words, sent with Anzahl 50 (words 0..49); E2LTCAH001 fills words 10..25 and
            ' E2LTCAI words 26..47.
            Case "WMCAID01"

                ReDim VDFValues(50)

                For i As Integer = 0 To 50
                    VDFValues(i) = 0
                Next

                VDFValues(0) = 1 'Lebenszeichen
                VDFValues(9) = inbound.counter

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.Timestamp.Ticks)), Short())

                    VDFValues(1) = intAry(0)
                    VDFValues(2) = intAry(1)
                    VDFValues(3) = intAry(2)
                    VDFValues(4) = intAry(3)
                Catch ex As Exception
                    resString = "EX TimeStamp: " & ex.ToString & vbCrLf & resString
                End Try

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(BitConverter.GetBytes(inbound.DOCNUM)), Short())
                    VDFValues(5) = intAry(0)
                    VDFValues(6) = intAry(1)
                    VDFValues(7) = intAry(2)
                    VDFValues(8) = intAry(3)
                Catch ex As Exception
                    resString = "EX DOCNUM: " & ex.ToString & vbCrLf & resString
                End Try
                For Each data As IDOCVALUES In inbound.Values
                    Select Case data.values(1)
                        Case "E2LTCAH001"
                            Try
                                ' Padded to 30 characters.
                                data.values(4) = LSet(data.values(4), 30)
                                VDFValues = FillInt16Array(VDFValues, 10, 2, data.values(4).Substring(0, 3))
                                VDFValues = FillInt16Array(VDFValues, 12, 5, data.values(4).Substring(3, 10))
                                VDFValues = FillInt16Array(VDFValues, 17, 1, data.values(4).Substring(13, 1)) 'squit
                                VDFValues = FillInt16Array(VDFValues, 18, 8, data.values(4).Substring(14, 15)) 'anlgrpnr
                            Catch ex As Exception
                                resString = "EX10: " & ex.ToString & vbCrLf & resString
                            End Try

                        ' Every E2LTCAI item writes the same words 26..47, so only the last item
                        ' of the IDOC remains.
                        Case "E2LTCAI"
                            Try
                                data.values(4) = LSet(data.values(4), 45)
                                VDFValues = FillInt16Array(VDFValues, 26, 2, data.values(4).Substring(0, 4))
                                VDFValues = FillInt16Array(VDFValues, 28, 10, data.values(4).Substring(4, 20))
                                VDFValues = FillInt16Array(VDFValues, 38, 10, data.values(4).Substring(24, 20))
                            Catch ex As Exception
                                resString = "EX11: " & ex.ToString & vbCrLf & resString
                            End Try

                        Case Else
                            resString = "Unbekantes Segment im IDOC WMCAID01: " & data.values(1) & vbCrLf & resString
                    End Select

                Next


                Dim FoundGR As Integer = 0
                Dim FoundPV As Integer = 0
                Dim Gefunden As Boolean = False

                SyncLock WMCATO_VDFAddress
                    Gefunden = FindFirstFreeVDFVar(FoundGR, FoundPV, Mod_DRANETRA.WMCATO_VDFAddress)

                    If Gefunden Then WMCATO_VDFAddress(FoundGR.ToString("D3") & "/" & FoundPV.ToString("D3")) = False
                End SyncLock


                If Gefunden Then
                    resString = FoundGR & "/" & FoundPV & " WMCATO " & Now.Second & vbCrLf & resString
                    Mod_DRANETRA.Create_CB_Array(FoundGR, FoundPV, 0, 50, VDFValues)
                Else
                    'Logfile
                    resString = "no free VDF Variables at the moment data lost" & vbCrLf & resString
                End If

            ' 171 words, sent with Anzahl 170 (words 0..169).
            Case "ZWMLAGP"
                ReDim VDFValues(170)
                For i As Integer = 0 To 170
                    VDFValues(i) = 0
                Next

                VDFValues(0) = 1 'Lebenszeichen
                VDFValues(9) = inbound.counter

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.Timestamp.Ticks)), Short())

                    VDFValues(1) = intAry(0)
                    VDFValues(2) = intAry(1)
                    VDFValues(3) = intAry(2)
                    VDFValues(4) = intAry(3)
                Catch ex As Exception
                    resString = "EX TimeStamp: " & ex.ToString & vbCrLf & resString
                End Try

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.DOCNUM)), Short())

                    VDFValues(5) = intAry(0)
                    VDFValues(6) = intAry(1)
                    VDFValues(7) = intAry(2)
                    VDFValues(8) = intAry(3)
                Catch ex As Exception
                    resString = "EX DOCNUM: " & ex.ToString & vbCrLf & resString
                End Try
                For Each data As IDOCVALUES In inbound.Values
                    Select Case data.values(1)
                        Case "ZWMLAGP000"
                            Try
                                ' Padded to 21 characters, filling words 10..22.
                                data.values(4) = LSet(data.values(4), 21)
                                VDFValues = FillInt16Array(VDFValues, 10, 2, data.values(4).Substring(0, 3))
                                VDFValues = FillInt16Array(VDFValues, 12, 2, data.values(4).Substring(3, 3))
                                VDFValues = FillInt16Array(VDFValues, 14, 5, data.values(4).Substring(6, 10))
                                VDFValues = FillInt16Array(VDFValues, 19, 2, data.values(4).Substring(16, 3))
                                VDFValues = FillInt16Array(VDFValues, 21, 1, data.values(4).Substring(19, 1))
                                VDFValues = FillInt16Array(VDFValues, 22, 1, data.values(4).Substring(20, 1))
                            Catch ex As Exception
                                resString = "EX12: " & ex.ToString & vbCrLf & resString
                            End Try


                        Case "ZWMPLPO000"
                            Try
                                data.values(4) = LSet(data.values(4), 60)
                                ' The first two characters number the item, and item n fills a
                                ' 29-word block at 23 + (n - 1) * 29: item 1 takes words 23..51,
                                ' item 5 words 139..167. A higher number, or 0, reaches past the
                                ' array, where FillInt16Array logs EX12 and stops at the first bad
                                ' index; words from 170 on are not sent anyway.
                                If IsNumeric(data.values(4).Substring(0, 2).Trim) Then
                                    Dim num As Integer = CInt(data.values(4).Substring(0, 2).Trim)
                                    VDFValues = FillInt16Array(VDFValues, 23 + ((num - 1) * 29), 1, data.values(4).Substring(0, 2))
                                    VDFValues = FillInt16Array(VDFValues, 24 + ((num - 1) * 29), 10, data.values(4).Substring(2, 20))
                                    VDFValues = FillInt16Array(VDFValues, 34 + ((num - 1) * 29), 4, data.values(4).Substring(22, 8)) 'Menge
                                    VDFValues = FillInt16Array(VDFValues, 38 + ((num - 1) * 29), 9, data.values(4).Substring(30, 18))
                                    VDFValues = FillInt16Array(VDFValues, 47 + ((num - 1) * 29), 5, data.values(4).Substring(48, 10))
                                Else
                                    resString = "Can't read LGNUM -> ZWMPLO lost " & data.values(4) & vbCrLf & resString
                                End If
                            Catch ex As Exception
                                resString = "EX13: " & ex.ToString & vbCrLf & resString
                            End Try

                        Case Else
                            resString = "Unbekantes Segment im IDOC ZWMLAGP" & data.values(1) & vbCrLf & resString
                    End Select
                Next


                Dim FoundGR As Integer = 0
                Dim FoundPV As Integer = 0
                Dim Gefunden As Boolean = False

                SyncLock ZWMLAGP_VDFAddress
                    Gefunden = FindFirstFreeVDFVar(FoundGR, FoundPV, Mod_DRANETRA.ZWMLAGP_VDFAddress)

                    If Gefunden Then ZWMLAGP_VDFAddress(FoundGR.ToString("D3") & "/" & FoundPV.ToString("D3")) = False
                End SyncLock


                If Gefunden Then
                    resString = FoundGR & "/" & FoundPV & " ZWMLAGP " & Now.Second & vbCrLf & resString
                    Mod_DRANETRA.Create_CB_Array(FoundGR, FoundPV, 0, 170, VDFValues)
                Else
                    'Logfile
                    resString = "no free VDF Variables at the moment data lost" & vbCrLf & resString
                End If


            ' 21 words, sent with Anzahl 20 (words 0..19).
            Case "ZNIO"
                ReDim VDFValues(20)
                For i As Integer = 0 To 20
                    VDFValues(i) = 0
                Next

                VDFValues(0) = 1 'Lebenszeichen
                VDFValues(9) = inbound.counter

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.Timestamp.Ticks)), Short())
                    VDFValues(1) = intAry(0)
                    VDFValues(2) = intAry(1)
                    VDFValues(3) = intAry(2)
                    VDFValues(4) = intAry(3)
                Catch ex As Exception
                    resString = "EX TimeStamp: " & ex.ToString & vbCrLf & resString
                End Try

                Try
                    Dim intAry() As Short = CType(ByteArrayToInt16Array(System.BitConverter.GetBytes(inbound.DOCNUM)), Short())
                    VDFValues(5) = intAry(0)
                    VDFValues(6) = intAry(1)
                    VDFValues(7) = intAry(2)
                    VDFValues(8) = intAry(3)
                Catch ex As Exception
                    resString = "EX DOCNUM: " & ex.ToString & vbCrLf & resString
                End Try

                For Each data As IDOCVALUES In inbound.Values
                    Select Case data.values(1)
                        Case "ZNIO000"
                            Try
                                data.values(4) = LSet(data.values(4), 20)
                                ' 19 characters go into 10 words, so the last word ends in a
                                ' space.
                                VDFValues = FillInt16Array(VDFValues, 10, 10, data.values(4).Substring(0, 19)) 'NDS Bereich
                            Catch ex As Exception
                                resString = "EX15: " & ex.ToString & vbCrLf & resString
                            End Try
                        Case Else
                            resString = "Unbekantes Segment im IDOC ZNIO " & data.values(1) & vbCrLf & resString
                    End Select
                Next
                Dim FoundGR As Integer = 0
                Dim FoundPV As Integer = 0
                Dim Gefunden As Boolean = False

                SyncLock ZNIO_VDFAddress
                    Gefunden = FindFirstFreeVDFVar(FoundGR, FoundPV, Mod_DRANETRA.ZNIO_VDFAddress)
                    If Gefunden Then ZNIO_VDFAddress(FoundGR.ToString("D3") & "/" & FoundPV.ToString("D3")) = False
                End SyncLock
                If Gefunden Then
                    resString = FoundGR & "/" & FoundPV & " ZNIO " & Now.Second & vbCrLf & resString

                    Mod_DRANETRA.Create_CB_Array(FoundGR, FoundPV, 0, 20, VDFValues)

                Else
                    'Logfile
                    resString = "no free VDF Variables at the moment data lost" & vbCrLf & resString

                End If

            ' An unknown type gets no callback and marks no variable.
            Case Else
                resString = "Unbekantes IDOC: " & inbound.IDOCTYP.Trim & vbCrLf & resString
        End Select
    End Sub

    ''' <summary>
    ''' Returns the first key whose value is True in sorted order, i.e. the lowest group, then the
    ''' lowest PV. With an empty list or no free key it returns False and leaves GR and PV as they
    ''' were. Each caller in IDOCInbound holds the list's lock across this call and the marking.
    ''' </summary>
    Private Function FindFirstFreeVDFVar(ByRef GR As Integer, ByRef PV As Integer, ByVal ConnectedVarList As SortedList(Of String, Boolean)) As Boolean
        Try
            For Each Value As KeyValuePair(Of String, Boolean) In ConnectedVarList
                If Value.Value Then
                    ' Substring(4, 3) skips the "/" at position 3, so "003/017" gives GR 3 and PV
                    ' 17.
                    GR = CInt(Value.Key.Substring(0, 3))
                    PV = CInt(Value.Key.Substring(4, 3))
                    Return True
                End If
            Next
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Writes value into length words from index on, two ANSI bytes per word with the first as high
    ''' byte, and returns the same array. Value "ABC" with length 2 becomes "ABC " and the words
    ''' &amp;H4142 and &amp;H4320. An index outside the array is logged as EX12, and the words
    ''' written before it stay.
    ''' </summary>
    Private Function FillInt16Array(ByVal array() As Short, ByVal index As Integer, ByVal length As Integer, ByVal value As String) As Short()
        Try
            ' LSet pads with spaces or cuts to exactly length * 2 characters.
            Dim sAsciArray() As Byte = System.Text.Encoding.Default.GetBytes(LSet(value, length * 2))
            For i As Integer = 0 To length - 1
                ' ToInt16 reads little-endian, so putting byte i*2+1 first makes byte i*2 the high
                ' byte.
                array(index + i) = BitConverter.ToInt16(New Byte() {sAsciArray((i * 2) + 1), sAsciArray(i * 2)}, 0)
            Next
        Catch ex As Exception
            resString = "EX12: " & ex.ToString & vbCrLf & resString
        End Try
        Return array
    End Function

    ''' <summary>
    ''' Refresh mode codes for the Modus byte read from VDF.bin.
    ''' </summary>
    Enum VDF_Modus As Byte
        ' 0..1 = Aus/an oder Ein
        Zyklisch = 0 ' = 21 1...1 sek
        StartBildbezogenZyklisch = 1 'keine implementation
        Ereignis = 2 'Wert oder Zustand'
        Fifo_Tabelle = 3 'Datei, 50'
        Nur_Schreiben = 4 'Datei, 50'
        Schreiben_1mal_lesen = 5 'Datei, 50'
        DDE_Block = 6 'keine implemetation'
        BildbezogenZyklisch = 7 'keine implementation'
        BildbezogenZyklisch_Index = 8 'keine implementation'
    End Enum

End Module
