using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Web;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {

        public void DoPreview(DragDropDataGridView dgv)
        {
            if(!b_SymbolPreview)
            {
                return;
            }

            string strPreview = "";
            DataTable dtSymbols = null;
            string path = null;

            try
            {
                int column = dgv.CurrentCell.ColumnIndex;
                int row = dgv.CurrentCell.RowIndex;
                int group = -1;
                int iSymbolNum = (row * 10) + column;

                int iGroupLeft = 0;

                bool compileChk = true;

                if (compileChk && string.Compare(dgv.Name, dgvCALLAROSymbols.Name, true) == 0)
                {
                    if (dgvCALLAROGroups.CurrentCell != null)
                    {
                        group = dgvCALLAROGroups.CurrentCell.RowIndex;
                    }
                    
                    dtSymbols = _dtCALLAROSymbols;
                    path = System.IO.Path.Combine(_callaroSymbolPath, group.ToString("00") + "\\" + iSymbolNum.ToString("00"));
                    iGroupLeft = grpCALLAROSymbols.Left;
                }
                else if (compileChk && string.Compare(dgv.Name, dgvProjectSymbols.Name, true) == 0)
                {
                    if (dgvProjectGroups.CurrentCell != null)
                    {
                        group = dgvProjectGroups.CurrentCell.RowIndex;
                    }

                    dtSymbols = _dtProjectSymbols;
                    path = System.IO.Path.Combine(_projectSymbolPath, group.ToString("00") + "\\" + iSymbolNum.ToString("00"));
                    iGroupLeft = grpProjectSymbols.Left;
                }

                if (dgvCALLAROGroups.CurrentCell != null)
                {
                    group = dgvCALLAROGroups.CurrentCell.RowIndex;
                }
                else
                {
                    return;
                }

                strPreview = Convert.ToString(((Image)dgv[column, row].Value).Tag);

                if (strPreview.Length > 0)
                {
                    // Show the preview form
                    frmSymbolPreview objPreview = frmSymbolPreview.getInstance();
                    objPreview.ShowInTaskbar = true;
                    objPreview.Filename = strPreview;
                    objPreview.Show();
                    objPreview.BringToFront();
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void dgvCALLAROSymbols_CellStateChanged(object sender, DataGridViewCellStateChangedEventArgs e)
        {
        }

        private void dgvProjectSymbols_DragDrop(object sender, DragEventArgs e)
        {
            DragDropDataGridView dgv = null;
            string dgvName = null;
            string[] callaroFiles = null;

            try
            {
                if (sender != null && sender is DragDropDataGridView && e.Data != null)
                {
                    dgv = (DragDropDataGridView)sender;
                    pnlTrash.Visible = false;

                    var _with3 = dgv;
                    System.Drawing.Point pos = new System.Drawing.Point(e.X, e.Y);
                    Point pos2 = _with3.PointToClient(pos);
                    var info = dgv.HitTest(pos2.X, pos2.Y);

                    if (e.Data.GetDataPresent(DataFormats.Text))
                    {
                        dgvName = (string)e.Data.GetData(DataFormats.Text);

                        if (Uri.IsWellFormedUriString(dgvName, UriKind.Absolute))
                        {
                            // From web
                            downloadSymbol(dgv, dgvName, info.ColumnIndex, info.RowIndex);
                        }
                        else if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                        {
                            // Copy
                            copySymbols(dgvCALLAROSymbols, dgv, info.ColumnIndex, info.RowIndex);
                        }
                        else if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                        {
                            // Copy
                            copySymbols(dgvProjectSymbols, dgv, info.ColumnIndex, info.RowIndex);
                        }
                    }
                    else if (e.Data.GetDataPresent(DataFormats.FileDrop))
                    {
                        callaroFiles = (string[])e.Data.GetData(DataFormats.FileDrop, false);
                        importSymbols(dgv, callaroFiles, info.ColumnIndex, info.RowIndex);
                    }

                    if (sender == dgvCALLAROSymbols)
                    {
                        _callaroGroupStatus = getGroupStatus(_callaroSymbolPath);
                        dgvCALLAROGroups.Invalidate();
                    }
                    else if (sender == dgvProjectSymbols)
                    {
                        _projectGroupStatus = getGroupStatus(_projectSymbolPath);
                        dgvProjectGroups.Invalidate();
                    }
                }
            }
            catch (Exception ex)
            {


            }
            finally
            {
                dgv = null;
                dgvName = null;
                callaroFiles = null;
            }
        }

        private void dgvProjectSymbols_DragDropEnded()
        {
            pnlTrash.Visible = false;

            if (dgvCALLAROSymbols.PerformingDragDrop)
            {
                dgvCALLAROSymbols.PerformingDragDrop = false;
                dgvCALLAROSymbols.Invalidate();
            }

            if (dgvProjectSymbols.PerformingDragDrop)
            {
                dgvProjectSymbols.PerformingDragDrop = false;
                dgvProjectSymbols.Invalidate();
            }

            dgvCALLAROSymbols.clearDragSymbols();
            dgvProjectSymbols.clearDragSymbols();

            dgvProjectSymbols.CurrentCell = null;
        }

        private void dgvProjectSymbols_DragEnter(object sender, DragEventArgs e)
        {
            DragDropDataGridView dgv = null;
            string dgvName = null;
            string[] callaroFiles = null;

            List<System.Drawing.Point> points = null;

            try
            {
                if (sender != null && sender is DragDropDataGridView)
                {
                    dgv = (DragDropDataGridView)sender;

                    if (e.Data != null)
                    {
                        if (e.Data.GetDataPresent(DataFormats.Text))
                        {
                            dgvName = (string)e.Data.GetData(DataFormats.Text);

                            if (Uri.IsWellFormedUriString(dgvName, UriKind.Absolute))
                            {
                                // From web
                                if (isImage(dgvName))
                                {
                                    e.Effect = DragDropEffects.Copy;
                                }
                            }
                            else if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0 || string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                            {
                                e.Effect = DragDropEffects.Copy;

                                dgv.PerformingDragDrop = true;

                                if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                                {
                                    points = dgvProjectSymbols.dragDropCells;
                                }
                                else if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                                {
                                    points = dgvCALLAROSymbols.dragDropCells;
                                }

                                int minCol = int.MaxValue;
                                int minRow = int.MaxValue;

                                // To minimum column and row
                                if (points != null && points.Count > 0)
                                {
                                    int loopTo = points.Count - 1;

                                    for (int c = 0; c <= loopTo; c++)
                                    {
                                        minCol = Math.Min(minCol, points[c].X);
                                        minRow = Math.Min(minRow, points[c].Y);
                                    }

                                    dgv.clearDragSymbols();

                                    if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                                    {
                                        int loopTo1 = points.Count - 1;

                                        for (int i = 0; i <= loopTo1; i++)
                                        {
                                            if (dgvProjectSymbols[points[i].X, points[i].Y].Value != null)
                                            {
                                                if (dgvProjectSymbols[points[i].X, points[i].Y].Value is Image)
                                                {
                                                    // Offset each cell
                                                    dgv.addDragSymbol(new System.Drawing.Point(points[i].X - minCol, points[i].Y - minRow), (Image)dgvProjectSymbols[points[i].X, points[i].Y].Value);
                                                }
                                            }
                                        }
                                    }
                                    else if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                                    {
                                        int loopTo2 = points.Count - 1;

                                        for (int i = 0; i <= loopTo2; i++)
                                        {
                                            if (dgvCALLAROSymbols[points[i].X, points[i].Y].Value != null)
                                            {
                                                if (dgvCALLAROSymbols[points[i].X, points[i].Y].Value is Image)
                                                {
                                                    // Offset each cell
                                                    dgv.addDragSymbol(new System.Drawing.Point(points[i].X - minCol, points[i].Y - minRow), (Image)dgvCALLAROSymbols[points[i].X, points[i].Y].Value);
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            pnlTrash.Visible = (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0 || string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0);
                        }
                        else if (e.Data.GetDataPresent(DataFormats.FileDrop))
                        {
                            callaroFiles = (string[])e.Data.GetData(DataFormats.FileDrop, false);

                            // Cannot drag folders, check it is a valid file
                            if (callaroFiles != null && callaroFiles.Length > 0)
                            {
                                foreach (string filename in callaroFiles)
                                {
                                    if (isImage(filename))
                                    {
                                        e.Effect = DragDropEffects.Copy;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {

            }
            finally
            {
                dgv = null;
                dgvName = null;
                callaroFiles = null;
                points = null;
            }
        }

        private void dgvProjectSymbols_DragLeave(object sender, EventArgs e)
        {
            DragDropDataGridView dgv = null;

            try
            {
                if (sender != null && sender is DragDropDataGridView)
                {
                    dgv = (DragDropDataGridView)sender;
                    dgv.resetSelection();
                }
            }
            catch (Exception ex)
            {

            }
            finally
            {
                dgv = null;
            }
        }

        private void dgvProjectSymbols_DragOver(object sender, DragEventArgs e)
        {
            DragDropDataGridView dgv = null;

            List<System.Drawing.Point> dragDropPoints = null;

            string dgvName = null;
            string[] callaroFiles = null;

            try
            {
                if (sender != null && sender is DragDropDataGridView)
                {
                    dgv = (DragDropDataGridView)sender;

                    if (e.Data != null)
                    {
                        var _with4 = dgv;
                        System.Drawing.Point pos = new System.Drawing.Point(e.X, e.Y);
                        Point pos2 = _with4.PointToClient(pos);
                        var info = dgv.HitTest(pos2.X, pos2.Y);

                        if (info.ColumnIndex >= 0 && info.RowIndex >= 0)
                        {
                            if (info.ColumnIndex != _lastDragCol || info.RowIndex != _lastDragRow)
                            {
                                _lastDragCol = info.ColumnIndex;
                                _lastDragRow = info.RowIndex;

                                if (e.Data.GetDataPresent(DataFormats.Text))
                                {
                                    dgvName = (string)e.Data.GetData(DataFormats.Text);

                                    if (Uri.IsWellFormedUriString(dgvName, UriKind.Absolute))
                                    {
                                        // From web
                                        if (isImage(dgvName))
                                        {
                                            dgv.ClearSelection();
                                            dgv[info.ColumnIndex, info.RowIndex].Selected = true;
                                        }
                                    }
                                    else if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0 || string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                                    {
                                        // Copy

                                        if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                                        {
                                            dragDropPoints = dgvCALLAROSymbols.dragDropCells;
                                        }
                                        else if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                                        {
                                            dragDropPoints = dgvProjectSymbols.dragDropCells;
                                        }

                                        if (dragDropPoints != null && dragDropPoints.Count > 0)
                                        {
                                            int minCol;
                                            int minRow;

                                            minCol = int.MaxValue;
                                            minRow = int.MaxValue;

                                            int maxCol;
                                            int maxRow;

                                            maxCol = int.MinValue;
                                            maxRow = int.MinValue;

                                            // To minimum column and row
                                            foreach (System.Drawing.Point pt in dragDropPoints)
                                            {
                                                minCol = Math.Min(minCol, pt.X);
                                                minRow = Math.Min(minRow, pt.Y);

                                                maxCol = Math.Max(maxCol, pt.X);
                                                maxRow = Math.Max(maxRow, pt.Y);
                                            }

                                            // Determine overlap
                                            if (string.Compare(dgvName, dgv.Name, true) == 0)
                                            {
                                                // Determine overlap
                                                var rect1 = new System.Drawing.Rectangle(minCol, minRow, maxCol - minCol + 1, maxRow - minRow + 1);

                                                // Location
                                                var rect2 = new System.Drawing.Rectangle(info.ColumnIndex, info.RowIndex, rect1.Width, rect1.Height);

                                                // Overlap
                                                var rectOverlap = System.Drawing.Rectangle.Intersect(rect1, rect2);

                                                if (rectOverlap != System.Drawing.Rectangle.Empty && rectOverlap.Width > 0 && rectOverlap.Height > 0)
                                                {
                                                    e.Effect = DragDropEffects.None;
                                                }
                                                else
                                                {
                                                    e.Effect = DragDropEffects.Copy;
                                                    dgv.PerformingDragDrop = true;
                                                }
                                            }
                                            else
                                            {
                                                // Copy between lists
                                                e.Effect = DragDropEffects.Copy;
                                                dgv.PerformingDragDrop = true;
                                            }

                                            int endCol;
                                            int endRow;

                                            endCol = int.MaxValue;
                                            endRow = int.MaxValue;

                                            dgv.ClearSelection();

                                            // Original offset
                                            foreach (System.Drawing.Point pt in dragDropPoints)
                                            {
                                                int col;
                                                int row;

                                                col = info.ColumnIndex + (pt.X - minCol);

                                                row = info.RowIndex + (pt.Y - minRow);

                                                endCol = Math.Min(endCol, col);
                                                endRow = Math.Min(endRow, row);

                                                // Check in range
                                                if (col >= 0 && col < dgv.ColumnCount && row >= 0 && row < dgv.RowCount)
                                                {
                                                    dgv[col, row].Selected = true;
                                                }
                                            }

                                            // Set minimum start as the destination column/row
                                            dgv.setMinSelection(endCol, endRow);
                                        }
                                    }
                                }
                                else if (e.Data.GetDataPresent(DataFormats.FileDrop))
                                {
                                    callaroFiles = (string[])e.Data.GetData(DataFormats.FileDrop, false);

                                    // Check valid file
                                    int cntImage = 0;

                                    if (callaroFiles != null && callaroFiles.Length > 0)
                                    {
                                        int loopTo2 = callaroFiles.Length - 1;

                                        for (int i = 0; i <= loopTo2; i++)
                                        {
                                            if (isImage(callaroFiles[i]))
                                            {
                                                cntImage += 1;
                                            }
                                        }
                                    }

                                    if (cntImage > 0)
                                    {
                                        dgv.ClearSelection();

                                        int centerCol;
                                        int centerRow;

                                        centerCol = info.ColumnIndex;
                                        centerRow = info.RowIndex;

                                        int loopTo3 = cntImage - 1;

                                        for (int i = 0; i <= loopTo3; i++)
                                        {
                                            dgv[centerCol, centerRow].Selected = true;

                                            centerCol += 1;

                                            if (centerCol > dgv.ColumnCount - 1)
                                            {
                                                centerCol = 0;
                                                centerRow += 1;

                                                if (centerRow > dgv.RowCount - 1)
                                                {
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                dgv = null;
                dragDropPoints = null;
                dgvName = null;
                callaroFiles = null;
            }
        }

        private void pnlTrash_DragDrop(object sender, DragEventArgs e)
        {
            string dgvName = null;

            try
            {
                if (e.Data != null && e.Data.GetDataPresent(DataFormats.Text))
                {
                    dgvName = (string)e.Data.GetData(DataFormats.Text);

                    if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                    {
                        deleteSymbols(dgvCALLAROSymbols);
                    }
                    else if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                    {
                        deleteSymbols(dgvProjectSymbols);
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                dgvName = null;
            }

        }

        private void pnlTrash_DragEnter(object sender, DragEventArgs e)
        {
            string dgvName = null;

            try
            {
                if (e.Data != null && e.Data.GetDataPresent(DataFormats.Text))
                {
                    dgvName = (string)e.Data.GetData(DataFormats.Text);

                    if (string.Compare(dgvName, dgvCALLAROSymbols.Name, true) == 0)
                    {
                        e.Effect = DragDropEffects.Copy;
                    }
                    else if (string.Compare(dgvName, dgvProjectSymbols.Name, true) == 0)
                    {
                        e.Effect = DragDropEffects.Copy;
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                dgvName = null;
            }
        }

        private void dgv_SizeChanged(object sender, EventArgs e)
        {
            if (sender != null && sender is DataGridView)
            {
                setCellSize((DragDropDataGridView)sender);
            }
        }

        private void dgvGroups_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            Byte index = default;

            try
            {
                if (sender == dgvCALLAROGroups)
                {
                    saveGroupNames(_callaroSymbolPath, _dtCALLAROGroups);
                }
                else if (sender == dgvProjectGroups)
                {
                    saveGroupNames(_projectSymbolPath, _dtProjectGroups);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        private void groupChanged(object sender, EventArgs e)
        {
            DataGridView dgv = null;

            try
            {
                if (sender != null && sender is DataGridView)
                {
                    dgv = (DataGridView)sender;

                    if (dgv.CurrentCell != null)
                    {
                        int curRow;

                        curRow = dgv.CurrentCell.RowIndex;

                        if (curRow >= 0 && curRow <= 99)
                        {
                            if (dgv == dgvCALLAROGroups)
                            {
                                dgvCALLAROSymbols.CurrentGroup = curRow;

                                loadSymbols(curRow, _callaroSymbolPath, _dtCALLAROSymbols, false);
                                dgvCALLAROSymbols.ClearSelection();

                                if (_callaroGroupColors != null && _callaroGroupColors.Length > dgvCALLAROSymbols.CurrentGroup)
                                {
                                    dgvCALLAROSymbols.DefaultCellStyle.BackColor = _callaroGroupColors[dgvCALLAROSymbols.CurrentGroup];
                                }

                                btnCALLAROUp.Enabled = curRow > 0;
                                btnCALLARODown.Enabled = curRow < (dgv.RowCount - 1);
                            }
                            else if (dgv == dgvProjectGroups)
                            {
                                int group = -1;

                                if (_selectionMode)
                                {
                                    if (_usedGroups != null && _usedGroups.Count > curRow)
                                    {
                                        group = _usedGroups[curRow];
                                    }
                                }
                                else
                                {
                                    group = curRow;
                                }

                                if (group >= 0)
                                {
                                    dgvProjectSymbols.CurrentGroup = group;
                                    dgvProjectSymbols.CurrentGroupName = _dtProjectGroups.Rows[group][0].ToString();

                                    loadSymbols(group, _projectSymbolPath, _dtProjectSymbols, true);
                                    dgvProjectSymbols.ClearSelection();

                                    // Set colors
                                    if (_projectGroupColors != null && _projectGroupColors.Length > dgvProjectSymbols.CurrentGroup)
                                    {
                                        dgvProjectSymbols.DefaultCellStyle.BackColor = _projectGroupColors[dgvProjectSymbols.CurrentGroup];
                                    }
                                }

                                btnProjectUp.Enabled = curRow > 0;
                                btnProjectDown.Enabled = curRow < (dgv.RowCount - 1);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                dgv = null;
            }
        }

        private void dgv_FocusChanged(object sender, EventArgs e)
        {

            DataGridView dgv = null;

            try
            {
                if (sender != null && sender is DataGridView)
                {
                    dgv = (DataGridView)sender;

                    if (dgv.Focused)
                    {
                        dgv.DefaultCellStyle.SelectionBackColor = SystemColors.Highlight;
                    }
                    else
                    {
                        dgv.DefaultCellStyle.SelectionBackColor = Color.LightGray;
                    }

                    // Force repaint
                    dgv.InvalidateCell(dgv.CurrentCell);
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());

                dgv = null;
            }
        }

        private void dgvGroups_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            string text = null;

            bool selected = false;
            bool status = false;

            Font f = null;
            SolidBrush brush = null;

            try
            {
                if (sender == dgvCALLAROGroups)
                {
                    if (_callaroGroupStatus != null && _callaroGroupStatus.Length > e.RowIndex)
                    {
                        status = _callaroGroupStatus[e.RowIndex];
                    }
                }
                else if (sender == dgvProjectGroups && _projectGroupStatus != null)
                {
                    if (_selectionMode)
                    {
                        if (_usedGroups != null && _usedGroups.Count > e.RowIndex)
                        {
                            int usedGroup = _usedGroups[e.RowIndex];

                            if (_projectGroupStatus.Length > usedGroup)
                            {
                                status = _projectGroupStatus[usedGroup];
                            }
                        }
                    }
                    else
                    {
                        if (_projectGroupStatus.Length > e.RowIndex)
                        {
                            status = _projectGroupStatus[e.RowIndex];
                        }
                    }
                }

                // Selected
                selected = (e.State & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected;

                // Get string
                if (e.Value != null)
                {
                    text = e.Value.ToString().Trim();
                }

                if (status)
                {
                    if (selected && ((DataGridView)sender).Focused)
                    {
                        brush = new SolidBrush(Color.LightGreen); // Selected color when symbols exist, light green
                    }
                    else
                    {
                        // Normal color
                        brush = new SolidBrush(Color.Green);
                    }
                }
                else if (selected && ((DataGridView)sender).Focused)
                {
                    brush = new SolidBrush(e.CellStyle.SelectionForeColor);
                }
                else
                {
                    brush = new SolidBrush(e.CellStyle.ForeColor);
                }

                if (text != null && string.Compare(text, string.Empty, false) != 0)
                {
                    // Bold
                    f = new System.Drawing.Font(e.CellStyle.Font, System.Drawing.FontStyle.Bold);
                }
                else
                {
                    f = new System.Drawing.Font(e.CellStyle.Font, System.Drawing.FontStyle.Regular);
                }

                e.PaintBackground(e.ClipBounds, selected);

                int group = e.RowIndex;

                if (sender == dgvProjectGroups && _selectionMode && _usedGroups != null && _usedGroups.Count > e.RowIndex)
                {
                    group = _usedGroups[e.RowIndex];
                }

                if (text != null && string.Compare(text, string.Empty, false) != 0)
                {
                    e.Graphics.DrawString((group.ToString("00") + " - " + text), f, brush, e.CellBounds.X, e.CellBounds.Y, StringFormat.GenericTypographic);
                }
                else
                {
                    // Write group number
                    e.Graphics.DrawString((group.ToString("00") + " - " + GlobalFile.Language.GetString("*frmImportGroup_lblGroup") + " " + group.ToString("00")), f, brush, e.CellBounds.X, e.CellBounds.Y, StringFormat.GenericTypographic);
                }

                e.Handled = true;
            }
            catch (Exception ex)
            {


            }
            finally
            {
                if (brush != null)
                {
                    brush.Dispose();
                    brush = null;
                }

                if (f != null)
                {
                    f.Dispose();
                    f = null;
                }
            }
        }

    }
}
