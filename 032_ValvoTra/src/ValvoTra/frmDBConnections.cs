/*
 * Lets the user maintain the project's list of database connections in a dialog. The list box on
 * the left holds DBConnection objects built from GlobalFile.glbProject.dbConnections when the form
 * loads, and the property controls on the right edit whichever item is selected. Selecting an item
 * copies its fields into the controls, and edits flow back through ConnectionProperty_Changed on
 * every change, while the name is committed only when its box loses focus and passes a uniqueness
 * check. Add, delete, duplicate and import work on the list box items alone, and nothing reaches
 * the project until OK calls saveConnections and flags the project as changed. A test button opens
 * a real connection with the Firebird, SQL Server or MySQL client and reports success or the
 * provider's error.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Designer-backed form. Each control below is exposed through a property whose setter attaches
    /// this form's event handlers, so every control that InitializeComponent assigns comes up
    /// already wired.
    /// </summary>
    [DesignerGenerated()]
    public class frmDBConnections : Form
    {
        /// <summary>
        /// Hooks the form-level events before any control exists. p_Index starts at -1, which means
        /// no connection is preselected unless SetConnectionIndex is called before the form loads.
        /// InitializeComponent then assigns each control through its property setter, and that
        /// setter wires the control's handlers.
        /// </summary>
        public frmDBConnections()
        {
            Resize += frmDBConnections_Resize;
            FormClosing += this.frmDBConnections_FormClosing;
            HelpRequested += this.frmDBConnections_HelpRequested;
            Load += this.frmDBConnections_Load;

            p_Index = -1;
            InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // The designer's component container is released only when disposing from managed
                // code; base.Dispose in the finally block still runs if that call throws.
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        //Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDBConnections));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.grpConnections = new System.Windows.Forms.GroupBox();
            this.btnImportConnection = new System.Windows.Forms.Button();
            this.btnDuplicateConnection = new System.Windows.Forms.Button();
            this.btnDeleteConnection = new System.Windows.Forms.Button();
            this.btnAddConnection = new System.Windows.Forms.Button();
            this.lstConnections = new System.Windows.Forms.ListBox();
            this.grpProperties = new System.Windows.Forms.GroupBox();
            this.txtSchema = new System.Windows.Forms.TextBox();
            this.lblSchema = new System.Windows.Forms.Label();
            this.btnSelectString = new System.Windows.Forms.Button();
            this.lblSelectString = new System.Windows.Forms.Label();
            this.txtSelectString = new System.Windows.Forms.TextBox();
            this.cmbServer = new System.Windows.Forms.ComboBox();
            this.lblParameter = new System.Windows.Forms.Label();
            this.txtParameter = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.btnTestConnection = new System.Windows.Forms.Button();
            this.cmbDBMS = new System.Windows.Forms.ComboBox();
            this.lblTable = new System.Windows.Forms.Label();
            this.txtTable = new System.Windows.Forms.TextBox();
            this.txtDatabase = new System.Windows.Forms.TextBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.txtUser = new System.Windows.Forms.TextBox();
            this.lblDatabase = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.lblUser = new System.Windows.Forms.Label();
            this.lblServer = new System.Windows.Forms.Label();
            this.lblDBMS = new System.Windows.Forms.Label();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            this.grpConnections.SuspendLayout();
            this.grpProperties.SuspendLayout();
            this.SuspendLayout();
            //
            //btnCancel
            //
            this.btnCancel.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Image = ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(462, 438);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 15;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //btnOK
            //
            this.btnOK.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Image = ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(348, 438);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 14;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //splitContainer
            //
            this.splitContainer.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.splitContainer.Location = new System.Drawing.Point(0, 0);
            this.splitContainer.Name = "splitContainer";
            //
            //splitContainer.Panel1
            //
            this.splitContainer.Panel1.Controls.Add(this.grpConnections);
            //
            //splitContainer.Panel2
            //
            this.splitContainer.Panel2.Controls.Add(this.grpProperties);
            this.splitContainer.Size = new System.Drawing.Size(582, 432);
            this.splitContainer.SplitterDistance = 204;
            this.splitContainer.TabIndex = 30;
            this.splitContainer.TabStop = false;
            //
            //grpConnections
            //
            this.grpConnections.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.grpConnections.Controls.Add(this.btnImportConnection);
            this.grpConnections.Controls.Add(this.btnDuplicateConnection);
            this.grpConnections.Controls.Add(this.btnDeleteConnection);
            this.grpConnections.Controls.Add(this.btnAddConnection);
            this.grpConnections.Controls.Add(this.lstConnections);
            this.grpConnections.Location = new System.Drawing.Point(12, 12);
            this.grpConnections.Name = "grpConnections";
            this.grpConnections.Size = new System.Drawing.Size(189, 417);
            this.grpConnections.TabIndex = 0;
            this.grpConnections.TabStop = false;
            this.grpConnections.Text = "*frmDBConnections_grpConnections";
            //
            //btnImportConnection
            //
            this.btnImportConnection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.btnImportConnection.Location = new System.Drawing.Point(6, 311);
            this.btnImportConnection.Name = "btnImportConnection";
            this.btnImportConnection.Size = new System.Drawing.Size(177, 21);
            this.btnImportConnection.TabIndex = 4;
            this.btnImportConnection.Text = "*frmDBConnections_btnImportConnection";
            this.btnImportConnection.UseVisualStyleBackColor = true;
            //
            //btnDuplicateConnection
            //
            this.btnDuplicateConnection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.btnDuplicateConnection.Location = new System.Drawing.Point(6, 363);
            this.btnDuplicateConnection.Name = "btnDuplicateConnection";
            this.btnDuplicateConnection.Size = new System.Drawing.Size(177, 21);
            this.btnDuplicateConnection.TabIndex = 3;
            this.btnDuplicateConnection.Text = "*frmDBConnections_btnDuplicateConnection";
            this.btnDuplicateConnection.UseVisualStyleBackColor = true;
            //
            //btnDeleteConnection
            //
            this.btnDeleteConnection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.btnDeleteConnection.Enabled = false;
            this.btnDeleteConnection.Location = new System.Drawing.Point(6, 387);
            this.btnDeleteConnection.Name = "btnDeleteConnection";
            this.btnDeleteConnection.Size = new System.Drawing.Size(177, 21);
            this.btnDeleteConnection.TabIndex = 2;
            this.btnDeleteConnection.Text = "*frmDBConnections_btnDeleteConnection";
            this.btnDeleteConnection.UseVisualStyleBackColor = true;
            //
            //btnAddConnection
            //
            this.btnAddConnection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.btnAddConnection.Location = new System.Drawing.Point(6, 338);
            this.btnAddConnection.Name = "btnAddConnection";
            this.btnAddConnection.Size = new System.Drawing.Size(177, 21);
            this.btnAddConnection.TabIndex = 1;
            this.btnAddConnection.Text = "*frmDBConnections_btnAddConnection";
            this.btnAddConnection.UseVisualStyleBackColor = true;
            //
            //lstConnections
            //
            this.lstConnections.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.lstConnections.FormattingEnabled = true;
            this.lstConnections.Location = new System.Drawing.Point(6, 19);
            this.lstConnections.Name = "lstConnections";
            this.lstConnections.Size = new System.Drawing.Size(177, 277);
            this.lstConnections.TabIndex = 0;
            //
            //grpProperties
            //
            this.grpProperties.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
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
            this.grpProperties.Controls.Add(this.btnTestConnection);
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
            this.grpProperties.Location = new System.Drawing.Point(3, 12);
            this.grpProperties.Name = "grpProperties";
            this.grpProperties.Size = new System.Drawing.Size(359, 417);
            this.grpProperties.TabIndex = 0;
            this.grpProperties.TabStop = false;
            this.grpProperties.Text = "*frmDBConnections_grpProperties";
            //
            //txtSchema
            //
            this.txtSchema.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtSchema.Location = new System.Drawing.Point(78, 175);
            this.txtSchema.Name = "txtSchema";
            this.txtSchema.Size = new System.Drawing.Size(275, 20);
            this.txtSchema.TabIndex = 19;
            //
            //lblSchema
            //
            this.lblSchema.Location = new System.Drawing.Point(4, 178);
            this.lblSchema.Name = "lblSchema";
            this.lblSchema.Size = new System.Drawing.Size(72, 13);
            this.lblSchema.TabIndex = 18;
            this.lblSchema.Text = "*frmDBConnections_lblSchema";
            this.lblSchema.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //btnSelectString
            //
            this.btnSelectString.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            this.btnSelectString.Location = new System.Drawing.Point(327, 253);
            this.btnSelectString.Name = "btnSelectString";
            this.btnSelectString.Size = new System.Drawing.Size(26, 20);
            this.btnSelectString.TabIndex = 12;
            this.btnSelectString.Text = "...";
            this.btnSelectString.UseVisualStyleBackColor = true;
            //
            //lblSelectString
            //
            this.lblSelectString.Location = new System.Drawing.Point(4, 256);
            this.lblSelectString.Name = "lblSelectString";
            this.lblSelectString.Size = new System.Drawing.Size(72, 13);
            this.lblSelectString.TabIndex = 17;
            this.lblSelectString.Text = "*frmDBConnections_lblSelectString";
            this.lblSelectString.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //txtSelectString
            //
            this.txtSelectString.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtSelectString.Location = new System.Drawing.Point(78, 253);
            this.txtSelectString.Name = "txtSelectString";
            this.txtSelectString.Size = new System.Drawing.Size(246, 20);
            this.txtSelectString.TabIndex = 11;
            //
            //cmbServer
            //
            this.cmbServer.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.cmbServer.FormattingEnabled = true;
            this.cmbServer.Location = new System.Drawing.Point(78, 70);
            this.cmbServer.Name = "cmbServer";
            this.cmbServer.Size = new System.Drawing.Size(275, 21);
            this.cmbServer.TabIndex = 5;
            //
            //lblParameter
            //
            this.lblParameter.Location = new System.Drawing.Point(4, 230);
            this.lblParameter.Name = "lblParameter";
            this.lblParameter.Size = new System.Drawing.Size(72, 13);
            this.lblParameter.TabIndex = 15;
            this.lblParameter.Text = "*frmDBConnections_lblParameter";
            this.lblParameter.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //txtParameter
            //
            this.txtParameter.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtParameter.Location = new System.Drawing.Point(78, 227);
            this.txtParameter.Name = "txtParameter";
            this.txtParameter.Size = new System.Drawing.Size(275, 20);
            this.txtParameter.TabIndex = 10;
            //
            //lblName
            //
            this.lblName.Location = new System.Drawing.Point(4, 22);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(72, 13);
            this.lblName.TabIndex = 13;
            this.lblName.Text = "*frmDBConnections_lblName";
            this.lblName.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //txtName
            //
            this.txtName.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtName.Location = new System.Drawing.Point(78, 19);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(275, 20);
            this.txtName.TabIndex = 3;
            //
            //btnTestConnection
            //
            this.btnTestConnection.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.btnTestConnection.Location = new System.Drawing.Point(251, 390);
            this.btnTestConnection.Name = "btnTestConnection";
            this.btnTestConnection.Size = new System.Drawing.Size(102, 21);
            this.btnTestConnection.TabIndex = 13;
            this.btnTestConnection.Text = "*frmDBConnections_btnTestConnection";
            this.btnTestConnection.UseVisualStyleBackColor = true;
            //
            //cmbDBMS
            //
            this.cmbDBMS.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.cmbDBMS.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbDBMS.FormattingEnabled = true;
            this.cmbDBMS.Location = new System.Drawing.Point(78, 45);
            this.cmbDBMS.Name = "cmbDBMS";
            this.cmbDBMS.Size = new System.Drawing.Size(275, 21);
            this.cmbDBMS.TabIndex = 4;
            //
            //lblTable
            //
            this.lblTable.Location = new System.Drawing.Point(4, 204);
            this.lblTable.Name = "lblTable";
            this.lblTable.Size = new System.Drawing.Size(72, 13);
            this.lblTable.TabIndex = 11;
            this.lblTable.Text = "*frmDBConnections_lblTable";
            this.lblTable.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //txtTable
            //
            this.txtTable.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtTable.Location = new System.Drawing.Point(78, 201);
            this.txtTable.Name = "txtTable";
            this.txtTable.Size = new System.Drawing.Size(275, 20);
            this.txtTable.TabIndex = 9;
            //
            //txtDatabase
            //
            this.txtDatabase.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtDatabase.Location = new System.Drawing.Point(78, 149);
            this.txtDatabase.Name = "txtDatabase";
            this.txtDatabase.Size = new System.Drawing.Size(275, 20);
            this.txtDatabase.TabIndex = 8;
            //
            //txtPassword
            //
            this.txtPassword.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtPassword.Location = new System.Drawing.Point(78, 123);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(275, 20);
            this.txtPassword.TabIndex = 7;
            this.txtPassword.UseSystemPasswordChar = true;
            //
            //txtUser
            //
            this.txtUser.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            this.txtUser.Location = new System.Drawing.Point(78, 97);
            this.txtUser.Name = "txtUser";
            this.txtUser.Size = new System.Drawing.Size(275, 20);
            this.txtUser.TabIndex = 6;
            //
            //lblDatabase
            //
            this.lblDatabase.Location = new System.Drawing.Point(4, 152);
            this.lblDatabase.Name = "lblDatabase";
            this.lblDatabase.Size = new System.Drawing.Size(72, 13);
            this.lblDatabase.TabIndex = 4;
            this.lblDatabase.Text = "*frmDBConnections_lblDatabase";
            this.lblDatabase.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //lblPassword
            //
            this.lblPassword.Location = new System.Drawing.Point(4, 126);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(72, 13);
            this.lblPassword.TabIndex = 3;
            this.lblPassword.Text = "*frmDBConnections_lblPassword";
            this.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //lblUser
            //
            this.lblUser.Location = new System.Drawing.Point(4, 100);
            this.lblUser.Name = "lblUser";
            this.lblUser.Size = new System.Drawing.Size(72, 13);
            this.lblUser.TabIndex = 2;
            this.lblUser.Text = "*frmDBConnections_lblUser";
            this.lblUser.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //lblServer
            //
            this.lblServer.Location = new System.Drawing.Point(4, 74);
            this.lblServer.Name = "lblServer";
            this.lblServer.Size = new System.Drawing.Size(72, 13);
            this.lblServer.TabIndex = 1;
            this.lblServer.Text = "*frmDBConnections_lblServer";
            this.lblServer.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //lblDBMS
            //
            this.lblDBMS.Location = new System.Drawing.Point(4, 48);
            this.lblDBMS.Name = "lblDBMS";
            this.lblDBMS.Size = new System.Drawing.Size(72, 13);
            this.lblDBMS.TabIndex = 0;
            this.lblDBMS.Text = "*frmDBConnections_lblDBMS";
            this.lblDBMS.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //frmDBConnections
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(582, 474);
            this.Controls.Add(this.splitContainer);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(450, 401);
            this.Name = "frmDBConnections";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "*frmDBConnections";
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            this.splitContainer.ResumeLayout(false);
            this.grpConnections.ResumeLayout(false);
            this.grpProperties.ResumeLayout(false);
            this.grpProperties.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button _btnCancel;
        /// <summary>
        /// Setter pattern shared by every wired control below. It detaches the handler from the
        /// previous control, stores the new one and attaches the handler to it, so a reassignment
        /// never leaves the handler on two controls or twice on one. The Synchronized attribute
        /// makes the setter lock on the form instance while it runs.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnCancel_Click;
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= handler;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += handler;
                }
            }
        }

        private System.Windows.Forms.Button _btnOK;
        /// <summary>
        /// Click runs btnOK_Click, which saves before closing. The designer also gives the button
        /// DialogResult.OK.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnOK_Click;
                if (_btnOK != null)
                {
                    _btnOK.Click -= handler;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += handler;
                }
            }
        }

        private System.Windows.Forms.SplitContainer _splitContainer;
        internal virtual System.Windows.Forms.SplitContainer splitContainer
        {
            get
            {
                return _splitContainer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _splitContainer = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpConnections;
        internal virtual System.Windows.Forms.GroupBox grpConnections
        {
            get
            {
                return _grpConnections;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpConnections = value;
            }
        }

        private System.Windows.Forms.GroupBox _grpProperties;
        internal virtual System.Windows.Forms.GroupBox grpProperties
        {
            get
            {
                return _grpProperties;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpProperties = value;
            }
        }

        private System.Windows.Forms.ComboBox _cmbDBMS;
        /// <summary>
        /// Uses SelectedIndexChanged rather than TextChanged because the combo is DropDownList
        /// style. The shared ConnectionProperty_Changed handler tells it apart from the text boxes
        /// by sender, stores the chosen DBMS and resets the server entries.
        /// </summary>
        internal virtual System.Windows.Forms.ComboBox cmbDBMS
        {
            get
            {
                return _cmbDBMS;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_cmbDBMS != null)
                {
                    _cmbDBMS.SelectedIndexChanged -= handler;
                }

                _cmbDBMS = value;
                if (_cmbDBMS != null)
                {
                    _cmbDBMS.SelectedIndexChanged += handler;
                }
            }
        }

        private System.Windows.Forms.Label _lblTable;
        internal virtual System.Windows.Forms.Label lblTable
        {
            get
            {
                return _lblTable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblTable = value;
            }
        }

        private System.Windows.Forms.TextBox _txtTable;
        /// <summary>
        /// The table, database, password, user, parameter, select string and schema boxes all feed
        /// ConnectionProperty_Changed on TextChanged. Every keystroke, and every programmatic fill
        /// when a list item is selected, therefore writes straight into the selected DBConnection.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtTable
        {
            get
            {
                return _txtTable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtTable != null)
                {
                    _txtTable.TextChanged -= handler;
                }

                _txtTable = value;
                if (_txtTable != null)
                {
                    _txtTable.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtDatabase;
        internal virtual System.Windows.Forms.TextBox txtDatabase
        {
            get
            {
                return _txtDatabase;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtDatabase != null)
                {
                    _txtDatabase.TextChanged -= handler;
                }

                _txtDatabase = value;
                if (_txtDatabase != null)
                {
                    _txtDatabase.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtPassword;
        internal virtual System.Windows.Forms.TextBox txtPassword
        {
            get
            {
                return _txtPassword;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtPassword != null)
                {
                    _txtPassword.TextChanged -= handler;
                }

                _txtPassword = value;
                if (_txtPassword != null)
                {
                    _txtPassword.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtUser;
        internal virtual System.Windows.Forms.TextBox txtUser
        {
            get
            {
                return _txtUser;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtUser != null)
                {
                    _txtUser.TextChanged -= handler;
                }

                _txtUser = value;
                if (_txtUser != null)
                {
                    _txtUser.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.Label _lblDatabase;
        internal virtual System.Windows.Forms.Label lblDatabase
        {
            get
            {
                return _lblDatabase;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblDatabase = value;
            }
        }

        private System.Windows.Forms.Label _lblPassword;
        internal virtual System.Windows.Forms.Label lblPassword
        {
            get
            {
                return _lblPassword;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblPassword = value;
            }
        }

        private System.Windows.Forms.Label _lblUser;
        internal virtual System.Windows.Forms.Label lblUser
        {
            get
            {
                return _lblUser;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblUser = value;
            }
        }

        private System.Windows.Forms.Label _lblServer;
        internal virtual System.Windows.Forms.Label lblServer
        {
            get
            {
                return _lblServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblServer = value;
            }
        }

        private System.Windows.Forms.Label _lblDBMS;
        internal virtual System.Windows.Forms.Label lblDBMS
        {
            get
            {
                return _lblDBMS;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblDBMS = value;
            }
        }

        private System.Windows.Forms.Button _btnTestConnection;
        internal virtual System.Windows.Forms.Button btnTestConnection
        {
            get
            {
                return _btnTestConnection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnTestConnection_Click;
                if (_btnTestConnection != null)
                {
                    _btnTestConnection.Click -= handler;
                }

                _btnTestConnection = value;
                if (_btnTestConnection != null)
                {
                    _btnTestConnection.Click += handler;
                }
            }
        }

        private System.Windows.Forms.Label _lblName;
        internal virtual System.Windows.Forms.Label lblName
        {
            get
            {
                return _lblName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblName = value;
            }
        }

        private System.Windows.Forms.TextBox _txtName;
        /// <summary>
        /// The name box is not wired to ConnectionProperty_Changed. Enter keeps the current text in
        /// _backupName, and Leave validates and commits the rename, so a half-typed name never
        /// reaches the list item or the uniqueness check.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtName
        {
            get
            {
                return _txtName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                EventHandler handler1;
                handler = txtName_Leave;
                handler1 = txtName_Enter;
                if (_txtName != null)
                {
                    _txtName.Leave -= handler;
                    _txtName.Enter -= handler1;
                }

                _txtName = value;
                if (_txtName != null)
                {
                    _txtName.Leave += handler;
                    _txtName.Enter += handler1;
                }
            }
        }

        private System.Windows.Forms.ListBox _lstConnections;
        /// <summary>
        /// Only KeyUp is attached here. SelectedIndexChanged is attached in frmDBConnections_Load
        /// after loadConnections has filled the list, and txtName_Leave detaches it briefly while
        /// it swaps an item.
        /// </summary>
        internal virtual System.Windows.Forms.ListBox lstConnections
        {
            get
            {
                return _lstConnections;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyEventHandler handler;
                handler = lstConnections_KeyUp;
                if (_lstConnections != null)
                {
                    _lstConnections.KeyUp -= handler;
                }

                _lstConnections = value;
                if (_lstConnections != null)
                {
                    _lstConnections.KeyUp += handler;
                }
            }
        }

        private System.Windows.Forms.Button _btnDeleteConnection;
        internal virtual System.Windows.Forms.Button btnDeleteConnection
        {
            get
            {
                return _btnDeleteConnection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnDeleteConnection_Click;
                if (_btnDeleteConnection != null)
                {
                    _btnDeleteConnection.Click -= handler;
                }

                _btnDeleteConnection = value;
                if (_btnDeleteConnection != null)
                {
                    _btnDeleteConnection.Click += handler;
                }
            }
        }

        private System.Windows.Forms.Button _btnAddConnection;
        internal virtual System.Windows.Forms.Button btnAddConnection
        {
            get
            {
                return _btnAddConnection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnAddConnection_Click;
                if (_btnAddConnection != null)
                {
                    _btnAddConnection.Click -= handler;
                }

                _btnAddConnection = value;
                if (_btnAddConnection != null)
                {
                    _btnAddConnection.Click += handler;
                }
            }
        }

        private System.Windows.Forms.Label _lblParameter;
        internal virtual System.Windows.Forms.Label lblParameter
        {
            get
            {
                return _lblParameter;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblParameter = value;
            }
        }

        private System.Windows.Forms.TextBox _txtParameter;
        internal virtual System.Windows.Forms.TextBox txtParameter
        {
            get
            {
                return _txtParameter;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtParameter != null)
                {
                    _txtParameter.TextChanged -= handler;
                }

                _txtParameter = value;
                if (_txtParameter != null)
                {
                    _txtParameter.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.ComboBox _cmbServer;
        /// <summary>
        /// TextChanged covers both typing and picking an entry and stores the text as the server.
        /// DropDown gives getSQLServerList a chance to fill the entries while _serverListInit is
        /// false.
        /// </summary>
        internal virtual System.Windows.Forms.ComboBox cmbServer
        {
            get
            {
                return _cmbServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                EventHandler handler1;
                handler = this.ConnectionProperty_Changed;
                handler1 = cmbServer_DropDown;
                if (_cmbServer != null)
                {
                    _cmbServer.TextChanged -= handler;
                    _cmbServer.DropDown -= handler1;
                }

                _cmbServer = value;
                if (_cmbServer != null)
                {
                    _cmbServer.TextChanged += handler;
                    _cmbServer.DropDown += handler1;
                }
            }
        }

        private System.Windows.Forms.Label _lblSelectString;
        internal virtual System.Windows.Forms.Label lblSelectString
        {
            get
            {
                return _lblSelectString;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblSelectString = value;
            }
        }

        private System.Windows.Forms.TextBox _txtSelectString;
        /// <summary>
        /// Also filled by btnSelectString_Click from the SQL configuration dialog; that assignment
        /// reaches the connection through this TextChanged wiring.
        /// </summary>
        internal virtual System.Windows.Forms.TextBox txtSelectString
        {
            get
            {
                return _txtSelectString;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtSelectString != null)
                {
                    _txtSelectString.TextChanged -= handler;
                }

                _txtSelectString = value;
                if (_txtSelectString != null)
                {
                    _txtSelectString.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.Button _btnSelectString;
        internal virtual System.Windows.Forms.Button btnSelectString
        {
            get
            {
                return _btnSelectString;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = btnSelectString_Click;
                if (_btnSelectString != null)
                {
                    _btnSelectString.Click -= handler;
                }

                _btnSelectString = value;
                if (_btnSelectString != null)
                {
                    _btnSelectString.Click += handler;
                }
            }
        }

        private System.Windows.Forms.TextBox _txtSchema;
        internal virtual System.Windows.Forms.TextBox txtSchema
        {
            get
            {
                return _txtSchema;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.ConnectionProperty_Changed;
                if (_txtSchema != null)
                {
                    _txtSchema.TextChanged -= handler;
                }

                _txtSchema = value;
                if (_txtSchema != null)
                {
                    _txtSchema.TextChanged += handler;
                }
            }
        }

        private System.Windows.Forms.Label _lblSchema;
        internal virtual System.Windows.Forms.Label lblSchema
        {
            get
            {
                return _lblSchema;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblSchema = value;
            }
        }

        private System.Windows.Forms.Button _btnDuplicateConnection;
        /// <summary>
        /// Click runs Button1_Click, which appends a renamed copy of the selected connection.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnDuplicateConnection
        {
            get
            {
                return _btnDuplicateConnection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.Button1_Click;
                if (_btnDuplicateConnection != null)
                {
                    _btnDuplicateConnection.Click -= handler;
                }

                _btnDuplicateConnection = value;
                if (_btnDuplicateConnection != null)
                {
                    _btnDuplicateConnection.Click += handler;
                }
            }
        }

        private System.Windows.Forms.Button _btnImportConnection;
        /// <summary>
        /// Click runs Button2_Click, which shows the import dialog and appends the connection it
        /// returns under a free name.
        /// </summary>
        internal virtual System.Windows.Forms.Button btnImportConnection
        {
            get
            {
                return _btnImportConnection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler;
                handler = this.Button2_Click;
                if (_btnImportConnection != null)
                {
                    _btnImportConnection.Click -= handler;
                }

                _btnImportConnection = value;
                if (_btnImportConnection != null)
                {
                    _btnImportConnection.Click += handler;
                }
            }
        }
        /// <summary>
        /// Cached form handed out by getInstance; it is replaced once it has been disposed.
        /// </summary>
        private static frmDBConnections CurrentInstance;

        /// <summary>
        /// Returns the cached form while it is alive. A call made after that form was disposed
        /// creates and caches a fresh instance, which loads the connections from the project again
        /// in its own Load handler.
        /// </summary>
        public static frmDBConnections getInstance()
        {
            if (CurrentInstance != null && !CurrentInstance.IsDisposed)
            {
                return CurrentInstance;
            }
            else
            {
                CurrentInstance = new frmDBConnections();
                return CurrentInstance;
            }
        }

        /// <summary>
        /// Index to select right after loading, or -1 for none; frmDBConnections_Load uses it once.
        /// </summary>
        int p_Index;
        /// <summary>
        /// Takes effect only if called before the form's Load event, and Load applies it only when
        /// the list is non-empty. The ListBox throws ArgumentOutOfRangeException for an index at or
        /// beyond the item count, for example 5 when there are three connections.
        /// </summary>
        public void SetConnectionIndex(int NR)
        {
            p_Index = NR;
        }
        /// <summary>
        /// Persists the window state on every close path, including OK and Cancel, since both call
        /// Close. It is paired with LoadFormState in Load, which passes the same second argument so
        /// the restore matches the save.
        /// </summary>
        private void frmDBConnections_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// HelpRequested fires when the user asks for help, for example with F1, and the request is
        /// passed on to GlobalFile.CallHelp together with this form.
        /// </summary>
        private void frmDBConnections_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 6800);

        }

        /// <summary>
        /// Runs setup in a fixed order: translate the captions, restore the window state, fill the
        /// DBMS combo, load the connections, then attach selection handling and select the first
        /// item. The DBMS combo must be filled before the first selection, because selecting a
        /// connection sets cmbDBMS.SelectedIndex by position.
        /// </summary>
        private void frmDBConnections_Load(object sender, EventArgs e)
        {
            //Translation
            this.Text = GlobalFile.Language.GetString(this.Text);
            // Captions are translated four levels deep, which matches the nesting here: form, then
            // the split container and buttons, then its two panels, then the two group boxes, then
            // their buttons, labels and inputs. Text boxes and combos also pass through GetString.
            // A control nested deeper than this would keep its untranslated key.
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
                foreach (Control c1 in c.Controls)
                {
                    c1.Text = GlobalFile.Language.GetString(c1.Text);
                    foreach (Control c2 in c1.Controls)
                    {
                        c2.Text = GlobalFile.Language.GetString(c2.Text);
                        foreach (Control c3 in c2.Controls)
                            c3.Text = GlobalFile.Language.GetString(c3.Text);
                    }
                }
            }


            GlobalFile.LoadFormState(this, "");

            initDBMSList();

            loadConnections();
            // Attached only now, so the controls are first filled by the explicit selection below.
            lstConnections.SelectedIndexChanged += this.lstConnections_SelectedIndexChanged;
            if (lstConnections.Items.Count > 0)
            {
                // Selecting index 0 fires lstConnections_SelectedIndexChanged, which fills every
                // property control. Those fills raise ConnectionProperty_Changed, which writes the
                // same values back into the selected connection.
                lstConnections.SelectedIndex = 0;
                this.btnDeleteConnection.Enabled = true;
                // The properties group and the delete button start disabled in the designer. They
                // are enabled here only when at least one connection exists.
                this.grpProperties.Enabled = true;

                // direkte Indexanwahl nach Form-Load
                if (p_Index != -1)
                {
                    // A preselected index replaces the default of 0. It is then reset to -1 so it
                    // is applied only once.
                    lstConnections.SelectedIndex = p_Index;
                    p_Index = -1;
                }
            }

        }

        /// <summary>
        /// Name shown when txtName gained focus. It is restored when a rename is rejected and
        /// cleared after each Leave.
        /// </summary>
        private string _backupName;
        /// <summary>
        /// Tells cmbServer_DropDown whether the server entries still need filling.
        /// ConnectionProperty_Changed clears it whenever a DBMS is chosen.
        /// </summary>
        private bool _serverListInit;

        /// <summary>
        /// Same path as the Insert and numpad plus keys in the list box.
        /// </summary>
        private void btnAddConnection_Click(object sender, EventArgs e)
        {
            AddConnection();
        }

        /// <summary>
        /// Same path as the Delete and numpad minus keys in the list box.
        /// </summary>
        private void btnDeleteConnection_Click(object sender, EventArgs e)
        {
            DeleteConnection();
        }

        /// <summary>
        /// Edits the SELECT statement of the selected connection in frmSQLConfiguration, starting
        /// from its current SelectString. On OK the returned text is trimmed into txtSelectString,
        /// and its TextChanged handler stores it on the connection. A null result empties the box
        /// instead.
        /// </summary>
        private void btnSelectString_Click(object sender, EventArgs e)
        {
            frmSQLConfiguration frmSQL = null;
            DBConnection DBConn = null;
            DialogResult result;
            string SelectString;
            try
            {
                // Guard used throughout this form: the list is non-empty, an item is selected and
                // that item is a DBConnection. With no selection nothing happens.
                if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0 && lstConnections.Items[lstConnections.SelectedIndex] != null && lstConnections.Items[lstConnections.SelectedIndex] is DBConnection)
                {
                    DBConn = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];
                    frmSQL = new frmSQLConfiguration(DBConn, DBConn.SelectString);
                    result = frmSQL.ShowDialog();
                    if (result == DialogResult.OK)
                    {
                        SelectString = frmSQL.GetSelectString();
                        if (SelectString != null)
                            txtSelectString.Text = SelectString.Trim();
                        else
                            txtSelectString.Text = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception from the dialog is swallowed after the dialog is disposed, so the
                // select string stays as it was.
                if (frmSQL != null && !frmSQL.IsDisposed)
                    frmSQL.Dispose();
                frmSQL = null;
                DBConn = null;
                SelectString = null;
            }
        }

        private void btnTestConnection_Click(object sender, EventArgs e)
        {
            TestConnection();
        }

        /// <summary>
        /// Copies every field of the newly selected connection into the property controls, then
        /// updates the schema enablement and the group caption. Selection changes made by the user,
        /// by Load, by AddConnection, by DeleteConnection and by the import all arrive here. An
        /// index of -1 fails the guard and leaves the controls as they were.
        /// </summary>
        private void lstConnections_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0 && lstConnections.Items[lstConnections.SelectedIndex] != null && lstConnections.Items[lstConnections.SelectedIndex] is DBConnection)
            {
                var ctt = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];

                {
                    var withBlock = ctt;
                    txtName.Text = withBlock.Name;
                    // Maps the enum to a combo position, so DBConnection.DBMS_List must hold
                    // Firebird, Microsoft SQL Server, MySQL and ODBC at positions 0 to 3, which
                    // are the same strings ConnectionProperty_Changed matches on. When the index
                    // actually changes, ConnectionProperty_Changed clears the server entries.
                    // Moving between two connections with the same DBMS raises no change and keeps
                    // the entries.
                    switch (withBlock.DBMS)
                    {
                        case DBMS.Firebird:
                            {
                                cmbDBMS.SelectedIndex = 0;
                                break;
                            }

                        case DBMS.Microsoft_SQL_Server:
                            {
                                cmbDBMS.SelectedIndex = 1;
                                break;
                            }

                        case DBMS.MySQL:
                            {
                                cmbDBMS.SelectedIndex = 2;
                                break;
                            }

                        case DBMS.ODBC:
                            {
                                cmbDBMS.SelectedIndex = 3;
                                break;
                            }
                    }

                    // Each assignment raises TextChanged and writes the value back into this same
                    // connection through ConnectionProperty_Changed, so the round trip leaves the
                    // connection unchanged.
                    cmbServer.Text = withBlock.Server;
                    txtUser.Text = withBlock.User;
                    txtPassword.Text = withBlock.Password;
                    txtDatabase.Text = withBlock.Database;
                    txtSchema.Text = withBlock.Schema;
                    txtTable.Text = withBlock.Table;
                    txtParameter.Text = withBlock.Parameters;
                    txtSelectString.Text = withBlock.SelectString;

                }

                ctt = null;

                // Schema applies only to Microsoft SQL Server. For any other DBMS the label and
                // box are disabled but keep their text.
                if (((DBConnection)lstConnections.Items[lstConnections.SelectedIndex]).DBMS == DBMS.Microsoft_SQL_Server)
                {
                    lblSchema.Enabled = true;
                    txtSchema.Enabled = true;
                }
                else
                {
                    lblSchema.Enabled = false;
                    txtSchema.Enabled = false;
                }

                // The caption becomes the translated group title followed by the connection name
                // in brackets, for example " [Sales]".
                grpProperties.Text = GlobalFile.Language.GetString("*frmDBConnections_grpProperties") + " [" + ((DBConnection)lstConnections.Items[lstConnections.SelectedIndex]).Name + "]";

                ctt = null;
            }
        }

        /// <summary>
        /// Stacks the four buttons directly under the list box: Add at its bottom, then Delete,
        /// Duplicate and Import, each at the bottom of the one before. Once the form has been
        /// resized, this order replaces the designer's positions, where Import sits above Add.
        /// </summary>
        private void frmDBConnections_Resize(object sender, EventArgs e)
        {
            btnAddConnection.Top = lstConnections.Bottom;
            btnDeleteConnection.Top = btnAddConnection.Bottom;
            btnDuplicateConnection.Top = btnDeleteConnection.Bottom;
            btnImportConnection.Top = btnDuplicateConnection.Bottom;
        }

        private void txtName_Enter(object sender, EventArgs e)
        {
            _backupName = txtName.Text;
        }

        /// <summary>
        /// Commits a rename when the name box loses focus. The text is trimmed first. An empty
        /// name, or one already used by another connection (compared without regard to case, see
        /// nameInUse), shows a warning and restores _backupName. For example, renaming "Test" to "
        /// prod " while "PROD" exists elsewhere warns with "prod" in place of XXX and puts "Test"
        /// back.
        /// </summary>
        private void txtName_Leave(object sender, EventArgs e)
        {
            if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0 && lstConnections.Items[lstConnections.SelectedIndex] != null && lstConnections.Items[lstConnections.SelectedIndex] is DBConnection)
            {
                var ctt = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];

                if (txtName.Text != null)
                {
                    txtName.Text = txtName.Text.Trim();

                    if (txtName.Text != string.Empty)
                    {
                        if (nameInUse(txtName.Text))
                        {
                            Interaction.MsgBox(GlobalFile.Language.GetString("*NameInUseWarning").Replace("XXX", txtName.Text), MsgBoxStyle.Exclamation);
                            txtName.Text = _backupName;
                        }
                        else if (string.Compare(ctt.Name, txtName.Text, true) != 0)
                        {
                            ctt.Name = txtName.Text;

                            // The item is removed and reinserted at the same index so the list box
                            // shows the new name. The selection handler is detached meanwhile, so
                            // neither the removal nor the reselection reloads the controls from
                            // the item.
                            lstConnections.SelectedIndexChanged -= this.lstConnections_SelectedIndexChanged;
                            var NR = lstConnections.SelectedIndex;
                            lstConnections.Items.RemoveAt(NR);
                            lstConnections.Items.Insert(NR, ctt);
                            lstConnections.SelectedIndex = NR;
                            lstConnections.SelectedIndexChanged += this.lstConnections_SelectedIndexChanged;

                            grpProperties.Text = GlobalFile.Language.GetString("*frmDBConnections_grpProperties") + " [" + ctt.Name + "]";
                        }
                    }
                    else
                    {
                        Interaction.MsgBox(GlobalFile.Language.GetString("*NameEmptyWarning"), MsgBoxStyle.Exclamation);
                        txtName.Text = _backupName;
                    }
                }
                else
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*NameEmptyWarning").Replace("XXX", txtName.Text), MsgBoxStyle.Exclamation);
                    txtName.Text = _backupName;
                }

                ctt = null;
            }

            _backupName = string.Empty;
        }

        /// <summary>
        /// Single handler for all property controls except the name. It writes the sender's current
        /// text or selection into the selected DBConnection. Text boxes are matched by reference
        /// through switch(true) guards, where the first matching when clause wins, and a text box
        /// not listed, such as txtName, would be ignored.
        /// </summary>
        private void ConnectionProperty_Changed(object sender, EventArgs e)
        {
            if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0 && lstConnections.Items[lstConnections.SelectedIndex] != null && lstConnections.Items[lstConnections.SelectedIndex] is DBConnection)
            {
                if (sender != null && sender is TextBox)
                {
                    var txtbox = (TextBox)sender;
                    var ctt = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];
                    {
                        var withBlock = txtbox;
                        switch (true)
                        {
                            case object _ when ReferenceEquals(sender, txtUser):
                                {
                                    ctt.User = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtPassword):
                                {
                                    ctt.Password = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtDatabase):
                                {
                                    ctt.Database = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtSchema):
                                {
                                    ctt.Schema = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtTable):
                                {
                                    ctt.Table = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtParameter):
                                {
                                    ctt.Parameters = withBlock.Text;
                                    break;
                                }

                            case object _ when ReferenceEquals(sender, txtSelectString):
                                {
                                    ctt.SelectString = withBlock.Text;
                                    break;
                                }
                        }
                    }

                    ctt = null;
                    txtbox = null;
                }
                else if (sender != null && sender is ComboBox)
                {
                    // For cmbDBMS, the selected string is compared against the four DBMS names
                    // without regard to case, and the match sets the enum and the schema
                    // enablement. ODBC leaves the schema controls as they were.
                    if (sender == (object)cmbDBMS)
                    {
                        var cmbox = (ComboBox)sender;
                        var ctt = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];

                        // While nothing is chosen, SelectedItem is null and nothing changes.
                        if (cmbox.SelectedItem != null)
                        {
                            var dbms = cmbox.SelectedItem.ToString();
                            switch (true)
                            {
                                case object _ when 0 == string.Compare(dbms, "Firebird", true):
                                    {
                                        ctt.DBMS = DBMS.Firebird;

                                        lblSchema.Enabled = false;
                                        txtSchema.Enabled = false;

                                        break;
                                    }

                                case object _ when 0 == string.Compare(dbms, "Microsoft SQL Server", true):
                                    {
                                        ctt.DBMS = DBMS.Microsoft_SQL_Server;

                                        lblSchema.Enabled = true;
                                        txtSchema.Enabled = true;

                                        break;
                                    }

                                case object _ when 0 == string.Compare(dbms, "MySQL", true):
                                    {
                                        ctt.DBMS = DBMS.MySQL;

                                        lblSchema.Enabled = false;
                                        txtSchema.Enabled = false;

                                        break;
                                    }

                                case object _ when 0 == string.Compare(dbms, "ODBC", true):
                                    {
                                        ctt.DBMS = DBMS.ODBC;
                                        break;
                                    }
                            }

                            dbms = null;

                            // Each time a DBMS is chosen, the server dropdown entries are
                            // discarded and marked for refilling on the next drop-down.
                            _serverListInit = false;
                            this.cmbServer.Items.Clear();
                        }

                        ctt = null;
                        cmbox = null;
                    }
                    else if (sender == (object)cmbServer)
                    {
                        var cmbox = (ComboBox)sender;
                        var ctt = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];

                        ctt.Server = cmbox.Text;

                        ctt = null;
                        cmbox = null;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the edited list back into the project, marks the project as changed and closes,
        /// and the closing handler saves the window state. Afterwards the project tree view, if one
        /// exists, refreshes its database names and its contents.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            saveConnections();

            // Set even when nothing was edited, because the list is always written back.
            GlobalFile.SetChangeFlag(true);
            DialogResult = DialogResult.OK;
            Close();

            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                // Runs only after the project list has been replaced, so whatever the tree view
                // reads from it here is the saved set of connections.
                GlobalFile.frm_ProjectTreeview0.ChangeNameDB_ALL();

                //GET TICK COUNT
                var start = Environment.TickCount;

                //Aufruf
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();

                //GET TICK COUNT
                var end = Environment.TickCount;
            }
        }

        /// <summary>
        /// Keyboard shortcuts in the list: Delete or numpad minus deletes the selected connection
        /// after confirmation, and Insert or numpad plus adds a new one. Other keys are ignored.
        /// </summary>
        private void lstConnections_KeyUp(object sender, KeyEventArgs e)
        {
            var keycode = e.KeyCode;

            switch (keycode)
            {
                case Keys.Delete:
                case Keys.Subtract:
                    {
                        DeleteConnection();
                        break;
                    }

                case Keys.Insert:
                case Keys.Add:
                    {
                        AddConnection();
                        break;
                    }
            }
        }

        /// <summary>
        /// Fills the server entries on the first drop-down after a DBMS change. Any exception is
        /// discarded, so opening the list never shows an error.
        /// </summary>
        private void cmbServer_DropDown(object sender, EventArgs e)
        {
            try
            {
                if (!_serverListInit)
                    getSQLServerList();
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Builds one new DBConnection per project entry through the DBConnection(DBConnection)
        /// constructor and adds them in project order. The list box therefore works on its own
        /// objects, and the project's list is rewritten only by saveConnections. If building fails,
        /// the error is logged and shown and none of the entries is added. The group caption always
        /// ends with the item count, for example " [0]" when the project has none.
        /// </summary>
        private void loadConnections()
        {
            DBConnection[] ctt = null;
            if (GlobalFile.glbProject.dbConnections != null && GlobalFile.glbProject.dbConnections.Count > 0)
            {
                try
                {
                    // Count - 1 + 1 is just Count; for example, 3 entries give an array of length
                    // 3 indexed 0 to 2.
                    ctt = new DBConnection[GlobalFile.glbProject.dbConnections.Count - 1 + 1];
                    {
                        var withBlock = GlobalFile.glbProject;
                        var loopTo = withBlock.dbConnections.Count - 1;
                        for (int i = 0; i <= loopTo; i++)
                            ctt[i] = new DBConnection(withBlock.dbConnections[i]);
                    }

                    // BeginUpdate and EndUpdate suspend repainting while the whole array is added
                    // in one call.
                    lstConnections.BeginUpdate();
                    lstConnections.Items.AddRange(ctt);
                    lstConnections.EndUpdate();
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
                }
                finally
                {
                    // Only the local array is cleared; the list box keeps its own references to
                    // the DBConnection objects.
                    if (ctt != null)
                    {
                        if (ctt.Length > 0)
                            Array.Clear(ctt, 0, ctt.Length);
                        ctt = null;
                    }
                }
            }

            grpConnections.Text = GlobalFile.Language.GetString("*frmDBConnections_grpConnections") + " [" + lstConnections.Items.Count + "]";
        }

        /// <summary>
        /// Replaces the project's connection list with the list box items in display order. It
        /// reuses the existing List when there is one and creates a new one when it is null, and
        /// items that are not DBConnection objects are skipped. Errors are logged and shown, but
        /// btnOK_Click still flags the change and closes afterwards.
        /// </summary>
        private void saveConnections()
        {
            try
            {
                if (GlobalFile.glbProject.dbConnections != null)
                {
                    GlobalFile.glbProject.dbConnections.Clear();
                }
                else
                {
                    GlobalFile.glbProject.dbConnections = new List<DBConnection>();
                }

                if (this.lstConnections.Items.Count > 0)
                {
                    var loopTo = this.lstConnections.Items.Count - 1;
                    for (int i = 0; i <= loopTo; i++)
                    {
                        if (this.lstConnections.Items[i] != null && this.lstConnections.Items[i] is DBConnection)
                        {
                            GlobalFile.glbProject.dbConnections.Add((DBConnection)this.lstConnections.Items[i]);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Looks up the selected connection and branches on its DBMS. Exceptions are written to the
        /// error log instead of being shown.
        /// </summary>
        private void getSQLServerList()
        {
            try
            {
                if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0 && lstConnections.Items[lstConnections.SelectedIndex] != null && lstConnections.Items[lstConnections.SelectedIndex] is DBConnection)
                {
                    var dbConnection = (DBConnection)lstConnections.Items[lstConnections.SelectedIndex];
                    switch (dbConnection.DBMS)
                    {
                        case DBMS.Firebird:
                            {
                                break;
                            }

                        case DBMS.Microsoft_SQL_Server:
                            {
                                break;
                            }

                        case DBMS.MySQL:
                            {
                                break;
                            }

                        case DBMS.ODBC:
                            {
                                break;
                            }
                    }

                    dbConnection = null;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

        /// <summary>
        /// Appends DBConnection.DBMS_List to the DBMS combo once at load. The order of that array
        /// decides which combo position each DBMS gets, and a null or empty array leaves the combo
        /// empty.
        /// </summary>
        private void initDBMSList()
        {
            if (DBConnection.DBMS_List != null && DBConnection.DBMS_List.Length > 0)
            {
                this.cmbDBMS.Items.AddRange(DBConnection.DBMS_List);
            }
        }

        /// <summary>
        /// Returns Vorlage, an underscore and the smallest positive number not yet used by a list
        /// item named that way, compared without regard to case. An empty Vorlage is replaced by
        /// the text GetString returns for "*NewDBConnection". Example: template "Sales" with items
        /// "Sales_1", "sales_3" and "Sales_x" collects {1, 3} and returns "Sales_2". With no
        /// matching items it returns "Sales_1".
        /// </summary>
        private string GetNewConnectionName(string Vorlage = "")
        {
            int i = 1;
            if (Vorlage == "")
                Vorlage = GlobalFile.Language.GetString("*NewDBConnection");
            var name = Vorlage + "_" + i;

            try
            {
                if (this.lstConnections.Items.Count > 0)
                {
                    var nrList = new List<int>();
                    var loopTo = this.lstConnections.Items.Count - 1;

                    for (int j = 0; j <= loopTo; j++)
                    {
                        if (this.lstConnections.Items[j] != null && this.lstConnections.Items[j] is DBConnection)
                        {
                            var dbConnection = (DBConnection)this.lstConnections.Items[j];
                            // The number is whatever follows the template and its underscore in
                            // the trimmed name. "Sales_" has nothing after it and "Sales_x" does
                            // not parse, so neither counts.
                            if (dbConnection.Name != null && dbConnection.Name.StartsWith(Vorlage + "_", StringComparison.InvariantCultureIgnoreCase))
                            {
                                var NrStr = dbConnection.Name.Trim();
                                var idx = Vorlage.Length + 1;
                                if (idx < NrStr.Length)
                                {
                                    NrStr = NrStr.Substring(idx);
                                    if (int.TryParse(NrStr, out var nr))
                                    {
                                        nrList.Add(nr);
                                    }
                                }

                                NrStr = null;
                            }

                            dbConnection = null;
                        }
                    }

                    // Tries i = 1, 2 and so on for Count + 1 rounds. Since nrList holds at most
                    // Count numbers, one of 1 to Count + 1 is always free. For example, {1, 2}
                    // tries 1 and 2 and then stops at 3.
                    if (nrList.Count > 0)
                    {
                        var loopTo1 = nrList.Count;
                        for (int j = 0; j <= loopTo1; j++)
                        {
                            if (!nrList.Contains(i))
                            {
                                name = Vorlage + "_" + i;
                                break;
                            }

                            i++;
                        }

                        nrList.Clear();
                    }

                    nrList = null;
                }
            }
            catch (Exception ex)
            {
            }

            // Falls back to Vorlage_1 when nothing matched or an exception stopped the search
            // before the loop.
            return name;
        }

        /// <summary>
        /// True when a connection other than the selected one already has this name, compared
        /// without regard to case. The selected item is skipped, so it may keep its own name.
        /// Exceptions are swallowed and count as not in use.
        /// </summary>
        private bool nameInUse(string name)
        {
            var ret = false;

            try
            {
                if (lstConnections.Items.Count > 0)
                {
                    var loopTo = lstConnections.Items.Count - 1;
                    for (int j = 0; j <= loopTo; j++)
                    {
                        if (j != lstConnections.SelectedIndex && lstConnections.Items[j] != null && lstConnections.Items[j] is DBConnection)
                        {
                            var dbConnection = (DBConnection)lstConnections.Items[j];

                            if (string.Compare(dbConnection.Name, name, true) == 0)
                            {
                                ret = true;
                                break;
                            }

                            dbConnection = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }

            return ret;
        }

        /// <summary>
        /// Appends a connection with the next free default name and selects it, which loads its
        /// fields into the controls. It then refreshes the count in the group caption. The delete
        /// button and the properties group are enabled here because they are switched off while the
        /// list is empty.
        /// </summary>
        private void AddConnection()
        {
            try
            {
                if (lstConnections.Items.Count < int.MaxValue)
                {
                    var name = GetNewConnectionName();

                    lstConnections.Items.Add(new DBConnection(name));
                    lstConnections.SelectedIndex = lstConnections.Items.Count - 1;
                    grpConnections.Text = GlobalFile.Language.GetString("*frmDBConnections_grpConnections") + " [" + lstConnections.Items.Count + "]";

                    name = null;

                    if (!this.btnDeleteConnection.Enabled)
                        this.btnDeleteConnection.Enabled = true;
                    if (!this.grpProperties.Enabled)
                        this.grpProperties.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }

        /// <summary>
        /// Removes the selected connection after a Yes/No confirmation that names it, then selects
        /// a neighbour: the item that moved into the same position, or the one before it when the
        /// last item was removed. For example, deleting index 2 of 3 selects the new last item at
        /// 1, and deleting the only item sets the selection to -1.
        /// </summary>
        private void DeleteConnection()
        {
            try
            {
                if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0)
                {
                    var position = lstConnections.SelectedIndex;
                    var name = lstConnections.Items[position].ToString();

                    // The prompt is the translated "*ReallyDeleteDBConnection" text with XXX
                    // replaced by the item's display text. Any answer but Yes leaves the list as
                    // it was.
                    var confirmation = Interaction.MsgBox(GlobalFile.Language.GetString("*ReallyDeleteDBConnection").Replace("XXX", name), MsgBoxStyle.Question | MsgBoxStyle.YesNo);
                    if (confirmation == MsgBoxResult.Yes)
                    {
                        lstConnections.Items.RemoveAt(lstConnections.SelectedIndex);
                        if (position < lstConnections.Items.Count)
                        {
                            lstConnections.SelectedIndex = position;
                        }
                        else if (position >= 0)
                        {
                            lstConnections.SelectedIndex = position - 1;
                        }
                    }

                    name = null;
                }

                // With the list empty, editing is switched off and the visible fields are blanked.
                // Because nothing is selected, ConnectionProperty_Changed's guard keeps those
                // blanks from being written into any connection.
                if (lstConnections.Items.Count <= 0)
                {
                    this.btnDeleteConnection.Enabled = false;
                    this.grpProperties.Enabled = false;

                    this.txtName.Text = string.Empty;
                    this.cmbServer.Text = string.Empty;
                    this.txtUser.Text = string.Empty;
                    this.txtPassword.Text = string.Empty;
                    this.txtDatabase.Text = string.Empty;
                    this.txtTable.Text = string.Empty;
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }

            // Outside the try block, so the count is refreshed after an error and also when the
            // user answered No.
            grpConnections.Text = GlobalFile.Language.GetString("*frmDBConnections_grpConnections") + " [" + lstConnections.Items.Count + "]";
        }

        /// <summary>
        /// Opens and then closes a real connection for the selected item with the client library
        /// that matches its DBMS, showing a wait cursor meanwhile. Provider errors are formatted
        /// with their codes into errMsg, and other exceptions are logged and contribute their
        /// message. A single message box then reports success when errMsg is null or empty, or else
        /// the translated error text followed by the details.
        /// </summary>
        private void TestConnection()
        {
            if (this.lstConnections.Items.Count > 0 && this.lstConnections.SelectedIndex >= 0 && this.lstConnections.Items[this.lstConnections.SelectedIndex] != null && this.lstConnections.Items[this.lstConnections.SelectedIndex] is DBConnection)
            {
                Cursor = Cursors.WaitCursor;

                var errMsg = (string)null;

                var tDBConnection = (DBConnection)this.lstConnections.Items[this.lstConnections.SelectedIndex];

                switch (tDBConnection.DBMS)
                {
                    case DBMS.Firebird:
                        {
                            string connStr = null;
                            FirebirdSql.Data.FirebirdClient.FbConnection myConnection = null;
                            try
                            {
                                // Builds the Firebird connection string from the stored fields.
                                // For example, server "db1", database "x.fdb", user "u" and
                                // password "p" give
                                // "DataSource=db1;Database=x.fdb;User=u;Password=p;". Non-empty
                                // Parameters are trimmed and appended after the last semicolon, so
                                // they must use the same key=value; form.
                                connStr = "DataSource=" + tDBConnection.Server + ";Database=" + tDBConnection.Database + ";User=" + tDBConnection.User + ";Password=" + tDBConnection.Password + ";";
                                if (tDBConnection.Parameters != null && tDBConnection.Parameters != string.Empty)
                                {
                                    connStr = connStr + tDBConnection.Parameters.Trim();
                                }

                                myConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(connStr);
                                myConnection.Open();
                            }
                            catch (FirebirdSql.Data.FirebirdClient.FbException ex)
                            {
                                errMsg = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errMsg = ex.Message;
                            }
                            finally
                            {
                                // The connection is closed if it opened and is disposed in every
                                // case, whether Open succeeded or threw.
                                connStr = null;
                                if (myConnection is object)
                                {
                                    if (myConnection.State == ConnectionState.Open)
                                        myConnection.Close();
                                    myConnection.Dispose();
                                    myConnection = null;
                                }
                            }

                            break;
                        }

                    case DBMS.Microsoft_SQL_Server:
                        {
                            string connStr = null;
                            System.Data.SqlClient.SqlConnection myConnection = null;
                            try
                            {
                                // SQL Server uses the Server and User ID keys, and appended
                                // Parameters follow in the same way, for example "Integrated
                                // Security=true".
                                connStr = "Server=" + tDBConnection.Server + ";Database=" + tDBConnection.Database + ";User ID=" + tDBConnection.User + ";Password=" + tDBConnection.Password + ";";
                                if (tDBConnection.Parameters != null && tDBConnection.Parameters != string.Empty)
                                {
                                    connStr = connStr + tDBConnection.Parameters.Trim();
                                }

                                myConnection = new System.Data.SqlClient.SqlConnection(connStr);
                                myConnection.Open();
                            }
                            catch (System.Data.SqlClient.SqlException ex)
                            {
                                // SqlException also reports its Number, so the details come out as
                                // three lines: code, number and message.
                                errMsg = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (Exception ex)
                            {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errMsg = ex.Message;
                            }
                            finally
                            {
                                connStr = null;
                                if (myConnection is object)
                                {
                                    if (myConnection.State == ConnectionState.Open)
                                        myConnection.Close();
                                    myConnection.Dispose();
                                    myConnection = null;
                                }
                            }

                            break;
                        }

                    case DBMS.MySQL:
                        {
                            string connStr = null;
                            MySql.Data.MySqlClient.MySqlConnection myConnection = null;
                            long nTimer = 0;
                            try
                            {
                                // MySQL uses the Uid and Pwd keys for the credentials.
                                connStr = "Server=" + tDBConnection.Server + ";Database=" + tDBConnection.Database + ";Uid=" + tDBConnection.User + ";Pwd=" + tDBConnection.Password + ";";
                                if (tDBConnection.Parameters != null && tDBConnection.Parameters != string.Empty)
                                {
                                    connStr = connStr + tDBConnection.Parameters.Trim();
                                }

                                myConnection = new MySql.Data.MySqlClient.MySqlConnection(connStr);
                                myConnection.Open();
                            }
                            catch (MySql.Data.MySqlClient.MySqlException ex)
                            {
                                errMsg = "ErrorCode: " + Conversions.ToString(ex.ErrorCode) + "\r\n" + "ErrorNr: " + Conversions.ToString(ex.Number) + "\r\n" + "ErrorMsg: " + ex.Message;
                            }
                            catch (KeyNotFoundException ex)
                            {
                            }
                            catch (Exception ex)
                            {
                                GlobalFile.WriteToErrorLog(ex.ToString());
                                errMsg = ex.Message;
                            }
                            finally
                            {
                                connStr = null;
                                if (myConnection is object)
                                {
                                    if (myConnection.State == ConnectionState.Open)
                                        myConnection.Close();
                                    myConnection.Dispose();
                                    myConnection = null;
                                }
                            }

                            break;
                        }

                    case DBMS.ODBC:
                        {
                            Interaction.MsgBox("TEST ODBC", MsgBoxStyle.OkOnly);
                            break;
                        }
                }

                tDBConnection = null;

                if (errMsg == null || errMsg == string.Empty)
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*DBConnectionOK"), MsgBoxStyle.Information);
                }
                else
                {
                    Interaction.MsgBox(GlobalFile.Language.GetString("*DBConnectionError") + "\r\n\r\n" + errMsg, MsgBoxStyle.Exclamation);
                }

                errMsg = null;

                // The wait cursor is reset only after the result box has been closed.
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Duplicates the selected connection: a new DBConnection is built from it and named after
        /// its current name. For example, duplicating "Prod" gives "Prod_1" or the next free
        /// number, and duplicating "Prod_1" gives "Prod_1_1". The copy is appended at the end, and
        /// the selection stays on the original.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            if (lstConnections.Items.Count > 0 && lstConnections.SelectedIndex >= 0)
            {
                var position = lstConnections.SelectedIndex;
                var oldName = lstConnections.Items[position].ToString();

                var newDBC = new DBConnection((DBConnection)lstConnections.Items[position]);
                var newName = GetNewConnectionName(oldName);
                newDBC.Name = newName;
                lstConnections.Items.Add(newDBC);

                oldName = null;
            }
        }

        /// <summary>
        /// Shows the import dialog and, on OK, appends its tDBCONN under a free name derived from
        /// the imported one, so "Sales" becomes "Sales_1" or the next unused number. The first list
        /// item is then selected and editing is enabled, since the list may have been empty before.
        /// </summary>
        private void Button2_Click(object sender, EventArgs e)
        {
            var frmDlg = new frmDBConnections_Import();
            if (frmDlg.ShowDialog() == DialogResult.OK)
            {
                var newName = GetNewConnectionName(frmDlg.tDBCONN.Name);
                frmDlg.tDBCONN.Name = newName;
                lstConnections.Items.Add(frmDlg.tDBCONN);

                if (lstConnections.Items.Count > 0)
                {
                    lstConnections.SelectedIndex = 0;
                    this.btnDeleteConnection.Enabled = true;
                    this.grpProperties.Enabled = true;
                }
            }

            frmDlg = null;
        }

        /// <summary>
        /// saveConnections is not called, so GlobalFile.glbProject.dbConnections keeps the list it
        /// had when the form loaded. The list box holds separate DBConnection objects built from
        /// that list.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
