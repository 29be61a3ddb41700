/*
 * Implements a designer field control, set up through a property grid, that draws either a
 * localized text or a cached symbol bitmap, optionally framed by a 3D border. It also stores a
 * database connection string and a provider mode as settings. Most property setters write a
 * private field and mark the project as changed through GlobalFile.SetChangeFlag; the
 * display-related setters also call CheckSize, which resizes the control to the symbol image when
 * auto size is on. Instances are built in one of two ways: with defaults, copied from a template
 * in GlobalFile.fieldDefaults[33] when one exists, or from a legacy cOldFeldDaten record whose
 * packed values are decoded into colors, fonts, and text or symbol numbers. OnPaint renders from
 * that same state, and setViewSettings copies appearance from another instance.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;
using TypeConverter = System.ComponentModel.TypeConverterAttribute;
namespace ValvoTra
{
    public class DBDataProvider : Feld
    {
        int pr_Passwort;
        bool pr_Mode3D;
        int pr_AnzeigeAls;
        string pr_Funktionstaste;
        int pr_Winkel;
        int pr_Ausrichtung;
        string pr_DBConnection;
        DBProviderMode pr_mode;
        bool pr_transparent;

        /// <summary>
        /// Two symbol numbers, each encoded as folder*100 + file; only entry 0 is painted or used
        /// for sizing, and a negative entry 0 disables symbol drawing.
        /// </summary>
        int[] pr_SymbolNR;
        /// <summary>
        /// Symbol paths built from pr_SymbolNR as SymbolPath + two-digit folder + backslash +
        /// two-digit file; CheckSize and OnPaint pass entry 0 to GlobalFile.GetSymbolFromCache.
        /// </summary>
        string[] pr_SymbolName;
        /// <summary>
        /// Two text numbers; entry 0 with the current language forms the key into the project's
        /// field text list when the field shows text.
        /// </summary>
        int[] pr_TextNr;
        /// <summary>
        /// Four colors: OnPaint uses entry 0 as background and effect color and entry 2 as text and
        /// second effect color.
        /// </summary>
        List<Color> pr_Farbwahl;
        int pr_lastWinkel;
        int pr_actualWinkel;
        bool pr_SymbolLoaded;

        /// <summary>
        /// Read-only placeholder: the grid shows "..." and the ViewEditor opens from this row, so
        /// the getter has no state behind it.
        /// </summary>
        [PropertyOrder(11)]
        [customCategory("*Darstellung")]
        [System.ComponentModel.Editor(typeof(ValvoTra.CustomPropertyGrid.ViewEditor), typeof(UITypeEditor))]
        [DisplayName("*Dars")]
        [customDescription("*Darstellung_desc")]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        [customCategory("*Verhalten")]
        [PropertyOrder(9)]
        [TypeConverter(typeof(PasswortConverter))]
        [customDescription("*Berechtigung_desc")]
        [DisplayName("*Passwort")]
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
        /// Toggling the frame changes the required size by 4 pixels per axis, so the setter calls
        /// CheckSize before flagging the change.
        /// </summary>
        [customDescription("*3DRahmen_desc")]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [DisplayName("*3DRahmen")]
        [PropertyOrder(10)]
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
        /// 0 shows text; any value above 0 shows the symbol, which is why only a positive value
        /// triggers a resize.
        /// </summary>
        [customDescription("*AnzeigeAls_desc")]
        [PropertyOrder(6)]
        [TypeConverter(typeof(AnzeigeConverter))]
        [customCategory("*Darstellung")]
        [DisplayName("*AnzeigeAls")]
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
                {
                    this.CheckSize();
                }

                GlobalFile.SetChangeFlag(true);
            }
        }

        [DisplayName("*TextOrder")]
        [PropertyOrder(7)]


        [customCategory("*Darstellung")]
        [customDescription("*Ausrichtung_desc")]
        [TypeConverter(typeof(AusrichtungConverter))]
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
        /// Turning auto size on resizes at once, but only when it was off before and the field
        /// shows a valid symbol; turning it off keeps the current size. The change flag is set in
        /// every case, even when the value did not change.
        /// </summary>
        [customDescription("*Auto_Size_desc")]
        [PropertyOrder(8)]
        [DisplayName("*Auto_Size")]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        public virtual bool Auto_Size
        {
            get
            {
                return pr_Autosize;
            }
            set
            {
                if (value == true)
                {
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        if (AnzeigeAls > 0 & pr_SymbolNR[0] >= 0) CheckSize();
                    }
                }
                else
                {
                    pr_Autosize = value;
                }

                GlobalFile.SetChangeFlag(true);
            }
        }


        /// <summary>
        /// Any size change, including the one CheckSize itself makes, routes back into CheckSize,
        /// so auto-sized fields snap back to the symbol size after a manual resize.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, System.EventArgs e)
        {
            CheckSize();
        }


        //Wird bei Änderungen des Anzeigemodus aufgerufen
        public override void CheckSize(bool Forceflag = false)
        {
            // A forced call resizes even when auto size is off; nothing happens in text mode
            // (AnzeigeAls 0) or when symbol 0 is negative.
            if (Auto_Size | Forceflag)
            {
                if (AnzeigeAls > 0 & pr_SymbolNR[0] >= 0)
                {
                    int newwidth;
                    int newheight;

                    // Reads the current rotation's cached image only to take its dimensions; e.g.
                    // 32x24 becomes 36x28 with the 3D frame, which matches the 2-pixel inset
                    // OnPaint uses on each side.
                    Image tmpbmp = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);
                    newheight = tmpbmp.Height;
                    newwidth = tmpbmp.Width;
                    tmpbmp = null;
                    if (pr_Mode3D)
                    {
                        newheight = newheight + 4;
                        newwidth = newwidth + 4;
                    }

                    // Setting Width raises SizeChanged, which calls CheckSize again; this
                    // comparison ends that nesting, because once both sizes match the nested call
                    // does nothing.
                    if ((this.Width != newwidth | this.Height != newheight))
                    {
                        this.Width = newwidth;
                        this.Height = newheight;
                        this.Invalidate();
                        // Lets the open picture move its selection markers to the new bounds;
                        // skipped when no picture is current.
                        if (GlobalFile.frmMain0.currentPicture != null) GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                    }
                }
            }
        }



        [PropertyOrder(13)]
        [DisplayName("*Funktionstaste")]

        [TypeConverter(typeof(ShortCutConverter))]
        [customCategory("*Verhalten")]
        [customDescription("*Funktionstaste_desc")]
        [System.ComponentModel.Editor(typeof(ValvoTra.CustomPropertyGrid.ShortCutSelector), typeof(UITypeEditor))]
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




        [customDescription("*Rotation_desc")]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(RotationConverter))]
        [DisplayName("*Rotation")]
        [PropertyOrder(15)]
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
        /// The value is trimmed when read from a legacy record; the setter flags a change only when
        /// the text differs by binary comparison.
        /// </summary>
        [customDescription("*DBReport_DBConnection_desc")]
        [DisplayName("*DBReport_DBConnection")]
        [PropertyOrder(29)]
        [TypeConverter(typeof(DBReportDBConnectionConverter))]
        [customCategory("*Verhalten")]
        public string DBConnection
        {
            get
            {
                return pr_DBConnection;
            }
            set
            {
                if (Operators.CompareString(value, pr_DBConnection, false) != 0)
                {
                    pr_DBConnection = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Flags a change only on a real mode switch; legacy records map their EinFeld value
        /// straight onto this enum.
        /// </summary>
        [PropertyOrder(30)]
        [TypeConverter(typeof(DBDataProviderModeConverter))]
        [DisplayName("*SQLDataProviderMode")]
        [customDescription("*SQLDataProviderMode_desc")]
        [customCategory("*Verhalten")]
        public DBProviderMode Mode
        {
            get
            {
                return this.pr_mode;
            }
            set
            {
                if ((value != pr_mode))
                {
                    pr_mode = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// When true, OnPaint sets BackColor to Transparent and skips the effect background.
        /// </summary>
        [customDescription("*BackgrndTransparent_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(99)]
        [customCategory("*Darstellung")]
        [DisplayName("*BackgrndTransparent")]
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
        /// Hidden from the grid; must hold at least four entries because OnPaint and
        /// setViewSettings read indexes 0 to 3.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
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
        /// One font per project language, indexed by the current language in OnPaint; OnPaint may
        /// write a different font back into the list.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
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
        /// Exposed to other .NET languages as SymbolNr; valid indexes are 0 and 1, and anything
        /// else throws IndexOutOfRangeException.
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
                pr_lastWinkel = 0; // Um die richtige Bitmap zu laden
                GlobalFile.SetChangeFlag(true);
            }

        }

        /// <summary>
        /// Callers must keep names in step with the symbol numbers; the constructors and
        /// setViewSettings rebuild names from numbers, but the indexer setter does not.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }


        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        [System.ComponentModel.Browsable(false)]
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
        /// Valid indexes are 0 and 1; only index 0 is used for painting.
        /// </summary>
        public int get_TextNr(int index)
        {
            return pr_TextNr[index];
        }


        public void set_TextNr(int index, int value)
        {
            pr_TextNr[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Creates a new field with defaults. When the defaults list has a DBDataProvider at index
        /// 33, that template's view settings are copied; otherwise built-in defaults are used.
        /// </summary>
        public DBDataProvider()
        {
            // Control styles request double-buffered user painting with a transparent-capable back
            // color, so OnPaint does all drawing and does not flicker.
            this.SizeChanged += Feld_Schalter_SizeChanged;
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_TextNr = new int[2];
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            this.SetStyle(ControlStyles.Opaque, false);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            UpdateStyles();

            // Settings not taken from the template: empty name, layer 0, hotkey "ohne", alignment
            // 1, no password, empty connection and Query mode.
            FeldName = string.Empty;
            Layer = 0;
            pr_Funktionstaste = "ohne";
            pr_Ausrichtung = 1;
            pr_Passwort = 0;
            pr_DBConnection = string.Empty;
            pr_mode = DBProviderMode.Query;


            // The template needs at least 34 entries to have index 33; the type test keeps other
            // field types from being copied.
            if ((GlobalFile.fieldDefaults.Count >= 34 && GlobalFile.fieldDefaults[33] != null && GlobalFile.fieldDefaults[33] is DBDataProvider))
            {
                setViewSettings(GlobalFile.fieldDefaults[33]);
            }
            else
            {
                pr_Mode3D = true;
                pr_AnzeigeAls = 0;
                pr_Winkel = 0;

                RoundCorners = 0;
                Effect = FieldEffect.None;
                pr_Farbwahl = new List<Color>();

                // Colors 0 and 1 start as opaque light gray (0xC0 per channel), and colors 2 and 3
                // as black.
                pr_Farbwahl.Add(Color.FromArgb(0XFF, 0XC0, 0XC0, 0XC0));
                pr_Farbwahl.Add(Color.FromArgb(0XFF, 0XC0, 0XC0, 0XC0));
                pr_Farbwahl.Add(Color.Black);
                pr_Farbwahl.Add(Color.Black);

                // Adds one font per language: the font named in RemoteZusatz when it is set and
                // not empty, otherwise 10-point generic sans serif.
                for (int i = 0, loopTo = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo; i++)
                {
                    if (!(GlobalFile.glbProject.RemoteZusatz[i] is null) && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[i], string.Empty, false) != 0)
                    {
                        pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                    }
                    else
                    {
                        pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                    }
                }

                for (int i = 0, loopTo1 = pr_SymbolNR.Length - 1; i <= loopTo1; i++)
                {
                    pr_SymbolNR[i] = 0;
                    pr_TextNr[i] = 0;
                    int p1 = 0;
                    int p2 = 0;
                    // Both numbers are zero here, so each name becomes SymbolPath + "00\00".
                    set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + p1.ToString(), 2) + @"\" + Strings.Right("00" + p2.ToString(), 2));
                }
            }
        }

        /// <summary>
        /// Converts a legacy field record. Several values go through the public setters, which set
        /// the change flag and may call CheckSize; symbol names are derived after the numbers are
        /// loaded.
        /// </summary>
        public DBDataProvider (cOldFeldDaten f)
        {
            this.SizeChanged += Feld_Schalter_SizeChanged;
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_TextNr = new int[2];

            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            this.SetStyle(ControlStyles.Opaque, false);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            UpdateStyles();
            pr_Feldnummer = f.FeldNum;
            // TrimEnd with an empty array strips trailing whitespace, such as the padding of
            // fixed-width name fields.
            FeldName = f.FeldNam.TrimEnd(new char[0]);
            //Info-Text nicht indiziert?!, funktioniert aber so einwandfrei
            InfoText = (f.get_TextPara(5) * 256) + f.get_TextPara(4);
            this.Position  = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0 to 15 fall back to layer 0.
            if (f.Layer >= 0 & f.Layer <= 15)
            {
                this.Layer = f.Layer;
            }
            else
            {
                Layer = 0;
            }

            this.isFixed = f.Fixed;

            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            Passwort = f.PassWort;
            Mode3D = (f.D3Darst != 0);
            // Keeps only bit 0x80 of text parameter 0, so AnzeigeAls becomes 128 (symbol mode) or
            // 0 (text mode).
            AnzeigeAls = Conversions.ToInteger(Operators.AndObject(f.get_TextPara(0) & 0x80, 128));
            Funktionstaste = f.HotKey.TrimEnd(new char[0]);
            Winkel = f.Winkel;
            Ausrichtung = f.Nachkomma;

            try
            {
                pr_mode = (DBProviderMode)f.EinFeld;
            }
            catch (Exception ex)
            {
                pr_mode = DBProviderMode.Query;
            }
            if (!(f.Formel is null))
            {
                pr_DBConnection = f.Formel.Trim();
            }
            else
            {
                pr_DBConnection = string.Empty;
            }
            pr_Farbwahl = new List<Color>();
            for (int i = 0; i <= 3; i++)
            {
                // The stored integer holds the channels in blue-green-red order, so R and B are
                // swapped: a stored 0x0000FF gives B=0xFF and becomes opaque red after the swap.
                var tmpColor = Color.FromArgb(Conversions.ToInteger(f[i]));
                pr_Farbwahl.Add(Color.FromArgb(0XFF, tmpColor.B, tmpColor.G, tmpColor.R));
            }
            // Colors must be filled before this line, since Farbwahl[0] is read here.
            this.BackColor = Farbwahl[0];
            // Legacy records carry three fonts; languages beyond the third get a 10-point sans
            // serif default, e.g. 5 languages add 2 defaults. With fewer than three languages, all
            // three fonts are still kept.
            for (int i = 0; i <= 2; i++)
                pr_Sprache.Add(f.getFont(i));



            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int i = 0, loopTo1 = GlobalFile.glbProject.LanguageCount - 4; i <= loopTo1; i++)
                {
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                }
            }
            // The same bit that set AnzeigeAls decides whether TextVote values are text numbers
            // (bit clear) or symbol numbers (bit set); the other array keeps its zero defaults.
            if (((f.get_TextPara(0) & 0x80) == 0))
            {
                for (int i = 0, loopTo2 = pr_TextNr.Length - 1; i <= loopTo2; i++)
                {
                    set_TextNr(i, f.get_TextVote(i));
                }
            }
            else
            {
                for (int i = 0, loopTo3 = pr_SymbolNR.Length - 1; i <= loopTo3; i++)
                {
                    // Goes through the indexer, which also resets pr_lastWinkel and sets the
                    // change flag.
                    this[i] = f.get_TextVote(i);
                }
            }
            for (int i = 0, loopTo4 = pr_SymbolNR.Length - 1; i <= loopTo4; i++)
            {
                // Splits the symbol number into folder and file: 1203 gives "12\03", and 5 gives
                // "00\05". Strings.Right keeps only the last two digits of each part.
                int p1 = this[i] / 100;
                int p2 = this[i] % 100;
                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + p1.ToString(), 2) + @"\" + Strings.Right("00" + p2.ToString(), 2));
            }


            // Bit 6 of text parameter 0 marks a transparent background; when it is clear, the
            // field keeps its default.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                pr_transparent = true;
            }
            pr_Autosize = f.Auto_Size;
        }

        public override string ToString()
        {
            // Returns the localized type name from the language resources, not the field name.
            return GlobalFile.Language.GetString("*field_type_dbdataprovider");
        }

        /// <summary>
        /// Draws in this order: background, then text or symbol, then the 3D frame. An exception
        /// anywhere in that sequence leaves the rest undrawn, but base.OnPaint still runs.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            try
            {
                Graphics tmpGraphics = pe.Graphics;
                if (pr_transparent)
                {
                    this.BackColor = Color.Transparent;
                }
                else
                {
                    this.DrawEffect(ref tmpGraphics, Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[2]);
                }

                // Hier Text anzeigen
                string AnzeigeText;
                // Text mode: looks up the text with TextNr(0) and a 1-based language number
                // (AktuelleSprache + 1), while the font list is indexed 0-based by the same
                // language.
                if (AnzeigeAls == 0)
                {
                    TextKey tmpkey;
                    try
                    {
                        tmpkey = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                        AnzeigeText = Conversions.ToString(GlobalFile.glbProject.FieldTextList[tmpkey]);
                    }
                    catch (Exception ex)
                    {
                        // Any lookup failure, such as a missing key, falls back to the field's
                        // info text.
                        AnzeigeText = FeldInfo;
                    }

                    tmpGraphics = pe.Graphics;
                    int sprachIndex = GlobalFile.glbProject.AktuelleSprache;
                    Font tmpFont = pr_Sprache[sprachIndex];
                    // The font goes in by ref, and the returned font is stored back so the next
                    // paint uses it.
                    this.DrawStringWordWrapped(ref tmpGraphics, AnzeigeText, 0, 0, this.Width, this.Height, pr_Farbwahl[2], ref tmpFont, pr_Ausrichtung, pr_Winkel);
                    pr_Sprache[sprachIndex] = tmpFont;
                }
                else
                {
                    // Despite their names, PaintLeft and Painttop hold the drawable width and
                    // height; the 3D frame takes 2 pixels per side, so a 36x28 field draws the
                    // symbol at (2,2) with size 32x24.
                    int PaintLeft = this.Width;
                    int Painttop = this.Height;
                    int x = 0;
                    int y = 0;
                    if (pr_Mode3D)
                    {
                        x = 2;
                        y = 2;
                        PaintLeft = PaintLeft - 4;
                        Painttop = Painttop - 4;
                    }
                    Image tmpbmp;
                    // Skips drawing when the frame leaves no area or symbol 0 is negative; the
                    // cache call passes false where CheckSize passes true.
                    if (PaintLeft > 0 & Painttop > 0 && pr_SymbolNR[0] >= 0)
                    {
                        tmpbmp = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false); ;
                        GlobalFile.DrawImage(pe.Graphics, tmpbmp, x, y, PaintLeft, Painttop);
                        tmpbmp = null;
                    }
                }

                if (pr_Mode3D)
                {
                    // Square corners, or a rounding value rejected by RoundingInvalid, get
                    // hand-drawn 1-pixel lines; valid rounding uses DrawBorder_3D with thicker
                    // pens.
                    if (RoundCorners == 0 | RoundingInvalid(RoundCorners))
                    {
                        Pen PnBrushLight;
                        Pen PnBrushDark;
                        Pen PnBrushWhite;
                        Pen PnBrushBlack;
                        PnBrushLight = new Pen(GlobalFile.BorderColorLight, 1);
                        PnBrushDark = new Pen(GlobalFile.BorderColorDark, 1);
                        PnBrushWhite = new Pen(GlobalFile.BorderColorLightLight, 1);
                        PnBrushBlack = new Pen(GlobalFile.BorderColorDarkDark, 1);

                        // Light and white lines along the top and left, dark and black lines along
                        // the bottom and right, give a raised look.
                        pe.Graphics.DrawLine(PnBrushLight, 0, 0, 0, this.Height);
                        pe.Graphics.DrawLine(PnBrushWhite, 1, 0, 1, this.Height - 1);
                        pe.Graphics.DrawLine(PnBrushLight, 0, 0, this.Width, 0);
                        pe.Graphics.DrawLine(PnBrushWhite, 1, 1, this.Width, 1);
                        pe.Graphics.DrawLine(PnBrushDark, this.Width - 2, 1, this.Width - 2, this.Height);
                        pe.Graphics.DrawLine(PnBrushBlack, this.Width - 1, 0, this.Width - 1, this.Height);
                        pe.Graphics.DrawLine(PnBrushDark, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                        pe.Graphics.DrawLine(PnBrushBlack, 0, this.Height - 1, this.Width, this.Height - 1);
                        // Pens hold GDI handles and are disposed after each paint.
                        PnBrushLight.Dispose();
                        PnBrushDark.Dispose();
                        PnBrushWhite.Dispose();
                        PnBrushBlack.Dispose();
                        PnBrushLight = null;
                        PnBrushDark = null;
                        PnBrushWhite = null;
                        PnBrushBlack = null;
                    }
                    else
                    {
                        Pen PnBrushLight;
                        Pen PnBrushDark;
                        Pen PnBrushWhite;
                        Pen PnBrushBlack;
                        PnBrushDark = new Pen(GlobalFile.BorderColorDark, 3);
                        PnBrushLight = new Pen(GlobalFile.BorderColorLight, 3);
                        PnBrushBlack = new Pen(GlobalFile.BorderColorDarkDark, 2);
                        PnBrushWhite = new Pen(GlobalFile.BorderColorLightLight, 2);
                        this.DrawBorder_3D(pe.Graphics, RoundCorners, PnBrushWhite, PnBrushBlack, PnBrushLight, PnBrushDark, this.Width, this.Height);

                        PnBrushDark.Dispose();
                        PnBrushLight.Dispose();
                        PnBrushBlack.Dispose();
                        PnBrushWhite.Dispose();
                        PnBrushDark = null;
                        PnBrushLight = null;
                        PnBrushBlack = null;
                        PnBrushWhite = null;
                    }
                }
            }
            catch (Exception ex)
            {
            }

            base.OnPaint(pe);
        }

        /// <summary>
        /// Copies appearance from another DBDataProvider; any other type is ignored. With
        /// existingField true, the target keeps its size, display mode, rotation, and symbol and
        /// text numbers, and only frame, transparency, corners, effect, colors and fonts are
        /// copied.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp is object && tmp is DBDataProvider)
                {
                    DBDataProvider p = (DBDataProvider)tmp;
                    if (!existingField)
                    {
                        this.Width = p.Width;
                        this.Height = p.Height;

                        this.pr_AnzeigeAls = p.AnzeigeAls;
                        this.pr_Winkel = p.Winkel;

                        // Symbol names are rebuilt from the copied numbers with the same
                        // folder/file rule as the constructors, not copied from the source.
                        for (int i = 0, loopTo = pr_SymbolNR.Length - 1; i <= loopTo; i++)
                        {
                            pr_SymbolNR[i] = p[i];
                            pr_TextNr[i] = p.get_TextNr(i);
                            int tmpnr = this[i] / 100;
                            int tmpnr2 = this[i] % 100;
                            set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + tmpnr.ToString(), 2) + @"\" + Strings.Right("00" + tmpnr2.ToString(), 2));
                        }
                    }

                    this.pr_Mode3D = p.Mode3D;
                    this.pr_transparent = p.Transparent;
                    RoundCorners = p.RoundCorners;
                    Effect = p.Effect;
                    // A new four-entry list is built, so later edits to the source list do not
                    // affect this field; the source must have at least four colors.
                    pr_Farbwahl = new List<Color>();
                    for (int i = 0; i <= 3; i++)
                        pr_Farbwahl.Add(p.Farbwahl[i]);
                    this.BackColor = Farbwahl[0];

                    // The current fonts are replaced by the copied ones, then topped up
                    // with defaults up to the project's language count.
                    this.pr_Sprache.Clear();
                    for (int i = 0, loopTo1 = p.Sprache.Count - 1; i <= loopTo1; i++)
                    {
                        this.pr_Sprache.Add(p.Sprache[i]);
                    }
                    if (GlobalFile.glbProject.LanguageCount > p.Sprache.Count)
                    {
                        // Fills languages the source had no font for, using the RemoteZusatz font
                        // name when set, else 10-point sans serif.
                        for (int i = p.Sprache.Count, loopTo2 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo2; i++)
                        {
                            if (!(GlobalFile.glbProject.RemoteZusatz[i] is null) && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[i], string.Empty, false) != 0)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are written to the error log and not rethrown, so a partial copy may
                // remain.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
