using System;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;

namespace Editor.Tests
{
	public class StartTests
	{
		// Der Start wie im Programm (ohne Befehlszeile): das Startfenster ruft GlobalFile.Main, das
		// Hauptfenster zeigt in MDI_Load die übersetzten Menüs und die angedockten Fenster.
		[Fact]
		public void Start_zeigt_Hauptfenster_mit_Menues_und_Andockfenstern()
		{
			string ausgabe = Editor(null);
			Assert.True(ausgabe.Contains("MENU &Projekt") || ausgabe.Contains("MENU Projekt"), ausgabe);
			Assert.Contains("DOCK frmProperties DockRight", ausgabe);
			Assert.Contains("DOCK frmPictureListe DockLeft", ausgabe);
			Assert.Contains("DOCK frm_ProjectTreeview DockLeft", ausgabe);
		}

		// Projekt öffnen (wie nach Projekt -> Öffnen): das Beispielprojekt der Laufzeit zeigt sein
		// Startbild mit den Feldern aus FELDB001.
		[Fact]
		public void Projekt_oeffnen_zeigt_Startbild_mit_Feldern()
		{
			string prj = System.IO.Path.GetFullPath(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(new Uri(typeof(StartTests).Assembly.CodeBase).LocalPath), "../../../../087_CALROZO/Projekt/Beispiel.prj"));
			string ausgabe = Editor(prj);
			Assert.Contains("BILD Start[0001]", ausgabe);
			Assert.Matches(@"FELDER [1-9]", ausgabe);
		}

		// Führt den Editor in einem eigenen Prozess aus (ohne die Befehlszeile des Testprogramms).
		private static string Editor(string projekt)
		{
			string exe = new Uri(typeof(StartTests).Assembly.CodeBase).LocalPath;
			ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + exe + "\"")
			{
				UseShellExecute = false,
				RedirectStandardOutput = true,
				WorkingDirectory = System.IO.Path.GetDirectoryName(exe)
			};
			if (projekt != null) psi.EnvironmentVariables["EDITOR_TEST_PROJEKT"] = projekt;
			using (Process p = Process.Start(psi))
			{
				string ausgabe = p.StandardOutput.ReadToEnd();
				Assert.True(p.WaitForExit(120000), "Editor did not end");
				return ausgabe;
			}
		}

		private static System.Collections.Generic.IEnumerable<Control> Alle(Control c)
		{
			foreach (Control k in c.Controls)
			{
				yield return k;
				foreach (Control u in Alle(k)) yield return u;
			}
		}

		// Startet den Editor, meldet nach dem Laden Menü und Andockfenster und beendet den Prozess.
		[STAThread]
		public static void Main()
		{
			Timer prüfen = new Timer { Interval = 500 };
			int runden = 0;
			prüfen.Tick += (s, e) =>
			{
				ValvoTra.frmMain main = Application.OpenForms.OfType<ValvoTra.frmMain>().FirstOrDefault();
				if ((main == null || !main.dockPanel.Contents.OfType<ValvoTra.frmProperties>().Any()) && ++runden < 120)
					return;
				string projekt = Environment.GetEnvironmentVariable("EDITOR_TEST_PROJEKT");
				if (main != null && projekt != null && runden >= 0)
				{
					runden = -10;
					main.openProjectFile(projekt);
					return;
				}
				if (runden < -1) { runden++; return; }
				prüfen.Stop();
				if (main != null)
				{
					foreach (ValvoTra.FrmBild b in main.dockPanel.Documents.OfType<ValvoTra.FrmBild>())
						Console.WriteLine("BILD " + b.TabText + "\nFELDER " + b.MyPicture.Controls.OfType<ValvoTra.Feld>().Count());
					Console.WriteLine("MENU " + Alle(main).OfType<MenuStrip>().First().Items[0].Text);
					foreach (DockContent c in main.dockPanel.Contents.OfType<DockContent>())
						Console.WriteLine("DOCK " + c.GetType().Name + " " + c.DockState);
					Console.Out.Flush();
				}
				Environment.Exit(0);
			};
			prüfen.Start();
			Application.Run(new ValvoTra.frmSplash());
		}
	}
}
