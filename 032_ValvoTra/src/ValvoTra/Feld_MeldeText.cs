/*
 * Defines a field that shows a message text chosen by a scaled process value. The field appears in
 * two forms: as a WinForms control drawn in the editor, and as a canvas widget exported to a web
 * page. Five addresses are held: the main value, min and max clamp values, and lower and upper
 * limit values. They are set through validating setters that keep the previous array index, and
 * most setters raise GlobalFile.SetChangeFlag. OnPaint draws an editor preview, while
 * GetHTMLDefinition emits the shared JavaScript class and GetHTML emits one configured instance of
 * it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Drawing;
using System.Resources;
using System.Runtime.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// A message-text field. Members with grid attributes are shown in the custom property grid by
    /// category, display name and order. Members marked Browsable(false) are stored but hidden from
    /// the grid.
    /// </summary>
    public class Feld_MeldeText:Feld
    {
        /// <summary>
        /// The main address whose value selects the message. In the exported script, the shown
        /// value is the raw value times Faktor plus Offset.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Added after scaling. For example, raw 10 with Faktor 2 and Offset 3 gives 23.
        /// </summary>
        private float pr_Offset = 0;
        /// <summary>
        /// The multiplier applied to the raw value. The initializer gives 0 and the parameterless
        /// constructor sets 1. GetHTML writes 1 whenever the value is still 0.
        /// </summary>
        private float pr_Faktor = 0;
        //0=l 1=center 2=r
        private int pr_Ausrichtung = 0;
        /// <summary>
        /// Value addresses that clamp the scaled value from below and above in the script's draw
        /// function.
        /// </summary>
        private PVADR pr_MinWertAdresse;
        private PVADR pr_MaxWertAdresse;
        /// <summary>
        /// Limit addresses. A scaled value under the lower limit or over the upper limit switches
        /// to the matching colour pair and blink bit.
        /// </summary>
        private PVADR pr_MinGWAdresse;
        private PVADR pr_MaxGWAdresse;
        /// <summary>
        /// Enables the 3D border in OnPaint and sets border3D in the exported script.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// When set, no background is filled: OnPaint sets BackColor to Transparent and the script
        /// skips the fill.
        /// </summary>
        private bool pr_transparent;
        /// <summary>
        /// Rotation code: 0 is none, 1 is 270°, 2 is 180° and 3 is 90°, as laid out in OnPaint and
        /// in the script. In OnPaint any other value draws unrotated.
        /// </summary>
        private int pr_winkel = 0;
        /// <summary>
        /// Backs GWFactor. The legacy constructor loads it from get_TextVote(6).
        /// </summary>
        private bool pr_gwFactor = false;
        /// <summary>
        /// Six colours by index: 0 normal background, 1 background below the lower limit, 2
        /// background above the upper limit, 3 normal text, 4 text below the lower limit, 5 text
        /// above the upper limit. GetHTML maps them in this order.
        /// </summary>
        private List<Color> pr_Farbwahl;
        /// <summary>
        /// Three text numbers, read and written through the TextNr indexer; only indices 0 to 2
        /// exist.
        /// </summary>
        private int[] pr_TextNR = new int[] { 0, 0, 0 };
        /// <summary>
        /// A blink bit mask tested by the script: bit 0 is the normal state, bit 1 below the lower
        /// limit, bit 2 above the upper limit. For example, 6 blinks in both limit states but not
        /// in the normal one.
        /// </summary>
        private byte pr_Blinken = 0;

        /// <summary>
        /// Hidden from the grid. Reads and writes the inherited pr_Autosize directly and never
        /// raises the change flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }

        /// <summary>
        /// Always returns the constant "...", so the grid shows read-only text next to the edit
        /// button of the ViewEditor named in the attribute. There is no setter.
        /// </summary>
        [PropertyOrder(16)]
        [customDescription("*Darstellung_desc")]
        [customCategory("*Darstellung")]
        [Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        [CustomPropertyGrid.DisplayName("*Dars")]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// The setter raises the change flag only when the value really changes, so assigning the
        /// same value leaves the project unmodified.
        /// </summary>
        [PropertyOrder(99)]
        [customDescription("*BackgrndTransparent_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Darstellung")]
        [CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        public bool Transparent
        {
            get { return pr_transparent; }
            set
            {
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// The setter accepts any int and raises the change flag even when the value is unchanged.
        /// The grid displays it through RotationConverter.
        /// </summary>
        [customCategory("*Darstellung")]
        [customDescription("*Rotation_desc")]
        [CustomPropertyGrid.DisplayName("*Rotation")]
        [PropertyOrder(17)]
        [TypeConverter(typeof(RotationConverter))]
        public int Winkel
        {
            get { return pr_winkel; }
            set
            {
                pr_winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// The main address. The setter ignores, without error, any address that fails the
        /// main-address restriction check. An accepted address inherits the array index of the one
        /// it replaces, so picking another variable keeps the configured array element.
        /// </summary>
        [customDescription("*Adresse_desc")]
        [TypeConverter(typeof(PVConverter))]
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [PropertyOrder(1)]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                //Test valid Grp-PV-Adress
                if (value.isValid(new PVRestrictions(this,AdressTyp.Hauptadresse)))
                {
                    if (pr_Adresse != null)
                    {
                        // Copying onto the incoming object changes that PVADR instance itself, not
                        // a copy, before it is stored.
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }

                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only info text from the main address's getInfo, or empty when no address is set.
        /// Editing is done through the AdressInfoEditor named in the attribute.
        /// </summary>
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(PVNameConverter))]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [PropertyOrder(2)]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customDescription("*AdressInfo_desc")]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// The flag lives in slot 0 of the inherited indexer; slots 1 to 4 belong to the min, max,
        /// lower-limit and upper-limit addresses below. The getter reads the slot, not the address.
        /// The setter also mirrors the flag into BildOffset_Verwenden, which GetHTML reads to
        /// decide whether picture offsets are built into the exported address.
        /// </summary>
        [customCategory("*AdressInfo")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(3)]
        [TypeConverter(typeof(BooleanConverter))]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get { return base[0]; } 
            set { base[0] = value; GlobalFile.SetChangeFlag(true);  pr_Adresse.BildOffset_Verwenden =value; }
        }

        /// <summary>
        /// Reads 0 when no address exists. A write passes both the field and the value by reference
        /// to SetArrayGrenzen, so that helper may replace the address or adjust the index. This
        /// setter does not call SetChangeFlag itself.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        [PropertyOrder(4)]
        [customCategory("*AdressInfo")]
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
            set { SetArrayGrenzen(ref pr_Adresse, ref value); }
        }

        /// <summary>
        /// Writes are ignored, and no change flag is raised, while no main address exists.
        /// </summary>
        [customCategory("*AdressInfo")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(5)]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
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
        /// Info text for the min value address, or empty when none is set.
        /// </summary>
        [TypeConverter(typeof(PVNameConverter))]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customCategory("*AdressInfoMin")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [PropertyOrder(4)]
        [customDescription("*AdressInfoMin_desc")]
        public string AdressInfoMin
        {
            get
            {
                if (pr_MinWertAdresse != null)
                {
                    return pr_MinWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Info text for the max value address, or empty when none is set.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customDescription("*AdressInfoMax_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        [customCategory("*AdressInfoMax")]
        [PropertyOrder(6)]
        public string AdressInfoMax
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                {
                    return pr_MaxWertAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Info text for the lower limit address, or empty when none is set.
        /// </summary>
        [PropertyOrder(8)]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customDescription("*AdressInfoMinGW_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        [customCategory("*AdressInfoMinGW")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        public string AdressInfoMinGW
        {
            get
            {
                if (pr_MinGWAdresse != null)
                {
                    return pr_MinGWAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Info text for the upper limit address, or empty when none is set.
        /// </summary>
        [TypeConverter(typeof(PVNameConverter))]
        [PropertyOrder(10)]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        [customCategory("*AdressInfoMaxGW")]
        [CustomPropertyGrid.DisplayName("*GlbName")]
        [customDescription("*AdressInfoMaxGW_desc")]
        public string AdressInfoMaxGW
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                {
                    return pr_MaxGWAdresse.getInfo;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// Validated as a secondary address (AdressTyp.Nebenadresse), unlike the main address.
        /// Rejected values are dropped silently, and accepted ones take over the previous array
        /// index.
        /// </summary>
        [customCategory("*AdressInfoMin")]
        [PropertyOrder(3)]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [customDescription("*MinAdresse_desc")]
        public PVADR MinWertAdresse
        {
            get { return pr_MinWertAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this,AdressTyp.Nebenadresse)))
                {
                    if (pr_MinWertAdresse != null)
                    {
                        value.ArrayIndex = pr_MinWertAdresse.ArrayIndex;
                    }

                    pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Slot 1 of the inherited flag indexer, mirrored into the min address on write.
        /// </summary>
        [customDescription("*Bild_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(5)]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMin")]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            get { return base[1]; }
            set { base[1] = value; GlobalFile.SetChangeFlag(true); pr_MinWertAdresse.BildOffset_Verwenden = value; }
        }

        /// <summary>
        /// Reads 0 while the min address is null; writes go through SetArrayGrenzen as for the main
        /// address.
        /// </summary>
        [PropertyOrder(6)]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMin")]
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
            set { SetArrayGrenzen(ref pr_MinWertAdresse, ref value); }
        }

        /// <summary>
        /// Has no effect, and raises no change flag, while the min address is null.
        /// </summary>
        [customDescription("*Array_Offset_verwenden_desc")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(7)]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMin")]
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
        /// Uses the same validation and array-index carry-over as MinWertAdresse. In the script its
        /// value caps the scaled value from above.
        /// </summary>
        [customDescription("*MaxAdresse_desc")]
        [customCategory("*AdressInfoMax")]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [PropertyOrder(5)]
        public PVADR MaxWertAdresse
        {
            get { return pr_MaxWertAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this,AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxWertAdresse != null)
                    {
                        value.ArrayIndex = pr_MaxWertAdresse.ArrayIndex;
                    }

                    pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Slot 2 of the inherited flag indexer, mirrored into the max address on write.
        /// </summary>
        [PropertyOrder(7)]
        [customCategory("*AdressInfoMax")]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            get { return base[2]; }
            set { base[2] = value; GlobalFile.SetChangeFlag(true); pr_MaxWertAdresse.BildOffset_Verwenden = value; }
        }

        /// <summary>
        /// Reads 0 while the max address is null; writes go through SetArrayGrenzen.
        /// </summary>
        [customDescription("*ArrayItem_desc")]
        [PropertyOrder(8)]
        [customCategory("*AdressInfoMax")]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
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
            set { SetArrayGrenzen(ref pr_MaxWertAdresse, ref value); }
        }

        /// <summary>
        /// Has no effect while the max address is null.
        /// </summary>
        [customCategory("*AdressInfoMax")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(9)]
        [customDescription("*Array_Offset_verwenden_desc")]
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
        /// The lower limit address. Below it, the script uses colours 1 and 4 and blink bit 1.
        /// </summary>
        [PropertyOrder(7)]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [customDescription("*MinGrenzwertAdresse_desc")]
        [customCategory("*AdressInfoMinGW")]
        public PVADR MinGWAdresse
        {
            get { return pr_MinGWAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this,AdressTyp.Nebenadresse)))
                {
                    if (pr_MinGWAdresse != null)
                    {
                        value.ArrayIndex = pr_MinGWAdresse.ArrayIndex;
                    }

                    pr_MinGWAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Slot 3 of the inherited flag indexer, mirrored into the lower limit address on write.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(9)]
        [customCategory("*AdressInfoMinGW")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool MinGWAdresse_Bild_Offset_verwenden
        {
            get { return base[3]; }
            set { base[3] = value; GlobalFile.SetChangeFlag(true); pr_MinGWAdresse.BildOffset_Verwenden = value; }
        }

        /// <summary>
        /// Reads 0 while the lower limit address is null; writes go through SetArrayGrenzen.
        /// </summary>
        [PropertyOrder(10)]
        [customCategory("*AdressInfoMinGW")]
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        public int MinGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinGWAdresse != null)
                {
                    return pr_MinGWAdresse.ArrayIndex;
                }
                return 0;
            }
            set { SetArrayGrenzen(ref pr_MinGWAdresse, ref value); }
        }

        /// <summary>
        /// Has no effect while the lower limit address is null.
        /// </summary>
        [customDescription("*Array_Offset_verwenden_desc")]
        [customCategory("*AdressInfoMinGW")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(11)]
        [TypeConverter(typeof(BooleanConverter))]
        public bool MinGWAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinGWAdresse != null)
                {
                    return pr_MinGWAdresse.ArrayIndexOffset_Verwenden;
                }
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
        /// The upper limit address. Above it, the script uses colours 2 and 5 and blink bit 2. In
        /// draw the upper test runs after the lower one, so when both hold, the upper-limit colours
        /// win.
        /// </summary>
        [PropertyOrder(9)]
        [CustomPropertyGrid.DisplayName("*Adresse")]
        [customDescription("*MaxGrenzwertAdressse_desc")]
        [customCategory("*AdressInfoMaxGW")]
        public PVADR MaxGWAdresse
        {
            get { return pr_MaxGWAdresse; }
            set
            {
                if (value.isValid(new PVRestrictions(this,AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxGWAdresse != null)
                    {
                        value.ArrayIndex = pr_MaxGWAdresse.ArrayIndex;
                    }

                    pr_MaxGWAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Slot 4 of the inherited flag indexer, mirrored into the upper limit address on write.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
        [PropertyOrder(11)]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [customCategory("*AdressInfoMaxGW")]
        public bool MaxGWAdresse_Bild_Offset_verwenden
        {
            get { return base[4]; }
            set { base[4] = value; GlobalFile.SetChangeFlag(true); pr_MaxGWAdresse.BildOffset_Verwenden = value; }
        }

        /// <summary>
        /// Reads 0 while the upper limit address is null; writes go through SetArrayGrenzen.
        /// </summary>
        [CustomPropertyGrid.DisplayName("*ArrayItem")]
        [customDescription("*ArrayItem_desc")]
        [customCategory("*AdressInfoMaxGW")]
        [PropertyOrder(12)]
        public int MaxGWAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                {
                    return pr_MaxGWAdresse.ArrayIndex;
                }
                return 0;
            }
            set { SetArrayGrenzen(ref pr_MaxGWAdresse, ref value); }
        }

        /// <summary>
        /// Has no effect while the upper limit address is null.
        /// </summary>
        [customDescription("*Array_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfoMaxGW")]
        [CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        [PropertyOrder(13)]
        public bool MaxGWAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxGWAdresse != null)
                {
                    return pr_MaxGWAdresse.ArrayIndexOffset_Verwenden;
                }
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
        /// 0 is left, 1 centre and 2 right. The value is stored as given, with no range check, and
        /// the change flag is always raised.
        /// </summary>
        [customCategory("*Darstellung")]
        [PropertyOrder(11)]
        [CustomPropertyGrid.DisplayName("*TextOrder")]
        [customDescription("*Ausrichtung_desc")]
        [TypeConverter(typeof(AusrichtungConverter))]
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
        /// Added after Faktor in the script, so the shown value is raw × Faktor + Offset.
        /// </summary>
        [customCategory("*Verhalten")]
        [PropertyOrder(13)]
        [customDescription("*Offset_desc")]
        [CustomPropertyGrid.DisplayName("*Offset_Meldetext")]
        public float Offset
        {
            get { return pr_Offset; }
            set
            {
                pr_Offset = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// GetHTML exports a zero here as 1, so the web view never multiplies by zero.
        /// </summary>
        [PropertyOrder(14)]
        [customDescription("*Faktor_desc")]
        [TypeConverter(typeof(FaktorConverter))]
        [customCategory("*Verhalten")]
        [CustomPropertyGrid.DisplayName("*Faktor_Meldetext")]
        public float Faktor
        {
            get { return pr_Faktor; }
            set
            {
                pr_Faktor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [CustomPropertyGrid.DisplayName("*3DRahmen")]
        [customDescription("*3DRahmen_desc")]
        [PropertyOrder(15)]
        public bool Mode3D
        {
            get { return pr_Mode3D; }
            set
            {
                pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Replaces the whole list reference. OnPaint, GetHTML and setViewSettings index it from 0
        /// to 5, so callers must supply six colours.
        /// </summary>
        [Browsable(false)]
        public List<System.Drawing.Color> Farbwahl
        {
            get { return pr_Farbwahl; }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// The blink mask exported to the script. Any non-zero value also puts the field on the
        /// page's blink list.
        /// </summary>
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

        /// <summary>
        /// One font per project language, backed by the inherited pr_Sprache. OnPaint uses index 0,
        /// and GetHTML picks one by the web remote language.
        /// </summary>
        [Browsable(false)]
        public List<System.Drawing.Font> Sprache
        {
            get { return pr_Sprache; }
            set
            {
                pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// When the value differs, the setter raises the change flag and also sets the inherited
        /// Changed flag. Assigning the same value does neither.
        /// </summary>
        [customCategory("*Verhalten")]
        [PropertyOrder(14)]
        [CustomPropertyGrid.DisplayName("*GWFactor")]
        [customDescription("*GWFactor_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        public bool GWFactor
        {
            get { return pr_gwFactor; }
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
        /// Exposed under the name TextNr through IndexerName. Valid indices are 0 to 2; any other
        /// index throws IndexOutOfRangeException from the array.
        /// </summary>
        [IndexerName("TextNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get { return pr_TextNR[index]; }
            set
            {
                pr_TextNR[index] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only stores the picture number. Addresses, colours and the field name keep their
        /// defaults, so the null checks in the address getters apply and Farbwahl must be assigned
        /// before painting or export.
        /// </summary>
        public Feld_MeldeText(int pic)
        {
            BildNr = pic;
        }

        /// <summary>
        /// Starts with Faktor 1 and five zero addresses. It then copies appearance from the
        /// project's default message-text template with existingField false, so Width, Height and
        /// rotation are taken from the template too.
        /// </summary>
        public Feld_MeldeText()
        {
            FeldName = string.Empty;
            Layer = 0;
            pr_Faktor = 1;

            pr_Adresse = new PVADR(0,0,0,0,0);
            pr_MinWertAdresse = new PVADR(0,0,0,0,0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0,0);
            pr_MinGWAdresse = new PVADR(0, 0, 0, 0,0);
            pr_MaxGWAdresse = new PVADR(0, 0, 0, 0,0);
            setViewSettings(GlobalFile.fieldDefaults[(int)UserSettings.NewFieldDefault.MeldeText], false);
        }

        /// <summary>
        /// Converts a legacy field record. Addresses are assigned through their validating setters,
        /// while transparency and the colour list are written to backing fields directly. Most
        /// other assignments go through setters that raise the change flag.
        /// </summary>
        public Feld_MeldeText(cOldFeldDaten f)
        {
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Two byte-sized text parameters combine as high and low parts. For example, parameter
            // 5 = 1 and parameter 4 = 44 give 1 × 256 + 44 = 300.
            InfoText = f.get_TextPara(5) * 256 + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0 to 15 fall back to 0.
            if (f.Layer >= 0 && f.Layer <= 15)
            {
                Layer = f.Layer;
            }
            else
            {
                Layer = 0;
            }
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = true;
            // The zero addresses exist before the setters below run, so each setter's carry-over
            // finds a non-null previous address and copies its array index 0.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinGWAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxGWAdresse = new PVADR(0, 0, 0, 0, 0);
            // Assigned through the property setters, so each address is validated. An address that
            // fails validation keeps the zero address set above.
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);

            Offset = f.Offset;
            // Val reads the leading number of the legacy formula text. For example, "2.5" gives
            // 2.5, and text with no leading number gives 0.
            Faktor = (float)Microsoft.VisualBasic.Conversion.Val(f.Formel);
            // The legacy Nachkomma value is taken as the alignment code.
            Ausrichtung = f.Nachkomma;
            MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
            MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
            MinGWAdresse = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, f.MinGrenz4, 0);
            MaxGWAdresse = new PVADR((int)f.MaxGrenz1, (int)f.MaxGrenz2, (int)f.MaxGrenz3, f.MaxGrenz4, 0);

            //Offset Array
            Adresse.ArrayIndex = f.ArrayItem;
            // These assignments must follow the setters, because the setters overwrite the index
            // with the old address's value. The getters return the stored object, so the index
            // lands on it.
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
            MinGWAdresse.ArrayIndex = f.MinGrenz_ArrayIndex;
            MaxGWAdresse.ArrayIndex = f.MaxGrenz_ArrayIndex;

            // Any non-zero legacy value enables the 3D border.
            Mode3D = f.D3Darst != 0;

            // Each legacy colour is rebuilt opaque with its first and third bytes exchanged. For
            // example, a stored 0x0000FF reads as R0 G0 B255 and becomes A255 R255 G0 B0.
            pr_Farbwahl = new List<Color>();
            for (int i = 0; i <= 5; i++)
            {
                var col = Color.FromArgb((int)f[i]);
                pr_Farbwahl.Add(Color.FromArgb(255, col.B, col.G, col.R));
            }

            // BackColor follows colour 0, which matches OnPaint's non-transparent, no-effect case.
            BackColor = Farbwahl[0];

            //Sprache
            for (int i = 0; i <= 2; i++)
            {
                // Three fonts are read from the legacy record, one per index 0 to 2.
                pr_Sprache.Add(f.getFont(i));
            }

            // Projects with more than three languages get a 10-point generic sans-serif font for
            // each extra language. For example, with 5 languages the loop runs for i = 0 and 1,
            // giving five fonts in total.
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 4; i++)
                {
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
                }
            }

            // Text vote 6 holds the GWFactor flag, while votes 0 to 2 fill the text numbers below.
            GWFactor = f.get_TextVote(6) != 0;

            // The legacy byte becomes the blink bit mask.
            Blinken = f.FüNull;

            for (int i = 0; i <= pr_TextNR.Length - 1; i++)
            {
                this[i] = f.get_TextVote(i);
            }

            // Bit 6 of text parameter 0 marks a transparent background. It is written to the field
            // directly, so no change flag is raised for it.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {

                pr_transparent = true;

            }

            // Text parameter 3 supplies the rotation code.
            Winkel = f.get_TextPara(3);
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            // This runs last, after the ArrayItem index was put on the main address, so whatever
            // SetArrayGrenzen stores for Offset_Array is what remains.
            Hauptadresse_ArrayIndex = f.Offset_Array;
        }

        /// <summary>
        /// Draws the editor preview in order: background, then the localized field-type name from
        /// ToString as the text (rotated and aligned), then the optional 3D border.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            if (pr_transparent == true)
            {
                BackColor = Color.Transparent;
            }
            else
            {
                if (Effect == FieldEffect.None)
                {
                    BackColor = Farbwahl[0];
                }
                else
                {
                    // With an effect set, DrawEffect paints the background from colours 0 and 3,
                    // and BackColor is left as it was.
                    Graphics effectGraphics = pe.Graphics;
                    DrawEffect(ref effectGraphics, Effect, Width, Height, Farbwahl[0], Farbwahl[3]);
                }
            }
            // The text always uses the normal foreground, colour 3; the limit colours are used
            // only in the exported script.
            ForeColor = Farbwahl[3];
            Font font = pr_Sprache[0];
            // A null font at index 0 falls back to a 10-point generic sans-serif font for this
            // paint only.
            if (font == null)
            {
                font = new Font(FontFamily.GenericSansSerif, 10);
            }

            //Winkel
            int posX = 0;
            // Each case measures the text, computes a vertical centre across the text direction
            // and an x start along it, then draws. Cases 1 and 3 turn the text sideways, so the
            // text runs along Height and is centred across Width.
            switch (pr_winkel)
            {
                // Covers rotation 0 and any unknown code. For example, with Width 100, Height 20
                // and text 60 × 14, centreY is 3, and posX is 2 for left, 20 for centre and 38 for
                // right.
                default:
                    SizeF textSize = pe.Graphics.MeasureString(ToString(), font);
                    int centerY = (int)Math.Round((Height - textSize.Height) / 2);
                    switch (Ausrichtung)
                    {
                        //0=l 1=center 2=r
                        case (0):	//l
                            posX = 2;
                            break;
                        case (1):	//center
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)System.Math.Round((Width - textSize.Width) / 2);
                            break;
                        case (2):	//r
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)Math.Round(Width - textSize.Width - 2.0);
                            break;
                    }

                    pe.Graphics.DrawString(ToString(), font, new SolidBrush(ForeColor), posX, (float)centerY);
                    break;
                // 270°: the origin moves to the bottom-left corner and rotates, so the text reads
                // bottom to top. For example, with Width 40, Height 120 and text 60 × 14, centreY
                // is (40 − 14)/2 = 13 and the centred posX is (120 − 60)/2 = 30.
                case (1):
                    //270°
                    textSize = pe.Graphics.MeasureString(ToString(), font);
                    centerY = (int)Math.Round((Width - textSize.Height) / 2);
                    switch ((short)Ausrichtung)
                    {
                        //0=l 1=center 2=r
                        case (0):	//l
                            posX = 2;
                            break;
                        case (1):	//center
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)System.Math.Round((Height - textSize.Width) / 2);
                            break;
                        case (2):	//r
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)Math.Round(Height - textSize.Width - 2.0);
                            break;
                    }

                    System.Drawing.Graphics tGraphics2 = pe.Graphics;
                    tGraphics2.TranslateTransform(0, Height);
                    tGraphics2.RotateTransform(270);

                    tGraphics2.DrawString(ToString(), font, new SolidBrush(ForeColor), posX, (float)centerY);
                    // ResetTransform restores the identity transform, so the border below is drawn
                    // in plain control coordinates.
                    tGraphics2.ResetTransform();
                    tGraphics2 = null;
                    break;
                // 180°: the origin moves to the bottom-right corner and the text is drawn upside
                // down. The axes keep their lengths, so Width and Height are used as in the
                // default case.
                case (2):
                    //180°
                    textSize = pe.Graphics.MeasureString(ToString(), font);
                    centerY = (int)Math.Round((Height - textSize.Height) / 2);
                    switch ((short)Ausrichtung)
                    {
                        //0=l 1=center 2=r
                        case (0):	//l
                            posX = 2;
                            break;
                        case (1):	//center
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)System.Math.Round((Width - textSize.Width) / 2);
                            break;
                        case (2):	//r
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)Math.Round(Width - textSize.Width - 2.0);
                            break;
                    }


                    System.Drawing.Graphics tGraphics = pe.Graphics;
                    tGraphics.TranslateTransform(Width, Height);
                    tGraphics.RotateTransform(180);

                    tGraphics.DrawString(ToString(), font, new SolidBrush(ForeColor), posX, (float)centerY);
                    tGraphics.ResetTransform();
                    tGraphics = null;
                    break;
                // 90°: the origin moves to the top-right corner and the text reads top to bottom,
                // measured along Height as in case 1.
                case (3):
                    //90°

                    textSize = pe.Graphics.MeasureString(ToString(), font);
                    centerY = (int)Math.Round((Width - textSize.Height) / 2);
                    switch ((short)Ausrichtung)
                    {
                        //0=l 1=center 2=r
                        case (0):	//l
                            posX = 2;
                            break;
                        case (1):	//center
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)System.Math.Round((Height - textSize.Width) / 2);
                            break;
                        case (2):	//r
                            textSize = pe.Graphics.MeasureString(ToString(), font);
                            posX = (int)Math.Round(Height - textSize.Width - 2.0);
                            break;
                    }

                    System.Drawing.Graphics tGraphics1 = pe.Graphics;
                    pe.Graphics.TranslateTransform(Width, 0);
                    pe.Graphics.RotateTransform(90);
                    tGraphics1.DrawString(ToString(), font, new SolidBrush(ForeColor), posX, (float)centerY);
                    // Both transform calls above act on the same Graphics object, so this reset
                    // clears them before the border is drawn.
                    tGraphics1.ResetTransform();
                    tGraphics1 = null;
                    break;
            }

            //3DRahmen
            if (pr_Mode3D == true)
            {
                // Square corners, or a RoundCorners value that RoundingInvalid rejects, get two
                // one-pixel lines per edge: darker on the left and top, lighter on the right and
                // bottom. Otherwise DrawBorder_3D draws a rounded version with 3- and 2-pixel
                // pens.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    Pen penRR = new Pen(GlobalFile.BorderColorDark, 1);
                    Pen penRW = new Pen(GlobalFile.BorderColorLight, 1);
                    Pen penRRR = new Pen(GlobalFile.BorderColorDarkDark, 1);
                    Pen penRWW = new Pen(GlobalFile.BorderColorLightLight, 1);

                    //links
                    pe.Graphics.DrawLine(penRR, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(penRRR, 1, 0, 1, Height - 1);

                    //oben
                    pe.Graphics.DrawLine(penRR, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(penRRR, 1, 1, Width, 1);

                    //Rechts
                    pe.Graphics.DrawLine(penRW, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(penRWW, Width - 1, 0, Width - 1, Height);

                    //unten
                    pe.Graphics.DrawLine(penRW, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(penRWW, 0, Height - 1, Width, Height - 1);
                    // Each paint creates four new pens, so they are disposed here once drawing is
                    // done.
                    penRR.Dispose();
                    penRW.Dispose();
                    penRRR.Dispose();
                    penRWW.Dispose();
                }
                else
                {
                    Pen penRR = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen penRW = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen penRRR = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen penRWW = new Pen(GlobalFile.BorderColorLightLight, 2);
                    DrawBorder_3D(pe.Graphics, RoundCorners, penRR, penRW, penRRR, penRWW, Width, Height);
                    penRR.Dispose();
                    penRW.Dispose();
                    penRRR.Dispose();
                    penRWW.Dispose();
                }
            }
            // Called last, so the base class's painting comes after this field's own drawing.
            base.OnPaint(pe);
        }

        /// <summary>
        /// Returns the localized field-type name, which OnPaint also uses as the preview text.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_meldetext");
        }

        /// <summary>
        /// Builds the JavaScript constructor meldetext shared by message-text fields, one instance
        /// per canvas. GetHTML sets each instance's public properties, and initPV registers its
        /// addresses. UpdatePV stores incoming values and requests the message text, setNText
        /// stores that text, and draw renders it. An exception is swallowed and whatever text was
        /// built so far is returned.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                sb.AppendLine("var meldetext = function(canvas){");
                sb.AppendLine();

                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();

                // Address objects start as null. GetHTML assigns only those with a bit count above
                // 0, and every use below checks both null and bitanzahl.
                sb.AppendLine("   this.pvAdr = null;");
                sb.AppendLine("   this.minAdr = null;");
                sb.AppendLine("   this.maxAdr = null;");
                sb.AppendLine("   this.minGWAdr = null;");
                sb.AppendLine("   this.maxGWAdr = null;");
                sb.AppendLine("   this.offset = 0;");
                sb.AppendLine("   this.faktor = 1;");
                sb.AppendLine("   this.ausrichtung = 0;");
                sb.AppendLine("   this.winkel = 0;");
                // Flags are kept as the strings 'true' and 'false', matching the lowercased C#
                // bool text that GetHTML writes.
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.effekt = 'none';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.bg_normal = 0;");
                sb.AppendLine("   this.bg_minGW = 0;");
                sb.AppendLine("   this.bg_maxGW = 0;");
                sb.AppendLine("   this.fg_normal = 0;");
                sb.AppendLine("   this.fg_minGW = 0;");
                sb.AppendLine("   this.fg_maxGW = 0;");
                sb.AppendLine("   this.blinken = 0;");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.language = 1;");
                sb.AppendLine("   this.fieldIndex = 0;");

                // Holds the message text last stored by setNText; it starts empty.
                sb.AppendLine("   this.txt = '';");
                sb.AppendLine("   this.mouseDown = 'false';");
                sb.AppendLine("   this.statusAdr = null;");
                sb.AppendLine();

                //constructor
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");
                sb.AppendLine();

                //draw()
                sb.AppendLine("   this.draw = function(){");
                // Each draw first clears the whole canvas, so a hidden field shows nothing.
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sb.AppendLine();

                // Status value bit 4 hides the field: draw returns with the canvas still cleared.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");

                sb.AppendLine("       var val = 0;");
                sb.AppendLine("       var minVal = 0;");
                sb.AppendLine("       var maxVal = 0;");
                sb.AppendLine("       var bgColor = this.bg_normal;");
                sb.AppendLine("       var fgColor = this.fg_normal;");
                sb.AppendLine();
                // Scaled value is raw × faktor + offset; for example, raw 7, faktor 0.5 and offset
                // 1 give 4.5. Without a main address the value is 0.
                sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
                sb.AppendLine("           val = this.pvAdr.wert * this.faktor + this.offset;");
                sb.AppendLine("       else");
                sb.AppendLine("           val = 0;");
                sb.AppendLine();
                // Clamps into the min and max values when those addresses are set. For example,
                // with min 0 and max 100, a scaled 130 is drawn as 100.
                sb.AppendLine("       if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                sb.AppendLine("           minVal = this.minAdr.wert;");
                sb.AppendLine("           if (val < minVal)");
                sb.AppendLine("               val = minVal;");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine("       if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                sb.AppendLine("           maxVal = this.maxAdr.wert;");
                sb.AppendLine("           if (val > maxVal)");
                sb.AppendLine("               val = maxVal;");
                sb.AppendLine("       }");
                sb.AppendLine();


                // The limits compare against the clamped value. Below the lower limit the colour
                // pair 1/4 is picked, above the upper limit the pair 2/5. The upper test runs
                // second and wins if both hold.
                sb.AppendLine("       if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0){");
                sb.AppendLine("           var minGW = this.minGWAdr.wert;");
                sb.AppendLine("           if (minGW > val){");
                sb.AppendLine("               bgColor = this.bg_minGW;");
                sb.AppendLine("               fgColor = this.fg_minGW;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("       if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0){");
                sb.AppendLine("           var maxGW = this.maxGWAdr.wert;");
                sb.AppendLine("           if (maxGW < val){");
                sb.AppendLine("               bgColor = this.bg_maxGW;");
                sb.AppendLine("               fgColor = this.fg_maxGW;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();
                // During the blink phase the background and text colours swap places.
                sb.AppendLine("       if (this.blinkState == 'true'){");
                sb.AppendLine("           var tmp = bgColor;");
                sb.AppendLine("           bgColor = fgColor;");
                sb.AppendLine("           fgColor = tmp;");
                sb.AppendLine("       }");
                sb.AppendLine();

                // When not transparent, the background is a plain fill or, with an effect,
                // drawEffect using both chosen colours.
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           if (this.effekt == 'none'){");
                sb.AppendLine("               context.fillStyle = bgColor;");
                sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, bgColor, fgColor);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();
                // A middle baseline means drawing at h/2 centres the text vertically.
                sb.AppendLine("       context.fillStyle = fgColor;");
                sb.AppendLine("       context.font = this.font;");
                sb.AppendLine("       context.textBaseline = 'middle';");
                sb.AppendLine();

                // w is the length along the text direction and h the length across it; rotations 1
                // and 3 swap them.
                sb.AppendLine("       var w = canv.width;");
                sb.AppendLine("       var h = canv.height;");
                sb.AppendLine();

                // Each rotation turns about the canvas centre, then shifts back by half of the
                // swapped size, so the origin becomes the top-left of the rotated box. Case 1
                // turns −90°, matching the editor's 270°, and case 3 turns +90°.
                sb.AppendLine("       switch (this.winkel){");
                sb.AppendLine("               case 1:");
                sb.AppendLine("                       context.save();");
                sb.AppendLine("                       context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                       context.rotate(-0.5 * Math.PI);");
                sb.AppendLine("                       w = canv.height;");
                sb.AppendLine("                       h = canv.width;");
                sb.AppendLine("                       context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("               case 2:");
                sb.AppendLine("                       context.save();");
                sb.AppendLine("                       context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                       context.rotate(-Math.PI);");
                sb.AppendLine("                       context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("               case 3:");
                sb.AppendLine("                       context.save();");
                sb.AppendLine("                       context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                       context.rotate(0.5 * Math.PI);");
                sb.AppendLine("                       w = canv.height;");
                sb.AppendLine("                       h = canv.width;");
                sb.AppendLine("                       context.translate(-w / 2, -h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("       }");
                sb.AppendLine();
                // Alignment uses canvas textAlign; the left and right cases keep the same 2-pixel
                // margin that OnPaint uses.
                sb.AppendLine("       switch (this.ausrichtung){");
                sb.AppendLine("               case 1:");
                sb.AppendLine("                       context.textAlign = 'center';");
                sb.AppendLine("                       context.fillText(this.txt , w / 2, h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("               case 2:");
                sb.AppendLine("                       context.textAlign = 'right';");
                sb.AppendLine("                       context.fillText(this.txt , w - 2, h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("               default:");
                sb.AppendLine("                       context.textAlign = 'left';");
                sb.AppendLine("                       context.fillText(this.txt , 2, h / 2);");
                sb.AppendLine("                       break;");
                sb.AppendLine("       }");
                sb.AppendLine();

                // This restore pairs with the save made in rotation cases 1 to 3.
                sb.AppendLine("       if (this.winkel > 0)");
                sb.AppendLine("               context.restore();");
                sb.AppendLine();

                // The border is drawn over the full, unrotated canvas; the first drawBorder
                // argument depends on eingabefeld and mouseDown.
                sb.AppendLine("       if (this.border3D == 'true')");
                sb.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
                sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                sb.AppendLine("           else");
                sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");


                // Status bits 8 or 16 lay a semi-transparent black layer over the whole field
                // after everything else is drawn.
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");

                sb.AppendLine("   }");
                sb.AppendLine();

                //refresh
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       this.draw();");
                sb.AppendLine("   }");
                sb.AppendLine();

                //initPV()
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           var anzeige = 'FPmitVZ';");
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
                sb.AppendLine("           if (pvString != null && pvString.length > 0){");
                sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                //updatePV
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString())){");
                sb.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("                   if (ws != null)");
                sb.AppendLine("                       ws.send(Ex('GETNTEXT$' + this.fieldIndex + '$' + this.language + '$' + (this.pvAdr.wert * this.faktor + this.offset), yy));");
                sb.AppendLine("               }else if ((this.minAdr != null) && (split[0] == this.minAdr.toString())){");
                sb.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               }else if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString())){");
                sb.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               }else if ((this.minGWAdr != null) && (split[0] == this.minGWAdr.toString())){");
                sb.AppendLine("                   this.minGWAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               }else if ((this.maxGWAdr != null) && (split[0] == this.maxGWAdr.toString())){");
                sb.AppendLine("                   this.maxGWAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               }else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString())){");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                //setNText()
                sb.AppendLine("   this.setNText = function(txt){");
                sb.AppendLine("       this.txt = txt;");
                sb.AppendLine("   }");
                sb.AppendLine();

                // setPV does nothing for this widget.
                sb.AppendLine("   this.setPV = function(val){}");
                sb.AppendLine();

                //blink()
                sb.AppendLine("   this.blink = function(){");
                sb.AppendLine("       var anzeigeIndex = 0;");
                sb.AppendLine("       var value = 0;");
                sb.AppendLine("       var minGW = 0;");
                sb.AppendLine("       var maxGW = 0;");
                sb.AppendLine();
                sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
                sb.AppendLine("           value = this.pvAdr.wert * this.faktor + this.offset;");
                sb.AppendLine();
                sb.AppendLine("       if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0){");
                sb.AppendLine("           minGW = this.minGWAdr.wert;");
                sb.AppendLine("           if (value < minGW)");
                sb.AppendLine("               anzeigeIndex = 1;");
                sb.AppendLine("       }");
                sb.AppendLine();
                sb.AppendLine("       if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0){");
                sb.AppendLine("           maxGW = this.maxGWAdr.wert;");
                sb.AppendLine("           if (value > maxGW)");
                sb.AppendLine("               anzeigeIndex = 2;");
                sb.AppendLine("       }");
                sb.AppendLine();
                // Math.pow(2, index) gives the mask 1, 2 or 4 for the three states.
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
                sb.AppendLine("};");
            }
            catch (Exception)
            {
            }
            return sb.ToString();
        }

        /// <summary>
        /// Emits a div holding a canvas of the field's size and creates a meldetext instance at
        /// fieldList[fieldIndex]. It copies settings and configured addresses into that instance
        /// and ends with a first refresh. xOffset and yOffset shift the div position, and the
        /// Offset_* arguments are built into addresses that use picture offsets. Any exception
        /// yields an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex =0)
        {
            StringBuilder sb = null;
            string fontstyle = null;
            try
            {
                sb = new StringBuilder();
                fontstyle = string.Empty;

                // The web language is 1-based and is clamped into the font list. For example,
                // language 3 with two fonts uses index 1, and language 0 uses index 0. An empty
                // list still gives index 0, and the resulting exception makes the method return an
                // empty string.
                var font = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
                if (font.Bold)
                {
                    fontstyle += "Bold ";
                }

                if (font.Italic)
                {
                    fontstyle += "Italic ";
                }

                // Builds a CSS font shorthand: bold Arial at 12.4 pt gives 'Bold 12pt Arial'.
                // Math.Round rounds halves to even, so 12.5 also gives 12.
                fontstyle += (Math.Round(font.Size)).ToString() + "pt ";
                fontstyle += font.Name;
                font = null;

                // The div is placed at the field position plus the caller's offsets, and the
                // canvas below takes the field's Width and Height.
                sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, false));
                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + Width + ";");
                sb.AppendLine("           canvas.height = " + Height + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new meldetext(canvas);");
                // C# bools are lowercased to 'true' or 'false' to match the script's string
                // comparisons. Effect is lowercased too, so FieldEffect.None becomes the 'none'
                // that draw checks for.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].ausrichtung = " + pr_Ausrichtung + ";");
                // A decimal comma from the current culture becomes a point so the number is valid
                // JavaScript, and a zero Faktor is exported as 1.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].faktor = " + ((pr_Faktor != 0) ? pr_Faktor.ToString().Replace(",", ".") : "1") + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].offset = " + pr_Offset.ToString().Replace(",", ".") + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + fontstyle + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_winkel + ";");
                // ColorTranslator.ToHtml gives '#RRGGBB' or a known colour name, and both are
                // valid canvas colours.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_normal = '" + ColorTranslator.ToHtml(pr_Farbwahl[0]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_minGW = '" + ColorTranslator.ToHtml(pr_Farbwahl[1]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_maxGW = '" + ColorTranslator.ToHtml(pr_Farbwahl[2]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_normal = '" + ColorTranslator.ToHtml(pr_Farbwahl[3]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_minGW = '" + ColorTranslator.ToHtml(pr_Farbwahl[4]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_maxGW = '" + ColorTranslator.ToHtml(pr_Farbwahl[5]) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].blinken = " + pr_Blinken + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].language = " + GlobalFile.glbProject.webRemoteSettings.language.ToString() + ";");

                // Any non-zero blink mask adds this field index to the page's blink list and
                // increments its count.
                if (pr_Blinken != 0)
                {
                    sb.AppendLine("           blinkFieldList[blinkFieldCount] = " + fieldIndex.ToString() + ";");
                    sb.AppendLine("           blinkFieldCount += 1;");
                }

                // Only addresses with a bit count above 0 are exported. With BildOffset_Verwenden
                // set, the picture offsets are built into the address string here, and both offset
                // flags are passed on to the script object.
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

                if (MinWertAdresse != null && MinWertAdresse.BitAnzahl > 0)
                {
                    if (MinWertAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = '" + MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureArrayOffset = '" + MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (MaxWertAdresse != null && MaxWertAdresse.BitAnzahl > 0)
                {
                    if (MaxWertAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = '" + MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureArrayOffset = '" + MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (MinGWAdresse != null && MinGWAdresse.BitAnzahl > 0)
                {
                    if (MinGWAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr = new PVAdr(" + MinGWAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr = new PVAdr(" + MinGWAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr.usePictureOffset = '" + MinGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minGWAdr.usePictureArrayOffset = '" + MinGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                if (MaxGWAdresse != null && MaxGWAdresse.BitAnzahl > 0)
                {
                    if (MaxGWAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr = new PVAdr(" + MaxGWAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr = new PVAdr(" + MaxGWAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr.usePictureOffset = '" + MaxGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxGWAdr.usePictureArrayOffset = '" + MaxGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // StatusAdresse is inherited; its bits drive the hide and dimming checks in draw.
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

                // The first draw runs with the initial empty text, before any value arrives.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");
            }
            catch (Exception)
            {
                // Any failure while building, including a colour list shorter than six or a
                // missing font, yields an empty string for this field.
                return string.Empty;
            }
            finally
            {
                fontstyle = null;
            }
            if (sb != null)
            {
                return sb.ToString();
            }

            return string.Empty;
        }

        /// <summary>
        /// Copies appearance from a template of the same type and ignores any other type. With
        /// existingField false it also copies size and rotation; with true it keeps them. Values go
        /// into backing fields directly, so no change flag is raised, and exceptions are logged
        /// instead of thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_MeldeText)
                {
                    var template = (Feld_MeldeText)tmp;
                    if (!existingField)
                    {
                        Width = template.Width;
                        Height = template.Height;
                        pr_winkel = template.Winkel;
                    }
                    pr_Ausrichtung = template.Ausrichtung;
                    pr_Mode3D = template.Mode3D;
                    pr_transparent = template.Transparent;
                    RoundCorners = template.RoundCorners;
                    Effect = template.Effect;

                    // Builds a new list from the template's first six colours, so later edits to
                    // this field's list do not reach the template.
                    pr_Farbwahl = new List<Color>();
                    for (int i = 0; i <= 5; i++)
                    {
                        pr_Farbwahl.Add(template.Farbwahl[i]);
                    }

                    BackColor = Farbwahl[0];

                    //Sprache
                    pr_Sprache = new List<Font>();
                    // The list is new, but the Font objects in it are shared with the template.
                    for (int i = 0; i <= template.Sprache.Count - 1; i++)
                    {
                        pr_Sprache.Add(template.Sprache[i]);
                    }

                    // Pads the font list up to the project's language count. A language with a
                    // non-empty RemoteZusatz entry gets a font built from it, and the rest get
                    // 10-point sans serif. For example, a template with 2 fonts and 4 languages
                    // adds fonts for i = 2 and 3.
                    if (GlobalFile.glbProject.LanguageCount > (template.Sprache.Count))
                    {
                        for (int i = template.Sprache.Count; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != string.Empty)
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
                // Clears only the local parameter; the caller's reference is unaffected.
                tmp = null;
            }
            catch (Exception eo)
            {
                GlobalFile.WriteToErrorLog(eo.ToString());
            }
        }
    }

}
