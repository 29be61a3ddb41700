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

		// Feld oder Eigenschaft name des Objekts ziel.
		static T Feld<T>(object ziel, string name)
		{
			const BindingFlags alle = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
			FieldInfo f = ziel.GetType().GetField(name, alle);
			return (T)(f != null ? f.GetValue(ziel) : ziel.GetType().GetProperty(name, alle).GetValue(ziel));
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
				Global.BenutzerVerwaltung.Akt_Benutzer = new CBenutzer("", "", -1);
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
				if (Environment.GetEnvironmentVariable("EDITOR_SCHAUEN") != null) System.Threading.Thread.Sleep(20000);
				string name = ImFenster(() => se.ScriptClient.Filename);
				ImFenster(() => { Klick(se, "BeendenToolStripMenuItem_Click"); return true; });
				// die Zeile steht im Hinweis der Statuszeile und ist im Skript markiert
				Assert.Matches(" 2: .*Unbekannt", status[0]);
				Assert.Equal("wert = Unbekannt(wert)", status[1]);
				Assert.False(File.Exists(Path.Combine(ordner, "Beispiel", "DotNet", name + ".SCC")));
			});
		}
	}
}
