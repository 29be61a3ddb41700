/*
 * Defines a switch field: an editor control that shows one of eight states, either as a text entry
 * or as a symbol image, with the state chosen at run time from a process value. Property setters
 * check addresses, copy flags into the stored PVADR objects and set the global change flag.
 * Several setters call CheckSize, which fits the control to the symbol image when auto-size is on.
 * Each constructor allocates the eight-entry arrays first, then fills the field from a picture
 * number, from the default template or from a legacy record. OnPaint draws the designer preview of
 * state 0; GetHTMLDefinition emits the shared JavaScript class and GetHTML one configured instance
 * of it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ValvoTra.CustomPropertyGrid;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Drawing.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	public class Feld_Schalter : Feld
	{
		/// <summary>
		/// Main process address. The web script writes to it on a click and, when the display
		/// address has no bits, also reads the shown state from it.
		/// </summary>
		private PVADR pr_Adresse;

		/// <summary>
		/// Optional address that, when it has bits, takes precedence over the main address when the
		/// web script picks the shown state.
		/// </summary>
		private PVADR pr_DarstellungAdresse;

		/// <summary>
		/// Added after scaling: the web state index is parseInt(value * Faktor + Offset), so with
		/// Faktor 1 and Offset 2 a value of 3 selects state 5.
		/// </summary>
		private float pr_Offset;

		/// <summary>
		/// Multiplier for the state index. The default constructor sets it to 1, and GetHTML writes
		/// 1 in place of 0.
		/// </summary>
		private float pr_Faktor;

		/// <summary>
		/// 0 shows the text of pr_TextNR; any value above 0 shows symbol images. A legacy record
		/// stores symbol mode as 128.
		/// </summary>
		private int pr_AnzeigeAls;

		/// <summary>
		/// Text alignment in the web script: 1 centres, 2 aligns right, anything else aligns left.
		/// </summary>
		private int pr_Ausrichtung;

		/// <summary>
		/// Secondary address that the web script registers and updates next to the main one.
		/// </summary>
		private PVADR pr_MinWertAdresse;

		private PVADR pr_MaxWertAdresse;

		private bool pr_Eingabefeld;

		/// <summary>
		/// Authorization level. It is sent to the web page only when project password management is
		/// on, and a nonzero level there makes a click ask the server before acting.
		/// </summary>
		private int pr_Passwort;

		/// <summary>
		/// Adds a 2-pixel bevel and insets content by 2 pixels per side, so CheckSize adds 4 to the
		/// symbol's width and height.
		/// </summary>
		private bool pr_Mode3D;

		private string pr_Funktionstaste;

		/// <summary>
		/// Rotation step: 1, 2 and 3 select the 90, 180 and 270 degree symbol files and canvas
		/// rotations in the web output; any other value means no rotation.
		/// </summary>
		private int pr_Winkel;

		private int pr_lastWinkel;

		private int pr_actualWinkel;

		private bool pr_transparent;

		/// <summary>
		/// Sixteen colours: entries 0 to 7 are the backgrounds of states 0 to 7 and entries 8 to 15
		/// their foregrounds, as GetHTML maps them into bg_colors and fg_colors.
		/// </summary>
		private List<Color> pr_Farbwahl;

		/// <summary>
		/// Eight text numbers, one per state, looked up in the project's field text list.
		/// </summary>
		private int[] pr_TextNR;

		/// <summary>
		/// Eight symbol numbers encoded as group * 100 + number, so 1203 is group 12, symbol 3. A
		/// negative entry means that state has no symbol.
		/// </summary>
		private int[] pr_SymbolNR;

		/// <summary>
		/// Cache keys built from pr_SymbolNR as SymbolPath, a two-digit group, a backslash and a
		/// two-digit number; 1203 gives SymbolPath + 12\03.
		/// </summary>
		private string[] pr_SymbolName;

		private bool pr_SymbolLoaded;

		/// <summary>
		/// Blink mask: bit n set makes state n blink in the web page, so 5 blinks states 0 and 2.
		/// Any nonzero value also lists the field in blinkFieldList.
		/// </summary>
		private byte pr_Blinken;

		/// <summary>
		/// Read-only placeholder: the grid shows "..." and all editing of the display goes through
		/// the attached ViewEditor.
		/// </summary>
		[customDescription("*Darstellung_desc"), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Dars"), Editor(typeof(ViewEditor), typeof(UITypeEditor)), PropertyOrder(17)]
		public virtual string Darstellung
		{
			get
			{
				return "...";
			}
		}

		[customCategory("*Darstellung"), TypeConverter(typeof(BooleanConverter)), customDescription("*BackgrndTransparent_desc"), CustomPropertyGrid.DisplayName("*BackgrndTransparent"), PropertyOrder(99)]
		public virtual bool Transparent
		{
			get
			{
				return pr_transparent;
			}
			set
			{
				// Compares first, so assigning the same value again does not mark the project as
				// changed.
				if (value != pr_transparent)
				{
					pr_transparent = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*AdressInfo"), PropertyOrder(1), CustomPropertyGrid.DisplayName("*Adresse"), customDescription("*Adresse_desc")]
		public PVADR Adresse
		{
			get
			{
				return pr_Adresse;
			}
			set
			{
				// An address that fails isValid under main-address restrictions is dropped without
				// notice and the old one stays. An accepted one takes over the previous array
				// index, so switching the address keeps the chosen element.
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

		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), PropertyOrder(2), customCategory("*AdressInfo"), customDescription("*AdressInfo_desc")]
		public string AdressInfo
		{
			get
			{
				// Returns an empty string while no address is set, so the grid has text to show
				// even then.
				if (pr_Adresse != null)
				{
					return pr_Adresse.getInfo;
				}
				return string.Empty;
			}
		}

		[CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo"), customDescription("*Bild_Offset_verwenden_desc"), PropertyOrder(3)]
		public bool Hauptadresse_Bild_Offset_verwenden
		{
			get
			{
				// The flag is slot 0 of the base-class indexer; this[0] would be the SymbolNr indexer.
				return base[0];
			}
			set
			{
				// The flag is stored twice: in the base slot that the getter reads and in the
				// PVADR itself, which GetHTML reads to decide on picture offsets. The two writes
				// belong together.
				base[0] = value;
				GlobalFile.SetChangeFlag(true);
				pr_Adresse.BildOffset_Verwenden = value;
			}
		}

		[CustomPropertyGrid.DisplayName("*ArrayItem"), customCategory("*AdressInfo"), TypeConverter(typeof(ArrayIndex_Converter)), PropertyOrder(4), customDescription("*ArrayItem_desc")]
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
			set
			{
				// The field and the value both go by reference to SetArrayGrenzen. The getter
				// reads the index back from pr_Adresse, so the grid shows whatever that call
				// leaves there.
				SetArrayGrenzen(ref pr_Adresse, ref value);
			}
		}

		[customCategory("*AdressInfo"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(5), customDescription("*Array_Offset_verwenden_desc")]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_Adresse != null)
				{
					return pr_Adresse.ArrayIndexOffset_Verwenden;
				}
				return default(bool);
			}
			set
			{
				// With no address, nothing is stored and the change flag stays unset; the getter
				// then reports false.
				if (pr_Adresse != null)
				{
					pr_Adresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[CustomPropertyGrid.DisplayName("*Adresse"), customCategory("*AdressInfoMin"), customDescription("*MinAdresse_desc"), PropertyOrder(3)]
		public PVADR MinWertAdresse
		{
			get
			{
				return pr_MinWertAdresse;
			}
			set
			{
				// Same rule as Adresse, but checked as a secondary address. A rejected value
				// leaves the old address and its array index in place.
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

		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), customCategory("*AdressInfoMin"), customDescription("*AdressInfoMin_desc"), CustomPropertyGrid.DisplayName("*GlbName"), TypeConverter(typeof(PVNameConverter)), PropertyOrder(4)]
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

		[customCategory("*AdressInfoMin"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customDescription("*Bild_Offset_verwenden_desc"), PropertyOrder(5)]
		public bool MinWertAdresse_Bild_Offset_verwenden
		{
			get
			{
				// Slot 1 of the base-class indexer, as the main address flag uses slot 0.
				return base[1];
			}
			set
			{
				// Also copied into the PVADR that GetHTML reads for the min address.
				base[1] = value;
				GlobalFile.SetChangeFlag(true);
				pr_MinWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[customCategory("*AdressInfoMin"), customDescription("*ArrayItem_desc"), CustomPropertyGrid.DisplayName("*ArrayItem"), PropertyOrder(8)]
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
			set
			{
				// Goes through SetArrayGrenzen, as the main address's index does.
				SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
			}
		}

		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), customCategory("*AdressInfoMin"), customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(9)]
		public bool MinWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_MinWertAdresse != null)
				{
					return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return default(bool);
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

		[customCategory("*AdressInfoMax"), customDescription("*MaxAdresse_desc"), CustomPropertyGrid.DisplayName("*Adresse"), PropertyOrder(5)]
		public PVADR MaxWertAdresse
		{
			get
			{
				return pr_MaxWertAdresse;
			}
			set
			{
				// Checked as a secondary address. On success the previous array index is carried
				// over.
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

		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor)), customCategory("*AdressInfoMax"), customDescription("*AdressInfoMax_desc"), CustomPropertyGrid.DisplayName("*GlbName"), PropertyOrder(6), TypeConverter(typeof(PVNameConverter))]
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

		[customCategory("*AdressInfoMax"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customDescription("*Bild_Offset_verwenden_desc"), PropertyOrder(7)]
		public bool MaxWertAdresse_Bild_Offset_verwenden
		{
			get
			{
				// Slot 2 belongs to the max address, after main (0) and min (1).
				return base[2];
			}
			set
			{
				base[2] = value;
				GlobalFile.SetChangeFlag(true);
				pr_MaxWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[CustomPropertyGrid.DisplayName("*ArrayItem"), customCategory("*AdressInfoMax"), PropertyOrder(8), customDescription("*ArrayItem_desc")]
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
			set
			{
				SetArrayGrenzen(ref pr_MaxWertAdresse, ref value);
			}
		}

		[customCategory("*AdressInfoMax"), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customDescription("*Array_Offset_verwenden_desc"), PropertyOrder(9)]
		public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_MaxWertAdresse != null)
				{
					return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
				}
				return default(bool);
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

		[CustomPropertyGrid.DisplayName("*Adresse"), customCategory("*DarstAdressInfo"), customDescription("*DarstAdressInfo_desc"), PropertyOrder(3)]
		public PVADR DarstellungAdresse
		{
			get
			{
				return pr_DarstellungAdresse;
			}
			set
			{
				// Unlike the main, min and max setters, this one keeps the new address's own array
				// index instead of copying the old one.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Nebenadresse)))
				{
					pr_DarstellungAdresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*DarstAdressInfo"), TypeConverter(typeof(PVNameConverter)), CustomPropertyGrid.DisplayName("*GlbName"), PropertyOrder(4), customDescription("*DarstAdressInfo_desc"), Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		public string DarstAdressInfo
		{
			get
			{
				if (pr_DarstellungAdresse != null)
				{
					return pr_DarstellungAdresse.getInfo;
				}
				return string.Empty;
			}
		}

		[customCategory("*DarstAdressInfo"), CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), TypeConverter(typeof(BooleanConverter)), customDescription("*Bild_Offset_verwenden_desc"), PropertyOrder(5)]
		public bool DarstellungAdresse_Bild_Offset_verwenden
		{
			get
			{
				// Slot 3 holds the display address flag.
				return base[3];
			}
			set
			{
				base[3] = value;
				GlobalFile.SetChangeFlag(true);
				pr_DarstellungAdresse.BildOffset_Verwenden = value;
			}
		}

		[TypeConverter(typeof(ArrayIndex_Converter)), CustomPropertyGrid.DisplayName("*ArrayItem"), customCategory("*DarstAdressInfo"), PropertyOrder(6), customDescription("*ArrayItem_desc")]
		public int DarstellungAdresse_ArrayIndex
		{
			get
			{
				if (pr_DarstellungAdresse != null)
				{
					return pr_DarstellungAdresse.ArrayIndex;
				}
				return 0;
			}
			set
			{
				SetArrayGrenzen(ref pr_DarstellungAdresse, ref value);
			}
		}

		[customCategory("*DarstAdressInfo"), PropertyOrder(7), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), customDescription("*Array_Offset_verwenden_desc")]
		public bool DarstellungAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_DarstellungAdresse != null)
				{
					return pr_DarstellungAdresse.ArrayIndexOffset_Verwenden;
				}
				return default(bool);
			}
			set
			{
				if (pr_DarstellungAdresse != null)
				{
					pr_DarstellungAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*Darstellung"), customDescription("*Ausrichtung_desc"), TypeConverter(typeof(AusrichtungConverter)), CustomPropertyGrid.DisplayName("*TextOrder"), PropertyOrder(8)]
		public virtual int Ausrichtung
		{
			get
			{
				return pr_Ausrichtung;
			}
			set
			{
				// Stored without a redraw; OnPaint and GetHTML read it the next time they run.
				pr_Ausrichtung = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.DisplayName("*Auto_Size"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung"), customDescription("*Auto_Size_desc"), PropertyOrder(8)]
		public virtual bool Auto_Size
		{
			get
			{
				return pr_Autosize;
			}
			set
			{
				// Turning auto-size on resizes at once, but only on a real change and only in
				// symbol mode with a first symbol. Turning it off keeps the current size. Both
				// paths mark the project as changed.
				if (value)
				{
					if (value != pr_Autosize)
					{
						pr_Autosize = value;
						if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
						{
							CheckSize(false);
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
		/// Every resize, whether by the user or by code, goes to CheckSize without force, so with
		/// Auto_Size on the control snaps back to the symbol size.
		/// </summary>
		private void Feld_Schalter_SizeChanged(object sender, System.EventArgs e)
		{
            CheckSize();
		}

        /// <summary>
        /// Without Forceflag it acts only when Auto_Size is on. It sizes the control to the first
        /// symbol at the current rotation, so a 32x24 image gives 36x28 in 3D mode. Text mode or a
        /// negative first symbol leaves the size alone.
        /// </summary>
        public override void CheckSize(bool Forceflag = false)
		{
			if (Auto_Size || Forceflag)
			{
				if (AnzeigeAls > 0 && pr_SymbolNR[0] >= 0)
				{
					Image symbolFromCache = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
					int height = symbolFromCache.Height;
					int width = symbolFromCache.Width;
					// Only the reference is dropped; the image is not disposed here.
					symbolFromCache = null;
					if (pr_Mode3D)
					{
						// checked: an overflow throws OverflowException instead of wrapping.
						height = checked(height + 4);
						width = checked(width + 4);
					}
					if (Width != width || Height != height)
					{
						// Setting Width raises SizeChanged and re-enters this method. That nested
						// call also sets Height, and the call after it finds both sizes equal, so
						// the recursion ends.
						Width = width;
						Height = height;
						Invalidate();
						// Skipped when there is no current picture.
						if (GlobalFile.frmMain0.currentPicture != null)
						{
							GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
						}
					}
				}
			}
		}


		[CustomPropertyGrid.DisplayName("*Offset"), customCategory("*Verhalten"), customDescription("*Offset_desc"), PropertyOrder(12)]
		public float Offset
		{
			get
			{
				return pr_Offset;
			}
			// The web script adds this after multiplying by Faktor, and setPV subtracts it again
			// before dividing.
			set
			{
				pr_Offset = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[customCategory("*Verhalten"), PropertyOrder(13), TypeConverter(typeof(FaktorConverter)), CustomPropertyGrid.DisplayName("*Faktor"), customDescription("*Faktor_desc")]
		public float Faktor
		{
			get
			{
				return pr_Faktor;
			}
			set
			{
				pr_Faktor = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(AnzeigeConverter)), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*AnzeigeAls"), PropertyOrder(7), customDescription("*AnzeigeAls_desc")]
		public virtual int AnzeigeAls
		{
			get
			{
				return pr_AnzeigeAls;
			}
			// Any symbol-mode value calls CheckSize, which itself checks Auto_Size. Going back to
			// text mode leaves the size as it is.
			set
			{
				pr_AnzeigeAls = value;
				if (value > 0)
				{
					CheckSize(false);
				}
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.DisplayName("*Eingabefeld"), PropertyOrder(14), TypeConverter(typeof(BooleanConverter)), customCategory("*Verhalten"), customDescription("*Eingabefeld_desc")]
		public bool Eingabefeld
		{
			get
			{
				return pr_Eingabefeld;
			}
			set
			{
				pr_Eingabefeld = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.DisplayName("*Passwort"), customDescription("*Berechtigung_desc"), TypeConverter(typeof(PasswortConverter)), customCategory("*Verhalten"), PropertyOrder(15)]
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

		[customDescription("*3DRahmen_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*3DRahmen"), PropertyOrder(16)]
		public bool Mode3D
		{
			get
			{
				return pr_Mode3D;
			}
			set
			{
				// Stored before CheckSize, so the resize already adds or drops the 4-pixel frame.
				pr_Mode3D = value;
				CheckSize(false);
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Editor(typeof(ShortCutSelector), typeof(UITypeEditor)), TypeConverter(typeof(ShortCutConverter)), customCategory("*Verhalten"), CustomPropertyGrid.DisplayName("*Funktionstaste"), customDescription("*Funktionstaste_desc"), PropertyOrder(18)]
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

		[customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Rotation"), PropertyOrder(19), customDescription("*Rotation_desc"), TypeConverter(typeof(RotationConverter))]
		public virtual int Winkel
		{
			get
			{
				return pr_Winkel;
			}
			// Does not call CheckSize. A rotated symbol with a different aspect keeps the old size
			// until the next resize or auto-size change.
			set
			{
				pr_Winkel = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public List<Color> Farbwahl
		{
			get
			{
				return pr_Farbwahl;
			}
			// Replaces the list reference. OnPaint and GetHTML index entries up to 15, so the list
			// needs at least 16 colours.
			set
			{
				pr_Farbwahl = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public byte Blinken
		{
			get
			{
				return pr_Blinken;
			}
			set
			{
				pr_Blinken = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		/// <summary>
		/// One font per project language. OnPaint picks it by AktuelleSprache, GetHTML by the web
		/// language minus one.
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
		/// Exposed under the name SymbolNr. The valid indexes are 0 to 7; any other index throws
		/// IndexOutOfRangeException.
		/// </summary>
		[Browsable(false), System.Runtime.CompilerServices.IndexerName("SymbolNr")]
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

		/// <summary>
		/// Returns the cache key that CheckSize and OnPaint use to fetch the symbol image for a
		/// state.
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
		public bool SymbolLoaded
		{
			get
			{
				return pr_SymbolLoaded;
			}
			set
			{
				// Not treated as a change, so the change flag stays as it was.
				pr_SymbolLoaded = value;
			}
		}

		/// <summary>
		/// Text number for a state index from 0 to 7.
		/// </summary>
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
		/// Sets only the arrays, the resize handler and the picture number. Addresses, colours and
		/// fonts stay unset until assigned.
		/// </summary>
		public Feld_Schalter(int pic)
		{
			SizeChanged += Feld_Schalter_SizeChanged;
			pr_TextNR = new int[8];
			pr_SymbolNR = new int[8];
			pr_SymbolName = new string[8];
			BildNr = pic;
		}

		/// <summary>
		/// The arrays are allocated before setViewSettings, which writes into them. Addresses start
		/// as PVADR(0, 0, 0, 0, 0) with factor 1, and the look is copied from the template in
		/// GlobalFile.fieldDefaults[1].
		/// </summary>
		public Feld_Schalter()
		{
			SizeChanged += Feld_Schalter_SizeChanged;
			pr_TextNR = new int[8];
			pr_SymbolNR = new int[8];
			pr_SymbolName = new string[8];
			FeldName = string.Empty;
			Layer = 0;
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			pr_DarstellungAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_Faktor = 1f;
			pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_Funktionstaste = "ohne";
			setViewSettings(GlobalFile.fieldDefaults[1]);
		}

		/// <summary>
		/// Converts a legacy field record. Most values go through the public setters, so each one
		/// sets the change flag and every address is checked by its setter.
		/// </summary>
		public Feld_Schalter(cOldFeldDaten f)
		{
			SizeChanged += Feld_Schalter_SizeChanged;
			pr_TextNR = new int[8];
			pr_SymbolNR = new int[8];
			pr_SymbolName = new string[8];
			pr_Feldnummer = f.FeldNum;
			// TrimEnd with an empty array removes trailing white space.
			FeldName = f.FeldNam.TrimEnd(new char[0]);
			// Two bytes form the info text number, with the high byte from parameter 5: parameters
			// 2 and 10 give 2 * 256 + 10 = 522.
			InfoText = checked(256 * f.get_TextPara(5) + f.get_TextPara(4));
			Rectangle position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			Position = position;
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
			FieldgroupableBlocked = f.FieldGroupableBlocked;
			// The setters keep a new address only if isValid accepts it. Otherwise the zero
			// address set here stays.
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_DarstellungAdresse = new PVADR(0, 0, 0, 0, 0);
			Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
			Offset = f.Offset;
			// Conversion.Val reads the leading number of the formula text, so "2.5x" gives 2.5 and
			// text that starts without a number gives 0.
			Faktor = (float)Conversion.Val(f.Formel);
			Ausrichtung = f.Nachkomma;
			// The mask keeps one bit, so AnzeigeAls becomes 0 or 128; every later test only checks
			// for a value above 0.
			AnzeigeAls = checked((int)unchecked((long)((uint)f.get_TextPara(0) & 0x80u)));
			MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
			MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
			DarstellungAdresse = new PVADR((int)f.MinGrenz1, (int)f.MinGrenz2, (int)f.MinGrenz3, f.MinGrenz4, 0);
			// These write through the getters onto the stored PVADR objects. A rejected address
			// leaves the zero address in place, and that is what gets modified.
			Adresse.ArrayIndex = f.ArrayItem;
			MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
			MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
			DarstellungAdresse.ArrayIndex = f.MinGrenz_ArrayIndex;
			Eingabefeld = f.EinFeld != 0;
			Passwort = f.PassWort;
			Mode3D = f.D3Darst != 0;
			Funktionstaste = f.HotKey.TrimEnd(new char[0]);
			Winkel = f.Winkel;
			pr_Farbwahl = new List<Color>();
			checked
			{
				int i = 0;
				Color color;
				do
				{
					// Legacy colours hold red in the low byte. For example, 0x0000FF reads back as
					// blue, and the swap below turns it into opaque red. Alpha is forced to 255
					// whatever was stored.
					color = Color.FromArgb((int)f[i]);
					pr_Farbwahl.Add(Color.FromArgb(255, (int)color.B, (int)color.G, (int)color.R));
					i++;
				}
				while (i <= 15);
                // The background follows state 0, as in OnPaint.
                BackColor = Farbwahl[0];
				Blinken = f.FüNull;
				// The same bit as AnzeigeAls decides whether the eight vote values become text
				// numbers or symbol numbers; the other array keeps its zeros.
				if (((uint)f.get_TextPara(0) & 0x80u) == 0)
				{
					int lastText = pr_TextNR.Length - 1;
					for (int k = 0; k <= lastText; k++)
					{
						set_TextNr(k, f.get_TextVote(k));
					}
				}
				else
				{
					int lastSymbol = pr_SymbolNR.Length - 1;
					for (int m = 0; m <= lastSymbol; m++)
					{
						this[m] = f.get_TextVote(m);
					}
				}
				// Symbol keys are rebuilt for all eight entries, even in text mode, where the zero
				// numbers give 00\00.
				int lastIndex = pr_SymbolNR.Length - 1;
				for (int symbolIndex = 0; symbolIndex <= lastIndex; symbolIndex++)
				{
					int group = this[symbolIndex] / 100;
					int number = this[symbolIndex] % 100;
					set_SymbolName(symbolIndex, GlobalFile.SymbolPath + Strings.Right("00" + group.ToString(), 2) + "\\" + Strings.Right("00" + number.ToString(), 2));
				}
				// pr_Sprache must already exist here. The record carries three fonts, and each
				// language beyond three gets a 10 pt generic sans-serif font, so 5 languages add
				// 2.
				int fontIndex = 0;
				do
				{
					pr_Sprache.Add(f.getFont(fontIndex));
					fontIndex++;
				}
				while (fontIndex <= 2);
				if (GlobalFile.glbProject.LanguageCount > 3)
				{
					int lastExtra = GlobalFile.glbProject.LanguageCount - 4;
					for (int extra = 0; extra <= lastExtra; extra++)
					{
						pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
					}
				}
				// Set on the field directly, not through the Transparent setter.
				if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
				{
					pr_transparent = true;
				}
				BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
				// Applied through the property and SetArrayGrenzen, after the direct ArrayItem
				// write above.
				Hauptadresse_ArrayIndex = f.Offset_Array;
				// Auto-size is restored last, so the earlier setters that call CheckSize ran with
				// the value the field had before.
				pr_Autosize = f.Auto_Size;
			}
		}

		/// <summary>
		/// Draws the designer preview of state 0 only: background colour 0, foreground colour 8,
		/// and text number 0 or symbol 0. Live process values are not read here.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe)
		{
			Graphics graphics;
			// A transparent field sets BackColor to Transparent and skips DrawEffect; otherwise
			// the effect fills the background.
			if (pr_transparent)
			{
				BackColor = Color.Transparent;
			}
			else
			{
				graphics = pe.Graphics;
				DrawEffect(ref graphics, Effect, Width, Height, Farbwahl[0], Farbwahl[8]);
			}
			ForeColor = Farbwahl[8];
			int drawWidth = Width;
			int drawHeight = Height;
			int drawLeft = 0;
			int drawTop = 0;
			checked
			{
				// Content is inset 2 pixels per side inside the 3D frame, so a 100x30 field draws
				// into 96x26 at (2,2).
				if (pr_Mode3D)
				{
					drawLeft = 2;
					drawTop = 2;
					drawWidth -= 4;
					drawHeight -= 4;
				}
				if (AnzeigeAls == 0)
				{
					string text;
					try
					{
						// Text keys use the 1-based language, AktuelleSprache + 1. Any exception
						// in the lookup, such as a missing key, shows FeldInfo instead.
						text = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(get_TextNr(0), GlobalFile.glbProject.AktuelleSprache + 1)]);
					}
					catch (Exception ex)
					{
                        ProjectData.SetProjectError(ex);
                        text = FeldInfo;
                        ProjectData.ClearProjectError();
					}
					graphics = pe.Graphics;
					int language = GlobalFile.glbProject.AktuelleSprache;
					// Fonts are indexed by the 0-based AktuelleSprache.
					Font font = pr_Sprache[language];
                    DrawStringWordWrapped(ref graphics, text, drawLeft, drawTop, drawWidth, drawHeight, pr_Farbwahl[8], ref font, pr_Ausrichtung, pr_Winkel);
					// The font is passed by reference and stored back, because
					// DrawStringWordWrapped can replace it.
					pr_Sprache[language] = font;
				}
				else if (pr_SymbolNR[0] >= 0 && drawWidth > 0 && drawHeight > 0)
				{
					// Drawn only when there is a symbol and a positive area, so a 3D field 4
					// pixels wide or less shows none. The image is stretched to the inner
					// rectangle.
					Image symbolFromCache = GlobalFile.GetSymbolFromCache(get_SymbolName(0), Winkel, true);
					GlobalFile.DrawImage(pe.Graphics, symbolFromCache, drawLeft, drawTop, drawWidth, drawHeight, false);
					symbolFromCache = null;
				}
				if (pr_Mode3D)
				{
					// Square corners, or a rounding value that RoundingInvalid rejects, get the
					// two-pixel line bevel; other corner values go to DrawBorder_3D.
					if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
					{
						Pen pen;
						Pen pen2;
						Pen pen3;
						Pen pen4;
						// An input field swaps the light and dark pens, which inverts the bevel.
						if (pr_Eingabefeld)
						{
							pen = new Pen(GlobalFile.BorderColorLight, 1f);
							pen2 = new Pen(GlobalFile.BorderColorDark, 1f);
							pen3 = new Pen(GlobalFile.BorderColorLightLight, 1f);
							pen4 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
						}
						else
						{
							pen = new Pen(GlobalFile.BorderColorDark, 1f);
							pen2 = new Pen(GlobalFile.BorderColorLight, 1f);
							pen3 = new Pen(GlobalFile.BorderColorDarkDark, 1f);
							pen4 = new Pen(GlobalFile.BorderColorLightLight, 1f);
						}
						// The top and left edges use pen and pen3, the bottom and right edges pen2
						// and pen4. Each pen is disposed after drawing.
						pe.Graphics.DrawLine(pen, 0, 0, 0, Height);
						pe.Graphics.DrawLine(pen3, 1, 0, 1, Height - 1);
						pe.Graphics.DrawLine(pen, 0, 0, Width, 0);
						pe.Graphics.DrawLine(pen3, 1, 1, Width, 1);
						pe.Graphics.DrawLine(pen2, Width - 2, 1, Width - 2, Height);
						pe.Graphics.DrawLine(pen4, Width - 1, 0, Width - 1, Height);
						pe.Graphics.DrawLine(pen2, 1, Height - 2, Width - 2, Height - 2);
						pe.Graphics.DrawLine(pen4, 0, Height - 1, Width, Height - 1);
						pen.Dispose();
						pen2.Dispose();
						pen3.Dispose();
						pen4.Dispose();
						pen = null;
						pen2 = null;
						pen3 = null;
						pen4 = null;
					}
					else
					{
						// Rounded frames use thicker pens, and an input field passes them to
						// DrawBorder_3D in reverse order.
						Pen pen5 = new Pen(GlobalFile.BorderColorDark, 3f);
						Pen pen6 = new Pen(GlobalFile.BorderColorLight, 3f);
						Pen pen7 = new Pen(GlobalFile.BorderColorDarkDark, 2f);
						Pen pen8 = new Pen(GlobalFile.BorderColorLightLight, 2f);
						if (pr_Eingabefeld)
						{
							DrawBorder_3D(pe.Graphics, RoundCorners, pen8, pen7, pen6, pen5, Width, Height);
						}
						else
						{
							DrawBorder_3D(pe.Graphics, RoundCorners, pen5, pen6, pen7, pen8, Width, Height);
						}
						pen5.Dispose();
						pen6.Dispose();
						pen7.Dispose();
						pen8.Dispose();
						pen5 = null;
						pen6 = null;
						pen7 = null;
						pen8 = null;
					}
				}
				// Called last, so handlers of the Paint event draw on top of the field.
				base.OnPaint(pe);
			}
		}

		/// <summary>
		/// Localized type name, looked up under *field_type_schalter.
		/// </summary>
		public override string ToString()
		{
			return GlobalFile.Language.GetString("*field_type_schalter");
		}

		/// <summary>
		/// Returns the JavaScript constructor schalter, shared by all switch fields. GetHTML then
		/// creates one instance per field and assigns its settings. Any exception is swallowed and
		/// whatever has been built so far is returned.
		/// </summary>
		public static string GetHTMLDefinition()
		{
			StringBuilder result = null;
			try
			{
				result = new StringBuilder();
				StringBuilder stringBuilder = result;
				stringBuilder.AppendLine("var schalter = function(canvas){");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("   var canv;");
				stringBuilder.AppendLine("   var that = this;");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("   this.pvAdr = null;");
				stringBuilder.AppendLine("   this.minAdr = null;");
				stringBuilder.AppendLine("   this.maxAdr = null;");
				stringBuilder.AppendLine("   this.darstAdr = null;");
				stringBuilder.AppendLine("   this.offset = 0;");
				stringBuilder.AppendLine("   this.factor = 1;");
				stringBuilder.AppendLine("   this.ausrichtung = 0;");
				stringBuilder.AppendLine("   this.anzeigeAls = 0;");
				stringBuilder.AppendLine("   this.winkel = 0;");
				// Flags are kept as the strings 'true' and 'false' and compared as strings, so
				// GetHTML must write them in lowercase.
				stringBuilder.AppendLine("   this.border3D = 'false';");
				stringBuilder.AppendLine("   this.effekt = 'none';");
				stringBuilder.AppendLine("   this.eingabefeld = 'false';");
				stringBuilder.AppendLine("   this.transparent = 'false';");
				stringBuilder.AppendLine("   this.bg_colors = new Array();");
				stringBuilder.AppendLine("   this.fg_colors = new Array();");
				stringBuilder.AppendLine("   this.anzeige = new Array();");
				stringBuilder.AppendLine("   this.blinken = 0;");
				stringBuilder.AppendLine("   this.blinkState = 'false';");
				stringBuilder.AppendLine("   this.font = '16px Arial';");
				stringBuilder.AppendLine("   this.berechtigung = 0;");
				stringBuilder.AppendLine("   this.fieldIndex = 0;");
				stringBuilder.AppendLine("   this.mouseDown = 'false';");
				stringBuilder.AppendLine("   this.img = null;");
				stringBuilder.AppendLine("   this.statusAdr = null;");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("   function constr(){");
				stringBuilder.AppendLine("       canv = canvas;");
				stringBuilder.AppendLine("   };constr();");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("   this.draw = function(){");
				stringBuilder.AppendLine("       var context = canv.getContext('2d');");
				stringBuilder.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				stringBuilder.AppendLine();
				// When the status value has 4 set, draw stops right after clearing and leaves the
				// canvas empty.
				stringBuilder.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				stringBuilder.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
				stringBuilder.AppendLine("       }");
				// State index: the display address first, else the main address, scaled and
				// clamped to 0..7. A value of 2.6 with factor 2 and offset 1 gives parseInt(6.2) =
				// 6; a result of 12 is clamped to 7.
				stringBuilder.AppendLine("       var anzeigeIndex = 0;");
				stringBuilder.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine("       else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("       if (anzeigeIndex < 0)");
				stringBuilder.AppendLine("           anzeigeIndex = 0;");
				stringBuilder.AppendLine("       else if (anzeigeIndex > 7)");
				stringBuilder.AppendLine("           anzeigeIndex = 7;");
				stringBuilder.AppendLine();
				// While blinkState is 'true', background and foreground swap, both in plain fills
				// and in effects.
				stringBuilder.AppendLine("       if (this.transparent == 'false'){");
				stringBuilder.AppendLine("           if (this.effekt == 'none'){");
				stringBuilder.AppendLine("               if (this.blinkState == 'false')");
				stringBuilder.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
				stringBuilder.AppendLine("               else");
				stringBuilder.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
				stringBuilder.AppendLine("           }else{");
				stringBuilder.AppendLine("               if (this.blinkState == 'false')");
				stringBuilder.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
				stringBuilder.AppendLine("               else");
				stringBuilder.AppendLine("                   drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.fg_colors[anzeigeIndex], this.bg_colors[anzeigeIndex]);");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine();
				// Mode 0 draws the state's text centred vertically; any other mode draws the
				// loaded image, inset by 2 pixels when the 3D border is on.
				stringBuilder.AppendLine("       switch (this.anzeigeAls){");
				stringBuilder.AppendLine("           case 0:");
				stringBuilder.AppendLine("               if (this.blinkState == 'false')");
				stringBuilder.AppendLine("                   context.fillStyle = this.fg_colors[anzeigeIndex];");
				stringBuilder.AppendLine("               else");
				stringBuilder.AppendLine("                   context.fillStyle = this.bg_colors[anzeigeIndex];");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("               context.font = this.font;");
				stringBuilder.AppendLine("               context.textBaseline = 'middle';");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("               var w = canv.width;");
				stringBuilder.AppendLine("               var h = canv.height;");
				stringBuilder.AppendLine();
				// Rotations 1 and 3 swap width and height after rotating about the centre, so the
				// text wraps in the rotated box; rotation 2 turns it upside down.
				stringBuilder.AppendLine("               switch (this.winkel){");
				stringBuilder.AppendLine("                       case 1:");
				stringBuilder.AppendLine("                               context.save();");
				stringBuilder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				stringBuilder.AppendLine("                               context.rotate(-0.5 * Math.PI);");
				stringBuilder.AppendLine("                               w = canv.height;");
				stringBuilder.AppendLine("                               h = canv.width;");
				stringBuilder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("                       case 2:");
				stringBuilder.AppendLine("                               context.save();");
				stringBuilder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				stringBuilder.AppendLine("                               context.rotate(-Math.PI);");
				stringBuilder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("                       case 3:");
				stringBuilder.AppendLine("                               context.save();");
				stringBuilder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				stringBuilder.AppendLine("                               context.rotate(0.5 * Math.PI);");
				stringBuilder.AppendLine("                               w = canv.height;");
				stringBuilder.AppendLine("                               h = canv.width;");
				stringBuilder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("               }");
				stringBuilder.AppendLine();
				// Alignment picks the anchor x: w/2 for centre, w-2 for right, 2 for left.
				stringBuilder.AppendLine("               switch (this.ausrichtung){");
				stringBuilder.AppendLine("                       case 1:");
				stringBuilder.AppendLine("                               context.textAlign = 'center';");
				stringBuilder.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("                       case 2:");
				stringBuilder.AppendLine("                               context.textAlign = 'right';");
				stringBuilder.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], w - 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("                       default:");
				stringBuilder.AppendLine("                               context.textAlign = 'left';");
				stringBuilder.AppendLine("                               wordWrap(context, this.anzeige[anzeigeIndex], 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				stringBuilder.AppendLine("                               break;");
				stringBuilder.AppendLine("               }");
				stringBuilder.AppendLine();
				// Undoes the save made by any of the rotation cases.
				stringBuilder.AppendLine("               if (this.winkel > 0)");
				stringBuilder.AppendLine("                       context.restore();");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("               break;");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("           default:");
				stringBuilder.AppendLine("               if (this.img != null){");
				stringBuilder.AppendLine("                   if (this.border3D == 'true')");
				stringBuilder.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
				stringBuilder.AppendLine("                   else");
				stringBuilder.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
				stringBuilder.AppendLine("               }");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("               break;");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine();
				// The bevel gets 'true' only for an input field that is not being pressed, so
				// pressing flips it.
				stringBuilder.AppendLine("       if (this.border3D == 'true')");
				stringBuilder.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
				stringBuilder.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
				stringBuilder.AppendLine("           else");
				stringBuilder.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
				// Status values with 8 or 16 set cover the field with a translucent black layer.
				stringBuilder.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				stringBuilder.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
				stringBuilder.AppendLine("            context.fillStyle ='#00000078';");
				stringBuilder.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
				stringBuilder.AppendLine("          }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Text mode draws at once. Symbol mode loads the state's image and draws when it
				// has loaded; while blinking, state 0 shows image 1 and every other state shows
				// image 0.
				stringBuilder.AppendLine("   this.refresh = function(){");
				stringBuilder.AppendLine("       if (this.anzeigeAls == 0){");
				stringBuilder.AppendLine("           this.draw();");
				stringBuilder.AppendLine("       }else{");
				stringBuilder.AppendLine("           var anzeigeIndex = 0;");
				stringBuilder.AppendLine("           if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("               anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine("           else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("               anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("           if (anzeigeIndex < 0)");
				stringBuilder.AppendLine("               anzeigeIndex = 0;");
				stringBuilder.AppendLine("           else if (anzeigeIndex > 7)");
				stringBuilder.AppendLine("               anzeigeIndex = 7;");
				stringBuilder.AppendLine();
				// The Image object is created once and reused; later refreshes only change src.
				stringBuilder.AppendLine("           if (this.img == null){");
				stringBuilder.AppendLine("               this.img = new Image();");
				stringBuilder.AppendLine("               this.img.onload = function(){");
				stringBuilder.AppendLine("                   that.draw();");
				stringBuilder.AppendLine("               };");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("           if (this.blinkState == 'true'){");
				stringBuilder.AppendLine("               if (anzeigeIndex == 0)");
				stringBuilder.AppendLine("                   anzeigeIndex = 1;");
				stringBuilder.AppendLine("               else");
				stringBuilder.AppendLine("                   anzeigeIndex = 0;");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine();
				// An empty or undefined entry clears the source and draws without waiting for a
				// load.
				stringBuilder.AppendLine("           if (this.anzeige[anzeigeIndex]!=null   && this.anzeige[anzeigeIndex].length>0) {");
				stringBuilder.AppendLine("               this.img.src = this.anzeige[anzeigeIndex];");
				stringBuilder.AppendLine("               this.img.onload = function(){");
				stringBuilder.AppendLine("                   that.draw();");
				stringBuilder.AppendLine("               };");
				stringBuilder.AppendLine("           }else{");
				stringBuilder.AppendLine("               this.img.src = '';");
				stringBuilder.AppendLine("               that.draw();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Needs the global ws. Each address with bits gets the picture offsets and is
				// appended as '$' plus its text, and one REGPV message with the field index
				// registers them all.
				stringBuilder.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
				stringBuilder.AppendLine("       if (ws != null){");
				stringBuilder.AppendLine("           var pvString = '';");
				stringBuilder.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("               this.pvAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				stringBuilder.AppendLine("               pvString += '$' + this.pvAdr.toString();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("               this.minAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				stringBuilder.AppendLine("               pvString += '$' + this.minAdr.toString();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("               this.maxAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				stringBuilder.AppendLine("               pvString += '$' + this.maxAdr.toString();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("           if (this.darstAdr != null && this.darstAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("               this.darstAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				stringBuilder.AppendLine("               pvString += '$' + this.darstAdr.toString();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				stringBuilder.AppendLine("               pvString += '$' + this.statusAdr.toString();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("           if (pvString != null && pvString.length > 0){");
				stringBuilder.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Expects 'address=value'. Every address whose text matches takes the parsed
				// number, so one update can set several addresses.
				stringBuilder.AppendLine("   this.UpdatePV = function(pvString){");
				stringBuilder.AppendLine("       if (pvString != null && pvString.length > 0){");
				stringBuilder.AppendLine("           var split = pvString.split('=');");
				stringBuilder.AppendLine("           if (split != null && split.length == 2){");
				stringBuilder.AppendLine("               if ((this.pvAdr != null) && (split[0] == this.pvAdr.toString()))");
				stringBuilder.AppendLine("                   this.pvAdr.wert = parseFloat(split[1]);");
				stringBuilder.AppendLine("               if ((this.minAdr != null) && (split[0] == this.minAdr.toString()))");
				stringBuilder.AppendLine("                   this.minAdr.wert = parseFloat(split[1]);");
				stringBuilder.AppendLine("               if ((this.maxAdr != null) && (split[0] == this.maxAdr.toString()))");
				stringBuilder.AppendLine("                   this.maxAdr.wert = parseFloat(split[1]);");
				stringBuilder.AppendLine("               if ((this.darstAdr != null) && (split[0] == this.darstAdr.toString()))");
				stringBuilder.AppendLine("                   this.darstAdr.wert = parseFloat(split[1]);");
				stringBuilder.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
				stringBuilder.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Reverses the display scaling before writing to the main address: an input of 10
				// with offset 2 and factor 4 sends (10 - 2) / 4 = 2, and with factor 1 only the
				// offset is removed.
				stringBuilder.AppendLine("   this.setPV = function(val){");
				stringBuilder.AppendLine("       var wert;");
				stringBuilder.AppendLine("       var anzeige = 'FPmitVZ';");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("       wert = val;");
				stringBuilder.AppendLine("       wert -= this.offset;");
				stringBuilder.AppendLine("       if (this.faktor != 0 && this.factor != 1)");
				stringBuilder.AppendLine("           wert /= this.factor;");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("       if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				stringBuilder.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Bit n of blinken marks state n as blinking. A blinking state toggles blinkState
				// and refreshes; a state that does not blink resets blinkState to 'false' once and
				// refreshes.
				stringBuilder.AppendLine("   this.blink = function(){");
				stringBuilder.AppendLine("       var anzeigeIndex = 0;");
				stringBuilder.AppendLine("       if ((this.darstAdr != null) && (this.darstAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("           anzeigeIndex = parseInt(this.darstAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine("       else if ((this.pvAdr != null) && (this.pvAdr.bitanzahl > 0))");
				stringBuilder.AppendLine("           anzeigeIndex = parseInt(this.pvAdr.wert * this.factor + this.offset, 10);");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("       if (anzeigeIndex < 0)");
				stringBuilder.AppendLine("           anzeigeIndex = 0;");
				stringBuilder.AppendLine("       else if (anzeigeIndex > 7)");
				stringBuilder.AppendLine("           anzeigeIndex = 7;");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("       if ((this.blinken & Math.pow(2,anzeigeIndex)) > 0){");
				stringBuilder.AppendLine("           if (this.blinkState == 'true')");
				stringBuilder.AppendLine("               this.blinkState = 'false';");
				stringBuilder.AppendLine("           else");
				stringBuilder.AppendLine("               this.blinkState = 'true';");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("           this.refresh();");
				stringBuilder.AppendLine("       }else{");
				stringBuilder.AppendLine("           if (this.blinkState == 'true'){");
				stringBuilder.AppendLine("               this.blinkState = 'false';");
				stringBuilder.AppendLine("               this.refresh();");
				stringBuilder.AppendLine("           }");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// A 1-bit address toggles its bit: value 5 with offset 1 sends 5 ^ 2 = 7. A wider
				// address opens ShowSwitchInput instead.
				stringBuilder.AppendLine("   this.AccessGranted = function(){");
				stringBuilder.AppendLine("       if (that.pvAdr.bitanzahl == 1){");
				stringBuilder.AppendLine("           var newVal = that.pvAdr.wert ^ (1 << that.pvAdr.offset);");
				stringBuilder.AppendLine("           if (ws != null)");
				stringBuilder.AppendLine("               ws.send(Ex('SETPV$' + that.pvAdr.toString() + '/ToggleBit=' + newVal, yy));");
				stringBuilder.AppendLine("       }else{");
				stringBuilder.AppendLine("           ShowSwitchInput(that);");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				// Status values with 1 or 16 set ignore all mouse and touch input.
				stringBuilder.AppendLine("   function mouseEvent(e, type){");
				stringBuilder.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
				stringBuilder.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("       switch(type){");
				stringBuilder.AppendLine("           case 'down':");
				stringBuilder.AppendLine("               e.preventDefault();");
				stringBuilder.AppendLine("               that.mouseDown = 'true';");
				stringBuilder.AppendLine("               if ( that.border3D ) that.draw();");
				stringBuilder.AppendLine("               break;");
				// Only an up that follows a down on this canvas acts. Level 0 acts at once; any
				// other level sends CHECKAUTHORIZATION with the level and the field index instead.
				stringBuilder.AppendLine("           case 'up':");
				stringBuilder.AppendLine("               if (that.mouseDown == 'true'){");
				stringBuilder.AppendLine("                   that.mouseDown = 'false';");
				stringBuilder.AppendLine("                   if ( that.border3D ) that.draw();");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("                   if (that.pvAdr != null && that.pvAdr.bitanzahl > 0){");
				stringBuilder.AppendLine("                       if (that.berechtigung == 0)");
				stringBuilder.AppendLine("                           that.AccessGranted();");
				stringBuilder.AppendLine("                       else");
				stringBuilder.AppendLine("                           ws.send(Ex('CHECKAUTHORIZATION$' + that.berechtigung + '$' + that.fieldIndex, yy));");
				stringBuilder.AppendLine("                   }");
				stringBuilder.AppendLine("               }");
				stringBuilder.AppendLine("               break;");
				// Leaving the canvas cancels the press without acting.
				stringBuilder.AppendLine("           case 'out':");
				stringBuilder.AppendLine("               if (that.mouseDown == 'true'){");
				stringBuilder.AppendLine("                   that.mouseDown = 'false';");
				stringBuilder.AppendLine("                   if (that.border3D == 'true') that.draw();");
				stringBuilder.AppendLine("               }");
				stringBuilder.AppendLine("               break;");
				stringBuilder.AppendLine("       }");
				stringBuilder.AppendLine("   }");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
				stringBuilder.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
				stringBuilder.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
				stringBuilder.AppendLine();
				stringBuilder.AppendLine("};");
				stringBuilder.AppendLine();
				// Touch start and touch end reuse the mouse handlers; touch gets no out handler.
				stringBuilder.AppendLine("schalter.prototype.addMouseEventHandler = function(canv){");
				stringBuilder.AppendLine("   canv.onmousedown = this.mousedown;");
				stringBuilder.AppendLine("   canv.onmouseup = this.mouseup;");
				stringBuilder.AppendLine("   canv.onmouseout = this.mouseout;");
				stringBuilder.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
				stringBuilder.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
				stringBuilder.AppendLine("}");
				stringBuilder = null;
			}
			catch (Exception ex)
			{
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
			}
			return result.ToString();
		}

		/// <summary>
		/// Emits a div and a script that create a schalter instance in fieldList[fieldIndex],
		/// assign this field's settings, addresses and eight state entries, and call refresh. Any
		/// exception returns an empty string for the whole field.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
		{
			StringBuilder stringBuilder = null;
			string fontText = null;
			string rotationSuffix = null;
			Font font;
			checked
			{
				try
				{
					stringBuilder = new StringBuilder();
					fontText = string.Empty;
					// The web language is 1-based, and clamping keeps the font index in range:
					// language 3 with 2 fonts gives index 1, and language 0 gives 0.
					font = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
					if (font.Bold)
					{
						fontText += "Bold ";
					}
					if (font.Italic)
					{
						fontText += "Italic ";
					}
					// Builds a canvas font such as 'Bold 12pt Arial', with the size rounded to
					// whole points.
					fontText = fontText + (int)Math.Round((double)font.Size) + "pt ";
					fontText += font.Name;
					font = null;
					// Rotations 1, 2 and 3 append _90, _180 and _270 to the symbol file names; any
					// other value uses the plain file.
					switch (pr_Winkel - 1)
					{
					case 0:
						rotationSuffix = "_90";
						break;
					case 1:
						rotationSuffix = "_180";
						break;
					case 2:
						rotationSuffix = "_270";
						break;
					default:
						rotationSuffix = string.Empty;
						break;
					}
					StringBuilder stringBuilder2 = stringBuilder;
					// The position includes the caller's x and y offsets; the canvas takes the
					// field's own size.
					stringBuilder2.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, Eingabefeld));
					stringBuilder2.AppendLine("<script>");
					stringBuilder2.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
					stringBuilder2.AppendLine("           var canvas = document.createElement('canvas');");
					stringBuilder2.AppendLine("           canvas.width = " + Width + ";");
					stringBuilder2.AppendLine("           canvas.height = " + Height + ";");
					stringBuilder2.AppendLine("           div.appendChild(canvas);");
					stringBuilder2.AppendLine();
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "] = new schalter(canvas);");
					// Booleans are written as the lowercase strings that the script compares
					// against.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].eingabefeld = '" + pr_Eingabefeld.ToString().ToLower() + "';");
					// Effect is written in lowercase; the script fills plainly only for 'none' and
					// calls drawEffect for anything else.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + Effect.ToString().ToLower() + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].ausrichtung = " + Conversions.ToString(pr_Ausrichtung) + ";");
					// Factor 0 is written as 1, and a decimal comma from the current culture
					// becomes a point, so 1,5 is written as 1.5.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].factor = " + ((pr_Faktor != 0f) ? pr_Faktor.ToString().Replace(",", ".") : "1") + ";");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].offset = " + pr_Offset.ToString() + ";");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + pr_Winkel.ToString() + ";");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].font = '" + fontText + "';");
					// Colours 0 to 7 fill bg_colors and colours 8 to 15 fill fg_colors, one of
					// each per state.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[0]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[1]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[2] = '" + ColorTranslator.ToHtml(pr_Farbwahl[2]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[3] = '" + ColorTranslator.ToHtml(pr_Farbwahl[3]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[4] = '" + ColorTranslator.ToHtml(pr_Farbwahl[4]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[5] = '" + ColorTranslator.ToHtml(pr_Farbwahl[5]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[6] = '" + ColorTranslator.ToHtml(pr_Farbwahl[6]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].bg_colors[7] = '" + ColorTranslator.ToHtml(pr_Farbwahl[7]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[0] = '" + ColorTranslator.ToHtml(pr_Farbwahl[8]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[1] = '" + ColorTranslator.ToHtml(pr_Farbwahl[9]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[2] = '" + ColorTranslator.ToHtml(pr_Farbwahl[10]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[3] = '" + ColorTranslator.ToHtml(pr_Farbwahl[11]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[4] = '" + ColorTranslator.ToHtml(pr_Farbwahl[12]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[5] = '" + ColorTranslator.ToHtml(pr_Farbwahl[13]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[6] = '" + ColorTranslator.ToHtml(pr_Farbwahl[14]) + "';");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fg_colors[7] = '" + ColorTranslator.ToHtml(pr_Farbwahl[15]) + "';");
					// Written as stored, so a legacy 128 works: the script's switch treats every
					// value except 0 as symbol mode.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].anzeigeAls = " + pr_AnzeigeAls.ToString() + ";");
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].blinken = " + Conversions.ToString(pr_Blinken) + ";");
					// Lets the authorization request name this field.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + Conversions.ToString(fieldIndex) + ";");
					// Without password management no berechtigung is written, and the script's
					// default of 0 lets every click act.
					if (GlobalFile.glbProject.PasswortVerwaltung != 0)
					{
						stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].berechtigung = " + pr_Passwort.ToString() + ";");
					}
					// Only fields with a blink mask are added to blinkFieldList.
					if (pr_Blinken != 0)
					{
						stringBuilder2.AppendLine("           blinkFieldList[blinkFieldCount] = " + Conversions.ToString(fieldIndex) + ";");
						stringBuilder2.AppendLine("           blinkFieldCount += 1;");
					}
					// Each address is written only when it has bits. When picture offset is on,
					// the offsets go into ToWebRemoteString; the two use-flags follow in both
					// cases. The min, max, display and status addresses repeat this pattern.
					if (Adresse != null && Adresse.BitAnzahl > 0)
					{
						if (Adresse.BildOffset_Verwenden)
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].pvAdr = new PVAdr(",
						Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
						");"
					}));
						}
						else
						{
							stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
						}
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].pvAdr.usePictureOffset = '",
					Adresse.BildOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].pvAdr.usePictureArrayOffset = '",
					Adresse.ArrayIndexOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
					}
					if (MinWertAdresse != null && MinWertAdresse.BitAnzahl > 0)
					{
						if (MinWertAdresse.BildOffset_Verwenden)
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].minAdr = new PVAdr(",
						MinWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
						");"
					}));
						}
						else
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].minAdr = new PVAdr(",
						MinWertAdresse.ToWebRemoteString(),
						");"
					}));
						}
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].minAdr.usePictureOffset = '",
					MinWertAdresse.BildOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].minAdr.usePictureArrayOffset = '",
					MinWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
					}
					if (MaxWertAdresse != null && MaxWertAdresse.BitAnzahl > 0)
					{
						if (MaxWertAdresse.BildOffset_Verwenden)
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].maxAdr = new PVAdr(",
						MaxWertAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
						");"
					}));
						}
						else
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].maxAdr = new PVAdr(",
						MaxWertAdresse.ToWebRemoteString(),
						");"
					}));
						}
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].maxAdr.usePictureOffset = '",
					MaxWertAdresse.BildOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].maxAdr.usePictureArrayOffset = '",
					MaxWertAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
					}
					if (DarstellungAdresse != null && DarstellungAdresse.BitAnzahl > 0)
					{
						if (DarstellungAdresse.BildOffset_Verwenden)
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].darstAdr = new PVAdr(",
						DarstellungAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
						");"
					}));
						}
						else
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].darstAdr = new PVAdr(",
						DarstellungAdresse.ToWebRemoteString(),
						");"
					}));
						}
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].darstAdr.usePictureOffset = '",
					DarstellungAdresse.BildOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].darstAdr.usePictureArrayOffset = '",
					DarstellungAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
					}
					// The status address feeds statusAdr, whose bit values the script tests in
					// draw and mouseEvent.
					if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
					{
						if (StatusAdresse.BildOffset_Verwenden)
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].statusAdr = new PVAdr(",
						StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex),
						");"
					}));
						}
						else
						{
							stringBuilder2.AppendLine(string.Concat(new string[]
					{
						"           fieldList[",
						Conversions.ToString(fieldIndex),
						"].statusAdr = new PVAdr(",
						StatusAdresse.ToWebRemoteString(),
						");"
					}));
						}
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].statusAdr.usePictureOffset = '",
					StatusAdresse.BildOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
						stringBuilder2.AppendLine(string.Concat(new string[]
				{
					"           fieldList[",
					Conversions.ToString(fieldIndex),
					"].statusAdr.usePictureArrayOffset = '",
					StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower(),
					"';"
				}));
					}
					// Text mode writes all eight texts in the web language, escaped for a
					// single-quoted JavaScript literal. A failed lookup ends in the catch, and the
					// field's result is then empty.
					if (pr_AnzeigeAls == 0)
					{
						int i = 0;
						do
						{
							stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].anzeige[" + i + "] = '" + System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(pr_TextNR[i], GlobalFile.glbProject.webRemoteSettings.language)])) + "';");
							i++;
						}
						while (i <= 7);
					}
					else
					{
						int j = 0;
						do
						{
							// Negative symbol numbers are skipped, which leaves that entry
							// undefined, so refresh clears the image. Symbol 1203 at rotation 1
							// becomes Symbols/12/03_90.png.
							if (pr_SymbolNR[j] >= 0)
							{
								stringBuilder2.AppendLine(string.Concat(new string[]
						{
							"           fieldList[",
							Conversions.ToString(fieldIndex),
							"].anzeige[",
							j.ToString(),
							"] = 'Symbols/",
							Strings.Format(pr_SymbolNR[j] / 100, "00"),
							"/",
							Strings.Format(pr_SymbolNR[j] % 100, "00"),
							rotationSuffix,
							".png';"
						}));
							}
							j++;
						}
						while (j <= 7);
					}
					// Mouse and touch handlers are attached only when web input is allowed and the
					// field is an input field; otherwise the switch only displays.
					if (GlobalFile.glbProject.webRemoteSettings.allowInput && pr_Eingabefeld)
					{
						stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].addMouseEventHandler(canvas);");
					}
					// Draws the first time; in symbol mode this starts the image load.
					stringBuilder2.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
					stringBuilder2.AppendLine("</script>");
					stringBuilder2 = null;
				}
				catch (Exception ex)
				{
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                    return string.Empty;
				}
				finally
				{
					fontText = null;
					rotationSuffix = null;
				}
				// Non-null here in practice, because the catch has already returned.
				if (stringBuilder != null)
				{
					return stringBuilder.ToString();
				}
				return string.Empty;
			}
		}

		/// <summary>
		/// Copies the look from a template switch; a null template or another field type does
		/// nothing. For a new field (existingField false) it also copies size, input flag,
		/// rotation, mode, texts and symbols, which an existing field keeps. Any exception is
		/// swallowed, which can leave a partial copy.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			checked
			{
				try
				{
					if (tmp != null && tmp is Feld_Schalter)
					{
						Feld_Schalter feld_Schalter = (Feld_Schalter)tmp;
						if (!existingField)
						{
							Width = feld_Schalter.Width;
							Height = feld_Schalter.Height;
							pr_Eingabefeld = feld_Schalter.Eingabefeld;
							pr_Winkel = feld_Schalter.Winkel;
							pr_AnzeigeAls = feld_Schalter.AnzeigeAls;
							int lastSymbol = pr_SymbolNR.Length - 1;
							for (int i = 0; i <= lastSymbol; i++)
							{
								pr_SymbolNR[i] = feld_Schalter[i];
								pr_TextNR[i] = feld_Schalter.get_TextNr(i);
								// Reads the number just copied through the indexer and rebuilds
								// the cache key from it.
								int group = this[i] / 100;
								int number = this[i] % 100;
								pr_SymbolName[i] = GlobalFile.SymbolPath + Strings.Right("00" + group.ToString(), 2) + "\\" + Strings.Right("00" + number.ToString(), 2);
							}
						}
						pr_Mode3D = feld_Schalter.Mode3D;
						pr_Ausrichtung = feld_Schalter.Ausrichtung;
						pr_transparent = feld_Schalter.Transparent;
						RoundCorners = feld_Schalter.RoundCorners;
						Effect = feld_Schalter.Effect;
						// The template must have 16 colours. The list itself is rebuilt, not
						// shared with the template.
						pr_Farbwahl = new List<Color>();
						int j = 0;
						do
						{
							pr_Farbwahl.Add(feld_Schalter.Farbwahl[j]);
							j++;
						}
						while (j <= 15);
						BackColor = Farbwahl[0];
						// Template fonts replace the current list.
						pr_Sprache = new List<Font>();
						// Font objects are shared with the template, not cloned.
						int lastFont = feld_Schalter.Sprache.Count - 1;
						for (int k = 0; k <= lastFont; k++)
						{
							pr_Sprache.Add(feld_Schalter.Sprache[k]);
						}
						// Each language past the template's count gets a font built from its
						// RemoteZusatz entry, or 10 pt sans serif when that entry is empty. With 3
						// template fonts and 5 languages, entries for languages 3 and 4 are added.
						if (GlobalFile.glbProject.LanguageCount > feld_Schalter.Sprache.Count)
						{
							int lastLanguage = GlobalFile.glbProject.LanguageCount - 1;
							for (int language = feld_Schalter.Sprache.Count; language <= lastLanguage; language++)
							{
								if (GlobalFile.glbProject.RemoteZusatz[language] != null && Operators.CompareString(GlobalFile.glbProject.RemoteZusatz[language], string.Empty, false) != 0)
								{
									pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[language]));
								}
								else
								{
									pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
								}
							}
						}
						// Auto-size is copied without calling CheckSize.
						pr_Autosize = feld_Schalter.Auto_Size;
					}
				}
				catch (Exception ex)
				{
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
				}
			}
		}
	}
}
