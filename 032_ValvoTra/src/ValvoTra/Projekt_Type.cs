/*
 * Holds the state of one open project as public fields with default values, grouped by area:
 * files, pictures and containers, languages and texts, the VDF, channels, system PVs, the message
 * system, recipes and protocols, logging and options. There are no methods, so every reader and
 * writer works on the fields directly and nothing checks ranges or keeps fields in step. All
 * arrays are allocated at fixed sizes when the object is constructed, so a new project already
 * holds its full VDF and message tables. WebRemoteSettings groups the web access settings and is
 * reached through the webRemoteSettings field.
 */
using System.Collections;
using System.Collections.Generic;

namespace ValvoTra
{
    /// <summary>
    /// Das geöffnete Projekt (GlobalFile.glbProject). Die Felder tragen die Namen und Typen von
    /// Projekt_Type der Laufzeit, wo diese sie kennt; dazu kommt, was nur der Editor hält.
    /// </summary>
    public class Projekt_Type
    {
        /// <summary>
        /// Channel arrays are sized MaxKanäle + 1, which gives 15 entries with indices 0 to 14, so
        /// a channel numbered 14 still fits.
        /// </summary>
        public const int MaxKanäle = 14;

        // Datei und Ordner
        public string Path = string.Empty;
        /// <summary>
        /// These strings start as string.Empty rather than null, so a new project can be measured
        /// or compared without null checks.
        /// </summary>
        public string Filename = string.Empty;
        public string Projectname = string.Empty;
        public CALROZO_Version CALROZOVersion = CALROZO_Version.CALROZO_DotNetPro;
        public string defaultPictureSize = string.Empty;
        public string fieldStyle = string.Empty;

        // Bilder, Container, Felder
        public string[] BildNamen = new string[9999];
        public string[] BildBackgroundPicture = new string[9999];
        /// <summary>
        /// Starts as an empty array, not null, so Length is 0 until containers are assigned.
        /// </summary>
        public string[] ContainerNames = new string[0];
        public List<Feld> fieldProperties = new List<Feld>();
        public List<ContainerData> loadedContainers = new List<ContainerData>();
        public List<GestureConfiguration> gestureConfigurations = new List<GestureConfiguration>();
        public int Startbild;

        // Sprachen und Texte
        public short LanguageCount = 1;
        public int AktuelleSprache;
        public Hashtable FieldTextList = new Hashtable();
        public Hashtable InfoTextList = new Hashtable();
        public Hashtable NotificationTextList = new Hashtable();
        public int MeldeStatistikTexteStart;
        public byte SprachUmSchaltung;

        // VDF
        public PV_Struct[,] VDF = new PV_Struct[256, 256];
        public string[] GruppenNamen = new string[256];
        public byte[] GroupReserved = new byte[256];
        public byte VDF_Remanent;
        public byte VDF_GlobalMemory;
        public byte VDFSichern;
        public byte Zeit_VDF_REMOTE;

        // Kanäle
        public short[,] Kanal = new short[MaxKanäle + 1, 21];
        public string[] RemoteName = new string[MaxKanäle + 1];
        public string[] RemotePort = new string[MaxKanäle + 1];
        public string[] RemoteZusatz = new string[MaxKanäle + 1];
        public string[] Channel_Alias_Names = new string[MaxKanäle + 1];
        public List<DBConnection> dbConnections = new List<DBConnection>();

        // System-PVs
        public PVADR Sprache_PV = new PVADR();
        public PVADR TagMon = new PVADR();
        public PVADR StdMin = new PVADR();
        public PVADR BildNr_PV = new PVADR();
        public PVADR RemoteBildNr_PV = new PVADR();
        public PVADR FeldNR_PV = new PVADR();
        public PVADR Layer_PV = new PVADR();
        public PVADR ProtokollPV = new PVADR();
        public PVADR Systemereignisse_PV = new PVADR();
        public PVADR SystemTimer_PV = new PVADR();
        public PVADR VDF_Auffrischen_PV = new PVADR();

        // Meldesystem
        public byte Melde;
        public PVADR MeldeBits_PV = new PVADR();
        public PVADR MeldeQuittierung_PV = new PVADR();
        public PVADR MeldeRückmeldung_PV = new PVADR();
        public PVADR MeldeSammelMeldung_PV = new PVADR();
        public PVADR MeldeFernSammelquittierung_PV = new PVADR();
        public PVADR MeldeBildMeldung_PV = new PVADR();
        public PVADR MeldeAkustikMeldung_PV = new PVADR();
        public int MeldeSammelVon;
        public int MeldeSammelBis;
        public string MeldeArchiv = string.Empty;
        public string Meldeordner = string.Empty;
        public byte MeldeProtoDatei;
        public byte MeldeProtoDrucker;
        public int MeldeSprache;
        public string MeldeDBConnection = string.Empty;
        /// <summary>
        /// These five arrays all have 16 entries, indices 0 to 15.
        /// </summary>
        public int[] MeldeVonZeile = new int[16];
        public int[] MeldeBisZeile = new int[16];
        public int[] MeldeVGFarbe = new int[16];
        public int[] MeldeHGFarbe = new int[16];
        public string[] MeldeBezBereich = new string[16];
        /// <summary>
        /// 2 x 4097 addresses, with the second index running from 0 to 4096. MeldeExtra below has
        /// the same 4097 entries, so one index fits both.
        /// </summary>
        public PVADR[,] MeldePV = new PVADR[2, 4097];
        public string[] MeldeExtra = new string[4097];

        // Rezepte und Protokolle
        public byte Rezept;
        public byte Rezept_Aktualisieren;
        public string RezeptOrdner = string.Empty;
        public string Rezept_DBConnection = string.Empty;
        /// <summary>
        /// Each recipe array has 17 entries, indices 0 to 16. The Protok arrays below use the same
        /// size, except Protok8, which has 3.
        /// </summary>
        public byte[] Rezept1 = new byte[17];
        public byte[] Rezept2 = new byte[17];
        public byte[] Rezept3 = new byte[17];
        public short[] Rezept4 = new short[17];
        public short[] Rezept5 = new short[17];
        public byte Proto;
        public byte[] Protok1 = new byte[17];
        public short[] Protok5 = new short[17];
        public string[] Protok6 = new string[17];
        public byte[] Protok8 = new byte[3];
        public string[] DB_Protokollsegmente = new string[17];

        // Protokollierung
        public byte Sys_LOG;
        public byte Bedien_LOG;
        public string LOG_Kat = string.Empty;
        public string LOG_DBConnection = string.Empty;

        // Optionen
        public byte TCPIP_Server;
        public byte IsoServer;
        public byte Modbusserver;
        public byte SNMPServer;
        public byte SNMPTrapServer;
        public byte SCServer;
        public byte BACNETServer;
        public byte FB;
        public int Scripte;
        public int Systemtakt;
        public byte Hardcopy;
        public byte MehrfachInstanzen;
        public byte WinMenüSperren;
        public byte SymboleEntladen;
        public byte KleineStatusleiste;
        public byte OhneStatusleiste;
        public string Tastenkombination_StatusLeiste = string.Empty;
        public byte idlePictureNr;
        public byte idlePictureTime;
        public byte Idle_Blocker;
        public byte MenueInActive;
        public byte PasswortVerwaltung;
        /// <summary>
        /// 11 entries that start null. Berechtigung below differs: its 32 entries start as empty
        /// strings.
        /// </summary>
        public string[] PassWort = new string[11];
        // die Texte der 32 Berechtigungen (der Ausdruck nennt jede)
        public string[] Berechtigung = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Repeat(string.Empty, 32));
        /// <summary>
        /// Read once at construction from the system temp path, which ends with a directory
        /// separator. A later change of the environment is not followed.
        /// </summary>
        public string TempOrd = System.IO.Path.GetTempPath();
        public byte useInfoText;
        public byte useHTML;
        public byte useAdminTool;
        public byte WindowMode;
        public byte markInvalidOnlineValues;
        public byte SpeechRecognition;
        public byte GSM_Receive;
        public byte logoutUser;
        public byte EingaberahmenUnSichtbar;
        public byte HideMouse;
        public string Info_Bezeichnung = string.Empty;
        public string Info_Firma = string.Empty;
        public string Info_Sitz = string.Empty;
        public string Info_Name = string.Empty;
        public string Trennzeichen = ";";

        /// <summary>
        /// Created with the defaults of WebRemoteSettings, so a new project never starts with null
        /// web settings.
        /// </summary>
        public WebRemoteSettings webRemoteSettings = new WebRemoteSettings();
    }

    /// <summary>Einstellungen des Web-Zugangs (HTML-Export) eines Projekts.</summary>
    public class WebRemoteSettings
    {
        /// <summary>
        /// language and initialPicture default to 1, and httpPort defaults to 80, the standard HTTP
        /// port. wsPort is 0 and wsServer is empty until they are set.
        /// </summary>
        public int language = 1;
        public bool allowInput;
        public List<int> pictures = new List<int>();
        public int initialPicture = 1;
        public bool httpEnabled;
        public bool httpSEnabled;
        public int httpPort = 80;
        public string wsServer = string.Empty;
        public int wsPort;
    }
}
