/*
 * Implements a screen field that shows either a message text or a symbol image, edited through a
 * property grid and drawn by its own OnPaint. Every constructor hooks the size-change handler and
 * creates two-slot arrays for text numbers, symbol numbers and symbol names. The parameterless
 * constructor then copies settings from the project's default statistic field, while the
 * cOldFeldDaten constructor imports an older field record, converting colors, fonts and packed
 * parameters. Most setters mark the project as changed through GlobalFile.SetChangeFlag, and the
 * Mode3D, AnzeigeAls and Auto_Size setters can call CheckSize, which fits the control to the
 * cached symbol image. OnPaint reads the same state: the color list, the per-language font list,
 * the display mode and the 3D flag.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using ValvoTra.CustomPropertyGrid;
using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;
using System.Collections.Generic;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    public class Feld_MeldeStatistik : Feld
    {
        private PVADR pr_Adresse;
        private int pr_Passwort;
        /// <summary>
        /// When true, the control reserves a 2-pixel bevel on each side: CheckSize adds 4 to both
        /// dimensions and OnPaint insets the content by 2.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// 0 shows the message text and any value above 0 shows the symbol; the import constructor
        /// stores either 0 or 128.
        /// </summary>
        private int pr_AnzeigeAls;
        private string pr_Funktionstaste;
        private int pr_Winkel;
        private int pr_Ausrichtung;
        private int pr_lastWinkel; // letzten verwendete Drehung
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Colors in the order background, frame, text and bar; OnPaint reads indices 0 and 2, and
        /// setViewSettings copies four.
        /// </summary>
        private List<Color> pr_Farbwahl;
        private int[] pr_TextNR;
        /// <summary>
        /// Painting and sizing read only index 0. A negative number there means no symbol:
        /// CheckSize leaves the size alone and OnPaint draws no image.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Paths built from SymbolPath plus the two two-digit parts of the matching symbol number,
        /// as in the import constructor.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        [customCategory("*Darstellung")]
        [DisplayName("*Dars")]
        [PropertyOrder(11)]
        [customDescription("*Darstellung_desc")]
        [Editor(typeof(ViewEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public string Darstellung
        {
            get
            {
                return "...";
            }
        }
        [DisplayName("*BackgrndTransparent"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(99), customCategory("*Darstellung"), customDescription("*BackgrndTransparent_desc")]
        public bool Transparent
        {
            get
            {
                return pr_transparent;
            }
            set
            {
                // Only a real change marks the project as modified, so assigning the same value
                // again leaves the change flag untouched.
                if (value != pr_transparent)
                {
                    pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customCategory("*AdressInfo"), PropertyOrder(7), DisplayName("*Adresse")]
        [customDescription("*Adresse_desc")]
        public PVADR Adresse
        {
            get
            {
                return pr_Adresse;
            }
            set
            {
                // An address that fails the main-address restrictions for this field is silently
                // ignored: the old address stays and no change is flagged.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
                {
                    // With no current address, the incoming value keeps its own array index.
                    if (pr_Adresse != null)
                        // Array-Index darf nicht überschrieben werden
                        value.ArrayIndex = pr_Adresse.ArrayIndex;
                    pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [DisplayName("*GlbName"), customCategory("*AdressInfo"), customDescription("*AdressInfo_desc"), TypeConverter(typeof(PVNameConverter)), Editor(typeof(AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor)), PropertyOrder(8)]
        public string AdressInfo
        {
            get
            {
                // Read-only text taken from the address; empty while no address is set.
                if (pr_Adresse != null)
                {
                    return pr_Adresse.getInfo;
                }
                else
                {
                    return string.Empty;
                }
            }
        }
        [TypeConverter(typeof(BooleanConverter)), DisplayName("*Bild_Offset_verwenden"), PropertyOrder(9), customDescription("*Bild_Offset_verwenden_desc"), customCategory("*AdressInfo")]
        public bool Hauptadresse_Bild_Offset_verwenden
        {
            get
            {
                // Reads as false when there is no address, so the grid can show it before an
                // address exists.
                return pr_Adresse != null && pr_Adresse.BildOffset_Verwenden;
            }
            set
            {
                GlobalFile.SetChangeFlag(true);
                pr_Adresse.BildOffset_Verwenden = value;
            }
        }
        [DisplayName("*ArrayItem"), PropertyOrder(10), customDescription("*ArrayItem_desc"), customCategory("*AdressInfo")]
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
                // Range checks and storing happen in SetArrayGrenzen, which gets both the address
                // and the requested index by reference.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }
        [DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(11), customDescription("*Array_Offset_verwenden_desc"), customCategory("*AdressInfo")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
                if (pr_Adresse != null)
                {
                    return pr_Adresse.ArrayIndexOffset_Verwenden;
                }
                else
                {
                    // default is false here.
                    return default;
                }
            }
            set
            {
                // Without an address the value is dropped and no change is flagged.
                if (pr_Adresse != null)
                {
                    pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }
        [customDescription("*Berechtigung_desc"), DisplayName("*Passwort"), TypeConverter(typeof(PasswortConverter)), PropertyOrder(9), customCategory("*Verhalten")]
        public int Passwort
        {
            get
            {
                return pr_Passwort;
            }
            set
            {
                pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [DisplayName("*3DRahmen"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung"), customDescription("*3DRahmen_desc"), PropertyOrder(10)]
        public bool Mode3D
        {
            get
            {
                return pr_Mode3D;
            }
            set
            {
                pr_Mode3D = value;
                // Turning the bevel on or off changes the needed size by 4 pixels each way, so the
                // size is recomputed before the change is flagged.
                CheckSize();
                GlobalFile.SetChangeFlag(true);
            }
        }
        [customDescription("*AnzeigeAls_desc"), customCategory("*Darstellung"), DisplayName("*AnzeigeAls"), PropertyOrder(6), TypeConverter(typeof(AnzeigeConverter))]
        public int AnzeigeAls
        {
            get
            {
                return pr_AnzeigeAls;
            }
            set
            {
                pr_AnzeigeAls = value;
                // Only symbol mode has a size derived from an image; in text mode the current size
                // is kept.
                if (value > 0)
                {
                    CheckSize();
                }
                GlobalFile.SetChangeFlag(true);
            }
        }
        [PropertyOrder(12), customDescription("*Funktionstaste_desc"), Editor(typeof(ShortCutSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(ShortCutConverter)), customCategory("*Verhalten"), DisplayName("*Funktionstaste")]
        public string Funktionstaste
        {
            get
            {
                return pr_Funktionstaste;
            }
            set
            {
                pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [PropertyOrder(14), DisplayName("*Rotation"), customDescription("*Rotation_desc"), TypeConverter(typeof(RotationConverter)), customCategory("*Darstellung")]
        public int Winkel
        {
            get
            {
                return pr_Winkel;
            }
            set
            {
                pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// Hidden from the grid; OnPaint passes it as the alignment argument of
        /// DrawStringWordWrapped, and the parameterless and import constructors set it to 1.
        /// </summary>
        [DisplayName("*TextOrder"), TypeConverter(typeof(AusrichtungConverter)), Browsable(false), PropertyOrder(13), customCategory("*Darstellung"), customDescription("*Ausrichtung_desc")]
        public int Ausrichtung
        {
            get
            {
                return pr_Ausrichtung;
            }
            set
            {
                pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        [TypeConverter(typeof(BooleanConverter)), customDescription("*Auto_Size_desc"), customCategory("*Darstellung"), DisplayName("*Auto_Size"), PropertyOrder(8)]
        public virtual new bool Auto_Size
        {
            get
            {
                return pr_Autosize;
            }
            set
            {
                // Switching on resizes at once, but only when it is a real change and a symbol is
                // shown; switching off just stores false and keeps the current size. The change
                // flag is set in every case.
                if (value == true)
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
        /// <summary>
        /// Hooked to SizeChanged by every constructor, so while Auto_Size is on a resized field in
        /// symbol mode snaps back to its symbol size.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }
        /// <summary>
        /// Fits the control to the cached symbol when Auto_Size is on or Forceflag is true, and
        /// only in symbol mode with a symbol number of zero or more at index 0. Example: a 32 by 24
        /// image with Mode3D on gives 36 by 28.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag == true)
            {
                if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                {
                    var Bild = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    var h = Bild.Height;
                    var w = Bild.Width;
                    Bild = null;
                    if (pr_Mode3D == true)
                    {
                        h += 4;
                        w += 4;
                    }
                    // Only a real size change touches the control. Setting Width raises
                    // SizeChanged, which calls this method again; once both sides match, that
                    // nested call does nothing, so the calls stop.
                    if (Width != w || Height != h)
                    {
                        Width = w;
                        Height = h;
                        Invalidate();
                        // The open picture's markers are adjusted to the new size; with no open
                        // picture this step is skipped.
                        if (GlobalFile.frmMain0.currentPicture != null)
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                    }
                }
            }
        }
        [Browsable(false)]
        public List<Color> Farbwahl
        {
            get
            {
                return pr_Farbwahl;
            }
            set
            {
                pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// One font per project language; OnPaint indexes it with the current language number.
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
        /// IndexerName exposes this indexer as SymbolNr to other .NET languages; C# code uses it as
        /// this[i].
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index]
        {
            get
            {
                return pr_SymbolNR[index];
            }
            set
            {
                pr_SymbolNR[index] = value;
                pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
            }
        }
        public string get_SymbolName(int index)
        {
            return pr_SymbolName[index];
        }
        public void set_SymbolName(int index, string value)
        {
            pr_SymbolName[index] = value;
            GlobalFile.SetChangeFlag(true);
        }
        [Browsable(false)]
        public bool SymbolLoaded
        {
            get
            {
                return pr_SymbolLoaded;
            }
            // Unlike the other setters, this one does not mark the project as changed.
            set
            {
                pr_SymbolLoaded = value;
            }
        }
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
        /// Sets only the arrays and the picture number; pr_Adresse, pr_Farbwahl and
        /// pr_Funktionstaste stay unset, unlike in the parameterless constructor.
        /// </summary>
        public Feld_MeldeStatistik(int pic)
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            BildNr = pic;
        }
        /// <summary>
        /// Builds a new field from the project's default statistic field.
        /// </summary>
        public Feld_MeldeStatistik()
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            pr_Funktionstaste = "ohne";
            pr_Ausrichtung = 1;
            // setViewSettings runs last because it writes into the arrays created above; with
            // existingField false it also copies size, display mode, rotation and the text and
            // symbol numbers.
            setViewSettings(GlobalFile.fieldDefaults[(int)ValvoTra.UserSettings.NewFieldDefault.Statistik]);
        }
        /// <summary>
        /// Imports a field from an older record; many values go through the public setters, so
        /// these also set the change flag.
        /// </summary>
        public Feld_MeldeStatistik(cOldFeldDaten f) : base()
        {
            SizeChanged += Feld_Schalter_SizeChanged;
            pr_TextNR = new int[2];
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];

            // Allgemeine Einstellungen
            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // Two byte-sized text parameters form one number with parameter 5 as the high byte: 1
            // and 44 give 256 + 44 = 300.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0 to 15 fall back to 0.
            if (f.Layer >= 0 & f.Layer <= 15)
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
            // A zero address is set first so the Adresse setter has an array index to carry over,
            // and so the field still has an address if the imported one fails validation.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            // Goes through the getter, so the imported array item lands on whichever address was
            // kept.
            Adresse.ArrayIndex = f.ArrayItem;
            Passwort = f.PassWort;
            Mode3D = f.D3Darst != 0;
            // Only bit 7 is kept, so the mode becomes 0 for text or 128 for symbol.
            AnzeigeAls = f.get_TextPara(0) & 128;
            Funktionstaste = f.HotKey.TrimEnd();
            Winkel = f.Winkel;
            Ausrichtung = 1;
            {
                pr_Farbwahl = new List<Color>();
                var withBlock = pr_Farbwahl;
                // Hintergrund
                int Rot = (int)f[0];
                // The stored integer keeps red in its lowest byte, so after decoding, red and blue
                // are swapped and alpha is forced to 255; e.g. 0x0000FF becomes opaque red.
                var tmpColor = Color.FromArgb(Rot);
                withBlock.Add(Color.FromArgb(255, tmpColor.B, tmpColor.G, tmpColor.R));

                // Rahmen
                tmpColor = Color.FromArgb((int)f[1]);
                withBlock.Add(Color.FromArgb(255, tmpColor.B, tmpColor.G, tmpColor.R));

                // Text
                tmpColor = Color.FromArgb((int)f[2]);
                withBlock.Add(Color.FromArgb(255, tmpColor.B, tmpColor.G, tmpColor.R));

                // Balken
                tmpColor = Color.FromArgb((int)f[3]);
                withBlock.Add(Color.FromArgb(255, tmpColor.B, tmpColor.G, tmpColor.R));
            }
            BackColor = Farbwahl[0];
            // The record carries three fonts; each further project language gets a 10-point
            // generic sans serif font.
            for (int i = 0, loopTo = 2; i <= loopTo; i++)
                pr_Sprache.Add(f.getFont(i));
            if (GlobalFile.glbProject.LanguageCount > 3)
            {
                for (int i = 3, loopTo1 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo1; i++)
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
            }
            // The same bit decides whether the two vote values are text numbers or symbol numbers;
            // the other array keeps its zeros.
            if ((f.get_TextPara(0) & 128) == 0)
            {
                for (int i = 0, loopTo2 = pr_TextNR.Length - 1; i <= loopTo2; i++)
                    set_TextNr(i, f.get_TextVote(i));
            }
            else
            {
                for (int i = 0, loopTo3 = pr_SymbolNR.Length - 1; i <= loopTo3; i++)
                    this[i] = f.get_TextVote(i);
            }
            for (int i = 0, loopTo4 = pr_SymbolNR.Length - 1; i <= loopTo4; i++)
            {
                // Each symbol number is split into two decimal parts, each padded to two digits,
                // giving a path below SymbolPath: 1234 gives 12\34 and 507 gives 05\07.
                int tmpHbyte = this[i] / 100;
                int tmpLbyte = this[i] % 100;
                set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + tmpHbyte.ToString(), 2) + @"\" + Strings.Right("00" + tmpLbyte.ToString(), 2));
            }
            // Bit 6 of text parameter 0 turns on the transparent background; it is written to the
            // field directly, so no change flag is set.
            if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
            {
                pr_transparent = true;
            }
            // Assigned to the field directly, so no resize runs here.
            pr_Autosize = f.Auto_Size;
        }
        /// <summary>
        /// Paints the background, then either the text or the symbol inside the bevel area, then
        /// the 3D bevel, and calls the base method last.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            Graphics g;
            // A transparent field only sets BackColor and draws no background effect.
            if (pr_transparent)
            {
                BackColor = Color.Transparent;
            }
            else
            {
                g = pe.Graphics;
                DrawEffect(ref g, Effect, Width, Height, Farbwahl[0], Farbwahl[2]);
            }
            ForeColor = Farbwahl[2];
            int w = Width;
            int h = Height;
            int X = default;
            int Y = default;
            // Content is inset by 2 pixels on each side to leave room for the bevel drawn below.
            if (pr_Mode3D == true)
            {
                X = 2;
                Y = 2;
                w -= 4;
                h -= 4;
            }


            // Anzeige als Text
            if (AnzeigeAls == 0)
            {
                string Txt;
                try
                {
                    var Textliste = GlobalFile.glbProject.FieldTextList;
                    // The text key uses the language number plus one, while the font list below is
                    // indexed with the number unchanged.
                    TextKey TKey = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                    Txt = (string)Textliste[TKey]; // message Nr
                }
                catch (Exception)
                {
                    // Any failure, such as a missing key, shows FeldInfo instead.
                    Txt = FeldInfo;
                }

                g = pe.Graphics;
                int sprachIndex = GlobalFile.glbProject.AktuelleSprache;
                Font schrift = pr_Sprache[sprachIndex];
                DrawStringWordWrapped(ref g, Txt, X, Y, w, h, pr_Farbwahl[2], ref schrift, pr_Ausrichtung, pr_Winkel);
                // The font is passed by reference; whatever the draw call leaves in it is stored
                // back for the current language.
                pr_Sprache[sprachIndex] = schrift;
            }
            // Anzeige als Symbol/Bild
            else if (pr_SymbolNR[0] >= 0 & w > 0 & h > 0)
            {
                // Drawn only when a symbol number is set and the inset area is not empty; with
                // Mode3D on, a control 4 pixels wide or less shows no image.
                var Bild = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                GlobalFile.DrawImage(pe.Graphics, Bild, X, Y, w, h, false);
                Bild = null;
            }
            if (pr_Mode3D == true)
            {
                // Square or invalid corner settings get a plain two-line bevel: light lines left
                // and top, dark lines right and bottom.
                if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
                {
                    var FarbeHell = new Pen(GlobalFile.BorderColorLight);
                    var FarbeDunkel = new Pen(GlobalFile.BorderColorDark);
                    var FarbeHellHell = new Pen(GlobalFile.BorderColorLightLight);
                    var FarbeDunkelDunkel = new Pen(GlobalFile.BorderColorDarkDark);

                    // Grafiken zeichnen
                    // links
                    pe.Graphics.DrawLine(FarbeHell, 0, 0, 0, Height);
                    pe.Graphics.DrawLine(FarbeHellHell, 1, 0, 1, Height - 1);

                    // oben
                    pe.Graphics.DrawLine(FarbeHell, 0, 0, Width, 0);
                    pe.Graphics.DrawLine(FarbeHellHell, 1, 1, Width, 1);

                    // rechts
                    pe.Graphics.DrawLine(FarbeDunkel, Width - 2, 1, Width - 2, Height);
                    pe.Graphics.DrawLine(FarbeDunkelDunkel, Width - 1, 0, Width - 1, Height);

                    // unten
                    pe.Graphics.DrawLine(FarbeDunkel, 1, Height - 2, Width - 2, Height - 2);
                    pe.Graphics.DrawLine(FarbeDunkelDunkel, 0, Height - 1, Width, Height - 1);
                    // The pens are created on each paint and disposed here once the lines are
                    // drawn.
                    FarbeHell.Dispose();
                    FarbeDunkel.Dispose();
                    FarbeHellHell.Dispose();
                    FarbeDunkelDunkel.Dispose();
                    FarbeHell = null;
                    FarbeDunkel = null;
                    FarbeHellHell = null;
                    FarbeDunkelDunkel = null;
                }
                else
                {
                    // Rounded corners are drawn by DrawBorder_3D with wider pens.
                    var FarbeHell = new Pen(GlobalFile.BorderColorDark, 3f);
                    var FarbeDunkel = new Pen(GlobalFile.BorderColorLight, 3f);
                    var FarbeHellHell = new Pen(GlobalFile.BorderColorDarkDark, 2f);
                    var FarbeDunkelDunkel = new Pen(GlobalFile.BorderColorLightLight, 2f);
                    DrawBorder_3D(pe.Graphics, RoundCorners, FarbeDunkelDunkel, FarbeHellHell, FarbeDunkel, FarbeHell, Width, Height);
                    FarbeHell.Dispose();
                    FarbeDunkel.Dispose();
                    FarbeHellHell.Dispose();
                    FarbeDunkelDunkel.Dispose();
                    FarbeHell = null;
                    FarbeDunkel = null;
                    FarbeHellHell = null;
                    FarbeDunkelDunkel = null;
                }
            }
            base.OnPaint(pe);
        }
        public override string ToString()
        {
            // The type name shown to the user comes from the language resources.
            return GlobalFile.Language.GetString("*field_type_meldestatistik");
        }
        /// <summary>
        /// Copies appearance from another statistic field; a null or other field type is ignored.
        /// With existingField true, only the look is copied, and size, display mode, rotation and
        /// the text and symbol numbers stay as they are.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_MeldeStatistik)
                {
                    var source = (Feld_MeldeStatistik)tmp;
                    if (!existingField)
                    {
                        Width = source.Width;
                        Height = source.Height;
                        pr_AnzeigeAls = source.AnzeigeAls;
                        pr_Winkel = source.Winkel;
                        // Symbol names are rebuilt from the copied numbers in the same way as in
                        // the import constructor.
                        for (int i = 0, loopTo = pr_SymbolNR.Length - 1; i <= loopTo; i++)
                        {
                            pr_SymbolNR[i] = source[i];
                            pr_TextNR[i] = source.get_TextNr(i);
                            int tmpHbyte = this[i] / 100;
                            int tmpLbyte = this[i] % 100;
                            set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + tmpHbyte.ToString(), 2) + @"\" + Strings.Right("00" + tmpLbyte.ToString(), 2));
                        }
                    }
                    pr_Mode3D = source.Mode3D;
                    pr_transparent = source.Transparent;
                    RoundCorners = source.RoundCorners;
                    Effect = source.Effect;
                    pr_Farbwahl = new List<Color>();
                    // Exactly four colors are copied, so the source must hold at least four.
                    for (int i = 0, loopTo1 = 3; i <= loopTo1; i++)
                        pr_Farbwahl.Add(source.Farbwahl[i]);
                    BackColor = Farbwahl[0];
                    // The source's fonts replace the field's font list.
                    pr_Sprache = new List<Font>();
                    // The same Font objects are added, so both fields share them.
                    for (int i = 0, loopTo3 = source.Sprache.Count - 1; i <= loopTo3; i++)
                        pr_Sprache.Add(source.Sprache[i]);
                    // Each language the source has no font for gets a font built from that
                    // language's RemoteZusatz entry, or a 10-point generic sans serif font when
                    // the entry is null or empty.
                    if (GlobalFile.glbProject.LanguageCount > source.Sprache.Count)
                    {
                        for (int i = source.Sprache.Count, loopTo2 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo2; i++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[i] is not null && GlobalFile.glbProject.RemoteZusatz[i] != string.Empty)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0f));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so settings copied before the failure stay
                // in place.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
