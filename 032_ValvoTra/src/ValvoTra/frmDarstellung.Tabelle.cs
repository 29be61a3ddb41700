/*
 * Sizes the grid dgvDarstellung to suit the field held in m_Field and handles clicks on the grid's
 * text and symbol button cells. setRowsAndCols picks column and row counts from the field's type
 * and its AnzeigeAls or SysFeldMode, and for many kinds also sets Anzeige.
 * DGVTextBoxButtonCellClicked reads the column count back to find the first per-language text row,
 * so layouts and that lookup must stay in step. Both click handlers share the right-click
 * behaviour through setAllCell, record per-column choices in TextWahl or SymbolWahl, and add the
 * clicked cell to ChangedCells. CheckForTransparentFields reports whether any field in m_fieldList
 * has its Transparent flag set.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmDarstellung : Form
	{
		/// <summary>
		/// Type checks run top to bottom and the first match wins. If m_Field matches none of them,
		/// the grid keeps its previous counts. Dezimal, MeldeText, AnalogBalken and Tabelle leave
		/// Anzeige unchanged. In text layouts, LanguageCount extra rows hold one text per language;
		/// with two languages, a Feld_Schalter with AnzeigeAls 0 gets 9 columns and 3 + 2 = 5 rows.
		/// </summary>
		private void setRowsAndCols()
		{
			// Declared outside the try so the finally block can dispose it.
			IEnumerator enumerator = null;
			if (this.m_Field is Feld_Dezimal)
			{
				this.dgvDarstellung.ColumnCount = 4;
				this.dgvDarstellung.RowCount = 3;
			}
			else if (this.m_Field is Feld_Schalter || this.m_Field is Feld_BitSchalter || this.m_Field is Feld_MenüSchalter || this.m_Field is Feld_Taster)
			{
				if (this.m_Field is Feld_Schalter)
				{
					// AnzeigeAls 0 selects the layout with three fixed rows followed by
					// per-language text rows. Any other value selects a two-row layout with no
					// text rows and sets Anzeige to 1. The other three switch-like types below
					// repeat this rule.
					if (((Feld_Schalter)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 9;
						this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 8;
						this.dgvDarstellung.RowCount = 2;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_BitSchalter)
				{
					if (((Feld_BitSchalter)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 9;
						this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 8;
						this.dgvDarstellung.RowCount = 2;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_MenüSchalter)
				{
					if (((Feld_MenüSchalter)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 9;
						this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 8;
						this.dgvDarstellung.RowCount = 2;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_Taster)
				{
					if (((Feld_Taster)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 9;
						this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 8;
						this.dgvDarstellung.RowCount = 2;
						this.Anzeige = 1;
					}
				}
			}
			else if (this.m_Field is Feld_TimeLine)
			{
				// A time line always uses the nine-column text layout, without consulting any
				// AnzeigeAls value.
				this.dgvDarstellung.ColumnCount = 9;
				this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
				this.Anzeige = 0;
			}
			else if (this.m_Field is Feld_MeldeText)
			{
				// Anzeige is not assigned here, so it keeps whatever value it had before.
				this.dgvDarstellung.ColumnCount = 4;
				this.dgvDarstellung.RowCount = 3 + GlobalFile.glbProject.LanguageCount;
			}
			else if (this.m_Field is Feld_AnalogBalken)
			{
				this.dgvDarstellung.ColumnCount = 3;
				this.dgvDarstellung.RowCount = 3;
			}
			else if (this.m_Field is Feld_Menü || this.m_Field is Feld_ApplikationEnde || this.m_Field is Feld_Aufruf || this.m_Field is Feld_RezeptSpeichern || this.m_Field is Feld_RezeptLaden || this.m_Field is Feld_RezeptLöschen || this.m_Field is Feld_DBReport || this.m_Field is Feld_TextReport || this.m_Field is Feld_MeldeStatistik || this.m_Field is Feld_Tastentransfer || this.m_Field is DBDataProvider)
			{
				if (this.m_Field is Feld_Menü)
				{
					// For these command-like fields, AnzeigeAls 0 gives 3 columns and 2 +
					// LanguageCount rows, which matches the text handler's first text row of 2 for
					// a three-column grid. Any other value gives a single row of 2 columns, and
					// the text handler ignores clicks on that layout.
					if (((Feld_Menü)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_ApplikationEnde)
				{
					if (((Feld_ApplikationEnde)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_Aufruf)
				{
					if (((Feld_Aufruf)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_RezeptSpeichern)
				{
					if (((Feld_RezeptSpeichern)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_RezeptLaden)
				{
					if (((Feld_RezeptLaden)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_RezeptLöschen)
				{
					if (((Feld_RezeptLöschen)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_DBReport)
				{
					if (((Feld_DBReport)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_TextReport)
				{
					if (((Feld_TextReport)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_MeldeStatistik)
				{
					if (((Feld_MeldeStatistik)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is Feld_Tastentransfer)
				{
					if (((Feld_Tastentransfer)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
				else if (this.m_Field is DBDataProvider)
				{
					if (((DBDataProvider)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 2;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
				}
			}
			else if (this.m_Field is Feld_Tabelle)
			{
				this.dgvDarstellung.ColumnCount = 4;
				this.dgvDarstellung.RowCount = 2;
			}
			else if (this.m_Field is Feld_SymbolAnimation)
			{
				// Symbol animations always get one row of eight columns and Anzeige 1, like the
				// non-text layouts of the switch types.
				this.dgvDarstellung.ColumnCount = 8;
				this.dgvDarstellung.RowCount = 1;
				this.Anzeige = 1;
			}
			else if (this.m_Field is Systemfeld)
			{
				switch (((Systemfeld)this.m_Field).SysFeldMode)
				{
				// Hardcopy mode uses 6 columns, one fixed row plus one row per language, and
				// Anzeige 2. The text handler maps six columns to a first text row of 1.
				case Systemfeld_Modus.Hardcopy:
					this.dgvDarstellung.ColumnCount = 6;
					this.dgvDarstellung.RowCount = 1 + GlobalFile.glbProject.LanguageCount;
					this.Anzeige = 2;
					break;
				default:
					// Every other system field mode follows AnzeigeAls: 4 columns with 2 +
					// LanguageCount rows, or 3 columns with a single row.
					if (((Systemfeld)this.m_Field).AnzeigeAls == 0)
					{
						this.dgvDarstellung.ColumnCount = 4;
						this.dgvDarstellung.RowCount = 2 + GlobalFile.glbProject.LanguageCount;
						this.Anzeige = 0;
					}
					else
					{
						this.dgvDarstellung.ColumnCount = 3;
						this.dgvDarstellung.RowCount = 1;
						this.Anzeige = 1;
					}
					break;
				}
			}
			// Rows carry fixed meanings by index, which both click handlers rely on, so sorting is
			// turned off on every column to keep a header click from reordering them.
			try
			{
				enumerator = this.dgvDarstellung.Columns.GetEnumerator();
				while (enumerator.MoveNext())
				{
					DataGridViewColumn column = (DataGridViewColumn)enumerator.Current;
					column.SortMode = DataGridViewColumnSortMode.NotSortable;
				}
			}
			finally
			{
				if (enumerator is IDisposable)
				{
					(enumerator as IDisposable).Dispose();
				}
			}
		}

		/// <summary>
		/// Handles the clear and select buttons of a text cell. The chosen text, in every project
		/// language, is written into the rows below the clicked cell in the same column. TextWahl
		/// holds the 1-based text number per column, with 0 meaning no text.
		/// </summary>
		private void DGVTextBoxButtonCellClicked(DataGridViewImageButtonCellMouseEventArgs e)
		{
			int firstTextRow;
			// The first per-language row is derived from the column count set by setRowsAndCols: 9
			// columns give row 3, 3 or 4 columns give row 2, and 6 columns give row 1. Other
			// counts, such as 8 or 2, have no text rows, so the click is ignored.
			if (this.dgvDarstellung.ColumnCount == 9)
			{
				firstTextRow = 3;
			}
			else if (this.dgvDarstellung.ColumnCount == 3)
			{
				firstTextRow = 2;
			}
			else if (this.dgvDarstellung.ColumnCount == 4)
			{
				firstTextRow = 2;
			}
			else if (this.dgvDarstellung.ColumnCount == 6)
			{
				firstTextRow = 1;
			}
			else
			{
				return;
			}
			// The first right click remembers the clicked cell in setAllCell. Later right clicks
			// store the clicked column index in that cell's Tag. Neither case changes any text.
			if (e.Button == MouseButtons.Right)
			{
				if (this.setAllCell == null)
				{
					this.setAllCell = this.dgvDarstellung[e.ColumnIndex, e.RowIndex];
					return;
				}
				this.setAllCell.Tag = e.ColumnIndex;
				return;
			}
			else
			{
				switch (e.ClickedObj)
				{
				case DataGridViewImageButtonCellClickedObj.ClearButton:
				{
					// Clearing sets the column's text number to 0. It then writes "0" between the
					// characters with codes 187 and 171 into each language row.
					this.TextWahl[e.ColumnIndex] = 0;
					int lanzeige = GlobalFile.glbProject.LanguageCount - 1;
					int language = 0;
					while (language <= lanzeige)
					{
						this.dgvDarstellung[e.ColumnIndex, language + firstTextRow].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
						language++;
					}
					// ChangedCells records the button cell, not the text rows. The Contains check
					// keeps each cell in the list at most once.
					if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
					{
						this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
					}
					break;
				}
				case DataGridViewImageButtonCellClickedObj.SelectButton:
				{
					// TextWahl is 1-based, so subtracting 1 gives the dialog row; for example, 5
					// gives row 4. A value of 0 or 1 yields 0 or less, and the last row picked in
					// this form, m_lastTextNr, is preselected instead.
					int textNr = this.TextWahl[e.ColumnIndex] - 1;
					if (textNr <= 0)
					{
						textNr = this.m_lastTextNr;
					}
					frmFeldTexte frmFeldTexte = new frmFeldTexte(1, textNr);
					// The result is read as a MsgBoxResult. Ok applies the selected row, No clears
					// the column the same way as the clear button, and any other result leaves the
					// column unchanged.
					MsgBoxResult msgBoxResult = (MsgBoxResult)frmFeldTexte.ShowDialog();
					if (msgBoxResult == MsgBoxResult.Ok)
					{
						this.m_lastTextNr = frmFeldTexte.dgvFeldTexte.CurrentRow.Index;
						// The row index is stored plus one so that 0 stays free to mean no text.
						this.TextWahl[e.ColumnIndex] = frmFeldTexte.dgvFeldTexte.CurrentRow.Index + 1;
						int lanzeige = GlobalFile.glbProject.LanguageCount - 1;
						int language = 0;
						while (language <= lanzeige)
						{
							// Each column of the text dialog holds one language. An empty entry
							// falls back to the text number between the two marker characters; for
							// example, dialog row 6 shows "7".
							if (frmFeldTexte.dgvFeldTexte[language, frmFeldTexte.dgvFeldTexte.CurrentRow.Index].Value != null)
							{
								this.dgvDarstellung[e.ColumnIndex, language + firstTextRow].Value = RuntimeHelpers.GetObjectValue(frmFeldTexte.dgvFeldTexte[language, frmFeldTexte.dgvFeldTexte.CurrentRow.Index].Value);
							}
							else
							{
								this.dgvDarstellung[e.ColumnIndex, language + firstTextRow].Value = Conversions.ToString(Strings.Chr(187)) + (frmFeldTexte.dgvFeldTexte.CurrentRow.Index + 1).ToString() + Conversions.ToString(Strings.Chr(171));
							}
							language++;
						}
						if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
						{
							this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
						}
					}
					else if (msgBoxResult == MsgBoxResult.No)
					{
						this.TextWahl[e.ColumnIndex] = 0;
						int lanzeige = GlobalFile.glbProject.LanguageCount - 1;
						int language = 0;
						while (language <= lanzeige)
						{
							this.dgvDarstellung[e.ColumnIndex, language + firstTextRow].Value = Conversions.ToString(Strings.Chr(187)) + "0" + Conversions.ToString(Strings.Chr(171));
							language++;
						}
						if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
						{
							this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
						}
					}
					break;
				}
				}
				return;
			}
		}

		/// <summary>
		/// Handles the clear and select buttons of a symbol cell. SymbolWahl packs the choice as
		/// 100 × group + number, with -1 meaning no symbol.
		/// </summary>
		private void DGVImageButtonCellClicked(DataGridViewImageButtonCellMouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				if (this.setAllCell == null)
				{
					this.setAllCell = this.dgvDarstellung[e.ColumnIndex, e.RowIndex];
					return;
				}
				this.setAllCell.Tag = e.ColumnIndex;
				return;
			}
			else
			{
				switch (e.ClickedObj)
				{
				case DataGridViewImageButtonCellClickedObj.ClearButton:
					this.SetUnusedSymbol(e.ColumnIndex, e.RowIndex);
					// -1 marks the column as having no symbol. The select branch unpacks this
					// value into group 0 and number -1.
					this.SymbolWahl[e.ColumnIndex] = -1;
					if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
					{
						this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
					}
					return;
				case DataGridViewImageButtonCellClickedObj.SelectButton:
				{
					// Unpacks the stored choice to preselect it in the dialog. For example, 1203
					// gives group 12 and number 3. For -1, C# integer division gives 0 and the
					// remainder gives -1.
					int symbolGroup = this.SymbolWahl[e.ColumnIndex] / 100;
					int symbolNr = this.SymbolWahl[e.ColumnIndex] % 100;
					frmSymbolManager frmSymbolManager = new frmSymbolManager(true, symbolGroup, symbolNr);
					if (frmSymbolManager.ShowDialog() == DialogResult.OK)
					{
						Point point = frmSymbolManager.selectedsymbol;
						int x = point.X;
						point = frmSymbolManager.selectedsymbol;
						int y = point.Y;
						// A -1 coordinate means the dialog returned no symbol, which is handled
						// like the clear button.
						if (x != -1 && y != -1)
						{
							// Builds SymbolPath + two-digit group + separator + two-digit number;
							// group 3, number 7 becomes SymbolPath + "03" + separator + "07".
							// Extensions are tried in the order wmf, bmp, png, gif, and the first
							// existing file wins. GIF is accepted only for symbol animations,
							// switches and push buttons; otherwise the path is emptied.
							string text = GlobalFile.SymbolPath + Strings.Format(x, "00") + Path.DirectorySeparatorChar + Strings.Format(y, "00");
							if (File.Exists(text + ".wmf"))
							{
								text += ".wmf";
							}
							else if (File.Exists(text + ".bmp"))
							{
								text += ".bmp";
							}
							else if (File.Exists(text + ".png"))
							{
								text += ".png";
							}
							else if (File.Exists(text + ".gif"))
							{
								if (this.m_Field is Feld_SymbolAnimation || this.m_Field is Feld_Schalter || this.m_Field is Feld_Taster)
								{
									text += ".gif";
								}
								else
								{
									text = string.Empty;
								}
							}
							else
							{
								text = string.Empty;
							}
							// File.Exists returns false for an empty string, so both missing and
							// rejected files fall through to the placeholder branch.
							if (File.Exists(text))
							{
								this.SymbolName[e.ColumnIndex] = text;
								// The file is opened read-only and scaled by fitImage together
								// with its group and number. The stream is closed once the image
								// has been assigned, and SymbolName keeps the full path.
								FileStream fileStream = new FileStream(text, FileMode.Open, FileAccess.Read);
								this.dgvDarstellung[e.ColumnIndex, e.RowIndex].Value = this.fitImage(fileStream, x, y);
								fileStream.Close();
								this.SymbolWahl[e.ColumnIndex] = 100 * x + y;
							}
							else
							{
								Bitmap bitmap = new Bitmap(64, 32);
								Graphics graphics = Graphics.FromImage(bitmap);
								graphics.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(x, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 0f);
								graphics.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(y, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0f, 12f);
								graphics.Dispose();
								this.dgvDarstellung[e.ColumnIndex, 0].Value = bitmap;
								this.SymbolWahl[e.ColumnIndex] = 100 * x + y;
							}
							// The returns inside this block end the method early, but the method
							// also ends right after the block when the cell was already recorded.
							if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								return;
							}
						}
						else
						{
							// A symbol dialog that returns no selection resets the cell and marks
							// the column unused, as the clear button does.
							this.SetUnusedSymbol(e.ColumnIndex, e.RowIndex);
							this.SymbolWahl[e.ColumnIndex] = -1;
							if (!this.ChangedCells.Contains(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]))
							{
								this.ChangedCells.Add(this.dgvDarstellung[e.ColumnIndex, e.RowIndex]);
								return;
							}
						}
					}
					break;
				}
				}
				return;
			}
		}

		/// <summary>
		/// Returns true as soon as one field in m_fieldList has Transparent set. It returns false
		/// for a null or empty list, or when no listed type is transparent. Transparent is read
		/// through a cast to each concrete type, so types not tested here, such as Feld_Tabelle,
		/// Feld_SymbolAnimation or Feld_Tastentransfer, never count.
		/// </summary>
		private bool CheckForTransparentFields()
		{
			checked
			{
				if (this.m_fieldList != null && this.m_fieldList.Count > 0)
				{
					IEnumerator enumerator = null;
					try
					{
						enumerator = this.m_fieldList.GetEnumerator();
						while (enumerator.MoveNext())
						{
							// The cast to Feld throws InvalidCastException if the list holds any
							// other object.
							Feld feld = (Feld)enumerator.Current;
							if (feld is Feld_Dezimal)
							{
								if (((Feld_Dezimal)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Schalter)
							{
								if (((Feld_Schalter)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Taster)
							{
								if (((Feld_Taster)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_BitSchalter)
							{
								if (((Feld_BitSchalter)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_MeldeText)
							{
								if (((Feld_MeldeText)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_AnalogBalken)
							{
								if (((Feld_AnalogBalken)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Zeit)
							{
								if (((Feld_Zeit)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Datum)
							{
								if (((Feld_Datum)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_ASCII)
							{
								if (((Feld_ASCII)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Menü)
							{
								if (((Feld_Menü)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_MenüSchalter)
							{
								if (((Feld_MenüSchalter)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_ApplikationEnde)
							{
								if (((Feld_ApplikationEnde)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_Aufruf)
							{
								if (((Feld_Aufruf)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_RezeptLaden)
							{
								if (((Feld_RezeptLaden)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_RezeptLöschen)
							{
								if (((Feld_RezeptLöschen)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_RezeptSpeichern)
							{
								if (((Feld_RezeptSpeichern)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_TextReport)
							{
								if (((Feld_TextReport)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_DBReport)
							{
								if (((Feld_DBReport)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_MeldeStatistik)
							{
								if (((Feld_MeldeStatistik)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is DBDataProvider)
							{
								if (((DBDataProvider)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Systemfeld)
							{
								if (((Systemfeld)feld).Transparent)
								{
									return true;
								}
							}
							else if (feld is Feld_TimeLine && ((Feld_TimeLine)feld).Transparent)
							{
								return true;
							}
						}
					}
					finally
					{
						// The finally block runs even when the loop returns true early, so the
						// enumerator is disposed on every path.
						if (enumerator is IDisposable)
						{
							(enumerator as IDisposable).Dispose();
						}
					}
				}
				return false;
			}
		}
	}
}
