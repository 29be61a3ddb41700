/*
 * Implements a designer field that shows one of several kinds of content, chosen by SysFeldMode:
 * the current date and time, the picture's name, an analog clock, an alarm-list placeholder, or a
 * text or symbol. Property setters back the property grid and raise the project's change flag.
 * CheckSize and the two resize handlers keep the control's size tied to its symbol or, for the
 * clock, square. One constructor builds a field from project defaults and the other from legacy
 * field data, while setViewSettings copies the look from a template field. OnPaint draws the
 * designer view, and GetHTMLDefinition plus GetHTML emit the JavaScript class and the per-field
 * script for the web export, reusing the same six color slots.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Data;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// Field whose display depends on pr_modus. The painting code, the web export and CheckSize
    /// each branch on that mode, so any new mode value must be handled in all of them.
    /// </summary>
    public class Systemfeld : Feld
    {
        /// <summary>
        /// Main process-variable address. It starts as an all-zero address and is replaced only
        /// when the Adresse setter accepts a new value, so code that reads it usually finds an
        /// address object.
        /// </summary>
        private PVADR pr_Adresse;
        private Systemfeld_Modus pr_modus;
        /// <summary>
        /// Format string for the desktop preview, used as .NET date-format text, e.g. "dd.MM.yyyy
        /// HH:mm:ss". GetHTML writes it to the web page only when the web format is empty.
        /// </summary>
        private string pr_dateTimeFormatString;
        /// <summary>
        /// Format string for the web page, passed to moment().format in the generated script, which
        /// is why its default uses "DD.MM.YYYY" where the desktop default uses "dd.MM.yyyy".
        /// </summary>
        private string pr_dateTimeFormatStringWeb;
        private Boolean pr_Mode3D;
        /// <summary>
        /// Zero shows text looked up through pr_TextNr[0]; a value above zero shows the symbol in
        /// pr_SymbolNR[0]. Legacy data sets it to 0 or 128.
        /// </summary>
        private int pr_AnzeigeAls;
        /// <summary>
        /// Text alignment passed to DrawStringWordWrapped and written to the web script, where 1
        /// centers, 2 right-aligns and anything else left-aligns.
        /// </summary>
        private int pr_Ausrichtung;
        private int pr_Passwort;
        private string pr_Funktionstaste;
        /// <summary>
        /// Rotation code passed to the text drawing and the symbol cache; the web script rotates
        /// for the values 1, 2 and 3.
        /// </summary>
        private int pr_Winkel;
        private bool pr_transparent;
        private int pr_FeldGruppierungWriteMode;

        /// <summary>
        /// Four symbol numbers. Each one is turned into a path in pr_SymbolName by splitting it
        /// into hundreds and remainder, and only index 0 is drawn or used for sizing here.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Symbol file paths built from pr_SymbolNR; index 0 is the key for
        /// GlobalFile.GetSymbolFromCache.
        /// </summary>
        private string[] pr_SymbolName;
        /// <summary>
        /// Five text numbers; index 0 selects the text shown when pr_AnzeigeAls is 0.
        /// </summary>
        private int[] pr_TextNr;

        /// <summary>
        /// Six color slots. Index 0 is the background, 3 the text and clock-face color, 1 the hour
        /// hand, 4 the minute hand and 2 the second hand, both in OnPaint and in GetHTML.
        /// </summary>
        private List<Color> pr_Farbwahl;

        /// <summary>
        /// Reset to 0 whenever a symbol number is assigned through the indexer.
        /// </summary>
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_SymbolLoaded;

        [CustomPropertyGrid.DisplayName("*Adresse"), customDescription("*Adresse_desc"), customCategory("*AdressInfo_SystemFeld"), PropertyOrder(1), TypeConverter(typeof(PVConverter))]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }
            set
            {
                // Only an address that passes the main-address restrictions for this field is
                // stored; an invalid one is dropped and the old address stays, without any error.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customCategory("*AdressInfo_SystemFeld"), CustomPropertyGrid.DisplayName("*GlbName"), customDescription("*AdressInfo_desc"), PropertyOrder(2), TypeConverter(typeof(PVNameConverter)), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfo
        {
            get
            {
                // A null address shows an empty info text instead of throwing in the grid.
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), customDescription("*Bild_Offset_verwenden_desc"), PropertyOrder(3), customCategory("*AdressInfo_SystemFeld"), TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                // Reports false when there is no address, so the grid can still show the row.
                return pr_Adresse != null && pr_Adresse.BildOffset_Verwenden;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.DisplayName("*ArrayItem"), customCategory("*AdressInfo_SystemFeld"), customDescription("*ArrayItem_desc"), PropertyOrder(4)]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                // Returns 0 when there is no address, keeping the grid usable.
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndex;
                }
                return 0;
            }
            set
            {
                // Both the address and the new index go by reference, so SetArrayGrenzen can
                // replace either one before it takes effect.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), customDescription("*Array_Offset_verwenden_desc"), PropertyOrder(5), customCategory("*AdressInfo_SystemFeld"), TypeConverter(typeof(BooleanConverter))]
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
            set
            {
                // Without an address the value is ignored and the change flag stays as it was.
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        
        [CustomPropertyGrid.DisplayName("*Dars"), customCategory("*Darstellung"), PropertyOrder(17), customDescription("*Darstellung_desc"), Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        public virtual string Darstellung
        {
            get
            {
                // The grid shows this fixed text; the actual editing happens in ViewEditor, named
                // in the attribute.
                return "...";
            }
        }

        [CustomPropertyGrid.DisplayName("*3DRahmen"), customCategory("*Darstellung"), PropertyOrder(10), customDescription("*3DRahmen_desc"), TypeConverter(typeof(BooleanConverter))]
        public Boolean Mode3D
        {
            get
            {
                return pr_Mode3D;
            }
            set
            {
                pr_Mode3D = value;
                // The 3D frame adds 4 pixels to an auto-sized symbol field, so the size is
                // re-checked whenever the frame is switched.
                CheckSize(false);
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*TextOrder"), customCategory("*Darstellung"), PropertyOrder(8), customDescription("*Ausrichtung_desc"), TypeConverter(typeof(AusrichtungConverter))]
        public virtual int Ausrichtung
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
        /// Shares the auto-size flag with the base field.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Auto_Size"), customCategory("*Darstellung"), PropertyOrder(8), customDescription("*Auto_Size_desc"), TypeConverter(typeof(BooleanConverter))]
        public virtual bool Auto_Size
        {
            get
            {
                return pr_Autosize;
            }
            set
            {
                // Switching on re-fits the size only on a real change, and only for symbol display
                // with a valid symbol number; switching off keeps the current size.
                if (value)
                {
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                            CheckSize(false);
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
        /// Any size change re-runs the auto-size check. If the check itself resizes the control,
        /// this fires again and the second run sees matching sizes and stops.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize(false);
        }

        /// <summary>
        /// Fits the control to its symbol image. Forceflag makes it run even with Auto_Size off.
        /// Text display, the four text-like modes and a negative symbol number leave the size
        /// unchanged.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0)
                {
                    // These modes draw text, a clock or a list rather than a symbol, so the symbol
                    // size must not decide the control size.
                    switch (pr_modus)
                    {
                        case Systemfeld_Modus.DateTime:
                        case Systemfeld_Modus.Bildname:
                        case Systemfeld_Modus.Analoguhr:
                        case Systemfeld_Modus.Meldeliste:
                            return;
                    }

                    if (pr_SymbolNR[0] >= 0)
                    {
                        // The cache is asked for the symbol at the current angle, so a rotated
                        // symbol gives its rotated width and height.
                        Image img = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);
                        int xheight = img.Height;
                        int xwidth = img.Width;
                        img = null;
                        // Leaves room for the 2-pixel frame on each side, e.g. a 32x32 symbol with
                        // the 3D frame gives a 36x36 control.
                        if (pr_Mode3D)
                        {
                            xheight += 4;
                            xwidth += 4;
                        }
                        // Resizing only on a difference stops the SizeChanged handler from
                        // looping, because the repeat call finds equal sizes.
                        if (this.Width != xwidth || this.Height != xheight)
                        {
                            this.Width = xwidth;
                            this.Height = xheight;
                            this.Invalidate();
                            // The selection markers of the open picture are moved to the new
                            // bounds; without an open picture this step is skipped.
                            if (GlobalFile.frmMain0.currentPicture != null)
                                GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);   
                        }   
                    }
                }
            }
        }

        [customDescription("*AnzeigeAls_desc"), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*AnzeigeAls"), PropertyOrder(7), TypeConverter(typeof(AnzeigeConverter))]
        public virtual int AnzeigeAls
        {
            get
            {
                return pr_AnzeigeAls;
            }
            set
            {
                // Switching to symbol display (any value above 0) fits the size to the symbol at
                // once; text display keeps its size.
                pr_AnzeigeAls = value;
                if (value > 0)
                {
                    CheckSize(false);
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*Rotation"), customCategory("*Darstellung"), customDescription("*Rotation_desc"), PropertyOrder(19), TypeConverter(typeof(RotationConverter))]
        public virtual int Winkel
        {
            get
            {
                return pr_Winkel;
            }
            set
            {
                // Only stores the angle; the size is fitted to the rotated symbol at the next
                // CheckSize call.
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*BackgrndTransparent"), customCategory("*Darstellung"), customDescription("*BackgrndTransparent_desc"), PropertyOrder(99), TypeConverter(typeof(BooleanConverter))]
        public bool Transparent
        {
            get
            {
                return pr_transparent;
            }
            set
            {
                // The change flag is raised only for a real change, so setting the same value
                // again does not mark the project dirty.
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*SysFeldModus"), customCategory("*Verhalten"), customDescription("*SysFeldModus_desc"), PropertyOrder(14), TypeConverter(typeof(SysFeldModusConverter))]
        public Systemfeld_Modus SysFeldMode
        {
            get
            {
                return pr_modus;
            }
            set
            {
                pr_modus = value;
                GlobalFile.SetChangeFlag(true);
                // An analog clock must be square, so the height is set to the width before
                // anything else.
                if (value == Systemfeld_Modus.Analoguhr)
                {
                    if (this.Width != this.Height)
                        this.Height = this.Width;
                }
                // Runs before AnzeigeAls is reset below; for DateTime, Bildname and Analoguhr
                // CheckSize returns early anyway.
                CheckSize(false);
                // These modes draw no symbol, so symbol display is turned off. Because the new
                // value is 0, the AnzeigeAls setter skips its own CheckSize.
                switch (pr_modus)
                {
                    case Systemfeld_Modus.DateTime:
                    case Systemfeld_Modus.Meldesystem:
                    case Systemfeld_Modus.Bildname:
                    case Systemfeld_Modus.Analoguhr:
                        AnzeigeAls = 0;
                        break;
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*DateTimeFormatStringWeb"), customCategory("*Verhalten"), customDescription("*DateTimeFormatStringWeb_desc"), PropertyOrder(16)]
        public string DateTimeFormatStringWeb
        {
            get
            {
                return pr_dateTimeFormatStringWeb;
            }
            set
            {
                // Like the other format setter, this marks a change only when the text really
                // differs.
                if (value != pr_dateTimeFormatStringWeb)
                {
                    pr_dateTimeFormatStringWeb = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*DateTimeFormatString"), customCategory("*Verhalten"), customDescription("*DateTimeFormatString_desc"), PropertyOrder(15)]
        public string DateTimeFormatString
        {
            get
            {
                return pr_dateTimeFormatString;
            }
            set
            {
                if (value != pr_dateTimeFormatString)
                {
                    pr_dateTimeFormatString = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*FeldGruppierungWriteMode"), customCategory("*Verhalten"), customDescription("*FeldGruppierungWriteMode_desc"), PropertyOrder(21), TypeConverter(typeof(FeldGruppierungWriteModeConverter))]
        public int FeldGruppierungWriteMode
        {
            get
            {
                return pr_FeldGruppierungWriteMode;
            }
            set
            {
                // The mode number is only stored and raised as a change here; it is not read by
                // the drawing or export code in this class.
                if (value != pr_FeldGruppierungWriteMode)
                {
                    pr_FeldGruppierungWriteMode = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.DisplayName("*Passwort"), customCategory("*Verhalten"), customDescription("*Berechtigung_desc"), PropertyOrder(17), TypeConverter(typeof(PasswortConverter))]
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

        [CustomPropertyGrid.DisplayName("*Funktionstaste"), customCategory("*Verhalten"), customDescription("*Funktionstaste_desc"), PropertyOrder(18), TypeConverter(typeof(ShortCutConverter)), Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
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
        /// Symbol numbers are indexed as this[i], with i from 0 to 3; an index outside that range
        /// throws from the array.
        /// </summary>
        [Browsable(false), IndexerName("SymbolNr")]
        public int this[int index]
        {
            get
            {
                return pr_SymbolNR[index];
            }
            set
            {
                pr_SymbolNR[index] = value;
                // The stored angle is reset when a symbol changes.
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Index 0 to 4; it reads pr_TextNr directly, so a larger index throws.
        /// </summary>
        public int get_TextNr(int index)
        {
            return pr_TextNr[index];
        }

        public void set_TextNr(int index, int value)
        {
            // Unlike the indexer, this leaves the symbol paths unchanged.
            pr_TextNr[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }
        public void set_SymbolName(int index, string value)
        {
            // Stores the path as given; it is not rebuilt from the symbol number.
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
        /// Builds a new field. It takes the look from the template in slot 34 of the project's
        /// field defaults when that slot holds a Systemfeld, and otherwise uses fixed defaults for
        /// frame, colors, fonts and symbols.
        /// </summary>
        public Systemfeld()
        {
            // Resize keeps a clock square and SizeChanged re-runs auto-size; both are hooked
            // before any size is set.
            this.Resize += Systemfeld_Resize;
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);

            // Four symbol slots and five text slots; setViewSettings and the legacy constructor
            // rely on these lengths.
            pr_SymbolNR = new int[4];
            pr_SymbolName = new string[4];
            pr_TextNr = new int[5];

            // Double-buffered user painting with transparent back colors allowed, so OnPaint can
            // draw everything itself and the Transparent option can set Color.Transparent.
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            SetStyle(ControlStyles.Opaque, false);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
            UpdateStyles();

            FeldName = string.Empty;
            this.Layer = 0;
            // A zero address so that the address properties have an object to read before a real
            // address is set.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            // Default function-key text.
            pr_Funktionstaste = "ohne";
            // Alignment 1, which the web script draws centered.
            pr_Ausrichtung = 1;
            pr_Passwort = 0;
            pr_modus = Systemfeld_Modus.DateTime;
            pr_dateTimeFormatString = string.Empty;
            pr_dateTimeFormatStringWeb = string.Empty;


            // The list needs at least 35 entries before index 34 exists, and the slot must hold a
            // Systemfeld to serve as the template.
            if (GlobalFile.fieldDefaults.Count >= 35 && GlobalFile.fieldDefaults[34] != null && GlobalFile.fieldDefaults[34] is Systemfeld)
            {
                // existingField is false, so size, display mode, angle, symbols and text numbers
                // also come from the template.
                setViewSettings(GlobalFile.fieldDefaults[34]);
                
                // The template may have empty format strings, so each empty one gets its default
                // format text.
                if (pr_dateTimeFormatStringWeb.Length == 0)
                {
                    pr_dateTimeFormatStringWeb = "DD.MM.YYYY HH:mm:ss";
                }
                    
                if (pr_dateTimeFormatString.Length == 0)
                {
                    pr_dateTimeFormatString = "dd.MM.yyyy HH:mm:ss";
                }
            }
            else
            {
                // Fixed defaults when no template exists: 3D frame on, text display, no rotation
                // or effects.
                pr_Mode3D = true;
                pr_AnzeigeAls = 0;
                pr_Winkel = 0;
                RoundCorners = 0;
                Effect = FieldEffect.None;
                pr_dateTimeFormatString = "dd.MM.yyyy HH:mm:ss";
                pr_dateTimeFormatStringWeb = "DD.MM.YYYY HH:mm:ss";
                // Six colors: three gray slots (background, hour hand, second hand) and three
                // black ones (text, minute hand, and one more).
                pr_Farbwahl = new List<Color>();
                pr_Farbwahl.Add(Color.FromArgb(255, 192, 192, 192));
                pr_Farbwahl.Add(Color.FromArgb(255, 192, 192, 192));
                pr_Farbwahl.Add(Color.FromArgb(255, 192, 192, 192));
                pr_Farbwahl.Add(Color.Black);
                pr_Farbwahl.Add(Color.Black);
                pr_Farbwahl.Add(Color.Black);

                // One font per project language: the font named in RemoteZusatz when set, or a
                // 10-point generic sans-serif font.
                for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
                {
                    if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != string.Empty)
                    {
                        pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                    }
                    else
                    {
                        pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                    }
                }

                // The loop runs over the four symbol slots only, so pr_TextNr[4] keeps its default
                // value.
                for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
                {
                    pr_SymbolNR[i] = 0;
                    pr_TextNr[i] = 0;
                    int hallo = 0;
                    int gf = 0;
                    // With both parts 0 the path ends in "00\00", the same form as a symbol number
                    // of 0.
                    set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + hallo, 2) + "\\" + Strings.Right("00" + gf, 2));
                }
            }
        }

        /// <summary>
        /// Builds a field from a legacy record. Old packed values are mapped to the current
        /// properties, with fallbacks for out-of-range layers, missing strings and extra project
        /// languages.
        /// </summary>
        public Systemfeld(cOldFeldDaten f)
        {
            this.Resize += Systemfeld_Resize;
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);

            pr_SymbolNR = new int[4];
            pr_SymbolName = new string[4];
            pr_TextNr = new int[5];

            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            SetStyle(ControlStyles.Opaque, false);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
            UpdateStyles();

            // Set first so the address setter below has a valid address to keep if the legacy
            // address fails validation; ArrayIndex then goes on whichever address is current.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            this.Adresse.ArrayIndex = f.ArrayItem;
            this.pr_Feldnummer = f.FeldNum;
            this.FeldName = f.FeldNam.TrimEnd();
            // Combines two byte-sized text parameters into one number, e.g. 1 and 2 give 256 * 2 +
            // 1 = 513.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);
            this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;
            this.BildNr = f.BildNr;

            // Layers outside 0 to 15 fall back to layer 0.
            if (f.Layer >= 0 && f.Layer <= 15)
                this.Layer = f.Layer;
            else
                this.Layer = 0;

            this.isFixed = f.Fixed;
            this.RoundCorners = f.RoundCorners;
            this.Effect = f.Effect;
            this.Passwort = f.PassWort;

            // Property setters are used here, so they also raise the change flag and run
            // CheckSize.
            this.Mode3D = (f.D3Darst != 0);
            // Masks a single bit, so AnzeigeAls becomes either 0 (text) or 128 (symbol).
            this.AnzeigeAls = (int)((long)((ulong)f.get_TextPara(0)) & 128);

            this.Funktionstaste = f.HotKey.TrimEnd();
            this.Winkel = f.Winkel;
            this.Ausrichtung = f.Nachkomma;
            
            // An exception while converting the legacy mode number leaves the field in DateTime
            // mode.
            try
            {
                this.pr_modus = (Systemfeld_Modus)f.EinFeld;
            }
            catch (Exception ex)
            {
                pr_modus = Systemfeld_Modus.DateTime;
            }

            // The legacy command field carries the desktop date format; a missing value becomes an
            // empty string.
            if (f.Aufruf != null)
            {
                this.pr_dateTimeFormatString = f.Aufruf.Trim();
            }
            else
            {
                this.pr_dateTimeFormatString = string.Empty;
            }

            // The legacy formula field carries the web date format.
            if (f.Formel != null)
            {
                this.pr_dateTimeFormatStringWeb = f.Formel.Trim();
            }
            else
            {
                this.pr_dateTimeFormatStringWeb = string.Empty;
            }

            this.pr_FeldGruppierungWriteMode = f.FüNull;

            // Exactly six colors are read, one per color slot.
            pr_Farbwahl = new List<Color>();
            for (int c = 0; c <= 5; c++)
            {
                Color col = Color.FromArgb((int)f[c]);

                // The stored value has red and blue swapped, so the channels are exchanged and
                // alpha is forced to 255, e.g. a stored 0x000000FF becomes pure red (255, 0, 0).
                pr_Farbwahl.Add(Color.FromArgb(255, col.B, col.G, col.R));
            }
            // The control's back color follows color slot 0.
            this.BackColor = Farbwahl[0];

            // The legacy record holds three fonts; each further project language gets a 10-point
            // generic sans-serif font, so pr_Sprache has one font per language.
            for (int j = 0; j <= 2; j++)
            {
                pr_Sprache.Add(f.getFont(j));
            }

            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int k = 0; k <= GlobalFile.glbProject.LanguageCount - 4; k++)
                {
                    pr_Sprache.Add(new Font (FontFamily.GenericSansSerif, 10.0f));
                }
            }

            // For the alarm list the legacy text numbers are read as five text numbers, three
            // symbol numbers and the offset as a fourth symbol number.
            if (pr_modus == Systemfeld_Modus.Meldeliste)
            {
                for (int i = 0; i <= 4; i++)
                {
                    this.set_TextNr(i, f.get_TextVote(i));
                }
                for (int i = 0; i <= 2; i++)
                {
                    this[i] = f.get_TextVote(i + 5);
                }

                // The legacy offset becomes the fourth symbol number.
                this[3] = (int)f.Offset;
            }
            else
            {

                // Bit 128 decides whether the legacy numbers are text numbers (bit clear) or
                // symbol numbers (bit set), matching the AnzeigeAls value above.
                if (((long)((ulong)f.get_TextPara(0)) & 128) == 0)
                {
                    for (int i = 0; i <= pr_TextNr.Length - 1; i++)
                    {
                        this.set_TextNr(i, f.get_TextVote(i));
                    }
                }
                else
                {
                    for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
                    {
                        this[i] = f.get_TextVote(i);
                    }
                }
            }

            // Rebuilds all four symbol paths from the numbers now in place, even in text mode,
            // where the numbers keep their default of 0.
            for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
            {
                // Splits the number into two path parts, e.g. 1203 gives "12\03"; only the last
                // two digits of each part are kept, so 12345 gives "23\45".
                int hallo = this[i] / 100;
                int gf = this[i] % 100;
                this.set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + hallo, 2) + "\\" + Strings.Right("00" + gf, 2));
            }

            // Bit 6 of the first text parameter, as tested by IsBit16, turns on the transparent
            // background.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                pr_transparent = true;
            }


            // The auto-size flag is assigned last and directly, without running CheckSize.
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Paints the designer view: background or effect, then the content for the current mode,
        /// then the optional 3D frame. Any exception is caught so a failed draw leaves the field
        /// partly painted, and the frame pens are disposed in finally.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            int stat = 0, lrecl = 0;

            SolidBrush mybrush = null;
            Pen pen1 = null;
            Pen pen2 = null;
            Pen pen3 = null;
            Pen pen4 = null;

            try
            {
                Graphics gfx;
                Font langFont;
                int lang;

                // A transparent field gets Color.Transparent as its back color and skips the
                // effect background; otherwise the effect is drawn with color slots 0 and 3.
                if (pr_transparent)
                    this.BackColor = Color.Transparent;
                else
                {
                    gfx = pe.Graphics;
                    DrawEffect(ref gfx, this.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[3]);
                }

                // Date-time mode draws the format string itself, not a formatted time, so the
                // designer shows the pattern.
                if (pr_modus == Systemfeld_Modus.DateTime)
                {
                    if (pr_dateTimeFormatString != null)
                    {
                        string t = pr_dateTimeFormatString.Trim();
                        gfx = pe.Graphics;
                        lang = GlobalFile.glbProject.AktuelleSprache;
                        // The font is passed by reference and written back, so a font replaced by
                        // DrawStringWordWrapped stays in the current language's slot.
                        langFont = pr_Sprache[lang];
                        DrawStringWordWrapped(ref gfx, t, 0, 0, this.Width, this.Height, pr_Farbwahl[3], ref langFont, pr_Ausrichtung, pr_Winkel);
                        pr_Sprache[lang] = langFont;
                    }

                }
                else if(pr_modus == Systemfeld_Modus.Bildname)
                {
                    // BildNr is 1-based, e.g. picture 1 reads BildNamen[0]; 0 or a number past the
                    // list draws nothing.
                    if (this.BildNr > 0 && this.BildNr <= GlobalFile.glbProject.BildNamen.Length)
                    {
                        string t = GlobalFile.glbProject.BildNamen[this.BildNr - 1];
                        if (t != null && t != string.Empty)
                        {
                            gfx = pe.Graphics;
                            lang = GlobalFile.glbProject.AktuelleSprache;
                            langFont = pr_Sprache[lang];
                            DrawStringWordWrapped(ref gfx, t, 0, 0, this.Width, this.Height, pr_Farbwahl[3], ref langFont, pr_Ausrichtung, pr_Winkel);
                            pr_Sprache[lang] = langFont;
                        }       
                    }
                        
                }
                else if (pr_modus == Systemfeld_Modus.Analoguhr)
                {
                    try
                    {
                        // With the 3D frame the drawing area shrinks by 2 pixels on each side.
                        int paintXOffset, paintYOffset, paintWidth, paintHeight;
                        if (pr_Mode3D)
                        {
                            paintXOffset = 2;
                            paintYOffset = 2;
                            paintWidth = this.Width - 4;
                            paintHeight = this.Height - 4;
                        }
                        else
                        {
                            paintXOffset = 0;
                            paintYOffset = 0;
                            paintWidth = this.Width;
                            paintHeight = this.Height;
                        }
                    
                        // Hand lengths are fixed shares of half the drawing width, e.g. width 80
                        // without a frame gives a radius of 40, a second hand of 34, a minute hand
                        // of 27 and an hour hand of 20.
                        int haftSize = (int)Math.Round((double)paintWidth / 2.0);
                        int secondHandLength = (int)Math.Round((double)haftSize * 0.85);
                        int minuteHandLength = (int)Math.Round((double)haftSize * 0.68);
                        int hourHandLength = (int)Math.Round((double)haftSize * 0.5);

                        Pen pen = new Pen(this.ForeColor, 1);

                        int x1, y1;
                        double angle;
                        // Numerals are drawn only for fonts of at least 8 points.
                        if (pr_Sprache[GlobalFile.glbProject.AktuelleSprache].Size >= 8)
                        {
                            for (int i = 1; i <= 12; i++)
                            {
                                angle = (double)(i * Math.PI / 6);
                                // Numeral i sits at angle i * 30 degrees, pulled in by one font
                                // size and shifted left by half its text width, e.g. radius 40,
                                // font size 10, numeral 3: 30 + 40 - 5 = 65.
                                x1 = (int)Math.Round(Math.Sin(angle) * (haftSize - pr_Sprache[GlobalFile.glbProject.AktuelleSprache].Size) + haftSize - (i.ToString().Length * pr_Sprache[GlobalFile.glbProject.AktuelleSprache].Size) / 2);
                                // Cosine of the angle plus pi puts 12 at the top, e.g. numeral 3
                                // gives about 0 * 30 + 40 - 10 = 30, drawn one pixel lower plus
                                // the frame offset.
                                y1 = (int)Math.Round(Math.Cos(angle + Math.PI) * (haftSize - pr_Sprache[GlobalFile.glbProject.AktuelleSprache].Size) + haftSize - pr_Sprache[GlobalFile.glbProject.AktuelleSprache].Size);

                                // Numerals are skipped when the fore color is transparent; they
                                // are drawn in color slot 3.
                                if (this.ForeColor != Color.Transparent)
                                    pe.Graphics.DrawString(i.ToString(), pr_Sprache[GlobalFile.glbProject.AktuelleSprache], new SolidBrush(this.pr_Farbwahl[3]), (float)x1, (float)(y1 + paintYOffset + 1));
                            }
                        }

                        // The hands use these fixed values, so the drawn clock does not follow the
                        // real time; the web script reads the current time instead.
                        int iMilisecond = 25;
                        int iSecond = 0;
                        int iMinute = 14;

                        pen = new Pen(pr_Farbwahl[1], 6);
                        // Each hand runs from a short tail, a fifth of its length on the far side
                        // of the center, to its tip. Here 14 % 12 * 30 + 0 / 2 = 60 degrees, so
                        // with radius 40 and length 20 the tip is at (57, 30) and the tail at (37,
                        // 42).
                        x1 = (int)Math.Round(Math.Sin((iMinute % 12 * 30 + iSecond / 2) * Math.PI / 180 + Math.PI) * hourHandLength / 5 + haftSize);
                        y1 = (int)Math.Round(Math.Cos((iMinute % 12 * 30 + iSecond / 2) * Math.PI / 180) * hourHandLength / 5 + haftSize);
                        int x2 = (int)Math.Round(Math.Sin((iMinute % 12 * 30 + iSecond / 2) * Math.PI / 180) * hourHandLength + haftSize);
                        int y2 = (int)Math.Round(Math.Cos((iMinute % 12 * 30 + iSecond / 2) * Math.PI / 180 + Math.PI) * hourHandLength + haftSize);
                        pe.Graphics.DrawLine(pen, x1, y1, x2, y2);
                            
                        // A 4-pixel line in color slot 4; the angle is 0 * pi / 30 + 25 * pi /
                        // 1800 radians, just past 12.
                        pen = new Pen(pr_Farbwahl[4], 4);
                        x1 = (int)Math.Round(Math.Sin(iSecond * Math.PI / 30 + iMilisecond * Math.PI / 1800 + Math.PI) * minuteHandLength / 5 + haftSize);
                        y1 = (int)Math.Round(Math.Cos(iSecond * Math.PI / 30 + iMilisecond * Math.PI / 1800) * minuteHandLength / 5 + haftSize);
                        x2 = (int)Math.Round(Math.Sin(iSecond * Math.PI / 30 + iMilisecond * Math.PI / 1800) * minuteHandLength + haftSize);
                        y2 = (int)Math.Round(Math.Cos(iSecond * Math.PI / 30 + iMilisecond * Math.PI / 1800 + Math.PI) * minuteHandLength + haftSize);
                        pe.Graphics.DrawLine(pen, x1, y1, x2, y2);

                        // A 2-pixel line in color slot 2 at 25 * 6 = 150 degrees.
                        pen = new Pen(pr_Farbwahl[2], 2);
                        x1 = (int)Math.Round(Math.Sin(iMilisecond * Math.PI / 30 + Math.PI) * secondHandLength / 5 + haftSize);
                        y1 = (int)Math.Round(Math.Cos(iMilisecond * Math.PI / 30) * secondHandLength / 5 + haftSize);
                        x2 = (int)Math.Round(Math.Sin(iMilisecond * Math.PI / 30) * secondHandLength + haftSize);
                        y2 = (int)Math.Round(Math.Cos(iMilisecond * Math.PI / 30 + Math.PI) * secondHandLength + haftSize);
                        pe.Graphics.DrawLine(pen, x1, y1, x2, y2);
                        pen.Dispose();
                        pen = null;
                    }
                    catch (Exception ex)
                    {

                    }
                }
                else if (pr_modus == Systemfeld_Modus.Meldeliste)
                {
                    Pen myPen = null;
                    Image hdIMG = null;
                    try
                    {
                        // With the 3D frame the header image starts 2 pixels lower, below the top
                        // frame lines.
                        if (pr_Mode3D)
                        {
                            stat = 2;
                        }

                        // The list area is filled white regardless of the background color and
                        // effect drawn before.
                        pe.Graphics.FillRectangle(Brushes.White, 0, 0, this.Width, this.Height);

                        // Half-pixel offset with nearest-neighbor sampling stretches the header
                        // image sideways without blurring its edges; the defaults are restored
                        // right after.
                        pe.Graphics.PixelOffsetMode = PixelOffsetMode.Half;
                        pe.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor;

                        hdIMG = ValvoTra.My.Resources.Resources.LogView_TableHeader;
                        pe.Graphics.DrawImage(hdIMG, 0, stat, this.Width, hdIMG.Height);

                        pe.Graphics.PixelOffsetMode = PixelOffsetMode.Default;
                        pe.Graphics.InterpolationMode = InterpolationMode.Default;

                        myPen = new Pen(Color.FromArgb(199, 197, 178));

                        // The column separators run from y = 4 to y = 17, the height taken for the
                        // header.
                        int maxColWidth = 13;
                        // Four equal columns, but at least 50 pixels each, e.g. width 400 gives
                        // 100 and width 120 gives 50.
                        int colSpace = (int)Math.Round(Math.Max((double)this.Width / 4, 50.0));
                        int startLH = 4;
                        int maxLH = startLH + maxColWidth;

                        for (int i = 1; i <= 4; i++)
                        {
                            // A separator is drawn only when it lies more than 3 pixels inside the
                            // right edge, e.g. width 400 draws at 100, 200 and 300 but not 400.
                            int lpos = i * colSpace;
                            if (lpos < this.Width - 3)
                            {
                                pe.Graphics.DrawLine(myPen, lpos, startLH, lpos, maxLH);
                                // A white line one pixel to the right of each gray line gives the
                                // separator a grooved look.
                                pe.Graphics.DrawLine(Pens.White, lpos + 1, startLH, lpos + 1, maxLH);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        
                    }
                    finally
                    {
                        hdIMG = null;
                        if (myPen != null)
                        {
                            myPen.Dispose();
                            myPen = null;
                        }
                    }
                }
                else
                {
                    // Text display: the text is looked up by the first text number and the
                    // language, whose key is 1-based.
                    if (pr_AnzeigeAls == 0)
                    {
                        string text;
                        try
                        {
                            text = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this.get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1)]);
                        }
                        catch (Exception ex)
                        {
                            // When the lookup throws, the field's own info text is drawn instead.
                            text = this.FeldInfo;
                        }

                        gfx = pe.Graphics;
                        lang = GlobalFile.glbProject.AktuelleSprache;
                        langFont = pr_Sprache[lang];
                        DrawStringWordWrapped(ref gfx, text, 0, 0, this.Width, this.Height, pr_Farbwahl[3], ref langFont, pr_Ausrichtung, pr_Winkel);
                        pr_Sprache[lang] = langFont;
                    }
                    else if (pr_SymbolNR[0] >= 0)
                    {
                        // With the 3D frame the symbol is drawn 2 pixels in from the top and left
                        // and 4 pixels smaller.
                        int pw = this.Width;
                        int ph = this.Height;
                        if (pr_Mode3D)
                        {
                            stat = 2;
                            lrecl = 2;
                            pw -= 4;
                            ph -= 4;
                        }

                        // A field too small to hold the frame skips the symbol instead of drawing
                        // at zero or negative size.
                        if (pw > 0 && ph > 0)
                        {
                            // The cache is asked for the symbol at the current angle.
                            Image Img = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false);
                            GlobalFile.DrawImage(pe.Graphics, Img, stat, lrecl, pw, ph, false);
                            Img = null;
                        }
                    }
                }

                // The frame is drawn after the content so it stays on top.
                if (pr_Mode3D)
                {
                    // Square corners, or a rounding value that RoundingInvalid rejects, get the
                    // straight-line frame; any other value uses DrawBorder_3D.
                    if (this.RoundCorners == 0 || RoundingInvalid(RoundCorners))
                    {
                        // Symbol display gets light top and left edges and a raised look; the four
                        // text-like modes swap the pens for a sunken look.
                        if (pr_modus != Systemfeld_Modus.DateTime && pr_modus != Systemfeld_Modus.Analoguhr && pr_modus != Systemfeld_Modus.Bildname && pr_modus != Systemfeld_Modus.Meldeliste)
                        {
                            // SymbolPushErhaben
                            pen1 = new Pen(GlobalFile.BorderColorLight);
                            pen2 = new Pen(GlobalFile.BorderColorDark);
                            pen3 = new Pen(GlobalFile.BorderColorLightLight);
                            pen4 = new Pen(GlobalFile.BorderColorDarkDark);
                        }
                        else
                        {
                            // Text, Bild usw...
                            pen1 = new Pen(GlobalFile.BorderColorDark);
                            pen2 = new Pen(GlobalFile.BorderColorLight);
                            pen3 = new Pen(GlobalFile.BorderColorDarkDark);
                            pen4 = new Pen(GlobalFile.BorderColorLightLight);
                        }

                        // Two lines per edge: the outer line and the line one pixel inside it.
                        pe.Graphics.DrawLine(pen1, 0, 0, 0, this.Height);
                        pe.Graphics.DrawLine(pen3, 1, 0, 1, this.Height - 1);
                        pe.Graphics.DrawLine(pen1, 0, 0, this.Width, 0);
                        pe.Graphics.DrawLine(pen3, 1, 1, this.Width, 1);
                        pe.Graphics.DrawLine(pen2, this.Width - 2, 1, this.Width - 2, this.Height);
                        pe.Graphics.DrawLine(pen4, this.Width - 1, 0, this.Width - 1, this.Height);
                        pe.Graphics.DrawLine(pen2, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                        pe.Graphics.DrawLine(pen4, 0, this.Height - 1, this.Width, this.Height - 1);
                    }
                    else
                    {
                        // The rounded frame uses wider pens, passed in opposite orders for the
                        // raised and the sunken look.
                        pen1 = new Pen(GlobalFile.BorderColorDark, 3.0f);
                        pen2 = new Pen(GlobalFile.BorderColorLight, 3.0f);
                        pen3 = new Pen(GlobalFile.BorderColorDarkDark, 2.0f);
                        pen4 = new Pen(GlobalFile.BorderColorLightLight, 2.0f);

                        if (pr_modus != Systemfeld_Modus.DateTime && pr_modus != Systemfeld_Modus.Analoguhr && pr_modus != Systemfeld_Modus.Bildname && pr_modus != Systemfeld_Modus.Meldeliste)
                        {
                            // SymbolPushErhaben
                            DrawBorder_3D(pe.Graphics, RoundCorners, pen4, pen3, pen2, pen1, this.Width, this.Height);
                        }
                        else
                        {
                            // Text, Bild usw...
                            DrawBorder_3D(pe.Graphics, RoundCorners, pen1, pen2, pen3, pen4, this.Width, this.Height);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                // The brush and pens are disposed here so an exception during painting still frees
                // them.
                if (mybrush != null)
                {
                    mybrush.Dispose();
                    mybrush = null;
                }
                if (pen1 != null)
                {
                    pen1.Dispose();
                    pen1 = null;
                }
                if (pen2 != null)
                {
                    pen2.Dispose();
                    pen2 = null;
                }
                if (pen3 != null)
                {
                    pen3.Dispose();
                    pen3 = null;
                }
                if (pen4 != null)
                {
                    pen4.Dispose();
                    pen4 = null;
                }
            }

            // The base paint runs after this drawing.
            base.OnPaint(pe);
        }

        /// <summary>
        /// Text for this field type in the current UI language.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_systemfeld");
        }

        /// <summary>
        /// Returns the source of the JavaScript constructor systemfeld that GetHTML instantiates
        /// for each date-time, picture-name and clock field. Its mode checks against 0, 8 and 9
        /// must match the integer values of Systemfeld_Modus that GetHTML writes.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // The defaults below are overwritten by the assignments GetHTML emits after
                // construction.
                sb.AppendLine("var systemfeld = function(canvas){");
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                sb.AppendLine("   this.mode = 0;");
                sb.AppendLine("   this.ausrichtung = 0;");
                sb.AppendLine("   this.winkel = 0;");
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.effekt = 'none';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.bg_color = '#FFFFFF';");
                sb.AppendLine("   this.fg_color = '#000000';");
                sb.AppendLine("   this.clockFaceColor = '#000000';");
                sb.AppendLine("   this.secondHandColor = '#000000';");
                sb.AppendLine("   this.minuteHandColor = '#000000';");
                sb.AppendLine("   this.hourHandColor = '#000000';");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.berechtigung = 0;");
                sb.AppendLine("   this.fieldIndex = 0;");
                sb.AppendLine("   this.formatString = '';");
                sb.AppendLine("   this.anzeige = '';");
                sb.AppendLine("   this.fontSize = 10;");
                sb.AppendLine();
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();
                sb.AppendLine("   this.draw = function(){");
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();
                // When a status address with bits is set, status bit value 4 leaves the canvas
                // cleared and draws nothing else.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                // The background is filled, or drawn with an effect, only when the field is not
                // transparent.
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           if (this.effekt == 'none'){");
                sb.AppendLine("               context.fillStyle = this.bg_color;");
                sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();
                // Mode 0 formats the current time with moment and the web format string, mode 8
                // shows the page variable picName, and other modes show no text.
                sb.AppendLine("       if (this.mode == 0)");
                sb.AppendLine("           this.anzeige = moment().format(this.formatString);");
                sb.AppendLine("       else if (this.mode == 8)");
                sb.AppendLine("           this.anzeige = picName;");
                sb.AppendLine("       else");
                sb.AppendLine("           this.anzeige = '';");
                sb.AppendLine();
                sb.AppendLine("       if (this.anzeige != null && this.anzeige.length > 0){");
                sb.AppendLine("           context.fillStyle = this.fg_color;");
                sb.AppendLine("           context.font = this.font;");
                sb.AppendLine("           context.textBaseline = 'middle';");
                sb.AppendLine();
                sb.AppendLine("           var w = canv.width;");
                sb.AppendLine("           var h = canv.height;");
                sb.AppendLine();
                // Rotation codes 1 and 3 turn the canvas 90 degrees either way and swap the width
                // and height used for the text; 2 turns it upside down.
                sb.AppendLine("           switch (this.winkel){");
                sb.AppendLine("                   case 1:");
                sb.AppendLine("                           context.save();");
                sb.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                           context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                           w = canv.height;");
                sb.AppendLine("                           h = canv.width;");
                sb.AppendLine("                           context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                           break;");
                sb.AppendLine("                   case 2:");
                sb.AppendLine("                           context.save();");
                sb.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                           context.rotate(-Math.PI);");
                sb.AppendLine("                           context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                           break;");
                sb.AppendLine("                   case 3:");
                sb.AppendLine("                           context.save();");
                sb.AppendLine("                           context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                           context.rotate(0.5 * Math.PI);");
                sb.AppendLine("                           w = canv.height;");
                sb.AppendLine("                           h = canv.width;");
                sb.AppendLine("                           context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                           break;");
                sb.AppendLine("           }");
                sb.AppendLine();
                // Alignment 1 centers, 2 right-aligns with a 2-pixel margin and anything else
                // left-aligns with a 2-pixel margin; all are centered vertically.
                sb.AppendLine("           switch (this.ausrichtung){");
                sb.AppendLine("                   case 1:");
                sb.AppendLine("                           context.textAlign = 'center';");
                sb.AppendLine("                           wordWrap(context, this.anzeige, w / 2, h / 2, w, getTextHeight(this.anzeige, this.font));");
                sb.AppendLine("                           break;");
                sb.AppendLine("                   case 2:");
                sb.AppendLine("                           context.textAlign = 'right';");
                sb.AppendLine("                           wordWrap(context, this.anzeige, w - 2, h / 2, w, getTextHeight(this.anzeige, this.font));");
                sb.AppendLine("                           break;");
                sb.AppendLine("                   default:");
                sb.AppendLine("                           context.textAlign = 'left';");
                sb.AppendLine("                           wordWrap(context, this.anzeige, 2, h / 2, w, getTextHeight(this.anzeige, this.font));");
                sb.AppendLine("                           break;");
                sb.AppendLine("           }");
                sb.AppendLine();
                // Only the rotation cases saved the context, so restore runs only for a rotation
                // code above 0.
                sb.AppendLine("           if (this.winkel > 0)");
                sb.AppendLine("                   context.restore();");
                sb.AppendLine();
                // Mode 9 draws the analog clock with the same geometry as OnPaint, but from the
                // current hour, minute and second.
                sb.AppendLine("       }else if (this.mode == 9){");
                sb.AppendLine("           var haftSize = (this.border3D == 'true') ? (canv.width - 4) / 2 : canv.width / 2;");
                sb.AppendLine("           var secondHandLength = Math.round(haftSize * 0.85);");
                sb.AppendLine("           var minuteHandLength = Math.round(haftSize * 0.68);");
                sb.AppendLine("           var hourHandLength = Math.round(haftSize * 0.5);");
                sb.AppendLine("           var now;");
                sb.AppendLine("           var iSecond;");
                sb.AppendLine("           var iMinute;");
                sb.AppendLine("           var iHour;");
                sb.AppendLine("           var x1;");
                sb.AppendLine("           var y1;");
                sb.AppendLine("           var x2;");
                sb.AppendLine("           var y2;");
                sb.AppendLine("           var angle;");
                sb.AppendLine("           var ftSize;");
                sb.AppendLine("           var txt;");
                sb.AppendLine();
                sb.AppendLine("           context.font = this.font;");
                sb.AppendLine("           context.textAlign = 'left';");
                sb.AppendLine("           context.textBaseline = 'top';");
                sb.AppendLine("           context.fillStyle = this.clockFaceColor;");
                sb.AppendLine();
                // ftSize comes from the fontSize value set by GetHTML, not from measured text
                // height.
                sb.AppendLine("           for (var i = 1; i <= 12; i++){");
                sb.AppendLine("               txt = '' + i;");
                sb.AppendLine("               ftSize = this.fontSize; //getTextHeight(txt, this.font);");
                sb.AppendLine("               angle = i * Math.PI / 6;");
                sb.AppendLine("               x1 = Math.sin(angle) * (haftSize - ftSize) + haftSize - (txt.length * ftSize) / 2;");
                sb.AppendLine("               y1 = Math.cos(angle + Math.PI) * (haftSize - ftSize) + haftSize - ftSize;");
                sb.AppendLine("               context.fillText(txt, x1, y1 + ((this.border3D == 'true') ? 2 : 0) + 1);");
                sb.AppendLine("           }");
                sb.AppendLine();
                // The time is read once per draw, so all three hands show the same instant.
                sb.AppendLine("           now = new Date;");
                sb.AppendLine("           now.setTime(Date.now());");
                sb.AppendLine("           iSecond = now.getSeconds();");
                sb.AppendLine("           iMinute = now.getMinutes();");
                sb.AppendLine("           iHour = now.getHours();");
                sb.AppendLine();
                sb.AppendLine("           context.strokeStyle = this.hourHandColor;");
                sb.AppendLine("           context.lineWidth = 6;");
                // Hour hand angle is hour % 12 * 30 plus half a degree per minute, e.g. 3:30 gives
                // 105 degrees.
                sb.AppendLine("           x1 = Math.sin(((iHour % 12) * 30 + iMinute / 2) * Math.PI / 180 + Math.PI) * hourHandLength / 5 + haftSize;");
                sb.AppendLine("           y1 = Math.cos(((iHour % 12) * 30 + iMinute / 2) * Math.PI / 180) * hourHandLength / 5 + haftSize;");
                sb.AppendLine("           x2 = Math.sin(((iHour % 12) * 30 + iMinute / 2) * Math.PI / 180) * hourHandLength + haftSize;");
                sb.AppendLine("           y2 = Math.cos(((iHour % 12) * 30 + iMinute / 2) * Math.PI / 180 + Math.PI) * hourHandLength + haftSize;");
                sb.AppendLine("           context.beginPath();");
                sb.AppendLine("           context.moveTo(x1, y1);");
                sb.AppendLine("           context.lineTo(x2, y2);");
                sb.AppendLine("           context.closePath();");
                sb.AppendLine("           context.stroke();");
                sb.AppendLine();
                sb.AppendLine("           context.strokeStyle = this.minuteHandColor;");
                sb.AppendLine("           context.lineWidth = 4;");
                // The minute hand advances 6 degrees per minute plus a little per second.
                sb.AppendLine("           x1 = Math.sin(iMinute * Math.PI / 30 + iSecond * Math.PI / 1800 + Math.PI) * minuteHandLength / 5 + haftSize;");
                sb.AppendLine("           y1 = Math.cos(iMinute * Math.PI / 30 + iSecond * Math.PI / 1800) * minuteHandLength / 5 + haftSize;");
                sb.AppendLine("           x2 = Math.sin(iMinute * Math.PI / 30 + iSecond * Math.PI / 1800) * minuteHandLength + haftSize;");
                sb.AppendLine("           y2 = Math.cos(iMinute * Math.PI / 30 + iSecond * Math.PI / 1800 + Math.PI) * minuteHandLength + haftSize;");
                sb.AppendLine("           context.beginPath();");
                sb.AppendLine("           context.moveTo(x1, y1);");
                sb.AppendLine("           context.lineTo(x2, y2);");
                sb.AppendLine("           context.closePath();");
                sb.AppendLine("           context.stroke();");
                sb.AppendLine();
                sb.AppendLine("           context.strokeStyle = this.secondHandColor;");
                sb.AppendLine("           context.lineWidth = 2;");
                // The second hand turns 6 degrees per second.
                sb.AppendLine("           x1 = Math.sin(iSecond * Math.PI / 30 + Math.PI) * secondHandLength / 5 + haftSize;");
                sb.AppendLine("           y1 = Math.cos(iSecond * Math.PI / 30) * secondHandLength / 5 + haftSize;");
                sb.AppendLine("           x2 = Math.sin(iSecond * Math.PI / 30) * secondHandLength + haftSize;");
                sb.AppendLine("           y2 = Math.cos(iSecond * Math.PI / 30 + Math.PI) * secondHandLength + haftSize;");
                sb.AppendLine("           context.beginPath();");
                sb.AppendLine("           context.moveTo(x1, y1);");
                sb.AppendLine("           context.lineTo(x2, y2);");
                sb.AppendLine("           context.closePath();");
                sb.AppendLine("           context.stroke();");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           drawBorder(context, 'false', canv.width, canv.height);");
                // Status bit value 8 or 16 lays a semi-transparent black layer over the drawn
                // field.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // In modes 0 and 9 it redraws only when the formatted time text changes, so the
                // clock is redrawn as often as its format string output changes; other modes
                // redraw on every call.
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       if (this.mode == 0 || this.mode == 9){");
                sb.AppendLine("           var newTime = moment().format(this.formatString);");
                sb.AppendLine("           if (newTime != this.anzeige){");
                sb.AppendLine("               this.anzeige = newTime;");
                sb.AppendLine("               this.draw();");
                sb.AppendLine("           }");
                sb.AppendLine("       }else{");
                sb.AppendLine("           this.draw();");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // These are empty, so the field reacts to no process-value setup or updates in the
                // page.
                sb.AppendLine("   this.initPV = function(fieldIndex){}");
                sb.AppendLine("   this.UpdatePV = function(pvString){}");
                sb.AppendLine("   this.setPV = function(val){}");
                sb.AppendLine("}");
            }
            catch(Exception ex)
            {

            }

            // If building the text throws, sb may still be null here.
            return sb.ToString();
        }

        /// <summary>
        /// Writes the HTML and script for one field at its offset position. Date-time, picture-name
        /// and clock fields get a canvas with a systemfeld object; the alarm list gets an iframe;
        /// any other mode returns an empty string, and any exception also returns an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder sb = null;
            string fontDescr = string.Empty;
            int fontSize = 10;

            try
            {
                sb = new StringBuilder();

                fontDescr = string.Empty;

                // The web language is 1-based and is clamped into the font list, e.g. language 5
                // with three fonts picks index 2 and language 0 picks index 0.
                Font font = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
                if (font.Bold)
                {
                    fontDescr += "Bold ";
                }

                if (font.Italic)
                {
                    fontDescr += "Italic ";
                }

                // Builds a canvas font text such as "Bold 10pt Arial"; the invariant culture keeps
                // a decimal point, e.g. 9.75pt rather than 9,75pt.
                fontDescr += font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";
                fontDescr += font.Name;
                // A rounded point size for the clock numerals, which the script uses as a pixel
                // offset.
                fontSize = (int)Math.Round(font.Size);

                font = null;

                switch (pr_modus)
                {
                    case Systemfeld_Modus.DateTime:
                    case Systemfeld_Modus.Bildname:
                    case Systemfeld_Modus.Analoguhr:
                        sb.AppendLine(getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, false));
                        sb.AppendLine("<script>");
                        sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
                        sb.AppendLine("           var canvas = document.createElement('canvas');");
                        sb.AppendLine("           canvas.width = " + this.Width + ";");
                        sb.AppendLine("           canvas.height = " + this.Height + ";");
                        sb.AppendLine("           div.appendChild(canvas);");
                        sb.AppendLine();
                        sb.AppendLine("           fieldList[" + fieldIndex + "] = new systemfeld(canvas);");
                        // Booleans are written as lower-case strings in quotes because the script
                        // compares them with 'true' and 'false'.
                        sb.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + Effect.ToString().ToLower() + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].ausrichtung = " + pr_Ausrichtung + ";");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + pr_Winkel + ";");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].font = '" + fontDescr + "';");
                        // The enum's integer value is written; the script checks 0, 8 and 9.
                        sb.AppendLine("           fieldList[" + fieldIndex + "].mode = " + (int)pr_modus + ";");

                        // The web format string wins; the desktop format is the fallback when it
                        // is empty.
                        if (pr_dateTimeFormatStringWeb != null && pr_dateTimeFormatStringWeb != string.Empty)
                        {
                            sb.AppendLine("           fieldList[" + fieldIndex + "].formatString = '" + pr_dateTimeFormatStringWeb + "';");
                        }
                        else
                        {
                            sb.AppendLine("           fieldList[" + fieldIndex + "].formatString = '" + pr_dateTimeFormatString + "';");
                        }

                        // Same color slots as OnPaint: 0 background, 3 text and clock face, 2
                        // second, 4 minute, 1 hour hand.
                        sb.AppendLine("           fieldList[" + fieldIndex + "].bg_color = '" + ColorTranslator.ToHtml(pr_Farbwahl[0]) + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].fg_color = '" + ColorTranslator.ToHtml(pr_Farbwahl[3]) + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].clockFaceColor = '" + ColorTranslator.ToHtml(pr_Farbwahl[3]) + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].secondHandColor = '" + ColorTranslator.ToHtml(pr_Farbwahl[2]) + "';"); 
                        sb.AppendLine("           fieldList[" + fieldIndex + "].minuteHandColor = '" + ColorTranslator.ToHtml(pr_Farbwahl[4]) + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].hourHandColor = '" + ColorTranslator.ToHtml(pr_Farbwahl[1]) + "';");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].fontSize = " + fontSize + ";");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + fieldIndex + ";");

                        // The status address is exported only when it has bits; it then drives the
                        // hide and darken checks in draw.
                        if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                        {
                            // With the picture offset in use, the three offsets passed to GetHTML
                            // go into the exported address.
                            if (this.StatusAdresse.BildOffset_Verwenden)
                            {
                                sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                            }
                            else
                            {
                                sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                            }

                            sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                            sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                        }

                        // The permission level is exported only when the project uses password
                        // management; otherwise the script default of 0 stays.
                        if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                        {
                            sb.AppendLine("           fieldList[" + fieldIndex + "].berechtigung = " + pr_Passwort + ";");
                        }

                        // Date-time and clock fields are added to the page-level sysFieldList
                        // array, and its counter is raised by one.
                        if (pr_modus == Systemfeld_Modus.DateTime || pr_modus == Systemfeld_Modus.Analoguhr)
                        {
                            sb.AppendLine("           sysFieldList[sysFieldCount] = " + fieldIndex + ";");
                            sb.AppendLine("           sysFieldCount += 1;");
                        }
                        else if (pr_modus == Systemfeld_Modus.Bildname)
                        {
                            // The picture-name field takes its text from the page variable
                            // picName.
                            sb.AppendLine("           fieldList[" + fieldIndex + "].anzeige = picName;");
                        }

                        // Draws once right after setup.
                        sb.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
                        sb.AppendLine("</script>");
                        break;
                    // The alarm list is exported as a positioned div holding an iframe of
                    // alarms_table.html instead of a canvas.
                    case Systemfeld_Modus.Meldeliste:
                        string header = "<div id=\"Feld_" + fieldIndex + "\" style=\"position:absolute;left:" + (this.Left + xOffset) + "px;top:" + (this.Top + yOffset) + "px;width:" + this.Width + "px;height:" + this.Height + "px;";

                        header += "\"";

                        // With info texts enabled, the tooltip is looked up by InfoText and the
                        // web language; a non-empty one is HTML-encoded into the title attribute.
                        if (GlobalFile.glbProject.useInfoText != 0)
                        {
                            String tooltip = "";
                            TextKey key = new TextKey(InfoText, GlobalFile.glbProject.webRemoteSettings.language);
                            tooltip = Conversions.ToString(GlobalFile.glbProject.InfoTextList[key]);
                            if (tooltip != null && tooltip.Length > 0)
                            {
                                header += " title=\"" + System.Net.WebUtility.HtmlEncode(tooltip) + "\"";
                                tooltip = null;
                            }
                        }

                        header += ">";
                        sb.AppendLine(header);
                        sb.AppendLine("       <iframe frameBorder=\"0\" src=\"alarms_table.html\" width=\"100%\" height=\"100%\"></iframe>");
                        sb.AppendLine("</div>");

                        sb.AppendLine("<script>");
                        // A mediafeld with no canvas fills this slot in the page's fieldList.
                        sb.AppendLine("   fieldList[" + fieldIndex + "] = new mediafeld(null);");
                        sb.AppendLine("</script>");
                        break;
                }
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
            finally
            {
                fontDescr = null;
            }

            // sb is null only if the builder was never created; an empty string is returned then.
            if (sb != null)
            {
                return sb.ToString();
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Copies the look of another Systemfeld onto this one. With existingField true it leaves
        /// size, display mode, angle, symbols and text numbers as they are; a null or other field
        /// type does nothing, and errors go to the error log.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Systemfeld)
                {
                    Systemfeld src = ((Systemfeld)tmp);

                    // Size, display mode, angle, symbol and text numbers are copied only for a new
                    // field, so applying a template to a placed field keeps its layout and
                    // content.
                    if (!existingField)
                    {
                        this.Width = src.Width;
                        this.Height = src.Height;
                        pr_AnzeigeAls = src.AnzeigeAls;
                        pr_Winkel = src.Winkel;

                        // Only four slots are copied, so text number 4 keeps its own value; each
                        // symbol path is rebuilt from the copied number.
                        for (int i = 0; i <= pr_SymbolNR.Length - 1; i++)
                        {
                            pr_SymbolNR[i] = src[i];
                            pr_TextNr[i] = src.get_TextNr(i);
                            int hallo = this[i] / 100;
                            int gf = this[i] % 100;
                            this.set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + hallo, 2) + "\\" + Strings.Right("00" + gf, 2));
                        }
                    }

                    // These fields are set directly, so no CheckSize or change flag is triggered
                    // for them.
                    pr_Mode3D = src.Mode3D;
                    pr_transparent = src.Transparent;
                    RoundCorners = src.RoundCorners;
                    Effect = src.Effect;
                    pr_dateTimeFormatString = src.DateTimeFormatString;
                    pr_dateTimeFormatStringWeb = src.DateTimeFormatStringWeb;
                    pr_FeldGruppierungWriteMode = src.FeldGruppierungWriteMode;

                    // A new list is built so the two fields do not share one color list; the
                    // template must have at least six colors.
                    pr_Farbwahl = new List<Color>();
                    for (int c = 0; c <= 5; c++)
                    {
                        pr_Farbwahl.Add(src.Farbwahl[c]);
                    }
                    this.BackColor = Farbwahl[0];

                    // A new list is built, but the Font objects themselves are the same instances
                    // as in the template.
                    pr_Sprache = new List<Font>();
                    for (int j = 0; j <= src.Sprache.Count - 1; j++)
                    {
                        pr_Sprache.Add(src.Sprache[j]);
                    }
                    // Languages the template has no font for get the font from RemoteZusatz or a
                    // 10-point generic sans-serif font, so the list covers every project language.
                    if (GlobalFile.glbProject.LanguageCount > src.Sprache.Count)
                    {
                        for (int j = src.Sprache.Count; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[j] != null && GlobalFile.glbProject.RemoteZusatz[j] != string.Empty)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[j]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                            }
                        }
                    }

                    src = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Keeps the analog clock square by setting the height to the width; any exception is
        /// swallowed.
        /// </summary>
        private void Systemfeld_Resize(object sender, EventArgs e)
        {
            try
            {
                if (pr_modus == Systemfeld_Modus.Analoguhr)
                {
                    // The height change raises Resize again, but the second pass finds equal sides
                    // and stops.
                    if (this.Width != this.Height)
                        this.Height = this.Width;
                }
            }
            catch (Exception ex)
            {

            }
        }
    }
}
