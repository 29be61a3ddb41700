/*
 * Handles the function-block list grid of the editor form and bulk-edits the address fields of the
 * block being edited. Key, mouse and drag events on dgv_FB_List lead to dgv_FB_List_CLICK, to
 * FB_Delete, or to a drag-and-drop reorder. A reorder renumbers GlobalFile.GLB_FB_LIST, rebuilds
 * the grid and passes an old-to-new number map to the project tree view. The import handler copies
 * blocks chosen in frm_FB_Import into the same list, rebuilding each one from its type template in
 * fb_Types_List. The Change methods edit glbFB, a working copy, and end with FB_Draw and
 * Insert_glbFB_in_FB_LIST so the list sees the change. nRowIndex and NewRowIndex carry drag state
 * between the drop handler and Timer1.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frm_FB_EDITOR : System.Windows.Forms.Form
	{
		private void dgv_FB_List_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			var k = e.KeyCode;
			// KeyUp fires after the grid has moved its selection, so navigation keys reload the
			// block for the row now selected, while Delete removes the selected block through
			// FB_Delete.
			if (k == Keys.Return | k == Keys.PageUp | k == Keys.PageDown | k == Keys.Up | k == Keys.Down)
			{
				dgv_FB_List_CLICK(false);
			}
			else if (k == Keys.Delete)
			{
				FB_Delete();
			}
		}

		private void ToolStripButton1_Click(object sender, System.EventArgs e)
		{
			// Flips the disabled flag of the working copy, redraws its status, writes glbFB back
			// through Insert_glbFB_in_FB_LIST and refreshes its grid row.
			glbFB.Deaktiviert = !glbFB.Deaktiviert;
			Draw_Deaktiviert_Status(glbFB.Deaktiviert);
			Insert_glbFB_in_FB_LIST();
			Update_FB_in_DGV(ref glbFB);
		}

		private void TextBox1_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Enter in TextBox1 rebuilds the grid from the typed text, the same as clicking
			// PictureBox1.
			if (e.KeyChar == '\r')
			{
				Fill_dgv_FB_List(TextBox1.Text);
			}
		}

		private void PictureBox1_Click(object sender, System.EventArgs e)
		{
			Fill_dgv_FB_List(TextBox1.Text);
		}

		private void frm_FB_EDITOR_ResizeEnd(object sender, System.EventArgs e)
		{
		}

		private void dgv_FB_List_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				// A right-click cancels any pending drag source row.
				nRowIndex = -1;
				var dgv = dgv_FB_List;
				// The cursor is converted to form client coordinates and shifted by
				// SplitContainer1.Top to get grid coordinates. This matches the grid only while
				// its left edge and top line up with those offsets.
				Point p = PointToClient(Cursor.Position);
				p.Y -= SplitContainer1.Top;
				DataGridView.HitTestInfo hit = dgv.HitTest(p.X, p.Y);
				// A click outside any cell gives -1 indices, so the indexer throws. The exception
				// is swallowed and nothing is selected or reloaded.
				try
				{
					dgv[hit.ColumnIndex, hit.RowIndex].Selected = true;
					dgv_FB_List_CLICK(false);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
				}
				// The create-new entry appears only when the right-click missed every cell.
				if (hit == DataGridView.HitTestInfo.Nowhere | hit.ColumnIndex < 0 | hit.RowIndex < 0)
				{
					FBManagerNEUAnlegenToolStripMenuItem.Visible = true;
				}
				else
				{
					FBManagerNEUAnlegenToolStripMenuItem.Visible = false;
				}
				ContextMenuStrip1.Show(dgv_FB_List, p);
			}
		}

		private void dgv_FB_List_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// nRowIndex is the dragged source row, and -1 means no drag is in progress. DragLeave,
			// a right-click and a completed move all reset it to -1.
			if (nRowIndex > -1)
			{
				var con = dgv_FB_List;
				var cp = new Point(e.X, e.Y);
				var clientPoint = con.PointToClient(cp);
				var hit = dgv_FB_List.HitTest(clientPoint.X, clientPoint.Y);
				if (hit.RowIndex != -1)
				{
					// Saves unsaved edits of the block on screen into the list before renumbering,
					// so they survive the reorder.
					if (LastControl != null)
					{
						Save_Controls_into_glbFB();
						Insert_glbFB_in_FB_LIST();
					}

					if (GlobalFile.fb_Types_List.Count > 0)
					{
						if (hit.RowIndex == -1)
						{
							NewRowIndex = dgv_FB_List.NewRowIndex;
						}
						else
						{
							NewRowIndex = hit.RowIndex;
						}

						if (NewRowIndex != nRowIndex)
						{
							// Column 0 holds each row's block number. Nr1 is the dragged block and
							// Nr2 is the block it was dropped on.
							int Nr1 = Conversions.ToInteger(dgv_FB_List.Rows[nRowIndex].Cells[0].Value);
							int Nr2 = Conversions.ToInteger(dgv_FB_List.Rows[NewRowIndex].Cells[0].Value);
							// The first pass records each block's current number in OldNR, so the
							// tree view can later be told old-to-new numbers.
							for (int i = 0, loopTo = GlobalFile.GLB_FB_LIST.Count - 1; i <= loopTo; i++)
							{
								object tmpObj = RuntimeHelpers.GetObjectValue(GlobalFile.GLB_FB_LIST[i]);
								var fETmp = default(structFB);
								var fTmp = tmpObj == null ? fETmp : (structFB)tmpObj;

								fTmp.OldNR = fTmp.NR;
								GlobalFile.GLB_FB_LIST[i] = fTmp;
							}

							// The second pass doubles every number and gives the dragged block
							// 2*Nr2-1, an odd slot just below the target. Example with blocks 1 to
							// 4, dragging 4 onto 2: the numbers become 2, 4, 6 and 3, which puts
							// the blocks in the order 1, 4, 2, 3.
							for (int i = 0, loopTo1 = GlobalFile.GLB_FB_LIST.Count - 1; i <= loopTo1; i++)
							{
								object tmpObj = RuntimeHelpers.GetObjectValue(GlobalFile.GLB_FB_LIST[i]);
								var fETmp = default(structFB);
								var f = tmpObj == null ? fETmp : (structFB)tmpObj;

								if (f.NR == Nr1)
								{
									f.NR = Nr2 * 2 - 1;
									GlobalFile.GLB_FB_LIST[i] = f;
								}
								else
								{
									f.NR *= 2;
									GlobalFile.GLB_FB_LIST[i] = f;
								}
							}

							// After sorting with FB_Sortierer, blocks are renumbered 1, 2, 3 and
							// so on in list order. Each block whose number changed adds an entry
							// keyed by its old number; in the example above the map gets 4->2,
							// 2->3 and 3->4. Hashtable.Add throws on a repeated key, so old
							// numbers must be unique.
							int nr = 1;
							var c = new FB_Sortierer();
							GlobalFile.GLB_FB_LIST.Sort(c);
							var HashList = new Hashtable();
							for (int i = 0, loopTo2 = GlobalFile.GLB_FB_LIST.Count - 1; i <= loopTo2; i++)
							{
								object tmpObj = RuntimeHelpers.GetObjectValue(GlobalFile.GLB_FB_LIST[i]);
								var fETmp = default(structFB);
								var f = tmpObj == null ? fETmp : (structFB)tmpObj;

								FB_LIST_Change tmp;
								tmp.Nr1 = f.OldNR;
								tmp.NR2 = nr;
								if (nr != f.OldNR)
								{
									HashList.Add(f.OldNR, tmp);
								}

								f.OldNR = nr;
								f.NR = nr;
								GlobalFile.GLB_FB_LIST[i] = f;
								nr++;
							}
							Fill_dgv_FB_List("");
							// Tree view layout is suspended and DoNoActualizeTreeview is set while
							// the number map is applied. Both are undone once the new row is
							// selected.
							if (GlobalFile.frm_ProjectTreeview0 != null)
							{
								GlobalFile.frm_ProjectTreeview0.TreeView2.SuspendLayout();
								GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
								DoNoActualizeTreeview = true;
							}
							if (GlobalFile.frm_ProjectTreeview0 != null)
							{
								Cursor = Cursors.WaitCursor;
								// Change_FB receives the old-to-new map so the tree view can
								// follow the renumbering, with a wait cursor shown meanwhile.
								GlobalFile.frm_ProjectTreeview0.Change_FB(ref HashList);
								Cursor = Cursors.Default;
							}
							HashList = null;

							// Selects the drop row and highlights Nr2 formatted with two digits,
							// so 2 becomes "02".
							dgv_FB_List.Rows[NewRowIndex].Selected = true;
							HighLightListView(Strings.Format(Nr2, "00"));
							nRowIndex = -1;
							DragDropDran = -1;
							if (GlobalFile.frm_ProjectTreeview0 != null)
							{
								GlobalFile.frm_ProjectTreeview0.TreeView2.ResumeLayout();
								GlobalFile.frm_ProjectTreeview0.TreeView2.Invalidate();
								DoNoActualizeTreeview = false;
							}
							// Timer1 repeats the selection and loads the block for the drop row
							// once this event has finished.
							Timer1.Enabled = true;
						}
						else
						{
							// When a block is dropped on its own row there is no renumbering. Only
							// the block with that number is loaded into glbFB and drawn.
							int Nr2 = Conversions.ToInteger(dgv_FB_List.Rows[NewRowIndex].Cells[0].Value);
							foreach (object structTmpLoopForEachObj in GlobalFile.GLB_FB_LIST)
							{
								{
									var withBlock = RuntimeHelpers.GetObjectValue(structTmpLoopForEachObj);
									var fETmp = default(structFB);
									var structTmp = withBlock == null ? fETmp : (structFB)withBlock;
									if (structTmp.NR == Nr2)
									{
										glbFB = structTmp;
										FB_Draw(glbFB);
										HighLightListView(Strings.Format(Nr2, "00"));
										break;
									}
								}
							}
						}
					}
				}
			}
		}

		private void dgv_FB_List_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Every drag entering the grid is accepted as a copy, whatever data it carries.
			e.Effect = DragDropEffects.Copy;
		}

		private void dgv_FB_List_DragLeave(object sender, System.EventArgs e)
		{
			nRowIndex = -1;
		}

		private void Timer1_Tick(object sender, System.EventArgs e)
		{
			// One-shot: the timer turns itself off on its first tick.
			Timer1.Enabled = false;
			// Acts only after a move has set NewRowIndex. It loads the block whose number the
			// selected row shows, then clears NewRowIndex.
			if (NewRowIndex != -1)
			{
				dgv_FB_List.Rows[NewRowIndex].Selected = true;
				int Nr2 = Conversions.ToInteger(dgv_FB_List.Rows[NewRowIndex].Cells[0].Value);
				foreach (object structTmpLoopForEachObj in GlobalFile.GLB_FB_LIST)
				{
					{
						var withBlock = RuntimeHelpers.GetObjectValue(structTmpLoopForEachObj);
						var fETmp = default(structFB);
						var structTmp = withBlock == null ? fETmp : (structFB)withBlock;
						if (structTmp.NR == Nr2)
						{
							glbFB = structTmp;
							FB_Draw(glbFB);
							HighLightListView(Strings.Format(Nr2, "00"));
							break;
						}
					}
				}
				NewRowIndex = -1;
			}
		}

		private void FBIMPORTToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			var fbi = new frm_FB_Import();
			if (fbi.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				var dg = fbi.dgv_FB_List;
				DataGridViewSelectedRowCollection rows = dg.SelectedRows;
				// Selected rows of the import dialog are handled last to first. Each row's column
				// 0 number is looked up in the dialog's tFB_LIST.
				for (int j = rows.Count - 1; j >= 0; j -= 1)
				{
					int nr = -1;
					nr = Conversions.ToInteger(rows[j].Cells[0].Value);
					bool ende = false;
					foreach (object structCopyLoopForEachObj in fbi.tFB_LIST.Values)
					{
						{
							var withBlock = RuntimeHelpers.GetObjectValue(structCopyLoopForEachObj);
							var fETmp = default(structFB);
							var structCopy = withBlock == null ? fETmp : (structFB)withBlock;
							if (nr == structCopy.NR)
							{
								// Finds the type template whose Filename equals the imported
								// block's Typ, compared case-sensitively. Only the first match is
								// used.
								foreach (object structLoopForEachObj in GlobalFile.fb_Types_List)
								{
									{
										var withBlock1 = RuntimeHelpers.GetObjectValue(structLoopForEachObj);
										var fETmp1 = default(structFB);
										var structBdn = withBlock1 == null ? fETmp1 : (structFB)withBlock1;
										if (Operators.CompareString(structCopy.Typ, structBdn.Filename, false) == 0)
										{
											// The new block is built from the template and gets a
											// fresh number from getNewNumber.
											int Nr = getNewNumber();
											var f = structBdn;
											f.Typ = structBdn.Filename;
											f.Name = structBdn.Name;
											f.Description_Private = GlobalFile.Language.GetString("*FB_Description_Private");
											f.Vendor = structBdn.Vendor;
											f.Copyright = structBdn.Copyright;
											f.Version = structBdn.Version;
											f.DateCreated = structBdn.DateCreated;
											f.NR = Nr;
											f.Trigger_Bedingung = structBdn.Trigger_Bedingung;
											if (structBdn.Trigger_MUST == -1)
											{
												f.Trigger = 1;
											}
											else
											{
												f.Trigger = structBdn.Trigger_MUST;
											}

											// Parameter types, optional flags and descriptions
											// come from the template, while the values come from
											// the imported copy by index. The copy therefore needs
											// at least as many inputs and outputs as the template,
											// or the indexer throws.
											int n = structBdn.In_ParameterLength - 1;
											f.In_Parameter_Type = new string[n + 1];
											f.In_Parameter_Optional = new int[n + 1];
											f.In_Parameter_Description = new string[n + 1];
											f.In_Parameter = new PV_Struct[n + 1];
											f.In_ParameterLength = n + 1;
											for (int i = 0, loopTo = n; i <= loopTo; i++)
											{
												f.In_Parameter_Type[i] = structBdn.In_Parameter_Type[i];
												f.In_Parameter_Optional[i] = structBdn.In_Parameter_Optional[i];
												f.In_Parameter_Description[i] = structBdn.In_Parameter_Description[i];
												f.In_Parameter[i] = structCopy.In_Parameter[i];
											}

											n = structBdn.Out_ParameterLength - 1;
											f.Out_Parameter_Type = new string[n + 1];
											f.Out_Parameter_Optional = new int[n + 1];
											f.Out_Parameter_Description = new string[n + 1];
											f.Out_Parameter = new PV_Struct[n + 1];
											f.Out_ParameterLength = n + 1;
											for (int i = 0, loopTo1 = n; i <= loopTo1; i++)
											{
												f.Out_Parameter_Type[i] = structBdn.Out_Parameter_Type[i];
												f.Out_Parameter_Optional[i] = structBdn.Out_Parameter_Optional[i];
												f.Out_Parameter_Description[i] = structBdn.Out_Parameter_Description[i];
												f.Out_Parameter[i] = structCopy.Out_Parameter[i];
											}
											// While Temp_FBNR is -1, the first imported block gets
											// tFB_PVadr as its first input if that address has a
											// positive Anzahl. Its preset is cleared and its width
											// is set from the input's type: 32 for REAL or DINT, 1
											// for BIT, 8 for BYTE and 16 otherwise. Temp_FBNR then
											// becomes -2 either way, so later blocks are left
											// alone.
											if (Temp_FBNR == -1)
											{
												if (tFB_PVadr.Anzahl > 0)
												{
													f.In_Parameter[0] = tFB_PVadr;
													f.In_Parameter[0].sVorgabe = "";
													string fb = f.In_Parameter_Type[0];
													if (Operators.CompareString(fb, "REAL", false) == 0 || Operators.CompareString(fb, "DINT", false) == 0)
													{
														f.In_Parameter[0].Anzahl = 32;
													}
													else if (Operators.CompareString(fb, "BIT", false) == 0)
													{
														f.In_Parameter[0].Anzahl = 1;
													}
													else if (Operators.CompareString(fb, "BYTE", false) == 0)
													{
														f.In_Parameter[0].Anzahl = 8;
													}
													else if (Operators.CompareString(fb, "INT", false) == 0)
													{
														f.In_Parameter[0].Anzahl = 16;
													}
													else
													{
														f.In_Parameter[0].Anzahl = 16;
													}
												}
												Temp_FBNR = -2;
											}

											// The category comes from the template, while the
											// description and trigger settings set above are
											// replaced by those of the imported copy. Every
											// imported block starts enabled.
											f.Deaktiviert = false;
											f.Kategorie = structBdn.Kategorie;
											f.Description_Private = structCopy.Description_Private;
											f.Trigger = structCopy.Trigger;
											f.Trigger_Bedingung = structCopy.Trigger_Bedingung;
											GlobalFile.GLB_FB_LIST.Add(f);
											// ende stops both the template search and the tFB_LIST
											// search once the block has been added.
											ende = true;
											break;
										}
										if (ende == true)
										{
											break;
										}
									}
								}
								if (ende == true)
								{
									break;
								}
							}
						}
					}
				}
				// The grid is rebuilt once, after all selected blocks have been added.
				Fill_dgv_FB_List("");
			}
		}


		#region STEUERUNG

		/// <summary>
		/// Sets one GR value, chosen in frmChangePV mode 0, on inputs, outputs or both according to
		/// was. Only parameters with a positive Anzahl change, and the cast to byte keeps the low 8
		/// bits, so 256 becomes 0. Nothing happens if no block is loaded (NR below 1) or the dialog
		/// is cancelled.
		/// </summary>
		public void ChangeGR(IN_OUT was)
		{
			if (glbFB.NR < 1)
			{
				return;
			}
			string pvadrText = string.Empty;
			var ch = new frmChangePV(0, pvadrText, -1);
			if (ch.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				int gr = ch.getValue;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_)
				{
					for (int j = 0, loopTo = glbFB.In_ParameterLength - 1; j <= loopTo; j++)
					{
						if (glbFB.In_Parameter[j].Anzahl > 0)
						{
							glbFB.In_Parameter[j].GR = (byte)gr;
						}
					}
				}
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_)
				{
					for (int j = 0, loopTo1 = glbFB.Out_ParameterLength - 1; j <= loopTo1; j++)
					{
						if (glbFB.Out_Parameter[j].Anzahl > 0)
						{
							glbFB.Out_Parameter[j].GR = (byte)gr;
						}
					}
				}
				FB_Draw(glbFB);
				// glbFB is a working copy, so the edit reaches the list only through
				// Insert_glbFB_in_FB_LIST.
				Insert_glbFB_in_FB_LIST();
			}
		}

		/// <summary>
		/// Works like ChangeGR but sets PV, using frmChangePV mode 1 and the same byte cast.
		/// </summary>
		public void ChangePV(IN_OUT was)
		{
			if (glbFB.NR < 1)
			{
				return;
			}
			string pvadrText = string.Empty;
			var ch = new frmChangePV(1, pvadrText, -1);
			if (ch.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				int pv = ch.getValue;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_)
				{
					for (int j = 0, loopTo = glbFB.In_ParameterLength - 1; j <= loopTo; j++)
					{
						if (glbFB.In_Parameter[j].Anzahl > 0)
						{
							glbFB.In_Parameter[j].PV = (byte)pv;
						}
					}
				}
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_)
				{
					for (int j = 0, loopTo1 = glbFB.Out_ParameterLength - 1; j <= loopTo1; j++)
					{
						if (glbFB.Out_Parameter[j].Anzahl > 0)
						{
							glbFB.Out_Parameter[j].PV = (byte)pv;
						}
					}
				}
				FB_Draw(glbFB);
				Insert_glbFB_in_FB_LIST();
			}
		}

		/// <summary>
		/// Works like ChangeGR but sets Offset, using mode 2 and a cast to short.
		/// </summary>
		public void ChangeOffset(IN_OUT was)
		{
			if (glbFB.NR < 1)
			{
				return;
			}
			string pvadrText = string.Empty;
			var ch = new frmChangePV(2, pvadrText, -1);
			if (ch.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				int offs = ch.getValue;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_)
				{
					for (int j = 0, loopTo = glbFB.In_ParameterLength - 1; j <= loopTo; j++)
					{
						if (glbFB.In_Parameter[j].Anzahl > 0)
						{
							glbFB.In_Parameter[j].Offset = (short)offs;
						}
					}
				}
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_)
				{
					for (int j = 0, loopTo1 = glbFB.Out_ParameterLength - 1; j <= loopTo1; j++)
					{
						if (glbFB.Out_Parameter[j].Anzahl > 0)
						{
							glbFB.Out_Parameter[j].Offset = (short)offs;
						}
					}
				}
				FB_Draw(glbFB);
				Insert_glbFB_in_FB_LIST();
			}
		}

		/// <summary>
		/// Lays parameters out one after another from a start address chosen in frmChangePV mode
		/// 10. The dialog is seeded with the first input's address for IN_ or IN_OUT_, otherwise
		/// the first output's. Offsets are bit positions 0 to 15 in a 16-bit word, and the method
		/// returns early if no block is loaded or the seeding list is empty.
		/// </summary>
		public void ChangeBitStructure_Auto(IN_OUT was)
		{
			if (glbFB.NR < 1)
			{
				return;
			}
			string pvadrText = string.Empty;
			if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_)
			{
				if (glbFB.In_Parameter.Length < 1)
				{
					return;
				}
				pvadrText = new PVADR(glbFB.In_Parameter[0].GR, glbFB.In_Parameter[0].PV, glbFB.In_Parameter[0].Offset, glbFB.In_Parameter[0].Anzahl, 0).ToString();
			}
			else
			{
				if (glbFB.Out_Parameter.Length < 1)
				{
					return;
				}
				pvadrText = new PVADR(glbFB.Out_Parameter[0].GR, glbFB.Out_Parameter[0].PV, glbFB.Out_Parameter[0].Offset, glbFB.Out_Parameter[0].Anzahl, 0).ToString();
			}
			var ch = new frmChangePV(10, pvadrText, -1);
			if (ch.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				PVADR pvadr = ch.getPV;
				int gr = pvadr.GR;
				int pv = pvadr.PV;
				int offs = pvadr.Offset;
				int anz = pvadr.BitAnzahl;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_)
				{
					for (int i = 0, loopTo = glbFB.In_ParameterLength - 1; i <= loopTo; i++)
					{
						// Inputs with a preset in sVorgabe keep their address and do not advance
						// the position; outputs are all laid out.
						if (glbFB.In_Parameter[i].sVorgabe is null || glbFB.In_Parameter[i].sVorgabe.Trim().Length < 1)
						{
							string Txt = glbFB.In_Parameter_Type[i];
							// Alignment before placing: BIT goes at the current bit, and BYTE
							// moves to the next word if it would cross 16 bits, that is, if the
							// offset is above 8. Any other type starts a fresh word when the
							// offset is not 0.
							if (Operators.CompareString(Txt, "BIT", false) == 0)
							{
							}
							else if (Operators.CompareString(Txt, "BYTE", false) == 0)
							{
								if (offs + 8 > 16)
								{
									offs = 0;
									pv += 1;
									// PV wraps from above 255 to pv-255 in the next GR, so 256
									// becomes 1.
									if (pv > 255)
									{
										pv -= 255;
										gr += 1;
									}
								}
							}
							else if (offs != 0)
							{
								offs = 0;
								pv += 1;
								if (pv > 255)
								{
									pv -= 255;
									gr += 1;
								}
							}


							glbFB.In_Parameter[i].GR = (byte)gr;
							glbFB.In_Parameter[i].PV = (byte)pv;
							glbFB.In_Parameter[i].Offset = (short)offs;
							Txt = glbFB.In_Parameter_Type[i];
							// Advances by the type's width: BIT 1 bit and BYTE 8 bits, rolling to
							// the next word past 15; REAL and DINT two words; INT, WORD, ARRAY INT
							// and unknown types one word; DOUBLE and QUAD four words. Example
							// starting at 10.0: BIT at 10.0, BIT at 10.1, BYTE at 10.2, INT moved
							// to 11.0, REAL at 12.0, ending at 14.
							if (Operators.CompareString(Txt, "BIT", false) == 0)
							{
								offs += 1;
								if (offs > 15)
								{
									offs = 0;
									pv += 1;
								}
								glbFB.In_Parameter[i].Anzahl = 1;
							}
							else if (Operators.CompareString(Txt, "BYTE", false) == 0)
							{
								offs += 8;
								if (offs > 15)
								{
									offs = 0;
									pv += 1;
								}
								glbFB.In_Parameter[i].Anzahl = 8;
							}
							else if (Operators.CompareString(Txt, "REAL", false) == 0 || Operators.CompareString(Txt, "DINT", false) == 0)
							{
								glbFB.In_Parameter[i].Anzahl = 32;
								pv += 2;
							}
							else if (Operators.CompareString(Txt, "INT", false) == 0 || Operators.CompareString(Txt, "WORD", false) == 0 || Operators.CompareString(Txt, "ARRAY INT", false) == 0)
							{
								glbFB.In_Parameter[i].Anzahl = 16;
								pv += 1;
							}
							else if (Operators.CompareString(Txt, "DOUBLE", false) == 0 || Operators.CompareString(Txt, "QUAD", false) == 0)
							{
								glbFB.In_Parameter[i].Anzahl = 64;
								pv += 4;
							}
							else
							{
								glbFB.In_Parameter[i].Anzahl = 16;
								pv += 1;
							}

							// Catches words that moved past 255 during the advance, including the
							// BIT and BYTE roll-overs above.
							if (pv > 255)
							{
								pv -= 255;
								gr += 1;
							}
						}
					}
				}

				// For IN_OUT_ the outputs continue from where the inputs ended, because gr, pv and
				// offs carry over.
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_)
				{
					for (int i = 0, loopTo1 = glbFB.Out_ParameterLength - 1; i <= loopTo1; i++)
					{
						string Txt = glbFB.Out_Parameter_Type[i];
						if (Operators.CompareString(Txt, "BIT", false) == 0)
						{
						}
						else if (Operators.CompareString(Txt, "BYTE", false) == 0)
						{
							if (offs + 8 > 16)
							{
								offs = 0;
								pv += 1;
								if (pv > 255)
								{
									pv -= 255;
									gr += 1;
								}
							}
						}
						else if (offs != 0)
						{
							offs = 0;
							pv += 1;
							if (pv > 255)
							{
								pv -= 255;
								gr += 1;
							}
						}

						glbFB.Out_Parameter[i].GR = (byte)gr;
						glbFB.Out_Parameter[i].PV = (byte)pv;
						glbFB.Out_Parameter[i].Offset = (short)offs;
						Txt = glbFB.Out_Parameter_Type[i];
						if (Operators.CompareString(Txt, "BIT", false) == 0)
						{
							offs += 1;
							if (offs > 15)
							{
								offs = 0;
								pv += 1;
							}
							glbFB.Out_Parameter[i].Anzahl = 1;
						}
						else if (Operators.CompareString(Txt, "BYTE", false) == 0)
						{
							offs += 8;
							if (offs > 15)
							{
								offs = 0;
								pv += 1;
							}
							glbFB.Out_Parameter[i].Anzahl = 8;
						}
						else if (Operators.CompareString(Txt, "REAL", false) == 0 || Operators.CompareString(Txt, "DINT", false) == 0)
						{
							glbFB.Out_Parameter[i].Anzahl = 32;
							pv += 2;
						}
						else if (Operators.CompareString(Txt, "INT", false) == 0 || Operators.CompareString(Txt, "WORD", false) == 0 || Operators.CompareString(Txt, "ARRAY INT", false) == 0)
						{
							glbFB.Out_Parameter[i].Anzahl = 16;
							pv += 1;
						}
						else if (Operators.CompareString(Txt, "DOUBLE", false) == 0 || Operators.CompareString(Txt, "QUAD", false) == 0)
						{
							glbFB.Out_Parameter[i].Anzahl = 64;
							pv += 4;
						}
						else
						{
							glbFB.Out_Parameter[i].Anzahl = 16;
							pv += 1;
						}

						if (pv > 255)
						{
							pv -= 255;
							gr += 1;
						}
					}
				}
				// Redraws the block and writes glbFB back into the list, as ChangeGR does.
				FB_Draw(glbFB);
				Insert_glbFB_in_FB_LIST();
			}
		}

		#endregion
	}
}
