/*
 * Lets the user export the per-language text lists in langArr to an .xlsx file. The constructor
 * adds one checked entry per non-null language, loads the last export path from VSettings.xml and
 * adds 4096 empty preview rows. In selection mode, clicking a list entry toggles its check and
 * shows that language in the grid. OK checks the path, creates the folder, saves the path and
 * starts a BackgroundWorker; its DoWork is run on the dialog thread through Invoke. bw_DoWork maps
 * the checked list positions to langArr indices through SprachIndex, and selectedFile carries the
 * target path from the dialog to the export.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.CompilerServices.ProjectData;
using static Microsoft.VisualBasic.CompilerServices.Utils;
using JalneLia;
using static JalneLia.Structs;


namespace ValvoTra
{
	public partial class frmExportTexte : System.Windows.Forms.Form
	{
		/// <summary>
		/// Indexed by array index, not by list position; null slots are languages that get no list
		/// entry.
		/// </summary>
		private List<string>[] langArr;
		/// <summary>
		/// Set by Button1_Click and OK_Button_Click; ChooseExportFileName takes its start folder
		/// from it and bw_DoWork writes to it.
		/// </summary>
		private string selectedFile;

		public frmExportTexte(List<string>[] LanguagesArray)
		{
			KeyUp += frmExportTexte_KeyUp;
			Load += frmExportTexte_Load;
			InitializeComponent();
			this.Focus();
			// At 400 pixels wide the grid, which starts at x = 392, lies outside the window;
			// RadioButton2_CheckedChanged widens the form to 634 when it is shown.
			this.Width = 400;
			this.langArr = LanguagesArray;
			// Removes the designer's placeholder item so that list positions count only non-null
			// languages.
			CheckedListBox1.Items.Clear();
			CheckedListBox1.Enabled = false;
			DataGridView1.Enabled = false;
			RadioButton1.Checked = true;

			int cnt;
			// UBound is the last index, so a three-slot array loops 0 to 2; with slot 1 null the
			// labels are Sprache1 and Sprache3.
			var loopTo = Information.UBound(LanguagesArray);
			for (cnt = 0; cnt <= loopTo; cnt++)
			{
				if (LanguagesArray[cnt] != null)
				{
					CheckedListBox1.Items.Add($"Sprache{cnt + 1}", true);
				}
			}

			// LoadExportPath returns "" when nothing is stored, which fails both tests below and
			// leaves OK disabled.
			TextBox1.Text = LoadExportPath(this);
			if (IsValidFileNameOrPath(TextBox1.Text) & TextBox1.Text.ToLower().EndsWith(".xlsx"))
			{
				OK_Button.Enabled = true;
			}
			else
			{
				OK_Button.Enabled = false;
			}
			// AllowUserToAddRows is off, so the grid starts empty; j runs 0 to 4095, giving the
			// 4096 rows the preview loop fills.
			if (DataGridView1.Rows.Count == 0)
			{
				int j = 0;
				do
				{
					DataGridView1.Rows.Add(new DataGridViewRow());
					j += 1;
				}
				while (j <= 4095);
			}
		}



		private void frmExportTexte_Load(object sender, EventArgs e)
		{
			// Replaces the designer placeholder texts with strings from GlobalFile.Language.
			Text = GlobalFile.Language.GetString("*exportTexteDialogFeldTexte");
			GroupBox1.Text = GlobalFile.Language.GetString("*exportTexteDialogGroupBox");
			RadioButton1.Text = GlobalFile.Language.GetString("*exportTexteDialogRadioButtonAlle");
			RadioButton2.Text = GlobalFile.Language.GetString("*exportTexteDialogRadioButtonSelect");
			OK_Button.Text = GlobalFile.Language.GetString("*frmVDFExcelExport_OkBtn");
			Cancel_Button.Text = GlobalFile.Language.GetString("*frmVDFExcelExport_CancelBtn");
		}

		private void OK_Button_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			if (!IsValidFileNameOrPath(TextBox1.Text))
			{
				MessageBox.Show(GlobalFile.Language.GetString("*InvalidFileName"));
				return;
			}
			// Locks the inputs while the export runs; bw_RunWorkerCompleted or the invalid-path
			// branch below unlocks them.
			OK_Button.Enabled = false;
			Cancel_Button.Enabled = false;
			TextBox1.Enabled = false;
			GroupBox1.Enabled = false;
			var bw = new BackgroundWorker();
			// 001 zeigt Fortschritt und Meldungen selbst und ruft Application.DoEvents: die Arbeit
			// läuft auf dem Thread des Dialogs (auf dem des BackgroundWorkers wartet Monos DoEvents
			// auf X-Ereignisse, und ein Dialog dort zerstört die Fenster des Editors).
			bw.DoWork += (s, a) => Invoke(new DoWorkEventHandler(bw_DoWork), s, a);
			bw.RunWorkerCompleted += bw_RunWorkerCompleted;
			selectedFile = TextBox1.Text;
			// This takes the directory part of the path. For "C:\Export\a.xlsx" that is
			// "C:\Export". A bare file name yields "", which IsValidFileNameOrPath rejects, so a
			// path without a directory separator is refused.
			int separatorPos = TextBox1.Text.LastIndexOf(Path.DirectorySeparatorChar);
			string selectedPath = separatorPos >= 0 ? TextBox1.Text.Substring(0, separatorPos) : "";
			// The .xlsx test ignores case through ToLower, so "a.XLSX" passes; a missing folder is
			// created before export.
			if (IsValidFileNameOrPath(selectedPath) && selectedFile.ToLower().EndsWith(".xlsx"))
			{
				if (!Directory.Exists(selectedPath))
					Directory.CreateDirectory(selectedPath);
			}
			else
			{
				MessageBox.Show(GlobalFile.Language.GetString("*InvalidFileName"));
				this.Cursor = Cursors.Default;
				OK_Button.Enabled = true;
				Cancel_Button.Enabled = true;
				TextBox1.Enabled = true;
				GroupBox1.Enabled = true;
				this.Cursor = Cursors.Default;
				return;
			}
			// The path is stored before the export starts, so it stays saved even if the export
			// fails.
			SaveExportPath(this, TextBox1.Text);
			bw.RunWorkerAsync();
			// The cursor is reset at once because the export runs later, when the worker thread's
			// Invoke call reaches the dialog thread.
			this.Cursor = Cursors.Default;
		}

		// Überprüft, ob potenzieller Dateinamen oder Pfad-Name sowohl aus zulässigen Zeichen besteht,
		// als auch vorhanden ist
		public bool IsValidFileNameOrPath(string name)
		{
			// Checks characters and non-emptiness only. "" passes both character loops and is
			// rejected by the length test at the end.
			if (name is null)
				return false;
			// InStr is 1-based and returns 0 when the character is absent, so > 0 means found.
			char[] charArr = Path.GetInvalidPathChars();
			foreach (char c in charArr)
			{
				if (Strings.InStr(name, c.ToString(), CompareMethod.Binary) > 0)
				{
					return false;
				}
			}
			// This checks only the text after the last separator. With no separator, -1 + 1 gives
			// index 0, so the whole string is checked.
			string fileName = name.Substring(name.LastIndexOf(Path.DirectorySeparatorChar) + 1);
			// Separators in the folder part are allowed because only the last segment is tested
			// against this stricter file-name set.
			char[] fileNameCharArr = Path.GetInvalidFileNameChars();
			foreach (char c in fileNameCharArr)
			{
				if (Strings.InStr(fileName, c.ToString(), CompareMethod.Binary) > 0)
				{
					return false;
				}
			}
			if (name.Length == 0)
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Saves whatever text is in the box, valid or not, before closing.
		/// </summary>
		private void Cancel_Button_Click(object sender, EventArgs e)
		{
			SaveExportPath(this, TextBox1.Text);
			Close();
		}

		private void RadioButton2_CheckedChanged(object sender, EventArgs e)
		{
			// Selection mode shows the grid and clears every check, so OK stays off until an entry
			// is clicked; going back to all mode checks every entry again and enables OK whenever
			// the text is non-empty.
			if (RadioButton2.Checked)
			{
				CheckedListBox1.Enabled = true;
				DataGridView1.Enabled = true;
				DataGridView1.Visible = true;
				Width = 634;
				int cnt;
				var loopTo = CheckedListBox1.Items.Count - 1;
				for (cnt = 0; cnt <= loopTo; cnt++)
				{
					CheckedListBox1.SetItemCheckState(cnt, CheckState.Unchecked);
					OK_Button.Enabled = false;
				}
			}
			else
			{
				CheckedListBox1.Enabled = false;
				DataGridView1.Enabled = false;
				DataGridView1.Visible = false;
				Width = 400;
				int cnt;
				var loopTo1 = CheckedListBox1.Items.Count - 1;
				for (cnt = 0; cnt <= loopTo1; cnt++)
				{
					CheckedListBox1.SetItemCheckState(cnt, CheckState.Checked);
				}
				if (TextBox1.Text.Length > 0)
					OK_Button.Enabled = true;
			}
		}

		/// <summary>
		/// Writes ValvoTra_Settings/ValvoTra_WindowSettings/&lt;form name&gt;/ExportPath/path into
		/// VSettings.xml under GlobalFile.SysPath.
		/// </summary>
		public void SaveExportPath(Form frm, string ExportPath)
		{
			if (frm == null)
			{
				return;
			}
			try
			{
				string sSettingsPath;
				// "C:\Sys\" is joined directly to give "C:\Sys\VSettings.xml"; otherwise
				// Path.Combine adds the separator.
				if (GlobalFile.SysPath.EndsWith("\\"))
				{
					sSettingsPath = GlobalFile.SysPath + "VSettings.xml";
				}
				else
				{
					sSettingsPath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
				}
				var xmlDocument = new XmlDocument();
				XmlNode newWindow = null;
				string windowName = string.Empty;
				windowName = frm.Name;

				// Wenn es schon eine VSettings-Datei gibt
				if (File.Exists(sSettingsPath))
				{
					xmlDocument.Load(sSettingsPath);
					// If the existing file has a different root, newWindow stays null and the file
					// is saved back without a path.
					XmlNode config = xmlDocument["ValvoTra_Settings"];
					if (config is object)
					{
						XmlNode WindowsConfig;

						// gibt es den childNode der Windowssettings
						if (config["ValvoTra_WindowSettings"] is object)
						{
							WindowsConfig = config["ValvoTra_WindowSettings"];
							if (WindowsConfig is object)
							{
								// gibt es das Fenster schon -> löschen
								if (WindowsConfig[windowName] is null)
								{
									newWindow = WindowsConfig.AppendChild(xmlDocument.CreateElement(windowName));
								}
								else
								{
									newWindow = WindowsConfig[windowName];
									// RemoveAll clears the old ExportPath, so the form node keeps
									// a single path instead of piling up copies.
									newWindow.RemoveAll();
								}
							}
						}
						else
						{
							// wenn WindowSettingschild fehlt
							WindowsConfig = config.AppendChild(xmlDocument.CreateElement("ValvoTra_WindowSettings"));
							newWindow = WindowsConfig.AppendChild(xmlDocument.CreateElement(windowName));
						}
					}
				}
				else
				{
					XmlNode config = xmlDocument.AppendChild(xmlDocument.CreateElement("ValvoTra_Settings"));
					XmlNode WindowsConfig = config.AppendChild(xmlDocument.CreateElement("ValvoTra_WindowSettings"));
					newWindow = WindowsConfig.AppendChild(xmlDocument.CreateElement(windowName));
				}
				if (newWindow is object)
				{
					XmlNode ExportPathNode = newWindow.AppendChild(xmlDocument.CreateElement("ExportPath"));
					ExportPathNode.AppendChild(xmlDocument.CreateElement("path")).InnerText = ExportPath;
				}
				// The loaded document is saved whole, so settings of other windows are kept.
				xmlDocument.Save(sSettingsPath);
			}
			catch (UnauthorizedAccessException e)
			{
				// Errors are logged and shown but not rethrown, so Cancel still closes and OK
				// still starts the export.
				ProjectData.SetProjectError(e);
				var UnauthorizedAccessException1 = e;
				GlobalFile.WriteToErrorLog(UnauthorizedAccessException1.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				var Exception1 = ex;
				GlobalFile.WriteToErrorLog(Exception1.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Follows the same element chain as SaveExportPath and returns "" on any missing node or
		/// error; errors are logged without a message.
		/// </summary>
		public string LoadExportPath(Form frm)
		{
			if (frm == null)
			{
				return "";
			}
			string returnString;
			try
			{
				string sSettingsPath;
				if (GlobalFile.SysPath.EndsWith("\\"))
				{
					sSettingsPath = GlobalFile.SysPath + "VSettings.xml";
				}
				else
				{
					sSettingsPath = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
				}

				if (File.Exists(sSettingsPath))
				{
					var xmlDocument = new XmlDocument();
					xmlDocument.Load(sSettingsPath);
					XmlNode config = xmlDocument["ValvoTra_Settings"];
					if (config is object && config["ValvoTra_WindowSettings"] is object)
					{
						XmlNode WindowsConfig = config["ValvoTra_WindowSettings"];
						// The key is the form's Name, "frmExportTexte" from the designer.
						if (WindowsConfig[frm.Name] is object)
						{
							XmlNode specificWindow = WindowsConfig[frm.Name];
							if (specificWindow is object && specificWindow["ExportPath"] is object && specificWindow["ExportPath"]["path"] is object)
							{
								returnString = specificWindow["ExportPath"]["path"].InnerText;
								return returnString;
							}
						}
					}
				}
			}
			catch (UnauthorizedAccessException e)
			{
				ProjectData.SetProjectError(e);
				var UnauthorizedAccessException1 = e;
				GlobalFile.WriteToErrorLog(UnauthorizedAccessException1.ToString());
				ProjectData.ClearProjectError();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				var Exception1 = ex;
				GlobalFile.WriteToErrorLog(Exception1.ToString());
				ProjectData.ClearProjectError();
			}
			return "";
		}

		private void Button1_Click(object sender, EventArgs e)
		{
			// Takes the typed text first so ChooseExportFileName starts in its folder and returns
			// it unchanged on cancel.
			selectedFile = TextBox1.Text;
			selectedFile = ChooseExportFileName();
			TextBox1.Text = selectedFile;
		}

		private string ChooseExportFileName()
		{
			string returnValue = string.Empty;
			string directory = "";
			// "C:\Export\a.xlsx" gives the start folder "C:\Export"; text with no backslash falls
			// back to c:\.
			int pos = selectedFile.LastIndexOf(@"\");
			if (selectedFile != "" & pos >= 0)
			{
				directory = selectedFile.Substring(0, pos);
			}
			var OpenDialog1 = new SaveFileDialog();
			OpenDialog1.Title = GlobalFile.Language.GetString("*frmImportExportDialog_ChooseImportFile");
			if (directory == "")
			{
				OpenDialog1.InitialDirectory = @"c:\";
			}
			else
			{
				OpenDialog1.InitialDirectory = directory;
			}
			OpenDialog1.Filter = "xlsx files (*.xlsx)|*.xlsx|All files (*.*)|*.*";
			OpenDialog1.FilterIndex = 1;
			OpenDialog1.CheckFileExists = false;
			OpenDialog1.CheckPathExists = true;
			OpenDialog1.OverwritePrompt = false; // Defaultmäßig wird überschrieben
			OpenDialog1.RestoreDirectory = true;
			OpenDialog1.FileName = selectedFile;
			if (OpenDialog1.ShowDialog() == DialogResult.OK)
			{
				try
				{
					returnValue = OpenDialog1.FileName;
					// A name without the extension gets it appended: "report" becomes
					// "report.xlsx", and with the "All files" filter "a.txt" becomes "a.txt.xlsx".
					if (!returnValue.ToLower().EndsWith(".xlsx"))
					{
						returnValue = returnValue + ".xlsx";
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					var exc = ex;
					MessageBox.Show($"{GlobalFile.Language.GetString("*frmImportExportDialog_CannotReadFile")}:{exc.Message}");
					ProjectData.ClearProjectError();
				}
			}
			else
			{
				returnValue = selectedFile;
			}
			return returnValue;
		}

		private void CheckedListBox1_SelectedIndexChanged(object sender, EventArgs e)
		{
			// If all mode was active, this fires RadioButton2_CheckedChanged, which clears all
			// checks, so the toggle below leaves only the clicked language checked.
			RadioButton2.Checked = true;
			CheckedListBox1.SetItemChecked(CheckedListBox1.SelectedIndex, !CheckedListBox1.GetItemChecked(CheckedListBox1.SelectedIndex));
			if (CheckedListBox1.CheckedItems.Count == 0)
			{
				OK_Button.Enabled = false;
			}
			else
			{
				OK_Button.Enabled = true;
			}
			int cnt;
			cnt = 0;
			// The selected list position must be turned into an array index, since null languages
			// have no entry.
			int langIdx = SprachIndex(CheckedListBox1.SelectedIndex);
			do
			{
				// This reads list slots 0 to 4095 of the language at the selected position. The
				// list position is mapped to the array index by skipping null array slots, since
				// null languages have no list entry.
				DataGridView1.Rows[cnt].Cells[0].Value = langArr[langIdx][cnt];
				cnt = cnt + 1;
			}
			while (cnt <= 4095);
		}

		/// <summary>
		/// Runs after bw_DoWork returns, also when the overwrite question was declined, and closes
		/// the dialog with OK.
		/// </summary>
		private void bw_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			OK_Button.Enabled = true;
			Cancel_Button.Enabled = true;
			TextBox1.Enabled = true;
			GroupBox1.Enabled = true;
			this.Cursor = Cursors.WaitCursor;
			DialogResult = DialogResult.OK;
			Close();
		}

		// The list leaves out null languages, so its position n is the n-th language of langArr
		// that is not null.
		private int SprachIndex(int position)
		{
			// For langArr = [A, null, C], position 0 gives 0 and position 1 gives 2; a position
			// past the last non-null language is returned as is.
			for (int n = 0, seen = -1; n <= Information.UBound(langArr); n++)
				if (langArr[n] != null && ++seen == position)
					return n;
			return position;
		}

		private void bw_DoWork(object sender, DoWorkEventArgs e)
		{
			// Created before the try, so a failure here is not caught by the handler below.
			var vie = new JalneLia.JalneLia(GlobalFile.Language.Sprache);

			try
			{
				var exportSelection = new List<int>();
				// The checked list positions are mapped to array indices, skipping null array
				// slots as the list does, into a list that the export call receives.
				foreach (int i in CheckedListBox1.CheckedIndices)
				{
					exportSelection.Add(SprachIndex(i));
				}

				// check if file exists, if yes show warning dialog
				if (File.Exists(selectedFile))
				{
					// An unshown TopMost form acts as owner so the question appears above this
					// TopMost dialog.
					var f = new System.Windows.Forms.Form();
					f.TopMost = true;
					var res = MessageBox.Show(f, GlobalFile.Language.GetString("*FileExistsText"), GlobalFile.Language.GetString("*FileExistsCaption"), MessageBoxButtons.OKCancel);
					// Choosing Cancel skips the export; the dialog still closes through
					// bw_RunWorkerCompleted.
					if (res == DialogResult.OK)
					{
						vie.WriteFeldtexte(selectedFile, langArr, exportSelection);
					}
				}
				else
				{
					vie.WriteFeldtexte(selectedFile, langArr, exportSelection);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				var e1 = ex;
				GlobalFile.WriteToErrorLog(e1.ToString());
				// Shows the full exception text, stack included, besides logging it.
				Interaction.MsgBox(e1.ToString(), MsgBoxStyle.OkOnly);
				ProjectData.ClearProjectError();
			}
		}

		private void frmExportTexte_KeyUp(object sender, KeyEventArgs e)
		{
			// Abbruch mit Escapetaste, also Formular beenden
			if (e.KeyCode == Keys.Escape)
			{
				// KeyPreview is on, so Escape reaches the form from any focused control.
				e.Handled = true;
				Close();
			}
		}

		private void TextBox1_TextChanged(object sender, EventArgs e)
		{
			// Also runs when the constructor sets the loaded path, since the handler is attached
			// in InitializeComponent.
			if (IsValidFileNameOrPath(TextBox1.Text) & TextBox1.Text.ToLower().EndsWith(".xlsx"))
			{
				OK_Button.Enabled = true;
			}
			else
			{
				OK_Button.Enabled = false;
			}
		}
	}
}
