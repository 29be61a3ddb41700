/*
 * Drives the options part of the project properties dialog. Event handlers enable or disable
 * dependent controls, and fill combo boxes from the target system ini file, the project's database
 * connections and a style folder. Other handlers open helper dialogs or sample text files in
 * notepad. Several handlers only set change flags (_targetDeviceChanged, _resolutionChanged,
 * _calrozoVersionChanged, _fieldStyleChanged), which this form shares as state. SetCALROZOSettings
 * always ends by calling SetLogStatus, so the log controls follow whichever edition radio button
 * is checked.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.IO;
using System.Drawing;
using System.Security.Principal;
using System.Diagnostics.CodeAnalysis;
namespace ValvoTra
{
	public partial class frmProjektEigenschaften : Form
	{
		private void dgvFonts_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			// Acts only when the edited cell in clmActive is the current cell and its value is
			// false; the VB comparison handles the boxed cell value. If the column does not exist,
			// the first test stops the check.
			if (dgvFonts.Columns["clmActive"] != null && e.ColumnIndex == dgvFonts.Columns["clmActive"].Index && dgvFonts.CurrentCell != null && object.ReferenceEquals(dgvFonts[e.ColumnIndex, e.RowIndex], dgvFonts.CurrentCell) == true && Operators.ConditionalCompareObjectEqual(dgvFonts.CurrentCell.Value, false, false))
			{
				// Writing Value raises CellValueChanged again, but the value is then true, so the
				// condition fails and the handler does not recurse.
				dgvFonts.CurrentCell.Value = true;
			}
		}

		private void txtChangeLog_Click(object sender, System.EventArgs e)
		{
			frmProjectChangeLog frmProjectChangeLog = new frmProjectChangeLog();
			frmProjectChangeLog.ShowDialog();
			// A form shown with ShowDialog is not disposed when it closes, so it is disposed here
			// explicitly.
			frmProjectChangeLog.Dispose();
		}

		/// <summary>
		/// If none of the five edition radio buttons is checked, no control's Enabled state changes
		/// and only SetLogStatus runs. The Pro/Server/Embedded and Light branches enable chkUseSSL
		/// but keep its previous Checked value.
		/// </summary>
		private void SetCALROZOSettings()
		{
			// The constant makes this branch hold exactly when Compact Plus is checked. That
			// branch forces SSL off and enables chkFB.
			const bool DUNS_MODE = true;

			//Diese Funktion bestimmt, welche Checkboxen aktiv sind. Default-Wert ist: Alle sollen aktiv sein. Je nach ausgewählter
			//CALROZO-Version sind manche Checkboxen allerdings nicht verfügbar
			if (DUNS_MODE == rdbCALROZODotNetCompactPlus.Checked)
			{
				chkFB.Enabled = true;
				chkAdminTool.Enabled = true;
				chkRezeptur.Enabled = true;
				chkProtokollierung.Enabled = true;
				chkVDFRemanent.Enabled = true;
				chkHideMouse.Enabled = true;
				chkWindowMode.Enabled = true;
				nudSprachen.Enabled = true;
				chkOhneStatusleiste.Enabled = true;
				chkUseSSL.Checked = false;
				chkUseSSL.Enabled = false;
			}
			else if (rdbCALROZODotNetPro.Checked || rdbCALROZODotNetServer.Checked || rdbCALROZODotNet_EMBEDDED_C.Checked)
			{
				chkFB.Enabled = true;
				chkAdminTool.Enabled = true;
				chkRezeptur.Enabled = true;
				chkProtokollierung.Enabled = true;
				chkVDFRemanent.Enabled = true;
				chkHideMouse.Enabled = true;
				chkWindowMode.Enabled = true;
				nudSprachen.Enabled = true;
				chkOhneStatusleiste.Enabled = true;
				chkUseSSL.Enabled = true;
			}
			else if (rdbCALROZODotNetLight.Checked)
			{
				// Light is the only edition that disables the FB and admin tool options.
				chkFB.Enabled = false;
				chkAdminTool.Enabled = false;
				chkRezeptur.Enabled = true;
				chkProtokollierung.Enabled = true;
				chkVDFRemanent.Enabled = true;
				chkHideMouse.Enabled = true;
				chkWindowMode.Enabled = true;
				nudSprachen.Enabled = true;
				chkOhneStatusleiste.Enabled = true;
				chkUseSSL.Enabled = true;
			}

			SetLogStatus();
		}

		private void dgvFonts_KeyDown(object sender, KeyEventArgs e)
		{
			// Delete clears the clmSchrift cell of the current row, whichever column is current.
			if (e.KeyCode == Keys.Delete)
			{
				if (dgvFonts.CurrentCell != null)
				{
					dgvFonts[dgvFonts.Columns["clmSchrift"].Index, dgvFonts.CurrentCell.RowIndex].Value = string.Empty;
				}
			}
			else if (e.KeyCode == Keys.Return && dgvFonts.CurrentCell != null && dgvFonts.CurrentCell.ColumnIndex == dgvFonts.Columns["clmSchrift"].Index)
			{
				FontDialog fDlg = new FontDialog();
				if (fDlg.ShowDialog() == DialogResult.OK)
				{
					// Only the font name is stored; size and style chosen in the dialog are
					// dropped.
					dgvFonts.CurrentCell.Value = fDlg.Font.Name;
				}
			}
		}

		/// <summary>
		/// Each ini line is split on ';' and needs at least 9 fields. Fields 0, 7, 1 (as integer)
		/// and 2 to 6 go to the VTP constructor in that order. The display name is field 8 plus the
		/// language index; with index 2 a line needs 11 fields and parts[10] is used, otherwise the
		/// name stays empty.
		/// </summary>
		private void loadVTP()
		{
			this._vtp = GlobalFile.GetVTPInfo();
			if ((File.Exists(Path.Combine(GlobalFile.SysPath, "VZielsysteme.ini"))))
			{
				// The user-defined entry is added first, so it sits at index 0 as a plain string
				// rather than a VTP.
				this.cmbZielsysteme.Items.Add(GlobalFile.Language.GetString("*frmProjectWizard_userdefined"));

				StreamReader sr = null;
				try
				{
					sr = new StreamReader(Path.Combine(GlobalFile.SysPath, "VZielsysteme.ini"));

					// Peek returns -1 at end of stream, which ends the loop.
					while (sr.Peek() > -1)
					{
						string zeile = sr.ReadLine();
						var parts = zeile.Split(';');
						if ((parts.Length >= 9))
						{
							string displayName = string.Empty;
							if (parts.Length > 8 + (int)GlobalFile.Language.Sprache)
							{
								displayName = parts[8 + (int)GlobalFile.Language.Sprache];
							}
							// A non-numeric field 1 makes ToInteger throw; the catch then stops
							// reading, and the entries added before that line remain in the list.
							this.cmbZielsysteme.Items.Add(new VTP(parts[0], parts[7], Conversions.ToInteger(parts[1]), parts[2], parts[3], parts[4], parts[5], parts[6], displayName));
						}
					}
				}
				catch (Exception ex)
				{
					GlobalFile.WriteToErrorLog(ex.ToString());
					Interaction.MsgBox(ex.ToString());
				}
				finally
				{
					if (sr != null)
					{
						sr.Close();
						sr.Dispose();
						sr = null;
					}
				}
			}
		}

		/// <summary>
		/// Only a selected VTP updates resolution and edition; the user-defined string entry skips
		/// that part, yet _targetDeviceChanged is still set.
		/// </summary>
		private void TargetDeviceChanged(object sender, System.EventArgs e)
		{
			if (sender is ComboBox)
			{
				ComboBox cob = (ComboBox)sender;
				if (cob.SelectedItem != null && cob.SelectedItem is VTP)
				{
					VTP vtp = (VTP)cob.SelectedItem;
					// This flag is true only while the resolution text boxes are written from the
					// device.
					this._resolutionChangedByTargetDevice = true;
					if (vtp.Auflösung != null && string.Compare(vtp.Auflösung, string.Empty) != 0)
					{
						// A value such as "800x600" gives 800 and 600. Each half is parsed on its
						// own, so an unparseable half leaves its text box unchanged, and an
						// uppercase 'X' gives one part and changes nothing.
						string[] parts = vtp.Auflösung.Split('x');
						if ((parts != null) && parts.Length == 2)
						{
							int x;
							if (int.TryParse(parts[0], out x))
							{
								this.txtResolutionX.Text = x.ToString();
							}

							int y;
							if (int.TryParse(parts[1], out y))
							{
								this.txtResolutionY.Text = y.ToString();
							}
						}
					}
					this._resolutionChangedByTargetDevice = false;
					switch (vtp.CALROZO)
					{
						case VTP.CALROZOTyp.VC_COMPACT_PLUS:
							this.rdbCALROZODotNetCompactPlus.Checked = true;
							break;
						case VTP.CALROZOTyp.VC_PRO:
							this.rdbCALROZODotNetPro.Checked = true;
							break;
						case VTP.CALROZOTyp.VC_COMPACT:
							this.rdbCALROZODotNetLight.Checked = true;
							break;
						case VTP.CALROZOTyp.VC_SERVER:
							this.rdbCALROZODotNetServer.Checked = true;
							break;
						case VTP.CALROZOTyp.VC_EMBEDDED_C:
							this.rdbCALROZODotNet_EMBEDDED_C.Checked = true;
							break;
						// An unknown edition type falls back to Pro.
						default:
							this.rdbCALROZODotNetPro.Checked = true;
							break;
					}
					vtp = null;
				}
				cob = null;

				this._targetDeviceChanged = true;
			}
		}

		private void ResolutionChanged(object sender, System.EventArgs e)
		{
			this._resolutionChanged = true;
		}

		/// <summary>
		/// Records the change and recomputes which options the new edition allows.
		/// </summary>
		private void CALROZOVersionChanged(object sender, System.EventArgs e)
		{
			this._calrozoVersionChanged = true;
			SetCALROZOSettings();
		}

		private void GetDBConnection()
		{
			try
			{
				// The empty first entry stands for no database.
				this.cmbSysLogDB.Items.Add(string.Empty);

				if (GlobalFile.glbProject.dbConnections != null && GlobalFile.glbProject.dbConnections.Count > 0)
				{
					// Count holds the last valid index, hence the <= in the loop.
					int Count = GlobalFile.glbProject.dbConnections.Count - 1;
					int i = 0;
					for (i = 0; i <= Count; i++)
					{
						// Null connections are skipped, so when any are null the combo indices no
						// longer line up with dbConnections indices.
						if (GlobalFile.glbProject.dbConnections[i] != null)
						{
							this.cmbSysLogDB.Items.Add(GlobalFile.glbProject.dbConnections[i].ToString());
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Errors are only logged; no message is shown.
				GlobalFile.WriteToErrorLog(ex.ToString());
				
			}
		}

		private void rdbLOG_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			SetLogStatus();
		}

		private void chkLOG_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			SetLogStatus();
		}

		private void SetLogStatus()
		{
			// Here only Pro counts for this flag, unlike the constant in SetCALROZOSettings. It
			// gates the MGD log format, while the database log option needs Compact Plus, Pro or
			// Server.
			bool DUNS_MODE = this.rdbCALROZODotNetPro.Checked;
			bool V3_MODE = this.rdbCALROZODotNetCompactPlus.Checked || this.rdbCALROZODotNetPro.Checked || this.rdbCALROZODotNetServer.Checked;

			if (this.chkSystemLog.Checked || this.chkBedienerLog.Checked)
			{
				this.rdbLOGASCII.Enabled = true;

				if (DUNS_MODE)
				{
					this.rdbLOGMGD.Enabled = true;
				}
				else
				{
					this.rdbLOGMGD.Enabled = false;
				}

				if (V3_MODE)
				{
					this.rdbLOGDBConnection.Enabled = true;
				}
				else
				{
					this.rdbLOGDBConnection.Enabled = false;
				}

				// With Light selected and the database radio still checked, that radio is
				// disabled, and so are the combo and the folder controls.
				if (this.rdbLOGDBConnection.Checked)
				{
					if (V3_MODE)
					{
						this.cmbSysLogDB.Enabled = true;
					}
					else
					{
						this.cmbSysLogDB.Enabled = false;
					}
					this.txtLogOrdner.Enabled = false;
					this.Label17.Enabled = false;
					this.Button1.Enabled = false;
				}
				else
				{
					this.cmbSysLogDB.Enabled = false;
					this.txtLogOrdner.Enabled = true;
					this.Label17.Enabled = true;
					this.Button1.Enabled = true;
				}
			}
			else
			{
				this.rdbLOGASCII.Enabled = false;
				this.rdbLOGMGD.Enabled = false;
				this.rdbLOGDBConnection.Enabled = false;
				this.cmbSysLogDB.Enabled = false;
				this.txtLogOrdner.Enabled = false;
				this.Label17.Enabled = false;
				this.Button1.Enabled = false;
			}
		}

		/// <summary>
		/// Index 0 is the default style entry, so file i lands at combo index i + 1. For files
		/// a.xml and b.xml with project style "B", index becomes 2. The match ignores case and the
		/// last match wins. A missing folder or no match selects 0.
		/// </summary>
		private void loadStyles(string path)
		{
			string[] files = null;
			try
			{
				this.cmbStyle.Items.Add(GlobalFile.Language.GetString("*CALLARODefaultFieldStyle"));

				int index = -1;
				if ((path != null && string.Compare(path, string.Empty) != 0) && Directory.Exists(path))
				{
					files = Directory.GetFiles(path);
					if ((files != null && files.Length > 0))
					{
						this.cmbStyle.BeginUpdate();
						int Upper = files.Length - 1;
						int i = 0;
						for (i = 0; i <= Upper; i++)
						{
							this.cmbStyle.Items.Add(Path.GetFileNameWithoutExtension(files[i]));
							if (GlobalFile.glbProject.fieldStyle != null && !string.IsNullOrEmpty(GlobalFile.glbProject.fieldStyle) && string.Compare(Path.GetFileNameWithoutExtension(files[i]), GlobalFile.glbProject.fieldStyle, true) == 0)
							{
								index = i + 1;
							}
						}
						this.cmbStyle.EndUpdate();
					}
				}
				if (index >= 0 && index < this.cmbStyle.Items.Count)
				{
					this.cmbStyle.SelectedIndex = index;
				}
				else
				{
					this.cmbStyle.SelectedIndex = 0;
				}
				// Reset after SelectedIndex is set: if cmbStyle_SelectedIndexChanged handles the
				// combo, selecting would set the flag, and the initial load should not count as a
				// change.
				this._fieldStyleChanged = false;
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				files = null;
			}
		}

		private void cmbStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			this._fieldStyleChanged = true;
		}

		/// <summary>
		/// Opens the style dialog in load mode. On OK it selects the first combo item whose text
		/// equals the chosen style's name, ignoring case. If none matches, the selection stays as
		/// it was.
		/// </summary>
		private void btnStyle_Click(object sender, System.EventArgs e)
		{
			frmStyles frm = null;
            CALLAROFieldStyle selectedStyle = null;
            try
			{
				frm = new frmStyles(StyleDialogMode.loadStyle);
				DialogResult res = frm.ShowDialog();
				if (res == DialogResult.OK)
				{
					selectedStyle = frm.selectedFieldStyle;
					if (selectedStyle != null)
					{
						int Upper = this.cmbStyle.Items.Count - 1;
						int i = 0;
						for (i = 0; i <= Upper; i++)
						{
							if (this.cmbStyle.Items[i] != null && string.Compare(this.cmbStyle.Items[i].ToString(), selectedStyle.Name, true) == 0)
							{
								this.cmbStyle.SelectedIndex = i;
								break;
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				selectedStyle = null;
				if (frm != null)
				{
					frm.Dispose();
					frm = null;
				}
			}
		}

		private void btnSprachEingabe_Click(object sender, System.EventArgs e)
		{
			// The sample file is created only if missing; either way it is then opened in notepad.
			// If the Dotnet folder does not exist, the FileStream constructor throws, and nothing
			// here catches it.
			string sDatei = Path.Combine(GlobalFile.glbProject.Path, "Dotnet\\speech.txt");
			if ((File.Exists(sDatei) == false))
			{
				FileStream output = new FileStream(sDatei, FileMode.Create, FileAccess.Write);
				string buffer = string.Empty;
				buffer = buffer + @"0:zaubern:logincommand//um das ganze zu aktivieren, ansonsten leer lassen" + "\r\n";
				buffer = buffer + @"1:sprache aus:logoutcommand//um das ganze zu deaktivieren, ansonsten leer lassen" + "\r\n";
				buffer = buffer + @"2:logintime:logintime=-1//wie lange gilt das ?" + "\r\n";
				buffer = buffer + @"3:BILD 1 : Picture 1 //Springt zu Bild 1" + "\r\n";
				buffer = buffer + @"4:Automatik:0/255/0/1=1" + "\r\n";
				buffer = buffer + @"5:Hand Aus:0/255/0/1=0" + "\r\n";
				buffer = buffer + @"6:Halbe Kraft:0/255/0/16=127" + "\r\n";
				buffer = buffer + @"7:Alles Aus:0/255/0/16=0" + "\r\n";
				buffer = buffer + @"50:SCADA exit:Exit" + "\r\n";
				// Encoding.Unicode is UTF-16 little-endian, and GetBytes writes no byte order
				// mark.
				byte[] utf32charset = System.Text.Encoding.Unicode.GetBytes(buffer.ToCharArray(), 0, buffer.Length);
				output.Write(utf32charset, 0, utf32charset.Length);
				output.Close();

				Interaction.MsgBox(GlobalFile.Language.GetString("*Project_Properties_SpeechRecognition_NewFile"), MsgBoxStyle.OkOnly, null);
			}
			// Quotes keep a path with spaces as a single notepad argument; Shell returns without
			// waiting for notepad.
			sDatei = "notepad.exe \"" + sDatei + "\"";
			Interaction.Shell(sDatei, AppWinStyle.NormalFocus, false);
		}

		private void Button2_Click_1(System.Object sender, System.EventArgs e)
		{
			frmSprachenKopieren frmSprachen = new frmSprachenKopieren();

			frmSprachen.ShowDialog();
		}

		private void Button2_Click_2(System.Object sender, System.EventArgs e)
		{
			// Same create-if-missing and open-in-notepad steps as the speech file, with GSM
			// receive sample lines.
			string sDatei = Path.Combine(GlobalFile.glbProject.Path, "Dotnet\\GSM_RECEIVE.txt");
			if ((File.Exists(sDatei) == false))
			{
				
				FileStream output = new FileStream(sDatei, FileMode.Create, FileAccess.Write);
				string buffer = string.Empty;
				buffer = buffer + @"0:0123456789:ok:0/255/0/1=1//Kommentar" + "\r\n";
				buffer = buffer + @"1:0123456789:allesaus:254/255/0/16=4711//Kommentar" + "\r\n";
				buffer = buffer + @"2:0123456789:allesan:254/255/0/16=3434//Kommentar" + "\r\n";
				byte[] utf32charset = System.Text.Encoding.Unicode.GetBytes(buffer.ToCharArray(), 0, buffer.Length);
				output.Write(utf32charset, 0, utf32charset.Length);
				output.Close();

				Interaction.MsgBox(GlobalFile.Language.GetString("*Project_Properties_GSM_RECEIVE_NewFile"), MsgBoxStyle.OkOnly, null);
			}
			sDatei = "notepad.exe \"" + sDatei + "\"";
			Interaction.Shell(sDatei, AppWinStyle.NormalFocus, false);
		}

		/// <summary>
		/// The list button, confirmation text box and its label follow the checkbox together.
		/// </summary>
		private void frmOption_chk_GSM_Receive_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			if (frmOption_chk_GSM_Receive.Checked)
			{
				Btn_GSM_Liste.Enabled = true;
				txtGSM_MODEM_confirmation.Enabled = true;
				Label36.Enabled = true;
			}
			else
			{
				Btn_GSM_Liste.Enabled = false;
				txtGSM_MODEM_confirmation.Enabled = false;
				Label36.Enabled = false;
			}
		}

		private void Button2_Click_4(object sender, System.EventArgs e)
		{
			// Passes null sender and arguments to the main form's menu handler.
			GlobalFile.frmMain0.FrmWhitelistToolStripMenuItem_Click(null, null);
		}

		/// <summary>
		/// Both handlers keep chkInfoTextePlusGlobalNamen unchecked while chkInfoTexte is
		/// unchecked, so checking it then is undone at once.
		/// </summary>
		private void chkInfoTextePlusGlobalNamen_CheckedChanged(object sender, System.EventArgs e)
		{
			if (chkInfoTexte.Checked == false)
			{
				chkInfoTextePlusGlobalNamen.Checked = false;
			}
		}

		private void chkInfoTexte_CheckedChanged(object sender, System.EventArgs e)
		{
			if (chkInfoTexte.Checked == false)
			{
				chkInfoTextePlusGlobalNamen.Checked = false;
			}
		}
	}
}
