/*
 * Builds and tears down this window's working copy of the variable table: a two-dimensional
 * PV_Struct array (VDF_Backup) plus 256 group names and 256 reserved flags. GetVDFData fills that
 * copy from another open frmVDFGruppe if there is one, otherwise from GlobalFile.glbProject.
 * CopyVDF, CopyGruppe and ClearGruppe copy or reset entries field by field, giving strings and
 * BitNamen arrays new instances. On closing, the form may call SaveVDF and UpdateOtherVDF, and
 * then clears the copies. The public getters at the end hand the copies to the next instance that
 * calls GetVDFData.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public partial class frmVDFGruppe : System.Windows.Forms.Form
    {

        /// <summary>
        /// Both branches end with VDF_Backup, GroupNames_Backup and Reserved_Backup filled. The
        /// other open window is preferred as the source, so a second window starts from that
        /// window's working copy rather than from the project data.
        /// </summary>
        private void GetVDFData()
        {
            try
            {
                // Aktuell offene VDF-Form ermitteln
                frmVDFGruppe InvokedForm = null;
                    
                // Application.OpenForms also contains this form, so it is excluded. Only the first
                // other frmVDFGruppe found is used.
                foreach (Form old_childForm in Application.OpenForms)
                {
                    if (old_childForm is frmVDFGruppe && old_childForm != this)
                    {
                        InvokedForm = (frmVDFGruppe) old_childForm;
                        break;
                    }
                }

                // Both arrays are allocated fresh with 256 entries. Both loops below rely on that
                // and index 0 to 255.
                Reserved_Backup = new byte[256];
                GroupNames_Backup = new string[256];

                // VDF aus der aktuell offenen VDF-Form laden
                if(InvokedForm != null)
                {
                    // The other form's edit mode is ended before its data is read.
                    InvokedForm.EndEditMode();
                    PV_Struct[,] invokedVDF = InvokedForm.GetVDFStruct;
                    // CopyVDF gives VDF_Backup a new array of the same dimensions, with new string
                    // instances, so the two windows share no BitNamen arrays. If the other form's
                    // table is null, VDF_Backup keeps its previous value.
                    CopyVDF(ref invokedVDF, ref VDF_Backup);

                    // Gruppennamen und reservierte Gruppen laden
                    for (int i = 0; i <= 255; i++)
                    {
                        // string.Copy throws on a null name. The catch below then reports it, and
                        // the entries from that index onward stay null or zero.
                        GroupNames_Backup[i] = string.Copy(InvokedForm.GetGroupNames[i]);
                        Reserved_Backup[i] = InvokedForm.GetReservedGroups[i];
                    }
                } 
                // VDF aus GlobaleFile.glbProject.VDF laden
                else
                {
                    // The project table is passed by ref only because CopyVDF takes ref
                    // parameters; CopyVDF assigns only its target.
                    CopyVDF(ref GlobalFile.glbProject.VDF, ref VDF_Backup);

                    // Gruppennamen und reservierte Gruppen laden
                    for (int i = 0; i <= 255; i++)
                    {
                        // Here names are assigned directly instead of copied, so null entries in
                        // the project stay null.
                        GroupNames_Backup[i] = GlobalFile.glbProject.GruppenNamen[i];
                        Reserved_Backup[i] = GlobalFile.glbProject.GroupReserved[i];
                    }
                }
            }
            catch (Exception ex)
            {
                // After an error the copies may be only partly filled. The error is logged and
                // shown, and the method returns normally.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
        }



        /// <summary>
        /// Order on closing: save the window state and column widths, settle unsaved changes, clean
        /// up, then close the search window.
        /// </summary>
        private void frmVDFGruppe_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            SaveCellWidths();

            // Saving is only considered when m_Mode is greater than 0. EndEditMode runs before
            // DialogResult and _changeFlag are checked.
            if (m_Mode > 0)
            {
                EndEditMode();

                // With DialogResult.OK, changes are saved without asking.
                if (this.DialogResult == DialogResult.OK)
                {
                    SaveVDF();
                    UpdateOtherVDF();
                }
                else if (_changeFlag == true)
                {
                    // The flags OkCancel, AbortRetryIgnore and Question are OR-ed together. Only
                    // Cancel keeps the form open, and only Yes saves. Every other result closes
                    // without saving.
                    switch (Interaction.MsgBox(GlobalFile.Language.GetString("*ExitVDF_SaveChanges"), MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question, null))
                    {
                        case MsgBoxResult.Cancel:
                            // Ich will wieder zurück, also schließen verhindern
                            e.Cancel = true;
                            // Returning here skips the cleanup below, so handlers and copies stay
                            // intact for the form that remains open.
                            return;
                        case MsgBoxResult.Retry:
                            // hier passiert nichts, schließt einfach
                            break;
                        case MsgBoxResult.Abort:
                            // hier passiert nichts, schließt einfach
                            break;
                        case MsgBoxResult.Ignore:
                            // hier passiert nichts, schließt einfach
                            break;
                        case MsgBoxResult.Yes:
                            // Speichern
                            SaveVDF();
                            UpdateOtherVDF();
                            break;
                        case MsgBoxResult.No:
                            // hier passiert nichts, schließt einfach
                            break;
                    }
                }
            }

            // Cleanup errors are only logged, so the form still closes.
            try
            {
                // Remove all event handlers of dynamic controls
                if (this.txtSearchVDF != null && !this.txtSearchVDF.IsDisposed) {
                    // Handlers are removed only from controls that exist and are not yet disposed.
                    this.txtSearchVDF.TextChanged -= this.txtSearchVDF_TextChanged;
                }

                if (this.chkReserved != null && !this.chkReserved.IsDisposed) {
                    // The Click handler sits on the CheckBox inside chkReserved, reached through
                    // getCheckBox.
                    CheckBox chk = this.chkReserved.getCheckBox;
                    if (chk != null && !chk.IsDisposed) {
                        chk.Click -= this.chkReserved_Click;
                    }
                }

                // Clear strings arrays
                if (Intervall_Stringfield != null) Array.Clear(Intervall_Stringfield, 0, Intervall_Stringfield.Length);
                // Array.Clear sets the elements of these arrays to null or zero but keeps the
                // arrays allocated.
                if (Modus_Stringfield != null) Array.Clear(Modus_Stringfield, 0, Modus_Stringfield.Length);
                if (VarTyp_Stringfield != null) Array.Clear(VarTyp_Stringfield, 0, VarTyp_Stringfield.Length);
                if (Kanal_Stringfield != null) Array.Clear(Kanal_Stringfield, 0, Kanal_Stringfield.Length);

                // Clear backup variables
                if(Reserved_Backup != null) Array.Clear(Reserved_Backup, 0, Reserved_Backup.Length);
                if(GroupNames_Backup != null) Array.Clear(GroupNames_Backup, 0, GroupNames_Backup.Length);

                // Each element has its GlobalName and BitNamen cleared and is then replaced by a
                // default PV_Struct. After that, the whole array is cleared again.
                if (VDF_Backup != null)
                {
                    for (int i = 0; i <= VDF_Backup.GetLength(0) - 1; i++)
                    {
                        for (int o = 0; o <= VDF_Backup.GetLength(1) - 1; o++)
                        {
                            int x = i, y = o;
                            VDF_Backup[x, y].GlobalName = null;
                            // BitNamen.Length is read without a null check. An element without
                            // BitNamen throws here, and the catch ends the remaining cleanup,
                            // skipping the flag reset and GC.Collect.
                            for (int j = 0; j <= VDF_Backup[x, y].BitNamen.Length - 1; j++)
                            {
                                VDF_Backup[x, y].BitNamen[j] = null;
                            }

                            Array.Clear(VDF_Backup[x, y].BitNamen, 0, VDF_Backup[x,y].BitNamen.Length);
                            VDF_Backup[x, y].BitNamen = null;

                            VDF_Backup[i, o] = new PV_Struct();
                        }
                    }

                    Array.Clear(VDF_Backup, 0, VDF_Backup.Length);
                }
                
                // The global flag is reset only if the clearing above finished without an
                // exception.
                GlobalFile.h_GlobalNames_Update = false;

                GC.Collect();
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            // This runs outside the try, so the search window is closed even if the cleanup
            // failed.
            if (m_searchWindow != null && !m_searchWindow.IsDisposed)
            {
                m_searchWindow.Close();
            }
        }


        private void frmVDFGruppe_HelpRequested(System.Object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {
            // Tab index 1 (group view) opens help topic 6350. Every other tab opens 6300.
            int TabControl1_SelectedIndex = TabControl1.SelectedIndex;
            switch (TabControl1_SelectedIndex)
            {
                // Gruppe Ansicht
                case 1:
                    GlobalFile.CallHelp(this, 6350);
                    break;

                default:
                    GlobalFile.CallHelp(this, 6300);
                    break;
            }
        }


        /// <summary>
        /// F3 is handled whether or not a cell is being edited. Esc closes the form only when no
        /// grid cell is in edit mode.
        /// </summary>
        private void frmVDFGruppe_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {

            // Raus, wenn wir uns in einem Edit-Feld der Listen befinden
            if (Gruppe_Einzel.CurrentCell != null && Gruppe_Einzel.CurrentCell.IsInEditMode == true || Name_List.CurrentCell != null && Name_List.CurrentCell.IsInEditMode || dgvGroups.CurrentCell != null && dgvGroups.CurrentCell.IsInEditMode)
            {
                // && binds tighter than ||, so each grid's null check guards its own IsInEditMode.
                // _IsInEditMode is only set to true here, never reset.
                _IsInEditMode = true;
            }
            else
            {
                // Enable closing form by pressing ESC
                if (e.KeyCode == Keys.Escape) {
                    Close();
                }
            }

            if (e.KeyCode == Keys.F3)
            {
                if(m_searchWindow != null && !m_searchWindow.IsDisposed)
                {
                    try
                    {
                        // Errors from SearchNext are swallowed, so F3 never reports an error.
                        m_searchWindow.SearchNext();
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }


        /// <summary>
        /// Works on the current row of dgvGroups. If count is at most the current Anzahl of entry
        /// pv, count is returned unchanged. Otherwise rows pv+Anzahl+1 through pv+count-1 of
        /// Gruppe_Einzel are checked, and the distance to the first row whose clmKanal value
        /// differs from Kanal_Stringfield[0] is returned. Example: pv=10, Anzahl=2, count=6 checks
        /// rows 13 to 15; if row 14 differs, the result is 4.
        /// </summary>
        private int CheckFollowingPVAddresses(byte pv, int count)
        {
            // Wenn die Anzahl von der alten Gruppe auf die neue kleiner ist, dann mach nix
            if (count > VDF_Backup[dgvGroups.CurrentRow.Index, pv].Anzahl)
            {
                for(int c = pv + VDF_Backup[dgvGroups.CurrentRow.Index, pv].Anzahl + 1, loopTo = pv + count - 1; c <= loopTo; c++)
                {
                    // Rows at 256 and above are never checked. If the loop ends without finding a
                    // differing row, count is returned.
                    if (c >= 256) break;
                    // The VB comparison with compare-text false compares the cell's object value
                    // as binary text.
                    if (Operators.ConditionalCompareObjectNotEqual(Gruppe_Einzel[Gruppe_Einzel.Columns["clmKanal"].Index, c].Value, Kanal_Stringfield[0], false))
                    {
                        return c - pv;
                    }
                }
            }
            return count;
        }

        //----------------------------------------------------
        // setzt alle Zeilen von der src an der Position QuellGruppe auf Keine Verwendung ("Aus")
        // wird benutzt von Gruppe_Einzel_CellEndEdit
        // und Gruppe_kpl_CellEndEdit

        private void ClearGruppe(ref PV_Struct[,] src, int QuellGruppe)
        {
            // A null src does nothing. Every entry of row QuellGruppe is reset in place. Both
            // branches of the GlobalName test assign string.Empty, so the result is the same
            // whatever the old name was.
            if (src != null)
            {
                for (int i = 0; i <= src.GetLength(1) - 1; i++)
                {
                    int x = QuellGruppe, y = i;
                    if (src[QuellGruppe, i].GlobalName != null && Operators.CompareString(src[QuellGruppe, i].GlobalName, string.Empty, false) != 0)
                    {
                        src[x, y].GlobalName = string.Empty;
                    }
                    else
                    {
                        src[x, y].GlobalName = string.Empty;
                    }
                    src[x, y].VariablenTyp = 0;
                    src[x, y].Kopplung = 0;
                    src[x, y].StationsNR = 0;
                    src[x, y].DatenBereich = 0;
                    src[x, y].Offset = 0;
                    src[x, y].Anzahl = 0;
                    src[x, y].Modus = 0;
                    src[x, y].Intervall = 0;
                    src[x, y].Vorgabe = 0;
                    src[x, y].GeändertFlag = false;
                    src[x, y].SchreibenFlag = false;
                    src[x, y].Reserve = 0;
                    src[x, y].Wert = 0;
                    // Source and target are the same element, so PV and GR keep their values. Only
                    // these two fields survive the reset.
                    src[x, y].PV = src[QuellGruppe, i].PV;
                    src[x, y].GR = src[QuellGruppe, i].GR;

                    // An existing BitNamen array is replaced by a new array of the same length,
                    // filled with empty strings. A null BitNamen stays null.
                    if (src[QuellGruppe, i].BitNamen != null)
                    {
                        src[x, y].BitNamen = new string[unchecked(src[QuellGruppe, i].BitNamen.Length - 1) + 1];
                        for (int j = 0; j <= unchecked(src[QuellGruppe, i].BitNamen.Length - 1); j++)
                        {
                            src[x, y].BitNamen[j] = "";
                        }
                    }
                }
            }
        }

        //----------------------------------------------------
        // Kopiert die aktuelle Gruppe ins Backup

        private void CopyGruppe(ref PV_Struct[,] src, int QuellGruppe, int ZielGruppe)
        {
            // Copies row QuellGruppe into row ZielGruppe of the same array, using the column count
            // of src. Null or empty strings become string.Empty, and other strings become new
            // copies.
            if (src != null)
            {
                for (int i = 0; i <= src.GetLength(1) - 1; i++)
                {
                    int x = ZielGruppe, y = i;
                    if (src[QuellGruppe, i].GlobalName != null && Operators.CompareString(src[QuellGruppe, i].GlobalName, string.Empty, false) != 0)
                    {
                        src[x, y].GlobalName = string.Copy(src[QuellGruppe, i].GlobalName);
                    }
                    else
                    {
                        src[x, y].GlobalName = string.Empty;
                    }

                    src[x, y].VariablenTyp = src[QuellGruppe, i].VariablenTyp;
                    src[x, y].Kopplung = src[QuellGruppe, i].Kopplung;
                    src[x, y].StationsNR = src[QuellGruppe, i].StationsNR;
                    src[x, y].DatenBereich = src[QuellGruppe, i].DatenBereich;
                    src[x, y].Offset = src[QuellGruppe, i].Offset;
                    src[x, y].Anzahl = src[QuellGruppe, i].Anzahl;
                    src[x, y].Modus = src[QuellGruppe, i].Modus;
                    src[x, y].Intervall = src[QuellGruppe, i].Intervall;
                    src[x, y].Vorgabe = src[QuellGruppe, i].Vorgabe;
                    src[x, y].GeändertFlag = src[QuellGruppe, i].GeändertFlag;
                    src[x, y].SchreibenFlag = src[QuellGruppe, i].SchreibenFlag;
                    src[x, y].Reserve = src[QuellGruppe, i].Reserve;
                    src[x, y].Wert = src[QuellGruppe, i].Wert;
                    src[x, y].PV = src[QuellGruppe, i].PV;
                    src[x, y].GR = src[QuellGruppe, i].GR;

                    // If the source has no BitNamen, the target keeps its old BitNamen array.
                    // Otherwise the target gets its own new array, so the two rows never share
                    // one.
                    if (src[QuellGruppe, i].BitNamen != null)
                    {
                        src[x, y].BitNamen = new string[unchecked(src[QuellGruppe, i].BitNamen.Length - 1) + 1];
                        for (int j = 0; j <= unchecked(src[QuellGruppe, i].BitNamen.Length - 1); j++)
                        {
                            if (src[QuellGruppe, i].BitNamen[j] != null && Operators.CompareString(src[QuellGruppe, i].BitNamen[j], string.Empty, false) != 0)
                                src[x, y].BitNamen[j] = string.Copy(src[QuellGruppe, i].BitNamen[j]);
                            else
                                src[x, y].BitNamen[j] = string.Empty;
                        }
                    }
                }
            }
        }

        //----------------------------------------------------
        // Kopiert die ganze tar src in die ganze tar tar
        // wird benutzt beim start und beim beenden aus DataGrid vom HauptForm aufgerufen

        private void CopyVDF(ref PV_Struct[,] src, ref PV_Struct[,] tar)
        {
            // tar is replaced by a new array with the same dimensions as src; GetLength - 1 + 1 is
            // just GetLength. Because tar is passed by ref, the caller's field now refers to the
            // new array.
            try
            {
                // If src is null, tar is left exactly as it was.
                if (src != null)
                {

                    // soviele Variablengruppen wie vorher auch schon vorhanden waren
                    tar = new PV_Struct[src.GetLength(0) - 1 + 1, src.GetLength(1) - 1 + 1];

                    // Variablengruppe
                    for (int j = 0; j <= src.GetLength(0) - 1; j++)
                    {
                        // variable der Gruppe
                        for (int i = 0; i <= src.GetLength(1) - 1; i++)
                        {
                            int x = j, y = i;

                            // As in CopyGruppe, null and empty names both become string.Empty in
                            // the copy.
                            if (src[j, i].GlobalName != null && Operators.CompareString(src[j, i].GlobalName, string.Empty, false) != 0)
                            {
                                tar[x, y].GlobalName = string.Copy(src[j, i].GlobalName);
                            }
                            else
                            {
                                tar[x, y].GlobalName = string.Empty;
                            }

                            tar[x, y].VariablenTyp = src[j, i].VariablenTyp;
                            tar[x, y].Kopplung = src[j, i].Kopplung;
                            tar[x, y].StationsNR = src[j, i].StationsNR;
                            tar[x, y].DatenBereich = src[j, i].DatenBereich;
                            tar[x, y].Offset = src[j, i].Offset;
                            tar[x, y].Anzahl = src[j, i].Anzahl;
                            tar[x, y].Modus = src[j, i].Modus;
                            tar[x, y].Intervall = src[j, i].Intervall;
                            tar[x, y].Vorgabe = src[j, i].Vorgabe;
                            tar[x, y].GeändertFlag = src[j, i].GeändertFlag;
                            tar[x, y].SchreibenFlag = src[j, i].SchreibenFlag;
                            tar[x, y].Reserve = src[j, i].Reserve;
                            tar[x, y].Wert = src[j, i].Wert;
                            tar[x, y].PV = src[j, i].PV;
                            tar[x, y].GR = src[j, i].GR;

                            // The target element is new, so a source without BitNamen leaves the
                            // copy's BitNamen null.
                            if (src[j, i].BitNamen != null)
                            {
                                tar[x, y].BitNamen = new string[unchecked(src[j, i].BitNamen.Length - 1) + 1];
                                for (int k = 0; k <= unchecked(src[j, i].BitNamen.Length - 1); k++)
                                {
                                    if (src[j, i].BitNamen[k] != null && Operators.CompareString(src[j, i].BitNamen[k], string.Empty, false) != 0)
                                        tar[x, y].BitNamen[k] = string.Copy(src[j, i].BitNamen[k]);
                                    else
                                        tar[x, y].BitNamen[k] = string.Empty;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception partway through leaves tar already replaced and only partly filled.
                // The error is logged and shown, not rethrown.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
            }
        }

        // Public getters for the backup data
        public PV_Struct[,] GetVDFStruct { get { return VDF_Backup; } }
        /// <summary>
        /// All three getters return this form's arrays themselves, not copies. GetVDFData in
        /// another instance reads them, and its CopyVDF call and string.Copy duplicate the table
        /// and the names.
        /// </summary>
        public byte[] GetReservedGroups { get { return Reserved_Backup; } }
        public string[] GetGroupNames { get { return GroupNames_Backup; } }

    }
}
