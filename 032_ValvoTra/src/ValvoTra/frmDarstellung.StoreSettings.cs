/*
 * Applies the cell edits listed in ChangedCells from the dgvDarstellung grid to every element in
 * m_fieldList, as one undoable batch. For each element it first stores a snapshot, then picks a
 * grid layout by the element's runtime type, and for several types also by Anzeige. It then copies
 * into the element cell back colours, m_Font entries, TextWahl, SymbolWahl and SymbolName entries,
 * or blink bits set from localized yes/no cell text, and calls CheckSize. Once all elements are
 * done, they are refreshed when a picture is open, and one UndoRedoObject holding the live list
 * and the snapshots is pushed on the main window. Any exception is logged and ends the run.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmDarstellung : Form
	{
		/// <summary>
		/// Returns nothing; every result is a side effect on the elements. It only reads
		/// ChangedCells, Anzeige, m_Font, TextWahl, SymbolWahl and SymbolName, so these must
		/// already match the current grid before the call. Row and column indices from the cells
		/// are used directly as indices into those arrays.
		/// </summary>
		private void storeSettings()
		{
			// Declared outside the try so the finally block can clear it on both the normal path
			// and the exception path.
			Feld[] previousFields = null;
			// Holds the element being processed. It is passed by ref to Feld.ofType, so it has to
			// be a variable rather than the list indexer.
			Feld feld = null;
			// Stays null unless the whole batch finishes and a main window exists.
			UndoRedoObject undoRedoObject = null;
			// One scratch value shared by every blink branch. Each branch reloads it from the
			// element's Blinken right before use, so nothing from an earlier cell or element
			// carries into the next mask.
			short blinkBits;
			// Inside checked arithmetic, the (byte) casts on the blink masks throw if a result is
			// above 255. Bit indices stay within 0..7 in every branch, so setting or clearing one
			// of those bits on a byte value stays in range.
			checked
			{
				// The try covers snapshots, edits, refresh and the undo push alike, so a failure
				// in any of them is handled by the one catch below.
				try
				{
					// A null or empty selection does nothing. No snapshot is taken, nothing is
					// refreshed and no undo step is recorded.
					if (m_fieldList != null && m_fieldList.Count > 0)
					{
						// One snapshot slot per selected element, so index i of previousFields
						// always matches index i of m_fieldList. The size works out to Count.
						previousFields = new Feld[m_fieldList.Count - 1 + 1];
						// With three selected elements, lastIndex is 2 and the loop visits indices
						// 0, 1 and 2, the same slots previousFields has.
						int lastIndex = m_fieldList.Count - 1;
						for (int index = 0; index <= lastIndex; index++)
						{
							// Elements are handled in list order, one at a time. Every changed
							// cell is applied to each of them, so all elements of a
							// multi-selection get the same grid values.
							feld = m_fieldList[index];
							// Snapshot each element before any grid value is written to it. This
							// copy is the "before" state for the undo step, so it must stay ahead
							// of every edit below.
							previousFields[index] = Feld.ofType(ref feld);
							// ofType fills the slot first, and Copy is then called with that slot
							// by ref. Both steps must stay before the type dispatch below, or the
							// snapshot would hold edited values and undo would restore nothing.
							feld.Copy(ref previousFields[index]);
							// The type tests form one else-if chain, so the first test that
							// matches decides the layout. An element whose type is not named in
							// the chain gets no grid values, but it is still snapshotted, resized
							// and included in the undo step.
							if (feld is Feld_Dezimal)
							{
								// Grid layout for this type: row 0 holds the first colour set and
								// row 1 the second, in columns 0..2. Column 3 of row 1 sets the
								// single font, and row 2 holds the blink yes/no per column.
								// Example: row 1, column 2 writes Farbwahl[5].
								foreach (DataGridViewCell cell in ChangedCells)
								{
									// The range test keeps the index inside the six colour slots.
									// Row 0, column 1 writes Farbwahl[1], while a cell in row 0,
									// column 3 matches none of the branches and is ignored.
									if ((cell.RowIndex == 0 || cell.RowIndex == 1) && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
									{
										if (cell.RowIndex == 0)
										{
											((Feld_Dezimal)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
										}
										else
										{
											((Feld_Dezimal)feld).Farbwahl[cell.ColumnIndex + 3] = cell.Style.BackColor;
										}
									}
									else if (cell.ColumnIndex == 3 && cell.RowIndex == 1)
									{
										((Feld_Dezimal)feld).Sprache = m_Font[0];
									}
									else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
									{
										// This branch reads the text from the grid at the same
										// column in row 2, not from the changed cell itself. Text
										// other than the localized "yes" or "no" leaves the blink
										// bit unchanged.
										if (Operators.CompareString(dgvDarstellung[cell.ColumnIndex, 2].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
										{
											// The current mask is copied into the short first
											// because SetBit16/ClearBit16 take it by ref. The
											// result is then narrowed back for Blinken.
											blinkBits = ((Feld_Dezimal)feld).Blinken;
											((Feld_Dezimal)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
										else if (Operators.CompareString(dgvDarstellung[cell.ColumnIndex, 2].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
										{
											// Reached only when the row 2 text equals the
											// localized "no" string. CompareString with a false
											// third argument compares in binary mode, so it is
											// case-sensitive, and a differently cased text matches
											// neither branch.
											blinkBits = ((Feld_Dezimal)feld).Blinken;
											((Feld_Dezimal)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
									}
								}
							}
							else if (feld is Feld_TimeLine)
							{
								// Eight-state layout: rows 0 and 1 are two colour sets of 8, with
								// row 1 offset by 8. For example, row 1, column 3 gives
								// Farbwahl[11]. Column 8 from row 3 down sets one font per text
								// row, with row r mapping to Sprache[r - 3]. Columns 0..7 from row
								// 3 down set texts.
								foreach (DataGridViewCell cell in ChangedCells)
								{
									// The row test comes before any column test. A colour-row cell
									// in column 8 is therefore dropped by the continue below and
									// never reaches the column 8 font branch, which also needs row
									// 3 or more. Row 2 matches no branch here, so this type
									// ignores it.
									if (cell.RowIndex == 0 || cell.RowIndex == 1)
									{
										// Cells outside columns 0..7 in the colour rows are
										// ignored rather than written.
										if (cell.ColumnIndex < 0 || cell.ColumnIndex > 7)
										{
											// continue moves on to the next changed cell of the
											// same element, and the remaining branches are not
											// tried for this cell.
											continue;
										}
										// Example: row 0, column 7 writes Farbwahl[7], and row 1,
										// column 0 writes Farbwahl[8], so the two rows fill slots
										// 0..15.
										if (cell.RowIndex == 0)
										{
											((Feld_TimeLine)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
										}
										else
										{
											((Feld_TimeLine)feld).Farbwahl[cell.ColumnIndex + 8] = cell.Style.BackColor;
										}
									}
									else if (cell.ColumnIndex == 8 && cell.RowIndex >= 3)
									{
										((Feld_TimeLine)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
									}
									else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
									{
										((Feld_TimeLine)feld)[cell.ColumnIndex] = TextWahl[cell.ColumnIndex];
									}
								}
							}
							else if (feld is Feld_Schalter || feld is Feld_BitSchalter || feld is Feld_MenüSchalter || feld is Feld_Taster)
							{
								// The four switch-like types share one layout, and Anzeige picks
								// which grid is showing. 0 is colours, blink and texts: colour
								// rows 0/1 with row 1 offset by 8, blink in row 2, texts and the
								// font column 8 from row 3. 1 is symbols. Any other value changes
								// nothing on these types.
								if (feld is Feld_BitSchalter)
								{
									// Anzeige is one form field, so every element of a
									// multi-selection is edited under the same layout.
									if (Anzeige == 0)
									{
										// For each cell the branches are tried in this order: the
										// colour rows, then column 8 from row 3 for m_Font, then
										// columns 0..7 from row 3 for TextWahl, then row 2 for
										// blink. A row 2 cell fails both row-3 tests, so it can
										// only reach the last branch.
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												// Columns outside 0..7 in rows 0 and 1 are skipped
												// before any Farbwahl index is formed, which keeps
												// row 1 writes within slots 8..15.
												if (cell.ColumnIndex < 0 || cell.ColumnIndex > 7)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													((Feld_BitSchalter)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													((Feld_BitSchalter)feld).Farbwahl[cell.ColumnIndex + 8] = cell.Style.BackColor;
												}
											}
											else if (cell.ColumnIndex == 8 && cell.RowIndex >= 3)
											{
												((Feld_BitSchalter)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
											}
											else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_BitSchalter)feld).set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												// Unlike the decimal branch, this reads the changed
												// cell's own value. Only the localized "yes" and
												// "no" texts change the bit.
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													// Example: a row 2 cell in column 4 whose own text
													// equals the localized "yes" string passes 4 as the
													// bit index to SetBit16.
													blinkBits = ((Feld_BitSchalter)feld).Blinken;
													((Feld_BitSchalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													// cell.Value.ToString() runs with no null test, so a
													// blink cell without a value throws here. The catch
													// at the end then stops the batch, and no undo step
													// is pushed.
													blinkBits = ((Feld_BitSchalter)feld).Blinken;
													((Feld_BitSchalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										((Feld_BitSchalter)feld).SymbolLoaded = false;
										// The symbol layout has symbols in row 0 and blink in row
										// 1, columns 0..7. SymbolLoaded is reset before the
										// symbols are replaced, so they are loaded again.
										foreach (DataGridViewCell cell in ChangedCells)
										{
											// The symbol number and the symbol name for a column
											// are always written together, so the two stay in
											// step.
											if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_BitSchalter)feld)[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												((Feld_BitSchalter)feld).set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												// In the symbol layout the blink cells sit in row 1,
												// so the same Blinken mask is written from a
												// different grid row than in layout 0.
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_BitSchalter)feld).Blinken;
													((Feld_BitSchalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_BitSchalter)feld).Blinken;
													((Feld_BitSchalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
								}
								else if (feld is Feld_Schalter)
								{
									// An element that passed the Feld_BitSchalter test never
									// reaches here, because the four switch tests form one else-if
									// chain. This branch handles the same two layouts.
									if (Anzeige == 0)
									{
										// Text cells from row 3 down use only the column to pick
										// the entry. For example, rows 3 and 6 in column 2 both
										// write TextWahl[2] through set_TextNr(2, ...).
										foreach (DataGridViewCell cell in ChangedCells)
										{
											// Example for the font column below: a cell in row 5,
											// column 8 sets Sprache[2] to m_Font[2], because the
											// row, not the column, picks both indices.
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex < 0 || cell.ColumnIndex > 7)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													((Feld_Schalter)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													((Feld_Schalter)feld).Farbwahl[cell.ColumnIndex + 8] = cell.Style.BackColor;
												}
											}
											else if (cell.ColumnIndex == 8 && cell.RowIndex >= 3)
											{
												((Feld_Schalter)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
											}
											else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_Schalter)feld).set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												// The blink text is read from the changed cell
												// itself, and its column doubles as the bit index,
												// so column 0 drives bit 0 and column 7 drives bit
												// 7.
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_Schalter)feld).Blinken;
													((Feld_Schalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_Schalter)feld).Blinken;
													((Feld_Schalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										((Feld_Schalter)feld).SymbolLoaded = false;
										// SymbolLoaded was reset just above, before this loop, so
										// it ends up false even when no changed cell is in row 0.
										foreach (DataGridViewCell cell in ChangedCells)
										{
											// Example: row 0, column 5 copies SymbolWahl[5] into
											// the element's indexer slot 5 and SymbolName[5] into
											// symbol name 5.
											if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_Schalter)feld)[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												((Feld_Schalter)feld).set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												// Row 1 is the blink row only in this symbol layout.
												// In layout 0, row 1 holds the second colour set.
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_Schalter)feld).Blinken;
													((Feld_Schalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_Schalter)feld).Blinken;
													((Feld_Schalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
								}
								else if (feld is Feld_MenüSchalter)
								{
									// This type uses the same Anzeige values 0 and 1. Any other
									// Anzeige leaves the element unchanged apart from CheckSize.
									if (Anzeige == 0)
									{
										// Each changed cell is tested against the branches in
										// turn. A cell in row 2 with column 8 or higher matches
										// none of them and is dropped.
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex < 0 || cell.ColumnIndex > 7)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													((Feld_MenüSchalter)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													((Feld_MenüSchalter)feld).Farbwahl[cell.ColumnIndex + 8] = cell.Style.BackColor;
												}
											}
											else if (cell.ColumnIndex == 8 && cell.RowIndex >= 3)
											{
												((Feld_MenüSchalter)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
											}
											else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_MenüSchalter)feld).set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												// Both strings come from
												// GlobalFile.Language.GetString, so the comparison
												// uses the texts of the language that is current at
												// the time of the call.
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_MenüSchalter)feld).Blinken;
													((Feld_MenüSchalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_MenüSchalter)feld).Blinken;
													((Feld_MenüSchalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										((Feld_MenüSchalter)feld).SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											// Only columns 0..7 in row 0 carry symbols here, so
											// row 0, column 8 is ignored.
											if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_MenüSchalter)feld)[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												((Feld_MenüSchalter)feld).set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_MenüSchalter)feld).Blinken;
													((Feld_MenüSchalter)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_MenüSchalter)feld).Blinken;
													((Feld_MenüSchalter)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
								}
								else if (feld is Feld_Taster)
								{
									// This is the last of the four switch tests. Anzeige 0 and 1
									// are handled as for the other three types.
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex < 0 || cell.ColumnIndex > 7)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													((Feld_Taster)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													((Feld_Taster)feld).Farbwahl[cell.ColumnIndex + 8] = cell.Style.BackColor;
												}
											}
											else if (cell.ColumnIndex == 8 && cell.RowIndex >= 3)
											{
												((Feld_Taster)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
											}
											else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_Taster)feld).set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_Taster)feld).Blinken;
													((Feld_Taster)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_Taster)feld).Blinken;
													((Feld_Taster)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										((Feld_Taster)feld).SymbolLoaded = false;
										// SymbolWahl and SymbolName are indexed by the cell's
										// column. Each of them needs an entry for every column
										// 0..7 that can appear here, or the index throws and the
										// catch ends the batch.
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												((Feld_Taster)feld)[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												((Feld_Taster)feld).set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
											else if (cell.RowIndex == 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
											{
												if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
												{
													blinkBits = ((Feld_Taster)feld).Blinken;
													((Feld_Taster)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
												else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
												{
													blinkBits = ((Feld_Taster)feld).Blinken;
													((Feld_Taster)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
												}
											}
										}
									}
								}
							}
							else if (feld is Feld_MeldeText)
							{
								// Three-state layout: colour rows 0/1 with row 1 offset by 3,
								// blink in row 2, and fonts in column 3 from row 3 (row r gives
								// Sprache[r - 3]). This type has no text or symbol cells.
								foreach (DataGridViewCell cell in ChangedCells)
								{
									// Example: row 1, column 2 writes Farbwahl[5], and rows 0 and
									// 1 together fill slots 0..5.
									if (cell.RowIndex == 0 || cell.RowIndex == 1)
									{
										// Columns above 2 in the colour rows are skipped, so
										// column 3 in rows 0 and 1 writes nothing.
										if (cell.ColumnIndex < 0 || cell.ColumnIndex > 2)
										{
											continue;
										}
										if (cell.RowIndex == 0)
										{
											((Feld_MeldeText)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
										}
										else
										{
											((Feld_MeldeText)feld).Farbwahl[cell.ColumnIndex + 3] = cell.Style.BackColor;
										}
									}
									else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
									{
										// Row 2, columns 0..2 map to bit indices 0..2 of Blinken,
										// one per colour column.
										if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
										{
											blinkBits = ((Feld_MeldeText)feld).Blinken;
											((Feld_MeldeText)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
										else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
										{
											blinkBits = ((Feld_MeldeText)feld).Blinken;
											((Feld_MeldeText)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
									}
									else if (cell.RowIndex >= 3 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex == 3)
									{
										((Feld_MeldeText)feld).Sprache[cell.RowIndex - 3] = m_Font[cell.RowIndex - 3];
									}
								}
							}
							else if (feld is Feld_AnalogBalken)
							{
								// Same three-colour and blink layout as above, but this type has
								// no font or text cells, so other cells are ignored.
								foreach (DataGridViewCell cell in ChangedCells)
								{
									// Only rows 0..2 matter for this type. Any cell from row 3
									// down fails both tests and is ignored.
									if (cell.RowIndex == 0 || cell.RowIndex == 1)
									{
										if (cell.ColumnIndex < 0 || cell.ColumnIndex > 2)
										{
											continue;
										}
										if (cell.RowIndex == 0)
										{
											((Feld_AnalogBalken)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
										}
										else
										{
											((Feld_AnalogBalken)feld).Farbwahl[cell.ColumnIndex + 3] = cell.Style.BackColor;
										}
									}
									else if (cell.RowIndex == 2 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
									{
										if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
										{
											blinkBits = ((Feld_AnalogBalken)feld).Blinken;
											((Feld_AnalogBalken)feld).Blinken = (byte)GlobalFile.SetBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
										else if (Operators.CompareString(cell.Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
										{
											blinkBits = ((Feld_AnalogBalken)feld).Blinken;
											((Feld_AnalogBalken)feld).Blinken = (byte)GlobalFile.ClearBit16(ref blinkBits, (byte)cell.ColumnIndex);
										}
									}
								}
							}
							else if (feld is Feld_Menü || feld is Feld_ApplikationEnde || feld is Feld_Aufruf || feld is Feld_RezeptSpeichern || feld is Feld_RezeptLaden || feld is Feld_RezeptLöschen || feld is Feld_DBReport || feld is Feld_TextReport || feld is Feld_MeldeStatistik || feld is Feld_Tastentransfer || feld is DBDataProvider)
							{
								// The two-state button types share one layout. With Anzeige 0,
								// rows 0 and 1 hold colours in columns 0 and 1, with row 1 offset
								// by 2, so row 1, column 1 gives Farbwahl[3]. From row 2 down,
								// columns 0 and 1 set texts and column 2 sets a font. Row r gives
								// Sprache[r - 2], so the font rows start one row higher than on
								// the eight-state types.
								if (feld is Feld_Menü)
								{
									// The element is cast once into a typed local, which every
									// branch below reuses instead of casting for each cell.
									Feld_Menü feld_Menü = (Feld_Menü)feld;
									// Anzeige 0 is the colour, text and font layout, and 1 is the
									// symbol layout. Other values change nothing on this type.
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												// Only columns 0 and 1 are valid in the colour rows.
												// Any other column is skipped.
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													// Example: row 0, column 1 writes Farbwahl[1], and
													// rows 0 and 1 together fill slots 0..3.
													feld_Menü.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_Menü.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												// From row 2 down, columns 0 and 1 go to TextWahl at
												// that column whatever the row, so row 2, column 0
												// and row 5, column 0 both write TextWahl[0].
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_Menü.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													// Example: row 2, column 2 sets Sprache[0] from
													// m_Font[0], and row 4 sets Sprache[2].
													feld_Menü.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										// Anzeige 1 replaces only the two symbols in row 0. These
										// types have no blink cells.
										feld_Menü.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											// Rows below 0 and columns other than 0 and 1 leave
											// the symbols as they are.
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_Menü[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_Menü.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									// Clearing the typed local drops only this reference. The
									// element itself stays in m_fieldList.
									feld_Menü = null;
								}
								else if (feld is Feld_ApplikationEnde)
								{
									// This type follows the same two-state pattern through its own
									// typed local.
									Feld_ApplikationEnde feld_ApplikationEnde = (Feld_ApplikationEnde)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_ApplikationEnde.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_ApplikationEnde.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_ApplikationEnde.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_ApplikationEnde.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_ApplikationEnde.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_ApplikationEnde[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_ApplikationEnde.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_ApplikationEnde = null;
								}
								else if (feld is Feld_Aufruf)
								{
									// Same two-state layout and the same Anzeige values as the
									// branches above.
									Feld_Aufruf feld_Aufruf = (Feld_Aufruf)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_Aufruf.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_Aufruf.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													// The column alone picks the TextWahl entry, so
													// TextWahl needs entries 0 and 1 whenever these
													// columns change.
													feld_Aufruf.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_Aufruf.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_Aufruf.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_Aufruf[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_Aufruf.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_Aufruf = null;
								}
								else if (feld is Feld_RezeptSpeichern)
								{
									// The three types tested next each get their own branch with
									// the same layout.
									Feld_RezeptSpeichern feld_RezeptSpeichern = (Feld_RezeptSpeichern)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_RezeptSpeichern.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_RezeptSpeichern.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_RezeptSpeichern.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													// The font index is the row minus 2. m_Font and
													// Sprache therefore both need an entry for every
													// grid row from 2 to RowCount - 1 that can change.
													feld_RezeptSpeichern.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										// A change only in row 1 matches nothing in this loop, but
										// SymbolLoaded is already false by then.
										feld_RezeptSpeichern.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_RezeptSpeichern[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_RezeptSpeichern.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_RezeptSpeichern = null;
								}
								else if (feld is Feld_RezeptLaden)
								{
									Feld_RezeptLaden feld_RezeptLaden = (Feld_RezeptLaden)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_RezeptLaden.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_RezeptLaden.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_RezeptLaden.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_RezeptLaden.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_RezeptLaden.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_RezeptLaden[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_RezeptLaden.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_RezeptLaden = null;
								}
								else if (feld is Feld_RezeptLöschen)
								{
									Feld_RezeptLöschen feld_RezeptLöschen = (Feld_RezeptLöschen)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_RezeptLöschen.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_RezeptLöschen.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_RezeptLöschen.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_RezeptLöschen.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_RezeptLöschen.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_RezeptLöschen[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_RezeptLöschen.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_RezeptLöschen = null;
								}
								else if (feld is Feld_DBReport)
								{
									// This type and the one tested after it follow the same
									// two-state layout.
									Feld_DBReport feld_DBReport = (Feld_DBReport)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_DBReport.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_DBReport.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_DBReport.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_DBReport.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_DBReport.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_DBReport[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_DBReport.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_DBReport = null;
								}
								else if (feld is Feld_TextReport)
								{
									Feld_TextReport feld_TextReport = (Feld_TextReport)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_TextReport.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_TextReport.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_TextReport.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_TextReport.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_TextReport.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_TextReport[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_TextReport.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_TextReport = null;
								}
								else if (feld is Feld_MeldeStatistik)
								{
									// Same layout for this type. A row 1 cell in column 2 is
									// skipped by the continue, because only two colour columns
									// exist.
									Feld_MeldeStatistik feld_MeldeStatistik = (Feld_MeldeStatistik)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_MeldeStatistik.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_MeldeStatistik.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_MeldeStatistik.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_MeldeStatistik.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_MeldeStatistik.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_MeldeStatistik[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_MeldeStatistik.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_MeldeStatistik = null;
								}
								else if (feld is Feld_Tastentransfer)
								{
									// Same two-state handling, with Anzeige 0 and 1 only.
									Feld_Tastentransfer feld_Tastentransfer = (Feld_Tastentransfer)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													feld_Tastentransfer.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													feld_Tastentransfer.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													feld_Tastentransfer.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													feld_Tastentransfer.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										feld_Tastentransfer.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												feld_Tastentransfer[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												feld_Tastentransfer.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									feld_Tastentransfer = null;
								}
								else if (feld is DBDataProvider)
								{
									// This type is tested with is like the element types above,
									// and when it passes it takes the same layout.
									DBDataProvider dataProvider = (DBDataProvider)feld;
									if (Anzeige == 0)
									{
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 || cell.RowIndex == 1)
											{
												if (cell.ColumnIndex != 0 && cell.ColumnIndex != 1)
												{
													continue;
												}
												if (cell.RowIndex == 0)
												{
													dataProvider.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
												}
												else
												{
													dataProvider.Farbwahl[cell.ColumnIndex + 2] = cell.Style.BackColor;
												}
											}
											else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1)
											{
												if (cell.ColumnIndex == 0 || cell.ColumnIndex == 1)
												{
													dataProvider.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
												}
												else if (cell.ColumnIndex == 2)
												{
													dataProvider.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
												}
											}
										}
									}
									else if (Anzeige == 1)
									{
										dataProvider.SymbolLoaded = false;
										foreach (DataGridViewCell cell in ChangedCells)
										{
											if (cell.RowIndex == 0 && (cell.ColumnIndex == 0 || cell.ColumnIndex == 1))
											{
												dataProvider[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
												dataProvider.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
											}
										}
									}
									dataProvider = null;
								}
							}
							else if (feld is Feld_Tabelle)
							{
								// The table takes colours only: row 0 and row 1 in columns 0..3,
								// with row 1 offset by 4. For example, row 1, column 0 gives
								// Farbwahl[4]. All other changed cells are ignored.
								foreach (DataGridViewCell cell in ChangedCells)
								{
									// Example: row 0, column 3 writes Farbwahl[3], and row 1 fills
									// slots 4..7, so this type uses eight colour slots.
									if ((cell.RowIndex == 0 || cell.RowIndex == 1) && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 3)
									{
										if (cell.RowIndex == 0)
										{
											((Feld_Tabelle)feld).Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
										}
										else if (cell.RowIndex == 1)
										{
											((Feld_Tabelle)feld).Farbwahl[cell.ColumnIndex + 4] = cell.Style.BackColor;
										}
									}
								}
							}
							else if (feld is Feld_SymbolAnimation)
							{
								((Feld_SymbolAnimation)feld).SymbolLoaded = false;
								// Only symbols in row 0, columns 0..7, are applied. SymbolLoaded
								// is reset even when no changed cell matches.
								foreach (DataGridViewCell cell in ChangedCells)
								{
									if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 7)
									{
										// The cast is repeated for every matching cell and yields
										// the same object each time.
										Feld_SymbolAnimation feld_SymbolAnimation = (Feld_SymbolAnimation)feld;
										// Example: row 0, column 6 sets slot 6 from SymbolWahl[6]
										// and symbol name 6 from SymbolName[6].
										feld_SymbolAnimation[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
										feld_SymbolAnimation.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
									}
								}
							}
							else if (feld is Systemfeld)
							{
								// Cast once, and all three Anzeige layouts below write through
								// this local.
								Systemfeld systemfeld = (Systemfeld)feld;
								// This type has three layouts chosen by Anzeige. 0 has colours in
								// columns 0..2 with row 1 offset by 3, texts in columns 0..2 and
								// fonts in column 3 from row 2. 1 has three symbols in row 0. 2
								// has four symbols in row 0, then texts in columns 0..4 and fonts
								// in column 5 from row 1.
								if (Anzeige == 0)
								{
									foreach (DataGridViewCell cell in ChangedCells)
									{
										if (cell.RowIndex == 0 || cell.RowIndex == 1)
										{
											// Columns above 2 in rows 0 and 1 are skipped, so
											// colour writes stay within slots 0..5.
											if (cell.ColumnIndex < 0 || cell.ColumnIndex > 2)
											{
												continue;
											}
											if (cell.RowIndex == 0)
											{
												systemfeld.Farbwahl[cell.ColumnIndex] = cell.Style.BackColor;
											}
											else
											{
												systemfeld.Farbwahl[cell.ColumnIndex + 3] = cell.Style.BackColor;
											}
										}
										else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
										{
											// This text test runs before the font test, and column
											// 3 fails its 0..2 range and falls to the next branch.
											// For example, row 4, column 1 writes TextWahl[1].
											systemfeld.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
										}
										else if (cell.RowIndex >= 2 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex == 3)
										{
											// In layout 0 the font rows start at row 2, so row r
											// gives Sprache[r - 2].
											systemfeld.Sprache[cell.RowIndex - 2] = m_Font[cell.RowIndex - 2];
										}
									}
								}
								else if (Anzeige == 1)
								{
									// Layout 1 has only three symbol columns, so row 0, column 3
									// and all rows below row 0 are ignored.
									systemfeld.SymbolLoaded = false;
									foreach (DataGridViewCell cell in ChangedCells)
									{
										if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 2)
										{
											systemfeld[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
											systemfeld.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
										}
									}
								}
								else if (Anzeige == 2)
								{
									// Layout 2 also resets SymbolLoaded before any cell is
									// checked.
									systemfeld.SymbolLoaded = false;
									foreach (DataGridViewCell cell in ChangedCells)
									{
										// Row 0, columns 0..3 are symbols. Row 0, column 4 also
										// fails both later tests, because they need row 1 or more.
										if (cell.RowIndex == 0 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 3)
										{
											systemfeld[cell.ColumnIndex] = SymbolWahl[cell.ColumnIndex];
											systemfeld.set_SymbolName(cell.ColumnIndex, SymbolName[cell.ColumnIndex]);
										}
										else if (cell.RowIndex >= 1 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex >= 0 && cell.ColumnIndex <= 4)
										{
											// Example: row 3, column 4 writes TextWahl[4]. As in
											// the other layouts, the row does not pick the entry.
											systemfeld.set_TextNr(cell.ColumnIndex, TextWahl[cell.ColumnIndex]);
										}
										else if (cell.RowIndex >= 1 && cell.RowIndex <= dgvDarstellung.RowCount - 1 && cell.ColumnIndex == 5)
										{
											// In layout 2 the font rows start at row 1, so row r
											// maps to Sprache[r - 1]. For example, row 1 gives
											// Sprache[0].
											systemfeld.Sprache[cell.RowIndex - 1] = m_Font[cell.RowIndex - 1];
										}
									}
								}
							}
							// Run after all changed cells have been applied to this element, so
							// its size reflects the new texts, fonts and symbols.
							feld.CheckSize(false);
						}
						// No undo step is recorded when there is no main window. The elements are
						// still changed in that case.
						if (GlobalFile.frmMain0 != null)
						{
							// Elements are redrawn only while a picture is open. The undo step is
							// pushed either way.
							if (GlobalFile.frmMain0.currentPicture != null)
							{
								// The refresh pass runs after the edit loop, so each element is
								// redrawn once, with its final values and size.
								foreach (Feld field in m_fieldList)
								{
									field.Refresh();
								}
							}
							// The undo step gets the edited live list together with the snapshots
							// taken before editing. It is built only after every element has been
							// changed, so one undo reverts the whole batch.
							undoRedoObject = new UndoRedoObject(m_fieldList, UndoRedoType.ViewPropertiesChanged, string.Empty, previousFields);
							// The push happens once per call, after the refresh. With no main
							// window, the snapshot array is just dropped at the end.
							GlobalFile.frmMain0.PushToUndoStack(undoRedoObject);
						}
					}
				}
				catch (Exception ex)
				{
					// Any exception stops the loop part-way. Elements already processed keep their
					// new values, but no undo step is pushed for them. The error is only logged,
					// and the caller is not told.
					ProjectData.SetProjectError(ex);
					// The exception's ToString text, which includes its stack trace, is what goes
					// into the error log.
					GlobalFile.WriteToErrorLog(ex.ToString());
					// This resets the Visual Basic Err state that SetProjectError set, so it does
					// not stay set after the method returns.
					ProjectData.ClearProjectError();
				}
				finally
				{
					// Only the local references are cleared. The elements and the pushed undo step
					// remain held by their owners.
					previousFields = null;
					// feld may still point at the last element that was processed. Clearing the
					// local has no effect on that element.
					feld = null;
					undoRedoObject = null;
				}
			}
		}
	}
}
