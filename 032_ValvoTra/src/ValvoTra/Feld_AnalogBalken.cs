/*
 * Shows one process value as a bar field. It holds five process addresses (value, min, max and the
 * two limits), offset and factor, input settings and six colours. An instance can be built with
 * defaults and the template in slot 5, for a picture number, or from an old field record
 * (cOldFeldDaten). Property setters call GlobalFile.SetChangeFlag, and those that change the look
 * also repaint. GetHTMLDefinition emits the shared JavaScript constructor analogbalken, which must
 * be on the page before any script from GetHTML runs, since that script creates the instance,
 * fills in its settings and addresses, and calls refresh. OnPaint draws only an editor preview,
 * not live values.
 */
namespace ValvoTra {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Text;
	using System.Windows.Forms;
	using Microsoft.VisualBasic;
	using ValvoTra.CustomPropertyGrid;
	using DisplayNameAttribute = ValvoTra.CustomPropertyGrid.DisplayNameAttribute;

	/// <summary>
	/// Analogbalken: zeigt den Wert der Hauptadresse als Balken zwischen Min- und Maxwert, mit
	/// Grenzwerten (Min-/Max-GW), Richtung (Winkel 0 bis 3 mal 90°) und Eingabeart. Die Farben
	/// (Farbwahl) sind Hintergrund, Balken, Balken unter dem Min-GW, Balken über dem Max-GW, Rahmen
	/// und Grenzwertmarke. Im Editor steht der Balken zur Vorschau auf halber Höhe.
	/// </summary>
	public class Feld_AnalogBalken : Feld {
		/// <summary>
		/// The address whose value the bar shows; the Adresse setter keeps its array index when a
		/// new address is assigned.
		/// </summary>
		private PVADR pr_Adresse;
		private PVADR pr_MinWertAdresse;
		private PVADR pr_MaxWertAdresse;
		private PVADR pr_MinGWAdresse;
		private PVADR pr_MaxGWAdresse;
		/// <summary>
		/// In the web script the shown value is raw * Faktor + Offset, so the offset is added after
		/// scaling.
		/// </summary>
		private float pr_Offset;
		/// <summary>
		/// Defaults to 1; GetHTML writes 1 to the page when this is 0, so a zero factor never
		/// flattens the bar there.
		/// </summary>
		private float pr_Faktor;
		private int pr_Passwort;
		private string pr_Funktionstaste;
		/// <summary>
		/// Bar direction 0 to 3. Only the Winkel setter folds values into this range; the
		/// old-record constructor and setViewSettings copy the value as given.
		/// </summary>
		private int pr_winkel;
		private byte pr_Blinken;
		private int pr_Anzeige;
		/// <summary>
		/// Kept in step with pr_InputMethod by both setters: false here goes with
		/// InputMethod.NoInput.
		/// </summary>
		private bool pr_Eingabefeld;
		private InputMethod pr_InputMethod;
		private bool pr_IndicateMinMax;
		private bool pr_gwFactor;
		private int pr_StepWidth;
		private bool pr_Mode3D;
		private bool pr_transparent;
		/// <summary>
		/// Six entries by index: 0 background, 1 bar, 2 below min limit, 3 above max limit, 4
		/// frame, 5 limit mark. OnPaint reads indexes 0, 1, 4 and 5, and the record constructor
		/// writes 0 to 5, so the list needs at least six entries.
		/// </summary>
		private List<Color> pr_Farbwahl;

		public Feld_AnalogBalken() {
			FeldName = string.Empty;
			Layer = 0;
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinGWAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxGWAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_Faktor = 1;
			pr_Funktionstaste = "ohne";
			pr_InputMethod = InputMethod.NoInput;
			pr_Farbwahl = new List<Color> { Color.White, Color.Green, Color.Blue, Color.Red, Color.Black, Color.Yellow };
			// Set before setViewSettings, so a template's width and height replace this default
			// when slot 5 exists.
			Size = new Size(30, 100);
			// Die Vorlage der Analogbalken steht an Platz 5 der Vorlagenliste (CALLAROFieldStyle).
			setViewSettings(GlobalFile.fieldDefaults.Count > 5 ? GlobalFile.fieldDefaults[5] : null);
		}

		/// <summary>
		/// this() runs first, so the defaults and the template apply before the picture number is
		/// set.
		/// </summary>
		public Feld_AnalogBalken(int pic) : this() {
			BildNr = pic;
		}

		// Umkehrung von toOldFeldDaten (Fall Analogbalken).
		public Feld_AnalogBalken(cOldFeldDaten f) : this() {
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd();
			// Two record bytes form one number, high byte first: TextPara(5) = 1 and TextPara(4) =
			// 44 give 256 * 1 + 44 = 300.
			InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			BildNr = f.BildNr;
			// A layer outside 0 to 15 falls back to layer 0.
			Layer = f.Layer >= 0 & f.Layer <= 15 ? f.Layer : 0;
			isFixed = f.Fixed;
			RoundCorners = f.RoundCorners;
			Effect = f.Effect;
			FieldgroupableBlocked = f.FieldGroupableBlocked;
			pr_Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, (short)f.Adresse4, f.ArrayItem);
			pr_MinWertAdresse = new PVADR(f.MinAdr1, f.MinAdr2, f.MinAdr3, (short)f.MinAdr4, f.MinAdr_ArrayIndex);
			pr_MaxWertAdresse = new PVADR(f.MaxAdr1, f.MaxAdr2, f.MaxAdr3, (short)f.MaxAdr4, f.MaxAdr_ArrayIndex);
			pr_MinGWAdresse = new PVADR(f.MinGrenz1, f.MinGrenz2, f.MinGrenz3, (short)f.MinGrenz4, f.MinGrenz_ArrayIndex);
			pr_MaxGWAdresse = new PVADR(f.MaxGrenz1, f.MaxGrenz2, f.MaxGrenz3, (short)f.MaxGrenz4, f.MaxGrenz_ArrayIndex);
			pr_Offset = f.Offset;
			// Conversion.Val reads the leading number of the formula text with '.' as decimal
			// point and gives 0 for text that does not start with a number. For example, "2.5"
			// gives 2.5.
			pr_Faktor = (float)Conversion.Val(f.Formel);
			pr_Passwort = f.PassWort;
			pr_Funktionstaste = f.HotKey.Trim();
			pr_winkel = f.Winkel;
			pr_Blinken = f.FüNull;
			pr_Anzeige = f.get_TextVote(7);
			// One record value drives both fields: the enum cast and the non-zero flag, so they
			// agree without going through the setters.
			pr_InputMethod = (InputMethod)f.EinFeld;
			pr_Eingabefeld = f.EinFeld != 0;
			pr_IndicateMinMax = f.Nachkomma != 0;
			pr_gwFactor = f.get_TextVote(6) == 1;
			pr_StepWidth = f.get_TextVote(0);
			pr_Mode3D = f.D3Darst != 0;
			for (int i = 0; i <= 5; i++) {
				// Die Farben stehen als 0x00BBGGRR in den Felddaten.
				Color c = Color.FromArgb((int)f[i]);
				// FromArgb(int) reads the stored 0x00BBGGRR as ARGB, so c.R holds blue and c.B
				// holds red. Rebuilding with B and R swapped restores the colour, and alpha is
				// forced to 255 because the stored high byte is 0. For example, 0x000000FF has c.B
				// = 255 and becomes pure red.
				pr_Farbwahl[i] = Color.FromArgb(255, c.B, c.G, c.R);
			}
			// Bit 64 of text parameter 0 carries the transparent flag.
			pr_transparent = (f.get_TextPara(0) & 64) != 0;
			BildOffsetVerwenden = (short)f.Bild_Offset_verwenden;
			// Must follow the construction of pr_Adresse, because it writes into that object. It
			// replaces the ArrayItem index given there with the record's Offset_Array.
			Hauptadresse_ArrayIndex = f.Offset_Array;
		}

		#region Eigenschaften
		[DisplayName("*Adresse"), customCategory("*AdressInfo"), PropertyOrder(1), TypeConverter(typeof(PVConverter)), customDescription("*Adresse_desc")]
		public PVADR Adresse {
			get { return pr_Adresse; }
			set {
				// An address that fails the main-address restrictions is dropped silently: no
				// assignment and no change flag.
				if (value.isValid(new PVRestrictions(this, AdressTyp.Hauptadresse))) {
					// The new address takes over the current array index, so choosing another
					// address does not reset an index set through Hauptadresse_ArrayIndex. This
					// changes the passed object.
					if (pr_Adresse != null) value.ArrayIndex = pr_Adresse.ArrayIndex;
					pr_Adresse = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[Browsable(false)]
		public int Hauptadresse_ArrayIndex {
			get { return pr_Adresse == null ? 0 : pr_Adresse.ArrayIndex; }
			set { if (pr_Adresse != null) pr_Adresse.ArrayIndex = value; }
		}

		[DisplayName("*MinWertAdresse"), customCategory("*AdressInfo"), PropertyOrder(4), TypeConverter(typeof(PVConverter))]
		public PVADR MinWertAdresse {
			get { return pr_MinWertAdresse; }
			// Unlike Adresse, these address setters accept any value, including null, without a
			// restriction check.
			set { pr_MinWertAdresse = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*MaxWertAdresse"), customCategory("*AdressInfo"), PropertyOrder(5), TypeConverter(typeof(PVConverter))]
		public PVADR MaxWertAdresse {
			get { return pr_MaxWertAdresse; }
			set { pr_MaxWertAdresse = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*MinGWAdresse"), customCategory("*AdressInfo"), PropertyOrder(6), TypeConverter(typeof(PVConverter))]
		public PVADR MinGWAdresse {
			get { return pr_MinGWAdresse; }
			set { pr_MinGWAdresse = value; GlobalFile.SetChangeFlag(true); }
		}

		[Browsable(false)]
		public int MinGWAdresse_ArrayIndex {
			get { return pr_MinGWAdresse == null ? 0 : pr_MinGWAdresse.ArrayIndex; }
		}

		[DisplayName("*MaxGWAdresse"), customCategory("*AdressInfo"), PropertyOrder(7), TypeConverter(typeof(PVConverter))]
		public PVADR MaxGWAdresse {
			get { return pr_MaxGWAdresse; }
			set { pr_MaxGWAdresse = value; GlobalFile.SetChangeFlag(true); }
		}

		[Browsable(false)]
		public int MaxGWAdresse_ArrayIndex {
			get { return pr_MaxGWAdresse == null ? 0 : pr_MaxGWAdresse.ArrayIndex; }
		}

		[DisplayName("*Offset"), customCategory("*Verhalten"), PropertyOrder(8)]
		public float Offset {
			get { return pr_Offset; }
			set { pr_Offset = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Faktor"), customCategory("*Verhalten"), PropertyOrder(9)]
		public float Faktor {
			get { return pr_Faktor; }
			set { pr_Faktor = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Passwort"), customCategory("*Verhalten"), PropertyOrder(10)]
		public int Passwort {
			get { return pr_Passwort; }
			set { pr_Passwort = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Funktionstaste"), customCategory("*Verhalten"), PropertyOrder(11)]
		public string Funktionstaste {
			get { return pr_Funktionstaste; }
			set { pr_Funktionstaste = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Eingabefeld"), customCategory("*Verhalten"), PropertyOrder(12)]
		public bool Eingabefeld {
			get { return pr_Eingabefeld; }
			set {
				pr_Eingabefeld = value;
				// Switching input off forces NoInput. Switching it on picks Dialog only when no
				// method is set, so an earlier choice survives an off/on toggle.
				if (!value) pr_InputMethod = InputMethod.NoInput;
				else if (pr_InputMethod == InputMethod.NoInput) pr_InputMethod = InputMethod.Dialog;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[DisplayName("*InputMethod"), customCategory("*Verhalten"), PropertyOrder(13)]
		public InputMethod InputMethod {
			get { return pr_InputMethod; }
			// The input flag is derived from the method, so setting either property leaves the
			// pair consistent.
			set { pr_InputMethod = value; pr_Eingabefeld = value != InputMethod.NoInput; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*StepWidth"), customCategory("*Verhalten"), PropertyOrder(14)]
		public int StepWidth {
			get { return pr_StepWidth; }
			set { pr_StepWidth = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*IndicateMinMax"), customCategory("*Darstellung"), PropertyOrder(15)]
		public bool IndicateMinMax {
			get { return pr_IndicateMinMax; }
			// Only the setters whose value OnPaint reads call Invalidate; the other setters leave
			// the preview as it is.
			set { pr_IndicateMinMax = value; GlobalFile.SetChangeFlag(true); Invalidate(); }
		}

		[DisplayName("*GWFactor"), customCategory("*Verhalten"), PropertyOrder(16)]
		public bool GWFactor {
			get { return pr_gwFactor; }
			set { pr_gwFactor = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Winkel"), customCategory("*Darstellung"), PropertyOrder(17)]
		public int Winkel {
			get { return pr_winkel; }
			// C# % keeps the sign of the left operand, hence the + 4: -1 gives ((-1) + 4) % 4 = 3,
			// and 5 gives (1 + 4) % 4 = 1.
			set { pr_winkel = ((value % 4) + 4) % 4; GlobalFile.SetChangeFlag(true); Invalidate(); }
		}

		[DisplayName("*Anzeige"), customCategory("*Darstellung"), PropertyOrder(18)]
		public int Anzeige {
			get { return pr_Anzeige; }
			set { pr_Anzeige = value; GlobalFile.SetChangeFlag(true); }
		}

		[Browsable(false)]
		public byte Blinken {
			get { return pr_Blinken; }
			set { pr_Blinken = value; GlobalFile.SetChangeFlag(true); }
		}

		[DisplayName("*Mode3D"), customCategory("*Darstellung"), PropertyOrder(19)]
		public bool Mode3D {
			get { return pr_Mode3D; }
			set { pr_Mode3D = value; GlobalFile.SetChangeFlag(true); Invalidate(); }
		}

		[DisplayName("*Transparent"), customCategory("*Darstellung"), PropertyOrder(20)]
		public bool Transparent {
			get { return pr_transparent; }
			set { pr_transparent = value; GlobalFile.SetChangeFlag(true); Invalidate(); }
		}

		[Browsable(false)]
		public List<Color> Farbwahl {
			get { return pr_Farbwahl; }
			// Replaces the list reference without checking its length, and OnPaint indexes up to
			// 5.
			set { pr_Farbwahl = value; GlobalFile.SetChangeFlag(true); Invalidate(); }
		}
		#endregion

		public override string ToString() {
			// Localized type name from the language table.
			return GlobalFile.Language.GetString("*field_type_analogbalken");
		}

		public override void setViewSettings(Feld tmp, bool existingField = false) {
			// Applies only a bar template; null or a template of another field type leaves
			// everything unchanged.
			if (tmp == null || !(tmp is Feld_AnalogBalken quelle)) return;
			// An existing field keeps its own size and direction and takes only the look settings.
			if (!existingField) {
				Width = quelle.Width;
				Height = quelle.Height;
				pr_winkel = quelle.pr_winkel;
			}
			pr_Mode3D = quelle.pr_Mode3D;
			pr_transparent = quelle.pr_transparent;
			pr_IndicateMinMax = quelle.pr_IndicateMinMax;
			// Copies the list so that the field and the template do not share one colour list.
			pr_Farbwahl = new List<Color>(quelle.pr_Farbwahl);
		}

		/// <summary>Skript des Web-Zugangs: Analogbalken auf einem Canvas (Wert zwischen Min- und Maxwert).</summary>
		public static string GetHTMLDefinition() {
			StringBuilder sb = new StringBuilder();
			sb.AppendLine("var analogbalken = function(canvas){");
			sb.AppendLine("   var canv = canvas;");
			sb.AppendLine("   this.pvAdr = null;");
			sb.AppendLine("   this.minAdr = null;");
			sb.AppendLine("   this.maxAdr = null;");
			sb.AppendLine("   this.minGWAdr = null;");
			sb.AppendLine("   this.maxGWAdr = null;");
			sb.AppendLine("   this.offset = 0;");
			sb.AppendLine("   this.faktor = 1;");
			sb.AppendLine("   this.winkel = 0;");
			sb.AppendLine("   this.border3D = 'false';");
			sb.AppendLine("   this.transparent = 'false';");
			sb.AppendLine("   this.colors = ['#FFFFFF', '#00FF00', '#0000FF', '#FF0000', '#000000', '#FFFF00'];");
			sb.AppendLine("   this.fieldIndex = 0;");
			sb.AppendLine();
			// Sets the picture offsets on each address with a bit count above 0 and registers them
			// all in a single REGPV message that carries the field index, each address ending in
			// '/FPmitVZ'. It does nothing while ws is null.
			sb.AppendLine("   this.initPV = function(fieldIndex, grOffset, pvOffset, ayOffset){");
			sb.AppendLine("       if (ws != null){");
			sb.AppendLine("           var pvString = '';");
			sb.AppendLine("           var adressen = [this.pvAdr, this.minAdr, this.maxAdr, this.minGWAdr, this.maxGWAdr];");
			sb.AppendLine("           for (var i = 0; i < adressen.length; i++){");
			sb.AppendLine("               if (adressen[i] != null && adressen[i].bitanzahl > 0){");
			sb.AppendLine("                   adressen[i].setPictureOffset(grOffset, pvOffset, ayOffset);");
			sb.AppendLine("                   pvString += '$' + adressen[i].toString() + '/FPmitVZ';");
			sb.AppendLine("               }");
			sb.AppendLine("           }");
			sb.AppendLine("           if (pvString.length > 0)");
			sb.AppendLine("               ws.send(Ex('REGPV$' + fieldIndex + pvString, yy));");
			sb.AppendLine("       }");
			sb.AppendLine("   }");
			sb.AppendLine();
			// Expects messages in the form address=value; a message that does not split into
			// exactly two parts is ignored, and the value goes to every address whose text matches
			// the left part.
			sb.AppendLine("   this.UpdatePV = function(pvString){");
			sb.AppendLine("       var split = pvString.split('=');");
			sb.AppendLine("       if (split.length != 2) return;");
			sb.AppendLine("       var adressen = [this.pvAdr, this.minAdr, this.maxAdr, this.minGWAdr, this.maxGWAdr];");
			sb.AppendLine("       for (var i = 0; i < adressen.length; i++)");
			sb.AppendLine("           if (adressen[i] != null && split[0] == adressen[i].toString()) adressen[i].wert = parseFloat(split[1]);");
			sb.AppendLine("   }");
			sb.AppendLine();
			sb.AppendLine("   this.refresh = function(){");
			sb.AppendLine("       this.draw();");
			sb.AppendLine("   }");
			sb.AppendLine();
			// Without min or max addresses, the range is 0 to 100. For example, min 0, max 200,
			// raw value 50, factor 2 and offset 10 give 110, so p = 0.55, and with direction 0 on
			// a 100 px wide canvas the bar fills 55 px from the left.
			sb.AppendLine("   this.draw = function(){");
			sb.AppendLine("       var ctx = canv.getContext('2d');");
			sb.AppendLine("       var w = canv.width, h = canv.height;");
			sb.AppendLine("       var min = (this.minAdr != null && this.minAdr.bitanzahl > 0) ? this.minAdr.wert : 0;");
			sb.AppendLine("       var max = (this.maxAdr != null && this.maxAdr.bitanzahl > 0) ? this.maxAdr.wert : 100;");
			sb.AppendLine("       var wert = (this.pvAdr != null) ? this.pvAdr.wert * this.faktor + this.offset : 0;");
			// p is clamped to 0 to 1, and an empty or reversed range (max <= min) draws no bar.
			sb.AppendLine("       var p = (max > min) ? Math.max(0, Math.min(1, (wert - min) / (max - min))) : 0;");
			sb.AppendLine("       var farbe = this.colors[1];");
			sb.AppendLine("       if (this.minGWAdr != null && this.minGWAdr.bitanzahl > 0 && wert < this.minGWAdr.wert) farbe = this.colors[2];");
			// Checked after the min limit, so colour 3 wins when a value lies outside both limits.
			sb.AppendLine("       if (this.maxGWAdr != null && this.maxGWAdr.bitanzahl > 0 && wert > this.maxGWAdr.wert) farbe = this.colors[3];");
			sb.AppendLine("       ctx.clearRect(0, 0, w, h);");
			sb.AppendLine("       if (this.transparent != 'true'){ ctx.fillStyle = this.colors[0]; ctx.fillRect(0, 0, w, h); }");
			sb.AppendLine("       ctx.fillStyle = farbe;");
			// Direction 0 grows from the left, 1 from the bottom up, 2 from the right and 3 from
			// the top down.
			sb.AppendLine("       switch (this.winkel){");
			sb.AppendLine("           case 1: ctx.fillRect(0, h - h * p, w, h * p); break;");
			sb.AppendLine("           case 2: ctx.fillRect(w - w * p, 0, w * p, h); break;");
			sb.AppendLine("           case 3: ctx.fillRect(0, 0, w, h * p); break;");
			sb.AppendLine("           default: ctx.fillRect(0, 0, w * p, h); break;");
			sb.AppendLine("       }");
			sb.AppendLine("       ctx.strokeStyle = this.colors[4];");
			sb.AppendLine("       ctx.strokeRect(0.5, 0.5, w - 1, h - 1);");
			sb.AppendLine("   }");
			sb.AppendLine("}");
			return sb.ToString();
		}

		/// <summary>
		/// The field's own position is shifted by xOffset and yOffset. The Offset_GR, Offset_PV and
		/// Offset_ArrayIndex values go only into addresses that use the picture offset.
		/// </summary>
		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0) {
			StringBuilder sb = new StringBuilder();
			string feld = "           fieldList[" + fieldIndex + "]";
			sb.AppendLine(getDIVHeader(fieldIndex, Left + xOffset, Top + yOffset, Width, Height, pr_Eingabefeld));
			sb.AppendLine("<script>");
			sb.AppendLine("           var div = document.getElementById(\"Feld_" + fieldIndex + "\");");
			sb.AppendLine("           var canvas = document.createElement('canvas');");
			sb.AppendLine("           canvas.width = " + Width + ";");
			sb.AppendLine("           canvas.height = " + Height + ";");
			sb.AppendLine("           div.appendChild(canvas);");
			sb.AppendLine(feld + " = new analogbalken(canvas);");
			// Booleans are written as the quoted strings 'true' or 'false', because the page
			// script compares them with the string 'true'.
			sb.AppendLine(feld + ".border3D = '" + pr_Mode3D.ToString().ToLower() + "';");
			sb.AppendLine(feld + ".transparent = '" + pr_transparent.ToString().ToLower() + "';");
			sb.AppendLine(feld + ".winkel = " + pr_winkel + ";");
			// The invariant culture writes a point as decimal separator: 2.5 becomes "2.5" rather
			// than the German "2,5", which would not be a JavaScript number.
			sb.AppendLine(feld + ".faktor = " + (pr_Faktor == 0 ? "1" : pr_Faktor.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ";");
			sb.AppendLine(feld + ".offset = " + pr_Offset.ToString(System.Globalization.CultureInfo.InvariantCulture) + ";");
			// ColorTranslator.ToHtml gives a CSS colour name for named colours and #RRGGBB for all
			// others, both of which a canvas accepts.
			sb.AppendLine(feld + ".colors = ['" + string.Join("', '", pr_Farbwahl.ConvertAll(c => ColorTranslator.ToHtml(c))) + "'];");
			sb.AppendLine(feld + ".fieldIndex = " + fieldIndex + ";");
			// The two arrays are matched by index and follow the order of the adressen array in
			// the page script.
			string[] namen = { "pvAdr", "minAdr", "maxAdr", "minGWAdr", "maxGWAdr" };
			PVADR[] adressen = { pr_Adresse, pr_MinWertAdresse, pr_MaxWertAdresse, pr_MinGWAdresse, pr_MaxGWAdresse };
			for (int i = 0; i < namen.Length; i++) {
				// Unset addresses are skipped, so they stay null in the script and draw falls back
				// to 0 and 100.
				if (adressen[i] == null || adressen[i].BitAnzahl <= 0) continue;
				string web = adressen[i].BildOffset_Verwenden ? adressen[i].ToWebRemoteString(Offset_GR, Offset_PV, Offset_ArrayIndex) : adressen[i].ToWebRemoteString();
				sb.AppendLine(feld + "." + namen[i] + " = new PVAdr(" + web + ");");
				sb.AppendLine(feld + "." + namen[i] + ".usePictureOffset = '" + adressen[i].BildOffset_Verwenden.ToString().ToLower() + "';");
				sb.AppendLine(feld + "." + namen[i] + ".usePictureArrayOffset = '" + adressen[i].ArrayIndexOffset_Verwenden.ToString().ToLower() + "';");
			}
			// Draws once right away; values arrive later through UpdatePV.
			sb.AppendLine(feld + ".refresh();");
			sb.AppendLine("</script>");
			return sb.ToString();
		}

		/// <summary>
		/// Draws a preview with the bar at half length and the limit mark at a fixed place,
		/// independent of any value.
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe) {
			Rectangle r = ClientRectangle;
			if (!pr_transparent)
				using (Brush b = new SolidBrush(pr_Farbwahl[0])) pe.Graphics.FillRectangle(b, r);
			// Vorschau: der Balken füllt die halbe Länge in Richtung Winkel.
			Rectangle balken;
			switch (pr_winkel) {
				// Integer division puts the remainder on the bar: height 101 gives a bar from y =
				// 50 with height 51, which reaches the bottom edge.
				case 1: balken = new Rectangle(r.X, r.Y + r.Height / 2, r.Width, r.Height - r.Height / 2); break;
				case 2: balken = new Rectangle(r.X + r.Width / 2, r.Y, r.Width - r.Width / 2, r.Height); break;
				case 3: balken = new Rectangle(r.X, r.Y, r.Width, r.Height / 2); break;
				default: balken = new Rectangle(r.X, r.Y, r.Width / 2, r.Height); break;
			}
			using (Brush b = new SolidBrush(pr_Farbwahl[1])) pe.Graphics.FillRectangle(b, balken);
			if (pr_IndicateMinMax)
				using (Pen p = new Pen(pr_Farbwahl[5], 2)) {
					// Even directions (horizontal bars) get a vertical mark at a quarter of the
					// width; odd directions get a horizontal mark at three quarters of the height.
					if (pr_winkel % 2 == 0) pe.Graphics.DrawLine(p, r.Width / 4, 0, r.Width / 4, r.Height);
					else pe.Graphics.DrawLine(p, 0, r.Height * 3 / 4, r.Width, r.Height * 3 / 4);
				}
			// Uses either a sunken 3D border or a one-pixel frame in colour 4. The -1 keeps the
			// frame's right and bottom edges inside the client area.
			if (pr_Mode3D)
				ControlPaint.DrawBorder3D(pe.Graphics, r, Border3DStyle.Sunken);
			else
				using (Pen p = new Pen(pr_Farbwahl[4])) pe.Graphics.DrawRectangle(p, 0, 0, r.Width - 1, r.Height - 1);
			// Called after the preview, so base painting and Paint handlers draw on top of it.
			base.OnPaint(pe);
		}
	}
}
