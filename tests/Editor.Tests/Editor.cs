using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Editor.Tests
{
	// Jeder Editortest läuft in einem eigenen Prozess dieses Programms (der Editor hält seinen Zustand
	// in GlobalFile und sieht sonst die Befehlszeile des Testprogramms). Getrennt startet im
	// Testprozess das Programm auf einer Kopie des Beispielprojekts der Laufzeit; dort startet Main den
	// Editor wie frmSplash, öffnet das Projekt wie Projekt -> Öffnen und führt den Testkörper auf einem
	// eigenen Thread aus; Steuerelemente erreicht er über ImFenster.
	public static class Editor
	{
		static readonly string Basis = AppDomain.CurrentDomain.BaseDirectory;

		const string Bestanden = "EDITORTEST BESTANDEN";

		public static ValvoTra.frmMain Haupt => Application.OpenForms.OfType<ValvoTra.frmMain>().FirstOrDefault();

		// Test(ordner): ordner hält Beispiel.prj und Beispiel/; mitProjekt = false startet ohne Projekt, befehlszeile = true
		// mit Beispiel.prj auf der Befehlszeile (wie ein Aufrufer von außen den Editor startet).
		// Mit danach beendet der Test den Editor selbst (frmMain_FormClosed beendet den Prozess):
		// danach(ordner) prüft im Testprozess, und die Einstellungen, die der Editor beim Beenden
		// neben sich schreibt, werden wiederhergestellt.
		public static void Getrennt(Action<string> test, bool mitProjekt = true, int sekunden = 240, Action<string> danach = null, bool befehlszeile = false)
		{
			string ordner = Environment.GetEnvironmentVariable("EDITOR_ORDNER");
			if (Environment.GetEnvironmentVariable("EDITOR_TEST") != null)
			{
				Thread lauf = new Thread(() =>
				{
					try
					{
						Assert.True(Warten(() => ImFenster(() => Haupt != null && Haupt.dockPanel.Contents.OfType<ValvoTra.frmProperties>().Any()), 60), "Editor startet nicht");
						if (mitProjekt && !befehlszeile)
						{
							ImFenster(() => { Haupt.openProjectFile(Path.Combine(ordner, "Beispiel.prj")); return true; });
							Assert.True(Warten(() => ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().Any()), 60), "Projekt öffnet nicht");
						}
						test(ordner);
						Console.WriteLine(Bestanden);
						Console.Out.Flush();
						Environment.Exit(0);
					}
					catch (Exception ex)
					{
						Console.WriteLine(ex);
						Console.Out.Flush();
						Environment.Exit(1);
					}
				}) { IsBackground = true };
				lauf.Start();
				// Ohne die Projektliste eines früheren Tests (dessen Ordner es nicht mehr gibt) öffnet der Editor kein altes Projekt.
				File.Delete(Path.Combine(Basis, "VSettings.xml"));
				// Monos Dateidialoge öffnen im Desktopordner und melden einen Fehler, wenn er fehlt.
				Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory));
				Application.Run(new ValvoTra.frmSplash());
				return;
			}

			MethodBase aufrufer = new StackFrame(1).GetMethod();
			// Ein zweiter Lauf auf einer neuen Kopie nur, wenn Mono im ersten in seinem nativen Code abstürzte (libgdiplus), bevor der Testkörper durchlief.
			for (int lauf = 1; ; lauf++)
			{
				ordner = Path.Combine(Path.GetTempPath(), "editor_" + Guid.NewGuid().ToString("N"));
				string projekt = Path.GetFullPath(Path.Combine(Basis, "../../../../087_CALROZO/Projekt"));
				foreach (string datei in Directory.GetFiles(projekt, "*", SearchOption.AllDirectories))
				{
					string ziel = Path.Combine(ordner, datei.Substring(projekt.Length + 1));
					Directory.CreateDirectory(Path.GetDirectoryName(ziel));
					File.Copy(datei, ziel);
				}
				ProcessStartInfo psi = new ProcessStartInfo("mono", "--debug \"" + new Uri(typeof(Editor).Assembly.CodeBase).LocalPath + "\"" + (befehlszeile ? " \"" + Path.Combine(ordner, "Beispiel.prj") + "\"" : ""))
				{
					UseShellExecute = false,
					RedirectStandardOutput = true,
					RedirectStandardError = true,
					WorkingDirectory = Basis
				};
				psi.EnvironmentVariables["EDITOR_TEST"] = aufrufer.DeclaringType.FullName + "." + aufrufer.Name;
				psi.EnvironmentVariables["EDITOR_ORDNER"] = ordner;
				string[] einstellungen = { "VSettings.xml", "dockWindows.xml", "FontReplace" };
				byte[][] vorher = einstellungen.Select(n => File.Exists(Path.Combine(Basis, n)) ? File.ReadAllBytes(Path.Combine(Basis, n)) : null).ToArray();
				try
				{
					using (Process p = Process.Start(psi))
					{
						var fehler = p.StandardError.ReadToEndAsync();
						var ausgabe = p.StandardOutput.ReadToEndAsync();
						bool beendet = p.WaitForExit(sekunden * 1000);
						if (!beendet) p.Kill();
						// vor dem Lesen der Ausgabe, deren Rohr ein neu gestarteter Editor offen hielte
						Neugestartete(ordner);
						if (lauf == 1 && !ausgabe.Result.Contains(Bestanden) && (ausgabe.Result + fehler.Result).Contains("Native Crash Reporting")) continue;
						Assert.True(beendet, "Editortest endet nicht: " + ausgabe.Result + fehler.Result);
						// 1: der Testkörper ist gescheitert. Nach dem Testkörper stürzen unter Mono bisweilen Finalizer
						// der Formulare (Graphics, ToolStripTextBox) beim Ende des Prozesses ab; der Test gilt, wenn sein Körper durchlief.
						if (danach == null || p.ExitCode == 1) Assert.True(p.ExitCode == 0 || ausgabe.Result.Contains(Bestanden), ausgabe.Result + fehler.Result);
						danach?.Invoke(ordner);
						return;
					}
				}
				finally
				{
					for (int i = 0; danach != null && i < einstellungen.Length; i++)
						if (vorher[i] != null) File.WriteAllBytes(Path.Combine(Basis, einstellungen[i]), vorher[i]);
						else File.Delete(Path.Combine(Basis, einstellungen[i]));
					Neugestartete(ordner);
					try { Directory.Delete(ordner, true); } catch { }
				}
			}
		}

		// Ein Editor, den der Test neu starten ließ (frmMain_FormClosed bei GlobalRestartFlag), erbt dessen Umgebung: er endet mit ihm.
		static void Neugestartete(string ordner)
		{
			foreach (string pid in Directory.GetDirectories("/proc").Select(Path.GetFileName).Where(n => n.All(char.IsDigit)))
				try
				{
					if (File.ReadAllText("/proc/" + pid + "/environ").Split('\0').Contains("EDITOR_ORDNER=" + ordner))
						Process.GetProcessById(int.Parse(pid)).Kill();
				}
				catch { }
		}

		// Im Kindprozess: führt den Test aus, dessen Namen EDITOR_TEST trägt.
		[STAThread]
		public static void Main()
		{
			string name = Environment.GetEnvironmentVariable("EDITOR_TEST");
			Type klasse = typeof(Editor).Assembly.GetType(name.Substring(0, name.LastIndexOf('.')));
			try
			{
				klasse.GetMethod(name.Substring(name.LastIndexOf('.') + 1)).Invoke(Activator.CreateInstance(klasse), null);
			}
			catch (TargetInvocationException ex)
			{
				Console.WriteLine(ex.InnerException);
				Environment.Exit(1);
			}
		}

		// Startet dieses Programm als Laufzeitsystem auf dem Projekt prj, mit der Befehlszeile, die Projekt -> Testen
		// baut (offline), und führt dort die Methode prüfung der Klasse aus (sie beginnt mit Laufzeit); gibt ihre Ausgabe zurück.
		public static string Laufzeitsystem(string prj, Type klasse, string prüfung)
		{
			string ordner = Path.Combine(Path.GetDirectoryName(prj), Path.GetFileNameWithoutExtension(prj));
			ProcessStartInfo psi = new ProcessStartInfo("mono", "--debug \"" + new Uri(typeof(Editor).Assembly.CodeBase).LocalPath + "\" \\path=\"" + ordner + "\" \"" + Path.GetFileNameWithoutExtension(prj) + "\"\\Offline")
			{
				UseShellExecute = false,
				RedirectStandardOutput = true,
				RedirectStandardError = true,
				WorkingDirectory = Basis
			};
			psi.EnvironmentVariables["EDITOR_TEST"] = klasse.FullName + "." + prüfung;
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
				return ausgabe.Result;
			}
		}

		// Im Prozess des Laufzeitsystems: Main2 mit der Befehlszeile dieses Prozesses; prüfung, sobald das Startbild steht.
		public static void Laufzeit(Action prüfung)
		{
			Thread lauf = new Thread(CALROZO.ModGlobal.Main2) { IsBackground = true };
			lauf.SetApartmentState(ApartmentState.STA);
			lauf.Start();
			Assert.True(Warten(() => CALROZO.ModGlobal.fr != null && CALROZO.ModGlobal.fr.IsHandleCreated && CALROZO.ModGlobal.fr.BildIndex == CALROZO.ModGlobal.Projekt.Startbild, 60), "Startbild wurde nicht gebaut");
			prüfung();
			Console.Out.Flush();
			Environment.Exit(0);
		}

		public static bool Warten(Func<bool> bedingung, int sekunden)
		{
			DateTime ende = DateTime.Now.AddSeconds(sekunden);
			while (DateTime.Now < ende)
			{
				if (bedingung()) return true;
				Thread.Sleep(100);
			}
			return bedingung();
		}

		// Führt f auf dem Thread des Editorfensters aus.
		public static T ImFenster<T>(Func<T> f)
		{
			Form haupt = Application.OpenForms.Cast<Form>().FirstOrDefault();
			while (haupt == null || !haupt.IsHandleCreated)
			{
				Thread.Sleep(100);
				haupt = Application.OpenForms.Cast<Form>().FirstOrDefault();
			}
			return (T)haupt.Invoke(f);
		}

		public static System.Collections.Generic.IEnumerable<Control> Alle(Control c)
		{
			foreach (Control k in c.Controls)
			{
				yield return k;
				foreach (Control u in Alle(k)) yield return u;
			}
		}
	}
}
