namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    public partial class frmFonts : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.dgvFonts = new System.Windows.Forms.DataGridView();
            this.clmFontName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmFontProportional = new System.Windows.Forms.DataGridViewImageColumn();
            ((System.ComponentModel.ISupportInitialize)this.dgvFonts).BeginInit();
            this.SuspendLayout();
            //
            // TextBox1
            //
            this.TextBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.TextBox1.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.TextBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            this.TextBox1.Location = new System.Drawing.Point(7, 333);
            this.TextBox1.Multiline = true;
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.ReadOnly = true;
            this.TextBox1.Size = new System.Drawing.Size(408, 110);
            this.TextBox1.TabIndex = 1;
            this.TextBox1.Text = "ABCDEFGHIJKLMNOPQRSTUVWXYZ\r\nabcdefghijklmnopqrstuvwxyz\r\nÄÖÜßäöü 0123456789 !§$%&/\" \r\n\"()=?\" <>|;:_;:#+*~²³{[]}\\@€      ";
            //
            // dgvFonts
            //
            this.dgvFonts.AllowUserToAddRows = false;
            this.dgvFonts.AllowUserToDeleteRows = false;
            this.dgvFonts.AllowUserToResizeRows = false;
            this.dgvFonts.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.dgvFonts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvFonts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.clmFontName, this.clmFontProportional });
            this.dgvFonts.Location = new System.Drawing.Point(12, 12);
            this.dgvFonts.MultiSelect = false;
            this.dgvFonts.Name = "dgvFonts";
            this.dgvFonts.ReadOnly = true;
            this.dgvFonts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvFonts.Size = new System.Drawing.Size(403, 315);
            this.dgvFonts.TabIndex = 2;
            //
            // clmFontName
            //
            this.clmFontName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.clmFontName.HeaderText = "*Font";
            this.clmFontName.Name = "clmFontName";
            this.clmFontName.ReadOnly = true;
            //
            // clmFontProportional
            //
            this.clmFontProportional.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.clmFontProportional.FillWeight = 30f;
            this.clmFontProportional.HeaderText = "*Proportional";
            this.clmFontProportional.Name = "clmFontProportional";
            this.clmFontProportional.ReadOnly = true;
            this.clmFontProportional.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmFontProportional.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            //
            // frmFonts
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(421, 455);
            this.Controls.Add(this.dgvFonts);
            this.Controls.Add(this.TextBox1);
            this.KeyPreview = true;
            this.Name = "frmFonts";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "frmFonts";
            ((System.ComponentModel.ISupportInitialize)this.dgvFonts).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.TextBox _TextBox1;

        internal virtual System.Windows.Forms.TextBox TextBox1
        {
            get { return _TextBox1; }
            set { _TextBox1 = value; }
        }

        private System.Windows.Forms.DataGridView _dgvFonts;

        internal virtual System.Windows.Forms.DataGridView dgvFonts
        {
            get { return _dgvFonts; }
            set
            {
                if (_dgvFonts != null)
                {
                    _dgvFonts.CellMouseClick -= dgvFonts_CellMouseClick;
                    _dgvFonts.SelectionChanged -= dgvFonts_SelectionChanged;
                }
                _dgvFonts = value;
                if (_dgvFonts != null)
                {
                    _dgvFonts.CellMouseClick += dgvFonts_CellMouseClick;
                    _dgvFonts.SelectionChanged += dgvFonts_SelectionChanged;
                }
            }
        }

        private System.Windows.Forms.DataGridViewTextBoxColumn _clmFontName;

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmFontName
        {
            get { return _clmFontName; }
            set { _clmFontName = value; }
        }

        private System.Windows.Forms.DataGridViewImageColumn _clmFontProportional;

        internal virtual System.Windows.Forms.DataGridViewImageColumn clmFontProportional
        {
            get { return _clmFontProportional; }
            set { _clmFontProportional = value; }
        }
    }
}
