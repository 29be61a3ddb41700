' Holds the program's process-wide state as shared module fields: flags and settings, fixed-size
' tables, and the structure and enum types that describe variable addresses, project settings,
' channels and fields. Most arrays get their size once, when the module's fields are first
' initialized, from constants and from the starting values of MaxKanäle, MaxSLocale and similar
' numbers. Projekt.Initialize allocates the project's own arrays later, from the values
' MaxGROnline, MaxPV and constMaxChannels hold at the time of the call. CopyINI reads vokwin.ini
' under visampfad and sets the four READONLY flags. VDF_Laden_Remanent walks the VDF table and
' passes each Wert to Lannetec.VDF.SchreibeVDF. PushPopListPictures keeps a bounded
' last-in-first-out history of PicturePushPop_struct entries.
Imports System.Threading
Imports System
Imports System.Runtime
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.FirebirdClient
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports Schnittstellen
Imports ScriptingInterfaces
Imports System.Collections
Imports System.Management
Imports System.Data.Sql


''' <summary>
''' Because this is a Module, every member is shared and reachable from the rest of the program
''' without qualification. All field initializers below run once, when the module is first
''' initialized, not on each access.
''' </summary>
Public Module ModGlobal

    Public glb_Keyboardhook As Boolean = False
    Public pw_GLB As String = "Accessview"
    Public MainThread As Thread
    Public counter_Exec As PerformanceCounter
    Private m_HilfsThread As Thread

    Public glb_LineNR As Integer

#Region "Gruppenbearbeitung"
    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' Starts as an empty rectangle: position 0,0 and zero width and height.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As System.Drawing.Rectangle = New System.Drawing.Rectangle
#End Region

    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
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

    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer

    Public glbScriptName As String = ""
    Public glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
#Region "Tasterverriegelung"
    Public glbTasterEntprellzeit_in_ms As Integer = 100 '10000=10 sek
#End Region

    ''' <summary>
    ''' These are non-generic Hashtables, so keys and values are typed as Object. Keys are matched
    ''' with Equals and GetHashCode, which makes string keys case-sensitive unless the code that
    ''' adds and looks them up normalizes them first.
    ''' </summary>
    Public GlobalName_hashtable As New Collections.Hashtable
    Public GlobalName_hashtable_PV As New Collections.Hashtable
    Public GlobalNameVar_hashtable As New Collections.Hashtable
    Public Bildwechsel As structBildWechsel
    Public DesktopNR As Integer = 1
    Public ht_ARRAY As New Collections.Hashtable


    Public WhiteList As New cWhiteList

    ''' <summary>
    ''' The 255 is an upper bound, so the array has 256 names, indices 0 to 255.
    ''' </summary>
    Public glbGroupNames(255) As String


    Structure structBildWechsel
        Dim ScriptAktiv As Boolean
        Dim StehtAn As Boolean
        Dim Zeitstempel As Long
    End Structure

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
    ''' Holds Date's default value until code assigns it.
    ''' </summary>
    Public lastActivity As Date
    ''' <summary>
    ''' 1024 * 1024 is computed as Integer and then widened to Long, giving 1,048,576. The product
    ''' fits easily within Integer range.
    ''' </summary>
    Public MinFreeSpace As Long = 1024 * 1024
    Public MN2 As Boolean = False


#Region "DRANETRA Einstellungen aus VOKWIN.ini"
    Public RebootMode As Boolean = True
    Public DRANETRA_Error As Boolean = True
#End Region

    Public DBVerbindungenCount As Integer = 0
    Public DBVerbindungenError As String = ""
    Public DB_LOG As Boolean = False
    Public DB_LOG_Error As Boolean = False

    Public DRANETRA_LOG As Boolean = False
    Public DRANETRA_LOG_DATA As Boolean = False
    Public DRANETRA_LOG_PATH As String = ""
    Public DRANETRA_LOG_MODE As Integer = 0 'bit1 = einzeln, bit2=als Block (FE_1 FE_2...)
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
    ''' speichert letzte Gestendaten des Runtime Controls ab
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
    ''' Declares the kernel32 function that sets the minimum (p1) and maximum (p2) working-set size
    ''' for the process handle p0. Its Int32 result is non-zero on success.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal p0 As IntPtr, ByVal p1 As Int32, ByVal p2 As Int32) As Int32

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
    ''' Both separators are computed once, from whatever GetDecimalSeparator returns at module
    ''' initialization. Later changes to that value are not picked up unless these fields are
    ''' assigned again.
    ''' </summary>
    Public strNumberSep As String = CStr(ConvertToNumberSeparator(GetDecimalSeparator()))
    Public strDecimalSep As String = CStr(ConvertToStringValue(GetDecimalSeparator()))

#Region "ComPortFault"
    Public SerComportType As Integer '1=aktiv 2 = passiv 3= offen
#End Region

#Region "Debug"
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
#End Region

#Region "Globale Namen"
    Public Structure glbNameObject
        Public Name As String
        Public PV As PVADR
    End Structure

    Public Structure glbNameObjectVar
        Public Name As String
        Public iValue As Short
        Public siValue As Single
        Public diValue As Integer
        Public qdValue As Long
        Public stValue As String
        Public dbValue As Double
    End Structure

#End Region

#Region "MTP"
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False
#End Region

    Public Effekt_EingabeDialog As Integer = 2

    ''' <summary>
    ''' Each color is fetched once during module initialization and then kept. To change an effect
    ''' color at run time, assign the field itself; calling the helper again does not update it.
    ''' </summary>
    Public Effekt_Farbe_Zahl As System.Drawing.Color = GetNumberEffectColor()
    Public Effekt_Farbe_OK As System.Drawing.Color = GetOkEffectColor()
    Public Effekt_Farbe_CLR As System.Drawing.Color = GetClearEffectColor()
    Public Effekt_Farbe_Umschalt As System.Drawing.Color = GetSwitchEffectColor()
    Public Effekt_Farbe_ESC As System.Drawing.Color = GetEscEffectColor(255, 200, 200)


#Region "VDF Beschreibung"
    'VDF  geändert am 02.02.09
    Public Const MaxGR As Integer = 256
    ''' <summary>
    ''' Array bounds in VB are upper bounds, so a bound of 256 gives 257 slots, 0 to 256. A loop
    ''' written as 0 To MaxPV therefore visits every PV slot of VDF and of Projekt.Kanal.
    ''' </summary>
    Public Const MaxPV As Integer = 256

    'Export Variablen in Dll und Exe

    Public VDF_Ex(6000, 255) As structExVDF
    ''' <summary>
    ''' Carries the same flag, time and value fields as PV_Struct but has no addressing fields.
    ''' VDF_Ex(6000, 255) allocates 6001 × 256 = 1,536,256 of these at module start.
    ''' </summary>
    Structure structExVDF
        Dim GeändertFlag As Boolean
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Wert As Short
        Dim LastChangeDate As DateTime
        Dim Monitoring As Boolean
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
    End Structure



    Public Const MaxBilder As Integer = 9999
    Public Const ScriptAnzahlMax As Integer = 1024
    ''' <summary>
    ''' Unlike MaxGR, this is a variable. VDF_Laden_Remanent, VDF_Laden and Projekt.Initialize all
    ''' read its current value. VDF's first dimension stays fixed at 256, so a value above 256 makes
    ''' VDF_Laden_Remanent index past the end of VDF.
    ''' </summary>
    Public MaxGROnline As Integer = 256
    Public Const MaxKanäleOnline As Integer = 255
    ''' <summary>
    ''' The arrays Dranetra, Vkk32B_HL, Vkk_DELAY, Vkk_STARTDELAY and WatchDog_DRANETRA are sized from this
    ''' value once, when the module is first touched. With 255 they have 256 elements (0 to 255).
    ''' Assigning a new value later does not resize them.
    ''' </summary>
    Public MaxKanäle As Integer = MaxKanäleOnline
    Public Use256Channels As Boolean = False
    ''' <summary>
    ''' Read when Projekt.Initialize runs, so the default of 256 gives Channel_Alias_Names 257
    ''' slots, 0 to 256.
    ''' </summary>
    Public constMaxChannels As Integer = 256
    ''' <summary>
    ''' Nine Integers are declared across this line and the next two, each starting at 0. The _Copy
    ''' and _Copy_BCK sets repeat the base names, and the String triples below follow the same
    ''' pattern. PicturePushPop_struct has one field for each of the six base values.
    ''' </summary>
    Public glb_BildOffset_GR As Integer = 0, glb_BildOffset_PV As Integer = 0, glb_BildOffset_Array As Integer = 0
    Public glb_BildOffset_GR_Copy As Integer = 0, glb_BildOffset_PV_Copy As Integer = 0, glb_BildOffset_Array_Copy As Integer = 0
    Public glb_BildOffset_GR_Copy_BCK As Integer = 0, glb_BildOffset_PV_Copy_BCK As Integer = 0, glb_BildOffset_Array_Copy_BCK As Integer = 0
    Public glb_BildOffset_Station As String = ""
    Public glb_BildOffset_Datenbereich As String = ""
    Public glb_BildOffset_Offset As String = ""
    Public glb_BildOffset_Station_Copy As String = ""
    Public glb_BildOffset_Datenbereich_Copy As String = ""
    Public glb_BildOffset_Offset_Copy As String = ""

#End Region

#Region "Kanäle_Beschreibung"
    Public Const MaxSLocale As Integer = 100
#End Region

#Region "Schreibaufträge"
    Public Const MaxSchreibAufträge As Integer = 8192
#End Region

    Public GlbFormFarbschalterGeändert As Boolean = False
    Public glbWatchDogEnable As Boolean = True

    Public Const extKanalÜberwachung As Boolean = False
    Public FehlerStehtAnVeriegelung As Boolean


#Region "TCP Server"

    Public TCPIPServer As Lannetec_TCPIP_Server
    Public Lannetec_TCPIP_ServerPort As Integer = 1000
    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server
    Public wsServer As WebSocketServer
    Public httpServer As HTTP_Server.HTTPServer

    Public MAX_STORAGE_MEMORY As Integer = 0 '1024 * 1024 * 1024 zu groß für int
    Public CommandLine As String = String.Empty

#End Region

    Public RestartFlag As Boolean = False

#Region "Meldesystem"
    Public MeldesystemPort As String = ""
    Public MeldesystemDateTime As String = ""
#End Region

#Region "Protokollierung"
    Public ProtokollierungPort As String = ""
    Public Protokollierung_MDB_LOG As Boolean = False
    Public ProtokollierungBaudrate As Long = 9600

#End Region

#Region "Logins/User Verwaltung etc/..._()"
    Public SQLNORESET As Boolean = False
    Public LDAP As Boolean = False
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean
#End Region

#Region "Druckspooler"
    Public printer_Hardcopy As String = "kein Printer"
    Public Printer_Linienschreiber As String = "kein Printer"
    Public Printer_ReportFeld As String = "kein Printer"
#End Region

    Private m_DruckWert1 As Integer = 8
    Private m_DruckWert2 As Integer = 4
    Private m_DruckFlag As Boolean

    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Long
    Public glb_OldUsername As String = ""
    Public Trennzeichen As String = ""

    Public glbScriptRuns As Integer
    Public m_AktuellerUser As String

    Public m_FeldNummer As Integer = 0
    Public Const MaxBenutzer As Integer = 128

#Region "CallBack"
    Public CCallback As New CCallBack

#End Region

#Region "CALROZO Main Timer"
    ''' <summary>
    ''' A Windows Forms timer raises Tick only on a thread that runs a message loop. It starts
    ''' disabled with an Interval of 100 ms until code sets Enabled or calls Start.
    ''' </summary>
    Public MainTimer As New System.Windows.Forms.Timer

#End Region
#Region "CALLARO Kernel"
    Public BeendenFlag As Boolean 'erst beim Beenden von CALROZO auf true setzen
    Public ReRun As Boolean

    'setze auf TRUE wenn server.exe beendet sein soll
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

    Public CALROZO_Zyklus As Long

    Public glbNumerischFaktor As Single = 1.0
    Public glbTimelineFaktor As Single = 1.0
    Public glbDateiAuswahlFaktor As Single = 1.0
    Public LinienschreiberMenuFactor As Single = 1.0

    Public EnableMultitouchControls As Boolean = True
    Public ValidGestureConfiguration As Boolean = False

    'setze Aktualisiern=false -> dann werden keine weiteren Felder mehr aufgefrischt
    'Das heißt progammaufruf eines neuen Bildes, schirmabwahl oder rezeptwechsel
    Public m_Aktualisieren As Boolean = True

#End Region

    'globales Bedienschirm-Menü
    Public glbMenüBildWechsel As Integer

#Region "Script"
    Public glbBildIndexAlt As Integer = 0
    Public glbEingabeDialogeSchliessen As Boolean = False

#End Region

    Public fr As frmRuntime
    Public glbfrmMeldungsliste As frmMeldungsliste
    Public frmMeldungslisteBinDran As Boolean = False

    Public glbFieldFontList As New ArrayList

    Public m_Project As String                       'aktuelles Projekt
    Public m_ProjectFile As String                       'aktuelles Projekt
    Public m_ProjectFolder As String
    Public m_appPath As String = ""
    Public glb_ProjekteOrdner As String = ""
    Public visampfad As String = ""


#Region "Script"
    Public m_ScriptStatus As String = ""

    Public m_ScriptError As String = ""
    ''' <summary>
    ''' These script host objects and the message box form are constructed during module
    ''' initialization, not at the point of first use.
    ''' </summary>
    Public cScriptCALROZO As New SCRIPTHost.CVOK
    Public cScriptVdf As New SCRIPTHost.CVDF
    Public cScriptDebug As New SCRIPTHost.CDEBUG
    Public cScriptVISAMVB As New SCRIPTHost.CLannetecVB
    Public ScriptMeldeBox As New frmMeldeBox

#End Region

#Region "StatusLeisteSteuerungen"
    Public StatusleisteOnTop As Boolean = True
    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer
#End Region

    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False

    'Spracheinstellungen und Textoffsets
    Public sLocale() As String

#Region "Kanal"
    ''' <summary>
    ''' Declared without a size, so it stays Nothing until code allocates it.
    ''' </summary>
    Public RemoteKanal() As iDRANETRA_Type

#End Region


#Region "Presetadressen"
    Public glbMouseX As Integer
    Public glbMouseY As Integer
    Public glbMouseBL As Integer
    Public glbMouseBR As Integer
    Public glbMouseBM As Integer
    Public glbCursorArt As Integer
    Public glbSystemsteuerwort As Short
    Public glbSystemTimer As Short

#End Region

    ''' <summary>
    ''' Upper bound 10, giving 11 entries, 0 to 10.
    ''' </summary>
    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False
    Public glbMeldeListeFontSize As Single

    ''' <summary>
    ''' GR, PV, Offset and BitAnzahl are Short here, limited to -32768 to 32767. PVADR32 has the
    ''' same fields as Integer and adds From_GR and From_PV. Converting a PVADR32 with values
    ''' outside the Short range into a PVADR fails.
    ''' </summary>
    Structure PVADR
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim BitAnzahl As Short
        Dim ArrayIndex As Integer
    End Structure
    Structure PVADR32
        Dim GR As Integer
        Dim PV As Integer
        Dim Offset As Integer
        Dim BitAnzahl As Integer
        Dim ArrayIndex As Integer
        Dim From_GR As Integer
        Dim From_PV As Integer
    End Structure
    ''' <summary>
    ''' PushPopListPictures stores and returns these entries, one per history step.
    ''' </summary>
    Structure PicturePushPop_struct
        Dim PictureNumber As Integer
        Dim Bild_Offset_GR As Integer
        Dim Bild_Offset_PV As Integer
        Dim Bild_Offset_Array As Integer
        Dim Bild_Offset_station As String
        Dim Bild_Offset_Datenbereich As String
        Dim Bild_Offset_offset As String
    End Structure


#Region "Systemereignisse"
    Public Enum Systemereignisse
        CALROZO_Neustart_abgeschlossen = 0 'Grund 0
        Bedienereingabe_erfolgt = 1     'Grund Nr = referenz Kommunikations Feld
        Tasterfeld_wurde_losgelassen = 2 'Grund Nr = 0
        rechte_Maustaste_wurde_losgelassen = 3  'Grund über Argument
        linke_Maustaste_wurde_losgelassen = 4   'Grund Nr über Argument
        VKK_Störung = 5          'Grund Nr = 0
        Alle_Kanäle_wurden_bearbeitet = 6 'grund-nr = 0
        Rezeptur_wurde_geladen = 7 'grund-nr = kommunikationsfeld.

    End Enum

#End Region

#Region "Projektverwaltung"

    ''' <summary>
    ''' A Structure, so assigning a Projekt_Type copies its scalar fields. The array and List fields
    ''' are references, though, so a copy shares the same arrays with the original. Those arrays are
    ''' Nothing until Initialize or other code allocates them.
    ''' </summary>
    Structure Projekt_Type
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

        ' Rezepturverwaltung
        Dim Rezept As Byte
        Dim Proto As Byte
        Dim Melde As Byte

        'Hardcopy
        Dim Hardcopy As Byte

        'Systemparameter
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

#Region "InfoFeld"

        Dim Info_Bezeichnung As String
        Dim Info_Firma As String
        Dim Info_Sitz As String
        Dim Info_Name As String
        Dim Info_Datum As String
#End Region


#Region "FeldNr Presets"
        Dim FeldNR_PV As PVADR
#End Region

#Region "Scripteengine"
        Dim Scripte As Integer  '0=keine, bit0= use_lannetec_vb, bit1=use_cscript
#End Region


#Region "Rezeptur"

        Dim PassWort() As String
        Dim Systemtakt As Integer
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
        Dim Rezept7() As Short 'fuer rezept-laenge
        Dim Rezept8() As Byte


        Dim RezeptOrdner As String


#End Region


#Region "Protokollierung"
        Dim ProtokollNamen() As String
        Dim Protok1() As Byte
        Dim Protok2() As Byte
        Dim Protok3() As Byte
        Dim Protok4() As Short
        Dim Protok5() As Short
#End Region
        Dim Rezeptur_DBConnection As String
        Dim DB_Connections As List(Of DBConnection)
        Dim GestureConfigurations As List(Of GestureConfiguration)
        Dim Aufruf As String
        Dim Protok6 As String
        Dim sProjektDatum As String
        Dim sProjektEditorVersion As String
        Dim ProjektEditorVersion As Integer
        Dim Protok7() As Short
        Dim Protok8() As Byte

#Region "Meldeverwaltung"
        Dim MeldeBits_PV As PVADR
        Dim MeldeQuittierung_PV As PVADR
        Dim MeldeRückmeldung_PV As PVADR

        'fernsammel-meldung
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

#End Region

#Region "Systemereignisse"
        'Systemereignisse
        Dim Systemereignisse_PV As PVADR
#End Region

#Region "Systemsteuerung"
        'Systemsteuerung
        Dim SystemTimer_PV As PVADR
#End Region
        Dim VDF_Auffrischen_PV As PVADR
#Region "Globale VDF Projekteinsstellungen"
        'Spiegeln der VDF Werte mit lokalen Struktur, um in HP noch
        'remanent schreiben zu können
        Dim Remanent As Boolean
        Dim GlobalSharedMemory As Boolean
#End Region

#Region "Zusatzsoftware"
        Dim FB As Byte
        Dim Spracherkennung As Byte
#End Region

        Dim GSM_Empfang As Boolean

        Dim Idle_Blocker As Boolean
        Dim MenueInActive As Boolean

#Region "KanalTypen"
        Dim Kanal(,) As Short			' ab V4.48 so für 2 Dimensional vereinheitlich
        Dim KanalBackup(,) As Short		' Aktuelle Kanalzuweisung wird in Backup gepuffert
#End Region

#Region "RemoteAdressen"
        Dim RemoteName() As String                        'Name@Port| RemoteName@Port@Feldtexte@Kanaladressen|
        Dim RemotePort() As String
        Dim RemoteZusatz() As String
        Dim Channel_Alias_Names() As String
#End Region

        ''' <summary>
        ''' Allocates the array fields to fixed sizes and then calls BeendeOnLineStatusFenster. Call
        ''' it before any code indexes these arrays.
        ''' </summary>
        Public Sub Initialize()

            ' An empty array rather than Nothing, so reading ProtokollNamen.Length returns 0
            ' instead of throwing.
            ProtokollNamen = New String() {}

            ' ReDim without Preserve creates new arrays filled with zeros and discards any earlier
            ' contents. Calling Initialize a second time therefore clears the channel assignments
            ' and the backup. With MaxGROnline = 256 and MaxPV = 256, each array is 257 × 257.
            ReDim Kanal(MaxGROnline, MaxPV)			' Globale Kanalzuweisung fuer alle Gruppen
            ReDim KanalBackup(MaxGROnline, MaxPV)	' Backup
            ' Each of the five alarm arrays gets 257 slots, 0 to 256. The color arrays start as
            ' Color.Empty.
            ReDim MeldeVonZeile(256)
            ReDim MeldeBisZeile(256)
            ReDim MeldeVGFarbe(256)
            ReDim MeldeHGFarbe(256)
            ReDim MeldeBereiche(256)

            ' All three remote arrays take RemoteKanalMax as their upper bound, so valid indices
            ' run from 0 to RemoteKanalMax.
            ReDim RemoteName(RemoteKanalMax)
            ReDim RemotePort(RemoteKanalMax)
            ReDim RemoteZusatz(RemoteKanalMax)

#If _MYTYPE <> "Win32" Then
            ReDim PassWort(3)
#End If
            ReDim Channel_Alias_Names(constMaxChannels)

            BeendeOnLineStatusFenster()

        End Sub

    End Structure

    ''' <summary>
    ''' Because Projekt is a module field, Projekt.Initialize() changes the field in place. Calling
    ''' Initialize on a local copy would change only that copy.
    ''' </summary>
    Public Projekt As Projekt_Type

#End Region


    ''' <summary>
    ''' Fixed bounds give 257 × 257 = 66,049 structures, independent of later values of MaxGROnline
    ''' or MaxPV. Indexing is VDF(group, PV).
    ''' </summary>
    Public VDF(256, 256) As PV_Struct

    ''' <summary>
    ''' GR and PV are Integer here, while PVADR uses Short, so copying from this structure into a
    ''' PVADR narrows the values. Wert and RemanentWert are Short.
    ''' </summary>
    Structure PV_Struct
        Public GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte


        Dim StationsNR As Byte
        Dim DatenBereich As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim Modus As Byte 'zyklisch/ereignis/auftrag/table...
        Dim Intervall As Byte ' zu welchen vielfachen von 100 ms die Dranetra aufgerufen werden soll!
        Dim Vorgabe As Short 'wert nach dem Einschalten
        Dim GeändertFlag As Boolean ' zum erstenmal false / zyklisch true
        Dim SchreibenFlag As Boolean
        Dim SchreibenZeitstempel As Long
        Dim Reserve As Short
        Dim Wert As Short       'wert selbst
        Dim PV As Integer
        Dim GR As Integer
        Dim RemanentWert As Short 'remenanter wert
        Dim LastChangeDate As DateTime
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

    'geändert am 02.02.05
    Structure Kanal_Bearbeitung_Struct
        Dim Aktiv As Boolean 'sperre...oder allenfalls als vorgabe merken...
        Dim GR As Short
        Dim PV As Short
        Dim InBearbeitung As Boolean
        Dim actTime As Integer
        Dim Auftragzähler As Integer
        Dim Intervall As Short ' zu welchen vielfachen von 100 ms die Dranetra aufgerufen werden soll!
        Dim Modus As Short 'zyklisch/ereignis/auftrag/table...

        Dim Ereignis As Boolean
        Dim AnzahlAufträge As Short
        Dim SchreibaufträgeAktiv As Short 'anzahl schreibaufträge
        Dim GuteAufträge As Long
        Dim SchlechteAufträge As Long
        Dim FehlerStehtAn As Boolean
        Dim AuftragsListe As Short

        Dim NeustartNötig As Boolean
        Dim NeustartNötigFehler As Short
        Dim NeustartNötigBackuptime As Single 'als Single
        Dim SekundenbisNeustart As Integer 'Sekunden bisNeustart
        Dim Lifesign As Integer
        Dim Vkk32B_HL As Boolean

        Dim OffsetSchritt As Integer

        Dim Startverzögerung As Boolean


        'for DRANETRA_Server
        Dim VDFKomplettBearbeitenZeit1 As Integer
        Dim VDFKomplettBearbeitenZeit2 As Integer
        Dim NeustartVerhindern As Boolean

        Dim Array_InBearbeitung As Boolean

        Dim Erstesmal_Erfolgreich_gelesen As Boolean
        Dim Erstesmal_Komplett_Durch As Boolean

        Dim DLLName As String

    End Structure

    ''' <summary>
    ''' Like Schreibauftrag, kAuftraege and kAuftraegeAll below, this array stays Nothing until code
    ''' allocates it.
    ''' </summary>
    Public Kanal_Info() As Kanal_Bearbeitung_Struct
    ''' <summary>
    ''' 256 flags, one per channel index from 0 to 255.
    ''' </summary>
    Public dranetra_DEBUG_Filter(255) As Boolean
    Public Dranetra() As Cvkm = New Cvkm(MaxKanäle) {}

    Public Vkk32B_HL() As Boolean = New Boolean(MaxKanäle) {}
    Public Vkk_DELAY() As Integer = New Integer(MaxKanäle) {}
    Public Vkk_STARTDELAY() As Integer = New Integer(MaxKanäle) {}

    Public TCP_Server_AufträgeLesen As Integer
    Public TCP_Server_AufträgeSchreiben As Integer
    Public TCP_Server_AufträgeVerworfen As Integer
    Public ModBusTCP_Server_Aufträge As Integer = 0
    Public ISO_Server_Aufträge As Integer = 0
    Public SNMP_Server_Aufträge_Read As Integer = 0
    Public SNMP_Server_Aufträge_Write As Integer = 0

    ''' <summary>
    ''' A Const without an As clause takes its type from the literal, so all three constants are
    ''' Integer.
    ''' </summary>
    Public Const NeustartNötigFehlerZeit = 30 '30s keine neuzustellung aufträge erfolgreich
    Public Const NeustartNötigFehlerAnzahl = 2
    Public Const KanalKeinAuftragZurück = 60 's => blockiert kanal für kein auftrag back


    Structure Schreibauftrag_Type
        Dim VDF As PVADR
        Dim Werte() As Short
    End Structure
    ''' <summary>
    ''' Holds one generic Queue per slot once the array is allocated. Each slot is Nothing until a
    ''' Queue is assigned to it.
    ''' </summary>
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)

    Public BildVDFListe As ArrayList
    Public kAuftraege() As ArrayList
    Public kAuftraegeAll() As ArrayList

    Structure kAuftraege_Struct
        Dim GR As Short
        Dim PV As Short
        Dim Timestamp As Long
        Dim Wurdeaufgerufen As Boolean
        Dim Erstesmal_zurück As Boolean
        Dim EreignisFlag As Boolean
        Dim NichtImBild As Boolean
        Dim BildInBild As Boolean
    End Structure

    ''' <summary>
    ''' The non-generic Queue has no limit of its own. MaxDRANETRAMeldungen is a separate number that is
    ''' not applied by the queue itself.
    ''' </summary>
    Public DRANETRAMeldungen As New Queue
    Public MaxDRANETRAMeldungen As Integer = 4096
    ''' <summary>
    ''' Works the same way as DRANETRAMeldungen: MaxDEBUGMeldungen caps the queue only if the code
    ''' that enqueues checks it.
    ''' </summary>
    Public DEBUGMeldungen As New Queue
    Public MaxDEBUGMeldungen As Integer = 512
    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug


#Region "Script Struct"
    Structure Script_Struct
        Dim OnOff As Boolean
        Dim Fehlerzähler As Integer
        Dim LastFehler As Integer
        Dim Script As ScriptingInterfaces.Lannetec.IScript
    End Structure

    Public Scripte() As Script_Struct
    Private m_ScriptIndex As Integer
#End Region

#Region "Bild_Timer_Steuerung"
    Public Structure StructSystemTimer
        Dim Counter As Long
        Dim PV As ModGlobal.PVADR
        Dim isRealTimer As Boolean
        Dim Fire_TimeStamp As DateTime
        Dim Create_TimeStamp As DateTime
        Dim Inverted As Boolean
    End Structure
    ''' <summary>
    ''' MaxSLocale - 1 = 99 as the upper bound gives 100 timers, 0 to 99.
    ''' </summary>
    Public ScriptTimer(MaxSLocale - 1) As StructSystemTimer
#End Region

    Public SC_Thread As Thread
    Public SCT_Thread As Thread
    Public Protokoll_Is_Threaded As Boolean = False
    Public Protokoll_Thread As Thread
    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As Thread

    Public WEBREMOTE_READONLY As Boolean = False
    Public MODBUS_READONLY As Boolean = False
    Public S7ISO_READONLY As Boolean = False
    Public CALLARO_TCP_READONLY As Boolean = False

#Region "CALROZO_TICKS"
    Public CALROZO_TICK As CALROZO_Timerticks_Struct
    ''' <summary>
    ''' Each T_ flag has a matching _S Integer. The four Wechsel_ flags have their own _S values and
    ''' are paired with the Backup day, week, month and year fields.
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
#End Region
#Region "Numerische Tastatur visual"
    Structure frmNumerisch_Struct
        Dim Fertig As Boolean
        Dim value As Double
        Dim sValue As String
        Dim MaxWert As Double
        Dim MinWert As Double
        Dim sMaxWert As String
        Dim sMinWert As String   'Kommastellen
        Dim Typ As Integer       '0-Eingabebereich bitregister
        Dim Komma As Integer
    End Structure
#End Region

    Public stfrmNumerisch As frmNumerisch_Struct


#Region "Infotext"

    Public InfoTextHash As New Collections.Hashtable              ' zum Infohashtable
    Public FTextHash As New Collections.Hashtable                 ' zum Feldtext hashtable

    Public aName As String

    Private m_InfotextWert As Integer = 6
    Private m_InfotextName As String = ""

#End Region

    Public CALROZOService_Aufträge As Integer
    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Integer = 29012


#Region "Shutdown Verwaltung"
    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False
    Private m_ShutdownZeit As Long = -1
#End Region

    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer
    Public glbServer_Features As Server_Features


    ''' <summary>
    ''' The values run from 0 to 16 without gaps. Server_On_Off takes this enum, but
    ''' GetServerRunning takes an Integer, so callers of the latter pass CInt of a member.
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

    Public glbServer_Features_ON_OFF As Boolean


    Public Event UnhandledException As UnhandledExceptionEventHandler


#Region "Watchdog"
    Public Structure WatchDog
        Dim Zeit As Integer
        Dim ActZeit As Integer
        Dim BackupSekunden As Integer
        Dim Name As String
        Dim Enabled As Boolean
        Dim Schritt As Integer
        Dim Fired As Boolean
    End Structure
    Public WatchDog_GUI As WatchDog
    ''' <summary>
    ''' Same sizing as Dranetra: one watchdog per channel index 0 to MaxKanäle, fixed at module start.
    ''' </summary>
    Public WatchDog_DRANETRA() As WatchDog = New WatchDog(MaxKanäle) {}
    Public WatchDog_Script As WatchDog
    Private m_WatchDogThread As Thread
    Private m_WatchDogZaehler As Integer
#End Region

    ''' <summary>
    ''' Capacity 256 makes the internal list 257 slots long, so the history holds up to 257 entries.
    ''' Any push beyond that is dropped.
    ''' </summary>
    Public m_PicturePushPop As New PushPopListPictures(256)
    Private m_PushPopName As String = ""

    ''' <summary>
    ''' The signature matches UnhandledExceptionEventHandler, so this method can be attached with
    ''' AddHandler to AppDomain.CurrentDomain.UnhandledException or to the module's
    ''' UnhandledException event.
    ''' </summary>
    Public Sub MyUnhandledExceptionEventHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
    End Sub

#Region "VDF Laden Speichern"

    ''' <summary>
    ''' Walks every VDF slot with GR from 0 to MaxGROnline and PV from 0 to MaxPV, and hands each
    ''' slot's Wert to Lannetec.VDF.SchreibeVDF. It writes only when Projekt.Remanent is True and
    ''' Projekt.GlobalSharedMemory is False; otherwise the loops run without writing anything.
    ''' </summary>
    Public Sub VDF_Laden_Remanent()
        Dim GR, PV, lWert As Integer


        For GR = 0 To MaxGROnline
            For PV = 0 To MaxPV
                With VDF(GR, PV)
                    ' The condition does not depend on GR or PV, so for any one call either every
                    ' slot is written or none is. And evaluates both operands.
                    If Projekt.Remanent = True And Projekt.GlobalSharedMemory = False Then

                        ' Widening the Short Wert to Integer keeps its sign, so -5 is passed as
                        ' -5.
                        lWert = .Wert
                        Lannetec.VDF.SchreibeVDF(GR, PV, lWert, 0, 1)

                    End If
                End With
            Next PV
        Next GR

    End Sub


    ''' <summary>
    ''' Looks for VDF.RLD in the recipe folder under the project folder. If the file exists, it
    ''' opens it and steps through MaxGROnline + 1 lines, which is 257 with the default value. If
    ''' the file is missing, nothing happens.
    ''' </summary>
    Public Sub VDF_Laden()
        Dim sr As StreamReader = Nothing
        Dim Filename As String
        Dim I As Integer


        Try

            ' With m_ProjectFolder "Proj" and RezeptOrdner "Rez" this gives Proj\Rez\VDF.RLD. If
            ' RezeptOrdner is Nothing, concatenation treats it as "", giving Proj\\VDF.RLD.
            Filename = m_ProjectFolder & "\" & Projekt.RezeptOrdner & "\VDF.RLD"

            If IO.File.Exists(Filename) Then
                ' counter_Exec must already hold a PerformanceCounter. If it is Nothing, the
                ' NullReferenceException goes to the empty Catch and no lines are read.
                Trace.WriteLine(GetTimeAndTick() & " VDF_Laden " & counter_Exec.NextValue & " Start")

                sr = File.OpenText(Filename)

                ' Once the end of the file is reached, ReadLine returns Nothing instead of
                ' throwing, so a file shorter than the loop count still finishes the loop
                ' normally.
                For I = 0 To MaxGROnline
                    Call sr.ReadLine()
                Next
                Trace.WriteLine(GetTimeAndTick() & " VDF_Laden " & counter_Exec.NextValue & " End")
            End If


        Catch

        Finally
            ' sr is Nothing when the file does not exist or opening it failed. Otherwise it is
            ' closed here, even after an exception.
            If Not (sr Is Nothing) Then
                sr.Close()
            End If
        End Try

    End Sub


    Public Sub VDF_Speichern()

    End Sub

#End Region

    ''' <summary>
    ''' Scans vokwin.ini under visampfad line by line as key=value pairs. It then reads four
    ''' READONLY keys from the BedienPanel section through IniFiles and sets the matching flags.
    ''' </summary>
    Public Sub CopyINI()

        Dim f As System.IO.File
        Dim sr As System.IO.StreamReader
        Dim l As String
        Dim m_Ini_Server As New IniFiles(visampfad & "\vokwin.ini")

        If 1 = 1 Then
            m_Ini_Server = New IniFiles(visampfad & "\vokwin.ini")
            ' f is never assigned, but File.OpenText is Shared, so calling it through the variable
            ' works and does not need an instance.
            sr = f.OpenText(visampfad & "\vokwin.ini")


            ' The first line only decides whether the loop starts; the loop body reads the next
            ' line right away. VB treats Nothing as equal to "", so both the end of the file and
            ' the first empty line stop the scan.
            l = sr.ReadLine()
            Do While (l <> "")
                l = sr.ReadLine()

                If (l <> "") Then
                    Dim key As String
                    Dim wert As String
                    Dim sPos As Integer
                    sPos = l.IndexOf("=")
                    ' A missing "=" gives -1, and "=" at position 0 or 1 gives 0 or 1. Each of
                    ' these exits the whole loop, not just the current line, so no lines after it
                    ' are examined.
                    If sPos < 2 Then
                        Exit Do
                    End If
                    key = l.Substring(0, sPos)
                    ' For "ABC=5", sPos is 3 and the trimmed length is 5, so the value length is 5
                    ' - 3 - 1 = 1 and wert is "5". Trailing spaces are left out because of Trim.
                    ' Leading spaces shorten the value from the right, and enough of them make the
                    ' length negative, so Substring throws. That exception is not caught in this
                    ' method.
                    wert = l.Substring(sPos + 1, l.Trim.Length - sPos - 1)
                    If key <> "" And wert <> "" Then
                        If m_Ini_Server.GetString("BedienPanel", key, "") <> wert Then
                        End If
                    End If
                End If
            Loop
            sr.Close()
        End If

        'und laden


        CALLARO_TCP_READONLY = Val(m_Ini_Server.GetString("BedienPanel", "CALLARO_TCP_READONLY", "0"))
        ' Val turns the stored text into a Double, and assigning it to a Boolean makes any
        ' non-zero value True. "1" or "2" give True. A missing key falls back to "0", and text
        ' like "yes" evaluates to 0, so both give False. The same rule applies to the
        ' CALLARO_TCP_READONLY line above.
        S7ISO_READONLY = Val(m_Ini_Server.GetString("BedienPanel", "S7ISO_READONLY", "0"))
        MODBUS_READONLY = Val(m_Ini_Server.GetString("BedienPanel", "MODBUS_READONLY", "0"))
        WEBREMOTE_READONLY = Val(m_Ini_Server.GetString("BedienPanel", "WEBREMOTE_READONLY", "0"))

    End Sub


    Public Sub LoadVDF_Setup()


    End Sub

    Public Sub UpdateVDF_Setup(Optional ByVal sGR As Integer = -1, Optional ByVal sPV As Integer = -1)

    End Sub

    Public Sub UpdateAuftrag(GR As Integer, PV As Integer)

    End Sub

    Public Sub ClearAuftrag(GR As Integer, PV As Integer)


    End Sub

    Public Sub _DBG(Instring As String)


    End Sub

#Region "BACNET_SERVER"
    Public Sub NewBacNet_Server()


    End Sub

    Public Sub EndBacNet_Server()

    End Sub

#End Region

#Region "CALLARO_SERVICE_SERVER"
    Public Sub NewCALLAROService_Server()

    End Sub
    Public Sub EndCALLAROService_Server()

    End Sub
#End Region

    ''' <summary>
    ''' STAThread puts the main thread in a single-threaded COM apartment, which Windows Forms
    ''' needs. Main2 runs first, followed by EndCALLAROService_Server and then EndBacNet_Server.
    ''' </summary>
    <STAThread()> Public Sub Main()

        Main2()

        EndCALLAROService_Server()

        EndBacNet_Server()

    End Sub

    Public Sub Main2()

    End Sub


    Public Sub MainEnde()

    End Sub


    Public Sub Server_On_Off(ByVal serverNR As Server_Features, ByVal AnAus As Boolean)


    End Sub


    ''' <summary>
    ''' The result is set to 0 and never changed, so this returns 0 for every ServerNR.
    ''' </summary>
    Public Function GetServerRunning(ByVal ServerNR As Integer) As Integer
        GetServerRunning = 0

        Select Case ServerNR
            Case 0



        End Select

    End Function


#Region "Feld Strukturen"

    Public Structure EingabeFeldType
        Dim NR As Integer
        Dim W As Integer
        Dim H As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' The Byte fields, including BildOffset_GR and BildOffset_PV, hold only 0 to 255. The
    ''' glb_BildOffset_ fields are Integer, so copying them into these narrows the values.
    ''' </summary>
    Public Structure ExtData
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
    ''' Every member has an explicit value, so reordering the members does not change their numbers.
    ''' Values 15, 18, 32 and 41 to 98 are not used.
    ''' </summary>
    Public Enum Feldtypen As Integer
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

    Public Structure FieldStatus
        Dim Disabled As Boolean
        Dim Activate As Boolean
        Dim Invisible As Boolean
        Dim Inactive As Boolean
        Dim DisabledAndInactive As Boolean
    End Structure

    Public Structure StructFieldFontEx
        Dim FontNR As Short
        Dim Fontsize As Short
        Dim FontParameter As Byte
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

#End Region

#Region "VDF Typen"

    ''' <summary>
    ''' The underlying type is Byte, so values range from 0 to 255. Members run from 0 to 8 without
    ''' gaps.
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
    ''' Also Byte-based. Codes 0 to 7 are single types and 8 to 18 are array types, each with an
    ''' explicit value.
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

#End Region

#Region "Array Bearbeitung"

    Public Structure ht_ARRAY_Content_Structure
        Dim GR As Integer
        Dim PV As Integer
        Dim Anzahl As Integer
        Dim Offset As Integer
        Dim Gelesen As Integer
        Dim InBearbeitung As Boolean
        Dim Timestamp As DateTime
        Dim Vartyp As Integer
        Dim INT_ARRAY() As Integer
        Dim DOUBLE_ARRAY() As Double
        Dim INT64_ARRAY() As Long
        Dim STRING_Array() As String
    End Structure

#End Region

#Region "Bildwechsel Historie"

    ''' <summary>
    ''' A fixed-capacity, last-in-first-out stack. m_Anzahl is both the number of stored entries and
    ''' the index of the next free slot.
    ''' </summary>
    Public Class PushPopListPictures
        Private m_Anzahl As Integer
        Private m_Liste() As PicturePushPop_struct
        Private m_Max As Integer

        ''' <summary>
        ''' ReDim m_Liste(0) gives one slot, so an instance created this way holds a single entry.
        ''' </summary>
        Public Sub New()
            m_Anzahl = 0
            m_Max = 0
            ReDim m_Liste(0)
        End Sub

        ''' <summary>
        ''' Max is an upper bound, so the list has Max + 1 slots. New PushPopListPictures(256) holds
        ''' 257 entries.
        ''' </summary>
        Public Sub New(ByVal Max As Integer)
            m_Anzahl = 0
            m_Max = Max
            ReDim m_Liste(Max)
        End Sub

        Public Function Count() As Integer
            Return m_Anzahl
        End Function

        ''' <summary>
        ''' Takes the newest entry by lowering the count first and then reading that slot. The slot
        ''' is not cleared.
        ''' </summary>
        Public Function Pop() As PicturePushPop_struct
            If m_Anzahl > 0 Then
                m_Anzahl -= 1
                Return m_Liste(m_Anzahl)
            End If
            ' With an empty stack, the result is a default struct: numbers are 0 and strings are
            ' Nothing. Callers cannot tell this apart from a stored entry that has the same
            ' values, except by checking Count first.
            Return New PicturePushPop_struct
        End Function

        Public Sub Push(ByVal m_i As PicturePushPop_struct)
            ' The push succeeds while the count is at or below the upper bound. With 257 slots,
            ' the push that raises the count from 256 to 257 still fits. The next one is dropped
            ' silently, without an error or return value.
            If m_Anzahl <= m_Liste.GetUpperBound(0) Then
                m_Liste(m_Anzahl) = m_i
                m_Anzahl += 1
            End If
        End Sub
    End Class

#End Region


End Module
