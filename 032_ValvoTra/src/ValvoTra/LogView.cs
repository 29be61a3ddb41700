/*
 * Holds the settings of a log table field and draws its design-time preview. The settings are the
 * log mode, menu mode, database connection choice, a caption text and one font per project
 * language. Most property setters mark the project as changed only when the value really differs.
 * A new field copies a stored default LogView if one exists; otherwise it builds its own sizes and
 * fonts. Another constructor maps an old field record into the same state. OnPaint draws the
 * preview, and GetHTMLDefinition plus GetHTML emit the JavaScript constructor and the per-field
 * HTML for web remote output.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using System.Linq;
using System.Text;
using ValvoTra.CustomPropertyGrid;
using ValvoTra.My.Resources;

namespace ValvoTra
{
	public class LogView : Feld
	{
		/// <summary>
		/// Selects which log is shown; when the project connection is used it also chooses which
		/// project connection DBConnection returns.
		/// </summary>
		private LogViewMode _mode;
		private MenuMode _menuMode;
		/// <summary>
		/// When true, the DBConnection getter ignores _DBConnection for SysLOG and NotificationLOG
		/// and returns the matching project connection instead.
		/// </summary>
		private bool _useProjectDBConnection;
		/// <summary>
		/// The field's own connection string; it is kept even while the project connection is in
		/// use, so switching the flag off brings it back.
		/// </summary>
		private string _DBConnection;
		/// <summary>
		/// Drawn centered in the compact top bar by OnPaint; it is also copied from templates even
		/// for existing fields.
		/// </summary>
		private string _dateFormatString;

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

		[customDescription("*LogViewDBMode_desc")]
		[customCategory("*Verhalten")]
		[PropertyOrder(12)]
		[CustomPropertyGrid.DisplayName("*LogViewDBMode")]
		[TypeConverter(typeof(BooleanConverter))]
		public bool UseProjectDBConnection
		{
			get
			{
				return _useProjectDBConnection;
			}

			set
			{
				// Equal assignments are ignored so that loading the same value does not mark the
				// project as modified.
				if (value != _useProjectDBConnection)
				{
					_useProjectDBConnection = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*LogViewMode_desc")]
		[CustomPropertyGrid.DisplayName("*LogViewMode")]
		[TypeConverter(typeof(LogViewModeConverter))]
		[customCategory("*Verhalten")]
		[PropertyOrder(10)]
		public LogViewMode Mode
		{
			get
			{
				return _mode;
			}

			set
			{
				if (value != _mode)
				{
					_mode = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[PropertyOrder(11)]
		[TypeConverter(typeof(LogViewMenuModeConverter))]
		[customCategory("*Verhalten")]
		[customDescription("*LogViewMenuMode_desc")]
		[CustomPropertyGrid.DisplayName("*LogViewMenuMode")]
		public MenuMode MenuMode
		{
			get
			{
				return _menuMode;
			}

			set
			{
				if (value != _menuMode)
				{
					_menuMode = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customCategory("*Verhalten")]
		[customDescription("*DBReport_DBConnection_desc")]
		[PropertyOrder(13)]
		[CustomPropertyGrid.DisplayName("*DBReport_DBConnection")]
		[TypeConverter(typeof(DBReportDBConnectionConverter))]
		public string DBConnection
		{
			get
			{
				// For example, with the flag on and mode NotificationLOG, MeldeDBConnection is
				// returned even if a different string was assigned to this property; the assigned
				// value is only stored.
				if ( _useProjectDBConnection)
				{
					switch (_mode)
					{
						case LogViewMode.SysLOG:
							return GlobalFile.glbProject.LOG_DBConnection;

						case LogViewMode.NotificationLOG:
							return GlobalFile.glbProject.MeldeDBConnection;

						default:
							return _DBConnection;
					}
				}
				else
				{
					return _DBConnection;
				}
			}

			set
			{

				// VB CompareString with binary comparison treats null and "" as equal and is
				// case-sensitive, so assigning null over "" is ignored while a case change counts
				// as a change.
				if (Operators.CompareString(value, _DBConnection, false) != 0)
				{
					_DBConnection = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*DBReport_DateFormatString_desc")]
		[PropertyOrder(14)]
		[customCategory("*Verhalten")]
		[CustomPropertyGrid.DisplayName("*DBReport_DateFormatString")]
		public string DateFormatString
		{
			get
			{
				return _dateFormatString;
			}

			set
			{

				// Same comparison as DBConnection: null over "" is no change, and a case
				// difference is a change.
				if (Operators.CompareString(value, _dateFormatString, false) != 0)
				{
					_dateFormatString = value;
					GlobalFile.SetChangeFlag(true);
				}
			}
		}

		[customDescription("*Font_desc")]
		[CustomPropertyGrid.DisplayName("*Font")]
		[customCategory("*Darstellung")]
		[Editor(typeof(CustomPropertyGrid.FontSelector), typeof(UITypeEditor))]
		[PropertyOrder(9)]
		public string Fonts
		{
			get
			{
				return "...";
			}
		}

		[Browsable(false)]
		public List<Font> Sprache
		{
			get
			{
				return pr_Sprache;
			}

			// Always flags a change, even when the same list is assigned again.
			set
			{
				pr_Sprache = value;
				GlobalFile.SetChangeFlag(true);
			}
		}

		[Browsable(false)]
		public override FieldEffect Effect
		{
			get
			{
				return base.Effect;
			}

			set
			{
				base.Effect = value;
			}
		}

		[Browsable(false)]
		public override int RoundCorners
		{
			get
			{
				return base.RoundCorners;
			}

			set
			{
				base.RoundCorners = value;
			}
		}

		public LogView()
		{
			FeldName = string.Empty;
			Layer = 0;
			_dateFormatString = string.Empty;
			_useProjectDBConnection = true;

			// The Count check keeps the index 35 lookup in range; the stored default is used only
			// when it is a LogView.
			if (GlobalFile.fieldDefaults.Count >= 36 && GlobalFile.fieldDefaults[35] != null && GlobalFile.fieldDefaults[35] is LogView)
			{
				setViewSettings(GlobalFile.fieldDefaults[35]);
			}
			else
			{
				// Without a template the field starts at 500 by 300 and gets one font for each
				// project language.
				Width = 500;
				Height = 300;

				int startV = 0;
				int endV = GlobalFile.glbProject.LanguageCount - 1;

				for (int i = startV; i <= endV; i++)
				{
					// A RemoteZusatz entry that is neither null nor "" supplies the font for that
					// language; otherwise a 10 pt generic sans serif font is used.
					if (GlobalFile.glbProject.RemoteZusatz[i] != null && Conversions.ToBoolean(Operators.NotObject(Operators.ConditionalCompareObjectEqual(GlobalFile.glbProject.RemoteZusatz[i], string.Empty, false))))
					{
						pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(Conversions.ToString(GlobalFile.glbProject.RemoteZusatz[i])));
					}
					else
					{
						pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0F));
					}
				}
			}
		}
		public LogView(cOldFeldDaten f)
		{
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd();
			// The info text number is built from two bytes, with TextPara(5) as the high byte:
			// values 1 and 44 give 1*256+44 = 300.
			InfoText = f.get_TextPara(5) * 256 + f.get_TextPara(4);
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			isMarkiert = false;
			BildNr = f.BildNr;

			// Only layers 0 to 15 are accepted; anything else is placed on layer 0.
			if (f.Layer >= 0 & f.Layer <= 15)
			{
				Layer = f.Layer;
			}
			else
			{
				Layer = 0;
			}

			isFixed = f.Fixed;

			// Only 0 and 1 are cast to a mode; other stored values fall back to SysLOG.
			if (f.EinFeld >= 0 & f.EinFeld <= 1)
			{
				_mode = (LogViewMode)f.EinFeld;
			}
			else
			{
				_mode = LogViewMode.SysLOG;
			}

			// Only 0 and 1 are cast to a menu mode; other values fall back to FullMenu.
			if (f.FüNull >= 0 & f.FüNull <= 1)
			{
				_menuMode = (MenuMode)f.FüNull;
			}
			else
			{
				_menuMode = MenuMode.FullMenu;
			}

			// Any nonzero Nachkomma value means the project connection is used.
			_useProjectDBConnection = f.Nachkomma != 0;

			if (f.Formel != null)
			{
				_DBConnection = f.Formel.Trim();
			}
			else
			{
				_DBConnection = string.Empty;
			}

			if (f.HotKey != null)
			{
				_dateFormatString = f.HotKey.Trim();
			}
			else
			{
				_dateFormatString = string.Empty;
			}

			// The old record supplies exactly three fonts, indices 0 to 2, so the list always
			// starts with three entries.
			int i = 0;
			do
			{
				pr_Sprache.Add(f.getFont(i));
				i += 1;
			}
			while (i <= 2);

			// Languages past the third are padded with default fonts: LanguageCount 5 gives endV
			// 1, two extra fonts and five in total.
			if (GlobalFile.glbProject.LanguageCount > 3)
			{
				int startV = 0;
				int endV = GlobalFile.glbProject.LanguageCount - 4;

				for (int i1 = startV; i1 <= endV; i1++)
				{
					pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0F));
				}
			}
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			SolidBrush bgBrush = null;
			LinearGradientBrush g = null;
			Pen Border = null;
			Pen LinePen = null;
			Pen LineShadowPen = null;
			Image img = null;

			try
			{
				bgBrush = new SolidBrush(SystemColors.AppWorkspace);
				LinePen = new Pen(Color.FromArgb(12, 49, 54), 1.0F);
				Border = new Pen(Color.FromArgb(255, 255, 255), 1.0F);

				Rectangle topBar;

				// The compact menu uses a 30 px bar and the full menu a 52 px bar; the table
				// header is placed just below it.
				if (_menuMode == MenuMode.CompactMenu)
				{
					topBar = new Rectangle(0, 0, Width, 30);
				}
				else
				{
					topBar = new Rectangle(0, 0, Width, 52);
				}

				// The frame rectangles are shrunk so that 1 px pens stay inside the bar; bounds2
				// sits one pixel inside bounds for the white inner line.
				Rectangle bounds = new Rectangle(0, 0, topBar.Width - 1, topBar.Height - 1);
				Rectangle bounds2 = new Rectangle(1, 1, topBar.Width - 3, topBar.Height - 3);

				pe.Graphics.FillRectangle(bgBrush, 0, 0, Width, Height);
				pe.Graphics.DrawRectangle(LinePen, 0, 0, Width - 1, Height - 1);

				// Only these two versions repaint the bar; for any other version it keeps the
				// workspace background.
				if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro)
				{
					g = new LinearGradientBrush(topBar, Color.FromArgb(255, 254, 254, 254), Color.FromArgb(255, 184, 184, 184), LinearGradientMode.Vertical);
					pe.Graphics.FillRectangle(g, topBar);
				}
				else if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus)
				{
					// The first brush is disposed before it is replaced, because finally only
					// disposes the brush still held in bgBrush.
					if (bgBrush != null)
					{
						bgBrush.Dispose();
					}
					bgBrush = new SolidBrush(Color.FromArgb(222, 222, 222));
					pe.Graphics.FillRectangle(bgBrush, topBar);
				}

				int headerPos;
				if (_menuMode == MenuMode.CompactMenu)
				{
					headerPos = 31;
					if (_dateFormatString != null && Operators.CompareString(_dateFormatString, string.Empty, false) != 0)
					{
						// The caption is centered in the bar: width 500 and text 100 by 14 in a 30
						// px bar give x = 250-50 = 200 and y = 15-7 = 8.
						var stringSize = pe.Graphics.MeasureString(_dateFormatString, pr_Sprache[GlobalFile.glbProject.AktuelleSprache], topBar.Width, StringFormat.GenericTypographic);
						int x = (int)Math.Round(topBar.Width / 2.0 - stringSize.Width / 2);
						int y = (int)Math.Round(topBar.Height / 2.0 - stringSize.Height / 2);
						// Clipping keeps long captions from drawing into the table area below the
						// bar.
						pe.Graphics.SetClip(topBar);
						pe.Graphics.DrawString(_dateFormatString, pr_Sprache[GlobalFile.glbProject.AktuelleSprache], Brushes.Black, x, y);
						pe.Graphics.ResetClip();
					}
				}
				else
				{
					headerPos = 53;
					if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro)
					{
						img = My.Resources.Resources.LogView_Menu_Left;
						// x1 is the first column right of the left menu image; the mode image is
						// right-aligned but never starts before it.
						int x1 = img.Width + 1;
						pe.Graphics.DrawImage(img, 0, 0);
						if (_mode == LogViewMode.NotificationLOG)
						{
							img = My.Resources.Resources.LogView_Menu_NotificationLog_2;
							// With width 500 and a 200 px mode image, it is drawn at 300; if the
							// left image were 350 wide, it would be drawn at 351 instead.
							pe.Graphics.DrawImage(img, Math.Max(topBar.Width - img.Width, x1), 0);
						}
						else if (_mode == LogViewMode.SysLOG)
						{
							img = My.Resources.Resources.LogView_Menu_SysLog_2;
							pe.Graphics.DrawImage(img, Math.Max(topBar.Width - img.Width, x1), 0);
						}
						img = null;
					}
					else
					{
						img = My.Resources.Resources.LogView_Menu_Left_CE;
						int x1 = img.Width + 1;
						pe.Graphics.DrawImage(img, 0, 0);
						if (_mode == LogViewMode.NotificationLOG)
						{
							img = My.Resources.Resources.LogView_Menu_NotificationLog_CE_2;
							pe.Graphics.DrawImage(img, Math.Max(topBar.Width - img.Width, x1), 0);
						}
						else if (_mode == LogViewMode.SysLOG)
						{
							img = My.Resources.Resources.LogView_Menu_SysLog_CE_2;
							pe.Graphics.DrawImage(img, Math.Max(topBar.Width - img.Width, x1), 0);
						}
						img = null;
					}
				}

				pe.Graphics.DrawRectangle(LinePen, bounds);
				pe.Graphics.DrawRectangle(Border, bounds2);

				// Half pixel offset with nearest-neighbor sampling stretches the header image to
				// the bar width without blurred edges; both settings are reset afterwards.
				pe.Graphics.PixelOffsetMode = PixelOffsetMode.Half;
				pe.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor;
				img = My.Resources.Resources.LogView_TableHeader;
				pe.Graphics.DrawImage(img, 1, headerPos, topBar.Width - 2, img.Height);
				img = null;
				pe.Graphics.PixelOffsetMode = PixelOffsetMode.Default;
				pe.Graphics.InterpolationMode = InterpolationMode.Default;


				LineShadowPen = new Pen(Color.FromArgb(199, 197, 178));
				int lineHeight = 13;
				// Separators are one sixth of the width apart but at least 50 px: width 500 gives
				// step 83 and lines at 83 to 415, while 498 is skipped by the check below.
				int lineStep = (int)Math.Round(Math.Max(topBar.Width / 6.0, 50));
				int lineTop = headerPos + 4;
				int lineBottom = lineTop + lineHeight;

				for (int i = 1; i <= 7; i++)
				{
					// Each separator is a dark line with a white line one pixel to its right,
					// giving an etched look.
					int lineLeft = i * lineStep;
					if (lineLeft < topBar.Width - 3)
					{
						pe.Graphics.DrawLine(LineShadowPen, lineLeft, lineTop, lineLeft, lineBottom);
						pe.Graphics.DrawLine(Pens.White, lineLeft + 1, lineTop, lineLeft + 1, lineBottom);
					}
				}
			}
			catch (Exception ex)
			{

			}
			finally
			{
				img = null;
				if (bgBrush != null)
				{
					bgBrush.Dispose();
					bgBrush = null;
				}
				if (g != null)
				{
					g.Dispose();
					g = null;
				}
				if (Border != null)
				{
					Border.Dispose();
					Border = null;
				}
				if (LinePen != null)
				{
					LinePen.Dispose();
					LinePen = null;
				}
				if (LineShadowPen != null)
				{
					LineShadowPen.Dispose();
					LineShadowPen = null;
				}
			}
			base.OnPaint(pe);
		}

		public override string ToString()
		{
			return GlobalFile.Language.GetString("*field_type_logview");
		}

		public override void setViewSettings(Feld tmp, bool existingField = false)
		{
			try
			{
				if (tmp !=null && tmp is LogView)
				{
					LogView f = (LogView)tmp;

					if (!existingField)
					{
						Width = f.Width;
						Height = f.Height;

						_mode = f.Mode;
						_menuMode = f.MenuMode;
						_useProjectDBConnection = f.UseProjectDBConnection;
					}

					_dateFormatString = f.DateFormatString;

					int i = 0;
					int len2 = f.Sprache.Count - 1;
					// Cleared first, so that the field's fonts exactly match the template's before
					// any padding.
					pr_Sprache.Clear();
					for (int x = i; x <= len2; x++)
					{
						// Template fonts replace the current list. Languages the template lacks
						// are then filled from RemoteZusatz or with the default font.
						pr_Sprache.Add(f.Sprache[x]);
					}

					// Pads the list when the project has more languages than the template, using
					// the same rule as the constructor.
					if (GlobalFile.glbProject.LanguageCount > f.Sprache.Count)
					{
						int startV = f.Sprache.Count;
						int endV = GlobalFile.glbProject.LanguageCount - 1;

						for (int i2 = startV; i2 <= endV; i2++)
						{
							if (GlobalFile.glbProject.RemoteZusatz[i2] != null && Conversions.ToBoolean(Operators.NotObject(Operators.ConditionalCompareObjectEqual(GlobalFile.glbProject.RemoteZusatz[i2], string.Empty, false))))
							{
								pr_Sprache.Add(GlobalFile.GetFontWithSupportedFontStyle(Conversions.ToString(GlobalFile.glbProject.RemoteZusatz[i2])));
							}
							else
							{
								pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 10.0F));
							}
						}
					}

					f = null;
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}


		public static string GetHTMLDefinition()
		{
			StringBuilder pagePart = null;

			try
			{
				pagePart = new StringBuilder();

				StringBuilder bod = pagePart;

				bod.AppendLine("var logview = function(canvas){");
				bod.AppendLine("");
				bod.AppendLine("   var canv;");
				bod.AppendLine("   var that = this;");
				bod.AppendLine("");
				bod.AppendLine("   this.mode = 0;");
				bod.AppendLine("   this.ausrichtung = 0;");
				bod.AppendLine("   this.winkel = 0;");
				bod.AppendLine("   this.border3D = 'false';");
				bod.AppendLine("   this.effekt = 'none';");
				bod.AppendLine("   this.transparent = 'false';");
				bod.AppendLine("   this.bg_color = '#FFFFFF';");
				bod.AppendLine("   this.fg_color = '#000000';");
				bod.AppendLine("   this.font = '16px Arial';");
				bod.AppendLine("   this.berechtigung = 0;");
				bod.AppendLine("   this.fieldIndex = 0;");
				bod.AppendLine("   this.anzeige = '';");
				bod.AppendLine("   this.fontSize = 10;");
				bod.AppendLine("");
				bod.AppendLine("   function constr(){");
				bod.AppendLine("       canv = canvas;");
				bod.AppendLine("   };constr();");
				bod.AppendLine("");

				bod.AppendLine("   this.draw = function(){");
				bod.AppendLine("       var context = canv.getContext('2d');");
				bod.AppendLine("       context.clearRect(0,0,canv.width, canv.height);");
				bod.AppendLine("");
				bod.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				bod.AppendLine("        if ((this.statusAdr.wert & 4) !=0) return;");
				bod.AppendLine("       }");

				bod.AppendLine("       if (this.transparent == 'false'){");
				bod.AppendLine("           if (this.effekt == 'none'){");
				bod.AppendLine("               context.fillStyle = this.bg_color;");
				bod.AppendLine("               context.fillRect(0,0,canv.width,canv.height);");
				bod.AppendLine("           }else{");
				bod.AppendLine("               drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
				bod.AppendLine("           }");
				bod.AppendLine("       }");
				bod.AppendLine("");
				bod.AppendLine("");

				bod.AppendLine("       if (this.border3D == 'true')");
				bod.AppendLine("           drawBorder(context, 'false', canv.width, canv.height);");
				bod.AppendLine("       if ((this.statusAdr != null) && (this.statusAdr.bitanzahl > 0)){");
				bod.AppendLine("          if (((this.statusAdr.wert & 8) !=0) || ((this.statusAdr.wert & 16) !=0)) {");
				bod.AppendLine("            context.fillStyle ='#00000078';");
				bod.AppendLine("            context.fillRect(0,0,canv.width,canv.height);");
				bod.AppendLine("          }");
				bod.AppendLine("       }");
				bod.AppendLine("   }");
				bod.AppendLine("");

				bod.AppendLine("   this.refresh = function(){");
				bod.AppendLine("       if (this.mode == 0 || this.mode == 9){");
				bod.AppendLine("           var newTime = moment().format(this.formatString);");
				bod.AppendLine("           if (newTime != this.anzeige){");
				bod.AppendLine("               this.anzeige = newTime;");
				bod.AppendLine("               this.draw();");
				bod.AppendLine("           }");
				bod.AppendLine("       }else{");
				bod.AppendLine("           this.draw();");
				bod.AppendLine("       }");
				bod.AppendLine("   }");
				bod.AppendLine("");

				bod.AppendLine("   this.initPV = function(fieldIndex){}");
				bod.AppendLine("   this.UpdatePV = function(pvString){}");
				bod.AppendLine("   this.setPV = function(val){}");
				bod.AppendLine("}");

				bod = null;
			}
			catch (Exception ex)
			{

			}
			return pagePart.ToString();
		}

		public override string GetHTML(int fieldIndex, int xOffset = 0, int yOffset = 0, int fillWidth = 0, int fillHeight = 0, int Offset_GR = 0, int Offset_PV = 0, int Offset_ArrayIndex = 0)
		{
			StringBuilder pagePart = null;
			string fontString = string.Empty;
			int fontSize = 10;

			try
			{
				pagePart = new StringBuilder();

				fontString = string.Empty;
				// The web language number is treated as one-based and clamped to the font list:
				// language 0 gives index 0, and language 9 with three fonts gives index 2.
				var font = pr_Sprache[Math.Max(Math.Min(GlobalFile.glbProject.webRemoteSettings.language - 1, pr_Sprache.Count - 1), 0)];
				if (font.Bold)
				{
					fontString += "Bold ";
				}
				if (font.Italic)
				{
					fontString += "Italic ";
				}
				fontString += $"{font.Size.ToString()}pt ";
				fontString += font.Name;
				fontSize = (int)Math.Round(font.Size);
				font = null;


				StringBuilder bod = pagePart;

				string divString = "<div id=\"Feld_" + fieldIndex.ToString() + "\" style=\"position:absolute;left:" + (Left + xOffset).ToString() + "px;top:" + (Top + yOffset).ToString() + "px;width:" + Width.ToString() + "px;height:" + Height.ToString() + "px;" + "\"";

				//infotext=======================================
				if (GlobalFile.glbProject.useInfoText != 0)
				{
					string infoString = "";
					// The info text is looked up by the field's InfoText number and the web remote
					// language.
					var textkey = new TextKey(InfoText, GlobalFile.glbProject.webRemoteSettings.language);
					infoString = Conversions.ToString(GlobalFile.glbProject.InfoTextList[textkey]);
					if (infoString != null && infoString.Length > 0)
					{
						// HtmlEncode keeps quotes and angle brackets in the info text from
						// breaking the title attribute.
						divString += $" title=\"{System.Net.WebUtility.HtmlEncode(infoString)}\"";
						infoString = null;
					}
				}
				divString += ">";
				bod.AppendLine(divString);

				// The table wrapper starts 20 px below the field top and is 20 px shorter, so it
				// ends at the same bottom edge as the outer div.
				divString = $"<div id=\"Feld_{fieldIndex.ToString()}_LVA\" class=\"dataTables_wrapper no-footer\" style=\"position:absolute;left:{(Left + xOffset).ToString()}px;top:{(Top + yOffset + 20).ToString()}px;width:{Width.ToString()}px;height:{(Height - 20).ToString()}px;\">";
				divString += "<div class=\"dataTables_length\" id=\"example_length\">";
				divString += "</div>";
				divString += "<table id=\"logview_alarms\"class=\"display dataTable no-footer\" role=\"grid\"aria-describedby=\"example_info\" style=\"width: 100%;\" width=\"100%\">";
				divString += "</table>";
				divString += "</div>";
				bod.AppendLine(divString);
				bod.AppendLine("</div>");

				bod.AppendLine($"<script>");
				bod.AppendLine($"   fieldList[{fieldIndex.ToString()}] = new logview(null);");

				bod.AppendLine("</script>");

				bod = null;
			}
			catch (Exception ex)
			{
				return string.Empty;
			}
			finally
			{
				fontString = null;
			}
			if (pagePart != null)
			{

				return pagePart.ToString();
			}
			else
			{
				return string.Empty;
			}
		}

	}
}
