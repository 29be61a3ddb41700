namespace ValvoTra {

    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOption_Recipe : System.Windows.Forms.Form {

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing) {
            try {
                if (disposing && components != null) {
                    components.Dispose();
                }
            }
            finally {
                base.Dispose(disposing);
            }
        }

        //Für Windows Form-Designer erforderlich
        private System.ComponentModel.IContainer components;

        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        //Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        //Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent() {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ValvoTra.frmOption_Recipe));
            this.dgvSegments = new System.Windows.Forms.DataGridView();
            this.clmPV = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmChained = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chkAktualisieren = new System.Windows.Forms.CheckBox();
            this.grpFormat = new System.Windows.Forms.GroupBox();
            this.lblOrdner = new System.Windows.Forms.Label();
            this.txtOrdner = new System.Windows.Forms.TextBox();
            this.btnFolder = new System.Windows.Forms.Button();
            this.rdbDBConnection = new System.Windows.Forms.RadioButton();
            this.cmbDBConnections = new System.Windows.Forms.ComboBox();
            this.rdbDatenbank = new System.Windows.Forms.RadioButton();
            this.rdbBinär = new System.Windows.Forms.RadioButton();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSegments)).BeginInit();
            this.grpFormat.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvSegments
            // 
            this.dgvSegments.AllowUserToAddRows = false;
            this.dgvSegments.AllowUserToDeleteRows = false;
            this.dgvSegments.AllowUserToResizeColumns = false;
            this.dgvSegments.AllowUserToResizeRows = false;
            this.dgvSegments.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvSegments.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvSegments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSegments.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmPV,
            this.clmChained});
            this.dgvSegments.Location = new System.Drawing.Point(12, 11);
            this.dgvSegments.MultiSelect = false;
            this.dgvSegments.Name = "dgvSegments";
            this.dgvSegments.RowHeadersWidth = 50;
            this.dgvSegments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvSegments.Size = new System.Drawing.Size(203, 379);
            this.dgvSegments.StandardTab = true;
            this.dgvSegments.TabIndex = 73;
            this.dgvSegments.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dgvSegments_KeyDown);
            this.dgvSegments.CellMouseUp += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvSegments_CellMouseUp);
            this.dgvSegments.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.dgvSegments_CellPainting);
            // 
            // clmPV
            // 
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            this.clmPV.DefaultCellStyle = dataGridViewCellStyle2;
            this.clmPV.HeaderText = "*Adresse";
            this.clmPV.Name = "clmPV";
            this.clmPV.ReadOnly = true;
            this.clmPV.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmChained
            // 
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle3.NullValue = false;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black;
            this.clmChained.DefaultCellStyle = dataGridViewCellStyle3;
            this.clmChained.HeaderText = "*frmOption_Recept_Chained";
            this.clmChained.Name = "clmChained";
            this.clmChained.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmChained.Width = 50;
            // 
            // chkAktualisieren
            // 
            this.chkAktualisieren.AutoSize = true;
            this.chkAktualisieren.Location = new System.Drawing.Point(236, 132);
            this.chkAktualisieren.Name = "chkAktualisieren";
            this.chkAktualisieren.Size = new System.Drawing.Size(200, 17);
            this.chkAktualisieren.TabIndex = 75;
            this.chkAktualisieren.Text = "*frmOption_Recept_chkAktualisieren";
            this.chkAktualisieren.UseVisualStyleBackColor = true;
            // 
            // grpFormat
            // 
            this.grpFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpFormat.Controls.Add(this.lblOrdner);
            this.grpFormat.Controls.Add(this.txtOrdner);
            this.grpFormat.Controls.Add(this.btnFolder);
            this.grpFormat.Controls.Add(this.rdbDBConnection);
            this.grpFormat.Controls.Add(this.cmbDBConnections);
            this.grpFormat.Controls.Add(this.rdbDatenbank);
            this.grpFormat.Controls.Add(this.rdbBinär);
            this.grpFormat.Location = new System.Drawing.Point(221, 12);
            this.grpFormat.Name = "grpFormat";
            this.grpFormat.Size = new System.Drawing.Size(286, 114);
            this.grpFormat.TabIndex = 74;
            this.grpFormat.TabStop = false;
            this.grpFormat.Text = "*frmOption_Recept_grpFormat";
            // 
            // lblOrdner
            // 
            this.lblOrdner.Location = new System.Drawing.Point(33, 41);
            this.lblOrdner.Name = "lblOrdner";
            this.lblOrdner.Size = new System.Drawing.Size(53, 13);
            this.lblOrdner.TabIndex = 82;
            this.lblOrdner.Text = "*frmOption_Recept_lblOrdner";
            // 
            // txtOrdner
            // 
            this.txtOrdner.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtOrdner.Location = new System.Drawing.Point(90, 38);
            this.txtOrdner.Name = "txtOrdner";
            this.txtOrdner.Size = new System.Drawing.Size(148, 20);
            this.txtOrdner.TabIndex = 79;
            // 
            // btnFolder
            // 
            this.btnFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnFolder.Location = new System.Drawing.Point(244, 38);
            this.btnFolder.Name = "btnFolder";
            this.btnFolder.Size = new System.Drawing.Size(31, 20);
            this.btnFolder.TabIndex = 80;
            this.btnFolder.Text = "...";
            this.btnFolder.UseVisualStyleBackColor = true;
            this.btnFolder.Click += new System.EventHandler(this.btnFolder_Click);
            // 
            // rdbDBConnection
            // 
            this.rdbDBConnection.AutoSize = true;
            this.rdbDBConnection.Location = new System.Drawing.Point(15, 64);
            this.rdbDBConnection.Name = "rdbDBConnection";
            this.rdbDBConnection.Size = new System.Drawing.Size(169, 17);
            this.rdbDBConnection.TabIndex = 82;
            this.rdbDBConnection.TabStop = true;
            this.rdbDBConnection.Text = "*Channelname_DBConnection";
            this.rdbDBConnection.UseVisualStyleBackColor = true;
            this.rdbDBConnection.CheckedChanged += new System.EventHandler(this.rdbDBConnection_CheckedChanged);
            // 
            // cmbDBConnections
            // 
            this.cmbDBConnections.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbDBConnections.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDBConnections.Enabled = false;
            this.cmbDBConnections.FormattingEnabled = true;
            this.cmbDBConnections.Location = new System.Drawing.Point(36, 87);
            this.cmbDBConnections.Name = "cmbDBConnections";
            this.cmbDBConnections.Size = new System.Drawing.Size(239, 21);
            this.cmbDBConnections.TabIndex = 3;
            // 
            // rdbDatenbank
            // 
            this.rdbDatenbank.Location = new System.Drawing.Point(90, 19);
            this.rdbDatenbank.Name = "rdbDatenbank";
            this.rdbDatenbank.Size = new System.Drawing.Size(71, 17);
            this.rdbDatenbank.TabIndex = 1;
            this.rdbDatenbank.TabStop = true;
            this.rdbDatenbank.Text = "*frmOption_Recept_rdbDatenbank";
            this.rdbDatenbank.UseVisualStyleBackColor = true;
            // 
            // rdbBinär
            // 
            this.rdbBinär.Location = new System.Drawing.Point(15, 19);
            this.rdbBinär.Name = "rdbBinär";
            this.rdbBinär.Size = new System.Drawing.Size(71, 17);
            this.rdbBinär.TabIndex = 0;
            this.rdbBinär.TabStop = true;
            this.rdbBinär.Text = "*frmOption_Recept_rdbBinaer";
            this.rdbBinär.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(399, 361);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 77;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(287, 361);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 76;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // frmOption_Recipe
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new System.Drawing.Size(518, 399);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.chkAktualisieren);
            this.Controls.Add(this.grpFormat);
            this.Controls.Add(this.dgvSegments);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(526, 433);
            this.Name = "frmOption_Recipe";
            this.ShowInTaskbar = false;
            this.Text = "*frmOption_Recept";
            ((System.ComponentModel.ISupportInitialize)(this.dgvSegments)).EndInit();
            this.grpFormat.ResumeLayout(false);
            this.grpFormat.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        internal System.Windows.Forms.DataGridView dgvSegments;

        internal System.Windows.Forms.CheckBox chkAktualisieren;

        internal System.Windows.Forms.GroupBox grpFormat;

        internal System.Windows.Forms.RadioButton rdbDatenbank;

        internal System.Windows.Forms.RadioButton rdbBinär;

        internal System.Windows.Forms.Button btnFolder;

        internal System.Windows.Forms.TextBox txtOrdner;

        internal System.Windows.Forms.Button btnCancel;

        internal System.Windows.Forms.Button btnOK;

        internal System.Windows.Forms.DataGridViewTextBoxColumn clmPV;

        internal System.Windows.Forms.DataGridViewCheckBoxColumn clmChained;

        internal System.Windows.Forms.ComboBox cmbDBConnections;

        internal System.Windows.Forms.RadioButton rdbDBConnection;

        internal System.Windows.Forms.Label lblOrdner;
    }
}
