using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	// Das Menü Projekt des Editors: jeder Eintrag wird über seinen Menüpunkt gestartet, seine Dialoge
	// über ihre eigenen Knöpfe bedient; was der Editor speichert, öffnet das Laufzeitsystem (087).
	public class ProjektMenueTests
	{
		static readonly string[] ProjektEinträge = { "ProjectSaveToolStripMenuItem", "ProjectSaveAsToolStripMenuItem", "ProjectExportToolStripMenuItem", "ProjectPrintToolStripMenuItem", "Project_PathopenToolStripMenuItem", "Project_ChangePicSizeToolStripMenuItem", "ProjectPropertiesMenuToolStripMenuItem", "ToolStripMenuItem2", "ProjectTestToolStripMenuItem" };
		static readonly string[] Hauptmenüs = { "PictureGenerellToolStripMenuItem", "ContainerGenerellToolStripMenuItem", "LayerGenerellToolStripMenuItem", "FieldGenerellToolStripMenuItem", "TextGenerellToolStripMenuItem", "CommunicationGenerellToolStripMenuItem", "AppearanceGenerellToolStripMenuItem" };
		static readonly string[] Knöpfe = { "Projekt_Speichern", "Projekt_Test", "Bild_Neu", "Feld_Neu", "VDF_Bearbeiten" };

		static IEnumerable<ToolStripItem> Unter(ToolStripItemCollection einträge)
		{
			foreach (ToolStripItem e in einträge)
			{
				yield return e;
				if (e is ToolStripDropDownItem d)
					foreach (ToolStripItem u in Unter(d.DropDownItems)) yield return u;
			}
		}

		// Ein Eintrag des Hauptmenüs oder der Symbolleiste nach seinem Namen.
		static ToolStripItem Eintrag(string name)
		{
			return ImFenster(() => Alle(Haupt).OfType<ToolStrip>().SelectMany(s => Unter(s.Items)).First(e => e.Name == name));
		}

		static bool[] Freigaben(IEnumerable<string> namen)
		{
			return namen.Select(n => ImFenster(() => Eintrag(n).Enabled)).ToArray();
		}

		// Klickt den Menüpunkt, ohne auf seine Dialoge zu warten.
		static void Klicken(ToolStripItem eintrag)
		{
			ImFenster(() => Haupt.BeginInvoke(new Action(eintrag.PerformClick)));
		}

		static void Klicken(string name)
		{
			Klicken(Eintrag(name));
		}

		// Wartet auf das sichtbare Fenster der Art T (ein Dialog, den ein Menüpunkt öffnet).
		static T Fenster<T>(Func<T, bool> passt = null) where T : Form
		{
			T f = null;
			Assert.True(Warten(() => (f = ImFenster(() => Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible && (passt == null || passt(x))))) != null, 60), typeof(T).Name + " öffnet nicht");
			Thread.Sleep(300);
			return f;
		}

		static T Teil<T>(Form f, string name) where T : Control
		{
			return ImFenster(() => (T)Alle(f).First(c => c.Name == name));
		}

		// Drückt den Knopf; er muss im Fenster liegen (ohne Fenstermanager zieht niemand einen Dialog größer).
		static void Drücken(Form f, string knopf)
		{
			Button b = Teil<Button>(f, knopf);
			Assert.True(ImFenster(() => f.ClientRectangle.Contains(f.RectangleToClient(b.RectangleToScreen(b.ClientRectangle)))), knopf + " liegt außerhalb des Fensters");
			ImFenster(() => f.BeginInvoke(new Action(b.PerformClick)));
		}

		// Tippt text in das Feld: jedes Zeichen geht durch KeyPress, dessen Handler es verwerfen kann.
		static void Tippen(TextBox feld, string text)
		{
			ImFenster(() =>
			{
				feld.Clear();
				foreach (char c in text)
				{
					KeyPressEventArgs e = new KeyPressEventArgs(c);
					typeof(Control).GetMethod("OnKeyPress", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(feld, new object[] { e });
					if (!e.Handled) feld.AppendText(c.ToString());
				}
				return true;
			});
		}

		static bool Zu(Form f)
		{
			return Warten(() => ImFenster(() => f.IsDisposed || !f.Visible), 60);
		}

		// Der Projektdialog (frmProjektDialog) im Ordner, mit dem Projekt name gewählt; OK (mit ordnerZeigen
		// zuvor der Knopf, der den Ordner im Dateimanager zeigt).
		static void ProjektWählen(string ordner, string name, bool ordnerZeigen = false)
		{
			Form dlg = Fenster<ValvoTra.frmProjektDialog>();
			ImFenster(() =>
			{
				((ValvoTra.frmProjektDialog)dlg).FilePath = ordner;
				DataGridView liste = (DataGridView)Alle(dlg).First(c => c.Name == "dgvProjects");
				DataGridViewRow zeile = liste.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == name);
				// wie ein Klick auf die Zeile: die Wahl wechselt
				liste.CurrentCell = null;
				liste.CurrentCell = zeile.Cells[0];
				return true;
			});
			if (ordnerZeigen)
			{
				Drücken(dlg, "btnShowDirectory");
				Process.GetProcessById(Gestartet("explorer.exe").Key).Kill();
			}
			Drücken(dlg, "btnOK");
			Assert.True(Zu(dlg), "Projektdialog schließt nicht");
		}

		// Wählt im Dateidialog (Monos FileDialog) die Datei pfad und bestätigt.
		static void DateiWählen(string pfad)
		{
			Form dlg = Fenster<Form>(f => f.GetType().Name == "DialogForm");
			ImFenster(() =>
			{
				Alle(dlg).OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle != ComboBoxStyle.DropDownList).Text = pfad;
				Button ok = Alle(dlg).OfType<Button>().First(b => b.Text.Contains("Save") || b.Text.Contains("Open"));
				return dlg.BeginInvoke(new Action(ok.PerformClick));
			});
			Assert.True(Zu(dlg), "Dateidialog schließt nicht");
		}

		// Ein gestartetes Programm, dessen Befehlszeile teil enthält (aus /proc): Prozessnummer und Befehlszeile.
		internal static KeyValuePair<int, string> Gestartet(string teil)
		{
			KeyValuePair<int, string> p = default(KeyValuePair<int, string>);
			Assert.True(Warten(() => (p = Directory.GetDirectories("/proc").Select(d =>
			{
				try { return new KeyValuePair<int, string>(int.Parse(Path.GetFileName(d)), File.ReadAllText(Path.Combine(d, "cmdline")).Replace('\0', ' ')); }
				catch { return default(KeyValuePair<int, string>); }
			}).FirstOrDefault(z => z.Value != null && z.Value.Contains(teil))).Value != null, 30), teil + " startet nicht");
			return p;
		}

		static void WartenAufBild(string tabText)
		{
			Assert.True(Warten(() => ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any(b => b.TabText == tabText)), 60), "Bild " + tabText + " öffnet nicht");
		}

		static string Titel()
		{
			return ImFenster(() => Haupt.Text);
		}

		// Das Laufzeitsystem in einem eigenen Prozess dieses Programms, mit der Befehlszeile, die
		// Projekt -> Testen baut (offline); je Bild des Projekts, das es baut, die Felder, die es zeigt.
		internal static string LaufzeitZeigt(string prj)
		{
			return string.Join("\n", Laufzeitsystem(prj, typeof(ProjektMenueTests), nameof(Laufzeit)).Split('\n').Where(z => z.StartsWith("BILD ")));
		}

		// Im Prozess des Laufzeitsystems (LaufzeitZeigt): Main2 mit der Befehlszeile dieses Prozesses.
		public void Laufzeit()
		{
			Editor.Laufzeit(() =>
			{
				CALROZO.frmRuntime fr = CALROZO.ModGlobal.fr;
				Console.WriteLine("BILD Start " + fr.BildIndex);
				foreach (string feldB in Directory.GetFiles(CALROZO.ModGlobal.m_ProjectFolder, "FELDB*").OrderBy(d => d))
				{
					int nr = int.Parse(Path.GetFileName(feldB).Substring(5));
					string felder;
					try
					{
						felder = (string)fr.Invoke(new Func<string>(() =>
						{
							fr.BildErstellen(nr);
							return fr.BildIndex + ": " + string.Join(" ", fr.Controls.Cast<Control>().Select(c => c.GetType().Name + "@" + c.Left + "," + c.Top + "," + c.Width + "," + c.Height).OrderBy(t => t)) + " Beschriftungen " + fr.labelliste.Count;
						}));
					}
					catch (Exception ex)
					{
						// ein Bild, das die Laufzeit nicht baut, nennt sie beim Original wie bei der Kopie
						felder = nr + ": " + (ex.InnerException ?? ex).GetType().Name;
					}
					Console.WriteLine("BILD " + felder);
				}
			});
		}

		// Ohne Projekt sind die Menüs grau; Projekt -> Öffnen (frmProjektDialog) öffnet das Beispiel und
		// schaltet Menüs und Symbolleiste frei; die Texte zeigen ihre Umlaute.
		[Fact]
		public void Oeffnen_gibt_Menues_frei_Umlaute()
		{
			Getrennt(ordner =>
			{
				Assert.Equal("Öffnen ...", ImFenster(() => Eintrag("ProjectOpenToolStripMenuItem").Text));
				Assert.Equal("Bildgröße ändern", ImFenster(() => Eintrag("Project_ChangePicSizeToolStripMenuItem").Text));
				Assert.All(Freigaben(ProjektEinträge.Concat(Hauptmenüs).Concat(Knöpfe)), frei => Assert.False(frei));
				Assert.True(ImFenster(() => Eintrag("ProjectOpenToolStripMenuItem").Enabled));

				Klicken("ProjectOpenToolStripMenuItem");
				ProjektWählen(ordner, "Beispiel");
				WartenAufBild("Start[0001]");
				Assert.True(Warten(() => ImFenster(() => Haupt.currentPicture?.Nr == 1), 10), "Das Bild wird nicht aktiv");
				Assert.All(Freigaben(ProjektEinträge.Concat(Hauptmenüs).Concat(Knöpfe)), frei => Assert.True(frei));
				// ein Feld gewählt: die Knöpfe für Felder
				Assert.False(ImFenster(() => Eintrag("Feld_Löschen").Enabled));
				ImFenster(() => { Haupt.currentPicture.SetFeld(3, false); return true; });
				Assert.True(ImFenster(() => Eintrag("Feld_Löschen").Enabled));
				Assert.EndsWith("Beispiel", Titel());
			}, mitProjekt: false);
		}

		// Projekt -> Öffnen: ein leerer Ordner zeigt keine Zeilen (keine des vorigen Ordners); der Knopf des
		// Standardordners (Button4, der Ordner aus den Einstellungen), Doppelklick auf die erste Zeile: das
		// Projekt dieser Zeile öffnet.
		[Fact]
		public void Oeffnen_Standardordner_Doppelklick_oeffnet_erste_Zeile()
		{
			Getrennt(ordner =>
			{
				// der Dialog öffnet im Ordner des zuletzt geöffneten Projekts, mit seiner Zeile gewählt
				Type globalFile = typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile");
				globalFile.GetField("openProjectPath").SetValue(null, ordner);
				globalFile.GetField("DefaultProjectDirectory").SetValue(null, ordner + Path.DirectorySeparatorChar);
				Klicken("ProjectOpenToolStripMenuItem");
				Form dlg = Fenster<ValvoTra.frmProjektDialog>();
				DataGridView liste = Teil<DataGridView>(dlg, "dgvProjects");
				ImFenster(() => ((ValvoTra.frmProjektDialog)dlg).FilePath = Directory.CreateDirectory(Path.Combine(ordner, "leer")).FullName);
				Assert.Equal(0, ImFenster(() => liste.RowCount));
				Drücken(dlg, "Button4");
				ImFenster(() => typeof(DataGridView).GetMethod("OnCellMouseDoubleClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(liste, new object[] { new DataGridViewCellMouseEventArgs(0, 0, 5, 5, new MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)) }));
				Assert.True(Zu(dlg), "Projektdialog schließt nicht");
				Assert.True(Warten(() => Titel().EndsWith("Beispiel"), 60), "Beispiel öffnet nicht: " + Titel());
			}, mitProjekt: false);
		}

		// Projekt -> Löschen (frmProjektDialog, frmDeleteDialog) löscht das offene Projekt, auch nachdem
		// der Dialog seinen Ordner gezeigt hat; die Menüs sind danach wieder grau.
		[Fact]
		public void Loeschen_entfernt_Projekt_und_sperrt_Menues()
		{
			Getrennt(ordner => Löschen(ordner, false));
		}

		[Fact]
		public void Loeschen_nach_Ordner_zeigen_entfernt_Projekt_und_sperrt_Menues()
		{
			Getrennt(ordner => Löschen(ordner, true));
		}

		static void Löschen(string ordner, bool ordnerZeigen)
		{
			Klicken("ProjectDeleteToolStripMenuItem");
			ProjektWählen(ordner, "Beispiel", ordnerZeigen);
			Form frage = Fenster<ValvoTra.frmDeleteDialog>();
			Drücken(frage, "btnSave");
			Assert.True(Warten(() => !File.Exists(Path.Combine(ordner, "Beispiel.prj")) && !Directory.Exists(Path.Combine(ordner, "Beispiel")), 30), "Projekt wurde nicht gelöscht");
			Assert.True(Warten(() => ImFenster(() => !Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any()), 10));
			Assert.All(Freigaben(ProjektEinträge.Concat(Hauptmenüs).Concat(Knöpfe)), frei => Assert.False(frei));
		}

		// Projekt -> Speichern unter: die Kopie ist offen, die Laufzeit zeigt ihre Bilder wie die des
		// Originals; das Original steht in den zuletzt geöffneten Projekten und öffnet von dort.
		[Fact]
		public void SpeichernUnter_Kopie_zeigt_Laufzeit_wie_Original_zuletzt_geoeffnete()
		{
			Getrennt(ordner =>
			{
				Klicken("ProjectSaveAsToolStripMenuItem");
				Form dlg = Fenster<ValvoTra.frmProjektDialog>();
				ImFenster(() => Alle(dlg).OfType<TextBox>().First(t => t.Name == "txtName").Text = "Kopie");
				Drücken(dlg, "btnOK");
				Assert.True(Warten(() => Titel().EndsWith("Kopie"), 60), "Kopie ist nicht offen: " + Titel());
				string kopie = Directory.GetFiles(ordner, "Kopie.*").Single();
				// die Bilder 1 und 2 des Beispiels (die Felder der übrigen Bilder gehören zu den Feldtypen)
				Func<string, string> bilder12 = z => string.Join("\n", z.Split('\n').Where(l => l.StartsWith("BILD Start") || l.StartsWith("BILD 1:") || l.StartsWith("BILD 2:")));
				string original = bilder12(LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj")));
				Assert.Contains("BILD 2: ", original);
				Assert.Equal(original, bilder12(LaufzeitZeigt(kopie)));

				ToolStripItem zuletzt = ImFenster(() => Unter(((ToolStripMenuItem)Eintrag("ProjectGenerellToolStripMenuItem")).DropDownItems).First(e => e.Text.Length > 0 && char.IsDigit(e.Text[0]) && e.Text.Contains("Beispiel")));
				Klicken(zuletzt);
				Assert.True(Warten(() => Titel().EndsWith("Beispiel"), 60), "Original öffnet nicht aus der Liste: " + Titel());
			});
		}
		// Projekt -> Neu (frmProjectWizard) nach einem Start mit dem Projekt auf der Befehlszeile (ohne Eintrag in den
		// zuletzt geöffneten Projekten) und mit offenem Bild: Name, Ordner (getippt), Zielsystem, Feldstil, Kanal; der Editor
		// öffnet das neue Projekt aus dem gewählten Ordner, die Laufzeit baut sein Startbild; ein weiteres Neu, abgebrochen,
		// öffnet es wieder mit seinen offenen Bildern.
		[Fact]
		public void Neu_Assistent_legt_Projekt_an_das_die_Laufzeit_laedt()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => Haupt.Load_Existing_Picture(Path.Combine(ordner, "Beispiel.prj"), 1));
				WartenAufBild("Start[0001]");
				Klicken("ProjectNewToolStripMenuItem");
				Form assistent = Fenster<ValvoTra.frmProjectWizard>();
				ImFenster(() => Teil<TextBox>(assistent, "txtProjectName").Text = "Neu");
				Drücken(assistent, "btnNext");
				Tippen(Teil<TextBox>(assistent, "txtProjectDirectory"), Path.Combine(ordner, "Neu"));
				Drücken(assistent, "btnNext");
				ImFenster(() => Teil<ComboBox>(assistent, "cmbVTP").SelectedIndex = 1);
				Drücken(assistent, "btnNext");
				Drücken(assistent, "btnNext");
				Drücken(assistent, "btnCreateProject");
				Assert.True(Zu(assistent), "Assistent schließt nicht");
				Assert.True(Warten(() => Titel().EndsWith("Neu"), 60), "Neues Projekt ist nicht offen: " + Titel());
				Assert.True(Warten(() => ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any(b => b.Nr == 1)), 60), "Startbild öffnet nicht");
				Assert.StartsWith("BILD Start 1\nBILD 1: ", LaufzeitZeigt(Directory.GetFiles(ordner, "Neu.*").Single()));
				// noch einmal Neu, im Assistenten Abbrechen: das Projekt öffnet wieder mit dem Bild, das offen war
				Klicken("ProjectNewToolStripMenuItem");
				assistent = Fenster<ValvoTra.frmProjectWizard>();
				Drücken(assistent, "btnCancel");
				Assert.True(Zu(assistent), "Assistent schließt nicht");
				Assert.True(Warten(() => ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any(b => b.Nr == 1)), 60), "Das offene Bild öffnet nach Abbrechen nicht wieder");
			}, befehlszeile: true);
		}

		// Projekt -> Eigenschaften (frmProjektEigenschaften): ein anderes Startbild, Speichern; die
		// Laufzeit startet mit ihm.
		[Fact]
		public void Eigenschaften_Startbild_gespeichert_Laufzeit_startet_dort()
		{
			Getrennt(ordner =>
			{
				Klicken("ProjectPropertiesMenuToolStripMenuItem");
				Form eigenschaften = Fenster<ValvoTra.frmProjektEigenschaften>();
				ImFenster(() =>
				{
					ComboBox startbild = Teil<ComboBox>(eigenschaften, "cmbStartBild");
					return startbild.SelectedIndex = startbild.Items.Cast<object>().ToList().FindIndex(b => b.ToString().StartsWith("0002"));
				});
				Drücken(eigenschaften, "btnOK");
				Assert.True(Zu(eigenschaften), "Eigenschaften schließen nicht");
				Assert.EndsWith("*", Titel());
				Klicken("ProjectSaveToolStripMenuItem");
				Assert.True(Warten(() => !Titel().EndsWith("*"), 30), "Projekt wird nicht gespeichert");
				Assert.StartsWith("BILD Start 2\n", LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj")));
			});
		}

		// Projekt -> Eigenschaften, Seite Meldungen: ein anderer Absender der Mails, OK; der Nachrichtenserver der
		// Laufzeit (LORBEVEXHandling) liest ihn aus LORBEVEX.INI, und die übrigen Einstellungen des Beispiels bleiben.
		[Fact]
		public void Eigenschaften_Mailabsender_nutzt_der_Nachrichtenserver_der_Laufzeit()
		{
			Getrennt(ordner =>
			{
				Klicken("ProjectPropertiesMenuToolStripMenuItem");
				Form eigenschaften = Fenster<ValvoTra.frmProjektEigenschaften>();
				TextBox absender = Teil<TextBox>(eigenschaften, "txtSender");
				ImFenster(() => absender.Text = "leitstand@example.com");
				Drücken(eigenschaften, "btnOK");
				Assert.True(Zu(eigenschaften), "Eigenschaften schließen nicht");
				Type server = typeof(CALROZO.ModGlobal).Assembly.GetType("CALROZO.SELRETO.LORBEVEXHandling");
				CALROZO.ModGlobal.m_ProjectFolder = Path.Combine(ordner, "Beispiel") + Path.DirectorySeparatorChar;
				server.GetMethod("StartLORBEVEXServer").Invoke(null, null);
				object einstellungen = server.GetField("glbConfig", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).GetValue(null);
				Func<string, object> wert = n => einstellungen.GetType().GetField(n).GetValue(einstellungen);
				Assert.Equal(new object[] { "leitstand@example.com", "127.0.0.1", "20121" }, new[] { wert("AbsenderEmail"), wert("ServerIpAdresse"), wert("GSM_PORT") });
			});
		}

		// Projekt -> Prüfen (frmCheckProject) findet die doppelte Feldnummer auf Bild 1;
		// frmDoppelteFeldnummern gibt ihr eine freie Nummer, gespeichert sind die Nummern eindeutig.
		[Fact]
		public void Pruefen_findet_doppelte_Feldnummer_und_nummeriert_um()
		{
			Getrennt(ordner =>
			{
				string feldB = Path.Combine(ordner, "Beispiel", "FELDB001");
				byte[] felder = File.ReadAllBytes(feldB);
				File.WriteAllBytes(feldB, felder.Concat(felder.Take(316)).ToArray());
				ImFenster(() => { Haupt.openProjectFile(Path.Combine(ordner, "Beispiel.prj")); return true; });
				Klicken("ToolStripMenuItem2");
				Form prüfung = Fenster<ValvoTra.frmCheckProject>();
				string[] ergebnis = ImFenster(() => Teil<ListBox>(prüfung, "lstErgebnis").Items.Cast<object>().Select(e => e.ToString()).ToArray());
				Assert.Single(ergebnis);
				Assert.Contains("0001", ergebnis[0]);
				Drücken(prüfung, "btnRenumber");
				Form doppelt = Fenster<ValvoTra.frmDoppelteFeldnummern>();
				Assert.Equal(1, ImFenster(() => Teil<DataGridView>(doppelt, "dgvFields").RowCount));
				Drücken(doppelt, "btnOK");
				Assert.True(Zu(doppelt), "frmDoppelteFeldnummern schließt nicht");
				Assert.True(Warten(() => !ImFenster(() => Teil<Button>(prüfung, "btnRenumber").Enabled), 10), "Die Prüfung findet die Nummer noch");
				Drücken(prüfung, "btnClose");
				Klicken("ProjectSaveToolStripMenuItem");
				Assert.True(Warten(() => !Titel().EndsWith("*"), 30), "Projekt wird nicht gespeichert");
				byte[] neu = File.ReadAllBytes(feldB);
				var nummern = Enumerable.Range(0, neu.Length / 316).Select(i => BitConverter.ToInt16(neu, i * 316)).ToList();
				Assert.Equal(felder.Length / 316 + 1, nummern.Count);
				Assert.Equal(nummern.Count, nummern.Distinct().Count());
			});
		}

		// Projekt -> Testen (frmTest): startet out/CALROZO/CALROZO.exe auf dem offenen Projekt, offline.
		[Fact]
		public void Testen_startet_Laufzeit_auf_dem_Projekt_offline()
		{
			Getrennt(ordner =>
			{
				Klicken("ProjectTestToolStripMenuItem");
				Form test = Fenster<ValvoTra.frmTest>();
				ImFenster(() => Teil<RadioButton>(test, "rdbCALLAROOffline").Checked = true);
				Drücken(test, "btnStart");
				Assert.True(Zu(test), "frmTest schließt nicht");
				string laufzeit = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../out/CALROZO/CALROZO.exe"));
				KeyValuePair<int, string> gestartet = Gestartet(laufzeit);
				string befehl = gestartet.Value;
				Thread.Sleep(3000);
				bool läuft = !Process.GetProcessById(gestartet.Key).HasExited;
				Process.GetProcessById(gestartet.Key).Kill();
				Assert.True(läuft, "Laufzeit endet gleich: " + befehl);
				Assert.Contains("path=" + Path.Combine(ordner, "Beispiel"), befehl);
				Assert.Contains("Beispiel", befehl.Substring(befehl.IndexOf("path=")));
				Assert.EndsWith("Offline ", befehl);
			});
		}

		// Projekt -> Bildgröße ändern (frmPictureSize): eine Breite, die keine Zahl ist, lässt den Dialog offen und das
		// Projekt unverändert; dann alle Bilder auf 320x240, die Felder mit; gespeichert zeigt die Laufzeit die Felder an
		// den halben Stellen.
		static void BildgrößeHalb()
		{
			Klicken("Project_ChangePicSizeToolStripMenuItem");
			Form größe = Fenster<ValvoTra.frmPictureSize>();
			ImFenster(() => { Teil<RadioButton>(größe, "rdbFormatUser").Checked = true; return Teil<TextBox>(größe, "txtFormatWidth").Text = "abc"; });
			Drücken(größe, "btnCreatePicture");
			Assert.False(Warten(() => ImFenster(() => größe.IsDisposed || !größe.Visible), 3), "frmPictureSize schließt bei falscher Breite");
			Assert.False(Titel().EndsWith("*"), "Projekt gilt als geändert");
			ImFenster(() =>
			{
				Teil<RadioButton>(größe, "rdbFormatUser").Checked = true;
				Teil<TextBox>(größe, "txtFormatWidth").Text = "320";
				Teil<TextBox>(größe, "txtFormatHeight").Text = "240";
				return Teil<CheckBox>(größe, "chkConvertFields").Checked = true;
			});
			Drücken(größe, "btnCreatePicture");
			Assert.True(Zu(größe), "frmPictureSize schließt nicht");
		}

		static Size Bildgröße(string datei)
		{
			using (Image bild = Image.FromFile(datei)) return bild.Size;
		}

		[Fact]
		public void Bildgroesse_aendert_alle_Bilder_und_Felder()
		{
			Getrennt(ordner =>
			{
				BildgrößeHalb();
				Assert.True(Warten(() => ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().First(b => b.Nr == 1).MyPicture.Image.Size) == new Size(320, 240), 10), "Das offene Bild hat seine Größe noch");
				Klicken("ProjectSaveToolStripMenuItem");
				Assert.True(Warten(() => !Titel().EndsWith("*"), 30), "Projekt wird nicht gespeichert");
				Assert.Equal(new Size(320, 240), Bildgröße(Path.Combine(ordner, "Beispiel", "BILD_001.png")));
				Assert.Equal(new Size(320, 240), Bildgröße(Path.Combine(ordner, "Beispiel", "BILD_002.png")));
				string laufzeit = LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj"));
				Assert.Matches("BILD 1: .*CDezimal@170,53,60,15.*CMenü@10,200,100,20", laufzeit);
				Assert.Matches("BILD 2: CDezimal@170,53,60,15 CMenü@10,200,100,20", laufzeit);
			});
		}

		// Projekt -> Beenden mit Änderungen fragt (frmSaveDialog): Abbrechen lässt den Editor offen,
		// Ja speichert und beendet ihn.
		[Fact]
		public void Beenden_fragt_nach_Speichern()
		{
			Getrennt(ordner =>
			{
				BildgrößeHalb();
				Assert.True(Warten(() => Titel().EndsWith("*"), 10), "Keine Änderung");
				Klicken("ProjectExitToolStripMenuItem");
				Drücken(Fenster<ValvoTra.frmSaveDialog>(), "btnCancel");
				Thread.Sleep(1000);
				Assert.True(ImFenster(() => Haupt.Visible), "Abbrechen beendet den Editor");
				Klicken("ProjectExitToolStripMenuItem");
				Drücken(Fenster<ValvoTra.frmSaveDialog>(), "btnYes");
				Thread.Sleep(-1);
			}, danach: ordner => Assert.Equal(new Size(320, 240), Bildgröße(Path.Combine(ordner, "Beispiel", "BILD_001.png"))));
		}
		// Die zuletzt geöffneten Projekte (RecentProjectList.SaveAsXML, wie das Ende des Editors sie schreibt) liest der nächste
		// Start (loadFromXML) aus derselben Datei: das geöffnete Beispiel steht zuerst. Das Ende (frmMain_FormClosing) schreibt
		// das Fensterlayout nach dockWindows.xml, das der Start lädt. (Monos XmlReader liest einen Pfad mit '\' wie mit '/':
		// eine Datei namens \VSettings.xml ließe auch einen Start, der diesen Namen prüft, die Liste lesen.)
		[Fact]
		public void Ende_merkt_zuletzt_geoeffnete_Projekte_und_Fensterlayout()
		{
			Getrennt(ordner =>
			{
				string basis = AppDomain.CurrentDomain.BaseDirectory;
				File.Delete(Path.Combine(basis, "\\VSettings.xml"));
				File.Delete(Path.Combine(basis, "dockWindows.xml"));
				var liste = new ValvoTra.RecentProjectList();
				ImFenster(() =>
				{
					((ValvoTra.RecentProjectList)typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile").GetField("recentProjects").GetValue(null)).SaveAsXML();
					liste.loadFromXML();
					typeof(ValvoTra.frmMain).GetMethod("frmMain_FormClosing", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(Haupt, new object[] { Haupt, new FormClosingEventArgs(CloseReason.UserClosing, false) });
					return true;
				});
				Assert.Equal(Path.Combine(ordner, "Beispiel.prj"), liste[0]?.fileName);
				Assert.Contains("ValvoTra.frmProperties", File.ReadAllText(Path.Combine(basis, "dockWindows.xml")));
			}, danach: ordner => { });
		}
		// Projekt -> Exportieren (zip.exe) und Importieren (unzip.exe) in einen anderen Ordner: das
		// eingelesene Projekt ist offen, die Laufzeit zeigt es wie das Original; nach dem Export öffnet
		// Projektordner öffnen den Ordner.
		[Fact]
		public void Export_und_Import_ueber_zip()
		{
			Getrennt(ordner =>
			{
				string zip = Path.Combine(ordner, "Beispiel.zip");
				Klicken("ProjectExportToolStripMenuItem");
				ProjektWählen(ordner, "Beispiel");
				DateiWählen(zip);
				Assert.True(Warten(() => File.Exists(zip) && ImFenster(() => Haupt.Enabled), 60), "Archiv entsteht nicht");
				// Projektordner öffnen findet explorer.exe nach dem Export wie zuvor
				Klicken("Project_PathopenToolStripMenuItem");
				Process.GetProcessById(Gestartet("explorer.exe").Key).Kill();

				string ziel = Path.Combine(ordner, "Import");
				Directory.CreateDirectory(ziel);
				Klicken("ProjectImportToolStripMenuItem");
				DateiWählen(zip);
				Form dlg = Fenster<ValvoTra.frmProjektDialog>();
				ImFenster(() => ((ValvoTra.frmProjektDialog)dlg).FilePath = ziel);
				Drücken(dlg, "btnOK");
				Form fortschritt = Fenster<ValvoTra.frmProgress>(f => Alle(f).Any(c => c.Name == "btnClose" && c.Visible));
				Drücken(fortschritt, "btnOK");
				Assert.True(Warten(() => ImFenster(() => Haupt.Enabled && Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any()) && File.Exists(Path.Combine(ziel, "Beispiel", "FELDB001")), 60), "Import öffnet nicht");
				Assert.Equal(LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj")), LaufzeitZeigt(Path.Combine(ziel, "Beispiel.Prj")));
			});
		}

		// Projekt -> Projektordner öffnen zeigt den Ordner im Dateimanager (explorer.exe).
		[Fact]
		public void Projektordner_oeffnen()
		{
			Getrennt(ordner =>
			{
				Klicken("Project_PathopenToolStripMenuItem");
				KeyValuePair<int, string> explorer = Gestartet("explorer.exe");
				Process.GetProcessById(explorer.Key).Kill();
				string befehl = explorer.Value;
				Assert.Contains(Path.Combine(ordner, "Beispiel"), befehl);
			});
		}
		// Projekt -> Drucken (frmPrint) auf den Dateidrucker PDF (CUPS mit cups-pdf, schreibt ~/PDF):
		// Drucken zeigt die Vorschau, ihr Druckknopf druckt die Seiten in eine PDF-Datei.
		[Fact]
		public void Drucken_auf_den_PDF_Drucker()
		{
			Getrennt(ordner =>
			{
				string pdf = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF");
				string[] vorher = Directory.Exists(pdf) ? Directory.GetFiles(pdf) : new string[0];
				Klicken("ProjectPrintToolStripMenuItem");
				Form druck = Fenster<ValvoTra.frmPrint>();
				Drücken(druck, "btnPrint");
				Form vorschau = Fenster<PrintPreviewDialog>();
				ImFenster(() =>
				{
					ToolBar leiste = Alle(vorschau).OfType<ToolBar>().First();
					ToolBarButton drucken = leiste.Buttons.Cast<ToolBarButton>().First(k => k.ToolTipText.Contains("Print"));
					typeof(ToolBar).GetMethod("OnButtonClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(leiste, new object[] { new ToolBarButtonClickEventArgs(drucken) });
					return true;
				});
				string neu = null;
				Assert.True(Warten(() => (neu = (Directory.Exists(pdf) ? Directory.GetFiles(pdf) : new string[0]).Except(vorher).FirstOrDefault()) != null && new FileInfo(neu).Length > 1000, 60), "Keine PDF-Datei");
			});
		}
	}
}
