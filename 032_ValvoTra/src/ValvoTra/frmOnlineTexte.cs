/*
 * Edits a grid in which each column holds one language and each row one text, with 1024 rows made
 * ready on load. On load, captions of the form's controls and menu items are run through
 * GlobalFile.Language.GetString, the column count is set from the project's language count, and
 * the saved window state is restored; it is saved again on closing. The field lang tracks the
 * number of languages the user has settled on and is written back to the project only by OK. Copy,
 * cut, paste and delete go through GlobalFile clipboard helpers from keys or the context menu;
 * dropped text is spread over cells from the current cell; and the three import entries run an
 * external tool, then offer to paste what is on the clipboard.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmOnlineTexte : System.Windows.Forms.Form
    {
        /// <summary>
        /// Language count as the user intends it: setCol adds or subtracts one for each confirmed
        /// change, and btnOK_Click stores it in the project as a short.
        /// </summary>
        private int lang;

        // columns = Languages
        // rows = Texts	

        private System.Windows.Forms.DataGridView.HitTestInfo ht;
        /// <summary>
        /// Set by DragEnter when text is dragged in and cleared on load and on drop; while it is
        /// true, MouseMove makes the cell under the pointer current, and DragDrop starts filling at
        /// the current cell.
        /// </summary>
        private bool PerformingDragDrop;
        /// <summary>
        /// Column (X) and row (Y) that the context-menu paste makes current before it pastes.
        /// </summary>
        private System.Drawing.Point pasteCell;

        /// <summary>
        /// Handlers are attached before InitializeComponent; KeyPreview is set there, so the form's
        /// KeyUp also sees keys typed into child controls.
        /// </summary>
        public frmOnlineTexte() : base()
        {
            KeyUp += frmOnlineTexte_KeyUp;
            Load += frmOnlineTexte_Load;
            FormClosing += frmOnlineTexte_FormClosing;
            InitializeComponent();
        }

        private void frmOnlineTexte_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmOnlineTexte_KeyUp(object sender, KeyEventArgs e)
        {
            // Escape closes without running btnOK_Click, so lang is not stored and the change flag
            // is not set.
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        private void frmOnlineTexte_Load(object sender, EventArgs e)
        {
            // Captions such as "*btnOK" act as lookup keys; only direct children of the form are
            // translated here, and toolbar and menu items are handled below.
            foreach (Control c in Controls)
                c.Text = GlobalFile.Language.GetString(c.Text);
            // Separators in the context menu have no caption and are skipped.
            foreach (ToolStripItem t1 in conMenu.Items)
            {
                if (t1 is ToolStripMenuItem)
                    t1.Text = GlobalFile.Language.GetString(t1.Text);
            }

            foreach (ToolStripItem t in tlsMenu.Items)
            {
                if (!(t is ToolStripSeparator))
                {
                    t.Text = GlobalFile.Language.GetString(t.Text);
                    if (t is ToolStripDropDownButton)
                    {
                        // Entries of the import drop-down are translated as well.
                        foreach (ToolStripMenuItem i in ((ToolStripDropDownButton)t).DropDownItems)
                            i.Text = GlobalFile.Language.GetString(i.Text);
                    }
                }
            }

            PerformingDragDrop = false;
            lang = GlobalFile.glbProject.LanguageCount;
            // With init true, setCol leaves lang unchanged; it only sizes the grid and numbers the
            // headers.
            setCol(lang, true);
            // Fixed row count; AllowUserToAddRows is false, so the user cannot go past these 1024
            // rows.
            dgvOnlineTexte.RowCount = 1024;
            loadNotifications();
            GlobalFile.LoadFormState(this, "");
        }

        /// <summary>
        /// count is the wanted column count. If it is lower than the current count, the user must
        /// confirm, then trailing columns and their texts are dropped and lang decreases. Otherwise
        /// columns are added and every header is renumbered at width 250. Example: 3 columns, add
        /// clicked, so setCol(4, false) gives 4 columns, lang+1 and headers Language 1 to Language
        /// 4.
        /// </summary>
        private void setCol(int count, bool init)
        {
            if (count < dgvOnlineTexte.Columns.Count)
            {
                if (Interaction.MsgBox("Spalte wirklich löschen?", MsgBoxStyle.OkCancel, null) == MsgBoxResult.Ok)
                {
                    dgvOnlineTexte.ColumnCount = count;
                    setLanguageButtons();
                    // Anzahl der Sprachen ist was der User meint
                    lang -= 1;
                }
            }
            // Spalten hinzufügen
            else
            {
                dgvOnlineTexte.ColumnCount = count;
                setLanguageButtons();
                // es wird Spalte zugefügt die aber noch nicht wirklich vorhanden ist
                if (!init)
                    // also 1 mehr als die tatsächliche Anzahl der Sprachen
                    lang += 1;
                foreach (DataGridViewColumn dgvc in dgvOnlineTexte.Columns)
                {
                    dgvc.HeaderCell.Value = GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(dgvc.Index + 1);
                    dgvc.Width = 250;
                }
            }
        }

        // ob die Alle ein- oder ausgeschaltet werden
        private void setLanguageButtons()
        {
            // From MaxSprache columns upward only Add is disabled, at 3 or fewer only Remove is;
            // each branch leaves the other button as it was, and only counts in between enable
            // both.
            if (dgvOnlineTexte.Columns.Count >= GlobalFile.MaxSprache)
                btnAddLang.Enabled = false;
            else if (dgvOnlineTexte.Columns.Count <= 3)
                btnRemoveLang.Enabled = false;
            else
            {
                btnAddLang.Enabled = true;
                btnRemoveLang.Enabled = true;
            }
        }

        private void loadNotifications()
        {
        }

        private void storeNotifications()
        {
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The change flag, storing and the new language count all happen before Close, which
            // fires FormClosing and saves the form state.
            GlobalFile.SetChangeFlag(true);
            storeNotifications();
            GlobalFile.glbProject.LanguageCount = (short)lang;
            Close();
        }

        /// <summary>
        /// Splits the dropped text into lines on '\r' and each line into cells on '\t', filling
        /// rightwards and downwards from the current cell and skipping cells past the last column
        /// or row. Trim also strips the '\n' left after a CRLF split: "a\tb\r\nc" dropped at (1,5)
        /// puts a in (1,5), b in (2,5) and c in (1,6). Any exception, such as no current cell, ends
        /// the drop quietly.
        /// </summary>
        private void dgvOnlineTexte_DragDrop(object sender, DragEventArgs e)
        {
            PerformingDragDrop = false;
            string MyString = Conversions.ToString(e.Data.GetData(DataFormats.Text));
            // Nothing is pasted when the drag carried no text.
            if (MyString is null)
                return;
            try
            {
                int column = dgvOnlineTexte.CurrentCell.ColumnIndex;
                int row = dgvOnlineTexte.CurrentCell.RowIndex;
                string[] lines = MyString.Split('\r');
                int k = 0;
                int l = lines.Length - 1;
                for (int i = k; i <= l; i++)
                {
                    string[] columns = lines[i].Split('\t');
                    int m = 0;
                    int n = columns.Length - 1;
                    for (int j = m; j <= n; j++)
                    {
                        if (column + j <= dgvOnlineTexte.ColumnCount - 1 & row + i <= dgvOnlineTexte.RowCount - 1)
                        {
                            dgvOnlineTexte[column + j, row + i].Value = columns[j].Trim();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void dgvOnlineTexte_DragEnter(object sender, DragEventArgs e)
        {
            // Now we can check to find out if the data format of the
            // data being dragged is text - if it isn't then we don't
            // want to allow the drag and drop to happen so we set the
            // Effect property of the DragEventArgs to DragDropEffects.None
            if (e.Data.GetDataPresent(DataFormats.Text))
            {
                PerformingDragDrop = true;
                e.Effect = DragDropEffects.Copy;
            }
            else
                e.Effect = DragDropEffects.None;
        }

        private void dgvOnlineTexte_KeyDown(object sender, KeyEventArgs e)
        {
            DataGridView grid;
            // Uses the live modifier state, not e.Modifiers; Ctrl is checked before Shift, and
            // every keystroke pressed with Ctrl is marked handled, including ones not listed
            // below.
            if ((ModifierKeys & Keys.Control) == Keys.Control)
            {
                e.Handled = true;
                if (e.KeyCode == Keys.C || e.KeyCode == Keys.Insert)
                {
                    grid = dgvOnlineTexte;
                    // The grid goes by ref and is assigned back; the property setter detaches and
                    // reattaches its six handlers, so with the same grid each stays attached once.
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvOnlineTexte = grid;
                }
                else if (e.KeyCode == Keys.V)
                {
                    grid = dgvOnlineTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvOnlineTexte = grid;
                }
                else if (e.KeyCode == Keys.X)
                {
                    grid = dgvOnlineTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvOnlineTexte = grid;
                    // Cut is copy followed by emptying every selected cell.
                    foreach (DataGridViewCell dge in dgvOnlineTexte.SelectedCells)
                        dge.Value = string.Empty;
                }
                else if (e.KeyCode == Keys.F)
                {
                    grid = dgvOnlineTexte;
                    var frm = new frmSearch(ref grid, true);
                    dgvOnlineTexte = grid;
                    // The search dialog is modal, so editing waits until it closes.
                    frm.ShowDialog();
                }
            }
            else if ((ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                // Shift+Insert pastes and Shift+Delete cuts, like Ctrl+V and Ctrl+X.
                if (e.KeyCode == Keys.Insert)
                {
                    grid = dgvOnlineTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvOnlineTexte = grid;
                }
                else if (e.KeyCode == Keys.Delete)
                {
                    grid = dgvOnlineTexte;
                    GlobalFile.copyFromGridToClipBoard(ref grid);
                    dgvOnlineTexte = grid;
                    foreach (DataGridViewCell dge in dgvOnlineTexte.SelectedCells)
                        dge.Value = string.Empty;
                }
            }
            else if (e.KeyCode == Keys.Delete)
            {
                // Plain Delete empties the selected cells without touching the clipboard.
                foreach (DataGridViewCell dge in dgvOnlineTexte.SelectedCells)
                    dge.Value = string.Empty;
            }
        }

        private void KopierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridView grid = dgvOnlineTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvOnlineTexte = grid;
        }

        private void EinfügenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // pasteCell is the cell under the last right click (dgvOnlineTexte_MouseUp).
            dgvOnlineTexte.CurrentCell = dgvOnlineTexte[pasteCell.X, pasteCell.Y];
            DataGridView grid = dgvOnlineTexte;
            GlobalFile.PasteFromClipBoardToGrid(ref grid);
            dgvOnlineTexte = grid;
        }

        private void dgvOnlineTexte_MouseMove(object sender, MouseEventArgs e)
        {
            if (PerformingDragDrop)
            {
                // MousePosition is in screen coordinates; it is made client-relative to the form
                // and then shifted by the grid's offset. With the grid at (0,27), form point
                // (100,50) is tested as (100,23).
                ht = dgvOnlineTexte.HitTest(PointToClient(MousePosition).X - dgvOnlineTexte.Left, PointToClient(MousePosition).Y - dgvOnlineTexte.Top);
                // Negative indices mean a header or empty area, which must not become the current
                // cell.
                if (ht.ColumnIndex > -1 & ht.RowIndex > -1 & ht != DataGridView.HitTestInfo.Nowhere)
                {
                    dgvOnlineTexte.CurrentCell = dgvOnlineTexte[ht.ColumnIndex, ht.RowIndex];
                }
            }
        }

        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewCell dge in dgvOnlineTexte.SelectedCells)
                dge.Value = string.Empty;
        }

        private void CutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridView grid = dgvOnlineTexte;
            GlobalFile.copyFromGridToClipBoard(ref grid);
            dgvOnlineTexte = grid;
            foreach (DataGridViewCell dge in dgvOnlineTexte.SelectedCells)
                dge.Value = string.Empty;
        }

        private void dgvTexte_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                var hti = dgvOnlineTexte.HitTest(e.X, e.Y);
                // Shows the one-based row under a left click; this raises txtGoTo_TextChanged,
                // which makes column 0 of that row current. A click on the column header gives
                // RowIndex -1, so "0", which TextChanged ignores.
                txtGoTo.Text = (hti.RowIndex + 1).ToString();
            }
        }

        private void btnAddLang_Click(object sender, EventArgs e)
        {
            // setCol with one column more, counting it toward lang as well.
            setCol(dgvOnlineTexte.Columns.Count + 1, false);
        }

        private void btnRemoveLang_Click(object sender, EventArgs e)
        {
            // setCol with one column fewer, which asks for confirmation first.
            setCol(dgvOnlineTexte.Columns.Count - 1, false);
        }

        private void btnSearchText_Click(object sender, EventArgs e)
        {
            DataGridView grid = dgvOnlineTexte;
            var frm = new frmSearch(ref grid);
            dgvOnlineTexte = grid;
            frm.ShowDialog();
        }

        private void txtGoTo_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Codes 48 to 57 are the digits 0 to 9 and 8 is Backspace; every other typed key is
            // swallowed.
            int key = Strings.Asc(e.KeyChar);

            // Allow only numbers and delete
            if (key < 48 || key > 57)
            {
                if (key != 8)
                {
                    e.Handled = true;
                }
            }
        }

        private void txtGoTo_TextChanged(object sender, EventArgs e)
        {
            if (Operators.CompareString(txtGoTo.Text, string.Empty, false) != 0)
            {
                // Example: "12" makes row index 11, column 0 current; 0 and values above RowCount
                // change nothing.
                int gotoLine = Conversions.ToInteger(txtGoTo.Text);

                if (gotoLine > 0 && gotoLine <= dgvOnlineTexte.RowCount)
                {
                    dgvOnlineTexte.CurrentCell = dgvOnlineTexte[0, gotoLine - 1];
                }
            }
        }

        private void FrmVDFGruppeSiemensStep7ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // A current cell is needed both for the position in the message and as the paste
            // target.
            if (dgvOnlineTexte.CurrentCell is null)
                dgvOnlineTexte.CurrentCell = dgvOnlineTexte[0, 0];
            // StartFile blocks until the tool exits, so the clipboard check below runs after it
            // has finished.
            StartFile("TXIM01.exe");
            if (Clipboard.ContainsText())
            {
                // The message gives the target as one-based language (column) and text (row)
                // numbers.
                string msg = GlobalFile.Language.GetString("*ImportTextsHere") + " " + GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(dgvOnlineTexte.CurrentCell.ColumnIndex + 1) + ", " + GlobalFile.Language.GetString("*TextNr") + Conversions.ToString(dgvOnlineTexte.CurrentCell.RowIndex + 1);
                if (Interaction.MsgBox(msg, MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes)
                {
                    DataGridView grid = dgvOnlineTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvOnlineTexte = grid;
                }
            }
        }

        private void FrmVDFGruppeOPCBrowserToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgvOnlineTexte.CurrentCell is null)
                dgvOnlineTexte.CurrentCell = dgvOnlineTexte[0, 0];
            StartFile("TXIM02.exe");
            if (Clipboard.ContainsText())
            {
                string msg = GlobalFile.Language.GetString("*ImportTextsHere") + " " + GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(dgvOnlineTexte.CurrentCell.ColumnIndex + 1) + ", " + GlobalFile.Language.GetString("*TextNr") + Conversions.ToString(dgvOnlineTexte.CurrentCell.RowIndex + 1);
                if (Interaction.MsgBox(msg, MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes)
                {
                    DataGridView grid = dgvOnlineTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvOnlineTexte = grid;
                }
            }
        }

        private void FrmVDFGruppeCodeSysToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (dgvOnlineTexte.CurrentCell is null)
                dgvOnlineTexte.CurrentCell = dgvOnlineTexte[0, 0];
            StartFile("TXIM03.exe");
            if (Clipboard.ContainsText())
            {
                string msg = GlobalFile.Language.GetString("*ImportTextsHere") + " " + GlobalFile.Language.GetString("*Language") + " " + Conversions.ToString(dgvOnlineTexte.CurrentCell.ColumnIndex + 1) + ", " + GlobalFile.Language.GetString("*TextNr") + Conversions.ToString(dgvOnlineTexte.CurrentCell.RowIndex + 1);
                if (Interaction.MsgBox(msg, MsgBoxStyle.YesNo | MsgBoxStyle.Question, null) == MsgBoxResult.Yes)
                {
                    DataGridView grid = dgvOnlineTexte;
                    GlobalFile.PasteFromClipBoardToGrid(ref grid);
                    dgvOnlineTexte = grid;
                }
            }
        }

        /// <summary>
        /// Runs a tool from the application folder, passing the project path, and waits for it to
        /// exit. A backslash is added only if AppPath does not already end with one. Any failure to
        /// start, such as a missing file, shows a message naming the full path instead of throwing.
        /// </summary>
        public void StartFile(string Filename)
        {
            // startet die Dateien vom VDF-Generator
            string fileName = "";
            try
            {
                if (GlobalFile.AppPath.EndsWith(@"\") == true)
                    fileName = GlobalFile.AppPath + Filename;
                else
                    fileName = GlobalFile.AppPath + @"\" + Filename;

                var proc = new Process();
                {
                    var withBlock = proc.StartInfo;
                    withBlock.FileName = fileName;
                    // The project path is passed in quotes, so a path with spaces reaches the tool
                    // as one argument.
                    withBlock.Arguments = @"\a=""" + GlobalFile.glbProject.Path + @"""";
                    withBlock.UseShellExecute = true;
                    withBlock.RedirectStandardOutput = false;
                }

                proc.Start();
                // The form does not respond while it waits for the tool to exit.
                proc.WaitForExit();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(GlobalFile.Language.GetString("*NoSuchFile") + "\r\n" + fileName, MsgBoxStyle.OkOnly, null);
            }
        }
    }
}
