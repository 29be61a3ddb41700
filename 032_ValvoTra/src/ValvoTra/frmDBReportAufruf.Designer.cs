namespace ValvoTra
{
    partial class frmDBReportAufruf : System.Windows.Forms.Form
    {

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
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
        private System.ComponentModel.IContainer components;

        [System.Runtime.CompilerServices.AccessedThroughProperty("grpSegment")]
        private System.Windows.Forms.GroupBox _grpSegment;
        [System.Runtime.CompilerServices.AccessedThroughProperty("grpDarstellung")]
        private System.Windows.Forms.GroupBox _grpDarstellung;
        [System.Runtime.CompilerServices.AccessedThroughProperty("rdbTabelle")]
        private System.Windows.Forms.RadioButton _rdbTabelle;
        [System.Runtime.CompilerServices.AccessedThroughProperty("rdbDiagramm")]
        private System.Windows.Forms.RadioButton _rdbDiagramm;
        [System.Runtime.CompilerServices.AccessedThroughProperty("dgvProtokoll")]
        private System.Windows.Forms.DataGridView _dgvProtokoll;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmPic")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _clmPic;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmASCII")]
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmASCII;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmMDB")]
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmMDB;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmCSV")]
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmCSV;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmPrinter")]
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmPrinter;
        [System.Runtime.CompilerServices.AccessedThroughProperty("clmUpdate")]
        private System.Windows.Forms.DataGridViewCheckBoxColumn _clmUpdate;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnCancel")]
        private System.Windows.Forms.Button _btnCancel;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnOK")]
        private System.Windows.Forms.Button _btnOK;
        [System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.grpSegment = new System.Windows.Forms.GroupBox();
            this.dgvProtokoll = new System.Windows.Forms.DataGridView();
            this.clmASCII = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmMDB = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmCSV = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmPrinter = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmUpdate = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.grpDarstellung = new System.Windows.Forms.GroupBox();
            this.rdbTabelle = new System.Windows.Forms.RadioButton();
            this.rdbDiagramm = new System.Windows.Forms.RadioButton();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmPic = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.grpSegment.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.dgvProtokoll).BeginInit();
            this.grpDarstellung.SuspendLayout();
            this.SuspendLayout();
            //
            //grpSegment
            //
            this.grpSegment.Controls.Add(this.dgvProtokoll);
            this.grpSegment.Location = new System.Drawing.Point(6, 7);
            this.grpSegment.Name = "grpSegment";
            this.grpSegment.Size = new System.Drawing.Size(500, 343);
            this.grpSegment.TabIndex = 0;
            this.grpSegment.TabStop = false;
            this.grpSegment.Text = "*frmDBReportAufruf_grpSegment";
            //
            //dgvProtokoll
            //
            this.dgvProtokoll.AllowUserToAddRows = false;
            this.dgvProtokoll.AllowUserToDeleteRows = false;
            this.dgvProtokoll.AllowUserToResizeColumns = false;
            this.dgvProtokoll.AllowUserToResizeRows = false;
            this.dgvProtokoll.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.dgvProtokoll.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvProtokoll.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.clmPic, this.clmASCII, this.clmMDB, this.clmCSV, this.clmPrinter, this.clmUpdate });
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            DataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(0, 114, 188);
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvProtokoll.DefaultCellStyle = DataGridViewCellStyle1;
            this.dgvProtokoll.Location = new System.Drawing.Point(10, 19);
            this.dgvProtokoll.MultiSelect = false;
            this.dgvProtokoll.Name = "dgvProtokoll";
            this.dgvProtokoll.ReadOnly = true;
            this.dgvProtokoll.RowHeadersWidth = 50;
            this.dgvProtokoll.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvProtokoll.RowTemplate.Height = 18;
            this.dgvProtokoll.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvProtokoll.Size = new System.Drawing.Size(484, 318);
            this.dgvProtokoll.TabIndex = 1;
            //
            //clmASCII
            //
            this.clmASCII.HeaderText = "ASCII-Datei";
            this.clmASCII.Name = "clmASCII";
            this.clmASCII.ReadOnly = true;
            this.clmASCII.Width = 75;
            //
            //clmMDB
            //
            this.clmMDB.HeaderText = "MDB";
            this.clmMDB.Name = "clmMDB";
            this.clmMDB.ReadOnly = true;
            this.clmMDB.Width = 40;
            //
            //clmCSV
            //
            this.clmCSV.HeaderText = "CSV";
            this.clmCSV.Name = "clmCSV";
            this.clmCSV.ReadOnly = true;
            this.clmCSV.Width = 40;
            //
            //clmPrinter
            //
            this.clmPrinter.HeaderText = "Drucker";
            this.clmPrinter.Name = "clmPrinter";
            this.clmPrinter.ReadOnly = true;
            this.clmPrinter.Width = 50;
            //
            //clmUpdate
            //
            this.clmUpdate.HeaderText = "Aktualisieren";
            this.clmUpdate.Name = "clmUpdate";
            this.clmUpdate.ReadOnly = true;
            this.clmUpdate.Width = 75;
            //
            //grpDarstellung
            //
            this.grpDarstellung.Controls.Add(this.rdbTabelle);
            this.grpDarstellung.Controls.Add(this.rdbDiagramm);
            this.grpDarstellung.Location = new System.Drawing.Point(6, 356);
            this.grpDarstellung.Name = "grpDarstellung";
            this.grpDarstellung.Size = new System.Drawing.Size(500, 46);
            this.grpDarstellung.TabIndex = 1;
            this.grpDarstellung.TabStop = false;
            this.grpDarstellung.Text = "*frmDBReportAufruf_grpDarstellung";
            //
            //rdbTabelle
            //
            this.rdbTabelle.AutoSize = true;
            this.rdbTabelle.Location = new System.Drawing.Point(146, 19);
            this.rdbTabelle.Name = "rdbTabelle";
            this.rdbTabelle.Size = new System.Drawing.Size(174, 17);
            this.rdbTabelle.TabIndex = 1;
            this.rdbTabelle.TabStop = true;
            this.rdbTabelle.Text = "*frmDBReportAufruf_rdbTabelle";
            this.rdbTabelle.UseVisualStyleBackColor = true;
            //
            //rdbDiagramm
            //
            this.rdbDiagramm.AutoSize = true;
            this.rdbDiagramm.Location = new System.Drawing.Point(10, 19);
            this.rdbDiagramm.Name = "rdbDiagramm";
            this.rdbDiagramm.Size = new System.Drawing.Size(186, 17);
            this.rdbDiagramm.TabIndex = 0;
            this.rdbDiagramm.TabStop = true;
            this.rdbDiagramm.Text = "*frmDBReportAufruf_rdbDiagramm";
            this.rdbDiagramm.UseVisualStyleBackColor = true;
            //
            //btnCancel
            //
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(398, 408);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Enabled = false;
            this.btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(284, 408);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //DataGridViewTextBoxColumn1
            //
            this.DataGridViewTextBoxColumn1.HeaderText = "Prozessbild";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.DataGridViewTextBoxColumn1.Width = 150;
            //
            //clmPic
            //
            this.clmPic.HeaderText = "Prozessbild";
            this.clmPic.Name = "clmPic";
            this.clmPic.ReadOnly = true;
            this.clmPic.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmPic.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.clmPic.Width = 150;
            //
            //frmDBReportAufruf
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(513, 441);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grpDarstellung);
            this.Controls.Add(this.grpSegment);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "frmDBReportAufruf";
            this.ShowInTaskbar = false;
            this.Text = "*frmDBReportAufruf";
            this.grpSegment.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.dgvProtokoll).EndInit();
            this.grpDarstellung.ResumeLayout(false);
            this.grpDarstellung.PerformLayout();
            this.ResumeLayout(false);

        }
        internal virtual System.Windows.Forms.GroupBox grpSegment {
			get { return _grpSegment; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpSegment = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpDarstellung {
			get { return _grpDarstellung; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpDarstellung = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbTabelle {
			get { return _rdbTabelle; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				var handler = new System.EventHandler(this.rdbTabelle_CheckedChanged);
				if (_rdbTabelle != null) {
					_rdbTabelle.CheckedChanged -= handler;
				}
				_rdbTabelle = value;
				if (_rdbTabelle != null) {
					_rdbTabelle.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbDiagramm {
			get { return _rdbDiagramm; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				var handler = new System.EventHandler(this.rdbDiagramm_CheckedChanged);
				if (_rdbDiagramm != null) {
					_rdbDiagramm.CheckedChanged -= handler;
				}
				_rdbDiagramm = value;
				if (_rdbDiagramm != null) {
					_rdbDiagramm.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.DataGridView dgvProtokoll {
			get { return _dgvProtokoll; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				var handler = new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvFields_CellMouseLeave);
				var handler1 = new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvFields_CellMouseEnter);
				var handler2 = new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvProtokoll_CellClick);
				if (_dgvProtokoll != null) {
					_dgvProtokoll.CellMouseLeave -= handler;
					_dgvProtokoll.CellMouseEnter -= handler1;
					_dgvProtokoll.CellClick -= handler2;
				}
				_dgvProtokoll = value;
				if (_dgvProtokoll != null) {
					_dgvProtokoll.CellMouseLeave += handler;
					_dgvProtokoll.CellMouseEnter += handler1;
					_dgvProtokoll.CellClick += handler2;
				}
			}
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmPic {
			get { return _clmPic; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmPic = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmASCII {
			get { return _clmASCII; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmASCII = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmMDB {
			get { return _clmMDB; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmMDB = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmCSV {
			get { return _clmCSV; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmCSV = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmPrinter {
			get { return _clmPrinter; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmPrinter = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmUpdate {
			get { return _clmUpdate; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmUpdate = value; }
		}
		internal virtual System.Windows.Forms.Button btnCancel {
			get { return _btnCancel; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				var handler = new System.EventHandler(this.btnCancel_Click);
				if (_btnCancel != null) {
					_btnCancel.Click -= handler;
				}
				_btnCancel = value;
				if (_btnCancel != null) {
					_btnCancel.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Button btnOK {
			get { return _btnOK; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				var handler = new System.EventHandler(this.btnOK_Click);
				if (_btnOK != null) {
					_btnOK.Click -= handler;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
			get { return _DataGridViewTextBoxColumn1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn1 = value; }
		}
		
    }
	
}
