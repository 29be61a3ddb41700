using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmOption_HTML : System.Windows.Forms.Form
    {

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

        [AccessedThroughProperty("btnOK")]
        private System.Windows.Forms.Button _btnOK;
        [AccessedThroughProperty("btnCancel")]
        private System.Windows.Forms.Button _btnCancel;
        [AccessedThroughProperty("grpConnServer")]
        private System.Windows.Forms.GroupBox _grpConnServer;
        [AccessedThroughProperty("chkAllowInput")]
        private System.Windows.Forms.CheckBox _chkAllowInput;
        [AccessedThroughProperty("txtWSPort")]
        private System.Windows.Forms.TextBox _txtWSPort;
        [AccessedThroughProperty("lstPictures")]
        private System.Windows.Forms.CheckedListBox _lstPictures;
        [AccessedThroughProperty("ofdFile")]
        private System.Windows.Forms.OpenFileDialog _ofdFile;
        [AccessedThroughProperty("Button1")]
        private System.Windows.Forms.Button _Button1;
        [AccessedThroughProperty("cmbStartBild")]
        private System.Windows.Forms.ComboBox _cmbStartBild;
        [AccessedThroughProperty("lblStartbild")]
        private System.Windows.Forms.Label _lblStartbild;
        [AccessedThroughProperty("txtWSServer")]
        private System.Windows.Forms.TextBox _txtWSServer;
        [AccessedThroughProperty("lblWSPort")]
        private System.Windows.Forms.Label _lblWSPort;
        [AccessedThroughProperty("lblWSServer")]
        private System.Windows.Forms.Label _lblWSServer;
        [AccessedThroughProperty("lblHTTPPort")]
        private System.Windows.Forms.Label _lblHTTPPort;
        [AccessedThroughProperty("txtHTTPPort")]
        private System.Windows.Forms.TextBox _txtHTTPPort;
        [AccessedThroughProperty("grpPictures")]
        private System.Windows.Forms.GroupBox _grpPictures;
        [AccessedThroughProperty("cmbLanguage")]
        private System.Windows.Forms.ComboBox _cmbLanguage;
        [AccessedThroughProperty("lblLanguage")]
        private System.Windows.Forms.Label _lblLanguage;
        [AccessedThroughProperty("btnSelectAll")]
        private System.Windows.Forms.Button _btnSelectAll;
        [AccessedThroughProperty("btnInvertSelection")]
        private System.Windows.Forms.Button _btnInvertSelection;
        [AccessedThroughProperty("chkHTTPEnabled")]
        private System.Windows.Forms.CheckBox _chkHTTPEnabled;
        [AccessedThroughProperty("Label2")]
        private System.Windows.Forms.Label _Label2;
        [AccessedThroughProperty("lblHTTPServer")]
        private System.Windows.Forms.Label _lblHTTPServer;
        [AccessedThroughProperty("chkHTTPSEnabled")]
        private System.Windows.Forms.CheckBox _chkHTTPSEnabled;
        [AccessedThroughProperty("Label1")]
        private System.Windows.Forms.Label _Label1;

        // Für den Windows Form-Designer ist die folgende Prozedur erforderlich
        // Sie kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOption_HTML));
            cmbStartBild = new System.Windows.Forms.ComboBox();
            lblStartbild = new System.Windows.Forms.Label();
            lstPictures = new System.Windows.Forms.CheckedListBox();
            grpConnServer = new System.Windows.Forms.GroupBox();
            chkHTTPSEnabled = new System.Windows.Forms.CheckBox();
            Label1 = new System.Windows.Forms.Label();
            lblHTTPServer = new System.Windows.Forms.Label();
            Label2 = new System.Windows.Forms.Label();
            chkHTTPEnabled = new System.Windows.Forms.CheckBox();
            lblHTTPPort = new System.Windows.Forms.Label();
            txtHTTPPort = new System.Windows.Forms.TextBox();
            lblWSPort = new System.Windows.Forms.Label();
            lblWSServer = new System.Windows.Forms.Label();
            txtWSServer = new System.Windows.Forms.TextBox();
            chkAllowInput = new System.Windows.Forms.CheckBox();
            txtWSPort = new System.Windows.Forms.TextBox();
            btnOK = new System.Windows.Forms.Button();
            btnCancel = new System.Windows.Forms.Button();
            ofdFile = new System.Windows.Forms.OpenFileDialog();
            Button1 = new System.Windows.Forms.Button();
            grpPictures = new System.Windows.Forms.GroupBox();
            cmbLanguage = new System.Windows.Forms.ComboBox();
            lblLanguage = new System.Windows.Forms.Label();
            btnSelectAll = new System.Windows.Forms.Button();
            btnInvertSelection = new System.Windows.Forms.Button();
            grpConnServer.SuspendLayout();
            grpPictures.SuspendLayout();
            SuspendLayout();
            // 
            // cmbStartBild
            // 
            cmbStartBild.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            cmbStartBild.DropDownHeight = 400;
            cmbStartBild.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbStartBild.FormattingEnabled = true;
            cmbStartBild.IntegralHeight = false;
            cmbStartBild.Location = new System.Drawing.Point(99, 204);
            cmbStartBild.Name = "cmbStartBild";
            cmbStartBild.Size = new System.Drawing.Size(216, 21);
            cmbStartBild.TabIndex = 35;
            // 
            // lblStartbild
            // 
            lblStartbild.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            lblStartbild.BackColor = System.Drawing.Color.Transparent;
            lblStartbild.Cursor = System.Windows.Forms.Cursors.Default;
            lblStartbild.ForeColor = System.Drawing.SystemColors.ControlText;
            lblStartbild.Location = new System.Drawing.Point(10, 207);
            lblStartbild.Name = "lblStartbild";
            lblStartbild.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lblStartbild.Size = new System.Drawing.Size(85, 13);
            lblStartbild.TabIndex = 34;
            lblStartbild.Text = "*Project_Properties_Startbild";
            lblStartbild.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lstPictures
            // 
            lstPictures.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            lstPictures.FormattingEnabled = true;
            lstPictures.Location = new System.Drawing.Point(17, 19);
            lstPictures.Name = "lstPictures";
            lstPictures.ScrollAlwaysVisible = true;
            lstPictures.Size = new System.Drawing.Size(436, 109);
            lstPictures.TabIndex = 0;
            lstPictures.ThreeDCheckBoxes = true;
            // 
            // grpConnServer
            // 
            grpConnServer.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            grpConnServer.Controls.Add(chkHTTPSEnabled);
            grpConnServer.Controls.Add(Label1);
            grpConnServer.Controls.Add(lblHTTPServer);
            grpConnServer.Controls.Add(Label2);
            grpConnServer.Controls.Add(chkHTTPEnabled);
            grpConnServer.Controls.Add(lblHTTPPort);
            grpConnServer.Controls.Add(txtHTTPPort);
            grpConnServer.Controls.Add(lblWSPort);
            grpConnServer.Controls.Add(lblWSServer);
            grpConnServer.Controls.Add(txtWSServer);
            grpConnServer.Controls.Add(chkAllowInput);
            grpConnServer.Controls.Add(txtWSPort);
            grpConnServer.Location = new System.Drawing.Point(12, 258);
            grpConnServer.Name = "grpConnServer";
            grpConnServer.Size = new System.Drawing.Size(459, 182);
            grpConnServer.TabIndex = 8;
            grpConnServer.TabStop = false;
            grpConnServer.Text = "*frmOption_HTML_grpServer";
            // 
            // chkHTTPSEnabled
            // 
            chkHTTPSEnabled.AutoSize = true;
            chkHTTPSEnabled.Checked = true;
            chkHTTPSEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
            chkHTTPSEnabled.Enabled = false;
            chkHTTPSEnabled.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, 0);
            chkHTTPSEnabled.Location = new System.Drawing.Point(170, 145);
            chkHTTPSEnabled.Name = "chkHTTPSEnabled";
            chkHTTPSEnabled.Size = new System.Drawing.Size(15, 14);
            chkHTTPSEnabled.TabIndex = 24;
            chkHTTPSEnabled.UseVisualStyleBackColor = true;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Enabled = false;
            Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            Label1.Location = new System.Drawing.Point(191, 145);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(91, 13);
            Label1.TabIndex = 23;
            Label1.Text = "*HTTPServerSSL";
            // 
            // lblHTTPServer
            // 
            lblHTTPServer.AutoSize = true;
            lblHTTPServer.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, 0);
            lblHTTPServer.Location = new System.Drawing.Point(27, 122);
            lblHTTPServer.Name = "lblHTTPServer";
            lblHTTPServer.Size = new System.Drawing.Size(71, 13);
            lblHTTPServer.TabIndex = 22;
            lblHTTPServer.Text = "*HTTPServer";
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, 0);
            Label2.Location = new System.Drawing.Point(27, 27);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(56, 13);
            Label2.TabIndex = 21;
            Label2.Text = "*PVServer";
            // 
            // chkHTTPEnabled
            // 
            chkHTTPEnabled.AutoSize = true;
            chkHTTPEnabled.Checked = true;
            chkHTTPEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
            chkHTTPEnabled.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, 0);
            chkHTTPEnabled.Location = new System.Drawing.Point(6, 122);
            chkHTTPEnabled.Name = "chkHTTPEnabled";
            chkHTTPEnabled.Size = new System.Drawing.Size(15, 14);
            chkHTTPEnabled.TabIndex = 20;
            chkHTTPEnabled.UseVisualStyleBackColor = true;
            // 
            // lblHTTPPort
            // 
            lblHTTPPort.Location = new System.Drawing.Point(8, 148);
            lblHTTPPort.Name = "lblHTTPPort";
            lblHTTPPort.Size = new System.Drawing.Size(87, 13);
            lblHTTPPort.TabIndex = 19;
            lblHTTPPort.Text = "*frmOption_HTML_lblHTTPPort";
            lblHTTPPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // txtHTTPPort
            // 
            txtHTTPPort.Location = new System.Drawing.Point(99, 145);
            txtHTTPPort.Name = "txtHTTPPort";
            txtHTTPPort.Size = new System.Drawing.Size(42, 20);
            txtHTTPPort.TabIndex = 18;
            txtHTTPPort.Text = "80";
            // 
            // lblWSPort
            // 
            lblWSPort.Location = new System.Drawing.Point(7, 76);
            lblWSPort.Name = "lblWSPort";
            lblWSPort.Size = new System.Drawing.Size(88, 13);
            lblWSPort.TabIndex = 17;
            lblWSPort.Text = "*frmOption_HTML_lblWSPort";
            lblWSPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblWSServer
            // 
            lblWSServer.Location = new System.Drawing.Point(7, 49);
            lblWSServer.Name = "lblWSServer";
            lblWSServer.Size = new System.Drawing.Size(88, 13);
            lblWSServer.TabIndex = 16;
            lblWSServer.Text = "*frmOption_HTML_lblWSServer";
            lblWSServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // txtWSServer
            // 
            txtWSServer.Location = new System.Drawing.Point(99, 47);
            txtWSServer.Name = "txtWSServer";
            txtWSServer.Size = new System.Drawing.Size(216, 20);
            txtWSServer.TabIndex = 2;
            txtWSServer.Text = "127.0.0.1";
            // 
            // chkAllowInput
            // 
            chkAllowInput.AutoSize = true;
            chkAllowInput.Location = new System.Drawing.Point(99, 99);
            chkAllowInput.Name = "chkAllowInput";
            chkAllowInput.Size = new System.Drawing.Size(166, 17);
            chkAllowInput.TabIndex = 1;
            chkAllowInput.Text = "*frmOption_HTML_chkServer";
            chkAllowInput.UseVisualStyleBackColor = true;
            // 
            // txtWSPort
            // 
            txtWSPort.Location = new System.Drawing.Point(99, 73);
            txtWSPort.Name = "txtWSPort";
            txtWSPort.Size = new System.Drawing.Size(42, 20);
            txtWSPort.TabIndex = 0;
            txtWSPort.Text = "8181";
            // 
            // btnOK
            // 
            btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnOK.Image = My.Resources.Resources.btnOK_24;
            btnOK.Location = new System.Drawing.Point(251, 455);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(108, 29);
            btnOK.TabIndex = 2;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnCancel.Image = My.Resources.Resources.btnCancel_24;
            btnCancel.Location = new System.Drawing.Point(365, 455);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(108, 29);
            btnCancel.TabIndex = 3;
            btnCancel.Text = "*btnCancel";
            btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // ofdFile
            // 
            ofdFile.FileName = "OpenFileDialog1";
            // 
            // Button1
            // 
            Button1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            Button1.Image = My.Resources.Resources.Web;
            Button1.Location = new System.Drawing.Point(12, 455);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(157, 29);
            Button1.TabIndex = 4;
            Button1.Text = "*frmOption_HTML_btnTest";
            Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            Button1.UseVisualStyleBackColor = true;
            // 
            // grpPictures
            // 
            grpPictures.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
            grpPictures.Controls.Add(cmbLanguage);
            grpPictures.Controls.Add(lblLanguage);
            grpPictures.Controls.Add(btnSelectAll);
            grpPictures.Controls.Add(btnInvertSelection);
            grpPictures.Controls.Add(lstPictures);
            grpPictures.Controls.Add(cmbStartBild);
            grpPictures.Controls.Add(lblStartbild);
            grpPictures.Location = new System.Drawing.Point(12, 12);
            grpPictures.Name = "grpPictures";
            grpPictures.Size = new System.Drawing.Size(459, 240);
            grpPictures.TabIndex = 36;
            grpPictures.TabStop = false;
            grpPictures.Text = "*frmOption_HTML_grpPictures";
            // 
            // cmbLanguage
            // 
            cmbLanguage.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            cmbLanguage.DropDownHeight = 400;
            cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbLanguage.FormattingEnabled = true;
            cmbLanguage.IntegralHeight = false;
            cmbLanguage.Location = new System.Drawing.Point(99, 177);
            cmbLanguage.Name = "cmbLanguage";
            cmbLanguage.Size = new System.Drawing.Size(216, 21);
            cmbLanguage.TabIndex = 39;
            // 
            // lblLanguage
            // 
            lblLanguage.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            lblLanguage.BackColor = System.Drawing.Color.Transparent;
            lblLanguage.Cursor = System.Windows.Forms.Cursors.Default;
            lblLanguage.ForeColor = System.Drawing.SystemColors.ControlText;
            lblLanguage.Location = new System.Drawing.Point(10, 180);
            lblLanguage.Name = "lblLanguage";
            lblLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lblLanguage.Size = new System.Drawing.Size(85, 13);
            lblLanguage.TabIndex = 38;
            lblLanguage.Text = "*Language";
            lblLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnSelectAll
            // 
            btnSelectAll.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnSelectAll.Location = new System.Drawing.Point(201, 137);
            btnSelectAll.Name = "btnSelectAll";
            btnSelectAll.Size = new System.Drawing.Size(123, 23);
            btnSelectAll.TabIndex = 37;
            btnSelectAll.Text = "*frmPrint_btnSelectAll";
            btnSelectAll.UseVisualStyleBackColor = true;
            // 
            // btnInvertSelection
            // 
            btnInvertSelection.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            btnInvertSelection.Location = new System.Drawing.Point(330, 137);
            btnInvertSelection.Name = "btnInvertSelection";
            btnInvertSelection.Size = new System.Drawing.Size(123, 23);
            btnInvertSelection.TabIndex = 36;
            btnInvertSelection.Text = "*frmPrint_btnInvertSelection";
            btnInvertSelection.UseVisualStyleBackColor = true;
            // 
            // frmOption_HTML
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(483, 490);
            Controls.Add(grpPictures);
            Controls.Add(Button1);
            Controls.Add(grpConnServer);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            MinimumSize = new System.Drawing.Size(491, 524);
            Name = "frmOption_HTML";
            ShowInTaskbar = false;
            Text = "*frmOption_HTML";
            grpConnServer.ResumeLayout(false);
            grpConnServer.PerformLayout();
            grpPictures.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField_btnOK_Click = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= withEventsField_btnOK_Click;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += withEventsField_btnOK_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField_btnCancel_Click = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= withEventsField_btnCancel_Click;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += withEventsField_btnCancel_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpConnServer
        {
            get
            {
                return _grpConnServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpConnServer = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkAllowInput
        {
            get
            {
                return _chkAllowInput;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkAllowInput = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtWSPort
        {
            get
            {
                return _txtWSPort;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtWSPort = value;
            }
        }

        internal virtual System.Windows.Forms.CheckedListBox lstPictures
        {
            get
            {
                return _lstPictures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lstPictures = value;
            }
        }

        internal virtual System.Windows.Forms.OpenFileDialog ofdFile
        {
            get
            {
                return _ofdFile;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ofdFile = value;
            }
        }

        internal virtual System.Windows.Forms.Button Button1
        {
            get
            {
                return _Button1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField__Button1_Click = Button1_Click;
                if (_Button1 != null)
                {
                    _Button1.Click -= withEventsField__Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += withEventsField__Button1_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbStartBild
        {
            get
            {
                return _cmbStartBild;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbStartBild = value;
            }
        }

        public virtual System.Windows.Forms.Label lblStartbild
        {
            get
            {
                return _lblStartbild;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblStartbild = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtWSServer
        {
            get
            {
                return _txtWSServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtWSServer = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblWSPort
        {
            get
            {
                return _lblWSPort;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblWSPort = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblWSServer
        {
            get
            {
                return _lblWSServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblWSServer = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblHTTPPort
        {
            get
            {
                return _lblHTTPPort;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblHTTPPort = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox txtHTTPPort
        {
            get
            {
                return _txtHTTPPort;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _txtHTTPPort = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpPictures
        {
            get
            {
                return _grpPictures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpPictures = value;
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbLanguage
        {
            get
            {
                return _cmbLanguage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _cmbLanguage = value;
            }
        }

        public virtual System.Windows.Forms.Label lblLanguage
        {
            get
            {
                return _lblLanguage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblLanguage = value;
            }
        }

        internal virtual System.Windows.Forms.Button btnSelectAll
        {
            get
            {
                return _btnSelectAll;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField_btnSelectAll_Click = btnSelectAll_Click;
                if (_btnSelectAll != null)
                {
                    _btnSelectAll.Click -= withEventsField_btnSelectAll_Click;
                }

                _btnSelectAll = value;
                if (_btnSelectAll != null)
                {
                    _btnSelectAll.Click += withEventsField_btnSelectAll_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnInvertSelection
        {
            get
            {
                return _btnInvertSelection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField_btnInvertSelection_Click = btnInvertSelection_Click;
                if (_btnInvertSelection != null)
                {
                    _btnInvertSelection.Click -= withEventsField_btnInvertSelection_Click;
                }

                _btnInvertSelection = value;
                if (_btnInvertSelection != null)
                {
                    _btnInvertSelection.Click += withEventsField_btnInvertSelection_Click;
                }
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkHTTPEnabled
        {
            get
            {
                return _chkHTTPEnabled;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler withEventsField_chkHTTPEnabled_CheckedChanged = chkHTTPEnabled_CheckedChanged;
                if (_chkHTTPEnabled != null)
                {
                    _chkHTTPEnabled.CheckedChanged -= withEventsField_chkHTTPEnabled_CheckedChanged;
                }

                _chkHTTPEnabled = value;
                if (_chkHTTPEnabled != null)
                {
                    _chkHTTPEnabled.CheckedChanged += withEventsField_chkHTTPEnabled_CheckedChanged;
                }
            }
        }

        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return _Label2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        internal virtual System.Windows.Forms.Label lblHTTPServer
        {
            get
            {
                return _lblHTTPServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblHTTPServer = value;
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkHTTPSEnabled
        {
            get
            {
                return _chkHTTPSEnabled;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkHTTPSEnabled = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }
    }
}
