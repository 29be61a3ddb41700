using System;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOPC_ITEM_LIST_old : System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Erforderlich für den Windows Form Designer
        private System.ComponentModel.IContainer components;

        // HINWEIS: Das folgende Verfahren ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOPC_ITEM_LIST_old));
            _btnOK = new System.Windows.Forms.Button();
            _btnOK.Click += new EventHandler(btnOK_Click);
            _btnClose = new System.Windows.Forms.Button();
            _btnClose.Click += new EventHandler(btnClose_Click);
            _ListView1 = new System.Windows.Forms.ListView();
            _ListView1.MouseDown += new System.Windows.Forms.MouseEventHandler(ListView1_MouseDown);
            _Button1 = new System.Windows.Forms.Button();
            _Button1.Click += new EventHandler(Button1_Click);
            _Timer1 = new System.Windows.Forms.Timer(components);
            _Timer1.Tick += new EventHandler(Timer1_Tick);
            _TreeView1 = new System.Windows.Forms.TreeView();
            _TreeView1.MouseMove += new System.Windows.Forms.MouseEventHandler(TreeView1_MouseMove);
            _Button_TreeviewDarstellung = new System.Windows.Forms.Button();
            _Button_TreeviewDarstellung.Click += new EventHandler(Button_TreeviewDarstellung_Click);
            _Button_ListviewDarstellung = new System.Windows.Forms.Button();
            _Button_ListviewDarstellung.Click += new EventHandler(Button_ListviewDarstellung_Click);
            _CheckBox1 = new System.Windows.Forms.CheckBox();
            _CheckBox1.CheckedChanged += new EventHandler(CheckBox1_CheckedChanged);
            _Button3 = new System.Windows.Forms.Button();
            _Button3.Click += new EventHandler(Button3_Click);
            _dgvResults = new System.Windows.Forms.DataGridView();
            _dgvResults.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(dgvResults_CellContentClick);
            _dgvResults.MouseDown += new System.Windows.Forms.MouseEventHandler(dgvResults_MouseDown);
            _ITEMNAME = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _VarType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _Adresse = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            (( System.ComponentModel.ISupportInitialize)this._dgvResults).BeginInit();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            _btnOK.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            _btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            _btnOK.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnOK_24;
            this._btnOK.Location =new System.Drawing.Point(455, 415);
            this._btnOK.Name = "btnOK";
            this._btnOK.Size =new System.Drawing.Size(108, 30);
            this._btnOK.TabIndex = 25;
            this._btnOK.Text = "*btnOK";
            this._btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this._btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this._btnOK.UseVisualStyleBackColor = true;
            // 
            // btnClose
            // 
            _btnClose.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            _btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            _btnClose.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnCancel_24;
            this._btnClose.Location =new System.Drawing.Point(569, 415);
            this._btnClose.Name = "btnClose";
            this._btnClose.Size =new System.Drawing.Size(108, 30);
            this._btnClose.TabIndex = 24;
            this._btnClose.Text = "*btnCancel";
            this._btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this._btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this._btnClose.UseVisualStyleBackColor = true;
            // 
            // ListView1
            // 
            this._ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this._ListView1.Anchor = ( (System.Windows.Forms.AnchorStyles)(( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)) | System.Windows.Forms.AnchorStyles.Right));
            this._ListView1.AutoArrange = false;
            this._ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._ListView1.CheckBoxes = true;
            this._ListView1.FullRowSelect = true;
            this._ListView1.Location =new System.Drawing.Point(6, 5);
            this._ListView1.MultiSelect = false;
            this._ListView1.Name = "ListView1";
            this._ListView1.RightToLeftLayout = true;
            this._ListView1.ShowGroups = false;
            this._ListView1.Size =new System.Drawing.Size(675, 404);
            this._ListView1.TabIndex = 23;
            this._ListView1.UseCompatibleStateImageBehavior = false;
            this._ListView1.View = System.Windows.Forms.View.Details;
            // 
            // Button1
            // 
            this._Button1.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this._Button1.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources._16x16_Refresh;
            this._Button1.Location =new System.Drawing.Point(6, 415);
            this._Button1.Name = "Button1";
            this._Button1.Size =new System.Drawing.Size(125, 30);
            this._Button1.TabIndex = 26;
            this._Button1.Text = "*btnRefresh";
            this._Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this._Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this._Button1.UseVisualStyleBackColor = true;
            // 
            // Timer1
            // 
            this._Timer1.Enabled = true;
            // 
            // TreeView1
            // 
            this._TreeView1.Anchor = ( (System.Windows.Forms.AnchorStyles)(( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)) | System.Windows.Forms.AnchorStyles.Right));
            this._TreeView1.Location =new System.Drawing.Point(306, 290);
            this._TreeView1.Name = "TreeView1";
            this._TreeView1.Size =new System.Drawing.Size(267, 129);
            this._TreeView1.TabIndex = 28;
            // 
            // Button_TreeviewDarstellung
            // 
            this._Button_TreeviewDarstellung.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this._Button_TreeviewDarstellung.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.node_tree_16;
            this._Button_TreeviewDarstellung.Location =new System.Drawing.Point(137, 415);
            this._Button_TreeviewDarstellung.Name = "Button_TreeviewDarstellung";
            this._Button_TreeviewDarstellung.Size =new System.Drawing.Size(35, 30);
            this._Button_TreeviewDarstellung.TabIndex = 29;
            this._Button_TreeviewDarstellung.UseVisualStyleBackColor = true;
            // 
            // Button_ListviewDarstellung
            // 
            this._Button_ListviewDarstellung.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this._Button_ListviewDarstellung.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.text_columns_16;
            this._Button_ListviewDarstellung.Location =new System.Drawing.Point(137, 415);
            this._Button_ListviewDarstellung.Name = "Button_ListviewDarstellung";
            this._Button_ListviewDarstellung.Size =new System.Drawing.Size(35, 30);
            this._Button_ListviewDarstellung.TabIndex = 30;
            this._Button_ListviewDarstellung.UseVisualStyleBackColor = true;
            this._Button_ListviewDarstellung.Visible = false;
            // 
            // CheckBox1
            // 
            this._CheckBox1.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this._CheckBox1.AutoSize = true;
            this._CheckBox1.Location =new System.Drawing.Point(323, 425);
            this._CheckBox1.Name = "CheckBox1";
            this._CheckBox1.Size =new System.Drawing.Size(126, 17);
            this._CheckBox1.TabIndex = 27;
            this._CheckBox1.Text = "*field_InvertSelection";
            this._CheckBox1.UseVisualStyleBackColor = true;
            // 
            // Button3
            // 
            this._Button3.Anchor = ( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
            this._Button3.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.BINOCULR;
            this._Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this._Button3.Location =new System.Drawing.Point(189, 421);
            this._Button3.Name = "Button3";
            this._Button3.Size =new System.Drawing.Size(92, 22);
            this._Button3.TabIndex = 41;
            this._Button3.Text = "*Field_Search";
            this._Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this._Button3.UseVisualStyleBackColor = true;
            // 
            // dgvResults
            // 
            this._dgvResults.AllowUserToAddRows = false;
            this._dgvResults.AllowUserToDeleteRows = false;
            this._dgvResults.AllowUserToResizeRows = false;
            this._dgvResults.Anchor = ( (System.Windows.Forms.AnchorStyles)(( (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)) | System.Windows.Forms.AnchorStyles.Right));
            this._dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dgvResults.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this._ITEMNAME, this._VarType, this._Description, this._Adresse});
            this._dgvResults.Location =new System.Drawing.Point(6, 5);
            this._dgvResults.Name = "dgvResults";
            this._dgvResults.ReadOnly = true;
            this._dgvResults.RowHeadersVisible = false;
            this._dgvResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dgvResults.Size =new System.Drawing.Size(675, 404);
            this._dgvResults.TabIndex = 42;
            // 
            // ITEMNAME
            // 
            this._ITEMNAME.HeaderText = "*ITEMNAME";
            this._ITEMNAME.Name = "ITEMNAME";
            this._ITEMNAME.ReadOnly = true;
            this._ITEMNAME.Width = 300;
            // 
            // VarType
            // 
            this._VarType.HeaderText = "*VarType";
            this._VarType.Name = "VarType";
            this._VarType.ReadOnly = true;
            // 
            // Description
            // 
            this._Description.HeaderText = "*ItemDescription";
            this._Description.Name = "Description";
            this._Description.ReadOnly = true;
            this._Description.Width = 200;
            // 
            // Adresse
            // 
            this._Adresse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._Adresse.HeaderText = "*Scanrate";
            this._Adresse.Name = "Adresse";
            this._Adresse.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn1
            // 
            this._DataGridViewTextBoxColumn1.HeaderText = "*ITEMNAME";
            this._DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this._DataGridViewTextBoxColumn1.ReadOnly = true;
            this._DataGridViewTextBoxColumn1.Width = 200;
            // 
            // DataGridViewTextBoxColumn2
            // 
            this._DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._DataGridViewTextBoxColumn2.HeaderText = "*Adresse";
            this._DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this._DataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn3
            // 
            this._DataGridViewTextBoxColumn3.HeaderText = "*VarType";
            this._DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            this._DataGridViewTextBoxColumn3.ReadOnly = true;
            this._DataGridViewTextBoxColumn3.Width = 80;
            // 
            // DataGridViewTextBoxColumn4
            // 
            this._DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._DataGridViewTextBoxColumn4.HeaderText = "*ItemDescription";
            this._DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            this._DataGridViewTextBoxColumn4.ReadOnly = true;
            // 
            // frmOPC_ITEM_LIST
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize =new System.Drawing.Size(689, 457);
            this.Controls.Add(this._dgvResults);
            this.Controls.Add(this._Button3);
            this.Controls.Add(this._Button_ListviewDarstellung);
            this.Controls.Add(this._Button_TreeviewDarstellung);
            this.Controls.Add(this._TreeView1);
            this.Controls.Add(this._CheckBox1);
            this.Controls.Add(this._Button1);
            this.Controls.Add(this._btnOK);
            this.Controls.Add(this._btnClose);
            this.Controls.Add(this._ListView1);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "frmOPC_ITEM_LIST";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "*frmOPC_ITEM_LIST";
            ((System.ComponentModel.ISupportInitialize)this._dgvResults).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= value1;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value1;
                }
            }
        }

        private System.Windows.Forms.Button _btnClose;

        internal virtual System.Windows.Forms.Button btnClose
        {
            get
            {
                return _btnClose;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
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

        private System.Windows.Forms.ListView _ListView1;

        internal virtual System.Windows.Forms.ListView ListView1
        {
            get
            {
                return _ListView1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.Windows.Forms.MouseEventHandler value1 = ListView1_MouseDown;
                if (_ListView1 != null)
                {
                    _ListView1.MouseDown -= value1;
                }

                _ListView1 = value;
                if (_ListView1 != null)
                {
                    _ListView1.MouseDown += value1;
                }
            }
        }

        private System.Windows.Forms.Button _Button1;

        internal virtual System.Windows.Forms.Button Button1
        {
            get
            {
                return _Button1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = Button1_Click;
                if (_Button1 != null)
                {
                    _Button1.Click -= value1;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += value1;
                }
            }
        }

        private System.Windows.Forms.Timer _Timer1;

        internal virtual System.Windows.Forms.Timer Timer1
        {
            get
            {
                return _Timer1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = Timer1_Tick;
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= value1;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += value1;
                }
            }
        }

        private System.Windows.Forms.TreeView _TreeView1;

        internal virtual System.Windows.Forms.TreeView TreeView1
        {
            get
            {
                return _TreeView1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                System.Windows.Forms.MouseEventHandler value1 = TreeView1_MouseMove;
                if (_TreeView1 != null)
                {
                    _TreeView1.MouseMove -= value1;
                }

                _TreeView1 = value;
                if (_TreeView1 != null)
                {
                    _TreeView1.MouseMove += value1;
                }
            }
        }

        private System.Windows.Forms.Button _Button_TreeviewDarstellung;

        internal virtual System.Windows.Forms.Button Button_TreeviewDarstellung
        {
            get
            {
                return _Button_TreeviewDarstellung;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = Button_TreeviewDarstellung_Click;
                if (_Button_TreeviewDarstellung != null)
                {
                    _Button_TreeviewDarstellung.Click -= value1;
                }

                _Button_TreeviewDarstellung = value;
                if (_Button_TreeviewDarstellung != null)
                {
                    _Button_TreeviewDarstellung.Click += value1;
                }
            }
        }

        private System.Windows.Forms.Button _Button_ListviewDarstellung;

        internal virtual System.Windows.Forms.Button Button_ListviewDarstellung
        {
            get
            {
                return _Button_ListviewDarstellung;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = Button_ListviewDarstellung_Click;
                if (_Button_ListviewDarstellung != null)
                {
                    _Button_ListviewDarstellung.Click -= value1;
                }

                _Button_ListviewDarstellung = value;
                if (_Button_ListviewDarstellung != null)
                {
                    _Button_ListviewDarstellung.Click += value1;
                }
            }
        }

        private System.Windows.Forms.CheckBox _CheckBox1;

        internal virtual System.Windows.Forms.CheckBox CheckBox1
        {
            get
            {
                return _CheckBox1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = CheckBox1_CheckedChanged;
                if (_CheckBox1 != null)
                {
                    _CheckBox1.CheckedChanged -= value1;
                }

                _CheckBox1 = value;
                if (_CheckBox1 != null)
                {
                    _CheckBox1.CheckedChanged += value1;
                }
            }
        }

        private System.Windows.Forms.Button _Button3;

        internal virtual System.Windows.Forms.Button Button3
        {
            get
            {
                return _Button3;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                EventHandler value1 = Button3_Click;
                if (_Button3 != null)
                {
                    _Button3.Click -= value1;
                }

                _Button3 = value;
                if (_Button3 != null)
                {
                    _Button3.Click += value1;
                }
            }
        }

        private global::System.Windows.Forms.DataGridView _dgvResults;

        internal virtual global::System.Windows.Forms.DataGridView dgvResults
        {
            get
            {
                return _dgvResults;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                var value1 = new System.Windows.Forms.DataGridViewCellEventHandler(dgvResults_CellContentClick);
                var value2 = new System.Windows.Forms.MouseEventHandler(dgvResults_MouseDown);
                if (this._dgvResults != null)
                {
                    this._dgvResults.CellContentClick -= value1;
                    this._dgvResults.MouseDown -= value2;
                }

                this._dgvResults = value;
                if (this._dgvResults != null)
                {
                    this._dgvResults.CellContentClick += value1;
                    this._dgvResults.MouseDown += value2;
                }
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            get
            {
                return _DataGridViewTextBoxColumn4;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _ITEMNAME;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn ITEMNAME
        {
            get
            {
                return _ITEMNAME;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _ITEMNAME = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _VarType;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn VarType
        {
            get
            {
                return _VarType;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _VarType = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _Description;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn Description
        {
            get
            {
                return _Description;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _Description = value;
            }
        }

        private global::System.Windows.Forms.DataGridViewTextBoxColumn _Adresse;

        internal virtual global::System.Windows.Forms.DataGridViewTextBoxColumn Adresse
        {
            get
            {
                return _Adresse;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            set
            {
                _Adresse = value;
            }
        }
    }
}
