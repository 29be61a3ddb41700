using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;

namespace ValvoTra
{
	/// <summary>
	/// Felder und Ereignisse des Whitelist-Editors: je Client (Alias, IP- oder MAC-Adresse, aktiv)
	/// die Rechte N (keine), R (lesen) und W (schreiben) für jede der 256 VDF-Gruppen und jeden
	/// Dienst. Die Rechte stehen als Farbe in den Gruppenrastern; ein Doppelklick schaltet die
	/// gewählten Gruppen weiter. Gespeichert wird verschlüsselt in Whitelist.CFG, wie die Laufzeit sie liest.
	/// </summary>
	public partial class frmWhitelistEditor
	{
		private System.ComponentModel.IContainer components;
		private static frmWhitelistEditor CurrentInstance;
		private readonly Color ColorNoRights = Color.FromArgb(255, 192, 192);
		private readonly Color ColorReadOnly = Color.FromArgb(255, 255, 160);
		private readonly Color ColorReadWrite = Color.FromArgb(192, 255, 192);
		private Dictionary<string, claClient> ldicClients = new Dictionary<string, claClient>();
		private DataTable ldtClients = new DataTable();
		private string strOldName = string.Empty;
		private string lstrTrennzeichen = ";";
		private string lstrPath = string.Empty;
		private string lstrFilename = "Whitelist.CFG";
		private bool NoSave;

		public frmWhitelistEditor()
		{
			FormClosing += frmWhitelistEditor_FormClosing;
			HelpRequested += frmWhitelistEditor_HelpRequested;
			Load += frmWhitelistEditor_Load;
			Resize += frmWhitelistEditor_Resize;
			InitializeComponent();
			// OK, Abbrechen und das Kontextmenü der Rechte: ihre Deklarationen hängen keine Ereignisse an.
			btnOK.Click += btnOK_Click;
			btnClose.Click += btnClose_Click;
			miWhiteListOff.Click += miWhiteListOff_Click;
			miWhiteListRead.Click += miWhiteListRead_Click;
			miWhiteListReadWrite.Click += miWhiteListReadWrite_Click;
		}

		/// <summary>
		/// Schreibt alle Clients als XML (Projekt, Clients) in eine Zeile, durch EncryptString mit dem
		/// Schlüssel von cla3des (er verschlüsselt nicht, siehe dort). Jeder Client trägt dazu die Attribute,
		/// die cWhiteList.ReadClients der Laufzeit liest: IP4, Enabled, Name und AccessLevel, je Dienst
		/// (0 ISO, 1 Modbus, 2 TCP/IP, 3 SNMP, 4 BACnet, 7 Web, 9 CALLARO) das höchste Recht seiner Gruppen.
		/// </summary>
		public void SaveClients()
		{
			StringBuilder sb = new StringBuilder();
			using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
			{
				w.WriteStartElement("WHITELIST");
				w.WriteStartElement("PROJECT");
				w.WriteElementString("NAME", GlobalFile.glbProject.Projectname);
				w.WriteElementString("LOGDENIED", Chk_LogDenied.Checked.ToString());
				w.WriteEndElement();
				foreach (claClient c in ldicClients.Values)
				{
					w.WriteStartElement("Client");
					w.WriteAttributeString("IP4", c.Address);
					w.WriteAttributeString("Enabled", c.Active.ToString());
					w.WriteAttributeString("AccessLevel", string.Concat(new[] { c.IsoServer, c.ModBusTcpServer, c.CalrozoServer, c.SnmpServer, c.BACNETServer, "", "", c.WebServer, "", c.CALLAROServer }.Select(r => r.Contains("W") ? 'W' : r.Contains("R") ? 'R' : 'N')));
					w.WriteAttributeString("Name", c.AliasName);
					w.WriteAttributeString("Username", string.Empty);
					w.WriteAttributeString("Passwort", string.Empty);
					w.WriteAttributeString("MAC_Adresse", string.Empty);
					w.WriteElementString("Aliasname", c.AliasName);
					w.WriteElementString("Address", c.Address);
					w.WriteElementString("Active", c.Active.ToString());
					w.WriteElementString("WebServer", c.WebServer);
					w.WriteElementString("CalrozoServer", c.CalrozoServer);
					w.WriteElementString("IsoServer", c.IsoServer);
					w.WriteElementString("ModBusTcpServer", c.ModBusTcpServer);
					w.WriteElementString("SnmpServer", c.SnmpServer);
					w.WriteElementString("BACNETServer", c.BACNETServer);
					w.WriteElementString("CALLAROServer", c.CALLAROServer);
					w.WriteEndElement();
				}
				w.WriteEndElement();
			}
			Directory.CreateDirectory(lstrPath);
			File.WriteAllText(Path.Combine(lstrPath, lstrFilename), GlobalFile.EncryptString(sb.ToString()) + Environment.NewLine);
		}

		// Doppelklick: die gewählten Gruppen eines Rasters von N über R nach W und wieder N.
		private void Rechte_Weiterschalten(DataGridView grid)
		{
			foreach (DataGridViewCell c in grid.SelectedCells)
			{
				Color neu = c.Style.BackColor == ColorNoRights ? ColorReadOnly : c.Style.BackColor == ColorReadOnly ? ColorReadWrite : ColorNoRights;
				c.Style.BackColor = neu;
				c.Style.SelectionBackColor = neu;
			}
		}

		private void dgvWeb_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvWeb); }
		private void dgvCALROZO_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvCALROZO); }
		private void dgvISO_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvISO); }
		private void dgvModBusTCP_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(DGVModbusTCP); }
		private void dgvSnmp_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvSNMP); }
		private void dgvBACNET_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvBacnet); }
		private void dgvCALLARO_DoubleClick(object sender, EventArgs e) { Rechte_Weiterschalten(dgvCALLARO); }

		// Beim Verlassen einer Zelle werden die Rechte in den Client übernommen.
		private void dgvWeb_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvCALROZO_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvISO_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvModBusTCP_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvSnmp_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvBACNET_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }
		private void dgvCALLARO_CellLeave(object sender, DataGridViewCellEventArgs e) { SaveActData(); }

		// Die Auswahl zeigt die Farbe der Rechte; die Gruppe steht im Tooltip.
		private void Auswahl_Zeigen(DataGridView grid)
		{
			if (grid.CurrentCell != null)
				grid.CurrentCell.ToolTipText = GlobalFile.glbProject.GruppenNamen[grid.CurrentCell.RowIndex * 16 + grid.CurrentCell.ColumnIndex];
		}

		private void dgvWeb_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvWeb); }
		private void dgvCALROZO_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvCALROZO); }
		private void dgvISO_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvISO); }
		private void dgvModBusTCP_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(DGVModbusTCP); }
		private void dgvSnmp_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvSNMP); }
		private void dgvBACNET_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvBacnet); }
		private void dgvCALLARO_SelectionChanged(object sender, EventArgs e) { Auswahl_Zeigen(dgvCALLARO); }

		private void dgvClients_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex >= 0 && dgvClients.Rows[e.RowIndex].Cells[0].Value != null)
			{
				SaveActData();
				strOldName = dgvClients.Rows[e.RowIndex].Cells[0].Value.ToString();
				ShowClient(strOldName);
			}
		}

		private void txtName_Leave(object sender, EventArgs e)
		{
			SaveActData();
			strOldName = txtName.Text.Trim();
		}

		// Zeigt, ob die Adresse eine IP- oder eine MAC-Adresse ist.
		private void txtIp_TextChanged(object sender, EventArgs e)
		{
			string a = txtIp.Text.Trim();
			lblAdressHelp.ForeColor = GlobalFile.IsMACID(a) || System.Net.IPAddress.TryParse(a, out _) ? SystemColors.ControlText : Color.Red;
		}

		private void txtIp_GotFocus(object sender, EventArgs e)
		{
			txtIp.SelectAll();
		}

		private void txtIp_LostFocus(object sender, EventArgs e)
		{
			SaveActData();
		}

		private void chkWhiteClientAktiv_CheckedChanged(object sender, EventArgs e)
		{
			SaveActData();
			UpdateClients();
		}

		private void tcServer_SelectedIndexChanged(object sender, EventArgs e)
		{
			SaveActData();
		}

		private void TabControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			SaveActData();
		}

		private void TabPage1_Click(object sender, EventArgs e)
		{
		}

		// Reiter der Dienste: ein abgeschalteter Dienst wird grau beschriftet.
		private void tcServer_DrawItem(object sender, DrawItemEventArgs e)
		{
			TabPage p = tcServer.TabPages[e.Index];
			e.DrawBackground();
			TextRenderer.DrawText(e.Graphics, p.Text, tcServer.Font, e.Bounds, p.Enabled ? SystemColors.ControlText : SystemColors.GrayText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
		}

		private void scMain_SplitterMoved(object sender, SplitterEventArgs e)
		{
			frmWhitelistEditor_Resize(null, null);
		}

		// Verteilt die 16 Spalten der Gruppenraster auf die verfügbare Breite.
		private void frmWhitelistEditor_Resize(object sender, EventArgs e)
		{
			foreach (DataGridView grid in new[] { dgvWeb, dgvCALROZO, dgvISO, DGVModbusTCP, dgvSNMP, dgvBacnet, dgvCALLARO })
			{
				if (grid.ColumnCount == 0) continue;
				int w = Math.Max(20, (grid.ClientSize.Width - 2) / grid.ColumnCount);
				foreach (DataGridViewColumn c in grid.Columns) c.Width = w;
			}
		}

		private void SaveSplitterWidth(string name)
		{
			Interaction.SaveSetting("ValvoTra", "Splitter", name, scMain.SplitterDistance.ToString());
		}

		private void LoadSplitterWidth(string name)
		{
			if (int.TryParse(Interaction.GetSetting("ValvoTra", "Splitter", name, ""), out int d) && d > 0 && d < scMain.Width)
				scMain.SplitterDistance = d;
		}

		// Übernimmt eine Adresse aus der Netzwerksuche.
		private void btnGetArp_Click(object sender, EventArgs e)
		{
			using (frmNetworkDeviceList f = new frmNetworkDeviceList())
				if (f.ShowDialog() == DialogResult.OK && !string.IsNullOrEmpty(f.PublicIP))
					txtIp.Text = f.PublicIP;
		}

		private void chkBACNETServer_CheckedChanged(object sender, EventArgs e)
		{
			// Der BACnet-Server braucht den globalen VDF-Speicher.
			if (chkBACNETServer.Checked) chkVDFGlobalmemory.Checked = true;
		}

		private void btn_Web_Click(object sender, EventArgs e)
		{
			new frmOption_HTML().ShowDialog();
		}

		private void btn_SNMP_Eigenschaften_Click(object sender, EventArgs e)
		{
			frmSnmpKonfigurator f = new frmSnmpKonfigurator();
			f.SetPath(lstrPath);
			f.ShowDialog();
		}

		private void btn_SNMPTrap_Eigenschaften_Click(object sender, EventArgs e)
		{
			new frm_SNMP_TRAPServer_Properties().ShowDialog();
		}

		// Der BACnet-Server hat keine eigenen Einstellungen im Editor; er läuft mit denen der Laufzeit.
		private void btn_BACNET_Eigenschaften_Click(object sender, EventArgs e)
		{
		}
	}
}
