''' <summary>
''' Holds the program-wide state of the runtime as shared module fields, including the
''' process-variable table VDF and its companion VDF_Ex, the project settings record Projekt,
''' per-channel bookkeeping, watchdogs, script and timer slots, and many switches read across forms.
''' It also declares the value types and enums those fields use, such as PVADR addresses, PV_Struct
''' entries, write orders, field types, variable types and VDF modes. Startup enters through Main,
''' which runs Main2 and then ends the CALLARO service server and the BacNet server, in that order.
''' Field initializers run in declaration order when the module first initializes, so arrays sized
''' from other fields depend on where those fields appear in the text. Several Thread references
''' live here next to non-synchronized Hashtable, Queue and ArrayList instances, so a field may be
''' reached from more than one thread.
''' </summary>
Public Module ModGlobal
    Public glb_Keyboardhook As Boolean = False
    ''' <summary>
    ''' Declared without an initializer, so it starts as Nothing; the VB = operator treats Nothing
    ''' and "" as equal, but calling a member such as Length on it throws until it is assigned.
    ''' </summary>
    Public pw_GLB As String
    Public MainThread As Threading.Thread
    ''' <summary>
    ''' Nothing until some code creates a PerformanceCounter; any member access before that raises
    ''' NullReferenceException.
    ''' </summary>
    Public counter_Exec As Diagnostics.PerformanceCounter
    Private Sub InitPerformenceCounter()

    End Sub


    '+++++++++++++++++++++++++++++++++++++
    '+++++++++ 210207 +++++++++++++++++

    Private InitThread As Threading.Thread
    Public glb_LineNR As Integer
    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' Assigning Nothing to a Rectangle structure yields Rectangle.Empty (position 0,0, size 0 by
    ''' 0), not a null reference, so test it with IsEmpty rather than a reference check.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As Rectangle = Nothing
    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False
    ''' <summary>
    ''' VKK Statusfenster -1 = unsichtbare  Screenoffsetkorrektur von 32, -2 : = unsichtbare  ohne Screenoffsetkorrektur von 32 , 0 bis Wert = die Position
    ''' </summary>
    ''' <remarks></remarks>
    Public glb_VKKStatusFenster_X As Integer = -1
    ''' <summary>
    ''' Y, W and H start at -1 like X; the summary above gives the meaning of negative values only
    ''' for X.
    ''' </summary>
    Public glb_VKKStatusFenster_Y As Integer = -1
    Public glb_VKKStatusFenster_W As Integer = -1
    Public glb_VKKStatusFenster_H As Integer = -1
    Public GLB_IdleBlocker As Boolean = False
    '+++++++++ 010113
    Public ProductName As String
    '+++++++++++++++++++++++++++++++++++++
    '++++++++++++ 200310  ++++++++++++
    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer
    ''' <summary>
    ''' Both names are declared in one statement, each with its own "" initializer, so neither
    ''' starts as Nothing.
    ''' </summary>
    Public glbScriptName As String = "", glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
    Public glbTasterEntprellzeit_in_ms As Integer = 100
    ''' <summary>
    ''' The three Hashtables exist from module initialization on, so callers can add entries without
    ''' a null check; keys and values are Object, a lookup of a missing key returns Nothing, and
    ''' results need casting. A Hashtable tolerates one writer with concurrent readers, but several
    ''' writing threads need a lock.
    ''' </summary>
    Public GlobalName_hashtable As Hashtable = New Hashtable
    Public GlobalName_hashtable_PV As Hashtable = New Hashtable
    Public GlobalNameVar_hashtable As Hashtable = New Hashtable
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++   Projekt Typen und Variablen    +++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '+++++++++++++++++++++++   Bildwechselerkennung  ++++++++++++++++++++++++
    Public Structure structBildWechsel
        Dim ScriptAktiv As Boolean
        Dim StehtAn As Boolean
        Dim Zeitstempel As Long
    End Structure
    ''' <summary>
    ''' Bildwechsel is a field, not a property, so Bildwechsel.StehtAn = True changes the shared
    ''' value in place; copying it into a local variable and changing the copy leaves the module
    ''' field untouched.
    ''' </summary>
    Public Bildwechsel As structBildWechsel
    Public DesktopNR As Integer = 1
    ''' <summary>
    ''' A structure such as ht_ARRAY_Content_Structure stored in this Hashtable is boxed, so a value
    ''' read back out is a copy and must be stored again under its key for a change to take effect.
    ''' </summary>
    Public ht_ARRAY As Hashtable = New Hashtable
    Public WhiteList As cWhiteList = New cWhiteList
    ''' <summary>
    ''' A VB array bound is the highest index, so (255) gives 256 slots, 0 to 255, each Nothing
    ''' until a name is loaded.
    ''' </summary>
    Public glbGroupNames(255) As String
    Public DoWatcher As Boolean = False
    Public glbAWC As Integer = -1    'Bildschirminhalt aktuell ?
    Public Clear_Active As Boolean = False
    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False
    Public glb_GroupEditNR As Integer = 0
    Public m_MainTickTime As Integer
    Public AnzahlRezeptNameWorte As Short = 10
    Public RemoteBildSteuerungAus As Boolean = False
    Public BinDran As Boolean = False            'Wenn Bedienereingabe aktiv und Bild bereist aufgefrischt dann Dran=1
    Public VorzeichnenFlag As Boolean = False
    ''' <summary>
    ''' A Date field without an initializer starts at Date.MinValue, so subtracting it from Now
    ''' gives a huge span until it has first been set.
    ''' </summary>
    Public lastActivity As Date
    ' hier neu 5.5.9.0
    Public MinFreeSpace As Long = 1048576
    ''' <summary>
    ''' Three fields share one statement, each with its own initializer; RebootMode and
    ''' DRANETRA_Error start True, unlike most flags in this module.
    ''' </summary>
    Public MN2 As Boolean = False, RebootMode As Boolean = True, DRANETRA_Error As Boolean = True
    Public DBVerbindungenCount As Integer = 0
    Public DBVerbindungenError As String = ""
    Public DB_LOG As Boolean = False
    Public DB_LOG_Error As Boolean = False
    '+++++++++++++++++++++++++++++++++++++
    ' VKMs LOG
    Public DRANETRA_LOG As Boolean = False
    Public DRANETRA_LOG_DATA As Boolean = False
    Public DRANETRA_LOG_PATH As String = ""
    Public DRANETRA_LOG_MODE As Integer = 0
    Public DRANETRA_LOG_JOB_GOOD As Boolean = False
    Public DRANETRA_LOG_JOB_CREATE As Integer = 0
    Public DRANETRA_LOG_JOB_SEARCH As Boolean = False
    ''' <summary>
    ''' The only DRANETRA_LOG switch that starts True; the others start False or 0.
    ''' </summary>
    Public DRANETRA_LOG_JOB_ERROR As Boolean = True
    ' SCRIPT LOG 
    Public SCRIPT_DEBUG_LOG As Boolean = False
    Public SCRIPT_LOG As Boolean = False
    '+++++++++++++++++++++++++++++++++++++          
    Public TIME_PROTOCOLL As Boolean = False
    Public TIME_ALARMS As Boolean = False
    Public TIME_WEB As Boolean = False
    Public TIME_MAIN As Boolean = False
    Public TIME_FIELDREFRESH As Boolean = False
    Public TIME_RECEPT As Boolean = False
    Public SerComPortFault As Boolean = False
    '+++++++++++++++++++++++++++++++++++++
    ' original aus Modglo2  alle Includes neu eintragen
    ' neue Daten kommen aus der Projektdatei
    Public glb_Company As String
    Public glb_License_HardwareID As String
    Public glb_DateCreated As String
    Public glb_V As String
    Public glb_lfnr As String
    Public glb_typ As String
    '+++++++++++++++++++
    '210109
    '+++++++++++++++++++
    Public glb_DesktopX As Integer
    Public glb_DesktopY As Integer
    Public glb_DesktopW As Integer
    Public glb_DesktopH As Integer
    Public glb_DesktopXBCK As Integer
    Public glb_DesktopYBCK As Integer
    Public glb_MeldeSystemInfoFensterOffen As Boolean = False
    Public glb_lastGestureComplete As Boolean
    Public glb_lastGestureID As Integer
    Public glb_lastGestureStartTime As Date

    Public glb_lastGestureEndTime As Date
    ''' <summary>
    ''' In VB one As clause covers every name in the list, so both the start X and the start Y are
    ''' Integer, and the same holds for the end pair below.
    ''' </summary>
    Public glb_lastGestureStartX, glb_lastGestureStartY As Integer
    Public glb_lastGestureEndX, glb_lastGestureEndY As Integer
    Public INI_XOffset As Integer
    Public INI_YOffset As Integer
    '+++++++++++++++++++++++++++++++++++++++++++++++
    ' original aus Modglo2  alle Includes Ende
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
    '+++++++++++++++++++++++++++++++++++++
    ' neu 5.5.9.0
    Public ScriptEngineActive As Byte = 0
    Public PrintingEnabled As Boolean = True
    Public FB_Threaded As Boolean = True
    Public ScriptEngine_Threaded As Boolean = False
    Public ScriptEngine_Delay As Integer = 0
    Public No_windowstimer As Boolean = False

    Public VisualNotificationsEnabled As Boolean = True
    '+++++++++++++++++++++++++++++++++++++
    ' neu 5.5.9.0
    Public strNumberSep As String
    Public strDecimalSep As String
    Public SerComportType As Integer
    '+++++++++++++++++++++++++++++++++++++
    '++++++++ DEBUGS 200107 +++++++++++
    Public DebugMode As Boolean = False
    Public DebugKanal As Boolean = False
    Public DebugScript As Boolean = False
    Public DebugTCP As Boolean = False
    Public DebugSQL As Boolean = False
    Public DebugModem As Boolean = False
    Public DebugExeServer As Boolean = False
    '+++++++++++++++++++++++++++++++++++++
    ' neu 5.5.9.0
    Public vkkinfo_Flag As Boolean = False
    Public tk1 As Integer
    Public tk2 As Integer
    Public Meldung As String


    Public glb_Show_Value_is_Valid_in_Field As Boolean = False

    '+++++++++++++++++++++++++++++++++++++
    ' neu 5.5.9.0
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++      240906        ++++++++++++++++++++
    Public Effekt_EingabeDialog As Integer = 2
    ''' <summary>
    ''' A Color field without an initializer is Color.Empty, with alpha and all components 0, so
    ''' drawing with it paints nothing visible until a real color is set.
    ''' </summary>
    Public Effekt_Farbe_Zahl As System.Drawing.Color
    Public Effekt_Farbe_OK As System.Drawing.Color
    Public Effekt_Farbe_CLR As System.Drawing.Color
    Public Effekt_Farbe_Umschalt As System.Drawing.Color
    ''' <summary>
    ''' FromArgb with three arguments takes red, green and blue and sets alpha to 255, so this color
    ''' is opaque from the start, unlike the four above.
    ''' </summary>
    Public Effekt_Farbe_ESC As System.Drawing.Color = Color.FromArgb(255, 200, 200)

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++          Konstanten                                 ++++++++++++++
    ''++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '++++++++++++++++++++++++++++++++++++++++
    '+++++++++++  VDF Erweiterungen +++++++++
    '++++++++++++++++++++++++++++++++++++++++
    Public Structure structExVDF
        ''' <summary>
        ''' structExVDF repeats PV_Struct's change, write, value and monitoring members from
        ''' GeändertFlag through FBMonitoringWrite with the same names and types, including Wert as
        ''' Short, so both records can carry the same per-variable state.
        ''' </summary>
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Wert As Short
        Dim LastChangeDate As Date      '#5.3.9.8
        ' neu 5.5.9.0
        Dim Monitoring As Boolean       ' #5.3.9.8
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
    End Structure

    ''' <summary>
    ''' Const values are copied into referencing code when it is compiled, so changing MaxGR or
    ''' MaxPV needs every using assembly rebuilt; as VB bounds they size VDF with indices 0 to 256,
    ''' 257 per dimension.
    ''' </summary>
    Public Const MaxGR As Integer = 256 '255 + globaler Block
    Public Const MaxPV As Integer = 256 '255 + globaler Block

    ''' <summary>
    ''' Allocated during module initialization with first index 0 to 6000 and second index 0 to 255,
    ''' 6001 × 256 = 1,536,256 elements, all at their default values.
    ''' </summary>
    Public VDF_Ex(6000, 255) As structExVDF
    ''' <summary>
    ''' WatchDog_DRANETRA takes its bound from this field's starting value when the module initializes,
    ''' giving indices 0 to 14. Assigning a new value later does not resize that array.
    ''' </summary>
    Public MaxKanäle As Integer = 14





    Public Const MaxBilder As Integer = 8


    Public Const MaxGROnline As Integer = 8

    ''' <summary>
    ''' ScriptAnzahlMax and MaxKanäleOnline are Const 1, so any comparison against them is fixed at
    ''' compile time; raising them takes a rebuild rather than a setting.
    ''' </summary>
    Public Const ScriptAnzahlMax As Integer = 1

    Public Const MaxKanäleOnline As Integer = 1   'zukünftiger User maximal 256

    Public Use256Channels As Boolean = False


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public constMaxChannels As Integer = 10 'max Kanäle für die ganze Anlagen    
    ''' <summary>
    ''' The picture offsets come in three parallel integer sets: the live one, _Copy and _Copy_BCK;
    ''' PicturePushPop_struct carries the same six items (GR, PV, Array, Station, Datenbereich,
    ''' Offset), so one pushed entry can hold a full set.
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


    ''' <summary>
    ''' The string offsets start as "" rather than Nothing, so comparisons and Length work before
    ''' the first assignment; there is a _Copy string set but no _Copy_BCK string set.
    ''' </summary>
    Public glb_BildOffset_Station As String = ""
    Public glb_BildOffset_Datenbereich As String = ""
    Public glb_BildOffset_Offset As String = ""

    Public glb_BildOffset_Station_Copy As String = ""
    Public glb_BildOffset_Datenbereich_Copy As String = ""
    Public glb_BildOffset_Offset_Copy As String = ""

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++   DDE server Konstanten    +++++++++++++++++++++++++
    ' '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Const MaxSLocale As Integer = 100 'maximale Stationsnummer   
    Public Const MaxSchreibAufträge As Integer = 8192
    '00000000000000000000000000000000000000000000000000000000000000000000000
    '+++++++++++++++++++++++ Formfarbschalter +++++++++++++++++++++++++++++++
    '00000000000000000000000000000000000000000000000000000000000000000000000
    Public GlbFormFarbschalterGeändert As Boolean = False

    Public glbWatchDogEnable As Boolean = True

    ''' <summary>
    ''' Being a Const False, an If that tests it has a constant condition, and the compiler may drop
    ''' the guarded code.
    ''' </summary>
    Public Const extKanalÜberwachung As Boolean = False

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++          CALROZO PID +++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public FehlerStehtAnVeriegelung As Boolean
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public MAX_STORAGE_MEMORY As Integer = 0
    ''' <summary>
    ''' Starts as String.Empty, while NewCommandline further down has no initializer and starts as
    ''' Nothing; code that handles both should use String.IsNullOrEmpty.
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
    ''' <summary>
    ''' Explicitly Nothing, unlike the string settings above that start as "", so checks must allow
    ''' for a null reference.
    ''' </summary>
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean

    Public printer_Hardcopy As String
    Public Printer_Linienschreiber As String
    Public Printer_ReportFeld As String
    ''' <summary>
    ''' The Byte members hold only 0 to 255, while BildOffset_Array is Integer and statusBitanzahl
    ''' and Bildoffsetverwenden are Short, so the offsets here do not share one range.
    ''' </summary>
    Public Structure ExtData

        Dim LayerNR As Byte
        Dim Rounded As Byte
        Dim Effect As Byte
        ' --------------------- Status  
        Dim statusGr As Byte
        Dim statusPV As Byte
        Dim statusOffset As Byte
        Dim statusBitanzahl As Short
        Dim Bildoffsetverwenden As Short
        Dim BildOffset_GR As Byte
        Dim BildOffset_PV As Byte
        Dim BildOffset_Array As Integer
        ' Globals VDF
        Dim ContainerNR As Integer
        Dim StatusArrayIndex As Integer
        Dim HauptArrayIndex As Integer
        Dim MinArrayIndex As Integer
        Dim MaxArrayIndex As Integer
        Dim MinGWArrayIndex As Integer
        Dim MaxGWArrayIndex As Integer
        ' Flag never Group This Field
        Dim FieldGroupableBlocked As Byte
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
    ''' The values are explicit and leave gaps (15, 18, 32 and 41 to 98 have no member), so CType of
    ''' an arbitrary Integer to Feldtypen succeeds even for an unnamed number; use [Enum].IsDefined
    ''' when converting, and keep the existing numbers when adding members.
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

    Private MaintimerTickC1 As Integer = 8
    Private MaintimerTickC2 As Integer = 4
    Private EinmalMachenCheckintegrity As Boolean

    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Long

    Public glb_OldUsername As String = ""
    Public Trennzeichen As String
    Public glbScriptRuns As Integer
    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0
    Public Const MaxBenutzer As Integer = 128
    Public CCallback As CCallBack = New CCallBack
    ''' <summary>
    ''' The Windows Forms Timer object exists from module initialization on; it starts disabled,
    ''' raises Tick only after Enabled is set, and raises it on the thread that runs the message
    ''' loop.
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


    '+++++++++++++++++++++++++++++++++++++
    ' neu 5.5.9.0
    Public SYSLOG_SignedData As Boolean = False
    Public MEL_SignedData As Boolean = False
    Public PROT_SignedData As Boolean = False
    '+++++++++++++++++++++++++++++++++++++
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer
    Public CALROZO_Zyklus As Long
    '+++++++++++++++++++++++++++++++++++++++++++     
    Public glbNumerischFaktor As Single = 1
    Public glbTimelineFaktor As Single = 1
    Public glbDateiAuswahlFaktor As Single = 1
    Public LinienschreiberMenuFactor As Single = 1
    Public EnableMultitouchControls As Boolean = True
    Public ValidGestureConfiguration As Boolean = False
    Public m_Aktualisieren As Boolean = True

    Public glbMenüBildWechsel As Integer

    ' bildwechsel vorbereiten
    Public glbBildIndexAlt As Integer = 0

    ' globals für Laden eines Projektes
    ' Parameter für Updatearray

    Public glbEingabeDialogeSchliessen As Boolean = False

    '++++++++++++++++++++++++++++++++++++++++++++
    Public fr As frmRuntime
    Public glbfrmMeldungsliste As frmMeldungsliste
    Public frmMeldungslisteBinDran As Boolean = False
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++     DiverseProjektbezogene Variablen

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++   FieldFontSTructur Idex
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public glbFieldFontList As ArrayList = New ArrayList

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++   Scripte Variablen initialisieren
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String
    Public m_appPath As String = ""
    Public glb_ProjekteOrdner As String = ""
    Public visampfad As String = ""

    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""

    ''' <summary>
    ''' The four script host objects are constructed during module initialization; an exception from
    ''' any of their constructors surfaces as a TypeInitializationException on the first access to
    ''' any member of this module.
    ''' </summary>
    Public cScriptCALROZO As SCRIPTHost.CVOK = New SCRIPTHost.CVOK
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public cScriptVdf As SCRIPTHost.CVDF = New SCRIPTHost.CVDF
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public cScriptDebug As SCRIPTHost.CDEBUG = New SCRIPTHost.CDEBUG
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public cScriptVISAMVB As SCRIPTHost.CVisamVB = New SCRIPTHost.CVisamVB

    ''' <summary>
    ''' This form object is built while the module initializes, on whichever thread first touches
    ''' the module.
    ''' </summary>
    Public ScriptMeldeBox As frmMeldeBox = New frmMeldeBox


    Public StatusleisteOnTop As Boolean = True

    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer
    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False
    '+++++++++++++++++++++++++++++++++++++++++++++++++
    'Sprache

    Public sLocale() As String

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++case ++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++Variablen++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Aufträge zwichen Viskon32 und CALROZO(Runtime)
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++ RemoteKanal +++++++++++++++++++++++++++++   
    Public RemoteKanal() As Schnittstellen.iDRANETRA_Type

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public glbMouseX As Integer
    Public glbMouseY As Integer
    Public glbMouseBL As Integer
    Public glbMouseBR As Integer
    Public glbMouseBM As Integer
    Public glbCursorArt As Integer

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public glbSystemsteuerwort As Short
    Public glbSystemTimer As Short

    ''' <summary>
    ''' Bound 10 gives 11 slots, indices 0 to 10, each Nothing at start.
    ''' </summary>
    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False

    Public glbMeldeListeFontSize As Single

    Public Structure Projekt_Type

        Dim Startbild As Byte
        Dim TCPIP_Server As Byte
        Dim ISO_TCP_Server As Byte
        Dim MODBUS_TCP_Server As Byte
        Dim SNMP_Server As Byte
        Dim SNMPTrap_Server As Byte
        Dim SNMPTrap_Server_Port As Integer

        Dim SC_Server As Byte
        Dim BACNET_Server As Byte
        Dim HTML As Byte
        Dim HTML_PID As Integer
        Dim Administrationstool As Byte
        Dim Administrationstool_PID As Integer
        Dim Dircheck As Byte
        Dim Dircheck_PID As Integer

        Dim SprachUmSchaltung As Byte
        ''' <summary>
        ''' PVADR members default to zero, so an address that is never loaded points at GR 0, PV 0
        ''' rather than being empty.
        ''' </summary>
        Dim Sprache_PV As PVADR
        Dim AktuelleSprache As Integer
        Dim AnzahlSprachen As Integer

        Dim idlePictureNr As Byte
        Dim idlePictureTime As Byte

        Dim WinMenüSperren As Byte
        Dim InfoTexte As Integer
        Dim MehrfachInstanzen As Byte
        Dim PasswortVerwaltung As Byte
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
        Dim Beginn_MeldestatistikTexte As Integer

        Dim Aktualisierungszeit_HTML As Integer
        Dim LayerSteuerwort As PVADR

        Dim KleineStatusleiste As Byte
        Dim OhneStatusleiste As Byte
        Dim Tastenkombination_StatusLeiste As String
        Dim FensterModus As Boolean
        Dim Info_Bezeichnung As String
        Dim Info_Firma As String
        Dim Info_Sitz As String
        Dim Info_Name As String
        Dim Info_Datum As String

        Dim FeldNR_PV As PVADR


        Dim Scripte As Integer
        Dim PassWort() As String

        Dim Systemtakt As Integer
        Dim VDFSichern As Byte

        Dim PS As Byte
        Dim SymboleEntladen As Byte
        Dim Rezept_Aktualisieren As Byte

        ''' <summary>
        ''' Each of Rezept1 through Rezept8 is a separate array reference that starts as Nothing;
        ''' ReDim on one does not resize the others.
        ''' </summary>
        Dim Rezept1() As Byte 'Feldtyp Rezeptur Laden
        Dim Rezept2() As Byte 'Feldtyp Rezeptur Schreiben
        Dim Rezept3() As Byte 'Feldtyp Rezeptur Löschen
        Dim Rezept4() As Short ' GR
        Dim Rezept5() As Short ' Offset 
        Dim Rezept6() As String ' Ordner
        Dim Rezept7() As Short ' Bildnummer 
        Dim Rezept8() As Byte ' ist 1 wenn man Rezeptgruppen etc gleich mitkopieren will

        Dim RezeptOrdner As String

        Dim ProtokollNamen() As String

        ''' <summary>
        ''' Protok1 to Protok5, Protok7 and Protok8 are arrays, while Protok6 further down is a
        ''' single String.
        ''' </summary>
        Dim Protok1() As Byte 'Feldtyp Protokollblock 
        Dim Protok2() As Byte 'Mode ( mit Bedienereingabe, ohne Bedienereingabe  )
        Dim Protok3() As Byte 'Typ ( ASCII, DBase )
        Dim Protok4() As Short ' GR
        Dim Protok5() As Short ' Offset 

        Dim Rezeptur_DBConnection As String

        ''' <summary>
        ''' The List starts as Nothing inside the structure; it has to be created with New before
        ''' Add is called.
        ''' </summary>
        Dim DB_Connections As Collections.Generic.List(Of DBConnection)

        Dim GestureConfigurations As Generic.List(Of GestureConfiguration)

        Dim Aufruf As String
        Dim Protok6 As String 'Protokollname
        Dim sProjektDatum As String
        Dim sProjektEditorVersion As String
        Dim ProjektEditorVersion As Integer

        Dim Protok7() As Short ' Bildnummer

        Dim Protok8() As Byte ' XLS Export



        ' neu 5.5.9.0

        'Meldesystem
        Dim MeldeBits_PV As PVADR
        Dim MeldeQuittierung_PV As PVADR
        Dim MeldeRückmeldung_PV As PVADR
        Dim MeldeSammelMeldung_PV As PVADR
        Dim MeldeFernSammelquittierung_PV As PVADR
        Dim MeldeSammelVon As Integer
        Dim MeldeSammelBis As Integer

        Dim MeldeBildMeldung_PV As PVADR
        Dim MeldeAkustikMeldung_PV As PVADR


        Dim MeldeArchiv As String
        Dim MeldeProtoDatei As Byte
        Dim MeldeProtoDrucken As Byte
        Dim Meldeordner As String

        Dim MeldeLanguage As Byte
        Dim MeldeDBConnection As String

        Dim MeldeVonZeile() As Integer
        Dim MeldeBisZeile() As Integer
        Dim MeldeVGFarbe() As System.Drawing.Color
        Dim MeldeHGFarbe() As System.Drawing.Color
        Dim MeldeBereiche() As String


        'Verwaltung
        Dim Systemereignisse_PV As PVADR
        Dim SystemTimer_PV As PVADR

        Dim VDF_Auffrischen_PV As PVADR
        Dim Remanent As Boolean
        Dim GlobalSharedMemory As Boolean

        ' Globale Einstellungen
  
        Dim FB As Byte
        Dim Spracherkennung As Byte
        Dim GSM_Empfang As Boolean
        Dim Idle_Blocker As Boolean
        Dim MenueInActive As Boolean

        ' Kanal neu eingefügt
        Dim Kanal(,) As Short
        Dim KanalBackup(,) As Short


        ' Remote Verbindungen
        Dim RemoteName() As String
        Dim RemotePort() As String
        Dim RemoteZusatz() As String


        Dim Channel_Alias_Names() As String

        ' Initialisierungsfunktion
        Public Sub Initialize()


        End Sub


    End Structure

    ''' <summary>
    ''' Copying Projekt into another variable copies its value members, but the arrays and Lists
    ''' inside stay shared, so changing an element through the copy also changes Projekt.
    ''' </summary>
    Public Projekt As Projekt_Type

    ''' <summary>
    ''' 257 × 257 = 66,049 PV_Struct elements are allocated at module initialization, each
    ''' GlobalName starting as Nothing; an element's members can be changed in place, as in VDF(gr,
    ''' pv).Wert = x, because array elements are variables.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct 'Projekteinstellungen global


    Public Kanal_Info() As Kanal_Bearbeitung_Struct


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Debugfunktion!
    Public dranetra_DEBUG_Filter(255) As Boolean
    ''' <summary>
    ''' Bound 10 gives 11 slots, indices 0 to 10.
    ''' </summary>
    Public Dranetra(10) As Cvkm

    ''' <summary>
    ''' 14 entries, indices 0 to 13, while Vkk_DELAY and Vkk_STARTDELAY below have 15 entries, 0 to
    ''' 14, the same range as WatchDog_DRANETRA.
    ''' </summary>
    Public Vkk32B_HL(13) As Boolean

    Public Vkk_DELAY(14) As Integer
    Public Vkk_STARTDELAY(14) As Integer

    'this data is retrieved and calculated by the PLC tab in the tree on bottom 

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    'this data is retrieved and calculated by the CallaRo tab in the tree on bottom 
    Public TCP_Server_AufträgeLesen As Integer
    Public TCP_Server_AufträgeSchreiben As Integer
    Public TCP_Server_AufträgeVerworfen As Integer
    Public ModBusTCP_Server_Aufträge As Integer = 0
    Public ISO_Server_Aufträge As Integer = 0

    'this data is retrieved and calculated by the SNMP tab in the tree on bottom 
    Public SNMP_Server_Aufträge_Read As Integer = 0
    Public SNMP_Server_Aufträge_Write As Integer = 0

    'this data is retrieved and calculated by the Aufträge_Kanal tab in the tree on bottom 
    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2
    Public Const KanalKeinAuftragZurück As Integer = 60


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)

    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned, unlike glbFieldFontList, which is
    ''' created at initialization.
    ''' </summary>
    Public BildVDFListe As Collections.ArrayList


    ''' <summary>
    ''' Arrays of ArrayList references: after ReDim each element is still Nothing until its own New
    ''' ArrayList is assigned.
    ''' </summary>
    Public kAuftraege() As Collections.ArrayList
    Public kAuftraegeAll() As Collections.ArrayList


    ''' <summary>
    ''' System.Collections.Queue has no size limit of its own, so MaxDRANETRAMeldungen bounds it only
    ''' where callers check Count before Enqueue. The queue is not synchronized, so access from more
    ''' than one thread needs a lock or Queue.Synchronized.
    ''' </summary>
    Public DRANETRAMeldungen As Queue = New Queue


    Public MaxDRANETRAMeldungen As Integer = 4096 ' max Aufträge pro Kanal


    ''' <summary>
    ''' The note on DRANETRAMeldungen applies here too: MaxDEBUGMeldungen (512) bounds this queue only
    ''' where callers check Count.
    ''' </summary>
    Public DEBUGMeldungen As Queue = New Queue
    Public MaxDEBUGMeldungen As Integer = 512


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Structure Script_Struct
        ''' <summary>
        ''' On/Off   True == Activ,  False Disabled
        ''' </summary>
        ''' <remarks></remarks>
        Public OnOff As Boolean

        Public Fehlerzähler As Integer
        Public LastFehler As Integer

        ' Neu 4.7.4.5
        Public Script As ScriptingInterfaces.Lannetec.IScript

    End Structure

    ''' <summary>
    ''' Elements can be updated in place through the index, as in Scripte(i).OnOff = False, but a
    ''' For Each variable is a copy of the structure, so assignments to it are lost.
    ''' </summary>
    Public Scripte() As Script_Struct

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private pTimerseconds As Integer  ' ältestes Bekanntes Datum
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Structure StructSystemTimer

        Dim Counter As Long
        Dim PV As PVADR

        Dim isRealTimer As Boolean
        Dim Fire_TimeStamp As Date
        Dim Create_TimeStamp As Date
        Dim Inverted As Boolean
    End Structure

    ''' <summary>
    ''' Bound 99 gives 100 timer slots, indices 0 to 99.
    ''' </summary>
    Public ScriptTimer(99) As StructSystemTimer


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    'Scriptausführung in eigenem Thread
    Public SC_Thread As Threading.Thread
    Public SCT_Thread As Threading.Thread
    ''' <summary>
    ''' Both threading switches start False; the Thread references beside them stay Nothing until
    ''' threads are created.
    ''' </summary>
    Public Protokoll_Is_Threaded As Boolean = False
    Public Protokoll_Thread As Threading.Thread
    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As Threading.Thread

    Public WEBREMOTE_READONLY As Boolean = False
    Public MODBUS_READONLY As Boolean = False
    Public S7ISO_READONLY As Boolean = False
    Public CALLARO_TCP_READONLY As Boolean = False
    Public CALROZO_TICK As CALROZO_Timerticks_Struct
    ''' <summary>
    ''' Each T_n Boolean from T_5 to T_3600, and each Wechsel_ Boolean, has an Integer partner with
    ''' the same name plus _S; T_1 has none.
    ''' </summary>
    Public Structure CALROZO_Timerticks_Struct
        Dim Enabled As Boolean
        Dim PVAdresse As PVADR
        Dim Sekunden As Integer
        Dim OldSekunden As Integer
        Dim Ticks As Long
        Dim T_1 As Boolean
        Dim T_5 As Boolean
        Dim T_5_S As Integer
        Dim T_10 As Boolean
        Dim T_10_S As Integer
        Dim T_30 As Boolean
        Dim T_30_S As Integer
        Dim T_60 As Boolean
        Dim T_60_S As Integer
        Dim T_300 As Boolean
        Dim T_300_S As Integer
        Dim T_600 As Boolean
        Dim T_600_S As Integer
        Dim T_900 As Boolean
        Dim T_900_S As Integer
        Dim T_1800 As Boolean
        Dim T_1800_S As Integer
        Dim T_3600 As Boolean
        Dim T_3600_S As Integer
        Dim Wechsel_Tag As Boolean
        Dim Wechsel_Tag_S As Integer
        Dim Wechsel_Woche As Boolean
        Dim Wechsel_Woche_S As Integer
        Dim Wechsel_Monat As Boolean
        Dim Wechsel_Monat_S As Integer
        Dim Wechsel_Jahr As Boolean
        Dim Wechsel_Jahr_S As Integer

        Dim BackupDay As Integer
        Dim BackupWeek As Integer
        Dim BackupMonth As Integer
        Dim BackupYear As Integer
    End Structure

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++   Maus Tastatur Ergnisse ++++++++++++++++++++++++++

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Structure frmNumerisch_Struct
        ''' <summary>
        ''' Each bound is kept twice, as Double in MaxWert and MinWert and as text in sMaxWert and
        ''' sMinWert, next to the entered value in value and sValue.
        ''' </summary>
        Dim Fertig As Boolean
        Dim value As Double
        Dim sValue As String

        Dim MaxWert As Double
        Dim MinWert As Double
        Dim sMaxWert As String
        Dim sMinWert As String
        Dim Typ As Integer
        Dim Komma As Integer
    End Structure

    ''' <summary>
    ''' A single shared instance; as a field its members can be written in place, and a local copy
    ''' does not write back.
    ''' </summary>
    Public stfrmNumerisch As frmNumerisch_Struct

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public InfoTextHash As Hashtable = New Hashtable
    Public FTextHash As Hashtable = New Hashtable
    Public aName As String

    Private tjh As Integer = 6
    Private hjt As String


    '++++++++++++++++++ OPC Server ++++++++++++++++++++++++++++++++++++++++++
    Public CALROZOService_Aufträge As Integer
    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Integer = 29012

    Public Main_started As Boolean = False

    Public Main_Ended As Boolean = False

    Private BacNet_Server_PID As Long = -1


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++            ++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++   Idletimer ++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++            ++++++++++++++++++++++++++++++++++++
    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer
    '++++++++++++++++++++++++++   BACNET SERVER ++++++++++++++++++++++++++++++

    '******************** Neue Server Info Meldung 10.07.2012 ***********************

    Public Enum Server_Features
        NoFeature = 0
        VISAM_TCP_IP = 1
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

    ''' <summary>
    ''' An enum field without an initializer starts at 0, which is NoFeature.
    ''' </summary>
    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean


    Public Function GetGlobalNameEntry(GlobalName As String) As Integer

    End Function

    Public Sub SetGlobalNameEntry(gr As Integer, pv As Integer, GlobalName As String)

    End Sub

    ''' <summary>
    ''' ByRef lets the callee replace the caller's array reference; Offset and Anzahl are Short, so
    ''' neither can exceed 32767.
    ''' </summary>
    Public Function B2String(ByRef Bytearray() As Byte, ByVal Offset As Short, ByVal Anzahl As Short) As String
        Return Nothing
    End Function

    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

    End Function

    Public Function I2B(ByVal int As Integer, ByVal pos As Integer) As Byte

    End Function

    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer

    End Function

    Public Function Int2Color(ByVal Farbe As Integer) As System.Drawing.Color

    End Function

    Public Sub EndKanäleForce(ByVal I As Integer)

    End Sub

    Public Sub EndKanäle_Unload(ByVal I As Integer)

    End Sub

    Public Sub EndKanäle(ByVal I As Integer)

    End Sub

    ''' <summary>
    ''' When vaPVNR is omitted it arrives as -1, which differs from every valid VDF index, 0 to 256.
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

    ''' <summary>
    ''' SetInfotext and SetFieldtext share one parameter shape (number, language, text), and
    ''' GetInfotext and GetFieldtext take the same number and language.
    ''' </summary>
    Public Function SetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean
        Return True
    End Function

    Public Function GetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer) As String
        Return Nothing
    End Function

    Public Function LoadInfotext(ByVal Filename As String) As Long

    End Function

    Public Function SetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean
        Return True
    End Function

    Public Function GetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer) As String
        Return Nothing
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

    Public Function LoadFieldFontExt(ByVal Filename As String, ByVal Offset As Integer) As StructFieldFontEx()
        Return Nothing
    End Function

    Public Function LoadFieldFontList(ByVal Filename As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Info and Datum are ByRef, so text comes back through the caller's variables next to the
    ''' Boolean result; a literal or expression passed there gets a temporary and the returned text
    ''' is lost.
    ''' </summary>
    Public Function Get_Project_Info(ByVal Projektname As String, ByRef Info As String, ByRef Datum As String) As Boolean
        Return True
    End Function

    Public Function LoadProject(ByVal Projektname As String) As Boolean
        Return True
    End Function

    Private Sub load_ChannelAliasName()

    End Sub

    Public Sub CopyINI()

    End Sub

    Public Sub LoadVDF_Setup()

    End Sub

    ''' <summary>
    ''' sGR and sPV both default to -1 when omitted, in the same way as vaPVNR in VDF_Auffrischen.
    ''' </summary>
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

    <STAThread()>
    Public Sub Main()
        ' STAThread on Main puts the startup thread in a single-threaded COM apartment, which
        ' Windows Forms needs for the clipboard, drag-and-drop and common dialogs.
        Main2()
        ' These two calls run only after Main2 has returned, and in this order: the CALLARO
        ' service server ends before the BacNet server; an exception escaping Main2 skips both.
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub

    Public Sub Main2()

    End Sub

    Public Sub MainEnde()

    End Sub

    ''' <summary>
    ''' Server_On_Off takes Server_Features while GetServerRunning takes Integer; an enum value
    ''' widens to Integer on its own, but passing an Integer here needs an explicit conversion under
    ''' Option Strict On.
    ''' </summary>
    Public Sub Server_On_Off(ByVal serverNR As Server_Features, ByVal AnAus As Boolean)

    End Sub

    Public Function GetServerRunning(ByVal ServerNR As Integer) As Integer

    End Function


    ''' <summary>
    ''' An event declared in a module is shared, so handlers attach with AddHandler
    ''' ModGlobal.UnhandledException; declaring it does not subscribe to
    ''' AppDomain.UnhandledException.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler

    ''' <summary>
    ''' The signature matches UnhandledExceptionEventHandler, so it can be attached to
    ''' AppDomain.CurrentDomain.UnhandledException; args.ExceptionObject is typed Object and need
    ''' not be an Exception, and args.IsTerminating tells whether the process is ending.
    ''' </summary>
    Public Sub MyUnhandledExceptionEventHandler(sender As Object, args As UnhandledExceptionEventArgs)

    End Sub

    Public Sub VDF_Laden_Remanent()

    End Sub

    Public Sub VDF_Laden()

    End Sub

    Public Sub VDF_Speichern()

    End Sub

    Private Sub Bearbeite_ScriptTimer()

    End Sub

    Private Sub Bearbeite_SystemTimerBits()

    End Sub

    Private Sub Thread_Meldesystem()

    End Sub

    Private Sub Thread_Protokoll()

    End Sub

    Private Sub Thread_SystemTimer()

    End Sub

    ''' <summary>
    ''' Both parameters are typed Object; VB's relaxed delegate conversion still lets this method
    ''' handle an EventHandler such as a Timer's Tick.
    ''' </summary>
    Private Sub MainTimerTick(ByVal sender As Object, ByVal e As Object)

    End Sub

    Private Sub MainSchleife()

    End Sub

    Private Sub MainSchleife_ende()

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

    ''' <summary>
    ''' WatchDog_GUI and WatchDog_Script are single WatchDog values, while WatchDog_DRANETRA holds
    ''' one per channel index.
    ''' </summary>
    Public WatchDog_GUI As WatchDog
    ''' <summary>
    ''' Module field initializers run in textual order, so this bound reads MaxKanäle only because
    ''' it is declared further up; moved above it, MaxKanäle would still be 0 here and the array
    ''' would have a single element.
    ''' </summary>
    Public WatchDog_DRANETRA(MaxKanäle) As WatchDog
    Public WatchDog_Script As WatchDog
    Private WatchDog_Thread As Threading.Thread

    ''' <summary>
    ''' A WatchDog read into a local variable is a copy, so changes must be written to the module
    ''' field or array element itself, as in WatchDog_GUI.ActZeit = 0, to be seen elsewhere.
    ''' </summary>
    Public Structure WatchDog
        Dim Zeit As Integer      'Maximale Timeout Zeit
        Dim ActZeit As Integer      'Aktueller Zählerstand
        Dim BackupSekunden As Integer 'Zwischenspeicher für letzte aktuelle Sekunden
        Dim Name As String    'Zum identifizieren und Exceptiom handling
        Dim Enabled As Boolean   'Überwachung ein 
        Dim Schritt As Integer      'Programm Schritt für Exception Handling
        Dim Fired As Boolean
    End Structure

    ''' <summary>
    ''' The values run from 0 to 7 without gaps; the MouseEventArgs passed to
    ''' SetzeSystemEreignisMaustaste carries Button, which separates MouseButtons.Left from
    ''' MouseButtons.Right, and the enum has one member for each.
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
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Built through the New(Max) overload with 256 while the module initializes.
    ''' </summary>
    Public m_PicturePushPop As PushPopListPictures = New PushPopListPictures(256)

    ''' <summary>
    ''' Keeps PicturePushPop_struct entries in the private array a_I together with Zeiger and m_Max;
    ''' Push, Pop and Count are its public members besides the two constructors.
    ''' </summary>
    Public Class PushPopListPictures
        Private m_Max As Integer

        Private a_I() As PicturePushPop_struct
        Private Zeiger As Integer


        Public Sub New()
            'Default

        End Sub
        Public Sub New(ByVal Max As Integer)


        End Sub
        Public Function Count() As Integer


        End Function
        Public Function Pop() As PicturePushPop_struct


        End Function
        Public Sub Push(ByVal m_i As PicturePushPop_struct)


        End Sub
    End Class

    ''' <summary>
    ''' DisabledAndInactive is a member of its own, not derived from Disabled and Inactive, so it
    ''' has to be set separately.
    ''' </summary>
    Public Structure FieldStatus
        Dim Disabled As Boolean
        Dim Activate As Boolean
        Dim Invisible As Boolean
        Dim Inactive As Boolean
        Dim DisabledAndInactive As Boolean

    End Structure

    ''' <summary>
    ''' GuteAufträge and SchlechteAufträge are Long, while AnzahlAufträge, SchreibaufträgeAktiv and
    ''' NeustartNötigFehler are Short and end at 32767.
    ''' </summary>
    Public Structure Kanal_Bearbeitung_Struct
        Dim Aktiv As Boolean
        Dim GR As Short
        Dim PV As Short
        Dim InBearbeitung As Boolean
        Dim actTime As Integer
        Dim Auftragzähler As Integer
        Dim Intervall As Short
        Dim Modus As Short
        Dim Ereignis As Boolean
        Dim AnzahlAufträge As Short
        Dim SchreibaufträgeAktiv As Short
        Dim GuteAufträge As Long
        Dim SchlechteAufträge As Long
        Dim FehlerStehtAn As Boolean
        Dim AuftragsListe As Short
        Dim NeustartNötig As Boolean
        Dim NeustartNötigFehler As Short
        Dim NeustartNötigBackuptime As Single
        Dim SekundenbisNeustart As Integer
        Dim Lifesign As Integer
        Dim Vkk32B_HL As Boolean
        Dim OffsetSchritt As Integer
        Dim Startverzögerung As Boolean
        Dim VDFKomplettBearbeitenZeit1 As Integer
        Dim VDFKomplettBearbeitenZeit2 As Integer
        Dim NeustartVerhindern As Boolean
        Dim Array_InBearbeitung As Boolean
        Dim Erstesmal_Erfolgreich_gelesen As Boolean
        Dim Erstesmal_Komplett_Durch As Boolean
        Dim DLLName As String
    End Structure

    ''' <summary>
    ''' Short members cover -32768 to 32767, which holds every VDF index up to 256; PVADR32 below
    ''' widens all members to Integer and adds From_GR and From_PV, so converting back needs CShort
    ''' per member and overflows above 32767.
    ''' </summary>
    Public Structure PVADR
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim BitAnzahl As Short
        Dim ArrayIndex As Integer
    End Structure

    Public Structure PVADR32
        Dim GR As Integer
        Dim PV As Integer
        Dim Offset As Integer
        Dim BitAnzahl As Integer
        Dim ArrayIndex As Integer
        Dim From_GR As Integer
        Dim From_PV As Integer
    End Structure

    Public Structure PV_Struct
        Dim GlobalName As String
        ''' <summary>
        ''' Byte is also the underlying type of VDF_VarTypen, so CType(VariablenTyp, VDF_VarTypen)
        ''' loses no range; values 19 to 255 fit the field but name no member.
        ''' </summary>
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short
        ''' <summary>
        ''' Byte like VDF_Modus, whose members cover 0 to 8; larger values fit the field but have no
        ''' name.
        ''' </summary>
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
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
        Dim OPC_QUALITY As Integer
        Dim OPC_TimeStamp As Long
        Dim ValidOnlineValue As Boolean
        Dim GlobalNameChanged As Boolean
    End Structure

    Public Structure PicturePushPop_struct
        Dim PictureNumber As Integer
        Dim Bild_Offset_GR As Integer
        Dim Bild_Offset_PV As Integer
        Dim Bild_Offset_Array As Integer
        Dim Bild_Offset_station As String
        Dim Bild_Offset_Datenbereich As String
        Dim Bild_Offset_offset As String
    End Structure

    ''' <summary>
    ''' Enqueueing this structure copies VDF, but Werte is an array reference shared with the
    ''' caller, so changing that array after Enqueue also changes the queued order's values.
    ''' </summary>
    Public Structure Schreibauftrag_Type
        Dim VDF As PVADR
        Dim Werte() As Short
    End Structure

    Public Structure StructFieldFontEx
        Dim FontNR As Short
        Dim Fontsize As Short
        Dim FontParameter As Byte
    End Structure

    Public Structure glbNameObject
        Dim Name As String
        Dim PV As PVADR
    End Structure

    ''' <summary>
    ''' Every instance carries one name plus a slot for each value type (Short, Single, Integer,
    ''' Long, String, Double), all present at once.
    ''' </summary>
    Public Structure glbNameObjectVar
        Dim Name As String
        Dim iValue As Short
        Dim siValue As Single
        Dim diValue As Integer
        Dim qdValue As Long
        Dim stValue As String
        Dim dbValue As Double
    End Structure

    Public Structure ht_ARRAY_Content_Structure
        Dim GR As Integer
        Dim PV As Integer
        Dim Anzahl As Integer
        Dim Offset As Integer
        Dim Gelesen As Integer
        Dim InBearbeitung As Boolean
        Dim Timestamp As Date
        Dim Vartyp As Integer
        Dim INT_ARRAY() As Integer
        Dim DOUBLE_ARRAY() As Double
        Dim INT64_ARRAY() As Long
        Dim STRING_Array() As String
    End Structure

    ''' <summary>
    ''' If these structures are stored in an ArrayList they are boxed, so an item read back is a
    ''' copy, and a changed flag must be written back to its index to take effect.
    ''' </summary>
    Public Structure kAuftraege_Struct
        Dim GR As Short
        Dim PV As Short
        Dim Timestamp As Long
        Dim Wurdeaufgerufen As Boolean
        Dim Erstesmal_zurück As Boolean
        Dim EreignisFlag As Boolean
        Dim NichtImBild As Boolean
        Dim BildInBild As Boolean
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

    Public Enum VDF_VarTypen As Byte
        VDF_Absolut = 0
        VDF_Boolean = 1
        VDF_Byte = 2
        VDF_Integer = 3
        VDF_DINT = 4
        VDF_REAL = 5
        VDF_STRING = 6                 ' fallende Modul sortierfolge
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


    Public Sub WatchDog_Ueberwachung()

    End Sub


    ' Neu 22.12.04
    Private CHK01 As String = ""

    ''' <summary>
    ''' CHK0 ends in the digit zero and CHKO, declared next, in the letter O; the two names are easy
    ''' to mix up when calling them.
    ''' </summary>
    Public Sub CHK0()

    End Sub

    Public Sub CHKO()


    End Sub

    ' System Ereignisse
    Public Sub SetzeSystemEreignisMaustaste(e As MouseEventArgs)

    End Sub
    Public Sub SetzeSystemEreigniss(Ereignis As Systemereignisse)

    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GetNextSeconds(Modus As Integer) As Long

    End Function
    Public Function GetSeconds() As Long

    End Function
    Private Sub InitMilliSeconds()

    End Sub

    Private Function Milliseconds() As Integer


    End Function
    Public Function GetNow() As Date

    End Function
    Public Function TimeStamp() As String


    End Function


    '++++++++++++++++++++++ MULTITHREADING-SCHUTZ ++++++++++++++++++++
    ' Aufträge teilen sich durch einen Thread auf
    ''++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Achtung SecurityCritical
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Function SucheNächstenAuftragIntern(Kanal As Integer) As Boolean
        Return True
    End Function


    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' die DRANETRA's bekommen mit ob Sie momentan nicht gebraucht werden
    ' Maximal 54.5ms pro DRANETRA
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub Kanäle_intern_Bearbeiten()

    End Sub

    Public Function Red(ByVal RGBInt As Integer) As Integer


    End Function

    Public Function Green(ByVal RGBInt As Integer) As Integer


    End Function

    Public Function Blue(ByVal RGBInt As Integer) As Integer

    End Function


    ' ========================================================================= 
    Public Function Version_2_INT(ByVal version As String) As Integer

    End Function


    ''' <summary>
    ''' Graphics and Font are passed ByRef, so the callee can replace the caller's variables and not
    ''' just use the objects.
    ''' </summary>
    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer, ByVal angle As Integer)

    End Sub
    ''' <summary>
    ''' The same as the overload above without angle, so a call with nine arguments resolves here
    ''' and a call with ten resolves to the one above.
    ''' </summary>
    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer)

    End Sub


    Public Function GetCommandline() As String
        Return Nothing
    End Function


    Public Sub StaTUSleisteEnable(Wert As Boolean)


    End Sub

    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!!!!!!!!!!!!!!!!!  Eingabe erfolgt Bäckerei     !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


    Public Sub EingabeErfolgt(ByVal Feldnummer As Integer)

    End Sub


    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!!!!!!!!!!!!!!!!!  Eingabe erfolgt Bäckerei     !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!


    Public Function sVal(ByVal Instring As String) As String

    End Function

    Public Function sValKomma(ByVal Instring As String) As String

    End Function


    Public Function CleanFilename(Filename As String) As String


    End Function

    Public Function CheckFileName(Filename As String) As String

    End Function

    Public Function Umlautewandeln(Instring As String) As String

    End Function

    Public Function GetImageFromResource(Name As String) As Bitmap
        Return Nothing
    End Function
    Public Sub DebugMeldung(ByVal Dummy As String, Optional ByVal DTyp As Integer = 0)


    End Sub
    Public Function GetPictureSize(Filename As String) As Size

    End Function
    Public Sub ShellSortString(ByRef a() As String, ByVal size As Long)

    End Sub
    Public Function ReplaceCallaroPath(Filename As String) As String


    End Function
    Public Sub MemoryStatus2Disk(ByVal Instring As String)


    End Sub

    ''' <summary>
    ''' Without an As clause the return type is Object, which compiles only under Option Strict Off.
    ''' </summary>
    Public Function CloseDataTable(ByVal dbConnection As String)


    End Function


    Public Function GetDatatable(ByVal dbConnection As String) As DataTable
        Return Nothing
    End Function

    Private Function GetMyDBConnection(dbconnection As Object) As DBConnection
        Return Nothing
    End Function

    ''' <summary>
    ''' Return Nothing in a function typed Rectangle yields Rectangle.Empty, all members 0, never a
    ''' null reference.
    ''' </summary>
    Public Function GetScreenRect(x As Integer, y As Integer) As Rectangle
        Return Nothing
    End Function

    ''' <summary>
    ''' x1 and y1 are ByRef and can be changed for the caller, while x2 and y2 are ByVal and read
    ''' only.
    ''' </summary>
    Public Sub Adjust_window_to_Screen(ByRef x1 As Integer, ByRef y1 As Integer, x2 As Integer, y2 As Integer)

    End Sub

    Public Function GetCallingProc() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Friend makes it callable from anywhere inside this assembly but not from other assemblies.
    ''' </summary>
    Friend Sub ReleaseMemory()

    End Sub


#Region "DLL Functions"


#End Region
End Module
