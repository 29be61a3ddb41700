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
	}
}
