/*
 * Event handlers for a form that edits groups of process variables: a group list (dgvGroups), the
 * variable grid of the selected group (Gruppe_Einzel), a name list and a search box. When a combo
 * cell in Gruppe_Einzel starts editing, the current text is mapped to a list position, the
 * drop-down is sized to its widest item, and DropDownClosed is hooked; that handler commits the
 * choice at once and, for the string type, opens frmVDFString to size a block of rows. Group name
 * edits go to GroupNames_Backup, and TimerGridHelp later puts dgvGroups back on the edited cell.
 * Programmatic writes to Gruppe_Einzel are wrapped in detaching and re-attaching CellValueChanged
 * so they are not handled as user edits.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmVDFGruppe : Form
	{
		/// <summary>
		/// For combo cells, each column maps the cell text to a fixed SelectedIndex, and each index
		/// must equal that text's position in the column's item list; for example "ARRAY OF
		/// INTEGER" is 8 while "QUAD" is 10. The data-area column is cleared instead, and then the
		/// drop-down is widened. A text box in column 0 gets a "BITS" button instead.
		/// </summary>
		private void Gruppe_Einzel_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			// Stays 0 if the list is empty or measuring fails, in which case the cell's
			// DropDownWidth is left as it was.
			int dropDownWidth = 0;
			if (e.Control != null && e.Control is DataGridViewComboBoxEditingControl)
			{
				int columnIndex = Gruppe_Einzel.CurrentCell.ColumnIndex;
				if (columnIndex == 1)
				{
					// A null cell value matches none of the texts below, so the combo keeps its
					// current selection.
					string cellText = Conversions.ToString(Gruppe_Einzel.CurrentCell.Value);
					// Passing false makes CompareString a binary, case-sensitive comparison, so
					// "boolean" would not match "BOOLEAN".
					if (Operators.CompareString(cellText, "VDF Absolut", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 0;
					}
					else if (Operators.CompareString(cellText, "BOOLEAN", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 1;
					}
					else if (Operators.CompareString(cellText, "BYTE", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 2;
					}
					else if (Operators.CompareString(cellText, "INTEGER", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 3;
					}
					else if (Operators.CompareString(cellText, "DINT", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 4;
					}
					else if (Operators.CompareString(cellText, "REAL", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 5;
					}
					else if (Operators.CompareString(cellText, "STRING", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 6;
					}
					else if (Operators.CompareString(cellText, "WORD", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 7;
					}
					else if (Operators.CompareString(cellText, "QUAD", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 10;
					}
					else if (Operators.CompareString(cellText, "DOUBLE", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 11;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF BIT", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 12;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF BYTE", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 13;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF INTEGER", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 8;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF WORD", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 9;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF DINT", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 14;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF REAL", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 15;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF STRING", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 16;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF QUAD", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 17;
					}
					else if (Operators.CompareString(cellText, "ARRAY OF DOUBLE", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 18;
					}
				}
				else if (columnIndex == 2)
				{
					// Unlike column 1, this column checks for null before calling ToString.
					if (Gruppe_Einzel.CurrentCell.Value != null)
					{
						string cellText = Gruppe_Einzel.CurrentCell.Value.ToString();
						// Named channels are compared with their localized display texts, so
						// matching follows the active language strings; 9, 10, 11, 13 and 14 are
						// the positions of those names in the list.
						if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_Offline"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 0;
						}
						else if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_VOKTCP/IPClient"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 9;
						}
						else if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_DDE-DirektClient"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 10;
						}
						else if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_VDF-Intern"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 11;
						}
						else if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_Remanent"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 13;
						}
						else if (Operators.CompareString(cellText, GlobalFile.Language.GetString("*Channelname_DBConnection"), false) == 0)
						{
							((ComboBox)e.Control).SelectedIndex = 14;
						}
						else
						{
							// Other texts are read as "<number> -...", where the number is both
							// the channel number and its list index; "3 - Name" gives InStr 2,
							// Left(text, 1) = "3", so index 3. Text without " -" leaves the
							// selection unchanged.
							int dashPosition = Strings.InStr(1, Conversions.ToString(Gruppe_Einzel.CurrentCell.Value), " -", CompareMethod.Binary);
							if (dashPosition > 0)
							{
								try
								{
									int channelNumber = Conversions.ToInteger(Strings.Left(Conversions.ToString(Gruppe_Einzel.CurrentCell.Value), dashPosition - 1).Trim());
									// Only 0 to 255 are used directly; other numbers, and prefixes
									// that fail to convert (caught below), fall back to index 0.
									if (channelNumber > -1 & channelNumber < 256)
									{
										((ComboBox)e.Control).SelectedIndex = channelNumber;
									}
									else
									{
										((ComboBox)e.Control).SelectedIndex = 0;
									}
								}
								catch (Exception ex)
								{
									ProjectData.SetProjectError(ex);
									Exception ex2 = ex;
									((ComboBox)e.Control).SelectedIndex = 0;
									ProjectData.ClearProjectError();
								}
							}
						}
					}
				}
				else if (columnIndex == Gruppe_Einzel.Columns["clmDatenbereich"].Index)
				{
					// The cell is cleared with CellValueChanged detached, so the cleared value is
					// not processed as a change; the handler is attached again right after.
					Gruppe_Einzel.CellValueChanged -= new DataGridViewCellEventHandler(CellValueChanged);
					Gruppe_Einzel.CurrentCell.Value = string.Empty;
					Gruppe_Einzel.CellValueChanged += new DataGridViewCellEventHandler(CellValueChanged);
				}
				else if (columnIndex == 7)
				{
					// Run modes map to positions 0 to 6 in the order listed.
					string cellText = Gruppe_Einzel.CurrentCell.Value.ToString();
					if (Operators.CompareString(cellText, "Zyklisch", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 0;
					}
					else if (Operators.CompareString(cellText, "Bildbezogen Zyklisch", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 1;
					}
					else if (Operators.CompareString(cellText, "Ereignis", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 2;
					}
					else if (Operators.CompareString(cellText, "FiFo Tabelle", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 3;
					}
					else if (Operators.CompareString(cellText, "Nur Schreiben", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 4;
					}
					else if (Operators.CompareString(cellText, "Schreiben,1x Lesen", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 5;
					}
					else if (Operators.CompareString(cellText, "DDE-Block", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 6;
					}
				}
				else if (columnIndex == 8)
				{
					// Update interval texts map to positions 0 to 9, from "max." up to "60 min".
					string cellText = Gruppe_Einzel.CurrentCell.Value.ToString();
					if (Operators.CompareString(cellText, "max.", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 0;
					}
					else if (Operators.CompareString(cellText, "1 sek", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 1;
					}
					else if (Operators.CompareString(cellText, "5 sek", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 2;
					}
					else if (Operators.CompareString(cellText, "10 sek", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 3;
					}
					else if (Operators.CompareString(cellText, "30 sek", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 4;
					}
					else if (Operators.CompareString(cellText, "1 min", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 5;
					}
					else if (Operators.CompareString(cellText, "5 min", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 6;
					}
					else if (Operators.CompareString(cellText, "10 min", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 7;
					}
					else if (Operators.CompareString(cellText, "30 min", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 8;
					}
					else if (Operators.CompareString(cellText, "60 min", false) == 0)
					{
						((ComboBox)e.Control).SelectedIndex = 9;
					}
				}
				// Measures each item text on a Graphics made from a zero window handle and keeps
				// the widest width in pixels; items of 80.4 and 121.6 round to 80 and 122, giving
				// 122. Any failure is logged and the width is left at 0.
				try
				{
					IntPtr hwnd = default(IntPtr);
					Graphics graphics = Graphics.FromHwnd(hwnd);
					DataGridViewComboBoxEditingControl dataGridViewComboBoxEditingControl = (DataGridViewComboBoxEditingControl)e.Control;
					// With no items lastItem is -1, so the loop ends on its first check.
					int lastItem = checked(dataGridViewComboBoxEditingControl.Items.Count - 1);
					int itemIndex = 0;
					for (;;)
					{
						if (itemIndex > lastItem)
						{
							break;
						}
						if (dataGridViewComboBoxEditingControl.Items[itemIndex] != null)
						{
							SizeF sizeF = graphics.MeasureString(dataGridViewComboBoxEditingControl.Items[itemIndex].ToString(), dataGridViewComboBoxEditingControl.Font);
							int textWidth = checked((int)Math.Round((double)sizeF.Width));
							if (textWidth > dropDownWidth)
							{
								dropDownWidth = textWidth;
							}
						}
						itemIndex = checked(itemIndex + 1);
					}
					dataGridViewComboBoxEditingControl = null;
					graphics.Dispose();
					graphics = null;
				}
				catch (Exception ex3)
				{
					ProjectData.SetProjectError(ex3);
					Exception ex4 = ex3;
					GlobalFile.WriteToErrorLog(ex4.ToString());
					ProjectData.ClearProjectError();
				}
				// Only a positive measured width is written; removing DropDownClosed before adding
				// it keeps a single subscription, since the grid reuses the same editing control
				// for each combo cell it edits.
				if (dropDownWidth > 0)
				{
					((DataGridViewComboBoxCell)Gruppe_Einzel.CurrentCell).DropDownWidth = dropDownWidth;
				}
				((DataGridViewComboBoxEditingControl)e.Control).DropDownHeight = 300;
				((DataGridViewComboBoxEditingControl)e.Control).DropDownClosed -= new EventHandler(ComboBox_DropDownClosed);
				((DataGridViewComboBoxEditingControl)e.Control).DropDownClosed += new EventHandler(ComboBox_DropDownClosed);
				// Returning here keeps the text box branch below from being evaluated for combo
				// cells.
				return;
			}
			if (e.Control != null && e.Control is DataGridViewTextBoxEditingControl && Gruppe_Einzel.CurrentCell.ColumnIndex == 0)
			{
				// A new button is built on every edit start of column 0, but it is added to the
				// editing panel only when no control named "btnNameExtended" is already there.
				Button button = new Button();
				button.Dock = DockStyle.Right;
				button.TextAlign = ContentAlignment.TopCenter;
				button.Font = new Font(FontFamily.GenericSansSerif, 6f);
				button.Name = "btnNameExtended";
				button.Text = "BITS";
				button.BackColor = Color.FromKnownColor(KnownColor.Control);
				button.Width = 30;
				if (!GlobalFile.EditingPanel(Gruppe_Einzel).Controls.ContainsKey(button.Name))
				{
					GlobalFile.EditingPanel(Gruppe_Einzel).Controls.Add(button);
				}
				button.Click += new EventHandler(btnClick);
				button.BringToFront();
			}
		}

		/// <summary>
		/// Commits the closed combo's choice at once instead of waiting for the cell to lose focus.
		/// If the data type STRING was chosen, asks for a character count and turns the current row
		/// and the rows after it into one block.
		/// </summary>
		private void ComboBox_DropDownClosed(object sender, EventArgs e)
		{
			try
			{
				// Marking the cell dirty and then calling CommitEdit pushes the combo value into
				// the cell, so CellValueChanged handles it before the code below runs.
				Gruppe_Einzel.NotifyCurrentCellDirty(true);
				Gruppe_Einzel.CommitEdit(DataGridViewDataErrorContexts.Commit);
				if (Gruppe_Einzel.CurrentCell != null && sender is DataGridViewComboBoxEditingControl)
				{
					DataGridViewComboBoxEditingControl dataGridViewComboBoxEditingControl = (DataGridViewComboBoxEditingControl)sender;
					int rowIndex = Gruppe_Einzel.CurrentCell.RowIndex;
					// WarDatenbereichAuswahl is a one-shot flag: when set, this close only clears
					// it and skips the string handling and EndEdit.
					if (this.WarDatenbereichAuswahl)
					{
						this.WarDatenbereichAuswahl = false;
					}
					else if (dataGridViewComboBoxEditingControl.SelectedItem != null)
					{
						string selectedText = dataGridViewComboBoxEditingControl.SelectedItem.ToString();
						// Testing the text as well as index 6 ties this branch to the
						// VarTyp_Stringfield[6] entry; a combo whose item 6 has a different text
						// does not open the dialog.
						if (dataGridViewComboBoxEditingControl.SelectedIndex == 6 & Operators.CompareString(selectedText, VarTyp_Stringfield[6], false) == 0)
						{
							// Defaults to 1 character; if column 6 holds an int count of PVs, two
							// characters per PV are offered, so 4 PVs give 8.
							int charCount = 1;
							if (Gruppe_Einzel[6, rowIndex].Value != null && Gruppe_Einzel[6, rowIndex].Value is int)
							{
								charCount = checked((int)Gruppe_Einzel[6, rowIndex].Value * 2);
							}
							// CurrentCellChanged of dgvGroups stays detached while the modal
							// dialog is open and until ColorizeGroup has run, so no group switch
							// reloads the grid in between.
							this.dgvGroups.CurrentCellChanged -= new EventHandler(dgvGroups_CurrentCellChanged);
							// The limit is two characters per row from the current row up to 255:
							// row 250 gives (256 - 250) * 2 = 12.
							frmVDFString frmVDFString = new frmVDFString(checked((256 - Gruppe_Einzel.CurrentRow.Index) * 2), charCount);
							if (frmVDFString.ShowDialog() == DialogResult.OK)
							{
								Gruppe_Einzel.CellValueChanged -= new DataGridViewCellEventHandler(CellValueChanged);
								// Needed PVs are the characters divided by two, rounded up: 7
								// characters give 4. CheckFollowingPVAddresses returns the count
								// that is then used.
								int pvCount = checked(this.CheckFollowingPVAddresses((byte)rowIndex, (int)Math.Round(Math.Ceiling((double)frmVDFString.CharCount / 2.0))));
								Gruppe_Einzel[6, rowIndex].Value = pvCount;
								// The backup stores the count minus one, so a block of 4 shows 4
								// in column 6 and stores Anzahl 3.
								this.VDF_Backup[this.dgvGroups.CurrentCell.RowIndex, rowIndex].Anzahl = checked((short)(pvCount - 1));
								if (this.MultiPVEnabled)
								{
									this.setMultiPV(rowIndex, pvCount);
								}
								// Every row after the first in the block gets the global name
								// "\"\"" in the grid and the backup; from row 10 with pvCount 4
								// that is rows 11 to 13.
								if (pvCount >= 2)
								{
									int blockRow = checked(rowIndex + 1);
									int lastBlockRow = checked(rowIndex + pvCount - 1);
									while (blockRow <= lastBlockRow)
									{
										Gruppe_Einzel[Gruppe_Einzel.Columns["clmGlbName"].Index, blockRow].Value = "\"\"";
										this.VDF_Backup[this.dgvGroups.CurrentCell.RowIndex, blockRow].GlobalName = "\"\"";
										blockRow = checked(blockRow + 1);
									}
								}
								Gruppe_Einzel.CellValueChanged += new DataGridViewCellEventHandler(CellValueChanged);
							}
							frmVDFString.Dispose();
							frmVDFString = null;
							// Colorizing runs whether the dialog was confirmed or cancelled.
							this.ColorizeGroup();
							this.dgvGroups.CurrentCellChanged += new EventHandler(dgvGroups_CurrentCellChanged);
						}
						dataGridViewComboBoxEditingControl = null;
						Gruppe_Einzel.EndEdit();
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Works as a one-shot: the timer disables itself, moves dgvGroups to the cell saved by
		/// dgvGroups_CellEndEdit, and resets both indexes to -1 so a later tick does nothing.
		/// </summary>
		private void TimerGridHelp_Tick(object sender, EventArgs e)
		{
			this.TimerGridHelp.Enabled = false;
			if (this.CI1 != -1 && this.RI1 != -1)
			{
				this.dgvGroups.CurrentCell = this.dgvGroups[this.CI1, this.RI1];
			}
			this.CI1 = -1;
			this.RI1 = -1;
		}

		/// <summary>
		/// Marks the form as changed and copies the edited text into GroupNames_Backup for that
		/// row. For a non-null value, the move back to the edited cell is left to TimerGridHelp, so
		/// the current cell is not changed from inside the end-edit event.
		/// </summary>
		private void dgvGroups_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			this._changeFlag = true;
			if (this.dgvGroups[e.ColumnIndex, e.RowIndex].Value != null)
			{
				this.GroupNames_Backup[e.RowIndex] = this.dgvGroups[e.ColumnIndex, e.RowIndex].Value.ToString();
				this.CI1 = e.ColumnIndex;
				this.RI1 = e.RowIndex;
				this.TimerGridHelp.Enabled = true;
				return;
			}
			// A null value clears the backup entry and starts no timer.
			this.GroupNames_Backup[e.RowIndex] = string.Empty;
		}

		/// <summary>
		/// Clearing txtSearchVDF first runs txtSearchVDF_TextChanged with an empty filter, which
		/// shows every row; then the selected group is loaded and the first cell of the variable
		/// grid is selected. Errors are logged and shown.
		/// </summary>
		private void dgvGroups_CurrentCellChanged(object sender, EventArgs e)
		{
			try
			{
				this.txtSearchVDF.Text = string.Empty;
				this.GruppenChange(this.dgvGroups.CurrentCell.RowIndex);
				Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, 0];
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				Interaction.MsgBox(ex2.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Only the Light edition is limited, and only from group index 8 on; alreadyWarned limits
		/// the message to one showing until that flag is reset.
		/// </summary>
		private void CheckVDFLimitations(int group)
		{
			CALROZO_Version calrozoVersion = GlobalFile.glbProject.CALROZOVersion;
			if (calrozoVersion == CALROZO_Version.CALROZO_DotNet_Light && group > 7)
			{
				if (!this.alreadyWarned)
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_VDF"), MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
					this.alreadyWarned = true;
				}
			}
		}

		/// <summary>
		/// Starts a file from the application folder with "\a=" plus the project path as its
		/// argument, then calls DoEvents until the process exits. The caller waits, but the UI
		/// keeps handling messages. A start failure is only logged, and a missing file shows a
		/// message.
		/// </summary>
		public void StartFile(string Filename)
		{
			string filePath = System.IO.Path.Combine(GlobalFile.AppPath, Filename);
			if (System.IO.File.Exists(filePath))
			{
				try
				{
					System.Diagnostics.Process process = new System.Diagnostics.Process();
					ProcessStartInfo startInfo = process.StartInfo;
					startInfo.FileName = filePath;
					startInfo.Arguments = "\\a=" + GlobalFile.glbProject.Path;
					startInfo.UseShellExecute = true;
					startInfo.RedirectStandardOutput = false;
					// Clearing the local variable does not undo the settings, which stay on
					// process.StartInfo.
					startInfo = null;
					process.Start();
					while (!process.HasExited)
					{
						Application.DoEvents();
					}
					return;
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					GlobalFile.WriteToErrorLog(ex2.ToString());
					ProjectData.ClearProjectError();
					return;
				}
			}
			Interaction.MsgBox(GlobalFile.Language.GetString("*NoSuchFile"), MsgBoxStyle.Exclamation, null);
		}

		/// <summary>
		/// In mode 1, a multi-row selection is taken as a range of single bits. Every selected row
		/// must have a bit count of 1, otherwise nothing happens. Group and PV come from the
		/// clicked row, the offset comes from the lowest selected row, and the bit count is the
		/// number of selected rows; rows 5 to 8 give row 5's offset and 4 bits. The form then
		/// closes with OK.
		/// </summary>
		private void Name_List_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
		{
			if (this.m_Mode == 1 && Name_List.SelectedRows.Count > 1)
			{
				int index = Name_List.Columns["clmNameList_Gr"].Index;
				int index2 = Name_List.Columns["clmNameList_PV"].Index;
				int index3 = Name_List.Columns["clmNameList_Offset"].Index;
				int index4 = Name_List.Columns["clmNameList_BitAnzahl"].Index;
				// Starts above any valid index, so the smallest selected index is kept.
				int firstRow = Name_List.RowCount;
				foreach (DataGridViewRow dataGridViewRow in Name_List.SelectedRows)
				{
					// Val of a null or non-numeric cell is 0, which also ends the selection
					// handling.
					if (Conversion.Val(RuntimeHelpers.GetObjectValue(Name_List[index4, dataGridViewRow.Index].Value)) != 1.0)
					{
						return;
					}
					if (dataGridViewRow.Index < firstRow)
					{
						firstRow = dataGridViewRow.Index;
					}
				}
				// Setting actualPV to null below shows PVADR is a reference type, so these writes
				// change the object that ActualPV returns.
				PVADR actualPV = this.ActualPV;
				actualPV.GR = checked((short)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(Name_List[index, e.RowIndex].Value))));
				actualPV.PV = checked((short)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(Name_List[index2, e.RowIndex].Value))));
				actualPV.Offset = checked((short)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(Name_List[index3, firstRow].Value))));
				actualPV.BitAnzahl = checked((short)Name_List.SelectedRows.Count);
				actualPV = null;
				base.DialogResult = DialogResult.OK;
				base.Close();
			}
		}

		/// <summary>
		/// Clicking the row header selects that PV. A click in column 1 or 2 jumps to the variable:
		/// column 1 holds the group index and column 2 the row within the group.
		/// </summary>
		private void Name_List_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.ColumnIndex == -1)
			{
				this.SelectPVFromNameList(e.RowIndex);
				return;
			}
			if (e.ColumnIndex == 1 || e.ColumnIndex == 2)
			{
				if (e.RowIndex <= -1)
				{
					return;
				}
				this.TabControl1.SelectedTab = this.TabControl1.TabPages[0];
				// If that group is already current, setting dgvGroups.CurrentCell would raise no
				// change event, so the group is reloaded directly; otherwise the change event
				// loads it.
				if (this.dgvGroups.CurrentRow.Index == Conversions.ToInteger(this.Name_List[1, e.RowIndex].Value))
				{
					this.FillGruppe(Conversions.ToInteger(this.Name_List[1, e.RowIndex].Value));
				}
				else
				{
					this.dgvGroups.CurrentCell = this.dgvGroups[0, Conversions.ToInteger(this.Name_List[1, e.RowIndex].Value)];
				}
				Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, Conversions.ToInteger(this.Name_List[2, e.RowIndex].Value)];
			}
		}

		/// <summary>
		/// Hides each row whose column 0 text does not contain the search text, ignoring case; an
		/// empty search shows every row.
		/// </summary>
		private void txtSearchVDF_TextChanged(object sender, EventArgs e)
		{
			int visibleRows = Gruppe_Einzel.RowCount;
			int lastRow = checked(Gruppe_Einzel.RowCount - 1);
			int row = 0;
			while (row <= lastRow)
			{
				if (!Gruppe_Einzel[0, row].Value.ToString().ToLower().Contains(this.txtSearchVDF.Text.ToLower()))
				{
					Gruppe_Einzel.Rows[row].Visible = false;
					visibleRows = checked(visibleRows - 1);
				}
				else
				{
					Gruppe_Einzel.Rows[row].Visible = true;
				}
				row = checked(row + 1);
			}
		}

		/// <summary>
		/// Resets the current row, or the whole block it starts, after a confirmation. A row whose
		/// previous row has clmAnzahl above 1 is taken to be inside a block and is not reset.
		/// GlobalNamesChanged is set whenever a current row exists, even if the user declines.
		/// </summary>
		private void btnReset_Click(object sender, EventArgs e)
		{
			if (Gruppe_Einzel.CurrentRow != null)
			{
				// Ending the edit first commits any pending value before clmAnzahl is read.
				Gruppe_Einzel.EndEdit();
				if (Gruppe_Einzel.CurrentRow.Index > 0 && Conversions.ToInteger(Gruppe_Einzel[Gruppe_Einzel.Columns["clmAnzahl"].Index, checked(Gruppe_Einzel.CurrentRow.Index - 1)].Value) > 1)
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*CannotDeleteInsideBlock"), MsgBoxStyle.Exclamation, null);
				}
				else
				{
					bool confirmed = false;
					if (Conversions.ToInteger(Gruppe_Einzel[Gruppe_Einzel.Columns["clmAnzahl"].Index, Gruppe_Einzel.CurrentRow.Index].Value) > 1)
					{
						if (Interaction.MsgBox(GlobalFile.Language.GetString("*ConfirmResetBlock"), MsgBoxStyle.Question | MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
						{
							confirmed = true;
						}
					}
					else if (Interaction.MsgBox(GlobalFile.Language.GetString("*ConfirmResetLine"), MsgBoxStyle.Question | MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
					{
						confirmed = true;
					}
					if (confirmed)
					{
						// resetPV runs with CellValueChanged detached, so its writes are not
						// handled as user edits.
						Gruppe_Einzel.CellValueChanged -= new DataGridViewCellEventHandler(CellValueChanged);
						this.resetPV(this.dgvGroups.CurrentRow.Index, Gruppe_Einzel.CurrentRow.Index, true);
						Gruppe_Einzel.CellValueChanged += new DataGridViewCellEventHandler(CellValueChanged);
					}
				}
				this.GlobalNamesChanged = true;
			}
		}

		/// <summary>
		/// Selects the first column of the current row, then shows the S7 text import window
		/// modeless.
		/// </summary>
		private void SiemensStep7ToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, Gruppe_Einzel.CurrentRow.Index];
			ValvoTra.My.MyProject.Forms.Frm_S7_TextImport.Show();
		}

		private void OPCBrowserToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			GlobalFile.Show_OPC_ITEM_Browser();
		}
	}
}
