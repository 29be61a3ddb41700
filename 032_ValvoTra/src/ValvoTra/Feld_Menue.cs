/*
 * Implements a menu field for the picture editor. The field is a control that shows either a text
 * or a symbol image and stores an address, a password level, a target picture and a hotkey. Its
 * property-grid setters raise the global change flag. A field is built blank from the defaults
 * template, from a legacy cOldFeldDaten record, or from just a picture number, and setViewSettings
 * copies styling from another menu field. OnPaint draws the designer view from the same state that
 * GetHTML writes into a script block, which instantiates the JavaScript 'menu' class emitted by
 * GetHTMLDefinition. In the browser, bit 1 of the address value selects state 0 or 1, and a click
 * navigates to the target picture, or first requests authorization when a password level is set.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{
    public class Feld_Menü : Feld
    {
        /// <summary>
        /// Main address of the field. The parameterless and legacy constructors start it as a zero
        /// PVADR, so it is normally not null when the Adresse setter copies its ArrayIndex forward.
        /// </summary>
        private PVADR pr_Adresse;
        /// <summary>
        /// Authorization level. GetHTML writes it as 'berechtigung' only when project password
        /// management is on. A nonzero value there makes a click send CHECKAUTHORIZATION instead of
        /// navigating directly.
        /// </summary>
        private int pr_Passwort;
        /// <summary>
        /// When true, the content is inset by 2 px on each side and a 3D frame is drawn. CheckSize
        /// also adds 4 px to the symbol size to make room for it.
        /// </summary>
        private bool pr_Mode3D;
        /// <summary>
        /// 0 means text mode; any other value means symbol mode. The legacy constructor stores the
        /// masked 128 bit here, so such fields hold 0 or 128.
        /// </summary>
        private int pr_AnzeigeAls;
        /// <summary>
        /// Target picture as a string. It is a zero-based number, optionally prefixed with "bib",
        /// which GetHTML turns into a bild_NNN.html page name.
        /// </summary>
        private string pr_Bildaufruf;
        /// <summary>
        /// Hotkey text. Fields created with the parameterless constructor start with "ohne".
        /// </summary>
        private string pr_Funktionstaste;
        /// <summary>
        /// Rotation code. GetHTML maps 1, 2 and 3 to the symbol file suffixes _90, _180 and _270.
        /// The script rotates text by -90°, 180° and +90° for these codes, and any other value is
        /// drawn unrotated.
        /// </summary>
        private int pr_Winkel;
        /// <summary>
        /// Alignment code passed to DrawStringWordWrapped and to the script. The script reads 1 as
        /// centered, 2 as right and anything else as left.
        /// </summary>
        private int pr_Ausrichtung;
        private int pr_lastWinkel;
        private int pr_actualWinkel;
        private bool pr_transparent;
        /// <summary>
        /// Four colors by index: 0 and 1 are the background for states 0 and 1, and 2 and 3 are the
        /// foreground for those states, as GetHTML writes them. OnPaint uses only indexes 0 and 2.
        /// </summary>
        private List<Color> pr_Farbwahl;
        /// <summary>
        /// Symbol numbers for states 0 and 1, encoded as folder * 100 + file. A negative number
        /// means no symbol, and both CheckSize and GetHTML skip such a slot.
        /// </summary>
        private int[] pr_SymbolNR;
        /// <summary>
        /// Symbol file path for each slot, derived from pr_SymbolNR. The constructors and
        /// setViewSettings recompute it after setting the numbers; the SymbolNr indexer alone does
        /// not.
        /// </summary>
        private string[] pr_SymbolName;
        private bool pr_SymbolLoaded;
        /// <summary>
        /// Text numbers for states 0 and 1. Each is combined with a language number into a TextKey
        /// for FieldTextList.
        /// </summary>
        private int[] pr_TextNr;
        /// <summary>
        /// Always reads as "...". This grid row is where the attached ViewEditor is opened.
        /// </summary>
        [PropertyOrder(11), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Dars"), customDescription("*Darstellung_desc"), Editor(typeof(ViewEditor), typeof(UITypeEditor))]
        public string Darstellung {get {return "...";}}
        [PropertyOrder(99), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung"), customDescription("*BackgrndTransparent_desc"), CustomPropertyGrid.DisplayName("*BackgrndTransparent")]
        public bool Transparent {
            get {
		        return pr_transparent;
	        }
            set {
                // Comparing first means that writing back the same value does not mark the project
                // as changed.
                if (value != pr_transparent) 
		        {
		            pr_transparent = value;
                    GlobalFile.SetChangeFlag(true);
		        }
	        }
        }
        [customDescription("*Adresse_desc"), PropertyOrder(7), CustomPropertyGrid.DisplayName("*Adresse"), customCategory("*AdressInfo")]
        public PVADR Adresse {
            get {
		        return pr_Adresse;
	        }
            set {
                // An address that fails validation as a main address of this field is dropped
                // silently and the previous one stays. An accepted address inherits the previous
                // ArrayIndex, so replacing the address in the grid keeps the chosen array item.
                if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
		        {
		            if (pr_Adresse != null)
		            {
		                value.ArrayIndex = pr_Adresse.ArrayIndex;
		            }
		            pr_Adresse = value;
                    GlobalFile.SetChangeFlag(true);
		        }
	        }
        }
        [customDescription("*AdressInfo_desc"), customCategory("*AdressInfo"), CustomPropertyGrid.DisplayName("*GlbName"), TypeConverter(typeof(PVNameConverter)), PropertyOrder(8), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
        public string AdressInfo {
            get {
                // Reads as an empty string when no address is set, so the grid can display it
                // without a null check.
                if (pr_Adresse != null) {
                    return pr_Adresse.getInfo;
                }
                else {
                    return string.Empty;
                }
	        }
        }

        [CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), customDescription("*Bild_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo"), PropertyOrder(9)]
        public bool Hauptadresse_Bild_Offset_verwenden {get {return base[0]; } set {base[0] = value; GlobalFile.SetChangeFlag(true); pr_Adresse.BildOffset_Verwenden = value; } }
        [customDescription("*ArrayItem_desc"), PropertyOrder(10), CustomPropertyGrid.DisplayName("*ArrayItem"), customCategory("*AdressInfo")]
        public int Hauptadresse_ArrayIndex
        {
            get
            {
                // Reads as 0 when no address is set.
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
                // Both the current address and the requested index are passed by reference to
                // SetArrayGrenzen, which decides what is stored.
                SetArrayGrenzen(ref pr_Adresse, ref value);
            }
        }
        [PropertyOrder(11), customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
        public bool Hauptadresse_ArrayIndexOffset_Verwenden
        {
            get
            {
		        // Reads as false when no address is set.
		        if (pr_Adresse != null)
		        {
		            return pr_Adresse.ArrayIndexOffset_Verwenden;
		        }
                return default;
            }
            set
            {
		        // Without an address the value is not kept and no change is flagged.
		        if (pr_Adresse != null)
		        {
		            pr_Adresse.ArrayIndexOffset_Verwenden = value;
                    GlobalFile.SetChangeFlag(true);
		        }
            }
        }
        [PropertyOrder(9), customCategory("*Verhalten"), customDescription("*Berechtigung_desc"), TypeConverter(typeof(PasswortConverter)), CustomPropertyGrid.DisplayName("*Passwort")]
        public int Passwort {
            get {
		        return pr_Passwort;
	        }
            set {
		        pr_Passwort = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [CustomPropertyGrid.DisplayName("*3DRahmen"), PropertyOrder(10), customCategory("*Darstellung"), TypeConverter(typeof(BooleanConverter)), customDescription("*3DRahmen_desc")]
        public bool Mode3D {
            get {
		        return pr_Mode3D;
	        }
            set {
		        pr_Mode3D = value;
		        // Re-running CheckSize lets an auto-sized symbol field grow or shrink by the 4 px
		        // frame right away.
		        CheckSize();
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [CustomPropertyGrid.DisplayName("*AnzeigeAls"), customCategory("*Darstellung"), PropertyOrder(6), TypeConverter(typeof(AnzeigeConverter)), customDescription("*AnzeigeAls_desc")]
        public int AnzeigeAls {
            get {
		        return pr_AnzeigeAls;
	        }
            set {
		        pr_AnzeigeAls = value;
		        // Only switching to symbol mode triggers a resize; setting text mode (0) leaves
		        // the current size alone.
		        if (value > 0)
		        {
		            CheckSize();
		        }
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [customDescription("*Ausrichtung_desc"), PropertyOrder(7), Browsable(true), TypeConverter(typeof(AusrichtungConverter)), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*TextOrder")]
        public int Ausrichtung {
            get {
		        return pr_Ausrichtung;
	        }
            set {
		        pr_Ausrichtung = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [customDescription("*Auto_Size_desc"), CustomPropertyGrid.DisplayName("*Auto_Size"), PropertyOrder(8), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung")]
        public virtual bool Auto_Size
        {
            get { return pr_Autosize; }
	        set
	        {
		        // Only a switch from off to on resizes. Setting true when it is already true does
		        // nothing but flag a change, and setting false just stores the value and keeps the
		        // current size.
		        if (value)
		        {
		            if (value != pr_Autosize)
		            {
		                pr_Autosize = value;
		                // A resize needs symbol mode and a symbol in slot 0, because CheckSize
		                // measures the slot-0 image.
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
        /// Any size change, for example a drag in the editor, is passed to CheckSize. An auto-sized
        /// symbol field therefore snaps back to its image size.
        /// </summary>
        private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
        {
            CheckSize();
        }
        /// <summary>
        /// Sizes the control to the slot-0 symbol image when Auto_Size is on or Forceflag is
        /// passed, and only in symbol mode with a symbol number of 0 or more. Example: a 40x30
        /// image gives 40x30, or 44x34 with Mode3D on.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
        {
            if (Auto_Size || Forceflag)
            {
                if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
                {
                    // The image comes from the symbol cache for the current rotation, so a rotated
                    // symbol yields swapped or changed dimensions as the cache returns them.
                    Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
                    int height = img.Height;
                    int width = img.Width;
                    img = null;
                    if (pr_Mode3D)
                    {
                        height += 4;
                        width += 4;
                    }

                    // Assigning Width or Height raises SizeChanged, which calls CheckSize again.
                    // This inequality test makes that nested call stop once the size already
                    // matches.
                    if (this.Width != width || this.Height != height)
                    {
                        this.Width = width;
                        this.Height = height;
                        this.Invalidate();

                        // aktuell sichtbares Bild: Marker anpassen
                        if (GlobalFile.frmMain0.currentPicture != null)
                        {
                            // Only the picture currently shown in the main window gets its
                            // selection markers moved to the new bounds.
                            GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
                        }
                    }

                }
            }
        }
        [CustomPropertyGrid.DisplayName("*Bildaufruf"), PropertyOrder(12), customDescription("*Bildaufruf_desc"), Editor(typeof(BildAufrufSelector), typeof(UITypeEditor)), TypeConverter(typeof(BildaufrufConverter)), customCategory("*Verhalten")]
        public string Bildaufruf {
            get {
		        return pr_Bildaufruf;
	        }
            set {
		        pr_Bildaufruf = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [PropertyOrder(13), customCategory("*BildOffset"), customDescription("*Offset_GR_desc"), CustomPropertyGrid.DisplayName("*Offset_GR")]
        public int Offset_GR {
            get {
                return pr_Offset_GR;
            }
            set {
		        // Clamped to 0..255; for example, 300 is stored as 255 and -5 as 0.
		        if (value < 0) { value = 0; }
		        if (value > 255) { value = 255; }
		        pr_Offset_GR = value;
            }
        }
        [customCategory("*BildOffset"), customDescription("*Offset_PV_desc"), PropertyOrder(14), CustomPropertyGrid.DisplayName("*Offset_PV")]
        public int Offset_PV {
            get {
                return pr_Offset_PV;
            }
            set {
		        // Same 0..255 clamp as Offset_GR.
		        if (value < 0) { value = 0; }
		        if (value > 255) { value = 255; }
		        pr_Offset_PV = value;
            }
        }
        [PropertyOrder(15), customCategory("*BildOffset"), customDescription("*Offset_Array_desc"), CustomPropertyGrid.DisplayName("*Offset_Array")]
        public int Offset_Array {
            get {
                return pr_Offset_Array;
            }
            set {
		        // Only negative values are corrected (to 0); there is no upper limit.
		        if (value < 0) { value = 0; }
		        pr_Offset_Array = value;
            }
        }
        [PropertyOrder(16), customDescription("*Offset_Station_desc"), CustomPropertyGrid.DisplayName("*Offset_Station"), customCategory("*BildOffset")]
        public string Offset_Station {
            get {
                return pr_Offset_Station;
            }
            set {
                pr_Offset_Station = value;
            }
        }
        [customDescription("*Offset_Datenbereich_desc"), PropertyOrder(17), CustomPropertyGrid.DisplayName("*Offset_Datenbereich"), customCategory("*BildOffset")]
        public string Offset_Datenbereich {
            get {
                return pr_Offset_Datenbereich;
            }
            set {
                pr_Offset_Datenbereich = value;
            }
        }
        [PropertyOrder(18), customCategory("*BildOffset"), customDescription("*Offset_Offset_desc"), CustomPropertyGrid.DisplayName("*Offset_Offset")]
        public string Offset_Offset {
            get {
                return pr_Offset_Offset;
            }
            set {
                pr_Offset_Offset = value;
            }
        }

        [Editor(typeof(ShortCutSelector), typeof(UITypeEditor)), PropertyOrder(19), customDescription("*Funktionstaste_desc"), TypeConverter(typeof(ShortCutConverter)), customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Funktionstaste")]
        public string Funktionstaste {
            get {
		        return pr_Funktionstaste;
	        }
            set {
		        pr_Funktionstaste = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [TypeConverter(typeof(RotationConverter)), PropertyOrder(15), customDescription("*Rotation_desc"), CustomPropertyGrid.DisplayName("*Rotation"), customCategory("*Darstellung")]
        public int Winkel {
            get {
		        return pr_Winkel;
	        }
            set {
		        pr_Winkel = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [Browsable(false)]
        public List<Color> Farbwahl {
            get {
		        return pr_Farbwahl;
	        }
            set {
		        pr_Farbwahl = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        [Browsable(false)]
        public List<Font> Sprache {
            get {
		        return pr_Sprache;
	        }
            set {
		        pr_Sprache = value;
                GlobalFile.SetChangeFlag(true);
	        }
        }

        /// <summary>
        /// Indexer published under the name SymbolNr and hidden from the grid. Writing a number
        /// resets pr_lastWinkel to 0 and flags a change, but does not update pr_SymbolName.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("SymbolNr")]
        [Browsable(false)]
        public int this[int index] {
            get {
        		return pr_SymbolNR[index];
	        }
            set {
		        pr_SymbolNR[index] = value;
		        pr_lastWinkel = 0;
                GlobalFile.SetChangeFlag(true);
	        }
        }
        /// <summary>
        /// Returns the stored path for a slot. Only indexes 0 and 1 exist, because the constructors
        /// allocate two slots.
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
        [Browsable(false)]
        public bool SymbolLoaded {
            get {
		        return pr_SymbolLoaded;
	        }
            set {
		        pr_SymbolLoaded = value;
	        }
        }
        /// <summary>
        /// Text number for slot 0 or 1. Other indexes are outside the two-element array.
        /// </summary>
        public int get_TextNr(int index)
        {
	        return pr_TextNr[index];
        }
        public void set_TextNr(int index, int value)
        {
	        pr_TextNr[index] = value;
            GlobalFile.SetChangeFlag(true);
        }
        /// <summary>
        /// Minimal constructor that only allocates the two slots and sets the picture number.
        /// Address, colors and fonts are left for later setup such as setViewSettings.
        /// </summary>
        public Feld_Menü(int pic)
        {
			// The SizeChanged hook is attached in every constructor so that auto-sizing works
			// however the field was created.
			this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_TextNr = new int[2];
	        BildNr = pic;
        }
        /// <summary>
        /// Creates a new field with a zero address and takes its look from the menu-field entry of
        /// the defaults template.
        /// </summary>
        public Feld_Menü() {
            this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_TextNr = new int[2];
            FeldName = string.Empty;
            Layer = 0;
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            // Stored zero-based. With Startbild 1 this holds "0", and GetHTML adds 1 again, giving
            // bild_001.html.
            pr_Bildaufruf = Conversions.ToString(GlobalFile.glbProject.Startbild - 1);
            pr_Funktionstaste = "ohne";
            pr_Ausrichtung = 1;
            // existingField is false, so size, display mode, rotation, symbols and text numbers
            // are copied from the template as well as the styling.
            setViewSettings(GlobalFile.fieldDefaults[10], false);
        }
        /// <summary>
        /// Converts a legacy field record. Most values go through the public setters, so each one
        /// also raises the change flag.
        /// </summary>
        public Feld_Menü(cOldFeldDaten f)
        {
			this.SizeChanged += new EventHandler(Feld_Schalter_SizeChanged);
            pr_SymbolNR = new int[2];
            pr_SymbolName = new string[2];
            pr_TextNr = new int[2];

            pr_Feldnummer = f.FeldNum;
            FeldName = f.FeldNam.TrimEnd();
            // The info text number is built from two byte parameters, high byte first. For
            // example, parameter 5 = 1 and parameter 4 = 44 give 256 + 44 = 300.
            InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
            Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
            isMarkiert = false;
            BildNr = f.BildNr;
            // Layers outside 0..15 fall back to layer 0.
            if (f.Layer >= 0 && f.Layer <= 15) {
		        Layer = f.Layer;
	        }
	        else {
		        Layer = 0;
	        }
            isFixed = f.Fixed;
            RoundCorners = f.RoundCorners;
            Effect = f.Effect;

            FieldgroupableBlocked = true;
            // The setter only stores the address if it passes validation; otherwise the zero
            // address set here stays and the ArrayIndex on the next line is written to it.
            pr_Adresse = new PVADR(0, 0, 0, 0, 0);
            Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
            Adresse.ArrayIndex = f.ArrayItem;
            Passwort = f.PassWort;
            // Any nonzero 3D value in the record turns the frame on.
            Mode3D = f.D3Darst != 0;
            // Only bit 128 of text parameter 0 is kept, so the result is 0 (text) or 128 (symbol).
            AnzeigeAls = unchecked(f.get_TextPara(0) & 128);
            Bildaufruf = f.Aufruf.TrimEnd();
            // An empty call target becomes "0", meaning the first picture once GetHTML adds 1.
            if (Operators.CompareString(Bildaufruf, string.Empty, false) == 0)
            {
                Bildaufruf = "0";
            }
            Funktionstaste = f.HotKey.TrimEnd();
            Winkel = f.Winkel;
            // Alignment is read from the record only when the saved editor version converts to a
            // larger number than the one compared against. Otherwise it is set to 1.
            if (GlobalFile.Version_2_INT(GlobalFile.glbSavedEditorVersion) > GlobalFile.Version_2_INT("")) {
		        Ausrichtung = f.Nachkomma;
	        }
	        else {
		        Ausrichtung = 1;
	        }

            pr_Farbwahl = new List<Color>();
            int k = 0;
            // Reads exactly four colors. Each stored value is turned into a Color and then rebuilt
            // fully opaque with red and blue swapped. For example, a stored 0x000000FF (B = 255)
            // becomes opaque red.
            do
            {
                Color a = Color.FromArgb((int) f[k]);
                pr_Farbwahl.Add(Color.FromArgb(255, a.B, a.G, a.R));
		        k++;
	        } while (k <= 3);
            // The designer background starts as the state-0 background color.
            BackColor = Farbwahl[0];

            int l = 0;
            // The record supplies three fonts (indexes 0 to 2).
            do
            {
                pr_Sprache.Add(f.getFont(l));
		        l++;
	        } while (l <= 2);
            // Projects with more than three languages get a default 10 pt sans-serif font for each
            // extra one. For example, LanguageCount 5 adds 2 fonts, for 5 in total.
            if (GlobalFile.glbProject.LanguageCount > 3) {
                int loopTo = GlobalFile.glbProject.LanguageCount - 4;
                for (int m = 0; m <= loopTo; m++)
                    pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
	        }

            // Texte
            int n;
            int loopTo1;
            // The same 128 bit that set AnzeigeAls decides whether the two vote values are text
            // numbers or symbol numbers. The other array keeps its zero defaults.
            if ((f.get_TextPara(0) & 128) == 0) {
                int o = 0;
                n = checked(pr_TextNr.Length - 1);
                loopTo1 = o;
                for (int o1 = loopTo1; o1 <= n; o1++)
                    set_TextNr(o1, f.get_TextVote(o1));
	        }
	        else {
                int p = 0;
                n = checked(pr_SymbolNR.Length - 1);
                loopTo1 = p;
                for (int p1 = loopTo1; p1 <= n; p1++)
                    this[p1] = f.get_TextVote(p1);
	        }
            // Paths are built for both slots even in text mode, where the symbol numbers are still
            // 0.
            int q = 0;
            n = checked(pr_SymbolNR.Length - 1);
            loopTo1 = q;
            for (int q1 = loopTo1; q1 <= n; q1++)
            {
                // Splits the number into folder and file. For example, 1234 gives SymbolPath +
                // "12\34" and 5 gives "00\05". Only the last two digits of each part are kept.
                int r = this[q1] / 100;
                int s = this[q1] % 100;
                set_SymbolName(q1, GlobalFile.SymbolPath + Strings.Right("00" + r.ToString(), 2) + @"\" + Strings.Right("00" + s.ToString(), 2));
	        }

	        // Transparency comes from bit 6 of text parameter 0, as tested by IsBit16. The field
	        // is set directly, so no change flag is raised for it.
	        if (GlobalFile.IsBit16(f.get_TextPara(0), 6)) {
                pr_transparent = true;
	        }
            BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
            Offset_GR = f.Offset_GR;
            Offset_PV = f.Offset_PV;
            Offset_Array = f.Offset_Array;
	        // The formula text holds up to three ';'-separated parts, assigned in order to
	        // station, data area and offset. For example, "1;2;3" fills all three, while "1" fills
	        // only the station.
	        if (!string.IsNullOrEmpty(Strings.Trim(f.Formel)))
	        {
                string[] arrFormel = Strings.Split(f.Formel, ";");
	            if (arrFormel.Length > 0)
	            {
                    Offset_Station = arrFormel[0];
	                if (arrFormel.Length > 1)
	                {
                        Offset_Datenbereich = arrFormel[1];
	                    if (arrFormel.Length > 2)
	                    {
                            Offset_Offset = arrFormel[2];
	                    }
	                }
	            }
	        }

            // pr_Autosize is assigned last. The CheckSize calls made earlier by the Mode3D and
            // AnzeigeAls setters therefore still saw the previous value.
            pr_Autosize = f.Auto_Size;
        }

        /// <summary>
        /// Draws the designer view. Only state 0 is shown: text slot 0 with color 2, or symbol slot
        /// 0. A 3D frame follows when Mode3D is on.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe)
        {
            Graphics g;
	        // When transparent, the background effect is skipped entirely and the control
	        // background is made transparent.
	        if (pr_transparent)
	        {
                BackColor = Color.Transparent;
	        }
	        else
	        {
                g = pe.Graphics;
                // Background effect uses color 0 as the base and color 2 as the second color.
                DrawEffect(ref g, Effect, Width, Height, Farbwahl[0], Farbwahl[2]);
	        }

	        ((PictureBox)this).ForeColor = Farbwahl[2];
            int width = Width;
            int height = Height;

            int xStart = 0;
            int yStart = 0;
	        // The content rectangle shrinks by 2 px on each side so that the 2 px frame drawn
	        // below does not cover it.
	        if (pr_Mode3D)
	        {
	            xStart = 2;
	            yStart = 2;
                width -= 4;
	            height -= 4;
	        }
	        if (AnzeigeAls == 0)
	        {
	            string value;
	            try
	            {
                    Hashtable list = GlobalFile.glbProject.FieldTextList;
	                // The lookup key is the slot-0 text number with the current language plus one.
	                TextKey key = new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1);
                    value = Conversions.ToString(list[key]);
	            }
	            catch (Exception)
	            {
                    // If the lookup throws, the field's info text is drawn instead.
                    value = FeldInfo;
	            }
                g = pe.Graphics;
                int sprache = GlobalFile.glbProject.AktuelleSprache;
                // The font for the current language is passed by reference, and whatever
                // DrawStringWordWrapped leaves in it is stored back into the list.
                Font font = pr_Sprache[sprache];
                DrawStringWordWrapped(ref g, value, xStart, yStart, width, height, pr_Farbwahl[2], ref font, pr_Ausrichtung, pr_Winkel);
                pr_Sprache[sprache] = font;
	        }
	        else if (pr_SymbolNR[0] >= 0 && width > 0 && height > 0)
	        {
                // Symbols are drawn only when slot 0 has a number and the content area is larger
                // than zero. The cached image is scaled to that area.
                Image img = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, false);
                GlobalFile.DrawImage(pe.Graphics, img, xStart, yStart, width, height, false);
                img = null;
	        }

	        if (pr_Mode3D)
	        {
	            // Square corners (0) or a rounding value that RoundingInvalid rejects get a line
	            // frame: light lines at the top and left, dark lines at the bottom and right. Any
	            // other rounding value is drawn by DrawBorder_3D with thicker pens.
	            if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
	            {
                    using (Pen light = new Pen(GlobalFile.BorderColorLight, 1f))
                    using (Pen dark = new Pen(GlobalFile.BorderColorDark, 1f))
                    using (Pen lightLight = new Pen(GlobalFile.BorderColorLightLight, 1f))
                    using (Pen darkDark = new Pen(GlobalFile.BorderColorDarkDark, 1f))
                    {
                        // links
                        pe.Graphics.DrawLine(light, 0, 0, 0, Height);
                        pe.Graphics.DrawLine(lightLight, 1, 0, 1, Height - 1);

                        // oben
                        pe.Graphics.DrawLine(light, 0, 0, Width, 0);
                        pe.Graphics.DrawLine(lightLight, 1, 1, Width, 1);

                        // rechts
                        pe.Graphics.DrawLine(dark, Width - 2, 1, Width - 2, Height);
                        pe.Graphics.DrawLine(darkDark, Width - 1, 0, Width - 1, Height);

                        // unten
                        pe.Graphics.DrawLine(dark, 1, Height - 2, Width - 2, Height - 2);
                        pe.Graphics.DrawLine(darkDark, 0, Height - 1, Width, Height - 1);

                    }
	            }
	            else
	            {
                    using (Pen dark = new Pen(GlobalFile.BorderColorDark, 3f))
                    using (Pen light = new Pen(GlobalFile.BorderColorLight, 3f))
                    using (Pen darkDark = new Pen(GlobalFile.BorderColorDarkDark, 2f))
                    using (Pen lightLight = new Pen(GlobalFile.BorderColorLightLight, 2f))
                    {
                        DrawBorder_3D(pe.Graphics, RoundCorners, lightLight, darkDark, light, dark, Width, Height);
                    }
	            }
	        }
            // The base PictureBox painting and any Paint subscribers run after the custom drawing.
            base.OnPaint(pe);
        }

        /// <summary>
        /// The grid and lists show the localized name of the field type instead of the class name.
        /// </summary>
        public override string ToString()
        {
            return GlobalFile.Language.GetString("*field_type_menu");
        }

        /// <summary>
        /// Returns the JavaScript source of the shared 'menu' class used by every menu field on a
        /// web page. GetHTML only writes per-field settings and calls into this class. The script
        /// relies on page globals that are not defined here: ws, Ex, yy, sessionID, drawEffect,
        /// drawBorder, wordWrap, getTextHeight and PVAdr.
        /// </summary>
        public static string GetHTMLDefinition()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();
                var sbr = sb;
                sbr.AppendLine("var menu = function(canvas){");
                sbr.AppendLine();
                sbr.AppendLine("   var canv;");
                sbr.AppendLine("   var that = this;");
                sbr.AppendLine();
                // Flags such as border3D, transparent and mouseDown are compared as the strings
                // 'true' and 'false', which matches how GetHTML writes them.
                sbr.AppendLine("   this.pvAdr = null;");
                sbr.AppendLine("   this.ausrichtung = 0;");
                sbr.AppendLine("   this.anzeigeAls = 0;");
                sbr.AppendLine("   this.winkel = 0;");
                sbr.AppendLine("   this.border3D = 'false';");
                sbr.AppendLine("   this.effekt = 'none';");
                sbr.AppendLine("   this.transparent = 'false';");
                sbr.AppendLine("   this.bg_colors = new Array();");
                sbr.AppendLine("   this.fg_colors = new Array();");
                sbr.AppendLine("   this.anzeige = new Array();");
                sbr.AppendLine("   this.font = '16px Arial';");
                sbr.AppendLine("   this.bib = 'false';");
                // -1 is kept when GetHTML writes no target, and AccessGranted then goes back in
                // the browser history.
                sbr.AppendLine("   this.bildaufruf = -1;");
                sbr.AppendLine("   this.berechtigung = 0;");
                sbr.AppendLine("   this.fieldIndex = 0;");
                sbr.AppendLine("   this.mouseDown = 'false';");
                sbr.AppendLine("   this.pvOffsetString = '';");
                sbr.AppendLine("   this.img = null;");
                sbr.AppendLine("   this.PVerste = 0;");
                sbr.AppendLine("   this.ersteflag = 'false';");
                sbr.AppendLine("   this.statusAdr = null;");
                sbr.AppendLine();
                sbr.AppendLine("   function constr(){");
                sbr.AppendLine("       canv = canvas;");
                sbr.AppendLine("   };constr();");
                sbr.AppendLine();
                sbr.AppendLine("   this.draw = function(){");
                sbr.AppendLine("       var context = canv.getContext('2d');");
                sbr.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
                sbr.AppendLine();
                // If the status address has bit 4 set, the canvas is only cleared and nothing else
                // is drawn.
                sbr.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sbr.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sbr.AppendLine("       }");
                sbr.AppendLine("       var anzeigeIndex = 0;");
                // Bit 1 of the main address value selects state 1, which picks colors, text or
                // image index 1. Without an address the state is always 0.
                sbr.AppendLine("       if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sbr.AppendLine("           if ((this.pvAdr.wert & 1) == 1)");
                sbr.AppendLine("               anzeigeIndex = 1;");
                sbr.AppendLine();
                // The background is filled only when not transparent, either with a plain fill or
                // with the chosen effect.
                sbr.AppendLine("       if (this.transparent == 'false'){");
                sbr.AppendLine("           if (this.effekt == 'none'){");
                sbr.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
                sbr.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
                sbr.AppendLine("           }else{");
                sbr.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
                sbr.AppendLine("           }");
                sbr.AppendLine("       }");
                sbr.AppendLine();
                sbr.AppendLine("       switch (this.anzeigeAls){");
                sbr.AppendLine("           case 0:");
                sbr.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
                sbr.AppendLine("               context.font = this.font;");
                sbr.AppendLine("               context.textBaseline = 'middle';");
                sbr.AppendLine();
                sbr.AppendLine("               var w = canv.width;");
                sbr.AppendLine("               var h = canv.height;");
                sbr.AppendLine();
                // For rotation codes 1 and 3 the canvas is turned about its center, and the width
                // and height used for the text are swapped. For example, a 100x30 canvas lays out
                // text in 30x100. Code 2 turns it by 180° without swapping.
                sbr.AppendLine("               switch (this.winkel){");
                sbr.AppendLine("                       case 1:");
                sbr.AppendLine("                               context.save();");
                sbr.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sbr.AppendLine("                               context.rotate(-0.5 * Math.PI);");
                sbr.AppendLine("                               w = canv.height;");
                sbr.AppendLine("                               h = canv.width;");
                sbr.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("                       case 2:");
                sbr.AppendLine("                               context.save();");
                sbr.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sbr.AppendLine("                               context.rotate(-Math.PI);");
                sbr.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("                       case 3:");
                sbr.AppendLine("                               context.save();");
                sbr.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
                sbr.AppendLine("                               context.rotate(0.5 * Math.PI);");
                sbr.AppendLine("                               w = canv.height;");
                sbr.AppendLine("                               h = canv.width;");
                sbr.AppendLine("                               context.translate(-w / 2, -h / 2);");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("               }");
                sbr.AppendLine();
                // Text is vertically centered at h/2, and the alignment code picks the anchor:
                // center at w/2, right at w-2, or left at 2.
                sbr.AppendLine("               switch (this.ausrichtung){");
                sbr.AppendLine("                       case 1:");
                sbr.AppendLine("                               context.textAlign = 'center';");
                sbr.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("                       case 2:");
                sbr.AppendLine("                               context.textAlign = 'right';");
                sbr.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w - 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("                       default:");
                sbr.AppendLine("                               context.textAlign = 'left';");
                sbr.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
                sbr.AppendLine("                               break;");
                sbr.AppendLine("               }");
                sbr.AppendLine();
                // restore pairs with the save done for the rotation codes 1 to 3.
                sbr.AppendLine("               if (this.winkel > 0)");
                sbr.AppendLine("                       context.restore();");
                sbr.AppendLine();
                sbr.AppendLine("               break;");
                sbr.AppendLine();
                // Any nonzero display mode draws the loaded image, inset by 2 px when the 3D frame
                // is on.
                sbr.AppendLine("           default:");
                sbr.AppendLine("               if (this.img != null){");
                sbr.AppendLine("                   if (this.border3D == 'true')");
                sbr.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                sbr.AppendLine("                   else");
                sbr.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
                sbr.AppendLine("                   }");
                sbr.AppendLine();
                sbr.AppendLine("               break;");
                sbr.AppendLine("       }");
                sbr.AppendLine();
                sbr.AppendLine();
                // The frame is drawn raised when not pressed and sunken while the mouse is down.
                sbr.AppendLine("       if (this.border3D == 'true')");
                sbr.AppendLine("           if (this.mouseDown == 'false')");
                sbr.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
                sbr.AppendLine("           else");
                sbr.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                // Status bit 8 or 16 lays a dark translucent overlay over the whole field.
                sbr.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sbr.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sbr.AppendLine("            context.fillStyle ='#00000078';");
                sbr.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sbr.AppendLine("          }");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                // Text mode redraws at once. Image mode loads the image for the current state and
                // draws from its onload handler, so the draw happens only after the image is
                // available.
                sbr.AppendLine("   this.refresh = function(){");
                sbr.AppendLine("       if (this.anzeigeAls == 0){");
                sbr.AppendLine("           this.draw();");
                sbr.AppendLine("       }else{");
                sbr.AppendLine("           var anzeigeIndex = 0;");
                sbr.AppendLine("           if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
                sbr.AppendLine("               if ((this.pvAdr.wert & 1) == 1)");
                sbr.AppendLine("                   anzeigeIndex = 1;");
                sbr.AppendLine();
                sbr.AppendLine();
                // The Image object is created once and reused. Setting src on later refreshes
                // triggers onload and a redraw.
                sbr.AppendLine("           if (this.img == null){");
                sbr.AppendLine("               this.img = new Image();");
                sbr.AppendLine("               this.img.onload = function(){");
                sbr.AppendLine("                   that.draw();");
                sbr.AppendLine("               };");
                sbr.AppendLine("           }");
                sbr.AppendLine();
                sbr.AppendLine("           this.img.src = this.anzeige[anzeigeIndex];");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                // Registers the field's addresses with the server over the socket, after applying
                // the picture offsets to each address. Nothing is sent when ws is null or neither
                // address has bits.
                sbr.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sbr.AppendLine("       if (ws != null){");
                sbr.AppendLine("           var pvString = '';");
                sbr.AppendLine();
                sbr.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
                sbr.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sbr.AppendLine("               pvString += '$' + this.pvAdr.toString() ");
                sbr.AppendLine("           }");
                sbr.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                sbr.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sbr.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                sbr.AppendLine("           }");
                sbr.AppendLine("           if (pvString != null && pvString.length > 0){");
                sbr.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                sbr.AppendLine("           }");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                // Handles a 'name=value' update. The value goes to whichever address has a
                // matching name, and the field is redrawn.
                sbr.AppendLine("   this.UpdatePV = function(pvString){");
                sbr.AppendLine("       if (pvString != null && pvString.length > 0){");
                sbr.AppendLine("           var split = pvString.split('=');");
                sbr.AppendLine("           if (split != null && split.length == 2){");
                sbr.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString())){");
                sbr.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
                sbr.AppendLine("                   that.draw();}");
                sbr.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString())){");
                sbr.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
                sbr.AppendLine("                   that.draw();}");
                // The first update records the initial value in PVerste, and a later value of 0
                // resets PVerste to 0.
                sbr.AppendLine("                if (this.ersteflag == 'true'){ ");
                sbr.AppendLine("                  if (this.pvAdr.wert == 0) this.PVerste=0;");
                sbr.AppendLine("                }");
                sbr.AppendLine("                if (this.ersteflag == 'false'){ ");
                sbr.AppendLine("                  this.ersteflag = 'true';");
                sbr.AppendLine("                  this.PVerste=this.pvAdr.wert;");
                sbr.AppendLine("                }");
                // Bit 2 triggers navigation only while PVerste is 0. If the first value received
                // already has bit 2 set, the value must first drop to 0 before it can trigger.
                sbr.AppendLine("                if ((this.pvAdr.wert & 2) != 0)");
                sbr.AppendLine("                     {");
                sbr.AppendLine("                      if (this.PVerste == 0) this.AccessGranted();");
                sbr.AppendLine("                     }");
                sbr.AppendLine("           }");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                // Does nothing while bit 1 of the main address is set. Otherwise it goes back for
                // -1, stays put for 'invalid', or loads the target page with the offset string and
                // the session id appended.
                sbr.AppendLine("   this.AccessGranted = function(){");
                sbr.AppendLine("      if (this.pvAdr != null) {");
                sbr.AppendLine("       if ((this.pvAdr.wert & 1) == 1)");
                sbr.AppendLine("        return;");
                sbr.AppendLine("       }");
                sbr.AppendLine("       if (that.bildaufruf == -1){");
                sbr.AppendLine("           history.back(1);");
                sbr.AppendLine("       }else if (that.bildaufruf == 'invalid'){");
                sbr.AppendLine("           ;");
                sbr.AppendLine("       }else{");
                sbr.AppendLine("           if (that.pvOffsetString != ''){");
                sbr.AppendLine("               window.location = that.bildaufruf + '?' + that.pvOffsetString + ';sessionid=' + sessionID;");
                sbr.AppendLine("           }else{");
                sbr.AppendLine("               window.location = that.bildaufruf + '?sessionid=' + sessionID;");
                sbr.AppendLine("           }");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                // Mouse handling is ignored entirely while status bit 1 or 16 is set.
                sbr.AppendLine("   function mouseEvent(e, type){");
                sbr.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
                sbr.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
                sbr.AppendLine("       }");
                sbr.AppendLine("       switch(type){");
                sbr.AppendLine("           case 'down':");
                sbr.AppendLine("               e.preventDefault();");
                sbr.AppendLine("               that.mouseDown = 'true';");
                sbr.AppendLine("               if ( that.border3D ) that.draw();");
                sbr.AppendLine("               break;");
                sbr.AppendLine("           case 'up':");
                sbr.AppendLine("               that.mouseDown = 'false';");
                sbr.AppendLine("               if ( that.border3D ) that.draw();");
                // Release starts the call: directly when the authorization level is 0, otherwise
                // by asking the server with the level and field index.
                sbr.AppendLine("               if (that.bildaufruf != 'invalid'){");
                sbr.AppendLine("                   if (that.berechtigung == 0)");
                sbr.AppendLine("                       that.AccessGranted();");
                sbr.AppendLine("                   else");
                sbr.AppendLine("                       ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
                sbr.AppendLine("               }");
                sbr.AppendLine();
                sbr.AppendLine("               break;");
                // Leaving the canvas while pressed cancels the press without navigating.
                sbr.AppendLine("           case 'out':");
                sbr.AppendLine("               if (that.mouseDown == 'true'){");
                sbr.AppendLine("                   that.mouseDown = 'false';");
                sbr.AppendLine("                   if (that.border3D == 'true') that.draw();");
                sbr.AppendLine("               }");
                sbr.AppendLine("               break;");
                sbr.AppendLine("       }");
                sbr.AppendLine("   }");
                sbr.AppendLine();
                sbr.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
                sbr.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
                sbr.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
                sbr.AppendLine();
                sbr.AppendLine("};");
                sbr.AppendLine();
                // Touch start and end reuse the mouse down and up handlers, so a tap behaves like
                // a click.
                sbr.AppendLine("menu.prototype.addMouseEventHandler = function(canv){");
                sbr.AppendLine("   canv.onmousedown = this.mousedown;");
                sbr.AppendLine("   canv.onmouseup = this.mouseup;");
                sbr.AppendLine("   canv.onmouseout = this.mouseout;");
                sbr.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
                sbr.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
                sbr.AppendLine("}");
                sbr = null;
            }
            catch (Exception)
            {
            }
            // The builder is created before any append, so after a complete run this returns the
            // full script.
            return sb.ToString();
        }
        
        /// <summary>
        /// Version called through Feld. It passes aufrufOK as false, so the generated field gets
        /// bildaufruf 'invalid' and a click does not navigate.
        /// </summary>
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            return GetHTML(fieldIndex, false, xOffset, yOffset, Offset_GR, Offset_PV, Offset_ArrayIndex);
        }
        /// <summary>
        /// Writes the DIV and a script that creates a canvas, builds a menu object in
        /// fieldList[fieldIndex] and assigns this field's settings to it. It then hooks up the
        /// mouse events and draws. Any exception yields an empty string.
        /// </summary>
        public string GetHTML(int fieldIndex, bool aufrufOK, int xOffset = 0, int yOffset = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {           
            StringBuilder sb = null;
            string schriftart = null;
            string symbolFileNameSuffix = null;
            try
            {
                sb = new StringBuilder();

                // schriftart berechnen
                schriftart = string.Empty;
                // The font is chosen by the web language number minus one and clamped to the list.
                // For example, language 0 gives index 0, and language 5 with 3 fonts gives index
                // 2.
                Font schrift = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
                if (schrift.Bold)
                {
                    schriftart += "Bold ";
                }
                if (schrift.Italic)
                {
                    schriftart += "Italic ";
                }

                // Builds a CSS-like font string. For example, a bold 12.4 pt Arial gives "Bold
                // 12pt Arial".
                schriftart += $"{Math.Round(schrift.Size)}pt ";

                schriftart += schrift.Name;
                schrift = null;

                // Rotation codes 1, 2 and 3 select the prerotated symbol files _90, _180 and _270.
                // Any other code uses the unrotated file.
                switch (pr_Winkel - 1)
                {
                    case 0:
                        symbolFileNameSuffix = "_90";
                        break;
                    case 1:
                        symbolFileNameSuffix = "_180";
                        break;
                    case 2:
                        symbolFileNameSuffix = "_270";
                        break;
                    default:
                        symbolFileNameSuffix = string.Empty;
                        break;
                }

                // menu code
                var sbr = sb;
                // The DIV is placed at the control position shifted by the offsets, with the
                // control size.
                sbr.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, true));
                sbr.AppendLine("<script>");
                sbr.AppendLine($"           var div = document.getElementById(\"Feld_{fieldIndex}\");");
                sbr.AppendLine("           var canvas = document.createElement('canvas');");
                sbr.AppendLine($"           canvas.width = {Width};");
                sbr.AppendLine($"           canvas.height = {Height};");
                sbr.AppendLine("           div.appendChild(canvas);");
                sbr.AppendLine();
                // The menu class from GetHTMLDefinition must already be on the page before this
                // script runs.
                sbr.AppendLine($"           fieldList[{fieldIndex}] = new menu(canvas);");
                sbr.AppendLine($"           fieldList[{fieldIndex}].border3D = '{pr_Mode3D.ToString().ToLower()}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].transparent = '{pr_transparent.ToString().ToLower()}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].effekt = '{Effect.ToString().ToLower()}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].ausrichtung = {pr_Ausrichtung};");
                sbr.AppendLine($"           fieldList[{fieldIndex}].winkel = {pr_Winkel};");
                sbr.AppendLine($"           fieldList[{fieldIndex}].font = '{schriftart}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].bg_colors[0] = '{ColorTranslator.ToHtml(pr_Farbwahl[0])}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].bg_colors[1] = '{ColorTranslator.ToHtml(pr_Farbwahl[1])}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].fg_colors[0] = '{ColorTranslator.ToHtml(pr_Farbwahl[2])}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].fg_colors[1] = '{ColorTranslator.ToHtml(pr_Farbwahl[3])}';");
                sbr.AppendLine($"           fieldList[{fieldIndex}].anzeigeAls = {pr_AnzeigeAls};");
                sbr.AppendLine($"           fieldList[{fieldIndex}].fieldIndex = {fieldIndex};");

                // Without project password management no level is written, so the script default
                // of 0 lets every click navigate directly.
                if (GlobalFile.glbProject.PasswortVerwaltung != 0)
                {
                    sbr.AppendLine($"           fieldList[{fieldIndex}].berechtigung = {pr_Passwort};");
                }

                // An address is written only when it has bits. When the picture-offset flag is
                // set, the address string includes the offsets passed in here.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    if (Adresse.BildOffset_Verwenden)
                    {
                        sbr.AppendLine($"           fieldList[{fieldIndex}].pvAdr = new PVAdr({Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex)});");
                    }
                    else
                    {
                        sbr.AppendLine($"           fieldList[{fieldIndex}].pvAdr = new PVAdr({Adresse.ToWebRemoteString()});");
                    }
                    sbr.AppendLine($"           fieldList[{fieldIndex}].pvAdr.usePictureOffset = '{Adresse.BildOffset_Verwenden.ToString().ToLower()}';");
                    sbr.AppendLine($"           fieldList[{fieldIndex}].pvAdr.usePictureArrayOffset = '{Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower()}';");
                }
                // The status address follows the same rules. Its bits drive hiding, the overlay
                // and click blocking in the script.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                    {
                        sbr.AppendLine($"           fieldList[{fieldIndex}].statusAdr = new PVAdr({StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex)});");
                    }
                    else
                    {
                        sbr.AppendLine($"           fieldList[{fieldIndex}].statusAdr = new PVAdr({StatusAdresse.ToWebRemoteString()});");
                    }
                    sbr.AppendLine($"           fieldList[{fieldIndex}].statusAdr.usePictureOffset = '{StatusAdresse.BildOffset_Verwenden.ToString().ToLower()}';");
                    sbr.AppendLine($"           fieldList[{fieldIndex}].statusAdr.usePictureArrayOffset = '{StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower()}';");
                }


                // Text mode writes both state texts for the web language, escaped for a JavaScript
                // string literal.
                if (pr_AnzeigeAls == 0)
                {
                    int i = 0;
                    do
                    {
                        sbr.AppendLine($"           fieldList[{fieldIndex}].anzeige[{i}]" + " = '" + System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(pr_TextNr[i], GlobalFile.glbProject.webRemoteSettings.language)])) + "';");
                        i++;
                    } while (i <= 1);
	            }
	            else
	            {
                    int i = 0;
                    do
                    {
                        // Symbol slots with a negative number are skipped and stay undefined in
                        // the script. For example, 1234 at rotation 1 gives
                        // 'Symbols/12/34_90.png'.
                        if (pr_SymbolNR[i] >= 0)
                        {
                            sbr.AppendLine($"           fieldList[{fieldIndex}].anzeige[{i}]" + " = 'Symbols/" + Strings.Format(pr_SymbolNR[i] / 100, "00") + "/" + Strings.Format(pr_SymbolNR[i] % 100, "00") + symbolFileNameSuffix + ".png';");
                        }
                        i++;
                    } while (i <= 1);
	            }

                
                // When the call is not allowed, 'invalid' makes both mouse release and
                // AccessGranted do nothing.
                if (!aufrufOK)
                {
                    sbr.AppendLine($"           fieldList[{fieldIndex}].bildaufruf = 'invalid';");
                }
                else if (!string.IsNullOrEmpty(pr_Bildaufruf))
                {
                    int aufrufIndex = -1;
                    string auf = pr_Bildaufruf.Trim();

                    // A "bib" prefix is removed and flagged only when something follows it. A bare
                    // "bib" is left as it is and then fails to parse.
                    if (auf.StartsWith("bib", StringComparison.InvariantCultureIgnoreCase) && auf.Length > 3)
                    {
                        auf = auf.Substring(3);
                        sbr.AppendLine($"           fieldList[{fieldIndex}].bib = 'true';");
                    }

                    // Only non-negative numbers produce a target page, numbered one higher than
                    // the stored value. Anything else writes no target, so the script default of
                    // -1 (go back) applies.
                    if (int.TryParse(auf, out aufrufIndex) && aufrufIndex >= 0)
                    {
                        aufrufIndex += 1;
                        // Numbers from 1000 upward are written as they are; smaller ones are
                        // padded to three digits. For example, "5" gives bild_006.html and "999"
                        // gives bild_1000.html.
                        if (aufrufIndex >= 1000)
                        {
                            sbr.AppendLine($"           fieldList[{fieldIndex}].bildaufruf" + " = 'bild_" + aufrufIndex + ".html';");
                        }
                        else
                        {
                            sbr.AppendLine($"           fieldList[{fieldIndex}].bildaufruf" + " = 'bild_" + Strings.Format(aufrufIndex, "000") + ".html';");
                        }
                    }
                }
                // Uses the field's own offset properties, not the Offset_GR, Offset_PV and
                // Offset_ArrayIndex parameters of this method.
                sbr.AppendLine($"           fieldList[{fieldIndex}].pvOffsetString = '{GetPvOffsetString()}'");
                sbr.AppendLine($"           fieldList[{fieldIndex}].addMouseEventHandler(canvas);");
                sbr.AppendLine($"           fieldList[{fieldIndex}].refresh();");
                sbr.AppendLine("</script>");
                sbr = null;
            }
            catch (Exception)
            {
                // Any failure while building yields an empty string, so no partial markup is
                // returned.
                return string.Empty;
            }
            finally
            {
                schriftart = null;
                symbolFileNameSuffix = null;
            }
            return sb == null ? string.Empty : sb.ToString();
        }

        /// <summary>
        /// Builds a ';'-separated query part from the positive offsets only. For example, GR 3, PV
        /// 0 and Array 2 give "groffset=3;ayoffset=2", and all zero gives an empty string.
        /// </summary>
        private string GetPvOffsetString()
        {
            string s = string.Empty;
            if (Offset_GR > 0 | Offset_PV > 0 | Offset_Array > 0)
            {
                if (Offset_GR > 0)
                {
                    s += "groffset=" + Offset_GR;
                }
                if (Offset_PV > 0)
                {
                    if (!string.IsNullOrEmpty(s))
                    {
                        s += ";";
                    }

                    s += "pvoffset=" + Offset_PV;
                }
                if (Offset_Array > 0)
                {
                    if (!string.IsNullOrEmpty(s))
                    {
                        s += ";";
                    }
                    s += "ayoffset=" + Offset_Array;
                }
            }
            return s;
        }

        /// <summary>
        /// Copies styling from another menu field; any other type is ignored. With existingField
        /// true, size, display mode, rotation, symbols and texts are kept, and only the frame,
        /// transparency, corners, effect, colors and fonts are taken over. Exceptions are written
        /// to the error log instead of being thrown.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                if (tmp != null && tmp is Feld_Menü)
                {
                    Feld_Menü ftmp = (Feld_Menü)tmp;

                    // New fields also take the template's size, display mode, rotation, symbol
                    // numbers and text numbers, and their symbol paths are rebuilt from the
                    // numbers.
                    if (!existingField)
                    {
                        Width = ftmp.Width;
                        Height = ftmp.Height;
                        pr_AnzeigeAls = ftmp.AnzeigeAls;
                        pr_Winkel = ftmp.Winkel;

                        int i = 0;
                        int loopTo = checked(pr_SymbolNR.Length - 1);
                        for (int i1 = i; i1 <= loopTo; i1++)
                        {
                            pr_SymbolNR[i1] = ftmp[i1];
                            pr_TextNr[i1] = ftmp.get_TextNr(i1);
                            int vorsatz = this[i1] / 100;
                            int fileindex = this[i1] % 100;
                            set_SymbolName(i1, GlobalFile.SymbolPath + Strings.Right("00" + vorsatz.ToString(), 2) + @"\" + Strings.Right("00" + fileindex.ToString(), 2));
                        }
                    }

                    // These fields are assigned directly, so no change flag and no CheckSize is
                    // triggered.
                    pr_Mode3D = ftmp.Mode3D;
                    pr_transparent = ftmp.Transparent;

                    RoundCorners = ftmp.RoundCorners;
                    Effect = ftmp.Effect;

                    // Exactly four colors are copied. The template must provide at least four.
                    pr_Farbwahl = new List<Color>();
                    int j = 0;
                    do
                    {
                        pr_Farbwahl.Add(ftmp.Farbwahl[j]);
                        j++;
                    } while (j <= 3);
                    BackColor = Farbwahl[0];

                    int k = 0;
                    // The new list holds the template's Font objects themselves, not copies.
                    int loopTo1 = checked(ftmp.Sprache.Count - 1);
                    // The font list is rebuilt from the template's fonts.
                    pr_Sprache = new List<Font>();
                    for (int k1 = k; k1 <= loopTo1; k1++)
                        pr_Sprache.Add(ftmp.Sprache[k1]);
                    // Languages beyond the template's fonts get a font from that language's
                    // RemoteZusatz entry when it is set and non-empty. Otherwise they get a 10 pt
                    // sans-serif font.
                    if (GlobalFile.glbProject.LanguageCount > ftmp.Sprache.Count)
                    {
                        int l = ftmp.Sprache.Count;
                        int loopTo2 = checked(GlobalFile.glbProject.LanguageCount - 1);
                        for (int l1 = l; l1 <= loopTo2; l1++)
                        {
                            if (GlobalFile.glbProject.RemoteZusatz[l1] != null && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[l1], string.Empty, false) != 0)
                            {
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[l1]));
                            }
                            else
                            {
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                            }
                        }
                    }

                    ftmp = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }
    }
}
