/*
 * Provides a line-chart field: it holds four process-variable addresses (the plotted values, a
 * minimum, a maximum and a sample count) plus appearance settings, shows them in the custom
 * property grid and paints a static preview in the editor. Most setters that change saved state
 * call GlobalFile.SetChangeFlag(true), so edits from the grid, the legacy-data constructor and
 * setViewSettings mark the project as modified. For the browser, the static GetHTMLDefinition
 * emits a JavaScript LineChart class. GetHTML emits per-field script that creates a canvas, builds
 * a LineChart, copies this field's settings and addresses into it and calls refresh. At runtime
 * initPV registers the addresses over ws, UpdatePV stores incoming values, and draw scales each
 * sample between the minimum and maximum.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.Drawing.Design;
using Microsoft.VisualBasic;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public class Feld_LinienDiagramm : Feld
    {
        /// <summary>
        /// Address of the plotted values. GetHTML emits it without a bit-count check, while the
        /// minimum, maximum, sample-count and status addresses are only emitted when their
        /// BitAnzahl is above zero.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Added after the factor in the browser: each sample becomes value * faktor + offset
        /// before it is clamped to the bounds.
        /// </summary>
        private float pr_Offset;
        /// <summary>
        /// Multiplier for every sample in the browser. The int constructor leaves it at 0, and
        /// GetHTML emits 1 for a zero factor, so an unset factor does not flatten the chart.
        /// </summary>
        private float pr_Faktor;
        /// <summary>
        /// Stored as DiagramOrientation but exposed as LinienDiagramOrientation; the two enums are
        /// converted only through their integer values. The browser code reads the integer as 0 to
        /// 3 to choose the drawing direction.
        /// </summary>
        private DiagramOrientation pr_Orientation;
        /// <summary>
        /// Data type number. The browser uses it to choose default bounds when the minimum or
        /// maximum address is missing, and it is sent with the value registration as "#DT=".
        /// </summary>
        private int pr_Datentyp;

        /// <summary>
        /// The live values at these two addresses bound the value axis; in the browser each sample
        /// is clamped into that range before it is scaled.
        /// </summary>
        private PVADR pr_MinWertAdresse;
        private PVADR pr_MaxWertAdresse;
        /// <summary>
        /// When true, the editor insets the background by 2 pixels and draws a two-pixel bevel, and
        /// the browser keeps a 2-pixel border around the plot area.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// Background mode. In the editor, 0 fills with Back_Color, 128 draws the symbol image, and
        /// any other value leaves the control transparent. The browser additionally gives 64 its
        /// own case, which also suppresses the 3D border.
        /// </summary>
        private int pr_Hintergrund;

        /// <summary>
        /// When this address has a bit count, its address string is sent as the sample count
        /// ("#ANZ=") in place of the count that GetHTML computes.
        /// </summary>
        private PVADR pr_AnzahlMesswerte;

        /// <summary>
        /// Index of the browser dash pattern: 0 solid, 1 a dash of 10, 2 a dash of 5, 3 a 10/5/5
        /// pattern.
        /// </summary>
        private int pr_Linientyp;
        /// <summary>
        /// Width index: the editor maps 0 to 1 px, 1 to 2 px and anything else to 3 px; the browser
        /// uses the index plus one.
        /// </summary>
        private int pr_Linienbreite;

        private CustomColor pr_Hintergrundfarbe;
        private CustomColor pr_forecolor;

        /// <summary>
        /// Parallel symbol arrays. Every constructor sizes them to one slot, so index 0 is the only
        /// valid index. Each name is derived from the number as SymbolPath, then the two-digit
        /// hundreds, a backslash and the two-digit remainder.
        /// </summary>
        private int[] pr_SymbolNR;
        private string[] pr_SymbolName;

        /// <summary>
        /// Plain flag; it is only read and written through SymbolLoaded and raises no change flag.
        /// </summary>
        private bool pr_SymbolLoaded;

        /// <summary>
        /// Hidden from the property grid; the override only forwards to the base implementation.
        /// </summary>
        [Browsable(false)]
        public override FieldEffect Effect { get => base.Effect; set => base.Effect = value; }

        [Browsable(false)]
        public override int RoundCorners { get => base.RoundCorners; set => base.RoundCorners = value; }

        /// <summary>
        /// Hidden from the grid and forwards to the base field pr_Autosize without raising the
        /// change flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size { get => this.pr_Autosize; set => this.pr_Autosize = value; }



        /// <summary>
        /// The setter checks the candidate against the main-address restrictions and silently
        /// ignores an invalid value. When an address already exists, its ArrayIndex is copied onto
        /// the new value, so choosing another variable in the grid keeps the selected array item.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*Adresse_desc"), CustomPropertyGrid.PropertyOrder(1), TypeConverter(typeof(PVConverter))]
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
                    {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    this.pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// Read-only grid text taken from the address's getInfo; it is an empty string when no
        /// address is set.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*AdressInfo_desc"), CustomPropertyGrid.DisplayName("*GlbName"), CustomPropertyGrid.PropertyOrder(2), TypeConverter(typeof(PVNameConverter)), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfo
        {
            get
            {
                if (this.pr_Adresse != null)
                {
                    return this.pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// The flag is stored in slot 0 of the base class's bool indexer (slots 1, 2 and 3 hold the
        /// flags of the minimum, maximum and sample-count addresses). It is also mirrored onto the
        /// address object, whose BildOffset_Verwenden GetHTML reads to decide whether picture
        /// offsets are folded into the emitted address. Inside this class this[...] resolves to the
        /// int symbol indexer, so the bool slots are reached through base[...].
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.PropertyOrder(3)]
        public bool Hauptadresse_Bild_Offset_verwenden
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
        /// The getter reports 0 when there is no address. The setter passes both the address field
        /// and the requested index by reference to SetArrayGrenzen, so that method can change the
        /// stored address and the index itself.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem"), CustomPropertyGrid.PropertyOrder(4)]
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
                this.SetArrayGrenzen(ref pr_Adresse, ref value); 
            }
        }
        /// <summary>
        /// Without an address the setter does nothing, and no change flag is raised.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(5), TypeConverter(typeof(BooleanConverter))]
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
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }


        /// <summary>
        /// Read-only grid text for the minimum address; it is empty when that address is null.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*AdressInfoMin_desc"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(4)]
        public string AdressInfoMin
        {
            get
            {
                if (this.pr_MinWertAdresse != null)
                {
                    return this.pr_MinWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// The setter checks against the restrictions for secondary addresses rather than the main
        /// address. Otherwise it follows Adresse: it ignores invalid values and carries over the
        /// previous ArrayIndex.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*MinAdresse_desc"), CustomPropertyGrid.DisplayName("*Adresse"), CustomPropertyGrid.PropertyOrder(3)]
        public PVADR MinWertAdresse
        {
            get
            {
                return this.pr_MinWertAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MinWertAdresse != null)
                    {
                        value.ArrayIndex = pr_MinWertAdresse.ArrayIndex;
                    }
                    this.pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
                
            }
        }
        /// <summary>
        /// Uses base flag slot 1 and mirrors the value onto the minimum address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(5), TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                return base[1];
            }
            set
            {
                base[1] = value;
                GlobalFile.SetChangeFlag(true);
                this.pr_MinWertAdresse.BildOffset_Verwenden = value;
            }
        }
        /// <summary>
        /// Same pattern as Hauptadresse_ArrayIndex, applied to the minimum address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem"), CustomPropertyGrid.PropertyOrder(6)]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinWertAdresse != null)
                {
                    return pr_MinWertAdresse.ArrayIndex;
                }
                return 0;
            }
            set
            {
                this.SetArrayGrenzen(ref pr_MinWertAdresse, ref value); 
            }
        }
        /// <summary>
        /// Has no effect and raises no change flag while the minimum address is null.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(7), TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinWertAdresse != null)
                {
                    return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
                }
                return false;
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

        /// <summary>
        /// Read-only grid text for the maximum address; it is empty when that address is null.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.customDescription("*AdressInfoMax_desc"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(6)]
        public string AdressInfoMax
        {
            get
            {
                if (this.pr_MaxWertAdresse != null)
                {
                    return this.pr_MaxWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Checked against the restrictions for secondary addresses. The previous ArrayIndex is
        /// carried over onto the new value.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.customDescription("*MaxAdresse_desc"), CustomPropertyGrid.DisplayName("*Adresse"), CustomPropertyGrid.PropertyOrder(5)]
        public PVADR MaxWertAdresse
        {
            get
            {
                return this.pr_MaxWertAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxWertAdresse != null)
                    {
                        value.ArrayIndex = pr_MaxWertAdresse.ArrayIndex;
                    }
                    this.pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// Uses base flag slot 2 and mirrors the value onto the maximum address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(7), TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                return base[2];
            }
            set
            {
                base[2] = value;
                GlobalFile.SetChangeFlag(true);
                this.pr_MaxWertAdresse.BildOffset_Verwenden = value;
            }
        }
        /// <summary>
        /// Same pattern as Hauptadresse_ArrayIndex, applied to the maximum address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem"), CustomPropertyGrid.PropertyOrder(8)]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                {
                    return pr_MaxWertAdresse.ArrayIndex;
                }
                return 0;
            }
            set
            {
                this.SetArrayGrenzen(ref pr_MaxWertAdresse, ref value); 
            }
        }
        /// <summary>
        /// Has no effect and raises no change flag while the maximum address is null.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(9), TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                {
                    return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
                }
                return false;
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





        /// <summary>
        /// GetHTML writes this value with any comma replaced by a dot, so a culture that prints
        /// "1,5" still yields the JavaScript literal 1.5.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.customDescription("*Offset_desc"), CustomPropertyGrid.DisplayName("*Offset"), CustomPropertyGrid.PropertyOrder(11)]
        public float Offset
        {
            get
            {
                return this.pr_Offset;
            }
            set
            {
                this.pr_Offset = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// The legacy constructor reads this value with Conversion.Val. GetHTML replaces a zero
        /// factor with 1 and a decimal comma with a dot.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.customDescription("*Faktor_desc"), CustomPropertyGrid.DisplayName("*Faktor"), CustomPropertyGrid.PropertyOrder(12), TypeConverter(typeof(FaktorConverter))]
        public float Faktor
        {
            get
            {
                return this.pr_Faktor;
            }
            set
            {
                this.pr_Faktor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }




        /// <summary>
        /// The setter compares the integer values and only stores the value and raises the change
        /// flag when they differ. Setting the current orientation again is therefore a no-op.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.customDescription("*DBReport_Orientation_desc"), CustomPropertyGrid.DisplayName("*DBReport_Orientation"), TypeConverter(typeof(LiniendiagrammOrientationConverter)), CustomPropertyGrid.PropertyOrder(13)]
        public LinienDiagramOrientation Orientation
        {
            get
            {
                return (LinienDiagramOrientation)this.pr_Orientation;
            }
            set
            {
                if ((int)value != (int)pr_Orientation)
                {
                    this.pr_Orientation = (DiagramOrientation)value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }






        /// <summary>
        /// The browser reads 0, 1 and 2 to choose default bounds: a 16-bit signed range, a 32-bit
        /// signed range, or -2147483648 up to Number.MAX_VALUE. Other values leave a missing bound
        /// at 0.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*DatenTypAnzeige_desc"), CustomPropertyGrid.DisplayName("*DatenTypAnzeige"), TypeConverter(typeof(DatenTypAuswahlConverter)), CustomPropertyGrid.PropertyOrder(15)]
        public int DatenTypAnzeige
        {
            get
            {
                return this.pr_Datentyp;
            }
            set
            {
                this.pr_Datentyp = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Read by OnPaint for the inset and bevel, and emitted to the browser as the string 'true'
        /// or 'false'.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*3DRahmen_desc"), CustomPropertyGrid.DisplayName("*3DRahmen"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.PropertyOrder(13)]
        public bool Mode3D
        {
            get
            {
                return this.pr_Mode3D;
            }
            set
            {
                this.pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// The value is emitted unchanged as backgroundType; see pr_Hintergrund for the cases the
        /// editor and the browser handle.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*LinienHintergrund_desc"), CustomPropertyGrid.DisplayName("*LinienHintergrund"), TypeConverter(typeof(LinienDiagrammHintergrundConverter)), CustomPropertyGrid.PropertyOrder(9)]
        public int Hintergrund
        {
            get
            {
                return this.pr_Hintergrund;
            }
            set
            {
                this.pr_Hintergrund = value;
                GlobalFile.SetChangeFlag(true);
            }
        }





        [CustomPropertyGrid.customCategory("*AnzahlMesswerteInfo"), CustomPropertyGrid.customDescription("*AnzahlMesswerteInfo_desc"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(8)]
        public string AnzahlMesswerteInfo
        {
            get
            {
                if (this.pr_MinWertAdresse != null)
                {
                    return this.pr_AnzahlMesswerte.getInfo;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Checked like the other secondary addresses. When it has a bit count, GetHTML sends its
        /// address as the "#ANZ=" part instead of computing a count.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AnzahlMesswerteInfo"), CustomPropertyGrid.customDescription("*AnzahlMesswerte_desc"), CustomPropertyGrid.DisplayName("*Adresse"), CustomPropertyGrid.PropertyOrder(7)]
        public PVADR AnzahlMesswerte
        {
            get
            {
                return this.pr_AnzahlMesswerte;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_AnzahlMesswerte != null)
                    {
                        value.ArrayIndex = pr_AnzahlMesswerte.ArrayIndex;
                    }
                    this.pr_AnzahlMesswerte = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// Uses base flag slot 3 and mirrors the value onto the sample-count address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AnzahlMesswerteInfo"), CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(9), TypeConverter(typeof(BooleanConverter))]
        public bool AnzahlMesswerte_Bild_Offset_verwenden
        {
            get
            {
                return base[3];
            }
            set
            {
                base[3] = value;
                GlobalFile.SetChangeFlag(true);
                this.pr_AnzahlMesswerte.BildOffset_Verwenden = value;
            }
        }
        /// <summary>
        /// Same pattern as Hauptadresse_ArrayIndex, applied to the sample-count address.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AnzahlMesswerteInfo"), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem"), CustomPropertyGrid.PropertyOrder(10)]
        public int AnzahlMesswerte_ArrayIndex
        {
            get
            {
                if (pr_AnzahlMesswerte != null)
                {
                    return pr_AnzahlMesswerte.ArrayIndex;
                }
                return 0;
            }
            set
            {
                this.SetArrayGrenzen(ref pr_AnzahlMesswerte, ref value); 
            }
        }
        /// <summary>
        /// Has no effect and raises no change flag while the sample-count address is null.
        /// </summary>
        [CustomPropertyGrid.customCategory("*AnzahlMesswerteInfo"), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(11), TypeConverter(typeof(BooleanConverter))]
        public bool AnzahlMesswerte_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_AnzahlMesswerte != null)
                {
                    return pr_AnzahlMesswerte.ArrayIndexOffset_Verwenden;
                }
                return false;
            }
            set
            {
                if (pr_AnzahlMesswerte != null)
                {
                    pr_AnzahlMesswerte.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }






        /// <summary>
        /// The value is emitted unchanged as lineType. In the browser, values outside 0 to 3 draw
        /// solid, because draw clears the dash pattern after every stroke.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*Linientyp_desc"), CustomPropertyGrid.DisplayName("*Linientyp"), TypeConverter(typeof(LinienTypConverter)), CustomPropertyGrid.PropertyOrder(14), Editor(typeof(LinienTypSelector), typeof(UITypeEditor))]
        public int Linientyp
        {
            get
            {
                return this.pr_Linientyp;
            }
            set
            {
                this.pr_Linientyp = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// The editor preview maps 0 to 1 px, 1 to 2 px and anything higher to 3 px. The browser
        /// uses the value plus one, so the two only agree for 0 to 2.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*Linienbreite_desc"), CustomPropertyGrid.DisplayName("*Linienbreite"), Editor(typeof(LinienBreiteSelector), typeof(UITypeEditor)), TypeConverter(typeof(LinienBreiteConverter)), CustomPropertyGrid.PropertyOrder(15)]
        public int Linienbreite
        {
            get
            {
                return this.pr_Linienbreite;
            }
            set
            {
                this.pr_Linienbreite = value;
                GlobalFile.SetChangeFlag(true);
            }
        }




        /// <summary>
        /// Int indexer over the symbol numbers, published under the name SymbolNr. Only index 0
        /// exists, and any other index throws IndexOutOfRangeException. Writing through it updates
        /// only the number, not the stored name.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get { return this.pr_SymbolNR[index]; }
            set {
                this.pr_SymbolNR[index] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// The method pair gives indexed access to the symbol-name array; callers build the name
        /// from the symbol number.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return this.pr_SymbolName[index];
        }
        /// <summary>
        /// Stores the name as given and raises the change flag; it does not check the name against
        /// the symbol number.
        /// </summary>
        public void set_SymbolName(int index, string value)
        {
            this.pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }

        /// <summary>
        /// Grid view of symbol slot 0, the same slot as this[0]. GetHTML builds the browser image
        /// path from this number, while OnPaint loads the image by the stored name.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*Symbolwahl_desc"), CustomPropertyGrid.DisplayName("*Symbol"), TypeConverter(typeof(SymbolConverter)), Editor(typeof(SymbolSelector), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(18)]
        public int BackGroundSymbol
        {
            get
            {
                return this.pr_SymbolNR[0];
            }
            set {
                this.pr_SymbolNR[0] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Not shown in the grid and does not mark the project as changed.
        /// </summary>
        [Browsable(false)]
        public bool SymbolLoaded
        {
            get { return this.pr_SymbolLoaded; }
            set { this.pr_SymbolLoaded = value;}
        }


        /// <summary>
        /// The editor uses this color for background 0, and GetHTML emits it as an HTML color
        /// string into bg_color.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*BackColor_desc"), CustomPropertyGrid.DisplayName("*BackColor"), TypeConverter(typeof(CustomColorConverter)), Editor(typeof(CustomColorSelector), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(17)]
        public CustomColor Back_Color
        {
            get
            {
                return this.pr_Hintergrundfarbe;
            }
            set {
                this.pr_Hintergrundfarbe = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Pen color for the editor preview line and the browser's strokeStyle.
        /// </summary>
        [CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*ForeColor_desc"), CustomPropertyGrid.DisplayName("*ForeColor"), TypeConverter(typeof(CustomColorConverter)), Editor(typeof(CustomColorSelector), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(16)]
        public CustomColor Fore_Color
        {
            get
            {
                return this.pr_forecolor;
            }
            set {
                this.pr_forecolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Sets only the symbol arrays and the picture number. The addresses stay null and the
        /// factor stays 0 until they are assigned elsewhere.
        /// </summary>
        public Feld_LinienDiagramm(int pic)
        {
            this.pr_SymbolNR = new int[1];
            this.pr_SymbolName = new string[1];
            this.BildNr = pic;
        }
        public Feld_LinienDiagramm()
        {
            this.pr_SymbolNR = new int[1];
            this.pr_SymbolName = new string[1];
            this.FeldName = String.Empty;
            this.Layer = 0;
            // Every address starts as a blank PVADR, so the getters, the Info texts and GetHTML
            // have objects to work with.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            this.pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            this.pr_AnzahlMesswerte = new PVADR(0, 0, 0, 0, 0);
            // A factor of 1 leaves samples unscaled in the browser.
            this.pr_Faktor = 1;
            // Copies appearance from a stored default field. Because existingField defaults to
            // false, the size and the symbol are copied as well.
            this.setViewSettings(GlobalFile.fieldDefaults[23]);
        }
        /// <summary>
        /// Builds the field from a legacy record. The addresses are assigned through the validating
        /// setters, and their array indices are set only afterwards, because those setters copy the
        /// previous index onto the new value.
        /// </summary>
        public Feld_LinienDiagramm(cOldFeldDaten f)
        {
            this.pr_SymbolNR = new int[1];
            this.pr_SymbolName = new string[1];
            this.pr_Feldnummer = f.FeldNum;
            // TrimEnd with an empty character array trims trailing white space.
            this.FeldName = f.FeldNam.TrimEnd(new char[0]);
            // Combines two text parameters as high and low byte; for example, parameter 5 = 1 and
            // parameter 4 = 2 give 256 * 1 + 2 = 258.
            this.InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            base.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            this.isMarkiert = false;
            this.BildNr = f.BildNr;
            // Only layers 0 to 15 are accepted; any other stored layer falls back to 0.
            if ((f.Layer >= 0) && (f.Layer <= 15))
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
            // A blank main address is installed first, so the field is not null even if the legacy
            // address fails validation in the setter below.
            this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            this.Offset = f.Offset;
            // Conversion.Val parses the leading number with a dot as the decimal separator
            // whatever the culture; for example, "2.5x" gives 2.5, and text without a number gives
            // 0.
            this.Faktor = (float)Conversion.Val(f.Formel);
            // These three fields are still null here, so their setters carry over no array index,
            // and a value that fails validation leaves the field null.
            this.MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
            this.MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
            // Any non-zero legacy value enables the 3D frame.
            this.Mode3D = f.D3Darst != 0;
            this.Hintergrund = f.get_TextPara(0);
            // The sample-count address comes from the legacy MinGrenz fields.
            this.AnzahlMesswerte = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, f.MinGrenz4, 0);
            // The line type and width come from the legacy Nachkomma and PassWort slots.
            this.Linientyp = f.Nachkomma;
            this.Linienbreite = f.PassWort;
            // These writes override the index that the setters carried over from the placeholder
            // objects.
            this.Adresse.ArrayIndex = f.ArrayItem;
            this.MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            this.MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
            this.AnzahlMesswerte.ArrayIndex = f.MinGrenz_ArrayIndex;
            this.DatenTypAnzeige = f.get_TextPara(1);

            this.Orientation = (LinienDiagramOrientation)f.get_TextPara(2);
            // Color.FromArgb splits the stored integer, and its components go to CustomColor in B,
            // G, R order, that is, starting with the low byte. Alpha is always forced to 255
            // regardless of the stored top byte.
            Color c0 = System.Drawing.Color.FromArgb((int)f[0]);
            this.Back_Color = new CustomColor(255, c0.B, c0.G, c0.R);
            c0 = System.Drawing.Color.FromArgb((int)f[1]);
            this.Fore_Color = new CustomColor(255, c0.B, c0.G, c0.R);

            c0 = new Color();
            // Reads the symbol number for each slot (only slot 0 exists) from the legacy text
            // votes.
            for (int i0 = 0; i0 < this.pr_SymbolNR.Length; i0++)
            {
                this[i0] = f.get_TextVote(i0);
            }
            for (int i0 = 0; i0 < this.pr_SymbolNR.Length; i0++)
            {
                // Splits the number into hundreds and remainder, each padded to two digits: 507
                // gives "05\\07", and 1234 gives "12\\34", both appended to SymbolPath.
                int i1 = this[i0] / 100;
                int i2 = this[i0] % 100;
                this.set_SymbolName(i0, GlobalFile.SymbolPath + Strings.Right("00" + i1.ToString(), 2) + "\\" + Strings.Right("00" + i2.ToString(), 2));
            }
            this.BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            // The final write of the main address's array index goes through SetArrayGrenzen with
            // the legacy Offset_Array value, after the ArrayItem value assigned above.
            this.Hauptadresse_ArrayIndex = f.Offset_Array;
        }

        /// <summary>
        /// Paints a fixed zigzag preview, not live data: the background according to
        /// pr_Hintergrund, then four line segments, then the optional bevel. BackColor is
        /// reassigned on every paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            int f0 = this.pr_Hintergrund;
            int BGRANDBREITE = 0;
            int BGRANDHOEHE = 0;
            int grandx = 0;
            int grandy = 0;
            Image b0 = null;

            switch (f0)
            {
                case 0:
                    this.BackColor = Color.FromArgb(255, 192, 192, 192);
                    pe.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                    // With the 3D frame the fill is inset by 2 pixels on each side, leaving room
                    // for the two-pixel bevel drawn at the end.
                    if (this.Mode3D)
                    {
                        pe.Graphics.FillRectangle(new System.Drawing.SolidBrush(this.pr_Hintergrundfarbe.ToColor(false)), 2, 2, this.Width - 4, this.Height - 4);

                    }
                    else
                    {
                        pe.Graphics.FillRectangle(new System.Drawing.SolidBrush(this.pr_Hintergrundfarbe.ToColor(false)), 0, 0, this.Width, this.Height);

                    }
                    break;
                case 128:
                    this.BackColor = Color.FromArgb(255, 192, 192, 192);
                    pe.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                    // A negative symbol number skips the image; the control then shows only the
                    // gray BackColor.
                    if (pr_SymbolNR[0] >= 0)
                    {
                        BGRANDBREITE = this.Width;
                        BGRANDHOEHE = this.Height;
                        if (this.pr_Mode3D == true)
                        {
                            grandx = 2;
                            grandy = 2;
                            BGRANDBREITE -= 4;
                            BGRANDHOEHE -= 4;
                        }

                        // Guards against controls too small for the inset; for example, a
                        // 3-pixel-wide control with 3D gives a width of -1, and the image is
                        // skipped.
                        if ((BGRANDBREITE > 0) && (BGRANDHOEHE > 0))
                        {
                            // Loads the image through GlobalFile's symbol cache by the stored
                            // symbol name, not by the number.
                            b0 = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), 0, false);
                            GlobalFile.DrawImage(pe.Graphics, b0, grandx, grandy, BGRANDBREITE, BGRANDHOEHE, false);
                            b0 = null;
                        }
                    }
                    break;
                // Every background mode other than 0 and 128, including 64, leaves the control
                // transparent in the editor.
                default:
                    this.BackColor = Color.Transparent;
                    break;
            }

            // The pen uses Fore_Color; its width comes from the index switch below.
            Pen p0 = new Pen(this.Fore_Color.ToColor(false));

            switch (pr_Linienbreite)
            {
                case 0:
                    {
                        p0.Width = 1;
                        break;
                    }
                case 1:
                    {
                        p0.Width = 2;
                        break;
                    }
                default:
                    {
                        p0.Width = 3;
                        break;
                    }
            }

            // Fixed preview polyline through proportional points. For a 200 x 80 control it runs
            // (1,80), (50,60), (100,50), (150,20), (200,40). Convert.ToInt32 rounds halves to
            // even, so a width of 202 gives 50 for the quarter point.
            pe.Graphics.DrawLine(p0, 1,this.Height, Convert.ToInt32((double)this.Width / 4), Convert.ToInt32(((double)this.Height / 4) * 3));
            pe.Graphics.DrawLine(p0, Convert.ToInt32((double)this.Width / 4), Convert.ToInt32(((double)this.Height / 4) * 3), Convert.ToInt32((double)this.Width / 2), Convert.ToInt32(((double)this.Height / 8) * 5));
            pe.Graphics.DrawLine(p0, Convert.ToInt32((double)this.Width / 2), Convert.ToInt32(((double)this.Height / 8) * 5), Convert.ToInt32((double)this.Width / 4) * 3, Convert.ToInt32((double)this.Height / 4));
            pe.Graphics.DrawLine(p0, Convert.ToInt32((double)this.Width / 4) * 3, Convert.ToInt32((double)this.Height / 4), this.Width, Convert.ToInt32((double)this.Height / 2));

            // Two-pixel bevel: dark and darker lines on the left and top, light and lighter lines
            // on the right and bottom, in the border colors from GlobalFile.
            if (this.pr_Mode3D)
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

                // The four bevel pens are disposed after use.
                pen1.Dispose(); pen2.Dispose(); pen3.Dispose(); pen4.Dispose();
                pen1 = null; pen2 = null; pen3 = null; pen4 = null;
            }
            // The base painting runs after this field's own drawing, so anything it draws lies on
            // top.
            base.OnPaint(pe);
        }

        /// <summary>
        /// Returns the localized type name from GlobalFile.Language.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_liniendiagramm");
        }

        /// <summary>
        /// Returns the source of the JavaScript LineChart class as text. The per-field script from
        /// GetHTML constructs instances of it with new LineChart(canvas), so this definition must
        /// be on the page first.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder html = null;

            try
            {
                html = new StringBuilder();
                StringBuilder sb0 = html;

                // The constructor keeps the canvas in the closure variable canv, and 'that' keeps
                // the instance available for the image onload callback in refresh.
                sb0.AppendLine("var LineChart = function(canvas){");
                sb0.AppendLine();
                sb0.AppendLine("   var canv;");
                sb0.AppendLine("   var that = this;");
                sb0.AppendLine();
                sb0.AppendLine("   this.divID = '';");
                sb0.AppendLine("   this.values = null;");
                sb0.AppendLine("   this.pvAddress = null;");
                sb0.AppendLine("   this.strpvAddress = '';");
                sb0.AppendLine("   this.statusAdr = null;");
                sb0.AppendLine("   this.minAdr = null;");
                sb0.AppendLine("   this.maxAdr = null;");
                sb0.AppendLine("   this.valueCountAdr = null;");
                // border3D is compared as a string, matching the lowercased 'true' or 'false' that
                // GetHTML writes.
                sb0.AppendLine("   this.border3D = 'false';");
                sb0.AppendLine("   this.backgroundType = 0;");
                sb0.AppendLine("   this.lineType = 0;");
                sb0.AppendLine("   this.lineWidth = 0;");
                sb0.AppendLine("   this.bg_color = 0;");
                sb0.AppendLine("   this.fg_color = 0;");
                sb0.AppendLine("   this.faktor = 1;");
                sb0.AppendLine("   this.offset = 0;");
                sb0.AppendLine("   this.datatype = 0;");
                sb0.AppendLine("   this.orientation = 0;");
                sb0.AppendLine("   this.symbol = null;");
                sb0.AppendLine("   this.img = null;");

                sb0.AppendLine();
                sb0.AppendLine("   function constr(){");
                sb0.AppendLine("       canv = canvas;");
                sb0.AppendLine("   };constr();");
                sb0.AppendLine();
                // Redraws the whole chart from scratch: clear, background, polyline, border,
                // status overlay.
                sb0.AppendLine("   this.draw = function(){");
                sb0.AppendLine("       var context = canv.getContext('2d');");
                sb0.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb0.AppendLine();
                // If the status address is set and bit value 4 is present, draw returns right
                // after clearing, so the canvas stays empty.
                sb0.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb0.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb0.AppendLine("       }");
                

                sb0.AppendLine("       var bgColor = this.bg_color;");
                sb0.AppendLine("       var fgColor = this.fg_color;");
                sb0.AppendLine();
                // With the 3D frame, a 2-pixel border is kept free on every side; all plot
                // coordinates below are inset by it.
                sb0.AppendLine("       var border = 0;");
                sb0.AppendLine("       if (this.border3D == 'true')");
                sb0.AppendLine("           border = 2;");
                sb0.AppendLine();
                // Mode 64 draws no background, mode 128 draws the preloaded image if it exists,
                // and any unknown mode draws nothing.
                sb0.AppendLine("       switch (this.backgroundType){");
                sb0.AppendLine("           case 0:");
                sb0.AppendLine("               context.fillStyle = bgColor;");
                sb0.AppendLine("               context.fillRect(0, 0, canv.width, canv.height);");
                sb0.AppendLine("               break;");
                sb0.AppendLine("           case 64:");
                sb0.AppendLine("               break;");
                sb0.AppendLine("           case 128:");
                sb0.AppendLine("               if (this.img != null)");
                sb0.AppendLine("                   context.drawImage(this.img, border, border, canv.width - (2 * border), canv.height - (2 * border));");
                sb0.AppendLine("               break;");
                sb0.AppendLine("           default:");
                sb0.AppendLine("               break;");
                sb0.AppendLine("       }");
                sb0.AppendLine();
                // With no values received yet, only the background, the border and the status
                // overlay are drawn.
                sb0.AppendLine("       if ( this.values != null && this.values.length > 0 ) {");
                sb0.AppendLine("           context.strokeStyle = fgColor;");
                // Canvas line width is the index plus one: 0 gives 1 px, 1 gives 2 px, 3 gives 4
                // px.
                sb0.AppendLine("           context.lineWidth = this.lineWidth + 1;");
                sb0.AppendLine("           switch (this.lineType){");
                sb0.AppendLine("               case 0:");
                sb0.AppendLine("                   context.setLineDash([]);");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 1:");
                sb0.AppendLine("                   context.setLineDash([10]);");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 2:");
                sb0.AppendLine("                   context.setLineDash([5]);");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 3:");
                sb0.AppendLine("                   context.setLineDash([10, 5, 5]);");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("           }");
                sb0.AppendLine();
                // Start point of the path from the first sample; the orientation switch below
                // recomputes it after the bounds are known.
                sb0.AppendLine("           var currentValue = ( this.values[0] * this.faktor) + this.offset;");
                sb0.AppendLine("           var x = canv.width - border;");
                sb0.AppendLine("           var y = Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.height - (2 * border));");
                // Bounds come from the live minimum and maximum values. When an address is missing
                // or has no bits, the data type picks a default; for example, datatype 0 uses
                // -32768 to 32767.
                sb0.AppendLine("           var minValue = (this.minAdr != null) ? this.minAdr.wert : 0;");
                sb0.AppendLine("           var maxValue = (this.maxAdr != null) ? this.maxAdr.wert : 0;");
                sb0.AppendLine("           if (this.minAdr == null || this.minAdr.bitanzahl < 1){");
                sb0.AppendLine("            switch (this.datatype) {");
                sb0.AppendLine("             case 0:");
                sb0.AppendLine("              minValue = -32768;");
                sb0.AppendLine("              break;");
                sb0.AppendLine("             case 1:");
                sb0.AppendLine("              minValue = -2147483648;");
                sb0.AppendLine("              break;");
                sb0.AppendLine("             case 2:");
                sb0.AppendLine("              minValue = -2147483648;");
                sb0.AppendLine("            }");
                sb0.AppendLine("           }");
                sb0.AppendLine("           if (this.maxAdr == null || this.maxAdr.bitanzahl < 1){");
                sb0.AppendLine("            switch (this.datatype) {");
                sb0.AppendLine("             case 0:");
                sb0.AppendLine("              maxValue = 32767;");
                sb0.AppendLine("              break;");
                sb0.AppendLine("             case 1:");
                sb0.AppendLine("              maxValue = 2147483647;");
                sb0.AppendLine("              break;");
                sb0.AppendLine("             case 2:");
                sb0.AppendLine("              maxValue =  Number.MAX_VALUE;");
                sb0.AppendLine("            }");
                sb0.AppendLine("           }");
                // Spacing between samples along the length of the plot. The orientation switch
                // below sets it again from the width or the height.
                sb0.AppendLine("           var valueCount = this.values.length;");
                sb0.AppendLine("           var valueDistance =1;");
                sb0.AppendLine("           if ( valueCount >0 ) {");
                // With exactly one value the divisor is zero and valueDistance becomes Infinity;
                // the loop then only uses i = 0, where 0 * Infinity gives NaN for x (or y in
                // orientations 2 and 3).
                sb0.AppendLine("             valueDistance = (canv.width - (2 * border)) / (valueCount - 1);");
                sb0.AppendLine("           }");
                sb0.AppendLine();
                // Orientation 0 starts at the right edge, 1 at the left, 2 at the bottom and 3 at
                // the top. Values are scaled upward from the bottom for 0 and 1, and leftward from
                // the right edge for 2 and 3.
                sb0.AppendLine("           switch (this.orientation){");
                sb0.AppendLine("               case 0:");
                sb0.AppendLine("                  x = canv.width - border;");
                sb0.AppendLine("                  y = canv.height - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.height - (2 * border));");
                // Each orientation sets its own start point and spacing; cases 2 and 3 space the
                // samples along the height, matching the per-sample switch below.
                sb0.AppendLine("                  valueDistance = (canv.width - (2 * border)) / (valueCount - 1);");
                sb0.AppendLine("                  break;");
                sb0.AppendLine("               case 1:");
                sb0.AppendLine("                  x =  border;");
                sb0.AppendLine("                  y = canv.height - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.height - (2 * border));");
                sb0.AppendLine("                  valueDistance = (canv.width - (2 * border)) / (valueCount - 1);");
                sb0.AppendLine("                  break;");
                sb0.AppendLine("               case 2:");
                sb0.AppendLine("                  x = canv.width - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.width - (2 * border));");
                sb0.AppendLine("                  y = canv.height - border;");
                sb0.AppendLine("                  valueDistance = (canv.height - (2 * border)) / (valueCount - 1);");
                sb0.AppendLine("                  break;");
                sb0.AppendLine("               case 3:");
                sb0.AppendLine("                  x = canv.width - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.width - (2 * border));");
                sb0.AppendLine("                  y = border;");
                sb0.AppendLine("                  valueDistance = (canv.height - (2 * border)) / (valueCount - 1);");
                sb0.AppendLine("                  break;");
                sb0.AppendLine("           }");
                sb0.AppendLine("           context.beginPath();");
                sb0.AppendLine("           context.moveTo(x, y);");
                // Each sample is clamped and then placed. For example, with a 202 x 100 canvas,
                // border 2, min 0, max 200 and five values, valueDistance is 198 / 4 = 49.5,
                // orientation 0 gives x = 200, 150.5, 101, 51.5, 2, and a value of 50 gives y = 98
                // - 0.25 * 96 = 74.
                sb0.AppendLine("           for (i = 0; i < valueCount; i++){");
                sb0.AppendLine("               currentValue = (this.values[i] * this.faktor) + this.offset;");
                // Clamping keeps every point inside the plot area even when a sample lies outside
                // the current bounds.
                sb0.AppendLine("               if (currentValue > maxValue){ currentValue = maxValue;}");
                sb0.AppendLine("               if (currentValue < minValue){ currentValue = minValue;}");
                sb0.AppendLine("              switch (this.orientation){");
                sb0.AppendLine("               case 0:");
                sb0.AppendLine("                   x = (canv.width - border) - (i * valueDistance);");
                sb0.AppendLine("                   y = canv.height - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.height - (2 * border));");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 1:");
                sb0.AppendLine("                   x = border + (i * valueDistance);");
                sb0.AppendLine("                   y = canv.height - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.height - (2 * border));");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 2:");
                // Orientations 2 and 3 walk the samples along the height (bottom up, top down) and
                // map the value onto the width, so valueDistance is taken from the canvas height above.
                sb0.AppendLine("                   y = (canv.height- border) - (i * valueDistance);");
                sb0.AppendLine("                   x = canv.width - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.width - (2 * border));");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("               case 3:");
                sb0.AppendLine("                   y = border + (i * valueDistance);");
                sb0.AppendLine("                   x = canv.width - border - Math.abs((currentValue - minValue) / (maxValue - minValue)) * (canv.width - (2 * border));");
                sb0.AppendLine("                   break;");
                sb0.AppendLine("              }");
                sb0.AppendLine("              context.lineTo(x, y);");
                sb0.AppendLine("           }");
                sb0.AppendLine("           context.stroke();");
                sb0.AppendLine("           context.closePath();");
                // Resetting the dash means the next draw starts solid, so a lineType outside 0 to
                // 3 is drawn solid.
                sb0.AppendLine("           context.setLineDash([]);");
                sb0.AppendLine("       }");
                sb0.AppendLine();
                // The 3D border is drawn last so it lies over the plot, except with background
                // mode 64.
                sb0.AppendLine("       if (this.border3D == 'true' && this.backgroundType !=64 )");
                sb0.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // Bit values 8 or 16 in the status cover the chart with semi-transparent black.
                sb0.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb0.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb0.AppendLine("            context.fillStyle ='#00000078';");
                sb0.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb0.AppendLine("          }");
                sb0.AppendLine("       }");
                sb0.AppendLine("   }");
                sb0.AppendLine();
                // For image backgrounds a new Image is created on every refresh, and draw only
                // runs once it has loaded; otherwise draw runs at once.
                sb0.AppendLine("   this.refresh = function(){");
                sb0.AppendLine("       if (this.backgroundType == 128){");
                sb0.AppendLine("           this.img = new Image();");
                sb0.AppendLine("           this.img.onload = function(){");
                sb0.AppendLine("               that.draw();");
                sb0.AppendLine("           };");
                sb0.AppendLine("           this.img.src = this.symbol;");
                sb0.AppendLine("       }else{");
                sb0.AppendLine("           that.draw();");
                sb0.AppendLine("       }");
                sb0.AppendLine("   }");
                sb0.AppendLine();
                // Registers all used addresses with the server in a single message. Picture and
                // array offsets are applied to each address just before it is serialized.
                sb0.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                // Nothing is registered unless the page-level ws object exists.
                sb0.AppendLine("       if (ws != null){");
                sb0.AppendLine("           var pvString = '';");
                sb0.AppendLine("           if (this.strpvAddress != null ){");
                sb0.AppendLine("                   if (this.pvAddress != null && this.pvAddress.bitanzahl > 0){");
                sb0.AppendLine("                    this.pvAddress.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb0.AppendLine("                   }");
                // The main entry has the form '$PV=' + address + strpvAddress + '/Liniendiagramm',
                // with strpvAddress such as '#ANZ=4#DT=0'. Optional addresses follow, each
                // prefixed with '$'.
                sb0.AppendLine("                   pvString += '$PV=' + this.pvAddress.ToWebRemoteString() + this.strpvAddress + '/Liniendiagramm' ;");
                sb0.AppendLine("           }");
                sb0.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                sb0.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb0.AppendLine("               pvString += '$' + this.minAdr.toString();");
                sb0.AppendLine("           }");
                sb0.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                sb0.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb0.AppendLine("               pvString += '$' + this.maxAdr.toString();");
                sb0.AppendLine("           }");
                sb0.AppendLine("           if (this.valueCountAdr != null && this.valueCountAdr.bitanzahl > 0){");
                sb0.AppendLine("               this.valueCountAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb0.AppendLine("               pvString += '$' + this.valueCountAdr.toString();");
                sb0.AppendLine("           }");
                sb0.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                sb0.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb0.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                sb0.AppendLine("           }");
                // The message starts with 'REGPV$' and the field index and is passed through Ex
                // with yy before ws.send.
                sb0.AppendLine("           if (pvString != null && pvString.length > 0){");
                sb0.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString , yy));");
                sb0.AppendLine("           }");
                sb0.AppendLine("       }");
                sb0.AppendLine("   }");
                sb0.AppendLine();
                // Handles one 'key=value' update. Messages that do not split into exactly two
                // parts at '=' are ignored.
                sb0.AppendLine("   this.UpdatePV = function(pvString){");
                sb0.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb0.AppendLine("           var vsplit = pvString.split('=');");
                sb0.AppendLine("           if (vsplit != null && vsplit.length == 2){");
                // The main address carries a '#'-separated list; for example, '1.5#2#3' becomes
                // values [1.5, 2, 3], which replaces the previous array.
                sb0.AppendLine("                if ((this.pvAddress != null) && (vsplit[0] == this.pvAddress.toString())){");
                sb0.AppendLine("                     var wsplit =  vsplit[1].split('#');");
                sb0.AppendLine("                     if (wsplit != null && wsplit.length > 0){");
                sb0.AppendLine("                          this.values = new Array();");
                sb0.AppendLine("                          for (i = 0; i < wsplit.length; i++){");
                sb0.AppendLine("                               this.values[i] = parseFloat(wsplit[i]);");
                sb0.AppendLine("                          }");
                sb0.AppendLine("                     }");
                sb0.AppendLine("                }");
                // The other addresses each take a single float. This chain is checked
                // independently of the main-address test above.
                sb0.AppendLine("                if ((this.minAdr != null) && (vsplit[0] == this.minAdr.toString()))");
                sb0.AppendLine("                   this.minAdr.wert = parseFloat(vsplit[1]);");
                sb0.AppendLine("                else if ((this.maxAdr != null) && (vsplit[0] == this.maxAdr.toString()))");
                sb0.AppendLine("                   this.maxAdr.wert = parseFloat(vsplit[1]);");
                sb0.AppendLine("                else if ((this.valueCountAdr != null) && (vsplit[0] == this.valueCountAdr.toString()))");
                sb0.AppendLine("                   this.valueCountAdr.wert = parseFloat(vsplit[1]);");
                sb0.AppendLine("                else if ((this.statusAdr != null) && (vsplit[0] == this.statusAdr.toString()))");
                sb0.AppendLine("                   this.statusAdr.wert = parseFloat(vsplit[1]);");
                sb0.AppendLine("                }");
                sb0.AppendLine("           }");
                sb0.AppendLine("       }");
                sb0.AppendLine("   }");

                sb0.AppendLine();

                sb0 = null;
            }
            catch (Exception Ex)
            {

            }
            finally
            {
                
            }

            // The text built so far is returned; an empty string comes back only if the builder
            // was never created.
            if (html != null)
                return html.ToString();
            return string.Empty;
        }

        /// <summary>
        /// Emits the HTML and script for one field instance: a positioned div, a canvas of the
        /// field's size, a LineChart in fieldList[fieldIndex], its settings and addresses, then
        /// refresh.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0) 
        {
            StringBuilder html = null;

            try
            {
                html = new StringBuilder();
                StringBuilder sb0 = html;

                // The div is placed at the field position shifted by xOffset and yOffset. The
                // script below looks it up as "Feld_" + fieldIndex, so getDIVHeader must produce
                // that id.
                sb0.AppendLine(getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, false));
                sb0.AppendLine("<script>");
                sb0.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb0.AppendLine("           var canvas = document.createElement('canvas');");
                sb0.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
                sb0.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
                sb0.AppendLine("           div.appendChild(canvas);");
                sb0.AppendLine();
                // fieldList must already exist on the page; this field's slot is indexed by
                // fieldIndex.
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new LineChart(canvas);");



                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].divID = \"Feld_" + fieldIndex.ToString() + "\";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].backgroundType = " + this.pr_Hintergrund.ToString() + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].lineType = " + this.pr_Linientyp.ToString() + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].lineWidth = " + this.pr_Linienbreite.ToString() + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_color = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_Hintergrundfarbe.ToColor(true)) + "';");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_color = '" + System.Drawing.ColorTranslator.ToHtml(this.pr_forecolor.ToColor(true)) + "';");
                // bool.ToString gives "True" or "False", so the value is lowercased to match the
                // JavaScript string comparison.
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + this.pr_Mode3D.ToString().ToLower() + "';");


                // A zero factor is emitted as 1, and a decimal comma is replaced by a dot so the
                // literal stays valid JavaScript.
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].faktor = " + (this.pr_Faktor == 0 ? "1" : this.pr_Faktor.ToString().Replace(",", ".")) + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].offset = " + this.pr_Offset.ToString().Replace(",", ".") + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].orientation = " + ((int)this.pr_Orientation).ToString() + ";");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].datatype = " + this.pr_Datentyp.ToString() + ";");
                // The browser image path is built from the symbol number; for example, 507 gives
                // 'Symbols/05/07.png'.
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbol = 'Symbols/" + Strings.Format(((this.pr_SymbolNR[0]) / 100), "00") + @"/" + Strings.Format(((this.pr_SymbolNR[0]) % 100), "00") + ".png';");



                // Builds the suffix sent after the main address: first the sample count as
                // "#ANZ=", then the data type as "#DT=".
                string strpvAddress = "";
                if (AnzahlMesswerte.BitAnzahl > 0)
                    strpvAddress += "#ANZ=" + AnzahlMesswerte.ToWebRemoteString();
                else
                {
                    // The is1bit branch is chosen when the project's variable definition for the
                    // main address has type code 8.
                    var is1bit = false;
                    var t0 = GlobalFile.glbProject.VDF[Adresse.GR, Adresse.PV].VariablenTyp;
                    if (t0 == 8)
                    {
                        is1bit = true;
                    }

                    if (is1bit)
                    {
                        var grpv = Strings.Format(this.Adresse.GR, "000") + Strings.Format(this.Adresse.PV, "000");
                        // The count is the variable's Anzahl minus a positive array index, and at
                        // least 1; for example, Anzahl 20 with index 5 gives 15, and index 25
                        // gives 1.
                        var count = GlobalFile.glbProject.VDF[Adresse.GR, Adresse.PV].Anzahl;
                        if (Adresse.ArrayIndex > 0)
                        {
                            count -= (short)Adresse.ArrayIndex;
                        }
                        if (count < 1)
                        {
                            count = 1;
                        }
                        strpvAddress += "#ANZ=" + count.ToString();
                    }
                    else
                    {
                        // Otherwise one sample is counted per 16 bits, and at least 1; for
                        // example, 64 bits give 4, and 8 bits give 0, raised to 1.
                        var anz = Adresse.BitAnzahl / 16;
                        if (anz < 1) { anz = 1; }
                        strpvAddress += "#ANZ=" + anz.ToString();
                    }
                }
                strpvAddress += "#DT=" + this.DatenTypAnzeige.ToString();
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].strpvAddress = '" + strpvAddress + "';");

                // With the picture offset flag set, the offsets are folded into the emitted
                // address here; the usePicture flags below are passed along as strings too.
                if (this.Adresse.BildOffset_Verwenden)
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAddress = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                else
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAddress = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAddress.usePictureOffset = '" + this.Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAddress.usePictureArrayOffset = '" + this.Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");

                // Optional addresses are emitted only when they have bits. Otherwise they stay
                // null in the browser and draw falls back to the data-type bounds.
                if (this.MinWertAdresse != null && this.MinWertAdresse.BitAnzahl > 0)
                {
                    if (this.MinWertAdresse.BildOffset_Verwenden)
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString() + ");");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = '" + this.MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureArrayOffset = '" + this.MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (this.MaxWertAdresse != null && this.MaxWertAdresse.BitAnzahl > 0)
                {
                    if (this.MaxWertAdresse.BildOffset_Verwenden)
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString() + ");");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = '" + this.MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureArrayOffset = '" + this.MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (this.AnzahlMesswerte != null && this.AnzahlMesswerte.BitAnzahl > 0)
                {
                    if (this.AnzahlMesswerte.BildOffset_Verwenden)
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].valueCountAdr = new PVAdr(" + AnzahlMesswerte.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].valueCountAdr = new PVAdr(" + AnzahlMesswerte.ToWebRemoteString() + ");");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].valueCountAdr.usePictureOffset = '" + this.AnzahlMesswerte.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].valueCountAdr.usePictureArrayOffset = '" + this.AnzahlMesswerte.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // StatusAdresse comes from the base class; its bits control the early return and
                // the dark overlay in draw.
                if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                {
                    if (this.StatusAdresse.BildOffset_Verwenden)
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + this.StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + this.StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }


                sb0.AppendLine();
                // refresh triggers the first draw, after the image has loaded for background mode
                // 128.
                sb0.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb0.AppendLine("</script>");
                sb0 = null;
            }
            catch (Exception Ex)
            {
                // Any exception drops the whole field from the page by returning an empty string.
                return String.Empty;
            }
            finally
            {

            }

            if(html != null)
                return html.ToString();
            return String.Empty;
        }

        /// <summary>
        /// Copies appearance from a template line-chart field; addresses, offset and factor are not
        /// copied. Templates of other types are ignored, and exceptions are written to the error
        /// log.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField=false)
        {
            try
            {
                if ((tmp != null))
                {
                    if (tmp is Feld_LinienDiagramm)
                    {
                        Feld_LinienDiagramm f0 = (Feld_LinienDiagramm)tmp;

                        // For a new field, the template's size and symbol are copied as well, and
                        // each symbol name is rebuilt from its number.
                        if (!existingField)
                        {
                            this.Width = f0.Width;
                            this.Height = f0.Height;
                            for (int i0 = 0; i0 < this.pr_SymbolNR.Length; i0++)
                            {
                                this.pr_SymbolNR[i0] = f0[i0];
                                int i1 = this[i0] / 100;
                                int i2 = this[i0] % 100;
                                this.set_SymbolName(i0, GlobalFile.SymbolPath + Strings.Right("00" + i1.ToString(), 2) + "\\" + Strings.Right("00" + i2.ToString(), 2));
                            }
                        }
                        // These direct field writes raise no change flag; only the two color
                        // properties below do.
                        this.pr_Mode3D = f0.Mode3D;
                        this.pr_Hintergrund = f0.Hintergrund;
                        this.pr_Linientyp = f0.Linientyp;
                        this.pr_Linienbreite = f0.Linienbreite;
                        this.Back_Color = f0.Back_Color;
                        this.Fore_Color = f0.Fore_Color;
                        this.pr_Datentyp = f0.DatenTypAnzeige;
                        // Orientation is always reset to Horizontal_LeftToRight, whatever the
                        // template has.
                        this.pr_Orientation = DiagramOrientation.Horizontal_LeftToRight;
                        f0 = null;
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
