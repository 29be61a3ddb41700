/*
 * Serves the per-PV grid Gruppe_Einzel and the virtual-mode name list Name_List of frmVDFGruppe.
 * Every edit goes into the working copies VDF_Backup, GroupNames_Backup and Reserved_Backup rather
 * than into GlobalFile.glbProject. UpdateData fills those copies from the project, and SaveVDF
 * (via btnOK) copies them back. Name_List gets its cells from NameList entries of the form [group,
 * pv, bit], where bit -1 marks a global-name row, and writes edits back through CellValuePushed
 * and CellEndEdit. Bulk type changes, row-header painting, Ctrl+F search and text drag-enter are
 * handled alongside.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmVDFGruppe : System.Windows.Forms.Form
    {
        /// <summary>
        /// Applies the clicked dropdown text to the selected cells of Gruppe_Einzel. When the
        /// current cell is in clmVarType, the chosen type decides how many consecutive PVs one
        /// variable spans, and the selection is rewritten in steps of that width. Other selections
        /// get the text written into the block-head rows returned by DiscardBlockCells.
        /// </summary>
        private void VDFChangeRange_DropDownClicked(object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e)
        {
            if (Gruppe_Einzel.SelectedCells is not null && Gruppe_Einzel.SelectedCells.Count > 0)
            {
                {
                    var withBlock = Gruppe_Einzel;
                    // Collapses the selection to unique rows, mapping any cell inside a multi-PV
                    // block to that block's head row.
                    var selectedCells = DiscardBlockCells();
                    if (withBlock.CurrentCell.ColumnIndex == withBlock.Columns["clmVarType"].Index)
                    {
                        // Width in PVs of the chosen type. The listed single-width types, "VDF
                        // Absolut", "STRING" and any unlisted text keep the value 1.
                        int multiplier = 1;
                        switch (e.ClickedItem.Text ?? "")
                        {
                            case "VDF Absolut":
                                {
                                    break;
                                }

                            case "BOOLEAN":
                            case "BYTE":
                            case "INTEGER":
                            case "ARRAY OF BIT":
                            case "ARRAY OF BYTE":
                            case "ARRAY OF INTEGER":
                            case "ARRAY OF WORD":
                            case "ARRAY OF DOUBLE":
                            case "ARRAY OF QUAD":
                                {
                                    break;
                                }

                            case "DINT":
                            case "REAL":
                            case "ARRAY OF DINT":
                            case "ARRAY OF REAL":
                                {
                                    // 32-bit types span two PVs.
                                    multiplier = 2;
                                    break;
                                }

                            case "QUAD":
                            case "DOUBLE":
                                {
                                    // 64-bit types span four PVs.
                                    multiplier = 4;
                                    break;
                                }

                            case "STRING":
                                {
                                    break;
                                }
                        }

                        // Multi-PV types take the bulk path, which steps over the selected rows by
                        // the type's width instead of using the block heads.
                        if (multiplier > 1)
                        {
                            {
                                var withBlock1 = Gruppe_Einzel;
                                List<int> selectedRowIndices = null;
                                int anzahlIndex = 0;
                                int varTypeIndex = 0;
                                try
                                {
                                    anzahlIndex = withBlock1.Columns["clmAnzahl"].Index;
                                    varTypeIndex = withBlock1.Columns["clmVarType"].Index;
                                    selectedRowIndices = new List<int>();
                                    // Bulk Change Feature
                                    var selectedCells1 = withBlock1.SelectedCells;
                                    // Collects one row index per selected cell. Selecting several
                                    // cells in one row adds that row more than once.
                                    if (selectedCells1.Count > 0)
                                    {
                                        int id;
                                        int loopTo = selectedCells1.Count - 1;
                                        for (id = 0; id <= loopTo; id++)
                                            selectedRowIndices.Add(selectedCells1[id].RowIndex);
                                    }

                                    if (selectedRowIndices is not null && selectedRowIndices.Count > 0)
                                    {
                                        // Sorting puts the rows in ascending order so that
                                        // stepping by multiplier lands on every start row. For
                                        // example, with rows 4, 5, 6 and 7 selected, DINT
                                        // (multiplier 2) sets rows 4 and 6, while DOUBLE
                                        // (multiplier 4) sets only row 4.
                                        selectedRowIndices.Sort();
                                        var loopTo1 = selectedRowIndices.Count - 1;
                                        for (int i = 0, loopTo2 = loopTo1; i <= loopTo2; i += multiplier)
                                        {
                                            // Each start row gets the type name, an Anzahl equal
                                            // to the width, and a setMultiPV call for the rows the
                                            // variable now covers.
                                            withBlock1[varTypeIndex, selectedRowIndices[i]].Value = e.ClickedItem.Text;
                                            withBlock1[anzahlIndex, selectedRowIndices[i]].Value = multiplier;
                                            setMultiPV(selectedRowIndices[i], multiplier);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                }
                                finally
                                {
                                    // Any exception in the bulk change is swallowed, so rows
                                    // written before the failure keep their new values. The
                                    // finally block only releases the index list.
                                    if (selectedRowIndices is not null)
                                    {
                                        selectedRowIndices.Clear();
                                        selectedRowIndices = null;
                                    }
                                }
                                // Finish Bulk Change Feature
                            }
                        }
                        else if (withBlock.CurrentCell.ColumnIndex == withBlock.Columns["clmVarType"].Index)
                        {
                            // Single-width types reset Anzahl to 1 on every block head, so a
                            // former multi-PV block becomes one PV before the new type is written.
                            int clmAnzahlIndex = withBlock.Columns["clmAnzahl"].Index;
                            foreach (int block in selectedCells)
                            {
                                withBlock[clmAnzahlIndex, block].Value = 1;
                                withBlock[withBlock.CurrentCell.ColumnIndex, block].Value = e.ClickedItem.Text;
                            }
                        }
                        else
                        {
                            foreach (int block in selectedCells)
                                withBlock[withBlock.SelectedCells[0].ColumnIndex, block].Value = e.ClickedItem.Text;
                        }
                    }
                    else if (withBlock.CurrentCell.ColumnIndex == withBlock.Columns["clmVarType"].Index)
                    {
                        int clmAnzahlIndex = withBlock.Columns["clmAnzahl"].Index;
                        foreach (int block in selectedCells)
                        {
                            withBlock[clmAnzahlIndex, block].Value = 1;
                            withBlock[withBlock.CurrentCell.ColumnIndex, block].Value = e.ClickedItem.Text;
                        }
                    }
                    else
                    {
                        // Writes the clicked text into the column of the first selected cell, once
                        // for each block-head row from DiscardBlockCells.
                        foreach (int block in selectedCells)
                            withBlock[withBlock.SelectedCells[0].ColumnIndex, block].Value = e.ClickedItem.Text;
                    }
                }
            }
        }

        /// <summary>
        /// Maps each selected cell of Gruppe_Einzel to the row its edit should apply to. The result
        /// holds no duplicates and keeps the order in which SelectedCells yields them.
        /// </summary>
        private List<int> DiscardBlockCells()
        {
            var returnList = new List<int>();
            int clmAnzahlIndex = Gruppe_Einzel.Columns["clmAnzahl"].Index;
            int cell;
            int loopTo = Gruppe_Einzel.SelectedCells.Count - 1;
            for (cell = 0; cell <= loopTo; cell++)
            {
                var selectedCell = Gruppe_Einzel.SelectedCells[cell];
                // Row 0 has no row above it to test, so it always stands for itself.
                if (selectedCell.RowIndex == 0)
                {
                    if (!returnList.Contains(0))
                        returnList.Add(0);
                }
                else if (Gruppe_Einzel[Gruppe_Einzel.Columns["clmVarType"].Index, selectedCell.RowIndex].Value.ToString() == "ARRAY OF INTEGER")
                {
                    // Rows typed "ARRAY OF INTEGER" stand for themselves even when the row above
                    // has an Anzahl above 1.
                    if (!returnList.Contains(selectedCell.RowIndex))
                        returnList.Add(selectedCell.RowIndex);
                }
                else if (Conversion.Val(Gruppe_Einzel[clmAnzahlIndex, selectedCell.RowIndex - 1].Value) > 1d)
                {
                    // An Anzahl above 1 on the row above means this row continues a block, so the
                    // walk back to the block's first row is used instead.
                    int block = GetHeadOfBlock(selectedCell.RowIndex);
                    if (!returnList.Contains(block))
                        returnList.Add(block);
                }
                else if (!returnList.Contains(selectedCell.RowIndex))
                    returnList.Add(selectedCell.RowIndex);
            }

            return returnList;
        }

        /// <summary>
        /// Walks upward from pv while the row above has an Anzahl above 1, and returns the first
        /// row whose predecessor does not. For example, with Anzahl 1 at row 3 and 2 at row 4, pv 5
        /// returns 4. A pv of 0 is returned unchanged.
        /// </summary>
        private int GetHeadOfBlock(int pv)
        {
            int clmAnzahlIndex = Gruppe_Einzel.Columns["clmAnzahl"].Index;
            while (pv > 0 && Conversion.Val(Gruppe_Einzel[clmAnzahlIndex, pv - 1].Value) > 1d)
                pv = pv - 1;
            return pv;
        }

        private void Name_List_CellEndEdit(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            // Only the name column (0) is editable. Group and PV are read back from columns 1 and
            // 2, which CellValueNeeded fills from NameList.
            if (e.ColumnIndex == 0)
            {
                {
                    var withBlock = Name_List;
                    int offsetIndex = Name_List.Columns["clmNameList_Offset"].Index;
                    int bitAnzahlIndex = Name_List.Columns["clmNameList_BitAnzahl"].Index;
                    int group = Conversions.ToInteger(withBlock[1, e.RowIndex].Value);
                    int pv = Conversions.ToInteger(withBlock[2, e.RowIndex].Value);
                    string value = Conversions.ToString(withBlock[e.ColumnIndex, e.RowIndex].Value);
                    // The BitAnzahl column tells the row kind. Global-name rows show 16 or more,
                    // while bit-name rows always show 1.
                    if (Conversions.ToInteger(withBlock[bitAnzahlIndex, e.RowIndex].Value) > 1)
                    {
                        // Global Name
                        if (value is null)
                            VDF_Backup[group, pv].GlobalName = string.Empty;
                        else
                            VDF_Backup[group, pv].GlobalName = value;
                        // If the edited group is the one shown in Gruppe_Einzel, its clmGlbName
                        // cell is updated directly. GlobalNamesChanged is cleared so the next
                        // switch to the name tab does not rebuild the list.
                        if (dgvGroups.CurrentCell is not null && dgvGroups.CurrentCell.RowIndex == group)
                        {
                            Gruppe_Einzel[Gruppe_Einzel.Columns["clmGlbName"].Index, pv].Value = VDF_Backup[group, pv].GlobalName;
                            GlobalNamesChanged = false;
                        }
                    }
                    else if (Conversions.ToInteger(withBlock[bitAnzahlIndex, e.RowIndex].Value) == 1)
                    {
                        // Bit Name
                        if (value is null)
                            VDF_Backup[group, pv].BitNamen[Conversions.ToInteger(withBlock[offsetIndex, e.RowIndex].Value)] = string.Empty;
                        else
                            VDF_Backup[group, pv].BitNamen[Conversions.ToInteger(withBlock[offsetIndex, e.RowIndex].Value)] = value;
                        // Remove formatting (i.e. spaces)
                        withBlock[e.ColumnIndex, e.RowIndex].Value = "      " + VDF_Backup[group, pv].BitNamen[Conversions.ToInteger(withBlock[offsetIndex, e.RowIndex].Value)].Trim();
                    }
                }
            }
        }

        /// <summary>
        /// Tab 0 gives focus to Gruppe_Einzel. Tab 1 rebuilds Name_List from VDF_Backup only when
        /// GlobalNamesChanged is set, so switching tabs without changes keeps the existing rows.
        /// </summary>
        private void TabControl1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            switch (TabControl1.SelectedIndex)
            {
                case 0:
                    {
                        Gruppe_Einzel.Focus();
                        break;
                    }

                case 1:
                    {
                        if (GlobalNamesChanged)
                        {
                            Name_List.Rows.Clear();
                            CreateNameListFromVDF();
                            GlobalNamesChanged = false;
                        }

                        Name_List.Focus();
                        break;
                    }
            }
        }

        private void Name_List_CellPainting(object sender, System.Windows.Forms.DataGridViewCellPaintingEventArgs e)
        {
            // Custom painting applies only to row-header cells (column -1) of real rows. Header
            // row and data cells keep default painting.
            if (e.ColumnIndex==-1 & e.RowIndex > -1)
            {
                e.PaintBackground(e.CellBounds, true);
                // m_Mode 0 draws the edit icon, and every other mode draws the select icon. Both
                // are 15 by 15 pixels at offset 5,2 inside the header.
                switch (m_Mode)
                {
                    case 0: // Edit
                        {
                            e.Graphics.DrawImage(ValvoTra.My.Resources.Resources.NameList_Edit, e.CellBounds.Left + 5, e.CellBounds.Top + 2, 15, 15);
                            break;
                        }

                    default: // Online
                        {
                            e.Graphics.DrawImage(ValvoTra.My.Resources.Resources.NameList_Select, e.CellBounds.Left + 5, e.CellBounds.Top + 2, 15, 15);

                            break;
                        }
                }

                // Setting Handled stops the grid from painting the default header glyph over the
                // icon.
                e.Handled = true;
            }
        }
        /// <summary>
        /// Virtual-mode supplier for Name_List. Each row is built from NameList[row] = [group, pv,
        /// bit]: column 0 shows the name, 1 the group, 2 the PV, 3 the bit offset and 4 the bit
        /// count. Rows past NameList or with fewer than three entries are left empty.
        /// </summary>
        private void NameList_CellValueNeeded(object sender, System.Windows.Forms.DataGridViewCellValueEventArgs e)
        {
            try
            {
                if (NameList is not null && NameList.Count > e.RowIndex)
                {
                    if (NameList[e.RowIndex] is not null && NameList[e.RowIndex].Length >= 3)
                    {
                        int group = NameList[e.RowIndex][0];
                        int pv = NameList[e.RowIndex][1];
                        int bit = NameList[e.RowIndex][2];

                        switch (e.ColumnIndex)
                        {
                            case 0: // Name or Bit Name
                                {
                                    // A bit of -1 marks a global-name row. Any other value indexes
                                    // BitNamen of the same VDF entry.
                                    if (bit == -1)
                                    {
                                        // Global Name
                                        if (VDF_Backup is not null)
                                        {
                                            e.Value = VDF_Backup[group, pv].GlobalName;
                                        }
                                        else
                                        {
                                            e.Value = string.Empty;
                                        }
                                    }
                                    else if (VDF_Backup is not null && VDF_Backup[group, pv].BitNamen is not null)
                                    {
                                        // Bit Name
                                        e.Value = "      " + VDF_Backup[group, pv].BitNamen[bit] + "";
                                    }
                                    else
                                    {
                                        e.Value = string.Empty;
                                    }

                                    break;
                                }

                            case 1: // Group
                                {
                                    e.Value = group.ToString();
                                    break;
                                }

                            case 2: // PV
                                {
                                    e.Value = pv.ToString();
                                    break;
                                }

                            case 3: // Bit
                                {
                                    // Offset
                                    if (bit < 0)
                                    {
                                        // Global Name
                                        e.Value = 0;
                                    }
                                    else
                                    {
                                        // Bit Name
                                        e.Value = bit;
                                    }

                                    break;
                                }

                            case 4: // BitAnzahl
                                {
                                    // Bit count for a global-name row comes from VariablenTyp.
                                    // Types 0 and 6 give (Anzahl + 1) * 16, so Anzahl 2 gives 48.
                                    // Types 1, 2, 3 and 7 give 16, and types 4 and 5 give 32.
                                    // Other types leave the cell empty, and a missing VDF_Backup
                                    // gives 16.
                                    if (bit == -1)
                                    {
                                        if (VDF_Backup is not null)
                                        {
                                            switch (VDF_Backup[group, pv].VariablenTyp)
                                            {
                                                case 0:  // array of bit
                                                case 6: // array of byte
                                                    {
                                                        e.Value = (VDF_Backup[group, pv].Anzahl + 1) * 16;
                                                        break;
                                                    }

                                                case 1:  // Bool
                                                case 2: // Byte
                                                case 3: // Integer
                                                case 7: // word
                                                    {
                                                        e.Value = 16;
                                                        break;
                                                    }

                                                case 4: // dint/real
                                                case 5: // double
                                                    {
                                                        e.Value = 32;
                                                        break;
                                                    }
                                            }
                                        }
                                        else
                                        {
                                            e.Value = 16;
                                        }
                                    }
                                    else
                                    {
                                        // Bit-name rows always report 1, which the edit handlers
                                        // use to recognise them.
                                        e.Value = 1;
                                    }

                                    break;
                                }
                        }

                        // Rows of coupled entries (Kopplung > 0) get alternating online styles per
                        // variable. Any failure here is ignored, so styling never blocks the
                        // value.
                        try
                        {
                            // Prepare Namelist for Online Display
                            if (VDF_Backup[group, pv].Kopplung > 0)
                            {
                                if (e.RowIndex == 0)
                                {
                                    Name_List.Rows[e.RowIndex].DefaultCellStyle = Cell_Online1;
                                }
                                else
                                {
                                    // Vorgängige Zeile gehört zur gleichen PV
                                    int pv_old = NameList[e.RowIndex - 1][0];
                                    int group_old = NameList[e.RowIndex - 1][1];
                                    // The previous row belongs to the same variable if it is the
                                    // same group and PV, or the same group whose PV plus Anzahl
                                    // (cast to short) reaches this PV. Such rows inherit its
                                    // style, and a new variable flips between Cell_Online1 and
                                    // Cell_Online2.
                                    if (pv_old == group & group_old == pv || pv_old == group && (short)(VDF_Backup[pv_old, group_old].PV + VDF_Backup[pv_old, group_old].Anzahl) >= pv)
                                    {
                                        Name_List.Rows[e.RowIndex].DefaultCellStyle = Name_List.Rows[e.RowIndex - 1].DefaultCellStyle;
                                    }
                                    else if (Name_List.Rows[e.RowIndex - 1].DefaultCellStyle == Cell_Online1)
                                    {
                                        Name_List.Rows[e.RowIndex].DefaultCellStyle = Cell_Online2;
                                    }
                                    else
                                    {
                                        Name_List.Rows[e.RowIndex].DefaultCellStyle = Cell_Online1;
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors outside the styling block are logged only. The cell stays without a
                // value.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Virtual-mode write-back for Name_List. It marks the form changed for any column, but
        /// stores only column-0 edits, into VDF_Backup.
        /// </summary>
        private void NameList_CellValuePushed(object sender, System.Windows.Forms.DataGridViewCellValueEventArgs e)
        {
            _changeFlag = true;
            if (e.ColumnIndex == 0)
            {
                // Name or Bit Name
                var value = e.Value?.ToString().Trim();
                int offsetIndex = Name_List.Columns["clmNameList_Offset"].Index;
                int bitAnzahlIndex = Name_List.Columns["clmNameList_BitAnzahl"].Index;
                int group = Conversions.ToInteger(Name_List[1, e.RowIndex].Value);
                int pv = Conversions.ToInteger(Name_List[2, e.RowIndex].Value);
                // As in CellEndEdit, a bit count above 1 means a global name and exactly 1 means a
                // bit name at the row's offset.
                if (Conversions.ToInteger(Name_List[bitAnzahlIndex, e.RowIndex].Value) > 1)
                {
                    if (value is null)
                        VDF_Backup[group, pv].GlobalName = string.Empty;
                    else
                        VDF_Backup[group, pv].GlobalName = value;
                    if (dgvGroups.CurrentCell is not null && dgvGroups.CurrentCell.RowIndex == group)
                    {
                        Gruppe_Einzel[Gruppe_Einzel.Columns["clmGlbName"].Index, pv].Value = VDF_Backup[group, pv].GlobalName;
                        GlobalNamesChanged = false;
                    }
                }
                else if (Conversions.ToInteger(Name_List[bitAnzahlIndex, e.RowIndex].Value) == 1)
                {
                    // Bit Name
                    if (value is null)
                        VDF_Backup[group, pv].BitNamen[Conversions.ToInteger(Name_List[offsetIndex, e.RowIndex].Value)] = string.Empty;
                    else
                        VDF_Backup[group, pv].BitNamen[Conversions.ToInteger(Name_List[offsetIndex, e.RowIndex].Value)] = value;
                }
            }
        }

        /// <summary>
        /// Ctrl+F opens the search window for the name column. Enter jumps to the selected PV, but
        /// only in modes 1 and 2.
        /// </summary>
        private void Name_List_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
            {
                // Search in the name list
                if (e.KeyCode == Keys.F)
                {
                    // Only one search window is kept. A new one is made only when none exists or
                    // the last was closed and disposed.
                    if (m_searchWindow is null || m_searchWindow.IsDisposed)
                    {
                        var nameListGrid = Name_List;
                        // The grid goes through a local because a ref argument needs a variable,
                        // and the returned reference is written back to Name_List.
                        m_searchWindow = new frmSearch(ref nameListGrid, true);
                        Name_List = nameListGrid;
                        m_searchWindow.SearchColumn = 0;
                        m_searchWindow.Show();
                    }
                }
            }
            else if (e.KeyCode == Keys.Return)
            {
                if (m_Mode == 1 || m_Mode == 2) // allow only online
                {
                    if (Name_List.CurrentCell is not null)
                        SelectPVFromNameList(Name_List.CurrentCell.RowIndex);
                }
            }
        }

        /// <summary>
        /// Closes without calling SaveVDF, so edits held in the working copies are not written to
        /// the project here.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Saves before closing so the working copies reach the project.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            SaveVDF();
            Close();
        }

        /// <summary>
        /// Copies the working state back to GlobalFile.glbProject, mirroring UpdateData: the VDF
        /// table, then all 256 group names and reserved bytes. The change flag is set first. An
        /// exception is logged and shown, and anything copied before it stays copied.
        /// </summary>
        public void SaveVDF()
        {
            try
            {
                GlobalFile.SetChangeFlag(true);
                CopyVDF(ref VDF_Backup, ref GlobalFile.glbProject.VDF);
                for (int i = 0, loopTo = 255; i <= loopTo; i++)
                {
                    {
                        GlobalFile.glbProject.GruppenNamen[i] = GroupNames_Backup[i];
                        GlobalFile.glbProject.GroupReserved[i] = Reserved_Backup[i];
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        private void Gruppe_Einzel_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Only text data is accepted, as a copy. Any other format is refused with
            // DragDropEffects.None.
            if (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
            {
                string s = "";
                s = Conversions.ToString(e.Data.GetData(System.Windows.Forms.DataFormats.Text));
                e.Effect = System.Windows.Forms.DragDropEffects.Copy;
            }
            else
            {
                e.Effect = System.Windows.Forms.DragDropEffects.None;
            }
        }

        private void Gruppe_Einzel_DragLeave(object sender, System.EventArgs e)
        {
            string s = e.ToString();
        }
    }
}
