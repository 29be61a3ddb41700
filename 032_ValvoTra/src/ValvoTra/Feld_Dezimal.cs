/*
 * Implements a decimal-number field for a WinForms screen designer and for a generated web page.
 * The field holds a main address, four secondary addresses (MinWert, MaxWert, MinGW, MaxGW), a
 * scale factor and offset, digit counts, a unit, rotation, alignment, six colours and a blink
 * mask. Each is exposed as a property-grid property, and the setters mostly raise the global
 * change flag. Fields are filled by one of three constructors: from the designer defaults, from an
 * imported cOldFeldDaten record, or with only a picture number. OnPaint draws a preview in the
 * designer that always shows zero. For the web page, GetHTMLDefinition emits the shared JavaScript
 * constructor `dezimalfeld`, and GetHTML emits per-field script that creates an instance and
 * copies this object's settings into it, so the definition must already be on the page when that
 * script runs.
 */
namespace ValvoTra {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Globalization;
	using System.Text;
	using System.Windows.Forms;
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using ValvoTra.CustomPropertyGrid;
	using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;

	/// <summary>
	/// A numeric display and input field. In pr_Farbwahl, GetHTML maps entries 0 to 5 to bg_normal,
	/// bg_minGW, bg_maxGW, fg_normal, fg_minGW and fg_maxGW, so the list needs at least six
	/// entries.
	/// </summary>
	public class Feld_Dezimal : Feld {
		/// <summary>
		/// Address of the value that is shown and written. It is replaced only through the
		/// validating Adresse setter, or directly in the default constructor.
		/// </summary>
		private PVADR pr_Adresse;
		/// <summary>
		/// Added after scaling. In the web script the shown value is raw * faktor + offset, and
		/// input reverses this as (val - offset) / faktor. Example: raw 250, faktor 0.1, offset 5
		/// gives 30.
		/// </summary>
		private float pr_Offset;
		/// <summary>
		/// Scale factor applied to the raw value. GetHTML writes 0 as 1, and the web setPV skips
		/// the division when the factor is 0 or 1.
		/// </summary>
		private float pr_Faktor;
		/// <summary>
		/// Selects the type suffix that the web script sends with every address: 0 is 'FPmitVZ', 1
		/// is 'GP', 2 is 'FPohneVZ', and anything else falls back to 'FPmitVZ'. It also sets the
		/// default input range in AccessGranted.
		/// </summary>
		private int pr_AnzeigeAls;
		/// <summary>
		/// A value of 1 turns MinGW/MaxGW from colour thresholds into a tolerance band that asks
		/// for confirmation when the web setPV writes a value.
		/// </summary>
		private int pr_Funktion;
		/// <summary>
		/// Number of fraction digits. The web formatter truncates to this count instead of
		/// rounding.
		/// </summary>
		private int pr_Nachkommastellen;
		/// <summary>
		/// Minimum number of integer digits, padded with zeros. It is sent to the web script as
		/// vorkommastellen. The import constructor accepts 0 to 9 and otherwise uses 1.
		/// </summary>
		private int pr_LeadingZeros;
		/// <summary>
		/// The MinWert and MaxWert addresses clamp the shown value in the web script and bound the
		/// numpad range.
		/// </summary>
		private PVADR pr_MinWertAdresse;
		private PVADR pr_MaxWertAdresse;
		/// <summary>
		/// The MinGW and MaxGW addresses select the alternate colours and the blink index in the
		/// web script, except for colouring when Funktion is 1.
		/// </summary>
		private PVADR pr_MinGWAdresse;
		private PVADR pr_MaxGWAdresse;
		private bool pr_Eingabefeld;
		/// <summary>
		/// Access level sent as berechtigung only when project password management is active. A
		/// level of 0 opens the numpad without an authorization request.
		/// </summary>
		private int pr_Passwort;
		private bool pr_Mode3D;
		/// <summary>
		/// Initialised to "ohne" by the default constructor. The import constructor takes the
		/// trimmed HotKey.
		/// </summary>
		private string pr_Funktionstaste;
		private bool pr_transparent;
		/// <summary>
		/// Quarter-turn rotation code. In OnPaint, 1 rotates by 270°, 2 by 180° and 3 by 90°; the
		/// canvas uses the matching -90°, -180° and +90° turns.
		/// </summary>
		private int pr_winkel;
		/// <summary>
		/// When true, values read from the secondary addresses are multiplied by Faktor in the web
		/// script. The offset is never added to them.
		/// </summary>
		private bool pr_gwFactor;
		/// <summary>
		/// Text alignment: 0 is right, 1 is centred and 2 is left. In OnPaint any other value
		/// leaves the text at x = 0.
		/// </summary>
		private int pr_ausrichtung;
		private List<Color> pr_Farbwahl;
		/// <summary>
		/// Blink mask tested in the web blink() function as blinken &amp; 2^index. Bit 0 covers the
		/// normal state, bit 1 a value below MinGW and bit 2 a value above MaxGW.
		/// </summary>
		private byte pr_Blinken;
		/// <summary>
		/// Unit text appended directly after the number with no separator. Every constructor sets
		/// it to empty so the trimming getter never sees null.
		/// </summary>
		private string pr_Einheit;

		// ********************************************
		// Eigenschaften
		// ********************************************
		#region Eigenschaften
		[Browsable(false)]
		public virtual bool Auto_Size {
			get {
				return this.pr_Autosize;
			}

			// Unlike the grid properties, this setter does not raise the global change flag.
			set {
				this.pr_Autosize = value;
			}
		}

		/// <summary>
		/// The value is read by OnPaint and sent to the web script as ausrichtung. Its codes are
		/// described at pr_ausrichtung.
		/// </summary>
		[customCategory("*Darstellung"), DisplayName("*TextOrder"), PropertyOrder(8), customDescription("*Ausrichtung_desc"), TypeConverter(typeof(DezimalAusrichtungConverter))]
		public virtual int Ausrichtung {
			get {
				return this.pr_ausrichtung;
			}
			set {
				this.pr_ausrichtung = value;
				// Marks the global change state. The other grid setters in this class do the same,
				// most of them without comparing the new value to the old one.
				GlobalFile.SetChangeFlag(true);
			}
		}

		/// <summary>
		/// Read-only placeholder whose grid row opens ViewEditor. The getter always returns "..."
		/// and stores nothing.
		/// </summary>
		[DisplayName("*Dars"), Editor(typeof(ViewEditor), typeof(UITypeEditor)), customCategory("*Darstellung")]
		[customDescription("*Darstellung_desc")]
		[PropertyOrder(11)]
		public string Darstellung {
			get {
				return "...";
			}
		}

		[customDescription("*Chart_Measurement_unit_desc"), DisplayName("*Chart_Measurement_unit"), PropertyOrder(12), customCategory("*Darstellung")]
		public string Einheit {
			get {
				// Trailing whitespace is removed on both read and write, so "kg  " is stored and
				// returned as "kg".
				return this.pr_Einheit.TrimEnd();
			}
			set {
				// A null value throws NullReferenceException from TrimEnd, so callers must pass a
				// string (possibly empty).
				this.pr_Einheit = value.TrimEnd();
				GlobalFile.SetChangeFlag(true);
			}
		}

		[customDescription("*BackgrndTransparent_desc"), DisplayName("*BackgrndTransparent"), TypeConverter(typeof(BooleanConverter))]
		[PropertyOrder(99), customCategory("*Darstellung")]
		public bool Transparent {
			get {
				return this.pr_transparent;
			}
			set {
				// Only an actual change updates the field and raises the change flag.
				if (value != this.pr_transparent) {
					this.pr_transparent = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		/// <summary>
		/// Rotation code stored as described at pr_winkel. It is copied from a template only for
		/// new fields in setViewSettings.
		/// </summary>
		[customDescription("*Rotation_desc"), customCategory("*Darstellung"), DisplayName("*Rotation")]
		[TypeConverter(typeof(RotationConverter))]
		[PropertyOrder(20)]
		public int Winkel {
			get {
				return this.pr_winkel;
			}
			set {
				this.pr_winkel = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*Adresse"), customCategory("*AdressInfo"), PropertyOrder(1)]
		[TypeConverter(typeof(PVConverter))]
		[customDescription("*Adresse_desc")]
		public PVADR Adresse {
			get {
				return this.pr_Adresse;
			}
			set {
				// The new address must pass isValid with main-address (Hauptadresse) restrictions.
				// A rejected address is silently dropped, and the old one stays with no exception
				// and no change flag.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse))) {
					// Carries the current array index over to the new address, so picking a
					// different address in the grid keeps the index set through
					// Hauptadresse_ArrayIndex.
					if (this.pr_Adresse != null) {
						value.ArrayIndex = this.pr_Adresse.ArrayIndex;
					}
					this.pr_Adresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*AdressInfo_desc"), TypeConverter(typeof(PVNameConverter)), customCategory("*AdressInfo"), DisplayName("*GlbName"), PropertyOrder(2)]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		public string AdressInfo {
			get {
				// Shows getInfo of the main address, or an empty string when no address is set.
				if (this.pr_Adresse != null) {
					return this.pr_Adresse.getInfo;
				}
				return string.Empty;
			}
		}

		[DisplayName("*Bild_Offset_verwenden"), PropertyOrder(3), customDescription("*Bild_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo")]
		public bool Hauptadresse_Bild_Offset_verwenden {
			get {
				// Slot 0 of the base indexer belongs to the main address. The MinWert, MaxWert,
				// MinGW and MaxGW groups use slots 1 to 4.
				return this[0];
			}
			set {
				// The indexer slot and the change flag are updated before the address object is
				// touched. With a null pr_Adresse the last step throws after those two updates
				// have already taken effect.
				this[0] = value;
				GlobalFile.SetChangeFlag(true);
				this.pr_Adresse.BildOffset_Verwenden = value;
			}
		}

		[DisplayName("*ArrayItem"), PropertyOrder(4), TypeConverter(typeof(ArrayIndex_Converter)), customDescription("*ArrayItem_desc"), customCategory("*AdressInfo")]
		public int Hauptadresse_ArrayIndex {
			get {
				if (this.pr_Adresse != null) {
					return this.pr_Adresse.ArrayIndex;
				}
				return 0;
			}
			set {
				// Delegates to the base SetArrayGrenzen. Both the address field and the value are
				// passed by ref, so that method can replace or adjust either one.
				this.SetArrayGrenzen(ref this.pr_Adresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden"), customCategory("*AdressInfo"), PropertyOrder(5), TypeConverter(typeof(BooleanConverter)), customDescription("*Array_Offset_verwenden_desc")]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden {
			get {
				// Reads as false when there is no address, and the setter below does nothing in
				// that case, not even raising the change flag.
				if (this.pr_Adresse != null) {
					return this.pr_Adresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set {
				if (this.pr_Adresse != null) {
					this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*Adresse"), customCategory("*AdressInfoMin"), PropertyOrder(3), customDescription("*MinAdresse_desc")]
		public PVADR MinWertAdresse {
			get {
				return this.pr_MinWertAdresse;
			}
			set {
				// Secondary addresses are checked with Nebenadresse restrictions. As with the main
				// address, a rejected value is ignored and the previous array index is kept.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse))) {
					if (this.pr_MinWertAdresse != null) {
						value.ArrayIndex = this.pr_MinWertAdresse.ArrayIndex;
					}
					this.pr_MinWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*AdressInfoMin"), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), DisplayName("*GlbName"), TypeConverter(typeof(PVNameConverter))]
		[customDescription("*AdressInfoMin_desc")]
		[PropertyOrder(4)]
		public string AdressInfoMin {
			get {
				if (this.pr_MinWertAdresse != null) {
					return this.pr_MinWertAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[TypeConverter(typeof(BooleanConverter)), DisplayName("*Bild_Offset_verwenden"), PropertyOrder(5)]
		[customDescription("*Bild_Offset_verwenden_desc")]
		[customCategory("*AdressInfoMin")]
		public bool MinWertAdresse_Bild_Offset_verwenden {
			get {
				// Uses indexer slot 1. The setter dereferences pr_MinWertAdresse without a null
				// check, after storing the slot and raising the flag.
				return this[1];
			}
			set {
				this[1] = value;
				GlobalFile.SetChangeFlag(true);
				this.pr_MinWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[customDescription("*ArrayItem_desc"), DisplayName("*ArrayItem"), PropertyOrder(6), customCategory("*AdressInfoMin")]
		public int MinWertAdresse_ArrayIndex {
			get {
				if (this.pr_MinWertAdresse != null) {
					return this.pr_MinWertAdresse.ArrayIndex;
				}
				return 0;
			}
			set {
				// Delegates to SetArrayGrenzen by ref, the same way as the main address.
				this.SetArrayGrenzen(ref this.pr_MinWertAdresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfoMin"), PropertyOrder(7), customDescription("*Array_Offset_verwenden_desc")]
		public bool MinWertAdresse_ArrayIndexOffset_Verwenden {
			get {
				if (this.pr_MinWertAdresse != null) {
					return this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set {
				if (this.pr_MinWertAdresse != null) {
					this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*Adresse"), customDescription("*MaxAdresse_desc"), customCategory("*AdressInfoMax"), PropertyOrder(5)]
		public PVADR MaxWertAdresse {
			get {
				return this.pr_MaxWertAdresse;
			}
			set {
				// Same rules as MinWertAdresse: Nebenadresse validation, silent rejection, and the
				// old array index is kept.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse))) {
					if (this.pr_MaxWertAdresse != null) {
						value.ArrayIndex = this.pr_MaxWertAdresse.ArrayIndex;
					}
					this.pr_MaxWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), TypeConverter(typeof(PVNameConverter)), DisplayName("*GlbName"), customCategory("*AdressInfoMax")]
		[customDescription("*AdressInfoMax_desc")]
		[PropertyOrder(6)]
		public string AdressInfoMax {
			get {
				if (this.pr_MaxWertAdresse != null) {
					return this.pr_MaxWertAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[customCategory("*AdressInfoMax"), TypeConverter(typeof(BooleanConverter)), customDescription("*Bild_Offset_verwenden_desc"), DisplayName("*Bild_Offset_verwenden"), PropertyOrder(7)]
		public bool MaxWertAdresse_Bild_Offset_verwenden {
			get {
				// Unlike the other address groups, this getter returns false when the MaxWert
				// address is missing instead of reading indexer slot 2.
				if (this.pr_MaxWertAdresse != null) {
					return this[2];
				}

				return false;
			}
			set {
				// Slot 2 and the change flag are written even when the address is null, but the
				// address object is only updated when it exists.
				this[2] = value;
				GlobalFile.SetChangeFlag(true);
				if (this.pr_MaxWertAdresse != null) {
					this.pr_MaxWertAdresse.BildOffset_Verwenden = value;
				}
			}
		}

		[DisplayName("*ArrayItem"), PropertyOrder(8), customDescription("*ArrayItem_desc"), customCategory("*AdressInfoMax")]
		public int MaxWertAdresse_ArrayIndex {
			get {
				if (this.pr_MaxWertAdresse != null) {
					return this.pr_MaxWertAdresse.ArrayIndex;
				}
				return 0;
			}
			set {
				this.SetArrayGrenzen(ref this.pr_MaxWertAdresse, ref value);
			}
		}

		[customCategory("*AdressInfoMax"), DisplayName("*Array_Offset_verwenden"), customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter))]
		[PropertyOrder(9)]
		public bool MaxWertAdresse_ArrayIndexOffset_Verwenden {
			get {
				if (this.pr_MaxWertAdresse != null) {
					return this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set {
				if (this.pr_MaxWertAdresse != null) {
					this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[DisplayName("*Adresse"), PropertyOrder(7), customDescription("*MinGrenzwertAdresse_desc"), customCategory("*AdressInfoMinGW")]
		public PVADR MinGWAdresse {
			get {
				return this.pr_MinGWAdresse;
			}
			set {
				// The MinGW address is validated like the other secondary addresses and keeps the
				// previous array index.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse))) {
					if (this.pr_MinGWAdresse != null) {
						value.ArrayIndex = this.pr_MinGWAdresse.ArrayIndex;
					}
					this.pr_MinGWAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*AdressInfoMinGW"), PropertyOrder(8), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), DisplayName("*GlbName"), TypeConverter(typeof(PVNameConverter)), customDescription("*AdressInfoMinGW_desc")]
		public string AdressInfoMinGW {
			get {
				if (this.pr_MinGWAdresse != null) {
					return this.pr_MinGWAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[TypeConverter(typeof(BooleanConverter)), PropertyOrder(9), customDescription("*Bild_Offset_verwenden_desc"), customCategory("*AdressInfoMinGW"), DisplayName("*Bild_Offset_verwenden")]
		public bool MinGWAdresse_Bild_Offset_verwenden {
			get {
				// Uses indexer slot 3. The setter dereferences the MinGW address without a null
				// check after updating the slot.
				return this[3];
			}
			set {
				this[3] = value;
				GlobalFile.SetChangeFlag(true);
				this.pr_MinGWAdresse.BildOffset_Verwenden = value;
			}
		}

		[DisplayName("*ArrayItem"), PropertyOrder(10), customDescription("*ArrayItem_desc"), customCategory("*AdressInfoMinGW")]
		public int MinGWAdresse_ArrayIndex {
			get {
				if (this.pr_MinGWAdresse != null) {
					return this.pr_MinGWAdresse.ArrayIndex;
				}
				return 0;
			}
			set {
				this.SetArrayGrenzen(ref this.pr_MinGWAdresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden"), customCategory("*AdressInfoMinGW"), PropertyOrder(11), TypeConverter(typeof(BooleanConverter)), customDescription("*Array_Offset_verwenden_desc")]
		public bool MinGWAdresse_ArrayIndexOffset_Verwenden {
			get {
				if (this.pr_MinGWAdresse != null) {
					return this.pr_MinGWAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set {
				if (this.pr_MinGWAdresse != null) {
					this.pr_MinGWAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*MaxGrenzwertAdressse_desc"), customCategory("*AdressInfoMaxGW"), DisplayName("*Adresse"), PropertyOrder(9)]
		public PVADR MaxGWAdresse {
			get {
				return this.pr_MaxGWAdresse;
			}
			set {
				// The MaxGW address is validated like the other secondary addresses and keeps the
				// previous array index.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse))) {
					if (this.pr_MaxGWAdresse != null) {
						value.ArrayIndex = this.pr_MaxGWAdresse.ArrayIndex;
					}
					this.pr_MaxGWAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[TypeConverter(typeof(PVNameConverter)), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), customCategory("*AdressInfoMaxGW"), PropertyOrder(10), DisplayName("*GlbName"), customDescription("*AdressInfoMaxGW_desc")]
		public string AdressInfoMaxGW {
			get {
				if (this.pr_MaxGWAdresse != null) {
					return this.pr_MaxGWAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[PropertyOrder(11), DisplayName("*Bild_Offset_verwenden"), customDescription("*Bild_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfoMaxGW")]
		public bool MaxGWAdresse_Bild_Offset_verwenden {
			get {
				// Uses indexer slot 4. The setter dereferences the MaxGW address without a null
				// check after updating the slot.
				return this[4];
			}
			set {
				this[4] = value;
				GlobalFile.SetChangeFlag(true);
				this.pr_MaxGWAdresse.BildOffset_Verwenden = value;
			}
		}

		[PropertyOrder(12), DisplayName("*ArrayItem"), customDescription("*ArrayItem_desc"), customCategory("*AdressInfoMaxGW")]
		public int MaxGWAdresse_ArrayIndex {
			get {
				if (this.pr_MaxGWAdresse != null) {
					return this.pr_MaxGWAdresse.ArrayIndex;
				}
				return 0;
			}
			set {
				this.SetArrayGrenzen(ref this.pr_MaxGWAdresse, ref value);
			}
		}

		[DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customDescription("*Array_Offset_verwenden_desc"), PropertyOrder(13), customCategory("*AdressInfoMaxGW")]
		public bool MaxGWAdresse_ArrayIndexOffset_Verwenden {
			get {
				if (this.pr_MaxGWAdresse != null) {
					return this.pr_MaxGWAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set {
				if (this.pr_MaxGWAdresse != null) {
					this.pr_MaxGWAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*Offset_desc"), DisplayName("*Offset"), PropertyOrder(12), customCategory("*Verhalten")]
		public float Offset {
			get {
				return this.pr_Offset;
			}
			set {
				this.pr_Offset = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[PropertyOrder(13), TypeConverter(typeof(FaktorConverter)), customDescription("*Faktor_desc"), customCategory("*Verhalten"), DisplayName("*Faktor")]
		public float Faktor {
			get {
				return this.pr_Faktor;
			}
			set {
				this.pr_Faktor = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[PropertyOrder(15), customCategory("*Verhalten"), DisplayName("*DezimalAnzeige"), customDescription("*DezimalAnzeige_desc"), TypeConverter(typeof(AnzeigeAlsConverter))]
		public int Anzeige {
			get {
				return this.pr_AnzeigeAls;
			}
			set {
				this.pr_AnzeigeAls = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(FunktionConverter)), DisplayName("*Funktion"), PropertyOrder(16), customDescription("*Funktion_desc"), customCategory("*Verhalten")]
		public int Funktion {
			get {
				return this.pr_Funktion;
			}
			set {
				this.pr_Funktion = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*Nachkomma"), TypeConverter(typeof(NachkommaConverter)), PropertyOrder(18), customDescription("*Nachkomma_desc"), customCategory("*Verhalten")]
		public int Nachkommastellen {
			get {
				return this.pr_Nachkommastellen;
			}
			set {
				this.pr_Nachkommastellen = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[PropertyOrder(17), DisplayName("*LeadingZeros"), customDescription("*LeadingZeros_desc"), TypeConverter(typeof(NachkommaConverter)), customCategory("*Verhalten")]
		public int LeadingZeros {
			get {
				return this.pr_LeadingZeros;
			}
			set {
				this.pr_LeadingZeros = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[PropertyOrder(19), DisplayName("*Eingabefeld"), TypeConverter(typeof(BooleanConverter)), customCategory("*Verhalten"), customDescription("*Eingabefeld_desc")]
		public bool Eingabefeld {
			get {
				return this.pr_Eingabefeld;
			}
			set {
				this.pr_Eingabefeld = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*Passwort"), TypeConverter(typeof(PasswortConverter)), customCategory("*Verhalten"), PropertyOrder(20), customDescription("*Berechtigung_desc")]
		public int Passwort {
			get {
				return this.pr_Passwort;
			}
			set {
				this.pr_Passwort = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*3DRahmen"), PropertyOrder(21), customCategory("*Darstellung"), TypeConverter(typeof(BooleanConverter)), customDescription("*3DRahmen_desc")]
		public bool Mode3D {
			get {
				return this.pr_Mode3D;
			}
			set {
				this.pr_Mode3D = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(ShortCutConverter)), customCategory("*Verhalten"), DisplayName("*Funktionstaste"), customDescription("*Funktionstaste_desc"), Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
		[PropertyOrder(22)]
		public string Funktionstaste {
			get {
				return this.pr_Funktionstaste;
			}
			set {
				this.pr_Funktionstaste = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public List<Color> Farbwahl {
			get {
				return this.pr_Farbwahl;
			}
			set {
				this.pr_Farbwahl = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public byte Blinken {
			get {
				return this.pr_Blinken;
			}
			set {
				this.pr_Blinken = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public Font Sprache {
			get {
				return this.pr_Sprache[0];
			}
			set {
				this.pr_Sprache[0] = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(BooleanConverter)), DisplayName("*GWFactor"), PropertyOrder(14), customDescription("*GWFactor_desc"), customCategory("*Verhalten")]
		public bool GWFactor {
			get {
				return this.pr_gwFactor;
			}
			set {
				// Besides the change flag, a real change also sets the base Changed flag. Setting
				// the same value again does neither.
				if (value != this.pr_gwFactor) {
					this.pr_gwFactor = value;
					GlobalFile.SetChangeFlag(true);
					this.Changed = true;
				}
			}
		}
		#endregion

		// ********************************************
		// Konstruktoren, Destruktoren
		// ********************************************
		#region Konstruktoren

		public Feld_Dezimal() {
			// Set first so the Einheit getter never calls TrimEnd on null.
			this.pr_Einheit = "";

			this.FeldName = string.Empty;
			this.Layer = 0;

			// All five addresses start as new PVADR objects built from zeros, so the address
			// properties never start out null here.
			this.pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			// A factor of 1 leaves raw values unchanged.
			this.pr_Faktor = 1;

			this.pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_MinGWAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_MaxGWAdresse = new PVADR(0, 0, 0, 0, 0);

			// A text default for the shortcut, taken as it stands.
			this.pr_Funktionstaste = "ohne";
			this.pr_ausrichtung = 0;

			// Copies size, colours, fonts and display settings from the first designer default.
			// The colour list is only created by this call, so a default that is not a
			// Feld_Dezimal leaves pr_Farbwahl null.
			this.setViewSettings(GlobalFile.fieldDefaults[0]);
		}

		/// <summary>
		/// Builds a field from an imported record. It goes through the public setters, so most
		/// assignments also raise the change flag, and the order of the address and array-index
		/// steps matters.
		/// </summary>
		public Feld_Dezimal(cOldFeldDaten f) {
			this.pr_Einheit = "";

			this.pr_Feldnummer = f.FeldNum;
			this.FeldName = f.FeldNam.TrimEnd();
			// Text parameter 5 is the high byte and 4 the low byte. Example: 1 and 44 give 256 +
			// 44 = 300.
			this.InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
			this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			this.isMarkiert = false;

			this.BildNr = f.BildNr;

			// Only layers 0 to 15 are accepted; anything else becomes 0.
			if (f.Layer >= 0 & f.Layer <= 15) {
				this.Layer = f.Layer;
			} else {
				this.Layer = 0;
			}
			isFixed = f.Fixed;
			this.RoundCorners = f.RoundCorners;
			this.Effect = f.Effect;
			this.FieldgroupableBlocked = f.FieldGroupableBlocked;

			this.Offset = f.Offset;
			// Conversion.Val reads the leading number with a dot as separator regardless of
			// culture. Example: "0.5" gives 0.5, and text that does not start with a number gives
			// 0.
			this.Faktor = (float)Conversion.Val(f.Formel);
			string tmpString;
			// Aufruf carries the leading-zero count and optionally the unit.
			if (f.Aufruf != null && Operators.CompareString(f.Aufruf.Trim(), string.Empty, false) != 0) {
				//Einheit|Leading
				tmpString = f.Aufruf.TrimEnd();
				//Einheit
				if (Strings.InStr(1, tmpString, "|", CompareMethod.Binary) > 1) {
					// Example "3|kg": the bar is at position 2, so the unit becomes the last two
					// characters, "kg", and the count text becomes "3". A bar in position 1 fails
					// the test, so the whole text is parsed as the count.
					this.Einheit = Strings.Right(tmpString, tmpString.Length - Strings.InStr(1, tmpString, "|", CompareMethod.Binary));
					tmpString = Strings.Left(tmpString, Strings.InStr(1, tmpString, "|", CompareMethod.Binary) - 1);
				}
				int tmpInt;
				// Only 0 to 9 is accepted. "12", "x" or "|kg" all give 1.
				if (int.TryParse(tmpString.Trim(), out tmpInt) && tmpInt >= 0 && tmpInt <= 9) {
					this.LeadingZeros = tmpInt;
				} else {
					this.LeadingZeros = 1;
				}
			} else {
				this.LeadingZeros = 1;
			}
			this.Anzeige = f.get_TextVote(7);
			// The record's Winkel value is stored as Funktion. The rotation is read later from
			// text parameter 3.
			this.Funktion = f.Winkel;
			this.Nachkommastellen = f.Nachkomma;
			// These go through the validating setters. There is no previous address in this
			// constructor, so the array indexes are assigned separately below.
			this.MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, (short)f.MinAdr4, 0);
			this.MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, (short)f.MaxAdr4, 0);
			this.MinGWAdresse = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, (short)f.MinGrenz4, 0);
			this.MaxGWAdresse = new PVADR((int)f.MaxGrenz1, (int)f.MaxGrenz2, (int)f.MaxGrenz3, (short)f.MaxGrenz4, 0);
			try {
				// If the setter rejects this address, Adresse stays unset and the else branch
				// runs.
				this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, (short)f.Adresse4, (int)f.ArrayItem);
				if (this.Adresse != null) {
					this.Adresse.ArrayIndex = (int)f.ArrayItem;
				} else {
					// Fallback address built with 16 as the fourth argument, after which its
					// BitAnzahl is overwritten with the imported value. Any exception here,
					// including one from a second rejection, is swallowed.
					this.Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, 16, (int)f.ArrayItem);
					this.Adresse.BitAnzahl = (short)f.Adresse4;
				}
			} catch (Exception) {
			}
			// These assignments assume all four secondary addresses were accepted above, and they
			// run outside the try block.
			this.MinWertAdresse.ArrayIndex = (int)f.MinAdr_ArrayIndex;
			this.MaxWertAdresse.ArrayIndex = (int)f.MaxAdr_ArrayIndex;
			this.MinGWAdresse.ArrayIndex = (int)f.MinGrenz_ArrayIndex;
			this.MaxGWAdresse.ArrayIndex = (int)f.MaxGrenz_ArrayIndex;
			// Non-zero flags become true. D3Darst controls Mode3D in the same way.
			this.Eingabefeld = f.EinFeld != 0;
			this.Passwort = (int)f.PassWort;
			this.Mode3D = f.D3Darst != 0;
			this.Funktionstaste = f.HotKey.TrimEnd();
			// Text vote 6 controls scaling of the secondary addresses, and text vote 5 the
			// alignment.
			this.GWFactor = f.get_TextVote(6) != 0;
			this.Ausrichtung = f.get_TextVote(5);

			//User defined Colors [Farbstellung]
			this.pr_Farbwahl = new List<Color>();
			int i = 0;
			do {
				// Each stored value is read as ARGB and rebuilt with alpha 255 and red and blue
				// swapped. Example: stored 0x000000FF has B = 255, so the result is opaque red.
				Color tmpColor = Color.FromArgb((int)f[i]);
				this.pr_Farbwahl.Add(Color.FromArgb(255, tmpColor.B, tmpColor.G, tmpColor.R));
				i++;
			} while (i <= 5);
			// The normal background colour becomes the control's BackColor.
			this.BackColor = this.Farbwahl[0];

			//User defined Fonts [Op_Sprache]
			this.pr_Sprache.Add(f.getFont(0));

			//u.U. blinkend?
			this.Blinken = f.FüNull;

			//Drehung
			this.Winkel = f.get_TextPara(3);

			//Hintergrund transparent?
			if (GlobalFile.IsBit16(f.get_TextPara(0), 6)) {
				this.pr_transparent = true;
			}

			//Bildoffset
			this.BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;

			//Hauptadresse - Arrayitem
			this.Hauptadresse_ArrayIndex = f.Offset_Array;
		}

		/// <summary>
		/// Sets only the unit and the picture number. Addresses, colours and fonts are left unset,
		/// so OnPaint and GetHTML need them to be assigned before use.
		/// </summary>
		public Feld_Dezimal(int pic) {
			this.pr_Einheit = "";

			this.BildNr = pic;
		}

		#endregion

		// ********************************************
		// Sub-Routinen
		// ********************************************
		#region Subroutinen
		protected override void OnInvalidated(System.Windows.Forms.InvalidateEventArgs e) {
			// Returns without calling the base method, so this control does not raise its
			// Invalidated event.
			return;
		}

		/// <summary>
		/// Draws the designer preview: first the background, then the formatted text (always zero),
		/// then the optional 3D border, and finally the base painting.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe) {
			int textX = 0;

			if (this.pr_transparent) {
				// A transparent field never paints the normal background colour.
				this.BackColor = Color.Transparent;
			} else {
				switch (this.Effect) {
					case FieldEffect.None:
						this.BackColor = this.Farbwahl[0];
						break;
					default:
						Graphics effectGraphics = pe.Graphics;
						// Non-None effects are painted by the base DrawEffect using the normal
						// background and the normal foreground colour.
						this.DrawEffect(ref effectGraphics, this.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[3]);
						break;
				}
			}
			this.ForeColor = this.Farbwahl[3];

			string outVal = string.Empty;
			try {
				string format = string.Empty;
				// Example: LeadingZeros 3 and Nachkommastellen 2 give "000.00". A negative count
				// makes new string throw, and the catch shows "0.0".
				format = (new string('0', this.pr_LeadingZeros)) + "." + new string('0', this.pr_Nachkommastellen);
				double out_Val = 0;
				// The preview always formats 0.0, in the current culture, so the decimal separator
				// follows the designer's locale, for example "000,00".
				outVal = out_Val.ToString(format, CultureInfo.CurrentCulture);
				format = null;
			} catch (Exception) {
				outVal = "0.0";
			}

			// The unit is appended with no space, for example "000,00kg".
			if (this.Einheit.Length > 0)
				outVal = outVal + this.Einheit;

			// Codes 1 and 3 lay the text along the height, so Width and Height swap roles in the
			// position maths.
			switch (this.pr_winkel) {
				case 1:
				case 3:
					// Centres the text across the control's width. Example: width 30 and text
					// height 18 give Y = 6.
					int Y = System.Convert.ToInt32(System.Math.Round(((this.Width - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Height) / 2f)));

					switch (this.pr_ausrichtung) {
						case 0:
							// Right alignment along the height with a 2-pixel margin. Example:
							// height 100 and text width 40 give 58. Centring gives 30 and left
							// alignment gives 2.
							textX = System.Convert.ToInt32(System.Math.Round(((this.Height) - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Width - 2f)));
							break;
						case 1:
							textX = System.Convert.ToInt32(System.Math.Round(((this.Height) / 2d - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Width / 2f)));
							break;
						case 2:
							textX = 2;
							break;
						default:
							break;
					}
					// Only codes 1 and 3 can reach this switch. Each translates the origin to a
					// corner before rotating, so the rotated text falls inside the control.
					switch (this.pr_winkel) {
						case 1:
							//rechts nach links, Anzeige links
							pe.Graphics.TranslateTransform(0, this.Height);
							//zuerst um den Nullpunk drehen, d.h. rechts von Pic1 nach unten links
							pe.Graphics.RotateTransform(270f);
							//und dann im nun um 90 Grad gedrehten System zeichnen
							pe.Graphics.DrawString(outVal, this.pr_Sprache[0], new SolidBrush(this.ForeColor), textX, Y);
							//Drehung in den Urpsrung zurückversetzen
							pe.Graphics.ResetTransform();
							break;
						case 3:
							//von oben nach unten, Anzeige ganz rechts
							pe.Graphics.TranslateTransform(this.Width, 0);
							//zuerst um den Nullpunk drehen, d.h. rechts von Pic1 nach unten links
							pe.Graphics.RotateTransform(90f);
							//und dann im nun um 90 Grad gedrehten System zeichnen
							//linke untere Ecke wird nun zur rechten oberen Ecke
							pe.Graphics.DrawString(outVal, this.pr_Sprache[0], new SolidBrush(this.ForeColor), textX, Y);
							//Drehung in den Urpsrung zurückversetzen
							pe.Graphics.ResetTransform();
							break;
					}
					break;
				default:
					// Centres the text vertically. Example: height 30 and text height 18 give Y =
					// 6.
					Y = System.Convert.ToInt32(System.Math.Round(((this.Height) - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Height) / 2f));
					switch (this.pr_ausrichtung) {
						case 0:
							// Right alignment keeps a 2-pixel margin. Example: width 120 and text
							// width 50 give 68. Centring gives 35 and left alignment gives 2.
							textX = System.Convert.ToInt32(System.Math.Round(((this.Width) - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Width - 2f)));
							break;
						case 1:
							textX = System.Convert.ToInt32(System.Math.Round(((this.Width) / 2d - pe.Graphics.MeasureString(outVal, pr_Sprache[0]).Width / 2f)));
							break;
						case 2:
							textX = 2;
							break;
						default:
							break;
					}
					switch (this.pr_winkel) {
						// After moving the origin to the bottom-right corner and turning 180°, the
						// unrotated textX and Y land in the mirrored position.
						case 2:
							//recht links nach rechts, Anzeige rechts:
							pe.Graphics.TranslateTransform(this.Width, this.Height);
							//zuerst um den Nullpunk drehen, d.h. rechts von Pic1 nach unten links
							pe.Graphics.RotateTransform(180f);
							//und dann im nun um 180 Grad gedrehten System zeichnen
							pe.Graphics.DrawString(outVal, this.pr_Sprache[0], new SolidBrush(this.ForeColor), textX, Y);
							//Drehung in den Urpsrung zurückversetzen
							pe.Graphics.ResetTransform();
							break;
						// Code 0, and any code other than 1, 2 or 3, draws the text unrotated.
						default:
							pe.Graphics.DrawString(outVal, this.pr_Sprache[0], new SolidBrush(this.ForeColor), textX, Y);
							break;
					}
					break;
			}

			if (this.pr_Mode3D) {
				// Square corners, or a rounding the base RoundingInvalid rejects, use two 1-pixel
				// lines per edge. Otherwise the base DrawBorder_3D draws a rounded border.
				if ((this.RoundCorners == 0) || RoundingInvalid(RoundCorners)) {
					Pen penHigh;
					Pen penLow;
					Pen penHigh2;
					Pen penLow2;

					// Input fields get light left and top edges and dark right and bottom edges.
					// Display fields get the reverse pairing.
					if (this.pr_Eingabefeld) {
						penHigh = new Pen(GlobalFile.BorderColorDark, 1f);
						penLow = new Pen(GlobalFile.BorderColorLight, 1f);
						penHigh2 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
						penLow2 = new Pen(GlobalFile.BorderColorLightLight, 1f);
					} else {
						penHigh = new Pen(GlobalFile.BorderColorLight, 1f);
						penLow = new Pen(GlobalFile.BorderColorDark, 1f);
						penHigh2 = new Pen(GlobalFile.BorderColorLightLight, 1f);
						penLow2 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
					}
					// Each edge has an outer line at pixel 0 or at width/height minus 1, and an
					// inner line one pixel inward.
					pe.Graphics.DrawLine(penLow, 0, 0, 0, this.Height); //links
					pe.Graphics.DrawLine(penLow2, 1, 0, 1, this.Height - 1); //links
					pe.Graphics.DrawLine(penLow, 0, 0, this.Width, 0); //oben
					pe.Graphics.DrawLine(penLow2, 1, 1, this.Width, 1); //oben
					pe.Graphics.DrawLine(penHigh, (this.Width - 2), 1, (this.Width - 2), (this.Height)); //rechts
					pe.Graphics.DrawLine(penHigh2, (this.Width - 1), 0, (this.Width - 1), this.Height); //rechts
					pe.Graphics.DrawLine(penHigh, 1, (this.Height - 2), (this.Width - 2), (this.Height - 2)); //unten
					pe.Graphics.DrawLine(penHigh2, 0, (this.Height - 1), this.Width, (this.Height - 1)); //unten
					// All four pens are disposed on every call.
					penHigh.Dispose();
					penLow.Dispose();
					penHigh2.Dispose();
					penLow2.Dispose();
					penHigh = null;
					penLow = null;
					penHigh2 = null;
					penLow2 = null;
				} else {
					// The rounded border uses 3-pixel and 2-pixel pens. Input fields pass them to
					// DrawBorder_3D in swapped order to invert the bevel.
					Pen penHigh = new Pen(GlobalFile.BorderColorDark, 3);
					Pen penLow = new Pen(GlobalFile.BorderColorLight, 3);
					Pen penHigh2 = new Pen(GlobalFile.BorderColorDarkDark, 2);
					Pen penLow2 = new Pen(GlobalFile.BorderColorLightLight, 2);

					if (this.pr_Eingabefeld) {
						this.DrawBorder_3D(pe.Graphics, this.RoundCorners, penLow2, penHigh2, penLow, penHigh, this.Width, this.Height);
					} else {
						this.DrawBorder_3D(pe.Graphics, this.RoundCorners, penHigh, penLow, penHigh2, penLow2, this.Width, this.Height);
					}
					penHigh.Dispose();
					penLow.Dispose();
					penHigh2.Dispose();
					penLow2.Dispose();
					penHigh = null;
					penLow = null;
					penHigh2 = null;
					penLow2 = null;
				}
			}
			// Called after the custom drawing, so Paint event handlers draw on top of the value
			// and border.
			base.OnPaint(pe);
			return;
		}

		public override string ToString() {
			// Returns the localised type name for the key, not any field data.
			return GlobalFile.Language.GetString("*field_type_dezimal");
		}
		#endregion

		#region Web
		/// <summary>
		/// Builds the JavaScript constructor shared by all decimal fields on a web page. It is
		/// static and uses no instance data, and any exception leaves the partly built text to be
		/// returned.
		/// </summary>
		public static string GetHTMLDefinition() {
			StringBuilder definition = null;
			try {
				definition = new StringBuilder();
				StringBuilder sb = definition;
				sb.AppendLine("var dezimalfeld = function(canvas){");
				sb.AppendLine();
				sb.AppendLine("   var canv;");
				sb.AppendLine("   var that = this;");
				sb.AppendLine();
				// Default settings, which GetHTML then overwrites per field. Flags are the strings
				// 'true' and 'false', not JavaScript booleans, and every test below compares them
				// as strings.
				sb.AppendLine("   this.pvAdr = null;");
				sb.AppendLine("   this.minAdr = null;");
				sb.AppendLine("   this.maxAdr = null;");
				sb.AppendLine("   this.minGWAdr = null;");
				sb.AppendLine("   this.maxGWAdr = null;");
				sb.AppendLine("   this.anzeigeAls = 0;");
				sb.AppendLine("   this.funktion = 0;");
				sb.AppendLine("   this.nebenAdrFaktor = 'false';");
				sb.AppendLine("   this.offset = 0;");
				sb.AppendLine("   this.faktor = 1;");
				sb.AppendLine("   this.ausrichtung = 0;");
				sb.AppendLine("   this.winkel = 0;");
				sb.AppendLine("   this.border3D = 'false';");
				sb.AppendLine("   this.effekt = 'none';");
				sb.AppendLine("   this.vorkommastellen = 1;");
				sb.AppendLine("   this.nachkommastellen = 0;");
				sb.AppendLine("   this.eingabefeld = 'false';");
				sb.AppendLine("   this.transparent = 'false';");
				sb.AppendLine("   this.statusAdr = null;");
				sb.AppendLine("   this.einheit = ' ';");
				sb.AppendLine("   this.bg_normal = 0;");
				sb.AppendLine("   this.bg_minGW = 0;");
				sb.AppendLine("   this.bg_maxGW = 0;");
				sb.AppendLine("   this.fg_normal = 0;");
				sb.AppendLine("   this.fg_minGW = 0;");
				sb.AppendLine("   this.fg_maxGW = 0;");
				sb.AppendLine("   this.blinken = 0;");
				sb.AppendLine("   this.berechtigung = 0;");
				sb.AppendLine("   this.font = '16px Arial';");
				sb.AppendLine("   this.fieldIndex = 0;");
				sb.AppendLine("   this.mouseDown = 'false';");
				sb.AppendLine();
				// Stores the canvas in a closure variable that draw() uses.
				sb.AppendLine("   function constr(){");
				sb.AppendLine("       canv = canvas;");
				sb.AppendLine("   };constr();");
				sb.AppendLine();
				// Clears the canvas, then scales, clamps and formats the value, picks colours,
				// paints the background and text, and adds the border and any status overlay.
				sb.AppendLine("   this.draw = function(){");
				sb.AppendLine("       var context = canv.getContext('2d');");
				sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				sb.AppendLine();
				sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				// Status bit 4 leaves the canvas cleared and draws nothing. Example: a status of 5
				// hides the field.
				sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
				sb.AppendLine("       }");
				sb.AppendLine("       var val = 0;");
				sb.AppendLine("       var minVal = 0;");
				sb.AppendLine("       var maxVal = 0;");
				sb.AppendLine("       var bgColor = this.bg_normal;");
				sb.AppendLine("       var fgColor = this.fg_normal;");
				sb.AppendLine();
				sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				// Without a usable main address the field shows 0.
				sb.AppendLine("           val = this.pvAdr.wert * this.faktor + this.offset;");
				sb.AppendLine("       else");
				sb.AppendLine("           val = 0;");
				sb.AppendLine();
				// The MinWert/MaxWert values clamp the scaled value. Example: val 130 with a
				// MaxWert of 100 and factor 1 shows 100. The offset is never added to these
				// bounds.
				sb.AppendLine("       if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
				sb.AppendLine("           minVal = this.minAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               minVal *= this.faktor;");
				sb.AppendLine("           if (val < minVal)");
				sb.AppendLine("               val = minVal;");
				sb.AppendLine("       }");
				sb.AppendLine();
				sb.AppendLine("       if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
				sb.AppendLine("           maxVal = this.maxAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               maxVal *= this.faktor;");
				sb.AppendLine("           if (val > maxVal)");
				sb.AppendLine("               val = maxVal;");
				sb.AppendLine("       }");
				sb.AppendLine();
				// From here val is a string. The MinGW/MaxGW comparisons rely on JavaScript
				// turning it back into a number.
				sb.AppendLine("       val = this.formatNumber(val, this.vorkommastellen, this.nachkommastellen);");
				sb.AppendLine();
				// With funktion 1 the MinGW/MaxGW addresses do not colour the field. setPV uses
				// them as tolerances instead.
				sb.AppendLine("       if (this.funktion != 1 && this.minGWAdr != null && this.minGWAdr.bitanzahl > 0){");
				sb.AppendLine("           var minGW = this.minGWAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               minGW *= this.faktor;");
				sb.AppendLine("           if (minGW > val){");
				sb.AppendLine("               bgColor = this.bg_minGW;");
				sb.AppendLine("               fgColor = this.fg_minGW;");
				sb.AppendLine("           }");
				sb.AppendLine("       }");
				// This check runs after the MinGW check, so when both thresholds are crossed the
				// MaxGW colours win.
				sb.AppendLine("       if (this.funktion != 1 && this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0){");
				sb.AppendLine("           var maxGW = this.maxGWAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               maxGW *= this.faktor;");
				sb.AppendLine("           if (maxGW < val){");
				sb.AppendLine("               bgColor = this.bg_maxGW;");
				sb.AppendLine("               fgColor = this.fg_maxGW;");
				sb.AppendLine("           }");
				sb.AppendLine("       }");
				sb.AppendLine();
				// blinkState is set only by blink(), and stays undefined until then. While it is
				// 'true' the two colours are swapped.
				sb.AppendLine("       if (this.blinkState == 'true'){");
				sb.AppendLine("           var tmp = bgColor;");
				sb.AppendLine("           bgColor = fgColor;");
				sb.AppendLine("           fgColor = tmp;");
				sb.AppendLine("       }");
				sb.AppendLine("");
				// The unit is appended after formatting, so it never affects the padding.
				sb.AppendLine("       val += this.einheit;");
				sb.AppendLine();
				// With effekt 'none' the background is a plain fill. Any other effect goes to the
				// page's drawEffect.
				sb.AppendLine("       if (this.transparent == 'false'){");
				sb.AppendLine("           if (this.effekt == 'none'){");
				sb.AppendLine("               context.fillStyle = bgColor;");
				sb.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
				sb.AppendLine("           }else{");
				sb.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, bgColor, fgColor);");
				sb.AppendLine("           }");
				sb.AppendLine("       }");
				sb.AppendLine();
				sb.AppendLine("       context.fillStyle = fgColor;");
				sb.AppendLine("       context.font = this.font;");
				sb.AppendLine("       context.textBaseline = 'middle';");
				sb.AppendLine();
				sb.AppendLine("       var w = canv.width;");
				sb.AppendLine("       var h = canv.height;");
				sb.AppendLine();
				// Rotation is applied about the canvas centre. Codes 1 and 3 swap w and h so the
				// alignment below works in the rotated frame.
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
				sb.AppendLine("");
				// The default, right alignment, keeps a 4-pixel margin, while the designer preview
				// uses 2 pixels. Left alignment starts at x = 2.
				sb.AppendLine("       switch (this.ausrichtung){");
				sb.AppendLine("               case 1:");
				sb.AppendLine("                       context.textAlign = 'center';");
				sb.AppendLine("                       context.fillText(val, w / 2, h / 2);");
				sb.AppendLine("                       break;");
				sb.AppendLine("               case 2:");
				sb.AppendLine("                       context.textAlign = 'left';");
				sb.AppendLine("                       context.fillText(val, 2, h / 2);");
				sb.AppendLine("                       break;");
				sb.AppendLine("               default:");
				sb.AppendLine("                       context.textAlign = 'right';");
				sb.AppendLine("                       context.fillText(val, w - 4, h / 2);");
				sb.AppendLine("                       break;");
				sb.AppendLine("       }");
				sb.AppendLine("");
				// Restores only when a rotation case saved the state.
				sb.AppendLine("       if (this.winkel > 0)");
				sb.AppendLine("               context.restore();");
				sb.AppendLine();
				// An input field that is not pressed gets the 'true' border style. A pressed input
				// field or a display field gets 'false'.
				sb.AppendLine("       if (this.border3D == 'true')");
				sb.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
				sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
				sb.AppendLine("           else");
				sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
				sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				// Status bits 8 or 16 cover the field with a semi-transparent black layer.
				sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
				sb.AppendLine("            context.fillStyle ='#00000078';");
				sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
				sb.AppendLine("          }");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				sb.AppendLine("   this.refresh = function(){");
				sb.AppendLine("       this.draw();");
				sb.AppendLine("   }");
				sb.AppendLine();
				// Registers every usable address with the server. Each address first gets the
				// picture offsets through setPictureOffset. Example for field 7 with a main and a
				// MinWert address: 'REGPV$7$<main>/GP$<min>/GP'. The status address is sent
				// without the type suffix.
				sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
				sb.AppendLine("       if (ws != null){");
				sb.AppendLine("           var pvString = '';");
				sb.AppendLine("           var anzeige = '';");
				sb.AppendLine();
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
				// Nothing is sent when no address has a bit count above 0.
				sb.AppendLine("           if (pvString != null && pvString.length > 0){");
				sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
				sb.AppendLine("           }");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				// Expects exactly one '=' as in 'address=value'. The else-if chain updates only
				// the first address whose string matches.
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
				// Converts a user input back to a raw value. Example: input 30, offset 5 and
				// factor 0.1 give (30 - 5) / 0.1 = 250.
				sb.AppendLine("   this.setPV = function(val){");
				sb.AppendLine("       var wert;");
				sb.AppendLine("       var anzeige = '';");
				sb.AppendLine("       var minDiff = 0;");
				sb.AppendLine("       var maxDiff = 0;");
				sb.AppendLine("       var needConfirm = 'false';");
				sb.AppendLine();
				sb.AppendLine("       wert = val;");
				sb.AppendLine("       wert -= this.offset;");
				sb.AppendLine("       if (this.faktor != 0 && this.faktor != 1)");
				sb.AppendLine("           wert /= this.faktor;");
				sb.AppendLine();
				// With funktion 1 the MinGW/MaxGW values form a band around the current raw value.
				// Example: current raw 100 with maxDiff 10 and minDiff 5 means 112 needs
				// confirmation and 96 does not.
				sb.AppendLine("       if (this.funktion == 1){");
				sb.AppendLine("           if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0)");
				sb.AppendLine("               minDiff = this.minGWAdr.wert;");
				sb.AppendLine("           if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0)");
				sb.AppendLine("               maxDiff = this.maxGWAdr.wert;");
				sb.AppendLine();
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true' && this.faktor != 0 && this.faktor != 1){");
				sb.AppendLine("               minDiff /= this.faktor;");
				sb.AppendLine("               maxDiff /= this.faktor;");
				sb.AppendLine("           }");
				sb.AppendLine();
				sb.AppendLine("           if ((wert > (this.pvAdr.wert + maxDiff)) || (wert < (this.pvAdr.wert - minDiff)))");
				sb.AppendLine("               needConfirm = 'true';");
				sb.AppendLine("       }");
				sb.AppendLine();
				// The value is written when funktion is not 1, when it lies inside the band, or
				// when confirm(wert) returns true.
				sb.AppendLine("       if ((this.funktion != 1) || (needConfirm == 'false') || (confirm(wert))){");
				sb.AppendLine("           switch (this.anzeigeAls){");
				sb.AppendLine("               case 0: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("               case 1: anzeige = 'GP';break;");
				sb.AppendLine("               case 2: anzeige = 'FPohneVZ';break;");
				sb.AppendLine("               default: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("           }");
				sb.AppendLine();
				sb.AppendLine("           if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				// Sends the raw value with the display-type suffix. Without a usable main address
				// or open socket nothing is sent.
				sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				// Picks index 0 (normal), 1 (below MinGW) or 2 (above MaxGW) from the scaled
				// value, which is not clamped. It toggles blinkState when that index's bit is set
				// in blinken.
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
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               minGW *= this.faktor;");
				sb.AppendLine("           if (value < minGW)");
				sb.AppendLine("               anzeigeIndex = 1;");
				sb.AppendLine("       }");
				sb.AppendLine();
				sb.AppendLine("       if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0){");
				sb.AppendLine("           maxGW = this.maxGWAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               maxGW *= this.faktor;");
				sb.AppendLine("           if (value > maxGW)");
				sb.AppendLine("               anzeigeIndex = 2;");
				sb.AppendLine("       }");
				sb.AppendLine();
				// Example: blinken 6 with a value above MaxGW tests 6 & 4 and toggles. In the
				// normal state 6 & 1 is 0, so a blinking field is reset once and redrawn.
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
				// Example: -3.5 with 3 integer and 2 fraction digits gives '-003' + '.' + '50',
				// that is '-003.50'. With 0 integer digits the integer part is left out.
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
				// Truncates toward zero with parseInt and pads to count digits. Longer numbers are
				// kept whole, so 12345 with count 3 stays '12345'.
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
				// Takes the digits after the first '.' of the number's text and cuts or pads them
				// to count, so 2.999 with count 1 gives '9'. It does not round.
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
				// Opens the numpad for the current scaled value. It uses that instead of this so
				// it still works when called without an object receiver.
				sb.AppendLine("   this.AccessGranted = function(){");
				sb.AppendLine("                       var val = that.pvAdr.wert * that.faktor + that.offset;");
				sb.AppendLine("                       var minVal = -32768;");
				sb.AppendLine("                       var maxVal = 32767;");
				sb.AppendLine();
				sb.AppendLine("                       switch (that.anzeigeAls){");
				sb.AppendLine("                           case 0:");
				// Default bounds come from the raw type: 16 bits or fewer give the signed 16-bit
				// range, otherwise the signed 32-bit range. They are not scaled by faktor or
				// offset.
				sb.AppendLine("                               minVal = (that.pvAdr.bitanzahl <= 16) ? -32768 : -2147483648;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 32767 : 2147483647;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                           case 1:");
				sb.AppendLine("                               minVal = (that.pvAdr.bitanzahl <= 16) ? -32768 : -2147483648;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 32767 : 2147483647;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                           case 2:");
				// Code 2 uses unsigned bounds starting at 0. Any code not listed keeps the signed
				// 16-bit bounds set above.
				sb.AppendLine("                               minVal = 0;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 65535 : 4294967295;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                       }");
				sb.AppendLine();
				// The MinWert and MaxWert addresses replace the type bounds when present.
				sb.AppendLine("                       if (that.minAdr != null && that.minAdr.bitanzahl > 0){");
				sb.AppendLine("                           minVal = that.minAdr.wert;");
				sb.AppendLine("                           if (that.nebenAdrFaktor == 'true')");
				sb.AppendLine("                               minVal *= that.faktor;");
				sb.AppendLine("                       }");
				sb.AppendLine("                       if (that.maxAdr != null && that.maxAdr.bitanzahl > 0){");
				sb.AppendLine("                           maxVal = that.maxAdr.wert;");
				sb.AppendLine("                           if (that.nebenAdrFaktor == 'true')");
				sb.AppendLine("                               maxVal *= that.faktor;");
				sb.AppendLine("                       }");
				sb.AppendLine();
				// The starting value is clamped into the range before it is handed to ShowNumPad.
				sb.AppendLine("                       if (val < minVal)");
				sb.AppendLine("                           val = minVal;");
				sb.AppendLine("                       else if (val > maxVal)");
				sb.AppendLine("                           val = maxVal;");
				sb.AppendLine();
				sb.AppendLine("                       ShowNumPad(val, minVal, maxVal, that, '', '' + minVal, '' + maxVal, 0);");
				sb.AppendLine("   }");
				sb.AppendLine();
				sb.AppendLine("   function mouseEvent(e, type){");
				sb.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
				// Status bits 1 or 16 block all mouse and touch handling.
				sb.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
				sb.AppendLine("       }");
				sb.AppendLine("       switch(type){");
				sb.AppendLine("           case 'down':");
				sb.AppendLine("               e.preventDefault();");
				sb.AppendLine("               that.mouseDown = 'true';");
				// border3D is tested for truthiness here, and any non-empty string passes, so the
				// redraw happens whether the flag is 'true' or 'false'.
				sb.AppendLine("               if ( that.border3D ) that.draw();");
				sb.AppendLine("               break;");
				sb.AppendLine("           case 'up':");
				// A release acts only if the press began on this field. With no access level it
				// opens the numpad directly; otherwise it sends CHECKAUTHORIZATION with the level
				// and field index.
				sb.AppendLine("               if (that.mouseDown == 'true'){");
				sb.AppendLine("                   that.mouseDown = 'false';");
				sb.AppendLine("                   if ( that.border3D ) that.draw();");
				sb.AppendLine("                   if ( that.pvAdr != null && that.pvAdr.bitanzahl > 0 ){");
				sb.AppendLine("                       if (that.berechtigung == 0)");
				sb.AppendLine("                           that.AccessGranted();");
				sb.AppendLine("                       else");
				sb.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
				sb.AppendLine("                   }");
				sb.AppendLine("               }");
				sb.AppendLine("               break;");
				// Leaving the canvas cancels the press without opening the numpad.
				sb.AppendLine("           case 'out':");
				sb.AppendLine("               if (that.mouseDown == 'true'){");
				sb.AppendLine("                   that.mouseDown = 'false';");
				sb.AppendLine("                   if (that.border3D == 'true') that.draw();");
				sb.AppendLine("               }");
				sb.AppendLine("               break;");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				// These wrappers call mouseEvent, which uses that, so they still work when the
				// browser calls them with the canvas as this.
				sb.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
				sb.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
				sb.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
				sb.AppendLine();
				sb.AppendLine("};");
				sb.AppendLine();
				// Touch start and end are mapped to the same down and up handling as the mouse.
				sb.AppendLine("dezimalfeld.prototype.addMouseEventHandler = function(canv){");
				sb.AppendLine("   canv.onmousedown = this.mousedown;");
				sb.AppendLine("   canv.onmouseup = this.mouseup;");
				sb.AppendLine("   canv.onmouseout = this.mouseout;");
				sb.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
				sb.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
				sb.AppendLine("}");
				sb = null;
			} catch (Exception) {
			}
			// Returns the accumulated script, even if an exception cut it short.
			return definition.ToString();
		}

		/// <summary>
		/// Emits the div and script for one field. The script creates a dezimalfeld instance in
		/// fieldList and copies the settings into it. When BildOffset_Verwenden is set, the picture
		/// offsets are applied to the address strings; otherwise they are not. On any exception it
		/// returns an empty string.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0) {
			StringBuilder definition = null;
			try {
				definition = new StringBuilder();
				string fontString = string.Empty;
				// The web language number is 1-based and clamped into the font list. Example:
				// language 3 with two fonts uses index 1, and language 0 uses index 0. An empty
				// font list throws, which yields an empty result.
				Font tmpFont = pr_Sprache[System.Math.Max(System.Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
				if (tmpFont.Bold) {
					fontString += "Bold ";
				}
				if (tmpFont.Italic) {
					fontString += "Italic ";
				}
				// Produces a CSS font shorthand with the size rounded to whole points, for example
				// "Bold 12pt Arial".
				fontString = fontString + System.Convert.ToInt32(System.Math.Round(tmpFont.Size)) + "pt ";
				fontString += tmpFont.Name;
				tmpFont = null;

				StringBuilder sb = definition;
				sb.AppendLine(getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, this.Eingabefeld));
				sb.AppendLine("<script>");
				sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
				sb.AppendLine("           var canvas = document.createElement('canvas');");
				// The canvas takes the field's designer size in pixels.
				sb.AppendLine("           canvas.width = " + this.Width + ";");
				sb.AppendLine("           canvas.height = " + this.Height + ";");
				sb.AppendLine("           div.appendChild(canvas);");
				sb.AppendLine();
				// The constructor comes from GetHTMLDefinition and must already be defined when
				// this script runs.
				sb.AppendLine("           fieldList[" + fieldIndex + "] = new dezimalfeld(canvas);");
				// Booleans are written as lowercase quoted strings to match the script's
				// 'true'/'false' comparisons.
				sb.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + this.pr_Mode3D.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + this.pr_transparent.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].eingabefeld = '" + this.pr_Eingabefeld.ToString().ToLower() + "';");
				// The effect enum name is lowercased, so FieldEffect.None becomes 'none', the
				// value draw() checks for.
				sb.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + this.Effect.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].ausrichtung = " + this.pr_ausrichtung + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].anzeigeAls = " + this.pr_AnzeigeAls + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].funktion = " + this.pr_Funktion + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].nebenAdrFaktor = '" + this.pr_gwFactor.ToString().ToLower() + "';");
				// float.ToString follows the current culture, so a comma separator becomes a dot
				// for the script. Example: "0,5" becomes 0.5, and a factor of 0 is written as 1.
				sb.AppendLine("           fieldList[" + fieldIndex + "].faktor = " + (this.pr_Faktor == 0 ? "1" : this.pr_Faktor.ToString().Replace(",", ".")) + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].offset = " + this.pr_Offset.ToString().Replace(",", ".") + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].vorkommastellen = " + this.pr_LeadingZeros + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].nachkommastellen = " + this.pr_Nachkommastellen + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].font = '" + fontString + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + this.pr_winkel + ";");
				// ColorTranslator.ToHtml gives a name for named colours and #RRGGBB for others.
				// Both forms are valid canvas fill styles.
				sb.AppendLine("           fieldList[" + fieldIndex + "].bg_normal = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[0]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].bg_minGW = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[1]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].bg_maxGW = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[2]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].fg_normal = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[3]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].fg_minGW = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[4]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].fg_maxGW = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[5]) + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].blinken = " + this.pr_Blinken + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + fieldIndex + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].einheit = '" + this.pr_Einheit + "';");
				// Without password management berechtigung keeps its default of 0, and input opens
				// the numpad directly.
				if (GlobalFile.glbProject.PasswortVerwaltung != 0) {
					sb.AppendLine("           fieldList[" + fieldIndex + "].berechtigung = " + this.pr_Passwort + ";");
				}
				// Only fields with a non-zero blink mask are added to the page-wide blink list.
				if (this.pr_Blinken != 0) {
					sb.AppendLine("           blinkFieldList[blinkFieldCount] = " + fieldIndex + ";");
					sb.AppendLine("           blinkFieldCount += 1;");
				}

				// An address is emitted only when it exists and has a bit count above 0, matching
				// the checks in the script.
				if (this.Adresse != null && this.Adresse.BitAnzahl > 0) {
					if (this.Adresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + this.Adresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureOffset = '" + this.Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr.usePictureArrayOffset = '" + this.Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}

				if (this.MinWertAdresse != null && this.MinWertAdresse.BitAnzahl > 0) {
					if (this.MinWertAdresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].minAdr = new PVAdr(" + this.MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].minAdr = new PVAdr(" + this.MinWertAdresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].minAdr.usePictureOffset = '" + this.MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].minAdr.usePictureArrayOffset = '" + this.MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}

				if (this.MaxWertAdresse != null && this.MaxWertAdresse.BitAnzahl > 0) {
					if (this.MaxWertAdresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].maxAdr = new PVAdr(" + this.MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].maxAdr = new PVAdr(" + this.MaxWertAdresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].maxAdr.usePictureOffset = '" + this.MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].maxAdr.usePictureArrayOffset = '" + this.MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}

				if (this.MinGWAdresse != null && this.MinGWAdresse.BitAnzahl > 0) {
					if (this.MinGWAdresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].minGWAdr = new PVAdr(" + this.MinGWAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].minGWAdr = new PVAdr(" + this.MinGWAdresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].minGWAdr.usePictureOffset = '" + this.MinGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].minGWAdr.usePictureArrayOffset = '" + this.MinGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}

				if (this.MaxGWAdresse != null && this.MaxGWAdresse.BitAnzahl > 0) {
					if (this.MaxGWAdresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].maxGWAdr = new PVAdr(" + this.MaxGWAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].maxGWAdr = new PVAdr(" + this.MaxGWAdresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].maxGWAdr.usePictureOffset = '" + this.MaxGWAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].maxGWAdr.usePictureArrayOffset = '" + this.MaxGWAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}
				// The status address comes from the base class and follows the same rules. Its
				// bits hide, dim or block the field in the script.
				if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0) {
					if (this.StatusAdresse.BildOffset_Verwenden) {
						sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					} else {
						sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + this.StatusAdresse.ToWebRemoteString() + ");");
					}
					sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + this.StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + this.StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}

				// Mouse and touch handlers are attached only when the project allows remote input
				// and this field is an input field.
				if (GlobalFile.glbProject.webRemoteSettings.allowInput && this.pr_Eingabefeld) {
					sb.AppendLine("           fieldList[" + fieldIndex + "].addMouseEventHandler(canvas);");
				}
				// The first draw runs before any value arrives, so the field starts with the
				// default 0.
				sb.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
				sb.AppendLine("</script>");
				sb = null;
			} catch (Exception) {
				return string.Empty;
			}
			if (definition != null) {
				return definition.ToString();
			}
			return string.Empty;
		}

		#endregion

		/// <summary>
		/// Copies the view settings of a template field. With existingField set, size, input flag,
		/// display type and rotation are kept. Templates that are not Feld_Dezimal are ignored, and
		/// exceptions are written to the error log.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false) {
			try {
				if (null != tmp && tmp is ValvoTra.Feld_Dezimal) {
					Feld_Dezimal tmpField = tmp as Feld_Dezimal;
					if (!existingField) {
						this.Width = tmpField.Width;
						this.Height = tmpField.Height;
						this.pr_Eingabefeld = tmpField.Eingabefeld;
						this.pr_AnzeigeAls = tmpField.Anzeige;
						this.pr_winkel = tmpField.Winkel;
					}
					// Backing fields are assigned directly, so these copies skip the property
					// setters and their change-flag calls.
					this.pr_Mode3D = tmpField.Mode3D;
					this.pr_Nachkommastellen = tmpField.Nachkommastellen;
					this.pr_transparent = tmpField.Transparent;
					this.pr_LeadingZeros = tmpField.LeadingZeros;
					this.pr_ausrichtung = tmpField.Ausrichtung;
					// Read through the getter, so the copied unit is already trimmed.
					this.pr_Einheit = tmpField.Einheit;
					this.RoundCorners = tmpField.RoundCorners;
					this.Effect = tmpField.Effect;


					//User defined Colors [Farbstellung]
					this.pr_Farbwahl = new List<Color>();
					int i = 0;
					// Copies exactly six colours. A template with fewer entries throws, which is
					// caught and logged, leaving a partly filled list.
					do {
						this.pr_Farbwahl.Add(tmpField.Farbwahl[i]);
						i++;
					} while (i <= 5);
					this.BackColor = this.Farbwahl[0];

					//User defined Fonts [Op_Sprache]
					if (this.pr_Sprache.Count > 0) {
						this.pr_Sprache[0] = tmpField.Sprache;
					} else {
						this.pr_Sprache.Add(tmpField.Sprache);
					}
					tmpField = null;
				}
			} catch (Exception exc) {
				Exception e = exc;
				GlobalFile.WriteToErrorLog(e.ToString());
			}
		}
	}
}
