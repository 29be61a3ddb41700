' Holds the shared state of the whole runtime as Public module fields: logging and debug switches,
' screen, mouse and gesture values, picture-offset sets with two copy levels, watchdog and channel
' records, and the fixed-size two-dimensional VDF table of PV_Struct records with its companion
' VDF_Ex block. The structures and enums declared alongside give those fields their shapes and the
' numeric codes for field types, variable types, refresh modes, server features and system events.
' As module members, every field exists once per process and any thread can read or write it, and
' the module takes no lock, so coordinating access across threads is left to the callers.
' Initializers run once, when the module is first used, which also allocates the large arrays and
' constructs the Hashtables, script-host objects, a message-box form and the main Windows Forms
' timer; Main, marked STAThread, is the entry point.
Imports System.Globalization
Imports System.Threading

''' <summary>
''' As a VB Module, every member is implicitly Shared and can be used from any file without the
''' ModGlobal prefix; the field initializers below run once, in declaration order, the first time
''' any member is accessed.
''' </summary>
Public Module ModGlobal
    Public glb_Keyboardhook As Boolean = False
    Public pw_GLB As String = ""
    Public MainThread As Thread
    Public counter_Exec As PerformanceCounter
    Private HintergrundThread As Thread
    Public glb_LineNR As Integer
    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' New Rectangle() gives X, Y, Width and Height of 0, so IsEmpty is True and Contains returns
    ''' False for every point until the rectangle is replaced.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As Rectangle = New Rectangle()
    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False
    ''' <summary>
    ''' All four bounds start at -1 rather than the Integer default of 0, so a test for -1 tells
    ''' these initial values apart from any real position or size of 0 or more.
    ''' </summary>
    Public glb_VKKStatusFenster_X As Integer = -1
    Public glb_VKKStatusFenster_Y As Integer = -1
    Public glb_VKKStatusFenster_W As Integer = -1
    Public glb_VKKStatusFenster_H As Integer = -1
    Public GLB_IdleBlocker As Boolean = False
    Public ProductName As String = ""
    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer
    Public glbScriptName As String = ""
    Public glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
    ''' <summary>
    ''' Defaults to 100; the name gives the unit as milliseconds.
    ''' </summary>
    Public glbTasterEntprellzeit_in_ms As Integer = 100
    ''' <summary>
    ''' The three name Hashtables are created with the module, so they start empty but never
    ''' Nothing. Being non-generic, they take keys and values as Object, a lookup of a missing key
    ''' returns Nothing instead of throwing, and a Hashtable supports many concurrent readers with
    ''' one writer but not several writers at once.
    ''' </summary>
    Public GlobalName_hashtable As New Collections.Hashtable
    Public GlobalName_hashtable_PV As New Collections.Hashtable
    Public GlobalNameVar_hashtable As New Collections.Hashtable
    ''' <summary>
    ''' A structure held directly in a module field, so a statement such as Bildwechsel.StehtAn =
    ''' True changes the stored value in place; copying it into a local first would change only the
    ''' copy.
    ''' </summary>
    Public Bildwechsel As structBildWechsel
    Public DesktopNR As Integer = 1
    ''' <summary>
    ''' Non-generic like the name tables, so entries come back as Object and need a cast before
    ''' their fields can be used.
    ''' </summary>
    Public ht_ARRAY As New Collections.Hashtable
    Public WhiteList As New cWhiteList
    ''' <summary>
    ''' Declared with upper bound 255, so it has 256 entries, 0 through 255, each Nothing until
    ''' filled.
    ''' </summary>
    Public glbGroupNames(255) As String
    Public DoWatcher As Boolean = False
    Public glbAWC As Integer = -1
    Public Clear_Active As Boolean = False
    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False
    Public glb_GroupEditNR As Integer = 0
    Public m_MainTickTime As Integer
    Public AnzahlRezeptNameWorte As Short = 10
    Public RemoteBildSteuerungAus As Boolean = False
    Public BinDran As Boolean = False
    Public VorzeichnenFlag As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it starts at Date.MinValue; an elapsed-time calculation against Now
    ''' made before the first assignment gives a span of many centuries.
    ''' </summary>
    Public lastActivity As Date

    ''' <summary>
    ''' 1048576 equals 1024 × 1024; being a Long, the threshold can be raised well past the Integer
    ''' limit.
    ''' </summary>
    Public MinFreeSpace As Long = 1048576

    Public MN2 As Boolean = False
    ''' <summary>
    ''' Unlike most switches in this module, RebootMode and DRANETRA_Error start True.
    ''' </summary>
    Public RebootMode As Boolean = True
    Public DRANETRA_Error As Boolean = True

    Public DBVerbindungenCount As Integer = 0
    Public DBVerbindungenError As String = ""
    ''' <summary>
    ''' The Boolean switches from here to TIME_RECEPT all start False except DRANETRA_LOG_JOB_ERROR,
    ''' which starts True; DRANETRA_LOG_MODE and DRANETRA_LOG_JOB_CREATE are Integers starting at 0.
    ''' </summary>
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
    ''' <summary>
    ''' The desktop bounds and the two BCK copies have no initializer, so all six start at 0.
    ''' </summary>
    Public glb_DesktopX As Integer
    Public glb_DesktopY As Integer
    Public glb_DesktopW As Integer
    Public glb_DesktopH As Integer
    Public glb_DesktopXBCK As Integer
    Public glb_DesktopYBCK As Integer
    Public glb_MeldeSystemInfoFensterOffen As Boolean = False
    ''' <summary>
    ''' The gesture start and end times begin at DateTime.MinValue and the coordinates and ID at 0
    ''' until a gesture is stored.
    ''' </summary>
    Public glb_lastGestureComplete As Boolean
    Public glb_lastGestureID As Integer
    Public glb_lastGestureStartTime As DateTime
    Public glb_lastGestureEndTime As DateTime
    Public glb_lastGestureStartX As Integer
    Public glb_lastGestureStartY As Integer
    Public glb_lastGestureEndX As Integer
    Public glb_lastGestureEndY As Integer
    Public INI_XOffset As Integer
    Public INI_YOffset As Integer
    ''' <summary>
    ''' Four separate flags for script-caused changes to fields, field text, info text and field
    ''' input; each starts False, and setting one does not set any other.
    ''' </summary>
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
    ''' <summary>
    ''' A Byte rather than a Boolean, so it can hold any state from 0 through 255, starting at 0.
    ''' </summary>
    Public ScriptEngineActive As Byte = 0
    Public PrintingEnabled As Boolean = True
    ''' <summary>
    ''' FB_Threaded starts True while ScriptEngine_Threaded starts False, so the two settings begin
    ''' in opposite states.
    ''' </summary>
    Public FB_Threaded As Boolean = True
    Public ScriptEngine_Threaded As Boolean = False
    Public ScriptEngine_Delay As Integer = 0
    Public No_windowstimer As Boolean = False
    Public VisualNotificationsEnabled As Boolean = True
    ''' <summary>
    ''' Both separators are read from NumberFormatInfo.CurrentInfo once, when the module
    ''' initializes, on whichever thread touches it first, and a later change of CurrentCulture does
    ''' not update them. With a German culture, for example, strNumberSep is "." and strDecimalSep
    ''' is ","; with an English (US) culture it is the reverse.
    ''' </summary>
    Public strNumberSep As String = NumberFormatInfo.CurrentInfo.NumberGroupSeparator
    Public strDecimalSep As String = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    Public SerComportType As Integer

    ''' <summary>
    ''' Every debug switch from DebugMode to DebugExeServer starts False.
    ''' </summary>
    Public DebugMode As Boolean = False
    Public DebugKanal As Boolean = False
    Public DebugScript As Boolean = False
    Public DebugTCP As Boolean = False
    Public DebugSQL As Boolean = False
    Public DebugModem As Boolean = False
    Public DebugExeServer As Boolean = False
    Public vkkinfo_Flag As Boolean = False
    Public tk1 As Integer
    Public tk2 As Integer
    Public Meldung As String
    Public glb_Show_Value_is_Valid_in_Field As Boolean = False
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False

    Public Effekt_EingabeDialog As Integer = 2
    Public Effekt_Farbe_Zahl As System.Drawing.Color
    Public Effekt_Farbe_OK As System.Drawing.Color
    Public Effekt_Farbe_CLR As System.Drawing.Color
    Public Effekt_Farbe_Umschalt As System.Drawing.Color
    ''' <summary>
    ''' FromArgb with three arguments takes red, green and blue and sets alpha to 255, so the ESC
    ''' colour is opaque; the four Effekt_Farbe fields above have no initializer and start as a
    ''' default Color, equal to Color.Empty with alpha 0.
    ''' </summary>
    Public Effekt_Farbe_ESC As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 200, 200)

    ''' <summary>
    ''' MaxGR and MaxPV are Const, so their values are substituted into every use at compile time
    ''' and can size the array declarations VDF and VDF_Ex.
    ''' </summary>
    Public Const MaxGR As Int32 = 256
    Public Const MaxPV As Int32 = 256
    ''' <summary>
    ''' The first dimension runs 0 through 6000 and the second 0 through MaxPV - 1 = 255, giving
    ''' 6001 × 256 = 1,536,256 structExVDF values, allocated as one block when the module
    ''' initializes.
    ''' </summary>
    Public VDF_Ex(6000, MaxPV - 1) As structExVDF
    ''' <summary>
    ''' A variable, not a Const: WatchDog_DRANETRA is sized from it once at module start (0 through
    ''' 14), so changing MaxKanäle later does not resize that array.
    ''' </summary>
    Public MaxKanäle As Int32 = 14
    Public Const MaxBilder As Int32 = 8
    Public Const MaxGROnline As Int32 = 8
    Public Const ScriptAnzahlMax As Int32 = 1
    Public Const MaxKanäleOnline As Int32 = 1
    Public Use256Channels As Boolean = False
    ''' <summary>
    ''' Despite its const prefix, this is an ordinary variable that starts at 10 and can be
    ''' reassigned.
    ''' </summary>
    Public constMaxChannels As Integer = 10

    ''' <summary>
    ''' Live picture offsets; the _Copy and _Copy_BCK sets below hold the same three Integers, and
    ''' the Station, Datenbereich and Offset strings go with them, so each set mirrors the six
    ''' offset fields of PicturePushPop_struct.
    ''' </summary>
    Public glb_BildOffset_GR As Integer = 0
    Public glb_BildOffset_PV As Integer = 0
    Public glb_BildOffset_Array As Integer = 0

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

    ''' <summary>
    ''' MaxSLocale and MaxSchreibAufträge are Const like MaxGR, so any array declared with them is
    ''' sized at compile time.
    ''' </summary>
    Public Const MaxSLocale As Int32 = 100
    Public Const MaxSchreibAufträge As Int32 = 8192
    Public GlbFormFarbschalterGeändert As Boolean = False
    Public glbWatchDogEnable As Boolean = True
    ''' <summary>
    ''' A Const, so every test of it is settled at compile time; switching it needs a rebuild,
    ''' unlike the Boolean variables around it.
    ''' </summary>
    Public Const extKanalÜberwachung As Boolean = False
    Public FehlerStehtAnVeriegelung As Boolean
    Public MAX_STORAGE_MEMORY As Integer = 0
    Public CommandLine As String = String.Empty
    Public RestartFlag As Boolean = False
    Public MeldesystemPort As String = ""
    Public MeldesystemDateTime As String = ""
    Public ProtokollierungPort As String = ""
    Public Protokollierung_MDB_LOG As Boolean = False
    ''' <summary>
    ''' Defaults to 9600 and is stored as a Long.
    ''' </summary>
    Public ProtokollierungBaudrate As Long = 9600
    Public SQLNORESET As Boolean = False
    Public LDAP As Boolean = False
    ''' <summary>
    ''' Starts as Nothing rather than an empty string. VB's = comparison treats Nothing and "" as
    ''' equal, but a member call such as .Length on this field throws NullReferenceException.
    ''' </summary>
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean
    Public printer_Hardcopy As String = ""
    Public Printer_Linienschreiber As String = ""
    Public Printer_ReportFeld As String = ""
    ''' <summary>
    ''' Private, so only this module reads InternIntervall (8), InternIntervallKurz (4) and
    ''' InternStatus.
    ''' </summary>
    Private InternIntervall As Int32 = 8
    Private InternIntervallKurz As Int32 = 4
    Private InternStatus As Boolean
    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Long
    Public glb_OldUsername As String = ""
    Public Trennzeichen As String = ""
    Public glbScriptRuns As Integer
    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0
    Public Const MaxBenutzer As Int32 = 128
    ''' <summary>
    ''' Constructed once, when the module initializes, and shared by every caller.
    ''' </summary>
    Public CCallback As CCallBack = New CCallBack
    ''' <summary>
    ''' A Windows Forms timer starts disabled with the default Interval of 100 ms. Its Tick runs on
    ''' the thread whose message loop it is started from, so a handler can touch forms directly, but
    ''' a long handler blocks that loop.
    ''' </summary>
    Public MainTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer

    Public BeendenFlag As Boolean
    Public ReRun As Boolean
    Public ShutDownFlag As Boolean
    Public ReloadScript As Boolean
    Public NewCommandline As String
    Public PfadKommandoZeile As String = ""
    Public ErstesmalWurdeaufgefrischt As Boolean
    Public BildwechselAktiv As Boolean
    Public BildwechselLastTime As Date

    ''' <summary>
    ''' The three signing switches all start False.
    ''' </summary>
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
    Public fr As frmRuntime
    Public glbfrmMeldungsliste As frmMeldungsliste
    Public frmMeldungslisteBinDran As Boolean = False
    Public glbFieldFontList As New ArrayList

    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String
    Public m_appPath As String = ""
    Public glb_ProjekteOrdner As String = ""
    Public visampfad As String = ""
    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""

    ''' <summary>
    ''' The four script-host objects and ScriptMeldeBox are constructed when the module initializes,
    ''' before any caller can use them; ScriptMeldeBox is one form instance shared by every caller
    ''' rather than one per use.
    ''' </summary>
    Public cScriptCALROZO As New SCRIPTHost.CVOK
    Public cScriptVdf As New SCRIPTHost.CVDF
    Public cScriptDebug As New SCRIPTHost.CDEBUG
    Public cScriptVISAMVB As New SCRIPTHost.CLannetecVB
    Public ScriptMeldeBox As New frmMeldeBox

    Public StatusleisteOnTop As Boolean = True
    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer

    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False

    ''' <summary>
    ''' Declared without bounds, so sLocale and RemoteKanal are Nothing until a ReDim, and indexing
    ''' them before that throws NullReferenceException.
    ''' </summary>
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

    ''' <summary>
    ''' Upper bound 10 gives 11 string slots, 0 through 10, each Nothing.
    ''' </summary>
    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False

    Public glbMeldeListeFontSize As Single

    '=== Strukturen === / Benutzerdefinierte Datentypen
    Public Structure ExtData
        ''' <summary>
        ''' In ExtData, BildOffset_GR and BildOffset_PV are Bytes holding 0 through 255, while the
        ''' module's glb_BildOffset_GR and glb_BildOffset_PV are Integers; converting 256 or a
        ''' negative value into these Bytes raises OverflowException.
        ''' </summary>
        Dim LayerNR As Byte
        Dim Rounded As Byte
        Dim Effect As Byte
        Dim statusGr As Byte
        Dim statusPV As Byte
        Dim statusOffset As Byte
        Dim statusBitanzahl As Short
        Dim Bildoffsetverwenden As Short
        Dim BildOffset_GR As Byte
        Dim BildOffset_PV As Byte
        Dim BildOffset_Array As Integer
        Dim ContainerNR As Integer
        Dim StatusArrayIndex As Integer
        Dim HauptArrayIndex As Integer
        Dim MinArrayIndex As Integer
        Dim MaxArrayIndex As Integer
        Dim MinGWArrayIndex As Integer
        Dim MaxGWArrayIndex As Integer
        Dim FieldGroupableBlocked As Byte
    End Structure

    ''' <summary>
    ''' Five independent Booleans: DisabledAndInactive is its own field, not computed from Disabled
    ''' and Inactive, so changing one leaves the others as they were.
    ''' </summary>
    Public Structure FieldStatus
        Dim Disabled As Boolean
        Dim Activate As Boolean
        Dim Invisible As Boolean
        Dim Inactive As Boolean
        Dim DisabledAndInactive As Boolean
    End Structure
    ''' <summary>
    ''' As a structure, copying an element of WatchDog_DRANETRA into a local and changing it leaves
    ''' the array entry untouched; change it through the index instead. Name starts as Nothing.
    ''' </summary>
    Public Structure WatchDog
        Dim Zeit As Int32
        Dim ActZeit As Int32
        Dim BackupSekunden As Int32
        Dim Name As String
        Dim Enabled As Boolean
        Dim Schritt As Int32
        Dim Fired As Boolean
    End Structure
    ''' <summary>
    ''' Script is an interface reference, so copying a Script_Struct copies only the reference, and
    ''' both copies drive the same script object.
    ''' </summary>
    Public Structure Script_Struct
        Dim OnOff As Boolean
        Dim Fehlerzähler As Int32
        Dim LastFehler As Int32
        Dim Script As ScriptingInterfaces.Lannetec.IScript
    End Structure
    ''' <summary>
    ''' Four array fields of different element types, each Nothing until assigned; copying the
    ''' structure copies the array references, not their contents.
    ''' </summary>
    Public Structure ht_ARRAY_Content_Structure
        Dim GR As Int32
        Dim PV As Int32
        Dim Anzahl As Int32
        Dim Offset As Int32
        Dim Gelesen As Int32
        Dim InBearbeitung As Boolean
        Dim Timestamp As Date
        Dim Vartyp As Int32
        Dim INT_ARRAY() As Int32
        Dim DOUBLE_ARRAY() As Double
        Dim INT64_ARRAY() As Int64
        Dim STRING_Array() As String
    End Structure
    Public Structure EingabeFeldType
        Dim NR As Integer
        Dim W As Integer
        Dim H As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure
    ''' <summary>
    ''' GR and PV are Shorts, wide enough for the 0 through 256 range of the VDF table's indexes;
    ''' Timestamp is a Long.
    ''' </summary>
    Public Structure kAuftraege_Struct
        Dim GR As Short
        Dim PV As Short
        Dim Timestamp As Long
        Dim Wurdeaufgerufen As Boolean
        Dim Erstesmal_zurück As Boolean
        'Für Ereignisgesteuert
        Dim EreignisFlag As Boolean
        'Für Bildroxcessor Feld Ausserhalb des Bild
        Dim NichtImBild As Boolean
        Dim BildInBild As Boolean   '* 8 Bildroxcessoren
    End Structure
    ''' <summary>
    ''' Werte is an array, so a Schreibauftrag_Type placed in a Queue still shares its Werte
    ''' elements with the code that built it; changing Werte(0) afterwards also changes the queued
    ''' entry unless a fresh array is used for each one.
    ''' </summary>
    Public Structure Schreibauftrag_Type
        Dim VDF As PVADR ' GR PV
        ' Letzte Vorgabe
        Dim Werte() As Short
    End Structure
    Public Structure struct_ContainerListe_Entry
        Dim NR As Integer
        Dim FeldName As String
        Dim Infotext As Integer
        Dim FeldNummer As Integer
        Dim Passwort As Integer
        Dim Transparent As Integer
        Dim ContainerNummer As Integer
        Dim lfdContainerNR As Integer
    End Structure
    ''' <summary>
    ''' Bildwechsel holds one of these; Zeitstempel is a Long and both flags start False.
    ''' </summary>
    Public Structure structBildWechsel
        Dim ScriptAktiv As Boolean
        Dim StehtAn As Boolean
        Dim Zeitstempel As Long
    End Structure

    ''' <summary>
    ''' Nothing until a ReDim; each element is a structure value stored in the array, so
    ''' Kanal_Info(i).Aktiv = True updates the slot directly.
    ''' </summary>
    Public Kanal_Info() As Kanal_Bearbeitung_Struct
    ''' <summary>
    ''' 256 flags, 0 through 255, all False at start.
    ''' </summary>
    Public dranetra_DEBUG_Filter(255) As Boolean

    'Deklaration Kanalinfo Struktur
    Public Structure Kanal_Bearbeitung_Struct
        ''' <summary>
        ''' One record per channel entry: the Booleans start False, the counters 0,
        ''' NeustartNötigBackuptime is a Single, and DLLName starts as Nothing.
        ''' </summary>
        Dim Aktiv As Boolean
        Dim GR As Short
        Dim PV As Short
        Dim InBearbeitung As Boolean
        Dim actTime As Int32
        Dim Auftragzähler As Int32
        Dim Intervall As Short
        Dim Modus As Short
        Dim Ereignis As Boolean
        Dim AnzahlAufträge As Short
        Dim SchreibaufträgeAktiv As Short
        ''' <summary>
        ''' Long counters, so they can pass the Int32 limit of 2,147,483,647 without overflowing.
        ''' </summary>
        Dim GuteAufträge As Long
        Dim SchlechteAufträge As Long
        Dim FehlerStehtAn As Boolean
        Dim AuftragsListe As Short
        Dim NeustartNötig As Boolean
        Dim NeustartNötigFehler As Short
        Dim NeustartNötigBackuptime As Single
        Dim SekundenbisNeustart As Int32
        Dim Lifesign As Int32

        ''' <summary>
        ''' This Vkk32B_HL is a field of the structure and is separate from the module-level
        ''' Vkk32B_HL array declared after it.
        ''' </summary>
        Dim Vkk32B_HL As Boolean
        Dim OffsetSchritt As Int32

        Dim Startverzögerung As Boolean
        Dim VDFKomplettBearbeitenZeit1 As Int32
        Dim VDFKomplettBearbeitenZeit2 As Int32
        Dim NeustartVerhindern As Boolean
        '24.11.2011
        Dim Array_InBearbeitung As Boolean
        Dim Erstesmal_Erfolgreich_gelesen As Boolean
        Dim Erstesmal_Komplett_Durch As Boolean
        Dim DLLName As String
    End Structure
    ''' <summary>
    ''' Eleven entries, Dranetra(0) through Dranetra(10), each Nothing until assigned.
    ''' </summary>
    Public Dranetra(10) As Cvkm


    '=== Variablen (DRANETRA..., FormCollection, DB-Connection,
    '=== Structure-Variable) === / Modulinterne Variablen
    Public Vkk32B_HL(13) As Boolean
    ''' <summary>
    ''' Upper bound 14 gives 15 entries, 0 through 14, for both delay arrays, the same count as
    ''' WatchDog_DRANETRA at the initial MaxKanäle; the Vkk32B_HL array above has bound 13 and so 14
    ''' entries.
    ''' </summary>
    Public Vkk_DELAY(14) As Int32
    Public Vkk_STARTDELAY(14) As Int32

    '=== Konstanten === / Modul Konstanten
    Public Const NeustartNötigFehlerZeit As Int32 = 30
    ''' <summary>
    ''' Like NeustartNötigFehlerZeit (30) and KanalKeinAuftragZurück (60), this is a Const
    ''' substituted into each use at compile time.
    ''' </summary>
    Public Const NeustartNötigFehlerAnzahl As Int32 = 2

    Public Const KanalKeinAuftragZurück As Int32 = 60

    '=== Variablen (WriteQE, Zähler) === / Modulinterne Variablen
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)
    'Begin Variablen für Serverkopplugnen
    Public TCP_Server_AufträgeLesen As Int32
    ''' <summary>
    ''' These counters are plain Int32 fields. On a shared field, x += 1 is a separate read and
    ''' write, so increments from several threads can be lost unless Interlocked.Increment is used.
    ''' </summary>
    Public TCP_Server_AufträgeSchreiben As Int32
    Public TCP_Server_AufträgeVerworfen As Int32
    Public ModBusTCP_Server_Aufträge As Int32 = 0
    Public ISO_Server_Aufträge As Int32 = 0
    Public SNMP_Server_Aufträge_Read As Int32 = 0
    Public SNMP_Server_Aufträge_Write As Int32 = 0

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public BildVDFListe As ArrayList

    ''' <summary>
    ''' Both are arrays of ArrayList: after a ReDim, each slot is still Nothing until a New
    ''' ArrayList is stored in it.
    ''' </summary>
    Public kAuftraege() As ArrayList
    Public kAuftraegeAll() As ArrayList
    ''' <summary>
    ''' A Queue does not enforce MaxDRANETRAMeldungen or MaxDEBUGMeldungen. Any code that enqueues must
    ''' compare Count with the limit itself. A non-generic Queue is not synchronised for concurrent
    ''' use unless it is wrapped with Queue.Synchronized.
    ''' </summary>
    Public DRANETRAMeldungen As New Queue
    Public MaxDRANETRAMeldungen As Int32 = 4096
    Public DEBUGMeldungen As New Queue
    Public MaxDEBUGMeldungen As Integer = 512


    '=== Objekte === / Objekte zur Interaktion (Automation, ScriptEngine)
    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug


    ''' <summary>
    ''' Nothing until a ReDim; ScriptIndex is Private to this module.
    ''' </summary>
    Public Scripte() As Script_Struct
    Private ScriptIndex As Integer
    'Für Suche nach Ereignis
    Public ScriptTimer(99) As StructSystemTimer
    ''' <summary>
    ''' ScriptTimer(99) holds 100 of these, 0 through 99; Counter starts at 0 and both timestamps at
    ''' Date.MinValue.
    ''' </summary>
    Public Structure StructSystemTimer
        Dim Counter As Long
        Dim PV As PVADR
        Dim isRealTimer As Boolean
        Dim Fire_TimeStamp As Date
        Dim Create_TimeStamp As Date
        Dim Inverted As Boolean
    End Structure

    Public SC_Thread As Thread
    'Begin Intervall Bedingungen für Server
    Public SCT_Thread As Thread
    ''' <summary>
    ''' Protokoll_Is_Threaded and Meldesystem_Is_Threaded start False, while FB_Threaded above
    ''' starts True.
    ''' </summary>
    Public Protokoll_Is_Threaded As Boolean = False

    Public Protokoll_Thread As Thread
    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As Thread

    ''' <summary>
    ''' All four read-only switches start False.
    ''' </summary>
    Public WEBREMOTE_READONLY As Boolean = False
    Public MODBUS_READONLY As Boolean = False
    Public S7ISO_READONLY As Boolean = False
    Public CALLARO_TCP_READONLY As Boolean = False

    Public CALROZO_TICK As CALROZO_Timerticks_Struct
    ''' <summary>
    ''' Holds a Boolean flag and an Int32 for each interval. The number in each name counts seconds,
    ''' as the notes on T_900 (15 minutes, 15 × 60 = 900), T_1800 and T_3600 show, and T_1 has no
    ''' matching _S field. The Wechsel_ pairs follow the same pattern for day, week, month and year,
    ''' and the four Backup fields are separate Int32 values.
    ''' </summary>
    Public Structure CALROZO_Timerticks_Struct
        Dim Enabled As Boolean
        Dim PVAdresse As PVADR
        Dim Sekunden As Int32
        Dim OldSekunden As Int32
        Dim Ticks As Long

        Dim T_1 As Boolean

        Dim T_5 As Boolean
        Dim T_5_S As Int32
        Dim T_10 As Boolean
        Dim T_10_S As Int32
        Dim T_30 As Boolean
        Dim T_30_S As Int32
        Dim T_60 As Boolean
        Dim T_60_S As Int32
        Dim T_300 As Boolean
        Dim T_300_S As Int32
        Dim T_600 As Boolean
        Dim T_600_S As Int32
        '15 Minuten
        Dim T_900 As Boolean
        Dim T_900_S As Int32
        '30 Minuten
        Dim T_1800 As Boolean
        Dim T_1800_S As Int32
        'Stunde
        Dim T_3600 As Boolean
        Dim T_3600_S As Int32


        Dim Wechsel_Tag As Boolean
        Dim Wechsel_Tag_S As Int32
        Dim Wechsel_Woche As Boolean
        Dim Wechsel_Woche_S As Int32
        Dim Wechsel_Monat As Boolean
        Dim Wechsel_Monat_S As Int32
        Dim Wechsel_Jahr As Boolean
        Dim Wechsel_Jahr_S As Int32

        Dim BackupDay As Int32
        Dim BackupWeek As Int32
        Dim BackupMonth As Int32
        Dim BackupYear As Int32
    End Structure
    Public stfrmNumerisch As frmNumerisch_Struct

    ''' <summary>
    ''' Value and text forms sit side by side as value/sValue, MaxWert/sMaxWert and
    ''' MinWert/sMinWert, and nothing in the structure keeps each pair in agreement.
    ''' </summary>
    Public Structure frmNumerisch_Struct
        Dim Fertig As Boolean
        Dim value As Double
        Dim sValue As String
        Dim MaxWert As Double
        Dim MinWert As Double
        Dim sMaxWert As String
        Dim sMinWert As String
        Dim Typ As Int32 'Numerisch wird  zu Ganzzahlen (1,2,3,4)
        Dim Komma As Int32 'Numerisch wird  zu Flieskomma (0)
    End Structure
    ''' <summary>
    ''' Created empty with the module, like the name tables above.
    ''' </summary>
    Public InfoTextHash As New Hashtable
    Public FTextHash As New Hashtable
    ''' <summary>
    ''' Pairs a name with a PVADR address; glbNameObjectVar instead carries one field for each value
    ''' type: Short, Single, Int32, Long, String and Double.
    ''' </summary>
    Public Structure glbNameObject
        Dim Name As String
        Dim PV As PVADR
    End Structure
    Public Structure glbNameObjectVar
        Dim Name As String
        Dim iValue As Short
        Dim siValue As Single
        Dim diValue As Int32
        Dim qdValue As Long
        Dim stValue As String
        Dim dbValue As Double
    End Structure
    Public aName As String
    ''' <summary>
    ''' A Private counter that starts at 6.
    ''' </summary>
    Private NamenZaehler As Integer = 6
    Private InterneKennung As String = ""

    Public CALROZOService_Aufträge As Int32
    Public CALLAROService_Server As c_CALROZO_Service
    ''' <summary>
    ''' Defaults to 29012.
    ''' </summary>
    Public glbServicePort As Int32 = 29012

    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False
    ''' <summary>
    ''' Starts at -1 rather than 0, so a test for -1 separates the initial state from any real tick
    ''' value of 0 or more.
    ''' </summary>
    Private LetzterTick As Long = -1
    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer
    ''' <summary>
    ''' New PushPopListPictures(256) runs ReDim PushPopList(256), giving 257 slots, 0 through 256,
    ''' and sets MaxY to 255.
    ''' </summary>
    Public m_PicturePushPop As PushPopListPictures = New PushPopListPictures(256)
    ''' <summary>
    ''' _Position and MaxY start at 0 and PushPopList at Nothing; only the constructor that takes
    ''' Max allocates the array.
    ''' </summary>
    Public Class PushPopListPictures
        Private _Position As Integer
        Private PushPopList() As PicturePushPop_struct
        Private MaxY As Integer
        Public Sub New()
        End Sub
        ''' <summary>
        ''' ReDim takes an upper bound, so Max + 1 slots are created while MaxY is Max - 1; with Max
        ''' = 0, the array has one slot and MaxY is -1.
        ''' </summary>
        Public Sub New(ByVal Max As Integer)
            ReDim PushPopList(Max)
            Me.MaxY = Max - 1
        End Sub
        Public Function Count() As Integer
            Return 0
        End Function
        ''' <summary>
        ''' Return Nothing in a function that returns a Structure gives a default instance, not a
        ''' null reference: PictureNumber and the three numeric offsets are 0 and the three strings
        ''' Nothing.
        ''' </summary>
        Public Function Pop() As PicturePushPop_struct
            Return Nothing
        End Function
        Public Sub Push(ByVal m_i As PicturePushPop_struct)
        End Sub
    End Class
    Public Structure PicturePushPop_struct
        Dim PictureNumber As Int32
        Dim Bild_Offset_GR As Int32
        Dim Bild_Offset_PV As Int32
        Dim Bild_Offset_Array As Int32
        Dim Bild_Offset_station As String
        Dim Bild_Offset_Datenbereich As String
        Dim Bild_Offset_offset As String
    End Structure

    Private LetzteMeldung As String = ""
    Public glbWatchDog_Info As String
    Public glbWatchDogUnterdrückeZähler As Int32

    ''' <summary>
    ''' Stored As Byte, values 0 through 8, the same width as the Byte Modus field of PV_Struct.
    ''' </summary>
    Public Enum VDF_Modus As Byte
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
    ''' Values 0 through 18, also As Byte: 0 through 7, 10 and 11 are single-value names, while 8, 9
    ''' and 12 through 18 are the ARRAY_OF names.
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
    ''' Value-type fields start at 0 or False, GlobalName at Nothing and LastChangeDate at
    ''' Date.MinValue.
    ''' </summary>
    Public Structure PV_Struct
        'Globale Daten
        Dim GlobalName As String
        Dim VariablenTyp As Byte '0 = Remanent 1 =Boolean 2=Integer 3=DoubleINT 4=Float 5=String
        'Parameter
        Dim Kopplung As Byte '0 = Eigene Station
        Dim StationsNR As Byte '0 = Eigene Station
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short 'Anzahl x Variablentyp (Wert bei Integer =1)
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Short
        '"Geändert Flag wird True gesetzt wenn die Variable
        '"die Folge einer Auftrag ist, der durchgeführt wird.
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long

        Dim Reserve As Short

        Dim Wert As Short
        Dim PV As Int32
        Dim GR As Int32
        Dim RemanentWert As Short
        Dim LastChangeDate As Date
        Dim Monitoring As Boolean
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
        Dim OPC_QUALITY As Int32
        Dim OPC_TimeStamp As Long
        Dim ValidOnlineValue As Boolean
        Dim GlobalNameChanged As Boolean
    End Structure
    ''' <summary>
    ''' Both bounds are 256, so each dimension runs 0 through 256: 257 × 257 = 66,049 PV_Struct
    ''' records. VDF_Ex stops its second index at 255, so VDF(g, 256) has no VDF_Ex counterpart.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct

    ''' <summary>
    ''' The Short fields hold -32768 through 32767, while PVADR32 uses Int32 for the same fields and
    ''' adds From_GR and From_PV; converting a PVADR32 value above 32767 into PVADR raises
    ''' OverflowException.
    ''' </summary>
    Public Structure PVADR
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim BitAnzahl As Short
        Dim ArrayIndex As Integer
    End Structure
    Public Structure PVADR32
        Dim GR As Int32
        Dim PV As Int32
        Dim Offset As Int32
        Dim BitAnzahl As Int32
        Dim ArrayIndex As Int32
        Dim From_GR As Int32
        Dim From_PV As Int32
    End Structure

    ''' <summary>
    ''' The arrays and the two List fields start as Nothing, and nested structures such as
    ''' Sprache_PV start zeroed; a copy of a Projekt_Type shares those arrays and lists with the
    ''' original.
    ''' </summary>
    Public Structure Projekt_Type
        Dim Startbild As Byte '0 = aus 1 = Start
        'Server
        Dim TCPIP_Server As Byte
        Dim ISO_TCP_Server As Byte
        Dim MODBUS_TCP_Server As Byte
        Dim SNMP_Server As Byte
        Dim SNMPTrap_Server As Byte
        Dim SNMPTrap_Server_Port As Int32
        Dim SC_Server As Byte
        Dim BACNET_Server As Byte

        Dim HTML As Byte
        Dim HTML_PID As Integer

        Dim Administrationstool As Byte
        Dim Administrationstool_PID As Integer
        Dim Dircheck As Byte
        Dim Dircheck_PID As Integer
        Dim SprachUmSchaltung As Byte '0 nicht geschaltet 1 = geschaltet
        Dim Sprache_PV As PVADR
        Dim AktuelleSprache As Int32
        Dim AnzahlSprachen As Int32
        Dim idlePictureNr As Byte
        Dim idlePictureTime As Byte
        Dim WinMenüSperren As Byte '0 = Startmenü nicht gesperrt 1 = Startmenü gesperrt
        Dim InfoTexte As Int32
        Dim MehrfachInstanzen As Byte '0 = Nur einmalig 1 = mehrfach Instanzen erlaubt
        Dim PasswortVerwaltung As Byte '0 = keine Passwortverwaltung 1 = Passwortverwaltung aktiv
        Dim PasswortverwaltungOrdner As String
        Dim TempOrd As String
        Dim Rezept As Byte
        Dim Proto As Byte
        Dim Melde As Byte
        Dim Hardcopy As Byte
        Dim Zeit_VDF_REMOTE As Byte

        Dim TagMon As PVADR
        Dim StdMin As PVADR

        Dim LOG_Kat As String
        Dim Sys_LOG As Byte
        Dim Sys_LOG_Backup As Byte
        Dim Bedien_LOG As Byte
        Dim LOGDBConnection As String

        Dim BildNr_PV As PVADR
        Dim RemoteBildNr_PV As PVADR
        Dim AktuellBildnr As Short
        Dim Beginn_MeldestatistikTexte As Int32
        Dim Aktualisierungszeit_HTML As Int32
        Dim LayerSteuerwort As PVADR
        Dim KleineStatusleiste As Byte
        Dim OhneStatusleiste As Byte
        Dim Tastenkombination_StatusLeiste As String
        Dim FensterModus As Boolean
        Dim Info_Bezeichnung As String '31_12_2010
        Dim Info_Firma As String
        Dim Info_Sitz As String
        Dim Info_Name As String
        Dim Info_Datum As String
        Dim FeldNR_PV As PVADR
        Dim Scripte As Int32
        Dim PassWort() As String
        Dim Systemtakt As Int32  '19_09_2011
        Dim VDFSichern As Byte
        Dim PS As Byte
        Dim SymboleEntladen As Byte
        Dim Rezept_Aktualisieren As Byte

        Dim Rezept1() As Byte
        Dim Rezept2() As Byte
        Dim Rezept3() As Byte
        Dim Rezept4() As Short
        Dim Rezept5() As Short
        Dim Rezept6() As String
        Dim Rezept7() As Short
        Dim Rezept8() As Byte
        Dim RezeptOrdner As String '29_03_2011

        Dim ProtokollNamen() As String
        Dim Protok1() As Byte
        Dim Protok2() As Byte
        Dim Protok3() As Byte
        Dim Protok4() As Short
        Dim Protok5() As Short

        Dim Rezeptur_DBConnection As String

        Dim DB_Connections As List(Of DBConnection)

        Dim GestureConfigurations As List(Of GestureConfiguration)

        'Remoterequest
        Dim Aufruf As String
        Dim Protok6 As String
        Dim sProjektDatum As String
        Dim sProjektEditorVersion As String

        'ODBC
        Dim ProjektEditorVersion As Int32
        Dim Protok7() As Short
        Dim Protok8() As Byte

        Dim MeldeBits_PV As PVADR
        Dim MeldeQuittierung_PV As PVADR
        Dim MeldeRückmeldung_PV As PVADR
        Dim MeldeSammelMeldung_PV As PVADR
        Dim MeldeFernSammelquittierung_PV As PVADR
        Dim MeldeSammelVon As Int32
        Dim MeldeSammelBis As Int32
        Dim MeldeBildMeldung_PV As PVADR
        Dim MeldeAkustikMeldung_PV As PVADR
        Dim MeldeArchiv As String
        Dim MeldeProtoDatei As Byte
        Dim MeldeProtoDrucken As Byte
        Dim Meldeordner As String
        Dim MeldeLanguage As Byte

        Dim MeldeDBConnection As String

        Dim MeldeVonZeile() As Int32
        Dim MeldeBisZeile() As Int32
        Dim MeldeVGFarbe() As System.Drawing.Color
        Dim MeldeHGFarbe() As System.Drawing.Color
        Dim MeldeBereiche() As String
        Dim Systemereignisse_PV As PVADR
        Dim SystemTimer_PV As PVADR
        Dim VDF_Auffrischen_PV As PVADR
        Dim Remanent As Boolean
        Dim GlobalSharedMemory As Boolean
        Dim FB As Byte
        Dim Spracherkennung As Byte
        Dim GSM_Empfang As Boolean
        Dim Idle_Blocker As Boolean
        Dim MenueInActive As Boolean

        ''' <summary>
        ''' Two-dimensional arrays declared without bounds, Nothing until a ReDim such as ReDim
        ''' Kanal(x, y).
        ''' </summary>
        Dim Kanal(,) As Short
        Dim KanalBackup(,) As Short
        Dim RemoteName() As String
        Dim RemotePort() As String
        Dim RemoteZusatz() As String
        Dim Channel_Alias_Names() As String
        Public Sub Initialize()
        End Sub
    End Structure
    ''' <summary>
    ''' The single project record; because it is a structure field, Projekt.AktuelleSprache = n
    ''' updates it in place.
    ''' </summary>
    Public Projekt As Projekt_Type
    Public MainTimerTick_running As Boolean

    ''' <summary>
    ''' A Win32 call into kernel32; passing -1 for both sizes asks Windows to trim the process
    ''' working set, and a nonzero return means success.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    Friend Sub Vorbereitung()
    End Sub
    ''' <summary>
    ''' Carries the same ten fields as the matching names in PV_Struct, from GeändertFlag to
    ''' FBMonitoringWrite, without the address, name and configuration fields.
    ''' </summary>
    Public Structure structExVDF
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Wert As Short
        Dim LastChangeDate As Date
        Dim Monitoring As Boolean
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
    End Structure

    ''' <summary>
    ''' Members without an explicit value take the previous value plus 1: LinienAnimation is 17,
    ''' ProFormat 20, Menüschalter 31, and Linienschreiber 34 through Zeitleiste 40. Values 15, 18
    ''' and 32 are not used and Container is 99, so inserting a member inside a run shifts every
    ''' later implicit value.
    ''' </summary>
    Public Enum Feldtypen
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
        LinienAnimation
        Taster = 19
        ProFormat
        LinienDiagramm
        SymbolAnimation
        Bildformat
        TastenTransfer
        DBReport
        ProtokollBlock
        KreisZeiger
        Meldestatistik
        Tabelle
        Bezeichnung
        Menüschalter
        Mediafeld = 33
        Linienschreiber
        Skala
        DBSteuerung
        Systemfeld
        ReportFeld
        CHART
        Zeitleiste
        Container = 99
    End Enum

    ''' <summary>
    ''' Numbered 0 through 16, with NoFeature as 0, the value glbServer_Features holds before it is
    ''' assigned.
    ''' </summary>
    Public Enum Server_Features
        NoFeature = 0
        LANNETEC_TCP_IP = 1
        ISO_TCP = 2
        MODBUS_TCP = 3
        WebRemote = 4
        Protocoll = 5
        Alarms = 6
        Recept = 7
        FB = 8
        Speech_recognition = 9
        UserAdministration = 10
        InvalidOnlineValues = 11
        System_log = 12
        User_log = 13
        GSM_Receive = 14
        SNMP = 15
        SNMP_Trap_Receiver = 16
    End Enum

    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean

    ''' <summary>
    ''' WatchDog_GUI and WatchDog_Script are single records, while WatchDog_DRANETRA has MaxKanäle +
    ''' 1 = 15 entries at module start.
    ''' </summary>
    Public WatchDog_GUI As WatchDog
    Public WatchDog_DRANETRA() As WatchDog = New WatchDog(MaxKanäle) {}
    Public WatchDog_Script As WatchDog
    Private WatchDogThread As Thread
    Private WatchDogZaehler As Integer
    ''' <summary>
    ''' An event declared in a Module is Shared, so handlers added with AddHandler stay attached for
    ''' the life of the process unless removed.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler

    Public Sub MyUnhandledExceptionEventHandler(ByVal sender As Object, _
                                                ByVal args As UnhandledExceptionEventArgs)
    End Sub


    Public Sub VDF_Laden_Remanent()
        Exit Sub
    End Sub
    Public Sub VDF_Laden()
        Exit Sub
    End Sub
    Public Sub VDF_Speichern()
    End Sub
    Private Sub VDF_Remanent_Schreiben()
    End Sub
    Private Sub VDF_Datei_Schreiben()
    End Sub
    Private Sub VDF_Backup_Schreiben()
    End Sub
    Private Sub VDF_Sichern_Abschluss()
    End Sub
    Private Sub GUI_Starten()
    End Sub
    Private Sub GUI_Timer_Tick(ByVal sender As Object, ByVal e As Object)
    End Sub
    Private Sub GUI_Aktualisieren()
    End Sub
    Private Sub GUI_Beenden()
    End Sub
    ''' <summary>
    ''' Event codes 0 through 7.
    ''' </summary>
    Public Enum Systemereignisse
        CALROZO_Neustart_abgeschlossen = 0
        Bedienereingabe_erfolgt = 1
        Tasterfeld_wurde_losgelassen = 2
        rechte_Maustaste_wurde_losgelassen = 3
        linke_Maustaste_wurde_losgelassen = 4
        VKK_Störung = 5
        Alle_Kanäle_wurden_bearbeitet = 6
        Rezeptur_wurde_geladen = 7
    End Enum

    Public Function GetGlobalNameEntry(ByVal GlobalName As String) As Integer
        Return 0
    End Function
    Public Sub SetGlobalNameEntry(ByVal gr As Integer, ByVal pv As Integer, ByVal GlobalName As String)
    End Sub
    Public Function B2String(ByRef Bytearray() As Byte, ByVal Offset As Short, ByVal Anzahl As Short) As String
        Return Nothing
    End Function
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Return 0
    End Function
    Public Function I2B(ByVal int As Integer, ByVal pos As Integer) As Byte
        Return 0
    End Function
    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        Return 0
    End Function

    Public Sub EndBacNet_Server()
    End Sub

    Public Sub VDF_Aufgefrischt_Reset(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer)
    End Sub

    Public Function VDF_Aufgefrischt_Status(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Boolean
        Return True
    End Function

    Public Sub EndCALLAROService_Server()
    End Sub


    Public Sub MainEnde()

    End Sub
    Public Sub Server_On_Off(ByVal serverNR As ModGlobal.Server_Features, ByVal AnAus As Boolean)
    End Sub
    Public Function GetServerRunning(ByVal ServerNR As Integer) As Integer
        Return 0
    End Function

    Public Function Int2Color(ByVal Farbe As Integer) As Color
        ' Return Nothing here yields a default Color, equal to Color.Empty with alpha 0.
        Return Nothing
    End Function
    Public Sub EndKanäle_Unload(ByVal I As Integer)
    End Sub
    Public Sub EndKanäleForce(ByVal I As Integer)
    End Sub
    Public Sub EndKanäle(ByVal I As Integer)
    End Sub


    ''' <summary>
    ''' The Optional default of -1 is compiled into each call site that omits vaPVNR, so a changed
    ''' default takes effect only after those callers are rebuilt.
    ''' </summary>
    Public Function VDF_Auffrischen(ByVal VdfGruppeAufrischenWert As Integer, Optional ByVal vaPVNR As Integer = -1) As Boolean
        Return True
    End Function

    'Der 16 Bit Wert die Kanalnummer ergibt sich aus der Anzahl der Kanäle*Sollmodul*32
    Public Sub initKanäle(ByVal I As Integer)
        Exit Sub
    End Sub
    Public Function LoadScripte() As Int32
        Return 0
    End Function
    Public Function SetInfotext(ByVal NR As Int32, ByVal LanguageID As Int32, ByVal FieldText As String) As Boolean
        Return True
    End Function
    Public Function GetInfotext(ByVal NR As Int32, ByVal LanguageID As Int32) As String
        Return Nothing
    End Function
    Public Function LoadInfotext(ByVal Filename As String) As Int64
        Return Nothing
    End Function

    Public Function SetFieldtext(ByVal NR As Int32, ByVal LanguageID As Int32, ByVal FieldText As String) As Boolean
        Return True
    End Function
    Public Function GetFieldtext(ByVal NR As Int32, ByVal LanguageID As Int32) As String
        Return Nothing
    End Function
    Public Function LoadFieldtextOld(ByVal Filename As String) As Int64
        Return Nothing
    End Function

    Public Function LoadFieldtext(ByVal Filename As String) As Int64
        Return Nothing
    End Function
    Public Function IsUniCode(ByVal Filename As String) As Boolean
        Return True
    End Function
    Public Function LoadGroupNames(ByVal filename As String) As Int32
        Return Nothing
    End Function
    Public Function LoadGlobalNametext(ByVal Filename As String) As Int64
        Return Nothing

    End Function
    Public Function UpdateGlobalNametext(ByVal Filename As String) As Int64
        Return Nothing

    End Function
    Public Function LoadLocale(ByVal Number As Int32) As Boolean
        Return True
    End Function

    Public Function LoadFieldFontExt(ByVal Filename As String, ByVal Offset As Int32) As StructFieldFontEx()
        Return Nothing
    End Function
    Public Function LoadFieldFontList(ByVal Filename As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Info and Datum are ByRef, so the routine can hand text back through them in addition to its
    ''' Boolean result.
    ''' </summary>
    Public Function Get_Project_Info(ByVal Projektname As String, ByRef Info As String, ByRef Datum As String) As Boolean
        Return True
    End Function

    Public Function LoadProject(ByVal Projektname As String) As Boolean
        Return True
    End Function
    Private Sub ProjektNachbearbeiten()
    End Sub
    Public Structure StructFieldFontEx
        Dim FontNR As Short
        Dim Fontsize As Short
        Dim FontParameter As Byte
    End Structure
    Public Sub CopyINI()
    End Sub
    Public Sub LoadVDF_Setup()
    End Sub
    ''' <summary>
    ''' Both Optional arguments default to -1, and as with VDF_Auffrischen, those defaults are
    ''' compiled into each call site.
    ''' </summary>
    Public Sub UpdateVDF_Setup(Optional ByVal sGR As Int32 = -1, Optional ByVal sPV As Int32 = -1)
    End Sub

    Public Sub NewBacNet_Server()
    End Sub

    ''' <summary>
    ''' Runs the startup thread as a single-threaded apartment, which Windows Forms and COM-based
    ''' parts such as the clipboard and common dialogs need.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' Runs first. The CALLARO service and then the BACnet server are ended only after Main2
        ' returns.
        Main2()
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub
    Public Sub Main2()
    End Sub

    Public Sub NewCALLAROService_Server()
    End Sub

    Public Sub UpdateAuftrag(ByVal GR As Int32, ByVal PV As Int32)
    End Sub
    Public Sub ClearAuftrag(ByVal GR As Int32, ByVal PV As Int32)
    End Sub
    Public Sub _DBG(ByVal Instring As String)
    End Sub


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


    Public Function CheckDesktopDimensions() As Boolean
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
    Public Function GetNextSeconds(ByVal Modus As Int32) As Int64
        Return Nothing
    End Function

    Public Function GetSeconds() As Int64
        Return Nothing
    End Function
    Private Sub SekundenAktualisieren()
    End Sub

    Private Function GetTickDiff() As Integer
        Return Nothing
    End Function

    Public Function GetNow() As DateTime
        ' Return Nothing from a DateTime function yields DateTime.MinValue, not a null.
        Return Nothing
    End Function

    ''' <summary>
    ''' Aktuelle Zeit als String
    ''' </summary>
    ''' <returns>aktuelle Zeit</returns>
    ''' <remarks>Erzeugt einen Stempel für das aktuelle Datum und die aktuelle Uhrzeit 
    ''' für DebugProtokolle.
    ''' Modul - - Seiteneffekte: Keine
    ''' </remarks>
    Public Function TimeStamp() As String

        ' Return Nothing from a String function yields a null reference: concatenation with &
        ' treats it as an empty string, but calling .Length on the result throws
        ' NullReferenceException.
        Return Nothing
    End Function

    Private Function KanalBereit(ByVal KanalNR As Integer) As Boolean

        Return True
    End Function

    Public Sub Kanäle_intern_Bearbeiten()
    End Sub

    Public Function Red(ByVal RGBInt As Integer) As Int32
        Return Nothing
    End Function
    Public Function Green(ByVal RGBInt As Int32) As Int32
        Return Nothing
    End Function
    Public Function Blue(ByVal RGBInt As Int32) As Int32
        Return Nothing
    End Function
    Public Function Version_2_INT(ByVal version As String) As Int32
        Return Nothing
    End Function
    ''' <summary>
    ''' The two DrawStringWordWrapped overloads differ only by the trailing angle argument; Graphics
    ''' and Font are ByRef, so the routine may replace the caller's variables, not just use the
    ''' objects.
    ''' </summary>
    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer, ByVal angle As Integer)
    End Sub
    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer)
    End Sub


    ''' <summary>
    ''' Liefert die Kommandozeile zurück
    ''' </summary>
    Public Function GetCommandline() As String
        Return Nothing
    End Function
    Public Sub StaTUSleisteEnable(ByVal Wert As Boolean)

    End Sub
    Public Sub EingabeErfolgt(ByVal Feldnummer As Integer)

    End Sub
    Public Function sVal(ByVal Instring As String) As String
        Return Nothing
    End Function
    Public Function sValKomma(ByVal Instring As String) As String
        Return Nothing
    End Function

    Public Function CleanFilename(ByVal Filename As String) As String
        Return Nothing
    End Function

    Public Function CheckFileName(ByVal Filename As String) As String
        Return Nothing
    End Function

    Public Function Umlautewandeln(ByVal Instring As String) As String
        Return Nothing
    End Function
    Public Function GetImageFromResource(ByVal Name As String) As Bitmap
        Return Nothing
    End Function

    Public Sub DebugMeldung(ByVal Dummy As String, Optional ByVal DTyp As Int32 = 0)
    End Sub

    Public Function GetPictureSize(ByVal Filename As String) As Size
        Return Nothing
    End Function
    ''' <summary>
    ''' a() is ByRef, so the routine can reorder elements in place or assign a new array to the
    ''' caller's variable; size is a Long.
    ''' </summary>
    Public Sub ShellSortString(ByRef a() As String, ByVal size As Long)
    End Sub
    Public Function ReplaceCallaroPath(ByVal Filename As String) As String
        Return Nothing
    End Function
    Public Sub MemoryStatus2Disk(ByVal Instring As String)
    End Sub

    Public Function CloseDataTable(ByVal dbConnection As String) As Object
        Return Nothing
    End Function

    Public Function GetDatatable(ByVal dbConnection As String) As DataTable

        Return Nothing
    End Function
    Private Function FindDBConnection(ByVal Verbindung As Object) As DBConnection
        Return Nothing
    End Function

    Public Function GetScreenRect(ByVal x As Integer, ByVal y As Integer) As System.Drawing.Rectangle

        Return Nothing
    End Function
    ''' <summary>
    ''' x1 and y1 are ByRef and can come back changed, while x2 and y2 are copies that the caller
    ''' never sees altered.
    ''' </summary>
    Public Sub Adjust_window_to_Screen(ByRef x1 As Integer, ByRef y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
    End Sub

    ''' <summary>
    ''' CHK0 ends in the digit zero and CHKO below ends in the capital letter O; they are two
    ''' different routines.
    ''' </summary>
    Public Sub CHK0()
    End Sub
    Public Sub CHKO()

    End Sub
    ''' <summary>
    ''' Setzt den aufrufenden Prozess als String zusammen
    ''' </summary>
    ''' <returns>Name des aufrufenden Prozesses</returns>
    Public Function GetCallingProc() As String

        Return Nothing
    End Function
    Private Sub InitModul()
    End Sub
End Module
