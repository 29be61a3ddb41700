/*
 * Drives a dialog that finds fields by name, number or type, either in the whole project or in the
 * picture that was current when the dialog loaded, and lists the hits in a grid. Load translates
 * captions, fills the type list and restores the last scope and checkbox choices from
 * VSettings.xml. Restoring those choices fires the CheckedChanged handlers, which enable the
 * matching inputs and the search button. A search builds one text row per hit plus match icons,
 * and clicking a row parses that text back into picture and field numbers to open and select the
 * field. Closing writes the choices back to the same file.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;

namespace ValvoTra
{
	public partial class frmSearchField
	{
		/// <summary>
		/// Copies the three checkbox states into flags, which search uses both to filter fields and
		/// to show or hide the match columns.
		/// </summary>
		private void btnSearch_Click(object sender, EventArgs e)
		{
			bool byName = false;
			bool byNumber = false;
			bool byType = false;
			if (chkName.Checked)
			{
				byName = true;
			}
			if (chkNummer.Checked)
			{
				byNumber = true;
			}
			if (chkTyp.Checked)
			{
				byType = true;
			}
			// The grid is emptied first, so the hit count shown afterwards covers only this
			// search.
			dgvMatches.Rows.Clear();
			// Picture scope is used only when rdbPicture is checked, so with neither radio button
			// selected the whole project is searched.
			if (rdbPicture.Checked)
			{
				search(byName, byNumber, byType, fullProject: false);
			}
			else
			{
				search(byName, byNumber, byType, fullProject: true);
			}
		}

		private void frmSearchField_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Form layout is stored before the search choices, and both run on every close,
			// including a close by Escape.
			GlobalFile.SaveFormState(this, "");
			SaveSettings();
		}

		private void frmSearchField_KeyUp(object sender, KeyEventArgs e)
		{
			// KeyPreview is set in the designer, so these keys reach the form even while a child
			// control has focus.
			if (e.KeyCode == Keys.Escape)
			{
				Close();
			}
			if (e.KeyCode == Keys.F1)
			{
				GlobalFile.CallHelp(this, 2145);
			}
			if (e.KeyCode == Keys.Return)
			{
				// PerformClick raises Click only when the button can be selected, so Return does
				// nothing while no criterion is checked and the button is disabled.
				btnSearch.PerformClick();
			}
		}

		private void frmSearchField_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			// Both icons are scaled to 16 by 16 pixels once here and then reused for every match
			// cell.
			imgMatch = new Bitmap(Resources.button_ok, 16, 16);
			imgNoMatch = new Bitmap(Resources._24_em_cross, 16, 16);
			Text = GlobalFile.Language.GetString(Text);
			// Translation reaches only top-level controls and their direct children, which covers
			// every control the designer nests. Column headers are not controls, so they get their
			// own loop below.
			foreach (Control control in Controls)
			{
				control.Text = GlobalFile.Language.GetString(control.Text);
				foreach (Control childControl in control.Controls)
				{
					childControl.Text = GlobalFile.Language.GetString(childControl.Text);
				}
			}
			int lastColumn = dgvMatches.ColumnCount - 1;
			for (int i = 0; i <= lastColumn; i++)
			{
				dgvMatches.Columns[i].HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvMatches.Columns[i].HeaderCell.Value));
			}
			// The picture is captured once at load. If it is null, picture scope cannot be chosen
			// and search skips the picture branch.
			currentPicture = GlobalFile.frmMain0.currentPicture;
			if (currentPicture == null)
			{
				rdbPicture.Enabled = false;
			}
			// search compares Feld.ToString with the selected item text, so a type filter hits
			// only where these translated names equal that string.
			ComboBox.ObjectCollection items = cmbType.Items;
			items.Add(GlobalFile.Language.GetString("*field_type_formfarbschalter"));
			items.Add(GlobalFile.Language.GetString("*field_type_schalter"));
			items.Add(GlobalFile.Language.GetString("*field_type_bitschalter"));
			items.Add(GlobalFile.Language.GetString("*field_type_dezimal"));
			items.Add(GlobalFile.Language.GetString("*field_type_analogbalken"));
			items.Add(GlobalFile.Language.GetString("*field_type_meldetext"));
			items.Add(GlobalFile.Language.GetString("*field_type_menu"));
			items.Add(GlobalFile.Language.GetString("*field_type_menüschalter"));
			items.Add(GlobalFile.Language.GetString("*field_type_aufruf"));
			items.Add(GlobalFile.Language.GetString("*field_type_applikationende"));
			items.Add(GlobalFile.Language.GetString("*field_type_asciistring"));
			items.Add(GlobalFile.Language.GetString("*field_type_linienanimation"));
			items.Add(GlobalFile.Language.GetString("*field_type_taster"));
			items.Add(GlobalFile.Language.GetString("*field_type_proformat"));
			items.Add(GlobalFile.Language.GetString("*field_type_liniendiagramm"));
			items.Add(GlobalFile.Language.GetString("*field_type_symbolanimation"));
			items.Add(GlobalFile.Language.GetString("*field_type_bildformat"));
			items.Add(GlobalFile.Language.GetString("*field_type_tastentransfer"));
			items.Add(GlobalFile.Language.GetString("*field_type_protokollblock"));
			items.Add(GlobalFile.Language.GetString("*field_type_kreiszeiger"));
			items.Add(GlobalFile.Language.GetString("*field_type_zeit"));
			items.Add(GlobalFile.Language.GetString("*field_type_datum"));
			items.Add(GlobalFile.Language.GetString("*field_type_tabelle"));
			items.Add(GlobalFile.Language.GetString("*field_type_bezeichnung"));
			items.Add(GlobalFile.Language.GetString("*field_type_media"));
			items.Add(GlobalFile.Language.GetString("*field_type_meldestatistik"));
			items.Add(GlobalFile.Language.GetString("*field_rezept"));
			items.Add(GlobalFile.Language.GetString("*field_reports"));
			items.Add(GlobalFile.Language.GetString("*field_rezept_rezeptladen"));
			items.Add(GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"));
			items.Add(GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"));
			items.Add(GlobalFile.Language.GetString("*field_report_text"));
			items.Add(GlobalFile.Language.GetString("*field_report_db"));
			items.Add(GlobalFile.Language.GetString("*field_type_linienschreiber"));
			items.Add(GlobalFile.Language.GetString("*field_type_skala"));
			items.Add(GlobalFile.Language.GetString("*field_type_dbdataprovider"));
			items.Add(GlobalFile.Language.GetString("*field_type_logview"));
			items.Add(GlobalFile.Language.GetString("*field_type_systemfeld"));
			items.Add(GlobalFile.Language.GetString("*field_type_chart"));
			items.Add(GlobalFile.Language.GetString("*field_type_timeline"));
			items.Add(GlobalFile.Language.GetString("*Container_Instanz"));
			items.Add(GlobalFile.Language.GetString("*Makro"));
			items = null;
			// Sorting is switched on after filling, so users see the list in alphabetical order
			// for the current language, not in this order.
			cmbType.Sorted = true;
			// Runs last, so restored checkbox states fire their CheckedChanged handlers against
			// controls that are already built.
			LoadSettings();
		}

		private void search(bool byName, bool byNumber, bool byType, bool fullProject)
		{
			// Only the match columns for criteria in use are visible; the text column always
			// shows.
			dgvMatches.Columns["clmNameMatch"].Visible = byName;
			dgvMatches.Columns["clmNumberMatch"].Visible = byNumber;
			dgvMatches.Columns["clmTypeMatch"].Visible = byType;
			if (fullProject)
			{
				foreach (Feld fieldProperty in GlobalFile.glbProject.fieldProperties)
				{
					// A field is listed when any checked criterion hits. In project scope the name
					// test is a case-insensitive substring test, so "pump" finds "Pump1". The
					// number test compares with Val of the text box, which reads the leading
					// number: "12abc" looks for 12, and an empty box looks for 0.
					if (((byName && fieldProperty.FeldName != null && fieldProperty.FeldName.ToLower().Contains(txtName.Text.ToLower())) || (byNumber && fieldProperty.FeldNummer == Conversion.Val(txtNumber.Text))) || (Conversions.ToBoolean(byType) && Conversions.ToBoolean(Operators.CompareObjectEqual(fieldProperty.ToString(), cmbType.SelectedItem, TextCompare: false))))
					{
						dgvMatches.Rows.Add();
						// Builds "<picture label>: <BildNr>, <field label>: <FeldNummer>".
						// dgvMatches_CellMouseClick parses this exact layout by its colons and
						// comma.
						string rowText = string.Concat(checked(GlobalFile.Language.GetString("*Picture_Generell") + ": " + fieldProperty.BildNr.ToString() + ", " + GlobalFile.Language.GetString("*Feldnummer") + ": " + fieldProperty.FeldNummer.ToString()));
						if (fieldProperty.FeldName != null && fieldProperty.FeldName.Length > 0)
						{
							// The name is appended in quotes with no separator, for example ...:
							// 12"Pump1".
							rowText = rowText + "\"" + fieldProperty.FeldName + "\"";
						}
						// The new row is addressed as the last row, Rows.Count - 1.
						dgvMatches[0, checked(dgvMatches.Rows.Count - 1)].Value = rowText;
						if (byName)
						{
							// The icon marks only an exact case-insensitive name match. In project
							// scope a substring hit such as "Pump1" for "pump" is listed but shows
							// the cross icon.
							if (fieldProperty.FeldName != null && Operators.CompareString(fieldProperty.FeldName.ToLower(), txtName.Text.ToLower(), TextCompare: false) == 0)
							{
								dgvMatches[1, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
							}
							else
							{
								dgvMatches[1, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
							}
						}
						if (byNumber)
						{
							if (fieldProperty.FeldNummer == Conversion.Val(txtNumber.Text))
							{
								dgvMatches[2, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
							}
							else
							{
								dgvMatches[2, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
							}
						}
						// Leaves the type cell empty when the type is not searched; that column is
						// hidden in that case anyway.
						if (!byType)
						{
							continue;
						}
						if (Operators.ConditionalCompareObjectEqual(fieldProperty.ToString(), cmbType.SelectedItem, TextCompare: false))
						{
							dgvMatches[3, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
						}
						else
						{
							dgvMatches[3, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
						}
					}
				}
			}
			else if (currentPicture != null)
			{
				// foreach casts each control of the picture to Feld, so this picture's Controls
				// must hold only Feld instances.
				foreach (Feld control in currentPicture.MyPicture.Controls)
				{
					// In picture scope the name test needs exact case-insensitive equality, unlike
					// the substring test used for the whole project, so "pump" does not find
					// "Pump1" here.
					if ((byName && control.FeldName != null && Operators.CompareString(control.FeldName.ToLower(), txtName.Text.ToLower(), TextCompare: false) == 0) || (byNumber && control.FeldNummer == Conversion.Val(txtNumber.Text)) || (Conversions.ToBoolean(byType) && Conversions.ToBoolean(Operators.CompareObjectEqual(control.ToString(), cmbType.SelectedItem, TextCompare: false))))
					{
						dgvMatches.Rows.Add();
						string rowText = string.Concat(checked(GlobalFile.Language.GetString("*Picture_Generell") + ": " + control.BildNr.ToString() + ", " + GlobalFile.Language.GetString("*Feldnummer") + ": " + control.FeldNummer.ToString()));
						if (control.FeldName != null && control.FeldName.Length > 0)
						{
							rowText = rowText + "\"" + control.FeldName + "\"";
						}
						dgvMatches[0, checked(dgvMatches.Rows.Count - 1)].Value = rowText;
						if (byName)
						{
							if (control.FeldName != null && Operators.CompareString(control.FeldName.ToLower(), txtName.Text.ToLower(), TextCompare: false) == 0)
							{
								dgvMatches[1, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
							}
							else
							{
								dgvMatches[1, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
							}
						}
						if (byNumber)
						{
							if (control.FeldNummer == Conversion.Val(txtNumber.Text))
							{
								dgvMatches[2, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
							}
							else
							{
								dgvMatches[2, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
							}
						}
						if (!byType)
						{
							continue;
						}
						if (Operators.ConditionalCompareObjectEqual(control.ToString(), cmbType.SelectedItem, TextCompare: false))
						{
							dgvMatches[3, checked(dgvMatches.Rows.Count - 1)].Value = imgMatch;
						}
						else
						{
							dgvMatches[3, checked(dgvMatches.Rows.Count - 1)].Value = imgNoMatch;
						}
					}
				}
			}
			// Caption shows the hit count. It is 0 when nothing matched or when picture scope was
			// chosen with no current picture.
			grpMatches.Text = checked(dgvMatches.Rows.Count.ToString() + " " + GlobalFile.Language.GetString("*frmSearchField_lblMatches"));
		}

		private void setSearchButtonStatus()
		{
			// Search is allowed while at least one criterion is checked; each CheckedChanged
			// handler below calls this after toggling its own input.
			if ((chkName.Checked | chkNummer.Checked) || chkTyp.Checked)
			{
				btnSearch.Enabled = true;
			}
			else
			{
				btnSearch.Enabled = false;
			}
		}

		private void chkName_CheckedChanged(object sender, EventArgs e)
		{
			txtName.Enabled = chkName.Checked;
			setSearchButtonStatus();
		}

		private void chkNummer_CheckedChanged(object sender, EventArgs e)
		{
			txtNumber.Enabled = chkNummer.Checked;
			setSearchButtonStatus();
		}

		private void chkTyp_CheckedChanged(object sender, EventArgs e)
		{
			cmbType.Enabled = chkTyp.Checked;
			setSearchButtonStatus();
		}

		private void dgvMatches_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			// Clicks on the header row, whose index is -1, are ignored.
			if (e.RowIndex <= -1)
			{
				return;
			}
			string rowText = Conversions.ToString(dgvMatches[0, e.RowIndex].Value);
			if (rowText == null)
			{
				return;
			}
			// The picture number is read from the text between the first colon and the first comma
			// of the row text built in search.
			int bildNr = Conversions.ToInteger(checked(rowText.Substring(checked(rowText.IndexOf(":") + 1), rowText.IndexOf(",") - rowText.IndexOf(":"))));
			if (rowText.Contains("\""))
			{
				// Cutting at the first quote drops the appended name, so a colon inside a field
				// name cannot mislead the LastIndexOf below. For example, ...: 12"A:B" becomes
				// ...: 12.
				rowText = Strings.Left(rowText, checked(Strings.InStr(1, rowText, "\"", CompareMethod.Binary) - 1));
			}
			int feldNr = 0;
			try
			{
				// Text after the last colon, such as " 12", gives field 12. If parsing fails, the
				// error is cleared and feldNr stays 0.
				feldNr = Conversions.ToInteger(checked(rowText.Substring(checked(rowText.LastIndexOf(":") + 1), checked(rowText.Length - rowText.LastIndexOf(":") - 1))));
			}
			catch (Exception projectError)
			{
				ProjectData.SetProjectError(projectError);
				ProjectData.ClearProjectError();
			}
			// Asks the main form for the picture with this number from the project file. SetFeld
			// selects the field with autoscroll and is skipped when no form comes back.
			FrmBild frmBild = GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, bildNr);
			frmBild?.SetFeld(feldNr, autoscroll: true);
		}

		private void dgvMatches_GotFocus(object sender, EventArgs e)
		{
			// The form stays half transparent while the grid has focus; LostFocus restores full
			// opacity.
			base.Opacity = 0.5;
		}

		private void dgvMatches_LostFocus(object sender, EventArgs e)
		{
			base.Opacity = 1.0;
		}

		private void LoadSettings()
		{
			// Settings share VSettings.xml under ValvoTra_Settings with other sections; only
			// FieldSearch_Settings is read here.
			string path = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			try
			{
				if (File.Exists(path))
				{
					XmlDocument xmlDocument = new XmlDocument();
					// With a null XmlResolver the parser fetches no external DTD or entity.
					xmlDocument.XmlResolver = null;
					xmlDocument.Load(path);
					XmlNode xmlNode = xmlDocument["ValvoTra_Settings"];
					if (xmlNode != null && xmlNode["FieldSearch_Settings"] != null)
					{
						XmlNode xmlNode2 = xmlNode["FieldSearch_Settings"];
						// Each value must parse as a byte from 0 to 255; a missing or unparsable
						// entry leaves the designer default. SearchRange 0 selects picture scope,
						// and any other value selects project scope.
						if (xmlNode2["SearchRange"] != null && byte.TryParse(xmlNode2["SearchRange"].InnerText, out var result))
						{
							if (result == 0)
							{
								rdbPicture.Checked = true;
							}
							else
							{
								rdbProject.Checked = true;
							}
						}
						if (xmlNode2["FieldName"] != null && byte.TryParse(xmlNode2["FieldName"].InnerText, out result))
						{
							// Any nonzero value checks the box, which through CheckedChanged also
							// enables its input.
							chkName.Checked = result != 0;
						}
						if (xmlNode2["FieldNumber"] != null && byte.TryParse(xmlNode2["FieldNumber"].InnerText, out result))
						{
							chkNummer.Checked = result != 0;
						}
						if (xmlNode2["FieldType"] != null && byte.TryParse(xmlNode2["FieldType"].InnerText, out result))
						{
							chkTyp.Checked = result != 0;
						}
					}
				}
			}
			catch (UnauthorizedAccessException projectError)
			{
				ProjectData.SetProjectError(projectError);
				UnauthorizedAccessException ex = projectError;
				// Read errors are only logged, so the dialog opens with its defaults and no
				// message.
				GlobalFile.WriteToErrorLog(ex.ToString());
				ProjectData.ClearProjectError();
			}
			catch (Exception projectError2)
			{
				ProjectData.SetProjectError(projectError2);
				Exception ex2 = projectError2;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void SaveSettings()
		{
			// Only the FieldSearch_Settings section is rewritten; other sections of an existing
			// file are kept.
			string path = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			XmlDocument xmlDocument = new XmlDocument();
			xmlDocument.XmlResolver = null;
			XmlNode xmlNode = null;
			try
			{
				if (File.Exists(path))
				{
					xmlDocument.Load(path);
					XmlNode xmlNode2 = xmlDocument["ValvoTra_Settings"];
					// If the file exists without the ValvoTra_Settings root, xmlNode stays null and
					// the AppendChild calls below throw; the general catch then logs the error and
					// shows a message.
					if (xmlNode2 != null)
					{
						xmlNode = xmlNode2["FieldSearch_Settings"];
						if (xmlNode == null)
						{
							xmlNode = xmlNode2.AppendChild(xmlDocument.CreateElement("FieldSearch_Settings"));
						}
						else
						{
							// RemoveAll drops the old children so the four values below are not
							// added a second time.
							xmlNode.RemoveAll();
						}
					}
				}
				else
				{
					// With no file yet, a new document with the root and the section is built.
					XmlNode xmlNode3 = xmlDocument.AppendChild(xmlDocument.CreateElement("ValvoTra_Settings"));
					xmlNode = xmlNode3.AppendChild(xmlDocument.CreateElement("FieldSearch_Settings"));
				}
				XmlNode xmlNode4 = xmlNode.AppendChild(xmlDocument.CreateElement("SearchRange"));
				// Values are written as 255 or 0. Project scope with only the name checked gives
				// SearchRange 255, FieldName 255, FieldNumber 0 and FieldType 0, which
				// LoadSettings reads back as on, on, off, off.
				xmlNode4.InnerText = (rdbProject.Checked ? byte.MaxValue.ToString() : 0.ToString());
				xmlNode4 = xmlNode.AppendChild(xmlDocument.CreateElement("FieldName"));
				xmlNode4.InnerText = ((byte)(chkName.Checked ? 255 : 0)).ToString();
				xmlNode4 = xmlNode.AppendChild(xmlDocument.CreateElement("FieldNumber"));
				xmlNode4.InnerText = ((byte)(chkNummer.Checked ? 255 : 0)).ToString();
				xmlNode4 = xmlNode.AppendChild(xmlDocument.CreateElement("FieldType"));
				xmlNode4.InnerText = ((byte)(chkTyp.Checked ? 255 : 0)).ToString();
				xmlDocument.Save(path);
			}
			catch (UnauthorizedAccessException projectError)
			{
				ProjectData.SetProjectError(projectError);
				UnauthorizedAccessException ex = projectError;
				GlobalFile.WriteToErrorLog(ex.ToString());
				// Unlike loading, save failures are shown to the user as well as logged, and the
				// form still closes.
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
			catch (Exception projectError2)
			{
				ProjectData.SetProjectError(projectError2);
				Exception ex2 = projectError2;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
				ProjectData.ClearProjectError();
			}
		}
	}
}
