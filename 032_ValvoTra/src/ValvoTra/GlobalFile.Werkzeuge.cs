using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	internal static partial class GlobalFile
	{
		public static bool GenerateGlobalNameHastable_BinNochDran;

		/// <summary>
		/// Füllt h_GlobalNames aus den Globalnamen der VDF: der Name der ganzen Variablen und die
		/// Namen einzelner Bits (Offset = Bitnummer, VarTyp 1). form ist das rufende Fenster (darf null sein).
		/// </summary>
		public static void GenerateGlobalNameHastable(ref Form form)
		{
			if (GenerateGlobalNameHastable_BinNochDran) return;
			GenerateGlobalNameHastable_BinNochDran = true;
			try
			{
				h_GlobalNames.Clear();
				for (int g = 0; g <= 255; g++)
					for (int v = 0; v <= 255; v++)
					{
						PV_Struct s = glbProject.VDF[g, v];
						if (!string.IsNullOrEmpty(s.GlobalName))
							h_GlobalNames[s.GlobalName] = new h_GlobalNames_Entry { Name = s.GlobalName, GR = g, PV = v, Offset = -1, Anzahl = s.Anzahl, Bitanzahl = 16, VarTyp = s.VariablenTyp };
						if (s.BitNamen != null)
							for (int bit = 0; bit < s.BitNamen.Length; bit++)
								if (!string.IsNullOrEmpty(s.BitNamen[bit]))
									h_GlobalNames[s.BitNamen[bit]] = new h_GlobalNames_Entry { Name = s.BitNamen[bit], GR = g, PV = v, Offset = bit, Anzahl = 0, Bitanzahl = 1, VarTyp = 1 };
					}
				h_GlobalNames_Update = false;
			}
			finally
			{
				GenerateGlobalNameHastable_BinNochDran = false;
			}
		}

		// Schriftersetzungen aus FontReplace im Systemordner ("Schrift:Ersatz").
		public static void BuildFontReplacementTable()
		{
			FontReplacementTable.Clear();
			string datei = Path.Combine(SysPath, "FontReplace");
			if (!File.Exists(datei)) return;
			foreach (string z in File.ReadAllLines(datei))
			{
				int i = z.IndexOf(':');
				if (i > 0) FontReplacementTable[z.Substring(0, i)] = z.Substring(i + 1);
			}
		}

		// Die Online-Einträge eines Kanals: die PVs der VDF, die an ihm hängen (der Kanal-Querverweis liest ihre Stationen).
		public static void Generate_Online_entrys()
		{
			for (int k = 0; k < Online_Entrys.Length; k++)
				Online_Entrys[k] = new List<PV_Struct>();
			foreach (PV_Struct pv in glbProject.VDF)
				if (pv.Kopplung > 0 && pv.Kopplung <= Online_Entrys.Length)
					Online_Entrys[pv.Kopplung - 1].Add(pv);
		}

		public static void VarWizard()
		{
			frmVariablenWizard frm = new frmVariablenWizard();
			frm.ShowDialog();
			frm.Dispose();
		}

		// Web-Zugang des Projekts in WebRemote.xml (Projektordner) unter den Namen, die die Laufzeit
		// liest (ModGlobal.Server: Schalter als 1/0); Sprache, Bilder und Startbild liest nur der Editor.
		public static void saveWebRemoteSettings()
		{
			WebRemoteSettings w = glbProject.webRemoteSettings;
			XmlDocument doc = new XmlDocument();
			XmlNode root = doc.AppendChild(doc.CreateElement("WebRemote_Settings"));
			Action<string, object> add = (n, t) => root.AppendChild(doc.CreateElement(n)).InnerText = t is bool ? ((bool)t ? "1" : "0") : t.ToString();
			add("WSServer", w.wsServer);
			add("WSPort", w.wsPort);
			add("HTTPPort", w.httpPort);
			add("HTTPEnabled", w.httpEnabled);
			add("HTTPSEnabled", w.httpSEnabled);
			add("AllowInput", w.allowInput);
			add("Language", w.language);
			add("Pictures", string.Join(";", w.pictures));
			add("InitialPicture", w.initialPicture);
			doc.Save(Path.Combine(glbProject.Path, "WebRemote.xml"));
		}

		public static void loadWebRemoteSettings(Projekt_Type p)
		{
			WebRemoteSettings w = p.webRemoteSettings = new WebRemoteSettings();
			string datei = Path.Combine(p.Path, "WebRemote.xml");
			if (!File.Exists(datei)) return;
			XmlDocument doc = new XmlDocument();
			doc.Load(datei);
			XmlNode r = doc["WebRemote_Settings"];
			Func<string, string> t = n => r?[n]?.InnerText ?? string.Empty;
			Func<string, int, int> zahl = (n, vorgabe) => int.TryParse(t(n), out int z) ? z : vorgabe;
			w.wsServer = t("WSServer");
			w.wsPort = zahl("WSPort", w.wsPort);
			w.httpPort = zahl("HTTPPort", w.httpPort);
			w.httpEnabled = zahl("HTTPEnabled", 0) != 0;
			w.httpSEnabled = zahl("HTTPSEnabled", 0) != 0;
			w.allowInput = zahl("AllowInput", 0) != 0;
			w.language = zahl("Language", w.language);
			w.pictures = t("Pictures").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList();
			w.initialPicture = zahl("InitialPicture", w.initialPicture);
		}

		// Schriftart der Sprache page (0-basiert) in allen Feldvorlagen setzen; Größe und Stil bleiben.
		public static void ChangeVorlagenFont(string newFont, int page)
		{
			foreach (Feld f in fieldDefaults.Where(x => x != null && x.getSprache(page) != null))
				f.setSprache(page, new Font(newFont, f.getSprache(page).Size, f.getSprache(page).Style));
		}

		// Schriftname, -größe und/oder -stil der Sprache von in die Sprache nach kopieren, in allen Feldern.
		public static void CopyFieldFonts(int von, int nach, bool name, bool größe, bool stil)
		{
			foreach (Feld f in glbProject.fieldProperties)
			{
				Font q = f.getSprache(von), z = f.getSprache(nach);
				if (q == null || z == null) continue;
				f.setSprache(nach, new Font(name ? q.FontFamily : z.FontFamily, größe ? q.Size : z.Size, stil ? q.Style : z.Style));
			}
			SetChangeFlag(true);
		}

		/// <summary>
		/// Übersetzt die Skripte des Projekts (Name.sci im Projektordner), deren DotNet\Name.SCC fehlt
		/// oder älter ist, wie der Skript-Editor (Script_Converter); das Projekt gilt dann als geändert,
		/// damit SaveProjectDotNet sie der Laufzeit gibt. Skripte mit Fehler werden mit Zeile gemeldet.
		/// </summary>
		public static void CheckForUncompiledScripts()
		{
			if (!Directory.Exists(glbProject.Path)) return;
			Directory.CreateDirectory(Path.Combine(glbProject.Path, "DotNet"));
			List<string> fehler = new List<string>();
			Form form = null;
			GenerateGlobalNameHastable(ref form);
			foreach (string sci in Directory.GetFiles(glbProject.Path, "*.sci"))
			{
				string scc = Path.Combine(glbProject.Path, "DotNet", Path.GetFileNameWithoutExtension(sci) + ".SCC");
				if (Path.GetFileName(sci).StartsWith("tmp___") || File.Exists(scc) && File.GetLastWriteTime(scc) >= File.GetLastWriteTime(sci)) continue;
				string ergebnis = string.Empty;
				new Script_Converter().SkriptKonvertieren(sci, sci + ".tmp", ref ergebnis);
				if (ergebnis.Length > 0) fehler.Add(Path.GetFileName(sci) + ": " + ergebnis.Replace("\t", " "));
				else SetChangeFlag(true);
			}
			if (fehler.Count > 0)
				Interaction.MsgBox(Language.GetString("*UncompiledScripts") + "\r\n" + string.Join("\r\n", fehler), MsgBoxStyle.Exclamation);
		}

		// Gruppe und PV ("GGGPPP") aller Variablen, die an einen Bericht (RDLC) gekoppelt sind.
		public static List<string> Get_RDLC_PV_ADRESSES()
		{
			List<string> liste = new List<string>();
			foreach (string f in Directory.Exists(glbProject.Path) ? Directory.GetFiles(glbProject.Path, "*.rdlc") : new string[0])
				foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(f), @"(\d{1,3})/(\d{1,3})/\d+/\d+"))
				{
					string s = Strings.Format(int.Parse(m.Groups[1].Value), "000") + Strings.Format(int.Parse(m.Groups[2].Value), "000");
					if (!liste.Contains(s)) liste.Add(s);
				}
			return liste;
		}

		// Schreibt GLB_FB_LIST nach DotNet\FB.XML, so wie frm_FB_Import und die Laufzeit sie lesen.
		public static void Save_FB_XML_to_Project()
		{
			XmlDocument doc = new XmlDocument();
			XmlNode root = doc.AppendChild(doc.CreateElement("FB_LIST"));
			foreach (structFB fb in GLB_FB_LIST)
			{
				XmlNode n = root.AppendChild(doc.CreateElement("FB"));
				Action<XmlNode, string, string> add = (p, name, t) => p.AppendChild(doc.CreateElement(name)).InnerText = t ?? string.Empty;
				add(n, "NR", fb.NR.ToString());
				add(n, "Description", fb.Description_Private);
				add(n, "TYP", fb.Typ);
				add(n, "Trigger", fb.Trigger.ToString());
				add(n, "Trigger_Bedingung", fb.Trigger_Bedingung);
				add(n, "Timeout", fb.Timeout.ToString());
				add(n, "Deactivated", fb.Deaktiviert.ToString());
				foreach (var seite in new[] { new { Name = "In", P = fb.In_Parameter, L = fb.In_ParameterLength }, new { Name = "Out", P = fb.Out_Parameter, L = fb.Out_ParameterLength } })
				{
					XmlNode io = n.AppendChild(doc.CreateElement(seite.Name));
					for (int i = 0; seite.P != null && i < seite.L && i < seite.P.Length; i++)
					{
						XmlNode p = io.AppendChild(doc.CreateElement("P"));
						add(p, "NR", i.ToString());
						add(p, "GR", seite.P[i].GR.ToString());
						add(p, "PV", seite.P[i].PV.ToString());
						add(p, "OFF", seite.P[i].Offset.ToString());
						add(p, "ANZ", seite.P[i].Anzahl.ToString());
						add(p, "VAR", seite.P[i].VariablenTyp.ToString());
						// PRE macht den Parameter zur Konstante (ModFB: Konstante), also nur bei einer Vorgabe.
						if (!string.IsNullOrEmpty(seite.P[i].sVorgabe)) add(p, "PRE", seite.P[i].sVorgabe);
					}
				}
			}
			Directory.CreateDirectory(Path.Combine(glbProject.Path, "DotNet"));
			doc.Save(Path.Combine(glbProject.Path, "DotNet", "FB.XML"));
		}

		// Spaltennamen einer Tabelle in einer Access-Datenbank.
		public static string[] List_Fields_in_Table_in_MDB(string datei, string tabelle)
		{
			try
			{
				using (System.Data.OleDb.OleDbConnection con = new System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datei))
				{
					con.Open();
					DataTable spalten = con.GetSchema("Columns", new string[] { null, null, tabelle, null });
					return spalten.Rows.Cast<DataRow>().Select(r => r["COLUMN_NAME"].ToString()).ToArray();
				}
			}
			catch (Exception ex)
			{
				WriteToErrorLog(ex.ToString());
				return null;
			}
		}

		/// <summary>
		/// Welche Symbole in welcher Drehung die Felder benutzen: [Gruppe, Nummer, Drehung 0-3] = 1.
		/// name schränkt auf ein Bild ein ("" = alle).
		/// </summary>
		public static int[,,] GetUsedRotatedSymbols(string name)
		{
			int[,,] benutzt = new int[100, 100, 4];
			foreach (Feld f in glbProject.fieldProperties)
			{
				if (name != string.Empty && f.BildNr.ToString() != name) continue;
				// Symbole als Punkt (Gruppe, Nummer) oder, wie die Darstellung sie setzt, als Gruppe * 100 + Nummer im Indexer SymbolNr des Felds.
				List<Point> symbole = f.GetType().GetProperties().Where(p => p.Name.StartsWith("Symbol") && p.PropertyType == typeof(Point)).Select(p => p.GetValue(f, null)).OfType<Point>().ToList();
				System.Reflection.PropertyInfo nr = f.GetType().GetProperty("SymbolNr", typeof(int), new[] { typeof(int) });
				for (int i = 0; nr != null && i < 8; i++)
				{
					int n;
					try { n = (int)nr.GetValue(f, new object[] { i }); }
					catch (System.Reflection.TargetInvocationException) { break; }
					if (n >= 0) symbole.Add(new Point(n / 100, n % 100));
				}
				foreach (string s in symbole.Select(p => p.X + ":" + p.Y))
				{
					string[] t = s.Split(':');
					int g = int.Parse(t[0]), n = int.Parse(t[1]);
					if (g >= 0 && g < 100 && n >= 0 && n < 100) benutzt[g, n, Math.Max(0, Math.Min(3, Convert.ToInt32(f.GetType().GetProperty("Winkel")?.GetValue(f, null) ?? 0) / 90))] = 1;
				}
			}
			return benutzt;
		}

		// Texte (Nummer, Sprache 1..n) einer Textdatei im Format von Feldtexte.txt als Tabelle: Spalte 0 die Nummer, dann je Sprache eine.
		public static DataTable LoadTextToListDotNet(string datei, TextTypen typ)
		{
			Hashtable liste = new Hashtable();
			LoadTexte(Path.GetDirectoryName(datei), (int)typ, ref liste);
			DataTable dt = new DataTable();
			dt.Columns.Add("Nr", typeof(int));
			for (int s = 1; s <= glbProject.LanguageCount; s++) dt.Columns.Add(s.ToString(), typeof(string));
			foreach (int nr in liste.Keys.Cast<TextKey>().Select(k => k.TextNr).Distinct().OrderBy(x => x))
			{
				DataRow r = dt.NewRow();
				r[0] = nr;
				for (int s = 1; s <= glbProject.LanguageCount; s++) r[s] = liste[new TextKey(nr, s)];
				dt.Rows.Add(r);
			}
			return dt;
		}

		// Verbindungsdaten der DB-Verbindungen und das FTP-Passwort mit dem Schlüssel von cla3des. Er ist
		// kein gültiger 3DES-Schlüssel (acht Byte); dann bleibt der Text, wie er ist, und so liest ihn die Laufzeit.
		public static string DecryptString_DES(string text)
		{
			try
			{
				return cla3des.Decrypt(text);
			}
			catch (Exception)
			{
				return text;
			}
		}

		public static string EncryptString(string text)
		{
			try
			{
				return cla3des.Encrypt(text);
			}
			catch (Exception)
			{
				return text;
			}
		}

		public static string DecryptString(string text)
		{
			return DecryptString_DES(text);
		}

		// Zielsysteme aus VZielsysteme.ini (Systemordner) in die Liste; das des Projekts wird gewählt.
		public static void FillVTPList(ComboBox cmb, VTP aktuell)
		{
			string datei = Path.Combine(SysPath, "VZielsysteme.ini");
			if (!File.Exists(datei)) return;
			cmb.Items.Add(Language.GetString("*frmProjectWizard_userdefined"));
			foreach (string[] t in File.ReadAllLines(datei, Encoding.Default).Select(z => z.Split(';')).Where(t => t.Length >= 9))
			{
				string name = t.Length > 8 + (int)Language.Sprache ? t[8 + (int)Language.Sprache] : string.Empty;
				VTP v = new VTP(t[0], t[7], int.TryParse(t[1], out int c) ? c : 0, t[2], t[3], t[4], t[5], t[6], name);
				cmb.Items.Add(v);
				if (aktuell != null && aktuell.Name != null && string.Compare(aktuell.Name.Trim(), v.Name.Trim(), false) == 0) cmb.SelectedItem = v;
			}
			if (cmb.SelectedIndex < 0) cmb.SelectedIndex = 0;
		}

		// Ziel-System des Projekts aus ProjektInfo.xml (vom Projektassistenten geschrieben).
		public static VTP GetVTPInfo()
		{
			string datei = Path.Combine(glbProject.Path, "ProjektInfo.xml");
			XmlDocument doc = new XmlDocument();
			if (File.Exists(datei)) doc.Load(datei);
			XmlNode r = doc["ProjektInfo"];
			Func<string, string> t = n => r != null && r[n] != null ? r[n].InnerText : string.Empty;
			// Die Edition steht als Name (CALROZO_DotNetPro) oder als Zahl.
			Enum.TryParse(t("CALROZO"), out CALROZO_Version calrozo);
			return new VTP(t("VTP"), t("NET-Framework"), (int)calrozo, t("Resolution"), t("CPU"), t("Memory"), t("RAM"), t("OS"), string.Empty);
		}
	}
}
