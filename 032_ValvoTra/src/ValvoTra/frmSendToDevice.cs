namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmSendToDevice : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox _grpOptions;
		private System.Windows.Forms.RadioButton _rdbAll;
		private System.Windows.Forms.RadioButton _rdbProjectFilesOnly;
		private System.Windows.Forms.Button _btnSend;
		private System.Windows.Forms.GroupBox _grpDetails;
		private System.Windows.Forms.TabControl _tabMethod;
		private System.Windows.Forms.TabPage _tabOtherDevice;
		private System.Windows.Forms.GroupBox _grpChooseDir;
		private System.Windows.Forms.Button _btnChooseDir;
		private System.Windows.Forms.TextBox _txtOtherFolder;
		private System.Windows.Forms.TabPage _tabFTP;
		private System.Windows.Forms.GroupBox _GroupBox3;
		private System.Windows.Forms.TextBox _TextBox_FTP_PASS;
		private System.Windows.Forms.GroupBox _GroupBox2;
		private System.Windows.Forms.GroupBox _GroupBox1;
		private System.Windows.Forms.CheckBox _ChkOldProjects;
		private System.Windows.Forms.GroupBox _GroupBox4;
		private System.Windows.Forms.CheckBox _ChkOverwrite;
		private System.Windows.Forms.CheckBox _chkStartCALROZO;
		private System.Windows.Forms.Button _Button3;
		private System.Windows.Forms.ComboBox _cmbFTP_Server;
		private System.Windows.Forms.ComboBox _cmbFTP_Port;
		private System.Windows.Forms.ComboBox _cmbFTP_User;
		private System.Windows.Forms.Button _btnKillCALROZO;
		private System.Windows.Forms.Button _btnStartCALROZO;
		private System.Windows.Forms.DataGridView _dgvOutput;
		private System.Windows.Forms.DataGridViewTextBoxColumn _clmMsg;
		private System.Windows.Forms.DataGridViewImageColumn _clmStatus;
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		private System.Windows.Forms.DataGridViewImageColumn _DataGridViewImageColumn1;
		private System.Windows.Forms.Button _btnStop;
		private System.Windows.Forms.Button _btnClose;
		private System.Windows.Forms.ComboBox _cmbZielsysteme;
		private System.Windows.Forms.Label _lblZielsystem;
		private System.Windows.Forms.CheckBox _chkUserFiles;
		private System.Windows.Forms.Button _btnCompareProject;
		private string Lastresponse;
		private string GerätePfad;
		private VTP _vtpInfo;
		private bool _runningWin7;
		private bool _PerformingTransaction;
		private System.Threading.Thread _thr;
		private bool ResponseVisible;
		private string _notification;
		private TransmissionStatus _notificationStatus;
		private string _ftpIP;
		private string _ftpUser;
		private string _ftpPwd;
		private short _ftpPort;
		private System.Collections.Generic.List<FileDiff> _filelist;
		private System.Collections.Generic.List<FileDiff> _calrozoList;
		private string _tempValue;
		private string _tempName;
		private string _tempPath;

		/// <summary>
		/// Subscribes the form's own FormClosing, KeyUp and Load events before InitializeComponent,
		/// so the handlers are in place before any control property setter runs. The string and
		/// flag fields get their start values here instead of in their declarations.
		/// </summary>
		public frmSendToDevice()
		{
			FormClosing += frmSendToDevice_FormClosing;
			KeyUp += frmSendToDevice_KeyUp;
			Load += frmSendToDevice_Load;
			Lastresponse = "";
			// Default device path used until another target is chosen; keep it a non-null string,
			// since it is set before the designer code runs.
			GerätePfad = "harddisk";
			_runningWin7 = false;
			_PerformingTransaction = false;
			// Starts empty rather than null, so code that reads the pending notification can
			// compare or show it without a null check.
			_notification = string.Empty;
			// Must come after the field defaults above; the designer code assigns the
			// WithEvents-style properties below, and each setter hooks that control's handlers as
			// it is assigned.
			InitializeComponent();
		}

		// Form overrides dispose to clean up the component list.
		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The finally makes sure base.Dispose runs even if disposing the component container
			// throws, so the form's window handle and controls are still released.
			try {
				// Only the managed component list is released, and only when called from Dispose
				// rather than a finalizer; components stays null if the designer never created a
				// container.
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}
		/// <summary>
		/// Each event-bearing control sits behind a property whose setter unhooks the handler from
		/// the old control and hooks it onto the new one. Assigning a control through the property
		/// therefore moves its handler, and a handler never stays attached to a replaced control.
		/// Assigning the backing field directly skips this wiring and leaves the control with no
		/// handler.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox grpOptions {
			get { return this._grpOptions; }
			// The null checks let the property be set to null, for example during teardown,
			// without throwing; in that case the handler is only removed.
			set {
				if (this._grpOptions != null)
					this._grpOptions.Enter -= this.grpOptions_Enter;
				this._grpOptions = value;
				if (this._grpOptions != null)
					this._grpOptions.Enter += this.grpOptions_Enter;
			}
		}
		
		internal virtual System.Windows.Forms.RadioButton rdbAll {
			get { return this._rdbAll; }
			set {
				if (this._rdbAll != null)
					this._rdbAll.CheckedChanged -= this.rdbAll_CheckedChanged;
				this._rdbAll = value;
				if (this._rdbAll != null)
					this._rdbAll.CheckedChanged += this.rdbAll_CheckedChanged;
			}
		}
		
		internal virtual System.Windows.Forms.RadioButton rdbProjectFilesOnly {
			get { return this._rdbProjectFilesOnly; }
			set {
				if (this._rdbProjectFilesOnly != null)
					this._rdbProjectFilesOnly.CheckedChanged -= this.rdbProjectFilesOnly_CheckedChanged;
				this._rdbProjectFilesOnly = value;
				if (this._rdbProjectFilesOnly != null)
					this._rdbProjectFilesOnly.CheckedChanged += this.rdbProjectFilesOnly_CheckedChanged;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnSend {
			get { return this._btnSend; }
			set {
				if (this._btnSend != null)
					this._btnSend.Click -= this.btnSend_Click;
				this._btnSend = value;
				if (this._btnSend != null)
					this._btnSend.Click += this.btnSend_Click;
			}
		}
		
		internal virtual System.Windows.Forms.GroupBox grpDetails {
			get { return this._grpDetails; }
			set {
				if (this._grpDetails != null)
					this._grpDetails.Enter -= this.grpProtokoll_Enter;
				this._grpDetails = value;
				if (this._grpDetails != null)
					this._grpDetails.Enter += this.grpProtokoll_Enter;
			}
		}
		
		internal virtual System.Windows.Forms.TabControl tabMethod {
			get { return this._tabMethod; }
			set {
				if (this._tabMethod != null)
					this._tabMethod.SelectedIndexChanged -= this.tabMethod_SelectedIndexChanged;
				this._tabMethod = value;
				if (this._tabMethod != null)
					this._tabMethod.SelectedIndexChanged += this.tabMethod_SelectedIndexChanged;
			}
		}
		
		internal virtual System.Windows.Forms.TabPage tabOtherDevice {
			get { return this._tabOtherDevice; }
			set {
				if (this._tabOtherDevice != null)
					this._tabOtherDevice.Enter -= this.tabOtherDevice_Enter;
				this._tabOtherDevice = value;
				if (this._tabOtherDevice != null)
					this._tabOtherDevice.Enter += this.tabOtherDevice_Enter;
			}
		}
		
		internal virtual System.Windows.Forms.GroupBox grpChooseDir {
			get { return this._grpChooseDir; }
			set {
				if (this._grpChooseDir != null)
					this._grpChooseDir.Enter -= this.grpProject_Enter;
				this._grpChooseDir = value;
				if (this._grpChooseDir != null)
					this._grpChooseDir.Enter += this.grpProject_Enter;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnChooseDir {
			get { return this._btnChooseDir; }
			set {
				if (this._btnChooseDir != null)
					this._btnChooseDir.Click -= this.btnChooseDir_Click;
				this._btnChooseDir = value;
				if (this._btnChooseDir != null)
					this._btnChooseDir.Click += this.btnChooseDir_Click;
			}
		}
		
		internal virtual System.Windows.Forms.TextBox txtOtherFolder {
			get { return this._txtOtherFolder; }
			set {
				if (this._txtOtherFolder != null)
					this._txtOtherFolder.TextChanged -= this.txtOtherFolder_TextChanged;
				this._txtOtherFolder = value;
				if (this._txtOtherFolder != null)
					this._txtOtherFolder.TextChanged += this.txtOtherFolder_TextChanged;
			}
		}
		
		internal virtual System.Windows.Forms.TabPage tabFTP {
			get { return this._tabFTP; }
			set {
				if (this._tabFTP != null)
					this._tabFTP.Enter -= this.tabFTP_Enter;
				this._tabFTP = value;
				if (this._tabFTP != null)
					this._tabFTP.Enter += this.tabFTP_Enter;
			}
		}
		
		/// <summary>
		/// Controls with no handlers have plain setters with no event wiring. If a handler is added
		/// later, the setter needs the same unhook-then-hook pattern as the others, or the handler
		/// will not follow a replaced control.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox GroupBox3 {
			get { return this._GroupBox3; }
			set {
				this._GroupBox3 = value;
			}
		}
		
		/// <summary>
		/// The FTP password text box raises a TextChanged handler, so the handler runs on each
		/// keystroke and not only when sending starts.
		/// </summary>
		internal virtual System.Windows.Forms.TextBox TextBox_FTP_PASS {
			get { return this._TextBox_FTP_PASS; }
			set {
				if (this._TextBox_FTP_PASS != null)
					this._TextBox_FTP_PASS.TextChanged -= this.TextBox_FTP_PASS_TextChanged;
				this._TextBox_FTP_PASS = value;
				if (this._TextBox_FTP_PASS != null)
					this._TextBox_FTP_PASS.TextChanged += this.TextBox_FTP_PASS_TextChanged;
			}
		}
		
		internal virtual System.Windows.Forms.GroupBox GroupBox2 {
			get { return this._GroupBox2; }
			set {
				this._GroupBox2 = value;
			}
		}
		
		internal virtual System.Windows.Forms.GroupBox GroupBox1 {
			get { return this._GroupBox1; }
			set {
				this._GroupBox1 = value;
			}
		}
		
		internal virtual System.Windows.Forms.CheckBox ChkOldProjects {
			get { return this._ChkOldProjects; }
			set {
				this._ChkOldProjects = value;
			}
		}
		
		internal virtual System.Windows.Forms.GroupBox GroupBox4 {
			get { return this._GroupBox4; }
			set {
				this._GroupBox4 = value;
			}
		}
		
		internal virtual System.Windows.Forms.CheckBox ChkOverwrite {
			get { return this._ChkOverwrite; }
			set {
				this._ChkOverwrite = value;
			}
		}
		
		internal virtual System.Windows.Forms.CheckBox chkStartCALROZO {
			get { return this._chkStartCALROZO; }
			set {
				this._chkStartCALROZO = value;
			}
		}
		
		internal virtual System.Windows.Forms.Button Button3 {
			get { return this._Button3; }
			set {
				if (this._Button3 != null)
					this._Button3.Click -= this.Button3_Click;
				this._Button3 = value;
				if (this._Button3 != null)
					this._Button3.Click += this.Button3_Click;
			}
		}
		
		/// <summary>
		/// The three FTP combo boxes each carry five handlers, and the port box carries seven.
		/// Every handler removed before the assignment must be added back after it, in matching
		/// pairs, or a handler would be lost or attached twice.
		/// </summary>
		internal virtual System.Windows.Forms.ComboBox cmbFTP_Server {
			get { return this._cmbFTP_Server; }
			set {
				// Each unhook is guarded separately; all of them test the same old instance, so
				// either every handler is removed or none is.
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Enter -= this.cmbFTP_Server_Enter;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Leave -= this.cmbFTP_Server_Leave;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Move -= this.cmbFTP_Server_Move;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.SelectedIndexChanged -= this.cmbFTP_Server_SelectedIndexChanged;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.TextUpdate -= this.cmbFTP_Server_TextUpdate;
				this._cmbFTP_Server = value;
				// The hooks repeat the null test after the assignment, so setting null leaves the
				// combo box with no handlers at all.
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Enter += this.cmbFTP_Server_Enter;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Leave += this.cmbFTP_Server_Leave;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.Move += this.cmbFTP_Server_Move;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.SelectedIndexChanged += this.cmbFTP_Server_SelectedIndexChanged;
				if (this._cmbFTP_Server != null)
					this._cmbFTP_Server.TextUpdate += this.cmbFTP_Server_TextUpdate;
			}
		}
		
		/// <summary>
		/// Besides the events the other FTP boxes use, the port box also handles KeyDown and
		/// KeyPress, which is where key input for the port can be filtered. _ftpPort is a short, so
		/// a parsed port above 32767 would not fit in it.
		/// </summary>
		internal virtual System.Windows.Forms.ComboBox cmbFTP_Port {
			get { return this._cmbFTP_Port; }
			set {
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Enter -= this.cmbFTP_Port_Enter;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.KeyDown -= this.cmbFTP_Port_KeyDown;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.KeyPress -= this.cmbFTP_Port_KeyPress;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Leave -= this.cmbFTP_Port_Leave;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Move -= this.cmbFTP_Port_Move;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.SelectedIndexChanged -= this.cmbFTP_Port_SelectedIndexChanged;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.TextUpdate -= this.cmbFTP_Port_TextUpdate;
				this._cmbFTP_Port = value;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Enter += this.cmbFTP_Port_Enter;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.KeyDown += this.cmbFTP_Port_KeyDown;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.KeyPress += this.cmbFTP_Port_KeyPress;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Leave += this.cmbFTP_Port_Leave;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.Move += this.cmbFTP_Port_Move;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.SelectedIndexChanged += this.cmbFTP_Port_SelectedIndexChanged;
				if (this._cmbFTP_Port != null)
					this._cmbFTP_Port.TextUpdate += this.cmbFTP_Port_TextUpdate;
			}
		}
		
		internal virtual System.Windows.Forms.ComboBox cmbFTP_User {
			get { return this._cmbFTP_User; }
			set {
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Enter -= this.cmbFTP_User_Enter;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Leave -= this.cmbFTP_User_Leave;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Move -= this.cmbFTP_User_Move;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.SelectedIndexChanged -= this.cmbFTP_User_SelectedIndexChanged;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.TextUpdate -= this.cmbFTP_User_TextUpdate;
				this._cmbFTP_User = value;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Enter += this.cmbFTP_User_Enter;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Leave += this.cmbFTP_User_Leave;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.Move += this.cmbFTP_User_Move;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.SelectedIndexChanged += this.cmbFTP_User_SelectedIndexChanged;
				if (this._cmbFTP_User != null)
					this._cmbFTP_User.TextUpdate += this.cmbFTP_User_TextUpdate;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnKillCALROZO {
			get { return this._btnKillCALROZO; }
			set {
				if (this._btnKillCALROZO != null)
					this._btnKillCALROZO.Click -= this.btnKillCALROZO_Click;
				this._btnKillCALROZO = value;
				if (this._btnKillCALROZO != null)
					this._btnKillCALROZO.Click += this.btnKillCALROZO_Click;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnStartCALROZO {
			get { return this._btnStartCALROZO; }
			set {
				if (this._btnStartCALROZO != null)
					this._btnStartCALROZO.Click -= this.btnStartCALROZO_Click;
				this._btnStartCALROZO = value;
				if (this._btnStartCALROZO != null)
					this._btnStartCALROZO.Click += this.btnStartCALROZO_Click;
			}
		}
		
		/// <summary>
		/// The output grid has no handlers. Its rows are written from code using the message and
		/// status-image columns declared here.
		/// </summary>
		internal virtual System.Windows.Forms.DataGridView dgvOutput {
			get { return this._dgvOutput; }
			set {
				this._dgvOutput = value;
			}
		}
		
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmMsg {
			get { return this._clmMsg; }
			set {
				this._clmMsg = value;
			}
		}
		
		internal virtual System.Windows.Forms.DataGridViewImageColumn clmStatus {
			get { return this._clmStatus; }
			set {
				this._clmStatus = value;
			}
		}
		
		/// <summary>
		/// The second text and image column pair has the same column types as clmMsg and clmStatus
		/// but is wired to nothing in this file.
		/// </summary>
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
			get { return this._DataGridViewTextBoxColumn1; }
			set {
				this._DataGridViewTextBoxColumn1 = value;
			}
		}
		
		internal virtual System.Windows.Forms.DataGridViewImageColumn DataGridViewImageColumn1 {
			get { return this._DataGridViewImageColumn1; }
			set {
				this._DataGridViewImageColumn1 = value;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnStop {
			get { return this._btnStop; }
			set {
				if (this._btnStop != null)
					this._btnStop.Click -= this.btnStop_Click;
				this._btnStop = value;
				if (this._btnStop != null)
					this._btnStop.Click += this.btnStop_Click;
			}
		}
		
		internal virtual System.Windows.Forms.Button btnClose {
			get { return this._btnClose; }
			set {
				if (this._btnClose != null)
					this._btnClose.Click -= this.btnClose_Click;
				this._btnClose = value;
				if (this._btnClose != null)
					this._btnClose.Click += this.btnClose_Click;
			}
		}
		
		/// <summary>
		/// Changing the selected target system raises cmbZielsysteme_SelectedIndexChanged; that
		/// includes a selection made from code, not only one made by the user.
		/// </summary>
		internal virtual System.Windows.Forms.ComboBox cmbZielsysteme {
			get { return this._cmbZielsysteme; }
			set {
				if (this._cmbZielsysteme != null)
					this._cmbZielsysteme.SelectedIndexChanged -= this.cmbZielsysteme_SelectedIndexChanged;
				this._cmbZielsysteme = value;
				if (this._cmbZielsysteme != null)
					this._cmbZielsysteme.SelectedIndexChanged += this.cmbZielsysteme_SelectedIndexChanged;
			}
		}
		
		internal virtual System.Windows.Forms.Label lblZielsystem {
			get { return this._lblZielsystem; }
			set {
				this._lblZielsystem = value;
			}
		}
		
		internal virtual System.Windows.Forms.CheckBox chkUserFiles {
			get { return this._chkUserFiles; }
			set {
				this._chkUserFiles = value;
			}
		}
		
		/// <summary>
		/// The compare button is the only entry point shown for the project comparison. The lists
		/// _filelist and _calrozoList hold FileDiff entries, and this file never assigns them, so they
		/// stay null until other code sets them.
		/// </summary>
		internal virtual System.Windows.Forms.Button btnCompareProject {
			get { return this._btnCompareProject; }
			set {
				if (this._btnCompareProject != null)
					this._btnCompareProject.Click -= this.btnCompareProject_Click;
				this._btnCompareProject = value;
				if (this._btnCompareProject != null)
					this._btnCompareProject.Click += this.btnCompareProject_Click;
			}
		}
	}
}
