#pragma warning disable 1591

namespace ValvoTra
{
    public partial class frmDBConnections_Import : System.Windows.Forms.Form
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        [System.Runtime.CompilerServices.AccessedThroughProperty("FolderBrowserDialog1")]
        private System.Windows.Forms.FolderBrowserDialog _FolderBrowserDialog1;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnToolTip")]
        private System.Windows.Forms.ToolTip _btnToolTip;
        [System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        [System.Runtime.CompilerServices.AccessedThroughProperty("DataGridViewTextBoxColumn2")]
        private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        [System.Runtime.CompilerServices.AccessedThroughProperty("grpProject")]
        private System.Windows.Forms.GroupBox _grpProject;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnSelectProject")]
        private System.Windows.Forms.Button _btnSelectProject;
        [System.Runtime.CompilerServices.AccessedThroughProperty("cmbProject")]
        private System.Windows.Forms.ComboBox _cmbProject;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnCancel")]
        private System.Windows.Forms.Button _btnCancel;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnOK")]
        private System.Windows.Forms.Button _btnOK;
        [System.Runtime.CompilerServices.AccessedThroughProperty("SplitContainer1")]
        private System.Windows.Forms.SplitContainer _SplitContainer1;
        [System.Runtime.CompilerServices.AccessedThroughProperty("grpConnections")]
        private System.Windows.Forms.GroupBox _grpConnections;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lstConnections")]
        private System.Windows.Forms.ListBox _lstConnections;
        [System.Runtime.CompilerServices.AccessedThroughProperty("grpProperties")]
        private System.Windows.Forms.GroupBox _grpProperties;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtSchema")]
        private System.Windows.Forms.TextBox _txtSchema;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblSchema")]
        private System.Windows.Forms.Label _lblSchema;
        [System.Runtime.CompilerServices.AccessedThroughProperty("btnSelectString")]
        private System.Windows.Forms.Button _btnSelectString;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblSelectString")]
        private System.Windows.Forms.Label _lblSelectString;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtSelectString")]
        private System.Windows.Forms.TextBox _txtSelectString;
        [System.Runtime.CompilerServices.AccessedThroughProperty("cmbServer")]
        private System.Windows.Forms.ComboBox _cmbServer;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblParameter")]
        private System.Windows.Forms.Label _lblParameter;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtParameter")]
        private System.Windows.Forms.TextBox _txtParameter;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblName")]
        private System.Windows.Forms.Label _lblName;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtName")]
        private System.Windows.Forms.TextBox _txtName;
        [System.Runtime.CompilerServices.AccessedThroughProperty("cmbDBMS")]
        private System.Windows.Forms.ComboBox _cmbDBMS;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblTable")]
        private System.Windows.Forms.Label _lblTable;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtTable")]
        private System.Windows.Forms.TextBox _txtTable;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtDatabase")]
        private System.Windows.Forms.TextBox _txtDatabase;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtPassword")]
        private System.Windows.Forms.TextBox _txtPassword;
        [System.Runtime.CompilerServices.AccessedThroughProperty("txtUser")]
        private System.Windows.Forms.TextBox _txtUser;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblDatabase")]
        private System.Windows.Forms.Label _lblDatabase;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblPassword")]
        private System.Windows.Forms.Label _lblPassword;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblUser")]
        private System.Windows.Forms.Label _lblUser;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblServer")]
        private System.Windows.Forms.Label _lblServer;
        [System.Runtime.CompilerServices.AccessedThroughProperty("lblDBMS")]
        private System.Windows.Forms.Label _lblDBMS;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        [System.Diagnostics.DebuggerNonUserCode]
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDBConnections_Import));
            this._FolderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();

            this._btnToolTip = new System.Windows.Forms.ToolTip(this.components);

            this._grpProject = new System.Windows.Forms.GroupBox();
            this._btnSelectProject = new System.Windows.Forms.Button();

            this._btnSelectProject.Click += new System.EventHandler(this.bntSelectProject_Click);
            this._cmbProject = new System.Windows.Forms.ComboBox();

            this._cmbProject.SelectedIndexChanged += new System.EventHandler(this.cmbProject_SelectedIndexChanged);
            this._btnCancel = new System.Windows.Forms.Button();
            this._btnOK = new System.Windows.Forms.Button();

            this._btnOK.Click += new System.EventHandler(this.btnOK_Click);
            this._SplitContainer1 = new System.Windows.Forms.SplitContainer();
            this._grpConnections = new System.Windows.Forms.GroupBox();
            this._lstConnections = new System.Windows.Forms.ListBox();

            this._lstConnections.SelectedIndexChanged += new System.EventHandler(this.lstConnections_SelectedIndexChanged);
            this._grpProperties = new System.Windows.Forms.GroupBox();
            this._txtSchema = new System.Windows.Forms.TextBox();
            this._lblSchema = new System.Windows.Forms.Label();
            this._btnSelectString = new System.Windows.Forms.Button();
            this._lblSelectString = new System.Windows.Forms.Label();
            this._txtSelectString = new System.Windows.Forms.TextBox();
            this._cmbServer = new System.Windows.Forms.ComboBox();
            this._lblParameter = new System.Windows.Forms.Label();
            this._txtParameter = new System.Windows.Forms.TextBox();
            this._lblName = new System.Windows.Forms.Label();
            this._txtName = new System.Windows.Forms.TextBox();
            this._cmbDBMS = new System.Windows.Forms.ComboBox();
            this._lblTable = new System.Windows.Forms.Label();
            this._txtTable = new System.Windows.Forms.TextBox();
            this._txtDatabase = new System.Windows.Forms.TextBox();
            this._txtPassword = new System.Windows.Forms.TextBox();
            this._txtUser = new System.Windows.Forms.TextBox();
            this._lblDatabase = new System.Windows.Forms.Label();
            this._lblPassword = new System.Windows.Forms.Label();
            this._lblUser = new System.Windows.Forms.Label();
            this._lblServer = new System.Windows.Forms.Label();
            this._lblDBMS = new System.Windows.Forms.Label();
            this._DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.grpProject.SuspendLayout();
            this.SplitContainer1.Panel1.SuspendLayout();
            this.SplitContainer1.Panel2.SuspendLayout();
            this.SplitContainer1.SuspendLayout();
            this.grpConnections.SuspendLayout();
            this.grpProperties.SuspendLayout();
            base.SuspendLayout();
            this.FolderBrowserDialog1.ShowNewFolderButton = false;
            this.grpProject.Controls.Add(this.btnSelectProject);
            this.grpProject.Controls.Add(this.cmbProject);
            this.grpProject.Location = new System.Drawing.Point(1, 11);
            this.grpProject.Name = "grpProject";
            this.grpProject.Size = new System.Drawing.Size(623, 48);
            this.grpProject.TabIndex = 18;
            this.grpProject.TabStop = false;
            this.grpProject.Text = "*frmCopy_lblProject";
            this.btnSelectProject.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.btnSelectProject.Location = new System.Drawing.Point(572, 22);
            this.btnSelectProject.Name = "btnSelectProject";
            this.btnSelectProject.Size = new System.Drawing.Size(45, 20);
            this.btnSelectProject.TabIndex = 11;
            this.btnSelectProject.Text = "...";
            this.btnSelectProject.UseVisualStyleBackColor = true;
            this.cmbProject.DropDownHeight = 450;
            this.cmbProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbProject.FormattingEnabled = true;
            this.cmbProject.IntegralHeight = false;
            this.cmbProject.Location = new System.Drawing.Point(12, 19);
            this.cmbProject.Name = "cmbProject";
            this.cmbProject.Size = new System.Drawing.Size(554, 21);
            this.cmbProject.TabIndex = 10;
            this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(511, 450);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 20;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Enabled = false;
            this.btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(397, 450);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 19;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            this.SplitContainer1.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right);
            this.SplitContainer1.Location = new System.Drawing.Point(1, 65);
            this.SplitContainer1.Name = "SplitContainer1";

            this.SplitContainer1.Panel1.Controls.Add(this.grpConnections);

            this.SplitContainer1.Panel2.Controls.Add(this.grpProperties);

            this.SplitContainer1.Size = new System.Drawing.Size(621, 370);
            this.SplitContainer1.SplitterDistance = 207;
            this.SplitContainer1.TabIndex = 21;
            this.grpConnections.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right);
            this.grpConnections.Controls.Add(this.lstConnections);
            this.grpConnections.Location = new System.Drawing.Point(3, 8);
            this.grpConnections.Name = "grpConnections";
            this.grpConnections.Size = new System.Drawing.Size(191, 359);
            this.grpConnections.TabIndex = 22;
            this.grpConnections.TabStop = false;
            this.grpConnections.Text = "*frmDBConnections_grpConnections";
            this.lstConnections.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right);
            this.lstConnections.FormattingEnabled = true;
            this.lstConnections.Location = new System.Drawing.Point(6, 19);
            this.lstConnections.Name = "lstConnections";
            this.lstConnections.Size = new System.Drawing.Size(179, 329);
            this.lstConnections.TabIndex = 0;
            this.grpProperties.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right);
            this.grpProperties.Controls.Add(this.txtSchema);
            this.grpProperties.Controls.Add(this.lblSchema);
            this.grpProperties.Controls.Add(this.btnSelectString);
            this.grpProperties.Controls.Add(this.lblSelectString);
            this.grpProperties.Controls.Add(this.txtSelectString);
            this.grpProperties.Controls.Add(this.cmbServer);
            this.grpProperties.Controls.Add(this.lblParameter);
            this.grpProperties.Controls.Add(this.txtParameter);
            this.grpProperties.Controls.Add(this.lblName);
            this.grpProperties.Controls.Add(this.txtName);
            this.grpProperties.Controls.Add(this.cmbDBMS);
            this.grpProperties.Controls.Add(this.lblTable);
            this.grpProperties.Controls.Add(this.txtTable);
            this.grpProperties.Controls.Add(this.txtDatabase);
            this.grpProperties.Controls.Add(this.txtPassword);
            this.grpProperties.Controls.Add(this.txtUser);
            this.grpProperties.Controls.Add(this.lblDatabase);
            this.grpProperties.Controls.Add(this.lblPassword);
            this.grpProperties.Controls.Add(this.lblUser);
            this.grpProperties.Controls.Add(this.lblServer);
            this.grpProperties.Controls.Add(this.lblDBMS);
            this.grpProperties.Enabled = false;
            this.grpProperties.Location = new System.Drawing.Point(3, 8);
            this.grpProperties.Name = "grpProperties";
            this.grpProperties.Size = new System.Drawing.Size(395, 322);
            this.grpProperties.TabIndex = 17;
            this.grpProperties.TabStop = false;
            this.grpProperties.Text = "*frmDBConnections_grpProperties";
            this.txtSchema.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSchema.Location = new System.Drawing.Point(78, 175);
            this.txtSchema.Name = "txtSchema";
            this.txtSchema.Size = new System.Drawing.Size(311, 20);
            this.txtSchema.TabIndex = 19;
            this.lblSchema.Location = new System.Drawing.Point(4, 178);
            this.lblSchema.Name = "lblSchema";
            this.lblSchema.Size = new System.Drawing.Size(72, 13);
            this.lblSchema.TabIndex = 18;
            this.lblSchema.Text = "*frmDBConnections_lblSchema";
            this.lblSchema.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.btnSelectString.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectString.Location = new System.Drawing.Point(363, 253);
            this.btnSelectString.Name = "btnSelectString";
            this.btnSelectString.Size = new System.Drawing.Size(26, 20);
            this.btnSelectString.TabIndex = 12;
            this.btnSelectString.Text = "...";
            this.btnSelectString.UseVisualStyleBackColor = true;
            this.lblSelectString.Location = new System.Drawing.Point(4, 256);
            this.lblSelectString.Name = "lblSelectString";
            this.lblSelectString.Size = new System.Drawing.Size(72, 13);
            this.lblSelectString.TabIndex = 17;
            this.lblSelectString.Text = "*frmDBConnections_lblSelectString";
            this.lblSelectString.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.txtSelectString.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtSelectString.Location = new System.Drawing.Point(78, 253);
            this.txtSelectString.Name = "txtSelectString";
            this.txtSelectString.Size = new System.Drawing.Size(282, 20);
            this.txtSelectString.TabIndex = 11;
            this.cmbServer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbServer.FormattingEnabled = true;
            this.cmbServer.Location = new System.Drawing.Point(78, 70);
            this.cmbServer.Name = "cmbServer";
            this.cmbServer.Size = new System.Drawing.Size(311, 21);
            this.cmbServer.TabIndex = 5;
            this.lblParameter.Location = new System.Drawing.Point(4, 230);
            this.lblParameter.Name = "lblParameter";
            this.lblParameter.Size = new System.Drawing.Size(72, 13);
            this.lblParameter.TabIndex = 15;
            this.lblParameter.Text = "*frmDBConnections_lblParameter";
            this.lblParameter.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.txtParameter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtParameter.Location = new System.Drawing.Point(78, 227);
            this.txtParameter.Name = "txtParameter";
            this.txtParameter.Size = new System.Drawing.Size(311, 20);
            this.txtParameter.TabIndex = 10;
            this.lblName.Location = new System.Drawing.Point(4, 22);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(72, 13);
            this.lblName.TabIndex = 13;
            this.lblName.Text = "*frmDBConnections_lblName";
            this.lblName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.txtName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtName.Location = new System.Drawing.Point(78, 19);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(311, 20);
            this.txtName.TabIndex = 3;
            this.cmbDBMS.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbDBMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDBMS.FormattingEnabled = true;
            this.cmbDBMS.Location = new System.Drawing.Point(78, 45);
            this.cmbDBMS.Name = "cmbDBMS";
            this.cmbDBMS.Size = new System.Drawing.Size(311, 21);
            this.cmbDBMS.TabIndex = 4;
            this.lblTable.Location = new System.Drawing.Point(4, 204);
            this.lblTable.Name = "lblTable";
            this.lblTable.Size = new System.Drawing.Size(72, 13);
            this.lblTable.TabIndex = 11;
            this.lblTable.Text = "*frmDBConnections_lblTable";
            this.lblTable.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.txtTable.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtTable.Location = new System.Drawing.Point(78, 201);
            this.txtTable.Name = "txtTable";
            this.txtTable.Size = new System.Drawing.Size(311, 20);
            this.txtTable.TabIndex = 9;
            this.txtDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDatabase.Location = new System.Drawing.Point(78, 149);
            this.txtDatabase.Name = "txtDatabase";
            this.txtDatabase.Size = new System.Drawing.Size(311, 20);
            this.txtDatabase.TabIndex = 8;
            this.txtPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtPassword.Location = new System.Drawing.Point(78, 123);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(311, 20);
            this.txtPassword.TabIndex = 7;
            this.txtPassword.UseSystemPasswordChar = true;
            this.txtUser.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtUser.Location = new System.Drawing.Point(78, 97);
            this.txtUser.Name = "txtUser";
            this.txtUser.Size = new System.Drawing.Size(311, 20);
            this.txtUser.TabIndex = 6;
            this.lblDatabase.Location = new System.Drawing.Point(4, 152);
            this.lblDatabase.Name = "lblDatabase";
            this.lblDatabase.Size = new System.Drawing.Size(72, 13);
            this.lblDatabase.TabIndex = 4;
            this.lblDatabase.Text = "*frmDBConnections_lblDatabase";
            this.lblDatabase.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.lblPassword.Location = new System.Drawing.Point(4, 126);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(72, 13);
            this.lblPassword.TabIndex = 3;
            this.lblPassword.Text = "*frmDBConnections_lblPassword";
            this.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.lblUser.Location = new System.Drawing.Point(4, 100);
            this.lblUser.Name = "lblUser";
            this.lblUser.Size = new System.Drawing.Size(72, 13);
            this.lblUser.TabIndex = 2;
            this.lblUser.Text = "*frmDBConnections_lblUser";
            this.lblUser.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.lblServer.Location = new System.Drawing.Point(4, 74);
            this.lblServer.Name = "lblServer";
            this.lblServer.Size = new System.Drawing.Size(72, 13);
            this.lblServer.TabIndex = 1;
            this.lblServer.Text = "*frmDBConnections_lblServer";
            this.lblServer.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.lblDBMS.Location = new System.Drawing.Point(4, 48);
            this.lblDBMS.Name = "lblDBMS";
            this.lblDBMS.Size = new System.Drawing.Size(72, 13);
            this.lblDBMS.TabIndex = 0;
            this.lblDBMS.Text = "*frmDBConnections_lblDBMS";
            this.lblDBMS.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DataGridViewTextBoxColumn1.HeaderText = "*frmProjektDialog_clmName";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.DataGridViewTextBoxColumn2.HeaderText = "*frmProjektDialog_clmDate";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.ReadOnly = true;
            this.DataGridViewTextBoxColumn2.Width = 120;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(633, 491);

            this.Controls.Add(this.SplitContainer1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grpProject);
            base.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "frmDBConnections_Import";
            this.Text = "*frmDBConnections_Import";
            this.grpProject.ResumeLayout(false);
            this.SplitContainer1.Panel1.ResumeLayout(false);
            this.SplitContainer1.Panel2.ResumeLayout(false);
            this.SplitContainer1.ResumeLayout(false);
            this.grpConnections.ResumeLayout(false);
            this.grpProperties.ResumeLayout(false);
            this.grpProperties.PerformLayout();
            base.ResumeLayout(false);
        }

        internal virtual System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog1
        {
            get { return this._FolderBrowserDialog1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._FolderBrowserDialog1 = value; }
        }

        internal virtual System.Windows.Forms.ToolTip btnToolTip
        {
            get { return this._btnToolTip; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._btnToolTip = value; }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get { return this._DataGridViewTextBoxColumn1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._DataGridViewTextBoxColumn1 = value; }
        }

        internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get { return this._DataGridViewTextBoxColumn2; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._DataGridViewTextBoxColumn2 = value; }
        }

        internal virtual System.Windows.Forms.GroupBox grpProject
        {
            get { return this._grpProject; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._grpProject = value; }
        }

        internal virtual System.Windows.Forms.Button btnSelectProject
        {
            get { return this._btnSelectProject; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.bntSelectProject_Click);
                if (this._btnSelectProject != null)
                {
                    this._btnSelectProject.Click -= handler;
                }
                this._btnSelectProject = value;
                if (this._btnSelectProject != null)
                {
                    this._btnSelectProject.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.ComboBox cmbProject
        {
            get { return this._cmbProject; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.cmbProject_SelectedIndexChanged);
                if (this._cmbProject != null)
                {
                    this._cmbProject.SelectedIndexChanged -= handler;
                }
                this._cmbProject = value;
                if (this._cmbProject != null)
                {
                    this._cmbProject.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.Button btnCancel
        {
            get { return this._btnCancel; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._btnCancel = value; }
        }

        internal virtual System.Windows.Forms.Button btnOK
        {
            get { return this._btnOK; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.btnOK_Click);
                if (this._btnOK != null)
                {
                    this._btnOK.Click -= handler;
                }
                this._btnOK = value;
                if (this._btnOK != null)
                {
                    this._btnOK.Click += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.SplitContainer SplitContainer1
        {
            get { return this._SplitContainer1; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._SplitContainer1 = value; }
        }

        internal virtual System.Windows.Forms.GroupBox grpConnections
        {
            get { return this._grpConnections; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._grpConnections = value; }
        }

        internal virtual System.Windows.Forms.ListBox lstConnections
        {
            get { return this._lstConnections; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler handler = new System.EventHandler(this.lstConnections_SelectedIndexChanged);
                if (this._lstConnections != null)
                {
                    this._lstConnections.SelectedIndexChanged -= handler;
                }
                this._lstConnections = value;
                if (this._lstConnections != null)
                {
                    this._lstConnections.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual System.Windows.Forms.GroupBox grpProperties
        {
            get { return this._grpProperties; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._grpProperties = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtSchema
        {
            get { return this._txtSchema; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtSchema = value; }
        }

        internal virtual System.Windows.Forms.Label lblSchema
        {
            get { return this._lblSchema; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblSchema = value; }
        }

        internal virtual System.Windows.Forms.Button btnSelectString
        {
            get { return this._btnSelectString; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._btnSelectString = value; }
        }

        internal virtual System.Windows.Forms.Label lblSelectString
        {
            get { return this._lblSelectString; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblSelectString = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtSelectString
        {
            get { return this._txtSelectString; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtSelectString = value; }
        }

        internal virtual System.Windows.Forms.ComboBox cmbServer
        {
            get { return this._cmbServer; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._cmbServer = value; }
        }

        internal virtual System.Windows.Forms.Label lblParameter
        {
            get { return this._lblParameter; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblParameter = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtParameter
        {
            get { return this._txtParameter; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtParameter = value; }
        }

        internal virtual System.Windows.Forms.Label lblName
        {
            get { return this._lblName; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblName = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtName
        {
            get { return this._txtName; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtName = value; }
        }

        internal virtual System.Windows.Forms.ComboBox cmbDBMS
        {
            get { return this._cmbDBMS; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._cmbDBMS = value; }
        }

        internal virtual System.Windows.Forms.Label lblTable
        {
            get { return this._lblTable; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblTable = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtTable
        {
            get { return this._txtTable; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtTable = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtDatabase
        {
            get { return this._txtDatabase; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtDatabase = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtPassword
        {
            get { return this._txtPassword; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtPassword = value; }
        }

        internal virtual System.Windows.Forms.TextBox txtUser
        {
            get { return this._txtUser; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._txtUser = value; }
        }

        internal virtual System.Windows.Forms.Label lblDatabase
        {
            get { return this._lblDatabase; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblDatabase = value; }
        }

        internal virtual System.Windows.Forms.Label lblPassword
        {
            get { return this._lblPassword; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblPassword = value; }
        }

        internal virtual System.Windows.Forms.Label lblUser
        {
            get { return this._lblUser; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblUser = value; }
        }

        internal virtual System.Windows.Forms.Label lblServer
        {
            get { return this._lblServer; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblServer = value; }
        }

        internal virtual System.Windows.Forms.Label lblDBMS
        {
            get { return this._lblDBMS; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { this._lblDBMS = value; }
        }

        #endregion
    }
}
#pragma warning restore 1591
