using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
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
		static void Klick(object ziel, string name, EventArgs e = null)
		{
			ziel.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(ziel, new object[] { ziel, e ?? EventArgs.Empty });
		}

		// Öffnet mit dem Handler des Hauptfensters einen (modalen) Dialog und gibt ihn zurück, sobald er sichtbar ist.
		static T Dialog<T>(string handler) where T : Form
		{
			return Dialog<T>(Haupt, handler);
		}

		static T Dialog<T>(Form von, string handler) where T : Form
		{
			ImFenster(() => { von.BeginInvoke(new Action(() => Klick(von, handler))); return true; });
			return Offen<T>();
		}

		// Wartet auf das sichtbare Formular T (einen Dialog, den ein Handler geöffnet hat).
		static T Offen<T>() where T : Form
		{
			T f = null;
			Assert.True(Warten(() => (f = ImFenster(() => Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible))) != null, 30), typeof(T).Name + " öffnet nicht");
			return f;
		}

		// Wartet auf eine Meldung (MsgBox), gibt ihren Text zurück und schließt sie.
		static string Meldung()
		{
			Form box = null;
			Assert.True(Warten(() => (box = ImFenster(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm"))) != null, 30), "keine Meldung");
			return ImFenster(() =>
			{
				string text = (string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box);
				box.Close();
				return text;
			});
		}

		// Bearbeitet die Zelle wie der Benutzer: Bearbeitung beginnen (CellBeginEdit, EditingControlShowing), den Text
		// oder Listeneintrag ins Bearbeitungselement, Bearbeitung beenden.
		static void Bearbeiten(DataGridView dgv, int spalte, int zeile, string wert)
		{
			dgv.CurrentCell = dgv[spalte, zeile];
			Assert.True(dgv.BeginEdit(true));
			if (dgv.EditingControl is ComboBox liste) liste.SelectedItem = wert;
			else dgv.EditingControl.Text = wert;
			dgv.EndEdit();
		}

		// Ob das Raster in der Zelle Text zeichnet: dunkle Punkte in ihrem Bild (Monos Raster lässt eine Zeile aus,
		// die höher ist als die Zelle).
		static bool ZeigtText(DataGridView dgv, int spalte, int zeile)
		{
			dgv.ClearSelection();
			System.Drawing.Rectangle r = dgv.GetCellDisplayRectangle(spalte, zeile, false);
			using (var bild = new System.Drawing.Bitmap(dgv.Width, dgv.Height))
			{
				dgv.DrawToBitmap(bild, new System.Drawing.Rectangle(0, 0, dgv.Width, dgv.Height));
				for (int x = r.Left + 1; x < r.Right - 1; x++)
					for (int y = r.Top + 1; y < r.Bottom - 1; y++)
						if (bild.GetPixel(x, y).GetBrightness() < 0.5f) return true;
			}
			return false;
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

		// Das Laufzeitsystem (out/CALROZO) lädt das Projekt wie Main2: Programmordner, Texte, Benutzerordner, LoadProject.
		static void LaufzeitLädtProjekt(string ordner)
		{
			CALROZO.ModGlobal.m_appPath = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../out/CALROZO")) + Path.DirectorySeparatorChar;
			CALROZO.ModGlobal.sLocale = new string[CALROZO.ModGlobal.MaxSLocale + 1];
			CALROZO.ModGlobal.Projekt.PasswortverwaltungOrdner = Laufzeitordner(ordner);
			Assert.True(CALROZO.ModGlobal.LoadProject(Path.Combine(ordner, "Beispiel.prj")));
		}

		// Projekt -> Speichern; die Feldtexte nr (Sprache 1), wie die Laufzeit sie liest (LoadFieldtext, GetFieldtext).
		static string[] GespeicherteFeldtexte(string ordner, params int[] nr)
		{
			Speichern();
			CALROZO.ModGlobal.LoadFieldtext(Laufzeitordner(ordner) + "Feldtexte.txt");
			return nr.Select(n => CALROZO.ModGlobal.GetFieldtext(n, 1)).ToArray();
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
				Assert.Equal(new[] { "Geändert im Editor", "Wert (Eingabe, Eingang INT_to_Bits)" }, GespeicherteFeldtexte(ordner, 1, 2));
			});
		}
	

		// Texte -> Feldtexte verschieben (frmFeldtexte_Verschieben): Text 1 geht an die Nummer 3000; nach
		// dem Speichern liest die Laufzeit ihn dort, Text 2 bleibt.
		[Fact]
		public void Feldtext_verschoben_liest_die_Laufzeit_unter_der_neuen_Nummer()
		{
			Getrennt(ordner =>
			{
				frmFeldtexte_Verschieben f = Dialog<frmFeldtexte_Verschieben>("FrmFeldtexteVerschiebenToolStripMenuItem_Click");
				ImFenster(() =>
				{
					string[] werte = { "1", "1", "3000" };
					for (int i = 0; i < 3; i++)
						((TextBox)f.GetType().GetProperty("TextBox" + (i + 1), BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f)).Text = werte[i];
					Klick(f, "btnOK_Click");
					return true;
				});
				string[] texte = GespeicherteFeldtexte(ordner, 3000, 1, 2);
				Assert.Equal("CALROZO Beispielprojekt - Bild 1", texte[0]);
				Assert.NotEqual(texte[0], texte[1]);
				Assert.Equal("Wert (Eingabe, Eingang INT_to_Bits)", texte[2]);
			});
		}

		// Texte -> Meldetexte zeigt die Texte aus Meldetexte.TXT. Texte -> Meldetexte und Texte -> Berechtigungen: ein Meldetext (in seiner Zelle bearbeitet) und der Name einer
		// Berechtigungsstufe; nach dem Speichern liest die Laufzeit beide (LeseMeldetexte, GetMeldetext;
		// LoadProject mit der Benutzerverwaltung, VREBEZ.TXT).
		[Fact]
		public void Meldetext_und_Berechtigung_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				frmMeldetexte melde = Dialog<frmMeldetexte>("TextAlarmToolStripMenuItem_Click");
				Assert.True(ImFenster(() => ZeigtText(melde.dgvMeldeTexte, 0, 0)), "Meldetext 1 nicht gezeichnet");
				ImFenster(() => { Bearbeiten(melde.dgvMeldeTexte, 0, 6, "Kesseldruck zu hoch"); Klick(melde, "btnOK_Click"); return true; });
				frmBerechtigungen rechte = Dialog<frmBerechtigungen>("TextAuthToolStripMenuItem_Click");
				ImFenster(() => { rechte.dgvBerechtigungen[0, 0].Value = "Bediener"; rechte.dgvBerechtigungen[0, 1].Value = "Meister"; ((Button)rechte.AcceptButton).PerformClick(); return true; });
				Speichern();

				LaufzeitLädtProjekt(ordner);
				CALROZO.Global.LeseMeldetexte();
				string bild = "";
				Assert.StartsWith("Kesseldruck zu hoch", CALROZO.Global.GetMeldetext(6, 1, true, ref bild));
				Assert.Equal("Bediener", CALROZO.Global.BenutzerVerwaltung.RechteBezeichnungen[1]);
				Assert.Equal("Meister", CALROZO.Global.BenutzerVerwaltung.RechteBezeichnungen[2]);
			});
		}

		// Texte -> Infotexte: Export in eine XLSX-Datei (001 JalneLia), die Datei geändert, wieder
		// importiert und aus der Importtabelle in die Texte eingefügt; nach dem Speichern liest die
		// Laufzeit den geänderten Text (LoadInfotext).
		[Fact]
		public void Infotexte_XLSX_Export_geaendert_Import_aendert_die_Texte()
		{
			Getrennt(ordner =>
			{
				string xlsx = Path.Combine(ordner, "Export", "Texte.xlsx");
				frmInfotexte info = Dialog<frmInfotexte>("TextInfoToolStripMenuItem_Click");
				ImFenster(() => { info.dgvInfoTexte[0, 4].Value = "Pumpe"; info.dgvInfoTexte[1, 4].Value = "pump"; return true; });

				frmExportTexte export = Dialog<frmExportTexte>(info, "FrmVDFGruppeExportXLSToolStripMenuItem_Click");
				ImFenster(() => { export.TextBox1.Text = xlsx; Klick(export, "OK_Button_Click"); return true; });
				// 001 zeigt jeden der 4096 Texte im Fortschrittsbalken: auf einem ausgelasteten Rechner dauert das.
				Assert.True(Warten(() => ImFenster(() => export.IsDisposed || !export.Visible), 150), "Export endet nicht");

				// In der Datei wird "Pumpe" zu "Kesselpumpe".
				using (SpreadsheetDocument doc = SpreadsheetDocument.Open(xlsx, true))
					foreach (Cell c in doc.WorkbookPart.WorksheetParts.SelectMany(w => w.Worksheet.Descendants<Cell>()).Where(c => c.CellValue?.Text == "Pumpe").ToList())
						c.CellValue = new CellValue("Kesselpumpe");

				frmImportTexte import = Dialog<frmImportTexte>(info, "FrmVDFGruppeImportXLSToolStripMenuItem_Click");
				ImFenster(() => { import.ComboBox1.Text = xlsx; Klick(import, "Button1_Click"); return true; });
				Assert.True(Warten(() => ImFenster(() => import.Button1.Enabled && import.DataGridView1.RowCount > 4), 150), "Import liest die Datei nicht");
				ImFenster(() =>
				{
					// Zeile von Text 5, beide Sprachen, kopieren und in den Infotexten bei Text 5 einfügen (Kontextmenü der Zelle).
					import.DataGridView1.ClearSelection();
					import.DataGridView1[0, 4].Selected = import.DataGridView1[1, 4].Selected = true;
					Klick(import, "KopierenToolStripMenuItem_Click");
					System.Drawing.Rectangle r = info.dgvInfoTexte.GetCellDisplayRectangle(0, 4, false);
					Klick(info, "dgvInfoTexte_MouseUp", new MouseEventArgs(MouseButtons.Right, 1, r.X + 2, r.Y + 2, 0));
					Klick(info, "EinfügenToolStripMenuItem_Click");
					import.Close();
					return true;
				});
				Assert.Equal("Kesselpumpe", ImFenster(() => info.dgvInfoTexte[0, 4].Value));
				ImFenster(() => { Klick(info, "btnOK_Click"); return true; });
				Speichern();
				CALROZO.ModGlobal.LoadInfotext(Laufzeitordner(ordner) + "Infotexte.txt");
				Assert.Equal("Kesselpumpe", CALROZO.ModGlobal.GetInfotext(5, 1));
				Assert.Equal("pump", CALROZO.ModGlobal.GetInfotext(5, 2));
			}, sekunden: 480);
		}
	

		// Kommunikation -> VDF, Import XLS aus einem Pfad mit '/': die Datei hat keine Gruppe. 001 fragt (Ja),
		// meldet die fehlenden Gruppen im ErrorViewer auf dem Thread des Editors, der sich schließen lässt,
		// und der Dialog endet.
		[Fact]
		public void VDF_XLSX_Import_mit_Fehler_zeigt_den_ErrorViewer()
		{
			Getrennt(ordner =>
			{
				string xlsx = Path.Combine(ordner, "Import", "Leer.xlsx");
				Directory.CreateDirectory(Path.GetDirectoryName(xlsx));
				using (SpreadsheetDocument doc = SpreadsheetDocument.Create(xlsx, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
				{
					WorksheetPart blatt = doc.AddWorkbookPart().AddNewPart<WorksheetPart>();
					blatt.Worksheet = new Worksheet(new SheetData());
					doc.WorkbookPart.Workbook = new Workbook(new Sheets(new Sheet { Id = doc.WorkbookPart.GetIdOfPart(blatt), SheetId = 1, Name = "Leer" }));
				}
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				frmImportExportDialog import = Dialog<frmImportExportDialog>(vdf, "FrmVDFGruppeImportXLSToolStripMenuItem_Click");
				ImFenster(() => { import.TextBox1.Text = xlsx; return import.BeginInvoke(new Action(import.btnOK.PerformClick)); });
				Form frage = null;
				Assert.True(Warten(() => (frage = ImFenster(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm"))) != null, 30), "keine Frage");
				ImFenster(() => { Editor.Alle(frage).OfType<Button>().First(b => b.Text.Replace("&", "") == "Yes" || b.Text.Replace("&", "") == "Ja").PerformClick(); return true; });
				JalneLia.ErrorViewer fehler = Offen<JalneLia.ErrorViewer>();
				Assert.False(ImFenster(() => fehler.InvokeRequired), "ErrorViewer läuft nicht auf dem Thread des Editors");
				ImFenster(() => { fehler.Close(); return true; });
				Assert.True(Warten(() => ImFenster(() => import.IsDisposed || !import.Visible), 60), "Import endet nicht");
				ImFenster(() => { vdf.Close(); return true; });
			});
		}


		// Setzt im Eigenschaftenfenster des Kanaldialogs die Eigenschaft name und meldet die Änderung dem Dialog.
		static void Eigenschaft(frmKanäle kanäle, string name, object wert)
		{
			GridItem wurzel = kanäle.pgrChannelProperties.SelectedGridItem;
			while (wurzel.Parent != null) wurzel = wurzel.Parent;
			GridItem item = Alle(wurzel).First(g => g.PropertyDescriptor != null && g.PropertyDescriptor.Name == name);
			object alt = item.Value;
			item.PropertyDescriptor.SetValue(kanäle.pgrChannelProperties.SelectedObject, wert);
			Klick(kanäle, "pgrChannelProperties_PropertyValueChanged", new PropertyValueChangedEventArgs(item, alt));
		}

		static System.Collections.Generic.IEnumerable<GridItem> Alle(GridItem g)
		{
			foreach (GridItem k in g.GridItems)
			{
				yield return k;
				foreach (GridItem u in Alle(k)) yield return u;
			}
		}

		// Kommunikation -> Kanäle: Kanal 2 wird ein Modbus-TCP-Kanal; Kommunikation -> VDF: Gruppe 26
		// bekommt einen Namen und zwei Variablen an diesem Kanal (in ihren Zellen bearbeitet). Nach dem Speichern liest die Laufzeit
		// das Projekt (LoadProject), die VDF (LoadVDF_Setup) und startet den Kanal (initKanäle).
		[Fact]
		public void Kanal_und_VDF_Gruppe_laedt_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				frmKanäle kanäle = Dialog<frmKanäle>("CommunicationChannelToolStripMenuItem_Click");
				ImFenster(() =>
				{
					// Kanal 2 (Zeile 2) wählen und in seiner Liste den Treiber (wie mit der Maus).
					kanäle.dgvVKK.CurrentCell = kanäle.dgvVKK[1, 2];
					kanäle.dgvVKK.BeginEdit(true);
					((ComboBox)kanäle.dgvVKK.EditingControl).SelectedItem = "Modbus over TCP/IP";
					Eigenschaft(kanäle, "RemoteName", "127.0.0.1");
					Eigenschaft(kanäle, "Port", "1526");
					Eigenschaft(kanäle, "Channel_Alias_Name", "Lüftung");
					Klick(kanäle, "btnOK_Click");
					return true;
				});

				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				ImFenster(() =>
				{
					vdf.dgvGroups.CurrentCell = vdf.dgvGroups[0, 26];
					vdf.dgvGroups[0, 26].Value = "Lüftung";
					Klick(vdf, "dgvGroups_CellEndEdit", new DataGridViewCellEventArgs(0, 26));
					foreach (int pv in new[] { 1, 2 })
					{
						Bearbeiten(vdf.Gruppe_Einzel, 0, pv, "Zuluft" + pv);
						Bearbeiten(vdf.Gruppe_Einzel, 1, pv, "INTEGER");
						Bearbeiten(vdf.Gruppe_Einzel, 2, pv, "2 - Lüftung - Modbus over TCP/IP");
						Bearbeiten(vdf.Gruppe_Einzel, 5, pv, (100 + pv).ToString());
					}
					Klick(vdf, "btnOK_Click");
					return true;
				});
				Speichern();

				LaufzeitLädtProjekt(ordner);
				Assert.Equal(41, CALROZO.ModGlobal.Projekt.Kanal[1, 0]);
				Assert.Equal("127.0.0.1", CALROZO.ModGlobal.Projekt.RemoteName[1]);
				Assert.Equal("1526", CALROZO.ModGlobal.Projekt.RemotePort[1]);
				Assert.Equal("Lüftung", CALROZO.ModGlobal.Projekt.Channel_Alias_Names[1]);
				CALROZO.ModGlobal.KanäleAnlegen();
				CALROZO.ModGlobal.LoadVDF_Setup();
				var aufträge = CALROZO.ModGlobal.kAuftraegeAll[1].Cast<CALROZO.ModGlobal.kAuftraege_Struct>().Select(a => a.GR + "/" + a.PV).ToArray();
				Assert.Equal(new[] { "26/1", "26/2" }, aufträge);
				Assert.Equal(102, CALROZO.ModGlobal.VDF[26, 2].Offset);
				Assert.Equal("Zuluft1", CALROZO.ModGlobal.VDF[26, 1].GlobalName);
				CALROZO.ModGlobal.initKanäle(1);
				Assert.True(CALROZO.ModGlobal.Kanal_Info[1].Aktiv);
				Assert.EndsWith("DRANETRA_41.dll", CALROZO.ModGlobal.Kanal_Info[1].DLLName);
			});
		}

		// Kommunikation -> VDF: die Gruppen 30 und 31 kopieren (Gruppe kopieren) und eine Zeile tiefer einfügen
		// (Gruppe einfügen): 31 und 32 tragen danach, was 30 und 31 trugen.
		[Fact]
		public void Gruppen_eine_Zeile_tiefer_einfuegen()
		{
			Getrennt(ordner =>
			{
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				string[] namen = ImFenster(() =>
				{
					vdf.dgvGroups[0, 30].Value = "Kessel";
					vdf.dgvGroups[0, 31].Value = "Pumpe";
					vdf.dgvGroups.ClearSelection();
					vdf.dgvGroups.Rows[30].Selected = vdf.dgvGroups.Rows[31].Selected = true;
					Klick(vdf, "GruppeKopierenToolStripMenuItem_Click");
					vdf.dgvGroups.CurrentCell = vdf.dgvGroups[0, 31];
					Klick(vdf, "GruppeEinfügenToolStripMenuItem_Click");
					return new[] { 31, 32 }.Select(g => Convert.ToString(vdf.dgvGroups[0, g].Value)).ToArray();
				});
				Assert.Equal(new[] { "Kessel", "Pumpe" }, namen);
			});
		}
	

		// Kommunikation -> DB-Verbindungen: eine MySQL-Verbindung zur MariaDB von CI und eine aus einem
		// anderen Projekt importierte (frmDBConnections_Import); nach dem Speichern
		// liest die Laufzeit DBConnections.xml (DBConnection.LoadConnections) und holt mit der
		// Verbindung die Sätze ihrer Tabelle (FetchData).
		[Fact]
		public void DB_Verbindung_nutzt_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				using (var con = new MySql.Data.MySqlClient.MySqlConnection("Server=localhost;Uid=calrozo;Pwd=calrozo;SslMode=None;"))
				{
					con.Open();
					var cmd = con.CreateCommand();
					cmd.CommandText = "CREATE DATABASE IF NOT EXISTS calrozo_test; DROP TABLE IF EXISTS calrozo_test.ED26_TEXTE; CREATE TABLE calrozo_test.ED26_TEXTE (NR INT PRIMARY KEY, TEXT VARCHAR(40)); INSERT INTO calrozo_test.ED26_TEXTE VALUES (1, 'Kessel'), (2, 'Pumpe')";
					cmd.ExecuteNonQuery();
				}
				frmDBConnections db = Dialog<frmDBConnections>("CommunicationDBConnections_Click");
				ImFenster(() =>
				{
					Klick(db, "btnAddConnection_Click");
					db.txtName.Text = "Texte26";
					Klick(db, "txtName_Leave");
					db.cmbDBMS.SelectedItem = "MySQL";
					db.cmbServer.Text = "localhost";
					db.txtUser.Text = "calrozo";
					db.txtPassword.Text = "calrozo";
					db.txtDatabase.Text = "calrozo_test";
					db.txtTable.Text = "ED26_TEXTE";
					db.txtParameter.Text = "SslMode=None;";
					return true;
				});
				// Importieren aus dem Nachbarprojekt Server, dessen DBConnections.xml eine Verbindung "Archiv" hält (sie kommt als "Archiv_1").
				File.WriteAllText(Path.Combine(ordner, "Server", "DBConnections.xml"), "<LanneTec_DB_Connections><DBConnection_0><Name>Archiv</Name><DBMS>0</DBMS><Server>localhost</Server><Database>archiv.fdb</Database></DBConnection_0></LanneTec_DB_Connections>");
				frmDBConnections_Import import = Dialog<frmDBConnections_Import>(db, "Button2_Click");
				ImFenster(() =>
				{
					import.cmbProject.SelectedItem = import.cmbProject.Items.Cast<string>().Single(p => p.EndsWith("Server"));
					import.lstConnections.SelectedIndex = 0;
					import.btnOK.PerformClick();
					return true;
				});
				// Die Verbindung kommt in die Liste, wenn ShowDialog zurückkehrt
				Assert.True(Warten(() => ImFenster(() => db.lstConnections.Items.Cast<object>().Any(v => v.ToString() == "Archiv_1")), 10), "Import fügt keine Verbindung hinzu");
				ImFenster(() => { Klick(db, "btnOK_Click"); return true; });
				Speichern();

				var verbindungen = CALROZO.DBConnection.LoadConnections(Path.Combine(ordner, "Beispiel", "DBConnections.xml"));
				Assert.Equal(CALROZO.DBMS.Firebird, verbindungen.Single(v => v.Name == "Archiv_1").DBMS);
				CALROZO.DBConnection texte = verbindungen.Single(v => v.Name == "Texte26");
				texte.FetchData();
				Assert.True(Warten(() => !texte.DBBusy, 30));
				Assert.Equal(new[] { "Kessel", "Pumpe" }, texte.DataTable.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["TEXT"]).ToArray());
			});
		}
	

		// Ein freier UDP-Port auf 127.0.0.1.
		static int FreierUdpPort()
		{
			using (var u = new System.Net.Sockets.UdpClient(new System.Net.IPEndPoint(System.Net.IPAddress.Loopback, 0)))
				return ((System.Net.IPEndPoint)u.Client.LocalEndPoint).Port;
		}

		// Kommunikation -> VDF, Import SNMP: der Browser findet Debians snmpd (auf einem freien Port
		// von 127.0.0.1) und listet die Objekte unter 1.3.6.1.2.1.1 mit Typ und Wert.
		[Fact]
		public void SNMP_Browser_listet_die_Objekte_des_Agenten()
		{
			Getrennt(ordner =>
			{
				int port = FreierUdpPort();
				File.WriteAllText(Path.Combine(ordner, "snmpd.conf"), "rocommunity public 127.0.0.1\nsysName Editor26\nsysLocation Heizraum\n");
				var psi = new System.Diagnostics.ProcessStartInfo("/usr/sbin/snmpd", "-f -Lf /dev/null -C -c " + Path.Combine(ordner, "snmpd.conf") + " udp:127.0.0.1:" + port) { UseShellExecute = false };
				psi.EnvironmentVariables["SNMP_PERSISTENT_DIR"] = ordner;
				using (var agent = System.Diagnostics.Process.Start(psi))
				{
					try
					{
						System.Threading.Thread.Sleep(1000);
						frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
						frm_SNMP_Browser snmp = null;
						ImFenster(() =>
						{
							// Das Menü öffnet den Browser (nicht modal); sein Zeitgeber, der gleich danach den
							// Adressbereich des Designers (172.172.0.1-30) abfragt, geht aus, bevor er läuft.
							Klick(vdf, "FrmVDFGruppeSNMPToolStripMenuItem_Click");
							snmp = Application.OpenForms.OfType<frm_SNMP_Browser>().Single();
							snmp.Timer1.Enabled = false;
							snmp.NamedAddress.Text = "127.0.0.1";
							snmp.Port.Text = port.ToString();
							snmp.txtbcommunity.Text = "public";
							snmp.StartOID.Text = "1.3.6.1.2.1.1";
							Klick(snmp, "btnRefresh_Click");
							return true;
						});
						Assert.Equal(1, ImFenster(() => snmp.ListBox1.Items.Count));
						Assert.StartsWith("127.0.0.1:" + port, ImFenster(() => snmp.ListBox1.Items[0].ToString()));
						ImFenster(() => { snmp.ListBox1.SelectedIndex = 0; return true; });
						string[] zeilen = ImFenster(() => snmp.ListView1.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text + " " + i.SubItems[2].Text).ToArray());
						Assert.Contains("OctetString Editor26", zeilen);
						Assert.Contains("OctetString Heizraum", zeilen);
					}
					finally
					{
						agent.Kill();
						agent.WaitForExit();
					}
				}
			});
		}
	

		// Kommunikation -> VDF, Import BACnet: der Browser sucht ab 127.0.0.1 und zeigt das Gerät des
		// Stand-ins (stubs/BACnet, 127.0.0.26) mit seinen Objekten; frmSearchBacNet findet ein Objekt im Baum.
		[Fact]
		public void BACnet_Browser_listet_die_Objekte_des_Geraets()
		{
			Getrennt(ordner =>
			{
				using (var gerät = new System.IO.BACnet.BacnetDeviceStandIn(2626, "Lueftung26", "127.0.0.26"))
				{
					gerät.Setzen(new System.IO.BACnet.BacnetObjectId(System.IO.BACnet.BacnetObjectTypes.OBJECT_ANALOG_INPUT, 1), "Zulufttemperatur", 19.5f);
					gerät.Setzen(new System.IO.BACnet.BacnetObjectId(System.IO.BACnet.BacnetObjectTypes.OBJECT_BINARY_OUTPUT, 2), "Ventilator", 1u);
					frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
					frmBACnet_ITEM_LIST bacnet = Dialog<frmBACnet_ITEM_LIST>(vdf, "FrmVDFGruppeBACnetToolStripMenuItem_Click");
					ImFenster(() => { bacnet.txtLokaleAdresse.Text = "127.0.0.1"; bacnet.btnSuchen.PerformClick(); return true; });
					TreeNode geräteKnoten = null;
					Assert.True(Warten(() => (geräteKnoten = ImFenster(() => bacnet.tvMain.Nodes[0].Nodes.Cast<TreeNode>().FirstOrDefault(n => n.Text.StartsWith("2626 Lueftung26") && n.Nodes.Count >= 2))) != null, 30), "Gerät 2626 nicht gefunden");
					string[] objekte = ImFenster(() => geräteKnoten.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
					Assert.Contains(objekte, t => t.StartsWith("Zulufttemperatur"));
					Assert.Contains(objekte, t => t.StartsWith("Ventilator"));

					ImFenster(() => { bacnet.btnTextSuchen.PerformClick(); return true; });
					frmSearchBacNet suche = Offen<frmSearchBacNet>();
					ImFenster(() => { suche.txtSearch.Text = "ventil"; Klick(suche, "btnSearch_Click"); return true; });
					Assert.StartsWith("Ventilator", ImFenster(() => bacnet.tvMain.SelectedNode.Text));
					ImFenster(() => { suche.Close(); bacnet.Close(); vdf.Close(); return true; });
				}
			});
		}
	

		// Kommunikation -> Whitelist: ein Client mit Schreibrecht am Modbus-Server und Leserecht in
		// Gruppe 0 am ISO-Server, mit OK gespeichert; nach Projekt -> Speichern liest die Laufzeit
		// Whitelist.CFG im Projektordner (cWhiteList.ReadClients) und gibt ihm diese Rechte, der Editor
		// liest die Datei wieder ein.
		[Fact]
		public void Whitelist_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
				frmWhitelistEditor liste = Offen<frmWhitelistEditor>();
				ImFenster(() =>
				{
					Klick(liste, "btnNewClient_Click");
					liste.txtName.Text = "Leitstelle";
					Klick(liste, "txtName_Leave");
					liste.txtIp.Text = "127.0.0.1";
					liste.chkWhiteClientAktiv.Checked = true;
					liste.tcServer.SelectedIndex = 4;
					liste.DGVModbusTCP.SelectAll();
					liste.miWhiteListReadWrite.PerformClick();
					liste.tcServer.SelectedIndex = 3;
					liste.dgvISO.ClearSelection();
					liste.dgvISO[0, 0].Selected = true;
					liste.miWhiteListRead.PerformClick();
					liste.btnOK.PerformClick();
					return true;
				});
				Assert.True(ImFenster(() => liste.IsDisposed), "OK schließt die Whitelist nicht");
				Speichern();
				string datei = Path.Combine(ordner, "Beispiel", "Whitelist.CFG");
				var whitelist = new CALROZO.cWhiteList();
				whitelist.ReadClients(datei);
				Assert.Equal("W", whitelist.GetRights_MOD("127.0.0.1", 0));
				Assert.Equal("R", whitelist.GetRights_ISO("127.0.0.1", 0));
				Assert.Equal("N", whitelist.GetRights_WEB("127.0.0.1", 0));
				Assert.Equal("Deny", whitelist.GetRights_MOD("127.0.0.2", 0));

				ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
				liste = Offen<frmWhitelistEditor>();
				Assert.Equal(new[] { "Leitstelle" }, ImFenster(() => liste.dgvClients.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value.ToString()).ToArray()));

				// eine Datei, deren zweiter Client kein BACnet-Element hat: er hat dort keine Rechte (N), nicht die des ersten
				ImFenster(() => { liste.Close(); return true; });
				string client = "<Client><Aliasname>{0}</Aliasname><Address>127.0.0.{1}</Address><Active>True</Active>" + string.Concat(new[] { "WebServer", "CalrozoServer", "IsoServer", "ModBusTcpServer", "SnmpServer" }.Select(d => "<" + d + ">" + new string('N', 256) + "</" + d + ">")) + "{2}</Client>";
				File.WriteAllText(Path.Combine(ordner, "Beispiel", "DotNet", "Whitelist.CFG"), "<WHITELIST>" + string.Format(client, "A", 1, "<BACNETServer>" + new string('W', 256) + "</BACNETServer>") + string.Format(client, "B", 2, "") + "</WHITELIST>\r\n");
				ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
				liste = Offen<frmWhitelistEditor>();
				var clients = ImFenster(() => (System.Collections.Generic.Dictionary<string, claClient>)typeof(frmWhitelistEditor).GetField("ldicClients", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(liste));
				Assert.Equal(new string('N', 256), clients["B"].BACNETServer);
			});
		}
	

		// Kommunikation -> Whitelist, SNMP-Eigenschaften: eine SNMP-Variable für GR 7 PV 200 und ein anderer
		// Port des Servers; der SNMP-Server der Laufzeit liest DotNet/SNMP_VARS.CSV (und SNMP_CFG.CSV mit dem
		// neuen Port) und gibt snmpget den Wert der PV. Der Port des SNMP-Trap-Servers kommt in die Projektdatei.
		[Fact]
		public void SNMP_Variable_gibt_der_Server_der_Laufzeit()
		{
			Getrennt(ordner =>
			{
				int alt = FreierUdpPort(), port;
				do port = FreierUdpPort(); while (port == alt);
				string dotnet = Path.Combine(ordner, "Beispiel", "DotNet");
				Directory.CreateDirectory(dotnet);
				File.WriteAllText(Path.Combine(dotnet, "SNMP_CFG.CSV"), "Port;Version;Name;Description;Contact;Location;ObjectID\r\n" + alt + ";3;Anlage26;Editor;Leitstand;Heizraum;1.3.6.1.4.1.26\r\n");
				// Benutzer 1 gelöscht, die Nummern beginnen bei 2: der Dialog zeigt Benutzer 2, und OK schreibt ihn mit dem neuen Benutzer 3.
				File.WriteAllText(Path.Combine(dotnet, "SNMP_USERS.CSV"), "0;Name;AuthMethod;AuthPassword;PrivMethod;PrivPassword;Level;Decription\r\n2;Leser;MD5;geheim12;DES;geheim12;1;\r\n");
				// ebenso Variable 1 gelöscht: der Dialog zeigt Variable 2, und die neue Variable wird 3.
				File.WriteAllText(Path.Combine(dotnet, "SNMP_VARS.CSV"), "0;Name;OID;Typ;PV;RW;Level;Description\r\n2;Brenner;1.3.6.1.4.1.26.7.201;INT;7/201/0/16;0;0;\r\n");
				ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
				frmSnmpKonfigurator snmp = Dialog<frmSnmpKonfigurator>(Offen<frmWhitelistEditor>(), "btn_SNMP_Eigenschaften_Click");
				Assert.Equal("Leser", ImFenster(() => snmp.txtUsername.Text));
				Assert.Equal("Brenner", ImFenster(() => snmp.txtVarName.Text));
				ImFenster(() =>
				{
					Klick(snmp, "btnNewUser_Click");
					Klick(snmp, "btnSnmpConfNewVariable_Click");
					snmp.txtVarName.Text = "Kessel";
					snmp.txtVarOid.Text = "1.3.6.1.4.1.26.7.200";
					snmp.txtVarType.Text = "INT";
					snmp.txtVarPV.Text = "7/200/0/16";
					snmp.txtPort400.Text = port.ToString();
					Klick(snmp, "btnOK_Click");
					return true;
				});
				Assert.Equal(new[] { "2;Leser;MD5;geheim12;DES;geheim12;1;", "3;User_3;;;;;0;" }, File.ReadAllText(Path.Combine(dotnet, "SNMP_USERS.CSV"), System.Text.Encoding.Unicode).Split(new[] { "\r\n", "\n" }, StringSplitOptions.None).Skip(1));

				CALROZO.ModGlobal.m_ProjectFolder = dotnet + Path.DirectorySeparatorChar;
				CALROZO.ModGlobal.VDF[7, 200].Wert = 2626;
				CALROZO.ModGlobal.VDF[7, 201].Wert = 26;
				var server = new CALROZO.c_SNMP_Server();
				try
				{
					string wert = null;
					Assert.True(Warten(() => (wert = SnmpGet(port, "1.3.6.1.4.1.26.7.200")) == "2626", 15), wert);
					Assert.Equal("26", SnmpGet(port, "1.3.6.1.4.1.26.7.201"));
				}
				finally
				{
					server.StopServer();
				}

				// SNMP-Trap-Server, Eigenschaften: sein Port steht nach dem Speichern in der Projektdatei der Laufzeit.
				frm_SNMP_TRAPServer_Properties trap = Dialog<frm_SNMP_TRAPServer_Properties>(Offen<frmWhitelistEditor>(), "btn_SNMPTrap_Eigenschaften_Click");
				ImFenster(() => { trap.nudPort.Value = 20126; ((Button)trap.AcceptButton).PerformClick(); return true; });
				Speichern();
				LaufzeitLädtProjekt(ordner);
				Assert.Equal(20126, CALROZO.ModGlobal.Projekt.SNMPTrap_Server_Port);
			});
		}

		// Kommunikation -> DB-Verbindungen, PV verschieben, Whitelist und SNMP-Eigenschaften: jeder Text der
		// Dialoge (Beschriftungen, Knöpfe, Gruppen, Registerkarten) steht in Sprachen.txt (ein fehlender
		// Schlüssel zeigt "ERR: '<Schlüssel>'"); ohne SNMP_CFG.CSV ist der Servername mit dem Namen
		// vorbelegt, den claClientSnmp als Vorgabe hat.
		[Fact]
		public void Dialoge_der_Kommunikation_zeigen_ihre_Texte()
		{
			Getrennt(ordner =>
			{
				Form db = Dialog<frmDBConnections>("CommunicationDBConnections_Click");
				Form verschieben = Dialog<frmMovePV>("CommunicationPVMoveToolStripMenuItem_Click");
				ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
				frmWhitelistEditor liste = Offen<frmWhitelistEditor>();
				frmSnmpKonfigurator snmp = Dialog<frmSnmpKonfigurator>(liste, "btn_SNMP_Eigenschaften_Click");
				string[] texte = ImFenster(() => new Form[] { db, verschieben, liste, snmp }.SelectMany(f => global::Editor.Tests.Editor.Alle(f)
					.Where(c => c is Label || c is ButtonBase || c is GroupBox || c is TabPage).Select(c => c.Text).Append(f.Text)).ToArray());
				Assert.DoesNotContain(texte, t => t.StartsWith("ERR:") || t.StartsWith("*"));
				Assert.Equal("CALLARO", ImFenster(() => snmp.txtName4.Text));
			});
		}

		static string SnmpGet(int port, string oid)
		{
			using (var p = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("snmpget", "-v 2c -c public -t 1 -r 0 -Oqv 127.0.0.1:" + port + " " + oid) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }))
			{
				string aus = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
				p.WaitForExit();
				return aus.Trim();
			}
		}

		// Kommunikation -> VDF, Import OPC und Beckhoff: die Browser lesen Server und Port ihres Kanals
		// (OPC-Client, TwinCAT) und melden den Fehler ihrer Stand-ins (kein DCOM, kein ADS-Router).
		[Fact]
		public void OPC_und_TwinCAT_Browser_melden_den_Fehler_der_Verbindung()
		{
			Getrennt(ordner =>
			{
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				ImFenster(() => { vdf.BeginInvoke(new Action(() => Klick(vdf, "OPCBrowserToolStripMenuItem1_Click"))); return true; });
				Assert.Contains("OPC-Client", Meldung());

				ImFenster(() =>
				{
					GlobalFile.glbProject.Kanal[2, 0] = 12;
					GlobalFile.glbProject.RemoteName[2] = "Matrikon.OPC.Simulation.1";
					GlobalFile.glbProject.Kanal[3, 0] = 15;
					GlobalFile.glbProject.RemoteName[3] = "5.1.2.3.1.1";
					GlobalFile.glbProject.RemotePort[3] = "851";
					vdf.BeginInvoke(new Action(() => Klick(vdf, "OPCBrowserToolStripMenuItem1_Click")));
					return true;
				});
				string opc = Meldung();
				Assert.Equal(3, ImFenster(() => Application.OpenForms.OfType<frmOPC_ITEM_LIST>().Single().KanalNr));
				Assert.Contains("Matrikon.OPC.Simulation.1", opc);
				Assert.Contains("not registered", opc);

				ImFenster(() => { vdf.BeginInvoke(new Action(() => Klick(vdf, "FrmVDFGruppeBeckhofToolStripMenuItem_Click"))); return true; });
				Assert.Contains("TargetNotReachable", Meldung());
			});
		}

		// Öffnet aus der VDF einen Import, bricht die Dateiauswahl ab, die er ohne Datei gleich zeigt (der S7-Import
		// zeigt keine), und liest datei ein.
		static string[] Importieren<T>(frmVDFGruppe vdf, string handler, string datei, bool dateiauswahl = true) where T : Form
		{
			ImFenster(() => { vdf.BeginInvoke(new Action(() => Klick(vdf, handler))); return true; });
			Form auswahl = null;
			Assert.True(!dateiauswahl || Warten(() => (auswahl = ImFenster(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().FullName.Contains("CommonDialog")))) != null, 30), "keine Dateiauswahl");
			ImFenster(() => { auswahl?.Close(); return true; });
			T import = Offen<T>();
			return ImFenster(() =>
			{
				((TextBox)import.GetType().GetProperty("TextBox1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(import)).Text = datei;
				Klick(import, "Button1_Click");
				DataGridView liste = (DataGridView)import.GetType().GetProperty("dgvResults", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(import);
				return liste.Rows.Cast<DataGridViewRow>().Where(r => r.Cells[0].Value != null).Select(r => string.Join("|", r.Cells.Cast<DataGridViewCell>().Select(c => c.Value))).ToArray();
			});
		}

		// Kommunikation -> VDF, Import KNX und CODESYS: die Gruppenadressen einer ETS-Exportdatei (ESF:
		// Kopfzeile, dann "Haupt.Mitte.a/b/c", Name und Kommentar durch Tabulator getrennt) und die
		// globalen Variablen eines Wago-Projektexports (EXP: VAR_GLOBAL, Name AT %Adresse : Typ; (* Kommentar *))
		// stehen in der Liste des Imports.
		[Fact]
		public void Textimport_liest_KNX_und_CODESYS_Dateien()
		{
			Getrennt(ordner =>
			{
				string esf = Path.Combine(ordner, "Haus.esf"), exp = Path.Combine(ordner, "Anlage.EXP");
				File.WriteAllText(esf, "Haus.esf 2026-12-14\r\nHeizung.Kessel.1/2/3\tKesselpumpe\tEIS 1 'Schalten' (1 Bit)\tLow\r\nHeizung.Kessel.1/2/4\tVorlauf\tUncertain (2 Byte)\tLow\r\n", System.Text.Encoding.Default);
				File.WriteAllText(exp, "VAR_GLOBAL\r\n\tKesselpumpe AT %QX0.1 : BOOL; (* Pumpe Heizung *)\r\n\tTemperatur AT %MW10 : INT; (* Kesseltemperatur *)\r\nEND_VAR\r\n", System.Text.Encoding.Default);
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				Assert.Equal(new[] { "1/2/3|Heizung.Kessel|Kesselpumpe|EIS 1 'Schalten' (1 Bit) Low", "1/2/4|Heizung.Kessel|Vorlauf|Uncertain (2 Byte) Low" }, Importieren<frm_textimport_knx>(vdf, "FrmVDFGruppeKNXToolStripMenuItem_Click", esf));
				Assert.Equal(new[] { "GLOBAL.Temperatur|%MW10|INT|Kesseltemperatur", "GLOBAL.Kesselpumpe|%QX0.1|BOOL|Pumpe Heizung" }, Importieren<Frm_CodeSys_TextImport>(vdf, "CodeSysToolStripMenuItem1_Click", exp));
				// in die VDF gezogen (VDF_INSERT;CODESYS;Name;Typ;Kanal;Adresse;) wird TIME eine PV VDF Absolut, INT eine INTEGER-PV, DINT eine DINT-PV über zwei Zeilen
				string[] typen = ImFenster(() =>
				{
					DataGridView einzel = vdf.Gruppe_Einzel;
					int zeile = einzel.FirstDisplayedScrollingRowIndex;
					System.Drawing.Point p = einzel.PointToScreen(einzel.GetCellDisplayRectangle(1, zeile, false).Location + new System.Drawing.Size(2, 2));
					DataObject daten = new DataObject(DataFormats.Text, "VDF_INSERT;CODESYS;GLOBAL.Zeit;TIME;1;%MW10;\rVDF_INSERT;CODESYS;GLOBAL.Temperatur;INT;1;%MW12;\rVDF_INSERT;CODESYS;GLOBAL.Zaehler;DINT;1;%MW14;\r");
					Klick(vdf, "Gruppe_Einzel_DragDrop", new DragEventArgs(daten, 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy));
					return Enumerable.Range(zeile, 4).Select(z => Convert.ToString(einzel[1, z].Value)).ToArray();
				});
				Assert.Equal(new[] { "VDF Absolut", "INTEGER", "DINT", "DINT" }, typen);
			});
		}

		// Kommunikation -> PV verschieben (frmMovePV): die PV einer Feldadresse geht nach Rückfrage an eine
		// andere PV ihrer Gruppe; das Feld trägt danach die neue Adresse.
		[Fact]
		public void PV_verschieben_aendert_die_Adresse_des_Feldes()
		{
			Getrennt(ordner =>
			{
				var (feld, eigenschaft, gruppe, pv) = ImFenster(() => GlobalFile.glbProject.fieldProperties.SelectMany(f => System.ComponentModel.TypeDescriptor.GetProperties(f).Cast<System.ComponentModel.PropertyDescriptor>()
					.Where(e => e.PropertyType == typeof(PVADR) && e.GetValue(f) is PVADR a && a.GR > 0 && a.PV < 200).Select(e => (f, e, ((PVADR)e.GetValue(f)).GR, ((PVADR)e.GetValue(f)).PV))).First());
				frmMovePV verschieben = Dialog<frmMovePV>("CommunicationPVMoveToolStripMenuItem_Click");
				ImFenster(() =>
				{
					T Teil<T>(string name) => (T)(object)global::Editor.Tests.Editor.Alle(verschieben).First(c => c.Name == name);
					Teil<CheckBox>("Chk_Pictures").Checked = true;
					Teil<NumericUpDown>("nudPicFrom").Value = 1;
					Teil<NumericUpDown>("nudPicTo").Value = Teil<NumericUpDown>("nudPicTo").Maximum;
					Teil<ComboBox>("cmbSourceGroup").SelectedIndex = Teil<ComboBox>("cmbTargetGroup").SelectedIndex = gruppe;
					Teil<NumericUpDown>("nudSourcePV1").Value = Teil<NumericUpDown>("nudSourcePV2").Value = pv;
					Teil<NumericUpDown>("nudTargetPV1").Value = Teil<NumericUpDown>("nudTargetPV2").Value = 250;
					Klick(verschieben, "btnAdd_Click");
					verschieben.BeginInvoke(new Action(() => Klick(verschieben, "btnStart_Click")));
					return true;
				});
				Form frage = null;
				Assert.True(Warten(() => (frage = ImFenster(() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm"))) != null, 30), "keine Rückfrage");
				ImFenster(() => { frage.DialogResult = DialogResult.Yes; return true; });
				Assert.True(Warten(() => ImFenster(() => ((PVADR)eigenschaft.GetValue(feld)).PV == 250), 30), "PV nicht verschoben");
				Assert.Equal(gruppe, ImFenster(() => ((PVADR)eigenschaft.GetValue(feld)).GR));
			});
		}

		// Eine dBase-Tabelle, wie cDBASE sie liest: Kopf, je Feld ein Eintrag (Zeichenfeld), 0x0D, dann die
		// Sätze mit ihrem Löschkennzeichen.
		static void Dbf(string datei, string[] felder, int[] längen, params string[][] sätze)
		{
			Directory.CreateDirectory(Path.GetDirectoryName(datei));
			using (BinaryWriter w = new BinaryWriter(File.Create(datei)))
			{
				w.Write(new byte[] { 3, 126, 12, 14 });
				w.Write(sätze.Length);
				w.Write((short)(33 + 32 * felder.Length));
				w.Write((short)(1 + längen.Sum()));
				w.Write(new byte[20]);
				for (int i = 0; i < felder.Length; i++)
				{
					w.Write(System.Text.Encoding.ASCII.GetBytes(felder[i].PadRight(11, '\0') + "C"));
					w.Write(0);
					w.Write((byte)längen[i]);
					w.Write(new byte[15]);
				}
				w.Write((byte)13);
				foreach (string[] satz in sätze)
					w.Write(System.Text.Encoding.ASCII.GetBytes(" " + string.Concat(satz.Select((t, i) => t.PadRight(längen[i])))));
			}
		}

		// Kommunikation -> VDF, Import Siemens Step 7: aus dem Projektordner die Deklaration eines
		// Datenbausteins (ombstx/offline: Bausteinbehälter, SUBBLK mit Memo) und die Symboltabelle
		// (YDBS/.../SYMLIST.DBF) mit Adresse, Typ und Kommentar in der Liste des Imports.
		[Fact]
		public void Textimport_liest_ein_S7_Projekt()
		{
			Getrennt(ordner =>
			{
				string s7 = Path.Combine(ordner, "S7Projekt"), offline = Path.Combine(s7, "ombstx", "offline");
				Dbf(Path.Combine(offline, "BSTCNTOF.DBF"), new[] { "ID" }, new[] { 8 }, new[] { "1" });
				Dbf(Path.Combine(offline, "00000001", "SUBBLK.DBF"), new[] { "SUBBLKTYP", "BLKNUMBER", "MC5CODE", "MC5LEN" }, new[] { 5, 5, 10, 5 }, new[] { "6", "5", "1", "100" });
				string deklaration = "Kessel : STRUCT\t\r\nPumpe : BOOL ;\t//Pumpe an\r\nSollwert : INT ;\t//Sollwert Kessel\r\nEND_STRUCT ;\t\r\n";
				using (BinaryWriter w = new BinaryWriter(File.Create(Path.Combine(offline, "00000001", "SUBBLK.DBT"))))
				{
					w.Write(new byte[512]);
					w.Write(0x0008FFFF);
					w.Write(deklaration.Length);
					w.Write(System.Text.Encoding.ASCII.GetBytes(deklaration));
				}
				Dbf(Path.Combine(s7, "YDBS", "00000001", "SYMLIST.DBF"), new[] { "_SKZ", "_OPIEC", "_DATATYP", "_COMMENT" }, new[] { 24, 12, 10, 40 }, new[] { "Licht", "M 10.1", "BOOL", "Licht Flur" });
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				Assert.Equal(new[] { "Kessel.Pumpe|DB.5.DBX0.0|BOOL|Pumpe an", "Kessel.Sollwert|DB.5.DBW2|INT|Sollwert Kessel", "Licht|M10.1|BOOL|Licht Flur" }, Importieren<Frm_S7_TextImport>(vdf, "SiemensStep7ToolStripMenuItem1_Click", s7, false));
			});
		}

		// Projekt -> Eigenschaften -> Schriften, Sprachen kopieren (frmSprachenKopieren, einmal geöffnet):
		// Größe und Stil der Schrift der ersten Sprache gehen an jedem Feld auf die letzte über, ihr Name
		// bleibt; gespeichert steht sie in FELDB001 als dritte Schrift (TextHöhe(2), TextPara(2) Bit 0).
		[Fact]
		public void Sprache_kopiert_die_Schrift_der_Felder()
		{
			Getrennt(ordner =>
			{
				Feld feld = ImFenster(() => GlobalFile.glbProject.fieldProperties.First(f => f.BildNr == 1 && f.getSprache(2) != null));
				ImFenster(() => { feld.setSprache(0, new System.Drawing.Font(feld.getSprache(0).FontFamily, 21f, System.Drawing.FontStyle.Bold)); return true; });
				string name = ImFenster(() => feld.getSprache(2).Name);
				frmProjektEigenschaften eigenschaften = Dialog<frmProjektEigenschaften>("ProjectPropertiesMenuToolStripMenuItem_Click");
				ImFenster(() => { eigenschaften.TabControl1.SelectedTab = eigenschaften.TabPage6; return eigenschaften.BeginInvoke(new Action(eigenschaften.btnSpracheFontKopieren.PerformClick)); });
				frmSprachenKopieren kopieren = Offen<frmSprachenKopieren>();
				ImFenster(() =>
				{
					foreach (string k in new[] { "chkFontSize", "chkFontStyle" })
						((CheckBox)kopieren.GetType().GetProperty(k, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(kopieren)).Checked = true;
					kopieren.btnOK.PerformClick();
					return true;
				});
				System.Threading.Thread.Sleep(1000);
				Assert.False(ImFenster(() => Application.OpenForms.OfType<frmSprachenKopieren>().Any(f => f.Visible)), "Sprachen kopieren öffnet zweimal");
				Assert.Equal("21 Bold " + name, ImFenster(() => feld.getSprache(2).Size + " " + feld.getSprache(2).Style + " " + feld.getSprache(2).Name));
				ImFenster(() => { eigenschaften.btnOK.PerformClick(); return true; });
				Speichern();
				byte[] b = File.ReadAllBytes(Path.Combine(ordner, "Beispiel", "FELDB001"));
				int o = Enumerable.Range(0, b.Length / 316).Select(i => i * 316).First(i => BitConverter.ToInt16(b, i) == feld.FeldNummer);
				Assert.Equal(new byte[] { 21, 1 }, new[] { b[o + 293], (byte)(b[o + 296] & 1) });
			});
		}


		// Kommunikation -> VDF, F2 in der Spalte Vorgabe (frmVDF_Vorgabe): eine INTEGER-PV der Gruppe 26 bekommt
		// die Vorgabe 1234; nach dem Speichern liest die Laufzeit sie mit der VDF (LoadVDF_Setup).
		[Fact]
		public void VDF_Vorgabe_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				ImFenster(() =>
				{
					vdf.dgvGroups.CurrentCell = vdf.dgvGroups[0, 26];
					vdf.Gruppe_Einzel[1, 3].Value = "INTEGER";
					vdf.Gruppe_Einzel.CurrentCell = vdf.Gruppe_Einzel[vdf.Gruppe_Einzel.Columns["clmVorgabe"].Index, 3];
					vdf.BeginInvoke(new Action(() => Klick(vdf, "Gruppe_Einzel_KeyDown", new KeyEventArgs(Keys.F2))));
					return true;
				});
				frmVDF_Vorgabe vorgabe = Offen<frmVDF_Vorgabe>();
				Assert.NotEmpty(Meldung()); // das Beispiel sichert die VDF (VDFSichern): der Dialog sagt es
				ImFenster(() => { vorgabe.txtVorgabe.Text = "1234"; Klick(vorgabe, "btnOK_Click"); return true; });
				// ShowDialog kehrt unter Mono erst nach dem nächsten Aufruf auf dem Fenster-Thread zurück: OK erst, wenn die Vorgabe in der Zeile steht
				Assert.True(Warten(() => ImFenster(() => Convert.ToString(vdf.Gruppe_Einzel[vdf.Gruppe_Einzel.Columns["clmVorgabe"].Index, 3].Value) == "1234"), 10), "Vorgabe steht nicht in der Zeile");
				ImFenster(() => { Klick(vdf, "btnOK_Click"); return true; });
				Speichern();

				LaufzeitLädtProjekt(ordner);
				CALROZO.ModGlobal.KanäleAnlegen();
				CALROZO.ModGlobal.LoadVDF_Setup();
				Assert.Equal(1234, CALROZO.ModGlobal.VDF[26, 3].Vorgabe);
			});
		}

		// Kommunikation -> VDF, PV-Querverweis (frmPVQuerVerweis) listet die Felder, die eine PV nutzen, mit Bild
		// und Feldnummer; Kommunikation -> Kanal-Querverweis (frmKanal_Querverweis) listet die PVs eines Kanals.
		[Fact]
		public void PV_und_Kanal_Querverweis_listen_Felder_und_PVs()
		{
			Getrennt(ordner =>
			{
				var (bild, feld, gruppe, pv) = ImFenster(() => GlobalFile.glbProject.fieldProperties.SelectMany(f => System.ComponentModel.TypeDescriptor.GetProperties(f).Cast<System.ComponentModel.PropertyDescriptor>()
					.Where(e => e.PropertyType == typeof(PVADR) && e.GetValue(f) is PVADR a && a.GR > 0).Select(e => (f.BildNr, f.FeldNummer, ((PVADR)e.GetValue(f)).GR, ((PVADR)e.GetValue(f)).PV))).First());
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				ImFenster(() =>
				{
					vdf.dgvGroups.CurrentCell = vdf.dgvGroups[0, gruppe];
					vdf.Gruppe_Einzel.CurrentCell = vdf.Gruppe_Einzel[0, pv];
					Klick(vdf, "PVQuerverweisToolStripMenuItem_Click");
					return true;
				});
				frmPVQuerVerweis quer = Offen<frmPVQuerVerweis>();
				string[] zeilen = ImFenster(() => quer.dgvEinträge.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "/" + r.Cells[1].Value + " " + r.Cells[4].Value + "/" + r.Cells[5].Value).ToArray());
				Assert.Contains(gruppe + "/" + pv + " " + bild + "/" + feld, zeilen);

				// Kanal 2 bekommt eine PV der Gruppe 26; sie steht unter seinem Knoten.
				ImFenster(() => { GlobalFile.glbProject.Kanal[1, 0] = 41; GlobalFile.glbProject.VDF[26, 7].Kopplung = 2; GlobalFile.glbProject.VDF[26, 7].GlobalName = "Abluft"; return true; });
				ImFenster(() => { Klick(Haupt, "CommunicationChannelQueryToolStripMenuItem_Click"); return true; });
				frmKanal_Querverweis kanäle = Offen<frmKanal_Querverweis>();
								TreeNode kanal = ImFenster(() => kanäle.TreeView2.Nodes.Cast<TreeNode>().Single(k => k.Text.StartsWith("[DRANETRA 2]")));
				Func<TreeNode, System.Collections.Generic.IEnumerable<TreeNode>> unter = null;
				unter = k => k.Nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(unter(n)));
				Assert.Contains(ImFenster(() => unter(kanal).Select(n => n.Text).ToArray()), t => t.StartsWith("[026/007] Abluft"));
			});
		}

		// Kommunikation -> VDF, Kanal tauschen (Frm_ChannelExChange): die Variablen der Gruppe 26 an Kanal 2 gehen
		// an Kanal 3; nach dem Speichern liest die Laufzeit sie dort (LoadVDF_Setup).
		[Fact]
		public void Kanal_tauschen_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				ImFenster(() => { foreach (int pv in new[] { 1, 2 }) { GlobalFile.glbProject.VDF[26, pv].Kopplung = 2; GlobalFile.glbProject.VDF[26, pv].VariablenTyp = 3; } return true; });
				frmVDFGruppe vdf = Dialog<frmVDFGruppe>("CommunicationVDFToolStripMenuItem_Click");
				ImFenster(() => { vdf.dgvGroups.CurrentCell = vdf.dgvGroups[0, 26]; return true; });
				Frm_ChannelExChange tausch = Dialog<Frm_ChannelExChange>(vdf, "ChannelexchangeToolStripMenuItem_Click");
				ImFenster(() =>
				{
					((NumericUpDown)typeof(Frm_ChannelExChange).GetField("nudNach", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(tausch)).Value = 3;
					((Button)tausch.AcceptButton).PerformClick();
					return true;
				});
				Assert.True(Warten(() => ImFenster(() => tausch.IsDisposed || !tausch.Visible), 10), "Kanal tauschen schließt nicht");
				ImFenster(() => { Klick(vdf, "btnOK_Click"); return true; });
				Speichern();

				LaufzeitLädtProjekt(ordner);
				CALROZO.ModGlobal.KanäleAnlegen();
				CALROZO.ModGlobal.LoadVDF_Setup();
				Assert.Equal(new[] { 3, 3 }, new[] { 1, 2 }.Select(pv => (int)CALROZO.ModGlobal.VDF[26, pv].Kopplung).ToArray());
			});
		}

		// Kommunikation -> Whitelist, Netzwerksuche (frmNetworkDeviceList): die Suche im Netz 127.0.0 findet das
		// Gerät mit FTP-Port (127.0.0.26:21); aus dem Baum gewählt, steht seine Adresse im Client der Whitelist.
		[Fact]
		public void Netzwerksuche_findet_das_Geraet_fuer_die_Whitelist()
		{
			Getrennt(ordner =>
			{
				var ftp = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Parse("127.0.0.26"), 21);
				ftp.Start();
				try
				{
					ImFenster(() => { Haupt.FrmWhitelistToolStripMenuItem_Click(Haupt, EventArgs.Empty); return true; });
					frmWhitelistEditor liste = Offen<frmWhitelistEditor>();
					ImFenster(() => { Klick(liste, "btnNewClient_Click"); return true; });
					frmNetworkDeviceList suche = Dialog<frmNetworkDeviceList>(liste, "btnGetArp_Click");
					TreeNode gerät = ImFenster(() =>
					{
						suche.txtIP1.Text = "127";
						suche.txtIP2.Text = "0";
						suche.txtIP3.Text = "0";
						Klick(suche, "btnStart_Click");
						return suche.TreeView1.Nodes.Cast<TreeNode>().SingleOrDefault(n => n.Text == "127.0.0.26");
					});
					Assert.NotNull(gerät);
					ImFenster(() => { Klick(suche, "TreeView1_AfterSelect", new TreeViewEventArgs(gerät, TreeViewAction.ByMouse)); suche.btnOK.PerformClick(); return true; });
					Assert.True(Warten(() => ImFenster(() => liste.txtIp.Text == "127.0.0.26"), 10), "Adresse kommt nicht in die Whitelist");
				}
				finally
				{
					ftp.Stop();
				}
			});
		}

		// Texte -> Linienschreiber-Köpfe (frmOption_DBHeaders): die Köpfe gehen in DBKopf.ini des Projekts und
		// seines DotNet-Ordners (eine Zeile je Kopf) und kommen beim nächsten Öffnen wieder.
		[Fact]
		public void Linienschreiber_Koepfe_schreibt_DBKopf_ini()
		{
			Getrennt(ordner =>
			{
				string projekt = Path.Combine(ordner, "Beispiel");
				Directory.CreateDirectory(Path.Combine(projekt, "DotNet"));
				frmOption_DBHeaders köpfe = Dialog<frmOption_DBHeaders>("TextLWHeadersToolStripMenuItem_Click");
				ImFenster(() => { köpfe.dgvDBHeaders[0, 0].Value = "Datum"; köpfe.dgvDBHeaders[0, 1].Value = "Kessel"; Klick(köpfe, "btnOK_Click"); return true; });
				foreach (string datei in new[] { Path.Combine(projekt, "DBKopf.ini"), Path.Combine(projekt, "DotNet", "DBKopf.ini") })
					Assert.Equal(new[] { "Datum", "Kessel", "" }, File.ReadAllLines(datei).Take(3).ToArray());
				köpfe = Dialog<frmOption_DBHeaders>("TextLWHeadersToolStripMenuItem_Click");
				Assert.Equal("Kessel", ImFenster(() => köpfe.dgvDBHeaders[0, 1].Value));
			});
		}

		// Texte -> Report (frmOption_MeldeStatistik): die Texte der Meldestatistik beginnen beim gewählten Feldtext 5;
		// der Dialog zeigt ihn, und nach dem Speichern liest die Laufzeit den Beginn aus der Projektdatei.
		[Fact]
		public void Reporttexte_Beginn_liest_die_Laufzeit()
		{
			Getrennt(ordner =>
			{
				frmOption_MeldeStatistik report = Dialog<frmOption_MeldeStatistik>("TextReportToolStripMenuItem_Click");
				frmFeldTexte texte = Dialog<frmFeldTexte>(report, "btnStatistik_Click");
				string text5 = ImFenster(() => { texte.dgvFeldTexte.CurrentCell = texte.dgvFeldTexte[0, 4]; return (string)texte.dgvFeldTexte[0, 4].Value; });
				ImFenster(() => { ((Button)texte.AcceptButton).PerformClick(); return true; });
				Assert.True(Warten(() => ImFenster(() => Equals(report.dgvStat[2, 0].Value, text5)), 10), "Report zeigt den Text nicht");
				Speichern();
				LaufzeitLädtProjekt(ordner);
				Assert.Equal(5, CALROZO.ModGlobal.Projekt.Beginn_MeldestatistikTexte);
			});
		}
	}
}
