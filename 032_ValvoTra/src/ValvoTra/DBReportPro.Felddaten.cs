/*
 * Creates the line-writer report field, either with fixed defaults or from an old-format field
 * record. The record constructor runs the parameterless one first through this(), so any value the
 * record does not set keeps its default, including what the view-settings template applied.
 * Several record words hold two values, split into low and high byte or low and high 16 bits.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	public partial class DBReportPro : Feld
	{
		public DBReportPro()
		{
			FeldName = string.Empty;
			Layer = 0;
			pr_Adresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxWertAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MinGWAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_MaxGWAdresse = new PVADR(0, 0, 0, 0, 0);
			pr_scales = new DBReportSkalen();
			pr_backColor = new CustomColor(Color.White);
			pr_axisColor = new CustomColor(Color.Black);
			pr_minGWColor = new CustomColor(Color.Blue);
			pr_maxGWcolor = new CustomColor(Color.Red);
			pr_gridSize = new Size(10, 10);
			pr_maxValuesVisible = 100;
			pr_dateFormatString = string.Empty;
			pr_dbName = string.Empty;
			pr_DBConnection = string.Empty;
			pr_Sprache = new List<Font>();
			for (int i = 0; i <= 2; i++)
				pr_Sprache.Add(new Font(FontFamily.GenericSansSerif, 8f));
			// Die Vorlage des Linienschreibers steht an Platz 32 der Vorlagenliste (CALLAROFieldStyle).
			setViewSettings(GlobalFile.fieldDefaults.Count > 32 ? GlobalFile.fieldDefaults[32] : null);
		}

		// Umkehrung von toOldFeldDaten (Fall Linienschreiber).
		public DBReportPro(cOldFeldDaten f) : this()
		{
			pr_Feldnummer = f.FeldNum;
			FeldName = f.FeldNam.TrimEnd();
			// The info text number is split over two parameters, high part first: TextPara(5) 1
			// and TextPara(4) 44 give 256 + 44 = 300.
			InfoText = 256 * f.get_TextPara(5) + f.get_TextPara(4);
			Position = new Rectangle(f.Position1, f.Position2, f.Position3, f.Position4);
			BildNr = f.BildNr;
			// A layer outside 0 to 15 falls back to layer 0 instead of being rejected.
			Layer = f.Layer >= 0 & f.Layer <= 15 ? f.Layer : 0;
			isFixed = f.Fixed;
			pr_Adresse = new PVADR(f.Adresse1, f.Adresse2, f.Adresse3, (short)f.Adresse4, f.ArrayItem);
			pr_MinWertAdresse = new PVADR(f.MinAdr1, f.MinAdr2, f.MinAdr3, (short)f.MinAdr4, f.MinAdr_ArrayIndex);
			pr_MaxWertAdresse = new PVADR(f.MaxAdr1, f.MaxAdr2, f.MaxAdr3, (short)f.MaxAdr4, f.MaxAdr_ArrayIndex);
			pr_MinGWAdresse = new PVADR(f.MinGrenz1, f.MinGrenz2, f.MinGrenz3, (short)f.MinGrenz4, f.MinGrenz_ArrayIndex);
			pr_MaxGWAdresse = new PVADR(f.MaxGrenz1, f.MaxGrenz2, f.MaxGrenz3, (short)f.MaxGrenz4, f.MaxGrenz_ArrayIndex);
			pr_Mode3D = f.D3Darst != 0;
			pr_backColor = new CustomColor(Color.FromArgb((int)f[0]));
			pr_axisColor = new CustomColor(Color.FromArgb((int)f[1]));
			pr_minGWColor = new CustomColor(Color.FromArgb((int)f[2]));
			pr_maxGWcolor = new CustomColor(Color.FromArgb((int)f[3]));
			pr_antialiasing = f.FüNull != 0;
			pr_autoUpdate = f.Nachkomma != 0;
			pr_Segment = f.Winkel;
			pr_gridSize = new Size(f.get_TextVote(0), f.get_TextVote(1));
			pr_maxValuesVisible = f.get_TextVote(2);
			pr_settingsAuthorization = f.get_TextVote(3);
			pr_viewAuthorization = f.get_TextVote(4);
			// TextVote(5) packs two values: 0x0201 gives showGrid true from the low byte and
			// orientation 2 from the high byte; TextVote(6) and TextVote(7) split the same way.
			pr_showGrid = (f.get_TextVote(5) & 0xFF) != 0;
			pr_Orientation = (DiagramOrientation)((f.get_TextVote(5) >> 8) & 0xFF);
			pr_mode = (DBReportMode)(f.get_TextVote(6) & 0xFF);
			pr_view = (DBReportView)((f.get_TextVote(6) >> 8) & 0xFF);
			pr_lwb = (LineWriterBehaviour)(f.get_TextVote(7) & 0xFF);
			pr_menuPosition = (MenuPosition)((f.get_TextVote(7) >> 8) & 0xFF);
			pr_gwModus = (GWModus)f.get_TextPara(3);
			// Each of f[10] to f[14] holds two scales, low half first, so f[10] = 0x00050003 gives
			// Skala1 3 and Skala2 5; only the low half of f[15] is used.
			pr_scales.Skala1 = (short)(f[10] & 0xFFFF);
			pr_scales.Skala2 = (short)((f[10] >> 16) & 0xFFFF);
			pr_scales.Skala3 = (short)(f[11] & 0xFFFF);
			pr_scales.Skala4 = (short)((f[11] >> 16) & 0xFFFF);
			pr_scales.Skala5 = (short)(f[12] & 0xFFFF);
			pr_scales.Skala6 = (short)((f[12] >> 16) & 0xFFFF);
			pr_scales.Skala7 = (short)(f[13] & 0xFFFF);
			pr_scales.Skala8 = (short)((f[13] >> 16) & 0xFFFF);
			pr_scales.Skala9 = (short)(f[14] & 0xFFFF);
			pr_scales.Skala10 = (short)((f[14] >> 16) & 0xFFFF);
			pr_scales.XSkala = (short)(f[15] & 0xFFFF);
			pr_dateFormatString = f.Aufruf.Trim();
			pr_dbName = f.HotKey.Trim();
			// Formel means different things by mode: in VDF mode Val reads its leading number as
			// the data type, so "12abc" gives 12 and text without a number gives 0; otherwise it
			// is the trimmed connection string.
			if (pr_mode == DBReportMode.VDF)
				pr_DatenTyp = (int)Conversion.Val(f.Formel);
			else
				pr_DBConnection = f.Formel.Trim();
			// Replaces the default fonts from this() rather than adding to them.
			pr_Sprache = new List<Font>();
			for (int i = 0; i <= 2; i++)
				pr_Sprache.Add(f.getFont(i));
		}
	}
}
