/*
 * Provides a designer field that shows either a text from the project text table or a symbol
 * image, optionally framed by a 3D border, and generates its web-remote page code. Property
 * setters store a value and call GlobalFile.SetChangeFlag; the setters that affect the symbol size
 * (Mode3D, AnzeigeAls, Auto_Size) also call CheckSize, which resizes the control to the cached
 * symbol image. Constructors either take a picture number, copy defaults from
 * GlobalFile.fieldDefaults[12] through setViewSettings, or convert a cOldFeldDaten record. OnPaint
 * draws the designer view. GetHTMLDefinition emits the shared script constructor applikationende,
 * and GetHTML emits per-field script that creates a canvas and configures fieldList[fieldIndex],
 * so the definition must be on the page before any instance script runs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.ComponentModel;
using System.Text;
using Microsoft.VisualBasic;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;


namespace ValvoTra
{
    /// <summary>
    /// Symbol numbers, text numbers and symbol names are kept as two-entry arrays, index 0 and 1,
    /// which the web script selects by bit 0 of the main address value.
    /// </summary>
    public class Feld_ApplikationEnde : Feld
    {
        #region Feldproperties

        /// <summary>
        /// Main process variable address; its array index survives replacement through the Adresse
        /// setter.
        /// </summary>
        private PVADR pr_Adresse;
        private int pr_Passwort;
        private bool pr_Mode3D;
        /// <summary>
        /// 0 means text mode; any other value means symbol mode (the legacy constructor stores 0 or
        /// 128).
        /// </summary>
        private int pr_AnzeigeAls;
        private string pr_Funktionstaste;
        private bool pr_WindowsBeenden;
        /// <summary>
        /// Alignment passed to DrawStringWordWrapped; the legacy and default constructors set it to
        /// 1.
        /// </summary>
        private int pr_Ausrichtung;
        /// <summary>
        /// Rotation code; GetHTML maps 1, 2 and 3 to the symbol file suffixes _90, _180 and _270
        /// and the script rotates text for the same codes.
        /// </summary>
        private int pr_Winkel;
        /// <summary>
        /// Reset to 0 whenever a symbol number is written through the indexer.
        /// </summary>
        private int pr_lastWinkel = 0;
        private int pr_actualWinkel = 0;
        private bool pr_transparent;
        /// <summary>
        /// Four colours addressed by ColorPropriety: background and font colour for each of the two
        /// states.
        /// </summary>
        private List<Color> pr_Farbwahl;
        /// <summary>
        /// Each of the three arrays below is allocated with length 2 in every constructor.
        /// </summary>
        private int[] pr_TextNR;
        private int[] pr_SymbolNR;        
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        /// <summary>
        /// The legacy constructor only accepts 0 through 5 here and stores 0 for anything else.
        /// </summary>
        private int pr_Aktion;


        /// <summary>
        /// The getter returns a fixed "..." text; the attached ViewEditor is what the grid opens
        /// for this entry, and there is no setter.
        /// </summary>
        [customCategory("*Darstellung"),
            customDescription("*Darstellung_desc"),
            Editor(typeof(ViewEditor), typeof(UITypeEditor)),
            DisplayName("*Dars"),
            PropertyOrder(12)]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        [
          customDescription("*BackgrndTransparent_desc"),
          TypeConverter(typeof(BooleanConverter)),
          customCategory("*Darstellung"),
          DisplayName("*BackgrndTransparent"),
          PropertyOrder(99)
        ]
        public bool Transparent
        {
            get { return pr_transparent; }
            set
            {
                // Assigning the same value again leaves the project change flag untouched.
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*Adresse_desc"),
        DisplayName("*Adresse"),
        PropertyOrder(7), customCategory("*AdressInfo")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                // An address that fails the main-address restrictions is dropped without any
                // change and without setting the change flag.
                if (value.isValid((new PVRestrictions(this, AdressTyp.Hauptadresse))))
                {
                    // The previous address's array index is carried over, so picking a new address
                    // keeps the selected array item.
                    if ((pr_Adresse != null))
                    {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [TypeConverter(typeof(PVNameConverter)),
        customDescription("*AdressInfo_desc"),
        PropertyOrder(8),
        Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
        DisplayName("*GlbName"), customCategory("*AdressInfo")]
        public string AdressInfo
        {
            get
            {
                // Without an address the grid shows an empty name instead of calling into a
                // missing object.
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        [PropertyOrder(9),
        customCategory("*AdressInfo"),
          TypeConverter(typeof(BooleanConverter)),
          DisplayName("*Bild_Offset_verwenden"),
          customDescription("*Bild_Offset_verwenden_desc")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                return base[0];
            }
            set
            {
                // The flag is stored both in base slot 0 and on the address itself; GetHTML reads
                // it from the address to decide whether picture offsets go into the web address.
                base[0] = value;

                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(10),
       customCategory("*AdressInfo"),
       DisplayName("*ArrayItem"),
       customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndex;
                }
                else
                {
                    return 0;
                }
            }
            // Both the address and the requested index are handed by reference to the base helper,
            // which decides what index is stored.
            set { SetArrayGrenzen(ref pr_Adresse, ref value); }

        }

        [PropertyOrder(11),
        customCategory("*AdressInfo"),
        DisplayName("*Array_Offset_verwenden"),
        TypeConverter(typeof(BooleanConverter)),
        customDescription("*Array_Offset_verwenden_desc")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                // With no address the assignment is ignored and the change flag is not set.
                if ((pr_Adresse != null))
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// GetHTML writes this value as the script's berechtigung only when the project has
        /// password management switched on.
        /// </summary>
        [customDescription("*Berechtigung_desc"),
        DisplayName("*Passwort"),
        PropertyOrder(9), customCategory("*Verhalten"),
        TypeConverter(typeof(PasswortConverter))]
        public int Passwort
        {
            get { return pr_Passwort; }
            set
            {
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [PropertyOrder(11),
        DisplayName("*3DRahmen"),
         customDescription("*3DRahmen_desc"),
         TypeConverter(typeof(BooleanConverter)),
         customCategory("*Darstellung")]
        public bool Mode3D
        {
            get { return pr_Mode3D; }
            set
            {
                pr_Mode3D = value;
                // The 3D frame adds 4 pixels to each dimension in CheckSize, so toggling it must
                // recompute the auto size.
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }
        [TypeConverter(typeof(AnzeigeConverter)),
        DisplayName("*AnzeigeAls"),
        PropertyOrder(6), customCategory("*Darstellung"),
        customDescription("*AnzeigeAls_desc")]
        public int AnzeigeAls
        {
            get { return pr_AnzeigeAls; }
            set
            {
                pr_AnzeigeAls = value;
                // Only symbol mode depends on the image size; switching to text mode keeps the
                // current size.
                if ((value > 0))
                {
                    CheckSize();
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customDescription("*Funktionstaste_desc"),
        PropertyOrder(12),
        TypeConverter(typeof(ShortCutConverter)),
        customCategory("*Verhalten"),
        DisplayName("*Funktionstaste"),
        Editor(typeof(ShortCutSelector), typeof(UITypeEditor)),
         ]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set
            {
                pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [customDescription("*Aktion_desc"), DisplayName("*Aktion"),
        customCategory("*Verhalten"),
         TypeConverter(typeof(AppEndeConverter)), PropertyOrder(10)]
        public int Aktion
        {
            get { return pr_Aktion; }
            set
            {
                pr_Aktion = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customCategory("*Darstellung"),
        customDescription("*Rotation_desc"),
        PropertyOrder(14),
        DisplayName("*Rotation"),
        TypeConverter(typeof(RotationConverter))]
        public int Winkel
        {
            get { return pr_Winkel; }
            set
            {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [Browsable(false)]
        public List<Color> Farbwahl
        {
            get { return pr_Farbwahl; }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [PropertyOrder(13),
        TypeConverter(typeof(AusrichtungConverter)),
        DisplayName("*TextOrder"), customCategory("*Darstellung"),
        customDescription("*Ausrichtung_desc"), Browsable(false)]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set
            {
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Turning auto size on resizes immediately only if it was off before, the field is in
        /// symbol mode and symbol 0 is set; turning it off just stores the flag and keeps the
        /// current size.
        /// </summary>
        [customCategory("*Darstellung"),
        customDescription("*Auto_Size_desc"),
        PropertyOrder(8),
        DisplayName("*Auto_Size"),
        TypeConverter(typeof(BooleanConverter))]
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
                        {
                            CheckSize();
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

        /// <summary>
        /// Hooked in every constructor, so any resize, including dragging in the designer, snaps
        /// back to the symbol size while auto size is on.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Resizes only when Auto_Size is on or Forceflag is passed, and only in symbol mode with a
        /// nonnegative symbol 0. The size comes from the cached symbol image at the current
        /// rotation, plus 4 pixels per dimension with the 3D frame: a 32 x 48 image becomes 36 x
        /// 52.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0 && this.pr_SymbolNR[0] >= 0)
                {
                    Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);

                    int Hoehe = img.Height;
                    int Breite = img.Width;
                    img = null;

                    if ((pr_Mode3D))
                    {
                        Hoehe += 4;
                        Breite += 4;
                    }

                    // Comparing first keeps the SizeChanged handler from looping: setting Width
                    // raises SizeChanged and calls CheckSize again, which then only sets Height,
                    // and the next call finds both equal and stops.
                    if (this.Width != Breite | this.Height != Hoehe)
                    {
                        this.Width = Breite;
                        this.Height = Hoehe;
                        this.Invalidate();
                        // Selection markers of the current picture are moved to the new bounds
                        // after the resize.
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }
                }
            }
        }


        /// <summary>
        /// One font per project language; OnPaint indexes it by AktuelleSprache and GetHTML by the
        /// web remote language minus one.
        /// </summary>
        [Browsable(false)]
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
        /// A symbol number encodes folder and file as number / 100 and number % 100, so 1203 is
        /// folder 12, file 03. Writing a number does not rebuild the matching symbol name; the
        /// legacy constructor and setViewSettings do that afterwards.
        /// </summary>
        [Browsable(false), IndexerName("SymbolNr")]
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

        /// <summary>
        /// Returns the full symbol path that CheckSize and OnPaint pass to the symbol cache.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }
        /// <summary>
        /// Stores a symbol path for one of the two states and marks the project changed.
        /// </summary>
        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        [Browsable(false)]
        public bool SymbolLoaded
        {
            get { return pr_SymbolLoaded; }
            set
            {
                pr_SymbolLoaded = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Text number used as key into the project's field text list, together with a language
        /// number.
        /// </summary>
        public int get_TextNr(int index)
        {
            return pr_TextNR[index];
        }
        /// <summary>
        /// Stores a text number for one of the two states and marks the project changed.
        /// </summary>
        public void set_TextNr(int index, int value)
        {
            pr_TextNR[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Sets up only the arrays and the picture number; the address, colour list and the rest
        /// stay at their defaults, so the address-related getters take their null branches.
        /// </summary>
        public Feld_ApplikationEnde(int pic)
        {
            this.SizeChanged += Feld_Schalter_SizeChanged;

            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            this.BildNr = pic;
        }

        /// <summary>
        /// Starts empty and then copies everything from the defaults template as a new field, so
        /// size, display mode, symbols, colours and fonts come from GlobalFile.fieldDefaults[12].
        /// </summary>
        public Feld_ApplikationEnde()
        {
            this.SizeChanged += Feld_Schalter_SizeChanged;

            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            this.FeldName = string.Empty;
            this.Layer = 0;
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.pr_Funktionstaste = "ohne";
            this.pr_Ausrichtung = 1;

            setViewSettings(GlobalFile.fieldDefaults[12], false);
        }

        /// <summary>
        /// Converts a legacy field record. Most values go through the public setters, so each of
        /// them also sets the project change flag.
        /// </summary>
        public Feld_ApplikationEnde(cOldFeldDaten f)
        {
            this.SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();
            // Text parameter 5 is the high byte and 4 the low byte: 1 and 44 give 256 + 44 = 300.
            this.InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;
            this.BildNr = f.BildNr;

            // Layers outside 0 to 15 fall back to layer 0.
            if (f.Layer >= 0 && f.Layer <= 15)
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }

            this.isFixed = f.Fixed;
            this.RoundCorners = f.RoundCorners;
            this.Effect = f.Effect;
            this.FieldgroupableBlocked = true;
            // A zero address is set first so the Adresse setter finds a previous address and
            // copies its array index; the legacy index is written right afterwards, and a legacy
            // address that fails validation leaves this zero address in place.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, f.Adresse4, 0);
            this.Adresse.ArrayIndex = f.ArrayItem;
            this.Passwort = f.PassWort;
            // Any nonzero legacy 3D value switches the frame on.
            this.Mode3D = (f.D3Darst != 0);
            // Bit 0x80 of text parameter 0 selects symbol mode, so the stored value is either 0 or
            // 128.
            this.AnzeigeAls = (0x80 & f.get_TextPara(0));
            this.Funktionstaste = f.HotKey.TrimEnd();
            // Legacy action values 0 to 5 are kept as they are; every other value becomes 0.
            switch (f.Nachkomma)
            {
                case 0:
                case 1:
                case 2:
                case 3:
                case 4:
                case 5:
                    this.Aktion = f.Nachkomma;
                    break;

                default:
                    this.Aktion = 0;
                    break;
            }
            this.Winkel = f.Winkel;
            this.Ausrichtung = 1;
            this.pr_Farbwahl = new List<Color>();
            int index = 0;
            // The four legacy colours are read as integers whose lowest byte is red; swapping B
            // and R and forcing alpha 255 turns 0x0000FF into opaque red.
            do
            {
                Color color = Color.FromArgb((int)f[index]);
                this.pr_Farbwahl.Add(Color.FromArgb(0xff, color.B, color.G, color.R));
                index++;
            }
            while (index <= 3);
            // The control background follows the first stored colour at once, before any painting.
            this.BackColor = Farbwahl[(int)ColorPropriety.BackColor];
            int fontIndex = 0;
            // The legacy record supplies three fonts, appended to the base font list.
            do
            {
                this.pr_Sprache.Add(f.getFont(fontIndex));
                fontIndex++;
            }
            while (fontIndex <= 2);
            // Languages past the third get a 10 pt sans-serif font: with 5 languages lastExtraFont
            // is 1, two fonts are added and the list holds 5.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                int lastExtraFont = GlobalFile.glbProject.LanguageCount - 4;
                int index2 = 0;
                while (index2 <= lastExtraFont)
                {
                    this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10F));
                    index2++;
                }
            }
            // The same bit 0x80 decides whether the two legacy vote values are text numbers or
            // symbol numbers; the other array keeps zeros.
            switch ((128 & f.get_TextPara(0)))
            {
                case 0:
                    {
                        int ub = pr_TextNR.Length - 1;
                        for (int i = 0;i <= ub; ++i)
                            set_TextNr(i, f.get_TextVote(i));
                        break;
                    }

                default:
                    {
                        int ub = pr_SymbolNR.Length - 1;
                        for (int i = 0;i <= ub; ++i)
                            this[i] = f.get_TextVote(i);
                        break;
                    }
            }
            // Symbol names are built for both states even in text mode, where the numbers are 0
            // and yield folder 00, file 00.
            int lastSymbol = pr_SymbolNR.Length - 1;
            int symbolIndex = 0;
            while (symbolIndex <= lastSymbol)
            {
                int folderNr = this[symbolIndex] / 100;
                int fileNr = this[symbolIndex] % 100;
                // Strings.Right keeps the last two digits after padding, so 1203 becomes
                // SymbolPath + "12\03" and a folder of 123 is written as 23.
                this.set_SymbolName(symbolIndex , GlobalFile.SymbolPath + Strings.Right(string.Concat("00", folderNr.ToString()), 2) + @"\" + Strings.Right(string.Concat("00", fileNr.ToString()), 2));
                symbolIndex++;
            }
            // Bit 6 of text parameter 0 marks a transparent background; it is written to the field
            // directly, not through the setter.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                this.pr_transparent = true;
            }
            this.BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Draws background or effect, then the text or symbol inside an inset area, then the
        /// optional 3D frame, and finally the base painting.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            Graphics g;
            // A transparent field only sets a transparent BackColor and skips the effect drawing;
            // otherwise the effect is drawn with background and font colour.
            if ((this.pr_transparent))
            {
                this.BackColor = Color.Transparent;
            }
            else
            {
                g = pe.Graphics;
                DrawEffect(ref g, Effect, this.Width, this.Height, Farbwahl[(int)ColorPropriety.BackColor], Farbwahl[(int)ColorPropriety.FontColor]);
            }
            base.ForeColor = Farbwahl[(int)ColorPropriety.FontColor];

            int X = this.Width;
            int Y = this.Height;

            int GrX = default(int), GrY = default(int);

            // With the 3D frame the content starts at 2,2 and shrinks by 4 pixels, matching the 4
            // pixels CheckSize adds.
            if ((pr_Mode3D))
            {
                GrX = 2;
                GrY = 2;
                X -= 4;
                Y -= 4;
            }

            switch (AnzeigeAls)
            {
                // Text mode shows only the state-0 text; the text list is keyed with the current
                // language plus one, and any exception during the lookup falls back to FeldInfo.
                case 0:
                    {
                        string text;
                        try
                        {
                            Hashtable TextDatei = GlobalFile.glbProject.FieldTextList;
                            TextKey key = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                            // A Hashtable returns null for a missing key, so an absent text
                            // reaches the drawing call as null rather than raising here.
                            text = (string)TextDatei[key];
                        }
                        catch (Exception ex)
                        {
                            text = FeldInfo;
                        }

                        g = pe.Graphics;
                        int sprachIndex = GlobalFile.glbProject.AktuelleSprache;
                        // The font goes in by reference, and whatever DrawStringWordWrapped leaves
                        // in it is written back into this language's slot.
                        Font textFont = pr_Sprache[sprachIndex];
                        DrawStringWordWrapped(ref g, text, GrX, GrY, X, Y, this.pr_Farbwahl[(int)ColorPropriety.FontColor], ref textFont, pr_Ausrichtung, pr_Winkel);
                        pr_Sprache[sprachIndex] = textFont;
                    }
                    break;
                default:
                    {
                        // The symbol is drawn only when symbol 0 is set and the inset area is
                        // positive; with the 3D frame a field must be wider and taller than 4
                        // pixels.
                        if (this.pr_SymbolNR[0] >= 0 && X > 0 && Y > 0)
                        {
                            Image rtImg = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel);
                            GlobalFile.DrawImage(pe.Graphics, rtImg, GrX, GrY, X, Y);
                            rtImg = null;
                        }
                    }
                    break;
            }

            if ((pr_Mode3D))
            {
                //Einfaches 3D
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    Pen lcol = new Pen(GlobalFile.BorderColorLight);
                    Pen dcol = new Pen(GlobalFile.BorderColorDark);
                    Pen llcol = new Pen(GlobalFile.BorderColorLightLight);
                    Pen ddcol = new Pen(GlobalFile.BorderColorDarkDark);

                    pe.Graphics.DrawLine(lcol, 0, 0, 0, this.Height);
                    pe.Graphics.DrawLine(llcol, 1, 0, 1, this.Height - 1);
                    pe.Graphics.DrawLine(lcol, 0, 0, this.Width, 0);
                    pe.Graphics.DrawLine(llcol, 1, 1, this.Width, 1);
                    pe.Graphics.DrawLine(dcol, this.Width - 2, 1, this.Width - 2, this.Height);
                    pe.Graphics.DrawLine(ddcol, this.Width - 1, 0, this.Width - 1, this.Height);
                    pe.Graphics.DrawLine(dcol, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                    pe.Graphics.DrawLine(ddcol, 0, this.Height - 1, this.Width, this.Height - 1);

                    // Pens are created per paint and disposed right after use.
                    lcol.Dispose();
                    dcol.Dispose();
                    llcol.Dispose();
                    ddcol.Dispose();

                    lcol = null;
                    dcol = null;
                    llcol = null;
                    ddcol = null;
                }
                //Erweitertes 3D
                else
                {
                    // Rounded corners use the wider pens and the base DrawBorder_3D routine
                    // instead of straight lines.
                    Pen pBN = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen pBA = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen pBS = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen pBSA = new Pen(GlobalFile.BorderColorLightLight, 2);

                    DrawBorder_3D(pe.Graphics, RoundCorners, pBSA, pBS, pBA, pBN, this.Width, this.Height);

                    pBN.Dispose();
                    pBA.Dispose();
                    pBS.Dispose();
                    pBSA.Dispose();

                    pBN = null;
                    pBA = null;
                    pBS = null;
                    pBSA = null;
                }
            }
            // Base painting runs last, after the field's own drawing.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // The displayed type name comes from the language table key, not from the class name.
            return GlobalFile.Language.GetString("*field_type_applikationende");
        }

        /// <summary>
        /// Builds the script constructor applikationende that every per-field script from GetHTML
        /// instantiates. Any exception is swallowed and the text built so far is returned.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;

            try
            {
                sb = new StringBuilder();

                sb.AppendLine("var applikationende = function(canvas){");
                sb.AppendLine();

                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();

                // Border, transparency and mouse state are held as the strings 'true' and 'false';
                // GetHTML writes lowercased boolean text to match.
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

                // Status bit 4 hides the field: the canvas is cleared and nothing else is drawn.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");

                // Bit 0 of the main address value picks state 1; without an address, or with zero
                // bits, state 0 is used for colours and display entries.
                sb.AppendLine("       var anzeigeIndex = 0;");
                sb.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sb.AppendLine("           if ((this.pvAdr.wert & 1) == 1)");
                sb.AppendLine("               anzeigeIndex = 1;");
                sb.AppendLine();
                // A transparent field draws no background; otherwise a plain fill or the named
                // effect using the state's two colours.
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           if (this.effekt == 'none'){");
                sb.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
                sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();

                sb.AppendLine("       switch (this.anzeigeAls){");
                sb.AppendLine("           case 0:");
                sb.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
                sb.AppendLine("               context.font = this.font;");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine();
                sb.AppendLine("               var w = canv.width;");
                sb.AppendLine("               var h = canv.height;");
                sb.AppendLine();
                // Text is rotated about the canvas centre: code 1 by -90 degrees, 2 by 180
                // degrees, 3 by +90 degrees, with width and height swapped for 1 and 3 so the wrap
                // width follows the rotated text.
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
                // Only the rotated cases saved the context, so restore runs only for a positive
                // rotation code.
                sb.AppendLine("               if (this.winkel > 0)");
                sb.AppendLine("                       context.restore();");
                sb.AppendLine();
                sb.AppendLine("               break;");
                sb.AppendLine();
                sb.AppendLine("           default:");
                // The image is drawn only once loaded into this.img, and is inset by 2 pixels on
                // each side when the 3D frame is on.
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


                sb.AppendLine();
                // The frame is drawn with 'true' while the mouse is up and 'false' while it is
                // pressed.
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           if (this.mouseDown == 'false')");
                sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                sb.AppendLine("           else");
                sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // Status bits 8 or 16 lay a translucent black layer over the whole field.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();



                // Text mode redraws at once. Symbol mode sets the state's image path and draws
                // from the onload handler, so symbol output appears only after loading; the Image
                // object is created once and reused.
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

                // Applies the picture offsets to each address that has bits and registers them
                // with the server in one REGPV message built from the field index and
                // '$'-separated addresses; nothing is sent without a socket or without any
                // address.
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");

                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("         var pvString = '';");

                sb.AppendLine("           if (this.pvAdr  != null && this.pvAdr .bitanzahl > 0){");
                sb.AppendLine("               this.pvAdr .setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.pvAdr .toString();");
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

                // Expects 'address=value'; the value is parsed as a number and stored on whichever
                // address has the same text. It only updates values and does not redraw.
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

                // Sends the encoded LOGOUT message with the current session id.
                sb.AppendLine("   this.AccessGranted = function(){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var cryptMsg = Ex('LOGOUT$' + sessionID,yy);");
                sb.AppendLine("           ws.send(cryptMsg);");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // Status bits 1 or 16 block all input. Releasing the button triggers the action:
                // with berechtigung 0 the logout is sent directly, otherwise the server is asked
                // to check the required level for this field index. Leaving the canvas while
                // pressed only releases the pressed look.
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
                sb.AppendLine("               if (that.berechtigung == 0)");
                sb.AppendLine("                   that.AccessGranted();");
                sb.AppendLine("               else");
                sb.AppendLine("                   ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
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

                // The handlers call mouseEvent, which uses that instead of this, so they still
                // work when the browser calls them with the canvas as this.
                sb.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                sb.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                sb.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                sb.AppendLine();

                sb.AppendLine("};");
                sb.AppendLine();
                // Touch start and end are routed to the same down and up handling as the mouse.
                sb.AppendLine("applikationende.prototype.addMouseEventHandler = function(canv){");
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

        /// <summary>
        /// Returns one field's div and script, or an empty string on any exception so the field is
        /// left out of the page.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder sb = null;
            string fontStyleString = null;
            string rotStr = null;
            try
            {
                sb = new StringBuilder();
                fontStyleString = string.Empty;

                // The web language setting is one-based and clamped to the font list: language 3
                // with two fonts gives index min(2, 1) = 1, and language 0 gives 0.
                Font txtFont = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];

                // Builds a canvas font text such as "Bold Italic 12pt Arial", with the size
                // rounded to whole points.
                if (txtFont.Bold)
                {
                    fontStyleString += "Bold ";
                }
                if (txtFont.Italic)
                {
                    fontStyleString += "Italic ";
                }
                fontStyleString += ((int)Math.Round((double)(txtFont.Size))).ToString() + "pt ";
                fontStyleString += txtFont.Name;

                txtFont = null;

                // Rotation codes 1, 2 and 3 select the file suffixes _90, _180 and _270; 0 and
                // other codes use the unrotated file.
                switch (pr_Winkel - 1)
                {
                    case 0:
                        rotStr = "_90";
                        break;
                    case 1:
                        rotStr = "_180";
                        break;
                    case 2:
                        rotStr = "_270";
                        break;
                    default:
                        rotStr = string.Empty;
                        break;
                }

                sb.AppendLine(getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, true));

                sb.AppendLine("<script>");

                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex .ToString()+ "\");");

                sb.AppendLine("           var canvas = document.createElement('canvas');");

                sb.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
                sb.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();

                // Creates the script object from GetHTMLDefinition and then copies the field's
                // settings into it one property at a time.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new applikationende(canvas);");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_Winkel.ToString() + ";");

                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + fontStyleString + "';");

                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[(int)ColorPropriety.BackColor]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[(int)ColorPropriety.BackColor2]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[(int)ColorPropriety.FontColor]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[(int)ColorPropriety.FontColor2]) + "';");

                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + pr_AnzeigeAls.ToString() + ";");

                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");

                // Without password management berechtigung stays 0, so releasing the button sends
                // the logout without an authorization check.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                {
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + pr_Passwort.ToString() + ";");
                }

                // An address is emitted only when it has bits; with picture offset in use the
                // given offsets are passed into the address text, otherwise the plain address is
                // written.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    if (Adresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                }

                // The status address drives the hide, lock and overlay bits in the script and
                // additionally carries the array offset flag.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Both state texts are looked up with the web language number as given, while
                // OnPaint adds one to the designer's current language.
                if (pr_AnzeigeAls == 0)
                {
                    int i = 0;
                    do
                    {
                        // The text is escaped and inserted between single quotes, so the text
                        // table entry becomes the content of the generated script literal.
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = '" + System.Web.HttpUtility.JavaScriptStringEncode(Convert.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(pr_TextNR[i], GlobalFile.glbProject.webRemoteSettings.language)])) + "';");

                        i += 1;
                    } while (i <= 1);
                }
                else
                {
                    int i = 0;
                    do
                    {
                        // Negative symbol numbers leave that entry unset; 1203 with rotation 1
                        // becomes 'Symbols/12/03_90.png'.
                        if (pr_SymbolNR[i] >= 0)
                        {
                            sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = 'Symbols/" + Strings.Format(pr_SymbolNR[i] / 100, "00") + "/" + Strings.Format(pr_SymbolNR[i] % 100, "00") + rotStr + ".png';");
                        }

                        i += 1;
                    } while (i <= 1);
                }

                // Handlers are attached before refresh so the first draw already belongs to a
                // working field.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");

                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");

                return sb.ToString();
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
            finally
            {
                fontStyleString = null;
                rotStr = null;
            }
        }

        /// <summary>
        /// Copies view settings from another field of this type; other types are ignored and any
        /// exception is written to the error log. Size, display mode, rotation, symbol and text
        /// numbers and symbol names are taken only for a new field, while frame, transparency,
        /// rounding, effect, colours and fonts are always taken.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null))
                {
                    if (tmp is Feld_ApplikationEnde)
                    {
                        Feld_ApplikationEnde pic = (Feld_ApplikationEnde)tmp;
                        if ((existingField == false))
                        {
                            base.Width = pic.Width;
                            base.Height = pic.Height;
                            pr_AnzeigeAls = pic.AnzeigeAls;
                            pr_Winkel = pic.Winkel;

                            // Loops over this field's two entries and rebuilds each symbol name
                            // from the copied number, the same way as the legacy constructor.
                            for (int i = 0; i <= (pr_SymbolNR.Length - 1); i++)
                            {
                                pr_SymbolNR[i] = pic[i];
                                pr_TextNR[i] = pic.get_TextNr(i);
                                int symbolFolder = this[i] / 100;
                                int symbolFile = this[i] % 100;
                                pr_SymbolName[i] = GlobalFile.SymbolPath + (Strings.Right("00" + symbolFolder, 2) + "\\" + Strings.Right("00" + symbolFile, 2));
                            }
                        }
                        pr_Mode3D = pic.Mode3D;
                        pr_transparent = pic.Transparent;
                        RoundCorners = pic.RoundCorners;
                        Effect = pic.Effect;
                        // A fresh colour list holding the template's first four colours, so later
                        // edits to one list do not change the other.
                        pr_Farbwahl = new List<Color>();
                        int i2 = 0;
                        do
                        {
                            pr_Farbwahl.Add(pic.Farbwahl[i2]);
                            i2++;
                        } while (i2 <= 3);
                        base.BackColor = Farbwahl[(int)ColorPropriety.BackColor];
                        // Fonts replace the current entries of pr_Sprache.
                        // Languages beyond the source's font count get the remote font setting if
                        // one is given, otherwise a 10 pt sans-serif font.
                        List<Font> srcFonts = pic.Sprache;
                        // Only the list is new; the Font objects themselves are the same instances
                        // the template holds.
                        pr_Sprache = new List<Font>();
                        for (int i = 0; i <= (srcFonts.Count - 1); i++)
                        {
                            pr_Sprache.Add(srcFonts[i]);
                        }
                        if (GlobalFile.glbProject.LanguageCount > srcFonts.Count)
                        {
                            for (int i = srcFonts.Count; i <= (GlobalFile.glbProject.LanguageCount - 1); i++)
                            {
                                // RemoteZusatz is indexed by language number here; an empty or
                                // null entry falls back to the default font.
                                if ((GlobalFile.glbProject.RemoteZusatz[i] != null) && (GlobalFile.glbProject.RemoteZusatz[i] != string.Empty))
                                {
                                    pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                                }
                                else
                                {
                                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception excep)
            {
                GlobalFile.WriteToErrorLog(excep.ToString());
            }
        }

        #endregion
    }
}
