/*
 * Provides the time field for the picture editor. It is a Feld whose properties appear in the
 * custom property grid, which paints a placeholder "00:00" in the designer, and which writes
 * JavaScript for the web remote view. Three process-variable addresses (the main value, a minimum
 * and a maximum) are held as PVADR objects; their setters validate the new address, keep its array
 * index and raise the global change flag. GetHTMLDefinition produces the shared script constructor
 * zeitfeld. GetHTML then writes per-field script that creates an instance, copies this field's
 * settings into it and draws it. At run time that script formats the value as hours:minutes,
 * clamps it to the min and max values, and offers input through a number pad.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Text;
using System.Windows.Forms;
using FB_Interfaces;
using ValvoTra.CustomPropertyGrid;
using CustomPropertyGridAttributes = ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    /// <summary>
    /// One instance stands for one placed time field. Its own settings live in the pr_ fields at
    /// the end of the class; position, layer, effect, rounding, fonts and the status address are
    /// inherited members of Feld.
    /// </summary>
    public class Feld_Zeit : Feld
    {
        #region Eigenschaften

        #region Nicht in Eigenschaftenliste

        // Attribut für Auto_Size wird nicht verwendet
        // Feld hat keine automatische Größenanpassung
        [Browsable(false)]
        public virtual Boolean Auto_Size { 
            // Reads and writes the inherited pr_Autosize. Browsable(false) keeps it out of the
            // property grid, so only code changes it.
            get { return pr_Autosize; }
            set { pr_Autosize = value; } 
        }

        #endregion

        // Transparent
        // Untergrundfarbe wird auf transparent gesetzt
        [CustomPropertyGridAttributes.PropertyOrder(99),
        CustomPropertyGridAttributes.customDescription("*BackgrndTransparent_desc"),
        CustomPropertyGridAttributes.customCategory("*Darstellung"),
        CustomPropertyGridAttributes.DisplayName("*BackgrndTransparent"),
        TypeConverter(typeof(BooleanConverter))]
        public bool Transparent
        {
            get { return pr_transparent; }
            set
            {
                // Unlike most setters in this class, this one raises the change flag only when the
                // value really differs, so assigning the same value leaves the project unmodified.
                if (value != pr_transparent) { pr_transparent = value; GlobalFile.SetChangeFlag(true); }
            }
        }

        // Winkel
        // Angabe, in welchem Winkel der Zeitwert auf der Anzeige angezeigt werden soll
        [CustomPropertyGridAttributes.customDescription("*Rotation_desc"),
        TypeConverter(typeof(RotationConverter)),
        CustomPropertyGridAttributes.DisplayName("*Rotation"),
        CustomPropertyGridAttributes.PropertyOrder(17),
        CustomPropertyGridAttributes.customCategory("*Darstellung")]
        public int Winkel
        {
            get { return pr_winkel; }
            set
            {
                // No range check is made. OnPaint and the web script rotate only for 1, 2 and 3;
                // any other value is drawn unrotated.
                pr_winkel = value; GlobalFile.SetChangeFlag(true);
            }
        }

        #region Darstellung der VB-Adresse in der HTML-Seite
        // PVADR

        // ########### PVADR - Hauptadresse
        // ########### ##########################

        // Adresse
        // Interne Prozessvariable (z.B. I3. B)
        [CustomPropertyGridAttributes.PropertyOrder(1),
        CustomPropertyGridAttributes.customCategory("*AdressInfo"),
        CustomPropertyGridAttributes.DisplayName("*Adresse"),
        CustomPropertyGridAttributes.customDescription("*Adresse_desc"),
        TypeConverter(typeof(PVConverter))]
        public PVADR Adresse
        {
            get { return pr_Adresse; }
            set
            {
                // The candidate is checked against the main-address restrictions for this field.
                // An invalid address is dropped without notice and the previous pr_Adresse stays
                // in place.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    // The array index is carried over from the current address, so choosing a new
                    // variable in the grid keeps the index set earlier: an old index of 3 stays 3
                    // on the new address. The constructors create placeholder addresses, so this
                    // copy also happens on the first assignment.
                    if (pr_Adresse != null)
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                
                    pr_Adresse = value;
                    // Only an accepted address reaches this point, and each accepted change marks
                    // the project as modified.
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        // AdressInfo
        // Anzeige der Inhalte der Prozessvariable
        [CustomPropertyGridAttributes.customCategory("*AdressInfo"),
        CustomPropertyGridAttributes.customDescription("*AdressInfo_desc"),
        TypeConverter(typeof(PVNameConverter)),
        Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.DisplayName("*GlbName"),
        CustomPropertyGridAttributes.PropertyOrder(2)]
        public string AdressInfo
        {
            get
            {
                // Returns the info text of the address, or an empty string when there is no
                // address, so the grid never receives null.
                if(pr_Adresse != null)
                    return pr_Adresse.getInfo;

                return String.Empty;
            }
        }

        // Hauptadresse_Bild_Offset_verwenden
        // Verwendung der angezeigten Bild-Nr. + pv-Offset
        [CustomPropertyGridAttributes.customDescription("*Bild_Offset_verwenden_desc"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.customCategory("*AdressInfo"),
        CustomPropertyGridAttributes.DisplayName("*Bild_Offset_verwenden"),
        CustomPropertyGridAttributes.PropertyOrder(3)]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            // The flag is held in two places: slot 0 of the inherited indexer, which the getter
            // reads, and BildOffset_Verwenden of the address, which GetHTML reads to decide
            // whether picture offsets go into the web address. The setter writes both so they stay
            // in step. Slots 1 and 2 serve the min and max addresses.
            get { return this[0]; }
            set { this[0] = value; GlobalFile.SetChangeFlag(true); pr_Adresse.BildOffset_Verwenden = value; }
        }

        // ########### PVADR - MinWertAdresse
        // ########### ########################

        // AdressInfoMin
        // Anzeige des Inhalts der Prozessvariable der minimalen Darstellung der Zeit
        [TypeConverter(typeof(PVNameConverter)),
        Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.customDescription("*AdressInfoMin_desc"),
        CustomPropertyGridAttributes.PropertyOrder(4),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMin"),
        CustomPropertyGridAttributes.DisplayName("*GlbName")]
        public string AdressInfoMin
        {
            get
            {
                // Same pattern as AdressInfo, applied to the min address.
                if (pr_MinWertAdresse != null)
                    return pr_MinWertAdresse.getInfo;

                return String.Empty;
            }
        }

        // Hauptadresse_ArrayIndex
        // Angabe vom Array-Index der Hauptadresse
        [CustomPropertyGridAttributes.customDescription("*ArrayItem_desc"),
        TypeConverter(typeof(ArrayIndex_Converter)),
        CustomPropertyGridAttributes.customCategory("*AdressInfo"),
        CustomPropertyGridAttributes.DisplayName("*ArrayItem"),
        CustomPropertyGridAttributes.PropertyOrder(4)]
        public int Hauptadresse_ArrayIndex
        {
            // Reports 0 when there is no address. The setter passes both the address and the
            // requested index by reference to SetArrayGrenzen, which decides what is stored.
            get { if (pr_Adresse != null) return pr_Adresse.ArrayIndex; return 0; }
            set { SetArrayGrenzen(ref pr_Adresse, ref value); }
        }

        // Array_Offset_verwenden
        // Verwendung des Array-Index-Offsets
        [CustomPropertyGridAttributes.customDescription("*Array_Offset_verwenden_desc"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.customCategory("*AdressInfo"),
        CustomPropertyGridAttributes.DisplayName("*Array_Offset_verwenden"),
        CustomPropertyGridAttributes.PropertyOrder(5)]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            // Stored only on the address object itself. Without an address the getter answers
            // false and the setter does nothing, not even raising the change flag.
            get { if(pr_Adresse != null) return pr_Adresse.ArrayIndexOffset_Verwenden; return false; }
            set
            {
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        // ########### PVADR - MaxWertAdresse
        // ########### ##########################

        // AddressInfoMax
        // Anzeige des Inhalts der Prozessvariable der maximalen Darstellung der Zeit
        [CustomPropertyGridAttributes.DisplayName("*GlbName"),
        CustomPropertyGridAttributes.PropertyOrder(6),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMax"),
        Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.customDescription("*AdressInfoMax_desc"),
        TypeConverter(typeof(PVNameConverter))]
        public string AdressInfoMax
        {
            get
            {
                // Same pattern as AdressInfo, applied to the max address.
                if (pr_MaxWertAdresse != null)
                    return pr_MaxWertAdresse.getInfo;

                return String.Empty;
            }
        }

        // MinWertAdresse
        // Interne Prozessvariable (z.B. I3. B), die die Minimum-Darstellung des Wertes beeinflusst
        [CustomPropertyGridAttributes.customDescription("*MinAdresse_desc"),
        CustomPropertyGridAttributes.PropertyOrder(3),
        CustomPropertyGridAttributes.DisplayName("*Adresse"),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMin")]
        public PVADR MinWertAdresse
        {
            get { return pr_MinWertAdresse; }
            set
            {
                // The min address is checked against the secondary-address restrictions
                // (AdressTyp.Nebenadresse) instead of the main ones. Otherwise it follows the
                // rules of Adresse: invalid input is ignored and the old array index is kept.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MinWertAdresse != null)
                        value.ArrayIndex = pr_MinWertAdresse.ArrayIndex;
                
                    pr_MinWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        // MinWertAdresse_Bild_Offset_verwenden
        // Verwendung der angezeigten Bild-Nr. + pv-Offset
        [CustomPropertyGridAttributes.customDescription("*Bild_Offset_verwenden_desc"),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMin"),
        CustomPropertyGridAttributes.PropertyOrder(5),
        CustomPropertyGridAttributes.DisplayName("*Bild_Offset_verwenden"),
        TypeConverter(typeof(BooleanConverter))]
        public bool MinWertAdresse_Bild_Offset_verwenden
        {
            // Uses slot 1 of the inherited indexer, and also writes the flag onto the min address
            // that GetHTML reads.
            get { return this[1]; }
            set { this[1] = value; GlobalFile.SetChangeFlag(true); pr_MinWertAdresse.BildOffset_Verwenden = value; }
        }

        // MinWertAdresse_ArrayIndex
        // Angabe vom Array-Index der minimalen Zeitdarstellung
        // Ist der Array-Index = -1, dann wird entweder der ArrayIndex der Hauptvariable
        // oder der berechnete ArrayIndex verwendet
        [CustomPropertyGridAttributes.customCategory("*AdressInfoMin"),
        CustomPropertyGridAttributes.PropertyOrder(6),
        CustomPropertyGridAttributes.DisplayName("*ArrayItem"),
        CustomPropertyGridAttributes.customDescription("*ArrayItem_desc")]
        public int MinWertAdresse_ArrayIndex
        {
            // Returns 0 without an address; the setter delegates to SetArrayGrenzen with the min
            // address by reference.
            get { if (pr_MinWertAdresse != null) return pr_MinWertAdresse.ArrayIndex; return 0; }
            set { SetArrayGrenzen(ref pr_MinWertAdresse, ref value); }
        }

        // ArrayIndexOffset_Verwenden
        // Verwendung des Array-Index-Offsets
        [CustomPropertyGridAttributes.customDescription("*Array_Offset_verwenden_desc"),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMin"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.PropertyOrder(7),
        CustomPropertyGridAttributes.DisplayName("*Array_Offset_verwenden")]
        public bool MinWertAdresse_ArrayIndexOffset_Verwenden
        {
            // Like the main address's offset flag, this is kept only on the address, and nothing
            // changes when the min address is null.
            get { if (pr_MinWertAdresse != null) return pr_MinWertAdresse.ArrayIndexOffset_Verwenden; return false; }
            set
            {
                if (pr_MinWertAdresse != null)
                {
                    pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        // ########### PVADR - MaxWertAdresse
        // ########### ##########################

        // MaxWertAdresse
        // Interne Prozessvariable (z.B. I3. B), die die Maximum-Darstellung des Wertes beeinflusst
        [CustomPropertyGridAttributes.DisplayName("*Adresse"),
        CustomPropertyGridAttributes.PropertyOrder(5),
        CustomPropertyGridAttributes.customDescription("*MaxAdresse_desc"),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMax")]
        public PVADR MaxWertAdresse
        {
            get { return pr_MaxWertAdresse; }
            set
            {
                // The max address uses the same secondary-address restrictions as the min address
                // and keeps its previous array index the same way.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
                {
                    if (pr_MaxWertAdresse != null)
                        value.ArrayIndex = pr_MaxWertAdresse.ArrayIndex;
                
                    pr_MaxWertAdresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        // MaxWertAdresse_Bild_Offset_verwenden
        // Verwendung der angezeigten Bild-Nr. + pv-Offset
        [CustomPropertyGridAttributes.customDescription("*Bild_Offset_verwenden_desc"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMax"),
        CustomPropertyGridAttributes.PropertyOrder(7),
        CustomPropertyGridAttributes.DisplayName("*Bild_Offset_verwenden")]
        public bool MaxWertAdresse_Bild_Offset_verwenden
        {
            // Uses slot 2 of the inherited indexer, and writes the flag onto the max address as
            // well.
            get { return this[2]; }
            set { this[2] = value; GlobalFile.SetChangeFlag(true); pr_MaxWertAdresse.BildOffset_Verwenden = value; }
        }

        // MaxWertAdresse_ArrayIndex
        // Angabe vom Array-Index der maximalen Zeitdarstellung
        // Ist der Array-Index = -1, dann wird entweder der ArrayIndex der Hauptvariable
        // oder der berechnete ArrayIndex verwendet
        [CustomPropertyGridAttributes.DisplayName("*ArrayItem"),
        CustomPropertyGridAttributes.PropertyOrder(8),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMax"),
        CustomPropertyGridAttributes.customDescription("*ArrayItem_desc")]
        public int MaxWertAdresse_ArrayIndex
        {
            // Returns 0 without an address; the setter delegates to SetArrayGrenzen with the max
            // address by reference.
            get { if (pr_MaxWertAdresse != null) return pr_MaxWertAdresse.ArrayIndex; return 0; }
            set { SetArrayGrenzen(ref pr_MaxWertAdresse, ref value); }
        }

        // MaxWertAdresse_ArrayIndexOffset_Verwenden
        // Verwendung des Array-Index-Offsets
        [CustomPropertyGridAttributes.customDescription("*Array_Offset_verwenden_desc"),
        CustomPropertyGridAttributes.customCategory("*AdressInfoMax"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.DisplayName("*Array_Offset_verwenden"),
        CustomPropertyGridAttributes.PropertyOrder(9)]
        public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
        {
            // Same null handling as the other offset flags: without a max address nothing is
            // stored and the change flag stays untouched.
            get { if (pr_MaxWertAdresse != null) return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden; return false; }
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

        // Teilung
        // Teilung für die Anzeige
        [CustomPropertyGridAttributes.customDescription("*ZeitTeilung_desc"),
        CustomPropertyGridAttributes.DisplayName("*ZeitTeilung"),
        TypeConverter(typeof(TeilungsConverter)),
        CustomPropertyGridAttributes.PropertyOrder(7),
        CustomPropertyGridAttributes.customCategory("*Verhalten")]
        public int Teilung
        {
            get { return pr_Teilung; }
            set
            {
                // 0 selects base 60 for the minutes, so a value of 125 shows as 02:05. Any other
                // value selects base 100, so 1230 shows as 12:30. The web script receives this
                // value as teilung.
                pr_Teilung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // Eingabefeld
        // Aktiviert, wenn vom Bediener Eingabe verwendet werden können
        [CustomPropertyGridAttributes.DisplayName("*Eingabefeld"),
        CustomPropertyGridAttributes.PropertyOrder(11),
        CustomPropertyGridAttributes.customDescription("*Eingabefeld_desc"),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.customCategory("*Verhalten")]
        public bool Eingabefeld
        {
            get { return pr_Eingabefeld; }
            set
            {
                // GetHTML attaches the mouse and touch handlers only when this is set and the
                // project allows web input. OnPaint and the script also pick the raised or sunken
                // border look from it.
                pr_Eingabefeld = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // Passwort
        // Berechtigung für das Anwählen des Objektes
        [CustomPropertyGridAttributes.DisplayName("*Passwort"),
        TypeConverter(typeof(PasswortConverter)),
        CustomPropertyGridAttributes.customCategory("*Verhalten"),
        CustomPropertyGridAttributes.customDescription("*Berechtigung_desc"),
        CustomPropertyGridAttributes.PropertyOrder(12)]
        public int Passwort
        {
            get { return pr_Passwort; }
            set
            {
                // Written to the script as berechtigung only when the project has password
                // management switched on. A value of 0 there lets a click open the number pad
                // directly; any other value first sends a CHECKAUTHORIZATION request.
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // Mode3D
        // Aktivierung des 3D-Rahmens bei Anzeige des Feldes
        [CustomPropertyGridAttributes.customDescription("*3DRahmen_desc"),
        CustomPropertyGridAttributes.PropertyOrder(13),
        TypeConverter(typeof(BooleanConverter)),
        CustomPropertyGridAttributes.customCategory("*Darstellung"),
        CustomPropertyGridAttributes.DisplayName("*3DRahmen")]
        public bool Mode3D
        {
            get { return pr_Mode3D; }
            set
            {
                // Selects the 3D border in OnPaint and the border3D flag of the web script.
                pr_Mode3D = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // Funktionstaste
        // Funktionstaste, die im Bild aktiv ist, wenn angeklickt wird und der Parameter
        // BD-Modus der TF387 /Lannetec-FB auf mit Funktionstasten steht
        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.PropertyOrder(17),
        CustomPropertyGridAttributes.customCategory("*Verhalten"),
        TypeConverter(typeof(ShortCutConverter)),
        CustomPropertyGridAttributes.customDescription("*Funktionstaste_desc"),
        CustomPropertyGridAttributes.DisplayName("*Funktionstaste")]
        public string Funktionstaste
        {
            get { return pr_Funktionstaste; }
            set
            {
                // The parameterless constructor sets "ohne"; the old-data constructor copies the
                // trimmed hot key.
                pr_Funktionstaste = value; GlobalFile.SetChangeFlag(true);
            }
        }

        // Sprache
        // Font-Einstellungen
        [CustomPropertyGridAttributes.PropertyOrder(14),
        CustomPropertyGridAttributes.customDescription("*Font_desc"),
        CustomPropertyGridAttributes.customCategory("*Darstellung"),
        CustomPropertyGridAttributes.DisplayName("*Font")]
        public Font Sprache
        {
            // Grid editing touches only entry 0 of the inherited font list. GetHTML can pick
            // another entry according to the web remote language.
            get { return pr_Sprache[0]; }
            set { pr_Sprache[0] = value; GlobalFile.SetChangeFlag(true); }
        }

        // Fore_Color
        // Aktuelle Vordergrundfarbe
        [CustomPropertyGridAttributes.PropertyOrder(15),
        CustomPropertyGridAttributes.customCategory("*Darstellung"),
        CustomPropertyGridAttributes.DisplayName("*ForeColor"),
        TypeConverter(typeof(CustomColorConverter)),
        Editor(typeof(CustomColorSelector), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.customDescription("*ForeColor_desc")]
        public CustomColor Fore_Color
        {
            get { return pr_forecolor; }
            set
            {
                // Used for the text, and as the second colour passed to the effect drawing in
                // OnPaint and in the script.
                pr_forecolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        // Back_Color
        // Aktuelle Hintergrundfarbe
        [CustomPropertyGridAttributes.PropertyOrder(16),
        CustomPropertyGridAttributes.DisplayName("*BackColor"),
        TypeConverter(typeof(CustomColorConverter)),
        Editor(typeof(CustomColorSelector), typeof(UITypeEditor)),
        CustomPropertyGridAttributes.customDescription("*BackColor_desc"),
        CustomPropertyGridAttributes.customCategory("*Darstellung")]
        public CustomColor Back_Color
        {
            get { return pr_backcolor; }
            set
            {
                // Used for the plain fill when the field is neither transparent nor drawn with an
                // effect; ToColor(true) is applied wherever it is painted or exported.
                pr_backcolor = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        #endregion

        #region Konstruktor

        // Konstruktor
        // Übergabe der Bild-Nr.
        public Feld_Zeit(int pic)
            : base()
        {
            // This constructor itself only sets the picture number and the three empty addresses;
            // it applies no defaults template.
            BildNr = pic;
            // The placeholder addresses are needed because the address setters copy ArrayIndex
            // from the current address and the Bild-Offset setters write to it directly.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
        }

        // weiterer allgemeiner Konstruktor
        public Feld_Zeit()
            : base()
        {
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            // Default hot key text for a new field.
            pr_Funktionstaste = "ohne";
            // Copies the view settings from an entry of the global field defaults; setViewSettings
            // ignores the entry unless it is a Feld_Zeit.
            setViewSettings(GlobalFile.fieldDefaults[6]);
        }

        // Konstruktor
        // Dateiaufbau Version < 4
        // Übergabe der alten Feldeinstellungen
        public Feld_Zeit(cOldFeldDaten f)
            : base()
        {
            // Loads a field from the older file layout (version below 4) by mapping each stored
            // value onto a property or field.
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Combines two text parameters as high and low byte: parameter 5 = 1 and parameter 4 =
            // 2 give 256 + 2 = 258.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0 to 15 fall back to 0, so a stored 20 becomes layer 0.
            if ((f.Layer >= 0) && (f.Layer <= 15))
                Layer = f.Layer;
            else
                Layer = 0;
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;
            FieldgroupableBlocked = f.FieldGroupableBlocked;
            // The placeholders must exist before the Adresse, MinWertAdresse and MaxWertAdresse
            // setters run, because those setters read the current ArrayIndex. If an old address
            // fails validation, the placeholder stays and the ArrayIndex lines below set its index
            // instead.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
            pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
            // Assigned through the property so the address is validated. This and the other
            // property setters used in this constructor each raise the change flag.
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            var tmp = f.get_TextPara(0);
            // When bit value 128 of text parameter 0 is set, Teilung becomes 1 (base-100 minutes);
            // otherwise pr_Teilung keeps its default of 0.
            if ((tmp & 128) > 0)
                Teilung = 1;

            MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
            MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
            // These run after the three address assignments because each setter had replaced the
            // new address's ArrayIndex with the placeholder's.
            Adresse.ArrayIndex = f.ArrayItem;
            MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
            MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
            if (f.EinFeld != 0)
                Eingabefeld = true;
            else
                Eingabefeld = false;

            Passwort = f.PassWort;

            if (f.D3Darst != 0)
                Mode3D = true;
            else
                Mode3D = false;

            Funktionstaste = f.HotKey.TrimEnd();

            // Color.FromArgb unpacks the stored integer into its bytes. The CustomColor is then
            // built with alpha 255, the blue byte first and the red byte last. A stored 0x000000FF
            // unpacks to blue 255 and becomes CustomColor(255, 255, 0, 0).
            var tmpColor = Color.FromArgb((int)f[0]);
            Back_Color = new CustomColor(255, tmpColor.B, tmpColor.G, tmpColor.R);

            tmpColor = Color.FromArgb((int)f[1]);
            Fore_Color = new CustomColor(255, tmpColor.B, tmpColor.G, tmpColor.R);

            // After the Add the font list has at least one entry, so index 0 can then be replaced
            // by the font read from the old data.
            pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
            pr_Sprache[0] =  f.getFont(0);

            // The bit tested by GlobalFile.IsBit16 at position 6 of text parameter 0 switches
            // transparency on directly in the field, bypassing the Transparent setter.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
                pr_transparent = true;

            // Text parameter 3 is taken as the angle without change; values outside 1 to 3 are
            // later painted unrotated.
            Winkel = f.get_TextPara(3);
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            // Runs last, when pr_Adresse already holds the loaded address, because SetArrayGrenzen
            // receives that address by reference.
            Hauptadresse_ArrayIndex = f.Offset_Array;
        }

        #endregion

        #region Funktionen

        // OnPaint
        // Zeichnet das Zeitfeld
        protected override void OnPaint(PaintEventArgs pe)
        {
            // Background order: transparency wins over everything, a plain fill needs Effect None,
            // and any other effect is drawn by the inherited DrawEffect with the back and fore
            // colours.
            if (pr_transparent == true)
                BackColor = Color.Transparent;
            else if(Effect == FieldEffect.None)
                BackColor = pr_backcolor.ToColor(true);
            else
            {
                var effectGraphics = pe.Graphics;
                DrawEffect(ref effectGraphics, Effect, Width, Height, pr_backcolor.ToColor(true), pr_forecolor.ToColor(true));
            }

            if (pr_Mode3D == true)
            {
                // Square corners, or a rounding value that RoundingInvalid rejects, get the
                // line-by-line border; all other rounding values go to DrawBorder_3D.
                if ((RoundCorners == 0 || RoundingInvalid(RoundCorners)))
                {
                    Pen borderPen;
                    Pen borderPen_2;
                    Pen borderPenLight;
                    Pen borderPenDark;

                    // An input field swaps the light and dark pens compared with a display field,
                    // so one looks raised and the other sunken. The web script does the same
                    // through the first argument of drawBorder.
                    if (pr_Eingabefeld == true)
                    {
                        borderPen = new Pen(GlobalFile.BorderColorLight, 1);
                        borderPen_2 = new Pen(GlobalFile.BorderColorDark, 1);
                        borderPenLight = new Pen(GlobalFile.BorderColorLightLight, 1);
                        borderPenDark = new Pen(GlobalFile.BorderColorDarkDark, 1);
                    }
                    else
                    {
                        borderPen = new Pen(GlobalFile.BorderColorDark, 1);
                        borderPen_2 = new Pen(GlobalFile.BorderColorLight, 1);
                        borderPenLight = new Pen(GlobalFile.BorderColorDarkDark, 1);
                        borderPenDark = new Pen(GlobalFile.BorderColorLightLight, 1);
                    }

                    // Draws two nested one-pixel frames. The outer lines run along x=0, y=0,
                    // x=Width-1 and y=Height-1, and the inner ones one pixel further in. Top and
                    // left use borderPen and borderPenLight; bottom and right use borderPen_2 and
                    // borderPenDark.
                    pe.Graphics.DrawLine(borderPen, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(borderPenLight, 1, 0, 1, Height - 1);
                    pe.Graphics.DrawLine(borderPen, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(borderPenLight, 1, 1, Width, 1);
                    pe.Graphics.DrawLine(borderPen_2, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(borderPenDark, Width - 1, 0, Width - 1, Height);
                    pe.Graphics.DrawLine(borderPen_2, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(borderPenDark, 0, Height - 1, Width, Height - 1);

                    // A new set of pens is created on every paint, so they are disposed right
                    // after drawing.
                    borderPen.Dispose();
                    borderPen_2.Dispose();
                    borderPenLight.Dispose();
                    borderPenDark.Dispose();
                    borderPen = null;
                    borderPen_2 = null;
                    borderPenLight = null;
                    borderPenDark = null;
                }
                else
                {
                    // Rounded borders use wider pens (3 and 2 pixels). The input-field case passes
                    // the same four pens to DrawBorder_3D in reversed order.
                    Pen borderPen = new Pen(GlobalFile.BorderColorDark, 3);
                    Pen borderPen_2 = new Pen(GlobalFile.BorderColorLight, 3);
                    Pen borderPenLight = new Pen(GlobalFile.BorderColorDarkDark, 2);
                    Pen borderPenDark = new Pen(GlobalFile.BorderColorLightLight, 2);

                    if (pr_Eingabefeld == true)
                        DrawBorder_3D(pe.Graphics, RoundCorners, borderPenDark, borderPenLight, borderPen_2, borderPen, Width, Height);
                    else
                        DrawBorder_3D(pe.Graphics, RoundCorners, borderPen, borderPen_2, borderPenLight, borderPenDark, Width, Height);

                    borderPen.Dispose();
                    borderPen_2.Dispose();
                    borderPenLight.Dispose();
                    borderPenDark.Dispose();
                    borderPen = null;
                    borderPen_2 = null;
                    borderPenLight = null;
                    borderPenDark = null;
                }
            }

            // The designer has no live value, so a fixed placeholder is drawn.
            string val = "00:00";
            SizeF msr;
            int valX;
            int valY;

            // Each case centres the text. For 1 and 3 the rotation swaps the axes, so the
            // horizontal offset uses Height and the vertical one uses Width. With Height 40 and a
            // measured text width of 30, valX = round((40 - 30) / 2) = 5.
            switch (pr_winkel)
            {
                case 1:
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valX = (int)Math.Round((Height - msr.Width) / 2f);
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valY = (int)Math.Round((Width - msr.Height) / 2f);
                    var tempGraphic = pe.Graphics;
                    // Moving the origin to the bottom-left corner and rotating by 270 degrees
                    // makes x run upwards along the left edge, so the text reads from bottom to
                    // top.
                    tempGraphic.TranslateTransform(0f, Height);
                    tempGraphic.RotateTransform(270);
                    tempGraphic.DrawString(val, Sprache, new SolidBrush(pr_forecolor.ToColor(true)),
                        valX, valY);
                    // tempGraphic is the same object as pe.Graphics, so the transform must be
                    // reset before base.OnPaint draws with it.
                    tempGraphic.ResetTransform();
                    tempGraphic = null;
                    break;
                case 2:
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valX = (int)Math.Round((Width - msr.Width) / 2f);
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valY = (int)Math.Round((Height - msr.Height) / 2f);
                    var tempGraphic2 = pe.Graphics;
                    // Moving the origin to the bottom-right corner and rotating by 180 degrees
                    // turns the text upside down while it stays centred in the same width and
                    // height.
                    tempGraphic2.TranslateTransform(Width, Height);
                    tempGraphic2.RotateTransform(180);
                    tempGraphic2.DrawString(val, Sprache, new SolidBrush(pr_forecolor.ToColor(true)),
                        valX, valY);
                    tempGraphic2.ResetTransform();
                    tempGraphic2 = null;
                    break;
                case 3:
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valX = (int)Math.Round((Height - msr.Width) / 2f);
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valY = (int)Math.Round((Width - msr.Height) / 2f);
                    var tempGraphic3 = pe.Graphics;
                    // Moving the origin to the top-right corner and rotating by 90 degrees makes x
                    // run downwards along the right edge. The transform is applied to pe.Graphics,
                    // which tempGraphic3 refers to, so the reset below undoes it.
                    pe.Graphics.TranslateTransform(Width, 0f);
                    pe.Graphics.RotateTransform(90);
                    tempGraphic3.DrawString(val, Sprache, new SolidBrush(pr_forecolor.ToColor(true)),
                        valX, valY);
                    tempGraphic3.ResetTransform();
                    tempGraphic3 = null;
                    break;
                // Angle 0 and every value other than 1, 2 or 3 draw horizontally without a
                // transform.
                default:
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valX = (int)Math.Round((Width - msr.Width) / 2f);
                    msr = pe.Graphics.MeasureString(val, Sprache);
                    valY = (int)Math.Round((Height - msr.Height) / 2f);
                    pe.Graphics.DrawString(val, Sprache, new SolidBrush(pr_forecolor.ToColor(true)), 
                                           valX, valY);
                    break;
            }
            val = null;

            // Base painting runs after the field's own drawing, on the reset coordinate system.
            base.OnPaint(pe);
        }

        // ToString
        // Anzeige des Feldtyps
        public override string ToString()
        {
            // Returns the localized type name looked up with the key *field_type_zeit instead of
            // the class name.
            return GlobalFile.Language.GetString("*field_type_zeit");
        }

        // HTML-Definition
        // Allgemeine Javascript-Definition des Objektes im HTML-Code(headers.js)
        // Funktion muss statisch definiert sein.
        public static string GetHTMLDefinition()
        {
            // Writes the script constructor zeitfeld that all time fields share. Each field's
            // GetHTML output creates an instance with new zeitfeld(canvas) and overwrites the
            // defaults set here.
            StringBuilder srcBuilder = null;

            try
            {
                srcBuilder = new StringBuilder();

                // srcB is only a short alias for the same builder.
                StringBuilder srcB = srcBuilder;

                //---------------------------
                srcB.AppendLine("var zeitfeld = function(canvas){");
                srcB.AppendLine();

                srcB.AppendLine("   var canv;");
                srcB.AppendLine("   var that = this;");

                srcB.AppendLine();
                // pvAdr, minAdr, maxAdr and statusAdr stay null unless GetHTML assigns them, and
                // every script path tests for null and bitanzahl > 0 before using them.
                srcB.AppendLine("   this.pvAdr = null;");
                srcB.AppendLine("   this.minAdr = null;");
                srcB.AppendLine("   this.maxAdr = null;");
                srcB.AppendLine("   this.winkel = 0;");
                // Flags are kept as the strings 'true' and 'false', matching the lower-cased C#
                // booleans that GetHTML writes.
                srcB.AppendLine("   this.eingabefeld = \'false\';");
                srcB.AppendLine("   this.border3D = \'false\';");
                srcB.AppendLine("   this.effekt = 'none';");
                srcB.AppendLine("   this.transparent = \'false\';");
                srcB.AppendLine("   this.bg_color = \'#000000\';");
                srcB.AppendLine("   this.fg_color = \'#00FF00\';");
                srcB.AppendLine("   this.font = '16px Arial';");
                srcB.AppendLine("   this.teilung = 60;");
                srcB.AppendLine("   this.berechtigung = 0;");
                srcB.AppendLine("   this.fieldIndex = 0;");
                srcB.AppendLine("   this.mouseDown = 'false';");
                srcB.AppendLine("   this.statusAdr = null;");

                srcB.AppendLine();
                srcB.AppendLine("   function constr(){");
                srcB.AppendLine("       canv = canvas;");
                srcB.AppendLine("   };constr();");

                srcB.AppendLine();
                // draw clears the canvas and repaints everything from the current state, in this
                // order: background, formatted value, border, then the status overlay.
                srcB.AppendLine("   this.draw = function(){");
                srcB.AppendLine("       var context = canv.getContext(\'2d\');");
                srcB.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");

                srcB.AppendLine();
                // Status bit value 4 ends drawing right after the clear, so the field shows
                // nothing.
                srcB.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                srcB.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                srcB.AppendLine("       }");

                // Same background rules as OnPaint: nothing when transparent, a plain fill for
                // effect 'none', and drawEffect otherwise.
                srcB.AppendLine("       if (this.transparent == \'false\'){");
                srcB.AppendLine("           if (this.effekt == \'none\'){");
                srcB.AppendLine("               context.fillStyle = this.bg_color;");
                srcB.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                srcB.AppendLine("           }else{");
                srcB.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                srcB.AppendLine("           }");
                srcB.AppendLine("       }");

                srcB.AppendLine();
                srcB.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0)){");
                srcB.AppendLine("           var txt = '';");
                // div is the base for the minutes: 60 by default and 100 when teilung is non-zero,
                // matching the Teilung property.
                srcB.AppendLine("           var div = 60;");
                srcB.AppendLine("           var value = this.pvAdr.wert;");

                srcB.AppendLine();
                srcB.AppendLine("           if (this.teilung != 0)");
                srcB.AppendLine("               div = 100;");

                srcB.AppendLine();
                // The value is clamped to the min and max values, each only when that address is
                // present with bitanzahl > 0. With min 0, max 1439 and a value of 1500, the shown
                // value is 1439.
                srcB.AppendLine("           if ((this.minAdr != null) && (this.minAdr.bitanzahl > 0))");
                srcB.AppendLine("               if (value < this.minAdr.wert)");
                srcB.AppendLine("                   value = this.minAdr.wert;");

                srcB.AppendLine();
                srcB.AppendLine("           if ((this.maxAdr != null) && (this.maxAdr.bitanzahl > 0))");
                srcB.AppendLine("               if (value > this.maxAdr.wert)");
                srcB.AppendLine("                   value = this.maxAdr.wert;");

                srcB.AppendLine();
                // Hours keep the sign and the truncated quotient; minutes keep the absolute
                // remainder. With div 60, 125 gives h '2' and m '5', padded to '02:05'. -65 gives
                // h '-1', already two characters and so not padded, and m 5, shown as '-1:05'.
                srcB.AppendLine("           var h = (value < 0 ? '-' : '') + Math.abs(parseInt(value / div, 10));");
                srcB.AppendLine("           var m = value % div;");
                srcB.AppendLine("           if (m < 0)");
                srcB.AppendLine("               m *= -1;");
                srcB.AppendLine("           m = '' + m;");

                srcB.AppendLine();
                // Padding only adds a leading zero to single characters, so a three-digit hour
                // such as '120' passes unchanged.
                srcB.AppendLine("           if (h.length < 2)");
                srcB.AppendLine("               h = '0' + h;");

                srcB.AppendLine();
                srcB.AppendLine("           if (m.length < 2)");
                srcB.AppendLine("               m = '0' + m;");

                srcB.AppendLine();
                srcB.AppendLine("           txt = h + ':' + m;");

                srcB.AppendLine();
                srcB.AppendLine("           if (txt != null && txt.length > 0){");
                srcB.AppendLine();
                srcB.AppendLine("               context.fillStyle = this.fg_color;");
                srcB.AppendLine("               context.font = this.font;");
                srcB.AppendLine("               context.textBaseline = 'middle';");
                srcB.AppendLine();
                // These w and h replace the hour string h, which is no longer needed once txt is
                // built; they hold the width and height available for centring.
                srcB.AppendLine("               var w = canv.width;");
                srcB.AppendLine("               var h = canv.height;");
                srcB.AppendLine();
                srcB.AppendLine("               switch (this.winkel){");
                // For the quarter turns the context is rotated about the canvas centre and w and h
                // are swapped, so the centre of the rotated box lands on the canvas centre. For a
                // 40 x 120 canvas at winkel 1, w becomes 120 and h 40, the origin moves to (20,
                // 60), rotates, moves by (-60, -20), and the text is drawn at (60, 20).
                srcB.AppendLine("                       case 1:");
                srcB.AppendLine("                               context.save();");
                srcB.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                srcB.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                srcB.AppendLine("                               w = canv.height;");
                srcB.AppendLine("                               h = canv.width;");
                srcB.AppendLine("                               context.translate(-w / 2, -h / 2);");
                srcB.AppendLine("                               break;");
                srcB.AppendLine("                       case 2:");
                srcB.AppendLine("                               context.save();");
                srcB.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                // A half turn keeps width and height, so no swap is needed here.
                srcB.AppendLine("                               context.rotate(-Math.PI);");
                srcB.AppendLine("                               context.translate(-w / 2, -h / 2);");
                srcB.AppendLine("                               break;");
                srcB.AppendLine("                       case 3:");
                srcB.AppendLine("                               context.save();");
                srcB.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                srcB.AppendLine("                               context.rotate(0.5 * Math.PI);");
                srcB.AppendLine("                               w = canv.height;");
                srcB.AppendLine("                               h = canv.width;");
                srcB.AppendLine("                               context.translate(-w / 2, -h / 2);");
                srcB.AppendLine("                               break;");
                srcB.AppendLine("               }");
                srcB.AppendLine();
                // With centre alignment and the middle baseline set above, the centre of the text
                // sits exactly at (w/2, h/2).
                srcB.AppendLine("               context.textAlign = 'center';");
                srcB.AppendLine("               context.fillText(txt, w / 2, h / 2);");
                srcB.AppendLine();
                // Only the rotated cases called save(), so restore() is paired with them and is
                // skipped for winkel 0.
                srcB.AppendLine("               if (this.winkel > 0)");
                srcB.AppendLine("                       context.restore();");
                srcB.AppendLine();
                srcB.AppendLine("           }");
                srcB.AppendLine("       }");
                srcB.AppendLine();
                // The border is drawn raised only for an input field that is not pressed. While
                // the mouse is down, or for a display field, it uses the other look, like the pen
                // swap in OnPaint.
                srcB.AppendLine("       if (this.border3D == \'true\')");
                srcB.AppendLine("           if (this.eingabefeld == \'true\' && this.mouseDown == \'false\')");
                srcB.AppendLine("               drawBorder(context, \'true\', canv.width, canv.height);");
                srcB.AppendLine("           else");
                srcB.AppendLine("               drawBorder(context, \'false\', canv.width, canv.height);");
                // Status bit values 8 or 16 lay the colour '#00000078' over the whole canvas after
                // everything else has been drawn.
                srcB.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                srcB.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                srcB.AppendLine("            context.fillStyle ='#00000078';");
                srcB.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                srcB.AppendLine("          }");
                srcB.AppendLine("       }");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // refresh simply redraws; GetHTML calls it once so the field shows its initial
                // state.
                srcB.AppendLine("   this.refresh = function(){");
                srcB.AppendLine("        this.draw();");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // initPV applies the picture, variable and array offsets to each present address
                // and registers them all in one message, but only when ws exists. With fieldIndex
                // 5 and only a main address, the message is 'REGPV$5$' followed by that address's
                // string. No message is sent when no address is present.
                srcB.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                srcB.AppendLine("       if (ws != null){");
                srcB.AppendLine("           var pvString = '';");
                srcB.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                srcB.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                srcB.AppendLine("               pvString += '$' + this.pvAdr.toString();");
                srcB.AppendLine("           }");
                srcB.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
                srcB.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                srcB.AppendLine("               pvString += '$' + this.minAdr.toString();");
                srcB.AppendLine("           }");
                srcB.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
                srcB.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                srcB.AppendLine("               pvString += '$' + this.maxAdr.toString();");
                srcB.AppendLine("           }");
                srcB.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                srcB.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                srcB.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                srcB.AppendLine("           }");
                srcB.AppendLine("           if (pvString != null && pvString.length > 0){");
                srcB.AppendLine("               ws.send(Ex(\'REGPV$\' + fieldIndex + pvString, yy));");
                srcB.AppendLine("           }");
                srcB.AppendLine("       }");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // UpdatePV accepts text of the form address=value and stores the value in the
                // first address whose toString matches. Text with no '=' or with more than one is
                // ignored. The main value keeps the received text; min, max and status are
                // converted with parseFloat.
                srcB.AppendLine("   this.UpdatePV = function(pvString){");
                srcB.AppendLine("       if (pvString != null && pvString.length > 0){");
                srcB.AppendLine("           var split = pvString.split(\'=\');");
                srcB.AppendLine("           if (split != null && split.length == 2){");
                srcB.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
                srcB.AppendLine("                   this.pvAdr.wert = split[1];");
                srcB.AppendLine("               else if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
                srcB.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
                srcB.AppendLine("               else if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
                srcB.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
                srcB.AppendLine("               else if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                srcB.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                srcB.AppendLine("           }");
                srcB.AppendLine("       }");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // setPV writes a new value to the main address with the fixed display type
                // FPmitVZ, as 'SETPV$<address>/FPmitVZ=<value>'. Without ws or a main address
                // nothing is sent.
                srcB.AppendLine("   this.setPV = function(val){");
                srcB.AppendLine("       var wert = val;");
                srcB.AppendLine("       var anzeige = \'FPmitVZ\';");
                srcB.AppendLine();
                srcB.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
                srcB.AppendLine("               ws.send(Ex(\'SETPV$\' + this.pvAdr.toString() + \'/\' + anzeige + \'=\' + wert, yy));");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // AccessGranted builds the bounds and current text for the number pad. Without min
                // or max addresses it uses -99:59 to 99:59 (-9959 to 9959) for base 60, and -00:01
                // to 23:59 (-1 to 2359) for base 100.
                srcB.AppendLine("   this.AccessGranted = function(){");
                srcB.AppendLine("                       var val = 0;");
                srcB.AppendLine("                       var minVal = -9959;");
                srcB.AppendLine("                       var maxVal = 9959;");
                srcB.AppendLine("                       var valTxt = '';");
                srcB.AppendLine("                       var minTxt = '-99:59';");
                srcB.AppendLine("                       var maxTxt = '99:59';");
                srcB.AppendLine("                       var h = '';");
                srcB.AppendLine("                       var m = '';");
                srcB.AppendLine("                       var div = 60;");

                srcB.AppendLine();
                srcB.AppendLine("                       if (that.teilung != 0){");
                srcB.AppendLine("                           div = 100;");
                srcB.AppendLine("                           minVal = -1;");
                srcB.AppendLine("                           maxVal = 2359;");
                srcB.AppendLine("                           minTxt = '-00:01';");
                srcB.AppendLine("                           maxTxt = '23:59';");
                srcB.AppendLine("                       }");

                srcB.AppendLine();
                // A present min or max address replaces the default bound with its live value,
                // formatted the same way draw formats the main value.
                srcB.AppendLine("                       if (that.minAdr != null && that.minAdr.bitanzahl > 0){");
                srcB.AppendLine("                           minVal= that.minAdr.wert;");
                srcB.AppendLine("                           h = (minVal < 0 ? '-' : '') + Math.abs(parseInt(minVal / div, 10));");
                srcB.AppendLine("                           m = minVal % div;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (m < 0)");
                srcB.AppendLine("                               m *= -1;");
                srcB.AppendLine("                           m = '' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (h.length < 2)");
                srcB.AppendLine("                               h = '0' + h;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (m.length < 2)");
                srcB.AppendLine("                               m = '0' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                           minTxt = h + ':' + m;");
                srcB.AppendLine("                       }");

                srcB.AppendLine();
                srcB.AppendLine("                       if (that.maxAdr != null && that.maxAdr.bitanzahl > 0){");
                srcB.AppendLine("                           maxVal = that.maxAdr.wert;");
                srcB.AppendLine("                           h = (maxVal < 0 ? '-' : '') + Math.abs(parseInt(maxVal / div, 10));");
                srcB.AppendLine("                           m = maxVal % div;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (m < 0)");
                srcB.AppendLine("                               m *= -1;");
                srcB.AppendLine("                           m = '' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (h.length < 2)");
                srcB.AppendLine("                               h = '0' + h;");

                srcB.AppendLine();
                srcB.AppendLine("                           if (m.length < 2)");
                srcB.AppendLine("                               m = '0' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                           maxTxt = h + ':' + m;");
                srcB.AppendLine("                       }");

                srcB.AppendLine();
                // The current value is formatted without clamping; ShowNumPad then gets the text,
                // the numeric bounds, this field, the type 'time', the bound texts and the minutes
                // base.
                srcB.AppendLine("                       val = that.pvAdr.wert;");
                srcB.AppendLine("                       h = (val < 0 ? '-' : '') + Math.abs(parseInt(val / div, 10));");
                srcB.AppendLine("                       m = val % div;");

                srcB.AppendLine();
                srcB.AppendLine("                       if (m < 0)");
                srcB.AppendLine("                           m *= -1;");
                srcB.AppendLine("                       m = '' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                       if (h.length < 2)");
                srcB.AppendLine("                           h = '0' + h;");

                srcB.AppendLine();
                srcB.AppendLine("                       if (m.length < 2)");
                srcB.AppendLine("                           m = '0' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                       valTxt = h + ':' + m;");

                srcB.AppendLine();
                srcB.AppendLine("                       ShowNumPad(valTxt, minVal, maxVal, that, 'time', minTxt, maxTxt, div);");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // mouseEvent refers to that because it runs as a canvas event handler, where this
                // is not the field. Status bit values 1 or 16 block all input.
                srcB.AppendLine("   function mouseEvent(e, type){");
                srcB.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                srcB.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                srcB.AppendLine("       }");
                srcB.AppendLine("       switch(type){");
                // On press the default browser handling is stopped, the pressed state is recorded
                // and the field is redrawn.
                srcB.AppendLine("           case 'down':");
                srcB.AppendLine("               e.preventDefault();");
                srcB.AppendLine("               that.mouseDown = 'true';");
                srcB.AppendLine("               if ( that.border3D ) that.draw();");
                srcB.AppendLine("               break;");
                // Release only acts after a press on this canvas. It redraws and, if a main
                // address is present, opens the pad directly for berechtigung 0, or otherwise
                // sends 'CHECKAUTHORIZATION$<berechtigung>$<fieldIndex>'.
                srcB.AppendLine("           case 'up':");
                srcB.AppendLine("               if (that.mouseDown == 'true'){");
                srcB.AppendLine("                   that.mouseDown = 'false';");
                srcB.AppendLine("                   if ( that.border3D ) that.draw();");
                srcB.AppendLine("                   if ( that.pvAdr != null && that.pvAdr.bitanzahl > 0 ){");
                srcB.AppendLine("                       if (that.berechtigung == 0)");
                srcB.AppendLine("                           that.AccessGranted();");
                srcB.AppendLine("                       else");
                srcB.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                srcB.AppendLine("                   }");
                srcB.AppendLine("               }");
                srcB.AppendLine("               break;");
                // Leaving the canvas while pressed cancels the press without opening the pad.
                srcB.AppendLine("           case 'out':");
                srcB.AppendLine("               if (that.mouseDown == 'true'){");
                srcB.AppendLine("                   that.mouseDown = 'false';");
                srcB.AppendLine("                   if (that.border3D == 'true') that.draw();");
                srcB.AppendLine("               }");
                srcB.AppendLine("               break;");
                srcB.AppendLine("       }");
                srcB.AppendLine("   }");

                srcB.AppendLine();
                // These handlers are closures around mouseEvent, so they can be assigned to the
                // canvas directly.
                srcB.AppendLine("   this.mousedown = function(e){mouseEvent(e,\'down\')};");
                srcB.AppendLine("   this.mouseup = function(e){mouseEvent(e,\'up\')};");
                srcB.AppendLine("   this.mouseout = function(e){mouseEvent(e,\'out\')};");

                srcB.AppendLine();
                srcB.AppendLine("};");

                srcB.AppendLine();
                // Defined on the prototype so every instance shares it; touchstart and touchend
                // reuse the press and release handlers on touch screens.
                srcB.AppendLine("zeitfeld.prototype.addMouseEventHandler = function(canv){");
                srcB.AppendLine("   canv.onmousedown = this.mousedown;");
                srcB.AppendLine("   canv.onmouseup = this.mouseup;");
                srcB.AppendLine("   canv.onmouseout = this.mouseout;");
                srcB.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                srcB.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                srcB.AppendLine("}");
                srcB = null;
                //---------------------------
            }
            catch (Exception ex)
            {
            }
            // Returns the collected script text; the builder is created as the first step inside
            // the try.
            return srcBuilder.ToString();
        }

        // GetHTML
        // Kompletter HTML-Code mit allen Anpassungen (DIV-Definitionen + canvas)
        // und Aufrufen inkl. Prozessdaten
        // optionale Parameter dienen dazu, einzelne Objekte in der Remote-Anzeige zu verschieben
        public override string GetHTML(Int32 fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0,
            int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            StringBuilder srcBuilder = null;
            string fontDescription = null;
            string rotationName = null;

            try
            {
                srcBuilder = new StringBuilder();
                fontDescription = String.Empty;

                // The font follows the web remote language: language - 1, clamped to the valid
                // indexes of the font list. Language 3 with two fonts picks index 1; language 0
                // gives -1 and therefore index 0.
                Font f = pr_Sprache[Math.Max((Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1)), 0)];
                if (f.Bold)
                    fontDescription += "Bold ";

                if (f.Italic)
                    fontDescription += "Italic ";

                // Builds a canvas font string such as 'Bold 12pt Arial'. The size is rounded, so
                // 11.6 becomes 12.
                fontDescription += (int)Math.Round(f.Size) + "pt ";
                fontDescription += f.Name;
                f = null;

                switch (pr_winkel)
                {
                    case 1:
                        rotationName = "_90";
                        break;
                    case 2:
                        rotationName = "_180";
                        break;
                    case 3:
                        rotationName = "_270";
                        break;
                    default:
                        rotationName = String.Empty;
                        break;
                }

                StringBuilder srcB = srcBuilder;
                //------------ DIV-Type
                srcB.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, Eingabefeld));

                srcB.AppendLine("<script>");
                srcB.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");

                //------------ JS-Aufruf
                srcB.AppendLine("           var canvas = document.createElement('canvas');");
                // The canvas gets the field's size in pixels, which the script uses for all
                // centring.
                srcB.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
                srcB.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
                srcB.AppendLine("           div.appendChild(canvas);");

                srcB.AppendLine();
                // The instance is created with the zeitfeld constructor from GetHTMLDefinition and
                // stored under fieldIndex, the index that also appears in REGPV and
                // CHECKAUTHORIZATION messages.
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new zeitfeld(canvas);");
                // Booleans are lower-cased to 'true' or 'false', and Effect is lower-cased, so
                // FieldEffect.None arrives as 'none', the value draw tests for.
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = \'" + pr_Mode3D.ToString().ToLower() + "\';");

                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = \'" + pr_transparent.ToString().ToLower() + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = \'" + Effect.ToString().ToLower() + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].eingabefeld = \'" + pr_Eingabefeld.ToString().ToLower() + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + pr_winkel.ToString() + ";");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = \'" + fontDescription + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_color = \'" + ColorTranslator.ToHtml(pr_backcolor.ToColor(true)) + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_color = \'" + ColorTranslator.ToHtml(pr_forecolor.ToColor(true)) + "\';");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].teilung = " + pr_Teilung.ToString() + ";");
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");

                // Without password management no berechtigung is written, so the script default of
                // 0 applies and a click opens the pad without an authorization request.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + pr_Passwort.ToString() + ";");

                // Only addresses with BitAnzahl > 0 are written, mirroring the bitanzahl checks in
                // the script. When BildOffset_Verwenden is set, the offsets passed to this call go
                // into the address string; otherwise the plain address is written. Both offset
                // flags are passed on as lower-case strings.
                if (this.Adresse != null && this.Adresse.BitAnzahl > 0)
                {
                    if (this.Adresse.BildOffset_Verwenden)
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString() + ");");

                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = \'" + this.Adresse.BildOffset_Verwenden.ToString().ToLower() + "\';");
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureArrayOffset = \'" + this.Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "\';");
                }

                // Same emission rules as the main address, stored as minAdr for clamping and the
                // lower pad bound.
                if (this.MinWertAdresse != null && this.MinWertAdresse.BitAnzahl > 0)
                {
                    if (this.MinWertAdresse.BildOffset_Verwenden)
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + this.MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr = new PVAdr(" + this.MinWertAdresse.ToWebRemoteString() + ");");

                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = \'" + this.MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "\';");
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureArrayOffset = \'" + this.MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "\';");
                }

                // Same emission rules again, stored as maxAdr for clamping and the upper pad
                // bound.
                if (this.MaxWertAdresse != null && this.MaxWertAdresse.BitAnzahl > 0)
                {
                    if (this.MaxWertAdresse.BildOffset_Verwenden)
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + this.MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr = new PVAdr(" + this.MaxWertAdresse.ToWebRemoteString() + ");");

                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = \'" + this.MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "\';");
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureArrayOffset = \'" + this.MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "\';");
                }

                // The inherited StatusAdresse is written the same way; its bits hide, dim or lock
                // the field in the script.
                if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
                {
                    if (this.StatusAdresse.BildOffset_Verwenden)
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    else
                        srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString() + ");");

                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = \'" + this.StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "\';");
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = \'" + this.StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "\';");
                }

                // Click and touch handlers are attached only when the project allows web input and
                // this is an input field; otherwise the field only displays.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput && pr_Eingabefeld)
                    srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");

                // Draws the initial state immediately.
                srcB.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");

                srcB.AppendLine("</script>");
                srcB = null;
            }
            catch (Exception ex)
            {
                // Any failure while building yields an empty string instead of a partial script.
                return String.Empty;
            }
            finally
            {
                fontDescription = null;
                rotationName = null;
            }

            return srcBuilder.ToString();
        }

        // SetView
        // Übernahme der Werte vom übergebenen Zeitfeld
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                // Only a Feld_Zeit template is taken over; any other type, or null, leaves the
                // field unchanged.
                if (tmp != null && tmp is Feld_Zeit)
                {
                    Feld_Zeit t = (Feld_Zeit)tmp;
                    // For an existing field, size, division, input flag and angle stay as they
                    // are; only the look is copied: 3D border, colours, transparency, corners,
                    // effect and first font.
                    if (!existingField)
                    {
                        Width = t.Width;
                        Height = t.Height;
                        pr_Teilung = t.Teilung;
                        pr_Eingabefeld = t.Eingabefeld;
                        pr_winkel = t.Winkel;
                    }
                    pr_Mode3D = t.Mode3D;
                    // The colour properties raise the change flag, while the values assigned
                    // straight to fields do not.
                    Back_Color = t.Back_Color;
                    Fore_Color = t.Fore_Color;
                    pr_transparent = t.Transparent;
                    RoundCorners = t.RoundCorners;
                    Effect = t.Effect;
                    // The template font replaces index 0, or is added when the list is empty.
                    if (pr_Sprache.Count > 0)
                        pr_Sprache[0] = t.Sprache;
                    else
                        pr_Sprache.Add(t.Sprache);
                    t = null;
                }
            }
            catch (Exception ex)
            {
                // Failures are logged, and the field keeps whatever had been copied before the
                // error.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        #endregion

        #region Private Felder

        /// <summary>
        /// Main, min and max addresses. Every constructor creates all three, and the property
        /// setters read or write them.
        /// </summary>
        PVADR pr_Adresse;
        /// <summary>
        /// 0 selects base-60 minutes; any other value selects base 100.
        /// </summary>
        int pr_Teilung;
        PVADR pr_MinWertAdresse;
        PVADR pr_MaxWertAdresse;
        Boolean pr_Eingabefeld;
        int pr_Passwort;
        Boolean pr_Mode3D;
        /// <summary>
        /// Hot key text; "ohne" is the default set by the parameterless constructor.
        /// </summary>
        String pr_Funktionstaste;

        /// <summary>
        /// When true, OnPaint and the script skip the background entirely.
        /// </summary>
        Boolean pr_transparent;
        CustomColor pr_backcolor;
        CustomColor pr_forecolor;
        /// <summary>
        /// 1, 2 and 3 select the three rotated layouts in OnPaint and in the script; any other
        /// value draws unrotated.
        /// </summary>
        int pr_winkel;

        #endregion
    }
}
