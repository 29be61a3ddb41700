/*
 * Implements an editor field that shows either a text or a symbol chosen from eight slots, and
 * that works as a button opening another picture on the generated web page. Its property setters
 * serve a property grid, and most of them call GlobalFile.SetChangeFlag to mark the project as
 * modified. CheckSize and OnPaint size and draw the control from the same symbol cache. A field
 * gets its settings from a template through setViewSettings, or from a cOldFeldDaten record in the
 * third constructor. For web export, GetHTMLDefinition emits the shared menuschalter script class,
 * and GetHTML emits per-field script that creates an instance, copies this object's settings into
 * it and calls refresh.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    /// <summary>
    /// A Feld subclass whose eight slots hold either text numbers (pr_TextNr) or symbol numbers
    /// (pr_SymbolNR). AnzeigeAls decides which set is used: 0 means text, and any positive value
    /// means symbols.
    /// </summary>
    public class Feld_MenüSchalter : Feld
    {

        /// <summary>
        /// Main process address. The Adresse setter replaces it only with addresses that pass
        /// validation, and several getters fall back to defaults while it is null.
        /// </summary>
        private PVADR pr_Adresse;
        private int pr_Passwort;
        private bool pr_Mode3D;
        private int pr_AnzeigeAls;
        private string pr_Bildaufruf;
        private string pr_Funktionstaste;
        private int pr_Winkel;
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Holds sixteen colors once loaded. Entries 0 to 7 are exported as the web background
        /// colors and entries 8 to 15 as the foreground colors of the eight display slots. OnPaint
        /// uses entries 0, 2 and 8.
        /// </summary>
        private System.Collections.Generic.List<System.Drawing.Color> pr_Farbwahl;

        /// <summary>
        /// One symbol number per display slot. A number splits into a folder (value / 100) and a
        /// file (value % 100). A negative number in slot 0 suppresses drawing and auto sizing, and
        /// a negative number in any slot suppresses its web export.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Cache names derived from pr_SymbolNR, rebuilt by the record constructor and by
        /// setViewSettings. The SymbolNr indexer does not update them, so changing a number alone
        /// leaves CheckSize and OnPaint using the previous name.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        /// <summary>
        /// Bit mask over the eight slots: in the web script, bit n makes the field blink while slot
        /// n is shown. For example, 5 (bits 0 and 2) blinks for slots 0 and 2.
        /// </summary>
        private byte pr_Blinken;

        /// <summary>
        /// Eight text numbers, combined with a language number to look up entries in the project's
        /// FieldTextList.
        /// </summary>
        private int[] pr_TextNr;

        /// <summary>
        /// Read-only entry whose getter always returns the fixed text "...", so the grid shows a
        /// placeholder. Editing happens in the ViewEditor attached through the Editor attribute.
        /// </summary>
        [DisplayName("*Dars")]
        [PropertyOrder(11)]
        [customCategory("*Darstellung")]
        [customDescription("*Darstellung_desc")]
        [Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        public string Darstellung
        {
            get { return "..."; }
        }

        /// <summary>
        /// Only a real change stores the value and sets the change flag. When the value is true,
        /// OnPaint skips the background effect and the web script skips filling the canvas.
        /// </summary>
        [DisplayName("*BackgrndTransparent")]
        [PropertyOrder(99)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*BackgrndTransparent_desc")]
        public bool Transparent
        {
            get
            {
                return this.pr_transparent;
            }
            set
            {
                if ((value != this.pr_transparent))
                {
                    this.pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// The setter silently ignores an address that fails isValid under main-address
        /// restrictions. An accepted address takes over the array index of the previous one, so
        /// replacing the address keeps the current Hauptadresse_ArrayIndex.
        /// </summary>
        [DisplayName("*Adresse")]
        [PropertyOrder(7)]
        [customCategory("*AdressInfo")]
        [customDescription("*Adresse_desc")]
        public PVADR Adresse
        {
            get
            {
                return this.pr_Adresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null) 
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    this.pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only view of the address's getInfo text, or an empty string when there is no
        /// address. The converter and editor attributes supply the grid interaction.
        /// </summary>
        [DisplayName("*GlbName")]
        [PropertyOrder(8)]
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(PVNameConverter))]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customDescription("*AdressInfo_desc")]
        public string AdressInfo
        {
            get
            {
                if (this.pr_Adresse != null)
                {
                    return this.pr_Adresse.getInfo;
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Hides the base member. The getter reads the base indexer slot 0, and the setter writes
        /// the flag both there and on the current address. GetHTML reads only the address's copy to
        /// decide whether picture offsets go into the exported address string.
        /// </summary>
        [DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(9)]
        [customCategory("*AdressInfo")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public new bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                return base[0];
            }
            set
            {
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                this.pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Reads 0 when no address exists. A write passes both the address field and the value by
        /// reference to the base SetArrayGrenzen, which may adjust either of them.
        /// </summary>
        [DisplayName("*ArrayItem")]
        [PropertyOrder(10)]
        [customCategory("*AdressInfo")]
        [customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (this.pr_Adresse != null)
                {
                    return this.pr_Adresse.ArrayIndex;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                SetArrayGrenzen(ref this.pr_Adresse, ref value);
            }
        }

        /// <summary>
        /// Without an address, the getter reports false and the setter drops the value without
        /// setting the change flag. GetHTML exports the address's flag as usePictureArrayOffset.
        /// </summary>
        [DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(11)]
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        public new bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (this.pr_Adresse != null)
                {
                    return this.pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                if (this.pr_Adresse != null)
                {
                    this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Stored unchanged. GetHTML exports it as the script's berechtigung only when project
        /// password management is on; otherwise berechtigung stays 0 and a web click navigates
        /// without an authorization request.
        /// </summary>
        [DisplayName("*Passwort")]
        [PropertyOrder(9)]
        [customDescription("*Berechtigung_desc")]
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(PasswortConverter))]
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
        /// Calls CheckSize because the 3D frame adds 4 pixels to the width and height of an
        /// auto-sized symbol field. OnPaint then insets the content by 2 pixels on every side.
        /// </summary>
        [DisplayName("*3DRahmen")]
        [PropertyOrder(10)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*3DRahmen_desc")]
        public bool Mode3D
        {
            get
            {
                return this.pr_Mode3D;
            }
            set
            {
                this.pr_Mode3D = value;
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }


        /// <summary>
        /// 0 selects text display. A positive value selects symbol display and calls CheckSize, so
        /// an auto-sized field takes on the symbol's size. Records converted by the cOldFeldDaten
        /// constructor give only 0 or 128 here.
        /// </summary>
        [DisplayName("*AnzeigeAls")]
        [PropertyOrder(6)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(AnzeigeConverter))]
        [customDescription("*AnzeigeAls_desc")]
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
                    CheckSize();
                }
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Call target as text. GetHTML accepts an optional "bib" prefix followed by a non-negative
        /// number and turns the number into a bild_NNN.html link.
        /// </summary>
        [DisplayName("*Bildaufruf")]
        [PropertyOrder(12)]
        [customCategory("*Verhalten")]
        [Editor(typeof(BildAufrufSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(BildaufrufConverter))]
        [customDescription("*Bildaufruf_desc")]
        public string Bildaufruf
        {
            get
            {
                return this.pr_Bildaufruf;
            }
            set
            {
                this.pr_Bildaufruf = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Clamped to 0..255, so 300 is stored as 255 and -5 as 0. Only a positive value adds a
        /// groffset entry in GetPvOffsetString.
        /// </summary>
        [DisplayName("*Offset_GR")]
        [PropertyOrder(13)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_GR_desc")]
        public new int Offset_GR
        {
            get
            {
                return this.pr_Offset_GR;
            }
            set
            {
                if (value < 0)
                    value = 0;
                if (value > 255)
                    value = 255;
                this.pr_Offset_GR = value;
            }
        }

        /// <summary>
        /// Uses the same 0..255 clamp as Offset_GR. Only a positive value adds a pvoffset entry in
        /// GetPvOffsetString.
        /// </summary>
        [DisplayName("*Offset_PV")]
        [PropertyOrder(14)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_PV_desc")]
        public new int Offset_PV
        {
            get
            {
                return this.pr_Offset_PV;
            }
            set
            {
                if (value < 0)
                    value = 0;
                if (value > 255)
                    value = 255;
                this.pr_Offset_PV = value;
            }
        }

        /// <summary>
        /// Only negative values are raised to 0; there is no upper limit. A positive value adds an
        /// ayoffset entry in GetPvOffsetString.
        /// </summary>
        [DisplayName("*Offset_Array")]
        [PropertyOrder(15)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_Array_desc")]
        public new int Offset_Array
        {
            get
            {
                return this.pr_Offset_Array;
            }
            set
            {
                if (value < 0)
                    value = 0;
                this.pr_Offset_Array = value;
            }
        }

        /// <summary>
        /// The record constructor fills this from the first ';'-separated part of the record's
        /// Formel text.
        /// </summary>
        [DisplayName("*Offset_Station")]
        [PropertyOrder(16)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_Station_desc")]
        public new string Offset_Station
        {
            get
            {
                return this.pr_Offset_Station;
            }
            set
            {
                this.pr_Offset_Station = value;
            }
        }

        /// <summary>
        /// The record constructor fills this from the second ';'-separated part of Formel, when
        /// that part exists.
        /// </summary>
        [DisplayName("*Offset_Datenbereich")]
        [PropertyOrder(17)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_Datenbereich_desc")]
        public new string Offset_Datenbereich
        {
            get
            {
                return this.pr_Offset_Datenbereich;
            }
            set
            {
                this.pr_Offset_Datenbereich = value;
            }
        }

        /// <summary>
        /// The record constructor fills this from the third ';'-separated part of Formel, when that
        /// part exists.
        /// </summary>
        [DisplayName("*Offset_Offset")]
        [PropertyOrder(18)]
        [customCategory("*BildOffset")]
        [customDescription("*Offset_Offset_desc")]
        public new string Offset_Offset
        {
            get
            {
                return this.pr_Offset_Offset;
            }
            set
            {
                this.pr_Offset_Offset = value;
            }
        }

        /// <summary>
        /// Held as text. The parameterless constructor starts it at "ohne".
        /// </summary>
        [DisplayName("*Funktionstaste")]
        [PropertyOrder(19)]
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(ShortCutConverter))]
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
        [customDescription("*Funktionstaste_desc")]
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
        /// Passed to the symbol cache when drawing and sizing, and to DrawStringWordWrapped for
        /// text. In web export, the values 1, 2 and 3 select the _90, _180 and _270 symbol files
        /// and the matching canvas rotation for text.
        /// </summary>
        [DisplayName("*Rotation")]
        [PropertyOrder(17)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(RotationConverter))]
        [customDescription("*Rotation_desc")]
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
        /// Alignment code. The web script centres text for 1, right-aligns it for 2 and left-aligns
        /// it for any other value. The parameterless constructor starts it at 1.
        /// </summary>
        [DisplayName("*TextOrder")]
        [PropertyOrder(7)]
        [Browsable(true)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(AusrichtungConverter))]
        [customDescription("*Ausrichtung_desc")]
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
        /// Switching on resizes only when the value actually changes and the field shows a valid
        /// symbol in slot 0. Switching off stores false and keeps the current size. The change flag
        /// is set in every case, even when nothing changed.
        /// </summary>
        [DisplayName("*Auto_Size")]
        [PropertyOrder(8)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Auto_Size_desc")]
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
                    if ((value != this.pr_Autosize))
                    {
                        this.pr_Autosize = value;
                        if (this.AnzeigeAls > 0 && this.pr_SymbolNR[0] >= 0)
                        {
                            CheckSize();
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
        /// Registered by every constructor, so a resize by the user is undone whenever auto sizing
        /// applies.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Sizes the control to the slot 0 symbol as fetched from the cache for the current Winkel,
        /// plus 4 pixels per dimension for the 3D frame; a 32x24 symbol becomes 36x28. Forceflag
        /// applies this even when Auto_Size is off. In text mode the size is never changed.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (this.Auto_Size || Forceflag)
            {
                if (this.AnzeigeAls > 0 && this.pr_SymbolNR[0] >= 0)
                {
                    // Uses the same name and angle as OnPaint so the measured size matches the
                    // drawn image. The final argument is true here and false in OnPaint.
                    System.Drawing.Image mystring = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);

                    int neueHoehe = mystring.Height;
                    int neueBreite = mystring.Width;
                    mystring = null;

                    if (this.pr_Mode3D)
                    {
                        neueHoehe = checked(neueHoehe + 4);
                        neueBreite = checked(neueBreite + 4);
                    }
                    // Setting Width and Height raises SizeChanged, which calls CheckSize again.
                    // That nested call finds the sizes already equal and stops at this test, which
                    // ends the recursion.
                    if (this.Width != neueBreite || this.Height != neueHoehe)
                    {
                        this.Width = neueBreite;
                        this.Height = neueHoehe;
                        this.Invalidate();
                        // When a picture is open, its selection markers are moved to the field's
                        // new bounds.
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Hidden from the grid. Replacing the whole list marks the project changed; editing
        /// entries inside the list does not.
        /// </summary>
        [Browsable(false)]
        public System.Collections.Generic.List<System.Drawing.Color> Farbwahl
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
        /// One font per project language. OnPaint indexes it with the current language, and GetHTML
        /// with the web language minus one, limited to the list's range.
        /// </summary>
        [Browsable(false)]
        public System.Collections.Generic.List<System.Drawing.Font> Sprache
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
        /// Exposed to other code as SymbolNr. Setting a slot resets pr_lastWinkel to 0 and marks
        /// the project changed, but does not rebuild pr_SymbolName.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public new int this[int index]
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

        /// <summary>
        /// Returns the cache name built from the symbol number. An index outside 0..7 throws
        /// IndexOutOfRangeException.
        /// </summary>
        [Browsable(false)]
        public new string get_SymbolName(int index)
        {
            return this.pr_SymbolName[index];
        }

        public new void set_SymbolName(int index, string value)
        {
            this.pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Plain flag; the setter has no side effects and does not mark the project changed.
        /// </summary>
        [Browsable(false)]
        public new bool SymbolLoaded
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

        /// <summary>
        /// Every assignment marks the project changed. GetHTML adds the field to the page's
        /// blinkFieldList whenever the value is non-zero.
        /// </summary>
        [Browsable(false)]
        public byte Blinken
        {
            get
            {
                return this.pr_Blinken;
            }
            set
            {
                this.pr_Blinken = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// OnPaint shows the text of slot 0 in the editor. In text mode, GetHTML exports all eight
        /// slots.
        /// </summary>
        public new int get_TextNr(int index)
        {
            return this.pr_TextNr[index];
        }

        public new void set_TextNr(int index, int value)
        {
            this.pr_TextNr[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        //*******************************************************
        // neues Schalterfenster anlegen
        //*******************************************************
        public Feld_MenüSchalter(int pic)
        {
            // Creates the slot arrays and sets the picture number only. Colors, fonts and the
            // address are not set up here.
            this.SizeChanged += Feld_Schalter_SizeChanged;

            // Each slot array has eight entries, matching the eight-entry loops in GetHTML and the
            // 0..7 clamp in the generated script.
            this.pr_SymbolNR = new int[8];
            this.pr_SymbolName = new string[8];
            this.pr_TextNr = new int[8];

            this.BildNr = pic;
        }

        /// <summary>
        /// Builds a new field from the project template fieldDefaults[11]. The last step,
        /// setViewSettings, copies size, display mode, angle, symbols, texts, colors and fonts from
        /// it.
        /// </summary>
        public Feld_MenüSchalter()
        {
            this.SizeChanged += Feld_Schalter_SizeChanged;

            this.pr_SymbolNR = new int[8];
            this.pr_SymbolName = new string[8];
            this.pr_TextNr = new int[8];
            this.FeldName = string.Empty;
            this.Layer = 0;
            // The zero address is assigned to the field directly, bypassing the validating Adresse
            // setter.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            // Stores Startbild minus one as text. GetHTML adds 1 back when it forms the page link,
            // so Startbild 3 gives "2" here and bild_003.html on export.
            this.pr_Bildaufruf = Conversions.ToString(checked(GlobalFile.glbProject.Startbild - 1));
            this.pr_Funktionstaste = "ohne";
            this.pr_Ausrichtung = 1;
            this.setViewSettings(GlobalFile.fieldDefaults[11]);
        }

        /// <summary>
        /// *******************************************************
        /// neues Schalterfenster anlegen
        /// *******************************************************
        /// </summary>
        public Feld_MenüSchalter(cOldFeldDaten data)
        {
            // Converts a cOldFeldDaten record. Most values go through property setters, so the
            // change flag is set during conversion and the setters' clamps and validation apply.
            this.SizeChanged += Feld_Schalter_SizeChanged;

            this.pr_SymbolNR = new int[8];
            this.pr_SymbolName = new string[8];
            this.pr_TextNr = new int[8];

            this.pr_Feldnummer = data.FeldNum;
            this.FeldName = data.FeldNam.TrimEnd();
            // Combines two text parameters, with parameter 5 counting 256 each; parameters 5 = 1
            // and 4 = 2 give 256 * 1 + 2 = 258.
            this.InfoText = checked(256 * data.get_TextPara(5) + data.get_TextPara(4));
            this.Position = new System.Drawing.Rectangle(data.Position1, data.Position2, data.Position3, data.Position4);
            this.isMarkiert = false;
            this.BildNr = data.BildNr;
            // Layers outside 0..15 fall back to 0.
            if (data.Layer >= 0 && data.Layer <= 15)
            {
                this.Layer = data.Layer;
            }
            else
            {
                this.Layer = 0;
            }
            this.isFixed = data.Fixed;
            this.RoundCorners = data.RoundCorners;
            this.Effect = data.Effect;
            this.FieldgroupableBlocked = true;
            // The zero placeholder exists before the validated assignment below. If the record's
            // address fails validation, the placeholder stays in place and still receives the
            // record's array item on the next line.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR(data.Adresse1, data.Adresse2, data.Adresse3, data.Adresse4, 0);
            this.Adresse.ArrayIndex = data.ArrayItem;
            this.Passwort = data.PassWort;
            // Keeps only bit 128 of parameter 0, so AnzeigeAls becomes 0 (text) or 128 (symbol).
            // The same bit decides below whether the eight votes are read as text numbers or
            // symbol numbers.
            this.AnzeigeAls = checked((int)(data.get_TextPara(0) & 128u));
            this.Mode3D = data.D3Darst != 0;
            this.Bildaufruf = data.Aufruf.TrimEnd();
            // An empty call target becomes "0", which GetHTML exports as bild_001.html.
            if (string.Compare(this.Bildaufruf, string.Empty) == 0)
            {
                this.Bildaufruf = "0";
            }

            this.Funktionstaste = data.HotKey.TrimEnd();
            this.Winkel = data.Winkel;

            // Ausrichtung is read from the record only when the saved editor version converts to a
            // larger number than the converted empty string. Otherwise the default 1 is used.
            if (GlobalFile.Version_2_INT(GlobalFile.glbSavedEditorVersion) > GlobalFile.Version_2_INT(string.Empty))
            {
                this.Ausrichtung = data.Nachkomma;
            }
            else
            {
                this.Ausrichtung = 1;
            }
            // Reads sixteen colors from the record. Each stored value is taken as ARGB, then red
            // and blue are exchanged and alpha is forced to 255. For example, 0x000000FF, which
            // FromArgb reads as pure blue, becomes opaque red.
            this.pr_Farbwahl = new System.Collections.Generic.List<System.Drawing.Color>();
            int i = 0;
            do
            {
                System.Drawing.Color col = System.Drawing.Color.FromArgb(checked((int)data[i]));
                this.pr_Farbwahl.Add(System.Drawing.Color.FromArgb(255, col.B, col.G, col.R));
                i = checked(i + 1);
            }
            while (i <= 15);
            // The control background follows color 0, the first background color.
            this.BackColor = Farbwahl[0];
            // Takes three fonts from the record, for language slots 0 to 2. They are appended with
            // Add, so pr_Sprache must already exist at this point.
            int x = 0;
            do
            {
                this.pr_Sprache.Add(data.getFont(x));
                x = checked(x + 1);
            }
            while (x <= 2);

            // Pads the font list with 10 pt generic sans-serif fonts for languages beyond three.
            // With LanguageCount 5 the loop runs for 0 and 1 and adds two fonts, giving five.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                int j = 0;
                int v = checked(GlobalFile.glbProject.LanguageCount - 4);
                int l = j;
                for (; l <= v; l = checked(l + 1))
                {
                    this.pr_Sprache.Add(new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10f));
                }
            }
            this.Blinken = data.FüNull;
            // Bit 128 clear means the eight votes are text numbers; bit 128 set means they are
            // symbol numbers. The other array keeps its zero-initialised entries.
            if (((data.get_TextPara(0) & 128u) == 0u))
            {
                int j = 0;
                int v = checked(this.pr_TextNr.Length - 1);
                int l = j;
                for (; l <= v; l = checked(l + 1))
                {
                    this.set_TextNr(l, data.get_TextVote(l));
                }
            }
            else
            {
                int j = 0;
                int v = checked(this.pr_SymbolNR.Length - 1);
                int l = j;
                for (; l <= v; l = checked(l + 1))
                {
                    this[l] = data.get_TextVote(l);
                }
            }

            // Builds symbol names for all eight slots, even in text mode. Folder and file are each
            // padded to two digits by keeping the last two characters: symbol 1234 gives
            // SymbolPath + "12\34", and symbol 5 gives "00\05".
            int lastSymbol = checked(this.pr_SymbolNR.Length - 1);
            int symbolIndex = 0;
            for (; symbolIndex <= lastSymbol; symbolIndex = checked(symbolIndex + 1))
            {
                int folderNr = this[symbolIndex] / 100;
                int fileNr = this[symbolIndex] % 100;
                this.set_SymbolName(symbolIndex, string.Concat(GlobalFile.SymbolPath, Strings.Right("00" + folderNr, 2), "\\", Strings.Right("00" + fileNr, 2)));
            }

            // Bit 6 of parameter 0 turns transparency on. The value is written to the field
            // directly, so no change flag is set, and a cleared bit leaves the current value
            // unchanged.
            if (GlobalFile.IsBit16(data.get_TextPara(0), 6))
            {
                this.pr_transparent = true;
            }

            // The offset setters clamp here as well: GR and PV to 0..255, and Array to at least 0.
            this.BildOffsetVerwenden = checked((short)(data.Bild_Offset_verwenden));
            this.Offset_GR = data.Offset_GR;
            this.Offset_PV = data.Offset_PV;
            this.Offset_Array = data.Offset_Array;

            // Formel holds up to three ';'-separated parts, taken in order as station, data area
            // and offset. "A;B" sets only the first two, and parts after the third are ignored.
            if (Strings.Trim(data.Formel).Length > 0)
            {
                var json = Strings.Split(data.Formel, ";");
                if (json.Length > 0)
                {
                    this.Offset_Station = json[0];
                    if (json.Length > 1)
                    {
                        this.Offset_Datenbereich = json[1];
                        if (json.Length > 2)
                            this.Offset_Offset = json[2];
                    }
                }
            }

            // Assigned to the field last, bypassing the Auto_Size setter, so loading does not
            // start a resize through that setter.
            this.pr_Autosize = data.Auto_Size;
        }

        /// <summary>
        /// Paints in this order: background effect (unless transparent), content, 3D frame, then
        /// base painting. The content is the slot 0 text in the current language or the slot 0
        /// symbol, placed inside the frame margin.
        /// </summary>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            System.Drawing.Graphics graphics;
            // Transparent fields only set BackColor to Transparent and skip DrawEffect, which
            // otherwise paints with colors 0 and 2. The text color is set from color 8 in both
            // cases.
            if (this.pr_transparent)
                this.BackColor = System.Drawing.Color.Transparent;
            else
            {
                graphics = pe.Graphics;
                DrawEffect(ref graphics, this.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[2]);
            }
            this.ForeColor = this.Farbwahl[8];

            int Width = this.Width;
            int Height = this.Height;

            int imgHoriz = 0;
            int imgVert = 0;

            // Reserves 2 pixels on every side for the frame; a 40x30 field draws its content in
            // 36x26 starting at (2,2).
            if (this.pr_Mode3D == true)
            {
                imgHoriz = 2;
                imgVert = 2;
                Width = checked(Width - 4);
                Height = checked(Height - 4);
            }

            if ((this.AnzeigeAls == 0))
            {
                string text;
                try
                {
                    // The text key pairs text number 0 with the current language plus one. If the
                    // lookup throws, the field's FeldInfo is shown instead.
                    System.Collections.Hashtable table = GlobalFile.glbProject.FieldTextList;
                    TextKey key = new TextKey(this.get_TextNr(0), checked(GlobalFile.glbProject.AktuelleSprache + 1));
                    text = Conversions.ToString(table[key]);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    var exc = ex;
                    text = this.FeldInfo;
                    ProjectData.ClearProjectError();
                }

                graphics = pe.Graphics;
                int sprache = GlobalFile.glbProject.AktuelleSprache;
                // The font is passed by reference and written back, so whatever
                // DrawStringWordWrapped leaves in the variable replaces that language's entry in
                // pr_Sprache.
                System.Drawing.Font font = this.pr_Sprache[sprache];
                DrawStringWordWrapped(ref graphics, text, imgHoriz, imgVert, Width, Height, this.pr_Farbwahl[8], ref font, this.pr_Ausrichtung, this.pr_Winkel);
                this.pr_Sprache[sprache] = font;
            }
            else
            {
                // Nothing is drawn for a negative symbol number, or when the 3D inset leaves no
                // room, as in a 4x4 field with a frame.
                if (this.pr_SymbolNR[0] >= 0 && Width > 0 && Height > 0)
                {
                    System.Drawing.Image symbolToDraw = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false);

                    GlobalFile.DrawImage(pe.Graphics, symbolToDraw, imgHoriz, imgVert, Width, Height, false);
                    symbolToDraw = null;
                }
            }

            if (this.pr_Mode3D == true)
            {
                // Square corners, or a rounding value rejected by RoundingInvalid, get eight
                // 1-pixel lines: light and extra-light along the top and left, dark and extra-dark
                // along the bottom and right. Rounded corners are drawn by DrawBorder_3D with 3-
                // and 2-pixel pens.
                if (this.RoundCorners == 0 || RoundingInvalid(this.RoundCorners))
                {
                    System.Drawing.Pen borderPen1 = new System.Drawing.Pen(GlobalFile.BorderColorLight, 1f);
                    System.Drawing.Pen borderPen2 = new System.Drawing.Pen(GlobalFile.BorderColorDark, 1f);
                    System.Drawing.Pen borderPen3 = new System.Drawing.Pen(GlobalFile.BorderColorLightLight, 1f);
                    System.Drawing.Pen borderPen4 = new System.Drawing.Pen(GlobalFile.BorderColorDarkDark, 1f);

                    pe.Graphics.DrawLine(borderPen1, 0, 0, 0, this.Height);
                    pe.Graphics.DrawLine(borderPen3, 1, 0, 1, checked(this.Height - 1));
                    pe.Graphics.DrawLine(borderPen1, 0, 0, this.Width, 0);
                    pe.Graphics.DrawLine(borderPen3, 1, 1, this.Width, 1);
                    pe.Graphics.DrawLine(borderPen2, checked(this.Width - 2), 1, checked(this.Width - 2), this.Height);
                    pe.Graphics.DrawLine(borderPen4, checked(this.Width - 1), 0, checked(this.Width - 1), this.Height);
                    pe.Graphics.DrawLine(borderPen2, 1, checked(this.Height - 2), checked(this.Width - 2), checked(this.Height - 2));
                    pe.Graphics.DrawLine(borderPen4, 0, checked(this.Height - 1), this.Width, checked(this.Height - 1));

                    // A new set of pens is created on every paint, so each set is disposed right
                    // after drawing.
                    borderPen1.Dispose();
                    borderPen2.Dispose();
                    borderPen3.Dispose();
                    borderPen4.Dispose();

                    borderPen1 = null;
                    borderPen2 = null;
                    borderPen3 = null;
                    borderPen4 = null;
                }
                else
                {
                    System.Drawing.Pen borderPen1 = new System.Drawing.Pen(GlobalFile.BorderColorLight, 3f);
                    System.Drawing.Pen borderPen2 = new System.Drawing.Pen(GlobalFile.BorderColorDark, 3f);
                    System.Drawing.Pen borderPen3 = new System.Drawing.Pen(GlobalFile.BorderColorLightLight, 2f);
                    System.Drawing.Pen borderPen4 = new System.Drawing.Pen(GlobalFile.BorderColorDarkDark, 2f);

                    DrawBorder_3D(pe.Graphics, this.RoundCorners, borderPen3, borderPen4, borderPen1, borderPen2, this.Width, this.Height);

                    borderPen1.Dispose();
                    borderPen2.Dispose();
                    borderPen3.Dispose();
                    borderPen4.Dispose();

                    borderPen1 = null;
                    borderPen2 = null;
                    borderPen3 = null;
                    borderPen4 = null;
                }
            }

            base.OnPaint(pe);
        }


        /// <summary>
        /// The type name shown to the user is the localized text for the resource key.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_menüschalter");
        }

        /// <summary>
        /// Returns the html definition of this field class
        /// </summary>
        /// <returns>html definition of this field class</returns>
        public static string GetHTMLDefinition()
        {
            // Returns the JavaScript class menuschalter that every field of this type shares. It
            // must appear on the page before the script from GetHTML, which calls new
            // menuschalter(canvas). The script relies on page-level drawEffect, wordWrap,
            // getTextHeight, drawBorder, PVAdr, sessionID and ws, and keeps flags as the strings
            // 'true' and 'false'.
            System.Text.StringBuilder stringBuilder = null;
            try
            {
                stringBuilder = new System.Text.StringBuilder();
                System.Text.StringBuilder s = stringBuilder;
                s.AppendLine("var menuschalter = function(canvas){");
                s.AppendLine();
                s.AppendLine("   var canv;");
                s.AppendLine("   var that = this;");
                s.AppendLine();
                // Defaults that GetHTML overwrites per field. bildaufruf stays -1 when no page
                // link is exported, and AccessGranted treats -1 as going back in the browser
                // history.
                s.AppendLine("   this.pvAdr = null;");
                s.AppendLine("   this.ausrichtung = 0;");
                s.AppendLine("   this.anzeigeAls = 0;");
                s.AppendLine("   this.winkel = 0;");
                s.AppendLine("   this.border3D = 'false';");
                s.AppendLine("   this.effekt = 'none';");
                s.AppendLine("   this.transparent = 'false';");
                s.AppendLine("   this.bg_colors = new Array();");
                s.AppendLine("   this.fg_colors = new Array();");
                s.AppendLine("   this.anzeige = new Array();");
                s.AppendLine("   this.blinken = 0;");
                s.AppendLine("   this.blinkState = 'false';");
                s.AppendLine("   this.font = '16px Arial';");
                s.AppendLine("   this.bib = 'false';");
                s.AppendLine("   this.bildaufruf = -1;");
                s.AppendLine("   this.berechtigung = 0;");
                s.AppendLine("   this.fieldIndex = 0;");
                s.AppendLine("   this.mouseDown = 'false';");
                s.AppendLine("   this.pvOffsetString = '';");
                s.AppendLine("   this.img = null;");
                s.AppendLine("   this.statusAdr = null;");
                s.AppendLine();

                s.AppendLine("   function constr(){");
                s.AppendLine("       canv = canvas;");
                s.AppendLine("   };constr();");
                s.AppendLine();

                // The shown slot is the process value clamped to 0..7, so 9 shows slot 7 and -2
                // shows slot 0. Status bit 4 stops after the canvas is cleared, which leaves the
                // field empty. Status bits 8 or 16 cover the finished drawing with a translucent
                // black overlay.
                s.AppendLine("   this.draw = function(){");
                s.AppendLine("       var context = canv.getContext('2d');");
                s.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                s.AppendLine();
                s.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                s.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                s.AppendLine("       }");
                s.AppendLine("       var anzeigeIndex = 0;");
                s.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                s.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert, 10);");
                s.AppendLine();
                s.AppendLine("       if (anzeigeIndex < 0)");
                s.AppendLine("           anzeigeIndex = 0;");
                s.AppendLine("       else if (anzeigeIndex > 7)");
                s.AppendLine("           anzeigeIndex = 7;");
                s.AppendLine();
                // A non-transparent field is filled with the slot's background color, or with the
                // effect in background and foreground colors. While blinkState is 'true', the two
                // colors are swapped, and the text below swaps them the other way.
                s.AppendLine("       if (this.transparent == 'false'){");
                s.AppendLine("           if (this.effekt == 'none'){");
                s.AppendLine("               if (this.blinkState == 'false')");
                s.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
                s.AppendLine("               else");
                s.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
                s.AppendLine();
                s.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                s.AppendLine("           }else{");
                s.AppendLine("               if (this.blinkState == 'false')");
                s.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                s.AppendLine("               else");
                s.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.fg_colors[anzeigeIndex], this.bg_colors[anzeigeIndex]);");
                s.AppendLine("           }");
                s.AppendLine("       }");
                s.AppendLine();
                // In text mode, winkel 1 and 3 rotate a quarter turn about the centre and swap
                // width and height, so the text wraps along the rotated side. Winkel 2 turns half
                // a turn. The saved context is restored only when winkel is above 0.
                s.AppendLine("       switch (this.anzeigeAls){");
                s.AppendLine("           case 0:");
                s.AppendLine("               if (this.blinkState == 'false')");
                s.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
                s.AppendLine("               else");
                s.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
                s.AppendLine("               context.font = this.font;");
                s.AppendLine("               context.textBaseline = 'middle';");
                s.AppendLine();
                s.AppendLine("               var w = canv.width;");
                s.AppendLine("               var h = canv.height;");
                s.AppendLine();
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
                // Text is vertically centred on h/2 and placed 2 pixels from the left edge, at the
                // centre, or 2 pixels from the right edge.
                s.AppendLine("               switch (this.ausrichtung){");
                s.AppendLine("                       case 1:");
                s.AppendLine("                               context.textAlign = 'center';");
                s.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                s.AppendLine("                               break;");
                s.AppendLine("                       case 2:");
                s.AppendLine("                               context.textAlign = 'right';");
                s.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w - 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                s.AppendLine("                               break;");
                s.AppendLine("                       default:");
                s.AppendLine("                               context.textAlign = 'left';");
                s.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                s.AppendLine("                               break;");
                s.AppendLine("               }");
                s.AppendLine();
                s.AppendLine("               if (this.winkel > 0)");
                s.AppendLine("                       context.restore();");
                s.AppendLine();
                s.AppendLine("               break;");
                s.AppendLine();
                // Symbol mode draws the image that refresh already loaded, scaled to the canvas
                // and inset by 2 pixels when the 3D frame is on.
                s.AppendLine("           default:");
                s.AppendLine("               if (this.img != null){");
                s.AppendLine("                   if (this.border3D == 'true')");
                s.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                s.AppendLine("                   else");
                s.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                s.AppendLine("               }");
                s.AppendLine();
                s.AppendLine("               break;");
                s.AppendLine("       }");
                s.AppendLine();
                // The frame is drawn raised while the mouse button is up and pressed while it is
                // down.
                s.AppendLine("       if (this.border3D == 'true')");
                s.AppendLine("           if (this.mouseDown == 'false')");
                s.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                s.AppendLine("           else");
                s.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                s.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                s.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                s.AppendLine("            context.fillStyle ='#00000078';");
                s.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                s.AppendLine("          }");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();

                // Text mode repaints at once. Symbol mode picks an image path: while blinkState is
                // 'true', a non-zero slot is replaced by slot 0. The Image object is created once
                // and repaints from onload, so the drawing appears after the file loads. A missing
                // or empty path clears src and repaints straight away.
                s.AppendLine("   this.refresh = function(){");
                s.AppendLine("       if (this.anzeigeAls == 0){");
                s.AppendLine("           this.draw();");
                s.AppendLine("       }else{");
                s.AppendLine("           var anzeigeIndex = 0;");
                s.AppendLine("           if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                s.AppendLine("               anzeigeIndex = parseInt(this.pvAdr.wert, 10);");
                s.AppendLine();
                s.AppendLine("           if (this.blinkState == 'true'){");
                s.AppendLine("               if (anzeigeIndex == 0)");
                s.AppendLine("                   anzeigeIndex = parseInt(this.pvAdr.wert, 10);");
                s.AppendLine("               else");
                s.AppendLine("                   anzeigeIndex = 0;");
                s.AppendLine("           }");
                s.AppendLine("           if (anzeigeIndex < 0)");
                s.AppendLine("               anzeigeIndex = 0;");
                s.AppendLine("           else if (anzeigeIndex > 7)");
                s.AppendLine("               anzeigeIndex = 7;");
                s.AppendLine();
                s.AppendLine();
                s.AppendLine("           if (this.img == null){");
                s.AppendLine("               this.img = new Image();");
                s.AppendLine("               this.img.onload = function(){");
                s.AppendLine("                   that.draw();");
                s.AppendLine("               };");
                s.AppendLine("           }");
                s.AppendLine("           if (this.anzeige[anzeigeIndex]!=null   && this.anzeige[anzeigeIndex].length>0) {");
                s.AppendLine("               this.img.src = this.anzeige[anzeigeIndex];");
                s.AppendLine("               this.img.onload = function(){");
                s.AppendLine("                   that.draw();");
                s.AppendLine("               };");
                s.AppendLine("           }else{");
                s.AppendLine("               this.img.src = '';");
                s.AppendLine("               that.draw();");
                s.AppendLine("           }");
                s.AppendLine();
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();

                // Applies the picture offsets to the main and status addresses and registers them
                // in one REGPV message: the field index followed by '$' and each address string.
                // The message is passed through Ex with yy and sent with ws.send. Nothing is sent
                // when ws is null or neither address has bits.
                s.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                s.AppendLine("       if (ws != null){");
                s.AppendLine("           var pvString = '';");
                s.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                s.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                s.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                s.AppendLine("           }");
                s.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                s.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                s.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                s.AppendLine("           }");
                s.AppendLine("           if (pvString != null && pvString.length > 0){");
                s.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                s.AppendLine("           }");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();
                // Takes one 'address=value' string and stores the value as a float on each address
                // whose string form equals the left part. Strings that do not split into exactly
                // two parts are ignored.
                s.AppendLine("   this.UpdatePV = function(pvString){");
                s.AppendLine("       if (pvString != null && pvString.length > 0){");
                s.AppendLine("           var split = pvString.split('=');");
                s.AppendLine("           if (split != null && split.length == 2){");
                s.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                s.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                s.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                s.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                s.AppendLine("           }");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();

                //BLINKEN
                s.AppendLine("   this.blink = function(){");
                // blink toggles blinkState when bit n of blinken is set for the shown slot n (slot
                // 3 tests 2^3 = 8), then refreshes. When that bit is clear, it only resets a
                // 'true' state, so the field does not stay swapped after switching to a
                // non-blinking slot. GetHTML lists fields with non-zero blinken in blinkFieldList.
                s.AppendLine("       var anzeigeIndex = 0;");
                s.AppendLine("        if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                s.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert , 10);");
                s.AppendLine();
                s.AppendLine("        if (anzeigeIndex < 0)");
                s.AppendLine("           anzeigeIndex = 0;");
                s.AppendLine("        else if (anzeigeIndex > 7)");
                s.AppendLine("           anzeigeIndex = 7;");
                s.AppendLine();
                s.AppendLine("        if ((this.blinken & Math.pow(2,anzeigeIndex)) > 0){");
                s.AppendLine("           if (this.blinkState == 'true')");
                s.AppendLine("               this.blinkState = 'false';");
                s.AppendLine("           else");
                s.AppendLine("               this.blinkState = 'true';");
                s.AppendLine();
                s.AppendLine("           this.refresh();");
                s.AppendLine("        }");
                s.AppendLine("       else");
                s.AppendLine("         {");
                s.AppendLine("           if (this.blinkState == 'true'){");
                s.AppendLine("               this.blinkState = 'false';");
                s.AppendLine("               this.refresh();");
                s.AppendLine("            }");
                s.AppendLine("         }");
                s.AppendLine("      anzeigeIndex = anzeigeIndex;");
                s.AppendLine("  } //End of Blink");
                s.AppendLine();

                // -1 goes back one page, 'invalid' does nothing, and any other value navigates to
                // that page with the session id as query. A non-empty offset string is placed
                // first, as in bild_005.html?groffset=2;sessionid=...
                s.AppendLine("   this.AccessGranted = function(){");
                s.AppendLine("       if (that.bildaufruf == -1){");
                s.AppendLine("           history.back(1);");
                s.AppendLine("       }else if (that.bildaufruf == 'invalid'){");
                s.AppendLine("           ;");
                s.AppendLine("       }else{");
                s.AppendLine("           if (that.pvOffsetString != ''){");
                s.AppendLine("               window.location = that.bildaufruf + '?' + that.pvOffsetString + ';sessionid=' + sessionID;");
                s.AppendLine("           }else{");
                s.AppendLine("               window.location = that.bildaufruf + '?sessionid=' + sessionID;");
                s.AppendLine("           }");
                s.AppendLine("       }");
                s.AppendLine("   }");
                s.AppendLine();
                // Status bits 1 or 16 block all input. A release ends the press and repaints;
                // unless bildaufruf is 'invalid', it then navigates at once when berechtigung is
                // 0, or sends a CHECKAUTHORIZATION request with the level and the field index.
                // Leaving the canvas while pressed only cancels the press, so no navigation
                // happens.
                s.AppendLine("   function mouseEvent(e, type){");
                s.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                s.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                s.AppendLine("       }");
                s.AppendLine("       switch(type){");
                s.AppendLine("           case 'down':");
                s.AppendLine("               e.preventDefault();");
                s.AppendLine("               that.mouseDown = 'true';");
                s.AppendLine("               if ( that.border3D ) that.draw();");
                s.AppendLine("               break;");
                s.AppendLine("           case 'up':");
                s.AppendLine("               that.mouseDown = 'false';");
                s.AppendLine("               if ( that.border3D ) that.draw();");
                s.AppendLine("               if (that.bildaufruf != 'invalid'){");
                s.AppendLine("                   if (that.berechtigung == 0)");
                s.AppendLine("                       that.AccessGranted();");
                s.AppendLine("                   else");
                s.AppendLine("                       ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                s.AppendLine("               }");
                s.AppendLine();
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
                // Touch start and touch end reuse the mouse handlers, so a tap behaves like a
                // click.
                s.AppendLine("menuschalter.prototype.addMouseEventHandler = function(canv){");
                s.AppendLine("   canv.onmousedown = this.mousedown;");
                s.AppendLine("   canv.onmouseup = this.mouseup;");
                s.AppendLine("   canv.onmouseout = this.mouseout;");
                s.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                s.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                s.AppendLine("}");
                s = null;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Routes Feld's signature to the extended overload with aufrufOK false, so fields exported
        /// this way get bildaufruf 'invalid' and do not navigate. fillWidth and fillHeight are not
        /// passed on.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            return GetHTML(fieldIndex, false, xOffset, yOffset, Offset_GR, Offset_PV, Offset_ArrayIndex);
        }

        /// <summary>
        /// Emits the DIV from getDIVHeader and a script that creates a canvas of the field's size
        /// and builds a menuschalter. The script copies settings, slot contents, addresses and the
        /// call target into it, then hooks up the mouse handlers and calls refresh. Any exception
        /// yields an empty string.
        /// </summary>
        public string GetHTML(int fieldIndex, bool aufrufOK, int xOffset = 0, int yOffset = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            System.Text.StringBuilder stringBuilder = null;

            string tempFont = string.Empty;
            string suffix = null;
            try
            {
                stringBuilder = new System.Text.StringBuilder();
                System.Collections.Hashtable textList;
                TextKey key;
                // The web language is treated as 1-based: the index is language minus one, limited
                // to the last font and to at least 0. Language 1 picks font 0, and language 9 with
                // three fonts picks font 2. The CSS font string is built as, for example, "Bold
                // 10pt Arial".
                System.Drawing.Font tempFont2 = this.pr_Sprache[System.Math.Max(checked((int)System.Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, this.pr_Sprache.Count - 1)), 0)];
                if (tempFont2.Bold)
                {
                    tempFont += "Bold ";
                }

                if (tempFont2.Italic)
                {
                    tempFont += "Italic ";
                }

                tempFont = tempFont + tempFont2.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";
                tempFont += tempFont2.Name;
                tempFont2 = null;
                // Winkel 1, 2 and 3 select the _90, _180 and _270 symbol file suffixes; 0 and any
                // other value use the plain file name.
                switch (this.pr_Winkel - 1)
                {
                    case 0:
                        suffix = "_90";
                        break;
                    case 1:
                        suffix = "_180";
                        break;
                    case 2:
                        suffix = "_270";
                        break;
                    default:
                        suffix = string.Empty;
                        break;
                }
                System.Text.StringBuilder stringBuilder2 = stringBuilder;
                stringBuilder2.AppendLine(this.getDIVHeader(fieldIndex, checked(Left + xOffset), checked(Top + yOffset), Width, Height, true));
                stringBuilder2.AppendLine("<script>");
                stringBuilder2.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
                stringBuilder2.AppendLine("           var canvas = document.createElement('canvas');");
                stringBuilder2.AppendLine("           canvas.width = " + Width + ";");
                stringBuilder2.AppendLine("           canvas.height = " + Height + ";");
                stringBuilder2.AppendLine("           div.appendChild(canvas);");
                stringBuilder2.AppendLine();
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "] = new menuschalter(canvas);");
                // Flags are exported as lowercase strings such as 'true', matching the string
                // comparisons in the script class.
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + Strings.LCase(Conversions.ToString(this.pr_Mode3D)) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + Strings.LCase(Conversions.ToString(this.pr_transparent)) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + this.Effect.ToString().ToLower() + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].ausrichtung = " + this.pr_Ausrichtung + ";");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + this.pr_Winkel + ";");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].font = '" + tempFont + "';");
                // Colors 0..7 become bg_colors and colors 8..15 become fg_colors, as HTML color
                // strings from ColorTranslator.ToHtml.
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[0] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[0]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[1] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[1]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[2] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[2]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[3] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[3]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[4] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[4]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[5] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[5]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[6] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[6]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[7] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[7]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[0] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[8]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[1] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[9]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[2] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[10]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[3] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[11]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[4] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[12]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[5] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[13]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[6] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[14]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[7] = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Farbwahl[15]) + "';");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].anzeigeAls = " + this.pr_AnzeigeAls + ";");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].blinken = " + this.pr_Blinken + ";");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + fieldIndex + ";");
                // Without password management, berechtigung keeps the script default 0, so a click
                // navigates directly.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                {
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].berechtigung = " + this.pr_Passwort + ";");
                }

                // A non-zero blink mask appends this field's index to the page's blink list and
                // increments its count.
                if (this.pr_Blinken != 0)
                {
                    stringBuilder2.AppendLine("           blinkFieldList[blinkFieldCount] = " + fieldIndex + ";");
                    stringBuilder2.AppendLine("           blinkFieldCount += 1;");
                }

                // An address is exported only when it has bits. When BildOffset_Verwenden is set,
                // the picture offsets passed to this method are built into its string. Both offset
                // flags are exported as lowercase strings as well.
                if (this.Adresse != null && this.Adresse.BitAnzahl > 0)
                {
                    if (Adresse.BildOffset_Verwenden)
                    {
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }

                    else
                    {
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString() + ");");
                    }
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureOffset = '" + Conversions.ToString(this.Adresse.BildOffset_Verwenden).ToLower() + "';");
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureArrayOffset = '" + Conversions.ToString(this.Adresse.ArrayIndexOffset_Verwenden).ToLower() + "';");
                }
                if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                    {
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }

                    else
                    {
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString() + ");");
                    }
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + Conversions.ToString(this.StatusAdresse.BildOffset_Verwenden).ToLower() + "';");
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + Conversions.ToString(this.StatusAdresse.ArrayIndexOffset_Verwenden).ToLower() + "';");
                }
                // In text mode, all eight text slots are looked up with the web language number as
                // given. In symbol mode, a slot with a negative number is skipped and stays
                // undefined in the script, which refresh treats as having no image.
                if (this.pr_AnzeigeAls == 0)
                {
                    int slot = 0;
                    do
                    {
                        textList = GlobalFile.glbProject.FieldTextList;
                        key = new TextKey(this.pr_TextNr[slot], GlobalFile.glbProject.webRemoteSettings.language);
                        // The text is placed between single quotes in the script, with backslashes,
                        // quotes and line breaks escaped.
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].anzeige[" + slot + "] = '" + Convert.ToString(textList[key]).Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "\\r").Replace("\n", "\\n") + "';");
                        slot = checked(slot + 1);
                    }
                    while (slot <= 7);
                }
                else
                {
                    int slot = 0;
                    do
                    {
                        if (this.pr_SymbolNR[slot] >= 0)
                        {
                            // Symbol 1234 with winkel 1 becomes 'Symbols/12/34_90.png'.
                            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].anzeige[" + slot + "] = 'Symbols/" + Strings.Format(this.pr_SymbolNR[slot] / 100, "00") + "/" + Strings.Format(this.pr_SymbolNR[slot] % 100, "00") + suffix + ".png';");
                        }

                        slot = checked(slot + 1);
                    }
                    while (slot <= 7);
                }
                // aufrufOK false marks the target 'invalid', which stops both navigation and
                // authorization requests in the script.
                if (!aufrufOK)
                {
                    stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bildaufruf = 'invalid';");
                }
                else if (this.pr_Bildaufruf != null && string.Compare(this.pr_Bildaufruf, string.Empty) != 0)
                {
                    int pageNumber;
                    string value = this.pr_Bildaufruf.Trim();
                    // "bib5" exports bib 'true' and the target 5. A bare "bib" is kept whole and
                    // then fails the number parse.
                    if (value.StartsWith("bib", StringComparison.InvariantCultureIgnoreCase) && value.Length > 3)
                    {
                        value = value.Substring(3);
                        stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bib = 'true';");
                    }

                    // The stored number is one less than the page file number: 5 becomes
                    // bild_006.html, and 999 becomes bild_1000.html because four-digit numbers are
                    // not padded. Negative or non-numeric values export no bildaufruf, which
                    // leaves the script default -1.
                    if (int.TryParse(value, out pageNumber) && pageNumber >= 0)
                    {
                        pageNumber = checked(pageNumber + 1);
                        if (pageNumber >= 1000)
                        {
                            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bildaufruf = 'bild_" + pageNumber + ".html';");
                        }
                        else
                        {
                            stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bildaufruf = 'bild_" + Strings.Format(pageNumber, "000") + ".html';");
                        }
                    }

                    value = null;
                }

                // The offset string from GetPvOffsetString is appended to the navigation query by
                // AccessGranted.
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvOffsetString = '" + GetPvOffsetString() + "'");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].addMouseEventHandler(canvas);");
                stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
                stringBuilder2.AppendLine("</script>");
                stringBuilder2 = null;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exc = ex;
                string exText = string.Empty;
                ProjectData.ClearProjectError();
                return exText;
            }
            finally
            {
                tempFont = null;
                suffix = null;
            }

            if (stringBuilder != null) return stringBuilder.ToString();
            return string.Empty;
        }

        /// <summary>
        /// Joins only the positive offsets with ';' in the order GR, PV, Array. GR 2, PV 0 and
        /// Array 5 give "groffset=2;ayoffset=5", and all zeros give an empty string.
        /// </summary>
        private string GetPvOffsetString()
        {
            string offset = (string.Empty);
            if ((this.Offset_GR > 0) | (this.Offset_PV > 0) | (this.Offset_Array > 0))
            {
                if ((this.Offset_GR > 0))
                {
                    offset = offset + ("groffset=" + this.Offset_GR);
                }

                if ((this.Offset_PV > 0))
                {
                    if (!string.IsNullOrEmpty(offset))
                        offset += ";";
                    offset = offset + ("pvoffset=" + this.Offset_PV);
                }

                if ((this.Offset_Array > 0))
                {
                    if (!string.IsNullOrEmpty(offset))
                        offset += ";";
                    offset = offset + ("ayoffset=" + this.Offset_Array);
                }
            }
            return offset;
        }

        /// <summary>
        /// Copies view settings from a template of the same type; null or any other type changes
        /// nothing. With existingField true, this field keeps its size, display mode, angle,
        /// symbols and texts, and takes only the frame, transparency, corners, effect, colors and
        /// fonts. Exceptions are written to the error log.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if ((tmp != null) && (tmp is Feld_MenüSchalter))
                {
                    Feld_MenüSchalter f = (Feld_MenüSchalter)tmp;
                    if (!existingField)
                    {
                        this.Width = f.Width;
                        this.Height = f.Height;
                        this.pr_AnzeigeAls = f.AnzeigeAls;
                        this.pr_Winkel = f.Winkel;
                        // Symbol and text numbers are copied slot by slot. The cache names are
                        // rebuilt with the same two-digit folder and file scheme as the record
                        // constructor, because the array is written directly.
                        int lastSymbol = checked(this.pr_SymbolNR.Length - 1);
                        int l = 0;
                        for (; l <= lastSymbol; l = checked(l + 1))
                        {
                            this.pr_SymbolNR[l] = f[l];
                            this.pr_TextNr[l] = f.get_TextNr(l);
                            int folderNr = this[l] / 100;
                            int fileNr = this[l] % 100;
                            this.set_SymbolName(l, string.Concat(GlobalFile.SymbolPath, Strings.Right("00" + folderNr, 2), "\\", Strings.Right("00" + fileNr, 2)));
                        }

                    }
                    this.pr_Mode3D = f.Mode3D;
                    this.pr_transparent = f.Transparent;
                    this.RoundCorners = f.RoundCorners;
                    this.Effect = f.Effect;
                    // Takes the first sixteen template colors into a new list, so later changes to
                    // either list do not affect the other.
                    this.pr_Farbwahl = new System.Collections.Generic.List<System.Drawing.Color>();
                    int j = 0;
                    do
                    {
                        this.pr_Farbwahl.Add(f.Farbwahl[j]);
                        j = checked(j + 1);
                    }
                    while (j <= 15);
                    this.BackColor = Farbwahl[0];

                    // The font list is new, but it holds the same Font instances as the template's
                    // list.
                    this.pr_Sprache = new System.Collections.Generic.List<System.Drawing.Font>();
                    int w = 0;
                    int y = checked(f.Sprache.Count - 1);
                    int z = w;
                    for (; z <= y; z = checked(z + 1))
                    {
                        this.pr_Sprache.Add(f.Sprache[z]);
                    }

                    // Languages beyond the template's font count get a font built from the
                    // RemoteZusatz entry when that entry is non-empty, otherwise a 10 pt generic
                    // sans-serif font. With a three-font template and five languages, entries 3
                    // and 4 are added.
                    if (GlobalFile.glbProject.LanguageCount > f.Sprache.Count)
                    {
                        int w2 = f.Sprache.Count;
                        int y2 = checked(GlobalFile.glbProject.LanguageCount - 1);
                        int z2 = w2;
                        for (; z2 <= y2; z2 = checked(z2 + 1))
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[z2] != null && string.Compare(GlobalFile.glbProject.RemoteZusatz[z2], string.Empty) != 0)
                            {
                                this.pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[z2]));
                            }
                            else
                            {
                                this.pr_Sprache.Add(new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10f));
                            }
                        }
                    }
                    f = null;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
    }

}
