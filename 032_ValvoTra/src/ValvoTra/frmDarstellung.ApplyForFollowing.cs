/*
 * Copies the settings of one cell in the display grid dgvDarstellung to the cells to its right, up
 * to the last column that the current field type uses. The cell to copy from is whatever
 * setAllCell holds when the menu item is clicked. The handler looks at the runtime type of m_Field
 * and, for some types, the Anzeige mode to decide which columns and rows apply. Depending on the
 * row, it copies a background colour, a Yes/No value, a text choice with its per-language texts,
 * or a symbol choice. Each cell it writes is added once to ChangedCells. It then clears the grid
 * selection and sets setAllCell to null, so each click needs a fresh source cell.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmDarstellung : Form
    {
        #region Event-Handler
        /// <summary>
        /// Handles the menu item that applies the source cell's setting to the following columns.
        /// The last column depends on the field type: column 2 for Feld_Dezimal, Feld_MeldeText,
        /// Feld_AnalogBalken and Systemfeld; column 3 for Feld_Tabelle; column 7 for Feld_TimeLine
        /// and the switch and button types; column 1 for the menu, call, recipe and report types.
        /// Every loop starts at the source column itself, so the source cell is rewritten with its
        /// own value and also ends up in ChangedCells.
        /// </summary>
        private void ApplyForFollowingToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Any exception is caught and ignored. That also covers a null cell Value on a Yes/No
            // row, an index past the grid's rows, and an OverflowException from the checked
            // blocks. When an exception is thrown, the cells written before it keep their new
            // values, but ClearSelection and the reset of setAllCell are skipped.
            try
            {
                // Does nothing unless a source cell is set and lies in a data row. A null
                // setAllCell makes the click a no-op, and so does a header position with a
                // negative RowIndex. The column index is checked inside each type branch.
                if (setAllCell is object && setAllCell.RowIndex >= 0)
                {
                    // The field type chosen here decides the column range and which rows have
                    // meaning. The type tests run in order and only the first match is used, so a
                    // field that matches several types is handled by the earliest branch.
                    var classHelperVar1 = m_Field;
                    // For Feld_Dezimal, rows 0 and 1 hold colours, row 2 holds a Yes/No flag, and
                    // only columns 0 to 2 are used. A source cell in row 3 or lower, or in column
                    // 3 or beyond, changes nothing.
                    if (true == classHelperVar1 is Feld_Dezimal)
                    {
                        // Spalte und Zeile: prüfen
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            // The colour is shown through the cell's BackColor. Setting
                            // SelectionBackColor to the same colour keeps the real colour visible
                            // while the cell is selected, instead of the grid's default highlight.
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            // For example, a source in column 1, row 0 gives columns 1 and 2 the
                            // colour of column 1. Column 0, to the left of the source, keeps its
                            // colour.
                            for (int i = setAllCell.ColumnIndex, loopTo = 2; i <= loopTo; i++)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                // The Contains check keeps each cell in ChangedCells only once,
                                // however often it is overwritten by repeated clicks.
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            // The flag cell is compared with the localized texts for Yes and No.
                            // The comparison uses the Visual Basic CompareString with the
                            // text-compare flag off, which is a binary comparison, so case counts.
                            // A value that matches neither text changes nothing.
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                for (int i = setAllCell.ColumnIndex, loopTo1 = 2; i <= loopTo1; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                // The No branch mirrors the Yes branch, writing the localized No
                                // text so the target cells hold the same string the comparison
                                // would match.
                                for (int i = setAllCell.ColumnIndex, loopTo2 = 2; i <= loopTo2; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    else if (true == classHelperVar1 is Feld_TimeLine)
                    {
                        // Spalte und Zeile: prüfen
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            // For Feld_TimeLine, colour rows 0 and 1 are spread across columns up
                            // to 7. Row 2 has no branch here, so a source in row 2 changes
                            // nothing.
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            // For example, a source in column 5 writes its colour to columns 5, 6
                            // and 7 of the same row.
                            for (int i = setAllCell.ColumnIndex, loopTo3 = 7; i <= loopTo3; i++)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                        {
                            // A source in any row from 3 down selects the text rows. The source's
                            // TextWahl entry is read once before the loop, so the value is fixed
                            // even though the loop rewrites TextWahl from the source column
                            // onward.
                            int tw = TextWahl[setAllCell.ColumnIndex];
                            for (int i = setAllCell.ColumnIndex, loopTo4 = 7; i <= loopTo4; i++)
                            {
                                TextWahl[i] = tw;
                                int j = 0;
                                // Rows 3 up to 3 + LanguageCount − 1 hold one text per project
                                // language. All of these rows are copied, whichever of them the
                                // source cell is in. With LanguageCount 2 and a source at column
                                // 4, row 4, columns 4 to 7 get TextWahl[4] and the values of rows
                                // 3 and 4 from column 4.
                                int loopTo5 = GlobalFile.glbProject.LanguageCount - 1;
                                for (int k = j; k <= loopTo5; k++)
                                {
                                    checked
                                    {
                                        // The row offset is computed in a checked context, so an
                                        // overflow raises an exception, which the outer catch
                                        // absorbs. The same applies to the ChangedCells index just
                                        // below.
                                        dgvDarstellung[i, k + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, k + 3].Value;
                                    }
                                    if (!ChangedCells.Contains(dgvDarstellung[i, checked(k + 3)]))
                                        ChangedCells.Add(dgvDarstellung[i, checked(k + 3)]);
                                }
                            }
                        }
                    }                    // Toggle-Darstellung
                    else if (true == classHelperVar1 is Feld_Schalter | true == classHelperVar1 is Feld_BitSchalter | true == classHelperVar1 is Feld_MenüSchalter | true == classHelperVar1 is Feld_Taster)
                    {
                        // The switch and button types share one layout. The Anzeige value then
                        // picks the layout: 0 uses colour rows 0 and 1, a Yes/No row 2 and text
                        // rows from 3, across columns up to 7. Any Anzeige value other than 0 or 1
                        // changes nothing.
                        if (Anzeige == 0)
                        {
                            // Spalte und Zeile: prüfen
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                            {
                                // As for Feld_TimeLine, the text choice and every per-language
                                // text row are copied from the source column into each column up
                                // to 7.
                                int tw = TextWahl[setAllCell.ColumnIndex];
                                for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                {
                                    TextWahl[i] = tw;
                                    int k = 0;
                                    int loopTo6 = GlobalFile.glbProject.LanguageCount - 1;
                                    for (int j = k; j <= loopTo6; j++)
                                    {
                                        checked
                                        {
                                            dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                        }
                                        if (!ChangedCells.Contains(dgvDarstellung[i, checked(j + 3)]))
                                            ChangedCells.Add(dgvDarstellung[i, checked(j + 3)]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex == 2)
                            {
                                // Row 2 holds the Yes/No flag in this layout. It is copied only
                                // when its current text matches the localized Yes or No.
                                if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                                else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            // With Anzeige 1, row 0 holds a symbol. SymbolWahl, SymbolName and the
                            // displayed cell value are copied together so the three stay
                            // consistent for each column. No column check is made here, so a
                            // source column past 7 makes the loop run zero times.
                            if (setAllCell.RowIndex == 0)
                            {
                                for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                {
                                    // SymbolWahl and SymbolName are read through the source index
                                    // on each pass. The source column is the first one written,
                                    // and with its own value, so later passes still read the
                                    // original source values.
                                    SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                    SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                // In Anzeige 1 mode, any row other than 0 is treated as a Yes/No
                                // row and copied only on a text match.
                                for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                // For example, a source in column 6, row 1, that reads No sets
                                // columns 6 and 7 of row 1 to the localized No.
                                for (int i = setAllCell.ColumnIndex; i <= 7; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }                    // Text-Darstellung
                    else if (true == classHelperVar1 is Feld_MeldeText)
                    {
                        // Spalte und Zeile: prüfen
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            // Feld_MeldeText uses the same three-column layout as Feld_Dezimal:
                            // colour rows 0 and 1 and a Yes/No row 2, for columns 0 to 2.
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            for (int i = setAllCell.ColumnIndex, loopTo7 = 2; i <= loopTo7; i++)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            // Only row 2 is treated as a flag here. Deeper rows fall through both
                            // tests and are left unchanged.
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                for (int i = setAllCell.ColumnIndex, loopTo8 = 2; i <= loopTo8; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                for (int i = setAllCell.ColumnIndex, loopTo9 = 2; i <= loopTo9; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }                    // Bar + Text-Darstellung
                    else if (true == classHelperVar1 is Feld_AnalogBalken)
                    {
                        // Spalte und Zeile: prüfen
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            // Feld_AnalogBalken follows the same colour and Yes/No rules across
                            // columns 0 to 2 as the Feld_Dezimal and Feld_MeldeText branches.
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            for (int i = setAllCell.ColumnIndex, loopTo10 = 2; i <= loopTo10; i++)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            // The flag value is re-read from the source cell for each comparison.
                            // A source whose text is neither Yes nor No, such as an empty value,
                            // makes no changes.
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                for (int i = setAllCell.ColumnIndex, loopTo11 = 2; i <= loopTo11; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                for (int i = setAllCell.ColumnIndex, loopTo12 = 2; i <= loopTo12; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }                    // Fenster-/Dialog-Aufrufe
                    else if (true == classHelperVar1 is Feld_Menü | 
                            true == classHelperVar1 is Feld_ApplikationEnde | 
                            true == classHelperVar1 is Feld_Aufruf | 
                            true == classHelperVar1 is Feld_RezeptSpeichern | 
                            true == classHelperVar1 is Feld_RezeptLaden | 
                            true == classHelperVar1 is Feld_RezeptLöschen | 
                            true == classHelperVar1 is Feld_DBReport | 
                            true == classHelperVar1 is Feld_TextReport | 
                            true == classHelperVar1 is Feld_MeldeStatistik | 
                            true == classHelperVar1 is Feld_Tastentransfer | 
                            true == classHelperVar1 is DBDataProvider)
                    {
                        // The window and dialog types, together with DBDataProvider, use only two
                        // columns, so every loop in this branch stops at column 1. Under Anzeige 0
                        // the row meanings match the switch layout: colours in rows 0 and 1, a
                        // flag in row 2, and texts from row 3.
                        if (Anzeige == 0)
                        {
                            // Spalte und Zeile: prüfen
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                for (int i = setAllCell.ColumnIndex; i <= 1; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 3)
                            {
                                // From column 0 this copies TextWahl[0] and each language text row
                                // into column 1. From column 1 it only rewrites column 1 itself.
                                int tw = TextWahl[setAllCell.ColumnIndex];
                                for (int i = setAllCell.ColumnIndex; i <= 1; i++)
                                {
                                    TextWahl[i] = tw;
                                    int k = 0;
                                    int loopTo13 = GlobalFile.glbProject.LanguageCount - 1;
                                    for (int j = k; j <= loopTo13; j++)
                                    {
                                        checked
                                        {
                                            dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                        }
                                        if (!ChangedCells.Contains(dgvDarstellung[i, checked(j + 3)]))
                                            ChangedCells.Add(dgvDarstellung[i, checked(j + 3)]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex == 2)
                            {
                                // A Yes/No source in column 0 or 1 sets both columns to the same
                                // localized text.
                                if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    for (int i = setAllCell.ColumnIndex; i <= 1; i++)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                                else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    for (int i = setAllCell.ColumnIndex; i <= 1; i++)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            // With Anzeige 1, the symbol choice is copied from whatever row the
                            // source cell is in; no row or column is tested first. SymbolWahl,
                            // SymbolName and the cell value are copied for columns up to 1.
                            for (int i = setAllCell.ColumnIndex; i <= 1; i++)
                            {
                                SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                    }                    // Text + Wert-Darstellung
                    else if (true == classHelperVar1 is Feld_Tabelle)
                    {
                        // Spalte und Zeile: prüfen
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 3 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            // For Feld_Tabelle only the colour rows 0 and 1 are spread, across
                            // columns 0 to 3. Sources in other rows change nothing.
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            for (int i = setAllCell.ColumnIndex, loopTo14 = 3; i <= loopTo14; i++)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                    }                    // Animation
                    else if (true == classHelperVar1 is Feld_SymbolAnimation)
                    {
                    }                    // Systemfelder
                    else if (true == classHelperVar1 is Systemfeld)
                    {
                        // For Systemfeld, Anzeige 0 uses colour rows 0 and 1, and text rows start
                        // at row 2 instead of 3, with columns up to 2. Anzeige 2 has an empty
                        // branch and changes nothing.
                        if (Anzeige == 0)
                        {
                            // Spalte und Zeile: prüfen
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var clr = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                for (int i = setAllCell.ColumnIndex; i <= 2; i++)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = clr;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = clr;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 2)
                            {
                                // Any source in row 2 or lower selects the text rows. The text
                                // choice is read once and copied to each column up to 2.
                                int tw = TextWahl[setAllCell.ColumnIndex];
                                for (int i = setAllCell.ColumnIndex; i <= 2; i++)
                                {
                                    TextWahl[i] = tw;
                                    int k = 0;
                                    int loopTo15 = GlobalFile.glbProject.LanguageCount - 1;
                                    for (int j = k; j <= loopTo15; j++)
                                    {
                                        // Text rows start at row 2 here, so the language rows are
                                        // 2 up to 2 + LanguageCount − 1. This check skips any of
                                        // those rows that the grid does not have. For example,
                                        // with LanguageCount 3 and RowCount 4, rows 2 and 3 are
                                        // copied and row 4 is skipped.
                                        if (j + 2 < dgvDarstellung.RowCount)
                                        {
                                            checked
                                            {
                                                dgvDarstellung[i, j + 2].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 2].Value;
                                            }
                                            if (!ChangedCells.Contains(dgvDarstellung[i, checked(j + 2)]))
                                                ChangedCells.Add(dgvDarstellung[i, checked(j + 2)]);
                                        }
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            // As in the other Anzeige 1 branches, symbol data and the cell value
                            // are copied in the source row for columns up to 2. The row is not
                            // checked.
                            for (int i = setAllCell.ColumnIndex; i <= 2; i++)
                            {
                                SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                            }
                        }
                        else if (Anzeige == 2)
                        {
                        }
                    }

                    // The selection is cleared after the copy so the grid shows the new colours,
                    // not the selection highlight.
                    dgvDarstellung.ClearSelection();
                    // Setting setAllCell to null consumes the source cell, so another click does
                    // nothing until setAllCell is set again. This line is reached only when no
                    // exception was thrown.
                    setAllCell = null;
                }
            }
            catch (Exception ex)
            {
            }
        }
        #endregion
    }
}
