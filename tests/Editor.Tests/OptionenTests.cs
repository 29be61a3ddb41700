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

		// Öffnet Optionen -> Skript-Editor mit einem neuen Skript.
		static ValvoTra.SCRIPT_FRM SkriptEditor()
		{
			ImFenster(() => { Klick(Haupt, "ScriptEditor_Aufrufen_Click"); return true; });
			ValvoTra.SCRIPT_FRM se = null;
			Assert.True(Warten(() => (se = ImFenster(() => Application.OpenForms.OfType<ValvoTra.SCRIPT_FRM>().FirstOrDefault())) != null && ImFenster(() => se.ScriptClient != null), 30));
			return se;
		}

		// Skript-Editor (Optionen -> Skript-Editor): ein neues Skript schreiben und speichern übersetzt
		// es nach DotNet\Name.SCC; Projekt -> Speichern gibt es der Laufzeit, die es lädt und ausführt.
		// sin1 am Zeilenende bleibt eine Variable (kein Aufruf von Sin); ##lampe##.bl schreibt das untere Byte.
		[Fact]
		public void Skript_wird_uebersetzt_und_von_der_Laufzeit_ausgefuehrt()
		{
			Getrennt(ordner =>
			{
				ValvoTra.SCRIPT_FRM se = SkriptEditor();
				string status = ImFenster(() =>
				{
					ValvoTra.GlobalFile.glbProject.VDF[1, 4].GlobalName = "lampe";
					Feld<Control>(se.ScriptClient, "CodeBox1").Text = "sin1 = vdf.ReadInt(1, 2)\r\nwert = sin1\r\nvdf.WriteInt 1, 3, wert + 1, 0\r\n##lampe##.bl = wert\r\n";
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
				Assert.Equal(41, ModGlobal.VDF[1, 4].Wert);
			});
		}

		// Ein Skript mit Fehler: Speichern übersetzt es, die Statuszeile nennt die Zeile, und es
		// entsteht kein Skript-Assembly.
		[Fact]
		public void Skript_mit_Fehler_zeigt_seine_Zeile()
		{
			Getrennt(ordner =>
			{
				ValvoTra.SCRIPT_FRM se = SkriptEditor();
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
		// Projekts; ein neuer Baustein mit Parametern, mit OK übernommen und mit Projekt -> Speichern
		// gespeichert, läuft im ModFB der Laufzeit.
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
					Klick(fbm, "btnOK_Click");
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
				// Text 4 der Menütaste "Weiter" von Bild 1 mit Apostrophen
				ImFenster(() => { Feld<System.Collections.Hashtable>(Modul<object>("glbProject"), "FieldTextList")[new ValvoTra.TextKey(4, 1)] = "Kessel 'Nord'"; return true; });
				ImFenster(() => { Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });

				string html = Path.Combine(ordner, "Beispiel", "DotNet", "HTML");
				Assert.Contains("id=\"Feld_0\"", File.ReadAllText(Path.Combine(html, "bild_001.html")));
				Assert.True(File.Exists(Path.Combine(html, "field_definitions.js")));
				// die eigenen Seiten und die Bibliotheken aus npm, die der Build einbettet
				Assert.Contains("login.js", File.ReadAllText(Path.Combine(html, "index.html")));
				Assert.Contains("jQuery", File.ReadAllText(Path.Combine(html, "jquery.min.js")));
				Assert.Contains("<Pictures>1</Pictures>", File.ReadAllText(Path.Combine(ordner, "Beispiel", "WebRemote.xml")));
				// im Skript der Seite ein gültiger String: kein Apostroph ohne Backslash darin
				string zeile = File.ReadAllLines(Path.Combine(html, "bild_001.html")).First(z => z.Contains("Kessel"));
				Assert.Matches(@"\.anzeige\[0\]\s*=\s*'([^'\\]|\\.)*';", zeile);
				Assert.Contains("Kessel 'Nord'", System.Text.RegularExpressions.Regex.Unescape(zeile));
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

		// Hilfe -> Inhalt öffnet Help/Help.pdf neben dem Editor, Webseite, Forum und E-Mail ihre Adressen,
		// mit dem Programm des Systems: xdg-open gibt sie an BROWSER, hier ein Skript im Testordner.
		[Fact]
		public void Hilfe_Inhalt_Web_Forum_und_Mail_starten_das_Programm_des_Systems()
		{
			Getrennt(ordner =>
			{
				string browser = Path.Combine(ordner, "browser");
				File.WriteAllText(browser, "#!/bin/sh\nsleep 10\n");
				System.Diagnostics.Process.Start("chmod", "+x " + browser).WaitForExit();
				Environment.SetEnvironmentVariable("BROWSER", browser);
				foreach (string[] h in new[] {
					new[] { "HelpContentToolStripMenuItem_Click", Path.Combine(Modul<string>("AppPath"), "Help", "Help.pdf") },
					new[] { "HelpWebsiteToolStripMenuItem_Click", "http://www.vendor.example" },
					new[] { "HelpForumToolStripMenuItem_Click", "http://www.vendor.example/forum/" },
					new[] { "HelpEmailToolStripMenuItem_Click", "mailto:support@editor-vendor.example" } })
				{
					ImFenster(() => { Klick(Haupt, h[0]); return true; });
					ProjektMenueTests.Gestartet(browser + " " + h[1]);
				}
			});
		}

		// Hilfe -> Update gegen einen Ordner dieses Rechners, den die Einstellung UpdateURL nennt: die
		// Versionsliste bietet zwei neue Dateien an, Aktualisieren lädt sie, prüft ihre CRC (eine ist
		// beschädigt) und meldet, dass der Updater fehlt.
		[Fact]
		public void Hilfe_Update_aus_der_eingestellten_Quelle()
		{
			Getrennt(ordner =>
			{
				string quelle = Path.Combine(ordner, "Update");
				Directory.CreateDirectory(quelle);
				File.WriteAllText(Path.Combine(quelle, "Liesmich.txt"), "Liesmich\n");
				File.WriteAllText(Path.Combine(quelle, "Kaputt.txt"), "Liesmich\n");
				File.WriteAllText(Path.Combine(quelle, "CALLAROVersionInfo.txt"), "## Datei#Version#CRC\nLiesmich.txt#01.01.2030 00:00:00#65DF35BD\nKaputt.txt#01.01.2030 00:00:00#12345678\n");
				File.WriteAllText(Path.Combine(Modul<string>("SysPath"), "VSettings.xml"), "<ValvoTra_Settings><EditorSettings><UpdateURL>" + new Uri(quelle + "/").AbsoluteUri + "</UpdateURL></EditorSettings></ValvoTra_Settings>");
				ImFenster(() => { typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile").GetMethod("LoadEditorSettings").Invoke(null, null); return true; });
				ValvoTra.frmUpdate f = Dialog<ValvoTra.frmUpdate>(Haupt, "UpdateToolStripMenuItem_Click");
				RichTextBox ausgabe = Feld<RichTextBox>(f, "rtbOutput");
				Assert.True(Warten(() => ImFenster(() => Feld<Button>(f, "btnUpdate").Enabled), 30), ImFenster(() => ausgabe.Text));
				Assert.Equal(2, ImFenster(() => Feld<DataGridView>(f, "dgvVersionInfo").RowCount));
				ImFenster(() => f.BeginInvoke(new Action(() => Klick(f, "btnUpdate_Click"))));
				Antworten(DialogResult.OK);
				string text = ImFenster(() => ausgabe.Text);
				Assert.Contains("Liesmich.txt... OK", text);
				Assert.Contains("Kaputt.txt... Corrupt", text);
				Assert.Equal("Liesmich\n", File.ReadAllText(Path.Combine(Modul<string>("AppPath"), "temp", "Liesmich.txt")));
				ImFenster(() => { Klick(f, "btnClose_Click"); return true; });
				File.Delete(Path.Combine(Modul<string>("AppPath"), "update.bat"));
			});
		}

		// Optionen -> Editoreinstellungen (Markergröße, IntelliVDF, ein Tastenkürzel über frmShortcuts
		// gelöscht), Druckschriften (Spalte Proportional, Breite der Zeilenköpfe) und Schriftersetzung: gespeichert, liest der
		// Editor sie wieder, wie beim nächsten Start (danach stellt die Einstellungen wieder her).
		[Fact]
		public void Schriften_und_Editoreinstellungen_gespeichert_und_wieder_gelesen()
		{
			Getrennt(ordner =>
			{
				Type global = typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile");
				Form es = Dialog<ValvoTra.frmEditorSettings>(Haupt, "OptionEditorSettingsToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Feld<NumericUpDown>(es, "nudMarkerSize").Value = 9;
					Feld<CheckBox>(es, "chkIntelliVDFActive").Checked = true;
					Feld<DataGridView>(es, "dgvShortCuts").CurrentCell = Feld<DataGridView>(es, "dgvShortCuts")[0, 1];
					MethodInfo m = es.GetType().GetMethod("dgvShortCuts_CellClick", BindingFlags.Instance | BindingFlags.NonPublic);
					return es.BeginInvoke(new Action(() => m.Invoke(es, new object[] { null, new DataGridViewCellEventArgs(0, 1) })));
				});
				Form sc = null;
				Assert.True(Warten(() => (sc = ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmShortcuts>().FirstOrDefault(x => x.Visible))) != null, 30));
				ImFenster(() => { Feld<Button>(sc, "btnNoShortCut").PerformClick(); return true; });
				Assert.True(Warten(() => ImFenster(() => !sc.Visible), 10));
				ImFenster(() => { Klick(es, "btnOK_Click"); return true; });
				Assert.Equal(Keys.None, ImFenster(() => Feld<ToolStripMenuItem>(Haupt, "ProjectPrintToolStripMenuItem").ShortcutKeys));

				Form f = Dialog<ValvoTra.frmFonts>(Haupt, "OptionPrintFontsToolStripMenuItem_Click");
				// Spalte Proportional: Liberation Mono (feste Breite) hat das Kreuz, Liberation Sans den Haken
				Func<string, bool> haken = n => ImFenster(() => Feld<DataGridView>(f, "dgvFonts").Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == n).Cells[1].Value == Feld<object>(f, "m_imgProportional"));
				Assert.False(haken("Liberation Mono"));
				Assert.True(haken("Liberation Sans"));
				ImFenster(() => { Feld<DataGridView>(f, "dgvFonts").RowHeadersWidth = 77; f.Close(); return true; });
				f = Dialog<ValvoTra.frmFonts>(Haupt, "OptionPrintFontsToolStripMenuItem_Click");
				Assert.Equal(77, ImFenster(() => { int b = Feld<DataGridView>(f, "dgvFonts").RowHeadersWidth; f.Close(); return b; }));

				var ersatz = Modul<System.Collections.Generic.Dictionary<string, string>>("FontReplacementTable");
				ersatz["Arial"] = "?";
				f = Dialog<ValvoTra.frmFontReplacement>(Haupt, "OptionFontReplacementToolStripMenuItem_Click");
				string schrift = ImFenster(() =>
				{
					DataGridView dgv = Feld<DataGridView>(f, "dgvFonts");
					dgv[1, 0].Value = ((DataGridViewComboBoxColumn)dgv.Columns[1]).Items[0];
					Klick(f, "btnOK_Click");
					return (string)dgv[1, 0].Value;
				});
				// wie beim Start: FontReplace und VSettings.xml neben dem Editor lesen
				ersatz.Clear();
				global.GetField("MarkerSize").SetValue(null, 5);
				global.GetField("IntelliVDFActive").SetValue(null, false);
				ImFenster(() =>
				{
					Feld<ToolStripMenuItem>(Haupt, "ProjectPrintToolStripMenuItem").ShortcutKeys = Keys.Control | Keys.P;
					global.GetMethod("BuildFontReplacementTable").Invoke(null, null);
					global.GetMethod("LoadEditorSettings").Invoke(null, null);
					return true;
				});
				Assert.Equal(schrift, ersatz["Arial"]);
				Assert.Equal(9, Modul<int>("MarkerSize"));
				Assert.True(Modul<bool>("IntelliVDFActive"));
				Assert.Equal(Keys.None, ImFenster(() => Feld<ToolStripMenuItem>(Haupt, "ProjectPrintToolStripMenuItem").ShortcutKeys));
			}, danach: ordner => Assert.StartsWith("Arial:", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FontReplace"))));
		}

		// Skript-Editor: Bearbeiten -> Suchen markiert den Treffer im offenen Skript, Ersetzen -> Alle
		// ersetzen tauscht jeden Treffer aus.
		[Fact]
		public void Skript_Suchen_und_Ersetzen()
		{
			Getrennt(ordner =>
			{
				ValvoTra.SCRIPT_FRM se = SkriptEditor();
				string[] ergebnis = ImFenster(() =>
				{
					Control box = Feld<Control>(se.ScriptClient, "CodeBox1");
					RichTextBox rtf = Feld<RichTextBox>(box, "RTF");
					box.Text = "wert = vdf.ReadInt(1, 2)\r\nvdf.WriteInt 1, 3, wert + 1, 0\r\n";
					rtf.Select(0, 0);
					Klick(se, "SuchenToolStripMenuItem_Click");
					Form suchen = Application.OpenForms.OfType<ValvoTra.SCRIPT_FRM_FindReplace>().Single();
					Feld<TextBox>(suchen, "txtFind").Text = "WriteInt";
					Klick(suchen, "cmdFind_Click");
					string gefunden = rtf.SelectedText;
					suchen.Close();
					Klick(se, "ErsetzenToolStripMenuItem_Click");
					Form ersetzen = Application.OpenForms.OfType<ValvoTra.SCRIPT_FRM_FindReplace>().Single();
					Feld<TextBox>(ersetzen, "txtFindWhat").Text = "wert";
					Feld<TextBox>(ersetzen, "txtReplace").Text = "zahl";
					Klick(ersetzen, "cmdReplaceAll_Click");
					ersetzen.Close();
					string text = rtf.Text;
					Klick(se, "BeendenToolStripMenuItem_Click");
					return new[] { gefunden, text };
				});
				Assert.Equal("WriteInt", ergebnis[0]);
				Assert.DoesNotContain("wert", ergebnis[1]);
				Assert.Equal(2, ergebnis[1].Split(new[] { "zahl" }, StringSplitOptions.None).Length - 1);
			});
		}

		// Ansicht: IntelliVDF und Tooltips schalten um; Feld- und Bildleiste, Feldeigenschaften,
		// Werkzeugkasten und Baum blenden aus und ein, die Symbolleiste aus, Zurücksetzen zeigt alles; Z-Reihenfolge
		// legt die Felder nach ihrer Nummer übereinander (die höchste oben).
		[Fact]
		public void Ansicht_Schalter_Zuruecksetzen_und_Z_Reihenfolge()
		{
			Getrennt(ordner =>
			{
				string[] fenster = { "frmFeldExplorer0", "frmPictureListe0", "frmProperties0", "frmToolbox0", "frm_ProjectTreeview0" };
				string[] schalter = { "AppearanceFieldBarToolStripMenuItem", "AppearancePictureBarToolStripMenuItem", "AppearanceFieldPropertiesToolStripMenuItem", "AppearanceToolboxToolStripMenuItem", "AppearanceTreeviewToolStripMenuItem" };
				ImFenster(() =>
				{
					bool intelli = Modul<bool>("IntelliVDFActive");
					Klick(Haupt, "Appearance_IntelliVDF_Click");
					Assert.NotEqual(intelli, Modul<bool>("IntelliVDFActive"));
					bool tips = Modul<bool>("ShowToolTips");
					Feld<ToolStripMenuItem>(Haupt, "Appearance_ToolTipsToolStripMenuItem").PerformClick();
					Assert.NotEqual(tips, Modul<bool>("ShowToolTips"));
					Feld<ToolStripMenuItem>(Haupt, "AppearanceSymbolBarToolStripMenuItem").PerformClick();
					Assert.False(Feld<ToolStrip>(Haupt, "ToolStrip1").Visible);
					// aus- und wieder einblenden (Monos Fensterverwaltung scheitert, wenn Zurücksetzen
					// ausgeblendete Andockfenster zeigt)
					foreach (bool aus in new[] { true, false })
					{
						foreach (string n in schalter) Feld<ToolStripMenuItem>(Haupt, n).PerformClick();
						Assert.All(fenster, n => Assert.Equal(aus, Modul<WeifenLuo.WinFormsUI.Docking.DockContent>(n).IsHidden));
					}
					Haupt.BeginInvoke(new Action(() => Klick(Haupt, "AppearanceResetToolStripMenuItem_Click")));
					return true;
				});
				Antworten(DialogResult.Yes);
				Assert.True(Warten(() => ImFenster(() => Feld<ToolStrip>(Haupt, "ToolStrip1").Visible), 10));
				ImFenster(() =>
				{
					Assert.All(fenster, n => Assert.False(Modul<WeifenLuo.WinFormsUI.Docking.DockContent>(n).IsHidden, n));

					Control bild = Haupt.currentPicture.MyPicture;
					bild.Controls.OfType<ValvoTra.Feld>().OrderBy(x => x.FeldNummer).First().BringToFront();
					Klick(Haupt, "RefreshFieldsInPicture_ZORDER");
					var nummern = bild.Controls.OfType<ValvoTra.Feld>().Select(x => (int)x.FeldNummer).ToList();
					Assert.True(nummern.Count > 1);
					Assert.Equal(nummern.OrderByDescending(x => x), nummern);
					return true;
				});
			}, danach: ordner => { }); // Zurücksetzen leert VSettings.xml: danach stellt sie wieder her
		}
	}
}
