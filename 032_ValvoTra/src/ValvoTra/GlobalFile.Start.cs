/*
 * Starts the editor and restores its saved state. Main ensures the system folder exists and reads
 * the language first, then fills the channel names and layers. It loads recent projects, field
 * types, the main window, field templates and the font table, and then the remaining editor
 * settings. Those settings include menu shortcuts, so they need the main window to exist. Main
 * then builds the dock windows and blocks in the main window's modal loop. XOREncryptDecrypt is a
 * standalone helper for channel passwords.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    internal static partial class GlobalFile
    {
        /// <summary>
        /// Start des Editors (vom Timer des Startfensters): Ebenen, zuletzt geöffnete Projekte und
        /// Feldvorlagen laden, die Andockfenster anlegen und das Hauptfenster zeigen, bis es geschlossen wird.
        /// </summary>
        public static void Main()
        {
            // CreateDirectory does nothing when the folder already exists, so every later read and
            // write under SysPath can assume the folder is there.
            Directory.CreateDirectory(SysPath);
            // The language is set before any form is constructed.
            LoadEditorLanguage();
            // die Kanaltreiber mit ihren Namen (Channel), angeboten in der Reihenfolge ihrer Nummern; eine Einstellungsdatei kennt der Editor zu keinem
            for (int i = 0; i < ChannelNames.Length; i++)
            {
                // A driver number whose name comes back as "-" is stored with an empty name, but
                // its slot, channel number and sort number are still filled.
                string name = Channel.DRANETRANumberToName(i);
                ChannelNames[i] = new ChannelName { Name = name == "-" ? string.Empty : name, KanalNR = i, SortNR = i, IniFileName = string.Empty };
            }
            // Each slot gets a Layer built with its own index before Layer.LoadFromXML runs, so
            // the array holds no null entries at that point.
            for (int i = 0; i < Layers.Length; i++)
                Layers[i] = new Layer(i);
            Layer.LoadFromXML();
            recentProjects.loadFromXML();
            Load_FB_Types();
            // The main window must exist before LoadEditorSettings, because that method assigns
            // shortcuts to its menu items.
            frmMain0 = new frmMain();
            loadFieldDefaults();
            BuildFontReplacementTable();
            LoadEditorSettings();
            frmPictureListe0 = new frmPictureListe();
            frmProperties0 = new frmProperties();
            frmFeldExplorer0 = new frmFeldExplorer();
            frmToolbox0 = new frmToolBox();
            frm_ProjectTreeview0 = new frm_ProjectTreeview();
            StartUp = true;
            // ShowDialog blocks until the main window closes, so Main returns only after the
            // editor is closed.
            frmMain0.ShowDialog();
        }

        /// <summary>
        /// Sprache des Editors aus VSettings.xml (EditorSettings/Sprache, wie frmEditorSettings sie
        /// speichert; ohne Eintrag Deutsch) und ihre Texte aus Sprachen.txt neben dem Programm.
        /// </summary>
        public static void LoadEditorLanguage()
        {
            string datei = Path.Combine(SysPath, "VSettings.xml");
            int sprache = 0;
            if (File.Exists(datei))
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.Load(datei);
                // The null-conditional indexers give null when any of the three elements is
                // missing, and the language then stays at 0.
                System.Xml.XmlNode n = doc["ValvoTra_Settings"]?["EditorSettings"]?["Sprache"];
                // If the text is not a number, TryParse sets sprache to 0, so a bad entry behaves
                // like a missing one.
                if (n != null) int.TryParse(n.InnerText, out sprache);
            }
            Language.Sprache = (Lang)sprache;
            Language.ReLoad_Sprache(Path.Combine(AppPath, "Sprachen.txt"));
        }

        /// <summary>
        /// Die übrigen Editoreinstellungen, wie frmEditorSettings.storeSettings sie in VSettings.xml
        /// schreibt (Schalter als -1/0); ohne Eintrag bleibt die Vorgabe.
        /// </summary>
        public static void LoadEditorSettings()
        {
            // The file is read again here, independently of LoadEditorLanguage. A missing file or
            // a missing EditorSettings element leaves every current value unchanged.
            string datei = Path.Combine(SysPath, "VSettings.xml");
            if (!File.Exists(datei)) return;
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(datei);
            System.Xml.XmlNode es = doc["ValvoTra_Settings"]?["EditorSettings"];
            if (es == null) return;
            // The path is resolved one element at a time below EditorSettings. For example,
            // "IntelliVDF/Scope" resolves to es["IntelliVDF"]["Scope"]. If any step is missing,
            // the result is null rather than an exception.
            Func<string, string> t = pfad =>
            {
                System.Xml.XmlNode n = es;
                foreach (string teil in pfad.Split('/')) n = n?[teil];
                return n?.InnerText;
            };
            // A missing or non-numeric entry returns the given default.
            Func<string, int, int> zahl = (pfad, vorgabe) => int.TryParse(t(pfad), out int z) ? z : vorgabe;
            // Flags are stored as numbers, and any nonzero value counts as true. The default is
            // passed in as -1 or 0. So "0" yields false, "-1" or "1" yields true, and a missing
            // entry keeps the current flag.
            Func<string, bool, bool> schalter = (pfad, vorgabe) => zahl(pfad, vorgabe ? -1 : 0) != 0;
            RasterVisible = schalter("RasterAktiv", RasterVisible);
            RasterAbstand = zahl("RasterAbstand", RasterAbstand);
            SnapToGrid = schalter("SnapToGrid", SnapToGrid);
            MarkerSize = zahl("FieldMarker/Size", MarkerSize);
            // The colour is stored as its signed ARGB integer and rebuilt from it. The current
            // colour's ToArgb value serves as the default.
            MarkerColor = System.Drawing.Color.FromArgb(zahl("FieldMarker/Color", MarkerColor.ToArgb()));
            MarkerMode = zahl("FieldMarker/Mode", MarkerMode);
            ShowToolTips = schalter("ToolTips", ShowToolTips);
            RubberBandMode = zahl("RubberBand", RubberBandMode);
            IntelliVDFActive = schalter("IntelliVDF/Active", IntelliVDFActive);
            IntelliVDFScope = zahl("IntelliVDF/Scope", IntelliVDFScope);
            IntelliVDFSensitivity = (byte)zahl("IntelliVDF/Sensitivity", IntelliVDFSensitivity);
            // Text settings fall back only when the element is absent. An element that is present
            // but empty overwrites the current value with an empty string.
            DefaultProjectDirectory = t("DefaultProjectDirectory") ?? DefaultProjectDirectory;
            StyleDirectory = t("StyleDirectory") ?? StyleDirectory;
            SymbolDirectory = t("SymbolDirectory") ?? SymbolDirectory;
            RemoteDisplayExecutablePath = t("RemoteDisplayExecutablePath") ?? RemoteDisplayExecutablePath;
            EditSymbolsDefaultApp = schalter("SymbolLibrary/editSymbolsDefaultApp", EditSymbolsDefaultApp);
            ConfirmOverwriteSymbols = schalter("SymbolLibrary/confirmOverwriteSymbols", ConfirmOverwriteSymbols);
            ConfirmDeleteSymbols = schalter("SymbolLibrary/confirmDeleteSymbols", ConfirmDeleteSymbols);
            VarWiz_CreateGlobalnames = schalter("AdressierungsAssistent/CreateGlobalnames", VarWiz_CreateGlobalnames);
            VarWiz_OverwriteGlobalnames = schalter("AdressierungsAssistent/OverwriteGlobalnames", VarWiz_OverwriteGlobalnames);
            VarWiz_active = schalter("AdressierungsAssistent/Active", VarWiz_active);
            VarWiz_ExpertMode = schalter("AdressierungsAssistent/ExpertMode", VarWiz_ExpertMode);
            VarWiz_DataRangeManually = schalter("AdressierungsAssistent/DataRangeManually", VarWiz_DataRangeManually);
            VarWiz_RegisterPlaceholder = schalter("AdressierungsAssistent/RegisterPlaceholder", VarWiz_RegisterPlaceholder);
            UseProxy = schalter("ProxySettings/UseProxy", UseProxy);
            ProxyIP = t("ProxySettings/IP") ?? ProxyIP;
            ProxyUser = t("ProxySettings/Usr") ?? ProxyUser;
            ProxyPwd = t("ProxySettings/Pwd") ?? ProxyPwd;
            ProxyDomain = t("ProxySettings/Domain") ?? ProxyDomain;
            NoOnlineConnection = schalter("ProxySettings/NoOnlineConnection", NoOnlineConnection);
            UpdateURL = t("UpdateURL") ?? UpdateURL;
            // Tastenkürzel der Menüpunkte unter den Namen, die storeSettings schreibt (Keys.ToString)
            foreach (var k in new (string, ToolStripMenuItem)[] {
                ("Project_Save", frmMain0.ProjectSaveToolStripMenuItem), ("Project_Print", frmMain0.ProjectPrintToolStripMenuItem),
                ("Project_Test", frmMain0.ProjectTestToolStripMenuItem), ("Picture_Edit", frmMain0.PictureEditToolStripMenuItem),
                ("Picture_Edit_StdApp", frmMain0.PictureEditStdAppToolStripMenuItem), ("Communication_Channel", frmMain0.CommunicationChannelToolStripMenuItem),
                ("Communication_VDF", frmMain0.CommunicationVDFToolStripMenuItem), ("PageView", frmMain0.AppearanceFullScreenToolStripMenuItem),
                ("Zoom2X", frmMain0.AppearanceZoom2xToolStripMenuItem), ("Zoom4X", frmMain0.AppearanceZoom4xToolStripMenuItem),
                ("SearchFields", frmMain0.FieldSearchToolStripMenuItem) })
                if (t("ShortCuts/" + k.Item1) != null) k.Item2.ShortcutKeys = (Keys)Enum.Parse(typeof(Keys), t("ShortCuts/" + k.Item1));
        }

        /// <summary>
        /// Feldvorlagen (Felder.default im Systemordner, eine Feldvorlage wie Felder/Stile sie
        /// speichern): je Feldtyp an seinem Platz der Vorlagenliste (CALLAROFieldStyle).
        /// </summary>
        public static void loadFieldDefaults()
        {
            // The list starts as 100 empty slots, one per field type position.
            fieldDefaults = new List<Feld>(new Feld[100]);
            string datei = Path.Combine(SysPath, "Felder.default");
            // CALLAROFieldStyle is only constructed when the file exists.
            List<Feld> vorlagen = File.Exists(datei) ? new CALLAROFieldStyle(datei).Fieldlist : null;
            // When there is no file, or the loaded list is null, the result is again 100 null
            // slots. Callers must therefore expect null entries.
            fieldDefaults = vorlagen ?? new List<Feld>(new Feld[100]);
        }

        // Kanalpasswörter: jedes Zeichen mit 129 verknüpft, wie die Treiber sie lesen (zweimal angewandt gibt den Text zurück).
        public static string XOREncryptDecrypt(string s)
        {
            // s must not be null, because its Length is read first.
            StringBuilder r = new StringBuilder(s.Length);
            // Each UTF-16 code unit is transformed on its own, so the length is preserved. For
            // example, 'A' (65) ^ 129 gives 192, and 192 ^ 129 gives 65 back.
            foreach (char c in s)
                r.Append((char)(c ^ 129));
            return r.ToString();
        }
    }
}
