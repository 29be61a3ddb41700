/*
 * Searches the string cells of a DataGridView given at construction and can replace the matched
 * text, as a small tool window over that grid. SearchNext scans from a saved row and column
 * cursor, highlights the first case-insensitive match inside the cell's edit box, then moves the
 * cursor past that cell so the next call carries on from there. Typing in the search box resets
 * the cursor. Replace works on the current cell, while Replace All counts matches, asks for
 * confirmation and then edits every matching cell. Search and replace histories are read from
 * files under GlobalFile.SysPath on load, feed the text boxes' autocomplete and are written back
 * on closing.
 */
#pragma warning disable CS0108, CS0162, CS0169, CS0219

using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public class frmSearch : Form
    {
        private System.ComponentModel.IContainer components;
        private TextBox _txtSearch;
        private Button _btnSearch;
        private CheckBox _chkReplace;
        private TextBox _txtReplace;
        private Button _btnReplaceAll;
        private Button _btnReplace;
        private GroupBox _grpSearch;
        private GroupBox _grpReplace;
        /// <summary>
        /// Static, so the last search text outlives this form instance: FormClosing stores it and
        /// the next form's Load puts it back in the search box.
        /// </summary>
        private static string lastSearchText;
        /// <summary>
        /// Grid being searched and edited, assigned by the constructors.
        /// </summary>
        private DataGridView dgv;
        /// <summary>
        /// When false, Load disables the replace checkbox and box, and chkReplace_CheckedChanged
        /// does nothing, so the replace buttons keep their disabled start state.
        /// </summary>
        private bool searchReplaceEnabled;
        /// <summary>
        /// Text the replace helpers match against; replaceString and btnReplace_Click read it, not
        /// the search box.
        /// </summary>
        private string searchText;
        /// <summary>
        /// Row part of the search cursor; -1 means unset, which lets btnSearch_Click seed it from
        /// the grid's current cell.
        /// </summary>
        private int rowIndex;
        /// <summary>
        /// Column part of the search cursor; -1 means unset, like rowIndex.
        /// </summary>
        private int colIndex;
        /// <summary>
        /// Search history, created in Load and saved in FormClosing.
        /// </summary>
        private AutoCompleteStringCollection acSList;
        /// <summary>
        /// Replace history, created in Load and saved in FormClosing.
        /// </summary>
        private AutoCompleteStringCollection acRList;
        /// <summary>
        /// -1 scans all columns; a value from 0 to ColumnCount - 1 scans only that column; any
        /// other value makes SearchNext scan nothing and go straight to its closing message.
        /// </summary>
        private int SearchCol;
        /// <summary>
        /// Caption set through SetTitle; when null or empty, Load translates the designer caption
        /// instead.
        /// </summary>
        private string title;
        /// <summary>
        /// True until a match is found after the last reset. SearchNext reads it to choose the "not
        /// found" message or the "end of search" message.
        /// </summary>
        private bool noMatch;
        /// <summary>
        /// Disposes the designer components, then calls the base in finally so base disposal runs
        /// even if component disposal throws.
        /// </summary>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Builds the controls through the wrapping properties below, so each assignment also
        /// attaches that control's event handler. Texts starting with "*" are keys that Load passes
        /// through GlobalFile.Language.GetString. All three buttons start disabled.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.txtSearch = new TextBox();
            this.btnSearch = new Button();
            this.chkReplace = new CheckBox();
            this.txtReplace = new TextBox();
            this.btnReplaceAll = new Button();
            this.btnReplace = new Button();
            this.grpSearch = new GroupBox();
            this.grpReplace = new GroupBox();

            grpSearch.SuspendLayout();
            grpReplace.SuspendLayout();
            this.SuspendLayout();

            // txtSearch
            txtSearch.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtSearch.Location = new System.Drawing.Point(6, 19);
            txtSearch.Name = "txtSearch";
            txtSearch.Size = new System.Drawing.Size(282, 20);
            txtSearch.TabIndex = 0;

            // btnSearch
            btnSearch.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnSearch.Enabled = false;
            btnSearch.Location = new System.Drawing.Point(198, 135);
            btnSearch.Name = "btnSearch";
            btnSearch.Size = new System.Drawing.Size(96, 20);
            btnSearch.TabIndex = 1;
            btnSearch.Text = "*frmSearch_btnContinueSearch";
            btnSearch.UseVisualStyleBackColor = true;

            // chkReplace
            chkReplace.AutoSize = true;
            chkReplace.Location = new System.Drawing.Point(6, 0);
            chkReplace.Name = "chkReplace";
            chkReplace.Size = new System.Drawing.Size(142, 17);
            chkReplace.TabIndex = 5;
            chkReplace.Text = "*frmSearch_chkReplace";
            chkReplace.UseVisualStyleBackColor = true;

            // txtReplace
            txtReplace.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            txtReplace.Enabled = false;
            txtReplace.Location = new System.Drawing.Point(6, 19);
            txtReplace.Name = "txtReplace";
            txtReplace.Size = new System.Drawing.Size(282, 20);
            txtReplace.TabIndex = 6;

            // btnReplaceAll
            btnReplaceAll.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnReplaceAll.Enabled = false;
            btnReplaceAll.Location = new System.Drawing.Point(192, 45);
            btnReplaceAll.Name = "btnReplaceAll";
            btnReplaceAll.Size = new System.Drawing.Size(96, 20);
            btnReplaceAll.TabIndex = 8;
            btnReplaceAll.Text = "*frmSearch_btnReplaceAll";
            btnReplaceAll.UseVisualStyleBackColor = true;

            // btnReplace
            btnReplace.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnReplace.Enabled = false;
            btnReplace.Location = new System.Drawing.Point(90, 45);
            btnReplace.Name = "btnReplace";
            btnReplace.Size = new System.Drawing.Size(96, 20);
            btnReplace.TabIndex = 9;
            btnReplace.Text = "*frmSearch_btnReplace";
            btnReplace.UseVisualStyleBackColor = true;

            // grpSearch
            grpSearch.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            grpSearch.Controls.Add(this.txtSearch);
            grpSearch.Location = new System.Drawing.Point(6, 6);
            grpSearch.Name = "grpSearch";
            grpSearch.Size = new System.Drawing.Size(294, 52);
            grpSearch.TabIndex = 10;
            grpSearch.TabStop = false;
            grpSearch.Text = "*frmSearch_grpSearch";

            // grpReplace
            grpReplace.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            grpReplace.Controls.Add(this.txtReplace);
            grpReplace.Controls.Add(this.btnReplaceAll);
            grpReplace.Controls.Add(this.btnReplace);
            grpReplace.Controls.Add(this.chkReplace);
            grpReplace.Location = new System.Drawing.Point(6, 64);
            grpReplace.Name = "grpReplace";
            grpReplace.Size = new System.Drawing.Size(294, 74);
            grpReplace.TabIndex = 11;
            grpReplace.TabStop = false;

            // frmSearch
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(307, 157);
            this.Controls.Add(this.grpReplace);
            this.Controls.Add(this.grpSearch);
            this.Controls.Add(this.btnSearch);
            this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            this.KeyPreview = true;
            this.MaximumSize = new System.Drawing.Size(800, 196);
            this.MinimumSize = new System.Drawing.Size(250, 196);
            this.Name = "frmSearch";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "*frmSearch";
            this.TopMost = true;

            grpSearch.ResumeLayout(false);
            grpSearch.PerformLayout();
            grpReplace.ResumeLayout(false);
            grpReplace.PerformLayout();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// The setter unhooks the handler from the old control before hooking the new one, so
        /// swapping the control leaves exactly one TextChanged subscription. The other wrapping
        /// properties follow the same pattern.
        /// </summary>
        internal virtual TextBox txtSearch
        {
            get { return _txtSearch; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_txtSearch != null)
                    _txtSearch.TextChanged -= new System.EventHandler(this.txtSearch_TextChanged);
                _txtSearch = value;
                if (_txtSearch != null)
                    _txtSearch.TextChanged += new System.EventHandler(this.txtSearch_TextChanged);
            }
        }

        /// <summary>
        /// Click is routed to btnSearch_Click.
        /// </summary>
        internal virtual Button btnSearch
        {
            get { return _btnSearch; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnSearch != null)
                    _btnSearch.Click -= new System.EventHandler(this.btnSearch_Click);
                _btnSearch = value;
                if (_btnSearch != null)
                    _btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            }
        }

        /// <summary>
        /// CheckedChanged is routed to chkReplace_CheckedChanged.
        /// </summary>
        internal virtual CheckBox chkReplace
        {
            get { return _chkReplace; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_chkReplace != null)
                    _chkReplace.CheckedChanged -= new System.EventHandler(this.chkReplace_CheckedChanged);
                _chkReplace = value;
                if (_chkReplace != null)
                    _chkReplace.CheckedChanged += new System.EventHandler(this.chkReplace_CheckedChanged);
            }
        }

        /// <summary>
        /// No handler is attached; the replace box is only read.
        /// </summary>
        internal virtual TextBox txtReplace
        {
            get { return _txtReplace; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtReplace = value; }
        }

        /// <summary>
        /// Click is routed to btnReplaceAll_Click.
        /// </summary>
        internal virtual Button btnReplaceAll
        {
            get { return _btnReplaceAll; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnReplaceAll != null)
                    _btnReplaceAll.Click -= new System.EventHandler(this.btnReplaceAll_Click);
                _btnReplaceAll = value;
                if (_btnReplaceAll != null)
                    _btnReplaceAll.Click += new System.EventHandler(this.btnReplaceAll_Click);
            }
        }

        /// <summary>
        /// Click is routed to btnReplace_Click.
        /// </summary>
        internal virtual Button btnReplace
        {
            get { return _btnReplace; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnReplace != null)
                    _btnReplace.Click -= new System.EventHandler(this.btnReplace_Click);
                _btnReplace = value;
                if (_btnReplace != null)
                    _btnReplace.Click += new System.EventHandler(this.btnReplace_Click);
            }
        }

        /// <summary>
        /// Plain holder with no event wiring.
        /// </summary>
        internal virtual GroupBox grpSearch
        {
            get { return _grpSearch; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _grpSearch = value; }
        }

        internal virtual GroupBox grpReplace
        {
            get { return _grpReplace; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _grpReplace = value; }
        }

        /// <summary>
        /// Saves the form state under the same empty key that Load uses, and keeps the search text
        /// in the static field for the next instance.
        /// </summary>
        private void frmSearch_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            lastSearchText = txtSearch.Text;

            try
            {
                StreamWriter strWriter;
                // A list is written only when it exists and holds entries, so an empty list leaves
                // the previous history file as it was. StreamWriter overwrites an existing file.
                if (acSList != null && acSList.Count > 0)
                {
                    strWriter = new StreamWriter(GlobalFile.SysPath + "sHistory.txt");
                    int loopTo = acSList.Count - 1;
                    var i = 0;
                    for (i = 0; i <= loopTo; i++)
                        strWriter.WriteLine(acSList[i]);

                    strWriter.Close();
                }

                if (acRList != null && acRList.Count > 0)
                {
                    strWriter = new StreamWriter(GlobalFile.SysPath + "rHistory.txt");
                    int loopTo1 = acRList.Count - 1;
                    var i = 0;
                    for (i = 0; i <= loopTo1; i++)
                        strWriter.WriteLine(acRList[i]);

                    strWriter.Close();
                }
            }
            catch (Exception ex)
            {
                // Only the exception's type name is shown.
                Interaction.MsgBox(ex.GetType().ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// KeyPreview is set in InitializeComponent, so these keys arrive here even while a text
        /// box has focus. F3 and Enter call SearchNext directly, skipping btnSearch_Click. That
        /// means no history entry is added and the cursor is not seeded from the current cell, so
        /// an unset cursor is clamped to the top-left cell.
        /// </summary>
        private void frmSearch_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Escape:
                    {
                        Close();
                        break;
                    }

                case Keys.F3:
                case Keys.Return:
                    {
                        SearchNext();
                        break;
                    }
            }
        }

        /// <summary>
        /// Order matters: texts are translated, the history lists are built and attached to
        /// autocomplete, and the saved form state is restored last.
        /// </summary>
        private void frmSearch_Load(object sender, System.EventArgs e)
        {
            if (title != null && title != string.Empty)
            {
                Text = title;
            }
            else
            {
                Text = GlobalFile.Language.GetString(Text);
            }

            // Translates the direct child controls and their children, which covers the text
            // boxes, buttons and checkbox inside the two group boxes.
            foreach (Control c in Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control subC in c.Controls)
                    subC.Text = GlobalFile.Language.GetString(subC.Text);
            }

            // Setting the box raises txtSearch_TextChanged, which enables the search button and
            // resets the cursor and noMatch.
            if (lastSearchText != null && lastSearchText != string.Empty)
                txtSearch.Text = lastSearchText;

            chkReplace.ForeColor = System.Drawing.Color.FromArgb(0, 70, 213);
            acSList = new AutoCompleteStringCollection();
            acRList = new AutoCompleteStringCollection();
            // Starts with an unset cursor, so the first button search begins at the grid's current
            // cell.
            rowIndex = -1;
            colIndex = -1;
            try
            {
                StreamReader strReader;
                if (File.Exists(Path.Combine(GlobalFile.SysPath, "sHistory.txt")))
                {
                    strReader = new StreamReader(Path.Combine(GlobalFile.SysPath, "sHistory.txt"));
                    // Peek returns -1 at end of stream, so every line becomes one history entry.
                    while (strReader.Peek() != -1)
                        acSList.Add(strReader.ReadLine());
                    strReader.Close();
                }

                if (File.Exists(Path.Combine(GlobalFile.SysPath, "rHistory.txt")))
                {
                    strReader = new StreamReader(Path.Combine(GlobalFile.SysPath, "rHistory.txt"));
                    while (strReader.Peek() != -1)
                        acRList.Add(strReader.ReadLine());
                    strReader.Close();
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

            // With replacing turned off the checkbox can't be ticked, so the replace buttons stay
            // disabled from InitializeComponent.
            if (!searchReplaceEnabled)
            {
                chkReplace.Enabled = false;
                txtReplace.Enabled = false;
            }

            txtSearch.AutoCompleteMode = AutoCompleteMode.Suggest;
            txtReplace.AutoCompleteMode = AutoCompleteMode.Suggest;
            txtSearch.AutoCompleteSource = AutoCompleteSource.CustomSource;
            txtReplace.AutoCompleteSource = AutoCompleteSource.CustomSource;
            txtSearch.AutoCompleteCustomSource = acSList;
            txtReplace.AutoCompleteCustomSource = acRList;

            // Counterpart of SaveFormState in FormClosing, using the same empty key.
            GlobalFile.LoadFormState(this, "");
            txtSearch.Focus();
        }

        public void SearchNext()
        {
            try
            {
                // searchText is only taken from the box when it is empty. txtSearch_TextChanged,
                // btnSearch_Click and btnReplaceAll_Click overwrite it.
                if (searchText == null || searchText == string.Empty)
                    searchText = txtSearch.Text;

                // Nothing happens when both the stored text and the box are empty. Cells are
                // tested against txtSearch.Text below.
                if (searchText != null && searchText != string.Empty)
                {
                    var c = StringComparison.InvariantCultureIgnoreCase;
                    // A negative cursor is clamped to the top-left cell.
                    if (rowIndex < 0)
                        rowIndex = 0;
                    if (colIndex < 0)
                        colIndex = 0;
                    // Scans row by row from the cursor. The inner loop starts at colIndex on each
                    // row, and colIndex wraps to 0 as the previous row ends, so only the first row
                    // is partial. Example with 3 columns and cursor (row 2, column 1): the cells
                    // checked are (2,1), (2,2), (3,0), (3,1) and so on.
                    if (SearchCol == -1) // search all columns
                    {
                        int loopTo = rowIndex;
                        var i = dgv.Rows.Count - 1;
                        for (int r = loopTo; r <= i; r++)
                        {
                            int loopTo1 = colIndex;
                            int loopTo2 = dgv.Columns.Count - 1;
                            var j = loopTo1;
                            for (j = loopTo1; j <= loopTo2; j++)
                            {
                                // The indexer takes the column first, then the row.
                                var cell = dgv[j, r];
                                // Only string values are tested, with a culture-invariant
                                // case-insensitive comparison.
                                if (cell.Value != null && cell.Value is string && cell.Value.ToString().IndexOf(txtSearch.Text, c) > -1)
                                {
                                    // Unchecking the box disables the replace buttons, so they are
                                    // enabled again on each match while replacing is on.
                                    if (chkReplace.Checked)
                                    {
                                        btnReplace.Enabled = true;
                                        btnReplaceAll.Enabled = true;
                                    }

                                    // Moving the current cell and opening its editor without
                                    // selecting all lets the match itself be highlighted in the
                                    // editing TextBox.
                                    dgv.CurrentCell = cell;
                                    dgv.BeginEdit(false);
                                    if (dgv.EditingControl != null && dgv.EditingControl is TextBox)
                                    {
                                        TextBox t = (TextBox)dgv.EditingControl;
                                        // Recomputes the position with the same comparison, so the
                                        // first occurrence in the cell is highlighted even if it
                                        // holds several.
                                        int selectStart = t.Text.IndexOf(txtSearch.Text, c);
                                        t.Select(selectStart, txtSearch.Text.Length);
                                        t = null;
                                    }

                                    noMatch = false;
                                    // Moves the cursor just past the matched cell, so the next
                                    // call doesn't find it again. A match in column 1 of 3 leaves
                                    // the cursor at column 2 of the same row, and a match in the
                                    // last column leaves it at column 0 of the next row.
                                    if (dgv.Columns.Count - 1 - colIndex > 0)
                                    {
                                        colIndex += 1;
                                        rowIndex = r;
                                        return;
                                    }
                                    else
                                    {
                                        colIndex = 0;
                                        rowIndex += 1;
                                        return;
                                    }
                                }

                                // Advances the cursor in step with j so that colIndex always names
                                // the cell being tested.
                                if (dgv.Columns.Count - 1 - colIndex > 0)
                                {
                                    colIndex += 1;
                                    rowIndex = r;
                                }
                                else
                                {
                                    colIndex = 0;
                                    rowIndex += 1;
                                }
                            }
                        }
                    }
                    else if (SearchCol >= 0 && SearchCol < dgv.ColumnCount) // Only search the specified column
                    {
                        // Single-column scan: the column is fixed and the cursor moves down only.
                        colIndex = SearchCol;
                        int loopTo3 = rowIndex;
                        var r = dgv.Rows.Count - 1;
                        for (int i = loopTo3; i <= r; i++)
                        {
                            var cell = dgv[SearchCol, i];
                            if (cell.Value != null && cell.Value is string && cell.Value.ToString().IndexOf(txtSearch.Text, c) > -1)
                            {
                                if (chkReplace.Checked)
                                {
                                    btnReplace.Enabled = true;
                                    btnReplaceAll.Enabled = true;
                                }

                                dgv.CurrentCell = cell;
                                dgv.BeginEdit(false);
                                if (dgv.EditingControl != null && dgv.EditingControl is TextBox)
                                {
                                    TextBox t = (TextBox)dgv.EditingControl;
                                    int selectStart = t.Text.IndexOf(txtSearch.Text, c);
                                    t.Select(selectStart, txtSearch.Text.Length);
                                    t = null;
                                }

                                noMatch = false;
                                // The next call resumes on the row below the match.
                                rowIndex += 1;
                                return;
                            }

                            rowIndex += 1;
                        }
                    }

                    // Reached when a scan ends without a match. Since noMatch is cleared by any
                    // match and only set again by a text change, later passes show the end message
                    // rather than "not found".
                    if (noMatch)
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*SearchTextNotFound"), MsgBoxStyle.Information);
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*SearchEnd"), MsgBoxStyle.Information);
                    }

                    // The cursor restarts at the top-left cell, so the next call wraps around the
                    // grid.
                    rowIndex = 0;
                    colIndex = 0;
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Handlers are attached before InitializeComponent. The grid is passed by ref but only its
        /// reference is stored. Replacing is allowed and all columns are searched.
        /// </summary>
        public frmSearch(ref DataGridView grid)
        {
            FormClosing += frmSearch_FormClosing;
            KeyUp += frmSearch_KeyUp;
            Load += frmSearch_Load;
            title = null;
            noMatch = true;
            InitializeComponent();
            dgv = grid;
            searchReplaceEnabled = true;
            SearchCol = -1;
        }

        /// <summary>
        /// Same as the other constructor, except the caller decides whether replacing is allowed.
        /// </summary>
        public frmSearch(ref DataGridView grid, bool searchReplace)
        {
            FormClosing += frmSearch_FormClosing;
            KeyUp += frmSearch_KeyUp;
            Load += frmSearch_Load;
            title = null;
            noMatch = true;
            InitializeComponent();
            dgv = grid;
            searchReplaceEnabled = searchReplace;
            SearchCol = -1;
        }

        /// <summary>
        /// Seeds the cursor from the grid's current cell only when it is unset, which happens after
        /// a text change or on first use. The first search therefore includes the current cell, and
        /// later clicks continue from the saved cursor.
        /// </summary>
        private void btnSearch_Click(object sender, System.EventArgs e)
        {
            searchText = txtSearch.Text;
            if (dgv.CurrentCell != null)
            {
                if (rowIndex == -1)
                    rowIndex = dgv.CurrentCell.RowIndex;
                if (colIndex == -1)
                    colIndex = dgv.CurrentCell.ColumnIndex;
            }

            // Each click adds the texts to the history. The replace text is added only while its
            // box is enabled.
            acSList.Add(txtSearch.Text);
            if (txtReplace.Enabled)
            {
                acRList.Add(txtReplace.Text);
            }

            SearchNext();
        }

        private void txtSearch_TextChanged(object sender, System.EventArgs e)
        {
            // The search button is usable only while the box has text.
            if (txtSearch.Text != string.Empty)
                btnSearch.Enabled = true;
            else
                btnSearch.Enabled = false;

            // search string has changed - start the search over.
            noMatch = true;
            // Keeps the replace helpers' text in step with the box.
            searchText = txtSearch.Text;
            rowIndex = -1;
            colIndex = -1;
        }

        /// <summary>
        /// The replace box and both replace buttons follow the checkbox, but only when replacing
        /// was allowed at construction.
        /// </summary>
        private void chkReplace_CheckedChanged(object sender, System.EventArgs e)
        {
            if (searchReplaceEnabled)
            {
                if (chkReplace.Checked)
                {
                    txtReplace.Enabled = true;
                    btnReplaceAll.Enabled = true;
                    btnReplace.Enabled = true;
                }
                else
                {
                    txtReplace.Enabled = false;
                    btnReplaceAll.Enabled = false;
                    btnReplace.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Replaces the first occurrence of searchText in the cell, found by comparing invariant
        /// lower-case copies, with the replace box text, keeping the text before and after it.
        /// Example: value "Abc abc", search "ABC", replacement "x" gives index 0, so the parts are
        /// "" and " abc", which makes "x abc".
        /// </summary>
        private void replaceString(ref DataGridViewCell c)
        {
            try
            {
                if (c != null)
                {
                    // When the text is absent, IndexOf returns -1 and Substring throws. The catch
                    // below then leaves the cell unchanged.
                    string str1 = c.Value.ToString().Substring(0, c.Value.ToString().ToLowerInvariant().IndexOf(searchText.ToLowerInvariant()));
                    string str2 = c.Value.ToString().Substring(c.Value.ToString().ToLowerInvariant().IndexOf(searchText.ToLowerInvariant()) + searchText.Length);
                    // The cell object itself is updated, so the caller's cell sees the new value.
                    c.Value = str1 + txtReplace.Text + str2;
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// With more than one cell selected, only the selection is processed; otherwise every cell
        /// of the grid is. Matches are counted first and confirmed before any change is made, and
        /// each matching cell gets one replaceString call, so the replacement count is a count of
        /// cells.
        /// </summary>
        private void btnReplaceAll_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Commits any editor SearchNext left open, so the values read below are current.
                dgv.EndEdit();
                searchText = txtSearch.Text;
                int numSelected = dgv.SelectedCells.Count;
                if (searchText != null && searchText != string.Empty)
                {
                    if (numSelected > 1)
                    {
                        var numFound = default(int);
                        int loopTo = numSelected - 1;
                        var i = 0;
                        for (i = 0; i <= loopTo; i++)
                        {
                            var cell = dgv.SelectedCells[i];
                            if (cell.Value != null && cell.Value is string && cell.Value.ToString().ToLowerInvariant().Contains(searchText.ToLowerInvariant()))
                                numFound = numFound + 1;
                        }

                        if (numFound > 0)
                        {
                            // XXX becomes the quoted search text with the count, YYY the quoted
                            // replacement. Example: search "ab", 3 matches, replacement "cd" gives
                            // 'ab'[3] and 'cd'.
                            if (Interaction.MsgBox((GlobalFile.Language.GetString("*ReplaceAllMatches")).Replace("XXX", "'" + searchText + "'[" + numFound + "]").Replace("YYY", "'" + txtReplace.Text + "'"), MsgBoxStyle.Question | MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
                            {
                                int numReplaced = 0;
                                int loopTo1 = numSelected - 1;
                                for (i = 0; i <= loopTo1; i++)
                                {
                                    var cell = dgv.SelectedCells[i];
                                    if (cell.Value != null && cell.Value is string && cell.Value.ToString().ToLowerInvariant().Contains(searchText.ToLowerInvariant()))
                                    {
                                        replaceString(ref cell);
                                        numReplaced++;
                                    }
                                }

                                Interaction.MsgBox((GlobalFile.Language.GetString("*ReplaceCount")).Replace("XXX", numReplaced.ToString()), MsgBoxStyle.Information);
                            }
                        }
                        else
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*SearchTextNotFound"), MsgBoxStyle.Information);
                        }
                    }
                    else
                    {
                        var numFound = 0;
                        int loopTo2 = dgv.Rows.Count - 1;
                        for (int r = 0; r <= loopTo2; r++)
                        {
                            int loopTo3 = dgv.Columns.Count - 1;
                            for (int i = 0; i <= loopTo3; i++)
                            {
                                var cell = dgv[i, r];
                                if (cell.Value != null && cell.Value is string && cell.Value.ToString().ToLowerInvariant().Contains(searchText.ToLowerInvariant()))
                                    numFound = numFound + 1;
                            }
                        }

                        if (numFound > 0)
                        {
                            if (Interaction.MsgBox((GlobalFile.Language.GetString("*ReplaceAllMatches")).Replace("XXX", "'" + searchText + "'[" + numFound + "]").Replace("YYY", "'" + txtReplace.Text + "'"), MsgBoxStyle.Question | MsgBoxStyle.YesNo, null) == MsgBoxResult.Yes)
                            {
                                int numReplaced = 0;
                                int loopTo4 = dgv.Rows.Count - 1;
                                var j = 0;
                                for (int i = 0; i <= loopTo4; i++)
                                {
                                    int loopTo5 = dgv.Columns.Count - 1;
                                    for (j = 0; j <= loopTo5; j++)
                                    {
                                        var cell = dgv[j, i];
                                        if (cell.Value != null && cell.Value is string && cell.Value.ToString().ToLowerInvariant().Contains(searchText.ToLowerInvariant()))
                                        {
                                            replaceString(ref cell);
                                            numReplaced = numReplaced + 1;
                                        }
                                    }
                                }

                                Interaction.MsgBox((GlobalFile.Language.GetString("*ReplaceCount")).Replace("XXX", numReplaced.ToString()), MsgBoxStyle.Information);
                            }
                        }
                        else
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*SearchTextNotFound"), MsgBoxStyle.Information);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string message = ex.ToString();
                GlobalFile.WriteToErrorLog(message);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Replaces the first match in the current cell only, and does not move on to the next
        /// match.
        /// </summary>
        private void btnReplace_Click(object sender, System.EventArgs e)
        {
            // Commits the editor opened by SearchNext before the cell value is read.
            dgv.EndEdit();
            try
            {
                if (dgv.CurrentCell != null && dgv.CurrentCell.Value != null && dgv.CurrentCell.Value is string)
                {
                    string value = dgv.CurrentCell.Value.ToString();
                    // This local hides the colIndex field. Cells in column index 2 are never
                    // replaced here.
                    int colIndex = dgv.CurrentCell.ColumnIndex;
                    if (colIndex != 2 && dgv.CurrentCell.Value.ToString().IndexOf(searchText, StringComparison.InvariantCultureIgnoreCase) > -1)
                    {
                        var withBlock = dgv;
                        var cell = withBlock.CurrentCell;
                        replaceString(ref cell);
                        // Sets the same cell back as the current cell.
                        withBlock.CurrentCell = cell;
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Read on every SearchNext call, so a change takes effect on the next search.
        /// </summary>
        public int SearchColumn
        {
            get
            {
                return SearchCol;
            }

            set
            {
                SearchCol = value;
            }
        }

        /// <summary>
        /// Null or empty input is ignored. Load is the only place that reads the title, so it must
        /// be set before the form loads.
        /// </summary>
        public void SetTitle(string str)
        {
            if (str != null && str != string.Empty)
                title = str;
        }
    }
}
