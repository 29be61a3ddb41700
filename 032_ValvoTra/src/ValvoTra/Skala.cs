/*
 * Defines the scale field: a strip of tick marks along one edge, with optional colored threshold
 * bands, a caption and a marker for the current value, drawn both in the designer and on a browser
 * canvas. Five PVADR addresses (Adresse, MinWert, MaxWert, MinGW, MaxGW) are edited through
 * property-grid entries. Their setters validate the address, carry the old array index over and
 * raise GlobalFile's change flag, and the appearance settings follow the same flag convention.
 * OnPaint draws a fixed preview instead of live values: a scale labeled 0 to 100 with the marker
 * at 75. GetHTMLDefinition emits a shared JavaScript skala class that registers the addresses,
 * receives their values and redraws; GetHTML emits the per-field script that constructs it,
 * assigns every setting and calls refresh last. New fields take their look from the template at
 * fieldDefaults index 31, from an old field record or from built-in defaults, and setViewSettings
 * copies the look between fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Drawing.Design;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;
using System.Text;

namespace ValvoTra
{
    /// <summary>
    /// Field type holding two kinds of state: five PVADR addresses that the web script resolves to
    /// live numbers, and appearance settings (colors, edge, caption, pictures, fonts) that both
    /// OnPaint and GetHTML read. pr_symbolNr and pr_SymbolName are parallel two-slot arrays: slot 0
    /// is the background picture and slot 1 the current-value picture. A number below zero means
    /// that slot has no picture. pr_Sprache holds one font per project language, and index 0 drives
    /// every tick label in OnPaint.
    /// </summary>
    public class Skala : Feld
    {
        private const int TEXTBORDER = 2;

        /// <summary>
        /// Address for the displayed value. Both constructors give all five address fields an
        /// object, either PVADR(0,0,0,0,0) or one built from old field data. Every getter below
        /// still treats null as no address and returns a neutral value.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// The MinWert and MaxWert addresses supply the range ends of the scale in the browser
        /// script as minVal and maxVal. The script draws ticks, caption and marker only while
        /// maxVal is greater than minVal.
        /// </summary>
        private PVADR pr_MinWertAdresse;
        private PVADR pr_MaxWertAdresse;
        /// <summary>
        /// The MinGW and MaxGW addresses supply the band thresholds. In OnPaint both must have
        /// BitAnzahl above zero before any colored band is painted. In the script both must be set,
        /// and minGW must not exceed maxGW.
        /// </summary>
        private PVADR pr_MinGWAdresse;
        private PVADR pr_MaxGWAdresse;
        /// <summary>
        /// Edge that carries the ticks. OnPaint, GetHTML's picture postfix and every branch of the
        /// script switch on it. A value matching none of the four members falls through all of
        /// those switches, so nothing edge-specific is drawn.
        /// </summary>
        private SkalaPosition pr_position;
        private SkalaTextAlign pr_textAlign;
        /// <summary>
        /// Chooses whether the current-value marker shows a picture or arrow, a number, both, or
        /// nothing. OnPaint tests the Symbol, NumericValue and SymbolAndNumericValue members, and
        /// GetHTML passes the integer to the script as showCurrent.
        /// </summary>
        private LineWriterBehaviour pr_currentValueDisplay;
        /// <summary>
        /// Background color. Its alpha, together with the alphas of pr_col1 and pr_col2, decides
        /// transparency: any of the three below 255 makes GetHTML emit transparent = 'true'. For
        /// the listed CALROZO versions it also makes OnPaint set the control BackColor to
        /// transparent.
        /// </summary>
        private CustomColor pr_backcolor;
        private CustomColor pr_forecolor;
        /// <summary>
        /// pr_col1 is the lower band color (minColor in OnPaint, minGW_color in the script) and
        /// pr_col2 the upper band color (maxColor, maxGW_color).
        /// </summary>
        private CustomColor pr_col1;
        private CustomColor pr_col2;
        private bool pr_labelSkala;
        private bool pr_mode3D;
        /// <summary>
        /// Text number combined with a language number into a TextKey to look up the caption in
        /// FieldTextList. OnPaint uses AktuelleSprache + 1 as the language number, GetHTML the web
        /// language number as is.
        /// </summary>
        private int pr_textNr;
        private int[] pr_symbolNr;
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        private bool pr_gradientFill;
        /// <summary>
        /// pr_Offset and pr_faktor scale only the main value in the script: val = wert * faktor +
        /// offset, so wert 200, faktor 0.5 and offset -10 give 90. The range and band addresses are
        /// used unscaled, and GetHTML emits a faktor of 0 as 1.
        /// </summary>
        private float pr_Offset;
        private float pr_faktor;
        private bool pr_gwFactor;
        /// <summary>
        /// Index of the number format handed to the script as anzeigeAls. initPV turns 0, 1 and 2
        /// into the format names it appends to each registered value address and falls back to the
        /// case-0 name for any other value.
        /// </summary>
        private int pr_AnzeigeAls;

        /// <summary>
        /// Hidden from the property grid; reads and writes pr_Autosize without raising the change
        /// flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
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

        #region CustomProperties

        /// <summary>
        /// Main address shown in the property grid with PVConverter. The setter checks the
        /// candidate against PVRestrictions for a Hauptadresse. A candidate that fails is dropped
        /// silently, with no change flag and no message.
        /// </summary>
        [DisplayName("*Adresse")]
        [customCategory("*AdressInfo")]
        [PropertyOrder(1)]
        [customDescription("*Adresse_desc")]
        [TypeConverter(typeof(PVConverter))]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }

            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    // Copies the current ArrayIndex onto the incoming object before storing it, so
                    // picking a different address keeps the chosen array item. The index itself
                    // changes only through Hauptadresse_ArrayIndex, and the incoming object is
                    // modified in place.
                    if (pr_Adresse != null)
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only text from getInfo for the main address, empty when there is none. With no
        /// setter, editing reaches the address only through the AdressInfoEditor attached to this
        /// row.
        /// </summary>
        [customDescription("*AdressInfo_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customCategory("*AdressInfo")]
        [PropertyOrder(2)]
        [TypeConverter(typeof(PVNameConverter))]
        [DisplayName("*GlbName")]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.getInfo;
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// Mirrors BildOffset_Verwenden of the main address and returns false when there is no
        /// address. GetHTML writes this flag into the script as usePictureOffset. The setter raises
        /// the change flag before it writes the value.
        /// </summary>
        [customDescription("*Bild_Offset_verwenden_desc")]
        [DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(3)]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfo")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.BildOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Array item of the main address, 0 when there is none. The setter passes both the field
        /// and the incoming value by reference to SetArrayGrenzen, so that method may adjust
        /// either. This setter raises no change flag of its own.
        /// </summary>
        [DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfo")]
        [PropertyOrder(4)]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndex;
                else
                    return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        /// <summary>
        /// Mirrors ArrayIndexOffset_Verwenden of the main address. The setter does nothing when
        /// there is no address and raises the change flag only after writing. GetHTML emits the
        /// value as usePictureArrayOffset.
        /// </summary>
        [DisplayName("*Array_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(5)]
        [customCategory("*AdressInfo")]
        [customDescription("*Array_Offset_verwenden_desc")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                else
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
        /// Read-only getInfo text for the minimum address, empty when there is none. AdressInfoMax,
        /// AdressInfoMinGW and AdressInfoMaxGW below follow the same pattern for their own fields.
        /// PropertyOrder places each of them next to its address row inside its category.
        /// </summary>
        [customDescription("*AdressInfoMin_desc")]
        [customCategory("*AdressInfoMin")]
        [DisplayName("*GlbName")]
        [PropertyOrder(4)]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(PVNameConverter))]
        public string AdressInfoMin
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.getInfo;
                else
                    return string.Empty;
            }
        }

        [PropertyOrder(6)]
        [customCategory("*AdressInfoMax")]
        [customDescription("*AdressInfoMax_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(PVNameConverter))]
        [DisplayName("*GlbName")]
        public string AdressInfoMax
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.getInfo;
                else
                    return string.Empty;
            }
        }

        [DisplayName("*GlbName")]
        [customDescription("*AdressInfoMinGW_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        [PropertyOrder(8)]
        [customCategory("*AdressInfoMinGW")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfoMinGW
        {
            get
            {
                if (pr_MinGWAdresse != null)
                    return pr_MinGWAdresse.getInfo;
                else
                    return string.Empty;
            }
        }

        [TypeConverter(typeof(PVNameConverter))]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [PropertyOrder(10)]
        [customDescription("*AdressInfoMaxGW_desc")]
        [customCategory("*AdressInfoMaxGW")]
        [DisplayName("*GlbName")]
        public string AdressInfoMaxGW
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                    return pr_MaxGWAdresse.getInfo;
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// Minimum address, validated as a Nebenadresse rather than a Hauptadresse. Otherwise the
        /// setter behaves like Adresse: rejected values are ignored and the previous ArrayIndex is
        /// carried over to the new object. MaxWertAdresse, MinGWAdresse and MaxGWAdresse repeat
        /// this.
        /// </summary>
        [customCategory("*AdressInfoMin")]
        [customDescription("*MinAdresse_desc")]
        [PropertyOrder(3)]
        [DisplayName("*Adresse")]
        public PVADR MinWertAdresse
        {
            get
            {
                return pr_MinWertAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MinWertAdresse != null)
                        value.ArrayIndex = pr_MinWertAdresse.ArrayIndex; 
                    pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Picture-offset flag of the minimum address; same behavior as
        /// Hauptadresse_Bild_Offset_verwenden, returning false when there is no address.
        /// </summary>
        [PropertyOrder(5)]
        [customCategory("*AdressInfoMin")]
        [DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.BildOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_MinWertAdresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Array item of the minimum address, passed by reference to SetArrayGrenzen like the main
        /// one; returns 0 when there is no address.
        /// </summary>
        [customDescription("*ArrayItem_desc")]
        [DisplayName("*ArrayItem")]
        [PropertyOrder(6)]
        [customCategory("*AdressInfoMin")]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.ArrayIndex;
                else
                    return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
            }
        }

        /// <summary>
        /// Array-offset flag of the minimum address; it is written, and the change flag raised,
        /// only when an address exists.
        /// </summary>
        [customCategory("*AdressInfoMin")]
        [customDescription("*Array_Offset_verwenden_desc")]
        [DisplayName("*Array_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(7)]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
                else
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
        /// Maximum address. Its value becomes maxVal in the script, which must exceed minVal for
        /// the scale to be drawn at all.
        /// </summary>
        [DisplayName("*Adresse")]
        [customDescription("*MaxAdresse_desc")]
        [PropertyOrder(5)]
        [customCategory("*AdressInfoMax")]
        public PVADR MaxWertAdresse
        {
            get
            {
                return pr_MaxWertAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxWertAdresse != null)
                        value.ArrayIndex = pr_MaxWertAdresse.ArrayIndex;
                    pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [customDescription("*Bild_Offset_verwenden_desc")]
        [DisplayName("*Bild_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMax")]
        [PropertyOrder(7)]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.BildOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_MaxWertAdresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Array item of the maximum address; same handling as Hauptadresse_ArrayIndex.
        /// </summary>
        [PropertyOrder(8)]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMax")]
        [DisplayName("*ArrayItem")]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.ArrayIndex;
                else
                    return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_MaxWertAdresse, ref value);
            }
        }

        [DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(9)]
        [customCategory("*AdressInfoMax")]
        [customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
                else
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
        /// Address for the lower threshold. In OnPaint, a BitAnzahl above zero here and on
        /// MaxGWAdresse is what switches the preview to colored bands. In the script its value
        /// minGW ends the lower band when it lies above minVal.
        /// </summary>
        [PropertyOrder(7)]
        [DisplayName("*Adresse")]
        [customDescription("*MinGrenzwertAdresse_desc")]
        [customCategory("*AdressInfoMinGW")]
        public PVADR MinGWAdresse
        {
            get
            {
                return pr_MinGWAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MinGWAdresse != null)
                        value.ArrayIndex = pr_MinGWAdresse.ArrayIndex;
                    pr_MinGWAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(9)]
        [DisplayName("*Bild_Offset_verwenden")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMinGW")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool MinGWAdresse_Bild_Offset_verwenden
        {
            get
            {
                if (pr_MinGWAdresse != null)
                    return pr_MinGWAdresse.BildOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_MinGWAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(10)]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMinGW")]
        [DisplayName("*ArrayItem")]
        public int MinGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinGWAdresse != null)
                    return pr_MinGWAdresse.ArrayIndex;
                else
                    return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_MinGWAdresse, ref value);
            }
        }

        [customCategory("*AdressInfoMinGW")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        [DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(11)]
        public bool MinGWAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinGWAdresse != null)
                    return pr_MinGWAdresse.ArrayIndexOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                if (pr_MinGWAdresse != null)
                {
                    pr_MinGWAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Address for the upper threshold. In the script its value maxGW starts the upper band
        /// when it lies below maxVal.
        /// </summary>
        [DisplayName("*Adresse")]
        [PropertyOrder(9)]
        [customDescription("*MaxGrenzwertAdressse_desc")]
        [customCategory("*AdressInfoMaxGW")]
        public PVADR MaxGWAdresse
        {
            get
            {
                return pr_MaxGWAdresse;
            }
            set
            {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxGWAdresse != null)
                        value.ArrayIndex = pr_MaxGWAdresse.ArrayIndex;
                    pr_MaxGWAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(11)]
        [DisplayName("*Bild_Offset_verwenden")]
        [customCategory("*AdressInfoMaxGW")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MaxGWAdresse_Bild_Offset_verwenden
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                    return pr_MaxGWAdresse.BildOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_MaxGWAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(12)]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMaxGW")]
        [DisplayName("*ArrayItem")]
        public int MaxGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                    return pr_MaxGWAdresse.ArrayIndex;
                else
                    return 0;
            }
            set
            {
                SetArrayGrenzen(ref pr_MaxGWAdresse, ref value);
            }
        }

        [customCategory("*AdressInfoMaxGW")]
        [DisplayName("*Array_Offset_verwenden")]
        [customDescription("*Array_Offset_verwenden_desc")]
        [PropertyOrder(13)]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MaxGWAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                    return pr_MaxGWAdresse.ArrayIndexOffset_Verwenden;
                else
                    return false;
            }
            set
            {
                if (pr_MaxGWAdresse != null)
                {
                    pr_MaxGWAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Hidden from the property grid and passed straight through to the base Effect.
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

        /// <summary>
        /// Background color. Back_Color and Fore_Color raise the change flag on every assignment,
        /// even an unchanged one, unlike Color1, Color2 and most settings below. The old-data
        /// constructor and setViewSettings assign these two through their setters.
        /// </summary>
        [TypeConverter(typeof(CustomColorConverter))]
        [customCategory("*Darstellung")]
        [PropertyOrder(1)]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customDescription("*BackColor_desc")]
        [DisplayName("*BackColor")]
        public CustomColor Back_Color
        {
            get 
            {
                return pr_backcolor;
            }

            set
            {
                pr_backcolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(CustomColorConverter))]
        [customDescription("*ForeColor_desc")]
        [DisplayName("*ForeColor")]
        [customCategory("*Darstellung")]
        [PropertyOrder(2)]
        public CustomColor Fore_Color
        {
            get
            {
                return pr_forecolor;
            }

            set
            {
                pr_forecolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Lower band color. The change flag rises only when the new value differs by CustomColor's
        /// != operator.
        /// </summary>
        [customDescription("*SkalaFarbe1_desc")]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [PropertyOrder(3)]
        [customCategory("*Darstellung")]
        [DisplayName("*SkalaFarbe1")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Color1
        {
            get
            {
                return pr_col1;
            }

            set
            {
                if (value != pr_col1)
                {
                    pr_col1 = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(4)]
        [customCategory("*Darstellung")]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [customDescription("*SkalaFarbe2_desc")]
        [DisplayName("*SkalaFarbe2")]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Color2
        {
            get
            {
                return pr_col2;
            }

            set
            {
                if (value != pr_col2)
                {
                    pr_col2 = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Caption alignment along the scale. LeftTop, Center and RightBottom put the caption at
        /// the top, middle or bottom of a vertical scale, or at the left, middle or right of a
        /// horizontal one, both in OnPaint and in the script.
        /// </summary>
        [TypeConverter(typeof(SkalaTextAlignConverter))]
        [customDescription("*SkalaTextAlign_desc")]
        [customCategory("*Darstellung")]
        [PropertyOrder(12)]
        [DisplayName("*SkalaTextAlign")]
        public SkalaTextAlign TextAlignment
        {
            get
            {
                return pr_textAlign;
            }

            set
            {
                if (value != pr_textAlign)
                {
                    pr_textAlign = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Changing the edge leaves Width and Height as they are. OnPaint and the script simply lay
        /// out ticks, labels, marker and caption against the new edge.
        /// </summary>
        [TypeConverter(typeof(SkalaPositionConverter))]
        [customDescription("*SkalaPosition_desc")]
        [DisplayName("*SkalaPosition")]
        [customCategory("*Darstellung")]
        [PropertyOrder(13)]
        public SkalaPosition SkalaPosition
        {
            get
            {
                return pr_position;
            }

            set
            {
                if (value != pr_position)
                {
                    pr_position = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Stored as a LineWriterBehaviour and emitted to the script as the integer showCurrent.
        /// The script draws a marker for 1 or 3 and a number for 2 or 3.
        /// </summary>
        [DisplayName("*SkalaShowCurrentValue")]
        [PropertyOrder(15)]
        [customDescription("*SkalaShowCurrentValue_desc")]
        [TypeConverter(typeof(SkalaShowCurrentConverter))]
        [customCategory("*Darstellung")]
        public LineWriterBehaviour CurrentValueDisplay
        {
            get
            {
                return pr_currentValueDisplay;
            }

            set
            {
                if (value != pr_currentValueDisplay)
                {
                    pr_currentValueDisplay = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Caption text number, edited with BezeichnungTextSelector. Zero is the constructor
        /// default and is looked up like any other number.
        /// </summary>
        [TypeConverter(typeof(BezeichungsTextConverter))]
        [customCategory("*Darstellung")]
        [DisplayName("*AnzeigeText")]
        [PropertyOrder(10)]
        [customDescription("*TextNr_desc")]
        [Editor(typeof(BezeichnungTextSelector), typeof(UITypeEditor))]
        public int TextNr
        {
            get
            {
                return pr_textNr;
            }

            set
            {
                if (value != pr_textNr)
                {
                    pr_textNr = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// 3D frame switch. OnPaint insets the drawing rectangle by 2 pixels and draws a four-tone
        /// border last. The script receives it as border3D 'true' or 'false' and applies the same
        /// inset.
        /// </summary>
        [customDescription("*3DRahmen_desc")]
        [customCategory("*Darstellung")]
        [DisplayName("*3DRahmen")]
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(18)]
        public bool Mode3D
        {
            get
            {
                return pr_mode3D;
            }

            set
            {
                if (value != pr_mode3D)
                {
                    pr_mode3D = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Hidden list of per-language fonts. The setter replaces the list reference rather than
        /// copying the entries.
        /// </summary>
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
        /// Always shows a fixed placeholder in the grid; the fonts themselves are edited through
        /// the attached FontSelector.
        /// </summary>
        [DisplayName("*Font")]
        [customDescription("*Font_desc")]
        [customCategory("*Darstellung")]
        [PropertyOrder(11)]
        [Editor(typeof(FontSelector), typeof(UITypeEditor))]
        public string Fonts
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Background picture number in slot 0; negative means none. Only the number changes here.
        /// OnPaint looks the picture up by pr_SymbolName[0], which is set through set_SymbolName or
        /// rebuilt by setViewSettings and the old-data constructor. GetHTML derives the web path
        /// from the number itself.
        /// </summary>
        [PropertyOrder(8)]
        [customCategory("*Darstellung")]
        [customDescription("*SkalaHintergrundBild_desc")]
        [DisplayName("*SkalaHintergrundBild")]
        [Editor(typeof(SymbolSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(SymbolConverter))]
        public int BackGroundSymbol
        {
            get
            {
                return pr_symbolNr[0];
            }

            set
            {
                if (value != pr_symbolNr[0])
                {
                    pr_symbolNr[0] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Current-value picture number in slot 1, with the same number/name split as slot 0. A
        /// negative number makes OnPaint and the script draw a filled triangle instead.
        /// </summary>
        [PropertyOrder(9)]
        [customDescription("*SkalaCurrentValuePic_desc")]
        [DisplayName("*SkalaCurrentValuePic")]
        [Editor(typeof(SymbolSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(SymbolConverter))]
        [customCategory("*Darstellung")]
        public int CurrentValueSymbol
        {
            get
            {
                return pr_symbolNr[1];
            }

            set
            {
                if (value != pr_symbolNr[1])
                {
                    pr_symbolNr[1] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Band fill style. In OnPaint, true draws two gradients meeting in the middle and false
        /// draws three solid bands. In the script it chooses between gradient() and fillRect for
        /// each band.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [PropertyOrder(6)]
        [customDescription("*SkalaGradientFill_desc")]
        [DisplayName("*SkalaGradientFill")]
        [customCategory("*Darstellung")]
        public bool GradientFill
        {
            get
            {
                return pr_gradientFill;
            }

            set
            {
                if (value != pr_gradientFill)
                {
                    pr_gradientFill = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Offset added to the scaled main value in the script; raises the change flag on every
        /// assignment.
        /// </summary>
        [customDescription("*Offset_desc")]
        [PropertyOrder(19)]
        [DisplayName("*Offset")]
        [customCategory("*Verhalten")]
        public float Offset
        {
            get
            {
                return pr_Offset;
            }

            set
            {
                pr_Offset = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Multiplier for the main value in the script. GetHTML sends 0 as 1, so a zero here yields
        /// the unscaled value in the browser.
        /// </summary>
        [DisplayName("*Faktor")]
        [customCategory("*Verhalten")]
        [customDescription("*Faktor_desc")]
        [TypeConverter(typeof(FaktorConverter))]
        [PropertyOrder(20)]
        public float Faktor
        {
            get
            {
                return pr_faktor;
            }

            set
            {
                pr_faktor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Besides raising the change flag, this setter also sets Changed, and only when the value
        /// actually differs.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [DisplayName("*GWFactor")]
        [PropertyOrder(21)]
        [customDescription("*GWFactor_desc")]
        [customCategory("*Verhalten")]
        public bool GWFactor
        {
            get
            {
                return pr_gwFactor;
            }
            set
            {
                if (value != pr_gwFactor)
                {
                    pr_gwFactor = value;
                    GlobalFile.SetChangeFlag(true);
                    Changed = true;
                }
            }
        }

        /// <summary>
        /// Indexed access to the picture numbers, exposed under the name SymbolNr instead of the
        /// default Item through IndexerName. Index 0 is the background and 1 the current-value
        /// picture. Any other index throws IndexOutOfRangeException from the two-slot array.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get
            {
                return pr_symbolNr[index];
            }
            set
            {
                if (value != pr_symbolNr[index])
                {
                    pr_symbolNr[index] = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Returns the stored picture name for the slot, which OnPaint hands to GetSymbolFromCache.
        /// The slot holds null until a constructor or setViewSettings fills it.
        /// </summary>
        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }

        /// <summary>
        /// Updates the name only when it differs by string.Equals, where null and empty count as
        /// different. A fresh array holds nulls, so the first empty-string assignment in the
        /// default constructor still writes and raises the change flag.
        /// </summary>
        public void set_SymbolName(int index, string value)
        {
            if (!string.Equals(value, pr_SymbolName[index]))
            {
                pr_SymbolName[index] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// State flag kept for callers; no change flag is raised here.
        /// </summary>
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
        /// Number format index for the web value registration. It raises the change flag on every
        /// assignment, the same value included.
        /// </summary>
        [TypeConverter(typeof(AnzeigeAlsConverter))]
        [customDescription("*DezimalAnzeige_desc")]
        [customCategory("*Verhalten")]
        [DisplayName("*DezimalAnzeige")]
        [PropertyOrder(15)]
        public int Anzeige
        {
            get
            {
                return pr_AnzeigeAls;
            }
            set
            {
                pr_AnzeigeAls = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Creates a new scale. The picture arrays and the five zero addresses are created first
        /// because setViewSettings, reached through the template branch, writes into pr_symbolNr
        /// and pr_SymbolName.
        /// </summary>
        public Skala()
        {
            pr_symbolNr = new int[2];
            pr_SymbolName = new string[2];
            
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinGWAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxGWAdresse = new PVADR(0, 0, 0, 0, 0);
            // Faktor is set to 1 before the template check, so it holds on both paths; Offset
            // stays 0.
            pr_faktor = 1.0f;

            // Template path: if the global defaults list has an entry at index 31 that is a Skala,
            // its view settings are copied with existingField false (size, edge, text, pictures,
            // colors, fonts). The constructor then returns, skipping every default below. The
            // Count check keeps index 31 in range.
            if (GlobalFile.fieldDefaults.Count >= 32)
            {
                if ((GlobalFile.fieldDefaults[31] != null) && (GlobalFile.fieldDefaults[31] is Skala))
                {
                    setViewSettings(GlobalFile.fieldDefaults[31], false);
                    return;
                }
            }
            // Built-in defaults: a 50 by 150 vertical scale with ticks on the right, the caption
            // at the start, gradient bands and no current-value marker.
            Width = 50;
            Height = 150;
            pr_backcolor = new CustomColor(255, 192, 192, 192);
            pr_forecolor = new CustomColor(255, 0, 0, 0);
            pr_col1 = new CustomColor(255, 0, 128, 0);
            pr_col2 = new CustomColor(255, 185, 0, 0);
            pr_mode3D = false;
            pr_position = SkalaPosition.Right;
            pr_textAlign = SkalaTextAlign.LeftTop;
            pr_currentValueDisplay = LineWriterBehaviour.None;
            pr_symbolNr[0] = -1;
            pr_symbolNr[1] = -1;
            pr_textNr = 0;
            pr_gradientFill = true;
            // One font per project language: the RemoteZusatz entry for that language when it is
            // non-empty, otherwise a 10-point generic sans-serif font. pr_Sprache[0] must exist
            // afterwards, since OnPaint measures every tick label with it.
            for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; ++i)
            {
                if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != string.Empty)
                    pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                else
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
            }
            // Repeats the -1 picture numbers set above and clears both names, so neither slot is
            // drawn.
            for (int index = 0; index <= pr_symbolNr.Length - 1; ++index)
            {
                pr_symbolNr[index] = -1;
                set_SymbolName(index, string.Empty);
            }
        }

        /// <summary>
        /// Builds a scale from an old field record, copying identity, geometry, layer, addresses,
        /// colors, texts, fonts and picture names. Unlike the default constructor it never consults
        /// the template.
        /// </summary>
        public Skala(cOldFeldDaten f)
        {
            pr_symbolNr = new int[2];
            pr_SymbolName = new string[2];
         
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Joins two text parameters as high and low parts: TextPara(5) of 1 and TextPara(4) of
            // 44 give 256 + 44 = 300.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            BildNr = f.BildNr;
            // Only layers 0 through 15 are kept; any other value, including negative ones, becomes
            // layer 0.
            if (f.Layer >= 0 && f.Layer <= 15)
                Layer = f.Layer;
            else
                Layer = 0;
            isFixed = f.Fixed;
            pr_mode3D = ((int)f.D3Darst != 0);
            pr_Offset = f.Offset;
            // Conversion.Val reads the leading number of the formula text with '.' as the decimal
            // separator regardless of culture. "1.5" gives 1.5, and text without a leading number
            // gives 0. The result is then narrowed to float.
            pr_faktor = (float)Conversion.Val(f.Formel);
            // Each address takes its first three parts cast to int and the fourth as stored, with
            // 0 as the fifth constructor argument. The array items are applied afterwards through
            // the properties.
            pr_Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            pr_MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
            pr_MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
            pr_MinGWAdresse = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, f.MinGrenz4, 0);
            pr_MaxGWAdresse = new PVADR((int)f.MaxGrenz1, (int)f.MaxGrenz2, (int)f.MaxGrenz3, f.MaxGrenz4, 0);
            // The getters return the objects just created, so these assignments write the old
            // array items straight into them. This bypasses SetArrayGrenzen, which the ArrayIndex
            // properties use.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
            MinGWAdresse.ArrayIndex = f.MinGrenz_ArrayIndex;
            MaxGWAdresse.ArrayIndex = f.MaxGrenz_ArrayIndex;
            // Back and fore colors go through their setters and raise the change flag during
            // construction, while the band colors below are written directly. Each color is read
            // from the record's indexer as an integer through CustomColor.FromArgb.
            Back_Color = CustomColor.FromArgb((int)f[0]);
            Fore_Color = CustomColor.FromArgb((int)f[1]);
            pr_col1 = CustomColor.FromArgb((int)f[2]);
            pr_col2 = CustomColor.FromArgb((int)f[3]);
            // The TextVote slots carry the text number (slot 0), the two picture numbers (slots 1
            // and 2), the GW flag (slot 6) and the number format (slot 7).
            pr_textNr = f.get_TextVote(0);
            pr_symbolNr[0] = f.get_TextVote(1);
            pr_symbolNr[1] = f.get_TextVote(2);
            // Enum values are cast straight from the record's numbers. A number with no matching
            // member is stored as is and then matches no case in OnPaint's switches.
            pr_textAlign = (SkalaTextAlign)f.Nachkomma;
            pr_position = (SkalaPosition)f.EinFeld;
            pr_currentValueDisplay = (LineWriterBehaviour)f.PassWort;
            // Any non-zero Winkel means gradient bands, just as any non-zero D3Darst above means a
            // 3D frame.
            pr_gradientFill = ((int)f.Winkel != 0);
            pr_AnzeigeAls = f.get_TextVote(7);
            pr_gwFactor = (f.get_TextVote(6) != 0);
            // Exactly three fonts are read from the record, indexes 0 to 2, whatever the project's
            // language count.
            int index1 = 0;
            do
            {
                pr_Sprache.Add(f.getFont(index1));
                index1 += 1;
            }
            while (index1 <= 2);
            // Pads with 10-point generic fonts so each language beyond the third has one:
            // LanguageCount 5 runs the loop for indexes 0 and 1 and ends with five fonts. With
            // three or fewer languages the list keeps its three fonts.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int index2 = 0; index2 <= GlobalFile.glbProject.LanguageCount - 4; ++index2)
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
            }
            // Rebuilds each picture name from its number: the folder is the hundreds and the file
            // the last two digits, each left-padded to two characters, so 1234 becomes SymbolPath
            // + 12\34. The name is built even for a negative number; OnPaint skips any slot whose
            // number is below zero.
            for (int index2 = 0; index2 <= pr_symbolNr.Length - 1; ++index2)
            {
                int folderNr = this[index2] / 100;
                int fileNr = this[index2] % 100;
                set_SymbolName(index2, GlobalFile.SymbolPath + Strings.Right("00" + folderNr, 2) + "\\" + Strings.Right("00" + fileNr, 2));
            }
        }

        #endregion

        /// <summary>
        /// Paints a design-time preview rather than live data: a fixed scale with labels at 0, 50
        /// and 100, the marker at the 75 mark, optional bands, the caption and the frame. Brushes
        /// and pens are created along the way and released in finally.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe) 
        {
            Graphics pGraph = pe.Graphics;
            SolidBrush backgroundBrush = null;
            SolidBrush pBrushMin = null;
            SolidBrush pBrushMax = null;
            SolidBrush pBrushFont  = null;
            Pen pen3D = null;
            Pen pen3DLightLight = null;
            Pen pen3DDark = null;
            Pen pen3DDarkDark = null;
            Pen criticalPen = null;
            Pen pen = null;
            float posX = 0;
            float posY = 0;

            int fontDistance = 8;
            int smallStepDistance = 4;
            int arrowLenght = 20;

            try
            {
                // The control's own BackColor becomes transparent only when at least one of the
                // background, Color1 or Color2 alphas is below 255 and the project targets one of
                // the five listed CALROZO versions. Every other case uses an opaque fixed grey.
                // This is the control background behind everything drawn below, separate from the
                // pr_backcolor fill.
                if ((pr_backcolor.A != 255 || pr_col1.A != 255 || pr_col2.A != 255) &&
                    (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus ||
                     GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro ||
                     GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server ||
                     GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light ||
                     GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Embedded_C))
                {
                    BackColor = Color.Transparent;
                }
                else
                    BackColor = Color.FromArgb(255, 192, 192, 192);

                // The drawing rectangle starts as the full control. With Mode3D it shrinks by 2 on
                // each side, so 50 by 150 becomes 46 by 146 at (2,2), leaving room for the border
                // drawn last. textBorder likewise becomes 2 and pushes ticks and labels inward.
                int drawX = 0;
                int drawY = 0;
                int drawWidth = Width;
                int drawHeight = Height;

                int textBorder = 0;

                if (pr_mode3D)
                {
                    drawX = 2;
                    drawY = 2;
                    drawWidth -= 4;
                    drawHeight -= 4;
                    textBorder = 2;
                }

                // The background picture is drawn only when slot 0 holds a number of zero or more
                // and the drawing rectangle is not empty. The image is looked up by
                // pr_SymbolName[0], not by the number, and drawn into the drawing rectangle.
                if ((pr_symbolNr[0] >= 0) && (drawWidth > 0) && (drawHeight > 0))
                {
                    System.Drawing.Image backgroundImage = GlobalFile.GetSymbolFromCache(get_SymbolName(0), 0, false);
                    GlobalFile.DrawImage(pe.Graphics, backgroundImage, drawX, drawY, drawWidth, drawHeight, false);
                }

                Color backColor;
                Color foreColor;
                Color minColor;
                Color maxColor;

                // CompactPlus, Pro, Light and Server get ToColor(false). Any other version,
                // Embedded_C included, gets ToColor(true). The text brush below uses
                // ToColor(false) for every version.
                switch (GlobalFile.glbProject.CALROZOVersion)
                {
                    case CALROZO_Version.CALROZO_DotNetCompactPlus:
                    case CALROZO_Version.CALROZO_DotNetPro:
                    case CALROZO_Version.CALROZO_DotNet_Light:
                    case CALROZO_Version.CALROZO_DotNet_Server:
                        backColor = pr_backcolor.ToColor(false);
                        foreColor = pr_forecolor.ToColor(false);
                        minColor = pr_col1.ToColor(false);
                        maxColor = pr_col2.ToColor(false);
                        break;
                    default:
                        backColor = pr_backcolor.ToColor(true);
                        foreColor = pr_forecolor.ToColor(true);
                        minColor = pr_col1.ToColor(true);
                        maxColor = pr_col2.ToColor(true);
                        break;
                }

                // A single brush serves the tick labels, the arrow, the preview number and the
                // caption.
                pBrushFont = new SolidBrush(pr_forecolor.ToColor(false));

                bool isOldSkala = false;


                // isOldSkala is true for Pro, Light, Server and Embedded_C, and for CompactPlus
                // only when all three alphas are 255. Any other version, or CompactPlus with some
                // transparency, skips the background and band fill entirely.
                if ((GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus && pr_backcolor.A == 255 && pr_col1.A == 255 && pr_col2.A == 255) ||
                    (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro) ||
                    (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light ||
                    (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server) ||
                    (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Embedded_C)))
                {
                    isOldSkala = true;
                }

                    if (isOldSkala)
                    {
                        backgroundBrush = new SolidBrush(backColor);
                        // Bands are drawn only when both threshold addresses have bits; otherwise
                        // the else branch fills the whole control with the background color.
                        if (pr_MaxGWAdresse != null && pr_MaxGWAdresse.BitAnzahl > 0 && pr_MinGWAdresse != null && pr_MinGWAdresse.BitAnzahl > 0)
                        {
                            switch (pr_position)
                            {
                                case SkalaPosition.Right:
                                case SkalaPosition.Left:
                                    // Right and left edges: the control height is split in thirds,
                                    // Height 150 giving boundaries at 50 and 100.
                                    int critTop = (int)Math.Round(Height / 3.0);
                                    int critBottom = (int)Math.Round(Height / 3.0 * 2);
                                    // Gradient mode: two halves meet at round(Height / 2), which
                                    // is 75 for Height 150. The upper half runs from the
                                    // background to Color2 and the lower half from Color1 to the
                                    // background. Gradient gets 0 as its last argument here and 1
                                    // in the horizontal case.
                                    if (pr_gradientFill)
                                    {
                                        int pos = (int)Math.Round(Height / 2.0);
                                        Gradient(pGraph, drawX, drawY, drawWidth, pos, backColor, maxColor, 0);
                                        Gradient(pGraph, drawX, pos, drawWidth, pos, minColor, backColor, 0);
                                    }
                                    else
                                    {
                                        // Solid mode: Color2 fills the top third, the background
                                        // the middle third, and Color1 runs from the lower
                                        // boundary down to drawHeight.
                                        pBrushMin = new SolidBrush(minColor);
                                        pBrushMax = new SolidBrush(maxColor);
                                        pGraph.FillRectangle(pBrushMax, drawX, drawY, drawWidth, critTop);
                                        pGraph.FillRectangle(backgroundBrush, drawX, critTop, drawWidth, critBottom - critTop);
                                        pGraph.FillRectangle(pBrushMin, drawX, critBottom, drawWidth, drawHeight - critBottom);
                                    }
                                    break;
                                case SkalaPosition.Bottom:
                                case SkalaPosition.Top:
                                    int posLeft = (int)Math.Round(Width / 3.0);
                                    int posRight = (int)Math.Round(Width / 3.0 * 2);
                                    // Horizontal edges in gradient mode: split at round(Width /
                                    // 2), the left half runs from the background to Color1 and the
                                    // right half from Color2 to the background.
                                    if (pr_gradientFill)
                                    {
                                        int pos = (int)Math.Round(Width / 2.0);
                                        Gradient(pGraph, drawX, drawY, pos, drawHeight, backColor, minColor, 1);
                                        Gradient(pGraph, pos, drawY, Width - pos, drawHeight, maxColor, backColor, 1);
                                    }
                                    else
                                    {
                                        pBrushMin = new SolidBrush(minColor);
                                        pBrushMax = new SolidBrush(maxColor);
                                        pGraph.FillRectangle(pBrushMin, drawX, drawY, posRight, drawHeight);
                                        pGraph.FillRectangle(backgroundBrush, posRight, drawY, posLeft - posRight, drawHeight);
                                        pGraph.FillRectangle(pBrushMax, posLeft, drawY, drawWidth - posLeft, drawHeight);
                                    }
                                    break;
                            }
                        }
                        else
                        {
                            // Without both threshold addresses the whole control, 3D margin
                            // included, gets the background color; the frame drawn at the end then
                            // covers the margin.
                            pGraph.FillRectangle(backgroundBrush, 0, 0, Width, Height);
                        }
                    }
                // A 2-pixel pen for the long ticks and a 1-pixel criticalPen for the short ones,
                // both in the fore color.
                pen = new Pen(foreColor, 2);
                criticalPen = new Pen(foreColor, 1);

                switch (pr_position)
                {
                    case SkalaPosition.Right:
                        for (int step = 0; step <= 10; ++step)
                        {
                            // Eleven tick positions spread evenly between the borders. Height 150
                            // without 3D gives 150 / 10 = 15 pixels apart, so step 3 lands at y
                            // 45. With 3D, (150 - 4) / 10 = 14.6, and step 3 lands at round(43.8)
                            // + 2 = 46.
                            int icoord = (int)Math.Round((double)(step * ((Height - 2 * textBorder) / 10.0))) + textBorder;
                            if (step % 5 == 0)
                            {
                                int x1 = checked(Width - fontDistance - textBorder);
                                int x2 = checked(Width - textBorder);
                                pe.Graphics.DrawLine(pen, x1, icoord, x2, icoord);
                                // Labels run downward from 100: |0 * 10 - 100| = 100 at step 0, 50
                                // at step 5 and 0 at step 10. Only steps 0, 5 and 10 get an
                                // 8-pixel tick and a label; the others get a 4-pixel tick drawn
                                // with the 1-pixel pen.
                                int step1 = Math.Abs(checked(step * 10 - 100));
                                string value = step1.ToString();
                                Size textSize = TextRenderer.MeasureText(value, pr_Sprache[0]);

                                // The label sits left of the long tick, centered on it, and is
                                // then clamped into the control. At step 0 the centered text would
                                // start above textBorder and is pushed down to it. At step 10 it
                                // would run past the bottom and is pushed up so its lower edge
                                // meets Height - textBorder.
                                int textX = x1 - textSize.Width;
                                int textY = (int)Math.Round(icoord - textSize.Height / 2.0);
                                if (textY < textBorder)
                                    textY = textBorder;
                                else if ((textY + textSize.Height) > (Height - textBorder))
                                    textY = Height - textSize.Height - textBorder;

                                pe.Graphics.DrawString(value, pr_Sprache[0], pBrushFont, (float)textX, (float)textY);
                            }
                            else
                                pe.Graphics.DrawLine(criticalPen, Width - smallStepDistance - textBorder, icoord, Width - textBorder, icoord);
                        }
                        break;
                    // Mirror of the right edge: ticks start at textBorder and the labels begin at
                    // the end of the long tick. Values again read 100 at the top.
                    case SkalaPosition.Left:
                        for (int iStep = 0; iStep <= 10; ++iStep)
                        {
                            int icoord = (int)Math.Round((double)(iStep * ((Height - 2 * textBorder) / 10.0))) + textBorder;
                            if (iStep % 5 == 0)
                            {
                                int x1 = textBorder;
                                int x2 = checked(textBorder + fontDistance);
                                pe.Graphics.DrawLine(pen, x1, icoord, x2, icoord);
                                int step = Math.Abs(checked(iStep * 10 - 100));
                                string value = step.ToString();
                                Size textSize = TextRenderer.MeasureText(value, pr_Sprache[0]);
                                int textX = x2;
                                int textY = (int)Math.Round(icoord - textSize.Height / 2.0);
                                if (textY < textBorder)
                                    textY = textBorder;
                                else if ((textY + textSize.Height) > (Height - textBorder))
                                    textY = Height - textSize.Height - textBorder;
                                pe.Graphics.DrawString(value, pr_Sprache[0], pBrushFont, (float)textX, (float)textY);
                            }
                            else
                                pe.Graphics.DrawLine(criticalPen, textBorder, icoord, textBorder + smallStepDistance, icoord);
                        }
                        break;
                    // Horizontal scale with ticks along the bottom. Here labels run from 0 on the
                    // left to 100 on the right (step * 10). Each label is centered on its tick,
                    // clamped between the side borders and placed above the long tick.
                    case SkalaPosition.Bottom:
                        for (int step = 0; step <= 10; ++step)
                        {
                            int icoord = (int)Math.Round((double)(step * ((Width - 2 * textBorder) / 10.0))) + textBorder;
                            if (step % 5 == 0)
                            {
                                int y1 = checked(Height - fontDistance - textBorder);
                                int y2 = checked(Height - textBorder);
                                pe.Graphics.DrawLine(pen, icoord, y1, icoord, y2);
                                int step1 = checked(step * 10);
                                string text = step1.ToString();
                                Size labelSize = TextRenderer.MeasureText(text, pr_Sprache[0]);

                                int textX = (int)Math.Round((double)(icoord - labelSize.Width / 2.0));
                                int textY = y1 - labelSize.Height;

                                if (textX < textBorder)
                                    textX = textBorder;
                                else if ((textX + labelSize.Width) > (Width - textBorder))
                                    textX = Width - labelSize.Width - textBorder;
                                pe.Graphics.DrawString(text, pr_Sprache[0], pBrushFont, (float)textX, (float)textY);

                            }
                            else
                                pe.Graphics.DrawLine(criticalPen, icoord, checked(Height - smallStepDistance - textBorder), icoord, Height - textBorder);
                        }
                        break;
                    // Top edge: the same values as the bottom, with ticks hanging from textBorder
                    // and labels just below their ends.
                    case SkalaPosition.Top:
                        for (int step = 0; step <= 10; ++step)
                        {
                            int icoord = (int)Math.Round((double)(step * ((Width - 2 * textBorder) / 10.0))) + textBorder;
                            if (step % 5 == 0)
                            {
                                int y1 = textBorder;
                                int y2 = checked(textBorder + fontDistance);
                                pe.Graphics.DrawLine(pen, icoord, y1, icoord, y2);
                                int step1 = checked(step * 10);
                                string text = step1.ToString();
                                Size textSize = TextRenderer.MeasureText(text, pr_Sprache[0]);
                                int textX = (int)Math.Round((double)(icoord - textSize.Width / 2.0));
                                int textY = y2;
                                if (textX < textBorder)
                                    textX = textBorder;
                                else if ((textX + textSize.Width) > (Width - textBorder))
                                    textX = Width - textSize.Width - textBorder;

                                pe.Graphics.DrawString(text, pr_Sprache[0], pBrushFont, (float)textX, (float)textY);
                            }
                            else
                                pe.Graphics.DrawLine(criticalPen, icoord, textBorder, icoord, checked(textBorder + smallStepDistance));
                        }
                        break;
                }

                // Preview number for the marker. The marker sits at one quarter of the height on
                // vertical scales and three quarters of the width on horizontal ones, which is
                // where 75 falls on the labels drawn above. The text is measured once with font 0.
                string zahl = "75";
                Size sz = TextRenderer.MeasureText(zahl, pr_Sprache[0]);
                
                int px=0, py=0;
                Point[] Dreieck;
                switch (pr_position)
                {
                    case SkalaPosition.Right:
                        // pos is declared in this case, but C# switch scoping makes it visible in
                        // all cases, and each case assigns it before use. The values 0, 2, 3 and 1
                        // for right, left, bottom and top, multiplied by 90, match the 0, 180, 270
                        // and 90 postfixes GetHTML appends to the pointer picture.
                        int pos = 0;
                        // Marker anchor for the right edge: x is the inner end of the long ticks
                        // and y a quarter of the height. Width 50 and Height 150 without 3D give
                        // (42, 38), with Math.Round rounding 37.5 to the even 38.
                        px = checked(Width - textBorder - fontDistance);
                        py = (int)Math.Round((double)(Height / 4.0));
                        if (pr_currentValueDisplay == LineWriterBehaviour.Symbol || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            if (pr_symbolNr[1] >= 0)
                            {
                                if ((drawWidth > 0) && (drawHeight > 0))
                                {
                                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(1), pos, false);

                                    checked
                                    {
                                        // The picture is drawn with its right edge at px and
                                        // centered on py. px then moves left by the picture's
                                        // width, so the number ends where the picture begins. If
                                        // the drawing rectangle is empty, nothing is drawn and px
                                        // stays put.
                                        GlobalFile.DrawImage(pe.Graphics, tmp, px - tmp.Width, py - (int)Math.Round((double)(tmp.Height / 2.0)), tmp.Width, tmp.Height, true);
                                    }

                                    px -= tmp.Width;
                                }
                            }
                            else
                            {
                                // Without a picture, a filled triangle with its tip at (px, py)
                                // points at the scale, extends 20 pixels inward and spans py ± 10.
                                // With the anchor above, the corners are (22, 28), (42, 38) and
                                // (22, 48). px then moves left by 20.
                                Dreieck = new Point[3];
                                Dreieck[0] = checked(new Point(px - arrowLenght, py - arrowLenght / 2));
                                Dreieck[1] = new Point(px, py);
                                Dreieck[2] = checked(new Point(px - arrowLenght, py + arrowLenght / 2));
                                pGraph.FillPolygon(pBrushFont, Dreieck);
                                checked
                                {
                                    px -= arrowLenght;
                                }
                            }
                        }

                        // The number is right-aligned to px, after the picture or arrow when both
                        // are shown, and vertically centered on py.
                        if (pr_currentValueDisplay == LineWriterBehaviour.NumericValue || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            checked
                            {
                                pGraph.DrawString(zahl, pr_Sprache[0], pBrushFont, (float)(px - sz.Width), (float)(py - (int)Math.Round((double)(sz.Height / 2.0))));
                            }
                        }
                        break;
                    // The left edge mirrors the right: the anchor is at the long ticks' end, the
                    // picture and arrow extend to the right, and px moves right so the number
                    // starts after them.
                    case SkalaPosition.Left:
                        pos = 2;
                        px = checked(textBorder + fontDistance);
                        py = (int)Math.Round((double)(Height / 4.0));

                        if (pr_currentValueDisplay == LineWriterBehaviour.Symbol || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            if (pr_symbolNr[1] >= 0)
                            {
                                if ((drawWidth > 0) && (drawHeight > 0))
                                {
                                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(1), pos, false);

                                    checked {
                                        GlobalFile.DrawImage(pe.Graphics, tmp, px, py - (int)Math.Round(tmp.Height / 2.0), tmp.Width, tmp.Height, true);
                                    }
                                    px += tmp.Width;
                                }
                            }
                            else
                            {
                                Dreieck = new Point[3];
                                Dreieck[0] = checked(new Point(px + arrowLenght, py - arrowLenght / 2));
                                Dreieck[1] = new Point(px, py);
                                Dreieck[2] = checked(new Point(px + arrowLenght, py + arrowLenght / 2));
                                pGraph.FillPolygon(pBrushFont, Dreieck);
                                checked
                                {
                                    px += arrowLenght;
                                }
                            }
                        }
                        if (pr_currentValueDisplay == LineWriterBehaviour.NumericValue || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {                          
                            checked
                            {
                                pGraph.DrawString(zahl, pr_Sprache[0], pBrushFont, (float)px, (float)(py - (int)Math.Round(sz.Height / 2.0)));
                            }
                        }
                        break;
                    // Bottom edge: the anchor is at three quarters of the width, just above the
                    // long ticks, so Width 300 gives x 225. Picture, arrow and number stack upward
                    // from there as py decreases.
                    case SkalaPosition.Bottom:
                        pos = 3;
                        px = (int)Math.Round((double)(Width / 4.0 * 3.0));
                        py = checked(Height - textBorder - fontDistance);

                        if (pr_currentValueDisplay == LineWriterBehaviour.Symbol || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            if (pr_symbolNr[1] >= 0)
                            {
                                if ((drawWidth > 0) && (drawHeight > 0))
                                {
                                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(1), pos, false);

                                    checked
                                    {
                                        GlobalFile.DrawImage(pe.Graphics, tmp, px - (int)Math.Round((double)(tmp.Width / 2.0)), py - tmp.Height, tmp.Width, tmp.Height, true);
                                        py -= tmp.Height;
                                    }
                                }
                            }
                            else
                            {
                                Dreieck = new Point[3];
                                Dreieck[0] = checked(new Point(px - arrowLenght / 2, py - arrowLenght));
                                Dreieck[1] = new Point(px, py);
                                Dreieck[2] = checked(new Point(px + arrowLenght / 2, py - arrowLenght));
                                pGraph.FillPolygon(pBrushFont, Dreieck);
                                checked
                                {
                                    py -= arrowLenght;
                                }
                            }
                        }
                        if (pr_currentValueDisplay == LineWriterBehaviour.NumericValue || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            checked
                            {
                                pGraph.DrawString(zahl, pr_Sprache[0], pBrushFont, (float)(px - (int)Math.Round(sz.Width / 2.0)), (float)(py - sz.Height));
                            }
                        }
                        break;
                    // Top edge: the same x as the bottom, with the anchor below the long ticks;
                    // the stack grows downward as py increases.
                    case SkalaPosition.Top:
                        pos = 1;
                        px = (int)Math.Round((double)(Width / 4.0 * 3.0));
                        py = checked(textBorder + fontDistance);

                        if (pr_currentValueDisplay == LineWriterBehaviour.Symbol || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {
                            if (pr_symbolNr[1] >= 0)
                            {
                                if ((drawWidth > 0) && (drawHeight > 0))
                                {
                                    Image tmp = GlobalFile.GetSymbolFromCache(get_SymbolName(1), pos, false);

                                    checked
                                    {
                                        GlobalFile.DrawImage(pe.Graphics, tmp, px - (int)Math.Round((double)(tmp.Width / 2.0)), py, tmp.Width, tmp.Height, true);
                                        py += tmp.Height;
                                    }
                                }
                            }
                            else
                            {
                                Dreieck = new Point[3];
                                Dreieck[0] = checked(new Point(px - arrowLenght / 2, py + arrowLenght));
                                Dreieck[1] = new Point(px, py);
                                Dreieck[2] = checked(new Point(px + arrowLenght / 2, py + arrowLenght));
                                pGraph.FillPolygon(pBrushFont, Dreieck);
                                checked
                                {
                                    py += arrowLenght;
                                }
                            }
                        }
                        if (pr_currentValueDisplay == LineWriterBehaviour.NumericValue || pr_currentValueDisplay == LineWriterBehaviour.SymbolAndNumericValue)
                        {

                            checked
                            {
                                pGraph.DrawString(zahl, pr_Sprache[0], pBrushFont, (float)(px - (int)Math.Round(sz.Width / 2.0)), (float)py);
                            }
                        }
                        break;
                }

                Dreieck = null;

                string skalaText;
                SizeF fsize;
                // The caption lookup uses AktuelleSprache + 1 as the language number, while the
                // font list is indexed with AktuelleSprache itself. A missing key, empty text,
                // missing font slot or null font skips the caption.
                TextKey txKey = new TextKey(pr_textNr, GlobalFile.glbProject.AktuelleSprache + 1);
                if (GlobalFile.glbProject.FieldTextList.ContainsKey(txKey))
                {
                    skalaText = (string)GlobalFile.glbProject.FieldTextList[txKey];
                    if (skalaText != null && skalaText != string.Empty)
                    {
                        if (pr_Sprache.Count > GlobalFile.glbProject.AktuelleSprache)
                        {
                            Font currentFont = pr_Sprache[GlobalFile.glbProject.AktuelleSprache];
                            if (currentFont != null)
                            {
                                fsize = pe.Graphics.MeasureString(skalaText, currentFont);

                                // First the coordinate across the scale: the caption goes on the
                                // side opposite the ticks, 2 pixels plus textBorder from that
                                // edge. When it sits at the far edge, its measured width or height
                                // is subtracted so it ends there.
                                switch (pr_position)
                                {
                                    case SkalaPosition.Right:
                                        posX = checked(2 + textBorder);
                                        break;
                                    case SkalaPosition.Left:
                                        posX = Width - fsize.Width - 2.0f - textBorder;
                                        break;
                                    case SkalaPosition.Bottom:
                                        posY = checked(2 + textBorder);
                                        break;
                                    case SkalaPosition.Top:
                                        posY = Height - fsize.Height - 2.0f - textBorder;
                                        break;
                                }
                                // Then the coordinate along the scale, from TextAlignment. For a
                                // vertical scale of Height 150 and a caption 14 high without 3D,
                                // Center gives round(75 - 7) = 68 and RightBottom gives 150 - 14 -
                                // 2 = 134. An alignment matching none of the three leaves that
                                // coordinate at 0.
                                switch (pr_position)
                                {
                                    case SkalaPosition.Right:
                                    case SkalaPosition.Left:
                                        switch (pr_textAlign)
                                        {
                                            case SkalaTextAlign.LeftTop:
                                                posY = checked(2 + textBorder);
                                                break;
                                            case SkalaTextAlign.Center:
                                                posY = (int)Math.Round(Height / 2.0 - fsize.Height / 2.0f);
                                                break;
                                            case SkalaTextAlign.RightBottom:
                                                posY = Height - fsize.Height - 2.0f - textBorder;
                                                break;
                                        }
                                        break;

                                    case SkalaPosition.Bottom:
                                    case SkalaPosition.Top:
                                        switch (pr_textAlign)
                                        {
                                            case SkalaTextAlign.LeftTop:
                                                posX = checked(2 + textBorder);
                                                break;
                                            case SkalaTextAlign.Center:
                                                posX = (int)Math.Round(Width / 2.0 - fsize.Width / 2.0f);
                                                break;
                                            case SkalaTextAlign.RightBottom:
                                                posX = Width - fsize.Width - 2.0f - textBorder;
                                                break;
                                        }
                                        break;
                                }
                                pe.Graphics.DrawString(skalaText, currentFont, pBrushFont, posX, posY);
                                fsize = new SizeF();
                            }
                            currentFont = null;
                        }
                    }
                    skalaText = null;
                }
                txKey = default(TextKey);
                // The frame is painted last, so it lies over the fills and ticks inside the
                // 2-pixel margin reserved earlier.
                if (pr_mode3D)
                {
                    pen3D = new Pen(GlobalFile.BorderColorLight, 1);
                    pen3DDark = new Pen(GlobalFile.BorderColorDark, 1);
                    pen3DLightLight = new Pen(GlobalFile.BorderColorLightLight, 1);
                    pen3DDarkDark = new Pen(GlobalFile.BorderColorDarkDark, 1);
                    // With no rounding, or a rounding that RoundingInvalid rejects, light lines
                    // form the top and left edges and dark lines the right and bottom, one each on
                    // the outer and inner pixel. Any other rounding goes to DrawBorder_3D with the
                    // same four pens.
                    if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                    {
                        pe.Graphics.DrawLine(pen3D, 0, 0, 0, Height);
                        pe.Graphics.DrawLine(pen3DLightLight, 1, 0, 1, checked(Height - 1));
                        pe.Graphics.DrawLine(pen3D, 0, 0, Width, 0);
                        pe.Graphics.DrawLine(pen3DLightLight, 1, 1, Width, 1);
                        pe.Graphics.DrawLine(pen3DDark, checked(Width - 2), 1, checked(Width - 2), Height);
                        pe.Graphics.DrawLine(pen3DDarkDark, checked(Width - 1), 0, checked(Width - 1), Height);
                        pe.Graphics.DrawLine(pen3DDark, 1, checked(Height - 2), checked(Width - 2), checked(Height - 2));
                        pe.Graphics.DrawLine(pen3DDarkDark, 0, checked(Height - 1), Width, checked(Height - 1));
                    }
                    else
                        DrawBorder_3D(pe.Graphics, RoundCorners, pen3D, pen3DDark, pen3DLightLight, pen3DDarkDark, Width, Height);
                }
            }
            catch (Exception ex)
            {
                // Any exception during painting, such as an OverflowException from a checked block
                // or a font index missing from pr_Sprache, is shown in a message box with its full
                // text. finally still releases the GDI objects, and base.OnPaint still runs.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // Releases every brush and pen created above, whichever step failed. pGraph is
                // only cleared, because it belongs to the PaintEventArgs.
                pGraph = null;
                if (backgroundBrush != null)
                {
                    backgroundBrush.Dispose();
                    backgroundBrush = null;
                }
                if (pBrushMin != null)
                {
                    pBrushMin.Dispose();
                    pBrushMin = null;
                } 
                if (pBrushMax != null)
                {
                    pBrushMax.Dispose();
                    pBrushMax = null;
                }
                if (pBrushFont != null)  
                {
                    pBrushFont.Dispose();
                    pBrushFont = null;
                }
                if (pen3D != null)
                {
                    pen3D.Dispose();
                    pen3D = null;
                }
                if (pen3DDark != null)
                {
                    pen3DDark.Dispose();
                    pen3DDark = null;
                }
                if (pen3DLightLight != null)
                {
                    pen3DLightLight.Dispose();
                    pen3DLightLight = null;
                }
                if (pen3DDarkDark != null)
                {
                    pen3DDarkDark.Dispose();
                    pen3DDarkDark = null;
                }
                if (pen != null)
                {
                    pen.Dispose();
                    pen = null;
                }
                if (criticalPen != null)
                {
                    criticalPen.Dispose();
                    criticalPen = null;
                }

            }
            // Base painting runs after this class's drawing and after the cleanup, also when an
            // exception was caught.
            base.OnPaint(pe);
        }

        /// <summary>
        /// Returns the localized type name from the language resources rather than anything from
        /// the field data.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_skala");
        }

        /// <summary>
        /// Returns the JavaScript source of the skala constructor that each field script from
        /// GetHTML instantiates. The class keeps the settings and PVAdr objects GetHTML assigns,
        /// registers the addresses through initPV, takes values through UpdatePV and redraws
        /// through refresh and draw.
        /// </summary>
        public static string GetHTMLDefinition()
        {

            StringBuilder definition = null;

            try
            {
                definition = new StringBuilder();

                StringBuilder sb = definition;

                // The constructor only stores the canvas; all other members are defaults that
                // GetHTML overwrites after construction. that keeps a reference for the image
                // onload handler in refresh, where this no longer refers to the object.
                sb.AppendLine("var skala = function(canvas){");
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                // Address slots stay null unless GetHTML found a BitAnzahl above zero for them,
                // and every use below checks both null and bitanzahl.
                sb.AppendLine("   this.pvAdr = null;");
                sb.AppendLine("   this.minAdr = null;");
                sb.AppendLine("   this.maxAdr = null;");
                sb.AppendLine("   this.minGWAdr = null;");
                sb.AppendLine("   this.maxGWAdr = null;");
                sb.AppendLine("   this.anzeigeAls = 0;");
                sb.AppendLine("   this.offset = 0;");
                sb.AppendLine("   this.faktor = 1;");
                sb.AppendLine("   this.textAlign = 0;");
                sb.AppendLine("   this.position = 0;");
                sb.AppendLine("   this.showCurrent = 0;");
                // Boolean settings are the strings 'true' and 'false', matching the lowercased
                // ToString output from GetHTML, and are compared as strings below.
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.bg_color = 0;");
                sb.AppendLine("   this.fg_color = 0;");
                sb.AppendLine("   this.minGW_color = 0;");
                sb.AppendLine("   this.maxGW_color = 0;");
                sb.AppendLine("   this.gradient = 'true';");
                sb.AppendLine("   this.symbol_bg = '';");
                sb.AppendLine("   this.symbol_pointer = '';");
                sb.AppendLine("   this.text = '';");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.statusAdr = null;");
                sb.AppendLine();
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();
                // draw clears the canvas first, so each call repaints from scratch using the
                // current wert of each address.
                sb.AppendLine("   this.draw = function(){");
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();
                // When a status address is registered and bit value 4 of its wert is set, draw
                // stops right after clearing, leaving the canvas empty.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       var x = 0;");
                sb.AppendLine("       var y = 0;");
                sb.AppendLine("       var w = canv.width;");
                sb.AppendLine("       var h = canv.height;");
                sb.AppendLine("       var val = 0;");
                sb.AppendLine("       var minVal = 0;");
                sb.AppendLine("       var maxVal = 0;");
                sb.AppendLine("       var minGW = 0;");
                sb.AppendLine("       var maxGW = 0;");
                sb.AppendLine("       var gwDefiniert = 'false';");
                sb.AppendLine("       var gwOK = 'false';");
                sb.AppendLine("       var valueRange = 0;");
                sb.AppendLine("       var minGrenzPos = 0;");
                sb.AppendLine("       var maxGrenzPos = 0;");
                sb.AppendLine("       var textX = 0;");
                sb.AppendLine("       var textY = 0;");
                sb.AppendLine("       var posX = 0;");
                sb.AppendLine("       var posY = 0;");
                sb.AppendLine("       var percentage = 0;");
                sb.AppendLine("       var diff = 0;");
                sb.AppendLine("       var border = 0;");
                sb.AppendLine("       var textBorder = 2;");
                sb.AppendLine("       var triangleSize = 20;");
                sb.AppendLine("       var longLineLength = 8;");
                sb.AppendLine();
                // 3D frame: the content area shrinks by 2 on each side, and border 2 keeps ticks
                // and labels off the frame drawn at the end.
                sb.AppendLine("       if (this.border3D == 'true'){");
                sb.AppendLine("           x = 2;");
                sb.AppendLine("           y = 2;");
                sb.AppendLine("           w = canv.width - 4;");
                sb.AppendLine("           h = canv.height - 4;");
                sb.AppendLine("           border = 2;");
                sb.AppendLine("       }");
                sb.AppendLine();
                // Only the main value is scaled by faktor and offset. minVal, maxVal, minGW and
                // maxGW are used raw, so the range and thresholds must be given in the scaled unit
                // for the marker to line up with them.
                sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
                sb.AppendLine("           val = this.pvAdr.wert * this.faktor + this.offset;");
                sb.AppendLine();
                sb.AppendLine("       if (this.minAdr != null && this.minAdr.bitanzahl > 0)");
                sb.AppendLine("           minVal = this.minAdr.wert;");
                sb.AppendLine();
                sb.AppendLine("       if (this.maxAdr != null && this.maxAdr.bitanzahl > 0)");
                sb.AppendLine("           maxVal = this.maxAdr.wert;");
                sb.AppendLine();
                sb.AppendLine("       if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0)");
                sb.AppendLine("           minGW = this.minGWAdr.wert;");
                sb.AppendLine();
                sb.AppendLine("       if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0)");
                sb.AppendLine("           maxGW = this.maxGWAdr.wert;");
                sb.AppendLine();
                sb.AppendLine("       //TODO: HINTERGRUNDSYMBOL ZEICHNEN!");
                sb.AppendLine();
                // Ticks, caption and marker are drawn only when maxVal exceeds minVal. Equal or
                // reversed ends fall through to the final else, which just fills bg_color.
                sb.AppendLine("       if (maxVal > minVal){");
                // Bands need both threshold addresses, minGW not above maxGW, and an opaque field.
                // With transparent 'true' no fill is drawn and the cleared canvas shows through.
                sb.AppendLine("           gwDefiniert = (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0 && this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0);");
                sb.AppendLine("           gwOK = (minGW <= maxGW);");
                sb.AppendLine();
                sb.AppendLine("           if (gwDefiniert && gwOK && this.transparent == 'false'){");
                // There are three cases for the span, but with maxVal above minVal each gives
                // maxVal - minVal: 20 and 80 give 60, -80 and -20 give 60, -50 and 50 give 100.
                // The same calculation appears again in the marker block and in drawYAxis.
                sb.AppendLine("               if (minVal > 0 && maxVal > 0){");
                sb.AppendLine("                   valueRange = Math.max(minVal, maxVal) - Math.min(minVal, maxVal);");
                sb.AppendLine("               }else if (minVal < 0 && maxVal < 0){");
                sb.AppendLine("                   valueRange = Math.abs(Math.min(minVal, maxVal) - Math.max(minVal, maxVal));");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   valueRange = Math.abs(minVal) + Math.abs(maxVal);");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               if (valueRange != 0){");
                // Horizontal layout (positions 2 and 3): pixel positions count from the left. With
                // w 200, range 0 to 100, minGW 20 and maxGW 80: minGrenzPos = 200 - parseInt(0.8 *
                // 200) = 40 and maxGrenzPos = 200 - 40 = 160, so diff is 120. The lower band
                // covers 0 to 40, the middle 40 to 160 and the upper band 160 to 200.
                sb.AppendLine("                   if (this.position == 2 || this.position == 3){");
                sb.AppendLine("                       minGrenzPos = w - parseInt(((maxVal - minGW) / valueRange) * w, 10);");
                sb.AppendLine("                       maxGrenzPos = w - parseInt(((maxVal - maxGW) / valueRange) * w, 10);");
                sb.AppendLine("                       diff = maxGrenzPos - minGrenzPos;");
                sb.AppendLine();
                // When both thresholds fall on the same pixel, the lower band's end moves back one
                // pixel.
                sb.AppendLine("                       if (maxGrenzPos == minGrenzPos)");
                sb.AppendLine("                           minGrenzPos -= 1;");
                sb.AppendLine();
                // A lower band is drawn only when minGW lies above minVal; otherwise minGrenzPos
                // moves to the left edge. diff was taken before these reassignments, so the middle
                // fill keeps its computed width.
                sb.AppendLine("                       if (minGW > minVal){");
                sb.AppendLine("                           if (this.gradient == 'true'){");
                sb.AppendLine("                               gradient(context, x, y, minGrenzPos, h, this.bg_color, this.minGW_color, 1);");
                sb.AppendLine("                           }else{");
                sb.AppendLine("                               context.fillStyle = this.minGW_color;");
                sb.AppendLine("                               context.fillRect(x, y, minGrenzPos, h);");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           minGrenzPos = x;");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (maxGW < maxVal){");
                sb.AppendLine("                           if (this.gradient == 'true'){");
                sb.AppendLine("                               gradient(context, maxGrenzPos, y, w - maxGrenzPos, h, this.maxGW_color, this.bg_color, 1);");
                sb.AppendLine("                           }else{");
                sb.AppendLine("                               context.fillStyle = this.maxGW_color;");
                sb.AppendLine("                               context.fillRect(maxGrenzPos, y, w - maxGrenzPos, h);");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           maxGrenzPos = w;");
                sb.AppendLine("                       }");
                sb.AppendLine();
                // The background band between the thresholds is painted only when it is at least
                // one pixel wide.
                sb.AppendLine("                       if (diff >= 1){");
                sb.AppendLine("                           context.fillStyle = this.bg_color;");
                sb.AppendLine("                           context.fillRect(minGrenzPos, y, diff, h);");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }else{");
                // Vertical layout (positions 0 and 1): pixel positions count from the top. With h
                // 150, range 0 to 100, minGW 20 and maxGW 80: minGrenzPos = parseInt(0.8 * 150) =
                // 120 and maxGrenzPos = parseInt(0.2 * 150) = 30, so diff is 90. The upper band
                // covers 0 to 30, the middle 30 to 120 and the lower band 120 to 150.
                sb.AppendLine("                       minGrenzPos = parseInt(((maxVal - minGW) / valueRange) * h, 10);");
                sb.AppendLine("                       maxGrenzPos = parseInt(((maxVal - maxGW) / valueRange) * h, 10);");
                sb.AppendLine("                       diff = minGrenzPos - maxGrenzPos;");
                sb.AppendLine();
                sb.AppendLine("                       if (maxGrenzPos == minGrenzPos)");
                sb.AppendLine("                           maxGrenzPos -= 1;");
                sb.AppendLine();
                // The lower band runs from minGrenzPos down to h and the upper band from y down to
                // maxGrenzPos. A threshold at or beyond its range end moves its position to the
                // edge instead of drawing a band.
                sb.AppendLine("                       if (minGW > minVal){");
                sb.AppendLine("                           if (this.gradient == 'true'){");
                sb.AppendLine("                               gradient(context, x, minGrenzPos, w, h - minGrenzPos, this.minGW_color, this.bg_color, 0);");
                sb.AppendLine("                           }else{");
                sb.AppendLine("                               context.fillStyle = this.minGW_color;");
                sb.AppendLine("                               context.fillRect(x, minGrenzPos, w, h - minGrenzPos);");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           minGrenzPos = h;");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (maxGW < maxVal){");
                sb.AppendLine("                           if (this.gradient == 'true'){");
                sb.AppendLine("                               gradient(context, x, y, w, maxGrenzPos, this.bg_color, this.maxGW_color, 0);");
                sb.AppendLine("                           }else{");
                sb.AppendLine("                               context.fillStyle = this.maxGW_color;");
                sb.AppendLine("                               context.fillRect(x, y, w, maxGrenzPos);");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           maxGrenzPos = y;");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (diff >= 1){");
                sb.AppendLine("                           context.fillStyle = this.bg_color;");
                sb.AppendLine("                           context.fillRect(x, maxGrenzPos, w, diff);");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   if (minVal == minGW)");
                sb.AppendLine("                       context.fillStyle = this.minGW_color;");
                sb.AppendLine("                   else if (minVal == maxGW)");
                sb.AppendLine("                       context.fillStyle = this.maxGW_color;");
                sb.AppendLine("                   else");
                sb.AppendLine("                       context.fillStyle = this.bg_color;");
                sb.AppendLine();
                sb.AppendLine("                   context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("               }");
                sb.AppendLine();
                // Without bands, the whole canvas gets bg_color unless the field is transparent.
                sb.AppendLine("           }else{");
                sb.AppendLine("               if (this.transparent == 'false'){");
                sb.AppendLine("                   context.fillStyle = this.bg_color;");
                sb.AppendLine("                   context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine();
                // drawYAxis takes the pixel length along the scale as logicalArea. Its w and h
                // arguments are passed in swapped order for horizontal layouts, so inside it w is
                // always the extent across the scale.
                sb.AppendLine("           if (this.position == 2 || this.position == 3)");
                sb.AppendLine("               this.drawYAxis(context, minVal, maxVal, w - 1, canv.height, canv.width, this.position);");
                sb.AppendLine("           else");
                sb.AppendLine("               this.drawYAxis(context, minVal, maxVal, h - 1, canv.width, canv.height, this.position);");
                sb.AppendLine();
                // Caption placement: the first switch fixes the coordinate across the scale, on
                // the side opposite the ticks. The second sets the coordinate along the scale from
                // textAlign: 0 start, 1 middle, 2 end.
                sb.AppendLine("           if (this.text != null && this.text.length > 0){");
                sb.AppendLine("               switch (this.position){");
                sb.AppendLine("                   case 0:");
                sb.AppendLine("                       context.textAlign = 'left';");
                sb.AppendLine("                       textX = textBorder + x;");
                sb.AppendLine("                       break;");
                sb.AppendLine("                   case 1:");
                sb.AppendLine("                       context.textAlign = 'right';");
                sb.AppendLine("                       textX = w - textBorder - x;");
                sb.AppendLine("                       break;");
                sb.AppendLine("                   case 2:");
                sb.AppendLine("                       context.textBaseline = 'top';");
                sb.AppendLine("                       textY = textBorder + y;");
                sb.AppendLine("                       break;");
                sb.AppendLine("                   case 3:");
                sb.AppendLine("                       context.textBaseline = 'bottom';");
                sb.AppendLine("                       textY = h - textBorder - y;");
                sb.AppendLine("                       break;");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               switch (this.position){");
                sb.AppendLine("                   case 0:");
                sb.AppendLine("                   case 1:");
                sb.AppendLine("                       switch (this.textAlign){");
                sb.AppendLine("                           case 0:");
                sb.AppendLine("                               context.textBaseline = 'top';");
                sb.AppendLine("                               textY = textBorder + y;");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 1:");
                sb.AppendLine("                               context.textBaseline = 'center';");
                sb.AppendLine("                               textY = parseInt(h / 2, 10);");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 2:");
                sb.AppendLine("                               context.textBaseline = 'bottom';");
                sb.AppendLine("                               textY = h - textBorder - y;");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("                   case 2:");
                sb.AppendLine("                   case 3:");
                sb.AppendLine("                       switch (this.textAlign){");
                sb.AppendLine("                           case 0:");
                sb.AppendLine("                               context.textAlign = 'left';");
                sb.AppendLine("                               textX = textBorder + x;");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 1:");
                sb.AppendLine("                               context.textAlign = 'center';");
                sb.AppendLine("                               textX = parseInt(w / 2, 10);");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 2:");
                sb.AppendLine("                               context.textAlign = 'right';");
                sb.AppendLine("                               textX = w - textBorder - x;");
                sb.AppendLine("                               break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               context.font = this.font;");
                sb.AppendLine("               context.fillStyle = this.fg_color;");
                sb.AppendLine("               context.fillText(this.text, textX, textY);");
                sb.AppendLine("           }");
                sb.AppendLine();
                // Marker for the current value: showCurrent 1 draws a picture or triangle, 2 the
                // number, 3 both, and 0 nothing.
                sb.AppendLine("           if (this.showCurrent > 0){");
                sb.AppendLine("               if (minVal > 0 && maxVal > 0){");
                sb.AppendLine("                   valueRange = Math.max(minVal, maxVal) - Math.min(minVal, maxVal);");
                sb.AppendLine("               }else if (minVal < 0 && maxVal < 0){");
                sb.AppendLine("                   valueRange = Math.abs(Math.min(minVal, maxVal) - Math.max(minVal, maxVal));");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   valueRange = Math.abs(minVal) + Math.abs(maxVal);");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               if (valueRange > 0){");
                sb.AppendLine();
                sb.AppendLine("                   context.fillStyle = this.fg_color;");
                sb.AppendLine();
                sb.AppendLine("                   switch (this.position){");
                // Ticks on the right: the marker height is the fraction of the range below maxVal.
                // With h 150, range 0 to 100 and val 25: diff is 75, percentage 0.75, and posY =
                // parseInt(112.5) = 112. posX is the inner end of the long ticks.
                sb.AppendLine("                       case 0:");
                sb.AppendLine("                           diff = maxVal - val;");
                sb.AppendLine("                           percentage = diff / valueRange;");
                sb.AppendLine("                           posX = w - border - longLineLength;");
                sb.AppendLine("                           posY = parseInt(percentage * h, 10);");
                // A pointer picture is drawn only once refresh has loaded this.img, and a drawing
                // error is swallowed. Without a pointer path, a 20-pixel triangle points at posX,
                // and posX moves 22 pixels further in so the number clears it.
                sb.AppendLine("                           if (this.showCurrent == 1 || this.showCurrent == 3){");
                sb.AppendLine("                               if (this.symbol_pointer != null && this.symbol_pointer.length > 0){");
                sb.AppendLine("                                   if (this.img != null){");
                sb.AppendLine("                                       try{");
                sb.AppendLine("                                           context.drawImage(this.img, posX - this.img.width, posY - (this.img.height / 2), this.img.width, this.img.height);");
                sb.AppendLine("                                           posX -= this.img.width;");
                sb.AppendLine("                                       }catch (err){}");
                sb.AppendLine("                                   }");
                sb.AppendLine("                               }else{");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(posX, posY);");
                sb.AppendLine("                                   context.lineTo(posX - triangleSize, posY - (triangleSize / 2));");
                sb.AppendLine("                                   context.lineTo(posX - triangleSize, posY + (triangleSize / 2));");
                sb.AppendLine("                                   context.lineTo(posX, posY);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.fill();");
                sb.AppendLine("                                   posX -= (triangleSize + 2);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                // The number is drawn right-aligned and vertically centered at posX, after any
                // picture or triangle.
                sb.AppendLine("                           if (this.showCurrent == 2 || this.showCurrent == 3){");
                sb.AppendLine("                               context.textAlign = 'right';");
                sb.AppendLine("                               context.textBaseline = 'middle';");
                sb.AppendLine("                               context.font = this.font;");
                sb.AppendLine("                               context.fillText(val, posX, posY);");
                sb.AppendLine("                           }");
                sb.AppendLine("                           break;");
                // Ticks on the left mirror case 0: the marker starts at the long ticks' end and
                // extends to the right, with the number left-aligned after it.
                sb.AppendLine("                       case 1:");
                sb.AppendLine("                           diff = maxVal - val;");
                sb.AppendLine("                           percentage = diff / valueRange;");
                sb.AppendLine("                           posX = border + longLineLength;");
                sb.AppendLine("                           posY = parseInt(percentage * h, 10);");
                sb.AppendLine("                           if (this.showCurrent == 1 || this.showCurrent == 3){");
                sb.AppendLine("                               if (this.symbol_pointer != null && this.symbol_pointer.length > 0){");
                sb.AppendLine("                                   if (this.img != null){");
                sb.AppendLine("                                       try{");
                sb.AppendLine("                                           context.drawImage(this.img, posX, posY - (this.img.height / 2), this.img.width, this.img.height);");
                sb.AppendLine("                                           posX += this.img.width;");
                sb.AppendLine("                                       }catch (err){}");
                sb.AppendLine("                                   }");
                sb.AppendLine("                               }else{");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(posX, posY);");
                sb.AppendLine("                                   context.lineTo(posX + triangleSize, posY - (triangleSize / 2));");
                sb.AppendLine("                                   context.lineTo(posX + triangleSize, posY + (triangleSize / 2));");
                sb.AppendLine("                                   context.lineTo(posX, posY);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.fill();");
                sb.AppendLine("                                   posX += (triangleSize + 2);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                           if (this.showCurrent == 2 || this.showCurrent == 3){");
                sb.AppendLine("                               context.textAlign = 'left';");
                sb.AppendLine("                               context.textBaseline = 'middle';");
                sb.AppendLine("                               context.font = this.font;");
                sb.AppendLine("                               context.fillText(val, posX, posY);");
                sb.AppendLine("                           }");
                sb.AppendLine("                           break;");
                // Ticks at the bottom: the marker moves left to right with the value, so w 200,
                // range 0 to 100 and val 25 give posX 50. offset records how far the picture or
                // triangle reaches upward.
                sb.AppendLine("                       case 2:");
                sb.AppendLine("                           diff = val - minVal;");
                sb.AppendLine("                           percentage = diff / valueRange;");
                sb.AppendLine("                           posX = parseInt(percentage * w, 10);");
                sb.AppendLine("                           posY = h - border - longLineLength;");
                sb.AppendLine("                           var offset = 0;");
                sb.AppendLine("                           if (this.showCurrent == 1 || this.showCurrent == 3){");
                sb.AppendLine("                               if (this.symbol_pointer != null && this.symbol_pointer.length > 0){");
                sb.AppendLine("                                   if (this.img != null){");
                sb.AppendLine("                                       try{");
                sb.AppendLine("                                           context.drawImage(this.img, posX - (this.img.width / 2), posY - this.img.height, this.img.width, this.img.height);");
                sb.AppendLine("                                           offset = this.img.height;");
                sb.AppendLine("                                       }catch (err){}");
                sb.AppendLine("                                   }");
                sb.AppendLine("                               }else{");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(posX - (triangleSize / 2), posY - triangleSize);");
                sb.AppendLine("                                   context.lineTo(posX, posY);");
                sb.AppendLine("                                   context.lineTo(posX + (triangleSize / 2), posY - triangleSize);");
                sb.AppendLine("                                   context.lineTo(posX - (triangleSize / 2), posY - triangleSize);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.fill();");
                sb.AppendLine("                                   offset = (triangleSize + 2);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                           if (this.showCurrent == 2 || this.showCurrent == 3){");
                // The number is written in a frame rotated a quarter turn counterclockwise, so the
                // old x becomes the rotated y and the rotated x starts past the marker. save and
                // restore confine the transform to this text.
                sb.AppendLine("                               posY = posX;");
                sb.AppendLine("                               posX = border + longLineLength + offset;");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                               context.translate(-canv.height / 2, -canv.width / 2);");
                sb.AppendLine("                               context.textAlign = 'left';");
                sb.AppendLine("                               context.textBaseline = 'middle';");
                sb.AppendLine("                               context.font = this.font;");
                sb.AppendLine("                               context.fillText(val, posX, posY);");
                sb.AppendLine("                               context.restore();");
                sb.AppendLine("                           }");
                sb.AppendLine("                           break;");
                // Ticks at the top: the same x as case 2, with the marker hanging down from the
                // ticks and the rotated number right-aligned at h - border - 8 - offset.
                sb.AppendLine("                       case 3:");
                sb.AppendLine("                           diff = val - minVal;");
                sb.AppendLine("                           percentage = diff / valueRange;");
                sb.AppendLine("                           posX = parseInt(percentage * w, 10);");
                sb.AppendLine("                           posY = border + longLineLength;");
                sb.AppendLine("                           var offset = 0;");
                sb.AppendLine("                           if (this.showCurrent == 1 || this.showCurrent == 3){");
                sb.AppendLine("                               if (this.symbol_pointer != null && this.symbol_pointer.length > 0){");
                sb.AppendLine("                                   if (this.img != null){");
                sb.AppendLine("                                       try{");
                sb.AppendLine("                                           context.drawImage(this.img, posX - (this.img.width / 2), posY, this.img.width, this.img.height);");
                sb.AppendLine("                                           offset = this.img.height;");
                sb.AppendLine("                                       }catch (err){}");
                sb.AppendLine("                                   }");
                sb.AppendLine("                               }else{");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(posX - (triangleSize / 2), posY + triangleSize);");
                sb.AppendLine("                                   context.lineTo(posX, posY);");
                sb.AppendLine("                                   context.lineTo(posX + (triangleSize / 2), posY + triangleSize);");
                sb.AppendLine("                                   context.lineTo(posX - (triangleSize / 2), posY + triangleSize);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.fill();");
                sb.AppendLine("                                   offset = (triangleSize + 2);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                           if (this.showCurrent == 2 || this.showCurrent == 3){");
                sb.AppendLine("                               posY = posX;");
                sb.AppendLine("                               posX = h - border - longLineLength - offset;");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                               context.translate(-canv.height / 2, -canv.width / 2);");
                sb.AppendLine("                               context.textAlign = 'right';");
                sb.AppendLine("                               context.textBaseline = 'middle';");
                sb.AppendLine("                               context.font = this.font;");
                sb.AppendLine("                               context.fillText(val, posX, posY);");
                sb.AppendLine("                               context.restore();");
                sb.AppendLine("                           }");
                sb.AppendLine("                           break;");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine();
                // If maxVal is not above minVal, the canvas is simply filled with bg_color, with
                // no ticks, caption or marker.
                sb.AppendLine("       }else{");
                sb.AppendLine("           context.fillStyle = this.bg_color;");
                sb.AppendLine("           context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("       }");
                sb.AppendLine();
                // The frame and the status overlay come last, so they cover everything. drawBorder
                // is called with 'false' and the canvas size.
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           drawBorder(context, 'false', canv.width, canv.height);");
                // If bit value 8 or 16 of the status wert is set, the whole canvas is covered with
                // the fixed color '#00000078' after all other drawing.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // drawYAxis draws ticks and labels for any edge. logicalArea is the pixel length
                // along the scale, and w and h arrive already swapped for horizontal scales.
                // Positions are computed as (value - minVal) times scaleFactor, so minVal maps to
                // logicalArea and maxVal to 0 along the axis.
                sb.AppendLine("   this.drawYAxis = function(context, minVal, maxVal, logicalArea, w, h, position){");
                sb.AppendLine("       var valueRange = 0;");
                sb.AppendLine("       var scaleFactor = 0;");
                sb.AppendLine("       var largeStepSize = 0;");
                sb.AppendLine("       var smallStepSize = 0;");
                sb.AppendLine("       var startValue = 0;");
                sb.AppendLine("       var endValue = 0;");
                sb.AppendLine("       var border = 0;");
                sb.AppendLine("       var strHeight = 0;");
                sb.AppendLine("       var x = 0;");
                sb.AppendLine("       var y = 0;");
                sb.AppendLine("       var ll = 8;");
                sb.AppendLine("       var sl = 4;");
                sb.AppendLine("       var valueStr = '';");
                sb.AppendLine();
                sb.AppendLine("       if (context != null){");
                sb.AppendLine("           if (this.border3D == 'true')");
                sb.AppendLine("               border = 2;");
                sb.AppendLine();
                sb.AppendLine("           if (minVal > 0 && maxVal > 0){");
                sb.AppendLine("               valueRange = Math.max(minVal, maxVal) - Math.min(minVal, maxVal);");
                sb.AppendLine("           }else if (minVal < 0 && maxVal < 0){");
                sb.AppendLine("               valueRange = Math.abs(Math.min(minVal, maxVal) - Math.max(minVal, maxVal));");
                sb.AppendLine("           }else{");
                sb.AppendLine("               valueRange = Math.abs(minVal) + Math.abs(maxVal);");
                sb.AppendLine("           }");
                sb.AppendLine();
                sb.AppendLine("           if (valueRange > 0){");
                // scaleFactor is pixels per unit: logicalArea 149 over a range of 100 gives 1.49.
                // The large step comes from the label height, and the small step from the pixel
                // distance of one large step.
                sb.AppendLine("               scaleFactor = logicalArea / valueRange;");
                sb.AppendLine("               largeStepSize = this.getLargeStepSize(valueRange, logicalArea);");
                sb.AppendLine("               smallStepSize = this.getSmallStepSize(largeStepSize, largeStepSize * scaleFactor);");
                sb.AppendLine();
                sb.AppendLine("               context.font = this.font;");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine("               context.strokeStyle = this.fg_color;");
                sb.AppendLine("               context.fillStyle = this.fg_color;");
                // Shifting by half a pixel puts the 1-pixel lines on pixel centers. The matching
                // translate(-0.5, -0.5) at the end undoes it, so the two must stay paired.
                sb.AppendLine("               context.translate(0.5, 0.5);");
                sb.AppendLine();
                sb.AppendLine("               switch (position){");
                // Right-edge ticks. The start is the first multiple of the large step at or above
                // minVal, and the loop stops at maxVal, held in endValue.
                sb.AppendLine("                   case 0:");
                sb.AppendLine("                       startValue = 0;");
                sb.AppendLine("                       endValue = maxVal;");
                sb.AppendLine("                       context.textAlign = 'right';");
                sb.AppendLine();
                sb.AppendLine("                       if (largeStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, largeStepSize)");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                // Value to pixel: y = 149 - i * 1.49 + minVal * 1.49. With minVal 0, i 50 gives
                // 74.5 and i 100 gives 0, so larger values sit higher.
                sb.AppendLine("                               y = logicalArea - (i * scaleFactor) + (minVal * scaleFactor)");
                // A tick and label are drawn only when parseInt of i modulo the large step is 0.
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(w - border - ll, y);");
                sb.AppendLine("                                   context.lineTo(w - border, y);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.stroke();");
                sb.AppendLine();
                sb.AppendLine("                                   valueStr = '' + i;");
                sb.AppendLine("                                   strHeight = getTextHeight(valueStr, this.font);");
                // Labels are pulled inside the axis: no higher than border plus half the text
                // height, and no lower than logicalArea minus border minus half the text height.
                sb.AppendLine("                                   if (y < border + (strHeight / 2))");
                sb.AppendLine("                                       y = border + (strHeight / 2);");
                sb.AppendLine("                                   else if ((y + (strHeight / 2)) > (logicalArea - border))");
                sb.AppendLine("                                       y = logicalArea - border - (strHeight / 2);");
                sb.AppendLine();
                sb.AppendLine("                                   context.fillText(valueStr, w - border - ll - 2, y);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine();
                // Minor ticks use the small step over the same range and can coincide with long
                // ticks at shared values. They are half as long, 4 pixels against 8.
                sb.AppendLine("                       if (smallStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, smallStepSize);");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += smallStepSize){");
                sb.AppendLine("                               y = logicalArea - (i * scaleFactor) + (minVal * scaleFactor);");
                sb.AppendLine("                               context.beginPath();");
                sb.AppendLine("                               context.moveTo(w - border - sl, y);");
                sb.AppendLine("                               context.lineTo(w - border, y);");
                sb.AppendLine("                               context.closePath();");
                sb.AppendLine("                               context.stroke();");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();
                // Left-edge ticks: the same values and positions as case 0, with ticks running
                // from border inward and left-aligned labels after them.
                sb.AppendLine("                   case 1:");
                sb.AppendLine("                       startValue = 0;");
                sb.AppendLine("                       endValue = maxVal;");
                sb.AppendLine("                       context.textAlign = 'left';");
                sb.AppendLine();
                sb.AppendLine("                       if (largeStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, largeStepSize)");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                sb.AppendLine("                               y = logicalArea - (i * scaleFactor) + (minVal * scaleFactor)");
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(border, y);");
                sb.AppendLine("                                   context.lineTo(border + ll, y);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.stroke();");
                sb.AppendLine();
                sb.AppendLine("                                   valueStr = '' + i;");
                sb.AppendLine("                                   strHeight = getTextHeight(valueStr, this.font);");
                sb.AppendLine("                                   if (y < border + (strHeight / 2))");
                sb.AppendLine("                                       y = border + (strHeight / 2);");
                sb.AppendLine("                                   else if ((y + (strHeight / 2)) > (logicalArea - border))");
                sb.AppendLine("                                       y = logicalArea - border - (strHeight / 2);");
                sb.AppendLine();
                sb.AppendLine("                                   context.fillText(valueStr, border + ll + 2, y);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (smallStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, smallStepSize);");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += smallStepSize){");
                sb.AppendLine("                               y = logicalArea - (i * scaleFactor) + (minVal * scaleFactor);");
                sb.AppendLine("                               context.beginPath();");
                sb.AppendLine("                               context.moveTo(border, y);");
                sb.AppendLine("                               context.lineTo(border + sl, y);");
                sb.AppendLine("                               context.closePath();");
                sb.AppendLine("                               context.stroke();");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();
                // Bottom-edge ticks: the same formula gives x, and the ticks rise from w - border,
                // w here being the canvas height. The labels are written in a second loop inside a
                // rotated frame, where h minus the axis position turns the x into the rotated y.
                sb.AppendLine("                   case 2:");
                sb.AppendLine("                       startValue = 0;");
                sb.AppendLine("                       endValue = maxVal;");
                sb.AppendLine("                       context.textAlign = 'left';");
                sb.AppendLine();
                sb.AppendLine("                       if (largeStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, largeStepSize)");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                sb.AppendLine("                               x = logicalArea - (i * scaleFactor) + (minVal * scaleFactor)");
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(x, w - border);");
                sb.AppendLine("                                   context.lineTo(x, w - border - ll - 2);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.stroke();");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine();
                sb.AppendLine("                           context.save();");
                sb.AppendLine("                           context.translate(h / 2, w / 2);");
                sb.AppendLine("                           context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                           context.translate(-w / 2, -h / 2);");
                sb.AppendLine();
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                sb.AppendLine("                               y = h - (logicalArea - (i * scaleFactor) + (minVal * scaleFactor));");
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   valueStr = '' + i;");
                sb.AppendLine("                                   strHeight = getTextHeight(valueStr, this.font);");
                sb.AppendLine("                                   if (y < border + (strHeight / 2))");
                sb.AppendLine("                                       y = border + (strHeight / 2);");
                sb.AppendLine("                                   else if ((y + (strHeight / 2)) > (logicalArea - border))");
                sb.AppendLine("                                       y = logicalArea - border - (strHeight / 2);");
                sb.AppendLine();
                sb.AppendLine("                                   context.fillText(valueStr, border + ll + 2, y);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                           context.restore();");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (smallStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, smallStepSize);");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += smallStepSize){");
                sb.AppendLine("                               x = logicalArea - (i * scaleFactor) + (minVal * scaleFactor);");
                sb.AppendLine("                               context.beginPath();");
                sb.AppendLine("                               context.moveTo(x, w - border);");
                sb.AppendLine("                               context.lineTo(x, w - border - sl);");
                sb.AppendLine("                               context.closePath();");
                sb.AppendLine("                               context.stroke();");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();
                // Top-edge ticks: as case 2, but the ticks hang from border and the rotated labels
                // are right-aligned at the far side.
                sb.AppendLine("                   case 3:");
                sb.AppendLine("                       startValue = 0;");
                sb.AppendLine("                       endValue = maxVal;");
                sb.AppendLine("                       context.textAlign = 'right';");
                sb.AppendLine();
                sb.AppendLine("                       if (largeStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, largeStepSize)");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                sb.AppendLine("                               x = logicalArea - (i * scaleFactor) + (minVal * scaleFactor)");
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   context.beginPath();");
                sb.AppendLine("                                   context.moveTo(x, border);");
                sb.AppendLine("                                   context.lineTo(x, border + ll);");
                sb.AppendLine("                                   context.closePath();");
                sb.AppendLine("                                   context.stroke();");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine();
                sb.AppendLine("                           context.save();");
                sb.AppendLine("                           context.translate(h / 2, w / 2);");
                sb.AppendLine("                           context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                           context.translate(-w / 2, -h / 2);");
                sb.AppendLine();
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += largeStepSize){");
                sb.AppendLine("                               y = h - (logicalArea - (i * scaleFactor) + (minVal * scaleFactor));");
                sb.AppendLine("                               if (parseInt(i % largeStepSize, 10) == 0){");
                sb.AppendLine("                                   valueStr = '' + i;");
                sb.AppendLine("                                   strHeight = getTextHeight(valueStr, this.font);;");
                sb.AppendLine("                                   if (y < border + (strHeight / 2))");
                sb.AppendLine("                                       y = border + (strHeight / 2);");
                sb.AppendLine("                                   else if ((y + (strHeight / 2)) > (logicalArea - border))");
                sb.AppendLine("                                       y = logicalArea - border - (strHeight / 2);");
                sb.AppendLine();
                sb.AppendLine("                                   context.fillText(valueStr, w - border - ll - 2, y);");
                sb.AppendLine("                               }");
                sb.AppendLine("                           }");
                sb.AppendLine("                           context.restore();");
                sb.AppendLine("                       }");
                sb.AppendLine();
                sb.AppendLine("                       if (smallStepSize > 0){");
                sb.AppendLine("                           startValue = this.getDivident(minVal, smallStepSize);");
                sb.AppendLine("                           for (var i = startValue; i <= endValue; i += smallStepSize){");
                sb.AppendLine("                               x = logicalArea - (i * scaleFactor) + (minVal * scaleFactor);");
                sb.AppendLine("                               context.beginPath();");
                sb.AppendLine("                               context.moveTo(x, border);");
                sb.AppendLine("                               context.lineTo(x, border + sl);");
                sb.AppendLine("                               context.closePath();");
                sb.AppendLine("                               context.stroke();");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("               }");
                sb.AppendLine();
                sb.AppendLine("               context.translate(-0.5, -0.5);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Large step: starts at 0.01 and grows tenfold until labels would be at least one
                // text height apart. For range 100, logicalArea 149 and a 12-pixel 'X': 0.01 gives
                // 0.0149 pixels per label, 0.1 gives 0.149, 1 gives 1.49 and 10 gives 14.9, so the
                // step is 10. Any error returns 0, which suppresses the large ticks.
                sb.AppendLine("   this.getLargeStepSize = function(valueRange, logicalArea){");
                sb.AppendLine("       var stepSize = 0.0;");
                sb.AppendLine("       var minDist = 0;");
                sb.AppendLine("       var labelCount = 0;");
                sb.AppendLine("       var labelDist = 0;");
                sb.AppendLine();
                sb.AppendLine("       try{");
                sb.AppendLine("           if (valueRange > 0){");
                sb.AppendLine("               stepSize = 0.01;");
                sb.AppendLine("               minDist = parseInt(Math.ceil(getTextHeight('X', this.font)), 10);");
                sb.AppendLine("               labelCount = Math.floor(valueRange / stepSize);");
                sb.AppendLine("               labelDist = logicalArea / labelCount;");
                sb.AppendLine();
                sb.AppendLine("               while (labelDist < minDist){");
                sb.AppendLine("                   stepSize *= 10;");
                sb.AppendLine("                   labelCount = valueRange / stepSize;");
                sb.AppendLine("                   labelDist = logicalArea / labelCount;");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("       }catch (err){");
                sb.AppendLine("           stepSize = 0.0;");
                sb.AppendLine("       }");
                sb.AppendLine("       return stepSize;");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Small step: the largest subdivision of the large step (a tenth, a fifth or a
                // half) whose pixel spacing exceeds 5. With 14.9 pixels per large step, 1.49 and
                // 2.98 fail and 7.45 passes, so the small step is 10 / 2 = 5. If even the half
                // fails, 0 means no minor ticks.
                sb.AppendLine("   this.getSmallStepSize = function(largeStepSize, largeLabelDistance){");
                sb.AppendLine("       var stepSize = 0.0;");
                sb.AppendLine("       var minDist = 0;");
                sb.AppendLine();
                sb.AppendLine("       try{");
                sb.AppendLine("           if (largeStepSize > 0 && largeLabelDistance > 0){");
                sb.AppendLine("               minDist = 5;");
                sb.AppendLine();
                sb.AppendLine("               if (largeLabelDistance / 10 > minDist)");
                sb.AppendLine("                   stepSize = largeStepSize / 10;");
                sb.AppendLine("               else if (largeLabelDistance / 5 > minDist)");
                sb.AppendLine("                   stepSize = largeStepSize / 5;");
                sb.AppendLine("               else if (largeLabelDistance / 2 > minDist)");
                sb.AppendLine("                   stepSize = largeStepSize / 2;");
                sb.AppendLine("           }");
                sb.AppendLine("       }catch (err){");
                sb.AppendLine("           stepSize = 0.0;");
                sb.AppendLine("       }");
                sb.AppendLine("       return stepSize;");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Rounds a value up to the next multiple of the divisor: 23 with divisor 10 has
                // remainder 3 and becomes 30, while -23 has remainder 3 and becomes -20. The
                // remainder is truncated by parseInt, so 2.5 with divisor 1 counts as a multiple
                // and is returned unchanged.
                sb.AppendLine("   this.getDivident = function(value, divisor){");
                sb.AppendLine("       var divident = 0;");
                sb.AppendLine("       var remainder = 0;");
                sb.AppendLine("       var diff = 0;");
                sb.AppendLine();
                sb.AppendLine("       try{");
                sb.AppendLine("           remainder = Math.abs(parseInt(value % divisor, 10));");
                sb.AppendLine("           if (remainder == 0){");
                sb.AppendLine("               divident = value;");
                sb.AppendLine("           }else{");
                sb.AppendLine("               if (value >=0){");
                sb.AppendLine("                   diff = divisor - remainder;");
                sb.AppendLine("                   divident = value + diff;");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   divident = value + remainder;");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("       }catch (err){");
                sb.AppendLine("           divident = value;");
                sb.AppendLine("       }");
                sb.AppendLine("       return divident;");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Loads the pointer picture once and draws when it arrives, since draw skips the
                // picture while this.img is null. this.img starts undefined, which == null also
                // matches. Later calls draw at once.
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       if (this.symbol_pointer != null && this.symbol_pointer.length > 0){");
                sb.AppendLine("           if (this.img == null){");
                sb.AppendLine("               this.img = new Image();");
                sb.AppendLine("               this.img.onload = function(){");
                sb.AppendLine("                   that.draw();");
                sb.AppendLine("               };");
                sb.AppendLine("               this.img.src = this.symbol_pointer;");
                sb.AppendLine("           }else{");
                sb.AppendLine("               this.draw();");
                sb.AppendLine("           }");
                sb.AppendLine("       }else{");
                sb.AppendLine("           this.draw();");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Builds one registration text for every address with bits, in the order pv, min,
                // max, minGW, maxGW, status, and sends it only when ws exists and the text is not
                // empty. The picture offsets are applied to each address before its toString is
                // taken.
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           var anzeige = '';");
                sb.AppendLine();
                // anzeigeAls 0, 1 and 2 select 'FPmitVZ', 'GP' and 'FPohneVZ'; any other number
                // gets 'FPmitVZ'. The format is appended to every value address but not to the
                // status address.
                sb.AppendLine("           switch (this.anzeigeAls){");
                sb.AppendLine("               case 0: anzeige = 'FPmitVZ';break;");
                sb.AppendLine("               case 1: anzeige = 'GP';break;");
                sb.AppendLine("               case 2: anzeige = 'FPohneVZ';break;");
                sb.AppendLine("               default: anzeige = 'FPmitVZ';break;");
                sb.AppendLine("           }");
                sb.AppendLine();
                sb.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sb.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.pvAdr.toString() + '/' + anzeige;");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                sb.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.minAdr.toString() + '/' + anzeige;");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                sb.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.maxAdr.toString() + '/' + anzeige;");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0){");
                sb.AppendLine("               this.minGWAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.minGWAdr.toString() + '/' + anzeige;");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0){");
                sb.AppendLine("               this.maxGWAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.maxGWAdr.toString() + '/' + anzeige;");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                sb.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                sb.AppendLine("           }");
                // For field 5 with only a main address whose toString is A and anzeigeAls 1, the
                // text is 'REGPV$5$A/GP'. It is passed through Ex with yy before ws.send.
                sb.AppendLine("           if (pvString != null && pvString.length > 0)");
                sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Accepts 'address=value'; anything that does not split into exactly two parts is
                // ignored. The first address whose toString matches, checked in the order pv, min,
                // max, minGW, maxGW, status, takes parseFloat of the value. Nothing is redrawn
                // here.
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                sb.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
                sb.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
                sb.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.minGWAdr != null) && (split[0] == this.minGWAdr.toString()))");
                sb.AppendLine("                   this.minGWAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.maxGWAdr != null) && (split[0] == this.maxGWAdr.toString()))");
                sb.AppendLine("                   this.maxGWAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Joins an integer part padded to vorkomma digits and a fractional part cut or
                // padded to nachkomma digits: formatNumber(-3.5, 3, 2) gives '-003' and '50', so
                // '-003.50'. Either part is left out when its count is 0.
                sb.AppendLine("   this.formatNumber = function(num, vorkomma, nachkomma){");
                sb.AppendLine("       var result = '';");
                sb.AppendLine("       if (vorkomma > 0)");
                sb.AppendLine("           result += this.formatVorkomma(num, vorkomma);");
                sb.AppendLine("       if (nachkomma > 0){");
                sb.AppendLine("           result += '.';");
                sb.AppendLine("           result += this.formatNachkomma(num, nachkomma);");
                sb.AppendLine("       }");
                sb.AppendLine("       return result;");
                sb.AppendLine("   }");
                sb.AppendLine();
                // The sign is taken from num before truncation, so -0.5 with count 1 yields '-0'.
                // Digits beyond count are kept, never cut.
                sb.AppendLine("   this.formatVorkomma = function(num, count){");
                sb.AppendLine("       var prefix = '';");
                sb.AppendLine("       var result = '';");
                sb.AppendLine("       var tmp;");
                sb.AppendLine();
                sb.AppendLine("       if (num < 0)");
                sb.AppendLine("           prefix = '-';");
                sb.AppendLine();
                sb.AppendLine("       tmp = Math.abs(parseInt(num, 10));");
                sb.AppendLine("       tmp = '' + tmp;");
                sb.AppendLine();
                sb.AppendLine("       if (tmp.length >= count){");
                sb.AppendLine("           result = prefix + tmp;");
                sb.AppendLine("       }else{");
                sb.AppendLine("           for (var i = 0; i < count - tmp.length; i++)");
                sb.AppendLine("               result += '0';");
                sb.AppendLine("           result = prefix + result + tmp;");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine("       return result;");
                sb.AppendLine("   }");
                sb.AppendLine();
                // Fraction digits are taken from the string form of num. A number whose string has
                // no '.' gives only zeros, so 7 with count 2 gives '00'.
                sb.AppendLine("   this.formatNachkomma = function(num, count){");
                sb.AppendLine("       var tmp = '' + num;");
                sb.AppendLine("       var result = '';");
                sb.AppendLine();
                sb.AppendLine("       if (tmp.indexOf('.') >= 0)");
                sb.AppendLine("           tmp = tmp.substring(tmp.indexOf('.') + 1);");
                sb.AppendLine("       else");
                sb.AppendLine("           tmp = '';");
                sb.AppendLine();
                sb.AppendLine("       if (tmp.length >= count){");
                sb.AppendLine("           result = tmp.substring(0, count);");
                sb.AppendLine("       }else{");
                sb.AppendLine("           result = tmp;");
                sb.AppendLine("           for (var i = 0; i < count - tmp.length; i++)");
                sb.AppendLine("               result += '0';");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine("       return result;");
                sb.AppendLine("   }");
                sb.AppendLine();
                sb.AppendLine("}");

                sb = null;
            }
            catch (Exception ex)
            {
                // Errors while building the text are recorded and cleared through ProjectData
                // without being rethrown, so the method returns whatever had been appended.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return definition.ToString();
        }

        /// <summary>
        /// Returns the HTML for one field: the container from getDIVHeader, followed by a script
        /// that creates a canvas of the field's size, constructs a skala on it, copies every
        /// setting and each address with bits into it, and calls refresh. xOffset and yOffset shift
        /// the position. Offset_GR, Offset_PV and Offset_ArrayIndex reach only the status address.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder canvasHTML = null;
            string font = null;
            string symbolPostFix = null;

            try
            {
                canvasHTML = new StringBuilder();
                font = string.Empty;

                // Picks the font for the web language number, which is 1-based: language 1 uses
                // pr_Sprache[0]. A number past the end of the list uses the last font and 0 or
                // below uses the first, so language 5 with three fonts gives index 2.
                Font currentFont = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];

                // Builds a CSS-style font string, so a bold 10-point Arial font gives 'Bold 10pt
                // Arial'. The size uses the invariant culture, so its decimal separator is always
                // '.'.
                if (currentFont.Bold)
                    font += "Bold ";
                if (currentFont.Italic)
                    font += "Italic ";
                font += currentFont.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";
                font += currentFont.Name;

                currentFont = null;

                // Pointer picture postfix per edge, used only for symbol_pointer below; the
                // background picture path has none.
                switch (this.pr_position)
                {
                    case SkalaPosition.Right:
                        symbolPostFix = string.Empty;
                        break;
                    case SkalaPosition.Left:
                        symbolPostFix = "_180";
                        break;
                    case SkalaPosition.Bottom:
                        symbolPostFix = "_270";
                        break;
                    case SkalaPosition.Top:
                        symbolPostFix = "_90";
                        break;
                }

                StringBuilder tmp = canvasHTML;
                // The header is written first. The script that follows looks up the element with
                // id Feld_ plus the field index and appends the canvas to it, so both must use the
                // same index.
                tmp.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, false));
                tmp.AppendLine("<script>");
                tmp.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                tmp.AppendLine("           var canvas = document.createElement('canvas');");
                tmp.AppendLine("           canvas.width = " + Width + ";");
                tmp.AppendLine("           canvas.height = " + Height + ";");
                tmp.AppendLine("           div.appendChild(canvas);");
                tmp.AppendLine();
                // new skala(canvas) relies on the constructor source from GetHTMLDefinition
                // already being on the page. Every assignment after it overwrites a default from
                // that constructor.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new skala(canvas);");
                // Booleans become 'true' or 'false' in quotes, the strings the script compares
                // against.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_mode3D.ToString().ToLower() + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + pr_AnzeigeAls.ToString() + ";");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].textAlign = " + ((int)pr_textAlign).ToString() + ";");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].position = " + ((int)pr_position).ToString() + ";");
                // A factor of 0 is sent as 1. Other values use ToString in the current culture
                // with ',' replaced by '.', so 1,5 in a comma culture becomes the literal 1.5. The
                // offset below gets the same replacement.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].faktor = " + (pr_faktor == 0 ? "1" : pr_faktor.ToString().Replace(@",", @".")) + ";");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].offset = " + pr_Offset.ToString().Replace(@",", @".") + ";");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].gradient = '" + pr_gradientFill.ToString().ToLower() + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].showCurrent = " + ((int)pr_currentValueDisplay).ToString() + ";");
                // The caption for the web language is embedded in a single-quoted literal.
                // Backslashes are doubled first, then quotes, CR and LF get their escapes; the
                // reverse order would double the backslashes those escapes add.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].text = '" + Convert.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this.pr_textNr, GlobalFile.glbProject.webRemoteSettings.language)]).Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "\\r").Replace("\n", "\\n") + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + font + "';");
                // Colors go through ToColor(true) and ColorTranslator.ToHtml, whose output carries
                // no alpha. Transparency reaches the script only through the transparent flag
                // below.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_color = '" + ColorTranslator.ToHtml(pr_backcolor.ToColor(true)) + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_color = '" + ColorTranslator.ToHtml(pr_forecolor.ToColor(true)) + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGW_color = '" + ColorTranslator.ToHtml(pr_col1.ToColor(true)) + "';");
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGW_color = '" + ColorTranslator.ToHtml(pr_col2.ToColor(true)) + "';");
                // Picture paths use the same hundreds/remainder split as the designer names,
                // formatted to two digits: background 1234 becomes 'Symbols/12/34.png', and
                // pointer 1234 on the left edge becomes 'Symbols/12/34_180.png'. Negative numbers
                // leave the script's empty default.
                if (pr_symbolNr[0] >= 0)
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbol_bg = 'Symbols/" +
                                                                                 Strings.Format(pr_symbolNr[0] / 100, "00") + "/" +
                                                                                 Strings.Format(pr_symbolNr[0] % 100, "00") + ".png';");
                if (pr_symbolNr[1] >= 0)
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].symbol_pointer = 'Symbols/" + 
                                                                                 Strings.Format(pr_symbolNr[1] / 100, "00") + "/" +
                                                                                 Strings.Format(pr_symbolNr[1] % 100, "00") + symbolPostFix  +".png';");
                // Any alpha below 255 in the background, Color1 or Color2 marks the field
                // transparent. While the range is valid, this suppresses the script's background
                // and band fills.
                if (pr_backcolor.A < 255 || pr_col1.A < 255 || pr_col2.A < 255)
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = 'true';");
                else
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = 'false';");

                // Each of the five value addresses is emitted only when it has bits; otherwise the
                // script keeps null. Its picture and array offset flags travel with it as
                // usePictureOffset and usePictureArrayOffset.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureArrayOffset = '" + Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (this.MinWertAdresse != null && this.MinWertAdresse.BitAnzahl > 0)
                {
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString() + ");");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = '" + MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureArrayOffset = '" + MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }               
                if (this.MaxWertAdresse != null && this.MaxWertAdresse.BitAnzahl > 0)
                {
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString() + ");");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = '" + MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureArrayOffset = '" + MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (this.MinGWAdresse != null && this.MinGWAdresse.BitAnzahl > 0)
                {
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr = new PVAdr(" + MinGWAdresse.ToWebRemoteString() + ");");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr.usePictureOffset = '" + MinGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr.usePictureArrayOffset = '" + MinGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (this.MaxGWAdresse != null && this.MaxGWAdresse.BitAnzahl > 0)
                {
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr = new PVAdr(" + MaxGWAdresse.ToWebRemoteString() + ");");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr.usePictureOffset = '" + MaxGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr.usePictureArrayOffset = '" + MaxGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Only the status address is resolved here with Offset_GR, Offset_PV and
                // Offset_ArrayIndex, and only when its picture-offset flag is set. Its flags are
                // emitted either way.
                if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden == true)
                        tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");

                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // refresh runs last, after every setting is in place, to load the pointer picture
                // if there is one and draw.
                tmp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                tmp.AppendLine("</script>");
                tmp = null;
            }
            catch (Exception)
            {
                // Any failure while building the script drops the whole field and returns an empty
                // string.
                return string.Empty;
            }
            finally
            {
                font = null;
                symbolPostFix = null;
            }

            if (canvasHTML != null)
                return canvasHTML.ToString();
            else
                return string.Empty;
        }

        /// <summary>
        /// Überträgt die Daten des ausgewählten Feldes in das Feld
        /// </summary>
        /// <param name="tmp">Das Quellfeld</param>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            // Copies appearance from another Skala; a source that is null or of another type is
            // ignored. Addresses, Offset, Faktor, GWFactor and Anzeige are never copied.
            try
            {
                if (tmp != null && tmp is Skala)
                {
                    Skala f = (Skala)tmp;

                    // For a new field (existingField false, as in the template path of the default
                    // constructor), size, edge, caption text number and pictures are copied too;
                    // an existing field keeps its own.
                    if (!existingField)
                    {
                        Width = f.Width;
                        Height = f.Height;
                        pr_position = f.SkalaPosition;
                        pr_textNr = f.TextNr;
                        pr_symbolNr[0] = f.BackGroundSymbol;
                        pr_symbolNr[1] = f.CurrentValueSymbol;

                        // The loop reads the same numbers again through the source indexer and
                        // rebuilds both picture names from them, so 1234 becomes SymbolPath +
                        // 12\34. The source's names themselves are not copied.
                        for (int index = 0; index <= pr_symbolNr.Length - 1; ++index)
                        {
                            this.pr_symbolNr[index] = f[index];
                            int folderNr = this[index] / 100;
                            int fileNr = this[index] % 100;
                            set_SymbolName(index, GlobalFile.SymbolPath + Strings.Right("00" + folderNr, 2) + "\\" + Strings.Right("00" + fileNr, 2));
                        }
                    }
                    
                    // Back and fore colors go through their setters and raise the change flag. The
                    // band colors, 3D flag, alignment, marker mode and gradient are written
                    // straight to the fields without it.
                    Back_Color = f.Back_Color;
                    Fore_Color = f.Fore_Color;
                    pr_col1 = f.Color1;
                    pr_col2 = f.Color2;
                    pr_mode3D = f.Mode3D;
                    pr_textAlign = f.TextAlignment;
                    pr_currentValueDisplay = f.CurrentValueDisplay;
                    pr_gradientFill = f.GradientFill;
                    // The source fonts replace this field's existing list. The same Font instances
                    // are shared with the source field.
                    pr_Sprache.Clear();
                    for (int i = 0; i <= f.Sprache.Count - 1; ++i)
                    {
                        pr_Sprache.Add(f.Sprache[i]);
                    }
                    // Pads with per-language fonts, as the default constructor does, when the
                    // source has fewer fonts than the project has languages. A source with more
                    // keeps all of them.
                    if (GlobalFile.glbProject.LanguageCount > f.Sprache.Count)
                    {
                        int i = f.Sprache.Count;
                        for (int j = i; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[j] != null && GlobalFile.glbProject.RemoteZusatz[j] != string.Empty)
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[j]));
                            else
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                        }
                    }
                    f = null;
                }
            }
            catch (Exception ex)
            {
                // Errors are written to the error log and cleared; settings copied before the
                // failure stay in place.
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                GlobalFile.WriteToErrorLog(e.ToString());ProjectData.ClearProjectError();
            }
        }
    }
}
