/*
 * Defines a picture field that shows one of eight symbol images, with addresses that drive the
 * symbol choice, X and Y position, width and height, both in the desktop editor and as generated
 * web page script. Each address property checks a new PVADR with isValid before storing it and
 * raises the global change flag; hidden alias properties carry the old array index across a
 * replacement. Symbol numbers are integers whose quotient and remainder by 100 pick a folder and a
 * file, and the names are rebuilt from them whenever numbers are copied in. CheckSize and OnPaint
 * share one 3D rule: the control is 4 pixels larger than the symbol, and the image is drawn 2
 * pixels in. GetHTML emits a script that creates an instance of the class written by
 * GetHTMLDefinition, fills in its addresses and image list, and calls refresh.
 */
using System;
using System.Text;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;
using BrowsableAttribute = System.ComponentModel.BrowsableAttribute;
using TypeConverterAttribute = System.ComponentModel.TypeConverterAttribute;
using EditorAttribute = System.ComponentModel.EditorAttribute;
using BooleanConverter = System.ComponentModel.BooleanConverter;
namespace ValvoTra
{
    /// <summary>
    /// Derives from Feld. The int indexer declared below hides the base indexer, so in this class
    /// this[i] means symbol numbers while base[i] still holds the per-address offset flags.
    /// </summary>
    public class Feld_SymbolAnimation : Feld
    {
        /// <summary>
        /// Address whose value selects the symbol; the web script clamps that value to slots 0 to
        /// 7.
        /// </summary>
        private PVADR pr_Symbol;
        /// <summary>
        /// Addresses whose values the web script adds to the stored left and top; each is exposed
        /// under a visible name and a hidden alias.
        /// </summary>
        private PVADR pr_XPosition;
        private PVADR pr_YPosition;
        /// <summary>
        /// Addresses whose values the web script adds to the stored width and height.
        /// </summary>
        private PVADR pr_Breite;
        private PVADR pr_Höhe;

        /// <summary>
        /// When set, a border is drawn and 2 pixels on each side are kept free for it.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// Eight symbol numbers; 1203 means folder 12 and file 03. Only slot 0 is drawn in the
        /// editor, and a negative slot 0 turns off both drawing and auto-sizing.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Paths built from pr_SymbolNR under GlobalFile.SymbolPath and kept in step by the
        /// constructors and setViewSettings; slot 0 is the key looked up in the symbol cache.
        /// </summary>
        private string[] pr_SymbolName;
        /// <summary>
        /// Set and read only through SymbolLoaded.
        /// </summary>
        private bool pr_SymbolLoaded;
        #region Properties
        /// <summary>
        /// Both overrides only hide the inherited settings from the property grid; the storage
        /// stays in the base class.
        /// </summary>
        [Browsable(false)]
        public override FieldEffect Effect { get => base.Effect; set => base.Effect = value; }
        [Browsable(false)]
        public override int RoundCorners { get => base.RoundCorners; set => base.RoundCorners = value; }

        #region Symbolwahl PV/GR
        /// <summary>
        /// Main symbol address, shown first in its category.
        /// </summary>
        [customCategory("*AdressInfoSymbol"),
            DisplayName("*Adresse"), PropertyOrder(1),
            customDescription("*Symbolwahl_desc")]
        public PVADR Symbol
        {
            get => pr_Symbol;
            set
            {
                // A rejected value leaves the old address in place and does not set the change
                // flag; this setter uses the Hauptadresse restriction.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    pr_Symbol = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbol"),
            DisplayName("*GlbName"),
            PropertyOrder(2),
            customDescription("*AdressInfoSymbol_desc"),
            TypeConverter(typeof(PVNameConverter)),
            Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfoSymbol
        {
            get
            {
                // Returns empty text while no address is set, so the grid row can be shown before
                // any address exists.
                return pr_Symbol == null ? string.Empty : pr_Symbol.getInfo;
            }
        }

        /// <summary>
        /// Hidden alias for the same field as Symbol. Unlike Symbol, it validates with the
        /// Nebenadresse restriction and keeps the array index of the address it replaces.
        /// </summary>
        [Browsable(false)]
        public PVADR Adresse
        {
            get => pr_Symbol;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    // Copies the current array index onto the new address, so index 3 is still 3
                    // after the swap; skipped while no address exists yet.
                    if (pr_Symbol != null)
                        value.ArrayIndex = pr_Symbol.ArrayIndex;
                    pr_Symbol = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbol"),
            DisplayName("*Bild_Offset_verwenden"),
            PropertyOrder(3),
            customDescription("*Bild_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            // The flag lives in slot 0 of the base class bool indexer; slots 1 to 4 belong to X,
            // Y, width and height, in that order.
            get => base[0];
            set
            {
                // Stored in the base slot and also mirrored onto the address object, because
                // GetHTML reads the address's own BildOffset_Verwenden to decide whether picture
                // offsets are applied.
                base[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Symbol.BildOffset_Verwenden = value;
            }
        }
        [customCategory("*AdressInfoSymbol"),
            DisplayName("*ArrayItem"),
            PropertyOrder(4),
            customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                // Reports 0 while no address exists.
                if (pr_Symbol != null)
                    return pr_Symbol.ArrayIndex;
                return 0;
            }
            // Delegates to the inherited SetArrayGrenzen and passes the field by reference, so
            // that method works on the stored address itself.
            set => SetArrayGrenzen(ref pr_Symbol, ref value);
        }
        [customCategory("*AdressInfoSymbol"),
            DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(5),
            customDescription("*Array_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            // Reads false while no address exists.
            get => pr_Symbol == null ? default : pr_Symbol.ArrayIndexOffset_Verwenden;
            set
            {
                // With no address the value is dropped and the change flag is not set.
                if (pr_Symbol != null)
                {
                    pr_Symbol.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion

        #region X-Position
        [customCategory("*AdressInfoSymbolX"),
            DisplayName("*Adresse"), PropertyOrder(3),
            customDescription("*X-Pos_desc")]
        public PVADR XPosition
        {
            get => pr_XPosition;
            set
            {
                // Same Nebenadresse check as the other secondary addresses; the value is stored
                // only if it passes.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_XPosition = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolX"),
            DisplayName("*GlbName"),
            PropertyOrder(4),
            TypeConverter(typeof(PVNameConverter)),
            Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
            customDescription("*AdressInfoSymbolX_desc")]
        public string AdressInfoSymbolX
        {
            get
            {
                // Same empty-text fallback as AdressInfoSymbol.
                return pr_XPosition == null ? string.Empty : pr_XPosition.getInfo;
            }
        }

        /// <summary>
        /// Hidden alias for pr_XPosition; after carrying the old array index over, it writes the
        /// field directly.
        /// </summary>
        [Browsable(false)]
        public PVADR MinWertAdresse
        {
            get => pr_XPosition;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_XPosition != null)
                        value.ArrayIndex = pr_XPosition.ArrayIndex;
                    pr_XPosition = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolX"),
            DisplayName("*Bild_Offset_verwenden"),
            PropertyOrder(5),
            customDescription("*Bild_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            // Slot 1 of the base flags.
            get => base[1];
            set
            {
                base[1] = value;
                GlobalFile.SetChangeFlag(true);
                pr_XPosition.BildOffset_Verwenden = value;
            }
        }
        [customCategory("*AdressInfoSymbolX"),
            DisplayName("*ArrayItem"),
            PropertyOrder(6),
            customDescription("*ArrayItem_desc")]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_XPosition != null)
                    return pr_XPosition.ArrayIndex;
                return 0;
            }
            // Same bounds handling as the symbol index, applied to the X address.
            set => SetArrayGrenzen(ref pr_XPosition, ref value);
        }
        [customCategory("*AdressInfoSymbolX"),
            DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(7),
            customDescription("*Array_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get => pr_XPosition == null ? default : pr_XPosition.ArrayIndexOffset_Verwenden;
            set
            {
                // Ignored without an address, as for the symbol.
                if (pr_XPosition != null)
                {
                    pr_XPosition.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion

        #region Y-Position
        [customCategory("*AdressInfoSymbolY"),
            DisplayName("*Adresse"), PropertyOrder(5),
            customDescription("*Y-Pos_desc")]
        public PVADR YPosition
        {
            get => pr_YPosition;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_YPosition = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolY"),
            DisplayName("*GlbName"),
            PropertyOrder(6),
            TypeConverter(typeof(PVNameConverter)),
            Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
            customDescription("*AdressInfoSymbolY_desc")]
        public string AdressInfoSymbolY
        {
            get
            {
                // Same empty-text fallback as AdressInfoSymbol.
                return pr_YPosition == null ? string.Empty : pr_YPosition.getInfo;
            }
        }

        /// <summary>
        /// Hidden alias that reads and writes through YPosition, so a new address is validated here
        /// and checked again by the YPosition setter before it is stored.
        /// </summary>
        [Browsable(false)]
        public PVADR MaxWertAdresse
        {
            get => YPosition;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    // Reads the current index through YPosition, which returns the same field.
                    if (YPosition != null)
                        value.ArrayIndex = YPosition.ArrayIndex;
                    YPosition = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolY"),
            DisplayName("*Bild_Offset_verwenden"),
            PropertyOrder(7),
            customDescription("*Bild_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            // Slot 2 of the base flags.
            get => base[2];
            set
            {
                base[2] = value;
                GlobalFile.SetChangeFlag(true);
                pr_YPosition.BildOffset_Verwenden = value;
            }
        }
        [customCategory("*AdressInfoSymbolY"),
            DisplayName("*ArrayItem"),
            PropertyOrder(8),
            customDescription("*ArrayItem_desc")]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_YPosition != null)
                    return pr_YPosition.ArrayIndex;
                return 0;
            }
            // Same bounds handling as the symbol index, applied to the Y address.
            set => SetArrayGrenzen(ref pr_YPosition, ref value);
        }
        [customCategory("*AdressInfoSymbolY"),
            DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(9),
            customDescription("*Array_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get => pr_YPosition == null ? default : pr_YPosition.ArrayIndexOffset_Verwenden;
            set
            {
                if (pr_YPosition != null)
                {
                    pr_YPosition.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }

        }
        #endregion

        #region Width
        [customCategory("*AdressInfoSymbolWidth"),
            DisplayName("*Adresse"), PropertyOrder(7),
            customDescription("*Width_desc")]
        public PVADR Breite
        {
            get => pr_Breite;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_Breite = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolWidth"),
            DisplayName("*GlbName"),
            PropertyOrder(8),
            TypeConverter(typeof(PVNameConverter)),
            Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
            customDescription("*AdressInfoSymbolWidth_desc")]
        public string AdressInfoSymbolWidth
        {
            get
            {
                // Same empty-text fallback as AdressInfoSymbol.
                return pr_Breite == null ? string.Empty : pr_Breite.getInfo;
            }
        }

        /// <summary>
        /// Hidden alias routed through Breite, so, like MaxWertAdresse, a new value is validated
        /// twice.
        /// </summary>
        [Browsable(false)]
        public PVADR MinGWAdresse
        {
            get => Breite;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (Breite != null)
                        value.ArrayIndex = Breite.ArrayIndex;
                    Breite = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolWidth"),
            DisplayName("*Bild_Offset_verwenden"),
            PropertyOrder(9),
            customDescription("*Bild_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MinGWAdresse_Bild_Offset_verwenden
        {
            // Slot 3 of the base flags.
            get => base[3];
            set
            {
                base[3] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Breite.BildOffset_Verwenden = value;
            }
        }
        [customCategory("*AdressInfoSymbolWidth"),
            DisplayName("*ArrayItem"),
            PropertyOrder(10),
            customDescription("*ArrayItem_desc")]
        public int MinGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_Breite != null)
                    return pr_Breite.ArrayIndex;
                return 0;
            }
            // Same bounds handling as the symbol index, applied to the width address.
            set => SetArrayGrenzen(ref pr_Breite, ref value);
        }
        [customCategory("*AdressInfoSymbolWidth"),
            DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(11),
            customDescription("*Array_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MinGWAdresse_ArrayIndexOffset_Verwenden
        {
            get => pr_Breite == null ? default : pr_Breite.ArrayIndexOffset_Verwenden;
            set
            {
                if (pr_Breite != null)
                {
                    pr_Breite.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion

        #region Height
        [customCategory("*AdressInfoSymbolHeight"),
            DisplayName("*Adresse"), PropertyOrder(9),
            customDescription("*Height_desc")]
        public PVADR Höhe
        {
            get => pr_Höhe;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_Höhe = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolHeight"),
            DisplayName("*GlbName"),
            PropertyOrder(10),
            TypeConverter(typeof(PVNameConverter)),
            Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
            customDescription("*AdressInfoSymbolHeight_desc")]
        public string AdressInfoSymbolHeight
        {
            get
            {
                return pr_Höhe == null ? string.Empty : pr_Höhe.getInfo;
            }
        }
        
        /// <summary>
        /// Hidden alias routed through Höhe, with the same double validation.
        /// </summary>
        [Browsable(false)]
        public PVADR MaxGWAdresse
        {
            get => Höhe;
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (Höhe != null)
                        value.ArrayIndex = Höhe.ArrayIndex;
                    Höhe = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfoSymbolHeight"),
            DisplayName("*Bild_Offset_verwenden"),
            PropertyOrder(11),
            customDescription("*Bild_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MaxGWAdresse_Bild_Offset_verwenden
        {
            // Slot 4 of the base flags, the last slot this class uses.
            get => base[4];
            set
            {
                base[4] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Höhe.BildOffset_Verwenden = value;
            }
        }
        [customCategory("*AdressInfoSymbolHeight"),
            DisplayName("*ArrayItem"),
            PropertyOrder(12),
            customDescription("*ArrayItem_desc")]
        public int MaxGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_Höhe != null)
                    return pr_Höhe.ArrayIndex;
                return 0;
            }
            // Same bounds handling as the symbol index, applied to the height address.
            set => SetArrayGrenzen(ref pr_Höhe, ref value);
        }
        [customCategory("*AdressInfoSymbolHeight"),
            DisplayName("*Array_Offset_verwenden"),
            PropertyOrder(13),
            customDescription("*Array_Offset_verwenden_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool MaxGWAdresse_ArrayIndexOffset_Verwenden
        {
            get => pr_Höhe == null ? default : pr_Höhe.ArrayIndexOffset_Verwenden;
            set
            {
                if (pr_Höhe != null)
                {
                    pr_Höhe.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion

        #region Verwalten / lesen / schreiben
        [customCategory("*Darstellung"),
            DisplayName("*Auto_Size"), PropertyOrder(8),
            customDescription("*Auto_Size_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public virtual bool Auto_Size
        {
            // Reads the inherited pr_Autosize field.
            get
            {
                return pr_Autosize;
            }
            set
            {
                // Turning auto-size on resizes at once only when the value actually changes and
                // slot 0 holds a symbol; turning it off keeps the current size.
                if (value)
                {
                    if (value != pr_Autosize)
                    {
                        pr_Autosize = value;
                        if (pr_SymbolNR[0] >= 0)
                            CheckSize();
                    }
                }
                else
                {
                    pr_Autosize = value;
                }
                // The change flag is raised even when the value did not change.
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Every resize, including one made by CheckSize itself, calls CheckSize again; that second
        /// pass finds the size already matching and stops.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }

        /// <summary>
        /// Forceflag resizes even with Auto_Size off. Sets the control to the size of the slot 0
        /// symbol, plus 4 in 3D mode: a 32 by 24 symbol gives 36 by 28, which matches the 2-pixel
        /// inset in OnPaint.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (pr_SymbolNR[0] >= 0)
                {
                    // The image is read only for its dimensions, and the reference is dropped
                    // right after.
                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(0), 0, true);
                    int newH = tmp.Height;
                    int newW = tmp.Width;
                    tmp = null;

                    if (pr_Mode3D)
                    {
                        newH += 4;
                        newW += 4;
                    }
                    // Writes the size only when it differs, which keeps the SizeChanged handler
                    // from looping.
                    if (this.Width != newW || this.Height != newH)
                    {
                        this.Width = newW;
                        this.Height = newH;
                        this.Invalidate();
                        // Tells the open picture to move its selection markers to the new bounds;
                        // skipped when no picture is open.
                        if (GlobalFile.frmMain0.currentPicture != null)
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                    }
                }
            }
        }
        [customCategory("*Darstellung"),
            DisplayName("*3DRahmen"), PropertyOrder(11),
            customDescription("*3DRahmen_desc"),
            TypeConverter(typeof(BooleanConverter))]
        public bool Mode3D
        {
            get
            {
                return (pr_Mode3D);
            }
            set
            {
                // The CheckSize call resizes at once when Auto_Size is on, because the border
                // changes the needed size by 4 pixels.
                pr_Mode3D = value;
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Named SymbolNr for languages that use the indexer name. Valid indices are 0 to 7, and
        /// any other index throws IndexOutOfRangeException from the array. Each write raises the
        /// change flag.
        /// </summary>
        [IndexerName("SymbolNr"), Browsable(false)]
        public new int this[int index]
        {
            get
            {
                return pr_SymbolNR[index];
            }
            set
            {
                pr_SymbolNR[index] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [customCategory("*Darstellung"),
            DisplayName("*Dars"),
            customDescription("*Darstellung_desc"),
            Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        public string Darstellung
        {
            // Always shows '...' in the grid; the editing is done by the ViewEditor named in the
            // Editor attribute.
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Index 0 to 7 like the numbers; a slot that was never filled returns null.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }
        /// <summary>
        /// Sets only the name and leaves the number in the same slot untouched, so callers must
        /// keep the two in step.
        /// </summary>
        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }
        /// <summary>
        /// Set and read without touching the change flag.
        /// </summary>
        [Browsable(false)]
        public bool SymbolLoaded
        {
            get => pr_SymbolLoaded;
            set => pr_SymbolLoaded = value;
        }

        /// <summary>
        /// Sets only the picture number. The address fields and symbol names stay null, and the
        /// info and index getters fall back to empty text or 0 for a null address.
        /// </summary>
        public Feld_SymbolAnimation(int pic) : base()
        {
            // All three constructors hook SizeChanged first, so every later resize goes through
            // CheckSize.
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);

            // Eight slots, matching the eight images of the web script.
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];
            BildNr = pic;
        }

        /// <summary>
        /// Builds a new field with all-zero addresses, then copies the symbols and the 3D setting
        /// from the defaults entry at index 21 through setViewSettings with existingField false.
        /// </summary>
        public Feld_SymbolAnimation() : base()
        {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            // The numbers start at 0, so slot 0 counts as drawable even before the defaults are
            // applied.
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];

            this.BackColor = System.Drawing.Color.Transparent;
            FeldName = string.Empty;
            this.Layer = 0;
            pr_Symbol = new PVADR(0, 0, 0, 0, 0);
            pr_XPosition = new PVADR(0, 0, 0, 0, 0);
            pr_YPosition = new PVADR(0, 0, 0, 0, 0);
            pr_Breite = new PVADR(0, 0, 0, 0, 0);
            pr_Höhe = new PVADR(0, 0, 0, 0, 0);

            setViewSettings(GlobalFile.fieldDefaults[21]);
        }

        /// <summary>
        /// Converts a field record from the older data layout, copying geometry, layer, flags, the
        /// five addresses with their array indices, 3D mode, symbol numbers, the offset flag and
        /// auto-size.
        /// </summary>
        public Feld_SymbolAnimation(cOldFeldDaten f) : base()
        {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_SymbolNR = new int[8];
            pr_SymbolName = new string[8];

            pr_Feldnummer = f.FeldNum;
            // TrimEnd with null removes trailing white space from the fixed-width name.
            FeldName = f.FeldNam.TrimEnd((char[])null);
            // Two text parameters form one value, with parameter 5 as the high byte: parameter 5 =
            // 1 and parameter 4 = 2 give 258.
            InfoText = f.get_TextPara(5) * 256 + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // A layer outside 0 to 15 falls back to 0.
            if (f.Layer >= 0 && f.Layer <= 15)
                this.Layer = f.Layer;
            else
                this.Layer = 0;
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;

            FieldgroupableBlocked = true;
            

            // These go through the validating setters, so an address that fails isValid keeps the
            // zero address set here.
            pr_Symbol = new PVADR(0, 0, 0, 0, 0);
            pr_XPosition = new PVADR(0, 0, 0, 0, 0);
            pr_YPosition = new PVADR(0, 0, 0, 0, 0);
            pr_Breite = new PVADR(0, 0, 0, 0, 0);
            pr_Höhe = new PVADR(0, 0, 0, 0, 0);
            Symbol = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, f.Adresse4, 0);
            XPosition = new PVADR(f.MinAdr1, f.MinAdr2, f.MinAdr3, f.MinAdr4, 0);
            YPosition = new PVADR(f.MaxAdr1, f.MaxAdr2, f.MaxAdr3, f.MaxAdr4, 0);
            Breite = new PVADR(f.MinGrenz1, f.MinGrenz2, f.MinGrenz3, f.MinGrenz4, 0);
            Höhe = new PVADR(f.MaxGrenz1, f.MaxGrenz2, f.MaxGrenz3, f.MaxGrenz4, 0);

            // The aliases return the stored address objects, so these lines set the array index
            // directly and skip SetArrayGrenzen.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
            MinGWAdresse.ArrayIndex = f.MinGrenz_ArrayIndex;
            MaxGWAdresse.ArrayIndex = f.MaxGrenz_ArrayIndex;
            // Goes through the Mode3D property, which calls CheckSize; any nonzero value means 3D.
            Mode3D = f.D3Darst != 0;

            this.BackColor = System.Drawing.Color.Transparent;
            int loop0 = 0;
            int loop1 = pr_SymbolNR.Length - 1;
            // Copies the eight stored numbers through the indexer, which raises the change flag
            // once for each.
            for (loop0 = 0; loop0 <= loop1; loop0++)
                this[loop0] = f.get_TextVote(loop0);

            int loop2 = 0;
            int loop3 = pr_SymbolNR.Length - 1;
            // Builds each path: 1203 gives SymbolPath followed by 12\03, and each part is padded
            // to two digits by keeping the last two characters of "00" plus the number.
            for (loop2 = 0; loop2 <= loop3; loop2++)
            {
                int xx = this[loop2] / 100;
                int yy = this[loop2] % 100;

                set_SymbolName(loop2, GlobalFile.SymbolPath + Strings.Right("00" + xx.ToString(), 2) + "\\" + 
                    Strings.Right("00" + yy.ToString(), 2));
            }
            // The checked cast throws if the value does not fit a short instead of wrapping.
            BildOffsetVerwenden = checked((short)f.Bild_Offset_verwenden);
            // Assigned to the field, not the property, so no resize is triggered here.
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Draws slot 0 scaled to the client area minus the 3D inset, then the border, then lets
        /// the base class paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            int myWidth;
            int myHeight;
            int xO = 0, yO = 0;
            // A negative number in slot 0 leaves the area blank, but the border is still drawn.
            if (pr_SymbolNR[0] >= 0)
            {
                myWidth = this.Width;
                myHeight = this.Height;
                if (pr_Mode3D)
                {
                    xO = 2;
                    yO = 2;
                    myWidth -= 4;
                    myHeight -= 4;
                }
                Image bmp = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), 0, true);
                // Skips the image when the 3D inset leaves no room, as with a 3 by 3 control where
                // both sizes become -1.
                if (myWidth > 0 & myHeight > 0)
                    GlobalFile.DrawImage(pe.Graphics, bmp, xO, yO, myWidth, myHeight, false);
                
                bmp = null;

            }
            // Left and top edges use the dark shade outside and the darker shade inside; right and
            // bottom edges use the lighter shade outside and the light shade inside.
            if (Mode3D)
            {
                Pen pen1 = new Pen(GlobalFile.BorderColorDark, 1);
                Pen pen2 = new Pen(GlobalFile.BorderColorLight, 1);
                Pen pen3 = new Pen(GlobalFile.BorderColorDarkDark, 1);
                Pen pen4 = new Pen(GlobalFile.BorderColorLightLight, 1);

                pe.Graphics.DrawLine(pen1, 0, 0, 0, this.Height);
                pe.Graphics.DrawLine(pen3, 1, 0, 1, this.Height - 1);

                pe.Graphics.DrawLine(pen1, 0, 0, this.Width, 0);
                pe.Graphics.DrawLine(pen3, 1, 1, this.Width, 1);


                pe.Graphics.DrawLine(pen2, this.Width - 2, 1, this.Width - 2, this.Height);
                pe.Graphics.DrawLine(pen4, this.Width - 1, 0, this.Width - 1, this.Height);
                pe.Graphics.DrawLine(pen2, 1, this.Height - 2, this.Width - 2, this.Height - 2);
                pe.Graphics.DrawLine(pen4, 0, this.Height - 1, this.Width, this.Height - 1);
                // The pens are created on every paint, so they are disposed on every paint.
                pen1.Dispose();
                pen2.Dispose();
                pen3.Dispose();
                pen4.Dispose();
                pen1 = null;
                pen2 = null;
                pen3 = null;
                pen4 = null;
            }
            // Called last so that Paint event handlers draw over the symbol and the border.
            base.OnPaint(pe);
        }

        public override string ToString()
        {
            // Returns the localized name of the field type rather than any field data.
            return GlobalFile.Language.GetString("*field_type_symbolanimation");
        }

        /// <summary>
        /// Returns the JavaScript class used by every symbol animation field on a generated page;
        /// GetHTML creates one instance per field. Each role keeps an address object with a wert
        /// value and a bitanzahl width, and any address whose bitanzahl is 0 is ignored.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder result = null;

            try
            {
                result = new StringBuilder();

                StringBuilder sb = result;
                sb.AppendLine("var symbolanimation = function(canvas){");
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                sb.AppendLine("   this.symbolAdr = null;");
                sb.AppendLine("   this.xAdr = null;");
                sb.AppendLine("   this.yAdr = null;");
                sb.AppendLine("   this.wAdr = null;");
                sb.AppendLine("   this.hAdr = null;");
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.divID = '';");
                sb.AppendLine("   this.originalX = 0;");
                sb.AppendLine("   this.originalY = 0;");
                sb.AppendLine("   this.originalW = 0;");
                sb.AppendLine("   this.originalH = 0;");
                sb.AppendLine("   this.anzeige = new Array();");
                sb.AppendLine("   this.img = null;");
                sb.AppendLine("   this.statusAdr = null;");
                sb.AppendLine();
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();
                // draw clears the canvas and stops there when the status value has the bit with
                // value 4 set. Otherwise it draws the loaded image stretched over the canvas and
                // covers it with semi-transparent black when the bit with value 8 or 16 is set.
                sb.AppendLine("   this.draw = function(){");
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       if (this.img != null)");
                sb.AppendLine("           context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // refresh takes the image index from the symbol value clamped to 0..7, so 9 shows
                // slot 7. It adds the X, Y, width and height values to the original geometry:
                // originalX 100 with an X value of 20 places the div at 120.
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       var div = document.getElementById(this.divID);");
                sb.AppendLine("       var anzeigeIndex = 0;");
                sb.AppendLine("       var x = this.originalX;");
                sb.AppendLine("       var y = this.originalY;");
                sb.AppendLine("       var w = this.originalW;");
                sb.AppendLine("       var h = this.originalH;");
                sb.AppendLine();
                sb.AppendLine("       if ((this.symbolAdr != null) && (this.symbolAdr.bitanzahl > 0))");
                sb.AppendLine("           anzeigeIndex = this.symbolAdr.wert;");
                sb.AppendLine();
                sb.AppendLine("       if (anzeigeIndex < 0)");
                sb.AppendLine("           anzeigeIndex = 0;");
                sb.AppendLine("       else if (anzeigeIndex > 7)");
                sb.AppendLine("           anzeigeIndex = 7;");
                sb.AppendLine();
                sb.AppendLine("       if ((this.xAdr != null) && (this.xAdr.bitanzahl > 0))");
                sb.AppendLine("           x = this.originalX + this.xAdr.wert;");
                sb.AppendLine("       if ((this.yAdr != null) && (this.yAdr.bitanzahl > 0))");
                sb.AppendLine("           y = this.originalY + this.yAdr.wert;");
                sb.AppendLine("       if ((this.wAdr != null) && (this.wAdr.bitanzahl > 0))");
                sb.AppendLine("           w = this.originalW + this.wAdr.wert;");
                sb.AppendLine("       if ((this.hAdr != null) && (this.hAdr.bitanzahl > 0))");
                sb.AppendLine("           h = this.originalH + this.hAdr.wert;");
                sb.AppendLine();
                // The div and canvas are written only when a value differs; setting the canvas
                // width or height clears it, and draw repaints once the image has loaded.
                sb.AppendLine("       if (x != div.style.left)");
                sb.AppendLine("           div.style.left = x;");
                sb.AppendLine("       if (y != div.style.top)");
                sb.AppendLine("           div.style.top = y;");
                sb.AppendLine("       if (w != div.style.width){");
                sb.AppendLine("           div.style.width = w;");
                sb.AppendLine("           canv.width = w");
                sb.AppendLine("       }");
                sb.AppendLine("       if (h != div.style.height){");
                sb.AppendLine("           div.style.height = h;");
                sb.AppendLine("           canv.height = h;");
                sb.AppendLine("       }");
                sb.AppendLine();
                // Each refresh creates a new image and draws only from its onload handler, so a
                // drawing always follows a finished load.
                sb.AppendLine("       this.img = new Image();");
                sb.AppendLine("       this.img.onload = function(){");
                sb.AppendLine("           that.draw();");
                sb.AppendLine("       };");
                sb.AppendLine("       this.img.src = this.anzeige[anzeigeIndex];");
                sb.AppendLine("   }");
                sb.AppendLine();
                // initPV applies the picture offsets to each active address and registers all of
                // them in one REGPV message, joining fieldIndex and the addresses with '$'.
                // Nothing is sent when ws is null or no address is active.
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           if (this.symbolAdr != null && this.symbolAdr.bitanzahl > 0){");
                sb.AppendLine("               this.symbolAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.symbolAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.xAdr != null && this.xAdr.bitanzahl > 0){");
                sb.AppendLine("               this.xAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.xAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.yAdr != null && this.yAdr.bitanzahl > 0){");
                sb.AppendLine("               this.yAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.yAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.wAdr != null && this.wAdr.bitanzahl > 0){");
                sb.AppendLine("               this.wAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.wAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.hAdr != null && this.hAdr.bitanzahl > 0){");
                sb.AppendLine("               this.hAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.hAdr.toString();");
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
                // UpdatePV takes one 'address=value' pair and stores the parsed number in the
                // first address whose text matches; a string with no '=' or with more than one is
                // ignored. It does not redraw, which is left to a later refresh call.
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if ((this.symbolAdr != null) && (split[0] == this.symbolAdr.toString()))");
                sb.AppendLine("                   this.symbolAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.xAdr != null) && (split[0] == this.xAdr.toString()))");
                sb.AppendLine("                   this.xAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.yAdr != null) && (split[0] == this.yAdr.toString()))");
                sb.AppendLine("                   this.yAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.wAdr != null) && (split[0] == this.wAdr.toString()))");
                sb.AppendLine("                   this.wAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.hAdr != null) && (split[0] == this.hAdr.toString()))");
                sb.AppendLine("                   this.hAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sb.AppendLine();
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                sb.AppendLine("};");

                sb = null;
            }
            catch (Exception)
            {
            }
            return result.ToString();
        }

        /// <summary>
        /// Writes a positioned div and a script that creates a canvas of the field's size, creates
        /// a symbolanimation instance in fieldList, and sets its original geometry, addresses and
        /// image list before calling refresh. xOffset and yOffset shift the position; the Offset_
        /// parameters reach only addresses whose BildOffset_Verwenden flag is set.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder result = null;

            try
            {
                result = new StringBuilder();

                StringBuilder sb = result;
                sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, false));
                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + Width.ToString() + ";");
                sb.AppendLine("           canvas.height = " + Height.ToString() + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new symbolanimation(canvas);");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].divID = \"Feld_" + fieldIndex.ToString() + "\";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].originalX = " + (Left + xOffset).ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].originalY = " + (Top + yOffset).ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].originalW = " + Width.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].originalH = " + Height.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");

                // Each address is written only when its BitAnzahl is above 0; addresses that are
                // not written stay null in the script, whose checks then skip them.
                if (pr_Symbol != null && pr_Symbol.BitAnzahl > 0)
                {
                    // Picture offsets are built into the emitted address only when the flag is
                    // set, and the flag is also written to usePictureOffset.
                    if (pr_Symbol.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbolAdr = new PVAdr(" +
                            pr_Symbol.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbolAdr = new PVAdr(" +
                            pr_Symbol.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbolAdr.usePictureOffset = '" +
                        pr_Symbol.BildOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (pr_XPosition != null && pr_XPosition.BitAnzahl > 0)
                {
                    if (pr_XPosition.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].xAdr = new PVAdr(" +
                            pr_XPosition.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].xAdr = new PVAdr(" +
                            pr_XPosition.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].xAdr.usePictureOffset = '" +
                        pr_XPosition.BildOffset_Verwenden.ToString().ToLower() + "';");
                    
                }
                if (pr_YPosition != null && pr_YPosition.BitAnzahl > 0)
                {
                    if (pr_YPosition.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].yAdr = new PVAdr(" +
                            pr_YPosition.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].yAdr = new PVAdr(" +
                            pr_YPosition.ToWebRemoteString() + ");");
                    
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].yAdr.usePictureOffset = '" +
                        pr_YPosition.BildOffset_Verwenden.ToString().ToLower() + "';");
                    
                }
                if (pr_Breite != null && pr_Breite.BitAnzahl > 0)
                {
                    if (pr_Breite.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].wAdr = new PVAdr(" +
                            pr_Breite.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].wAdr = new PVAdr(" +
                            pr_Breite.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].wAdr.usePictureOffset = '" +
                        pr_Breite.BildOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (pr_Höhe != null && pr_Höhe.BitAnzahl > 0)
                {
                    if (pr_Höhe.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].hAdr = new PVAdr(" +
                            pr_Höhe.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].hAdr = new PVAdr(" +
                            pr_Höhe.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].hAdr.usePictureOffset = '" +
                        pr_Höhe.BildOffset_Verwenden.ToString().ToLower() + "';");
                }

                // The status address comes from the base class and is the only one whose
                // array-offset flag is also written.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" +
                            StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" +
                            StatusAdresse.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" +
                        StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" +
                        StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Emits all eight image paths with forward slashes: 1203 becomes
                // 'Symbols/12/03.png'. The loop runs over a fixed 0 to 7, matching the array size.
                int loop0 = 0;
                do
                {
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeige[" + loop0.ToString() + "] = 'Symbols/"
                        + Strings.Format(pr_SymbolNR[loop0] / 100, "00")
                        + "/" + Strings.Format(pr_SymbolNR[loop0] % 100, "00") + ".png';");

                    loop0++;
                } while (loop0 <= 7);

                sb.AppendLine();
                // refresh runs once on page load to place the div and load the image for the
                // initial symbol value.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");

                sb = null;
            }
            catch (Exception)
            {
                // Any failure returns empty text, so the page gets no markup for this field.
                return string.Empty;
            }
            return result.ToString();
        }

        /// <summary>
        /// Copies view settings from another symbol animation field; a null source or another field
        /// type leaves everything unchanged. For a new field (existingField false) the eight
        /// numbers are copied and their names rebuilt; Mode3D is copied in both cases.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_SymbolAnimation)
                {
                    Feld_SymbolAnimation quelle = (Feld_SymbolAnimation)tmp;
                    if (!existingField)
                    {
                        int loop0 = 0;
                        int loop1 = pr_SymbolNR.Length - 1;
                        for (loop0 = 0; loop0 <= loop1; loop0++)
                        {
                            // Reads through the source's int symbol indexer, because the source is
                            // typed as Feld_SymbolAnimation.
                            pr_SymbolNR[loop0] = quelle[loop0];
                            int xx = this[loop0] / 100;
                            int yy = this[loop0] % 100;

                            set_SymbolName(loop0, GlobalFile.SymbolPath + Strings.Right("00" + xx.ToString(), 2) + "\\" +
                                Strings.Right("00" + yy.ToString(), 2));
                        }
                    }
                    // Written to the field directly, so neither CheckSize nor the change flag
                    // runs.
                    pr_Mode3D = quelle.Mode3D;
                    quelle = null;
                }
            }
            catch (Exception e1)
            {
                // Errors are written to the error log and not rethrown; the Visual Basic project
                // error is set before the log call and cleared after it.
                ProjectData.SetProjectError(e1);
                Exception ex = e1;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        #endregion
        #endregion
    }
}
