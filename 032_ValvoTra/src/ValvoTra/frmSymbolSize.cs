/*
 * Small dialog that asks for a symbol width and height and, when the caller allows it, whether to
 * stretch the image. Both spin boxes accept 1 to 1024 in steps of 16 and start at 32. The OK
 * button carries DialogResult.OK, so in a modal ShowDialog call it closes the form with that
 * result. The caller then reads symbolWidth, symbolHeight and stretchImage. Texts are translated
 * on Load, and form state is restored on load and saved on closing through GlobalFile.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frmSymbolSize : Form
    {

        // UserForm overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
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
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            nudWidth = new System.Windows.Forms.NumericUpDown();
            nudHeight = new System.Windows.Forms.NumericUpDown();
            btnOK = new System.Windows.Forms.Button();
            lblX = new System.Windows.Forms.Label();
            chkStretch = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)nudWidth).BeginInit();
            ((System.ComponentModel.ISupportInitialize)nudHeight).BeginInit();
            SuspendLayout();
            // 
            // nudWidth
            // 
            nudWidth.Increment = new decimal(new int[] { 16, 0, 0, 0 });
            nudWidth.Location = new System.Drawing.Point(12, 8);
            nudWidth.Maximum = new decimal(new int[] { 1024, 0, 0, 0 });
            nudWidth.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            nudWidth.Name = "nudWidth";
            nudWidth.Size = new System.Drawing.Size(50, 20);
            nudWidth.TabIndex = 0;
            nudWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudWidth.Value = new decimal(new int[] { 32, 0, 0, 0 });
            // 
            // nudHeight
            // 
            nudHeight.Increment = new decimal(new int[] { 16, 0, 0, 0 });
            nudHeight.Location = new System.Drawing.Point(83, 8);
            nudHeight.Maximum = new decimal(new int[] { 1024, 0, 0, 0 });
            nudHeight.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            nudHeight.Name = "nudHeight";
            nudHeight.Size = new System.Drawing.Size(50, 20);
            nudHeight.TabIndex = 1;
            nudHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            nudHeight.Value = new decimal(new int[] { 32, 0, 0, 0 });
            // 
            // btnOK
            // 
            btnOK.Anchor = System.Windows.Forms.AnchorStyles.None;
            btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            btnOK.Image = (System.Drawing.Image)Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(12, 55);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(121, 29);
            btnOK.TabIndex = 16;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // lblX
            // 
            lblX.AutoSize = true;
            lblX.Location = new System.Drawing.Point(68, 10);
            lblX.Name = "lblX";
            lblX.Size = new System.Drawing.Size(14, 13);
            lblX.TabIndex = 17;
            lblX.Text = "X";
            // 
            // chkStretch
            // 
            chkStretch.AutoSize = true;
            chkStretch.Location = new System.Drawing.Point(12, 32);
            chkStretch.Name = "chkStretch";
            chkStretch.Size = new System.Drawing.Size(91, 17);
            chkStretch.TabIndex = 18;
            chkStretch.Text = "*stretchImage";
            chkStretch.UseVisualStyleBackColor = true;
            // 
            // frmSymbolSize
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(141, 89);
            Controls.Add(chkStretch);
            Controls.Add(lblX);
            Controls.Add(btnOK);
            Controls.Add(nudHeight);
            Controls.Add(nudWidth);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            MaximizeBox = false;
            MaximumSize = new System.Drawing.Size(147, 113);
            MinimumSize = new System.Drawing.Size(147, 113);
            Name = "frmSymbolSize";
            ShowIcon = false;
            ShowInTaskbar = false;
            SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            Text = "*frmSymbolSize";
            ((System.ComponentModel.ISupportInitialize)nudWidth).EndInit();
            ((System.ComponentModel.ISupportInitialize)nudHeight).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual NumericUpDown nudWidth
        {
            get
            {
                return _nudWidth;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudWidth = value;
            }
        }

        private NumericUpDown _nudWidth;
        internal virtual NumericUpDown nudHeight
        {
            get
            {
                return _nudHeight;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _nudHeight = value;
            }
        }

        private NumericUpDown _nudHeight;
        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _btnOK = value;
            }
        }

        private Button _btnOK;
        internal virtual Label lblX
        {
            get
            {
                return _lblX;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblX = value;
            }
        }

        private Label _lblX;
        internal virtual CheckBox chkStretch
        {
            get
            {
                return _chkStretch;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkStretch = value;
            }
        }

        private CheckBox _chkStretch;

        private void frmSymbolSize_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this);
        }

        private void frmSymbolSize_Load(object sender, EventArgs e)
        {
            // Saved state is applied first. Then the designer texts, such as "*btnOK", are passed
            // as keys to GlobalFile.Language and replaced by what it returns.
            GlobalFile.LoadFormState(this);
            Text = GlobalFile.Language.GetString(Text);
            btnOK.Text = GlobalFile.Language.GetString(btnOK.Text);
            chkStretch.Text = GlobalFile.Language.GetString(chkStretch.Text);
        }

        public frmSymbolSize(bool stretchEnabled = false)
        {
            FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmSymbolSize_FormClosing);
            Load += new System.EventHandler(frmSymbolSize_Load);
            InitializeComponent();
            // Applied after InitializeComponent has built the checkbox. With the default false,
            // chkStretch is disabled, and because the designer leaves it unchecked, stretchImage
            // then stays false.
            chkStretch.Enabled = stretchEnabled;
        }

        public int symbolWidth
        {
            get
            {
                // The spin box Minimum and Maximum of 1 and 1024 keep the decimal Value well
                // inside int range for the conversion.
                return Convert.ToInt32(nudWidth.Value);
            }
        }

        public int symbolHeight
        {
            get
            {
                return Convert.ToInt32(nudHeight.Value);
            }
        }

        public bool stretchImage
        {
            get
            {
                // Reads the checkbox directly, so the result is whatever state the dialog was
                // closed with.
                return chkStretch.Checked;
            }
        }
    }
}
