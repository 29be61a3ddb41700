/*
 * Feld_RezeptLaden is a screen field that shows either a localized text or a rotatable symbol
 * image, with optional 3D border, transparency and effect fill, and it emits matching
 * HTML/JavaScript for the web view. Designer properties write into private pr_ fields and raise
 * the global change flag; CheckSize and OnPaint read the same fields to size and draw the control.
 * Instances come from a parameterless constructor that copies a stored default template through
 * setViewSettings, or from a cOldFeldDaten record whose packed values are unpacked.
 * GetHTMLDefinition emits the shared rezeptladen JavaScript class, and GetHTML emits per-field
 * script that sets up one instance of it.
 */
namespace ValvoTra
{
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Runtime.CompilerServices;
	using System.Text;
	using System.Windows.Forms;

	/// <summary>
	/// Two display slots exist for texts and symbols, but OnPaint and the generated script draw
	/// only slot 0; slot 1 is only copied, converted and written out as anzeige[1].
	/// </summary>
	public class Feld_RezeptLaden : Feld
	{

		private int pr_Passwort;
		private bool pr_Mode3D;
		private int pr_AnzeigeAls;
		private string pr_Funktionstaste;
		private int pr_RezeptSegment;
		private int pr_Winkel;
		private int pr_Ausrichtung;
		private int pr_lastWinkel;
		private int pr_actualWinkel;
		private bool pr_transparent;
		/// <summary>
		/// Four colors: index 0 is the background, index 2 the text and foreground color, and 1 and
		/// 3 are written to the web script as the second background and foreground entries.
		/// </summary>
		private List<Color> pr_Farbwahl;
		private int[] pr_TextNR;
		/// <summary>
		/// Each symbol number packs group and number as group * 100 + number, so 1203 means group
		/// 12, symbol 3; a negative value means no symbol and stops drawing and export.
		/// </summary>
		private int[] pr_SymbolNR;
		/// <summary>
		/// Paths built from pr_SymbolNR as SymbolPath + "GG\NN"; they are the keys passed to
		/// GlobalFile.GetSymbolFromCache.
		/// </summary>
		private string[] pr_SymbolName;
		private bool pr_SymbolLoaded;

		/// <summary>
		/// The getter only supplies the placeholder text for the grid cell; editing goes through
		/// the UITypeEditor named in the attribute.
		/// </summary>
		[CustomPropertyGrid.PropertyOrder(11), CustomPropertyGrid.customDescription("*Darstellung_desc"), Editor(typeof(CustomPropertyGrid.ViewEditor), typeof(UITypeEditor)), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Dars")]
		public string Darstellung
		{
			get
			{
				return "...";
			}
		}

		[CustomPropertyGrid.PropertyOrder(0x63), CustomPropertyGrid.DisplayName("*BackgrndTransparent"), CustomPropertyGrid.customDescription("*BackgrndTransparent_desc"), TypeConverter(typeof(BooleanConverter)), CustomPropertyGrid.customCategory("*Darstellung")]
		public bool Transparent
		{
			get
			{
				return this.pr_transparent;
			}
			set
			{
				// The change flag is raised only on a real change, unlike most other setters here,
				// which raise it on every assignment.
				if (value != this.pr_transparent)
				{
					this.pr_transparent = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[CustomPropertyGrid.customCategory("*Verhalten"), TypeConverter(typeof(PasswortConverter)), CustomPropertyGrid.customDescription("*Berechtigung_desc"), CustomPropertyGrid.DisplayName("*Passwort"), CustomPropertyGrid.PropertyOrder(9)]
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

		[CustomPropertyGrid.customDescription("*3DRahmen_desc"), CustomPropertyGrid.DisplayName("*3DRahmen"), CustomPropertyGrid.PropertyOrder(10), CustomPropertyGrid.customCategory("*Darstellung"), TypeConverter(typeof(BooleanConverter))]
		public bool Mode3D
		{
			get
			{
				return this.pr_Mode3D;
			}
			set
			{
				// A 3D border adds 2 pixels on each side, so the size is checked again right away.
				this.pr_Mode3D = value;
				this.CheckSize(false);
				GlobalFile.SetChangeFlag(true);
			}
		}

		[TypeConverter(typeof(AnzeigeConverter)), CustomPropertyGrid.PropertyOrder(7), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*AnzeigeAls"), CustomPropertyGrid.customDescription("*AnzeigeAls_desc")]
		public int AnzeigeAls
		{
			get
			{
				return this.pr_AnzeigeAls;
			}
			set
			{
				this.pr_AnzeigeAls = value;
				// Only symbol mode (value above 0) has a natural size; text mode leaves the
				// current size alone.
				if (value > 0)
				{
					this.CheckSize(false);
				}
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.PropertyOrder(12), Editor(typeof(CustomPropertyGrid.ShortCutSelector), typeof(UITypeEditor)), TypeConverter(typeof(ShortCutConverter)), CustomPropertyGrid.customDescription("*Funktionstaste_desc"), CustomPropertyGrid.DisplayName("*Funktionstaste")]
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

		[CustomPropertyGrid.DisplayName("*RezeptSegment"), CustomPropertyGrid.customCategory("*Verhalten"), CustomPropertyGrid.customDescription("*RezeptSegment_desc"), TypeConverter(typeof(ZeigerBreiteConverter)), CustomPropertyGrid.PropertyOrder(8)]
		public int RezeptSegment
		{
			get
			{
				return this.pr_RezeptSegment;
			}
			set
			{
				// Values outside 1 to 16 are dropped without error, and the old value is kept.
				if ((value >= 1) & (value <= 0x10))
				{
					this.pr_RezeptSegment = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*Rotation"), CustomPropertyGrid.PropertyOrder(14), CustomPropertyGrid.customDescription("*Rotation_desc"), TypeConverter(typeof(RotationConverter))]
		public int Winkel
		{
			get
			{
				return this.pr_Winkel;
			}
			set
			{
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
			set
			{
				this.pr_Farbwahl = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[CustomPropertyGrid.customDescription("*Ausrichtung_desc"), CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.DisplayName("*TextOrder"), TypeConverter(typeof(AusrichtungConverter)), CustomPropertyGrid.PropertyOrder(13), Browsable(false)]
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

		[CustomPropertyGrid.customCategory("*Darstellung"), CustomPropertyGrid.customDescription("*Auto_Size_desc"), CustomPropertyGrid.DisplayName("*Auto_Size"), CustomPropertyGrid.PropertyOrder(8), TypeConverter(typeof(BooleanConverter))]
		public virtual bool Auto_Size
		{
			get
			{
				return this.pr_Autosize;
			}
			set
			{
				// Turning auto size on sizes the field at once, but only in symbol mode with a
				// symbol in slot 0; turning it off keeps the current size.
				if (value)
				{
					if (value != this.pr_Autosize)
					{
						this.pr_Autosize = value;
						if ((this.AnzeigeAls > 0) && (this.pr_SymbolNR[0] >= 0))
						{
							this.CheckSize(false);
						}
					}
				}
				else
				{
					this.pr_Autosize = value;
				}
				GlobalFile.SetChangeFlag(true);
			}
		}

		/// <summary>
		/// Runs on every resize so that an auto-sized field snaps back to its symbol size when the
		/// user drags it.
		/// </summary>
		private void Feld_Schalter_SizeChanged(object sender, EventArgs e)
		{
			this.CheckSize(false);
		}

		/// <summary>
		/// Forceflag sizes the field even when Auto_Size is off; text mode is never resized here.
		/// </summary>
		public override void CheckSize(bool Forceflag = false)
		{
			if (this.Auto_Size | Forceflag)
			{
				if ((this.AnzeigeAls > 0) && (this.pr_SymbolNR[0] >= 0))
				{
					// The rotated symbol comes from the cache, so at 90 or 270 degrees its width
					// and height are already swapped.
					Image symbolFromCache = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, true);
					int height = symbolFromCache.Height;
					int width = symbolFromCache.Width;
					symbolFromCache = null;
					// Adds the 2-pixel border on each side that OnPaint later insets; a 32 x 24
					// symbol becomes 36 x 28.
					if (this.pr_Mode3D)
					{
						height = checked(height + 4);
						width = checked(width + 4);
					}
					// Setting Width/Height fires SizeChanged, which calls this method again; since
					// the sizes then match, that nested call changes nothing and the recursion
					// stops.
					if ((this.Width != width) || (this.Height != height))
					{
						this.Width = width;
						this.Height = height;
						this.Invalidate();
						// Moves the selection markers in the current picture editor to the new
						// bounds.
						if (GlobalFile.frmMain0.currentPicture != null)
						{
							GlobalFile.frmMain0.currentPicture.AdjustMarkers_From_Extern(this);
						}
					}
				}
			}
		}

		[Browsable(false)]
		public List<Font> Sprache
		{
			get
			{
				return this.pr_Sprache;
			}
			set
			{
				this.pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		/// <summary>
		/// Exposed under the name SymbolNr; writing a slot does not rebuild pr_SymbolName, so
		/// callers must also call set_SymbolName.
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
				this.pr_lastWinkel = 0;
				GlobalFile.SetChangeFlag(true);
			}
		}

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
		/// Only creates the slot arrays and sets the picture number; the other settings are left
		/// for the caller to fill in.
		/// </summary>
		public Feld_RezeptLaden(int pic)
		{
			this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
			this.pr_TextNR = new int[2];
			this.pr_SymbolNR = new int[2];
			this.pr_SymbolName = new string[2];
			base.BildNr = pic;
		}

		public Feld_RezeptLaden()
		{
			this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
			this.pr_TextNR = new int[2];
			this.pr_SymbolNR = new int[2];
			this.pr_SymbolName = new string[2];
			base.FeldName = string.Empty;
			this.Layer = 0;
			this.pr_Funktionstaste = "ohne";
			this.pr_Ausrichtung = 1;
			this.pr_RezeptSegment = 1;
			// Entry 15 of the field defaults is the template; setViewSettings copies from it only
			// when it is a Feld_RezeptLaden, with existingField false so size and content are
			// copied too.
			this.setViewSettings(GlobalFile.fieldDefaults[15], false);
		}

		/// <summary>
		/// Builds a field from an old-format data record, unpacking its packed values into the
		/// current properties.
		/// </summary>
		public Feld_RezeptLaden(cOldFeldDaten f)
		{
			this.SizeChanged += new EventHandler(this.Feld_Schalter_SizeChanged);
			this.pr_TextNR = new int[2];
			this.pr_SymbolNR = new int[2];
			this.pr_SymbolName = new string[2];
			this.pr_Feldnummer = f.FeldNum;
			base.FeldName = f.FeldNam.TrimEnd(new char[0]);
			// The info text number is split over two byte-sized parameters, high byte in parameter
			// 5: parameters 1 and 2 give 1 * 256 + 2 = 258.
			this.InfoText = checked((f.get_TextPara(5) * 0x100) + f.get_TextPara(4));
			this.Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			this.isMarkiert = false;
			this.BildNr = f.BildNr;
			// Layers outside 0 to 15 fall back to layer 0.
			if ((f.Layer >= 0) && (f.Layer <= 15))
			{
				this.Layer = f.Layer;
			}
			else
			{
				this.Layer = 0;
			}
			this.isFixed = f.Fixed;
			this.RoundCorners = f.RoundCorners;
			this.Effect = f.Effect;
			this.FieldgroupableBlocked = true;
			this.Passwort = f.PassWort;
			this.Mode3D = f.D3Darst != 0;
			// Bit 0x80 of text parameter 0 selects symbol mode, so AnzeigeAls becomes either 0 or
			// 128, never 1.
			this.AnzeigeAls = checked((int)((uint)f.get_TextPara(0) & 0x80L));
			this.Funktionstaste = f.HotKey.TrimEnd(new char[0]);
			// The record stores the segment zero-based; 0 becomes 1, and a stored 16 gives 17,
			// which the setter drops, leaving the field unset.
			this.RezeptSegment = checked(f.Adresse1 + 1);
			this.Winkel = f.Winkel;
			this.Ausrichtung = 1;
			this.pr_Farbwahl = new List<Color>();
			int colorIndex = 0;
			do
			{
				// Stored colors have red and blue swapped, and alpha is forced to 255: stored
				// 0x000000FF arrives as blue 0xFF and becomes opaque red.
				Color color = Color.FromArgb(checked((int)f[colorIndex]));
				this.pr_Farbwahl.Add(Color.FromArgb(0xff, color.B, color.G, color.R));
				colorIndex = checked(colorIndex + 1);
			}
			while (colorIndex <= 3);
			this.BackColor = this.Farbwahl[0];
			// The record holds fonts for the first three languages.
			int fontIndex = 0;
			do
			{
				this.pr_Sprache.Add(f.getFont(fontIndex));
				fontIndex = checked(fontIndex + 1);
			}
			while (fontIndex <= 2);
			// Languages past the third get a 10-point sans serif font; with LanguageCount 5,
			// lastExtraFont is 1 and two fonts are added.
			if (GlobalFile.glbProject.LanguageCount > 3)
			{
				int lastExtraFont = checked(GlobalFile.glbProject.LanguageCount - 4);
				int extraFontIndex = 0;
				while (extraFontIndex <= lastExtraFont)
				{
					this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
					extraFontIndex = checked(extraFontIndex + 1);
				}
			}
			// The same two vote values fill either the text numbers or the symbol numbers,
			// depending on the display-mode bit.
			if (((uint)f.get_TextPara(0) & 0x80L) == 0L)
			{
				int lastText = checked(this.pr_TextNR.Length - 1);
				int textIndex = 0;
				while (textIndex <= lastText)
				{
					this.set_TextNr(textIndex, f.get_TextVote(textIndex));
					textIndex = checked(textIndex + 1);
				}
			}
			else
			{
				int lastSymbol = checked(this.pr_SymbolNR.Length - 1);
				int symbolIndex = 0;
				while (symbolIndex <= lastSymbol)
				{
					this[symbolIndex] = f.get_TextVote(symbolIndex);
					symbolIndex = checked(symbolIndex + 1);
				}
			}
			// Symbol paths are built for both slots in either mode: symbol number 1203 gives
			// SymbolPath + "12\03".
			int lastIndex = checked(this.pr_SymbolNR.Length - 1);
			int index = 0;
			while (index <= lastIndex)
			{
				int symbolGroup = this[index] / 100;
				int symbolNumber = this[index] % 100;
				this.set_SymbolName(index, GlobalFile.SymbolPath + Strings.Right("00" + symbolGroup.ToString(), 2) + @"\" + Strings.Right("00" + symbolNumber.ToString(), 2));
				index = checked(index + 1);
			}
			// GlobalFile.IsBit16 on bit 6 of text parameter 0 switches the background to
			// transparent.
			if (GlobalFile.IsBit16(f.get_TextPara(0), 6))
			{
				this.pr_transparent = true;
			}
			this.pr_Autosize = f.Auto_Size;
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			// A transparent field skips the effect fill and sets BackColor to Transparent on every
			// paint.
			if (this.pr_transparent)
			{
				this.BackColor = Color.Transparent;
			}
			else
			{
				Graphics effectGraphics = pe.Graphics;
				// DrawEffect fills the background from color 0 and color 2 with the field's Effect
				// setting.
				this.DrawEffect(ref effectGraphics, this.Effect, this.Width, this.Height, this.Farbwahl[0], this.Farbwahl[2]);
			}
			this.ForeColor = this.Farbwahl[2];
			int width = this.Width;
			int height = this.Height;
			int x = 0;
			int y = 0;
			// This inset matches the 4 pixels CheckSize adds, so content never overlaps the
			// 2-pixel border.
			if (this.pr_Mode3D)
			{
				x = 2;
				y = 2;
				width = checked(width - 4);
				height = checked(height - 4);
			}
			if (this.AnzeigeAls == 0)
			{
				string text;
				// The text key uses AktuelleSprache + 1, while the font list below is indexed by
				// AktuelleSprache itself.
				try
				{
					Hashtable fieldTextList = GlobalFile.glbProject.FieldTextList;
					TextKey key = new TextKey(this.get_TextNr(0), checked(GlobalFile.glbProject.AktuelleSprache + 1));
					text = Conversions.ToString(fieldTextList[key]);
				}
				catch (Exception exception)
				{
					// Any lookup failure falls back to the field's info text, so painting goes on.
					ProjectData.SetProjectError(exception);
					text = this.FeldInfo;
					ProjectData.ClearProjectError();
				}
				Graphics graphics = pe.Graphics;
				Color textColor = this.pr_Farbwahl[2];
				List<Font> fonts = this.pr_Sprache;
				int aktuelleSprache = GlobalFile.glbProject.AktuelleSprache;
				Font font = fonts[aktuelleSprache];
				// The font is passed by reference, so the drawing helper may swap it; writing it
				// back keeps the language font list in step.
				this.DrawStringWordWrapped(ref graphics, text, x, y, width, height, textColor, ref font, this.pr_Ausrichtung, this.pr_Winkel);
				fonts[aktuelleSprache] = font;
			}
			else if (this.pr_SymbolNR[0] >= 0 && width > 0 && height > 0)
			{
				// Symbols are drawn only when slot 0 has a symbol and the inset area is not empty,
				// and they are stretched to fill the inner rectangle.
				Image symbolFromCache = GlobalFile.GetSymbolFromCache(this.get_SymbolName(0), this.Winkel, false);
				GlobalFile.DrawImage(pe.Graphics, symbolFromCache, x, y, width, height, false);
				symbolFromCache = null;
			}
			if (this.pr_Mode3D)
			{
				// Square corners, or a rounding value that RoundingInvalid rejects, get a
				// line-drawn raised frame: two light lines top and left, two dark lines right and
				// bottom.
				if ((this.RoundCorners == 0L) || this.RoundingInvalid(this.RoundCorners))
				{
					Pen lightPen = new Pen(GlobalFile.BorderColorLight, 1f);
					Pen darkPen = new Pen(GlobalFile.BorderColorDark, 1f);
					Pen lightLightPen = new Pen(GlobalFile.BorderColorLightLight, 1f);
					Pen darkDarkPen = new Pen(GlobalFile.BorderColorDarkDark, 1f);
					pe.Graphics.DrawLine(lightPen, 0, 0, 0, this.Height);
					pe.Graphics.DrawLine(lightLightPen, 1, 0, 1, checked(this.Height - 1));
					pe.Graphics.DrawLine(lightPen, 0, 0, this.Width, 0);
					pe.Graphics.DrawLine(lightLightPen, 1, 1, this.Width, 1);
					checked
					{
						pe.Graphics.DrawLine(darkPen, this.Width - 2, 1, this.Width - 2, this.Height);
					}
					checked
					{
						pe.Graphics.DrawLine(darkDarkPen, this.Width - 1, 0, this.Width - 1, this.Height);
					}
					checked
					{
						pe.Graphics.DrawLine(darkPen, 1, this.Height - 2, this.Width - 2, this.Height - 2);
					}
					checked
					{
						pe.Graphics.DrawLine(darkDarkPen, 0, this.Height - 1, this.Width, this.Height - 1);
					}
					lightPen.Dispose();
					darkPen.Dispose();
					lightLightPen.Dispose();
					darkDarkPen.Dispose();
					lightPen = null;
					darkPen = null;
					lightLightPen = null;
					darkDarkPen = null;
				}
				else
				{
					// Rounded corners go to DrawBorder_3D with thicker pens, 3 pixels for the
					// outer light and dark pair and 2 for the inner pair.
					Pen roundDarkPen = new Pen(GlobalFile.BorderColorDark, 3f);
					Pen roundLightPen = new Pen(GlobalFile.BorderColorLight, 3f);
					Pen roundDarkDarkPen = new Pen(GlobalFile.BorderColorDarkDark, 2f);
					Pen roundLightLightPen = new Pen(GlobalFile.BorderColorLightLight, 2f);
					this.DrawBorder_3D(pe.Graphics, this.RoundCorners, roundLightLightPen, roundDarkDarkPen, roundLightPen, roundDarkPen, this.Width, this.Height);
					roundDarkPen.Dispose();
					roundLightPen.Dispose();
					roundDarkDarkPen.Dispose();
					roundLightLightPen.Dispose();
					roundDarkPen = null;
					roundLightPen = null;
					roundDarkDarkPen = null;
					roundLightLightPen = null;
				}
			}
			// The base paint runs last, after the background, content and border.
			base.OnPaint(pe);
		}

		public override string ToString()
		{
			// Localized display name for this field type, taken from the language resource key.
			return GlobalFile.Language.GetString("*field_rezept_rezeptladen");
		}

		/// <summary>
		/// Returns the JavaScript class that every web field of this type shares; GetHTML then
		/// creates one instance per field and fills in its settings.
		/// </summary>
		public static string GetHTMLDefinition()
		{
			StringBuilder builder = null;
			try
			{
				builder = new StringBuilder();
				builder.AppendLine("var rezeptladen = function(canvas){");
				builder.AppendLine();
				builder.AppendLine("   var canv;");
				builder.AppendLine("   var that = this;");
				builder.AppendLine();
				// Flags such as border3D, transparent and mouseDown hold the strings 'true' and
				// 'false', not booleans, to match the lowercased C# bool text GetHTML writes.
				builder.AppendLine("   this.anzeigeAls = 0;");
				builder.AppendLine("   this.winkel = 0;");
				builder.AppendLine("   this.border3D = 'false';");
				builder.AppendLine("   this.effekt = 'none';");
				builder.AppendLine("   this.transparent = 'false';");
				builder.AppendLine("   this.bg_colors = new Array();");
				builder.AppendLine("   this.fg_colors = new Array();");
				builder.AppendLine("   this.anzeige = new Array();");
				builder.AppendLine("   this.font = '16px Arial';");
				builder.AppendLine("   this.rezeptsegment = 1;");
				builder.AppendLine("   this.berechtigung = 0;");
				builder.AppendLine("   this.fieldIndex = 0;");
				builder.AppendLine("   this.mouseDown = 'false';");
				builder.AppendLine("   this.img = null;");
				builder.AppendLine();
				builder.AppendLine("   function constr(){");
				builder.AppendLine("       canv = canvas;");
				builder.AppendLine("   };constr();");
				builder.AppendLine();
				builder.AppendLine("   this.draw = function(){");
				builder.AppendLine("       var context = canv.getContext('2d');");
				builder.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				builder.AppendLine();
				builder.AppendLine("       var anzeigeIndex = 0;");
				builder.AppendLine();
				// The background is filled with a plain color when effekt is 'none', which is the
				// exact text GetHTML must produce from Effect; any other value is handed to
				// drawEffect.
				builder.AppendLine("       if (this.transparent == 'false'){");
				builder.AppendLine("           if (this.effekt == 'none'){");
				builder.AppendLine("               context.fillStyle = this.bg_colors[anzeigeIndex];");
				builder.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
				builder.AppendLine("           }else{");
				builder.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_colors[anzeigeIndex], this.fg_colors[anzeigeIndex]);");
				builder.AppendLine("           }");
				builder.AppendLine("       }");
				builder.AppendLine();
				builder.AppendLine("       switch (this.anzeigeAls){");
				builder.AppendLine("           case 0:");
				builder.AppendLine("               context.fillStyle = this.fg_colors[anzeigeIndex];");
				builder.AppendLine("               context.font = this.font;");
				builder.AppendLine("               context.textBaseline = 'middle';");
				builder.AppendLine();
				builder.AppendLine("               var w = canv.width;");
				builder.AppendLine("               var h = canv.height;");
				builder.AppendLine();
				// winkel 1 rotates by -90 degrees, 2 by 180 and 3 by +90; for 1 and 3 the width
				// and height swap so the text wraps across the rotated width.
				builder.AppendLine("               switch (this.winkel){");
				builder.AppendLine("                       case 1:");
				builder.AppendLine("                               context.save();");
				builder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				builder.AppendLine("                               context.rotate(-0.5 * Math.PI);");
				builder.AppendLine("                               w = canv.height;");
				builder.AppendLine("                               h = canv.width;");
				builder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				builder.AppendLine("                               break;");
				builder.AppendLine("                       case 2:");
				builder.AppendLine("                               context.save();");
				builder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				builder.AppendLine("                               context.rotate(-Math.PI);");
				builder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				builder.AppendLine("                               break;");
				builder.AppendLine("                       case 3:");
				builder.AppendLine("                               context.save();");
				builder.AppendLine("                               context.translate(canv.width / 2, canv.height / 2);");
				builder.AppendLine("                               context.rotate(0.5 * Math.PI);");
				builder.AppendLine("                               w = canv.height;");
				builder.AppendLine("                               h = canv.width;");
				builder.AppendLine("                               context.translate(-w / 2, -h / 2);");
				builder.AppendLine("                               break;");
				builder.AppendLine("               }");
				builder.AppendLine();
				builder.AppendLine("               context.textAlign = 'center';");
				builder.AppendLine("               wordWrap(context, this.anzeige[anzeigeIndex], w / 2, h / 2, w, getTextHeight(this.anzeige[anzeigeIndex], this.font));");
				builder.AppendLine();
				builder.AppendLine("               if (this.winkel > 0)");
				builder.AppendLine("                       context.restore();");
				builder.AppendLine();
				builder.AppendLine("               break;");
				builder.AppendLine();
				builder.AppendLine("           default:");
				// Symbol mode draws the loaded image inset by 2 pixels when the 3D border is on,
				// mirroring the desktop layout.
				builder.AppendLine("               if (this.img != null){");
				builder.AppendLine("                   if (this.border3D == 'true')");
				builder.AppendLine("                       context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
				builder.AppendLine("                   else");
				builder.AppendLine("                       context.drawImage(this.img, 0, 0, canv.width, canv.height);");
				builder.AppendLine("               }");
				builder.AppendLine();
				builder.AppendLine("               break;");
				builder.AppendLine("       }");
				builder.AppendLine();
				builder.AppendLine();
				// The border is drawn raised when the mouse is up and sunken while pressed.
				builder.AppendLine("       if (this.border3D == 'true')");
				builder.AppendLine("           if (this.mouseDown == 'false')");
				builder.AppendLine("               drawBorder(context, 'true', canv.width, canv.height);");
				builder.AppendLine("           else");
				builder.AppendLine("               drawBorder(context, 'false', canv.width, canv.height);");
				builder.AppendLine("   }");
				builder.AppendLine();
				// Text mode redraws at once; symbol mode creates the Image once and lets its
				// onload handler draw, so each refresh only resets src.
				builder.AppendLine("   this.refresh = function(){");
				builder.AppendLine("       if (this.anzeigeAls == 0){");
				builder.AppendLine("           this.draw();");
				builder.AppendLine("       }else{");
				builder.AppendLine("           var anzeigeIndex = 0;");
				builder.AppendLine();
				builder.AppendLine("           if (this.img == null){");
				builder.AppendLine("               this.img = new Image();");
				builder.AppendLine("               this.img.onload = function(){");
				builder.AppendLine("                   that.draw();");
				builder.AppendLine("               };");
				builder.AppendLine("           }");
				builder.AppendLine();
				builder.AppendLine("           this.img.src = this.anzeige[anzeigeIndex];");
				builder.AppendLine("       }");
				builder.AppendLine("   }");
				builder.AppendLine();
				// Both hooks are empty because this field reads no process values.
				builder.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){}");
				builder.AppendLine();
				builder.AppendLine("   this.UpdatePV = function(pvString){}");
				builder.AppendLine();
				// Mouse and touch input only toggle the pressed state and redraw the border.
				builder.AppendLine("   function mouseEvent(e, type){");
				builder.AppendLine("       switch(type){");
				builder.AppendLine("           case 'down':");
				builder.AppendLine("               e.preventDefault();");
				builder.AppendLine("               that.mouseDown = 'true';");
				builder.AppendLine("               if ( that.border3D ) that.draw();");
				builder.AppendLine("               break;");
				builder.AppendLine("           case 'up':");
				builder.AppendLine("               that.mouseDown = 'false';");
				builder.AppendLine("               if ( that.border3D ) that.draw();");
				builder.AppendLine("               break;");
				builder.AppendLine("           case 'out':");
				builder.AppendLine("               if (that.mouseDown == 'true'){");
				builder.AppendLine("                   that.mouseDown = 'false';");
				builder.AppendLine("                   if (that.border3D == 'true') that.draw();");
				builder.AppendLine("               }");
				builder.AppendLine("               break;");
				builder.AppendLine("       }");
				builder.AppendLine("   }");
				builder.AppendLine();
				builder.AppendLine("   this.mousedown = function(e){mouseEvent(e,'down')};");
				builder.AppendLine("   this.mouseup = function(e){mouseEvent(e,'up')};");
				builder.AppendLine("   this.mouseout = function(e){mouseEvent(e,'out')};");
				builder.AppendLine();
				builder.AppendLine("};");
				builder.AppendLine();
				// Wires mouse and touch events to the canvas; GetHTML calls it only when web input
				// is allowed.
				builder.AppendLine("rezeptladen.prototype.addMouseEventHandler = function(canv){");
				builder.AppendLine("   canv.onmousedown = this.mousedown;");
				builder.AppendLine("   canv.onmouseup = this.mouseup;");
				builder.AppendLine("   canv.onmouseout = this.mouseout;");
				builder.AppendLine("   canv.addEventListener('touchstart', this.mousedown, false);");
				builder.AppendLine("   canv.addEventListener('touchend', this.mouseup, false);");
				builder.AppendLine("}");
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				ProjectData.ClearProjectError();
			}
			// Returns the text built so far.
			return builder.ToString();
		}

		/// <summary>
		/// Emits a div header plus a script that makes a canvas the size of the field, creates a
		/// rezeptladen instance in fieldList and fills in this field's settings; any exception
		/// yields an empty string.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
		{
			StringBuilder builder = null;
			string fontText = null;
			string symbolSuffix = null;
			string line;
			try
			{
				builder = new StringBuilder();
				fontText = string.Empty;
				// Web language numbers are one-based and clamped to the font list: language 2 with
				// three fonts uses index 1, and language 0 or below uses index 0.
				Font font = this.pr_Sprache[Math.Max(checked(System.Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, this.pr_Sprache.Count - 1)), 0)];
				if (font.Bold)
				{
					fontText = fontText + "Bold ";
				}
				if (font.Italic)
				{
					fontText = fontText + "Italic ";
				}
				string fontPrefix = fontText;
				float size = font.Size;
				// Builds a CSS font shorthand such as "Bold Italic 12pt Arial"; the invariant
				// culture keeps a decimal point, as in "10.5pt".
				fontText = fontPrefix + size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt ";
				fontText = fontText + font.Name;
				font = null;
				// The rotation picks the prerotated image file: Winkel 1 gives "_90", 2 gives
				// "_180", 3 gives "_270", and any other value uses the plain file.
				switch ((this.pr_Winkel - 1))
				{
					case 0:
						symbolSuffix = "_90";
						break;

					case 1:
						symbolSuffix = "_180";
						break;

					case 2:
						symbolSuffix = "_270";
						break;

					default:
						symbolSuffix = string.Empty;
						break;
				}
				builder.AppendLine(checked(this.getDIVHeader(fieldIndex, this.Left + xOffset, this.Top + yOffset, this.Width, this.Height, true)));
				builder.AppendLine("<script>");
				builder.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex.ToString() + "\");");
				builder.AppendLine("           var canvas = document.createElement('canvas');");
				line = "           canvas.width = " + this.Width.ToString();
				builder.AppendLine(line + ";");
				line = "           canvas.height = " + this.Height.ToString();
				builder.AppendLine(line + ";");
				builder.AppendLine("           div.appendChild(canvas);");
				builder.AppendLine();
				builder.AppendLine("           fieldList[" + fieldIndex.ToString() + "] = new rezeptladen(canvas);");
				// Lowercasing bool.ToString gives 'true' or 'false', the exact strings the script
				// compares against.
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].border3D = '", this.pr_Mode3D.ToString().ToLower(), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].transparent = '", this.pr_transparent.ToString().ToLower(), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].effekt = '", this.Effect.ToString().ToLower(), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].winkel = ", this.pr_Winkel.ToString(), ";" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].rezeptsegment = ", this.pr_RezeptSegment.ToString(), ";" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].font = '", fontText, "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].bg_colors[0] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[0]), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].bg_colors[1] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[1]), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].fg_colors[0] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[2]), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].fg_colors[1] = '", ColorTranslator.ToHtml(this.pr_Farbwahl[3]), "';" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].anzeigeAls = ", this.pr_AnzeigeAls.ToString(), ";" }));
				builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].fieldIndex = ", fieldIndex.ToString(), ";" }));
				// The permission level is written only when password management is on; otherwise
				// the script keeps its default of 0.
				if (GlobalFile.glbProject.PasswortVerwaltung != 0)
				{
					builder.AppendLine(string.Concat(new string[] { "           fieldList[", fieldIndex.ToString(), "].berechtigung = ", this.pr_Passwort.ToString(), ";" }));
				}
				// Both text slots are written in the web language; JavaScriptStringEncode escapes
				// quotes and line breaks so the text can sit inside the single-quoted literal.
				if (this.pr_AnzeigeAls == 0)
				{
					int textIndex = 0;
					do
					{
						string textPrefix = "           fieldList[" + fieldIndex.ToString() + "].anzeige[" + textIndex.ToString() + "] = '";
						Hashtable fieldTextList = GlobalFile.glbProject.FieldTextList;
						TextKey key = new TextKey(this.pr_TextNR[textIndex], GlobalFile.glbProject.webRemoteSettings.language);
						builder.AppendLine(textPrefix + System.Web.HttpUtility.JavaScriptStringEncode(Conversions.ToString(fieldTextList[key])) + "';");
						textIndex = checked(textIndex + 1);
					}
					while (textIndex <= 1);
				}
				else
				{
					int symbolIndex = 0;
					do
					{
						// Empty slots are skipped; symbol 1203 at Winkel 1 becomes
						// 'Symbols/12/03_90.png'.
						if (this.pr_SymbolNR[symbolIndex] >= 0)
						{
							string[] symbolLine = new string[] { "           fieldList[", fieldIndex.ToString(), "].anzeige[", symbolIndex.ToString(), "] = 'Symbols/", Strings.Format(this.pr_SymbolNR[symbolIndex] / 100, "00"), "/", Strings.Format(this.pr_SymbolNR[symbolIndex] % 100, "00"), symbolSuffix, ".png';" };
							builder.AppendLine(string.Concat(symbolLine));
						}
						symbolIndex = checked(symbolIndex + 1);
					}
					while (symbolIndex <= 1);
				}
				// Without web input the canvas gets no handlers, so the field stays display-only.
				if (GlobalFile.glbProject.webRemoteSettings.allowInput)
				{
					builder.AppendLine("           fieldList[" + fieldIndex.ToString() + "].addMouseEventHandler(canvas);");
				}
				// refresh draws text at once or starts loading the symbol image.
				builder.AppendLine("           fieldList[" + fieldIndex.ToString() + "].refresh();");
				builder.AppendLine("</script>");
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				line = string.Empty;
				ProjectData.ClearProjectError();
				return line;
			}
			if (builder != null)
			{
				line = builder.ToString();
				return line;
			}
			line = string.Empty;
			return line;
		}

		/// <summary>
		/// Copies settings from a template field of the same type; any other type is ignored, and
		/// errors go to the error log.
		/// </summary>
		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if ((tmp != null) && (tmp is Feld_RezeptLaden))
				{
					Feld_RezeptLaden feldVor = (Feld_RezeptLaden)tmp;
					// A new field also takes the template's size, display mode, rotation and both
					// text and symbol slots, rebuilding the symbol paths; an existing field keeps
					// these and takes only appearance.
					if (!existingField)
					{
						this.Width = feldVor.Width;
						this.Height = feldVor.Height;
						this.pr_AnzeigeAls = feldVor.AnzeigeAls;
						this.pr_Winkel = feldVor.Winkel;
						int lastIndex = checked(this.pr_SymbolNR.Length - 1);
						int index = 0;
						while (index <= lastIndex)
						{
							this.pr_SymbolNR[index] = feldVor[index];
							this.pr_TextNR[index] = feldVor.get_TextNr(index);
							int symbolGroup = this[index] / 100;
							int symbolNumber = this[index] % 100;
							this.set_SymbolName(index, GlobalFile.SymbolPath + Strings.Right("00" + symbolGroup.ToString(), 2) + @"\" + Strings.Right("00" + symbolNumber.ToString(), 2));
							index = checked(index + 1);
						}
					}
					this.pr_Mode3D = feldVor.Mode3D;
					this.pr_transparent = feldVor.Transparent;
					this.RoundCorners = feldVor.RoundCorners;
					this.Effect = feldVor.Effect;
					// A fresh color list is built so that later edits do not change the template's
					// list, though the Font objects themselves are still shared.
					this.pr_Farbwahl = new List<Color>();
					int colorIndex = 0;
					do
					{
						this.pr_Farbwahl.Add(feldVor.Farbwahl[colorIndex]);
						colorIndex = checked(colorIndex + 1);
					}
					while (colorIndex <= 3);
					this.BackColor = this.Farbwahl[0];
					this.pr_Sprache = new List<Font>();
					int lastFont = checked(feldVor.Sprache.Count - 1);
					// The template's fonts replace whatever pr_Sprache held before.
					for (int i = 0; i <= lastFont; i = checked(i + 1))
					{
						this.pr_Sprache.Add(feldVor.Sprache[i]);
					}
					// When the template already covers every project language, no padding is
					// needed.
					if (GlobalFile.glbProject.LanguageCount <= feldVor.Sprache.Count)
					{
						return;
					}
					// Missing languages are padded: a template with three fonts and LanguageCount
					// 5 gets fonts for indices 3 and 4.
					int lastLanguage = checked(GlobalFile.glbProject.LanguageCount - 1);
					int languageIndex = feldVor.Sprache.Count;
					while (languageIndex <= lastLanguage)
					{
						// A non-empty RemoteZusatz entry for that language names the font to use;
						// otherwise a 10-point sans serif font is used.
						if ((GlobalFile.glbProject.RemoteZusatz[languageIndex] != null) && string.CompareOrdinal(GlobalFile.glbProject.RemoteZusatz[languageIndex], string.Empty) != 0)
						{
							this.pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(GlobalFile.glbProject.RemoteZusatz[languageIndex]));
						}
						else
						{
							this.pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10f));
						}
						languageIndex = checked(languageIndex + 1);
					}
					return;
				}
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				GlobalFile.WriteToErrorLog(exception.ToString());
				ProjectData.ClearProjectError();
				return;
			}
		}
	}
}
