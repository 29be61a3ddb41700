/*
 * Lets the user view and edit the sixteen bit names and the overall name of one entry in a
 * two-dimensional PV_Struct array, addressed by the GR and PV indexes of a PVADR. The constructor
 * copies the address and keeps the array reference; Load translates captions, fills one grid row
 * per bit 0 to 15 and preselects the rows from Offset over BitAnzahl bits. OK, or Enter in the
 * name box, writes the grid and the name back into that array entry, while Cancel and Escape close
 * without writing. Context menu items, keyboard shortcuts and dropped text copy, cut, paste and
 * clear grid cells.
 */
using System;
using System.Windows.Forms;
using ValvoTra.My.Resources;
using System.Drawing;
using System.Collections;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmBitDetails
	{

		/// <summary>
		/// Runs on every close, whether through OK, Cancel, Escape or Enter in the name box, so the
		/// form state is handed to GlobalFile.SaveFormState each time.
		/// </summary>
		private void frmBitDetails_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}

		/// <summary>
		/// Escape closes without writing anything back; the form sees keys from its child controls
		/// because KeyPreview is set.
		/// </summary>
		private void frmBitDetails_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}

		/// <summary>
		/// The switch has only a default branch, so every mode value runs the same setup.
		/// </summary>
		private void frmBitDetails_Load(System.Object sender, System.EventArgs e)
		{
			try
			{
				short i;
				IEnumerator enumerator = null;
				Control ctl;
				IEnumerator enumerator1 = null;
				switch (this._mode)
				{
					default:
						{
							GlobalFile.LoadFormState(this, "");
							try
							{
								// Only direct children of the form are walked, so the text box
								// inside the group box is not translated here; its text is
								// replaced below anyway.
								enumerator = this.Controls.GetEnumerator();
								while (enumerator.MoveNext())
								{
									ctl = (Control)enumerator.Current;
									ctl.Text = GlobalFile.Language.GetString(ctl.Text);
								}
							}
							finally
							{
								if (enumerator is IDisposable)
									(enumerator as IDisposable).Dispose();
							}
							try
							{
								enumerator1 = this.conMenu.Items.GetEnumerator();
								while (enumerator1.MoveNext())
								{
									ToolStripItem Item = (ToolStripItem)enumerator1.Current;
									// Separators are skipped; only menu items have their text
									// looked up.
									if ((Item as ToolStripMenuItem) != null)
									{
										Item.Text = GlobalFile.Language.GetString(Item.Text);
									}
								}
							}
							finally
							{
								if (enumerator1 is IDisposable)
									(enumerator1 as IDisposable).Dispose();
							}
							// One row per bit: the row header shows the bit number 0 to 15 and
							// column 0 the stored name from BitNamen at the same index.
							this.dgvBitDetails.RowCount = 16;
							i = 0;
							do
							{
								this.dgvBitDetails.Rows[i].HeaderCell.Value = i.ToString();
								this.dgvBitDetails[0, i].Value = this._vdf[this.PV.GR, this.PV.PV].BitNamen[i];
								i = checked((short)(i + 1));
							}
							while (!(i > 15));
							this.txtName.Text = this._vdf[this.PV.GR, this.PV.PV].GlobalName;
							this.Text = "Gr.:" + this.PV.GR.ToString() + ", PV: " + this.PV.PV.ToString();
							// Preselection happens only when Offset is a valid row. Example:
							// Offset 4, BitAnzahl 8 gives BitAnzeige 7 and selects rows 4 to 11;
							// Offset 12, BitAnzahl 8 runs to 19 but the inner check stops at row
							// 15; BitAnzahl 0 gives BitAnzeige -1, so the loop never runs and only
							// the current cell is set.
							if (this.PV.Offset >= 0 && (this.PV.Offset < this.dgvBitDetails.RowCount))
							{
								this.dgvBitDetails.CurrentCell = this.dgvBitDetails[0, (int)this.PV.Offset];
								int BitAnzeige = this.PV.BitAnzahl - 1;
								if (BitAnzeige > 15)
									BitAnzeige = 15;
								short l = this.PV.Offset;
								int loopTo = checked(this.PV.Offset + BitAnzeige);
								for (i = l; i <= loopTo; i++)
								{
									if (i >= 0 && i < this.dgvBitDetails.RowCount)
									{
										this.dgvBitDetails[0, i].Selected = true;
									}
								}
							}
							this.dgvBitDetails.Focus();
						}

						break;
				}
			}
			catch (Exception ex)
			{
				// Any failure during setup is reported in a message box with the exception text,
				// and the form still opens with whatever was filled so far.
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				Interaction.MsgBox("load " + e1.ToString());
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Only in mode 1 does this rewrite PV: Offset becomes the lowest selected row index and
		/// BitAnzahl the number of selected rows. Example: rows 3, 4 and 5 selected give Offset 3,
		/// BitAnzahl 3; rows 2 and 7 give Offset 2, BitAnzahl 2, since gaps are not checked. With
		/// no row selected PV keeps its values.
		/// </summary>
		private void SetSelection()
		{
			try
			{
				IEnumerator enumerator = null;
				switch (this._mode)
				{
					case 1:
						{
							// Starts one above the last row index, so any selected row lowers it.
							int rowMin = 16;
							if (this.dgvBitDetails.SelectedRows != null && this.dgvBitDetails.SelectedRows.Count > 0)
							{
								try
								{
									enumerator = this.dgvBitDetails.SelectedRows.GetEnumerator();
									while (enumerator.MoveNext())
									{
										DataGridViewRow dgvr = (DataGridViewRow)enumerator.Current;
                                        if (dgvr.Index < rowMin)
                                            rowMin = dgvr.Index;
                                    }
								}
								finally
								{
									if (enumerator is IDisposable)
										(enumerator as IDisposable).Dispose();
								}
								var withBlock = this.PV;
								withBlock.Offset = checked((short)rowMin);
								withBlock.BitAnzahl = checked((short)this.dgvBitDetails.SelectedRows.Count);
							}

							break;
						}
				}
			}
			catch (Exception ex)
			{
				// Errors are swallowed silently; PV keeps whatever had been set before the
				// failure.
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Read by the caller after the dialog; it reflects the grid selection only if SetSelection
		/// changed PV, otherwise it is the offset passed to the constructor.
		/// </summary>
		public int Offset
		{
			get
			{
				return this.PV.Offset;
			}
		}

		public int BitCount
		{
			get
			{
				return this.PV.BitAnzahl;
			}
		}

		/// <summary>
		/// Records the selection first, then copies all sixteen grid cells into BitNamen and the
		/// text box into GlobalName. Because arrays are reference types, these writes land in the
		/// caller's array object, not a copy. The button's DialogResult supplies OK.
		/// </summary>
		private void btnOK_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
				this.SetSelection();
				int i = 0;
				do
				{
					this._vdf[this.PV.GR, this.PV.PV].BitNamen[i] = Conversions.ToString(this.dgvBitDetails[0, i].Value);
					i = checked(i + 1);
				}
				while (!(i > 15));
				this._vdf[this.PV.GR, this.PV.PV].GlobalName = this.txtName.Text;
				this.Close();
			}
			catch (Exception ex)
			{
				// An exception stops the write-back partway and leaves the form open; bit names
				// written before it stay changed.
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		private void btnCancel_Click(System.Object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// PV is this form's own address copy; _mode decides whether SetSelection updates it; _vdf
		/// is the array whose entry gets edited.
		/// </summary>
		private PVADR PV;
		private int _mode;
		private PV_Struct[,] _vdf;


		/// <summary>
		/// Only stores its arguments; the grid is filled later in Load. The grid, button and menu
		/// handlers are attached by the control property setters that InitializeComponent assigns.
		/// </summary>
		public frmBitDetails(PVADR pvadr, int mode, ref PV_Struct[,] backupVDF)
		{
			this.FormClosing += frmBitDetails_FormClosing;
			this.KeyUp += frmBitDetails_KeyUp;
			this.Load += frmBitDetails_Load;
			this.InitializeComponent();
			// A new PVADR built from the caller's four fields, with 0 as the last argument, so
			// SetSelection changes this copy and not the caller's pvadr.
			this.PV = new PVADR(pvadr.GR, pvadr.PV, pvadr.Offset, pvadr.BitAnzahl, 0);
			this._mode = mode;
			this._vdf = backupVDF;
		}

		/// <summary>
		/// Enter does the same write-back as OK but skips SetSelection, so Offset and BitCount keep
		/// their earlier values; DialogResult is set here because no OK button click takes place.
		/// </summary>
		private void txtName_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try
			{
				if (e.KeyCode == Keys.Return)
				{
					int i = 0;
					do
					{
						this._vdf[this.PV.GR, this.PV.PV].BitNamen[i] = Conversions.ToString(this.dgvBitDetails[0, i].Value);
						i = checked(i + 1);
					}
					while (!(i > 15));
					this._vdf[this.PV.GR, this.PV.PV].GlobalName = this.txtName.Text;
					this.DialogResult = System.Windows.Forms.DialogResult.OK;
					this.Close();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// A right-click with at most one selected cell makes the clicked cell current so the
		/// context menu acts on it; a larger selection is kept. Clicking a header gives index -1,
		/// and the resulting exception is swallowed.
		/// </summary>
		private void dgvBitDetails_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
		{
			try
			{
				if (e.Button == MouseButtons.Right)
				{
					if (this.dgvBitDetails.SelectedCells == null || this.dgvBitDetails.SelectedCells.Count <= 1)
					{
						this.dgvBitDetails.CurrentCell = this.dgvBitDetails[e.ColumnIndex, e.RowIndex];
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Returns the smallest row index among selected cells and makes that row's cell current.
		/// Example: cells in rows 9 and 5 selected give 5. With nothing selected it returns
		/// RowCount - 1, here 15, without moving the current cell; after an exception it returns 0.
		/// </summary>
		private int getFirstSelectedIndex()
		{
			try
			{
                int firstSelectedRowIndex = this.dgvBitDetails.RowCount - 1;
				if (this.dgvBitDetails.SelectedCells != null && this.dgvBitDetails.SelectedCells.Count > 0)
				{
					IEnumerator enumerator = null;
					try
					{
						enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
							if (Item.RowIndex < firstSelectedRowIndex)
								firstSelectedRowIndex = Item.RowIndex;
						}
					}
					finally
					{
						if (enumerator is IDisposable)
							(enumerator as IDisposable).Dispose();
					}
					if (firstSelectedRowIndex >= 0 && (firstSelectedRowIndex < this.dgvBitDetails.RowCount))
					{
						this.dgvBitDetails.CurrentCell = this.dgvBitDetails[0, firstSelectedRowIndex];
					}
				}
				return firstSelectedRowIndex;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e = ex;
				ProjectData.ClearProjectError();
			}

			//Return default value if a exception occurs within the try-catch block.
			return default;
		}

		/// <summary>
		/// The property cannot be passed by ref, so a local goes in and is assigned back; the
		/// setter then detaches and reattaches the same grid handlers, leaving each one attached
		/// once.
		/// </summary>
		private void KopierenToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			var localdgvBitDetails = dgvBitDetails;
			GlobalFile.copyFromGridToClipBoard(ref localdgvBitDetails);
			dgvBitDetails = localdgvBitDetails;
		}

		/// <summary>
		/// Pasting starts at the topmost selected row, or at the last row if nothing is selected,
		/// and the selection is cleared afterwards.
		/// </summary>
		private void EinfügenToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			try
			{
				int firstSelectedRowIndex = this.getFirstSelectedIndex();
				this.dgvBitDetails.CurrentCell = this.dgvBitDetails[0, firstSelectedRowIndex];
				var localdgvBitDetails = this.dgvBitDetails;
				GlobalFile.PasteFromClipBoardToGrid(ref localdgvBitDetails);
				this.dgvBitDetails = localdgvBitDetails;
				this.dgvBitDetails.ClearSelection();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Clears every selected cell to an empty string without touching the clipboard.
		/// </summary>
		private void LöschenToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			IEnumerator enumerator = null;
			try
			{
				if (this.dgvBitDetails.SelectedCells != null && this.dgvBitDetails.SelectedCells.Count > 0)
				{
					try
					{
						enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
							Item.Value = string.Empty;
						}
					}
					finally
					{
						if (enumerator is IDisposable)
							(enumerator as IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Cut is a copy followed by the same clearing as Delete, and does nothing when no cell is
		/// selected.
		/// </summary>
		private void CutToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			try
			{
				if (this.dgvBitDetails.SelectedCells != null && this.dgvBitDetails.SelectedCells.Count > 0)
				{
					var localdgvBitDetails = this.dgvBitDetails;
					GlobalFile.copyFromGridToClipBoard(ref localdgvBitDetails);
					this.dgvBitDetails = localdgvBitDetails;
					IEnumerator enumerator = null;
					try
					{
						enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
							Item.Value = string.Empty;
						}
					}
					finally
					{
						if (enumerator is IDisposable)
							(enumerator as IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Set by DragEnter when text is offered and cleared on drop; while it is set, moving the
		/// mouse makes the cell under the pointer current, which DragDrop then uses as its first
		/// row.
		/// </summary>
		private bool performingDragDrop = false;
		private void dgvBitDetails_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				if (this.performingDragDrop)
				{
					// Points outside any cell report -1 and are ignored.
					DataGridView.HitTestInfo hit = this.dgvBitDetails.HitTest(e.X, e.Y);
					if (hit.ColumnIndex > -1 && hit.RowIndex > -1 && hit != DataGridView.HitTestInfo.Nowhere)
					{
						this.dgvBitDetails.CurrentCell = this.dgvBitDetails[hit.ColumnIndex, hit.RowIndex];
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The dropped text is split on carriage returns and each trimmed piece goes into column 0
		/// from the current row down, stopping after the last row. Example: "A\r\nB\r\nC" dropped
		/// with row 14 current puts A in row 14 and B in row 15, and C is discarded; Trim removes
		/// the leading line feed of each later piece. Without a current cell it starts at row 0.
		/// </summary>
		private void dgvBitDetails_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				this.performingDragDrop = false;
				string strClip = Conversions.ToString(e.Data.GetData(DataFormats.Text));
				if (!string.ReferenceEquals(strClip, null) && string.Compare(strClip, string.Empty) != 0)
				{
					try
					{
						int firstSelectedRowIndex = 0;
						if (this.dgvBitDetails.CurrentCell != null)
						{
							firstSelectedRowIndex = this.dgvBitDetails.CurrentCell.RowIndex;
						}
						string[] clipLines = strClip.Split('\r');

						int loopTo = checked(clipLines.Length - 1);
						for (int i = 0; i <= loopTo; i++)
						{
							if (firstSelectedRowIndex + i >= this.dgvBitDetails.RowCount || string.ReferenceEquals(clipLines[i], null))
							{
								break;
							}
							this.dgvBitDetails[0, firstSelectedRowIndex + i].Value = clipLines[i].Trim();
						}
					}
					catch (Exception ex)
					{
						ProjectData.SetProjectError(ex);
						Exception e1 = ex;
						ProjectData.ClearProjectError();
					}
					this.dgvBitDetails.ClearSelection();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Only text is accepted; any other data gets the no-drop effect.
		/// </summary>
		private void dgvBitDetails_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				if (e.Data.GetDataPresent(DataFormats.Text))
				{
					this.performingDragDrop = true;
					e.Effect = DragDropEffects.Copy;
					return;
				}
				e.Effect = DragDropEffects.None;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The top-left corner cell, row and column -1, gets the translated bit offset label drawn
		/// centred, and Handled stops the default painting. Example: clip width 50 and text width
		/// 30 give x = 25 - 15 = 10.
		/// </summary>
		private void dgvBitDetails_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
		{
			try
			{
				if (e.ColumnIndex == -1 && e.RowIndex == -1)
				{
					e.PaintBackground(e.CellBounds, true);
					SizeF stringSize = e.Graphics.MeasureString(GlobalFile.Language.GetString("*frmBitDetails_lblBitOffset"), e.CellStyle.Font);
					int stringX = (int)Math.Round((e.ClipBounds.Width / 2d) - (stringSize.Width / 2F));
					int stringY = (int)Math.Round((e.ClipBounds.Height / 2d) - (stringSize.Height / 2F));
					e.Graphics.DrawString(GlobalFile.Language.GetString("*frmBitDetails_lblBitOffset"), e.CellStyle.Font, Brushes.Black, stringX, stringY);
					e.Handled = true;

				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}

		}

		/// <summary>
		/// Ctrl+C or Ctrl+Insert copies, Ctrl+V pastes, Ctrl+X cuts; Shift+Insert pastes and
		/// Shift+Delete cuts; plain Delete clears the selected cells. Any key with Ctrl held is
		/// marked handled, so the grid's own Ctrl handling never runs. Pastes here do not first
		/// move the current cell to the topmost selected row as the menu Paste does.
		/// </summary>
		private void dgvBitDetails_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try
			{
				if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
				{
					e.Handled = true;
					if (e.KeyCode == Keys.C || e.KeyCode == Keys.Insert)
					{
						var localdgvBitDetails = this.dgvBitDetails;
						GlobalFile.copyFromGridToClipBoard(ref localdgvBitDetails);
						this.dgvBitDetails = localdgvBitDetails;

					}
					else if (e.KeyCode == Keys.V)
					{
						var localdgvBitDetails1 = this.dgvBitDetails;
						GlobalFile.PasteFromClipBoardToGrid(ref localdgvBitDetails1);
						this.dgvBitDetails = localdgvBitDetails1;

					}
					else if (e.KeyCode == Keys.X)
					{
						var localdgvBitDetails2 = this.dgvBitDetails;
						GlobalFile.copyFromGridToClipBoard(ref localdgvBitDetails2);
						this.dgvBitDetails = localdgvBitDetails2;
						IEnumerator enumerator = null;
						try
						{
							enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
							while (enumerator.MoveNext())
							{
								DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
								Item.Value = string.Empty;
							}
						}
						finally
						{
							if (enumerator is IDisposable)
								(enumerator as IDisposable).Dispose();
						}
					}
				}
				else if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
				{
					if (e.KeyCode == Keys.Insert)
					{
						var localdgvBitDetails3 = this.dgvBitDetails;
						GlobalFile.PasteFromClipBoardToGrid(ref localdgvBitDetails3);
						this.dgvBitDetails = localdgvBitDetails3;

					}
					else if (e.KeyCode == Keys.Delete)
					{
						var localdgvBitDetails4 = this.dgvBitDetails;
						GlobalFile.copyFromGridToClipBoard(ref localdgvBitDetails4);
						this.dgvBitDetails = localdgvBitDetails4;
						IEnumerator enumerator = null;
						try
						{
							enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
							while (enumerator.MoveNext())
							{
								DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
								Item.Value = string.Empty;
							}
						}
						finally
						{
							if (enumerator is IDisposable)
								(enumerator as IDisposable).Dispose();
						}
					}
				}
				else if (e.KeyCode == Keys.Delete)
				{
					IEnumerator enumerator = null;
					try
					{
						enumerator = this.dgvBitDetails.SelectedCells.GetEnumerator();
						while (enumerator.MoveNext())
						{
							DataGridViewCell Item = (DataGridViewCell)enumerator.Current;
							Item.Value = string.Empty;
						}
					}
					finally
					{
						if (enumerator is IDisposable)
							(enumerator as IDisposable).Dispose();
					}
				}

			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception e1 = ex;
				ProjectData.ClearProjectError();
			}
		}
	}
}
