/*
 * Defines a designer field that draws either a localized text or a rotated symbol image, and shows
 * its settings in a custom property grid. Nearly every property setter marks the project as
 * changed through GlobalFile.SetChangeFlag. AnzeigeAls, Mode3D, Auto_Size and SizeChanged all
 * route into CheckSize, which resizes the control to the cached symbol when auto size applies. An
 * instance is built from a constructor that only sets BildNr, from a template through
 * setViewSettings, or from a legacy cOldFeldDaten record whose packed values are unpacked into the
 * same private arrays. OnPaint then reads those arrays, the four-entry color list and the
 * per-language font list to draw the background, the content and an optional 3D frame.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public class Feld_Tastentransfer : Feld
    {
        /// <summary>
        /// Read-only grid entry whose getter always returns the fixed text "...", so the grid shows
        /// just an ellipsis; the real editing happens in the attached ViewEditor.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Darstellung_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.PropertyOrder(12)]
        [Editor(typeof(CustomPropertyGrid.ViewEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*Dars")]
        public string Darstellung
        {
            get { return "..."; }
        }

        [CustomPropertyGrid.PropertyOrder(99)]
        [CustomPropertyGrid.customDescription("*BackgrndTransparent_desc")]
        [CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        public bool Transparent
        {
            get { return pr_transparent; }
            // Only a real change is stored and flagged, so reassigning the same value leaves the
            // project's change flag untouched.
            set
            {
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        private string pr_Tastencodes;
        [CustomPropertyGrid.customDescription("*Tastencodes_desc")]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.PropertyOrder(7)]
        [CustomPropertyGrid.DisplayName("*Tastencodes")]
        public string Tastencodes
        {
            get { return pr_Tastencodes; }
            set { pr_Tastencodes = value; GlobalFile.SetChangeFlag(true); }
        }
        private bool pr_isVisible;
        [CustomPropertyGrid.customDescription("*Visible_desc")]
        [CustomPropertyGrid.PropertyOrder(8)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*Visible")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool isVisible
        {
            get { return pr_isVisible; }
            set { pr_isVisible = value; GlobalFile.SetChangeFlag(true); }
        }

        private int pr_AnzeigeAls;
        [CustomPropertyGrid.PropertyOrder(7)]
        [TypeConverter(typeof(AnzeigeConverter))]
        [CustomPropertyGrid.DisplayName("*AnzeigeAls")]
        [CustomPropertyGrid.customDescription("*AnzeigeAls_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        public int AnzeigeAls
        {
            // A value above zero selects symbol mode, and the legacy constructor only ever
            // produces 0 or 128. Entering symbol mode asks CheckSize to refit the control, which
            // acts only when Auto_Size is on.
            set
            {
                pr_AnzeigeAls = value;
                if (value > 0)
                {
                    CheckSize(false);
                }
                GlobalFile.SetChangeFlag(true);
            }
            get { return pr_AnzeigeAls; }
        }
        private PVADR pr_Adresse;
        [CustomPropertyGrid.customDescription("*Adresse_desc")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.PropertyOrder(9)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        public PVADR Adresse
        {
            // A value that fails the main-address restriction check is silently dropped, and the
            // old address stays. An accepted value inherits the previous address's ArrayIndex, so
            // replacing the address keeps the array element the user picked.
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
            get { return pr_Adresse; }
        }
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [TypeConverter(typeof(PVNameConverter))]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
        [CustomPropertyGrid.PropertyOrder(10)]
        public string AdressInfo
        {
            // Shows the address description in the grid, or an empty string while no address is
            // set.
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        [CustomPropertyGrid.PropertyOrder(11)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get { return base[0]; }
            // The flag is kept in slot 0 of the base indexer and also mirrored onto the current
            // address object, so both always agree after a set.
            set
            {
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.PropertyOrder(12)]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndex;
                }
                return 0;
            }
            // The address and the requested index are both passed by reference, so SetArrayGrenzen
            // can change either one. No change flag is set here.
            set {  SetArrayGrenzen(ref pr_Adresse, ref value); }
        }
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrder(13)]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                return false;
            }
            // Without an address the value is discarded and the project is not marked changed.
            set
            {
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        private bool pr_Mode3D;
        [CustomPropertyGrid.PropertyOrder(11)]
        [CustomPropertyGrid.customDescription("*3DRahmen_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Mode3D
        {
            // The 3D frame takes 2 pixels on each side, so toggling it lets CheckSize add or drop
            // those 4 pixels when auto size is active.
            set
            {
                pr_Mode3D = value;
                CheckSize(false);
                GlobalFile.SetChangeFlag(true);
            }
            get { return pr_Mode3D; }
        }

        private string pr_AppName;
        [CustomPropertyGrid.PropertyOrder(13)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*AppName")]
        [CustomPropertyGrid.customDescription("*AppName_desc")]
        public string AppName
        {
            get { return pr_AppName; }
            set { pr_AppName = value; GlobalFile.SetChangeFlag(true); }
        }
        private string pr_Funktionstaste;
        [TypeConverter(typeof(ShortCutConverter))]
        [CustomPropertyGrid.PropertyOrder(14)]
        [CustomPropertyGrid.DisplayName("*Funktionstaste")]
        [Editor(typeof(CustomPropertyGrid.ShortCutSelector), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.customDescription("*Funktionstaste_desc")]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set { pr_Funktionstaste = value; GlobalFile.SetChangeFlag(true); }
        }
        private int pr_Winkel;
        [CustomPropertyGrid.PropertyOrder(16)]
        [CustomPropertyGrid.DisplayName("*Rotation")]
        [CustomPropertyGrid.customDescription("*Rotation_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [TypeConverter(typeof(RotationConverter))]
        public int Winkel
        {
            get { return pr_Winkel; }
            set { pr_Winkel = value; GlobalFile.SetChangeFlag(true); }
        }
        private int pr_Ausrichtung;
        [CustomPropertyGrid.customDescription("*Ausrichtung_desc")]
        [CustomPropertyGrid.PropertyOrder(15)]
        [TypeConverter(typeof(AusrichtungConverter))]
        [CustomPropertyGrid.DisplayName("*TextOrder")]
        [Browsable(false)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set { pr_Ausrichtung = value; GlobalFile.SetChangeFlag(true); }
        }
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Holds the colors by position: entry 0 is the background (also passed to DrawEffect), and
        /// entry 2 is the text and foreground color. Every constructor path that fills the list
        /// adds four entries.
        /// </summary>
        [Browsable(false)]
        public System.Collections.Generic.List<System.Drawing.Color> Farbwahl
        {
            get { return pr_Farbwahl; }
            set { pr_Farbwahl = value; GlobalFile.SetChangeFlag(true); }
        }
        private System.Collections.Generic.List<System.Drawing.Color> pr_Farbwahl;
        /// <summary>
        /// These three arrays always have two slots each, one per state. TextNR holds text numbers
        /// for text mode, SymbolNR holds symbol numbers for symbol mode, and SymbolName holds
        /// symbol paths derived from SymbolNR.
        /// </summary>
        private int[] pr_TextNR;
        private int[] pr_SymbolNR;
        private string[] pr_SymbolName;
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Auto_Size")]
        [CustomPropertyGrid.customDescription("*Auto_Size_desc")]
        [CustomPropertyGrid.PropertyOrder(8)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            // Switching on only does work when the value actually changes, and it refits only in
            // symbol mode with a non-negative first symbol. Switching off just stores the flag and
            // keeps the current size. In both cases the project is marked changed.
            set
            {
                if (value)
                {
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        if (AnzeigeAls > 0 & pr_SymbolNR[0] >= 0)
                        {
                            CheckSize(false);
                        }
                    }
                }
                else
                {
                    pr_Autosize = value;
                }
                GlobalFile.SetChangeFlag(true);
            }
        }
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Any resize, including one made by hand in the designer, goes back through CheckSize. So
        /// while Auto_Size is on, the control snaps back to the symbol's size.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize(false);
        }

        /// <summary>
        /// Refits only when auto size is on or the caller forces it, and only in symbol mode with a
        /// non-negative first symbol. Example: a 32×24 symbol with a 3D frame gives a 36×28
        /// control.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0 & pr_SymbolNR[0] >= 0)
                {
                    // The symbol is loaded from the cache already rotated by Winkel, so a 90° turn
                    // swaps the control's width and height.
                    System.Drawing.Image Img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    int Height = Img.Height;
                    int Width = Img.Width;
                    Img = null;
                    if (pr_Mode3D)
                    {
                        Height = Height + 4;
                        Width = Width + 4;
                    }
                    // Comparing first ends the nested calls: setting Width and Height here raises
                    // SizeChanged, which calls CheckSize again. That call finds the size already
                    // correct and does nothing.
                    if ((this.Width != Width) | (this.Height != Height))
                    {
                        this.Width = Width;
                        this.Height = Height;
                        this.Invalidate();
                        // Keeps the selection markers of the open picture in line with the new
                        // bounds, if a picture is open.
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// One font per project language, looked up by the current language index. Paint reads the
        /// family from the current language's entry but always takes the size from entry 0.
        /// </summary>
        [Browsable(false)]
        public System.Collections.Generic.List<System.Drawing.Font> Sprache
        {
            get { return pr_Sprache; }
            set { pr_Sprache = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// The index selects state 0 or 1. Writing a symbol number does not rebuild SymbolName, so
        /// callers must keep the two in step themselves, as the constructors and setViewSettings
        /// do.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get { return pr_SymbolNR[index]; }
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

        [Browsable(false)]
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

        /// <summary>
        /// Only wires up resizing, allocates the two-slot arrays and sets the picture number.
        /// Address, colors, fonts and strings are left for the caller to set.
        /// </summary>
        public Feld_Tastentransfer(int pic)
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            BildNr = pic;
        }
        /// <summary>
        /// Builds a new field with a zero address, the Funktionstaste value "ohne", empty strings
        /// and Ausrichtung 1. It then copies size, symbols, colors and fonts from the template at
        /// fieldDefaults[27], treated as a new field.
        /// </summary>
        public Feld_Tastentransfer()
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            FeldName = string.Empty;
            this.Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_Funktionstaste = "ohne";
            pr_AppName = string.Empty;
            pr_Tastencodes = string.Empty;
            pr_Ausrichtung = 1;
            setViewSettings(GlobalFile.fieldDefaults[27], false);
        }

        /// <summary>
        /// Converts a legacy record. Most values go through the public setters, so they are
        /// validated or refitted and the project is marked changed along the way.
        /// </summary>
        public Feld_Tastentransfer(cOldFeldDaten f)
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Rebuilds a 16-bit value from two byte-sized parameters, with parameter 5 as the high
            // byte. Example: 1 and 2 give 258.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0 to 15 are reset to layer 0.
            if (f.Layer >= 0 & f.Layer <= 15)
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = true;
            // Assigning through the property runs the validity check; an address that fails it
            // leaves the zero address set here, and the next line sets its array index.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            Adresse.ArrayIndex = f.ArrayItem;
            Mode3D = f.D3Darst != 0;
            AnzeigeAls = (int)((uint)f.get_TextPara(0) & 128U);
            Funktionstaste = f.HotKey.TrimEnd();
            AppName = f.Aufruf.TrimEnd();
            isVisible = f.Nachkomma != 0;
            Tastencodes = f.Formel.TrimEnd();
            Winkel = f.Winkel;
            Ausrichtung = 1;
            pr_Farbwahl = new System.Collections.Generic.List<System.Drawing.Color>();
            int index = 0;
            System.Drawing.Color ctmp;
            do
            {
                // The record stores colors with blue in the low byte. Rebuilding the color with
                // fixed alpha 255 swaps red and blue. Example: 0x000000FF turns into opaque red.
                ctmp = System.Drawing.Color.FromArgb((int)f[index]);
                pr_Farbwahl.Add(System.Drawing.Color.FromArgb(255, ctmp.B, ctmp.G, ctmp.R));
            }
            while (index++ <= 3 - 1);
            this.BackColor = Farbwahl[0];
            index = 0;
            do
            {
                pr_Sprache.Add(f.getFont(index));
            }
            while (index++ < 3 - 1);
            // Adds one generic 10-point sans serif font for each language beyond the first three.
            // Example: with 5 languages, loopTo is 1, so two fonts are added and the list holds 5.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                var loopTo = GlobalFile.glbProject.LanguageCount - 4;
                for (index = 0; index <= loopTo; index++)
                {
                    pr_Sprache.Add(new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10f));
                }
            }
            // Only one of the two arrays receives the record's vote values; the other keeps its
            // zero defaults. In symbol mode, the indexer setter also clears pr_lastWinkel.
            if (((uint)f.get_TextPara(0) & 128U) == 0)
            {
                var loopTo1 = pr_TextNR.Length - 1;
                for (index = 0; index <= loopTo1; index++)
                    set_TextNr(index, f.get_TextVote(index));
            }
            else
            {
                var loopTo2 = pr_SymbolNR.Length - 1;
                for (index = 0; index <= loopTo2; index++)
                    this[index] = f.get_TextVote(index);
            }

            // Symbol names are built for both states even in text mode. There the symbol numbers
            // are 0, which gives SymbolPath plus "00\00".
            var loopTo3 = pr_SymbolNR.Length - 1;
            for (index = 0; index <= loopTo3; index++)
            {
                // The number is split into a folder and a subfolder, each padded to two digits.
                // Example: 1203 gives "12\03", and 5 gives "00\05".
                int hauptverzeichnis = this[index] / 100;
                int unterverzeichnis = this[index] % 100;
                set_SymbolName(index, GlobalFile.SymbolPath + Strings.Right("00" + hauptverzeichnis.ToString(), 2) + @"\" + Strings.Right("00" + unterverzeichnis.ToString(), 2));
            }

            // Bit 6 of TextPara(0) turns transparency on. It is written straight to the field,
            // bypassing the Transparent setter.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
                pr_transparent = true;
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            pr_Autosize = f.Auto_Size;
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            System.Drawing.Graphics graphics;
            // A transparent field only sets a transparent BackColor and skips the effect
            // background. An opaque field draws its effect using color 0 as the background and
            // color 2 as the foreground.
            if (pr_transparent)
            {
                this.BackColor = System.Drawing.Color.Transparent;
            }
            else
            {
                graphics = pe.Graphics;
                DrawEffect(ref graphics, Effect, this.Width, this.Height, Farbwahl[0], Farbwahl[2]);
            }

            ((PictureBox)this).ForeColor = Farbwahl[2];
            int Width = this.Width;
            int Height = this.Height;
            int posx = 0, posy = 0;

            // Moves the drawing area inside the 2-pixel 3D frame on every side. This matches the 4
            // pixels CheckSize adds, so the content keeps its natural size.
            if (pr_Mode3D)
            {
                posx = 2;
                posy = 2;
                Width -= 4;
                Height -= 4;
            }

            System.Drawing.Font tmpFont;
            try
            {
                // If the current language has no font entry, or the font cannot be created,
                // drawing falls back to Times New Roman at 10 points.
                tmpFont = new System.Drawing.Font(Sprache[GlobalFile.glbProject.AktuelleSprache].Name, Sprache[0].Size);
            }
            catch (Exception ex)
            {
                tmpFont = new System.Drawing.Font("times new roman", 10f);
            }

            if (0 == AnzeigeAls)
            {
                string Text;
                try
                {
                    // Text keys use 1-based language numbers, hence AktuelleSprache + 1. If the
                    // lookup fails, the field's info text is shown instead.
                    Text = (string)GlobalFile.glbProject.FieldTextList[new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1)];
                }
                catch (Exception ex)
                {
                    Text = FeldInfo;
                }

                // The current language's font is passed by reference and the result is stored
                // back, so any change DrawStringWordWrapped makes to the font persists in the
                // list.
                graphics = pe.Graphics;
                int sprachIndex = GlobalFile.glbProject.AktuelleSprache;
                System.Drawing.Font sprachFont = pr_Sprache[sprachIndex];
                DrawStringWordWrapped(ref graphics, Text, posx, posy, Width, Height, pr_Farbwahl[2], ref sprachFont, pr_Ausrichtung, pr_Winkel);
                pr_Sprache[sprachIndex] = sprachFont;
            }
            else
            {
                // The symbol is drawn only when a symbol number is set and the area inside the
                // frame still has a positive size. It is scaled into the inset rectangle.
                if (pr_SymbolNR[0] >= 0 & Width > 0 & Height > 0)
                {
                    System.Drawing.Image bmp = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                    GlobalFile.DrawImage(pe.Graphics, bmp, posx, posy, Width, Height, false);
                    bmp = null;
                }
            }

            if (pr_Mode3D)
            {
                // With no rounding, or an invalid rounding value, a square frame of eight 1-pixel
                // lines is drawn. The outer top and left lines are light and the inner ones
                // lighter, while the right and bottom edges use dark inside and darker outside.
                if ((RoundCorners == 0) | RoundingInvalid(RoundCorners))
                {
                    var Pen1 = new Pen(GlobalFile.BorderColorLight, 1f);
                    var Pen2 = new Pen(GlobalFile.BorderColorDark, 1f);
                    var Pen3 = new Pen(GlobalFile.BorderColorLightLight, 1f);
                    var Pen4 = new Pen(GlobalFile.BorderColorDarkDark, 1f);

                    pe.Graphics.DrawLine(Pen1, 0, 0, 0, this.Height);
                    pe.Graphics.DrawLine(Pen3, 1, 0, 1, this.Height - 1);
                    pe.Graphics.DrawLine(Pen1, 0, 0, this.Width, 0);
                    pe.Graphics.DrawLine(Pen3, 1, 1, this.Width, 1);
                    pe.Graphics.DrawLine(Pen2, this.Width - 2, 1, this.Width - 2, this.Height);
                    pe.Graphics.DrawLine(Pen4, this.Width - 1, 0, this.Width - 1, this.Height);
                    pe.Graphics.DrawLine(Pen2, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                    pe.Graphics.DrawLine(Pen4, 0, this.Height - 1, this.Width, this.Height - 1);

                    Pen1.Dispose();
                    Pen2.Dispose();
                    Pen3.Dispose();
                    Pen4.Dispose();
                    Pen1 = null;
                    Pen2 = null;
                    Pen3 = null;
                    Pen4 = null;
                }
                else
                {
                    // With rounded corners the frame is drawn by DrawBorder_3D using 3-pixel and
                    // 2-pixel pens. The pens are disposed right after drawing.
                    var Pen1 = new Pen(GlobalFile.BorderColorDark, 3f);
                    var Pen2 = new Pen(GlobalFile.BorderColorLight, 3f);
                    var Pen3 = new Pen(GlobalFile.BorderColorDarkDark, 2f);
                    var Pen4 = new Pen(GlobalFile.BorderColorLightLight, 2f);

                    DrawBorder_3D(pe.Graphics, RoundCorners, Pen4, Pen3, Pen2, Pen1, this.Width, this.Height);

                    Pen1.Dispose();
                    Pen2.Dispose();
                    Pen3.Dispose();
                    Pen4.Dispose();
                    Pen1 = null;
                    Pen2 = null;
                    Pen3 = null;
                    Pen4 = null;
                }
            }
            // The base paint runs last, after all custom drawing.
            base.OnPaint(pe);
        }

        /// <summary>
        /// This is the text the designer shows as the field-type name, taken from the language
        /// table.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_tastentransfer");
        }

        /// <summary>
        /// Copies the look of a template. Size, display mode, angle and symbol or text numbers are
        /// copied only for a new field, so an existing field keeps its content and size. Frame,
        /// transparency, rounding, effect, colors and fonts are always copied. Any exception is
        /// logged rather than thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_Tastentransfer wert)
                {
                    if (!existingField)
                    {
                        this.Width = wert.Width;
                        this.Height = wert.Height;
                        // These are written to the fields directly, so unlike the setters they do
                        // not trigger CheckSize here.
                        pr_AnzeigeAls = wert.AnzeigeAls;
                        pr_Winkel = wert.Winkel;
                        var loopTo = pr_SymbolNR.Length - 1;
                        for (int symbolIndex = 0; symbolIndex <= loopTo; symbolIndex++)
                        {
                            pr_SymbolNR[symbolIndex] = wert[symbolIndex];
                            pr_TextNR[symbolIndex] = wert.get_TextNr(symbolIndex);
                            int hauptverzeichnis = this[symbolIndex] / 100;
                            int unterverzeichnis = this[symbolIndex] % 100;
                            // Symbol paths are rebuilt from the copied numbers, in the same
                            // two-level folder layout the legacy constructor uses.
                            set_SymbolName(symbolIndex, GlobalFile.SymbolPath + Strings.Right("00" + hauptverzeichnis.ToString(), 2) + @"\" + Strings.Right("00" + unterverzeichnis.ToString(), 2));
                        }
                    }
                    pr_Mode3D = wert.Mode3D;
                    pr_transparent = wert.Transparent;
                    RoundCorners = wert.RoundCorners;
                    Effect = wert.Effect;

                    pr_Farbwahl = new System.Collections.Generic.List<System.Drawing.Color>();
                    int index = 0;
                    // Copies four template colors (index 0 to 3), the same count the legacy
                    // constructor produces.
                    do
                    {
                        pr_Farbwahl.Add(wert.Farbwahl[index]);
                    }
                    while (index++ <= 3 - 1);
                    this.BackColor = Farbwahl[0];

                    index = 0;
                    pr_Sprache = new System.Collections.Generic.List<System.Drawing.Font>();
                    var loopTo1 = wert.Sprache.Count - 1;
                    for (index = 0; index <= loopTo1; index++)
                    {
                        // Template fonts replace whatever list was there before.
                        pr_Sprache.Add(wert.Sprache[index]);
                    }

                    // Adds a font for each project language the template lacks. A language with a
                    // non-empty RemoteZusatz entry gets that font; the others get sans serif at 10
                    // points. Example: a template with 3 fonts in a project with 5 languages fills
                    // indices 3 and 4.
                    if (GlobalFile.glbProject.LanguageCount > wert.Sprache.Count)
                    {
                        index = wert.Sprache.Count;
                        var loopTo2 = GlobalFile.glbProject.LanguageCount - 1;
                        for (; index <= loopTo2; index++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[index] != null && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[index], string.Empty, false) != 0)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[index]));
                            }
                            else
                            {
                                pr_Sprache.Add(new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10f));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
