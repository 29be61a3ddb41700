/*
 * Models one chart field of a picture as a Windows Forms control: it keeps the chart settings,
 * paints a preview of the chart, and writes HTML and JavaScript for the same chart on the web
 * remote. Most property setters store a value, raise GlobalFile's change flag and call CalcValues.
 * CalcValues fills MessWerte, PercentValues, MaxMessWert and GesamtWert with random values, taking
 * their count from the main address's bit count and the data type. OnPaint reads those arrays, the
 * 16-slot colour table pr_Farbwahl and the per-language font list to draw pie, ring, segment or
 * bar charts, then an optional 3D border. GetHTMLDefinition emits one shared JavaScript class,
 * chartfeld, and GetHTML emits per-field script that creates an instance, copies the same settings
 * and builds one process-value address per chart value, while a SizeChanged handler keeps pie and
 * ring charts square.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using ValvoTra.CustomPropertyGrid;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	/// <summary>
	/// Chart field type; the chart type, label mode, data type and rotation are held as plain ints
	/// whose meanings are the numeric cases tested in OnPaint and in the generated script.
	/// </summary>
	public class Feld_Chart : Feld
	{
		//Enumeration für Diagrammtyp
		public enum _CHART_TYP
		{
			/// <summary>
			/// These numbers are what pr_CHART_TYP stores; OnPaint, the Winkel setter and the
			/// script's chartType switch all test the raw values 0 to 7 rather than these names.
			/// </summary>
			Pie = 0,
			Ring = 1,
			Bar_One_Vertical = 2,
			Bar_One_Horizontal = 3,
			Bar_Bottom_to_Top = 4,
			Bar_Top_to_Bottom = 5,
			Bar_Left_to_Right = 6,
			Bar_Right_to_Left = 7
		}
		/// <summary>
		/// Hidden from the property grid; reads and writes pr_Autosize without raising the change
		/// flag.
		/// </summary>
		[Browsable(false)]
		public virtual bool Auto_Size
		{
			get
			{
				return pr_Autosize;
			}
			set
			{
				pr_Autosize = value;
			}
		}
		/// <summary>
		/// Main address of the chart. Its BitAnzahl decides how many values the chart shows, both
		/// in CalcValues and in GetHTML. The constructor that takes only a picture number does not
		/// set it, which is why the getters below test for null.
		/// </summary>
		private PVADR pr_Adresse;
		/// <summary>
		/// Sixteen colour slots: 0 is the background, 1 the foreground used for label text,
		/// outlines and grid lines, and 2 to 15 are the fourteen series colours; chart value i
		/// takes slot 2 + i % 14.
		/// </summary>
		private CustomColor[] pr_Farbwahl;
		private bool pr_Mode3D;
		private int pr_CHART_TYP;
		/// <summary>
		/// Label rotation code. OnPaint handles 0, 1 and 3 for the segment types and 1, 2 and 3 (as
		/// Winkel − 1) for the vertical bar types; the generated script has cases 0 to 3.
		/// </summary>
		private int pr_Winkel;
		private bool pr_transparent;
		/// <summary>
		/// Data type code: 0 splits the address into 16-bit values, 1 and 2 into 32-bit values;
		/// type 2 also gets decimal places in value labels and a different display format in the
		/// script's initPV.
		/// </summary>
		private int pr_DatenTyp;
		private bool pr_Grid;
		private string pr_Einheit;
		/// <summary>
		/// Label mode: 0 draws no labels, 1 draws each value's percentage share, 2 draws the value
		/// itself; in both cases Einheit is appended.
		/// </summary>
		private int pr_Legende;

		[CustomPropertyGrid.PropertyOrder(1), CustomPropertyGrid.DisplayName("*Adresse"), customCategory("*AdressInfo"), customDescription("*Adresse_desc")]
		public PVADR Adresse
		{
			get
			{
				return pr_Adresse;
			}
			set
			{
				// A value that isValid rejects is dropped without notice and the previous address
				// stays. An accepted value takes over the old address's ArrayIndex, so switching
				// the address keeps the chosen array item; CalcValues then recounts the values
				// from the new bit count.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse)))
				{
					if (pr_Adresse != null)
					{
						value.ArrayIndex = pr_Adresse.ArrayIndex;
					}
					pr_Adresse = value;
					GlobalFile.SetChangeFlag(true);
					CalcValues();
				}
			}
		}

		[CustomPropertyGrid.DisplayName("*Bild_Offset_verwenden"), PropertyOrder(3), customDescription("*Bild_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo")]
		public bool Hauptadresse_Bild_Offset_verwenden
		{
			get
			{
				// The flag is slot 0 of the base-class indexer; this[0] would be the Farbwahl indexer.
				return base[0];
			}
			set
			{
				base[0] = value;
				GlobalFile.SetChangeFlag(true);
				// Mirrors the flag into the address itself; GetHTML reads
				// Adresse.BildOffset_Verwenden to decide whether picture offsets are added to each
				// generated value address.
				pr_Adresse.BildOffset_Verwenden = value;
			}
		}

		[CustomPropertyGrid.PropertyOrder(4), CustomPropertyGrid.DisplayName("*ArrayItem"), customDescription("*ArrayItem_desc"), customCategory("*AdressInfo")]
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
				// Both the address and the requested index are handed to SetArrayGrenzen by
				// reference, so what ends up stored is decided there, not here.
				SetArrayGrenzen(ref pr_Adresse, ref value);
			}
		}

		[CustomPropertyGrid.DisplayName("*Array_Offset_verwenden"), PropertyOrder(5), customDescription("*Array_Offset_verwenden_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*AdressInfo")]
		public bool Hauptadresse_ArrayIndexOffset_Verwenden
		{
			get
			{
				// Without an address the grid shows false.
				if (pr_Adresse != null)
				{
					return pr_Adresse.ArrayIndexOffset_Verwenden;
				}
				return false;
			}
			set
			{
				// Without an address the value is ignored and the change flag is not raised.
				if(pr_Adresse != null)
				{ 
				pr_Adresse.ArrayIndexOffset_Verwenden = value;
				GlobalFile.SetChangeFlag(true);
				}
			}
		}

		/// <summary>
		/// IndexerName gives the indexer the CLR name Farbwahl. It indexes pr_Farbwahl directly, so
		/// valid indices are 0 to 15 and anything else throws; unlike the Farbe_* properties its
		/// setter neither sets Changed nor calls CalcValues.
		/// </summary>
		[IndexerName("Farbwahl"), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Farbwahl"), Browsable(false)]
		public CustomColor this[int Index]
		{
			get
			{
				return pr_Farbwahl[Index];
			}
			set
			{
				pr_Farbwahl[Index] = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.PropertyOrder(15), CustomPropertyGrid.DisplayName("*DatenTypAnzeige"), customDescription("*DatenTypAnzeige_desc"), TypeConverter(typeof(DatenTypAuswahlConverter)), customCategory("*AdressInfo")]
		public int DatenTypAnzeige
		{
			get
			{
				return pr_DatenTyp;
			}
			set
			{
				pr_DatenTyp = value;
				GlobalFile.SetChangeFlag(true);
				// Recalculation is needed because the value count depends on the data type: with
				// BitAnzahl 160, type 0 gives 160 / 16 = 10 values and types 1 or 2 give 160 / 32
				// = 5.
				CalcValues();
			}
		}

		/// <summary>
		/// In OnPaint this flag moves the centre of the pie and ring shadow pass and adds the
		/// bevelled border; GetHTML passes it on as border3D.
		/// </summary>
		[CustomPropertyGrid.PropertyOrder(16), CustomPropertyGrid.DisplayName("*3DRahmen"), customDescription("*3DRahmen_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung")]
		public bool Mode3D
		{
			get
			{
				return pr_Mode3D;
			}
			set
			{
				pr_Mode3D = value;
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
		}

		/// <summary>
		/// No range check: a value outside 0 to 7 makes OnPaint draw no chart, only background and
		/// border. Setting it does not re-run the Winkel rule, so a rotation stored earlier
		/// survives a type change.
		/// </summary>
		[PropertyOrder(17), CustomPropertyGrid.DisplayName("*ChartType"), customDescription("*ChartType_desc"), TypeConverter(typeof(CHART_TYP_Converter)), customCategory("*Darstellung")]
		public virtual int CHART_TYP
		{
			get
			{
				return pr_CHART_TYP;
			}
			set
			{
				pr_CHART_TYP = value;
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
		}

		/// <summary>
		/// Only the bar types 4 to 7 draw grid lines, one every 20 pixels, both in OnPaint and in
		/// the script, where gridSize is 20.
		/// </summary>
		[PropertyOrder(18), CustomPropertyGrid.DisplayName("*DBReport_ShowGrid"), customDescription("*DBReport_ShowGrid_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung")]
		public bool Grid
		{
			get
			{
				return pr_Grid;
			}
			set
			{
				pr_Grid = value;
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
		}

		[PropertyOrder(19), CustomPropertyGrid.DisplayName("*Legend_Show"), customDescription("*Legend_Show_desc"), TypeConverter(typeof(CHART_Legend_Converter)), customCategory("*Darstellung")]
		public int Legende
		{
			get
			{
				return pr_Legende;
			}
			set
			{
				// Labels are built at paint time from the current arrays, so this setter has no
				// need to call CalcValues.
				pr_Legende = value;
				GlobalFile.SetChangeFlag(true);
			}
		}
		[PropertyOrder(20), CustomPropertyGrid.DisplayName("*Chart_Measurement_unit"), customDescription("*Chart_Measurement_unit_desc"), customCategory("*Darstellung")]
		public string Einheit
		{
			get
			{
				// The constructors initialise pr_Einheit to an empty string, so TrimEnd has a
				// string to work on; the value is trimmed on the way in and again on the way out.
				return pr_Einheit.TrimEnd();
			}
			set
			{
				pr_Einheit = value.TrimEnd();
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
		}

		/// <summary>
		/// The getter always returns "..."; the FontSelector editor attached here opens from that
		/// grid cell, while the fonts themselves are read and written through Schrift.
		/// </summary>
		[CustomPropertyGrid.DisplayName("*Font"), PropertyOrder(21), customDescription("*Font_desc"), Editor(typeof(ValvoTra.CustomPropertyGrid.FontSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung")]
		public string Fonts
		{
			get
			{
				return "...";
			}
		}
		[Browsable(false)]
		public System.Collections.Generic.List<Font> Schrift
		{
			// Same list as pr_Sprache: one font per project language, indexed by AktuelleSprache
			// when painting and by the web-remote language setting in GetHTML.
			get
			{
				return pr_Sprache;
			}
			set
			{
				pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
		}
		[CustomPropertyGrid.PropertyOrder(22), CustomPropertyGrid.DisplayName("*Rotation"), customDescription("*Rotation_desc"), TypeConverter(typeof(RotationConverter_ohne_180)), customCategory("*Darstellung")]
		public virtual int Winkel
		{
			get
			{
				return pr_Winkel;
			}
			set
			{
				// Pie, ring, the one-segment horizontal type and the left/right bar types always
				// store 0. For types 2, 4 and 5 a request for 2 returns early and keeps the
				// previous value, without raising the change flag. Any other type stores the value
				// unchanged. Example: on a pie chart, setting 3 stores 0; on type 4, setting 2
				// leaves the old rotation in place.
				switch (CHART_TYP)
				{
					case 0:
					case 1:
					case 3:
					case 6:
					case 7:
						value = 0;
						break;
					case 2:
					case 4:
					case 5:
						if (value == 2)
							return;
						break;
				}
				pr_Winkel = value;
				GlobalFile.SetChangeFlag(true);
				CalcValues();
			}
}
		/// <summary>
		/// Slot 0. Besides the change flag the colour setters also set Changed. OnPaint uses this
		/// colour for the background effect and the Clear calls, and FillEffectRectangle receives
		/// it as the second colour of every bar.
		/// </summary>
		[PropertyOrder(30), customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*BackColor"), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Hintergrund
		{
			get
			{
				return pr_Farbwahl[0];
			}
			set
			{
				pr_Farbwahl[0] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		/// <summary>
		/// Slot 1, used for label text, bar outlines, grid lines and the script's fg_color.
		/// </summary>
		[CustomPropertyGrid.DisplayName("*ForeColor"), PropertyOrder(31), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Vordergrund
		{
			get
			{
				return pr_Farbwahl[1];
			}
			set
			{
				pr_Farbwahl[1] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		/// <summary>
		/// Series colours Farbe_Wert1 to Farbe_Wert14 live in slots 2 to 15. Chart value i uses
		/// Farbe_Wert(i % 14 + 1), so the fifteenth value is drawn in Farbe_Wert1 again.
		/// </summary>
		[CustomPropertyGrid.DisplayName("*Farbe_wert1"), PropertyOrder(32), customCategory("*Darstellung"), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert1
		{
			get
			{
				return pr_Farbwahl[2];
			}
			set
			{
				pr_Farbwahl[2] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert2"), PropertyOrder(33), customCategory("*Darstellung"), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert2
		{
			get
			{
				return pr_Farbwahl[3];
			}
			set
			{
				pr_Farbwahl[3] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert3"), PropertyOrder(34), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert3
		{
			get
			{
				return pr_Farbwahl[4];
			}
			set
			{
				pr_Farbwahl[4] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert4"), PropertyOrder(35), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert4
		{
			get
			{
				return pr_Farbwahl[5];
			}
			set
			{
				pr_Farbwahl[5] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert5"), PropertyOrder(36), customCategory("*Darstellung"), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert5
		{
			get
			{
				return pr_Farbwahl[6];
			}
			set
			{
				pr_Farbwahl[6] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert6"), PropertyOrder(37), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert6
		{
			get
			{
				return pr_Farbwahl[7];
			}
			set
			{
				pr_Farbwahl[7] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert7"), PropertyOrder(38), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert7
		{
			get
			{
				return pr_Farbwahl[8];
			}
			set
			{
				pr_Farbwahl[8] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert8"), PropertyOrder(39), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert8
		{
			get
			{
				return pr_Farbwahl[9];
			}
			set
			{
				pr_Farbwahl[9] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert9"), PropertyOrder(40), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert9
		{
			get
			{
				return pr_Farbwahl[10];
			}
			set
			{
				pr_Farbwahl[10] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert10"), PropertyOrder(41), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert10
		{
			get
			{
				return pr_Farbwahl[11];
			}
			set
			{
				pr_Farbwahl[11] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert11"), PropertyOrder(42), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert11
		{
			get
			{
				return pr_Farbwahl[12];
			}
			set
			{
				pr_Farbwahl[12] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*Farbe_wert12"), PropertyOrder(43), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert12
		{
			get
			{
				return pr_Farbwahl[13];
			}
			set
			{
				pr_Farbwahl[13] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}
		[CustomPropertyGrid.DisplayName("*Farbe_wert13"), PropertyOrder(44), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert13
		{
			get
			{
				return pr_Farbwahl[14];
			}
			set
			{
				pr_Farbwahl[14] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		/// <summary>
		/// Slot 15, the last series colour; GetHTML writes it to colors[13] and darkenedColors[13].
		/// </summary>
		[CustomPropertyGrid.DisplayName("*Farbe_wert14"), PropertyOrder(45), Editor(typeof(ValvoTra.CustomPropertyGrid.CustomColorSelector), typeof(System.Drawing.Design.UITypeEditor)), customCategory("*Darstellung"), TypeConverter(typeof(CustomColorConverter))]
		public CustomColor Farbe_Wert14
		{
			get
			{
				return pr_Farbwahl[15];
			}
			set
			{
				pr_Farbwahl[15] = value;
				GlobalFile.SetChangeFlag(true);
				Changed = true;
				CalcValues();
			}
		}

		[CustomPropertyGrid.DisplayName("*BackgrndTransparent"), PropertyOrder(99), customDescription("*BackgrndTransparent_desc"), TypeConverter(typeof(BooleanConverter)), customCategory("*Darstellung")]
		public virtual bool Transparent
		{
			get
			{
				return pr_transparent;
			}
			set
			{
				// Only an actual change is stored, so re-selecting the same value leaves the
				// change flag untouched. While true, OnPaint skips DrawEffect and the Clear calls
				// and sets BackColor to Color.Transparent.
				if (value != pr_transparent)
				{
					pr_transparent = value;
					GlobalFile.SetChangeFlag(true);
					CalcValues();
				}
			}
		}

		/// <summary>
		/// One decimal per chart value; only the first MesswertAnzahl entries are meaningful in an
		/// array of MaxMesswertAnzahl + 1 = 257 entries.
		/// </summary>
		private decimal[] MessWerte;
		/// <summary>
		/// Each value's share of GesamtWert in percent; pie angles are 360 × share / 100 and
		/// segment lengths are share / 100 × size.
		/// </summary>
		private decimal[] PercentValues;
		/// <summary>
		/// Largest value, used to scale bars so that a value equal to it fills the whole length.
		/// </summary>
		private decimal MaxMessWert;
		private decimal GesamtWert;
		/// <summary>
		/// Count of chart values derived from BitAnzahl; CalcValues refreshes the arrays only when
		/// it lies between 1 and 255.
		/// </summary>
		private int MesswertAnzahl;
		private const int MaxMesswertAnzahl = 256;
		/// <summary>
		/// Degrees-to-radians factor (π / 180) used by FillPie and FillRingPie, whose angles are
		/// given in degrees.
		/// </summary>
		public static float ANGLE_MULTIPLY = 0.017453292f;

		/// <summary>
		/// Set while OnPaint is running so that a nested paint request returns at once.
		/// </summary>
		private bool nq;
		/// <summary>
		/// False until CheckSize has stored a first size for a pie or ring chart.
		/// </summary>
		private bool nu;
		#region  Feld_Chart 

		//Konstruktor 
		public Feld_Chart(int pic) : base()
		{
			// Attaches the size handler first so later resizes keep pie and ring charts square.
			// This constructor sets up only the arrays and BildNr; colour slots, pr_Adresse, fonts
			// and the defaults template are not applied.
			SizeChanged += Feld_Chart_SizeChanged;
			// The index expression evaluates to 16, one entry per colour slot 0 to 15.
			pr_Farbwahl = new CustomColor[16 * (1 - 1 + 1) - 1 + 0 + 1];
			pr_Grid = false;
			pr_Einheit = "";

			// Allocated in every constructor because CalcValues and OnPaint index these arrays
			// without null checks.
			MessWerte = new decimal[MaxMesswertAnzahl + 1];
			PercentValues = new decimal[MaxMesswertAnzahl + 1];
			BildNr = pic;
		}

		//Konstruktor 
		public Feld_Chart() : base()
		{
			SizeChanged += Feld_Chart_SizeChanged;
			pr_Farbwahl = new CustomColor[16 * (1 - 1 + 1) - 1 + 0 + 1];
			pr_Grid = false;
			pr_Einheit = "";

			MessWerte = new decimal[MaxMesswertAnzahl + 1];
			PercentValues = new decimal[MaxMesswertAnzahl + 1];

			FeldName = String.Empty;
			Layer = 0;
			// The default address; CalcValues turns its BitAnzahl into the value count, for
			// example 80 bits at data type 0 would give 80 / 16 = 5 values.
			pr_Adresse = new PVADR(0, 0, 0, 80, 0);
			// Gives each of the 16 slots a default CustomColor so ToColor can be called on every
			// slot before a template is applied.
			int C1 = 0;
			do
			{
				pr_Farbwahl[C1] = new CustomColor();
				C1 += 1;
			} while (!(C1 > 15));
			for (int i = 0; i <= Schrift.Count - 1; i += 1)
				pr_Sprache.Add(Schrift[i]);

			// Pads the font list up to the project's language count: for each missing language the
			// font named in RemoteZusatz is used when that entry is set, otherwise 10 pt generic
			// sans serif. Example: two fonts and LanguageCount 4 append fonts for indices 2 and 3.
			if (GlobalFile.glbProject.LanguageCount > Schrift.Count)
			{
				for (int i = Schrift.Count; i <= GlobalFile.glbProject.LanguageCount - 1; i += 1)
					//Französisch und Italienisch werden beim Laden der Version 9.7 nach M1 noch nicht geladen						
					if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != String.Empty)
						pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
					else
						pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
			}

			// Applies the stored defaults for chart fields, including chart type and size because
			// existingField is false, then fills the value arrays. If either step throws, the
			// field keeps the colours, fonts and address set above.
			try
			{
				setViewSettings(GlobalFile.fieldDefaults[36]);
				CalcValues();
			}
			catch (System.Exception)
			{
				//*** default im ctor gescheitert!
			}
		}
		//OldToNew
		//Konstruktor 

		public Feld_Chart(cOldFeldDaten f) : base()
		{
			// Builds the field from a cOldFeldDaten record. Many assignments below go through
			// property setters, so they run CalcValues and raise the change flag, and their order
			// matters where one setter reads another property.
			SizeChanged += Feld_Chart_SizeChanged;
			pr_Farbwahl = new CustomColor[16 * (1 - 1 + 1) - 1 + 0 + 1];
			pr_Grid = false;
			pr_Einheit = "";

			MessWerte = new decimal[MaxMesswertAnzahl + 1];
			PercentValues = new decimal[MaxMesswertAnzahl + 1];

			int C1 = 0;
			// Set first because the Winkel setter below decides from CHART_TYP which rotations it
			// accepts.
			CHART_TYP = f.FüNull;
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd();
			// Combines two text parameters as 256 × part 5 + part 4; for example 1 and 10 give
			// 266.
			InfoText = (MaxMesswertAnzahl * f.get_TextPara(5)) + f.get_TextPara(4);
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			isMarkiert = false;
			BildNr = f.BildNr;

			// A layer outside 0 to 15 falls back to layer 0.
			if (f.Layer >= 0 && f.Layer <= 15)
				Layer = f.Layer;
			else
				Layer = 0;

			isFixed = f.Fixed;
			RoundCorners = f.RoundCorners;
			Effect = (FieldEffect)f.Effect;
			FieldgroupableBlocked = true;

			// Assigning through the Adresse setter runs the isValid check. If the address is
			// rejected, the zero address set here stays and takes the ArrayIndex.
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			Adresse = new PVADR(Convert.ToInt32(f.Adresse1), Convert.ToInt32(f.Adresse2), Convert.ToInt32(f.Adresse3), f.Adresse4, 0);
			Adresse.ArrayIndex = f.ArrayItem;
			DatenTypAnzeige = Convert.ToInt32(f.Offset);

			Mode3D = f.D3Darst != 0;
			Einheit = f.Aufruf;
			// Runs the Winkel setter's per-type rule with the chart type already set above.
			Winkel = f.Winkel;
			Legende = f.EinFeld;

			//Farben im Array speichern
			for (C1 = 0; C1 <= 15; C1 += 1)
			{
				Color c = default(Color);
				// Color.FromArgb splits the raw value into alpha, red, green and blue; the
				// CustomColor is then built with alpha fixed at 255 and the components passed as
				// B, G, R, the reverse of the order they were decoded in.
				c = Color.FromArgb(Convert.ToInt32(f[C1]));
				//Color überträg die Werte anders in den int-Wert, als dies von der MFC / VC++ gemacht wurde.
				//Hier wird die korrekte Konvertierung ausgeführt.
				pr_Farbwahl[C1] = new CustomColor(255, c.B, c.G, c.R);
			}

			//Hintergrund und Vordergrund setzen
			this.BackColor = this[0].ToColor();
			((PictureBox)this).ForeColor = this[1].ToColor();

			// The record carries three fonts, taken as languages 0 to 2.
			for (C1 = 0; C1 <= 2; C1 += 1)
				pr_Sprache.Add(f.getFont(C1));

			// Any further languages get 10 pt generic sans serif: with LanguageCount 5 the loop
			// runs for C1 = 0 and 1, giving five fonts in total.
			if (GlobalFile.glbProject.LanguageCount > 3)
			{
				for (C1 = 0; C1 <= GlobalFile.glbProject.LanguageCount - 4; C1 += 1)
					pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
			}

			// Bit 5 of text parameter 0 turns the grid on through its setter; bit 6 sets
			// transparency directly on the field, bypassing the Transparent setter and its
			// CalcValues call.
			if (GlobalFile.IsBit16(f.get_TextPara(0), 5))
				Grid = true;
			if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
				pr_transparent = true;

			BildOffsetVerwenden = Convert.ToInt16(f.Bild_Offset_verwenden);
			// Runs last, so SetArrayGrenzen sees the final address and may replace the ArrayIndex
			// assigned from f.ArrayItem above.
			Hauptadresse_ArrayIndex = f.Offset_Array;
		}
		#endregion

		//Rechnet alle benötigten Werte aus
		private void CalcValues()
		{
			// Builds the preview data. The value count is BitAnzahl / 16 for data type 0 or / 32
			// for types 1 and 2; each value is a random number from Rnd, then maximum, sum and
			// percent shares follow. Example: BitAnzahl 64 at type 0 gives 4 values; for 10, 20,
			// 30 and 40 the sum is 100, the maximum 40 and the shares 10, 20, 30 and 40 percent.
			// Any exception is swallowed, leaving the arrays as far as they were written.
			decimal tempVal = 0;

			try
			{
				if (pr_Adresse != null)
				{
					// Data types other than 0, 1 or 2 leave MesswertAnzahl at its last value.
					switch (pr_DatenTyp)
					{
						case 0:
							MesswertAnzahl = pr_Adresse.BitAnzahl / 16;
							break;
						case 1:
						case 2:
							MesswertAnzahl = pr_Adresse.BitAnzahl / 32;
							break;
					}

					// A count of 0, or of 256 and above, leaves the arrays untouched.
					if ((MesswertAnzahl > 0) & (MesswertAnzahl < MaxMesswertAnzahl))
					{
						for (int i = 0; i <= MesswertAnzahl - 1; i += 1)
						{
							switch (pr_DatenTyp)
							{
								case 0:
									// Rnd returns a number in [0, 1), so type 0 yields integers 1
									// to 32000, type 1 integers 1 to 320000, and type 2 a fraction
									// from 0 up to but excluding 1000.
									tempVal = Convert.ToDecimal(System.Math.Round(Conversion.Int((32000 * Microsoft.VisualBasic.VBMath.Rnd()) + 1)));
									break;
								case 1:
									tempVal = Convert.ToDecimal(Conversion.Int(Conversion.Int((320000 * Microsoft.VisualBasic.VBMath.Rnd()) + 1)));
									break;
								case 2:
									tempVal = Convert.ToDecimal(1000 * Microsoft.VisualBasic.VBMath.Rnd());
									break;
							}
							MessWerte[i] = tempVal;
						}
						// Both are reset so a call never mixes in results of an earlier one;
						// starting the maximum at 0 works because every generated value is at
						// least 0.
						GesamtWert = 0;
						MaxMessWert = 0;
						for (int i = 0; i <= MesswertAnzahl - 1; i += 1)
						{
							if (MessWerte[i] > MaxMessWert)
								MaxMessWert = MessWerte[i];
							GesamtWert += MessWerte[i];
						}
						// Example: values 10 and 30 give a total of 40 and shares of 25 and 75.
						for (int i = 0; i <= MesswertAnzahl - 1; i += 1)
							PercentValues[i] = (MessWerte[i] / GesamtWert) * new decimal(100.0);
					}
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Paints in layers: background effect or transparency, the current language font, optional
		/// grid, the chart selected by CHART_TYP, the optional 3D border, and finally base.OnPaint.
		/// Any exception in these steps ends the paint early and clears the reentrancy flag.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe)
		{
			Font FeldFont = default(Font);
			// Checking and setting nq happen under one lock, so of two overlapping paint calls
			// only one draws; nq is cleared at the end of the try block and in its catch.
			lock (this)
			{
				if (nq)
					return;
				nq = true;
			}
			SetRegion();
			try
			{
				Graphics gr = pe.Graphics;
				pe.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

				//Hintergrund zeichnen
				if (Transparent)
					this.BackColor = Color.Transparent;
				else
				{
					// With transparency off, the effect painter draws the background from slot 0
					// and slot 1.
					DrawEffect(ref gr, Effect, this.Width, this.Height, this[0].ToColor(), this[1].ToColor());
				}

				//Vordergrund färben
				((PictureBox)this).ForeColor = this[8].ToColor();

				try
				{
					// AktuelleSprache can lie outside the font list; the exception is ignored and
					// the bold 10 pt fallback font below is used instead.
					FeldFont = pr_Sprache[GlobalFile.glbProject.AktuelleSprache];
				}
				catch
				{
				}

				if (FeldFont == null)
				{
					FeldFont = new Font("Times New Roman", 10, FontStyle.Bold);
				}

				//Grid zeichnen
				if (Grid)
				{
					// Lines are spaced 20 pixels apart from the edge the bars grow from. Example
					// with Height 100: type 4 draws at y = 99, 79, 59, 39 and 19; type 5 at y = 0,
					// 20, 40, 60, 80 and 100.
					switch (CHART_TYP)
					{
						case 4: //Bar_Bottom_to_Top
							for (int k = Height - 1; k >= 0; k += -20)
							{
								pe.Graphics.DrawLine(new Pen(pr_Farbwahl[1].ToColor()), 0, k, Width, k);
							}
							break;
						case 5: //Bar_Top_to_Bottom
							for (int k = 0; k <= Height; k += 20)
							{
								pe.Graphics.DrawLine(new Pen(pr_Farbwahl[1].ToColor()), 0, k, Width, k);
							}
							break;
						case 6: //Bar_Left_to_Right
							for (int k = 0; k <= Width; k += 20)
							{
								pe.Graphics.DrawLine(new Pen(pr_Farbwahl[1].ToColor()), k, 0, k, Height);
							}
							break;
						case 7: //Bar_Right_to_Left
							for (int k = Width - 1; k >= 0; k += -20)
							{
								pe.Graphics.DrawLine(new Pen(pr_Farbwahl[1].ToColor()), k, 0, k, Height);
							}
							break;
					}
				}

				//Chart/Diagramm zeichnen
				switch (CHART_TYP)
				{
					// Drawn in two passes: first a shadow copy with every series colour halved (R
					// 200 becomes 100), centred at (Width/2 + 1, Height/2 + 5), or at (Width/2,
					// Height/2 + 2) in 3D mode; then the real slices at (Width/2, Height/2 − 1).
					// The radius is always Width/2 − 5, so the shadow shows below the pie.
					case 0: //Pie
						if (MesswertAnzahl > 0)
						{
							// Clear fills the whole surface, so it runs only when neither
							// transparency nor an effect background has to be kept.
							if (!Transparent && Effect == 0)
							    pe.Graphics.Clear(Farbe_Hintergrund.ToColor());
							float startWinkel = 0;
							float sektorWinkel = 0;
							int C1 = 0;
							for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
								// Series colours repeat every 14 values: value 14 uses slot 2
								// again.
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();
								col = Color.FromArgb(255, Convert.ToInt32(System.Math.Round(col.R / 2.0)), Convert.ToInt32(System.Math.Round(col.G / 2.0)), Convert.ToInt32(System.Math.Round(col.B / 2.0)));
								int Xa = Convert.ToInt32(System.Math.Round((this.Width / 2.0) + 1));
								int Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) + 5));
								int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								if (pr_Mode3D)
								{
									Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
									Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) + 2));
									hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								}
								this.FillPie(ref gr, new SolidBrush(col), Xa, Yb, hB, startWinkel, startWinkel + sektorWinkel, false);
								// Each following slice starts 0.1 degree early, so neighbours
								// overlap slightly. Example: shares 25 and 75 give 90 and 270
								// degrees, and the second slice starts at 89.9.
								startWinkel = startWinkel + (sektorWinkel - 0.1f);
							}

							startWinkel = 0;
							sektorWinkel = 0;
							for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();

								int Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
								int Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) - 1));
								int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								this.FillPie(ref gr, new SolidBrush(col), Xa, Yb, hB, startWinkel, startWinkel + sektorWinkel, false);

								startWinkel = startWinkel + (sektorWinkel - 0.1f);
							}

							// Labels sit on the middle angle of each slice at three quarters of
							// the radius, centred by subtracting half the text width and raised 8
							// pixels. Example: Width 200 gives centre x 100 and radius 95, so at a
							// middle angle of 45 degrees the anchor is x = 100 + cos 45° × 71.25 ≈
							// 150 before half the text width is subtracted.
							if (Legende > 0)
							{
								startWinkel = 0;
								sektorWinkel = 0;
								for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
								{
									sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
									string beschriftung = "";
									if (Legende == 1)
										beschriftung = Strings.Format(PercentValues[C1], "0.0");
									if (Legende == 2)
									{
										// For label mode 2 the raw value is shown, with two
										// decimals for data type 2 and none otherwise.
										if (pr_DatenTyp == 2)
											beschriftung = Strings.Format(MessWerte[C1], "0.00");
										else
											beschriftung = Strings.Format(MessWerte[C1], "0");
									}

									beschriftung = beschriftung + Strings.RTrim(Einheit);

									int Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
									int Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) - 1));
									int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
									// (2π / 360) converts the degree angle to radians for Math.Cos
									// and Math.Sin.
									int lRX = Convert.ToInt32(System.Math.Round(Xa + (System.Math.Cos(((startWinkel + (sektorWinkel / 2)) * ((System.Math.PI * 2) / 360))) * ((hB / 4.0) * 3))));
									SizeF sF = pe.Graphics.MeasureString(beschriftung, FeldFont);
									lRX = Convert.ToInt32(System.Math.Round((double)(lRX - (sF.Width / 2))));
									int lRY = Convert.ToInt32(System.Math.Round(Yb + (System.Math.Sin(((startWinkel + (sektorWinkel / 2)) * ((System.Math.PI * 2) / 360))) * ((hB / 4.0) * 3) - 8)));
                                    pe.Graphics.DrawString(beschriftung, FeldFont, new SolidBrush(pr_Farbwahl[1].ToColor()), (float)lRX, (float)lRY); 

									startWinkel = startWinkel + (sektorWinkel - 0.1f);
								}
							}
						}
						break;
					// Same structure as the pie, with a halved-colour shadow pass, the real pass
					// and optional labels, but drawn with FillRingPie, with the real pass centred
					// at Height/2 and labels raised 5 pixels instead of 8.
					case 1: //Ring
						if (MesswertAnzahl > 0)
						{
							if (!Transparent && Effect == 0)
							    pe.Graphics.Clear(Farbe_Hintergrund.ToColor());
							float startWinkel = 0;
							float sektorWinkel = 0;
							int C1 = 0;
							for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();
								col = Color.FromArgb(255, Convert.ToInt32(System.Math.Round(col.R / 2.0)), Convert.ToInt32(System.Math.Round(col.G / 2.0)), Convert.ToInt32(System.Math.Round(col.B / 2.0)));
								int Xa = Convert.ToInt32(System.Math.Round((this.Width / 2.0) + 1));
								int Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) + 5));
								int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								if (pr_Mode3D)
								{
									Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
									Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) + 2));
									hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								}
								this.FillRingPie(ref gr, new SolidBrush(col), Xa, Yb, hB, startWinkel, startWinkel + sektorWinkel, false);
								startWinkel = startWinkel + (sektorWinkel - 0.1f);
							}

							startWinkel = 0;
							sektorWinkel = 0;
							for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();

								int Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
								int Yb = Convert.ToInt32(System.Math.Round(this.Height / 2.0));
								int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
								this.FillRingPie(ref gr, new SolidBrush(col), Xa, Yb, hB, startWinkel, startWinkel + sektorWinkel, false);

								startWinkel = startWinkel + (sektorWinkel - 0.1f);
							}

							if (Legende > 0)
							{
								startWinkel = 0;
								sektorWinkel = 0;
								for (C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
								{
									sektorWinkel = Convert.ToSingle(360 * (PercentValues[C1] / 100));
									string beschriftung = "";
									if (Legende == 1)
										beschriftung = Strings.Format(PercentValues[C1], "0.0");
									if (Legende == 2)
									{
										if (pr_DatenTyp == 2)
											beschriftung = Strings.Format(MessWerte[C1], "0.0");
										else
											beschriftung = Strings.Format(MessWerte[C1], "0");
									}

									beschriftung = beschriftung + Strings.RTrim(Einheit);

									int Xa = Convert.ToInt32(System.Math.Round(this.Width / 2.0));
									int Yb = Convert.ToInt32(System.Math.Round((this.Height / 2.0) - 1));
									int hB = Convert.ToInt32(System.Math.Round((this.Width / 2.0) - 5));
									int lRX = Convert.ToInt32(System.Math.Round(Xa + (System.Math.Cos(((startWinkel + (sektorWinkel / 2)) * ((System.Math.PI * 2) / 360))) * (hB / 4.0) * 3)));
									SizeF sF = pe.Graphics.MeasureString(beschriftung, FeldFont);
									lRX = Convert.ToInt32(System.Math.Round((double)(lRX - (sF.Width / 2))));
									int lRY = Convert.ToInt32(System.Math.Round(Yb + (System.Math.Sin(((startWinkel + (sektorWinkel / 2)) * ((System.Math.PI * 2) / 360))) * (hB / 4.0) * 3) - 5));
                                    pe.Graphics.DrawString(beschriftung, FeldFont, new SolidBrush(pr_Farbwahl[1].ToColor()), (float)lRX, (float)lRY); 
									startWinkel = startWinkel + (sektorWinkel - 0.1f);
								}
							}
						}
						break;
					// One bar split into segments: each value takes its percentage share of the
					// width (type 2) or of the height (type 3), and segments follow each other
					// from the left or top edge. Example: Width 200 and shares 25 and 75 give a
					// segment 50 wide at x 0 and one 150 wide at x 50.
					case 2:
					case 3: //Bar_One_Vertical, Bar_One_Horizontal
						if (MesswertAnzahl > 0)
						{
							int lRX = 0;
							int lRY = 0;
							int bL = 0;
							int bH = 0;

							for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								// Subtracting 2 maps type 2 to case 0 and type 3 to case 1.
								switch (CHART_TYP - 2)
								{
									case 0: //Bar_One_Vertical
										       //Säulen
										bL = Convert.ToInt32(PercentValues[C1] / 100 * Width);
										lRY = 0;
										bH = Height;
										break;
									case 1: //Bar_One_Horizontal
										       //Balken
										lRX = 0;
										bL = Width;
										bH = Convert.ToInt32(PercentValues[C1] / 100 * Height);
										break;
								}

								// The rectangle is built before the running start is advanced, so
								// each segment starts where the previous one ended.
								Rectangle R1 = new Rectangle(lRX, lRY, bL, bH);

								switch (CHART_TYP - 2)
								{
									case 0: //Bar_One_Vertical
										lRX = lRX + bL;
										break;
									case 1: //Bar_One_Horizontal
										lRY = lRY + bH;
										break;
								}
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();
								// Without an effect the segment is a plain fill; otherwise
								// FillEffectRectangle shades it, with the background colour from
								// slot 0 as second colour.
								if (Effect == 0)
									pe.Graphics.FillRectangle(new SolidBrush(col), R1);
								else
									FillEffectRectangle(pe.Graphics, R1, col, pr_Farbwahl[0].ToColor(), Effect, CHART_TYP);
							}
							//Index
							if (Legende > 0)
							{
								// Labels walk the segments again from the start, recomputing each
								// segment's width or height.
								lRX = 0;
								bL = 0;
								lRY = 0;
								bH = 0;
								int tX = 0;
								int tY = 0;
								for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
								{
									string beschriftung = "";
									if (Legende == 1)
										beschriftung = Strings.Format(PercentValues[C1], "0.0");
									if (Legende == 2)
									{
										if (pr_DatenTyp == 2)
											beschriftung = Strings.Format(MessWerte[C1], "0.0");
										else
											beschriftung = Strings.Format(MessWerte[C1], "0");
									}

									beschriftung = beschriftung + Strings.RTrim(Einheit);

									SizeF sF = pe.Graphics.MeasureString(beschriftung, FeldFont);
									switch (CHART_TYP - 2)
									{
										case 0: //Bar_One_Vertical
											// For rotations 1 and 3 the text is turned, so its
											// measured width and height swap roles along the axes.
											// Example for rotation 0: a segment at x 50 that is
											// 150 wide, with text 30 wide, gives tX = 50 + (150 −
											// 30) / 2 = 110.
											switch (Winkel)
											{
												case 0:
													bL = Convert.ToInt32(PercentValues[C1] / 100 * Width);
													tX = Convert.ToInt32(System.Math.Round(lRX + (bL - sF.Width) / 2.0));
													lRX = lRX + bL;
													tY = Convert.ToInt32(System.Math.Round((this.Height - sF.Height) / 2.0));
													break;
												case 1:
													bL = Convert.ToInt32(PercentValues[C1] / 100 * Width);
													tX = Convert.ToInt32(System.Math.Round(lRX + (bL - sF.Height) / 2.0));
													lRX = lRX + bL;
													tY = Convert.ToInt32(System.Math.Round((this.Height + sF.Width) / 2.0));
													break;
												case 3:
													bL = Convert.ToInt32(PercentValues[C1] / 100 * Width);
													tX = Convert.ToInt32(System.Math.Round(lRX + (bL + sF.Height) / 2.0));
													lRX = lRX + bL;
													tY = Convert.ToInt32(System.Math.Round((this.Height - sF.Width) / 2.0));
													break;
											}
											break;
										case 1: //Bar_One_Horizontal
											tX = Convert.ToInt32(System.Math.Round((this.Width - sF.Width) / 2.0));
											bH = Convert.ToInt32(PercentValues[C1] / 100 * Height);
											tY = Convert.ToInt32(System.Math.Round(lRY + (bH - sF.Height) / 2.0));
											lRY = lRY + bH;
											break;
									}

									// These clamps keep the text inside the control; each rotation
									// tests the extent the text has along x.
									if (Winkel == 0)
									{
										if (tX + sF.Width > this.Width)
											tX = Convert.ToInt32(System.Math.Round(this.Width - sF.Width));
										if (tY < 1)
											tY = 1;
									}
									if (Winkel == 1)
									{
										if (tX + sF.Height > this.Width)
											tX = Convert.ToInt32(System.Math.Round(this.Width - sF.Height));
										if (tX < 1)
											tX = 1;
									}
									if (Winkel == 3)
									{
										if (tX > this.Width)
											tX = this.Width;
										if (tX - sF.Height < 1)
											tX = Convert.ToInt32(System.Math.Round(sF.Height));
									}
									// Whatever the rotation, a label running past the bottom is
									// moved up by its height.
									if (tY + sF.Height > this.Height)
										tY = Convert.ToInt32(System.Math.Round(this.Height - sF.Height));


									if (Winkel == 0)
                                        pe.Graphics.DrawString(beschriftung, FeldFont, new SolidBrush(pr_Farbwahl[1].ToColor()), (float)tX, (float)tY);
									else
									{
										// DrawStringRotated takes the font by reference; whatever
										// font it hands back is written into the current
										// language's slot of pr_Sprache.
										Font RotFont = pr_Sprache[GlobalFile.glbProject.AktuelleSprache];
										DrawStringRotated(ref gr, beschriftung, tX, tY, pr_Farbwahl[1].ToColor(), ref RotFont, Winkel);
										pr_Sprache[GlobalFile.glbProject.AktuelleSprache] = RotFont;
									}
								}
							}
						}
						break;

					// Bars grow from the bottom (type 4) or from the top (type 5) and are scaled
					// so the largest value fills the height. Each bar gets a column Width / count
					// wide and is drawn 6 pixels narrower. Example: Width 200 and 4 values give
					// columns of 50 and bars 44 wide.
					case 4:
					case 5: //Bar_Bottom_to_Top, Bar_Top_to_Bottom
						if (MesswertAnzahl > 0)
						{
							int lRX = 0;
							int lRY = 0;
							int bH = 0;
							int Breite = Convert.ToInt32(System.Math.Round((double)this.Width / MesswertAnzahl));
							int Abstand = 6;
							Pen myPen = new Pen(pr_Farbwahl[1].ToColor(), 1);

							for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								switch (CHART_TYP - 4)
								{
									case 0: //Bar_Bottom_to_Top
										// Example with Height 100 and a value half the maximum:
										// type 4 gives lRY = 100 − 50 − 1 = 49 and bH 99, which
										// the clamp below cuts to 50; type 5 gives lRY 0 and bH =
										// 50 − 1 = 49.
										lRY = Convert.ToInt32(this.Height - MessWerte[C1] / MaxMessWert * this.Height - 1);
										bH = this.Height - 1;
										break;
									case 1: //Bar_Top_to_Bottom
										lRY = 0;
										bH = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
										break;
								}
								// The clamps keep the rectangle between the top edge and Height −
								// 1.
								if (lRY < 0)
									lRY = 0;
								if (bH > this.Height - 1 - lRY)
									bH = this.Height - 1 - lRY;

								Rectangle R1 = new Rectangle(lRX, lRY, Breite - Abstand, bH);
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();
								if (Effect == 0)
									pe.Graphics.FillRectangle(new SolidBrush(col), R1);
								else
									FillEffectRectangle(pe.Graphics, R1, col, pr_Farbwahl[0].ToColor(), Effect, CHART_TYP);
								// Every bar gets an outline in the foreground colour, with or
								// without effect.
								pe.Graphics.DrawRectangle(myPen, R1);
								lRX = lRX + Breite;
							}
							//Index
							if (Legende > 0)
							{
								// Label positions redo the bar geometry with slightly different
								// offsets than the bars themselves.
								lRX = 0;
								int tX = 0;
								int tY = 0;

								for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
								{
									switch (CHART_TYP - 4)
									{
										case 0: //Bar_Bottom_to_Top
											lRY = Convert.ToInt32(this.Height - MessWerte[C1] / MaxMessWert * this.Height);
											bH = this.Height - 1;
											break;
										case 1: //Bar_Top_to_Bottom
											lRY = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
											bH = lRY;
											lRY = 0;
											break;
									}

									if (lRY < 0)
										lRY = 0;
									if (bH > this.Height - 2)
										bH = this.Height - 2;

									string beschriftung = "";
									if (Legende == 1)
										beschriftung = Strings.Format(PercentValues[C1], "0.0");
									if (Legende == 2)
									{
										if (pr_DatenTyp == 2)
											beschriftung = Strings.Format(MessWerte[C1], "0.0");
										else
											beschriftung = Strings.Format(MessWerte[C1], "0");
									}

									beschriftung = beschriftung + Strings.RTrim(Einheit);
									SizeF sF = pe.Graphics.MeasureString(beschriftung, FeldFont);
								
									// Winkel − 1 maps rotations 1, 2 and 3 to cases 0, 1 and 2;
									// rotation 0 takes the plain text branch below.
									if (Winkel != 0)
									{
										switch (CHART_TYP - 4)
										{
											case 0: //Bar_Bottom_to_Top
												switch (Winkel - 1)
												{
													case 0:
														tX = Convert.ToInt32(System.Math.Round(lRX + (Breite - sF.Height) / 2.0));
														tY = Convert.ToInt32(System.Math.Round(lRY + sF.Width));
														if (tY > this.Height)
															tY = this.Height;
														if (tY - sF.Width < 0)
															tY = Convert.ToInt32(System.Math.Round(sF.Width));
														break;
													case 1:
														tX = Convert.ToInt32(System.Math.Round(lRX + Breite - (Breite - sF.Width) / 2.0));
														tY = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
														tY = Convert.ToInt32(System.Math.Round(this.Height - tY + sF.Height));
														break;
													case 2:
														tX = Convert.ToInt32(System.Math.Round(lRX + (Breite + sF.Height) / 2.0));
														tY = Convert.ToInt32(this.Height - MessWerte[C1] / MaxMessWert * this.Height);
														if (tY < 0)
															tY = 0;
														if (tY + sF.Width > this.Height)
															tY = Convert.ToInt32(System.Math.Round(this.Height - sF.Width));
														break;
												}
												break;
											case 1: //Bar_Top_to_Bottom
												switch (Winkel - 1)
												{
													case 0:
														tX = Convert.ToInt32(System.Math.Round(lRX + (Breite - sF.Height) / 2.0));
														tY = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
														if (tY - sF.Width < 1)
                                                            tY = Convert.ToInt32(System.Math.Round(sF.Width));
														break;
													case 1:
														tX = Convert.ToInt32(System.Math.Round(lRX + Breite - (Breite - sF.Width) / 2.0));
														tY = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
														break;
													case 2:
														tX = Convert.ToInt32(System.Math.Round(lRX + (Breite + sF.Height) / 2.0));
														tY = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Height - 1);
														tY = Convert.ToInt32(System.Math.Round(tY - sF.Width));
														if (tY < 0)
															tY = 0;
														break;
												}
												break;
										}
										Font RotFont = pr_Sprache[GlobalFile.glbProject.AktuelleSprache];
                                        DrawStringRotated(ref gr, beschriftung, tX, tY, pr_Farbwahl[1].ToColor(), ref RotFont, Winkel);
										pr_Sprache[GlobalFile.glbProject.AktuelleSprache] = RotFont;
                                    }
									else
									{
										// Unrotated labels start at the bar top for type 4. For
										// type 5 they sit FeldFont.Size + 10 above the bar's end
										// but at least that far from the top, and in both types
										// they stay that far above the bottom. Example: font size
										// 10 and bH 49 give ly = 49 − 20 = 29. The x position
										// centres the text in its column.
										int ly = lRY;
										if (CHART_TYP == 5)
										{
											ly = Convert.ToInt32(System.Math.Round((bH - (FeldFont.Size + 10))));
											if (ly < FeldFont.Size + 10)
												ly = Convert.ToInt32(System.Math.Round((FeldFont.Size + 10)));
										}
										if (ly > this.Height - (FeldFont.Size + 10))
											ly = Convert.ToInt32(System.Math.Round(this.Height - (FeldFont.Size + 10)));
										int lx = Convert.ToInt32(System.Math.Round(lRX + (Breite - sF.Width) / 2.0));
										pe.Graphics.DrawString(beschriftung, FeldFont, new SolidBrush(pr_Farbwahl[1].ToColor()), lx, ly);
									}
									lRX = lRX + Breite;
								}
							}
						}
						break;
					// Horizontal bars: row height Height / count, bars drawn 6 pixels thinner,
					// length scaled so the largest value spans the width; type 6 starts at the
					// left edge and type 7 ends at the right. Example: Width 200 and a value half
					// the maximum give bL = 100 − 1 = 99 and, for type 7, lRX = 100.
					case 6:
					case 7: //Bar_Left_to_Right, Bar_Right_to_Left
						if (MesswertAnzahl > 0)
						{							
							int lRX = 0;
							int lRY = 0;
							int bL = 0;
							int Hoehe = Convert.ToInt32(System.Math.Round((double)this.Height / MesswertAnzahl));
							int Abstand = 6;

							for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
							{
								switch (CHART_TYP - 6)
								{
									case 0: //Bar_Left_to_Right
										lRX = 0;
										bL = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Width - 1);
										break;
									case 1: //Bar_Right_to_Left
										lRX = Convert.ToInt32(this.Width - MessWerte[C1] / MaxMessWert * this.Width);
										bL = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Width - 1);
										break;
								}
                                if (lRX < 0)
									lRX = 0;
								// Keeps each bar at most Width − 2 long.
								if (bL > this.Width - 2)
									bL = this.Width - 2;

								Rectangle R1 = new Rectangle(lRX, lRY, bL, Hoehe - Abstand);
								
								int Index = C1 % 14;
								Color col = pr_Farbwahl[2 + Index].ToColor();
								if (Effect == 0)
									pe.Graphics.FillRectangle(new SolidBrush(col), R1);
								else
									FillEffectRectangle(pe.Graphics, R1, col, pr_Farbwahl[0].ToColor(), Effect, CHART_TYP);
								pe.Graphics.DrawRectangle(new Pen(pr_Farbwahl[1].ToColor()), R1);
								lRY = lRY + Hoehe;
							}
							// Labels are centred vertically in their row. For type 6 the text ends
							// at the bar's end; for type 7 it starts at the bar's start and is
							// pulled in if it would pass the right edge; both are then kept
							// between 0 and the width.
							if (Legende > 0)
							{								
								lRY = 0;
								int tX = 0;
								
								for (int C1 = 0; C1 <= MesswertAnzahl - 1; C1 += 1)
								{									
									switch (CHART_TYP - 6)
									{
										case 0: //Bar_Left_to_Right
											lRX = 0;
											bL = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Width - 1);
											break;
										case 1: //Bar_Right_to_Left
											lRX = Convert.ToInt32(this.Width - MessWerte[C1] / MaxMessWert * this.Width);
											bL = Convert.ToInt32(MessWerte[C1] / MaxMessWert * this.Width - 1);
											break;
									}

									string beschriftung = "";
									if (Legende == 1)
										beschriftung = Strings.Format(PercentValues[C1], "0.0");
									if (Legende == 2)
									{
										if (pr_DatenTyp == 2)
											beschriftung = Strings.Format(MessWerte[C1], "0.0");
										else
											beschriftung = Strings.Format(MessWerte[C1], "0");
									}

									beschriftung = beschriftung + Strings.RTrim(Einheit);
									SizeF sF = pe.Graphics.MeasureString(beschriftung, FeldFont);
									int ly = Convert.ToInt32(System.Math.Round(lRY + (Hoehe - sF.Height) / 2.0));

									if (CHART_TYP == 6)
										tX = Convert.ToInt32(System.Math.Round(bL - sF.Width));
									if (CHART_TYP == 7)
									{
										tX = lRX;
										if (tX + sF.Width > this.Width)
											tX = Convert.ToInt32(System.Math.Round(this.Width - sF.Width));
									}
									if (tX > this.Width)
										tX = Convert.ToInt32(System.Math.Round(this.Width - sF.Width));
									if (tX < 0)
										tX = 0;

                                    pe.Graphics.DrawString(beschriftung, FeldFont, new SolidBrush(pr_Farbwahl[1].ToColor()), (float)tX, (float)ly); 
									lRY = lRY + Hoehe;
								}
							}
						}
						break;
				}
				FeldFont = null;

				//3D-Ränder
				if (pr_Mode3D)
				{
					// With square corners, or a rounding value that RoundingInvalid rejects, the
					// bevel is drawn as two one-pixel lines per side, dark on the top and left and
					// light on the bottom and right. Otherwise DrawBorder_3D draws it with wider
					// pens. The pens are disposed in both branches.
					if (RoundCorners == 0 || RoundingInvalid(RoundCorners))
					{
						//Normaler Rechteck
						Pen Oben = new Pen(GlobalFile.BorderColorDark, 1);
						Pen Unten = new Pen(GlobalFile.BorderColorLight, 1);
						Pen RadDark = new Pen(GlobalFile.BorderColorDarkDark, 1);
						Pen RadLight = new Pen(GlobalFile.BorderColorLightLight, 1);

						pe.Graphics.DrawLine(Oben, 0, 0, 0, Height);
						pe.Graphics.DrawLine(RadDark, 1, 0, 1, Height - 1);

						pe.Graphics.DrawLine(Oben, 0, 0, Width, 0);
						pe.Graphics.DrawLine(RadDark, 1, 1, Width, 1);

						pe.Graphics.DrawLine(Unten, Width - 2, 1, Width - 2, Height);
						pe.Graphics.DrawLine(RadLight, Width - 1, 0, Width - 1, Height);

						pe.Graphics.DrawLine(Unten, 1, Height - 2, Width - 2, Height - 2);
						pe.Graphics.DrawLine(RadLight, 0, Height - 1, Width, Height - 1);

						Oben.Dispose();
						Unten.Dispose();
						RadDark.Dispose();
						RadLight.Dispose();
						Oben = null;
						Unten = null;
						RadDark = null;
						RadLight = null;
					}
					else
					{
						//Abgerundete Rechtecke
						Pen Oben = new Pen(GlobalFile.BorderColorDark, 3);
						Pen Unten = new Pen(GlobalFile.BorderColorLight, 3);
						Pen RadDark = new Pen(GlobalFile.BorderColorDarkDark, 2);
						Pen RadLight = new Pen(GlobalFile.BorderColorLightLight, 2);

						DrawBorder_3D(pe.Graphics, RoundCorners, Oben, Unten, RadDark, RadLight, Width, Height);

						Oben.Dispose();
						Unten.Dispose();
						RadDark.Dispose();
						RadLight.Dispose();
						Oben = null;
						Unten = null;
						RadDark = null;
						RadLight = null;
					}
				}

				// nq is cleared here only after every step ran; the catch below clears it when a
				// step throws.
				base.OnPaint(pe);
				nq = false;
			}
			catch (System.Exception)
			{
				nq = false;
			}
		}

		//Füllt eine Rechteckfläche im gewünschten Effekt aus
		//MyRect = zu füllendes Rechteck
		//fCol = Foreground Farbe
		//bCol = Background Farbe
		//e = gewünschter Effekt
		//Orientierung = Diagrammtyp
		private int FillEffectRectangle(System.Drawing.Graphics g, Rectangle MyRect, Color fCol, Color bCol, FieldEffect e, int Orientierung)
		{
			// Shades a bar or segment rectangle according to the effect and always returns 0. The
			// early exit tests the field's Effect property, not the parameter e. Orientierung − 2
			// sorts chart types into two groups: types 2, 6 and 7 get bands stacked across the
			// height (direction 0), types 3, 4 and 5 get bands side by side across the width
			// (direction 1).
			int result = 0;
			if (Effect == 0)
				return 0;

			int lRX = MyRect.Left;
			int lRY = MyRect.Top;
			int bB = MyRect.Width;
			int bL = MyRect.Height;

			// Effect values are shifted by one, so effect 1 is case 0; any value outside 1 to 5
			// reaches the default branch.
			switch ((int)e - 1)
			{
				// Fills the rectangle with bCol, then adds gradients between bCol and fCol at
				// brightness 80 in the first and last third; in the height-split group the middle
				// third keeps the plain fill. Example: a height of 60 gives bands from 0 to 20 and
				// from 40 to 60.
				case 0: //TwoColor
					System.Drawing.SolidBrush b = new System.Drawing.SolidBrush(bCol);
					g.FillRectangle(b, lRX, lRY, bB, bL);
					b.Dispose();
					b = null;
					switch (Orientierung - 2)
					{
						case 0: //Bar_One_Vertical
						case 4: //Bar_Left_to_Right
						case 5: //Bar_Right_to_Left
							Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 3.0), bCol, BrightnessColor(fCol, 80), 0);
							Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 3.0 * 2)), bB, (int)System.Math.Round(bL / 3.0), BrightnessColor(fCol, 80), bCol, 0);
							break;
						case 1: //Bar_One_Horizontal
						case 2: //Bar_Bottom_to_Top
						case 3: //Bar_Top_to_Bottom
							Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 3.0), lRY + bL, bCol, BrightnessColor(fCol, 80), 1);
							Gradient(g, (int)System.Math.Round(lRX + (bB / 3.0)), lRY, (int)System.Math.Round(bB / 3.0 * 2), bL, BrightnessColor(fCol, 80), bCol, 1);
							break;
					}
					break;
				// Colours for which IsSpecialColor is true take four colours from GetColors for
				// two halves; other colours get halves running from brightness 80 to 150 and from
				// 150 to 70.
				case 1: //TwinColorLight
					if (IsSpecialColor(fCol))
					{
						System.Drawing.Color[] Col = GetColors(fCol, e);
						// With fewer than four colours, or none, the rectangle gets a plain fill
						// in fCol instead.
						if (Col != null && Col.Length >= 4)
						{
							switch (Orientierung - 2)
							{
								case 0: //Bar_One_Vertical
								case 4: //Bar_Left_to_Right
								case 5: //Bar_Right_to_Left
									Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), Col[0], Col[1], 0);	
									Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 2.0)), bB, (int)System.Math.Round(bL / 2.0), Col[2], Col[3], 0);									
									break;
								case 1: //Bar_One_Horizontal
								case 2: //Bar_Bottom_to_Top
								case 3: //Bar_Top_to_Bottom
									Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, Col[0], Col[1], 1);
									Gradient(g, (int)System.Math.Round(lRX + (bB / 2.0)), lRY, (int)System.Math.Round(bB / 2.0), bL, Col[2], Col[3], 1);
									break;
							}
						}
						else
						{
							g.FillRectangle(new System.Drawing.SolidBrush(fCol), MyRect);
						}
						Col = null;
					}
					else
					{
						switch (Orientierung - 2)
						{
							case 0: //Bar_One_Vertical
							case 4: //Bar_Left_to_Right
							case 5: //Bar_Right_to_Left
								Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 0);
								Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 2.0)), bB, (int)System.Math.Round(bL / 2.0), BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 0);
								break;
							case 1: //Bar_One_Horizontal
							case 2: //Bar_Bottom_to_Top
							case 3: //Bar_Top_to_Bottom
								Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, BrightnessColor(fCol, 80), BrightnessColor(fCol, 150), 1);
								Gradient(g, (int)System.Math.Round(lRX + (bB / 2.0)), lRY, (int)System.Math.Round(bB / 2.0), bL, BrightnessColor(fCol, 150), BrightnessColor(fCol, 70), 1);
								break;
						}
					}
					break;
				// Fills with fCol, then adds gradients between fCol and brightness 180 (or the
				// first GetColors colour for special colours) in the first and last third, while
				// the middle third keeps the fCol fill.
				case 2: //ConvexLight
					System.Drawing.SolidBrush c = new System.Drawing.SolidBrush(fCol);
					g.FillRectangle(c, lRX, lRY, bB, bL);
					c.Dispose();
					c = null;
					c = new System.Drawing.SolidBrush(fCol);
					g.FillRectangle(c, lRX, lRY, bB, bL);
					c.Dispose();
					c = null;

					if (IsSpecialColor(fCol))
					{
						System.Drawing.Color[] Col = GetColors(fCol, e);
						if (Col != null && Col.Length >= 1)
						{
							switch (Orientierung - 2)
							{
								case 0: //Bar_One_Vertical
								case 4: //Bar_Left_to_Right
								case 5: //Bar_Right_to_Left
									Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 3.0), fCol, Col[0], 0);
									Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 3.0 * 2)), bB, (int)System.Math.Round(bL / 3.0), Col[0], fCol, 0);
									break;
								case 1: //Bar_One_Horizontal
								case 2: //Bar_Bottom_to_Top
								case 3: //Bar_Top_to_Bottom
									Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 3.0), bL, fCol, Col[0], 1);
									Gradient(g, (int)System.Math.Round(lRX + (bB / 3.0 * 2)), lRY, (int)System.Math.Round(bB / 3.0), bL, Col[0], fCol, 1);
									break;
							}
						}
						Col = null;
					}
					else
					{
						switch (Orientierung - 2)
						{
							case 0: //Bar_One_Vertical
							case 4: //Bar_Left_to_Right
							case 5: //Bar_Right_to_Left
								Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 3.0), fCol, BrightnessColor(fCol, 180), 0);
								Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 3.0 * 2)), bB, (int)System.Math.Round(bL / 3.0), BrightnessColor(fCol, 180), fCol, 0);
								break;
							case 1: //Bar_One_Horizontal
							case 2: //Bar_Bottom_to_Top
							case 3: //Bar_Top_to_Bottom
								Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 3.0), bL, fCol, BrightnessColor(fCol, 180), 1);
								Gradient(g, (int)System.Math.Round(lRX + (bB / 3.0 * 2)), lRY, (int)System.Math.Round(bB / 3.0), bL, BrightnessColor(fCol, 180), fCol, 1);
								break;
						}
					}
					break;
				// Fills with bCol, then adds two half-size bands running from brightness 200 to 60
				// and from 60 back to 200, or between the first GetColors colour and fCol for
				// special colours.
				case 3: //ConcaveLight
					System.Drawing.SolidBrush d = new System.Drawing.SolidBrush(bCol);
					g.FillRectangle(d, lRX, lRY, bB, bL);
					d.Dispose();
					d = null;

					if (IsSpecialColor(fCol))
					{
						System.Drawing.Color[] Col = GetColors(fCol, e);
						if (Col != null && Col.Length >= 1)
						{
							switch (Orientierung - 2)
							{
								case 0: //Bar_One_Vertical
								case 4: //Bar_Left_to_Right
								case 5: //Bar_Right_to_Left
									Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), Col[0], fCol, 0);
									Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 2.0)), bB, (int)System.Math.Round(bL / 2.0), fCol, Col[0], 0);
									break;
								case 1: //Bar_One_Horizontal
								case 2: //Bar_Bottom_to_Top
								case 3: //Bar_Top_to_Bottom
									Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, Col[0], fCol, 1);
									Gradient(g, (int)System.Math.Round(lRX + (bB / 2.0)), lRY, (int)System.Math.Round(bB / 2.0), bL, fCol, Col[0], 1);
									break;
							}
						}
						Col = null;
					}
					else
					{
						switch (Orientierung - 2)
						{
							case 0: //Bar_One_Vertical
							case 4: //Bar_Left_to_Right
							case 5: //Bar_Right_to_Left
								Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 0);
								Gradient(g, lRX, (int)System.Math.Round(lRY + (bL / 2.0)), bB, (int)System.Math.Round(bL / 2.0), BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 0);
								break;
							case 1: //Bar_One_Horizontal
							case 2: //Bar_Bottom_to_Top
							case 3: //Bar_Top_to_Bottom
								Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, BrightnessColor(fCol, 200), BrightnessColor(fCol, 60), 1);
								Gradient(g, (int)System.Math.Round(lRX + (bB / 2.0)), lRY, (int)System.Math.Round(bB / 2.0), bL, BrightnessColor(fCol, 60), BrightnessColor(fCol, 200), 1);
								break;
						}
					}
					break;
				// Fills with fCol and shades only the first half, from fCol to brightness 200 or
				// to the first GetColors colour.
				case 4: //ConcaveDark
					System.Drawing.SolidBrush x = new System.Drawing.SolidBrush(fCol);
					g.FillRectangle(x, lRX, lRY, bB, bL);
					x.Dispose();
					x = null;

					if (IsSpecialColor(fCol))
					{
						System.Drawing.Color[] Col = GetColors(fCol, e);
						if (Col != null && Col.Length >= 1)
						{
							switch (Orientierung - 2)
							{
								case 0: //Bar_One_Vertical
								case 4: //Bar_Left_to_Right
								case 5: //Bar_Right_to_Left
									Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), fCol, Col[0], 0);
									break;
								case 1: //Bar_One_Horizontal
								case 2: //Bar_Bottom_to_Top
								case 3: //Bar_Top_to_Bottom
									Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, fCol, Col[0], 1);
									break;
							}
						}
						Col = null;
					}
					else
					{
						switch (Orientierung - 2)
						{
							case 0: //Bar_One_Vertical
							case 4: //Bar_Left_to_Right
							case 5: //Bar_Right_to_Left
								Gradient(g, lRX, lRY, bB, (int)System.Math.Round(bL / 2.0), fCol, BrightnessColor(fCol, 200), 0);
								break;
							case 1: //Bar_One_Horizontal
							case 2: //Bar_Bottom_to_Top
							case 3: //Bar_Top_to_Bottom
								Gradient(g, lRX, lRY, (int)System.Math.Round(bB / 2.0), bL, fCol, BrightnessColor(fCol, 200), 1);
								break;
						}
					}
					break;
				default: //TwoColorFlat.Solid
					// Graphics.Clear paints the entire drawing surface with bCol, not only MyRect.
					g.Clear(bCol);
					break;
			}
			return result;
		}

		//Zeichnet ein gefülltes Chart-Tortenstück
		private void FillPie(ref System.Drawing.Graphics gr, System.Drawing.Brush b, int x, int y, int Radius, float StartGrad, float Zielgrad, bool Border = false)
		{
			try
			{
				// Builds a polygon from the centre, one point per degree along the arc from
				// StartGrad to Zielgrad, and the centre again. Example from 0 to 90: PunkteAnzahl
				// is 90, the array holds 93 points, the loop writes 91 arc points at indices 1 to
				// 91 and the centre goes to 92. Any exception is swallowed, so a failing slice is
				// simply not drawn.
				float Schrittweite = 1;

				//Die Anzahl der Zwischenpunkte
				int PunkteAnzahl = Convert.ToInt32(System.Math.Round(System.Math.Abs(StartGrad - Zielgrad) * (1 / Schrittweite)));

				PointF[] Punkte = new PointF[PunkteAnzahl + 2 + 1];
				Punkte[0].X = x; //Der Mittelpunkt
				Punkte[0].Y = y; //Der Mittelpunkt

				int hAnzahl = 0;

				//Die Zwischenpunkte direkt vom Kreis nehmen
				for (float i = StartGrad; i <= Zielgrad; i += Schrittweite)
				{
					// Screen y grows downward, so increasing angles run clockwise on screen.
					float hX = Convert.ToSingle(x + System.Math.Cos(i * ANGLE_MULTIPLY) * Radius);
					float hY = Convert.ToSingle(y + System.Math.Sin(i * ANGLE_MULTIPLY) * Radius);
					Punkte[hAnzahl + 1].X = hX;
					Punkte[hAnzahl + 1].Y = hY;
					hAnzahl += 1;
				}

				//Sicherheitshalber mit Max checken
				if (hAnzahl > PunkteAnzahl + 1)
				{
					hAnzahl = PunkteAnzahl;
				}

				Punkte[hAnzahl + 1].X = x; //Der Mittelpunkt
				Punkte[hAnzahl + 1].Y = y; //Der Mittelpunkt
				// A trailing slot, when present, also gets the centre so it does not stay at (0,
				// 0).
				if(hAnzahl + 2 <= Punkte.Length -1)
				{
					Punkte[hAnzahl + 2].X = x; //Der Mittelpunkt
					Punkte[hAnzahl + 2].Y = y; //Der Mittelpunkt
				}
				gr.FillPolygon(b, Punkte);
				if (Border)
					gr.DrawPolygon(new System.Drawing.Pen(Color.DarkGray), Punkte);
			}
			catch (System.Exception)
			{
			}
		}

		//Zeichnet ein gefülltes Chart-Ringstück
		private void FillRingPie(ref System.Drawing.Graphics gr, System.Drawing.Brush b, int x, int y, int Radius, float StartGrad, float Zielgrad, bool Border = false)
		{
			// Builds a ring sector: the outer arc at Radius forward, one point per degree, then
			// the inner arc at Radius / 2 backward. Example from 0 to 90: PunkteAnzahl is 180 and
			// the array holds 182 points; 91 outer points fill indices 0 to 90, 91 inner points
			// fill 91 to 181, and hAnzahl stops at the last index. FillPolygon runs outside the
			// try block, so errors there reach OnPaint's catch.
			float Schrittweite = 1;

			//Die Anzahl der Zwischenpunkte * 2
			int PunkteAnzahl = Convert.ToInt32(System.Math.Round(System.Math.Abs(StartGrad - Zielgrad) * (1 / Schrittweite) * 2));

			PointF[] Punkte = new PointF[PunkteAnzahl + 1 + 1];

			//Jeweils den gleichen Punkt am Anfang und Ende einfügen, so dass wir einen schön geschlossenen Kreis haben
			float hX = Convert.ToSingle(x + System.Math.Cos(StartGrad * ANGLE_MULTIPLY) * Radius);
			float hY = Convert.ToSingle(y + System.Math.Sin(StartGrad * ANGLE_MULTIPLY) * Radius);
			// The last two slots are preset to the start point; the arcs overwrite them whenever
			// they use the whole array.
			Punkte[Punkte.Length - 1].X = hX;
			Punkte[Punkte.Length - 1].Y = hY;
			Punkte[Punkte.Length - 2].X = hX;
			Punkte[Punkte.Length - 2].Y = hY;

			int hAnzahl = 0;
			//Die "Aussenpunkte" durchmessern
			for (float i = StartGrad; i <= Zielgrad; i += Schrittweite)
			{
				hX = Convert.ToSingle(x + System.Math.Cos(i * ANGLE_MULTIPLY) * Radius);
				hY = Convert.ToSingle(y + System.Math.Sin(i * ANGLE_MULTIPLY) * Radius);
				Punkte[hAnzahl].X = hX;
				Punkte[hAnzahl].Y = hY;
				hAnzahl += 1;
			}

			//Die "Innenpunkte" rückwärts durchmessern
			for (float i = Zielgrad; i >= StartGrad; i += -Schrittweite)
			{
				hX = Convert.ToSingle(x + System.Math.Cos(i * ANGLE_MULTIPLY) * Radius / 2.0);
				hY = Convert.ToSingle(y + System.Math.Sin(i * ANGLE_MULTIPLY) * Radius / 2.0);
				Punkte[hAnzahl].X = hX;
				Punkte[hAnzahl].Y = hY;
				// hAnzahl never passes the last index, so the inner loop cannot write past the
				// array.
				if (hAnzahl < Punkte.Length - 1)
					hAnzahl += 1;
			}

			try
			{
				//Sicherheitshalber mit Max checken
				if (hAnzahl > PunkteAnzahl + 1)
				{
					hAnzahl = PunkteAnzahl;
				}

				Punkte[hAnzahl + 1].X = x; //Der Mittelpunkt
				Punkte[hAnzahl + 1].Y = y; //Der Mittelpunkt
                if(hAnzahl+2 <= Punkte.Length -1)
                {
				Punkte[hAnzahl + 2].X = x; //Der Mittelpunkt
				Punkte[hAnzahl + 2].Y = y; //Der Mittelpunkt
                }
			}
			catch (System.Exception)
			{
			}

			gr.FillPolygon(b, Punkte);
			if (Border)
				gr.DrawPolygon(new System.Drawing.Pen(Color.DarkGray), Punkte);
		}
		//OldToNew
		//Setzt den Größen Handler.
		public void SizeHandler_enable(bool Flag)
		{
			// Attaches or detaches the size handler. Attaching while it is already attached
			// subscribes it a second time, and CheckSize then runs twice per size change.
			try
			{
				if (!Flag)
				{
					SizeChanged -= Feld_Chart_SizeChanged;
				}
				else
				{
					SizeChanged += Feld_Chart_SizeChanged;
				}
			}
			catch (System.Exception)
			{
			}
		}

		//Ungeachtet der Beschränkungen die Größe eines Feldes setzen
		public void ForceSize(int w, int h)
		{
			// Detached while the size is set so CheckSize cannot square the field; it is attached
			// again afterwards even if it was detached before the call.
			SizeChanged -= Feld_Chart_SizeChanged;
			Width = w;
			Height = h;
			SizeChanged += Feld_Chart_SizeChanged;
		}

		private void CheckSize()
		{
			// Only pie and ring charts are kept square. The first call just records the size.
			// After that a width change copies the width into the height, otherwise a height
			// change copies the height into the width: a 100 × 100 pie resized to 120 wide becomes
			// 120 × 120. Setting Height or Width here raises SizeChanged again and re-enters this
			// method with the new size.
			switch (CHART_TYP)
			{
				case 0: //Pie
				case 1: //Ring
					if (!nu)
					{
						pr_oldsize.Height = Height;
						pr_oldsize.Width = Width;
						nu = true;
						return;
					}
					if (Width != pr_oldsize.Width)
					{
						Height = Width;
						pr_oldsize.Width = Width;
					}
					else if (Height != pr_oldsize.Height)
					{
						Width = Height;
						pr_oldsize.Width = Width;
						pr_oldsize.Height = Height;
					}
					break;
			}
		}

		/// <summary>
		/// Size seen by the previous CheckSize call.
		/// </summary>
		private Size pr_oldsize;


		private void Feld_Chart_SizeChanged(object sender, EventArgs e)
		{
			CheckSize();
		}

        public override string ToString()
        {
            // The type name shown to users comes from the localized string table.
            return GlobalFile.Language.GetString("*field_type_chart");
        }

        /// <summary>
        /// Copies the look of a template chart into this one. With existingField = true, chart type
        /// and size are kept so an existing field does not move or reshape. The template's fonts
        /// replace pr_Sprache. The private fields are written directly, so CalcValues is
        /// not triggered for each one.
        /// </summary>
        public override void setViewSettings(Feld tmp, bool existingField = false)
        {
            try
            {
                // Templates of any other field type are ignored.
                if (tmp != null && tmp is Feld_Chart)
                {
                    Feld_Chart feld = (Feld_Chart)tmp;



                    if (!existingField) { 
                    // Goes through the setter, so it raises the change flag and recalculates the
                    // values.
                    this.CHART_TYP = feld.CHART_TYP;
                    Width = feld.Width;
                    Height = feld.Height;
                    }
                    pr_Mode3D = feld.Mode3D;
                    // Stored directly, so the Winkel setter's per-type rule does not apply here.
                    pr_Winkel = feld.Winkel;

                    //PictPara0
                    pr_transparent = feld.Transparent;
                    //TextUnion
                    pr_Legende = feld.Legende;
                    pr_DatenTyp = feld.DatenTypAnzeige;
                    pr_Grid = feld.Grid;
                    // Reads the template's private field, which is accessible because both objects
                    // are Feld_Chart.
                    pr_Einheit = feld.pr_Einheit;
                    RoundCorners = feld.RoundCorners;
                    this.Effect = feld.Effect;

                    //Farben
                    for (int m = 0; m <= 15; m++)
                    {
                        // All 16 slots are taken through the template's indexer.
                        pr_Farbwahl[m] = feld[m];
                    }

                    //Schriften
                    pr_Sprache = new System.Collections.Generic.List<Font>();
                    // The list assigned just above replaces the old one; the Font objects in it
                    // are the template's own instances.
                    for (int i = 0; i <= feld.Schrift.Count - 1; i++)
                    {
                        pr_Sprache.Add(feld.Schrift[i]);
                    }
                    // Pads to the language count with the same rule as the parameterless
                    // constructor.
                    if (GlobalFile.glbProject.LanguageCount > feld.Schrift.Count)
                    {
                        for (int i = feld.Schrift.Count; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
                            //Französisch und Italienisch werden beim Laden der Version 9.7 nach M1 noch nicht geladen						
                            if (GlobalFile.glbProject.RemoteZusatz[i] != null && GlobalFile.glbProject.RemoteZusatz[i] != String.Empty)
                                pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[i]));
                            else
                                pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
                    }

                    feld = null;
                }
            }
            catch (System.Exception)
            {
            }
        }

        public static string GetHTMLDefinition()
        {
            // Returns the source text of a JavaScript constructor, chartfeld, which the script
            // from GetHTML instantiates with a canvas for each chart field. Members of the object
            // hold the settings, pvAdr holds one address object per value with a wert member, and
            // draw paints everything from scratch. Flags such as 'true' and 'false' are compared
            // as strings, matching what GetHTML writes. If building fails, the text written so far
            // is returned.
            StringBuilder definition = null;
            try
            {
                definition = new StringBuilder();

                // Start chartfeld-Klasse im JS, linksbündig
                StringBuilder sb = definition;
                sb.AppendLine("var chartfeld = function(canvas){");

                // Alle Variablen sind "public"
                sb.AppendLine();
                sb.AppendLine("   var canv;");
                sb.AppendLine("   var that = this;");
                sb.AppendLine();
                // Defaults; GetHTML overwrites each of them for every field before calling
                // refresh.
                sb.AppendLine("   this.pvAdr = null;");
                sb.AppendLine("   this.winkel = 0;");
                sb.AppendLine("   this.border3D = 'false';");
                sb.AppendLine("   this.effekt = 'none';");
                sb.AppendLine("   this.transparent = 'false';");
                sb.AppendLine("   this.chartType = 0;");
                sb.AppendLine("   this.labelType = 0;");
                sb.AppendLine("   this.dataType = 0;");
                sb.AppendLine("   this.showGrid = 'false';");
                sb.AppendLine("   this.unit = '';");
                sb.AppendLine("   this.bg_color = 0;");
                sb.AppendLine("   this.fg_color = 0;");
                sb.AppendLine("   this.colors = null;");
                sb.AppendLine("   this.darkenedColors = null;");
                sb.AppendLine("   this.font = '16px Arial';");
                sb.AppendLine("   this.fieldIndex = 0;");
                sb.AppendLine("   this.gridSize = 20;");
                sb.AppendLine("   this.statusAdr = null;");

                sb.AppendLine();

                // Konstruktor im JS, linksbündig
                sb.AppendLine("   function constr(){");
                sb.AppendLine("       canv = canvas;");
                sb.AppendLine("   };constr();");

                // Hier endet der JS-Konstruktor

                sb.AppendLine();

                // Funktionen im JS

                // Hauptfunktion zum Zeichnen
                sb.AppendLine("   this.draw = function(){");
                // Each draw clears the canvas first. When a status address with bits is set and
                // its value has bit 4 set, draw stops after clearing, leaving the field empty.
                sb.AppendLine("       var context = canv.getContext('2d');");
                sb.AppendLine("       context.clearRect(0, 0, canv.width, canv.height);");
                sb.AppendLine("       context.font = this.font;");
                sb.AppendLine();

                // Hintergrund zeichnen
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                sb.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
                sb.AppendLine("       }");
                sb.AppendLine("       if (this.transparent == 'false'){");
                sb.AppendLine("           context.fillStyle = this.bg_color;");
                sb.AppendLine("           context.fillRect(0, 0, canv.width, canv.height);");
                sb.AppendLine("       }");
                sb.AppendLine();

                // Nächster Teil des JS
                sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.length > 0){");
                sb.AppendLine("           switch (this.chartType){");
                sb.AppendLine("               case 0:");
                sb.AppendLine("                   this.drawPieChart(context);");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 1:");
                sb.AppendLine("                   this.drawDoughnutChart(context);");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 2:");
                sb.AppendLine("                   this.drawSegmentChart(context, 'vertical');");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 3:");
                sb.AppendLine("                   this.drawSegmentChart(context, 'horizontal');");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 4:");
                sb.AppendLine("                   if (this.showGrid == 'true'){");
                sb.AppendLine("                       this.drawGrid(context, 'bottom_to_top', this.gridSize);");
                sb.AppendLine("                   }");
                sb.AppendLine();
                sb.AppendLine("                   this.drawBarChart(context, 'bottom_to_top');");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 5:");
                sb.AppendLine("                   if (this.showGrid == 'true'){");
                sb.AppendLine("                       this.drawGrid(context, 'top_to_bottom', this.gridSize);");
                sb.AppendLine("                   }");
                sb.AppendLine();
                sb.AppendLine("                   this.drawBarChart(context, 'top_to_bottom');");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 6:");
                sb.AppendLine("                   if (this.showGrid == 'true'){");
                sb.AppendLine("                       this.drawGrid(context, 'left_to_right', this.gridSize);");
                sb.AppendLine("                   }");
                sb.AppendLine();
                sb.AppendLine("                   this.drawBarChart(context, 'left_to_right');");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 7:");
                sb.AppendLine("                   if (this.showGrid == 'true'){");
                sb.AppendLine("                       this.drawGrid(context, 'right_to_left', this.gridSize);");
                sb.AppendLine("                   }");
                sb.AppendLine();
                sb.AppendLine("                   this.drawBarChart(context, 'right_to_left');");
                sb.AppendLine("                   break;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (this.border3D == 'true'){");
                // drawBorder is called as a free function, not as a member of chartfeld.
                sb.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
                // Status bits 8 or 16 cover the whole finished drawing with one fill in the fixed
                // colour string.
                sb.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
                sb.AppendLine("            context.fillStyle ='#00000078';");
                sb.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
                sb.AppendLine("          }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawGrid
                sb.AppendLine("   this.drawGrid = function(context, orientation, gridSize){");
                sb.AppendLine("       if (context != null && gridSize > 0){");
                sb.AppendLine("           context.fillStyle = this.fg_color;");
                sb.AppendLine("           context.lineWidth = 1.0;");
                sb.AppendLine();

                sb.AppendLine("           var gridPosition = 0.0;");
                sb.AppendLine();

                sb.AppendLine("           if (orientation == 'top_to_bottom'){");
                sb.AppendLine("               gridPosition = 0.5;");
                sb.AppendLine();

                sb.AppendLine("               while (gridPosition < canv.height){");
                sb.AppendLine("                   context.beginPath();");
                sb.AppendLine("                   context.moveTo(0, gridPosition);");
                sb.AppendLine("                   context.lineTo(canv.width - 1, gridPosition);");
                sb.AppendLine("                   context.closePath();");
                sb.AppendLine("                   context.stroke();");
                sb.AppendLine();
                sb.AppendLine("                   gridPosition += gridSize;");
                sb.AppendLine("               }");
                sb.AppendLine("           }else if (orientation == 'bottom_to_top'){");
                sb.AppendLine("               gridPosition = canv.height - 0.5;");
                sb.AppendLine();

                sb.AppendLine("               while (gridPosition > 0){");
                sb.AppendLine("                   context.beginPath();");
                sb.AppendLine("                   context.moveTo(0, gridPosition);");
                sb.AppendLine("                   context.lineTo(canv.width - 1, gridPosition);");
                sb.AppendLine("                   context.closePath();");
                sb.AppendLine("                   context.stroke();");
                sb.AppendLine();

                sb.AppendLine("                   gridPosition -= gridSize;");
                sb.AppendLine("               }");
                sb.AppendLine("           }else if (orientation == 'left_to_right'){");
                sb.AppendLine("               gridPosition = 0.5;");
                sb.AppendLine();

                sb.AppendLine("               while (gridPosition < canv.width){");
                sb.AppendLine("                   context.beginPath();");
                sb.AppendLine("                   context.moveTo(gridPosition, 0);");
                sb.AppendLine("                   context.lineTo(gridPosition, canv.height - 1);");
                sb.AppendLine("                   context.closePath();");
                sb.AppendLine("                   context.stroke();");
                sb.AppendLine();

                sb.AppendLine("                   gridPosition += gridSize;");
                sb.AppendLine("               }");
                sb.AppendLine("           }else if (orientation == 'right_to_left'){");
                sb.AppendLine("               gridPosition = canv.width - 0.5;");
                sb.AppendLine();

                sb.AppendLine("               while (gridPosition > 0){");
                sb.AppendLine("                   context.beginPath();");
                sb.AppendLine("                   context.moveTo(gridPosition, 0);");
                sb.AppendLine("                   context.lineTo(gridPosition, canv.height - 1);");
                sb.AppendLine("                   context.closePath();");
                sb.AppendLine("                   context.stroke();");
                sb.AppendLine();

                sb.AppendLine("                   gridPosition -= gridSize;");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawBarchart
                sb.AppendLine("   this.drawBarChart = function(context, orientation){");
                sb.AppendLine("       if (context != null){");
                sb.AppendLine("           var space = 6;");
                sb.AppendLine("           var barWidth = 0;");
                sb.AppendLine("           var maxValue = 0;");
                sb.AppendLine("           var size = 0;");
                sb.AppendLine("           var barStart = 0.5;");
                sb.AppendLine("           var labels = null;");
                sb.AppendLine();

                sb.AppendLine("           if (this.labelType > 0){");
                sb.AppendLine("               labels = this.GetLabels();");
                sb.AppendLine("               context.textAlign = 'center';");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               if (this.pvAdr[i].wert > maxValue)");
                sb.AppendLine("                   maxValue = this.pvAdr[i].wert;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (orientation == 'bottom_to_top' || orientation == 'top_to_bottom'){");
                sb.AppendLine("               size = canv.height;");
                sb.AppendLine("               barWidth = Math.round((canv.width / this.pvAdr.length) - space);");
                sb.AppendLine("           }else{");
                sb.AppendLine("               size = canv.width;");
                sb.AppendLine("               barWidth = Math.round((canv.height / this.pvAdr.length) - space);");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           context.strokeStyle = this.fg_color;");
                sb.AppendLine("           context.lineWidth = 1.0;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               context.fillStyle = this.colors[i];");
                sb.AppendLine();
                sb.AppendLine("               var percentage = this.pvAdr[i].wert / maxValue;");
                sb.AppendLine("               var barHeight = Math.round(size * percentage);");
                sb.AppendLine("               if (barHeight < 1){");
                sb.AppendLine("                   barHeight = 1;");
                sb.AppendLine("               }");
                sb.AppendLine();

                sb.AppendLine("               switch (orientation){");
                sb.AppendLine("                   case 'bottom_to_top':");
                sb.AppendLine("                       if (this.effekt == 'none'){");
                sb.AppendLine("                           context.fillRect(barStart, canv.height - barHeight, barWidth, barHeight);");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           drawEffectVertical(context, this.effekt, barStart, canv.height - barHeight - 0.5, barWidth, barHeight, this.colors[i], this.fg_color);");
                sb.AppendLine("                       }");
                sb.AppendLine();

                sb.AppendLine("                       context.beginPath();");
                sb.AppendLine("                       context.strokeStyle = this.fg_color;");
                sb.AppendLine("                       context.rect(barStart, canv.height - barHeight - 0.5, barWidth, barHeight);");
                sb.AppendLine("                       context.stroke();");
                sb.AppendLine();

                sb.AppendLine("                       if (labels != null && labels.length > i){");
                sb.AppendLine("                           context.fillStyle = this.fg_color;");
                sb.AppendLine();

                // Rotation 0 writes straight text at the bar end, 1 and 3 turn the context a
                // quarter turn in opposite directions, and 2 writes nothing.
                sb.AppendLine("                           switch (this.winkel){");
                sb.AppendLine("                               case 0:");
                sb.AppendLine("                                   context.textAlign = 'center';");
                sb.AppendLine("                                   context.textBaseline = 'top';");
                sb.AppendLine("                                   context.fillText(labels[i], barStart + (barWidth / 2), canv.height - barHeight);");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 1:");
                sb.AppendLine("                                   context.save();");
                sb.AppendLine("                                   context.textAlign = 'right';");
                sb.AppendLine("                                   context.textBaseline = 'middle';");
                sb.AppendLine("                                   context.translate(barStart, canv.height);");
                sb.AppendLine("                                   context.rotate(-Math.PI / 2);");
                sb.AppendLine("                                   context.fillText(labels[i], barHeight, barWidth / 2);");
                sb.AppendLine("                                   context.restore();");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 2:");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 3:");
                sb.AppendLine("                                   context.save();");
                sb.AppendLine("                                   context.textAlign = 'left';");
                sb.AppendLine("                                   context.textBaseline = 'middle';");

                sb.AppendLine("                                   context.translate(barStart, canv.height);");
                sb.AppendLine("                                   context.rotate(-3/2 * Math.PI);");
                sb.AppendLine("                                   context.fillText(labels[i], -barHeight, -barWidth / 2);");
                sb.AppendLine("                                   context.restore();");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();

                sb.AppendLine("                   case 'top_to_bottom':");
                sb.AppendLine("                       if (this.effekt == 'none'){");
                sb.AppendLine("                           context.fillRect(barStart, 0, barWidth, barHeight);");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           drawEffectVertical(context, this.effekt, barStart, 0, barWidth, barHeight, this.colors[i], this.fg_color);");
                sb.AppendLine("                       }");
                sb.AppendLine();

                sb.AppendLine("                       context.beginPath();");
                sb.AppendLine("                       context.strokeStyle = this.fg_color;");
                sb.AppendLine("                       context.rect(barStart, 0.5, barWidth, barHeight);");
                sb.AppendLine("                       context.stroke();");
                sb.AppendLine();

                sb.AppendLine("                       if (labels != null && labels.length > i){");
                sb.AppendLine("                           context.fillStyle = this.fg_color;");
                sb.AppendLine();

                sb.AppendLine("                           switch (this.winkel){");
                sb.AppendLine("                               case 0:");
                sb.AppendLine("                                   context.textAlign = 'center';");
                sb.AppendLine("                                   context.textBaseline = 'bottom';");
                sb.AppendLine("                                   context.fillText(labels[i], barStart + (barWidth / 2), barHeight);");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 1:");
                sb.AppendLine("                                   context.save();");
                sb.AppendLine("                                   context.textAlign = 'left';");
                sb.AppendLine("                                   context.textBaseline = 'middle';");
                sb.AppendLine("                                   context.translate(barStart, barHeight);");
                sb.AppendLine("                                   context.rotate(-Math.PI / 2);");
                sb.AppendLine("                                   context.fillText(labels[i], 0, barWidth / 2);");
                sb.AppendLine("                                   context.restore();");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 2:");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                               case 3:");
                sb.AppendLine("                                   context.save();");
                sb.AppendLine("                                   context.textAlign = 'right';");
                sb.AppendLine("                                   context.textBaseline = 'middle';");
                sb.AppendLine("                                   context.translate(barStart, barHeight);");
                sb.AppendLine("                                   context.rotate(-3/2 * Math.PI);");
                sb.AppendLine("                                   context.fillText(labels[i], 0, -barWidth / 2);");
                sb.AppendLine("                                   context.restore();");
                sb.AppendLine("                                   break;");
                sb.AppendLine("                           }");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();

                sb.AppendLine("                   case 'left_to_right':");
                sb.AppendLine("                       if (this.effekt == 'none'){");
                sb.AppendLine("                           context.fillRect(0, barStart, barHeight, barWidth);");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           drawEffect(context, this.effekt, 0, barStart, barHeight, barWidth, this.colors[i], this.fg_color);");
                sb.AppendLine("                           context.closePath();");
                sb.AppendLine("                       }");
                sb.AppendLine("                       context.beginPath();");
                sb.AppendLine("                       context.strokeStyle = this.fg_color;");
                sb.AppendLine("                       context.rect(0.5, barStart, barHeight, barWidth);");
                sb.AppendLine("                       context.stroke();");
                sb.AppendLine("                       context.closePath();");
                sb.AppendLine();

                sb.AppendLine("                       if (labels != null && labels.length > i){");
                sb.AppendLine("                           context.fillStyle = this.fg_color;");
                sb.AppendLine("                           context.textAlign = 'end';");
                sb.AppendLine("                           context.textBaseline = 'middle';");
                sb.AppendLine("                           context.fillText(labels[i], barHeight, barStart + (barWidth / 2));");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine();

                sb.AppendLine("                   case 'right_to_left':");
                sb.AppendLine("                       if (this.effekt == 'none'){");
                sb.AppendLine("                           context.fillRect(canv.width - barHeight, barStart, barHeight, barWidth);");
                sb.AppendLine("                       }else{");
                sb.AppendLine("                           drawEffect(context, this.effekt, canv.width - barHeight, barStart, barHeight, barWidth, this.colors[i], this.fg_color);");
                sb.AppendLine("                           context.closePath();");
                sb.AppendLine("                       }");
                sb.AppendLine("                       context.beginPath();");
                sb.AppendLine("                       context.strokeStyle = this.fg_color;");
                sb.AppendLine("                       context.rect(canv.width - barHeight - 0.5, barStart, barHeight, barWidth);");
                sb.AppendLine("                       context.stroke();");
                sb.AppendLine("                       context.closePath();");
                sb.AppendLine();

                sb.AppendLine("                       if (labels != null && labels.length > i){");
                sb.AppendLine("                           context.fillStyle = this.fg_color;");
                sb.AppendLine("                           context.textAlign = 'start';");
                sb.AppendLine("                           context.textBaseline = 'middle';");
                sb.AppendLine("                           context.fillText(labels[i], canv.width - barHeight, barStart + (barWidth / 2));");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("               }");
                sb.AppendLine();

                // Immer zum Setzen des X-Wertes am Ende des Switch
                sb.AppendLine("               barStart += barWidth + space;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawSegmentchart
                sb.AppendLine("   this.drawSegmentChart = function(context, orientation){");
                sb.AppendLine("       if (context != null){");
                sb.AppendLine("           var total = 0;");
                sb.AppendLine("           var size = 0;");
                sb.AppendLine("           var labels = null;");
                sb.AppendLine();

                sb.AppendLine("           if (this.labelType > 0){");
                sb.AppendLine("               labels = this.GetLabels();");
                sb.AppendLine("               context.textAlign = 'center';");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (orientation == 'vertical')");
                sb.AppendLine("               size = canv.width;");
                sb.AppendLine("           else");
                sb.AppendLine("               size = canv.height;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               total += this.pvAdr[i].wert;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           var segmentStart = 0;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               context.fillStyle = this.colors[i];");
                sb.AppendLine();

                sb.AppendLine("               var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("               var segmentSize = size * percentage;");
                sb.AppendLine();

                sb.AppendLine("               if (orientation == 'vertical'){");
                sb.AppendLine("                   if (this.effekt == 'none'){");
                sb.AppendLine("                       context.fillRect(segmentStart, 0, segmentSize, canv.height);");
                sb.AppendLine("                   }else{");
                sb.AppendLine("                       drawEffect(context, this.effekt, segmentStart, 0, segmentSize, canv.height, this.colors[i], this.fg_color);");
                sb.AppendLine("                   }");
                sb.AppendLine();

                sb.AppendLine("                   if (labels != null && labels.length > i){");
                sb.AppendLine("                       context.fillStyle = this.fg_color;");
                sb.AppendLine();

                sb.AppendLine("                       switch (this.winkel){");
                sb.AppendLine("                           case 0:");
                sb.AppendLine("                               context.fillText(labels[i], segmentStart + (segmentSize / 2), canv.height / 2);");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 1:");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(segmentStart, canv.height);");
                sb.AppendLine("                               context.rotate(-Math.PI / 2);");
                sb.AppendLine("                               context.fillText(labels[i], canv.height / 2, segmentSize / 2);");
                sb.AppendLine("                               context.restore();");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 2:");
                sb.AppendLine("                               break;");
                sb.AppendLine("                           case 3:");
                sb.AppendLine("                               context.save();");
                sb.AppendLine("                               context.translate(segmentStart, canv.height);");

                sb.AppendLine("                               context.rotate(-3/2 * Math.PI);");
                sb.AppendLine("                               context.fillText(labels[i], -canv.height / 2, -segmentSize / 2);");
                sb.AppendLine("                               context.restore();");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   if (this.effekt == 'none'){");
                sb.AppendLine("                       context.fillRect(0, segmentStart, canv.width, segmentSize);");
                sb.AppendLine("                   }else{");
                // For the horizontal layout with an effect, the context is rotated a quarter turn
                // around the canvas centre so drawEffect's vertical layout can be reused; restore
                // undoes the transform.
                sb.AppendLine("                       context.save();");
                sb.AppendLine("                       context.translate(canv.width / 2, canv.height / 2);");
                sb.AppendLine("                       context.rotate(Math.PI / 2);");
                sb.AppendLine("                       context.translate(-canv.height / 2, -canv.width / 2);");

                sb.AppendLine("                       drawEffect(context, this.effekt, segmentStart, 0, segmentSize, canv.width, this.colors[i], this.fg_color);");
                sb.AppendLine("                       context.restore();");
                sb.AppendLine("                   }");
                sb.AppendLine();

                sb.AppendLine("                   if (labels != null && labels.length > i){");
                sb.AppendLine("                       context.fillStyle = this.fg_color;");
                sb.AppendLine("                       context.fillText(labels[i], canv.width / 2, segmentStart + (segmentSize / 2));");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine();

                sb.AppendLine("               segmentStart += segmentSize;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawpiechart
                sb.AppendLine("   this.drawPieChart = function(context){");
                sb.AppendLine("       if (context != null){");
                sb.AppendLine("           var centerX = 0;");
                sb.AppendLine("           var centerY = 0;");
                sb.AppendLine("           var radius = canv.width / 2 - 5;");
                sb.AppendLine("           var lastAngle = 0.0;");
                sb.AppendLine("           var total = 0;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               total += this.pvAdr[i].wert;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (this.border3D == 'true'){");
                sb.AppendLine("               centerX = canv.width / 2;");
                sb.AppendLine("               centerY = (canv.height / 2) + 2;");
                sb.AppendLine("           }else{");
                sb.AppendLine("               centerX = (canv.width / 2) + 1;");
                sb.AppendLine("               centerY = (canv.height / 2) + 5;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("               var angle = Math.PI * 2 * percentage;");
                sb.AppendLine();

                sb.AppendLine("               context.fillStyle = this.darkenedColors[i];");
                sb.AppendLine("               context.beginPath();");
                sb.AppendLine("               context.moveTo(centerX, centerY);");
                sb.AppendLine("               context.arc(centerX, centerY, radius, lastAngle, lastAngle + angle, false);");
                sb.AppendLine("               context.lineTo(centerX, centerY);");
                sb.AppendLine("               context.closePath();");
                sb.AppendLine("               context.fill();");
                sb.AppendLine();

                sb.AppendLine("               lastAngle += angle;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           centerX = canv.width / 2;");
                sb.AppendLine("           centerY = (canv.height / 2) - 1;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("               var angle = Math.PI * 2 * percentage;");
                sb.AppendLine();

                sb.AppendLine("               context.fillStyle = this.colors[i];");
                sb.AppendLine("               context.beginPath();");
                sb.AppendLine("               context.moveTo(centerX, centerY);");
                sb.AppendLine("               context.arc(centerX, centerY, radius, lastAngle, lastAngle + angle, false);");
                sb.AppendLine("               context.lineTo(centerX, centerY);");
                sb.AppendLine("               context.closePath();");
                sb.AppendLine("               context.fill();");
                sb.AppendLine();

                sb.AppendLine("               lastAngle += angle;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (this.labelType > 0){");
                sb.AppendLine("               this.drawLabelsRadial(context, total, centerX, centerY, radius);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawdoughnutchart
                sb.AppendLine("   this.drawDoughnutChart = function(context){");
                sb.AppendLine("       if (context != null){");
                sb.AppendLine("           var centerX = 0;");
                sb.AppendLine("           var centerY = 0;");
                sb.AppendLine("           var radius = canv.width / 2 - 5;");
                sb.AppendLine("           var lastAngle = 0.0;");
                sb.AppendLine("           var total = 0;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               total += this.pvAdr[i].wert;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (this.border3D == 'true'){");
                sb.AppendLine("               centerX = canv.width / 2;");
                sb.AppendLine("               centerY = (canv.height / 2) + 2;");
                sb.AppendLine("           }else{");
                sb.AppendLine("               centerX = (canv.width / 2) + 1;");
                sb.AppendLine("               centerY = (canv.height / 2) + 5;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           context.lineWidth = radius / 2;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("               var angle = Math.PI * 2 * percentage;");
                sb.AppendLine();

                sb.AppendLine("               context.strokeStyle = this.darkenedColors[i];");
                sb.AppendLine("               context.beginPath();");
                sb.AppendLine("               context.arc(centerX, centerY, radius * 0.75, lastAngle, lastAngle + angle, false);");
                sb.AppendLine("               context.stroke();");
                sb.AppendLine();
                sb.AppendLine("               lastAngle += angle;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           centerX = canv.width / 2;");
                sb.AppendLine("           centerY = (canv.height / 2) - 1;");
                sb.AppendLine();

                sb.AppendLine("           for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("               var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("               var angle = Math.PI * 2 * percentage;");
                sb.AppendLine();

                sb.AppendLine("               context.strokeStyle = this.colors[i];");
                sb.AppendLine("               context.beginPath();");
                sb.AppendLine("               context.arc(centerX, centerY, radius * 0.75, lastAngle, lastAngle + angle, false);");
                sb.AppendLine("               context.stroke();");
                sb.AppendLine();

                sb.AppendLine("               lastAngle += angle;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           context.lineWidth = 1;");
                sb.AppendLine();

                sb.AppendLine("           if (this.labelType > 0){");
                sb.AppendLine("               this.drawLabelsRadial(context, total, centerX, centerY, radius);");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // refresh
                sb.AppendLine("   this.refresh = function(){");
                sb.AppendLine("       this.draw();");
                sb.AppendLine("   }");
                sb.AppendLine();

                // initPV
                sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
                sb.AppendLine("       if (ws != null){");
                sb.AppendLine("           var pvString = '';");
                sb.AppendLine("           var anzeige = '';");
                sb.AppendLine();

                sb.AppendLine("           switch (this.dataType){");
                sb.AppendLine("               case 0: anzeige = 'FPmitVZ';break;");
                sb.AppendLine("               case 1: anzeige = 'FPmitVZ';break;");
                sb.AppendLine("               case 2: anzeige = 'GP';break;");
                sb.AppendLine("               default: anzeige = 'FPmitVZ';break;");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (this.pvAdr != null && this.pvAdr.length > 0){");
                sb.AppendLine("               for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                   this.pvAdr[i].setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("                   pvString += '$' + this.pvAdr[i].toString() + '/' + anzeige;");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("           if (this.statusAdr != null && this.statusAdr.bitanzahl > 0){");
                sb.AppendLine("               this.statusAdr.setPictureOffset(grOffset, pvOffset, ayOffset);");
                sb.AppendLine("               pvString += '$' + this.statusAdr.toString();");
                sb.AppendLine("           }");
                sb.AppendLine();

                sb.AppendLine("           if (pvString != null && pvString.length > 0)");
                sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // UPDATEPV
                sb.AppendLine("   this.UpdatePV = function(pvString){");
                sb.AppendLine("       if (pvString != null && pvString.length > 0){");
                sb.AppendLine("           var split = pvString.split('=');");
                sb.AppendLine("           if (split != null && split.length == 2){");
                sb.AppendLine("               if (this.pvAdr != null && this.pvAdr.length > 0){");
                sb.AppendLine("               if ((this.statusAdr != null) && (split[0] == this.statusAdr.toString()))");
                sb.AppendLine("                   this.statusAdr.wert = parseFloat(split[1]);");

                sb.AppendLine("                   for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                       if (this.pvAdr[i].toString() == split[0]){");
                sb.AppendLine("                           this.pvAdr[i].wert = parseFloat(split[1]);");
                sb.AppendLine("                           break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // getlabels
                sb.AppendLine("   this.GetLabels = function(){");
                sb.AppendLine("       var labels = new Array();");
                sb.AppendLine();

                sb.AppendLine("       if (this.pvAdr != null && this.pvAdr.length > 0){");
                sb.AppendLine("           switch (this.labelType){");
                sb.AppendLine("               case 1:");
                sb.AppendLine("                   var total = 0;");
                sb.AppendLine();

                sb.AppendLine("                   for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                       total += this.pvAdr[i].wert;");
                sb.AppendLine("                   }");
                sb.AppendLine();

                sb.AppendLine("                   for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                       var percentage = (this.pvAdr[i].wert / total) * 100;");
                sb.AppendLine("                       labels[i] = percentage.toFixed(1) + this.unit;");
                sb.AppendLine("                   }");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               case 2:");
                sb.AppendLine("                   if (this.dataType == 2){");
                sb.AppendLine("                       for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                           labels[i] = this.formatNumber(this.pvAdr[i].wert, 1, 2) + this.unit;");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }else{");
                sb.AppendLine("                       for (var i = 0; i < this.pvAdr.length; i++){");
                sb.AppendLine("                           labels[i] = this.formatNumber(this.pvAdr[i].wert, 1, 0) + this.unit;");
                sb.AppendLine("                       }");
                sb.AppendLine("                   }");
                sb.AppendLine("                   break;");
                sb.AppendLine();

                sb.AppendLine("               default:");
                sb.AppendLine("                   break;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine();

                sb.AppendLine("       return labels;");
                sb.AppendLine("   }");
                sb.AppendLine();

                // drawlableradial
                sb.AppendLine("   this.drawLabelsRadial = function(context, total, centerX, centerY, radius){");
                sb.AppendLine("               var lastAngle = 0.0;");
                sb.AppendLine("               var angle = 0.0");
                sb.AppendLine("               var textX = 0;");
                sb.AppendLine("               var textY = 0;");
                sb.AppendLine("               var angleMultiply = 0.0174532924;");
                sb.AppendLine("               var labels = this.GetLabels();");
                sb.AppendLine();

                sb.AppendLine("               context.fillStyle = this.fg_color;");
                sb.AppendLine("               context.textAlign = 'center';");
                sb.AppendLine("               context.textBaseline = 'middle';");
                sb.AppendLine();

                sb.AppendLine("               if (labels != null && labels.length > 0){");
                sb.AppendLine("                   for (var i = 0; i < labels.length; i++){");
                sb.AppendLine("                       var percentage = this.pvAdr[i].wert / total;");
                sb.AppendLine("                       angle =  360 * percentage;");
                sb.AppendLine("                       textX = centerX + Math.cos((lastAngle + angle / 2) * angleMultiply) * radius * 0.75;");
                sb.AppendLine("                       textY = centerY + Math.sin((lastAngle + angle / 2) * angleMultiply) * radius * 0.75;");
                sb.AppendLine();

                sb.AppendLine("                       context.fillText(labels[i], textX, textY);");
                sb.AppendLine("                       lastAngle += angle;");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine("   }");
                sb.AppendLine();

                // formatnumber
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

                // formatvorkomma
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

                // formatnachkomma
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

                sb.AppendLine("};"); // Ende der JS-Klasse, linksbündig und mit schließendem Bracket und Semikolon

                // Variablen-Pointer wieder löschen
                sb = null;

            }
            catch (System.Exception)
            {
            }

            return definition.ToString(); // Das hier ist das Rückgabeargument der Function GetHTMLDefinition
        }
        public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
        {
            // Emits a div and a script block that creates a canvas, instantiates chartfeld from
            // GetHTMLDefinition, assigns every setting, colour and address, and ends with refresh.
            // On any exception an empty string is returned.
            StringBuilder content = null;
            String fontString = null;
            Font myFont;

            try
            {
                content = new StringBuilder();

                //Schriftart- und größe aus Sprache auslesen
                fontString = String.Empty;
                // The web-remote language setting minus 1, clamped to the list, picks the font.
                // Example: language 0 becomes index 0, and language 9 with three fonts becomes
                // index 2.
                myFont = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
                if (myFont.Bold)
                {
                    fontString = fontString + "Bold ";
                }
                if (myFont.Italic)
                {
                    fontString = fontString + "Italic ";
                }
                // The size is rounded to whole points. Example: a bold 12-point font gives 'Bold
                // 12pt ' followed by the font name.
                fontString = fontString + Math.Round(myFont.Size) + "pt ";
                fontString = fontString + myFont.Name;
                myFont = null;

                StringBuilder sb = content;
                sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height));
                sb.AppendLine("<script>");
                sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
                sb.AppendLine("           var canvas = document.createElement('canvas');");
                sb.AppendLine("           canvas.width = " + Width + ";");
                sb.AppendLine("           canvas.height = " + Height + ";");
                sb.AppendLine("           div.appendChild(canvas);");

                sb.AppendLine();

                sb.AppendLine("           fieldList[" + fieldIndex + "] = new chartfeld(canvas);");
                sb.AppendLine("           fieldList[" + fieldIndex + "].fieldIndex = " + fieldIndex + ";");

                // Booleans are written as lower-case strings because the script compares them
                // against 'true' and 'false'.
                sb.AppendLine("           fieldList[" + fieldIndex + "].border3D = '" + Mode3D.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].transparent = '" + Transparent.ToString().ToLower() + "';");
                // The lower-cased effect name is compared against 'none' in the script.
                sb.AppendLine("           fieldList[" + fieldIndex + "].effekt = '" + ((FieldEffect)Effect).ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].font = '" + fontString + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].winkel = " + Winkel + ";");
                sb.AppendLine("           fieldList[" + fieldIndex + "].chartType = " + CHART_TYP + ";");
                sb.AppendLine("           fieldList[" + fieldIndex + "].showGrid = '" + Grid.ToString().ToLower() + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].labelType = " + Legende + ";");
                sb.AppendLine("           fieldList[" + fieldIndex + "].dataType = " + DatenTypAnzeige + ";");
                // Backslashes are doubled before quotes are escaped; in the other order the
                // backslash added before a quote would be doubled too. Example: a'b becomes a\'b.
                sb.AppendLine("           fieldList[" + fieldIndex + "].unit = '" + Einheit.Replace("\\", "\\\\").Replace("'", "\\'") + "';");
                sb.AppendLine();

                // ColorTranslator.ToHtml turns each colour into an HTML colour string.
                sb.AppendLine("           fieldList[" + fieldIndex + "].bg_color = '" + ColorTranslator.ToHtml(Farbe_Hintergrund.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].fg_color = '" + ColorTranslator.ToHtml(Farbe_Vordergrund.ToColor()) + "';");
                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors = new Array();");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[0] = '" + ColorTranslator.ToHtml(Farbe_Wert1.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[1] = '" + ColorTranslator.ToHtml(Farbe_Wert2.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[2] = '" + ColorTranslator.ToHtml(Farbe_Wert3.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[3] = '" + ColorTranslator.ToHtml(Farbe_Wert4.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[4] = '" + ColorTranslator.ToHtml(Farbe_Wert5.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[5] = '" + ColorTranslator.ToHtml(Farbe_Wert6.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[6] = '" + ColorTranslator.ToHtml(Farbe_Wert7.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[7] = '" + ColorTranslator.ToHtml(Farbe_Wert8.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[8] = '" + ColorTranslator.ToHtml(Farbe_Wert9.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[9] = '" + ColorTranslator.ToHtml(Farbe_Wert10.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[10] = '" + ColorTranslator.ToHtml(Farbe_Wert11.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[11] = '" + ColorTranslator.ToHtml(Farbe_Wert12.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[12] = '" + ColorTranslator.ToHtml(Farbe_Wert13.ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].colors[13] = '" + ColorTranslator.ToHtml(Farbe_Wert14.ToColor()) + "';");

                // recLength is the number of values, lastLength the PV step between them (1 for
                // 16-bit, 2 for 32-bit), and MaxWert the bit width of each value address.
                int recLength = 0;
                int lastLength = 1;
                int MaxWert = 16;

                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    // Data type 0 means 16-bit values; every other type is treated as 32-bit, as
                    // CalcValues does for types 1 and 2.
                    if (DatenTypAnzeige == 0)
                    {
                        recLength = Adresse.BitAnzahl / 16;
                    }
                    else
                    {
                        recLength = Adresse.BitAnzahl / 32;
                        lastLength = 2;
                        MaxWert = 32;
                    }
                }
                // More than 14 values reuse the colours cyclically: colors[14] copies colors[0],
                // colors[27] copies colors[13] and colors[28] copies colors[0] again, the same
                // cycle as OnPaint's C1 % 14.
                if (recLength > 13)
                {
                    int colCount = 0;
                    for (int i = 14; i <= recLength - 1; i++)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex + "].colors[" + i + "] = fieldList[" + fieldIndex + "].colors[" + colCount + "];");
                        colCount++;

                        if (colCount > 13)
                        {
                            colCount = 0;
                        }
                    }
                }

                sb.AppendLine();
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors = new Array();");
                // This darkened set colours the pie and ring shadow pass in the script.
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[0] = '" + ColorTranslator.ToHtml(Farbe_Wert1.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[1] = '" + ColorTranslator.ToHtml(Farbe_Wert2.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[2] = '" + ColorTranslator.ToHtml(Farbe_Wert3.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[3] = '" + ColorTranslator.ToHtml(Farbe_Wert4.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[4] = '" + ColorTranslator.ToHtml(Farbe_Wert5.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[5] = '" + ColorTranslator.ToHtml(Farbe_Wert6.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[6] = '" + ColorTranslator.ToHtml(Farbe_Wert7.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[7] = '" + ColorTranslator.ToHtml(Farbe_Wert8.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[8] = '" + ColorTranslator.ToHtml(Farbe_Wert9.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[9] = '" + ColorTranslator.ToHtml(Farbe_Wert10.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[10] = '" + ColorTranslator.ToHtml(Farbe_Wert11.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[11] = '" + ColorTranslator.ToHtml(Farbe_Wert12.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[12] = '" + ColorTranslator.ToHtml(Farbe_Wert13.Darken().ToColor()) + "';");
                sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[13] = '" + ColorTranslator.ToHtml(Farbe_Wert14.Darken().ToColor()) + "';");


                if (recLength > 13)
                {
                    int colCount = 0;
                    for (int i = 14; i <= recLength - 1; i++)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex + "].darkenedColors[" + i + "] = fieldList[" + fieldIndex + "].darkenedColors[" + colCount + "];");
                        colCount++;

                        if (colCount > 13)
                        {
                            colCount = 0;
                        }
                    }
                }

                sb.AppendLine();
                // One address per value, consecutive from the main address: with PV 100 and 32-bit
                // values they are PV 100, 102, 104 and so on. With the picture-offset flag set,
                // Offset_GR and Offset_PV are added here.
                if (Adresse != null && Adresse.BitAnzahl > 0)
                {
                    sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr = new Array();");

                    int AnzahlDurchlaeufe = recLength - 1;
                    for (int i = 0; i <= AnzahlDurchlaeufe; i++)
                    {
                        PVADR addr = new PVADR(Adresse.GR, Adresse.PV + lastLength * i, 0, MaxWert, 0);
                        if (Adresse.BildOffset_Verwenden)
                        {
                            addr = new PVADR(Adresse.GR + Offset_GR, Adresse.PV + (lastLength * i) + Offset_PV, 0, MaxWert, 0);
                        }

                        sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr[" + i + "] = new PVAdr(" + addr.ToWebRemoteString() + ");");
                        sb.AppendLine("           fieldList[" + fieldIndex + "].pvAdr[" + i + "].usePictureOffset = '" + Adresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    }
                }

                // The optional status address; when its picture-offset flag is set, all three
                // offsets, including the array offset, are passed to ToWebRemoteString.
                if (StatusAdresse != null && StatusAdresse.BitAnzahl > 0)
                {
                    if (StatusAdresse.BildOffset_Verwenden)
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) + ");");
                    }
                    else
                    {
                        sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr = new PVAdr(" + StatusAdresse.ToWebRemoteString() + ");");
                    }
                    sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureOffset = '" + StatusAdresse.BildOffset_Verwenden.ToString().ToLower() + "';");
                    sb.AppendLine("           fieldList[" + fieldIndex + "].statusAdr.usePictureArrayOffset = '" + StatusAdresse.ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
                }

                // Draws once right after setup.
                sb.AppendLine("           fieldList[" + fieldIndex + "].refresh();");
                sb.AppendLine("</script>");
               
                // Variablen-Pointer wieder löschen
                sb = null;
            }
            catch (System.Exception)
            {
                // Discarding the builder makes the method return an empty string rather than
                // partial script.
                content = null;
            }
            finally
            {
                fontString = null;
            }
            if (content != null)
            {
                return content.ToString();
            }
            return string.Empty;
        }

    }
}
