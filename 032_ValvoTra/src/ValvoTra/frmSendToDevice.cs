/*
 * Holds the designer-side half of a Windows Forms dialog: the control fields, per-form state for
 * transfers over FTP or to a chosen folder, a constructor that hooks form events and sets
 * defaults, Dispose, and control properties whose setters move event handlers onto each newly
 * assigned control. Control starts in the constructor, which subscribes FormClosing, KeyUp and
 * Load before InitializeComponent runs. After that, work reaches the named handlers only through
 * events raised by the form and its wired controls.
 */
namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmSendToDevice : System.Windows.Forms.Form
	{
		/// <summary>
		/// Container for components that need disposal; Dispose releases it only when disposing is
		/// true and the container is non-null.
		/// </summary>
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
		/// <summary>
		/// Transfer state shared across the form; the constructor sets Lastresponse to empty,
		/// GerätePfad to "harddisk", _notification to string.Empty and both flags to false, while
		/// the rest keep their type defaults (null, zero or false).
		/// </summary>
		private string Lastresponse;
		private string GerätePfad;
		private VTP _vtpInfo;
		private bool _runningWin7;
		private bool _PerformingTransaction;
		private System.Threading.Thread _thr;
		private bool ResponseVisible;
		private string _notification;
		private TransmissionStatus _notificationStatus;
		/// <summary>
		/// FTP connection values are kept as separate fields rather than read from the FTP combo
		/// boxes at each use.
		/// </summary>
		private string _ftpIP;
		private string _ftpUser;
		private string _ftpPwd;
		private short _ftpPort;
		private System.Collections.Generic.List<FileDiff> _filelist;
		private System.Collections.Generic.List<FileDiff> _calrozoList;
		private string _tempValue;
		private string _tempName;
		private string _tempPath;

		public frmSendToDevice()
		{
			// Handlers are attached before InitializeComponent, so they exist before any control
			// is built; Load itself fires later, when the form is first shown.
			FormClosing += frmSendToDevice_FormClosing;
			KeyUp += frmSendToDevice_KeyUp;
			Load += frmSendToDevice_Load;
			Lastresponse = "";
			GerätePfad = "harddisk";
			_runningWin7 = false;
			_PerformingTransaction = false;
			_notification = string.Empty;
			InitializeComponent();
		}

		// Form overrides dispose to clean up the component list.
		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The finally block makes base.Dispose run even if disposing the components container
			// throws.
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}
		/// <summary>
		/// Each wrapped control follows one pattern: the setter detaches the handler from the old
		/// control before replacing it, then attaches it to the new one, so a reassigned control
		/// stops calling the handler and assigning null simply detaches it.
		/// </summary>
		internal virtual System.Windows.Forms.GroupBox grpOptions {
			get { return this._grpOptions; }
			set {
				if (this._grpOptions != null)
					this._grpOptions.Enter -= this.grpOptions_Enter;
				this._grpOptions = value;
				if (this._grpOptions != null)
					this._grpOptions.Enter += this.grpOptions_Enter;
			}
		}
		
		/// <summary>
		/// The two radio buttons each have their own CheckedChanged handler, wired through the same
		/// detach-then-attach setter.
		/// </summary>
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
		
		/// <summary>
		/// Clicking the send button reaches btnSend_Click only while the current _btnSend value is
		/// the control that was subscribed here.
		/// </summary>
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
		
		/// <summary>
		/// The details group is wired to grpProtokoll_Enter, a handler whose name differs from the
		/// property's.
		/// </summary>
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
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		
		/// <summary>
		/// The compare button is the only entry point shown for the project comparison. The lists
		/// _filelist and _calrozoList hold FileDiff entries, and this file never assigns them, so they
		/// stay null until other code sets them.
		/// </summary>
	}
}
