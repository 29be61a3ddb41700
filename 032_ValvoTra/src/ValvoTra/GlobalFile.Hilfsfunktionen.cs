/*
 * Static helpers and shared state for the editor. They cover name lookups in the VDF table, number
 * and text conversions, file and registry-settings helpers, drawing helpers and a cache of rotated
 * symbol images. Most members read glbProject or frmMain0, so they give useful results only once a
 * project is loaded and the main form exists. GetSymbolFromCache fills SymbolCACHETable under a
 * key made of the lower-case name and the rotation, and ClearSymbolFromCache empties it. Grid
 * column widths are saved and restored per grid name through the Interaction settings store.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    internal static partial class GlobalFile
    {
        // Laufzeit-Editionen unter den Namen der Projektdateien.
        public static class enuProjectVersions
        {
            /// <summary>
            /// Each project-file name maps to one CALROZO_Version member; checkCALROZOVersion tests
            /// a bit mask against such a version.
            /// </summary>
            public const CALROZO_Version CALLARO_PROCESSCONTROL_NET = CALROZO_Version.CALROZO_DotNetCompactPlus;
            public const CALROZO_Version CALLARO_PPRO_NET = CALROZO_Version.CALROZO_DotNetPro;
            public const CALROZO_Version CALLARO_EXPERT_NET = CALROZO_Version.CALROZO_DotNet_Light;
            public const CALROZO_Version CALLARO_SERVER_NET = CALROZO_Version.CALROZO_DotNet_Server;
            public const CALROZO_Version CALLARO_EMBEDDED_NET = CALROZO_Version.CALROZO_DotNet_Embedded_C;
        }

        // Variablentyp eines globalen Namens (Werte wie VDF_VarTypen der Laufzeit).
        public enum E_VarTyp
        {
            E_NotSet = 0,
            E_Bit = 1,
            E_Byte = 2,
            E_Int = 3,
            E_DInt = 4,
            E_Real = 5,
            E_ASCII = 6,
            E_Word = 7
        }

        // Hilfeseiten (Seitenzahl im Hilfe-PDF).
        public static class HelpPage
        {
            public const int VDF_Item_Import_Export = 7530;
        }

        /// <summary>
        /// Each entry has the form "width x height" in pixels.
        /// </summary>
        public static string[] BildAuflösungen = new string[] { "320x240", "640x480", "800x600", "1024x768", "1280x800", "1280x1024", "1366x768", "1600x1200", "1920x1080" };
        public static string glb_Script_GlobalNamen_Invisible = "\t\t";
        public static bool StartUp = true;
        public static bool fieldsRenumbered;
        public static bool FontsReplaced;
        public static bool InvalidFontsUsed;
        public static int EditorPwdActive;
        public static List<string> InvalidFieldsFonts = new List<string>();
        public static List<Feld> FieldClipBoard = new List<Feld>();
        /// <summary>
        /// One slot per channel index from 0 to constMaxChannels; each slot is null until a list is
        /// assigned to it.
        /// </summary>
        public static List<PV_Struct>[] Online_Entrys = new List<PV_Struct>[constMaxChannels + 1];

        /// <summary>Alle installierten Schriften, in Kleinbuchstaben.</summary>
        public static string[] InstalledFonts
        {
            // Builds a new font collection on every get, so repeated reads enumerate the system
            // fonts again. Compare lower-case names against the result.
            get
            {
                List<string> l = new List<string>();
                foreach (FontFamily ff in new InstalledFontCollection().Families)
                    l.Add(ff.Name.ToLower());
                return l.ToArray();
            }
        }

        /// <summary>Setzt die Pfade, die am Projektordner hängen, nach einem Wechsel des Projekts.</summary>
        public static void updatePaths()
        {
            // An empty project path leaves SymbolPath unchanged. The trailing separator lets
            // callers append a file name directly.
            if (glbProject.Path.Length > 0)
                SymbolPath = Path.Combine(glbProject.Path, "VISSYMBO") + Path.DirectorySeparatorChar;
        }

        public static void SetMainTitle()
        {
            // The project name appears only when it is non-empty, and " *" is added while
            // ChangeFlag reports unsaved changes. Nothing happens before the main form exists.
            if (frmMain0 != null)
                frmMain0.Text = "CALLARO Editor" + (glbProject.Projectname.Length > 0 ? " - " + glbProject.Projectname : "") + (ChangeFlag() ? " *" : "");
        }

        public static void ShowInfo(string text)
        {
            if (frmMain0 != null && frmMain0.Label3 != null)
                frmMain0.Label3.Text = text;
        }

        /// <summary>Name der Prozessvariable (Bitname oder globaler Name), leer wenn sie keinen hat.</summary>
        public static string MakeInfoFromPV(PVADR pv)
        {
            return sMakeInfoFromPV(pv, ref glbProject.VDF);
        }

        public static string tMakeInfoFromPV(PV_Struct pv)
        {
            // Offset 0 makes sMakeInfoFromPV return the global name, never a bit name.
            return MakeInfoFromPV(new PVADR(pv.GR, pv.PV, 0, 0));
        }

        public static string tMakeInfoFromPV(PVADR pv)
        {
            return MakeInfoFromPV(pv);
        }

        public static string sMakeInfoFromPV(PVADR pv, ref PV_Struct[,] vdf)
        {
            // A null address, a null table or a group or PV outside the table's bounds gives an
            // empty string instead of an exception.
            if (pv == null || vdf == null || pv.GR < 0 || pv.PV < 0 || pv.GR >= vdf.GetLength(0) || pv.PV >= vdf.GetLength(1))
                return string.Empty;
            PV_Struct s = vdf[pv.GR, pv.PV];
            // Offsets 1 to 15 select a bit name, so GR 2, PV 5, Offset 3 returns BitNamen[3] of
            // that variable. Offset 0 or above 15 returns GlobalName.
            string name = pv.Offset > 0 && pv.Offset <= 15 && s.BitNamen != null ? s.BitNamen[pv.Offset] : s.GlobalName;
            return name == null ? string.Empty : name.Trim();
        }

        public static bool IsPVString(string s)
        {
            // Needs exactly four numeric parts separated by '/', as in "1/2/3/4"; "1/2/3" gives
            // false.
            string[] t = s.Split('/');
            if (t.Length != 4) return false;
            foreach (string teil in t)
                if (!Versioned.IsNumeric(teil)) return false;
            return true;
        }

        /// <summary>Faktor als Formeltext der Felddaten (höchstens 30 Zeichen).</summary>
        public static string convertFaktor(float faktor)
        {
            // The invariant culture always writes '.' as the decimal point, so 0.5f becomes "0.5"
            // on every system. Longer results are cut to 30 characters.
            string s = faktor.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return s.Length > 30 ? s.Substring(0, 30) : s;
        }

        public static int Binary2Decimal(string bin)
        {
            int r = 0;
            // Reading stops at the first character that is neither 0 nor 1. "101x1" gives 5 and an
            // empty string gives 0.
            foreach (char c in bin.Trim())
            {
                if (c != '0' && c != '1') break;
                r = (r << 1) | (c - '0');
            }
            return r;
        }

        public static string Decimal2Binary(int wert)
        {
            return Convert.ToString(wert, 2);
        }

        public static string Decimal2Hex(int wert)
        {
            return Conversion.Hex(wert);
        }

        // Bits Position .. Position+Anzahl-1 eines Wortes.
        public static short GetBits16(ref short iValue, ref byte Position, ref byte Anzahl)
        {
            // Shifts the word right by Position and masks Anzahl bits. For example, 180 (10110100)
            // with Position 2 and Anzahl 3 gives 45 & 7 = 5.
            return (short)((iValue >> Position) & ((1 << Anzahl) - 1));
        }

        public static int GetLastNR_from_IP(string ip)
        {
            if (ip == null) return 0;
            int i = ip.LastIndexOf('.');
            return (int)Conversion.Val(i >= 0 ? ip.Substring(i + 1) : ip);
        }

        public static bool IsMACID(string address)
        {
            // Accepts six hex pairs separated by ':' or '-', and the two kinds may be mixed.
            // Surrounding whitespace is trimmed first.
            return System.Text.RegularExpressions.Regex.IsMatch(address.Trim(), "^([0-9A-Fa-f]{2}[:-]){5}[0-9A-Fa-f]{2}$");
        }

        /// <summary>Steht die MAC-Adresse schon bei einem Client der Whitelist?</summary>
        public static bool IsMacInList(string mac)
        {
            string datei = Path.Combine(glbProject.Path, "DotNet", "Whitelist.CFG");
            if (!File.Exists(datei)) return false;
            // The whole file is decrypted with cla3des.Decrypt, then searched case-insensitively
            // for the exact Address element holding the trimmed MAC. A missing file gives false.
            string inhalt = cla3des.Decrypt(File.ReadAllText(datei).Trim());
            return inhalt.IndexOf("<Address>" + mac.Trim() + "</Address>", StringComparison.OrdinalIgnoreCase) >= 0;
        }

        public static string GetCopyRightYear()
        {
            return DateTime.Now.Year.ToString();
        }

        public static bool IsUniCode(string Filename)
        {
            if (!File.Exists(Filename)) return false;
            using (FileStream fs = new FileStream(Filename, FileMode.Open, FileAccess.Read))
            {
                // Files shorter than two bytes count as not Unicode. Otherwise the result is true
                // only when the second byte is zero, as in little-endian UTF-16 text whose first
                // character is below 256.
                if (fs.Length < 2) return false;
                byte[] b = new byte[2];
                fs.Read(b, 0, 2);
                return b[1] == 0;
            }
        }

        public static void ChangeFileAttributes(string ordner)
        {
            // Walks all subfolders and sets every file to Normal, which clears read-only and
            // hidden attributes.
            foreach (string f in Directory.GetFiles(ordner, "*", SearchOption.AllDirectories))
                File.SetAttributes(f, FileAttributes.Normal);
        }

        /// <summary>Die Projektordner (Unterordner, ganzer Pfad), die eine Datei des Musters enthalten.</summary>
        public static object[] AddProjects(string ordner, string muster)
        {
            // Only direct subfolders are checked. A missing folder gives an empty array, and each
            // entry is a full path.
            List<object> l = new List<object>();
            if (Directory.Exists(ordner))
                foreach (string d in Directory.GetDirectories(ordner))
                    if (Directory.GetFiles(d, muster).Length > 0)
                        l.Add(d);
            return l.ToArray();
        }

        public static void GetImageWH(string datei, ref int w, ref int h)
        {
            // The image is disposed as soon as its size is read, so the file is not held open
            // afterwards.
            using (Image img = Image.FromFile(datei))
            {
                w = img.Width;
                h = img.Height;
            }
        }

        public static void OptimizeMemory()
        {
            // Forces a full garbage collection and does nothing else.
            GC.Collect();
        }

        public static Color BrightnessColor(Color c, int helligkeit)
        {
            // Scales each channel by helligkeit/128 and clamps it to 0..255, keeping alpha. With
            // 200, a red of 100 becomes 100*200/128 = 156; 128 leaves the colour unchanged.
            Func<int, int> k = v => Math.Max(0, Math.Min(255, v * helligkeit / 128));
            return Color.FromArgb(c.A, k(c.R), k(c.G), k(c.B));
        }

        public static void DrawEffect(ref Graphics g, FieldEffect e, int x, int y, int w, int h, Color bCol, Color fCol)
        {
            // A zero or negative size returns early because a gradient brush cannot be built on an
            // empty rectangle. The gradient runs from the brightened back colour at the top to the
            // darkened fore colour at the bottom.
            if (w <= 0 || h <= 0) return;
            using (LinearGradientBrush b = new LinearGradientBrush(new Rectangle(x, y, w, h), BrightnessColor(bCol, 200), BrightnessColor(fCol, 100), LinearGradientMode.Vertical))
                g.FillRectangle(b, x, y, w, h);
        }

        public static string getMd5Hash(string input)
        {
            using (MD5 md5 = MD5.Create())
            {
                StringBuilder sb = new StringBuilder();
                // Produces 32 lower-case hex characters. The input is encoded with the system
                // default code page, so the same text can hash differently on another code page.
                foreach (byte b in md5.ComputeHash(Encoding.Default.GetBytes(input)))
                    sb.Append(b.ToString("x2"));
                return sb.ToString();
            }
        }

        public static bool verifyMd5Hash(string input, string hash)
        {
            // The comparison ignores case, so an upper-case hex hash also matches.
            return string.Compare(getMd5Hash(input), hash, StringComparison.OrdinalIgnoreCase) == 0;
        }

        public static void ClearSymbolFromCache()
        {
            // After this, the next GetSymbolFromCache call for any key loads the file from disk
            // again.
            SymbolCACHETable.Clear();
        }

        public static void SaveColumnWidth(DataGridView dgv, string name)
        {
            int[] b = new int[dgv.ColumnCount];
            for (int i = 0; i < b.Length; i++) b[i] = dgv.Columns[i].Width;
            // Stored as the widths separated by ';' in column order, under the grid's name.
            Interaction.SaveSetting("ValvoTra", "ColumnWidth", name, string.Join(";", b));
        }

        public static void LoadColumnWidth(DataGridView dgv, string name)
        {
            string[] b = Interaction.GetSetting("ValvoTra", "ColumnWidth", name, "").Split(';');
            // A missing setting splits into one empty entry that fails to parse. Columns beyond
            // the stored count, and unparsable or non-positive entries, keep their current width.
            for (int i = 0; i < b.Length && i < dgv.ColumnCount; i++)
                if (int.TryParse(b[i], out int w) && w > 0) dgv.Columns[i].Width = w;
        }

        /// <summary>Ist das Bild eines der Bilder, die der Web-Zugang zeigt?</summary>
        public static bool isHTMLPicture(int bildNr)
        {
            return glbProject.webRemoteSettings.pictures.Contains(bildNr);
        }

        /// <summary>Ist das Bild das Protokollbild des Projekts (Protokolle aktiv)?</summary>
        public static bool IsActiveProtokollPicture(int bildNr)
        {
            return glbProject.Proto != 0 && is_picture_protocollpicture(bildNr);
        }

        public static bool is_picture_protocollpicture(int bildNr)
        {
            // Zero entries are empty slots, so picture number 0 never counts as a protocol
            // picture.
            foreach (byte b in glbProject.Protok1)
                if (b != 0 && b == bildNr) return true;
            return false;
        }

        public static void saveContainerNames()
        {
            // Writes one UTF-16 line per container name, with a null name written as an empty
            // line.
            File.WriteAllLines(Path.Combine(glbProject.Path, "Container.txt"), Array.ConvertAll(glbProject.ContainerNames, n => n ?? string.Empty), Encoding.Unicode);
        }
    
        /// <summary>
        /// Ein Symbol (Pfad ohne Endung, .bmp, .png oder .wmf) in der Drehung winkel (0 bis 3 mal 90°),
        /// aus dem Zwischenspeicher (Schlüssel: Name in Kleinbuchstaben + "_" + winkel); ohneCache lädt
        /// es nur für eine Größenbestimmung, ohne es zu behalten.
        /// </summary>
        public static Image GetSymbolFromCache(string name, int winkel, bool ohneCache = false)
        {
            // A null or empty name gives null without touching the cache.
            if (string.IsNullOrEmpty(name)) return null;
            // The key ignores case: "Pumpe" with rotation 1 and "PUMPE" with rotation 1 both use
            // "pumpe_1".
            string schlüssel = name.ToLower() + "_" + winkel;
            if (SymbolCACHETable.TryGetValue(schlüssel, out Image img)) return img;
            // Backslashes in stored names are turned into the platform separator before the file
            // is looked up.
            string datei = name.Replace('\\', Path.DirectorySeparatorChar);
            // The exact name is tried first, then the name with .png, .bmp and .wmf appended, in
            // that order.
            if (!File.Exists(datei))
                foreach (string ext in new[] { ".png", ".bmp", ".wmf" })
                    if (File.Exists(datei + ext)) { datei += ext; break; }
            if (!File.Exists(datei)) return null;
            // The bytes are read into memory and copied into a new Bitmap, so the image does not
            // depend on the stream and the file is not held open.
            using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(datei)))
                img = new Bitmap(Image.FromStream(ms));
            // Negative rotations are folded into 0..3. For example, -1 gives ((-1 % 4) + 4) % 4 =
            // 3, which is 270°.
            switch (((winkel % 4) + 4) % 4)
            {
                case 1: img.RotateFlip(RotateFlipType.Rotate90FlipNone); break;
                case 2: img.RotateFlip(RotateFlipType.Rotate180FlipNone); break;
                case 3: img.RotateFlip(RotateFlipType.Rotate270FlipNone); break;
            }
            // With ohneCache the image is not stored, so the caller holds the only reference to
            // it.
            if (!ohneCache) SymbolCACHETable[schlüssel] = img;
            return img;
        }
    }
}
