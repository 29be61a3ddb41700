/*
 * Implements a placeable Feld control that renders either a localized text or a symbol image
 * inside an optional 3D frame, with rotation, background effect and transparency, and that exports
 * itself as a canvas widget for a web page. Constructors fill it from the default template, from a
 * legacy cOldFeldDaten record or from a picture number alone, and setViewSettings copies
 * appearance from another instance. Setters mark the project changed via GlobalFile.SetChangeFlag,
 * and size-relevant ones call CheckSize, which the SizeChanged handler re-runs after each resize.
 * GetHTMLDefinition emits the shared JavaScript constructor rezeptloeschen, which the per-field
 * script from GetHTML instantiates, so it must be on the page first.
 */
namespace ValvoTra
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Runtime.CompilerServices;
    using System.Text;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using ValvoTra.CustomPropertyGrid;

    /// <summary>
    /// The four Farbwahl entries are used by index: 0 is the background and 2 the foreground in the
    /// editor, while the web export also sends 1 and 3 as the second background and foreground. The
    /// text and symbol arrays always hold two slots; OnPaint and CheckSize read only slot 0, and
    /// GetHTML writes both.
    /// </summary>
    public class Feld_RezeptLöschen : Feld
    {
        private int pr_Passwort;
        private bool pr_Mode3D;
        /// <summary>
        /// Zero means text display; any other value switches painting, sizing and export to the
        /// symbol path. The legacy constructor only ever stores 0 or 128.
        /// </summary>
        private int pr_AnzeigeAls;
        private string pr_Funktionstaste;
        /// <summary>
        /// Kept within 1..16 by the RezeptSegment setter and exported unchanged to the web widget.
        /// </summary>
        private int pr_RezeptSegment;
        /// <summary>
        /// Rotation code: GetHTML maps 1, 2 and 3 to the _90, _180 and _270 symbol file suffixes,
        /// and the generated script rotates text by a quarter, half and three quarters of a turn
        /// for them; other values mean no rotation.
        /// </summary>
        private int pr_Winkel;
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        private System.Collections.Generic.List<Color> pr_Farbwahl;
        /// <summary>
        /// Text numbers per slot, combined with a language number into a TextKey for lookup in the
        /// project's FieldTextList.
        /// </summary>
        private int[] pr_TextNR;
        /// <summary>
        /// Symbol numbers encode a folder and a file as folder * 100 + file; a negative value
        /// suppresses drawing, sizing and export of that slot.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Symbol paths built from pr_SymbolNR and GlobalFile.SymbolPath, without extension, and
        /// passed to GetSymbolFromCache. The indexer setter does not update them, so the legacy
        /// constructor and setViewSettings rebuild them after setting numbers.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Always returns the ellipsis text; the row exists so the property grid can offer the
        /// attached ViewEditor for the field's appearance.
        /// </summary>
        [customDescription("*Darstellung_desc"), CustomPropertyGrid.DisplayName("*Dars"), PropertyOrder(11), Editor(typeof(ViewEditor), typeof(UITypeEditor)), customCategory("*Darstellung")]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Unlike most setters here, this one raises the change flag only when the value actually
        /// changes. When true, OnPaint sets the background colour to transparent and skips the
        /// background effect.
        /// </summary>
        [customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*BackgrndTransparent"), PropertyOrder(0x63), customDescription("*BackgrndTransparent_desc"), TypeConverter(typeof(BooleanConverter))]
        public bool Transparent
        {
            get
            {
                return this.pr_transparent;
            }
            set
            {
                if (value != this.pr_transparent)
                {
                    this.pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Permission level; GetHTML writes it to the widget only when the project's
        /// PasswortVerwaltung is non-zero, otherwise the script keeps its default of 0.
        /// </summary>
        [customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Passwort"), PropertyOrder(9), TypeConverter(typeof(PasswortConverter)), customDescription("*Berechtigung_desc")]
        public int Passwort
        {
            get
            {
                return this.pr_Passwort;
            }
            set
            {
                this.pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Turning the frame on or off changes the required size by 4 pixels per axis, so the
        /// setter re-runs CheckSize; OnPaint insets the content by 2 pixels per side while it is
        /// set.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter)), customDescription("*3DRahmen_desc"), PropertyOrder(10), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*3DRahmen")]
        public bool Mode3D
        {
            get
            {
                return this.pr_Mode3D;
            }
            set
            {
                this.pr_Mode3D = value;
                this.CheckSize(false);
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only a switch into symbol mode re-runs CheckSize, because CheckSize acts only when the
        /// display mode is non-zero.
        /// </summary>
        [customDescription("*AnzeigeAls_desc"), CustomPropertyGrid.DisplayName("*AnzeigeAls"), TypeConverter(typeof(AnzeigeConverter)), customCategory("*Darstellung"), PropertyOrder(7)]
        public int AnzeigeAls
        {
            get
            {
                return this.pr_AnzeigeAls;
            }
            set
            {
                this.pr_AnzeigeAls = value;
                if (value > 0)
                {
                    this.CheckSize(false);
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Stored as plain text; the default constructor sets it to "ohne" and the legacy
        /// constructor copies the trimmed HotKey.
        /// </summary>
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor)), PropertyOrder(12), customDescription("*Funktionstaste_desc"), TypeConverter(typeof(ShortCutConverter)), customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Funktionstaste")]
        public string Funktionstaste
        {
            get
            {
                return this.pr_Funktionstaste;
            }
            set
            {
                this.pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Values outside 1..16 are ignored without raising the change flag, so the previous value
        /// stays. The legacy constructor passes Adresse1 + 1, so a stored 0 becomes segment 1 and a
        /// stored 15 becomes 16.
        /// </summary>
        [customCategory("*Verhalten"), customDescription("*RezeptSegment_desc"), TypeConverter(typeof(ZeigerBreiteConverter)), CustomPropertyGrid.DisplayName("*RezeptSegment"), PropertyOrder(8)]
        public int RezeptSegment
        {
            get
            {
                return this.pr_RezeptSegment;
            }
            set
            {
                if ((value < 1) || (value > 0x10))
                {
                    return;
                }
                this.pr_RezeptSegment = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// The setter stores the value without calling CheckSize; CheckSize and OnPaint fetch the
        /// symbol rotated by it the next time they run.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Rotation"), TypeConverter(typeof(RotationConverter)), customCategory("*Darstellung"), PropertyOrder(14), customDescription("*Rotation_desc")]
        public int Winkel
        {
            get
            {
                return this.pr_Winkel;
            }
            set
            {
                this.pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Replaces the list reference as given; the code here indexes entries 0 to 3, so a
        /// replacement needs at least four colours.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public System.Collections.Generic.List<Color> Farbwahl
        {
            get
            {
                return this.pr_Farbwahl;
            }
            set
            {
                this.pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Hidden from the grid by Browsable(false) despite its grid attributes; the constructors
        /// set it to 1, and OnPaint passes it to DrawStringWordWrapped as the text alignment.
        /// </summary>
        [PropertyOrder(13), customDescription("*Aurichtung_desc"), CustomPropertyGrid.DisplayName("*TextOrder"), TypeConverter(typeof(AusrichtungConverter)), customCategory("*Darstellung"), System.ComponentModel.Browsable(false)]
        public int Ausrichtung
        {
            get
            {
                return this.pr_Ausrichtung;
            }
            set
            {
                this.pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Turning auto-size on from off re-runs CheckSize in symbol mode when symbol 0 is set;
        /// turning it off only stores the value. The change flag is raised on every assignment,
        /// even when nothing changes.
        /// </summary>
        [customDescription("*Auto_Size_desc"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.DisplayName("*Auto_Size"), PropertyOrder(8), customCategory("*Darstellung")]
        public virtual bool Auto_Size
        {
            get
            {
                return this.pr_Autosize;
            }
            set
            {
                if (value)
                {
                    if (value != this.pr_Autosize)
                    {
                        this.pr_Autosize = value;
                        if ((this.AnzeigeAls > 0))
                        {
                            if ((this.pr_SymbolNR[0] >= 0))
                            {
                                this.CheckSize(false);
                            }
                        }
                    }
                }
                else
                {
                    this.pr_Autosize = value;
                }
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Wired up in every constructor, so any resize, including one made by the user, is
        /// re-checked; with Auto_Size on, the field snaps back to the symbol size.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            this.CheckSize(false);
        }
        /// <summary>
        /// Resizes the field to its first symbol when Auto_Size is on or Forceflag is passed, in
        /// symbol mode and with a non-negative symbol number. The symbol is loaded rotated by
        /// Winkel, and 4 pixels per axis are added for the 3D frame, so a 32x24 symbol becomes
        /// 36x28.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if ((this.Auto_Size || Forceflag))
            {
                if ((this.AnzeigeAls > 0))
                {
                    if ((this.pr_SymbolNR[0] >= 0))
                    {
                        Image image = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);
                        int height = image.Height;
                        int width = image.Width;
                        image = null;
                        if (this.pr_Mode3D)
                        {
                            height = checked(height + 4);
                            width = checked(width + 4);
                        }
                        // Comparing before assigning ends the recursion through the SizeChanged
                        // handler: setting Width fires CheckSize again, which then only fixes
                        // Height, and the next nested call finds both sizes equal and returns.
                        if (((this.Width != width) || (this.Height != height)))
                        {
                            this.Width = width;
                            this.Height = height;
                            this.Invalidate();
                            // Lets the open picture move its selection markers to the new bounds;
                            // skipped when no picture is open.
                            if ((GlobalFile.frmMain0.currentPicture != null))
                            {
                                GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// One font per project language, indexed from 0; OnPaint indexes it by AktuelleSprache, so
        /// it needs an entry for every language in use.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public System.Collections.Generic.List<Font> Sprache
        {
            get
            {
                return this.pr_Sprache;
            }
            set
            {
                this.pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Reads or writes a raw symbol number; the setter also zeroes pr_lastWinkel and raises the
        /// change flag but leaves the matching path in pr_SymbolName unchanged.
        /// </summary>
        [IndexerName("SymbolNr"), System.ComponentModel.Browsable(false)]
        public int this[int index]
        {
            get
            {
                return this.pr_SymbolNR[index];
            }
            set
            {
                this.pr_SymbolNR[index] = value;
                this.pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [SpecialName]
        public string get_SymbolName(int index)
        {
            return this.pr_SymbolName[index];
        }

        [SpecialName]
        public void set_SymbolName(int index, string value)
        {
            this.pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }  
        

        /// <summary>
        /// Plain flag with no change-flag call, so setting it does not mark the project as
        /// modified.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool SymbolLoaded
        {
            get
            {
                return this.pr_SymbolLoaded;
            }
            set
            {
                this.pr_SymbolLoaded = value;
            }
        }
        [SpecialName]
        public int get_TextNr(int index)
        {
            return this.pr_TextNR[index];
        }

        [SpecialName]
        public void set_TextNr(int index, int value)
        {
            this.pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Sets only the picture number, and colours, fonts and the other settings keep their type
        /// defaults. The arrays are allocated first because the methods here index them.
        /// </summary>
        public Feld_RezeptLöschen(int pic)
        {
            this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
            this.pr_TextNR = new int[2];
            this.pr_SymbolNR = new int[2];
            this.pr_SymbolName = new string[2];
            this.BildNr = pic;
        }

        /// <summary>
        /// Creates a field from the template at GlobalFile.fieldDefaults[0x10]. The explicit values
        /// are set first, then setViewSettings with existingField false copies size, display mode,
        /// rotation, text and symbol numbers and all appearance settings from that template.
        /// </summary>
        public Feld_RezeptLöschen()
        {
            this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
            this.pr_TextNR = new int[2];
            this.pr_SymbolNR = new int[2];
            this.pr_SymbolName = new string[2];
            this.FeldName = string.Empty;
            base.Layer = 0;
            this.pr_Funktionstaste = "ohne";
            this.pr_Ausrichtung = 1;
            this.pr_RezeptSegment = 1;
            this.setViewSettings(GlobalFile.fieldDefaults[0x10], false);
        }

        /// <summary>
        /// Builds the field from a legacy record. The arrays are allocated before any property is
        /// set because setters such as Mode3D and AnzeigeAls can call CheckSize, which reads
        /// pr_SymbolNR.
        /// </summary>
        public Feld_RezeptLöschen(cOldFeldDaten f)
        {
            checked
            {
                this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
                this.pr_TextNR = new int[2];
                this.pr_SymbolNR = new int[2];
                this.pr_SymbolName = new string[2];
                this.pr_Feldnummer = f.FeldNum;
                this.FeldName = f.FeldNam.TrimEnd(new char[0]);
                // Combines two text parameters into one number, with parameter 5 as the high byte:
                // parameter 5 = 1 and parameter 4 = 2 give 256 * 1 + 2 = 258.
                this.InfoText = ((256 * f.get_TextPara(5)) + f.get_TextPara(4));
                this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
                base.isMarkiert = false;
                this.BildNr = f.BildNr;
                // Layers outside 0..15 fall back to layer 0.
                if (((f.Layer >= 0) && (f.Layer <= 15)))
                {
                    base.Layer = f.Layer;
                }
                else
                {
                    base.Layer = 0;
                }
                base.isFixed = f.Fixed;
                this.RoundCorners = f.RoundCorners;
                this.Effect = f.Effect;
                base.FieldgroupableBlocked = true;
                this.Passwort = f.PassWort;
                this.Mode3D = (f.D3Darst != 0);
                // Masks bit 0x80 of text parameter 0, so the display mode is either 0 (text) or
                // 128 (symbol); for example, 0x85 yields 128.
                this.AnzeigeAls = (f.get_TextPara(0) & 0x80);
                this.Funktionstaste = f.HotKey.TrimEnd(new char[0]);
                // Offset by one because the setter accepts only 1..16.
                this.RezeptSegment = (f.Adresse1 + 1);
                this.Winkel = f.Winkel;
                this.Ausrichtung = 1;
                this.pr_Farbwahl = new System.Collections.Generic.List<Color>();
                int colorIndex = 0;
                do
                {
                    // Each stored colour has red and blue in swapped positions relative to
                    // Color.FromArgb's layout, so the components are reordered and alpha is forced
                    // to 255. A stored 0x0000FF, read as blue 255, becomes pure red.
                    Color color = Color.FromArgb((int)f[colorIndex]);
                    this.pr_Farbwahl.Add(Color.FromArgb(0xff, color.B, color.G, color.R));
                    colorIndex = (colorIndex + 1);
                }
                while (colorIndex <= 3);
                // The control background mirrors colour slot 0, so it matches before OnPaint draws
                // any effect.
                this.BackColor = this.Farbwahl[0];
                int fontIndex = 0;
                do
                {
                    // The record supplies three fonts, for languages 0 to 2.
                    this.pr_Sprache.Add(f.getFont(fontIndex));
                    fontIndex = (fontIndex + 1);
                }
                while (fontIndex <= 2);
                // Projects with more than three languages get a default 10-point sans-serif font
                // for each extra language; with five languages, fonts are added at indexes 3 and
                // 4.
                if ((GlobalFile.glbProject.LanguageCount > 3))
                {
                    int lastLanguage = (GlobalFile.glbProject.LanguageCount - 1);
                    int languageIndex = 3;
                    do
                    {
                        this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                        languageIndex = (languageIndex + 1);
                    }
                    while (languageIndex <= lastLanguage);
                }
                // In text mode, both text-vote values become text numbers and the symbol numbers
                // stay 0; in symbol mode, they become symbol numbers instead. Writing through the
                // indexer and set_TextNr also raises the change flag.
                if (((f.get_TextPara(0) & 0x80) == 0))
                {
                    int upperBound = this.pr_TextNR.Length - 1;
                    int textIndex = 0;
                    do
                    {
                        this.set_TextNr(textIndex, f.get_TextVote(textIndex));
                        textIndex = (textIndex + 1);
                    }
                    while (textIndex <= upperBound);
                }
                else
                {
                    int lastSymbol = this.pr_SymbolNR.Length - 1;
                    int symbolIndex = 0;
                    do
                    {
                        this[symbolIndex] = f.get_TextVote(symbolIndex);
                        symbolIndex = (symbolIndex + 1);
                    }
                    while (symbolIndex <= lastSymbol);
                }

                // Builds a path for each slot from folder = number / 100 and file = number % 100,
                // each padded to two digits. Symbol 1203 becomes SymbolPath + "12\03", and symbol
                // 5 becomes "00\05". Text-mode fields run this too, which gives "00\00".
                int lastName = pr_SymbolNR.Length - 1;
                int nameIndex = 0;
                do
                {
                    int folderNr = this[nameIndex] / 100;
                    int fileNr = this[nameIndex] % 100;
                    set_SymbolName(nameIndex, GlobalFile.SymbolPath + Strings.Right("00" + Convert.ToString(folderNr), 2) + @"\" + Strings.Right("00" + Convert.ToString(fileNr), 2));
                    nameIndex++;
                }
                while (nameIndex <= lastName);

                // Sets transparency when GlobalFile.IsBit16 returns true for text parameter 0 and
                // 6; otherwise it stays false. The backing field is written directly, so no change
                // flag is raised here.
                if ((GlobalFile.IsBit16(f.get_TextPara(0), 6)))
                    pr_transparent = true;

                // Auto-size is restored last and written straight into the field, so it does not
                // trigger a CheckSize of its own.
                pr_Autosize = f.Auto_Size;
            }
        }
        /// <summary>
        /// Paints the editor view in order: background or transparency, then either the slot 0 text
        /// or symbol 0, then the 3D frame, and finally the base painting.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            Graphics graphics;
            // In transparent mode the background effect is skipped entirely, and the control
            // background is set to transparent instead.
            if (pr_transparent)
            {
                this.BackColor = Color.Transparent;
            }
            else
            {
                graphics = pe.Graphics;
                DrawEffect(ref graphics, this.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[2]);
            }

            ((PictureBox)this).ForeColor = this.Farbwahl[2];
            int width = this.Width;
            int height = this.Height;
            int left = default(int);
            int top = default(int);

            // The 3D frame takes 2 pixels per side, so content is drawn into a rectangle 4 pixels
            // smaller: a 100x40 field places its content at (2,2) with a size of 96x36.
            if (this.pr_Mode3D)
            {
                left = 2;
                top = 2;
                width = checked(width - 4);
                height = checked(height - 4);
            }
            if ((this.AnzeigeAls == 0))
            {
                string text;
                try
                {
                    Hashtable fieldTextList = GlobalFile.glbProject.FieldTextList;
                    // Texts are keyed by language numbers starting at 1, hence AktuelleSprache +
                    // 1, while the font list below is indexed from 0 by AktuelleSprache itself.
                    TextKey key = new TextKey(this.get_TextNr(0), checked(GlobalFile.glbProject.AktuelleSprache + 1));
                    text = Conversions.ToString(fieldTextList[key]);
                }
                catch (System.Exception exception1)
                {
                    // Any failure in the text lookup falls back to showing FeldInfo.
                    System.Exception ex = exception1;
                    text = this.FeldInfo;
                    ProjectData.ClearProjectError();
                }
                graphics = pe.Graphics;
                int languageIndex = GlobalFile.glbProject.AktuelleSprache;
                // The font is passed by reference and written back, so a font changed inside
                // DrawStringWordWrapped replaces the stored one for that language.
                Font font = this.pr_Sprache[languageIndex];
                this.DrawStringWordWrapped(ref graphics, text, left, top, width, height, this.pr_Farbwahl[2], ref font, this.pr_Ausrichtung, this.pr_Winkel);
                this.pr_Sprache[languageIndex] = font;
            }
            else
            {
                // Requires a non-negative symbol number and a positive content area; a 3D field 4
                // pixels wide or less leaves no room, and nothing is drawn.
                if ((((this.pr_SymbolNR[0] >= 0) && (width > 0)) && (height > 0)))
                {
                    // Symbol 0 is fetched rotated by Winkel and scaled into the content rectangle
                    // inside any 3D frame.
                    Image symbolFromCache = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false);
                    GlobalFile.DrawImage(pe.Graphics, symbolFromCache, left, top, width, height, false);
                    symbolFromCache = null;
                }
            }
            if (this.pr_Mode3D)
            {
                // Square corners use eight 1-pixel lines: light and lighter lines on the outer and
                // inner top-left edges, and dark and darker lines on the inner and outer
                // bottom-right edges. Rounded corners that RoundingInvalid accepts are drawn by
                // DrawBorder_3D with 3- and 2-pixel pens.
                if (((this.RoundCorners == 0) || this.RoundingInvalid(this.RoundCorners)))
                {
                    Pen pen = new Pen(GlobalFile.BorderColorLight, 1f);
                    Pen pen2 = new Pen(GlobalFile.BorderColorDark, 1f);
                    Pen pen3 = new Pen(GlobalFile.BorderColorLightLight, 1f);
                    Pen pen4 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
                    pe.Graphics.DrawLine(pen, 0, 0, 0, this.Height);
                    pe.Graphics.DrawLine(pen3, 1, 0, 1, (this.Height - 1));
                    pe.Graphics.DrawLine(pen, 0, 0, this.Width, 0);
                    pe.Graphics.DrawLine(pen3, 1, 1, this.Width, 1);
                    pe.Graphics.DrawLine(pen2, (this.Width - 2), 1, (this.Width - 2), this.Height);
                    pe.Graphics.DrawLine(pen4, (this.Width - 1), 0, (this.Width - 1), this.Height);
                    pe.Graphics.DrawLine(pen2, 1, (this.Height - 2), (this.Width - 2), (this.Height - 2));
                    pe.Graphics.DrawLine(pen4, 0, (this.Height - 1), this.Width, (this.Height - 1));
                    // Pens are disposed right after use because each paint pass creates new ones.
                    pen.Dispose();
                    pen2.Dispose();
                    pen3.Dispose();
                    pen4.Dispose();
                    pen = null;
                    pen2 = null;
                    pen3 = null;
                    pen4 = null;
                }
                else
                {
                    Pen drkPen = new Pen(GlobalFile.BorderColorDark, 3f);
                    Pen ltPen = new Pen(GlobalFile.BorderColorLight, 3f);
                    Pen drkdrkPen = new Pen(GlobalFile.BorderColorDarkDark, 2f);
                    Pen ltltPen = new Pen(GlobalFile.BorderColorLightLight, 2f);
                    this.DrawBorder_3D(pe.Graphics, this.RoundCorners, ltltPen, drkdrkPen, ltPen, drkPen, this.Width, this.Height);
                    drkPen.Dispose();
                    ltPen.Dispose();
                    drkdrkPen.Dispose();
                    ltltPen.Dispose();
                    drkPen = null;
                    ltPen = null;
                    drkdrkPen = null;
                    ltltPen = null;
                }
            }
            base.OnPaint(pe);
        }

        /// <summary>
        /// The display name comes from the language resources, so it follows the UI language.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_rezept_rezeptlöschen");
        }

        /// <summary>
        /// Returns the JavaScript constructor shared by every field of this kind. The script keeps
        /// border3D, transparent and mouseDown as the strings 'true' and 'false', which GetHTML
        /// matches by writing lowercased booleans. It calls the page-level helpers wordWrap,
        /// getTextHeight, drawEffect and drawBorder. If building fails, the exception is swallowed
        /// and whatever was appended so far is returned.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            string str2;
            StringBuilder builder = null;
            try
            {
                builder = new StringBuilder();
                StringBuilder builder2 = builder;
                builder2.AppendLine("var rezeptloeschen = function(canvas){");
                builder2.AppendLine();
                builder2.AppendLine("   var canv;");
                builder2.AppendLine("   var that = this;");
                builder2.AppendLine();
                builder2.AppendLine("   this.anzeigeAls = 0;");
                builder2.AppendLine("   this.winkel = 0;");
                builder2.AppendLine("   this.border3D = 'false';");
                builder2.AppendLine("   this.effekt = 'none';");
                builder2.AppendLine("   this.transparent = 'false';");
                builder2.AppendLine("   this.bg_colors = new Array();");
                builder2.AppendLine("   this.fg_colors = new Array();");
                builder2.AppendLine("   this.anzeige = new Array();");
                builder2.AppendLine("   this.font = '16px Arial';");
                builder2.AppendLine("   this.rezeptsegment = 1;");
                builder2.AppendLine("   this.berechtigung = 0;");
                builder2.AppendLine("   this.fieldIndex = 0;");
                builder2.AppendLine("   this.mouseDown = 'false';");
                builder2.AppendLine("   this.img = null;");
                builder2.AppendLine();
                builder2.AppendLine("   function constr(){");
                builder2.AppendLine("       canv = canvas;");
                builder2.AppendLine("   };constr();");
                builder2.AppendLine();
                builder2.AppendLine("   this.draw = function(){");
                builder2.AppendLine("       var context = canv.getContext('2d');");
                builder2.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                builder2.AppendLine();
                builder2.AppendLine("       var anzeigeIndex = 0;");
                builder2.AppendLine();
                // In the generated draw, the background is filled with bg_colors[0], or painted
                // with an effect, unless the field is transparent; anzeigeIndex stays 0, so only
                // the first text or image is shown.
                builder2.AppendLine("       if (this.transparent == 'false'){");
                builder2.AppendLine("           if (this.effekt == 'none'){");
                builder2.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
                builder2.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                builder2.AppendLine("           }else{");
                builder2.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                builder2.AppendLine("           }");
                builder2.AppendLine("       }");
                builder2.AppendLine();
                builder2.AppendLine("       switch (this.anzeigeAls){");
                builder2.AppendLine("           case 0:");
                builder2.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
                builder2.AppendLine("               context.font = this.font;");
                builder2.AppendLine("               context.textBaseline = 'middle';");
                builder2.AppendLine();
                builder2.AppendLine("               var w = canv.width;");
                builder2.AppendLine("               var h = canv.height;");
                builder2.AppendLine();
                // Rotation for text: winkel 1 turns a quarter turn counter-clockwise, 2 a half
                // turn and 3 a quarter turn clockwise around the canvas centre. The quarter turns
                // swap w and h, so wrapping uses the rotated extent.
                builder2.AppendLine("               switch (this.winkel){");
                builder2.AppendLine("                       case 1:");
                builder2.AppendLine("                               context.save();");
                builder2.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                builder2.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                builder2.AppendLine("                               w = canv.height;");
                builder2.AppendLine("                               h = canv.width;");
                builder2.AppendLine("                               context.translate(-w / 2, -h / 2);");
                builder2.AppendLine("                               break;");
                builder2.AppendLine("                       case 2:");
                builder2.AppendLine("                               context.save();");
                builder2.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                builder2.AppendLine("                               context.rotate(-Math.PI);");
                builder2.AppendLine("                               context.translate(-w / 2, -h / 2);");
                builder2.AppendLine("                               break;");
                builder2.AppendLine("                       case 3:");
                builder2.AppendLine("                               context.save();");
                builder2.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                builder2.AppendLine("                               context.rotate(0.5 * Math.PI);");
                builder2.AppendLine("                               w = canv.height;");
                builder2.AppendLine("                               h = canv.width;");
                builder2.AppendLine("                               context.translate(-w / 2, -h / 2);");
                builder2.AppendLine("                               break;");
                builder2.AppendLine("               }");
                builder2.AppendLine();
                builder2.AppendLine("               context.textAlign = 'center';");
                builder2.AppendLine("               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                builder2.AppendLine();
                builder2.AppendLine("               if (this.winkel > 0)");
                builder2.AppendLine("                       context.restore();");
                builder2.AppendLine();
                builder2.AppendLine("               break;");
                builder2.AppendLine();
                builder2.AppendLine("           default:");
                // Symbol mode draws the loaded image stretched to the canvas, inset by 2 pixels
                // when the 3D frame is on, as OnPaint does.
                builder2.AppendLine("               if (this.img != null){");
                builder2.AppendLine("                   if (this.border3D == 'true')");
                builder2.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                builder2.AppendLine("                   else");
                builder2.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                builder2.AppendLine("               }");
                builder2.AppendLine();
                builder2.AppendLine("               break;");
                builder2.AppendLine("       }");
                builder2.AppendLine();
                builder2.AppendLine();
                // drawBorder gets 'true' while the pointer is up and 'false' while it is held
                // down, so the frame changes with each press.
                builder2.AppendLine("       if (this.border3D == 'true')");
                builder2.AppendLine("           if (this.mouseDown == 'false')");
                builder2.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                builder2.AppendLine("           else");
                builder2.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                builder2.AppendLine("   }");
                builder2.AppendLine();
                // refresh draws text at once. In symbol mode, it creates the Image only once,
                // hooks onload to draw and then sets src, so drawing happens after the browser has
                // loaded the file.
                builder2.AppendLine("   this.refresh = function(){");
                builder2.AppendLine("       if (this.anzeigeAls == 0){");
                builder2.AppendLine("           this.draw();");
                builder2.AppendLine("       }else{");
                builder2.AppendLine("           var anzeigeIndex = 0;");
                builder2.AppendLine();
                builder2.AppendLine("           if (this.img == null){");
                builder2.AppendLine("               this.img = new Image();");
                builder2.AppendLine("               this.img.onload = function(){");
                builder2.AppendLine("                   that.draw();");
                builder2.AppendLine("               };");
                builder2.AppendLine("           }");
                builder2.AppendLine();
                builder2.AppendLine("           this.img.src = this.anzeige[anzeigeIndex];");
                builder2.AppendLine("       }");
                builder2.AppendLine("   }");
                builder2.AppendLine();
                builder2.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){}");
                builder2.AppendLine();
                builder2.AppendLine("   this.UpdatePV = function(pvString){}");
                builder2.AppendLine();
                // Pointer handling only changes mouseDown and redraws; 'out' resets a held press,
                // so leaving the canvas restores the frame.
                builder2.AppendLine("   function mouseEvent(e, type){");
                builder2.AppendLine("       switch(type){");
                builder2.AppendLine("           case 'down':");
                builder2.AppendLine("               e.preventDefault();");
                builder2.AppendLine("               that.mouseDown = 'true';");
                builder2.AppendLine("               if ( that.border3D ) that.draw();");
                builder2.AppendLine("               break;");
                builder2.AppendLine("           case 'up':");
                builder2.AppendLine("               that.mouseDown = 'false';");
                builder2.AppendLine("               if ( that.border3D ) that.draw();");
                builder2.AppendLine("               break;");
                builder2.AppendLine("           case 'out':");
                builder2.AppendLine("               if (that.mouseDown == 'true'){");
                builder2.AppendLine("                   that.mouseDown = 'false';");
                builder2.AppendLine("                   if (that.border3D == 'true') that.draw();");
                builder2.AppendLine("               }");
                builder2.AppendLine("               break;");
                builder2.AppendLine("       }");
                builder2.AppendLine("   }");
                builder2.AppendLine();
                builder2.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                builder2.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                builder2.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                builder2.AppendLine();
                builder2.AppendLine("};");
                builder2.AppendLine();
                // Handlers are attached only on request; touchstart and touchend reuse the mouse
                // down and up handlers.
                builder2.AppendLine("rezeptloeschen.prototype.addMouseEventHandler = function(canv){");
                builder2.AppendLine("   canv.onmousedown = this.mousedown;");
                builder2.AppendLine("   canv.onmouseup = this.mouseup;");
                builder2.AppendLine("   canv.onmouseout = this.mouseout;");
                builder2.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                builder2.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                builder2.AppendLine("}");
                builder2 = null;
            }
            catch (System.Exception exception1)
            {
                System.Exception ex = exception1;
                ProjectData.ClearProjectError();
            }
            str2 = builder.ToString();
            return str2;
        }
        /// <summary>
        /// Emits a positioned div plus a script that creates a canvas of the field's size, stores a
        /// new rezeptloeschen in the global fieldList at fieldIndex, sets its properties and calls
        /// refresh. Any exception returns an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            string text;
            StringBuilder builder = null;
            string rotSuffix = null;
            string fontText = null;
            Font font;
            checked
            {
                try
                {
                    string[] textArray;
                    StringBuilder builder2;
                    builder = new StringBuilder();
                    fontText = string.Empty;
                    // Picks the font for the web language, which counts from 1, converted to a
                    // 0-based index and clamped into the list. Language 1 uses font 0, language 0
                    // also uses font 0, and language 5 with three fonts uses font 2.
                    font = this.pr_Sprache[Math.Max(Math.Min((GlobalFile.glbProject.webRemoteSettings.language - 1), this.pr_Sprache.Count - 1), 0)];
                    if (font.Bold)
                    {
                        fontText = fontText + "Bold ";
                    }
                    if (font.Italic)
                    {
                        fontText = fontText + "Italic ";
                    }
                    // Builds a CSS font shorthand such as "Bold Italic 12pt Arial"; the invariant
                    // culture keeps a decimal point in sizes like 10.5.
                    fontText = (fontText + font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ");
                    fontText = fontText + font.Name;
                    font = null;
                    // Winkel 1, 2 and 3 select pre-rotated symbol files with the suffix _90, _180
                    // or _270; any other value uses the unrotated file.
                    switch ((this.pr_Winkel - 1))
                    {
                        case 0:
                            rotSuffix = @"_90";
                            break;

                        case 1:
                            rotSuffix = "_180";
                            break;

                        case 2:
                            rotSuffix = "_270";
                            break;

                        default:
                            rotSuffix = string.Empty;
                            break;
                    }
                    builder2 = builder;
                    // The div is placed at the field position shifted by xOffset and yOffset, with
                    // the field's own width and height.
                    builder2.AppendLine(this.getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, true));
                    builder2.AppendLine("<script>");
                    builder2.AppendLine("           var div = document.getElementById(\"Feld_" + Conversions.ToString(fieldIndex) + "\");");
                    builder2.AppendLine("           var canvas = document.createElement('canvas');");
                    builder2.AppendLine("           canvas.width = " + Conversions.ToString(this.Width) + ";");
                    builder2.AppendLine("           canvas.height = " + Conversions.ToString(this.Height) + ";");
                    builder2.AppendLine("           div.appendChild(canvas);");
                    builder2.AppendLine();
                    builder2.AppendLine("           fieldList[" + Conversions.ToString(fieldIndex) + "] = new rezeptloeschen(canvas);");
                    // Booleans and the effect name are written lowercased and in quotes, to match
                    // the script's string comparisons such as border3D == 'true' and effekt ==
                    // 'none'.
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].border3D = '", Conversions.ToString(this.pr_Mode3D).ToLower(), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].transparent = '", Conversions.ToString(this.pr_transparent).ToLower(), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].effekt = '", this.Effect.ToString().ToLower(), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].winkel = ", Conversions.ToString(this.pr_Winkel), ";" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].rezeptsegment = ", Conversions.ToString(this.pr_RezeptSegment), ";" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].font = '", fontText, "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    // ColorTranslator.ToHtml yields a CSS-ready colour: a name for known colours,
                    // #RRGGBB otherwise.
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].bg_colors[0] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[0]), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].bg_colors[1] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[1]), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].fg_colors[0] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[2]), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].fg_colors[1] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[3]), "';" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].anzeigeAls = ", Conversions.ToString(this.pr_AnzeigeAls), ";" };
                    builder2.AppendLine(string.Concat(textArray));
                    textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].fieldIndex = ", Conversions.ToString(fieldIndex), ";" };
                    builder2.AppendLine(string.Concat(textArray));
                    if ((GlobalFile.glbProject.PasswortVerwaltung != 0))
                    {
                        textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].berechtigung = ", Conversions.ToString(this.pr_Passwort), ";" };
                        builder2.AppendLine(string.Concat(textArray));
                    }
                    // Text mode writes both slots, and the key uses the web language number
                    // directly, since text keys count languages from 1. JavaScriptStringEncode
                    // escapes quotes and line breaks so the text fits inside the single-quoted
                    // literal.
                    if ((this.pr_AnzeigeAls == 0))
                    {
                        int textIndex = 0;
                        do
                        {
                            TextKey key = new TextKey(this.pr_TextNR[textIndex], GlobalFile.glbProject.webRemoteSettings.language);
                            builder2.AppendLine(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject("           fieldList[" + Conversions.ToString(fieldIndex) + "].anzeige[" + Conversions.ToString(textIndex) + "] = '", System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(GlobalFile.glbProject.FieldTextList[key]))), "';")));
                            textIndex = (textIndex + 1);
                        }
                        while (textIndex <= 1);
                    }
                    else
                    {
                        int symbolIndex = 0;
                        do
                        {
                            // Symbol mode writes a relative path for each set slot; symbol 1203
                            // with Winkel 2 becomes 'Symbols/12/03_180.png'. Negative slots are
                            // skipped, so that array entry stays undefined in the script.
                            if ((this.pr_SymbolNR[symbolIndex] >= 0))
                            {
                                textArray = new string[] { "           fieldList[", Conversions.ToString(fieldIndex), "].anzeige[", Conversions.ToString(symbolIndex), "] = 'Symbols/", Strings.Format(this.pr_SymbolNR[symbolIndex] / 100, "00"), "/", Strings.Format(this.pr_SymbolNR[symbolIndex] % 100, "00"), rotSuffix, ".png';" };
                                builder2.AppendLine(string.Concat(textArray));
                            }
                            symbolIndex = (symbolIndex + 1);
                        }
                        while (symbolIndex <= 1);
                    }
                    // Mouse and touch handlers are attached only when the web remote allows input;
                    // otherwise the field shows without press feedback.
                    if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                    {
                        builder2.AppendLine("           fieldList[" + Conversions.ToString(fieldIndex) + "].addMouseEventHandler(canvas);");
                    }
                    // refresh comes last, so all properties are in place before the first draw or
                    // image load.
                    builder2.AppendLine("           fieldList[" + Conversions.ToString(fieldIndex) + "].refresh();");
                    builder2.AppendLine("</script>");
                    builder2 = null;
                }
                catch (System.Exception exception1)
                {
                    System.Exception ex = exception1;
                    text = string.Empty;
                    ProjectData.ClearProjectError();
                    return text;
                }
            }
            if ((builder != null))
            {
                text = builder.ToString();
            }
            else
            {
                text = string.Empty;
            }
            return text;
        }

        /// <summary>
        /// Copies appearance from another Feld_RezeptLöschen; other types and null are ignored, and
        /// exceptions are logged and swallowed. With existingField false, it also copies size,
        /// display mode, rotation and the text and symbol numbers, and rebuilds the symbol paths;
        /// an existing field keeps those. Backing fields are written directly, which skips the
        /// setters' CheckSize and change-flag calls, although set_SymbolName still raises the flag.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null))
                {
                    if (tmp is Feld_RezeptLöschen)
                    {
                        Feld_RezeptLöschen löschen = (Feld_RezeptLöschen)tmp;
                        int folderNr;
                        int fileNr;
                        checked
                        {
                            if (!existingField)
                            {
                                // Setting Width and Height fires SizeChanged and so CheckSize,
                                // which at this point still sees this field's old display mode and
                                // symbol numbers.
                                this.Width = löschen.Width;
                                this.Height = löschen.Height;
                                this.pr_AnzeigeAls = löschen.AnzeigeAls;
                                this.pr_Winkel = löschen.Winkel;
                                int lastSymbol = this.pr_SymbolNR.Length - 1;
                                int symbolIndex = 0;
                                do
                                {
                                    this.pr_SymbolNR[symbolIndex] = löschen[symbolIndex];
                                    this.pr_TextNR[symbolIndex] = löschen.get_TextNr(symbolIndex);
                                    folderNr = this[symbolIndex] / 100;
                                    fileNr = this[symbolIndex] % 100;
                                    this.set_SymbolName(symbolIndex, GlobalFile.SymbolPath + Strings.Right("00" + Conversions.ToString(folderNr), 2) + @"\" + Strings.Right("00" + Conversions.ToString(fileNr), 2));
                                    symbolIndex = (symbolIndex + 1);
                                }
                                while (symbolIndex <= lastSymbol);
                            }
                            this.pr_Mode3D = löschen.Mode3D;
                            this.pr_transparent = löschen.Transparent;
                            this.RoundCorners = löschen.RoundCorners;
                            this.Effect = löschen.Effect;
                            // A new list is filled with copies of the four colours, so later
                            // colour edits on this field leave the template's list untouched.
                            this.pr_Farbwahl = new System.Collections.Generic.List<Color>();
                            int colorIndex = 0;
                            do
                            {
                                this.pr_Farbwahl.Add(löschen.Farbwahl[colorIndex]);
                                colorIndex = (colorIndex + 1);
                            }
                            while (colorIndex <= 3);
                            // The control background follows colour slot 0, as in the legacy
                            // constructor.
                            this.BackColor = this.Farbwahl[0];
                            this.pr_Sprache = new System.Collections.Generic.List<Font>();
                            int lastFont = löschen.Sprache.Count - 1;
                            for (int fontIndex = 0; fontIndex <= lastFont; fontIndex++)
                            {
                                // Fonts are copied into a new list that takes the place of the old one.
                                this.pr_Sprache.Add(löschen.Sprache[fontIndex]);
                            }
                            // If the template has fewer fonts than the project has languages, the
                            // list is padded: each extra language gets the font described in
                            // RemoteZusatz at that index, or a default 10-point sans-serif font
                            // when that entry is null or empty. The guard ensures the do-while
                            // runs only when at least one language is missing.
                            if ((GlobalFile.glbProject.LanguageCount > löschen.Sprache.Count))
                            {
                                int lastLanguage = GlobalFile.glbProject.LanguageCount - 1;
                                int languageIndex = löschen.Sprache.Count;
                                do
                                {
                                    if ((GlobalFile.glbProject.RemoteZusatz[languageIndex] != null) && (GlobalFile.glbProject.RemoteZusatz[languageIndex] != string.Empty))
                                    {
                                        this.pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[languageIndex]));
                                    }
                                    else
                                    {
                                        this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                                    }
                                    ++languageIndex;
                                }
                                while (languageIndex <= lastLanguage);
                            }
                        }
                        löschen = null;
                        
                    }
                }
            }
            catch (System.Exception exception1)
            {
                System.Exception ex = exception1;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }
    }
}
