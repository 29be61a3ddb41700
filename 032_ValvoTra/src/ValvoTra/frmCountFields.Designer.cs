using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmCountFields : Form
    {
        // Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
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

        // Wird vom Windows Form-Designer benötigt.
        private System.ComponentModel.IContainer components;

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
        // Sie kann mit dem Windows Form-Designer geändert werden.  
        // Ändern Sie sie nicht mit dem Code-Editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var DataGridViewCellStyle6 = new DataGridViewCellStyle();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmCountFields));
            cmbPicture = new ComboBox();
            dgvResults = new DataGridView();
            clmCount = new DataGridViewTextBoxColumn();
            clmType = new DataGridViewTextBoxColumn();
            lblCount = new Label();
            ((System.ComponentModel.ISupportInitialize)dgvResults).BeginInit();
            SuspendLayout();
            // 
            // cmbPicture
            // 
            cmbPicture.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            cmbPicture.DropDownStyle = ComboBoxStyle.DropDownList;
            cmbPicture.FormattingEnabled = true;
            cmbPicture.Location = new Point(0, 0);
            cmbPicture.Name = "cmbPicture";
            cmbPicture.Size = new Size(208, 21);
            cmbPicture.TabIndex = 4;
            // 
            // dgvResults
            // 
            dgvResults.AllowUserToAddRows = false;
            dgvResults.AllowUserToDeleteRows = false;
            dgvResults.AllowUserToResizeColumns = false;
            dgvResults.AllowUserToResizeRows = false;
            dgvResults.Anchor = (AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
            dgvResults.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvResults.Columns.AddRange(new DataGridViewColumn[] { clmCount, clmType });
            DataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle6.BackColor = SystemColors.Window;
            DataGridViewCellStyle6.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            DataGridViewCellStyle6.ForeColor = SystemColors.ControlText;
            DataGridViewCellStyle6.SelectionBackColor = SystemColors.Window;
            DataGridViewCellStyle6.SelectionForeColor = SystemColors.ControlText;
            DataGridViewCellStyle6.WrapMode = DataGridViewTriState.False;
            dgvResults.DefaultCellStyle = DataGridViewCellStyle6;
            dgvResults.Location = new Point(0, 22);
            dgvResults.MultiSelect = false;
            dgvResults.Name = "dgvResults";
            dgvResults.ReadOnly = true;
            dgvResults.RowHeadersVisible = false;
            dgvResults.Size = new Size(208, 276);
            dgvResults.TabIndex = 5;
            // 
            // clmCount
            // 
            clmCount.HeaderText = "*frmVDFGruppe_Anzahl";
            clmCount.Name = "clmCount";
            clmCount.ReadOnly = true;
            clmCount.Width = 50;
            // 
            // clmType
            // 
            clmType.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            clmType.HeaderText = "*field_type";
            clmType.Name = "clmType";
            clmType.ReadOnly = true;
            // 
            // lblCount
            // 
            lblCount.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            lblCount.AutoSize = true;
            lblCount.Location = new Point(13, 303);
            lblCount.Name = "lblCount";
            lblCount.Size = new Size(39, 13);
            lblCount.TabIndex = 6;
            lblCount.Text = "Label1";
            // 
            // frmCountFields
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(222, 222, 222);
            ClientSize = new Size(208, 322);
            Controls.Add(lblCount);
            Controls.Add(dgvResults);
            Controls.Add(cmbPicture);
            Icon = (Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            MinimumSize = new Size(216, 356);
            Name = "frmCountFields";
            ShowInTaskbar = false;
            Text = "*frmCountFields";
            ((System.ComponentModel.ISupportInitialize)dgvResults).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private ComboBox _cmbPicture;

        internal virtual ComboBox cmbPicture
        {
            get
            {
                return _cmbPicture;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_SelectedIndexChanged = cmbPicture_SelectedIndexChanged;
                if (_cmbPicture != null)
                    _cmbPicture.SelectedIndexChanged -= value_SelectedIndexChanged;
                _cmbPicture = value;
                if (_cmbPicture != null)
                    _cmbPicture.SelectedIndexChanged += value_SelectedIndexChanged;
            }
        }

        private DataGridView _dgvResults;

        internal virtual DataGridView dgvResults
        {
            get
            {
                return _dgvResults;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _dgvResults = value;
            }
        }

        private Label _lblCount;

        internal virtual Label lblCount
        {
            get
            {
                return _lblCount;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblCount = value;
            }
        }

        private DataGridViewTextBoxColumn _clmCount;

        internal virtual DataGridViewTextBoxColumn clmCount
        {
            get
            {
                return _clmCount;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmCount = value;
            }
        }

        private DataGridViewTextBoxColumn _clmType;

        internal virtual DataGridViewTextBoxColumn clmType
        {
            get
            {
                return _clmType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _clmType = value;
            }
        }
    }
}
