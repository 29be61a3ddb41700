/*
 * Shows a dialog that lists the entries read from InvalidFonts.txt in the current project folder
 * in a read-only grid. On load it restores the saved window state and translates the caption, the
 * top-level control texts and the column headers through the language lookup. It then fills the
 * grid with one row per accepted line of the file. The Escape key, the close button and the window
 * frame all close the dialog, and closing stores the window state. A help request opens a fixed
 * help topic.
 */
#pragma warning disable IDE1006, BC42016, BC42017, BC42018, BC42019, BC42020, BC42021, BC42022, BC42024, BC42025, BC42029, BC42030, BC42031, BC42032, BC42036, BC42099, BC42104, BC42105, BC42107, BC42303, BC42304, BC42309, BC42322, BC50001

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    [DesignerGenerated()]
    public class frmInvalidFontList : Form
    {
        private IContainer components;

        /// <summary>
        /// These handlers are attached before InitializeComponent runs. The close button's Click
        /// handler is attached separately, by the btnClose setter, when InitializeComponent assigns
        /// the button.
        /// </summary>
        public frmInvalidFontList() : base()
        {
            HelpRequested += frmInvalidFontList_HelpRequested;
            Load += frmInvalidFontList_Load;
            KeyUp += frmHinweise_KeyUp;
            FormClosing += frmInvalidFontList_FormClosing;
            InitializeComponent();
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // The components container is disposed only on an explicit dispose and only if it
                // was created. The base dispose is in the finally block, so it still runs if that
                // call throws.
                if (disposing && components is object)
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
        /// Only clmPic, clmField, clmLanguage and clmFont are added to the grid, in that order.
        /// GetInvalidFonts fills cells by position 0 to 3, so the order must match that method.
        /// Header and button texts are lookup keys that the Load handler translates.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var CellStyle = new DataGridViewCellStyle();
            var CellStyle3 = new DataGridViewCellStyle();
            var CellStyle4 = new DataGridViewCellStyle();
            var CellStyle5 = new DataGridViewCellStyle();
            var CellStyle6 = new DataGridViewCellStyle();
            var CellStyle7 = new DataGridViewCellStyle();
            var CellStyle8 = new DataGridViewCellStyle();
            var CellStyle9 = new DataGridViewCellStyle();
            var CellStyle10 = new DataGridViewCellStyle();
            dgvInvalidFonts = new DataGridView();
            btnClose = new Button();
            DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
            DataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
            clmPic = new DataGridViewTextBoxColumn();
            clmField = new DataGridViewTextBoxColumn();
            clmLanguage = new DataGridViewTextBoxColumn();
            clmFont = new DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)this.dgvInvalidFonts).BeginInit();
            SuspendLayout();
            dgvInvalidFonts.AllowUserToAddRows = false;
            dgvInvalidFonts.AllowUserToDeleteRows = false;
            dgvInvalidFonts.AllowUserToResizeColumns = false;
            dgvInvalidFonts.AllowUserToResizeRows = false;
            dgvInvalidFonts.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            CellStyle.BackColor = SystemColors.Control;
            CellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            CellStyle.ForeColor = SystemColors.WindowText;
            CellStyle.SelectionBackColor = SystemColors.Highlight;
            CellStyle.SelectionForeColor = SystemColors.HighlightText;
            CellStyle.WrapMode = DataGridViewTriState.True;
            dgvInvalidFonts.ColumnHeadersDefaultCellStyle = CellStyle;
            dgvInvalidFonts.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvInvalidFonts.Columns.AddRange(new DataGridViewColumn[] { clmPic, clmField, clmLanguage, clmFont });
            CellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter;
            CellStyle3.BackColor = SystemColors.Window;
            CellStyle3.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            CellStyle3.ForeColor = SystemColors.ControlText;
            CellStyle3.SelectionBackColor = SystemColors.Highlight;
            CellStyle3.SelectionForeColor = SystemColors.HighlightText;
            CellStyle3.WrapMode = DataGridViewTriState.False;
            dgvInvalidFonts.DefaultCellStyle = CellStyle3;
            dgvInvalidFonts.Location = new Point(0, 0);
            dgvInvalidFonts.Name = "dgvInvalidFonts";
            dgvInvalidFonts.ReadOnly = true;
            dgvInvalidFonts.RowHeadersVisible = false;
            dgvInvalidFonts.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvInvalidFonts.Size = new Size(468, 222);
            dgvInvalidFonts.StandardTab = true;
            dgvInvalidFonts.TabIndex = 0;
            btnClose.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            btnClose.Location = new Point(357, 228);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(108, 29);
            btnClose.TabIndex = 16;
            btnClose.Text = "*btnClose";
            btnClose.UseVisualStyleBackColor = true;
            DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            CellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter;
            DataGridViewTextBoxColumn1.DefaultCellStyle = CellStyle4;
            DataGridViewTextBoxColumn1.HeaderText = "*frmInvalidFontList_clmPic";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Width = 155;
            DataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            CellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter;
            DataGridViewTextBoxColumn2.DefaultCellStyle = CellStyle5;
            DataGridViewTextBoxColumn2.HeaderText = "*frmInvalidFontList_clmField";
            DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            DataGridViewTextBoxColumn2.ReadOnly = true;
            DataGridViewTextBoxColumn2.Width = 162;
            DataGridViewTextBoxColumn3.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            CellStyle6.Alignment = DataGridViewContentAlignment.MiddleCenter;
            DataGridViewTextBoxColumn3.DefaultCellStyle = CellStyle6;
            DataGridViewTextBoxColumn3.HeaderText = "*frmInvalidFontList_clmFont";
            DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            DataGridViewTextBoxColumn3.ReadOnly = true;
            DataGridViewTextBoxColumn4.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            CellStyle7.Alignment = DataGridViewContentAlignment.MiddleCenter;
            DataGridViewTextBoxColumn4.DefaultCellStyle = CellStyle7;
            DataGridViewTextBoxColumn4.HeaderText = "*frmInvalidFontList_clmFont";
            DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            DataGridViewTextBoxColumn4.ReadOnly = true;
            clmPic.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            CellStyle8.Alignment = DataGridViewContentAlignment.MiddleCenter;
            clmPic.DefaultCellStyle = CellStyle8;
            clmPic.HeaderText = "*frmInvalidFontList_clmPic";
            clmPic.Name = "clmPic";
            clmPic.ReadOnly = true;
            clmPic.Width = 155;
            clmField.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            CellStyle9.Alignment = DataGridViewContentAlignment.MiddleCenter;
            clmField.DefaultCellStyle = CellStyle9;
            clmField.HeaderText = "*frmInvalidFontList_clmField";
            clmField.Name = "clmField";
            clmField.ReadOnly = true;
            clmField.Width = 162;
            clmLanguage.HeaderText = "*frmInvalidFontList_clmLang";
            clmLanguage.Name = "clmLanguage";
            clmLanguage.ReadOnly = true;
            clmFont.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            CellStyle10.Alignment = DataGridViewContentAlignment.MiddleCenter;
            clmFont.DefaultCellStyle = CellStyle10;
            clmFont.HeaderText = "*frmInvalidFontList_clmFont";
            clmFont.Name = "clmFont";
            clmFont.ReadOnly = true;
            AutoScaleDimensions = new SizeF(6.0F, 13.0F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(Conversions.ToInteger(Conversions.ToByte(222)), Conversions.ToInteger(Conversions.ToByte(222)), Conversions.ToInteger(Conversions.ToByte(222)));
            ClientSize = new Size(468, 260);
            Controls.Add(dgvInvalidFonts);
            Controls.Add(btnClose);
            KeyPreview = true;
            MinimizeBox = false;
            Name = "frmInvalidFontList";
            ShowIcon = false;
            ShowInTaskbar = false;
            Text = "*frmInvalidFontList";
            ((System.ComponentModel.ISupportInitialize)this.dgvInvalidFonts).EndInit();
            ResumeLayout(false);
        }

        private DataGridView _dgvInvalidFonts;
        internal virtual DataGridView dgvInvalidFonts
        {
            get
            {
                return _dgvInvalidFonts;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvInvalidFonts = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        private Button _btnClose;
        internal virtual Button btnClose
        {
            get
            {
                return _btnClose;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The handler moves from the old button to the new one, so replacing the button
                // never leaves it without a handler or with two.
                EventHandler value1 = btnClose_Click;
                if (_btnClose != null)
                {
                    _btnClose.Click -= value1;
                }

                _btnClose = value;
                if (_btnClose != null)
                {
                    _btnClose.Click += value1;
                }
            }
        }

        private DataGridViewTextBoxColumn _clmPic;
        internal virtual DataGridViewTextBoxColumn clmPic
        {
            get
            {
                return _clmPic;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmPic = value;
            }
        }

        private DataGridViewTextBoxColumn _clmField;
        internal virtual DataGridViewTextBoxColumn clmField
        {
            get
            {
                return _clmField;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmField = value;
            }
        }

        private DataGridViewTextBoxColumn _clmLanguage;
        internal virtual DataGridViewTextBoxColumn clmLanguage
        {
            get
            {
                return _clmLanguage;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmLanguage = value;
            }
        }

        private DataGridViewTextBoxColumn _clmFont;
        internal virtual DataGridViewTextBoxColumn clmFont
        {
            get
            {
                return _clmFont;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmFont = value;
            }
        }

        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            get
            {
                return _DataGridViewTextBoxColumn4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }

        private void frmInvalidFontList_FormClosing(object sender, FormClosingEventArgs e)
        {
            // This handler runs on every way of closing (Escape, button or frame), so the window
            // state is saved each time.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmInvalidFontList_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 7580);
        }

        private void frmHinweise_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Escape still reaches this handler when the grid has focus because
            // InitializeComponent sets KeyPreview.
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        private void frmInvalidFontList_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");
            Text = GlobalFile.Language.GetString(Text);
            // Only top-level controls are walked here, which are the grid and the close button.
            // Column headers are not controls, so the next loop translates them.
            var enumerator = Controls.GetEnumerator();
            Control control;
            while (enumerator.MoveNext())
            {
                control = (Control)enumerator.Current;
                control.Text = GlobalFile.Language.GetString(control.Text);
            }

            var enumerator1 = dgvInvalidFonts.Columns.GetEnumerator();
            DataGridViewColumn columnHeader;
            while (enumerator1.MoveNext())
            {
                columnHeader = (DataGridViewColumn)enumerator1.Current;
                // A header value is an object, so it is converted to a string before the lookup
                // and the translated string is stored back.
                columnHeader.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(columnHeader.HeaderCell.Value));
            }

            // Rows are loaded last, after the headers and labels are already translated.
            GetInvalidFonts();
        }

        private void GetInvalidFonts()
        {
            try
            {
                // This array marks each (container, field, font) triple already shown. It accepts
                // a container number 0 to 98, a field 0 to 98 and a font 0 to 255. An index
                // outside those ranges throws, and the catch below then ends loading with the rows
                // added so far.
                var lMarkings = new byte[99, 99, 256];
                string FileName = Path.Combine(GlobalFile.glbProject.Path, "InvalidFonts.txt");
                if (File.Exists(FileName))
                {
                    string sLine = string.Empty;
                    char[] ch = new[] { ';' };
                    var fStream = new FileStream(FileName, FileMode.Open, FileAccess.Read);
                    // The file is read as UTF-16 text, one entry per line.
                    var sr = new StreamReader(fStream, Encoding.Unicode);
                    string[] values;
                    while (sr.Peek() > -1)
                    {
                        sLine = sr.ReadLine();
                        // Blank lines are skipped.
                        if ((sLine ?? "") != (string.Empty ?? ""))
                        {
                            // With a limit of 4, the last field keeps any further semicolons. For
                            // example, "-2;10203;5;A;B" gives "-2", "10203", "5" and "A;B".
                            values = sLine.Split(ch, 4);
                            // A line is shown only if it has four fields and the first three parse
                            // as integers. Any other line is ignored without a message.
                            if (values.Length == 4
                                    && int.TryParse(values[0], out int index1)
                                    && int.TryParse(values[1], out int index2)
                                    && int.TryParse(values[2], out int index3)
                                    && values[3] is object)
                            {
                                // A first field of zero or less is a container entry whose number
                                // is its negation. A positive first field is a picture entry.
                                if (index1 <= 0)
                                {
                                    // Large field numbers are reduced by 10000 plus 100 times the
                                    // container number. For example, container -2 with field 10203
                                    // gives 10203 - (10000 + 200) = 3.
                                    if (index2 >= 10000)
                                        index2 -= 10000 + 100 * index1 * -1;
                                    // Container entries are listed once per triple. Picture
                                    // entries below are not deduplicated, so repeated lines give
                                    // repeated rows.
                                    if (lMarkings[index1 * -1, index2, index3] == 0)
                                    {
                                        if (dgvInvalidFonts.RowCount < int.MaxValue)
                                        {
                                            dgvInvalidFonts.Rows.Add();
                                            // RowCount - 1 is the row just added. The first cell
                                            // joins a translated label with the container number.
                                            dgvInvalidFonts[0, dgvInvalidFonts.RowCount - 1].Value = GlobalFile.Language.GetString("*Container_Generell") + " " + (index1 * -1).ToString();
                                            dgvInvalidFonts[1, dgvInvalidFonts.RowCount - 1].Value = index2;
                                            dgvInvalidFonts[2, dgvInvalidFonts.RowCount - 1].Value = index3;
                                            dgvInvalidFonts[3, dgvInvalidFonts.RowCount - 1].Value = values[3];
                                        }

                                        // The triple is marked after its row is added, so later
                                        // identical lines are skipped.
                                        lMarkings[index1 * -1, index2, index3] = 255;
                                    }
                                }
                                else if (dgvInvalidFonts.RowCount < int.MaxValue)
                                {
                                    dgvInvalidFonts.Rows.Add();
                                    // Picture rows use the same cell layout as container rows,
                                    // with a different translated label and the first field as the
                                    // number.
                                    dgvInvalidFonts[0, dgvInvalidFonts.RowCount - 1].Value = GlobalFile.Language.GetString("*Picture_Generell") + " " + index1.ToString();
                                    dgvInvalidFonts[1, dgvInvalidFonts.RowCount - 1].Value = index2;
                                    dgvInvalidFonts[2, dgvInvalidFonts.RowCount - 1].Value = index3;
                                    dgvInvalidFonts[3, dgvInvalidFonts.RowCount - 1].Value = values[3];
                                }
                            }
                        }
                    }

                    // The reader and stream are closed only after the whole file has been read. If
                    // the file does not exist, the grid stays empty.
                    sr.Close();
                    sr.Dispose();
                    sr = null;
                    fStream.Close();
                    fStream.Dispose();
                    fStream = null;
                    ch = null;
                    values = null;
                    sLine = null;
                }

                FileName = null;
                lMarkings = null;
            }
            catch (Exception ex)
            {
                // Any error is written to the error log and shown in a message box. The dialog
                // stays open with whatever rows were loaded.
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.ToString());
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
