/*
 * Maps one process value to one of 16 colour slots on a control that is always 16 × 16 pixels.
 * Besides the colour table, the field holds a main address, min and max value addresses, an offset
 * and a factor, and every property setter reports edits through GlobalFile.SetChangeFlag. Fields
 * are built either from defaults, with colours copied from GlobalFile.fieldDefaults, or from a
 * cOldFeldDaten record whose addresses, array indexes and colour integers are converted. For web
 * export, GetHTMLDefinition emits a shared JavaScript constructor. GetHTML emits the per-field
 * script that registers the addresses and picks one of 16 PNG files from value * factor + offset,
 * clamped to 0..15. GetPixels and GetPixelsContainer flood-fill a screen image from the field's
 * top-left pixel and return the connected area of that exact colour.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
using System.Data;
using System.Drawing;
using ValvoTra.My;
using System.Drawing.Design;
using System.Text;
using System.IO;
using System.Drawing.Imaging;
using System.Collections;

namespace ValvoTra
{
    /// <summary>
    /// Field type whose colour table has exactly 16 entries, indexed 0..15 both by the Füllfarbe
    /// properties and by the web script's clamped index.
    /// </summary>
    public class Feld_FormFarbSchalter : Feld
    {

        #region Eigenschaften

        /// <summary>
        /// Main process value address, set through the validating Adresse setter. Both constructors
        /// start it as a fresh PVADR(0, 0, 0, 0, 0), so the getters below normally find an object
        /// here.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Added after the factor in the web script: index = value * factor + offset.
        /// </summary>
        private float pr_Offset;
        /// <summary>
        /// Multiplier for the process value before the offset is added. The parameterless
        /// constructor sets it to 1, which leaves the raw value unscaled.
        /// </summary>
        private float pr_Faktor;
        private PVADR pr_MinWertAdresse;       // die Adresse, der min Wert des Füllstandes kommt
        private PVADR pr_MaxWertAdresse;       // die Adresse, der max Wert des Füllstandes kommt
        /// <summary>
        /// Set to true by both constructors and exposed read-only, so nothing in this class ever
        /// clears it.
        /// </summary>
        private bool pr_GrößeNichtÄnderbar;
        /// <summary>
        /// Allocated with 16 slots in both constructors. The Füllfarbe0..Füllfarbe15 properties
        /// write into it in place by fixed index.
        /// </summary>
        private CustomColor[] pr_Farbwahl;      // Farbwerte

        /// <summary>
        /// Reads and writes the inherited pr_Autosize directly and is hidden from the property
        /// grid.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; } set { pr_Autosize = value; }
        }
        #region nicht verwendbar Felder
        /// <summary>
        /// Overridden only to attach Browsable(false), so the property grid hides it; get and set
        /// pass straight through to the base.
        /// </summary>
        [Browsable(false)]
        public override FieldEffect Effect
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

        [Browsable(false)]
        public override int RoundCorners
        {
            get
            {
                return base.RoundCorners;
            }
            set
            {
                base.RoundCorners = value;
            }
        }
        /// <summary>
        /// Unlike the pass-through overrides, this one rebuilds the rectangle from the four edges
        /// and marks the field changed on set. The SizeChanged handler resets any size other than
        /// 16, so assigning (10, 20, 40, 30) leaves the field at (10, 20, 16, 16).
        /// </summary>
        [Browsable(false)]
        public override Rectangle Position
        {
            get
            {
                return new Rectangle(Left, Top, Width, Height);
            }
            set
            {
                Left = value.Left;
                Top = value.Top;
                Width = value.Width;
                Height = value.Height;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }

        [Browsable(false)]
        public override int FieldWidth
        {
            get
            {
                return base.FieldWidth;
            }
            set
            {
                base.FieldWidth = value;
            }
        }

        [Browsable(false)]
        public override int FieldHeight
        {
            get
            {
                return base.FieldHeight;
            }
            set
            {
                base.FieldHeight = value;
            }
        }
        #endregion

        /// <summary>
        /// Gives direct access to the whole colour array; setViewSettings reads a template field's
        /// colours through it. Assigning a new array replaces the reference, and the indexed
        /// properties below then read and write slots 0..15 of that array, so it needs at least 16
        /// entries.
        /// </summary>
        [Browsable(false)]
        public CustomColor[] Füllfarbe
        {
            get { return pr_Farbwahl; }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }

        /// <summary>
        /// This and the next fifteen properties each edit one slot of pr_Farbwahl in place, with
        /// PropertyOrder 12..27 keeping them in slot order in the grid. Each setter marks both the
        /// project and the field as changed.
        /// </summary>
        [PropertyOrder(12)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv0")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe0
        {
            get { return pr_Farbwahl[0]; }
            set
            {
                pr_Farbwahl[0] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(13)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv1")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe1
        {
            get { return pr_Farbwahl[1]; }
            set
            {
                pr_Farbwahl[1] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(14)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv2")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe2
        {
            get { return pr_Farbwahl[2]; }
            set
            {
                pr_Farbwahl[2] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(15)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv3")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe3
        {
            get { return pr_Farbwahl[3]; }
            set
            {
                pr_Farbwahl[3] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(16)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv4")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe4
        {
            get { return pr_Farbwahl[4]; }
            set
            {
                pr_Farbwahl[4] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(17)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv5")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe5
        {
            get { return pr_Farbwahl[5]; }
            set
            {
                pr_Farbwahl[5] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(18)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv6")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe6
        {
            get { return pr_Farbwahl[6]; }
            set
            {
                pr_Farbwahl[6] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(19)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv7")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe7
        {
            get { return pr_Farbwahl[7]; }
            set
            {
                pr_Farbwahl[7] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(20)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv8")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe8
        {
            get { return pr_Farbwahl[8]; }
            set
            {
                pr_Farbwahl[8] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(21)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv9")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe9
        {
            get { return pr_Farbwahl[9]; }
            set
            {
                pr_Farbwahl[9] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(22)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv10")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe10
        {
            get { return pr_Farbwahl[10]; }
            set
            {
                pr_Farbwahl[10] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(23)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv11")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe11
        {
            get { return pr_Farbwahl[11]; }
            set
            {
                pr_Farbwahl[11] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(24)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv12")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe12
        {
            get { return pr_Farbwahl[12]; }
            set
            {
                pr_Farbwahl[12] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(25)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv13")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe13
        {
            get { return pr_Farbwahl[13]; }
            set
            {
                pr_Farbwahl[13] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        [PropertyOrder(26)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv14")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe14
        {
            get { return pr_Farbwahl[14]; }
            set
            {
                pr_Farbwahl[14] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }
        /// <summary>
        /// Slot 15 is the highest. The web script clamps any computed index above 15 to 15, so
        /// every value past the top shows the image for index 15.
        /// </summary>
        [PropertyOrder(27)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*ffs_pv15")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Füllfarbe15
        {
            get { return pr_Farbwahl[15]; }
            set
            {
                pr_Farbwahl[15] = value;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }

        /// <summary>
        /// The setter checks the new address against main-address restrictions for this field and
        /// silently ignores it if validation fails. On success it copies the old address's
        /// ArrayIndex onto the new object before storing it. Example: old index 3, new address with
        /// index 0, and the stored address ends up with 3.
        /// </summary>
        [TypeConverter(typeof(PVConverter))]
        [PropertyOrder(1)]
        [customDescription("*Adresse_desc")]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null)
                    {
                        // Mutates the caller's PVADR instance, so the object passed in carries the
                        // old index afterwards.
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only text from the main address's getInfo, or an empty string when no address is
        /// stored.
        /// </summary>
        [TypeConverter(typeof(PVNameConverter))]
        [PropertyOrder(2)]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [customDescription("*AdressInfo_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                { return pr_Adresse.getInfo; }
                else
                { return string.Empty; }
            }

        }

        /// <summary>
        /// Keeps the flag in two places: slot 0 of the inherited indexer and the address's own
        /// BildOffset_Verwenden. GetHTML reads the address copy to decide whether picture offsets
        /// go into the exported address.
        /// </summary>
        [customDescription("*Bild_Offset_verwenden_desc")]
        [PropertyOrder(3)]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get { return this[0]; }
            set
            {
                this[0] = value;
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Reads 0 when no address exists. Writes pass both the address field and the value by
        /// reference to SetArrayGrenzen, so that method may change either of them.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [PropertyOrder(4)]
        [customCategory("*AdressInfo")]
        [customDescription("*ArrayItem_desc")]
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
            set
            {
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        /// <summary>
        /// Reads false when there is no address, and a write is dropped silently in that case.
        /// Otherwise the flag is stored on the address and later exported as usePictureArrayOffset.
        /// </summary>
        [customDescription("*Array_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [customCategory("*AdressInfo")]
        [PropertyOrder(5)]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                else
                    return default(bool);
            }
            set
            {
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }

            }
        }
        #region MinWertAdresse    


        /// <summary>
        /// Read-only info text for the min value address, or empty when none is stored.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [TypeConverter(typeof(PVNameConverter))]
        [PropertyOrder(4)]
        [customDescription("*AdressInfoMin_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customCategory("*AdressInfoMin")]
        public string AdressInfoMin
        {
            get
            {
                if (pr_MinWertAdresse != null)
                { return pr_MinWertAdresse.getInfo; }
                else
                { return string.Empty; }
            }

        }

        /// <summary>
        /// Read-only info text for the max value address, or empty when none is stored.
        /// </summary>
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customDescription("*AdressInfoMax_desc")]
        [PropertyOrder(6)]
        [TypeConverter(typeof(PVNameConverter))]
        [customCategory("*AdressInfoMax")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        public string AdressInfoMax
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                { return pr_MaxWertAdresse.getInfo; }
                else
                { return string.Empty; }
            }

        }

        /// <summary>
        /// Validated against secondary-address restrictions, with an invalid value ignored. Unlike
        /// Adresse, the setter does not carry the previous ArrayIndex over to the new object.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [customCategory("*AdressInfoMin")]
        [PropertyOrder(3)]
        [customDescription("*MinAdresse_desc")]
        public PVADR MinWertAdresse
        {

            // die Adresse, der min Wert des füllstandes kommt

            get { return pr_MinWertAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Uses slot 1 of the inherited indexer and mirrors the flag into the min address.
        /// </summary>
        [customDescription("*Bild_Offset_verwenden_desc")]
        [customCategory("*AdressInfoMin")]
        [PropertyOrder(5)]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            get { return this[1]; }
            set
            {
                this[1] = value;
                GlobalFile.SetChangeFlag(true);
                pr_MinWertAdresse.BildOffset_Verwenden = value;
            }
        }
        /// <summary>
        /// Reads 0 without a min address. Writes go by reference through SetArrayGrenzen, as for
        /// the main address.
        /// </summary>
        [customCategory("*AdressInfoMin")]
        [customDescription("*ArrayItem_desc")]
        [PropertyOrder(6)]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [TypeConverter(typeof(IntegerConverter))]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinWertAdresse != null)
                {
                    return pr_MinWertAdresse.ArrayIndex;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
            }
        }

        /// <summary>
        /// Reads false without a min address, and a write is ignored in that case.
        /// </summary>
        [customCategory("*AdressInfoMin")]
        [PropertyOrder(7)]
        [customDescription("*Array_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
                else
                    return default(bool);
            }
            set
            {
                if (pr_MinWertAdresse != null)
                {
                    pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }

            }
        }
        #endregion
        #region MaxWertAdresse  

        /// <summary>
        /// Validated against secondary-address restrictions, with invalid values ignored and no
        /// ArrayIndex carried over.
        /// </summary>
        [PropertyOrder(5)]
        [customDescription("*MaxAdresse_desc")]
        [customCategory("*AdressInfoMax")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        public PVADR MaxWertAdresse
        {
            get { return pr_MaxWertAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Uses slot 2 of the inherited indexer and mirrors the flag into the max address.
        /// </summary>
        [PropertyOrder(7)]
        [customCategory("*AdressInfoMax")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            get { return this[2]; }
            set
            {
                this[2] = value;
                GlobalFile.SetChangeFlag(true);
                pr_MaxWertAdresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Reads 0 without a max address. Writes go by reference through SetArrayGrenzen.
        /// </summary>
        [customCategory("*AdressInfoMax")]
        [PropertyOrder(8)]
        [customDescription("*ArrayItem_desc")]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                {
                    return pr_MaxWertAdresse.ArrayIndex;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                SetArrayGrenzen(ref pr_MaxWertAdresse, ref value);
            }
        }

        /// <summary>
        /// Reads false without a max address, and a write is ignored in that case.
        /// </summary>
        [customCategory("*AdressInfoMax")]
        [PropertyOrder(9)]
        [customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
                else
                    return default(bool);
            }
            set
            {
                if (pr_MaxWertAdresse != null)
                {
                    pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }

            }
        }
        #endregion

        /// <summary>
        /// Added after scaling. With value 3, factor 2 and offset 1, the web script picks image 7.
        /// </summary>
        [PropertyOrder(10)]
        [customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*Offset")]
        [customDescription("*Offset_desc")]
        public float Offset
        {
            get { return pr_Offset; }
            set { pr_Offset = value; GlobalFile.SetChangeFlag(true); }
        }
        /// <summary>
        /// The constructor taking cOldFeldDaten parses this from a text formula with Val. A factor
        /// of 0 makes the index equal to the offset regardless of the value.
        /// </summary>
        [PropertyOrder(11)]
        [customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*Faktor")]
        [customDescription("*Faktor_desc")]
        [TypeConverter(typeof(FaktorConverter))]
        public float Faktor
        {
            get { return pr_Faktor; }
            set { pr_Faktor = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Only a getter exists, so the value fixed in the constructor cannot be changed from
        /// outside.
        /// </summary>
        [Browsable(false)]
        public bool GrößeNichtÄnderbar
        {
            get { return pr_GrößeNichtÄnderbar; }
        }


        #endregion



        #region creator dtorsichtbar ist

        /// <summary>
        /// Runs the parameterless constructor first and only then assigns the picture number.
        /// </summary>
        public Feld_FormFarbSchalter(int pic)
            : this()
        {
            BildNr = pic;
        }


        /// <summary>
        /// Default setup for a new field on the designer.
        /// </summary>
        public Feld_FormFarbSchalter()
            : base()
        {

            // The handler is attached before Width and Height are assigned below, so it is already
            // active for those assignments.
            this.SizeChanged += Feld_FormFarbSchalter_SizeChanged;
            pr_GrößeNichtÄnderbar = true;
            // Has to exist before setViewSettings at the end of this constructor, because that
            // method writes into the slots of this array.
            pr_Farbwahl = new CustomColor[16];


            BackColor = Color.Transparent;
            FeldName = string.Empty;
            Layer = 0;
            // Assigned straight to the fields, which bypasses the validation in the address
            // setters.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_Faktor = 1f;
            BorderStyle = BorderStyle.None;
            Width = 16;
            Height = 16;
            // Copies the 16 colours only when the default entry is a Feld_FormFarbSchalter;
            // otherwise the slots stay as the array was allocated.
            setViewSettings(GlobalFile.fieldDefaults[20]); //type-id for ffs
        }


        /// <summary>
        /// Builds the field from a cOldFeldDaten record. Addresses go through the validating
        /// setters, and the change flag is cleared at the end.
        /// </summary>
        public Feld_FormFarbSchalter(cOldFeldDaten f)
            : base()
        {
            this.SizeChanged += Feld_FormFarbSchalter_SizeChanged;
            pr_GrößeNichtÄnderbar = true;
            pr_Farbwahl = new CustomColor[16];

            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Combines two text parameters as low part + high part × 256. For example, 10 and 2
            // give 10 + 2 × 256 = 522.
            InfoText = f.get_TextPara(4) + f.get_TextPara(5) * 256; //Für CLUSTER_Änderungen

            // Goes through the Position override, which marks the field changed. That mark is
            // undone by Changed = false at the end of this constructor.
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            base.isMarkiert = false;
            BildNr = f.BildNr;
            // Only layers 0..15 are taken over; anything negative or above 15 becomes layer 0.
            if ((f.Layer >= 0))
            {
                if ((f.Layer <= 15))
                {
                    Layer = checked(f.Layer);
                }

                else
                {
                    Layer = 0;
                }

            }

            else
            {
                Layer = 0;
            }

            isFixed = f.Fixed;
            FieldgroupableBlocked = true;
            // These addresses are set before the validating setters run below. If a converted
            // address fails validation, the field keeps this fresh PVADR instead of null, and the
            // Adresse setter has an old ArrayIndex to copy.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            // Goes through the setter, so the new address takes over the ArrayIndex of the PVADR
            // set just above before the explicit index assignment further down.
            Adresse = new PVADR(Conversions.ToInteger(f.Adresse1), Conversions.ToInteger(f.Adresse2), Conversions.ToInteger(f.Adresse3), f.Adresse4, 0);
            Offset = f.Offset;
            // VB Val reads the leading numeric part of the text, so "2.5x" gives 2.5 and text
            // without a leading number gives 0.
            Faktor = Conversions.ToSingle(Conversion.Val(f.Formel));
            MinWertAdresse = new PVADR(Conversions.ToInteger(f.MinAdr1), Conversions.ToInteger(f.MinAdr2), Conversions.ToInteger(f.MinAdr3), f.MinAdr4, 0);
            MaxWertAdresse = new PVADR(Conversions.ToInteger(f.MaxAdr1), Conversions.ToInteger(f.MaxAdr2), Conversions.ToInteger(f.MaxAdr3), f.MaxAdr4, 0);
            // The getters return the stored objects, so these lines change the addresses kept in
            // the field. If a setter rejected its value, the index lands on the PVADR set above.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;

            BackColor = Color.Transparent;
            BorderStyle = BorderStyle.None;
            Width = 16;
            Height = 16;
            // Each of the 16 stored integers becomes one colour slot.
            Color C;
            // loop über die 16 Felder
            for (int i = 0; i <= 15; i++)
            {

                // Color.FromArgb(int) splits the integer into alpha, red, green and blue bytes.
                C = Color.FromArgb(Conversions.ToInteger(f[i]));
                // The alpha read from the integer is dropped in favour of 255, and the channels
                // are passed in B, G, R order. For a stored value of 255, C.B is 255 and C.R is 0,
                // so 255 goes in as the second argument.
                pr_Farbwahl[i] = new CustomColor(255, C.B, C.G, C.R);

            }


            C = new Color();

            BildOffsetVerwenden = Conversions.ToShort(f.Bild_Offset_verwenden);
            // Goes through SetArrayGrenzen after the ArrayIndex assignment above. Whatever that
            // method stores from f.Offset_Array is the main address's final array index.
            Hauptadresse_ArrayIndex = f.Offset_Array;


            // Clears the field's own change mark that the setters above set. The global flag
            // raised through GlobalFile.SetChangeFlag is not reset here.
            Changed = false;
        }
        #endregion



        /// <summary>
        /// Draws the arrow picture from the resources at the top-left corner before the base paint
        /// runs. A drawing exception is shown in a message box, and base.OnPaint still runs
        /// afterwards.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {

            try
            {
                pe.Graphics.DrawImage(ValvoTra.My.Resources.Resources.Pictures_FormFarbschalter_pfeil, 0, 0);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("Error draw FF\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }
            base.OnPaint(pe);

        }

        /// <summary>
        /// Returns the localised type name, looked up by key in the current language table.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_formfarbschalter");
        }

        #region Get HTML


        /// <summary>
        /// Erstellt das HTML um das Image anzeigen zu können
        /// </summary>
        /// <returns></returns>
        public static string GetHTMLDefinition()
        {
            // Emits the JavaScript constructor formfarbschalter, which GetHTML instantiates once
            // per field as fieldList[i]. Its state holds four addresses, factor and offset, and
            // the 16-entry anzeige array of image paths.
            StringBuilder sb = null;

            try
            {
                sb = new StringBuilder();
                StringBuilder resultHTML = sb;

                resultHTML.AppendLine("var formfarbschalter = function(canvas){");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("   var canv;");
                resultHTML.AppendLine("   var that = this;");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("   this.pvAdr = null;");
                resultHTML.AppendLine("   this.minAdr = null;");
                resultHTML.AppendLine("   this.maxAdr = null;");
                resultHTML.AppendLine("   this.offset = 0;");
                resultHTML.AppendLine("   this.factor = 1;");
                resultHTML.AppendLine("   this.anzeige = new Array();");
                resultHTML.AppendLine("   this.img = null;");
                resultHTML.AppendLine("   this.statusAdr = null;");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("   function constr(){");
                resultHTML.AppendLine("       canv = canvas;");
                resultHTML.AppendLine("   };constr();");
                resultHTML.AppendLine("");
                // draw clears the canvas first. When a status address with bits is present and its
                // value has the 4 bit set, it returns before drawing, so the field stays blank.
                resultHTML.AppendLine("   this.draw = function(){");
                resultHTML.AppendLine("       var context = canv.getContext('2d');");
                resultHTML.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                resultHTML.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                resultHTML.AppendLine("       }");
                resultHTML.AppendLine("       if (this.img != null)");
                resultHTML.AppendLine("           context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                resultHTML.AppendLine("   }");
                resultHTML.AppendLine("");
                // refresh computes value * factor + offset, truncates it with parseInt and clamps
                // it to 0..15. Example: value 3.7, factor 2, offset 1 gives 8.4, so anzeige[8] is
                // used. A value of -5 with factor 1 and offset 0 gives 0. Without a main address
                // the index stays 0.
                resultHTML.AppendLine("   this.refresh = function(){");
                resultHTML.AppendLine("       var anzeigeIndex = 0;");
                resultHTML.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                resultHTML.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("       if (anzeigeIndex < 0)");
                resultHTML.AppendLine("           anzeigeIndex = 0;");
                resultHTML.AppendLine("       else if (anzeigeIndex > 15)");
                resultHTML.AppendLine("           anzeigeIndex = 15;");
                resultHTML.AppendLine("");
                // The Image object is created once and reused. Its onload handler calls draw, so
                // each src change repaints once the new file has loaded.
                resultHTML.AppendLine("       if (this.img == null){");
                resultHTML.AppendLine("           this.img = new Image();");
                resultHTML.AppendLine("           this.img.onload = function(){");
                resultHTML.AppendLine("               that.draw();");
                resultHTML.AppendLine("           };");
                resultHTML.AppendLine("       }");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("       this.img.src = this.anzeige[anzeigeIndex];");
                resultHTML.AppendLine("   }");
                resultHTML.AppendLine("");
                // Applies the picture offsets to each present address and joins their strings with
                // '$'. The result is sent once as 'REGPV$' + fieldIndex followed by those parts,
                // e.g. main and status give 'REGPV$7$<main>$<status>'. Nothing is sent when no
                // address has bits or when the page-level ws is null. It uses the page-level
                // variables ws, Ex and yy.
                resultHTML.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                resultHTML.AppendLine("       if (ws != null){");
                resultHTML.AppendLine("           var pvString = '';");
                resultHTML.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                resultHTML.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                resultHTML.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                resultHTML.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                resultHTML.AppendLine("               pvString += '$' + this.minAdr.toString();");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                resultHTML.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                resultHTML.AppendLine("               pvString += '$' + this.maxAdr.toString();");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                resultHTML.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                resultHTML.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("           if (pvString != null && pvString.length > 0){");
                resultHTML.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("       }");
                resultHTML.AppendLine("   }");
                resultHTML.AppendLine("");
                // Expects 'address=value'. The first address in the order main, min, max, status
                // whose string matches gets the parsed value. It only stores the value; the image
                // changes once refresh is called.
                resultHTML.AppendLine("   this.UpdatePV = function(pvString){");
                resultHTML.AppendLine("       if (pvString != null && pvString.length > 0){");
                resultHTML.AppendLine("           var split = pvString.split('=');");
                resultHTML.AppendLine("           if (split != null && split.length == 2){");
                resultHTML.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                resultHTML.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                resultHTML.AppendLine("               else if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
                resultHTML.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
                resultHTML.AppendLine("               else if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
                resultHTML.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
                resultHTML.AppendLine("               else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                resultHTML.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                resultHTML.AppendLine("           }");
                resultHTML.AppendLine("       }");
                resultHTML.AppendLine("   }");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("};");

                resultHTML = null;
            }
            catch (Exception ex)
            {
                // An exception while appending is recorded and cleared, and whatever had been
                // appended so far is returned.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            return sb.ToString();
        }


        /// <summary>
        /// Writes an absolutely placed div with a canvas of the fill size, creates the script
        /// object and sets its addresses and 16 image paths. The div's z-index is the negative
        /// field number, e.g. field 12 gets -12, so higher-numbered fields lie further back.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder sb = null;

            try
            {
                sb = new StringBuilder();
                StringBuilder resultHTML = sb;

                resultHTML.AppendLine("<div id=\"Feld_" + fieldIndex + "\" style=\"position:absolute;left:" + xOffset + "px;top:" + yOffset + "px;width:" + fillWidth + "px;height:" + fillHeight + "px;\"></div>");
                resultHTML.AppendLine("<script>");
                resultHTML.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
                resultHTML.AppendLine("           var canvas = document.createElement('canvas');");
                resultHTML.AppendLine("           canvas.width = " + fillWidth + ";");
                resultHTML.AppendLine("           canvas.height = " + fillHeight + ";");
                resultHTML.AppendLine("           div.style.zIndex = " + (FeldNummer * -1) + ";");
                resultHTML.AppendLine("           div.appendChild(canvas);");
                resultHTML.AppendLine("");
                resultHTML.AppendLine("           fieldList[" + fieldIndex + "] = new formfarbschalter(canvas);");
                // Only addresses with BitAnzahl > 0 are exported. When BildOffset_Verwenden is
                // set, the picture, process value and array offsets are passed into
                // ToWebRemoteString. Both flags are emitted as quoted lowercase strings, 'true' or
                // 'false', not as JavaScript booleans.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    if (Adresse.BildOffset_Verwenden)
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureArrayOffset = '" + Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (MinWertAdresse != null && MinWertAdresse.BitAnzahl > 0)
                {
                    if (MinWertAdresse.BildOffset_Verwenden)
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString() + ");");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].minAdr.usePictureOffset = '" + MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].minAdr.usePictureArrayOffset = '" + MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (MaxWertAdresse != null && MaxWertAdresse.BitAnzahl > 0)
                {
                    if (MaxWertAdresse.BildOffset_Verwenden)
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString() + ");");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].maxAdr.usePictureOffset = '" + MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].maxAdr.usePictureArrayOffset = '" + MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                // Handles the inherited status address the same way; draw reads its value later.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    resultHTML.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                // With a field number below 20000 the path includes the picture number: picture 3,
                // field 45, slot 7 gives 'ffs/ffs_3_45_7.png'. From 20000 upward it is
                // 'ffs/ffs_<field>_7.png'.
                for (int i = 0; i <= 15; i++)
                {
                    if (FeldNummer < 20000)
                    {
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].anzeige[" + i + "] = 'ffs/ffs_" + BildNr + "_" + FeldNummer + "_" + i + ".png';");
                    }
                    else
                    {
                        resultHTML.AppendLine("           fieldList[" + fieldIndex + "].anzeige[" + i + "] = 'ffs/ffs_" + FeldNummer + "_" + i + ".png';");
                    }
                }
                resultHTML.AppendLine("");
                // Called after all 16 paths are set, so the first load already finds anzeige
                // filled.
                resultHTML.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
                resultHTML.AppendLine("</script>");

                resultHTML = null;
            }
            catch (Exception ex)
            {
                // Any failure while building the text yields an empty string rather than a partial
                // script.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                return string.Empty;
            }
            finally
            {

            }

            if (sb != null)
                return sb.ToString();
            else
                return string.Empty;
        }

        #endregion

        #region Color-Reader
        /// <summary>
        /// Flood fill from the field's top-left pixel over the project screen image. It returns
        /// every point connected to it with the same exact ARGB colour, or null when no image file
        /// is found. The temporary image folder is searched before the project folder, and PNG
        /// before BMP.
        /// </summary>
        /// <summary>
        /// The points of the field's colour area, on the screen image or, for a container, on the
        /// container's picture.
        /// </summary>
        public Point[] GetLines(bool isContainer, int bildNr, int containerX, int containerY)
        {
            // A missing image file gives null from either reader, and that null is passed through
            // instead of an empty array.
            List<Point> punkte = isContainer ? GetPixelsContainer(bildNr, containerX, containerY) : GetPixels();
            return punkte == null ? null : punkte.ToArray();
        }

        private List<Point> GetPixels()
        {
            List<Point> returnList = new List<Point>();
            string strPathBildVoll = "";

            // The picture number is padded to three digits, so picture 7 becomes Bild_007 in the
            // project folder and tmpImg/BILD_007 in the temporary folder.
            string bildDatei = System.IO.Path.Combine(GlobalFile.glbProject.Path, "Bild_"
                    + Strings.Format(BildNr, "000"));
            string strTemp = System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_"
                    + Strings.Format(BildNr, "000"));
            if (System.IO.File.Exists(strTemp + ".png"))
            {
                strPathBildVoll = strTemp + ".png";
            }
            else if (System.IO.File.Exists(strTemp + ".bmp"))
            {
                strPathBildVoll = strTemp + ".bmp";
            }
            else if (System.IO.File.Exists(bildDatei + ".png"))
            {
                strPathBildVoll = bildDatei + ".png";
            }
            else if (System.IO.File.Exists(bildDatei + ".bmp"))
            {
                strPathBildVoll = bildDatei + ".bmp";
            }
            else
            {
                return null;
            }

            bildDatei = null;
            strTemp = null;


            Bitmap tempImage;
            // The chosen path is checked again before opening; if the file is gone by now, the
            // method returns null.
            if (System.IO.File.Exists(strPathBildVoll))
            {
                //Lt Microsoft/KB/315242 wird Bitmap aus dieser FileStream erstellt, der bleibt daher im Speicher
                System.IO.FileStream fs = new System.IO.FileStream(strPathBildVoll, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                tempImage = (Bitmap)Image.FromStream(fs);
                //Also wieder schliessen und freigeben, alles hat er GDIkracht
                fs.Close();
                fs.Dispose();
                fs = null;
            }
            else
            {
                return null;
            }

            // FastBitmap takes the bitmap by reference for direct pixel access and is unlocked
            // again after the fill, before the bitmap is disposed.
            FastBitmap fastBitmapFile = new FastBitmap(ref tempImage);
            try
            {
                //http://stackoverflow.com/questions/13383970/flood-fill-spreads-over-no-apparent-border
                Color imagefor = fastBitmapFile.GetPixel(Left, Top);
                Color startset;
                // Visited pixels are painted with a marker colour that must differ from the seed,
                // or they would match again and be pushed forever. A pure red seed therefore gets
                // blue, and every other seed gets red.
                if ((imagefor.R == 255 & imagefor.G == 0 & imagefor.B == 0))
                    startset = Color.Blue;
                else
                    startset = Color.Red;

                // Visited drawing routine.

                Stack newPoints = new Stack();
                newPoints.Push(new Point(Left, Top));

                // Depth-first fill with an explicit stack. A pixel reachable from two neighbours
                // can be pushed twice before it is painted, so the same point may appear more than
                // once in the result.
                do
                {
                    // Get top remaining unvisited point.

                    Point pt = (Point)newPoints.Pop();

                    // Mark it as visited.
                    fastBitmapFile.SetPixel(pt.X, pt.Y, startset);
                    returnList.Add(pt);
                    // store read Color
                    Color sideColor;

                    // Check top side.
                    if (pt.Y > 0)
                    {
                        sideColor = fastBitmapFile.GetPixel(pt.X, pt.Y - 1);
                        // The comparison uses the full ARGB value, alpha included, so any pixel
                        // that differs in any channel ends the area.
                        if (sideColor.ToArgb() == imagefor.ToArgb())
                            newPoints.Push(new Point(pt.X, pt.Y - 1));
                    }

                    // Check right side.
                    if (pt.X < fastBitmapFile.Width - 1)
                    {
                        sideColor = fastBitmapFile.GetPixel(pt.X + 1, pt.Y);
                        if (sideColor.ToArgb() == imagefor.ToArgb())
                            newPoints.Push(new Point(pt.X + 1, pt.Y));

                    }

                    // Check bottom side.
                    if (pt.Y < fastBitmapFile.Height - 1)
                    {
                        sideColor = fastBitmapFile.GetPixel(pt.X, pt.Y + 1);
                        if (sideColor.ToArgb() == imagefor.ToArgb())
                            newPoints.Push(new Point(pt.X, pt.Y + 1));
                    }

                    // Check left side.
                    if (pt.X > 0)
                    {
                        sideColor = fastBitmapFile.GetPixel(pt.X - 1, pt.Y);
                        if (sideColor.ToArgb() == imagefor.ToArgb())
                            newPoints.Push(new Point(pt.X - 1, pt.Y));
                    }
                } while (!(newPoints.Count <= 0));
            }
            catch (Exception ex)
            {
                // An exception is shown in a message box, and the points gathered up to then are
                // still returned.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

            fastBitmapFile.Unlock();

            tempImage.Dispose();
            return returnList;
        }

        /// <summary>
        /// Reads only the PNG of the given picture under the DotNet folder. The seed is the
        /// container position plus the field position: a container at (100, 50) and a field at (5,
        /// 8) start at (105, 58). The returned points are in that image's coordinates.
        /// </summary>
        private List<Point> GetPixelsContainer(int bildNr, int containerX, int containerY)
        {
            List<Point> returnList = new List<Point>();
            string strPathBildVoll = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet\\Bild_" + Strings.Format(bildNr, "000") + ".png");

            Bitmap tempImage;
            if (System.IO.File.Exists(strPathBildVoll))
            {
                //Lt Microsoft/KB/315242 wird Bitmap aus dieser FileStream erstellt, der bleibt daher im Speicher
                System.IO.FileStream fs = new System.IO.FileStream(strPathBildVoll, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                tempImage = (Bitmap)Image.FromStream(fs);
                //Also wieder schliessen und freigeben, alles hat er GDIkracht
                fs.Close();
                fs.Dispose();
                fs = null;
            }
            else
            {
                return null;
            }

            FastBitmap fastBitmapFile = new FastBitmap(ref tempImage);
            try
            {
                //http://stackoverflow.com/questions/13383970/flood-fill-spreads-over-no-apparent-border
                Color imagefor = fastBitmapFile.GetPixel(containerX + this.Left, containerY + this.Top);
                Color startset;
                if ((imagefor.R == 255 & imagefor.G == 0 & imagefor.B == 0))
                    startset = Color.Blue;
                else
                    startset = Color.Red;

                // Visited drawing routine.

                Stack newPoints = new Stack();
                newPoints.Push(new Point(containerX + Left, containerY + Top));

                do
                {
                    // Get top remaining unvisited point.
                    Point pt = (Point)newPoints.Pop();

                    // Mark it as visited.
                    fastBitmapFile.SetPixel(pt.X, pt.Y, startset);
                    returnList.Add(pt);
                    // store read Color
                    if (pt.Y < fastBitmapFile.Height && pt.X < fastBitmapFile.Width)
                    {
                        Color sideColor;
                        // Check top side.
                        if (pt.Y > 0)
                        {
                            sideColor = fastBitmapFile.GetPixel(pt.X, pt.Y - 1);
                            if (sideColor.ToArgb() == imagefor.ToArgb())
                                newPoints.Push(new Point(pt.X, pt.Y - 1));
                        }

                        // Check right side.
                        if (pt.X < fastBitmapFile.Width - 1)
                        {
                            sideColor = fastBitmapFile.GetPixel(pt.X + 1, pt.Y);
                            if (sideColor.ToArgb() == imagefor.ToArgb())
                                newPoints.Push(new Point(pt.X + 1, pt.Y));

                        }

                        // Check bottom side.
                        if (pt.Y < fastBitmapFile.Height - 1)
                        {
                            sideColor = fastBitmapFile.GetPixel(pt.X, pt.Y + 1);
                            if (sideColor.ToArgb() == imagefor.ToArgb())
                                newPoints.Push(new Point(pt.X, pt.Y + 1));
                        }

                        // Check left side.
                        if (pt.X > 0)
                        {
                            sideColor = fastBitmapFile.GetPixel(pt.X - 1, pt.Y);
                            if (sideColor.ToArgb() == imagefor.ToArgb())
                                newPoints.Push(new Point(pt.X - 1, pt.Y));
                        }
                    }
                } while (!(newPoints.Count <= 0));
            }
            catch (Exception ex)
            {
                // As in GetPixels, a failure shows a message box and the partial list is still
                // returned.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

            fastBitmapFile.Unlock();

            tempImage.Dispose();
            return returnList;
        }

        /// <summary>
        /// Wandet das Bild in eine Schwarz/Weiß Darstellung um. Punkte die Schwarz sind, werden
        /// in Weiß gewandelt und alle anderen Punkte in Schwarz.
        /// </summary>
        /// <param name="tempImage"></param>
        private void test(Bitmap tempImage)
        {
            // Bytes per pixel for the locked format; formats not listed leave it at 0.
            int iPixComponent = 0;

            BitmapData bitmapData = tempImage.LockBits(new Rectangle(0, 0, tempImage.Width, tempImage.Height), ImageLockMode.ReadWrite,
                tempImage.PixelFormat);
            IntPtr intPtrScan0 = bitmapData.Scan0;

            switch (tempImage.PixelFormat)
            {
                case PixelFormat.Format1bppIndexed:
                case PixelFormat.Format4bppIndexed:
                case PixelFormat.Format8bppIndexed:
                    iPixComponent = 1;
                    break;
                case PixelFormat.Format16bppRgb555:
                case PixelFormat.Format16bppRgb565:
                case PixelFormat.Format16bppGrayScale:
                case PixelFormat.Format16bppArgb1555:
                    iPixComponent = 2;
                    break;
                case PixelFormat.Format24bppRgb:
                    iPixComponent = 3;//byte(blau) green red
                    break;
                case PixelFormat.Format32bppArgb:
                case PixelFormat.Format32bppPArgb:
                case PixelFormat.Format32bppRgb:
                    iPixComponent = 4; //byte(blau) byte(green) byte(red) byte(alpha)
                    break;
                case PixelFormat.Format48bppRgb:
                    iPixComponent = 6;
                    break;
                case PixelFormat.Format64bppArgb:
                case PixelFormat.Format64bppPArgb:
                    iPixComponent = 8;
                    break;
            }

            // Byte count is width × height × bytes per pixel, e.g. 10 × 4 at 24 bpp gives 120
            // bytes copied out and back.
            int pixelCount = tempImage.Width * tempImage.Height * iPixComponent;
            byte[] Pixels = new byte[pixelCount - 1 + 1];

            System.Runtime.InteropServices.Marshal.Copy(intPtrScan0, Pixels, 0, pixelCount);

            // Only every RasterAbstand-th column and row is converted; pixels between grid points
            // keep their bytes.
            for (int x = 0; x <= tempImage.Width - 1; x += GlobalFile.RasterAbstand)
            {
                for (int y = 0; y <= tempImage.Height - 1; y += GlobalFile.RasterAbstand)
                {
                    long linePosition = iPixComponent * x + y * tempImage.Width * iPixComponent;
                    if (linePosition < Pixels.Length - iPixComponent)
                    {
                        // Weights the first three bytes by 299, 587 and 114, and 96000 is the
                        // cut-off. Bytes of 50, 50, 50 sum to 50000 and turn white; bytes of 100,
                        // 100, 100 sum to 100000 and turn black.
                        long result = Pixels[linePosition] * 299 + Pixels[linePosition + 1] * 587 + Pixels[linePosition + 2] * 114;
                        if (result < 96000)
                        {
                            Pixels[linePosition] = 255;
                            Pixels[linePosition + 1] = 255;
                            Pixels[linePosition + 2] = 255;
                        }
                        else
                        {
                            Pixels[linePosition] = 0;
                            Pixels[linePosition + 1] = 0;
                            Pixels[linePosition + 2] = 0;
                        }
                    }
                }
            }

            System.Runtime.InteropServices.Marshal.Copy(Pixels, 0, intPtrScan0, pixelCount);
            tempImage.UnlockBits(bitmapData);
        }

        /// <summary>
        /// Entfernt aufeinanderfolgende doppelte Punkte aus der Liste.
        /// </summary>
        /// <param name="punkte"></param>
        /// <returns></returns>
        private static List<Point> RemoveDuplicates(List<Point> punkte)
        {
            // Keeps a point only when the next point differs, then adds the last one. [A, A, B, A]
            // gives [A, B, A], an empty list stays empty, and a single point is kept.
            List<Point> returnList = new List<Point>();
            int loopPointer = 0;
            for (loopPointer = 0; loopPointer <= punkte.Count - 2; loopPointer++)
            {
                if (!((punkte[loopPointer].X == punkte[loopPointer + 1].X) & (punkte[loopPointer].Y == punkte[loopPointer + 1].Y)))
                    returnList.Add(punkte[loopPointer]);
            }
            if (loopPointer < punkte.Count)
                returnList.Add(punkte[loopPointer]);

            return returnList;
        }
        #endregion
        /// <summary>
        /// Copies the 16 colour slots from a template field of the same type; any other template is
        /// ignored. An exception is logged to the error log and not rethrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_FormFarbSchalter)
                {
                    Feld_FormFarbSchalter ff = ((Feld_FormFarbSchalter)tmp);
                    for (int i = 0; i <= 15; i++)
                    {
                        pr_Farbwahl[i] = ff.Füllfarbe[i];
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                GlobalFile.WriteToErrorLog(ex.ToString());
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Forces the size back to 16 × 16. Setting Width or Height raises SizeChanged again, but
        /// the second call finds 16 and does nothing more.
        /// </summary>
        private void Feld_FormFarbSchalter_SizeChanged(object sender, EventArgs e)
        {
            if (Width != 16)
            {
                Width = 16;
            }

            if (Height != 16)
            {
                Height = 16;
            }
        }
    }
}
