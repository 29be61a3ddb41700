using Microsoft.VisualBasic;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace ValvoTra
{
	public partial class frmProjektEigenschaften : System.Windows.Forms.Form
	{
		public virtual System.Windows.Forms.Label lblLayer {
			get { return _lblLayer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblLayer = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkLayer {
			get { return _chkLayer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkLayer = value; }
		}
		internal virtual System.Windows.Forms.Label Label1 {
			get { return _Label1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label1 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox1 {
			get { return _CheckBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox1 = value; }
		}
		public virtual System.Windows.Forms.Label Label3 {
			get { return _Label3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label3 = value; }
		}
		internal virtual System.Windows.Forms.Label Label6 {
			get { return _Label6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label6 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox2 {
			get { return _CheckBox2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox2 = value; }
		}
		public virtual System.Windows.Forms.Label Label13 {
			get { return _Label13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label13 = value; }
		}
		internal virtual System.Windows.Forms.Label Label14 {
			get { return _Label14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label14 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox3 {
			get { return _CheckBox3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox3 = value; }
		}
		public virtual System.Windows.Forms.Label Label15 {
			get { return _Label15; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label15 = value; }
		}
		internal virtual System.Windows.Forms.Label Label16 {
			get { return _Label16; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label16 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox4 {
			get { return _CheckBox4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox4 = value; }
		}
		public virtual System.Windows.Forms.Label Label19 {
			get { return _Label19; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label19 = value; }
		}
		internal virtual System.Windows.Forms.Label Label20 {
			get { return _Label20; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label20 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox5 {
			get { return _CheckBox5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox5 = value; }
		}
		public virtual System.Windows.Forms.Label Label22 {
			get { return _Label22; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label22 = value; }
		}
		internal virtual System.Windows.Forms.Label Label24 {
			get { return _Label24; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label24 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox CheckBox6 {
			get { return _CheckBox6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _CheckBox6 = value; }
		}
		public virtual System.Windows.Forms.Label Label25 {
			get { return _Label25; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label25 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkVDFRemanent {
			get { return _chkVDFRemanent; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkVDFRemanent = value; }
		}
		internal virtual System.Windows.Forms.GroupBox GroupBox1 {
			get { return _GroupBox1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _GroupBox1 = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkEingabeRahmen {
			get { return _chkEingabeRahmen; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkEingabeRahmen = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpCALROZOSettings {
			get { return _grpCALROZOSettings; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpCALROZOSettings = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmSchrift {
			get { return _clmSchrift; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmSchrift = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewCheckBoxColumn clmActive {
			get { return _clmActive; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmActive = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkHideMouse {
			get { return _chkHideMouse; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkHideMouse = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
			get { return _DataGridViewTextBoxColumn1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn1 = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabProjectInfo {
			get { return _tabProjectInfo; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tabProjectInfo = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpProjectInfo {
			get { return _grpProjectInfo; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpProjectInfo = value; }
		}
		internal virtual System.Windows.Forms.ComboBox cmbZielsysteme {
			get { return _cmbZielsysteme; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _cmbZielsysteme = value; }
		}
		internal virtual System.Windows.Forms.Label lblZielsystem {
			get { return _lblZielsystem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblZielsystem = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtResolutionY {
			get { return _txtResolutionY; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtResolutionY = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtResolutionX {
			get { return _txtResolutionX; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtResolutionX = value; }
		}
		internal virtual System.Windows.Forms.Label Label35 {
			get { return _Label35; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label35 = value; }
		}
		internal virtual System.Windows.Forms.Label lblResolution {
			get { return _lblResolution; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblResolution = value; }
		}
		internal virtual System.Windows.Forms.Label lblCALROZOVersion {
			get { return _lblCALROZOVersion; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblCALROZOVersion = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbCALROZODotNetPro {
			get { return _rdbCALROZODotNetPro; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _rdbCALROZODotNetPro = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkWindowMode {
			get { return _chkWindowMode; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkWindowMode = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtCALROZOProperties {
			get { return _txtCALROZOProperties; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtCALROZOProperties = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbCALROZODotNetCompactPlus {
			get { return _rdbCALROZODotNetCompactPlus; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _rdbCALROZODotNetCompactPlus = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkOhneStatusleiste {
			get { return _chkOhneStatusleiste; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = chkOhneStatusleiste_CheckedChanged;
				if (_chkOhneStatusleiste != null)
				{
					_chkOhneStatusleiste.CheckedChanged -= handler;
				}
				_chkOhneStatusleiste = value;
				if (_chkOhneStatusleiste != null)
				{
					_chkOhneStatusleiste.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.ComboBox cmbSysLogDB {
			get { return _cmbSysLogDB; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _cmbSysLogDB = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbLOGASCII {
			get { return _rdbLOGASCII; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.rdbLOG_CheckedChanged;
				if (_rdbLOGASCII != null)
				{
					_rdbLOGASCII.CheckedChanged -= handler;
				}
				_rdbLOGASCII = value;
				if (_rdbLOGASCII != null)
				{
					_rdbLOGASCII.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbLOGDBConnection {
			get { return _rdbLOGDBConnection; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.rdbLOG_CheckedChanged;
				if (_rdbLOGDBConnection != null)
				{
					_rdbLOGDBConnection.CheckedChanged -= handler;
				}
				_rdbLOGDBConnection = value;
				if (_rdbLOGDBConnection != null)
				{
					_rdbLOGDBConnection.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.RadioButton rdbLOGMGD {
			get { return _rdbLOGMGD; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.rdbLOG_CheckedChanged;
				if (_rdbLOGMGD != null)
				{
					_rdbLOGMGD.CheckedChanged -= handler;
				}
				_rdbLOGMGD = value;
				if (_rdbLOGMGD != null)
				{
					_rdbLOGMGD.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.ComboBox cmbIdlePicture {
			get { return _cmbIdlePicture; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _cmbIdlePicture = value; }
		}
		internal virtual System.Windows.Forms.NumericUpDown nudIdleTime {
			get { return _nudIdleTime; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _nudIdleTime = value; }
		}
		internal virtual System.Windows.Forms.Label lblIdle2 {
			get { return _lblIdle2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblIdle2 = value; }
		}
		internal virtual System.Windows.Forms.Label lblIdle1 {
			get { return _lblIdle1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblIdle1 = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbCALROZODotNetLight {
			get { return _rdbCALROZODotNetLight; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _rdbCALROZODotNetLight = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabLORBEVEX {
			get { return _tabLORBEVEX; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _tabLORBEVEX = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpSMS {
			get { return _grpSMS; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpSMS = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpEMAIL {
			get { return _grpEMAIL; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpEMAIL = value; }
		}
		internal virtual System.Windows.Forms.NumericUpDown nudMaxTriesSMS {
			get { return _nudMaxTriesSMS; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _nudMaxTriesSMS = value; }
		}
		internal virtual System.Windows.Forms.Label lblmaxTriesSMS {
			get { return _lblmaxTriesSMS; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblmaxTriesSMS = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtServer {
			get { return _txtServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtServer = value; }
		}
		internal virtual System.Windows.Forms.Label lblServer {
			get { return _lblServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblServer = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtHangUp {
			get { return _txtHangUp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtHangUp = value; }
		}
		internal virtual System.Windows.Forms.ComboBox cmbCOM {
			get { return _cmbCOM; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _cmbCOM = value; }
		}
		internal virtual System.Windows.Forms.Label lblHangUp {
			get { return _lblHangUp; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblHangUp = value; }
		}
		internal virtual System.Windows.Forms.ComboBox cmbSpeed {
			get { return _cmbSpeed; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _cmbSpeed = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtNebenstelle {
			get { return _txtNebenstelle; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtNebenstelle = value; }
		}
		internal virtual System.Windows.Forms.Label lblModem {
			get { return _lblModem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblModem = value; }
		}
		internal virtual System.Windows.Forms.Label lblDialSeq {
			get { return _lblDialSeq; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblDialSeq = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkNebenstelle {
			get { return _chkNebenstelle; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkNebenstelle = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtDialSeq {
			get { return _txtDialSeq; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtDialSeq = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtModem {
			get { return _txtModem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtModem = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtSMTPServer {
			get { return _txtSMTPServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtSMTPServer = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtPOPServer {
			get { return _txtPOPServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtPOPServer = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtSender {
			get { return _txtSender; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtSender = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtPOPUser {
			get { return _txtPOPUser; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtPOPUser = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtSubject {
			get { return _txtSubject; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtSubject = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtPOPPass {
			get { return _txtPOPPass; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtPOPPass = value; }
		}
		internal virtual System.Windows.Forms.Label lblSubject {
			get { return _lblSubject; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblSubject = value; }
		}
		internal virtual System.Windows.Forms.Label lblSender {
			get { return _lblSender; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblSender = value; }
		}
		internal virtual System.Windows.Forms.Label lblPOPPass {
			get { return _lblPOPPass; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblPOPPass = value; }
		}
		internal virtual System.Windows.Forms.Label lblPOPUser {
			get { return _lblPOPUser; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblPOPUser = value; }
		}
		internal virtual System.Windows.Forms.Label lblPOPServer {
			get { return _lblPOPServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblPOPServer = value; }
		}
		internal virtual System.Windows.Forms.Label lblSMTPServer {
			get { return _lblSMTPServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblSMTPServer = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkESMTP {
			get { return _chkESMTP; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkESMTP = value; }
		}
		internal virtual System.Windows.Forms.Label lblSpeed {
			get { return _lblSpeed; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblSpeed = value; }
		}
		internal virtual System.Windows.Forms.Label lblCOM {
			get { return _lblCOM; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblCOM = value; }
		}
		internal virtual System.Windows.Forms.NumericUpDown nudMaxTriesEMAIL {
			get { return _nudMaxTriesEMAIL; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _nudMaxTriesEMAIL = value; }
		}
		internal virtual System.Windows.Forms.Label lblMaxTriesEMAIL {
			get { return _lblMaxTriesEMAIL; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblMaxTriesEMAIL = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpOptions {
			get { return _grpOptions; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpOptions = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpFunctions {
			get { return _grpFunctions; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpFunctions = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpGeneral {
			get { return _grpGeneral; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _grpGeneral = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbCALROZODotNetServer {
			get { return _rdbCALROZODotNetServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _rdbCALROZODotNetServer = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkInvalidOnlineValues {
			get { return _chkInvalidOnlineValues; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkInvalidOnlineValues = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkLogoutUser {
			get { return _chkLogoutUser; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkLogoutUser = value; }
		}
		internal virtual System.Windows.Forms.ComboBox cmbStyle {
			get { return _cmbStyle; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = cmbStyle_SelectedIndexChanged;
				if (_cmbStyle != null)
				{
					_cmbStyle.SelectedIndexChanged -= handler;
				}
				_cmbStyle = value;
				if (_cmbStyle != null)
				{
					_cmbStyle.SelectedIndexChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Label lblStyle {
			get { return _lblStyle; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblStyle = value; }
		}
		internal virtual System.Windows.Forms.Button btnStyle {
			get { return _btnStyle; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = btnStyle_Click;
				if (_btnStyle != null)
				{
					_btnStyle.Click -= handler;
				}
				_btnStyle = value;
				if (_btnStyle != null)
				{
					_btnStyle.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.CheckBox chkFB {
			get { return _chkFB; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkFB = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkSprachEingabe {
			get { return _chkSprachEingabe; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkSprachEingabe = value; }
		}
		internal virtual System.Windows.Forms.Button btnSprachEingabe {
			get { return _btnSprachEingabe; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = btnSprachEingabe_Click;
				if (_btnSprachEingabe != null)
				{
					_btnSprachEingabe.Click -= handler;
				}
				_btnSprachEingabe = value;
				if (_btnSprachEingabe != null)
				{
					_btnSprachEingabe.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Button btnSpracheFontKopieren {
			get { return _btnSpracheFontKopieren; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = Button2_Click_1;
				if (_btnSpracheFontKopieren != null)
				{
					_btnSpracheFontKopieren.Click -= handler;
				}
				_btnSpracheFontKopieren = value;
				if (_btnSpracheFontKopieren != null)
				{
					_btnSpracheFontKopieren.Click += handler;
				}
			}
		}
	}
}
