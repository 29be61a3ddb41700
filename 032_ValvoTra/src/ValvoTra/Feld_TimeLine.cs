/*
 * Models a day timeline field: a bar spanning 1440 minutes, split into colored switch-point
 * segments. It is tied to a main, a minimum and a maximum process-variable address, which are
 * edited through the custom property grid. Construction either applies a template from the global
 * field defaults through setViewSettings or converts a legacy cOldFeldDaten record, and most
 * setters mark the project as changed. OnPaint draws an editor preview from fixed sample switch
 * points, and FillEffectRectangle adds the gradient effects. For the web remote, GetHTMLDefinition
 * emits the shared JavaScript constructor chartfeld and GetHTML emits per-field script that
 * instantiates it, so the definition has to be on the page first.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
using ValvoTra.My.Resources;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	/// <summary>
	/// Besides its own fields, the class uses pr_Sprache, pr_Autosize, StatusAdresse, Effect,
	/// RoundCorners and the bool indexer base[...] from its base class Feld. pr_Sprache holds one
	/// font per project language and backs both the Sprache and Schrift properties.
	/// </summary>
	public class Feld_TimeLine : Feld
	{
		/// <summary>
		/// Main process-variable address; GetHTML emits it as pvAdr when its BitAnzahl is positive.
		/// The default constructor and the first step of the import constructor write this field
		/// directly, bypassing the checks in the Adresse setter.
		/// </summary>
		private PVADR pr_Adresse;
		/// <summary>
		/// Lower and upper limit addresses. Outside the import constructor's initial zero addresses
		/// they are only set through setters that accept values passing isValid for a secondary
		/// address (AdressTyp.Nebenadresse).
		/// </summary>
		private PVADR pr_MinWertAdresse;
		private PVADR pr_MaxWertAdresse;
		/// <summary>
		/// Sixteen colors. Indexes 0 to 7 fill timeline segments by their color index, and index 8
		/// serves as foreground, grid and hour-number color. Index 8 plus a segment's color index
		/// colors that segment's legend text. Index 0 is also the plain background when no switch
		/// point is set.
		/// </summary>
		private List<Color> pr_Farbwahl;
		/// <summary>
		/// Eight text numbers, one per segment color index; the symbol legend looks each one up in
		/// FieldTextList under the current language. Accessed through the TextNr indexer.
		/// </summary>
		private int[] pr_TextNR = new int[8];
		private bool pr_Mode3D;
		/// <summary>
		/// Rotation code. OnPaint scales the first segment and sets bar and text positions only
		/// when it is 0. The web script rotates by -90, -180 or 90 degrees for 1, 2 or 3.
		/// </summary>
		private int pr_Winkel;
		/// <summary>
		/// Stored as int and exposed cast to InputMethodTimeLine; the import constructor only
		/// accepts 0 to 3.
		/// </summary>
		private int pr_inputMethod;
		private bool pr_transparent;
		private bool pr_Grid = false;
		private bool pr_Eingabefeld = false;
		private int pr_anzeigeAls;
		private string pr_Funktionstaste = "";
		private float pr_Offset;
		private float pr_Faktor;
		/// <summary>
		/// Clamped to 0..24 by its setter; 24 is also the length of the switch-point arrays in
		/// OnPaint.
		/// </summary>
		private int pr_MaxSchaltPunkte;
		/// <summary>
		/// Legend mode 0 to 4, read by OnPaint: none, hour numbers, start times, symbol texts, or
		/// times with texts below them.
		/// </summary>
		private int pr_Legende;
		private bool pr_ShowActualTime;
		private int pr_TextBezeichnung;
		private int pr_Passwort;
		private Size pr_oldsize;
		/// <summary>
		/// Re-entrancy flag for OnPaint; it is set on entry and cleared both at the normal end and
		/// in the catch block.
		/// </summary>
		private bool inPaint;

		/// <summary>
		/// Hidden from the grid; reads and writes the base class's pr_Autosize without marking the
		/// project as changed.
		/// </summary>
		[Browsable(false)]
		public virtual bool Auto_Size {
			get { return pr_Autosize; }
			set { pr_Autosize = value; }
		}

		#region constructors

		/// <summary>
		/// Sets only the picture number. Addresses and colors keep their default values, so
		/// Farbwahl stays null and OnPaint's color lookups fall into its catch until the list is
		/// assigned.
		/// </summary>
		public Feld_TimeLine(int pic)
		{
			BildNr = pic;
		}

		/// <summary>
		/// Creates a new editor field: empty name, layer 0, the main address written directly, the
		/// limit addresses set through their validating setters, one font per project language,
		/// then the view template.
		/// </summary>
		public Feld_TimeLine()
		{
			FeldName = string.Empty;

			Layer = 0;

			// The main address bypasses the Adresse setter, so no VDF lookup and no change flag
			// happen here. If isValid rejects the zero addresses passed to the limit setters,
			// those fields stay null.
			pr_Adresse = new PVADR(0, 0, 0, 80, 0);
			MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);

			// Schrift returns pr_Sprache itself. loopTo is fixed before the first pass, so each
			// font already in the list is appended once more and the loop terminates; an empty
			// list gets nothing added.
			for (int i = 0, loopTo = Schrift.Count - 1; i <= loopTo; i++)
				pr_Sprache.Add(Schrift[i]);
			// Languages without a font get one built from RemoteZusatz at the same index when that
			// text is non-empty, otherwise a 10-point generic sans-serif font. Example: an empty
			// list with LanguageCount 3 gains fonts for indexes 0, 1 and 2.
			if (GlobalFile.glbProject.LanguageCount > Schrift.Count)
			{
				for (int j = Schrift.Count, loopTo1 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo1; j++)
				{
					if (GlobalFile.glbProject.RemoteZusatz[j] != null && !(GlobalFile.glbProject.RemoteZusatz[j] == string.Empty))
					{
						pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[j]));
					}
					else
					{
						pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
					}
				}
			}

			// Template index 37 is used only when fieldDefaults has at least 38 entries and that
			// entry is non-null. Otherwise setViewSettings(null) applies the built-in 400 x 40
			// defaults. Exceptions are swallowed, leaving whatever state was reached.
			try
			{
				if (GlobalFile.fieldDefaults.Count >= 38)
				{
					if (GlobalFile.fieldDefaults[37] != null)
						setViewSettings(GlobalFile.fieldDefaults[37]);
					else
						setViewSettings(null);
				}
				else
				{
					setViewSettings(null);
				}
			}
			catch (Exception ex)
			{
			}
		}

		/// <summary>
		/// Converts a legacy field record: position, layer, flags, the three addresses with their
		/// array indexes, scaling, colors, fonts and text numbers.
		/// </summary>
		public Feld_TimeLine(cOldFeldDaten f)
		{
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd();
			// InfoText is rebuilt from two byte-sized parameters, with parameter 5 as the high
			// byte and parameter 4 as the low byte. For example, 1 and 44 give 256 + 44 = 300.
			InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			isMarkiert = false;
			BildNr = f.BildNr;
			// Layers outside 0..15 fall back to 0.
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

			// -------------------------------------------------

			FieldgroupableBlocked = true;

			// Wichtig

			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			// The Adresse setter may raise the VDF entry's Anzahl or the address's BitAnzahl. The
			// limit setters drop addresses that fail isValid, leaving the zero addresses from
			// above in place, and the ArrayIndex lines then apply to those.
			Adresse = new PVADR((int)f.Adresse1, (int)f.Adresse2, (int)f.Adresse3, f.Adresse4, 0);
			MinWertAdresse = new PVADR((int)f.MinAdr1, (int)f.MinAdr2, (int)f.MinAdr3, f.MinAdr4, 0);
			MaxWertAdresse = new PVADR((int)f.MaxAdr1, (int)f.MaxAdr2, (int)f.MaxAdr3, f.MaxAdr4, 0);
			Adresse.ArrayIndex = f.ArrayItem;
			MinWertAdresse.ArrayIndex = f.MinAdr_ArrayIndex;
			MaxWertAdresse.ArrayIndex = f.MaxAdr_ArrayIndex;
			// Aufruf is converted with VB conversion rules; a non-numeric value throws, the
			// exception is ignored, and TextBezeichnung keeps 0.
			try
			{
				TextBezeichnung = Conversions.ToInteger(f.Aufruf);
			}
			catch (Exception ex)
			{
			}

			Offset = f.Offset;
			// Conversion.Val reads the leading number of the formula text. For example, "2.5x"
			// gives 2.5, and text without a leading number gives 0.
			Faktor = (float)Conversion.Val(f.Formel);
			Mode3D = (f.D3Darst != 0);
			Winkel = f.Winkel;
			Legende = f.Nachkomma;
			// EinFeld feeds two settings: any nonzero value turns on Eingabefeld, and values 0 to
			// 3 also become the InputMethod. Other values leave InputMethod at its default.
			Eingabefeld = (f.EinFeld != 0);
			// The MaxSchaltPunkte setter clamps FüNull to 0..24.
			MaxSchaltPunkte = f.FüNull;
			Passwort = f.PassWort;

			// The hotkey is copied only when present, with trailing blanks removed; otherwise
			// Funktionstaste keeps its empty default.
			if (f.HotKey is object)
			{
				Funktionstaste = f.HotKey.TrimEnd();
			}

			if (f.EinFeld >= 0 & f.EinFeld <= 3)
			{
				InputMethod = (InputMethodTimeLine)f.EinFeld;
			}

			// Sixteen legacy colors are read with red and blue in swapped positions; each is
			// rebuilt with B and R exchanged and alpha forced to 255. Example: a stored 0x0000FF
			// yields FromArgb with B = 255, which becomes red 255, green 0, blue 0.
			pr_Farbwahl = new List<Color>();
			int d = 0;
			do
			{
				Color c = Color.FromArgb(Convert.ToInt32(f[d]));
				pr_Farbwahl.Add(Color.FromArgb(255, Convert.ToInt32(c.B), Convert.ToInt32(c.G), Convert.ToInt32(c.R)));
				d = checked(d + 1);
			}
			while (d <= 15);

			// OnPaint overwrites ForeColor with Farbwahl[8] on every paint.
			BackColor = Farbwahl[0];
			ForeColor = Farbwahl[1];

			// The record supplies three fonts, and languages beyond three get a 10-point generic
			// sans-serif font. Example: LanguageCount 5 gives loopTo 1, which adds two such fonts.
			int i = 0;
			do
			{
				pr_Sprache.Add(f.getFont(i));
				i = checked(i + 1);
			}
			while (i <= 2);

			if (GlobalFile.glbProject.LanguageCount > 3)
			{
				int loopTo = checked(GlobalFile.glbProject.LanguageCount - 4);
				for (i = 0; i <= loopTo; i = checked(i + 1))
					pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
			}

			// Bits 4, 5 and 6 of text parameter 0, tested through IsBit16, switch on the
			// current-time marker, the grid and transparency; cleared bits leave the false
			// defaults. Transparency is written to the field directly, without the change flag.
			if (GlobalFile.IsBit16(f.get_TextPara(0), 4))
			{
				ShowActualTime = true;
			}

			if (GlobalFile.IsBit16(f.get_TextPara(0), 5))
			{
				Grid = true;
			}

			if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
			{
				pr_transparent = true;
			}

			// Copies the eight symbol text numbers, one per segment color index.
			int j = 0;
			do
			{
				pr_TextNR[j] = f.get_TextVote(j);
				j = checked(j + 1);
			}
			while (j <= 7);

			// The array offset goes through the Hauptadresse_ArrayIndex setter and therefore
			// through SetArrayGrenzen. This comes after the ArrayItem index was set on the address
			// above.
			BildOffsetVerwenden = Convert.ToInt16(f.Bild_Offset_verwenden);
			Hauptadresse_ArrayIndex = f.Offset_Array;
		}
		#endregion

		#region Properties adresse

		[CustomPropertyGrid.customCategory("*AdressInfo")]
		[CustomPropertyGrid.DisplayName("*Adresse")]
		[CustomPropertyGrid.PropertyOrder(1)]
		[CustomPropertyGrid.customDescription("*Adresse_desc")]
		public PVADR Adresse
		{
			get { return pr_Adresse; }
			// Looks up the chosen variable in the project's VDF table by group and number and
			// adjusts the table entry or the address according to its VariablenTyp. It then keeps
			// the previous ArrayIndex, stores the address and marks the project as changed.
			set
			{
				switch (GlobalFile.glbProject.VDF[(int)value.GR, (int)value.PV].VariablenTyp)
				{
					case 8:
						{
							// Type 8 with a non-zero address: while the control is visible and the
							// array holds fewer than 1939 elements, the user is warned and the
							// table entry's Anzahl is raised to 1939. While the control is not
							// visible, the entry is left unchanged.
							if (value.GR != 0 | value.PV != 0)
							{
								if (GlobalFile.glbProject.VDF[(int)value.GR, (int)value.PV].Anzahl < 1939 & this.Visible)
								{
									Interaction.MsgBox(GlobalFile.Language.GetString("*meldung_Array_zu_Klein"), MsgBoxStyle.Exclamation); // "Die Anzahl der Text-Länge wird auf 30 gesetzt da die Anzahl des Arrays zu klein für diesen Separator ist."
									GlobalFile.glbProject.VDF[(int)value.GR, (int)value.PV].Anzahl = 1939; // 30 * 64 + 19
								}
							}

							break;
						}

					case 0:
						{
							// Type 0: a BitAnzahl below 768 on the incoming address is raised to
							// 768, so 16 becomes 768; larger values are kept.
							if (value.BitAnzahl < 768)
							{
								value.BitAnzahl = 768; // nur die Hälfte gefüllt
							}

							break;
						}
				}

				// Choosing a different variable keeps the array index already in use. A new
				// address arriving with index 5 while the old one had 2 ends up with 2.
				if (pr_Adresse != null)
				{
					value.ArrayIndex = pr_Adresse.ArrayIndex;
				}

				pr_Adresse = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.PropertyOrder(2)]
		[TypeConverter(typeof(PVNameConverter))]
		[CustomPropertyGrid.DisplayName("*GlbName")]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[CustomPropertyGrid.customCategory("*AdressInfo")]
		[CustomPropertyGrid.customDescription("*AdressInfo_desc")]
		public string AdressInfo
		{
			// Read-only text for the grid row, taken from getInfo of the main address, or empty
			// when there is none; AdressInfoEditor and PVNameConverter handle editing and display.
			get
			{
				if (pr_Adresse is object)
				{
					return pr_Adresse.getInfo;
				}

				return string.Empty;
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
		[CustomPropertyGrid.PropertyOrder(3)]
		[CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
		[CustomPropertyGrid.customCategory("*AdressInfo")]
		public bool Hauptadresse_Bild_Offset_verwenden
		{
			// The flag lives in slot 0 of the base class's bool indexer and is mirrored onto the
			// main address; the minimum and maximum counterparts use slots 1 and 2.
			get { return base[0]; }
			set
			{
				base[0] = value;
				GlobalFile.SetChangeFlag(true);
				pr_Adresse.BildOffset_Verwenden = value;
			}
		}

		[TypeConverter(typeof(Zeitschaltuhr_Offset_Converter))]
		[CustomPropertyGrid.PropertyOrder(4)]
		[CustomPropertyGrid.customDescription("*ArrayItem_desc")]
		[CustomPropertyGrid.customCategory("*AdressInfo")]
		[CustomPropertyGrid.DisplayName("*ArrayItem")]
		public int Hauptadresse_ArrayIndex
		{
			// Returns 0 when no address is set. The setter passes both the address field and the
			// value by reference to SetArrayGrenzen, so that method may change either one.
			get
			{
				if (pr_Adresse is object)
				{
					return pr_Adresse.ArrayIndex;
				}

				return 0;
			}

			set
			{
				SetArrayGrenzen(ref pr_Adresse, ref value);
			}
		}

		[CustomPropertyGrid.PropertyOrder(5)]
		[CustomPropertyGrid.customCategory("*AdressInfo")]
		[CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_Adresse is object)
				{
					return pr_Adresse.ArrayIndexOffset_Verwenden;
				}

				return default;
			}

			// Without an address the value is dropped and the project is not marked as changed.
			set
			{
				if (pr_Adresse is object)
				{
					pr_Adresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		#endregion

		#region properties minimum

		[CustomPropertyGrid.DisplayName("*Adresse")]
		[CustomPropertyGrid.PropertyOrder(3)]
		[CustomPropertyGrid.customDescription("*MinAdresse_desc")]
		[CustomPropertyGrid.customCategory("*AdressInfoMin")]
		public PVADR MinWertAdresse
		{
			get { return pr_MinWertAdresse; }
			// Accepts the address only when isValid passes for a secondary-address restriction
			// built from this field; rejected values are dropped without notice. An accepted
			// address takes over the previous ArrayIndex, as in the Adresse setter.
			set
			{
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

		[CustomPropertyGrid.PropertyOrder(4)]
		[TypeConverter(typeof(PVNameConverter))]
		[CustomPropertyGrid.DisplayName("*GlbName")]
		[CustomPropertyGrid.customCategory("*AdressInfoMin")]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[CustomPropertyGrid.customDescription("*AdressInfoMin_desc")]
		public string AdressInfoMin
		{
			// Same as AdressInfo, for the minimum address.
			get
			{
				if (pr_MinWertAdresse is object)
				{
					return pr_MinWertAdresse.getInfo;
				}

				return string.Empty;
			}
		}

		[CustomPropertyGrid.customCategory("*AdressInfoMin")]
		[CustomPropertyGrid.PropertyOrder(5)]
		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
		[CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
		public bool MinWertAdresse_Bild_Offset_verwenden
		{
			// Slot 1 of the base indexer, mirrored onto the minimum address.
			get { return base[1]; }
			set
			{
				base[1] = value;
				GlobalFile.SetChangeFlag(true);
				pr_MinWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[CustomPropertyGrid.customCategory("*AdressInfoMin")]
		[CustomPropertyGrid.PropertyOrder(6)]
		[CustomPropertyGrid.customDescription("*ArrayItem_desc")]
		[CustomPropertyGrid.DisplayName("*ArrayItem")]
		public int MinWertAdresse_ArrayIndex
		{
			// Returns 0 without a minimum address; the setter delegates to SetArrayGrenzen as for
			// the main address.
			get
			{
				if (pr_MinWertAdresse is object)
				{
					return pr_MinWertAdresse.ArrayIndex;
				}

				return 0;
			}

			set
			{
				SetArrayGrenzen(ref pr_MinWertAdresse, ref value);
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
		[CustomPropertyGrid.customCategory("*AdressInfoMin")]
		[CustomPropertyGrid.PropertyOrder(7)]
		public bool MinWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_MinWertAdresse is object)
				{
					return pr_MinWertAdresse.ArrayIndexOffset_Verwenden;
				}

				return default;
			}

			// Ignored, with no change flag, while the minimum address is null.
			set
			{
				if (pr_MinWertAdresse is object)
				{
					pr_MinWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		#endregion

		#region Properites maximum

		[CustomPropertyGrid.DisplayName("*Adresse")]
		[CustomPropertyGrid.customDescription("*MaxAdresse_desc")]
		[CustomPropertyGrid.customCategory("*AdressInfoMax")]
		[CustomPropertyGrid.PropertyOrder(5)]
		public PVADR MaxWertAdresse
		{
			get { return pr_MaxWertAdresse; }
			// Same validation and index carry-over as MinWertAdresse, applied to the upper limit.
			set
			{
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

		[CustomPropertyGrid.DisplayName("*GlbName")]
		[CustomPropertyGrid.PropertyOrder(6)]
		[Editor(typeof(AdressInfoEditor), typeof(UITypeEditor))]
		[CustomPropertyGrid.customDescription("*AdressInfoMax_desc")]
		[CustomPropertyGrid.customCategory("*AdressInfoMax")]
		[TypeConverter(typeof(PVNameConverter))]
		public string AdressInfoMax
		{
			get
			{
				if (pr_MaxWertAdresse is object)
				{
					return pr_MaxWertAdresse.getInfo;
				}

				return string.Empty;
			}
		}

		[CustomPropertyGrid.PropertyOrder(7)]
		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden")]
		[CustomPropertyGrid.customCategory("*AdressInfoMax")]
		[CustomPropertyGrid.customDescription("*Bild_Offset_verwenden_desc")]
		public bool MaxWertAdresse_Bild_Offset_verwenden
		{
			// Slot 2 of the base indexer, mirrored onto the maximum address.
			get { return base[2]; }
			set
			{
				base[2] = value;
				GlobalFile.SetChangeFlag(true);
				pr_MaxWertAdresse.BildOffset_Verwenden = value;
			}
		}

		[CustomPropertyGrid.DisplayName("*ArrayItem")]
		[CustomPropertyGrid.customDescription("*ArrayItem_desc")]
		[CustomPropertyGrid.PropertyOrder(8)]
		[CustomPropertyGrid.customCategory("*AdressInfoMax")]
		public int MaxWertAdresse_ArrayIndex
		{
			// Returns 0 without a maximum address; writes go through SetArrayGrenzen.
			get
			{
				if (pr_MaxWertAdresse is object)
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

		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden")]
		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.customDescription("*Array_Offset_verwenden_desc")]
		[CustomPropertyGrid.PropertyOrder(9)]
		[CustomPropertyGrid.customCategory("*AdressInfoMax")]
		public bool MaxWertAdresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				if (pr_MaxWertAdresse is object)
				{
					return pr_MaxWertAdresse.ArrayIndexOffset_Verwenden;
				}

				return default;
			}

			// Ignored, with no change flag, while the maximum address is null.
			set
			{
				if (pr_MaxWertAdresse is object)
				{
					pr_MaxWertAdresse.ArrayIndexOffset_Verwenden = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		#endregion

		[Browsable(false)]
		public bool Eingabefeld
		{
			// Hidden from the grid. GetHTML passes it to getDIVHeader, and OnPaint shifts the hour
			// numbers 2 pixels right when it or Mode3D is set.
			get { return pr_Eingabefeld; }
			set
			{
				pr_Eingabefeld = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public float Offset
		{
			// Offset and Faktor are hidden from the grid and, within this class, are only filled
			// by the import constructor. GetHTML does not emit them, so the web script keeps its
			// own defaults of 0 and 1.
			get { return pr_Offset; }
			set
			{
				pr_Offset = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public float Faktor
		{
			get { return pr_Faktor; }
			set
			{
				pr_Faktor = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customDescription("*MaxSchaltPunkte_desc")]
		[CustomPropertyGrid.customCategory("*Verhalten")]
		[CustomPropertyGrid.PropertyOrder(22)]
		[CustomPropertyGrid.DisplayName("*MaxSchaltPunkte")]
		public virtual int MaxSchaltPunkte
		{
			// Values are clamped to 0..24 before storing: 30 becomes 24 and -1 becomes 0.
			get { return pr_MaxSchaltPunkte; }
			set
			{
				if (value > 24)
				{
					value = 24;
				}

				if (value < 0)
				{
					value = 0;
				}

				pr_MaxSchaltPunkte = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.PropertyOrder(15)]
		[CustomPropertyGrid.DisplayName("*Passwort")]
		[CustomPropertyGrid.customDescription("*Berechtigung_desc")]
		[TypeConverter(typeof(PasswortConverter))]
		[CustomPropertyGrid.customCategory("*Verhalten")]
		public int Passwort
		{
			// Permission level for input. GetHTML emits it as berechtigung only when the project's
			// PasswortVerwaltung is nonzero. With 0 the web script calls AccessGranted directly;
			// otherwise it first sends CHECKAUTHORIZATION to the server.
			get { return pr_Passwort; }
			set
			{
				pr_Passwort = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customCategory("*Verhalten")]
		[CustomPropertyGrid.DisplayName("*InputMethod")]
		[TypeConverter(typeof(TimelineEingabeConverter))]
		[CustomPropertyGrid.PropertyOrder(19)]
		[CustomPropertyGrid.customDescription("*InputMethod_desc")]
		public InputMethodTimeLine InputMethod
		{
			// OnPaint treats 2 and 3 as slider variants that draw a bar and any value above 1 as
			// showing a time label. Slider_with_icon additionally draws the settings_default
			// image. The import constructor maps EinFeld into this property.
			get { return (InputMethodTimeLine)pr_inputMethod; }
			set
			{
				pr_inputMethod = (int)value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customDescription("*Funktionstaste_desc")]
		[CustomPropertyGrid.customCategory("*Verhalten")]
		[Editor(typeof(ShortCutSelector), typeof(UITypeEditor))]
		[CustomPropertyGrid.DisplayName("*Funktionstaste")]
		[CustomPropertyGrid.PropertyOrder(18)]
		[TypeConverter(typeof(ShortCutConverter))]
		public string Funktionstaste
		{
			// Hotkey text edited with ShortCutSelector; it is stored as given, and only the import
			// constructor trims it.
			get { return pr_Funktionstaste; }
			set
			{
				pr_Funktionstaste = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public List<Color> Farbwahl
		{
			// The setter stores the given list reference itself, so later changes to that list
			// show up in this field.
			get { return pr_Farbwahl; }
			set
			{
				pr_Farbwahl = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.customDescription("*3DRahmen_desc")]
		[CustomPropertyGrid.DisplayName("*3DRahmen")]
		[CustomPropertyGrid.PropertyOrder(16)]
		[CustomPropertyGrid.customCategory("*Darstellung")]
		public bool Mode3D
		{
			// Turns on the 3D border in OnPaint and insets the slider bar by 2 pixels; it is
			// emitted to the web script as border3D.
			get { return pr_Mode3D; }
			set
			{
				pr_Mode3D = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customCategory("*Darstellung")]
		[CustomPropertyGrid.PropertyOrder(18)]
		[CustomPropertyGrid.customDescription("*DBReport_ShowGrid_desc")]
		[TypeConverter(typeof(BooleanConverter))]
		[CustomPropertyGrid.DisplayName("*DBReport_ShowGrid")]
		public bool Grid
		{
			// Makes OnPaint draw dashed vertical lines at hours 1 to 23.
			get { return pr_Grid; }
			set
			{
				pr_Grid = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customDescription("*Legend_timeline_desc")]
		[TypeConverter(typeof(Timeline_Legend_Converter))]
		[CustomPropertyGrid.customCategory("*Darstellung")]
		[CustomPropertyGrid.DisplayName("*Legend_timeline")]
		[CustomPropertyGrid.PropertyOrder(19)]
		public int Legende
		{
			// Legend mode read by OnPaint. The setter does no range check, and values above 4 draw
			// no legend because OnPaint's switch has no case for them.
			get { return pr_Legende; }
			set
			{
				pr_Legende = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.PropertyOrder(20)]
		[CustomPropertyGrid.DisplayName("*ShowActTime_timeline")]
		[CustomPropertyGrid.customDescription("*ShowActTime_timeline_desc")]
		[CustomPropertyGrid.customCategory("*Darstellung")]
		[TypeConverter(typeof(BooleanConverter))]
		public bool ShowActualTime
		{
			// Makes OnPaint draw a marker at the current local clock time on each paint.
			get { return pr_ShowActualTime; }
			set
			{
				pr_ShowActualTime = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public List<Font> Sprache
		{
			// Hidden per-language font list. OnPaint indexes it by AktuelleSprache and GetHTML by
			// the 1-based web remote language; Schrift reads and replaces the same list.
			get { return pr_Sprache; }
			set
			{
				pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customDescription("*TextNr_desc")]
		[CustomPropertyGrid.customCategory("*Darstellung")]
		[Editor(typeof(BezeichnungTextSelector), typeof(UITypeEditor))]
		[CustomPropertyGrid.PropertyOrder(12)]
		[TypeConverter(typeof(BezeichungsTextConverter))]
		[CustomPropertyGrid.DisplayName("*timeline_header_text")]
		public int TextBezeichnung
		{
			get { return pr_TextBezeichnung; }
			// Text number for the label in front of the slider time. Unlike most setters here,
			// this one does not mark the project as changed.
			set
			{
				pr_TextBezeichnung = value;
			}
		}

		[IndexerName("TextNr")]
		[Browsable(false)]
		public int this[int index]
		{
			// Symbol text number per color index 0..7; other indexes throw
			// IndexOutOfRangeException from the array. OnPaint clamps its index into that range
			// first.
			get { return pr_TextNR[index]; }
			set
			{
				pr_TextNR[index] = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public List<Font> Schrift
		{
			// Second name for the same font list as Sprache.
			get { return pr_Sprache; }
			set
			{
				pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public virtual int Winkel
		{
			// Hidden rotation code, emitted to the web script as winkel; OnPaint reads it through
			// this property.
			get { return pr_Winkel; }
			set
			{
				pr_Winkel = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.PropertyOrder(17)]
		[CustomPropertyGrid.customDescription("*Darstellung_desc")]
		[Editor(typeof(ViewEditor), typeof(UITypeEditor))]
		[CustomPropertyGrid.customCategory("*Darstellung")]
		[CustomPropertyGrid.DisplayName("*Dars")]
		public virtual string Darstellung
		{
			// The grid row shows the fixed text "..." in every case; the actual settings are
			// edited through ViewEditor.
			get { return "..."; }
		}

		[Browsable(false)]
		public virtual bool Transparent
		{
			// The setter marks the project as changed only when the value actually differs.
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

		// -----------------------------------------------------

		#region zeichnen

		public static string GetHTMLDefinition()
		{
			// Builds the shared JavaScript for all timeline fields: the constructor
			// chartfeld(canvas) plus a prototype method that wires mouse and touch events. The
			// script relies on ws, Ex, yy, drawEffect, drawBorder, ShowNumPad, PVAdr and the
			// offsets grOffset, pvOffset and ayOffset from the surrounding page. Exceptions while
			// building are swallowed.
			StringBuilder sb = null;

			// definiert die Einstellungen und Funktionen für das UI-Feld
			try
			{
				sb = new StringBuilder();
				sb.AppendLine("var chartfeld = function(canvas){");
				sb.AppendLine();
				sb.AppendLine("   var canv;");
				// that keeps the instance for mouseEvent and AccessGranted, which run as canvas
				// handlers where this is not the field object.
				sb.AppendLine("   var that = this;");
				sb.AppendLine();
				// Boolean settings are held as the strings 'true' and 'false' and compared as text
				// throughout, which is why GetHTML writes them lowercased.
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
				sb.AppendLine("   function constr(){");
				sb.AppendLine("       canv = canvas;");
				sb.AppendLine("   };constr();");
				sb.AppendLine();
				// draw clears the canvas, then scales and clamps the value and picks colors by
				// limits and blinking. It then fills the background and draws the rotated, aligned
				// text, followed by the 3D border and the status overlay.
				sb.AppendLine("   this.draw = function(){");
				sb.AppendLine("       var context = canv.getContext('2d');");
				sb.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				sb.AppendLine();
				// A status value with bit 4 set makes draw return right after clearing, so the
				// field shows nothing.
				sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
				sb.AppendLine("       }");
				sb.AppendLine("       var val = 0;");
				sb.AppendLine("       var minVal = 0;");
				sb.AppendLine("       var maxVal = 0;");
				sb.AppendLine("       var bgColor = this.bg_normal;");
				sb.AppendLine("       var fgColor = this.fg_normal;");
				sb.AppendLine();
				// Example: wert 20, faktor 0.5 and offset 3 give 13; with a minimum address
				// holding 15, the shown value becomes 15.
				sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				sb.AppendLine("           val = this.pvAdr.wert * this.faktor + this.offset;");
				sb.AppendLine("       else");
				sb.AppendLine("           val = 0;");
				sb.AppendLine();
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
				// After formatting, val is text with the unit appended, and the limit-color checks
				// below compare against that string using JavaScript's comparison coercion.
				sb.AppendLine("       val = this.formatNumber(val, this.vorkommastellen, this.nachkommastellen);");
				sb.AppendLine("       val += this.einheit;");
				sb.AppendLine();
				// With funktion 1 the limit-color addresses set no colors here, because setPV uses
				// them as allowed deviations instead. Otherwise a value below minGW or above maxGW
				// selects the matching color pair, and maxGW wins when both apply since it is
				// checked last.
				sb.AppendLine("       if (this.funktion != 1 && this.minGWAdr != null && this.minGWAdr.bitanzahl > 0){");
				sb.AppendLine("           var minGW = this.minGWAdr.wert;");
				sb.AppendLine("           if (this.nebenAdrFaktor == 'true')");
				sb.AppendLine("               minGW *= this.faktor;");
				sb.AppendLine("           if (minGW > val){");
				sb.AppendLine("               bgColor = this.bg_minGW;");
				sb.AppendLine("               fgColor = this.fg_minGW;");
				sb.AppendLine("           }");
				sb.AppendLine("       }");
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
				// blink toggles blinkState, and each draw in the 'true' state swaps the background
				// and foreground colors.
				sb.AppendLine("       if (this.blinkState == 'true'){");
				sb.AppendLine("           var tmp = bgColor;");
				sb.AppendLine("           bgColor = fgColor;");
				sb.AppendLine("           fgColor = tmp;");
				sb.AppendLine("       }");
				sb.AppendLine();
				// Transparent fields skip the background entirely; for the others, the effect
				// 'none' selects a plain fill instead of drawEffect.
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
				// Rotation is around the canvas center. Codes 1 and 3 turn by -90 and 90 degrees
				// and swap the text box width and height, while 2 turns by -180 degrees and keeps
				// them. The saved state is restored only when winkel is above 0.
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
				// ausrichtung 1 centers the text and 2 places it 2 pixels from the left. Any other
				// value right-aligns it 4 pixels from the right edge, all on the vertical middle.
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
				sb.AppendLine();
				sb.AppendLine("       if (this.winkel > 0)");
				sb.AppendLine("               context.restore();");
				sb.AppendLine();
				// With border3D set, drawBorder gets 'true' only for an input field that is not
				// being pressed and 'false' otherwise, so pressing changes the border.
				sb.AppendLine("       if (this.border3D == 'true')");
				sb.AppendLine("           if (this.eingabefeld == 'true' && this.mouseDown == 'false')");
				sb.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
				sb.AppendLine("           else");
				sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
				// A status value with bit 8 or bit 16 set covers the whole canvas with the fill
				// color given here, drawn after everything else.
				sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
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
				// initPV registers all configured addresses with the server. Each one adds '$',
				// the address text, '/' and the display code; the status address takes the picture
				// offsets first and adds no code. The result is sent as 'REGPV$' plus the field
				// index. Nothing is sent when ws is null or no address is configured.
				sb.AppendLine("   this.initPV = function(fieldIndex){");
				sb.AppendLine("       if (ws != null){");
				sb.AppendLine("           var pvString = '';");
				sb.AppendLine("           var anzeige = '';");
				sb.AppendLine();
				// anzeigeAls 0, 1 and 2 map to the codes 'FPmitVZ', 'GP' and 'FPohneVZ'; any other
				// value uses the first. Example with only pvAdr set and anzeigeAls 1: 'REGPV$' +
				// fieldIndex + '$' + pvAdr.toString() + '/GP'.
				sb.AppendLine("           switch (this.anzeigeAls){");
				sb.AppendLine("               case 0: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("               case 1: anzeige = 'GP';break;");
				sb.AppendLine("               case 2: anzeige = 'FPohneVZ';break;");
				sb.AppendLine("               default: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("           }");
				sb.AppendLine();
				sb.AppendLine("           if (this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				sb.AppendLine("               pvString += '$' + this.pvAdr.toString() + '/' + anzeige;");
				sb.AppendLine("           if (this.minAdr != null && this.minAdr.bitanzahl > 0)");
				sb.AppendLine("               pvString += '$' + this.minAdr.toString() + '/' + anzeige;");
				sb.AppendLine("           if (this.maxAdr != null && this.maxAdr.bitanzahl > 0)");
				sb.AppendLine("               pvString += '$' + this.maxAdr.toString() + '/' + anzeige;");
				sb.AppendLine("           if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0)");
				sb.AppendLine("               pvString += '$' + this.minGWAdr.toString() + '/' + anzeige;");
				sb.AppendLine("           if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0)");
				sb.AppendLine("               pvString += '$' + this.maxGWAdr.toString() + '/' + anzeige;");
				sb.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
				sb.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
				sb.AppendLine("               pvString += '$' + this.statusAdr.toString();");
				sb.AppendLine("           }");
				sb.AppendLine("           if (pvString != null && pvString.length > 0)");
				sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				// UpdatePV accepts 'address=value' and ignores text that splits on '=' into any
				// other number of parts. The else-if chain stores the parsed number only in the
				// first address whose text matches, checked in the order pvAdr, minAdr, maxAdr,
				// minGWAdr, maxGWAdr, statusAdr.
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
				// setPV undoes the display scaling before sending: wert = (val - offset) / faktor,
				// skipping the division for faktor 0 or 1. Example: val 13, offset 3 and faktor
				// 0.5 give 20.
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
				// With funktion 1, a new raw value more than maxDiff above or minDiff below the
				// current raw value needs confirmation. The deviations are divided by faktor when
				// nebenAdrFaktor is 'true'. Example: current 20 and maxDiff 5 make 26 ask first,
				// while 24 does not.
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
				// The value is sent when funktion is not 1, when no confirmation is needed, or
				// when the browser's confirm dialog, which shows the raw value, is accepted. SETPV
				// carries the address text, the display code and the raw value.
				sb.AppendLine("       if ((this.funktion != 1) || (needConfirm == 'false') || (confirm(wert))){");
				sb.AppendLine("           switch (this.anzeigeAls){");
				sb.AppendLine("               case 0: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("               case 1: anzeige = 'GP';break;");
				sb.AppendLine("               case 2: anzeige = 'FPohneVZ';break;");
				sb.AppendLine("               default: anzeige = 'FPmitVZ';break;");
				sb.AppendLine("           }");
				sb.AppendLine();
				sb.AppendLine("           if (ws != null && this.pvAdr != null && this.pvAdr.bitanzahl > 0)");
				sb.AppendLine("               ws.send(Ex('SETPV$' + this.pvAdr.toString() + '/' + anzeige + '=' + wert, yy));");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				// blink classifies the scaled value as 0 within limits, 1 below minGW or 2 above
				// maxGW, with maxGW checked last, then tests bit 2^index of blinken. Example:
				// blinken 6 blinks only outside the limits. A set bit toggles blinkState and
				// redraws; otherwise a 'true' state is reset with one redraw.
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
				// formatNumber pads the integer part with leading zeros and truncates the decimals
				// without rounding. Example: 3.14159 with 3 and 2 gives '003.14', and -2.5 with 2
				// and 1 gives '-02.5'. With vorkomma 0 the integer part is left out.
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
				// formatNachkomma takes the digits after the decimal point of the number's default
				// text form and pads with zeros, so 7 with count 2 gives '00'.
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
				// AccessGranted calls ShowNumPad with the current scaled value and a range. The
				// default range follows the display code and bit width: up to 16 bits gives
				// -32768..32767, or 0..65535 for code 2, and more bits give the 32-bit ranges.
				// Configured limit addresses, scaled when nebenAdrFaktor is 'true', replace these
				// defaults. The start value is clamped into the range, so 16 bits, code 2 and
				// value 70000 start at 65535.
				sb.AppendLine("   this.AccessGranted = function(){");
				sb.AppendLine("                       var val = that.pvAdr.wert * that.faktor + that.offset;");
				sb.AppendLine("                       var minVal = -32768;");
				sb.AppendLine("                       var maxVal = 32767;");
				sb.AppendLine();
				sb.AppendLine("                       switch (that.anzeigeAls){");
				sb.AppendLine("                           case 0:");
				sb.AppendLine("                               minVal = (that.pvAdr.bitanzahl <= 16) ? -32768 : -2147483648;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 32767 : 2147483647;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                           case 1:");
				sb.AppendLine("                               minVal = (that.pvAdr.bitanzahl <= 16) ? -32768 : -2147483648;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 32767 : 2147483647;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                           case 2:");
				sb.AppendLine("                               minVal = 0;");
				sb.AppendLine("                               maxVal = (that.pvAdr.bitanzahl <= 16) ? 65535 : 4294967295;");
				sb.AppendLine("                               break;");
				sb.AppendLine("                       }");
				sb.AppendLine();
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
				sb.AppendLine("                       if (val < minVal)");
				sb.AppendLine("                           val = minVal;");
				sb.AppendLine("                       else if (val > maxVal)");
				sb.AppendLine("                           val = maxVal;");
				sb.AppendLine();
				sb.AppendLine("                       ShowNumPad(val, minVal, maxVal, that, '', '' + minVal, '' + maxVal, 0);");
				sb.AppendLine("   }");
				sb.AppendLine();
				// A status value with bit 1 or bit 16 set blocks all mouse handling. A press marks
				// the field and redraws, and leaving the canvas cancels a press. A release after a
				// press redraws and, with a main address, calls AccessGranted for permission 0 or
				// sends CHECKAUTHORIZATION with the permission and the field index.
				sb.AppendLine("   function mouseEvent(e, type){");
				sb.AppendLine("       if ((that.statusAdr != null) && (that.statusAdr.bitanzahl > 0)){");
				sb.AppendLine("        if (((that.statusAdr.wert & 1) !=0) || ((that.statusAdr.wert & 16) !=0)) return;");
				sb.AppendLine("       }");
				sb.AppendLine("       switch(type){");
				sb.AppendLine("           case 'down':");
				sb.AppendLine("               e.preventDefault();");
				sb.AppendLine("               that.mouseDown = 'true';");
				sb.AppendLine("               if ( that.border3D ) that.draw();");
				sb.AppendLine("               break;");
				sb.AppendLine("           case 'up':");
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
				sb.AppendLine("           case 'out':");
				sb.AppendLine("               if (that.mouseDown == 'true'){");
				sb.AppendLine("                   that.mouseDown = 'false';");
				sb.AppendLine("                   if (that.border3D == 'true') that.draw();");
				sb.AppendLine("               }");
				sb.AppendLine("               break;");
				sb.AppendLine("       }");
				sb.AppendLine("   }");
				sb.AppendLine();
				sb.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
				sb.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
				sb.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
				sb.AppendLine();
				sb.AppendLine("};");
				sb.AppendLine();
				// Touch start and touch end reuse the mouse-down and mouse-up handlers; no touch
				// event is mapped to mouseout.
				sb.AppendLine("chartfeld.prototype.addMouseEventHandler = function(canv){");
				sb.AppendLine("   canv.onmousedown = this.mousedown;");
				sb.AppendLine("   canv.onmouseup = this.mouseup;");
				sb.AppendLine("   canv.onmouseout = this.mouseout;");
				sb.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
				sb.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
				sb.AppendLine("}");
			}
			catch (Exception ex)
			{
			}

			return sb.ToString();
		}

		/// <summary>
		/// Returns the per-field markup: the DIV header from getDIVHeader at the field position
		/// shifted by xOffset and yOffset, a canvas of the field size, and a script that creates a
		/// chartfeld in fieldList[fieldIndex], sets its properties and draws it once. Returns an
		/// empty string if anything throws.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
		{
			StringBuilder sb = null;
			string sFont = null;
			Font oFont;

			// liefert das generierte HTML zum setzen des UI-Felds
			try
			{
				sb = new StringBuilder();
				sFont = string.Empty;
				// webRemoteSettings.language is 1-based and the resulting index is clamped into
				// the font list. Example: language 5 with three fonts uses index 2, and language 0
				// uses index 0.
				oFont = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
				if (oFont.Bold)
					sFont += "Bold ";
				if (oFont.Italic)
					sFont += "Italic ";
				// Builds a canvas font string such as 'Bold 12pt Arial', with the size rounded to
				// whole points; for example, 9.75 becomes 10.
				sFont += Math.Round(oFont.Size) + "pt ";
				sFont += oFont.Name;
				oFont = null;
				sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, pr_Eingabefeld));
				sb.AppendLine("<script>");
				sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
				sb.AppendLine("           var canvas = document.createElement('canvas');");
				sb.AppendLine("           canvas.width = " + Width + ";");
				sb.AppendLine("           canvas.height = " + Height + ";");
				sb.AppendLine("           div.appendChild(canvas);");
				sb.AppendLine();
				sb.AppendLine("           fieldList[" + fieldIndex + "] = new chartfeld(canvas);");
				// Booleans are written lowercased to match the script's 'true'/'false' strings,
				// and the effect name is lowercased for the script's 'none' check.
				sb.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + pr_transparent.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + Effect.ToString().ToLower() + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].font = '" + sFont + "';");
				sb.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + pr_Winkel + ";");
				sb.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + fieldIndex + ";");
				// Without password management berechtigung keeps its script default of 0, so a
				// release calls AccessGranted directly.
				if (GlobalFile.glbProject.PasswortVerwaltung != 0)
					sb.AppendLine("           fieldList[" + fieldIndex + "].berechtigung = " + pr_Passwort + ";");

				// Only the main and status addresses reach the script; its minAdr, maxAdr,
				// minGWAdr and maxGWAdr stay null. Picture offsets are passed to ToWebRemoteString
				// only when the address has BildOffset_Verwenden set.
				if (Adresse is object && Adresse.BitAnzahl > 0)
				{
					if (Adresse.BildOffset_Verwenden)
						sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					else
						sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new PVAdr(" + Adresse.ToWebRemoteString() + ");");
				}
				if (StatusAdresse is object && StatusAdresse.BitAnzahl > 0)
				{
					if (StatusAdresse.BildOffset_Verwenden)
						sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
					else
						sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
					// The status address also carries its picture and array offset flags as
					// lowercase strings.
					sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
					sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
				}
				// refresh draws the initial state; initPV, which registers the addresses with the
				// server, is not called from this script.
				sb.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
				sb.AppendLine("</script>");
			}
			catch (Exception ex)
			{
				return string.Empty;
			}

			if (sb != null)
				return sb.ToString();
			else
				return string.Empty;
		}

		// actual drawing function

		protected override void OnPaint(PaintEventArgs pe)
		{
			// Draws the editor preview in this order: background or segments, grid, legend, input
			// indicator, current-time marker, border, then base.OnPaint. Returns at once if a
			// paint is already running.
			if (inPaint)
				return;
			inPaint = true;
			SetRegion();

			try
			{
				// Beispielwerte für die Vorschau im Editor: Startzeit in Minuten und Farbindex je Schaltpunkt
				short[] timeData = new short[24];
				// Only the first nine switch points are filled, for example 390 stands for 06:30;
				// the remaining entries stay 0, which the drawing below treats as unused.
				short[] colorData = new short[24];
				timeData[0] = 0;
				colorData[0] = 0;
				timeData[1] = 390;
				colorData[1] = 1;
				timeData[2] = 600;
				colorData[2] = 0;
				timeData[3] = 740;
				colorData[3] = 2;
				timeData[4] = 880;
				colorData[4] = 0;
				timeData[5] = 1020;
				colorData[5] = 3;
				timeData[6] = 1170;
				colorData[6] = 0;
				timeData[7] = 1260;
				colorData[7] = 4;
				timeData[8] = 1350;
				colorData[8] = 0;

				Font fFont = null;
				int i;
				int j;
				int barTop = 0;
				int barHeight = 0;
				int textTop = 0;

				pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
				// ForeColor is reset from the color list on every paint.
				ForeColor = Farbwahl[8];

				try
				{
					// An AktuelleSprache outside the font list throws, the catch leaves fFont
					// null, and a bold 10-point Times New Roman is used instead.
					fFont = pr_Sprache[GlobalFile.glbProject.AktuelleSprache];
				}
				catch (Exception ex)
				{
				}

				if (fFont is null)
				{
					fFont = new Font("Times New Roman", 10, FontStyle.Bold);
				}

				string frmstr = "";

				// FullBar stays true only when every start time is 0, which paints the whole area
				// in color 0; with the sample data it is false.
				bool FullBar = true;
				for (int lp = 0, loopTo = checked(timeData.Length - 1); lp <= loopTo; lp = checked(lp + 1))
				{
					if (timeData[lp] != 0)
					{
						FullBar = false;
						break;
					}
				}

				Rectangle rect;
				Color color;
				int itm;

				if (FullBar)
				{
					rect = new Rectangle(0, 0, Width, Height);
					color = Farbwahl[0];
					if (Effect == FieldEffect.None)
					{
						pe.Graphics.FillRectangle(new SolidBrush(color), rect);
					}
					else
					{
						FillEffectRectangle(pe.Graphics, rect, color, color, Effect);
					}
				}
				else
				{
					// The first segment runs from 0 to the second start time. With Winkel 0 its
					// width is scaled to pixels: Width 400 and 390 minutes give 400 × 390 / 1440 =
					// 108.3, so 108. With other Winkel values the minute count is used as is. Its
					// color index is capped at 7.
					if (colorData[0] > 7)
					{
						colorData[0] = 7;
					}

					int w = timeData[1];
					int h = Winkel;
					if (h == 0)
					{
						w = checked((int)Math.Round(Width * (w / 1440d)));
					}

					rect = new Rectangle(0, 0, w, Height);

					if (Effect == FieldEffect.None)
					{
						pe.Graphics.FillRectangle(new SolidBrush(Farbwahl[colorData[0]]), rect);
					}
					else
					{
						FillEffectRectangle(pe.Graphics, rect, Farbwahl[colorData[0]], Farbwahl[0], Effect);
					}

					// Points 1 to 22 are drawn in order, each from its start to the next start, or
					// to 1440 when the next start is 0, in its color clamped to 0..7. The
					// rectangle width passed is the scaled end position, so each segment reaches
					// beyond its end and the following segment paints over that part; drawing
					// order decides what stays visible.
					for (i = 1; i <= checked(timeData.Length - 2); i = checked(i + 1))
					{
						itm = timeData[i];
						int end_ = timeData[checked(i + 1)];
						if (itm > 0)
						{
							if (end_ == 0)
							{
								end_ = 1440;
							}

							j = colorData[i];
							if (j < 0)
							{
								j = 0;
							}

							if (j > 7)
							{
								j = 7;
							}

							Color col = Farbwahl[j];

							// barTop and barHeight are set only for Winkel 0; otherwise they keep
							// their initial 0.
							int y = Winkel;
							if (y == 0)
							{
								barTop = 0;
								barHeight = Height;
							}

							// Example: Width 400 with start 600 and end 740 gives 166.7 and 205.6,
							// rounded to 167 and 206.
							itm = checked((int)Math.Round(Width * (itm / 1440d)));
							end_ = checked((int)Math.Round(Width * (end_ / 1440d)));
							Rectangle segmentRect = new Rectangle(itm, barTop, end_, barHeight);
							if (Effect == FieldEffect.None)
							{
								pe.Graphics.FillRectangle(new SolidBrush(col), segmentRect);
							}
							else
							{
								FillEffectRectangle(pe.Graphics, segmentRect, col, col, Effect);
							}
						}
					}
				}

				// abstand is one hour in pixels, Width / 24; for Width 400 it is 16.67, which puts
				// hour 3 at x = 50.
				int breite = Width;
				float abstand = (float)(breite / 24d);
				if (pr_Grid)
				{
					for (i = 1; i <= 23; i++)
					{
						int x = (int)Math.Round((i * abstand));
						// Each grid line is built from short dashes spaced three pixels apart down
						// the full height, in color 8.
						for (int lp = 0, loopTo2 = checked(Height - 1); lp <= loopTo2; lp = checked(lp + 3))
							pe.Graphics.DrawLine(new Pen(Farbwahl[8]), x, lp, x, checked(lp + 1));
					}
				}

				switch (Legende)
				{
					case 0: // kein anzeige
						break;

					// Numbers 01 to 23 are centered on the hour positions and on the vertical
					// middle, and are drawn only for Winkel 0.
					case 1: // Zahlen
						for (i = 1; i <= 23; i++)
						{
							frmstr = Strings.Format(i, "00");
							SizeF size = pe.Graphics.MeasureString(frmstr, fFont);
							if (Winkel == 0)
							{
								int X = (int)Math.Round(i * abstand);
								X = (int)Math.Round(X - size.Width / 2f);
								int Y = (int)Math.Round(Height / 2d);
								Y = (int)Math.Round(Y - size.Height / 2f);
								if ((Eingabefeld | Mode3D))
								{
									X += 2;
								}

								pe.Graphics.DrawString(frmstr, fFont, new SolidBrush(Farbwahl[8]), X, Y);
							}
						}

						break;

					// Modes 2 to 4 label points 0 to 22, each when its start is above 0 or when it
					// is the first point. The color index is clamped to 0..7 and selects text
					// color 8 plus that index.
					case 2:
					case 3:
					case 4: // slots zeichnen
							// letzen slot nicht benutzen
						for (int item = 0, loopTo3 = checked(timeData.Length - 2); item <= loopTo3; item = checked(item + 1))
						{
							// falls itm = 0 keinen slot zeichnen
							itm = timeData[item];
							if (itm > 0 | item == 0)
							{
								// es gibt Fälle bei denen der Index außerhalb der arrays ist
								int iBereich1 = colorData[item];
								if (iBereich1 < 0)
								{
									iBereich1 = 0;
								}

								if (iBereich1 > 7)
								{
									iBereich1 = 7;
								}

								var legendColor = Farbwahl[checked(8 + iBereich1)];
								// Minutes are split into hours and minutes; for example, 1020
								// gives 17:00.
								int hours = timeData[item] / 60;
								int min = timeData[item] % 60;
								frmstr = "";
								if (Winkel == 0)
								{
									textTop = checked((int)Math.Round(Height / 2d));
								}

								itm = checked((int)Math.Round(Width * (itm / 1440d)));
								// Legende minus 2 picks the label: 0 and 2 give the start time,
								// and 1 gives the symbol text found through the color's text
								// number and AktuelleSprache + 1. A failed lookup leaves the label
								// empty. The label is centered vertically, so Height 40 with a
								// 14-pixel text gives 20 - 7 = 13.
								switch (Legende - 2)
								{
									case 0 // nur Zeiten
									:
									case 2 // Zeiten und Symbole
									:
										{
											frmstr = "" + Strings.Format(hours, "00") + ":" + Strings.Format(min, "00");
											SizeF textSize = pe.Graphics.MeasureString(frmstr, fFont);
											textTop = checked((int)Math.Round(textTop - textSize.Height / 2f));
											break;
										}

									case 1 // nur Symbole
									:
										{
											try
											{
												frmstr = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this[iBereich1], checked(GlobalFile.glbProject.AktuelleSprache + 1))]);
												SizeF textSize = pe.Graphics.MeasureString(frmstr, fFont);
												textTop = checked((int)Math.Round(textTop - textSize.Height / 2f));
											}
											catch (Exception ex)
											{
											}

											break;
										}
								}

								// Mode 4 draws the time and, below it, the symbol text as a
								// two-line block centered in the height. Height 40 with a 14-pixel
								// text gives (40 - 28) / 2 - 1 = 5 for the first line and 5 + 16 =
								// 21 for the second. textTop is reset to 0 after each point.
								switch (Legende)
								{
									case 4 // beides übereinander
									:
										{
											// Datensatz Index für zeugs abfragen
											SizeF textdim = pe.Graphics.MeasureString(frmstr, fFont);
											textTop = checked((int)Math.Round(Height - textdim.Height * 2f));
											textTop = checked((int)Math.Round(textTop / 2d));
											textTop = checked(textTop - 1);
											pe.Graphics.DrawString(frmstr, fFont, new SolidBrush(legendColor), itm, textTop);

											textTop = checked((int)Math.Round(textTop + (textdim.Height + 2f)));
											frmstr = Conversions.ToString(GlobalFile.glbProject.FieldTextList[new TextKey(this[iBereich1], checked(GlobalFile.glbProject.AktuelleSprache + 1))]);
											pe.Graphics.DrawString(frmstr, fFont, new SolidBrush(legendColor), itm, textTop);

											textTop = 0;
											break;
										}

									default:
										{
											pe.Graphics.DrawString(frmstr, fFont, new SolidBrush(legendColor), itm, textTop);

											textTop = 0;
											break;
										}
								}
							}
						}

						break;
				}

				// The input indicator is drawn at the horizontal center of the field.
				if ((int)InputMethod > 0)
				{
					// Bezeichnung ' 0 - nichts, 1 - Zahleneingabe, 2 - Slider ohne Icon, 3 - Slider mit Icon

					int diff = 0;
					Rectangle MyRect = new Rectangle();
					// With the 3D border the slider bar is inset by 2 pixels at the top and
					// bottom.
					if (pr_Mode3D)
						diff = 2;

					int pos_x = checked((int)Math.Round(Width / 2d));

					switch ((int)InputMethod)
					{
						// Slider types draw a 10-pixel light gray bar, three dark gray grip lines
						// at offsets -3, 0 and +3, a black outline and a black center line.
						case 2:
						case 3:
							{
								// die Balken
								MyRect.X = checked(pos_x - 5);
								MyRect.Width = 10;
								MyRect.Y = diff;
								MyRect.Height = checked(Height - 2 * diff - 1);

								pe.Graphics.FillRectangle(new SolidBrush(Color.LightGray), MyRect);
								for (int lp = -3, loopTo4 = 3; lp <= loopTo4; lp += 3)
								{
									MyRect.X = checked(pos_x + lp);
									MyRect.Width = 1;
									pe.Graphics.DrawRectangle(new Pen(Color.DarkGray), MyRect);
								}

								MyRect.X = checked(pos_x - 5);
								MyRect.Width = 10;
								pe.Graphics.DrawRectangle(new Pen(Color.Black), MyRect);

								MyRect.X = pos_x;
								MyRect.Width = 1;

								pe.Graphics.DrawLine(new Pen(Color.Black), MyRect.X, MyRect.Y, MyRect.X, MyRect.Height);
								break;
							}
					}

					// Any type above 1 shows a time in a 30 × 15 box 18 pixels above the bottom;
					// the slider types move that box to the vertical middle.
					if ((int)InputMethod > 1)
					{
						MyRect.Y = checked(Height - 18);
						MyRect.X = checked(pos_x - 15);
						MyRect.Width = 30;
						MyRect.Height = 15;

						switch ((int)InputMethod)
						{
							case 2:
							case 3:
								MyRect.Y = checked((int)Math.Round(Height / 2d));
								break;
						}

						int cpos = pos_x;

						// The center position becomes minutes of the day and is rounded to 5
						// minutes, with remainders above 2 rounding up. Example: Width 401 gives
						// pos_x 200, since Math.Round rounds 200.5 to even. Then 200 / 401 × 1440
						// = 718.2, so 718, which rounds to 720 and is shown as 12:00.
						float relPos = (float)(cpos / (double)Width); // relative Position

						relPos = relPos * 1440f;

						cpos = checked((int)Math.Round((double)relPos));

						// runden auf 5min
						if (cpos % 5 != 0)
						{
							int tmpint = cpos / 5;
							if (cpos % 5 > 2)
								cpos = checked((tmpint + 1) * 5);
							else
								cpos = checked(tmpint * 5);
						}

						frmstr = "";
						// With a TextBezeichnung, the box shows that text followed by the time and
						// is resized to the text width plus 4, measured in 8-point Times New
						// Roman. A failed lookup leaves the box at its default size with empty
						// text.
						if (TextBezeichnung > 0)
						{
							try
							{
								frmstr = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(GlobalFile.glbProject.FieldTextList[new TextKey(TextBezeichnung, checked(GlobalFile.glbProject.AktuelleSprache + 1))], " " + Strings.Format(cpos / 60, "00") + ":" + Strings.Format(cpos % 60, "00"))));
								SizeF size = pe.Graphics.MeasureString(frmstr, new Font("Times New Roman", 8, FontStyle.Regular));
								MyRect.X = checked((int)Math.Round((double)(pos_x - size.Width / 2f)));
								MyRect.Width = checked((int)Math.Round((double)(size.Width + 4f)));
							}
							catch (Exception ex)
							{
							}
						}
						else
						{
							frmstr = Strings.Format(cpos / 60, "00") + ":" + Strings.Format(cpos % 60, "00");
						}

						pe.Graphics.FillRectangle(new SolidBrush(Color.LightGray), MyRect);

						var rect_f = new RectangleF();
						rect_f.X = MyRect.X;
						rect_f.Y = MyRect.Y;
						rect_f.Width = MyRect.Width;
						rect_f.Height = MyRect.Height;

						pe.Graphics.DrawString(frmstr, new Font("Times New Roman", 8, FontStyle.Regular), new SolidBrush(Color.Black), rect_f);

						// mit icon
						if (InputMethod == InputMethodTimeLine.Slider_with_icon)
						{
							// The image is right-aligned and centered vertically when it fits.
							// Otherwise it is scaled to the control height, keeping its aspect
							// ratio, so a 32 × 32 image in a 24-pixel control becomes 24 × 24.
							Image Icon = new Bitmap(Resources.settings_default);

							int Icon_height = Icon.Height;
							int Icon_width = Icon.Width;
							int k = checked(Height - Icon.Height);
							if (k > 0)
							{
								k = checked((int)Math.Round(k / 2d));
							}
							else
							{
								k = 0;
								Icon_height = Height;
								Icon_width = checked((int)Math.Round(Height / (double)Icon.Height * Icon_width));
							}

							i = checked(Width - Icon_width); // rechts

							var imgAttribut = new ImageAttributes();

							// Nearest-neighbor sampling with half-pixel offset is set only for the
							// image and is reset afterwards, so later drawing uses the defaults
							// again.
							pe.Graphics.PixelOffsetMode = PixelOffsetMode.Half;
							pe.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor;
							pe.Graphics.DrawImage(Icon, new Rectangle(i, k, Icon_width, Icon_height), 0, 0, Icon.Width, Icon.Height, GraphicsUnit.Pixel, imgAttribut);
							pe.Graphics.PixelOffsetMode = PixelOffsetMode.Default;
							pe.Graphics.InterpolationMode = InterpolationMode.Default;
						}
					}
				}

				if (ShowActualTime)
				{
					// Markierung der aktuellen Uhrzeit

					var now = (float)(DateAndTime.Hour(DateAndTime.Now) * 60 + DateAndTime.Minute(DateAndTime.Now));

					// The current local time in minutes is mapped to x; at 18:30 (1110 minutes)
					// with Width 400 the marker sits at 308.3.
					float xPos = (float)(Width / 1440d * now);
					// Three nested triangles point down from the top edge and three point up from
					// the bottom edge toward the middle, black, light gray and white from largest
					// to smallest. The fourth point repeats the first.
					var points = new[] { new PointF(), new PointF(), new PointF(), new PointF() };

					// black arrow
					points[0].X = xPos - 5f;
					points[0].Y = 0f;
					points[1].X = xPos + 5f;
					points[1].Y = 0f;
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d - 3d);
					points[3].X = xPos - 5f;
					points[3].Y = 0f;
					Color myColor = Color.Black;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);

					// grey arrow
					points[0].X = xPos - 4f;
					points[0].Y = 1f;
					points[1].X = xPos + 4f;
					points[1].Y = 1f;
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d - 5d);
					points[3].X = xPos - 4f;
					points[3].Y = 1f;
					myColor = Color.LightGray;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);

					// white arrow
					points[0].X = xPos - 3f;
					points[0].Y = 2f;
					points[1].X = xPos + 3f;
					points[1].Y = 2f;
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d - 8d);
					points[3].X = xPos - 3f;
					points[3].Y = 2f;
					myColor = Color.White;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);

					// black arrow
					points[0].X = xPos - 5f;
					points[0].Y = Height;
					points[1].X = xPos + 5f;
					points[1].Y = Height;
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d + 3d);
					points[3].X = xPos - 5f;
					points[3].Y = Height;
					myColor = Color.Black;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);

					// gray arrow
					points[0].X = xPos - 4f;
					points[0].Y = checked(Height - 1);
					points[1].X = xPos + 4f;
					points[1].Y = checked(Height - 1);
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d + 5d);
					points[3].X = xPos - 4f;
					points[3].Y = checked(Height - 1);
					myColor = Color.LightGray;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);

					// white x-1 arrow
					points[0].X = xPos - 3f;
					points[0].Y = checked(Height - 2);
					points[1].X = xPos + 3f;
					points[1].Y = checked(Height - 2);
					points[2].X = xPos;
					points[2].Y = (float)(Height / 2d + 8d);
					points[3].X = xPos - 3f;
					points[3].Y = checked(Height - 2);
					myColor = Color.White;
					pe.Graphics.FillPolygon(new SolidBrush(myColor), points);
				}

				fFont = null;

				// Rand
				if (pr_Mode3D)
				{
					// Rounded corners use DrawBorder_3D with 3- and 2-pixel pens when RoundCorners
					// is nonzero and RoundingInvalid does not reject it; otherwise a two-pixel
					// frame is drawn line by line.
					if (RoundCorners != 0 && !RoundingInvalid(RoundCorners))
					{
						// normal mit rund ecken
						Pen dark = new Pen(GlobalFile.BorderColorDark, 3);
						Pen light = new Pen(GlobalFile.BorderColorLight, 3);
						Pen darkDark = new Pen(GlobalFile.BorderColorDarkDark, 2);
						Pen lightLight = new Pen(GlobalFile.BorderColorLightLight, 2);
						DrawBorder_3D(pe.Graphics, RoundCorners, dark, light, darkDark, lightLight, Width, Height);
						dark.Dispose();
						light.Dispose();
						darkDark.Dispose();
						lightLight.Dispose();
						dark = null;
						light = null;
						darkDark = null;
						lightLight = null;
					}
					else
					{
						// normal ohne rund ecken

						Pen DunkelWeiß;
						Pen HellGrau;
						Pen WeißWeiss;
						Pen DunkelDunkel;
						// With an input method, the outer top and left lines use the Light border
						// colors and the bottom and right lines the Dark ones. Without one, the
						// pairs are swapped, which reverses the shading.
						if (InputMethod != InputMethodTimeLine.NoInput)
						{
							DunkelWeiß = new Pen(GlobalFile.BorderColorLight, 1);
							HellGrau = new Pen(GlobalFile.BorderColorDark, 1);
							WeißWeiss = new Pen(GlobalFile.BorderColorLightLight, 1);
							DunkelDunkel = new Pen(GlobalFile.BorderColorDarkDark, 1);
						}
						else
						{
							HellGrau = new Pen(GlobalFile.BorderColorLight, 1);
							DunkelWeiß = new Pen(GlobalFile.BorderColorDark, 1);
							DunkelDunkel = new Pen(GlobalFile.BorderColorLightLight, 1);
							WeißWeiss = new Pen(GlobalFile.BorderColorDarkDark, 1);
						}

						pe.Graphics.DrawLine(DunkelWeiß, 0, 0, 0, Height);
						pe.Graphics.DrawLine(WeißWeiss, 1, 0, 1, checked(Height - 1));
						pe.Graphics.DrawLine(DunkelWeiß, 0, 0, Width, 0);
						pe.Graphics.DrawLine(WeißWeiss, 1, 1, Width, 1);
						checked
						{
							pe.Graphics.DrawLine(HellGrau, Width - 2, 1, Width - 2, Height);
						}
						checked
						{
							pe.Graphics.DrawLine(DunkelDunkel, Width - 1, 0, Width - 1, Height);
						}
						checked
						{
							pe.Graphics.DrawLine(HellGrau, 1, Height - 2, Width - 2, Height - 2);
						}
						checked
						{
							pe.Graphics.DrawLine(DunkelDunkel, 0, Height - 1, Width, Height - 1);
						}
						DunkelWeiß.Dispose();
						HellGrau.Dispose();
						WeißWeiss.Dispose();
						DunkelDunkel.Dispose();
						DunkelWeiß = null;
						HellGrau = null;
						WeißWeiss = null;
						DunkelDunkel = null;
					}
				}

				// base.OnPaint runs after the custom drawing. An exception anywhere above skips
				// the rest of the drawing, including this call, and the catch only clears the
				// guard.
				base.OnPaint(pe);
				inPaint = false;
			}
			catch (Exception ex)
			{
				inPaint = false;
			}
		}

		/// <summary>
		/// Fills a rectangle with one of the metallic effects by splitting it into thirds or halves
		/// and drawing gradients with Gradient; it returns 0 on every path. With Orientierung 0 the
		/// bands stack along the height and with 1 along the width; the calls in OnPaint use 0.
		/// </summary>
		private int FillEffectRectangle(Graphics g, Rectangle MyRect, Color fCol, Color bCol, FieldEffect e, int Orientierung = 0)

		// Orientierung:  0 = Vertikal, 1 = Horizontal
		{
			int r = 0;
			// The early return tests the field's Effect property, not the parameter e.
			if ((Effect == FieldEffect.None))
				return 0;

			int x = MyRect.Left;
			int y = MyRect.Top;
			int w = MyRect.Width;
			int h = MyRect.Height;

			SolidBrush solidBrush;
			Brush myBrush;
			Color[] colors;
			switch (e)
			{
				// Metallic_0 fills with bCol, then draws gradients over the top and bottom thirds
				// between bCol and BrightnessColor(fCol, 80), so the middle third keeps the plain
				// fill. Example: h 30 gives bands at y 0 to 10 and 20 to 30.
				case FieldEffect.Metallic_0:
					{
						solidBrush = new SolidBrush(bCol);
						g.FillRectangle(solidBrush, x, y, w, h);
						solidBrush.Dispose();
						solidBrush = null;
						switch (Orientierung)
						{
							case 0:
								{
									Gradient(g, x, y, w, checked((int)Math.Round(h / 3d)), bCol, BrightnessColor(fCol, 80));
									checked
									{
										Gradient(g, x, (int)Math.Round(y + h / 3d * 2d), w, (int)Math.Round(h / 3d), BrightnessColor(fCol, 80), bCol);
									}
									break;
								}

							case 1:
								{
									checked
									{
										Gradient(g, x, y, (int)Math.Round(w / 3d), y + h, bCol, BrightnessColor(fCol, 80), 1);
									}
									checked
									{
										Gradient(g, (int)Math.Round(x + w / 3d), y, (int)Math.Round(w / 3d * 2d), h, BrightnessColor(fCol, 80), bCol, 1);
									}
									break;
								}
						}

						break;
					}

				// Metallic_1, for colors that IsSpecialColor accepts, takes four colors from
				// GetColors for two half-height gradients and falls back to a plain fCol fill when
				// fewer come back. Other colors get two halves graded through BrightnessColor
				// variants 80 to 150 and 150 to 70.
				case FieldEffect.Metallic_1:
					{
						if (IsSpecialColor(fCol))
						{
							colors = GetColors(fCol, e);
							if (colors is object && colors.Length >= 4)
							{
								switch (Orientierung)
								{
									case 0:
										{
											Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), colors[0], colors[1]);
											checked
											{
												Gradient(g, x, (int)Math.Round(y + h / 2d), w, (int)Math.Round(h / 2d), colors[2], colors[3]);
											}

											break;
										}

									case 1:
										{
											Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, colors[0], colors[1], 1);
											checked
											{
												Gradient(g, (int)Math.Round(x + w / 2d), y, (int)Math.Round(w / 2d), h, colors[2], colors[3], 1);
											}

											break;
										}
								}
							}
							else
							{
								myBrush = new SolidBrush(fCol);
								g.FillRectangle(myBrush, MyRect);
							}

							colors = null;
						}
						else
						{
							switch (Orientierung)
							{
								case 0:
									{
										Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), BrightnessColor(fCol, 80), BrightnessColor(fCol, 150));
										checked
										{
											Gradient(g, x, (int)Math.Round(y + h / 2d), w, (int)Math.Round(h / 2d), BrightnessColor(fCol, 150), BrightnessColor(fCol, 70));
										}

										break;
									}

								case 1:
									{
										Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 1);
										checked
										{
											Gradient(g, (int)Math.Round(x + w / 2d), y, (int)Math.Round(w / 2d), h, BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 1);
										}

										break;
									}
							}
						}

						break;
					}

				// Metallic_2 fills with fCol, then grades the top third from fCol to the first
				// GetColors entry, or to BrightnessColor(fCol, 180), and the bottom third back, so
				// the middle third keeps fCol.
				case FieldEffect.Metallic_2:
					{
						solidBrush = new SolidBrush(fCol);
						g.FillRectangle(solidBrush, x, y, w, h);
						solidBrush.Dispose();
						solidBrush = null;
						solidBrush = new SolidBrush(fCol);
						g.FillRectangle(solidBrush, x, y, w, h);
						solidBrush.Dispose();
						solidBrush = null;

						if (IsSpecialColor(fCol))
						{
							colors = GetColors(fCol, e);
							if (colors is object && colors.Length >= 1)
							{
								switch (Orientierung)
								{
									case 0:
										{
											Gradient(g, x, y, w, checked((int)Math.Round(h / 3d)), fCol, colors[0]);
											checked
											{
												Gradient(g, x, (int)Math.Round(y + h / 3d * 2d), w, (int)Math.Round(h / 3d), colors[0], fCol);
											}

											break;
										}

									case 1:
										{
											Gradient(g, x, y, checked((int)Math.Round(w / 3d)), h, fCol, colors[0], 1);
											checked
											{
												Gradient(g, (int)Math.Round(x + w / 3d * 2d), y, (int)Math.Round(w / 3d), h, colors[0], fCol, 1);
											}

											break;
										}
								}
							}

							colors = null;
						}
						else
						{
							switch (Orientierung)
							{
								case 0:
									{
										Gradient(g, x, y, w, checked((int)Math.Round(h / 3d)), fCol, BrightnessColor(fCol, 180));
										checked
										{
											Gradient(g, x, (int)Math.Round(y + h / 3d * 2d), w, (int)Math.Round(h / 3d), BrightnessColor(fCol, 180), fCol);
										}

										break;
									}

								case 1:
									{
										Gradient(g, x, y, checked((int)Math.Round(w / 3d)), h, fCol, BrightnessColor(fCol, 180), 1);
										checked
										{
											Gradient(g, (int)Math.Round(x + w / 3d * 2d), y, (int)Math.Round(w / 3d), h, BrightnessColor(fCol, 180), fCol, 1);
										}

										break;
									}
							}
						}

						break;
					}

				// Metallic_3 fills with bCol and draws two mirrored half-height gradients. Special
				// colors put the GetColors entry at both edges and fCol in the middle; other
				// colors put BrightnessColor 200 at the edges and 60 in the middle.
				case FieldEffect.Metallic_3:
					{
						solidBrush = new SolidBrush(bCol);
						g.FillRectangle(solidBrush, x, y, w, h);
						solidBrush.Dispose();
						solidBrush = null;
						if (IsSpecialColor(fCol))
						{
							colors = GetColors(fCol, e);
							if (colors is object && colors.Length >= 1)
							{
								switch (Orientierung)
								{
									case 0:
										{
											Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), colors[0], fCol);
											checked
											{
												Gradient(g, x, (int)Math.Round(y + h / 2d), w, (int)Math.Round(h / 2d), fCol, colors[0]);
											}

											break;
										}

									case 1:
										{
											Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, colors[0], fCol, 1);
											checked
											{
												Gradient(g, (int)Math.Round(x + w / 2d), y, (int)Math.Round(w / 2d), h, fCol, colors[0], 1);
											}

											break;
										}
								}
							}

							colors = null;
						}
						else
						{
							switch (Orientierung)
							{
								case 0:
									{
										Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), BrightnessColor(fCol, 200), BrightnessColor(fCol, 60));
										checked
										{
											Gradient(g, x, (int)Math.Round(y + h / 2d), w, (int)Math.Round(h / 2d), BrightnessColor(fCol, 60), BrightnessColor(fCol, 200));
										}

										break;
									}

								case 1:
									{
										Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 1);
										checked
										{
											Gradient(g, (int)Math.Round(x + w / 2d), y, (int)Math.Round(w / 2d), h, BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 1);
										}

										break;
									}
							}
						}

						break;
					}

				// Metallic_4 fills with fCol and draws one gradient over the first half only, from
				// fCol to the GetColors entry or to BrightnessColor(fCol, 200); the second half
				// stays plain.
				case FieldEffect.Metallic_4:
					{
						solidBrush = new SolidBrush(fCol);
						g.FillRectangle(solidBrush, x, y, w, h);
						solidBrush.Dispose();
						solidBrush = null;
						if (IsSpecialColor(fCol))
						{
							colors = GetColors(fCol, e);
							if (colors is object && colors.Length >= 1)
							{
								switch (Orientierung)
								{
									case 0:
										{
											Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), fCol, colors[0]);
											break;
										}

									case 1:
										{
											Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, fCol, colors[0], 1);
											break;
										}
								}
							}

							colors = null;
						}
						else
						{
							switch (Orientierung)
							{
								case 0:
									{
										Gradient(g, x, y, w, checked((int)Math.Round(h / 2d)), fCol, BrightnessColor(fCol, 200));
										break;
									}

								case 1:
									{
										Gradient(g, x, y, checked((int)Math.Round(w / 2d)), h, fCol, BrightnessColor(fCol, 200), 1);
										break;
									}
							}
						}

						break;
					}

				default:
					{
						// Any other effect clears the whole drawing surface with bCol, not just
						// the rectangle.
						g.Clear(bCol);
						break;
					}
			}

			return r;
		}


		#endregion zeichnen

		#region ToString

		/// <summary>
		/// Returns the localized type name for lists and the grid.
		/// </summary>
		public override string ToString()
		{
			return GlobalFile.Language.GetString("*field_type_timeline");
		}

		#endregion

		/// <summary>
		/// Copies display settings from a template timeline field, or applies built-in defaults
		/// when tmp is null or another field type. With existingField true the current size is
		/// kept. Most values are written to the fields directly, bypassing the setters' checks and
		/// change flags.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if (tmp is object && tmp is Feld_TimeLine)
				{
					Feld_TimeLine tmpField = (Feld_TimeLine)tmp;
					if (!existingField)
					{
						Width = tmpField.Width;
						Height = tmpField.Height;
					}

					pr_Mode3D = tmpField.Mode3D;
					pr_Winkel = tmpField.Winkel;
					pr_transparent = tmpField.Transparent;
					pr_Legende = tmpField.Legende;
					pr_Grid = tmpField.Grid;
					pr_ShowActualTime = tmpField.ShowActualTime;
					pr_MaxSchaltPunkte = tmpField.MaxSchaltPunkte;
					RoundCorners = tmpField.RoundCorners;
					Effect = tmpField.Effect;
					// The template has to supply at least 16 colors. An existing list is
					// overwritten in place, and a null list is created first.
					if (pr_Farbwahl is null)
					{
						pr_Farbwahl = new List<Color>();
						for (int index = 0; index <= 15; index++)
							pr_Farbwahl.Add(tmpField.Farbwahl[index]);
					}
					else
					{
						for (int index = 0; index <= 15; index++)
							pr_Farbwahl[index] = tmpField.Farbwahl[index];
					}

					// The template fonts replace the existing ones.
					pr_Sprache = new List<Font>();
					// The new list holds the template's Font objects themselves, followed by fonts
					// for any further project languages built from RemoteZusatz or the generic
					// sans-serif fallback.
					for (int lp = 0, loopTo = checked(tmpField.Schrift.Count - 1); lp <= loopTo; lp = checked(lp + 1))
						pr_Sprache.Add(tmpField.Schrift[lp]);
					if (GlobalFile.glbProject.LanguageCount > tmpField.Schrift.Count)
					{
						for (int lp = tmpField.Schrift.Count, loopTo = checked(GlobalFile.glbProject.LanguageCount - 1); lp <= loopTo; lp = checked(lp + 1))
						{
							if (GlobalFile.glbProject.RemoteZusatz[lp] != null && !(GlobalFile.glbProject.RemoteZusatz[lp] == string.Empty))
							{
								pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[lp]));
							}
							else
							{
								pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10));
							}
						}
					}

					int slot = 0;
					do
					{
						// Copies the eight symbol text numbers through the template's indexer.
						pr_TextNR[slot] = tmpField[slot];
						slot = checked(slot + 1);
					}
					while (slot <= 7);
					tmpField = null;
				}
				else
				{
					// Defaults without a template are 400 × 40, a 3D border, the grid and the
					// Metallic_2 effect; Mode3D goes through its setter and so marks the project
					// as changed.
					Width = 400;
					Height = 40;
					Mode3D = true;
					pr_Grid = true;
					Effect = FieldEffect.Metallic_2;
				}

				// Sixteen default colors apply only when no list exists yet, for example for a new
				// field without a template.
				if (pr_Farbwahl is null)
					pr_Farbwahl = new List<Color> { Color.Blue, Color.Yellow, Color.OrangeRed, Color.Cyan, Color.Green, Color.Turquoise, Color.Black, Color.Black, Color.Black, Color.Red, Color.Green, Color.LightSalmon, Color.DarkGray, Color.Red, Color.Black, Color.Black };

				// An empty font list receives three 8-point Times New Roman fonts.
				if (pr_Sprache is null || pr_Sprache.Count < 1)
				{
					pr_Sprache.Add(new Font("Times New Roman", 8, FontStyle.Regular));
					pr_Sprache.Add(new Font("Times New Roman", 8, FontStyle.Regular));
					pr_Sprache.Add(new Font("Times New Roman", 8, FontStyle.Regular));
				}
			}
			catch (Exception ex)
			{
			}
		}
	}
}
