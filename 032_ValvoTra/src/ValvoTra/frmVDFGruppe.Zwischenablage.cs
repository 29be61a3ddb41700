/*
 * Handles the keyboard shortcuts, context-menu commands and clipboard exchange for the
 * Gruppe_Einzel grid, whose rows are edited for the group selected in dgvGroups. Copy puts the
 * grid's selection on the system clipboard and, for selected column-0 cells, also stores the 16
 * bit names of each row in the form field sclipboardBitNames; paste writes the clipboard text back
 * into the grid and then reapplies those stored bit names to VDF_Backup. Cut and delete clear
 * cells through resetCell, which writes a default for each column while MultiPVEnabled is off. The
 * Vorgabe column opens a preset dialog whose starting text is rebuilt from one or more consecutive
 * rows of VDF_Backup. Every path that indexes VDF_Backup uses dgvGroups' current row as the first
 * index, so a group must be selected first.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmVDFGruppe : Form
    {
        /// <summary>
        /// Moves the current cell to column 0 of the current row before opening the CODESYS item
        /// browser, so the browser starts with the name column of that row current; CurrentRow must
        /// not be null.
        /// </summary>
        private void CodeSysToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            Gruppe_Einzel.CurrentCell = Gruppe_Einzel[0, Gruppe_Einzel.CurrentRow.Index];
            GlobalFile.Show_CODESYS_Projekt_ITEM_Browser();
        }

        /// <summary>
        /// Opens a new modeless database-field selector on each click and brings it in front of
        /// this form; selectors opened earlier stay open.
        /// </summary>
        private void DatabaseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var frmSelectDBField = new frmSelectDBField();
            frmSelectDBField.Show();
            frmSelectDBField.BringToFront();
        }

        /// <summary>
        /// Custom header painting for dgvGroups: the top-left corner cell draws its own caption,
        /// and the row headers of rows 0 to 7 get a bold font before the default painting runs.
        /// </summary>
        private void dgvGroups_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // RowIndex and ColumnIndex are both -1 only for the top-left corner header cell.
            if (e.ColumnIndex == -1 & e.RowIndex == -1)
            {
                e.PaintBackground(e.CellBounds, true);
                SizeF headerwidth = e.Graphics.MeasureString("Gr.Nr.", e.CellStyle.Font);
                // Centers the caption in the clip rectangle: with a clip width of 60 and a
                // measured text width of 40, headerleft is round(30 - 20) = 10; the top offset is
                // found the same way from the heights.
                int headerleft = (int)Math.Round(e.ClipBounds.Width / 2.0 - headerwidth.Width / 2f);
                int headerheight = (int)Math.Round(e.ClipBounds.Height / 2.0 - headerwidth.Height / 2f);
                e.Graphics.DrawString("Gr.Nr.", e.CellStyle.Font, Brushes.Black, headerleft, headerheight);
                // Handled = true stops the grid from painting its default corner content over the
                // drawn caption.
                e.Handled = true;
            }
            else if (e.ColumnIndex == -1 & e.RowIndex >= 0 && e.RowIndex <= 7)
            {
                // Only the font in the cell style is replaced and Handled stays false, so the grid
                // still paints these row headers itself, now in bold; rows from 8 on keep the
                // normal font.
                e.CellStyle.Font = new Font(e.CellStyle.Font, FontStyle.Bold);
            }
        }

        /// <summary>
        /// Dispatches key presses by modifier, reading Control.ModifierKeys directly, so Control
        /// wins over Shift when both are held and each branch then checks only the main key.
        /// </summary>
        private void Gruppe_Einzel_KeyDown(object sender, KeyEventArgs e)
        {
            // copy
            if ((ModifierKeys & Keys.Control) == Keys.Control)
            {
                // Every Control combination is marked handled, including ones not matched below,
                // so the grid's own Ctrl shortcuts such as its built-in copy do not also run.
                e.Handled = true;
                if (e.KeyCode == Keys.C | e.KeyCode == Keys.Insert)
                {
                    copyToClipBoard();
                }
                // paste
                else if (e.KeyCode == Keys.V)
                {
                    PasteFromClipBoard();
                }
                // cut
                else if (e.KeyCode == Keys.X)
                {
                    // Ctrl+X copies first, then empties only the column-0 cells of the selection;
                    // other selected columns keep their values and the bit names in VDF_Backup are
                    // not cleared here, unlike the context-menu cut.
                    copyToClipBoard();
                    var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            var cellitem = (DataGridViewCell)enumerator.Current;
                            // if clmGlbname, then empty cell
                            if (cellitem.ColumnIndex == 0)
                            {
                                cellitem.Value = string.Empty;
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator is IDisposable)
                            (enumerator as IDisposable).Dispose();
                    }
                }
                // first row
                else if (e.KeyCode == Keys.Home)
                {
                    ((DataGridView)sender).FirstDisplayedScrollingRowIndex = 0;
                    ((DataGridView)sender).CurrentCell = ((DataGridView)sender).Rows[0].Cells[0];
                }
                // last row
                else if (e.KeyCode == Keys.End)
                {
                    ((DataGridView)sender).CurrentCell = ((DataGridView)sender).Rows[255].Cells[0];
                }
                else if (e.KeyCode == Keys.A)
                {
                    // Selects every cell, so a following copy includes all rows and collects bit
                    // names for each of them.
                    Gruppe_Einzel.SelectAll();
                }
                // search
                else if (e.KeyCode == Keys.F)
                {
                    // Only one search window is kept: a new one is built when none exists or the
                    // last one was closed; while one is still open, Ctrl+F does nothing to it.
                    if (m_searchWindow is null || m_searchWindow.IsDisposed)
                    {
                        {
                            var withBlock = this;
                            var withBlock1 = Gruppe_Einzel;
                            // The grid goes to the constructor by reference through a local, and
                            // the local is assigned back to Gruppe_Einzel, so any grid reference
                            // the constructor writes to the ref parameter becomes the form's grid.
                            withBlock.m_searchWindow = new frmSearch(ref withBlock1, true);
                            Gruppe_Einzel = withBlock1;
                        }

                        // The title names the group by dgvGroups' current row index; without a
                        // current group cell the window keeps the title it was created with.
                        if (dgvGroups.CurrentCell != null)
                            m_searchWindow.SetTitle(GlobalFile.Language.GetString("*frmSearch") + " (" + GlobalFile.Language.GetString("*VDFGruppe") + " " + Conversions.ToString(dgvGroups.CurrentCell.RowIndex) + ")");
                        
                        // only column glbName
                        m_searchWindow.SearchColumn = 0;
                        // SearchColumn is set to 0 before the window is shown, so the first search
                        // already uses only that column.
                        m_searchWindow.Show();
                    }
                }
            }
            // shift
            else if ((ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                // Shift+Insert is a second paste shortcut, doing the same as Ctrl+V.
                if (e.KeyCode == Keys.Insert)
                {
                    PasteFromClipBoard();
                }
                // Cut
                else if (e.KeyCode == Keys.Delete)
                {
                    // Shift+Delete acts like Ctrl+X: copy, then empty the column-0 cells of the
                    // selection only.
                    copyToClipBoard();
                    var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            var cell = (DataGridViewCell)enumerator.Current;
                            if (cell.ColumnIndex == 0)
                            {
                                cell.Value = string.Empty;
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator is IDisposable)
                            (enumerator as IDisposable).Dispose();
                    }
                }
            }
            // no modifier
            else
            {
                // With no modifier, Delete passes only the selected cells in the clmGlbName column
                // to resetCell; cells of other columns stay unchanged and bit names are not
                // touched.
                if (e.KeyCode == Keys.Delete)
                {
                    // if column is glbname, then reset the whole line
                    var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            var cell = (DataGridViewCell)enumerator.Current;
                            if (cell.ColumnIndex == Gruppe_Einzel.Columns["clmGlbName"].Index)
                            {
                                resetCell(ref cell);
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator is IDisposable)
                            (enumerator as IDisposable).Dispose();
                    }
                }
                // enter --> open preset value dialogue
                else if (e.KeyCode == Keys.Return)
                {
                    // Enter on a clmVorgabe cell opens the preset dialog and is marked handled, so
                    // the grid does not also move the current cell down a row.
                    if (Gruppe_Einzel.CurrentCell is not null && Gruppe_Einzel.CurrentCell.ColumnIndex == Gruppe_Einzel.Columns["clmVorgabe"].Index && Gruppe_Einzel.CurrentCell.RowIndex >= 0)
                    {
                        e.Handled = true;
                        OpenPresetDialog(Gruppe_Einzel.CurrentCell.RowIndex);
                    }
                    // else check MultiPV: start ItemBrowser with possiblity to select more than one item
                    else if (m_Mode == 1 || m_Mode == 2)
                    {
                        // In modes 1 and 2, Enter on any other cell starts item selection for the
                        // current row through SelectPV; e.Handled stays false on this path, so the
                        // grid still processes the key.
                        if (Gruppe_Einzel.CurrentCell is not null)
                        {
                            SelectPV(Gruppe_Einzel.CurrentCell.RowIndex);
                        }
                    }
                }
                else if (e.KeyCode == Keys.F2 && Gruppe_Einzel.CurrentCell is not null && Gruppe_Einzel.CurrentCell.ColumnIndex == Gruppe_Einzel.Columns["clmVorgabe"].Index && Gruppe_Einzel.CurrentCell.RowIndex >= 0)
                {
                    // F2 on a clmVorgabe cell opens the same dialog instead of the grid's in-place
                    // editor.
                    e.Handled = true;
                    OpenPresetDialog(Gruppe_Einzel.CurrentCell.RowIndex);
                }
            }
        }

        /// <summary>
        /// Builds the preset dialog for grid row pv of the current group: the type comes from the
        /// clmVarType cell, the starting text from either the grid cell or VDF_Backup, and on OK
        /// the results go to ProcessPreSetting together with group and row.
        /// </summary>
        private void OpenPresetDialog(int pv)
        {
            // init
            VorgabeTyp vorgabeTyp;
            // The type cell's value is looked up by its position in VarTyp_Stringfield; indexes 0
            // and 3 both map to Int, and a value that is not found (-1) falls to the default,
            // which is also Int.
            switch (Array.IndexOf(VarTyp_Stringfield, Gruppe_Einzel[Gruppe_Einzel.Columns["clmVarType"].Index, pv].Value))
            {
                case 0:
                case 3:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Int;
                        break;
                    }

                case 1:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Bool;
                        break;
                    }

                case 2:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Byte;
                        break;
                    }

                case 4:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_DInt;
                        break;
                    }

                case 5:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Real;
                        break;
                    }

                case 6:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_String;
                        break;
                    }

                case 7:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Word;
                        break;
                    }

                default:
                    {
                        vorgabeTyp = VorgabeTyp.VorgabeTyp_Int;
                        break;
                    }
            }

            // -1 stands for no string length; it is replaced only for String, the one type read
            // below as a byte buffer of variable size.
            int stringLength = -1;
            if (vorgabeTyp == VorgabeTyp.VorgabeTyp_String)
            {
                // Column 6 holds the string length, and each row carries two bytes, so a length of
                // 5 gives stringLength 10.
                stringLength = Conversions.ToInteger(Gruppe_Einzel[6, pv].Value) * 2;
            }


           
            // A second switch on the same index builds the starting text; an index outside 0 to 7
            // matches no case and leaves valueString empty.
            string valueString = string.Empty;
            switch (Array.IndexOf(VarTyp_Stringfield, Gruppe_Einzel[Gruppe_Einzel.Columns["clmVarType"].Index, pv].Value))
            {
                case 0:
                case 2:
                case 3:
                case 7:
                    {
                        // int, byte, word
                        valueString = Conversions.ToString(Gruppe_Einzel[Gruppe_Einzel.Columns["clmVorgabe"].Index, pv].Value);
                        break;
                    }

                case 1:
                    {
                        // bool
                        string temp = Gruppe_Einzel[Gruppe_Einzel.Columns["clmVorgabe"].Index, pv].Value.ToString();
                        // The bool cell's text is compared case-sensitively with "True"; any other
                        // text, including "true", becomes "0".
                        if (Operators.CompareString(temp, "True", false) == 0)
                        {
                            valueString = "1";
                        }
                        else
                        {
                            valueString = "0";
                        }

                        break;
                    }

                case 4:
                    {
                        // DInt (LWord)
                        byte[] temp = new byte[4];
                        // DInt spans two rows: rows pv and pv+1 of VDF_Backup (not the grid) each
                        // give two bytes of their Vorgabe value, index 0 first. BitConverter reads
                        // them in the machine's byte order, so on a little-endian machine row pv
                        // supplies the low 16 bits and row pv+1 the high 16 bits.
                        temp[0] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv].Vorgabe, 0);
                        temp[1] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv].Vorgabe, 1);
                        temp[2] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + 1].Vorgabe, 0);
                        temp[3] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + 1].Vorgabe, 1);
                        int tempInt = BitConverter.ToInt32(temp, 0);
                        valueString = tempInt.ToString();
                        break;
                    }

                case 5:
                    {
                        // float
                        byte[] temp = new byte[4];
                        // Real uses the same four-byte layout from rows pv and pv+1 as DInt, read
                        // as a single-precision float.
                        temp[0] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv].Vorgabe, 0);
                        temp[1] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv].Vorgabe, 1);
                        temp[2] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + 1].Vorgabe, 0);
                        temp[3] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + 1].Vorgabe, 1);
                        var tempFloat = BitConverter.ToSingle(temp, 0);
                        // ToString follows the current culture; replacing "," with "." gives the
                        // dialog a dot separator whatever the locale, so 1,5 under a German
                        // culture becomes "1.5".
                        valueString = tempFloat.ToString().Replace(",", ".");
                        break;
                    }

                case 6:
                    {
                        // string
                        byte[] temp = new byte[stringLength - 1 + 1];
                        int temp2 = 0;
                        int loopTo = Conversions.ToInteger(Conversion.Int(temp.Length / 2.0 - 1.0));
                        for (int i = 0; i <= loopTo; i++)
                        {
                            // Within each row the byte for index 1 is stored before the byte for
                            // index 0, the reverse of the DInt and Real order.
                            temp[temp2] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + i].Vorgabe, 1);
                            temp[temp2 + 1] = GlobalFile.I2B(VDF_Backup[dgvGroups.CurrentRow.Index, pv + i].Vorgabe, 0);
                            temp2 += 2;
                        }


                        // Decoded as ASCII, so any zero bytes in the buffer remain in the text as
                        // NUL characters.
                        valueString = System.Text.Encoding.ASCII.GetString(temp);
                        break;
                    }
            }


            // The dialog is shown modally; stringLength is -1 for every type except String.
            var Dlg_VDF_Vorgabe = new frmVDF_Vorgabe(vorgabeTyp, valueString, stringLength);
            if (Dlg_VDF_Vorgabe.ShowDialog() == DialogResult.OK)
            {
                // dgvGroups' current row index is passed as the group, so ProcessPreSetting gets
                // the same group the starting values were read from.
                ProcessPreSetting(Dlg_VDF_Vorgabe.getVorgabe, Dlg_VDF_Vorgabe.getVorgabeTyp, Dlg_VDF_Vorgabe.getZahlenSystem, Dlg_VDF_Vorgabe.getByteOrder, dgvGroups.CurrentRow.Index, pv);
            }

            Dlg_VDF_Vorgabe = null;
        }

        private void copyToClipBoard()
        {
            // Any exception ends the copy without a message; if it happens after
            // sclipboardBitNames is reset, no bit names are kept for the next paste.
            try
            {
                // The clipboard is set only when at least one cell is selected; otherwise the
                // system clipboard keeps its earlier content.
                if (Gruppe_Einzel.GetCellCount(DataGridViewElementStates.Selected) > 0)
                {
                    Clipboard.SetDataObject(Gruppe_Einzel.GetClipboardContent());
                }

                // also add bit names
                sclipboardBitNames = "";
                // sclipboardBitNames is reset just before this, so a copy without any column-0
                // cell drops bit names from an earlier copy and the next paste restores none.
                var selected = Gruppe_Einzel.SelectedCells;
                // The SortedList keys each line by grid row, so the output follows row order
                // however the cells were selected; a row's column-0 cell occurs once, so Add never
                // meets a duplicate key.
                var sortedList = new SortedList();
                int pv_number = dgvGroups.CurrentCell.RowIndex;
                var enumerator = selected.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        var cell = (DataGridViewCell)enumerator.Current;
                        // only copy if glbvar is defined

                        if (cell.ColumnIndex == 0)
                        {
                            // Joins the 16 bit names 0 to 15 of this row from VDF_Backup, each
                            // followed by a tab; even 16 empty names give 16 tabs, so every
                            // selected column-0 row gets a line.
                            string dec3 = "";
                            int iPV2 = cell.RowIndex;
                            int iBit2 = 0;
                            do
                            {
                                dec3 = dec3 + VDF_Backup[pv_number, iPV2].BitNamen[iBit2] + "\t";
                                iBit2 = checked(iBit2 + 1);
                            }
                            while (iBit2 <= 15);
                            if ((dec3.Length > 0))
                            {
                                sortedList.Add(iPV2, dec3);
                            }
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                        (enumerator as IDisposable).Dispose();
                }

                // add content
                if (sortedList is not null && sortedList.Count > 0)
                {
                    // Lines are joined with "\r\n"; the paste splits on "\r" and strips the
                    // leading "\n" again. Rows 3 and 7 selected give "names3\r\nnames7\r\n".
                    string strout = "";
                    int loopTo1 = checked(sortedList.Count - 1);
                    for (int i = 0; i <= loopTo1; i++)
                        strout = strout + Conversions.ToString(sortedList.GetByIndex(i)) + "\r\n";

                    sclipboardBitNames = strout;
                    sortedList = null;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Pastes clipboard text into Gruppe_Einzel either as a table led by a header line or as a
        /// plain list of names for column 0, then restores bit names saved by copyToClipBoard.
        /// FillGruppe runs for the current group at the end even after an error or an empty
        /// clipboard, so dgvGroups needs a current cell.
        /// </summary>
        private void PasteFromClipBoard()
        {
            // turn off multi pv mode (is turned on when just filling in names)
            MultiPVEnabled = false;

            // The flag stays set for the whole paste and is cleared after the catch, also when an
            // error was shown.
            m_pasteFromClipboard = true;
            try
            {
                // Without clipboard text both the grid paste and the bit-name restore are skipped,
                // while the flags are still reset and FillGruppe still runs.
                string result = Clipboard.GetText();
                if (result is not null && Operators.CompareString(result, string.Empty, false) != 0)
                {
                    // Splitting on '\r' alone leaves a leading '\n' on each line after the first,
                    // which the later Trim calls remove; "a\tb\r\nc\td\r\n" gives "a\tb", "\nc\td"
                    // and "\n".
                    string[] line = result.Split('\r');
                    if (line is not null && line.Length >= 1)
                    {
                        // split result into list of arrays
                        var pasteData = new System.Collections.Generic.List<string[]>();
                        int loopTo = checked(line.Length - 1);
                        for (int i = 0; i <= loopTo; i++)
                        {
                            // Empty lines are dropped from pasteData, but the plain-name branch
                            // below still walks the unfiltered line array.
                            if (line[i] is not null && Operators.CompareString(line[i], string.Empty, false) != 0)
                            {
                                pasteData.Add(line[i].Split('\t'));
                            }
                        }

                        // HINT: only enter few lannetec parameter (an glbvar and other stuff) and get rest form eventual bitnames paste
                        if (pasteData.Count <= 2)
                        {
                            // With at most two non-empty lines MultiPVEnabled is switched back on
                            // for the rest of the paste; larger pastes run with it off.
                            MultiPVEnabled = true;
                        }

                        // get selected row to start pasting in
                        int first_selected_row = 0;
                        // The start row is the current row, or with several selected cells the
                        // smallest selected row index, so pasting begins at the top of the
                        // selection.
                        if (Gruppe_Einzel.CurrentRow is not null)
                        {
                            first_selected_row = Gruppe_Einzel.CurrentRow.Index;
                        }

                        // get upper left corner
                        if (Gruppe_Einzel.SelectedCells is not null && Gruppe_Einzel.SelectedCells.Count > 1)
                        {
                            var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                            try
                            {
                                while (enumerator.MoveNext())
                                {
                                    var sel_cell = (DataGridViewCell)enumerator.Current;
                                    if (sel_cell.RowIndex < first_selected_row)
                                    {
                                        first_selected_row = sel_cell.RowIndex;
                                    }
                                }
                            }
                            finally
                            {
                                if (enumerator is IDisposable)
                                    (enumerator as IDisposable).Dispose();
                            }
                        }

                        // column to start pasting in
                        int first_selected_column = 0;
                        bool columnHeader = false;
                        if (pasteData.Count > 0)
                        {
                            // The second field of the first line is compared with each column's
                            // header text; a match sets the start column and marks the first line
                            // as a header line. A single field or no match selects the plain-name
                            // branch.
                            if (pasteData[0] is not null && pasteData[0].Length > 1 && pasteData[0][1] is not null)
                            {
                                int loopTo2 = Gruppe_Einzel.ColumnCount - 1;
                                for (int i = 0; i <= loopTo2; i++)
                                {
                                    if (Operators.CompareString(Gruppe_Einzel.Columns[i].HeaderText, pasteData[0][1], false) == 0)
                                    {
                                        first_selected_column = i;
                                        columnHeader = true;
                                        break;
                                    }
                                }
                            }
                        }

                        if (columnHeader)
                        {
                            if (pasteData.Count >= 2)
                            {
                                int loopTo3 = checked(pasteData.Count - 1);
                                for (int i = 1; i <= loopTo3; i++)
                                {          // rows
                                    if (pasteData[i] is not null && pasteData[i].Length >= 2)  // always one PLC name at least
                                    {
                                        // Data rows start at pasteData[1]; field 0 is skipped and
                                        // field j goes to column first_selected_column + j - 1, so
                                        // with a match at column 2, {x, "A", "INT"} puts "A" in
                                        // column 2 and "INT" in column 3. Fields beyond the last
                                        // column or row are skipped.
                                        int loopTo4 = checked(pasteData[i].Length - 1);
                                        for (int j = 1; j <= loopTo4; j++)     // columns
                                        {
                                            // to prevent out of range errors
                                            if (checked(first_selected_column + j - 1 <= Gruppe_Einzel.ColumnCount - 1 && first_selected_row + i - 1 <= Gruppe_Einzel.RowCount - 1))
                                            {
                                                if (pasteData[i][j] is not null)
                                                {
                                                    // Column 4 also updates DatenBereich in VDF_Backup
                                                    // for the current group and the target row, not only
                                                    // the cell text.
                                                    if ((first_selected_column + j - 1) == 4)
                                                    {
                                                        // paste zuordnung

                                                        // note: at HMIController-Import the value is set to e.g. "0 -012"
                                                        // so, test if Cell is empty
                                                        string zuordnung = "";
                                                        zuordnung = pasteData[i][j].Trim();

                                                        // check if input is only number
                                                        if (Information.IsNumeric(zuordnung))
                                                        {
                                                            // A plain number such as "12" is stored as a short
                                                            // in DatenBereich; a value outside the short range
                                                            // makes ToShort throw, which ends the paste in the
                                                            // catch.
                                                            int tempInt = Conversions.ToInteger(pasteData[i][j].Trim());
                                                            VDF_Backup[dgvGroups.CurrentCell.RowIndex, first_selected_row + i - 1].DatenBereich = Conversions.ToShort(tempInt);
                                                            Gruppe_Einzel[first_selected_column + j - 1, first_selected_row + i - 1].Value = pasteData[i][j].Trim();
                                                        }
                                                        else
                                                        {

                                                            // else split
                                                            string[] tempvalue = Strings.Split(zuordnung, " ", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                                                            // if split is OK
                                                            if (tempvalue.Length > 1 && Information.IsNumeric(tempvalue[1]))
                                                            {
                                                                // "0 -012" splits into "0" and "-012"; the second
                                                                // part is numeric, removing "-" leaves "012", stored
                                                                // as 12. If the second part is missing or not
                                                                // numeric, DatenBereich keeps its value while the
                                                                // cell still gets the text.
                                                                zuordnung = Strings.Replace(tempvalue[1].Trim(), "-", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary).Trim();
                                                                int tempInt = Conversions.ToInteger(zuordnung);
                                                                var x = dgvGroups.CurrentCell.RowIndex;
                                                                var y = first_selected_row + i - 1;
                                                                VDF_Backup[x, y].DatenBereich = Conversions.ToShort(tempInt);

                                                            }
                                                            Gruppe_Einzel[first_selected_column + j - 1, first_selected_row + i - 1].Value = pasteData[i][j].Trim();
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // normal paste
                                                        Gruppe_Einzel[first_selected_column + j - 1, first_selected_row + i - 1].Value = pasteData[i][j].Trim();
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // paste only in plcname-column
                            int loopTo5 = checked(line.Length - 1);
                            // Without a header match each raw line is trimmed and written to
                            // column 0 of consecutive rows from the start row, and lines past the
                            // last row are dropped; "A\r\nB" puts A in the start row and B in the
                            // next.
                            for (int i = 0; i <= loopTo5; i++)
                            {
                                if (first_selected_row + i <= Gruppe_Einzel.RowCount - 1)
                                {
                                    if (line[i] is not null)
                                    {
                                        Gruppe_Einzel[0, first_selected_row + i].Value = line[i].Trim();
                                    }
                                }
                            }
                        }

                        pasteData.Clear();
                        pasteData = null;
                    }

                    // BIT NAMES
                    line = null;

                    // if content was copied (only then it exists)
                    if ((sclipboardBitNames.Length > 0))
                    {
                        // The stored bit names are applied whenever the clipboard holds any text,
                        // also text that did not come from this form's copy.
                        line = sclipboardBitNames.Split('\r');
                        if (line is not null && line.Length >= 1)
                        {
                            // Bit names are placed from the current row, while the grid text
                            // starts at the top of the selection; line i goes to row first_row +
                            // i.
                            int first_row = 0;
                            if (Gruppe_Einzel.CurrentRow is not null)
                            {
                                first_row = Gruppe_Einzel.CurrentRow.Index;
                            }

                            int pv_number = dgvGroups.CurrentCell.RowIndex;

                            int loopTo2 = checked(line.Length - 1);
                            for (int i = 0; i <= loopTo2; i++)
                            {
                                if (line[i].Trim().Length > 0)
                                {
                                    // TrimStart('\n') removes the newline left by splitting on
                                    // '\r'; a copied line of 16 names and 16 tabs splits into 17
                                    // parts, the last one empty.
                                    string[] names = Strings.Split(line[i].TrimStart('\n'), "\t", -1, Microsoft.VisualBasic.CompareMethod.Binary);

                                    // to prevent out of index exceptions at backup
                                    int current_PV_index = checked(first_row + i);
                                    // Rows 256 and above are skipped, the same limit as Ctrl+End
                                    // jumping to row 255.
                                    if (current_PV_index < 256)
                                    {
                                        int k = 0;
                                        do
                                        {
                                            // A line with fewer than 15 parts is ignored entirely,
                                            // and empty names never overwrite an existing bit
                                            // name, so a paste cannot clear bit names.
                                            if (names.Length > k && names.Length >= 15)
                                            {
                                                string bitname = names[k];
                                                if (bitname.Length > 0)
                                                {
                                                    VDF_Backup[pv_number, current_PV_index].BitNamen[k] = bitname;
                                                }
                                            }

                                            k = checked(k + 1);
                                        }
                                        while (k <= 15);
                                    }
                                }
                            }
                        }
                    }
                }

                // release resources
                result = null;
            }
            catch (Exception ex)
            {
                // The error is both shown and written to the error log; flags and refresh below
                // still run.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            // reset flage
            m_pasteFromClipboard = false;

            // turn MuliPV-Mode back on
            MultiPVEnabled = true;

            // refresh
            FillGruppe(dgvGroups.CurrentCell.RowIndex);
        }

        private void KopierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            copyToClipBoard();
        }

        private void EinfügenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The cell stored in pasteCell becomes the current cell first, which sets the start
            // row for both the grid text and the bit names.
            Gruppe_Einzel.CurrentCell = Gruppe_Einzel[pasteCell.X, pasteCell.Y];
            PasteFromClipBoard();
        }


        private void CutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The copy has to run before the clearing below, because copyToClipBoard reads the bit
            // names that are then emptied; sclipboardBitNames keeps them for a later paste.
            copyToClipBoard();

            // clear bit names if content was copied
            if (Gruppe_Einzel.SelectedCells is not null)
            {
                int pv_number = dgvGroups.CurrentCell.RowIndex;
                var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        var cell = (DataGridViewCell)enumerator.Current;

                        // only for cells of the glbvar column
                        if (cell.ColumnIndex == 0)
                        {
                            int iPV = cell.RowIndex;
                            int iBit = 0;
                            do
                            {
                                VDF_Backup[pv_number, iPV].BitNamen[iBit] = "";
                                iBit = checked(iBit + 1);
                            }
                            while (iBit <= 15);
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                        (enumerator as IDisposable).Dispose();
                }
            }

            // clear all cells
            var enumerator2 = Gruppe_Einzel.SelectedCells.GetEnumerator();
            // Every selected cell is reset to its column default, not only the column-0 cells,
            // which is more than Ctrl+X clears.
            try
            {
                while (enumerator2.MoveNext())
                {
                    var cell = (DataGridViewCell)enumerator2.Current;
                    resetCell(ref cell);
                }
            }
            finally
            {
                if (enumerator2 is IDisposable)
                    (enumerator2 as IDisposable).Dispose();
            }
        }

        /// <summary>
        /// Does the same clearing as the menu cut without copying, and empties sclipboardBitNames
        /// at the end so a later paste does not restore bit names from an earlier copy.
        /// </summary>
        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (Gruppe_Einzel.SelectedCells is not null)
            {
                int pv_number = dgvGroups.CurrentCell.RowIndex;
                var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        var cell = (DataGridViewCell)enumerator.Current;

                        // only for cells of the glbvar column
                        if (cell.ColumnIndex == 0)
                        {
                            int iPV = cell.RowIndex;
                            int iBit = 0;
                            do
                            {
                                VDF_Backup[pv_number, iPV].BitNamen[iBit] = "";
                                iBit = checked(iBit + 1);
                            }
                            while (iBit <= 15);
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                        (enumerator as IDisposable).Dispose();
                }
            }

            var enumerator2 = Gruppe_Einzel.SelectedCells.GetEnumerator();
            try
            {
                while (enumerator2.MoveNext())
                {
                    var cell = (DataGridViewCell)enumerator2.Current;
                    resetCell(ref cell);
                }
            }
            finally
            {
                if (enumerator2 is IDisposable)
                    (enumerator2 as IDisposable).Dispose();
            }

            sclipboardBitNames = "";
        }

        /// <summary>
        /// Writes the default for c's column: empty string, the first entry of the matching list
        /// for type, channel, mode and interval, 0 for numbers, 1 for string length and false for
        /// mirror; other column indexes are left unchanged. MultiPVEnabled is off while the value
        /// is set and is switched on afterwards regardless of its earlier state.
        /// </summary>
        private void resetCell(ref DataGridViewCell c)
        {
            MultiPVEnabled = false;
            switch (c.ColumnIndex)
            {
                case 0:
                    {
                        c.Value = string.Empty;
                        break;
                    }
                // Type

                case 1:
                    {
                        c.Value = VarTyp_Stringfield[0];
                        break;
                    }
                // channel

                case 2:
                    {
                        c.Value = Kanal_Stringfield[0];
                        break;
                    }
                // AddressStation

                case 3:
                    {
                        c.Value = 0;
                        break;
                    }
                // DataArea

                case 4:
                    {
                        c.Value = 0;
                        break;
                    }
                // OffsetWord

                case 5:
                    {
                        c.Value = 0;
                        break;
                    }
                // Stringlength

                case 6:
                    {
                        c.Value = 1;
                        break;
                    }
                // Mode

                case 7:
                    {
                        c.Value = Modus_Stringfield[0];
                        break;
                    }
                // interval

                case 8:
                    {
                        c.Value = Intervall_Stringfield[0];
                        break;
                    }
                // Limit (hys) top

                case 9:
                    {
                        c.Value = 0;
                        break;
                    }
                // Limit (hys) bottom

                case 10:
                    {
                        c.Value = 0;
                        break;
                    }
                // mirror

                case 11:
                    {
                        c.Value = false;
                        break;
                    }
            }

            MultiPVEnabled = true;
        }


        /// <summary>
        /// Writes one text value into every selected cell; the title depends on whether the current
        /// cell is in clmGlbName or clmOffset and stays empty for any other column.
        /// </summary>
        private void VDFChangeRangeText_Click(object sender, System.EventArgs e)
        {
            string title = string.Empty;
            int selectedColumn = Gruppe_Einzel.CurrentCell.ColumnIndex;
            if (selectedColumn == Gruppe_Einzel.Columns["clmGlbName"].Index)
            {
                title = GlobalFile.Language.GetString("*VDFChangeRange_glbName");
            }
            else
             if (selectedColumn == Gruppe_Einzel.Columns["clmOffset"].Index)
            {
                title = GlobalFile.Language.GetString("*VDFChangeRange_WortOffset");
            }

            // On OK the value goes into all selected cells, whatever their columns.
            var VDFChangeRange = new frmNumberName(title, 0, ""); // text
            if (VDFChangeRange.ShowDialog() == DialogResult.OK)
            {
                var enumerator = Gruppe_Einzel.SelectedCells.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        var contectMenuItem = (DataGridViewCell)enumerator.Current;
                        contectMenuItem.Value = VDFChangeRange.getValue;
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                        (enumerator as IDisposable).Dispose();
                }
            }

            // The dialog is disposed after use whether or not OK was pressed.
            VDFChangeRange.Dispose();
            VDFChangeRange = null;
        }

        /// <summary>
        /// Writes one number into the rows returned by DiscardBlockCells; the current cell's column
        /// picks the title and the input maximum.
        /// </summary>
        private void VDFChangeRangeNumber_Click(object sender, EventArgs e)
        {
            string title = string.Empty;
            int selectedColumn = Gruppe_Einzel.CurrentCell.ColumnIndex;
            if (selectedColumn == Gruppe_Einzel.Columns["clmStation"].Index)
            {
                title = GlobalFile.Language.GetString("*VDFChangeRange_Station");
            }
            else if (selectedColumn == Gruppe_Einzel.Columns["clmDatenbereich"].Index)
            {
                title = GlobalFile.Language.GetString("*VDFChangeRange_DatenBereich");
            }
            else if (selectedColumn == Gruppe_Einzel.Columns["clmOffset"].Index)
            {
                title = GlobalFile.Language.GetString("*VDFChangeRange_WortOffset");
            }


            var VDFChangeRangeNumber = new frmNumberName(title , 1, ""); // number
            // The station column allows at most 255; every other column allows up to 32000.
            if (Gruppe_Einzel.CurrentCell.ColumnIndex == Gruppe_Einzel.Columns["clmStation"].Index)
                VDFChangeRangeNumber.nudInput.Maximum = 255;
            else
                VDFChangeRangeNumber.nudInput.Maximum = 32000;


            if (VDFChangeRangeNumber.ShowDialog() == DialogResult.OK)
            {
                // For each row index from DiscardBlockCells, the value is written into the column
                // of the first entry of SelectedCells.
                var enumerate = DiscardBlockCells();
                foreach (int selected in enumerate)
                    Gruppe_Einzel[Gruppe_Einzel.SelectedCells[0].ColumnIndex, selected].Value = VDFChangeRangeNumber.getValue;
            }

            VDFChangeRangeNumber.Dispose();
            VDFChangeRangeNumber = null;
        }

    }
}
