/*
 * Holds the editor's process-wide static state (paths, editor options, the open project, caches,
 * name tables) and small helpers that every window calls directly. The byte, bit and version
 * helpers keep the same encodings as the runtime, so values written by the editor read back the
 * same there. The project's changed state lives only in m_ChangeFlag and is set through
 * SetChangeFlag, which also refreshes the main window title. Window positions are kept in
 * FormStates.xml in the system folder, with one element per form name plus suffix; files and PDFs
 * are opened with the system's default program, with a separate path under Mono on Unix.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Globale Daten und Hilfsfunktionen des Editors (Modul). Dateien, die auch die Laufzeit liest,
    /// folgen deren ModGlobal.
    /// </summary>
    [StandardModule]
    internal static partial class GlobalFile
    {
        /// <summary>
        /// One entry of h_GlobalNames: for a whole variable Offset is -1 and Bitanzahl is 16; for a
        /// named bit, Offset is the bit number, Bitanzahl is 1 and VarTyp is 1.
        /// </summary>
        public struct h_GlobalNames_Entry
        {
            public string Name;
            public int GR;
            public int PV;
            public int Offset;
            public int Anzahl;
            public int Bitanzahl;
            public int VarTyp;
        }

        public struct ChannelName
        {
            public string Name;
            public string IniFileName;
            public int KanalNR;
            public int SortNR;
            public int HelpTopic;
            public int CalrozoVersion;
        }

        public const int constMaxChannels = 16;
        public static int MaxSprache = 10;

        public static CSprachen Language = new CSprachen();
        public static frmMain frmMain0;
        public static frmPictureListe frmPictureListe0;
        public static frm_ProjectTreeview frm_ProjectTreeview0;
        public static frmProperties frmProperties0;
        public static frmFeldExplorer frmFeldExplorer0;
        public static frmToolBox frmToolbox0;

        // Pfade
        public static string AppPath = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// StyleDirectory is built from this value once, when the class is initialized, so
        /// assigning SysPath later does not move it; FormStateDatei builds its path from SysPath on
        /// every call and does follow such a change.
        /// </summary>
        public static string SysPath = AppPath;
        public static string SymbolPath = string.Empty;
        public static string DefaultProjectDirectory = Path.Combine(AppPath, "Projekte") + Path.DirectorySeparatorChar;
        // Feldstile (Feld -> Stile): ein Ordner im Systemordner, da frmStyles jede Datei seines Ordners als Stil liest und schreibt
        public static string StyleDirectory = Path.Combine(SysPath, "Styles");
        public static string SymbolDirectory = string.Empty;
        public static string importToPath = string.Empty;
        public static string importPath = string.Empty;
        public static string exportPath = string.Empty;
        public static string exportSourcePath = string.Empty;
        public static string openProjectPath = string.Empty;
        public static string startProjectPath = string.Empty;
        public static string saveProjectAsPath = string.Empty;
        public static string deleteProjectPath = string.Empty;
        public static string copyPath = string.Empty;
        public static string ImportVDFGroupPath = string.Empty;
        public static string RemoteDisplayExecutablePath = string.Empty;
        public static bool EditSymbolsDefaultApp;

        // Proxy
        public static bool UseProxy;
        public static string ProxyIP = string.Empty;
        public static string ProxyUser = string.Empty;
        public static string ProxyPwd = string.Empty;
        public static string ProxyDomain = string.Empty;
        // Hilfe -> Update: Adresse der Updatedateien (CALLAROVersionInfo.txt und die Dateien)
        public static string UpdateURL = "https://updates.example/update_callaro/";

        // Editoreinstellungen
        public static int RasterAbstand = 10;
        public static bool RasterVisible;
        public static bool SnapToGrid;
        public static bool ShowToolTips = true;
        public static bool ConfirmOverwriteSymbols = true;
        public static bool ConfirmDeleteSymbols = true;
        public static byte IntelliVDFSensitivity;
        public static bool IntelliVDFActive;
        public static bool VarWiz_active;
        public static bool VarWiz_OverwriteGlobalnames;
        public static bool VarWiz_CreateGlobalnames;
        public static bool VarWiz_ExpertMode;
        public static bool VarWiz_DataRangeManually;
        public static bool VarWiz_RegisterPlaceholder;
        public static Color BorderColorLight = Color.FromArgb(255, 224, 224, 224);
        public static Color BorderColorLightLight = Color.White;
        public static Color BorderColorDark = Color.FromArgb(255, 128, 128, 128);
        public static Color BorderColorDarkDark = Color.FromArgb(255, 64, 64, 64);

        // Skripte und globale Namen
        public static bool Script_use_GlobalNames = true;
        public static bool Script_use_Intellisense = true;
        public static bool Script_use_AutoFormat = true;
        public static bool Script_use_AutoCompleter = true;
        public static string glb_Script_GlobalNamen_Prefix = "##";
        public static string glb_Script_GlobalNamen_Suffix = "##";
        /// <summary>
        /// Keyed and sorted by global name; when a name occurs twice, the entry written last
        /// replaces the earlier one.
        /// </summary>
        public static SortedList h_GlobalNames = new SortedList();

        // Projektdaten
        public static Projekt_Type glbProject = new Projekt_Type();
        public static Layer[] Layers = new Layer[16];
        // die Kanaltreiber unter ihrer Treibernummer
        public static ChannelName[] ChannelNames = new ChannelName[256];
        /// <summary>
        /// GLB_FB_LIST holds structFB items, and Save_FB_XML_to_Project writes them out in list
        /// order.
        /// </summary>
        public static RecentProjectList recentProjects = new RecentProjectList();
        public static ArrayList GLB_FB_LIST = new ArrayList();
        public static List<Feld> fieldDefaults = new List<Feld>();
        public static Dictionary<string, Image> SymbolCACHETable = new Dictionary<string, Image>();

        public static ArrayList fb_Types_List = new ArrayList();
        public static Dictionary<string, string> FontReplacementTable = new Dictionary<string, string>();
        public static List<string> UnavailableFonts = new List<string>();
        public static string OldGroup2Import = string.Empty;
        public static string EditorPwdHash = string.Empty;
        public static string pw_GLB = string.Empty;
        public static string glbSavedEditorVersion = string.Empty;
        public static bool glb_saveHTML;
        public static bool IgnoreTreeviewFresh;
        /// <summary>
        /// Cleared by GenerateGlobalNameHastable after it rebuilds h_GlobalNames.
        /// </summary>
        public static bool h_GlobalNames_Update;
        public static bool NoOnlineConnection;
        public static bool GlobalRestartFlag;
        public static int MarkerMode;
        public static int MarkerSize = 5;
        public static Color MarkerColor = Color.Red;
        public static int RubberBandMode;
        public static int IntelliVDFScope;

        /// <summary>
        /// Read only through ChangeFlag() and written only through SetChangeFlag, so the title
        /// cannot fall out of step with it.
        /// </summary>
        private static bool m_ChangeFlag;

        /// <summary>Merkt, dass das Projekt geändert ist; der Titel des Hauptfensters zeigt es.</summary>
        public static void SetChangeFlag(bool flag)
        {
            bool alt = m_ChangeFlag;
            m_ChangeFlag = flag;
            // The title is redrawn only when the value actually changes, so repeated
            // SetChangeFlag(true) calls after each edit cost nothing.
            if (alt != flag) SetMainTitle();
        }

        public static bool ChangeFlag()
        {
            return m_ChangeFlag;
        }

        /// <summary>Hängt eine Meldung mit Zeitstempel an ErrorLog.txt im Programmordner an.</summary>
        public static void WriteToErrorLog(string text)
        {
            try
            {
                // Exceptions are swallowed so that logging from inside a catch block can never
                // throw a second time.
                File.AppendAllText(Path.Combine(AppPath, "ErrorLog.txt"), DateTime.Now.ToString() + " " + text + Environment.NewLine);
            }
            catch (Exception)
            {
            }
        }

        // Bit 0 - 15 testen, setzen, löschen (Bits werden von 0 ab gezählt), wie in der Laufzeit
        public static bool IsBit16(int iValue, int BitOffset)
        {
            // Offsets above 15 count as not set; this also makes ClearBit16 return such values
            // unchanged.
            if (BitOffset > 15) return false;
            return (iValue & (1 << BitOffset)) != 0;
        }

        public static short SetBit16(ref short iValue, byte BitOffset)
        {
            // For an offset above 15 the result is 0, not the original value. Only the return
            // value carries the result, so callers must assign it. Example: value 0x0001 with
            // offset 15 gives 0x8001, which as a short is -32767.
            if (BitOffset > 15) return 0;
            return unchecked((short)(iValue | (1 << BitOffset)));
        }

        public static short ClearBit16(ref short iValue, byte BitOffset)
        {
            // A bit that is already clear returns the value as it is; otherwise the mask ~(1 << n)
            // removes only that bit, e.g. 0x8001 with offset 0 gives 0x8000.
            if (!IsBit16(iValue, BitOffset)) return iValue;
            return unchecked((short)(iValue & ~(1 << BitOffset)));
        }

        // Byte pos (0 = niederwertig) einer Zahl
        public static byte I2B(int value, int pos)
        {
            // BitConverter uses the machine's byte order, which is little-endian on common
            // platforms; there I2B(0x1234, 1) is 0x12. A pos outside 0..3 throws
            // IndexOutOfRangeException.
            return BitConverter.GetBytes(value)[pos];
        }

        // Byte1 = niederwertig
        public static short B2I(byte Byte1, byte Byte2)
        {
            // On a little-endian machine B2I(0x34, 0x12) is 0x1234; B2L reads its four bytes in
            // the same order.
            return BitConverter.ToInt16(new byte[] { Byte1, Byte2 }, 0);
        }

        public static int B2L(byte Byte1, byte Byte2, byte Byte3, byte Byte4)
        {
            return BitConverter.ToInt32(new byte[] { Byte1, Byte2, Byte3, Byte4 }, 0);
        }

        public static Color Int2Color(int Farbe)
        {
            // Alpha comes from the top byte, so a plain 0xRRGGBB value with no alpha set gives a
            // fully transparent color.
            return Color.FromArgb(Farbe);
        }

        public static string GetHTMLColor(Color c)
        {
            // Rebuilding from R, G and B drops both alpha and the known-color name, so ToHtml
            // returns the "#RRGGBB" form rather than a color name.
            return ColorTranslator.ToHtml(Color.FromArgb(c.R, c.G, c.B));
        }

        public static string MakeStringFromPV(PVADR pv)
        {
            return pv == null ? string.Empty : pv.ToString();
        }

        public static PVADR MakePVFromString(string s)
        {
            return new PVADR(s);
        }

        public static int Version_2_INT(string version)
        {
            // wie ModGlobal der Laufzeit: je Teil ein Byte, leer = 11.2.0.1
            if (version == null || version.Trim().Length == 0) return 0xB020001;
            // Each part becomes one byte, with the first part ending up in the top byte. Example:
            // "3.1.2" gives 3, 1, 2, and the missing fourth part is 0, so the result is
            // 0x03010200. Conversion.Val reads "2a" as 2, and a part of 256 keeps only its low
            // byte, 0.
            string[] Teile = version.Split('.');
            int retValue = 0;
            for (int i = 0; i < 4; i++)
            {
                int tmp = i < Teile.Length ? (int)Conversion.Val(Teile[i]) : 0;
                retValue = (retValue << 8) | (tmp & 0xFF);
            }
            return retValue;
        }

        // die Kanäle eines Projekts (Projekt_Type.Kanal)
        public static int GetChannelCount()
        {
            // Channels are counted from index 0 to MaxKanäle inclusive, hence the + 1.
            return Projekt_Type.MaxKanäle + 1;
        }

        public static int[] CreateCRC32Table()
        {
            // The standard reflected CRC-32 table with polynomial 0xEDB88320: one entry for each
            // possible low byte, each built by eight shift-and-xor steps.
            int[] table = new int[256];
            for (int i = 0; i < 256; i++)
            {
                uint c = (uint)i;
                for (int j = 0; j < 8; j++)
                    c = (c & 1) != 0 ? 0xEDB88320u ^ (c >> 1) : c >> 1;
                table[i] = unchecked((int)c);
            }
            return table;
        }

        public static string GetCRC32(string fileName, int[] crc32Table)
        {
            // Uses the usual CRC-32 start value and final inversion. The whole file is read into
            // memory, a missing file throws, and an empty file yields "00000000". The result is
            // eight upper-case hex digits.
            uint crc = 0xFFFFFFFFu;
            foreach (byte b in File.ReadAllBytes(fileName))
                crc = unchecked((uint)crc32Table[(crc ^ b) & 0xFF]) ^ (crc >> 8);
            return (crc ^ 0xFFFFFFFFu).ToString("X8");
        }

        // A = 0, B = 1, ..., Z = 25, AA = 26, ...
        public static string Number_2_AlphabetString(int zahl)
        {
            string s = string.Empty;
            // The +1 turns the 0-based input into bijective base 26, where there is no zero digit.
            // Example: 27 becomes 28; 27 % 26 = 1 gives 'B', 27 / 26 = 1, then 0 gives 'A', so the
            // result is "AB". Any input below 0 returns an empty string.
            zahl += 1;
            while (zahl > 0)
            {
                int r = (zahl - 1) % 26;
                s = (char)('A' + r) + s;
                zahl = (zahl - 1) / 26;
            }
            return s;
        }

        // Kopiert einen Ordner mit Unterordnern; false, wenn etwas nicht kopiert werden konnte.
        public static bool copyDir(string quelle, string ziel)
        {
            try
            {
                // Existing files in the target are overwritten. If a file in this folder cannot be
                // copied, the remaining files and subfolders of this folder are skipped, but
                // sibling folders are still copied, because &= always makes the recursive call.
                Directory.CreateDirectory(ziel);
                foreach (string f in Directory.GetFiles(quelle))
                    File.Copy(f, Path.Combine(ziel, Path.GetFileName(f)), true);
                bool ok = true;
                foreach (string d in Directory.GetDirectories(quelle))
                    ok &= copyDir(d, Path.Combine(ziel, Path.GetFileName(d)));
                return ok;
            }
            catch (Exception ex)
            {
                WriteToErrorLog(ex.ToString());
                return false;
            }
        }

        public static Font GetFontWithSupportedFontStyle(string fontName)
        {
            // The FontFamily constructor throws for a font name that is not installed. Styles are
            // tried in a fixed order, and the first one the family supports is returned at 10 pt;
            // the generic sans-serif font is used only when none of them is available.
            FontFamily ff = new FontFamily(fontName);
            foreach (FontStyle st in new[] { FontStyle.Regular, FontStyle.Bold, FontStyle.Italic, FontStyle.Bold | FontStyle.Italic })
                if (ff.IsStyleAvailable(st)) return new Font(ff, 10f, st);
            return new Font(FontFamily.GenericSansSerif, 10f);
        }

        public static void DrawImage(Graphics g, Image img, int x, int y, int w, int h, bool grau = false)
        {
            // A null image draws nothing and raises no error.
            if (img == null) return;
            g.DrawImage(img, new Rectangle(x, y, w, h));
        }

        /// <summary>Übersetzt Text und Steuerelemente eines Fensters, deren Text ein Schlüssel (*...) ist.</summary>
        public static void SetLanguageInForm(Control c)
        {
            // Only texts starting with "*" are treated as language keys; all other texts stay as
            // they are. Recursion reaches every control in Controls collections, but not items
            // such as menu or toolbar entries, which are not controls.
            if (c.Text != null && c.Text.StartsWith("*")) c.Text = Language.GetString(c.Text);
            foreach (Control child in c.Controls) SetLanguageInForm(child);
        }
    
        private static string FormStateDatei()
        {
            return Path.Combine(SysPath, "FormStates.xml");
        }

        /// <summary>Speichert Lage, Größe und Zustand eines Fensters (je Name und Zusatz).</summary>
        public static void SaveFormState(Form f, string zusatz = "")
        {
            try
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                if (File.Exists(FormStateDatei())) doc.Load(FormStateDatei());
                else doc.AppendChild(doc.CreateElement("FormStates"));
                // The suffix allows one form class to keep separate positions for different uses.
                string name = f.Name + zusatz;
                System.Xml.XmlElement e = (System.Xml.XmlElement)doc.DocumentElement.SelectSingleNode("Form[@Name='" + name + "']");
                if (e == null)
                {
                    e = doc.CreateElement("Form");
                    e.SetAttribute("Name", name);
                    doc.DocumentElement.AppendChild(e);
                }
                // For a maximized or minimized form, RestoreBounds is saved, so that restoring it
                // later gives back the normal size instead of the full-screen one.
                Rectangle r = f.WindowState == FormWindowState.Normal ? f.Bounds : f.RestoreBounds;
                e.SetAttribute("Bounds", r.X + ";" + r.Y + ";" + r.Width + ";" + r.Height);
                e.SetAttribute("State", ((int)f.WindowState).ToString());
                doc.Save(FormStateDatei());
            }
            catch (Exception ex)
            {
                WriteToErrorLog(ex.ToString());
            }
        }

        public static void LoadFormState(Form f, string zusatz = "")
        {
            try
            {
                if (!File.Exists(FormStateDatei())) return;
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.Load(FormStateDatei());
                System.Xml.XmlElement e = (System.Xml.XmlElement)doc.DocumentElement.SelectSingleNode("Form[@Name='" + f.Name + zusatz + "']");
                if (e == null) return;
                string[] b = e.GetAttribute("Bounds").Split(';');
                // StartPosition must be Manual before Bounds is set; otherwise the form would
                // place itself again when it is shown.
                f.StartPosition = FormStartPosition.Manual;
                f.Bounds = new Rectangle(int.Parse(b[0]), int.Parse(b[1]), int.Parse(b[2]), int.Parse(b[3]));
                // Only Maximized is restored; a form saved as minimized opens in the normal state
                // at the saved bounds. Malformed Bounds data is caught and logged.
                if (e.GetAttribute("State") == ((int)FormWindowState.Maximized).ToString()) f.WindowState = FormWindowState.Maximized;
            }
            catch (Exception ex)
            {
                WriteToErrorLog(ex.ToString());
            }
        }

        public static string GetHelpFile()
        {
            return Path.Combine(AppPath, "Help", "Help.pdf");
        }

        /// <summary>Öffnet die Hilfe (PDF) an der Seite des Themas.</summary>
        public static void CallHelp(Control c, int topic)
        {
            ShowPDF(GetHelpFile(), topic.ToString());
        }

        public static void ShowPDF(string datei, string seite)
        {
            // A missing file is reported through a localized message box instead of being passed
            // to the system, where starting it would fail.
            if (!File.Exists(datei))
            {
                Interaction.MsgBox(Language.GetString("*FileNotFound") + " " + datei, MsgBoxStyle.Exclamation);
                return;
            }
            OpenWithDefaultApp(datei);
        }

        /// <summary>Öffnet eine Datei oder Adresse mit dem Programm des Systems (Monos Process.Start
        /// startet unter Linux keines: dort xdg-open).</summary>
        public static void OpenWithDefaultApp(string ziel)
        {
            // The path is put in quotes so that xdg-open gets a path containing spaces as one
            // argument.
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                System.Diagnostics.Process.Start("xdg-open", "\"" + ziel + "\"");
            else
                System.Diagnostics.Process.Start(ziel);
        }

        /// <summary>Das Panel, in dem das Raster die Zelle bearbeitet (EditingPanel). Monos DataGridView hat keins
        /// (NotImplementedException) und legt das Bearbeitungselement selbst ins Raster: dort trägt dieses die Knöpfe.</summary>
        public static Control EditingPanel(DataGridView grid)
        {
            // The type "Mono.Runtime" exists only under Mono, which makes this check a runtime
            // test.
            if (Type.GetType("Mono.Runtime") == null) return grid.EditingPanel;
            // Falls back to the grid itself when no cell is currently being edited.
            return grid.EditingControl ?? grid;
        }

        /// <summary>Kopiert die markierten Zellen tabulatorgetrennt in die Zwischenablage.</summary>
        public static void copyFromGridToClipBoard(ref DataGridView grid)
        {
            DataObject d = grid.GetClipboardContent();
            // A null result is skipped, so the clipboard keeps its earlier content when the grid
            // gives nothing to copy.
            if (d != null) Clipboard.SetDataObject(d);
        }

        /// <summary>Fügt tabulatorgetrennten Text ab der aktuellen Zelle ein.</summary>
        public static void PasteFromClipBoardToGrid(ref DataGridView grid)
        {
            if (grid.CurrentCell == null || !Clipboard.ContainsText()) return;
            // Trailing line breaks are trimmed first so that the final newline of copied data does
            // not make an empty last row; splitting on '\n' and then trimming '\r' on each line
            // handles both LF and CRLF text.
            string[] zeilen = Clipboard.GetText().TrimEnd('\r', '\n').Split('\n');
            int r0 = grid.CurrentCell.RowIndex;
            int c0 = grid.CurrentCell.ColumnIndex;
            // Pasting never adds rows or columns: anything beyond the grid is dropped. Example:
            // two lines of three values pasted at column 4 of a five-column grid fill only column
            // 4 of the two rows. Read-only cells are skipped, and every value is stored as a
            // string.
            for (int i = 0; i < zeilen.Length && r0 + i < grid.RowCount; i++)
            {
                string[] werte = zeilen[i].TrimEnd('\r').Split('\t');
                for (int j = 0; j < werte.Length && c0 + j < grid.ColumnCount; j++)
                {
                    if (!grid[c0 + j, r0 + i].ReadOnly) grid[c0 + j, r0 + i].Value = werte[j];
                }
            }
        }
    }
}
