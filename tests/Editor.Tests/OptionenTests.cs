using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CALROZO;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	// Optionen, Skript-Editor, FB-Manager, Ansicht und Hilfe des Editors über ihre eigenen Handler.
	public class OptionenTests
	{
		// Ruft den (privaten) Ereignishandler name des Objekts ziel auf, wie ein Klick es tut.
		static void Klick(object ziel, string name)
		{
			MethodInfo m = ziel.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic);
			m.Invoke(ziel, m.GetParameters().Length == 0 ? null : new object[] { null, EventArgs.Empty });
		}

		// Mit EDITOR_SCHAUEN wartet der Test, damit man den Bildschirm ansehen kann.
		static void Schauen()
		{
			if (Environment.GetEnvironmentVariable("EDITOR_SCHAUEN") != null) System.Threading.Thread.Sleep(20000);
		}

		// Feld oder Eigenschaft name des Objekts ziel.
		static T Feld<T>(object ziel, string name)
		{
			const BindingFlags alle = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
			PropertyInfo p = ziel.GetType().GetProperty(name, alle);
			return (T)(p != null ? p.GetValue(ziel) : ziel.GetType().GetField(name, alle).GetValue(ziel));
		}

		// Skript-Editor (Optionen -> Skript-Editor): ein neues Skript schreiben und speichern übersetzt
		// es nach DotNet\Name.SCC; Projekt -> Speichern gibt es der Laufzeit, die es lädt und ausführt.
		[Fact]
		public void Skript_wird_uebersetzt_und_von_der_Laufzeit_ausgefuehrt()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { Klick(Haupt, "ScriptEditor_Aufrufen_Click"); return true; });
				ValvoTra.SCRIPT_FRM se = null;
				Assert.True(Warten(() => (se = ImFenster(() => Application.OpenForms.OfType<ValvoTra.SCRIPT_FRM>().FirstOrDefault())) != null && ImFenster(() => se.ScriptClient != null), 30));
				string status = ImFenster(() =>
				{
					Feld<Control>(se.ScriptClient, "CodeBox1").Text = "wert = vdf.ReadInt(1, 2)\r\nvdf.WriteInt 1, 3, wert + 1, 0\r\n";
					Klick(se, "SpeichernToolStripButton_Click");
					return Feld<ToolStripStatusLabel>(se, "ToolStripStatusLabel2").Text;
				});
				string name = ImFenster(() => se.ScriptClient.Filename);
				Assert.True(File.Exists(Path.Combine(ordner, "Beispiel", "DotNet", name + ".SCC")), status);
				// Datei -> Beenden schließt den Skript-Editor (und seine Steuerelemente vor dem Prozessende)
				ImFenster(() => { Klick(se, "BeendenToolStripMenuItem_Click"); Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });
				Assert.True(File.Exists(Path.Combine(ordner, "Beispiel", name + ".SCC")));

				// die Laufzeit: Skripte des Projektordners laden und einmal ausführen
				ModGlobal.sLocale = new string[ModGlobal.MaxSLocale + 1];
				CALROZO.Global.BenutzerVerwaltung.Akt_Benutzer = new CBenutzer("", "", -1);
				ModGlobal.m_ProjectFolder = Path.Combine(ordner, "Beispiel") + Path.DirectorySeparatorChar;
				ModGlobal.Projekt.Scripte = 1;
				Assert.Equal(1, ModGlobal.LoadScripte());
				ModGlobal.VDF[1, 2].Wert = 41;
				ModGlobal.Scripte_Ausführen();
				Assert.Equal(42, ModGlobal.VDF[1, 3].Wert);
			});
		}

		// Ein Skript mit Fehler: Speichern übersetzt es, die Statuszeile nennt die Zeile, und es
		// entsteht kein Skript-Assembly.
		[Fact]
		public void Skript_mit_Fehler_zeigt_seine_Zeile()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { Klick(Haupt, "ScriptEditor_Aufrufen_Click"); return true; });
				ValvoTra.SCRIPT_FRM se = null;
				Assert.True(Warten(() => (se = ImFenster(() => Application.OpenForms.OfType<ValvoTra.SCRIPT_FRM>().FirstOrDefault())) != null && ImFenster(() => se.ScriptClient != null), 30));
				string[] status = ImFenster(() =>
				{
					Control box = Feld<Control>(se.ScriptClient, "CodeBox1");
					box.Text = "wert = vdf.ReadInt(1, 2)\r\nwert = Unbekannt(wert)\r\n";
					Klick(se, "SpeichernToolStripButton_Click");
					return new[] { Feld<ToolStripStatusLabel>(se, "ToolStripStatusLabel2").ToolTipText, Feld<string>(box, "SelectedText") };
				});
				Schauen();
				string name = ImFenster(() => se.ScriptClient.Filename);
				ImFenster(() => { Klick(se, "BeendenToolStripMenuItem_Click"); return true; });
				// die Zeile steht im Hinweis der Statuszeile und ist im Skript markiert
				Assert.Matches(" 2: .*Unbekannt", status[0]);
				Assert.Equal("wert = Unbekannt(wert)", status[1]);
				Assert.False(File.Exists(Path.Combine(ordner, "Beispiel", "DotNet", name + ".SCC")));
			});
		}

		// Ein Wert des Editormoduls GlobalFile.
		static T Modul<T>(string name)
		{
			return (T)typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile").GetField(name).GetValue(null);
		}

		// Öffnet einen modalen Dialog über den Handler handler von ziel und gibt ihn zurück, sobald er offen ist.
		static T Dialog<T>(Control ziel, string handler) where T : Form
		{
			ImFenster(() => ziel.BeginInvoke(new Action(() => Klick(ziel, handler))));
			T dlg = null;
			Assert.True(Warten(() => (dlg = ImFenster(() => Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible))) != null, 30), typeof(T).Name);
			return dlg;
		}

		// FB-Manager (Optionen -> Funktionsbausteine): er listet die Bausteine des FB-Ordners und des
		// Projekts; ein neuer Baustein mit Parametern, gespeichert, läuft im ModFB der Laufzeit.
		[Fact]
		public void Baustein_aus_dem_FB_Manager_laeuft_in_der_Laufzeit()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { Klick(Haupt, "FBToolStripMenuItem_Click"); return true; });
				ValvoTra.frm_FB_EDITOR fbm = null;
				Assert.True(Warten(() => (fbm = ImFenster(() => Application.OpenForms.OfType<ValvoTra.frm_FB_EDITOR>().FirstOrDefault())) != null, 30));
				Assert.True(Modul<System.Collections.ArrayList>("fb_Types_List").Count > 50);
				Assert.Single(Modul<System.Collections.ArrayList>("GLB_FB_LIST"));

				// Neu: INT_to_Bits wählen
				Form neu = Dialog<ValvoTra.frm_FB_EDITOR_NEU_Anlegen>(fbm, "NeuAnlegenToolStripMenuItem_Click");
				ImFenster(() =>
				{
					DataGridView dgv = Feld<DataGridView>(neu, "dgv_FB_List");
					dgv.CurrentCell = dgv.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == "INT_to_Bits").Cells[0];
					Klick(neu, "btnYes_Click");
					return true;
				});
				Assert.True(Warten(() => ImFenster(() => !neu.Visible), 10));

				// Parameter: Eingang GR 1 PV 20, Ausgänge Bit 0 und 1 von GR 1 PV 21
				ImFenster(() =>
				{
					var felder = Alle(fbm).OfType<TextBox>().Where(t => t.Tag != null).ToDictionary(t => t.Tag.ToString());
					foreach (var p in new[] { new[] { "PV_IN0", "1/20/0/16" }, new[] { "PV_OUT0", "1/21/0/1" }, new[] { "PV_OUT1", "1/21/1/1" } })
					{
						felder[p[0]].Text = p[1];
						fbm.GetType().GetMethod("FB_TextBox_LostFocus", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(fbm, new object[] { felder[p[0]], EventArgs.Empty });
					}
					return true;
				});
				Schauen();
				ImFenster(() =>
				{
					Klick(fbm, "SpeichernToolStripMenuItem_Click");
					Klick(fbm, "FBClosewindowToolStripMenuItem_Click");
					Klick(Haupt, "ProjectSaveToolStripMenuItem_Click");
					return true;
				});
				string xml = File.ReadAllText(Path.Combine(ordner, "Beispiel", "FB.XML"));
				Assert.Contains("<TYP>INT_to_Bits.FB</TYP>", xml);

				// die Laufzeit: ModFB lädt FB.XML und die Bausteine aus dem FB-Ordner und führt die
				// zyklischen aus wie FB_Handler_Zyklisch
				Type modFB = typeof(ModGlobal).Assembly.GetType("CALROZO.ModFB");
				ModGlobal.visampfad = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "out", "CALROZO")) + Path.DirectorySeparatorChar;
				ModGlobal.m_ProjectFolder = Path.Combine(ordner, "Beispiel") + Path.DirectorySeparatorChar;
				ModGlobal.Projekt.FB = 2;
				ModGlobal.KanäleAnlegen();
				modFB.GetMethod("Load_FB_from_Project").Invoke(null, new object[] { -1 });
				modFB.GetMethod("LoadFBFromDisk", new[] { typeof(int) }).Invoke(null, new object[] { -1 });
				ModGlobal.VDF[1, 20].Wert = 2;
				foreach (object fb in (System.Collections.ArrayList)modFB.GetField("FB_LIST_ZYKLISCH", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null))
					((FB_Interfaces.Lannetec.IFB)fb.GetType().GetField("iFB").GetValue(fb)).FB_Execute();
				Assert.Equal(2, ModGlobal.VDF[1, 21].Wert);
			});
		}

		// Beantwortet die Meldung (MsgBox), sobald sie offen ist, mit der Schaltfläche antwort (Monos
		// Meldung setzt DialogResult erst beim Klick, ihre Schaltflächen heißen wie das Ergebnis).
		static void Antworten(DialogResult antwort)
		{
			Button b = null;
			Assert.True(Warten(() => (b = ImFenster(() => Application.OpenForms.Cast<Form>().Where(f => f.Visible).SelectMany(f => Alle(f)).OfType<Button>().FirstOrDefault(k => k.FindForm().GetType().Name == "MessageBoxForm" && (k.DialogResult == antwort || k.Text == antwort.ToString())))) != null, 20), "keine Meldung");
			ImFenster(() => { b.PerformClick(); return true; });
		}

		// Optionen -> Rezeptur, Protokollierung und Meldesystem: gespeichert liest die Laufzeit sie aus
		// der Projektdatei und MeldeBer; die Rezeptur der Laufzeit speichert ein Rezept dann im
		// Rezeptordner aus den Optionen.
		[Fact]
		public void Optionen_wirken_in_der_Laufzeit()
		{
			Getrennt(ordner =>
			{
				string rezepte = Path.Combine(ordner, "Rezepte") + Path.DirectorySeparatorChar;
				Directory.CreateDirectory(rezepte);
				Form f = Dialog<ValvoTra.frmOption_Recipe>(Haupt, "OptionReceptToolStripMenuItem_Click");
				bool rezeptAus = ImFenster(() =>
				{
					Feld<TextBox>(f, "txtOrdner").Text = rezepte;
					Feld<DataGridView>(f, "dgvSegments").Rows[0].Cells["clmPV"].Value = "6/20/0/208";
					f.BeginInvoke(new Action(() => Klick(f, "btnOK_Click")));
					return Modul<object>("glbProject").GetType().GetField("Rezept").GetValue(Modul<object>("glbProject")).Equals((byte)0);
				});
				if (rezeptAus) Antworten(DialogResult.Yes);
				Assert.True(Warten(() => ImFenster(() => f.IsDisposed), 10));

				f = Dialog<ValvoTra.frmOption_Protokoll>(Haupt, "OptionProtocollToolStripMenuItem_Click");
				ImFenster(() => { Feld<Button>(f, "btnPVAdr").Text = "6/199/0/16"; Klick(f, "btnOK_Click"); return true; });

				f = Dialog<ValvoTra.frmOption_MeldeSystem>(Haupt, "OptionMeldesystemToolStripMenuItem_Click");
				bool meldeAus = ImFenster(() =>
				{
					Feld<TextBox>(f, "txtBez1").Text = "Halle 1";
					Feld<TextBox>(f, "txtMeldeBits").Text = "6/230/0/16";
					f.BeginInvoke(new Action(() => Klick(f, "btnOK_Click")));
					return Modul<object>("glbProject").GetType().GetField("Melde").GetValue(Modul<object>("glbProject")).Equals((byte)0);
				});
				// Meldebits ohne Meldesystem: einschalten
				if (meldeAus) Antworten(DialogResult.Yes);
				Assert.True(Warten(() => ImFenster(() => f.IsDisposed), 10));
				ImFenster(() => { Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });

				// die Laufzeit liest das Projekt
				ModGlobal.sLocale = new string[ModGlobal.MaxSLocale + 1];
				ModGlobal.m_ProjectFolder = Path.Combine(ordner, "Beispiel") + Path.DirectorySeparatorChar;
				ModGlobal.Projekt.PasswortverwaltungOrdner = ModGlobal.m_ProjectFolder;
				Assert.True(ModGlobal.LoadProject(Path.Combine(ordner, "Beispiel.prj")));
				Assert.Equal(new short[] { 6, 199, 0, 16 }, ModGlobal.Projekt.Protok4.Take(4));
				Assert.Equal("Halle 1", ModGlobal.Projekt.MeldeBereiche[0]);
				Assert.Equal(230, ModGlobal.Projekt.MeldeBits_PV.PV);

				// Rezept "Test" von Segment 1 speichern, wie ein Rezeptschalter es anstößt
				var segment = new ModGlobal.PVADR { GR = 6, PV = 20, BitAnzahl = 16 };
				CALROZO.Global.SchreibeASCII("Test", new ModGlobal.PVADR { GR = 6, PV = 22, BitAnzahl = (short)(ModGlobal.AnzahlRezeptNameWorte * 16) });
				CALROZO.Global.SchreibePV16(21328, segment);
				CALROZO.Global.Rezeptur.PrüfeSegmente();
				Assert.True(File.Exists(rezepte + "Test.R1"));
			});
		}

		// Optionen -> HTML: ein Bild gewählt, Projekt -> Speichern schreibt die HTML-Seiten nach
		// DotNet/HTML und WebRemote.xml in den Projektordner.
		[Fact]
		public void HTML_Export_schreibt_die_Seiten()
		{
			Getrennt(ordner =>
			{
				Form f = Dialog<ValvoTra.frmOption_HTML>(Haupt, "OptionHTMLToolStripMenuItem_Click");
				bool htmlAus = ImFenster(() =>
				{
					Feld<CheckedListBox>(f, "lstPictures").SetItemChecked(0, true);
					f.BeginInvoke(new Action(() => Klick(f, "btnOK_Click")));
					return Modul<object>("glbProject").GetType().GetField("useHTML").GetValue(Modul<object>("glbProject")).Equals((byte)0);
				});
				// HTML im Projekt noch aus: einschalten
				if (htmlAus) Antworten(DialogResult.Yes);
				Assert.True(Warten(() => ImFenster(() => f.IsDisposed), 10));
				ImFenster(() => { Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });

				string html = Path.Combine(ordner, "Beispiel", "DotNet", "HTML");
				Assert.Contains("id=\"Feld_0\"", File.ReadAllText(Path.Combine(html, "bild_001.html")));
				Assert.True(File.Exists(Path.Combine(html, "field_definitions.js")));
				Assert.True(File.Exists(Path.Combine(html, "index.html")));
				Assert.Contains("<Pictures>1</Pictures>", File.ReadAllText(Path.Combine(ordner, "Beispiel", "WebRemote.xml")));
			});
		}

		// Ansicht: Zoom 4x und ein Klick ins Bild vergrößert es, Vollbild zeigt es wieder ganz; Raster 15
		// zeigt das Raster und steht in VSettings.xml, Raster sichtbar schaltet es wieder aus.
		[Fact]
		public void Ansicht_Zoom_Vollbild_Raster()
		{
			Getrennt(ordner =>
			{
				ImFenster(() =>
				{
					ValvoTra.FrmBild bild = Haupt.currentPicture;
					Haupt.GetType().GetMethod("AppearanceZoomToolStripMenuItem_DropDownItemClicked", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Haupt, new object[] { null, new ToolStripItemClickedEventArgs(Feld<ToolStripItem>(Haupt, "AppearanceZoom4xToolStripMenuItem")) });
					bild.GetType().GetMethod("Fläche_MouseDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(bild, new object[] { bild.MyPicture, new MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0) });
					Assert.Equal(bild.MyPicture.Image.Width * 4, bild.ScrollPanel.Controls["ZOOMEDIMAGE"].Width);
					Klick(Haupt, "AppearanceFullScreenToolStripMenuItem_Click");
					Assert.Null(bild.ScrollPanel.Controls["ZOOMEDIMAGE"]);
					Assert.True(bild.MyPicture.Visible);

					Haupt.GetType().GetMethod("RasterAbstand15ToolStripMenuItem_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Haupt, new object[] { Feld<ToolStripMenuItem>(Haupt, "RasterAbstand15ToolStripMenuItem"), EventArgs.Empty });
					Assert.Equal(15, Modul<int>("RasterAbstand"));
					Assert.True(Feld<bool>(bild, "m_Raster"));
					Assert.Contains("<RasterAbstand>15</RasterAbstand>", File.ReadAllText(Path.Combine(Modul<string>("SysPath"), "VSettings.xml")));
					Klick(Haupt, "AppearanceRasterVisibleToolStripMenuItem_Click");
					Assert.False(Feld<bool>(bild, "m_Raster"));
					return true;
				});
			});
		}

		// Hilfe: Systeminformation zeigt das Betriebssystem, Über ... die Version des Editors.
		[Fact]
		public void Hilfe_SysInfo_und_Ueber()
		{
			Getrennt(ordner =>
			{
				Form f = Dialog<ValvoTra.frmSysInfo>(Haupt, "HelpSysInfoToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Assert.Contains(Feld<ListView>(f, "lvInfo").Items.Cast<ListViewItem>(), i => i.SubItems[1].Text == Environment.OSVersion.ToString());
					f.Close();
					return true;
				});
				f = Dialog<ValvoTra.frmAbout>(Haupt, "HelpAboutToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Assert.Contains(typeof(ValvoTra.frmAbout).Assembly.GetName().Version.ToString(), Feld<Label>(f, "lblInfo").Text);
					f.Close();
					return true;
				});
			});
		}
	}
}
