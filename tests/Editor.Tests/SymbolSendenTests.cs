using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	public class SymbolSendenTests
	{
		const BindingFlags Alle_ = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;

		static object Wert(object o, string name)
		{
			for (Type t = o as Type ?? o.GetType(); t != null; t = t.BaseType)
			{
				PropertyInfo p = t.GetProperty(name, Alle_ | BindingFlags.DeclaredOnly);
				if (p != null) return p.GetValue(o is Type ? null : o);
				FieldInfo f = t.GetField(name, Alle_ | BindingFlags.DeclaredOnly);
				if (f != null) return f.GetValue(o is Type ? null : o);
			}
			throw new MissingMemberException(name);
		}

		static T Wert<T>(object o, string name) => (T)Wert(o, name);

		static object Rufe(object o, string name, params object[] args)
		{
			Type t = o as Type ?? o.GetType();
			MethodInfo m = t.GetMethods(Alle_).First(x => x.Name == name && x.GetParameters().Length == args.Length);
			return m.Invoke(o is Type ? null : o, args);
		}

		// Startet aktion (sie öffnet ein modales Fenster F) im Fenster und gibt F zurück.
		static F Dialog<F>(Action aktion) where F : Form
		{
			F d = null;
			ImFenster(() => { Application.OpenForms[0].BeginInvoke(aktion); return true; });
			Assert.True(Warten(() => (d = ImFenster(() => Application.OpenForms.OfType<F>().LastOrDefault())) != null && ImFenster(() => d.Visible), 20), typeof(F).Name + " öffnet nicht");
			Thread.Sleep(300);
			return d;
		}

		static void Bildschirm(string name)
		{
			using (Process p = Process.Start("import", "-window root /tmp/" + name + ".png")) p.WaitForExit();
		}

		static MouseEventArgs Maus(int x, int y) => new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);

		static void Raise(Form f)
		{
			string id = ImFenster(() => f.Handle.ToString());
			using (Process p = Process.Start("xdotool", "windowraise " + id)) p.WaitForExit();
			Thread.Sleep(1500);
		}

		// Symbolverwaltung (Feld -> Symbol-Manager): in der Projektgruppe 14 wird Symbol 06 neu angelegt
		// (Kontextmenü "Neu", Größe 32 x 32) und im Symbol-Editor mit einem gefüllten Rechteck bemalt.
		[Fact]
		public void Symbol_im_Symboleditor_gemalt()
		{
			Getrennt(ordner =>
			{
				var sm = Dialog<ValvoTra.frmSymbolManager>(() => Rufe(Haupt, "SymbolManager_Aufruf_ToolStripMenuItem_Click", null, EventArgs.Empty));
				var gruppen = ImFenster(() => Wert<DataGridView>(sm, "dgvProjectGroups"));
				var symbole = ImFenster(() => Wert<DataGridView>(sm, "dgvProjectSymbols"));
				ImFenster(() => { gruppen.CurrentCell = gruppen[0, 14]; symbole.CurrentCell = symbole[6, 0]; return true; });
				var menü = ImFenster(() => Wert<ContextMenuStrip>(sm, "conMenu"));
				// wie der Rechtsklick ins Raster (Control.WmContextMenu)
				ImFenster(() => { Rufe(menü, "SetSourceControl", symbole); menü.Show(symbole, 10, 10); return true; });
				var neu = ImFenster(() => Wert<ToolStripMenuItem>(sm, "conEdit"));
				var größe = Dialog<ValvoTra.frmSymbolSize>(() => neu.PerformClick());
				ImFenster(() => { Wert<Button>(größe, "btnOK").PerformClick(); return true; });
				var se = Dialog<ValvoTra.frmSymbolEditor>(() => { });
				Raise(se);
				Bildschirm("se1");
				ImFenster(() =>
				{
					Rufe(se, "tlbRectangle_Click", null, EventArgs.Empty);
					Wert<RadioButton>(se, "rdbFilling").Checked = true;
					Wert<Label>(se, "lblPrimaryColor").BackColor = Color.FromArgb(200, 30, 140);
					var pnl = Wert<Panel>(se, "pnlSymbol");
					Rufe(se, "pnlSymbol_MouseDown", pnl, Maus(4, 4));
					Rufe(se, "pnlSymbol_MouseMove", pnl, Maus(20, 20));
					Rufe(se, "pnlSymbol_MouseUp", pnl, Maus(28, 28));
					return true;
				});
				Thread.Sleep(1000);
				Bildschirm("se2");
				ImFenster(() => { Rufe(se, "tlbSave_Click", null, EventArgs.Empty); se.Close(); return true; });
				Assert.True(Warten(() => ImFenster(() => !se.Visible), 10));
				string datei = Path.Combine(ordner, "Beispiel", "VISSYMBO", "14", "06.png");
				Assert.True(File.Exists(datei), datei);
				using (Bitmap b = new Bitmap(datei))
				{
					Assert.Equal(Color.FromArgb(200, 30, 140).ToArgb(), b.GetPixel(16, 16).ToArgb());
					Assert.Equal(0, b.GetPixel(1, 1).A);
				}
				Raise(sm);
				Bildschirm("sm5");
				ImFenster(() => { sm.Close(); return true; });
			});
		}
	}
}
