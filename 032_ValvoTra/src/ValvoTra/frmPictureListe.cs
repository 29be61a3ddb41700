/*
 * Shows the project's pictures or its containers in one docked two-column grid and turns grid
 * actions into editor actions. setEditingMode sets m_mode, refills the rows and hides or restores
 * the matching editor windows; every click, key and menu handler reads the number from the clmNr
 * cell and opens, renames, copies, resizes or deletes that item according to m_mode. When a field
 * list is dragged from a picture, DragOver selects the row under the pointer and restarts
 * tmrDragToPic, so the hovered picture loads after the one-second interval. DragDrop stores the
 * fields and their source window for the copy/move menu, whose handlers use that state and then
 * clear it. saveCellSettings and loadCellSettings keep column fill weights and display order in
 * VSettings.xml under SysPath.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;
using ValvoTra.My;
using ValvoTra.My.Resources;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
    public partial class frmPictureListe : DockContent
    {
        public int m_Bildnr;
        public string m_Bildname;
        /// <summary>
        /// Indexed by the zero-based picture slot. AddProjekt2List writes the formatted entry, for
        /// example slot 11 becomes "0012 " followed by BildNamen[11]. The constructor allocates
        /// 10000 entries, so the slots 0 to 9998 that AddProjekt2List walks always fit.
        /// </summary>
        public string[] bildName;
        /// <summary>
        /// Fields dropped onto a row. Set only in dgvPictures_DragDrop. The copy and move handlers
        /// add them to the target and then clear the list and set it to null, so a second click on
        /// the menu finds null and does nothing.
        /// </summary>
        private List<Feld> tempDragDrop;
        /// <summary>
        /// Loaded window whose number matches the BildNr of the first dropped field, or null when
        /// no such window is loaded. Only the move handler uses it, to take the originals out of
        /// that window.
        /// </summary>
        private FrmBild DragDropSourcePic;
        /// <summary>
        /// Decides what every handler does with the number in a row: picture mode treats it as a
        /// picture number, container mode as a container number. Only setEditingMode assigns it.
        /// </summary>
        private EditingMode m_mode;
        /// <summary>
        /// Style given to the row under the mouse; dgvPictures_CellMouseLeave gives the row back
        /// the grid's default style.
        /// </summary>
        private DataGridViewCellStyle _MouseOverCellStyle;
        /// <summary>
        /// Light blue row style from frmPictureListe_Load, applied by SetIntelliVDFMarking.
        /// </summary>
        private DataGridViewCellStyle _IntelliVDFCellStyle;
        /// <summary>
        /// Number of the window that was current when the list switched to container mode; the
        /// switch back to picture mode reactivates the first window with this number.
        /// </summary>
        private int _activePicNr;
        /// <summary>
        /// Number of the window that was current when the list switched to picture mode; the switch
        /// back to container mode reactivates the window with this number. It stays 0 until such a
        /// switch has happened.
        /// </summary>
        private int _activeCntrNr;

        /// <summary>
        /// The handlers are attached before InitializeComponent runs. After that, the designer's
        /// tab text is replaced with the translated picture-list title and the window icon is built
        /// from the 16x16 list bitmap.
        /// </summary>
        public frmPictureListe()
        {
            DockStateChanged += frmPictureListe_DockStateChanged;
            Load += frmPictureListe_Load;
            bildName = new string[10000];
            InitializeComponent();
            TabText = GlobalFile.Language.GetString("*PictureList");
            Icon = Icon.FromHandle(Resources.Bild_Liste_16_16.GetHicon());
        }

        /// <summary>
        /// Removes the rows only. bildName and the row styles in use are not touched.
        /// </summary>
        public void ClearProjekt2List()
        {
            // Liste leeren
            dgvPictures.Rows.Clear();
        }

        /// <summary>
        /// Rebuilds the grid in picture mode. Zaehler is the next free row index. It is kept apart
        /// from the slot counter Count because only slots that have a background picture get a row.
        /// </summary>
        public void AddProjekt2List()
        {
            int Zaehler = 0;

            // Liste leeren
            dgvPictures.Rows.Clear();

            // benutzte Bilder
            var PictBeutzt = new ArrayList();
            // When Proto is non-zero, collects the picture numbers to be highlighted. For each bit
            // position 0 to 15, if that bit is set in any of Protok5 elements 0, 1, 2, 4 or 6,
            // entry Protok1[i] is added. Example: i = 3 gives j = 8, and if Protok5[2] is 12
            // (binary 1100), then 12 & 8 = 8 > 0, so Protok1[3] is added.
            if (GlobalFile.glbProject.Proto != 0)
            {
                int i = 0;
                do
                {
                    bool gefunden;
                    gefunden = false;
                    // Bit mask for position i, 2 to the power i (1, 2, 4 ... 32768), from Math.Pow
                    // and then rounded to an integer.
                    int j = Conversions.ToInteger(Math.Round(Math.Pow(2, i)));
                    if ((GlobalFile.glbProject.Protok5[0] & j) > 0)
                    {
                        gefunden = true;
                    }

                    if ((GlobalFile.glbProject.Protok5[1] & j) > 0)
                    {
                        gefunden = true;
                    }

                    if ((GlobalFile.glbProject.Protok5[2] & j) > 0)
                    {
                        gefunden = true;
                    }

                    if ((GlobalFile.glbProject.Protok5[4] & j) > 0)
                    {
                        gefunden = true;
                    }

                    if ((GlobalFile.glbProject.Protok5[6] & j) > 0)
                    {
                        gefunden = true;
                    }

                    // A bit found in any of the checked elements is enough for Protok1[i] to be
                    // added once.
                    if (gefunden)
                    {
                        PictBeutzt.Add(GlobalFile.glbProject.Protok1[i]);
                    }

                    i = checked(i + 1);
                } while (i <= 15);
            }

            // Walks slots 0 to 9998. A slot's row shows Count + 1 in four digits, so slot 0 is
            // displayed as "0001".
            int Count = 0;
            do
            {
                // A row appears only while a project name is set and the slot's background picture
                // entry is non-empty. With an empty project name the grid stays empty.
                if (!string.IsNullOrEmpty(GlobalFile.glbProject.Projectname) && !string.IsNullOrEmpty(GlobalFile.glbProject.BildBackgroundPicture[Count]))
                {
                    dgvPictures.Rows.Add();
                    dgvPictures[0, Zaehler].Value = Strings.Format(Count + 1, "0000");
                    dgvPictures[1, Zaehler].Value = GlobalFile.glbProject.BildNamen[Count];
                    // Light yellow when HTML output is enabled and the one-based displayed number
                    // is in the web remote picture list. The null check keeps Contains from
                    // running on a missing list.
                    if (GlobalFile.glbProject.useHTML != (byte)0 && GlobalFile.glbProject.webRemoteSettings.pictures != null && GlobalFile.glbProject.webRemoteSettings.pictures.Contains(Count + 1))
                    {
                        dgvPictures[0, Zaehler].Style.BackColor = Color.LightYellow;
                        dgvPictures[1, Zaehler].Style.BackColor = Color.LightYellow;
                    }

                    // The used-picture entries are compared with the zero-based slot Count, not
                    // with the displayed number. This light blue is set after the yellow, so it
                    // wins when both apply.
                    if (PictBeutzt.Count > 0)
                    {
                        int erg = default;
                        checked
                        {
                            int loopTo = PictBeutzt.Count - 1;
                            for (erg = 0; erg <= loopTo; erg++)
                            {
                                int i = Conversions.ToInteger(PictBeutzt[erg]);
                                if (i == Count)
                                {
                                    dgvPictures[0, Zaehler].Style.BackColor = Color.LightBlue;
                                    dgvPictures[1, Zaehler].Style.BackColor = Color.LightBlue;
                                    break;
                                }
                            }
                        }
                    }

                    // Stored under the zero-based slot, for example "0003 " followed by the name
                    // of slot 2.
                    bildName[Count] = Strings.Format(Count + 1, "0000") + " " + GlobalFile.glbProject.BildNamen[Count];
                    // Only advanced after a row is added, so it always points one past the last
                    // row written.
                    Zaehler = checked(Zaehler + 1);
                }

                Count = checked(Count + 1);
            }
            while (Count <= 9998);

            PictBeutzt = null;
        }

        /// <summary>
        /// Rebuilds the grid in container mode, with one row for each index of ContainerNames whose
        /// bitmap exists. For index 7 the file is "Cntr_007.bmp", and the row shows "007" and
        /// ContainerNames[7].
        /// </summary>
        public void AddContainers2List()
        {
            var di = new System.IO.DirectoryInfo(GlobalFile.glbProject.Path);

            // Liste leeren
            dgvPictures.Rows.Clear();
            // Columns are found by name. Index is the position in the Columns collection, and a
            // user dragging columns changes only DisplayIndex, so these indices keep pointing at
            // the number and name cells.
            int iColNr = dgvPictures.Columns["clmNr"].Index;
            int iColName = dgvPictures.Columns["clmName"].Index;
            int rowIndex = 0;
            checked
            {
                int loopTo = GlobalFile.glbProject.ContainerNames.Length - 1;
                // The project folder is checked first and the tmpImg subfolder only as the else
                // branch, so a container whose bitmap is in both places still gets a single row.
                for (int i = 0; i <= loopTo; i++)
                {
                    // Container in Verzeichnis
                    if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "Cntr_" + Strings.Format(i, "000").ToString() + ".bmp")))
                    {
                        dgvPictures.Rows.Add();
                        var cell = dgvPictures;
                        // Container numbers are zero-based and three digits wide, unlike the
                        // four-digit, one-based picture numbers.
                        cell[iColNr, rowIndex].Value = Strings.Format(i, "000");
                        cell[iColName, rowIndex].Value = GlobalFile.glbProject.ContainerNames[i];
                        cell = null;
                        rowIndex = checked(rowIndex + 1);
                    }
                    // Container nur im Arbeitsspeicher
                    else if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.glbProject.Path, "tmpImg", "Cntr_" + Strings.Format(i, "000").ToString() + ".bmp")))
                    {
                        dgvPictures.Rows.Add();
                        var cell = dgvPictures;
                        cell[iColNr, rowIndex].Value = Strings.Format(i, "000");
                        cell[iColName, rowIndex].Value = GlobalFile.glbProject.ContainerNames[i];
                        cell = null;
                        rowIndex = checked(rowIndex + 1);
                    }
                }
            }
        }

        /// <summary>
        /// Makes the row for picNr the current cell and marks the same entry in the project tree.
        /// The mode is read from the global GlobalFile.frmPictureListe0 instance, not from this
        /// instance's m_mode. Any exception is written to the error log instead of reaching the
        /// caller.
        /// </summary>
        public void setSelected(int picNr)
        {
            try
            {
                int iColNr = dgvPictures.Columns["clmNr"].Index;
                if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Picture)
                {
                    int i = default;
                    checked
                    {
                        int loopTo = dgvPictures.RowCount - 1;
                        for (i = 0; i <= loopTo; i++)
                        {
                            // Conversion.Val turns the formatted cell text into a number, so
                            // "0012" matches picNr 12. The loop stops at the first match.
                            if (Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, i].Value)) == picNr)
                            {
                                dgvPictures.CurrentCell = dgvPictures[iColNr, i];
                                break;
                            }
                        }
                    }
                }

                if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
                {
                    int i = default;
                    checked
                    {
                        int loopTo1 = dgvPictures.RowCount - 1;
                        for (i = 0; i <= loopTo1; i++)
                        {
                            // Container windows are numbered with negative values, so -5 is made
                            // positive and selects the row "005". A positive value is used as it
                            // is.
                            int cntrNr = picNr;
                            if (picNr < 0)
                                cntrNr *= -1;

                            if (Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, i].Value)) == cntrNr)
                            {
                                dgvPictures.CurrentCell = dgvPictures[iColNr, i];
                                break;
                            }
                        }
                    }
                }

                // The tree gets the original picNr, with its sign unchanged, and the call is made
                // only while the tree window exists.
                if (GlobalFile.frmPictureListe0.CurrentMode == EditingMode.Container)
                {
                    if (GlobalFile.frm_ProjectTreeview0 != null)
                    {
                        GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_Container(picNr);
                    }
                }
                else if (GlobalFile.frm_ProjectTreeview0 != null)
                {
                    GlobalFile.frm_ProjectTreeview0.VonAussen_Mark_entry_Picture(picNr);
                }
            }
            catch (Exception ex)
            {
                var ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
            }
        }

        /// <summary>
        /// Gives the first row whose number equals picnr the light blue IntelliVDF style. Hovering
        /// the mouse over that row later replaces the style, because the hover handlers assign the
        /// row's DefaultCellStyle.
        /// </summary>
        public void SetIntelliVDFMarking(int picnr)
        {
            int iColNr = dgvPictures.Columns["clmNr"].Index;
            int i = default;
            checked
            {
                int loopTo = dgvPictures.RowCount - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    if (Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, i].Value)) == picnr)
                    {
                        dgvPictures.Rows[i].DefaultCellStyle = _IntelliVDFCellStyle;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Gives every row the grid's default style again, which also removes a hover style that is
        /// still set.
        /// </summary>
        public void ResetIntelliVDFMarking()
        {
            foreach (DataGridViewRow row in dgvPictures.Rows)
                row.DefaultCellStyle = dgvPictures.DefaultCellStyle;
        }

        /// <summary>
        /// Returns "NNNN Name" for the row with number picNr, with the number always reformatted to
        /// four digits, so the container row "007" yields "0007 " plus its name. Returns an empty
        /// string when no row matches or the grid is empty.
        /// </summary>
        public string getItemString(int picNr)
        {
            int iColNr = dgvPictures.Columns["clmNr"].Index;
            int iColName = dgvPictures.Columns["clmName"].Index;
            int i = default;
            checked
            {
                int loopTo = dgvPictures.RowCount - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    if (Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, i].Value)) == picNr)
                    {
                        return Conversions.ToString(Operators.ConcatenateObject(Strings.Format(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, i].Value)), "0000") + " ", dgvPictures[iColName, i].Value));
                    }
                }
            }

            return "";
        }

        /// <summary>
        /// Fires after the pointer has rested on one row for the one-second interval during a drag.
        /// It loads the picture in the current row, which DragOver has set, and then disables the
        /// timer so it fires only once per restart.
        /// </summary>
        private void tmrDragToPic_Tick(object sender, EventArgs e)
        {
            int iColNr = dgvPictures.Columns["clmNr"].Index;
            GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value)))));
            tmrDragToPic.Enabled = false;
        }

        /// <summary>
        /// Moves the dragged fields to the selected screen. Copies are added to the project and the
        /// originals are then removed from the source window. BildNr is set to the target screen, as
        /// in the copy handler.
        /// </summary>
        private void MoveHereToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The outer try sends every exception to the error log, so a failed copy leaves no
            // message for the user.
            try
            {
                // tempDragDrop is set only by a drop, so opening this menu without a drop does
                // nothing.
                if (dgvPictures.CurrentCell != null && tempDragDrop != null)
                {
                    if (tempDragDrop.Count > 0)
                    {
                        int iColNr = dgvPictures.Columns["clmNr"].Index;
                        // The current row is the cell that dgvPictures_DragDrop selected at the
                        // drop point, so this is the number of the target screen.
                        int pictureNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                        // Null when the target is not open. The copies are still added to
                        // fieldProperties, so they belong to the project even without a loaded
                        // window.
                        var targetPicture = GlobalFile.frmMain0.getLoadedPicture(pictureNr);
                        foreach (Feld feld in tempDragDrop)
                        {
                            var tmpFeld = feld;
                            // tmpFeld2 comes from Feld.ofType for the dragged field, and Copy then
                            // fills it from that field.
                            var tmpFeld2 = Feld.ofType(ref tmpFeld);
                            tmpFeld.Copy(ref tmpFeld2);
                            // Cleared so the new copy does not arrive marked in the target screen.
                            tmpFeld2.isMarkiert = false;
                            tmpFeld2.BildNr = pictureNr;
                            GlobalFile.glbProject.fieldProperties.Add(tmpFeld2);
                            if (targetPicture != null)
                                targetPicture.addExistingField(tmpFeld2);
                        }

                        // Without a loaded source window, nothing is removed, and the originals
                        // stay in the project next to the new copies.
                        if (DragDropSourcePic != null)
                            DragDropSourcePic.RemoveDragDropFields(tempDragDrop);
                        // The drag state is reset so that a repeated menu click is stopped by the
                        // null check above.
                        DragDropSourcePic = null;
                        targetPicture = null;
                        tempDragDrop.Clear();
                        tempDragDrop = null;
                    }
                }
            }
            catch (Exception ex)
            {
                var ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
            }
        }

        /// <summary>
        /// Same copy steps as the move handler, but the source fields stay where they are.
        /// pictureNrNach is the target number from the row that the drop selected.
        /// </summary>
        private void CopyHereToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (dgvPictures.CurrentCell != null && tempDragDrop != null)
                {
                    if (tempDragDrop.Count > 0)
                    {
                        int iColNr = dgvPictures.Columns["clmNr"].Index;
                        int pictureNrNach = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                        var targetPicture = GlobalFile.frmMain0.getLoadedPicture(pictureNrNach);
                        foreach (Feld feld in tempDragDrop)
                        {
                            var tmpFeld = feld;
                            var tmpFeld2 = Feld.ofType(ref tmpFeld);
                            tmpFeld.Copy(ref tmpFeld2);
                            tmpFeld2.isMarkiert = false;
                            tmpFeld2.BildNr = pictureNrNach;
                            GlobalFile.glbProject.fieldProperties.Add(tmpFeld2);
                            if (targetPicture != null)
                                targetPicture.addExistingField(tmpFeld2);
                        }

                        // After the drag state is cleared, the project tree is refreshed so the
                        // new fields appear there.
                        targetPicture = null;
                        tempDragDrop.Clear();
                        tempDragDrop = null;
                        if (GlobalFile.frm_ProjectTreeview0 != null)
                            GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
                    }
                }
            }
            catch (Exception ex)
            {
                var ex2 = ex;
                GlobalFile.WriteToErrorLog(ex2.ToString());
            }
        }

        /// <summary>
        /// Hiding or closing the window (HideOnClose is set, so closing hides it) unchecks the main
        /// window's picture bar, container list and picture list menu entries. The single |
        /// evaluates both comparisons, which gives the same result as ||.
        /// </summary>
        private void frmPictureListe_DockStateChanged(object sender, EventArgs e)
        {
            if (DockState == DockState.Hidden | DockState == DockState.Unknown)
            {
                GlobalFile.frmMain0.AppearancePictureBarToolStripMenuItem.Checked = false;
                GlobalFile.frmMain0.ContainerListToolStripMenuItem.Checked = false;
                GlobalFile.frmMain0.PictureListToolStripMenuItem.Checked = false;
            }
        }

        /// <summary>
        /// Translates the context menu texts, using the designer's "*..." text of each menu item as
        /// the key; separators are skipped by the type test. The column headers are translated the
        /// same way, and the two row styles used later are created here, so they are null until the
        /// form has loaded.
        /// </summary>
        private void frmPictureListe_Load(object sender, EventArgs e)
        {
            // Übersetzung des Kontextmenüs
            foreach (var it in conDeleteRename.Items)
            {
                if (it is ToolStripMenuItem)
                {
                    var mit = (ToolStripMenuItem)it;
                    mit.Text = GlobalFile.Language.GetString(mit.Text);
                }
            }

            // Übersetzung der Spaltenüberschriften
            foreach (DataGridViewColumn dgvc in dgvPictures.Columns)
                dgvc.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvc.HeaderCell.Value));

            // Farbgebung MouseOverCell
            _MouseOverCellStyle = new DataGridViewCellStyle();
            // Alpha 255, so the hover colour is fully opaque.
            _MouseOverCellStyle.BackColor = Color.FromArgb(255, 123, 180, 217);

            // Grafische Kennzeichnung der IntelliVDF 
            // zugehörigen Seiten in der Liste
            _IntelliVDFCellStyle = new DataGridViewCellStyle();
            _IntelliVDFCellStyle.BackColor = Color.LightBlue;
        }

        /// <summary>
        /// Opens the item in the current row. While a cell is being edited, nothing happens, so
        /// clicks during a rename do not load or open anything.
        /// </summary>
        private void dgvPictures_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvPictures.CurrentCell != null && !dgvPictures.CurrentCell.IsInEditMode)
            {
                int iColNr = dgvPictures.Columns["clmNr"].Index;
                int pictureNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                // Picture mode loads the screen from the project file; container mode builds a
                // Container for the number and opens it in its editor.
                if (m_mode == EditingMode.Picture)
                {
                    // Bild ausgewählt, Load_Existing_Picture aufrufen
                    GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, pictureNr);
                }
                else if (m_mode == EditingMode.Container)
                {
                    // Bild im Editor öffnen!
                    var conData = new Container(pictureNr, false);
                    conData.Edit();
                }

                // Gives focus back to the list after the editor window was opened or loaded.
                Activate();
            }
        }

        /// <summary>
        /// Ends a rename that startPictureNameEditMode began. The grid, the column, the row cell
        /// and the current cell are locked again in the same four places that were unlocked.
        /// </summary>
        private void dgvPictures_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // readonly an Zelle und Spalte setzen
            dgvPictures.ReadOnly = true;
            dgvPictures.Columns["clmName"].ReadOnly = true;
            dgvPictures.CurrentRow.Cells["clmName"].ReadOnly = true;
            dgvPictures.CurrentCell.ReadOnly = true;
            var cell = dgvPictures;
            if (cell.CurrentRow != null)
            {
                if (cell.CurrentRow.Cells["clmNr"] == null) return;
                if (cell.CurrentRow.Cells["clmName"] == null) return;
                cell = null;
                // Val reads the displayed number. Picture "0012" gives 12, which changePicName
                // turns into slot 11; container "007" gives 7, which is used directly as the
                // ContainerNames index.
                int picNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures.CurrentRow.Cells["clmNr"].Value))));
                string newName = Conversions.ToString(dgvPictures.CurrentRow.Cells["clmName"].Value);
                if (m_mode == EditingMode.Picture)
                {
                    // Bild-Daten aktualisieren und Titel im Editor ändern
                    changePicName(picNr, newName);
                }
                else if (m_mode == EditingMode.Container)
                {
                    // Container-Daten aktualisieren und Titel im Editor ändern
                    changeContainerName(picNr, newName);
                }

                // Projekt-Tree-View ändern
                if (GlobalFile.frm_ProjectTreeview0 != null)
                    GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
        }

        /// <summary>
        /// Only a left double-click on a data cell starts a rename. Header cells have a row or
        /// column index of -1 and are ignored.
        /// </summary>
        private void dgvPictures_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                if (e.ColumnIndex > -1 && e.RowIndex > -1)
                {
                    // Name editieren
                    startPictureNameEditMode();
                }
            }
        }

        /// <summary>
        /// Only picture mode accepts drops. Container mode and any other mode value show the
        /// no-drop cursor.
        /// </summary>
        private void dgvPictures_DragEnter(object sender, DragEventArgs e)
        {
            if (m_mode == EditingMode.Container)
            {
                e.Effect = DragDropEffects.None;
            }
            else if (m_mode == EditingMode.Picture)
            {
                e.Effect = DragDropEffects.All;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Handles a drop in picture mode. The form's client point equals the grid's point because
        /// the grid fills the form from (0, 0), so the hit test finds the row under the pointer.
        /// </summary>
        private void dgvPictures_DragDrop(object sender, DragEventArgs e)
        {
            if (m_mode == EditingMode.Container)
                return;

            var cl = PointToClient(Cursor.Position);
            // A hit outside the cells, or on a header with index -1, ends the drop with no action.
            var hit = dgvPictures.HitTest(cl.X, cl.Y);
            if (!hit.Equals(DataGridView.HitTestInfo.Nowhere))
            {
                if (hit.ColumnIndex > -1 && hit.RowIndex > -1)
                {
                    // Timer zurücksetzen, damit nicht mehr automatisch geladen wird.
                    tmrDragToPic.Enabled = false;

                    // Ist das Zielfeld ein Bild
                    if (e.Data.GetDataPresent(typeof(List<Feld>)))
                    {
                        // zugrunde liegende Zelle auswählen 
                        dgvPictures.CurrentCell = dgvPictures[hit.ColumnIndex, hit.RowIndex];
                        // Data of any other type than List<Feld> is ignored. The source window is
                        // looked up from the first field's BildNr only, so the whole list is taken
                        // to come from that one window.
                        tempDragDrop = (List<Feld>)e.Data.GetData(typeof(List<Feld>));
                        DragDropSourcePic = GlobalFile.frmMain0.getLoadedPicture(tempDragDrop[0].BildNr);
                        // The copy/move items are translated here at each drop, because
                        // frmPictureListe_Load translates only the other context menu.
                        foreach (var it in conCopyMove.Items)
                        {
                            var mit = (ToolStripMenuItem)it;
                            mit.Text = GlobalFile.Language.GetString(mit.Text);
                        }
                        // Cursor.Position is in screen coordinates, which is what the Show
                        // overload with a single Point takes.
                        conCopyMove.Show(new Point(Cursor.Position.X, Cursor.Position.Y));
                    }
                }
            }
        }

        /// <summary>
        /// Leaving the grid stops the pending automatic load.
        /// </summary>
        private void dgvPictures_DragLeave(object sender, EventArgs e)
        {
            tmrDragToPic.Enabled = false;
        }

        /// <summary>
        /// Row last hovered during a drag. The start value -1 makes the first hovered row start the
        /// timer.
        /// </summary>
        private int tmpIndex = -1;
        /// <summary>
        /// Makes the hovered cell current and restarts the countdown whenever the pointer moves to
        /// another row. Example: moving from row 2 to row 3 half a second after reaching row 2
        /// restarts the timer, so row 3 loads one second later and row 2 never loads.
        /// </summary>
        private void dgvPictures_DragOver(object sender, DragEventArgs e)
        {
            Point hitWindow = PointToClient(Cursor.Position);
            var hit = dgvPictures.HitTest(hitWindow.X, hitWindow.Y);
            if (!hit.Equals(DataGridView.HitTestInfo.Nowhere))
            {
                if (hit.RowIndex > -1 && hit.ColumnIndex > -1)
                {
                    dgvPictures.CurrentCell = dgvPictures[hit.ColumnIndex, hit.RowIndex];
                    if (hit.RowIndex != tmpIndex)
                    {
                        tmpIndex = hit.RowIndex;
                        // Disabling and then enabling starts the one-second interval again from
                        // zero.
                        tmrDragToPic.Enabled = false;
                        tmrDragToPic.Enabled = true;
                    }
                }
            }
        }

        /// <summary>
        /// Rewrites the picList_Settings node with the weight and display order of each column.
        /// When the file exists but has no ValvoTra_Settings root, mainNode stays null and the
        /// general catch handles the failure.
        /// </summary>
        public void saveCellSettings()
        {
            // Builds the path to VSettings.xml and adds a backslash only when SysPath does not
            // already end with the directory separator, so the file name is never glued to the
            // folder name.
            string xmlPath;
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                xmlPath = GlobalFile.SysPath + @"VSettings.xml";
            }
            else
            {
                xmlPath = GlobalFile.SysPath + @"\VSettings.xml";
            }

            var doc = new XmlDocument();
            // With no resolver, Load does not fetch external entities or DTDs named in the file.
            doc.XmlResolver = null;
            XmlNode mainNode = null;
            XmlNode entry = null;
            try
            {
                if (System.IO.File.Exists(xmlPath))
                {
                    // An unreadable or malformed file throws here and ends in the general catch
                    // with its message box.
                    doc.Load(xmlPath);

                    // Root-Node suchen
                    var root = doc["ValvoTra_Settings"];
                    if (root != null)
                    {
                        // picList_Settings-Node suchen
                        mainNode = root["picList_Settings"];
                        if (mainNode == null)
                        {

                            // picList_Settings-Node erstellen
                            mainNode = root.AppendChild(doc.CreateElement("picList_Settings"));
                        }
                        else
                        {
                            // RemoveAll drops the old column entries and the node's attributes, so
                            // saving again does not add entries twice.
                            mainNode.RemoveAll();
                        }
                    }
                }
                else
                {
                    // Root-Node erstellen
                    var newRoot = doc.AppendChild(doc.CreateElement("ValvoTra_Settings"));

                    // picList_Settings-Node erstellen
                    mainNode = newRoot.AppendChild(doc.CreateElement("picList_Settings"));
                }

                // Daten in den XML-Baum einpflegen
                foreach (DataGridViewColumn dgcv in dgvPictures.Columns)
                {
                    // One element per column, named after the column, for example clmNr containing
                    // Width "40.60914" and Index "0". Width holds the fill weight, not a pixel
                    // width, and the number text comes from the default ToString.
                    entry = mainNode.AppendChild(doc.CreateElement(dgcv.Name));
                    var val = entry.AppendChild(doc.CreateElement("Width"));
                    val.InnerText = dgcv.FillWeight.ToString();
                    val = entry.AppendChild(doc.CreateElement("Index"));
                    val.InnerText = dgcv.DisplayIndex.ToString();
                }

                // XML-Datei speichern
                doc.Save(xmlPath);
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Restores fill weight and display order for each column that has an entry in
        /// VSettings.xml. Columns without an entry keep their designer values, and a missing file
        /// or node changes nothing. Errors are only logged, without a message box.
        /// </summary>
        public void loadCellSettings()
        {
            string xmlPath;
            if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
            {
                xmlPath = GlobalFile.SysPath + @"VSettings.xml";
            }
            else
            {
                xmlPath = GlobalFile.SysPath + @"\VSettings.xml";
            }

            try
            {
                if (System.IO.File.Exists(xmlPath))
                {
                    XmlDocument doc;
                    doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.Load(xmlPath);
                    var root = doc["ValvoTra_Settings"];
                    if (root != null && root["picList_Settings"] != null)
                    {
                        var mainNode = root["picList_Settings"];
                        foreach (DataGridViewColumn dgcv in dgvPictures.Columns)
                        {
                            var setNode = mainNode[dgcv.Name];
                            if (setNode != null)
                            {
                                if (setNode["Width"] != null)
                                {
                                    // Val reads the leading number of the text as a double, which
                                    // is narrowed to float.
                                    dgcv.FillWeight = (float)Conversion.Val(setNode["Width"].InnerText);
                                }

                                if (setNode["Index"] != null)
                                {
                                    // A DisplayIndex outside the column range makes the grid
                                    // throw. The general catch logs it, and the columns after it
                                    // keep their current order.
                                    dgcv.DisplayIndex = checked((int)Math.Round(Conversion.Val(setNode["Index"].InnerText)));
                                }
                            }
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Deletes the item in the current row. Nothing happens while the main window is missing or
        /// no row is current.
        /// </summary>
        private void LöschenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (GlobalFile.frmMain0 != null)
            {
                if (dgvPictures.CurrentRow != null)
                {
                    if (m_mode == EditingMode.Picture)
                    {
                        // Pic-Number + Pic-Name
                        string nrName = Conversions.ToString(dgvPictures.CurrentRow.Cells["clmNr"].Value + " " + dgvPictures.CurrentRow.Cells["clmName"].Value);
                        GlobalFile.frmMain0.deletePicture(nrName, new EventArgs());
                    }
                    else if (m_mode == EditingMode.Container)
                    {
                        // Val of "007" gives container number 7; the second argument is always
                        // true here.
                        ContainerData.deleteData(checked((int)Math.Round(Conversion.Val(dgvPictures.CurrentRow.Cells["clmNr"].Value))), true);
                    }
                }
            }
        }

        /// <summary>
        /// Opens the modal copy dialog for the current row, passing "Bild" or "Container" by mode.
        /// Exceptions are discarded, and finally disposes the dialog on every path.
        /// </summary>
        private void BildKopierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmCopy fCopy = null;
            try
            {
                if (GlobalFile.frmMain0 != null && dgvPictures.CurrentRow != null)
                {
                    int colNr = dgvPictures.Columns["clmNr"].Index;
                    int pictNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[colNr, dgvPictures.CurrentRow.Index].Value))));
                    if (m_mode == EditingMode.Picture)
                    { 
                        fCopy = new frmCopy("Bild", pictNr);
                        fCopy.ShowDialog();
                    }
                    else if (m_mode == EditingMode.Container)
                    {
                        fCopy = new frmCopy("Container", pictNr);
                        fCopy.ShowDialog();
                    }
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                if (fCopy != null)
                {
                    fCopy.Dispose();
                    fCopy = null;
                }
            }
        }

        /// <summary>
        /// Opens the item first, so the resize acts on it. Picture mode loads the screen and calls
        /// ResizePicture(false); container mode opens the container editor and calls
        /// ResizeContainer. As with a click, nothing happens while a cell is being edited.
        /// </summary>
        private void BildgrößeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (GlobalFile.frmMain0 != null && dgvPictures.CurrentCell != null && !dgvPictures.CurrentCell.IsInEditMode)
            {
                int iColNr = dgvPictures.Columns["clmNr"].Index;
                int pictNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                if (m_mode == EditingMode.Picture)
                {
                    // Bild ausgewählt, Load_Existing_Picture aufrufen
                    GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, pictNr);
                    GlobalFile.frmMain0.ResizePicture(false);
                }
                else if (m_mode == EditingMode.Container)
                {
                    // Bild im Editor öffnen!
                    var conData = new Container(pictNr, false);
                    conData.Edit();
                    GlobalFile.frmMain0.ResizeContainer();
                }
                Activate();
            }
        }

        private void UmbenennenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            startPictureNameEditMode();
        }

        /// <summary>
        /// Unlocks the grid, the name column, the row's name cell and the current cell, because
        /// readonly at any of these levels blocks editing. It then moves to the name cell and edits
        /// there with its text selected. dgvPictures_CellEndEdit locks these again.
        /// </summary>
        private void startPictureNameEditMode()
        {
            if (dgvPictures.CurrentRow != null)
            {
                dgvPictures.ReadOnly = false;
                dgvPictures.Columns["clmName"].ReadOnly = false;
                dgvPictures.CurrentRow.Cells["clmName"].ReadOnly = false;
                dgvPictures.CurrentCell.ReadOnly = false;
                dgvPictures.CurrentCell = dgvPictures.CurrentRow.Cells["clmName"];
                if (dgvPictures.CurrentCell != null)
                    dgvPictures.BeginEdit(true);
            }
        }

        /// <summary>
        /// picNr is the one-based displayed number, so picture 12 is stored in BildNamen[11]. An
        /// open window gets the tab text "Name[012]", with three digits, unlike the four in the
        /// list.
        /// </summary>
        private void changePicName(int picNr, string newName)
        {
            GlobalFile.glbProject.BildNamen[checked(picNr - 1)] = newName;
            var bild = GlobalFile.frmMain0.getLoadedPicture(picNr);
            if (bild != null)
            {
                bild.TabText = newName + "[" + Strings.Format(picNr, "000") + "]";
            }
        }

        /// <summary>
        /// Container numbers index ContainerNames directly, and the window is found under the
        /// negated number, so container 7 is window -7 with the tab text "007 " plus the name.
        /// </summary>
        private void changeContainerName(int nr, string newName)
        {
            GlobalFile.glbProject.ContainerNames[nr] = newName;
            var bild = GlobalFile.frmMain0.getLoadedPicture(checked(nr * -1));
            if (bild != null)
            {
                bild.TabText = Strings.Format(nr, "000") + " " + newName;
            }
        }

        /// <summary>
        /// Runs the picture or container wizard by mode. On OK, the list is rebuilt and the new
        /// number selected; picture mode also loads the new screen first. The wizard is disposed
        /// whether or not it returned OK.
        /// </summary>
        private void PictureNewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (m_mode == EditingMode.Picture)
            {
                // neues Bild Wizard starten
                var wizard = new frmPictureWizard();
                if (wizard.ShowDialog() == DialogResult.OK)
                {
                    GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, wizard.getCreatedPictureNr);
                    AddProjekt2List();
                    setSelected(wizard.getCreatedPictureNr);
                }
                wizard.Dispose();
            }
            else if (m_mode == EditingMode.Container)
            {
                // neuen Container Wizard starten
                var wizard = new frmPictureWizard((byte)1);
                if (wizard.ShowDialog() == DialogResult.OK)
                {
                    var conData = new Container(wizard.getCreatedPictureNr, false);
                    AddContainers2List();
                    setSelected(wizard.getCreatedPictureNr);
                }
                wizard.Dispose();
            }
        }

        /// <summary>
        /// Switches the list and the editor windows between picture and container mode.
        /// </summary>
        public void setEditingMode(EditingMode mode)
        {
            int lastPicNr;
            // EndEdit runs first, so a pending rename is committed through dgvPictures_CellEndEdit
            // while m_mode still has the old mode it needs. A repeated call with the same mode
            // stops after this commit.
            dgvPictures.EndEdit();
            if (m_mode == mode)
            {
                return;
            }

            // The flag is set and the tree hidden while windows are hidden and restored. Both are
            // reset after the switch, where the tree is refreshed once.
            GlobalFile.IgnoreTreeviewFresh = true;
            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = false;
            }

            // Number of the window that was current before the switch, or 0 without a live one.
            // The current picture is then cleared.
            lastPicNr = 0;
            if (GlobalFile.frmMain0.currentPicture != null && !GlobalFile.frmMain0.currentPicture.IsDisposed)
            {
                lastPicNr = GlobalFile.frmMain0.currentPicture.Nr;
            }

            GlobalFile.frmMain0.currentPicture = null;
            m_mode = mode;
            switch (mode)
            {
                case EditingMode.Picture:
                    {
                        GlobalFile.frmMain0.FieldSearchToolStripMenuItem.Enabled = true;
                        GlobalFile.frmMain0.FieldCountToolStripMenuItem.Enabled = true;
                        TabText = GlobalFile.Language.GetString("*PictureList");
                        Text = GlobalFile.Language.GetString("*PictureList");
                        AddProjekt2List();
                        GlobalFile.frmMain0.FieldNumberingToolStripMenuItem.Visible = true;
                        GlobalFile.frmMain0.ContainerListToolStripMenuItem.Checked = false;
                        GlobalFile.frmMain0.PictureListToolStripMenuItem.Checked = true;
                        GlobalFile.frmMain0.Bild_Neu.Image = Resources._32x32_0030_Bild_Neu_1;
                        GlobalFile.frmMain0.Bild_Neu.ToolTipText = GlobalFile.Language.GetString("*tooltips_newPic");
                        GlobalFile.frmMain0.Bild_Liste.Image = Resources.Bild_Liste_32_32;
                        GlobalFile.frmMain0.Bild_Liste.ToolTipText = GlobalFile.Language.GetString("*tooltips_picList");
                        Icon = Icon.FromHandle(Resources.Bild_Liste_16_16.GetHicon());
                        PictureNewToolStripMenuItem.Image = Resources.Bild_Liste_16_16;
                        // lastPicNr is the window that was current in container mode, kept so the
                        // next switch to container mode can reactivate it.
                        _activeCntrNr = lastPicNr;
                        // Despite its name, this list collects the windows with Nr > 0, the
                        // picture windows, which are restored below. The windows with Nr <= 0 are
                        // hidden, and their dock state is saved first.
                        var containerList = new List<FrmBild>();
                        int numberOfPictures = 0;
                        foreach (var form in GlobalFile.frmMain0.dockPanel.Contents)
                        {
                            if (form is FrmBild)
                            {
                                var bild = (FrmBild)form;
                                if (bild.Nr <= 0) // Container-Window
                                {
                                    // Counts the container windows that were hidden; only when
                                    // there is at least one is their data refreshed.
                                    numberOfPictures = checked(numberOfPictures + 1);
                                    // für Wiederherstellung des Ursprungszustandes merken
                                    bild.DockStateBeforeModeChange = bild.DockState;
                                    bild.DockState = DockState.Hidden;
                                }
                                else
                                {
                                    containerList.Add(bild);
                                }
                            }
                        }

                        if (numberOfPictures > 0)
                        {
                            foreach (var curForm in GlobalFile.frmMain0.dockPanel.Contents)
                            {
                                if (curForm is FrmBild)
                                {
                                    var curPic = (FrmBild)curForm;
                                    if (curPic.Nr <= 0)
                                    {
                                        // Container windows have negative numbers, so a window
                                        // with Nr -4 refreshes container 4. The loop visits every
                                        // content of the dock panel, hidden windows included.
                                        ValvoTra.Container.refreshData(checked(curPic.Nr * -1), curPic);
                                    }
                                }
                            }
                        }

                        // The field explorer is emptied and the properties window is given a null
                        // field, so nothing from the previous mode stays on show.
                        if (GlobalFile.frmFeldExplorer0 != null)
                        {
                            GlobalFile.frmFeldExplorer0.dgvFields.Rows.Clear();
                        }

                        if (GlobalFile.frmProperties0 != null)
                        {
                            Feld noFeld = null;
                            GlobalFile.frmProperties0.SetProperties(ref noFeld);
                        }

                        // Fenster wiederherstellen
                        foreach (var form in containerList)
                        {
                            form.DockState = form.DockStateBeforeModeChange;
                        }

                        containerList.Clear();
                        containerList = null;

                        // da die Größe aller Form-Elemente auf dem Bild geändert wurde,
                        // muss das Bild aktualisiert werden.
                        FrmBild picToActivate = null;
                        // Every Container control on every window is added to loadedContainers
                        // once, with its current width and height, and is then repainted.
                        foreach (var form in GlobalFile.frmMain0.dockPanel.Contents)
                        {
                            if (form is FrmBild)
                            {
                                foreach (var cont in ((FrmBild)form).MyPicture.Controls)
                                {
                                    if (cont is Container)
                                    {
                                        var mCont = (Container)cont;
                                        int number = mCont.Nummer;
                                        bool found = false;
                                        // Prüfen, ob der Container schon irgendwo in der Anzeige ist, 
                                        // falls er irgendwo dargestellt wird, wird beim Speichern
                                        // auf dem Arbeitsspeicher nicht vergessen.
                                        foreach (var cp in GlobalFile.glbProject.loadedContainers)
                                        {
                                            if (cp.ContainerNr == number)
                                            {
                                                found = true;
                                                break;
                                            }
                                        }

                                        if (!found)
                                        {
                                            GlobalFile.glbProject.loadedContainers.Add(new ContainerData(number, mCont.Width, mCont.Height));
                                        }

                                        mCont.Invalidate();
                                    }
                                }

                                // Remembers the screen that was active before the last switch to
                                // container mode; it is reactivated after the scan.
                                if (picToActivate == null && ((FrmBild)form).Nr == _activePicNr)
                                {
                                    picToActivate = (FrmBild)form;
                                }
                            }
                        }

                        // Nothing is reactivated when no window has the stored number.
                        if (picToActivate != null)
                        {
                            // Bild wieder markieren
                            picToActivate.Activate();
                            picToActivate.SetActive();
                        }

                        break;
                    }

                case EditingMode.Container:
                    {
                        // Mirror of the picture branch. Field search and field count are disabled,
                        // the list is rebuilt from the container bitmaps, and the toolbar and menu
                        // show container icons. The current window's number is kept in
                        // _activePicNr for the way back.
                        GlobalFile.frmMain0.FieldSearchToolStripMenuItem.Enabled = false;
                        GlobalFile.frmMain0.FieldCountToolStripMenuItem.Enabled = false;
                        TabText = GlobalFile.Language.GetString("*ContainerList");
                        Text = GlobalFile.Language.GetString("*ContainerList");
                        AddContainers2List();
                        GlobalFile.frmMain0.FieldNumberingToolStripMenuItem.Visible = false;
                        GlobalFile.frmMain0.ContainerListToolStripMenuItem.Checked = true;
                        GlobalFile.frmMain0.PictureListToolStripMenuItem.Checked = false;
                        GlobalFile.frmMain0.Bild_Neu.Image = Resources._32x32_Container_Neu;
                        GlobalFile.frmMain0.Bild_Neu.ToolTipText = GlobalFile.Language.GetString("*tooltips_newContainer");
                        GlobalFile.frmMain0.Bild_Liste.Image = Resources.Container_Liste_32_32;
                        GlobalFile.frmMain0.Bild_Liste.ToolTipText = GlobalFile.Language.GetString("*tooltips_cntrList");
                        Icon = Icon.FromHandle(Resources.Container_Liste_16_16.GetHicon());
                        PictureNewToolStripMenuItem.Image = Resources.Container_Neu_16_16;
                        // Despite its name, this list collects the windows with Nr <= 0, the
                        // container windows, which are restored below. The windows with Nr > 0 are
                        // hidden, and their dock state is saved first.
                        var pictList = new List<FrmBild>();
                        _activePicNr = lastPicNr;
                        foreach (var form in GlobalFile.frmMain0.dockPanel.Contents)
                        {
                            if (form is FrmBild)
                            {
                                var bild = (FrmBild)form;
                                if (bild.Nr > 0)
                                {
                                    // für Wiederherstellung des Ursprungszustandes merken
                                    bild.DockStateBeforeModeChange = bild.DockState;
                                    bild.DockState = DockState.Hidden;
                                }
                                else
                                {
                                    pictList.Add(bild);
                                }
                            }
                        }

                        if (GlobalFile.frmFeldExplorer0 != null)
                        {
                            GlobalFile.frmFeldExplorer0.dgvFields.Rows.Clear();
                        }

                        if (GlobalFile.frmProperties0 != null)
                        {
                            Feld noFeld = null;
                            GlobalFile.frmProperties0.SetProperties(ref noFeld);
                        }

                        // Fenster wiederherstellen
                        foreach (var form in pictList)
                        {
                            form.DockState = form.DockStateBeforeModeChange;
                        }

                        pictList.Clear();
                        pictList = null;
                        // Reactivates the first window whose number equals _activeCntrNr. Unlike
                        // the picture branch, there is no data refresh and no loadedContainers
                        // scan in this direction.
                        foreach (var frm in GlobalFile.frmMain0.dockPanel.Contents)
                        {
                            // Bild wieder markieren
                            if (frm is FrmBild && ((FrmBild)frm).Nr == _activeCntrNr)
                            {
                                ((FrmBild)frm).Activate();
                                ((FrmBild)frm).SetActive();
                                break;
                            }
                        }

                        break;
                    }
            }
            // Tree updates are allowed again, the tree is refreshed once for the new mode and only
            // then made visible.
            GlobalFile.IgnoreTreeviewFresh = false;
            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }

            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                GlobalFile.frm_ProjectTreeview0.TreeView2.Visible = true;
            }
        }

        /// <summary>
        /// Read by setSelected through the global list instance to choose between picture and
        /// container numbers.
        /// </summary>
        public EditingMode CurrentMode
        {
            get
            {
                return m_mode;
            }
        }

        /// <summary>
        /// Toggles between the two modes; any other mode value leaves it unchanged.
        /// </summary>
        private void SwitchModeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (m_mode == EditingMode.Picture)
            {
                setEditingMode(EditingMode.Container);
            }
            else if (m_mode == EditingMode.Container)
            {
                setEditingMode(EditingMode.Picture);
            }
        }

        /// <summary>
        /// Enter opens the selected entry like a click, F2 starts a rename. Enter does nothing
        /// when there is no current row.
        /// </summary>
        private void dgvPictures_KeyDown(object sender, KeyEventArgs e)
        {
            // e.Handled is set before the row check, so an Enter without a current row is still
            // marked as handled by this handler.
            if (e.KeyCode == Keys.Return)
            {
                e.Handled = true;
                if (dgvPictures.CurrentRow == null)
                    return;
                int iColNr = dgvPictures.Columns["clmNr"].Index;
                int pictureNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                if (m_mode == EditingMode.Picture)
                {
                    // Bild ausgewählt, Load_Existing_Picture aufrufen
                    GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, pictureNr);
                }
                else if (m_mode == EditingMode.Container)
                {
                    // Bild im Editor öffnen!
                    var conData = new Container(pictureNr, false);
                    conData.Edit();
                }
                // Focus is used here where the click handler calls Activate.
                Focus();
            }
            else if (e.KeyCode == Keys.F2)
            {
                // F2 starts the same rename as the menu entry and the double-click.
                startPictureNameEditMode();
                e.Handled = true;
            }
        }

        /// <summary>
        /// Home and End are caught at form level, before the grid moves to the first or last row.
        /// When no cell is being edited they first start a rename, and then the caret is placed.
        /// Returning true keeps the grid from also handling the key.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (keyData == Keys.End || keyData == Keys.Home)
            {
                if (dgvPictures.CurrentCell != null && !dgvPictures.CurrentCell.IsInEditMode)
                {
                    // Name editieren
                    startPictureNameEditMode();
                }
                SetTextBoxEditingControlCaret(keyData);
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// Places the caret in the name text box that is being edited. End gives "Pump"
        /// SelectionStart 4, Home gives 0, and length 0 removes the full selection that
        /// BeginEdit(true) made. Any other state or editing control type is left alone.
        /// </summary>
        private void SetTextBoxEditingControlCaret(Keys k)
        {
            switch (k)
            {
                case Keys.End:
                    {
                        if (dgvPictures.CurrentCell != null && dgvPictures.CurrentCell.IsInEditMode)
                        {
                            if (dgvPictures.EditingControl != null && dgvPictures.EditingControl is DataGridViewTextBoxEditingControl)
                            {
                                var dgvtb = (DataGridViewTextBoxEditingControl)dgvPictures.EditingControl;
                                dgvtb.SelectionStart = dgvtb.Text.Length;
                                dgvtb.SelectionLength = 0;
                                dgvtb = null;
                            }
                        }

                        break;
                    }

                case Keys.Home:
                    {
                        if (dgvPictures.CurrentCell != null && dgvPictures.CurrentCell.IsInEditMode)
                        {
                            if (dgvPictures.EditingControl != null && dgvPictures.EditingControl is DataGridViewTextBoxEditingControl)
                            {
                                var dgvtb = (DataGridViewTextBoxEditingControl)dgvPictures.EditingControl;
                                dgvtb.SelectionStart = 0;
                                dgvtb.SelectionLength = 0;
                                dgvtb = null;
                            }
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// On a right click, enables the item-specific entries only over a data cell, makes that
        /// cell current, sets the mode-dependent texts and shows the menu at the pointer. The
        /// form's and the grid's coordinates match because the grid fills the form from (0, 0).
        /// </summary>
        private void dgvPictures_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                Point cl = PointToClient(Cursor.Position);
                var hit = dgvPictures.HitTest(cl.X, cl.Y);
                var cell = conDeleteRename;
                if (hit.Equals(DataGridView.HitTestInfo.Nowhere))
                {
                    // Rename, delete, copy and resize need a row. New, switch mode and the address
                    // entry are not changed here.
                    cell.Items["UmbenennenToolStripMenuItem"].Enabled = false;
                    cell.Items["LöschenToolStripMenuItem"].Enabled = false;
                    cell.Items["BildKopierenToolStripMenuItem"].Enabled = false;
                    cell.Items["BildgrößeToolStripMenuItem"].Enabled = false;
                }
                else
                {
                    cell.Items["UmbenennenToolStripMenuItem"].Enabled = hit.ColumnIndex > -1 && hit.RowIndex > -1;
                    cell.Items["LöschenToolStripMenuItem"].Enabled = hit.ColumnIndex > -1 && hit.RowIndex > -1;
                    cell.Items["BildKopierenToolStripMenuItem"].Enabled = hit.ColumnIndex > -1 && hit.RowIndex > -1;
                    cell.Items["BildgrößeToolStripMenuItem"].Enabled = hit.ColumnIndex > -1 && hit.RowIndex > -1;
                    if (hit.ColumnIndex > -1 && hit.RowIndex > -1)
                    {
                        // Making the clicked cell current is what lets the menu handlers act on
                        // the row under the pointer instead of the row selected before.
                        dgvPictures.CurrentCell = dgvPictures[hit.ColumnIndex, hit.RowIndex];
                    }
                }
                switch (m_mode)
                {
                    case EditingMode.Picture:
                        // These texts are set at each opening, so the two entries follow the
                        // current mode.
                        conDeleteRename.Items["PictureNewToolStripMenuItem"].Text = GlobalFile.Language.GetString("*Picture_New");
                        conDeleteRename.Items["SwitchModeToolStripMenuItem"].Text = GlobalFile.Language.GetString("*Picture_SwitchMode");
                        break;
                    case EditingMode.Container:
                        conDeleteRename.Items["PictureNewToolStripMenuItem"].Text = GlobalFile.Language.GetString("*Container_New");
                        conDeleteRename.Items["SwitchModeToolStripMenuItem"].Text = GlobalFile.Language.GetString("*Container_SwitchMode");
                        break;
                }
                // Show with the grid as owner takes coordinates relative to the grid, which equal
                // the form's client coordinates here.
                conDeleteRename.Show(dgvPictures, PointToClient(Cursor.Position));
            }
        }

        /// <summary>
        /// Removes the hover colour from the row when its rename starts.
        /// </summary>
        private void dgvPictures_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (e.RowIndex > -1 && e.ColumnIndex > -1)
            {
                ((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = ((DataGridView)sender).DefaultCellStyle;
            }
        }

        /// <summary>
        /// Replaces the whole row style, so entering a row also hides an IntelliVDF marking on it.
        /// </summary>
        private void dgvPictures_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex > -1 && e.ColumnIndex > -1)
            {
                ((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = _MouseOverCellStyle;
            }
        }

        /// <summary>
        /// Gives the row the grid's default style when the mouse leaves, which leaves an IntelliVDF
        /// marking removed as well.
        /// </summary>
        private void dgvPictures_CellMouseLeave(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex > -1 && e.ColumnIndex > -1)
            {
                ((DataGridView)sender).Rows[e.RowIndex].DefaultCellStyle = ((DataGridView)sender).DefaultCellStyle;
            }
        }

        /// <summary>
        /// Without a project path, every menu entry except the separators is disabled before the
        /// menu appears.
        /// </summary>
        private void conDeleteRename_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (GlobalFile.glbProject.Path == null)
            {
                foreach (var change in conDeleteRename.Items)
                {
                    if (!(change is ToolStripSeparator))
                    {
                        ((ToolStripItem)change).Enabled = false;
                    }
                }
            }
        }
        /// <summary>
        /// Opens a non-modal frmPVQuerVerweis window for the current row's number in either mode.
        /// Exceptions are discarded.
        /// </summary>
        private void ToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            try
            {
                if (GlobalFile.frmMain0 != null && dgvPictures.CurrentRow != null)
                {
                    int iColNr = dgvPictures.Columns["clmNr"].Index;
                    int pictNr = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(dgvPictures[iColNr, dgvPictures.CurrentRow.Index].Value))));
                    var xform = new frmPVQuerVerweis(pictNr);
                    xform.Show();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Subscribed through the dgvPictures property but has no body; clicks on cells are handled
        /// by dgvPictures_CellClick.
        /// </summary>
        private void dgvPictures_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }
    }
}
