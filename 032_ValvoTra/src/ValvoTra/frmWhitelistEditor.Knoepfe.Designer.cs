using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmWhitelistEditor : System.Windows.Forms.Form
	{
		private void btnAllAus_Click(object sender, EventArgs e)
		{
			int i = 0;
			do {
				int j = i / 16;
				int c = i % 16;
				if (tcServer.SelectedIndex == 1) {
					dgvWeb.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvWeb.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 2) {
					dgvCALROZO.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvCALROZO.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 3) {
					dgvISO.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvISO.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 4) {
					DGVModbusTCP.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					DGVModbusTCP.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 5) {
					dgvSNMP.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvSNMP.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 6) {
					dgvBacnet.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvBacnet.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				} else if (tcServer.SelectedIndex == 7) {
					dgvCALLARO.Rows[j].Cells[c].Style.BackColor = ColorNoRights;
					dgvCALLARO.Rows[j].Cells[c].Style.SelectionBackColor = ColorNoRights;
				}
				i = (i + 1);
			} while (i <= 255);
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void btnExportClient_Click(object sender, EventArgs e)
		{
			System.IO.StreamWriter lobjWriter;
			if (dgvClients.RowCount > 0) {
				sfdExport.Filter = "CSV|*.csv";
				sfdExport.Title = GlobalFile.Language.GetString("*btnWhiteListExport");
				if (sfdExport.ShowDialog() != DialogResult.OK) return;
				if (Operators.CompareString(sfdExport.FileName, "", false) != 0) {
					lobjWriter = new System.IO.StreamWriter(sfdExport.FileName);
					string lstrLine = "\"" + GlobalFile.Language.GetString("*btnWhiteNameAlias") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*btnWhiteAddress") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*WhiteClientAktiv") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_HTML_Aktiv") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_TCPIPServer_Aktiv") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_Iso over TCP SERVER") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_MODBUS_SERVER") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_SNMP_SERVER") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_BACNET_SERVER") + "\"" + lstrTrennzeichen + " \"" + GlobalFile.Language.GetString("*Project_Properties_CALLARO_SERVER") + "\"";
					lobjWriter.WriteLine(lstrLine);

					foreach (claClient lclaClient in ldicClients.Values) {
						lstrLine = "";
						lstrLine = "\"" + lclaClient.AliasName + "\"" + lstrTrennzeichen + " \"" + lclaClient.Address + "\"" + lstrTrennzeichen + " \"" + lclaClient.Active + "\"" + lstrTrennzeichen + " \"" + lclaClient.WebServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.CalrozoServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.IsoServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.ModBusTcpServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.SnmpServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.BACNETServer + "\"" + lstrTrennzeichen + " \"" + lclaClient.CALLAROServer + "\"";
						lobjWriter.WriteLine(lstrLine);
					}
					lobjWriter.Close();
				}
			}
		}

		private void btnImportClient_Click(object sender, EventArgs e)
		{
			System.IO.StreamReader lobjReader;
			string lstrLine;
			int lintStart;
			int lintEnde;

			try {
				ofdImport.Filter = "CSV|*.csv";
				ofdImport.Title = GlobalFile.Language.GetString("*btnWhiteListImport");
				if (ofdImport.ShowDialog() != DialogResult.OK) return;
				if (Operators.CompareString(ofdImport.FileName, "", false) != 0) {
					lobjReader = new System.IO.StreamReader(ofdImport.FileName);
					lstrLine = lobjReader.ReadLine();
					if (!lobjReader.EndOfStream) {
						lstrLine = lobjReader.ReadLine();
					}
					while (lstrLine != null) {
						try {
							lintStart = (lstrLine.IndexOf('\"') + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen);
							string lstrAliasName = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrAddress = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							bool lblnActive = Convert.ToBoolean(lstrLine.Substring((lintStart), lintEnde - lintStart - 1));
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrWebServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrCalrozoServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrIsoServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrModBusTcpServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrSnmpServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.IndexOf(lstrTrennzeichen, (lintStart));
							string lstrBACNETServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);
							lintStart = (lstrLine.IndexOf('\"', lintEnde + 2) + 1);
							lintEnde = lstrLine.Length;
							string lstrCALLAROServer = lstrLine.Substring((lintStart), lintEnde - lintStart - 1);

							if (ldicClients.ContainsKey(lstrAliasName)) {
								bool lblnInhalt = false;
								while (!lblnInhalt) {
									lstrAliasName = lstrAliasName + "(Kopie)";
									if (!ldicClients.ContainsKey(lstrAliasName)) {
										lblnInhalt = true;
									}
								}
							}
							claClient lclaClient = new claClient();

							lclaClient.AliasName = lstrAliasName;
							lclaClient.Address = lstrAddress;
							lclaClient.Active = lblnActive;
							lclaClient.WebServer = lstrWebServer;
							lclaClient.CalrozoServer = lstrCalrozoServer;
							lclaClient.IsoServer = lstrIsoServer;
							lclaClient.ModBusTcpServer = lstrModBusTcpServer;
							lclaClient.SnmpServer = lstrSnmpServer;
							lclaClient.BACNETServer = lstrBACNETServer;
							lclaClient.CALLAROServer = lstrCALLAROServer;

							ldicClients.Add(lstrAliasName, lclaClient);
							System.Data.DataRow ldtrClients = ldtClients.NewRow();
							ldtrClients["Client"] = lstrAliasName;
							ldtClients.Rows.Add(ldtrClients);

						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception ex1 = ex;
							ProjectData.ClearProjectError();
						}
						lstrLine = lobjReader.ReadLine();
					}
					lobjReader.Close();
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void miWhiteListOff_Click(object sender, EventArgs e)
		{
			if (tcServer.SelectedIndex == 1) {
				foreach (DataGridViewTextBoxCell lcell in dgvWeb.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 2) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALROZO.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 3) {
				foreach (DataGridViewTextBoxCell lcell in dgvISO.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 4) {
				foreach (DataGridViewTextBoxCell lcell in DGVModbusTCP.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 5) {
				foreach (DataGridViewTextBoxCell lcell in dgvSNMP.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 6) {
				foreach (DataGridViewTextBoxCell lcell in dgvBacnet.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			} else if (tcServer.SelectedIndex == 7) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALLARO.SelectedCells) {
					lcell.Style.BackColor = ColorNoRights;
					lcell.Style.SelectionBackColor = ColorNoRights;
				}
			}
		}

		private void miWhiteListRead_Click(object sender, EventArgs e)
		{
			if (tcServer.SelectedIndex == 1) {
				foreach (DataGridViewTextBoxCell lcell in dgvWeb.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 2) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALROZO.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 3) {
				foreach (DataGridViewTextBoxCell lcell in dgvISO.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 4) {
				foreach (DataGridViewTextBoxCell lcell in DGVModbusTCP.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 5) {
				foreach (DataGridViewTextBoxCell lcell in dgvSNMP.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 6) {
				foreach (DataGridViewTextBoxCell lcell in dgvBacnet.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			} else if (tcServer.SelectedIndex == 7) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALLARO.SelectedCells) {
					lcell.Style.BackColor = ColorReadOnly;
					lcell.Style.SelectionBackColor = ColorReadOnly;
				}
			}
		}

		private void miWhiteListReadWrite_Click(object sender, EventArgs e)
		{
			if (tcServer.SelectedIndex == 1) {
				foreach (DataGridViewTextBoxCell lcell in dgvWeb.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 2) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALROZO.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 3) {
				foreach (DataGridViewTextBoxCell lcell in dgvISO.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 4) {
				foreach (DataGridViewTextBoxCell lcell in DGVModbusTCP.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 5) {
				foreach (DataGridViewTextBoxCell lcell in dgvSNMP.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 6) {
				foreach (DataGridViewTextBoxCell lcell in dgvBacnet.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			} else if (tcServer.SelectedIndex == 7) {
				foreach (DataGridViewTextBoxCell lcell in dgvCALLARO.SelectedCells) {
					lcell.Style.BackColor = ColorReadWrite;
					lcell.Style.SelectionBackColor = ColorReadWrite;
				}
			}
		}

		private void btnNewClient_Click(object sender, EventArgs e)
		{
			try {
				SaveActData();
				ClearAllFields();
				strOldName = "";
				if (ldicClients.Count == 0) {
					tcServer.Enabled = true;
				}
				claClient lclaClient = new claClient();
				string lstrClientName = GlobalFile.Language.GetString("*New") + " " + ldtClients.Rows.Count;
				if (ldicClients.ContainsKey(lstrClientName)) {
					lstrClientName = lstrClientName + "_";
					if (ldicClients.ContainsKey(lstrClientName)) {
						lstrClientName = lstrClientName + "_";
					}
					if (ldicClients.ContainsKey(lstrClientName)) {
						lstrClientName = lstrClientName + "_";
					}
				}
				lclaClient.AliasName = lstrClientName;
				ldicClients.Add(lclaClient.AliasName, lclaClient);
				System.Data.DataRow ldtrClients = ldtClients.NewRow();
				ldtrClients["Client"] = lclaClient.AliasName;
				ldtClients.Rows.Add(ldtrClients);
				for (int i = 1; i <= dgvClients.RowCount; i++) {
					if (Operators.CompareString(dgvClients.Rows[i - 1].Cells[0].Value.ToString(), lclaClient.AliasName, false) == 0) {
						dgvClients.CurrentCell = dgvClients.Rows[i - 1].Cells[0];
						break;
					}
				}
				strOldName = lclaClient.AliasName;
				tcServer.SelectedIndex = 0;
				txtName.Text = lclaClient.AliasName;
				txtName.Focus();
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void btnDeleteClient_Click(object sender, EventArgs e)
		{
			try {
				if (dgvClients.RowCount > 0) {
					if (Interaction.MsgBox(GlobalFile.Language.GetString("*btnWhiteListDeleteClient") + "?", MsgBoxStyle.YesNo, GlobalFile.Language.GetString("*Delete")) == MsgBoxResult.Yes) {
						string lstrClientName = dgvClients.CurrentCell.Value.ToString();
						if (ldicClients.ContainsKey(lstrClientName)) {
							ldicClients.Remove(lstrClientName);
							strOldName = "";
							dgvClients.Rows.Remove(dgvClients.CurrentRow);
						}
						try {
							foreach (DataGridViewRow lrow in dgvClients.SelectedRows) {
								lrow.Selected = false;
							}
						} catch (Exception ex) {
							ProjectData.SetProjectError(ex);
							Exception ex1 = ex;
							ProjectData.ClearProjectError();
						}
						ClearAllFields();
						if (dgvClients.RowCount > 0) {
							ShowClient(dgvClients.Rows[0].Cells[0].Value.ToString());
						} else {
							tcServer.SelectedIndex = 0;
							tcServer.Enabled = false;
						}
					}
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void btnCopyClient_Click(object sender, EventArgs e)
		{
			try {
				if (dgvClients.RowCount > 0) {
					SaveActData();
					claClient lclaClientLast = ldicClients[txtName.Text.Trim()];
					claClient lclaClientNew = new claClient();
					lclaClientNew.AliasName = lclaClientLast.AliasName + "(Kopie)";
					lclaClientNew.Address = lclaClientLast.Address;
					lclaClientNew.Active = lclaClientLast.Active;
					lclaClientNew.WebServer = lclaClientLast.WebServer;
					lclaClientNew.CalrozoServer = lclaClientLast.CalrozoServer;
					lclaClientNew.IsoServer = lclaClientLast.IsoServer;
					lclaClientNew.ModBusTcpServer = lclaClientLast.ModBusTcpServer;
					lclaClientNew.SnmpServer = lclaClientLast.SnmpServer;
					lclaClientNew.BACNETServer = lclaClientLast.BACNETServer;
					lclaClientNew.CALLAROServer = lclaClientLast.CALLAROServer;
					ldicClients.Add(lclaClientNew.AliasName, lclaClientNew);
					System.Data.DataRow ldtrClients = ldtClients.NewRow();
					ldtrClients["Client"] = lclaClientNew.AliasName;
					ldtClients.Rows.Add(ldtrClients);

					for (int i = 1; i <= dgvClients.RowCount; i++) {
						if (Operators.CompareString(dgvClients.Rows[i - 1].Cells[0].Value.ToString(), lclaClientNew.AliasName, false) == 0) {
							dgvClients.CurrentCell = dgvClients.Rows[i - 1].Cells[0];
							break;
						}
					}

					strOldName = lclaClientNew.AliasName;
					tcServer.SelectedIndex = 0;
					ShowClient(strOldName);
					txtName.Focus();
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
			try {
				foreach (DataGridViewRow lrow in dgvClients.SelectedRows) {
					lrow.Selected = false;
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void UpdateClients()
		{
			try {
				for (int i = 1; i <= dgvClients.RowCount; i++) {
					if (ldicClients.ContainsKey(dgvClients.Rows[i - 1].Cells[0].Value.ToString())) {
						claClient lclaClient = ldicClients[dgvClients.Rows[i - 1].Cells[0].Value.ToString()];
						if (lclaClient.Active) {
							dgvClients.Rows[i - 1].Cells[0].Style.BackColor = System.Drawing.Color.FromArgb(210, 255, 210);
						} else {
							dgvClients.Rows[i - 1].Cells[0].Style.BackColor = System.Drawing.Color.White;
						}
					}
				}
				dgvClients.Refresh();
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex1 = ex;
				ProjectData.ClearProjectError();
			}
		}
	}
}
