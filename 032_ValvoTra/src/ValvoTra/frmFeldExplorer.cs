/*
 * Lists the Feld controls placed on a FrmBild picture in a read-only grid of number, name and
 * type, and keeps the grid tied to that picture. CreateListFromPicture rebuilds the rows and
 * stores the picture in myBild, which the click, Return and name-edit handlers later use to act on
 * the same picture. Each row's Tag holds the field's Visible flag, from which SetCellStyle and the
 * mouse handlers pick a grey or hover style. Double-click or F2 unlocks only the name cell, and
 * CellEndEdit locks the grid again and writes the new name back to the matching Feld. Column fill
 * weights and display order are read from VSettings.xml on Load and written on FormClosing.
 */
#region Using directives

using System;
using Conversion = Microsoft.VisualBasic.Conversion;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

#endregion

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmFeldExplorer : WeifenLuo.WinFormsUI.Docking.DockContent
	{

		//--------------------------------------------------------------
		public frmFeldExplorer()
		{
			// Handlers are attached before InitializeComponent, so the Load handler sees the fully
			// built grid when it later runs.
			DockStateChanged += frmFeldExplorer_DockStateChanged;
			FormClosing += frmFeldExplorer_FormClosing;
			Load += frmFeldExplorer_Load;
			InitializeComponent();
			TabText = GlobalFile.Language.GetString("*FieldExplorer");
			// Replaces the icon loaded by the designer with one built from a bitmap resource.
			Icon = System.Drawing.Icon.FromHandle(My.Resources.Resources._16x16_Feld_Eigenschaften.GetHicon());

			// Sets an initial ascending sort on the number column, which CreateListFromPicture
			// later reapplies after each rebuild.
			dgvFields.Sort(dgvFields.Columns["clmNr"], System.ComponentModel.ListSortDirection.Ascending);
		}

        //-------------------------------------------------------------
        public void CreateListFromPicture(ref FrmBild CC)
        {
            myBild = CC;
            // Clears every row so a rebuild never keeps rows from an earlier picture.
            dgvFields.RowCount = 0;
            // Counts only Feld controls, so i and RowCount - 1 both address the row just appended
            // even when other controls are skipped.
            int i = 0;
            foreach (System.Windows.Forms.Control c in CC.MyPicture.Controls)
			{
				if (c is Feld)
				{
					Feld f = (Feld)c;
                    dgvFields.Rows.Add();
					// Cells are addressed by column Index 0 to 2, the AddRange order; user column
					// reordering only changes DisplayIndex, so these positions stay valid.
					dgvFields[0, i].Value = f.FeldNummer;
					dgvFields[1, i].Value = f.FeldName;
					dgvFields[2, i].Value = f.ToString();
					i += 1;
                    // The Visible flag stored here is what SetCellStyle and CellMouseEnter read to
                    // grey out hidden fields.
                    dgvFields.Rows[dgvFields.RowCount - 1].Tag = f.Visible;
                    SetCellStyle(dgvFields.RowCount - 1);
				}
			}
            // restore sort from previous run.
            if (dgvFields.SortedColumn != null)
            {
                // Appended rows are not placed in sort order, so the grid's current sort column
                // and direction are applied again.
                if (dgvFields.SortOrder == System.Windows.Forms.SortOrder.Descending)
                {
                    dgvFields.Sort(dgvFields.SortedColumn, System.ComponentModel.ListSortDirection.Descending);
                }
                else
                {
                    dgvFields.Sort(dgvFields.SortedColumn, System.ComponentModel.ListSortDirection.Ascending);
                }
            }
		}

        //---------------------------------------------------------------
        public void UpdateLayers()
		{
			// Rebuilds from the picture kept by the last call; CreateListFromPicture assigns
			// myBild back to itself.
			CreateListFromPicture(ref myBild);
		}

		private void SetCellStyle(int rowNr)
		{
			// Ignores row numbers outside the grid; with 5 rows only 0 to 4 pass.
			if (rowNr >= 0 & rowNr <= dgvFields.RowCount - 1)
			{
                System.Windows.Forms.DataGridViewRow r = dgvFields.Rows[rowNr];
				// Only a Tag equal to false selects the grey style; a null or true Tag falls back
				// to the grid default.
				if (!(r.Tag == null) && Operators.ConditionalCompareObjectEqual(r.Tag, false, false))
				{
                    r.DefaultCellStyle = _LayerInvisibleCellStyle;
				}
				else
				{
					r.DefaultCellStyle = dgvFields.DefaultCellStyle;
				}
				r = null;
			}
		}

        //---------------------------------------------------------------------
		public void SetFeld(int nr)
		{
			// now find field and position cell on it
			if (dgvFields.RowCount < 1)
			{
				return;
			}
			// Scans every row linearly, comparing the parsed number with nr; the first match wins
			// and no match leaves the selection unchanged.
			int clmIdx = dgvFields.Columns["clmNr"].Index;
			int i0 = 0;
			int i1 = dgvFields.RowCount - 1;
			for (int i = i0; i <= i1; i++)
			{
				if (Conversion.Val(dgvFields[clmIdx, i].Value) == nr)
				{
					// With FullRowSelect, pointing at column 0 selects the whole matching row.
					dgvFields.CurrentCell = dgvFields[0, i];
					break;
				}
			}
		}
		private void frmFeldExplorer_DockStateChanged(object sender, EventArgs e)
		{
			// save status to button in mainForm
			if (DockState == WeifenLuo.WinFormsUI.Docking.DockState.Hidden | DockState == WeifenLuo.WinFormsUI.Docking.DockState.Unknown)
			{
				// Only the Hidden and Unknown states uncheck the main-form menu item; docking or
				// floating leaves it as it is.
				GlobalFile.frmMain0.AppearanceFieldBarToolStripMenuItem.Checked = false;
			}
		}

		private void frmFeldExplorer_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			saveCellSettings();
		}
		private void frmFeldExplorer_Load(object sender, EventArgs e)
		{
			// Header cells still hold designer keys such as "*dgvHeader_Nr", which the loop below
			// swaps for their translations.
			loadCellSettings();
			TabText = GlobalFile.Language.GetString("*FieldExplorer");
			foreach (System.Windows.Forms.DataGridViewColumn c in dgvFields.Columns)
			{
				//uebersetze spalten
				c.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString( c.HeaderCell.Value));
			}
			// Each style sets only some properties; the rest inherit from the grid's default
			// style, so hover changes just the background.
			_MouseOverCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
			_MouseOverCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 123, 180, 217);
			_LayerInvisibleCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
			_LayerInvisibleCellStyle.ForeColor = System.Drawing.SystemColors.GrayText;
			_LayerInvisibleCellStyle.BackColor = System.Drawing.SystemColors.Control;
			_LayerInvisibleMouseOverCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
			_LayerInvisibleMouseOverCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 123, 180, 217);
			_LayerInvisibleMouseOverCellStyle.ForeColor = System.Drawing.SystemColors.HighlightText;
		}

		private void dgvFields_CellClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
			// A RowIndex of -1 is a header click and is ignored; by this event CurrentRow is
			// already the clicked row.
			if (e.RowIndex >= 0)
			{
				// get feldnr
				int nr = (int)Math.Round(Conversion.Val(dgvFields.CurrentRow.Cells["clmNr"].Value));
				myBild.SetFeld(nr,true);
			}
		}
        private FrmBild myBild;
        private System.Windows.Forms.DataGridViewCellStyle _MouseOverCellStyle;
        private System.Windows.Forms.DataGridViewCellStyle _LayerInvisibleCellStyle;
        private System.Windows.Forms.DataGridViewCellStyle _LayerInvisibleMouseOverCellStyle;
        public void saveCellSettings()
		{
			string filename;
			// Both branches produce the same path; the check only keeps a separator from being
			// doubled when SysPath ends with the separator.
			if ((GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString())))
			{
				filename = GlobalFile.SysPath + "VSettings.xml";
			}
			else
			{
				filename = GlobalFile.SysPath + @"\VSettings.xml";
			}
			try
			{
				System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
				// No external resources such as DTDs are fetched while the file is parsed.
				xDoc.XmlResolver = null;
				System.Xml.XmlNode xSettings = null;
				System.Xml.XmlNode xElem = null;
				if ((System.IO.File.Exists(filename)))
				{
					xDoc.Load(filename);
					System.Xml.XmlNode xeiro = xDoc["ValvoTra_Settings"];
					// When the file exists but has no ValvoTra_Settings root, xSettings stays null,
					// and the loop below throws; the catch then reports an unknown settings error.
					if (! (xeiro == null))
					{
						xSettings = xeiro["fieldExplorer_Settings"];
						if (xSettings == null)
						{
							xSettings = xeiro.AppendChild(xDoc.CreateElement("fieldExplorer_Settings"));
						}
						else
						{
							// Old column entries are cleared so each save writes exactly one
							// element per column.
							xSettings.RemoveAll();
						}
					}
				}
				else
				{
					// No file yet, so a fresh document with the root and the explorer section is
					// built.
					System.Xml.XmlElement xRoot = xDoc.CreateElement("ValvoTra_Settings");
					var X = xDoc.AppendChild(xRoot);
					xSettings = xRoot.AppendChild(xDoc.CreateElement("fieldExplorer_Settings"));
				}
				foreach (System.Windows.Forms.DataGridViewColumn c in dgvFields.Columns)
				{
					// One element per grid column, named after it, such as clmNr with children
					// Width and Index; only clmNr, clmName and clmType are in Columns.
					xElem = xSettings.AppendChild(xDoc.CreateElement(c.Name));
					System.Xml.XmlNode tmpNode = xElem.AppendChild(xDoc.CreateElement("Width"));
					// Columns use Fill sizing, so the fill weight, not the pixel width, is what
					// restores their relative size.
					tmpNode.InnerText = c.FillWeight.ToString();
					tmpNode = xElem.AppendChild(xDoc.CreateElement("Index"));
					tmpNode.InnerText = c.DisplayIndex.ToString();
				}
				xDoc.Save(filename);
			}
            catch (System.UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                // Access failures get their own message; every other error shows the general one.
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
			}
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
			}
		}
        //------------------------------------------------------------
        public void loadCellSettings()
		{
			string filename;

			try
			{
				if ((GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString())))
				{
					filename = GlobalFile.SysPath + "VSettings.xml";
				}
				else
				{
					filename = GlobalFile.SysPath + @"\VSettings.xml";
				}
				if ((System.IO.File.Exists(filename)))
				{
					System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
					xDoc.XmlResolver = null;
					xDoc.Load(filename);
					System.Xml.XmlNode xeiro = xDoc["ValvoTra_Settings"];
					if (! (xeiro == null))
					{
						if (! (xeiro["fieldExplorer_Settings"] == null))
						{
							System.Xml.XmlNode xSettings = xeiro["fieldExplorer_Settings"];
							foreach (System.Windows.Forms.DataGridViewColumn c in dgvFields.Columns)
							{
								// A column missing from the file, or missing a child, keeps its
								// current value.
								System.Xml.XmlNode node = xSettings[c.Name];
								if (!(node == null))
								{
									if ((node["Width"] != null))
									{
										// Text that Val reads as 0 makes the FillWeight setter
										// throw, and the catch below logs it, leaving later
										// columns unchanged.
										c.FillWeight = (float)Conversion.Val(node["Width"].InnerText);
									}
									if ((node["Index"] != null))
									{
										c.DisplayIndex = (int)Math.Round(Conversion.Val(node["Index"].InnerText));
									}
								}
							}
						}
					}
				}
			}
            catch (System.UnauthorizedAccessException ex)
            {
                // Load errors are only logged, without a message box, so a damaged file does not
                // block opening the form.
                GlobalFile.WriteToErrorLog(ex.ToString());
            } 
            catch (System.Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

        //------------------------------------------------
		private void dgvFields_CellBeginEdit(object sender, System.Windows.Forms.DataGridViewCellCancelEventArgs e)
		{
			// Drops any hover or grey row style so the cell under edit uses the grid's plain
			// style.
			if (e.RowIndex > -1 && e.ColumnIndex > -1)
			{
				((System.Windows.Forms.DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = ((System.Windows.Forms.DataGridView)sender).DefaultCellStyle;
			}
		}
        //-------------------------------------------------------
		private void dgvFields_CellMouseEnter(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
			if (e.RowIndex > -1 && e.ColumnIndex > -1)
			{
                System.Windows.Forms.DataGridViewRow r = dgvFields.Rows[e.RowIndex];
				// Hidden fields keep a distinct hover style whose text uses the highlight text
				// color.
				if (! (r.Tag == null) && Operators.ConditionalCompareObjectEqual(r.Tag, false, false))
				{
					((System.Windows.Forms.DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = _LayerInvisibleMouseOverCellStyle;
				}
				else
				{
					((System.Windows.Forms.DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = _MouseOverCellStyle;
				}
			}
		}
        //---------------------------------------------------
		private void dgvFields_CellMouseLeave(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
			if (e.RowIndex > -1 && e.ColumnIndex > -1)
			{
				// Leaving a cell restores the style from the row's Tag rather than the plain
				// default.
				SetCellStyle(e.RowIndex);
			}
            
        }
        //---------------------------------------------------
		private void dgvFields_CellMouseDoubleClick(object sender, System.Windows.Forms.DataGridViewCellMouseEventArgs e)
		{
			// Only a left double-click on a data cell starts editing; header double-clicks have
			// index -1.
			if (e.Button == System.Windows.Forms.MouseButtons.Left && e.ColumnIndex > -1 && e.RowIndex > -1)
			{
				StartFieldNameEditMode();
			}
		}
		private void StartFieldNameEditMode()
		{
			if (dgvFields.CurrentRow != null)
			{
				// big annoying process to edit a cell
				dgvFields.ReadOnly = false;
				dgvFields.Columns["clmName"].ReadOnly = false;
				dgvFields.CurrentRow.Cells["clmName"].ReadOnly = false;
				dgvFields.CurrentCell.ReadOnly = false;
				// Editing always moves to the name column, whatever cell was double-clicked;
				// BeginEdit(true) selects the existing text.
				dgvFields.CurrentCell = dgvFields.CurrentRow.Cells["clmName"];
				if (! (dgvFields.CurrentCell == null))
				{
					dgvFields.BeginEdit(true);
				}
			}
		}

        //--------------------------------------------------
		private void dgvFields_CellEndEdit(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
            System.Windows.Forms.DataGridView dgv = dgvFields;
            // Locks grid, column and cell again so only a double-click or F2 can reopen editing.
            dgv.ReadOnly = true;
            dgv.Columns["clmName"].ReadOnly = true;
            dgv.CurrentRow.Cells["clmName"].ReadOnly = true;
            dgv.CurrentCell.ReadOnly = true;
            dgv = null;
			if (dgvFields.CurrentRow != null)
			{
				dgv = dgvFields;
				if (dgv.CurrentRow.Cells["clmNr"] == null)
				{
					return;
				}
				if (dgv.CurrentRow.Cells["clmName"] == null)
				{
					return;
				}
				dgv = null;
				// The row's number identifies the Feld to rename; the edited cell supplies the new
				// name.
				int nr = (int)Math.Round(Conversion.Val(dgvFields.CurrentRow.Cells["clmNr"].Value));
				string newFieldName = Conversions.ToString(dgvFields.CurrentRow.Cells["clmName"].Value);
				if (myBild != null)
				{
					// Controls on the picture that are not a Feld are skipped, as in
					// CreateListFromPicture, which filters with "is Feld".
					foreach (System.Windows.Forms.Control c in myBild.MyPicture.Controls)
					{
						Feld F = c as Feld;
						// Only the first Feld with that number is renamed.
						if (F != null && F.FeldNummer == nr)
						{
							F.FeldName = newFieldName;
							break;
						}
					}
					// update properties window
					if (! (GlobalFile.frmProperties0 == null))
					{
						// Refreshes the property grid so it shows the renamed field.
						GlobalFile.frmProperties0.PropertyGrid.Refresh();
					}
				}
				newFieldName = null;
			}
		}
        //---------------------------------------------------
		private void dgvFields_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// F2 opens name editing like a double-click; Return selects the current row's field on
			// the picture like a click.
			if (e.KeyCode == System.Windows.Forms.Keys.F2)
			{
				StartFieldNameEditMode();
				e.Handled = true;
			}
			else if (e.KeyCode == System.Windows.Forms.Keys.Return)
			{
				if (dgvFields.CurrentRow != null && dgvFields.CurrentRow.Index >= 0)
				{
					int nr = (int)Math.Round(Conversion.Val(dgvFields.CurrentRow.Cells["clmNr"].Value));
					myBild.SetFeld(nr,true);
					e.Handled = true;
				}
			}
		}
	}
}
