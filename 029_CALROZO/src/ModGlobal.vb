' Holds the application's shared state as one module whose members are all shared, so every form,
' timer and thread reads and writes the same copies directly. That state includes the
' process-variable table addressed by group and variable number, per-channel arrays and job lists,
' queues for write jobs and debug messages, server handles, timers, watchdogs, project
' configuration and display flags. Fixed arrays take their bounds from constants, and from
' MaxKanäle as it stands when the module initializes, so any group, variable or channel index must
' stay inside those bounds. Main is the entry point: it validates the license through the provider
' bound to this module, runs Main2, and then stops the service server and the BacNet server in
' that order. No code here synchronizes access to the shared fields.
Imports VB = Microsoft.VisualBasic
Imports System, System.IO, System.Threading, System.Collections, System.Data, System.Data.SqlClient
Imports Schnittstellen, Schnittstellen.DB
Imports System.Net, System.Net.Sockets
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports SCRIPTHOST
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Management
Imports System.Diagnostics
Imports OPC_Interfaces
Imports System.Reflection

''' <summary>
''' LicenseManager.Validate in Main reads this attribute to find the provider class; if that
''' provider refuses the type, Validate throws LicenseException and Main stops before Main2 is
''' reached.
''' </summary>
<LicenseProvider(GetType(myLicenseProvider))> _
Public Module ModGlobal

    ''' <summary>
    ''' Win32 import that only code inside this module can call. When both sizes are -1, Windows
    ''' trims as many pages as it can from the process working set; this does not free any managed
    ''' objects.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    ''' <summary>
    ''' Pairs a name with an address in the 16-bit PVADR form, so a group or variable number above
    ''' 32767 cannot be stored in it.
    ''' </summary>
    Public Structure glbNameObject
        Dim Name As String
        Dim PV As PVADR
    End Structure

    ''' <summary>
    ''' These are untyped Hashtables, so entries come back as Object and need a cast. Hashtable
    ''' supports many readers alongside one writer, but two threads writing at the same time need a
    ''' SyncLock.
    ''' </summary>
    Public GlobalName_hashtable As Hashtable = New Hashtable()
    Public GlobalName_hashtable_PV As Hashtable = New Hashtable()
    Public GlobalNameVar_hashtable As Hashtable = New Hashtable()

    ''' <summary>
    ''' Has one field for each of several scalar types (16-bit, Single, 32-bit, 64-bit, String,
    ''' Double), so one structure can carry a named value of any of these types.
    ''' </summary>
    Public Structure glbNameObjectVar
        Dim Name As String
        Dim iValue As Int16
        Dim siValue As Single
        Dim diValue As Int32
        Dim qdValue As Int64
        Dim stValue As String
        Dim dbValue As Double
    End Structure

    Public counter_Exec As PerformanceCounter

    Private InitThread As Thread

    Public glb_LineNR As Integer

    Public GLB_GroupFieldsSimple As Boolean
    Public GLB_GroupFieldsSimpleRect As Rectangle = New Rectangle()

    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False

    ''' <summary>
    ''' All four start at -1. A width or height of -1 is not a usable window size, so these values
    ''' are distinct from any geometry stored later.
    ''' </summary>
    Public glb_VKKStatusFenster_X As Integer = -1
    Public glb_VKKStatusFenster_Y As Integer = -1
    Public glb_VKKStatusFenster_W As Integer = -1
    Public glb_VKKStatusFenster_H As Integer = -1

    Public GLB_IdleBlocker As Boolean = False

    Public ProductName As String = "CALROZO"

    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer

    Public glbScriptName As String = ""
    Public glbFBName As String = ""

    Public glbScrXWriteFlag As Boolean = False
    Public glbTasterEntprellzeit_in_ms As Integer = 150

    ''' <summary>
    ''' This is a value-type field. Copying Bildwechsel into a local gives an independent copy, so a
    ''' change only lasts if it is written through ModGlobal.Bildwechsel.Field.
    ''' </summary>
    Public Bildwechsel As structBildWechsel

    Public DesktopNR As Integer = 1

    ''' <summary>
    ''' Untyped Hashtable; the ht_ARRAY_Content_Structure declared below is a structure, so an entry
    ''' stored here is boxed, and reading it back yields a copy.
    ''' </summary>
    Public ht_ARRAY As Hashtable = New Hashtable()
    Public WhiteList As cWhiteList = New cWhiteList()

#Region "Typdefinitionen"

    ' Schnittstelle HardwareKonfiguration
    Public Structure PVADR32
        ''' <summary>
        ''' 32-bit address form. Converting it to PVADR drops From_GR and From_PV and narrows GR,
        ''' PV, Offset and BitAnzahl to Short. Under VB's default overflow checking, a value outside
        ''' -32768..32767 then throws OverflowException.
        ''' </summary>
        Public GR As Integer            ' Hauptgruppe
        Public PV As Integer            ' Prozessvariable
        Public Offset As Integer        ' Offset (nur Array-Zugriff)
        Public BitAnzahl As Integer     ' Länge der Prozessvariable in Bit

        Public ArrayIndex As Integer    ' Array-Index auf HashTAble ...
        Public From_GR As Integer
        Public From_PV As Integer

    End Structure

    ''' <summary>
    ''' 16-bit address form used by most structures in this module. ArrayIndex stays Integer here,
    ''' so only the four address parts are limited to the Short range.
    ''' </summary>
    Public Structure PVADR
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public BitAnzahl As Short
        Public ArrayIndex As Integer
    End Structure

    ''' <summary>
    ''' One entry of the VDF table. VariablenTyp and Modus are Byte, the same base type as the
    ''' VDF_VarTypen and VDF_Modus enums, so converting between them loses nothing. Wert and
    ''' RemanentWert each hold a single Short. GR and PV are Integer here, unlike the Short fields
    ''' in PVADR.
    ''' </summary>
    Public Structure PV_Struct
        Public GlobalName As String
        Public VariablenTyp As Byte
        Public Kopplung As Byte
        Public StationsNR As Byte
        Public DatenBereich As Short
        Public Offset As Short
        Public Anzahl As Short
        Public Modus As Byte
        Public Intervall As Byte
        Public Vorgabe As Short
        Public GeändertFlag As Boolean
        Public SchreibenFlag As Boolean
        Public SchreibenZeitstempel As Long
        Public Reserve As Short
        Public Wert As Short
        Public PV As Integer
        Public GR As Integer
        Public RemanentWert As Short
        Public LastChangeDate As Date
        Public Monitoring As Boolean
        Public ScriptMonitoringRead As Boolean
        Public ScriptMonitoringWrite As Boolean
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean
        Public OPC_QUALITY As Integer
        Public OPC_TimeStamp As Long
        Public ValidOnlineValue As Boolean
        Public GlobalNameChanged As Boolean
    End Structure

    Public Structure ExtData

        ' Alle relevanten Daten eines Schreibauftrags
        Public LayerNR As Byte
        Public Rounded As Byte
        Public Effect As Byte

        ''' <summary>
        ''' statusGr, statusPV and statusOffset are Byte, so each part of a status address ranges
        ''' only from 0 to 255, which is narrower than the Short parts of PVADR. statusBitanzahl is
        ''' Short.
        ''' </summary>
        Public statusGr As Byte
        Public statusPV As Byte
        Public statusOffset As Byte
        Public statusBitanzahl As Short
        Public Bildoffsetverwenden As Short
        ''' <summary>
        ''' Byte fields. Copying glb_BildOffset_GR or glb_BildOffset_PV (Integer) into them with
        ''' CByte throws OverflowException for any value outside 0..255. BildOffset_Array is Integer
        ''' and has no such limit.
        ''' </summary>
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

    Public Structure FieldStatus
        Public Disabled As Boolean
        Public Activate As Boolean
        Public Invisible As Boolean
        Public Inactive As Boolean
        Public DisabledAndInactive As Boolean
    End Structure

    Public Structure StructFieldFontEx
        Public FontNR As Short
        Public Fontsize As Short
        Public FontParameter As Byte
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
    ''' VB array bounds are inclusive. VDF(MaxGR, MaxPV) therefore has indices 0..256 in each
    ''' dimension, while glbGroupNames(MaxGR - 1) has 256 entries, 0..255. A group number of 256 is
    ''' valid for VDF but not for glbGroupNames.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256

    ' Script-Anzahl definieren
    Public Const ScriptAnzahlMax As Integer = 5

    Public Const MaxGROnline As Integer = 8
    Public Const MaxKanäleOnline As Integer = 2

    ''' <summary>
    ''' ScriptTimer is declared with MaxSLocale - 1, giving 100 timers with indices 0..99.
    ''' </summary>
    Public Const MaxSLocale As Integer = 100

    ' Gesamtanzahl aller Prozessvariablen
    Public VDF_Ex(6000, 255) As structExVDF

    ''' <summary>
    ''' 257 × 257 = 66,049 structures, all allocated when the module initializes. No element is ever
    ''' Nothing, but each GlobalName string starts as Nothing. VDF_Ex above is a separate table of
    ''' 6001 × 256 entries whose first bound does not follow MaxGR.
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct

    Public Use256Channels As Boolean = False
    Public constMaxChannels As Int32 = 10
    ''' <summary>
    ''' MaxKanäle is a variable, but Dranetra, Vkk32B_HL, Vkk_DELAY, Vkk_STARTDELAY and
    ''' WatchDog_DRANETRA are sized from its value of 14 when the module initializes. Assigning a
    ''' new value to MaxKanäle later does not resize any of these arrays.
    ''' </summary>
    Public MaxKanäle As Integer = 14    ' MaximaleKanäle

    ' Maximale Anzahl von Benutzern
    Public Const MaxBenutzer As Integer = 32

    ' Maximale Anzahl von Bildern
    Public Const MaxBilder As Integer = 256

    ''' <summary>
    ''' Each of the six picture offsets exists three times: the live value, a _Copy and a _Copy_BCK.
    ''' These six values correspond one-to-one to the offset fields of PicturePushPop_struct, so a
    ''' single push entry can save a complete set.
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


#End Region

    ''' <summary>
    ''' Every value is explicit. The scalar types are 0..7, 10 and 11; the array types are 8, 9 and
    ''' 12..18. Inserting a member therefore does not renumber the others.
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
    ''' Byte base, matching PV_Struct.Modus; Kanal_Bearbeitung_Struct.Modus is Short and also holds
    ''' every value 0..8.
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
    ''' Only the first member has an explicit value, so the rest count up from 0:
    ''' Bedienereingabe_erfolgt is 1 and Rezeptur_wurde_geladen is 7. Inserting a member in the
    ''' middle shifts every number after it.
    ''' </summary>
    Public Enum Systemereignisse
        CALROZO_Neustart_abgeschlossen = 0
        Bedienereingabe_erfolgt
        Tasterfeld_wurde_losgelassen
        rechte_Maustaste_wurde_losgelassen
        linke_Maustaste_wurde_losgelassen
        VKK_Störung
        Alle_Kanäle_wurden_bearbeitet
        Rezeptur_wurde_geladen
    End Enum

    ''' <summary>
    ''' The numbers are fixed and not contiguous: 15, 18, 32 and 41..98 have no name, and Container
    ''' is 99. CType still turns such an integer into an unnamed Feldtypen value, so a Select Case
    ''' over this enum needs a Case Else to catch those values.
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

    ' Damit werden die sichtbaren Bildobjekte gelistet
    Public Class PushPopListPictures

        ''' <summary>
        ''' Upper limit handed to New(Max); the parameterless constructor leaves it at 0.
        ''' </summary>
        Private m_Max As Integer
        ''' <summary>
        ''' An upper bound of -1 declares an empty array of length 0, not Nothing, so Length and
        ''' UBound (which returns -1) can be used before anything is added.
        ''' </summary>
        Private a_I(-1) As PicturePushPop_struct


        ''' <summary>
        ''' Resets the storage to an empty array and sets Zeiger to -1, one below the first valid
        ''' index, 0. ReDim Preserve on an empty array keeps no elements, so this line only resets.
        ''' </summary>
        Public Sub New(Max As Integer)
            ReDim Preserve a_I(-1)
            Zeiger = -1
            m_Max = Max
        End Sub

        ''' <summary>
        ''' Leaves Zeiger and m_Max at 0, whereas New(Max) starts Zeiger at -1; the two constructors
        ''' produce different starting states.
        ''' </summary>
        Sub New()
        End Sub

        Public Function Count() As Integer
        End Function

        ' POP
        Public Function Pop() As PicturePushPop_struct
        End Function


        ' PUSH 
        Public Sub Push(m_i As ModGlobal.PicturePushPop_struct)
        End Sub

        ''' <summary>
        ''' Dim in a class makes this field Private. Its starting value depends on which constructor
        ''' ran.
        ''' </summary>
        Dim Zeiger As Integer


    End Class

    ''' <summary>
    ''' In a Structure, fields declared with Dim are Public, the same as the fields marked Public
    ''' below. The fields repeat the change, write and monitoring flags of PV_Struct but carry no
    ''' address or type.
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
        Public FBMonitoringRead As Boolean
        Public FBMonitoringWrite As Boolean

    End Structure

    Public Structure structBildWechsel
        Dim ScriptAktiv As Boolean
        Dim StehtAn As Boolean
        Dim Zeitstempel As Long
    End Structure


    Public MainThread As Thread

#Region "Server Komponenten"

    Public glb_Keyboardhook As Boolean = False

    Public pw_GLB As String = "PW_GLB_PLACEHOLDER"

    Public FehlerStehtAnVeriegelung As Boolean

    Public TCPIPServer As Visam_TCPIP_Server
    Public Visam_TCPIP_ServerPort As Integer = 1000
    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server
    Public SNMP_Server As c_SNMP_Server
    Public SNMP_Trap_Server As c_SNMP_Trap_Receiver
    Public wsServer As WebSocketServer
    Public httpServer As HTTP_Server.HTTPServer

    Public MAX_STORAGE_MEMORY As Integer = 0
    Public CommandLine As String = String.Empty

#End Region

    ''' <summary>
    ''' Queue does not enforce MaxDRANETRAMeldungen or MaxDEBUGMeldungen. Whoever enqueues must check
    ''' Count against the limit, or the queue grows without bound. Queue is not synchronized across
    ''' threads.
    ''' </summary>
    Public DRANETRAMeldungen As Queue = New Queue()
    Public MaxDRANETRAMeldungen As Integer = 4096
    Public DEBUGMeldungen As Queue = New Queue()
    Public MaxDEBUGMeldungen As Integer = 512


    ' TCP Server Definition
    Public Const MaxSchreibAufträge = 8192

    ' Global Struktur für: Anzahl von Aufträgen
    Public TCP_Server_AufträgeLesen As Integer = 0
    Public TCP_Server_AufträgeSchreiben As Integer = 0
    Public TCP_Server_AufträgeVerworfen As Integer = 0

    Public ModBusTCP_Server_Aufträge As Integer = 0

    Public ISO_Server_Aufträge As Integer = 0

    Public SNMP_Server_Aufträge_Read As Integer = 0
    Public SNMP_Server_Aufträge_Write As Integer = 0

    Public GlbFormFarbschalterGeändert As Boolean = False

    ' Globale Timer-Routinen:
    Public MainTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()

    Public glbWatchDogEnable As Boolean = True
    Public Const extKanalÜberwachung As Boolean = False


    ' DebugMeldungen, kanalbezogen, bestimmte Kanal-Meldungen wegfiltern
    Public dranetra_DEBUG_Filter(255) As Boolean

    ' DRANETRA-Variablen-Verwaltung DRANETRA-Dateien
    Public Dranetra(MaxKanäle) As Cvkm

    ' Verzoegerungszaehler pro DRANETRA
    Public Vkk32B_HL(MaxKanäle) As Boolean
    ''' <summary>
    ''' Both arrays have 15 entries, 0..14. Their index range must match Dranetra.
    ''' </summary>
    Public Vkk_DELAY(MaxKanäle) As Integer
    Public Vkk_STARTDELAY(MaxKanäle) As Integer

    ''' <summary>
    ''' State kept per channel. GuteAufträge and SchlechteAufträge are Long, so they do not wrap at
    ''' 2^31 the way the Integer Auftragzähler would.
    ''' </summary>
    Public Structure Kanal_Bearbeitung_Struct
        Public Aktiv As Boolean                  ' Kanal wurde schon mal bearbeitet
        Public GR As Short
        Public PV As Short
        Public InBearbeitung As Boolean
        Public actTime As Integer
        Public Auftragzähler As Integer
        Public Intervall As Short
        Public Modus As Short
        Public Ereignis As Boolean
        Public AnzahlAufträge As Short
        Public SchreibaufträgeAktiv As Short
        Public GuteAufträge As Long
        Public SchlechteAufträge As Long
        Public FehlerStehtAn As Boolean
        Public AuftragsListe As Short
        Public NeustartNötig As Boolean
        Public NeustartNötigFehler As Short
        Public NeustartNötigBackuptime As Single
        Public SekundenbisNeustart As Int32
        Public Lifesign As Int32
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
    ''' Declared without a size, so this is Nothing until a ReDim gives it one, and any index access
    ''' before that throws NullReferenceException. Schreibauftrag, kAuftraege, kAuftraegeAll,
    ''' Scripte, sLocale and RemoteKanal are in the same state.
    ''' </summary>
    Public Kanal_Info() As Kanal_Bearbeitung_Struct

#Region "Auftragslisten und Debug-Meldungen"

    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2
    Public Const KanalKeinAuftragZurück As Integer = 60

    ''' <summary>
    ''' Werte is an array reference. Copying the structure, for example by dequeuing it into a
    ''' local, copies only that reference, so both copies share the same Short elements.
    ''' </summary>
    Public Structure Schreibauftrag_Type
        Public VDF As PVADR
        Public Werte() As Short
    End Structure

    ''' <summary>
    ''' When an entry of this structure is kept in an ArrayList such as kAuftraege, it is boxed. A
    ''' value read back is a copy, so setting Wurdeaufgerufen on it does not change the list until
    ''' the copy is stored back at the same index.
    ''' </summary>
    Public Structure kAuftraege_Struct
        Public GR As Short
        Public PV As Short
        Public Timestamp As Long
        Public Wurdeaufgerufen As Boolean
        Public Erstesmal_zurück As Boolean
        Public EreignisFlag As Boolean
        Public NichtImBild As Boolean
        Public BildInBild As Boolean
    End Structure

    ' Kopplungsaufträge in Form von Queue
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)

    ' Hier stehen alle zum lesenden Aufträge für die Kanäle
    Public BildVDFListe As ArrayList

    ''' <summary>
    ''' One ArrayList per channel. The outer array must be sized before a channel index is used, and
    ''' each inner list must be created before anything is added to it.
    ''' </summary>
    Public kAuftraege() As ArrayList    ' Alle Aufträge eines Kanals (Array für alle Kanäle)
    Public kAuftraegeAll() As ArrayList    ' Alle Aufträge eines Kanals (Array für alle Kanäle)

#End Region

    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug

    Public Structure Script_Struct
        Public OnOff As Boolean
        Public Fehlerzähler As Integer
        Public LastFehler As Integer
        Public Script As ScriptingInterfaces.Lannetec.IScript
    End Structure
    Public Scripte() As Script_Struct

    Private pTimerseconds As Integer

    Public Structure StructSystemTimer
        Public Counter As Long
        Public PV As PVADR
        Public isRealTimer As Boolean
        Public Fire_TimeStamp As Date
        Public Create_TimeStamp As Date
        Public Inverted As Boolean
    End Structure
    ''' <summary>
    ''' 100 timers, indices 0..99. Each element is a structure, so an update must be written as
    ''' ScriptTimer(i).Field; assigning to a local copy changes nothing in the array.
    ''' </summary>
    Public ScriptTimer(MaxSLocale - 1) As StructSystemTimer

    ' Hilfs-Threads für langdauernde Aktionen
    Public SC_Thread As Thread
    Public SCT_Thread As Thread

    Public Protokoll_Is_Threaded As Boolean = False
    Public Protokoll_Thread As Thread

    Public Meldesystem_Is_Threaded As Boolean = False
    Public Meldesystem_Thread As Thread

    ' Flag: Webremote = READONLY
    Public WEBREMOTE_READONLY As Boolean = False

    ' Flag: MODBUS = READONLY
    Public MODBUS_READONLY As Boolean = False

    ' Flag: ISO_TCP = READONLY
    Public S7ISO_READONLY As Boolean = False

    ' Flag CALLARO TCP READONLY:
    Public CALLARO_TCP_READONLY As Boolean = False

    ''' <summary>
    ''' Every T_ flag except T_1 has a companion Integer with the _S suffix, and every Wechsel_ flag
    ''' has one too. BackupDay, BackupWeek, BackupMonth and BackupYear are separate Integers.
    ''' </summary>
    Public Structure CALROZO_Timerticks_Struct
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

    ''' <summary>
    ''' Holds the value and both limits twice, as Double and as String. Nothing in the structure
    ''' keeps the two forms in step, so whoever sets one must also set the other.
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

    ''' <summary>
    ''' Value-type field, like Bildwechsel: a flag only changes if it is written through
    ''' CALROZO_TICK.Field, not through a local copy.
    ''' </summary>
    Public CALROZO_TICK As CALROZO_Timerticks_Struct

    Public stfrmNumerisch As frmNumerisch_Struct

    ' HashTable für die Verwaltung von Infotexten
    Public InfoTextHash As Hashtable = New Hashtable()

    ' HashTable für die Verwaltung von Infotexten
    Public FTextHash As Hashtable = New Hashtable()

    Public aName As String

    ' Port für die Kommunikation mit dem CALLARO-Assistente
    Public CALROZOService_Aufträge As Integer
    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Integer = 29012

    ' Variable der StartsV4
    Dim tjh As Integer = 6
    Dim hjt As String = "" & "Θ" & "Σ" & "Λ" & "Ξ" & "Σ" & CallaRo_databasepw

    ' Visualisierung gestartet 
    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False

    ''' <summary>
    ''' Starts at -1, which no Windows process id can take, so it never matches a real process.
    ''' </summary>
    Private BacNet_Server_PID As Long = -1


    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer

    ''' <summary>
    ''' Starts at 0, which is NoFeature.
    ''' </summary>
    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean = False

    ''' <summary>
    ''' The values 0..16 are explicit. Server_On_Off takes this enum, while GetServerRunning takes
    ''' an Integer, so callers pass CInt(Server_Features.SNMP), which is 15.
    ''' </summary>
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
    ''' Value type. WatchDog_GUI, WatchDog_Script and each WatchDog_DRANETRA(i) are updated in place
    ''' only through the field or array element itself.
    ''' </summary>
    Public Structure WatchDog
        Public Zeit As Int32                ' Zeitraum in Sekunden
        Public ActZeit As Int32             ' Aktuelle Zeit seit letzter Erfolgsmeldung
        Public BackupSekunden As Integer    ' für ein Kanalsignal die Kanalsekunden
        Public Name As String               ' Welcher Kanal
        Public Enabled As Boolean
        Public Schritt As Integer
        Public Fired As Boolean
    End Structure

    ' * Verwaltung von Pictures, die über Laden von Menus aufgerufen werden
    ' Hier werden alle Menu-Namen + das aufrufende Picture onLoad gesichert
    Public Structure PicturePushPop_struct
        ''' <summary>
        ''' Besides PictureNumber, the six fields mirror the live glb_BildOffset_* variables, so one
        ''' entry restores a complete offset set for a picture.
        ''' </summary>
        Public PictureNumber As Integer
        Public Bild_Offset_GR As Integer
        Public Bild_Offset_PV As Integer
        Public Bild_Offset_Array As Integer
        Public Bild_Offset_station As String
        Public Bild_Offset_Datenbereich As String
        Public Bild_Offset_offset As String
    End Structure

    ' Speichert alle Phasenbezogenen Infomationen zum Array
    Public Structure ht_ARRAY_Content_Structure
        ' Phasen-Informationen
        Public GR As Int32
        ''' <summary>
        ''' Describes one array held in ht_ARRAY. The four element arrays start as Nothing, and when
        ''' the structure is copied they are shared by reference. Vartyp is Integer even though
        ''' VDF_VarTypen is Byte.
        ''' </summary>
        Public PV As Int32
        Public Anzahl As Int32
        Public Offset As Int32
        Public Gelesen As Int32
        Public InBearbeitung As Boolean
        Public Timestamp As DateTime
        Public Vartyp As Integer
        ' 
        Public INT_ARRAY() As Integer
        Public DOUBLE_ARRAY() As Double
        Public INT64_ARRAY() As Long
        Public STRING_Array() As String
    End Structure

    Public Structure EingabeFeldType
        Dim NR As Int32
        Dim W As Integer
        Dim H As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure

    Public StatusleisteOnTop As Boolean = True

    Private CHK01 As String = ""

#Region "Verwaltung von Projekten"

    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer

    Public printer_Hardcopy As String = ""
    Public Printer_ReportFeld As String = ""
    Public Printer_Linienschreiber As String = ""

    Public TextReportSichtbar As Boolean = False    ' Gibt an, ob PrintPreviewdialog aktiv
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False
    Public LinienschreiberMenuFactor As Single = 1

    Public glbEingabeDialogeSchliessen As Boolean = False

    Public sLocale() As String

    Public RemoteKanal() As iDRANETRA_Type

    ' Diese Informationen stehen im Testsystem-Slice zur Verfügung
    Public glbMouseX As Int32
    Public glbMouseY As Int32
    Public glbMouseBL As Int32
    Public glbMouseBR As Int32
    Public glbMouseBM As Int32

    Public glbCursorArt As Int32

    Public glbSystemsteuerwort As Int16
    Public glbSystemTimer As Int16

    ''' <summary>
    ''' An upper bound of 10 gives 11 strings, indices 0..10.
    ''' </summary>
    Public GlobBuffer(10) As String

    Public ErstesmalWurdeaufgefrischt As Boolean

    Public MainTimerTick_Fehler As Boolean = False

    Public glbMeldeListeFontSize As Single

    ' Konfigurationsdaten eines Projekts:
    Public Projekt As Projekt_Type
    ''' <summary>
    ''' Large value type held in the Projekt field. Its arrays and Lists start as Nothing, and a
    ''' copy of the structure shares them with the original, while its scalar fields are copied
    ''' independently.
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
        Public HTML_PID As Integer
        Public Administrationstool As Byte
        Public Administrationstool_PID As Int32
        Public Dircheck As Byte
        Public Dircheck_PID As Integer
        Public SprachUmSchaltung As Byte                ' Sprachumschaltung aktiv oder nicht
        Public Sprache_PV As PVADR                       ' Adresse für Sprachumschaltung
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
        Public AktuellBildnr As Short
        Public Beginn_MeldestatistikTexte As Integer    ' Int32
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

        Public Scripte As Integer           ' Int32
        Public PassWort() As String

        Public Systemtakt As Integer
        Public VDFSichern As Byte

        Public PS As Byte
        Public SymboleEntladen As Byte
        Public Rezept_Aktualisieren As Byte             ' Declare ('a1')       , Erlaubnis zur Aktualisierung der Rezeptur
        Public Rezept1() As Byte                        ' Declare ('a5')       , Schreibzugriff auf Datenbank
        Public Rezept2() As Byte                        ' Declare ('a6')       , Lesezugriff auf Datenbank
        Public Rezept3() As Byte                        ' Declare ('a6')       , Speichern
        Public Rezept4() As Short                       ' Declare ('iA')       , NeueVersion
        Public Rezept5() As Short                       ' Declare ('iA2')      , AltesRezept drucken
        Public Rezept6() As String                      ' Declare ('a10')      , Rezeptnamen
        Public Rezept7() As Short                       ' Declare ('iA2')      , Rezept personenbezogen verwalten , im neue Attribut (import Schreibenderzugriff)
        Public Rezept8() As Byte                        ' Declare ('iA2')      , Betriebsstunden als Text oder Zahlenwert eintragen (neues Attribut import aftWertNummerisch)
        Public RezeptOrdner As String

        Public ProtokollNamen() As String
        Public Protok1() As Byte
        Public Protok2() As Byte
        Public Protok3() As Byte
        Public Protok4() As Short
        Public Protok5() As Short
        Public Rezeptur_DBConnection As String          ' String anhand dessen zugegriffene Datenbank identifiziert wird
        Public DB_Connections As List(Of DBConnection)  ' <—— Und DB-Connections werden hier hinterlegt
        Public GestureConfigurations As List(Of GestureConfiguration)
        Public Aufruf As String 'Meldungen Allgemeine Meldetext

        Public Protok6 As String
        Public sProjektDatum As String
        Public sProjektEditorVersion As String          ' Version des Editor versions: V_50500 das ist 5.5.0 entspricht maj *10000 , min *1000 und rev *100
        Public ProjektEditorVersion As Int32            ' Vesion des Projektes als Long - falls Projekte zu unterschiedlich (größer neuer, kleiner alt)
        Public Protok7() As Short
        Public Protok8() As Byte

        Public MeldeBits_PV As PVADR
        Public MeldeQuittierung_PV As PVADR
        Public MeldeRückmeldung_PV As PVADR
        Public MeldeSammelMeldung_PV As PVADR
        Public MeldeFernSammelquittierung_PV As PVADR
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
        Public MeldeVGFarbe() As System.Drawing.Color
        Public MeldeHGFarbe() As System.Drawing.Color
        Public MeldeBereiche() As String

        Public Systemereignisse_PV As PVADR
        Public SystemTimer_PV As PVADR

        Public VDF_Auffrischen_PV As PVADR


        ' Variablentabelle:
        Public Remanent As Boolean
        Public GlobalSharedMemory As Boolean

        Public FB As Byte
        Public Spracherkennung As Byte

        Public GSM_Empfang As Boolean


        Public Idle_Blocker As Boolean
        Public MenueInActive As Boolean

        ' Nach der Projektladung werden diese Variablen in unterschiedliche Sektoren aufgelistet:
        Public Kanal(,) As Int16
        Public KanalBackup(,) As Int16

        Public RemoteName() As String
        Public RemotePort() As String
        Public RemoteZusatz() As String

        Public Channel_Alias_Names() As String

        Public Sub Initialize()
        End Sub

    End Structure

#End Region ' Verwaltung von Projekten

    Private MaintimerTickC1 As Integer = 8
    Private MaintimerTickC2 As Integer = 4

    Private EinmalMachenCheckintegrity As Boolean

    ' Status der vorgesehenen Standardbilder
    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0

    ' dient der Verwaltung des Anmeldedialogs
    Public glbSaveUserLoginTime As Long
    Public glb_OldUsername As String = ""


    ' Trennzeichen für die ausgelösten Alarme
    Public Trennzeichen As String = Chr(16)

    Public glbScriptRuns As Integer

#Region "Global für User-Verwaltung"

    Public m_AktuellerUser As String

    Public m_FeldNummer As Integer = 0

    Public CCallback As CCallBack = New CCallBack()

#End Region

    Public BeendenFlag As Boolean
    Public ReRun As Boolean

    Public ShutDownFlag As Boolean

    Public ReloadScript As Boolean = False
    Public NewCommandline As String
    Public PfadKommandoZeile As String = ""

    Public BildwechselAktiv As Boolean
    Public BildwechselLastTime As Date

    Public SYSLOG_SignedData As Boolean = False
    Public MEL_SignedData As Boolean = False
    Public PROT_SignedData As Boolean = False

    ' Timertick applikation -> für Timer verwendet
    Public CALROZO_Zyklus As Long

    Public glbNumerischFaktor As Single = 1
    Public glbTimelineFaktor As Single = 1
    Public glbDateiAuswahlFaktor As Single = 1

    Public EnableMultitouchControls As Boolean = True
    Public ValidGestureConfiguration As Boolean = False

    Public m_Aktualisieren As Boolean = True
    Public glbMenüBildWechsel As Integer
    Public glbBildIndexAlt As Integer = 0

    Public fr As frmRuntime

    Public glbfrmMeldungsliste As frmMeldungsliste

    ' Gibt an, ob Meldungsfenster downgeloadet worden ist
    Public frmMeldungslisteBinDran As Boolean = False

    ' Damit können Schriftstile in Leserichtung festgelegt werden
    Public glbFieldFontList As ArrayList = New ArrayList()

    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String

    Public m_appPath As String = ""

    ' gibt den Ordner in dem sich die geladene Projektdatei befindet  (abschließt immer mit "\"! )
    Public glb_ProjekteOrdner As String = ""

    Public visampfad As String = ""

    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""

    ''' <summary>
    ''' These script host objects and the message box form are created during module initialization,
    ''' before Main's first statement runs, and are never recreated afterwards.
    ''' </summary>
    Public cScriptVdf As SCRIPTHOST.CVDF = New SCRIPTHOST.CVDF()

    Public cScriptDebug As SCRIPTHOST.CDEBUG = New SCRIPTHOST.CDEBUG()

    Public cScriptVISAMVB As SCRIPTHOST.CVisamVB = New SCRIPTHOST.CVisamVB()

    Public ScriptMeldeBox As frmMeldeBox = New frmMeldeBox()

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

    ' Aufträge 
    Public glbAWC As Integer = -1

    Public Clear_Active As Boolean = False

    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False

    Public glb_GroupEditNR As Integer = 0

    Public DoWatcher As Boolean = False

    ''' <summary>
    ''' 256 names, indices 0..255, one fewer than the group dimension of VDF.
    ''' </summary>
    Public glbGroupNames(MaxGR - 1) As String

    Public m_MainTickTime As Int32

    Public AnzahlRezeptNameWorte As Int16 = 10

    Public RemoteBildSteuerungAus As Boolean = False
    Public BinDran As Boolean = False

    Public VorzeichnenFlag As Boolean = False

    ''' <summary>
    ''' Starts at DateTime.MinValue until it is assigned, so a time span measured against it before
    ''' the first assignment is very large.
    ''' </summary>
    Public lastActivity As DateTime
    ''' <summary>
    ''' 1024 × 1024 = 1,048,576.
    ''' </summary>
    Public MinFreeSpace As Long = 1024 * 1024

    Public MN2 As Boolean = False

    ' Schalter um auf einen Reboot zu reagieren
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

    ' Scripte debuggen
    Public SCRIPT_DEBUG_LOG As Boolean = False
    Public SCRIPT_LOG As Boolean = False

    Public TIME_PROTOCOLL As Boolean = False
    Public TIME_ALARMS As Boolean = False
    Public TIME_WEB As Boolean = False
    Public TIME_MAIN As Boolean = False
    Public TIME_FIELDREFRESH As Boolean = False
    Public TIME_RECEPT As Boolean = False


    Public SerComPortFault As Boolean = False


    Public glb_Company As String = "Ixnetro Industrieautomation GmbH"
    Public glb_License_HardwareID As String = "57499993-37681"
    Public glb_DateCreated As String = "whatever"

    Public glb_V As String = "NT"
    Public glb_lfnr As String = "0"
    Public glb_typ As String = "LangzeitLizensierung"

    ''' <summary>
    ''' A single As clause applies to every name in the list, so all four fields are Int32; the same
    ''' holds for the next line.
    ''' </summary>
    Public glb_DesktopX, glb_DesktopY, glb_DesktopW, glb_DesktopH As Int32
    Public glb_DesktopXBCK, glb_DesktopYBCK As Int32
    Public glb_MeldeSystemInfoFensterOffen As Boolean = False

    ' Gibt an, ob letzte Gesture erfolgreich war
    Public glb_lastGestureComplete As Boolean
    ' ID der letzten Gesture
    Public glb_lastGestureID As Int32
    ' Startzeit der letzten Gesture
    Public glb_lastGestureStartTime As DateTime
    ' Endzeit der letzten Gesture
    Public glb_lastGestureEndTime As DateTime
    ' Anfangskoordinate der letzten Gesture
    Public glb_lastGestureStartX As Int32
    Public glb_lastGestureStartY As Int32
    ' Endkoordinate der letzten Gesture
    Public glb_lastGestureEndX As Int32
    Public glb_lastGestureEndY As Int32

#Region "Global Offset Variablen (neu für VB.NET)"

    Public INI_XOffset As Integer
    Public INI_YOffset As Integer

#End Region

    ' Manche Skripte verändern andere Felder: .Fontsize etc
    Public glb_FeldÄnderung_durchScripte As Boolean = False
    Public glb_FeldTextÄnderung_durchScripte As Boolean = False

    Public glb_InfoTextÄnderung_durchScripte As Boolean = False
    Public glb_FeldEingabeÄnderung_durchScripte As Boolean = False

    ' Damit kann die Scripterstellung während der Arbeit gesperrt werden, falls die Tables nicht freigegeben werden können
    Public glb_tableLocked As Boolean = False
    Public BinAmLayerAktualisieren As Boolean = False

    ' Ermöglicht die Speicherung eines Laufindextes beim Layer-Update und wird beim Ausschalten auf null gesetzt
    Public LayerSteuerwortWert As Int16

    Public StartVerzoegerung As Int32
    Public glbNoCorners As Int32

    Public EingabeRahmenUnsichtbar As Boolean = False
    Public MouseUnsichtbar As Boolean = False
    Public KleineStatusleiste As Boolean = False

    Public ScriptEngineActive As Byte = 0

    Public PrintingEnabled As Boolean = True

    Public FB_Threaded As Boolean = True


#Region "verschiedene Einstellungen"

    Public ScriptEngine_Threaded As Boolean = False
    Public ScriptEngine_Delay As Int32 = 0

    Public No_windowstimer As Boolean = False

    Public VisualNotificationsEnabled As Boolean = True

#End Region

    ''' <summary>
    ''' Read once from the current culture when the module initializes; changing the thread culture
    ''' later does not update it.
    ''' </summary>
    Public strNumberSep As String = (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    ''' <summary>
    ''' Holds the opposite of strNumberSep: if the culture uses "," (as in German), this is "."; if
    ''' the culture uses "." (as in US English), this is ",". Any separator other than "." also
    ''' yields ".".
    ''' </summary>
    Public strDecimalSep As String = CStr(If(strNumberSep = ".", ",", "."))

    ' Beim CALROZO-Start ausgelesen, max. Verbindungsgeschwindigkeit des Com-Ports
    Public SerComportType As Integer

#Region "DebugTextausgabe"

    Public DebugMode As Boolean = False
    Public DebugKanal As Boolean = False
    Public DebugScript As Boolean = False
    Public DebugTCP As Boolean = False
    Public DebugSQL As Boolean = False
    Public DebugModem As Boolean = False
    Public DebugExeServer As Boolean = False

#End Region

    Public vkkinfo_Flag As Boolean = False

    Public tk1 As Integer
    Public tk2 As Integer
    Public Meldung As String

    Public glb_Show_Value_is_Valid_in_Field As Boolean = False

    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False


#Region "Eingabefenster Positionieren"


    Public Effekt_EingabeDialog As Int32 = 2
    ''' <summary>
    ''' FromArgb with three arguments sets alpha to 255, so every effect colour is fully opaque; for
    ''' example, (200, 200, 255) is a light, opaque blue.
    ''' </summary>
    Public Effekt_Farbe_Zahl As Color = Color.FromArgb(200, 200, 255)
    Public Effekt_Farbe_OK As Color = Color.FromArgb(200, 255, 200)
    Public Effekt_Farbe_CLR As Color = Color.Orange
    Public Effekt_Farbe_Umschalt As Color = Color.FromArgb(255, 255, 200)
    Public Effekt_Farbe_ESC As Color = Color.FromArgb(255, 200, 200)

#End Region

#Region "WatchDog für MainTimer Funktionalität - falls Task hängt -> Fehler"

    ''' <summary>
    ''' Value type: watchdog fields must be changed through WatchDog_GUI.Field directly.
    ''' </summary>
    Public WatchDog_GUI As WatchDog
    ''' <summary>
    ''' Sized once from MaxKanäle at module initialization, like Dranetra: 15 entries, 0..14.
    ''' </summary>
    Public WatchDog_DRANETRA(MaxKanäle) As WatchDog
    Public WatchDog_Script As WatchDog
    Private WatchDog_Thread As Threading.Thread

#End Region

    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Created with a limit of 256 through New(Max), so its Zeiger starts at -1 and its storage is
    ''' empty.
    ''' </summary>
    Public m_PicturePushPop As PushPopListPictures = New PushPopListPictures(256)

    ''' <summary>
    ''' An event declared in a module is shared; handlers attach with AddHandler
    ''' ModGlobal.UnhandledException, and no instance is involved.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler

    ''' <summary>
    ''' Sub New in a module is the type initializer. It runs once, on first access to any member,
    ''' after the field initializers above, and therefore before Main's first statement when the
    ''' program starts through Main.
    ''' </summary>
    Sub New()
        cScriptCALROZO = New SCRIPTHOST.CVOK()
    End Sub

    Private Sub InitPerformenceCounter()
    End Sub

    ''' <summary>
    ''' Returns 0 for every name passed in.
    ''' </summary>
    Public Function GetGlobalNameEntry(ByVal GlobalName As String) As Integer

        Return (0)

    End Function

    Public Sub SetGlobalNameEntry(ByVal gr As Integer, ByVal pv As Integer, ByVal GlobalName As String)

    End Sub

    ''' <summary>
    ''' Bytearray is passed ByRef, so the method can replace the caller's array reference, not just
    ''' its contents. Offset and Anzahl are Short, which limits them to 32767.
    ''' </summary>
    Public Function B2String(ByRef Bytearray() As Byte, ByVal Offset As Short, ByVal Anzahl As Short) As String
    End Function


    ' Zweier Byte zu Wort -> I 
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

    End Function

    Public Function I2B(int As Integer, pos As Integer) As Byte
    End Function


    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Int32
    End Function

    Public Function Int2Color(ByVal Farbe As Integer) As Color
    End Function


    '-------------------------------------------------------------------------------------------------------
    '           Funktion: Ende des Kanalbetriebs für alle Kanäle
    '-------------------------------------------------------------------------------------------------------
    Public Sub EndKanäleForce(ByVal I As Integer)
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '           Funktion: Ende des Kanalbetriebs für alle Kanäle
    '-------------------------------------------------------------------------------------------------------
    Public Sub EndKanäle_Unload(ByVal I As Integer)

    End Sub


    '-------------------------------------------------------------------------------------------------------
    '           Funktion: Ende des Kanalbetriebs für alle Kanäle
    '-------------------------------------------------------------------------------------------------------
    Public Sub EndKanäle(ByVal I As Integer)

    End Sub

    ''' <summary>
    ''' Returns True for every argument. vaPVNR is -1 when the caller leaves it out.
    ''' </summary>
    Public Function VDF_Auffrischen(ByVal VdfGruppeAufrischenWert As Integer, Optional ByVal vaPVNR As Integer = -1) As Boolean
        Return CBool(True)

    End Function


    '-----------------------------------------------------------------------------------------------
    ' Aufgefrischt - Test 2004
    '-----------------------------------------------------------------------------------------------
    Public Sub VDF_Aufgefrischt_Reset(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer)
    End Sub

    '-----------------------------------------------------------------------------------------------
    ' Aufgefrischt - Test 2004
    '-----------------------------------------------------------------------------------------------
    Public Function VDF_Aufgefrischt_Status(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Boolean

        ' Returns True for any group and variable number, so a caller testing for False never
        ' takes that branch.
        Return True

    End Function

    '
    '-------------------------------------------------------------------------------------------------------
    '           Funktion: Initialisert den Kanalbetrieb: Startmeldung und Versionsnummer schreiben
    '-------------------------------------------------------------------------------------------------------
    Public Sub initKanäle(ByVal I As Integer)

    End Sub

    Public Function LoadScripte() As Integer


    End Function

    '
    '----------------
    '   Func 1015
    '----------------

    'Speichert die Infotexte in der HashTable
    Public Function SetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean

        ' Returns True for every call; nothing is stored in InfoTextHash here.
        Return True

    End Function

    Public Function GetInfotext(ByVal NR As Integer, ByVal LanguageID As Integer) As String
    End Function

    Public Function LoadInfotext(ByVal Filename As String) As Long

    End Function

    '
    '----------------
    '   Func 1016
    '----------------

    Public Function SetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer, ByVal FieldText As String) As Boolean

        ' Returns True for every call; FTextHash is left untouched.
        Return True

    End Function

    Public Function GetFieldtext(ByVal NR As Integer, ByVal LanguageID As Integer) As String

    End Function

    Public Function LoadFieldtextOld(ByVal Filename As String) As Long

    End Function

    Public Function LoadFieldtext(ByVal Filename As String) As Long

    End Function

    ' Returns True, if Unicode
    Public Function IsUniCode(ByVal Filename As String) As Boolean
        ' Returns True for every file name without opening the file.
        Return True
    End Function

    Public Function LoadGroupNames(ByVal filename As String) As Integer
    End Function

    ' Mit LoadGlobalNametext kann eine Datei aus einem Editor geladen werden 
    Public Function LoadGlobalNametext(ByVal Filename As String) As Long

    End Function

    Public Function UpdateGlobalNametext(ByVal Filename As String) As Long

    End Function

    Public Function LoadLocale(ByVal Number As Integer) As Boolean

        ' Returns True for any Number.
        Return True

    End Function

    '----------------
    '
    '   Func 1028
    '
    '----------------
    Public Function LoadFieldFontExt(ByVal Filename As String, ByVal Offset As Integer) As StructFieldFontEx()

    End Function

    Public Function LoadFieldFontList(ByVal Filename As String) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Returns True and leaves the ByRef Info and Datum exactly as the caller passed them.
    ''' </summary>
    Public Function Get_Project_Info(ByVal Projektname As String, ByRef Info As String, ByRef Datum As String) As Boolean

        Return True

    End Function

    Public Function LoadProject(ByVal Projektname As String) As Boolean

        ' Returns True for any project name; Projekt and the VDF table are not changed here.
        Return True

    End Function

    Private Sub load_ChannelAliasName()

    End Sub

    ' ************************************************************************************************
    'Read SharedMemory to local RAM
    ' ************************************************************************************************
    Public Sub CopyINI()
    End Sub


    ' ************************************************************************************************
    'Laden der definierten Variablen Tabelle (VDF)

    Public Sub LoadVDF_Setup()

    End Sub

    Public Sub UpdateVDF_Setup(Optional ByVal sGR As Integer = -1, Optional ByVal sPV As Integer = -1)

    End Sub

    ' ************************************************************************************************
    ' Schreibaufträge für Service
    ' ************************************************************************************************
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
    ''' A single-threaded apartment is required by Windows Forms for COM-based features such as the
    ''' clipboard and common dialogs, so this attribute must stay on the entry point.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' Throws LicenseException if the provider named in this module's LicenseProvider attribute
        ' refuses the type; none of the following lines then run.
        LicenseManager.Validate(GetType(ModGlobal))
        Main2()
        ' Runs only after Main2 returns. The service server is ended before the BacNet server, and
        ' an exception escaping from Main2 skips both calls.
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub

    Public Sub Main2()
    End Sub

    Public Sub MainEnde()
    End Sub

    Public Sub Server_On_Off(ByVal serverNR As Server_Features, ByVal AnAus As Boolean)
    End Sub

    Public Function GetServerRunning(ByVal ServerNR As Integer) As Integer
    End Function

    Private Sub Starte_HTML_Server()
    End Sub

    ''' <summary>
    ''' The signature matches UnhandledExceptionEventHandler, so this can be attached to
    ''' AppDomain.CurrentDomain.UnhandledException; args.IsTerminating tells whether the process
    ''' will end after the handler returns.
    ''' </summary>
    Public Sub MyUnhandledExceptionEventHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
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
    ''' The signature matches EventHandler, so it can serve as the Tick handler of the Windows Forms
    ''' MainTimer, whose ticks run on the thread that pumps the form messages.
    ''' </summary>
    Private Sub MainTimerTick(ByVal sender As Object, ByVal e As EventArgs)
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

    ''' <summary>
    ''' Returns True unconditionally.
    ''' </summary>
    Public Function CheckDesktopDimensions() As Boolean
        Return True
    End Function

    Public Sub AllWatchDog(ByVal Status As Boolean)
    End Sub

    Public Sub WatchDog_Ueberwachung()
    End Sub

    Public Sub SetzeSystemEreignisMaustaste(ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Public Sub SetzeSystemEreigniss(ByVal Ereignis As Systemereignisse)
    End Sub

    Public Function GetNextSeconds(ByVal Modus As Integer) As Long
    End Function

    Public Function GetSeconds() As Long
    End Function

    Private Sub InitMilliSeconds()
    End Sub

    Private Function Milliseconds() As Integer
    End Function

    Public Function GetNow() As DateTime
    End Function

    Public Function TimeStamp() As String
    End Function

    Private Function SucheNächstenAuftragIntern(ByVal Kanal As Integer) As Boolean
        ' Returns True for every channel number.
        Return True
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

    Public Sub DrawStringWordWrapped(ByRef m_Graphics As Graphics, ByVal strText As String, ByVal X As Integer, ByVal y As Integer, ByVal Breite As Integer, ByVal Höhe As Integer, ByVal Vordergrundfarbe As Color, ByRef fnt As Font, ByVal Ausrichtung As Integer, ByVal angle As Integer)
    End Sub

    ''' <summary>
    ''' Overload without the angle parameter; every other argument matches the version above.
    ''' </summary>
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
    ''' The array is passed ByRef and sorted in place. size is a Long, which is wider than any valid
    ''' array index.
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

    Private Function GetMyDBConnection(ByVal dbconnection As String) As DBConnection
    End Function

    Public Function GetScreenRect(ByVal x As Integer, ByVal y As Integer) As Rectangle
    End Function

    ''' <summary>
    ''' x1 and y1 are ByRef, so the caller's values may be changed; x2 and y2 are ByVal and are only
    ''' read.
    ''' </summary>
    Public Sub Adjust_window_to_Screen(ByRef x1 As Integer, ByRef y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
    End Sub

    Public Sub CHK0()
    End Sub

    Public Sub CHKO()
    End Sub

    Public Function GetCallingProc() As String
    End Function

    ''' <summary>
    ''' Friend restricts callers to this assembly.
    ''' </summary>
    Friend Sub ReleaseMemory()
    End Sub

End Module
