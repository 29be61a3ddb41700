/*
 * Shows a dialog for picking a keyboard shortcut from a four-row grid: row 0 holds keys with no
 * modifier, rows 1 to 3 hold the "*Umschalt", "*Strg" and "*Alt" modifiers, columns 0 to 11 hold
 * F1 to F12, and column 12 holds a letter from A to Z. The caller passes the current shortcut text
 * to the constructor. Load builds the rows, marks that shortcut through setSelected, and only then
 * starts listening for cell changes. Clicking a function-key cell or choosing a letter in the
 * combo rewrites myShortCut, which the caller reads through getShortcut after the dialog closes.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace ValvoTra
{
    public partial class frmShortcuts
    {
        /// <summary>
        /// Holds the shortcut text the dialog will hand back. It is seeded by the constructor and
        /// overwritten by the grid, combo and no-shortcut handlers.
        /// </summary>
        private string myShortCut;

        /// <summary>
        /// Event hooks are attached before InitializeComponent. CurrentCellChanged is left out here
        /// and wired in Load, so the grid cannot overwrite the passed-in shortcut while it is being
        /// built.
        /// </summary>
        public frmShortcuts(string currentShortCut)
        {
            FormClosing += frmShortcuts_FormClosing;
            KeyDown += frmShortcuts_KeyDown;
            KeyUp += frmShortcuts_KeyUp;
            Load += frmShortcuts_Load;
            InitializeComponent();
            myShortCut = currentShortCut;
        }
        /// <summary>
        /// Parses a shortcut string in the same format the handlers produce, highlights the
        /// matching cell in dark cyan and makes it current. Text that matches no branch leaves no
        /// current cell.
        /// </summary>
        private void setSelected(string sc)
        {
            // Spaces are stripped so the built form "F 5" parses as "F5", and "X + F 3" becomes
            // "X+F3".
            string newsc = sc.Replace(" ", "");
            // Length > 1 keeps a lone "F" out of this branch. That case falls through to the
            // single-letter branch and lands in column 12, row 0.
            if (newsc.StartsWith("F") == true && newsc.Length > 1)
            {
                // Val reads the digits after "F", so "F5" gives 5, which maps to column 4 of row
                // 0. Values outside 1..12 select nothing.
                int mySelected = (int)Math.Round(Conversion.Val(newsc.Substring(1)));
                if (mySelected >= 1 && mySelected <= 12)
                {
                    dgvShortCuts[mySelected - 1, 0].Style.BackColor = Color.DarkCyan;
                    dgvShortCuts.CurrentCell = dgvShortCuts[mySelected - 1, 0];
                }
            }
            else if (newsc.StartsWith(GlobalFile.Language.GetString("*Umschalt")) == true)
            {
                // IndexOf("+") + 2 skips both the "+" and the "F". For example, "X+F11" yields
                // "11", which maps to column 10 of row 1.
                int mySelected = (int)Math.Round(Conversion.Val(newsc.Substring(newsc.IndexOf("+") + 2)));
                if (mySelected >= 1 && mySelected <= 12)
                {
                    dgvShortCuts[mySelected - 1, 1].Style.BackColor = Color.DarkCyan;
                    dgvShortCuts.CurrentCell = dgvShortCuts[mySelected - 1, 1];
                }
            }
            else
            {
                if (newsc.StartsWith(GlobalFile.Language.GetString("*Strg")) == true)
                {
                    // Decides between a function key and a letter by the single character after
                    // "+".
                    if (Operators.CompareString(Conversions.ToString(newsc[newsc.IndexOf("+") + 1]), "F", false) == 0)
                    {
                        int mySelected = (int)Math.Round(Conversion.Val(newsc.Substring(newsc.IndexOf("+") + 2)));
                        if (mySelected >= 1 && mySelected <= 12)
                        {
                            dgvShortCuts[mySelected - 1, 2].Style.BackColor = Color.DarkCyan;
                            dgvShortCuts.CurrentCell = dgvShortCuts[mySelected - 1, 2];
                        }
                    }
                    else
                    {
                        // A letter shortcut puts its last character into the combo cell of the
                        // "*Strg" row. For example, "X+K" stores "K".
                        dgvShortCuts[12, 2].Value = newsc[newsc.Length - 1].ToString();
                        dgvShortCuts[12, 2].Style.BackColor = Color.DarkCyan;
                        dgvShortCuts.CurrentCell = dgvShortCuts[12, 2];
                    }
                }
                else if (newsc.StartsWith(GlobalFile.Language.GetString("*Alt")) == true)
                {
                    if (Operators.CompareString(Conversions.ToString(newsc[newsc.IndexOf("+") + 1]), "F", false) == 0)
                    {
                        int mySelected = (int)Math.Round(Conversion.Val(newsc.Substring(newsc.IndexOf("+") + 2)));
                        if (mySelected >= 1 && mySelected <= 12)
                        {
                            dgvShortCuts[mySelected - 1, 3].Style.BackColor = Color.DarkCyan;
                            dgvShortCuts.CurrentCell = dgvShortCuts[mySelected - 1, 3];
                        }
                    }
                    else
                    {
                        dgvShortCuts[12, 3].Value = newsc[newsc.Length - 1].ToString();
                        dgvShortCuts[12, 3].Style.BackColor = Color.DarkCyan;
                        dgvShortCuts.CurrentCell = dgvShortCuts[12, 3];
                    }
                }
                else if (newsc.Length == 1 && Strings.Asc(newsc) >= 65 && Strings.Asc(newsc) <= 90)
                {
                    dgvShortCuts[12, 0].Value = newsc;
                    dgvShortCuts[12, 0].Style.BackColor = Color.DarkCyan;
                    dgvShortCuts.CurrentCell = dgvShortCuts[12, 0];
                }
                else
                {
                    // Clears the current cell so no cell appears chosen, for example when the text
                    // is the "*None" translation.
                    dgvShortCuts.CurrentCell = null;
                }
            }
        }

        /// <summary>
        /// Read by the caller after the dialog closes. It returns whatever the last handler wrote,
        /// or the constructor value if nothing changed.
        /// </summary>
        public string getShortcut
        {
            get
            {
                return myShortCut;
            }
        }

        private void frmShortcuts_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        private void frmShortcuts_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so Return reaches the form even while the grid has focus. The form
            // then presses OK, whose DialogResult closes the dialog.
            if (e.KeyCode == Keys.Return)
            {
                btnOK.PerformClick();
            }
        }

        private void frmShortcuts_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        private void frmShortcuts_Load(object sender, EventArgs e)
        {
            // Form and control texts are translation keys starting with "*" and are replaced by
            // their translations here.
            Text = GlobalFile.Language.GetString(Text);
            foreach (Control ctrl in Controls)
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
            var dgv = dgvShortCuts;
            // Four rows give one row per modifier state. Row 0 gets no header text.
            dgv.RowCount = 4;
            dgv.Rows[1].HeaderCell.Value = GlobalFile.Language.GetString("*Umschalt");
            dgv.Rows[2].HeaderCell.Value = GlobalFile.Language.GetString("*Strg");
            dgv.Rows[3].HeaderCell.Value = GlobalFile.Language.GetString("*Alt");
            // Column 12 stays editable so its combo can open. Its "*Umschalt" cell is locked, and
            // CellPainting greys it out.
            dgv.Columns[12].ReadOnly = false;
            dgv[12, 1].ReadOnly = true;
            dgv[0, 0].Selected = false;
            for (int i = 0, loopTo = 11; i <= loopTo; i++)
            {
                // The F-key cells are read-only, so clicking one only moves the current cell,
                // which CurrentCellChanged turns into a shortcut.
                for (int i2 = 0, loopTo1 = 3; i2 <= loopTo1; i2++)
                    dgv[i, i2].ReadOnly = true;
            }

            dgv = null;
            // This must run before the handler below is attached. Otherwise the CurrentCell
            // assignments in setSelected would rewrite myShortCut.
            setSelected(myShortCut);
            dgvShortCuts.CurrentCellChanged += dgvShortCuts_CurrentCellChanged;
            GlobalFile.LoadFormState(this, "");
        }

        private void dgvShortCuts_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // Paints only the grey background for the "*Umschalt" letter cell. Setting Handled
            // skips the default painting, so no value is drawn there.
            if (e.ColumnIndex == 12 && e.RowIndex == 1)
            {
                e.CellStyle.BackColor = Color.LightGray;
                e.PaintBackground(e.CellBounds, true);
                e.Handled = true;
            }
        }

        private void dgvShortCuts_CurrentCellChanged(object sender, EventArgs e)
        {
            if (dgvShortCuts.CurrentCell != null)
            {
                int x = dgvShortCuts.CurrentCell.ColumnIndex;
                int y = dgvShortCuts.CurrentCell.RowIndex;
                // Function-key cell: every F-key cell and the "*Strg" and "*Alt" letter cells are
                // reset to white before the chosen cell is highlighted.
                if (x >= 0 && x <= 11)
                {
                    if (y >= 0)
                    {
                        for (int i = 0, loopTo = 11; i <= loopTo; i++)
                        {
                            for (int i2 = 0, loopTo1 = 3; i2 <= loopTo1; i2++)
                                dgvShortCuts[i, i2].Style.BackColor = Color.White;
                        }

                        dgvShortCuts[12, 2].Style.BackColor = Color.White;
                        dgvShortCuts[12, 3].Style.BackColor = Color.White;
                        dgvShortCuts[x, y].Style.BackColor = Color.DarkCyan;
                        // Deselecting stops the selection colour from hiding the dark cyan
                        // highlight.
                        dgvShortCuts[x, y].Selected = false;
                        switch (y)
                        {
                            case 0:
                                {
                                    // This builds the same text setSelected parses. For example, x
                                    // = 4 in row 2 gives the "*Strg" text + " + F 5".
                                    myShortCut = "F " + (x + 1).ToString();
                                    break;
                                }

                            case 1:
                                {
                                    myShortCut = GlobalFile.Language.GetString("*Umschalt") + " + F " + (x + 1).ToString();
                                    break;
                                }

                            case 2:
                                {
                                    myShortCut = GlobalFile.Language.GetString("*Strg") + " + F " + (x + 1).ToString();
                                    break;
                                }

                            case 3:
                                {
                                    myShortCut = GlobalFile.Language.GetString("*Alt") + " + F " + (x + 1).ToString();
                                    break;
                                }
                        }

                        // Clears the letter combos so they show no leftover letter next to the
                        // chosen function key.
                        dgvShortCuts[12, 2].Value = "";
                        dgvShortCuts[12, 3].Value = "";
                    }
                }
                else if (x == 12)
                {
                    if (y == 2)
                    {
                        for (int i = 0, loopTo2 = 11; i <= loopTo2; i++)
                        {
                            for (int i2 = 0, loopTo3 = 3; i2 <= loopTo3; i2++)
                                dgvShortCuts[i, i2].Style.BackColor = Color.White;
                        }

                        dgvShortCuts[12, 3].Style.BackColor = Color.White;
                        dgvShortCuts[12, 3].Value = "";
                        dgvShortCuts[12, 0].Style.BackColor = Color.White;
                        dgvShortCuts[12, 0].Value = "";
                        dgvShortCuts[x, y].Style.BackColor = Color.DarkCyan;
                    }
                    else if (y == 3)
                    {
                        for (int i = 0, loopTo4 = 11; i <= loopTo4; i++)
                        {
                            for (int i2 = 0, loopTo5 = 3; i2 <= loopTo5; i2++)
                                dgvShortCuts[i, i2].Style.BackColor = Color.White;
                        }

                        dgvShortCuts[12, 2].Style.BackColor = Color.White;
                        dgvShortCuts[12, 2].Value = "";
                        dgvShortCuts[12, 0].Style.BackColor = Color.White;
                        dgvShortCuts[12, 0].Value = "";
                        dgvShortCuts[x, y].Style.BackColor = Color.DarkCyan;
                    }
                    else if (y == 0)
                    {
                        for (int i = 0, loopTo6 = 11; i <= loopTo6; i++)
                        {
                            for (int i2 = 0, loopTo7 = 3; i2 <= loopTo7; i2++)
                                dgvShortCuts[i, i2].Style.BackColor = Color.White;
                        }

                        dgvShortCuts[12, 2].Style.BackColor = Color.White;
                        dgvShortCuts[12, 2].Value = "";
                        dgvShortCuts[12, 3].Style.BackColor = Color.White;
                        dgvShortCuts[12, 3].Value = "";
                        dgvShortCuts[x, y].Style.BackColor = Color.DarkCyan;
                    }
                }
            }
        }

        /// <summary>
        /// Hooks the combo editor so that choosing a letter updates the shortcut at once, without
        /// the user leaving the cell.
        /// </summary>
        private void dgvShortCuts_EditinControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Column 12 is the only editable column with the letter combo; the first cell also
            // shows a text box while the rows are made, before Load sets it read-only.
            var combo = e.Control as ComboBox;
            if (combo != null)
            {
                combo.SelectedIndexChanged += comboBoxSelectionChanged;
            }
        }

        private void comboBoxSelectionChanged(object sender, EventArgs e)
        {
            // The current cell's row picks the modifier prefix. For example, choosing "K" in row 3
            // gives the "*Alt" text + " + K".
            if (dgvShortCuts.CurrentCell.RowIndex == 2)
            {
                myShortCut = GlobalFile.Language.GetString("*Strg") + " + " + ((ComboBox)sender).SelectedItem.ToString();
            }
            else if (dgvShortCuts.CurrentCell.RowIndex == 3)
            {
                myShortCut = GlobalFile.Language.GetString("*Alt") + " + " + ((ComboBox)sender).SelectedItem.ToString();
            }
            else if (dgvShortCuts.CurrentCell.RowIndex == 0)
            {
                myShortCut = ((ComboBox)sender).SelectedItem.ToString();
            }
        }

        private void btnNoShortCut_Click(object sender, EventArgs e)
        {
            // The designer gives this button DialogResult OK, so the dialog closes and getShortcut
            // returns the translated "*None" text.
            myShortCut = GlobalFile.Language.GetString("*None");
        }
    }
}
