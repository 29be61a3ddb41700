using System;
using System.Collections.Generic;
using System.Diagnostics;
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

		static void Drücken(Form f, string knopf)
		{
			Button b = Teil<Button>(f, knopf);
			ImFenster(() => f.BeginInvoke(new Action(b.PerformClick)));
		}

		static bool Zu(Form f)
		{
			return Warten(() => ImFenster(() => f.IsDisposed || !f.Visible), 60);
		}

		// Der Projektdialog (frmProjektDialog) im Ordner, mit dem Projekt name gewählt; OK.
		static void ProjektWählen(string ordner, string name)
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
			Drücken(dlg, "btnOK");
			Assert.True(Zu(dlg), "Projektdialog schließt nicht");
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
		static string LaufzeitZeigt(string prj)
		{
			string ordner = Path.Combine(Path.GetDirectoryName(prj), Path.GetFileNameWithoutExtension(prj));
			ProcessStartInfo psi = new ProcessStartInfo("mono", "--debug \"" + new Uri(typeof(Editor).Assembly.CodeBase).LocalPath + "\" \\path=\"" + ordner + "\" \"" + Path.GetFileNameWithoutExtension(prj) + "\"\\Offline")
			{
				UseShellExecute = false,
				RedirectStandardOutput = true,
				RedirectStandardError = true,
				WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
			};
			psi.EnvironmentVariables["EDITOR_TEST"] = typeof(ProjektMenueTests).FullName + "." + nameof(Laufzeit);
			using (Process p = Process.Start(psi))
			{
				var fehler = p.StandardError.ReadToEndAsync();
				var ausgabe = p.StandardOutput.ReadToEndAsync();
				if (!p.WaitForExit(120000))
				{
					p.Kill();
					Assert.True(false, "Laufzeit endet nicht: " + ausgabe.Result + fehler.Result);
				}
				Assert.True(p.ExitCode == 0, ausgabe.Result + fehler.Result);
				return string.Join("\n", ausgabe.Result.Split('\n').Where(z => z.StartsWith("BILD ")));
			}
		}

		// Im Prozess des Laufzeitsystems (LaufzeitZeigt): Main2 mit der Befehlszeile dieses Prozesses.
		public void Laufzeit()
		{
			Thread lauf = new Thread(CALROZO.ModGlobal.Main2) { IsBackground = true };
			lauf.SetApartmentState(ApartmentState.STA);
			lauf.Start();
			Assert.True(Warten(() => CALROZO.ModGlobal.fr != null && CALROZO.ModGlobal.fr.IsHandleCreated && CALROZO.ModGlobal.fr.BildIndex == CALROZO.ModGlobal.Projekt.Startbild, 60), "Startbild wurde nicht gebaut");
			CALROZO.frmRuntime fr = CALROZO.ModGlobal.fr;
			Console.WriteLine("BILD Start " + fr.BildIndex);
			foreach (string feldB in Directory.GetFiles(CALROZO.ModGlobal.m_ProjectFolder, "FELDB*").OrderBy(d => d))
			{
				int nr = int.Parse(Path.GetFileName(feldB).Substring(5));
				string felder = (string)fr.Invoke(new Func<string>(() =>
				{
					fr.BildErstellen(nr);
					return fr.BildIndex + ": " + string.Join(" ", fr.Controls.Cast<Control>().Select(c => c.GetType().Name + "@" + c.Left + "," + c.Top + "," + c.Width + "," + c.Height).OrderBy(t => t)) + " Beschriftungen " + fr.labelliste.Count;
				}));
				Console.WriteLine("BILD " + felder);
			}
			Console.Out.Flush();
			Environment.Exit(0);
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
				Assert.All(Freigaben(ProjektEinträge.Concat(Hauptmenüs).Concat(Knöpfe)), frei => Assert.True(frei));
				Assert.EndsWith("Beispiel", Titel());
			}, mitProjekt: false);
		}

		// Projekt -> Löschen (frmProjektDialog, frmDeleteDialog) löscht das offene Projekt; die Menüs
		// sind danach wieder grau.
		[Fact]
		public void Loeschen_entfernt_Projekt_und_sperrt_Menues()
		{
			Getrennt(ordner =>
			{
				Klicken("ProjectDeleteToolStripMenuItem");
				ProjektWählen(ordner, "Beispiel");
				Form frage = Fenster<ValvoTra.frmDeleteDialog>();
				Drücken(frage, "btnSave");
				Assert.True(Warten(() => !File.Exists(Path.Combine(ordner, "Beispiel.prj")) && !Directory.Exists(Path.Combine(ordner, "Beispiel")), 30), "Projekt wurde nicht gelöscht");
				Assert.True(Warten(() => ImFenster(() => !Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any()), 10));
				Assert.All(Freigaben(ProjektEinträge.Concat(Hauptmenüs).Concat(Knöpfe)), frei => Assert.False(frei));
			});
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
				string original = LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj"));
				Assert.Contains("BILD 2: ", original);
				Assert.Equal(original, LaufzeitZeigt(kopie));

				ToolStripItem zuletzt = ImFenster(() => Unter(((ToolStripMenuItem)Eintrag("ProjectGenerellToolStripMenuItem")).DropDownItems).First(e => e.Text.Length > 0 && char.IsDigit(e.Text[0]) && e.Text.Contains("Beispiel")));
				Klicken(zuletzt);
				Assert.True(Warten(() => Titel().EndsWith("Beispiel"), 60), "Original öffnet nicht aus der Liste: " + Titel());
			});
		}
	}
}
