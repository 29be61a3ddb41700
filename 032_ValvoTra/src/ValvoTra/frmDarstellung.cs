/*
 * Loads the settings of the field in m_Field into the grid dgvDarstellung so they can be viewed
 * and edited. loadSettings tests the field's runtime type, and for several types also the display
 * mode in Anzeige, to pick one fixed grid layout. That branch sets localized column and row
 * headers, paints colour cells from the field's Farbwahl list, shows blink bits as Yes or No and
 * fills per-language text rows or symbol image cells. It also fills form arrays next to the grid:
 * TextWahl holds text numbers, SymbolWahl raw symbol codes, SymbolName resolved image paths and
 * m_Font the per-language fonts. Every cell is addressed by a fixed index and no rows or columns
 * are ever added, so the grid must already have the row and column counts the chosen layout
 * expects.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmDarstellung : Form
	{
		/// <summary>
		/// Reads m_Field, Anzeige, m_transparentFields and GlobalFile.glbProject, and writes to the
		/// grid, to the two transparency warning controls and to the form arrays. The type tests
		/// run in order and only the first match is used. A field that matches none of them leaves
		/// the grid and the arrays unchanged.
		/// </summary>
		private void loadSettings()
		{
			// Feld_Dezimal layout: columns 0 to 2 are the Normal, minGW and maxGW states and
			// column 3 is the font. Rows 0 to 2 hold back colour, fore colour and blink flag.
			if (m_Field is Feld_Dezimal)
			{
				// grid is only a shorter local name for dgvDarstellung. Both names point at the
				// same control, so the later code that writes through dgvDarstellung changes the
				// same cells.
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*Normal");
				grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*minGW");
				grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*maxGW");
				grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
				grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
				grid.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Blinken");
				// Header visual styles are switched off before the row header ForeColor is set,
				// because the header style colours are not drawn while visual styles are on. The
				// red back-colour row header and the visible warning picture and label then mark
				// that transparent fields are in use.
				if (m_transparentFields)
				{
					grid.EnableHeadersVisualStyles = false;
					grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
					picTransparentWarning.Visible = true;
					lblTransparentWarning.Visible = true;
				}
				// Farbwahl is copied into a local array before use. The six assignments below read
				// indexes 0 to 5, so a list with fewer entries throws IndexOutOfRangeException
				// here.
				Color[] FarbeArray = new Color[((Feld_Dezimal)m_Field).Farbwahl.Count];
				for (int i = 0; i < FarbeArray.Length; i++)
					FarbeArray[i] = ((Feld_Dezimal)m_Field).Farbwahl[i];
				// Alpha is forced to 255, so a stored colour with any alpha shows as its opaque
				// RGB. For example, a stored (0, 255, 0, 0) is painted as (255, 255, 0, 0).
				// Indexes 0 to 2 fill the back-colour cells of the three states and indexes 3 to 5
				// fill the fore-colour cells.
				grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
				grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
				grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
				grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
				grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
				grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
				// This type keeps a single font, not one per language. Only m_Font[0] is set, and
				// it is shown in the Font column of the fore-colour row as name, comma and size: a
				// font named X of size 12 gives "X, 12".
				m_Font[0] = ((Feld_Dezimal)m_Field).Sprache;
				grid[3, 1].Value = m_Font[0].Name + ", " + m_Font[0].Size;
				// Bit i of Blinken, as tested by GlobalFile.IsBit16, sets the blink cell of state
				// column i. Only bits 0 to 2 are read because this layout has three states.
				for (int i = 0; i <= 2; i++)
				{
					if (GlobalFile.IsBit16(((Feld_Dezimal)m_Field).Blinken, (byte)i))
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
					}
					else
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*No");
					}
				}
			}
			else if (m_Field is Feld_Schalter || m_Field is Feld_BitSchalter || m_Field is Feld_MenüSchalter || m_Field is Feld_Taster)
			{
				// Switch-like fields have eight states, one per process-value column PV=0 to PV=7.
				// TextWahl and SymbolName are reallocated on every call, so values from an earlier
				// load are dropped.
				TextWahl = new int[8];
				SymbolName = new string[8];
				var grid = dgvDarstellung;
				// An Anzeige of 0 selects text display with colours, and any positive value
				// selects symbol display. A negative value fills nothing beyond the two arrays
				// allocated above.
				if (Anzeige == 0)
				{
					// These headers are literal and not localized. The column index equals the
					// process value that the column stands for.
					grid.Columns[0].HeaderText = "PV=0";
					grid.Columns[1].HeaderText = "PV=1";
					grid.Columns[2].HeaderText = "PV=2";
					grid.Columns[3].HeaderText = "PV=3";
					grid.Columns[4].HeaderText = "PV=4";
					grid.Columns[5].HeaderText = "PV=5";
					grid.Columns[6].HeaderText = "PV=6";
					grid.Columns[7].HeaderText = "PV=7";
					// Column 8 shows each language's font next to the eight state columns.
					grid.Columns[8].HeaderText = GlobalFile.Language.GetString("*Font");
					if (m_transparentFields)
					{
						grid.EnableHeadersVisualStyles = false;
						grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
						picTransparentWarning.Visible = true;
						lblTransparentWarning.Visible = true;
					}
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
					grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
					grid.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Blinken");
					// Language text rows start at row 3, after the back-colour, fore-colour and
					// blink rows. The label number is i - 2, so row 3 reads as language 1. The
					// loop follows the grid's RowCount, not the project's LanguageCount.
					for (int i = 3; i <= dgvDarstellung.RowCount - 1; i++)
					{
						grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + (i - 2) + ")";
					}
					// Farbwahl is read through a cast to each concrete type. If no type matches,
					// the fallback is 16 default colours whose R, G and B are 0, which the cells
					// below paint as opaque black.
					Color[] FarbeArray;
					if (m_Field is Feld_Schalter)
					{
						FarbeArray = new Color[((Feld_Schalter)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_Schalter)m_Field).Farbwahl[i];
					}
					else if (m_Field is Feld_BitSchalter)
					{
						FarbeArray = new Color[((Feld_BitSchalter)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_BitSchalter)m_Field).Farbwahl[i];
					}
					else if (m_Field is Feld_MenüSchalter)
					{
						FarbeArray = new Color[((Feld_MenüSchalter)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_MenüSchalter)m_Field).Farbwahl[i];
					}
					else if (m_Field is Feld_Taster)
					{
						FarbeArray = new Color[((Feld_Taster)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_Taster)m_Field).Farbwahl[i];
					}
					else
					{
						FarbeArray = new Color[16];
					}
					// The sixteen colours split into two blocks: indexes 0 to 7 are the back
					// colours of PV=0 to PV=7 in row 0, and indexes 8 to 15 are the fore colours
					// in row 1. For example, FarbeArray[9] becomes the fore colour of the PV=1
					// column.
					grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
					grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
					grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
					grid[3, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
					grid[4, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
					grid[5, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
					grid[6, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[6].R, FarbeArray[6].G, FarbeArray[6].B);
					grid[7, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[7].R, FarbeArray[7].G, FarbeArray[7].B);
					grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[8].R, FarbeArray[8].G, FarbeArray[8].B);
					grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[9].R, FarbeArray[9].G, FarbeArray[9].B);
					grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[10].R, FarbeArray[10].G, FarbeArray[10].B);
					grid[3, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[11].R, FarbeArray[11].G, FarbeArray[11].B);
					grid[4, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[12].R, FarbeArray[12].G, FarbeArray[12].B);
					grid[5, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[13].R, FarbeArray[13].G, FarbeArray[13].B);
					grid[6, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[14].R, FarbeArray[14].G, FarbeArray[14].B);
					grid[7, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[15].R, FarbeArray[15].G, FarbeArray[15].B);
					// Row 3, the first language row, gets text cells with a cross button whose
					// mouse-up goes to DGVTextBoxButtonCellClicked. The cells are replaced before
					// any text is written, because assigning a new cell object afterwards would
					// drop a value already stored in the old cell.
					for (int i = 0; i <= 7; i++)
					{
						grid[i, 3] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
						((DataGridViewTextBoxButtonCell)grid[i, 3]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked;
					}
					// For each state, TextWahl keeps the field's text number. A number of 0 means
					// no text, and those cells keep whatever they held before.
					if (m_Field is Feld_Schalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							TextWahl[i] = ((Feld_Schalter)m_Field).get_TextNr(i);
							if (((Feld_Schalter)m_Field).get_TextNr(i) != 0)
							{
								// Project languages are counted from 0 in j, but TextKey takes the
								// 1-based language number. Language j is shown in grid row j + 3.
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 3].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										// A text number missing from FieldTextList is shown as its
										// digits between Chr(187) and Chr(171). Conversion.Str
										// gives " 42" for 42, with a leading space for
										// non-negative numbers, and Trim turns it into "42".
										grid[i, j + 3].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						// For each language the font cell shows the stored size, while the eight
						// text cells get a copy of the font at size 10 in the stored unit, so the
						// face can be previewed at a fixed height. One Font instance is shared by
						// the eight cells. Setting WinFont to null only clears the local variable;
						// the cells keep their reference.
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_Schalter)m_Field).Sprache[i];
							grid[8, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
							for (int j = 0; j <= 7; j++)
							{
								// A cell's own Style.Font takes precedence over the row default,
								// so these cells use the size-10 copy whatever the row style says.
								dgvDarstellung[j, i + 3].Style.Font = WinFont;
							}
							WinFont = null;
						}
					}
					else if (m_Field is Feld_BitSchalter)
					{
						// Feld_BitSchalter text lookup works as for Feld_Schalter: text number 0
						// skips the state, and a missing key gives the bracketed number.
						for (int i = 0; i <= 7; i++)
						{
							TextWahl[i] = ((Feld_BitSchalter)m_Field).get_TextNr(i);
							if (((Feld_BitSchalter)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 3].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 3].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						// Unlike Feld_Schalter, this type sets the stored font, at its real size,
						// as the row's default style. The default then applies to every cell in
						// that language row, including the font cell in column 8.
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_BitSchalter)m_Field).Sprache[i];
							grid[8, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							grid.Rows[i + 3].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_MenüSchalter)
					{
						// Feld_MenüSchalter text lookup uses the same rows, keys and placeholder
						// as the other switch types.
						for (int i = 0; i <= 7; i++)
						{
							TextWahl[i] = ((Feld_MenüSchalter)m_Field).get_TextNr(i);
							if (((Feld_MenüSchalter)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 3].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 3].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						// Same as for Feld_BitSchalter: the language row's default font is the
						// stored font at its real size.
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_MenüSchalter)m_Field).Sprache[i];
							grid[8, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							grid.Rows[i + 3].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_Taster)
					{
						// Feld_Taster text lookup, unchanged from the other switch types apart
						// from the cast.
						for (int i = 0; i <= 7; i++)
						{
							TextWahl[i] = ((Feld_Taster)m_Field).get_TextNr(i);
							if (((Feld_Taster)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 3].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 3].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						// Same as for Feld_BitSchalter: row default font at the stored size.
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_Taster)m_Field).Sprache[i];
							grid[8, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							grid.Rows[i + 3].DefaultCellStyle.Font = m_Font[i];
						}
					}
					// In text mode the blink flags go to row 2. Bit i of Blinken gives Yes or No
					// under PV=i, for all eight states.
					if (m_Field is Feld_Schalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_Schalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_BitSchalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_BitSchalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_MenüSchalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_MenüSchalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_Taster)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_Taster)m_Field).Blinken, (byte)i))
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 2].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
				}
				else if (Anzeige > 0)
				{
					grid.Columns[0].HeaderText = "PV=0";
					grid.Columns[1].HeaderText = "PV=1";
					grid.Columns[2].HeaderText = "PV=2";
					grid.Columns[3].HeaderText = "PV=3";
					grid.Columns[4].HeaderText = "PV=4";
					grid.Columns[5].HeaderText = "PV=5";
					grid.Columns[6].HeaderText = "PV=6";
					grid.Columns[7].HeaderText = "PV=7";
					// In symbol mode the grid has only two rows: row 0 holds the symbol images and
					// row 1 the blink flags. The colour rows and text rows of text mode are not
					// used.
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeSymbol");
					grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*Blinken");
					// Row 0 is centred and set to 62 pixels high so the fitted symbol images have
					// room.
					dgvDarstellung.Rows[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
					dgvDarstellung.Rows[0].Height = 62;
					SymbolWahl = new int[8];
					SymbolName = new string[8];
					for (int i = 0; i <= 7; i++)
					{
						// Gruppe and Nummer start at -1, which marks a state with no symbol. A
						// code of 0 or more is split into hundreds and remainder: 1203 gives
						// Gruppe 12 and Nummer 3, while 0 gives group 0 and number 0, which still
						// counts as a symbol. SymbolWahl always receives the raw code, negative
						// ones included.
						int Gruppe = -1;
						int Nummer = -1;
						if (m_Field is Feld_Schalter)
						{
							SymbolWahl[i] = ((Feld_Schalter)m_Field)[i];
							if (((Feld_Schalter)m_Field)[i] >= 0)
							{
								Gruppe = ((Feld_Schalter)m_Field)[i] / 100;
								Nummer = ((Feld_Schalter)m_Field)[i] % 100;
							}
						}
						else if (m_Field is Feld_BitSchalter)
						{
							SymbolWahl[i] = ((Feld_BitSchalter)m_Field)[i];
							if (((Feld_BitSchalter)m_Field)[i] >= 0)
							{
								Gruppe = ((Feld_BitSchalter)m_Field)[i] / 100;
								Nummer = ((Feld_BitSchalter)m_Field)[i] % 100;
							}
						}
						else if (m_Field is Feld_MenüSchalter)
						{
							SymbolWahl[i] = ((Feld_MenüSchalter)m_Field)[i];
							if (((Feld_MenüSchalter)m_Field)[i] >= 0)
							{
								Gruppe = ((Feld_MenüSchalter)m_Field)[i] / 100;
								Nummer = ((Feld_MenüSchalter)m_Field)[i] % 100;
							}
						}
						else if (m_Field is Feld_Taster)
						{
							SymbolWahl[i] = ((Feld_Taster)m_Field)[i];
							if (((Feld_Taster)m_Field)[i] >= 0)
							{
								Gruppe = ((Feld_Taster)m_Field)[i] / 100;
								Nummer = ((Feld_Taster)m_Field)[i] % 100;
							}
						}
						else
						{
							// This leaves the symbol loop, so any later state columns are left as
							// they were.
							break;
						}
						if (Gruppe != -1 && Nummer != -1)
						{
							// The path is SymbolPath, the two-digit group, a backslash and the
							// two-digit number. Code 1203 gives SymbolPath + "12\\03". Extensions
							// are tried in the order wmf, bmp, png, gif, and the first existing
							// file wins, so 03.wmf is used even when 03.png also exists.
							string imageFile = GlobalFile.SymbolPath + Strings.Format(Gruppe, "00") + "\\" + Strings.Format(Nummer, "00");
							if (System.IO.File.Exists(imageFile + ".wmf"))
							{
								imageFile += ".wmf";
							}
							else if (System.IO.File.Exists(imageFile + ".bmp"))
							{
								imageFile += ".bmp";
							}
							else if (System.IO.File.Exists(imageFile + ".png"))
							{
								imageFile += ".png";
							}
							else if (System.IO.File.Exists(imageFile + ".gif"))
							{
								// A gif is accepted only for Feld_SymbolAnimation, Feld_Schalter
								// and Feld_Taster. For Feld_BitSchalter and Feld_MenüSchalter a
								// symbol stored only as a gif gets an empty path and so falls
								// through to the drawn placeholder.
								if (m_Field is Feld_SymbolAnimation || m_Field is Feld_Schalter || m_Field is Feld_Taster)
								{
									imageFile += ".gif";
								}
								else
								{
									imageFile = string.Empty;
								}
							}
							else
							{
								imageFile = string.Empty;
							}
							// SymbolName keeps the resolved file path, or an empty string when no
							// accepted file was found.
							SymbolName[i] = imageFile;
							// An empty path fails File.Exists, so the else branch draws the
							// placeholder.
							if (System.IO.File.Exists(imageFile))
							{
								// The file is opened read-only. The row 0 cell is replaced by an
								// image cell with a cross button routed to
								// DGVImageButtonCellClicked before its value is set, for the same
								// reason as the text cells. The stream is closed after fitImage
								// returns.
								var stream = new System.IO.FileStream(imageFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = fitImage(stream, Gruppe, Nummer);
								stream.Close();
							}
							else
							{
								// When no image file is found, a 64 by 32 bitmap is drawn with two
								// 12-pixel sans-serif lines in black. The localized group label
								// with the two-digit group is at y 0, and the number label with
								// the two-digit number is at y 12. The Graphics object is disposed
								// before the bitmap becomes the cell value.
								var bmp = new Bitmap(64, 32);
								Graphics txtG = Graphics.FromImage(bmp);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(Gruppe, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(Nummer, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 12);
								txtG.Dispose();
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = bmp;
							}
						}
						else
						{
							// A state with a negative code passes its column and row 0 to
							// SetUnusedSymbol instead of getting an image cell.
							SetUnusedSymbol(i, 0);
						}
					}
					// Blink flags in symbol mode go to row 1 rather than row 2, because this
					// layout has no colour rows.
					if (m_Field is Feld_Schalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_Schalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_BitSchalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_BitSchalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_MenüSchalter)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_MenüSchalter)m_Field).Blinken, (byte)i))
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
					else if (m_Field is Feld_Taster)
					{
						for (int i = 0; i <= 7; i++)
						{
							if (GlobalFile.IsBit16(((Feld_Taster)m_Field).Blinken, (byte)i))
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*Yes");
							}
							else
							{
								grid[i, 1].Value = GlobalFile.Language.GetString("*No");
							}
						}
					}
				}
			}
			else if (m_Field is Feld_MeldeText)
			{
				// Feld_MeldeText uses the Feld_Dezimal colour and blink layout, plus text rows
				// from row 3 for each language. This branch fills only the font cells of those
				// rows; it sets no text values and replaces no cells.
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*Normal");
				grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*minGW");
				grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*maxGW");
				grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
				if (m_transparentFields)
				{
					grid.EnableHeadersVisualStyles = false;
					grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
					picTransparentWarning.Visible = true;
					lblTransparentWarning.Visible = true;
				}
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
				grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
				grid.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Blinken");
				// Label numbering is the same as in the switch text mode: row 3 is language 1.
				for (int i = 3; i <= dgvDarstellung.RowCount - 1; i++)
				{
					grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + (i - 2) + ")";
				}
				// Six colours are read: 0 to 2 for the back colours of the three states and 3 to 5
				// for their fore colours. The list must hold at least six entries.
				Color[] FarbeArray = new Color[((Feld_MeldeText)m_Field).Farbwahl.Count];
				for (int i = 0; i < FarbeArray.Length; i++)
					FarbeArray[i] = ((Feld_MeldeText)m_Field).Farbwahl[i];
				grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
				grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
				grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
				grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
				grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
				grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
				// Each language's font is shown in column 3 of that language's row (row i + 3). No
				// font is applied to any cell here.
				for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
				{
					m_Font[i] = ((Feld_MeldeText)m_Field).Sprache[i];
					grid[3, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
				}
				// Bits 0 to 2 of Blinken fill the blink row for the three state columns.
				for (int i = 0; i <= 2; i++)
				{
					if (GlobalFile.IsBit16(((Feld_MeldeText)m_Field).Blinken, (byte)i))
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
					}
					else
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*No");
					}
				}
			}
			else if (m_Field is Feld_AnalogBalken)
			{
				// Feld_AnalogBalken has the same three states, colours and blink row as
				// Feld_Dezimal, but no font column and no text rows.
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*Normal");
				grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*minGW");
				grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*maxGW");
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
				grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
				grid.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Blinken");
				if (m_transparentFields)
				{
					grid.EnableHeadersVisualStyles = false;
					grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
					picTransparentWarning.Visible = true;
					lblTransparentWarning.Visible = true;
				}
				// Indexes 0 to 5 of Farbwahl are read, mapped as for Feld_Dezimal.
				Color[] FarbeArray = new Color[((Feld_AnalogBalken)m_Field).Farbwahl.Count];
				for (int i = 0; i < FarbeArray.Length; i++)
					FarbeArray[i] = ((Feld_AnalogBalken)m_Field).Farbwahl[i];
				grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
				grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
				grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
				grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
				grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
				grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
				// Bits 0 to 2 of Blinken set Yes or No under Normal, minGW and maxGW.
				for (int i = 0; i <= 2; i++)
				{
					if (GlobalFile.IsBit16(((Feld_AnalogBalken)m_Field).Blinken, (byte)i))
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*Yes");
					}
					else
					{
						grid[i, 2].Value = GlobalFile.Language.GetString("*No");
					}
				}
			}
			else if (m_Field is Feld_Menü || m_Field is Feld_ApplikationEnde || m_Field is Feld_Aufruf || m_Field is Feld_RezeptSpeichern || m_Field is Feld_RezeptLaden || m_Field is Feld_RezeptLöschen || m_Field is Feld_DBReport || m_Field is Feld_TextReport || m_Field is Feld_MeldeStatistik || m_Field is Feld_Tastentransfer || m_Field is DBDataProvider)
			{
				// Action-type fields have two states, Normal and locked, so the text and symbol
				// arrays hold two entries.
				TextWahl = new int[2];
				SymbolName = new string[2];
				var grid = dgvDarstellung;
				// Anzeige 0 shows the two states' colours and texts. Anzeige 1 shows symbols.
				// Other values only leave the two fresh arrays.
				if (Anzeige == 0)
				{
					// Column 2 is the font column; there is no blink row in this layout.
					grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*Normal");
					grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*locked");
					grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*Font");
					if (m_transparentFields)
					{
						grid.EnableHeadersVisualStyles = false;
						grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
						picTransparentWarning.Visible = true;
						lblTransparentWarning.Visible = true;
					}
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
					grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
					// Text rows start at row 2 here, so the label number is i - 1 and row 2 reads
					// as language 1.
					for (int i = 2; i <= dgvDarstellung.RowCount - 1; i++)
					{
						grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + (i - 1) + ")";
					}
					// Only row 2, the first language, gets button text cells. As before they are
					// created before the texts are written, so the values are stored in the new
					// cells.
					for (int i = 0; i <= 1; i++)
					{
						grid[i, 2] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
						((DataGridViewTextBoxButtonCell)grid[i, 2]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked;
					}
					// The fallback at the end gives four colours whose R, G and B are 0, which are
					// painted as opaque black.
					Color[] FarbeArray;
					// Feld_Menü, like Feld_Schalter, previews each language's texts in a size-10
					// copy of its font that is set on the individual cells.
					if (m_Field is Feld_Menü)
					{
						FarbeArray = new Color[((Feld_Menü)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_Menü)m_Field).Farbwahl[i];
						// Text number 0 leaves the state empty. Otherwise language j (0-based) is
						// looked up with key language j + 1 and written to row j + 2.
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_Menü)m_Field).get_TextNr(i);
							if (((Feld_Menü)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						// The font cell is column 2 of row i + 2. The two text cells share one
						// size-10 Font instance.
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_Menü)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
							for (int j = 0; j <= 1; j++)
							{
								dgvDarstellung[j, i + 2].Style.Font = WinFont;
							}
							WinFont = null;
						}
					}
					else if (m_Field is Feld_ApplikationEnde)
					{
						// Feld_ApplikationEnde and the recipe, report, statistics and key-transfer
						// types after it put the stored font, at its real size, on the row default
						// style, so the font cell in the same row also uses it.
						FarbeArray = new Color[((Feld_ApplikationEnde)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_ApplikationEnde)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_ApplikationEnde)m_Field).get_TextNr(i);
							if (((Feld_ApplikationEnde)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_ApplikationEnde)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_Aufruf)
					{
						// Feld_Aufruf follows the same text and font steps as
						// Feld_ApplikationEnde, with only the cast changed.
						FarbeArray = new Color[((Feld_Aufruf)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_Aufruf)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_Aufruf)m_Field).get_TextNr(i);
							if (((Feld_Aufruf)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_Aufruf)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_RezeptSpeichern)
					{
						// Feld_RezeptSpeichern: same steps with its own cast.
						FarbeArray = new Color[((Feld_RezeptSpeichern)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_RezeptSpeichern)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_RezeptSpeichern)m_Field).get_TextNr(i);
							if (((Feld_RezeptSpeichern)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_RezeptSpeichern)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_RezeptLaden)
					{
						// Feld_RezeptLaden: same steps with its own cast.
						FarbeArray = new Color[((Feld_RezeptLaden)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_RezeptLaden)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_RezeptLaden)m_Field).get_TextNr(i);
							if (((Feld_RezeptLaden)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_RezeptLaden)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_RezeptLöschen)
					{
						// Feld_RezeptLöschen: same steps with its own cast.
						FarbeArray = new Color[((Feld_RezeptLöschen)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_RezeptLöschen)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_RezeptLöschen)m_Field).get_TextNr(i);
							if (((Feld_RezeptLöschen)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_RezeptLöschen)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_DBReport)
					{
						// Feld_DBReport: same steps with its own cast.
						FarbeArray = new Color[((Feld_DBReport)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_DBReport)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_DBReport)m_Field).get_TextNr(i);
							if (((Feld_DBReport)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_DBReport)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_TextReport)
					{
						// Feld_TextReport: same steps with its own cast.
						FarbeArray = new Color[((Feld_TextReport)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_TextReport)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_TextReport)m_Field).get_TextNr(i);
							if (((Feld_TextReport)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_TextReport)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_MeldeStatistik)
					{
						// Feld_MeldeStatistik: same steps with its own cast.
						FarbeArray = new Color[((Feld_MeldeStatistik)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_MeldeStatistik)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_MeldeStatistik)m_Field).get_TextNr(i);
							if (((Feld_MeldeStatistik)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_MeldeStatistik)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is Feld_Tastentransfer)
					{
						// Feld_Tastentransfer: same steps with its own cast.
						FarbeArray = new Color[((Feld_Tastentransfer)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((Feld_Tastentransfer)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((Feld_Tastentransfer)m_Field).get_TextNr(i);
							if (((Feld_Tastentransfer)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((Feld_Tastentransfer)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							dgvDarstellung.Rows[i + 2].DefaultCellStyle.Font = m_Font[i];
						}
					}
					else if (m_Field is DBDataProvider)
					{
						// DBDataProvider differs from the other types after Feld_Menü: like
						// Feld_Menü it sets a size-10 preview font on the two text cells rather
						// than on the row default.
						FarbeArray = new Color[((DBDataProvider)m_Field).Farbwahl.Count];
						for (int i = 0; i < FarbeArray.Length; i++)
							FarbeArray[i] = ((DBDataProvider)m_Field).Farbwahl[i];
						for (int i = 0; i <= 1; i++)
						{
							TextWahl[i] = ((DBDataProvider)m_Field).get_TextNr(i);
							if (((DBDataProvider)m_Field).get_TextNr(i) != 0)
							{
								for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
								{
									var Testkey = new TextKey(TextWahl[i], j + 1);
									if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
									{
										grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
									}
									else
									{
										grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
									}
								}
							}
						}
						for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
						{
							m_Font[i] = ((DBDataProvider)m_Field).Sprache[i];
							grid[2, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
							var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
							for (int j = 0; j <= 1; j++)
							{
								dgvDarstellung[j, i + 2].Style.Font = WinFont;
							}
							WinFont = null;
						}
					}
					else
					{
						FarbeArray = new Color[4];
					}
					// The four colours map as follows: 0 and 1 are the back colours of Normal and
					// locked in row 0, and 2 and 3 are their fore colours in row 1. At least four
					// entries must be present.
					grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
					grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
					grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
					grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
				}
				else if (Anzeige == 1)
				{
					// The symbol mode for action types has two image columns and a single symbol
					// row with no blink row. SymbolName keeps the two-entry array allocated above.
					grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*Normal");
					grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*locked");
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeSymbol");
					dgvDarstellung.Rows[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
					dgvDarstellung.Rows[0].Height = 62;
					SymbolWahl = new int[2];
					for (int i = 0; i <= 1; i++)
					{
						// Each type's indexer gives the symbol code for state i. Codes are split
						// into group and number by hundreds, as for the switch types: 512 gives
						// group 5 and number 12.
						int Gruppe = -1;
						int Nummer = -1;
						if (m_Field is Feld_Menü)
						{
							Feld_Menü DispMenü = (Feld_Menü)m_Field;
							SymbolWahl[i] = DispMenü[i];
							if (DispMenü[i] >= 0)
							{
								Gruppe = DispMenü[i] / 100;
								Nummer = DispMenü[i] % 100;
							}
						}
						else if (m_Field is Feld_ApplikationEnde)
						{
							Feld_ApplikationEnde DispApplicationEnd = (Feld_ApplikationEnde)m_Field;
							SymbolWahl[i] = DispApplicationEnd[i];
							if (DispApplicationEnd[i] >= 0)
							{
								Gruppe = DispApplicationEnd[i] / 100;
								Nummer = DispApplicationEnd[i] % 100;
							}
						}
						else if (m_Field is Feld_Aufruf)
						{
							Feld_Aufruf DispAufruf = (Feld_Aufruf)m_Field;
							SymbolWahl[i] = DispAufruf[i];
							if (DispAufruf[i] >= 0)
							{
								Gruppe = DispAufruf[i] / 100;
								Nummer = DispAufruf[i] % 100;
							}
						}
						else if (m_Field is Feld_RezeptSpeichern)
						{
							Feld_RezeptSpeichern DispRezeptSpeichern = (Feld_RezeptSpeichern)m_Field;
							SymbolWahl[i] = DispRezeptSpeichern[i];
							if (DispRezeptSpeichern[i] >= 0)
							{
								Gruppe = DispRezeptSpeichern[i] / 100;
								Nummer = DispRezeptSpeichern[i] % 100;
							}
						}
						else if (m_Field is Feld_RezeptLaden)
						{
							Feld_RezeptLaden DispRezeptLaden = (Feld_RezeptLaden)m_Field;
							SymbolWahl[i] = DispRezeptLaden[i];
							if (DispRezeptLaden[i] >= 0)
							{
								Gruppe = DispRezeptLaden[i] / 100;
								Nummer = DispRezeptLaden[i] % 100;
							}
						}
						else if (m_Field is Feld_RezeptLöschen)
						{
							Feld_RezeptLöschen DispRezeptLöschen = (Feld_RezeptLöschen)m_Field;
							SymbolWahl[i] = DispRezeptLöschen[i];
							if (DispRezeptLöschen[i] >= 0)
							{
								Gruppe = DispRezeptLöschen[i] / 100;
								Nummer = DispRezeptLöschen[i] % 100;
							}
						}
						else if (m_Field is Feld_DBReport)
						{
							Feld_DBReport DispDBReport = (Feld_DBReport)m_Field;
							SymbolWahl[i] = DispDBReport[i];
							if (DispDBReport[i] >= 0)
							{
								Gruppe = DispDBReport[i] / 100;
								Nummer = DispDBReport[i] % 100;
							}
						}
						else if (m_Field is Feld_TextReport)
						{
							Feld_TextReport DispTextReport = (Feld_TextReport)m_Field;
							SymbolWahl[i] = DispTextReport[i];
							if (DispTextReport[i] >= 0)
							{
								Gruppe = DispTextReport[i] / 100;
								Nummer = DispTextReport[i] % 100;
							}
						}
						else if (m_Field is Feld_MeldeStatistik)
						{
							Feld_MeldeStatistik DispMeldeStatistik = (Feld_MeldeStatistik)m_Field;
							SymbolWahl[i] = DispMeldeStatistik[i];
							if (DispMeldeStatistik[i] >= 0)
							{
								Gruppe = DispMeldeStatistik[i] / 100;
								Nummer = DispMeldeStatistik[i] % 100;
							}
						}
						else if (m_Field is Feld_Tastentransfer)
						{
							Feld_Tastentransfer DispTastentransfer = (Feld_Tastentransfer)m_Field;
							SymbolWahl[i] = DispTastentransfer[i];
							if (DispTastentransfer[i] >= 0)
							{
								Gruppe = DispTastentransfer[i] / 100;
								Nummer = DispTastentransfer[i] % 100;
							}
						}
						else if (m_Field is DBDataProvider)
						{
							DBDataProvider DispDataProvider = (DBDataProvider)m_Field;
							SymbolWahl[i] = DispDataProvider[i];
							if (DispDataProvider[i] >= 0)
							{
								Gruppe = DispDataProvider[i] / 100;
								Nummer = DispDataProvider[i] % 100;
							}
						}
						else
						{
							// Any other type leaves the loop before touching the grid.
							break;
						}
						if (Gruppe != -1 && Nummer != -1)
						{
							// Unlike the switch branch there is no gif probe here. A symbol stored
							// only as a gif gets an empty path and the drawn placeholder.
							string imageFile = GlobalFile.SymbolPath + Strings.Format(Gruppe, "00") + "\\" + Strings.Format(Nummer, "00");
							if (System.IO.File.Exists(imageFile + ".wmf"))
							{
								imageFile += ".wmf";
							}
							else if (System.IO.File.Exists(imageFile + ".bmp"))
							{
								imageFile += ".bmp";
							}
							else if (System.IO.File.Exists(imageFile + ".png"))
							{
								imageFile += ".png";
							}
							else
							{
								imageFile = string.Empty;
							}
							SymbolName[i] = imageFile;
							// The image cell is created and wired to DGVImageButtonCellClicked
							// before its value is set, and the file stream is closed after
							// fitImage returns.
							if (System.IO.File.Exists(imageFile))
							{
								var stream = new System.IO.FileStream(imageFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = fitImage(stream, Gruppe, Nummer);
								stream.Close();
							}
							else
							{
								// The placeholder bitmap is drawn the same way as in the switch
								// branch: the group line at y 0 and the number line at y 12.
								var bmp = new Bitmap(64, 32);
								Graphics txtG = Graphics.FromImage(bmp);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(Gruppe, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(Nummer, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 12);
								txtG.Dispose();
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = bmp;
							}
						}
						else
						{
							// A negative symbol code hands the cell to SetUnusedSymbol.
							SetUnusedSymbol(i, 0);
						}
					}
				}
			}
			else if (m_Field is Feld_Tabelle)
			{
				// Feld_Tabelle has four colour columns (movable, fixed, border and grid, selected
				// cells) and only the back and fore colour rows. There is no blink, text or font
				// handling.
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*movableCells");
				grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*fixedCells");
				grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*border_grid");
				grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*selectedCells");
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
				grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
				// Eight colours are read: indexes 0 to 3 are back colours for the four columns and
				// 4 to 7 are fore colours. The list must hold at least eight entries.
				Color[] FarbeArray = new Color[((Feld_Tabelle)m_Field).Farbwahl.Count];
				for (int i = 0; i < FarbeArray.Length; i++)
					FarbeArray[i] = ((Feld_Tabelle)m_Field).Farbwahl[i];
				grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
				grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
				grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
				grid[3, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
				grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
				grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
				grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[6].R, FarbeArray[6].G, FarbeArray[6].B);
				grid[3, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[7].R, FarbeArray[7].G, FarbeArray[7].B);
			}
			else if (m_Field is Feld_SymbolAnimation)
			{
				// Feld_SymbolAnimation always uses symbol display, whatever Anzeige holds, with
				// eight frames under PV=0 to PV=7.
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = "PV=0";
				grid.Columns[1].HeaderText = "PV=1";
				grid.Columns[2].HeaderText = "PV=2";
				grid.Columns[3].HeaderText = "PV=3";
				grid.Columns[4].HeaderText = "PV=4";
				grid.Columns[5].HeaderText = "PV=5";
				grid.Columns[6].HeaderText = "PV=6";
				grid.Columns[7].HeaderText = "PV=7";
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeSymbol");
				SymbolWahl = new int[8];
				SymbolName = new string[8];
				dgvDarstellung.Rows[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
				// The row height is set to the first column's width so each symbol cell is about
				// square, unlike the fixed 62-pixel rows used elsewhere.
				dgvDarstellung.Rows[0].Height = dgvDarstellung.Columns[0].Width;
				for (int i = 0; i <= 7; i++)
				{
					int Gruppe = -1;
					int Nummer = -1;
					// The code is split only when it is 0 or more. A negative code keeps -1 for
					// both parts.
					if (((Feld_SymbolAnimation)m_Field)[i] >= 0)
					{
						Gruppe = ((Feld_SymbolAnimation)m_Field)[i] / 100;
						Nummer = ((Feld_SymbolAnimation)m_Field)[i] % 100;
					}
					SymbolWahl[i] = ((Feld_SymbolAnimation)m_Field)[i];
					// The path is built even for a negative code, where Format(-1, "00") gives
					// "-01". The probe results are then unused because of the Gruppe check below.
					// A gif is accepted here without any type check.
					string imageFile = GlobalFile.SymbolPath + Strings.Format(Gruppe, "00") + "\\" + Strings.Format(Nummer, "00");
					if (System.IO.File.Exists(imageFile + ".wmf"))
					{
						imageFile += ".wmf";
					}
					else if (System.IO.File.Exists(imageFile + ".bmp"))
					{
						imageFile += ".bmp";
					}
					else if (System.IO.File.Exists(imageFile + ".png"))
					{
						imageFile += ".png";
					}
					else if (System.IO.File.Exists(imageFile + ".gif"))
					{
						imageFile += ".gif";
					}
					else
					{
						imageFile = string.Empty;
					}
					// Only states with a real group and number get an image or placeholder. The
					// others go to SetUnusedSymbol.
					if (Gruppe != -1 && Nummer != -1)
					{
						// Same image-cell steps as in the other symbol modes: the cell is created
						// and wired before its value is set, and the stream is closed after
						// fitImage.
						if (System.IO.File.Exists(imageFile))
						{
							var stream = new System.IO.FileStream(imageFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
							dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
							((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
							dgvDarstellung[i, 0].Value = fitImage(stream, Gruppe, Nummer);
							stream.Close();
						}
						else
						{
							var bmp = new Bitmap(64, 32);
							Graphics txtG = Graphics.FromImage(bmp);
							txtG.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(Gruppe, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
							txtG.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(Nummer, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 12);
							txtG.Dispose();
							dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
							((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
							dgvDarstellung[i, 0].Value = bmp;
						}
					}
					else
					{
						SetUnusedSymbol(i, 0);
					}
				}
			}
			else if (m_Field is Systemfeld)
			{
				// Systemfeld array sizes depend on Anzeige. Mode 2 has five text entries and four
				// symbols; every other mode has three of each.
				if (Anzeige == 2)
				{
					TextWahl = new int[5];
					SymbolName = new string[4];
				}
				else
				{
					TextWahl = new int[3];
					SymbolName = new string[3];
				}
				var grid = dgvDarstellung;
				// Anzeige 0 is the text mode: columns 0 to 2 are three states and column 3 is the
				// font. Row 0 holds back colours, row 1 fore colours, and rows from 2 hold
				// language texts.
				if (Anzeige == 0)
				{
					// SysFeldMode, as an int, picks the header set. Mode 9 uses the keys ending in
					// _Analoguhr. Mode 14 uses State5, State4 and State3 in that order. Mode 15
					// uses State5 and State4 and leaves column 2 blank. Every other mode uses
					// State0 to State2.
					switch ((int)((Systemfeld)m_Field).SysFeldMode)
					{
						case 9:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State0_Analoguhr");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State1_Analoguhr");
								grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_State2_Analoguhr");
								grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
								break;
							}

						case 14:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State5");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State4");
								grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_State3");
								grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
								break;
							}

						case 15:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State5");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State4");
								grid.Columns[2].HeaderText = "";
								grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
								break;
							}

						default:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State0");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State1");
								grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_State2");
								grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*Font");
								break;
							}
					}

					if (m_transparentFields)
					{
						grid.EnableHeadersVisualStyles = false;
						grid.Rows[0].HeaderCell.Style.ForeColor = Color.Red;
						picTransparentWarning.Visible = true;
						lblTransparentWarning.Visible = true;
					}
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
					grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
					// The label number is i - 1, so row 2 reads as language 1.
					for (int i = 2; i <= dgvDarstellung.RowCount - 1; i++)
					{
						grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + (i - 1) + ")";
					}
					// The three first-language cells in row 2 become button text cells before any
					// text is written into them.
					for (int i = 0; i <= 2; i++)
					{
						grid[i, 2] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
						((DataGridViewTextBoxButtonCell)grid[i, 2]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked;
					}
					// Indexes 0 to 5 are read, but they are painted only after texts and fonts are
					// filled. 0 to 2 are the back colours of the three states and 3 to 5 the fore
					// colours.
					Color[] FarbeArray = new Color[((Systemfeld)m_Field).Farbwahl.Count];
					for (int i = 0; i < FarbeArray.Length; i++)
						FarbeArray[i] = ((Systemfeld)m_Field).Farbwahl[i];
					// Text number 0 leaves that state's cells as they were. Otherwise language j
					// goes to row j + 2, using the same lookup and bracketed placeholder as the
					// other fields.
					for (int i = 0; i <= 2; i++)
					{
						TextWahl[i] = ((Systemfeld)m_Field).get_TextNr(i);
						if (((Systemfeld)m_Field).get_TextNr(i) != 0)
						{
							for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
							{
								var Testkey = new TextKey(TextWahl[i], j + 1);
								if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
								{
									grid[i, j + 2].Value = GlobalFile.glbProject.FieldTextList[Testkey];
								}
								else
								{
									grid[i, j + 2].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
								}
							}
						}
					}
					// The font cell is column 3 of row i + 2. The three text cells share a size-10
					// copy of that font for the preview.
					for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
					{
						m_Font[i] = ((Systemfeld)m_Field).Sprache[i];
						grid[3, i + 2].Value = m_Font[i].Name + ", " + m_Font[i].Size;
						var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
						for (int j = 0; j <= 2; j++)
						{
							dgvDarstellung[j, i + 2].Style.Font = WinFont;
						}
						WinFont = null;
					}
					grid[0, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[0].R, FarbeArray[0].G, FarbeArray[0].B);
					grid[1, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[1].R, FarbeArray[1].G, FarbeArray[1].B);
					grid[2, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[2].R, FarbeArray[2].G, FarbeArray[2].B);
					grid[0, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[3].R, FarbeArray[3].G, FarbeArray[3].B);
					grid[1, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[4].R, FarbeArray[4].G, FarbeArray[4].B);
					grid[2, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[5].R, FarbeArray[5].G, FarbeArray[5].B);
				}
				else if (Anzeige == 1)
				{
					// The symbol mode sets only the state headers. Mode 15 sets two and leaves
					// column 2's header as it was; column 3's header is never set in this mode.
					switch ((int)((Systemfeld)m_Field).SysFeldMode)
					{
						case 14:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State5");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State4");
								grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_State3");
								break;
							}

						case 15:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State5");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State4");
								break;
							}

						default:
							{
								grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_State0");
								grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_State1");
								grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_State2");
								break;
							}
					}

					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeSymbol");
					dgvDarstellung.Rows[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
					// The symbol row is centred and 62 pixels high, as in the other fixed-height
					// symbol layouts.
					dgvDarstellung.Rows[0].Height = 62;
					SymbolWahl = new int[3];
					for (int i = 0; i <= 2; i++)
					{
						int Gruppe = -1;
						int Nummer = -1;
						// Symbol codes come from the Systemfeld indexer for states 0 to 2 and are
						// split as elsewhere: 307 gives group 3 and number 7.
						Systemfeld DispSysfld = (Systemfeld)m_Field;
						SymbolWahl[i] = DispSysfld[i];
						if (DispSysfld[i] >= 0)
						{
							Gruppe = DispSysfld[i] / 100;
							Nummer = DispSysfld[i] % 100;
						}
						if (Gruppe != -1 && Nummer != -1)
						{
							// Only wmf, bmp and png are probed. A missing file leaves an empty
							// SymbolName entry and a drawn placeholder.
							string imageFile = GlobalFile.SymbolPath + Strings.Format(Gruppe, "00") + "\\" + Strings.Format(Nummer, "00");
							if (System.IO.File.Exists(imageFile + ".wmf"))
							{
								imageFile += ".wmf";
							}
							else if (System.IO.File.Exists(imageFile + ".bmp"))
							{
								imageFile += ".bmp";
							}
							else if (System.IO.File.Exists(imageFile + ".png"))
							{
								imageFile += ".png";
							}
							else
							{
								imageFile = string.Empty;
							}
							SymbolName[i] = imageFile;
							if (System.IO.File.Exists(imageFile))
							{
								var stream = new System.IO.FileStream(imageFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = fitImage(stream, Gruppe, Nummer);
								stream.Close();
							}
							else
							{
								var bmp = new Bitmap(64, 32);
								Graphics txtG = Graphics.FromImage(bmp);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(Gruppe, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(Nummer, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 12);
								txtG.Dispose();
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = bmp;
							}
						}
						else
						{
							SetUnusedSymbol(i, 0);
						}
					}
				}
				else if (Anzeige == 2)
				{
					// Anzeige 2 lays out five message-list columns plus a font column in column 5.
					// Row 0 holds symbols for columns 0 to 3 only, and language texts start at row
					// 1.
					grid.Columns[0].HeaderText = GlobalFile.Language.GetString("*SysFeld_Meldeliste_0");
					grid.Columns[1].HeaderText = GlobalFile.Language.GetString("*SysFeld_Meldeliste_1");
					grid.Columns[2].HeaderText = GlobalFile.Language.GetString("*SysFeld_Meldeliste_2");
					grid.Columns[3].HeaderText = GlobalFile.Language.GetString("*SysFeld_Meldeliste_3");
					grid.Columns[4].HeaderText = GlobalFile.Language.GetString("*SysFeld_Meldeliste_4");
					grid.Columns[5].HeaderText = GlobalFile.Language.GetString("*Font");
					grid.Rows[0].Height = 62;
					grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeSymbol");
					grid.Rows[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
					// The label number here is i itself, so row 1 reads as language 1.
					for (int i = 1; i <= dgvDarstellung.RowCount - 1; i++)
					{
						grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + i + ")";
					}
					// Four symbols are read, for states 0 to 3. Column 4 gets a text but no
					// symbol.
					SymbolWahl = new int[4];
					for (int i = 0; i <= 3; i++)
					{
						int Gruppe = -1;
						int Nummer = -1;
						Systemfeld DispSysFld = (Systemfeld)m_Field;
						SymbolWahl[i] = DispSysFld[i];
						if (DispSysFld[i] >= 0)
						{
							Gruppe = DispSysFld[i] / 100;
							Nummer = DispSysFld[i] % 100;
						}
						if (Gruppe != -1 && Nummer != -1)
						{
							// The path probe is the same as in Anzeige 1: wmf, bmp, png, otherwise
							// an empty path and a placeholder image.
							string imageFile = GlobalFile.SymbolPath + Strings.Format(Gruppe, "00") + "\\" + Strings.Format(Nummer, "00");
							if (System.IO.File.Exists(imageFile + ".wmf"))
							{
								imageFile += ".wmf";
							}
							else if (System.IO.File.Exists(imageFile + ".bmp"))
							{
								imageFile += ".bmp";
							}
							else if (System.IO.File.Exists(imageFile + ".png"))
							{
								imageFile += ".png";
							}
							else
							{
								imageFile = string.Empty;
							}
							SymbolName[i] = imageFile;
							if (System.IO.File.Exists(imageFile))
							{
								var stream = new System.IO.FileStream(imageFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = fitImage(stream, Gruppe, Nummer);
								stream.Close();
							}
							else
							{
								var bmp = new Bitmap(64, 32);
								Graphics txtG = Graphics.FromImage(bmp);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolGroup") + Strings.Format(Gruppe, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 0);
								txtG.DrawString(GlobalFile.Language.GetString("*SymbolNr") + Strings.Format(Nummer, "00"), new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel), Brushes.Black, 0, 12);
								txtG.Dispose();
								dgvDarstellung[i, 0] = new DataGridViewImageButtonCell(My.Resources.Resources._24_em_cross);
								((DataGridViewImageButtonCell)dgvDarstellung[i, 0]).ImageOrButtonMouseUp += DGVImageButtonCellClicked;
								dgvDarstellung[i, 0].Value = bmp;
							}
						}
						else
						{
							SetUnusedSymbol(i, 0);
						}
					}
					// Row 1 cells in all five columns become button text cells before the texts
					// are written. Texts then go to row j + 1 for language j, so the first
					// language lands in the cells just created.
					for (int i = 0; i <= 4; i++)
					{
						dgvDarstellung[i, 1] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
						((DataGridViewTextBoxButtonCell)dgvDarstellung[i, 1]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked;
						TextWahl[i] = ((Systemfeld)m_Field).get_TextNr(i);
						if (((Systemfeld)m_Field).get_TextNr(i) != 0)
						{
							for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
							{
								var Testkey = new TextKey(TextWahl[i], j + 1);
								if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
								{
									grid[i, j + 1].Value = GlobalFile.glbProject.FieldTextList[Testkey];
								}
								else
								{
									grid[i, j + 1].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
								}
							}
						}
					}
					// The font cell is column 5 of row i + 1. The five text cells share a size-10
					// preview copy of the font.
					for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
					{
						m_Font[i] = ((Systemfeld)m_Field).Sprache[i];
						grid[5, i + 1].Value = m_Font[i].Name + ", " + m_Font[i].Size;
						var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
						for (int j = 0; j <= 4; j++)
						{
							dgvDarstellung[j, i + 1].Style.Font = WinFont;
						}
						WinFont = null;
					}
				}
			}
			else if (m_Field is Feld_TimeLine)
			{
				// Feld_TimeLine has eight states under PV=0 to PV=7 and a font column 8. Its text
				// rows start at 3, as in the switch text mode. Only TextWahl is reallocated here.
				TextWahl = new int[8];
				var grid = dgvDarstellung;
				grid.Columns[0].HeaderText = "PV=0";
				grid.Columns[1].HeaderText = "PV=1";
				grid.Columns[2].HeaderText = "PV=2";
				grid.Columns[3].HeaderText = "PV=3";
				grid.Columns[4].HeaderText = "PV=4";
				grid.Columns[5].HeaderText = "PV=5";
				grid.Columns[6].HeaderText = "PV=6";
				grid.Columns[7].HeaderText = "PV=7";
				grid.Columns[8].HeaderText = GlobalFile.Language.GetString("*Font");
				grid.Rows[0].HeaderCell.Value = GlobalFile.Language.GetString("*BackColor");
				grid.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*ForeColor");
				// Row 3 is labelled language 1, row 4 language 2, and so on.
				for (int i = 3; i <= dgvDarstellung.RowCount - 1; i++)
				{
					grid.Rows[i].HeaderCell.Value = GlobalFile.Language.GetString("*AnzeigeText") + "(" + GlobalFile.Language.GetString("*Language") + " " + (i - 2) + ")";
				}
				// At least sixteen colours must be present: eight back and eight fore.
				Color[] FarbeArray = new Color[((Feld_TimeLine)m_Field).Farbwahl.Count];
				for (int i = 0; i < FarbeArray.Length; i++)
					FarbeArray[i] = ((Feld_TimeLine)m_Field).Farbwahl[i];
				// One loop paints both colour rows. Index i is the back colour of PV=i and index 8
				// + i its fore colour. For i = 2, FarbeArray[2] goes to row 0 and FarbeArray[10]
				// to row 1.
				for (int i = 0; i <= 7; i++)
				{
					grid[i, 0].Style.BackColor = Color.FromArgb(255, FarbeArray[i].R, FarbeArray[i].G, FarbeArray[i].B);
					grid[i, 1].Style.BackColor = Color.FromArgb(255, FarbeArray[8 + i].R, FarbeArray[8 + i].G, FarbeArray[8 + i].B);
				}
				// The first-language row 3 gets button text cells before the texts are filled
				// below.
				for (int i = 0; i <= 7; i++)
				{
					grid[i, 3] = new DataGridViewTextBoxButtonCell(My.Resources.Resources._24_em_cross);
					((DataGridViewTextBoxButtonCell)grid[i, 3]).TextOrButtonMouseUp += DGVTextBoxButtonCellClicked;
				}
				// Text numbers come from the TimeLine indexer rather than get_TextNr. A value of 0
				// means no text for that state, and its cells keep their previous values.
				for (int i = 0; i <= 7; i++)
				{
					TextWahl[i] = ((Feld_TimeLine)m_Field)[i];
					if (((Feld_TimeLine)m_Field)[i] != 0)
					{
						for (int j = 0; j <= GlobalFile.glbProject.LanguageCount - 1; j++)
						{
							var Testkey = new TextKey(TextWahl[i], j + 1);
							if (GlobalFile.glbProject.FieldTextList.Contains(Testkey))
							{
								grid[i, j + 3].Value = GlobalFile.glbProject.FieldTextList[Testkey];
							}
							else
							{
								grid[i, j + 3].Value = (Conversions.ToString(Strings.Chr(187)) + Conversion.Str(TextWahl[i]).Trim() + Conversions.ToString(Strings.Chr(171)));
							}
						}
					}
				}
				// The font cell is column 8 of row i + 3. The eight text cells share one size-10
				// copy of the language font, and the cell style overrides the row default.
				for (int i = 0; i <= GlobalFile.glbProject.LanguageCount - 1; i++)
				{
					m_Font[i] = ((Feld_TimeLine)m_Field).Sprache[i];
					grid[8, i + 3].Value = m_Font[i].Name + ", " + m_Font[i].Size;
					var WinFont = new Font(m_Font[i].Name, 10f, m_Font[i].Style, m_Font[i].Unit, m_Font[i].GdiCharSet);
					for (int j = 0; j <= 7; j++)
					{
						dgvDarstellung[j, i + 3].Style.Font = WinFont;
					}
					WinFont = null;
				}
			}
		}
	}
}
