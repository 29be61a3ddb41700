using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	// Bilder, Container, Ebenen und Felder (Menüs Bild, Container, Ebene, Feld): jeder Test ruft die
	// Handler der Menüpunkte und Dialoge und prüft das gespeicherte Projekt, wie die Laufzeit es liest.
	public class BildFeldTests
	{
		const BindingFlags Alles = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;

		// Ein Satz von FELDBnnn (316 Byte, frmRuntime FeldDateiZuordnen) und die Ebene aus FELDEnnn.
		public class Satz
		{
			public int Nummer, Typ, X, Y, B, H, GR, PV, Bits, Ebene, Container;
		}

		static List<Satz> Sätze(string ordner, int bild, string felder = "FELDB", string zusatz = "FELDE")
		{
			string nr = bild > 0 ? bild.ToString("000") : string.Empty;
			byte[] b = File.ReadAllBytes(Path.Combine(ordner, "Beispiel", felder + nr));
			string erw = Path.Combine(ordner, "Beispiel", zusatz + nr);
			byte[] e = File.Exists(erw) ? File.ReadAllBytes(erw) : new byte[b.Length / 316 * 128];
			var l = new List<Satz>();
			for (int i = 0; (i + 1) * 316 <= b.Length; i++)
			{
				int o = i * 316;
				l.Add(new Satz
				{
					Nummer = BitConverter.ToInt16(b, o), Typ = BitConverter.ToInt16(b, o + 32),
					X = BitConverter.ToInt16(b, o + 34), Y = BitConverter.ToInt16(b, o + 36), B = BitConverter.ToInt16(b, o + 38), H = BitConverter.ToInt16(b, o + 40),
					GR = b[o + 42], PV = b[o + 43], Bits = BitConverter.ToInt16(b, o + 45),
					Ebene = e[i * 128 + 1], Container = BitConverter.ToInt16(e, i * 128 + 17)
				});
			}
			return l;
		}

		// Ruft den Handler name des Formulars f (wie ein Klick auf den Menüpunkt oder Knopf).
		static void Klick(object f, string name)
		{
			f.GetType().GetMethod(name, Alles).Invoke(f, new object[] { null, EventArgs.Empty });
		}

		static void Klick2(object f, string name, EventArgs e)
		{
			f.GetType().GetMethod(name, Alles).Invoke(f, new object[] { null, e });
		}

		static T Feld<T>(object f, string name)
		{
			FieldInfo fi = f.GetType().GetField(name, Alles);
			return (T)(fi != null ? fi.GetValue(f) : f.GetType().GetProperty(name, Alles).GetValue(f));
		}

		static Type GlobalFile => typeof(ValvoTra.frmMain).Assembly.GetType("ValvoTra.GlobalFile");

		static T Global<T>(string name)
		{
			return (T)GlobalFile.GetField(name, Alles).GetValue(null);
		}

		// Öffnet einen modalen Dialog über den Handler des Hauptfensters und gibt ihn zurück.
		static T Dialog<T>(string handler) where T : Form
		{
			ImFenster(() => { Haupt.BeginInvoke(new Action(() => Klick(Haupt, handler))); return true; });
			T dlg = null;
			Assert.True(Warten(() => (dlg = ImFenster(() => Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible))) != null, 30), typeof(T).Name + " erscheint nicht");
			return dlg;
		}

		static void Speichern()
		{
			ImFenster(() => { Klick(Haupt, "ProjectSaveToolStripMenuItem_Click"); return true; });
		}

		static IEnumerable<ToolStripMenuItem> Blätter(ToolStripMenuItem m)
		{
			foreach (ToolStripMenuItem k in m.DropDownItems.OfType<ToolStripMenuItem>())
				if (k.DropDownItems.Count == 0) yield return k;
				else foreach (ToolStripMenuItem b in Blätter(k)) yield return b;
		}

		static IEnumerable<GridItem> Zeilen(GridItem g)
		{
			foreach (GridItem k in g.GridItems)
			{
				yield return k;
				foreach (GridItem u in Zeilen(k)) yield return u;
			}
		}

		// Trägt im Eigenschaftsfenster (frmProperties) in die Zeile der Eigenschaft name den Text ein,
		// wie der Benutzer ihn tippt (der Konverter der Eigenschaft liest ihn); false, wenn das
		// gewählte Feld die Eigenschaft nicht hat oder den Wert nicht nimmt. Monos SetValue meldet
		// auch einen Wert, der schon steht, mit false (ein neues Feld liegt, wo der Mauszeiger zuletzt
		// über dem Bild stand, nach dem Makrotest bei 40/30).
		static bool Eintragen(string name, string text)
		{
			var grid = Feld<PropertyGrid>(Global<ValvoTra.frmProperties>("frmProperties0"), "PropertyGrid");
			GridItem g = grid.SelectedGridItem;
			if (g == null) return false;
			while (g.Parent != null) g = g.Parent;
			GridItem zeile = Zeilen(g).FirstOrDefault(z => z.PropertyDescriptor != null && z.PropertyDescriptor.Name == name);
			if (zeile == null) return false;
			return (bool)zeile.GetType().GetMethod("SetValue", Alles).Invoke(zeile, new object[] { text, null }) || zeile.PropertyDescriptor.Converter.ConvertToString(zeile.Value) == text;
		}

		// Bild -> Neu: der Bildassistent legt Bild nr (800 x 600, eine Farbe) an; es öffnet sich.
		static ValvoTra.FrmBild NeuesBild(int nr, string name)
		{
			var wiz = Dialog<ValvoTra.frmPictureWizard>("PictureNewToolStripMenuItem_Click");
			ImFenster(() =>
			{
				Feld<TextBox>(wiz, "txtName").Text = name;
				Feld<NumericUpDown>(wiz, "nudNumber").Value = nr;
				Feld<RadioButton>(wiz, "rdbColor").Checked = true;
				Feld<Label>(wiz, "lblBackgroundColor").BackColor = System.Drawing.Color.White;
				Feld<RadioButton>(wiz, "rdbFormatUser").Checked = true;
				Feld<TextBox>(wiz, "txtFormatWidth").Text = "800";
				Feld<TextBox>(wiz, "txtFormatHeight").Text = "600";
				Klick(wiz, "btnCreatePicture_Click");
				return true;
			});
			Assert.True(Warten(() => ImFenster(() => Haupt.getLoadedPicture(nr) != null && Haupt.currentPicture == Haupt.getLoadedPicture(nr)), 30), "Bild " + nr + " öffnet nicht");
			return ImFenster(() => Haupt.currentPicture);
		}

		// Bild -> Neu, dann jeder Eintrag von Feld -> Neu: das neue Feld steht im Bild; Lage, Größe und
		// PV (GR 4, PV 25 ...) kommen über das Eigenschaftsfenster. Projekt -> Speichern schreibt
		// FELDB250/FELDE250 mit Typ, Lage und PV jedes Feldes, BILD_250.png und den Bildnamen. (So
		// entstand Bild 25 des Beispielprojekts, das Runtime.Tests BildFeldTests in der Laufzeit zeigt.)
		[Fact]
		public void Neues_Bild_mit_jedem_Feldtyp_wird_gespeichert()
		{
			Getrennt(ordner =>
			{
				var bild = NeuesBild(250, "Editorbild");
				var erwartet = ImFenster(() =>
				{
					var l = new List<Satz>();
					int x = 10, y = 50, zeile = 0, i = 0;
					foreach (ToolStripMenuItem m in Blätter(Feld<ToolStripMenuItem>(Haupt, "FieldNewToolStripMenuItem")))
					{
						ValvoTra.Feld vorher = bild.currentField;
						typeof(ToolStripItem).GetMethod("OnClick", Alles).Invoke(m, new object[] { EventArgs.Empty });
						ValvoTra.Feld f = bild.currentField;
						Assert.True(f != null && f != vorher && f.Parent == bild.MyPicture, m.Name + " legt kein Feld an");
						Eintragen("FieldWidth", Math.Min(f.Width, 200).ToString());
						Eintragen("FieldHeight", Math.Min(f.Height, 100).ToString());
						if (x + f.Width > 790) { x = 10; y += zeile + 10; zeile = 0; }
						Assert.True(Eintragen("XPos", x.ToString()) && Eintragen("YPos", y.ToString()), m.Name);
						bool pv = Eintragen("Adresse", "4/" + (25 + i) + "/0/16") || Eintragen("Adresse", "4/" + (25 + i) + "/0/1");
						l.Add(new Satz { Nummer = f.FeldNummer, Typ = f.numericValue(), X = x, Y = y, B = f.Width, H = f.Height, GR = pv ? 4 : -1, PV = pv ? 25 + i : -1 });
						x += f.Width + 10;
						zeile = Math.Max(zeile, f.Height);
						i++;
					}
					return l;
				});
				Assert.Equal(38, erwartet.Count);
				Speichern();

				var sätze = Sätze(ordner, 250);
				Assert.Equal(erwartet.Select(s => s.Nummer), sätze.Select(s => s.Nummer));
				foreach (var s in erwartet)
				{
					var g = sätze.Single(t => t.Nummer == s.Nummer);
					Assert.Equal(new[] { s.Typ, s.X, s.Y, s.B, s.H }, new[] { g.Typ, g.X, g.Y, g.B, g.H });
					if (s.GR >= 0) Assert.Equal(new[] { 4, s.PV }, new[] { g.GR, g.PV });
				}
				// Jeder Feldtyp der Laufzeit (Feldtypen 0 bis 40 ohne 15, 18, 32) kommt vor.
				Assert.Equal(Enumerable.Range(0, 41).Except(new[] { 15, 18, 32 }), sätze.Select(s => s.Typ).Distinct().OrderBy(t => t));
				Assert.True(File.Exists(Path.Combine(ordner, "Beispiel", "BILD_250.png")));
				Assert.Contains("249:Editorbild", File.ReadAllLines(Path.Combine(ordner, "Beispiel", "PictureNames.TXT")));
			});
		}

		static ValvoTra.Projekt_Type Projekt => Global<ValvoTra.Projekt_Type>("glbProject");

		// Öffnet Bild nr des Projekts (wie ein Doppelklick in der Bildliste) und wählt Feld feld.
		static ValvoTra.FrmBild Bild(int nr, int feld)
		{
			return ImFenster(() =>
			{
				var b = Haupt.Load_Existing_Picture(Projekt.Filename, nr);
				b.SetFeld(feld, false);
				return b;
			});
		}

		// Feld -> Kopieren und Einfügen auf Bild 2, dann Rückgängig, Wiederherstellen, Ausschneiden und
		// Rückgängig: nach jedem Schritt speichert Projekt -> Speichern FELDB002 mit der Kopie oder ohne sie.
		[Fact]
		public void Kopieren_Einfuegen_Rueckgaengig_und_Wiederherstellen_stehen_im_gespeicherten_Bild()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				var wert = vorher.Single(s => s.Typ == 3);
				var bild = Bild(2, wert.Nummer);
				Func<string, List<Satz>> schritt = handler =>
				{
					ImFenster(() => { Klick(Haupt, handler); return true; });
					Speichern();
					return Sätze(ordner, 2);
				};
				ImFenster(() => { Klick(Haupt, "Feld_kopieren_Click"); return true; });
				var eingefügt = schritt("Feld_Paste_Click");
				Assert.Equal(vorher.Count + 1, eingefügt.Count);
				var kopie = eingefügt.Single(s => !vorher.Any(v => v.Nummer == s.Nummer));
				Assert.Equal(new[] { 3, wert.GR, wert.PV, wert.X, wert.Y }, new[] { kopie.Typ, kopie.GR, kopie.PV, kopie.X, kopie.Y });
				Assert.Equal(vorher.Select(s => s.Nummer), schritt("mnuUndo_Click").Select(s => s.Nummer));
				Assert.Equal(eingefügt.Select(s => s.Nummer), schritt("mnuRedo_Click").Select(s => s.Nummer));
				ImFenster(() => { bild.SetFeld(kopie.Nummer, false); return true; });
				Assert.Equal(vorher.Select(s => s.Nummer), schritt("Feld_Cut_Click").Select(s => s.Nummer));
				Assert.Equal(eingefügt.Select(s => s.Nummer).OrderBy(n => n), schritt("mnuUndo_Click").Select(s => s.Nummer).OrderBy(n => n));
			});
		}

		// Die Nummer eines anderen Feldes im Eigenschaftsfenster: das Feld behält seine Nummer (der
		// Setter von Feld.FeldNummer weist eine im Bild vergebene Nummer ab); eine freie nimmt es.
		[Fact]
		public void Vergebene_Feldnummer_wird_abgewiesen()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				int nr = vorher[0].Nummer, andere = vorher[1].Nummer;
				var bild = Bild(2, nr);
				ImFenster(() => Eintragen("FeldNummer", andere.ToString()));
				Assert.Equal(nr, ImFenster(() => bild.currentField.FeldNummer));
				Speichern();
				Assert.Equal(vorher.Select(s => s.Nummer), Sätze(ordner, 2).Select(s => s.Nummer));
				Assert.True(ImFenster(() => Eintragen("FeldNummer", "77")));
				Speichern();
				Assert.Contains(77, Sätze(ordner, 2).Select(s => s.Nummer));
			});
		}

		// Ebene 3 im Eigenschaftsfenster: FELDE002 hält sie (Byte 1, wie die Laufzeit sie liest); Ebene
		// -> 3 blendet das Feld aus und wieder ein, Ebene -> Alle aus und Alle ebenso.
		[Fact]
		public void Ebene_des_Feldes_wird_gespeichert_und_schaltet_es()
		{
			Getrennt(ordner =>
			{
				int nr = Sätze(ordner, 2).Single(s => s.Typ == 3).Nummer;
				var bild = Bild(2, nr);
				var feld = ImFenster(() => bild.currentField);
				Assert.True(ImFenster(() => Eintragen("Layer", "3")));
				Speichern();
				Assert.Equal(3, Sätze(ordner, 2).Single(s => s.Nummer == nr).Ebene);
				Func<string, bool> ebene = punkt => ImFenster(() =>
				{
					Klick(Haupt, "LayerGenerellToolStripMenuItem_DropDownOpening");
					Klick2(Haupt, "LayerGenerellToolStripMenuItem_DropDownItemClicked", new ToolStripItemClickedEventArgs(Feld<ToolStripMenuItem>(Haupt, punkt)));
					return feld.Visible;
				});
				Assert.False(ebene("Layer3ToolStripMenuItem"));
				Assert.True(ebene("Layer3ToolStripMenuItem"));
				Assert.False(ebene("LayerAllOffToolStripMenuItem"));
				Assert.True(ebene("LayerAllToolStripMenuItem"));
			});
		}

		// Container -> Neu (200 x 100) mit einem Dezimalfeld (PV 4/90 bei 20/30); gibt die Nummer des offenen Containers.
		static int NeuerContainer()
		{
			var wiz = Dialog<ValvoTra.frmPictureWizard>("Container_NewToolStripMenuItem_Click");
			ImFenster(() =>
			{
				Feld<TextBox>(wiz, "txtName").Text = "Pumpe";
				Feld<RadioButton>(wiz, "rdbColor").Checked = true;
				Feld<RadioButton>(wiz, "rdbFormatUser").Checked = true;
				Feld<TextBox>(wiz, "txtFormatWidth").Text = "200";
				Feld<TextBox>(wiz, "txtFormatHeight").Text = "100";
				Klick(wiz, "btnCreatePicture_Click");
				return true;
			});
			Assert.True(Warten(() => ImFenster(() => Haupt.currentPicture != null && Haupt.currentPicture.Mode == ValvoTra.EditingMode.Container), 30), "Der Container öffnet nicht");
			return ImFenster(() =>
			{
				Klick(Haupt, "newField_Dezimal_Click");
				Assert.True(Eintragen("XPos", "20") && Eintragen("YPos", "30") && Eintragen("Adresse", "4/90/0/16"));
				return -Haupt.currentPicture.Nr;
			});
		}

		// Container -> Neu legt den ersten freien Container an und öffnet ihn; ein Dezimalfeld (PV 4/90)
		// kommt hinein. Bild -> Container einfügen setzt ihn in Bild 2. Projekt -> Speichern schreibt FeldCnnn und in
		// FELDB002 den Container (Typ 99, Nummer in Winkel) mit seinem Feld an seiner Stelle, Nummer
		// 10000 + Feldnummer, Containernummer in FELDE002.
		[Fact]
		public void Neuer_Container_im_Bild_wird_mit_seinen_Feldern_gespeichert()
		{
			Getrennt(ordner =>
			{
				int nr = NeuerContainer();
				var bild = Bild(2, 0);
				var vorschau = Dialog<ValvoTra.frmContainerPreview>("PictureInsertContainerToolStripMenuItem_Click");
				ImFenster(() => { Klick(vorschau, "btnOK_Click"); return true; });
				var container = ImFenster(() => bild.currentField);
				Assert.IsType<ValvoTra.Container>(container);
				ImFenster(() => Eintragen("XPos", "300") && Eintragen("YPos", "200"));
				Speichern();

				Assert.Single(Sätze(ordner, 0, "FeldC" + nr.ToString("000"), "FeldF" + nr.ToString("000")));
				var sätze = Sätze(ordner, 2);
				var c = sätze.Single(s => s.Typ == 99);
				var k = sätze.Single(s => s.Nummer >= 10000);
				Assert.Equal(new[] { 300, 200 }, new[] { c.X, c.Y });
				Assert.Equal(new[] { 3, 320, 230, 4, 90, nr }, new[] { k.Typ, k.X, k.Y, k.GR, k.PV, k.Container });
				Assert.Equal(sätze.IndexOf(c) + 1, sätze.IndexOf(k));
			});
		}

		// Feld -> Neu -> Text auf Bild 2 (GR 5, PV 140, 16 Bit, Eingabefeld), gespeichert: in der Laufzeit nimmt das Feld über
		// die Tastatur (frmAlpha) "XD", das in PV 5/140 steht, und zeigt es lesbar (Schrift nicht in der Farbe des Grundes).
		[Fact]
		public void Textfeld_aus_dem_Editor_nimmt_Text_in_der_Laufzeit()
		{
			Getrennt(ordner =>
			{
				var bild = Bild(2, 0);
				Assert.True(ImFenster(() =>
				{
					Klick(Haupt, "newField_ASCII_Click");
					return Eintragen("Adresse", "5/140/0/16") && Eintragen("Eingabefeld", "Ja");
				}));
				Speichern();
				Assert.Contains("TEXT XD lesbar", Laufzeitsystem(Path.Combine(ordner, "Beispiel.prj"), typeof(BildFeldTests), nameof(LaufzeitText)));
			});
		}

		// Im Prozess des Laufzeitsystems: ein Tipp auf das Textfeld von Bild 2, CLR, "XD" und OK auf der Tastatur.
		public void LaufzeitText()
		{
			Laufzeit(() =>
			{
				var fr = CALROZO.ModGlobal.fr;
				var feld = (CALROZO.CASCIIZeichenkette)fr.Invoke(new Func<object>(() => { fr.BildErstellen(2); return fr.Controls.OfType<CALROZO.CASCIIZeichenkette>().Single(); }));
				fr.BeginInvoke(new Action(feld.RaiseOnClick));
				CALROZO.frmAlpha alpha = null;
				Assert.True(Warten(() => (alpha = (CALROZO.frmAlpha)fr.Invoke(new Func<object>(() => Application.OpenForms.OfType<CALROZO.frmAlpha>().FirstOrDefault(f => f.Visible)))) != null, 20), "keine Tastatur");
				// Die Tastatur nimmt Tasten erst, wenn sie geladen ist (Timer2).
				Assert.True(Warten(() => (bool)typeof(CALROZO.frmAlpha).GetField("FertischGeladen", Alles).GetValue(alpha), 10));
				alpha.Invoke(new Action(() => { foreach (string t in new[] { "CLR", "X", "D", "OK" }) alpha.exTasteGedrückt(t); }));
				var adresse = new CALROZO.ModGlobal.PVADR { GR = 5, PV = 140, BitAnzahl = 16 };
				Warten(() => CALROZO.Global.LeseASCII(adresse) == "XD", 5);
				bool lesbar = Math.Abs(feld.Vordergrundfarbe.GetBrightness() - feld.Hintergrundfarbe.GetBrightness()) > 0.5;
				Console.WriteLine("TEXT " + CALROZO.Global.LeseASCII(adresse) + (lesbar ? " lesbar" : " unlesbar"));
			});
		}

		// Bild -> Name ändern, Felder fixieren, Spiegeln (horizontal, vertikal) und Größe ändern auf
		// Bild 2: gespeichert stehen der neue Name in PictureNames.TXT, die gespiegelten Feldlagen in
		// FELDB002 und BILD_002.png in der neuen Größe.
		[Fact]
		public void Bild_umbenennen_spiegeln_und_Groesse_aendern()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				var bild = Bild(2, vorher[0].Nummer);
				ImFenster(() =>
				{
					Klick(Haupt, "PictureGenerellToolStripMenuItem_DropDownOpening");
					Feld<ToolStripMenuItem>(Haupt, "PictureChangeNameToolStripMenuItem").DropDownItems.OfType<ToolStripTextBox>().Single(t => t.Name == "txt2").Text = "Bits neu";
					Klick(Haupt, "PictureFixFieldsToolStripMenuItem_Click");
					Assert.True(bild.fieldsFixed);
					Klick(Haupt, "PictureMirrorHorizontalToolStripMenuItem_Click");
					Klick(Haupt, "PictureMirrorVerticalToolStripMenuItem_Click");
					return true;
				});
				var größe = Dialog<ValvoTra.frmPictureSize>("PictureChangeSizeToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Feld<RadioButton>(größe, "rdbFormatUser").Checked = true;
					Feld<TextBox>(größe, "txtFormatWidth").Text = "1000";
					Feld<TextBox>(größe, "txtFormatHeight").Text = "700";
					Feld<CheckBox>(größe, "chkConvertFields").Checked = false;
					Feld<Button>(größe, "btnCreatePicture").PerformClick();
					return true;
				});
				Assert.True(Warten(() => ImFenster(() => bild.MyPicture.Image.Width == 1000), 10));
				Speichern();

				Assert.Contains("1:Bits neu", File.ReadAllLines(Path.Combine(ordner, "Beispiel", "PictureNames.TXT")));
				var nachher = Sätze(ordner, 2);
				foreach (var s in vorher)
				{
					var n = nachher.Single(t => t.Nummer == s.Nummer);
					Assert.Equal(new[] { 640 - s.X - s.B, 480 - s.Y - s.H }, new[] { n.X, n.Y });
				}
				using (var png = System.Drawing.Image.FromFile(Path.Combine(ordner, "Beispiel", "BILD_002.png")))
					Assert.Equal(new System.Drawing.Size(1000, 700), png.Size);
			});
		}

		// Bild -> Name ändern (ein Textfeld je Bild im Untermenü) mit dem Fokus im Textfeld, dann wieder Bild, wie vor
		// Bild -> Kopieren: das Menü zeichnet sich ohne Ausnahme (zuvor zeichnete das alte Textfeld ohne Besitzer und der
		// Editor wurde schwarz).
		[Fact]
		public void Bild_umbenennen_und_das_Bildmenue_wieder_oeffnen()
		{
			Getrennt(ordner =>
			{
				var fehler = new List<Exception>();
				var bildMenü = ImFenster(() => Feld<ToolStripMenuItem>(Haupt, "PictureGenerellToolStripMenuItem"));
				ImFenster(() =>
				{
					Application.ThreadException += (s, e) => fehler.Add(e.Exception);
					bildMenü.ShowDropDown();
					var name = Feld<ToolStripMenuItem>(Haupt, "PictureChangeNameToolStripMenuItem");
					name.ShowDropDown();
					var txt = name.DropDownItems.OfType<ToolStripTextBox>().Single(t => t.Name == "txt2");
					txt.Focus();
					txt.Text = "Bits neu";
					bildMenü.HideDropDown();
					return true;
				});
				ImFenster(() => { bildMenü.ShowDropDown(); return true; });
				System.Threading.Thread.Sleep(2000);
				ImFenster(() => { bildMenü.HideDropDown(); return true; });
				Assert.Empty(fehler);
				Assert.Equal("Bits neu", ImFenster(() => Projekt.BildNamen[1]));
			});
		}

		// Bild -> Kopieren (frmCopy) von Bild 2 als neues Bild 3: fehlt FELDB002, meldet er es und Bild 3 bleibt frei (kein
		// leerer Name in PictureNames.TXT); sonst hält FELDB003 nach Projekt -> Speichern die Felder von Bild 2, und die
		// Laufzeit baut Bild 3 wie Bild 2.
		[Fact]
		public void Bild_kopieren()
		{
			Getrennt(ordner =>
			{
				string felder = Path.Combine(ordner, "Beispiel", "FELDB002");
				var dlg = Dialog<ValvoTra.frmCopy>("PictureCopyToolStripMenuItem_Click");
				// Bild 2 gewählt (die Vorschau liest FELDB002), dann vorher, dann der Knopf Kopieren.
				Action<Action> kopieren = vorher =>
				{
					ImFenster(() =>
					{
						var quelle = Feld<ListBox>(dlg, "lstSrcContainer");
						quelle.SelectedItem = quelle.Items.Cast<object>().First(p => p.ToString().Contains(" 0002"));
						Assert.Equal(3, (int)Feld<NumericUpDown>(dlg, "nudNew").Value);
						vorher();
						dlg.BeginInvoke(new Action(() => Klick(dlg, "btnCopy_Click")));
						return true;
					});
					Antworten(DialogResult.OK);
				};
				kopieren(() => File.Move(felder, felder + ".weg"));
				Assert.Null(ImFenster(() => Projekt.BildNamen[2]));
				File.Move(felder + ".weg", felder);
				kopieren(() => { });
				ImFenster(() => { dlg.Close(); return true; });
				Speichern();

				Func<Satz, string> satz = s => s.Nummer + ":" + s.Typ + ":" + s.X + ":" + s.Y + ":" + s.GR + ":" + s.PV;
				Assert.Equal(Sätze(ordner, 2).Select(satz), Sätze(ordner, 3).Select(satz));
				Assert.Contains(File.ReadAllLines(Path.Combine(ordner, "Beispiel", "PictureNames.TXT")), z => z.StartsWith("2:Bits "));
				var laufzeit = ProjektMenueTests.LaufzeitZeigt(Path.Combine(ordner, "Beispiel.prj")).Split('\n');
				Assert.Equal(laufzeit.Single(z => z.StartsWith("BILD 2: ")).Substring(8), laufzeit.Single(z => z.StartsWith("BILD 3: ")).Substring(8));
			});
		}

		// Eine vergebene Nummer (2; unter ihr ist auch 1 vergeben) im Feld des neuen Bildes von Bild -> Kopieren (frmCopy) und
		// von Bild -> Neu (Bildassistent): das Feld kehrt zur freien Nummer 3 zurück, so dass kein Bild überschrieben wird.
		[Fact]
		public void Vergebene_Bildnummer_wird_nicht_genommen()
		{
			Getrennt(ordner =>
			{
				Func<Form, string, int> vergeben = (dlg, feld) => ImFenster(() =>
				{
					var nud = Feld<NumericUpDown>(dlg, feld);
					nud.Value = 2;
					return (int)nud.Value;
				});
				var kopieren = Dialog<ValvoTra.frmCopy>("PictureCopyToolStripMenuItem_Click");
				Assert.Equal(3, vergeben(kopieren, "nudNew"));
				ImFenster(() => { kopieren.Close(); return true; });
				Assert.Equal(3, vergeben(Dialog<ValvoTra.frmPictureWizard>("PictureNewToolStripMenuItem_Click"), "nudNumber"));
			});
		}

		// Antwortet auf die Meldung (MsgBox) des Editors mit dem Knopf antwort.
		static void Antworten(DialogResult antwort)
		{
			Button b = null;
			Assert.True(Warten(() => (b = ImFenster(() => Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").SelectMany(f => Alle(f)).OfType<Button>().FirstOrDefault(k => k.DialogResult == antwort || k.Text == antwort.ToString()))) != null, 20), "keine Meldung");
			ImFenster(() => { b.PerformClick(); return true; });
		}

		// Eigenschaftsfenster, Adresse "…" eines Dezimalfelds von Bild 1 (PVEditor öffnet frmVDFGruppe als Adressdialog):
		// ein Klick in die Zeile PV 13, Return, OK im Dialog von Offset und Bitanzahl; FELDB001 trägt die neue PV.
		[Fact]
		public void Adressdialog_setzt_die_PV_des_Feldes()
		{
			Getrennt(ordner =>
			{
				var wert = Sätze(ordner, 1).First(s => s.Typ == 3 && s.PV != 13);
				Bild(1, wert.Nummer);
				ImFenster(() =>
				{
					var grid = Feld<PropertyGrid>(Global<ValvoTra.frmProperties>("frmProperties0"), "PropertyGrid");
					GridItem g = grid.SelectedGridItem;
					while (g.Parent != null) g = g.Parent;
					Zeilen(g).First(z => z.PropertyDescriptor != null && z.PropertyDescriptor.Name == "Adresse").Select();
					Control ansicht = Alle(grid).First(c => c is System.Windows.Forms.Design.IWindowsFormsEditorService);
					grid.BeginInvoke(new Action(() => Klick(ansicht, "DialogButtonClicked")));
					return true;
				});
				ValvoTra.frmVDFGruppe vdf = null;
				Assert.True(Warten(() => (vdf = ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmVDFGruppe>().FirstOrDefault(f => f.Visible))) != null, 30), "Adressdialog erscheint nicht");
				ImFenster(() =>
				{
					vdf.Gruppe_Einzel.CurrentCell = vdf.Gruppe_Einzel[0, 13];
					vdf.BeginInvoke(new Action(() => Klick2(vdf, "Gruppe_Einzel_KeyDown", new KeyEventArgs(Keys.Return))));
					return true;
				});
				ValvoTra.frmOffSet_BitCount bits = null;
				Assert.True(Warten(() => (bits = ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmOffSet_BitCount>().FirstOrDefault(f => f.Visible))) != null, 30), "Offset und Bitanzahl erscheinen nicht");
				ImFenster(() => { Feld<Button>(bits, "btnOK").PerformClick(); return true; });
				Assert.True(Warten(() => ImFenster(() => vdf.IsDisposed || !vdf.Visible), 10), "Adressdialog schließt nicht");
				Speichern();
				var neu = Sätze(ordner, 1).Single(s => s.Nummer == wert.Nummer);
				Assert.Equal(new[] { wert.GR, 13 }, new[] { neu.GR, neu.PV });
			});
		}

		// Feld -> Alles auswählen, Auswahl umkehren, Direkt kopieren, Verschieben/Duplizieren,
		// Nummerierung horizontal (mit Ja) und Löschen (eines mit einem Klick gewählten Feldes) auf Bild 2, gespeichert in FELDB002.
		[Fact]
		public void Feldmenue_Auswahl_Kopien_Nummerierung_und_Loeschen()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				var wert = vorher.Single(s => s.Typ == 3);
				var bild = Bild(2, wert.Nummer);
				int raster = Global<int>("RasterAbstand");
				ImFenster(() =>
				{
					Klick(Haupt, "field_SelectAll_Click");
					Assert.Equal(vorher.Count, bild.selectedFields.Count);
					Klick(Haupt, "field_InvertSelection_Click");
					Assert.Empty(bild.selectedFields);
					bild.SetFeld(wert.Nummer, false);
					Klick(Haupt, "FieldCopyDirectToolStripMenuItem_Click");
					bild.SetFeld(wert.Nummer, false);
					Klick(Haupt, "FrmFieldMoveDuplicateToolStripMenuItem_Click");
					Haupt.BeginInvoke(new Action(() => Klick(Haupt, "FieldNumberingHorizontalToolStripMenuItem_Click")));
					return true;
				});
				Antworten(DialogResult.Yes);
				int n = vorher.Count + 2;
				Assert.True(Warten(() => ImFenster(() => bild.MyPicture.Controls.OfType<ValvoTra.Feld>().Select(f => f.FeldNummer).OrderBy(x => x).SequenceEqual(Enumerable.Range(1, n))), 10), "nicht nummeriert");
				// Ein Klick wählt Feld 1; Feld -> Löschen (wie Kopieren und Ausschneiden) ist dann freigegeben.
				ImFenster(() =>
				{
					typeof(ValvoTra.FrmBild).GetMethod("Feld_MouseDown", Alles).Invoke(bild, new object[] { bild.MyPicture.Controls.OfType<ValvoTra.Feld>().Single(f => f.FeldNummer == 1), new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0) });
					Klick(Haupt, "FieldGenerellToolStripMenuItem_DropDownOpening");
					Assert.All(new[] { "FieldDeleteToolStripMenuItem", "FieldCopytoClipToolStripMenuItem", "FieldCutToolStripMenuItem" }, m => Assert.True(Feld<ToolStripMenuItem>(Haupt, m).Enabled, m));
					Feld<ToolStripMenuItem>(Haupt, "FieldDeleteToolStripMenuItem").PerformClick();
					return true;
				});
				Speichern();

				var nachher = Sätze(ordner, 2);
				Assert.Equal(Enumerable.Range(2, n - 1), nachher.Select(s => s.Nummer).OrderBy(x => x));
				Assert.DoesNotContain(nachher, s => s.Y == vorher.Min(v => v.Y));
				var kopien = nachher.Where(s => s.Typ == 3 && s.X == wert.X + raster).ToList();
				Assert.Equal(2, kopien.Count);
				Assert.All(kopien, k => Assert.Equal(new[] { wert.Y + raster, wert.GR, wert.PV }, new[] { k.Y, k.GR, k.PV }));
			});
		}

		// Feld -> Makro speichern (den Namen nimmt die Eingabe) mit den Feldern von Bild 2, Makro laden
		// fügt sie in Bild 1 ein, wo der Mauszeiger steht (gespeichert in FELDB001), Makro löschen entfernt seine Dateien.
		[Fact]
		public void Makro_speichern_laden_und_loeschen()
		{
			Getrennt(ordner =>
			{
				var quelle = Sätze(ordner, 2);
				string name = "Makro" + Guid.NewGuid().ToString("N").Substring(0, 8), mkr = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VisMakro", name + ".Mkr");
				var bild = Bild(2, quelle[0].Nummer);
				ImFenster(() => { bild.SelectAllFields(); Haupt.BeginInvoke(new Action(() => Klick(Haupt, "FieldMacroSaveToolStripMenuItem_Click"))); return true; });
				Form eingabe = null;
				Assert.True(Warten(() => (eingabe = ImFenster(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f != Haupt && !(f is WeifenLuo.WinFormsUI.Docking.DockContent) && Alle(f).OfType<TextBox>().Any()))) != null, 20), "keine Eingabe");
				ImFenster(() =>
				{
					Alle(eingabe).OfType<TextBox>().First().Text = name;
					Alle(eingabe).OfType<Button>().First(b => b.DialogResult == DialogResult.OK || b.Text.Replace("&", "") == "OK").PerformClick();
					return true;
				});
				// CreateMakro schreibt die Datei nach dem Anlegen
				Assert.True(Warten(() => File.Exists(mkr) && new FileInfo(mkr).Length == quelle.Count * 316, 10), "Makro nicht gespeichert");

				var vorher = Sätze(ordner, 1).Select(s => s.Nummer).ToList();
				var bild1 = Bild(1, 0);
				// der Mauszeiger über Bild 1, sobald es an seinem Platz steht und ihn meldet
				Assert.True(Warten(() => ImFenster(() =>
				{
					Cursor.Position = bild1.MyPicture.PointToScreen(new System.Drawing.Point(40, 30));
					return bild1.GetPictureCursor == new System.Drawing.Point(40, 30);
				}), 10), "Mauszeiger nicht über Bild 1");
				var laden = Dialog<ValvoTra.frmMakroPreview>("FieldMacroLoadToolStripMenuItem_Click");
				ImFenster(() =>
				{
					var liste = Feld<DataGridView>(laden, "dgvMakroList");
					liste.CurrentCell = liste.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == name).Cells[0];
					Klick(laden, "btnOK_Click");
					return true;
				});
				Speichern();
				var eingefügt = Sätze(ordner, 1).Where(s => !vorher.Contains(s.Nummer)).Select(s => new { s.X, s.Y }).OrderBy(p => p.X).ThenBy(p => p.Y);
				Assert.Equal(quelle.Select(s => new { X = 40 + s.X - quelle.Min(q => q.X), Y = 30 + s.Y - quelle.Min(q => q.Y) }).OrderBy(p => p.X).ThenBy(p => p.Y), eingefügt);

				var löschen = Dialog<ValvoTra.frmMakroPreview>("FieldMacroDeleteToolStripMenuItem_Click");
				ImFenster(() =>
				{
					var liste = Feld<DataGridView>(löschen, "dgvMakroList");
					liste.CurrentCell = liste.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == name).Cells[0];
					löschen.BeginInvoke(new Action(() => Klick(löschen, "btnDeleteMakro_Click")));
					return true;
				});
				Antworten(DialogResult.Yes);
				Assert.True(Warten(() => !File.Exists(mkr) && !File.Exists(Path.ChangeExtension(mkr, ".bmp")), 10), "Makro nicht gelöscht");
			});
		}

		// Bild -> Löschen: Bild 2 in der Liste gewählt und bestätigt; FELDB002 und BILD_002.png sind
		// fort, nach Projekt -> Speichern auch sein Name in PictureNames.TXT.
		[Fact]
		public void Bild_loeschen()
		{
			Getrennt(ordner =>
			{
				var dlg = Dialog<ValvoTra.frmDeletePictures>("PictureDeleteToolStripMenuItem_Click");
				ImFenster(() =>
				{
					var liste = Feld<ListBox>(dlg, "lstPictures");
					liste.SelectedItem = liste.Items.Cast<object>().First(p => p.ToString().StartsWith("0002"));
					dlg.BeginInvoke(new Action(() => Klick(dlg, "btnDelete_Click")));
					return true;
				});
				Assert.True(Warten(() => ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmDeleteDialog>().Any(f => f.Visible)), 20), "keine Rückfrage");
				ImFenster(() => { Feld<Button>(Application.OpenForms.OfType<ValvoTra.frmDeleteDialog>().First(), "btnSave").PerformClick(); return true; });
				string b = Path.Combine(ordner, "Beispiel");
				Assert.True(Warten(() => !File.Exists(Path.Combine(b, "FELDB002")), 10), "FELDB002 bleibt");
				Assert.False(File.Exists(Path.Combine(b, "BILD_002.png")));
				ImFenster(() => { dlg.Close(); return true; });
				Speichern();
				Assert.DoesNotContain(File.ReadAllLines(Path.Combine(b, "PictureNames.TXT")), z => z.StartsWith("1:"));
				Assert.True(File.Exists(Path.Combine(b, "FELDB001")));
			});
		}

		// Feld -> Als Container speichern -> Neu mit Beschriftung und Wert von Bild 2: FeldCnnn hält die
		// beiden Felder, FELDB002 den Container an ihrer Stelle und (für die Laufzeit) die beiden Felder
		// mit den Nummern ab 10000 an ihrem alten Platz.
		[Fact]
		public void Felder_als_Container_speichern()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				var felder = vorher.Where(s => s.Typ == 3 || s.Y == 110).ToList();
				var bild = Bild(2, felder[0].Nummer);
				int nr = ImFenster(() =>
				{
					bild.selectedFields = bild.MyPicture.Controls.OfType<ValvoTra.Feld>().Where(f => felder.Any(s => s.Nummer == f.FeldNummer)).ToList();
					Klick(Haupt, "FieldGenerellToolStripMenuItem_DropDownOpening");
					var neu = Feld<ToolStripMenuItem>(Haupt, "FieldSaveasContainerToolStripMenuItem").DropDownItems[0];
					typeof(ToolStripItem).GetMethod("OnClick", Alles).Invoke(neu, new object[] { EventArgs.Empty });
					return ((ValvoTra.Container)bild.currentField).Nummer;
				});
				Speichern();

				Assert.Equal(2, Sätze(ordner, 0, "FeldC" + nr.ToString("000"), "FeldF" + nr.ToString("000")).Count);
				var nachher = Sätze(ordner, 2);
				Assert.Single(nachher, s => s.Typ == 99);
				Assert.Equal(vorher.Count + 1, nachher.Count);
				foreach (var f in felder)
					Assert.Single(nachher, s => s.Nummer >= 10000 && s.Typ == f.Typ && s.X == f.X && s.Y == f.Y && s.Container == nr);
			});
		}

		// Feld -> Zählen zählt die Felder des aktuellen Bildes 2; Feld -> Suchen findet das Feld
		// "Bits" im Projekt, ein Klick auf den Treffer öffnet Bild 2 und wählt das Feld.
		[Fact]
		public void Felder_zaehlen_und_suchen()
		{
			Getrennt(ordner =>
			{
				var bits = Sätze(ordner, 2).Single(s => s.Typ == 3);
				Bild(2, bits.Nummer);
				var zählen = Dialog<ValvoTra.frmCountFields>("FieldCountToolStripMenuItem_Click");
				Assert.StartsWith(Sätze(ordner, 2).Count + " ", ImFenster(() => Feld<Label>(zählen, "lblCount").Text));
				ImFenster(() => { zählen.Close(); Haupt.Load_Existing_Picture(Projekt.Filename, 1); return true; });

				var suchen = Dialog<ValvoTra.frmSearchField>("FieldSearchToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Feld<CheckBox>(suchen, "chkName").Checked = true;
					Feld<TextBox>(suchen, "txtName").Text = "Bits";
					Feld<RadioButton>(suchen, "rdbProject").Checked = true;
					Klick(suchen, "btnSearch_Click");
					var treffer = Feld<DataGridView>(suchen, "dgvMatches");
					int zeile = treffer.Rows.Cast<DataGridViewRow>().Single(r => ((string)r.Cells[0].Value).EndsWith("\"Bits\"")).Index;
					Klick2(suchen, "dgvMatches_CellMouseClick", new DataGridViewCellMouseEventArgs(0, zeile, 1, 1, new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)));
					Assert.Equal(new[] { 2, bits.Nummer }, new[] { Haupt.currentPicture.Nr, Haupt.currentPicture.currentField.FeldNummer });
					suchen.Close();
					return true;
				});
			});
		}

		// Feld -> Einbrennen -> Voll malt das gewählte Feld in das Hintergrundbild; Projekt -> Speichern
		// schreibt es in BILD_002.png.
		[Fact]
		public void Feld_einbrennen()
		{
			Getrennt(ordner =>
			{
				var bits = Sätze(ordner, 2).Single(s => s.Typ == 3);
				string png = Path.Combine(ordner, "Beispiel", "BILD_002.png");
				Func<System.Drawing.Color> mitte = () => { using (var b = new System.Drawing.Bitmap(png)) return b.GetPixel(bits.X + bits.B / 2, bits.Y + bits.H / 2); };
				var vorher = mitte();
				Bild(2, bits.Nummer);
				ImFenster(() => { Klick(Haupt, "FieldBurnInFullToolStripMenuItem_Click"); return true; });
				Speichern();
				Assert.NotEqual(vorher.ToArgb(), mitte().ToArgb());
			});
		}

		// Projekt -> Speichern ohne Änderung: jedes Feld der Bilder 10-29 steht danach mit Nummer, Typ,
		// Lage, Größe und PV in FELDBnnn wie vorher, auch Feld 10001 im Container auf Bild 12, der keine
		// eigenen Felder (FeldC) hat, und der halbrunde Kreiszeiger (200 x 100). Formfarbschalter,
		// Bildformat und Container ohne Größe bekommen im Editor ihre Mindestgröße.
		[Fact]
		public void Unveraendert_gespeichert_bleiben_die_Felder()
		{
			Getrennt(ordner =>
			{
				var bilder = Enumerable.Range(10, 20).Where(n => File.Exists(Path.Combine(ordner, "Beispiel", "FELDB" + n.ToString("000")))).ToList();
				Func<string> stand = () => string.Join("\n", bilder.SelectMany(n => Sätze(ordner, n).Select(s => n + ":" + s.Nummer + ":" + s.Typ + ":" + s.X + ":" + s.Y + ":" + (s.Typ == 0 || s.Typ == 23 || s.Typ == 99 ? "" : s.B + "x" + s.H) + ":" + s.GR + ":" + s.PV + ":" + s.Bits)));
				string vorher = stand();
				Speichern();
				Assert.Equal(vorher, stand());
			});
		}

		// Kommunikation -> VDF: GR 7 PV 150, auf der das Diagramm von Bild 52 vier Worte liest, wird ARRAY OF INTEGER
		// (ein Element); gespeichert und wieder geöffnet weist die Adressprüfung die Adresse ab: das Projekt öffnet
		// doch, und Bild 52 zeigt das Diagramm auf der Nulladresse.
		[Fact]
		public void Abgewiesene_Adresse_laesst_das_Feld_auf_der_Nulladresse()
		{
			Getrennt(ordner =>
			{
				var diagramm = Sätze(ordner, 52).Single(s => s.Typ == 39);
				Projekt.VDF[diagramm.GR, diagramm.PV].VariablenTyp = 8;
				Speichern();
				ImFenster(() => Haupt.BeginInvoke(new Action(() => Haupt.openProjectFile(Path.Combine(ordner, "Beispiel.prj")))));
				// ohne Fehlermeldung (*ErrorLoadingProject) geöffnet
				var feld = ImFenster(() => Application.OpenForms.Cast<Form>().Any(f => f.Visible && f.GetType().Name == "MessageBoxForm") ? null : Bild(52, diagramm.Nummer).MyPicture.Controls.OfType<ValvoTra.Feld_Chart>().SingleOrDefault());
				Assert.True(feld != null, "Projekt öffnet nicht");
				Assert.Equal(new[] { 0, 0, 0 }, new[] { (int)feld.Adresse.GR, (int)feld.Adresse.PV, (int)feld.Adresse.BitAnzahl });
			});
		}

		// Die Zusatzdaten (FELDE) eines Liniendiagramms, dessen Anzahl der Messwerte den Array-Offset nimmt und dessen
		// Maximalwert nicht (Byte 21, wie beim Schalter Maximalwert und Darstellung): geladen trägt jede Adresse ihre Angabe.
		[Fact]
		public void Liniendiagramm_liest_den_Array_Offset_der_Anzahl()
		{
			Getrennt(ordner => ImFenster(() =>
			{
				var f = new ValvoTra.Feld_LinienDiagramm();
				byte[] e = new byte[128];
				e[21] = 1;
				f.SetExtendedFieldProperties(ref e, 0);
				Assert.True(f.AnzahlMesswerte.ArrayIndexOffset_Verwenden);
				Assert.False(f.MaxWertAdresse.ArrayIndexOffset_Verwenden);
				return true;
			}));
		}

		// Die Vorschau des Linientyps im Eigenschaftsfenster (LinienTypSelector) in einem Kasten, der nicht an der linken
		// oberen Ecke steht: die langen Striche liegen in ihm, mit der Lücke in seiner Mitte, und nichts links von ihm.
		[Fact]
		public void Linientyp_Vorschau_liegt_im_Kasten()
		{
			using (var bmp = new System.Drawing.Bitmap(120, 40))
			using (var g = System.Drawing.Graphics.FromImage(bmp))
			{
				g.Clear(System.Drawing.Color.White);
				new ValvoTra.CustomPropertyGrid.LinienTypSelector().PaintValue(new System.Drawing.Design.PaintValueEventArgs(null, 1, g, new System.Drawing.Rectangle(50, 20, 40, 10)));
				Func<int, bool> schwarz = x => bmp.GetPixel(x, 25).ToArgb() == System.Drawing.Color.Black.ToArgb();
				Assert.True(schwarz(55) && schwarz(85), "keine Striche im Kasten");
				Assert.False(schwarz(30) || schwarz(70) || schwarz(71), "Striche außerhalb des Kastens oder ohne Lücke");
			}
		}

		// Bild -> Liste und Container -> Liste zeigen frmPictureListe mit den Bildern und dem neuen Container;
		// Container -> Name ändern, Spiegeln (horizontal), Größe ändern und Hintergrund bearbeiten (frmLanneTecPaint)
		// auf dem offenen Container, gespeichert in Container.txt, FeldCnnn und CntrVnnn.bmp; Container -> Löschen
		// (frmContainerPreview) nimmt seine Dateien fort.
		[Fact]
		public void Container_umbenennen_spiegeln_Groesse_aendern_und_loeschen()
		{
			Getrennt(ordner =>
			{
				int nr = NeuerContainer();
				string n3 = nr.ToString("000"), b = Path.Combine(ordner, "Beispiel");
				int breite = ImFenster(() =>
				{
					int w = Haupt.currentPicture.currentField.Width;
					Klick(Haupt, "ContainerGenerellToolStripMenuItem_DropDownOpening");
					Feld<ToolStripMenuItem>(Haupt, "ContainerChangeNameToolStripMenuItem").DropDownItems.OfType<ToolStripTextBox>().Single(t => t.Name == "txtRenameContainer" + n3).Text = "Kessel neu";
					Klick(Haupt, "ContainerMirrorHorizontalToolStripMenuItem_Click");
					Klick(Haupt, "ContainerEditBackGroundPictureToolStripMenuItem_Click");
					Assert.Contains(Haupt.dockPanel.Contents, c => c is ValvoTra.frmLanneTecPaint);
					Klick(Haupt, "ContainerListToolStripMenuItem_Click");
					var liste = Global<ValvoTra.frmPictureListe>("frmPictureListe0");
					Assert.True(liste.Visible && liste.CurrentMode == ValvoTra.EditingMode.Container);
					Assert.Contains(Feld<DataGridView>(liste, "dgvPictures").Rows.Cast<DataGridViewRow>(), r => r.Cells.Cast<DataGridViewCell>().Any(c => (c.Value ?? "").ToString() == "Kessel neu"));
					Klick(Haupt, "PictureListToolStripMenuItem_Click");
					Assert.Equal(ValvoTra.EditingMode.Picture, liste.CurrentMode);
					Assert.Equal(Projekt.BildBackgroundPicture.Count(p => p != null), Feld<DataGridView>(liste, "dgvPictures").RowCount);
					Klick(Haupt, "ContainerListToolStripMenuItem_Click");
					return w;
				});
				var größe = Dialog<ValvoTra.frmPictureSize>("ContainerChangeSizeToolStripMenuItem_Click");
				ImFenster(() =>
				{
					Feld<RadioButton>(größe, "rdbFormatUser").Checked = true;
					Feld<TextBox>(größe, "txtFormatWidth").Text = "300";
					Feld<TextBox>(größe, "txtFormatHeight").Text = "150";
					Feld<CheckBox>(größe, "chkConvertFields").Checked = false;
					Feld<Button>(größe, "btnCreatePicture").PerformClick();
					return true;
				});
				// ResizeContainer ändert die Größe erst, wenn ShowDialog zurückkehrt
				Assert.True(Warten(() => ImFenster(() => Haupt.currentPicture.MyPicture.Image.Width == 300), 10));
				Speichern();

				Assert.Equal("Kessel neu", File.ReadAllLines(Path.Combine(b, "Container.txt"))[nr]);
				Assert.Equal(200 - 20 - breite, Sätze(ordner, 0, "FeldC" + n3, "FeldF" + n3).Single().X);
				using (var bmp = System.Drawing.Image.FromFile(Path.Combine(b, "CntrV" + n3 + ".bmp")))
					Assert.Equal(new System.Drawing.Size(300, 150), bmp.Size);

				var löschen = Dialog<ValvoTra.frmContainerPreview>("ContainerDeleteToolStripMenuItem_Click");
				ImFenster(() =>
				{
					var liste = Feld<DataGridView>(löschen, "dgvContainerList");
					liste.CurrentCell = liste.Rows.Cast<DataGridViewRow>().First(r => (int)r.Cells[0].Tag == nr).Cells[0];
					löschen.BeginInvoke(new Action(() => Klick(löschen, "btnDeleteContainer_Click")));
					return true;
				});
				Assert.True(Warten(() => ImFenster(() => Application.OpenForms.OfType<ValvoTra.frmDeleteDialog>().Any(f => f.Visible)), 20), "keine Rückfrage");
				ImFenster(() => { Feld<Button>(Application.OpenForms.OfType<ValvoTra.frmDeleteDialog>().First(), "btnSave").PerformClick(); return true; });
				Assert.True(Warten(() => !File.Exists(Path.Combine(b, "CntrV" + n3 + ".bmp")) && !File.Exists(Path.Combine(b, "FeldC" + n3)), 10), "Container bleibt");
			});
		}

		// Ebene -> Eigenschaften (frmLayerProperties, angedockt): Name und Sichtbarkeit von Ebene 3 in der Liste;
		// Projekt -> Speichern schreibt LayerSettings.xml, das Öffnen des Projekts liest es wieder.
		[Fact]
		public void Ebeneneigenschaften_werden_gespeichert()
		{
			Getrennt(ordner =>
			{
				var ebenen = Global<ValvoTra.Layer[]>("Layers");
				ImFenster(() =>
				{
					Klick(Haupt, "LayereigenschaftenToolStripMenuItem_Click");
					var dlg = Haupt.dockPanel.Contents.OfType<ValvoTra.frmLayerProperties>().Single();
					var liste = Feld<DataGridView>(dlg, "dgvLayers");
					liste[liste.Columns["clmName"].Index, 3].Value = "Pumpen";
					liste[liste.Columns["clmVisible"].Index, 3].Value = false;
					Assert.False(ebenen[3].isVisible);
					return true;
				});
				Speichern();
				ImFenster(() => { ebenen[3].LayerName = "x"; ebenen[3].isVisible = true; Haupt.openProjectFile(Path.Combine(ordner, "Beispiel.prj")); return true; });
				Assert.True(Warten(() => ImFenster(() => ebenen[3].LayerName == "Pumpen" && !ebenen[3].isVisible), 30), "LayerSettings.xml nicht gelesen");
			});
		}

		// Die angedockten Feld-Explorer und Werkzeugkasten auf Bild 2: ein Klick auf ein Feld des Explorers wählt es im
		// Bild, ein Doppelklick auf das erste Element des Werkzeugkastens fügt ein Feld ein; Feld -> Nummerierung
		// vertikal (mit Ja) nummeriert Spalte für Spalte; Feld -> Stile legt einen Stil mit den Vorgaben jedes
		// Feldtyps an (ohne Einstellung im Ordner Styles neben dem Editor). Gespeichert in FELDB002 und der Stildatei.
		[Fact]
		public void Feldexplorer_Werkzeugkasten_Nummerierung_vertikal_und_Stile()
		{
			Getrennt(ordner =>
			{
				var vorher = Sätze(ordner, 2);
				var bild = Bild(2, vorher[0].Nummer);
				ImFenster(() => Haupt.BeginInvoke(new Action(() => Klick(Haupt, "FieldNumberingVertikalToolStripMenuItem_Click"))));
				Antworten(DialogResult.Yes);
				var spalten = vorher.OrderBy(s => s.X).ThenBy(s => s.Y).ToList();
				// bis jedes Feld seine Nummer hat (die Aufrufe des Tests laufen auch in der Schleife der Meldung, vor der Nummerierung)
				Assert.True(Warten(() => ImFenster(() => spalten.Select(v => bild.MyPicture.Controls.OfType<ValvoTra.Feld>().Single(f => f.Left == v.X && f.Top == v.Y).FeldNummer).SequenceEqual(Enumerable.Range(1, spalten.Count))), 10), "nicht nummeriert");
				ImFenster(() =>
				{
					var explorer = Global<ValvoTra.frmFeldExplorer>("frmFeldExplorer0");
					var werkzeug = Global<ValvoTra.frmToolBox>("frmToolbox0");
					Assert.All(new WeifenLuo.WinFormsUI.Docking.DockContent[] { explorer, werkzeug }, d => Assert.Contains(d, Haupt.dockPanel.Contents));
					var liste = Feld<DataGridView>(explorer, "dgvFields");
					int nr = bild.currentField.FeldNummer == 2 ? 3 : 2;
					liste.CurrentCell = liste.Rows.Cast<DataGridViewRow>().Single(r => Convert.ToInt32(r.Cells["clmNr"].Value) == nr).Cells[0];
					Klick2(explorer, "dgvFields_CellClick", new DataGridViewCellEventArgs(0, liste.CurrentCell.RowIndex));
					Assert.Equal(nr, bild.currentField.FeldNummer);

					var kasten = Feld<IP.Components.Toolbox>(werkzeug, "Toolbox1");
					var tab = kasten.Categories[0];
					foreach (var t in kasten.Categories.Concat(tab.Categories)) t.Opened = t == tab;
					int y = (1 + tab.Categories.Count) * kasten.ItemHeight + 1;
					typeof(Control).GetMethod("OnMouseDown", Alles).Invoke(kasten, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, y, 0) });
					Assert.Same(tab.Items[0], kasten.SelectedItem);
					Klick2(werkzeug, "Toolbox1_MouseDoubleClick", new MouseEventArgs(MouseButtons.Left, 2, 5, y, 0));
					return true;
				});
				Speichern();
				var nachher = Sätze(ordner, 2);
				Assert.Equal(vorher.Count + 1, nachher.Count);
				Assert.Equal(Enumerable.Range(1, vorher.Count), spalten.Select(v => nachher.Single(s => s.X == v.X && s.Y == v.Y && s.Typ == v.Typ).Nummer));

				string stile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Styles");
				if (Directory.Exists(stile)) Directory.Delete(stile, true);
				var dlg = Dialog<ValvoTra.frmStyles>("FieldStylesToolStripMenuItem_Click");
				ImFenster(() => { Klick(dlg, "btnAddStyle_Click"); Klick(dlg, "btnOK_Click"); dlg.Close(); return true; });
				Assert.Equal(Global<System.Collections.IList>("fieldDefaults").Count * 316, new FileInfo(Directory.GetFiles(stile).Single()).Length);
				Directory.Delete(stile, true);
			});
		}

		// Bild -> Im Standardprogramm bearbeiten und Container -> Hintergrund im Standardprogramm bearbeiten öffnen
		// BILD_002.png und das Bild des neuen Containers mit dem Bildprogramm des Systems (xdg-open).
		[Fact]
		public void Bild_und_Container_im_Standardprogramm_bearbeiten()
		{
			Getrennt(ordner =>
			{
				Bild(2, 0);
				ImFenster(() => { Klick(Haupt, "PictureEditStdAppToolStripMenuItem_Click"); return true; });
				Assert.EndsWith("BILD_002.png", ProjektMenueTests.Gestartet(Path.Combine(ordner, "Beispiel")).Value.Trim());
				int nr = NeuerContainer();
				ImFenster(() => { Klick(Haupt, "ContainerEditBackGroundPictureStdAppToolStripMenuItem_Click"); return true; });
				Assert.Contains("Cntr_" + nr.ToString("000"), ProjektMenueTests.Gestartet("Cntr_" + nr.ToString("000")).Value);
				foreach (var p in System.Diagnostics.Process.GetProcesses())
					try { if (File.ReadAllText("/proc/" + p.Id + "/cmdline").Contains(ordner)) p.Kill(); } catch { }
			});
		}

		// Bild -> Navigation zeichnet die Bildaufrufe mit dot.exe (Sonstiges_Setup) als PDF und öffnet es mit explorer.exe.
		[Fact]
		public void Bild_Navigation()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { Klick(Haupt, "PictureNavigationToolStripMenuItem_Click"); return true; });
				var explorer = ProjektMenueTests.Gestartet("explorer.exe");
				string pdf = explorer.Value.Substring(explorer.Value.IndexOf("explorer.exe") + 12).Trim();
				Assert.EndsWith(".pdf", pdf);
				Assert.Equal("%PDF", new string(File.ReadAllText(pdf).Take(4).ToArray()));
				try { System.Diagnostics.Process.GetProcessById(explorer.Key).Kill(); } catch { }
				File.Delete(pdf);
			});
		}

		// Der Bildaufruf des Menüknopfs von Bild 2 im Eigenschaftsfenster (BildAufrufSelector öffnet frmBildaufruf):
		// Bild im Bild, Bild 2 in der Liste gewählt, gibt "BiB1"; FELDB002 hält ihn ab Byte 107, wo die Laufzeit ihn liest.
		[Fact]
		public void Bildaufruf_wird_gespeichert()
		{
			Getrennt(ordner =>
			{
				var menü = Sätze(ordner, 2).Single(s => s.Typ == 6);
				var bild = Bild(2, menü.Nummer);
				ImFenster(() =>
				{
					var dlg = new ValvoTra.frmBildaufruf(((ValvoTra.Feld_Menü)bild.currentField).Bildaufruf);
					Feld<RadioButton>(dlg, "rdbBildInBild").Checked = true;
					var liste = Feld<ListBox>(dlg, "lstPicture");
					liste.SelectedIndex = liste.FindString("0002");
					Klick(dlg, "lstPicture_Click");
					Assert.Equal(DialogResult.OK, dlg.DialogResult);
					Assert.True(Eintragen("Bildaufruf", dlg.Aufruf));
					return true;
				});
				Speichern();
				byte[] b = File.ReadAllBytes(Path.Combine(ordner, "Beispiel", "FELDB002"));
				int i = Sätze(ordner, 2).FindIndex(s => s.Nummer == menü.Nummer);
				Assert.Equal("BiB1", System.Text.Encoding.ASCII.GetString(b, i * 316 + 107, 30).Trim());
			});
		}
	}
}
