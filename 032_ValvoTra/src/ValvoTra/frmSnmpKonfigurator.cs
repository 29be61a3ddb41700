/*
 * Edits the SNMP settings held by claClientSnmp: two server entries, a list of users and a list of
 * variables, each on its own tab. Load reads the data with the path and delimiter the caller set,
 * fills the server fields and binds two DataTables, ldtUsers and dtVariables, to the grids. The
 * detail fields beside each grid show one entry at a time. The ids iOldIdUser and iOldIdVari name
 * the entry now in those fields. Selection changes and the new and copy buttons save those fields
 * back into lclaClientSnmp before showing another entry. Only OK writes everything through
 * WriteSnmpData.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace ValvoTra
{
    /// <summary>
    /// The form class. Its designer part builds the server, user and variable tabs, and its code
    /// keeps the detail fields in step with the two grids and with the dictionaries held by
    /// lclaClientSnmp.
    /// </summary>
    [DesignerGenerated]
    public class frmSnmpKonfigurator : Form
    {
        /// <summary>
        /// Holds designer components. Dispose releases it only when disposing and when it was
        /// created; the form's child controls are released by base.Dispose.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Each control below is stored in a private field and reached through the property of the
        /// same name. The properties for the buttons, grids, tab control, two masked port boxes and
        /// PV box attach their event handlers when InitializeComponent assigns the control.
        /// </summary>
        [AccessedThroughProperty("btnOK")]
        private Button _btnOK;

        [AccessedThroughProperty("btnClose")]
        private Button _btnClose;

        [AccessedThroughProperty("dgvUser")]
        private DataGridView _dgvUser;

        [AccessedThroughProperty("tcSnmp")]
        private TabControl _tcSnmp;

        [AccessedThroughProperty("tpUser")]
        private TabPage _tpUser;

        [AccessedThroughProperty("tpVariablen")]
        private TabPage _tpVariablen;

        [AccessedThroughProperty("btnNewUser")]
        private Button _btnNewUser;

        [AccessedThroughProperty("btnDeleteUser")]
        private Button _btnDeleteUser;

        [AccessedThroughProperty("btnCopyUser")]
        private Button _btnCopyUser;

        [AccessedThroughProperty("tpServer")]
        private TabPage _tpServer;

        [AccessedThroughProperty("txtName4")]
        private TextBox _txtName4;

        [AccessedThroughProperty("lblName4")]
        private Label _lblName4;

        [AccessedThroughProperty("lbDescription4")]
        private Label _lbDescription4;

        [AccessedThroughProperty("txtDescription4")]
        private TextBox _txtDescription4;

        [AccessedThroughProperty("txtContact4")]
        private TextBox _txtContact4;

        [AccessedThroughProperty("txtObjID4")]
        private TextBox _txtObjID4;

        [AccessedThroughProperty("txtLocation4")]
        private TextBox _txtLocation4;

        [AccessedThroughProperty("lblLocation4")]
        private Label _lblLocation4;

        [AccessedThroughProperty("lblVersion4")]
        private Label _lblVersion4;

        [AccessedThroughProperty("lblPort4")]
        private Label _lblPort4;

        [AccessedThroughProperty("lblContact4")]
        private Label _lblContact4;

        [AccessedThroughProperty("lblObjectID4")]
        private Label _lblObjectID4;

        [AccessedThroughProperty("scUser")]
        private SplitContainer _scUser;

        [AccessedThroughProperty("lblSnmpIp6")]
        private Label _lblSnmpIp6;

        [AccessedThroughProperty("lblContact6")]
        private Label _lblContact6;

        [AccessedThroughProperty("lblObjectID6")]
        private Label _lblObjectID6;

        [AccessedThroughProperty("lblVersion6")]
        private Label _lblVersion6;

        [AccessedThroughProperty("lblPort6")]
        private Label _lblPort6;

        [AccessedThroughProperty("lblLocation6")]
        private Label _lblLocation6;

        [AccessedThroughProperty("txtContact6")]
        private TextBox _txtContact6;

        [AccessedThroughProperty("txtObjID6")]
        private TextBox _txtObjID6;

        [AccessedThroughProperty("txtLocation6")]
        private TextBox _txtLocation6;

        [AccessedThroughProperty("txtDescription6")]
        private TextBox _txtDescription6;

        [AccessedThroughProperty("lbDescription6")]
        private Label _lbDescription6;

        [AccessedThroughProperty("txtName6")]
        private TextBox _txtName6;

        [AccessedThroughProperty("lblName6")]
        private Label _lblName6;

        [AccessedThroughProperty("lblSnmpIp4")]
        private Label _lblSnmpIp4;

        [AccessedThroughProperty("scVariablen")]
        private SplitContainer _scVariablen;

        [AccessedThroughProperty("btnSnmpConfNewVariable")]
        private Button _btnSnmpConfNewVariable;

        [AccessedThroughProperty("btnSnmpConfCopyVariable")]
        private Button _btnSnmpConfCopyVariable;

        [AccessedThroughProperty("dgvVariablen")]
        private DataGridView _dgvVariablen;

        [AccessedThroughProperty("btnSnmpConfDeleteVariable")]
        private Button _btnSnmpConfDeleteVariable;

        /// <summary>
        /// The IPv4 port box that Load fills and ServerData reads. Its mask takes one to five
        /// digits, and txtPort4_Validating checks the range.
        /// </summary>
        [AccessedThroughProperty("txtPort400")]
        private MaskedTextBox _txtPort400;

        [AccessedThroughProperty("chkVersion2_4")]
        private CheckBox _chkVersion2_4;

        [AccessedThroughProperty("chkVersion1_4")]
        private CheckBox _chkVersion1_4;

        /// <summary>
        /// The IPv6 counterpart of txtPort400, checked by txtPort6_Validating and read into server
        /// entry 2.
        /// </summary>
        [AccessedThroughProperty("txtPort66")]
        private MaskedTextBox _txtPort66;

        [AccessedThroughProperty("chkVersion3_4")]
        private CheckBox _chkVersion3_4;

        [AccessedThroughProperty("chkVersion3_6")]
        private CheckBox _chkVersion3_6;

        [AccessedThroughProperty("chkVersion2_6")]
        private CheckBox _chkVersion2_6;

        [AccessedThroughProperty("chkVersion1_6")]
        private CheckBox _chkVersion1_6;

        [AccessedThroughProperty("txtPort4")]
        private TextBox _txtPort4;

        [AccessedThroughProperty("txtPort6")]
        private TextBox _txtPort6;

        [AccessedThroughProperty("GroupBox1")]
        private GroupBox _GroupBox1;

        /// <summary>
        /// Hidden by the designer, yet ShowUser writes the user's level into it and SaveUserData
        /// reads it back, so the level passes through the form unchanged.
        /// </summary>
        [AccessedThroughProperty("txtLevel")]
        private MaskedTextBox _txtLevel;

        /// <summary>
        /// Privacy method choices. SaveUserData stores whatever text the box holds, trimmed, so
        /// typed text that is not in the list is kept as well.
        /// </summary>
        [AccessedThroughProperty("cmdPrivMethod")]
        private ComboBox _cmdPrivMethod;

        [AccessedThroughProperty("cmbAuthMethod")]
        private ComboBox _cmbAuthMethod;

        [AccessedThroughProperty("lblDescription")]
        private Label _lblDescription;

        [AccessedThroughProperty("lblLevel")]
        private Label _lblLevel;

        [AccessedThroughProperty("lblPrivPassword")]
        private Label _lblPrivPassword;

        [AccessedThroughProperty("lblPrivMethod")]
        private Label _lblPrivMethod;

        [AccessedThroughProperty("lblAuthPassword")]
        private Label _lblAuthPassword;

        [AccessedThroughProperty("txtDescription")]
        private TextBox _txtDescription;

        [AccessedThroughProperty("txtPrivPassword")]
        private TextBox _txtPrivPassword;

        [AccessedThroughProperty("txtAuthPassword")]
        private TextBox _txtAuthPassword;

        [AccessedThroughProperty("lblAuthMethod")]
        private Label _lblAuthMethod;

        [AccessedThroughProperty("txtUsername")]
        private TextBox _txtUsername;

        [AccessedThroughProperty("lblUsername")]
        private Label _lblUsername;

        [AccessedThroughProperty("GroupBox2")]
        private GroupBox _GroupBox2;

        /// <summary>
        /// Disabled by the designer, so its text comes only from ShowVari, ClearAllVariFields, the
        /// PV picker in txtVarPV_Click or Enter in txtVarPV. SaveVariData turns it into the numeric
        /// type.
        /// </summary>
        [AccessedThroughProperty("txtVarType")]
        private TextBox _txtVarType;

        [AccessedThroughProperty("btnMIBGenerator")]
        private Button _btnMIBGenerator;

        /// <summary>
        /// Hidden like txtLevel; ShowVari fills it and SaveVariData reads it back, so a variable's
        /// level is kept.
        /// </summary>
        [AccessedThroughProperty("txtVarLevel")]
        private MaskedTextBox _txtVarLevel;

        [AccessedThroughProperty("chkVarWriteable")]
        private CheckBox _chkVarWriteable;

        [AccessedThroughProperty("lblVarDescription")]
        private Label _lblVarDescription;

        [AccessedThroughProperty("lblVarLevel")]
        private Label _lblVarLevel;

        [AccessedThroughProperty("lblVarPV")]
        private Label _lblVarPV;

        [AccessedThroughProperty("txtVarDescription")]
        private TextBox _txtVarDescription;

        [AccessedThroughProperty("txtVarPV")]
        private TextBox _txtVarPV;

        [AccessedThroughProperty("txtVarOid")]
        private TextBox _txtVarOid;

        [AccessedThroughProperty("lblVarOid")]
        private Label _lblVarOid;

        [AccessedThroughProperty("txtVarName")]
        private TextBox _txtVarName;

        [AccessedThroughProperty("lblVarName")]
        private Label _lblVarName;

        /// <summary>
        /// Grid source for dgvUser, with columns ID and Name. ID holds the same number as the
        /// user's key in lclaClientSnmp.GetUsers() and is the primary key.
        /// </summary>
        private DataTable ldtUsers;
        /// <summary>
        /// Grid source for dgvVariablen, with ID, Name, OID and sPV. Like ldtUsers, it is keyed on
        /// the variable number.
        /// </summary>
        private DataTable dtVariables;
        /// <summary>
        /// Holds the settings being edited. All changes go into its dictionaries first and are
        /// written only by WriteSnmpData in btnOK_Click.
        /// </summary>
        private claClientSnmp lclaClientSnmp;
        /// <summary>
        /// Folder handed to claClientSnmp in Load; SetPath makes sure it ends in a directory
        /// separator.
        /// </summary>
        private string lstrPath = "";
        /// <summary>
        /// Field delimiter handed to claClientSnmp. It stays a semicolon unless SetTrennzeichen
        /// replaces it before Load.
        /// </summary>
        private string lstrTrennzeichen = ";";
        /// <summary>
        /// Number of the user whose data is in the detail fields, or -1 when there is none.
        /// SaveUserData writes only while it is above zero.
        /// </summary>
        private int iOldIdUser = -1;
        /// <summary>
        /// The same for the variable fields, used by SaveVariData.
        /// </summary>
        private int iOldIdVari = -1;
        /// <summary>
        /// Suffix counter for copied names. User and variable copies share it and it is never reset
        /// while the form is open; copying a user and then a variable gives the suffixes 1 and 2.
        /// </summary>
        private int iNewCount = 1;

        /// <summary>
        /// The four form handlers are attached before InitializeComponent. The control properties
        /// wire their own handlers as the designer code assigns them. Load runs only when the form
        /// is first shown, after every control exists.
        /// </summary>
        public frmSnmpKonfigurator()
        {
            FormClosing += frmSnmpKonfigurator_FormClosing;
            HelpRequested += frmSnmpKonfigurator_HelpRequested;
            Load += frmSnmpKonfigurator_Load;
            Resize += frmSnmpKonfigurator_Resize;
            InitializeComponent();
        }

        /// <summary>
        /// base.Dispose runs in finally, so the form itself is disposed even if releasing
        /// components throws.
        /// </summary>
        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Builds the layout between matching SuspendLayout/ResumeLayout and BeginInit/EndInit
        /// calls, so the tabs and grids are laid out once at the end. btnOK and btnClose carry
        /// DialogResult OK and Cancel. Both grids are read-only, single-select and full-row, and
        /// users cannot add or delete rows, so rows change only through the buttons. Texts starting
        /// with an asterisk are language keys. Each hidden level box takes one to nine digits, at
        /// most 999999999, which fits in an int.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(frmSnmpKonfigurator));
            btnOK = new Button();
            btnClose = new Button();
            dgvUser = new DataGridView();
            btnNewUser = new Button();
            btnCopyUser = new Button();
            btnDeleteUser = new Button();
            tcSnmp = new TabControl();
            tpServer = new TabPage();
            txtPort6 = new TextBox();
            txtPort4 = new TextBox();
            chkVersion3_6 = new CheckBox();
            chkVersion2_6 = new CheckBox();
            chkVersion1_6 = new CheckBox();
            chkVersion3_4 = new CheckBox();
            chkVersion2_4 = new CheckBox();
            chkVersion1_4 = new CheckBox();
            txtPort66 = new MaskedTextBox();
            txtPort400 = new MaskedTextBox();
            lblSnmpIp6 = new Label();
            lblContact6 = new Label();
            lblObjectID6 = new Label();
            lblVersion6 = new Label();
            lblPort6 = new Label();
            lblLocation6 = new Label();
            txtContact6 = new TextBox();
            txtObjID6 = new TextBox();
            txtLocation6 = new TextBox();
            txtDescription6 = new TextBox();
            lbDescription6 = new Label();
            txtName6 = new TextBox();
            lblName6 = new Label();
            lblSnmpIp4 = new Label();
            lblContact4 = new Label();
            lblObjectID4 = new Label();
            lblVersion4 = new Label();
            lblPort4 = new Label();
            lblLocation4 = new Label();
            txtContact4 = new TextBox();
            txtObjID4 = new TextBox();
            txtLocation4 = new TextBox();
            txtDescription4 = new TextBox();
            lbDescription4 = new Label();
            txtName4 = new TextBox();
            lblName4 = new Label();
            tpUser = new TabPage();
            scUser = new SplitContainer();
            GroupBox1 = new GroupBox();
            txtLevel = new MaskedTextBox();
            cmdPrivMethod = new ComboBox();
            cmbAuthMethod = new ComboBox();
            lblDescription = new Label();
            lblLevel = new Label();
            lblPrivPassword = new Label();
            lblPrivMethod = new Label();
            lblAuthPassword = new Label();
            txtDescription = new TextBox();
            txtPrivPassword = new TextBox();
            txtAuthPassword = new TextBox();
            lblAuthMethod = new Label();
            txtUsername = new TextBox();
            lblUsername = new Label();
            tpVariablen = new TabPage();
            scVariablen = new SplitContainer();
            btnSnmpConfNewVariable = new Button();
            btnSnmpConfCopyVariable = new Button();
            dgvVariablen = new DataGridView();
            btnSnmpConfDeleteVariable = new Button();
            GroupBox2 = new GroupBox();
            txtVarType = new TextBox();
            btnMIBGenerator = new Button();
            txtVarLevel = new MaskedTextBox();
            chkVarWriteable = new CheckBox();
            lblVarDescription = new Label();
            lblVarLevel = new Label();
            lblVarPV = new Label();
            txtVarDescription = new TextBox();
            txtVarPV = new TextBox();
            txtVarOid = new TextBox();
            lblVarOid = new Label();
            txtVarName = new TextBox();
            lblVarName = new Label();
            ((ISupportInitialize)dgvUser).BeginInit();
            tcSnmp.SuspendLayout();
            tpServer.SuspendLayout();
            tpUser.SuspendLayout();
            scUser.Panel1.SuspendLayout();
            scUser.Panel2.SuspendLayout();
            scUser.SuspendLayout();
            GroupBox1.SuspendLayout();
            tpVariablen.SuspendLayout();
            scVariablen.Panel1.SuspendLayout();
            scVariablen.Panel2.SuspendLayout();
            scVariablen.SuspendLayout();
            ((ISupportInitialize)dgvVariablen).BeginInit();
            GroupBox2.SuspendLayout();
            SuspendLayout();
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.Image = (Image)My.Resources.Resources.btnOK_24;
            btnOK.Location = new Point(669, 550);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(125, 30);
            btnOK.TabIndex = 4;
            btnOK.Text = "*btnOK";
            btnOK.TextAlign = ContentAlignment.MiddleRight;
            btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnOK.UseVisualStyleBackColor = true;
            btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnClose.DialogResult = DialogResult.Cancel;
            btnClose.Image = (Image)My.Resources.Resources.btnCancel_24;
            btnClose.Location = new Point(800, 550);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(125, 30);
            btnClose.TabIndex = 2;
            btnClose.Text = "*btnCancel";
            btnClose.TextAlign = ContentAlignment.MiddleRight;
            btnClose.TextImageRelation = TextImageRelation.ImageBeforeText;
            btnClose.UseVisualStyleBackColor = true;
            dgvUser.AllowUserToAddRows = false;
            dgvUser.AllowUserToDeleteRows = false;
            dgvUser.AllowUserToResizeColumns = false;
            dgvUser.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvUser.BackgroundColor = Color.White;
            dgvUser.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvUser.Location = new Point(0, 0);
            dgvUser.MultiSelect = false;
            dgvUser.Name = "dgvUser";
            dgvUser.ReadOnly = true;
            dgvUser.RowHeadersVisible = false;
            dgvUser.RowHeadersWidth = 25;
            dgvUser.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvUser.Size = new Size(347, 395);
            dgvUser.TabIndex = 0;
            btnNewUser.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnNewUser.Location = new Point(3, 401);
            btnNewUser.Name = "btnNewUser";
            btnNewUser.Size = new Size(344, 30);
            btnNewUser.TabIndex = 2;
            btnNewUser.Text = "*btnSnmpConfNewUser";
            btnNewUser.UseVisualStyleBackColor = true;
            btnCopyUser.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnCopyUser.Location = new Point(3, 473);
            btnCopyUser.Name = "btnCopyUser";
            btnCopyUser.Size = new Size(344, 30);
            btnCopyUser.TabIndex = 6;
            btnCopyUser.Text = "*btnSnmpConfCopyUser";
            btnCopyUser.UseVisualStyleBackColor = true;
            btnDeleteUser.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnDeleteUser.Location = new Point(3, 437);
            btnDeleteUser.Name = "btnDeleteUser";
            btnDeleteUser.Size = new Size(344, 30);
            btnDeleteUser.TabIndex = 4;
            btnDeleteUser.Text = "*btnSnmpConfDeleteUser";
            btnDeleteUser.UseVisualStyleBackColor = true;
            tcSnmp.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tcSnmp.Controls.Add(tpServer);
            tcSnmp.Controls.Add(tpUser);
            tcSnmp.Controls.Add(tpVariablen);
            tcSnmp.Location = new Point(12, 12);
            tcSnmp.Name = "tcSnmp";
            tcSnmp.Padding = new Point(3, 3);
            tcSnmp.SelectedIndex = 0;
            tcSnmp.Size = new Size(913, 532);
            tcSnmp.TabIndex = 10;
            tpServer.Controls.Add(txtPort6);
            tpServer.Controls.Add(txtPort4);
            tpServer.Controls.Add(chkVersion3_6);
            tpServer.Controls.Add(chkVersion2_6);
            tpServer.Controls.Add(chkVersion1_6);
            tpServer.Controls.Add(chkVersion3_4);
            tpServer.Controls.Add(chkVersion2_4);
            tpServer.Controls.Add(chkVersion1_4);
            tpServer.Controls.Add(txtPort66);
            tpServer.Controls.Add(txtPort400);
            tpServer.Controls.Add(lblSnmpIp6);
            tpServer.Controls.Add(lblContact6);
            tpServer.Controls.Add(lblObjectID6);
            tpServer.Controls.Add(lblVersion6);
            tpServer.Controls.Add(lblPort6);
            tpServer.Controls.Add(lblLocation6);
            tpServer.Controls.Add(txtContact6);
            tpServer.Controls.Add(txtObjID6);
            tpServer.Controls.Add(txtLocation6);
            tpServer.Controls.Add(txtDescription6);
            tpServer.Controls.Add(lbDescription6);
            tpServer.Controls.Add(txtName6);
            tpServer.Controls.Add(lblName6);
            tpServer.Controls.Add(lblSnmpIp4);
            tpServer.Controls.Add(lblContact4);
            tpServer.Controls.Add(lblObjectID4);
            tpServer.Controls.Add(lblVersion4);
            tpServer.Controls.Add(lblPort4);
            tpServer.Controls.Add(lblLocation4);
            tpServer.Controls.Add(txtContact4);
            tpServer.Controls.Add(txtObjID4);
            tpServer.Controls.Add(txtLocation4);
            tpServer.Controls.Add(txtDescription4);
            tpServer.Controls.Add(lbDescription4);
            tpServer.Controls.Add(txtName4);
            tpServer.Controls.Add(lblName4);
            tpServer.Location = new Point(4, 22);
            tpServer.Name = "tpServer";
            tpServer.Size = new Size(905, 506);
            tpServer.TabIndex = 5;
            tpServer.Text = "*SnmpConfServer";
            tpServer.UseVisualStyleBackColor = true;
            txtPort6.Location = new Point(146, 361);
            txtPort6.Name = "txtPort6";
            txtPort6.Size = new Size(71, 20);
            txtPort6.TabIndex = 232;
            txtPort4.Location = new Point(147, 119);
            txtPort4.Name = "txtPort4";
            txtPort4.Size = new Size(71, 20);
            txtPort4.TabIndex = 231;
            chkVersion3_6.AutoSize = true;
            chkVersion3_6.Location = new Point(447, 389);
            chkVersion3_6.Name = "chkVersion3_6";
            chkVersion3_6.Size = new Size(70, 17);
            chkVersion3_6.TabIndex = 30;
            chkVersion3_6.Text = "Version 3";
            chkVersion3_6.UseVisualStyleBackColor = true;
            chkVersion2_6.AutoSize = true;
            chkVersion2_6.Location = new Point(297, 389);
            chkVersion2_6.Name = "chkVersion2_6";
            chkVersion2_6.Size = new Size(70, 17);
            chkVersion2_6.TabIndex = 28;
            chkVersion2_6.Text = "Version 2";
            chkVersion2_6.UseVisualStyleBackColor = true;
            chkVersion1_6.AutoSize = true;
            chkVersion1_6.Location = new Point(147, 389);
            chkVersion1_6.Name = "chkVersion1_6";
            chkVersion1_6.Size = new Size(70, 17);
            chkVersion1_6.TabIndex = 26;
            chkVersion1_6.Text = "Version 1";
            chkVersion1_6.UseVisualStyleBackColor = true;
            chkVersion3_4.AutoSize = true;
            chkVersion3_4.Location = new Point(447, 147);
            chkVersion3_4.Name = "chkVersion3_4";
            chkVersion3_4.Size = new Size(70, 17);
            chkVersion3_4.TabIndex = 12;
            chkVersion3_4.Text = "Version 3";
            chkVersion3_4.UseVisualStyleBackColor = true;
            chkVersion2_4.AutoSize = true;
            chkVersion2_4.Location = new Point(297, 147);
            chkVersion2_4.Name = "chkVersion2_4";
            chkVersion2_4.Size = new Size(70, 17);
            chkVersion2_4.TabIndex = 10;
            chkVersion2_4.Text = "Version 2";
            chkVersion2_4.UseVisualStyleBackColor = true;
            chkVersion1_4.AutoSize = true;
            chkVersion1_4.Location = new Point(147, 147);
            chkVersion1_4.Name = "chkVersion1_4";
            chkVersion1_4.Size = new Size(70, 17);
            chkVersion1_4.TabIndex = 8;
            chkVersion1_4.Text = "Version 1";
            chkVersion1_4.UseVisualStyleBackColor = true;
            txtPort66.Location = new Point(670, 364);
            txtPort66.Mask = "99990";
            txtPort66.Name = "txtPort66";
            txtPort66.Size = new Size(60, 20);
            txtPort66.TabIndex = 24;
            txtPort400.Location = new Point(670, 123);
            txtPort400.Mask = "99990";
            txtPort400.Name = "txtPort400";
            txtPort400.Size = new Size(60, 20);
            txtPort400.TabIndex = 6;
            lblSnmpIp6.AutoSize = true;
            lblSnmpIp6.ForeColor = Color.Blue;
            lblSnmpIp6.Location = new Point(144, 267);
            lblSnmpIp6.Name = "lblSnmpIp6";
            lblSnmpIp6.Size = new Size(96, 13);
            lblSnmpIp6.TabIndex = 216;
            lblSnmpIp6.Text = "*txtSnmpServerIP6";
            lblContact6.Location = new Point(8, 442);
            lblContact6.Name = "lblContact6";
            lblContact6.Size = new Size(130, 20);
            lblContact6.TabIndex = 230;
            lblContact6.Text = "*txtSnmpServerContact";
            lblContact6.TextAlign = ContentAlignment.MiddleRight;
            lblObjectID6.Location = new Point(8, 416);
            lblObjectID6.Name = "lblObjectID6";
            lblObjectID6.Size = new Size(130, 20);
            lblObjectID6.TabIndex = 228;
            lblObjectID6.Text = "*txtSnmpServerObjectID";
            lblObjectID6.TextAlign = ContentAlignment.MiddleRight;
            lblVersion6.Location = new Point(8, 390);
            lblVersion6.Name = "lblVersion6";
            lblVersion6.Size = new Size(130, 20);
            lblVersion6.TabIndex = 226;
            lblVersion6.Text = "*txtSnmpServerVersion";
            lblVersion6.TextAlign = ContentAlignment.MiddleRight;
            lblPort6.Location = new Point(8, 364);
            lblPort6.Name = "lblPort6";
            lblPort6.Size = new Size(130, 20);
            lblPort6.TabIndex = 224;
            lblPort6.Text = "*txtSnmpServerPort";
            lblPort6.TextAlign = ContentAlignment.MiddleRight;
            lblLocation6.Location = new Point(8, 338);
            lblLocation6.Name = "lblLocation6";
            lblLocation6.Size = new Size(130, 20);
            lblLocation6.TabIndex = 222;
            lblLocation6.Text = "*txtSnmpServerLocation";
            lblLocation6.TextAlign = ContentAlignment.MiddleRight;
            txtContact6.Location = new Point(147, 439);
            txtContact6.Name = "txtContact6";
            txtContact6.Size = new Size(435, 20);
            txtContact6.TabIndex = 34;
            txtObjID6.Location = new Point(147, 413);
            txtObjID6.Name = "txtObjID6";
            txtObjID6.Size = new Size(435, 20);
            txtObjID6.TabIndex = 32;
            txtLocation6.Location = new Point(147, 335);
            txtLocation6.Name = "txtLocation6";
            txtLocation6.Size = new Size(435, 20);
            txtLocation6.TabIndex = 22;
            txtDescription6.Location = new Point(147, 309);
            txtDescription6.Name = "txtDescription6";
            txtDescription6.Size = new Size(435, 20);
            txtDescription6.TabIndex = 20;
            lbDescription6.Location = new Point(8, 312);
            lbDescription6.Name = "lbDescription6";
            lbDescription6.Size = new Size(130, 20);
            lbDescription6.TabIndex = 220;
            lbDescription6.Text = "*txtSnmpServerDescription";
            lbDescription6.TextAlign = ContentAlignment.MiddleRight;
            txtName6.Location = new Point(147, 283);
            txtName6.Name = "txtName6";
            txtName6.Size = new Size(435, 20);
            txtName6.TabIndex = 18;
            lblName6.Location = new Point(8, 286);
            lblName6.Name = "lblName6";
            lblName6.Size = new Size(130, 20);
            lblName6.TabIndex = 218;
            lblName6.Text = "*txtSnmpServerName";
            lblName6.TextAlign = ContentAlignment.MiddleRight;
            lblSnmpIp4.AutoSize = true;
            lblSnmpIp4.ForeColor = Color.FromArgb(0, 64, 0);
            lblSnmpIp4.Location = new Point(144, 25);
            lblSnmpIp4.Name = "lblSnmpIp4";
            lblSnmpIp4.Size = new Size(96, 13);
            lblSnmpIp4.TabIndex = 200;
            lblSnmpIp4.Text = "*txtSnmpServerIP4";
            lblContact4.Location = new Point(8, 200);
            lblContact4.Name = "lblContact4";
            lblContact4.Size = new Size(130, 20);
            lblContact4.TabIndex = 214;
            lblContact4.Text = "*txtSnmpServerContact";
            lblContact4.TextAlign = ContentAlignment.MiddleRight;
            lblObjectID4.Location = new Point(8, 174);
            lblObjectID4.Name = "lblObjectID4";
            lblObjectID4.Size = new Size(130, 20);
            lblObjectID4.TabIndex = 212;
            lblObjectID4.Text = "*txtSnmpServerObjectID";
            lblObjectID4.TextAlign = ContentAlignment.MiddleRight;
            lblVersion4.Location = new Point(8, 148);
            lblVersion4.Name = "lblVersion4";
            lblVersion4.Size = new Size(130, 20);
            lblVersion4.TabIndex = 210;
            lblVersion4.Text = "*txtSnmpServerVersion";
            lblVersion4.TextAlign = ContentAlignment.MiddleRight;
            lblPort4.Location = new Point(8, 122);
            lblPort4.Name = "lblPort4";
            lblPort4.Size = new Size(130, 20);
            lblPort4.TabIndex = 208;
            lblPort4.Text = "*txtSnmpServerPort";
            lblPort4.TextAlign = ContentAlignment.MiddleRight;
            lblLocation4.Location = new Point(8, 96);
            lblLocation4.Name = "lblLocation4";
            lblLocation4.Size = new Size(130, 20);
            lblLocation4.TabIndex = 206;
            lblLocation4.Text = "*txtSnmpServerLocation";
            lblLocation4.TextAlign = ContentAlignment.MiddleRight;
            txtContact4.Location = new Point(147, 197);
            txtContact4.Name = "txtContact4";
            txtContact4.Size = new Size(435, 20);
            txtContact4.TabIndex = 16;
            txtObjID4.Location = new Point(147, 171);
            txtObjID4.Name = "txtObjID4";
            txtObjID4.Size = new Size(435, 20);
            txtObjID4.TabIndex = 14;
            txtLocation4.Location = new Point(147, 93);
            txtLocation4.Name = "txtLocation4";
            txtLocation4.Size = new Size(435, 20);
            txtLocation4.TabIndex = 4;
            txtDescription4.Location = new Point(147, 67);
            txtDescription4.Name = "txtDescription4";
            txtDescription4.Size = new Size(435, 20);
            txtDescription4.TabIndex = 2;
            lbDescription4.Location = new Point(8, 70);
            lbDescription4.Name = "lbDescription4";
            lbDescription4.Size = new Size(130, 20);
            lbDescription4.TabIndex = 204;
            lbDescription4.Text = "*txtSnmpServerDescription";
            lbDescription4.TextAlign = ContentAlignment.MiddleRight;
            txtName4.BackColor = SystemColors.Window;
            txtName4.Location = new Point(147, 41);
            txtName4.Name = "txtName4";
            txtName4.Size = new Size(435, 20);
            txtName4.TabIndex = 0;
            lblName4.Location = new Point(8, 44);
            lblName4.Name = "lblName4";
            lblName4.Size = new Size(130, 20);
            lblName4.TabIndex = 202;
            lblName4.Text = "*txtSnmpServerName";
            lblName4.TextAlign = ContentAlignment.MiddleRight;
            tpUser.Controls.Add(scUser);
            tpUser.Location = new Point(4, 22);
            tpUser.Name = "tpUser";
            tpUser.Size = new Size(905, 506);
            tpUser.TabIndex = 0;
            tpUser.Text = "*SnmpConfUser";
            tpUser.UseVisualStyleBackColor = true;
            scUser.Dock = DockStyle.Fill;
            scUser.Location = new Point(0, 0);
            scUser.Name = "scUser";
            scUser.Panel1.Controls.Add(btnNewUser);
            scUser.Panel1.Controls.Add(btnCopyUser);
            scUser.Panel1.Controls.Add(dgvUser);
            scUser.Panel1.Controls.Add(btnDeleteUser);
            scUser.Panel2.Controls.Add(GroupBox1);
            scUser.Size = new Size(905, 506);
            scUser.SplitterDistance = 350;
            scUser.TabIndex = 0;
            GroupBox1.Controls.Add(txtLevel);
            GroupBox1.Controls.Add(cmdPrivMethod);
            GroupBox1.Controls.Add(cmbAuthMethod);
            GroupBox1.Controls.Add(lblDescription);
            GroupBox1.Controls.Add(lblLevel);
            GroupBox1.Controls.Add(lblPrivPassword);
            GroupBox1.Controls.Add(lblPrivMethod);
            GroupBox1.Controls.Add(lblAuthPassword);
            GroupBox1.Controls.Add(txtDescription);
            GroupBox1.Controls.Add(txtPrivPassword);
            GroupBox1.Controls.Add(txtAuthPassword);
            GroupBox1.Controls.Add(lblAuthMethod);
            GroupBox1.Controls.Add(txtUsername);
            GroupBox1.Controls.Add(lblUsername);
            GroupBox1.ForeColor = Color.Transparent;
            GroupBox1.Location = new Point(0, 0);
            GroupBox1.Margin = new Padding(0);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new Size(664, 500);
            GroupBox1.TabIndex = 313;
            GroupBox1.TabStop = false;
            txtLevel.Location = new Point(212, 234);
            txtLevel.Mask = "999999990";
            txtLevel.Name = "txtLevel";
            txtLevel.Size = new Size(71, 20);
            txtLevel.TabIndex = 325;
            txtLevel.Visible = false;
            cmdPrivMethod.FormattingEnabled = true;
            cmdPrivMethod.Items.AddRange(new object[] {
                "",
                "DES",
                "AES128",
                "AES192",
                "AES256",
                "TRIPLEDES"});
            cmdPrivMethod.Location = new Point(212, 127);
            cmdPrivMethod.Name = "cmdPrivMethod";
            cmdPrivMethod.Size = new Size(116, 21);
            cmdPrivMethod.TabIndex = 323;
            cmbAuthMethod.FormattingEnabled = true;
            cmbAuthMethod.Items.AddRange(new object[] {
                "",
                "SHA",
                "MD5"});
            cmbAuthMethod.Location = new Point(213, 74);
            cmbAuthMethod.Name = "cmbAuthMethod";
            cmbAuthMethod.Size = new Size(115, 21);
            cmbAuthMethod.TabIndex = 321;
            lblDescription.Location = new Point(6, 45);
            lblDescription.Name = "lblDescription";
            lblDescription.Size = new Size(200, 20);
            lblDescription.TabIndex = 319;
            lblDescription.Text = "*txtSnmpServerDescription";
            lblDescription.TextAlign = ContentAlignment.MiddleRight;
            lblLevel.Location = new Point(6, 233);
            lblLevel.Name = "lblLevel";
            lblLevel.Size = new Size(200, 20);
            lblLevel.TabIndex = 318;
            lblLevel.Text = "*txtSnmpServerLevel";
            lblLevel.TextAlign = ContentAlignment.MiddleRight;
            lblLevel.Visible = false;
            lblPrivPassword.Location = new Point(6, 152);
            lblPrivPassword.Name = "lblPrivPassword";
            lblPrivPassword.Size = new Size(200, 20);
            lblPrivPassword.TabIndex = 317;
            lblPrivPassword.Text = "*txtSnmpServerPrivPassword";
            lblPrivPassword.TextAlign = ContentAlignment.MiddleRight;
            lblPrivMethod.Location = new Point(6, 126);
            lblPrivMethod.Name = "lblPrivMethod";
            lblPrivMethod.Size = new Size(200, 20);
            lblPrivMethod.TabIndex = 316;
            lblPrivMethod.Text = "*txtSnmpServerPrivMethod";
            lblPrivMethod.TextAlign = ContentAlignment.MiddleRight;
            lblAuthPassword.Location = new Point(6, 100);
            lblAuthPassword.Name = "lblAuthPassword";
            lblAuthPassword.Size = new Size(200, 20);
            lblAuthPassword.TabIndex = 315;
            lblAuthPassword.Text = "*txtSnmpServerAuthPassword";
            lblAuthPassword.TextAlign = ContentAlignment.MiddleRight;
            txtDescription.Location = new Point(212, 46);
            txtDescription.Name = "txtDescription";
            txtDescription.Size = new Size(249, 20);
            txtDescription.TabIndex = 326;
            txtPrivPassword.Location = new Point(212, 153);
            txtPrivPassword.Name = "txtPrivPassword";
            txtPrivPassword.Size = new Size(249, 20);
            txtPrivPassword.TabIndex = 324;
            txtAuthPassword.Location = new Point(212, 101);
            txtAuthPassword.Name = "txtAuthPassword";
            txtAuthPassword.Size = new Size(249, 20);
            txtAuthPassword.TabIndex = 322;
            lblAuthMethod.Location = new Point(6, 74);
            lblAuthMethod.Name = "lblAuthMethod";
            lblAuthMethod.Size = new Size(200, 20);
            lblAuthMethod.TabIndex = 314;
            lblAuthMethod.Text = "*txtSnmpServerAuthMethod";
            lblAuthMethod.TextAlign = ContentAlignment.MiddleRight;
            txtUsername.Location = new Point(212, 17);
            txtUsername.Name = "txtUsername";
            txtUsername.Size = new Size(249, 20);
            txtUsername.TabIndex = 320;
            lblUsername.Location = new Point(6, 16);
            lblUsername.Name = "lblUsername";
            lblUsername.Size = new Size(200, 20);
            lblUsername.TabIndex = 313;
            lblUsername.Text = "*txtSnmpServerUserName";
            lblUsername.TextAlign = ContentAlignment.MiddleRight;
            tpVariablen.Controls.Add(scVariablen);
            tpVariablen.Location = new Point(4, 22);
            tpVariablen.Name = "tpVariablen";
            tpVariablen.Size = new Size(905, 506);
            tpVariablen.TabIndex = 1;
            tpVariablen.Text = "*SnmpConfVariables";
            tpVariablen.UseVisualStyleBackColor = true;
            scVariablen.Dock = DockStyle.Fill;
            scVariablen.Location = new Point(0, 0);
            scVariablen.Name = "scVariablen";
            scVariablen.Panel1.Controls.Add(btnSnmpConfNewVariable);
            scVariablen.Panel1.Controls.Add(btnSnmpConfCopyVariable);
            scVariablen.Panel1.Controls.Add(dgvVariablen);
            scVariablen.Panel1.Controls.Add(btnSnmpConfDeleteVariable);
            scVariablen.Panel2.Controls.Add(GroupBox2);
            scVariablen.Size = new Size(905, 506);
            scVariablen.SplitterDistance = 350;
            scVariablen.TabIndex = 1;
            btnSnmpConfNewVariable.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnSnmpConfNewVariable.Location = new Point(3, 401);
            btnSnmpConfNewVariable.Name = "btnSnmpConfNewVariable";
            btnSnmpConfNewVariable.Size = new Size(344, 30);
            btnSnmpConfNewVariable.TabIndex = 2;
            btnSnmpConfNewVariable.Text = "*btnSnmpConfNewVariable";
            btnSnmpConfNewVariable.UseVisualStyleBackColor = true;
            btnSnmpConfCopyVariable.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnSnmpConfCopyVariable.Location = new Point(3, 473);
            btnSnmpConfCopyVariable.Name = "btnSnmpConfCopyVariable";
            btnSnmpConfCopyVariable.Size = new Size(344, 30);
            btnSnmpConfCopyVariable.TabIndex = 6;
            btnSnmpConfCopyVariable.Text = "*btnSnmpConfCopyVariable";
            btnSnmpConfCopyVariable.UseVisualStyleBackColor = true;
            dgvVariablen.AllowUserToAddRows = false;
            dgvVariablen.AllowUserToDeleteRows = false;
            dgvVariablen.AllowUserToResizeColumns = false;
            dgvVariablen.AllowUserToResizeRows = false;
            dgvVariablen.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            dgvVariablen.BackgroundColor = Color.White;
            dgvVariablen.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvVariablen.Location = new Point(0, 0);
            dgvVariablen.MultiSelect = false;
            dgvVariablen.Name = "dgvVariablen";
            dgvVariablen.ReadOnly = true;
            dgvVariablen.RowHeadersVisible = false;
            dgvVariablen.RowHeadersWidth = 25;
            dgvVariablen.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            dgvVariablen.Size = new Size(347, 395);
            dgvVariablen.TabIndex = 0;
            btnSnmpConfDeleteVariable.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            btnSnmpConfDeleteVariable.Location = new Point(3, 437);
            btnSnmpConfDeleteVariable.Name = "btnSnmpConfDeleteVariable";
            btnSnmpConfDeleteVariable.Size = new Size(344, 30);
            btnSnmpConfDeleteVariable.TabIndex = 4;
            btnSnmpConfDeleteVariable.Text = "*btnSnmpConfDeleteVariable";
            btnSnmpConfDeleteVariable.UseVisualStyleBackColor = true;
            GroupBox2.Controls.Add(txtVarType);
            GroupBox2.Controls.Add(btnMIBGenerator);
            GroupBox2.Controls.Add(txtVarLevel);
            GroupBox2.Controls.Add(chkVarWriteable);
            GroupBox2.Controls.Add(lblVarDescription);
            GroupBox2.Controls.Add(lblVarLevel);
            GroupBox2.Controls.Add(lblVarPV);
            GroupBox2.Controls.Add(txtVarDescription);
            GroupBox2.Controls.Add(txtVarPV);
            GroupBox2.Controls.Add(txtVarOid);
            GroupBox2.Controls.Add(lblVarOid);
            GroupBox2.Controls.Add(txtVarName);
            GroupBox2.Controls.Add(lblVarName);
            GroupBox2.ForeColor = Color.Transparent;
            GroupBox2.Location = new Point(0, 0);
            GroupBox2.Margin = new Padding(0);
            GroupBox2.Name = "GroupBox2";
            GroupBox2.Size = new Size(664, 500);
            GroupBox2.TabIndex = 613;
            GroupBox2.TabStop = false;
            txtVarType.Enabled = false;
            txtVarType.Location = new Point(348, 96);
            txtVarType.Name = "txtVarType";
            txtVarType.Size = new Size(113, 20);
            txtVarType.TabIndex = 625;
            btnMIBGenerator.Location = new Point(284, 206);
            btnMIBGenerator.Name = "btnMIBGenerator";
            btnMIBGenerator.Size = new Size(177, 42);
            btnMIBGenerator.TabIndex = 624;
            btnMIBGenerator.Text = "*MiB_Generate";
            btnMIBGenerator.UseVisualStyleBackColor = true;
            txtVarLevel.Location = new Point(216, 228);
            txtVarLevel.Mask = "999999990";
            txtVarLevel.Name = "txtVarLevel";
            txtVarLevel.Size = new Size(62, 20);
            txtVarLevel.TabIndex = 617;
            txtVarLevel.Visible = false;
            chkVarWriteable.AutoSize = true;
            chkVarWriteable.Location = new Point(212, 135);
            chkVarWriteable.Name = "chkVarWriteable";
            chkVarWriteable.Size = new Size(129, 17);
            chkVarWriteable.TabIndex = 616;
            chkVarWriteable.Text = "*txtSnmpVarWriteable";
            chkVarWriteable.UseVisualStyleBackColor = true;
            lblVarDescription.Location = new Point(6, 42);
            lblVarDescription.Name = "lblVarDescription";
            lblVarDescription.Size = new Size(200, 20);
            lblVarDescription.TabIndex = 623;
            lblVarDescription.Text = "*txtSnmpVarDescription";
            lblVarDescription.TextAlign = ContentAlignment.MiddleRight;
            lblVarLevel.Location = new Point(6, 228);
            lblVarLevel.Name = "lblVarLevel";
            lblVarLevel.Size = new Size(200, 20);
            lblVarLevel.TabIndex = 622;
            lblVarLevel.Text = "*txtSnmpVarLevel";
            lblVarLevel.TextAlign = ContentAlignment.MiddleRight;
            lblVarLevel.Visible = false;
            lblVarPV.Location = new Point(6, 95);
            lblVarPV.Name = "lblVarPV";
            lblVarPV.Size = new Size(200, 20);
            lblVarPV.TabIndex = 621;
            lblVarPV.Text = "*txtSnmpVarPV";
            lblVarPV.TextAlign = ContentAlignment.MiddleRight;
            txtVarDescription.Location = new Point(212, 43);
            txtVarDescription.Name = "txtVarDescription";
            txtVarDescription.Size = new Size(249, 20);
            txtVarDescription.TabIndex = 618;
            txtVarPV.Location = new Point(212, 95);
            txtVarPV.Name = "txtVarPV";
            txtVarPV.Size = new Size(129, 20);
            txtVarPV.TabIndex = 615;
            txtVarOid.Location = new Point(212, 69);
            txtVarOid.Name = "txtVarOid";
            txtVarOid.Size = new Size(249, 20);
            txtVarOid.TabIndex = 614;
            lblVarOid.Location = new Point(6, 68);
            lblVarOid.Name = "lblVarOid";
            lblVarOid.Size = new Size(200, 20);
            lblVarOid.TabIndex = 620;
            lblVarOid.Text = "*txtSnmpVarOid";
            lblVarOid.TextAlign = ContentAlignment.MiddleRight;
            txtVarName.Location = new Point(212, 17);
            txtVarName.Name = "txtVarName";
            txtVarName.Size = new Size(249, 20);
            txtVarName.TabIndex = 613;
            lblVarName.Location = new Point(6, 16);
            lblVarName.Name = "lblVarName";
            lblVarName.Size = new Size(200, 20);
            lblVarName.TabIndex = 619;
            lblVarName.Text = "*txtSnmpVarName";
            lblVarName.TextAlign = ContentAlignment.MiddleRight;
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(937, 592);
            Controls.Add(tcSnmp);
            Controls.Add(btnOK);
            Controls.Add(btnClose);
            Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
            Name = "frmSnmpKonfigurator";
            Text = "*frmSnmpKonfigurator";
            ((ISupportInitialize)dgvUser).EndInit();
            tcSnmp.ResumeLayout(false);
            tpServer.ResumeLayout(false);
            tpServer.PerformLayout();
            tpUser.ResumeLayout(false);
            scUser.Panel1.ResumeLayout(false);
            scUser.Panel2.ResumeLayout(false);
            scUser.ResumeLayout(false);
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            tpVariablen.ResumeLayout(false);
            scVariablen.Panel1.ResumeLayout(false);
            scVariablen.Panel2.ResumeLayout(false);
            scVariablen.ResumeLayout(false);
            ((ISupportInitialize)dgvVariablen).EndInit();
            GroupBox2.ResumeLayout(false);
            GroupBox2.PerformLayout();
            ResumeLayout(false);
        }

        /// <summary>
        /// Like every event-bearing control property here, the setter detaches the handler from the
        /// control being replaced and attaches it to the new one. Assigning a control therefore
        /// moves its Click subscription rather than adding a second one.
        /// </summary>
        internal virtual Button btnOK
        {
            get { return _btnOK; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnOK_Click;
                // Skipped on the first assignment in InitializeComponent, when the field is still
                // null.
                if (_btnOK != null)
                    _btnOK.Click -= eventHandler;
                _btnOK = value;
                // A null value leaves no control and no handler attached.
                if (_btnOK != null)
                    _btnOK.Click += eventHandler;
            }
        }

        /// <summary>
        /// Same pattern. A click closes the form without writing anything through claClientSnmp.
        /// </summary>
        internal virtual Button btnClose
        {
            get { return _btnClose; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnClose_Click;
                if (_btnClose != null)
                    _btnClose.Click -= eventHandler;
                _btnClose = value;
                if (_btnClose != null)
                    _btnClose.Click += eventHandler;
            }
        }

        /// <summary>
        /// SelectionChanged and CellClick are moved together. Either event saves the fields of the
        /// user shown so far before showing another one.
        /// </summary>
        internal virtual DataGridView dgvUser
        {
            get { return _dgvUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler1 = dgvUser_SelectionChanged;
                DataGridViewCellEventHandler cellEventHandler = dgvUser_CellClick;
                if (_dgvUser != null)
                {
                    _dgvUser.SelectionChanged -= eventHandler1;
                    _dgvUser.CellClick -= cellEventHandler;
                }
                _dgvUser = value;
                if (_dgvUser != null)
                {
                    _dgvUser.SelectionChanged += eventHandler1;
                    _dgvUser.CellClick += cellEventHandler;
                }
            }
        }

        /// <summary>
        /// Wires tab changes to the resize routine, so each tab's group box is sized again when
        /// that tab is chosen.
        /// </summary>
        internal virtual TabControl tcSnmp
        {
            get { return _tcSnmp; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = tcSnmp_SelectedIndexChanged;
                if (_tcSnmp != null)
                    _tcSnmp.SelectedIndexChanged -= eventHandler;
                _tcSnmp = value;
                if (_tcSnmp != null)
                    _tcSnmp.SelectedIndexChanged += eventHandler;
            }
        }

        /// <summary>
        /// Properties without handlers only store the control. As on the others, the Synchronized
        /// attribute locks the form instance while the setter runs.
        /// </summary>
        internal virtual TabPage tpUser
        {
            get { return _tpUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _tpUser = value; }
        }

        internal virtual TabPage tpVariablen
        {
            get { return _tpVariablen; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _tpVariablen = value; }
        }

        internal virtual Button btnNewUser
        {
            get { return _btnNewUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnNewUser_Click;
                if (_btnNewUser != null)
                    _btnNewUser.Click -= eventHandler;
                _btnNewUser = value;
                if (_btnNewUser != null)
                    _btnNewUser.Click += eventHandler;
            }
        }

        internal virtual Button btnDeleteUser
        {
            get { return _btnDeleteUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnDeleteUser_Click;
                if (_btnDeleteUser != null)
                    _btnDeleteUser.Click -= eventHandler;
                _btnDeleteUser = value;
                if (_btnDeleteUser != null)
                    _btnDeleteUser.Click += eventHandler;
            }
        }

        internal virtual Button btnCopyUser
        {
            get { return _btnCopyUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCopyUser_Click;
                if (_btnCopyUser != null)
                    _btnCopyUser.Click -= eventHandler;
                _btnCopyUser = value;
                if (_btnCopyUser != null)
                    _btnCopyUser.Click += eventHandler;
            }
        }

        internal virtual TabPage tpServer
        {
            get { return _tpServer; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _tpServer = value; }
        }

        internal virtual TextBox txtName4
        {
            get { return _txtName4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtName4 = value; }
        }

        internal virtual Label lblName4
        {
            get { return _lblName4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblName4 = value; }
        }

        internal virtual Label lbDescription4
        {
            get { return _lbDescription4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lbDescription4 = value; }
        }

        internal virtual TextBox txtDescription4
        {
            get { return _txtDescription4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtDescription4 = value; }
        }

        internal virtual TextBox txtContact4
        {
            get { return _txtContact4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtContact4 = value; }
        }

        internal virtual TextBox txtObjID4
        {
            get { return _txtObjID4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtObjID4 = value; }
        }

        internal virtual TextBox txtLocation4
        {
            get { return _txtLocation4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtLocation4 = value; }
        }

        internal virtual Label lblLocation4
        {
            get { return _lblLocation4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblLocation4 = value; }
        }

        internal virtual Label lblVersion4
        {
            get { return _lblVersion4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVersion4 = value; }
        }

        internal virtual Label lblPort4
        {
            get { return _lblPort4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblPort4 = value; }
        }

        internal virtual Label lblContact4
        {
            get { return _lblContact4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblContact4 = value; }
        }

        internal virtual Label lblObjectID4
        {
            get { return _lblObjectID4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblObjectID4 = value; }
        }

        internal virtual SplitContainer scUser
        {
            get { return _scUser; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _scUser = value; }
        }

        internal virtual Label lblSnmpIp6
        {
            get { return _lblSnmpIp6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblSnmpIp6 = value; }
        }

        internal virtual Label lblContact6
        {
            get { return _lblContact6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblContact6 = value; }
        }

        internal virtual Label lblObjectID6
        {
            get { return _lblObjectID6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblObjectID6 = value; }
        }

        internal virtual Label lblVersion6
        {
            get { return _lblVersion6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVersion6 = value; }
        }

        internal virtual Label lblPort6
        {
            get { return _lblPort6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblPort6 = value; }
        }

        internal virtual Label lblLocation6
        {
            get { return _lblLocation6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblLocation6 = value; }
        }

        internal virtual TextBox txtContact6
        {
            get { return _txtContact6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtContact6 = value; }
        }

        internal virtual TextBox txtObjID6
        {
            get { return _txtObjID6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtObjID6 = value; }
        }

        internal virtual TextBox txtLocation6
        {
            get { return _txtLocation6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtLocation6 = value; }
        }

        internal virtual TextBox txtDescription6
        {
            get { return _txtDescription6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtDescription6 = value; }
        }

        internal virtual Label lbDescription6
        {
            get { return _lbDescription6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lbDescription6 = value; }
        }

        internal virtual TextBox txtName6
        {
            get { return _txtName6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtName6 = value; }
        }

        internal virtual Label lblName6
        {
            get { return _lblName6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblName6 = value; }
        }

        internal virtual Label lblSnmpIp4
        {
            get { return _lblSnmpIp4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblSnmpIp4 = value; }
        }

        internal virtual SplitContainer scVariablen
        {
            get { return _scVariablen; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _scVariablen = value; }
        }

        internal virtual Button btnSnmpConfNewVariable
        {
            get { return _btnSnmpConfNewVariable; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnSnmpConfNewVariable_Click;
                if (_btnSnmpConfNewVariable != null)
                    _btnSnmpConfNewVariable.Click -= eventHandler;
                _btnSnmpConfNewVariable = value;
                if (_btnSnmpConfNewVariable != null)
                    _btnSnmpConfNewVariable.Click += eventHandler;
            }
        }

        internal virtual Button btnSnmpConfCopyVariable
        {
            get { return _btnSnmpConfCopyVariable; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnSnmpConfCopyVariable_Click;
                if (_btnSnmpConfCopyVariable != null)
                    _btnSnmpConfCopyVariable.Click -= eventHandler;
                _btnSnmpConfCopyVariable = value;
                if (_btnSnmpConfCopyVariable != null)
                    _btnSnmpConfCopyVariable.Click += eventHandler;
            }
        }

        /// <summary>
        /// Mirrors dgvUser for variables: selection changes and clicks go through SaveVariData
        /// before ShowVari.
        /// </summary>
        internal virtual DataGridView dgvVariablen
        {
            get { return _dgvVariablen; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler1 = dgvVariablen_SelectionChanged;
                DataGridViewCellEventHandler cellEventHandler = dgvVariablen_CellClick;
                if (_dgvVariablen != null)
                {
                    _dgvVariablen.SelectionChanged -= eventHandler1;
                    _dgvVariablen.CellClick -= cellEventHandler;
                }
                _dgvVariablen = value;
                if (_dgvVariablen != null)
                {
                    _dgvVariablen.SelectionChanged += eventHandler1;
                    _dgvVariablen.CellClick += cellEventHandler;
                }
            }
        }

        internal virtual Button btnSnmpConfDeleteVariable
        {
            get { return _btnSnmpConfDeleteVariable; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnSnmpConfDeleteVariable_Click;
                if (_btnSnmpConfDeleteVariable != null)
                    _btnSnmpConfDeleteVariable.Click -= eventHandler;
                _btnSnmpConfDeleteVariable = value;
                if (_btnSnmpConfDeleteVariable != null)
                    _btnSnmpConfDeleteVariable.Click += eventHandler;
            }
        }

        /// <summary>
        /// Validating goes to txtPort4_Validating, which checks this masked box txtPort400 and not
        /// the plain TextBox txtPort4.
        /// </summary>
        internal virtual MaskedTextBox txtPort400
        {
            get { return _txtPort400; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                CancelEventHandler cancelEventHandler = txtPort4_Validating;
                if (_txtPort400 != null)
                    _txtPort400.Validating -= cancelEventHandler;
                _txtPort400 = value;
                if (_txtPort400 != null)
                    _txtPort400.Validating += cancelEventHandler;
            }
        }

        internal virtual CheckBox chkVersion2_4
        {
            get { return _chkVersion2_4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion2_4 = value; }
        }

        internal virtual CheckBox chkVersion1_4
        {
            get { return _chkVersion1_4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion1_4 = value; }
        }

        /// <summary>
        /// The same for IPv6: txtPort6_Validating checks txtPort66.
        /// </summary>
        internal virtual MaskedTextBox txtPort66
        {
            get { return _txtPort66; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                CancelEventHandler cancelEventHandler = txtPort6_Validating;
                if (_txtPort66 != null)
                    _txtPort66.Validating -= cancelEventHandler;
                _txtPort66 = value;
                if (_txtPort66 != null)
                    _txtPort66.Validating += cancelEventHandler;
            }
        }

        internal virtual CheckBox chkVersion3_4
        {
            get { return _chkVersion3_4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion3_4 = value; }
        }

        internal virtual CheckBox chkVersion3_6
        {
            get { return _chkVersion3_6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion3_6 = value; }
        }

        internal virtual CheckBox chkVersion2_6
        {
            get { return _chkVersion2_6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion2_6 = value; }
        }

        internal virtual CheckBox chkVersion1_6
        {
            get { return _chkVersion1_6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVersion1_6 = value; }
        }

        internal virtual TextBox txtPort4
        {
            get { return _txtPort4; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtPort4 = value; }
        }

        internal virtual TextBox txtPort6
        {
            get { return _txtPort6; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtPort6 = value; }
        }

        internal virtual GroupBox GroupBox1
        {
            get { return _GroupBox1; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _GroupBox1 = value; }
        }

        internal virtual MaskedTextBox txtLevel
        {
            get { return _txtLevel; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtLevel = value; }
        }

        internal virtual ComboBox cmdPrivMethod
        {
            get { return _cmdPrivMethod; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _cmdPrivMethod = value; }
        }

        internal virtual ComboBox cmbAuthMethod
        {
            get { return _cmbAuthMethod; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _cmbAuthMethod = value; }
        }

        internal virtual Label lblDescription
        {
            get { return _lblDescription; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblDescription = value; }
        }

        internal virtual Label lblLevel
        {
            get { return _lblLevel; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblLevel = value; }
        }

        internal virtual Label lblPrivPassword
        {
            get { return _lblPrivPassword; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblPrivPassword = value; }
        }

        internal virtual Label lblPrivMethod
        {
            get { return _lblPrivMethod; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblPrivMethod = value; }
        }

        internal virtual Label lblAuthPassword
        {
            get { return _lblAuthPassword; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblAuthPassword = value; }
        }

        internal virtual TextBox txtDescription
        {
            get { return _txtDescription; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtDescription = value; }
        }

        internal virtual TextBox txtPrivPassword
        {
            get { return _txtPrivPassword; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtPrivPassword = value; }
        }

        internal virtual TextBox txtAuthPassword
        {
            get { return _txtAuthPassword; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtAuthPassword = value; }
        }

        internal virtual Label lblAuthMethod
        {
            get { return _lblAuthMethod; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblAuthMethod = value; }
        }

        internal virtual TextBox txtUsername
        {
            get { return _txtUsername; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtUsername = value; }
        }

        internal virtual Label lblUsername
        {
            get { return _lblUsername; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblUsername = value; }
        }

        internal virtual GroupBox GroupBox2
        {
            get { return _GroupBox2; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _GroupBox2 = value; }
        }

        internal virtual TextBox txtVarType
        {
            get { return _txtVarType; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtVarType = value; }
        }

        /// <summary>
        /// A click runs the external generator. Load hides the button when the generator file
        /// cannot be found.
        /// </summary>
        internal virtual Button btnMIBGenerator
        {
            get { return _btnMIBGenerator; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnMIBGenerator_Click;
                if (_btnMIBGenerator != null)
                    _btnMIBGenerator.Click -= eventHandler;
                _btnMIBGenerator = value;
                if (_btnMIBGenerator != null)
                    _btnMIBGenerator.Click += eventHandler;
            }
        }

        internal virtual MaskedTextBox txtVarLevel
        {
            get { return _txtVarLevel; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtVarLevel = value; }
        }

        internal virtual CheckBox chkVarWriteable
        {
            get { return _chkVarWriteable; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _chkVarWriteable = value; }
        }

        internal virtual Label lblVarDescription
        {
            get { return _lblVarDescription; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVarDescription = value; }
        }

        internal virtual Label lblVarLevel
        {
            get { return _lblVarLevel; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVarLevel = value; }
        }

        internal virtual Label lblVarPV
        {
            get { return _lblVarPV; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVarPV = value; }
        }

        internal virtual TextBox txtVarDescription
        {
            get { return _txtVarDescription; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtVarDescription = value; }
        }

        /// <summary>
        /// Two ways to set the PV address: a click opens the picker dialog, and Enter parses the
        /// typed text. Both fill txtVarType from the project's variable type.
        /// </summary>
        internal virtual TextBox txtVarPV
        {
            get { return _txtVarPV; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = txtVarPV_Click;
                KeyPressEventHandler keyPressEventHandler = txtVarPV_KeyPress;
                if (_txtVarPV != null)
                {
                    _txtVarPV.Click -= eventHandler;
                    _txtVarPV.KeyPress -= keyPressEventHandler;
                }
                _txtVarPV = value;
                if (_txtVarPV != null)
                {
                    _txtVarPV.Click += eventHandler;
                    _txtVarPV.KeyPress += keyPressEventHandler;
                }
            }
        }

        internal virtual TextBox txtVarOid
        {
            get { return _txtVarOid; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtVarOid = value; }
        }

        internal virtual Label lblVarOid
        {
            get { return _lblVarOid; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVarOid = value; }
        }

        internal virtual TextBox txtVarName
        {
            get { return _txtVarName; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _txtVarName = value; }
        }

        internal virtual Label lblVarName
        {
            get { return _lblVarName; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _lblVarName = value; }
        }

        /// <summary>
        /// Trims the folder, turns backslashes into the platform separator and appends one if it is
        /// missing. For example, " data\snmp " becomes "data\snmp\" on Windows and "data/snmp/"
        /// where the separator is a slash. Call it before the form loads, because Load hands
        /// lstrPath to claClientSnmp. A null Path throws at Trim.
        /// </summary>
        public void SetPath(string Path)
        {
            lstrPath = Path.Trim().Replace('\\', System.IO.Path.DirectorySeparatorChar);
            // A path that already ends in a separator gets no second one; an empty path becomes
            // the separator alone.
            if (!lstrPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
                lstrPath += System.IO.Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// Stored as given and handed to claClientSnmp in Load, so, like SetPath, it only has an
        /// effect when called before the form is shown.
        /// </summary>
        public void SetTrennzeichen(string Trennzeichen)
        {
            lstrTrennzeichen = Trennzeichen;
        }

        /// <summary>
        /// Runs whenever the form closes, whether by OK, by Cancel or by the window frame, and
        /// saves the window state that Load restores with LoadFormState.
        /// </summary>
        private void frmSnmpKonfigurator_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// F1 passes this form and a fixed help id to GlobalFile.CallHelp.
        /// </summary>
        private void frmSnmpKonfigurator_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            GlobalFile.CallHelp(this, 20615);
        }

        /// <summary>
        /// The order matters. The language comes first, then the two tables. claClientSnmp gets its
        /// path and delimiter before ReadSnmpData. Only after reading are the server fields, the
        /// grids and the first user and variable filled. Form state, visibility checks and
        /// group-box sizes come last.
        /// </summary>
        private void frmSnmpKonfigurator_Load(object sender, EventArgs e)
        {
            try
            {
                // Translates the labels in the form, then the title and tab captions, whose
                // designer texts are language keys starting with an asterisk.
                GlobalFile.SetLanguageInForm(this);
                Text = GlobalFile.Language.GetString(Text);
                tpServer.Text = GlobalFile.Language.GetString(tpServer.Text);
                tpUser.Text = GlobalFile.Language.GetString(tpUser.Text);
                tpVariablen.Text = GlobalFile.Language.GetString(tpVariablen.Text);

                // ID is the primary key, so adding two rows with the same user number throws a
                // ConstraintException; the catch at the end of Load would swallow it and end the
                // load at that point.
                ldtUsers = new DataTable();
                ldtUsers.Columns.Add(new DataColumn("ID", typeof(int)));
                ldtUsers.Columns.Add(new DataColumn("Name", typeof(string)));
                ldtUsers.PrimaryKey = new DataColumn[] { ldtUsers.Columns["ID"] };

                dtVariables = new DataTable();
                dtVariables.Columns.Add(new DataColumn("ID", typeof(int)));
                dtVariables.Columns.Add(new DataColumn("Name", typeof(string)));
                dtVariables.Columns.Add(new DataColumn("OID", typeof(string)));
                dtVariables.Columns.Add(new DataColumn("sPV", typeof(string)));
                dtVariables.PrimaryKey = new DataColumn[] { dtVariables.Columns["ID"] };

                // A fresh client is made on each load. The path and delimiter must be set before
                // ReadSnmpData so that it reads from the right place.
                lclaClientSnmp = new claClientSnmp();
                lclaClientSnmp.SetPath(lstrPath);
                lclaClientSnmp.SetTrennzeichen(lstrTrennzeichen);
                lclaClientSnmp.ReadSnmpData();

                // Entry 1 fills the fields ending in 4. The switch shows the stored version mask;
                // for example, iVersion 6 checks versions 2 and 3 and clears 1. A value outside 0
                // to 7 leaves the boxes as the designer left them, all unchecked.
                if (lclaClientSnmp.GetServer().ContainsKey(1))
                {
                    txtName4.Text = lclaClientSnmp.GetServer()[1].strName;
                    txtDescription4.Text = lclaClientSnmp.GetServer()[1].strDescription;
                    txtLocation4.Text = lclaClientSnmp.GetServer()[1].strLocation;
                    // The stored port is shown as text in the masked box, which holds at most five
                    // digits.
                    txtPort400.Text = lclaClientSnmp.GetServer()[1].iPort.ToString();
                    switch (lclaClientSnmp.GetServer()[1].iVersion)
                    {
                        case 0:
                            chkVersion1_4.Checked = false;
                            chkVersion2_4.Checked = false;
                            chkVersion3_4.Checked = false;
                            break;
                        case 1:
                            chkVersion1_4.Checked = true;
                            chkVersion2_4.Checked = false;
                            chkVersion3_4.Checked = false;
                            break;
                        case 2:
                            chkVersion1_4.Checked = false;
                            chkVersion2_4.Checked = true;
                            chkVersion3_4.Checked = false;
                            break;
                        case 3:
                            chkVersion1_4.Checked = true;
                            chkVersion2_4.Checked = true;
                            chkVersion3_4.Checked = false;
                            break;
                        case 4:
                            chkVersion1_4.Checked = false;
                            chkVersion2_4.Checked = false;
                            chkVersion3_4.Checked = true;
                            break;
                        case 5:
                            chkVersion1_4.Checked = true;
                            chkVersion2_4.Checked = false;
                            chkVersion3_4.Checked = true;
                            break;
                        case 6:
                            chkVersion1_4.Checked = false;
                            chkVersion2_4.Checked = true;
                            chkVersion3_4.Checked = true;
                            break;
                        case 7:
                            chkVersion1_4.Checked = true;
                            chkVersion2_4.Checked = true;
                            chkVersion3_4.Checked = true;
                            break;
                    }
                    txtObjID4.Text = lclaClientSnmp.GetServer()[1].strObjectID;
                    txtContact4.Text = lclaClientSnmp.GetServer()[1].strContact;
                }
                else
                {
                    // Defaults used when there is no entry 1: the translated name, port 161 (the
                    // standard SNMP agent port) and all three versions on. ServerData saves those
                    // versions as mask 7.
                    txtName4.Text = GlobalFile.Language.GetString("*txtSnmpServerName4Init");
                    txtDescription4.Text = "";
                    txtLocation4.Text = "";
                    txtPort400.Text = "161";
                    chkVersion1_4.Checked = true;
                    chkVersion2_4.Checked = true;
                    chkVersion3_4.Checked = true;
                    txtObjID4.Text = "1.1";
                    txtContact4.Text = "";
                }

                // Entry 2 fills the IPv6 fields ending in 6 the same way, with its own mask
                // switch.
                if (lclaClientSnmp.GetServer().ContainsKey(2))
                {
                    txtName6.Text = lclaClientSnmp.GetServer()[2].strName;
                    txtDescription6.Text = lclaClientSnmp.GetServer()[2].strDescription;
                    txtLocation6.Text = lclaClientSnmp.GetServer()[2].strLocation;
                    txtPort66.Text = lclaClientSnmp.GetServer()[2].iPort.ToString();
                    switch (lclaClientSnmp.GetServer()[2].iVersion)
                    {
                        case 0:
                            chkVersion1_6.Checked = false;
                            chkVersion2_6.Checked = false;
                            chkVersion3_6.Checked = false;
                            break;
                        case 1:
                            chkVersion1_6.Checked = true;
                            chkVersion2_6.Checked = false;
                            chkVersion3_6.Checked = false;
                            break;
                        case 2:
                            chkVersion1_6.Checked = false;
                            chkVersion2_6.Checked = true;
                            chkVersion3_6.Checked = false;
                            break;
                        case 3:
                            chkVersion1_6.Checked = true;
                            chkVersion2_6.Checked = true;
                            chkVersion3_6.Checked = false;
                            break;
                        case 4:
                            chkVersion1_6.Checked = false;
                            chkVersion2_6.Checked = false;
                            chkVersion3_6.Checked = true;
                            break;
                        case 5:
                            chkVersion1_6.Checked = true;
                            chkVersion2_6.Checked = false;
                            chkVersion3_6.Checked = true;
                            break;
                        case 6:
                            chkVersion1_6.Checked = false;
                            chkVersion2_6.Checked = true;
                            chkVersion3_6.Checked = true;
                            break;
                        case 7:
                            chkVersion1_6.Checked = true;
                            chkVersion2_6.Checked = true;
                            chkVersion3_6.Checked = true;
                            break;
                    }
                    txtObjID6.Text = lclaClientSnmp.GetServer()[2].strObjectID;
                    txtContact6.Text = lclaClientSnmp.GetServer()[2].strContact;
                }
                else
                {
                    // The defaults for entry 2 differ from entry 1 only in the name key and the
                    // port, 1061.
                    txtName6.Text = GlobalFile.Language.GetString("*txtSnmpServerName6Init");
                    txtDescription6.Text = "";
                    txtLocation6.Text = "";
                    txtPort66.Text = "1061";
                    chkVersion1_6.Checked = true;
                    chkVersion2_6.Checked = true;
                    chkVersion3_6.Checked = true;
                    txtObjID6.Text = "1.1";
                    txtContact6.Text = "";
                }
                // Users are listed in the order they were read; their numbers may have gaps, e.g.
                // after a user was deleted.
                foreach (claClientSnmp.snmp_User user in lclaClientSnmp.GetUsers().Values)
                {
                    // ID holds user.nr, the key that ShowUser and SaveUserData use in GetUsers().
                    DataRow row = ldtUsers.NewRow();
                    row["ID"] = user.nr;
                    row["Name"] = user.Name;
                    ldtUsers.Rows.Add(row);
                }
                // Binding makes column 0 the ID and column 1 the name. The ID column is hidden but
                // is still read from Cells[0] whenever a row is chosen.
                dgvUser.DataSource = ldtUsers;
                dgvUser.Columns[0].Visible = false;
                dgvUser.Columns[1].HeaderCell.Value = GlobalFile.Language.GetString("*SnmpConfUser");
                // Leaves 50 pixels of the grid width free. The width is set only here and is not
                // recomputed on resize.
                dgvUser.Columns[1].Width = dgvUser.Width - 50;

                // iOldIdUser is still -1 while the grid binds and while CurrentCell is set, so any
                // SelectionChanged raised then has nothing to save or show. The explicit ShowUser
                // below fills the fields.
                if (dgvUser.RowCount > 0)
                {
                    dgvUser.CurrentCell = dgvUser.Rows[0].Cells[1];
                    // The first row's ID is read from its cell, so a list starting at user 2 shows
                    // user 2.
                    iOldIdUser = Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[dgvUser.CurrentCell.RowIndex].Cells[0].Value));
                    ShowUser(iOldIdUser);
                }

                // Variables are listed as users are, gaps in their numbers and all.
                foreach (claClientSnmp.snmp_variable variable in lclaClientSnmp.GetVariablen().Values)
                {
                    // The same for variables; nr is the key that ShowVari and SaveVariData use in
                    // GetVariablen().
                    DataRow row2 = dtVariables.NewRow();
                    row2["ID"] = variable.nr;
                    row2["Name"] = variable.Name;
                    row2["OID"] = variable.OID;
                    // "SPV" reaches the sPV column because DataTable column names are matched
                    // without regard to case when no exact match exists.
                    row2["SPV"] = variable.sPV;
                    dtVariables.Rows.Add(row2);
                }
                // The column order follows dtVariables: 0 is the hidden ID, 1 the name, 2 the OID
                // and 3 the sPV text. Each header comes from a language key.
                dgvVariablen.DataSource = dtVariables;
                dgvVariablen.Columns[0].Visible = false;
                dgvVariablen.Columns[1].HeaderCell.Value = GlobalFile.Language.GetString("*SnmpConfVariables");
                dgvVariablen.Columns[2].HeaderCell.Value = GlobalFile.Language.GetString("*txtSnmpServerObjectID");
                dgvVariablen.Columns[3].HeaderCell.Value = GlobalFile.Language.GetString("*txtSnmpVarType");

                // As for users, iOldIdVari stays -1 until the id is read below, so selection
                // events raised during binding do nothing.
                if (dgvVariablen.RowCount > 0)
                {
                    dgvVariablen.CurrentCell = dgvVariablen.Rows[0].Cells[1];
                    // As with users, the first row's ID is read from its cell.
                    iOldIdVari = Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[dgvVariablen.CurrentCell.RowIndex].Cells[0].Value));
                    ShowVari(iOldIdVari);
                }
                // Column widths are fitted to all cells only after the rows are in, so they cover
                // the loaded data.
                dgvVariablen.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
                // Restores the saved window state after the grids are filled and before the group
                // boxes are sized, so the sizing at the end uses the restored size.
                GlobalFile.LoadFormState(this, "");
                // The generator is looked for under the application folder. The button shows only
                // when that file exists, and btnMIBGenerator_Click checks again before starting
                // it.
                string strFilename = GlobalFile.AppPath + @"\Sonstiges_Setup\MibGenerator.exe";
                if (File.Exists(strFilename))
                    btnMIBGenerator.Visible = true;
                else
                    btnMIBGenerator.Visible = false;
                // Each detail group box is disabled while its grid is empty, so its fields cannot
                // be edited when no entry is selected.
                CheckListClients();
                CheckListVariablen();
                // Called with a null sender and null args, which the handler does not use.
                frmSnmpKonfigurator_Resize(null, null);
            }
            catch (Exception exception1)
            {
                // Any exception in Load is recorded and cleared. The form still opens with
                // whatever had been filled before the failure.
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Enables the variable fields only while dgvVariablen has rows. It runs after Load and
        /// after new, copy and delete.
        /// </summary>
        private void CheckListVariablen()
        {
            if (dgvVariablen != null && dgvVariablen.RowCount > 0)
                GroupBox2.Enabled = true;
            else
                GroupBox2.Enabled = false;
        }

        /// <summary>
        /// The same for the user fields and dgvUser.
        /// </summary>
        private void CheckListClients()
        {
            if (dgvUser != null && dgvUser.RowCount > 0)
                GroupBox1.Enabled = true;
            else
                GroupBox1.Enabled = false;
        }

        /// <summary>
        /// Closes without WriteSnmpData, so edits held in lclaClientSnmp are not written by this
        /// form. FormClosing still saves the window state.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Der Benutzer und die Variable, die gerade bearbeitet werden, gehen mit in die Dateien,
            // ebenso die Felder beider Server (Eintrag 1 IPv4, 2 IPv6).
            SaveUserData();
            // This save and the user save above run before WriteSnmpData so that the fields still
            // open on the user and variable tabs reach the dictionaries. Without them, the last
            // edit on each tab would not be written.
            SaveVariData();
            // Both server entries are rebuilt from their fields on every OK, including when Load
            // showed defaults because an entry was missing.
            lclaClientSnmp.GetServer()[1] = ServerData(txtPort400, chkVersion1_4, chkVersion2_4, chkVersion3_4, txtName4, txtDescription4, txtContact4, txtLocation4, txtObjID4);
            lclaClientSnmp.GetServer()[2] = ServerData(txtPort66, chkVersion1_6, chkVersion2_6, chkVersion3_6, txtName6, txtDescription6, txtContact6, txtLocation6, txtObjID6);
            // Writes all settings and then closes; FormClosing saves the window state.
            lclaClientSnmp.WriteSnmpData();
            Close();
        }

        /// <summary>
        /// One server entry from its fields. The versions go back into the bit mask that Load
        /// shows: bit 0 is version 1, bit 1 version 2 and bit 2 version 3.
        /// </summary>
        private claClientSnmp.snmp_Server ServerData(MaskedTextBox port, CheckBox version1, CheckBox version2, CheckBox version3, TextBox name, TextBox description, TextBox contact, TextBox location, TextBox objectID)
        {
            claClientSnmp.snmp_Server server = new claClientSnmp.snmp_Server();
            // Conversion.Val reads the leading number and returns 0 for empty text, so "161" gives
            // 161 and an empty box gives 0.
            server.iPort = (int)Math.Round(Conversion.Val(port.Text));
            // With versions 1 and 3 checked, iVersion is 1 + 4 = 5, the case Load shows as exactly
            // those two boxes.
            server.iVersion = (version1.Checked ? 1 : 0) + (version2.Checked ? 2 : 0) + (version3.Checked ? 4 : 0);
            // Each text field is trimmed before it is stored.
            server.strName = name.Text.Trim();
            server.strDescription = description.Text.Trim();
            server.strContact = contact.Text.Trim();
            server.strLocation = location.Text.Trim();
            server.strObjectID = objectID.Text.Trim();
            return server;
        }

        /// <summary>
        /// Loads user ID from GetUsers() into the fields. iOldIdUser is set first, so it names ID
        /// even if the lookup throws. The exception is then cleared, and the fields not yet reached
        /// keep what they held before.
        /// </summary>
        private void ShowUser(int ID)
        {
            try
            {
                iOldIdUser = ID;
                txtUsername.Text = lclaClientSnmp.GetUsers()[ID].Name;
                // Methods are upper-cased, so a stored "sha" matches the list item "SHA". Text
                // that is not in the list stays as plain combo text.
                cmbAuthMethod.Text = lclaClientSnmp.GetUsers()[ID].AuthMethod.ToUpper();
                txtAuthPassword.Text = lclaClientSnmp.GetUsers()[ID].PWAuthMethod;
                cmdPrivMethod.Text = lclaClientSnmp.GetUsers()[ID].PrivMethod.ToUpper();
                txtPrivPassword.Text = lclaClientSnmp.GetUsers()[ID].PWPrivMethod;
                // The level goes into the hidden txtLevel so that SaveUserData can write it back.
                txtLevel.Text = lclaClientSnmp.GetUsers()[ID].Level.ToString();
                txtDescription.Text = lclaClientSnmp.GetUsers()[ID].description;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Loads variable ID into the fields, setting iOldIdVari first just as ShowUser does.
        /// </summary>
        private void ShowVari(int ID)
        {
            try
            {
                iOldIdVari = ID;
                txtVarName.Text = lclaClientSnmp.GetVariablen()[ID].Name;
                txtVarOid.Text = lclaClientSnmp.GetVariablen()[ID].OID;
                txtVarType.Text = lclaClientSnmp.GetVariablen()[ID].sTyp;
                txtVarPV.Text = lclaClientSnmp.GetVariablen()[ID].sPV;
                checked
                {
                    // Any RW value other than 0 shows as writeable. SaveVariData writes back only
                    // 0 or 1, so a stored 2 is saved as 1.
                    if (lclaClientSnmp.GetVariablen()[ID].RW == 0)
                        chkVarWriteable.Checked = false;
                    else
                        chkVarWriteable.Checked = true;
                }
                txtVarLevel.Text = lclaClientSnmp.GetVariablen()[ID].Level.ToString();
                txtVarDescription.Text = lclaClientSnmp.GetVariablen()[ID].description;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Writes the user fields back into entry iOldIdUser and renames its grid row. If that
        /// number is not in GetUsers(), a new entry gets nr Count + 1; with three users that is 4.
        /// Any exception, such as no grid row for the ID, is cleared. By then the dictionary has
        /// already been updated.
        /// </summary>
        private void SaveUserData()
        {
            try
            {
                checked
                {
                    // -1 means no user is in the fields, as before Load shows one or right after a
                    // delete, so nothing is saved.
                    if (iOldIdUser > 0)
                    {
                        claClientSnmp.snmp_User snmp_User;
                        if (lclaClientSnmp.GetUsers().ContainsKey(iOldIdUser))
                        {
                            snmp_User = lclaClientSnmp.GetUsers()[iOldIdUser];
                            // The entry is taken out and added again at the end under the nr it
                            // carries, keeping one entry per number.
                            lclaClientSnmp.GetUsers().Remove(iOldIdUser);
                        }
                        else
                        {
                            snmp_User = new claClientSnmp.snmp_User();
                            snmp_User.nr = lclaClientSnmp.GetUsers().Count + 1;
                        }
                        snmp_User.Name = txtUsername.Text.Trim();
                        snmp_User.AuthMethod = cmbAuthMethod.Text.Trim();
                        snmp_User.PWAuthMethod = txtAuthPassword.Text.Trim();
                        snmp_User.PrivMethod = cmdPrivMethod.Text.Trim();
                        snmp_User.PWPrivMethod = txtPrivPassword.Text.Trim();
                        // An empty level is saved as 0. The mask limits the text to digits, so
                        // Convert.ToInt32 gets a number of up to nine digits.
                        if (txtLevel.Text.Trim().Length > 0)
                            snmp_User.Level = Convert.ToInt32(txtLevel.Text.Trim());
                        else
                            snmp_User.Level = 0;
                        snmp_User.description = txtDescription.Text.Trim();
                        lclaClientSnmp.GetUsers().Add(snmp_User.nr, snmp_User);
                        // Finds the grid row with a filter such as "ID = 4". Only Name is updated,
                        // since that is the only visible user column.
                        DataRow[] dataRowArray = ldtUsers.Select("ID = " + iOldIdUser.ToString());
                        dataRowArray[0]["Name"] = snmp_User.Name;
                    }
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Writes the variable fields back into entry iOldIdVari and refreshes its grid row,
        /// following the same steps as SaveUserData.
        /// </summary>
        private void SaveVariData()
        {
            try
            {
                checked
                {
                    if (iOldIdVari > 0)
                    {
                        claClientSnmp.snmp_variable snmp_variable;
                        if (lclaClientSnmp.GetVariablen().ContainsKey(iOldIdVari))
                        {
                            snmp_variable = lclaClientSnmp.GetVariablen()[iOldIdVari];
                            lclaClientSnmp.GetVariablen().Remove(iOldIdVari);
                        }
                        else
                        {
                            snmp_variable = new claClientSnmp.snmp_variable();
                            snmp_variable.nr = lclaClientSnmp.GetVariablen().Count + 1;
                        }
                        // The OID is stored as typed, without the Trim the other text fields get.
                        snmp_variable.Name = txtVarName.Text.Trim();
                        snmp_variable.OID = txtVarOid.Text;
                        // Maps the upper-cased type text to the numeric type. "integer32" becomes
                        // "INTEGER32" and 3, "WORD" is also 3, "STRING" is 6, and anything else,
                        // such as an empty field, is 0. The comparisons are exact, which is why
                        // the text is trimmed first.
                        string text = txtVarType.Text.Trim().ToUpper();
                        if (Operators.CompareString(text, "BIT", false) == 0)
                            snmp_variable.Typ = 1;
                        else if (Operators.CompareString(text, "BYTE", false) == 0)
                            snmp_variable.Typ = 2;
                        else if (Operators.CompareString(text, "INT", false) == 0 || Operators.CompareString(text, "INTEGER", false) == 0 || Operators.CompareString(text, "INTEGER32", false) == 0)
                            snmp_variable.Typ = 3;
                        else if (Operators.CompareString(text, "STRING", false) == 0)
                            snmp_variable.Typ = 6;
                        else if (Operators.CompareString(text, "WORD", false) == 0)
                            snmp_variable.Typ = 3;
                        else
                            snmp_variable.Typ = 0;
                        // The upper-cased text is kept as sTyp too; ShowVari shows this text, not
                        // the number.
                        snmp_variable.sTyp = txtVarType.Text.Trim().ToUpper();
                        snmp_variable.sPV = txtVarPV.Text.Trim();
                        // The PV address is recomputed from the text on every save, so a changed
                        // PV string also updates pv.
                        snmp_variable.pv = lclaClientSnmp.GetPV_Address(snmp_variable.sPV);
                        if (!chkVarWriteable.Checked)
                            snmp_variable.RW = 0;
                        else
                            snmp_variable.RW = 1;
                        // An empty level is saved as 0, as it is for users.
                        if (txtVarLevel.Text.Trim().Length > 0)
                            snmp_variable.Level = Convert.ToInt32(txtVarLevel.Text.Trim());
                        else
                            snmp_variable.Level = 0;
                        snmp_variable.description = txtVarDescription.Text.Trim();
                        lclaClientSnmp.GetVariablen().Add(snmp_variable.nr, snmp_variable);
                        // Only the Name, OID and sPV grid columns are refreshed; the type is not a
                        // grid column.
                        DataRow[] dataRowArray = dtVariables.Select("ID = " + iOldIdVari.ToString());
                        dataRowArray[0]["Name"] = snmp_variable.Name;
                        dataRowArray[0]["OID"] = snmp_variable.OID;
                        dataRowArray[0]["sPV"] = snmp_variable.sPV;
                    }
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Saves the current user. The clicked row is shown only when it is below the first row; a
        /// click on the first row or on the header (RowIndex -1) only saves.
        /// </summary>
        private void dgvUser_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            SaveUserData();
            if (e.RowIndex > 0)
                ShowUser(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[dgvUser.CurrentCell.RowIndex].Cells[0].Value)));
        }

        /// <summary>
        /// Saves the fields under the old number, then shows the row that is now current. The
        /// iOldIdUser check stops selection events from showing anything while no id is set, as
        /// during Load or right after a delete.
        /// </summary>
        private void dgvUser_SelectionChanged(object sender, EventArgs e)
        {
            SaveUserData();
            checked
            {
                if (iOldIdUser > 0 && dgvUser.CurrentCell != null)
                    ShowUser(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[dgvUser.CurrentCell.RowIndex].Cells[0].Value)));
            }
        }

        /// <summary>
        /// Same as for users: saves, then shows the clicked row only when it is below the first
        /// row.
        /// </summary>
        private void dgvVariablen_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            SaveVariData();
            if (e.RowIndex > 0)
                ShowVari(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[dgvVariablen.CurrentCell.RowIndex].Cells[0].Value)));
        }

        /// <summary>
        /// Same as for users, guarded by iOldIdVari.
        /// </summary>
        private void dgvVariablen_SelectionChanged(object sender, EventArgs e)
        {
            SaveVariData();
            checked
            {
                if (iOldIdVari > 0 && dgvVariablen.CurrentCell != null)
                    ShowVari(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[dgvVariablen.CurrentCell.RowIndex].Cells[0].Value)));
            }
        }

        /// <summary>
        /// Rejects text that is not a whole number from 0 to 65535. The mask allows up to 99999, so
        /// 70000 passes the mask but fails here, and an empty box fails TryParse. Setting e.Cancel
        /// keeps the focus in the box until the value is valid.
        /// </summary>
        private void txtPort4_Validating(object sender, CancelEventArgs e)
        {
            bool invalid = false;
            checked
            {
                int port;
                if (!int.TryParse(txtPort400.Text, out port) || port < 0 || port > 65535)
                {
                    invalid = true;
                    Interaction.MsgBox(GlobalFile.Language.GetString("*txtSnmpServerPortError"));
                }
                e.Cancel = invalid;
            }
        }

        /// <summary>
        /// The same check for the IPv6 port in txtPort66.
        /// </summary>
        private void txtPort6_Validating(object sender, CancelEventArgs e)
        {
            bool invalid = false;
            checked
            {
                int port;
                if (!int.TryParse(txtPort66.Text, out port) || port < 0 || port > 65535)
                {
                    invalid = true;
                    Interaction.MsgBox(GlobalFile.Language.GetString("*txtSnmpServerPortError"));
                }
                e.Cancel = invalid;
            }
        }

        /// <summary>
        /// The level is reset to "0" here but to "" for users; both are stored as 0 on save.
        /// </summary>
        private void ClearAllVariFields()
        {
            txtVarName.Text = "";
            txtVarOid.Text = "";
            txtVarType.Text = "";
            txtVarPV.Text = "";
            chkVarWriteable.Checked = false;
            txtVarLevel.Text = "0";
            txtVarDescription.Text = "";
        }

        /// <summary>
        /// Saves the shown variable, then creates an empty entry under GetNewVariID(), adds it to
        /// GetVariablen() and dtVariables, and selects it. iOldIdVari is set to the new number
        /// before the row is selected, so saves raised by the selection go into the new entry, not
        /// the previous one.
        /// </summary>
        private void btnSnmpConfNewVariable_Click(object sender, EventArgs e)
        {
            SaveVariData();
            ClearAllVariFields();
            iOldIdVari = lclaClientSnmp.GetNewVariID();
            claClientSnmp.snmp_variable snmp_variable;
            snmp_variable = new claClientSnmp.snmp_variable();
            snmp_variable.nr = iOldIdVari;
            snmp_variable.Name = "";
            snmp_variable.OID = "";
            snmp_variable.Typ = 0;
            snmp_variable.sTyp = "";
            snmp_variable.sPV = "";
            snmp_variable.pv = new claClientSnmp.PVADR();
            snmp_variable.RW = 0;
            snmp_variable.Level = 0;
            snmp_variable.description = "";
            // The entry is in GetVariablen() before its grid row exists, so a SaveVariData raised
            // by adding the row finds the key.
            lclaClientSnmp.GetVariablen().Add(snmp_variable.nr, snmp_variable);
            DataRow dataRow = dtVariables.NewRow();
            dataRow["ID"] = iOldIdVari;
            dataRow["Name"] = "";
            dataRow["OID"] = "";
            dataRow["sPV"] = "";
            dtVariables.Rows.Add(dataRow);
            checked
            {
                // Scans the grid for the new ID rather than taking the last row to be the new one.
                int lastRow = dgvVariablen.RowCount - 1;
                for (int i = 0; i <= lastRow; i++)
                {
                    if (Convert.ToInt32(dgvVariablen.Rows[i].Cells[0].Value.ToString()) == iOldIdVari)
                    {
                        dgvVariablen.CurrentCell = dgvVariablen.Rows[i].Cells[1];
                        ShowVari(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[i].Cells[0].Value)));
                        break;
                    }
                }
                // Set after ShowVari, so this starting PV text is only in the field. It reaches
                // the entry on the next SaveVariData.
                txtVarPV.Text = "0/0/0/0";
                txtVarName.Focus();
                CheckListVariablen();
            }
        }

        /// <summary>
        /// After a Yes, removes the current variable from GetVariablen() and from the grid, then
        /// shows the first remaining one. iOldIdVari becomes -1 before the row is removed, so
        /// selection events raised by the removal save nothing into the removed number. If the key
        /// is not in the dictionary, the row stays and only the fields are cleared.
        /// </summary>
        private void btnSnmpConfDeleteVariable_Click(object sender, EventArgs e)
        {
            checked
            {
                if (dgvVariablen.RowCount > 0 && Interaction.MsgBox(GlobalFile.Language.GetString("*btnSnmpConfDeleteVariable") + "?", MsgBoxStyle.YesNo, GlobalFile.Language.GetString("*Delete")) == MsgBoxResult.Yes)
                {
                    // The key comes from the hidden ID cell of the current row, not from
                    // iOldIdVari.
                    int key = Convert.ToInt32(dgvVariablen.CurrentRow.Cells[0].Value.ToString());
                    if (lclaClientSnmp.GetVariablen().ContainsKey(key))
                    {
                        lclaClientSnmp.GetVariablen().Remove(key);
                        iOldIdVari = -1;
                        dgvVariablen.Rows.Remove(dgvVariablen.CurrentRow);
                    }
                    ClearAllVariFields();
                    if (dgvVariablen.RowCount > 0)
                    {
                        // Row 0 is shown explicitly because iOldIdVari is -1 and
                        // dgvVariablen_SelectionChanged would show nothing.
                        dgvVariablen.Rows[0].Selected = true;
                        ShowVari(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[0].Cells[0].Value)));
                    }
                }
                CheckListVariablen();
            }
        }

        /// <summary>
        /// Copies the current variable into a new entry numbered by GetNewVariID(). The new name is
        /// the old name, the translated "*New" text, a space and iNewCount; with the counter at 1,
        /// the copy's name ends in " 1". The other fields are taken from the source entry.
        /// </summary>
        private void btnSnmpConfCopyVariable_Click(object sender, EventArgs e)
        {
            checked
            {
                if (dgvVariablen.RowCount > 0)
                {
                    int key = Convert.ToInt32(dgvVariablen.CurrentRow.Cells[0].Value.ToString());
                    // Runs before the source entry is read, so the copy includes edits still in
                    // the fields.
                    SaveVariData();
                    claClientSnmp.snmp_variable snmp_variable = lclaClientSnmp.GetVariablen()[key];
                    claClientSnmp.snmp_variable snmp_variable2 = new claClientSnmp.snmp_variable();
                    snmp_variable2.nr = lclaClientSnmp.GetNewVariID();
                    snmp_variable2.Name = snmp_variable.Name + GlobalFile.Language.GetString("*New") + " " + iNewCount.ToString();
                    snmp_variable2.OID = snmp_variable.OID;
                    snmp_variable2.Typ = snmp_variable.Typ;
                    snmp_variable2.sTyp = snmp_variable.sTyp;
                    snmp_variable2.sPV = snmp_variable.sPV;
                    snmp_variable2.pv = snmp_variable.pv;
                    snmp_variable2.RW = snmp_variable.RW;
                    snmp_variable2.Level = snmp_variable.Level;
                    snmp_variable2.description = snmp_variable.description;
                    // Added to the dictionary before its grid row, as in the new-variable handler.
                    lclaClientSnmp.GetVariablen().Add(snmp_variable2.nr, snmp_variable2);
                    DataRow dataRow = dtVariables.NewRow();
                    dataRow["ID"] = snmp_variable2.nr;
                    dataRow["Name"] = snmp_variable2.Name;
                    dataRow["OID"] = snmp_variable2.OID;
                    dataRow["sPV"] = snmp_variable2.sPV;
                    dtVariables.Rows.Add(dataRow);
                    iNewCount++;
                    int lastRow = dgvVariablen.RowCount - 1;
                    // Selecting the copy can raise SelectionChanged, which saves the source's
                    // fields again under iOldIdVari before ShowVari switches to the copy.
                    for (int i = 0; i <= lastRow; i++)
                    {
                        if (Convert.ToInt32(dgvVariablen.Rows[i].Cells[0].Value.ToString()) == snmp_variable2.nr)
                        {
                            dgvVariablen.CurrentCell = dgvVariablen.Rows[i].Cells[1];
                            ShowVari(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvVariablen.Rows[i].Cells[0].Value)));
                            break;
                        }
                    }
                    txtVarName.Focus();
                }
                CheckListVariablen();
            }
        }

        /// <summary>
        /// Blanks the user fields; the empty txtLevel is stored as 0 by SaveUserData.
        /// </summary>
        private void ClearAllUserFields()
        {
            txtUsername.Text = "";
            cmbAuthMethod.Text = "";
            txtAuthPassword.Text = "";
            cmdPrivMethod.Text = "";
            txtPrivPassword.Text = "";
            txtLevel.Text = "";
            txtDescription.Text = "";
        }

        /// <summary>
        /// Saves the shown user, then adds a user numbered by GetNewUserID() and named "User_" plus
        /// that number, for example "User_5", to GetUsers() and ldtUsers, and selects it.
        /// iOldIdUser is set to the new number first, so saves raised by the selection go into the
        /// new entry.
        /// </summary>
        private void btnNewUser_Click(object sender, EventArgs e)
        {
            try
            {
                SaveUserData();
                ClearAllUserFields();
                iOldIdUser = lclaClientSnmp.GetNewUserID();
                claClientSnmp.snmp_User snmp_User;
                snmp_User = new claClientSnmp.snmp_User();
                snmp_User.nr = iOldIdUser;
                snmp_User.Name = "User_" + snmp_User.nr.ToString();
                snmp_User.AuthMethod = "";
                snmp_User.PWAuthMethod = "";
                snmp_User.PrivMethod = "";
                snmp_User.PWPrivMethod = "";
                snmp_User.Level = 0;
                snmp_User.description = "";
                // In the dictionary before its grid row, so a SaveUserData raised by adding the
                // row finds the key.
                lclaClientSnmp.GetUsers().Add(snmp_User.nr, snmp_User);
                DataRow dataRow = ldtUsers.NewRow();
                dataRow["ID"] = iOldIdUser;
                dataRow["Name"] = snmp_User.Name;
                ldtUsers.Rows.Add(dataRow);
                checked
                {
                    int lastRow = dgvUser.RowCount - 1;
                    for (int i = 0; i <= lastRow; i++)
                    {
                        if (Convert.ToInt32(dgvUser.Rows[i].Cells[0].Value.ToString()) == iOldIdUser)
                        {
                            dgvUser.CurrentCell = dgvUser.Rows[i].Cells[1];
                            ShowUser(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[i].Cells[0].Value)));
                            break;
                        }
                    }
                    // Puts the generated name into the field after ShowUser. The next SaveUserData
                    // stores it even if a selection event has already saved the cleared fields
                    // into the new entry.
                    txtUsername.Text = snmp_User.Name;
                    txtUsername.Focus();
                    CheckListClients();
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Follows the variable delete: confirm, set iOldIdUser to -1, remove the user from
        /// GetUsers() and the grid, clear the fields, then show the first remaining user.
        /// </summary>
        private void btnDeleteUser_Click(object sender, EventArgs e)
        {
            try
            {
                checked
                {
                    if (dgvUser.RowCount > 0 && Interaction.MsgBox(GlobalFile.Language.GetString("*btnSnmpConfDeleteUser") + "?", MsgBoxStyle.YesNo, GlobalFile.Language.GetString("*Delete")) == MsgBoxResult.Yes)
                    {
                        int key = Convert.ToInt32(dgvUser.CurrentRow.Cells[0].Value.ToString());
                        if (lclaClientSnmp.GetUsers().ContainsKey(key))
                        {
                            lclaClientSnmp.GetUsers().Remove(key);
                            iOldIdUser = -1;
                            dgvUser.Rows.Remove(dgvUser.CurrentRow);
                        }
                        ClearAllUserFields();
                        if (dgvUser.RowCount > 0)
                        {
                            // Shown explicitly because iOldIdUser is -1 and
                            // dgvUser_SelectionChanged would show nothing.
                            dgvUser.Rows[0].Selected = true;
                            ShowUser(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[0].Cells[0].Value)));
                        }
                    }
                    CheckListClients();
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Copies the current user the way variables are copied. SaveUserData runs first, the name
        /// suffix comes from the shared iNewCount, and the methods, both passwords, level and
        /// description are taken over.
        /// </summary>
        private void btnCopyUser_Click(object sender, EventArgs e)
        {
            try
            {
                checked
                {
                    if (dgvUser.RowCount > 0)
                    {
                        int key = Convert.ToInt32(dgvUser.CurrentRow.Cells[0].Value.ToString());
                        SaveUserData();
                        claClientSnmp.snmp_User snmp_User = lclaClientSnmp.GetUsers()[key];
                        claClientSnmp.snmp_User snmp_User2 = new claClientSnmp.snmp_User();
                        snmp_User2.nr = lclaClientSnmp.GetNewUserID();
                        snmp_User2.Name = snmp_User.Name + GlobalFile.Language.GetString("*New") + " " + iNewCount.ToString();
                        snmp_User2.AuthMethod = snmp_User.AuthMethod;
                        snmp_User2.PWAuthMethod = snmp_User.PWAuthMethod;
                        snmp_User2.PrivMethod = snmp_User.PrivMethod;
                        snmp_User2.PWPrivMethod = snmp_User.PWPrivMethod;
                        snmp_User2.Level = snmp_User.Level;
                        snmp_User2.description = snmp_User.description;
                        lclaClientSnmp.GetUsers().Add(snmp_User2.nr, snmp_User2);
                        DataRow dataRow = ldtUsers.NewRow();
                        dataRow["ID"] = snmp_User2.nr;
                        dataRow["Name"] = snmp_User2.Name;
                        ldtUsers.Rows.Add(dataRow);
                        // Raised after each copy so the next copy of either kind gets the next
                        // suffix.
                        iNewCount++;
                        int lastRow = dgvUser.RowCount - 1;
                        for (int i = 0; i <= lastRow; i++)
                        {
                            if (Convert.ToInt32(dgvUser.Rows[i].Cells[0].Value.ToString()) == snmp_User2.nr)
                            {
                                dgvUser.CurrentCell = dgvUser.Rows[i].Cells[1];
                                ShowUser(Convert.ToInt32(RuntimeHelpers.GetObjectValue(dgvUser.Rows[i].Cells[0].Value)));
                                break;
                            }
                        }
                        txtUsername.Focus();
                        CheckListClients();
                    }
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Runs the external MIB generator on the project's SNMP variable file. Nothing happens
        /// when that file is missing or is 80 bytes or shorter; a missing generator gets a message.
        /// The quoted file path is put on the clipboard and passed as the argument, and the
        /// generator starts with a hidden window.
        /// </summary>
        private void btnMIBGenerator_Click(object sender, EventArgs e)
        {
            checked
            {
                try
                {
                    // The same path that Load checks, built with a backslash.
                    string strFilename = GlobalFile.AppPath + @"\Sonstiges_Setup\MibGenerator.exe";
                    if (File.Exists(strFilename))
                    {
                        string strFilename2 = Path.Combine(GlobalFile.glbProject.Path, "Dotnet\\SNMP_VARS.CSV");
                        if (File.Exists(strFilename2))
                        {
                            FileInfo fileInfo = new FileInfo(strFilename2);
                            if (fileInfo.Length > 80L)
                            {
                                string text = "\"" + strFilename2 + "\"";
                                Clipboard.SetText(text);
                                Process process = new Process();
                                process.StartInfo.FileName = strFilename;
                                process.StartInfo.Arguments = text;
                                process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                                // Waits on the UI thread, counting changes of DateTime.Now.Second.
                                // After the 21st change, roughly 20 to 21 seconds, it reports a
                                // timeout, kills the process and returns without the done message.
                                int secondsWaited = 0;
                                try
                                {
                                    process.Start();
                                    int second = DateTime.Now.Second;
                                    while (!process.HasExited)
                                    {
                                        // Sleeps 1 ms on each pass so the loop does not spin at
                                        // full speed. The form cannot repaint or take input while
                                        // it waits.
                                        Thread.Sleep(1);
                                        if (DateTime.Now.Second != second)
                                        {
                                            secondsWaited++;
                                            second = DateTime.Now.Second;
                                            if (secondsWaited > 20)
                                            {
                                                Interaction.MsgBox("Error Timeout in \r\n" + strFilename + "\r\n" + text);
                                                try
                                                {
                                                    process.Kill();
                                                }
                                                catch (Exception exception1)
                                                {
                                                    ProjectData.SetProjectError(exception1);
                                                    ProjectData.ClearProjectError();
                                                }
                                                return;
                                            }
                                        }
                                    }
                                }
                                catch (Exception exception2)
                                {
                                    ProjectData.SetProjectError(exception2);
                                    ProjectData.ClearProjectError();
                                }
                                // Shown also when starting or waiting threw, because that catch
                                // only clears the error.
                                Interaction.MsgBox("MIB GENERATOR DONE:\r\n\r\n" + text, MsgBoxStyle.Information);
                            }
                        }
                    }
                    else
                        Interaction.MsgBox("MIB GENERATOR NOT FOUND: \r\n" + strFilename, MsgBoxStyle.Critical);
                }
                catch (Exception exception3)
                {
                    // Other errors, such as a failing project path, are shown with the full
                    // exception text.
                    ProjectData.SetProjectError(exception3);
                    Interaction.MsgBox("ERROR \r\n" + exception3.ToString());
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Opens the PV picker. On OK it sets txtVarType and the bit count from the chosen
        /// variable's VariablenTyp, then writes the PV as text. Types 3 and 7 and unknown types
        /// give INT with 16 bits, and type 4 gives INT with 32.
        /// </summary>
        private void txtVarPV_Click(object sender, EventArgs e)
        {
            try
            {
                frmVDFGruppe frmVDFGruppe = new frmVDFGruppe(new PVRestrictions(OffsetMode.free, BitCountMode.PV_Only, SpecialSelectionMode.None), 1);
                if (frmVDFGruppe.ShowDialog() == DialogResult.OK)
                {
                    switch (GlobalFile.glbProject.VDF[frmVDFGruppe.ActualPV.GR, frmVDFGruppe.ActualPV.PV].VariablenTyp)
                    {
                        case 1:
                            txtVarType.Text = "BIT";
                            frmVDFGruppe.ActualPV.BitAnzahl = 1;
                            break;
                        case 2:
                            txtVarType.Text = "BYTE";
                            frmVDFGruppe.ActualPV.BitAnzahl = 8;
                            break;
                        case 3:
                        case 7:
                            txtVarType.Text = "INT";
                            frmVDFGruppe.ActualPV.BitAnzahl = 16;
                            break;
                        case 4:
                            txtVarType.Text = "INT";
                            frmVDFGruppe.ActualPV.BitAnzahl = 32;
                            break;
                        case 6:
                            txtVarType.Text = "STRING";
                            // A string gets (Anzahl + 1) * 16 bits; Anzahl 9 gives 160. A result
                            // above 32767 overflows the checked short cast. The exception is
                            // cleared, txtVarType already shows STRING, and the PV text is left as
                            // it was.
                            frmVDFGruppe.ActualPV.BitAnzahl = checked((short)((GlobalFile.glbProject.VDF[frmVDFGruppe.ActualPV.GR, frmVDFGruppe.ActualPV.PV].Anzahl + 1) * 16));
                            break;
                        default:
                            txtVarType.Text = "INT";
                            frmVDFGruppe.ActualPV.BitAnzahl = 16;
                            break;
                    }
                    // Reached only after OK and a successful type match; the field then holds the
                    // text form of the chosen PV, which SaveVariData turns back into an address.
                    txtVarPV.Text = GlobalFile.MakeStringFromPV(frmVDFGruppe.ActualPV);
                }
                frmVDFGruppe = null;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// On Enter, parses the typed PV text and sets only txtVarType, using the same mapping as
        /// the picker; no bit count is set here. If parsing or the lookup throws, the error is
        /// cleared and the type field stays as it was.
        /// </summary>
        private void txtVarPV_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                // The carriage return compared here is the KeyChar the Enter key produces.
                if (Operators.CompareString(Conversions.ToString(e.KeyChar), "\r", false) == 0)
                {
                    PVADR pVADR = GlobalFile.MakePVFromString(txtVarPV.Text);
                    switch (GlobalFile.glbProject.VDF[pVADR.GR, pVADR.PV].VariablenTyp)
                    {
                        case 1:
                            txtVarType.Text = "BIT";
                            break;
                        case 2:
                            txtVarType.Text = "BYTE";
                            break;
                        case 3:
                        case 7:
                            txtVarType.Text = "INT";
                            break;
                        case 4:
                            txtVarType.Text = "INT";
                            break;
                        case 6:
                            txtVarType.Text = "STRING";
                            break;
                        default:
                            txtVarType.Text = "INT";
                            break;
                    }
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Keeps each detail group box 5 pixels narrower and shorter than its split panel. It runs
        /// on resize, at the end of Load and on each tab change.
        /// </summary>
        private void frmSnmpKonfigurator_Resize(object sender, EventArgs e)
        {
            checked
            {
                GroupBox1.Width = scUser.Panel2.Width - 5;
                GroupBox1.Height = scUser.Panel2.Height - 5;
                GroupBox2.Width = scVariablen.Panel2.Width - 5;
                GroupBox2.Height = scVariablen.Panel2.Height - 5;
            }
        }

        /// <summary>
        /// Sizes the group boxes again whenever another tab is chosen.
        /// </summary>
        private void tcSnmp_SelectedIndexChanged(object sender, EventArgs e)
        {
            frmSnmpKonfigurator_Resize(null, null);
        }
    }
}
