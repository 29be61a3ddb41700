' Holds the runtime's process-wide state as Public module fields: flags, limits, channel and
' script arrays, server objects and form references. Any code in the program can read and write
' them, and this module puts no lock around any of them. A few byte helpers are also here; they
' rebuild strings, integers and colors from raw bytes in BitConverter's byte order, which puts the
' low byte first on little-endian machines. The two EndKanäle routines clear RemoteKanal slots,
' and the Force variant also stops the matching Dranetra thread. Because Option Strict is Off,
' late binding and implicit narrowing conversions compile in this module.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Collections.Generic
Imports FB_Interfaces
Imports Schnittstellen
Imports CALROZO_Lizenzierung

Partial Public Module ModGlobal
    ' *******************************************
    'declare voneinander unabhängige Funktionen
    ' *******************************************
    Public glb_Keyboardhook As Boolean = False
    Public pw_GLB As String = ".NET , Portions © 2021 Microsoft"
    Public MainThread As System.Threading.Thread
    Public glb_LineNR As Integer
    ''' <summary>
    ''' Builds a string from Anzahl bytes, starting at Offset. Each byte becomes one Char through
    ''' Chr, which maps 0 to 127 as ASCII and higher values through the current ANSI code page. For
    ''' example, Offset 2 and Anzahl 3 read indices 2, 3 and 4. If Anzahl is 0, the loop never runs
    ''' and the result is an empty string. A range past the array's end throws
    ''' IndexOutOfRangeException. The array is only read, even though it is passed ByRef.
    ''' </summary>
    Public Function B2String(ByRef Bytearray() As Byte, ByVal Offset As Short, ByVal Anzahl As Short) As String
        Dim i As Integer
        Dim strBuffer As New System.Text.StringBuilder(Anzahl)

        For i = Offset To Offset + Anzahl - 1
            strBuffer.Append(Chr(Bytearray(i)))
        Next

        B2String = strBuffer.ToString
    End Function

    ''' <summary>
    ''' Joins two bytes into a signed 16-bit value, with Byte1 as the low byte on little-endian
    ''' machines. For example, 0x34 and 0x12 give 0x1234, which is 4660. 0xFF and 0xFF give -1,
    ''' because the result is signed. The array has three elements, but only the first two are read.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim byteArray(2) As Byte
        byteArray(0) = Byte1
        byteArray(1) = Byte2
        B2I = BitConverter.ToInt16(byteArray, 0)
    End Function

    ''' <summary>
    ''' Returns a single byte of the 32-bit value; pos 0 is the least significant byte on
    ''' little-endian machines. For example, 258 (0x0102) gives 2 at pos 0 and 1 at pos 1. A pos
    ''' outside 0 to 3 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function I2B(ByVal int As Integer, ByVal pos As Integer) As Byte
        Dim bytes As Byte() = BitConverter.GetBytes(int)
        I2B = bytes(pos)
    End Function

    ''' <summary>
    ''' The four-byte counterpart of B2I, with Byte1 as the lowest byte. For example, 1,0,0,0 gives
    ''' 1 and 0,0,0,0x80 gives Integer.MinValue. The array's fifth element is never read.
    ''' </summary>
    Public Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        Dim byteArray(4) As Byte
        byteArray(0) = Byte1
        byteArray(1) = Byte2
        byteArray(2) = Byte3
        byteArray(3) = Byte4
        B2L = BitConverter.ToInt32(byteArray, 0)
    End Function

    ''' <summary>
    ''' Reads byte 0 of the integer as red, byte 1 as green and byte 2 as blue, which is the
    ''' 0x00BBGGRR layout of a Win32 COLORREF. The top byte is dropped, and FromArgb with three
    ''' arguments always sets alpha to 255. For example, 0x0000FF gives pure red and 0xFF0000 gives
    ''' pure blue.
    ''' </summary>
    Public Function Int2Color(ByVal Farbe As Integer) As System.Drawing.Color
        Dim ByteArray(3) As Byte

        ByteArray = BitConverter.GetBytes(Farbe)
        Int2Color = System.Drawing.Color.FromArgb(ByteArray(0), ByteArray(1), ByteArray(2))
    End Function

    ''' <summary>
    ''' Detaches and releases channel I. It kills the Dranetra thread only when both RemoteKanal(I) and
    ''' Dranetra(I) exist. Every exception is swallowed, including an index outside RemoteKanal or Dranetra
    ''' and a RemoteKanal array that was never sized, so the caller gets no failure signal.
    ''' </summary>
    Public Sub EndKanäleForce(ByVal I As Integer)
        Try

            If Not (RemoteKanal(I) Is Nothing) Then
                If Not (Dranetra(I) Is Nothing) Then
                    ' The inner Try lets ForceKillThread and the slot clearing still run if
                    ' detaching the callback throws.
                    Try
                        RemoteKanal(I).HostCallBack = Nothing
                    Catch ex As Exception

                    End Try
                    ' Runs only when both objects exist, so a channel with no Dranetra entry has
                    ' no thread to stop.
                    Dranetra(I).ForceKillThread()
                End If
                ' The slot is emptied even when Dranetra(I) is Nothing, so a second call for the same
                ' channel finds nothing to do.
                RemoteKanal(I) = Nothing
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as EndKanäleForce, but any Dranetra(I) thread is left running. Only the callback is detached
    ''' and the slot emptied, and all exceptions are swallowed the same way.
    ''' </summary>
    Public Sub EndKanäle_Unload(ByVal I As Integer)
        Try

            If Not (RemoteKanal(I) Is Nothing) Then
                ' As in EndKanäleForce, a failure while detaching the callback must not stop the
                ' slot from being set to Nothing.
                Try
                    RemoteKanal(I).HostCallBack = Nothing
                Catch ex As Exception

                End Try
                RemoteKanal(I) = Nothing
            End If


        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub
#Region "DeklarationProgramminfo"
    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' New Rectangle is the empty rectangle, with location and size all zero.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As Rectangle = New Rectangle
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
    Public ProductName As String = "CALLARO"
    Public GLB_LCTM As Integer
    Public GLB_LCTM_T As Integer
    Public glbScriptName As String = ""
    Public glbFBName As String = ""
    Public glbScrXWriteFlag As Boolean = False
    Public glbTasterEntprellzeit_in_ms As Integer = 100
#End Region


#Region "DeklarationDesktop"


    Public Bildwechsel As structBildWechsel

#End Region

#Region "DeklarationMainModul"

    Public DesktopNR As Integer = 1

    'Direktzugriff , Hashtabelle mit den zwischengespeicherten Fieldobjekten
    Public ht_ARRAY As New Hashtable
    Public WhiteList As New cWhiteList

    ''' <summary>
    ''' The upper bound MaxGR - 1 gives exactly 256 names, indexed 0 to 255. A Const can be used
    ''' here even though it is declared further down.
    ''' </summary>
    Public glbGroupNames(MaxGR - 1) As String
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
    ''' Holds DateTime.MinValue until something assigns it.
    ''' </summary>
    Public lastActivity As DateTime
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
    Private hjt2 As Double = 1000
    Private hjt3 As Double = 1.5
    Private hjt4 As Double = -1.5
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
    Public LayerSteuerwortWert As Short
    Public StartVerzoegerung As Integer
    Public glbNoCorners As Integer
    Public EingabeRahmenUnsichtbar As Boolean = False
    Public MouseUnsichtbar As Boolean = False
    Public FB_Threaded As Boolean = True
    Public ScriptEngine_Threaded As Boolean = False
    Public ScriptEngine_Delay As Integer = 0
    Public No_windowstimer As Boolean = False
    Public VisualNotificationsEnabled As Boolean = True
    ''' <summary>
    ''' Both separators are read once, from the current culture, when the module is first
    ''' initialized. A culture change made later is not reflected in them. strNumberSep takes the
    ''' number separator, while strDecimalSep takes the currency separator.
    ''' </summary>
    Public strNumberSep As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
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
    Public tk1 As Integer
    Public tk2 As Integer
    Public Meldung As String
    Public glb_Show_Value_is_Valid_in_Field As Boolean = False
    Public glb_UserAbmeldenBeiBildWechselInaktivität As Boolean = False
    Public Effekt_EingabeDialog As Integer = 2
    Public Effekt_Farbe_Zahl As System.Drawing.Color = System.Drawing.SystemColors.Control
    Public Effekt_Farbe_OK As System.Drawing.Color = System.Drawing.Color.Green
    Public Effekt_Farbe_CLR As System.Drawing.Color = System.Drawing.Color.Orange
    Public Effekt_Farbe_Umschalt As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Public Effekt_Farbe_ESC As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 200, 200)

    ''' <summary>
    ''' Array bounds in this module are inclusive upper indices. So VDF(MaxPV, MaxGR) has 257 × 257
    ''' = 66049 elements.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256

    ''' <summary>
    ''' WatchDog_DRANETRA is sized from this value once, when the module initializes. Changing MaxKanäle
    ''' afterwards does not resize it.
    ''' </summary>
    Public MaxKanäle As Integer = 14
    Public Use256Channels As Boolean = False
    Public constMaxChannels As Integer = 10
    Public Const MaxBilder As Integer = 256
    Public Const MaxGROnline As Integer = 256
    Public Const MaxKanäleOnline As Integer = 8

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

    Public Const MaxSLocale As Integer = 100
    Public Const MaxSchreibAufträge As Integer = 8192

    Public GlbFormFarbschalterGeändert As Boolean = False

    Public glbWatchDogEnable As Boolean = True
    Public Const extKanalÜberwachung As Boolean = False

    Public FehlerStehtAnVeriegelung As Boolean

    ''' <summary>
    ''' These server fields get no instance here, so they stay Nothing until they are assigned.
    ''' </summary>
    Public TCPIPServer As Lannetec_TCPIP_Server
    Public Lannetec_TCPIP_ServerPort As Integer = 1000
    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server
    Public SNMP_Server As c_SNMP_Server
    Public SNMP_Trap_Server As c_SNMP_Trap_Receiver

    Public wsServer As WebSocketServer
    Public httpServer As HTTP_Server.HTTPServer

    Public MAX_STORAGE_MEMORY As Integer = 0

#End Region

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

    Public printer_Hardcopy As String = "Default"
    Public Printer_Linienschreiber As String = "Default"
    Public Printer_ReportFeld As String = "Default"

    Private MaintimerTickC1 As Integer = 8
    Private MaintimerTickC2 As Integer = 4
    Private EinmalMachenCheckintegrity As Boolean

    Public glbOnlineStatusFensterDa As Boolean
    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Long
    Public glb_OldUsername As String = ""

    Public Trennzeichen As String = ";"

    Public glbScriptRuns As Integer
    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0
    Public Const MaxBenutzer As Integer = 32

    Public CCallback As New CCallBack
    Public MainTimer As New Timer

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
    ''' Friend WithEvents lets Handles clauses in this module bind to cScriptCALROZO's events.
    ''' Assigning a new instance moves those handlers to it automatically.
    ''' </summary>
    Friend WithEvents cScriptCALROZO As New SCRIPTHost.CVOK
    Public cScriptVdf As New SCRIPTHost.CVDF
    Public cScriptDebug As New SCRIPTHost.CDEBUG()
    Public cScriptVISAMVB As New SCRIPTHost.CVisamVB
    Public ScriptMeldeBox As frmMeldeBox = New frmMeldeBox()
    Public StatusleisteOnTop As Boolean = True
    Public KleineStatusLeiste_Xpos As Integer
    Public KleineStatusLeiste_Ypos As Integer


    Public TextReportSichtbar As Boolean = False
    Public MeldelisteSichtbar As Boolean = False
    Public glbMeldeListeFensterOffen As Boolean = False
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim sizes it.
    ''' </summary>
    Public sLocale() As String

    ''' <summary>
    ''' Declared without bounds as well. While it is unsized, the EndKanäle routines get a
    ''' NullReferenceException, which they swallow.
    ''' </summary>
    Public RemoteKanal() As Schnittstellen.iDRANETRA_Type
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
    Public Projekt As Projekt_Type

    ''' <summary>
    ''' Fields are copied by value along with the structure, so editing a copy leaves the stored
    ''' command unchanged.
    ''' </summary>
    Public Structure Cmd_Type
        Public A_ID As Integer
        Public CMD As Short
        Public Station As Short
        Public VDF As Integer
        Public Offset As Integer
        Public Value As Single
    End Structure

    ''' <summary>
    ''' Holds two Cmd_Type values inline, so assigning one Sa_Type to another copies both commands.
    ''' </summary>
    Public Structure Sa_Type
        Public attrib As Short
        Public bearb_auftrag As String
        Public kNRvon As Short
        Public kNRzu As Short
        Public DRANETRA_Name As String
        Public Steuer_Statuswort As Short
        Public DRANETRA_Start_NR As Short
        Public DRANETRA_Aufträge_NR As Short
        Public Cmd1 As Cmd_Type
        Public Cmd2 As Cmd_Type
        Public Statuswort As Short
        Public Time As String
        Public Wiederholungen As Integer
        Public TimeStamp As Long
        Public WatchDog As Integer
    End Structure


    ''' <summary>
    ''' A two-dimensional value-type array indexed as (PV, group), 0 to 256 in each dimension.
    ''' Element fields can be assigned in place through VDF(i, j).
    ''' </summary>
    Public VDF(MaxPV, MaxGR) As PV_Struct

    Public Kanal_Info() As Kanal_Bearbeitung_Struct

    Public dranetra_DEBUG_Filter(255) As Boolean
    ''' <summary>
    ''' Upper bound 10 gives 11 slots, 0 to 10. EndKanäleForce swallows the IndexOutOfRangeException
    ''' when called with a larger I, even though RemoteKanal may be larger.
    ''' </summary>
    Public Dranetra(10) As Cvkm
    ''' <summary>
    ''' Vkk32B_HL has 14 entries (0 to 13), while the two delay arrays below have 15 (0 to 14).
    ''' </summary>
    Public Vkk32B_HL(13) As Boolean
    Public Vkk_DELAY(14) As Integer
    Public Vkk_STARTDELAY(14) As Integer
    Public TCP_Server_AufträgeLesen As Integer
    Public TCP_Server_AufträgeSchreiben As Integer
    Public TCP_Server_AufträgeVerworfen As Integer
    Public ModBusTCP_Server_Aufträge As Integer = 0
    Public ISO_Server_Aufträge As Integer = 0
    Public SNMP_Server_Aufträge_Read As Integer = 0
    Public SNMP_Server_Aufträge_Write As Integer = 0

    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2

    ''' <summary>
    ''' One queue of write jobs per array slot. The array itself is unsized, so it is Nothing until
    ''' it is ReDim'd.
    ''' </summary>
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)
    Public BildVDFListe As New ArrayList
    Public kAuftraege() As ArrayList
    Public kAuftraegeAll() As ArrayList
    ''' <summary>
    ''' A non-generic Queue grows without limit on its own. MaxDRANETRAMeldungen is a separate value
    ''' and is not tied to the queue.
    ''' </summary>
    Public DRANETRAMeldungen As New Queue
    Public MaxDRANETRAMeldungen As Integer = 512
    Public DEBUGMeldungen As New Queue
    Public MaxDEBUGMeldungen As Integer = 256

    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug


    Public Scripte() As Script_Struct
    Private pTimerseconds As Integer


    ''' <summary>
    ''' MaxSLocale - 1 gives 100 timers, indexed 0 to 99. StructSystemTimer is a value type stored
    ''' inline, like the other structure arrays here.
    ''' </summary>
    Public ScriptTimer(MaxSLocale - 1) As StructSystemTimer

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
    ''' Value type as well, so edits go through CALROZO_TICK itself, not through a copy.
    ''' </summary>
    Public CALROZO_TICK As CALROZO_Timerticks_Struct

    ''' <summary>
    ''' A single structure value. Reading it into a local and changing the local leaves this field
    ''' unchanged.
    ''' </summary>
    Public stfrmNumerisch As frmNumerisch_Struct


    'Hashtabelle mit den aktuellen Infotexten
    Public InfoTextHash As New Hashtable

    'Hashtabelle mit den aktuellen Feldtexten
    Public FTextHash As New Hashtable

    Public aName As String

    Dim tjh As Integer = 6
    Dim hjt As String = "5"

    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer

#Region "Server"

    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean

#End Region

#Region "WachDog"
    Public Event UnhandledException As UnhandledExceptionEventHandler
    Public WatchDog_GUI As WatchDog
    ''' <summary>
    ''' Module field initializers run in declaration order, so MaxKanäle is already 14 here. That
    ''' gives 15 watchdog slots, indexed 0 to 14, each Nothing until assigned.
    ''' </summary>
    Public WatchDog_DRANETRA(MaxKanäle) As WatchDog
    Public WatchDog_Script As WatchDog
    Private WatchDog_Thread As System.Threading.Thread
    Private MilliSeconds_offset As Integer
#End Region

    'for Picture Push Pop

    Public m_PicturePushPop As New PushPopListPictures(256)



End Module
