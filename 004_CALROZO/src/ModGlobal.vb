' Holds the process-wide state as public module fields: flags, counters, paths, server and form
' objects, and fixed-size arrays for variables, channels, watchdogs and script timers. All of
' these are created as the module's fields initialise, in the order they are written. Alongside
' them it declares the structures and enums that describe variable addresses, field layout,
' project settings, channel processing and timer ticks. Main, the STA entry point, runs Main2 and
' then calls two shutdown routines in sequence. The module adds no locking around its shared
' fields, so every thread that touches them sees and changes the same values.
Imports Schnittstellen
Imports System.Globalization
Imports System.Threading
Imports ScriptingInterfaces

Module ModGlobal
#Region " Deklaration "
#Region " private Globals "

    Public glb_Keyboardhook As Boolean = False

    Public pw_GLB As String = "CALROZO"

    Public MainThread As Thread

    Public counter_Exec As PerformanceCounter

    Private m_BackgroundThread As Thread

    #End Region


    ' Felder für die Gruppen im WinMenu
    Public glb_LineNR As Integer

    Public GLB_GroupFieldsSimple As Boolean
    ''' <summary>
    ''' Rectangle is a structure, so New Rectangle() has X, Y, Width and Height all 0, the same as
    ''' Rectangle.Empty; the field is never Nothing.
    ''' </summary>
    Public GLB_GroupFieldsSimpleRect As Rectangle = New Rectangle()
    Public GLB_GroupFields_TouchHandled_MouseMove As Boolean = False
    Public GLB_GroupFieldsSimpleRect_Schrittkette As Integer = 0
    Public GLB_GroupFieldsSimpleRect_FieldDown As Boolean = False

    Public GLB_GroupFieldsSimpleRect_FieldUp As Boolean = False
    Public GLB_GroupFieldsSimpleRect_FieldMove As Boolean = False

    ''' <summary>
    ''' The four status-window geometry values start at -1 rather than 0, so code can tell a value
    ''' that was never set from a window stored at the origin.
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

    Public glbTasterEntprellzeit_in_ms As Integer = 100

    ' Globals für die Synchronisation mit den Geräten
    Public GlobalName_hashtable As New Hashtable
    ''' <summary>
    ''' Non-generic Hashtables hold keys and values as Object. A structure put into one is boxed, so
    ''' changing a copy read back out has no effect until it is assigned again under the same key.
    ''' Looking up a missing key returns Nothing rather than throwing.
    ''' </summary>
    Public GlobalName_hashtable_PV As New Hashtable
    Public GlobalNameVar_hashtable As New Hashtable

    ''' <summary>
    ''' Bildwechsel is a value type. Changes must be written through Bildwechsel.StehtAn and the
    ''' other members directly; a copy assigned to a local and then changed leaves the global
    ''' untouched.
    ''' </summary>
    Structure structBildWechsel
        Dim ScriptAktiv As Boolean

        ' Flag, welches gesetzt wird, falls ein Bildwechsel per Script angefordert wurde
        Dim StehtAn As Boolean

        Dim Zeitstempel As Long

    End Structure
    Public Bildwechsel As structBildWechsel

    Public DesktopNR As Integer = 1

    Public ht_ARRAY As New Hashtable

    Public WhiteList As New cWhiteList()


    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 256 names, indices 0 to 255.
    ''' </summary>
    Public glbGroupNames(255) As String
    '##################################################################################################################
    Public DoWatcher As Boolean = False

    Public glbAWC As Integer = -1

    Public Clear_Active As Boolean = False

    Public glb_GroupEditMode As Boolean = False
    Public glb_GroupActiveMode As Boolean = False
    Public glb_GroupEditNR As Integer = 0


    Public m_MainTickTime As Integer


    '#Im Einsatz beim MSSQL MDB Import Programm
    Public AnzahlRezeptNameWorte As Int16 = 10

    ' remote Bildvorgaben?
    Public RemoteBildSteuerungAus As Boolean = False

    'die Prozedur im Main-Thread wird gerade ausgeführt
    Public BinDran As Boolean = False

    Public VorzeichnenFlag As Boolean = False

    ''' <summary>
    ''' Until it is first assigned, this holds DateTime.MinValue, so a span measured from it before
    ''' then covers the whole time since year 1.
    ''' </summary>
    Public lastActivity As DateTime
    Public MinFreeSpace As Long = 1048576
    Public MN2 As Boolean = False

    ' damit beim Uhrchecken nicht soviel Mist passiert
    Public RebootMode As Boolean = True

    ' Dranetra_Error
    Public DRANETRA_Error As Boolean = True

    ' Wieviele VB-DB-Verbindungen sind aktiv?
    Public DBVerbindungenCount As Int32 = 0
    Public DBVerbindungenError As String = ""

    ' für Kommunikations.log
    Public DB_LOG As Boolean = False
    Public DB_LOG_Error As Boolean = False

    '####################################################################################################################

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

    '###############################################################################
    Public glb_lastGestureComplete As Boolean
    Public glb_lastGestureID As Integer
    Public glb_lastGestureStartTime As DateTime
    Public glb_lastGestureEndTime As DateTime

    Public glb_lastGestureStartX As Integer
    Public glb_lastGestureStartY As Integer

    Public glb_lastGestureEndX As Integer
    Public glb_lastGestureEndY As Integer

    '###############################################################################
    Structure PVADR
        ''' <summary>
        ''' Every member except ArrayIndex is Int16, so a GR or PV above 32767 cannot be stored.
        ''' PVADR32 below carries the same members as Int32, plus a From_GR/From_PV pair.
        ''' </summary>
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim BitAnzahl As Int16
        Dim ArrayIndex As Int32
    End Structure


    ''' <summary>
    ''' This is the widened form of PVADR. Narrowing a member back, e.g. CShort of GR = 40000,
    ''' throws an OverflowException under VB's default overflow checking.
    ''' </summary>
    Structure PVADR32
        Dim GR As Int32
        Dim PV As Int32
        Dim Offset As Int32
        Dim BitAnzahl As Int32
        Dim ArrayIndex As Int32

        Dim From_GR As Int32
        Dim From_PV As Int32
    End Structure

    Public INI_XOffset As Integer
    Public INI_YOffset As Integer

    Public glb_FeldÄnderung_durchScripte As Boolean = False
    Public glb_FeldTextÄnderung_durchScripte As Boolean = False
    Public glb_InfoTextÄnderung_durchScripte As Boolean = False

    Public glb_FeldEingabeÄnderung_durchScripte As Boolean = False

    Public glb_tableLocked As Boolean = False

    Public BinAmLayerAktualisieren As Boolean = False
    Public LayerSteuerwortWert As Int16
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
    ''' The CType requires GetNumberFormatInfo to return something convertible to NumberFormatInfo.
    ''' If it does not, module initialisation fails, and every later access to a ModGlobal member
    ''' throws a TypeInitializationException.
    ''' </summary>
    Public strNumberSep As String = CType(GetNumberFormatInfo(), NumberFormatInfo).NumberDecimalSeparator
    ''' <summary>
    ''' Read once from the culture of the thread that initialises the module; this is the currency
    ''' decimal separator. A later culture change does not update either separator field.
    ''' </summary>
    Public strDecimalSep As String = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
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
    ''' <summary>
    ''' GetNumberColor and GetShiftColor run while the module's fields are still being initialised,
    ''' so any field declared below these lines still holds its default value if they read it.
    ''' </summary>
    Public Effekt_Farbe_Zahl As Color = GetNumberColor()
    Public Effekt_Farbe_OK As Color = Color.Green
    Public Effekt_Farbe_CLR As Color = Color.Orange
    Public Effekt_Farbe_Umschalt As Color = GetShiftColor()
    ''' <summary>
    ''' The three-argument Color.FromArgb takes red, green and blue with alpha fixed at 255: here
    ''' red 255, green 200 and blue 200, a pale red.
    ''' </summary>
    Public Effekt_Farbe_ESC As Color = Color.FromArgb(255, 200, 200)

    '###############################################################################
    Structure EingabeFeldType
        Dim NR As Integer
        Dim W As Integer
        Dim H As Integer

        Dim X As Integer
        Dim Y As Integer
        Dim Index As Integer
    End Structure
    '###############################################################################


    '###############################################################################
    Structure FieldStatus
        ''' <summary>
        ''' Five independent Booleans; nothing in the structure keeps DisabledAndInactive consistent
        ''' with Disabled and Inactive, so whoever sets one must set the others.
        ''' </summary>
        Dim Disabled As Boolean     ' Feld wird angezeigt, aber keine Eingabe möglich
        Dim Activate As Boolean
        Dim Invisible As Boolean    ' Feld ist unsichtbar

        Dim Inactive As Boolean     'Feld gesperrt
        Dim DisabledAndInactive As Boolean
    End Structure
    '###############################################################################

    '###############################################################################
    ' ab V.15.xx erweitert für die Gruppierung von Feldern
    Structure ExtData

        '####################################
        ' Bestehende Eigenschaften als Objekteigenschaften

        Dim LayerNR As Byte

        '1 = Feld hat abgerundete Ecken
        Dim Rounded As Byte

        '-1 = Effekt nach oben, aus, 1 = Effekt nach unten
        ' 0 = Aus

        Dim Effect As Byte 'Bit 0 = LO oben 
        'Bit 1 = HI oben
        'Bit 2 = LO unten
        'Bit 3 = HI unten

        ' Value-Type
        Dim statusGr As Byte
        ''' <summary>
        ''' statusGr, statusPV and statusOffset are Byte and range 0 to 255, while statusBitanzahl
        ''' is Int16.
        ''' </summary>
        Dim statusPV As Byte
        Dim statusOffset As Byte
        Dim statusBitanzahl As Int16

        Dim Bildoffsetverwenden As Int16

        '###############################################################################
        '##### Das Feld verwendet eine Liste mit Bildoffsetgruppe und Offset als Variable
        Dim BildOffset_GR As Byte      ' GR und 
        Dim BildOffset_PV As Byte      ' 0-255    sind die Parameter für den Listenindex
        Dim BildOffset_Array As Int32    ' Bildoffset-Variable
        'ACHTUNG!
        ' es werden jetzt zwingend nur mehr Konstanten verwendet und kein Bildoffset in einem PV mehr!
        ' alle Bildoffsets werden hier abgewickelt!
        ' kein Changed Flagm PV etc....

        Dim ContainerNR As Int32


        Dim StatusArrayIndex As Int32
        Dim HauptArrayIndex As Int32

        ''' <summary>
        ''' These Min/Max pairs are plain Int32 fields; the structure does not enforce Min &lt;=
        ''' Max.
        ''' </summary>
        Dim MinArrayIndex As Int32
        Dim MaxArrayIndex As Int32

        Dim MinGWArrayIndex As Int32
        Dim MaxGWArrayIndex As Int32

        '1 = FieldGroupable ist geblockt, die Eingabe wird über die Gruppe abgewickelt!
        Dim FieldGroupableBlocked As Byte
    End Structure

    '##################################################################################################################
    'Programme
    Public Projekt As Projekt_Type

    ''' <summary>
    ''' In a default instance the array, String and List members are Nothing, so Rezept1,
    ''' ProtokollNamen, DB_Connections and the rest must be created before they are indexed or added
    ''' to. Projekt itself, being a structure field, is never Nothing.
    ''' </summary>
    Structure Projekt_Type

        '0 = Erstes Bild
        'sonst bismutiert Projekteditorbild
        Dim Startbild As Byte
        ' (auch Histor-Datei erzeugen)
        Dim TCPIP_Server As Byte
        ' (auch Histor-Datei erzeugen)
        Dim ISO_TCP_Server As Byte
        Dim MODBUS_TCP_Server As Byte
        Dim SNMP_Server As Byte
        Dim SNMPTrap_Server As Byte
        Dim SNMPTrap_Server_Port As Int32

        Dim SC_Server As Byte
        Dim BACNET_Server As Byte

        Dim HTML As Byte
        Dim HTML_PID As Int32

        Dim Administrationstool As Byte
        Dim Administrationstool_PID As Int32

        Dim Dircheck As Byte
        Dim Dircheck_PID As Int32

        Dim SprachUmSchaltung As Byte
        ''' <summary>
        ''' PVADR members are nested value types. Projekt.Sprache_PV.GR = n changes the global in
        ''' place, but the same assignment made on a local copy of Projekt does not reach it.
        ''' </summary>
        Dim Sprache_PV As PVADR
        Dim AktuelleSprache As Int32
        Dim AnzahlSprachen As Int32

        Dim idlePictureNr As Byte
        Dim idlePictureTime As Byte

        Dim WinMenüSperren As Byte
        Dim InfoTexte As Int32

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
        Dim AktuellBildnr As Int16

        Dim Beginn_MeldestatistikTexte As Int32
        Dim Aktualisierungszeit_HTML As Int32

  
        Dim LayerSteuerwort As PVADR

        ' Präsentation
        Dim KleineStatusleiste As Byte
        Dim OhneStatusleiste As Byte
        Dim Tastenkombination_StatusLeiste As String
        Dim FensterModus As Boolean


        ' INFO-Box

        Dim Info_Bezeichnung As String
        Dim Info_Firma As String
        Dim Info_Sitz As String
        Dim Info_Name As String

        Dim Info_Datum As String

        Dim FeldNR_PV As PVADR

        ' anzahl der Python-Scripte im Projekt
        Dim Scripte As Integer


        'Globale Einstellungen die im Projekteditor für das Projekt getätigt wurden
        Dim PassWort() As String
        Dim Systemtakt As Integer
        Dim VDFSichern As Byte
        Dim PS As Byte
        Dim SymboleEntladen As Byte

        Dim Rezept_Aktualisieren As Byte
        Dim Rezept1() As Byte   'Rezepte sichern
        Dim Rezept2() As Byte   'Rezepte laden
        Dim Rezept3() As Byte   'Rezepte löschen
        Dim Rezept4() As Int16  'Aktuelle Rezeptnummer kopieren
        Dim Rezept5() As Int16  'Aktuelle Rezeptnummer auslesen im Rezeptdatenbankmodus
        Dim Rezept6() As String
        Dim Rezept7() As Int16
        Dim Rezept8() As Byte
        Dim RezeptOrdner As String
        Dim ProtokollNamen() As String


        Dim Protok1() As Byte 'Protokoll auf Datei sichern
        Dim Protok2() As Byte 'Protokoll von Datei laden
        Dim Protok3() As Byte 'Protokoll löschen
        Dim Protok4() As Int16 'Protokoll kopieren
        Dim Protok5() As Int16 'Steuerdaten auslesen
        Dim Rezeptur_DBConnection As String
        ''' <summary>
        ''' A List is a reference held inside a value type, so copying Projekt copies only the
        ''' reference; both copies then add to and read one shared list.
        ''' </summary>
        Dim DB_Connections As List(Of DBConnection)
        Dim GestureConfigurations As List(Of GestureConfiguration)

        Dim Aufruf As String

        Dim Protok6 As String 'Datenpfad
        Dim sProjektDatum As String
        Dim sProjektEditorVersion As String

        'Version des Projekteditors, in der das Projekt gespeichert wurde
        Dim ProjektEditorVersion As Integer
        Dim Protok7() As Int16
        Dim Protok8() As Byte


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

        Dim MeldeVonZeile() As Int32
        Dim MeldeBisZeile() As Int32
        Dim MeldeVGFarbe() As Color
        Dim MeldeHGFarbe() As Color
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
        ''' These two-dimensional arrays get their shape only when they are ReDim'd. Writing
        ''' KanalBackup = Kanal would make both names refer to one array, not copy it.
        ''' </summary>
        Dim Kanal(,) As Int16
        Dim KanalBackup(,) As Int16

        Dim RemoteName() As String
        Dim RemotePort() As String
        Dim RemoteZusatz() As String

        Dim Channel_Alias_Names() As String

    End Structure

    Public Structure kAuftraege_Struct
        Dim GR As Int16
        Dim PV As Int16

        Dim Timestamp As Long

        ' Flag, welches gesetzt wird, wenn Kanal aufgerufen wird.
        Dim Wurdeaufgerufen As Boolean

        ' Flag, welches gelöscht wird, wenn Kanal zurückkommt
        Dim Erstesmal_zurück As Boolean

        ' Flag wird gesetzt bei normalem Auftrag ( Nicht bei Ereignisauftrag )
        Dim EreignisFlag As Boolean

        Dim NichtImBild As Boolean

        Dim BildInBild As Boolean
    End Structure

    '###############################################################################

    ' VDF als Feldgroup struct!!!!, damit wir auch leere Felder organisieren können
    Structure struct_ContainerListe_Entry
        Dim NR As Int32
        Dim FeldName As String
        Dim Infotext As Int32
        Dim FeldNummer As Int32
        Dim Passwort As Int32
        Dim Transparent As Int32
        Dim ContainerNummer As Int32

        Dim lfdContainerNR As Int32
    End Structure

    '###############################################################################

    Structure StructSystemTimer
        Dim Counter As Long
        Dim PV As PVADR
        Dim isRealTimer As Boolean

        Dim Fire_TimeStamp As DateTime
        Dim Create_TimeStamp As DateTime

        Dim Inverted As Boolean
    End Structure

    '###############################################################################

    Structure PicturePushPop_struct
        Dim PictureNumber As Integer
        Dim Bild_Offset_GR As Integer
        Dim Bild_Offset_PV As Integer
        Dim Bild_Offset_Array As Integer
        Dim Bild_Offset_station As String
        Dim Bild_Offset_Datenbereich As String
        Dim Bild_Offset_offset As String
    End Structure

    Structure StructFieldFontEx
        Dim FontNR As Int16
        Dim Fontsize As Int16
        Dim FontParameter As Byte
    End Structure

    ''' <summary>
    ''' Script is an interface reference inside a value type. A Scripte element copied to a local
    ''' still points at the same script object, while OnOff and the two error counters are copied
    ''' separately.
    ''' </summary>
    Structure Script_Struct
        Dim OnOff As Boolean
        Dim Fehlerzähler As Integer
        Dim LastFehler As Integer
        Dim Script As Lannetec.IScript
    End Structure

    ''' <summary>
    ''' Values run from 0 for the first member to 7 for Rezeptur_wurde_geladen, in declaration
    ''' order. Inserting a member shifts every value after it.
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
    ''' This enum is Byte-based, with values from 0 (Zyklisch) to 8 (BildbezogenZyklisch_Index).
    ''' </summary>
    Enum VDF_Modus As Byte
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
    ''' This enum is Byte-based, values 0 to 18. Scalars VDF_Absolut 0 to VDF_WORD 7 are followed by
    ''' VDF_ARRAY_OF_INTEGER 8 and VDF_ARRAY_OF_WORD 9, then scalars again at VDF_QUAD 10 and
    ''' VDF_DOUBLE 11. So a test such as value &gt;= 8 does not separate scalars from arrays.
    ''' </summary>
    Enum VDF_VarTypen As Byte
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
    ''' Values run consecutively from 0 (NoFeature) to 16 (SNMP_Trap_Receiver), and there is no
    ''' Flags attribute, so they do not combine. For example, ISO_TCP 2 Or MODBUS_TCP 3 gives 3,
    ''' which is just MODBUS_TCP. glbServer_Features therefore holds one feature at a time.
    ''' </summary>
    Enum Server_Features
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


    '###############################################################################
    Public TCP_Server_AufträgeLesen As Int32
    Public TCP_Server_AufträgeSchreiben As Int32
    Public TCP_Server_AufträgeVerworfen As Int32

    Public ModBusTCP_Server_Aufträge As Int32 = 0
    Public ISO_Server_Aufträge As Int32 = 0


    Public CALROZOService_Aufträge As Int32

    Public SNMP_Server_Aufträge_Read As Int32 = 0
    Public SNMP_Server_Aufträge_Write As Int32 = 0

    Public m_Project As String
    Public m_ProjectFile As String
    Public m_ProjectFolder As String
    Public m_appPath As String = ""

    Public glb_ProjekteOrdner As String = ""

    Public visampfad As String = ""

    Public m_ScriptStatus As String = ""
    Public m_ScriptError As String = ""
    ''' <summary>
    ''' These four host objects and ScriptMeldeBox are constructed during module initialisation. If
    ''' any of their constructors throws, the whole module becomes unusable through a
    ''' TypeInitializationException.
    ''' </summary>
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
    Public glbSystemsteuerwort As Int16
    Public glbSystemTimer As Int16
    ''' <summary>
    ''' Upper bound 10 gives 11 strings, indices 0 to 10.
    ''' </summary>
    Public GlobBuffer(10) As String
    Public MainTimerTick_Fehler As Boolean = False
    Public glbMeldeListeFontSize As Single
    ''' <summary>
    ''' Both dimensions run 0 to 256, giving 257 × 257 = 66,049 PV_Struct elements, all allocated at
    ''' initialisation. Index 256 is valid and equals MaxGR and MaxPV.
    ''' </summary>
    Public VDF(256, 256) As PV_Struct

    ''' <summary>
    ''' Declared without bounds, so Schreibauftrag, BildVDFListe, kAuftraege, kAuftraegeAll,
    ''' Scripte, Kanal_Info, RemoteKanal and sLocale are Nothing until they are ReDim'd or assigned.
    ''' Even after ReDim, each Queue or ArrayList element stays Nothing until it is created with
    ''' New.
    ''' </summary>
    Public Schreibauftrag() As Queue(Of Schreibauftrag_Type)
    Public BildVDFListe As ArrayList

    Public kAuftraege() As ArrayList ' Liste von Aufträgen
    Public kAuftraegeAll() As ArrayList ' Liste von Aufträgen

    ' liste für das DRANETRA-Fenster
    Public DRANETRAMeldungen As New Queue

    ''' <summary>
    ''' The non-generic Queue grows without limit by itself. This number is the only bound declared
    ''' for DRANETRAMeldungen.
    ''' </summary>
    Public MaxDRANETRAMeldungen As Integer = 4096

    ''' <summary>
    ''' MaxDEBUGMeldungen, 512, is a separate number from MaxDRANETRAMeldungen and is one eighth of
    ''' its 4096.
    ''' </summary>
    Public DEBUGMeldungen As New Queue
    Public MaxDEBUGMeldungen As Integer = 512

    Public frmDebug As frm_ScriptDebug
    Public frmDebugScript As frm_ScriptDebug
    Public Scripte() As Script_Struct
    Private m_ScriptIndex As Integer
    ''' <summary>
    ''' Upper bound 99 gives 100 timers, indices 0 to 99. Each element is allocated with the array,
    ''' so Counter starts at 0, both DateTime members at DateTime.MinValue, and PV as an all-zero
    ''' PVADR.
    ''' </summary>
    Public ScriptTimer(99) As StructSystemTimer
    ''' <summary>
    ''' Every Thread field here is Nothing until it is assigned, so calling IsAlive or Join on one
    ''' before then throws a NullReferenceException.
    ''' </summary>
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
    Public CALROZO_TICK As CALROZO_Timerticks_Struct


#Region " VDF-Globaldefinitionen "
    ''' <summary>
    ''' Implicit values count up from 0. FormFarbschalter is 0, Datum is 14, ASCIIZeichenkette is
    ''' pinned at 16 and LinienAnimation follows at 17, so 15 is unused; likewise 18 before Taster =
    ''' 19 and 32 before Mediafeld = 33. Zeitleiste ends the implicit run at 40, and Container jumps
    ''' to 99. Inserting a member before Datum would move it to 15 without touching
    ''' ASCIIZeichenkette.
    ''' </summary>
    Enum Feldtypen

        FormFarbschalter
        Schalter
        BitSchalter
        Dezimal
        AnalogBalken
        Meldetext
        Menü
        Aufruf
        ApplikationEnde
        TextReport
        RezeptSpeichern
        RezeptLaden
        RezeptLöschen
        Zeit
        Datum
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
    ''' Each T_n Boolean has a matching Int32 T_n_S, and each Wechsel_ Boolean has a Wechsel_..._S
    ''' partner; the four Backup fields stand alone. In the module's instance all of them start as
    ''' False or 0.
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

        Dim T_900 As Boolean
        Dim T_900_S As Int32

        Dim T_1800 As Boolean
        Dim T_1800_S As Int32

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

    ' #####################################################################
    ' CrossSupport 
    Structure PV_Struct
        ''' <summary>
        ''' Every element of the VDF grid is one of these. Its GlobalName starts as Nothing, and
        ''' LastChangeDate starts as DateTime.MinValue until written.
        ''' </summary>
        Dim GlobalName As String
        Dim VariablenTyp As Byte
        Dim Kopplung As Byte
        Dim StationsNR As Byte
        Dim DatenBereich As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim Modus As Byte
        Dim Intervall As Byte
        Dim Vorgabe As Int16

        Dim GeändertFlag As Boolean 'letzter Wert ungültig
        Dim SchreibenFlag As Boolean 'Auftrag ist im Thread in Arbeit
        Dim SchreibenZeitstempel As Long 'Zeitpunkt des Erstauftrags
        Dim Reserve As Int16 'Verwendung für Kanal_Bearbeitung.Schritt
        Dim Wert As Int16
        Dim PV As Int32
        Dim GR As Int32

        '################################
        Dim RemanentWert As Int16
        Dim LastChangeDate As DateTime
        Dim Monitoring As Boolean

        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean

        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean

        Dim OPC_QUALITY As Int32
        Dim OPC_TimeStamp As Long
        Dim ValidOnlineValue As Boolean 'Flag zeigt an ob der onlinewert vom kanal aktualisiert wurde
        Dim GlobalNameChanged As Boolean
    End Structure


    Public MAX_STORAGE_MEMORY As Integer = 0

#End Region

    Public CommandLine As String = String.Empty

    Public RestartFlag As Boolean = False

    Public MeldesystemPort As String = ""
    Public MeldesystemDateTime As String = ""

    Public ProtokollierungPort As String = ""
    Public Protokollierung_MDB_LOG As Boolean = False
    Public ProtokollierungBaudrate As Int64 = 9600

    Public TCPIPServer As Lannetec_TCPIP_Server
    Public Lannetec_TCPIP_ServerPort As Integer = 1000


    Public ISO_TCPIP_Server As c_ISO_TCP_Server
    Public MODBUS_TCPIP_Server As c_MODBUS_TCP_Server


    Public SNMP_Server As c_SNMP_Server

    Public SNMP_Trap_Server As c_SNMP_Trap_Receiver

    Public wsServer As WebSocketServer

    Public httpServer As HTTP_Server.HTTPServer


    Public SQLNORESET As Boolean = False
    Public LDAP As Boolean = False
    ''' <summary>
    ''' Starts as Nothing. Calling an instance member such as Length on it before assignment throws
    ''' a NullReferenceException.
    ''' </summary>
    Public LDAP_Domain As String = Nothing
    Public LDAP_HideAdmin As Boolean
    Public USERMANAGEMENT_HideAdmin As Boolean


    Public printer_Hardcopy As String = ""
    Public Printer_Linienschreiber As String = ""
    Public Printer_ReportFeld As String = ""

    Private m_PrintParam1 As Integer = 8
    Private m_PrintParam2 As Integer = 4
    Private m_PrintFlag As Boolean

    Public glbOnlineStatusFensterDa As Boolean

    Public glb_Statusleiste_Show As Integer = 0
    Public glbSaveUserLoginTime As Int64
    Public glb_OldUsername As String = ""

    Public Trennzeichen As String = ""

    Public glbScriptRuns As Integer
    '########################################### configuration #############################################################
    Public m_AktuellerUser As String
    Public m_FeldNummer As Integer = 0
    Public Const MaxBenutzer As Integer = 128
    '#######################################################################################################################

    Public CCallback As New CCallBack ' Klasse für Rückmeldungen der virtuellen Maschine

    ''' <summary>
    ''' Created at initialisation but, like any new Windows Forms Timer, disabled until Enabled is
    ''' set or Start is called. Its Tick runs on the thread that pumps the message loop.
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
    Public BildwechselLastTime As DateTime

    Public SYSLOG_SignedData As Boolean = False
    Public MEL_SignedData As Boolean = False
    Public PROT_SignedData As Boolean = False

    Public CALROZO_Zyklus As Int64

    Public glbNumerischFaktor As Single = 1.0F
    Public glbTimelineFaktor As Single = 1.0F
    Public glbDateiAuswahlFaktor As Single = 1.0F

    Public LinienschreiberMenuFactor As Single = 1.0F

    Public EnableMultitouchControls As Boolean = True
    Public ValidGestureConfiguration As Boolean = False

    '#######################################################################################################

#Region " Declare DLL Function (System)"
#If Not CROSSSUPPORT Then

    ''' <summary>
    ''' Compiled only when the CROSSSUPPORT symbol is not defined. Being Private, it can be called
    ''' only from this module, and any call must sit under the same #If, or the build fails when
    ''' CROSSSUPPORT is set.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As Integer) As Integer

#End If
#End Region


    Public m_Aktualisieren As Boolean = True


    Public glbMenüBildWechsel As Integer
    Public glbBildIndexAlt As Integer = 0
    Public glbEingabeDialogeSchliessen As Boolean = False

    ''' <summary>
    ''' Created at initialisation with 256 passed to PushPopListPictures, the class nested at the
    ''' end of this module.
    ''' </summary>
    Public m_PicturePushPop As PushPopListPictures = New PushPopListPictures(256)
    Private m_LastPictureName As String = ""
    Public fr As frmRuntime
    Public glbfrmMeldungsliste As frmMeldungsliste
    Public frmMeldungslisteBinDran As Boolean = False
    Public glbFieldFontList As New ArrayList

#Region " VCXExFunctions "

    ''' <summary>
    ''' These ten members match, by name and type, ten of PV_Struct's run-time members; address,
    ''' type, OPC and remanence members are not included.
    ''' </summary>
    Structure structExVDF
        Dim GeändertFlag As Boolean ' letzter Wert ungültig
        Dim SchreibenFlag As Boolean 'Auftrag ist im Thread in Arbeit
        Dim SchreibenZeitstempel As Long 'Zeitpunkt des Erstauftrags
        Dim Wert As Int16
        Dim LastChangeDate As DateTime
        Dim Monitoring As Boolean
        Dim ScriptMonitoringRead As Boolean
        Dim ScriptMonitoringWrite As Boolean
        Dim FBMonitoringRead As Boolean
        Dim FBMonitoringWrite As Boolean
    End Structure

    ' AuftragsVDF
    Structure ht_ARRAY_Content_Structure

        ''' <summary>
        ''' As a structure, a value read from a non-generic Hashtable is an unboxed copy, so changes
        ''' such as setting InBearbeitung must be stored back under its key to take effect.
        ''' </summary>
        Dim GR As Int32
        Dim PV As Int32
        Dim Anzahl As Int32
        Dim Offset As Int32

        Dim Gelesen As Int32
        Dim InBearbeitung As Boolean
        Dim Timestamp As DateTime

        ' 0 Integer Array
        ' 1 Double Array
        Dim Vartyp As Int32

        ''' <summary>
        ''' The four arrays are Nothing until allocated, and each instance may hold any of them
        ''' independently of Vartyp.
        ''' </summary>
        Dim INT_ARRAY() As Int32

        Dim DOUBLE_ARRAY() As Double

        Dim INT64_ARRAY() As Int64


        Dim STRING_Array() As String

    End Structure

    ''' <summary>
    ''' First dimension 0 to 6000 and second 0 to 255 give 6001 × 256 = 1,536,256 elements, all
    ''' allocated during module initialisation. Its second upper bound, 255, is one less than VDF's
    ''' 256.
    ''' </summary>
    Public VDF_Ex(6000, 255) As structExVDF


    ''' <summary>
    ''' MaxGR and MaxPV equal VDF's upper index, so a loop For g = 0 To MaxGR visits 257 indices,
    ''' all valid in VDF.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256
    Public Const MaxBilder As Integer = 9999
    Public Const ScriptAnzahlMax As Integer = 1024

    ''' <summary>
    ''' MaxGROnline is a field, not a Const, so it can be reassigned at run time; that does not
    ''' resize VDF.
    ''' </summary>
    Public MaxGROnline As Integer = 256
    ''' <summary>
    ''' Dranetra, Vkk32B_HL, Vkk_DELAY, Vkk_STARTDELAY and WatchDog_DRANETRA take their size from this value
    ''' once, while the module initialises. Each gets MaxKanäle + 1 = 256 slots, and assigning a new
    ''' value later does not resize them. This line must stay above those arrays, because module
    ''' fields initialise in declaration order.
    ''' </summary>
    Public MaxKanäle As Integer = MaxKanäleOnline
    ''' <summary>
    ''' As a Const, it is already available when MaxKanäle above initialises, even though it is
    ''' written later. An ordinary field declared here would still read 0 at that point.
    ''' </summary>
    Public Const MaxKanäleOnline As Integer = 255
    Public Use256Channels As Boolean = True

    ''' <summary>
    ''' constMaxChannels is a field, not a Const; its 256 equals MaxKanäleOnline + 1, the slot count
    ''' of the channel arrays.
    ''' </summary>
    Public constMaxChannels As Integer = 256
#End Region
    ''' <summary>
    ''' The plain, _Copy and _Copy_BCK sets are separate Integer and String fields. Assigning one
    ''' set to another copies the values, so later changes do not carry over.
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

    Public Const MaxSLocale As Int32 = 100


#Region "Schreibauftrag "
    Public Const MaxSchreibAufträge As Integer = 8192
    ''' <summary>
    ''' Werte is an array reference. Enqueueing one of these copies VDF, but the queued entry shares
    ''' the same Werte array as the variable it came from.
    ''' </summary>
    Structure Schreibauftrag_Type
        Dim VDF As PVADR
        Dim Werte() As Int16
    End Structure
#End Region

#Region "glbNameObjects"
    'Unterstützung für Client-Server-synchronisation geräteeigener Füllmodus-Auftrag
    Structure glbNameObject
        Dim Name As String
        Dim PV As PVADR
    End Structure

    Structure glbNameObjectVar
        Dim Name As String
        Dim iValue As Int16
        Dim siValue As Single
        Dim diValue As Int32
        Dim qdValue As Long
        Dim stValue As String
        Dim dbValue As Double
    End Structure
#End Region

    Public GlbFormFarbschalterGeändert As Boolean = False
    Public glbWatchDogEnable As Boolean = True

    ' für KanalLogik_Steuerung
    Public Const extKanalÜberwachung As Boolean = False

#Region " VKK_Bearbeitung "
    Public FehlerStehtAnVeriegelung As Boolean

    ' Structur die in der Pollingschleife die Überwachungen enthält
    Structure Kanal_Bearbeitung_Struct
        '#####################
        Dim Aktiv As Boolean
        ''' <summary>
        ''' Kanal_Info holds these as array elements, so Kanal_Info(i).InBearbeitung = True changes
        ''' the stored element in place, while For Each over Kanal_Info yields copies.
        ''' </summary>
        Dim GR As Int16
        Dim PV As Int16

        Dim InBearbeitung As Boolean
        Dim actTime As Int32

        Dim Auftragzähler As Int32

        'Intervall-Modus
        Dim Intervall As Int16

        Dim Modus As Int16
        Dim Ereignis As Boolean
        Dim AnzahlAufträge As Int16
        Dim SchreibaufträgeAktiv As Int16

        Dim GuteAufträge As Int64
        Dim SchlechteAufträge As Int64

        Dim FehlerStehtAn As Boolean

        Dim AuftragsListe As Int16

        Dim NeustartNötig As Boolean
        Dim NeustartNötigFehler As Int16

        Dim NeustartNötigBackuptime As Single

        Dim SekundenbisNeustart As Int32

        '##################
        Dim Lifesign As Int32

        Dim Vkk32B_HL As Boolean

        ' Aktueller Offsetschritt bei einem Float-Array
        Dim OffsetSchritt As Int32

        Dim Startverzögerung As Boolean

        'Zeit für den VDF-Komplett-Bearbeit-Kanal in Sekunden
        Dim VDFKomplettBearbeitenZeit1 As Int32
        Dim VDFKomplettBearbeitenZeit2 As Int32

        Dim NeustartVerhindern As Boolean
        Dim Array_InBearbeitung As Boolean

        Dim Erstesmal_Erfolgreich_gelesen As Boolean

        Dim Erstesmal_Komplett_Durch As Boolean

        '########################
        ' für File-Treiber
        Dim DLLName As String

    End Structure

    Public Kanal_Info() As Kanal_Bearbeitung_Struct

    ''' <summary>
    ''' Upper bound 255 gives 256 flags, the same count as the channel arrays sized from MaxKanäle.
    ''' </summary>
    Public dranetra_DEBUG_Filter(255) As Boolean 'Flags für DEBUG-Fenster anzeige

    '####################### Kanäle #########################################
    Public Dranetra(MaxKanäle) As Cvkm

    'INI-Information das diese Koppel vom VKKControl nicht weiter bearbeitet werden kann
    Public Vkk32B_HL(MaxKanäle) As Boolean

    Public Vkk_DELAY(MaxKanäle) As Int32
    Public Vkk_STARTDELAY(MaxKanäle) As Int32

    Public Const NeustartNötigFehlerZeit As Integer = 30
    Public Const NeustartNötigFehlerAnzahl As Integer = 2
    Public Const KanalKeinAuftragZurück As Integer = 60

    '############################################################################################



    Public glbServer_Features As Server_Features
    Public glbServer_Features_ON_OFF As Boolean

#End Region

#Region " WatchDog Ueberwachung GUI, SCRIPT und DRANETRA "

    ''' <summary>
    ''' WatchDog_GUI and WatchDog_Script are single value-type fields, and WatchDog_DRANETRA is an
    ''' array of them. Each starts with Enabled and Fired False, the Int32 members 0 and Name
    ''' Nothing.
    ''' </summary>
    Structure WatchDog
        Dim Zeit As Int32
        Dim ActZeit As Int32
        Dim BackupSekunden As Int32
        Dim Name As String
        Dim Enabled As Boolean
        Dim Schritt As Int32
        Dim Fired As Boolean

    End Structure

    'Überwachung der Kanallogiken
    Public WatchDog_DRANETRA(MaxKanäle) As WatchDog
    Public WatchDog_GUI As WatchDog
    Public WatchDog_Script As WatchDog

    Private m_WatchDogThread As Thread
    Private m_WatchDogCounter As Integer

#End Region

    ''' <summary>
    ''' value and sValue, and the numeric and string Min/Max pairs, are independent fields; nothing
    ''' here keeps the numbers and their strings in step.
    ''' </summary>
    Structure frmNumerisch_Struct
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
    Public stfrmNumerisch As frmNumerisch_Struct
    Public InfoTextHash As New Hashtable
    Public FTextHash As New Hashtable

    Public aName As String
    Private m_ServiceParam As Integer = 6
    Private m_ServiceName As String = ""
    Public CALLAROService_Server As c_CALROZO_Service
    Public glbServicePort As Integer = 29012
    Public Main_started As Boolean = False
    Public Main_Ended As Boolean = False
    Private m_LastIdleTicks As Long = -1
    Public glb_IdletimerBasis As Integer = 0
    Public glb_Idletimer_Value As Integer

    ''' <summary>
    ''' A module-level event is Shared, so handlers added with AddHandler stay attached for the life
    ''' of the process unless removed. Only code inside this module can RaiseEvent it.
    ''' </summary>
    Public Event UnhandledException As UnhandledExceptionEventHandler

#End Region

    ''' <summary>
    ''' STAThread puts the entry thread in a single-threaded COM apartment, which Windows Forms
    ''' requires. The two End… calls run only after Main2 returns, one after the other; with no
    ''' Try/Finally, an exception escaping Main2 skips both.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        Main2()
        EndCALLAROService_Server()
        EndBacNet_Server()
    End Sub

    ''' <summary>
    ''' A nested class holding an array of PicturePushPop_struct entries together with m_Max and
    ''' m_Pointer; m_Items is Nothing until it is allocated.
    ''' </summary>
    Public Class PushPopListPictures
        Private m_Max As Integer
        Private m_Items() As PicturePushPop_struct
        Private m_Pointer As Integer
    End Class


End Module
