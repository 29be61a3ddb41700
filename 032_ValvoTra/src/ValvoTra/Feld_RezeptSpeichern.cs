/*
 * Defines a form field that shows either a text or a symbol image, and that can also emit
 * JavaScript so the same field is drawn on an HTML canvas in the web view. Nearly every property
 * setter marks the project as changed through GlobalFile.SetChangeFlag. A field is created in one
 * of three ways: from defaults, which copies the look of GlobalFile.fieldDefaults[14] through
 * setViewSettings; from a picture number; or from an old data record, which the third constructor
 * converts member by member. On screen, OnPaint draws the background, the text or symbol, and an
 * optional 3D border, while CheckSize fits the control to its symbol when auto size is on. The
 * script that GetHTML writes calls new rezeptspeichern(...), so the page needs GetHTMLDefinition's
 * output loaded before it.
 */
using System;
using System.Text;
using System.Web;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using ValvoTra.CustomPropertyGrid;  // Namespace für erweitertes PropertyGrid, das in dieser Anwendung benutzt wird.

namespace ValvoTra
{
    public class Feld_RezeptSpeichern : Feld
    {
        /// <summary>
        /// Access level written to the web script as berechtigung when the project has password
        /// management switched on.
        /// </summary>
        private int pr_Passwort;
        /// <summary>
        /// When true, a 2-pixel 3D border surrounds the content: CheckSize adds 4 pixels to each
        /// dimension and OnPaint insets the content by 2.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// Zero shows a text and any value above zero shows the symbol; old records give either 0
        /// or 128.
        /// </summary>
        private int pr_AnzeigeAls;
        /// <summary>
        /// Shortcut key text; a field created with defaults starts with "ohne".
        /// </summary>
        private string pr_Funktionstaste;
        /// <summary>
        /// Overwrite mode, kept in 0..2 by the setter and written to the web script as
        /// ueberschreiben.
        /// </summary>
        private int pr_Überschreiben;
        /// <summary>
        /// Recipe segment, kept in 1..16 by the setter; old records store it one lower.
        /// </summary>
        private int pr_RezeptSegment;
        /// <summary>
        /// Rotation in quarter turns: GetHTML maps 1, 2 and 3 to the _90, _180 and _270 symbol
        /// files, and the script rotates text for the same values, while 0 means unrotated.
        /// </summary>
        private int pr_Winkel;
        /// <summary>
        /// Text alignment passed to DrawStringWordWrapped; the default and old-data constructors
        /// set it to 1.
        /// </summary>
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        /// <summary>
        /// When true, OnPaint sets a transparent background instead of drawing the effect, and the
        /// web script skips its background fill.
        /// </summary>
        private bool pr_transparent;
        /// <summary>
        /// Four colors: 0 is the background, 2 is the text and effect color, and 1 and 3 are
        /// exported to the web script as second background and foreground colors.
        /// </summary>
        private List<Color> pr_Farbwahl;
        /// <summary>
        /// Two text numbers that are looked up in FieldTextList together with a language number;
        /// only entry 0 is drawn on screen.
        /// </summary>
        private int[] pr_TextNR;
        /// <summary>
        /// Two symbol numbers of the form folder*100+file, so 1234 means folder 12, file 34; a
        /// negative number means no symbol is drawn.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Symbol paths built from pr_SymbolNR as SymbolPath plus a two-digit folder, a backslash
        /// and a two-digit file; the old-data constructor and setViewSettings build them.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;

        /// <summary>
        /// The value is a fixed string and there is no setter; editing happens through the
        /// ViewEditor named in the attribute below.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Dars")]
        [Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        [PropertyOrder(12)]
        [customCategory("*Darstellung")]
        [customDescription("*Darstellung_desc")]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(99)]
        [CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        [customDescription("*BackgrndTransparent_desc")]
        [customCategory("*Darstellung")]
        public bool Transparent
        {
            get
            {
                return this.pr_transparent;
            }
            set
            {
                // Only a real change marks the project as modified, so assigning the same value
                // again leaves the change flag alone.
                if ((value != this.pr_transparent))
                {
                    this.pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*Passwort")]
        [customCategory("*Verhalten")]
        [PropertyOrder(10)]
        [customDescription("*Berechtigung_desc")]
        [TypeConverter(typeof(PasswortConverter))]
        public int Passwort
        {
            get
            {
                return this.pr_Passwort;
            }
            set
            {
                // Unlike Transparent, this setter marks a change on every assignment, even when
                // the value is the same.
                this.pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [PropertyOrder(11)]
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [customDescription("*3DRahmen_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Darstellung")]
        public bool Mode3D
        {
            get
            {
                return this.pr_Mode3D;
            }
            set
            {
                this.pr_Mode3D = value;
                // The size is recomputed because CheckSize adds 4 pixels for the 3D border; the
                // new size only applies when auto size is on.
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customCategory("*Darstellung")]
        [PropertyOrder(7)]
        [TypeConverter(typeof(AnzeigeConverter))]
        [customDescription("*AnzeigeAls_desc")]
        [CustomPropertyGrid.DisplayName("*AnzeigeAls")]
        public int AnzeigeAls
        {
            get { return pr_AnzeigeAls; }
            set
            {
                this.pr_AnzeigeAls = value;
                // Text mode has no image size to fit, so only symbol mode asks CheckSize to
                // resize.
                if ((value > 0))
                {
                    CheckSize();
                }

                GlobalFile.SetChangeFlag(true);
            }
        }
        [PropertyOrder(13)]
        [customCategory("*Verhalten")]
        [customDescription("*Funktionstaste_desc")]
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*Funktionstaste")]
        [TypeConverter(typeof(ShortCutConverter))]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set { this.pr_Funktionstaste = value; GlobalFile.SetChangeFlag(true); }
        }

        [PropertyOrder(9)]
        [CustomPropertyGrid.DisplayName("*Überschreiben")]
        [customDescription("*Überscheiben_desc")]
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(RezeptÜberschreibenConverter))]
        public int Überschreiben
        {
            get { return pr_Überschreiben; }
            set
            {
                // Values outside 0..2 are dropped without an error and without marking a change.
                if (((value >= 0) && (value <= 2)))
                {
                    this.pr_Überschreiben = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*RezeptSegment")]
        [customDescription("*RezeptSegment_desc")]
        [TypeConverter(typeof(ZeigerBreiteConverter))]
        [PropertyOrder(8)]
        [customCategory("*Verhalten")]
        public int RezeptSegment
        {
            get { return pr_RezeptSegment; }
            set
            {
                // Out-of-range values are ignored, so the field keeps its previous segment; in the
                // old-data constructor an Adresse1 outside 0..15 therefore leaves the segment at
                // zero.
                if (((value >= 1) && (value <= 16)))
                {
                    this.pr_RezeptSegment = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*Rotation_desc")]
        [customCategory("*Darstellung")]
        [PropertyOrder(15)]
        [TypeConverter(typeof(RotationConverter))]
        [CustomPropertyGrid.DisplayName("*Rotation")]
        public int Winkel
        {
            get { return pr_Winkel; }
            set
            {
                // This setter does not refit the size; the rotated symbol size is applied by the
                // next CheckSize call, for example from a resize or a Mode3D or AnzeigeAls
                // assignment.
                this.pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Browsable(false)]
        public List<Color> Farbwahl
        {
            get { return pr_Farbwahl; }
            set
            {
                // Stores the list reference as given, so a caller that keeps editing the list it
                // passed in also changes this field's colors.
                this.pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Hidden from the grid by Browsable(false), so only code sets it.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*TextOrder")]
        [customCategory("*Darstellung")]
        [PropertyOrder(14)]
        [Browsable(false)]
        [customDescription("*Ausrichtung_desc")]
        [TypeConverter(typeof(AusrichtungConverter))]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set
            {
                this.pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*Auto_Size_desc")]
        [CustomPropertyGrid.DisplayName("*Auto_Size")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(8)]
        [customCategory("*Darstellung")]
        public virtual bool Auto_Size {
            get {  return pr_Autosize;  }
            set
            {
                // Switching on resizes at once, but only when it was off before; switching off
                // keeps the current size.
                if (value == true)
                {
                    // only if not already autosized
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        // This is the same symbol-mode test that CheckSize applies, which would do
                        // nothing otherwise.
                        if ((AnzeigeAls > 0) && (pr_SymbolNR[0] >= 0))
                        {
                            CheckSize();
                        }
                    }
                }
                else
                {
                    pr_Autosize = value;
                }
                // The change flag is set even when the value did not change.
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Any resize, whether by the user or by code, refits the field to its symbol when auto
        /// size is on, so a manual resize of an auto-sized symbol field snaps back.
        /// </summary>
        private void Feld_Schalter_SizeChanged(System.Object sender, System.EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Forceflag fits the size even when Auto_Size is off. For example, a symbol that comes
        /// back 32x32 gives a 32x32 field, or 36x36 with Mode3D.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if ((AnzeigeAls > 0) && (pr_SymbolNR[0] >= 0))
                {
                    // With rotation
                    Image pic = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    int height = pic.Height;
                    int width = pic.Width;

                    pic = null;
                    // Adds 2 pixels on each side for the 3D border that OnPaint draws around the
                    // content.
                    if (this.pr_Mode3D == true)
                    {
                        height += 4;
                        width += 4;
                    }
                    // Only change when size really has to be changed
                    if ((this.Width != width) || (this.Height != height))
                    {
                        this.Width = width;
                        this.Height = height;
                        this.Invalidate();

                        // Adjust markers, in case widget is moved
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// One font per project language, indexed by the zero-based AktuelleSprache in OnPaint and
        /// by the web language minus one in GetHTML.
        /// </summary>
        [Browsable(false)]
        public List<Font> Sprache
        {
            get { return pr_Sprache; }
            set
            {
                this.pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get { return this.pr_SymbolNR[index]; }
            set {
                this.pr_SymbolNR[index] = value;
                this.pr_lastWinkel = 0;  // Reset to load new picture when index changed
                GlobalFile.SetChangeFlag(true); 
            }
        }

        /// <summary>
        /// The stored path is returned as it is; writing a symbol number through the indexer does
        /// not update it.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return this.pr_SymbolName[index];
        }

        public void set_SymbolName(int index, string value)
        {
            // Writing a path marks a change, while reading it through get_SymbolName does not.
            this.pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        [Browsable(false)]
        public bool SymbolLoaded
        {
            // Unlike the other setters, this one does not mark the project as changed.
            get { return pr_SymbolLoaded; }
            set { this.pr_SymbolLoaded = value; }
        }

        public int get_TextNr(int index)
        {
            return this.pr_TextNR[index];
        }

        public void set_TextNr(int index, int value)
        {
            // Stores the number only and does not check the text list; an unknown number makes
            // OnPaint fall back to FeldInfo.
            this.pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Sets up only the two-entry arrays and the picture number; colors, fonts and texts are
        /// not set here.
        /// </summary>
        public Feld_RezeptSpeichern(int pic)
        {
            // The handler is hooked before any size is assigned, so size changes made later in the
            // constructor already go through CheckSize.
            this.SizeChanged += new System.EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName= new string[2];
            this.BildNr = pic;
        }

        /// <summary>
        /// Creates a field with an empty name on layer 0, then takes over the size, mode, angle,
        /// symbols, texts and look of the template GlobalFile.fieldDefaults[14].
        /// </summary>
        public Feld_RezeptSpeichern()
        {
            this.SizeChanged += new System.EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            this.FeldName = string.Empty;
            this.Layer = 0;

            pr_Funktionstaste = "ohne";
            pr_Ausrichtung = 1;
            pr_RezeptSegment = 1;
            // setViewSettings only copies when that entry is a Feld_RezeptSpeichern; otherwise the
            // color list stays null.
            this.setViewSettings(GlobalFile.fieldDefaults[14]);

        }

        /// <summary>
        /// Converts an old field record: geometry, layer, flags and appearance come from its
        /// members, and the packed text parameters decide between text mode and symbol mode.
        /// </summary>
        public Feld_RezeptSpeichern(cOldFeldDaten f)
        {
            this.SizeChanged += new System.EventHandler(Feld_Schalter_SizeChanged);
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();
            // Parameter 5 is the high part and parameter 4 the low part, so values of 1 and 2 give
            // 256*1+2 = 258.
            this.InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new System.Drawing.Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            this.BildNr = f.BildNr;
            // Only layers 0..15 are accepted; any other value falls back to layer 0.
            if(f.Layer >=0 && f.Layer <=15)
            {
                Layer = f.Layer;
            }
            else
            {
                Layer = 0;
            }
            this.isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            this.FieldgroupableBlocked = true;
            // These values go through the properties, so each one marks the project as changed,
            // and Mode3D and AnzeigeAls also call CheckSize.
            this.Passwort = f.PassWort;
            if (f.D3Darst == 0)
            {
                this.Mode3D = false;
            }
            else
            {
                this.Mode3D = true;
            }
            // Only bit 128 is kept, so AnzeigeAls becomes 0 (text) or 128 (symbol); for example, a
            // parameter of 133 gives 128.
            this.AnzeigeAls = f.get_TextPara(0) & 128;
            this.Funktionstaste = f.HotKey.TrimEnd();
            // The setter ignores values outside 0..2, which leaves the field at its default of
            // zero.
            this.Überschreiben = f.Nachkomma;
            // The record stores the segment zero-based, so 0 becomes segment 1; the setter drops
            // any result outside 1..16.
            this.RezeptSegment = f.Adresse1 + 1;
            this.Winkel = f.Winkel;
            this.Ausrichtung = 1;
            this.pr_Farbwahl = new List<Color>();
            // Record colors are read with red and blue swapped: a stored 0x0000FF reads as blue
            // through FromArgb and is rebuilt as opaque red. Alpha is forced to 255.
            for (int i = 0; i<=3; i++)
            {
                Color c = Color.FromArgb((int)f[i]);
                this.pr_Farbwahl.Add(Color.FromArgb(255, c.B, c.G, c.R));
            }
            // BackColor follows color 0, the background.
            this.BackColor = Farbwahl[0];
            // The record carries three fonts, and each further project language gets a 10-point
            // generic sans serif font; with five languages, two are added.
            for (int i = 0; i<=2; i++)
            {
                pr_Sprache.Add(f.getFont(i));
            }
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 4; i++)
                {
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif,10F));
                }
            }
            // The same text votes fill either the text numbers or the symbol numbers, depending on
            // the display mode, and the other array stays all zero.
            if ((f.get_TextPara(0) & 128) == 0)
            {
                for (int i = 0; i<=pr_TextNR.Length-1; i++)
                {
                    set_TextNr(i, f.get_TextVote(i));
                }
            }
            else
            {
                for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
                {
                    this[i] = f.get_TextVote(i);
                }
            }

            // Paths are built for both entries in either mode. For example, 1234 gives SymbolPath
            // + "12\34" and 5 gives SymbolPath + "00\05", while in text mode the zero numbers give
            // "00\00".
            for (int i = 0; i<=pr_SymbolNR.Length-1; i++)
            {
                int pr = (int)(this[i] / 100.0);
                int pl = this[i] % 100;
                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + pr.ToString(), 2) + @"\" + Strings.Right("00" + pl.ToString(), 2));
            }
            
            // Transparency comes from bit 6 of the first text parameter, as tested by
            // GlobalFile.IsBit16; it is written to the field directly, so no change flag is set
            // for it.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                this.pr_transparent = true;
            }
            // Auto size is copied last and written directly, so CheckSize is not run for it here.
            this.pr_Autosize = f.Auto_Size;
        }        

        /// <summary>
        /// Draws the background, then the content in the inner rectangle, then the border on top of
        /// the content; the base painting runs last.
        /// </summary>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            // Transparency is applied by setting BackColor, and the effect background is not drawn
            // for transparent fields.
            if (this.pr_transparent)
            {
                this.BackColor = Color.Transparent;
            }
            else
            {
                Graphics graphics = pe.Graphics;
                DrawEffect(ref graphics, Effect, this.Width, this.Height, Farbwahl[0], Farbwahl[2]);
            }
            ((PictureBox)this).ForeColor = Farbwahl[2];
            int x = this.Width;
            int y = this.Height;
            int rx = 0;
            int ry = 0;
            // With the 3D border, content is drawn into a rectangle inset by 2 pixels on each
            // side, which matches the 4 pixels CheckSize adds.
            if (this.pr_Mode3D == true)
            {
                rx = 2;
                ry = 2;
                x -= 4;
                y -= 4;
            }
            if (AnzeigeAls == 0)
            {
                string text = null;
                // Text keys use a one-based language number, hence AktuelleSprache + 1; any
                // failure in the lookup or the cast shows FeldInfo instead.
                try
                {
                    text = (string)GlobalFile.glbProject.FieldTextList[new TextKey(this.get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1)];
                }
                catch (Exception ex)
                {
                    text = FeldInfo;
                }

                int AktSprache = GlobalFile.glbProject.AktuelleSprache;
                Graphics graphics = pe.Graphics;
                // The font is passed by reference and written back, so whatever font the drawing
                // routine returns is kept in the list for the current language.
                Font font = pr_Sprache[AktSprache];
                this.DrawStringWordWrapped(ref graphics, text, rx, ry, x, y, pr_Farbwahl[2], ref font, pr_Ausrichtung, pr_Winkel);
                pr_Sprache[AktSprache] = font;
            }
            else
            {
                // Nothing is drawn when there is no symbol or when the 3D inset leaves no area, as
                // with a 4x4 field that has Mode3D on.
                if ((this.pr_SymbolNR[0] >= 0) && (x > 0) && (y > 0))
                {
                    Image pic = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                    GlobalFile.DrawImage(pe.Graphics, pic, rx, ry, x, y, false);
                    pic = null;
                }
            }
            if (this.pr_Mode3D == true)
            {
                // Square corners use eight single-pixel lines: light lines on the top and left,
                // dark lines on the right and bottom, which gives a raised look. Rounded corners
                // go through DrawBorder_3D with thicker pens.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    Pen pen_light_norm = new Pen(GlobalFile.BorderColorLight, 1F);
                    Pen pen_dark_norm = new Pen(GlobalFile.BorderColorDark, 1F);
                    Pen pen_light_extra = new Pen(GlobalFile.BorderColorLightLight, 1F);
                    Pen pen_dark_extra = new Pen(GlobalFile.BorderColorDarkDark, 1F);
                    pe.Graphics.DrawLine(pen_light_norm, 0, 0, 0, this.Height);
                    pe.Graphics.DrawLine(pen_light_extra, 1, 0, 1, this.Height - 1);
                    pe.Graphics.DrawLine(pen_light_norm, 0, 0, this.Width, 0);
                    pe.Graphics.DrawLine(pen_light_extra, 1, 1, this.Width, 1);
                    pe.Graphics.DrawLine(pen_dark_norm, this.Width - 2, 1, this.Width - 2, this.Height);
                    pe.Graphics.DrawLine(pen_dark_extra, this.Width - 1, 0, this.Width - 1, this.Height);
                    pe.Graphics.DrawLine(pen_dark_norm, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                    pe.Graphics.DrawLine(pen_dark_extra, 0, this.Height - 1, this.Width, this.Height - 1);
                    // Pens hold GDI resources and are disposed right after drawing.
                    pen_light_norm.Dispose();
                    pen_dark_norm.Dispose();
                    pen_light_extra.Dispose();
                    pen_dark_extra.Dispose();
                    pen_light_norm = null;
                    pen_dark_norm = null;
                    pen_light_extra = null;
                    pen_dark_extra = null;
                }
                else
                {
                    Pen pen_dark_norm = new Pen(GlobalFile.BorderColorDark, 3F);
                    Pen pen_light_norm = new Pen(GlobalFile.BorderColorLight, 3F);
                    Pen pen_dark_extra = new Pen(GlobalFile.BorderColorDarkDark, 2F);
                    Pen pen_light_extra = new Pen(GlobalFile.BorderColorLightLight, 2F);
                    DrawBorder_3D(pe.Graphics, RoundCorners, pen_light_extra, pen_dark_extra, pen_light_norm, pen_dark_norm, this.Width, this.Height);
                    pen_dark_norm.Dispose();
                    pen_light_norm.Dispose();
                    pen_dark_extra.Dispose();
                    pen_light_extra.Dispose();
                    pen_dark_norm = null;
                    pen_light_norm = null;
                    pen_dark_extra = null;
                    pen_light_extra = null;
                }
            }
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Returns the localized display name from the language resource.
            return GlobalFile.Language.GetString("*field_rezept_rezeptspeichern");
        }




        /// <summary>
        /// Returns the JavaScript class rezeptspeichern, which every field of this type shares;
        /// GetHTML creates one instance per field, sets its properties and calls refresh.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder s = null;

            try
            {
                s = new StringBuilder();

                s.AppendLine("var rezeptspeichern = function(canvas){");
                s.AppendLine();

                s.AppendLine("   var canv;");
                s.AppendLine("   var that = this;");
                s.AppendLine();

                // Initial values of each instance; GetHTML overwrites them per field, and any
                // value it does not write keeps the value set here.
                s.AppendLine("   this.anzeigeAls = 0;");
                s.AppendLine("   this.winkel = 0;");
                s.AppendLine("   this.border3D = 'false';");
                s.AppendLine("   this.effekt = 'none';");
                s.AppendLine("   this.transparent = 'false';");
                s.AppendLine("   this.bg_colors = new Array();");
                s.AppendLine("   this.fg_colors = new Array();");
                s.AppendLine("   this.anzeige = new Array();");
                s.AppendLine("   this.font = '16px Arial';");
                s.AppendLine("   this.ueberschreiben = 0;");
                s.AppendLine("   this.rezeptsegment = 1;");
                s.AppendLine("   this.berechtigung = 0;");
                s.AppendLine("   this.fieldIndex = 0;");
                s.AppendLine("   this.mouseDown = 'false';");
                s.AppendLine("   this.img = null;");
                s.AppendLine();
                s.AppendLine("   function constr(){");
                s.AppendLine("       canv = canvas;");
                s.AppendLine("   };constr();");
                s.AppendLine();

                s.AppendLine("   this.draw = function(){");
                s.AppendLine("       var context = canv.getContext('2d');");
                s.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                s.AppendLine();

                // Only entry 0 of the color and anzeige arrays is used for drawing.
                s.AppendLine("       var anzeigeIndex = 0;");
                s.AppendLine();

                s.AppendLine("       if (this.transparent == 'false'){");
                s.AppendLine("           if (this.effekt == 'none'){");
                s.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
                s.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                s.AppendLine("           }else{");
                s.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                s.AppendLine("           }");
                s.AppendLine("       }");
                s.AppendLine();

                s.AppendLine("       switch (this.anzeigeAls){");
                s.AppendLine("           case 0:");
                s.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
                s.AppendLine("               context.font = this.font;");
                s.AppendLine("               context.textBaseline = 'middle';");
                s.AppendLine();

                s.AppendLine("               var w = canv.width;");
                s.AppendLine("               var h = canv.height;");
                s.AppendLine();

                // Quarter turns around the canvas centre: 1 rotates by -90 degrees and 3 by +90
                // degrees, and both swap w and h so the text wraps to the rotated width; 2 turns
                // by 180 degrees. Each case saves the context so the restore below undoes it.
                s.AppendLine("               switch (this.winkel){");
                s.AppendLine("                       case 1:");
                s.AppendLine("                               context.save();");
                s.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                s.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                s.AppendLine("                               w = canv.height;");
                s.AppendLine("                               h = canv.width;");
                s.AppendLine("                               context.translate(-w / 2, -h / 2);");
                s.AppendLine("                               break;");
                s.AppendLine("                       case 2:");
                s.AppendLine("                               context.save();");
                s.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                s.AppendLine("                               context.rotate(-Math.PI);");
                s.AppendLine("                               context.translate(-w / 2, -h / 2);");
                s.AppendLine("                               break;");
                s.AppendLine("                       case 3:");
                s.AppendLine("                               context.save();");
                s.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                s.AppendLine("                               context.rotate(0.5 * Math.PI);");
                s.AppendLine("                               w = canv.height;");
                s.AppendLine("                               h = canv.width;");
                s.AppendLine("                               context.translate(-w / 2, -h / 2);");
                s.AppendLine("                               break;");
                s.AppendLine("               }");
                s.AppendLine();

                s.AppendLine("               context.textAlign = 'center';");
                // The text is centred in the middle of the area, which may be rotated, and wrapped
                // to its width.
                s.AppendLine("               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                s.AppendLine();

                s.AppendLine("               if (this.winkel > 0)");
                s.AppendLine("                       context.restore();");
                s.AppendLine();

                s.AppendLine("               break;");
                s.AppendLine();

                // Symbol mode draws only once the image has loaded; with the 3D border the image
                // is inset by 2 pixels, as on screen.
                s.AppendLine("           default:");
                s.AppendLine("               if (this.img != null){");
                s.AppendLine("                   if (this.border3D == 'true')");
                s.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                s.AppendLine("                   else");
                s.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                s.AppendLine("                   }");
                s.AppendLine();
                s.AppendLine("               break;");
                s.AppendLine("       }");
                s.AppendLine();
                s.AppendLine();


                // While pressed, the border is drawn with 'false', so it looks sunken as long as
                // the mouse is down.
                s.AppendLine("       if (this.border3D == 'true')");
                s.AppendLine("           if (this.mouseDown == 'false')");
                s.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                s.AppendLine("           else");
                s.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                s.AppendLine("   }");
                s.AppendLine();

                // Text mode draws at once. Symbol mode creates the Image only once, with an onload
                // handler that redraws, then sets its source, so drawing happens when loading
                // finishes and not in this call.
                s.AppendLine("   this.refresh = function(){");
                s.AppendLine("       if (this.anzeigeAls == 0){");
                s.AppendLine("           this.draw();");
                s.AppendLine("       }else{");
                s.AppendLine("           var anzeigeIndex = 0;");
                s.AppendLine();
                s.AppendLine("           if (this.img == null){");
                s.AppendLine("               this.img = new Image();");
                s.AppendLine("               this.img.onload = function(){");
                s.AppendLine("                   that.draw();");
                s.AppendLine("               };");
                s.AppendLine("           }");
                s.AppendLine();
                s.AppendLine("           this.img.src = this.anzeige[anzeigeIndex];");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();

                s.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){}");
                s.AppendLine();
                s.AppendLine("   this.UpdatePV = function(pvString){}");
                s.AppendLine();
                // Pressing sets mouseDown and redraws, and releasing clears it; leaving the canvas
                // resets the state only when it was pressed, so the border returns to its raised
                // look.
                s.AppendLine("   function mouseEvent(e, type){");
                s.AppendLine("       switch(type){");
                s.AppendLine("           case 'down':");
                s.AppendLine("               e.preventDefault();");
                s.AppendLine("               that.mouseDown = 'true';");
                s.AppendLine("               if ( that.border3D ) that.draw();");
                s.AppendLine("               break;");
                s.AppendLine("           case 'up':");
                s.AppendLine("               that.mouseDown = 'false';");
                s.AppendLine("               if ( that.border3D ) that.draw();");
                s.AppendLine("               break;");
                s.AppendLine("           case 'out':");
                s.AppendLine("               if (that.mouseDown == 'true'){");
                s.AppendLine("                   that.mouseDown = 'false';");
                s.AppendLine("                   if (that.border3D == 'true') that.draw();");
                s.AppendLine("               }");
                s.AppendLine("               break;");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();

                s.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                s.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                s.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                s.AppendLine();

                s.AppendLine("};");
                s.AppendLine();

                // Mouse and touch events are wired to the same handlers, so a touch acts like a
                // mouse press and release.
                s.AppendLine("rezeptspeichern.prototype.addMouseEventHandler = function(canv){");
                s.AppendLine("   canv.onmousedown = this.mousedown;");
                s.AppendLine("   canv.onmouseup = this.mouseup;");
                s.AppendLine("   canv.onmouseout = this.mouseout;");
                s.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                s.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                s.AppendLine("}");
            }
            catch (Exception ex)
            {
            }

            return s.ToString();
        }

        /// <summary>
        /// Builds the markup for one field: a positioned div from getDIVHeader, then a script that
        /// adds a canvas of the field's size, creates a rezeptspeichern instance in fieldList at
        /// fieldIndex, copies the settings and calls refresh. Any exception returns an empty
        /// string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder s = null;
            string tmp = null;
            string rotHTML = null;

            try
            {
                s = new StringBuilder();
                tmp = string.Empty;

                // Picks the font for the one-based web language, clamped into the list: language 1
                // gives index 0, language 7 with three fonts gives index 2, and language 0 gives
                // index 0.
                Font f = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1),0)];
                if (f.Bold == true)
                {
                    tmp += "Bold ";
                }
                if (f.Italic == true)
                {
                    tmp += "Italic ";
                }
                // The invariant culture keeps a decimal point in the size, as in "Bold 8.25pt
                // Arial", which is the CSS font shorthand the script assigns to context.font.
                tmp += f.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";
                tmp += f.Name;
                f = null;

                // Selects the suffix for the rotated symbol file: Winkel 1, 2 and 3 give _90, _180
                // and _270, and any other value uses the unrotated file.
                switch (pr_Winkel - 1)
                {
                    case 0:
                        rotHTML = "_90";
                        break;
                    case 1:
                        rotHTML = "_180";
                        break;
                    case 2:
                        rotHTML = "_270";
                        break;
                    default:
                        rotHTML = string.Empty;
                        break;
                }

                s.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, true));
                s.AppendLine("<script>");
                s.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                s.AppendLine("           var canvas = document.createElement('canvas');");
                s.AppendLine("           canvas.width = " + Width.ToString() + ";");
                s.AppendLine("           canvas.height = " + Height.ToString() + ";");
                s.AppendLine("           div.appendChild(canvas);");
                s.AppendLine();
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new rezeptspeichern(canvas);");
                // Booleans are written as the strings 'true' and 'false', which is the form the
                // script compares against.
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + this.pr_Mode3D.ToString().ToLower() + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + this.pr_transparent.ToString().ToLower() + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_Winkel.ToString() + ";");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].rezeptsegment = " + this.pr_RezeptSegment.ToString() + ";");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].ueberschreiben = " + this.pr_Überschreiben.ToString() + ";");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + tmp + "';");
                // ColorTranslator.ToHtml gives a #RRGGBB string, or a name for named colors, and
                // both work as canvas fill styles.
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[0] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[0]) + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[1] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[1]) + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[0] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[2]) + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[1] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[3]) + "';");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + this.pr_AnzeigeAls.ToString() + ";");
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");
                // Without password management, berechtigung is not written and keeps the script
                // default of 0.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                {
                    s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + this.pr_Passwort.ToString() + ";");
                }
                // In text mode, both text entries are written in the web language; in symbol mode,
                // only symbols numbered 0 or higher get an entry.
                if (pr_AnzeigeAls == 0)
                {
                    for (int i = 0; i <= 1; i++)
                    {
                        // Texts are encoded for a script string and put between single quotes.
                        s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = '" + HttpUtility.JavaScriptStringEncode(Convert.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this.pr_TextNR[i], GlobalFile.glbProject.webRemoteSettings.language)])) + "';");
                    }
                }
                else
                {
                    for (int i = 0; i <= 1; i++)
                    {
                        if (pr_SymbolNR[i] >= 0)
                        {
                            // Builds a relative image path, so symbol 1234 at Winkel 2 becomes
                            // Symbols/12/34_180.png.
                            s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = 'Symbols/" + Strings.Format(pr_SymbolNR[i] / 100, "00") + "/" + Strings.Format(pr_SymbolNR[i] % 100, "00") + rotHTML + ".png';");
                        }
                    }
                }
                // Without web input enabled, the canvas gets no event handlers and does not react
                // to presses.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                {
                    s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");
                }
                // refresh comes last, so every property above is set before the first draw.
                s.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                s.AppendLine("</script>");
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
            finally
            {
                tmp = null;
                rotHTML = null;
            }

            if (s != null) return s.ToString();

            return string.Empty;
        }

        /// <summary>
        /// Copies appearance from a template field of this type. With existingField set, size,
        /// display mode, angle, symbols and texts stay as they are and only the look is taken over.
        /// The template's fonts replace the field's fonts.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            // Errors while copying are logged and not rethrown, which can leave the field partly
            // updated.
            try
            {
                // Only templates of this type are used; anything else, including null, leaves the
                // field unchanged.
                if (tmp != null && tmp is Feld_RezeptSpeichern)
                {
                    if (!existingField)
                    {
                        // Width and Height go through the control, so a change raises SizeChanged
                        // and with it CheckSize.
                        this.Width = ((Feld_RezeptSpeichern)tmp).Width;
                        this.Height = ((Feld_RezeptSpeichern)tmp).Height;
                        // The remaining values are written to the fields directly, so no setter
                        // logic runs: no change flag and no range checks.
                        pr_AnzeigeAls = (((Feld_RezeptSpeichern)tmp).AnzeigeAls);
                        pr_Winkel = ((Feld_RezeptSpeichern)tmp).Winkel;
                        // Symbol paths are rebuilt from the copied numbers using the same folder
                        // and file scheme as the old-data constructor.
                        for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
                        {
                            this.pr_SymbolNR[i] = ((Feld_RezeptSpeichern)tmp)[i];
                            this.pr_TextNR[i] = ((Feld_RezeptSpeichern)tmp).get_TextNr(i);

                            int pr = (int)(this[i] / 100.0);
                            int pl = this[i] % 100;
                            set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + pr.ToString(), 2) + @"\" + Strings.Right("00" + pl.ToString(), 2));
                        }
                    }
                    this.pr_Mode3D = ((Feld_RezeptSpeichern)tmp).Mode3D;
                    this.pr_transparent = ((Feld_RezeptSpeichern)tmp).Transparent;
                    RoundCorners = ((Feld_RezeptSpeichern)tmp).RoundCorners;
                    Effect = ((Feld_RezeptSpeichern)tmp).Effect;

                    // The colors go into a new list, so later edits to either field's list do not
                    // affect the other; the template must hold at least four colors.
                    this.pr_Farbwahl = new List<Color>();
                    for (int i = 0; i <= 3; i++)
                    {
                        this.pr_Farbwahl.Add(((Feld_RezeptSpeichern)tmp).Farbwahl[i]);
                    }
                    this.BackColor = Farbwahl[0];

                    // The list is new, but the Font objects in it are the template's own.
                    this.pr_Sprache = new List<Font>();
                    for (int i = 0; i <= ((Feld_RezeptSpeichern)tmp).Sprache.Count - 1; i++)
                    {
                        this.pr_Sprache.Add(((Feld_RezeptSpeichern)tmp).Sprache[i]);
                    }
                    // Each language beyond the template's fonts gets a font built from
                    // RemoteZusatz for that language when one is set, and a 10-point generic sans
                    // serif font otherwise; three template fonts and five languages fill indexes 3
                    // and 4.
                    if (GlobalFile.glbProject.LanguageCount > ((Feld_RezeptSpeichern)tmp).Sprache.Count)
                    {
                        for (int i = ((Feld_RezeptSpeichern)tmp).Sprache.Count; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != string.Empty)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10F));
                            }
                        }
                    }
                    tmp = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
