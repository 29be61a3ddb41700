' Drives one device link over a serial port or TCP and answers the host's jobs from cached status
' data. The host sets HostCallBack, calls DRANETRA_INIT once to pick the transport, then calls
' DRANETRA_Auftrag once per job. DRANETRA_Auftrag starts a background reader (TCPComm or
' SeriellCommunicationThread) when no link is alive and copies cached values into MyArray. The
' reader acknowledges STX frames and passes their F and N bytes and payload to
' AnalyseReceivedData, which sets bits in the Shared arrays under per-array locks. Frames from
' getTransactionBuffer wait in the Shared CommandList and go out one per reader pass after an
' ENQ/ACK exchange.
Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' Standard Driver DRANETRA_112 für:
'''   ABI MC 1500 Schnittstelle
'''   Version 1.0
'''   Status - Fertiggestellt
'''   Protokoll - Standard
'''   Projekt   : KSIF+
''' </summary>
Public Class DRANETRA_Type : Implements Schnittstellen.iDRANETRA_Type

#Region "Definitionen"
    'Verbindung zur Kernapplikation
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' Job data array exchanged with the host: DRANETRA_Auftrag copies the caller's iVKKDat into it
    ''' from index 0 and writes result values from index 30 upward, and every host callback,
    ''' including log lines, passes it along. Its 301 elements (0..300) limit how long iVKKDat may
    ''' be.
    ''' </summary>
    Dim MyArray() As Short = New Short(300) {}
    Dim incoming() As Short = New Short(300) {}
    ''' <summary>
    ''' Number of the current job, handed back in DRANETRA_AuftragFertig; each DRANETRA_Auftrag call
    ''' overwrites it.
    ''' </summary>
    Private m_AuftragNR As Short
    Private Const Version As String = "ABI MC 1500 v1.0.1"
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed back with every host callback so results and log
    ''' lines are attributed to this channel.
    ''' </summary>
    Private m_KanalNR As Short
    Public initDone As Boolean = False
    ''' <summary>
    ''' Taken from iVKKInit(4) and treated as seconds. DRANETRA_Auftrag reports error 10010 after
    ''' more than twice this long without traffic. Both communication loops queue a Null_Befehl
    ''' frame after more than twice this plus one second. With 5, the thresholds are 10 s and 11 s.
    ''' </summary>
    Private Fehlertoleranz As Short     'max. Empfangszeitüberschreitung

    ''' <summary>
    ''' Variablen
    ''' </summary>
    Private Zeile As Short
    Private Counter As Integer = 0

    'Prozess Namen
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    'Seriell / TCP
    Private TCPMode As Boolean = False
    'TCP
    Private TCPClient As Net.Sockets.TcpClient
    ''' <summary>
    ''' Network stream of the current TCP connection; only TCPComm reads, writes and closes it, and
    ''' it is set to Nothing when that thread ends.
    ''' </summary>
    Private Stream As Net.Sockets.NetworkStream
    Private TCPThread As Threading.Thread
    'Seriell
    Private _SerialPort As SerialPort
    ''' <summary>
    ''' Kept so OpenSeriellPort can tell whether a serial reader was started before, and abort it if
    ''' a reopened port does not report open within one second.
    ''' </summary>
    Private SerialThread As Threading.Thread
    ''' <summary>
    ''' Port number from iVKKInit(1); DRANETRA_Auftrag reopens "COM" &amp; COMPort with the same
    ''' 19200 8N1 settings whenever the serial reader is not alive.
    ''' </summary>
    Private COMPort As Integer = 1
    ''' <summary>
    ''' Milliseconds both receive paths wait for the rest of a frame after its header; when it
    ''' expires the partial frame is dropped without any answer to the peer.
    ''' </summary>
    Private ReadTimeout As Integer = 500
    'Zeitpunkt des letzten Empfangs
    Private Shared LastReceiveTime As DateTime
    'Thread Start Flag
    Private starting As Boolean = True
    ''' <summary>
    ''' IP and Port are set from gAuftrag.ServerName in DRANETRA_Auftrag before the TCP thread
    ''' starts; TCPComm reads them only when connecting.
    ''' </summary>
    Private IP As String
    Private Port As Integer
    ''' <summary>
    ''' True when the current culture parses "3.14" back to 3.14, i.e. uses '.' as decimal
    ''' separator.
    ''' </summary>
    Private Punkt As Boolean            'Flag für die DeutschSimulation (ändern von . und ,)

    Dim ErrorStatus As Boolean = False
    Dim ErrorNumber As Short
    Dim FehlerMeldung As String
    ''' <summary>
    ''' Holds the fields of the most recent job only; each DRANETRA_Auftrag call overwrites it
    ''' before anything reads it.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean

    ''' <summary>
    ''' Job description filled from fixed iVKKDat slots in DRANETRA_Auftrag: Auftragstyp 1, GR 13,
    ''' PV 14, VarTyp 15, Station 22, Datenbereich 23, Offset 24, Anzahl 25. ServerName is trimmed
    ''' and, for TCP, holds the host with an optional ':port'. AuffrischModus and VarZeit are not
    ''' assigned there.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure

    Private IsRunning As Boolean
    Private BinNochDran As Boolean

    Public FehlerStation(256) As FehlerStationType

    ''' <summary>
    ''' F_Feld Befehle
    ''' </summary>
    Private Enum F_Feld_Befehl As Byte
        ''' <summary>
        ''' Values written into the F byte (index 5) of outgoing frames. Protokollerweiterung also
        ''' marks an extended frame, where index 5 holds &amp;HF and the real F value moves to index
        ''' 6. The receivers test index 5 of incoming frames against it.
        ''' </summary>
        Protokollerweiterung = &HF
        ''' <summary>
        ''' Queued with an empty payload by both communication loops as a keep-alive after a long
        ''' silence.
        ''' </summary>
        Null_Befehl = &H80
        Befehle = &H88
        ''' <summary>
        ''' RunCommand sends every selector with this F value; the first payload byte picks which
        ''' status set is requested.
        ''' </summary>
        Statusdaten_anfordern = &H83
        Steuerdaten_senden = &H89
        Ereignisspeicher_anfordern = &HA0
        Datum_Zeit_anfordern = &HA8
        Texte_anfordern_Sicherungsbereiche = &HB0
        Texte_anfordern_Meldebereiche = &HB1
        Texte_anfordern_Meldergruppen = &HB2
        Texte_anfordern_Allgemein = &HB1
        Texte_programmieren_Sicherungsbereiche = &HB8
        Texte_programmieren_Meldebereiche = &HB9
        Texte_programmieren_Meldergruppen = &HBA
        Texte_programmieren_Allgemein = &HBB
        Parameter_anfordern_MG_Parameter_Auszug = &HC1
        Parameter_anfordern_MG_Parameter_Auszug2 = &HDA
        Parameter_anfordern_Funktionsausbau_Zentrale = &HDB
    End Enum

    ''' <summary>
    ''' F_Feld Meldung
    ''' </summary>
    Private Enum F_Feld_Meldung As Byte
        ''' <summary>
        ''' Values of the F byte (index 5) of received frames, matched in AnalyseReceivedData; the N
        ''' byte that follows often selects a half or block of a larger table.
        ''' </summary>
        Lebensmeldung = &H0
        ''' <summary>
        ''' Its N byte carries an error code 1..11, which AnalyseReceivedData reports as error 10600
        ''' plus that code.
        ''' </summary>
        Quittung = &H3
        Protokoll_Protokollerweiterung = &HF
        ''' <summary>
        ''' Single event frames whose first four payload bytes go to AnalyseReceivedMeldung.
        ''' </summary>
        Meldungen = &H10
        Status_Sicherungsbereich = &H20
        Status_Meldebereiche_Ruhe_Offen = &H21
        Status_Meldebereiche_Auslösung = &H22
        Status_Meldebereiche_Ein_Aus = &H23
        Status_Meldergruppen_Ruhe_Offen = &H24
        Status_Meldergruppen_Auslösung = &H25
        Status_Meldergruppen_Ein_Aus = &H26
        Status_Störungen = &H27
        Status_Sabotagen_Zentrale = &H28
        Status_Sabotagen_MBUS = &H29
        Status_Anschaltung_MBUS = &H2A
        Status_Meldergruppen_Ausl_Sabotage = &H2B
        Status_Meldergruppen_Servicebetrieb = &H2C
        Status_Meldebereiche_Ausl_Sabotage = &H2D
        Status_Schaltfunktion_Dauer = &H2E
        Status_Relais = &H2F
        Status_Meldergruppen_Störung = &H31
        Status_Netzwerk_Sammelstatus2 = &H33
        ''' <summary>
        ''' The largest frame handled: one payload carries the area words, both fault words and
        ''' packed region and group states, starting at payload index 7.
        ''' </summary>
        Status_Netzwerk_Sammelstatus1 = &H35
        Status_Sammelstatus2_Meldergruppen = &H36
        Status_Sammelstatus2_Sicherungsbereich = &H37
        Status_Sammelstatus2_Störung_Sabotage = &H38
        Status_Sammelstatus1_IMT_ZK = &H3C
        Status_Status_IMT = &H3D
        Status_Sammelstatus1_BC6X_ZK = &H3E
        Status_Sammelstatus2_IMT_in_Funktion = &H45
        Status_Sondertage = &H46
        Status_Zeitzonen = &H47
        Status_Meldergruppen_Revision = &H4C
        Status_Meldergruppen_Revision_Ok = &H4D

        ''' <summary>
        ''' Of the codes from here on, only Texte_Meldergruppen and the two group parameter codes
        ''' change stored data.
        ''' </summary>
        Status2 = &H1F
        Ereignisspeicher = &H30
        DatumUhrzeit = &H32
        Texte_Sicherungsbereiche = &H40
        Texte_Meldebereiche = &H41
        Texte_Meldergruppen = &H42
        Texte_Allgemein = &H43
        Parameter_Meldergruppen_Auszug = &H51
        Parameter_MG_Parameter_Auszug2 = &H6A
        Parameter_Funktionsausbau_Zentrale = &H6B
    End Enum

    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure

    ''' <summary>
    ''' First payload byte of a Meldungen frame. AnalyseReceivedMeldung matches the two group values
    ''' and Meldebereich through this enum, and the fault sources &amp;H10..&amp;H1C by their raw
    ''' numbers.
    ''' </summary>
    Private Enum Meldungskennung As Byte
        Meldergruppe_1_256 = &H0
        Meldergruppe_256_512 = &H1
        Batterie = &H10
        Netzspannung = &H11
        Systemspannung_12V = &H12
        Systemuhr = &H13
        Parameterspeicher = &H15
        I_BUS_Sammelstörung = &H16
        M_BUS_Leitungsbruch = &H17
        Übertragungsgerät = &H18
        Protokolldrucker = &H19
        Kommunikation = &H1A
        I_BUS = &H1B
        Externe_Geräte = &H1C
        Pufferbatterie = &H1D
        Funkmelder_Batteriestörung = &H1E
        Funkmelder_Fremdsignal = &H1F
        Funkmelder_Übertragung = &H20
        Meldergruppe_Ext_Aus_Störung = &H21
        Speicherkarte_15376 = &H22
        Netzladeteil = &H23
        M_BUS_LAM_Deckelkontakt = &H40
        M_BUS_LAM_Übertragung = &H41
        M_BUS_BLM_Deckelkontakt = &H42
        M_BUS_BLM_Übertragung = &H43
        M_BUS_RLM_Deckelkontakt = &H44
        M_BUS_RLM_Übertragung = &H45
        Blockschloss_Bohrschutz = &H46
        Blockschloss_Schaltleitung = &H47
        P_BUS_Gerät_Deckelkontakt = &H48
        P_BUS_Gerät_Übertragung = &H49
        Opt_Extern_Signalgeber = &H4A
        Akust_Extern_Signalgeber_1 = &H4B
        Akust_Extern_Signalgeber_2 = &H4C
        Deckelkontakt_Zentrale = &H4D
        Falschcode = &H4E
        Funkmelder_Deckelkontakt = &H4F
        P_BUS_Gerät_Erw_Deckelkontakt = &H50
        P_BUS_Gerät_Erw_Übertragung = &H51
        P_BUS_Gerät_Versorgungsspannung = &H52
        P_BUS_Gerät_Schaltfunktion = &H52
        P_BUS_Gerät_Selbsttest = &H53
        P_BUS_Gerät_Abdeckung = &H54
        P_BUS_Gerät_Verschmutzung = &H55
        P_BUS_Gerät_Temperatur = &H56
        P_BUS_Gerät_Strom = &H57
        P_BUS_Gerät_Batterieladekreis = &H58
        P_BUS_Gerät_Ausgang_ext_Verbraucher = &H59
        P_BUS_Gerät_ext_Energiequelle = &H5A
        P_BUS_Gerät_EV_Einrichtung = &H5B
        P_BUS_Gerät_Entladeschluss = &H5C
        P_BUS_Gerät_Batterie = &H5D
        P_BUS_Geräte_Leserschnittstelle = &H5E
        P_BUS_Geräte_Kommunikation = &H5F
        Meldebereich = &H70
        Sicherungsbereich = &H80
        System = &H90
        Schaltfunktion_Dauer = &HA0
        Schaltfunktion_Zeit = &HA1
        Ausführung_Schaltzeit = &HA2
        Revision = &HA3
        Schaltfunktion_ZK = &HA4
        System_ÜG_Meldung = &HA5
        System_ÜG_Status = &HA6
        Funkmelder_Schaltbefehl = &HA7
        Relais = &HA7
        Schaltfunktion_IMT = &HA8
        P_BUS_Bedienteil_BC08_16 = &HAF
        P_BUS_LCD_Bedienteil_BC80_85 = &HB0
        P_BUS_ID_Bedienteil_BC600_700 = &HB2
        P_BUS_ID_Bedienteil_BC600_700_IMT_1_64 = &HB2
        P_BUS_ID_Bedienteil_BC600_700_IMT_1_64_oB = &HB3
        P_BUS_ID_Bedienteil_BC600_700_IMT_65_128 = &HB4
        P_BUS_ID_Bedienteil_BC600_700_IMT_65_128_oB = &HB5
        P_BUS_ID_Bedienteil_BC600_700_IMT_129_192 = &HB6
        P_BUS_ID_Bedienteil_BC600_700_IMT_129_192_oB = &HB7
        P_BUS_ID_Bedienteil_BC600_700_IMT_193_256 = &HB8
        P_BUS_ID_Bedienteil_BC600_700_IMT_193_256_oB = &HB9
        P_BUS_ID_Bedienteil_BC600_700_IMT_257_320 = &HBA
        P_BUS_ID_Bedienteil_BC600_700_IMT_257_320_oB = &HBB
        P_BUS_ID_Bedienteil_BC600_700_IMT_321_384 = &HBC
        P_BUS_ID_Bedienteil_BC600_700_IMT_321_384_oB = &HBD
        P_BUS_ID_Bedienteil_BC600_700_IMT_385_448 = &HBE
        P_BUS_ID_Bedienteil_BC600_700_IMT_385_448_oB = &HBF
        P_BUS_ID_Bedienteil_BC600_700_IMT_449_512 = &HC0
        P_BUS_ID_Bedienteil_BC600_700_IMT_449_512_oB = &HC1
        IMT_1 = &HC2
        IMT_2 = &HC3
        IMT_3 = &HC4
        IMT_4 = &HC5
        P_BUS_ID_Bedienteil_BC600_700_IMT_513_576 = &HD0
        P_BUS_ID_Bedienteil_BC600_700_IMT_513_576_oB = &HD1
        P_BUS_ID_Bedienteil_BC600_700_IMT_577_640 = &HD2
        P_BUS_ID_Bedienteil_BC600_700_IMT_577_640_oB = &HD3
        P_BUS_ID_Bedienteil_BC600_700_IMT_641_704 = &HD4
        P_BUS_ID_Bedienteil_BC600_700_IMT_641_704_oB = &HD5
        P_BUS_ID_Bedienteil_BC600_700_IMT_705_768 = &HD6
        P_BUS_ID_Bedienteil_BC600_700_IMT_705_768_oB = &HD7
        P_BUS_ID_Bedienteil_BC600_700_IMT_769_832 = &HD8
        P_BUS_ID_Bedienteil_BC600_700_IMT_769_832_oB = &HD9
        P_BUS_ID_Bedienteil_BC600_700_IMT_833_896 = &HDA
        P_BUS_ID_Bedienteil_BC600_700_IMT_833_896_oB = &HDB
        P_BUS_ID_Bedienteil_BC600_700_IMT_897_960 = &HDC
        P_BUS_ID_Bedienteil_BC600_700_IMT_897_960_oB = &HDD
        P_BUS_ID_Bedienteil_BC600_700_IMT_961_1024 = &HDE
        P_BUS_ID_Bedienteil_BC600_700_IMT_961_1024_oB = &HDF
    End Enum

    ''' <summary>
    ''' ASCII Codes
    ''' </summary>
    Private STX As Byte = &H2
    ''' <summary>
    ''' Framing bytes: STX opens a frame and is repeated at index 3, ETX closes it, ENQ asks for the
    ''' line, and ACK and NAK answer a request or a frame.
    ''' </summary>
    Private ETX As Byte = &H3
    Private ENQ As Byte = &H5
    Private ACK As Byte = &H6
    Private NAK As Byte = &H15
    Private CAN As Byte = &H18

    ' DRANETRA
    Private Shared ConnectPending As Boolean = False

    ''' <summary>
    ''' Queue of complete outgoing frames built by getTransactionBuffer. Being Shared, it is one
    ''' queue for every instance of the class. The communication threads hold CommandListLock for
    ''' the whole ENQ/ACK exchange, so a send can keep the lock for up to about twice Timeout1.
    ''' </summary>
    Private Shared CommandList As New Queue(Of Byte())
    Private Shared CommandListLock As New Object
    Private Shared SB_Lock As New Object
    ''' <summary>
    ''' Sixteen 16-bit area words, each written whole from two little-endian payload bytes (frames
    ''' &amp;H35 and &amp;H37) and read back by Datenbereich 0.
    ''' </summary>
    Private Shared SB(0 To 15) As Short
    Private Shared MB_Lock As New Object
    ''' <summary>
    ''' One word per region (128). Bits 0, 1, 2 and 3 come from frames &amp;H21, &amp;H22, &amp;H23
    ''' and &amp;H2D. The packed nibbles of &amp;H35 also write bits 0..2 and 8. Datenbereich 1
    ''' reads it.
    ''' </summary>
    Private Shared MB(0 To 127) As Short
    Private Shared MG_Lock As New Object
    ''' <summary>
    ''' One word per group; the per-bit frames fill slots 0..479 in two halves of 240. Bits: 0 from
    ''' &amp;H24, 1 &amp;H25, 2 &amp;H26, 3 &amp;H2B, 4 &amp;H2C, 5 &amp;H31, 6 &amp;H4C, 7
    ''' &amp;H4D. Bit 8 comes only from the packed nibble frames. Single events from
    ''' AnalyseReceivedMeldung also change bits 0..5.
    ''' </summary>
    Private Shared MG(0 To 511) As Short
    Private Shared MG_Config_Lock As New Object
    ''' <summary>
    ''' Per-group configuration, 480 entries indexed by group number; parameter frames replace whole
    ''' entries and text frames set the Text of one entry.
    ''' </summary>
    Private Shared MG_Config(0 To 479) As MGConfig
    Private Shared BC6x_Lock As New Object
    ''' <summary>
    ''' Thirty-two values stored one payload byte each, split into two halves selected by the N byte
    ''' of &amp;H3E.
    ''' </summary>
    Private Shared BC6x(0 To 31) As Short
    Private Shared Relais_Lock As New Object
    ''' <summary>
    ''' Eight of these 17 slots are filled, from frame &amp;H2F, each from two little-endian bytes.
    ''' </summary>
    Private Shared Relais(0 To 16) As Short


    Private Shared aktStoerungen_Lock As New Object
    ''' <summary>
    ''' Two fault words. Whole words come from &amp;H35 and &amp;H38. Single bits 0..9 of word 0
    ''' come from &amp;H27 and from fault events. Datenbereich 3 returns both words.
    ''' </summary>
    Private Shared aktStoerungen(0 To 1) As Short

    'Flag, to check if connection is established
    Private Shared TCPConAlive As Boolean = False
    ''' <summary>
    ''' Set True while the serial reader loop runs and False when it leaves; DRANETRA_Auftrag
    ''' reopens the port whenever it is False. Shared, so all instances see the same value.
    ''' </summary>
    Private Shared SeriellConAlive As Boolean = False
#End Region

    ''' <summary>
    ''' Must be assigned before DRANETRA_INIT, since INIT, writeDebug and every result or error path
    ''' call methods on m_DRANETRA_Status without checking it for Nothing.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Schnittstellenrtiebe initialisieren
    ''' </summary>
    ''' <param name="KanalNR">Anwendungs interne KanalNummer, keine Systemnummer!</param>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        '' speichern der KanalNR als globale Variable
        m_KanalNR = KanalNR

        ' Bit 0 of slot 19 switches debug mode on here; DRANETRA_Auftrag later sets or clears it
        ' from iVKKDat(29) on every job.
        If (iVKKInit(19) And 1) <> 0 Then
            DebugMode = True
        End If
        IsRunning = False
        BinNochDran = False

        ' Slot 4 is the silence tolerance in seconds used by the stall warning and the keep-alive;
        ' with 0 they fire after any silence longer than 0 s and 1 s respectively.
        Fehlertoleranz = iVKKInit(4)

        ' Slot 7 equal to 1 picks TCP. The connection is opened by the first DRANETRA_Auftrag,
        ' because host and port come from the job's server name. Any other value opens the serial
        ' port right away.
        If iVKKInit(7) = 1 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver TCP ", 0, MyArray)
            TCPMode = True
        Else
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver Seriell COM" & iVKKInit(1), 0, MyArray)
            TCPMode = False

            COMPort = iVKKInit(1)

            ' Fixed line settings: 19200 baud, 8 data bits, one stop bit, no parity. The COM
            ' number comes from slot 1, so 3 gives "COM3". On success the background reader is
            ' already running when INIT returns.
            If OpenSeriellPort("COM" & iVKKInit(1), 19200, 8, 1, Parity.None) Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "COM" & iVKKInit(1) & " 19200 8 N 1 opened", 0, MyArray)
            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "couldn't open COM" & iVKKInit(1), 0, MyArray)
            End If
        End If
        ' Starting the silence clock here keeps the first stall check from measuring from
        ' DateTime.MinValue, the default of an unset Shared DateTime.
        LastReceiveTime = DateTime.Now

        ' CDbl parses with the current culture, so "3.14" equals 3.14 only where '.' is the
        ' decimal separator; Punkt records which case holds.
        Dim Test As Double = 3.14
        If CDbl("3.14") = Test Then
            Punkt = True
        Else
            Punkt = False
        End If
    End Sub

#Region "Datei"

    ''' <summary>
    ''' Looks for DRANETRA_112_&lt;channel+1&gt;.ini in the folder of the executing assembly's first
    ''' module. KanalNR + 1 is added numerically before the string join, so channel 0 gives
    ''' DRANETRA_112_1.ini.
    ''' </summary>
    Private Sub ReadINI(ByVal KanalNR As Short)
        Dim FilePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        If System.IO.File.Exists(FilePath & "\DRANETRA_112_" & KanalNR + 1 & ".ini") Then
            Using col_sr As New System.IO.StreamReader(FilePath & "\DRANETRA_112_" & KanalNR + 1 & ".ini")
                While Not col_sr.EndOfStream
                    Try
                        Dim Line As String = col_sr.ReadLine()
                    Catch ex As Exception

                    End Try
                End While
            End Using
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Handles one host job. It records the job, makes sure a transport thread exists and copies
    ''' the job data into MyArray. If a link is alive, it answers read jobs (type 2) from the cached
    ''' arrays and acknowledges end jobs (type 3) through DRANETRA_AuftragFertig. Without a link it
    ''' reports either waiting (code 0) or error 10400.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        m_AuftragNR = AuftragNR
        gAuftrag.Station = iVKKDat(22)                      'interne Meldernummer
        gAuftrag.GR = iVKKDat(13)                           'Gruppe
        gAuftrag.PV = iVKKDat(14)                           'Platz / Steckplatz / Variable
        gAuftrag.VarTyp = iVKKDat(15)                       'Datentyp
        gAuftrag.Datenbereich = iVKKDat(23)                 'interner Datenbereich in der DRANETRA
        gAuftrag.Offset = iVKKDat(24)                       'Offset für die Einbehaltung der Reihenfolge im Draht
        gAuftrag.Anzahl = iVKKDat(25)
        ' Trimmed because ServerName is split on ':' into host and port; surrounding blanks would
        ' otherwise reach Connect.
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        If TCPMode Then
            ' ConnectPending stops a second connect attempt while TCPComm is still inside Connect;
            ' TCPComm clears it once connected and again when it ends.
            If Not (TCPConAlive Or ConnectPending) Then

                ' ServerName is host[:port]. A name ending in ':5301' connects to port 5301, and
                ' without a colon the port defaults to 5300. CInt throws on a non-numeric port
                ' part.
                Dim Netz() As String = gAuftrag.ServerName.Split(CChar(":"))
                IP = Netz(0)
                If Netz.Length > 1 Then
                    Port = CInt(Netz(1))
                Else
                    Port = 5300
                End If

                'Verbindungsaufbau
                TCPThread = New System.Threading.Thread(AddressOf TCPComm)
                TCPThread.IsBackground = True
                TCPThread.Start()
                ConnectPending = True
                Dim StartTime As DateTime = DateTime.Now

                ' Polls every 50 ms until TCPComm sets TCPConAlive. TimeSpan.Seconds is the
                ' whole-second part, so the wait ends once three full seconds have passed. A job
                ' whose connection is not up by then falls to the no-connection branch below.
                Do While Not TCPConAlive
                    Thread.Sleep(50)
                    If (DateTime.Now - StartTime).Seconds > 2 Then
                        Exit Do
                    End If
                Loop
                ' Resets the silence clock so the time spent connecting is not counted as silence.
                LastReceiveTime = DateTime.Now
            End If
        Else
            If Not SeriellConAlive Then
                ' Reopens with the fixed settings whenever no serial reader is alive, for example
                ' after the reader left its loop on an I/O error.
                OpenSeriellPort("COM" & COMPort, 19200, 8, 1, Parity.None)
                LastReceiveTime = DateTime.Now
            End If
        End If
        ' Copies the whole caller array; iVKKDat may hold at most 301 elements, the size of
        ' MyArray.
        For i As Short = 0 To UBound(iVKKDat)
            MyArray(i) = iVKKDat(i)
        Next

        ' Bit 0 of slot 29 sets DebugMode per job, overriding the value INIT derived from
        ' iVKKInit(19).
        If (iVKKDat(29) And 1) <> 0 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ' Either flag counts, and since both are Shared, a link opened by another instance also
        ' satisfies this check.
        If TCPConAlive Or SeriellConAlive Then
            Select Case gAuftrag.Auftragstyp
                Case 2
                    ' Stall warning 10010 after more than twice Fehlertoleranz seconds of silence;
                    ' the job is still answered from the cached values afterwards.
                    If (DateTime.Now - LastReceiveTime).TotalSeconds > Fehlertoleranz * 2 Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no messages received for " & (DateTime.Now - LastReceiveTime).TotalSeconds & " seconds - " & LastReceiveTime.ToLongTimeString, 10010, MyArray)
                    End If
                    ' Each readable area copies Anzahl consecutive cached words starting at Offset
                    ' into MyArray(30..). For example, Offset 4 and Anzahl 3 in area 0 copy SB(4),
                    ' SB(5) and SB(6) to MyArray(30..32). A request past the area's end is
                    ' reported instead of answered.
                    Select Case gAuftrag.Datenbereich
                        Case 0 'Sicherungsbereich &H80
                            ' 128 \ 8 = 16, the number of SB words, so Offset + Anzahl may not
                            ' exceed 16.
                            If gAuftrag.Anzahl + gAuftrag.Offset <= 128 \ 8 Then
                                For i As Integer = gAuftrag.Offset To gAuftrag.Offset + gAuftrag.Anzahl - 1
                                    ' Daten übergeben
                                    MyArray(30 + i - gAuftrag.Offset) = SB(i)
                                Next
                                ' Completion hands the filled MyArray back to the host and returns
                                ' at once, before the BinNochDran reset at the end.
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                ' Out-of-range requests get an area-specific error (10100, 10101,
                                ' 10102 or 10104) and no completion callback.
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")" & " Sicherungsbereich out of range", 10100, MyArray)
                            End If
                        Case 1 'Meldebereich  &H70
                            If gAuftrag.Anzahl + gAuftrag.Offset <= 1024 \ 8 Then
                                For i As Integer = gAuftrag.Offset To gAuftrag.Offset + gAuftrag.Anzahl - 1
                                    ' Daten übergeben
                                    MyArray(30 + i - gAuftrag.Offset) = MB(i)
                                Next
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")" & " Meldebereich out of range", 10101, MyArray)
                            End If
                        Case 2 'Meldergruppe
                            ' 3840 \ 8 = 480, the number of group words the status frames fill,
                            ' although MG itself has 512 slots.
                            If gAuftrag.Anzahl + gAuftrag.Offset <= 3840 \ 8 Then
                                For i As Integer = gAuftrag.Offset To gAuftrag.Offset + gAuftrag.Anzahl - 1
                                    ' Daten übergeben
                                    MyArray(30 + i - gAuftrag.Offset) = MG(i)
                                Next
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")" & " Meldegruppe out of range", 10102, MyArray)
                            End If
                        ' Area 3 ignores Offset and Anzahl and always returns both fault words at
                        ' MyArray(30) and MyArray(31).
                        Case 3 'Status
                            ' Daten übergeben
                            MyArray(30) = aktStoerungen(0)
                            MyArray(31) = aktStoerungen(1)

                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub

                        Case 4 'BC6x
                            If gAuftrag.Anzahl + gAuftrag.Offset <= 256 \ 8 Then
                                For i As Integer = gAuftrag.Offset To gAuftrag.Offset + gAuftrag.Anzahl - 1
                                    ' Daten übergeben
                                    MyArray(30 + i - gAuftrag.Offset) = BC6x(i)
                                Next
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")" & " BC6x out of range", 10104, MyArray)
                            End If
                        ' Unknown areas get error 10103 and no completion callback.
                        Case Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ")" & " Datenbereich nicht unterstützt", 10103, MyArray)
                    End Select
                ' Type 3 is acknowledged with the current MyArray without reading any cache; other
                ' job types produce no callback at all.
                Case 3
                    '102 - Auftragsende Signal an Driver senden
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)


            End Select

        Else
            ' ConnectPending still set means TCPComm is still trying to connect. That is reported
            ' as information (code 0) rather than as error 10400.
            If ConnectPending Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "waiting for connection", 0, MyArray)
            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "No connection - try to reconnect", 10400, MyArray)
            End If

        End If
        BinNochDran = False
    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
        Catch oTE As Threading.ThreadAbortException
            ' Thread Abort abfangen
        Catch oEX As Exception
            ' restliche Laufzeitfehler abfangen
        End Try
    End Sub
#Region "TCP Communication"

    ''' <summary>
    ''' Body of the TCP background thread. It connects once, then loops every 25 ms: first it serves
    ''' any incoming ENQ or frame, then, unless the peer holds the line, it pushes one queued
    ''' command. An IOException ends the loop. Finally always closes the stream and client and
    ''' clears TCPConAlive and ConnectPending, so the next DRANETRA_Auftrag can reconnect.
    ''' </summary>
    Private Sub TCPComm()
        Try
            TCPClient = New Net.Sockets.TcpClient
            ' Connect blocks until the peer accepts or refuses; a failure jumps to Finally with
            ' Stream still Nothing, and the Close there is caught.
            TCPClient.Connect(IP, Port)

            ' All reads and writes below go through this one stream.
            Stream = TCPClient.GetStream()

            writeDebug("TCP connection established to " & IP & ":" & Port, 2)
            ConnectPending = False
            ' Restarts the silence clock at connect time, so the keep-alive does not fire at once
            ' on a fresh link.
            LastReceiveTime = DateTime.Now
            Dim ENQSend As Boolean = False

            ' Within this method TCPClient is set to Nothing only in Finally, so the loop ends
            ' through the Exit Do on an IOException.
            Do While Not TCPClient Is Nothing

                ' TCPConAlive is raised on the first pass after connecting, which is what the wait
                ' loop in DRANETRA_Auftrag polls for.
                If TCPConAlive = False Then
                    TCPConAlive = True
                End If

                Try
                    ' DataAvailable checks without blocking; the first Read then takes exactly one
                    ' byte to decide what follows.
                    If Stream.DataAvailable Then
                        LastReceiveTime = DateTime.Now
                        ' Daten lesen

                        'Einlesen der eingehenden Daten
                        '1. Byte lesen (ENQ?)
                        Dim ReadBuffer(500) As Byte
                        ' ENQ asks for the line and STX starts a frame; any other first byte is
                        ' discarded.
                        Dim Bytes As Integer = Stream.Read(ReadBuffer, 0, 1)

                        If ReadBuffer(0) = ENQ Then
                            writeDebug("ENQ", 1)
                            ' Answering ENQ with ACK grants the peer the line. ENQSend then blocks
                            ' this side's own send until the peer's frame, starting with STX,
                            ' arrives and clears it.
                            Stream.Write(New Byte() {ACK}, 0, 1)
                            ENQSend = True
                            writeDebug("ACK", 0)
                        ElseIf ReadBuffer(0) = STX Then
                            ENQSend = False
                            writeDebug("STX", 1)

                            'Einlesen der eingehenden Daten
                            '2. Byte lesen (LaeneFeld)
                            Bytes = Stream.Read(ReadBuffer, 1, 2) + Bytes
                            ' Bytes counts everything read so far including the STX, so more than
                            ' 2 means both length bytes arrived. Read may return fewer bytes than
                            ' requested, which is why the loop below keeps reading.
                            If Bytes > 2 Then
                                ' len counts the bytes from the A field through the last payload
                                ' byte, so the whole frame is len + 6 bytes: four header bytes,
                                ' checksum and ETX. A frame with 4 payload bytes has len 7 and 13
                                ' bytes in total.
                                Dim len As Byte = ReadBuffer(1)
                                Dim len2 As Byte = ReadBuffer(2)
                                '3. Byte lesen (STX)
                                'alle anderen Lesen
                                Bytes = Stream.Read(ReadBuffer, 3, len + 5) + Bytes

                                ' The length byte is sent twice; if the copies differ the frame is
                                ' dropped without ACK or NAK.
                                If len = len2 Then
                                    'Vergleich Lenän und Lenän2
                                    Dim dtStartTime As DateTime = DateTime.Now
                                    ' Keeps reading until the full len + 6 bytes are in or
                                    ' ReadTimeout ms pass; on timeout the partial frame is dropped
                                    ' without an answer.
                                    Do Until (Bytes >= len + 6)
                                        If (DateTime.Now - dtStartTime).TotalMilliseconds < ReadTimeout Then
                                            Try
                                                If Stream.DataAvailable Then
                                                    Bytes = Stream.Read(ReadBuffer, Bytes, len + 5) + Bytes
                                                End If
                                            Catch eTimeOutEx As TimeoutException

                                            Catch ex As Exception

                                            End Try
                                        Else
                                            Exit Do
                                        End If
                                    Loop

                                    If Bytes >= len + 6 Then
                                        'Alle Bytes wurden eingelesen
                                        '4. Byte f
                                        Dim f As Byte = ReadBuffer(4)
                                        '5. Byte n
                                        Dim n As Byte = ReadBuffer(5)
                                        ' Hex dump of the received frame for the debug log; Hex
                                        ' gives no leading zero, so &H05 appears as 5.
                                        Dim ReadBufferString As String = ""
                                        For j As Integer = 0 To Bytes - 1
                                            ReadBufferString = ReadBufferString & Hex(ReadBuffer(j)) & " "
                                        Next
                                        writeDebug(ReadBufferString, 1)
                                        'Fehlerbehandlung
                                        If n = F_Feld_Befehl.Protokollerweiterung Then
                                            '6. Byte f2
                                            Dim f2 As Byte = ReadBuffer(6)
                                            ' In an extended frame index 5 is &HF, index 6 the
                                            ' real F field, 7 the N field and 8 a second N field;
                                            ' all three go to AnalyseReceivedData with ProtErw
                                            ' set.
                                            Dim n2 As Byte = ReadBuffer(7)
                                            Dim NL As Byte = ReadBuffer(8)
                                            ' Daten gets len - 3 bytes starting at index 7, so
                                            ' here it begins with the N and second N bytes, then
                                            ' the payload; the checksum is excluded. With len 9 it
                                            ' takes 6 bytes, indices 7..12.
                                            Dim Daten() As Byte = New Byte(len - 4) {}

                                            For i As Integer = 0 To len - 4
                                                Daten(0 + i) = ReadBuffer(7 + i)

                                            Next
                                            ' A failed extended parse is reported as 10013 with
                                            ' all four header fields in the text.
                                            If AnalyseReceivedData(f2, n2, Daten, True, NL) = True Then
                                                'alles ok, später eventuell weitere Aktionen
                                            Else
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error analysing received data package f: " & n & " f2: " & f2 & " n:" & n2 & " n2:" & NL, 10013, MyArray)
                                            End If

                                        Else
                                            '6. Byte n
                                            Dim n2 As Byte = ReadBuffer(6)
                                            ' Here f holds the A field (index 4), n the F field
                                            ' (index 5) and n2 the N field (index 6), the layout
                                            ' getTransactionBuffer builds. Daten takes len - 3
                                            ' bytes from index 7, exactly the payload: with len 7
                                            ' that is indices 7..10.
                                            Dim Daten() As Byte = New Byte(len - 4) {}

                                            For i As Integer = 0 To len - 4
                                                Daten(0 + i) = ReadBuffer(7 + i)

                                            Next
                                            If AnalyseReceivedData(n, n2, Daten) = True Then
                                                'alles ok, später eventuell weitere Aktionen
                                            Else
                                                ' A False result (unknown or unhandled F value, or
                                                ' an exception inside the analysis) is reported as
                                                ' 10012, but the frame is still acknowledged below.
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error analysing received data package f: " & n & " n:" & n2, 10012, MyArray)
                                            End If
                                        End If

                                        'Antwort
                                        Stream.Write(New Byte() {ACK}, 0, 1)
                                        writeDebug("ACK", 0)
                                    End If
                                End If
                            End If

                        End If

                    End If

                    ' Starts its own send only when the peer has not been granted the line; the
                    ' SyncLock keeps other threads from enqueuing while a frame is taken and sent.
                    If Not ENQSend Then
                        '           Daten holen und senden
                        SyncLock CommandListLock
                            Try
                                'Senden
                                If CommandList.Count > 0 Then
                                    'Start communication
                                    Stream.Write(New Byte() {ENQ}, 0, 1)
                                    writeDebug("ENQ", 0)
                                    ' Handshake for one queued frame: wait up to Timeout1 ms for
                                    ' ACK to the ENQ, then send the frame and wait up to Timeout1
                                    ' ms for ACK or NAK. NAK or any other byte ends the attempt. A
                                    ' frame leaves the queue only when the ENQ was answered with
                                    ' ACK.
                                    Dim StartTime As DateTime = DateTime.Now
                                    Dim ReceivedENQ As Boolean = False
                                    Dim ReceivedSTX As Boolean = False
                                    Do While (DateTime.Now - StartTime).TotalMilliseconds < Timeout1
                                        Try
                                            Dim ReadBuffer(1) As Byte
                                            If Stream.DataAvailable Then

                                                LastReceiveTime = DateTime.Now
                                                Dim bytes As Integer = Stream.Read(ReadBuffer, 0, 1)
                                                If ReadBuffer(0) = ACK Then
                                                    writeDebug("ACK", 1)
                                                    ReceivedENQ = True
                                                    'hole das erste kommando - und versende es!
                                                    Dim buffer() As Byte = CommandList.Dequeue
                                                    ' The frame is dequeued before its answer is known,
                                                    ' so it leaves the queue whether the peer answers
                                                    ' ACK, NAK or nothing.
                                                    Stream.Write(buffer, 0, buffer.Length)
                                                    ' A send also restarts the silence clock, so the
                                                    ' keep-alive fires only after a further silent
                                                    ' period.
                                                    LastReceiveTime = DateTime.Now
                                                    Dim DataString As String = ""
                                                    For j As Integer = 0 To buffer.Length - 1
                                                        DataString = DataString & Hex(buffer(j)) & " "
                                                    Next
                                                    writeDebug(DataString, 0)
                                                    Dim Sendzeit As DateTime = DateTime.Now
                                                    Do While (DateTime.Now - Sendzeit).TotalMilliseconds < Timeout1
                                                        Dim SendZeitDiff As Integer = (DateTime.Now - Sendzeit).TotalMilliseconds
                                                        Try
                                                            If Stream.DataAvailable Then

                                                                bytes = Stream.Read(ReadBuffer, 0, 1)
                                                                LastReceiveTime = DateTime.Now
                                                                If ReadBuffer(0) = ACK Then
                                                                    writeDebug("ACK", 1)
                                                                    ' Despite its name, ReceivedSTX records the ACK for
                                                                    ' the sent frame; together with ReceivedENQ it only
                                                                    ' decides whether the success line is logged.
                                                                    ReceivedSTX = True
                                                                    Exit Do
                                                                ElseIf ReadBuffer(0) = NAK Then
                                                                    writeDebug("NAK", 1)
                                                                    Exit Do
                                                                Else
                                                                    'Error 'unbekanntes Zeichen
                                                                    Exit Do
                                                                End If
                                                            End If
                                                        Catch eTimeOutEx As TimeoutException

                                                        Catch ex As Exception
                                                            Exit Do
                                                        End Try
                                                    Loop
                                                    ' Leaves the outer wait after one frame, so each
                                                    ' pass of the main loop sends at most one queued
                                                    ' command.
                                                    Exit Do
                                                ElseIf ReadBuffer(0) = NAK Then
                                                    writeDebug("NAK", 1)
                                                    Exit Do

                                                Else
                                                    'Error 'unbekanntes Zeichen
                                                    Exit Do
                                                End If
                                            End If
                                        Catch eTimeOutEx As TimeoutException

                                        Catch ex As Exception
                                            Exit Do
                                        End Try
                                    Loop

                                    ' Success is logged only when both the ENQ and the frame were
                                    ' acknowledged; failed attempts leave no log line of their
                                    ' own.
                                    If ReceivedENQ And ReceivedSTX Then
                                        writeDebug("Senden abgeschlossen", 1)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End SyncLock
                    End If

                Catch ex As IO.IOException
                    ' An IOException from the stream ends the loop; other exceptions are swallowed
                    ' and the loop continues.
                    Exit Do
                Catch ex As Exception

                End Try

                ' Keep-alive: after more than Fehlertoleranz * 2 + 1 seconds without traffic a
                ' Null_Befehl frame is queued. Because sending it resets LastReceiveTime, with
                ' Fehlertoleranz 5 one frame goes out after about every 11 s of silence.
                If (DateTime.Now - LastReceiveTime).TotalSeconds > Fehlertoleranz * 2 + 1 Then
                    SyncLock CommandListLock
                        CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Null_Befehl, 0, New Byte() {}, False))
                    End SyncLock
                End If
                ' A 25 ms pause between passes, so an idle connection is polled about 40 times a
                ' second.
                Threading.Thread.Sleep(25)
            Loop

            TCPConAlive = False
        Catch ex As Exception

        Finally
            Try
                Stream.Close()
            Catch ex2 As Exception

            End Try
            Try
                TCPClient.Close()
            Catch ex2 As Exception

            End Try
            TCPConAlive = False

            Stream = Nothing
            TCPClient = Nothing
            ' Clearing ConnectPending and TCPConAlive here lets DRANETRA_Auftrag start a new
            ' connection thread on its next call.
            ConnectPending = False
            writeDebug("TCP Thread stoped", 2)
        End Try

    End Sub

#End Region

#Region "Seriell Communication"

    ''' <summary>
    ''' Closes any previously opened port, drops all queued commands and opens PortName with the
    ''' given settings. If the port reports open, it starts a fresh background reader and returns
    ''' True. It returns False when Open throws, for example because the port is in use or missing,
    ''' and also when the port is not open afterwards.
    ''' </summary>
    Private Function OpenSeriellPort(ByVal PortName As String, ByVal BaudRate As Integer, ByVal DataBits As Integer, ByVal StopBits As Integer, ByVal SParity As Parity) As Boolean
        Try
            ' A port left from an earlier open is closed first, since a COM port cannot be opened
            ' twice.
            If Not _SerialPort Is Nothing Then
                If _SerialPort.IsOpen Then
                    _SerialPort.Close()
                End If
                _SerialPort = Nothing
            End If
            SyncLock CommandListLock
                ' Clearing the Shared queue discards commands queued by every instance, since they
                ' all use it.
                CommandList.Clear()
            End SyncLock

            _SerialPort = New SerialPort()

            ' A Read that waits longer than 750 ms throws TimeoutException, which the reader loop
            ' catches and ignores.
            _SerialPort.ReadTimeout = 750
            _SerialPort.PortName = PortName
            _SerialPort.BaudRate = BaudRate
            _SerialPort.DataBits = DataBits
            ' CType maps the integer to the StopBits enum, where 1 is StopBits.One.
            _SerialPort.StopBits = CType(StopBits, StopBits)
            _SerialPort.Parity = SParity

            _SerialPort.Open()
            Dim StopWatch As DateTime = DateTime.Now
            ' Only relevant when a reader was started before: it waits up to one second for the
            ' new port to report open and otherwise aborts the old reader thread.
            If Not SerialThread Is Nothing Then
                Do Until _SerialPort.IsOpen
                    Try
                        If (DateTime.Now - StopWatch).TotalSeconds > 1 Then

                            SerialThread.Abort()
                            writeDebug("open COM Port aborted", 2)
                            Exit Do
                        End If
                    Catch ex As Exception
                        writeDebug(ex.ToString, 2)
                        Exit Do
                    End Try
                Loop
            End If
            If _SerialPort.IsOpen Then
                ' Each successful open starts a new reader thread, and this reference replaces the
                ' previous one.
                SerialThread = New System.Threading.Thread(AddressOf SeriellCommunicationThread)
                SerialThread.IsBackground = True
                SerialThread.Start()
                Return True
            End If
        Catch ex As Exception
            writeDebug(ex.ToString, 2)
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Serial counterpart of TCPComm, looping every 100 ms while the port is open. Each pass reads
    ''' whatever bytes are waiting in one call, answers ENQ, and completes and analyses STX frames.
    ''' Otherwise it sends one queued frame with the same ENQ/ACK handshake. An IOException, or any
    ''' exception escaping the inner blocks, ends the loop. The flag is then cleared and the port
    ''' closed.
    ''' </summary>
    Private Sub SeriellCommunicationThread()
        Dim ENQSend As Boolean = False
        ' Marks the link alive for DRANETRA_Auftrag before the first read; the flag is Shared
        ' across instances.
        SeriellConAlive = True
        Do While _SerialPort.IsOpen

            Try
                ' Daten lesen

                'Einlesen der eingehenden Daten
                '1. Byte lesen (ENQ?)
                Dim ReadBuffer(500) As Byte
                Dim Bytes As Integer = 0
                Try
                    ' Reads only when bytes are waiting, so the loop never blocks on an idle line.
                    If _SerialPort.BytesToRead > 0 Then
                        LastReceiveTime = DateTime.Now
                        ' Unlike the TCP path, this takes up to 501 bytes at once, and
                        ' ReadBuffer(0) decides the frame type for the whole chunk; bytes after a
                        ' complete frame in the same chunk are not examined.
                        Bytes = _SerialPort.Read(ReadBuffer, 0, ReadBuffer.Length)
                        If ReadBuffer(0) = ENQ Then
                            writeDebug("ENQ", 1)
                            _SerialPort.Write(New Byte() {ACK}, 0, 1)
                            ENQSend = True
                            writeDebug("ACK", 0)
                        ElseIf ReadBuffer(0) = STX Then
                            writeDebug("STX", 1)
                            ' ENQSend is cleared as soon as a frame starts, even if the frame then
                            ' turns out incomplete.
                            ENQSend = False

                            'Einlesen der eingehenden Daten

                            If Bytes > 2 Then
                                ' The first chunk must hold at least three bytes to show both
                                ' length copies; a shorter chunk starting with STX is dropped.
                                Dim len As Byte = ReadBuffer(1)
                                Dim len2 As Byte = ReadBuffer(2)
                                'Vergleich Lenän und Lenän2
                                If len = len2 Then

                                    Dim dtStartTime As DateTime = DateTime.Now

                                    ' Later reads append at index Bytes, limited to the buffer's
                                    ' remaining space, so a frame of up to 501 bytes fits;
                                    ' ReadTimeout bounds the wait as on TCP.
                                    Do Until (Bytes >= len + 6)
                                        If (DateTime.Now - dtStartTime).TotalMilliseconds < ReadTimeout Then
                                            Try
                                                If _SerialPort.BytesToRead > 0 Then

                                                    Bytes = _SerialPort.Read(ReadBuffer, Bytes, ReadBuffer.Length - Bytes) + Bytes
                                                End If
                                            Catch eTimeOutEx As TimeoutException

                                            Catch ex As Exception

                                            End Try
                                        Else
                                            Exit Do
                                        End If
                                    Loop

                                    ' From here parsing matches the TCP path: index 5 the F field,
                                    ' 6 the N field, payload from 7.
                                    If Bytes >= len + 6 Then

                                        'Alle Bytes wurden eingelesen
                                        '4. Byte f
                                        Dim f As Byte = ReadBuffer(4)
                                        '5. Byte n
                                        Dim n As Byte = ReadBuffer(5)
                                        Dim ReadBufferString As String = ""
                                        For j As Integer = 0 To Bytes - 1
                                            ReadBufferString = ReadBufferString & Hex(ReadBuffer(j)) & " "
                                        Next
                                        writeDebug(ReadBufferString, 1)
                                        'Fehlerbehandlung
                                        If n = F_Feld_Befehl.Protokollerweiterung Then
                                            '6. Byte f2
                                            Dim f2 As Byte = ReadBuffer(6)
                                            Dim n2 As Byte = ReadBuffer(7)
                                            Dim NL As Byte = ReadBuffer(8)
                                            Dim Daten() As Byte = New Byte(len - 4) {}

                                            For i As Integer = 0 To len - 4
                                                Daten(0 + i) = ReadBuffer(7 + i)

                                            Next
                                            If AnalyseReceivedData(f2, n2, Daten, True, NL) = True Then
                                                'alles ok, später eventuell weitere Aktionen
                                            Else
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error analysing received data package f: " & n & " f2: " & f2 & " n:" & n2 & " n2:" & NL, 10013, MyArray)
                                            End If

                                        Else
                                            '6. Byte n
                                            Dim n2 As Byte = ReadBuffer(6)
                                            Dim Daten() As Byte = New Byte(len - 4) {}

                                            For i As Integer = 0 To len - 4
                                                Daten(0 + i) = ReadBuffer(7 + i)

                                            Next
                                            If AnalyseReceivedData(n, n2, Daten) = True Then
                                                'alles ok, später eventuell weitere Aktionen
                                            Else
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error analysing received data package f: " & n & " n:" & n2, 10012, MyArray)
                                            End If
                                        End If

                                        'Antwort
                                        _SerialPort.Write(New Byte() {ACK}, 0, 1)
                                        writeDebug("ACK", 0)

                                    End If
                                End If
                            End If

                        End If

                    End If

                Catch eTimeOutEx As TimeoutException

                Catch ex As IO.IOException
                    Exit Do
                Catch ex As Exception
                End Try

                ' Same ENQ, ACK, frame, ACK handshake as TCPComm, with Timeout1 bounding each wait
                ' and the lock held throughout.
                If Not ENQSend Then
                    '           Daten holen und senden
                    SyncLock CommandListLock
                        'Senden
                        Try

                            If CommandList.Count > 0 Then
                                'Start communication
                                _SerialPort.Write(New Byte() {ENQ}, 0, 1)
                                writeDebug("ENQ", 0)
                                Dim StartTime As DateTime = DateTime.Now
                                Dim ReceivedENQ As Boolean = False
                                Dim ReceivedSTX As Boolean = False
                                Do While (DateTime.Now - StartTime).TotalMilliseconds < Timeout1
                                    Try
                                        Dim ReadBuffer2(1) As Byte
                                        If _SerialPort.BytesToRead > 0 Then

                                            _SerialPort.Read(ReadBuffer2, 0, 1)
                                            If ReadBuffer2(0) = ACK Then
                                                writeDebug("ACK", 1)
                                                ReceivedENQ = True
                                                'hole das erste kommando - und versende es!
                                                Dim buffer() As Byte = CommandList.Dequeue
                                                _SerialPort.Write(buffer, 0, buffer.Length)
                                                LastReceiveTime = DateTime.Now
                                                Dim DataString As String = ""
                                                For j As Integer = 0 To buffer.Length - 1
                                                    DataString = DataString & Hex(buffer(j)) & " "
                                                Next
                                                writeDebug(DataString, 0)
                                                Dim Sendzeit As DateTime = DateTime.Now
                                                Do While (DateTime.Now - Sendzeit).TotalMilliseconds < Timeout1
                                                    Dim SendZeitDiff As Integer = (DateTime.Now - Sendzeit).TotalMilliseconds
                                                    Try
                                                        If _SerialPort.BytesToRead > 0 Then

                                                            _SerialPort.Read(ReadBuffer2, 0, 1)
                                                            If ReadBuffer2(0) = ACK Then
                                                                writeDebug("ACK", 1)
                                                                ReceivedSTX = True
                                                                Exit Do
                                                            ElseIf ReadBuffer2(0) = NAK Then
                                                                writeDebug("NAK", 1)
                                                                Exit Do
                                                            Else
                                                                'Error 'unbekanntes Zeichen
                                                                Exit Do
                                                            End If
                                                        End If
                                                    Catch eTimeOutEx As TimeoutException

                                                    Catch ex As Exception
                                                        Exit Do
                                                    End Try
                                                Loop
                                                Exit Do
                                            ElseIf ReadBuffer2(0) = NAK Then
                                                writeDebug("NAK", 1)
                                                Exit Do

                                            Else
                                                'Error 'unbekanntes Zeichen
                                                Exit Do
                                            End If
                                        End If
                                    Catch eTimeOutEx As TimeoutException

                                    Catch ex As Exception
                                        Exit Do
                                    End Try
                                Loop

                                If ReceivedENQ And ReceivedSTX Then
                                    writeDebug("Senden abgeschlossen", 1)
                                End If
                            End If
                        Catch ex As IO.IOException
                            ' An IOException while sending ends the reader loop, and with it the
                            ' link.
                            Exit Do
                        Catch ex As Exception

                        End Try
                    End SyncLock

                End If
            Catch eTimeOutEx As TimeoutException

            Catch ex As Exception
                Exit Do
            End Try

            ' Same keep-alive rule as TCPComm, checked every 100 ms here.
            If (DateTime.Now - LastReceiveTime).TotalSeconds > Fehlertoleranz * 2 + 1 Then
                SyncLock CommandListLock
                    CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Null_Befehl, 0, New Byte() {}, False))
                End SyncLock
            End If
            Threading.Thread.Sleep(100)
        Loop
        ' Clearing the flag lets the next DRANETRA_Auftrag reopen the port through
        ' OpenSeriellPort.
        SeriellConAlive = False
        Try
            If Not _SerialPort Is Nothing Then
                _SerialPort.Close()
                _SerialPort = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Analyze Received Data"
    ''' <summary>
    ''' Dispatches one received frame on its F field and updates the Shared caches, each write under
    ''' the lock of its array. Daten is the payload and NFeld the N byte; many status frames use
    ''' NFeld 1 to address the second half of a table. True means the frame was understood. The
    ''' caller reports False as error 10012 or 10013.
    ''' </summary>
    Private Function AnalyseReceivedData(ByVal FFeld As Byte, ByVal NFeld As Byte, ByVal Daten As Byte(), Optional ByVal ProtErw As Boolean = False, Optional ByVal NFeld2 As Byte = 0) As Boolean
        Try
            If ProtErw = False Then
                Select Case FFeld
                    Case F_Feld_Meldung.Lebensmeldung
                        ' Lebensmeldung carries nothing to store; receiving it already refreshed
                        ' LastReceiveTime in the reader.
                        Return True

                    Case F_Feld_Meldung.Quittung
                        Select Case NFeld
                            Case 1
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Funktion nicht definiert", 10601, MyArray)
                            Case 2
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Funktion nicht freigegeben", 10602, MyArray)
                            Case 3
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Nummerisches Feld ungültig", 10603, MyArray)
                            Case 4
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Unterfunktion nicht definiert", 10604, MyArray)
                            Case 5
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Zentrale ohne Zugriffsschutz", 10605, MyArray)
                            Case 6
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Zentrale mit Zugriffschutz", 10606, MyArray)
                            Case 7
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - IMT mit Zugriffschutz", 10607, MyArray)
                            Case 8
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - IMT ohne Zugriffschutz", 10608, MyArray)
                            Case 9
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Kommunikation/Fernzugang Aus bei Extern scharf", 10609, MyArray)
                            Case 10
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Kommunikation/Fernzugang Aus bei Intern scharf", 10610, MyArray)
                            Case 11
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received error code " & NFeld & " - Datensatz Länge ungültig", 10611, MyArray)
                        End Select
                        ' Codes outside 1..11 are ignored. The frame is accepted either way, so
                        ' the caller does not report it again.
                        Return True

                    Case F_Feld_Meldung.Meldungen
                        ' 0010: Meldungen pro Sicherungsbereich
                        '       Meldungskennung
                        '       Meldungsart
                        '       Sicherungsbereich
                        '       Meldungsnummer
                        Dim Sicherungsbereich As Byte = Daten(2)
                        ' Needs at least four payload bytes; a shorter payload throws, and the
                        ' outer Catch turns that into False.
                        Dim Meldungskennung As Byte = Daten(0)
                        Dim Meldungsart As Byte = Daten(1)
                        Dim Meldungsnummer As Byte = Daten(3)

                        Return AnalyseReceivedMeldung(Meldungskennung, Sicherungsbereich, Meldungsart, Meldungsnummer)

                    Case F_Feld_Meldung.Status_Sicherungsbereich
                        '0020: Statusdaten pro Sicherungsbereich
                        If Daten.Length = 32 Then
                            For i As Integer = 0 To 15
                                SyncLock SB_Lock
                                End SyncLock

                            Next
                        End If
                        Return True
                    Case F_Feld_Meldung.Status_Meldebereiche_Ruhe_Offen
                        '0021: Statusdaten Steuerdaten     (vorhanden) pro Meldebereich
                        '       Meldungen 1-8   (1 Byte) - Bitweise: 0 - geschlossen, 1 - Offen
                        For j As Integer = 0 To 15

                            ' Bit-table pattern used by most status frames: bit i of payload byte
                            ' j describes entry 8 * j + i, and the frame type decides which bit of
                            ' that word is set. Daten(2) = &H05 sets bit 0 of MB(16) and MB(18)
                            ' and clears it for MB(17) and MB(19)..MB(23). Sixteen bytes cover all
                            ' 128 regions.
                            For i As Integer = 0 To 7
                                SyncLock MB_Lock
                                    ' CByte(2 ^ i) turns the Double power into a one-bit mask from
                                    ' 1 up to 128.
                                    MB(8 * j + i) = SetBitInInt(MB(8 * j + i), 0, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next

                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Meldebereiche_Auslösung
                        '0022: Statusdaten Steuerdaten     (vorhanden) pro Meldebereich
                        For j As Integer = 0 To 15
                            For i As Integer = 0 To 7
                                SyncLock MB_Lock
                                    MB(8 * j + i) = SetBitInInt(MB(8 * j + i), 1, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Meldebereiche_Ein_Aus
                        '0023: Statusdaten Steuerdaten     (vorhanden) pro Meldebereich
                        For j As Integer = 0 To 15
                            For i As Integer = 0 To 7
                                SyncLock MB_Lock
                                    MB(8 * j + i) = SetBitInInt(MB(8 * j + i), 2, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True


                    Case F_Feld_Meldung.Status_Meldergruppen_Ruhe_Offen
                        '0024: Statusdaten Steuerdaten     (vorhanden) pro Meldergruppe
                        Dim offset As Integer = 0
                        ' NFeld 1 selects the second half: offset 240, so the 30 bytes cover
                        ' groups 240..479; any other NFeld writes groups 0..239. With NFeld 1, bit
                        ' 3 of Daten(2) updates MG(259).
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 0, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Meldergruppen_Auslösung
                        '0025: Statusdaten Steuerdaten     (vorhanden) pro Meldergruppe
                        '       Bitweise:  0 - Ruhe, 1 - Auslösung
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 1, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True


                    Case F_Feld_Meldung.Status_Meldergruppen_Ein_Aus
                        '0026: Statusdaten Steuerdaten     (vorhanden) pro Meldergruppe
                        '       Bitweise: 0 - geschlossen 1 - Offen
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 2, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    ' Maps selected bits of the first two payload bytes onto bits 0..9 of fault
                    ' word 0. The Daten(0) bits used are those with values 1, 2, 4, 32, 64 and
                    ' 128. The Daten(1) bits used are those with values 1, 2, 4 and 8.
                    Case F_Feld_Meldung.Status_Störungen
                        '0027: Störungen
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 0, (Daten(0) And 1) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 1, (Daten(0) And 2) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 2, (Daten(0) And 4) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 3, (Daten(0) And 32) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 4, (Daten(0) And 64) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 5, (Daten(0) And 128) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 6, (Daten(1) And 1) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 7, (Daten(1) And 2) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 8, (Daten(1) And 4) <> 0)
                        aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 9, (Daten(1) And 8) <> 0)

                    ' These codes have empty bodies; a VB Select does not fall through, so a
                    ' matching frame changes nothing and reaches the final Return False.
                    Case F_Feld_Meldung.Status_Sabotagen_Zentrale
                    Case F_Feld_Meldung.Status_Sabotagen_MBUS
                    Case F_Feld_Meldung.Status_Anschaltung_MBUS
                    ' Sabotage state per group goes to bit 3, with the same two-half layout as
                    ' &H24.
                    Case F_Feld_Meldung.Status_Meldergruppen_Ausl_Sabotage
                        '002B - Meldergruppen Auslösung - Sabotage
                        '       Bitweise: 0 Ruhe - 1 Auslösung
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 3, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Meldergruppen_Servicebetrieb
                        '002C - Meldergruppen Servicebetrieb
                        '       Bitweise: 0: Funktion ausgeschaltet / 1: Funktion eingeschaltet
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 4, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Meldebereiche_Ausl_Sabotage
                        '002D - Meldebereiche Auslösung - Sabotage
                        '       Bitweise:  0 - Ruhe / 1 - Auslösung
                        For j As Integer = 0 To 15
                            For i As Integer = 0 To 7
                                SyncLock MB_Lock
                                    MB(8 * j + i) = SetBitInInt(MB(8 * j + i), 3, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True
                    Case F_Feld_Meldung.Status_Schaltfunktion_Dauer

                    Case F_Feld_Meldung.Status_Relais
                        '002F - Relais-Status
                        SyncLock Relais_Lock
                            For i As Integer = 0 To 7
                                ' Sixteen payload bytes give eight relay words, each from a
                                ' little-endian pair via B2I; Daten(0) and Daten(1) form
                                ' Relais(0).
                                Relais(i) = B2I(Daten(2 * i), Daten(2 * i + 1))
                            Next
                        End SyncLock
                        Return True

                    Case F_Feld_Meldung.Status_Meldergruppen_Störung
                        'Statusdaten pro Meldergruppe
                        'Bitweise: 0 - ok, 1 - Störung
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 5, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Netzwerk_Sammelstatus2
                        ' Packed layout: each byte describes two groups starting at 240, its low
                        ' nibble the even group and its high nibble the odd one. Nibble bits with
                        ' values 1, 2, 4 go to word bits 0..2, and value 8 goes to bit 8. With i =
                        ' 3 and Daten(3) = &H19, bits 0 and 8 of MG(246) and bit 0 of MG(247) are
                        ' set. 120 bytes reach MG(479).
                        For i As Integer = 0 To 119
                            SyncLock MG_Lock
                                MG(i * 2 + 240) = SetBitInInt(MG(i * 2 + 240), 0, (Daten(i) And 1) <> 0)
                                MG(i * 2 + 240) = SetBitInInt(MG(i * 2 + 240), 1, (Daten(i) And 2) <> 0)
                                MG(i * 2 + 240) = SetBitInInt(MG(i * 2 + 240), 2, (Daten(i) And 4) <> 0)
                                MG(i * 2 + 240) = SetBitInInt(MG(i * 2 + 240), 8, (Daten(i) And 8) <> 0)

                                MG(i * 2 + 241) = SetBitInInt(MG(i * 2 + 241), 0, (Daten(i) And 16) <> 0)
                                MG(i * 2 + 241) = SetBitInInt(MG(i * 2 + 241), 1, (Daten(i) And 32) <> 0)
                                MG(i * 2 + 241) = SetBitInInt(MG(i * 2 + 241), 2, (Daten(i) And 64) <> 0)
                                MG(i * 2 + 241) = SetBitInInt(MG(i * 2 + 241), 8, (Daten(i) And 128) <> 0)
                            End SyncLock
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Netzwerk_Sammelstatus1
                        ' Fixed payload layout: 16 area words at indices 7..38, fault words at
                        ' 39..42, 64 packed bytes for regions 0..127 at 43..106, and 120 packed
                        ' bytes for groups 0..239 at 107..226. The payload therefore needs at
                        ' least 227 bytes. A shorter one throws partway, leaving the arrays
                        ' written so far updated, and the function returns False.
                        Dim offset As Integer = 7
                        For i As Integer = 0 To 15
                            SyncLock SB_Lock
                                SB(i) = B2I(Daten(2 * i + offset), Daten(2 * i + 1 + offset))
                            End SyncLock
                        Next
                        SyncLock aktStoerungen_Lock
                            ' Fault words come from indices 39..42 as two little-endian pairs,
                            ' word 0 first.
                            aktStoerungen(0) = B2I(Daten(39), Daten(40))
                            aktStoerungen(1) = B2I(Daten(41), Daten(42))
                        End SyncLock
                        offset = 43
                        ' Same nibble packing as &H33: byte 43 + i fills MB(2i) from its low
                        ' nibble and MB(2i + 1) from its high nibble.
                        For i As Integer = 0 To 63
                            SyncLock MB_Lock
                                MB(i * 2) = SetBitInInt(MB(i * 2), 0, (Daten(i + offset) And 1) <> 0)
                                MB(i * 2) = SetBitInInt(MB(i * 2), 1, (Daten(i + offset) And 2) <> 0)
                                MB(i * 2) = SetBitInInt(MB(i * 2), 2, (Daten(i + offset) And 4) <> 0)
                                MB(i * 2) = SetBitInInt(MB(i * 2), 8, (Daten(i + offset) And 8) <> 0)

                                MB(i * 2 + 1) = SetBitInInt(MB(i * 2 + 1), 0, (Daten(i + offset) And 16) <> 0)
                                MB(i * 2 + 1) = SetBitInInt(MB(i * 2 + 1), 1, (Daten(i + offset) And 32) <> 0)
                                MB(i * 2 + 1) = SetBitInInt(MB(i * 2 + 1), 2, (Daten(i + offset) And 64) <> 0)
                                MB(i * 2 + 1) = SetBitInInt(MB(i * 2 + 1), 8, (Daten(i + offset) And 128) <> 0)
                            End SyncLock
                        Next
                        ' Same packing for the first 240 groups; groups 240..479 come from &H33.
                        offset = 107
                        For i As Integer = 0 To 119
                            SyncLock MG_Lock
                                MG(i * 2) = SetBitInInt(MG(i * 2), 0, (Daten(i + offset) And 1) <> 0)
                                MG(i * 2) = SetBitInInt(MG(i * 2), 1, (Daten(i + offset) And 2) <> 0)
                                MG(i * 2) = SetBitInInt(MG(i * 2), 2, (Daten(i + offset) And 4) <> 0)
                                MG(i * 2) = SetBitInInt(MG(i * 2), 8, (Daten(i + offset) And 8) <> 0)

                                MG(i * 2 + 1) = SetBitInInt(MG(i * 2 + 1), 0, (Daten(i + offset) And 16) <> 0)
                                MG(i * 2 + 1) = SetBitInInt(MG(i * 2 + 1), 1, (Daten(i + offset) And 32) <> 0)
                                MG(i * 2 + 1) = SetBitInInt(MG(i * 2 + 1), 2, (Daten(i + offset) And 64) <> 0)
                                MG(i * 2 + 1) = SetBitInInt(MG(i * 2 + 1), 8, (Daten(i + offset) And 128) <> 0)
                            End SyncLock
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Sammelstatus2_Meldergruppen
                        ' NFeld picks a block of 60 groups: 30 bytes, two groups per byte. Unlike
                        ' &H33 and &H35, nibble bits with values 2 and 4 land in word bits 2 and
                        ' 1. NFeld 3 covers MG(180..239). NFeld 8 or more would index past MG's
                        ' 512 slots and end in the Catch.
                        Dim offset As Integer = NFeld * 60
                        For i As Integer = 0 To 29
                            SyncLock MG_Lock
                                MG(i * 2 + offset) = SetBitInInt(MG(i * 2 + offset), 0, (Daten(i) And 1) <> 0)
                                MG(i * 2 + offset) = SetBitInInt(MG(i * 2 + offset), 2, (Daten(i) And 2) <> 0)
                                MG(i * 2 + offset) = SetBitInInt(MG(i * 2 + offset), 1, (Daten(i) And 4) <> 0)
                                MG(i * 2 + offset) = SetBitInInt(MG(i * 2 + offset), 8, (Daten(i) And 8) <> 0)
                            End SyncLock

                            SyncLock MG_Lock
                                MG(i * 2 + 1 + offset) = SetBitInInt(MG(i * 2 + 1 + offset), 0, (Daten(i) And 16) <> 0)
                                MG(i * 2 + 1 + offset) = SetBitInInt(MG(i * 2 + 1 + offset), 2, (Daten(i) And 32) <> 0)
                                MG(i * 2 + 1 + offset) = SetBitInInt(MG(i * 2 + 1 + offset), 1, (Daten(i) And 64) <> 0)
                                MG(i * 2 + 1 + offset) = SetBitInInt(MG(i * 2 + 1 + offset), 8, (Daten(i) And 128) <> 0)

                            End SyncLock

                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Sammelstatus2_Sicherungsbereich
                        '       Sammelstatus pro Sicherungsbereich (2 Byte)
                        For i As Integer = 0 To 15
                            SyncLock SB_Lock
                                ' Area words arrive as 16 little-endian pairs from payload index
                                ' 0, unlike &H35, where they start at 7.
                                SB(i) = B2I(Daten(2 * i), Daten(2 * i + 1))
                            End SyncLock
                        Next
                        Return True

                    Case F_Feld_Meldung.Status_Sammelstatus2_Störung_Sabotage
                        '       Summe aller lokalen Quittungen vorhanden (32 Bit)
                        '       Summe aller lokalen Meldungen vorhanden (32 Bit)
                        '       Störung (32 Bit)
                        '       Sabotage (32 Bit)
                        '       Kommunikationsausfall (ZK-OK-Meldung) (32 Bit)
                        '       Bedienteilsammelstörung (32 Bit)
                        SyncLock aktStoerungen_Lock
                            ' Only the first four payload bytes are used: the first two form fault
                            ' word 0, the next two word 1.
                            aktStoerungen(0) = B2I(Daten(0), Daten(1))
                            aktStoerungen(1) = B2I(Daten(2), Daten(3))
                        End SyncLock
                        Return True
                    Case F_Feld_Meldung.Status_Sammelstatus1_IMT_ZK

                    Case F_Feld_Meldung.Status_Status_IMT
                        '	0x003D - Statusdaten von IMT
                    Case F_Feld_Meldung.Status_Sammelstatus1_BC6X_ZK
                        '	0x003E - Sammelstatus BC6x/ZK
                        Select Case NFeld
                            ' NFeld 0 fills BC6x(0..15) and NFeld 1 fills BC6x(16..31), one
                            ' payload byte per entry; other NFeld values leave the Select and
                            ' return False.
                            Case 0
                                SyncLock BC6x_Lock
                                    For i As Integer = 0 To 15
                                        BC6x(i) = Daten(i)
                                    Next
                                End SyncLock
                                Return True
                            Case 1
                                SyncLock BC6x_Lock
                                    For i As Integer = 0 To 15
                                        BC6x(i + 16) = Daten(i)
                                    Next
                                End SyncLock
                                Return True
                        End Select
                    Case F_Feld_Meldung.Status_Sammelstatus2_IMT_in_Funktion
                    Case F_Feld_Meldung.Status_Sondertage
                    Case F_Feld_Meldung.Status_Zeitzonen
                    Case F_Feld_Meldung.Status_Meldergruppen_Revision
                        '	0x004C - Meldegruppen Revision
                        '       Bitweise: 0: Funktion ausgeschaltet / 1: Funktion eingeschaltet
                        Dim offset As Integer = 0
                        ' The revision flag goes to bit 6, and the &H4D case below stores Revision
                        ' OK in bit 7; both use the two-half layout.
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 6, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next
                        Next
                        Return True
                    Case F_Feld_Meldung.Status_Meldergruppen_Revision_Ok
                        '0004D - Meldegruppen Revision OK
                        '       Bitweise: 0: Funktion ausgeschaltet / 1: Funktion eingeschaltet
                        Dim offset As Integer = 0
                        If NFeld = 1 Then
                            offset = 8 * 30
                        End If
                        For j As Integer = 0 To 29
                            For i As Integer = 0 To 7
                                SyncLock MG_Lock
                                    MG(8 * j + i + offset) = SetBitInInt(MG(8 * j + i + offset), 7, (Daten(j) And CByte(2 ^ i)) <> 0)
                                End SyncLock
                            Next

                        Next
                        Return True

                    Case F_Feld_Meldung.Status2

                    Case F_Feld_Meldung.Ereignisspeicher

                    Case F_Feld_Meldung.DatumUhrzeit

                    Case F_Feld_Meldung.Texte_Sicherungsbereiche

                    Case F_Feld_Meldung.Texte_Meldebereiche

                    Case F_Feld_Meldung.Texte_Meldergruppen
                        ' Decodes the payload with the system default encoding into the text of
                        ' group NFeld; since NFeld is a byte, only groups 0..255 are reachable
                        ' this way.
                        SyncLock MG_Config_Lock
                            MG_Config(NFeld).Text = System.Text.Encoding.Default.GetString(Daten, 0, Daten.Length)
                        End SyncLock

                    Case F_Feld_Meldung.Texte_Allgemein

                    Case F_Feld_Meldung.Parameter_Meldergruppen_Auszug
                        SyncLock MG_Config_Lock
                            ' Builds the entry for group NFeld from the first three payload bytes;
                            ' groups above 255 cannot be addressed this way.
                            MG_Config(NFeld) = New MGConfig(Daten(0), Daten(1), Daten(2), "-")
                        End SyncLock

                    Case F_Feld_Meldung.Parameter_MG_Parameter_Auszug2
                        ' Ten groups per frame, three payload bytes each: entry NFeld * 10 + i - 1
                        ' takes Daten(3i - 3..3i - 1). NFeld 2 fills entries 20..29, entry 29 from
                        ' Daten(27..29). The per-entry Try skips entries whose bytes or index are
                        ' out of range, as with NFeld 48, which points past the 480 entries.
                        For i As Integer = 1 To 10
                            SyncLock MG_Config_Lock
                                Try
                                    MG_Config(i - 1 + NFeld * 10) = New MGConfig(Daten(0 + 3 * i - 3), Daten(1 + 3 * i - 3), Daten(2 + 3 * i - 3), "-")
                                Catch ex As Exception

                                End Try
                            End SyncLock
                        Next

                    Case F_Feld_Meldung.Parameter_Funktionsausbau_Zentrale

                    Case Else
                        ' Unknown F values are reported by the caller as error 10012.
                        Return False
                End Select
            Else
                Select Case FFeld
                End Select

            End If
        Catch ex As Exception

        End Try

        ' Reached by every case that does not return itself and by any exception. Such cases
        ' include the empty ones, &H27, the text and parameter cases, and &H3E with other NFeld
        ' values. Those frames are logged as analysis errors even when data was stored.
        Return False

    End Function

    ''' <summary>
    ''' Applies one event to the caches. Group events (kennung 0 or 1) change one bit of an MG word,
    ''' and region events (&amp;H70) one bit of an MB word. The fault sources listed below set
    ''' (Meldungsart 10) or clear (Meldungsart 11) one bit of fault word 0. Unknown values change
    ''' nothing, and the result is True in every case, even after a caught exception.
    ''' </summary>
    Private Function AnalyseReceivedMeldung(ByVal Meldungskennung As Byte, ByVal Meldungsart As Byte, ByVal Meldungsnummer As Byte, ByVal Sicherungsbereich As Byte) As Boolean
        Dim offset As Integer
        Try
            Select Case Meldungskennung

                Case DRANETRA_Type.Meldungskennung.Meldergruppe_1_256, DRANETRA_Type.Meldungskennung.Meldergruppe_256_512
                    offset = 0

                    ' Kennung 1 shifts into the second 256 groups, so Meldungsnummer 5 then
                    ' addresses MG(261); since Meldungsnummer is a byte, each kennung reaches
                    ' exactly 256 groups.
                    If Meldungskennung = 1 Then
                        offset = 256
                    End If

                    Select Case Meldungsart
                        Case 0 'Ruhe
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 2, False)
                            End SyncLock
                        Case 1 'Offen
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 2, True)
                            End SyncLock
                        Case 2 'Auslösung
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 0, False)
                            End SyncLock
                        Case 3 'Kurzschluss
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 0, True)
                            End SyncLock
                        Case 4 'Sabotage Kurzschluss
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 1, True)
                            End SyncLock
                        Case 5 'Sabotage Normal
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 1, False)
                            End SyncLock
                        Case 6 'Blockiert
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 4, True)
                            End SyncLock
                        Case 7 'Freigegeben
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 4, False)
                            End SyncLock
                        Case 8 'Ende Blockade
                        Case 9 'Ende Auslösung
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 3, True)
                            End SyncLock
                        Case 10 'Ende Sabotage
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 5, True)
                            End SyncLock
                        Case 11 'Ende Störung
                            SyncLock MG_Lock
                                MG(Meldungsnummer + offset) = SetBitInInt(MG(Meldungsnummer + offset), 5, False)
                            End SyncLock
                    End Select
                Case DRANETRA_Type.Meldungskennung.Meldebereich
                    Select Case Meldungsart
                        Case 14 '0x70 Eingang ist zu
                            SyncLock MB_Lock
                                ' The region index is Meldungsnummer + 8 * Sicherungsbereich, so
                                ' number 3 in area 2 gives MB(19). Values past MB(127) throw and
                                ' are absorbed by the Catch.
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 3, True)
                            End SyncLock
                        Case 15 '0x70 Eingang ist zu
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 3, False)
                            End SyncLock
                        Case 16 '0x10 Leitung ist unterbrochen
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 2, False)
                            End SyncLock
                        Case 17 '0x11 Leitung nicht unterbrochen
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 2, True)
                            End SyncLock
                        Case 18 '0x12 BMZ-Alarm
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 0, False)
                            End SyncLock
                        Case 19 '0x13 BMZ-Ruhe
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 0, True)
                            End SyncLock
                        Case 20 '0x14 Sabotage
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 1, True)
                            End SyncLock
                        Case 21 '0x15 Sabotage Ende
                            SyncLock MB_Lock
                                MB(Meldungsnummer + &H8 * Sicherungsbereich) = SetBitInInt(MB(Meldungsnummer + &H8 * Sicherungsbereich), 1, False)
                            End SyncLock
                    End Select
                ' Kennungen &H80 and &H90 are accepted but change nothing.
                Case &H80
                Case &H90
                Case &H10
                    ' Each fault source owns one bit of fault word 0: &H10 bit 0, &H11 bit 1, &H12
                    ' bit 2, &H15 bit 3, &H16 bit 4, &H17 bit 5, &H18 bit 6, &H19 bit 7, &H1A bit
                    ' 8 and &H1C bit 9. These are the same bits frame &H27 writes.
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 0, True)
                            End SyncLock

                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 0, False)
                            End SyncLock

                    End Select
                Case &H11
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 1, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 1, False)
                            End SyncLock
                    End Select
                Case &H12
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 2, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 2, False)
                            End SyncLock
                    End Select
                Case &H15
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 3, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 3, False)
                            End SyncLock
                    End Select
                Case &H16
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 4, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 4, False)
                            End SyncLock
                    End Select
                Case &H17
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 5, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 5, False)
                            End SyncLock
                    End Select
                Case &H18
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 6, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 6, False)
                            End SyncLock
                    End Select
                Case &H19
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 7, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 7, False)
                            End SyncLock
                    End Select
                Case &H1A
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 8, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 8, False)
                            End SyncLock
                    End Select
                Case &H1C
                    Select Case Meldungsart 'Meldungsart = Verweis auf Fehler
                        Case 10
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 9, True)
                            End SyncLock
                        Case 11
                            SyncLock aktStoerungen_Lock
                                aktStoerungen(0) = SetBitInInt(aktStoerungen(0), 9, False)
                            End SyncLock
                    End Select

            End Select
        Catch ex As Exception

        End Try
        Return True
    End Function

#End Region

#Region "Encapsulate Index Kennung"
    ''' <summary>
    ''' Builds one outgoing frame: STX, length twice, STX, A, F, N, payload, checksum, ETX. The
    ''' length byte is the frame size minus 6. The checksum is the low byte of the sum from the A
    ''' field to the last payload byte. Null_Befehl with no payload gives 02 03 03 02 00 80 00 80
    ''' 03.
    ''' </summary>
    Private Function getTransactionBuffer(ByVal AFeld As Byte, ByVal FFeld As Byte, ByVal NFeld As Byte, ByVal Daten As Byte(), Optional ByVal ProtErweit As Boolean = False, Optional ByVal NFeld2 As Byte = 0) As Byte()
        Dim Buffer(8 + Daten.Length) As Byte
        If ProtErweit Then
            Buffer = New Byte(10 + Daten.Length) {}
        End If
        ' An upper bound of 8 + n gives 9 + n bytes, so len is 3 + n (5 + n when extended). CByte
        ' throws OverflowException once len passes 255, i.e. above 252 payload bytes, or 250 when
        ' extended.
        Dim len As Byte = CByte(Buffer.Length - 6)
        Buffer(0) = STX
        Buffer(1) = len
        Buffer(2) = len
        Buffer(3) = STX

        Buffer(4) = AFeld
        Buffer(5) = FFeld
        ' The extended layout shifts fields by one: &HF at 5, F at 6, N at 7, NFeld2 at 8 and the
        ' payload from 9, so the frame is two bytes longer than the plain one.
        If ProtErweit Then
            Buffer(5) = F_Feld_Befehl.Protokollerweiterung
            Buffer(6) = FFeld
            Buffer(7) = NFeld
            Buffer(8) = NFeld2
            For i As Integer = 0 To Daten.Length - 1
                Buffer(9 + i) = Daten(i)
            Next
            Dim Summe As Integer = 0
            ' The checksum covers index 4 through the last payload byte, so the &HF marker and
            ' NFeld2 are included.
            For i As Integer = 4 To 9 + Daten.Length - 1
                Summe = Summe + Buffer(i)
            Next
            ' Mod 256 keeps the low byte: a sum of 279 gives 23 (&H17).
            Dim Kennung As Byte = CByte(Summe Mod 256)
            Buffer(9 + Daten.Length) = Kennung
            Buffer(9 + Daten.Length + 1) = ETX
        Else
            ' Plain layout: N at 6, payload from 7, checksum right after the payload and ETX last.
            Buffer(6) = NFeld
            For i As Integer = 0 To Daten.Length - 1
                Buffer(7 + i) = Daten(i)
            Next
            Dim Summe As Integer = 0
            For i As Integer = 4 To 7 + Daten.Length - 1
                Summe = Summe + Buffer(i)
            Next
            Dim Kennung As Byte = CByte(Summe Mod 256)
            Buffer(7 + Daten.Length) = Kennung
            Buffer(7 + Daten.Length + 1) = ETX
        End If

        Return Buffer
    End Function

    ''' <summary>
    ''' Queues a status request: a four-byte payload whose first byte selects the data set, sent
    ''' with F = Statusdaten_anfordern and A = 0. CommandNr 2 queues 02 07 07 02 00 83 00 94 00 00
    ''' 00 17 03. Case 3 sends the same payload with N = 1. Numbers whose branch has no body queue
    ''' nothing.
    ''' </summary>
    Private Sub RunCommand(ByVal CommandNr As Integer)
        ' Every selector below sends four bytes with only the first non-zero, giving 13-byte
        ' frames with length byte 7.
        Dim Buffer As Byte() = New Byte(3) {}
        Select Case CommandNr
            Case 0 'Rücksetzen Anlage
                Buffer(0) = &H90
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 1
                Buffer(0) = &H91
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 2
                '(alle Signale)
                Buffer(0) = &H94 '(alle Ruhe Signale)
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 3 'für Debug -Testen ob die Kennung bei Meldergruppen die NF2 akzeptiert wird
                '(alle Signale)
                Buffer(0) = &H94 '(alle Ruhe Signale)
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 1, Buffer))
            Case 4
                Buffer(0) = &H97
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 5
                Buffer(0) = &H98
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 6
                Buffer(0) = &H9A '(alle Ein und Aus Signale)
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 7
                Buffer(0) = &H9E '(alle Servicebetrieb Signale)
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 8
                Buffer(0) = &H80
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 9
                Buffer(0) = &H81
                Buffer(1) = 0
                Buffer(2) = 0
                Buffer(3) = 0
                CommandList.Enqueue(getTransactionBuffer(0, F_Feld_Befehl.Statusdaten_anfordern, 0, Buffer))
            Case 100 To 147

            Case 200 To 455

        End Select

    End Sub
#End Region

#Region "Set Bits in Integer Array"

    ''' <summary>
    ''' Returns Value with bit bitIndex set or cleared and all other bits untouched. Value 5 with
    ''' bit 1 set gives 7, and with bit 2 cleared gives 1. Callers store the result back into Short
    ''' arrays, which holds for the bits 0..9 used here.
    ''' </summary>
    Private Function SetBitInInt(ByVal Value As Integer, ByVal bitIndex As Byte, ByVal bitValue As Boolean) As Integer
        Dim Result As Integer = Value
        Dim iMaske As Integer = 1 << bitIndex
        If bitValue Then
            Result = Result Or iMaske
        Else
            Result = Result And Not iMaske
        End If
        Return Result
    End Function

#End Region

#Region "Debug"

    ''' <summary>
    ''' Prefixes a direction marker and time: 0 gives '--&gt;' for sent data, 1 gives '&lt;--' for
    ''' received data, 2 gives plain information, and any other value passes the text unchanged. The
    ''' line goes to the host as code 0. It does not check DebugMode, so every call reaches the
    ''' host.
    ''' </summary>
    Private Sub writeDebug(ByVal Text As String, ByVal MType As Integer)
        Dim Meldung As String = ""
        Select Case MType
            Case 0
                Meldung = "--> " & DateTime.Now.ToLongTimeString & " - " & Text
            Case 1
                Meldung = "<-- " & DateTime.Now.ToLongTimeString & " - " & Text
            Case 2
                Meldung = "   " & DateTime.Now.ToLongTimeString & " - " & Text
            Case Else
                Meldung = Text
        End Select
        If Meldung.Length > 0 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Meldung, 0, MyArray)
        End If
    End Sub

#End Region

#Region "Umrechnungen"
    ''' <summary>
    ''' Konvertiert 2 Bytes in Short Integer Wert
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        ' BitConverter uses the machine's byte order; on little-endian hardware Byte1 is the low
        ' byte, so &H34, &H12 gives &H1234 = 4660. Only the first two of the three array slots are
        ' read.
        Dim aBytes(2) As Byte
        Dim sValue As Short

        aBytes(0) = Byte1
        aBytes(1) = Byte2
        sValue = BitConverter.ToInt16(aBytes, 0)

        Return sValue
    End Function

    ''' <summary>
    ''' Konvertiert 4 Bytes in Integer Wert
    ''' </summary>
    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        ' On little-endian hardware Byte1 is the least significant byte, so 1, 0, 0, 0 gives 1.
        Dim aBytes(3) As Byte
        Dim Wert As Integer
        aBytes(0) = Byte1
        aBytes(1) = Byte2
        aBytes(2) = Byte3
        aBytes(3) = Byte4

        Wert = BitConverter.ToInt32(aBytes, 0)

        Return Wert
    End Function

    ''' <summary>
    ''' Konvertiert 4 Bytes in Single Wert
    ''' </summary>
    Public Function B2F(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Single
        ' Reinterprets the four bytes as an IEEE single; on little-endian hardware 0, 0, &H80,
        ' &H3F gives 1.0.
        Dim aBytes(3) As Byte
        Dim sValue As Single
        aBytes(0) = Byte1
        aBytes(1) = Byte2
        aBytes(2) = Byte3
        aBytes(3) = Byte4

        sValue = BitConverter.ToSingle(aBytes, 0)

        Return sValue
    End Function

    ''' <summary>
    ''' Konvertiert 8 Bytes in Double Wert
    ''' </summary>
    Public Function B2D(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte, ByVal Byte5 As Byte, ByVal Byte6 As Byte, ByVal Byte7 As Byte, ByVal Byte8 As Byte) As Single
        Dim aBytes(7) As Byte
        Dim sValue As Single
        aBytes(0) = Byte1
        aBytes(1) = Byte2
        aBytes(2) = Byte3
        aBytes(3) = Byte4
        aBytes(4) = Byte5
        aBytes(5) = Byte6
        aBytes(6) = Byte7
        aBytes(7) = Byte8

        sValue = BitConverter.ToSingle(aBytes, 0)

        Return sValue
    End Function

    ''' <summary>
    ''' Konvertiert ein Short Wert in 2 Bytes
    ''' </summary>
    Public Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        ' GetBytes returns a new two-byte array that replaces the one declared here; on
        ' little-endian hardware 4660 yields &H34 in bWert1 and &H12 in bWert2.
        Dim bArray(2) As Byte
        bArray = BitConverter.GetBytes(iWert)
        bWert1 = bArray(0)
        bWert2 = bArray(1)
    End Sub

    ''' <summary>
    ''' Konvertiert ein Integer (int32) Wert in 2 short (int16) Werte
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            ' On little-endian hardware w1 receives the low 16 bits and w2 the high 16 bits, so
            ' &H00010002 gives w1 = 2 and w2 = 1.
            Dim bArray(3) As Byte
            bArray = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(bArray, 0)
            w2 = BitConverter.ToInt16(bArray, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Konvertiert ein Single (Real) Wert in 2 Short (Int16) Werte
    ''' </summary>
    Public Sub RealToInt16(ByVal s As Single, ByRef w1 As Short, ByRef w2 As Short)
        Try
            ' Splits the raw IEEE bits, not the numeric value: on little-endian hardware 1.0
            ' (&H3F800000) gives w1 = 0 and w2 = &H3F80 = 16256.
            Dim bArray(3) As Byte
            bArray = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(bArray, 0)
            w2 = BitConverter.ToInt16(bArray, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Konvertiert 2 Shorts in 1 Int32 Wert
    ''' </summary>
    Public Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        ' Inverse of Int32ToInt16: w1 becomes the low half and w2 the high half, and the result is
        ' stored in s as well as returned. w1 = 2 and w2 = 1 give 65538.
        Dim bArray1() As Byte = BitConverter.GetBytes(w1)
        Dim bArray2() As Byte = BitConverter.GetBytes(w2)

        Dim bArray(3) As Byte
        bArray1.CopyTo(bArray, 0)
        bArray2.CopyTo(bArray, 2)

        s = BitConverter.ToInt32(bArray, 0)
        Int16ToInt32 = s
    End Function
#End Region
End Class
