/*
 * Handles view actions of the symbol manager window. A context-menu item and cell clicks open
 * symbol previews, the Delete key removes symbols, a resize keeps a panel around the project combo
 * box, and a button opens the symbol folder in Explorer. The context-menu handler walks from the
 * clicked menu item to its owning ContextMenuStrip, then to the grid the menu was opened on. It
 * passes the image file path stored on that grid's current cell to the shared preview window from
 * frmSymbolPreview.getInstance. The nested CALLAROProject wraps a project folder and exposes its
 * path and folder name.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {

        /// <summary>
        /// Opens the shared preview for the symbol in the current cell of whichever symbol grid
        /// raised the context menu. Each cast is guarded by a type check, so a sender that is not a
        /// menu item in a ContextMenuStrip over a DragDropDataGridView ends the method silently.
        /// </summary>
        private void InOrignalgrößeAnzeigenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string filename = "";
            ToolStripMenuItem originalMenuItem = null;
            ContextMenuStrip originalMenuStrip = null;
            DragDropDataGridView originalsymbolgrid = null;
            System.Data.DataTable dt = null;
            string symbolpath = null;
            try
            {
                if (sender != null && sender is ToolStripMenuItem)
                {
                    originalMenuItem = (ToolStripMenuItem)sender;
                    if (originalMenuItem.Owner != null && (originalMenuItem.Owner is ContextMenuStrip))
                    {
                        originalMenuStrip = (ContextMenuStrip)(object)originalMenuItem.Owner;
                        if (originalMenuStrip.SourceControl != null && (originalMenuStrip.SourceControl is DragDropDataGridView))
                        {
                            originalsymbolgrid = (DragDropDataGridView)(object)originalMenuStrip.SourceControl;
                            int col = originalsymbolgrid.CurrentCell.ColumnIndex;
                            int row = originalsymbolgrid.CurrentCell.RowIndex;
                            // Stays -1 when the matching groups grid has no current cell.
                            int groupid = -1;
                            // Symbol index from the cell position: row 2, column 3 gives 23, which
                            // the format "00" writes as "23", and row 0, column 4 gives "04".
                            // Because of checked, an overflow throws, and the catch below absorbs
                            // it.
                            int symid = checked(row * 10 + col);
                            int xpos = 0;
                            // Grids are matched by name, ignoring case, so this relies on the two
                            // symbol grids having distinct names. A grid that matches neither
                            // leaves dt, symbolpath and xpos at their defaults.
                            if (string.Compare(originalsymbolgrid.Name, dgvCALLAROSymbols.Name, true) == 0)
                            {
                                if (dgvCALLAROGroups.CurrentCell != null)
                                {
                                    groupid = dgvCALLAROGroups.CurrentCell.RowIndex;
                                }

                                dt = _dtCALLAROSymbols;
                                // With group row 1 and symbol 23, this yields _callaroSymbolPath
                                // combined with "01\23".
                                symbolpath = Path.Combine(_callaroSymbolPath, Strings.Format(groupid, "00") + "\\" + Strings.Format(symid, "00"));
                                xpos = grpCALLAROSymbols.Left;
                            }
                            else if (string.Compare(originalsymbolgrid.Name, dgvProjectSymbols.Name, true) == 0)
                            {
                                // Auswahl der Gruppenzeile
                                if (dgvProjectGroups.CurrentCell != null)
                                {
                                    groupid = dgvProjectGroups.CurrentCell.RowIndex;
                                }

                                dt = _dtProjectSymbols;
                                // Same layout as the CALLARO branch, rooted at _projectSymbolPath
                                // and using the project groups grid's row.
                                symbolpath = Path.Combine(_projectSymbolPath, Strings.Format(groupid, "00") + "\\" + Strings.Format(symid, "00"));
                                xpos = grpProjectSymbols.Left;
                            }

                            // Auswahl der Gruppenzeile
                            if (dgvCALLAROGroups.CurrentCell != null)
                            {
                                // This check runs for either grid and overwrites groupid from the
                                // CALLARO groups grid. Without a current cell there, the method
                                // returns before any preview, even when the project grid was
                                // clicked.
                                groupid = dgvCALLAROGroups.CurrentCell.RowIndex;
                            }
                            else
                            {
                                return;
                            }

                            // Reached only when the CALLARO groups grid has a current cell. The
                            // cell's Image carries its file path in Tag, and an empty Tag opens no
                            // preview.
                            filename = Conversions.ToString(((Image)originalsymbolgrid[col, row].Value).Tag);
                            if (filename.Length > 0)
                            {
                                // getInstance reuses the open preview window or creates a new one
                                // after the previous window was disposed, so repeated requests
                                // swap the file in a single window. Setting Filename loads and
                                // sizes the image before Show.
                                var SymbolPreview = frmSymbolPreview.getInstance();
                                SymbolPreview.ShowInTaskbar = true;
                                SymbolPreview.Filename = filename;
                                SymbolPreview.Show();
                                SymbolPreview.BringToFront();
                                b_SymbolPreview = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, for example a null CurrentCell or a cell Value that is not an
                // Image, is stored and cleared through ProjectData, so the menu click then has no
                // visible effect.
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                ProjectData.ClearProjectError();
            }
        }

        private void dgvCALLAROSymbols_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // A plain cell click also previews; DoPreview receives the grid field itself rather
            // than the sender.
            DoPreview(dgvCALLAROSymbols);
        }

        private void dgvProjectSymbols_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            DoPreview(dgvProjectSymbols);
        }

        private void frmSymbolManager_Resize(object sender, EventArgs e)
        {
            // Panel1 sits one pixel outside cmbProjects on every side: a combo at (10, 20) sized
            // 100 x 21 gives a panel at (9, 19) sized 102 x 23. BringToFront keeps the combo drawn
            // over the panel, so only a one-pixel rim of the panel stays visible.
            Panel1.Top = checked(cmbProjects.Top - 1);
            Panel1.Left = checked(cmbProjects.Left - 1);
            Panel1.Width = checked(cmbProjects.Width + 2);
            Panel1.Height = checked(cmbProjects.Height + 2);
            cmbProjects.BringToFront();
        }

        private void dgvProjectSymbols_KeyUp(object sender, KeyEventArgs e)
        {
            Keys keyvalue = e.KeyCode;
            // Only Delete acts, and deleteSymbols gets the project grid; every other key falls
            // through the switch unhandled.
            switch (keyvalue)
            {
                case Keys.Delete:
                    {
                        deleteSymbols(dgvProjectSymbols);
                        break;
                    }
            }
        }

        private void dgvCALLAROSymbols_KeyUp(object sender, KeyEventArgs e)
        {
            Keys keyvalue = e.KeyCode;
            // Same Delete handling as the project grid, applied to the CALLARO symbol grid.
            switch (keyvalue)
            {
                case Keys.Delete:
                    {
                        deleteSymbols(dgvCALLAROSymbols);
                        break;
                    }
            }
        }

        private void BtnSymbolOrdner_Click_1(object sender, EventArgs e)
        {
            try
            {
                string dir = GlobalFile.SymbolDirectory;
                // An unset or empty symbol directory falls back to "CALLAROSymbols" under the
                // application folder.
                if (dir == null || dir.Length < 1)
                {
                    dir = Path.Combine(GlobalFile.AppPath, "CALLAROSymbols");
                }

                // A failed CreateDirectory is swallowed on its own, so Explorer is still launched
                // with the path.
                if (!Directory.Exists(dir))
                {
                    try
                    {
                        Directory.CreateDirectory(dir);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        Exception exc = ex;
                        ProjectData.ClearProjectError();
                    }
                }

                // The path is wrapped in quotes so that a folder name with spaces reaches
                // explorer.exe as one argument. A failure to start the process is absorbed by the
                // outer catch.
                Process.Start("explorer.exe", "\"" + dir + "\"");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Wraps one project folder. A null, empty or non-existent path leaves both fields null, so
        /// Name, Path and ToString then return null. Otherwise Name is the last folder of the path;
        /// a path ending in a folder named Alpha gives "Alpha".
        /// </summary>
        private class CALLAROProject
        {

            private string _path;
            private string _name;
            public CALLAROProject(string path)
            {
                DirectoryInfo dirinfo = null;
                if (path != null && path != string.Empty && Directory.Exists(path))
                {
                    dirinfo = new DirectoryInfo(path);
                    _path = path;
                    _name = dirinfo.Name;
                }

                dirinfo = null;
            }

            public string Name
            {
                get
                {
                    return _name;
                }
            }

            public string Path
            {
                get
                {
                    return _path;
                }
            }

            /// <summary>
            /// Returning the folder name makes it the text that list controls display for an item
            /// of this type.
            /// </summary>
            public override string ToString()
            {
                return _name;
            }
        }
    }
}
