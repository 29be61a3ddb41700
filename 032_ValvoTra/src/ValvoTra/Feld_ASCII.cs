/*
 * Defines an ASCII string field that stores a main process-value address along with display,
 * alignment, rotation, colour, font and input settings as property-grid properties. It paints a
 * preview of itself in OnPaint and exports itself as HTML and JavaScript for web remote display.
 * Most property setters report edits through GlobalFile.SetChangeFlag. The constructors either
 * start from defaults and the template in GlobalFile.fieldDefaults, or import a cOldFeldDaten
 * record. The static GetHTMLDefinition writes the script constructor asciizeichenkette, and the
 * per-field script from GetHTML instantiates it with new, so the definition must be on the page
 * before any instance script runs.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;
using ValvoTra;
using FB_Interfaces;
using Microsoft.VisualBasic.CompilerServices;

using System.Xml.Serialization;
using System.IO.Compression;

namespace ValvoTra
{
    /// <summary>
    /// Besides its own fields it reads members that are not declared in this file, such as
    /// pr_Sprache, the indexer, StatusAdresse, Effect and RoundCorners, in OnPaint, GetHTML and
    /// setViewSettings.
    /// </summary>
    public class Feld_ASCII : Feld
    {
        #region global instancevariables
        /// <summary>
        /// Main address that the web script registers and shows. It stays null when never assigned,
        /// as after the Feld_ASCII(int) constructor, which is why the address properties check for
        /// null.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Display mode edited through ASCII_AnzeigeConverter; the old-data import fills it from
        /// the record's Winkel slot.
        /// </summary>
        private int pr_Anzeige;
        /// <summary>
        /// Text alignment is 0 for left with a 2-pixel margin, 1 for centred and 2 for right with a
        /// 2-pixel margin, both in OnPaint and in the generated script. In OnPaint any other value
        /// leaves the text at offset 0, while the script treats it as right.
        /// </summary>
        private int pr_Ausrichtung;
        private bool pr_Eingabefeld;
        /// <summary>
        /// Authorization level. GetHTML emits it as the script's berechtigung only when the
        /// project's PasswortVerwaltung is non-zero, and a non-zero level makes a click ask the
        /// server before input opens.
        /// </summary>
        private int pr_Passwort;
        private bool pr_Mode3D;
        /// <summary>
        /// Hotkey text edited with ShortCutSelector; the import trims trailing blanks from the
        /// record's HotKey.
        /// </summary>
        private string pr_Funktionstaste;
        /// <summary>
        /// When true, OnPaint uses Color.Transparent and skips background and effect, and the
        /// script likewise leaves the cleared canvas unfilled.
        /// </summary>
        private bool pr_transparent = false;
        /// <summary>
        /// Colours are kept as CustomColor and turned into Color with ToColor for GDI+ painting and
        /// with ColorTranslator.ToHtml for the script.
        /// </summary>
        private CustomColor pr_backcolor;
        private CustomColor pr_forecolor;
        /// <summary>
        /// Rotation code: 1 turns the text 90 degrees counterclockwise so it reads bottom to top, 2
        /// turns it 180 degrees, and 3 turns it 90 degrees clockwise. Code 0 and any other value
        /// draw upright, in OnPaint and in the script alike.
        /// </summary>
        private int pr_winkel;
        #endregion
        #region show/hide properties
        /// <summary>
        /// Hidden from the property grid by Browsable(false) while still exposing the inherited
        /// pr_Autosize to code; unlike the other setters it raises no change flag.
        /// </summary>
        [Browsable(false)]
        public virtual bool Auto_Size
        {
            get
            {
                return this.pr_Autosize;
            }
            set
            {
                this.pr_Autosize = value;
            }
        }
        #endregion
        #region own settings

        /// <summary>
        /// setViewSettings copies this flag by writing pr_transparent directly, bypassing this
        /// setter.
        /// </summary>
        [customDescription("*BackgrndTransparent_desc"),
        DisplayName("*BackgrndTransparent"),
        TypeConverter(typeof(BooleanConverter)),
        customCategory("*Darstellung"),
        PropertyOrder(99)]
        public bool Transparent
        {
            get { return this.pr_transparent; }
            set
            {
                // The flag is raised only on a real change, so assigning the current value again
                // raises nothing.
                if (value != this.pr_transparent)
                {
                    this.pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Stores the rotation code from RotationConverter with no range check; values outside 1 to
        /// 3 simply draw upright.
        /// </summary>
        [customCategory("*Darstellung")]
        [PropertyOrder(16)]
        [DisplayName("*Rotation")]
        [customDescription("*Rotation_desc")]
        [TypeConverter(typeof(RotationConverter))]
        public int Winkel
        {
            get { return pr_winkel; }
            set { this.pr_winkel = value; GlobalFile.SetChangeFlag(true); }
        }

        [PropertyOrder(1)]
        [customDescription("*Adresse_desc")]
        [DisplayName("*Adresse")]
        [customCategory("*AdressInfo")]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                // An address that fails isValid against the main-address restrictions of this
                // field is dropped silently. The old address stays and no change flag is raised.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)) == true)
                {
                    // Beim Wechsel zu einer anderen Adresse (z.B. anderer Typ) soll Array-Index beibehalten werden.
                    if (pr_Adresse != null)
                    {
                        // Example: with the old address at array index 4, the newly chosen address
                        // gets ArrayIndex 4 before it replaces the old one.
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    }
                    // Eigentliche Wertzuweisung
                    this.pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        /// <summary>
        /// Read-only text with no setter, taken from the address's getInfo and shown in the grid
        /// through PVNameConverter and AdressInfoEditor.
        /// </summary>
        [TypeConverter(typeof(PVNameConverter))]
        [customDescription("*AdressInfo_desc"),
        customCategory("*AdressInfo"),
        DisplayName("*GlbName"),
        PropertyOrder(2)]
        [Editor(typeof(AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public string AdressInfo
        {
            get   // Information über Variable anzeigen
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                // An empty string stands in when there is no address.
                return string.Empty;
            }
        }
    
        /// <summary>
        /// The flag lives in two places: the inherited indexer at position 0 and the address's
        /// BildOffset_Verwenden. GetHTML reads the latter to decide whether picture offsets go into
        /// the address string.
        /// </summary>
        [PropertyOrder(3)]
        [DisplayName("*Bild_Offset_verwenden")]
        [customDescription("*Bild_Offset_verwenden_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*AdressInfo")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                return this[0];
            }
            set
            {
                this[0] = value;
                GlobalFile.SetChangeFlag(true);
                // With no address, the flag is held only in the indexer at position 0.
                if (this.pr_Adresse != null) this.pr_Adresse.BildOffset_Verwenden = value;
            }
        }
        [DisplayName("*ArrayItem"),
        PropertyOrder(4),
        customDescription("*ArrayItem_desc"),
        customCategory("*AdressInfo")]
        public int Hauptadresse_ArrayIndex
        {
            // Reports 0 when there is no address.
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndex;
                }
                return 0;
            }
            // Does not assign directly. Address and value go by reference to SetArrayGrenzen,
            // which may therefore change either of them, and no change flag is raised here.
            set { SetArrayGrenzen(ref pr_Adresse, ref value); }
        }
        // Offset einzeln verwenden durch entsprechende Property
        [TypeConverter(typeof(BooleanConverter)),
        customCategory("*AdressInfo"),
        DisplayName("*Array_Offset_verwenden"),
        customDescription("*Array_Offset_verwenden_desc"),
        PropertyOrder(5)]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            // Reads false without an address, and the setter then ignores the value and raises no
            // flag.
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                bool a = default(bool);
                return a;
            }
            set { if (pr_Adresse != null) { this.pr_Adresse.ArrayIndexOffset_Verwenden = value; GlobalFile.SetChangeFlag(true); } }
        }

        /// <summary>
        /// Display mode is stored without checks, and setViewSettings copies it to new fields but
        /// keeps it on existing ones.
        /// </summary>
        [PropertyOrder(10)]
        [DisplayName("*Anzeige")]
        [TypeConverter(typeof(ASCII_AnzeigeConverter))]
        [customDescription("*Anzeige_desc")]
        [customCategory("*Verhalten")]
        public int Anzeige
        {
            get { return pr_Anzeige; }
            set { this.pr_Anzeige = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Alignment code 0, 1 or 2 as used in OnPaint and GetHTML; the setter accepts any integer.
        /// </summary>
        [PropertyOrder(6)]
        [DisplayName("*TextOrder")]
        [customDescription("*Ausrichtung_desc")]
        [TypeConverter(typeof(AusrichtungConverter))]
        [customCategory("*Darstellung")]
        public int Ausrichtung
        {
            get { return pr_Ausrichtung; }
            set { this.pr_Ausrichtung = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Marks an input field. This inverts the 3D frame shading in OnPaint and in the script,
        /// and is passed to getDIVHeader. Together with the project's allowInput, it decides
        /// whether GetHTML attaches mouse and touch handlers.
        /// </summary>
        [PropertyOrder(9)]
        [customDescription("*Eingabefeld_desc")]
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Verhalten")]
        [DisplayName("*Eingabefeld")]
        public bool Eingabefeld
        {
            get { return pr_Eingabefeld; }
            set { this.pr_Eingabefeld = value; GlobalFile.SetChangeFlag(true); }
        }
        [TypeConverter(typeof(PasswortConverter))]
        [customCategory("*Verhalten"),
        customDescription("*Berechtigung_desc"),
        PropertyOrder(11),
        DisplayName("*Passwort")]
        public int Passwort
        {
            get { return pr_Passwort; }
            set { this.pr_Passwort = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Enables the 3D frame that OnPaint draws after the text and that the script draws through
        /// drawBorder.
        /// </summary>
        [TypeConverter(typeof(BooleanConverter))]
        [customCategory("*Darstellung"),
        DisplayName("*3DRahmen"),
        PropertyOrder(12),
        customDescription("*3DRahmen_desc")]
        public bool Mode3D
        {
            get { return pr_Mode3D; }
            set { this.pr_Mode3D = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Shown with ShortCutConverter; the setter stores any string without checks.
        /// </summary>
        [PropertyOrder(16)]
        [customCategory("*Verhalten")]
        [DisplayName("*Funktionstaste")]
        [customDescription("*Funktionstaste_desc")]
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
        [TypeConverter(typeof(ShortCutConverter))]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set { this.pr_Funktionstaste = value; GlobalFile.SetChangeFlag(true); }
        }

        /// <summary>
        /// Edits only font index 0 of pr_Sprache, so reading it needs an entry at that index.
        /// OnPaint measures and draws with this font, while GetHTML picks a font by web language.
        /// </summary>
        [customCategory("*Darstellung")]
        [customDescription("*Font_desc")]
        [PropertyOrder(13)]
        [DisplayName("*Font")]
        public Font Sprache { get { return pr_Sprache[0]; } set { pr_Sprache[0] = value; GlobalFile.SetChangeFlag(true); } }

        /// <summary>
        /// Background colour for OnPaint and for bg_color in the script; it is also the first
        /// colour passed to DrawEffect.
        /// </summary>
        [customDescription("*BackColor_desc"),
        DisplayName("*BackColor"),
        PropertyOrder(15),
        customCategory("*Darstellung"),
        TypeConverter(typeof(CustomColorConverter)),
        Editor(typeof(CustomColorSelector), typeof(UITypeEditor))]
        public CustomColor Back_Color
        {
            get { return pr_backcolor; }
            set
            {
                pr_backcolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Text colour, also the second colour passed to DrawEffect and the script's fg_color.
        /// </summary>
        [Editor(typeof(CustomColorSelector), typeof(UITypeEditor)),
        customDescription("*ForeColor_desc"),
        customCategory("*Darstellung"),
        DisplayName("*ForeColor"),
        PropertyOrder(14)]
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

        #endregion
        #region constructors
        /// <summary>
        /// Only records the picture number and leaves every other field of this class at its
        /// default.
        /// </summary>
        public Feld_ASCII(int pic)
        {
            BildNr = pic;
        }

        /// <summary>
        /// Creates a field with an empty name on layer 0 with a zeroed address, then takes its view
        /// settings from a template.
        /// </summary>
        public Feld_ASCII()
        {
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_Funktionstaste = "ohne";
            // The template at fieldDefaults index 8 must itself be a Feld_ASCII for anything to be
            // copied. Any other type leaves colours and font unset.
            this.setViewSettings(GlobalFile.fieldDefaults[8], false);
        }
        /// <summary>
        /// Imports an old field record. Many values are assigned through property setters, so each
        /// of those raises the change flag while loading.
        /// </summary>
        public Feld_ASCII(cOldFeldDaten f)
        {
            // Abwärtskompatibilität - Ursprungsdaten werden eingelesen
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Hilfetext
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;

            // Layers outside 0 to 15 fall back to 0: a stored 20 becomes 0, while a stored 15
            // stays.
            if (f.Layer >= 0 && f.Layer <= 15)
            {
                this.Layer = f.Layer;
            }
            else
            {
                this.Layer = 0;
            }
            isFixed = f.Fixed;

            #region 3D-Settings
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            #endregion

            FieldgroupableBlocked = true;

            // Hauptadresse
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            // The zeroed placeholder set just before gives the Adresse setter an old address to
            // take the array index from. If the imported address fails validation, the placeholder
            // stays and the next line writes into it.
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            Adresse.ArrayIndex = f.ArrayItem;
            // Old slots are mapped by position rather than by name. Display mode comes from Winkel
            // and alignment from Nachkomma, while rotation comes later from text parameter 3.
            Anzeige = f.Winkel;
            Ausrichtung = f.Nachkomma;
            Eingabefeld = (f.EinFeld != 0);
            Passwort = f.PassWort;
            Mode3D = (f.D3Darst != 0);
            Funktionstaste = f.HotKey.TrimEnd();

            // Color.FromArgb(int) splits the stored value into bytes with blue lowest. The blue
            // and red results are passed in swapped positions, and the first argument is fixed at
            // 255, so the stored top byte is ignored. Example: stored 0x000000FF gives B = 255,
            // which lands in the second position.
            Color tmpColor = Color.FromArgb((int)f[0]);
            this.Back_Color = new CustomColor(255, tmpColor.B, tmpColor.G, tmpColor.R);
            tmpColor = Color.FromArgb((int)f[1]);
            this.Fore_Color = new CustomColor(255, tmpColor.B, tmpColor.G, tmpColor.R);
            tmpColor = Color.Empty;
            //Schriftart
            pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
            pr_Sprache[0] = f.getFont(0);
            // Bit 6 of text parameter 0 switches transparency on; an unset bit keeps the default
            // false.
            if (GlobalFile.IsBit16(f.get_TextPara(0), (ushort)6) == true) pr_transparent = true;
            Winkel = f.get_TextPara(3);
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            // Runs last, after Adresse holds the imported or placeholder address, because
            // SetArrayGrenzen receives that address.
            Hauptadresse_ArrayIndex = f.Offset_Array;
        }
        #endregion
        #region paint
        /// <summary>
        /// Paints the designer preview in three layers: background or effect, then the localized
        /// type name from ToString as sample text at the chosen rotation and alignment, then the
        /// optional 3D frame.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            if (pr_transparent == false)
            {
                // Without an effect the control's BackColor does the filling; with one, DrawEffect
                // paints onto the graphics using background and foreground colours.
                if (Effect == FieldEffect.None)
                {
                    BackColor = pr_backcolor.ToColor();
                }
                else
                {
                    Graphics g = pe.Graphics;
                    DrawEffect(ref g, Effect, Width, Height, pr_backcolor.ToColor(), pr_forecolor.ToColor());
                }
            }
            else
            {
                // Transparent fields draw no background and no effect at all.
                BackColor = Color.Transparent;
            }

            //--------------------------------------------------------------

            String s = this.ToString();
            // Offsets are measured in the rotated coordinate system: howMuchLeft runs along the
            // text and howMuchDown runs across it.
            int howMuchLeft = 0;
            int howMuchDown = 0;
            SizeF stringSize;

            //Text erst herum hauen
            switch (pr_winkel)
            {
                // For rotation 1 the text runs up the field, so its available length is Height and
                // its thickness is Width, and the vertical centring uses Width.
                case 1:
                    stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                    // Example: Width 30 and a text height of 16 give (30 - 16) / 2 = 7 pixels.
                    // Math.Round rounds halves to even, so 7.5 becomes 8 and 6.5 becomes 6.
                    howMuchDown = (int)Math.Round((this.Width - stringSize.Height) / 2F); // Damit der Text vertikal zentriert wird.
                    switch (pr_Ausrichtung)
                    {
                        case 0:
                            howMuchLeft = 2;
                            break;
                        case 1:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            // Alignment runs along Height here. With Height 100 and text width 40,
                            // centred gives 30 and right gives 100 - 40 - 2 = 58.
                            howMuchLeft = (int)Math.Round((this.Height - stringSize.Width) / 2F);
                            break;
                        case 2:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round(this.Height - stringSize.Width - 2F);
                            break;
                    }
                    // Moving the origin to the bottom-left corner and turning by 270 degrees,
                    // which is 90 counterclockwise on screen, makes x point up and y point right.
                    // This matches the canvas rotate(-0.5 * Math.PI) in the script.
                    pe.Graphics.TranslateTransform(0F, this.Height);
                    pe.Graphics.RotateTransform(270F);
                    pe.Graphics.DrawString(s, this.Sprache, new SolidBrush(pr_forecolor.ToColor()), howMuchLeft, howMuchDown);
                    // The transform must be reset before the frame is drawn, or the border lines
                    // would be rotated with the text.
                    pe.Graphics.ResetTransform();
                    break;
                // Rotation 2 draws the text upside down with the same length and thickness as
                // upright text, so Width and Height are used unchanged.
                case 2:
                    stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                    howMuchDown = (int)Math.Round((this.Height - stringSize.Height) / 2F); // Damit der Text vertikal zentriert wird.
                    switch (pr_Ausrichtung)
                    {
                        case 0:
                            howMuchLeft = 2;
                            break;
                        case 1:
                            // Länge des Textes für Zentrierung (horizontal) berücksichtigen.
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round((this.Width - stringSize.Width) / 2F);
                            break;
                        case 2:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round(this.Width - stringSize.Width - 2F);
                            break;
                    }
                    // With the origin at the bottom-right corner and a 180-degree turn, x points
                    // left and y points up, so offsets still count from the visual start of the
                    // text.
                    pe.Graphics.TranslateTransform(this.Width, this.Height);
                    pe.Graphics.RotateTransform(180F);
                    pe.Graphics.DrawString(s, this.Sprache, new SolidBrush(pr_forecolor.ToColor()), howMuchLeft, howMuchDown);
                    pe.Graphics.ResetTransform();
                    break;
                // Rotation 3 makes the text run down the field. It is measured like rotation 1,
                // but the origin is the top-right corner.
                case 3:
                    stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                    howMuchDown = (int)Math.Round((this.Width - stringSize.Height) / 2F); // Damit der Text vertikal zentriert wird.
                    switch (pr_Ausrichtung)
                    {
                        case 0:
                            howMuchLeft = 2;
                            break;
                        case 1:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round((this.Height - stringSize.Width) / 2F);
                            break;
                        case 2:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round(this.Height - stringSize.Width - 2F);
                            break;
                    }
                    // A 90-degree turn from the top-right corner makes x point down and y point
                    // left, matching the script's rotate(0.5 * Math.PI).
                    pe.Graphics.TranslateTransform(this.Width, 0F);
                    pe.Graphics.RotateTransform(90F);
                    pe.Graphics.DrawString(s, this.Sprache, new SolidBrush(pr_forecolor.ToColor()), howMuchLeft, howMuchDown);
                    pe.Graphics.ResetTransform();
                    break;
                // Rotation 0 and any unknown code draw without a transform, so nothing needs
                // resetting afterwards.
                default:
                    stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                    howMuchDown = (int)Math.Round((this.Height - stringSize.Height) / 2F); // Damit der Text vertikal zentriert wird.
                    switch (pr_Ausrichtung)
                    {
                        case 0:
                            howMuchLeft = 2;
                            break;
                        case 1:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round((this.Width - stringSize.Width) / 2F);
                            break;
                        case 2:
                            stringSize = pe.Graphics.MeasureString(s, this.Sprache);
                            howMuchLeft = (int)Math.Round(this.Width - stringSize.Width - 2F);
                            break;
                    }
                    pe.Graphics.DrawString(s, this.Sprache, new SolidBrush(pr_forecolor.ToColor()), howMuchLeft, howMuchDown);
                    break;
            }

            //--------------------------------------------------------------

            // Mode3D - Borders
            if (pr_Mode3D == true)
            {
                // A rounding of 0, or one that RoundingInvalid rejects, gets the straight two-line
                // frame; any other value goes to DrawBorder_3D.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners) == true)
                {
                    Pen darkPen;
                    Pen lightPen;
                    Pen darkPen2;
                    Pen lightPen2;
                    // Input fields swap light and dark colours so their frame is shaded opposite
                    // to display-only fields.
                    if (pr_Eingabefeld == true)
                    {
                        darkPen = new Pen(GlobalFile.BorderColorLight);
                        lightPen = new Pen(GlobalFile.BorderColorDark);
                        darkPen2 = new Pen(GlobalFile.BorderColorLightLight);
                        lightPen2 = new Pen(GlobalFile.BorderColorDarkDark);
                    }
                    else
                    {
                        darkPen = new Pen(GlobalFile.BorderColorDark);
                        lightPen = new Pen(GlobalFile.BorderColorLight);
                        darkPen2 = new Pen(GlobalFile.BorderColorDarkDark);
                        lightPen2 = new Pen(GlobalFile.BorderColorLightLight);
                    }

                    // L-Seite
                    pe.Graphics.DrawLine(darkPen, 0, 0, 0, Height);
                    // Each side has an outer line at the edge and an inner line one pixel in. Left
                    // and top use the dark pens, right and bottom the light ones.
                    pe.Graphics.DrawLine(darkPen2, 1, 0, 1, Height - 1);
                    // T-Seite
                    pe.Graphics.DrawLine(darkPen, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(darkPen2, 1, 1, Width, 1);
                    // R-Seite
                    pe.Graphics.DrawLine(lightPen, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(lightPen2, Width - 1, 0, Width - 1, Height);
                    // B-Seite
                    pe.Graphics.DrawLine(lightPen, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(lightPen2, 0, Height - 1, Width, Height - 1);
                    // The pens are disposed right after drawing because each paint creates new
                    // ones.
                    darkPen.Dispose();
                    lightPen.Dispose();
                    darkPen2.Dispose();
                    lightPen2.Dispose();
                    darkPen = null;
                    lightPen = null;
                    darkPen2 = null;
                    lightPen2 = null;
                }
                else
                {
                    // Rounded frames use thicker pens, 3 and 2 pixels wide.
                    Pen darkPen = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen lightPen = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen darkPen2 = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen lightPen2 = new Pen(GlobalFile.BorderColorLightLight, 2);

                    // The input variant passes the pens to DrawBorder_3D in a different order,
                    // again reversing the shading.
                    if (pr_Eingabefeld == true)
                    {
                        DrawBorder_3D(pe.Graphics, RoundCorners, lightPen2, darkPen2, lightPen, darkPen, Width, Height);
                    }
                    else
                    {
                        DrawBorder_3D(pe.Graphics, RoundCorners, darkPen, lightPen, darkPen2, lightPen2, Width, Height);
                    }
                    darkPen.Dispose();
                    lightPen.Dispose();
                    darkPen2.Dispose();
                    lightPen2.Dispose();
                    darkPen = null;
                    lightPen = null;
                    darkPen2 = null;
                    lightPen2 = null;
                }
            }
            // Calling base.OnPaint last raises the Paint event, so subscribers draw over the
            // preview.
            base.OnPaint(pe);
        }
        #endregion
        #region return field type as string
        /// <summary>
        /// Returns the type name looked up by key through GlobalFile.Language; OnPaint also uses it
        /// as the preview text.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_asciistring");
        }
        #endregion

        #region HTML Functions
        /// <summary>
        /// Builds the JavaScript constructor asciizeichenkette shared by every exported ASCII
        /// field. It hides the base member with new, since static members cannot be overridden.
        /// </summary>
        new public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();
                StringBuilder tmpHTML = sb;
                tmpHTML.AppendLine("var asciizeichenkette = function(canvas){");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("   var canv;");
                // that keeps a reference to the instance, because inside the event handlers this
                // is the canvas they were attached to.
                tmpHTML.AppendLine("   var that = this;");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("   this.pvAdr = null;");
                tmpHTML.AppendLine("   this.winkel = 0;");
                tmpHTML.AppendLine("   this.ausrichtung = 0;");
                // Flags are held as the strings 'true' and 'false' and compared as strings below,
                // so GetHTML must write them lowercase.
                tmpHTML.AppendLine("   this.eingabefeld = 'false';");
                tmpHTML.AppendLine("   this.border3D = 'false';");
                tmpHTML.AppendLine("   this.effekt = 'none';");
                tmpHTML.AppendLine("   this.transparent = 'false';");
                tmpHTML.AppendLine("   this.bg_color = '#000000';");
                tmpHTML.AppendLine("   this.fg_color = '#00FF00';");
                tmpHTML.AppendLine("   this.font = '16px Arial';");
                tmpHTML.AppendLine("   this.berechtigung = 0;");
                tmpHTML.AppendLine("   this.fieldIndex = 0;");
                tmpHTML.AppendLine("   this.mouseDown = 'false';");
                tmpHTML.AppendLine("   this.statusAdr = null;");
                tmpHTML.AppendLine();

                tmpHTML.AppendLine("   function constr(){");
                tmpHTML.AppendLine("       canv = canvas;");
                tmpHTML.AppendLine("   };constr();");
                tmpHTML.AppendLine();

                // draw clears the canvas and rebuilds the whole field each time: background, text,
                // frame and then the status overlay.
                tmpHTML.AppendLine("   this.draw = function(){");
                tmpHTML.AppendLine("       var context = canv.getContext('2d');");
                tmpHTML.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                tmpHTML.AppendLine();
                // When status bit 4 is set, draw returns right after clearing and leaves the field
                // blank.
                tmpHTML.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                tmpHTML.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("       if (this.transparent == 'false'){");
                tmpHTML.AppendLine("           if (this.effekt == 'none'){");
                tmpHTML.AppendLine("               context.fillStyle = this.bg_color;");
                tmpHTML.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                tmpHTML.AppendLine("           }else{");
                tmpHTML.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine();
                // Text is drawn only when a main address with bits and a non-empty value exist, so
                // before UpdatePV delivers a value only background and frame appear.
                tmpHTML.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0)){");
                tmpHTML.AppendLine("           var txt = this.pvAdr.wert;");
                tmpHTML.AppendLine("           if (txt != null && txt.length > 0){");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("               context.fillStyle = this.fg_color;");
                tmpHTML.AppendLine("               context.font = this.font;");
                tmpHTML.AppendLine("               context.textBaseline = 'middle';");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("               var w = canv.width;");
                tmpHTML.AppendLine("               var h = canv.height;");
                tmpHTML.AppendLine();
                // Rotation turns about the canvas centre. For the 90-degree codes, width and
                // height swap so that alignment works along the text direction.
                tmpHTML.AppendLine("               switch (this.winkel){");
                tmpHTML.AppendLine("                       case 1:");
                tmpHTML.AppendLine("                               context.save();");
                tmpHTML.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmpHTML.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                tmpHTML.AppendLine("                               w = canv.height;");
                tmpHTML.AppendLine("                               h = canv.width;");
                // Example: a 40 by 100 canvas at code 1 gives w = 100 and h = 40 after the turn,
                // and the final translate moves the origin to the rotated top-left corner.
                tmpHTML.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("                       case 2:");
                tmpHTML.AppendLine("                               context.save();");
                tmpHTML.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmpHTML.AppendLine("                               context.rotate(-Math.PI);");
                tmpHTML.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("                       case 3:");
                tmpHTML.AppendLine("                               context.save();");
                tmpHTML.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                tmpHTML.AppendLine("                               context.rotate(0.5 * Math.PI);");
                tmpHTML.AppendLine("                               w = canv.height;");
                tmpHTML.AppendLine("                               h = canv.width;");
                tmpHTML.AppendLine("                               context.translate(-w / 2, -h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("               }");
                tmpHTML.AppendLine();
                // Centred text goes at w / 2, left at 2 and right at w - 2, all vertically centred
                // by textBaseline middle; any code other than 0 and 1 aligns right.
                tmpHTML.AppendLine("               switch (this.ausrichtung){");
                tmpHTML.AppendLine("                       case 1:");
                tmpHTML.AppendLine("                               context.textAlign = 'center';");
                tmpHTML.AppendLine("                               context.fillText(txt, w / 2, h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("                       case 0:");
                tmpHTML.AppendLine("                               context.textAlign = 'left';");
                tmpHTML.AppendLine("                               context.fillText(txt, 2, h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("                       default:");
                tmpHTML.AppendLine("                               context.textAlign = 'right';");
                tmpHTML.AppendLine("                               context.fillText(txt, w - 2, h / 2);");
                tmpHTML.AppendLine("                               break;");
                tmpHTML.AppendLine("               }");
                tmpHTML.AppendLine();
                // restore pairs with the save done for codes 1 to 3.
                tmpHTML.AppendLine("               if (this.winkel > 0)");
                tmpHTML.AppendLine("                       context.restore();");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine();
                // With a 3D frame, an unpressed input field draws with 'true' and a pressed one
                // with 'false', so the shading flips while the mouse is held down.
                tmpHTML.AppendLine("       if (this.border3D == 'true')");
                tmpHTML.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
                tmpHTML.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                tmpHTML.AppendLine("           else");
                tmpHTML.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // Status bits 8 or 16 lay a semi-transparent dark fill over the finished field.
                tmpHTML.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                tmpHTML.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                tmpHTML.AppendLine("            context.fillStyle ='#00000078';");
                tmpHTML.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                tmpHTML.AppendLine("          }");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // refresh only redraws, and GetHTML calls it once after setup.
                tmpHTML.AppendLine("   this.refresh = function(){");
                tmpHTML.AppendLine("        this.draw();");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // initPV applies the picture offsets to each address, then sends one REGPV request
                // with the field index and all addresses. Field 7 with both addresses sends
                // REGPV$7, then $, the main address and /ASCII, then $ and the status address.
                // Nothing is sent without ws or without an address.
                tmpHTML.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                tmpHTML.AppendLine("       if (ws != null){");
                tmpHTML.AppendLine("         var pvString = '';");
                tmpHTML.AppendLine("           if (this.pvAdr  != null && this.pvAdr .bitanzahl > 0){");
                tmpHTML.AppendLine("               this.pvAdr .setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmpHTML.AppendLine("               pvString += '$' + this.pvAdr .toString() + '/ASCII';");
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                tmpHTML.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                tmpHTML.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("           if (pvString != null && pvString.length > 0){");
                tmpHTML.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // UpdatePV takes a line of the form address=value, split at the first '='; p > 1
                // requires at least two characters before it. The main address keeps the value as
                // a string, while the status address stores it as a number.
                tmpHTML.AppendLine("   this.UpdatePV = function(pvString){");
                tmpHTML.AppendLine("       if (pvString != null && pvString.length > 0){");
                tmpHTML.AppendLine("           var p = 0;");
                tmpHTML.AppendLine("           p = pvString.indexOf('=');");
                tmpHTML.AppendLine("           if (p>1){");
                tmpHTML.AppendLine("               if ((this.pvAdr != null) && ( pvString.substring(0,p) == this.pvAdr.toString() ))");
                tmpHTML.AppendLine("                   this.pvAdr.wert = pvString.substring(p+1); ");
                tmpHTML.AppendLine("               if ((this.statusAdr != null) && ( pvString.substring(0,p)== this.statusAdr.toString()))");
                tmpHTML.AppendLine("                   this.statusAdr.wert = parseFloat(pvString.substring(p+1));");
                tmpHTML.AppendLine("                   this.draw();");
                tmpHTML.AppendLine("           }");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // setPV fits the entered text to bitanzahl / 8 characters. With 64 bits, 'ABC' is
                // padded with five blanks and 'ABCDEFGHIJ' is cut to 'ABCDEFGH', then the text is
                // sent as SETPV with the ASCII display type.
                tmpHTML.AppendLine("   this.setPV = function(val){");
                tmpHTML.AppendLine("       var wert = val;");
                tmpHTML.AppendLine("       var anzeige = 'ASCII';");
                tmpHTML.AppendLine("       var maxChars;");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                tmpHTML.AppendLine("               maxChars = this.pvAdr.bitanzahl / 8;");
                tmpHTML.AppendLine("               if (wert.length > maxChars){");
                tmpHTML.AppendLine("                   wert = wert.substring(0, maxChars);");
                tmpHTML.AppendLine("               }else if (wert.length < maxChars){");
                tmpHTML.AppendLine("                   for (var i=wert.length; i< maxChars; i++)");
                tmpHTML.AppendLine("                       wert += ' ';");
                tmpHTML.AppendLine("               }");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // AccessGranted passes the current value, the character limit and the instance to
                // ShowASCII.
                tmpHTML.AppendLine("   this.AccessGranted = function(){");
                tmpHTML.AppendLine("       ShowASCII(that.pvAdr.wert, that.pvAdr.bitanzahl / 8,that);");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                // Status bits 1 or 16 block all mouse handling. A click counts only when down and
                // up both happen on the canvas, since leaving it resets mouseDown.
                tmpHTML.AppendLine("   function mouseEvent(e, type){");
                tmpHTML.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                tmpHTML.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("       switch(type){");
                tmpHTML.AppendLine("           case 'down':");
                tmpHTML.AppendLine("               e.preventDefault();");
                tmpHTML.AppendLine("               that.mouseDown = 'true';");
                tmpHTML.AppendLine("               if ( that.border3D ) that.draw();");
                tmpHTML.AppendLine("               break;");
                tmpHTML.AppendLine("           case 'up':");
                tmpHTML.AppendLine("               if (that.mouseDown == 'true'){");
                tmpHTML.AppendLine("                   that.mouseDown = 'false';");
                tmpHTML.AppendLine("                   if ( that.border3D ) that.draw();");
                tmpHTML.AppendLine("                   if ( that.pvAdr != null && that.pvAdr.bitanzahl > 0 ){");
                // Level 0 opens input directly; otherwise the server is asked through
                // CHECKAUTHORIZATION with the level and the field index.
                tmpHTML.AppendLine("                       if (that.berechtigung == 0)");
                tmpHTML.AppendLine("                           that.AccessGranted();");
                tmpHTML.AppendLine("                       else");
                tmpHTML.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                tmpHTML.AppendLine("                   }");
                tmpHTML.AppendLine("               }");
                tmpHTML.AppendLine("               break;");
                // Leaving the canvas while pressed cancels the click without sending anything.
                tmpHTML.AppendLine("           case 'out':");
                tmpHTML.AppendLine("               if (that.mouseDown == 'true'){");
                tmpHTML.AppendLine("                   that.mouseDown = 'false';");
                tmpHTML.AppendLine("                   if (that.border3D == 'true') that.draw();");
                tmpHTML.AppendLine("               }");
                tmpHTML.AppendLine("               break;");
                tmpHTML.AppendLine("       }");
                tmpHTML.AppendLine("   }");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                tmpHTML.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                tmpHTML.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                tmpHTML.AppendLine();
                tmpHTML.AppendLine("};");
                tmpHTML.AppendLine();
                // Touch start and end reuse the mouse handlers, and there is no touch counterpart
                // to mouseout.
                tmpHTML.AppendLine("asciizeichenkette.prototype.addMouseEventHandler = function(canv){");
                tmpHTML.AppendLine("   canv.onmousedown = this.mousedown;");
                tmpHTML.AppendLine("   canv.onmouseup = this.mouseup;");
                tmpHTML.AppendLine("   canv.onmouseout = this.mouseout;");
                tmpHTML.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                tmpHTML.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                tmpHTML.AppendLine("}");
                tmpHTML = null;
            }
            catch (Exception ex)
            {
                // Errors are recorded and cleared in the Visual Basic runtime's project error
                // state and are not rethrown.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Writes the markup for one field: a div header, then a script that creates a canvas of
        /// the field's size inside it and builds an asciizeichenkette instance at fieldIndex in
        /// fieldList. The script then copies the settings and addresses, attaches optional handlers
        /// and draws once. xOffset and yOffset shift the position, and the Offset_ parameters feed
        /// address strings that use picture offsets.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder result = null;
            String fontdef = string.Empty;
            String rotationdef = string.Empty;
            
            try { 
                result = new StringBuilder();
                fontdef = string.Empty;
                // The font is chosen by web language, clamped to the list: language 3 with two
                // fonts gives min(2, 1) = 1, and language 0 gives max(-1, 0) = 0. With no fonts
                // the index is still 0, the access throws, and the catch returns an empty string.
                Font currentFont = this.pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, this.pr_Sprache.Count - 1), 0)];
                if (currentFont.Bold) fontdef += "Bold ";
                if (currentFont.Italic) fontdef += "Italic ";
                // Produces a CSS font string such as 'Bold 10pt Arial' from a bold 10.5-point
                // Arial, because Math.Round rounds 10.5 to the even 10.
                fontdef += ((int)Math.Round(currentFont.Size)).ToString() + "pt ";
                fontdef += currentFont.Name;
                currentFont = null;
                switch (this.pr_winkel)
                {
                    case 1:
                        rotationdef = "_90";
                        break;
                    case 2:
                        rotationdef = "_180";
                        break;
                    case 3:
                        rotationdef = "_270";
                        break;
                    default:
                        rotationdef = string.Empty;
                        break;
                }
                var sb = result;
                // The script finds the div by the id Feld_ plus the index, so the header must
                // create it with that id.
                sb.AppendLine(this.getDIVHeader(fieldIndex, (this.Left + xOffset), (this.Top + yOffset), this.Width, this.Height, this.Eingabefeld));
                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
                sb.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
                sb.AppendLine("           div.appendChild(canvas);");
                sb.AppendLine();
                // The same fieldIndex is the key in fieldList, is stored in the instance, and goes
                // into the REGPV and CHECKAUTHORIZATION requests.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new asciizeichenkette(canvas);");
                // Booleans are lowercased because bool.ToString gives True or False, while the
                // script compares against 'true' and 'false'.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + this.pr_Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].ausrichtung = " + this.pr_Ausrichtung.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + this.pr_transparent.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + this.Effect.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].eingabefeld = '" + this.pr_Eingabefeld.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + this.pr_winkel.ToString() + ";");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + fontdef + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_color = '" + ColorTranslator.ToHtml(this.pr_backcolor.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_color = '" + ColorTranslator.ToHtml(this.pr_forecolor.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");
                // Without password handling, berechtigung keeps its script default of 0, so clicks
                // open input directly.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + this.pr_Passwort.ToString() + ";");

                // An address without bits is left out, so the script sees pvAdr as null and
                // neither registers it nor draws text.
                if (this.Adresse != null && this.Adresse.BitAnzahl > 0)
                {
                    // With picture offsets enabled, the three offset parameters are passed to
                    // ToWebRemoteString; otherwise the address string is built without them.
                    if (this.Adresse.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + this.Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureArrayOffset = '" + this.Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                {
                    if (this.StatusAdresse.BildOffset_Verwenden)
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString() + ");");

                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + this.StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + this.StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }
                // Mouse and touch handlers are attached only when the project allows web input and
                // this is an input field; otherwise the canvas only displays.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput && this.pr_Eingabefeld == true)
                {
                    sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");
                }
                // refresh draws the initial state straight away.
                sb.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
                sb.AppendLine("</script>");
                sb = null;
            }
            catch (Exception ex)
            {
                // On error, an empty string replaces the whole field's markup.
                ProjectData.SetProjectError(ex);
                string ex2 = string.Empty;
                ProjectData.ClearProjectError();
                return ex2;
            }
            finally
            {
                fontdef = null;
                rotationdef = null;
            }
            if (result != null) return result.ToString();
            return string.Empty;
        }
        #endregion

        /// <summary>
        /// Copies display settings from a template field, and only from a Feld_ASCII. For an
        /// existing field (existingField true), size, display mode, input flag and rotation stay as
        /// they are. Alignment, frame, colours, transparency, rounding, effect and font are always
        /// taken over. The font replaces the entry at index 0 that Sprache reads, or is added when
        /// pr_Sprache is still empty, as on a new field. Errors are logged and the
        /// remaining settings stay unchanged.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_ASCII)
                {
                    Feld_ASCII tmp2 = (Feld_ASCII)tmp;
                    if (existingField == false)
                    {
                        this.Width = tmp2.Width;
                        this.Height = tmp2.Height;
                        this.pr_Anzeige = tmp2.Anzeige;
                        this.pr_Eingabefeld = tmp2.Eingabefeld;
                        this.pr_winkel = tmp2.Winkel;
                    }
                    this.pr_Ausrichtung = tmp2.Ausrichtung;
                    this.pr_Mode3D = tmp2.Mode3D;
                    // The colours go through property setters and raise the change flag, while the
                    // other values are written straight into fields and raise none.
                    this.Back_Color = tmp2.Back_Color;
                    this.Fore_Color = tmp2.Fore_Color;
                    this.pr_transparent = tmp2.Transparent;
                    this.RoundCorners = tmp2.RoundCorners;
                    this.Effect = tmp2.Effect;
                    if (this.pr_Sprache.Count > 0)
                        this.pr_Sprache[0] = tmp2.Sprache;
                    else
                        this.pr_Sprache.Add(tmp2.Sprache);
                    tmp2 = null;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
                ProjectData.ClearProjectError();
            }
        }

    }
}
