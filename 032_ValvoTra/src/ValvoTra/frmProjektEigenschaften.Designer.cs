using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmProjektEigenschaften : System.Windows.Forms.Form
	{

		internal virtual System.Windows.Forms.TabControl TabControl1 { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage1 { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage2 { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage3 { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage4 { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage5 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkSprachUmschaltung { get; set; }
		private System.Windows.Forms.TextBox _txtTempOrdner;

		public virtual System.Windows.Forms.TextBox txtTempOrdner {
			get { return _txtTempOrdner; }
			set { _txtTempOrdner = value; }
		}
		private System.Windows.Forms.Button _cmdSprache;

		public virtual System.Windows.Forms.Button cmdSprache {
			get { return _cmdSprache; }
			set {
				if (_cmdSprache != null) {
					_cmdSprache.Click -= cmdSprache_Click;
				}
				_cmdSprache = value;
				if (_cmdSprache != null) {
					_cmdSprache.Click += cmdSprache_Click;
				}
			}
		}
		private System.Windows.Forms.Label _lblStartbild;
		public virtual System.Windows.Forms.Label lblStartbild {
			get { return _lblStartbild; }
			set { _lblStartbild = value; }
		}
		private System.Windows.Forms.Label _lblSprachsteuerung;

		public virtual System.Windows.Forms.Label lblSprachsteuerung {
			get { return _lblSprachsteuerung; }
			set { _lblSprachsteuerung = value; }
		}
		private System.Windows.Forms.Label _lblTempOrdner;

		public virtual System.Windows.Forms.Label lblTempOrdner {
			get { return _lblTempOrdner; }
			set { _lblTempOrdner = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkPasswortVerwaltung { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkRezeptur { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkHardCopy { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkMeldeSystem { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkWinSperren { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkProtokollierung { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkAdminTool { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkSymbolsUnload { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkMehrfachInstanzen { get; set; }
		private System.Windows.Forms.CheckBox _chkInfoTexte;

		internal virtual System.Windows.Forms.CheckBox chkInfoTexte {
			get { return _chkInfoTexte; }
			set {
				if (_chkInfoTexte != null) {
					_chkInfoTexte.CheckedChanged -= chkInfoTexte_CheckedChanged;
				}
				_chkInfoTexte = value;
				if (_chkInfoTexte != null) {
					_chkInfoTexte.CheckedChanged += chkInfoTexte_CheckedChanged;
				}
			}
		}
		internal virtual System.Windows.Forms.CheckBox chkSaveVDF { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkScriptEngine { get; set; }
		internal virtual System.Windows.Forms.NumericUpDown nudCALROZOTakt { get; set; }
		internal virtual System.Windows.Forms.Label lblCALROZOTakt { get; set; }
		private System.Windows.Forms.Button _btnOK;

		internal virtual System.Windows.Forms.Button btnOK {
			get { return _btnOK; }
			set {
				if (_btnOK != null) {
					_btnOK.Click -= Button1_Click;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += Button1_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnCancel;

		internal virtual System.Windows.Forms.Button btnCancel {
			get { return _btnCancel; }
			set {
				if (_btnCancel != null) {
					_btnCancel.Click -= Button2_Click;
				}
				_btnCancel = value;
				if (_btnCancel != null) {
					_btnCancel.Click += Button2_Click;
				}
			}
		}
		private System.Windows.Forms.GroupBox _Frame1;

		public virtual System.Windows.Forms.GroupBox Frame1 {
			get { return _Frame1; }
			set { _Frame1 = value; }
		}
		private System.Windows.Forms.TextBox _txtName;

		public virtual System.Windows.Forms.TextBox txtName {
			get { return _txtName; }
			set { _txtName = value; }
		}
		private System.Windows.Forms.TextBox _txtFirma;

		public virtual System.Windows.Forms.TextBox txtFirma {
			get { return _txtFirma; }
			set { _txtFirma = value; }
		}
		private System.Windows.Forms.TextBox _txtBez;

		public virtual System.Windows.Forms.TextBox txtBez {
			get { return _txtBez; }
			set { _txtBez = value; }
		}
		private System.Windows.Forms.TextBox _txtSitz;

		public virtual System.Windows.Forms.TextBox txtSitz {
			get { return _txtSitz; }
			set { _txtSitz = value; }
		}
		private System.Windows.Forms.Label _Label11;

		public virtual System.Windows.Forms.Label Label11 {
			get { return _Label11; }
			set { _Label11 = value; }
		}
		private System.Windows.Forms.Label _Label10;

		public virtual System.Windows.Forms.Label Label10 {
			get { return _Label10; }
			set { _Label10 = value; }
		}
		private System.Windows.Forms.Label _Label9;

		public virtual System.Windows.Forms.Label Label9 {
			get { return _Label9; }
			set { _Label9 = value; }
		}
		private System.Windows.Forms.Label _Label8;

		public virtual System.Windows.Forms.Label Label8 {
			get { return _Label8; }
			set { _Label8 = value; }
		}
		private System.Windows.Forms.GroupBox _Frame2;

		public virtual System.Windows.Forms.GroupBox Frame2 {
			get { return _Frame2; }
			set { _Frame2 = value; }
		}
		private System.Windows.Forms.RadioButton _rdbRemoteToVDF;

		public virtual System.Windows.Forms.RadioButton rdbRemoteToVDF {
			get { return _rdbRemoteToVDF; }
			set { _rdbRemoteToVDF = value; }
		}
		private System.Windows.Forms.RadioButton _rdbVDFToRemote;

		public virtual System.Windows.Forms.RadioButton rdbVDFToRemote {
			get { return _rdbVDFToRemote; }
			set { _rdbVDFToRemote = value; }
		}
		private System.Windows.Forms.CheckBox _chkStundeMinute;

		public virtual System.Windows.Forms.CheckBox chkStundeMinute {
			get { return _chkStundeMinute; }
			set { _chkStundeMinute = value; }
		}
		private System.Windows.Forms.CheckBox _chkTagMonat;

		public virtual System.Windows.Forms.CheckBox chkTagMonat {
			get { return _chkTagMonat; }
			set { _chkTagMonat = value; }
		}
		private System.Windows.Forms.Label _lblStundeMinute;

		public virtual System.Windows.Forms.Label lblStundeMinute {
			get { return _lblStundeMinute; }
			set { _lblStundeMinute = value; }
		}
		private System.Windows.Forms.Label _lblTagMonat;

		public virtual System.Windows.Forms.Label lblTagMonat {
			get { return _lblTagMonat; }
			set { _lblTagMonat = value; }
		}
		private System.Windows.Forms.Label _Label4;

		public virtual System.Windows.Forms.Label Label4 {
			get { return _Label4; }
			set { _Label4 = value; }
		}
		private System.Windows.Forms.Label _Label12;

		public virtual System.Windows.Forms.Label Label12 {
			get { return _Label12; }
			set { _Label12 = value; }
		}
		private System.Windows.Forms.GroupBox _Frame4;

		public virtual System.Windows.Forms.GroupBox Frame4 {
			get { return _Frame4; }
			set { _Frame4 = value; }
		}
		private System.Windows.Forms.CheckBox _chkSystemLog;

		public virtual System.Windows.Forms.CheckBox chkSystemLog {
			get { return _chkSystemLog; }
			set {
				if (_chkSystemLog != null) {
					_chkSystemLog.CheckedChanged -= chkLOG_CheckedChanged;
				}
				_chkSystemLog = value;
				if (_chkSystemLog != null) {
					_chkSystemLog.CheckedChanged += chkLOG_CheckedChanged;
				}
			}
		}
		private System.Windows.Forms.CheckBox _chkBedienerLog;

		public virtual System.Windows.Forms.CheckBox chkBedienerLog {
			get { return _chkBedienerLog; }
			set {
				if (_chkBedienerLog != null) {
					_chkBedienerLog.CheckedChanged -= chkLOG_CheckedChanged;
				}
				_chkBedienerLog = value;
				if (_chkBedienerLog != null) {
					_chkBedienerLog.CheckedChanged += chkLOG_CheckedChanged;
				}
			}
		}
		private System.Windows.Forms.Label _Label17;

		public virtual System.Windows.Forms.Label Label17 {
			get { return _Label17; }
			set { _Label17 = value; }
		}
		private System.Windows.Forms.GroupBox _Frame5;

		public virtual System.Windows.Forms.GroupBox Frame5 {
			get { return _Frame5; }
			set { _Frame5 = value; }
		}
		private System.Windows.Forms.Button _btnShortCut;

		public virtual System.Windows.Forms.Button btnShortCut {
			get { return _btnShortCut; }
			set {
				if (_btnShortCut != null) {
					_btnShortCut.Click -= btnShortCut_Click;
				}
				_btnShortCut = value;
				if (_btnShortCut != null) {
					_btnShortCut.Click += btnShortCut_Click;
				}
			}
		}
		private System.Windows.Forms.CheckBox _chkStatusLeiste;

		public virtual System.Windows.Forms.CheckBox chkStatusLeiste {
			get { return _chkStatusLeiste; }
			set {
				if (_chkStatusLeiste != null) {
					_chkStatusLeiste.CheckedChanged -= chkStatusLeiste_CheckedChanged;
				}
				_chkStatusLeiste = value;
				if (_chkStatusLeiste != null) {
					_chkStatusLeiste.CheckedChanged += chkStatusLeiste_CheckedChanged;
				}
			}
		}
		private System.Windows.Forms.Label _lblBildToVDF;

		public virtual System.Windows.Forms.Label lblBildToVDF {
			get { return _lblBildToVDF; }
			set { _lblBildToVDF = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkBildToVDF { get; set; }
		internal virtual System.Windows.Forms.Label Label23 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkSysEvents { get; set; }
		private System.Windows.Forms.Label _lblSysEvents;

		public virtual System.Windows.Forms.Label lblSysEvents {
			get { return _lblSysEvents; }
			set { _lblSysEvents = value; }
		}
		internal virtual System.Windows.Forms.Label Label21 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkVDFRefresh { get; set; }
		private System.Windows.Forms.Label _lblVDFRefresh;

		public virtual System.Windows.Forms.Label lblVDFRefresh {
			get { return _lblVDFRefresh; }
			set { _lblVDFRefresh = value; }
		}
		internal virtual System.Windows.Forms.Label Label18 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkSysTimerVDF { get; set; }
		private System.Windows.Forms.Label _lblSysTimerVDF;

		public virtual System.Windows.Forms.Label lblSysTimerVDF {
			get { return _lblSysTimerVDF; }
			set { _lblSysTimerVDF = value; }
		}
		internal virtual System.Windows.Forms.Label Label7 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkFeldNrVDF { get; set; }
		private System.Windows.Forms.Label _lblFeldNrVDF;

		public virtual System.Windows.Forms.Label lblFeldNrVDF {
			get { return _lblFeldNrVDF; }
			set { _lblFeldNrVDF = value; }
		}
		internal virtual System.Windows.Forms.Label Label5 { get; set; }
		internal virtual System.Windows.Forms.CheckBox chkRemoteBild { get; set; }
		private System.Windows.Forms.Label _lblRemoteBild;

		public virtual System.Windows.Forms.Label lblRemoteBild {
			get { return _lblRemoteBild; }
			set { _lblRemoteBild = value; }
		}
		internal virtual System.Windows.Forms.Label Label2 { get; set; }
		private System.Windows.Forms.Button _chkBerechtigungen;

		public virtual System.Windows.Forms.Button chkBerechtigungen {
			get { return _chkBerechtigungen; }
			set {
				if (_chkBerechtigungen != null) {
					_chkBerechtigungen.Click -= chkBerechtigungen_Click;
				}
				_chkBerechtigungen = value;
				if (_chkBerechtigungen != null) {
					_chkBerechtigungen.Click += chkBerechtigungen_Click;
				}
			}
		}
		private System.Windows.Forms.CheckBox _chkHide;

		public virtual System.Windows.Forms.CheckBox chkHide {
			get { return _chkHide; }
			set {
				if (_chkHide != null) {
					_chkHide.CheckedChanged -= chkHide_CheckedChanged;
				}
				_chkHide = value;
				if (_chkHide != null) {
					_chkHide.CheckedChanged += chkHide_CheckedChanged;
				}
			}
		}
		private System.Windows.Forms.TextBox _txtSysPass;

		public virtual System.Windows.Forms.TextBox txtSysPass {
			get { return _txtSysPass; }
			set {
				if (_txtSysPass != null) {
					_txtSysPass.TextChanged -= txtSysPass_TextChanged;
				}
				_txtSysPass = value;
				if (_txtSysPass != null) {
					_txtSysPass.TextChanged += txtSysPass_TextChanged;
				}
			}
		}
		private System.Windows.Forms.Label _Label19_0;

		public virtual System.Windows.Forms.Label Label19_0 {
			get { return _Label19_0; }
			set { _Label19_0 = value; }
		}
		internal virtual System.Windows.Forms.ComboBox cmbStartBild { get; set; }
		internal virtual System.Windows.Forms.Label lblShortCut { get; set; }
		internal virtual System.Windows.Forms.Label lblPwdSafety { get; set; }
		internal virtual System.Windows.Forms.ProgressBar prgPasswordStrength { get; set; }
		internal virtual System.Windows.Forms.Label lblSafety { get; set; }
		internal virtual System.Windows.Forms.TabPage TabPage6 { get; set; }
		private System.Windows.Forms.NumericUpDown _nudSprachen;

		internal virtual System.Windows.Forms.NumericUpDown nudSprachen {
			get { return _nudSprachen; }
			set {
				if (_nudSprachen != null) {
					_nudSprachen.ValueChanged -= nudSprachen_ValueChanged;
				}
				_nudSprachen = value;
				if (_nudSprachen != null) {
					_nudSprachen.ValueChanged += nudSprachen_ValueChanged;
				}
			}
		}
		internal virtual System.Windows.Forms.Label lblSprachen { get; set; }
		private System.Windows.Forms.Button _btnTempOrdner;

		internal virtual System.Windows.Forms.Button btnTempOrdner {
			get { return _btnTempOrdner; }
			set {
				if (_btnTempOrdner != null) {
					_btnTempOrdner.Click -= btnTempOrdner_Click;
				}
				_btnTempOrdner = value;
				if (_btnTempOrdner != null) {
					_btnTempOrdner.Click += btnTempOrdner_Click;
				}
			}
		}
		internal virtual System.Windows.Forms.TextBox txtLogOrdner { get; set; }
		private System.Windows.Forms.Button _Button1;

		internal virtual System.Windows.Forms.Button Button1 {
			get { return _Button1; }
			set {
				if (_Button1 != null) {
					_Button1.Click -= Button1_Click_1;
				}
				_Button1 = value;
				if (_Button1 != null) {
					_Button1.Click += Button1_Click_1;
				}
			}
		}
		private System.Windows.Forms.DataGridView _dgvFonts;

		internal virtual System.Windows.Forms.DataGridView dgvFonts {
			get { return _dgvFonts; }
			set {
				if (_dgvFonts != null) {
					_dgvFonts.KeyDown -= dgvFonts_KeyDown;
					_dgvFonts.CellValueChanged -= dgvFonts_CellValueChanged;
					_dgvFonts.CellMouseClick -= dgvFonts_CellMouseClick;
					_dgvFonts.CellContentClick -= dgvFonts_CellContentClick;
				}
				_dgvFonts = value;
				if (_dgvFonts != null) {
					_dgvFonts.KeyDown += dgvFonts_KeyDown;
					_dgvFonts.CellValueChanged += dgvFonts_CellValueChanged;
					_dgvFonts.CellMouseClick += dgvFonts_CellMouseClick;
					_dgvFonts.CellContentClick += dgvFonts_CellContentClick;
				}
			}
		}
		internal virtual System.Windows.Forms.TabPage TabPage7 { get; set; }
		private System.Windows.Forms.Button _txtChangeLog;

		internal virtual System.Windows.Forms.Button txtChangeLog {
			get { return _txtChangeLog; }
			set {
				if (_txtChangeLog != null) {
					_txtChangeLog.Click -= txtChangeLog_Click;
				}
				_txtChangeLog = value;
				if (_txtChangeLog != null) {
					_txtChangeLog.Click += txtChangeLog_Click;
				}
			}
		}
		internal virtual System.Windows.Forms.Label Label26 { get; set; }
	}
}
