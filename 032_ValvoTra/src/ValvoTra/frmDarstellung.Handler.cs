using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmDarstellung : Form
	{
		private void btnOK_Click(object sender, EventArgs e)
		{
			GlobalFile.SetChangeFlag(true);
			storeSettings();
			Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void dgvDarstellung_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
		{
			if (e.ColumnIndex >= 0)
			{
				if (e.RowIndex < 0)
				{
					return;
				}
				// wurde rechte Maustaste gedrückt? Dann "transferirbaren" Inhalt definieren
				else if (e.Button == MouseButtons.Right)
				{
					setAllCell = dgvDarstellung[e.ColumnIndex, e.RowIndex];
					return;
				}

				dgvDarstellung.MultiSelect = false;
				dgvDarstellung.ClearSelection();
				if (m_Field is Feld_Dezimal)
				{
					if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex >= 0 && e.RowIndex <= 1)
					{
						dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
						var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
						if (colDlg.ShowDialog() == DialogResult.OK)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}

						colDlg.Dispose();
						colDlg = null;
					}
					else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex == 2)
					{
						if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*No");
						else if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*Yes");

						if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
						{
							ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
						}
					}
					else if (e.ColumnIndex == 3 && e.RowIndex == 1)
					{
						var fntDlg = new FontDialog();
						fntDlg.Font = m_Font[0];
						if (fntDlg.ShowDialog() == DialogResult.OK)
						{
							m_Font[0] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
							dgvDarstellung[3, 1].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}
					}
				}
				else if (m_Field is Feld_TimeLine)
				{
					if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex >= 0 && e.RowIndex <= 1)
					{
						dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
						var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
						if (colDlg.ShowDialog() == DialogResult.OK)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}

						colDlg.Dispose();
						colDlg = null;
					}
					else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex > 3)
					{
						SetText(e.ColumnIndex, e.RowIndex);
					}
					else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex == 2)
					{
						// keine Aktion falls Zelle "aktive Bitmuster Blinken" aktiv ist
					}
					else if (e.ColumnIndex == 8 && e.RowIndex >= 3)
					{
						var fntDlg = new FontDialog();
						fntDlg.Font = m_Font[e.RowIndex - 3];
						if (fntDlg.ShowDialog() == DialogResult.OK)
						{
							m_Font[e.RowIndex - 3] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
							for (int i = 0; i <= 7; i++) // Font der gesamten Zeile setzen, wird benötigt falls die gesamte "Aktives Bitmuster" Zeile blinkt
															// Dies jedoch erst nach OK in die Management Datei sichern da so die Preview in der Schaltzustandszeile Stimmig ist.
								dgvDarstellung[i, e.RowIndex].Style.Font = new System.Drawing.Font(fntDlg.Font.Name, 10.0F, fntDlg.Font.Style, fntDlg.Font.Unit, fntDlg.Font.GdiCharSet);
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}
					}
				}
				else if (m_Field is Feld_Schalter || m_Field is Feld_BitSchalter || m_Field is Feld_MenüSchalter || m_Field is Feld_Taster)
				{
					if (Anzeige == 0)
					{
						if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex >= 0 && e.RowIndex <= 1)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
							var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
							if (colDlg.ShowDialog() == DialogResult.OK)
							{
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}

							colDlg.Dispose();
							colDlg = null;
						}
						else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex > 3)
						{
							SetText(e.ColumnIndex, e.RowIndex);
						}
						else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 7 && e.RowIndex == 2)
						{
							if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*No");
							else if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*Yes");

							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}
						else if (e.ColumnIndex == 8 && e.RowIndex >= 3)
						{
							var fntDlg = new FontDialog();
							fntDlg.Font = m_Font[e.RowIndex - 3];
							if (fntDlg.ShowDialog() == DialogResult.OK)
							{
								m_Font[e.RowIndex - 3] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
								for (int i = 0; i <= 7; i++) // Font der gesamten Zeile setzen, wird benötigt falls die gesamte "Aktives Bitmuster" Zeile blinkt
																// Dies jedoch erst nach OK in die Management Datei sichern da so die Preview in der Schaltzustandszeile Stimmig ist.
									dgvDarstellung[i, e.RowIndex].Style.Font = new System.Drawing.Font(fntDlg.Font.Name, 10.0F, fntDlg.Font.Style, fntDlg.Font.Unit, fntDlg.Font.GdiCharSet);
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}
						}
					}
					else if (Anzeige == 1)
					{
						if (e.RowIndex == 0)
						{
							// hier keine Aktion da dies die Zeile der Bitpositionen ist
						}
						else
						{
							if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*No");
							else if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*Yes");

							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}
					}
				}
				else if (m_Field is Feld_MeldeText)
				{
					if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex >= 0 && e.RowIndex <= 1)
					{
						dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
						var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
						if (colDlg.ShowDialog() == DialogResult.OK)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}

						colDlg.Dispose();
						colDlg = null;
					}
					else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex == 2)
					{
						if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*No");
						else if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*Yes");

						if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
						{
							ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
						}
					}
					else if (e.ColumnIndex == 3 && e.RowIndex >= 3)
					{
						var fntDlg = new FontDialog();
						fntDlg.Font = m_Font[e.RowIndex - 3];
						if (fntDlg.ShowDialog() == DialogResult.OK)
						{
							m_Font[e.RowIndex - 3] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}
					}
				}
				else if (m_Field is Feld_AnalogBalken)
				{
					if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex >= 0 && e.RowIndex <= 1)
					{
						dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
						var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
						if (colDlg.ShowDialog() == DialogResult.OK)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}

						colDlg.Dispose();
						colDlg = null;
					}
					else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex == 2)
					{
						if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*No");
						else if (Operators.CompareString(dgvDarstellung[e.ColumnIndex, e.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = GlobalFile.Language.GetString("*Yes");

						if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
						{
							ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
						}
					}
				}
				else if (m_Field is Feld_Menü || m_Field is Feld_ApplikationEnde || m_Field is Feld_Aufruf || m_Field is Feld_RezeptSpeichern || m_Field is Feld_RezeptLaden || m_Field is Feld_RezeptLöschen || m_Field is Feld_DBReport || m_Field is Feld_TextReport || m_Field is Feld_MeldeStatistik || m_Field is Feld_Tastentransfer || m_Field is DBDataProvider)
				{
					if (Anzeige == 0)
					{
						if (e.ColumnIndex >= 0 && e.ColumnIndex <= 1 && e.RowIndex >= 0 && e.RowIndex <= 1)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
							var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
							if (colDlg.ShowDialog() == DialogResult.OK)
							{
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}

							colDlg.Dispose();
							colDlg = null;
						}
						else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 1 && e.RowIndex > 2)
						{
							SetText(e.ColumnIndex, e.RowIndex);
						}
						else if (e.ColumnIndex == 2 && e.RowIndex >= 2)
						{
							var fntDlg = new FontDialog();
							fntDlg.Font = m_Font[e.RowIndex - 2];
							if (fntDlg.ShowDialog() == DialogResult.OK)
							{
								m_Font[e.RowIndex - 2] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
								for (int i = 0; i <= 1; i++)
									dgvDarstellung[i, e.RowIndex].Style.Font = new System.Drawing.Font(fntDlg.Font.Name, 10.0F, fntDlg.Font.Style, fntDlg.Font.Unit, fntDlg.Font.GdiCharSet);
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}
						}
					}
					else if (Anzeige == 1)
					{
					}
				}
				else if (m_Field is Feld_Tabelle)
				{
					if (e.ColumnIndex >= 0 && e.ColumnIndex <= 3 && e.RowIndex >= 0 && e.RowIndex <= 1)
					{
						dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor; // damit Farben auch ohne Fokus im DataGridView sichtbar sind
						var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
						if (colDlg.ShowDialog() == DialogResult.OK)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
							if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
							}
						}

						colDlg.Dispose();
						colDlg = null;
					}
				}
				else if (m_Field is Feld_SymbolAnimation)
				{
				}
				else if (m_Field is Systemfeld)
				{
					if (Anzeige == 0)
					{
						if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex >= 0 && e.RowIndex <= 1)
						{
							dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;  // damit Farben auch ohne Fokus im DataGridView sichtbar sind
							var colDlg = new CustomColorDialog(dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor, false);
							if (colDlg.ShowDialog() == DialogResult.OK)
							{
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor = colDlg.SelectedColor;
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.SelectionBackColor = dgvDarstellung[e.ColumnIndex, e.RowIndex].Style.BackColor;
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}

							colDlg.Dispose();
							colDlg = null;
						}
						else if (e.ColumnIndex >= 0 && e.ColumnIndex <= 2 && e.RowIndex > 2)
						{
							SetText(e.ColumnIndex, e.RowIndex);
						}
						else if (e.ColumnIndex == 3 && e.RowIndex >= 2)
						{
							var fntDlg = new FontDialog();
							fntDlg.Font = m_Font[e.RowIndex - 2];
							if (fntDlg.ShowDialog() == DialogResult.OK)
							{
								m_Font[e.RowIndex - 2] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
								for (int i = 0; i <= 2; i++)
									dgvDarstellung[i, e.RowIndex].Style.Font = new System.Drawing.Font(fntDlg.Font.Name, 10.0F, fntDlg.Font.Style, fntDlg.Font.Unit, fntDlg.Font.GdiCharSet);
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}
						}
					}
					else if (Anzeige == 1)
					{
					}
					else if (Anzeige == 2) // in Frm_Options die Schriftart
					{
						if (e.ColumnIndex == 5 && e.RowIndex >= 1)
						{
							var fntDlg = new FontDialog();
							fntDlg.Font = m_Font[e.RowIndex - 1];
							if (fntDlg.ShowDialog() == DialogResult.OK)
							{
								m_Font[e.RowIndex - 1] = new System.Drawing.Font(fntDlg.Font.Name, (float)(Math.Round((double)fntDlg.Font.Size)), fntDlg.Font.Style, fntDlg.Font.Unit);
								dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = fntDlg.Font.Name + ", " + Math.Round((double)fntDlg.Font.Size).ToString();
								for (int i = 0; i <= 4; i++)
									dgvDarstellung[i, e.RowIndex].Style.Font = new System.Drawing.Font(fntDlg.Font.Name, 10.0F, fntDlg.Font.Style, fntDlg.Font.Unit, fntDlg.Font.GdiCharSet);
								if (!ChangedCells.Contains(dgvDarstellung[e.ColumnIndex, e.RowIndex]))
								{
									ChangedCells.Add(dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								}
							}
						}
					}
				}
			}
		}

		private void dgvDarstellung_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				if (setAllCell is not null)
				{
					if (setAllCell.RowIndex >= 0 & setAllCell.ColumnIndex >= 0 & e.ColumnIndex >= 0 & e.RowIndex >= 0) // ist die gedrückte Zelle > 0 ist nur für PropertyGrid Controls, da Spaltenanzahl variabel
					{
						if (e.ColumnIndex != setAllCell.ColumnIndex) // darf sich const. natürlich nicht transferieren !
						{
							conSet4All.Items[2].Enabled = true;
							int azc = setAllCell.ColumnIndex;
							int ezc = setAllCell.ColumnIndex;
							if (setAllCell.ColumnIndex > e.ColumnIndex) // wird von links nach rechts gewählt
							{
								azc = e.ColumnIndex;
							} // /ergibt die erste zu markierende Spalte

							if (setAllCell.ColumnIndex < e.ColumnIndex)
							{
								ezc = e.ColumnIndex;
							} // /ergibt die letzte zu markierende Spalte. 

							dgvDarstellung.SelectionMode = DataGridViewSelectionMode.CellSelect; // DataGirdViewSelectionMode der Tabelle auf "CellSelect" stellen
							dgvDarstellung.MultiSelect = true;
							dgvDarstellung.ClearSelection(); // alle Selektionen löschen, falls zuvor andere Zellen ausgewählt waren 
							for (int i = azc; i <= ezc; i++)
							{
								dgvDarstellung[i, setAllCell.RowIndex].Selected = true; // neu selektierte Zellen markieren
								dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = Color.FromArgb(198, 198, 198);  // damit Farben auch ohne Fokus im DataGridView sichtbar sind

							}

							var scc = dgvDarstellung.SelectedCells.Count;
							dgvDarstellung[e.ColumnIndex, e.RowIndex].ContextMenuStrip = conSet4All;
							setAllCell.Tag = e.ColumnIndex; // Spaltenindex für die rechte Maustaste merken
						} // /wenn gültiger Bereich ausgewählt ist
						else // darf sich const. natürlich nicht transferieren !
						{
							conSet4All.Items[2].Enabled = false;
							setAllCell.Tag = -1;
						}
					}
				}
			}
			else
			{
				dgvDarstellung.MultiSelect = false;
				dgvDarstellung.ClearSelection(); // alle Selektionen löschen, falls zuvor andere Zellen ausgewählt waren 
			}
		}
	}
}
