/*
 * Edits the project's recipe settings: a sixteen-row grid of PV addresses with a chain flag per
 * row, a storage format, a folder and a database connection. Load fills the controls from
 * GlobalFile.glbProject through loadSettings, and OK writes them back through storeSettings before
 * closing; Cancel and Escape close without storing. Checked chain boxes join consecutive rows into
 * blocks, which ColorGrid shades, isChained and getBlockEnd read, and SelectPV uses to choose the
 * address rules. FormClosing runs on every close and may switch recipes on.
 */
using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
    public partial class frmOption_Recipe : System.Windows.Forms.Form {

        /// <summary>
        /// Shared by the cells of a whole block so that neighbouring blocks alternate colors; both
        /// are created in Load before ColorGrid first reads them.
        /// </summary>
        private DataGridViewCellStyle chainedStyleBlue;
        private DataGridViewCellStyle chainedStyleGreen;

        public frmOption_Recipe() {
            FormClosing += new FormClosingEventHandler(frmOption_Recipe_FormClosing);
            HelpRequested += new HelpEventHandler(frmOption_Recipe_HelpRequested);
            KeyUp += new KeyEventHandler(frmOption_Recipe_KeyUp);
            Load += new EventHandler(frmOption_Recipe_Load);
            InitializeComponent();
        }

        /// <summary>
        /// Runs after OK and after Cancel alike, so after OK it checks the values storeSettings
        /// just wrote, and after Cancel it checks the stored ones. If any Rezept4 entry is above
        /// zero while Rezept is 0, the user is asked whether to set Rezept to 1.
        /// </summary>
        private void frmOption_Recipe_FormClosing(object sender, FormClosingEventArgs e) {
            GlobalFile.SaveFormState(this, "");
            bool recipeDefined = false;
            for (int i = 0; i <= 15; i++) {
                if (GlobalFile.glbProject.Rezept4[i] > 0) {
                    recipeDefined = true;
                    break;
                }
            }
            if (recipeDefined && GlobalFile.glbProject.Rezept == 0) {
                MsgBoxResult result = Interaction.MsgBox(GlobalFile.Language.GetString("*Rez_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*Rez_activate_now"), MsgBoxStyle.YesNo | MsgBoxStyle.Information, null);
                if (result == MsgBoxResult.Yes) {
                    GlobalFile.glbProject.Rezept = 1;
                }
            }
        }

        private void frmOption_Recipe_HelpRequested(object sender, HelpEventArgs hlpevent) {
            GlobalFile.CallHelp(this, 7100);
        }

        /// <summary>
        /// The form's KeyPreview is set in the designer, so Escape closes the form even while the
        /// grid has focus.
        /// </summary>
        private void frmOption_Recipe_KeyUp(object sender, KeyEventArgs e) {
            if (e.KeyCode == Keys.Escape) {
                Close();
            }
        }

        /// <summary>
        /// Texts in the designer are keys starting with an asterisk, which GetString replaces. Only
        /// top-level controls and their direct children are translated, which reaches the controls
        /// inside grpFormat.
        /// </summary>
        private void frmOption_Recipe_Load(object sender, EventArgs e) {
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctrl in Controls) {
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
                foreach (Control child in ctrl.Controls) {
                    child.Text = GlobalFile.Language.GetString(child.Text);
                }
            }
            foreach (DataGridViewColumn column in dgvSegments.Columns) {
                column.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(column.HeaderCell.Value));
            }

            chainedStyleBlue = new DataGridViewCellStyle();
            chainedStyleGreen = new DataGridViewCellStyle();
            chainedStyleBlue.BackColor = Color.LightBlue;
            chainedStyleBlue.SelectionBackColor = Color.LightBlue;
            chainedStyleBlue.SelectionForeColor = Color.Black;
            chainedStyleGreen.BackColor = Color.LightGreen;
            chainedStyleGreen.SelectionBackColor = Color.LightGreen;
            chainedStyleGreen.SelectionForeColor = Color.Black;

            // RowCount must be set before loadSettings, which indexes rows 0 to 15.
            // GetDBConnections must fill the list before loadSettings tries to select the stored
            // connection.
            dgvSegments.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dgvSegments.RowCount = 16;
            GetDBConnections();
            loadSettings();
            ColorGrid();
            chkAktualisieren.Visible = false;
            GlobalFile.LoadFormState(this, "");
            // Attached only after loadSettings has filled the chain column, so the initial values
            // do not raise the delete-block prompt.
            dgvSegments.CellValueChanged += new DataGridViewCellEventHandler(dgvSegments_CellValueChanged);
        }

        /// <summary>
        /// A Protok8[0] value other than 0, 1 or 2 leaves every format button unchecked.
        /// </summary>
        private void loadSettings() {
            txtOrdner.Text = GlobalFile.glbProject.RezeptOrdner;
            if (GlobalFile.glbProject.Rezept_Aktualisieren == 1) {
                chkAktualisieren.Checked = true;
            }
            if (GlobalFile.glbProject.Protok8[0] == 0) {
                rdbBinär.Checked = true;
            } else if (GlobalFile.glbProject.Protok8[0] == 1) {
                rdbDatenbank.Checked = true;
            } else if (GlobalFile.glbProject.Protok8[0] == 2) {
                rdbDBConnection.Checked = true;
            }

            // The match ignores case; if no entry matches, nothing is selected.
            if (!string.IsNullOrEmpty(GlobalFile.glbProject.Rezept_DBConnection) && cmbDBConnections.Items != null && cmbDBConnections.Items.Count > 0) {
                for (int i = 0; i < cmbDBConnections.Items.Count; i++) {
                    if (cmbDBConnections.Items[i] != null && string.Compare(GlobalFile.glbProject.Rezept_DBConnection, cmbDBConnections.Items[i].ToString(), true) == 0) {
                        cmbDBConnections.SelectedIndex = i;
                        break;
                    }
                }
            }

            // Only these CALROZOVersion values offer the database-connection format. For the others,
            // both the button and the list stay disabled even if that format is stored.
            switch ((int)GlobalFile.glbProject.CALROZOVersion) {
                case 4:
                case 5:
                case 7:
                case 8:
                    rdbDBConnection.Enabled = true;
                    cmbDBConnections.Enabled = rdbDBConnection.Checked;
                    break;
                default:
                    rdbDBConnection.Enabled = false;
                    cmbDBConnections.Enabled = false;
                    break;
            }

            // Row 15 has no chain flag of its own: it is always shown unchecked, and its checkbox
            // is not painted by dgvSegments_CellPainting.
            for (int i = 0; i <= 15; i++) {
                DataGridViewRow row = dgvSegments.Rows[i];
                row.HeaderCell.Value = (i + 1).ToString();
                row.Cells["clmPV"].Value = new PVADR(GlobalFile.glbProject.Rezept1[i], GlobalFile.glbProject.Rezept2[i], GlobalFile.glbProject.Rezept3[i], (int)GlobalFile.glbProject.Rezept4[i], 0).ToString();
                if (i < 15) {
                    row.Cells["clmChained"].Value = GlobalFile.glbProject.Rezept5[i] == 1;
                } else {
                    row.Cells["clmChained"].Value = false;
                }
            }
        }

        /// <summary>
        /// If no format button is checked, Protok8[0] keeps its old value. The connection name is
        /// stored whichever format is chosen; the empty first list entry stores an empty string.
        /// </summary>
        private void storeSettings() {
            GlobalFile.glbProject.RezeptOrdner = txtOrdner.Text;
            if (chkAktualisieren.Checked) {
                GlobalFile.glbProject.Rezept_Aktualisieren = 1;
            } else {
                GlobalFile.glbProject.Rezept_Aktualisieren = 0;
            }
            if (rdbBinär.Checked) {
                GlobalFile.glbProject.Protok8[0] = 0;
            } else if (rdbDatenbank.Checked) {
                GlobalFile.glbProject.Protok8[0] = 1;
            } else if (rdbDBConnection.Checked) {
                GlobalFile.glbProject.Protok8[0] = 2;
            }
            if (cmbDBConnections.Text != null) {
                GlobalFile.glbProject.Rezept_DBConnection = cmbDBConnections.Text;
            } else {
                GlobalFile.glbProject.Rezept_DBConnection = string.Empty;
            }
            for (int i = 0; i <= 15; i++) {
                PVADR pv = new PVADR(Conversions.ToString(dgvSegments.Rows[i].Cells["clmPV"].Value));
                // The checked casts throw an OverflowException when GR, PV or Offset exceed 255,
                // which aborts btnOK_Click before the form closes.
                GlobalFile.glbProject.Rezept1[i] = checked((byte)pv.GR);
                GlobalFile.glbProject.Rezept2[i] = checked((byte)pv.PV);
                GlobalFile.glbProject.Rezept3[i] = checked((byte)pv.Offset);
                GlobalFile.glbProject.Rezept4[i] = pv.BitAnzahl;
                if (Operators.ConditionalCompareObjectEqual(dgvSegments.Rows[i].Cells["clmChained"].Value, true, false)) {
                    GlobalFile.glbProject.Rezept5[i] = 1;
                } else {
                    GlobalFile.glbProject.Rezept5[i] = 0;
                }
            }
        }

        /// <summary>
        /// Acts only when the current cell is in the address column. Rows that continue a block
        /// open the dialog without the extra 13 and 256 arguments that block-start rows get.
        /// </summary>
        private void SelectPV() {
            if (dgvSegments.CurrentCell != null && dgvSegments.CurrentCell.ColumnIndex == dgvSegments.Columns["clmPV"].Index && dgvSegments.CurrentCell.RowIndex > -1) {
                int rowIndex = dgvSegments.CurrentCell.RowIndex;
                frmVDFGruppe dialog;
                if (isChained(rowIndex)) {
                    dialog = new frmVDFGruppe(new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection), (byte)1);
                } else {
                    dialog = new frmVDFGruppe(new PVRestrictions(OffsetMode.zeroOnly, BitCountMode.WordSelection, 13, 256), (byte)1);
                }
                dialog.ActualPV = new PVADR(Conversions.ToString(dgvSegments.CurrentCell.Value));
                if (dialog.ShowDialog() == DialogResult.OK) {
                    string message = string.Empty;
                    string title = GlobalFile.Language.GetString("*InvalidRecipePVTitle") + " ";
                    // A block start is row 0 or a row whose previous chain box is unchecked; the
                    // rowIndex == 0 test comes first so that row -1 is never read. A start needs
                    // Offset 0 and a BitAnzahl of at least 208 that divides by 16, so 192 is
                    // refused as too small and 200 because 200 % 16 is 8. Continuation rows only
                    // need Offset 0 and a multiple of 16.
                    if (rowIndex == 0 || Operators.ConditionalCompareObjectEqual(dgvSegments["clmChained", rowIndex - 1].Value, false, false)) {
                        if (dialog.ActualPV.Offset != 0 || dialog.ActualPV.BitAnzahl < 208 || dialog.ActualPV.BitAnzahl % 16 != 0) {
                            message = GlobalFile.Language.GetString("*InvalidRecipePV");
                            title = title + dialog.ActualPV.ToString();
                        }
                    } else if (dialog.ActualPV.Offset != 0 || dialog.ActualPV.BitAnzahl % 16 != 0) {
                        message = GlobalFile.Language.GetString("*InvalidRecipePV2");
                        title = title + dialog.ActualPV.ToString();
                    }
                    // A refused address leaves the cell unchanged and only shows the message.
                    if (string.IsNullOrEmpty(message)) {
                        dgvSegments.CurrentCell.Value = dialog.ActualPV.ToString();
                    } else {
                        Interaction.MsgBox(message, MsgBoxStyle.Exclamation, title);
                    }
                }
            }
        }

        private void btnFolder_Click(object sender, EventArgs e) {
            FolderBrowserDialog dialog = new FolderBrowserDialog();
            dialog.SelectedPath = txtOrdner.Text;
            if (dialog.ShowDialog() == DialogResult.OK) {
                txtOrdner.Text = dialog.SelectedPath;
            }
        }

        private void btnCancel_Click(object sender, EventArgs e) {
            Close();
        }

        /// <summary>
        /// storeSettings runs before Close so that FormClosing sees the new values. The tree view
        /// is refreshed only when GlobalFile.frm_ProjectTreeview0 is set.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e) {
            GlobalFile.SetChangeFlag(true);
            storeSettings();
            if (GlobalFile.frm_ProjectTreeview0 != null) {
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
            Close();
        }

        /// <summary>
        /// A block is a run of checked rows plus the first unchecked row after them; that closing
        /// row flips the color for the next block. Example: rows 0 and 1 checked, row 2 unchecked,
        /// row 4 checked, row 5 unchecked gives blue for rows 0 to 2, the default style for row 3
        /// and green for rows 4 and 5.
        /// </summary>
        private void ColorGrid() {
            bool alternate = false;
            int chainedIndex = dgvSegments.Columns["clmChained"].Index;
            foreach (DataGridViewRow row in dgvSegments.Rows) {
                DataGridViewCellStyle style;
                if (Operators.ConditionalCompareObjectEqual(row.Cells[chainedIndex].Value, true, false)) {
                    style = alternate ? chainedStyleGreen : chainedStyleBlue;
                } else if (Operators.ConditionalCompareObjectEqual(row.Cells[chainedIndex].Value, false, false) && row.Index > 0 && Operators.ConditionalCompareObjectEqual(dgvSegments[chainedIndex, row.Index - 1].Value, true, false)) {
                    style = alternate ? chainedStyleGreen : chainedStyleBlue;
                    alternate = !alternate;
                } else {
                    style = dgvSegments.DefaultCellStyle;
                }
                foreach (DataGridViewCell cell in row.Cells) {
                    cell.Style = style;
                }
            }
        }

        private void dgvSegments_CellPainting(object sender, DataGridViewCellPaintingEventArgs e) {
            // Column 1 is clmChained; its last row only gets its background painted, which hides a
            // checkbox that could chain past row 15.
            if (e.ColumnIndex == 1 && e.RowIndex == 15) {
                e.PaintBackground(e.CellBounds, true);
                e.Handled = true;
            }
        }

        /// <summary>
        /// A left click opens the address dialog, a right click clears the row's address to
        /// "0/0/0/0" after confirmation, and a click in the chain column commits and recolors.
        /// </summary>
        private void dgvSegments_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e) {
            if (e.Button == MouseButtons.Left && e.ColumnIndex == dgvSegments.Columns["clmPV"].Index && e.RowIndex > -1) {
                dgvSegments[e.ColumnIndex, e.RowIndex].Selected = true;
                SelectPV();
            }
            if (e.Button == MouseButtons.Right && e.ColumnIndex == dgvSegments.Columns["clmPV"].Index && e.RowIndex > -1 && Interaction.MsgBox("PV " + GlobalFile.Language.GetString("*confirmDelete"), MsgBoxStyle.YesNo | MsgBoxStyle.Information, "PV " + GlobalFile.Language.GetString("*Delete")) == MsgBoxResult.Yes) {
                try {
                    dgvSegments[e.ColumnIndex, e.RowIndex].Selected = true;
                    dgvSegments[e.ColumnIndex, e.RowIndex].Value = "0/0/0/0";
                } catch (Exception) {
                }
            }
            if (e.ColumnIndex == dgvSegments.Columns["clmChained"].Index && e.RowIndex < 15) {
                // A checkbox change stays pending until the cell is left, so it is committed here
                // to raise CellValueChanged right away; ColorGrid then runs after any rows cleared
                // by that handler.
                dgvSegments.NotifyCurrentCellDirty(true);
                dgvSegments.EndEdit();
                ColorGrid();
            }
        }

        /// <summary>
        /// Row seg is part of a block when the chain box of row seg - 1 is checked; row 0 never is.
        /// </summary>
        private bool isChained(int seg) {
            int chainedIndex = dgvSegments.Columns["clmChained"].Index;
            if (seg > 0) {
                return Operators.ConditionalCompareObjectEqual(dgvSegments[chainedIndex, seg - 1].Value, true, false);
            }
            return false;
        }

        /// <summary>
        /// Returns the first row after seg whose chain box is unchecked, which is the block's
        /// closing row. Example: rows 4 and 5 checked and row 6 unchecked gives 6 for seg 3.
        /// </summary>
        private int getBlockEnd(int seg) {
            int chainedIndex = dgvSegments.Columns["clmChained"].Index;
            int end = seg + 1;
            while (end <= 15) {
                if (Operators.ConditionalCompareObjectEqual(dgvSegments[chainedIndex, end].Value, false, false)) {
                    break;
                }
                end++;
            }
            return end;
        }

        /// <summary>
        /// Unchecking a box after confirmation clears the rows after it up to the block's closing
        /// row, setting their chain flags to false and their addresses to "0/0/0/0"; the unchecked
        /// row keeps its address. Example: rows 3 to 5 checked and row 6 unchecked, unchecking row
        /// 3 clears rows 4 to 6.
        /// </summary>
        private void dgvSegments_CellValueChanged(object sender, DataGridViewCellEventArgs e) {
            if (e.ColumnIndex == dgvSegments.Columns["clmChained"].Index && Operators.ConditionalCompareObjectEqual(dgvSegments[e.ColumnIndex, e.RowIndex].Value, false, false)) {
                if (Interaction.MsgBox(GlobalFile.Language.GetString("*RecipeDeleteBlock"), MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes) {
                    // Detached while the loop writes false into chain cells, so those writes do
                    // not start further prompts.
                    dgvSegments.CellValueChanged -= new DataGridViewCellEventHandler(dgvSegments_CellValueChanged);
                    int pvIndex = dgvSegments.Columns["clmPV"].Index;
                    int blockEnd = getBlockEnd(e.RowIndex);
                    for (int i = e.RowIndex + 1; i <= blockEnd; i++) {
                        dgvSegments[e.ColumnIndex, i].Value = false;
                        dgvSegments[pvIndex, i].Value = "0/0/0/0";
                    }
                    dgvSegments.CellValueChanged += new DataGridViewCellEventHandler(dgvSegments_CellValueChanged);
                } else {
                    // Rechecking raises this handler again, but the new value is true, so the
                    // condition fails and no prompt appears.
                    dgvSegments[e.ColumnIndex, e.RowIndex].Value = true;
                }
            }
        }

        private void dgvSegments_KeyDown(object sender, KeyEventArgs e) {
            if (e.KeyCode == Keys.Return) {
                SelectPV();
                // Marking the key handled stops the grid's usual move to the next row on Enter.
                e.Handled = true;
            }
        }

        private void GetDBConnections() {
            try {
                // The empty first entry lets the user select no connection.
                cmbDBConnections.Items.Add(string.Empty);
                if (GlobalFile.glbProject.dbConnections != null && GlobalFile.glbProject.dbConnections.Count > 0) {
                    for (int i = 0; i < GlobalFile.glbProject.dbConnections.Count; i++) {
                        if (GlobalFile.glbProject.dbConnections[i] != null) {
                            cmbDBConnections.Items.Add(GlobalFile.glbProject.dbConnections[i].ToString());
                        }
                    }
                }
            } catch (Exception ex) {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Fires on both check and uncheck, so choosing another format enables the folder controls
        /// again and disables the list.
        /// </summary>
        private void rdbDBConnection_CheckedChanged(object sender, EventArgs e) {
            cmbDBConnections.Enabled = rdbDBConnection.Checked;
            lblOrdner.Enabled = !rdbDBConnection.Checked;
            txtOrdner.Enabled = !rdbDBConnection.Checked;
            btnFolder.Enabled = !rdbDBConnection.Checked;
        }
    }
}
