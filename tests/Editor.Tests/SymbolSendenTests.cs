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
	// Symbole, Malwerkzeug, An Gerät senden, Vom Gerät holen, Projekt vergleichen und das Änderungsprotokoll: die
	// Handler der Formulare (über Reflection, sie sind privat); was der Editor speichert, prüft das Laufzeitsystem
	// in einem eigenen Prozess.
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

		static readonly Type GlobalFile = typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile");

		// Speichert das Projekt wie der Editor (GlobalFile.SaveProject).
		static void Speichern() => ImFenster(() => Rufe(GlobalFile, "SaveProject", Wert(GlobalFile, "glbProject")));

		static MouseEventArgs Maus(int x, int y) => new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);

		// Symbolverwaltung (Feld -> Symbol-Manager): in der Projektgruppe 14 wird Symbol 06 neu angelegt (Kontextmenü
		// "Neu", Größe 32 x 32), im Symbol-Editor mit einem gefüllten Rechteck in der gewählten Farbe bemalt und in der Vorschau gezeigt; eine
		// neue Symbolanimation auf dem Startbild wählt es in ihrer Darstellung, und das Laufzeitsystem zeigt es.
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
				ImFenster(() =>
				{
					Rufe(se, "tlbRectangle_Click", null, EventArgs.Empty);
					Wert<RadioButton>(se, "rdbFilling").Checked = true;
					// die Farbe: ein Klick ins Palettenfeld (255, 0, 128), dann R und G in ihren Feldern
					Rufe(Wert<Label>(se, "lblColor27"), "OnMouseClick", Maus(5, 5));
					Wert<NumericUpDown>(se, "nudR").Value = 200;
					Wert<NumericUpDown>(se, "nudG").Value = 30;
					var pnl = Wert<Panel>(se, "pnlSymbol");
					Rufe(se, "pnlSymbol_MouseDown", pnl, Maus(4, 4));
					Rufe(se, "pnlSymbol_MouseMove", pnl, Maus(20, 20));
					Rufe(se, "pnlSymbol_MouseUp", pnl, Maus(28, 28));
					return true;
				});
				ImFenster(() => { Rufe(se, "tlbSave_Click", null, EventArgs.Empty); se.Close(); return true; });
				Assert.True(Warten(() => ImFenster(() => !se.Visible), 10));
				string datei = Path.Combine(ordner, "Beispiel", "VISSYMBO", "14", "06.png");
				Assert.True(File.Exists(datei), datei);
				using (Bitmap b = new Bitmap(datei))
				{
					Assert.Equal(Color.FromArgb(200, 30, 128).ToArgb(), b.GetPixel(16, 16).ToArgb());
					Assert.Equal(0, b.GetPixel(1, 1).A);
				}
				// Ausschneiden (07), dann ein anderes Symbol löschen (08) und einfügen (09): eingefügt und gelöscht wird das ausgeschnittene.
				File.Copy(datei, datei.Replace("06.png", "07.png"));
				File.Copy(datei, datei.Replace("06.png", "08.png"));
				ImFenster(() =>
				{
					GlobalFile.GetField("ConfirmDeleteSymbols").SetValue(null, false);
					symbole.CurrentCell = symbole[7, 0];
					Rufe(sm, "cutSymbols", symbole);
					symbole.CurrentCell = symbole[8, 0];
					Rufe(sm, "deleteSymbols", symbole);
					symbole.CurrentCell = symbole[9, 0];
					Rufe(sm, "pasteSymbols", symbole);
					return true;
				});
				Assert.True(File.Exists(datei.Replace("06.png", "09.png")), "Einfügen nimmt nicht das ausgeschnittene Symbol");
				Assert.False(File.Exists(datei.Replace("06.png", "07.png")));
				// "In Originalgröße anzeigen" zeigt das neue Symbol in der Vorschau (frmSymbolPreview).
				ImFenster(() =>
				{
					var bibliothek = Wert<DataGridView>(sm, "dgvCALLAROGroups");
					bibliothek.CurrentCell = bibliothek[0, 0];
					symbole.CurrentCell = symbole[6, 0];
					Rufe(menü, "SetSourceControl", symbole);
					menü.Show(symbole, 10, 10);
					Wert<ToolStripMenuItem>(sm, "InOrignalgrößeAnzeigenToolStripMenuItem").PerformClick();
					return true;
				});
				var vorschau = ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmSymbolPreview>().Single());
				Assert.Equal(Color.FromArgb(200, 30, 128).ToArgb(), ImFenster(() => ((Bitmap)Wert<PictureBox>(vorschau, "PictureBox1").BackgroundImage).GetPixel(16, 16).ToArgb()));
				ImFenster(() => { vorschau.Close(); sm.Close(); return true; });

				// Eine neue Symbolanimation (Feld -> Neu) auf dem Startbild zeigt für ihren Wert 0 das neue Symbol: Darstellung -> Symbolwahl.
				var feld = ImFenster(() =>
				{
					var start = Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().First();
					start.SetActive();
					Rufe(Haupt, "newField_SymbolAnimation_Click", null, EventArgs.Empty);
					var f = start.MyPicture.Controls.OfType<ValvoTra.Feld_SymbolAnimation>().Single();
					f.Location = new Point(600, 400);
					return f;
				});
				var dar = Dialog<ValvoTra.frmDarstellung>(() => new ValvoTra.frmDarstellung(feld).ShowDialog());
				var wahl = Dialog<ValvoTra.frmSymbolManager>(() => Rufe(dar, "DGVImageButtonCellClicked", new ValvoTra.DataGridViewImageButtonCellMouseEventArgs(new DataGridViewCellMouseEventArgs(0, 0, 5, 5, Maus(5, 5)), ValvoTra.DataGridViewImageButtonCellClickedObj.SelectButton)));
				var wgruppen = ImFenster(() => Wert<DataGridView>(wahl, "dgvProjectGroups"));
				var wsymbole = ImFenster(() => Wert<DataGridView>(wahl, "dgvProjectSymbols"));
				ImFenster(() => { wgruppen.CurrentCell = wgruppen[0, 14]; wsymbole.CurrentCell = wsymbole[6, 0]; Rufe(wahl, "btnOK_Click", null, EventArgs.Empty); return true; });
				Assert.True(Warten(() => ImFenster(() => !wahl.Visible), 10), "Symbolwahl schließt nicht");
				// die Wahl übernimmt der Darstellungsdialog, wenn ShowDialog zurückkehrt
				Assert.True(Warten(() => ImFenster(() => ((int[])typeof(ValvoTra.frmDarstellung).GetField("SymbolWahl", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dar))[0] == 1406), 10), "Darstellung übernimmt das Symbol nicht");
				ImFenster(() => { Rufe(dar, "btnOK_Click", null, EventArgs.Empty); return true; });
				Assert.Equal(1406, ImFenster(() => feld[0]));
				Speichern();
				Laufzeitsystem(Path.Combine(ordner, "Beispiel.prj"), typeof(SymbolSendenTests), nameof(Symbol_in_der_Laufzeit));
			});
		}

		// Malwerkzeug (Bild -> Bearbeiten) auf dem Startbild: ein gefülltes Rechteck in der gewählten Farbe malen, einen Teil davon auswählen
		// und in die Zwischenablage kopieren; Schließen legt den Hintergrund ab, Speichern gibt ihn der Laufzeit.
		[Fact]
		public void Hintergrund_im_Malwerkzeug_gemalt()
		{
			Getrennt(ordner =>
			{
				var bild = ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().First());
				var malen = ImFenster(() =>
				{
					bild.SetActive();
					Rufe(Haupt, "PictureEditToolStripMenuItem_Click", null, EventArgs.Empty);
					return ValvoTra.frmLanneTecPaint.HasInstance();
				});
				Assert.NotNull(malen);
				Assert.True(Warten(() => ImFenster(() => Wert<Panel>(malen, "pnlTools").Visible && Wert<Control>(malen, "grpColorSelection").Visible), 20), "Werkzeugleiste fehlt");
				var fläche = ImFenster(() => bild.MyPicture);
				ImFenster(() =>
				{
					Clipboard.Clear();
					Rufe(malen, "tlbRectangle_Click", null, EventArgs.Empty);
					Wert<RadioButton>(malen, "rdbFilling").Checked = true;
					// die Farbe: ein Klick ins Palettenfeld (0, 128, 0), dann R und B in ihren Feldern
					Rufe(Wert<Label>(malen, "lblColor5"), "OnMouseClick", Maus(5, 5));
					Wert<NumericUpDown>(malen, "nudR").Value = 30;
					Wert<NumericUpDown>(malen, "nudB").Value = 90;
					Rufe(malen, "Draw_MouseDown", fläche, Maus(500, 350));
					Rufe(malen, "Draw_MouseMove", fläche, Maus(530, 380));
					Rufe(malen, "Draw_MouseUp", fläche, Maus(560, 410));
					Rufe(malen, "tlbRectangleSelect_Click", null, EventArgs.Empty);
					Rufe(malen, "Draw_MouseDown", fläche, Maus(510, 360));
					Rufe(malen, "Draw_MouseUp", fläche, Maus(520, 370));
					Rufe(malen, "CopySelectionToClipBoard");
					return true;
				});
				// Monos X11-Zwischenablage gibt Bilder nicht zurück (GetImage ist null), meldet sie aber.
				Assert.True(ImFenster(() => Clipboard.ContainsImage()), "Auswahl nicht in der Zwischenablage");
				ImFenster(() => { malen.Close(); return true; });
				Speichern();
				using (Bitmap b = new Bitmap(Path.Combine(ordner, "Beispiel", "BILD_001.png")))
					Assert.Equal(Color.FromArgb(30, 128, 90).ToArgb(), b.GetPixel(530, 380).ToArgb());
				Laufzeitsystem(Path.Combine(ordner, "Beispiel.prj"), typeof(SymbolSendenTests), nameof(Hintergrund_in_der_Laufzeit));
			});
		}

		// Im Laufzeitsystem: das Startbild hat den im Malwerkzeug gemalten Hintergrund.
		public void Hintergrund_in_der_Laufzeit()
		{
			Laufzeit(() => Assert.Equal(Color.FromArgb(30, 128, 90).ToArgb(), LaufzeitFenster(() => CALROZO.ModGlobal.fr.m_Hintergrundbild.GetPixel(530, 380).ToArgb())));
		}

		// Das Gerät: der FTP-Server von .ci/run (Benutzer geraet, Wurzel HardDisk) und sein Telnet-Dienst (stubs/TelnetGeraet).
		const string Gerät = "/srv/geraet";

		// Schließt ein Fenster; Meldungen, die es dabei zeigt, werden bestätigt.
		static void Schließen(Form f)
		{
			ImFenster(() => { f.BeginInvoke(new MethodInvoker(f.Close)); return true; });
			Assert.True(Warten(() => ImFenster(() =>
			{
				foreach (Form m in Application.OpenForms.Cast<Form>().Where(m => m.GetType().Name == "MessageBoxForm").ToList()) m.Close();
				return f.IsDisposed || !f.Visible;
			}), 20), f.GetType().Name + " schließt nicht");
		}

		// Projekt -> An Gerät senden: das Gerät 127.0.0.1 steht in den Listen des Projekts, das Passwort wird eingegeben.
		static ValvoTra.frmSendToDevice Senden()
		{
			var senden = Dialog<ValvoTra.frmSendToDevice>(() => Rufe(Haupt, "ProjectSendFilesToolStripMenuItem_Click", null, EventArgs.Empty));
			Assert.Equal("127.0.0.1", ImFenster(() => Wert<ComboBox>(senden, "cmbFTP_Server").Text));
			ImFenster(() => { Wert<TextBox>(senden, "TextBox_FTP_PASS").Text = "geraet"; senden.BeginInvoke(new MethodInvoker(() => Rufe(senden, "btnSend_Click", null, EventArgs.Empty))); return true; });
			Assert.True(Warten(() => ImFenster(() => Wert<bool>(senden, "_PerformingTransaction")), 10), "Senden beginnt nicht");
			Assert.True(Warten(() => ImFenster(() => !Wert<bool>(senden, "_PerformingTransaction")), 120), "Senden endet nicht");
			return senden;
		}

		static string[] Dateien(string ordner) => Directory.GetFiles(ordner, "*", SearchOption.AllDirectories).Select(d => d.Substring(ordner.Length + 1)).OrderBy(d => d).ToArray();

		// Projekt -> An Gerät senden (FTP zum Gerät 127.0.0.1 aus den Listen des Projekts): das Projekt liegt danach in
		// calrozo des Geräts, Telnet beendet die Laufzeit (KillCALROZO) und startet sie; ein zweites Senden lässt
		// VisAMVOK.ini ganz. Projekt -> Vom Gerät holen in einen neuen Ordner bringt dieselben Dateien zurück, auch wenn die
		// Projektdatei X.Prj heißt (wie Speichern unter sie vorschlägt).
		[Fact]
		public void Senden_und_Holen()
		{
			Getrennt(ordner =>
			{
				string ziel = Path.Combine(Gerät, "HardDisk", "calrozo");
				foreach (string alt in Directory.GetFileSystemEntries(ziel, "Beispiel*"))
					if (Directory.Exists(alt)) Directory.Delete(alt, true); else File.Delete(alt);
				string[] einstellungen = File.ReadAllLines(Path.Combine(ordner, "Beispiel", "VisAMVOK.ini")).Where(z => z.Length > 0).ToArray();
				using (TelnetGeraet telnet = new TelnetGeraet(Gerät, "geraet", "geraet"))
				{
					Schließen(Senden());
					var senden = Senden();
					string[] gesendet = Dateien(Path.Combine(ziel, "Beispiel"));
					foreach (string d in new[] { "FELDB001", "VDF.bin", "Feldtexte.txt", Path.Combine("VISSYMBO", "14", "00.png") })
						Assert.Contains(d, gesendet);
					foreach (string d in gesendet.Where(d => d != "FileInfo.xml"))
						Assert.True(File.ReadAllBytes(Path.Combine(ordner, "Beispiel", d)).SequenceEqual(File.ReadAllBytes(Path.Combine(ziel, "Beispiel", d))), d);
					Assert.True(File.ReadAllBytes(Path.Combine(ordner, "Beispiel.prj")).SequenceEqual(File.ReadAllBytes(Path.Combine(ziel, "Beispiel.prj"))));
					lock (telnet.Befehle)
					{
						Assert.Contains("start \"\\HardDisk\\calrozo\\KillCALROZO.exe\"", telnet.Befehle);
						Assert.Contains("start \"\\HardDisk\\calrozo\\calrozo.exe\"", telnet.Befehle);
					}
					Schließen(senden);
				}

				string[] ini = File.ReadAllLines(Path.Combine(ziel, "Beispiel", "VisAMVOK.ini"));
				Assert.Subset(new System.Collections.Generic.HashSet<string>(ini), new System.Collections.Generic.HashSet<string>(einstellungen));
				Assert.Contains("StartProjekt=Beispiel", ini);
				File.Move(Path.Combine(ziel, "Beispiel.prj"), Path.Combine(ziel, "Beispiel.Prj"));
				string neu = Path.Combine(ordner, "geholt");
				var holen = Dialog<ValvoTra.frmGetFromDevice>(() => Rufe(Haupt, "ProjectGetFilesToolStripMenuItem_Click", null, EventArgs.Empty));
				ImFenster(() =>
				{
					Wert<TextBox>(holen, "txtFTP_Password").Text = "geraet";
					Rufe(holen, "btnRefreshList_Click", null, EventArgs.Empty);
					Wert<ListBox>(holen, "lstProjects").SelectedItem = "Beispiel";
					Wert<TextBox>(holen, "txtFolder").Text = neu;
					Rufe(holen, "btnGet_Click", null, EventArgs.Empty);
					return true;
				});
				Assert.Equal(Dateien(Path.Combine(ziel, "Beispiel")), Dateien(Path.Combine(neu, "Beispiel")));
				foreach (string d in Dateien(Path.Combine(neu, "Beispiel")))
					Assert.True(File.ReadAllBytes(Path.Combine(ziel, "Beispiel", d)).SequenceEqual(File.ReadAllBytes(Path.Combine(neu, "Beispiel", d))), d);
				Assert.True(File.ReadAllBytes(Path.Combine(ordner, "Beispiel.prj")).SequenceEqual(File.ReadAllBytes(Path.Combine(neu, "Beispiel.Prj"))));
				Schließen(holen);
			});
		}

		// Nach dem Senden ein Feld verschieben und einen Text ändern, speichern: "Projekt vergleichen" im Sendedialog
		// (frmCompareProject) nennt die Felddatei des Bildes und die Textdatei, nicht die unveränderten.
		[Fact]
		public void Vergleichen_zeigt_Feld_und_Text()
		{
			Getrennt(ordner =>
			{
				Speichern();
				using (new TelnetGeraet(Gerät, "geraet", "geraet"))
				{
					var senden = Senden();
					ImFenster(() =>
					{
						var feld = Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().First().MyPicture.Controls.OfType<ValvoTra.Feld>().First();
						feld.Left += 8;
						var texte = (System.Collections.Hashtable)Wert(Wert(GlobalFile, "glbProject"), "FieldTextList");
						texte[new ValvoTra.TextKey(1, 1)] = "CALROZO Beispielprojekt - Bild 1, geändert";
						return true;
					});
					Speichern();
					var vergleich = Dialog<ValvoTra.frmCompareProject>(() => Rufe(senden, "btnCompareProject_Click", null, EventArgs.Empty));
					string[] namen = ImFenster(() => Wert<DataGridView>(vergleich, "dgvFiles").Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells[0].Value).ToArray());
					Assert.Contains("FELDB001", namen);
					Assert.Contains("Feldtexte.txt", namen);
					foreach (string gleich in new[] { "FELDB002", "VDF.bin", "Beispiel.prj", "PictureNames.TXT" })
						Assert.DoesNotContain(gleich, namen);
					ImFenster(() => { vergleich.Close(); return true; });
					Schließen(senden);
				}
			});
		}

		// Projekteigenschaften -> Änderungsprotokoll: ein neuer Eintrag wird mit OK im Projektordner gespeichert und beim
		// nächsten Öffnen wieder gezeigt, ganz, auch mit einem "#" im Text.
		[Fact]
		public void Aenderungsprotokoll_des_Projekts()
		{
			Getrennt(ordner =>
			{
				var eigenschaften = ImFenster(() => new ValvoTra.frmProjektEigenschaften());
				var protokoll = Dialog<ValvoTra.frmProjectChangeLog>(() => Rufe(eigenschaften, "txtChangeLog_Click", null, EventArgs.Empty));
				ImFenster(() =>
				{
					Rufe(protokoll, "btnNew_Click", null, EventArgs.Empty);
					Wert<TextBox>(protokoll, "txtComment").Text = "Symbol 14/06 und Hintergrund von Bild #1";
					return true;
				});
				ImFenster(() => { protokoll.AcceptButton.PerformClick(); return true; });
				Assert.True(Warten(() => ImFenster(() => !protokoll.Visible), 10), "Änderungsprotokoll schließt nicht");
				Assert.Contains("Symbol 14/06 und Hintergrund von Bild #1", File.ReadAllText(Path.Combine(ordner, "Beispiel", "ProjectChangeLog.txt"), System.Text.Encoding.Unicode));
				var wieder = Dialog<ValvoTra.frmProjectChangeLog>(() => Rufe(eigenschaften, "txtChangeLog_Click", null, EventArgs.Empty));
				Assert.Equal("Symbol 14/06 und Hintergrund von Bild #1", ImFenster(() => Wert<TextBox>(wieder, "txtComment").Text));
				ImFenster(() => { wieder.Close(); return true; });
			});
		}

		// Im Laufzeitsystem: das Startbild zeigt in der Symbolanimation das im Editor gemalte Symbol.
		public void Symbol_in_der_Laufzeit()
		{
			Laufzeit(() =>
			{
				var symbol = LaufzeitFenster(() => CALROZO.ModGlobal.fr.Controls.OfType<CALROZO.CSymbolAnimation>().Single().Symbole[0] as Bitmap);
				Assert.Equal(Color.FromArgb(200, 30, 128).ToArgb(), LaufzeitFenster(() => symbol.GetPixel(16, 16).ToArgb()));
			});
		}

		static T LaufzeitFenster<T>(Func<T> f) => (T)CALROZO.ModGlobal.fr.Invoke(f);
	}
}
