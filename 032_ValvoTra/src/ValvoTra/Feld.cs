/*
 * Provides the common base for editor fields: each one is a PictureBox placed on a picture. It
 * holds number, name, info text, layer, position, per-language fonts and a status address, and
 * shows most of them in a property grid through display, category and order attributes. Setters
 * that edit project data call GlobalFile.SetChangeFlag(true), and some of them also set the
 * control's own Changed flag. A 16-entry flag array can be read by index through the class indexer
 * or as a packed short bitmask, and the status address properties use entries 5 and 9 of it. The
 * base also writes an HTML placeholder div and paints gradient background effects, while
 * subclasses supply setViewSettings and may override sizing.
 */
using FB_Interfaces;
using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
using Browsable = System.ComponentModel.BrowsableAttribute;
using TypeConverter = System.ComponentModel.TypeConverterAttribute;
using Editor = System.ComponentModel.EditorAttribute;
using ExpandableObjectConverter = System.ComponentModel.ExpandableObjectConverter;

namespace ValvoTra {
    public abstract partial class Feld : PictureBox {
        /// <summary>
        /// Written by FeldNummer, which checks the value, and by f, which stores it without any
        /// check.
        /// </summary>
        protected int pr_Feldnummer;
        private string pr_Feldname;
        private string pr_FeldInfo;
        /// <summary>
        /// Info text number; getDIVHeader pairs it with the web remote language to look up the
        /// tooltip text.
        /// </summary>
        private int pr_InfoText;

        private bool pr_Changeflag;
        private bool pr_IsMarkiert;
        private int pr_Layer;
        private int pr_BildNr;
        private Point pr_BackupPosition;
        private Size pr_BackupSize;
        private bool pr_isFixed;
        private bool pr_FieldGroupableBlocked;
        private bool pr_isIntelliVDFMarked;
        /// <summary>
        /// One font per language position; the accessor methods below bound-check against its
        /// current count.
        /// </summary>
        public List<Font> pr_Sprache = new List<Font>();
        private int pr_RoundCorners;
        private FieldEffect pr_Effect;
        private PVADR pr_statusAdresse;
        private StatusBits pr_statusBits;
        public int[] RoundedRadius = new int[] { 1, 1, 1, 1 };
        public ArrayList[] RegionPoints = { new ArrayList(), new ArrayList(), new ArrayList(), new ArrayList() };
        public ArrayList[] BorderPoints = { new ArrayList(), new ArrayList(), new ArrayList(), new ArrayList() };

        public int pr_Offset_GR;
        public int pr_Offset_PV;
        public int pr_Offset_Array;
        public string pr_Offset_Station;
        public string pr_Offset_Datenbereich;
        public string pr_Offset_Offset;
        public bool pr_Autosize;

        //Grafikofffset
        bool[] pr_Bild_Offset_verwenden = new bool[16];
        /// <summary>
        /// Stores the flag only; unlike most setters here it does not raise the project change
        /// flag, and subclasses may override it.
        /// </summary>
        public virtual Boolean Auto_Size{
            get { return pr_Autosize; }
            set { pr_Autosize = value; }
        }


        public int getSpracheCount() {
            return pr_Sprache.Count;
        }

        /// <summary>
        /// Returns null for an index at or past the end; a negative index reaches the List indexer,
        /// which throws ArgumentOutOfRangeException.
        /// </summary>
        public Font getSprache(int index) {
            if (index < pr_Sprache.Count) return pr_Sprache[index];
            return null;
        }

        public void addSprache(Font f) {
            pr_Sprache.Add(f);
        }

        /// <summary>
        /// Out-of-range indices are ignored; the list never grows here, so new languages must go
        /// through addSprache.
        /// </summary>
        public void setSprache(int index, Font f) {
            if (index < pr_Sprache.Count) {
                pr_Sprache[index] = f;
            }
        }

        /// <summary>
        /// Keeps the first count fonts, and does nothing when count is below 3, so at least three
        /// entries always survive a trim; e.g. five fonts with count 3 removes indices 3 and 4.
        /// </summary>
        public void TrimSprache(int count) {
            if (count >= 3 && pr_Sprache.Count > count) {
                pr_Sprache.RemoveRange(count, pr_Sprache.Count - count);
            }
        }

        /// <summary>
        /// Builds an empty absolutely positioned div from the passed coordinates rather than the
        /// control's own bounds; e.g. index 7 at 10,20 sized 100x30 gives &lt;div id="Feld_7"
        /// style="position:absolute;left:10px;top:20px;width:100px;height:30px;"&gt;&lt;/div&gt;.
        /// </summary>
        public string getDIVHeader(int fieldindex, int x, int y, int width, int height, bool Eingabefeld = false) {
            string header = "<div id=\"Feld_" + fieldindex.ToString() + "\" style=\"position:absolute;left:" + x.ToString() + "px;top:" + y.ToString()
                + "px;width:" + width.ToString() + "px;height:" + height.ToString() + "px;";
            // The cursor rule is appended inside the style attribute, so it must come before the
            // closing quote is added.
            if (Eingabefeld) {
                header += "cursor:pointer;";
            }
            // Closes the style attribute so that an optional title attribute can follow as a
            // separate attribute.
            header += "\"";
            // A tooltip is added only when info texts are enabled for the project and the text for
            // this field's info text number exists in the web remote language. Text is inserted
            // HTML-encoded.
            if (GlobalFile.glbProject.useInfoText != 0) {
                TextKey key = new TextKey(InfoText, GlobalFile.glbProject.webRemoteSettings.language);
                string tooltip = Convert.ToString(GlobalFile.glbProject.InfoTextList[key]);
                // The title is skipped both when the lookup yields null and when it yields an
                // empty string.
                if (tooltip != null && tooltip.Length > 0) {
                    header += " title=\"" + System.Net.WebUtility.HtmlEncode(tooltip) + "\"";
                }
            }
            header += "></div>";
            return header;
        }

        /// <summary>
        /// The setter calls isValid on the incoming value with status-address restrictions and
        /// silently ignores values that fail it; a non-null value is therefore expected.
        /// </summary>
        [DisplayName("*Adresse"), TypeConverter(typeof(PVConverter)), PropertyOrder(1), customCategory("*StatusAdressInfo"), customDescription("*StatusAdresse_desc")]
        public virtual PVADR StatusAdresse {
            get { return pr_statusAdresse; }
            set {
                if (value.isValid(new PVRestrictions(this, AdressTyp.Statusadresse))) {
                    // Carries the previous address's array index onto the new one, so picking
                    // another address keeps the selected array element.
                    if (pr_statusAdresse != null) value.ArrayIndex = pr_statusAdresse.ArrayIndex;
                    pr_statusAdresse = value;
                    if (pr_statusAdresse != null) {
                        // StatusBits is rebuilt from the new GR and PV, replacing the old bits
                        // object.
                        pr_statusBits = new StatusBits(pr_statusAdresse.GR, pr_statusAdresse.PV);
                    } else {
                        pr_statusBits = new StatusBits(0, 0);
                    }
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Stored in entry 5 of the flag array (bit 32 of BildOffsetVerwenden) even without an
        /// address, and mirrored onto the status address when one exists.
        /// </summary>
        [DisplayName("*Bild_Offset_verwenden"), customDescription("*Bild_Offset_verwenden_desc"), customCategory("*StatusAdressInfo"), PropertyOrder(3), TypeConverter(typeof(BooleanConverter))]
        public bool StatusAdresse_Bild_Offset_verwenden {
            get { return this[5]; }
            set {
                this[5] = value;
                GlobalFile.SetChangeFlag(true);
                if (pr_statusAdresse != null) pr_statusAdresse.BildOffset_Verwenden = value;
            }
        }

        /// <summary>
        /// Read-only; yields an empty string while no status address is set.
        /// </summary>
        [customDescription("*StatusAdressInfo_desc"), customCategory("*StatusAdressInfo"), PropertyOrder(2), DisplayName("*GlbName"), Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(PVNameConverter))]
        public virtual string StatusAdressInfo {
            get { if (pr_statusAdresse != null) return pr_statusAdresse.getInfo; return string.Empty; }
        }
        [customDescription("*StatusBits_desc"), customCategory("*StatusAdressInfo"), PropertyOrder(4), DisplayName("*StatusBits"), TypeConverter(typeof(ExpandableObjectConverter))]
        public virtual StatusBits StatusBits {
            get { return pr_statusBits; }
        }
        /// <summary>
        /// The setter normalizes the value: when VDF is loaded a negative value is negated, and for
        /// a VDF entry with VariablenTyp 8 it is capped at that entry's Anzahl; e.g. -12 with
        /// Anzahl 10 becomes 12, then 10.
        /// </summary>
        [customDescription("*ArrayItem_desc"), customCategory("*StatusAdressInfo"), PropertyOrder(5), DisplayName("*ArrayItem")]
        public int StatusAdresse_ArrayIndex {
            get { if (pr_statusAdresse != null) return pr_statusAdresse.ArrayIndex; return 0; }
            set {
                try {
                    if (GlobalFile.glbProject.VDF != null) {
                        if (value < 0) value *= -1;
                        if (GlobalFile.glbProject.VDF[pr_statusAdresse.GR, pr_statusAdresse.PV].VariablenTyp == 8) {
                            int anzahl = GlobalFile.glbProject.VDF[pr_statusAdresse.GR, pr_statusAdresse.PV].Anzahl;
                            if (value > anzahl) {
                                value = anzahl;
                            }
                        }
                    }
                }
                catch (Exception) {
                }
                // Negation only happens when VDF is loaded, so without it negatives fall to 0
                // instead; e.g. -3 becomes 3 with VDF loaded but 0 without.
                if (value < 0) value = 0;
                // Without a status address the value is dropped and no change is flagged.
                if (pr_statusAdresse != null) {
                    pr_statusAdresse.ArrayIndex = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// Uses entry 9 of the flag array; while no status address exists the getter reports false
        /// and the setter changes nothing.
        /// </summary>
        [customDescription("*Array_Offset_verwenden_desc"), DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customCategory("*StatusAdressInfo"), PropertyOrder(6)]
        public bool StatusAdresse_ArrayIndexOffset_Verwenden { 
            get{
                if (pr_statusAdresse != null) {
                    return this[9];
                }
                return false;
            }
            set {
                if (pr_statusAdresse != null) {
                    this[9] = value;
                    pr_statusAdresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// The setter silently rejects negative numbers and numbers that an entry in
        /// fieldProperties already has on the same BildNr; e.g. with field 4 present on picture 2,
        /// setting 4 on a picture-2 field is ignored.
        /// </summary>
        [customDescription("*FeldNummer_desc"), customCategory("*Allgemein"), DisplayName("*FeldNummer"), PropertyOrder(1)]
        public int FeldNummer {
            get {
                return pr_Feldnummer;
            }
            set {
                if (value < 0) return;

                if (GlobalFile.glbProject.fieldProperties != null)
                    foreach (var @field in GlobalFile.glbProject.fieldProperties) {
                        if (@field.BildNr == BildNr && @field.FeldNummer == value)
                            return;
                    }
                pr_Feldnummer = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Reads and writes pr_Feldnummer directly, with no range or uniqueness check and no change
        /// flag.
        /// </summary>
        [Browsable(false)]
        public int f {
            get { return pr_Feldnummer; }
            set { pr_Feldnummer = value; }
        }

        /// <summary>
        /// Per-control flag, separate from the project-wide flag set through
        /// GlobalFile.SetChangeFlag; assigning it does not touch the global one.
        /// </summary>
        [Browsable(false)]
        public Boolean Changed {
            get {
                return pr_Changeflag;
            }
            set {
                pr_Changeflag = value;
            }
        }

        [DisplayName("*Feldname"), PropertyOrder(2), customCategory("*Allgemein"), customDescription("*Feldname_desc")]
        public string FeldName {
            get {
                return pr_Feldname;
            }
            set {
                pr_Feldname = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [Browsable(false)]
        public Size BackupSize {
            get { return pr_BackupSize; }
            set {
                pr_BackupSize = value;
            }
        }

        /// <summary>
        /// Empty in the base class; subclasses override it to adjust their size, with Forceflag
        /// passed through to them.
        /// </summary>
        public virtual void CheckSize(bool Forceflag = false) {

        }

        /// <summary>
        /// Shows whatever ToString returns, so each subclass's ToString decides the type text seen
        /// in the grid.
        /// </summary>
        [customCategory("*Allgemein"), DisplayName("*FeldTyp"), customDescription("*FeldTyp_desc"), Editor(typeof(CustomPropertyGrid.fieldTypeConvert), typeof(System.Drawing.Design.UITypeEditor)), PropertyOrder(3)]
        public virtual string Feldtyp {
            get {
                return this.ToString();
            }
        }

        [Browsable(false)]
        public string FeldInfo {
            get {
                return pr_FeldInfo;
            }
        }

        [Browsable(false)]
        public Point BackupPosition {
            get { return pr_BackupPosition; }
            set {
                pr_BackupPosition = value;
            }
        }

        [Browsable(false)]
        public Boolean IsIntelliVDFMarked {
            get { return pr_isIntelliVDFMarked; }
            set { pr_isIntelliVDFMarked = value; }
        }

        /// <summary>
        /// The number chosen here is resolved against the project's info text list when the web div
        /// is written.
        /// </summary>
        [DisplayName("*InfoText"), customCategory("*Allgemein"), customDescription("*InfoText_desc"), PropertyOrder(9), Editor(typeof(CustomPropertyGrid.InfoTextSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(InfoTextConverter))]
        public virtual int InfoText {
            get {
                return pr_InfoText;
            }
            set {
                pr_InfoText = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Assigns the four bounds one at a time and raises both the project flag and the control's
        /// Changed flag.
        /// </summary>
        [Browsable(false)]
        public virtual Rectangle Position {
            get {
                return new Rectangle(Left, Top, Width, Height);
            }
            set {
                Left = value.Left;
                Top = value.Top;
                Width = value.Width;
                Height = value.Height;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }

        /// <summary>
        /// Raises both flags; YPos, FieldWidth and FieldHeight below raise only the project flag.
        /// </summary>
        [DisplayName("*FeldXPos"), PropertyOrder(4), customCategory("*Allgemein"), customDescription("*FeldXPos_desc")]
        public int XPos {
            get {
                return Left;
            }
            set {
                Left = value;
                Changed = true;
                GlobalFile.SetChangeFlag(true);
                Changed = true;
            }
        }

        [DisplayName("*FeldYPos"), PropertyOrder(5), customDescription("*FeldYPos_desc"), customCategory("*Allgemein")]
        public int YPos {
            get {
                return Top;
            }
            set {
                Top = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Virtual so that field types with constrained sizes can override how width is applied.
        /// </summary>
        [DisplayName("*FeldBreite"), PropertyOrder(6), customDescription("*FeldBreite_desc"), customCategory("*Allgemein")]
        public virtual int FieldWidth {
            get {
                return Width;
            }
            set {
                Width = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [DisplayName("*FeldHöhe"), PropertyOrder(7), customDescription("*FeldHöhe_desc"), customCategory("*Allgemein")]
        public virtual int FieldHeight {
            get {
                return Height;
            }
            set {
                Height = value;
                GlobalFile.SetChangeFlag(true);
            }
        }
        /// <summary>
        /// IndexerName gives the indexer the property name Bild_Offset_verwenden instead of Item;
        /// valid indices are 0 to 15, others throw IndexOutOfRangeException.
        /// </summary>
        [IndexerName("Bild_Offset_verwenden")]
        public bool this[int index]
        {
            get {
                return pr_Bild_Offset_verwenden[index];
            }
            set {
                pr_Bild_Offset_verwenden[index] = value;
            }
        }

        /// <summary>
        /// Packs the 16 flags into one short, entry i adding 2^i; e.g. entries 0 and 5 set give 1 +
        /// 32 = 33.
        /// </summary>
        [Browsable(false)]
        public short BildOffsetVerwenden {
            get {
                short outp = 0;
                try {
                    for (int i = 0; i <= pr_Bild_Offset_verwenden.Length - 1; i++) {
                        // With entry 15 set the sum reaches at least 32768, the checked cast
                        // throws OverflowException, and the catch makes the getter return 0.
                        if (pr_Bild_Offset_verwenden[i]) outp = checked((short)Math.Round(outp + Math.Pow(2, (double)i)));
                    }
                    return outp;

                }
                catch (Exception) {
                }

                return 0;

            }
            set {

                // Every one of the 16 entries is overwritten from bit i of the value, so 33 sets
                // entries 0 and 5 and clears the rest; a negative short has bit 15 set and turns
                // entry 15 on.
                try {
                    for (int i = 0; i <= pr_Bild_Offset_verwenden.Length - 1; i++) {
                        if ((value & ((long)Math.Round(Math.Pow(2, i)))) != 0) {
                            pr_Bild_Offset_verwenden[i] = true;
                        } else {
                            pr_Bild_Offset_verwenden[i] = false;
                        }
                    }
                }
                catch (Exception) {
                }
            }
        }

        [Browsable(false)]
        public Boolean isMarkiert {
            get {
                return pr_IsMarkiert;
            }
            set {
                pr_IsMarkiert = value;
            }
        }

        /// <summary>
        /// Picture number; FeldNummer uses it for its uniqueness check and isFixed uses it to find
        /// the loaded picture.
        /// </summary>
        [Browsable(false)]
        public int BildNr {
            get {
                return pr_BildNr;
            }
            set {
                pr_BildNr = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Only 0 to 15 are accepted; anything else is ignored without changing the flag.
        /// </summary>
        [DisplayName("*Layer"), PropertyOrder(8), TypeConverter(typeof(LayerConverter)), customCategory("*Allgemein"), customDescription("*Layer_desc")]
        public virtual int Layer {
            get {
                return pr_Layer;
            }
            set {
                if (value < 16 && value >= 0) {
                    pr_Layer = value;
                    GlobalFile.SetChangeFlag(true);
                }
            }
        }

        /// <summary>
        /// When the picture for BildNr is loaded, its fixedFieldCount goes up by one when true is
        /// assigned and down by one when false is assigned; the flag itself is stored either way.
        /// </summary>
        [DisplayName("*Fixiert"), customCategory("*Verhalten"), customDescription("*Fixiert_desc"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(99)]
        public bool isFixed {
            get {
                return pr_isFixed;
            }
            set {
                FrmBild temp = GlobalFile.frmMain0.getLoadedPicture(BildNr);
                if (temp != null) {
                    if (value) {
                        temp.fixedFieldCount++;
                    } else {
                        temp.fixedFieldCount--;
                    }
                }
                temp = null;
                pr_isFixed = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        [DisplayName("*Feldgruppierbargesperrt"), customDescription("*Feldgruppierbargesperrt_desc"), PropertyOrder(100), TypeConverter(typeof(BooleanConverter)), customCategory("*Verhalten")]
        public Boolean FieldgroupableBlocked {
            get {
                return pr_FieldGroupableBlocked;
            }
            set {
                pr_FieldGroupableBlocked = value;
                GlobalFile.SetChangeFlag(true);
            }
        }

        /// <summary>
        /// Flags are raised only when the value actually changes, so assigning the current value
        /// does not mark the project as changed.
        /// </summary>
        [DisplayName("*RoundedCorners"), TypeConverter(typeof(RoundCornersConverter)), PropertyOrder(98), customDescription("*RoundedCorners_desc"), customCategory("*Darstellung")]
        public virtual int RoundCorners {
            get {
                return pr_RoundCorners;
            }
            set {
                if (value != pr_RoundCorners) {
                    pr_RoundCorners = value;
                    GlobalFile.SetChangeFlag(true);
                    Changed = true;
                }
            }
        }

        /// <summary>
        /// Same rule as RoundCorners: reassigning the current effect leaves both change flags
        /// alone.
        /// </summary>
        [DisplayName("*FieldEffect"), TypeConverter(typeof(EffectConverter)), PropertyOrder(97), customDescription("*FieldEffect_desc"), customCategory("*Darstellung")]
        public virtual FieldEffect Effect {
            get {
                return pr_Effect;
            }
            set {
                if (value != pr_Effect) {
                    pr_Effect = value;
                    GlobalFile.SetChangeFlag(true);
                    Changed = true;
                }
            }
        }

        private bool painted;

        private IntPtr _region;
        /// <summary>
        /// Each concrete field type must implement this.
        /// </summary>
        public abstract void setViewSettings(Feld tmp, bool existingField = false);


        /// <summary>
        /// These values match the combine modes of the GDI CombineRgn function.
        /// </summary>
        public const int RGN_AND = 1;
        public const int RGN_OR = 2;
        public const int RGN_XOR = 3;
        public const int RGN_DIFF = 4;
        public const int RGN_COPY = 5;
        /// <summary>
        /// Returns true for every type outside the fifteen listed; because of the is checks,
        /// subclasses of a listed type also return false.
        /// </summary>
        public bool HasMultipleFonts() {
            if (!(this is Feld_Dezimal) &&
                !(this is Feld_AnalogBalken) &&
                !(this is Feld_Zeit) &&
                !(this is Feld_Datum) &&
                !(this is Feld_ASCII) &&
                !(this is Feld_KreisZeiger) &&
                !(this is Feld_FormFarbSchalter) &&
                !(this is Feld_SymbolAnimation) &&
                !(this is Feld_Tabelle) &&
                !(this is Feld_LinienDiagramm) &&
                !(this is Feld_LinienAnimation) &&
                !(this is Feld_ProFormat) &&
                !(this is Feld_BildFormat) &&
                !(this is Feld_Protokollblock) &&
                !(this is Feld_Media)) {
                return true;
            }
            return false;
        }


        /// <summary>
        /// Paints a w by h background on g in horizontal Gradient bands that start at y -1; fCol is
        /// used only by Emboss, and special colors take their band colors from GetColors.
        /// </summary>
        public void DrawEffect(ref Graphics g, FieldEffect e, int w, int h, Color bCol, Color fCol) {
            switch (e) {
                // With h = 90 the bands are 30 high at y -1 and y 60, so the middle third keeps
                // the cleared bCol.
                case FieldEffect.Emboss:
                    g.Clear(bCol);
                    Gradient(g, 0, -1, w, (int)Math.Round(h / 3.0), bCol, BrightnessColor(fCol, 80), 0);
                    Gradient(g, 0, (int)Math.Round(h / 3.0 * 2.0), w, (int)Math.Round(h / 3.0), BrightnessColor(fCol, 80), bCol, 0);
                    break;
                // No Clear here: two half-height bands cover the area, and a special color with
                // fewer than four colors falls back to a plain bCol fill; e.g. h = 100 gives bands
                // at y -1 and y 50, each 50 high.
                case FieldEffect.combined:
                    if (IsSpecialColor(bCol)) {
                        Color[] col = GetColors(bCol, e);
                        if (col != null && col.Length >= 4) {
                            Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), col[0], col[1], 0);
                            Gradient(g, 0, (int)Math.Round(h / 2.0), w, (int)Math.Round(h / 2.0), col[2], col[3], 0);
                        } else g.Clear(bCol);
                        col = null;
                    } else {
                        Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), BrightnessColor(bCol, 80), BrightnessColor(bCol, 150), 0);
                        Gradient(g, 0, (int)Math.Round(h / 2.0), w, (int)Math.Round(h / 2.0), BrightnessColor(bCol, 150), BrightnessColor(bCol, 70), 0);
                    }
                    break;
                // Top and bottom thirds are painted with the same two colors in swapped order, and
                // the middle third stays as cleared bCol.
                case FieldEffect.BallColors:
                    g.Clear(bCol);
                    if (IsSpecialColor(bCol)) {
                        Color[] col = GetColors(bCol, e);
                        if (col != null && col.Length >= 1) {
                            Gradient(g, 0, -1, w, (int)Math.Round(h / 3.0), bCol, col[0], 0);
                            Gradient(g, 0, (int)Math.Round(h / 3.0 * 2.0), w, (int)Math.Round(h / 3.0), col[0], bCol, 0);
                        }
                        col = null;
                    } else {
                        Gradient(g, 0, -1, w, (int)Math.Round(h / 3.0), bCol, BrightnessColor(bCol, 180), 0);
                        Gradient(g, 0, (int)Math.Round(h / 3.0 * 2.0), w, (int)Math.Round(h / 3.0), BrightnessColor(bCol, 180), bCol, 0);
                    }
                    break;
                // The two halves use the same pair of colors in swapped order, so the lower half
                // mirrors the upper.
                case FieldEffect.Fire:
                    g.Clear(bCol);
                    if (IsSpecialColor(bCol)) {
                        Color[] col = GetColors(bCol, e);
                        if (col != null && col.Length >= 1) {
                            Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), col[0], bCol, 0);
                            Gradient(g, 0, (int)Math.Round(h / 2.0), w, (int)Math.Round(h / 2.0), bCol, col[0], 0);
                        }
                        col = null;
                    } else {
                        Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), BrightnessColor(bCol, 200), BrightnessColor(bCol, 60), 0);
                        Gradient(g, 0, (int)Math.Round(h / 2.0), w, (int)Math.Round(h / 2.0), BrightnessColor(bCol, 60), BrightnessColor(bCol, 200), 0);
                    }
                    break;
                // Only the upper half gets a gradient; the lower half stays the cleared bCol.
                case FieldEffect.up:
                    g.Clear(bCol);
                    if (IsSpecialColor(bCol)) {
                        Color[] col = GetColors(bCol, e);
                        if (col != null && col.Length >= 1) {
                            Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), bCol, col[0], 0);
                        }
                        col = null;
                    } else {
                        Gradient(g, 0, -1, w, (int)Math.Round(h / 2.0), bCol, BrightnessColor(bCol, 200), 0);
                    }
                    break;
                // Every other effect value, including none, gives a flat bCol fill.
                default:
                    g.Clear(bCol);
                    break;
            }
        }

    }

}
