using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmMakroOptions : global::System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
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

        // Required by the Windows Form Designer
        private global::System.ComponentModel.IContainer components;

        [global::System.Runtime.CompilerServices.AccessedThroughProperty("btnCancel")]
        private global::System.Windows.Forms.Button _btnCancel;
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("btnOK")]
        private global::System.Windows.Forms.Button _btnOK;
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("chkInsertWithBackground")]
        private global::System.Windows.Forms.CheckBox _chkInsertWithBackground;
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("cmbLayer")]
        private global::System.Windows.Forms.ComboBox _cmbLayer;
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("lblLayer")]
        private global::System.Windows.Forms.Label _lblLayer;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.btnCancel = new global::System.Windows.Forms.Button();
            this.btnOK = new global::System.Windows.Forms.Button();
            this.chkInsertWithBackground = new global::System.Windows.Forms.CheckBox();
            this.cmbLayer = new global::System.Windows.Forms.ComboBox();
            this.lblLayer = new global::System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right;
            this.btnCancel.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new global::System.Drawing.Point(126, 63);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new global::System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.DialogResult = global::System.Windows.Forms.DialogResult.OK;
            this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new global::System.Drawing.Point(12, 63);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new global::System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = global::System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = global::System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // chkInsertWithBackground
            // 
            this.chkInsertWithBackground.AutoSize = true;
            this.chkInsertWithBackground.Checked = true;
            this.chkInsertWithBackground.CheckState = global::System.Windows.Forms.CheckState.Checked;
            this.chkInsertWithBackground.Location = new global::System.Drawing.Point(12, 12);
            this.chkInsertWithBackground.Name = "chkInsertWithBackground";
            this.chkInsertWithBackground.Size = new global::System.Drawing.Size(168, 17);
            this.chkInsertWithBackground.TabIndex = 5;
            this.chkInsertWithBackground.Text = "*InsertMakroBackground_chk";
            this.chkInsertWithBackground.UseVisualStyleBackColor = true;
            // 
            // cmbLayer
            // 
            this.cmbLayer.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLayer.FormattingEnabled = true;
            this.cmbLayer.Location = new global::System.Drawing.Point(118, 35);
            this.cmbLayer.Name = "cmbLayer";
            this.cmbLayer.Size = new global::System.Drawing.Size(116, 21);
            this.cmbLayer.TabIndex = 6;
            // 
            // lblLayer
            // 
            this.lblLayer.Location = new global::System.Drawing.Point(9, 38);
            this.lblLayer.Name = "lblLayer";
            this.lblLayer.Size = new global::System.Drawing.Size(103, 14);
            this.lblLayer.TabIndex = 7;
            this.lblLayer.Text = "*MakroFieldLayer";
            // 
            // frmMakroOptions
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = global::System.Drawing.Color.FromArgb(((int)(((byte)(222)))), ((int)(((byte)(222)))), ((int)(((byte)(222)))));
            this.ClientSize = new global::System.Drawing.Size(240, 99);
            this.Controls.Add(this.lblLayer);
            this.Controls.Add(this.cmbLayer);
            this.Controls.Add(this.chkInsertWithBackground);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "frmMakroOptions";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "frmMakroOptions";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal virtual global::System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value2;
                }
                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value2;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= value2;
                }
                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value2;
                }
            }
        }

        internal virtual global::System.Windows.Forms.CheckBox chkInsertWithBackground
        {
            get
            {
                return _chkInsertWithBackground;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _chkInsertWithBackground = value;
            }
        }

        internal virtual global::System.Windows.Forms.ComboBox cmbLayer
        {
            get
            {
                return _cmbLayer;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _cmbLayer = value;
            }
        }

        internal virtual global::System.Windows.Forms.Label lblLayer
        {
            get
            {
                return _lblLayer;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _lblLayer = value;
            }
        }
    }
}
