/*
 * A WinForms field, derived from Feld, that shows either a localized text or a symbol image and
 * carries the settings of a database report call: a process address, a call parameter string, a
 * database choice, a password and a hotkey. Three constructors build it from a picture number,
 * from the project's field defaults, or from an imported old field record. Most property setters
 * mark the project as changed through GlobalFile.SetChangeFlag. When auto-size is on, CheckSize
 * fits the control to its symbol image, and the SizeChanged handler runs it again after every
 * resize. OnPaint draws the background, then the content, then an optional 3D border, and
 * setViewSettings copies the look of a template field.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// Keeps two slots each of text number, symbol number and symbol path, but painting and sizing
    /// read only slot 0.
    /// </summary>
    public class Feld_DBReport : Feld
    {
        /// <summary>
        /// Main process address; its setter validates the new value and carries the current
        /// ArrayIndex over to it.
        /// </summary>
        private PVADR pr_Adresse;
        private string pr_AufrufParameter;
        private int pr_DBAuswahl;
        private int pr_Passwort;
        private bool pr_Mode3D;
        private int pr_AnzeigeAls;
        private string pr_Funktionstaste;
        private int pr_Winkel;
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Four colors: index 0 is the background and index 2 the text and foreground color in
        /// OnPaint.
        /// </summary>
        private List<Color> pr_Farbwahl;
        private int[] pr_TextNR;
        private int[] pr_SymbolNR;
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Sets only the picture number and the slot arrays; unlike the parameterless constructor
        /// it doesn't apply the field defaults.
        /// </summary>
        public Feld_DBReport(int pic) : base()
        {
            // Hooked first, so any later size change reruns CheckSize.
            SizeChanged += Feld_Schalter_SizeChanged;

            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            BildNr = pic;
        }

        /// <summary>
        /// Builds a new field with a zero address and a default call string, then takes its look
        /// from the default template.
        /// </summary>
        public Feld_DBReport() : base()
        {
            SizeChanged += Feld_Schalter_SizeChanged;

            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            FeldName = string.Empty;
            Layer = 0;

            pr_Adresse = new PVADR(0, 0, 0, 0, 0);

            pr_Funktionstaste = "ohne";

            // Splitting this string on '/' gives four parts ("", "S=1", "A=D", "D"), which is the
            // shape the DBAuswahl setter needs before it rewrites the letter after "A=".
            pr_AufrufParameter = "/S=1/A=D/D";
            pr_Ausrichtung = 1;

            // existingField is false, so size, display mode, angle, and symbol and text numbers
            // are copied from the template as well.
            setViewSettings(GlobalFile.fieldDefaults[17], false);
        }

        /// <summary>
        /// Converts an old field record, translating its packed values into this class's
        /// properties.
        /// </summary>
        public Feld_DBReport(cOldFeldDaten f) : base()
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            pr_Feldnummer = f.FeldNum;

            FeldName = f.FeldNam.TrimEnd();
            // Two text parameter bytes combine into one number, with para 5 as the high byte:
            // para5 = 1 and para4 = 2 give 258.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);

            isMarkiert = false;
            BildNr = f.BildNr;

            // Only layers 0 to 15 are kept; anything else falls back to layer 0.
            if (f.Layer >= 0 & f.Layer <= 15)
                Layer = f.Layer;
            else
                Layer = 0;

            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;

            FieldgroupableBlocked = true;
            // A zero address is stored first so that the Adresse setter finds an existing address
            // and copies its ArrayIndex; the next two lines then set the real address and the
            // record's index. If validation rejects the address, the zero address stays.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            Adresse.ArrayIndex = f.ArrayItem;

            Passwort = f.PassWort;
            Mode3D = f.D3Darst != 0;
            // Only bit 128 of text para 0 is kept, so the mode is either 0 (text) or 128 (symbol);
            // a nonzero value also triggers CheckSize.
            AnzeigeAls = f.get_TextPara(0) & 128;
            Funktionstaste = f.HotKey.TrimEnd();
            AufrufParameter = f.Aufruf.TrimEnd();

            // This runs after AufrufParameter is assigned, so the setter rewrites the imported
            // call string; record values other than 0 and 1 are ignored and leave the selection at
            // 0.
            DBAuswahl = f.Nachkomma;
            Winkel = f.Winkel;
            Ausrichtung = 1;

            pr_Farbwahl = new List<Color>();
            int i = 0;
            // Each stored value is read as ARGB, and then red and blue are swapped and alpha is
            // forced to 255: a stored 0x000000FF (B = 255) becomes opaque red.
            do
            {
                Color c = Color.FromArgb((int)f[i]);
                pr_Farbwahl.Add(Color.FromArgb(255, c.B, c.G, c.R));
                i++;
            }
            while (i <= 3);

            BackColor = Farbwahl[0]; // Hintergrundfarbe des Buttons setzen

            // The record supplies three fonts, and the next loop adds LanguageCount - 3 generic 10
            // pt fonts, so with 5 languages the list ends with 5 entries.
            for (i = 0; i <= 2; i++)
            {
                pr_Sprache.Add(f.getFont(i));
            }
            // InputText Auswahl Spalte beachten
            for (i = 0; i <= (GlobalFile.glbProject.LanguageCount - 4); i++)
            {
                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10F));
            }

            // With bit 128 clear, the two text votes become text numbers; otherwise they become
            // symbol numbers through the indexer, which also resets pr_lastWinkel.
            if ((f.get_TextPara(0) & 128) == 0)
            {
                for (i = 0; i <= unchecked(pr_TextNR.Length - 1); i++)
                {
                    set_TextNr(i, f.get_TextVote(i));
                }
            }
            else
            {
                for (i = 0; i <= unchecked(pr_SymbolNR.Length - 1); i++)
                    this[i] = f.get_TextVote(i);
            }

            // Each symbol number becomes a path: the hundreds give the folder and the remainder
            // gives the file name, both cut to two digits, so 1203 becomes "12\03" and 12345
            // becomes "23\45". In text mode the numbers are 0, giving "00\00".
            for (i = 0; i <= unchecked(pr_SymbolNR.Length - 1); i++)
            {
                int nr = (int)((long)this[i] / 100);
                int nr2 = (int)((long)this[i] % 100);
                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + nr.ToString(), 2) + @"\" +
                    Strings.Right("00" + nr2.ToString(), 2));
            }
            // Bit 6 of text para 0 turns transparency on; otherwise the field keeps its default of
            // false.
            if (GlobalFile.IsBit16((int)f.get_TextPara(0), 6) == true)
                pr_transparent = true;

            // Set directly, so the Auto_Size setter's resize and change flag don't run during
            // import.
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Always returns "...", so the grid shows an ellipsis; the attached ViewEditor does the
        /// editing.
        /// </summary>
        [System.ComponentModel.Editor(typeof(ViewEditor), typeof(UITypeEditor)),
        customDescription("*Darstellung_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(11),
        DisplayName("*Dars")]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// The change flag is raised only when the value actually differs.
        /// </summary>
        [customDescription("*BackgrndTransparent_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(99),
        System.ComponentModel.TypeConverter(typeof(BooleanConverter)),
        DisplayName("*BackgrndTransparent")]
        public bool Transparent
        {
            get
            {
                return pr_transparent;
            }
            set
            {
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// An address that fails validation against the main-address restrictions is dropped
        /// without notice. An accepted address takes over the current ArrayIndex, so the index
        /// changes only through Hauptadresse_ArrayIndex.
        /// </summary>
        [customDescription("*Adresse_desc"),
        customCategory("*AdressInfo"),
        PropertyOrder(7),
        DisplayName("*Adresse")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null)
                    {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [System.ComponentModel.TypeConverter(typeof(PVNameConverter)),
        System.ComponentModel.Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
        customDescription("*AdressInfo_desc"),
        customCategory("*AdressInfo"),
        PropertyOrder(8),
        DisplayName("*GlbName")]
        public string AdressInfo
        {
            get
            {
                // Empty text when no address is set.
                return pr_Adresse != null ? pr_Adresse.getInfo : string.Empty;
            }
        }

        [customDescription("*Bild_Offset_verwenden_desc"),
        customCategory("*AdressInfo"),
        PropertyOrder(9),
        DisplayName("*Bild_Offset_verwenden"),
        System.ComponentModel.TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            // The flag is stored in slot 0 of the base indexer and mirrored onto the address
            // object.
            get
            {
                return base[0];
            }
            set
            {
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse!.BildOffset_Verwenden = value;
            }
        }

        [customDescription("*ArrayItem_desc"),
        customCategory("*AdressInfo"),
        PropertyOrder(10),
        DisplayName("*ArrayItem")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                return pr_Adresse != null ? pr_Adresse.ArrayIndex : 0;
            }
            set
            {
                // Hands the address and the new value by reference to SetArrayGrenzen, which
                // decides what is stored.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        [customDescription("*Array_Offset_verwenden_desc"),
        customCategory("*AdressInfo"),
        PropertyOrder(11),
        DisplayName("*Array_Offset_verwenden"),
        System.ComponentModel.TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                // Reads false when no address is set, and writes are dropped in that case.
                return pr_Adresse != null ? pr_Adresse.ArrayIndexOffset_Verwenden : default;
            }
            set
            {
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*AufrufParameter_desc"),
        customCategory("*Verhalten"),
        PropertyOrder(12),
        DisplayName("*AufrufParameter"),
        System.ComponentModel.TypeConverter(typeof(DBReportAufrufConverter)),
        System.ComponentModel.Editor(typeof(DBReportAufrufSelector), typeof(UITypeEditor))]
        public string AufrufParameter
        {
            get
            {
                return pr_AufrufParameter;
            }
            // Stored as given, with no parsing; DBAuswahl later edits one character of it.
            set
            {
                pr_AufrufParameter = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*Datenbankauswahlnach_desc"),
        customCategory("*Verhalten"),
        PropertyOrder(13),
        DisplayName("*Datenbankauswahlnach"),
        System.ComponentModel.TypeConverter(typeof(DatenbankauswahlNachConverter))]
        public int DBAuswahl
        {
            get
            {
                return pr_DBAuswahl;
            }
            // Handles only 0 and 1; any other value changes nothing and raises no change flag. If
            // the call string has exactly four '/' parts, the character after "A=" becomes 'D' for
            // 0 or 'U' for 1, so "/S=1/A=D/D" with 1 becomes "/S=1/A=U/D". The length check keeps
            // the write inside the string.
            set
            {
                switch (value)
                {
                    case 0:
                        {
                            if (pr_AufrufParameter != null && pr_AufrufParameter.Split('/').Length == 4)
                            {
                                int i = pr_AufrufParameter.IndexOf("A=") + 2;

                                if (pr_AufrufParameter.Length > i)
                                {
                                    char[] ch = pr_AufrufParameter.ToCharArray();
                                    ch[i] = 'D';
                                    pr_AufrufParameter = new string(ch);
                                }
                            }
                            pr_DBAuswahl = value;
                            GlobalFile.SetChangeFlag(true);
                            break;
                        }
                    case 1:
                        {
                            if (pr_AufrufParameter != null && pr_AufrufParameter.Split('/').Length == 4)
                            {
                                int i = pr_AufrufParameter.IndexOf("A=") + 2;

                                if (pr_AufrufParameter.Length > i)
                                {
                                    char[] ch = pr_AufrufParameter.ToCharArray();
                                    ch[i] = 'U';
                                    pr_AufrufParameter = new string(ch);
                                }
                            }
                            pr_DBAuswahl = value;
                            GlobalFile.SetChangeFlag(true);

                            break;
                        }
                }
            }
        }

        [customDescription("*Berechtigung_desc"),
        customCategory("*Verhalten"),
        PropertyOrder(9),
        DisplayName("*Passwort"),
        System.ComponentModel.TypeConverter(typeof(PasswortConverter))]
        public int Passwort
        {
            get
            {
                return pr_Passwort;
            }
            set
            {
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*3DRahmen_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(10),
        DisplayName("*3DRahmen"),
        System.ComponentModel.TypeConverter(typeof(BooleanConverter))]
        public bool Mode3D
        {
            get
            {
                return pr_Mode3D;
            }
            set
            {
                pr_Mode3D = value;
                // Resizes because 3D mode adds 4 pixels to each dimension in CheckSize.
                CheckSize();

                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*AnzeigeAls_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(6),
        DisplayName("*AnzeigeAls"),
        System.ComponentModel.TypeConverter(typeof(AnzeigeConverter))]
        public int AnzeigeAls
        {
            get { return pr_AnzeigeAls; }
            set
            {
                pr_AnzeigeAls = value;
                // Only symbol mode can resize; text mode keeps the current size.
                if (value > 0)
                    CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*Funktionstaste_desc"),
        customCategory("*Verhalten"),
        PropertyOrder(14),
        DisplayName("*Funktionstaste"),
        System.ComponentModel.TypeConverter(typeof(ShortCutConverter)),
        System.ComponentModel.Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
        public string Funktionstaste
        {
            get
            {
                return pr_Funktionstaste;
            }
            set
            {
                pr_Funktionstaste = value;

                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Rotation passed to the text drawing and to the symbol cache lookup.
        /// </summary>
        [customDescription("*Rotation_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(16),
        DisplayName("*Rotation"),
        System.ComponentModel.TypeConverter(typeof(RotationConverter))]
        public int Winkel
        {
            get { return pr_Winkel; }
            set
            {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Hidden from the grid; OnPaint uses it as the text alignment.
        /// </summary>
        [customDescription("*Ausrichtung_desc"),
        customCategory("*Darstellung"),
        PropertyOrder(15),
        DisplayName("*TextOrder"),
        System.ComponentModel.TypeConverter(typeof(AusrichtungConverter)),
        System.ComponentModel.Browsable(false)]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set
            {
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*Auto_Size_desc"),
        customCategory("*Darstellung"),
        System.ComponentModel.TypeConverter(typeof(BooleanConverter)),
        PropertyOrder(8),
        DisplayName("*Auto_Size")]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            // Turning auto-size on acts only on a false-to-true change, and then resizes in symbol
            // mode with a non-negative symbol number. Turning it off is always stored. The change
            // flag is raised in every case, even when nothing changed.
            set
            {
                if (value == true)
                {// Nur setzen, wenn von fasch auf wahr verändert wird
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;

                        if (AnzeigeAls > 0)
                        {
                            if (pr_SymbolNR[0] >= 0)
                            {
                                CheckSize();
                            }
                        }
                    }
                }
                else
                {
                    pr_Autosize = value; // Bei falsch immer zuweisen, damit die Einstellung nachvollziebar bleibt.
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// CheckSize sets Width and Height, which raises this event again, but the second pass
        /// finds the size already matching and stops.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, System.EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Runs only with auto-size on or Forceflag set, in symbol mode, and with a non-negative
        /// symbol number. It fits the control to the rotated symbol image plus 4 pixels in 3D mode:
        /// a 32x24 image gives 36x28. Text mode never resizes.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size == true | Forceflag == true)
            {
                if (AnzeigeAls > 0)
                {
                    if (pr_SymbolNR[0] >= 0)
                    {
                        Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                        int hh = img.Height;
                        int bb = img.Width;
                        img = null;
                        if (pr_Mode3D == true)
                        {
                            hh += 4;
                            bb += 4;
                        }
                        if (Width != bb | Height != hh)
                        {
                            Width = bb;
                            Height = hh;
                            Invalidate();
                            // Markers on the current picture are moved to match the new bounds.
                            if (GlobalFile.frmMain0.currentPicture != null)
                            {
                                GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The setter replaces the whole list without checking it; OnPaint needs at least three
        /// entries.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public List<Color> Farbwahl
        {
            get { return pr_Farbwahl; }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [System.ComponentModel.Browsable(false)]
        public List<Font> Sprache
        {
            get { return pr_Sprache; }
            set
            {
                pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Setting a number doesn't rebuild the symbol path; the constructor and setViewSettings
        /// call set_SymbolName themselves after changing numbers.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [System.ComponentModel.Browsable(false)]
        public int this[int index]
        {
            get
            {
                return pr_SymbolNR[index];
            }
            set
            {
                pr_SymbolNR[index] = value;
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }

        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Plain flag that raises no change flag.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool SymbolLoaded
        {
            get { return pr_SymbolLoaded; }
            set { pr_SymbolLoaded = value; }
        }

        public int get_TextNr(int index)
        {
            return pr_TextNR[index];
        }

        public void set_TextNr(int index, int value)
        {
            pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        #region Zeichnungsregion

        /// <summary>
        /// Paints in a fixed order: background or effect, then text or symbol inside the 3D inset,
        /// then the border, then base.OnPaint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            Graphics gr = pe.Graphics;

            // A transparent field skips the effect drawing and clears BackColor instead.
            if (pr_transparent == true)
            {
                BackColor = Color.Transparent;
            }
            else
            {
                DrawEffect(ref gr, Effect, Width, Height, Farbwahl[0], Farbwahl[2]);
            }

            ForeColor = Farbwahl[2]; // Vordergrundfarbe für DrawString, etc...

            int ww = Width;
            int hh = Height;
            int sx = 0;
            int sy = 0;
            // In 3D mode the content area shrinks by 2 pixels on each side, leaving room for the
            // border.
            if (pr_Mode3D == true)
            {
                sx = 2;
                sy = 2;
                ww -= 4;
                hh -= 4;
            }

            // Text mode looks up text number 0 for the current language, whose key is one higher
            // than the font index: language 0 uses key 1 and font pr_Sprache[0]. Any lookup
            // failure falls back to FeldInfo.
            if (AnzeigeAls == 0)
            {
                string txt;
                try
                {
                    txt = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(get_TextNr(0), unchecked(
                        GlobalFile.glbProject.AktuelleSprache + 1))]);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    txt = FeldInfo;
                    ProjectData.ClearProjectError();
                }

                gr = pe.Graphics;
                int sprache = GlobalFile.glbProject.AktuelleSprache;
                Font font = pr_Sprache[sprache];
                DrawStringWordWrapped(ref gr, txt, sx, sy, ww, hh, pr_Farbwahl[2],
                    ref font, pr_Ausrichtung, pr_Winkel);
                // The font goes in by reference and is written back, so a font replaced by
                // DrawStringWordWrapped is kept.
                pr_Sprache[sprache] = font;
            }
            else if (pr_SymbolNR[0] >= 0 && ww > 0 && hh > 0)
            {
                Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                GlobalFile.DrawImage(pe.Graphics, img, sx, sy, ww, hh, false);
                img = null;
            }

            if (pr_Mode3D == true)
            {
                // Square corners, or a rounding value that RoundingInvalid rejects, get eight
                // straight lines: light pens on the left and top edges and dark pens on the right
                // and bottom, each edge two pixels wide.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners) == true)
                {
                    Pen penL = new(GlobalFile.BorderColorLight, 1);
                    Pen penD = new(GlobalFile.BorderColorDark, 1);
                    Pen penLL = new(GlobalFile.BorderColorLightLight, 1);
                    Pen penDD = new(GlobalFile.BorderColorDarkDark, 1);

                    pe.Graphics.DrawLine(penL, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(penLL, 1, 0, 1, unchecked(Height - 1));
                    pe.Graphics.DrawLine(penL, 0, 0, unchecked(Width), 0);
                    pe.Graphics.DrawLine(penLL, 1, 1, unchecked(Width), 1);
                    pe.Graphics.DrawLine(penD, unchecked(Width - 2), 1, unchecked(Width - 2), unchecked(Height));
                    pe.Graphics.DrawLine(penDD, unchecked(Width - 1), 0, unchecked(Width - 1), unchecked(Height));
                    pe.Graphics.DrawLine(penD, 1, unchecked(Height - 2), unchecked(Width - 2), unchecked(Height - 2));
                    pe.Graphics.DrawLine(penDD, 0, unchecked(Height - 1), unchecked(Width), unchecked(Height - 1));

                    penL.Dispose();
                    penD.Dispose();
                    penLL.Dispose();
                    penDD.Dispose();

                    penL = null;
                    penD = null;
                    penLL = null;
                    penDD = null;
                }
                else
                {
                    // Rounded corners pass thicker pens to DrawBorder_3D instead of drawing
                    // straight lines.
                    Pen penL = new(GlobalFile.BorderColorDark, 3);
                    Pen penD = new(GlobalFile.BorderColorLight, 3);
                    Pen penLL = new(GlobalFile.BorderColorDarkDark, 2);
                    Pen penDD = new(GlobalFile.BorderColorLightLight, 2);

                    DrawBorder_3D(pe.Graphics, RoundCorners, penDD, penLL, penD, penL, Width, Height);

                    penL.Dispose();
                    penD.Dispose();
                    penLL.Dispose();
                    penDD.Dispose();

                    penL = null;
                    penD = null;
                    penLL = null;
                    penDD = null;
                }
            }

            base.OnPaint(pe);
        }

        /// <summary>
        /// Localized name that shows wherever the field is listed as text.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_report_db");
        }

        #endregion //Zeichnungsregion

        #region Sonstige

        /// <summary>
        /// Copies the look of a template Feld_DBReport. For a new field (existingField false) it
        /// also copies size, display mode, angle, and symbol and text numbers, and rebuilds the
        /// symbol paths. 3D mode, transparency, corners, effect, colors and fonts are copied in
        /// both cases. Any exception is logged and not rethrown, so a failure can leave the copy
        /// half done.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                // A template of any other type leaves the field unchanged.
                if (tmp != null && tmp is Feld_DBReport)
                {
                    Feld_DBReport n = (Feld_DBReport)tmp;

                    if (existingField == false)
                    {
                        Width = n.Width;
                        Height = n.Height;
                        // Written to the fields directly, so neither CheckSize nor the change flag
                        // runs here.
                        pr_AnzeigeAls = n.AnzeigeAls;
                        pr_Winkel = n.Winkel;

                        for (int i = 0; i <= unchecked(pr_SymbolNR.Length - 1); i++)
                        {
                            // Writes the array directly rather than using the indexer, so
                            // pr_lastWinkel keeps its value.
                            pr_SymbolNR[i] = n[i];
                            pr_TextNR[i] = n.get_TextNr(i);
                            int nr = (int)((long)this[i] / 100);
                            int nr2 = (int)((long)this[i] % 100);
                            set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + nr.ToString(), 2) +
                                @"\" + Strings.Right("00" + nr2.ToString(), 2));
                        }
                    }
                    pr_Mode3D = n.Mode3D;
                    pr_transparent = n.Transparent;
                    RoundCorners = n.RoundCorners;
                    Effect = n.Effect;

                    // Exactly four colors are copied; a template with fewer throws, and the catch
                    // below logs it.
                    pr_Farbwahl = new List<Color>();
                    int i1 = 0;
                    do
                    {
                        pr_Farbwahl.Add(n.Farbwahl[i1]);

                        i1++;
                    }
                    while (i1 <= 3);

                    BackColor = Farbwahl[0]; // Hintergrundfarbe des Buttons setzen

                    // The template's fonts replace the existing font list.
                    pr_Sprache = new List<Font>();
                    // The same Font objects are shared with the template, not cloned.
                    for (int i2 = 0; i2 <= n.Sprache.Count - 1; i2++)
                    {
                        pr_Sprache.Add(n.Sprache[i2]);
                    }
                    // InputText Auswahl Spalte beachten

                    if (GlobalFile.glbProject.LanguageCount > n.Sprache.Count)
                    {
                        // Languages beyond the template's font count get a font built from their
                        // RemoteZusatz entry when it is set, and a generic 10 pt font otherwise.
                        for (int i3 = n.Sprache.Count; i3 <= GlobalFile.glbProject.LanguageCount - 1; i3++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i3] != null && GlobalFile.glbProject.RemoteZusatz[i3]
                                != string.Empty)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i3]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10F));
                            }
                        }
                    }

                    n = null;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                ProjectData.ClearProjectError();
            }
        }

        #endregion //Sonstige
    }
}
