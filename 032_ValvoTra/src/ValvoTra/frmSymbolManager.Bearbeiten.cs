/*
 * Handles the symbol manager's context-menu commands, project switching and group navigation for
 * two symbol grids, one backed by _callaroSymbolPath and one by _projectSymbolPath. Each symbol is
 * a file under a two-digit group folder, named by a two-digit cell number (row * 10 + column) plus
 * a .wmf, .bmp, .png or .gif extension. conMenu_Opening sets the menu texts that conMenuItem_Click
 * later compares against to pick an action. Copy and cut record the source grid in _copySourceDGV
 * and _cutFlag for pasteSymbols, and every step that changes files recomputes the group status and
 * repaints the group grid.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;


namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {
        /// <summary>
        /// Dispatches a context-menu click by comparing the clicked item's text,
        /// case-insensitively, with localized strings; those texts are set in conMenu_Opening, so
        /// both methods must use the same language keys.
        /// </summary>
        private void conMenuItem_Click(object sender, EventArgs e)
        {
            bool pngOnly = false;
            ToolStripMenuItem menuItem = null;
            ContextMenuStrip conMenu = null;
            DragDropDataGridView dgv = null;
            DataTable dt = null;
            string path = null;
            try
            {
                // Each cast is guarded: the sender must be a menu item owned by a ContextMenuStrip
                // that was opened over a DragDropDataGridView with a current cell, otherwise the
                // click does nothing.
                if (sender != null && sender is ToolStripMenuItem)
                {
                    menuItem = (ToolStripMenuItem)sender;
                    if (menuItem.Owner != null && menuItem.Owner is ContextMenuStrip)
                    {
                        conMenu = (ContextMenuStrip)menuItem.Owner;
                        if (conMenu.SourceControl != null && conMenu.SourceControl is DragDropDataGridView)
                        {
                            dgv = (DragDropDataGridView)conMenu.SourceControl;
                            if (dgv.CurrentCell != null)
                            {
                                // Edit and New share one branch because the edit methods handle
                                // both an existing symbol file and a missing one; only the
                                // default-app pair is routed to editSymbolDefaultApp.
                                if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*Edit"), true) == 0 || string.Compare(menuItem.Text, GlobalFile.Language.GetString("*New"), true) == 0 || string.Compare(menuItem.Text, GlobalFile.Language.GetString("*EditSymbolDefaultApp"), true) == 0 || string.Compare(menuItem.Text, GlobalFile.Language.GetString("*NewSymbolDefaultApp"), true) == 0)
                                {
                                    int colIndex = dgv.CurrentCell.ColumnIndex;
                                    int rowIndex = dgv.CurrentCell.RowIndex;
                                    // Stays -1 when the matching group grid has no current cell,
                                    // which makes the range check below skip the edit.
                                    int grpIndex = -1;
                                    // The cell number used as the file name, e.g. row 2, column 3
                                    // gives 2 * 10 + 3 = 23.
                                    int colRowIndex = rowIndex * 10 + colIndex;
                                    if (string.Compare(dgv.Name, dgvCALLAROSymbols.Name, true) == 0)
                                    {
                                        if (dgvCALLAROGroups.CurrentCell != null)
                                        {
                                            grpIndex = dgvCALLAROGroups.CurrentCell.RowIndex;
                                        }
                                        dt = _dtCALLAROSymbols;
                                        // Builds the path without an extension, e.g. group 5 and
                                        // cell 23 give the symbol folder followed by 05\23; the
                                        // edit methods append the extensions themselves.
                                        path = Path.Combine(_callaroSymbolPath, Strings.Format(grpIndex, "00") + Path.DirectorySeparatorChar + Strings.Format(colRowIndex, "00"));
                                        pngOnly = false;
                                    }
                                    else if (string.Compare(dgv.Name, dgvProjectSymbols.Name, true) == 0)
                                    {
                                        if (dgvProjectGroups.CurrentCell != null)
                                        {
                                            grpIndex = dgvProjectGroups.CurrentCell.RowIndex;
                                        }
                                        dt = _dtProjectSymbols;
                                        path = Path.Combine(_projectSymbolPath, Strings.Format(grpIndex, "00") + Path.DirectorySeparatorChar + Strings.Format(colRowIndex, "00"));
                                        // pngOnly differs between the two grids and is passed
                                        // through unchanged to the chosen edit method.
                                        pngOnly = true;
                                    }
                                    // Both numbers must fit the two-digit folder and file names; a
                                    // grid matching neither symbol grid leaves path null and
                                    // grpIndex at -1, so nothing runs.
                                    if (grpIndex >= 0 && grpIndex <= 99 && colRowIndex >= 0 && colRowIndex <= 99)
                                    {
                                        if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*EditSymbolDefaultApp"), true) == 0 || string.Compare(menuItem.Text, GlobalFile.Language.GetString("*NewSymbolDefaultApp"), true) == 0)
                                        {
                                            editSymbolDefaultApp(path, colIndex, rowIndex, dt, pngOnly);
                                        }
                                        else
                                        {
                                            editSymbol(path, colIndex, rowIndex, dt, pngOnly);
                                        }
                                        // The edit may have created a file, so the group status of
                                        // that symbol set is recomputed and its group grid
                                        // repainted to show it.
                                        if (string.Compare(dgv.Name, dgvCALLAROSymbols.Name, true) == 0)
                                        {
                                            _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                                            dgvCALLAROGroups.Invalidate();
                                        }
                                        else if (string.Compare(dgv.Name, dgvProjectSymbols.Name, true) == 0)
                                        {
                                            _projectGroupStatus = getGroupStatus(_projectSymbolPath);
                                            dgvProjectGroups.Invalidate();
                                        }
                                        // Called with the same group and cell numbers that formed
                                        // the path, once the edit has finished.
                                        DeleteSymbolFromCache(grpIndex, colRowIndex);
                                        GlobalFile.SetChangeFlag(true);

                                    }
                                }
                                else if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*Copy"), true) == 0)
                                {
                                    copySymbols(dgv);
                                }
                                else if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*Cut"), true) == 0)
                                {
                                    cutSymbols(dgv);
                                }
                                else if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*Paste"), true) == 0)
                                {
                                    pasteSymbols(dgv);
                                }
                                else if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*Delete"), true) == 0)
                                {
                                    deleteSymbols(dgv);
                                }
                                else if (string.Compare(menuItem.Text, GlobalFile.Language.GetString("*SelectBackColor"), true) == 0)
                                {
                                    colorGroup(dgv);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is recorded in the Visual Basic error state and cleared at once;
                // unlike the other handlers here, nothing is written to the error log.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Only drops local references; no object is disposed.
                menuItem = null;
                conMenu = null;
                dgv = null;
                dt = null;
                path = null;
            }
        }
        /// <summary>
        /// Runs before the menu shows: picks the Edit or New wording from whether the current cell
        /// holds an Image, and enables the actions from the selection and the pending copy or cut.
        /// </summary>
        private void conMenu_Opening(object sender, CancelEventArgs e)
        {
            ContextMenuStrip conMenu = null;
            DragDropDataGridView dgv = null;
            try
            {
                if (sender != null && sender is ContextMenuStrip)
                {
                    conMenu = (ContextMenuStrip)sender;
                    if (conMenu.SourceControl != null && conMenu.SourceControl is DragDropDataGridView)
                    {
                        dgv = (DragDropDataGridView)conMenu.SourceControl;
                        // A cell without an Image has no symbol loaded, so the items read New
                        // instead of Edit; conMenuItem_Click accepts either wording.
                        if (dgv.CurrentCell != null && dgv.CurrentCell.Value != null && dgv.CurrentCell.Value is Image)
                        {
                            conEdit.Text = GlobalFile.Language.GetString("*Edit");
                            conEditDefaultApp.Text = GlobalFile.Language.GetString("*EditSymbolDefaultApp");
                        }
                        else
                        {
                            conEdit.Text = GlobalFile.Language.GetString("*New");
                            conEditDefaultApp.Text = GlobalFile.Language.GetString("*NewSymbolDefaultApp");
                        }
                        // Every selection-based item is enabled only while at least one cell is
                        // selected.
                        InOrignalgrößeAnzeigenToolStripMenuItem.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        conEdit.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        conEditDefaultApp.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        conCopy.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        conCut.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        conDelete.Enabled = dgv.SelectedCells != null && dgv.SelectedCells.Count > 0;
                        // Paste depends on the grid recorded by the last copy or cut, which may be
                        // the other grid, and stays disabled until that grid's dragDropCells list
                        // has entries.
                        conPaste.Enabled = _copySourceDGV != null && _copySourceDGV.dragDropCells != null && _copySourceDGV.dragDropCells.Count > 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged, and the menu still opens with whatever texts and enabled
                // states were already set.
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Switches the CALLARO symbol set to the selected entry, reloads its group colors, group
        /// names, the symbols of group 0 and the group status, then selects the first group.
        /// </summary>
        private void cmbProjects_SelectedIndexChanged(object sender, EventArgs e)
        {
            CALLAROProject project = null;
            string symbolPath = null;

            try
            {
                if (cmbProjects.SelectedItem != null)
                {
                    // For a project entry the symbol folder is a fixed subfolder of the project
                    // path; if it does not exist, _callaroSymbolPath keeps its previous value and
                    // that folder is reloaded instead.
                    if (cmbProjects.SelectedItem is CALLAROProject)
                    {
                        project = (CALLAROProject)cmbProjects.SelectedItem;
                        symbolPath = Path.Combine(project.Path, "DotNet\\VisSymbo");
                        if (Directory.Exists(symbolPath))
                        {
                            _callaroSymbolPath = symbolPath;
                        }
                    }
                    else if (cmbProjects.SelectedItem is string)
                    {
                        symbolPath = Conversions.ToString(cmbProjects.SelectedItem);
                        // A string entry equal to the localized label of the built-in set switches
                        // back to the VisSymbo folder under GlobalFile.AppPath; any other string
                        // keeps the current path.
                        if (string.Compare(symbolPath, GlobalFile.Language.GetString("*frmSymbolManager_grpCALLAROSymbols"), true) == 0)
                        {
                            _callaroSymbolPath = Path.Combine(GlobalFile.AppPath, "VisSymbo");
                        }
                    }

                    // Everything is reloaded for the chosen folder; the symbols loaded here are
                    // those of group 0, which matches the first group selected below.
                    _callaroGroupColors = LoadGroupColors(_callaroSymbolPath);
                    loadGroupNames(_callaroSymbolPath, _dtCALLAROGroups, false);
                    loadSymbols(0, _callaroSymbolPath, _dtCALLAROSymbols, false);
                    _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                    // Indexing row 0 throws when the group grid has no rows; the exception is
                    // caught below and logged.
                    dgvCALLAROGroups.CurrentCell = dgvCALLAROGroups[0, 0];
                    dgvCALLAROGroups.Invalidate();

                    // Group 0's stored color becomes the symbol grid's background, matching the
                    // group just selected; without stored colors the background is left unchanged.
                    if (_callaroGroupColors != null && _callaroGroupColors.Length > 0)
                    {
                        dgvCALLAROSymbols.DefaultCellStyle.BackColor = _callaroGroupColors[0];
                    }
                }

            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                project = null;
                symbolPath = null;
            }
        }
        /// <summary>
        /// Shared handler for the four up and down buttons; the sender decides which group grid
        /// moves and in which direction.
        /// </summary>
        private void btnCALLAROUp_Click(object sender, EventArgs e)
        {
            try
            {
                if ((sender == btnCALLAROUp))
                {
                    // Moves at most one row and stops at the first and last rows, so the current
                    // cell never leaves the grid; the first column is always the one selected.
                    if (dgvCALLAROGroups.CurrentCell != null && dgvCALLAROGroups.CurrentCell.RowIndex > 0)
                    {
                        dgvCALLAROGroups.CurrentCell = dgvCALLAROGroups[0, dgvCALLAROGroups.CurrentCell.RowIndex - 1];
                    }
                }
                else if ((sender == btnCALLARODown))
                {
                    if (dgvCALLAROGroups.CurrentCell != null && dgvCALLAROGroups.CurrentCell.RowIndex < dgvCALLAROGroups.RowCount - 1)
                    {
                        dgvCALLAROGroups.CurrentCell = dgvCALLAROGroups[0, dgvCALLAROGroups.CurrentCell.RowIndex + 1];
                    }
                }
                else if ((sender == btnProjectUp))
                {
                    if (dgvProjectGroups.CurrentCell != null && dgvProjectGroups.CurrentCell.RowIndex > 0)
                    {
                        dgvProjectGroups.CurrentCell = dgvProjectGroups[0, dgvProjectGroups.CurrentCell.RowIndex - 1];
                    }
                }
                else if ((sender == btnProjectDown))
                {
                    if (dgvProjectGroups.CurrentCell != null && dgvProjectGroups.CurrentCell.RowIndex < dgvProjectGroups.RowCount - 1)
                    {
                        dgvProjectGroups.CurrentCell = dgvProjectGroups[0, dgvProjectGroups.CurrentCell.RowIndex + 1];
                    }
                }

            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Starts a copy: clears the cut flag, remembers the source grid and has it capture its
        /// cells for a later paste.
        /// </summary>
        private void copySymbols(DragDropDataGridView dgv)
        {
            try
            {
                if (dgv != null)
                {
                    _cutFlag = false;
                    _copySourceDGV = dgv;
                    // Called on the source grid at copy time; pasteSymbols and conMenu_Opening
                    // later read that grid's dragDropCells and DragDropGroup.
                    dgv.GetCellsToDragOrCopy();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Same as copySymbols but sets _cutFlag, so the next paste also deletes the source files.
        /// </summary>
        private void cutSymbols(DragDropDataGridView dgv)
        {
            try
            {
                if (dgv != null)
                {
                    _cutFlag = true;
                    _copySourceDGV = dgv;
                    dgv.GetCellsToDragOrCopy();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Pastes the recorded cells at the current cell of the target grid; for a cut it then
        /// deletes the source files and clears the cut state.
        /// </summary>
        private void pasteSymbols(DragDropDataGridView dgv)
        {
            List<Point> cells = null;
            DataTable dt = null;
            string baseSymbolPath = null;
            string path = null;
            try
            {
                if (dgv != null && _copySourceDGV != null && dgv.CurrentCell != null)
                {
                    int colIndex = dgv.CurrentCell.ColumnIndex;
                    int rowIndex = dgv.CurrentCell.RowIndex;
                    // The four-argument overload does the copying from the recorded source grid,
                    // anchored at the target's current column and row.
                    copySymbols(_copySourceDGV, dgv, colIndex, rowIndex);

                    // The target set now has new files, so its group status is recomputed before
                    // any cut cleanup.
                    if ((dgv == dgvCALLAROSymbols))
                    {
                        _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                        dgvCALLAROGroups.Invalidate();
                    }
                    else if ((dgv == dgvProjectSymbols))
                    {
                        _projectGroupStatus = getGroupStatus(_projectSymbolPath);
                        dgvProjectGroups.Invalidate();
                    }

                    // Cleanup takes the folder from the source grid's DragDropGroup and compares
                    // it with its CurrentGroup to decide whether the table still shows the cut
                    // cells.
                    if (_cutFlag)
                    {
                        cells = _copySourceDGV.dragDropCells;
                        int dragGroup = _copySourceDGV.DragDropGroup;
                        int currentGroup = _copySourceDGV.CurrentGroup;
                        if ((_copySourceDGV == dgvCALLAROSymbols))
                        {
                            dt = _dtCALLAROSymbols;
                            // Outside 0 to 99 no two-digit folder name can be formed and
                            // baseSymbolPath stays null.
                            if (dragGroup >= 0 && dragGroup <= 99)
                            {
                                baseSymbolPath = Path.Combine(_callaroSymbolPath, Strings.Format(dragGroup, "00"));
                            }
                        }
                        else if ((_copySourceDGV == dgvProjectSymbols))
                        {
                            dt = _dtProjectSymbols;
                            if (dragGroup >= 0 && dragGroup <= 99)
                            {
                                baseSymbolPath = Path.Combine(_projectSymbolPath, Strings.Format(dragGroup, "00"));
                            }
                        }
                        foreach (Point pt in cells)
                        {
                            // Point X is the column and Y the row, so the point (3, 2) maps to
                            // file 23.
                            int colRowIndex = pt.Y * 10 + pt.X;
                            path = Path.Combine(baseSymbolPath, Strings.Format(colRowIndex, "00"));
                            if (deleteSymbol(path))
                            {
                                // The table holds only the images of the group now shown, so the
                                // image is disposed and cleared only when the cut came from that
                                // same group.
                                if ((dragGroup == currentGroup))
                                {
                                    // Bounds and type are checked first, since the point may lie
                                    // outside the table or the cell may hold no image.
                                    if (dt != null && dt.Rows.Count > pt.Y && dt.Columns.Count > pt.X && dt.Rows[pt.Y][pt.X] != null && dt.Rows[pt.Y][pt.X] is Image)
                                    {
                                        ((Image)dt.Rows[pt.Y][pt.X]).Dispose();
                                        dt.Rows[pt.Y][pt.X] = null;
                                    }
                                }
                            }
                            path = null;
                        }
                        // When cut and paste happen in the same grid the status was already
                        // refreshed above; a different source grid needs its own refresh.
                        if ((_copySourceDGV != dgv))
                        {
                            if ((_copySourceDGV == dgvCALLAROSymbols))
                            {
                                _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                                dgvCALLAROGroups.Invalidate();
                            }
                            else if ((_copySourceDGV == dgvProjectSymbols))
                            {
                                _projectGroupStatus = getGroupStatus(_projectSymbolPath);
                                dgvProjectGroups.Invalidate();
                            }
                        }
                        // Clearing the recorded source ends the cut, so a second paste cannot
                        // delete the source again and Paste becomes disabled; after a plain copy
                        // the source stays recorded and can be pasted again.
                        _cutFlag = false;
                        _copySourceDGV = null;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                cells = null;
                dt = null;
                baseSymbolPath = null;
                path = null;
            }
        }
        /// <summary>
        /// Deletes the files of every selected cell in the grid's current group, after an optional
        /// confirmation, and clears the matching images from the table.
        /// </summary>
        private void deleteSymbols(DragDropDataGridView dgv)
        {
            int dragGroup = default;
            int currentGroup = default;
            List<Point> cells = null;
            DataTable dt = null;
            string baseSymbolPath = null;
            string path = null;
            frmDeleteDialog frm = null;
            try
            {
                if (dgv != null)
                {
                    dragGroup = -1;
                    // Read the selection directly so that a pending copy or cut capture of this
                    // grid is kept.
                    cells = new List<Point>();
                    foreach (DataGridViewCell cell in dgv.SelectedCells)
                    {
                        cells.Add(new Point(cell.ColumnIndex, cell.RowIndex));
                    }
                    // Both values come from CurrentGroup, so the group check inside the loop
                    // always holds here and every deleted cell's image is cleared.
                    if ((dgv == dgvCALLAROSymbols))
                    {
                        dragGroup = dgvCALLAROSymbols.CurrentGroup;
                        currentGroup = dgvCALLAROSymbols.CurrentGroup;
                        dt = _dtCALLAROSymbols;
                        if (dragGroup >= 0 && dragGroup <= 99)
                        {
                            baseSymbolPath = Path.Combine(_callaroSymbolPath, Strings.Format(dragGroup, "00"));
                        }
                    }
                    else if ((dgv == dgvProjectSymbols))
                    {
                        dragGroup = dgvProjectSymbols.CurrentGroup;
                        currentGroup = dgvProjectSymbols.CurrentGroup;
                        dt = _dtProjectSymbols;
                        if (dragGroup >= 0 && dragGroup <= 99)
                        {
                            baseSymbolPath = Path.Combine(_projectSymbolPath, Strings.Format(dragGroup, "00"));
                        }
                    }
                    // Nothing is deleted unless cells are selected and the group folder exists on
                    // disk.
                    if (cells != null && cells.Count > 0 && baseSymbolPath != null && Directory.Exists(baseSymbolPath))
                    {
                        DialogResult res = DialogResult.None;
                        // When confirmation is turned off in the settings, the answer is taken as
                        // Yes.
                        if (GlobalFile.ConfirmDeleteSymbols)
                        {
                            frm = new frmDeleteDialog(GlobalFile.Language.GetString("*confirmDeleteSymbol"), DeleteMode.Symbols, "");
                            res = frm.ShowDialog();
                        }
                        else
                        {
                            res = DialogResult.Yes;
                        }
                        if ((res == DialogResult.Yes))
                        {
                            foreach (Point pt in cells)
                            {
                                // Same mapping as in paste: the point (3, 2) gives file 23 in the
                                // group folder.
                                int colRowIndex = pt.Y * 10 + pt.X;
                                path = Path.Combine(baseSymbolPath, Strings.Format(colRowIndex, "00"));
                                // The table cell is cleared only when deleteSymbol returns true
                                // for that path.
                                if (deleteSymbol(path))
                                {
                                    if ((dragGroup == currentGroup))
                                    {
                                        if (dt != null && dt.Rows.Count > pt.Y && dt.Columns.Count > pt.X && dt.Rows[pt.Y][pt.X] != null && dt.Rows[pt.Y][pt.X] is Image)
                                        {
                                            ((Image)dt.Rows[pt.Y][pt.X]).Dispose();
                                            dt.Rows[pt.Y][pt.X] = null;
                                        }
                                    }
                                }
                                path = null;
                            }
                            // The group status is refreshed once after the loop, so the group grid
                            // reflects the files removed.
                            if ((dgv == dgvCALLAROSymbols))
                            {
                                _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                                dgvCALLAROGroups.Invalidate();
                            }
                            else if ((dgv == dgvProjectSymbols))
                            {
                                _projectGroupStatus = getGroupStatus(_projectSymbolPath);
                                dgvProjectGroups.Invalidate();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                cells = null;
                dt = null;
                baseSymbolPath = null;
                path = null;
                if (frm != null)
                {
                    frm.Dispose();
                    frm = null;
                }
            }
        }
        /// <summary>
        /// Lets the user pick a background color for the grid's current group, applies it at once
        /// and stores it with the group colors of that symbol set.
        /// </summary>
        private void colorGroup(DragDropDataGridView dgv)
        {
            CustomColorDialog frmColor = null;
            string path = null;
            Color[] colors = null;
            try
            {
                if (dgv != null)
                {
                    // The dialog opens on the grid's present background color.
                    frmColor = new CustomColorDialog(dgv.DefaultCellStyle.BackColor, false);
                    if (frmColor.ShowDialog() == DialogResult.OK)
                    {
                        Color color = frmColor.SelectedColor;
                        // The group index selects the entry in the color array, e.g. group 3
                        // updates colors[3].
                        int index = dgv.CurrentGroup;
                        if ((dgv == dgvCALLAROSymbols))
                        {
                            colors = _callaroGroupColors;
                            path = _callaroSymbolPath;
                        }
                        else if ((dgv == dgvProjectSymbols))
                        {
                            colors = _projectGroupColors;
                            path = _projectSymbolPath;
                        }
                        // The grid is recolored even when the array is too short to hold an entry
                        // for this group.
                        dgv.DefaultCellStyle.BackColor = frmColor.SelectedColor;
                        // colors refers to the field's own array, so the change also updates
                        // _callaroGroupColors or _projectGroupColors before SaveGroupColors writes
                        // them.
                        if (colors != null && colors.Length > index)
                        {
                            colors[index] = frmColor.SelectedColor;
                            SaveGroupColors(path, colors);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                colors = null;
                path = null;
                if (frmColor != null)
                {
                    frmColor.Dispose();
                    frmColor = null;
                }
            }
        }
        /// <summary>
        /// Opens the built-in symbol editor for the symbol at path, or first creates a blank PNG
        /// there when no symbol file exists, then reloads the image into the table cell.
        /// </summary>
        private void editSymbol(string path, int colIndex, int rowIndex, DataTable dt, bool pngOnly)
        {
            frmSymbolEditor symbolEditor = null;
            frmSymbolSize frm = null;
            Bitmap newBmp = null;
            Graphics g = null;
            string wmfPath = null;
            string bmpPath = null;
            string pngPath = null;
            string ifdPath = null;
            string groupName = null;
            string currentPath = null;
            DirectoryInfo info = null;
            try
            {
                // A null or empty path does nothing.
                if (path != null && !Operators.CompareString(path, string.Empty, false).Equals(0))
                {
                    wmfPath = path + ".wmf";
                    bmpPath = path + ".bmp";
                    pngPath = path + ".png";
                    ifdPath = path + ".gif";
                    // The group number is read back from the parent folder's name, e.g. a path
                    // ending in 05\23 gives group 5; a name that is not a number from 0 to 99 ends
                    // the method.
                    currentPath = Path.GetDirectoryName(path);
                    info = new DirectoryInfo(currentPath);
                    int groupIndex = default;
                    if (int.TryParse(info.Name, out groupIndex) && groupIndex >= 0 && groupIndex <= 99)
                    {
                        // Same cell number as in the path, e.g. row 2, column 3 gives 23; it is
                        // passed to the editor together with the group.
                        int colRowIndex = rowIndex * 10 + colIndex;
                        // The table tells which symbol set is edited, and the text of that set's
                        // current group cell is passed to the editor as the group name.
                        if ((dt == _dtCALLAROSymbols))
                        {
                            if (dgvCALLAROGroups.CurrentCell != null && dgvCALLAROGroups.CurrentCell.Value != null)
                            {
                                groupName = dgvCALLAROGroups.CurrentCell.Value.ToString();
                            }
                        }
                        else if ((dt == _dtProjectSymbols))
                        {
                            if (dgvProjectGroups.CurrentCell != null && dgvProjectGroups.CurrentCell.Value != null)
                            {
                                groupName = dgvProjectGroups.CurrentCell.Value.ToString();
                            }
                        }
                        // Extensions are tried in a fixed order and only the first existing file
                        // counts: .wmf and .gif are refused with a message, .bmp and .png are
                        // opened in the editor.
                        if (File.Exists(wmfPath))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*wmfediterror"), MsgBoxStyle.OkOnly, null);
                        }
                        else if (File.Exists(bmpPath))
                        {
                            symbolEditor = new frmSymbolEditor(bmpPath, groupIndex, colRowIndex, groupName);
                            // For an existing file the cell is reloaded only when the editor
                            // returns OK.
                            if (symbolEditor.ShowDialog() == DialogResult.OK)
                            {
                                loadSymbol(bmpPath, rowIndex, colIndex, dt);
                            }
                        }
                        else if (File.Exists(pngPath))
                        {
                            symbolEditor = new frmSymbolEditor(pngPath, groupIndex, colRowIndex, groupName);
                            if (symbolEditor.ShowDialog() == DialogResult.OK)
                            {
                                loadSymbol(pngPath, rowIndex, colIndex, dt);
                            }
                        }
                        else if (File.Exists(ifdPath))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*gifediterror"), MsgBoxStyle.OkOnly, null);
                        }
                        else
                        {
                            // No symbol file exists, so the size dialog sets the dimensions of the
                            // new image.
                            frm = new frmSymbolSize(false);
                            DialogResult res = frm.ShowDialog();
                            if (res == DialogResult.OK)
                            {
                                // The group folder may not exist yet; a failure to create it is
                                // logged, and the existence check below then skips creating the
                                // symbol.
                                if (!Directory.Exists(Path.GetDirectoryName(pngPath)))
                                {
                                    try
                                    {
                                        Directory.CreateDirectory(Path.GetDirectoryName(pngPath));
                                    }
                                    catch (Exception ex)
                                    {
                                        ProjectData.SetProjectError(ex);
                                        Exception exc = ex;
                                        GlobalFile.WriteToErrorLog(exc.ToString());
                                        ProjectData.ClearProjectError();
                                    }
                                }
                                if (Directory.Exists(Path.GetDirectoryName(pngPath)))
                                {
                                    // A fully transparent 32-bit ARGB bitmap of the chosen size is
                                    // saved as PNG so the editor has a file to open.
                                    newBmp = new Bitmap(frm.symbolWidth, frm.symbolHeight, PixelFormat.Format32bppArgb);
                                    g = Graphics.FromImage(newBmp);
                                    g.Clear(Color.Transparent);
                                    newBmp.Save(pngPath, ImageFormat.Png);
                                    symbolEditor = new frmSymbolEditor(pngPath, groupIndex, colRowIndex, groupName);
                                    symbolEditor.ShowDialog();
                                    // The new symbol is reloaded whatever the editor returns,
                                    // since its file already exists on disk.
                                    loadSymbol(pngPath, rowIndex, colIndex, dt);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                wmfPath = null;
                bmpPath = null;
                pngPath = null;
                ifdPath = null;
                groupName = null;
                currentPath = null;
                info = null;
                // Forms and GDI+ objects are disposed here on every path, including errors; the
                // bitmap is needed only until it has been saved.
                if (symbolEditor != null)
                {
                    symbolEditor.Dispose();
                    symbolEditor = null;
                }
                if (frm != null)
                {
                    frm.Dispose();
                    frm = null;
                }
                if (g != null)
                {
                    g.Dispose();
                    g = null;
                }
                if (newBmp != null)
                {
                    newBmp.Dispose();
                    newBmp = null;
                }
            }
        }
        /// <summary>
        /// Opens the symbol file in the program the system associates with it, creating a blank PNG
        /// first when none exists, waits for that process to end and reloads the file into the
        /// table cell.
        /// </summary>
        private void editSymbolDefaultApp(string path, int colIndex, int rowIndex, DataTable dt, bool pngOnly)
        {
            frmSymbolSize frm = null;
            Bitmap newBmp = null;
            Graphics g = null;
            string wmfPath = null;
            string bmpPath = null;
            string pngPath = null;
            string ifdPath = null;
            string currentPath = null;
            try
            {
                if (path != null && !Operators.CompareString(path, string.Empty, false).Equals(0))
                {
                    wmfPath = path + ".wmf";
                    bmpPath = path + ".bmp";
                    pngPath = path + ".png";
                    ifdPath = path + ".gif";
                    // Same order as editSymbol, but all four formats are accepted here because an
                    // outside program does the editing.
                    if (File.Exists(wmfPath))
                    {
                        currentPath = wmfPath;
                    }
                    else if (File.Exists(bmpPath))
                    {
                        currentPath = bmpPath;
                    }
                    else if (File.Exists(pngPath))
                    {
                        currentPath = pngPath;
                    }
                    else if (File.Exists(ifdPath))
                    {
                        currentPath = ifdPath;
                    }
                    // currentPath is still null when no file was found, and File.Exists returns
                    // false for null, so this branch then creates the PNG.
                    if (!File.Exists(currentPath))
                    {
                        currentPath = pngPath;
                        frm = new frmSymbolSize(false);
                        DialogResult res = frm.ShowDialog();
                        // When the size dialog is cancelled no file is written, and the existence
                        // check below skips the launch.
                        if (res == DialogResult.OK)
                        {
                            // Lets pending window messages run so the closed size dialog is
                            // repainted away before the file work.
                            Application.DoEvents();
                            newBmp = new Bitmap(frm.symbolWidth, frm.symbolHeight, PixelFormat.Format32bppArgb);
                            g = Graphics.FromImage(newBmp);
                            g.Clear(Color.Transparent);
                            // Creates the group folder if needed; unlike editSymbol, a failure
                            // here goes to the outer handler and ends the method.
                            Directory.CreateDirectory(Path.GetDirectoryName(currentPath));
                            newBmp.Save(currentPath, ImageFormat.Png);
                        }
                    }
                    if ((currentPath != null) && File.Exists(currentPath))
                    {
                        Process pro = new Process();
                        ProcessStartInfo inf = pro.StartInfo;
                        // On Windows versions with a major number above 5 the file is passed as an
                        // argument to Explorer.exe; on older ones the shell opens the file path
                        // directly. Both quote the path so spaces in it are kept.
                        if ((Environment.OSVersion.Version.Major > 5))
                        {
                            inf.FileName = @"""Explorer.exe""";
                            inf.Arguments = "\"" + currentPath + "\"";
                        }
                        else
                        {
                            inf.FileName = "\"" + currentPath + "\"";
                        }
                        inf.WindowStyle = ProcessWindowStyle.Maximized;
                        inf.UseShellExecute = true;
                        inf.RedirectStandardOutput = false;
                        // Only clears the local reference; the settings stay on the process's
                        // StartInfo.
                        inf = null;
                        pro.Start();
                        // Blocks this thread until the started process exits, then reloads the
                        // file so changes made in the outside program appear in the grid.
                        pro.WaitForExit();
                        loadSymbol(currentPath, rowIndex, colIndex, dt);

                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                GlobalFile.WriteToErrorLog(exc.ToString());
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Disposes the size dialog and GDI+ objects on every path, including errors.
                wmfPath = null;
                bmpPath = null;
                pngPath = null;
                ifdPath = null;
                currentPath = null;
                if (frm != null)
                {
                    frm.Dispose();
                    frm = null;
                }
                if (g != null)
                {
                    g.Dispose();
                    g = null;
                }
                if (newBmp != null)
                {
                    newBmp.Dispose();
                    newBmp = null;
                }
            }
        }
    }
}
