' Gathers the runtime's shared state into one module: configuration and debug flags, window and
' gesture coordinates, server, form and thread references, counters, and large fixed-size tables
' such as VDF, VDF_Ex and the per-channel arrays, which are allocated once when the module
' initialises. Every field is Public in a module, so code anywhere in the project reads and writes
' the same single value, and no field has locking of its own. The structures and enums declared
' here describe the records in those tables: PV_Struct and structExVDF for variable entries, PVADR
' and PVADR32 for addresses, and Kanal_Bearbeitung_Struct and WatchDog for channels. Main, marked
' STAThread, runs Main2 and then calls EndCALLAROService_Server and EndBacNet_Server in that
' order. Option Strict Off lets implicit narrowing conversions and late-bound calls compile
' throughout.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports CALROZO.ModCom
Imports CALROZO.ModDB
Imports CALROZO.SCRIPTHost
Imports System.Net.Sockets
Imports FB_Interfaces
Imports CALROZO.MLanguage
Imports CALROZO.ModProcess
Imports CALROZO.ModSpeech
Imports CALROZO.Modtcp
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports ScriptingInterfaces.Lannetec
Imports CALROZO.ModSNMP
Imports Microsoft.Win32
Imports CALROZO.CALROZO_PicUSBCOM
Imports S7_VDF_inteface
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.DirectoryServices
Imports FirebirdSql.Data.FirebirdClient
Imports MySql.Data.MySqlClient

Public Module ModGlobal
    Public glb_Keyboardhook As Boolean = False
    Public pw_GLB As String = ""

    Public MainThread As System.Threading.Thread
    Public counter_Exec As System.Diagnostics.PerformanceCounter
    Public glb_LineNR As Integer
    ''' <summary>
    ''' Win32 call that sets the minimum and maximum working set of the process whose handle is
    ''' passed. It is Private, so only code inside this module can call it. Windows treats -1 for
    ''' both sizes as a request to trim the working set as far as it can, and the Int32 result is
    ''' nonzero on success and zero on failure.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr, _
       ByVal minimumWorkingSetSize As Int32, ByVal maximumWorkingSetSize As Int32) As Int32
    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' As New on a structure gives a Rectangle with X, Y, Width and Height all 0, the same value as
    ''' a declaration without New.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As New Drawing.Rectangle
    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False '11.5.2011 in Def. Überarbeitung
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False

    Public glb_VKKStatusFenster_X As Integer = -1
    Public glb_VKKStatusFenster_Y As Integer = -1
    Public glb_VKKStatusFenster_W As Integer = -1
    Public glb_VKKStatusFenster_H As Integer = -1

    Public GLB_IdleBlocker As Boolean = False
    Public ProductName As String = ""

    'Damit wird zugriff auf Globale Variable kontrolliert
    Public GLB_LCTM, GLB_LCTM_T As Integer


    Public glbScriptName As String = ""
    Public glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
    Public glbTasterEntprellzeit_in_ms As Integer = 100
    ''' <summary>
    ''' Non-generic Hashtables with Object keys and values. Reading a missing key returns Nothing
    ''' rather than throwing. Add with a key that is already present throws ArgumentException, while
    ''' the indexer setter overwrites the entry. A Hashtable tolerates one writer with many readers,
    ''' but concurrent writers need a lock.
    ''' </summary>
    Public GlobalName_hashtable As New Hashtable
    Public GlobalName_hashtable_PV As New Hashtable
    Public GlobalNameVar_hashtable As New Hashtable
    ''' <summary>
    ''' structBildWechsel is declared at the end of the module. Because this is a value-type field,
    ''' it starts with ScriptAktiv and StehtAn False and Zeitstempel 0, and an assignment such as
    ''' Bildwechsel.StehtAn = True writes the module field directly.
    ''' </summary>
    Public Bildwechsel As structBildWechsel

    Public DesktopNR As Integer = 1
    Public ht_ARRAY As New Hashtable
    Public WhiteList As New cWhiteList
    ''' <summary>
    ''' Upper bound 255 gives 256 names, indexes 0 to 255. The first dimension of VDF runs from 0 to
    ''' MaxGR, which is 256, so index 256 is valid in VDF but out of range here.
    ''' </summary>
    Public glbGroupNames(255) As String

    Public DoWatcher As Boolean = False
    Public glbAWC As Integer = -1
    Public Clear_Active As Boolean = False

    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False
    Public glb_GroupEditNR As Integer = 0

    Public m_MainTickTime As Integer '22.3.2010 Timer Tick Zeit in ms wird aufgezeichnet
    Public AnzahlRezeptNameWorte As Short = 10 'Rezepturnamen bei Kopieren Worte 1-10 Sonst Datum verwendeer
    Public RemoteBildSteuerungAus As Boolean = False

    Public BinDran As Boolean = False
    Public VorzeichnenFlag As Boolean = False
    ''' <summary>
    ''' Starts at DateTime.MinValue until first assigned, so Now minus lastActivity gives a span of
    ''' thousands of years before that assignment.
    ''' </summary>
    Public lastActivity As DateTime

    ''' <summary>
    ''' 1048576 is 1024 × 1024. Declared Long, so it can be compared with free-space values larger
    ''' than Integer.MaxValue without overflow.
    ''' </summary>
    Public MinFreeSpace As Long = 1048576
    Public MN2 As Boolean = False
    Public RebootMode As Boolean = True
    Public DRANETRA_Error As Boolean = True
    Public DBVerbindungenCount As Integer = 0
    Public DBVerbindungenError As String = ""

    Public DB_LOG As Boolean = False
    Public DB_LOG_Error As Boolean = False
    Public DRANETRA_LOG As Boolean = False
    Public DRANETRA_LOG_DATA As Boolean = False
    Public DRANETRA_LOG_PATH As String = ""
    Public DRANETRA_LOG_MODE As Integer = 0
    Public DRANETRA_LOG_JOB_GOOD As Boolean = False
    Public DRANETRA_LOG_JOB_CREATE As Integer = 0
    Public DRANETRA_LOG_JOB_SEARCH As Boolean = False
    Public DRANETRA_LOG_JOB_ERROR As Boolean = True
    Public SCRIPT_DEBUG_LOG As Boolean = False
    Public SCRIPT_LOG As Boolean = False

    Public TIME_PROTOCOLL As Boolean = False
    Public TIME_ALARMS As Boolean = False
    Public TIME_WEB As Boolean = False
    Public TIME_MAIN As Boolean = False
    Public TIME_FIELDREFRESH As Boolean = False
    Public TIME_RECEPT As Boolean = False
    Public SerComPortFault As Boolean = False

    Public glb_Company As String = ""
    Public glb_License_HardwareID As String = ""
    Public glb_DateCreated As String = ""

    Public glb_V As String = ""
    Public glb_lfnr As String = ""
    Public glb_typ As String = ""

    Public glb_DesktopX As Integer
    Public glb_DesktopY As Integer
    Public glb_DesktopW As Integer
    Public glb_DesktopH As Integer

    Public glb_DesktopXBCK As Integer
    Public glb_DesktopYBCK As Integer
    Public glb_MeldeSystemInfoFensterOffen As Boolean = False
    ''' <summary>
    ''' The DateTime fields start at DateTime.MinValue. On the comma-separated line below, the
    ''' single As Integer applies to all four coordinates.
    ''' </summary>
    Public glb_lastGestureComplete As Boolean
    Public glb_lastGestureID As Integer
    Public glb_lastGestureStartTime As DateTime
    Public glb_lastGestureEndTime As DateTime
    Public glb_lastGestureStartX, glb_lastGestureStartY, glb_lastGestureEndX, glb_lastGestureEndY As Integer
    Public INI_XOffset As Integer
    Public INI_YOffset As Integer

    Public glb_FeldÄnderung_durchScripte As Boolean = False
    Public glb_FeldTextÄnderung_durchScripte As Boolean = False
    Public glb_InfoTextÄnderung_durchScripte As Boolean = False
    Public glb_FeldEingabeÄnderung_durchScripte As Boolean = False
    Public glb_tableLocked As Boolean = False
    Public BinAmLayerAktualisieren As Boolean = False
    Public LayerSteuerwortWert As Short
    Public StartVerzoegerung As Integer
    Public glbNoCorners As Integer

    Public EingabeRahmenUnsichtbar As Boolean = False
    Public MouseUnsichtbar As Boolean = False
    Public KleineStatusleiste As Boolean = False
    Public ScriptEngineActive As Byte = 0
    Public PrintingEnabled As Boolean = True
    Public FB_Threaded As Boolean = True
    Public ScriptEngine_Threaded As Boolean = False
    Public ScriptEngine_Delay As Integer = 0
    Public No_windowstimer As Boolean = False
    Public VisualNotificationsEnabled As Boolean = True

    ''' <summary>
    ''' Both separators are read once from the current culture when the module initialises. A later
    ''' change of the thread culture or of the regional settings does not update either string;
    ''' under de-DE, for example, they hold "." and ",".
    ''' </summary>
    Public strNumberSep As String = Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator
    Public strDecimalSep As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    Public SerComportType As Integer

    Public DebugMode As Boolean = False
    Public DebugKanal As Boolean = False
    Public DebugScript As Boolean = False
    Public DebugTCP As Boolean = False
    Public DebugSQL As Boolean = False
    Public DebugModem As Boolean = False

    Public DebugExeServer As Boolean = False
    Public vkkinfo_Flag As Boolean = False

    Public tk1, tk2 As Integer
    Public Meldung As String
    Public glb_Show_Value_is_Valid_in_Field As Boolean = False
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False
    Public Effekt_EingabeDialog As Integer = 2 ' gibt mögliche implementierte Dialogeffekte und sollet von Applikation aus konfiguriert werden können
    ''' <summary>
    ''' These four colours start as Color.Empty, with alpha, red, green and blue all 0 and IsEmpty
    ''' True, until assigned. Effekt_Farbe_ESC is the only one of them given a value here.
    ''' </summary>
    Public Effekt_Farbe_Zahl As Color
    Public Effekt_Farbe_OK As Color
    Public Effekt_Farbe_CLR As Color
    Public Effekt_Farbe_Umschalt As Color
    ''' <summary>
    ''' FromArgb with three arguments gives an opaque colour, alpha 255, with red 255, green 200 and
    ''' blue 200.
    ''' </summary>
    Public Effekt_Farbe_ESC As Color = Color.FromArgb(255, 200, 200)
    ''' <summary>
    ''' As constants, MaxGR and MaxPV can serve as array bounds. Both bounds are inclusive, so
    ''' VDF(MaxGR, MaxPV) holds 257 × 257 = 66,049 PV_Struct entries.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256
    ''' <summary>
    ''' Allocated when the module initialises. Bounds 6000 and 255 are inclusive, giving 6001 × 256
    ''' = 1,536,256 structExVDF values, each stored inline in the array because it is a structure.
    ''' </summary>
    Public VDF_Ex(6000, 255) As structExVDF
    Public Const MaxBilder As Integer = 9999
    Public Const ScriptAnzahlMax As Integer = 1024

    ''' <summary>
    ''' A variable, unlike the constant MaxGR, so it can change at run time. VDF is sized from the
    ''' constant, so any value above 256 names groups that VDF cannot hold.
    ''' </summary>
    Public MaxGROnline As Integer = 256
    ''' <summary>
    ''' Module fields initialise in textual order, and every array sized with MaxKanäle below is
    ''' fixed at that moment. MaxKanäleOnline = 255 is an inclusive upper bound, so Dranetra, Vkk32B_HL,
    ''' Vkk_DELAY, Vkk_STARTDELAY and WatchDog_DRANETRA each get 256 slots, 0 to 255. Changing MaxKanäle
    ''' afterwards does not resize any of them.
    ''' </summary>
    Public MaxKanäle As Integer = MaxKanäleOnline
    ''' <summary>
    ''' Being a Const, its value is known at compile time, so the initialiser of MaxKanäle above can
    ''' use it even though it appears later in the text.
    ''' </summary>
    Public Const MaxKanäleOnline As Integer = 255
    ''' <summary>
    ''' constMaxChannels is a variable despite its name and can be reassigned. Its value, 256, is
    ''' one more than MaxKanäleOnline, which matches the 256 slots of the channel arrays.
    ''' </summary>
    Public Use256Channels As Boolean = False
    Public constMaxChannels As Integer = 256
    ' Maximale Anzahl der VKK's wird bei Laufzeit festgelegt.
    ' 0 = Kein VKK
    ' 1 = im Einzelkanalbetrieb mit Priorität Kanal 1
    ' n = Anzahl der VKK's
    'Targetnumber 0 Targetbildnummer
    'Targetnummer  1 Targetsteuerwort
    'Targetnummer  2 Targetvorgabe
    'Targennummer  3 Targeteffekt  => neu am 6.3.2002
    'Targetnummer  4 TargetEingabesperre
    'Targetnummer  5 TargetLayeransteuerung
    'Targetnummer  6 TargetLayeringabesperre
    'Targetnummer  7 TargetAnimationssync
    'Targetnummer  8 TargetAnimationsreset
    'TargetNummer  9 Beep
    'Targetnummer 10 PCBeep
    'Targetnummer 11 Pause
    'Targetnummer 12 Focus
    'Targetnummer 13 Droptext
    'Targetnummer 14 Startposition
    'Targetnummer 15 Anzeigeformat
    'Targetnummer 16 Bildschirm Ursprung
    'Targetnummer 17 DebugText
    'Targetnummer 18 Maus Position auf ein Feld mit bestimmter FeldNR setzen
    'Targetnummer 19 Bildkoordinatenursprungs transfer

    Public glb_BildOffset_GR As Integer = 0
    Public glb_BildOffset_PV As Integer = 0
    Public glb_BildOffset_Array As Integer = 0
    ''' <summary>
    ''' The plain, _Copy and _Copy_BCK offset fields are separate values. Nothing in this module
    ''' links them, so keeping them in step is up to the code that assigns them.
    ''' </summary>
    Public glb_BildOffset_GR_Copy As Integer = 0
    Public glb_BildOffset_PV_Copy As Integer = 0
    Public glb_BildOffset_Array_Copy As Integer = 0

    Public glb_BildOffset_GR_Copy_BCK As Integer = 0
    Public glb_BildOffset_PV_Copy_BCK As Integer = 0
    Public glb_BildOffset_Array_Copy_BCK As Integer = 0

    Public glb_BildOffset_Station As String = ""
    Public glb_BildOffset_Datenbereich As String = ""
    Public glb_BildOffset_Offset As String = ""

    Public glb_BildOffset_Station_Copy As String = ""
    Public glb_BildOffset_Datenbereich_Copy As String = ""
    Public glb_BildOffset_Offset_Copy As String = ""

    Public Const MaxSLocale As Integer = 100
    Public Const MaxSchreibAufträge As Integer = 8192
    Public GlbFormFarbschalterGeändert As Boolean = False

    Public glbWatchDogEnable As Boolean = True

    Public Const extKanalÜberwachung As Boolean = False
    Public FehlerStehtAnVeriegelung As Boolean

    ''' <summary>
    ''' Each server reference stays Nothing until it is assigned, so callers must test it for
    ''' Nothing before calling members on it.
    ''' </summary>
    Public TCPIPServer As Lannetec_TCPIP_Server
    Public Lannetec_TCPIP_ServerPort As Integer = 1000

    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server
    Public SNMP_Server As ModSNMP.c_SNMP_Server
    Public SNMP_Trap_Server As ModSNMP.c_SNMP_Trap_Receiver

    Public wsServer As WebSocketServer
    Public httpServer As HTTP_Server.HTTPServer

    Public MAX_STORAGE_MEMORY As Integer = 0

    ''' <summary>
    ''' CommandLine starts as String.Empty, whereas LDAP_Domain below starts as Nothing. VB's = ""
    ''' comparison treats both alike, but Is Nothing tells them apart.
    ''' </summary>
    Public CommandLine As String = String.Empty
    Public RestartFlag As Boolean = False


    Public MeldesystemPort As String = ""
    Public MeldesystemDateTime As String = ""
    Public ProtokollierungPort As String = ""
    Public Protokollierung_MDB_LOG As Boolean = False
    Public ProtokollierungBaudrate As Long = 9600

    Public SQLNORESET As Boolean = False
    Public LDAP As Boolean = False
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean

    Public printer_Hardcopy As String = ""
    Public Printer_Linienschreiber As String = ""
    Public Printer_ReportFeld As String = ""

    ''' <summary>
    ''' Element type of the array that LoadFieldFontExt returns.
    ''' </summary>
    Structure StructFieldFontEx
        Dim FontNR As Short
        Dim Fontsize As Short
        Dim FontParameter As Byte
    End Structure

    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Long
    Public glb_OldUsername As String = ""

    Public Trennzeichen As String = ""
    Public glbScriptRuns As Integer
    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0

    Public Const MaxBenutzer As Integer = 128
    Public CCallback As New CCallBack

    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the thread that owns the message loop. Ticks arrive
    ''' only while that thread pumps messages, and a long Tick handler delays the next tick.
    ''' </summary>
    Public MainTimer As New System.Windows.Forms.Timer
    Public BeendenFlag As Boolean
    Public ReRun As Boolean
    Public ShutDownFlag As Boolean
    Public ReloadScript As Boolean
    Public NewCommandline As String
    Public PfadKommandoZeile As String = ""
    Public ErstesmalWurdeaufgefrischt As Boolean

    Public BildwechselAktiv As Boolean
    ''' <summary>
    ''' Starts at DateTime.MinValue until a picture change assigns it.
    ''' </summary>
    Public BildwechselLastTime As DateTime

    Public SYSLOG_SignedData As Boolean = False
    Public MEL_SignedData As Boolean = False
    Public PROT_SignedData As Boolean = False

    Public CALROZO_Zyklus As Long

    Public glbNumerischFaktor As Single = 1
    Public glbTimelineFaktor As Single = 1
    Public glbDateiAuswahlFaktor As Single = 1
    Public LinienschreiberMenuFactor As Single = 1

    Public EnableMultitouchControls As Boolean = True
    Public ValidGestureConfiguration As Boolean = False

    Public m_Aktualisieren As Boolean = True
    Public glbMenüBildWechsel As Integer
    Public glbBildIndexAlt As Integer = 0
    Public glbEingabeDialogeSchliessen As Boolean = False
    ''' <summary>
    ''' Nothing until a frmRuntime is assigned.
    ''' </summary>
    Public fr As frmRuntime

    ''' <summary>
    ''' A value type. Assigning Projekt to another variable copies the scalar and String fields, but
    ''' every array and List field is a reference, so both copies share the same arrays and lists.
    ''' Array fields such as PassWort, Rezept1 and Kanal start as Nothing and need ReDim before
    ''' indexing.
    ''' </summary>
    Public Structure Projekt_Type
        Public Startbild As Byte
        Public TCPIP_Server As Byte
        Public ISO_TCP_Server As Byte
        Public MODBUS_TCP_Server As Byte
        Public SNMP_Server As Byte
        Public SNMPTrap_Server As Byte
        Public SNMPTrap_Server_Port As Integer
        Public SC_Server As Byte
        Public BACNET_Server As Byte
        Public HTML As Byte
        Public HTML_PID As Integer
        Public Administrationstool As Byte
        Public Administrationstool_PID As Integer
        Public Dircheck As Byte
        Public Dircheck_PID As Integer

        Public SprachUmSchaltung As Byte
        Public Sprache_PV As PVADR

        Public AktuelleSprache As Integer
        Public AnzahlSprachen As Integer
        Public idlePictureNr As Byte 'Idleschalter
        Public idlePictureTime As Byte
        Public WinMenüSperren As Byte
        Public InfoTexte As Integer 'Infotext
        Public MehrfachInstanzen As Byte

        Public PasswortVerwaltung As Byte
        Public PasswortverwaltungOrdner As String
        Public TempOrd As String

        Public Rezept As Byte
        Public Proto As Byte
        Public Melde As Byte
        Public Hardcopy As Byte
        Public Zeit_VDF_REMOTE As Byte

        Public TagMon As PVADR
        Public StdMin As PVADR

        Public LOG_Kat As String
        Public Sys_LOG As Byte
        Public Sys_LOG_Backup As Byte
        Public Bedien_LOG As Byte
        Public LOGDBConnection As String

        Public BildNr_PV As PVADR
        Public RemoteBildNr_PV As PVADR

        Public AktuellBildnr As Short

        Public Beginn_MeldestatistikTexte As Integer
        Public Aktualisierungszeit_HTML As Integer

        Public LayerSteuerwort As PVADR
        Public KleineStatusleiste As Byte
        Public OhneStatusleiste As Byte
        Public Tastenkombination_StatusLeiste As String

        Public FensterModus As Boolean
        Public Info_Bezeichnung As String
        Public Info_Firma As String
        Public Info_Sitz As String
        Public Info_Name As String
        Public Info_Datum As String
        Public FeldNR_PV As PVADR
        Public Scripte As Integer

        Public PassWort() As String

        Public Systemtakt As Integer
        Public VDFSichern As Byte
        Public PS As Byte '(Bildschirmschoner)
        Public SymboleEntladen As Byte
        Public Rezept_Aktualisieren As Byte

        Public Rezept1() As Byte
        Public Rezept2() As Byte
        Public Rezept3() As Byte
        Public Rezept4() As Short
        Public Rezept5() As Short
        Public Rezept6() As String
        Public Rezept7() As Short
        Public Rezept8() As Byte

        Public RezeptOrdner As String
        Public ProtokollNamen() As String
        Public Protok1() As Byte
        Public Protok2() As Byte
        Public Protok3() As Byte
        Public Protok4() As Short
        Public Protok5() As Short
        Public Rezeptur_DBConnection As String
        ''' <summary>
        ''' These List fields start as Nothing, unlike the module's As New collections, so calling
        ''' Add on them throws NullReferenceException until a list is assigned.
        ''' </summary>
        Public DB_Connections As List(Of DBConnection)
        Public GestureConfigurations As List(Of GestureConfiguration)
        Public Aufruf As String
        'Protok6
        Public Protok6 As String
        Public sProjektDatum As String
        Public sProjektEditorVersion As String
        Public ProjektEditorVersion As Integer
        Public Protok7() As Short
        Public Protok8() As Byte
        Public MeldeBits_PV As PVADR
        Public MeldeQuittierung_PV As PVADR
        Public MeldeRückmeldung_PV As PVADR
        Public MeldeSammelMeldung_PV As PVADR
        Public MeldeFernSammelquittierung_PV As PVADR
        Public MeldeSammelVon As Integer
        Public MeldeSammelBis As Integer
        Public MeldeBildMeldung_PV As PVADR
        Public MeldeAkustikMeldung_PV As PVADR
        Public MeldeArchiv As String
        Public MeldeProtoDatei As Byte
        Public MeldeProtoDrucken As Byte
        Public Meldeordner As String
        Public MeldeLanguage As Byte
        Public MeldeDBConnection As String
        Public MeldeVonZeile() As Integer
        Public MeldeBisZeile() As Integer
        Public MeldeVGFarbe() As Drawing.Color
        Public MeldeHGFarbe() As Drawing.Color
        Public MeldeBereiche() As String ' neu ab V324
        Public Systemereignisse_PV As PVADR
        Public SystemTimer_PV As PVADR
        Public VDF_Auffrischen_PV As PVADR
        Public Remanent As Boolean
        Public GlobalSharedMemory As Boolean
        Public FB As Byte ' Audit Trail Interface Aktivieren
        Public Spracherkennung As Byte
        Public GSM_Empfang As Boolean ' GSM Empfang Aktivieren
        Public Idle_Blocker As Boolean
        Public MenueInActive As Boolean
        ''' <summary>
        ''' Two-dimensional, so ReDim Preserve can change only its last dimension. KanalBackup =
        ''' Kanal would make both names share one array; a separate copy needs Clone or an
        ''' element-by-element copy.
        ''' </summary>
        Public Kanal(,) As Short
        Public KanalBackup(,) As Short
        'Schnittstellen aliase
        Public RemoteName() As String
        Public RemotePort() As String
        Public RemoteZusatz() As String

        Public Channel_Alias_Names() As String


        Sub Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Projekt is a module field, so nested members such as Projekt.BildNr_PV.GR can be assigned in
    ''' place. The same assignment made through a function result or a local copy would change only
    ''' that copy.
    ''' </summary>
    Public Projekt As Projekt_Type
    'Array mit der Vdf_Groesse Wird bei der Anmeldung geladen
    Public VDF(MaxGR, MaxPV) As PV_Struct
    ''' <summary>
    ''' Nothing until sized with ReDim. Each element is a Kanal_Bearbeitung_Struct stored by value.
    ''' </summary>
    Public Kanal_Info() As Kanal_Bearbeitung_Struct
    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2
    Public Const KanalKeinAuftragZurück As Integer = 60 '15 > 60 Höhere Laufzeit für begrenzte Transfermengen
    ''' <summary>
    ''' An array of separate Queue references. After ReDim, every element is Nothing until a New
    ''' Queue is assigned to it. Dequeue returns a copy of the structure, but the Werte array in
    ''' that copy is still the same array the producer filled.
    ''' </summary>
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)
    Public BildVDFListe As ArrayList
    Public kAuftraege() As ArrayList
    Public kAuftraegeAll() As ArrayList
    ''' <summary>
    ''' Fixed at 256 flags, 0 to 255, whatever MaxKanäle holds. All of them start False.
    ''' </summary>
    Public dranetra_DEBUG_Filter(255) As Boolean
    Public Dranetra(MaxKanäle) As Cvkm
    Public Vkk32B_HL(MaxKanäle) As Boolean
    Public Vkk_DELAY(MaxKanäle) As Integer
    Public Vkk_STARTDELAY(MaxKanäle) As Integer
    ''' <summary>
    ''' Plain Integer counters. An increment with += is a read, add and write, so increments from
    ''' several threads at once can lose counts unless Interlocked.Increment is used.
    ''' </summary>
    Public TCP_Server_AufträgeLesen As Integer
    Public TCP_Server_AufträgeSchreiben As Integer
    Public TCP_Server_AufträgeVerworfen As Integer
    Public ModBusTCP_Server_Aufträge As Integer = 0
    Public ISO_Server_Aufträge As Integer = 0
    Public SNMP_Server_Aufträge_Read As Integer = 0
    Public SNMP_Server_Aufträge_Write As Integer = 0
    ''' <summary>
    ''' The non-generic Queue has no size limit of its own. MaxDRANETRAMeldungen is only a number that
    ''' the enqueuing code has to check. Queue is not thread-safe, so producers or consumers on
    ''' other threads need their own locking.
    ''' </summary>
    Public DRANETRAMeldungen As New Queue
    Public MaxDRANETRAMeldungen As Integer = 4096
    Public DEBUGMeldungen As New Queue
    Public MaxDEBUGMeldungen As Integer = 512
    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug
    Public Scripte() As Script_Struct
    ''' <summary>
    ''' Upper bound 99 gives 100 timers, indexes 0 to 99, allocated with default values: Counter 0,
    ''' isRealTimer and Inverted False, and both timestamps DateTime.MinValue.
    ''' </summary>
    Public ScriptTimer(99) As StructSystemTimer

    'Threads
    Public SC_Thread As System.Threading.Thread ' Lannetec Script Kanal
    Public SCT_Thread As System.Threading.Thread ' Zyklische Bildwechselscripte
    Public Protokoll_Is_Threaded As Boolean = False
    Public Protokoll_Thread As System.Threading.Thread
    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As System.Threading.Thread


    'Funktions Freigabe
    Public WEBREMOTE_READONLY As Boolean = False
    Public MODBUS_READONLY As Boolean = False
    Public S7ISO_READONLY As Boolean = False
    Public CALLARO_TCP_READONLY As Boolean = False

    ''' <summary>
    ''' Held by value in the module field CALROZO_TICK, so CALROZO_TICK.T_5 = True changes the field
    ''' in place. Every Boolean starts False and every number starts 0.
    ''' </summary>
    Structure CALROZO_Timerticks_Struct
        Public Enabled As Boolean
        Public PVAdresse As PVADR
        Public Sekunden As Integer
        Public OldSekunden As Integer
        Public Ticks As Long
        Public T_1 As Boolean
        Public T_5 As Boolean
        Public T_5_S As Integer
        Public T_10 As Boolean
        Public T_10_S As Integer
        Public T_30 As Boolean
        Public T_30_S As Integer
        Public T_60 As Boolean
        Public T_60_S As Integer
        Public T_300 As Boolean
        Public T_300_S As Integer
        Public T_600 As Boolean
        Public T_600_S As Integer
        Public T_900 As Boolean
        Public T_900_S As Integer
        Public T_1800 As Boolean
        Public T_1800_S As Integer
        Public T_3600 As Boolean
        Public T_3600_S As Integer
        Public Wechsel_Tag As Boolean
        Public Wechsel_Tag_S As Integer
        Public Wechsel_Woche As Boolean
        Public Wechsel_Woche_S As Integer
        Public Wechsel_Monat As Boolean
        Public Wechsel_Monat_S As Integer
        Public Wechsel_Jahr As Boolean
        Public Wechsel_Jahr_S As Integer
        Public BackupDay As Integer
        Public BackupWeek As Integer
        Public BackupMonth As Integer
        Public BackupYear As Integer


    End Structure
    Public CALROZO_TICK As CALROZO_Timerticks_Struct
    ''' <summary>
    ''' value and sValue are independent fields, one Double and one String, and nothing in the
    ''' structure keeps them equal; the same holds for the Max and Min pairs.
    ''' </summary>
    Structure frmNumerisch_Struct
        Public Fertig As Boolean
        Public value As Double
        Public sValue As String
        Public MaxWert As Double
        Public MinWert As Double
        Public sMaxWert As String
        Public sMinWert As String
        Public Typ As Integer
        Public Komma As Integer
    End Structure
    Public stfrmNumerisch As frmNumerisch_Struct
    Structure glbNameObject
        Public Name As String
        Public PV As PVADR
    End Structure

    Public InfoTextHash As New Hashtable
    Public FTextHash As New Hashtable

    Public aName As String
    Structure glbNameObjectVar
        Public Name As String
        Public iValue As Short            '16Bit
        Public siValue As Single          '32Bit
        Public diValue As Integer         '32Bit
        Public qdValue As Long            '64Bit
        Public stValue As String          ' String
        Public dbValue As Double          ' 64Bit
    End Structure

    Structure struct_ContainerListe_Entry
        Public NR As Integer
        Public FeldName As String
        Public Infotext As Integer
        Public FeldNummer As Integer
        Public Passwort As Integer
        Public Transparent As Integer
        Public ContainerNummer As Integer
        Public lfdContainerNR As Integer
    End Structure
    ''' <summary>
    ''' Each member has an explicit value, so reordering the members does not renumber them. 15, 18,
    ''' 32 and 41 to 98 have no member: converting such a number to Feldtypen gives an unnamed
    ''' value, for which Enum.IsDefined returns False.
    ''' </summary>
    Enum Feldtypen
        FormFarbschalter = 0
        Schalter = 1
        BitSchalter = 2
        Dezimal = 3
        AnalogBalken = 4
        Meldetext = 5
        Menü = 6
        Aufruf = 7
        ApplikationEnde = 8
        TextReport = 9
        RezeptSpeichern = 10
        RezeptLaden = 11
        RezeptLöschen = 12
        Zeit = 13
        Datum = 14
        ASCIIZeichenkette = 16
        LinienAnimation = 17
        Taster = 19
        ProFormat = 20
        LinienDiagramm = 21
        SymbolAnimation = 22
        Bildformat = 23
        TastenTransfer = 24
        DBReport = 25
        ProtokollBlock = 26
        KreisZeiger = 27
        Meldestatistik = 28
        Tabelle = 29
        Bezeichnung = 30
        Menüschalter = 31
        Mediafeld = 33
        Linienschreiber = 34
        Skala = 35
        DBSteuerung = 36
        Systemfeld = 37
        ReportFeld = 38
        CHART = 39
        Zeitleiste = 40
        Container = 99
    End Enum

    ''' <summary>
    ''' Five independent flags. DisabledAndInactive is stored separately and is not computed from
    ''' Disabled and Inactive.
    ''' </summary>
    Structure FieldStatus
        Public Disabled As Boolean
        Public Activate As Boolean
        Public Invisible As Boolean
        Public Inactive As Boolean
        Public DisabledAndInactive As Boolean
    End Structure

    Structure EingabeFeldType
        Dim NR As Integer
        Dim W As Integer
        Dim H As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' Has one array field for each element type. All of them start as Nothing, and only those a
    ''' caller allocates hold data. When an instance is stored in a Hashtable it is boxed, so
    ''' changing a field of a value read back leaves the stored entry unchanged until it is written
    ''' back under the same key.
    ''' </summary>
    Structure ht_ARRAY_Content_Structure
        Public GR As Integer
        Public PV As Integer
        Public Anzahl As Integer
        Public Offset As Integer
        Public Gelesen As Integer
        Public InBearbeitung As Boolean
        Public Timestamp As DateTime
        Public Vartyp As Integer
        Public INT_ARRAY() As Integer
        Public DOUBLE_ARRAY() As Double
        Public INT64_ARRAY() As Long
        Public STRING_Array() As String
    End Structure

    ''' <summary>
    ''' KAuftraege ArrayList who Handles Container List for PaintTable Routine
    ''' Memory for fields are created in PaintTable() always (Memory Fringment)
    ''' Memory for Performance by Reusage reduced to this internal list of handled fields
    ''' Nothing is connected to the original ContainerList
    ''' THATS WHY ST-FieldExists IS NOT USED HERE
    ''' </summary>
    ''' <remarks>Field ContainerNR is removed</remarks>
    Structure kAuftraege_Struct
        Public GR As Short
        Public PV As Short
        Public Timestamp As Long
        Public Wurdeaufgerufen As Boolean
        Public Erstesmal_zurück As Boolean
        Public EreignisFlag As Boolean
        Public NichtImBild As Boolean
        Public BildInBild As Boolean ''V287A Container Integration
    End Structure

    ''' <summary>
    ''' GR and PV are Integer here, whereas PVADR uses Short. GlobalName is a String, so each of the
    ''' 66,049 VDF entries starts with GlobalName set to Nothing.
    ''' </summary>
    Structure PV_Struct
        Public GlobalName As String
        Public VariablenTyp As Byte 'Variablentyp aus VDF 8 Meldetext 
        Public Kopplung As Byte 'Kopplung XW DRANETRA1
        Public StationsNR As Byte 'StationsNR
        Public DatenBereich As Short 'DatenbereichDRANETRA1
        Public Offset As Short 'Offset DRANETRA1
        Public Anzahl As Short 'Bitanzahl DRANETRA1
        Public Modus As Byte
        Public Intervall As Byte 'Intervall * 100 ms
        Public Vorgabe As Short
        Public GeändertFlag As Boolean 'AktuellwertFlag
        Public SchreibenFlag As Boolean 'Anforderungswert Schreibenflag
        Public SchreibenZeitstempel As Long 'Zeitstempel für Schreibauftrag
        Public Reserve As Short 'intern DDE gelesen Flag oder Datenbaustein für Indirekte Kopplung
        Public Wert As Short
        Public PV As Integer 'Indexwert der VDF dieser Variable
        Public GR As Integer 'ArrayIndex der VDF dieser Variable
        Public RemanentWert As Short
        Public LastChangeDate As DateTime

        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean

        Public OPC_QUALITY As Integer
        Public OPC_TimeStamp As Long
        Public ValidOnlineValue As Boolean
        Public GlobalNameChanged As Boolean ' darf nicht schon Initdowork verworfen werden

    End Structure

    ''' <summary>
    ''' Has the same names and types as the change, write and monitoring fields of PV_Struct, but no
    ''' address fields. Values move between the two structures only by copying field by field.
    ''' </summary>
    Public Structure structExVDF
        Public GeändertFlag As Boolean 'AktuellwertFlag
        Public SchreibenFlag As Boolean 'Anforderungswert Schreibenflag
        Public SchreibenZeitstempel As Long 'Zeitstempel für Schreibauftrag
        Public Wert As Short
        Public LastChangeDate As DateTime

        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean
    End Structure

    ''' <summary>
    ''' Script is an interface reference and starts as Nothing. Copying a Script_Struct copies OnOff
    ''' and both counters, but the two copies point at the same IScript object.
    ''' </summary>
    Structure Script_Struct
        Public OnOff As Boolean
        Public Fehlerzähler As Integer
        Public LastFehler As Integer
        Public Script As IScript
    End Structure

    Structure StructSystemTimer
        Public Counter As Long
        Public PV As PVADR
        Public isRealTimer As Boolean
        Public Fire_TimeStamp As DateTime
        Public Create_TimeStamp As DateTime
        Public Inverted As Boolean
    End Structure

    ''' <summary>
    ''' Upper bound 10 gives 11 strings, all starting as Nothing.
    ''' </summary>
    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False

    'Anzeige
    Public glbMeldeListeFontSize As Single
    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""
    ''' <summary>
    ''' As New creates these objects when the module initialises, on whichever thread first touches
    ''' the module. ScriptMeldeBox is a form, and a Windows Forms control belongs to the thread that
    ''' creates its window handle.
    ''' </summary>
    Public cScriptCALROZO As New LannetecScriptAdapter
    Public cScriptVdf As New VdfAccessor
    Public cScriptDebug As New CDEBUG
    Public cScriptVISAMVB As New LannetecVbFunctions
    Public ScriptMeldeBox As New frmMeldeBox

    Public StatusleisteOnTop As Boolean = True
    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String
    Public m_appPath As String = ""
    Public glb_ProjekteOrdner As String = ""
    Public visampfad As String = ""

    Public KleineStatusLeiste_Xpos, KleineStatusLeiste_Ypos As Integer

    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False

    Public glbMeldeListeFensterOffen As Boolean = False

    Public sLocale() As String

    Public RemoteKanal() As Schnittstellen.iDRANETRA_Type

    Public glbMouseX As Integer
    Public glbMouseY As Integer
    Public glbMouseBL As Integer
    Public glbMouseBR As Integer
    Public glbMouseBM As Integer
    Public glbCursorArt As Integer
    Public glbSystemsteuerwort As Short
    Public glbSystemTimer As Short
    Public CALROZOService_Aufträge As Integer
    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Integer = 29012
    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False
    Public glb_IdletimerBasis As Integer = 0 'baisiert auf Zyklus ca in ms
    Public glb_Idletimer_Value As Integer 'baisiert auf Zyklus ca in ms


    Public Enum Server_Features
        NoFeature
        LANNETEC_TCP_IP
        ISO_TCP
        MODBUS_TCP
        WebRemote
        Protocoll
        Alarms
        Recept
        FB
        Speech_recognition
        UserAdministration
        InvalidOnlineValues
        System_log
        User_log
        GSM_Receive
        SNMP
        SNMP_Trap_Receiver
    End Enum

    ''' <summary>
    ''' An enum field defaults to 0, so this starts as NoFeature, the first member.
    ''' </summary>
    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean


    ''' <summary>
    ''' An event declared in a module is shared by the whole program. Handlers attach with
    ''' AddHandler and the event is fired with RaiseEvent.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler


    ''' <summary>
    ''' Its parameters match the UnhandledExceptionEventHandler delegate, so it can be attached to
    ''' AppDomain.CurrentDomain.UnhandledException or to the event above.
    ''' </summary>
    Public Sub MyUnhandledExceptionEventHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)

    End Sub

    Public WatchDog_GUI As WatchDog
    Public WatchDog_DRANETRA(MaxKanäle) As WatchDog
    Public WatchDog_Script As WatchDog
    ''' <summary>
    ''' Members take the values 0 to 8 in order, and the Byte base type fits them into the Byte
    ''' field PV_Struct.Modus without conversion. Inserting a member anywhere but at the end
    ''' renumbers every member after it.
    ''' </summary>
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
    ''' Implicit numbering that ignores the blank lines: VDF_Absolut is 0, VDF_WORD 7,
    ''' VDF_ARRAY_OF_INTEGER 8, VDF_ARRAY_OF_WORD 9, VDF_QUAD 10, VDF_DOUBLE 11 and
    ''' VDF_ARRAY_OF_DOUBLE 18. Adding a member in the middle shifts every later number.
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

    ''' <summary>
    ''' Values 0 to 7 in order. SetzeSystemEreigniss takes one of these values.
    ''' </summary>
    Enum Systemereignisse
        CALROZO_Neustart_abgeschlossen
        Bedienereingabe_erfolgt
        Tasterfeld_wurde_losgelassen
        rechte_Maustaste_wurde_losgelassen
        linke_Maustaste_wurde_losgelassen
        VKK_Störung
        Alle_Kanäle_wurden_bearbeitet
        Rezeptur_wurde_geladen
    End Enum

    ''' <summary>
    ''' Werte starts as Nothing, and copying the structure shares that array rather than duplicating
    ''' it.
    ''' </summary>
    Structure Schreibauftrag_Type
        Public VDF As PVADR
        Public Werte() As Short
    End Structure

    ''' <summary>
    ''' Kanal_Info(i).Aktiv = True writes the array slot itself, while assigning Kanal_Info(i) to a
    ''' local and changing the local leaves the slot unchanged. The Vkk32B_HL field here is separate
    ''' storage from the module array of the same name.
    ''' </summary>
    Structure Kanal_Bearbeitung_Struct
        Public Aktiv As Boolean 'Kanal aktiviert ja/nein
        Public GR As Short
        Public PV As Short
        Public InBearbeitung As Boolean 'Kanal wird gerade bearbeitet ja/nein
        Public actTime As Integer 'Bearbeitungszeit in Sekundenzähler
        Public Auftragzähler As Integer 'Zählt wie oft der Kanal abgearbeitet wurde
        Public Intervall As Short 'Intervall * 100 ms
        Public Modus As Short
        Public Ereignis As Boolean 'Kanal wurde zum Bearbeiten aufgerufen
        Public AnzahlAufträge As Short 'Anzahl der Aufträge für diesen Kanal
        Public SchreibaufträgeAktiv As Short 'Ist Eintrag in Schreibaufträge vorhanden
        Public GuteAufträge As Long 'Anzahl guter Aufträge
        Public SchlechteAufträge As Long 'Anzahl schlechter Aufträge
        Public FehlerStehtAn As Boolean 'Dient nur für Statusanzeige in VKK-Fenster
        Public AuftragsListe As Short 'Anzahl der Aufträge im ArrayListe
        Public NeustartNötig As Boolean 'Besonderen Fehler festgestellt echtem Neustart nötig
        Public NeustartNötigFehler As Short 'Anzahl der besonderen Fehler
        Public NeustartNötigBackuptime As Single 'daferiert bis Neustart bleibt im DRANETRA
        Public SekundenbisNeustart As Integer
        Public Lifesign As Integer 'Soll ValidOnlineValue anzeigen
        Public Vkk32B_HL As Boolean 'Pro Kanal wege Datatypeswitch
        Public OffsetSchritt As Integer
        Public Startverzögerung As Boolean
        Public VDFKomplettBearbeitenZeit1 As Integer
        Public VDFKomplettBearbeitenZeit2 As Integer
        Public NeustartVerhindern As Boolean
        Public Array_InBearbeitung As Boolean 'Array stehen an zur Bearbeitung nicht nur alle VDF wie sonst
        Public Erstesmal_Erfolgreich_gelesen As Boolean
        Public Erstesmal_Komplett_Durch As Boolean
        Public DLLName As String
    End Structure

    ''' <summary>
    ''' The Short fields limit GR, PV, Offset and BitAnzahl to 32767. PVADR32 widens them to Integer
    ''' and adds From_GR and From_PV. Under Option Strict Off, assigning a PVADR32 value above 32767
    ''' to one of these fields compiles, and VB throws OverflowException at run time unless integer
    ''' overflow checks are disabled.
    ''' </summary>
    Structure PVADR
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public BitAnzahl As Short
        Public ArrayIndex As Integer
    End Structure

    Structure PVADR32
        Public GR As Integer
        Public PV As Integer
        Public Offset As Integer
        Public BitAnzahl As Integer
        Public ArrayIndex As Integer
        Public From_GR As Integer
        Public From_PV As Integer
    End Structure

    Public glbfrmMeldungsliste As frmMeldungsliste
    Public frmMeldungslisteBinDran As Boolean = False
    Public glbFieldFontList As New ArrayList

    ''' <summary>
    ''' The constructor treats 256 as an inclusive bound, so this stack allocates 257 slots, 0 to
    ''' 256.
    ''' </summary>
    Public m_PicturePushPop As New PushPopListPictures(256)

    Function GetGlobalNameEntry(ByVal GlobalName As String) As Integer
    End Function


    Sub SetGlobalNameEntry(ByVal gr As Integer, ByVal pv As Integer, ByVal GlobalName As String)
    End Sub 'für globale Namen

    Public Function B2String(ByRef Bytearray() As Byte, ByVal Offset As Short, ByVal Anzahl As Short) As String

    End Function


    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

    End Function
    Public Function I2B(ByVal int As Integer, ByVal pos As Integer) As Byte

    End Function

    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer

    End Function

    Public Function Int2Color(ByVal Farbe As Integer) As Color


    End Function

    Structure ExtData
        Public LayerNR As Byte
        Public Rounded As Byte
        Public Effect As Byte
        Public statusGr As Byte
        Public statusPV As Byte
        Public statusOffset As Byte
        Public statusBitanzahl As Short
        Public Bildoffsetverwenden As Short
        Public BildOffset_GR As Byte
        Public BildOffset_PV As Byte
        Public BildOffset_Array As Integer
        Public ContainerNR As Integer
        Public StatusArrayIndex As Integer
        Public HauptArrayIndex As Integer
        Public MinArrayIndex As Integer
        Public MaxArrayIndex As Integer
        Public MinGWArrayIndex As Integer
        Public MaxGWArrayIndex As Integer
        Public FieldGroupableBlocked As Byte
    End Structure


    Public Sub EndKanäleForce(ByVal I As Integer)

    End Sub

    Public Sub EndKanäle_Unload(ByVal I As Integer)


    End Sub

    Public Sub EndKanäle(ByVal I As Integer)

    End Sub

    ''' <summary>
    ''' Returns True for every argument. When vaPVNR is omitted it is -1.
    ''' </summary>
    Public Function VDF_Auffrischen(ByVal VdfGruppeAufrischenWert As Integer, Optional ByVal vaPVNR As Integer = -1) As Boolean
        Return True
    End Function

    Public Sub VDF_Aufgefrischt_Reset(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer)
    End Sub

    Public Function VDF_Aufgefrischt_Status(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Boolean
        Return True
    End Function

    Public Sub initKanäle(ByVal I As Integer)
    End Sub

    Public Function LoadScripte() As Integer
    End Function

    Public Function SetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean
        Return True
    End Function

    Public Function GetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer) As String
    End Function

    Public Function LoadInfotext(ByVal Filename As String) As Long
    End Function

    Public Function SetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean
        Return True
    End Function

    Public Function GetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer) As String
    End Function

    Public Function LoadFieldtextOld(ByVal Filename As String) As Long
    End Function

    Public Function LoadFieldtext(ByVal Filename As String) As Long
    End Function

    Public Function IsUniCode(ByVal Filename As String) As Boolean
        Return True
    End Function

    Public Function LoadGroupNames(ByVal filename As String) As Integer
    End Function

    Public Function LoadGlobalNametext(ByVal Filename As String) As Long
    End Function

    Public Function UpdateGlobalNametext(ByVal Filename As String) As Long
    End Function

    Public Function LoadLocale(ByVal Number As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns an array of StructFieldFontEx, the structure declared near the top of the module.
    ''' </summary>
    Public Function LoadFieldFontExt(ByVal Filename As String, ByVal Offset As Integer) As StructFieldFontEx()
    End Function

    Public Function LoadFieldFontList(ByVal Filename As String) As Boolean
        Return True
    End Function

    Public Function Get_Project_Info(ByVal Projektname As String, ByRef Info As String, ByRef Datum As String) As Boolean
        Return True
    End Function

    Public Function LoadProject(ByVal Projektname As String) As Boolean
        Return True
    End Function

    Public Sub CopyINI()
    End Sub

    ''' <summary>
    ''' WatchDog is a value type. WatchDog_DRANETRA(i).Enabled = True changes the array slot, while
    ''' assigning the element to a local first changes only the copy.
    ''' </summary>
    Public Structure WatchDog
        Public Zeit As Integer 'ms
        Public ActZeit As Integer 'ms
        Public BackupSekunden As Integer
        Public Name As String
        Public Enabled As Boolean
        Public Schritt As Integer
        Public Fired As Boolean
    End Structure

    Public Sub LoadVDF_Setup()
    End Sub

    Public Sub UpdateVDF_Setup(Optional ByVal sGR As Integer = -1, Optional ByVal sPV As Integer = -1)
    End Sub

    Public Sub UpdateAuftrag(ByVal GR As Integer, ByVal PV As Integer)

    End Sub

    Public Sub ClearAuftrag(ByVal GR As Integer, ByVal PV As Integer)

    End Sub

    Public Sub _DBG(ByVal Instring As String)

    End Sub

    Public Sub NewBacNet_Server()
    End Sub

    Public Sub EndBacNet_Server()
    End Sub

    Public Sub NewCALLAROService_Server()
    End Sub

    Public Sub EndCALLAROService_Server()
    End Sub

    ''' <summary>
    ''' STAThread puts the main thread in a single-threaded COM apartment, which Windows Forms needs
    ''' for features such as the clipboard and drag and drop. It takes effect only on the entry
    ''' point.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        ' Main2 runs first, and the two server shutdown calls follow only after it returns,
        ' service server before BacNet server.
        Main2()
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub

    Public Sub Main2()
    End Sub

    Public Sub MainEnde()
    End Sub

    ''' <summary>
    ''' Takes a Server_Features value and an on/off flag. GetServerRunning below takes an Integer,
    ''' so a Server_Features value passed to it converts implicitly.
    ''' </summary>
    Public Sub Server_On_Off(ByVal serverNR As Server_Features, ByVal AnAus As Boolean)
    End Sub

    Public Function GetServerRunning(ByVal ServerNR As Integer) As Integer
    End Function

    Public Sub VDF_Laden_Remanent()
    End Sub

    Public Sub VDF_Laden()
    End Sub

    Public Sub VDF_Speichern()

    End Sub

    ''' <summary>
    ''' Holds a picture number together with the same six offsets as the glb_BildOffset_ fields,
    ''' three Integers and three Strings.
    ''' </summary>
    Structure PicturePushPop_struct
        Public PictureNumber As Integer
        Public Bild_Offset_GR As Integer
        Public Bild_Offset_PV As Integer
        Public Bild_Offset_Array As Integer

        Public Bild_Offset_station As String
        Public Bild_Offset_Datenbereich As String
        Public Bild_Offset_offset As String
    End Structure


    ''' <summary>
    ''' Fixed-capacity stack of PicturePushPop_struct values stored in pq_stack. Each constructor
    ''' allocates the whole array up front, and pq_count starts at 0.
    ''' </summary>
    Public Class PushPopListPictures
        ''' <summary>
        ''' An inclusive upper bound, so the array has MAX_BILDER + 1 slots.
        ''' </summary>
        Dim MAX_BILDER As Integer
        Dim pq_stack() As PicturePushPop_struct
        Dim pq_count As Integer

        ''' <summary>
        ''' Without an argument, the capacity bound is 128, giving 129 slots, 0 to 128.
        ''' </summary>
        Public Sub New()
            MAX_BILDER = 128
            ReDim pq_stack(MAX_BILDER)
            Dim i As Integer
            For i = 0 To MAX_BILDER
                ' Assigning Nothing to a structure element resets it to default values:
                ' PictureNumber and the offsets 0, and the three strings Nothing.
                pq_stack(i) = Nothing
            Next
        End Sub

        ''' <summary>
        ''' Max becomes the inclusive upper bound. For example, Max = 256 gives 257 slots, and Max =
        ''' 0 gives a single slot.
        ''' </summary>
        Public Sub New(ByVal Max As Integer)
            Dim i As Integer
            MAX_BILDER = Max
            ReDim pq_stack(MAX_BILDER)
            For i = 0 To MAX_BILDER
                pq_stack(i) = Nothing
            Next

        End Sub

        Public Function Count() As Integer
        End Function

        Public Function Pop() As PicturePushPop_struct
        End Function

        Public Sub Push(ByVal m_i As PicturePushPop_struct)
        End Sub

    End Class

    Public Sub GUI_ScriptÄnderung()

    End Sub

    Public Sub Invalidate_all_fields_or_list()
    End Sub

    Public Sub EnableTableRedraw()

    End Sub

    Public Sub Thread_Scripte_Ausführen()
    End Sub
    Public Sub Scripte_Ausführen()

    End Sub

    Function CheckDesktopDimensions() As Boolean
        Return True
    End Function

    Public Sub AllWatchDog(ByVal Status As Boolean)

    End Sub

    Public Sub WatchDog_Ueberwachung()

    End Sub

    Public Sub SetzeSystemEreignisMaustaste(ByVal e As MouseEventArgs)
    End Sub

    Public Sub SetzeSystemEreigniss(ByVal Ereignis As Systemereignisse)

    End Sub

    Public Function GetNextSeconds(ByVal Modus As Integer) As Long

    End Function

    Public Function GetSeconds() As Long

    End Function

    Public Function GetNow() As Date
    End Function

    Function TimeStamp() As String

    End Function

    Public Sub Kanäle_intern_Bearbeiten()
    End Sub

    Public Function Red(ByVal RGBInt As Integer) As Integer
    End Function

    Public Function Green(ByVal RGBInt As Integer) As Integer
    End Function

    Public Function Blue(ByVal RGBInt As Integer) As Integer
    End Function

    Public Function Version_2_INT(ByVal version As String) As Integer

    End Function

    ''' <summary>
    ''' Takes an extra angle argument; the overload below has the same parameters without it.
    ''' </summary>
    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer, ByVal angle As Integer)
    End Sub

    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer)
    End Sub

    Public Function GetCommandline() As String
    End Function

    Public Sub StaTUSleisteEnable(ByVal Wert As Boolean)
    End Sub

    Public Sub EingabeErfolgt(ByVal Feldnummer As Integer)
    End Sub

    Public Function sVal(ByVal Instring As String) As String
    End Function

    Public Function sValKomma(ByVal Instring As String) As String
    End Function

    Public Function CleanFilename(ByVal Filename As String) As String
    End Function

    Public Function CheckFileName(ByVal Filename As String) As String
    End Function

    Public Function Umlautewandeln(ByVal Instring As String) As String
    End Function

    Public Function GetImageFromResource(ByVal Name As String) As Bitmap
    End Function

    Public Sub DebugMeldung(ByVal Dummy As String, Optional ByVal DTyp As Integer = 0)
    End Sub

    Public Function GetPictureSize(ByVal Filename As String) As Size
    End Function

    ''' <summary>
    ''' The array is passed ByRef, and size is a Long, wider than the Integer range that array
    ''' indexes use.
    ''' </summary>
    Public Sub ShellSortString(ByRef a() As String, ByVal size As Long)
    End Sub

    Public Function ReplaceCallaroPath(ByVal Filename As String) As String
    End Function

    Public Sub MemoryStatus2Disk(ByVal Instring As String)
    End Sub

    Public Function CloseDataTable(ByVal dbConnection As String) As Object
    End Function

    Public Function GetDatatable(ByVal dbConnection As String) As DataTable
    End Function

    Public Function GetScreenRect(ByVal x As Integer, ByVal y As Integer) As Rectangle
    End Function

    Public Sub Adjust_window_to_Screen(ByRef x1 As Integer, ByRef y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
    End Sub

    Public Sub CHK0()

    End Sub

    Public Sub CHKO()

    End Sub

    Public Function GetCallingProc() As String
    End Function

    ''' <summary>
    ''' Type of the module field Bildwechsel. All three fields start at False or 0.
    ''' </summary>
    Public Structure structBildWechsel
        Public ScriptAktiv As Boolean
        Public StehtAn As Boolean
        Public Zeitstempel As Long
    End Structure
End Module
