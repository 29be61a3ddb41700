/*
 * Models an editor field that shows either a localized text or a symbol image, carries a call
 * link, a function key and a permission level, and renders itself both as a WinForms control and
 * as HTML with JavaScript for web remote pages. Property-grid setters store into private fields
 * and raise the global change flag. Setters that affect size (Mode3D, AnzeigeAls, Auto_Size) run
 * CheckSize, which fits the control to the first symbol's image. Constructors either copy style
 * from a default template through setViewSettings or convert a legacy cOldFeldDaten record into
 * four colors, per-language fonts and two text or symbol numbers with derived symbol paths.
 * OnPaint draws state 0 in the editor, while GetHTML emits script that instantiates the aufruffeld
 * constructor from GetHTMLDefinition and picks state 0 or 1 from bit 0 of the process value.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Net;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// Layout, effects, layers, the language fonts (pr_Sprache), the auto-size flag (pr_Autosize)
    /// and the status address come from Feld. The two-element arrays below hold one entry per
    /// state: state 0 when bit 0 of the address value is clear in the web output, state 1 when it
    /// is set.
    /// </summary>
    public class Feld_Aufruf : Feld
    {
        /// <summary>
        /// Main process address. It changes only through the Adresse setter when the new value
        /// passes validation, and it stays null if a legacy record's address was rejected.
        /// </summary>
        private PVADR pr_Adresse;
        private int pr_Passwort;
        private bool pr_Mode3D;
        /// <summary>
        /// 0 shows text and any other value shows a symbol; the legacy import stores either 0 or
        /// 128.
        /// </summary>
        private int pr_AnzeigeAls;
        private string pr_AufrufLink;
        private string pr_Funktionstaste;
        /// <summary>
        /// Rotation step: in the web output, 1, 2 and 3 select the 90, 180 and 270 degree variants,
        /// and any other value draws unrotated.
        /// </summary>
        private int pr_Winkel;
        private int pr_Ausrichtung;
        /// <summary>
        /// Reset to 0 whenever a symbol number is changed through the indexer.
        /// </summary>
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Four colors. Indexes 0 and 1 are the background for states 0 and 1, and indexes 2 and 3
        /// are the foreground; OnPaint uses only 0 and 2.
        /// </summary>
        private List<Color> pr_Farbwahl;
        /// <summary>
        /// Text number per state. Together with a language number, each one keys the project's
        /// FieldTextList.
        /// </summary>
        private int[] pr_TextNR;
        /// <summary>
        /// Symbol number per state, encoded as folder * 100 + file, so 1234 is folder 12, file 34.
        /// A negative entry means nothing is drawn or exported for that state.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Symbol paths derived from pr_SymbolNR as SymbolPath + two-digit folder + backslash +
        /// two-digit file. CheckSize and OnPaint pass these to GetSymbolFromCache.
        /// </summary>
        private string[] pr_SymbolName;
        /// <summary>
        /// Stored and returned only through SymbolLoaded; nothing in this class sets it.
        /// </summary>
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Read-only grid entry whose value is always "..."; it exists to give access to the
        /// ViewEditor named in the Editor attribute.
        /// </summary>
        [
            PropertyOrder(11),
            customDescription("*Darstellung_desc"),
            Editor(typeof(ViewEditor), typeof(System.Drawing.Design.UITypeEditor)),
            customCategory("*Darstellung"),
            CustomPropertyGrid.DisplayName("*Dars")
        ]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Assigning the current value again leaves the change flag alone; only a real change
        /// raises it. When set, OnPaint skips the background effect.
        /// </summary>
        [
            TypeConverter(typeof(BooleanConverter)),
            PropertyOrder(99),
            CustomPropertyGrid.DisplayName("*BackgrndTransparent"),
            customDescription("*BackgrndTransparent_desc"),
            customCategory("*Darstellung")
        ]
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
        /// An address that fails validation against the main-address restrictions is ignored
        /// without error, and the old address stays. A valid replacement takes over the previous
        /// ArrayIndex, so choosing a new address keeps the array element already chosen.
        /// </summary>
        [
            CustomPropertyGrid.DisplayName("*Adresse"),
            customCategory("*AdressInfo"),
            PropertyOrder(7),
            customDescription("*Adresse_desc")
        ]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null)
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only text taken from the current address, or an empty string when no address is
        /// set.
        /// </summary>
        [
            Editor(typeof(AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor)),
            customDescription("*AdressInfo_desc"),
            TypeConverter(typeof(PVNameConverter)),
            customCategory("*AdressInfo"),
            CustomPropertyGrid.DisplayName("*GlbName"),
            PropertyOrder(8)
        ]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.getInfo;
                return string.Empty;
            }
        }

        /// <summary>
        /// Kept in slot 0 of the base class's boolean indexer and mirrored into the address's
        /// BildOffset_Verwenden. GetHTML reads that flag to decide whether picture offsets go into
        /// the generated PVAdr.
        /// </summary>
        [
            PropertyOrder(9),
            customDescription("*Bild_Offset_verwenden_desc"),
            customCategory("*AdressInfo"),
            TypeConverter(typeof(BooleanConverter)),
            CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")
        ]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                return base[0];
            }
            set
            {
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Reads return 0 when there is no address. Writes go through SetArrayGrenzen, which
        /// receives both the address and the requested index by reference.
        /// </summary>
        [
            customDescription("*ArrayItem_desc"),
            customCategory("*AdressInfo"),
            CustomPropertyGrid.DisplayName("*ArrayItem"),
            PropertyOrder(10)
        ]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndex;
                return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        /// <summary>
        /// Without an address, reads return false and writes are dropped without raising the change
        /// flag.
        /// </summary>
        [
            customCategory("*AdressInfo"),
            customDescription("*Array_Offset_verwenden_desc"),
            CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(11),
            TypeConverter(typeof(BooleanConverter)),
        ]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                return false;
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

        /// <summary>
        /// Permission level. GetHTML writes it as berechtigung only when the project's password
        /// management is switched on.
        /// </summary>
        [
            CustomPropertyGrid.DisplayName("*Passwort"),
            customCategory("*Verhalten"),
            PropertyOrder(9),
            customDescription("*Berechtigung_desc"),
            TypeConverter(typeof(PasswortConverter))
        ]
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

        /// <summary>
        /// A 3D frame takes 2 pixels on each side, so CheckSize runs at once to grow or shrink an
        /// auto-sized symbol field by 4 pixels.
        /// </summary>
        [
            PropertyOrder(10),
            CustomPropertyGrid.DisplayName("*3DRahmen"),
            customDescription("*3DRahmen_desc"),
            TypeConverter(typeof(BooleanConverter)),
            customCategory("*Darstellung")
        ]
        public bool Mode3D
        {
            get
            {
                return pr_Mode3D;
            }
            set
            {
                pr_Mode3D = value;
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only a switch to symbol mode (value above 0) triggers a resize; switching to text keeps
        /// the current size.
        /// </summary>
        [
            customDescription("*AnzeigeAls_desc"),
            TypeConverter(typeof(AnzeigeConverter)),
            customCategory("*Darstellung"),
            CustomPropertyGrid.DisplayName("*AnzeigeAls"),
            PropertyOrder(6)
        ]
        public int AnzeigeAls
        {
            get
            {
                return pr_AnzeigeAls;
            }
            set
            {
                pr_AnzeigeAls = value;
                if (value > 0)
                    CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// The call target is written twice by GetHTML: HTML-encoded as the href of the anchor
        /// around the web field, and JS-escaped as the script's aufruflink string.
        /// </summary>
        [
            customCategory("*Verhalten"),
            PropertyOrder(12),
            CustomPropertyGrid.DisplayName("*AufrufLink"),
            customDescription("*AufrufLink_desc"),
            Editor(typeof(AufrufLinkSelector), typeof(System.Drawing.Design.UITypeEditor)),
            TypeConverter(typeof(AufrufLinkConverter))
        ]
        public string AufrufLink
        {
            get
            {
                return pr_AufrufLink;
            }
            set
            {
                pr_AufrufLink = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Shortcut picked with ShortCutSelector; the setter stores any string without checking it.
        /// </summary>
        [
            CustomPropertyGrid.DisplayName("*Funktionstaste"),
            Editor(typeof(ShortCutSelector), typeof(System.Drawing.Design.UITypeEditor)),
            TypeConverter(typeof(ShortCutConverter)),
            customCategory("*Verhalten"),
            PropertyOrder(13),
            customDescription("*Funktionstaste_desc")
        ]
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
        /// Changing the rotation does not resize the field here, although CheckSize passes Winkel
        /// to the symbol cache the next time it runs.
        /// </summary>
        [
            CustomPropertyGrid.DisplayName("*Rotation"),
            customCategory("*Darstellung"),
            customDescription("*Rotation_desc"),
            PropertyOrder(15),
            TypeConverter(typeof(RotationConverter))
        ]
        public int Winkel
        {
            get
            {
                return pr_Winkel;
            }
            set
            {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Text alignment handed to DrawStringWordWrapped; new fields start at 1.
        /// </summary>
        [
            Browsable(true),
            TypeConverter(typeof(AusrichtungConverter)),
            customCategory("*Darstellung"),
            CustomPropertyGrid.DisplayName("*TextOrder"),
            PropertyOrder(7),
            customDescription("*Ausrichtung_desc")
        ]
        public int Ausrichtung
        {
            get
            {
                return pr_Ausrichtung;
            }
            set
            {
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Turning auto-size on resizes at once only when the value actually changes, the field
        /// shows a symbol and symbol 0 is not negative. Turning it off just stores false. In both
        /// cases the change flag is raised, even when the value was already set.
        /// </summary>
        [
            TypeConverter(typeof(BooleanConverter)),
            customDescription("*Auto_Size_desc"),
            CustomPropertyGrid.DisplayName("*Auto_Size"),
            PropertyOrder(8),
            customCategory("*Darstellung")
        ]
        public virtual bool Auto_Size
        {
            get
            {
                return pr_Autosize;
            }
            set
            {
                if (value)
                {
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                            CheckSize();
                    }
                }
                else
                    pr_Autosize = value;

                GlobalFile.SetChangeFlag(true);
            }
        }


        #region Funktionen


        /// <summary>
        /// Every size change runs CheckSize, including changes made by CheckSize itself. The
        /// repeated run finds the size already matching the image and stops, so the chain ends.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Fits the control to the first symbol's image when auto-size is on or Forceflag is true.
        /// This happens only in symbol mode with a non-negative symbol 0; text mode and negative
        /// symbol numbers leave the size alone. Example: a 32x24 image with a 3D frame gives a
        /// 36x28 control.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                {
                    Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    int h = img.Height;
                    int w = img.Width;
                    img = null;

                    // Adds the 2-pixel frame on each side by which OnPaint insets the content.
                    if (pr_Mode3D)
                    {
                        h += 4;
                        w += 4;
                    }

                    // Resizing only on a real difference is what keeps the SizeChanged handler
                    // from calling back endlessly.
                    if (this.Width != w || this.Height != h)
                    {
                        this.Width = w;
                        this.Height = h;
                        this.Invalidate();

                        // Keeps the selection markers of the open picture in line with the new
                        // bounds; this is skipped when no picture is open.
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }
                }
            }
        }

        #endregion



        #region Eigenschaften

        /// <summary>
        /// Assigning a list swaps the reference. setViewSettings and the legacy constructor build a
        /// fresh list of four colors instead of editing an existing one.
        /// </summary>
        [Browsable(false)]
        public List<Color> Farbwahl
        {
            get
            {
                return pr_Farbwahl;
            }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// One font per project language. OnPaint indexes it by AktuelleSprache, and GetHTML by the
        /// web language number minus one.
        /// </summary>
        [Browsable(false)]
        public List<Font> Sprache
        {
            get
            {
                return pr_Sprache;
            }
            set
            {
                pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only indexes 0 and 1 exist, matching the two-element array; other indexes throw. Setting
        /// a number does not rebuild pr_SymbolName, so the constructors and setViewSettings call
        /// set_SymbolName afterwards.
        /// </summary>
        [IndexerName("SymbolNr")]
        [Browsable(false)]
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
        /// <summary>
        /// Stores the path as given, without checking it against pr_SymbolNR.
        /// </summary>
        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        [Browsable(false)]
        public bool SymbolLoaded
        {
            get
            {
                return pr_SymbolLoaded;
            }
            set
            {
                pr_SymbolLoaded = value;
            }
        }

        /// <summary>
        /// Same two-slot range as the symbol numbers; text numbers are only read in text mode.
        /// </summary>
        public int get_TextNr(int index)
        {
            return pr_TextNR[index];
        }
        public void set_TextNr(int index, int value)
        {
            pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        #endregion



        #region Constructoren


        /// <summary>
        /// Sets up only the arrays and the picture number. Colors, address, link and fonts are left
        /// for setViewSettings or the property setters to fill.
        /// </summary>
        public Feld_Aufruf(int pic)
        {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            BildNr = pic;
        }

        /// <summary>
        /// Starts an empty field with a zero address, empty link and key, and alignment 1. It then
        /// copies size, modes, numbers, colors and fonts from the project default fieldDefaults[13]
        /// when that entry is a Feld_Aufruf.
        /// </summary>
        public Feld_Aufruf()
        {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_AufrufLink = string.Empty;
            pr_Funktionstaste = string.Empty;
            pr_Ausrichtung = 1;
            setViewSettings(GlobalFile.fieldDefaults[13], false);
        }

        /// <summary>
        /// Converts a legacy field record. Most values go through the public setters, so each one
        /// raises the change flag and address validation applies.
        /// </summary>
        public Feld_Aufruf(cOldFeldDaten f)
        {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Combines two text parameters into one number with parameter 5 as the high byte:
            // TextPara(5) = 1 and TextPara(4) = 2 give 258.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);

            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);

            isMarkiert = false;
            BildNr = f.BildNr;

            // Layers outside 0..15 fall back to 0; for example, 20 becomes 0.
            if (f.Layer >= 0 && f.Layer <= 15)
                Layer = f.Layer;
            else
                Layer = 0;

            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;

            FieldgroupableBlocked = true;

            // The Adresse setter can reject the address and leave it null, which is why the check
            // runs before the array item is applied.
            Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, f.Adresse4, 0);
            if (Adresse != null)
                Adresse.ArrayIndex = f.ArrayItem;

            Passwort = f.PassWort;
            Mode3D = (f.D3Darst != 0);
            // Masks a single bit, so AnzeigeAls becomes either 0 (text) or 128 (symbol).
            AnzeigeAls = f.get_TextPara(0) & 128;
            // The link is the trimmed call text followed by the trimmed formula text.
            AufrufLink = f.Aufruf.TrimEnd() + f.Formel.TrimEnd();
            Funktionstaste = f.HotKey.TrimEnd();
            Winkel = f.Winkel;
            // Alignment comes from the record's Nachkomma field only when the version comparison
            // on glbSavedEditorVersion succeeds; otherwise the default 1 is used.
            if (GlobalFile.Version_2_INT(GlobalFile.glbSavedEditorVersion) > GlobalFile.Version_2_INT(""))
                Ausrichtung = f.Nachkomma;
            else
                Ausrichtung = 1;
            pr_Farbwahl = new List<Color>();

            int i = 0;
            Color tmp;
            // Reads four stored colors and swaps their red and blue bytes, with full alpha. A
            // stored 0x0000FF has blue 255 after FromArgb and so becomes pure red.
            do
            {
                tmp = Color.FromArgb(Convert.ToInt32(f[i]));
                pr_Farbwahl.Add(Color.FromArgb(255, tmp.B, tmp.G, tmp.R));
                ++i;
            }
            while (i <= 3);

            // The control background follows background color 0, which belongs to state 0.
            this.BackColor = Farbwahl[0];

            i = 0;
            // Takes three fonts from the record; more languages are padded below.
            do
            {
                pr_Sprache.Add(f.getFont(i));
                ++i;
            }
            while (i <= 2);

            // Pads the font list up to LanguageCount with 10 pt sans-serif fonts. With 5 languages
            // the loop runs for i = 0 and 1, giving 5 fonts in all.
            if (GlobalFile.glbProject.LanguageCount > 3)
                for (i = 0; i <= GlobalFile.glbProject.LanguageCount - 4; ++i)
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));

            // Bit 128 of text parameter 0 decides whether the two vote values are text numbers or
            // symbol numbers. The other array keeps its zeros.
            if ((f.get_TextPara(0) & 128) == 0)
                for (i = 0; i <= pr_TextNR.Length - 1; ++i)
                    set_TextNr(i, f.get_TextVote(i));
            else
                for (i = 0; i <= pr_SymbolNR.Length - 1; ++i)
                    this[i] = f.get_TextVote(i);

            // Builds symbol paths from the numbers, even in text mode, where both numbers are 0
            // and the paths end in 00\00. For example, 1234 gives SymbolPath + "12\34" and 7 gives
            // "00\07".
            for (i = 0; i <= pr_SymbolNR.Length - 1; ++i)
            {
                int d_nr = this[i] / 100;
                int i_nr = this[i] % 100;
                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + d_nr, 2) + "\\" + Strings.Right("00" + i_nr, 2));
            }


            // Bit 6 of text parameter 0, as tested by IsBit16, turns on transparency. The field is
            // written directly, so no change flag is raised for it.
            if (GlobalFile.IsBit16(Convert.ToInt32(f.get_TextPara(0)), 6))
                pr_transparent = true;

            BildOffsetVerwenden = Convert.ToInt16(f.Bild_Offset_verwenden);
            // Assigned to the field instead of Auto_Size, so this assignment triggers no resize.
            pr_Autosize = f.Auto_Size;
        }


        /// <summary>
        /// Draws state 0 only, in this order: background, then text or symbol inside the frame
        /// area, then the 3D frame, then the base painting.
        /// </summary>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            Graphics gfx;

            // A transparent field sets its BackColor to Transparent on every paint instead of
            // drawing the effect.
            if (pr_transparent)
                BackColor = Color.Transparent;
            else
            {
                gfx = pe.Graphics;
                DrawEffect(ref gfx, Effect, Width, Height, Farbwahl[0], Farbwahl[2]);
            }

            ForeColor = Farbwahl[2];

            int offset_x = 0;
            int offset_y = 0;
            int fieldWidth = Width;
            int fieldHeight = Height;

            // Matches CheckSize's 4-pixel allowance: content starts at 2,2 and loses 4 pixels of
            // width and height.
            if (pr_Mode3D)
            {
                offset_x = 2;
                offset_y = 2;
                fieldWidth -= 4;
                fieldHeight -= 4;
            }

            if (AnzeigeAls == 0)
            {
                string txt;
                // Text keys use a language number one above AktuelleSprache. Any exception during
                // the lookup falls back to FeldInfo.
                try
                {
                    Hashtable ht = GlobalFile.glbProject.FieldTextList;
                    TextKey tk = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                    txt = Conversions.ToString(ht[tk]);
                }
                catch (Exception e)
                {
                    txt = FeldInfo;
                }

                gfx = pe.Graphics;
                List<Font> sprache = pr_Sprache;
                int idx = GlobalFile.glbProject.AktuelleSprache;
                // AktuelleSprache indexes the font list from 0 and has to stay below its count.
                Font currentFont = sprache[idx];

                DrawStringWordWrapped(ref gfx, txt, offset_x, offset_y, fieldWidth, fieldHeight, pr_Farbwahl[2], ref currentFont, pr_Ausrichtung, pr_Winkel);
                // DrawStringWordWrapped may return a different font by reference. It is stored
                // back in the list so later paints reuse it.
                sprache[idx] = currentFont;
            }
            else
            {
                // Nothing is drawn for a negative symbol number, or when the 3D frame leaves no
                // positive content area, as with a 4x4 field.
                if (pr_SymbolNR[0] >= 0 && fieldWidth > 0 && fieldHeight > 0)
                {
                    Image image = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                    GlobalFile.DrawImage(pe.Graphics, image, offset_x, offset_y, fieldWidth, fieldHeight);
                    image = null;
                }
            }


            if (pr_Mode3D)
            {
                // Square corners, or a rounding value that RoundingInvalid rejects, get eight
                // 1-pixel lines: light tones on the top and left, dark on the right and bottom,
                // two lines deep per edge. Otherwise DrawBorder_3D receives thicker pens and the
                // RoundCorners value.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    Pen p = new Pen(GlobalFile.BorderColorLight, 1);
                    Pen q = new Pen(GlobalFile.BorderColorDark, 1);
                    Pen l = new Pen(GlobalFile.BorderColorLightLight, 1);
                    Pen d = new Pen(GlobalFile.BorderColorDarkDark, 1);

                    pe.Graphics.DrawLine(p, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(l, 1, 0, 1, Height - 1);
                    pe.Graphics.DrawLine(p, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(l, 1, 1, Width, 1);
                    pe.Graphics.DrawLine(q, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(d, Width - 1, 0, Width - 1, Height);
                    pe.Graphics.DrawLine(q, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(d, 0, Height - 1, Width, Height - 1);

                    // Every paint creates new pens, so each one is disposed right after drawing.
                    p.Dispose();
                    q.Dispose();
                    l.Dispose();
                    d.Dispose();
                    p = null;
                    q = null;
                    l = null;
                    d = null;
                }
                else
                {
                    Pen d = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen l = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen dd = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen ll = new Pen(GlobalFile.BorderColorLightLight, 2);

                    DrawBorder_3D(pe.Graphics, RoundCorners, ll, dd, l, d, Width, Height);

                    d.Dispose();
                    l.Dispose();
                    dd.Dispose();
                    ll.Dispose();
                    d = null;
                    l = null;
                    dd = null;
                    ll = null;
                }
            }


            // Base painting runs last, after the field's own content.
            base.OnPaint(pe);
        }

        /// <summary>
        /// Lists and the grid show the localized type name instead of the class name.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_aufruf");
        }

        /// <summary>
        /// Returns JavaScript for the aufruffeld constructor that the scripts from GetHTML
        /// instantiate. It calls page-level drawEffect, wordWrap, getTextHeight, drawBorder and
        /// PVAdr, and registers through ws, Ex and yy. Any exception while building leaves sb as it
        /// was.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;

            try
            {
                sb = new StringBuilder();

                sb.AppendLine("var aufruffeld = function(canvas){");
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                sb.AppendLine("   this.pvAdr = null;");
                sb.AppendLine("   this.anzeigeAls = 0;");
                sb.AppendLine("   this.winkel = 0;");
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.effekt = 'none';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.bg_colors = new Array();");
                sb.AppendLine("   this.fg_colors = new Array();");
                sb.AppendLine("   this.anzeige = new Array();");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.aufruflink = '';");
                sb.AppendLine("   this.berechtigung = 0;");
                sb.AppendLine("   this.fieldIndex = 0;");
                sb.AppendLine("   this.mouseDown = 'false';");
                sb.AppendLine("   this.img = null;");
                sb.AppendLine("   this.statusAdr = null;");
                sb.AppendLine();
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();
                sb.AppendLine("   this.draw = function(){");
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();
                // Status value bit 4 hides the field: the canvas is cleared and nothing else is
                // drawn.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                // The state index is 1 when bit 0 of the process value is set and 0 otherwise. It
                // selects the colors and the display entry.
                sb.AppendLine("       var anzeigeIndex = 0;");
                sb.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sb.AppendLine("           if ((this.pvAdr.wert & 1) == 1)");
                sb.AppendLine("               anzeigeIndex = 1;");
                sb.AppendLine();
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           if (this.effekt == 'none'){");
                sb.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
                sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();
                // In text mode the context is rotated about its center for winkel 1 to 3, with
                // width and height swapped for quarter turns. It is restored afterwards.
                sb.AppendLine("       switch (this.anzeigeAls){");
                sb.AppendLine("           case 0:");
                sb.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
                sb.AppendLine("               context.font = this.font;");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine();
                sb.AppendLine("               var w = canv.width;");
                sb.AppendLine("               var h = canv.height;");
                sb.AppendLine();
                sb.AppendLine("               switch (this.winkel){");
                sb.AppendLine("                       case 1:");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                               w = canv.height;");
                sb.AppendLine("                               h = canv.width;");
                sb.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       case 2:");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                               context.rotate(-Math.PI);");
                sb.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       case 3:");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                               context.rotate(0.5 * Math.PI);");
                sb.AppendLine("                               w = canv.height;");
                sb.AppendLine("                               h = canv.width;");
                sb.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                               break;");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               context.textAlign = 'center';");
                sb.AppendLine("               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sb.AppendLine();
                sb.AppendLine("               if (this.winkel > 0)");
                sb.AppendLine("                       context.restore();");
                sb.AppendLine();
                sb.AppendLine("               break;");
                sb.AppendLine();
                // Symbol mode draws the loaded image, inset by 2 pixels for the 3D frame as
                // OnPaint does.
                sb.AppendLine("           default:");
                sb.AppendLine("               if (this.img != null){");
                sb.AppendLine("                   if (this.border3D == 'true')");
                sb.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                sb.AppendLine("                   else");
                sb.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               break;");
                sb.AppendLine("       }");
                sb.AppendLine();
                // drawBorder receives 'true' while the mouse is up and 'false' while it is
                // pressed.
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           if (this.mouseDown == 'false')");
                sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                sb.AppendLine("           else");
                sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                // Status bits 8 or 16 lay a semi-transparent black layer over the finished field.
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Text mode redraws at once. Symbol mode points one shared Image at the state's
                // file and draws from its onload handler, which is set up on the first refresh.
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       if (this.anzeigeAls == 0){");
                sb.AppendLine("           this.draw();");
                sb.AppendLine("       }else{");
                sb.AppendLine("           var anzeigeIndex = 0;");
                sb.AppendLine("           if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sb.AppendLine("               if ((this.pvAdr.wert & 1) == 1)");
                sb.AppendLine("                   anzeigeIndex = 1;");
                sb.AppendLine();
                sb.AppendLine("           if (this.img == null){");
                sb.AppendLine("               this.img = new Image();");
                sb.AppendLine("               this.img.onload = function(){");
                sb.AppendLine("                   that.draw();");
                sb.AppendLine("               };");
                sb.AppendLine("           }");
                sb.AppendLine();
                sb.AppendLine("           this.img.src = this.anzeige[anzeigeIndex];");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Applies picture offsets to both addresses and registers them in a single REGPV$
                // message carrying the field index. Nothing is sent without ws or without an
                // address whose bitanzahl is above 0.
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sb.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                sb.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (pvString != null && pvString.length > 0){");
                sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Expects text of the form address=value and stores the number on whichever
                // address prints the same text. It does not redraw by itself.
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                sb.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Status bits 1 or 16 block input. Pressing and releasing set mouseDown and redraw
                // the field; leaving the canvas resets only a field that is still pressed.
                sb.AppendLine("   function mouseEvent(e, type){");
                sb.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       switch(type){");
                sb.AppendLine("           case 'down':");
                sb.AppendLine("               e.preventDefault();");
                sb.AppendLine("               that.mouseDown = 'true';");
                sb.AppendLine("               if ( that.border3D ) that.draw();");
                sb.AppendLine("               break;");
                sb.AppendLine("           case 'up':");
                sb.AppendLine("               that.mouseDown = 'false';");
                sb.AppendLine("               if ( that.border3D ) that.draw();");
                sb.AppendLine("               break;");
                sb.AppendLine("           case 'out':");
                sb.AppendLine("               if (that.mouseDown == 'true'){");
                sb.AppendLine("                   that.mouseDown = 'false';");
                sb.AppendLine("                   if (that.border3D == 'true') that.draw();");
                sb.AppendLine("               }");
                sb.AppendLine("               break;");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                sb.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                sb.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                sb.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                sb.AppendLine();
                sb.AppendLine("};");
                sb.AppendLine();
                // Wires mouse down, up and out, plus touch start and end, to the handlers. GetHTML
                // calls this only when web input is allowed.
                sb.AppendLine("aufruffeld.prototype.addMouseEventHandler = function(canv){");
                sb.AppendLine("   canv.onmousedown = this.mousedown;");
                sb.AppendLine("   canv.onmouseup = this.mouseup;");
                sb.AppendLine("   canv.onmouseout = this.mouseout;");
                sb.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                sb.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {

            }

            return sb.ToString();
        }

        private static string EscapeJsString(string value)
        {
            if (string.IsNullOrEmpty(value))
                return string.Empty;

            StringBuilder esc = new StringBuilder(value.Length);
            foreach (char c in value)
            {
                switch (c)
                {
                    case '\\':
                        esc.Append("\\\\");
                        break;
                    case '\'':
                        esc.Append("\\'");
                        break;
                    case '"':
                        esc.Append("\\\"");
                        break;
                    default:
                        if (c < 0x20 || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
                            esc.Append("\\u").Append(((int)c).ToString("x4"));
                        else
                            esc.Append(c);
                        break;
                }
            }
            return esc.ToString();
        }

        /// <summary>
        /// Builds one field's HTML at its position plus xOffset and yOffset. The result is an
        /// anchor around the div header, then a script that adds a canvas to div
        /// Feld_&lt;fieldIndex&gt;, configures fieldList[fieldIndex] and refreshes it. Any
        /// exception makes the method return an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder sb = null;
            string rtn = string.Empty;
            string stFont = null;
            string stAdd = null;

            try
            {
                sb = new StringBuilder();

                stFont = string.Empty;
                // Clamps the web language number minus one into the font list: language 1 gives
                // index 0, language 0 also gives 0, and language 5 with three fonts gives 2.
                Font currentFont = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];

                if (currentFont.Bold)
                    stFont += "Bold ";
                if (currentFont.Italic)
                    stFont += "Italic ";
                // Builds a font string such as "Bold 12pt Arial". The size goes through
                // Math.Round, which rounds half to even, so 10.5 becomes 10.
                stFont += Convert.ToInt32(Math.Round(currentFont.Size)) + "pt ";
                stFont += currentFont.Name;
                currentFont = null;

                // Maps Winkel 1, 2 and 3 to the file suffixes _90, _180 and _270 of the symbol
                // PNGs; any other value uses the file without a suffix.
                switch (pr_Winkel - 1)
                {
                    case 0:
                        stAdd = "_90";
                        break;
                    case 1:
                        stAdd = "_180";
                        break;
                    case 2:
                        stAdd = "_270";
                        break;

                    default:
                        stAdd = string.Empty;
                        break;
                }

                // The link is HTML-encoded for the href attribute and opened with target _blank.
                sb.AppendLine("<a href=\"" + WebUtility.HtmlEncode(pr_AufrufLink) + "\" target=\"_blank\">");
                sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, true));
                sb.AppendLine("</a>");

                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + Width.ToString() + ";");
                sb.AppendLine("           canvas.height = " + Height.ToString() + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new aufruffeld(canvas);");
                // Booleans are written as the strings 'true' and 'false', which the script
                // compares as text.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                // The lowercased effect name is written out; the script treats 'none' as a plain
                // fill.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_Winkel.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + EscapeJsString(stFont) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].aufruflink = '" + EscapeJsString(pr_AufrufLink) + "';");
                // Colors go out through ColorTranslator.ToHtml. Indexes 0 and 1 become the two
                // background states, and 2 and 3 the two foreground states.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[0]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[1]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[2]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[3]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + pr_AnzeigeAls.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + pr_Passwort.ToString() + ";");
                // An address with BitAnzahl 0 is not written, so the script keeps pvAdr null and
                // always shows state 0. With the picture offset on, the offsets passed in are
                // built into the address string.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    if (Adresse.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Same as the main address, except that the status address also passes its
                // array-offset flag to the script.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Text mode writes each state's text in the web language, JS-escaped. Here the
                // text key takes the web language number directly.
                if (pr_AnzeigeAls == 0)
                {
                    for (int i = 0; i <= 1; i++)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = '" +
                                     EscapeJsString(Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(pr_TextNR[i], GlobalFile.glbProject.webRemoteSettings.language)])) + "';");
                    }
                }
                else
                {
                    // Symbol mode writes a relative path per state; for example, number 1234 with
                    // Winkel 1 gives 'Symbols/12/34_90.png'. A negative number writes nothing for
                    // that state.
                    for (int i = 0; i <= 1; i++)
                    {
                        if (pr_SymbolNR[i] >= 0)
                            sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = 'Symbols/" +
                                         (Strings.Format(pr_SymbolNR[i] / 100, "00")) + "/" +
                                         (Strings.Format(pr_SymbolNR[i] % 100, "00")) + stAdd + ".png';");
                    }
                }

                // Mouse and touch handlers are attached only when the web remote settings allow
                // input.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");

                // The final refresh either draws the text at once or starts loading the state's
                // image.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");

                rtn = sb.ToString();
                sb = null;
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
            finally
            {
                stFont = null;
                stAdd = null;
            }

            return rtn;
        }
        /// <summary>
        /// Copies style from a template field of the same type. With existingField false it also
        /// copies size, display mode, rotation and both text and symbol numbers, and rebuilds the
        /// symbol paths. With existingField true the field keeps those and takes only frame,
        /// transparency, corners, effect, colors and fonts. Templates of another type are ignored,
        /// and exceptions go to the error log.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_Aufruf)
                {
                    Feld_Aufruf Feld = (Feld_Aufruf)tmp;

                    if (!existingField)
                    {
                        this.Width = Feld.Width;
                        this.Height = Feld.Height;
                        pr_AnzeigeAls = Feld.AnzeigeAls;
                        pr_Winkel = Feld.Winkel;

                        for (int i = 0; i <= pr_SymbolNR.Length - 1; ++i)
                        {
                            // Feld[i] reads the template's symbol number through its indexer.
                            pr_SymbolNR[i] = Feld[i];
                            pr_TextNR[i] = Feld.get_TextNr(i);
                            int d_nr = this[i] / 100;
                            int i_nr = this[i] % 100;
                            set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + d_nr, 2) + "\\" + Strings.Right("00" + i_nr, 2));
                        }
                    }

                    pr_Mode3D = Feld.Mode3D;
                    pr_transparent = Feld.Transparent;
                    RoundCorners = Feld.RoundCorners;
                    Effect = Feld.Effect;
                    // A fresh list holding the template's first four colors, so the two fields do
                    // not share one list. A template with fewer colors throws here, and the
                    // exception is logged.
                    pr_Farbwahl = new List<Color>();

                    int i2 = 0;
                    do
                    {
                        pr_Farbwahl.Add(Feld.Farbwahl[i2]);
                        ++i2;
                    }
                    while (i2 <= 3);

                    this.BackColor = Farbwahl[0];

                    // Template fonts replace the contents of pr_Sprache.
                    pr_Sprache = new List<Font>();
                    // The Font objects are the template's own instances; only the list is new.
                    int loopTo = Feld.Sprache.Count - 1;
                    for (i2 = 0; i2 <= loopTo; ++i2)
                    {
                        pr_Sprache.Add(Feld.Sprache[i2]);
                    }

                    // Each language beyond the template's font count gets the font described by
                    // its RemoteZusatz entry, or 10 pt sans serif when that entry is empty. With 2
                    // template fonts and 4 languages, indexes 2 and 3 are added.
                    if (GlobalFile.glbProject.LanguageCount > Feld.Sprache.Count)
                    {
                        int loopTo1 = GlobalFile.glbProject.LanguageCount - 1;
                        for (i2 = Feld.Sprache.Count; i2 <= loopTo1; ++i2)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i2] != null && GlobalFile.glbProject.RemoteZusatz[i2] != string.Empty)
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i2]));
                            else
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                        }
                    }

                    Feld = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        #endregion
    }
}
