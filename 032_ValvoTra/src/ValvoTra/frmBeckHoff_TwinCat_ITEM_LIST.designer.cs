#pragma warning disable 1591

namespace ValvoTra
{
    partial class frmBeckHoff_TwinCat_ITEM_LIST : global::System.Windows.Forms.Form
    {
        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //Wird vom Windows Form-Designer benötigt.
        global::System.ComponentModel.IContainer components = null;

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBeckHoff_TwinCat_ITEM_LIST));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.ListView1 = new System.Windows.Forms.ListView();
            this.Button1 = new System.Windows.Forms.Button();
            this.Timer1 = new System.Windows.Forms.Timer(this.components);
            this.CheckBox1 = new System.Windows.Forms.CheckBox();
            this.Button3 = new System.Windows.Forms.Button();
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(498, 428);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 25;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnClose.Location = new System.Drawing.Point(612, 428);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(108, 29);
            this.btnClose.TabIndex = 24;
            this.btnClose.Text = "*btnCancel";
            this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // ListView1
            // 
            this.ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick;
            this.ListView1.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            this.ListView1.AutoArrange = false;
            this.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ListView1.CheckBoxes = true;
            this.ListView1.FullRowSelect = true;
            this.ListView1.Location = new System.Drawing.Point(2, 3);
            this.ListView1.MultiSelect = false;
            this.ListView1.Name = "ListView1";
            this.ListView1.RightToLeftLayout = true;
            this.ListView1.ShowGroups = false;
            this.ListView1.Size = new System.Drawing.Size(718, 416);
            this.ListView1.TabIndex = 23;
            this.ListView1.UseCompatibleStateImageBehavior = false;
            this.ListView1.View = System.Windows.Forms.View.Details;
            // 
            // Button1
            // 
            this.Button1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.Button1.Image = global::ValvoTra.My.Resources.Resources._16x16_Refresh;
            this.Button1.Location = new System.Drawing.Point(2, 428);
            this.Button1.Name = "Button1";
            this.Button1.Size = new System.Drawing.Size(157, 29);
            this.Button1.TabIndex = 26;
            this.Button1.Text = "*frmGetFromDevice_btnRefreshList";
            this.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.Button1.UseVisualStyleBackColor = true;
            // 
            // Timer1
            // 
            this.Timer1.Enabled = true;
            // 
            // CheckBox1
            // 
            this.CheckBox1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.CheckBox1.AutoSize = true;
            this.CheckBox1.Location = new System.Drawing.Point(366, 433);
            this.CheckBox1.Name = "CheckBox1";
            this.CheckBox1.Size = new System.Drawing.Size(126, 17);
            this.CheckBox1.TabIndex = 27;
            this.CheckBox1.Text = "*field_InvertSelection";
            this.CheckBox1.UseVisualStyleBackColor = true;
            // 
            // Button3
            // 
            this.Button3.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.Button3.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
            this.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Button3.Location = new System.Drawing.Point(334, 428);
            this.Button3.Name = "Button3";
            this.Button3.Size = new System.Drawing.Size(85, 29);
            this.Button3.TabIndex = 44;
            this.Button3.Text = "*Field_Search";
            this.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.Button3.UseVisualStyleBackColor = true;
            this.Button3.Visible = false;
            // 
            // TextBox1
            // 
            this.TextBox1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.TextBox1.Location = new System.Drawing.Point(172, 433);
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.Size = new System.Drawing.Size(156, 20);
            this.TextBox1.TabIndex = 45;
            // 
            // frmBeckHoff_TwinCat_ITEM_LIST
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(732, 469);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.Button3);
            this.Controls.Add(this.CheckBox1);
            this.Controls.Add(this.Button1);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.ListView1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmBeckHoff_TwinCat_ITEM_LIST";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal virtual System.Windows.Forms.Button btnOK
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnOK;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_btnOK != null) {
                    _btnOK.Click -= btnOK_Click;
                }
                this._btnOK = value;
                if (_btnOK != null) {
                    _btnOK.Click += btnOK_Click;
                }
            }
        }
        private global::System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnClose
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnClose;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_btnClose != null) {
                    _btnClose.Click -= btnClose_Click;
                }
                this._btnClose = value;
                if (_btnClose != null) {
                    _btnClose.Click += btnClose_Click;
                }
            }
        }
        private global::System.Windows.Forms.Button _btnClose;

        internal virtual System.Windows.Forms.ListView ListView1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _ListView1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_ListView1 != null) {
                    _ListView1.MouseDown -= ListView1_MouseDown;
                    _ListView1.SelectedIndexChanged -= ListView1_SelectedIndexChanged;
                }
                this._ListView1 = value;
                if (_ListView1 != null) {
                    _ListView1.MouseDown += ListView1_MouseDown;
                    _ListView1.SelectedIndexChanged += ListView1_SelectedIndexChanged;
                }
            }
        }
        private global::System.Windows.Forms.ListView _ListView1;

        internal virtual System.Windows.Forms.Button Button1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Button1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_Button1 != null) {
                    _Button1.Click -= Button1_Click;
                }
                this._Button1 = value;
                if (_Button1 != null) {
                    _Button1.Click += Button1_Click;
                }
            }
        }
        private global::System.Windows.Forms.Button _Button1;

        internal virtual System.Windows.Forms.Timer Timer1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Timer1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_Timer1 != null) {
                    _Timer1.Tick -= Timer1_Tick;
                }
                this._Timer1 = value;
                if (_Timer1 != null) {
                    _Timer1.Tick += Timer1_Tick;
                }
            }
        }
        private global::System.Windows.Forms.Timer _Timer1;

        internal virtual System.Windows.Forms.CheckBox CheckBox1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _CheckBox1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_CheckBox1 != null) {
                    _CheckBox1.CheckedChanged -= CheckBox1_CheckedChanged;
                }
                this._CheckBox1 = value;
                if (_CheckBox1 != null) {
                    _CheckBox1.CheckedChanged += CheckBox1_CheckedChanged;
                }
            }
        }
        private global::System.Windows.Forms.CheckBox _CheckBox1;

        internal virtual System.Windows.Forms.Button Button3
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Button3;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_Button3 != null) {
                    _Button3.Click -= Button3_Click;
                }
                this._Button3 = value;
                if (_Button3 != null) {
                    _Button3.Click += Button3_Click;
                }
            }
        }
        private global::System.Windows.Forms.Button _Button3;

        internal virtual System.Windows.Forms.TextBox TextBox1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _TextBox1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                if (_TextBox1 != null) {
                    _TextBox1.KeyPress -= TextBox1_KeyPress;
                    _TextBox1.TextChanged -= TextBox1_TextChanged;
                }
                this._TextBox1 = value;
                if (_TextBox1 != null) {
                    _TextBox1.KeyPress += TextBox1_KeyPress;
                    _TextBox1.TextChanged += TextBox1_TextChanged;
                }
            }
        }
        private global::System.Windows.Forms.TextBox _TextBox1;
    }
}
#pragma warning restore 1591
