using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ValvoTra;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	// Menü Texte und Kommunikation: was die Dialoge des Editors ins Projekt schreiben, lesen die
	// Lader der Laufzeit (ModGlobal) im selben Prozess wieder.
	public class TexteKommunikationTests
	{
		// Ruft den Ereignishandler name von ziel auf, wie es ein Klick tut.
		static void Klick(object ziel, string name)
		{
			ziel.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(ziel, new object[] { ziel, EventArgs.Empty });
		}

		// Öffnet mit dem Handler des Hauptfensters einen (modalen) Dialog und gibt ihn zurück, sobald er sichtbar ist.
		static T Dialog<T>(string handler) where T : Form
		{
			ImFenster(() => { Haupt.BeginInvoke(new Action(() => Klick(Haupt, handler))); return true; });
			T f = null;
			Assert.True(Warten(() => (f = ImFenster(() => Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible))) != null, 30), typeof(T).Name + " öffnet nicht");
			return f;
		}

		// Projekt -> Speichern.
		static void Speichern()
		{
			ImFenster(() => { Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });
		}

		// Der Projektordner, wie ihn die Laufzeit kennt (mit Trennzeichen am Ende).
		static string Laufzeitordner(string ordner)
		{
			CALROZO.ModGlobal.m_ProjectFolder = Path.Combine(ordner, "Beispiel") + Path.DirectorySeparatorChar;
			return CALROZO.ModGlobal.m_ProjectFolder;
		}

		// Texte -> Feldtexte: ein geänderter Text steht nach dem Speichern in Feldtexte.txt, wie ihn
		// die Laufzeit liest (LoadFieldtext, GetFieldtext).
		[Fact]
		public void Feldtext_bearbeitet_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				frmFeldTexte f = Dialog<frmFeldTexte>("TextFieldToolStripMenuItem_Click");
				ImFenster(() => { f.dgvFeldTexte[0, 0].Value = "Geändert im Editor"; ((Button)f.AcceptButton).PerformClick(); return true; });
				Speichern();
				CALROZO.ModGlobal.LoadFieldtext(Laufzeitordner(ordner) + "Feldtexte.txt");
				Assert.Equal("Geändert im Editor", CALROZO.ModGlobal.GetFieldtext(1, 1));
				Assert.Equal("Wert (Eingabe, Eingang INT_to_Bits)", CALROZO.ModGlobal.GetFieldtext(2, 1));
			});
		}
	}
}
