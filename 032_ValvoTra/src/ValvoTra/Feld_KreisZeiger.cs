/*
 * Implements a round pointer-gauge field that paints an optional background symbol, then a
 * pointer, then an optional 3D border. The pointer is either a one-pixel line or a filled
 * triangle. The public properties feed a property grid: most setters mark the file as changed
 * through GlobalFile.SetChangeFlag(true), and several numeric ones silently ignore out-of-range
 * values. Anzeigetyp picks one of six anchor points and directions; Zeigerlänge, Zeigerbreite and
 * UnsichtbarerBereich then shape the pointer. Every constructor hooks SizeChanged to CheckSize,
 * which uses pr_oldsize to see which side changed and reshapes the other side to the aspect ratio
 * the display type needs.
 */
using Microsoft.VisualBasic;
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;
using BrowsableAttribute = System.ComponentModel.BrowsableAttribute;
using TypeConverterAttribute = System.ComponentModel.TypeConverterAttribute;
using EditorAttribute = System.ComponentModel.EditorAttribute;

namespace ValvoTra
{
    public class Feld_KreisZeiger : Feld
    {
        /// <summary>
        /// Display type 0..5, set through Anzeigetyp. Both edge methods use it to pick the
        /// pointer's anchor and direction, and CheckSize uses it for the aspect ratio: types 0-2
        /// square, 3-4 twice as wide as high, 5 twice as high as wide.
        /// </summary>
        private int pr_Anzeigetyp;
        /// <summary>
        /// Pointer width 1..16. A value of 1 paints a single line; larger values paint a triangle
        /// whose base reaches this many pixels to each side of the pointer axis.
        /// </summary>
        private int pr_Zeigerbreite;
        /// <summary>
        /// Requested pointer length in pixels. Both edge methods fall back to the full available
        /// length when it is 0 or too long.
        /// </summary>
        private int pr_Zeigerlänge;
        /// <summary>
        /// Percentage 0..99 that moves the pointer's base away from its anchor point.
        /// getPointerEdges applies it to the available length, getLineEdges to the pointer length.
        /// </summary>
        private int pr_UnsichtbarerBereich;
        private PVADR pr_Adresse;
        private float pr_Offset;
        private float pr_Faktor;
        private PVADR pr_MinWertAdresse;
        private PVADR pr_MaxWertAdresse;
        private bool pr_Mode3D;
        private int pr_Winkel;
        public int pr_lastWinkel;
        private int pr_actualWinkel;
        /// <summary>
        /// Size last seen by CheckSize; comparing it with the current size tells which side
        /// changed. The size setters write the previous value here before resizing, and Anzeigetyp
        /// zeroes it to force a reshape.
        /// </summary>
        private Size pr_oldsize;
        /// <summary>
        /// One-element array: slot 0 holds the background symbol number. A negative value means
        /// OnPaint draws no image and makes the back colour transparent.
        /// </summary>
        private int[] pr_SymbolNr;
        /// <summary>
        /// Name of the background symbol; OnPaint and CheckSize pass slot 0 to
        /// GlobalFile.GetSymbolFromCache.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        private CustomColor pr_Zeigerfarbe;

        /// <summary>
        /// Hidden from the property grid; the new modifier hides the base member while still
        /// reading and writing the base's pr_Autosize field.
        /// </summary>
        [Browsable(false)]
        public virtual new bool Auto_Size // Nur für Feldliste
        {
            get
            {
                return pr_Autosize;
            }

            set
            {
                pr_Autosize = value;
            }
        }

        /// <summary>
        /// Hidden from the property grid and passes straight through to the base implementation.
        /// </summary>
        [Browsable(false)]
        public override FieldEffect Effect // Nur für Feldliste
        {
            get
            {
                return base.Effect;
            }

            set
            {
                base.Effect = value;
            }
        }

        [customCategory("*Allgemein")]
        [DisplayName("*FeldBreite")]
        [customDescription("*FeldBreite_desc")]
        [PropertyOrder(6)]
        public override int FieldWidth
        {
            get
            {
                return Width;
            }

            set
            {
                // Ignored when the field is fixed. The old width goes into pr_oldsize first, so
                // the SizeChanged handler sees a width change and CheckSize adjusts the height to
                // the display type.
                if (!isFixed)
                {
                    pr_oldsize.Width = Width;
                    Width = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customCategory("*Allgemein")]
        [DisplayName("*FeldHöhe")]
        [PropertyOrder(7)]
        [customDescription("*FeldHöhe_desc")]
        public override int FieldHeight
        {
            get
            {
                return Height;
            }

            set
            {
                // Same pattern as FieldWidth. Recording the old height lets CheckSize detect a
                // height change, provided the stored width still matches, and then adapt the
                // width.
                if (!isFixed)
                {
                    pr_oldsize.Height = Height;
                    Height = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customCategory("*Verhalten")]
        [TypeConverter(typeof(AnzeigeTypConverter))]
        [DisplayName("*Anzeigetyp")]
        [PropertyOrder(7)]
        [customDescription("*Anzeigetyp_desc")]
        public int Anzeigetyp
        {
            get
            {
                return pr_Anzeigetyp;
            }

            set
            {
                // Values outside 0..5 are dropped without notice. Zeroing pr_oldsize makes
                // CheckSize treat any nonzero width as changed and recompute the height for the
                // new type; for example, switching a 200x200 field to type 3 gives 200x100.
                if (value >= 0 && value <= 5)
                {
                    pr_Anzeigetyp = value;
                    pr_oldsize.Width = 0;
                    pr_oldsize.Height = 0;
                    CheckSize();
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [TypeConverter(typeof(ZeigerBreiteConverter))]
        [customCategory("*Darstellung")]
        [DisplayName("*Zeigerbreite")]
        [PropertyOrder(8)]
        [customDescription("*Zeigerbreite_desc")]
        public int Zeigerbreite
        {
            get
            {
                return pr_Zeigerbreite;
            }

            set
            {
                // Accepts 1..16. A value of 1 switches OnPaint to line mode; 4 and above also add
                // a black outline to the triangle.
                if (value >= 1 && value <= 16)
                {
                    pr_Zeigerbreite = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customCategory("*Darstellung")]
        [PropertyOrder(9)]
        [customDescription("*Zeigerlänge_desc")]
        [DisplayName("*Zeigerlänge")]
        public int Zeigerlänge
        {
            get
            {
                return pr_Zeigerlänge;
            }

            set
            {
                // Accepts 0..2048; other values leave the length unchanged.
                if (value >= 0 && value <= 2048)
                {
                    pr_Zeigerlänge = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*Unsichtbarer_Bereich_desc")]
        [customCategory("*Verhalten")]
        [DisplayName("*Unsichtbarer_Bereich")]
        [PropertyOrder(10)]
        public int UnsichtbarerBereich
        {
            get
            {
                return pr_UnsichtbarerBereich;
            }

            set
            {
                // Values outside 0..99 are ignored. The percentage is applied in both
                // getPointerEdges and getLineEdges.
                if (value >= 0 && value <= 99)
                {
                    pr_UnsichtbarerBereich = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [DisplayName("*Offset")]
        [PropertyOrder(14)]
        [customCategory("*Verhalten")]
        [customDescription("*Offset_desc")]
        public float Offset
        {
            get
            {
                return pr_Offset;
            }

            // No range check; the value is only stored and marked as changed.
            set
            {
                pr_Offset = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [PropertyOrder(15)]
        [DisplayName("*Faktor")]
        [TypeConverter(typeof(FaktorConverter))]
        [customDescription("*Faktor_desc")]
        [customCategory("*Verhalten")]
        public float Faktor
        {
            get
            {
                return pr_Faktor;
            }

            set
            {
                pr_Faktor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customCategory("*AdressInfo")]
        [DisplayName("*Adresse")]
        [TypeConverter(typeof(PVConverter))]
        [customDescription("*Adresse_desc")]
        [PropertyOrder(1)]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }

            set
            {
                // An address that fails the main-address restrictions is rejected silently. When
                // an address already exists, the new object inherits its array index, so choosing
                // another variable keeps the selected array item.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse is object)
                    {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customCategory("*AdressInfo")]
        [customDescription("*AdressInfo_desc")]
        [DisplayName("*GlbName")]
        [PropertyOrder(2)]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(PVNameConverter))]
        public string AdressInfo
        {
            get
            {
                // Returns an empty string when no address object exists, as after the
                // picture-number constructor.
                if (pr_Adresse is object)
                {
                    return pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        [PropertyOrder(3)]
        [TypeConverter(typeof(BooleanConverter))]
        [DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [customCategory("*AdressInfo")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                return base[0];
            }

            // The flag is kept in two places: the base-class flag slot 0 and the address object
            // itself. The getter reads only the base slot.
            set
            {
                base[0] = value; // Index gehört zur Basisklasse. Ist immer auf 0 gesetzt!
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [customDescription("*ArrayItem_desc")]
        [PropertyOrder(4)]
        [customCategory("*AdressInfo")]
        [DisplayName("*ArrayItem")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse is object)
                {
                    return pr_Adresse.ArrayIndex;
                }
                return 0;
            }

            // Delegates to SetArrayGrenzen, passing the address field and the requested index by
            // reference; this setter sets no change flag itself.
            set
            {
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        [customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfo")]
        [DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(5)]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse is object)
                {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                return default;
            }

            set
            {
                // Without an address object the value is discarded.
                if (pr_Adresse is object)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(4)]
        [customDescription("*AdressInfoMin_desc")]
        [customCategory("*AdressInfoMin")]
        [DisplayName("*GlbName")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(PVNameConverter))]
        public string AdressInfoMin
        {
            get
            {
                if (pr_MinWertAdresse is object)
                {
                    return pr_MinWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [DisplayName("*GlbName")]
        [PropertyOrder(6)]
        [customDescription("*AdressInfoMax_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        [customCategory("*AdressInfoMax")]
        public string AdressInfoMax
        {
            get
            {
                if (pr_MaxWertAdresse is object)
                {
                    return pr_MaxWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        [customCategory("*AdressInfoMin")]
        [DisplayName("*Adresse")]
        [PropertyOrder(3)]
        [customDescription("*MinAdresse_desc")]
        public PVADR MinWertAdresse
        {
            get
            {
                return pr_MinWertAdresse;
            }

            set
            {
                // Same rule as Adresse, but checked against the secondary-address restrictions;
                // the previous array index carries over to the new object.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MinWertAdresse is object)
                    {
                        value.ArrayIndex = pr_MinWertAdresse.ArrayIndex;
                    }
                    pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(5)]
        [customCategory("*AdressInfoMin")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                return base[1];
            }

            // Uses base flag slot 1, the counterpart of slot 0 for the main address, and also
            // writes the flag onto the minimum-value address.
            set
            {
                base[1] = value; // Index gehört zur Basisklasse.
                GlobalFile.SetChangeFlag(true);
                pr_MinWertAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(6)]
        [DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMin")]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinWertAdresse is object)
                {
                    return pr_MinWertAdresse.ArrayIndex;
                }
                return 0;
            }

            set
            {
                SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
            }
        }

        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        [PropertyOrder(7)]
        [customCategory("*AdressInfoMin")]
        [DisplayName("*Array_Offset_verwenden")]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinWertAdresse is object)
                {
                    return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
                }
                return default;
            }

            set
            {
                if (pr_MinWertAdresse is object)
                {
                    pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*MaxAdresse_desc")]
        [customCategory("*AdressInfoMax")]
        [DisplayName("*Adresse")]
        [PropertyOrder(5)]
        public PVADR MaxWertAdresse
        {
            get
            {
                return pr_MaxWertAdresse;
            }

            set
            {
                // Same validation and array-index carry-over as MinWertAdresse, for the
                // maximum-value address.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxWertAdresse is object)
                    {
                        value.ArrayIndex = pr_MaxWertAdresse.ArrayIndex;
                    }
                    pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(7)]
        [customCategory("*AdressInfoMax")]
        [DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                return base[2];
            }

            // Uses base flag slot 2 for the maximum-value address.
            set
            {
                base[2] = value; // Index gehört zur Basisklasse.
                GlobalFile.SetChangeFlag(true);
                pr_MaxWertAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(8)]
        [customCategory("*AdressInfoMax")]
        [DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxWertAdresse is object)
                {
                    return pr_MaxWertAdresse.ArrayIndex;
                }
                return 0;
            }

            set
            {
                SetArrayGrenzen(ref pr_MaxWertAdresse, ref value);
            }
        }

        [customDescription("*Array_Offset_verwenden_desc")]
        [PropertyOrder(9)]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMax")]
        [DisplayName("*Array_Offset_verwenden")]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxWertAdresse is object)
                {
                    return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
                }
                return default;
            }

            set
            {
                if (pr_MaxWertAdresse is object)
                {
                    pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [DisplayName("*3DRahmen")]
        [customDescription("*3DRahmen_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Darstellung")]
        [PropertyOrder(16)]
        public bool Mode3D
        {
            get
            {
                return pr_Mode3D;
            }

            set
            {
                pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customCategory("*Darstellung")]
        [TypeConverter(typeof(RotationConverter))]
        [PropertyOrder(17)]
        [customDescription("*Rotation_desc")]
        [DisplayName("*Rotation")]
        public int Winkel
        {
            get
            {
                return pr_Winkel;
            }

            // Passed to GlobalFile.GetSymbolFromCache whenever the background symbol is fetched;
            // no range check is applied.
            set
            {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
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

        [TypeConverter(typeof(SymbolConverter))]
        [PropertyOrder(18)]
        [DisplayName("*SkalaHintergrundBild")]
        [customDescription("*Symbol_desc")]
        [Editor(typeof(SymbolSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        public int BackGroundSymbol
        {
            // Slot 0 of pr_SymbolNr, the same value the SymbolNr indexer exposes at index 0.
            get
            {
                return pr_SymbolNr[0];
            }

            set
            {
                pr_SymbolNr[0] = value;
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Exposed under the name SymbolNr. The backing array has one element, so any index other
        /// than 0 throws IndexOutOfRangeException. Unlike BackGroundSymbol, setting it leaves
        /// pr_lastWinkel alone.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get
            {
                return pr_SymbolNr[index];
            }

            set
            {
                pr_SymbolNr[index] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Same index rule as the SymbolNr indexer: only 0 is valid.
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

        [customDescription("*Zeigerfarbe_desc")]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(CustomColorConverter))]
        [customCategory("*Darstellung")]
        [DisplayName("*Zeigerfarbe")]
        [PropertyOrder(19)]
        public CustomColor Zeigerfarbe
        {
            get
            {
                return pr_Zeigerfarbe;
            }

            set
            {
                pr_Zeigerfarbe = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Leaves FeldName, Layer and all three addresses unset, so the null-checked address
        /// getters return empty or zero results, and Faktor stays 0.
        /// </summary>
        public Feld_KreisZeiger(int pic)
        {
            SizeChanged += Feld_KreisZeiger_SizeChanged;
            pr_SymbolNr = new int[1];
            pr_SymbolName = new string[1];
            BildNr = pic;
        }

        /// <summary>
        /// Creates a field with zero addresses, factor 1 and a light grey background. It then
        /// copies the stored defaults from GlobalFile.fieldDefaults[9]; passing false makes
        /// setViewSettings copy the default width and height as well.
        /// </summary>
        public Feld_KreisZeiger()
        {
            SizeChanged += Feld_KreisZeiger_SizeChanged;
            pr_SymbolNr = new int[1];
            pr_SymbolName = new string[1];
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_Faktor = 1.0f;
            BackColor = Color.FromArgb(255, 192, 192, 192);
            setViewSettings(GlobalFile.fieldDefaults[9], false);
        }

        // Umkehrung von toOldFeldDaten (Fall Kreiszeiger).
        public Feld_KreisZeiger(cOldFeldDaten f)
        {
            // SizeChanged is wired first, so any size change during the remaining assignments
            // already runs CheckSize.
            SizeChanged += Feld_KreisZeiger_SizeChanged;
            pr_SymbolNr = new int[1];
            pr_SymbolName = new string[1];
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Combines two text parameters, 5 as high and 4 as low part: values 1 and 2 give
            // 256*1+2 = 258.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            // Die Anzeigeart vor der Lage: CheckSize richtet die Seiten nach ihr aus.
            pr_Anzeigetyp = f.Nachkomma;
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            BildNr = f.BildNr;
            // Layers outside 0..15 are replaced by 0.
            Layer = f.Layer >= 0 & f.Layer <= 15 ? f.Layer : 0;
            isFixed = f.Fixed;
            pr_Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, (short)f.Adresse4, f.ArrayItem);
            pr_MinWertAdresse = new PVADR(f.MinAdr1, f.MinAdr2, f.MinAdr3, (short)f.MinAdr4, f.MinAdr_ArrayIndex);
            pr_MaxWertAdresse = new PVADR(f.MaxAdr1, f.MaxAdr2, f.MaxAdr3, (short)f.MaxAdr4, f.MaxAdr_ArrayIndex);
            pr_Offset = f.Offset;
            // Conversion.Val reads the leading number from the formula text, so "2.5" gives 2.5
            // and text without a leading number gives 0.
            pr_Faktor = (float)Conversion.Val(f.Formel);
            // These values are written to the fields directly, bypassing the setters' range
            // checks: 0..99 for the hidden range, 1..16 for the width and 0..2048 for the length.
            pr_UnsichtbarerBereich = f.FüNull;
            pr_Winkel = f.Winkel;
            pr_Zeigerbreite = f.get_TextVote(2);
            pr_Zeigerlänge = f.get_TextVote(1);
            pr_Mode3D = f.D3Darst != 0;
            // Goes through the SymbolNr indexer, which also sets the change flag.
            this[0] = f.get_TextVote(0);
            // The stored value is read as an ARGB integer, and its blue, green and red components
            // are passed to CustomColor in that order.
            Color c = Color.FromArgb((int)f[0]);
            pr_Zeigerfarbe = new CustomColor(c.B, c.G, c.R);
            BackColor = Color.FromArgb(255, 192, 192, 192);
        }

        /// <summary>
        /// Paints in layers: background symbol, pointer, then the 3D border, and finally lets the
        /// base class paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            int w;
            int h;
            int wx = 0;
            int hy = 0;
            if (pr_SymbolNr[0] >= 0)
            {
                w = Width;
                h = Height;
                // In 3D mode the image is inset by 2 pixels on each side, leaving a frame for the
                // border drawn at the end; a 104x104 field draws the image at (2,2) with size
                // 100x100.
                if (pr_Mode3D)
                {
                    wx = 2;
                    hy = 2;
                    w -= 4;
                    h -= 4;
                }
                // Skips the image when the inset leaves no area, as for a field 4 pixels wide or
                // less in 3D mode.
                if(w > 0 && h > 0)
                {
                    Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel);
                    GlobalFile.DrawImage(pe.Graphics, img, wx, hy, w, h, false);
                    img = null;
                }
            }
            else
            {
                // Without a background symbol the control turns transparent, so whatever lies
                // behind it shows through.
                BackColor = Color.Transparent;
            }

            Point[] pts;
            if (pr_Zeigerbreite == 1) // Linie
            {
                // Line mode uses the fixed 45-degree geometry of getLineEdges.
                pts = getLineEdges();
                pe.Graphics.DrawLine(new Pen(Zeigerfarbe.ToColor()), pts[0], pts[1]);
            }
            else // als Polygon zeichnen
            {
                // The triangle's tip lies on the pointer axis, and its two base corners sit at the
                // hidden-range distance; see getPointerEdges.
                pts = getPointerEdges();
                pe.Graphics.FillPolygon(new SolidBrush(pr_Zeigerfarbe.ToColor()), pts);
                if (pr_Zeigerbreite >= 4)
                {
                    pe.Graphics.DrawPolygon(Pens.Black, pts);
                }
                pts = null;
            }
            if (pr_Mode3D)
            {
                // Straight bevel lines are drawn when no corner rounding is set or the base
                // rejects the rounding value; otherwise the base draws a rounded 3D border with
                // thicker pens.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    var darkPen = new Pen(GlobalFile.BorderColorDark, 1.0f);
                    var lightPen = new Pen(GlobalFile.BorderColorLight, 1.0f);
                    var darkPenDark = new Pen(GlobalFile.BorderColorDarkDark, 1.0f);
                    var lightPenLight = new Pen(GlobalFile.BorderColorLightLight, 1.0f);
                    // Dark lines on the left and top edges and light lines on the right and bottom
                    // edges, two pixels each, fill the 2-pixel frame left by the image inset.
                    pe.Graphics.DrawLine(darkPen, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(darkPenDark, 1, 0, 1, Height - 1);
                    pe.Graphics.DrawLine(darkPen, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(darkPenDark, 1, 1, Width, 1);
                    pe.Graphics.DrawLine(lightPen, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(lightPenLight, Width - 1, 0, Width - 1, Height);
                    pe.Graphics.DrawLine(lightPen, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(lightPenLight, 0, Height - 1, Width, Height - 1);
                    
                    darkPen.Dispose();
                    lightPen.Dispose();
                    darkPenDark.Dispose();
                    lightPenLight.Dispose();
                    darkPen = null;
                    lightPen = null;
                    darkPenDark = null;
                    lightPenLight = null;
                }
                else
                {
                    var darkPen = new Pen(GlobalFile.BorderColorDark, 3.0f);
                    var lightPen = new Pen(GlobalFile.BorderColorLight, 3.0f);
                    var darkPenDark = new Pen(GlobalFile.BorderColorDarkDark, 2.0f);
                    var lightPenLight = new Pen(GlobalFile.BorderColorLightLight, 2.0f);
                    DrawBorder_3D(pe.Graphics, RoundCorners, darkPen, lightPen, darkPenDark, lightPenLight, Width, Height);
                    darkPen.Dispose();
                    lightPen.Dispose();
                    darkPenDark.Dispose();
                    lightPenLight.Dispose();
                    darkPen = null;
                    lightPen = null;
                    darkPenDark = null;
                    lightPenLight = null;
                }
            }
            base.OnPaint(pe);
        }

        /// <summary>
        /// Returns the three triangle corners in control coordinates: index 0 is the tip, 1 and 2
        /// are the base corners. It works inside an area inset by 3 pixels on every side, reshaped
        /// to 2:1 or 1:2 before the anchor is chosen.
        /// </summary>
        private Point[] getPointerEdges()
        {
            // Hier wird noch nachträglich mit dem Winkel gerundet, damit es aussieht wie bei der DLL, sonst steht er leicht versetzt
            // 3 Koordinaten müssen berechnet werden, die Zeigerspitze (1), von dieser im 90°-Winkel weg die Zeigerbasis (2) und (3)
            int left = 3;
            int top = left;
            int breite = base.Width - 2 * left;
            int hoehe = Height - 2 * top;
            // The longer side is reset to twice the shorter one and the area is centred along it.
            // Width 106, Height 56 gives breite 100, hoehe 50, left 3; Width 86, Height 56 gives
            // breite 100 and left -7.
            if (breite > hoehe)
            {
                breite = 2 * hoehe;
                left = (int)Math.Round((double)(base.Width - breite) / 2.0);
            }
            else if (hoehe > breite)
            {
                hoehe = 2 * breite;
                top = (int)Math.Round((double)(Height - hoehe) / 2.0);
            }
            int centerx = (int)Math.Round((double)breite / 2.0);
            int centery = (int)Math.Round((double)hoehe / 2.0);
            int startpointx;
            int startpointy;
            float arclen;
            float beta;
            // Shifting by one maps display types 1..5 to cases 0..4, so type 0 and any other value
            // take the centre-anchored default. startpoint is the anchor inside the area, arclen
            // the full length and beta the direction in multiples of 45 degrees.
            switch (pr_Anzeigetyp - 1)
            {
                case 0:
                    {
                        startpointx = 0;
                        startpointy = hoehe;
                        arclen = hoehe;
                        beta = 3.0f;
                        break;
                    }

                case 1:
                    {
                        startpointx = breite;
                        startpointy = hoehe;
                        arclen = hoehe;
                        beta = 5.0f;
                        break;
                    }

                case 2:
                    {
                        startpointx = centerx;
                        startpointy = hoehe;
                        arclen = hoehe;
                        beta = 11.0f;
                        break;
                    }

                case 3:
                    {
                        startpointx = centerx;
                        startpointy = 0;
                        arclen = hoehe;
                        beta = 7.0f;
                        break;
                    }

                case 4:
                    {
                        startpointx = 0;
                        startpointy = centery;
                        arclen = centery;
                        beta = 1.0f;
                        break;
                    }

                default:
                    {
                        startpointx = centerx;
                        startpointy = centery;
                        arclen = centery;
                        beta = 11.0f;
                        break;
                    }
            }
            // Hidden base length in pixels: UnsichtbarerBereich 20 with arclen 50 gives 10. A
            // configured Zeigerlänge replaces arclen only when it lies strictly between the two:
            // 30 is used, while 5 or 60 leave 50.
            float maxlänge = UnsichtbarerBereich * arclen / 100f;
            if (pr_Zeigerlänge > maxlänge & pr_Zeigerlänge < arclen)
            {
                arclen = pr_Zeigerlänge;
            }
            // Degrees-to-radians factor. beta*45 gives 135 degrees for 3 and 11, 225 for 5, 315
            // for 7 and 45 for 1. Since sin drives x and cos drives y with y pointing down, 135
            // points up-right, 225 up-left, 315 down-left and 45 down-right.
            float arclenaa = 0.017453292f;
            beta = beta * 45f;
            float winkel = beta * arclenaa;
            float sin = (float)Math.Sin(winkel);
            float cos = (float)Math.Cos(winkel);
            // The perpendicular direction, 90 degrees further on, spreads the two base corners to
            // either side of the axis.
            float winkelR = (beta + 90f) * arclenaa;
            float sinR = (float)Math.Sin(winkelR);
            float cosR = (float)Math.Cos(winkelR);
            // Adding 0.5 before Conversion.Int floors the value, which rounds half up. Worked
            // case: type 1, a 106x106 field, no hidden range, Zeigerlänge 0 and Zeigerbreite 4.
            // The tip is (74, 32), from 3+0.5+70.71 and 3+100+0.5-70.71; the base corners round to
            // (0, 100) and (6, 106) around the anchor (3, 103).
            int hpx = (int)Math.Round(Conversion.Int(left + startpointx + 0.5 + arclen * sin));
            int hpy = (int)Math.Round(Conversion.Int(top + startpointy + 0.5 + arclen * cos));
            int zwpx1 = (int)Math.Round(Conversion.Int(left + startpointx + 0.5 + maxlänge * sin));
            int zwpy1 = (int)Math.Round(Conversion.Int(top + startpointy + 0.5 + maxlänge * cos));
            var point1 = new Point[3];
            point1[0].X = hpx;
            point1[0].Y = hpy;
            point1[1].X = (int)Math.Round((double)(zwpx1 + pr_Zeigerbreite * sinR));
            point1[1].Y = (int)Math.Round((double)(zwpy1 + pr_Zeigerbreite * cosR));
            point1[2].X = (int)Math.Round((double)(zwpx1 - pr_Zeigerbreite * sinR));
            point1[2].Y = (int)Math.Round((double)(zwpy1 - pr_Zeigerbreite * cosR));
            return point1;
        }

        /// <summary>
        /// Returns the start and end points of the one-pixel pointer at a fixed 45-degree slant;
        /// its direction for each display type matches getPointerEdges.
        /// </summary>
        private Point[] getLineEdges()
        {
            int length = pr_Zeigerlänge;
            int maxlen;

            // Sets the longest allowed length for each type. sqrt(x^2) is just the side itself, so
            // types 0, 3 and 4 allow half the width, 1 and 2 the full width, 5 half the height,
            // and an unknown type 0.
            switch (pr_Anzeigetyp)
            {
                case 0:
                case 3:
                case 4:
                    maxlen = (int)Math.Round(Math.Sqrt(Math.Pow(Width, 2)) / 2.0);
                    break;
                case 1:
                case 2:
                    maxlen = (int)Math.Round(Math.Sqrt(Math.Pow(Width, 2)));
                    break;
                case 5:
                    maxlen = (int)Math.Round(Math.Sqrt(Math.Pow(Height, 2)) / 2.0);
                    break;
                default:
                    maxlen = 0;
                    break;
            }

            // A length of 0, or one beyond the maximum, uses the maximum; for example, 300 on a
            // 200-wide type 0 field becomes 100.
            if (length <= 0 || length > maxlen)
                length = maxlen;

            // Both offsets equal length times cos 45 degrees, rounded: length 100 gives dx = dy =
            // 71.
            int dy = (int)Math.Round(Math.Sin(45 * (Math.PI / 180)) * length);
            int dx = (int)Math.Round(Math.Cos(45 * (Math.PI / 180)) * length);
            Point p = default;
            Point p2 = default;

            // Anchors use 4-pixel margins at the edges. Type 0 runs from the centre towards the
            // upper right, 1 from the lower left towards the upper right, 2 from the lower right
            // towards the upper left, 3 from the bottom centre towards the upper right, 4 from the
            // top centre towards the lower left, and 5 from the left middle towards the lower
            // right. For the hidden range only the start point moves, by length*percent/100 on
            // each axis: length 100 and 20 percent moves it 20 right and 20 up in case 0.
            switch (pr_Anzeigetyp)
            {
                case 0:
                    {
                        p = new Point((int)Math.Round(Width / 2.0), (int)Math.Round(Height / 2.0));
                        p2 = new Point(p.X + dx, p.Y - dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }
                        break;
                    }

                case 1:
                    {
                        p = new Point(4, Height - 4);
                        p2 = new Point(p.X + dx, p.Y - dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }
                        break;
                    }

                case 2:
                    {
                        p = new Point(Width - 4, Height - 4);
                        p2 = new Point(p.X - dx, p.Y - dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }

                        break;
                    }

                case 3:
                    {
                        p = new Point((int)Math.Round(Width / 2.0), Height - 4);
                        p2 = new Point(p.X + dx, p.Y - dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }
                        break;
                    }

                case 4:
                    {
                        p = new Point((int)Math.Round(Width / 2.0), 4);
                        p2 = new Point(p.X - dx, p.Y + dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X -= (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }
                        break;
                    }

                case 5:
                    {
                        p = new Point(4, (int)Math.Round(Height / 2.0));
                        p2 = new Point(p.X + dx, p.Y + dy);
                        if (pr_UnsichtbarerBereich > 0)
                        {
                            p.X += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                            p.Y += (int)Math.Round(length * (pr_UnsichtbarerBereich / 100.0));
                        }
                        break;
                    }
            }

            var points = new Point[2];
            points[0] = p;
            points[1] = p2;
            return points;
        }

        /// <summary>
        /// Returns the localized type label looked up under a fixed key in GlobalFile.Language.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_kreiszeiger");
        }

        /// <summary>
        /// Sets the size without running CheckSize by unhooking the handler around the two
        /// assignments. pr_oldsize is left as it was, so the next CheckSize compares against the
        /// size from before this call.
        /// </summary>
        public void ForceSize(int w, int h)
        {
            SizeChanged -= Feld_KreisZeiger_SizeChanged;
            Width = w;
            Height = h;
            SizeChanged += Feld_KreisZeiger_SizeChanged;
        }

        /// <summary>
        /// Without Forceflag, keeps the display type's aspect ratio by adjusting the side that did
        /// not change; with Forceflag, resizes the field to its background image instead.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (!Forceflag)
            {
                // Width takes precedence: if both sides changed, only this branch runs and the
                // height follows the width. Assigning Height below raises SizeChanged and
                // re-enters CheckSize before pr_oldsize.Width is updated.
                if (Width != pr_oldsize.Width)
                {
                    switch (pr_Anzeigetyp)
                    {
                        case 0:
                        case 1:
                        case 2:
                            {
                                Height = Width;
                                pr_oldsize.Height = Height;
                                break;
                            }

                        // Types 3 and 4 keep the width twice the height; widening a type 3 field
                        // to 240 sets the height to 120.
                        case 3:
                        case 4:
                            {
                                if (Width != 2 * Height)
                                {
                                    Height = (int)Math.Round(Width / 2.0);
                                    pr_oldsize.Height = Height;
                                }

                                break;
                            }

                        // Type 5 keeps the height twice the width: width 100 gives height 200.
                        case 5:
                            {
                                if (Height != 2 * Width)
                                {
                                    Height = 2 * Width;
                                    pr_oldsize.Height = Height;
                                }
                                break;
                            }
                    }

                    pr_oldsize.Width = Width;
                }
                else if (Height != pr_oldsize.Height)
                {
                    switch (pr_Anzeigetyp)
                    {
                        case 0:
                        case 1:
                        case 2:
                            {
                                Width = Height;
                                pr_oldsize.Width = Width;
                                break;
                            }

                        // A height change on types 3 and 4 sets the width to twice the height:
                        // height 120 gives width 240.
                        case 3:
                        case 4:
                            {
                                if (Width != 2 * Height)
                                {
                                    Width = 2 * Height;
                                    pr_oldsize.Width = Width;
                                }

                                break;
                            }

                        // Type 5 halves the height for the width: 300 gives 150, and 301 gives 150
                        // because Math.Round rounds half to even.
                        case 5:
                            {
                                if (Height != 2 * Width)
                                {
                                    Width = (int)Math.Round(Height / 2.0);
                                    pr_oldsize.Width = Width;
                                }

                                break;
                            }
                    }

                    pr_oldsize.Height = Height;
                }
            }
            else if (pr_SymbolNr[0] >= 0)
            {
                // The forced path sizes the field to the background image, plus 4 pixels in 3D
                // mode for the border; without a background symbol nothing happens.
                Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                int h = img.Height;
                int w = img.Width;
                img = null;

                if (pr_Mode3D)
                {
                    h += 4;
                    w += 4;
                }

                // Only on an actual change is the field repainted and the current picture asked to
                // adjust its markers through AdjustMarkers_From_Extern.
                if (Width != w || Height != h)
                {
                    Width = w;
                    Height = h;
                    Invalidate();

                    if (GlobalFile.frmMain0.currentPicture is object)
                    {
                        GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                    }
                }

                // Round types 0..2 then force a square by copying the width into the height, which
                // can raise SizeChanged again.
                switch (pr_Anzeigetyp)
                {
                    case 0:
                    case 1:
                    case 2:
                        {
                            Height = Width;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Runs the non-forced CheckSize on every size change while the handler is attached;
        /// ForceSize detaches it temporarily.
        /// </summary>
        private void Feld_KreisZeiger_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }
    
        /// <summary>
        /// Copies display settings from another pointer field; anything else, including null, is
        /// ignored. The size is taken only for new fields, and it is set before pr_Anzeigetyp is
        /// copied, so CheckSize still applies this field's previous type. Addresses, symbol, angle
        /// and hidden range are not copied.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_KreisZeiger)
                {
                    Feld_KreisZeiger quelle = (Feld_KreisZeiger)tmp;
                    if (!existingField)
                    {
                        Width = quelle.Width;
                        Height = quelle.Height;
                    }
                    pr_Anzeigetyp = quelle.Anzeigetyp;
                    pr_Zeigerbreite = quelle.Zeigerbreite;
                    pr_Zeigerlänge = quelle.pr_Zeigerlänge;
                    pr_Mode3D = quelle.pr_Mode3D;
                    pr_Zeigerfarbe = quelle.Zeigerfarbe;
                    BackColor = quelle.BackColor;
                    quelle = null;
                }
            }
            catch (Exception e1)
            {
                // Errors are logged and swallowed, leaving any settings copied so far in place.
                ProjectData.SetProjectError(e1);
                Exception ex = e1;
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }
    }
}
