/*
 * Handles edits in the PV grid Gruppe_Einzel of the group editor form. Each edited column goes to
 * its own handling branch, and when a variable type takes up several rows, the neighbouring rows
 * are cleared or claimed. The form also draws the current group number into the grid's header
 * corner, moves the current cell on a right click, marks groups as reserved, and saves and
 * restores column widths, the last group and the splitter position in VSettings.xml under
 * GlobalFile.SysPath. One form instance is reused through getInstance, and CellValueChanged
 * detaches itself while it runs so that its own cell writes do not call it again.
 */
using System;
using System.Windows.Forms;
using ValvoTra;

namespace ValvoTra
{
	public partial class frmVDFGruppe : System.Windows.Forms.Form
	{
		/// <summary>
		/// Branches on the edited column: 0 global name, 1 variable type, 2 channel, 3 station, 4
		/// data range, 5 offset, 6 count, 7 mode, 8 interval, 9 default value. The edited row is
		/// addressed in VDF_Backup together with the group selected in dgvGroups.
		/// </summary>
		private void CellValueChanged(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{
			// das hier gibt das veränderte Feld im VDF_Backup mit Werten
			_changeFlag = true;

			// Requires a current cell in dgvGroups. Its row index is the group, and e.RowIndex is
			// the PV row inside that group.
			int GrIndex = dgvGroups.CurrentCell.RowIndex;
			int pvIndex = e.RowIndex;

			// Many branches below write other cells of the same grid. Each of those writes would
			// raise CellValueChanged again and recurse while the handler is attached.
			Gruppe_Einzel.CellValueChanged -= CellValueChanged;

			try
			{
			//column validation
			
			if (e.RowIndex > 0 & e.ColumnIndex != 0)
			{
				// Shifting by 3 maps case 0 to column 3, case 2 to column 5 and case 3 to column
				// 6. These columns must hold numbers in every row after the first, so typing "abc"
				// into the offset column leaves "0" there before setOffset reads it.
				switch (e.ColumnIndex - 3)
				{
					case 0: // Station
					case 2: // Offset
					case 3: // Anzahl
						{
							string vValue =Microsoft.VisualBasic.CompilerServices.Conversions.ToString( Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value);
							if (!Microsoft.VisualBasic.CompilerServices.Versioned.IsNumeric(vValue))
							{
								Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value = "0";
							}

							break;
						}
				}
			}
			
			//change global name
			if (e.ColumnIndex == 0)
			{ // global name
				string vGlobalname =Microsoft.VisualBasic.CompilerServices.Conversions.ToString( Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value);

				// A null cell value stores "0" as the global name instead of null.
				if (vGlobalname == null)
					VDF_Backup[dgvGroups.CurrentCell.RowIndex,e.RowIndex].GlobalName = "0";
				else
					VDF_Backup[dgvGroups.CurrentCell.RowIndex,e.RowIndex].GlobalName = vGlobalname;
				GlobalNamesChanged = true;
			}
			else if (e.ColumnIndex == 1)
			{ // variablentyp
				// Runs before setVarTyp, so it switches on the type code VDF_Backup holds at this
				// point. Codes 8, 9 and 12 to 18 all reset the count cell to "1" and Anzahl to 0.
				switch (VDF_Backup[GrIndex,pvIndex].VariablenTyp)
				{
					case 8:
					{
						Gruppe_Einzel[6,pvIndex].Value = "1";
						VDF_Backup[GrIndex,pvIndex].Anzahl = 0;

						break;
					}

					case 9:
					case 12:
					case 13:
					case 14:
					case 15:
					case 16:
					case 17:
					case 18:
					{
						// set anzahl to 0
						Gruppe_Einzel[6,pvIndex].Value = "1";
						VDF_Backup[GrIndex,pvIndex].Anzahl = 0;
						break;
					}
				}

				setVarTyp(GrIndex, pvIndex);

				// Switches on the type text now shown in the edited cell.
				switch (Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value.ToString())
				{
					case "VDF Absolut":
					{
						double vDouble1;
						// A row that spanned several PVs frees its following rows, capped at 255
						// and never at an index of 256 or more. Example: pvIndex 5 with count 3
						// gives vDouble1 = 2, so rows 6 and 7 are reset.
						if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) > 1)
						{
							vDouble1 = System.Math.Round(Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) - 1);
							if (vDouble1 > 255) vDouble1 = 255;
							int tindex1 = GrIndex;
							double vDouble2 = pvIndex + vDouble1;
							for (double count = pvIndex + 1; count <= vDouble2; count += 1)
							{
								if (count < 256)
									resetPV(tindex1, (int) Math.Round(count), false);
							}
						}

						Gruppe_Einzel[6,pvIndex].Value = 1;
						VDF_Backup[GrIndex,pvIndex].Anzahl = 0;
						break;
					}

					case "BOOLEAN":
					case "BYTE":
					case "INTEGER":
					case "WORD":
					{
						double vDouble1;
						// The same release of following rows as above. Example: pvIndex 4 with
						// count 3 gives 4 + 3 - 1 = 6, so rows 5 and 6 are reset before the row
						// shrinks to a single PV.
						if ( Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) > 1)
						{
							int tindex1 = pvIndex + 1;
							vDouble1 = System.Math.Round(pvIndex + Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) - 1);

							for (int count = tindex1; count <= vDouble1; count++)
							{
								if (count < 256)
									resetPV(GrIndex, count, false);
							}
						}

						Gruppe_Einzel[6,e.RowIndex].Value = 1;
						if (MultiPVEnabled)
							setMultiPV(e.RowIndex, 1);

						break;
					}

					case "ARRAY OF BIT":
					case "ARRAY OF BYTE":
					case "ARRAY OF INTEGER":
					case "ARRAY OF WORD":
					case "ARRAY OF DINT":
					case "ARRAY OF REAL":
					case "ARRAY OF STRING":
					case "ARRAY OF QUAD":
					case "ARRAY OF DOUBLE":
					{
						// Array types only recolour the group; the count column and the following
						// rows stay as they are.
						ColorizeGroup();

						break;
					}

					case "DINT":
					case "REAL":
					{
						// einfache PV sind 4 byte groß
						if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) > 1)
						{
							int tindex2 = pvIndex + 1;
							// sample: array 1 to 10: current 8 selected
							double vDouble1 = System.Math.Round(pvIndex + Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) - 1);
							// 8+10-1=17 = letzter
							for (int count = tindex2; count <= vDouble1; count++)
							{
								if (count < 256)
									resetPV(GrIndex, count, false);
							}
						}

						// A DINT or REAL needs two PV addresses, so CheckFollowingPVAddresses must
						// report at least 2 starting at this row. The row index is cast to byte,
						// which keeps only indices 0 to 255 unchanged. If too few addresses are
						// free, the pending edit is ended and committed, and then the type cell is
						// set back to VarTyp_Stringfield[0].
						if (CheckFollowingPVAddresses((byte) e.RowIndex, 2) >= 2)
						{
							Gruppe_Einzel[6,e.RowIndex].Value = 2;
							VDF_Backup[dgvGroups.CurrentCell.RowIndex,e.RowIndex].Anzahl = 1;
							if (MultiPVEnabled)
								setMultiPV(e.RowIndex, 2);
						}
						else
						{
							Gruppe_Einzel.EndEdit();
							Gruppe_Einzel.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit);
							Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value = VarTyp_Stringfield[0];
						}

						ColorizeGroup();

						break;
					}

					case "QUAD":
					case "DOUBLE":
					{
						if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) > 1)
						{
							int tindex2 = pvIndex + 1;
							//sample: array 1 to 10: current 8 selected
							double vDouble1 = System.Math.Round(pvIndex + Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,pvIndex].Value) - 1);
							//8+10-1=17 = letzter 
							for (int count = tindex2; count <= vDouble1; count++)
							{
								if (count < 256)
									resetPV(GrIndex, count, false);
							}
						}

						// The same check as for DINT and REAL, but QUAD and DOUBLE need four PV
						// addresses.
						if (CheckFollowingPVAddresses((byte) e.RowIndex, 4) >= 4)
						{
							Gruppe_Einzel[6,e.RowIndex].Value = 4;
							VDF_Backup[dgvGroups.CurrentCell.RowIndex,e.RowIndex].Anzahl = 1;
							if (MultiPVEnabled)
								setMultiPV(e.RowIndex, 4);
						}
						else
						{
							Gruppe_Einzel.EndEdit();
							Gruppe_Einzel.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit);
							Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value = VarTyp_Stringfield[0];
						}

						ColorizeGroup();

						break;
					}
				}
			}
			else if (e.ColumnIndex == 2)
			{
				//kanal typ change
				setKanal(GrIndex, pvIndex);
				setOffset(GrIndex, pvIndex);
				setGroupColors(dgvGroups.CurrentCell.RowIndex);

				// Channel Kanal_Stringfield[12] and mode Modus_Stringfield[3] are kept paired.
				// Choosing that channel forces the FIFO mode, and leaving it while the mode is
				// still FIFO drops the mode back to index 0. The mode column at 279 mirrors this
				// pairing from the other side.
				if (object.Equals(Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value, Kanal_Stringfield[12]))
				{
					Gruppe_Einzel[7,e.RowIndex].Value = Modus_Stringfield[3]; // fifo table
				}
				else if (object.Equals(Gruppe_Einzel[7, e.RowIndex].Value, Modus_Stringfield[3]))
				{
					Gruppe_Einzel[7,e.RowIndex].Value = Modus_Stringfield[0]; // cyclic
				}

				// When the row spans more than one PV and MultiPVEnabled is set, setMultiPV
				// receives the count parsed by Val and rounded; a count cell of "4" gives 4.
				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6, e.RowIndex].Value) > 1 && MultiPVEnabled)
					setMultiPV(e.RowIndex, (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)));

				SetComboBoxDataRangeCells(pvIndex);
				ColorizeGroup();

				if (!object.Equals(Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value, Modus_Stringfield[0]))
				{
					CheckVDFLimitations(dgvGroups.CurrentCell.RowIndex);
				}
			}
			else if (e.ColumnIndex == 3)
			{
				// Columns 3, 4, 5 and 8 follow the same pattern: the per-column setter first, then
				// the multi-PV propagation when the count is above 1.
				setStation(GrIndex, pvIndex);
				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)  > 1 )
				{
					if (MultiPVEnabled)
						setMultiPV(e.RowIndex, (int) Math.Round(Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value) ));
				}
			}
			else if (e.ColumnIndex == 4)
			{
				setDatenbereich(GrIndex, pvIndex);
				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value) > 1)
				{
					if (MultiPVEnabled)
						setMultiPV(e.RowIndex, (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)));
				}
			}
			else if (e.ColumnIndex == 5)
			{
				setOffset(GrIndex, pvIndex);
				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value) > 1)
				{
					if (MultiPVEnabled)
						setMultiPV(e.RowIndex, (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)));
				}
			}
			else if (e.ColumnIndex == 6)
			{
				// A count edit only calls setAnzahl and does no multi-PV propagation.
				setAnzahl(GrIndex, pvIndex);
			}
			else if (e.ColumnIndex == 7)
			{
				if (object.Equals(Gruppe_Einzel[e.ColumnIndex,e.RowIndex].Value, Modus_Stringfield[3]))
				{
					Gruppe_Einzel[2,e.RowIndex].Value = Kanal_Stringfield[12]; // fifo channel
				}
				else if (object.Equals(Gruppe_Einzel[2, e.RowIndex].Value, Kanal_Stringfield[12]))
				{
					Gruppe_Einzel[2,e.RowIndex].Value = Kanal_Stringfield[0];
				}

				setModus(GrIndex, pvIndex);

				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)  > 1 && MultiPVEnabled)
					setMultiPV(e.RowIndex, (int) Math.Round(Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)));
					
				setGroupColors(dgvGroups.CurrentCell.RowIndex);
				ColorizeGroup();
			}
			else if (e.ColumnIndex == 8)
			{
				setIntervall(GrIndex, pvIndex);
				if (Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value)  > 1)
				{
					if (MultiPVEnabled)
						setMultiPV(e.RowIndex, (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(Gruppe_Einzel[6,e.RowIndex].Value) ));
				}
			}
			else if (e.ColumnIndex == 9)
			{
				// Column 9 reaches setVorgabe only while m_pasteFromClipboard is set; other edits
				// to this column are not passed on here.
				if (m_pasteFromClipboard)
				{
					setVorgabe(GrIndex,pvIndex);
				}
			}

			}
			finally
			{
			// Re-attaches the handler detached at the start, also when an exception occurs above.
			Gruppe_Einzel.CellValueChanged += CellValueChanged;
			}
		}

		/// <summary>
		/// Refills the grid for the given group and clears the selection. Invalidating cell (-1,
		/// -1) makes CellPainting redraw the header corner with the new group number. The search
		/// label then gets the localized texts plus the group number.
		/// </summary>
		public void GruppenChange(int Gruppe)
		{
			FillGruppe(Gruppe);
			Gruppe_Einzel.ClearSelection();
			
		    Gruppe_Einzel.InvalidateCell(-1, -1);
					
			lblSearchVDF.Text = GlobalFile.Language.GetString("*frmVDFGruppe_lblSearchVDF") + " (" + GlobalFile.Language.GetString("*VDFGruppe") + " " + Gruppe.ToString() + ")";
		}
		
		private void btnClose_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		
		private void Gruppe_Einzel_CellMouseDown(object sender, System.Windows.Forms.DataGridViewCellMouseEventArgs e)
		{
			try
			{
				// The current cell moves only when at most one cell is selected, so a right click
				// keeps an existing multi-cell selection. A click on a header gives an index of
				// -1, the indexer throws, and the exception is logged.
				if (Gruppe_Einzel.SelectedCells.Count <= 1 || Gruppe_Einzel.SelectedCells == null)
				{
					if (e.Button == System.Windows.Forms.MouseButtons.Right)
					{
						Gruppe_Einzel.CurrentCell = Gruppe_Einzel[e.ColumnIndex, e.RowIndex];
					}
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}
		
		/// <summary>
		/// Paints only the top-left header cell, and only while a group is selected. The text
		/// "Gr.&lt;row&gt;/ PV" is centred in the clip bounds; with a clip width of 60 and a text
		/// width of 40, x = 10. Handled = true stops the default painting, and any exception is
		/// discarded.
		/// </summary>
		private void Gruppe_Einzel_CellPainting(object sender, System.Windows.Forms.DataGridViewCellPaintingEventArgs e)
		{
			//' paint the row header to write the GroupIndex above the vldef-PVIndex column
			try
			{
				if (dgvGroups.CurrentCell != null)
				{
					if (e.ColumnIndex == -1 && e.RowIndex == -1)
					{
						e.PaintBackground(e.CellBounds, true);

						System.Drawing.SizeF size = e.Graphics.MeasureString("Gr." + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dgvGroups.CurrentCell.RowIndex) + "/ PV", e.CellStyle.Font);
						System.Drawing.Rectangle clipBounds = e.ClipBounds;
						int x = (int) Math.Round(clipBounds.Width / 2d - (size.Width / 2f));
						clipBounds = e.ClipBounds;
						int y = (int) Math.Round(clipBounds.Height / 2d - (size.Height / 2f));
					
						e.Graphics.DrawString("Gr." + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dgvGroups.CurrentCell.RowIndex) + "/ PV", e.CellStyle.Font, System.Drawing.Brushes.Black, x, y);
						
						e.Handled = true;
					}
				}
			}
			catch (Exception)
			{
				
			}
		}
		
		private void Gruppe_Einzel_DataError(object sender, System.Windows.Forms.DataGridViewDataErrorEventArgs e)
		{
		}
		
		/// <summary>
		/// Stores 1 or 0 in Reserved_Backup for the selected group and colours its group cell
		/// violet or white to match.
		/// </summary>
		private void chkReserved_Click(object sender, System.EventArgs e)
		{
			if (chkReserved.getCheckBox.Checked)
			{
				Reserved_Backup[dgvGroups.CurrentCell.RowIndex] = 1;
				dgvGroups.CurrentCell.Style.BackColor = System.Drawing.Color.Violet;
			}
			else
			{
				Reserved_Backup[dgvGroups.CurrentCell.RowIndex] = 0;
				dgvGroups.CurrentCell.Style.BackColor = System.Drawing.Color.White;
			}
		}
		
		/// <summary>
		/// Writes the settings into VSettings.xml under ValvoTra_Settings/VDF_Settings, one element
		/// per column name holding its width. Existing elements are reused and missing ones are
		/// created, so other content of the file is kept.
		/// </summary>
		private void SaveCellWidths() {
			string filePath;
			if (GlobalFile.SysPath.EndsWith("\\"))
				filePath = GlobalFile.SysPath + "VSettings.xml";
			else
				filePath = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml"); 
            
			// XML-Dokument laden
			System.Xml.XmlDocument vxmlDoc = new System.Xml.XmlDocument();
			System.Xml.XmlNode XelParent = null, Xel = null;
            
			try {
				if (System.IO.File.Exists(filePath)) {
					vxmlDoc.Load(filePath);
                    
					// Prüfen, ob der Knoten schon existiert, falls er jedoch nicht existiert, wird `null` zurückgegeben.
					System.Xml.XmlNode xmlVisAMSettings = vxmlDoc["ValvoTra_Settings"];
					// When the file exists but has no ValvoTra_Settings root, XelParent stays
					// null, the next access throws, and the general catch below reports it.
					if (xmlVisAMSettings != null) {
						XelParent = xmlVisAMSettings["VDF_Settings"];
                        
						// Falls der Knoten noch nicht existiert (`null`), wird er hinzugefügt
						if (XelParent == null)
							XelParent = xmlVisAMSettings.AppendChild(vxmlDoc.CreateElement("VDF_Settings"));
					}
				} else {
					// Ansonsten werden ganz normal die Daten gespeichert
					System.Xml.XmlNode xmlVisAMSettings = vxmlDoc.AppendChild(vxmlDoc.CreateElement("ValvoTra_Settings"));
					XelParent = xmlVisAMSettings.AppendChild(vxmlDoc.CreateElement("VDF_Settings"));
				}
                
				// die Spaltenbreiten speichern
				foreach (object col in this.Gruppe_Einzel.Columns) {
					System.Windows.Forms.DataGridViewColumn column = (System.Windows.Forms.DataGridViewColumn) col;

					Xel = XelParent[column.Name];
					if (Xel == null)
						Xel = XelParent.AppendChild(vxmlDoc.CreateElement(column.Name));
					Xel.InnerText = column.Width.ToString();
				}
                
				foreach (object col in this.Name_List.Columns) {
					System.Windows.Forms.DataGridViewColumn column = (System.Windows.Forms.DataGridViewColumn) col;

					Xel = XelParent[column.Name];
					if (Xel == null)
						Xel = XelParent.AppendChild(vxmlDoc.CreateElement(column.Name));
					Xel.InnerText = column.Width.ToString();
				}
                
				// die letzte Gruppe speichern
				if (m_Mode == (byte)VDFEDITORMODE.VE_NORMAL && RememberLastGroup) {
					Xel = XelParent["last_Group"];
					if (Xel == null)
						Xel = XelParent.AppendChild(vxmlDoc.CreateElement("last_Group"));
					
					if (dgvGroups.CurrentCell == null)
						Xel.InnerText = "1";
					else
						Xel.InnerText =  Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dgvGroups.CurrentCell.RowIndex);
				}
                
				// die Position des Splitters speichern
				Xel = XelParent[this.splitVDF.Name];
				if (Xel == null)
					Xel = XelParent.AppendChild(vxmlDoc.CreateElement(this.splitVDF.Name));
				Xel.InnerText = this.splitVDF.SplitterDistance.ToString();

				// Save rewrites the whole file. An access error shows its own localized message;
				// any other error shows a generic one, and both are logged.
				vxmlDoc.Save(filePath);
			} catch (UnauthorizedAccessException access_ex) {
				GlobalFile.WriteToErrorLog(access_ex.ToString());
				Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), Microsoft.VisualBasic.MsgBoxStyle.Exclamation);
			}
		}
		
		/// <summary>
		/// Reads back the nodes written by SaveCellWidths. Widths are parsed with Val and rounded,
		/// and a column with no element keeps its current width.
		/// </summary>
		private void LoadCellWidths() {
			string filePath = System.IO.Path.Combine(GlobalFile.SysPath, "VSettings.xml");
		
			try {
				if (System.IO.File.Exists(filePath)) {
					System.Xml.XmlDocument vxmlDoc = new System.Xml.XmlDocument();
                    
					vxmlDoc.Load(filePath);

					System.Xml.XmlNode xmlVisAMSettings = vxmlDoc["ValvoTra_Settings"];
					if (xmlVisAMSettings != null) {
						if (xmlVisAMSettings["VDF_Settings"] != null) {
							System.Xml.XmlNode XelParent = xmlVisAMSettings["VDF_Settings"];
                            
							//dann die Spaltenbreiten laden
							foreach (object col in this.Gruppe_Einzel.Columns) {
								System.Windows.Forms.DataGridViewColumn column = (System.Windows.Forms.DataGridViewColumn) col;

								if (XelParent[column.Name] != null)
									Gruppe_Einzel.Columns[column.Name].Width =(int) Math.Round( Microsoft.VisualBasic.Conversion.Val(XelParent[column.Name].InnerText));
							}
                            
							foreach (object col in this.Name_List.Columns) {
								System.Windows.Forms.DataGridViewColumn column = (System.Windows.Forms.DataGridViewColumn) col;

								if (XelParent[column.Name] != null)
									Name_List.Columns[column.Name].Width = (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(XelParent[column.Name].InnerText));
							}
                            
							// zuletzt ausgewählte Gruppe laden
							int tVal;
							if (m_Mode == (byte)VDFEDITORMODE.VE_NORMAL && RememberLastGroup && XelParent["last_Group"] != null) {
								tVal = (int) Math.Round( Microsoft.VisualBasic.Conversion.Val(XelParent["last_Group"].InnerText));
								// Selects the saved group row directly. An index outside dgvGroups
								// throws, the catch logs it, and the splitter position below is
								// then not restored.
								dgvGroups.CurrentCell = dgvGroups[0, tVal];
							} else if (dgvGroups.CurrentCell == null) {
                                
								// die erste Gruppe auswählen, falls sie nicht schon ausgewählt ist
								if (dgvGroups.RowCount > 0 && dgvGroups.ColumnCount > 0)
									dgvGroups.CurrentCell = dgvGroups[0, 0];
							}

							// Splitter-Position laden, wenn die gespeicherte Position gültig ist
							if (XelParent[this.splitVDF.Name] != null && int.TryParse(XelParent[this.splitVDF.Name].InnerText, out tVal)) {
								// A saved splitter position is applied only between Panel1MinSize
								// and Width minus Panel2MinSize. With a width of 800 and a
								// Panel2MinSize of 25, values up to 775 are accepted.
								if (tVal >= this.splitVDF.Panel1MinSize && tVal <= this.splitVDF.Width - this.splitVDF.Panel2MinSize)
									this.splitVDF.SplitterDistance = tVal;
							}
						}
					}
				}
			} 
			catch (UnauthorizedAccessException access_ex) {
				// Load errors are only logged, with no message box, unlike in SaveCellWidths.
				GlobalFile.WriteToErrorLog(access_ex.ToString());
				
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				
			}
		}
		
		/// <summary>
		/// Returns the stored form while it exists and is not disposed. After the form is closed
		/// and disposed, the next call creates a new instance and stores it.
		/// </summary>
		public static frmVDFGruppe getInstance() {
			if (CurrentInstance != null && !CurrentInstance.IsDisposed) {
				return CurrentInstance;
			} else {
				CurrentInstance = new frmVDFGruppe();
				return CurrentInstance;
			}
		}
		
		/// <summary>
		/// Attaches the form's lifecycle and key handlers, and sets a new PVADR as ActualPV, before
		/// InitializeComponent builds the controls.
		/// </summary>
		public frmVDFGruppe()
		{
			FormClosing += frmVDFGruppe_FormClosing;
			HelpRequested += frmVDFGruppe_HelpRequested;
			KeyDown += frmVDFGruppe_KeyDown;
			Load += frmVDFGruppe_Load;
			ActualPV = new ValvoTra.PVADR();
		    InitializeComponent();
		}
		
		/// <summary>
		/// Runs the default constructor first, then replaces ActualPV with the given PV and sets
		/// the editor mode to VE_NORMAL.
		/// </summary>
		public frmVDFGruppe(ValvoTra.PVADR pv) : this()
		{
			ActualPV = pv;
			m_Mode = (byte)ValvoTra.VDFEDITORMODE.VE_NORMAL;
		}
	}
}    
