using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmFontSelection : System.Windows.Forms.Form
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private System.ComponentModel.IContainer components;

        // ACHTUNG: Die folgende Prozedur wird für den Windows Form-Designer benötigt.
        // Sie kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle columnHeaderStyle = new System.Windows.Forms.DataGridViewCellStyle();
            dgvFonts = new System.Windows.Forms.DataGridView();
            btnCancel = new System.Windows.Forms.Button();
            btnOK = new System.Windows.Forms.Button();
            DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            clmFont = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)dgvFonts).BeginInit();
            SuspendLayout();

            // dgvFonts
            dgvFonts.AllowUserToAddRows = false;
            dgvFonts.AllowUserToDeleteRows = false;
            dgvFonts.AllowUserToResizeColumns = false;
            dgvFonts.AllowUserToResizeRows = false;
            dgvFonts.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            dgvFonts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            columnHeaderStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            columnHeaderStyle.BackColor = System.Drawing.SystemColors.Control;
            columnHeaderStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            columnHeaderStyle.ForeColor = System.Drawing.SystemColors.WindowText;
            columnHeaderStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            columnHeaderStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            columnHeaderStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            dgvFonts.ColumnHeadersDefaultCellStyle = columnHeaderStyle;
            dgvFonts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvFonts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { clmFont });
            dgvFonts.Location = new System.Drawing.Point(0, 0);
            dgvFonts.MultiSelect = false;
            dgvFonts.Name = "dgvFonts";
            dgvFonts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dgvFonts.Size = new System.Drawing.Size(369, 219);
            dgvFonts.StandardTab = true;
            dgvFonts.TabIndex = 0;

            // btnCancel
            btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnCancel.Image = My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(255, 223);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 27;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;

            // btnOK
            btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            btnOK.Image = My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(141, 223);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(108, 29);
            btnOK.TabIndex = 26;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;

            // DataGridViewTextBoxColumn1
            DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            DataGridViewTextBoxColumn1.HeaderText = "clmFont";
            DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            DataGridViewTextBoxColumn1.ReadOnly = true;
            DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;

            // clmFont
            clmFont.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            clmFont.HeaderText = "*Font";
            clmFont.Name = "clmFont";
            clmFont.ReadOnly = true;
            clmFont.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            clmFont.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;

            // frmFontSelection
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(369, 257);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(dgvFonts);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            Name = "frmFontSelection";
            ShowIcon = false;
            ShowInTaskbar = false;
            Text = "*frmFontSelection";
            ((System.ComponentModel.ISupportInitialize)dgvFonts).EndInit();
            ResumeLayout(false);
        }

        private System.Windows.Forms.DataGridView _dgvFonts;

        internal virtual System.Windows.Forms.DataGridView dgvFonts
        {
            get
            {
                return _dgvFonts;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_dgvFonts is not null)
                {
                    _dgvFonts.KeyDown -= dgvFonts_KeyDown;
                    _dgvFonts.CellClick -= dgvFonts_CellClick;
                }

                _dgvFonts = value;
                if (_dgvFonts is not null)
                {
                    _dgvFonts.KeyDown += dgvFonts_KeyDown;
                    _dgvFonts.CellClick += dgvFonts_CellClick;
                }
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnCancel is not null)
                {
                    _btnCancel.Click -= btnCancel_Click;
                }

                _btnCancel = value;
                if (_btnCancel is not null)
                {
                    _btnCancel.Click += btnCancel_Click;
                }
            }
        }

        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnOK is not null)
                {
                    _btnOK.Click -= btnOK_Click;
                }

                _btnOK = value;
                if (_btnOK is not null)
                {
                    _btnOK.Click += btnOK_Click;
                }
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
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

        private System.Windows.Forms.DataGridViewTextBoxColumn _clmFont;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmFont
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
    }
}
