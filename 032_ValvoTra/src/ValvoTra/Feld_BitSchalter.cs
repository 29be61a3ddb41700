/*
 * Implements a designer field that shows one of eight states of a process-value address, as a text
 * or as a symbol, and exports it to a web page. Property-grid setters store each setting and mark
 * the project changed. Address setters validate the new address and keep its array index. Setters
 * that affect size call CheckSize, so an auto-sized symbol field matches its image plus any 3D
 * frame. Three constructors cover a bare field, a new field built from the default template via
 * setViewSettings, and conversion of a legacy record. OnPaint draws state 0 in the designer,
 * GetHTMLDefinition emits the shared JavaScript class, and GetHTML emits the per-field script that
 * configures an instance, computes the state from live values and writes values over the page's
 * socket.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	/// <summary>
	/// Holds eight texts or symbols and sixteen colors: one text or symbol and one
	/// background/foreground pair per state. Index 0 is what the designer paints.
	/// </summary>
	public class Feld_BitSchalter : Feld
	{
		/// <summary>
		/// Main address, kept as SpecialPVADR, so the Adresse setter wraps plain PVADR values
		/// before storing them.
		/// </summary>
		private SpecialPVADR pr_Adresse;
		/// <summary>
		/// Offset and factor map the raw value to a state index in the web script as value * factor
		/// + offset. GetHTML writes a factor of 0 as 1.
		/// </summary>
		private float pr_Offset;
		private float pr_Faktor;
		/// <summary>
		/// 0 shows texts from pr_TextNR and any other value shows symbols from pr_SymbolNR. Legacy
		/// conversion stores 128 for symbol mode.
		/// </summary>
		private int pr_AnzeigeAls;
		/// <summary>
		/// Text alignment: the web script reads 1 as center, 2 as right and any other value as
		/// left.
		/// </summary>
		private int pr_Ausrichtung;
		/// <summary>
		/// Optional limits that the web script's setPV applies before writing. A limit is not
		/// exported while its BitAnzahl is 0.
		/// </summary>
		private PVADR pr_MinWertAdresse;
		private PVADR pr_MaxWertAdresse;
		/// <summary>
		/// Marks the field as accepting input, and also sets the light/dark order of the 3D frame
		/// in OnPaint.
		/// </summary>
		private bool pr_Eingabefeld;
		/// <summary>
		/// Permission level, exported as berechtigung only when the project has password
		/// management. 0 means no authorization check.
		/// </summary>
		private int pr_Passwort;
		/// <summary>
		/// The 3D frame takes 2 pixels on each side, so CheckSize adds 4 to width and height and
		/// OnPaint insets the content by 2.
		/// </summary>
		private bool pr_Mode3D;
		/// <summary>
		/// Quarter turns: 1, 2 and 3 mean 90, 180 and 270 degrees, both in GetHTML's symbol file
		/// suffix and in the script's text rotation.
		/// </summary>
		private int pr_Winkel;
		private string pr_Funktionstaste;
		private int pr_lastWinkel;
		private int pr_actualWinkel;
		private bool pr_transparent;
		/// <summary>
		/// Sixteen colors. Entries 0 to 7 are the background and entries 8 to 15 the foreground,
		/// one of each per state.
		/// </summary>
		private List<Color> pr_Farbwahl;
		/// <summary>
		/// Eight text numbers, one per state, used as keys into the project's field text list.
		/// </summary>
		private int[] pr_TextNR;
		/// <summary>
		/// Eight symbol numbers, one per state, encoded as group * 100 + position. Negative entries
		/// are skipped when drawing and exporting.
		/// </summary>
		private int[] pr_SymbolNR;
		/// <summary>
		/// Symbol file paths derived from pr_SymbolNR. They are built in the legacy constructor and
		/// in setViewSettings, not when a number is set.
		/// </summary>
		private string[] pr_SymbolName;
		private bool pr_SymbolLoaded;
		/// <summary>
		/// Bit n set makes state n blink in the web script. GetHTML registers the field for
		/// blinking only when the mask is nonzero.
		/// </summary>
		private byte pr_Blinken;
		/// <summary>
		/// The getter returns a fixed placeholder so the grid shows an entry. Editing goes through
		/// the attached ViewEditor.
		/// </summary>
		[CustomPropertyGrid.customDescription("*Darstellung_desc"), CustomPropertyGrid.PropertyOrder(17), Editor(typeof(CustomPropertyGrid.ViewEditor), typeof(UITypeEditor)), CustomPropertyGrid.DisplayName("*Dars"), CustomPropertyGrid.customCategory("*Darstellung")]
		public string Darstellung
		{
			get
			{
				return "...";
			}
		}
		[CustomPropertyGrid.customDescription("*BackgrndTransparent_desc"), CustomPropertyGrid.DisplayName("*BackgrndTransparent"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.PropertyOrder(99)]
		public bool Transparent
		{
			get
			{
				return this.pr_transparent;
			}
			set
			{
				// The project is flagged as changed only when the value really differs.
				if (value != this.pr_transparent)
				{
					this.pr_transparent = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.customDescription("*Adresse_desc"), CustomPropertyGrid.DisplayName("*Adresse"), CustomPropertyGrid.PropertyOrder(1), CustomPropertyGrid.customCategory("*AdressInfo")]
		public PVADR Adresse
		{
			get
			{
				return this.pr_Adresse;
			}
			set
			{
				// An address that fails validation as a main address is dropped without error, and
				// the old address stays.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
				{
					// Keeps the array element already chosen, so picking a new variable does not
					// reset the array index.
					if (this.pr_Adresse != null)
					{
						value.ArrayIndex = this.pr_Adresse.ArrayIndex;
					}
					// A SpecialPVADR is stored as given. A plain PVADR is rebuilt from its group,
					// variable, offset and bit count.
					if (value is SpecialPVADR)
					{
						this.pr_Adresse = (SpecialPVADR)value;
					}
					else
					{
						this.pr_Adresse = new SpecialPVADR((int)value.GR, (int)value.PV, (int)value.Offset, (int)value.BitAnzahl);
					}
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.DisplayName("*GlbName"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.PropertyOrder(2), Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.customDescription("*AdressInfo_desc")]
		public string AdressInfo
		{
			get
			{
				// Read-only description of the address, or empty text when no address is set.
				if (this.pr_Adresse != null)
				{
					return this.pr_Adresse.getInfo;
				}
				return string.Empty;
			}
		}
		[CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.PropertyOrder(3)]
		public bool Hauptadresse_Bild_Offset_verwenden
		{
			get
			{
				return base[0];
			}
			set
			{
				// Stored both in base flag slot 0 and on the address itself. Slots 1 and 2 serve
				// the min and max addresses.
				base[0] = value;
				GlobalFile.SetChangeFlag(true);
				this.pr_Adresse.BildOffset_Verwenden = value;
			}
		}
		[CustomPropertyGrid.customCategory("*AdressInfo"), CustomPropertyGrid.PropertyOrder(4), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem")]
		public int Hauptadresse_ArrayIndex
		{
			get
			{
				if (this.pr_Adresse != null)
				{
					return this.pr_Adresse.ArrayIndex;
				}
				return 0;
			}
			set
			{
				// The field is typed SpecialPVADR, and C# only accepts a ref argument of exactly
				// the parameter type. The value therefore goes through a PVADR local and is cast
				// back afterwards.
				PVADR tmp = this.pr_Adresse;
				base.SetArrayGrenzen(ref tmp, ref value);
				this.pr_Adresse = (SpecialPVADR)tmp;
			}
		}
		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(5), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*AdressInfo")]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_Adresse != null)
				{
					return this.pr_Adresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				// While no address exists, nothing is stored and no change is flagged. The min and
				// max variants below behave the same.
				if (this.pr_Adresse != null)
				{
					this.pr_Adresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.PropertyOrder(3), CustomPropertyGrid.customDescription("*MinAdresse_desc"), CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.DisplayName("*Adresse")]
		public PVADR MinWertAdresse
		{
			get
			{
				return this.pr_MinWertAdresse;
			}
			set
			{
				// The min address is checked as a secondary address. Invalid values are dropped,
				// and the current array index is kept as for the main address.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					if (this.pr_MinWertAdresse != null)
					{
						value.ArrayIndex = this.pr_MinWertAdresse.ArrayIndex;
					}
					this.pr_MinWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.DisplayName("*GlbName"), CustomPropertyGrid.PropertyOrder(4), Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.customDescription("*AdressInfoMin_desc"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.customCategory("*AdressInfoMin")]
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
		[CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.PropertyOrder(5)]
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
		[CustomPropertyGrid.DisplayName("*ArrayItem"), CustomPropertyGrid.PropertyOrder(10), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.customCategory("*AdressInfoMin")]
		public int MinWertAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MinWertAdresse != null)
				{
					return this.pr_MinWertAdresse.ArrayIndex;
				}
				return 0;
			}
			set
			{
				// This field is declared as PVADR, so unlike the main address it can be passed by
				// ref directly.
				base.SetArrayGrenzen(ref this.pr_MinWertAdresse, ref value);
			}
		}
		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.PropertyOrder(11), CustomPropertyGrid.customCategory("*AdressInfoMin"), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
		public bool MinWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MinWertAdresse != null)
				{
					return this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MinWertAdresse != null)
				{
					this.pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.customDescription("*MaxAdresse_desc"), CustomPropertyGrid.DisplayName("*Adresse"), CustomPropertyGrid.PropertyOrder(5), CustomPropertyGrid.customCategory("*AdressInfoMax")]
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
					if (this.pr_MaxWertAdresse != null)
					{
						value.ArrayIndex = this.pr_MaxWertAdresse.ArrayIndex;
					}
					this.pr_MaxWertAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.customDescription("*AdressInfoMax_desc"), Editor(typeof(CustomPropertyGrid.AdressInfoEditor), typeof(UITypeEditor)), CustomPropertyGrid.PropertyOrder(6), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), CustomPropertyGrid.customCategory("*AdressInfoMax")]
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
		[TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc"), CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(7)]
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
		[CustomPropertyGrid.PropertyOrder(8), CustomPropertyGrid.customDescription("*ArrayItem_desc"), CustomPropertyGrid.customCategory("*AdressInfoMax"), CustomPropertyGrid.DisplayName("*ArrayItem")]
		public int MaxWertAdresse_ArrayIndex
		{
			get
			{
				if (this.pr_MaxWertAdresse != null)
				{
					return this.pr_MaxWertAdresse.ArrayIndex;
				}
				return 0;
			}
			set
			{
				base.SetArrayGrenzen(ref this.pr_MaxWertAdresse, ref value);
			}
		}
		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), CustomPropertyGrid.PropertyOrder(9), CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*AdressInfoMax")]
		public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (this.pr_MaxWertAdresse != null)
				{
					return this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				if (this.pr_MaxWertAdresse != null)
				{
					this.pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}
		[CustomPropertyGrid.DisplayName("*TextOrder"), CustomPropertyGrid.PropertyOrder(8), CustomPropertyGrid.customDescription("*Ausrichtung_desc"), TypeConverter(typeof(AusrichtungConverter)), CustomPropertyGrid.customCategory("*Darstellung")]
		public int Ausrichtung
		{
			get
			{
				return this.pr_Ausrichtung;
			}
			set
			{
				this.pr_Ausrichtung = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[CustomPropertyGrid.customDescription("*Auto_Size_desc"), CustomPropertyGrid.PropertyOrder(8), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Auto_Size")]
		public virtual bool Auto_Size
		{
			get
			{
				return this.pr_Autosize;
			}
			set
			{
				// Turning auto size on resizes at once, but only in symbol mode with a
				// non-negative first symbol. Turning it off keeps the current size.
				if (value)
				{
					if (value != this.pr_Autosize)
					{
						this.pr_Autosize = value;
						if (this.AnzeigeAls > 0 && this.pr_SymbolNR[0] >= 0)
						{
							this.CheckSize(false);
						}
					}
				}
				else
				{
					this.pr_Autosize = value;
				}
				// The change flag is set on every assignment, even when the value did not change.
				GlobalFile.SetChangeFlag(true);
			}
		}
		/// <summary>
		/// Any resize, including one made by the user, re-runs CheckSize, so an auto-sized symbol
		/// field snaps back to its symbol size.
		/// </summary>
		private void Feld_BitSchalter_SizeChanged(object sender, EventArgs e)
		{
			this.CheckSize(false);
		}
		/// <summary>
		/// Sizes the control to the state-0 symbol image at the current rotation when auto size is
		/// on or Forceflag is set. Text mode and a negative first symbol leave the size unchanged.
		/// </summary>
		public override void CheckSize(bool Forceflag = false)
		{
			if (this.Auto_Size || Forceflag)
			{
				if (this.AnzeigeAls > 0 && this.pr_SymbolNR[0] >= 0)
				{
					// Only the image for state 0 decides the size. The symbol comes from the
					// global cache, looked up by path and rotation.
					Image img = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);
					int newHeight = img.Height;
					int newWidth = img.Width;
					img = null;
					// Example: a 32x24 symbol with the 3D frame gives a 36x28 control, which
					// leaves 32x24 inside OnPaint's 2-pixel inset.
					if (this.pr_Mode3D)
					{
						newHeight += 4;
						newWidth += 4;
					}
					// This comparison stops recursion. Setting Width raises SizeChanged, which
					// calls CheckSize again; that nested call finds the width already correct and
					// only fixes the height.
					if (base.Width != newWidth || base.Height != newHeight)
					{
						base.Width = newWidth;
						base.Height = newHeight;
						base.Invalidate();
						// Resize markers of the open picture follow the new bounds. This is
						// skipped when no picture is current.
						if (GlobalFile.frmMain0.currentPicture != null)
						{
							GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
						}
					}
				}
			}
		}
		[CustomPropertyGrid.customDescription("*Offset_desc"), CustomPropertyGrid.PropertyOrder(11), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Offset")]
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
		[CustomPropertyGrid.DisplayName("*Faktor"), TypeConverter(typeof(FaktorConverter)), CustomPropertyGrid.customDescription("*Faktor_desc"), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.PropertyOrder(12)]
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
		[CustomPropertyGrid.PropertyOrder(7), CustomPropertyGrid.DisplayName("*AnzeigeAls"), CustomPropertyGrid.customDescription("*AnzeigeAls_desc"), CustomPropertyGrid.customCategory("*Darstellung"), TypeConverter(typeof(AnzeigeConverter))]
		public int AnzeigeAls
		{
			get
			{
				return this.pr_AnzeigeAls;
			}
			set
			{
				// Switching to symbol mode resizes immediately. Switching back to text mode keeps
				// the current size.
				this.pr_AnzeigeAls = value;
				if (value > 0)
				{
					this.CheckSize(false);
				}
				GlobalFile.SetChangeFlag(true);
			}
		}
		[CustomPropertyGrid.DisplayName("*Eingabefeld"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.PropertyOrder(13), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.customDescription("*Eingabefeld_desc")]
		public bool Eingabefeld
		{
			get
			{
				return this.pr_Eingabefeld;
			}
			set
			{
				this.pr_Eingabefeld = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[TypeConverter(typeof(PasswortConverter)), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Passwort"), CustomPropertyGrid.PropertyOrder(14), CustomPropertyGrid.customDescription("*Berechtigung_desc")]
		public int Passwort
		{
			get
			{
				return this.pr_Passwort;
			}
			set
			{
				this.pr_Passwort = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[CustomPropertyGrid.customDescription("*3DRahmen_desc"), CustomPropertyGrid.PropertyOrder(15), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*3DRahmen")]
		public bool Mode3D
		{
			get
			{
				return this.pr_Mode3D;
			}
			set
			{
				this.pr_Mode3D = value;
				// Re-checks the size so an auto-sized field grows or shrinks by the 4-pixel frame.
				this.CheckSize(false);
				GlobalFile.SetChangeFlag(true);
			}
		}
		[CustomPropertyGrid.customDescription("*Funktionstaste_desc"), CustomPropertyGrid.PropertyOrder(18), Editor(typeof(CustomPropertyGrid.ShortCutSelector), typeof(UITypeEditor)), TypeConverter(typeof(ShortCutConverter)), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Funktionstaste")]
		public string Funktionstaste
		{
			get
			{
				return this.pr_Funktionstaste;
			}
			set
			{
				this.pr_Funktionstaste = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[CustomPropertyGrid.DisplayName("*Rotation"), TypeConverter(typeof(RotationConverter)), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.PropertyOrder(16), CustomPropertyGrid.customDescription("*Rotation_desc")]
		public int Winkel
		{
			get
			{
				return this.pr_Winkel;
			}
			set
			{
				// Changing the rotation does not call CheckSize. The size for the new rotation
				// applies on the next resize or size check.
				this.pr_Winkel = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[Browsable(false)]
		public List<Color> Farbwahl
		{
			get
			{
				return this.pr_Farbwahl;
			}
			// Replaces the whole list. GetHTML reads indexes 0 to 15, so a replacement list needs
			// at least sixteen colors.
			set
			{
				this.pr_Farbwahl = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[Browsable(false)]
		public byte Blinken
		{
			get
			{
				return this.pr_Blinken;
			}
			set
			{
				this.pr_Blinken = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[Browsable(false)]
		public List<Font> Sprache
		{
			get
			{
				return this.pr_Sprache;
			}
			// One font per project language. OnPaint indexes this list with the zero-based current
			// language.
			set
			{
				this.pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		/// <summary>
		/// IndexerName makes this indexer appear as SymbolNr to languages that use named indexed
		/// properties, such as VB. Valid indexes are 0 to 7.
		/// </summary>
		[IndexerName("SymbolNr"), Browsable(false)]
		public int this[int index]
		{
			get
			{
				return this.pr_SymbolNR[index];
			}
			set
			{
				this.pr_SymbolNR[index] = value;
				// Setting a number does not rebuild pr_SymbolName. The constructors and
				// setViewSettings rebuild the paths after filling the numbers.
				this.pr_lastWinkel = 0;
				GlobalFile.SetChangeFlag(true);
			}
		}
		/// <summary>
		/// This accessor pair works like an indexed property over the eight symbol paths.
		/// </summary>
		public string get_SymbolName(int index)
		{
			return this.pr_SymbolName[index];
		}
		public void set_SymbolName(int index, string value)
		{
			this.pr_SymbolName[index] = value;
			GlobalFile.SetChangeFlag(true);
		}
		[Browsable(false)]
		public bool SymbolLoaded
		{
			get
			{
				return this.pr_SymbolLoaded;
			}
			// Unlike the other setters, this one does not flag a project change.
			set
			{
				this.pr_SymbolLoaded = value;
			}
		}
		public int get_TextNr(int index)
		{
			return this.pr_TextNR[index];
		}
		public void set_TextNr(int index, int value)
		{
			this.pr_TextNR[index] = value;
			GlobalFile.SetChangeFlag(true);
		}
		/// <summary>
		/// Sets up only the per-state arrays and the picture number. Addresses, factor, colors and
		/// hotkey are not assigned here.
		/// </summary>
		public Feld_BitSchalter(int pic)
		{
			// Each constructor hooks SizeChanged so that CheckSize runs on every resize.
			base.SizeChanged += new EventHandler(this.Feld_BitSchalter_SizeChanged);
			this.pr_TextNR = new int[8];
			this.pr_SymbolNR = new int[8];
			this.pr_SymbolName = new string[8];
			base.BildNr = pic;
		}
		/// <summary>
		/// Starts with zero addresses, factor 1 and the hotkey "ohne", then takes its appearance
		/// from the default template for this field type.
		/// </summary>
		public Feld_BitSchalter()
		{
			base.SizeChanged += new EventHandler(this.Feld_BitSchalter_SizeChanged);
			this.pr_TextNR = new int[8];
			this.pr_SymbolNR = new int[8];
			this.pr_SymbolName = new string[8];
			base.FeldName = string.Empty;
			this.Layer = 0;
			this.pr_Faktor = 1f;
			this.pr_Adresse = new SpecialPVADR(0, 0, 0, 0);
			this.pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_Funktionstaste = "ohne";
			// With existingField false, setViewSettings also copies size, display mode, input
			// flag, rotation and the per-state numbers.
			this.setViewSettings(GlobalFile.fieldDefaults[3], false);
		}
		/// <summary>
		/// Converts a legacy field record. Property setters run during the conversion, so the
		/// project ends up flagged as changed.
		/// </summary>
		public Feld_BitSchalter(cOldFeldDaten f)
		{
			base.SizeChanged += new EventHandler(this.Feld_BitSchalter_SizeChanged);
			this.pr_TextNR = new int[8];
			this.pr_SymbolNR = new int[8];
			this.pr_SymbolName = new string[8];
			this.pr_Feldnummer = f.FeldNum;
			base.FeldName = f.FeldNam.TrimEnd(new char[0]);
			// Combines two parameters as high and low byte. For example, TextPara(5) = 1 and
			// TextPara(4) = 2 give 258.
			base.InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
			this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			base.isMarkiert = false;
			base.BildNr = f.BildNr;
			// A layer outside 0 to 15 falls back to 0.
			if (f.Layer >= 0 && f.Layer <= 15)
			{
				this.Layer = f.Layer;
			}
			else
			{
				this.Layer = 0;
			}
			base.isFixed = f.Fixed;
			base.RoundCorners = f.RoundCorners;
			base.Effect = f.Effect;
			base.FieldgroupableBlocked = f.FieldGroupableBlocked;
			// A zero address is placed first so the Adresse setter has an existing address to take
			// the array index from. The real index is set a few lines below.
			this.pr_Adresse = new SpecialPVADR(0, 0, 0, 0);
			this.Adresse = new SpecialPVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4);
			this.Offset = f.Offset;
			// Val reads the leading number of the formula text. "2.5" gives 2.5, and text that
			// does not start with a number gives 0.
			this.Faktor = (float)Conversion.Val(f.Formel);
			this.Ausrichtung = f.Nachkomma;
			// Masks bit 7 of the first text parameter, so AnzeigeAls becomes 0 for text or 128 for
			// symbols. A value of 128 triggers CheckSize.
			this.AnzeigeAls = (int)((int)f.get_TextPara(0) & 128u);
			this.MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
			this.MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
			// Array indexes are written directly onto the stored address objects, after the
			// address setters have run.
			this.Adresse.ArrayIndex = f.ArrayItem;
			this.MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
			this.MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
			this.Eingabefeld = (f.EinFeld != 0);
			this.Passwort = (int)f.PassWort;
			this.Mode3D = (f.D3Darst != 0);
			this.Funktionstaste = f.HotKey.TrimEnd(new char[0]);
			this.Winkel = (int)f.Winkel;
			// This later assignment replaces the Nachkomma value, so converted fields end with
			// alignment 1, which the web script shows centered.
			this.Ausrichtung = 1;
			this.pr_Farbwahl = new List<Color>();
			for (int i = 0; i <= 15; i++)
			{
				// Legacy colors are stored with red and blue swapped. FromArgb on 0x0000FF yields
				// blue 255, and rebuilding with B in the red slot gives opaque red. Alpha is
				// forced to 255.
				Color tmp = Color.FromArgb((int)f[i]);
				this.pr_Farbwahl.Add(Color.FromArgb(255, (int)tmp.B, (int)tmp.G, (int)tmp.R));
			}
			this.BackColor = this.Farbwahl[0];
			// The record supplies three fonts. Any further project languages get a 10pt sans-serif
			// font.
			for (int i = 0; i <= 2; i++)
			{
				this.pr_Sprache.Add(f.getFont(i));
			}
			if (GlobalFile.glbProject.LanguageCount > 3)
			{
				// endIndex = LanguageCount - 4 makes the loop add LanguageCount - 3 fonts. For
				// example, 5 languages add 2 fonts, for 5 in total.
				int endIndex = GlobalFile.glbProject.LanguageCount - 4;
				for (int i = 0; i <= endIndex; i++)
				{
					this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
				}
			}
			this.Blinken = f.FüNull;
			// The same TextVote list holds text numbers in text mode and symbol numbers in symbol
			// mode. The other array keeps its zeros.
			if (((int)f.get_TextPara(0) & 128u) == 0u)
			{
				int endIndex = this.pr_TextNR.Length - 1;
				for (int i = 0; i <= endIndex; i++)
				{
					this.set_TextNr(i, f.get_TextVote(i));
				}
			}
			else
			{
				int endIndex = this.pr_SymbolNR.Length - 1;
				for (int i = 0; i <= endIndex; i++)
				{
					this[i] = f.get_TextVote(i);
				}
			}
			// Symbol paths are built for every state in both modes. Number 1234 gives group 12 and
			// position 34, so the path ends in 12\34. Right("00" + n, 2) pads 5 to "05".
			int endIndex2 = this.pr_SymbolNR.Length - 1;
			for (int i = 0; i <= endIndex2; i++)
			{
				int group = this[i] / 100;
				int pos = this[i] % 100;
				this.set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + group.ToString(), 2) + "\\" + Strings.Right("00" + pos.ToString(), 2));
			}
			// Bit 6 of the first text parameter marks a transparent background.
			if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
			{
				this.pr_transparent = true;
			}
			this.BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
			this.Hauptadresse_ArrayIndex = f.Offset_Array;
			// Written to the field rather than the property, so no CheckSize runs during
			// conversion.
			this.pr_Autosize = f.Auto_Size;
		}
		/// <summary>
		/// The designer always paints state 0: the first text or symbol, with background color 0
		/// and foreground color 8.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe)
		{
			// Transparent fields skip the background effect, so the parent shows through.
			if (this.pr_transparent)
			{
				this.BackColor = Color.Transparent;
			}
			else
			{
				Graphics graphics = pe.Graphics;
				this.DrawEffect(ref graphics, base.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[8]);
			}
			this.ForeColor = this.Farbwahl[8];
			int w = this.Width;
			int h = this.Height;
			int x = 0;
			int y = 0;
			// The content area is inset by the 2-pixel frame on each side.
			if (this.pr_Mode3D)
			{
				x = 2;
				y = 2;
				w -= 4;
				h -= 4;
			}
			if (this.AnzeigeAls == 0)
			{
				string anzeige;
				try
				{
					// Text keys use AktuelleSprache + 1 while the font list uses AktuelleSprache,
					// so text languages are numbered from 1. Any lookup error shows FeldInfo
					// instead of the text.
					anzeige = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this.get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1)]);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					anzeige = this.FeldInfo;
					ProjectData.ClearProjectError();
				}
				Graphics graphics = pe.Graphics;
				int language = GlobalFile.glbProject.AktuelleSprache;
				// The font is passed by ref and stored back, keeping whatever font
				// DrawStringWordWrapped returns for this language.
				Font font = this.pr_Sprache[language];
				this.DrawStringWordWrapped(ref graphics, anzeige, x, y, w, h, this.pr_Farbwahl[8], ref font, this.pr_Ausrichtung, this.pr_Winkel);
				this.pr_Sprache[language] = font;
			}
			else if (this.pr_SymbolNR[0] >= 0 && w > 0 && h > 0)
			{
				Image sym_bitmap = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false);
				GlobalFile.DrawImage(pe.Graphics, sym_bitmap, x, y, w, h, false);
				sym_bitmap = null;
			}
			if (this.pr_Mode3D)
			{
				// Uses the straight frame when corners are not rounded or RoundingInvalid rejects
				// the rounding value. Otherwise the rounded frame below is drawn.
				if (base.RoundCorners == 0 || base.RoundingInvalid(base.RoundCorners))
				{
					Pen wl;
					Pen bd;
					Pen wd;
					Pen bl;
					// Input fields get light lines on top and left and dark lines on bottom and
					// right. Display fields get the reverse, so the two kinds show opposite 3D
					// looks.
					if (this.pr_Eingabefeld)
					{
						wl = new Pen(GlobalFile.BorderColorLight, 1f);
						bd = new Pen(GlobalFile.BorderColorDark, 1f);
						wd = new Pen(GlobalFile.BorderColorLightLight, 1f);
						bl = new Pen(GlobalFile.BorderColorDarkDark, 1f);
					}
					else
					{
						wl = new Pen(GlobalFile.BorderColorDark, 1f);
						bd = new Pen(GlobalFile.BorderColorLight, 1f);
						wd = new Pen(GlobalFile.BorderColorDarkDark, 1f);
						bl = new Pen(GlobalFile.BorderColorLightLight, 1f);
					}
					// Each edge gets two lines: the outer one at 0, Width - 1 or Height - 1, and
					// the inner one a pixel further in.
					pe.Graphics.DrawLine(wl, 0, 0, 0, this.Height);
					pe.Graphics.DrawLine(wd, 1, 0, 1, this.Height - 1);
					pe.Graphics.DrawLine(wl, 0, 0, this.Width, 0);
					pe.Graphics.DrawLine(wd, 1, 1, this.Width, 1);
					pe.Graphics.DrawLine(bd, this.Width - 2, 1, this.Width - 2, this.Height);
					pe.Graphics.DrawLine(bl, this.Width - 1, 0, this.Width - 1, this.Height);
					pe.Graphics.DrawLine(bd, 1, this.Height - 2, this.Width - 2, this.Height - 2);
					pe.Graphics.DrawLine(bl, 0, this.Height - 1, this.Width, this.Height - 1);
					wl.Dispose();
					bd.Dispose();
					wd.Dispose();
					bl.Dispose();
					wl = null;
					bd = null;
					wd = null;
					bl = null;
				}
				else
				{
					// Rounded frames use wider pens. The light/dark swap works by passing the same
					// pens in opposite order.
					Pen bd = new Pen(GlobalFile.BorderColorDark, 3f);
					Pen wl = new Pen(GlobalFile.BorderColorLight, 3f);
					Pen bl = new Pen(GlobalFile.BorderColorDarkDark, 2f);
					Pen wd = new Pen(GlobalFile.BorderColorLightLight, 2f);
					if (this.pr_Eingabefeld)
					{
						base.DrawBorder_3D(pe.Graphics, base.RoundCorners, wd, bl, wl, bd, this.Width, this.Height);
					}
					else
					{
						base.DrawBorder_3D(pe.Graphics, base.RoundCorners, bd, wl, bl, wd, this.Width, this.Height);
					}
					bd.Dispose();
					wl.Dispose();
					bl.Dispose();
					wd.Dispose();
					bd = null;
					wl = null;
					bl = null;
					wd = null;
				}
			}
			// Base painting runs last, on top of the field content.
			base.OnPaint(pe);
		}
		public override string ToString()
		{
			// Shows the localized field type name instead of the class name.
			return GlobalFile.Language.GetString("*field_type_bitschalter");
		}
		/// <summary>
		/// Builds the JavaScript constructor bitschalter, shared by all fields of this type.
		/// GetHTML creates one instance per field and sets its properties. The script calls names
		/// it does not define itself: ws, Ex, yy, drawEffect, drawBorder, wordWrap, getTextHeight
		/// and ShowSwitchInput.
		/// </summary>
		public static string GetHTMLDefinition()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();
				StringBuilder sb_ctrl = sb;
				sb_ctrl.AppendLine("var bitschalter = function(canvas){");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   var canv;");
				sb_ctrl.AppendLine("   var that = this;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   this.pvAdr = null;");
				sb_ctrl.AppendLine("   this.minAdr = null;");
				sb_ctrl.AppendLine("   this.maxAdr = null;");
				sb_ctrl.AppendLine("   this.darstAdr = null;");
				sb_ctrl.AppendLine("   this.offset = 0;");
				sb_ctrl.AppendLine("   this.factor = 1;");
				sb_ctrl.AppendLine("   this.ausrichtung = 0;");
				sb_ctrl.AppendLine("   this.anzeigeAls = 0;");
				sb_ctrl.AppendLine("   this.winkel = 0;");
				// Flags are the strings 'true' and 'false', matching the lowercased C# booleans
				// that GetHTML writes. The script compares them as strings.
				sb_ctrl.AppendLine("   this.border3D = 'false';");
				sb_ctrl.AppendLine("   this.effekt = 'none';");
				sb_ctrl.AppendLine("   this.eingabefeld = 'false';");
				sb_ctrl.AppendLine("   this.transparent = 'false';");
				sb_ctrl.AppendLine("   this.bg_colors = new Array();");
				sb_ctrl.AppendLine("   this.fg_colors = new Array();");
				sb_ctrl.AppendLine("   this.anzeige = new Array();");
				sb_ctrl.AppendLine("   this.blinken = 0;");
				sb_ctrl.AppendLine("   this.blinkState = 'false';");
				sb_ctrl.AppendLine("   this.font = '16px Arial';");
				sb_ctrl.AppendLine("   this.berechtigung = 0;");
				sb_ctrl.AppendLine("   this.fieldIndex = 0;");
				sb_ctrl.AppendLine("   this.mouseDown = 'false';");
				sb_ctrl.AppendLine("   this.img = null;");
				sb_ctrl.AppendLine("   this.statusAdr = null;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   function constr(){");
				sb_ctrl.AppendLine("       canv = canvas;");
				sb_ctrl.AppendLine("   };constr();");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   this.draw = function(){");
				sb_ctrl.AppendLine("       var context = canv.getContext('2d');");
				sb_ctrl.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				sb_ctrl.AppendLine();
				// Status bit 4 hides the field, leaving the canvas cleared.
				sb_ctrl.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				sb_ctrl.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("       var anzeigeIndex = 0;");
				// The state index comes from the display address if set, else from the main
				// address. It is value * factor + offset, truncated by parseInt and clamped to
				// 0..7. Example: value 3, factor 1 and offset 2 give 5; value 10 gives 7.
				sb_ctrl.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine("       else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if (anzeigeIndex < 0)");
				sb_ctrl.AppendLine("           anzeigeIndex = 0;");
				sb_ctrl.AppendLine("       else if (anzeigeIndex > 7)");
				sb_ctrl.AppendLine("           anzeigeIndex = 7;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if (this.transparent == 'false'){");
				sb_ctrl.AppendLine("           if (this.effekt == 'none'){");
				// While blinking, the state's background and foreground colors are swapped.
				sb_ctrl.AppendLine("               if (this.blinkState == 'false')");
				sb_ctrl.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
				sb_ctrl.AppendLine("               else");
				sb_ctrl.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
				sb_ctrl.AppendLine("           }else{");
				sb_ctrl.AppendLine("               if (this.blinkState == 'false')");
				sb_ctrl.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
				sb_ctrl.AppendLine("               else");
				sb_ctrl.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.fg_colors[anzeigeIndex], this.bg_colors[anzeigeIndex]);");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       switch (this.anzeigeAls){");
				sb_ctrl.AppendLine("           case 0:");
				sb_ctrl.AppendLine("               if (this.blinkState == 'false')");
				sb_ctrl.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
				sb_ctrl.AppendLine("               else");
				sb_ctrl.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("               context.font = this.font;");
				sb_ctrl.AppendLine("               context.textBaseline = 'middle';");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("               var w = canv.width;");
				sb_ctrl.AppendLine("               var h = canv.height;");
				sb_ctrl.AppendLine();
				// Rotation turns the context about the canvas center. For 90 and 270 degrees width
				// and height swap, so text wraps across the rotated box.
				sb_ctrl.AppendLine("               switch (this.winkel){");
				sb_ctrl.AppendLine("                       case 1:");
				sb_ctrl.AppendLine("                               context.save();");
				sb_ctrl.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				sb_ctrl.AppendLine("                               context.rotate(-0.5 * Math.PI);");
				sb_ctrl.AppendLine("                               w = canv.height;");
				sb_ctrl.AppendLine("                               h = canv.width;");
				sb_ctrl.AppendLine("                               context.translate(-w / 2, -h / 2);");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("                       case 2:");
				sb_ctrl.AppendLine("                               context.save();");
				sb_ctrl.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				sb_ctrl.AppendLine("                               context.rotate(-Math.PI);");
				sb_ctrl.AppendLine("                               context.translate(-w / 2, -h / 2);");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("                       case 3:");
				sb_ctrl.AppendLine("                               context.save();");
				sb_ctrl.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				sb_ctrl.AppendLine("                               context.rotate(0.5 * Math.PI);");
				sb_ctrl.AppendLine("                               w = canv.height;");
				sb_ctrl.AppendLine("                               h = canv.width;");
				sb_ctrl.AppendLine("                               context.translate(-w / 2, -h / 2);");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("               }");
				sb_ctrl.AppendLine();
				// x is the anchor for textAlign: the middle for center, 2 pixels from the right
				// edge for right, and 2 pixels from the left otherwise.
				sb_ctrl.AppendLine("               switch (this.ausrichtung){");
				sb_ctrl.AppendLine("                       case 1:");
				sb_ctrl.AppendLine("                               context.textAlign = 'center';");
				sb_ctrl.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("                       case 2:");
				sb_ctrl.AppendLine("                               context.textAlign = 'right';");
				sb_ctrl.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w - 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("                       default:");
				sb_ctrl.AppendLine("                               context.textAlign = 'left';");
				sb_ctrl.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				sb_ctrl.AppendLine("                               break;");
				sb_ctrl.AppendLine("               }");
				sb_ctrl.AppendLine();
				// Restores only after a rotation, pairing with the save in cases 1 to 3.
				sb_ctrl.AppendLine("               if (this.winkel > 0)");
				sb_ctrl.AppendLine("                       context.restore();");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("               break;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("           default:");
				// Symbol mode draws the last loaded image, inset by 2 pixels when the 3D frame is
				// on.
				sb_ctrl.AppendLine("               if (this.img != null){");
				sb_ctrl.AppendLine("                   if (this.border3D == 'true')");
				sb_ctrl.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
				sb_ctrl.AppendLine("                   else");
				sb_ctrl.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
				sb_ctrl.AppendLine("               }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("               break;");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if (this.border3D == 'true')");
				// The frame uses the 'true' style only for an input field that is not being
				// pressed, so pressing flips the frame.
				sb_ctrl.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
				sb_ctrl.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
				sb_ctrl.AppendLine("           else");
				sb_ctrl.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
				// Status bits 8 or 16 lay a translucent black layer over the field.
				sb_ctrl.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				sb_ctrl.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
				sb_ctrl.AppendLine("            context.fillStyle ='#00000078';");
				sb_ctrl.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
				sb_ctrl.AppendLine("          }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// Text mode redraws at once. Symbol mode first loads the state's image and draws
				// from its onload handler.
				sb_ctrl.AppendLine("   this.refresh = function(){");
				sb_ctrl.AppendLine("       if (this.anzeigeAls == 0){");
				sb_ctrl.AppendLine("           this.draw();");
				sb_ctrl.AppendLine("       }else{");
				sb_ctrl.AppendLine("           var anzeigeIndex = 0;");
				sb_ctrl.AppendLine("           if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("               anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine("           else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("               anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("           if (anzeigeIndex < 0)");
				sb_ctrl.AppendLine("               anzeigeIndex = 0;");
				sb_ctrl.AppendLine("           else if (anzeigeIndex > 7)");
				sb_ctrl.AppendLine("               anzeigeIndex = 7;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("           if (this.img == null){");
				sb_ctrl.AppendLine("               this.img = new Image();");
				sb_ctrl.AppendLine("               this.img.onload = function(){");
				sb_ctrl.AppendLine("                   that.draw();");
				sb_ctrl.AppendLine("               };");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine();
				// While blinking, state 0 shows image 1 and every other state shows image 0.
				sb_ctrl.AppendLine("           if (this.blinkState == 'true'){");
				sb_ctrl.AppendLine("               if (anzeigeIndex == 0)");
				sb_ctrl.AppendLine("                   anzeigeIndex = 1;");
				sb_ctrl.AppendLine("               else");
				sb_ctrl.AppendLine("                   anzeigeIndex = 0;");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine();
				// An empty or undefined entry clears the image source and draws without a symbol.
				sb_ctrl.AppendLine("           if (this.anzeige[anzeigeIndex]!=null   && this.anzeige[anzeigeIndex].length>0) {");
				sb_ctrl.AppendLine("               this.img.src = this.anzeige[anzeigeIndex];");
				sb_ctrl.AppendLine("               this.img.onload = function(){");
				sb_ctrl.AppendLine("                   that.draw();");
				sb_ctrl.AppendLine("               };");
				sb_ctrl.AppendLine("           }else{");
				sb_ctrl.AppendLine("               this.img.src = '';");
				sb_ctrl.AppendLine("               that.draw();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// Registers every configured address with the server in one message: REGPV$ plus
				// the field index, then $ and each address, with the main address tagged
				// /Bitschalter. Picture offsets are applied to each address first. Nothing is sent
				// while ws is null.
				sb_ctrl.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
				sb_ctrl.AppendLine("       if (ws != null){");
				sb_ctrl.AppendLine("           var pvString = '';");
				sb_ctrl.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb_ctrl.AppendLine("               pvString += '$' + this.pvAdr.toString() + '/Bitschalter';");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb_ctrl.AppendLine("               pvString += '$' + this.minAdr.toString();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb_ctrl.AppendLine("               pvString += '$' + this.maxAdr.toString();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("           if (this.darstAdr != null && this.darstAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("               this.darstAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb_ctrl.AppendLine("               pvString += '$' + this.darstAdr.toString();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb_ctrl.AppendLine("               pvString += '$' + this.statusAdr.toString();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("           if (pvString != null && pvString.length > 0){");
				sb_ctrl.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// Messages have the form address=value. Every address whose text matches gets the
				// parsed value, and messages that do not split into two parts are ignored. This
				// function does not redraw.
				sb_ctrl.AppendLine("   this.UpdatePV = function(pvString){");
				sb_ctrl.AppendLine("       if (pvString != null && pvString.length > 0){");
				sb_ctrl.AppendLine("           var split = pvString.split('=');");
				sb_ctrl.AppendLine("           if (split != null && split.length == 2){");
				sb_ctrl.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
				sb_ctrl.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
				sb_ctrl.AppendLine("               if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
				sb_ctrl.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
				sb_ctrl.AppendLine("               if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
				sb_ctrl.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
				sb_ctrl.AppendLine("               if ((this.darstAdr != null) && (split[0] == this.darstAdr.toString()))");
				sb_ctrl.AppendLine("                   this.darstAdr.wert = parseFloat(split[1]);");
				sb_ctrl.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
				sb_ctrl.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// Turns a displayed value back into a raw one: it subtracts offset, divides by
				// factor when factor is not 1, then clamps to max and then to min before sending
				// SETPV. Example: val 7, offset 2 and factor 1 give 5, and with max 4 the sent
				// value is 4.
				sb_ctrl.AppendLine("   this.setPV = function(val){");
				sb_ctrl.AppendLine("       var wert;");
				sb_ctrl.AppendLine("       var anzeige = 'Bitschalter';");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       wert = val;");
				sb_ctrl.AppendLine("       wert -= this.offset;");
				sb_ctrl.AppendLine("       if (this.faktor != 0 && this.factor != 1)");
				sb_ctrl.AppendLine("           wert /= this.factor;");
				sb_ctrl.AppendLine("if ( this.maxAdr != null && that.maxAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("    if (wert > this.maxAdr.wert)");
				sb_ctrl.AppendLine("    wert = this.maxAdr.wert;");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine("if ( this.minAdr  != null && that.minAdr.bitanzahl > 0 ){");
				sb_ctrl.AppendLine("    if (wert < this.minAdr.wert)");
				sb_ctrl.AppendLine("    wert = this.minAdr.wert;");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				sb_ctrl.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// Toggles blinkState on each call while bit anzeigeIndex of blinken is set.
				// Example: blinken 5 (bits 0 and 2) blinks states 0 and 2. Moving to a
				// non-blinking state resets blinkState once.
				sb_ctrl.AppendLine("   this.blink = function(){");
				sb_ctrl.AppendLine("       var anzeigeIndex = 0;");
				sb_ctrl.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine("       else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				sb_ctrl.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if (anzeigeIndex < 0)");
				sb_ctrl.AppendLine("           anzeigeIndex = 0;");
				sb_ctrl.AppendLine("       else if (anzeigeIndex > 7)");
				sb_ctrl.AppendLine("           anzeigeIndex = 7;");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("       if ((this.blinken & Math.pow(2,anzeigeIndex)) > 0){");
				sb_ctrl.AppendLine("           if (this.blinkState == 'true')");
				sb_ctrl.AppendLine("               this.blinkState = 'false';");
				sb_ctrl.AppendLine("           else");
				sb_ctrl.AppendLine("               this.blinkState = 'true';");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("           this.refresh();");
				sb_ctrl.AppendLine("       }else{");
				sb_ctrl.AppendLine("           if (this.blinkState == 'true'){");
				sb_ctrl.AppendLine("               this.blinkState = 'false';");
				sb_ctrl.AppendLine("               this.refresh();");
				sb_ctrl.AppendLine("           }");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				// A one-bit address toggles its bit; for example, offset 3 with value 0 sends 8.
				// Wider addresses open the switch input through ShowSwitchInput.
				sb_ctrl.AppendLine("   this.AccessGranted = function(){");
				sb_ctrl.AppendLine("       if (that.pvAdr.bitanzahl == 1){");
				sb_ctrl.AppendLine("           var newVal = that.pvAdr.wert ^ (1 << that.pvAdr.offset);");
				sb_ctrl.AppendLine("           if (ws != null)");
				sb_ctrl.AppendLine("               ws.send(Ex('SETPV$' + that.pvAdr.toString() + '/ToggleBit=' + newVal, yy));");
				sb_ctrl.AppendLine("       }else{");
				sb_ctrl.AppendLine("           ShowSwitchInput(that);");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   function mouseEvent(e, type){");
				sb_ctrl.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
				// Status bits 1 or 16 block all input.
				sb_ctrl.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("       switch(type){");
				sb_ctrl.AppendLine("           case 'down':");
				sb_ctrl.AppendLine("               e.preventDefault();");
				sb_ctrl.AppendLine("               that.mouseDown = 'true';");
				sb_ctrl.AppendLine("               if ( that.border3D ) that.draw();");
				sb_ctrl.AppendLine("               break;");
				sb_ctrl.AppendLine("           case 'up':");
				// A click counts only on release after a press on this canvas, and leaving the
				// canvas cancels it. Without a permission level the action runs directly;
				// otherwise a CHECKAUTHORIZATION request with the level and field index is sent.
				sb_ctrl.AppendLine("               if (that.mouseDown == 'true'){");
				sb_ctrl.AppendLine("                   that.mouseDown = 'false';");
				sb_ctrl.AppendLine("                   if ( that.border3D ) that.draw();");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("                   if (that.pvAdr != null && that.pvAdr.bitanzahl > 0){");
				sb_ctrl.AppendLine("                       if (that.berechtigung == 0)");
				sb_ctrl.AppendLine("                           that.AccessGranted();");
				sb_ctrl.AppendLine("                       else");
				sb_ctrl.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
				sb_ctrl.AppendLine("                   }");
				sb_ctrl.AppendLine("               }");
				sb_ctrl.AppendLine("               break;");
				sb_ctrl.AppendLine("           case 'out':");
				sb_ctrl.AppendLine("               if (that.mouseDown == 'true'){");
				sb_ctrl.AppendLine("                   that.mouseDown = 'false';");
				sb_ctrl.AppendLine("                   if (that.border3D == 'true') that.draw();");
				sb_ctrl.AppendLine("               }");
				sb_ctrl.AppendLine("               break;");
				sb_ctrl.AppendLine("       }");
				sb_ctrl.AppendLine("   }");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
				sb_ctrl.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
				sb_ctrl.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("};");
				sb_ctrl.AppendLine();
				// Touch start and touch end reuse the mouse handlers. mouseout has no touch
				// counterpart.
				sb_ctrl.AppendLine("bitschalter.prototype.addMouseEventHandler = function(canv){");
				sb_ctrl.AppendLine("   canv.onmousedown = this.mousedown;");
				sb_ctrl.AppendLine("   canv.onmouseup = this.mouseup;");
				sb_ctrl.AppendLine("   canv.onmouseout = this.mouseout;");
				sb_ctrl.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
				sb_ctrl.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
				sb_ctrl.AppendLine("}");
				sb_ctrl = null;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return sb.ToString();
		}
		/// <summary>
		/// Emits a div and a script that create the canvas, instantiate bitschalter and copy this
		/// field's settings into it. Addresses that use picture offsets get those offsets built
		/// into their address string. Any exception returns an empty string, which leaves the field
		/// out of the page.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
		{
			StringBuilder sb = null;
			string strFont = null;
			string symbolType = null;
			string result;
			try
			{
				sb = new StringBuilder();
				strFont = string.Empty;
				// The font index is the web language minus 1, clamped to the font list. Language 3
				// with two fonts uses index 1, and language 0 uses index 0.
				Font Sprache = this.pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, this.pr_Sprache.Count - 1), 0)];
				if (Sprache.Bold)
				{
					strFont += "Bold ";
				}
				if (Sprache.Italic)
				{
					strFont += "Italic ";
				}
				// Produces a CSS font such as "Bold Italic 12pt Arial", with the size rounded to
				// whole points.
				strFont = strFont + Math.Round((double)Sprache.Size).ToString() + "pt ";
				strFont += Sprache.Name;
				Sprache = null;
				// Symbols are exported as pre-rotated files, so rotation picks a file name suffix:
				// Winkel 1, 2 and 3 give _90, _180 and _270, and any other value gives none.
				switch (this.pr_Winkel - 1)
				{
				case 0:
					symbolType = "_90";
					break;
				case 1:
					symbolType = "_180";
					break;
				case 2:
					symbolType = "_270";
					break;
				default:
					symbolType = string.Empty;
					break;
				}
				StringBuilder sb_ctrl = sb;
				// The position is shifted by the caller's offsets; the size is not.
				sb_ctrl.AppendLine(this.getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, this.Eingabefeld));
				sb_ctrl.AppendLine("<script>");
				sb_ctrl.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
				sb_ctrl.AppendLine("           var canvas = document.createElement('canvas');");
				sb_ctrl.AppendLine("           canvas.width = " + this.Width.ToString() + ";");
				sb_ctrl.AppendLine("           canvas.height = " + this.Height.ToString() + ";");
				sb_ctrl.AppendLine("           div.appendChild(canvas);");
				sb_ctrl.AppendLine();
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new bitschalter(canvas);");
				// Booleans are lowercased to match the script's string comparisons.
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].border3D = '" + this.pr_Mode3D.ToString().ToLower() + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].transparent = '" + this.pr_transparent.ToString().ToLower() + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].eingabefeld = '" + this.pr_Eingabefeld.ToString().ToLower() + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].effekt = '" + this.Effect.ToString().ToLower() + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].ausrichtung = " + this.pr_Ausrichtung.ToString() + ";");
				// A factor of 0 is written as 1 so the state index does not collapse to the
				// offset. A decimal comma is replaced by a point, because float ToString follows
				// the current culture.
				sb_ctrl.AppendLine(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject("           fieldList[" + fieldIndex.ToString() + "].factor = ", Interaction.IIf(this.pr_Faktor != 0f, this.pr_Faktor.ToString().Replace(",", "."), "1")), ";")));
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].offset = " + this.pr_Offset.ToString() + ";");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].winkel = " + this.pr_Winkel.ToString() + ";");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].font = '" + strFont + "';");
				// Colors 0 to 7 become bg_colors and colors 8 to 15 become fg_colors, one per
				// state, in the HTML form produced by ColorTranslator.ToHtml.
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[0] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[0]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[1] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[1]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[2] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[2]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[3] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[3]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[4] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[4]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[5] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[5]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[6] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[6]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].bg_colors[7] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[7]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[0] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[8]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[1] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[9]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[2] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[10]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[3] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[11]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[4] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[12]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[5] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[13]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[6] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[14]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fg_colors[7] = '" + ColorTranslator.ToHtml(this.pr_Farbwahl[15]) + "';");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].anzeigeAls = " + this.pr_AnzeigeAls.ToString() + ";");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].blinken = " + this.pr_Blinken.ToString() + ";");
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].fieldIndex = " + fieldIndex.ToString() + ";");
				// Without password management no level is written, so the script's default of 0
				// skips the authorization check.
				if (GlobalFile.glbProject.PasswortVerwaltung != 0)
				{
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].berechtigung = " + this.pr_Passwort.ToString() + ";");
				}
				// The field joins the page's blink list only when at least one state blinks.
				if (this.pr_Blinken != 0)
				{
					sb_ctrl.AppendLine("           blinkFieldList[blinkFieldCount] = " + fieldIndex.ToString() + ";");
					sb_ctrl.AppendLine("           blinkFieldCount += 1;");
				}
				if (this.Adresse != null && this.Adresse.BitAnzahl > 0)
				{
					// The bit count is clamped to 8. The clamp writes to this field's own address
					// object, so it persists after the export.
					if (this.Adresse.BitAnzahl > 8)
					{
						this.Adresse.BitAnzahl = 8;
					}
					// With picture offsets enabled, the group, variable and array offsets are
					// built into the address string. usePictureOffset is written in both cases.
					if (this.Adresse.BildOffset_Verwenden)
					{
						sb_ctrl.AppendLine(string.Concat(new object[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].pvAdr = new PVAdr(",
							this.Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
							");"
						}));
					}
					else
					{
						sb_ctrl.AppendLine(string.Concat(new string[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].pvAdr = new PVAdr(",
							this.Adresse.ToWebRemoteString(),
							");"
						}));
					}
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].pvAdr.usePictureOffset = '" + this.Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
				}
				if (this.MinWertAdresse != null && this.MinWertAdresse.BitAnzahl > 0)
				{
					if (this.MinWertAdresse.BildOffset_Verwenden)
					{
						sb_ctrl.AppendLine(string.Concat(new object[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].minAdr = new PVAdr(",
							this.MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
							");"
						}));
					}
					else
					{
						sb_ctrl.AppendLine(string.Concat(new string[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].minAdr = new PVAdr(",
							this.MinWertAdresse.ToWebRemoteString(),
							");"
						}));
					}
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].minAdr.usePictureOffset = '" + this.MinWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
				}
				if (this.MaxWertAdresse != null && this.MaxWertAdresse.BitAnzahl > 0)
				{
					if (this.MaxWertAdresse.BildOffset_Verwenden)
					{
						sb_ctrl.AppendLine(string.Concat(new object[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].maxAdr = new PVAdr(",
							this.MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
							");"
						}));
					}
					else
					{
						sb_ctrl.AppendLine(string.Concat(new string[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].maxAdr = new PVAdr(",
							this.MaxWertAdresse.ToWebRemoteString(),
							");"
						}));
					}
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].maxAdr.usePictureOffset = '" + this.MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
				}
				// Only the status address also exports usePictureArrayOffset.
				if (this.StatusAdresse != null && this.StatusAdresse.BitAnzahl > 0)
				{
					if (this.StatusAdresse.BildOffset_Verwenden)
					{
						sb_ctrl.AppendLine(string.Concat(new object[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].statusAdr = new PVAdr(",
							this.StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
							");"
						}));
					}
					else
					{
						sb_ctrl.AppendLine(string.Concat(new string[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].statusAdr = new PVAdr(",
							this.StatusAdresse.ToWebRemoteString(),
							");"
						}));
					}
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureOffset = '" + this.StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].statusAdr.usePictureArrayOffset = '" + this.StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}
				// Text mode exports all eight texts in the web language, escaped for a
				// single-quoted literal. Any exception during a lookup drops the whole field
				// through the catch.
				if (this.pr_AnzeigeAls == 0)
				{
					int endIndex = this.pr_TextNR.Length - 1;
					for (int i = 0; i <= endIndex; i++)
					{
						sb_ctrl.AppendLine(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(string.Concat(new string[]
						{
							"           fieldList[",
							fieldIndex.ToString(),
							"].anzeige[",
							i.ToString(),
							"] = '"
						}), System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this.pr_TextNR[i], GlobalFile.glbProject.webRemoteSettings.language)]))), "';")));
					}
				}
				else
				{
					int endIndex = this.pr_SymbolNR.Length - 1;
					for (int i = 0; i <= endIndex; i++)
					{
						// Negative symbol numbers are skipped, which leaves that anzeige entry
						// undefined, so refresh draws without an image. Example: 1234 with Winkel
						// 1 gives 'Symbols/12/34_90.png'.
						if (this.pr_SymbolNR[i] >= 0)
						{
							sb_ctrl.AppendLine(string.Concat(new string[]
							{
								"           fieldList[",
								fieldIndex.ToString(),
								"].anzeige[",
								i.ToString(),
								"] = 'Symbols/",
								Strings.Format(this.pr_SymbolNR[i] / 100, "00"),
								"/",
								Strings.Format(this.pr_SymbolNR[i] % 100, "00"),
								symbolType,
								".png';"
							}));
						}
					}
				}
				// Mouse and touch handlers are attached only when the web settings allow input and
				// the field is an input field.
				if (GlobalFile.glbProject.webRemoteSettings.allowInput && this.pr_Eingabefeld)
				{
					sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");
				}
				// The first refresh draws the text or starts loading the first image.
				sb_ctrl.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
				sb_ctrl.AppendLine("</script>");
				sb_ctrl = null;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				string result2 = string.Empty;
				ProjectData.ClearProjectError();
				return result2;
			}
			finally
			{
				strFont = null;
				symbolType = null;
			}
			if (sb != null)
			{
				result = sb.ToString();
			}
			else
			{
				result = string.Empty;
			}
			return result;
		}
		/// <summary>
		/// Copies appearance from a template field of the same type and ignores null or other field
		/// types. Errors are logged, not thrown.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if (tmp != null && tmp is Feld_BitSchalter)
				{
					Feld_BitSchalter tmpField = (Feld_BitSchalter)tmp;
					// New fields also take size, display mode, input flag, rotation and the
					// per-state numbers; existing fields keep their own.
					if (!existingField)
					{
						base.Width = tmpField.Width;
						base.Height = tmpField.Height;
						this.pr_AnzeigeAls = tmpField.AnzeigeAls;
						this.pr_Eingabefeld = tmpField.Eingabefeld;
						this.pr_Winkel = tmpField.Winkel;
						int symbolEndIndex = this.pr_SymbolNR.Length - 1;
						for (int i = 0; i <= symbolEndIndex; i++)
						{
							this.pr_SymbolNR[i] = tmpField[i];
							this.pr_TextNR[i] = tmpField.get_TextNr(i);
							int group = this[i] / 100;
							int pos = this[i] % 100;
							// Rebuilds each symbol path from the copied number, the same way the
							// legacy constructor does.
							this.set_SymbolName(i, GlobalFile.SymbolPath + Strings.Right("00" + group.ToString(), 2) + "\\" + Strings.Right("00" + pos.ToString(), 2));
						}
					}
					this.pr_Ausrichtung = tmpField.Ausrichtung;
					this.pr_Mode3D = tmpField.Mode3D;
					this.pr_transparent = tmpField.Transparent;
					base.RoundCorners = tmpField.RoundCorners;
					base.Effect = tmpField.Effect;
					// Colors go into a new list, so later changes to the template's list do not
					// reach this field. Color is a struct, so the values themselves are copied.
					this.pr_Farbwahl = new List<Color>();
					for (int i = 0; i <= 15; i++)
					{
						this.pr_Farbwahl.Add(tmpField.Farbwahl[i]);
					}
					this.BackColor = this.Farbwahl[0];
					// The font list is replaced by the template's fonts. Missing languages
					// get their configured font, or 10pt sans-serif when none is configured.
					this.pr_Sprache = new List<Font>();
					int endIndex = tmpField.Sprache.Count - 1;
					for (int i = 0; i <= endIndex; i++)
					{
						// The same Font objects are shared with the template, not cloned.
						this.pr_Sprache.Add(tmpField.Sprache[i]);
					}
					if (GlobalFile.glbProject.LanguageCount > tmpField.Sprache.Count)
					{
						int count2 = tmpField.Sprache.Count;
						int endIndex2 = GlobalFile.glbProject.LanguageCount - 1;
						// Example: a template with 2 fonts in a project with 4 languages adds
						// fonts for indexes 2 and 3.
						for (int i = count2; i <= endIndex2; i++)
						{
							if (GlobalFile.glbProject.RemoteZusatz[i] != null && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[i], string.Empty, false) != 0)
							{
								this.pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
							}
							else
							{
								this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
							}
						}
					}
					tmpField = null;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				GlobalFile.WriteToErrorLog(ex.ToString());
				ProjectData.ClearProjectError();
			}
		}
	}
}
