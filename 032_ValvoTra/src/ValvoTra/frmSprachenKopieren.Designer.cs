using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    public partial class frmSprachenKopieren : System.Windows.Forms.Form
    {

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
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

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        // Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSprachenKopieren));
            nudSprachen_von = new System.Windows.Forms.NumericUpDown();
            lblSprachen = new System.Windows.Forms.Label();
            nudSprachen_nach = new System.Windows.Forms.NumericUpDown();
            Label1 = new System.Windows.Forms.Label();
            btnCancel = new System.Windows.Forms.Button();
            btnOK = new System.Windows.Forms.Button();
            Label2 = new System.Windows.Forms.Label();
            chkFontname = new System.Windows.Forms.CheckBox();
            chkFontSize = new System.Windows.Forms.CheckBox();
            chkFontStyle = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)nudSprachen_von).BeginInit();
            ((System.ComponentModel.ISupportInitialize)nudSprachen_nach).BeginInit();
            SuspendLayout();
            // 
            // nudSprachen_von
            // 
            nudSprachen_von.Location = new System.Drawing.Point(153, 20);
            nudSprachen_von.Maximum = new decimal(new int[] { 256, 0, 0, 0 });
            nudSprachen_von.Name = "nudSprachen_von";
            nudSprachen_von.Size = new System.Drawing.Size(49, 20);
            nudSprachen_von.TabIndex = 60;
            nudSprachen_von.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudSprachen_von.Value = new decimal(new int[] { 3, 0, 0, 0 });
            // 
            // lblSprachen
            // 
            lblSprachen.AutoSize = true;
            lblSprachen.Location = new System.Drawing.Point(56, 22);
            lblSprachen.Name = "lblSprachen";
            lblSprachen.Size = new System.Drawing.Size(91, 13);
            lblSprachen.TabIndex = 59;
            lblSprachen.Text = "*lblSprachen_von";
            lblSprachen.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // nudSprachen_nach
            // 
            nudSprachen_nach.Location = new System.Drawing.Point(153, 154);
            nudSprachen_nach.Maximum = new decimal(new int[] { 256, 0, 0, 0 });
            nudSprachen_nach.Name = "nudSprachen_nach";
            nudSprachen_nach.Size = new System.Drawing.Size(46, 20);
            nudSprachen_nach.TabIndex = 62;
            nudSprachen_nach.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudSprachen_nach.Value = new decimal(new int[] { 3, 0, 0, 0 });
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(50, 156);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(97, 13);
            Label1.TabIndex = 61;
            Label1.Text = "*lblSprachen_nach";
            Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnCancel
            // 
            btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(162, 207);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(118, 45);
            btnCancel.TabIndex = 65;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(12, 207);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(117, 45);
            btnOK.TabIndex = 64;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Font = new System.Drawing.Font("Wingdings", 27.75f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("2"));
            Label2.Location = new System.Drawing.Point(157, 72);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(52, 41);
            Label2.TabIndex = 66;
            Label2.Text = "â";
            // 
            // chkFontname
            // 
            chkFontname.AutoSize = true;
            chkFontname.Checked = true;
            chkFontname.CheckState = System.Windows.Forms.CheckState.Checked;
            chkFontname.Location = new System.Drawing.Point(74, 61);
            chkFontname.Name = "chkFontname";
            chkFontname.Size = new System.Drawing.Size(77, 17);
            chkFontname.TabIndex = 67;
            chkFontname.Text = "*Fontname";
            chkFontname.UseVisualStyleBackColor = true;
            // 
            // chkFontSize
            // 
            chkFontSize.AutoSize = true;
            chkFontSize.Checked = true;
            chkFontSize.CheckState = System.Windows.Forms.CheckState.Checked;
            chkFontSize.Location = new System.Drawing.Point(74, 84);
            chkFontSize.Name = "chkFontSize";
            chkFontSize.Size = new System.Drawing.Size(69, 17);
            chkFontSize.TabIndex = 68;
            chkFontSize.Text = "*Fontsize";
            chkFontSize.UseVisualStyleBackColor = true;
            // 
            // chkFontStyle
            // 
            chkFontStyle.AutoSize = true;
            chkFontStyle.Checked = true;
            chkFontStyle.CheckState = System.Windows.Forms.CheckState.Checked;
            chkFontStyle.Location = new System.Drawing.Point(74, 107);
            chkFontStyle.Name = "chkFontStyle";
            chkFontStyle.Size = new System.Drawing.Size(72, 17);
            chkFontStyle.TabIndex = 69;
            chkFontStyle.Text = "*Fontstyle";
            chkFontStyle.UseVisualStyleBackColor = true;
            // 
            // frmSprachenKopieren
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(292, 264);
            ControlBox = false;
            Controls.Add(chkFontStyle);
            Controls.Add(chkFontSize);
            Controls.Add(chkFontname);
            Controls.Add(Label2);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(nudSprachen_nach);
            Controls.Add(Label1);
            Controls.Add(nudSprachen_von);
            Controls.Add(lblSprachen);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmSprachenKopieren";
            Text = "*frmSprachenKopieren";
            ((System.ComponentModel.ISupportInitialize)nudSprachen_von).EndInit();
            ((System.ComponentModel.ISupportInitialize)nudSprachen_nach).EndInit();
            Load += new System.EventHandler(frmSprachenKopieren_Load);
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmSprachenKopieren_FormClosing);
            ResumeLayout(false);
            PerformLayout();
        }

        private System.Windows.Forms.NumericUpDown _nudSprachen_von;

        internal virtual System.Windows.Forms.NumericUpDown nudSprachen_von
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudSprachen_von;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudSprachen_von = value;
            }
        }

        private System.Windows.Forms.Label _lblSprachen;

        internal virtual System.Windows.Forms.Label lblSprachen
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _lblSprachen;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblSprachen = value;
            }
        }

        private System.Windows.Forms.NumericUpDown _nudSprachen_nach;

        internal virtual System.Windows.Forms.NumericUpDown nudSprachen_nach
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _nudSprachen_nach;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudSprachen_nach = value;
            }
        }

        private System.Windows.Forms.Label _Label1;

        internal virtual System.Windows.Forms.Label Label1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Label1;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        private System.Windows.Forms.Button _btnCancel;

        internal virtual System.Windows.Forms.Button btnCancel
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnCancel;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(btnCancel_Click);
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value_Click;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.Button _btnOK;

        internal virtual System.Windows.Forms.Button btnOK
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _btnOK;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = new System.EventHandler(btnOK_Click);
                if (_btnOK != null)
                {
                    _btnOK.Click -= value_Click;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value_Click;
                }
            }
        }

        private System.Windows.Forms.Label _Label2;

        internal virtual System.Windows.Forms.Label Label2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Label2;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        private System.Windows.Forms.CheckBox _chkFontname;

        internal virtual System.Windows.Forms.CheckBox chkFontname
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFontname;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkFontname = value;
            }
        }

        private System.Windows.Forms.CheckBox _chkFontSize;

        internal virtual System.Windows.Forms.CheckBox chkFontSize
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFontSize;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkFontSize = value;
            }
        }

        private System.Windows.Forms.CheckBox _chkFontStyle;

        internal virtual System.Windows.Forms.CheckBox chkFontStyle
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _chkFontStyle;
            }

            [System.Diagnostics.DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkFontStyle = value;
            }
        }
    }
}
