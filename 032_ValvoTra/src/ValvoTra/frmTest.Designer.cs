namespace ValvoTra
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using Shell32;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    [DesignerGenerated]
    public partial class frmTest : Form
    {
        // Fields
        private IContainer components;
        [AccessedThroughProperty("grpCALROZO")]
        private GroupBox _grpCALROZO;
        [AccessedThroughProperty("txtParameter")]
        private TextBox _txtParameter;

        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && this.components != null)
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmTest));
            this.grpCALROZO = new GroupBox();
            this.rdbCALLAROCompact = new RadioButton();
            this.rdbCALLAROLight = new RadioButton();
            this.rdbCALLAROServer = new RadioButton();
            this.rdbCALLAROPro = new RadioButton();
            this.rdbCALLAROOffline = new RadioButton();
            this.txtParameter = new TextBox();
            this.btnStart = new Button();
            this.btnCancel = new Button();
            this.btnAutostart = new Button();
            this.lstParam = new CheckedListBox();
            this.grpParameter = new GroupBox();
            this.nudStartVer = new NumericUpDown();
            this.chkStartVer = new CheckBox();
            this.grpCALROZO.SuspendLayout();
            this.grpParameter.SuspendLayout();
            ((ISupportInitialize)this.nudStartVer).BeginInit();
            this.SuspendLayout();
            //
            // grpCALROZO
            //
            this.grpCALROZO.BackColor = Color.FromArgb(222, 222, 222);
            this.grpCALROZO.Controls.Add(this.rdbCALLAROCompact);
            this.grpCALROZO.Controls.Add(this.rdbCALLAROLight);
            this.grpCALROZO.Controls.Add(this.rdbCALLAROServer);
            this.grpCALROZO.Controls.Add(this.rdbCALLAROPro);
            this.grpCALROZO.Controls.Add(this.rdbCALLAROOffline);
            this.grpCALROZO.Location = new Point(8, 7);
            this.grpCALROZO.Name = "grpCALROZO";
            this.grpCALROZO.Size = new Size(222, 130);
            this.grpCALROZO.TabIndex = 0;
            this.grpCALROZO.TabStop = false;
            this.grpCALROZO.Text = "*frmTest_grpCALROZOVersion";
            //
            // rdbCALLAROCompact
            //
            this.rdbCALLAROCompact.AutoSize = true;
            this.rdbCALLAROCompact.Location = new Point(15, 110);
            this.rdbCALLAROCompact.Name = "rdbCALLAROCompact";
            this.rdbCALLAROCompact.Size = new Size(133, 17);
            this.rdbCALLAROCompact.TabIndex = 10;
            this.rdbCALLAROCompact.TabStop = true;
            this.rdbCALLAROCompact.Text = "*CALROZO_DotNetCompact";
            this.rdbCALLAROCompact.UseVisualStyleBackColor = true;
            //
            // rdbCALLAROLight
            //
            this.rdbCALLAROLight.AutoSize = true;
            this.rdbCALLAROLight.Location = new Point(15, 42);
            this.rdbCALLAROLight.Name = "rdbCALLAROLight";
            this.rdbCALLAROLight.Size = new Size(114, 17);
            this.rdbCALLAROLight.TabIndex = 9;
            this.rdbCALLAROLight.TabStop = true;
            this.rdbCALLAROLight.Text = "*CALROZO_DotNetLight";
            this.rdbCALLAROLight.UseVisualStyleBackColor = true;
            //
            // rdbCALLAROServer
            //
            this.rdbCALLAROServer.AutoSize = true;
            this.rdbCALLAROServer.Location = new Point(15, 88);
            this.rdbCALLAROServer.Name = "rdbCALLAROServer";
            this.rdbCALLAROServer.Size = new Size(122, 17);
            this.rdbCALLAROServer.TabIndex = 8;
            this.rdbCALLAROServer.TabStop = true;
            this.rdbCALLAROServer.Text = "*CALROZO_DotNetServer";
            this.rdbCALLAROServer.UseVisualStyleBackColor = true;
            //
            // rdbCALLAROPro
            //
            this.rdbCALLAROPro.AutoSize = true;
            this.rdbCALLAROPro.Location = new Point(15, 65);
            this.rdbCALLAROPro.Name = "rdbCALLAROPro";
            this.rdbCALLAROPro.Size = new Size(107, 17);
            this.rdbCALLAROPro.TabIndex = 7;
            this.rdbCALLAROPro.TabStop = true;
            this.rdbCALLAROPro.Text = "*CALROZO_DotNetPro";
            this.rdbCALLAROPro.UseVisualStyleBackColor = true;
            //
            // rdbCALLAROOffline
            //
            this.rdbCALLAROOffline.AutoSize = true;
            this.rdbCALLAROOffline.Location = new Point(15, 19);
            this.rdbCALLAROOffline.Name = "rdbCALLAROOffline";
            this.rdbCALLAROOffline.Size = new Size(87, 17);
            this.rdbCALLAROOffline.TabIndex = 6;
            this.rdbCALLAROOffline.TabStop = true;
            this.rdbCALLAROOffline.Text = "*CALROZO_Offline";
            this.rdbCALLAROOffline.UseVisualStyleBackColor = true;
            //
            // txtParameter
            //
            this.txtParameter.Location = new Point(12, 373);
            this.txtParameter.Name = "txtParameter";
            this.txtParameter.Size = new Size(245, 20);
            this.txtParameter.TabIndex = 2;
            //
            // btnStart
            //
            this.btnStart.Image = (Image)resources.GetObject("btnStart.Image");
            this.btnStart.Location = new Point(12, 425);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new Size(108, 29);
            this.btnStart.TabIndex = 4;
            this.btnStart.Text = "*frmTest_btnStart";
            this.btnStart.TextAlign = ContentAlignment.MiddleRight;
            this.btnStart.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnStart.UseVisualStyleBackColor = true;
            //
            // btnCancel
            //
            this.btnCancel.Image = My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new Point(149, 425);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(108, 29);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            // btnAutostart
            //
            this.btnAutostart.Location = new Point(12, 399);
            this.btnAutostart.Name = "btnAutostart";
            this.btnAutostart.Size = new Size(245, 20);
            this.btnAutostart.TabIndex = 6;
            this.btnAutostart.Text = "*frmTest_btnAutostart";
            this.btnAutostart.UseVisualStyleBackColor = true;
            //
            // lstParam
            //
            this.lstParam.CheckOnClick = true;
            this.lstParam.FormattingEnabled = true;
            this.lstParam.Location = new Point(12, 47);
            this.lstParam.Name = "lstParam";
            this.lstParam.Size = new Size(243, 169);
            this.lstParam.TabIndex = 7;
            //
            // grpParameter
            //
            this.grpParameter.BackColor = Color.FromArgb(222, 222, 222);
            this.grpParameter.Controls.Add(this.nudStartVer);
            this.grpParameter.Controls.Add(this.lstParam);
            this.grpParameter.Controls.Add(this.chkStartVer);
            this.grpParameter.Location = new Point(2, 143);
            this.grpParameter.Name = "grpParameter";
            this.grpParameter.Size = new Size(261, 224);
            this.grpParameter.TabIndex = 8;
            this.grpParameter.TabStop = false;
            this.grpParameter.Text = "*frmTest_grpParameter";
            //
            // nudStartVer
            //
            this.nudStartVer.Enabled = false;
            this.nudStartVer.Location = new Point(175, 18);
            this.nudStartVer.Maximum = new decimal(new int[] { 60, 0, 0, 0 });
            this.nudStartVer.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.nudStartVer.Name = "nudStartVer";
            this.nudStartVer.Size = new Size(39, 20);
            this.nudStartVer.TabIndex = 10;
            this.nudStartVer.TextAlign = HorizontalAlignment.Center;
            this.nudStartVer.Value = new decimal(new int[] { 1, 0, 0, 0 });
            //
            // chkStartVer
            //
            this.chkStartVer.AutoSize = true;
            this.chkStartVer.Location = new Point(15, 19);
            this.chkStartVer.Name = "chkStartVer";
            this.chkStartVer.Size = new Size(127, 17);
            this.chkStartVer.TabIndex = 9;
            this.chkStartVer.Text = "*frmTest_chkStartVer";
            this.chkStartVer.UseVisualStyleBackColor = true;
            //
            // frmTest
            //
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.AutoSize = true;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new Size(266, 471);
            this.Controls.Add(this.grpParameter);
            this.Controls.Add(this.btnAutostart);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.txtParameter);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.grpCALROZO);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MaximumSize = new Size(280, 500);
            this.MinimizeBox = false;
            this.MinimumSize = new Size(240, 488);
            this.Name = "frmTest";
            this.ShowInTaskbar = false;
            this.Text = "Test";
            this.grpCALROZO.ResumeLayout(false);
            this.grpCALROZO.PerformLayout();
            this.grpParameter.ResumeLayout(false);
            this.grpParameter.PerformLayout();
            ((ISupportInitialize)this.nudStartVer).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual GroupBox grpCALROZO
        {
            get
            {
                return this._grpCALROZO;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._grpCALROZO = value;
            }
        }
        internal virtual TextBox txtParameter
        {
            get
            {
                return this._txtParameter;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler handler = new KeyEventHandler(this.txtParameter_KeyUp);
                if (this._txtParameter != null)
                {
                    this._txtParameter.KeyUp -= handler;
                }
                this._txtParameter = value;
                if (this._txtParameter != null)
                {
                    this._txtParameter.KeyUp += handler;
                }
            }
        }
        [AccessedThroughProperty("btnStart")]
        private Button _btnStart;
        internal virtual Button btnStart
        {
            get
            {
                return this._btnStart;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.btnStart_Click);
                if (this._btnStart != null)
                {
                    this._btnStart.Click -= handler;
                }
                this._btnStart = value;
                if (this._btnStart != null)
                {
                    this._btnStart.Click += handler;
                }
            }
        }
        
        [AccessedThroughProperty("btnCancel")]
        private Button _btnCancel;
        internal virtual Button btnCancel
        {
            get
            {
                return this._btnCancel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.btnCancel_Click);
                if (this._btnCancel != null)
                {
                    this._btnCancel.Click -= handler;
                }
                this._btnCancel = value;
                if (this._btnCancel != null)
                {
                    this._btnCancel.Click += handler;
                }
            }
        }
        [AccessedThroughProperty("btnAutostart")]
        private Button _btnAutostart;
        internal virtual Button btnAutostart
        {
            get
            {
                return this._btnAutostart;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.btnAutostart_Click);
                if (this._btnAutostart != null)
                {
                    this._btnAutostart.Click -= handler;
                }
                this._btnAutostart = value;
                if (this._btnAutostart != null)
                {
                    this._btnAutostart.Click += handler;
                }
            }
        }
        [AccessedThroughProperty("lstParam")]
        private CheckedListBox _lstParam;
        internal virtual CheckedListBox lstParam
        {
            get
            {
                return this._lstParam;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ItemCheckEventHandler handler = new ItemCheckEventHandler(this.lstParam_ItemCheck);
                if (this._lstParam != null)
                {
                    this._lstParam.ItemCheck -= handler;
                }
                this._lstParam = value;
                if (this._lstParam != null)
                {
                    this._lstParam.ItemCheck += handler;
                }
            }
        }

        [AccessedThroughProperty("grpParameter")]
        private GroupBox _grpParameter;
        internal virtual GroupBox grpParameter
        {
            get
            {
                return this._grpParameter;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._grpParameter = value;
            }
        }
        [AccessedThroughProperty("chkStartVer")]
        private CheckBox _chkStartVer;
        internal virtual CheckBox chkStartVer
        {
            get
            {
                return this._chkStartVer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.chkStartVer_CheckedChanged);
                if (this._chkStartVer != null)
                {
                    this._chkStartVer.CheckedChanged -= handler;
                }
                this._chkStartVer = value;
                if (this._chkStartVer != null)
                {
                    this._chkStartVer.CheckedChanged += handler;
                }
            }
        }

        [AccessedThroughProperty("nudStartVer")]
        private NumericUpDown _nudStartVer;
        internal virtual NumericUpDown nudStartVer
        {
            get
            {
                return this._nudStartVer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._nudStartVer = value;
            }
        }
        
        [AccessedThroughProperty("rdbCALLAROLight")]
        private RadioButton _rdbCALLAROLight;
        internal virtual RadioButton rdbCALLAROLight
        {
            get
            {
                return this._rdbCALLAROLight;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._rdbCALLAROLight = value;
            }
        }

        [AccessedThroughProperty("rdbCALLAROServer")]
        private RadioButton _rdbCALLAROServer;
        internal virtual RadioButton rdbCALLAROServer
        {
            get
            {
                return this._rdbCALLAROServer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._rdbCALLAROServer = value;
            }
        }

        [AccessedThroughProperty("rdbCALLAROPro")]
        private RadioButton _rdbCALLAROPro;
        internal virtual RadioButton rdbCALLAROPro
        {
            get
            {
                return this._rdbCALLAROPro;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._rdbCALLAROPro = value;
            }
        }
        
        [AccessedThroughProperty("rdbCALLAROOffline")]
        private RadioButton _rdbCALLAROOffline;
        internal virtual RadioButton rdbCALLAROOffline
        {
            get
            {
                return this._rdbCALLAROOffline;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._rdbCALLAROOffline = value;
            }
        }

        [AccessedThroughProperty("rdbCALLAROCompact")]
        private RadioButton _rdbCALLAROCompact;
        internal virtual RadioButton rdbCALLAROCompact
        {
            get
            {
                return this._rdbCALLAROCompact;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._rdbCALLAROCompact = value;
            }
        }
    }
}
