/*
 * Defines a push-button field that the editor places on a picture. It binds to a main
 * process-variable address and an optional display address, and it shows either localized text or
 * a symbol image. The grid properties write into private backing fields and raise GlobalFile's
 * change flag; the size-related ones go through CheckSize, which also runs on every SizeChanged.
 * Three constructors build a bare instance, a default instance seeded from a template through
 * setViewSettings, or a conversion of an old-format record. OnPaint draws the field in the editor,
 * while GetHTMLDefinition and GetHTML emit the JavaScript class and the per-field script that
 * repeat its drawing, blinking and momentary bit writes in a browser.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Design;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// Every constructor allocates pr_TextNR, pr_SymbolNR and pr_SymbolName with eight slots, one
    /// per display state 0–7; the web script picks the state from the display address value.
    /// </summary>
    public class Feld_Taster : Feld
    {
        /// <summary>
        /// Main address, which the web script writes on press and release. The
        /// Hauptadresse_Bild_Offset_verwenden setter dereferences it with no null check, so an
        /// address has to be in place before that setter runs.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Display address, whose value selects which of the eight state entries (colors, texts,
        /// symbols) the web script shows. MinWertAdresse exposes the same field.
        /// </summary>
        private PVADR pr_DarstellungAdresse;

        /// <summary>
        /// 0 selects text mode and any other value selects symbol mode; the old-format constructor
        /// stores either 0 or 128 here.
        /// </summary>
        private int pr_AnzeigeAls;
        private int pr_Passwort;
        private bool pr_Mode3D;
        private string pr_Funktionstaste;
        private int pr_Winkel;
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Backing field of Statuskontrolle.
        /// </summary>
        private bool pr_selbstverriegelungAus;
        /// <summary>
        /// When true, the web script writes 0 on press and 1 on release instead of 1 then 0.
        /// </summary>
        private bool pr_inverted;


        /// <summary>
        /// Sixteen colors. Entries 0–7 are the background for display states 0–7 and entries 8–15
        /// are the matching foregrounds, as GetHTML maps them to bg_colors and fg_colors.
        /// </summary>
        private List<Color> pr_Farbwahl;


        /// <summary>
        /// Text numbers per state, looked up in FieldTextList through a TextKey; they are read only
        /// when AnzeigeAls is 0.
        /// </summary>
        private int[] pr_TextNR;

        /// <summary>
        /// Symbol numbers encoded as group * 100 + variant, so 1205 means group 12, variant 05. A
        /// negative entry suppresses editor drawing for slot 0 and web export for its slot.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Cache path per slot, built from the symbol number as SymbolPath + two-digit group +
        /// backslash + two-digit variant. The editor only ever draws slot 0.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Bit mask over the display states: when bit n is set, the web script makes state n blink.
        /// </summary>
        private byte pr_Blinken;

        /// <summary>
        /// Acitvates the focus dialog to select and edit the field configuration
        /// </summary>
        [Editor(typeof(CustomPropertyGrid.ViewEditor), typeof(UITypeEditor))]
        [CustomPropertyGrid.customDescription("*Darstellung_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.PropertyOrder(9)]
        [CustomPropertyGrid.DisplayName("*Dars")]
        public string Darstellung
        {
            // Returns a fixed placeholder; the row carries no data of its own and only anchors the
            // ViewEditor in the grid.
            get { return "..."; }
        }


        [CustomPropertyGrid.PropertyOrder(99)]
        [CustomPropertyGrid.customDescription("*BackgrndTransparent_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        public bool Transparent
        {
            get { return pr_transparent; }
            set
            {
                // Only a real change raises the change flag, so assigning the current value leaves
                // the document unmodified.
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }



        /// <summary>
        /// process variable to connect to
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.customDescription("*Adresse_desc")]
        [CustomPropertyGrid.PropertyOrder(1)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                // An address that fails isValid under main-address restrictions is dropped
                // silently. The field keeps its old address and the change flag is not raised.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null)
                    {
                        // The new address inherits the current array index, so picking another
                        // variable in the grid keeps the chosen element (index 3 stays 3). This
                        // writes into the incoming PVADR object itself.
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }


                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }



        [TypeConverter(typeof(PVNameConverter))]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.PropertyOrder(2)]
        [Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor))]
        [CustomPropertyGrid.customDescription("*AdressInfo_desc")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                {
                    // Read-only text for the grid; it is empty when no address is set.
                    return pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [CustomPropertyGrid.PropertyOrder(3)]
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                // Slot 0 of the base-class indexer; this[0] would be the SymbolNr slot that
                // CheckSize and OnPaint read.
                return base[0];
            }
            set
            {
                // The flag is kept in two places, base slot 0 and the address. GetHTML reads the
                // address's BildOffset_Verwenden to decide whether picture offsets go into the web
                // address.
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.PropertyOrder(4)]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
        [TypeConverter(typeof(ArrayIndex_Converter))]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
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
            set
            {
                // Both the address field and the requested value are passed by ref, so
                // SetArrayGrenzen can change either one. This setter raises no change flag of its
                // own.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }



        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.PropertyOrder(5)]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [CustomPropertyGrid.customCategory("*AdressInfo")]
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
                // Without an address the value is discarded, and the getter keeps returning false.
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }



        /// <summary>
        /// process variable Darstellungsadresse to connect to
        /// </summary>
        [CustomPropertyGrid.customDescription("*DarstAdressInfo_desc")]
        [CustomPropertyGrid.customCategory("*DarstAdressInfo")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.PropertyOrder(3)]
        public PVADR DarstellungAdresse
        {
            get { return pr_DarstellungAdresse; }
            set
            {
                // Same flow as Adresse but validated with Nebenadresse restrictions; a rejected
                // value leaves the display address as it was.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_DarstellungAdresse != null)
                    {
                        value.ArrayIndex = pr_DarstellungAdresse.ArrayIndex;
                    }


                    pr_DarstellungAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [Browsable(false)]
        public PVADR MinWertAdresse
        {
            // Hidden alias backed by the same field as DarstellungAdresse. Unlike that setter,
            // this one does not carry the previous array index over to the new address.
            get { return pr_DarstellungAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_DarstellungAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [CustomPropertyGrid.PropertyOrder(4)]
        [CustomPropertyGrid.customCategory("*DarstAdressInfo")]
        [Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [CustomPropertyGrid.customDescription("*DarstAdressInfo_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        public string DarstAdressInfo
        {
            get
            {
                if (pr_DarstellungAdresse != null)
                {
                    return pr_DarstellungAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        [CustomPropertyGrid.customCategory("*DarstAdressInfo")]
        [CustomPropertyGrid.PropertyOrder(5)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        public bool DarstellungAdresse_Bild_Offset_verwenden
        {
            get
            {
                // Slot 3 of the base-class indexer holds the display address's picture-offset flag.
                return base[3];
            }
            set
            {
                // Slot 3 and the address flag are written together, in the same way the main
                // address pairs with slot 0.
                base[3] = value;
                GlobalFile.SetChangeFlag(true);
                pr_DarstellungAdresse.BildOffset_Verwenden = value;
            }
        }

        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [CustomPropertyGrid.customCategory("*DarstAdressInfo")]
        [TypeConverter(typeof(ArrayIndex_Converter))]
        [CustomPropertyGrid.customDescription("*ArrayItem_desc")]
        [CustomPropertyGrid.PropertyOrder(6)]
        public int DarstellungAdresse_ArrayIndex
        {
            get
            {
                if (pr_DarstellungAdresse != null)
                {
                    return pr_DarstellungAdresse.ArrayIndex;
                }
                return 0;
            }
            set
            {
                // Same by-ref handling as the main address's array index, applied to the display
                // address.
                SetArrayGrenzen(ref pr_DarstellungAdresse, ref value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [CustomPropertyGrid.customCategory("*DarstAdressInfo")]
        [CustomPropertyGrid.PropertyOrder(7)]
        public bool DarstellungAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_DarstellungAdresse != null)
                {
                    return pr_DarstellungAdresse.ArrayIndexOffset_Verwenden;
                }
                return false;
            }
            set
            {
                if (pr_DarstellungAdresse != null)
                {
                    pr_DarstellungAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }


        [CustomPropertyGrid.PropertyOrder(6)]
        [CustomPropertyGrid.customDescription("*AnzeigeAls_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*AnzeigeAls")]
        [TypeConverter(typeof(AnzeigeConverter))]
        public int AnzeigeAls
        {
            get { return pr_AnzeigeAls; }
            set
            {
                // The value is stored before CheckSize runs because CheckSize reads AnzeigeAls.
                // Switching to text mode (0) keeps the current size.
                pr_AnzeigeAls = value;


                if (value > 0)
                {
                    CheckSize();
                }


                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.PropertyOrder(10)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*Passwort")]
        [CustomPropertyGrid.customDescription("*Berechtigung_desc")]
        [TypeConverter(typeof(PasswortConverter))]
        public int Passwort
        {
            get { return pr_Passwort; }
            set
            {
                // GetHTML emits this value as the web field's berechtigung only when project
                // password management is on. A nonzero value there makes a press send an
                // authorization request instead of writing the bit.
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.customDescription("*3DRahmen_desc")]
        [CustomPropertyGrid.PropertyOrder(8)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        public bool Mode3D
        {
            get { return pr_Mode3D; }
            set
            {
                // CheckSize runs immediately because the 3D border adds 4 pixels to the
                // auto-fitted width and height.
                pr_Mode3D = value;
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Editor(typeof(CustomPropertyGrid.ShortCutSelector), typeof(UITypeEditor))]
        [CustomPropertyGrid.PropertyOrder(13)]
        [CustomPropertyGrid.customDescription("*Funktionstaste_desc")]
        [TypeConverter(typeof(ShortCutConverter))]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*Funktionstaste")]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set
            {
                pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.PropertyOrder(14)]
        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*TasterSelbstverriegelung")]
        [TypeConverter(typeof(TasterStatuskontrolleConverter))]
        [CustomPropertyGrid.customDescription("*TasterSelbstverriegelung_desc")]
        public bool Statuskontrolle
        {
            get { return pr_selbstverriegelungAus; }
            set
            {
                // The default constructor sets this to true; the old-format constructor derives it
                // from EinFeld == 0.
                pr_selbstverriegelungAus = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*TasterInverted")]
        [CustomPropertyGrid.PropertyOrder(15)]
        [CustomPropertyGrid.customDescription("*TasterInverted_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Inverted
        {
            get { return pr_inverted; }
            set
            {
                pr_inverted = value;
                GlobalFile.SetChangeFlag(true);
            }
        }


        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*Rotation_desc")]
        [CustomPropertyGrid.DisplayName("*Rotation")]
        [TypeConverter(typeof(RotationConverter))]
        [CustomPropertyGrid.PropertyOrder(10)]
        public int Winkel
        {
            get { return pr_Winkel; }
            set
            {
                // Winkel selects the rotated symbol in GetSymbolFromCache and the text angle in
                // OnPaint. GetHTML turns it into a file suffix: 1 gives _90, 2 gives _180, 3 gives
                // _270.
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [TypeConverter(typeof(TasterAusrichtungConverter))]
        [CustomPropertyGrid.DisplayName("*TextOrder")]
        [CustomPropertyGrid.PropertyOrder(7)]
        [CustomPropertyGrid.customDescription("*Ausrichtung_desc")]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set
            {
                // OnPaint remaps this for DrawStringWordWrapped (0 to 1, 1 to 0, 2 to 2). The web
                // script treats 1 as left, 2 as right and anything else as centered.
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [CustomPropertyGrid.DisplayName("*Auto_Size")]
        [CustomPropertyGrid.PropertyOrder(8)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.customCategory("*Darstellung")]
        [CustomPropertyGrid.customDescription("*Auto_Size_desc")]
        public virtual bool Auto_Size
        {
            get
            {
                return pr_Autosize;
            }
            set
            {
                // Switching on resizes only when the flag actually changes and the field is in
                // symbol mode with a non-negative first symbol. Switching off just clears the flag
                // and keeps the current size. The change flag is raised in both cases.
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

        private void Feld_Taster_SizeChanged(object sender, EventArgs e)
        {
            // Every resize comes back here, including the ones CheckSize makes itself. With
            // Auto_Size on, a manual resize snaps straight back to the symbol size.
            CheckSize();
        }

        public override void CheckSize(bool Forceflag = false)
        {
            // Forceflag lets a caller fit the size once even when Auto_Size is off. Text mode and
            // a negative first symbol never resize.
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                {
                    // The size comes from slot 0's symbol as GetSymbolFromCache returns it for the
                    // current Winkel. Only the width and height are kept.
                    Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    int height = img.Height;
                    int width = img.Width;
                    img = null;


                    // Adds 2 pixels per side for the bevel, the same inset OnPaint uses; a 32×24
                    // symbol gives a 36×28 field.
                    if (pr_Mode3D)
                    {
                        height += 4;
                        width += 4;
                    }

                    // The equality test stops the recursion. Setting Width fires SizeChanged,
                    // which re-enters CheckSize, and that nested call sets Height. The innermost
                    // call then finds both sizes equal and returns.
                    if (this.Width != width || this.Height != height)
                    {
                        this.Width = width;
                        this.Height = height;
                        this.Invalidate();

                        // Moves the selection markers on the open picture to the new bounds; this
                        // is skipped when no picture is open.
                        if (GlobalFile.frmMain0.currentPicture != null) GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                    }
                }
            }
        }

        /// <summary>
        /// the list of colors for the fieldpainting in textmode
        /// </summary>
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



        [Browsable(false)]
        public byte Blinken
        {
            get { return pr_Blinken; }
            set
            {
                pr_Blinken = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Browsable(false)]
        public List<Font> Sprache
        {
            // One font per language. OnPaint indexes this list with AktuelleSprache and GetHTML
            // with the clamped web language.
            get { return pr_Sprache; }
            set
            {
                pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }



        /// <summary>
        /// used to access the SymbolNr values of the SPF file
        /// </summary>
        /// <value>
        /// index 0: SPF SymbolNr[0]; Run-Taste
        /// index 1: SPF not used
        /// index 2: SPF SymbolNr[1]; Pause-Taste gedrückt, Darstellung am Bildschirm
        /// index 3: SPF not used
        /// index 4: SPF SymbolNR[2]; Pause-Taste nicht gedrückt, Darstellung am Bildschirm
        /// index 5: SPF not used
        /// index 6: SPF SymbolNr[3]; Tasterbedienung, 0-Impuls für Darstellung
        /// index 7: SPF not used
        /// </value>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            // Valid slots are 0–7; any other index throws from the array access.
            get { return pr_SymbolNR[index];}
            set
            {
                // Setting a number does not rebuild pr_SymbolName, so callers rebuild the name
                // themselves, as the constructors and setViewSettings do. The setter also resets
                // pr_lastWinkel to 0.
                pr_SymbolNR[index] = value;
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Gets the symbolname that is displayed at a special state
        /// </summary>
        public string get_SymbolName(int index)
        {
            // Returns the path last stored by set_SymbolName; a slot that was never named returns
            // null.
            return pr_SymbolName[index];
        }

        /// <summary>
        /// Sets the symbol of the symbolNumbers array at a special position (STATEID)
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
            // Unlike the other setters, this one does not raise the change flag.
            set { pr_SymbolLoaded = value; }
        }

        /// <summary>
        /// used to access the TextNr values of the SPF file
        /// </summary>
        /// <value>
        /// index 0: SPF TextNr[0]; status 0, Run-Taste
        /// index 1: SPF not used
        /// index 2: SPF TextNr[1]; status 1, Pause-Taste gedrückt, Darstellung am Bildschirm
        /// index 3: SPF not used
        /// index 4: SPF TextNR[2]; status 2, Pause-Taste nicht gedrückt, Darstellung am Bildschirm
        /// index 5: SPF not used
        /// index 6: SPF TextNr[3]; status 3, Tasterbedienung, 0-Impuls für Darstellung
        /// index 7: SPF not used
        /// </value>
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
        /// Initializes a new instance of the Feld_Taster class for a newly inserted field
        /// </summary>
        public Feld_Taster(int pic)
        {
            // Only the arrays and the picture number are set; addresses, colors and fonts stay as
            // the base class leaves them.
            SizeChanged += Feld_Taster_SizeChanged;
            pr_TextNR = new int[8];
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];
            BildNr = pic;
        }

        /// <summary>
        /// Create new Taster
        /// </summary>
        public Feld_Taster()
        {
            SizeChanged += Feld_Taster_SizeChanged;
            pr_TextNR = new int[8];
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];

            FeldName = string.Empty;
            Layer = 0;
            // Both addresses go through their setters. Because the backing fields are still null,
            // no array index is copied, and each zero address is stored only if it passes isValid.
            DarstellungAdresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR(0, 0, 0, 0, 0);
            Funktionstaste = "ohne";
            Statuskontrolle = true;

            // Applies the taster template from fieldDefaults[2]. existingField defaults to false,
            // so the template's size, display mode, symbols and texts are copied along with its
            // look.
            setViewSettings(GlobalFile.fieldDefaults[2]);
        }

        /// <summary>
        /// Initializes a new instance of the Feld_Taster class based on the old format of a field
        /// </summary>
        /// <param name="f">the structure holding the old format</param>
        public Feld_Taster(ref cOldFeldDaten f)
        {
            SizeChanged += Feld_Taster_SizeChanged;
            pr_TextNR = new int[8];
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];

            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Combines two byte-sized text parameters with parameter 5 as the high byte: parameter
            // 4 = 1 and parameter 5 = 2 give 2 * 256 + 1 = 513.
            InfoText = (256 * f.get_TextPara(5)) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layer values outside 0–15 fall back to 0.
            if (f.Layer < 0 || f.Layer > 15)
            {
                Layer = 0;
            }
            else
            {
                Layer = f.Layer;
            }
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = f.FieldGroupableBlocked;

            // Zero placeholders are stored first so the setters below have a previous address to
            // copy from. They also keep both fields non-null if isValid rejects a converted
            // address.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_DarstellungAdresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            DarstellungAdresse = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, f.MinGrenz4, 0);
            // The setters copied the placeholder index into the new addresses, and these two lines
            // overwrite it with the record's values. MinWertAdresse returns the display address,
            // so the second line sets the display address's index.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            // Masking with 128 gives 0 (text) or 128 (symbol). The same bit later decides whether
            // the TextVote values fill the text numbers or the symbol numbers.
            AnzeigeAls = (int)(f.get_TextPara(0) & 128u);

            // These assignments go through the property setters, so each raises the change flag,
            // and Mode3D's setter also runs CheckSize.
            Passwort = f.PassWort;
            Mode3D = f.D3Darst != 0;
            Funktionstaste = f.HotKey.TrimEnd();
            Winkel = f.Winkel;
            Ausrichtung = f.Nachkomma;
            // These two are written straight to the fields, bypassing the setters.
            pr_selbstverriegelungAus = f.EinFeld == 0;
            pr_inverted = f.Offset != 0;

            // Record entries at even indices fill list entries 0–7 (the backgrounds), and odd ones
            // fill entries 8–15 (the foregrounds). Each value is read as ARGB and rebuilt with red
            // and blue swapped and alpha 255, so a stored 0x0000FF, which has blue 255, becomes
            // pure red.
            pr_Farbwahl = new List<Color>();
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[0]).B, Color.FromArgb((int)f[0]).G, Color.FromArgb((int)f[0]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[2]).B, Color.FromArgb((int)f[2]).G, Color.FromArgb((int)f[2]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[4]).B, Color.FromArgb((int)f[4]).G, Color.FromArgb((int)f[4]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[6]).B, Color.FromArgb((int)f[6]).G, Color.FromArgb((int)f[6]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[8]).B, Color.FromArgb((int)f[8]).G, Color.FromArgb((int)f[8]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[10]).B, Color.FromArgb((int)f[10]).G, Color.FromArgb((int)f[10]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[12]).B, Color.FromArgb((int)f[12]).G, Color.FromArgb((int)f[12]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[14]).B, Color.FromArgb((int)f[14]).G, Color.FromArgb((int)f[14]).R));

            // Odd record entries continue the list at index 8 and become the foreground colors for
            // states 0–7.
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[1]).B, Color.FromArgb((int)f[1]).G, Color.FromArgb((int)f[1]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[3]).B, Color.FromArgb((int)f[3]).G, Color.FromArgb((int)f[3]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[5]).B, Color.FromArgb((int)f[5]).G, Color.FromArgb((int)f[5]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[7]).B, Color.FromArgb((int)f[7]).G, Color.FromArgb((int)f[7]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[9]).B, Color.FromArgb((int)f[9]).G, Color.FromArgb((int)f[9]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[11]).B, Color.FromArgb((int)f[11]).G, Color.FromArgb((int)f[11]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[13]).B, Color.FromArgb((int)f[13]).G, Color.FromArgb((int)f[13]).R));
            pr_Farbwahl.Add(Color.FromArgb(255, Color.FromArgb((int)f[15]).B, Color.FromArgb((int)f[15]).G, Color.FromArgb((int)f[15]).R));

            // The editor background starts as the state-0 background.
            BackColor = Farbwahl[0];

            // The record supplies fonts for the first three languages, entries 0–2.
            for (int i = 0; i <= 2; i++)
            {
                pr_Sprache.Add(f.getFont(i));
            }

            // Languages beyond three are padded with a 10-point sans-serif font. The loop runs
            // from 0 to LanguageCount − 4 and so adds LanguageCount − 3 fonts; five languages add
            // two, for five in total.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                int start = 0;
                int end = GlobalFile.glbProject.LanguageCount - 4;
                for (int i = start; i <= end; i++)
                {
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                }
            }

            Blinken = f.FüNull;

            // If bit 128 is clear, the eight TextVote values are text numbers. If it is set, they
            // are symbol numbers written through the indexer, which also raises the change flag.
            if (((f.get_TextPara(0) & 128u) == 0u))
            {
                int start = 0;
                int end = pr_TextNR.Length - 1;

                for (int i = start; i <= end; i++)
                {
                    set_TextNr(i, f.get_TextVote(i));
                }
            }
            else
            {
                int start = 0;
                int end = pr_SymbolNR.Length - 1;
                for (int i = start; i <= end; i++)
                {
                    this[i] = f.get_TextVote(i);
                }
            }

            {
                // Names are rebuilt for all eight slots in either mode. In text mode the symbol
                // numbers are still 0 and give paths ending in 00\00. Strings.Right pads to two
                // digits: 1205 yields 12 and 05, and 5 yields 00 and 05.
                int start = 0;
                int end = pr_SymbolNR.Length - 1;
                for (int i = start; i <= end; i++)
                {
                    int symbol = this[i] / 100;
                    int symbolvariant = this[i] % 100;
                    set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + symbol.ToString(), 2) + "\\" + Strings.Right("00" + symbolvariant.ToString(), 2));
                }
            }

            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                pr_transparent = true;
            }

            // BildOffsetVerwenden is a base member copied from the record. The two array indices
            // are then applied through properties that pass them through SetArrayGrenzen.
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            Hauptadresse_ArrayIndex = f.Offset_Array;
            DarstellungAdresse_ArrayIndex = f.MinGrenz_ArrayIndex;




            // Assigned to the field directly, so no CheckSize runs at this point.
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Handles the painting of the field
        /// </summary>
        /// <param name="pe">Standard type</param>
        protected override void OnPaint(PaintEventArgs pe)
        {
            // A transparent field only switches BackColor and skips DrawEffect; otherwise the
            // effect is drawn from background entry 0 and foreground entry 8.
            if (pr_transparent)
            {
                BackColor = Color.Transparent;
            }
            else
            {
                Graphics graphics = pe.Graphics;
                DrawEffect(ref graphics, Effect, Width, Height, Farbwahl[0], Farbwahl[8]);
            }

            // The editor drawing always shows state 0: colors 0 and 8, text number 0 and symbol
            // slot 0.
            ForeColor = Farbwahl[8];

            int width = this.Width;
            int height = this.Height;


            int border3D_PosX = 0;
            int border3D_PosY = 0;

            // The bevel takes 2 pixels per side, so content starts at (2,2) and loses 4 pixels of
            // width and height; a 40×30 field leaves 36×26.
            if (pr_Mode3D)
            {
                border3D_PosX = 2;
                border3D_PosY = 2;
                width -= 4;
                height -= 4;
            }


            if (AnzeigeAls == 0)
            {
                string fieldtext;

                // Any failure in the lookup, such as a missing key, falls back to FeldInfo. The
                // key pairs text number 0 with AktuelleSprache + 1, while the font below uses
                // AktuelleSprache directly as a list index.
                try
                {
                    var textList = GlobalFile.glbProject.FieldTextList;
                    TextKey key;
                    key = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                    fieldtext = Convert.ToString((textList[key]));
                }
                catch (Exception)
                {
                    fieldtext = FeldInfo;
                }

                int alignment;

                // Remaps Ausrichtung for DrawStringWordWrapped: 0 becomes 1, 1 becomes 0, 2 stays
                // 2, and any other value becomes 1.
                switch (pr_Ausrichtung)
                {
                    case 0:
                        alignment = 1;
                        break;
                    case 1:
                        alignment = 0;
                        break;
                    case 2:
                        alignment = 2;
                        break;
                    default:
                        alignment = 1;
                        break;
                }


                Graphics graphics = pe.Graphics;
                int language = GlobalFile.glbProject.AktuelleSprache;
                // The font is passed by ref and written back, so whatever DrawStringWordWrapped
                // leaves in it replaces this language's entry.
                Font font = pr_Sprache[language];
                DrawStringWordWrapped(ref graphics, fieldtext, border3D_PosX, border3D_PosY, width, height, pr_Farbwahl[8], ref font, alignment, pr_Winkel);
                pr_Sprache[language] = font;
            }
            else if (pr_SymbolNR[0] >= 0)
            {
                // A symbol is drawn only when slot 0 is non-negative and the inner area is
                // positive. With the bevel on, a field 4 pixels wide or narrower has no inner
                // width and shows no symbol.
                if (width > 0 && height > 0)
                {
                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    GlobalFile.DrawImage(pe.Graphics, tmp, border3D_PosX, border3D_PosY, width, height, false);
                    tmp = null;
                }
            }

            if (pr_Mode3D)
            {
                // Square corners, or a rounding that RoundingInvalid rejects, get a hand-drawn
                // bevel: two light lines along the left and top edges and two dark lines along the
                // right and bottom, each pair one pixel apart.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    Pen oPenLight = new Pen(GlobalFile.BorderColorLight, 1.0f);
                    Pen oPenDark = new Pen(GlobalFile.BorderColorDark, 1.0f);
                    Pen oPenLightLight = new Pen(GlobalFile.BorderColorLightLight, 1.0f);
                    Pen oPenDarkDark = new Pen(GlobalFile.BorderColorDarkDark, 1.0f);

                    pe.Graphics.DrawLine(oPenLight, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(oPenLightLight, 1, 0, 1, Height - 1);
                    pe.Graphics.DrawLine(oPenLight, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(oPenLightLight, 1, 1, Width, 1);
                    pe.Graphics.DrawLine(oPenDark, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(oPenDarkDark, Width - 1, 0, Width - 1, Height);
                    pe.Graphics.DrawLine(oPenDark, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(oPenDarkDark, 0, Height - 1, Width, Height - 1);

                    // Pens hold GDI resources, so they are disposed as soon as the bevel is drawn.
                    oPenLight.Dispose();
                    oPenDark.Dispose();
                    oPenLightLight.Dispose();
                    oPenDarkDark.Dispose();

                    oPenLight = null;
                    oPenDark = null;
                    oPenLightLight = null;
                    oPenDarkDark = null;
                }
                else
                {
                    // Rounded corners go to DrawBorder_3D with 2-pixel pens in the light-light and
                    // dark-dark colors and 3-pixel pens in the light and dark colors, passed in
                    // the argument order shown.
                    Pen oPenLight = new Pen(GlobalFile.BorderColorDark, 3.0f);
                    Pen oPenDark = new Pen(GlobalFile.BorderColorLight, 3.0f);
                    Pen oPenLightLight = new Pen(GlobalFile.BorderColorDarkDark, 2.0f);
                    Pen oPendarkDark = new Pen(GlobalFile.BorderColorLightLight, 2.0f);

                    DrawBorder_3D(pe.Graphics, RoundCorners, oPendarkDark, oPenLightLight, oPenDark, oPenLight, Width, Height);

                    oPenLight.Dispose();
                    oPenDark.Dispose();
                    oPenLightLight.Dispose();
                    oPendarkDark.Dispose();

                    oPenLight = null;
                    oPenDark = null;
                    oPenLightLight = null;
                    oPendarkDark = null;
                }
            }

            // The base paint runs last, after the field's own drawing.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Lists and the grid show the localized type name rather than the class name.
            return GlobalFile.Language.GetString("*field_type_taster");
        }


        public static string GetHTMLDefinition()
        {
            // Builds the JavaScript class taster, which each script from GetHTML instantiates and
            // configures. The class calls page-level functions drawEffect, wordWrap, getTextHeight
            // and drawBorder and sends messages through the global ws.
            StringBuilder _HTMLDefinition = null;

            try
            {
                _HTMLDefinition = new StringBuilder();

                var sb = _HTMLDefinition;
                sb.AppendLine("var taster = function(canvas){");
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                // Boolean settings are held as the strings 'true' and 'false', matching what
                // GetHTML writes from lowered C# bool.ToString().
                sb.AppendLine("   this.pvAdr = null;");
                sb.AppendLine("   this.darstAdr = null;");
                sb.AppendLine("   this.ausrichtung = 0;");
                sb.AppendLine("   this.anzeigeAls = 0;");
                sb.AppendLine("   this.winkel = 0;");
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.effekt = 'none';");
                sb.AppendLine("   this.eingabefeld = 'false';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.bg_colors = new Array();");
                sb.AppendLine("   this.fg_colors = new Array();");
                sb.AppendLine("   this.anzeige = new Array();");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.berechtigung = 0;");
                sb.AppendLine("   this.fieldIndex = 0;");
                sb.AppendLine("   this.inverted = 'false';");
                sb.AppendLine("   this.mouseDown = 'false';");
                sb.AppendLine("   this.bitSet = 'false';");
                sb.AppendLine("   this.img = null;");
                sb.AppendLine("   this.statusAdr = null;");
                sb.AppendLine("   this.w=0;");
                sb.AppendLine("   this.h=0;");
                sb.AppendLine("   this.blinken = 0;");
                sb.AppendLine("   this.blinkState = 'false';");
                sb.AppendLine();
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();
                sb.AppendLine("   this.draw = function(){");
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();
                // A status value with bit 4 set leaves the field blank: the canvas has just been
                // cleared and drawing stops here.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       var anzeigeIndex = 0;");
                // The display address value chooses the state and is clamped to 0–7, so 9 draws
                // state 7 and −2 draws state 0. Without a display address, state 0 is used.
                sb.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
                sb.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert, 10);");
                sb.AppendLine();
                sb.AppendLine("       if (anzeigeIndex < 0)");
                sb.AppendLine("           anzeigeIndex = 0;");
                sb.AppendLine("       else if (anzeigeIndex > 7)");
                sb.AppendLine("           anzeigeIndex = 7;");
                sb.AppendLine();
                // Blinking swaps the background and foreground of the current state, both for
                // plain fills and for effects.
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           if (this.effekt == 'none'){");
                sb.AppendLine("               if (this.blinkState == 'false')");
                sb.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
                sb.AppendLine("               else");
                sb.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
                sb.AppendLine();
                sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               if (this.blinkState == 'false')");
                sb.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                sb.AppendLine("               else");
                sb.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.fg_colors[anzeigeIndex], this.bg_colors[anzeigeIndex]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine();
                sb.AppendLine("       switch (this.anzeigeAls){");
                sb.AppendLine("           case 0:");
                sb.AppendLine("               context.font = this.font;");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine();
                sb.AppendLine("               var w = canv.width;");
                sb.AppendLine("               var h = canv.height;");
                sb.AppendLine();
                // Winkel 1 rotates −90°, 2 rotates 180° and 3 rotates +90° about the canvas
                // center. For 1 and 3, width and height swap so the text wraps along the rotated
                // edge.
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
                sb.AppendLine("               if (this.blinkState == 'false')");
                sb.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
                sb.AppendLine("               else");
                sb.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
                sb.AppendLine();
                // Text is vertically centered on h/2. The x position is 2 pixels in for left, 2
                // pixels short of the right edge for right, and the middle otherwise.
                sb.AppendLine("               switch (this.ausrichtung){");
                sb.AppendLine("                       case 1:");
                sb.AppendLine("                               context.textAlign = 'left';");
                sb.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       case 2:");
                sb.AppendLine("                               context.textAlign = 'right';");
                sb.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w - 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       default:");
                sb.AppendLine("                               context.textAlign = 'center';");
                sb.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sb.AppendLine("                               break;");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               if (this.winkel > 0)");
                sb.AppendLine("                       context.restore();");
                sb.AppendLine();
                sb.AppendLine("               break;");
                sb.AppendLine();
                sb.AppendLine("           default:");
                // Symbol mode draws the loaded image, inset 2 pixels per side when the 3D border
                // is on, the same inset OnPaint uses.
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
                // drawBorder receives 'true' while the button is not held and 'false' while it is,
                // so a press changes the border drawing.
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           if (this.mouseDown == 'false')");
                sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                sb.AppendLine("           else");
                sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // A status value with bit 8 or bit 16 set lays a translucent black fill over the
                // drawn field.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Text mode redraws at once. Symbol mode creates the Image on the first call,
                // points it at the current state's file and draws from onload, so the canvas
                // updates only after loading; an empty entry clears src and draws immediately.
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       if (this.anzeigeAls == 0){");
                sb.AppendLine("           this.draw();");
                sb.AppendLine("       }else{");
                sb.AppendLine("           var anzeigeIndex = 0;");
                sb.AppendLine("           if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
                sb.AppendLine("               anzeigeIndex = parseInt(this.darstAdr.wert, 10);");
                sb.AppendLine();
                sb.AppendLine("           if (anzeigeIndex < 0)");
                sb.AppendLine("               anzeigeIndex = 0;");
                sb.AppendLine("           else if (anzeigeIndex > 7)");
                sb.AppendLine("               anzeigeIndex = 7;");
                sb.AppendLine();
                sb.AppendLine("           if (this.img == null){");
                sb.AppendLine("               this.img = new Image();");
                sb.AppendLine("               this.img.src = this.anzeige[anzeigeIndex];");
                sb.AppendLine("               this.img.onload = function(){");
                sb.AppendLine("                   //that.draw();");
                sb.AppendLine("               };");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.anzeige[anzeigeIndex]!=null   &&this.anzeige[anzeigeIndex].length>0) {");
                sb.AppendLine("               this.img.src = this.anzeige[anzeigeIndex];");
                sb.AppendLine("               this.img.onload = function(){");
                sb.AppendLine("                   that.draw();");
                sb.AppendLine("               };");
                sb.AppendLine("           }else{");
                sb.AppendLine("               this.img.src = '';");
                sb.AppendLine("               that.draw();");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Each address that has bits applies the picture offsets and is appended as '$'
                // plus its string. A single REGPV message carrying the field index registers them
                // all, and nothing is sent when none qualify.
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sb.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.darstAdr != null && this.darstAdr.bitanzahl > 0){");
                sb.AppendLine("               this.darstAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.darstAdr.toString();");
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
                // Messages have the form address=value. A message that does not split into exactly
                // two parts, such as one with a second '=', is ignored; a match on any of the
                // three addresses stores the value as a float. No redraw happens here.
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                sb.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               if ((this.darstAdr != null) && (split[0] == this.darstAdr.toString()))");
                sb.AppendLine("                   this.darstAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // The state comes from the display address, falling back to the main address, and
                // is clamped to 0–7. If that state's bit is set in blinken, blinkState toggles and
                // the field refreshes: blinken 5 (bits 0 and 2) with state 2 gives 4 & 5 = 4,
                // which toggles. Otherwise a field left swapped is switched back once.
                sb.AppendLine("   this.blink = function(){");
                sb.AppendLine("       var anzeigeIndex = 0;");
                sb.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
                sb.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert , 10);");
                sb.AppendLine("       else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sb.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert , 10);");
                sb.AppendLine();
                sb.AppendLine("       if (anzeigeIndex < 0)");
                sb.AppendLine("           anzeigeIndex = 0;");
                sb.AppendLine("       else if (anzeigeIndex > 7)");
                sb.AppendLine("           anzeigeIndex = 7;");
                sb.AppendLine();
                sb.AppendLine("       if ((this.blinken & Math.pow(2,anzeigeIndex)) > 0){");
                sb.AppendLine("           if (this.blinkState == 'true')");
                sb.AppendLine("               this.blinkState = 'false';");
                sb.AppendLine("           else");
                sb.AppendLine("               this.blinkState = 'true';");
                sb.AppendLine();
                sb.AppendLine("           this.refresh();");
                sb.AppendLine("       }else{");
                sb.AppendLine("           if (this.blinkState == 'true'){");
                sb.AppendLine("               this.blinkState = 'false';");
                sb.AppendLine("               this.refresh();");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                sb.AppendLine();
                // Writes 1 to the main address, or 0 when inverted, and records bitSet so that
                // release knows to reset the bit. Without ws or without an address that has bits,
                // nothing happens.
                sb.AppendLine("   this.setBit = function(){");
                sb.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sb.AppendLine("           if (this.inverted == 'true')");
                sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '=0', yy));");
                sb.AppendLine("           else");
                sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '=1', yy));");
                sb.AppendLine();
                sb.AppendLine("           this.bitSet = 'true';");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                sb.AppendLine("   this.resetBit = function(){");
                sb.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sb.AppendLine("           if (this.inverted == 'true')");
                sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '=1', yy));");
                sb.AppendLine("           else");
                sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '=0', yy));");
                sb.AppendLine();
                sb.AppendLine("           this.bitSet = 'false';");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Writes the bit according to mouseDown at the moment it runs: it sets the bit
                // while the button is still held and resets it otherwise.
                sb.AppendLine("   this.AccessGranted = function(){");
                sb.AppendLine("       if (this.mouseDown == 'true')");
                sb.AppendLine("           this.setBit();");
                sb.AppendLine("       else");
                sb.AppendLine("           this.resetBit();");
                sb.AppendLine("   }");
                sb.AppendLine();
                // A status value with bit 1 or bit 16 set blocks all press, release and leave
                // handling.
                sb.AppendLine("   function mouseEvent(e, type){");
                sb.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       switch(type){");
                sb.AppendLine("           case 'down':");
                sb.AppendLine("               e.preventDefault();");
                sb.AppendLine();
                sb.AppendLine("               that.mouseDown = 'true';");
                sb.AppendLine("               if (that.border3D == 'true') that.draw();");
                // With berechtigung 0 the bit is written at once. Otherwise a CHECKAUTHORIZATION
                // message with the permission level and field index is sent, and no bit is written
                // here.
                sb.AppendLine("               if (that.berechtigung == 0)");
                sb.AppendLine("                   that.setBit();");
                sb.AppendLine("               else");
                sb.AppendLine("                   ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                sb.AppendLine();
                sb.AppendLine("               break;");
                sb.AppendLine("           case 'up':");
                sb.AppendLine("                   that.mouseDown = 'false';");
                sb.AppendLine("                   if (that.border3D == 'true') that.draw();");
                // Release resets the bit only if this press set it; bitSet is cleared before
                // resetBit runs.
                sb.AppendLine("                   if (that.bitSet == 'true'){");
                sb.AppendLine("                       that.bitSet = 'false';");
                sb.AppendLine("                       that.resetBit();");
                sb.AppendLine("                   }");
                sb.AppendLine("               break;");
                // Leaving the canvas while the button is held counts as a release; leaving without
                // a press does nothing.
                sb.AppendLine("           case 'out':");
                sb.AppendLine("               if (that.mouseDown == 'true'){");
                sb.AppendLine("                   that.mouseDown = 'false';");
                sb.AppendLine("                   if (that.border3D == 'true') that.draw();");
                sb.AppendLine("                   if (that.bitSet == 'true'){");
                sb.AppendLine("                       that.bitSet = 'false';");
                sb.AppendLine("                       that.resetBit();");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine("               break;");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // These handlers are assigned to the canvas, where this would be the canvas, so
                // mouseEvent reaches the instance through the captured that.
                sb.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                sb.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                sb.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                sb.AppendLine();
                sb.AppendLine("};");
                sb.AppendLine();
                // Touch start and touch end reuse the mouse down and up handlers; no touch event
                // is mapped to mouseout.
                sb.AppendLine("taster.prototype.addMouseEventHandler = function(canv){");
                sb.AppendLine("   canv.onmousedown = this.mousedown;");
                sb.AppendLine("   canv.onmouseup = this.mouseup;");
                sb.AppendLine("   canv.onmouseout = this.mouseout;");
                sb.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                sb.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                sb.AppendLine("}");
                sb = null;
            }
            catch (Exception)
            {
            }

            return _HTMLDefinition.ToString();
        }

        /// <summary>
        /// Emits a positioned div and an inline script that creates a taster on a canvas of the
        /// field's size, then fills in its settings, addresses and state entries. xOffset and
        /// yOffset shift the position, and the three Offset_ parameters feed addresses that use
        /// picture offsets. Any exception yields an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder _HTML = null;
            string strEffect = null;
            string strAngle = null;

            try
            {
                _HTML = new StringBuilder();
                strEffect = string.Empty;

                // The web language is one-based here. Language 1 takes font 0, and the index is
                // clamped to the list, so language 5 with three fonts takes font 2 and language 0
                // takes font 0.
                var font = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
                if (font.Bold)
                {
                    strEffect += "Bold ";
                }
                if (font.Italic)
                {
                    strEffect += "Italic ";
                }
                // Produces a CSS-style font string; a bold, non-italic 10.4-point Arial gives Bold
                // 10pt Arial.
                strEffect += Math.Round(font.Size).ToString() + "pt ";
                strEffect += font.Name;

                // Winkel 1, 2 and 3 map to the suffixes _90, _180 and _270 in the symbol file
                // names; 0 or any other value uses the unrotated file.
                switch (pr_Winkel - 1)
                {
                    case 0:
                        strAngle = "_90";
                        break;
                    case 1:
                        strAngle = "_180";
                        break;
                    case 2:
                        strAngle = "_270";
                        break;
                    default:
                        strAngle = string.Empty;
                        break;
                }

                var sb = _HTML;
                sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, true));
                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + Width.ToString() + ";");
                sb.AppendLine("           canvas.height = " + Height.ToString() + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new taster(canvas);");
                // Booleans are lowered to 'true' or 'false' strings for the script's comparisons.
                // Effect is lowered the same way, and the script treats 'none' as a plain fill.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].ausrichtung = " + pr_Ausrichtung.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_Winkel.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + strEffect + "';");
                // Entries 0–7 become the backgrounds per state and 8–15 the foregrounds, so the
                // list must hold at least 16 colors.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[0] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[0]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[1] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[1]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[2] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[2]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[3] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[3]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[4] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[4]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[5] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[5]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[6] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[6]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[7] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[7]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[0] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[8]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[1] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[9]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[2] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[10]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[3] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[11]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[4] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[12]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[5] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[13]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[6] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[14]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[7] = '" + GlobalFile.GetHTMLColor(pr_Farbwahl[15]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + pr_AnzeigeAls.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].inverted = '" + pr_inverted.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].blinken = " + pr_Blinken.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");

                // Only fields with a nonzero blink mask join blinkFieldList.
                if (pr_Blinken != 0)
                {
                    sb.AppendLine("           blinkFieldList[blinkFieldCount] = " + fieldIndex.ToString() + ";");
                    sb.AppendLine("           blinkFieldCount += 1;");
                }

                // Without password management, berechtigung stays at the script default of 0, so
                // presses write the bit without an authorization request.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                {
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + pr_Passwort.ToString() + ";");
                }


                // An address without bits is left out, and the script then treats it as absent.
                // With BildOffset_Verwenden, the picture offsets are built into the web address
                // string, and both offset flags are passed on as strings.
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
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureArrayOffset = '" + Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }


                if (DarstellungAdresse != null && DarstellungAdresse.BitAnzahl > 0)
                {
                    if (DarstellungAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].darstAdr = new PVAdr(" + DarstellungAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].darstAdr = new PVAdr(" + DarstellungAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].darstAdr.usePictureOffset = '" + DarstellungAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].darstAdr.usePictureArrayOffset = '" + DarstellungAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // StatusAdresse belongs to the base class. In the script its value hides the
                // field, darkens it or blocks input, depending on which bits are set.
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

                // Text mode writes all eight texts for the web language, escaped with
                // JavaScriptStringEncode so that quotes cannot end the string literal. This key
                // uses the web language number unchanged, while the font above used it minus one.
                if (pr_AnzeigeAls == 0)
                {
                    {
                        int i = 0;
                        do
                        {
                            sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = '" + System.Web.HttpUtility.JavaScriptStringEncode(Convert.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(get_TextNr(i), GlobalFile.glbProject.webRemoteSettings.language)])) + "';");
                            i += 1;
                        } while (!(i > 7));
                    }
                }
                else
                {
                    {
                        int i = 0;
                        do
                        {
                            // Negative symbol numbers leave their slot unset. Other numbers give
                            // paths such as Symbols/12/05_90.png for 1205 at Winkel 1.
                            if (pr_SymbolNR[i] >= 0)
                            {
                                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + i.ToString() + "] = 'Symbols/" + Strings.Format(pr_SymbolNR[i] / 100, "00") + "/" + Strings.Format(pr_SymbolNR[i] % 100, "00") + strAngle + ".png';");
                            }
                            i += 1;
                        } while (!(i > 7));
                    }
                }

                // Mouse and touch handlers are attached only when the project allows web input;
                // otherwise the field only displays.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                {
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");
                }
                // The closing refresh draws the first frame; in symbol mode that happens once the
                // image has loaded.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");
                sb = null;
            }
            catch (Exception)
            {
                return string.Empty;
            }
            finally
            {
                strEffect = null;
                strAngle = null;
            }

            if ((_HTML != null))
            {
                return _HTML.ToString();
            }
            return string.Empty;
        }

        /// <summary>
        /// Copies the look from a template field and ignores anything that is not a Feld_Taster.
        /// With existingField true, this field keeps its size, display mode, angle, symbols and
        /// texts. Errors are logged rather than thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_Taster)
                {
                    Feld_Taster fld = (Feld_Taster)tmp;

                    if (!existingField)
                    {
                        Width = fld.Width;
                        Height = fld.Height;
                        pr_AnzeigeAls = fld.AnzeigeAls;
                        pr_Winkel = fld.Winkel;

                        {
                            int start = 0;
                            int end = pr_SymbolNR.Length - 1;

                            for (int i = start; i <= end; i++)
                            {
                                // Numbers are written straight to the arrays, bypassing the
                                // indexer, so the symbol names are rebuilt here in the same loop.
                                pr_SymbolNR[i] = fld[i];
                                pr_TextNR[i] = fld.get_TextNr(i);

                                int symbol = pr_SymbolNR[i] / 100;
                                int symbolvariant = pr_SymbolNR[i] % 100;
                                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + symbol.ToString(), 2) + "\\" + Strings.Right("00" + symbolvariant.ToString(), 2));
                            }
                        }
                    }

                    pr_Mode3D = fld.Mode3D;
                    pr_Ausrichtung = fld.Ausrichtung;
                    pr_transparent = fld.Transparent;
                    RoundCorners = fld.RoundCorners;
                    Effect = fld.Effect;

                    pr_Farbwahl = new List<Color>();
                    int colorStart = 0;
                    int colorEnd = fld.Farbwahl.Count - 1;
                    int colorIndex;

                    for (colorIndex = colorStart; colorIndex <= colorEnd; colorIndex++)
                    {
                        // Each color is copied with its alpha forced to 255, so a transparent
                        // template color arrives opaque.
                        pr_Farbwahl.Add(Color.FromArgb(255, fld.Farbwahl[colorIndex]));
                    }

                    BackColor = Farbwahl[0];

                    int fontStart = 0;
                    int fontEnd = fld.Sprache.Count - 1;
                    int fontIndex;
                    // The fonts replace whatever pr_Sprache contained before.
                    pr_Sprache = new List<Font>();
                    for (fontIndex = fontStart; fontIndex <= fontEnd; fontIndex++)
                    {
                        // The new list holds the template's own Font instances.
                        pr_Sprache.Add(fld.Sprache[fontIndex]);
                    }

                    // Languages beyond the template's fonts get a font built from RemoteZusatz for
                    // that language when its entry is non-empty, and a 10-point sans-serif
                    // otherwise. Three template fonts and five languages fill entries 3 and 4.
                    if (GlobalFile.glbProject.LanguageCount > fld.Sprache.Count)
                    {
                        int start = fld.Sprache.Count;
                        int end = GlobalFile.glbProject.LanguageCount - 1;
                        int i;
                        for (i = start; i <= end; i++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i] != null && !Strings.Equals(GlobalFile.glbProject.RemoteZusatz[i], string.Empty))
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                            }
                        }
                    }
                    fld = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog((ex).ToString());
            }
        }
    }
}
