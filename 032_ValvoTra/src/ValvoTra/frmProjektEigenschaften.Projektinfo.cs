/*
 * Saves part of the project-properties dialog to disk and handles that dialog's controls. The
 * default picture size is written as raw text to its own file. Target device, CALROZO edition and
 * screen resolution are merged into ProjektInfo.xml, and only the groups whose change flags are
 * set are rewritten, so other existing elements stay. The PV labels and checkboxes are paired by
 * name: the first three characters of a name are swapped, "lbl" for "chk", and each checkbox
 * follows its label's bit count. The other handlers open sub-dialogs, enable dependent controls,
 * rate the password, resize the font grid and keep one active row.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Data;
using System.IO;
using System.Xml;
using ValvoTra.My.Resources;

namespace ValvoTra
{
	public partial class frmProjektEigenschaften : System.Windows.Forms.Form
	{
		#region  private methods 

		/// <summary>
		/// Writes glbProject.defaultPictureSize as bytes in the system default encoding to
		/// "defPicSize" in the project folder; FileMode.Create replaces any earlier content.
		/// </summary>
		private void SaveDefaultPictureSize()
		{
			string fileName = System.IO.Path.Combine(GlobalFile.glbProject.Path, "defPicSize");

			System.IO.FileStream fNew = null;
			try
			{

				fNew = new System.IO.FileStream(fileName, System.IO.FileMode.Create, System.IO.FileAccess.Write);
				byte[] data = System.Text.Encoding.Default.GetBytes(GlobalFile.glbProject.defaultPictureSize);
				fNew.Write(data, 0, data.Length);
				data = null;
			}
			catch (Exception ex)
			{

				// Failures are both logged and shown to the user, and the finally block still
				// closes the stream if it was opened.
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString());
			}
			finally
			{
				if (fNew != null)
				{
					fNew.Close();
					fNew.Dispose();
					fNew = null;
				}
			}
		}

		private void SaveProjectInfo()
		{
			string XmlFileName = System.IO.Path.Combine(GlobalFile.glbProject.Path, "ProjektInfo.xml");
			// Every value starts as "-", so that is what gets stored when no device is selected or
			// the resolution input is unusable.
			string vtp = "-";
			string calrozoVersion = "-";
			string resolution = "-";
			string cpu = "-";
			string memory = "-";
			string ram = "-";
			string os = "-";
			string dotnetFramework = "-";


			try
			{
				VTP targetDevice;
				// Device fields are filled only when the selected combo item is a VTP; any other
				// item leaves them at "-".
				if (cmbZielsysteme.SelectedItem != null && (cmbZielsysteme.SelectedItem != null && cmbZielsysteme.SelectedItem is VTP))
				{
					targetDevice = (VTP) (cmbZielsysteme.SelectedItem);
					vtp = targetDevice.Name;
					cpu = targetDevice.Platform;
					memory = targetDevice.Speicher.ToString();
					ram = targetDevice.RAM.ToString();
					os = targetDevice.OS;
					dotnetFramework = targetDevice.DotNetFrameWork;
				}

				// The radio buttons are tested in this order, and if none is checked the edition
				// falls back to DotNetPro.
				if ((rdbCALROZODotNetPro.Checked == true))
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNetPro);
				}
				else if ((rdbCALROZODotNetLight.Checked == true))
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNet_Light);
				}
				else if ((rdbCALROZODotNetServer.Checked == true))
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNet_Server);
				}
				else if ((rdbCALROZODotNet_EMBEDDED_C.Checked == true))
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNet_Embedded_C);
				}
				else if ((rdbCALROZODotNetCompactPlus.Checked == true))
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNetCompactPlus);
				}
				else
				{
					calrozoVersion = Convert.ToString(CALROZO_Version.CALROZO_DotNetPro);
				}
				string xresX;
				string yresY;
				// The resolution is stored only when both boxes parse as integers. Values within
				// 1..16000 by 1..3000 are kept as typed, while out-of-range numbers such as 0 or
				// 20000 are replaced by the primary screen size. Empty or non-numeric input leaves
				// "-".
				if (txtResolutionX.Text != null && txtResolutionY.Text != null)
				{
					xresX = txtResolutionX.Text.Trim();
					yresY = txtResolutionY.Text.Trim();
					if ((xresX != string.Empty) && (yresY != string.Empty))
					{
						int intX;
						int intY;
						if ((int.TryParse(xresX, out intX) && (int.TryParse(yresY, out intY))))
						{
							if (intX > 0 && intY > 0 && intX <= 16000 && intY <= 3000)
							{
								// The two text boxes are joined with "x", so 800 and 600 give
								// "800x600".
								resolution = txtResolutionX.Text + "x" + txtResolutionY.Text;
							}
							else
							{
								resolution = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString() + "x" + System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString();
							}
						}
					}
				}

				XmlDocument xmlDoc = new XmlDocument();
				// With no resolver, loading the file does not fetch external resources such as
				// DTDs.
				xmlDoc.XmlResolver = null;
				if (File.Exists(XmlFileName) == true)
				{
					// A file that fails to load is only logged. Work goes on with whatever xmlDoc
					// holds, and the file is written over at Save.
					try
					{
						xmlDoc.Load(XmlFileName);
					}
					catch (Exception ex)
					{
						GlobalFile.WriteToErrorLog(ex.ToString());
					}
				}
				// The indexer finds the first child element named ProjektInfo; one is created and
				// appended when the document has none.
				XmlNode rootNode = xmlDoc["ProjektInfo"];
				if (rootNode == null)
				{
					rootNode = xmlDoc.CreateElement("ProjektInfo");
					xmlDoc.AppendChild(rootNode);
				}
				XmlNode node;
				// Each element is updated in place if it already exists and appended otherwise, so
				// running this again adds no duplicates.
				if (_targetDeviceChanged == true)
				{
					node = rootNode["VTP"];
					if (node != null)
					{
						node.InnerText = vtp;
					}
					else
					{
						node = xmlDoc.CreateElement("VTP");
						node.InnerText = vtp;
						rootNode.AppendChild(node);
					}
					node = rootNode["CPU"];
					if (node != null)
					{
						node.InnerText = cpu;
					}
					else
					{
						node = xmlDoc.CreateElement("CPU");
						node.InnerText = cpu;
						rootNode.AppendChild(node);
					}
					node = rootNode["Memory"];
					if (node != null)
					{
						node.InnerText = memory;
					}
					else
					{
						node = xmlDoc.CreateElement("Memory");
						node.InnerText = memory;
						rootNode.AppendChild(node);
					}
					node = rootNode["RAM"];
					if (node != null)
					{
						node.InnerText = ram;
					}
					else
					{
						node = xmlDoc.CreateElement("RAM");
						node.InnerText = ram;
						rootNode.AppendChild(node);
					}
					node = rootNode["OS"];
					if (node != null)
					{
						node.InnerText = os;
					}
					else
					{
						node = xmlDoc.CreateElement("OS");
						node.InnerText = os;
						rootNode.AppendChild(node);
					}
					node = rootNode["NET-Framework"];
					if (node != null)
					{
						node.InnerText = dotnetFramework;
					}
					else
					{
						node = xmlDoc.CreateElement("NET-Framework");
						node.InnerText = dotnetFramework;
						rootNode.AppendChild(node);
					}
				}
				if (_calrozoVersionChanged == true)
				{
					node = rootNode["CALROZO"];
					if (node != null)
					{
						node.InnerText = calrozoVersion;
					}
					else
					{
						node = xmlDoc.CreateElement("CALROZO");
						node.InnerText = calrozoVersion;
						rootNode.AppendChild(node);
					}
				}
				if (_resolutionChanged == true)
				{
					node = rootNode["Resolution"];
					if (node != null)
					{
						node.InnerText = resolution;
					}
					else
					{
						node = xmlDoc.CreateElement("Resolution");
						node.InnerText = resolution;
						rootNode.AppendChild(node);
					}
				}
				// Save replaces the whole file. Errors in this method are logged but, unlike in
				// SaveDefaultPictureSize, not shown to the user.
				xmlDoc.Save(XmlFileName);
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}
		#endregion

		#region  Event Handlers Called 

		private void cmdSprache_Click(object sender, System.EventArgs e)
		{
			// Opens the PV selection dialog with the parsed current text and mode 2; only on OK is
			// the result formatted back into the button text.
			using (var f = new frmVDFGruppe(GlobalFile.MakePVFromString(cmdSprache.Text), 2))
			{
				if (f.ShowDialog() == DialogResult.OK)
				{
					cmdSprache.Text = GlobalFile.MakeStringFromPV(f.ActualPV);
				}
			}

		}

		/// <summary>
		/// A shared handler for PV labels that edits the clicked label's own text, so one handler
		/// serves every label.
		/// </summary>
		private void PV_Click(object sender, System.EventArgs e)
		{
			if (sender is Label)
			{
				using (frmVDFGruppe f = new frmVDFGruppe(GlobalFile.MakePVFromString(((Label) sender).Text), 2))
				{
					Label lbl = (Label) sender;
					if (f.ShowDialog() == DialogResult.OK)
					{
						lbl.Text = GlobalFile.MakeStringFromPV(f.ActualPV);
					}
				}
			}

		}
		private void PVLabelTextChanged(object sender, System.EventArgs e)
		{
			if (sender is Label)
			{
				Label lbl = (Label) sender;
				// The checkbox name comes from the label name with its first three characters
				// replaced, for example "lblX" becomes "chkX"; the first control found, searching
				// child controls too, is used.
				CheckBox chk = (CheckBox) this.Controls.Find("chk" + lbl.Name.Substring(3, lbl.Name.Length - 3), true)[0];
				if (chk != null)
				{
					PVADR tmpPV = new PVADR(lbl.Text);
					// A PV with a positive bit count counts as set, so the paired checkbox mirrors
					// whether the label currently holds a usable address.
					if (tmpPV.BitAnzahl > 0)
					{
						chk.Checked = true;
					}
					else
					{
						chk.Checked = false;
					}
				}
			}
		}
		private void checkPV(object sender, System.EventArgs e)
		{
			if (sender is CheckBox)
			{
				CheckBox chk = (CheckBox) sender;
				Label lbl = (Label) this.Controls.Find("lbl" + chk.Name.Substring(3, chk.Name.Length - 3), true)[0];
				// Unchecking keeps the address but sets its bit count to 0, and that zero count is
				// what marks it as unset.
				if (chk.Checked == false)
				{
					PVADR tmpPV = new PVADR(lbl.Text);
					tmpPV.BitAnzahl = 0;
					lbl.Text = tmpPV.ToString();
				}
				else
				{
					using (frmVDFGruppe f = new frmVDFGruppe(GlobalFile.MakePVFromString(lbl.Text), 2))
					{
						if (f.ShowDialog() == DialogResult.OK)
						{
							lbl.Text = GlobalFile.MakeStringFromPV(f.ActualPV);
						}
					}
					// After the dialog, the checked state is taken again from the label, so
					// cancelling or choosing zero bits unchecks the box again.
					PVADR tmpPV = new PVADR(lbl.Text);
					if (tmpPV.BitAnzahl > 0)
					{
						chk.Checked = true;
					}
					else
					{
						chk.Checked = false;
					}
				}
			}
		}

		private void btnShortCut_Click(object sender, System.EventArgs e)
		{
			using (frmShortcuts frm = new frmShortcuts(btnShortCut.Text))
			{
				if (frm.ShowDialog() == DialogResult.OK)
				{
					btnShortCut.Text = frm.getShortcut;
				}
			}
		}

		private void chkStatusLeiste_CheckedChanged(object sender, System.EventArgs e)
		{
			// The shortcut label and button are usable only while the status bar option is on.
			if (chkStatusLeiste.Checked == true)
			{
				lblShortCut.Enabled = true;
				btnShortCut.Enabled = true;
			}
			else
			{
				lblShortCut.Enabled = false;
				btnShortCut.Enabled = false;
			}
		}

		private void chkOhneStatusleiste_CheckedChanged(object sender, System.EventArgs e)
		{
			// "Without status bar" overrides the status bar option. Clearing it enables the
			// shortcut controls again only if chkStatusLeiste is still checked.
			if (chkOhneStatusleiste.Checked == true)
			{
				chkStatusLeiste.Enabled = false;
				lblShortCut.Enabled = false;
				btnShortCut.Enabled = false;
			}
			else
			{
				chkStatusLeiste.Enabled = true;
				if (chkStatusLeiste.Checked == true)
				{
					lblShortCut.Enabled = true;
					btnShortCut.Enabled = true;
				}
			}
		}

		private void chkHide_CheckedChanged(object sender, System.EventArgs e)
		{
			if (chkHide.Checked == true)
			{
				txtSysPass.UseSystemPasswordChar = true;
			}
			else
			{
				txtSysPass.UseSystemPasswordChar = false;
			}
		}

		private void chkBerechtigungen_Click(object sender, System.EventArgs e)
		{
			My.MyProject.Forms.frmBerechtigungen.ShowDialog();
		}

		private void txtSysPass_TextChanged(object sender, System.EventArgs e)
		{
			// Strength 0 shows 1. Levels 1 to 4 show level times 20, so 3 shows 60, and 5 shows
			// 99. Any other value leaves the bar and label as they were.
			int retVal = PasswordMeter.getPasswordStrength(txtSysPass.Text);
			if (retVal == 0)
			{
				prgPasswordStrength.Value = 1;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdVeryWeak");
				lblSafety.ForeColor = Color.DarkRed;
			}
			else if (retVal == 1)
			{
				prgPasswordStrength.Value = retVal * 20;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdWeak");
				lblSafety.ForeColor = Color.Red;
			}
			else if (retVal == 2)
			{
				prgPasswordStrength.Value = retVal * 20;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdMedium");
				lblSafety.ForeColor = Color.DarkOrange;
			}
			else if (retVal == 3)
			{
				prgPasswordStrength.Value = retVal * 20;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdMedium");
				lblSafety.ForeColor = Color.Orange;
			}
			else if (retVal == 4)
			{
				prgPasswordStrength.Value = retVal * 20;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdSafe");
				lblSafety.ForeColor = Color.Green;
			}
			else if (retVal == 5)
			{
				prgPasswordStrength.Value = 99;
				lblSafety.Text = GlobalFile.Language.GetString("*PwdVerySafe");
				lblSafety.ForeColor = Color.DarkGreen;
			}
		}

		private void nudSprachen_ValueChanged(object sender, System.EventArgs e)
		{
			Int32 old = dgvFonts.RowCount;
			// Setting RowCount adds or drops rows at the end; shrinking needs no further work.
			dgvFonts.RowCount = Convert.ToInt32(nudSprachen.Value);
			if (nudSprachen.Value > old)
			{
				// Only the new rows are filled. Going from 2 to 4 fills rows 2 and 3 with the
				// headers "Language 3" and "Language 4" and the font from RemoteZusatz at the same
				// index.
				for (Int32 i = old; i <= dgvFonts.RowCount - 1; i++)
				{
					dgvFonts.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + (i + 1).ToString();
					if (dgvFonts.Columns["clmSchrift"] != null)
					{
						dgvFonts["clmSchrift", i].Value = GlobalFile.glbProject.RemoteZusatz[i];
					}
				}
			}
		}

		private void btnTempOrdner_Click(object sender, System.EventArgs e)
		{
			FolderBrowserDialog tmpDlg = new FolderBrowserDialog();
			tmpDlg.Description = GlobalFile.Language.GetString("*chooseTempFolder");
			// The folder dialog starts at the path currently in the text box, and the box is
			// changed only on OK.
			tmpDlg.SelectedPath = txtTempOrdner.Text;

			if (tmpDlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				txtTempOrdner.Text = tmpDlg.SelectedPath;
			}
		}

		/// <summary>
		/// Same pattern as the temp folder button, but for the log folder text box.
		/// </summary>
		private void Button1_Click_1(System.Object sender, System.EventArgs e)
		{
			FolderBrowserDialog tmpDlg = new FolderBrowserDialog();
			tmpDlg.Description = GlobalFile.Language.GetString("*chooseLogFolder");
			tmpDlg.SelectedPath = txtLogOrdner.Text;

			if (tmpDlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				txtLogOrdner.Text = tmpDlg.SelectedPath;
			}
		}
		private void dgvFonts_CellContentClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
			// Clicks with column index -1 are ignored.
			if (e.ColumnIndex > -1)
			{
				if (dgvFonts.Columns[e.ColumnIndex].Name == "clmActive")
				{
					// Setting the clicked row to true and all others to false makes the clmActive
					// column act like a radio group.
					for (Int32 i = 0; i <= dgvFonts.RowCount - 1; i++)
					{
						if (i == e.RowIndex)
						{
							dgvFonts[e.ColumnIndex, i].Value = true;
						}
						else
						{
							dgvFonts[e.ColumnIndex, i].Value = false;
						}
					}
				}
			}

		}
		#endregion

	}

}
