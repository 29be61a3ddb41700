/*
 * Describes a date display field, drawn in the designer through WinForms painting and exported to
 * a browser page as JavaScript for a canvas. Its state is a main address plus optional minimum and
 * maximum addresses, colours, font, rotation, 3D frame, input flag and password level, all edited
 * through the property grid; each setter records the change through GlobalFile.SetChangeFlag.
 * OnPaint draws a fixed "00.00" preview with that state. GetHTMLDefinition emits the shared
 * JavaScript constructor "datumsfeld" once, and GetHTML emits one instance per field that sets the
 * same state as strings and numbers. The constructors build a field from nothing, from a template
 * or from a cOldFeldDaten record, and setViewSettings copies look-related settings from another
 * Feld_Datum.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;
using System.Drawing.Design;

namespace ValvoTra
{
    /// <summary>
    /// A field type derived from Feld; the font list pr_Sprache, the indexer this[...],
    /// pr_Autosize, RoundCorners, Effect and StatusAdresse used below come from the base class.
    /// </summary>
    public class Feld_Datum : Feld
    {
        /// <summary>
        /// Main process address whose value the field shows; replaced only through the Adresse
        /// setter, which checks it against the main-address restrictions.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Optional lower bound address; in the browser script its value clamps the shown value and
        /// the number pad's minimum when its bit count is above zero.
        /// </summary>
        private PVADR pr_MinWertAdresse;
        /// <summary>
        /// Optional upper bound address, used the same way as the minimum address but for the
        /// maximum.
        /// </summary>
        private PVADR pr_MaxWertAdresse;
        /// <summary>
        /// When true the field accepts input: OnPaint swaps the frame pens, and GetHTML attaches
        /// mouse and touch handlers if the project allows web input.
        /// </summary>
        private bool pr_Eingabefeld;
        /// <summary>
        /// Permission level passed to the browser as berechtigung; zero there opens the number pad
        /// at once, any other value first sends an authorization request.
        /// </summary>
        private int pr_Passwort;
        private bool pr_Mode3D;
        /// <summary>
        /// Hot key text shown through ShortCutConverter; the parameterless constructor starts it as
        /// "ohne".
        /// </summary>
        private string pr_Funktionstaste;
        private bool pr_transparent;
        private CustomColor pr_backcolor;
        private CustomColor pr_forecolor;
        /// <summary>
        /// Rotation selector: 1, 2 and 3 pick the rotated drawing cases in OnPaint and in the
        /// script, while 0 or any other value draws unrotated text.
        /// </summary>
        private int pr_winkel;

        #region Properties

        #region Darstellung

        /// <summary>
        /// Hidden from the property grid; reads and writes the inherited pr_Autosize directly and,
        /// unlike the other setters, records no change.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }

        /// <summary>
        /// Stored as an integer and shown through RotationConverter; the value selects the switch
        /// case in OnPaint and is written unchanged into the script's winkel.
        /// </summary>
        [DisplayName("*Rotation")]
        [customCategory("*Darstellung")]
        [PropertyOrder(16)]
        [TypeConverter(typeof(RotationConverter))]
        [customDescription("*Rotation_desc")]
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
        /// Exposes only entry 0 of the inherited font list; GetHTML may choose another entry by the
        /// web language setting.
        /// </summary>
        [customDescription("*Font_desc")]
        [DisplayName("*Font")]
        [PropertyOrder(13)]
        [customCategory("*Darstellung")]
        public Font Sprache
        {
            get { return pr_Sprache[0]; }
            set
            {
                pr_Sprache[0] = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// A CustomColor rather than a Color; painting and export convert it with ToColor(true).
        /// </summary>
        [PropertyOrder(15)]
        [customDescription("*BackColor_desc")]
        [DisplayName("*BackColor")]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(CustomColorConverter))]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        public CustomColor Back_Color
        {
            get { return pr_backcolor; }
            set
            {
                pr_backcolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [PropertyOrder(14)]
        [customDescription("*ForeColor_desc")]
        [DisplayName("*ForeColor")]
        [customCategory("*Darstellung")]
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(CustomColorConverter))]
        public CustomColor Fore_Color
        {
            get { return pr_forecolor; }
            set
            {
                pr_forecolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// When true, OnPaint sets BackColor to Color.Transparent and skips both the fill and the
        /// effect drawing.
        /// </summary>
        [DisplayName("*BackgrndTransparent")]
        [PropertyOrder(99)]
        [customCategory("*Darstellung")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*BackgrndTransparent_desc")]
        public bool Transparent
        {
            get { return pr_transparent; }
            set
            {
                // The change flag is raised only when the value really differs, so setting the
                // same value again leaves the project unchanged.
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        #endregion

        #region AdressInfo

        /// <summary>
        /// The main address is the one whose value is shown and written back from the browser.
        /// </summary>
        [DisplayName("*Adresse")]
        [PropertyOrder(1)]
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(PVConverter))]
        [customDescription("*Adresse_desc")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                // A value that fails the check for a main address is ignored without a message, so
                // the old address stays.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    // The array index of the old address is copied onto the new one, so choosing
                    // another address in the grid keeps the array item already set.
                    if (pr_Adresse != null)
                    {
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Read-only name text of the main address for the grid; a null address gives an empty
        /// string.
        /// </summary>
        [customCategory("*AdressInfo")]
        [DisplayName("*GlbName")]
        [PropertyOrder(2)]
        [customDescription("*AdressInfo_desc")]
        [TypeConverter(typeof(PVNameConverter))]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfo
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.getInfo;
                else return String.Empty;
            }
        }

        [DisplayName("*Bild_Offset_verwenden")]
        [customCategory("*AdressInfo")]
        [PropertyOrder(3)]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            // The flag lives in slot 0 of the inherited indexer; slots 1 and 2 hold the same flag
            // for the minimum and maximum addresses.
            get { return this[0]; }
            set
            {
                this[0] = value;
                GlobalFile.SetChangeFlag(true);
                // The same flag is also written onto the address itself, because GetHTML reads
                // BildOffset_Verwenden from the address to decide whether picture offsets go into
                // the web string.
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(4)]
        [DisplayName("*ArrayItem")]
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(ArrayIndex_Converter))]
        [customDescription("*ArrayItem_desc")]
        public int Hauptadresse_ArrayIndex
        {
            // Gives 0 when there is no main address, so the grid always shows a number.
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndex;
                else return 0;
            }
            set
            {
                // Both the field and the value are passed by reference to SetArrayGrenzen, which
                // applies the array item to pr_Adresse.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }

        [PropertyOrder(5)]
        [DisplayName("*Array_Offset_verwenden")]
        [customCategory("*AdressInfo")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                else return false;
            }
            set
            {
                // With no main address the value is dropped and no change is recorded.
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        [PropertyOrder(4)]
        [DisplayName("*GlbName")]
        [customCategory("*AdressInfoMin")]
        [TypeConverter(typeof(PVNameConverter))]
        [customDescription("*AdressInfoMin_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfoMin
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.getInfo;
                else return String.Empty;
            }
        }

        [PropertyOrder(3)]
        [DisplayName("*Adresse")]
        [customCategory("*AdressInfoMin")]
        [customDescription("*MinAdresse_desc")]
        public PVADR MinWertAdresse
        {
            get { return pr_MinWertAdresse; }
            set
            {
                // Minimum and maximum addresses are checked as secondary addresses
                // (AdressTyp.Nebenadresse), which may follow rules other than those of the main
                // address.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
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

        [PropertyOrder(5)]
        [DisplayName("*Bild_Offset_verwenden")]
        [customCategory("*AdressInfoMin")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            // Slot 1 of the inherited indexer holds the picture offset flag for the minimum
            // address.
            get { return this[1]; }
            set
            {
                this[1] = value;
                GlobalFile.SetChangeFlag(true);
                pr_MinWertAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(6)]
        [DisplayName("*ArrayItem")]
        [customCategory("*AdressInfoMin")]
        [customDescription("*ArrayItem_desc")]
        public int MinWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.ArrayIndex;
                else return 0;
            }
            set
            {
                // Routed through SetArrayGrenzen with the minimum address field, in the same way
                // as the main address.
                SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
            }
        }

        [PropertyOrder(7)]
        [DisplayName("*Array_Offset_verwenden")]
        [customCategory("*AdressInfoMin")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
                else return false;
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

        [PropertyOrder(6)]
        [DisplayName("*GlbName")]
        [customCategory("*AdressInfoMax")]
        [TypeConverter(typeof(PVNameConverter))]
        [customDescription("*AdressInfoMax_desc")]
        [Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfoMax
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.getInfo;
                else return String.Empty;
            }
        }

        [PropertyOrder(5)]
        [DisplayName("*Adresse")]
        [customCategory("*AdressInfoMax")]
        [customDescription("*MaxAdresse_desc")]
        public PVADR MaxWertAdresse
        {
            get { return pr_MaxWertAdresse; }
            set
            {
                // Checked as a secondary address; the old array index carries over as it does for
                // the other two addresses.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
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

        [PropertyOrder(7)]
        [DisplayName("*Bild_Offset_verwenden")]
        [customCategory("*AdressInfoMax")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Bild_Offset_verwenden_desc")]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            // Slot 2 of the inherited indexer holds the picture offset flag for the maximum
            // address.
            get { return this[2]; }
            set
            {
                this[2] = value;
                GlobalFile.SetChangeFlag(true);
                pr_MaxWertAdresse.BildOffset_Verwenden = value;
            }
        }

        [PropertyOrder(8)]
        [DisplayName("*ArrayItem")]
        [customCategory("*AdressInfoMax")]
        [customDescription("*ArrayItem_desc")]
        public int MaxWertAdresse_ArrayIndex
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.ArrayIndex;
                else return 0;
            }
            set
            {
                // Routed through SetArrayGrenzen with the maximum address field.
                SetArrayGrenzen(ref pr_MaxWertAdresse, ref value);
            }
        }

        [PropertyOrder(9)]
        [DisplayName("*Array_Offset_verwenden")]
        [customCategory("*AdressInfoMax")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Array_Offset_verwenden_desc")]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
                else return false;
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

        #region Verhalten

        [customCategory("*Verhalten")]
        [PropertyOrder(10)]
        [DisplayName("*Eingabefeld")]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*Eingabefeld_desc")]
        public bool Eingabefeld
        {
            get { return pr_Eingabefeld; }
            set
            {
                pr_Eingabefeld = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Shown through PasswortConverter; GetHTML writes it to the script only when the project's
        /// PasswortVerwaltung is non-zero.
        /// </summary>
        [PropertyOrder(11)]
        [DisplayName("*Passwort")]
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(PasswortConverter))]
        [customDescription("*Berechtigung_desc")]
        public int Passwort
        {
            get { return pr_Passwort; }
            set
            {
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Edited with ShortCutSelector and kept as text; this class only stores it.
        /// </summary>
        [PropertyOrder(16)]
        [DisplayName("*Funktionstaste")]
        [customCategory("*Verhalten")]
        [TypeConverter(typeof(ShortCutConverter))]
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
        [customDescription("*Funktionstaste_desc")]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set
            {
                pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        #endregion

        [customCategory("*Darstellung")]
        [DisplayName("*3DRahmen")]
        [PropertyOrder(12)]
        [TypeConverter(typeof(BooleanConverter))]
        [customDescription("*3DRahmen_desc")]
        public bool Mode3D
        {
            // Selects in OnPaint whether a 3D frame is drawn, and is exported to the script as
            // border3D.
            get { return pr_Mode3D; }
            set
            {
                pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// The background comes first, then the preview text, then the optional 3D frame, so the
        /// frame is drawn on top of the text.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            // Transparency wins over both the fill colour and the effect; the effect is drawn only
            // when the field is not transparent and Effect is not None.
            if (pr_transparent)
                BackColor = Color.Transparent;
            else if (Effect == FieldEffect.None)
                BackColor = pr_backcolor.ToColor(true);
            else
            {
                Graphics g = pe.Graphics;
                // DrawEffect receives the Graphics by reference together with the size and both
                // colours, and paints the effect background itself.
                DrawEffect(ref g, Effect, Width, Height, pr_backcolor.ToColor(true), pr_forecolor.ToColor(true));
            }

            // The designer shows a fixed placeholder in the same two-digits, dot, two-digits form
            // the browser script builds from the live value.
            string txt = "00.00";

            // Each case measures the text and centres it inside the field after moving and
            // rotating the drawing origin; the variable named height holds the x position and
            // width holds the y position.
            switch (pr_winkel)
            {
                // Covers 0 and any other value: x = (Width - text width) / 2, y = (Height - text
                // height) / 2; for a field 100 wide with text 40 wide, x = 30.
                default:
                    SizeF stringsize;
                    stringsize = pe.Graphics.MeasureString(txt, Sprache);
                    int height = (int)Math.Round((Width - stringsize.Width) / 2f);
                    stringsize = pe.Graphics.MeasureString(txt, Sprache);
                     int width = (int)Math.Round((Height - stringsize.Height) / 2f);
                    pe.Graphics.DrawString(txt, Sprache, new SolidBrush(pr_forecolor.ToColor(true)), height, width);

                    break;
                // After moving the origin to the lower left corner and turning by 270 degrees,
                // text runs upward, so the horizontal centring uses Height and the vertical
                // centring uses Width.
                case 1:
                    stringsize = pe.Graphics.MeasureString(txt, Sprache);
                    height = (int)Math.Round((Height - stringsize.Width) / 2f);
                    stringsize = pe.Graphics.MeasureString(txt, Sprache);
                    width = (int)Math.Round((Width - stringsize.Height) / 2f);

                    Graphics tmp = pe.Graphics;
                    // The translation must come before the rotation; otherwise the rotated text
                    // would fall outside the visible area.
                    tmp.TranslateTransform(0, Height);
                    tmp.RotateTransform(270);
                    tmp.DrawString(txt, Sprache, new SolidBrush(pr_forecolor.ToColor(true)), height, width);
                    // Resetting the transform returns the shared Graphics to plain coordinates, so
                    // the frame lines below are drawn unrotated.
                    tmp.ResetTransform();
                    tmp = null;
                    break;
                // With the origin at the lower right corner and a 180 degree turn the text is
                // upside down, and the axes keep their lengths, so the centring uses the same
                // formulas as the default case.
                case 2:
                     stringsize = pe.Graphics.MeasureString(txt, Sprache);
                     height = (int)Math.Round((Width  - stringsize.Width) / 2f);
                     stringsize = pe.Graphics.MeasureString(txt, Sprache);
                     width = (int)Math.Round((Height - stringsize.Height) / 2f);

                     Graphics tmp2 = pe.Graphics;
                     tmp2.TranslateTransform(Width, Height);
                     tmp2.RotateTransform(180);
                     tmp2.DrawString(txt, Sprache, new SolidBrush(pr_forecolor.ToColor(true)), height, width);
                     tmp2.ResetTransform();
                     tmp2 = null;
                    break;
                // With the origin at the upper right corner and a 90 degree turn text runs
                // downward, so Height again centres along the text and Width across it.
                case 3:
                     stringsize = pe.Graphics.MeasureString(txt, Sprache);
                     height = (int)Math.Round((Height- stringsize.Width) / 2f);
                     stringsize = pe.Graphics.MeasureString(txt, Sprache);
                     width = (int)Math.Round((Width - stringsize.Height) / 2f);

                     Graphics tmp3 = pe.Graphics;
                     pe.Graphics.TranslateTransform(Width, 0);
                     pe.Graphics.RotateTransform(90);
                     tmp3.DrawString(txt, Sprache, new SolidBrush(pr_forecolor.ToColor(true)), height, width);
                     tmp3.ResetTransform();
                     tmp3 = null;
                    break;
            }
            txt = null;

            // Fields with no corner rounding, or with a rounding value that RoundingInvalid
            // rejects, get four straight two-line edges; the others get a frame from
            // DrawBorder_3D.
            if (pr_Mode3D)
            {
                if ((RoundCorners == 0) || RoundingInvalid(RoundCorners))
                {
                    Pen pen1;
                    Pen pen2;
                    Pen pen3;
                    Pen pen4;
                    // For an input field the outer left and top edges get the light pens and the
                    // right and bottom edges the dark pens; a display field gets them the other
                    // way round.
                    if (pr_Eingabefeld)
                    {
                        pen1 = new Pen(GlobalFile.BorderColorLight, 1);
                        pen2 = new Pen(GlobalFile.BorderColorDark, 1);
                        pen3 = new Pen(GlobalFile.BorderColorLightLight, 1);
                        pen4 = new Pen(GlobalFile.BorderColorDarkDark, 1);
                    }
                    else
                    {
                        pen1 = new Pen(GlobalFile.BorderColorDark, 1);
                        pen2 = new Pen(GlobalFile.BorderColorLight, 1);
                        pen3 = new Pen(GlobalFile.BorderColorDarkDark, 1);
                        pen4 = new Pen(GlobalFile.BorderColorLightLight, 1);
                    }


                    // Each edge is made of an outer line and an inner line one pixel further in,
                    // with different pens, which gives the depth effect.
                    pe.Graphics.DrawLine(pen1, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(pen3, 1, 0, 1, Height - 1);

                    // Oberkante  
                    pe.Graphics.DrawLine(pen1, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(pen3, 1, 1, Width, 1);

                    // Rechte Kante  
                    pe.Graphics.DrawLine(pen2, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(pen4, Width - 1, 0, Width - 1, Height);

                    // Unterkante  
                    pe.Graphics.DrawLine(pen2, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(pen4, 0, Height - 1, Width, Height - 1);

                    // The pens are created for each paint and disposed here, so no GDI pens are
                    // kept between paints.
                    pen1.Dispose();
                    pen2.Dispose();
                    pen3.Dispose();
                    pen4.Dispose();
                    pen1 = null;
                    pen2 = null;
                    pen3 = null;
                    pen4 = null;
                }
                else
                {
                    // The rounded frame uses pens three and two pixels wide; the variable names do
                    // not match the colours they are given, and the input flag only changes the
                    // order in which they are passed.
                    Pen penLightLight = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen penLight = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen penDarkDark = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen penDark = new Pen(GlobalFile.BorderColorLightLight, 2);

                    if (pr_Eingabefeld)
                    {
                        DrawBorder_3D(pe.Graphics, RoundCorners, penDark, penDarkDark, penLight, penLightLight, Width, Height);
                    }
                    else
                    {
                        // Pens passed in the opposite order to the input field case, so the light
                        // and dark sides swap.
                        DrawBorder_3D(pe.Graphics, RoundCorners, penLightLight, penLight, penDarkDark, penDark, Width, Height);
                    }
                    penLightLight.Dispose();
                    penLight.Dispose();
                    penDarkDark.Dispose();
                    penDark.Dispose();
                    penLightLight = null;
                    penLight = null;
                    penDarkDark = null;
                    penDark = null;
                }

            }
            // The base paint runs last, after this class has drawn everything.
            base.OnPaint(pe);
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Sets only the picture number; addresses, font list entries and colours are not filled
        /// here.
        /// </summary>
        public Feld_Datum(int pic)
        {
            BildNr = pic;
        }

        /// <summary>
        /// Gives a new field three zero addresses and then takes its look from the template at
        /// index 7 of GlobalFile.fieldDefaults; setViewSettings is called with existingField false,
        /// so the template's size, input flag and rotation are used too.
        /// </summary>
        public Feld_Datum()
        {
            FeldName = String.Empty;
            Layer = 0;
            // The addresses are created directly and do not go through the setters, so no
            // validation runs and no change is recorded.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_Funktionstaste = "ohne";
            setViewSettings(GlobalFile.fieldDefaults[7]);
        }

        /// <summary>
        /// Builds the field from a cOldFeldDaten record; most values pass through the property
        /// setters, so each one also raises the change flag.
        /// </summary>
        public Feld_Datum(cOldFeldDaten f)
        {
            // Field number and name are taken over first; trailing blanks are removed from the
            // stored name.
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Two text parameters form one number, low part plus 256 times high part; for example
            // 4 and 1 give 4 + 256 = 260.
            this.InfoText = f.get_TextPara(4) + 256 * f.get_TextPara(5);

            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;

            // A layer outside 0 to 15 falls back to 0.
            if ((f.Layer >= 0) && (f.Layer <= 15))
                Layer = f.Layer;
            else Layer = 0;

            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = f.FieldGroupableBlocked;

            // Going through the property setters means the stored addresses are validated; an
            // invalid one leaves the field with a zero address.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            // These setters copy the array index of the zero addresses set just above onto the new
            // addresses, so the record's own array indices can only be applied afterwards.
            Adresse = new PVADR(Convert.ToInt32(f.Adresse1), Convert.ToInt32(f.Adresse2), Convert.ToInt32(f.Adresse3), f.Adresse4, 0);
            MinWertAdresse = new PVADR(Convert.ToInt32(f.MinAdr1), Convert.ToInt32(f.MinAdr2), Convert.ToInt32(f.MinAdr3), f.MinAdr4, 0);
            MaxWertAdresse = new PVADR(Convert.ToInt32(f.MaxAdr1), Convert.ToInt32(f.MaxAdr2), Convert.ToInt32(f.MaxAdr3), f.MaxAdr4, 0);

            // Written on the objects the getters return; if a setter rejected an address, the
            // index lands on the zero address that is still in place.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;


            // Stored as numbers, so any non-zero value turns the flag on.
            Eingabefeld = (f.EinFeld != 0);
            Passwort = f.PassWort;
            Mode3D = (f.D3Darst != 0);
            Funktionstaste = f.HotKey.TrimEnd();

            // Stored integer colours are unpacked with Color.FromArgb and handed to CustomColor
            // with alpha 255 followed by the B, G and R parts.
            Color col = Color.FromArgb((int)f[0]);
            Back_Color = new CustomColor(255, col.B, col.G, col.R);

            col = Color.FromArgb((int)f[1]);
            Fore_Color = new CustomColor(255, col.B, col.G, col.R);

            // The helper colour is set back to an empty Color once both colours are done.
            col = new Color();

            // The Add makes sure index 0 exists before it is overwritten when the font list starts
            // empty.
            pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
            pr_Sprache[0] = f.getFont(0);

            // Bit 6 of text parameter 0 turns transparency on; it is written to the field
            // directly, so it raises no change flag and is never turned off here.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                pr_transparent = true;
            }

            // Text parameter 3 becomes the rotation, with 1 to 3 selecting the rotated cases.
            Winkel = f.get_TextPara(3);
            BildOffsetVerwenden = Convert.ToInt16(f.Bild_Offset_verwenden);
            // Set last, through the Hauptadresse_ArrayIndex setter and therefore through
            // SetArrayGrenzen with the main address.
            Hauptadresse_ArrayIndex = f.Offset_Array;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Returns the localized type name found under the key "*field_type_datum".
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_datum");
        }

        /// <summary>
        /// Static and hiding any base version with new, so it is called on the type; it returns the
        /// JavaScript constructor datumsfeld shared by all date fields on a page, to which GetHTML
        /// then assigns each instance's values.
        /// </summary>
        public new static string GetHTMLDefinition()
        {
            StringBuilder html = null;

            try
            {
                html = new StringBuilder();
                StringBuilder tmp = html;

                // The constructor takes the canvas, keeps it in canv and keeps this in that, so
                // the event handlers, which run with another this, still reach the instance.
                tmp.AppendLine("var datumsfeld = function(canvas){");
                tmp.AppendLine();
                tmp.AppendLine("   var canv;");
                tmp.AppendLine("   var that = this;");
                tmp.AppendLine();

                // Booleans are kept as the strings 'true' and 'false' and compared as strings in
                // the script; GetHTML writes them in lower case to match.
                tmp.AppendLine("   this.pvAdr = null;");
                tmp.AppendLine("   this.minAdr = null;");
                tmp.AppendLine("   this.maxAdr = null;");
                tmp.AppendLine("   this.winkel = 0;");
                tmp.AppendLine("   this.eingabefeld = 'false';");
                tmp.AppendLine("   this.border3D = 'false';");
                tmp.AppendLine("   this.effekt = 'none';");
                tmp.AppendLine("   this.transparent = 'false';");
                tmp.AppendLine("   this.bg_color = '#000000';");
                tmp.AppendLine("   this.fg_color = '#00FF00';");
                tmp.AppendLine("   this.font = '16px Arial';");
                tmp.AppendLine("   this.berechtigung = 0;");
                tmp.AppendLine("   this.fieldIndex = 0;");
                tmp.AppendLine("   this.mouseDown = 'false';");
                tmp.AppendLine("   this.statusAdr = null;");
                tmp.AppendLine();

                tmp.AppendLine("   function constr(){");
                tmp.AppendLine("       canv = canvas;");
                tmp.AppendLine("   };constr();");
                tmp.AppendLine();

                // draw clears the canvas, checks the status address, fills or paints the
                // background, draws the formatted value and finally the frame and the status
                // overlay.
                tmp.AppendLine("   this.draw = function(){");
                tmp.AppendLine("       var context = canv.getContext('2d');");
                tmp.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                tmp.AppendLine();
                // When the status value has bit 4 set, nothing else is drawn and the canvas stays
                // clear.
                tmp.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                tmp.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                tmp.AppendLine("       }");
                tmp.AppendLine("       if (this.transparent == 'false'){");
                tmp.AppendLine("           if (this.effekt == 'none'){");
                tmp.AppendLine("               context.fillStyle = this.bg_color;");
                tmp.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                tmp.AppendLine("           }else{");
                tmp.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                tmp.AppendLine("           }");
                tmp.AppendLine("       }");
                tmp.AppendLine();
                // The value is shown only when the main address has a bit count above zero.
                tmp.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0)){");
                tmp.AppendLine("           var txt = '';");
                tmp.AppendLine("           var tmp = '';");
                tmp.AppendLine("           var value = this.pvAdr.wert;");
                tmp.AppendLine();
                // Bounds apply only when their addresses exist with bits; the value is first
                // raised to the minimum, then lowered to the maximum.
                tmp.AppendLine("           if ((this.minAdr != null) && (this.minAdr.bitanzahl > 0))");
                tmp.AppendLine("               if (value < this.minAdr.wert)");
                tmp.AppendLine("                   value = this.minAdr.wert;");
                tmp.AppendLine();
                tmp.AppendLine("           if ((this.maxAdr != null) && (this.maxAdr.bitanzahl > 0))");
                tmp.AppendLine("               if (value > this.maxAdr.wert)");
                tmp.AppendLine("                   value = this.maxAdr.wert;");
                tmp.AppendLine();
                // Four zeros go in front, then the last four digits are split into two pairs; for
                // value 2512 tmp is '00002512' and txt is '25.12', for value 5 txt is '00.05'.
                tmp.AppendLine("           tmp = '' + '0000' + value;");
                tmp.AppendLine("           txt = '' + tmp.substring(tmp.length - 4, tmp.length - 2) + '.' + tmp.substring(tmp.length - 2);");
                tmp.AppendLine();
                tmp.AppendLine("           if (txt != null && txt.length > 0){");
                tmp.AppendLine();
                tmp.AppendLine("               context.fillStyle = this.fg_color;");
                tmp.AppendLine("               context.font = this.font;");
                tmp.AppendLine("               context.textBaseline = 'middle';");
                tmp.AppendLine();
                tmp.AppendLine("               var w = canv.width;");
                tmp.AppendLine("               var h = canv.height;");
                tmp.AppendLine();
                // For 1 and 3 the context turns a quarter turn about the canvas centre and w and h
                // swap, so the text is centred along the rotated axis; 2 turns half a turn and
                // keeps w and h.
                tmp.AppendLine("               switch (this.winkel){");
                tmp.AppendLine("                       case 1:");
                tmp.AppendLine("                               context.save();");
                tmp.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmp.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                tmp.AppendLine("                               w = canv.height;");
                tmp.AppendLine("                               h = canv.width;");
                tmp.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmp.AppendLine("                               break;");
                tmp.AppendLine("                       case 2:");
                tmp.AppendLine("                               context.save();");
                tmp.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmp.AppendLine("                               context.rotate(-Math.PI);");
                tmp.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmp.AppendLine("                               break;");
                tmp.AppendLine("                       case 3:");
                tmp.AppendLine("                               context.save();");
                tmp.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmp.AppendLine("                               context.rotate(0.5 * Math.PI);");
                tmp.AppendLine("                               w = canv.height;");
                tmp.AppendLine("                               h = canv.width;");
                tmp.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmp.AppendLine("                               break;");
                tmp.AppendLine("               }");
                tmp.AppendLine();
                tmp.AppendLine("               context.textAlign = 'center';");
                tmp.AppendLine("               context.fillText(txt, w / 2, h / 2);");
                tmp.AppendLine();
                // save was called only in cases 1 to 3, so restore is needed only when winkel is
                // above 0; a value above 3 would call restore without a matching save.
                tmp.AppendLine("               if (this.winkel > 0)");
                tmp.AppendLine("                       context.restore();");
                tmp.AppendLine();
                tmp.AppendLine("           }");
                tmp.AppendLine("       }");
                tmp.AppendLine();
                // The frame is drawn raised for an input field that is not pressed, and the other
                // way in every other case, so pressing an input field changes how its frame looks.
                tmp.AppendLine("       if (this.border3D == 'true')");
                tmp.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
                tmp.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                tmp.AppendLine("           else");
                tmp.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // Status bits 8 or 16 cover the drawn field with a fill over the whole canvas.
                tmp.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                tmp.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                tmp.AppendLine("            context.fillStyle ='#00000078';");
                tmp.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                tmp.AppendLine("          }");
                tmp.AppendLine("       }");
                tmp.AppendLine("   }");
                tmp.AppendLine();

                tmp.AppendLine("   this.refresh = function(){");
                tmp.AppendLine("        this.draw();");
                tmp.AppendLine("   }");
                tmp.AppendLine();

                // Applies the picture offsets to each address that has bits, collects their
                // strings after '$' signs and sends one REGPV message with the field index when at
                // least one address was added.
                tmp.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                tmp.AppendLine("       if (ws != null){");
                tmp.AppendLine("           var pvString = '';");
                tmp.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                tmp.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmp.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                tmp.AppendLine("           }");
                tmp.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                tmp.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmp.AppendLine("               pvString += '$' + this.minAdr.toString();");
                tmp.AppendLine("           }");
                tmp.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                tmp.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmp.AppendLine("               pvString += '$' + this.maxAdr.toString();");
                tmp.AppendLine("           }");
                tmp.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                tmp.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmp.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                tmp.AppendLine("           }");
                tmp.AppendLine("           if (pvString != null && pvString.length > 0){");
                tmp.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                tmp.AppendLine("           }");
                tmp.AppendLine("       }");
                tmp.AppendLine("   }");
                tmp.AppendLine();

                // Expects 'address=value'; the address part is compared with each address's string
                // in turn and the first match gets the value, while any text that does not have
                // exactly one '=' is ignored.
                tmp.AppendLine("   this.UpdatePV = function(pvString){");
                tmp.AppendLine("       if (pvString != null && pvString.length > 0){");
                tmp.AppendLine("           var split = pvString.split('=');");
                tmp.AppendLine("           if (split != null && split.length == 2){");
                // The main value is stored as received, while the bound and status values are
                // converted with parseFloat.
                tmp.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                tmp.AppendLine("                   this.pvAdr.wert = split[1];");
                tmp.AppendLine("               else if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
                tmp.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
                tmp.AppendLine("               else if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
                tmp.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
                tmp.AppendLine("               else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                tmp.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                tmp.AppendLine("           }");
                tmp.AppendLine("       }");
                tmp.AppendLine("   }");
                tmp.AppendLine();

                // Sends the entered value for the main address as a SETPV message using the
                // display format 'FPmitVZ'; without a connection or a main address nothing is
                // sent.
                tmp.AppendLine("   this.setPV = function(val){");
                tmp.AppendLine("       var wert = val;");
                tmp.AppendLine("       var anzeige = 'FPmitVZ';");
                tmp.AppendLine();
                tmp.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
                tmp.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
                tmp.AppendLine("   }");
                tmp.AppendLine();
                // Opens the number pad in 'date' mode with the current value as text; without
                // bound addresses the limits are 101 and 3112, shown as '01.01' and '31.12' by the
                // same four-digit formatting as in draw.
                tmp.AppendLine("   this.AccessGranted = function(){");
                tmp.AppendLine("                       var minVal = 101;");
                tmp.AppendLine("                       var maxVal = 3112;");
                tmp.AppendLine("                       var minTxt = '01.01';");
                tmp.AppendLine("                       var maxTxt = '31.12'");
                tmp.AppendLine("                       var valTxt = '';");
                tmp.AppendLine("                       var tmp = '';");
                tmp.AppendLine();
                // A bound address with bits replaces both the number limit and its text; for
                // minimum value 315, tmp is '0000315' and minTxt becomes '03.15'.
                tmp.AppendLine("                       if (that.minAdr != null && that.minAdr.bitanzahl > 0){");
                tmp.AppendLine("                           minVal= that.minAdr.wert;");
                tmp.AppendLine("                           tmp = '' + '0000' + minVal;");
                tmp.AppendLine("                           minTxt = '' + tmp.substring(tmp.length - 4, tmp.length - 2) + '.' + tmp.substring(tmp.length - 2);");
                tmp.AppendLine("                       }");
                tmp.AppendLine();
                tmp.AppendLine("                       if (that.maxAdr != null && that.maxAdr.bitanzahl > 0){");
                tmp.AppendLine("                           maxVal = that.maxAdr.wert;");
                tmp.AppendLine("                           tmp = '' + '0000' + maxVal;");
                tmp.AppendLine("                           maxTxt = '' + tmp.substring(tmp.length - 4, tmp.length - 2) + '.' + tmp.substring(tmp.length - 2);");
                tmp.AppendLine("                       }");
                tmp.AppendLine();
                // Reads that.pvAdr directly, so the pad needs a main address; mouseEvent calls
                // this only after checking for one.
                tmp.AppendLine("                       tmp = '' + '0000' + that.pvAdr.wert;");
                tmp.AppendLine("                       valTxt = '' + tmp.substring(tmp.length - 4, tmp.length - 2) + '.' + tmp.substring(tmp.length - 2);");
                tmp.AppendLine();
                tmp.AppendLine("                       ShowNumPad(valTxt, minVal, maxVal, that, 'date', minTxt, maxTxt, 0);");
                tmp.AppendLine("   }");
                tmp.AppendLine();
                // One handler for press, release and leave; status bit 1 or bit 16 blocks all
                // input.
                tmp.AppendLine("   function mouseEvent(e, type){");
                tmp.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                tmp.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                tmp.AppendLine("       }");
                tmp.AppendLine("       switch(type){");
                // preventDefault on press stops the browser's default reaction, which matters most
                // for the touchstart event mapped to it.
                tmp.AppendLine("           case 'down':");
                tmp.AppendLine("               e.preventDefault();");
                tmp.AppendLine("               that.mouseDown = 'true';");
                tmp.AppendLine("               if ( that.border3D ) that.draw();");
                tmp.AppendLine("               break;");
                tmp.AppendLine("           case 'up':");
                // A release counts only after a press on this canvas, so a drag that starts
                // outside and ends here does nothing.
                tmp.AppendLine("               if (that.mouseDown == 'true'){");
                tmp.AppendLine("                   that.mouseDown = 'false';");
                tmp.AppendLine("                   if ( that.border3D ) that.draw();");
                tmp.AppendLine();
                tmp.AppendLine("                   if ( that.pvAdr != null && that.pvAdr.bitanzahl > 0 ){");
                // Level 0 opens the pad at once; any other level sends CHECKAUTHORIZATION with the
                // level and the field index, and the pad is not opened here.
                tmp.AppendLine("                       if (that.berechtigung == 0)");
                tmp.AppendLine("                           that.AccessGranted();");
                tmp.AppendLine("                       else");
                tmp.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                tmp.AppendLine("                   }");
                tmp.AppendLine("               }");
                tmp.AppendLine("               break;");
                // Leaving the canvas while pressed cancels the press without opening the pad.
                tmp.AppendLine("           case 'out':");
                tmp.AppendLine("               if (that.mouseDown == 'true'){");
                tmp.AppendLine("                   that.mouseDown = 'false';");
                tmp.AppendLine("                   if (that.border3D == 'true') that.draw();");
                tmp.AppendLine("               }");
                tmp.AppendLine("               break;");
                tmp.AppendLine("       }");
                tmp.AppendLine("   }");
                tmp.AppendLine();
                tmp.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                tmp.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                tmp.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                tmp.AppendLine();
                tmp.AppendLine("};");
                tmp.AppendLine();
                // Installed on the prototype and called from GetHTML only for fields that allow
                // input; touchstart and touchend reuse the press and release handlers.
                tmp.AppendLine("datumsfeld.prototype.addMouseEventHandler = function(canv){");
                tmp.AppendLine("   canv.onmousedown = this.mousedown;");
                tmp.AppendLine("   canv.onmouseup = this.mouseup;");
                tmp.AppendLine("   canv.onmouseout = this.mouseout;");
                tmp.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                tmp.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                tmp.AppendLine("}");


                tmp = null;
            }
            catch (Exception ex)
            {
            }

            return html.ToString();
        }

        /// <summary>
        /// Builds the markup for one field: the div from getDIVHeader, then a script that creates a
        /// canvas of the field's size, makes fieldList[fieldIndex] a datumsfeld, copies the field's
        /// state into it and draws it once; any exception gives an empty string.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder html = null;
            string fo = null;
            string rot = null;
            try
            {
                html = new StringBuilder();
                

                fo = String.Empty;

                // Picks the font for the web language, clamped to the list: with language 3 and
                // two fonts, Min(2, 1) gives index 1; language 0 gives -1, which Max turns into 0.
                Font tmpSprache = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1),0)];

                // Builds a CSS font string such as "Bold 12pt " followed by the font name; the
                // invariant culture keeps a dot as the decimal sign in sizes such as 8.25.
                if (tmpSprache.Bold)
                    fo += "Bold ";
                if (tmpSprache.Italic)
                    fo += "Italic ";

                fo += tmpSprache.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";

                fo += tmpSprache.Name;

                tmpSprache = null;

                switch (pr_winkel)
                {
                    case 1:
                        rot = "_90";
                        break;
                    case 2:
                        rot = "_180";
                        break;
                    case 3:
                        rot = "_270";
                        break;
                    default:
                        rot = String.Empty;
                        break;
                }

                StringBuilder temp = html;
                // The div is placed at the field position plus the given offsets, and the input
                // flag is passed on to the header.
                temp.AppendLine(getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, Eingabefeld));
                
                temp.AppendLine("<script>");
                // The script finds the div by the id "Feld_" plus the index, so getDIVHeader must
                // produce that id for the same index.
                temp.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                temp.AppendLine("           var canvas = document.createElement('canvas');");
                temp.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
                temp.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
                temp.AppendLine("           div.appendChild(canvas);");
                temp.AppendLine();

                // The instance is stored in the page's fieldList under the same index that the
                // REGPV and CHECKAUTHORIZATION messages use.
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new datumsfeld(canvas);");
                // ToString().ToLower() turns the booleans into 'true' and 'false', which match the
                // string comparisons inside the script.
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + Effect.ToString().ToLower() + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].eingabefeld = '" + pr_Eingabefeld.ToString().ToLower() + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_winkel.ToString() + ";");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + fo + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_color = '" + ColorTranslator.ToHtml(pr_backcolor.ToColor(true)) + "';");
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_color = '" + ColorTranslator.ToHtml(pr_forecolor.ToColor(true)) + "';");

                //fieldIndex varibale is needed for passwordmng RemoteMode function
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");

                // Without password management the level is not written, so the script keeps its
                // default 0 and opens the number pad without asking.
                if(GlobalFile.glbProject.PasswortVerwaltung != 0)
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + pr_Passwort.ToString() + ";");

                // Only addresses with a bit count above zero are written; the others stay null in
                // the script, which then skips them in draw, initPV and UpdatePV.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    // With the picture offset flag set, the group, process value and array offsets
                    // are passed into the web string; otherwise the address is written without
                    // them.
                    if (Adresse.BildOffset_Verwenden)
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureArrayOffset = '" + Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // The minimum address follows the same rule as the main address.
                if (MinWertAdresse != null && MinWertAdresse.BitAnzahl > 0) { 
                
                    if (MinWertAdresse.BildOffset_Verwenden)
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + MinWertAdresse.ToWebRemoteString() + ");");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = '" + MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureArrayOffset = '" + MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                    
                if (MaxWertAdresse != null && MaxWertAdresse.BitAnzahl > 0) { 
                    if (MaxWertAdresse.BildOffset_Verwenden)
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + MaxWertAdresse.ToWebRemoteString() + ");");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = '" + MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureArrayOffset = '" + MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // The status address comes from the base class; its bits control hiding, blocking
                // and the overlay in the script.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Mouse and touch handlers are attached only when the project allows web input and
                // the field is an input field.
                if(GlobalFile.glbProject.webRemoteSettings.allowInput && pr_Eingabefeld)
                    temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");

                // refresh draws the field once right away, before any values arrive through
                // UpdatePV.
                temp.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                temp.AppendLine("</script>");

                temp = null;
            }
            catch (Exception ex)
            {
                return String.Empty;
            }
            finally
            {
                fo = null;
                rot = null;  
            }

            if (html != null)
                return html.ToString();
            else return String.Empty;
        }

        /// <summary>
        /// Copies look settings from another Feld_Datum; with existingField true the size, input
        /// flag and rotation of this field stay as they are, and any other type or null changes
        /// nothing.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null)
                    if (tmp is Feld_Datum)
                    {
                        Feld_Datum setting = (Feld_Datum)tmp;

                        // Only a new field takes the template's size, input flag and rotation.
                        if (!existingField)
                        {
                            this.Width = setting.Width;
                            this.Height = setting.Height;
                            pr_Eingabefeld = setting.Eingabefeld;
                            pr_winkel =setting.Winkel;
                        }

                        // The 3D flag and transparency are written to the fields directly, while
                        // the colours go through their setters and so raise the change flag.
                        pr_Mode3D = setting.Mode3D;
                        Back_Color = setting.Back_Color;
                        Fore_Color = setting.Fore_Color;
                        pr_transparent = setting.Transparent;

                        RoundCorners = setting.RoundCorners;
                        Effect = setting.Effect;

                        // The template font replaces index 0, or is added when the list is empty.
                        if (pr_Sprache.Count > 0)
                            pr_Sprache[0] = setting.Sprache;
                        else
                            pr_Sprache.Add(setting.Sprache);

                        setting = null;
                    }
            }
            catch (Exception ex)
            {
                // Errors are written to the error log and not thrown on, so a failed copy can
                // leave only part of the settings applied.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
        #endregion
    }
}
