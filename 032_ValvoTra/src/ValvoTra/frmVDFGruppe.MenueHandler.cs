/*
 * Menu, context-menu and keyboard handlers for the group form. They open the import browsers and
 * editor windows kept by GlobalFile, and they read and change the shared VDF_Backup array, indexed
 * as [group row, entry row] with 256 entries per group in the loops here. They also keep
 * GroupNames_Backup in step with column 0 of the group grid dgvGroups. Copying group contents
 * takes two steps: CopyGruppeClipboard only records source rows in ClipboardGruppeSelected or
 * ClipboardGruppe, and PasteGruppeClipboard later copies those groups in VDF_Backup to the current
 * row. Group names use the system text clipboard instead, as CR LF separated lines. After group
 * contents change, the handlers call GruppenChange, ColorizeGroup and setGroupColors(-1), in that
 * order, to refresh the display.
 */
using System;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
	public partial class frmVDFGruppe {

        //Beckhoff 

        private void FrmVDFGruppeBeckhofToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            GlobalFile.Show_Beckhoff_Online_ITEMS() ;
        }

        //------------------------
        //System
        private void SearchToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // Any exception while creating or showing the search window is swallowed, so the menu
            // entry then does nothing visible.
            try
            {
                // Only one search window is kept at a time. A new one is built only when none
                // exists yet or the previous one was closed and disposed; otherwise the click
                // neither creates nor brings forward a window.
                if (m_searchWindow == null || m_searchWindow.IsDisposed)
                {
                    // The detail grid is passed to frmSearch by reference through a local
                    // variable, and whatever the constructor leaves in that local is written back
                    // to Gruppe_Einzel.
                    DataGridView searchGrid = Gruppe_Einzel;
                    frmSearch searchWindow = new frmSearch(ref searchGrid, true);
                    Gruppe_Einzel = searchGrid;
                    m_searchWindow = searchWindow;



                    // The title names the current group by its row index, joining two localized
                    // strings, so group row 5 gives "<search> (<group> 5)". Without a current cell
                    // the window keeps its default title.
                    if (dgvGroups.CurrentCell != null)
                    {
                        m_searchWindow.SetTitle(GlobalFile.Language.GetString("*frmSearch") + " (" + GlobalFile.Language.GetString("*VDFGruppe") + " " + dgvGroups.CurrentCell.RowIndex + ")");
                    }

                    // Searching starts in column 0 of Gruppe_Einzel, the column whose text the
                    // text-exchange handler below rewrites.
                    m_searchWindow.SearchColumn = 0;
                    m_searchWindow.Show();
                }
            }

            catch (Exception ex)
            {
            }
        }


        /// <summary>
        /// Runs each time the import menu is about to open, so the two database entries reflect the
        /// project's connections and version at that moment rather than when the form was built.
        /// </summary>
        private void ImportierenToolStripMenuItem_DropDownOpening(object sender, System.EventArgs e)
        {
            // A null connection collection and an empty one lead to the same result: both database
            // entries disabled.
            if (GlobalFile.glbProject.dbConnections != null)
            {
                if (GlobalFile.glbProject.dbConnections.Count > 0)
                {
                    // The database import entries are enabled only when the project has at least
                    // one database connection and one of these three CALROZO versions. In every other
                    // case both entries are disabled.
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server)
                    {
                        FrmVDFGruppeDatabaseToolStripMenuItem.Enabled = true;
                        DatabaseToolStripMenuItem.Enabled = true;
                    }
                    else
                    {
                        FrmVDFGruppeDatabaseToolStripMenuItem.Enabled = false;
                        DatabaseToolStripMenuItem.Enabled = false;
                    }
                }
                else
                {
                    FrmVDFGruppeDatabaseToolStripMenuItem.Enabled = false;
                    DatabaseToolStripMenuItem.Enabled = false;
                }
            }
            else
            {
                FrmVDFGruppeDatabaseToolStripMenuItem.Enabled = false;
                DatabaseToolStripMenuItem.Enabled = false;
            }
        }

        private void FrmVDFGruppeKNXToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            GlobalFile.Show_KNX_Projekt_Import();
        }

        /// <summary>
        /// Works on whichever DataGridView raised the event, not only Gruppe_Einzel. The selection
        /// background becomes the system highlight color while the grid has focus and light gray
        /// otherwise, so an unfocused grid shows its selection dimmed.
        /// </summary>
        private void Gruppe_Einzel_GotFocus(object sender, System.EventArgs e)
        {
            DataGridView MeinDGV = null;
            try
            {
                if (sender != null)
                {
                    if (sender is DataGridView)
                    {
                        MeinDGV = (DataGridView)sender;
                        if (MeinDGV.Focused)
                        {
                            MeinDGV.DefaultCellStyle.SelectionBackColor = SystemColors.Highlight;
                        }
                        else
                        {
                            MeinDGV.DefaultCellStyle.SelectionBackColor = Color.LightGray;

                        }

                        // Only the current cell is invalidated to repaint it with the new color;
                        // any exception in this handler is written to the error log instead of
                        // being shown.
                        MeinDGV.InvalidateCell(MeinDGV.CurrentCell);
                    }
                }
            }
            catch (Exception excep)
            {
                GlobalFile.WriteToErrorLog(excep.ToString());
                MeinDGV = null;
            }
        }


        /// <summary>
        /// The explicit values 0 through 8 tie each type to a fixed integer, so inserting a member
        /// must not shift the numbers of the existing ones.
        /// </summary>
        public enum struct_VarTyp
        {
            VDF_Absolut = 0,
            VDF_Bool = 1,
            VDF_Byte = 2,
            VDF_INT = 3,
            VDF_DINT = 4,
            VDF_Real = 5,
            VDF_String = 6,
            VDF_Word = 7,
            VDF_ARRAY_INT = 8

        }

        /// <summary>
        /// Numbers the ten fields from 0 to 9 in a fixed order; reordering the members changes
        /// every value after the moved one.
        /// </summary>
        public enum struct_VDF
        {
            Globalnamen = 0,
            Vartyp = 1,
            Kanal = 2,
            Stationsnummer = 3,
            Datenbereich = 4,
            Offset = 5,
            Anzahl = 6,
            Modus = 7,
            Intervall = 8,
            Vorgabe = 9
        }
        private void FBToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // A tFBNR of -1 ends the handler before any editor window is touched.
            if (tFBNR == -1)
                return;
            // The editor comes from frm_FB_EDITOR.getInstance rather than a new form, and the
            // current rows are passed through FB_PV before it is shown.
            frm_FB_EDITOR FB_EDITORFENSTER = frm_FB_EDITOR.getInstance();
            FB_EDITORFENSTER.ShowInTaskbar = true;

            // The checked casts throw OverflowException for a row index above 32767, and a missing
            // current cell in either grid throws before the editor is shown.
            FB_PV.GR = checked((Int16)dgvGroups.CurrentCell.RowIndex);
            FB_EDITORFENSTER.Temp_FBNR = tFBNR;
            FB_PV.PV = checked((Int16)Gruppe_Einzel.CurrentCell.RowIndex);
            FB_EDITORFENSTER.Show();
            FB_EDITORFENSTER.BringToFront();
            // The block is loaded after the window is shown and brought to front, using the same
            // number already stored in Temp_FBNR.
            FB_EDITORFENSTER.FB_ShowFB(tFBNR);
        }

        private void PVQuerverweisToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Both grids need a current cell. If either is missing, the exception is caught
                // and no cross-reference window opens.
                int GruppeNR = dgvGroups.CurrentCell.RowIndex;
                int PVNR = Gruppe_Einzel.CurrentCell.RowIndex;
                frmPVQuerVerweis f = new frmPVQuerVerweis(GruppeNR, PVNR);
                f.Show();
            }
            catch (Exception ex)
            {
                return;
            }
        }

        /// <summary>
        /// Double-clicking an entry opens its function block only when exactly one cell is
        /// selected, a group is current and that entry's FB value in VDF_Backup is nonzero.
        /// Otherwise nothing happens.
        /// </summary>
        private void Gruppe_Einzel_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if(Gruppe_Einzel.SelectedCells != null && Gruppe_Einzel.SelectedCells.Count == 1)
            {
                if(dgvGroups.CurrentCell != null)
                {
                    int dgvIndex = dgvGroups.CurrentCell.RowIndex;
                    // The entry row comes from CurrentRow and the group row from CurrentCell;
                    // together they index VDF_Backup as [group, entry].
                    int GroupIndex = Gruppe_Einzel.CurrentRow.Index;

                    if(VDF_Backup[dgvIndex, GroupIndex].FB != 0)
                    {
                        tFBNR = VDF_Backup[dgvIndex, GroupIndex].FB;
                        // The menu handler is reused with null arguments. It reads neither sender
                        // nor e, only tFBNR and the two current cells.
                        FBToolStripMenuItem_Click(null, null);
                    }
                }
                
            }
        }

        /// <summary>
        /// The import dialog starts from the last import source kept in GlobalFile.OldGroup2Import;
        /// when that is null or empty, it starts from the current project file. On OK the chosen
        /// project is remembered for the next import and importGroup receives the project and
        /// group. The dialog is disposed explicitly because forms shown with ShowDialog are not
        /// disposed when they close.
        /// </summary>
        private void FrmVDFGruppebtnImportGroupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmImportGroup frmImport = null;
            if (GlobalFile.OldGroup2Import != null)
            {
                if (GlobalFile.OldGroup2Import != "")
                {
                    frmImport = new frmImportGroup(GlobalFile.OldGroup2Import);
                }
                else
                {
                    frmImport = new frmImportGroup(GlobalFile.glbProject.Filename);
                }
            }
            else
            {
                frmImport = new frmImportGroup(GlobalFile.glbProject.Filename);
            }
            
            if (frmImport.ShowDialog() == DialogResult.OK)
            {
                GlobalFile.OldGroup2Import = frmImport.Projekt;
                importGroup(frmImport.Projekt, frmImport.Gruppe);
            }
            frmImport.Dispose();
        }

        private void FBEDITORNEUAnlegenToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // Uses the same setup as opening an existing block, but Temp_FBNR is set to -1 and
            // FB_Neu starts a new block instead of loading one with FB_ShowFB.
            frm_FB_EDITOR FB_EDITOR = frm_FB_EDITOR.getInstance();

            FB_EDITOR.ShowInTaskbar = true;

            FB_PV.GR = checked((Int16)dgvGroups.CurrentCell.RowIndex);
            FB_EDITOR.Temp_FBNR = -1;
            FB_PV.PV = checked((Int16)Gruppe_Einzel.CurrentCell.RowIndex);
            FB_EDITOR.Show();
            FB_EDITOR.BringToFront();


            // The new block's template is the current entry's record from VDF_Backup, with Anzahl
            // set to 1 before it is handed to FB_Neu.
            PV_Struct VDFMitPV = new PV_Struct();

            VDFMitPV = VDF_Backup[FB_PV.GR, FB_PV.PV];
            VDFMitPV.Anzahl = 1;

            FB_EDITOR.FB_Neu(VDFMitPV);
        }

        private void FrmVDFGruppeExportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The three backup arrays go to the dialog by reference. After it closes, the group
            // names are taken back whatever DialogResult it returned.
            frmImportExportDialog xls = new frmImportExportDialog(ImExDialogMode.ExportVDFExcel, ref VDF_Backup, ref GroupNames_Backup, ref Reserved_Backup);
            xls.ShowDialog();
            
            GroupNames_Backup = xls.GroupNames_Bu;
        }

        private void FrmVDFGruppeImportXLSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Import only applies on OK. Entries are copied into the existing VDF_Backup array
            // first, then names and reservations are replaced. The visible group is refilled from
            // the new data, and only after that are the data saved, updated and all group colors
            // recomputed.
            frmImportExportDialog xls = new frmImportExportDialog(ImExDialogMode.ImportVDFExcel, ref VDF_Backup, ref GroupNames_Backup, ref Reserved_Backup);
            if (xls.ShowDialog()== DialogResult.OK)
            {
                // The bounds 0 and 255 are both inclusive, so all 256 groups times 256 entries,
                // 65,536 records, are copied.
                CopyChangedGroups(ref VDF_Backup, xls.VDFReturn, 0, 255);

                //Gruppennamen wurden auch eingelesen ...
                GroupNames_Backup = xls.GroupNames_Bu;
                //Reservierung
                Reserved_Backup = xls.Reserved_Bu;

                if(dgvGroups.CurrentCell != null)
                {
                    FillGruppe(dgvGroups.CurrentCell.RowIndex);
                }

                

                SaveVDF();
                UpdateData();
                setGroupColors(-1);
            }
        }

        /// <summary>
        /// Copies record by record into the existing target array, so the array itself is kept.
        /// Group bounds are inclusive: StartGruppe 2 and EndGruppe 3 copy groups 2 and 3. Both
        /// arrays need at least EndGruppe + 1 groups and 256 entries per group, or the loop throws
        /// IndexOutOfRangeException partway through.
        /// </summary>
        private void CopyChangedGroups(ref PV_Struct[,] target, PV_Struct[,] source, int StartGruppe, int EndGruppe)
        {
            for (int iGroup = StartGruppe; iGroup <= EndGruppe; iGroup++)
            {
                for (int SwitchNR = 0; SwitchNR <= 255; SwitchNR++)
                {
                    target[iGroup, SwitchNR] = source[iGroup, SwitchNR];
                }
            }
        }

        

        private void FrmVDFGruppeBACnetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.Show_BACNET_Projekt_Import();
        }

        private void FrmVDFGruppeOPCUABrowserToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.Show_OPC_UA_ITEM_Browser();
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            ActualPV = ActualPV;
        }

        private void FrmVDFGruppeSNMPToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.Show_SNMP_Projekt_Import();
        }

        private void FrmZUMTOBELRESTBToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.Show_Zumtobel_Rest_Projekt_Import();
        }

        private void FrmRDLCBrowserToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GlobalFile.Show_RDLC_Projekt_Import();
        }

        /// <summary>
        /// Public refresh: it reloads the RDLC address list and recolors the groups, but only while
        /// the form is visible. Any failure is ignored, so the list and colors can stay as they
        /// were.
        /// </summary>
        public void RDLC_After()
        {
            if (this.Visible)
            {
                try
                {
                    this.lstRDLC = GlobalFile.Get_RDLC_PV_ADRESSES() ;
                    ColorizeGroup() ;
                    setGroupColors(-1) ;
                }
                catch (Exception ex)
                {
                }
            }
        }
        /// <summary>
        /// Control is read from the current keyboard state through Control.ModifierKeys, and Alt
        /// from the event. Ctrl alone works on group names through the text clipboard; Ctrl+Alt
        /// works on group contents through the internal copy list. Shift+Insert pastes a name,
        /// Shift+Alt+Insert pastes a group, and plain Delete resets names. Control is tested first,
        /// so Ctrl+Shift+V pastes a name.
        /// </summary>
        private void dgvGroups_KeyDown(object sender, KeyEventArgs e)
        {
            if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
            {
                //Strg gedrückt
                if (!e.Alt)
                {
                    if (e.KeyCode == Keys.C | e.KeyCode == Keys.Insert)
                    {
                        //kopieren
                        CopyGroupName((DataGridView)sender);
                        e.Handled = true;
                    }

                    if (e.KeyCode == Keys.V)
                    {
                        //einfügen
                        PasteGroupName((DataGridView)sender);
                        e.Handled = true;
                    }

                    // Ctrl+X resets the names here without first putting them on the clipboard.
                    if (e.KeyCode == Keys.X | e.KeyCode == Keys.Delete)
                    {
                        //löschen
                        ResetGroupName((DataGridView)sender);
                        e.Handled = true;
                    }
                }
                else
                {
                    if (e.KeyCode == Keys.C | e.KeyCode == Keys.Insert)
                    {
                        //kopieren
                        CopyGruppeClipboard(sender);
                        e.Handled = true;
                    }

                    if (e.KeyCode == Keys.V)
                    {
                        PasteGruppeClipboard(sender);
                        e.Handled = true;
                    }

                    // Ctrl+Alt+X and Ctrl+Alt+Delete clear the stored contents of the groups as
                    // well as their names.
                    if (e.KeyCode == Keys.X | e.KeyCode == Keys.Delete)
                    {
                        //löschen
                        ClearGruppeJetzt(sender);
                        e.Handled = true;
                    }
                }
            }
            else if ((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                if (e.KeyCode == Keys.Insert)
                {
                    //einfügen
                    if (!e.Alt)
                    {
                        //Text
                        if (((DataGridView)sender).CurrentRow != null)
                        {
                            // einfügen
                            PasteGroupName((DataGridView)sender);
                            e.Handled = true;
                        }
                    }
                    else
                    {
                        //Gruppe kopieren ...
                        PasteGruppeClipboard(sender);
                        e.Handled = true;
                    }
                }
            }
            else
            {
                if (e.KeyCode == Keys.Delete)
                {
                    ResetGroupName((DataGridView)sender);
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Nothing is copied yet; the method only records the source rows. Selected rows go into
        /// ClipboardGruppeSelected, with each row index as both key and value. With no selection,
        /// the list is emptied and only the current row number is kept in ClipboardGruppe. Pasting
        /// prefers the list whenever it is not empty.
        /// </summary>
        private void CopyGruppeClipboard(object Sender)
        {
            if (((DataGridView)Sender).SelectedRows != null)
            {
                if (((DataGridView)Sender).SelectedRows.Count > 0)
                {
                    ClipboardGruppeSelected.Clear();

                    foreach (DataGridViewRow MeineZeile in ((DataGridView)Sender).SelectedRows)
                    {
                        ClipboardGruppeSelected.Add(MeineZeile.Index, MeineZeile.Index);
                    }
                }
                else
                {
                    if (((DataGridView)Sender).CurrentRow != null)
                    {
                        ClipboardGruppeSelected.Clear();
                        int GruppeNR = ((DataGridView)Sender).CurrentRow.Index;
                        ClipboardGruppe = GruppeNR;
                    }
                }
            }
        }

        /// <summary>
        /// Pastes the recorded groups at the current row, copying VDF_Backup contents and the grid
        /// name of each one. Several groups keep their offsets from the first entry. For example,
        /// copying rows 3, 4 and 5 to row 10 runs backwards, 5 to 12, 4 to 11, then 3 to 10, and
        /// any target past the last grid row is skipped.
        /// </summary>
        private void PasteGruppeClipboard(object Sender)
        {
            if (((DataGridView)Sender).CurrentRow != null)
            {
                if (ClipboardGruppeSelected.Count > 0)
                {
                    //einfügen von mehreren
                    if (((DataGridView)Sender).CurrentRow.Index > -1)
                    {
                        int GroupStart = ((DataGridView)Sender).CurrentRow.Index;
                        // Groups are pasted in the list's stored order, or in reverse order when the
                        // target lies after the source. The first entry is the anchor that lands on
                        // the current row.
                        int TakeStartInt = ClipboardGruppeSelected.Values[0];
                        // The backward order matters when source and target overlap. Pasting 3..5
                        // at row 4 runs 5 to 6, 4 to 5, then 3 to 4, so each source is read before
                        // it is overwritten; running forwards would copy group 3 into every row.
                        bool Rueckwaerts = GroupStart > TakeStartInt;
                        for (int iLauf = 0; iLauf <= ClipboardGruppeSelected.Count - 1; iLauf++)
                        {
                            int iNr = Rueckwaerts ? ClipboardGruppeSelected.Count - 1 - iLauf : iLauf;
                            int CopyFrom = ClipboardGruppeSelected.Values[iNr];
                            // Gaps are kept: rows 3 and 7 pasted at row 10 land on rows 10 and 14.
                            int CopyTo = CopyFrom - TakeStartInt + GroupStart;
                            if (CopyTo > ((DataGridView)Sender).RowCount - 1)
                            {
                                continue;
                            }

                            CopyGruppe(ref VDF_Backup, CopyFrom, CopyTo);

                            string GruppenName = "";
                            GruppenName = ((DataGridView)Sender)[0, CopyFrom].Value.ToString();
                            ((DataGridView)Sender)[0, CopyTo].Value = GruppenName;
                        }
                    }
                }
                else
                {
                    // Single-group paste needs a recorded group, ClipboardGruppe above -1, and is
                    // skipped when the current row is the source row itself.
                    if (ClipboardGruppe > -1)
                    {
                        if ((((DataGridView)Sender).CurrentRow.Index > -1) && ((DataGridView)Sender).CurrentRow.Index != ClipboardGruppe)
                        {
                            CopyGruppe(ref VDF_Backup, ClipboardGruppe, ((DataGridView)Sender).CurrentRow.Index);
                            //Name auch copieren ...

                            string GruppenName = "";
                            GruppenName = ((DataGridView)Sender)[0, ClipboardGruppe].Value.ToString();
                            ((DataGridView)Sender)[0, ((DataGridView)Sender).CurrentCell.RowIndex].Value = GruppenName;
                        }
                    }
                }
                // The refresh runs even when nothing was pasted, for example when no group was
                // recorded.
                GruppenChange(((DataGridView)Sender).CurrentCell.RowIndex);

                ColorizeGroup();
                setGroupColors(-1);
            }
        }

        /// <summary>
        /// Clears the selected groups, or the current group when none is selected. For each one it
        /// empties the VDF_Backup contents, the grid name and GroupNames_Backup. Clearing a
        /// selection also empties ClipboardGruppeSelected, so a previously copied group set is
        /// dropped, while ClipboardGruppe is kept.
        /// </summary>
        private void ClearGruppeJetzt(object Sender)
        {
            if (((DataGridView)Sender).SelectedRows != null)
            {
                if (((DataGridView)Sender).SelectedRows.Count > 0)
                {
                    ClipboardGruppeSelected.Clear();

                    foreach (DataGridViewRow MeineZeile in ((DataGridView)Sender).SelectedRows)
                    {
                        ClearGruppe(ref VDF_Backup, MeineZeile.Index);
                        MeineZeile.Cells[0].Value = "";
                        GroupNames_Backup[MeineZeile.Index] = "";
                    }

                    GruppenChange(((DataGridView)Sender).CurrentCell.RowIndex);
                    ColorizeGroup();
                    setGroupColors(-1);
                }
                else
                {
                    if (((DataGridView)Sender).CurrentRow != null)
                    {
                        ClearGruppe(ref VDF_Backup, ((DataGridView)Sender).CurrentRow.Index);
                        ((DataGridView)Sender)[0, ((DataGridView)Sender).CurrentCell.RowIndex].Value = "";
                        GroupNames_Backup[((DataGridView)Sender).CurrentRow.Index] = "";
                        GruppenChange(((DataGridView)Sender).CurrentCell.RowIndex);
                        ColorizeGroup();
                        setGroupColors(-1);
                    }
                }
            }
        }

        /// <summary>
        /// On a right click the handler sets the context-menu texts by replacing the 'XXX'
        /// placeholder in localized strings. It then enables the paste entries, makes the clicked
        /// cell current and shows ConMenu2 at the click point.
        /// </summary>
        private void dgvGroups_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                ////zuerst das Kontexmenü füllen
                Point Pos = ((DataGridView)sender).PointToClient(Control.MousePosition);
                string TextToolTip = "";
                if (TextToolTip.Length > 0)
                {
                    TextToolTip = "'" + TextToolTip + "'";
                }
                else
                {
                    TextToolTip = " ";
                }
                // At this point TextToolTip is a single space, so the copy and reset entries get a
                // blank in place of the placeholder.
                GruppeKopierenToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_CopyGroup").Replace("'XXX'", TextToolTip);
                GruppeRücksetzenToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_ResetGroup").Replace("'XXX'", TextToolTip);
                GruppeEinfügenToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_PasteGroup").Replace("'XXX'", " ");

                
                int TestZeile;
                // The import entry label uses the group name cut to 30 characters, or the row
                // number padded to three digits when the name is blank, so an unnamed row 7 shows
                // '007'. It describes the row that was current before this click, because the
                // clicked cell only becomes current further down.
                if (((DataGridView)sender).CurrentRow != null)
                {
                    TestZeile = ((DataGridView)sender).CurrentRow.Index;
                    if (TestZeile > -1)
                    {
                        //Wenn noch keinen Name eingegeben wurde auf Gruppennummer abfragen
                        TextToolTip = dgvGroups[0, TestZeile].Value.ToString();
                        if (TextToolTip.Trim().Length < 1)
                        {
                            TextToolTip = Strings.Format(TestZeile, "000");
                        }
                        else
                        {
                            TextToolTip = Strings.Left(TextToolTip, 30);
                        }


                    }
                    FrmVDFGruppeImportGroupToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_ImportGroup").Replace("'XXX'", "'" + TextToolTip + "'");
                }

                // Gruppennamen copieren nur anzeigen, wenn Clipboard Text enthält...
                TextToolTip = "";
                // Paste-name is enabled only when the clipboard holds text; if GetText returns
                // null, the entry keeps its previous state.
                TextToolTip = Clipboard.GetText();
                if (TextToolTip != null)
                {
                    if (TextToolTip.Length > 0)
                    {
                        FrmVDFGruppePasteGroupNameToolStripMenuItem.Enabled = true;
                    }
                    else
                    {
                        FrmVDFGruppePasteGroupNameToolStripMenuItem.Enabled = false;
                    }
                }



                //wenn Clipboard was enthält, haben die einfügen-Buttons aktiv zu sein
                if ((ClipboardGruppeSelected.Count > 0))
                {
                    GruppeEinfügenToolStripMenuItem.Enabled = true;
                    TextToolTip = "";
                    GruppeEinfügenToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_PasteGroup").Replace("'XXX'", TextToolTip);
                }
                else
                {
                    GruppeEinfügenToolStripMenuItem.Text = GlobalFile.Language.GetString("*frmVDFGruppe_PasteGroup").Replace("'XXX'", " ");
                    if (ClipboardGruppe > -1)
                    {
                        GruppeEinfügenToolStripMenuItem.Enabled = true;
                    }
                    else
                    {
                        GruppeEinfügenToolStripMenuItem.Enabled = false;
                    }
                }

                // The click point is tested against dgvGroups. Clicking a cell makes it current,
                // so the menu acts on the clicked row, while clicks outside any cell leave the
                // current cell unchanged.
                DataGridView.HitTestInfo MeinHitTest = dgvGroups.HitTest(e.X, e.Y);
                if (MeinHitTest.Type == DataGridViewHitTestType.Cell)
                {

                    DataGridViewCell TempesstCell;
                    try
                    {
                        TempesstCell = dgvGroups[MeinHitTest.ColumnIndex, MeinHitTest.RowIndex];
                    }
                    catch (Exception ex)
                    {
                        // If indexing the hit cell throws, the cell at column 1, row 0 becomes
                        // current instead.
                        TempesstCell = dgvGroups[1, 0];
                    }
                    dgvGroups.CurrentCell = TempesstCell;

                }

                // The menu opens at the mouse coordinates relative to the grid that was clicked.
                this.ConMenu2.Show((Control)sender, new Point(e.X, e.Y));
            }
        }
        /// <summary>
        /// Same flow as FrmVDFGruppebtnImportGroupToolStripMenuItem_Click: the last import source
        /// or the project file is offered, the choice is remembered on OK, and the dialog is always
        /// disposed. A change to one of the two should be made in both.
        /// </summary>
        private void FrmVDFGruppeImportGroupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmImportGroup frmImport = null;
            if (GlobalFile.OldGroup2Import != null)
            {
                if (GlobalFile.OldGroup2Import != "")
                {
                    frmImport = new frmImportGroup(GlobalFile.OldGroup2Import);
                }
                else
                {
                    frmImport = new frmImportGroup(GlobalFile.glbProject.Filename);
                }
            }
            else
            {
                frmImport = new frmImportGroup(GlobalFile.glbProject.Filename);
            }
            
            if (frmImport.ShowDialog() == DialogResult.OK)
            {
                GlobalFile.OldGroup2Import = frmImport.Projekt;
                importGroup(frmImport.Projekt, frmImport.Gruppe);
            }
            frmImport.Dispose();
        }

        /// <summary>
        /// The context-menu handlers below always act on dgvGroups, whatever their sender is.
        /// </summary>
        private void GruppeEinfügenToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            PasteGruppeClipboard(dgvGroups);
        }

        private void GruppeKopierenToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            CopyGruppeClipboard(dgvGroups);
        }

        private void GruppeRücksetzenToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            ClearGruppeJetzt(dgvGroups);
        }

        private void FrmVDFGruppeCopyGroupNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CopyGroupName(dgvGroups);
        }

        private void FrmVDFGruppePasteGroupNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PasteGroupName(dgvGroups);
        }

        private void FrmVDFGruppeResetGroupNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ResetGroupName(dgvGroups);
        }

        /// <summary>
        /// Walks all rows in grid order, not in SelectedRows order, so names are copied top to
        /// bottom. Each name is followed by CR LF and the last pair is trimmed, so rows 2 and 5
        /// named "A" and "B" give "A\r\nB". Rows are checked on sender but names are read from
        /// dgvGroups. When no text is built, the clipboard is left untouched.
        /// </summary>
        private void CopyGroupName(DataGridView sender)
        {
            string GlobalString = "";
            if (sender.SelectedRows != null)
            {
                if (sender.SelectedRows.Count > 0)
                {
                    for (int iNr = 0; iNr <= sender.RowCount - 1; iNr++)
                    {
                        if (sender.Rows[iNr].Selected)
                        {
                            GlobalString = GlobalString + dgvGroups[0, iNr].Value.ToString() + Constants.vbCr + Constants.vbLf;
                        }
                    }


                }
                else
                {
                    if (sender.CurrentRow != null)
                    {
                        int RowIndex = sender.CurrentRow.Index;

                        if (RowIndex > -1)
                        {

                            GlobalString = GlobalString + dgvGroups[0, RowIndex].Value.ToString() + Constants.vbCr + Constants.vbLf;
                        }
                    }
                }

                if (GlobalString != null)
                {
                    if (GlobalString.Length > 0)
                    {
                        if (GlobalString.EndsWith(Constants.vbCr + Constants.vbLf))
                        {
                            GlobalString = GlobalString.Substring(0, GlobalString.Length - 2);
                        }
                        Clipboard.SetText(GlobalString);
                    }

                }
            }
        }

        /// <summary>
        /// Splits the clipboard text on CR LF only; text separated by bare LF goes into a single
        /// cell. Several lines fill column 0 from the current row downward, and an empty last piece
        /// from a trailing CR LF is ignored, so "A\r\nB\r\n" fills two rows. A single line replaces
        /// the current row's name.
        /// </summary>
        private void PasteGroupName(DataGridView sender)
        {
            string GlobalString = "";
            GlobalString = Clipboard.GetText();

            if (GlobalString != null)
            {
                if (GlobalString.Length > 0)
                {

                    string[] TeilStr = Strings.Split(GlobalString, Constants.vbCr + Constants.vbLf, -1, Microsoft.VisualBasic.CompareMethod.Binary);

                    if (TeilStr.Length > 1)
                    {
                        int iZeile = sender.CurrentRow.Index;
                        for (int iNr = 0; iNr <= TeilStr.Length - 1 && iZeile + iNr <= sender.RowCount - 1; iNr++)
                        {
                            GlobalString = TeilStr[iNr];
                            if (iNr == TeilStr.Length - 1 && GlobalString.Length == 0)
                            {
                                break;
                            }
                            // Lines beyond the last grid row are dropped.
                            // Each name also goes to GroupNames_Backup.
                            sender[0, iZeile + iNr].Value = GlobalString;
                            GroupNames_Backup[iZeile + iNr] = GlobalString;
                        }
                    }
                    else
                    {
                        //Zeile ein fügen
                        if (sender.CurrentRow != null)
                        {
                            sender.CurrentRow.Cells[0].Value = GlobalString;
                            GroupNames_Backup[sender.CurrentRow.Index] = GlobalString;
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Only the names are reset, in the grid and in GroupNames_Backup; unlike ClearGruppeJetzt,
        /// VDF_Backup keeps the group contents.
        /// </summary>
        private void ResetGroupName(DataGridView sender)
        {
            if (sender.SelectedRows != null)
            {
                if (sender.SelectedRows.Count > 0)
                {
                    foreach (DataGridViewRow MeineZeile in sender.SelectedRows)
                    {
                        MeineZeile.Cells[0].Value = "";
                        GroupNames_Backup[MeineZeile.Index] = "";
                    }
                }
                else
                {
                    if (sender.CurrentRow != null)
                    {
                        sender.CurrentRow.Cells[0].Value = "";
                        GroupNames_Backup[sender.CurrentRow.Index] = "";
                    }
                }
            }
        }

        /// <summary>
        /// Rewrites column 0 of all 256 detail rows. A null or empty search text matches every row;
        /// otherwise only rows containing it match. Each "$$$" in the new name becomes a counter
        /// that starts at f.NewIndex and rises by one per matched row. With a search text every
        /// occurrence is replaced; otherwise the whole text is. For example, search "Lamp" and new
        /// name "L$$$" with index 1 turn "Lamp A" into "L1 A" and the next match into "L2 …".
        /// </summary>
        private void TextexchangeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            frmFeldNamenAendern f = new frmFeldNamenAendern();
            DialogResult ergebnis = f.ShowDialog();
            if (ergebnis== DialogResult.OK)
            {
                int NewNummer = f.NewIndex;


                // The loop expects Gruppe_Einzel to have at least 256 rows, indexes 0 through 255.
                for (int iZeile = 0; iZeile <= 255; iZeile++)
                {
                    string MeinText = Conversions.ToString(Gruppe_Einzel[0,iZeile].Value);
                    bool TesteEntry = false;
                    if (f.SearchName != null)
                    {
                        if (f.SearchName.Length > 0)
                        {
                            if (MeinText != null)
                            {
                                if (MeinText.Length > 0)
                                {
                                    if (MeinText.Contains(f.SearchName))
                                    {
                                        TesteEntry = true;
                                    }
                                }
                            }
                        }
                        else
                        {
                            TesteEntry = true;
                        }
                    }
                    else
                    {
                        TesteEntry = true;
                    }

                    if (TesteEntry)
                    {
                        //erste Ersetzung der Nummernsetzung $$$
                        string NewName = f.NewName;
                        if (NewName.Contains("$$$"))
                        {
                            // Every "$$$" in the same name gets the same number; the counter is
                            // increased once per row, not once per occurrence.
                            NewName = Strings.Replace(NewName, "$$$", NewNummer.ToString(), 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            NewNummer++;
                        }

                        if (MeinText != null)
                        {
                            if (MeinText.Length > 0)
                            {
                                if (f.SearchName != null)
                                {
                                    if (f.SearchName.Length > 0)
                                    {
                                        // Start 1 and count -1 make Strings.Replace return the
                                        // whole text with every occurrence of the search text
                                        // replaced, in a case-sensitive binary comparison.
                                        MeinText = Strings.Replace(MeinText, f.SearchName, NewName, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                                    }
                                    else
                                    {
                                        MeinText = NewName;
                                    }
                                }
                                else
                                {
                                    MeinText = NewName;
                                }
                            }
                            else
                            {
                                MeinText = NewName;
                            }
                        }
                        else
                        {
                            MeinText = NewName;
                        }

                        Gruppe_Einzel[0, iZeile].Value = MeinText;

                        // After each change, setGlobalName receives the current group row and the
                        // changed entry row.
                        int ZielGruppe = dgvGroups.CurrentCell.RowIndex;
                        setGlobalName(ZielGruppe, iZeile);
                    }
                }
                
            }
            f = null;
        }

        /// <summary>
        /// Works only on the current group. The change is applied only when the dialog returns Yes;
        /// then every entry whose Kopplung equals the source channel gets the target channel. For
        /// example, with 3 to 7, all entries coupled to 3 become 7.
        /// </summary>
        private void ChannelexchangeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Frm_ChannelExChange f = new Frm_ChannelExChange(ref VDF_Backup, dgvGroups.CurrentCell.RowIndex);
            f.ShowDialog();
            if (f.DialogResult == DialogResult.Yes)
            {

                int KanalFrom = f.KanalNR_From;
                int KanalTo = f.KanalNR_To;
                bool IsChanged = false;
                for (int iNr = 0; iNr <= 255; iNr++)
                {
                    if (VDF_Backup[dgvGroups.CurrentCell.RowIndex, iNr].Kopplung == KanalFrom)
                    {
                        // The checked byte cast throws OverflowException when the target channel
                        // lies outside 0 to 255.
                        VDF_Backup[dgvGroups.CurrentCell.RowIndex, iNr].Kopplung = checked((byte)KanalTo);
                        IsChanged = true;

                    }
                }
                // The grid is refilled only when at least one entry was changed; with no match the
                // displayed group stays as it is.
                if (IsChanged)
                {
                    FillGruppe(dgvGroups.CurrentCell.RowIndex);
                }

            }
        }

    }
}
