' Holds the program's shared state as one module of public fields, constants, structures and
' enums, so any code reads and writes it directly instead of passing objects around. The central
' tables are VDF, a two-dimensional PV_Struct array addressed by a GR index and a PV index, and
' VDF_Ex, a larger array of structExVDF entries that repeat part of PV_Struct's change, write and
' monitoring fields. PVADR and PVADR32 carry such coordinates together with offset, bit count and
' array index. Arrays such as Dranetra, Vkk32B_HL, Vkk_DELAY, Vkk_STARTDELAY and WatchDog_DRANETRA
' take their size from MaxKanäle when the module initializes, while Kanal_Info, Schreibauftrag,
' kAuftraege, Scripte, sLocale and RemoteKanal start as Nothing and must be sized before use. Main
' is the entry point: it runs Main2, then EndCALLAROService_Server, then EndBacNet_Server, and
' because Main belongs to this module every field initializer here runs before Main2 starts.
Imports Schnittstellen

Public Module ModGlobal
    ''' <summary>
    ''' MaxGR and MaxPV equal the upper bounds of VDF, which is declared VDF(256, 256). A loop
    ''' running 0 To MaxGR or 0 To MaxPV therefore stays in range, while an index of MaxGR + 1
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256
    ''' <summary>
    ''' VB array bounds are inclusive upper indices, so this allocates 6001 × 256 = 1,536,256
    ''' structExVDF values at module initialization, indexed 0 to 6000 and 0 to 255. Because the
    ''' elements are structures they exist at once with default fields (False, 0,
    ''' DateTime.MinValue). Assigning VDF_Ex(i, j) to a local variable yields a copy, so changes
    ''' must go through the array element itself.
    ''' </summary>
    Public VDF_Ex(6000, 255) As structExVDF

    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr,
                                                           ByVal minimumWorkingSetSize As Integer,
                                                           ByVal maximumWorkingSetSize As Integer) As Integer


    Public Structure structBildWechsel
        Public ScriptAktiv As Boolean
        Public StehtAn As Boolean
        Public Zeitstempel As Int64
    End Structure

    ''' <summary>
    ''' Bildwechsel is a structure held in a module field, so writes such as Bildwechsel.StehtAn =
    ''' True change it in place. A local copy does not write back.
    ''' </summary>
    Public Bildwechsel As structBildWechsel
    Public Const MaxBilder As Integer = 9999
    Public DesktopNR As Integer = 1
    Public Const ScriptAnzahlMax As Integer = 1024
    ''' <summary>
    ''' ht_ARRAY is a non-generic Hashtable, so keys and values are Object and a missing key returns
    ''' Nothing rather than throwing. If the values are structures such as
    ''' ht_ARRAY_Content_Structure, each one is boxed. Changing a field of an item read back from
    ''' the table alters only a copy unless the item is stored again under its key.
    ''' </summary>
    Public ht_ARRAY As Hashtable = New Hashtable
    Public WhiteList As cWhiteList = New cWhiteList

    Public glb_Keyboardhook As Boolean = False

    Public pw_GLB As String

    Public MainThread As System.Threading.Thread

    Public counter_Exec As System.Diagnostics.PerformanceCounter

    Private m_WatcherThread As System.Threading.Thread

    ''' <summary>
    ''' 256 strings, indexed 0 to 255; each is Nothing until assigned.
    ''' </summary>
    Public glbGroupNames(255) As String
    Public DoWatcher As Boolean = False
    Public glb_LineNR As Integer

    ''' <summary>
    ''' MaxGROnline starts at 256, the same as the MaxGR constant. Because it is a field rather than
    ''' a Const, it can change at runtime while MaxGR cannot.
    ''' </summary>
    Public MaxGROnline As Integer = 256
    ''' <summary>
    ''' MaxKanäle is initialized from the constant MaxKanäleOnline (255). It may reference the
    ''' constant before its declaration because constants are evaluated at compile time. The arrays
    ''' declared later with New …(MaxKanäle) {} read this value during module initialization and so
    ''' get 256 elements. A later assignment to MaxKanäle does not resize them.
    ''' </summary>
    Public MaxKanäle As Integer = MaxKanäleOnline
    Public Const MaxKanäleOnline As Integer = 255
    Public Use256Channels As Boolean = False
    ''' <summary>
    ''' constMaxChannels (256) is one more than MaxKanäleOnline (255): the first works as a count,
    ''' the second as an inclusive upper index. Despite its prefix, constMaxChannels is a writable
    ''' field, not a Const.
    ''' </summary>
    Public constMaxChannels As Integer = 256

    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' New Rectangle() yields a rectangle at 0,0 with zero width and height until code assigns real
    ''' bounds.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As Rectangle = New Rectangle()
    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False

    Public glbAWC As Int32 = -1
    Public Clear_Active As Boolean = False
    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False
    Public glb_GroupEditNR As Integer = 0

    Public glb_VKKStatusFenster_X As Integer = -1
    Public glb_VKKStatusFenster_Y As Integer = -1
    Public glb_VKKStatusFenster_W As Integer = -1
    Public glb_VKKStatusFenster_H As Integer = -1
    Public GLB_IdleBlocker As Boolean = False

    Public ProductName As String

    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer

    Public glbScriptName As String = ""
    Public glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
    Public m_MainTickTime As Integer

    Public glbTasterEntprellzeit_in_ms As Integer = 100

    ''' <summary>
    ''' Three separate non-generic tables. Lookups return Object, so callers must cast to the stored
    ''' type, and a missing key yields Nothing, which has to be checked before the cast result is
    ''' used.
    ''' </summary>
    Public GlobalName_hashtable As Hashtable = New Hashtable
    Public GlobalName_hashtable_PV As Hashtable = New Hashtable
    Public GlobalNameVar_hashtable As Hashtable = New Hashtable

    Public AnzahlRezeptNameWorte As Int16 = 10

    Public RemoteBildSteuerungAus As Boolean = False

    Public BinDran As Boolean = False
    Public VorzeichnenFlag As Boolean = False

    Public lastActivity As DateTime
    Public MinFreeSpace As Int64 = 1048576
    Public MN2 As Boolean = False
    Public RebootMode As Boolean = True
    ''' <summary>
    ''' DRANETRA_Error starts True, so any check of it reports an error state until some code sets
    ''' it False. DRANETRA_LOG_JOB_ERROR likewise starts True, while the other DRANETRA logging
    ''' switches start False.
    ''' </summary>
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

    Public glb_Company As String
    Public glb_License_HardwareID As String
    Public glb_DateCreated As String
    Public glb_V As String
    Public glb_lfnr As String
    Public glb_typ As String
    Public glb_DesktopX As Integer
    Public glb_DesktopY As Integer
    Public glb_DesktopW As Integer
    Public glb_DesktopH As Integer
    Public glb_DesktopXBCK As Integer
    Public glb_DesktopYBCK As Integer
    Public glb_MeldeSystemInfoFensterOffen As Boolean = False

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

    Public glb_FeldÄnderung_durchScripte As Boolean = False
    Public glb_FeldTextÄnderung_durchScripte As Boolean = False
    Public glb_InfoTextÄnderung_durchScripte As Boolean = False
    Public glb_FeldEingabeÄnderung_durchScripte As Boolean = False

    Public glb_tableLocked As Boolean = False
    Public BinAmLayerAktualisieren As Boolean = False

    Public LayerSteuerwortWert As Int16
    Public StartVerzoegerung As Int32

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
    ''' strNumberSep has no initializer and stays Nothing until assigned, unlike strDecimalSep
    ''' below.
    ''' </summary>
    Public strNumberSep As String
    ''' <summary>
    ''' Read once from the current thread's culture when the module initializes; later changes to
    ''' CurrentCulture do not update it. It uses the currency decimal separator, which in some
    ''' cultures differs from NumberFormatInfo.NumberDecimalSeparator.
    ''' </summary>
    Public strDecimalSep As String = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator

    Public SerComportType As Integer

    Public DebugMode As Boolean = False
    Public DebugKanal As Boolean = False
    Public DebugScript As Boolean = False
    Public DebugTCP As Boolean = False
    Public DebugSQL As Boolean = False
    Public DebugModem As Boolean = False
    Public DebugExeServer As Boolean = False
    Public vkkinfo_Flag As Boolean = False
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so tk1 and tk2 are both Integer.
    ''' </summary>
    Public tk1, tk2 As Integer
    Public Meldung As String

    Public glb_Show_Value_is_Valid_in_Field As Boolean = False
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False

    ''' <summary>
    ''' Effekt_Farbe_CLR has no initializer, so it holds Color.Empty until assigned.
    ''' Effekt_Farbe_ESC is built with FromArgb(255, 200, 200), meaning red 255, green 200 and blue
    ''' 200 at full alpha.
    ''' </summary>
    Public Effekt_EingabeDialog As Integer = 2
    Public Effekt_Farbe_Zahl As Color = SystemColors.Control
    Public Effekt_Farbe_OK As Color = Color.Green
    Public Effekt_Farbe_CLR As Color
    Public Effekt_Farbe_Umschalt As Color = Color.LightSkyBlue
    Public Effekt_Farbe_ESC As Color = Color.FromArgb(255, 200, 200)

    ''' <summary>
    ''' The fields repeat part of PV_Struct with the same names and types: change and write flags,
    ''' an Int64 write time stamp, the Int16 Wert, LastChangeDate and the five monitoring flags.
    ''' Addressing and configuration fields are left out.
    ''' </summary>
    Public Structure structExVDF
        Public GeändertFlag As Boolean
        Public SchreibenFlag As Boolean
        Public SchreibenZeitstempel As Int64
        Public Wert As Int16
        Public LastChangeDate As DateTime
        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean
    End Structure

    Public Structure struct_ContainerListe_Entry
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
    ''' Three sets of GR, PV and Array integers exist (current, _Copy and _Copy_BCK), plus current
    ''' and _Copy forms of the Station, Datenbereich and Offset strings. PicturePushPop_struct holds
    ''' these same six values together with a picture number.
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
    ''' These strings start as "" rather than Nothing, so member calls such as .Length work on them
    ''' before any assignment.
    ''' </summary>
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
    ''' <summary>
    ''' extKanalÜberwachung is a Const False, so any If that tests it is decided at compile time.
    ''' </summary>
    Public Const extKanalÜberwachung As Boolean = False
    Public FehlerStehtAnVeriegelung As Boolean

    ''' <summary>
    ''' Each server object field is Nothing until an instance is created and assigned. Of the server
    ''' settings here, only the port values carry a default.
    ''' </summary>
    Public TCPIPServer As Lannetec_TCPIP_Server
    Public Lannetec_TCPIP_ServerPort As Int32 = 1000
    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server
    Public SNMP_Server As c_SNMP_Server
    Public SNMP_Trap_Server As c_SNMP_Trap_Receiver
    Public wsServer As WebSocketServer
    Public httpServer As HTTP_Server.HTTPServer

    Public MAX_STORAGE_MEMORY As Int32 = 0

    Public CommandLine As String = String.Empty
    Public RestartFlag As Boolean = False
    Public MeldesystemPort As String = ""
    Public MeldesystemDateTime As String = ""
    Public ProtokollierungPort As String = ""
    Public Protokollierung_MDB_LOG As Boolean = False
    Public ProtokollierungBaudrate As Int64 = 9600
    Public SQLNORESET As Boolean = False
    Public LDAP As Boolean = False
    ''' <summary>
    ''' LDAP_Domain is explicitly Nothing, unlike the neighbouring string settings that start as "".
    ''' </summary>
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean

    Public printer_Hardcopy As String
    Public Printer_Linienschreiber As String
    Public Printer_ReportFeld As String

    Private m_Rand As Integer = 8
    Private m_Abstand As Integer = 4
    Private m_Merker As Boolean

    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0

    Public glbSaveUserLoginTime As Int64

    Public glb_OldUsername As String = ""

    Public Trennzeichen As String

    Public glbScriptRuns As Integer

    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0

    Public Const MaxBenutzer As Integer = 128

    Public CCallback As CCallBack = New CCallBack()
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the thread that runs the message loop. Its handler
    ''' therefore shares that thread with painting and input, and a slow handler delays both. The
    ''' timer is created here with Enabled False, so nothing ticks until it is started.
    ''' </summary>
    Public MainTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()
    Public BeendenFlag As Boolean
    Public ReRun As Boolean
    Public ShutDownFlag As Boolean
    Public ReloadScript As Boolean
    Public NewCommandline As String
    Public PfadKommandoZeile As String = ""
    Public ErstesmalWurdeaufgefrischt As Boolean
    Public BildwechselAktiv As Boolean
    Public BildwechselLastTime As DateTime

    Public SYSLOG_SignedData As Boolean = False
    Public MEL_SignedData As Boolean = False
    Public PROT_SignedData As Boolean = False

    Public CALROZO_Zyklus As Int64
    ''' <summary>
    ''' These scale factors default to 1, so multiplying by them leaves sizes unchanged until a
    ''' different value is assigned.
    ''' </summary>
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

    Public m_PicturePushPop As PushPopListPictures = New PushPopListPictures(256)


    Public Structure StructFieldFontEx
        Public FontNR As Short
        Public Fontsize As Short
        Public FontParameter As Byte
    End Structure

    ''' <summary>
    ''' ArrayList items are Object. Any StructFieldFontEx values stored here are boxed and must be
    ''' cast back with CType or DirectCast. An edited copy has to be written back into its list slot
    ''' for the change to stick.
    ''' </summary>
    Public glbFieldFontList As ArrayList = New ArrayList

    Public Structure FieldStatus
        Public Disabled As Boolean
        Public Activate As Boolean
        Public Invisible As Boolean
        Public Inactive As Boolean
        Public DisabledAndInactive As Boolean
    End Structure

    Public Structure EingabeFeldType
        Public NR As Int32
        Public W As Int32
        Public H As Int32
        Public X As Int32
        Public Y As Int32
        Public Index As Int32
    End Structure

    ''' <summary>
    ''' BildOffset_GR and BildOffset_PV are Byte and so limited to 0–255, while glb_BildOffset_GR
    ''' and glb_BildOffset_PV are Integer. Converting a value such as 300 into these fields with
    ''' CByte throws OverflowException.
    ''' </summary>
    Public Structure ExtData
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

    ''' <summary>
    ''' The enum is backed by Byte, matching PV_Struct.Modus, so converting between them is a plain
    ''' cast. VB does not check that a cast value is defined, so a stored 9 converts without error
    ''' even though only 0–8 are named.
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
    ''' The scalar types are 0–7, 10 and 11, and the array forms are 8, 9 and 12–18. The Byte
    ''' backing matches PV_Struct.VariablenTyp, and undefined values cast without error.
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
    ''' The numbers are not contiguous: 15, 18 and 32 are missing, and Container jumps from 40 to
    ''' 99. Sizing an array by the member count, or assuming every number up to the highest is
    ''' named, gives wrong results.
    ''' </summary>
    Public Enum Feldtypen As Int32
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


    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String
    Public m_appPath As String = ""
    Public glb_ProjekteOrdner As String = ""
    Public visampfad As String = ""
    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""

    Public cScriptCALROZO As SCRIPTHost.CVOK = New SCRIPTHost.CVOK()
    Public cScriptVdf As SCRIPTHost.CVDF = New SCRIPTHost.CVDF()
    Public cScriptDebug As SCRIPTHost.CDEBUG = New SCRIPTHost.CDEBUG()
    Public cScriptVISAMVB As SCRIPTHost.CLannetecVB = New SCRIPTHost.CLannetecVB()
    Public ScriptMeldeBox As frmMeldeBox = New frmMeldeBox()

    Public StatusleisteOnTop As Boolean = True
    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer

    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False

    Public sLocale() As String
    Public RemoteKanal() As iDRANETRA_Type

    Public glbMouseX As Integer
    Public glbMouseY As Integer
    Public glbMouseBL As Integer
    Public glbMouseBR As Integer
    Public glbMouseBM As Integer
    Public glbCursorArt As Integer

    Public glbSystemsteuerwort As Short
    Public glbSystemTimer As Short

    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False

    Public glbMeldeListeFontSize As Single

    ''' <summary>
    ''' Projekt is a structure, so its array and List fields are references that start as Nothing.
    ''' Copying Projekt into a local copies the scalar fields, but the copy and the module field
    ''' share the same arrays and lists.
    ''' </summary>
    Public Structure Projekt_Type
        Public Startbild As Byte
        Public TCPIP_Server As Byte
        Public ISO_TCP_Server As Byte
        Public MODBUS_TCP_Server As Byte
        Public SNMP_Server As Byte
        Public SNMPTrap_Server As Byte
        Public SNMPTrap_Server_Port As Int32
        Public SC_Server As Byte
        Public BACNET_Server As Byte
        Public HTML As Byte
        Public HTML_PID As Int32
        Public Administrationstool As Byte
        Public Administrationstool_PID As Int32
        Public Dircheck As Byte
        Public Dircheck_PID As Int32
        Public SprachUmSchaltung As Byte
        Public Sprache_PV As PVADR
        Public AktuelleSprache As Int32
        Public AnzahlSprachen As Int32
        Public idlePictureNr As Byte
        Public idlePictureTime As Byte
        Public WinMenüSperren As Byte
        Public InfoTexte As Int32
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
        Public AktuellBildnr As Int16
        Public Beginn_MeldestatistikTexte As Int32
        Public Aktualisierungszeit_HTML As Int32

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
        Public Scripte As Int32
        Public PassWort() As String
        Public Systemtakt As Int32
        Public VDFSichern As Byte
        Public PS As Byte
        Public SymboleEntladen As Byte
        Public Rezept_Aktualisieren As Byte
        Public Rezept1() As Byte
        Public Rezept2() As Byte
        Public Rezept3() As Byte
        Public Rezept4() As Int16
        Public Rezept5() As Int16
        Public Rezept6() As String
        Public Rezept7() As Short
        Public Rezept8() As Byte
        Public RezeptOrdner As String

        Public ProtokollNamen() As String
        Public Protok1() As Byte
        Public Protok2() As Byte
        Public Protok3() As Byte
        Public Protok4() As Int16
        Public Protok5() As Int16

        Public Rezeptur_DBConnection As String
        Public DB_Connections As List(Of DBConnection)

        Public GestureConfigurations As List(Of GestureConfiguration)

        Public Aufruf As String
        Public Protok6 As String

        Public sProjektDatum As String
        Public sProjektEditorVersion As String
        Public ProjektEditorVersion As Int32

        Public Protok7() As Int16
        Public Protok8() As Byte

        Public MeldeBits_PV As PVADR
        Public MeldeQuittierung_PV As PVADR
        Public MeldeRückmeldung_PV As PVADR
        Public MeldeSammelMeldung_PV As PVADR
        ''' <summary>
        ''' ModGlobal.PVADR is the same type as the unqualified PVADR used by the other fields; the
        ''' qualifier changes nothing.
        ''' </summary>
        Public MeldeFernSammelquittierung_PV As ModGlobal.PVADR
        Public MeldeSammelVon As Int32
        Public MeldeSammelBis As Int32
        Public MeldeBildMeldung_PV As PVADR
        Public MeldeAkustikMeldung_PV As PVADR
        Public MeldeArchiv As String
        Public MeldeProtoDatei As Byte
        Public MeldeProtoDrucken As Byte
        Public Meldeordner As String
        Public MeldeLanguage As Byte
        Public MeldeDBConnection As String
        Public MeldeVonZeile() As Int32
        Public MeldeBisZeile() As Int32
        Public MeldeVGFarbe() As Color
        Public MeldeHGFarbe() As Color
        Public MeldeBereiche() As String

        Public Systemereignisse_PV As PVADR
        Public SystemTimer_PV As PVADR

        Public VDF_Auffrischen_PV As PVADR

        Public Remanent As Boolean

        Public GlobalSharedMemory As Boolean
        Public FB As Byte

        Public Spracherkennung As Byte
        Public GSM_Empfang As Boolean

        Public Idle_Blocker As Boolean
        Public MenueInActive As Boolean

        ''' <summary>
        ''' Kanal and KanalBackup start as Nothing with no fixed size. KanalBackup = Kanal copies
        ''' the reference, not the data. An independent backup therefore needs Clone or an
        ''' element-by-element copy.
        ''' </summary>
        Public Kanal(,) As Int16
        Public KanalBackup(,) As Int16
        Public RemoteName() As String
        Public RemotePort() As String
        Public RemoteZusatz() As String

        Public Channel_Alias_Names() As String

        ''' <summary>
        ''' Resets only Startbild, ProjektEditorVersion, FB, Spracherkennung, GSM_Empfang and
        ''' Idle_Blocker; every other field, including arrays and lists, keeps its previous value.
        ''' Called on a local copy of Projekt, it changes only that copy.
        ''' </summary>
        Public Sub Initialize()
            Startbild = 0

            ProjektEditorVersion = 0

            FB = 0
            Spracherkennung = 0
            GSM_Empfang = False
            Idle_Blocker = False
        End Sub
    End Structure

    Public Projekt As Projekt_Type


    ''' <summary>
    ''' All fields except ArrayIndex are Int16, limited to −32768 through 32767. PVADR32 has the
    ''' same fields as Int32 plus From_GR and From_PV. Moving a PVADR32 value into a PVADR needs a
    ''' narrowing conversion, which under VB's default integer checks throws OverflowException when
    ''' a value does not fit.
    ''' </summary>
    Public Structure PVADR
        Public GR As Int16
        Public PV As Int16
        Public Offset As Int16
        Public BitAnzahl As Int16
        Public ArrayIndex As Int32
    End Structure

    Public Structure PVADR32
        Public GR As Int32
        Public PV As Int32
        Public Offset As Int32
        Public BitAnzahl As Int32
        Public ArrayIndex As Int32
        Public From_GR As Int32
        Public From_PV As Int32
    End Structure

    ''' <summary>
    ''' GR and PV are Int32 here but Int16 in PVADR, while the value itself is the single Int16
    ''' Wert. Vorgabe, RemanentWert and Reserve are also Int16. GlobalName is Nothing in every
    ''' element until assigned.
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
        Public Wert As Int16
        Public PV As Int32
        Public GR As Int32
        Public RemanentWert As Int16
        Public LastChangeDate As DateTime
        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean
        Public OPC_QUALITY As Int32
        Public OPC_TimeStamp As Int64
        Public ValidOnlineValue As Boolean
        Public GlobalNameChanged As Boolean
    End Structure

    ''' <summary>
    ''' 257 × 257 = 66,049 PV_Struct elements, indexed 0 to 256 in both dimensions and allocated at
    ''' module initialization. VDF(g, p).Wert = x changes the element in place. Copying VDF(g, p)
    ''' into a local and setting .Wert there changes only the copy.
    ''' </summary>
    Public VDF(256, 256) As PV_Struct


    ''' <summary>
    ''' Werte is an array reference. Copying or enqueueing a Schreibauftrag_Type copies the
    ''' structure, but both copies share one Werte array. Refilling the same array for a later entry
    ''' therefore also changes entries already queued.
    ''' </summary>
    Public Structure Schreibauftrag_Type
        Public VDF As PVADR
        Public Werte() As Int16
    End Structure

    Public Structure Kanal_Bearbeitung_Struct
        Public Aktiv As Boolean
        Public GR As Int16
        Public PV As Int16
        Public InBearbeitung As Boolean
        Public actTime As Integer
        Public Auftragzähler As Integer
        Public Intervall As Int16
        Public Modus As Int16
        Public Ereignis As Boolean
        Public AnzahlAufträge As Int16
        Public SchreibaufträgeAktiv As Int16
        Public GuteAufträge As Int64
        Public SchlechteAufträge As Int64
        Public FehlerStehtAn As Boolean
        Public AuftragsListe As Int16
        Public NeustartNötig As Boolean
        Public NeustartNötigFehler As Int16
        Public NeustartNötigBackuptime As Single
        Public SekundenbisNeustart As Integer
        Public Lifesign As Integer
        Public Vkk32B_HL As Boolean

        Public OffsetSchritt As Integer
        Public Startverzögerung As Boolean
        Public VDFKomplettBearbeitenZeit1 As Integer
        Public VDFKomplettBearbeitenZeit2 As Integer
        Public NeustartVerhindern As Boolean
        Public Array_InBearbeitung As Boolean

        Public Erstesmal_Erfolgreich_gelesen As Boolean
        Public Erstesmal_Komplett_Durch As Boolean

        Public DLLName As String
    End Structure

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until ReDim gives it a size; indexing it before
    ''' then throws NullReferenceException.
    ''' </summary>
    Public Kanal_Info() As Kanal_Bearbeitung_Struct
    ''' <summary>
    ''' 256 flags, indexed 0 to 255 and all False at start.
    ''' </summary>
    Public dranetra_DEBUG_Filter(255) As Boolean

    ''' <summary>
    ''' Creates 256 Cvkm references that are all Nothing; each object must be created before its
    ''' slot is used.
    ''' </summary>
    Public Dranetra() As Cvkm = New Cvkm(MaxKanäle) {}
    Public Vkk32B_HL() As Boolean = New Boolean(MaxKanäle) {}
    Public Vkk_DELAY() As Int32 = New Int32(MaxKanäle) {}
    Public Vkk_STARTDELAY() As Int32 = New Int32(MaxKanäle) {}

    Public TCP_Server_AufträgeLesen As Int32
    Public TCP_Server_AufträgeSchreiben As Int32
    Public TCP_Server_AufträgeVerworfen As Int32
    Public ModBusTCP_Server_Aufträge As Int32 = 0

    Public ISO_Server_Aufträge As Int32 = 0

    Public SNMP_Server_Aufträge_Read As Int32 = 0
    Public SNMP_Server_Aufträge_Write As Int32 = 0

    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2

    Public Const KanalKeinAuftragZurück As Integer = 60

    ''' <summary>
    ''' The array is Nothing until sized, and each slot is Nothing until a Queue is created for it.
    ''' Queue(Of T) does no locking itself, so code that reaches one queue from more than one of the
    ''' module's threads must hold a common lock.
    ''' </summary>
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)
    Public BildVDFListe As ArrayList

    ''' <summary>
    ''' Both arrays start as Nothing; after sizing, each slot still needs its own ArrayList.
    ''' </summary>
    Public kAuftraege() As ArrayList
    Public kAuftraegeAll() As ArrayList

    ''' <summary>
    ''' Queue does not enforce MaxDRANETRAMeldungen. The limit holds only where the enqueueing code
    ''' checks the count.
    ''' </summary>
    Public DRANETRAMeldungen As Queue = New Queue
    ''' <summary>
    ''' The limit is a writable field. Lowering it does not remove items already in
    ''' DRANETRAMeldungen, because Queue keeps everything enqueued until dequeued or cleared.
    ''' </summary>
    Public MaxDRANETRAMeldungen As Integer = 4096

    ''' <summary>
    ''' As with DRANETRAMeldungen, MaxDEBUGMeldungen is not enforced by the queue itself.
    ''' </summary>
    Public DEBUGMeldungen As Queue = New Queue
    Public MaxDEBUGMeldungen As Integer = 512

    ''' <summary>
    ''' Two separate references of the same form type, both Nothing until forms are created.
    ''' </summary>
    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug

    ''' <summary>
    ''' Script is an interface reference and is Nothing in every element until a script object is
    ''' assigned. The counters and OnOff are per-element values.
    ''' </summary>
    Public Structure Script_Struct
        Public OnOff As Boolean

        Public Fehlerzähler As Integer
        Public LastFehler As Integer
        Public Script As ScriptingInterfaces.Lannetec.IScript
    End Structure

    Public Scripte() As Script_Struct
    Private m_ScriptIndex As Integer

    Public Structure StructSystemTimer
        Public Counter As Int64
        Public PV As PVADR

        Public isRealTimer As Boolean
        Public Fire_TimeStamp As DateTime
        Public Create_TimeStamp As DateTime

        Public Inverted As Boolean
    End Structure

    ''' <summary>
    ''' ScriptTimer(99) has 100 elements, indexed 0 to 99, each with Counter 0, isRealTimer False
    ''' and DateTime.MinValue time stamps at start.
    ''' </summary>
    Public ScriptTimer(99) As StructSystemTimer

    Public SC_Thread As System.Threading.Thread
    Public SCT_Thread As System.Threading.Thread

    Public Protokoll_Is_Threaded As Boolean = False
    Public Protokoll_Thread As System.Threading.Thread
    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As System.Threading.Thread

    Public WEBREMOTE_READONLY As Boolean = False
    Public MODBUS_READONLY As Boolean = False
    Public S7ISO_READONLY As Boolean = False
    Public CALLARO_TCP_READONLY As Boolean = False

    ''' <summary>
    ''' Every T_n flag except T_1 is paired with an Integer T_n_S, and each Wechsel_ flag has a _S
    ''' Integer. In a declaration such as "Public T_5 As Boolean, T_5_S As Integer", each name takes
    ''' the type written after it.
    ''' </summary>
    Public Structure CALROZO_Timerticks_Struct
        Public Enabled As Boolean
        Public PVAdresse As PVADR

        Public Sekunden As Integer
        Public OldSekunden As Integer

        Public Ticks As Int64

        Public T_1 As Boolean
        Public T_5 As Boolean, T_5_S As Integer
        Public T_10 As Boolean, T_10_S As Integer
        Public T_30 As Boolean, T_30_S As Integer
        Public T_60 As Boolean, T_60_S As Integer
        Public T_300 As Boolean, T_300_S As Integer
        Public T_600 As Boolean, T_600_S As Integer
        Public T_900 As Boolean, T_900_S As Integer
        Public T_1800 As Boolean, T_1800_S As Integer
        Public T_3600 As Boolean, T_3600_S As Integer

        Public Wechsel_Tag As Boolean, Wechsel_Tag_S As Integer
        Public Wechsel_Woche As Boolean, Wechsel_Woche_S As Integer
        Public Wechsel_Monat As Boolean, Wechsel_Monat_S As Integer
        Public Wechsel_Jahr As Boolean, Wechsel_Jahr_S As Integer

        Public BackupDay As Integer
        Public BackupWeek As Integer
        Public BackupMonth As Integer
        Public BackupYear As Integer
    End Structure

    ''' <summary>
    ''' CALROZO_TICK is a module-level structure; update its fields through the field itself, since
    ''' a local copy does not write back.
    ''' </summary>
    Public CALROZO_TICK As CALROZO_Timerticks_Struct

    ''' <summary>
    ''' The numeric bounds and value are Double, each with a String counterpart (sValue, sMaxWert,
    ''' sMinWert). Fertig starts False in stfrmNumerisch.
    ''' </summary>
    Public Structure frmNumerisch_Struct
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

    Public InfoTextHash As Hashtable = New Hashtable
    Public FTextHash As Hashtable = New Hashtable

    Public Structure glbNameObject
        Public Name As String
        Public PV As PVADR
    End Structure

    ''' <summary>
    ''' One field per value type (Int16, Single, Int32, Int64, String, Double). Every instance
    ''' carries all six, and stValue is Nothing until assigned.
    ''' </summary>
    Public Structure glbNameObjectVar
        Public Name As String

        Public iValue As Int16
        Public siValue As Single
        Public diValue As Int32
        Public qdValue As Int64
        Public stValue As String
        Public dbValue As Double
    End Structure

    ''' <summary>
    ''' The four arrays of different element types are each Nothing until assigned. Gelesen is an
    ''' Integer, not a Boolean.
    ''' </summary>
    Public Structure ht_ARRAY_Content_Structure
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
        Public INT64_ARRAY() As Int64
        Public STRING_Array() As String
    End Structure

    Public aName As String
    Private m_Stellen As Integer = 6
    Private m_ServiceText As String

    ''' <summary>
    ''' GR and PV are Int16, matching PVADR rather than the Int32 fields of PV_Struct, so values
    ''' copied from PV_Struct must fit in Int16.
    ''' </summary>
    Public Structure kAuftraege_Struct
        Public GR As Int16
        Public PV As Int16
        Public Timestamp As Int64
        Public Wurdeaufgerufen As Boolean
        Public Erstesmal_zurück As Boolean
        Public EreignisFlag As Boolean
        Public NichtImBild As Boolean
        Public BildInBild As Boolean
    End Structure

    Public Enum Systemereignisse As Int32
        CALROZO_Neustart_abgeschlossen = 0
        Bedienereingabe_erfolgt = 1
        Tasterfeld_wurde_losgelassen = 2
        rechte_Maustaste_wurde_losgelassen = 3
        linke_Maustaste_wurde_losgelassen = 4
        VKK_Störung = 5
        Alle_Kanäle_wurden_bearbeitet = 6
        Rezeptur_wurde_geladen = 7
    End Enum

    Public CALROZOService_Aufträge As Int32

    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Int32 = 29012

    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False

    Private zeit As Int64 = -1

    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer

    ''' <summary>
    ''' NoFeature is 0, which is also the value glbServer_Features holds before any assignment.
    ''' </summary>
    Public Enum Server_Features As Integer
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
    ''' STAThread makes the entry thread a single-threaded apartment, which Windows Forms needs for
    ''' COM-based features such as the clipboard and drag-and-drop. The two End calls run only after
    ''' Main2 returns. With no Try/Finally, an exception from Main2 leaves Main before either runs,
    ''' and one from EndCALLAROService_Server skips EndBacNet_Server.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        Main2()
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub

    ''' <summary>
    ''' This Public Event belongs to the module and is separate from
    ''' AppDomain.CurrentDomain.UnhandledException. The handler below matches the
    ''' UnhandledExceptionEventHandler signature, so it can be attached with AddHandler.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler
    ''' <summary>
    ''' Writes only the exception's message to the console, without a stack trace. DirectCast
    ''' expects args.ExceptionObject to hold an Exception.
    ''' </summary>
    Public Sub MyUnhandledExceptionEventHandler(sender As Object, args As UnhandledExceptionEventArgs)
        Console.WriteLine("MyHandler caught : " + DirectCast(args.ExceptionObject, Exception).Message)
    End Sub

    ''' <summary>
    ''' Every WatchDog instance starts with Enabled and Fired False, all counters 0 and Name Nothing
    ''' until configured.
    ''' </summary>
    Public Structure WatchDog
        Public Zeit As Integer
        Public ActZeit As Integer
        Public BackupSekunden As Integer
        Public Name As String
        Public Enabled As Boolean

        Public Schritt As Int32
        Public Fired As Boolean
    End Structure
    ''' <summary>
    ''' WatchDog is a structure, so WatchDog_GUI, WatchDog_Script and each WatchDog_DRANETRA element hold
    ''' separate values. A copy taken into a local variable must be written back for changes to
    ''' stick.
    ''' </summary>
    Public WatchDog_GUI As WatchDog
    ''' <summary>
    ''' Sized like Dranetra, from MaxKanäle at module initialization (indices 0 to 255). It is not
    ''' resized if MaxKanäle changes afterwards.
    ''' </summary>
    Public WatchDog_DRANETRA() As WatchDog = New WatchDog(MaxKanäle) {}
    Public WatchDog_Script As WatchDog

    Private m_WorkerThread As System.Threading.Thread
    Private m_Zaehler As Integer
    Private m_LetzterText As String = ""

    ''' <summary>
    ''' Holds one picture number together with the three Integer and three String offsets that
    ''' mirror the glb_BildOffset fields, so they travel as a single value.
    ''' </summary>
    Public Structure PicturePushPop_struct
        Public PictureNumber As Integer
        Public Bild_Offset_GR As Integer
        Public Bild_Offset_PV As Integer
        Public Bild_Offset_Array As Integer
        Public Bild_Offset_station As String
        Public Bild_Offset_Datenbereich As String
        Public Bild_Offset_offset As String
    End Structure

    ''' <summary>
    ''' Unlike the structures in this module this is a class, so m_PicturePushPop is one shared
    ''' object reference that every caller sees.
    ''' </summary>
    Public Class PushPopListPictures
        Private m_Max As Integer
        Private m_Liste() As PicturePushPop_struct
        Private m_Zeiger As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal Max As Integer)
        End Sub
    End Class

    Public Sub VDF_Laden_Remanent()

    End Sub

    Public Sub VDF_Laden()

    End Sub

    Public Sub VDF_Speichern()

        ' - Ende Funktion VDF_Speichern  -

    End Sub
End Module
