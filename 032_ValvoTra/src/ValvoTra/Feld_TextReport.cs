/*
 * A Windows Forms field that shows either a localized text or a cached symbol image, with an
 * optional 3D frame. The text is looked up by text number and current language; the symbol is
 * chosen by symbol number. Property setters store their value and raise the global change flag.
 * Several setters also call CheckSize, which, when auto-size is on and a symbol is shown, fits the
 * control to the symbol image plus the frame. The constructors build the field from nothing, from
 * a template field through setViewSettings, or from a legacy field record, and derive symbol file
 * names from symbol numbers. OnPaint draws the background effect, then the content, then the
 * frame.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra {
    public class Feld_TextReport : Feld {
        /// <summary>
        /// Main address. The Adresse setter replaces it only after validation, and the new address
        /// keeps the previous array index.
        /// </summary>
        private PVADR pr_Adresse;

        /// <summary>
        /// Call parameter; the parameterless constructor sets it to "M".
        /// </summary>
        private string pr_AufrufParameter;

        private int pr_Passwort;

        /// <summary>
        /// When true, content is inset by 2 pixels on every side and a 3D frame is drawn; CheckSize
        /// adds 4 pixels to each dimension.
        /// </summary>
        private bool pr_Mode3D = false;

        /// <summary>
        /// 0 means text display; any other value means symbol display. The legacy constructor takes
        /// bit 128 of text parameter 0, so there it is either 0 or 128.
        /// </summary>
        private int pr_AnzeigeAls;

        /// <summary>
        /// Function key text; the parameterless constructor sets it to "ohne".
        /// </summary>
        private string pr_Funktionstaste;

        /// <summary>
        /// Rotation passed both to the symbol cache and to text drawing.
        /// </summary>
        private int pr_Winkel;

        /// <summary>
        /// Text alignment passed to DrawStringWordWrapped; the constructors default it to 1.
        /// </summary>
        private int pr_Ausrichtung;

        /// <summary>
        /// Reset to 0 whenever a symbol number is set through the indexer.
        /// </summary>
        private int pr_lastWinkel = 0;

        private int pr_actualWinkel = 0;

        /// <summary>
        /// When set, painting switches BackColor to Transparent instead of drawing the effect
        /// background.
        /// </summary>
        private bool pr_transparent = false;

        /// <summary>
        /// Four colours: index 0 is the background, and index 2 is the text and foreground colour
        /// and the second colour for DrawEffect.
        /// </summary>
        private List<Color> pr_Farbwahl;

        /// <summary>
        /// Two text number slots; only slot 0 is used for painting.
        /// </summary>
        private int[] pr_TextNR;

        /// <summary>
        /// Two symbol number slots; slot 0 drives painting and sizing, and a negative value means
        /// no symbol.
        /// </summary>
        private int[] pr_SymbolNR;

        /// <summary>
        /// Symbol paths derived from pr_SymbolNR, one per slot.
        /// </summary>
        private string[] pr_SymbolName;

        private bool pr_SymbolLoaded;

        #region "Eigenschaften"

        /// <summary>
        /// Always returns "..."; the property exists so the grid can open the ViewEditor.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Dars")]
        [CustomPropertyGrid.PropertyOrder(11)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [Editor(typeof(CustomPropertyGrid.ViewEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.customDescription("*Darstellung_desc")]
        public string Darstellung => "...";

        [CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrder(99)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*BackgrndTransparent_desc")]
        public bool Transparent {
            get => pr_transparent;
            // The change flag is raised only when the value actually differs.
            set {
                if (value != pr_transparent) {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.PropertyOrder(7)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Adresse_desc")]
        public PVADR Adresse {
            get => pr_Adresse;
            set {
                // An address that fails the main-address restrictions is dropped without notice,
                // and the old address stays.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse))) {
                    //the array index will persist
                    if (pr_Adresse != null) {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }

                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*GlbName")]
        [CustomPropertyGrid.PropertyOrder(8)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [TypeConverter(typeof(PVNameConverter))]
        [Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
        public string AdressInfo {
            // Without an address the grid shows an empty string.
            get {
                if (pr_Adresse != null) {
                    return pr_Adresse.getInfo;
                }

                return string.Empty;
            }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrder(9)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        public bool Hauptadresse_Bild_Offset_verwenden {
            // Slot 0 of the base-class indexer; this[0] would be the SymbolNr indexer.
            get => base[0];
            // Stores the flag in base slot 0 and mirrors it onto the current address.
            set {
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.PropertyOrder(10)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex {
            get {
                if (pr_Adresse != null) {
                    return pr_Adresse.ArrayIndex;
                }

                return 0;
            }
            // Passes both the address and the requested index by reference to SetArrayGrenzen.
            set => SetArrayGrenzen(ref pr_Adresse, ref value);
        }

        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [CustomPropertyGrid.PropertyOrder(11)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden {
            get {
                if (pr_Adresse != null) {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }

                return false;
            }
            // Without an address the value is dropped and the change flag is not raised.
            set {
                if (pr_Adresse != null) {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*AufrufParameter")]
        [CustomPropertyGrid.PropertyOrder(12)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [TypeConverter(typeof(TextReportParameterConverter))]
        [CustomPropertyGrid.customDescription("*AufrufParameter_desc")]
        public string AufrufParameter {
            get => pr_AufrufParameter;
            set {
                pr_AufrufParameter = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*Passwort")]
        [CustomPropertyGrid.PropertyOrder(9)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [TypeConverter(typeof(PasswortConverter))]
        [CustomPropertyGrid.customDescription("*Berechtigung_desc")]
        public int Passwort {
            get => pr_Passwort;
            set {
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [CustomPropertyGrid.PropertyOrder(10)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customDescription("*3DRahmen_desc")]
        public bool Mode3D {
            get => pr_Mode3D;
            // The 3D frame changes the needed size, so the size is rechecked.
            set {
                pr_Mode3D = value;
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*AnzeigeAls")]
        [CustomPropertyGrid.PropertyOrder(6)]
        [TypeConverter(typeof(AnzeigeConverter))]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*AnzeigeAls_desc")]
        public int AnzeigeAls {
            get => pr_AnzeigeAls;
            // CheckSize runs only when switching to symbol display; switching to text keeps the
            // current size.
            set {
                pr_AnzeigeAls = value;
                if (value > 0) {
                    CheckSize();
                }

                GlobalFile.SetChangeFlag(true);
            }
        }

        [Editor(typeof(CustomPropertyGrid.ShortCutSelector), typeof(System.Drawing.Design.UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*Funktionstaste")]
        [CustomPropertyGrid.PropertyOrder(13)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [TypeConverter(typeof(ShortCutConverter))]
        [CustomPropertyGrid.customDescription("*Funktionstaste_desc")]
        public string Funktionstaste {
            get => pr_Funktionstaste;
            set {
                pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*Rotation")]
        [CustomPropertyGrid.PropertyOrder(15)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [TypeConverter(typeof(RotationConverter))]
        [CustomPropertyGrid.customDescription("*Rotation_desc")]
        public int Winkel {
            get => pr_Winkel;
            set {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*TextOrder")]
        [Browsable(true)]
        [CustomPropertyGrid.PropertyOrder(7)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [TypeConverter(typeof(AusrichtungConverter))]
        [CustomPropertyGrid.customDescription("*Ausrichtung_desc")]
        public int Ausrichtung {
            get => pr_Ausrichtung;
            set {
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*Auto_Size")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrder(8)]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*Auto_Size_desc")]
        public virtual bool Auto_Size {
            get => pr_Autosize;
            set {
                // Turning auto-size on from off fits the control at once if a symbol is shown
                // (slot 0 non-negative). Turning it off only stores the value. The change flag is
                // raised in every case.
                if (value) {
                    if (value != pr_Autosize) {
                        pr_Autosize = value;
                        if (AnzeigeAls > 0) {
                            if (pr_SymbolNR[0] >= 0) {
                                CheckSize();
                            }
                        }
                    }
                }
                else {
                    pr_Autosize = value;
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// With auto-size on, any resize snaps back to the symbol size. The resize done inside
        /// CheckSize fires this handler again, but the second check finds matching sizes and stops.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e) {
            CheckSize();
        }

        /// <summary>
        /// Forceflag bypasses the auto-size setting. Example: a 32x24 symbol with the 3D frame
        /// gives a 36x28 control. After a real change, the current picture is told to realign its
        /// selection markers for this field.
        /// </summary>
        public override void CheckSize(bool Forceflag = false) {
            if (Auto_Size || Forceflag) {
                if (AnzeigeAls > 0) {
                    if (pr_SymbolNR[0] > -1) {
                        Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                        int img_height = img.Height;
                        int img_Width = img.Width;
                        img = null;

                        if (pr_Mode3D) {
                            img_height += 4;
                            img_Width += 4;
                        }

                        if (Width != img_Width || Height != img_height) {
                            Width = img_Width;
                            Height = img_height;
                            Invalidate();
                            if (GlobalFile.frmMain0.currentPicture != null) {
                                GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                            }
                        }
                    }
                }
            }
        }

        [Browsable(false)]
        public List<Color> Farbwahl {
            get => pr_Farbwahl;
            set {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Browsable(false)]
        public List<Font> Sprache {
            // One font per language, indexed by the current language in OnPaint.
            get => pr_Sprache;
            set {
                pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Setting a number does not rebuild the matching symbol name; the legacy constructor and
        /// setViewSettings recompute the names after setting numbers.
        /// </summary>
        [IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index] {
            get => pr_SymbolNR[index];
            set {
                pr_SymbolNR[index] = value;
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only indexes 0 and 1 exist; others throw IndexOutOfRangeException.
        /// </summary>
        public string get_SymbolName(int index) {
            return pr_SymbolName[index];
        }

        public void set_SymbolName(int index, string value) {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        [Browsable(false)]
        public bool SymbolLoaded {
            get => pr_SymbolLoaded;
            set => pr_SymbolLoaded = value;
        }

        public int get_TextNr(int index) {
            return pr_TextNR[index];
        }

        public void set_TextNr(int index, int value) {
            pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }
        #endregion

        /// <summary>
        /// Creates the slot arrays and sets the picture number; it does not set an address or
        /// colours and does not call setViewSettings.
        /// </summary>
        public Feld_TextReport(int pic) {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            BildNr = pic;
        }

        /// <summary>
        /// Sets defaults, then copies appearance from the shared template at fieldDefaults[18].
        /// </summary>
        public Feld_TextReport() {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_AufrufParameter = "M";
            pr_Funktionstaste = "ohne";
            pr_Ausrichtung = 1;
            setViewSettings(GlobalFile.fieldDefaults[18]);
        }

        /// <summary>
        /// Converts a legacy field record. Values go through the property setters, so each one
        /// raises the change flag.
        /// </summary>
        public Feld_TextReport(cOldFeldDaten f) {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Text parameter 5 is the high byte and parameter 4 the low byte; 2 and 3 give 256*2+3
            // = 515.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0..15 fall back to 0.
            if (f.Layer >= 0 && f.Layer <= 15) {
                Layer = f.Layer;
            }
            else {
                Layer = 0;
            }

            isFixed = f.Fixed;
            this.RoundCorners = f.RoundCorners;
            this.Effect = f.Effect;
            FieldgroupableBlocked = true;
            // Set through the property, so the address is only taken when it passes the
            // main-address restrictions; otherwise the zero address set here takes the array index.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, f.Adresse4, 0);
            // Adresse returns whichever address was kept, so the record's array index is written
            // into that address.
            Adresse.ArrayIndex = f.ArrayItem;
            AufrufParameter = f.Aufruf.TrimEnd();
            Passwort = f.PassWort;
            Mode3D = f.D3Darst != 0;
            // Keeps only bit 128, so any nonzero result selects symbol display.
            AnzeigeAls = f.get_TextPara(0) & 128;
            Funktionstaste = f.HotKey.TrimEnd();
            Winkel = f.Winkel;
            Ausrichtung = 1;
            // The record's Nachkomma value is used as alignment only when the saved editor version
            // converts to a larger number than the reference; otherwise alignment stays 1.
            if (GlobalFile.Version_2_INT(GlobalFile.glbSavedEditorVersion) > GlobalFile.Version_2_INT(string.Empty)) {
                Ausrichtung = f.Nachkomma;
            }
            else {
                Ausrichtung = 1;
            }

            pr_Farbwahl = new List<Color>();
            // Each stored value is read as ARGB, then red and blue are swapped and alpha is forced
            // to 255. Example: 0x000000FF becomes opaque red.
            for (int intCounter = 0; intCounter <= 3; intCounter++) {
                Color tcolor = Color.FromArgb((int)f[intCounter]);
                pr_Farbwahl.Add(Color.FromArgb(255, tcolor.B, tcolor.G, tcolor.R));
            }

            BackColor = Farbwahl[0];
            // Three fonts come from the record. Each language beyond three gets a 10-point
            // sans-serif font; LanguageCount 5 adds two, giving five in all.
            for (int intCounter = 0; intCounter <= 2; intCounter++) {
                pr_Sprache.Add(f.getFont(intCounter));
            }

            if (GlobalFile.glbProject.LanguageCount > 3) {
                for (int intCounter = 0; intCounter <= GlobalFile.glbProject.LanguageCount - 4; intCounter++) {
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                }
            }

            // Bit 128 decides whether the record's vote values become text numbers or symbol
            // numbers; the other array keeps its zeros.
            if ((f.get_TextPara(0) & 128) == 0) {
                for (int intCounter = 0; intCounter <= pr_TextNR.Length - 1; intCounter++) {
                    set_TextNr(intCounter, f.get_TextVote(intCounter));
                }
            }
            else {
                for (int i = 0; i <= pr_SymbolNR.Length - 1; i++) {
                    this[i] = f.get_TextVote(i);
                }
            }

            // Names are built for both slots in either mode. Number 1234 gives VG 12 and ZG 34, so
            // the name is SymbolPath + "12\34"; number 5 gives "00\05".
            for (int intCounter = 0; intCounter <= pr_SymbolNR.Length - 1; intCounter++) {
                int VG = this[intCounter] / 100;
                int ZG = this[intCounter] % 100;
                set_SymbolName(intCounter, GlobalFile.SymbolPath + Strings.Right("00" + VG.ToString(), 2) + "\\" + Strings.Right("00" + ZG.ToString(), 2));
            }

            // When bit 6 of text parameter 0 is set, the background is transparent.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6)) {
                pr_transparent = true;
            }

            // Written to the field directly rather than through Auto_Size, so no size check runs
            // here.
            pr_Autosize = f.Auto_Size;
        }

        protected override void OnPaint(PaintEventArgs pe) {
            Graphics gr;
            // A transparent field only sets BackColor; otherwise DrawEffect paints the background
            // from colours 0 and 2.
            if (pr_transparent) {
                BackColor = Color.Transparent;
            }
            else {
                gr = pe.Graphics;
                DrawEffect(ref gr, Effect, Width, Height, Farbwahl[0], Farbwahl[2]);
            }

            ForeColor = Farbwahl[2];

            // Inner drawing area. With the 3D frame, a 40x30 field draws its content at (2,2) with
            // size 36x26.
            int width = Width;
            int height = Height;
            int xoff = default;
            int yoff = default;

            // xoff, yoff - draw symbol or text on new offset based on 3d option
            if (pr_Mode3D) {
                xoff = 2;
                yoff = 2;
                width -= 4;
                height -= 4;
            }

            // prüfe auf Textanzeige
            if (AnzeigeAls == 0) {
                string mymsg;
                try {
                    // The lookup key is text number slot 0 with the current language plus 1; any
                    // exception in the lookup falls back to FeldInfo.
                    mymsg = System.Convert.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(get_TextNr(0), (GlobalFile.glbProject.AktuelleSprache + 1))]);
                }
                catch (Exception ex) {
                    mymsg = FeldInfo;
                }

                gr = pe.Graphics;
                int sprachIndex = GlobalFile.glbProject.AktuelleSprache;
                // The current language's font is passed by reference and written back, keeping
                // whatever font the drawing routine leaves.
                Font sprachFont = pr_Sprache[sprachIndex];
                DrawStringWordWrapped(ref gr, mymsg, xoff, yoff, width, height, pr_Farbwahl[2], ref sprachFont, pr_Ausrichtung, pr_Winkel);
                pr_Sprache[sprachIndex] = sprachFont;
            }
            //zeichne Symbol
            else {
                // The symbol is drawn only if a symbol is set and the inner area is still positive
                // after the 3D inset.
                if (pr_SymbolNR[0] >= 0 && width > 0 && height > 0) {
                    Image symb = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                    GlobalFile.DrawImage(pe.Graphics, symb, xoff, yoff, width, height, false);
                    symb = null;
                }
            }

            //zeichne Rahmen
            if (pr_Mode3D) {
                // Square corners, or a rounding value that RoundingInvalid rejects, get a
                // line-drawn two-pixel bevel. Otherwise DrawBorder_3D draws the frame with thicker
                // pens.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners)) {
                    Pen mypen1 = new Pen(GlobalFile.BorderColorLight, 1);
                    Pen mypen2 = new Pen(GlobalFile.BorderColorDark, 1);
                    Pen mypen3 = new Pen(GlobalFile.BorderColorLightLight, 1);
                    Pen mypen4 = new Pen(GlobalFile.BorderColorDarkDark, 1);

                    //links
                    pe.Graphics.DrawLine(mypen1, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(mypen3, 1, 0, 1, Height - 1);

                    //oben
                    pe.Graphics.DrawLine(mypen1, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(mypen3, 1, 1, Width, 1);

                    //rechts
                    pe.Graphics.DrawLine(mypen2, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(mypen4, Width - 1, 0, Width - 1, Height);

                    //unten
                    pe.Graphics.DrawLine(mypen2, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(mypen4, 0, Height - 1, Width, Height - 1);

                    // The pens are created on each paint and disposed after drawing.
                    mypen1.Dispose();
                    mypen2.Dispose();
                    mypen3.Dispose();
                    mypen4.Dispose();
                    mypen1 = null;
                    mypen2 = null;
                    mypen3 = null;
                    mypen4 = null;
                }
                else {
                    // Pens 3 pixels wide for the outer colours and 2 pixels wide for the inner
                    // ones, passed in inner-to-outer order.
                    Pen mypen1 = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen mypen2 = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen mypen3 = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen mypen4 = new Pen(GlobalFile.BorderColorLightLight, 2);

                    DrawBorder_3D(pe.Graphics, RoundCorners, mypen4, mypen3, mypen2, mypen1, Width, Height);

                    mypen1.Dispose();
                    mypen2.Dispose();
                    mypen3.Dispose();
                    mypen4.Dispose();
                    mypen1 = null;
                    mypen2 = null;
                    mypen3 = null;
                    mypen4 = null;
                }
            }

            // The base class paints after this field's own drawing.
            base.OnPaint(pe);
        }

        public override string ToString() {
            // Returns the localized display name for this field type.
            return GlobalFile.Language.GetString("*field_report_text");
        }

        /// <summary>
        /// Copies appearance from a template field. A null template or one of another type is
        /// ignored. With existingField set, size, display mode, rotation and text/symbol numbers
        /// are kept, and only frame, transparency, rounding, effect, colours and fonts are copied.
        /// Any exception is logged, leaving whatever was already copied.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false) {
            try {
                if (tmp != null) {
                    if (tmp is Feld_TextReport) {
                        var CastedTmp = ((Feld_TextReport)tmp);
                        if (!existingField) {
                            // Fields are written directly, so neither CheckSize nor the change
                            // flag runs for these values.
                            Width = CastedTmp.Width;
                            Height = CastedTmp.Height;
                            pr_AnzeigeAls = CastedTmp.AnzeigeAls;
                            pr_Winkel = CastedTmp.Winkel;
                            for (int intCounter = 0; intCounter <= pr_SymbolNR.Length - 1; intCounter++) {
                                pr_SymbolNR[intCounter] = CastedTmp[intCounter];
                                pr_TextNR[intCounter] = CastedTmp.get_TextNr(intCounter);
                                int VG = this[intCounter] / 100;
                                int ZG = this[intCounter] % 100;
                                set_SymbolName(intCounter, GlobalFile.SymbolPath + Strings.Right("00" + VG.ToString(), 2) + "\\" + Strings.Right("00" + ZG.ToString(), 2));
                            }
                        }

                        pr_Mode3D = CastedTmp.Mode3D;

                        //Farben
                        pr_transparent = CastedTmp.Transparent;
                        this.RoundCorners = CastedTmp.RoundCorners;
                        this.Effect = CastedTmp.Effect;
                        // A new colour list is built from the template's first four colours.
                        pr_Farbwahl = new List<Color>();
                        for (int intCounter = 0; intCounter <= 3; intCounter++) {
                            pr_Farbwahl.Add(CastedTmp.Farbwahl[intCounter]);
                        }

                        BackColor = Farbwahl[0];

                        // Fonts replace the existing list, one per language in the
                        // template.
                        pr_Sprache = new List<Font>();
                        for (int intCounter = 0; intCounter <= CastedTmp.Sprache.Count - 1; intCounter++) {
                            pr_Sprache.Add(CastedTmp.Sprache[intCounter]);
                        }

                        // Languages beyond the template's fonts get the remote font name if one is
                        // set, otherwise a 10-point sans-serif font; a 3-font template in a
                        // 5-language project adds fonts for indexes 3 and 4.
                        if (GlobalFile.glbProject.LanguageCount > CastedTmp.Sprache.Count) {
                            for (int intCounter = CastedTmp.Sprache.Count; intCounter <= GlobalFile.glbProject.LanguageCount - 1; intCounter++) {
                                // externe Sprachen werden schon beim Laden auf tmp gesetzt
                                if (GlobalFile.glbProject.RemoteZusatz[intCounter] != null && GlobalFile.glbProject.RemoteZusatz[intCounter] != string.Empty) {
                                    pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[intCounter]));
                                }
                                else {
                                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                                }
                            }
                        }

                        // free
                        CastedTmp = null;
                    }
                }
            }
            catch (Exception ex) {
                //use Feld settings
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
