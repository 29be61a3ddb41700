using Microsoft.VisualBasic;
using System;
using System.Windows.Forms;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmEditorSettings : System.Windows.Forms.Form
	{
		internal virtual System.Windows.Forms.Button btnOK {
			get { return _btnOK; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = btnOK_Click;
				if (_btnOK != null) {
					_btnOK.Click -= handler;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Button btnCancel {
			get { return _btnCancel; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = btnCancel_Click;
				if (_btnCancel != null) {
					_btnCancel.Click -= handler;
				}
				_btnCancel = value;
				if (_btnCancel != null) {
					_btnCancel.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.ColorDialog cdMarkerColor {
			get { return _cdMarkerColor; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _cdMarkerColor = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabIntelliVDF {
			get { return _tabIntelliVDF; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabIntelliVDF = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpIntelliVDF {
			get { return _grpIntelliVDF; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpIntelliVDF = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbIntelliScopeProject {
			get { return _rdbIntelliScopeProject; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbIntelliScopeProject = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbIntelliScopePic {
			get { return _rdbIntelliScopePic; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbIntelliScopePic = value; }
		}
		internal virtual System.Windows.Forms.Label lblIntelliScope {
			get { return _lblIntelliScope; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblIntelliScope = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkIntelliVDFActive {
			get { return _chkIntelliVDFActive; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = chkIntelliVDFActive_CheckedChanged;
				if (_chkIntelliVDFActive != null) {
					_chkIntelliVDFActive.CheckedChanged -= handler;
				}
				_chkIntelliVDFActive = value;
				if (_chkIntelliVDFActive != null) {
					_chkIntelliVDFActive.CheckedChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.TabPage tabShortCuts {
			get { return _tabShortCuts; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabShortCuts = value; }
		}
		internal virtual System.Windows.Forms.Button btnResetShortCutDefaults {
			get { return _btnResetShortCutDefaults; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = btnResetShortCutDefaults_Click;
				if (_btnResetShortCutDefaults != null) {
					_btnResetShortCutDefaults.Click -= handler;
				}
				_btnResetShortCutDefaults = value;
				if (_btnResetShortCutDefaults != null) {
					_btnResetShortCutDefaults.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.DataGridView dgvShortCuts {
			get { return _dgvShortCuts; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				DataGridViewCellEventHandler handler = dgvShortCuts_CellClick;
				if (_dgvShortCuts != null) {
					_dgvShortCuts.CellClick -= handler;
				}
				_dgvShortCuts = value;
				if (_dgvShortCuts != null) {
					_dgvShortCuts.CellClick += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn clmShortCuts {
			get { return _clmShortCuts; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _clmShortCuts = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabToolTips {
			get { return _tabToolTips; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabToolTips = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpToolTips {
			get { return _grpToolTips; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpToolTips = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkToolTips {
			get { return _chkToolTips; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkToolTips = value; }
		}
		internal virtual System.Windows.Forms.PictureBox picToolTips {
			get { return _picToolTips; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _picToolTips = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabRubberband {
			get { return _tabRubberband; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabRubberband = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpRubberBand {
			get { return _grpRubberBand; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpRubberBand = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbRubberBandB {
			get { return _rdbRubberBandB; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbRubberBandB = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbRubberBandA {
			get { return _rdbRubberBandA; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbRubberBandA = value; }
		}
		internal virtual System.Windows.Forms.PictureBox picRubberBandB {
			get { return _picRubberBandB; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _picRubberBandB = value; }
		}
		internal virtual System.Windows.Forms.PictureBox picRubberBandA {
			get { return _picRubberBandA; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _picRubberBandA = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabObjectMarker {
			get { return _tabObjectMarker; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabObjectMarker = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpObjectMarker {
			get { return _grpObjectMarker; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpObjectMarker = value; }
		}
		internal virtual System.Windows.Forms.Label lblMarkerMode {
			get { return _lblMarkerMode; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblMarkerMode = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbMarkerModeStandard {
			get { return _rdbMarkerModeStandard; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbMarkerModeStandard = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbMarkerModeSimple {
			get { return _rdbMarkerModeSimple; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbMarkerModeSimple = value; }
		}
		internal virtual System.Windows.Forms.NumericUpDown nudMarkerSize {
			get { return _nudMarkerSize; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = nudMarkerSize_ValueChanged;
				if (_nudMarkerSize != null) {
					_nudMarkerSize.ValueChanged -= handler;
				}
				_nudMarkerSize = value;
				if (_nudMarkerSize != null) {
					_nudMarkerSize.ValueChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Label lblMarkerSize {
			get { return _lblMarkerSize; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblMarkerSize = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Right_Bottom {
			get { return _ObjectMarker_Right_Bottom; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Right_Bottom = value; }
		}
		internal virtual System.Windows.Forms.Button btnObjectMarker {
			get { return _btnObjectMarker; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = Button1_Click;
				if (_btnObjectMarker != null) {
					_btnObjectMarker.Click -= handler;
				}
				_btnObjectMarker = value;
				if (_btnObjectMarker != null) {
					_btnObjectMarker.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Right_Middle {
			get { return _ObjectMarker_Right_Middle; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Right_Middle = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Right_Top {
			get { return _ObjectMarker_Right_Top; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Right_Top = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Middle_Bottom {
			get { return _ObjectMarker_Middle_Bottom; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Middle_Bottom = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Left_Top {
			get { return _ObjectMarker_Left_Top; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Left_Top = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Middle_Top {
			get { return _ObjectMarker_Middle_Top; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Middle_Top = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Left_Middle {
			get { return _ObjectMarker_Left_Middle; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Left_Middle = value; }
		}
		internal virtual System.Windows.Forms.Label ObjectMarker_Left_Bottom {
			get { return _ObjectMarker_Left_Bottom; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ObjectMarker_Left_Bottom = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabEditorLanguage {
			get { return _tabEditorLanguage; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabEditorLanguage = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpEditorLanguage {
			get { return _grpEditorLanguage; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpEditorLanguage = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbEnglish {
			get { return _rdbEnglish; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbEnglish = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdbGerman {
			get { return _rdbGerman; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdbGerman = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabPassword {
			get { return _tabPassword; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabPassword = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkEnablePass {
			get { return _chkEnablePass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkEnablePass = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpChangePass {
			get { return _grpChangePass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpChangePass = value; }
		}
		internal virtual System.Windows.Forms.Label lblSafety {
			get { return _lblSafety; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblSafety = value; }
		}
		internal virtual System.Windows.Forms.Label lblPwdSafety {
			get { return _lblPwdSafety; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblPwdSafety = value; }
		}
		internal virtual System.Windows.Forms.ProgressBar prgPasswordStrength {
			get { return _prgPasswordStrength; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _prgPasswordStrength = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtConfirmPass {
			get { return _txtConfirmPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtConfirmPass = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtNewPass {
			get { return _txtNewPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = txtNewPass_TextChanged;
				if (_txtNewPass != null) {
					_txtNewPass.TextChanged -= handler;
				}
				_txtNewPass = value;
				if (_txtNewPass != null) {
					_txtNewPass.TextChanged += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.Label lblConfirmPass {
			get { return _lblConfirmPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblConfirmPass = value; }
		}
		internal virtual System.Windows.Forms.Label lblNewPass {
			get { return _lblNewPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblNewPass = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtCurrentPass {
			get { return _txtCurrentPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtCurrentPass = value; }
		}
		internal virtual System.Windows.Forms.Label lblCurrentPass {
			get { return _lblCurrentPass; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblCurrentPass = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabRaster {
			get { return _tabRaster; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabRaster = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpRaster {
			get { return _grpRaster; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpRaster = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkSnapToGrid {
			get { return _chkSnapToGrid; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkSnapToGrid = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdb25 {
			get { return _rdb25; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdb25 = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdb20 {
			get { return _rdb20; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdb20 = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdb15 {
			get { return _rdb15; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdb15 = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdb10 {
			get { return _rdb10; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdb10 = value; }
		}
		internal virtual System.Windows.Forms.RadioButton rdb5 {
			get { return _rdb5; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _rdb5 = value; }
		}
		internal virtual System.Windows.Forms.Label lblRasterDist {
			get { return _lblRasterDist; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblRasterDist = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkRaster {
			get { return _chkRaster; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkRaster = value; }
		}
		internal virtual System.Windows.Forms.TabControl tabEditorSettings {
			get { return _tabEditorSettings; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabEditorSettings = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabProjectDirectory {
			get { return _tabProjectDirectory; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabProjectDirectory = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpProjectDirectory {
			get { return _grpProjectDirectory; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpProjectDirectory = value; }
		}
		internal virtual System.Windows.Forms.Button btnChangeProjectDir {
			get { return _btnChangeProjectDir; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = btnChangeProjectDir_Click;
				if (_btnChangeProjectDir != null) {
					_btnChangeProjectDir.Click -= handler;
				}
				_btnChangeProjectDir = value;
				if (_btnChangeProjectDir != null) {
					_btnChangeProjectDir.Click += handler;
				}
			}
		}
		internal virtual System.Windows.Forms.TextBox txtProjectDirectory {
			get { return _txtProjectDirectory; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtProjectDirectory = value; }
		}
		internal virtual System.Windows.Forms.TabPage TabVarWiz {
			get { return _TabVarWiz; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _TabVarWiz = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkVarWiz_Overwrite {
			get { return _chkVarWiz_Overwrite; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkVarWiz_Overwrite = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkVarWiz_CreateNames {
			get { return _chkVarWiz_CreateNames; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkVarWiz_CreateNames = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkVarWiz_Active {
			get { return _chkVarWiz_Active; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkVarWiz_Active = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpVarWiz {
			get { return _grpVarWiz; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpVarWiz = value; }
		}
		internal virtual System.Windows.Forms.TabPage tabOnlineUpdate {
			get { return _tabOnlineUpdate; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _tabOnlineUpdate = value; }
		}
		internal virtual System.Windows.Forms.GroupBox grpOnlineUpdate {
			get { return _grpOnlineUpdate; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _grpOnlineUpdate = value; }
		}
		internal virtual System.Windows.Forms.Label lblDomain {
			get { return _lblDomain; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblDomain = value; }
		}
		internal virtual System.Windows.Forms.Label lblPassword {
			get { return _lblPassword; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblPassword = value; }
		}
		internal virtual System.Windows.Forms.Label lblUserName {
			get { return _lblUserName; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblUserName = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtPassword {
			get { return _txtPassword; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtPassword = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtUserName {
			get { return _txtUserName; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtUserName = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtAddress {
			get { return _txtAddress; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtAddress = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkUseProxy {
			get { return _chkUseProxy; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkUseProxy = value; }
		}
		internal virtual System.Windows.Forms.TextBox txtDomain {
			get { return _txtDomain; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtDomain = value; }
		}
		internal virtual System.Windows.Forms.Label lblAddress {
			get { return _lblAddress; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblAddress = value; }
		}
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
			get { return _DataGridViewTextBoxColumn1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _DataGridViewTextBoxColumn1 = value; }
		}
		internal virtual System.Windows.Forms.Label lblIntelliSensitivity {
			get { return _lblIntelliSensitivity; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _lblIntelliSensitivity = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkIntelliBitCount {
			get { return _chkIntelliBitCount; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkIntelliBitCount = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkIntelliOffset {
			get { return _chkIntelliOffset; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkIntelliOffset = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkIntelliPV {
			get { return _chkIntelliPV; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkIntelliPV = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkIntelliGroup {
			get { return _chkIntelliGroup; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkIntelliGroup = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkVarWiz_ExpertMode {
			get { return _chkVarWiz_ExpertMode; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkVarWiz_ExpertMode = value; }
		}
		internal virtual System.Windows.Forms.CheckBox chkNoOnlineConnection {
			get { return _chkNoOnlineConnection; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _chkNoOnlineConnection = value; }
		}
	}
}
