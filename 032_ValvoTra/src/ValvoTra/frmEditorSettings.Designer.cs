using Microsoft.VisualBasic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmEditorSettings : System.Windows.Forms.Form
    {
        //Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
        //Kann mit dem Windows Form-Designer modifiziert werden.
        //Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        //Note: the following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmEditorSettings));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cdMarkerColor = new System.Windows.Forms.ColorDialog();
            this.tabIntelliVDF = new System.Windows.Forms.TabPage();
            this.grpIntelliVDF = new System.Windows.Forms.GroupBox();
            this.chkIntelliBitCount = new System.Windows.Forms.CheckBox();
            this.chkIntelliOffset = new System.Windows.Forms.CheckBox();
            this.chkIntelliPV = new System.Windows.Forms.CheckBox();
            this.chkIntelliGroup = new System.Windows.Forms.CheckBox();
            this.lblIntelliSensitivity = new System.Windows.Forms.Label();
            this.rdbIntelliScopeProject = new System.Windows.Forms.RadioButton();
            this.rdbIntelliScopePic = new System.Windows.Forms.RadioButton();
            this.lblIntelliScope = new System.Windows.Forms.Label();
            this.chkIntelliVDFActive = new System.Windows.Forms.CheckBox();
            this.tabShortCuts = new System.Windows.Forms.TabPage();
            this.btnResetShortCutDefaults = new System.Windows.Forms.Button();
            this.dgvShortCuts = new System.Windows.Forms.DataGridView();
            this.clmShortCuts = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tabToolTips = new System.Windows.Forms.TabPage();
            this.grpToolTips = new System.Windows.Forms.GroupBox();
            this.chkToolTips = new System.Windows.Forms.CheckBox();
            this.picToolTips = new System.Windows.Forms.PictureBox();
            this.tabRubberband = new System.Windows.Forms.TabPage();
            this.grpRubberBand = new System.Windows.Forms.GroupBox();
            this.rdbRubberBandB = new System.Windows.Forms.RadioButton();
            this.rdbRubberBandA = new System.Windows.Forms.RadioButton();
            this.picRubberBandB = new System.Windows.Forms.PictureBox();
            this.picRubberBandA = new System.Windows.Forms.PictureBox();
            this.tabObjectMarker = new System.Windows.Forms.TabPage();
            this.grpObjectMarker = new System.Windows.Forms.GroupBox();
            this.lblMarkerMode = new System.Windows.Forms.Label();
            this.rdbMarkerModeStandard = new System.Windows.Forms.RadioButton();
            this.rdbMarkerModeSimple = new System.Windows.Forms.RadioButton();
            this.nudMarkerSize = new System.Windows.Forms.NumericUpDown();
            this.lblMarkerSize = new System.Windows.Forms.Label();
            this.ObjectMarker_Right_Bottom = new System.Windows.Forms.Label();
            this.btnObjectMarker = new System.Windows.Forms.Button();
            this.ObjectMarker_Right_Middle = new System.Windows.Forms.Label();
            this.ObjectMarker_Right_Top = new System.Windows.Forms.Label();
            this.ObjectMarker_Middle_Bottom = new System.Windows.Forms.Label();
            this.ObjectMarker_Left_Top = new System.Windows.Forms.Label();
            this.ObjectMarker_Middle_Top = new System.Windows.Forms.Label();
            this.ObjectMarker_Left_Middle = new System.Windows.Forms.Label();
            this.ObjectMarker_Left_Bottom = new System.Windows.Forms.Label();
            this.tabEditorLanguage = new System.Windows.Forms.TabPage();
            this.grpEditorLanguage = new System.Windows.Forms.GroupBox();
            this.rdbFrench = new System.Windows.Forms.RadioButton();
            this.rdbGreek = new System.Windows.Forms.RadioButton();
            this.rdbPolish = new System.Windows.Forms.RadioButton();
            this.rdbEnglish = new System.Windows.Forms.RadioButton();
            this.rdbGerman = new System.Windows.Forms.RadioButton();
            this.tabPassword = new System.Windows.Forms.TabPage();
            this.chkEnablePass = new System.Windows.Forms.CheckBox();
            this.grpChangePass = new System.Windows.Forms.GroupBox();
            this.lblSafety = new System.Windows.Forms.Label();
            this.lblPwdSafety = new System.Windows.Forms.Label();
            this.prgPasswordStrength = new System.Windows.Forms.ProgressBar();
            this.txtConfirmPass = new System.Windows.Forms.TextBox();
            this.txtNewPass = new System.Windows.Forms.TextBox();
            this.lblConfirmPass = new System.Windows.Forms.Label();
            this.lblNewPass = new System.Windows.Forms.Label();
            this.txtCurrentPass = new System.Windows.Forms.TextBox();
            this.lblCurrentPass = new System.Windows.Forms.Label();
            this.tabRaster = new System.Windows.Forms.TabPage();
            this.grpRaster = new System.Windows.Forms.GroupBox();
            this.chkSnapToGrid = new System.Windows.Forms.CheckBox();
            this.rdb25 = new System.Windows.Forms.RadioButton();
            this.rdb20 = new System.Windows.Forms.RadioButton();
            this.rdb15 = new System.Windows.Forms.RadioButton();
            this.rdb10 = new System.Windows.Forms.RadioButton();
            this.rdb5 = new System.Windows.Forms.RadioButton();
            this.lblRasterDist = new System.Windows.Forms.Label();
            this.chkRaster = new System.Windows.Forms.CheckBox();
            this.tabEditorSettings = new System.Windows.Forms.TabControl();
            this.tabProjectDirectory = new System.Windows.Forms.TabPage();
            this.grpStyleDirectory = new System.Windows.Forms.GroupBox();
            this.btnStyleDirectory = new System.Windows.Forms.Button();
            this.txtStyleDirectory = new System.Windows.Forms.TextBox();
            this.grpProjectDirectory = new System.Windows.Forms.GroupBox();
            this.btnChangeProjectDir = new System.Windows.Forms.Button();
            this.txtProjectDirectory = new System.Windows.Forms.TextBox();
            this.TabVarWiz = new System.Windows.Forms.TabPage();
            this.grpVarWiz = new System.Windows.Forms.GroupBox();
            this.chkVarWiz_RegisterPlaceholder = new System.Windows.Forms.CheckBox();
            this.chkVarWiz_DatenBereichManuell = new System.Windows.Forms.CheckBox();
            this.chkVarWiz_ExpertMode = new System.Windows.Forms.CheckBox();
            this.chkVarWiz_Active = new System.Windows.Forms.CheckBox();
            this.chkVarWiz_CreateNames = new System.Windows.Forms.CheckBox();
            this.chkVarWiz_Overwrite = new System.Windows.Forms.CheckBox();
            this.tabOnlineUpdate = new System.Windows.Forms.TabPage();
            this.grpOnlineUpdate = new System.Windows.Forms.GroupBox();
            this.chkNoOnlineConnection = new System.Windows.Forms.CheckBox();
            this.txtDomain = new System.Windows.Forms.TextBox();
            this.chkUseProxy = new System.Windows.Forms.CheckBox();
            this.lblAddress = new System.Windows.Forms.Label();
            this.lblDomain = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.lblUserName = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.txtAddress = new System.Windows.Forms.TextBox();
            this.tabTransmitProject = new System.Windows.Forms.TabPage();
            this.grpRemoteDisplay = new System.Windows.Forms.GroupBox();
            this.btnRemoteDisplay = new System.Windows.Forms.Button();
            this.txtRemoteDisplay = new System.Windows.Forms.TextBox();
            this.tabSymbolLibrary = new System.Windows.Forms.TabPage();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.chkConfirmDeleteSymbols = new System.Windows.Forms.CheckBox();
            this.chkConfirmOverwriteSymbols = new System.Windows.Forms.CheckBox();
            this.chkEditSymbolsDefaultApp = new System.Windows.Forms.CheckBox();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.btnSymbolDirectory = new System.Windows.Forms.Button();
            this.txtSymbolDirectory = new System.Windows.Forms.TextBox();
            this.tabIntelliVDF.SuspendLayout();
            this.grpIntelliVDF.SuspendLayout();
            this.tabShortCuts.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.dgvShortCuts).BeginInit();
            this.tabToolTips.SuspendLayout();
            this.grpToolTips.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.picToolTips).BeginInit();
            this.tabRubberband.SuspendLayout();
            this.grpRubberBand.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.picRubberBandB).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.picRubberBandA).BeginInit();
            this.tabObjectMarker.SuspendLayout();
            this.grpObjectMarker.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.nudMarkerSize).BeginInit();
            this.tabEditorLanguage.SuspendLayout();
            this.grpEditorLanguage.SuspendLayout();
            this.tabPassword.SuspendLayout();
            this.grpChangePass.SuspendLayout();
            this.tabRaster.SuspendLayout();
            this.grpRaster.SuspendLayout();
            this.tabEditorSettings.SuspendLayout();
            this.tabProjectDirectory.SuspendLayout();
            this.grpStyleDirectory.SuspendLayout();
            this.grpProjectDirectory.SuspendLayout();
            this.TabVarWiz.SuspendLayout();
            this.grpVarWiz.SuspendLayout();
            this.tabOnlineUpdate.SuspendLayout();
            this.grpOnlineUpdate.SuspendLayout();
            this.tabTransmitProject.SuspendLayout();
            this.grpRemoteDisplay.SuspendLayout();
            this.tabSymbolLibrary.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.GroupBox2.SuspendLayout();
            this.SuspendLayout();
            //
            //btnOK
            //
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnOK_24;
            this.btnOK.Location = new System.Drawing.Point(210, 367);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(108, 29);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "*btnOK";
            this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnOK.UseVisualStyleBackColor = true;
            //
            //btnCancel
            //
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnCancel.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(324, 367);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(108, 29);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            //
            //tabIntelliVDF
            //
            this.tabIntelliVDF.Controls.Add(this.grpIntelliVDF);
            this.tabIntelliVDF.Location = new System.Drawing.Point(4, 112);
            this.tabIntelliVDF.Name = "tabIntelliVDF";
            this.tabIntelliVDF.Size = new System.Drawing.Size(417, 233);
            this.tabIntelliVDF.TabIndex = 11;
            this.tabIntelliVDF.Text = "*frmEditorSettings_tabIntelliVDF";
            this.tabIntelliVDF.UseVisualStyleBackColor = true;
            //
            //grpIntelliVDF
            //
            this.grpIntelliVDF.Controls.Add(this.chkIntelliBitCount);
            this.grpIntelliVDF.Controls.Add(this.chkIntelliOffset);
            this.grpIntelliVDF.Controls.Add(this.chkIntelliPV);
            this.grpIntelliVDF.Controls.Add(this.chkIntelliGroup);
            this.grpIntelliVDF.Controls.Add(this.lblIntelliSensitivity);
            this.grpIntelliVDF.Controls.Add(this.rdbIntelliScopeProject);
            this.grpIntelliVDF.Controls.Add(this.rdbIntelliScopePic);
            this.grpIntelliVDF.Controls.Add(this.lblIntelliScope);
            this.grpIntelliVDF.Controls.Add(this.chkIntelliVDFActive);
            this.grpIntelliVDF.Location = new System.Drawing.Point(15, 10);
            this.grpIntelliVDF.Name = "grpIntelliVDF";
            this.grpIntelliVDF.Size = new System.Drawing.Size(250, 193);
            this.grpIntelliVDF.TabIndex = 0;
            this.grpIntelliVDF.TabStop = false;
            this.grpIntelliVDF.Text = "*frmEditorSettings_grpIntelliVDF";
            //
            //chkIntelliBitCount
            //
            this.chkIntelliBitCount.AutoSize = true;
            this.chkIntelliBitCount.Enabled = false;
            this.chkIntelliBitCount.Location = new System.Drawing.Point(110, 171);
            this.chkIntelliBitCount.Name = "chkIntelliBitCount";
            this.chkIntelliBitCount.Size = new System.Drawing.Size(95, 17);
            this.chkIntelliBitCount.TabIndex = 8;
            this.chkIntelliBitCount.Text = "*VDFBitAnzahl";
            this.chkIntelliBitCount.UseVisualStyleBackColor = true;
            //
            //chkIntelliOffset
            //
            this.chkIntelliOffset.AutoSize = true;
            this.chkIntelliOffset.Enabled = false;
            this.chkIntelliOffset.Location = new System.Drawing.Point(110, 148);
            this.chkIntelliOffset.Name = "chkIntelliOffset";
            this.chkIntelliOffset.Size = new System.Drawing.Size(79, 17);
            this.chkIntelliOffset.TabIndex = 7;
            this.chkIntelliOffset.Text = "*VDFOffset";
            this.chkIntelliOffset.UseVisualStyleBackColor = true;
            //
            //chkIntelliPV
            //
            this.chkIntelliPV.AutoSize = true;
            this.chkIntelliPV.Enabled = false;
            this.chkIntelliPV.Location = new System.Drawing.Point(110, 125);
            this.chkIntelliPV.Name = "chkIntelliPV";
            this.chkIntelliPV.Size = new System.Drawing.Size(65, 17);
            this.chkIntelliPV.TabIndex = 6;
            this.chkIntelliPV.Text = "*VDFPV";
            this.chkIntelliPV.UseVisualStyleBackColor = true;
            //
            //chkIntelliGroup
            //
            this.chkIntelliGroup.AutoSize = true;
            this.chkIntelliGroup.Enabled = false;
            this.chkIntelliGroup.Location = new System.Drawing.Point(110, 102);
            this.chkIntelliGroup.Name = "chkIntelliGroup";
            this.chkIntelliGroup.Size = new System.Drawing.Size(86, 17);
            this.chkIntelliGroup.TabIndex = 5;
            this.chkIntelliGroup.Text = "*VDFGruppe";
            this.chkIntelliGroup.UseVisualStyleBackColor = true;
            //
            //lblIntelliSensitivity
            //
            this.lblIntelliSensitivity.AutoSize = true;
            this.lblIntelliSensitivity.Enabled = false;
            this.lblIntelliSensitivity.Location = new System.Drawing.Point(35, 103);
            this.lblIntelliSensitivity.Name = "lblIntelliSensitivity";
            this.lblIntelliSensitivity.Size = new System.Drawing.Size(177, 13);
            this.lblIntelliSensitivity.TabIndex = 4;
            this.lblIntelliSensitivity.Text = "*frmEditorSettings_lblIntelliSensitivity";
            //
            //rdbIntelliScopeProject
            //
            this.rdbIntelliScopeProject.AutoSize = true;
            this.rdbIntelliScopeProject.Enabled = false;
            this.rdbIntelliScopeProject.Location = new System.Drawing.Point(110, 74);
            this.rdbIntelliScopeProject.Name = "rdbIntelliScopeProject";
            this.rdbIntelliScopeProject.Size = new System.Drawing.Size(107, 17);
            this.rdbIntelliScopeProject.TabIndex = 3;
            this.rdbIntelliScopeProject.TabStop = true;
            this.rdbIntelliScopeProject.Text = "*Project_Generell";
            this.rdbIntelliScopeProject.UseVisualStyleBackColor = true;
            //
            //rdbIntelliScopePic
            //
            this.rdbIntelliScopePic.AutoSize = true;
            this.rdbIntelliScopePic.Enabled = false;
            this.rdbIntelliScopePic.Location = new System.Drawing.Point(110, 51);
            this.rdbIntelliScopePic.Name = "rdbIntelliScopePic";
            this.rdbIntelliScopePic.Size = new System.Drawing.Size(107, 17);
            this.rdbIntelliScopePic.TabIndex = 2;
            this.rdbIntelliScopePic.TabStop = true;
            this.rdbIntelliScopePic.Text = "*Picture_Generell";
            this.rdbIntelliScopePic.UseVisualStyleBackColor = true;
            //
            //lblIntelliScope
            //
            this.lblIntelliScope.AutoSize = true;
            this.lblIntelliScope.Enabled = false;
            this.lblIntelliScope.Location = new System.Drawing.Point(35, 51);
            this.lblIntelliScope.Name = "lblIntelliScope";
            this.lblIntelliScope.Size = new System.Drawing.Size(161, 13);
            this.lblIntelliScope.TabIndex = 1;
            this.lblIntelliScope.Text = "*frmEditorSettings_lblIntelliScope";
            //
            //chkIntelliVDFActive
            //
            this.chkIntelliVDFActive.AutoSize = true;
            this.chkIntelliVDFActive.Location = new System.Drawing.Point(13, 19);
            this.chkIntelliVDFActive.Name = "chkIntelliVDFActive";
            this.chkIntelliVDFActive.Size = new System.Drawing.Size(208, 17);
            this.chkIntelliVDFActive.TabIndex = 0;
            this.chkIntelliVDFActive.Text = "*frmEditorSettings_chkIntelliVDFActive";
            this.chkIntelliVDFActive.UseVisualStyleBackColor = true;
            //
            //tabShortCuts
            //
            this.tabShortCuts.Controls.Add(this.btnResetShortCutDefaults);
            this.tabShortCuts.Controls.Add(this.dgvShortCuts);
            this.tabShortCuts.Location = new System.Drawing.Point(4, 112);
            this.tabShortCuts.Name = "tabShortCuts";
            this.tabShortCuts.Padding = new System.Windows.Forms.Padding(3);
            this.tabShortCuts.Size = new System.Drawing.Size(417, 233);
            this.tabShortCuts.TabIndex = 10;
            this.tabShortCuts.Text = "*frmEditorSettings_tabShortCuts";
            this.tabShortCuts.UseVisualStyleBackColor = true;
            //
            //btnResetShortCutDefaults
            //
            this.btnResetShortCutDefaults.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnResetShortCutDefaults.Location = new System.Drawing.Point(213, 944);
            this.btnResetShortCutDefaults.Name = "btnResetShortCutDefaults";
            this.btnResetShortCutDefaults.Size = new System.Drawing.Size(193, 19);
            this.btnResetShortCutDefaults.TabIndex = 1;
            this.btnResetShortCutDefaults.Text = "*frmEditorSettings_btnResetShortCutDefaults";
            this.btnResetShortCutDefaults.UseVisualStyleBackColor = true;
            //
            //dgvShortCuts
            //
            this.dgvShortCuts.AllowUserToAddRows = false;
            this.dgvShortCuts.AllowUserToDeleteRows = false;
            this.dgvShortCuts.AllowUserToResizeColumns = false;
            this.dgvShortCuts.AllowUserToResizeRows = false;
            this.dgvShortCuts.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.dgvShortCuts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvShortCuts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.clmShortCuts });
            this.dgvShortCuts.Location = new System.Drawing.Point(12, 12);
            this.dgvShortCuts.Name = "dgvShortCuts";
            this.dgvShortCuts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            this.dgvShortCuts.RowTemplate.Height = 17;
            this.dgvShortCuts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvShortCuts.Size = new System.Drawing.Size(394, 926);
            this.dgvShortCuts.TabIndex = 0;
            //
            //clmShortCuts
            //
            this.clmShortCuts.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.clmShortCuts.HeaderText = "ShortCut";
            this.clmShortCuts.Name = "clmShortCuts";
            this.clmShortCuts.ReadOnly = true;
            this.clmShortCuts.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.clmShortCuts.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            //
            //tabToolTips
            //
            this.tabToolTips.Controls.Add(this.grpToolTips);
            this.tabToolTips.Location = new System.Drawing.Point(4, 112);
            this.tabToolTips.Name = "tabToolTips";
            this.tabToolTips.Padding = new System.Windows.Forms.Padding(3);
            this.tabToolTips.Size = new System.Drawing.Size(417, 233);
            this.tabToolTips.TabIndex = 9;
            this.tabToolTips.Text = "*frmEditorSettings_tabToolTips";
            this.tabToolTips.UseVisualStyleBackColor = true;
            //
            //grpToolTips
            //
            this.grpToolTips.Controls.Add(this.chkToolTips);
            this.grpToolTips.Controls.Add(this.picToolTips);
            this.grpToolTips.Location = new System.Drawing.Point(15, 10);
            this.grpToolTips.Name = "grpToolTips";
            this.grpToolTips.Size = new System.Drawing.Size(211, 127);
            this.grpToolTips.TabIndex = 2;
            this.grpToolTips.TabStop = false;
            this.grpToolTips.Text = "*frmEditorSettings_grpToolTips";
            //
            //chkToolTips
            //
            this.chkToolTips.AutoSize = true;
            this.chkToolTips.Location = new System.Drawing.Point(16, 23);
            this.chkToolTips.Name = "chkToolTips";
            this.chkToolTips.Size = new System.Drawing.Size(135, 17);
            this.chkToolTips.TabIndex = 0;
            this.chkToolTips.Text = "*Appearance_ToolTips";
            this.chkToolTips.UseVisualStyleBackColor = true;
            //
            //picToolTips
            //
            this.picToolTips.ErrorImage = (System.Drawing.Image)resources.GetObject("picToolTips.ErrorImage");
            this.picToolTips.Image = (System.Drawing.Image)resources.GetObject("picToolTips.Image");
            this.picToolTips.Location = new System.Drawing.Point(91, 19);
            this.picToolTips.Name = "picToolTips";
            this.picToolTips.Size = new System.Drawing.Size(114, 98);
            this.picToolTips.TabIndex = 1;
            this.picToolTips.TabStop = false;
            //
            //tabRubberband
            //
            this.tabRubberband.Controls.Add(this.grpRubberBand);
            this.tabRubberband.Location = new System.Drawing.Point(4, 112);
            this.tabRubberband.Name = "tabRubberband";
            this.tabRubberband.Size = new System.Drawing.Size(417, 233);
            this.tabRubberband.TabIndex = 8;
            this.tabRubberband.Text = "*frmEditorSettings_tabRubberband";
            this.tabRubberband.UseVisualStyleBackColor = true;
            //
            //grpRubberBand
            //
            this.grpRubberBand.Controls.Add(this.rdbRubberBandB);
            this.grpRubberBand.Controls.Add(this.rdbRubberBandA);
            this.grpRubberBand.Controls.Add(this.picRubberBandB);
            this.grpRubberBand.Controls.Add(this.picRubberBandA);
            this.grpRubberBand.Location = new System.Drawing.Point(15, 10);
            this.grpRubberBand.Name = "grpRubberBand";
            this.grpRubberBand.Size = new System.Drawing.Size(313, 285);
            this.grpRubberBand.TabIndex = 0;
            this.grpRubberBand.TabStop = false;
            this.grpRubberBand.Text = "*frmEditorSettings_grpRubberBand";
            //
            //rdbRubberBandB
            //
            this.rdbRubberBandB.AutoSize = true;
            this.rdbRubberBandB.Location = new System.Drawing.Point(15, 155);
            this.rdbRubberBandB.Name = "rdbRubberBandB";
            this.rdbRubberBandB.Size = new System.Drawing.Size(196, 17);
            this.rdbRubberBandB.TabIndex = 5;
            this.rdbRubberBandB.TabStop = true;
            this.rdbRubberBandB.Text = "*frmEditorSettings_rdbRubberBandB";
            this.rdbRubberBandB.UseVisualStyleBackColor = true;
            //
            //rdbRubberBandA
            //
            this.rdbRubberBandA.AutoSize = true;
            this.rdbRubberBandA.Location = new System.Drawing.Point(15, 19);
            this.rdbRubberBandA.Name = "rdbRubberBandA";
            this.rdbRubberBandA.Size = new System.Drawing.Size(196, 17);
            this.rdbRubberBandA.TabIndex = 4;
            this.rdbRubberBandA.TabStop = true;
            this.rdbRubberBandA.Text = "*frmEditorSettings_rdbRubberBandA";
            this.rdbRubberBandA.UseVisualStyleBackColor = true;
            //
            //picRubberBandB
            //
            this.picRubberBandB.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.Rubberband2;
            this.picRubberBandB.Location = new System.Drawing.Point(150, 155);
            this.picRubberBandB.Name = "picRubberBandB";
            this.picRubberBandB.Size = new System.Drawing.Size(146, 130);
            this.picRubberBandB.TabIndex = 3;
            this.picRubberBandB.TabStop = false;
            //
            //picRubberBandA
            //
            this.picRubberBandA.Image = (System.Drawing.Image)ValvoTra.My.Resources.Resources.Rubberband1;
            this.picRubberBandA.Location = new System.Drawing.Point(150, 19);
            this.picRubberBandA.Name = "picRubberBandA";
            this.picRubberBandA.Size = new System.Drawing.Size(146, 130);
            this.picRubberBandA.TabIndex = 2;
            this.picRubberBandA.TabStop = false;
            //
            //tabObjectMarker
            //
            this.tabObjectMarker.Controls.Add(this.grpObjectMarker);
            this.tabObjectMarker.Location = new System.Drawing.Point(4, 112);
            this.tabObjectMarker.Name = "tabObjectMarker";
            this.tabObjectMarker.Padding = new System.Windows.Forms.Padding(3);
            this.tabObjectMarker.Size = new System.Drawing.Size(417, 233);
            this.tabObjectMarker.TabIndex = 7;
            this.tabObjectMarker.Text = "*frmEditorSettings_tabObjectMarker";
            this.tabObjectMarker.UseVisualStyleBackColor = true;
            //
            //grpObjectMarker
            //
            this.grpObjectMarker.Controls.Add(this.lblMarkerMode);
            this.grpObjectMarker.Controls.Add(this.rdbMarkerModeStandard);
            this.grpObjectMarker.Controls.Add(this.rdbMarkerModeSimple);
            this.grpObjectMarker.Controls.Add(this.nudMarkerSize);
            this.grpObjectMarker.Controls.Add(this.lblMarkerSize);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Right_Bottom);
            this.grpObjectMarker.Controls.Add(this.btnObjectMarker);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Right_Middle);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Right_Top);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Middle_Bottom);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Left_Top);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Middle_Top);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Left_Middle);
            this.grpObjectMarker.Controls.Add(this.ObjectMarker_Left_Bottom);
            this.grpObjectMarker.Location = new System.Drawing.Point(15, 10);
            this.grpObjectMarker.Name = "grpObjectMarker";
            this.grpObjectMarker.Size = new System.Drawing.Size(216, 187);
            this.grpObjectMarker.TabIndex = 0;
            this.grpObjectMarker.TabStop = false;
            this.grpObjectMarker.Text = "*frmEditorSettings_grpObjectMarker";
            //
            //lblMarkerMode
            //
            this.lblMarkerMode.AutoSize = true;
            this.lblMarkerMode.Location = new System.Drawing.Point(13, 113);
            this.lblMarkerMode.Name = "lblMarkerMode";
            this.lblMarkerMode.Size = new System.Drawing.Size(166, 13);
            this.lblMarkerMode.TabIndex = 56;
            this.lblMarkerMode.Text = "*frmEditorSettings_lblMarkerMode";
            //
            //rdbMarkerModeStandard
            //
            this.rdbMarkerModeStandard.AutoSize = true;
            this.rdbMarkerModeStandard.Location = new System.Drawing.Point(23, 152);
            this.rdbMarkerModeStandard.Name = "rdbMarkerModeStandard";
            this.rdbMarkerModeStandard.Size = new System.Drawing.Size(205, 17);
            this.rdbMarkerModeStandard.TabIndex = 55;
            this.rdbMarkerModeStandard.TabStop = true;
            this.rdbMarkerModeStandard.Text = "*frmEditorSettings_rdbMarkerStandard";
            this.rdbMarkerModeStandard.UseVisualStyleBackColor = true;
            //
            //rdbMarkerModeSimple
            //
            this.rdbMarkerModeSimple.AutoSize = true;
            this.rdbMarkerModeSimple.Location = new System.Drawing.Point(23, 129);
            this.rdbMarkerModeSimple.Name = "rdbMarkerModeSimple";
            this.rdbMarkerModeSimple.Size = new System.Drawing.Size(193, 17);
            this.rdbMarkerModeSimple.TabIndex = 54;
            this.rdbMarkerModeSimple.TabStop = true;
            this.rdbMarkerModeSimple.Text = "*frmEditorSettings_rdbMarkerSimple";
            this.rdbMarkerModeSimple.UseVisualStyleBackColor = true;
            //
            //nudMarkerSize
            //
            this.nudMarkerSize.Location = new System.Drawing.Point(107, 82);
            this.nudMarkerSize.Maximum = new decimal(new int[] { 10, 0, 0, 0 });
            this.nudMarkerSize.Minimum = new decimal(new int[] { 3, 0, 0, 0 });
            this.nudMarkerSize.Name = "nudMarkerSize";
            this.nudMarkerSize.Size = new System.Drawing.Size(44, 20);
            this.nudMarkerSize.TabIndex = 53;
            this.nudMarkerSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudMarkerSize.Value = new decimal(new int[] { 3, 0, 0, 0 });
            //
            //lblMarkerSize
            //
            this.lblMarkerSize.AutoSize = true;
            this.lblMarkerSize.Location = new System.Drawing.Point(13, 84);
            this.lblMarkerSize.Name = "lblMarkerSize";
            this.lblMarkerSize.Size = new System.Drawing.Size(159, 13);
            this.lblMarkerSize.TabIndex = 52;
            this.lblMarkerSize.Text = "*frmEditorSettings_lblMarkerSize";
            //
            //ObjectMarker_Right_Bottom
            //
            this.ObjectMarker_Right_Bottom.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Right_Bottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Right_Bottom.Enabled = false;
            this.ObjectMarker_Right_Bottom.Location = new System.Drawing.Point(107, 56);
            this.ObjectMarker_Right_Bottom.Name = "ObjectMarker_Right_Bottom";
            this.ObjectMarker_Right_Bottom.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Right_Bottom.TabIndex = 51;
            this.ObjectMarker_Right_Bottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //btnObjectMarker
            //
            this.btnObjectMarker.Location = new System.Drawing.Point(23, 28);
            this.btnObjectMarker.Name = "btnObjectMarker";
            this.btnObjectMarker.Size = new System.Drawing.Size(84, 28);
            this.btnObjectMarker.TabIndex = 1;
            this.btnObjectMarker.Text = "*frmEditorSettings_btnObjectMarker";
            this.btnObjectMarker.UseVisualStyleBackColor = true;
            //
            //ObjectMarker_Right_Middle
            //
            this.ObjectMarker_Right_Middle.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Right_Middle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Right_Middle.Enabled = false;
            this.ObjectMarker_Right_Middle.Location = new System.Drawing.Point(107, 39);
            this.ObjectMarker_Right_Middle.Name = "ObjectMarker_Right_Middle";
            this.ObjectMarker_Right_Middle.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Right_Middle.TabIndex = 50;
            this.ObjectMarker_Right_Middle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Right_Top
            //
            this.ObjectMarker_Right_Top.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Right_Top.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Right_Top.Enabled = false;
            this.ObjectMarker_Right_Top.Location = new System.Drawing.Point(107, 21);
            this.ObjectMarker_Right_Top.Name = "ObjectMarker_Right_Top";
            this.ObjectMarker_Right_Top.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Right_Top.TabIndex = 49;
            this.ObjectMarker_Right_Top.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Middle_Bottom
            //
            this.ObjectMarker_Middle_Bottom.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Middle_Bottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Middle_Bottom.Enabled = false;
            this.ObjectMarker_Middle_Bottom.Location = new System.Drawing.Point(63, 56);
            this.ObjectMarker_Middle_Bottom.Name = "ObjectMarker_Middle_Bottom";
            this.ObjectMarker_Middle_Bottom.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Middle_Bottom.TabIndex = 48;
            this.ObjectMarker_Middle_Bottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Left_Top
            //
            this.ObjectMarker_Left_Top.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Left_Top.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Left_Top.Enabled = false;
            this.ObjectMarker_Left_Top.Location = new System.Drawing.Point(16, 21);
            this.ObjectMarker_Left_Top.Name = "ObjectMarker_Left_Top";
            this.ObjectMarker_Left_Top.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Left_Top.TabIndex = 44;
            this.ObjectMarker_Left_Top.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Middle_Top
            //
            this.ObjectMarker_Middle_Top.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Middle_Top.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Middle_Top.Enabled = false;
            this.ObjectMarker_Middle_Top.Location = new System.Drawing.Point(63, 21);
            this.ObjectMarker_Middle_Top.Name = "ObjectMarker_Middle_Top";
            this.ObjectMarker_Middle_Top.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Middle_Top.TabIndex = 47;
            this.ObjectMarker_Middle_Top.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Left_Middle
            //
            this.ObjectMarker_Left_Middle.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Left_Middle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Left_Middle.Enabled = false;
            this.ObjectMarker_Left_Middle.Location = new System.Drawing.Point(16, 39);
            this.ObjectMarker_Left_Middle.Name = "ObjectMarker_Left_Middle";
            this.ObjectMarker_Left_Middle.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Left_Middle.TabIndex = 45;
            this.ObjectMarker_Left_Middle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //ObjectMarker_Left_Bottom
            //
            this.ObjectMarker_Left_Bottom.BackColor = System.Drawing.Color.White;
            this.ObjectMarker_Left_Bottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ObjectMarker_Left_Bottom.Enabled = false;
            this.ObjectMarker_Left_Bottom.Location = new System.Drawing.Point(16, 56);
            this.ObjectMarker_Left_Bottom.Name = "ObjectMarker_Left_Bottom";
            this.ObjectMarker_Left_Bottom.Size = new System.Drawing.Size(7, 7);
            this.ObjectMarker_Left_Bottom.TabIndex = 46;
            this.ObjectMarker_Left_Bottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //tabEditorLanguage
            //
            this.tabEditorLanguage.Controls.Add(this.grpEditorLanguage);
            this.tabEditorLanguage.Location = new System.Drawing.Point(4, 112);
            this.tabEditorLanguage.Name = "tabEditorLanguage";
            this.tabEditorLanguage.Padding = new System.Windows.Forms.Padding(3);
            this.tabEditorLanguage.Size = new System.Drawing.Size(417, 233);
            this.tabEditorLanguage.TabIndex = 6;
            this.tabEditorLanguage.Text = "*frmEditorSettings_tabEditorLanguage";
            this.tabEditorLanguage.UseVisualStyleBackColor = true;
            //
            //grpEditorLanguage
            //
            this.grpEditorLanguage.Controls.Add(this.rdbFrench);
            this.grpEditorLanguage.Controls.Add(this.rdbGreek);
            this.grpEditorLanguage.Controls.Add(this.rdbPolish);
            this.grpEditorLanguage.Controls.Add(this.rdbEnglish);
            this.grpEditorLanguage.Controls.Add(this.rdbGerman);
            this.grpEditorLanguage.Location = new System.Drawing.Point(15, 10);
            this.grpEditorLanguage.Name = "grpEditorLanguage";
            this.grpEditorLanguage.Size = new System.Drawing.Size(209, 138);
            this.grpEditorLanguage.TabIndex = 0;
            this.grpEditorLanguage.TabStop = false;
            this.grpEditorLanguage.Text = "*frmEditorSettings_grpEditorLanguage";
            //
            //rdbFrench
            //
            this.rdbFrench.AutoSize = true;
            this.rdbFrench.Location = new System.Drawing.Point(15, 88);
            this.rdbFrench.Name = "rdbFrench";
            this.rdbFrench.Size = new System.Drawing.Size(162, 17);
            this.rdbFrench.TabIndex = 4;
            this.rdbFrench.TabStop = true;
            this.rdbFrench.Text = "*frmEditorSettings_rdbFrench";
            this.rdbFrench.UseVisualStyleBackColor = true;
            //
            //rdbGreek
            //
            this.rdbGreek.AutoSize = true;
            this.rdbGreek.Location = new System.Drawing.Point(15, 115);
            this.rdbGreek.Name = "rdbGreek";
            this.rdbGreek.Size = new System.Drawing.Size(158, 17);
            this.rdbGreek.TabIndex = 3;
            this.rdbGreek.TabStop = true;
            this.rdbGreek.Text = "*frmEditorSettings_rdbGreek";
            this.rdbGreek.UseVisualStyleBackColor = true;
            this.rdbGreek.Visible = false;
            //
            //rdbPolish
            //
            this.rdbPolish.AutoSize = true;
            this.rdbPolish.Location = new System.Drawing.Point(15, 65);
            this.rdbPolish.Name = "rdbPolish";
            this.rdbPolish.Size = new System.Drawing.Size(157, 17);
            this.rdbPolish.TabIndex = 2;
            this.rdbPolish.TabStop = true;
            this.rdbPolish.Text = "*frmEditorSettings_rdbPolish";
            this.rdbPolish.UseVisualStyleBackColor = true;
            //
            //rdbEnglish
            //
            this.rdbEnglish.AutoSize = true;
            this.rdbEnglish.Location = new System.Drawing.Point(15, 42);
            this.rdbEnglish.Name = "rdbEnglish";
            this.rdbEnglish.Size = new System.Drawing.Size(163, 17);
            this.rdbEnglish.TabIndex = 1;
            this.rdbEnglish.TabStop = true;
            this.rdbEnglish.Text = "*frmEditorSettings_rdbEnglish";
            this.rdbEnglish.UseVisualStyleBackColor = true;
            //
            //rdbGerman
            //
            this.rdbGerman.AutoSize = true;
            this.rdbGerman.Location = new System.Drawing.Point(15, 19);
            this.rdbGerman.Name = "rdbGerman";
            this.rdbGerman.Size = new System.Drawing.Size(166, 17);
            this.rdbGerman.TabIndex = 0;
            this.rdbGerman.TabStop = true;
            this.rdbGerman.Text = "*frmEditorSettings_rdbGerman";
            this.rdbGerman.UseVisualStyleBackColor = true;
            //
            //tabPassword
            //
            this.tabPassword.Controls.Add(this.chkEnablePass);
            this.tabPassword.Controls.Add(this.grpChangePass);
            this.tabPassword.Location = new System.Drawing.Point(4, 112);
            this.tabPassword.Name = "tabPassword";
            this.tabPassword.Padding = new System.Windows.Forms.Padding(3);
            this.tabPassword.Size = new System.Drawing.Size(417, 233);
            this.tabPassword.TabIndex = 5;
            this.tabPassword.Text = "*frmEditorSettings_tabPassword";
            this.tabPassword.UseVisualStyleBackColor = true;
            //
            //chkEnablePass
            //
            this.chkEnablePass.AutoSize = true;
            this.chkEnablePass.Location = new System.Drawing.Point(32, 225);
            this.chkEnablePass.Name = "chkEnablePass";
            this.chkEnablePass.Size = new System.Drawing.Size(234, 17);
            this.chkEnablePass.TabIndex = 6;
            this.chkEnablePass.Text = "*frmOption_EditorPassword_chkEnablePass";
            this.chkEnablePass.UseVisualStyleBackColor = true;
            //
            //grpChangePass
            //
            this.grpChangePass.Controls.Add(this.lblSafety);
            this.grpChangePass.Controls.Add(this.lblPwdSafety);
            this.grpChangePass.Controls.Add(this.prgPasswordStrength);
            this.grpChangePass.Controls.Add(this.txtConfirmPass);
            this.grpChangePass.Controls.Add(this.txtNewPass);
            this.grpChangePass.Controls.Add(this.lblConfirmPass);
            this.grpChangePass.Controls.Add(this.lblNewPass);
            this.grpChangePass.Controls.Add(this.txtCurrentPass);
            this.grpChangePass.Controls.Add(this.lblCurrentPass);
            this.grpChangePass.Location = new System.Drawing.Point(15, 10);
            this.grpChangePass.Name = "grpChangePass";
            this.grpChangePass.Size = new System.Drawing.Size(347, 209);
            this.grpChangePass.TabIndex = 5;
            this.grpChangePass.TabStop = false;
            this.grpChangePass.Text = "*frmOption_EditorPassword_grpChangePass";
            //
            //lblSafety
            //
            this.lblSafety.AutoSize = true;
            this.lblSafety.Location = new System.Drawing.Point(265, 146);
            this.lblSafety.Name = "lblSafety";
            this.lblSafety.Size = new System.Drawing.Size(0, 13);
            this.lblSafety.TabIndex = 10;
            //
            //lblPwdSafety
            //
            this.lblPwdSafety.AutoSize = true;
            this.lblPwdSafety.Location = new System.Drawing.Point(14, 146);
            this.lblPwdSafety.Name = "lblPwdSafety";
            this.lblPwdSafety.Size = new System.Drawing.Size(87, 13);
            this.lblPwdSafety.TabIndex = 9;
            this.lblPwdSafety.Text = "*PasswordSafety";
            //
            //prgPasswordStrength
            //
            this.prgPasswordStrength.Location = new System.Drawing.Point(118, 143);
            this.prgPasswordStrength.Name = "prgPasswordStrength";
            this.prgPasswordStrength.Size = new System.Drawing.Size(133, 20);
            this.prgPasswordStrength.TabIndex = 7;
            //
            //txtConfirmPass
            //
            this.txtConfirmPass.Location = new System.Drawing.Point(118, 110);
            this.txtConfirmPass.MaxLength = 16;
            this.txtConfirmPass.Name = "txtConfirmPass";
            this.txtConfirmPass.Size = new System.Drawing.Size(215, 20);
            this.txtConfirmPass.TabIndex = 6;
            this.txtConfirmPass.UseSystemPasswordChar = true;
            //
            //txtNewPass
            //
            this.txtNewPass.Location = new System.Drawing.Point(118, 79);
            this.txtNewPass.MaxLength = 16;
            this.txtNewPass.Name = "txtNewPass";
            this.txtNewPass.Size = new System.Drawing.Size(215, 20);
            this.txtNewPass.TabIndex = 5;
            this.txtNewPass.UseSystemPasswordChar = true;
            //
            //lblConfirmPass
            //
            this.lblConfirmPass.AutoSize = true;
            this.lblConfirmPass.Location = new System.Drawing.Point(14, 113);
            this.lblConfirmPass.Name = "lblConfirmPass";
            this.lblConfirmPass.Size = new System.Drawing.Size(209, 13);
            this.lblConfirmPass.TabIndex = 4;
            this.lblConfirmPass.Text = "*frmOption_EditorPassword_lblConfirmPass";
            //
            //lblNewPass
            //
            this.lblNewPass.AutoSize = true;
            this.lblNewPass.Location = new System.Drawing.Point(14, 86);
            this.lblNewPass.Name = "lblNewPass";
            this.lblNewPass.Size = new System.Drawing.Size(196, 13);
            this.lblNewPass.TabIndex = 3;
            this.lblNewPass.Text = "*frmOption_EditorPassword_lblNewPass";
            //
            //txtCurrentPass
            //
            this.txtCurrentPass.Location = new System.Drawing.Point(118, 24);
            this.txtCurrentPass.MaxLength = 16;
            this.txtCurrentPass.Name = "txtCurrentPass";
            this.txtCurrentPass.Size = new System.Drawing.Size(215, 20);
            this.txtCurrentPass.TabIndex = 1;
            this.txtCurrentPass.UseSystemPasswordChar = true;
            //
            //lblCurrentPass
            //
            this.lblCurrentPass.AutoSize = true;
            this.lblCurrentPass.Location = new System.Drawing.Point(14, 24);
            this.lblCurrentPass.Name = "lblCurrentPass";
            this.lblCurrentPass.Size = new System.Drawing.Size(208, 13);
            this.lblCurrentPass.TabIndex = 0;
            this.lblCurrentPass.Text = "*frmOption_EditorPassword_lblCurrentPass";
            //
            //tabRaster
            //
            this.tabRaster.Controls.Add(this.grpRaster);
            this.tabRaster.Location = new System.Drawing.Point(4, 112);
            this.tabRaster.Name = "tabRaster";
            this.tabRaster.Padding = new System.Windows.Forms.Padding(3);
            this.tabRaster.Size = new System.Drawing.Size(417, 233);
            this.tabRaster.TabIndex = 4;
            this.tabRaster.Text = "*frmEditorSettings_tabRaster";
            this.tabRaster.UseVisualStyleBackColor = true;
            //
            //grpRaster
            //
            this.grpRaster.Controls.Add(this.chkSnapToGrid);
            this.grpRaster.Controls.Add(this.rdb25);
            this.grpRaster.Controls.Add(this.rdb20);
            this.grpRaster.Controls.Add(this.rdb15);
            this.grpRaster.Controls.Add(this.rdb10);
            this.grpRaster.Controls.Add(this.rdb5);
            this.grpRaster.Controls.Add(this.lblRasterDist);
            this.grpRaster.Controls.Add(this.chkRaster);
            this.grpRaster.Location = new System.Drawing.Point(15, 10);
            this.grpRaster.Name = "grpRaster";
            this.grpRaster.Size = new System.Drawing.Size(217, 221);
            this.grpRaster.TabIndex = 0;
            this.grpRaster.TabStop = false;
            this.grpRaster.Text = "*frmEditorSettings_grpRaster";
            //
            //chkSnapToGrid
            //
            this.chkSnapToGrid.AutoSize = true;
            this.chkSnapToGrid.Location = new System.Drawing.Point(16, 198);
            this.chkSnapToGrid.Name = "chkSnapToGrid";
            this.chkSnapToGrid.Size = new System.Drawing.Size(190, 17);
            this.chkSnapToGrid.TabIndex = 7;
            this.chkSnapToGrid.Text = "*frmEditorSettings_chkSnapToGrid";
            this.chkSnapToGrid.UseVisualStyleBackColor = true;
            //
            //rdb25
            //
            this.rdb25.AutoSize = true;
            this.rdb25.Location = new System.Drawing.Point(53, 166);
            this.rdb25.Name = "rdb25";
            this.rdb25.Size = new System.Drawing.Size(141, 17);
            this.rdb25.TabIndex = 6;
            this.rdb25.TabStop = true;
            this.rdb25.Text = "*frmEditorSettings_rdb25";
            this.rdb25.UseVisualStyleBackColor = true;
            //
            //rdb20
            //
            this.rdb20.AutoSize = true;
            this.rdb20.Location = new System.Drawing.Point(53, 143);
            this.rdb20.Name = "rdb20";
            this.rdb20.Size = new System.Drawing.Size(141, 17);
            this.rdb20.TabIndex = 5;
            this.rdb20.TabStop = true;
            this.rdb20.Text = "*frmEditorSettings_rdb20";
            this.rdb20.UseVisualStyleBackColor = true;
            //
            //rdb15
            //
            this.rdb15.AutoSize = true;
            this.rdb15.Location = new System.Drawing.Point(53, 120);
            this.rdb15.Name = "rdb15";
            this.rdb15.Size = new System.Drawing.Size(141, 17);
            this.rdb15.TabIndex = 4;
            this.rdb15.TabStop = true;
            this.rdb15.Text = "*frmEditorSettings_rdb15";
            this.rdb15.UseVisualStyleBackColor = true;
            //
            //rdb10
            //
            this.rdb10.AutoSize = true;
            this.rdb10.Location = new System.Drawing.Point(53, 97);
            this.rdb10.Name = "rdb10";
            this.rdb10.Size = new System.Drawing.Size(141, 17);
            this.rdb10.TabIndex = 3;
            this.rdb10.TabStop = true;
            this.rdb10.Text = "*frmEditorSettings_rdb10";
            this.rdb10.UseVisualStyleBackColor = true;
            //
            //rdb5
            //
            this.rdb5.AutoSize = true;
            this.rdb5.Location = new System.Drawing.Point(53, 74);
            this.rdb5.Name = "rdb5";
            this.rdb5.Size = new System.Drawing.Size(135, 17);
            this.rdb5.TabIndex = 2;
            this.rdb5.TabStop = true;
            this.rdb5.Text = "*frmEditorSettings_rdb5";
            this.rdb5.UseVisualStyleBackColor = true;
            //
            //lblRasterDist
            //
            this.lblRasterDist.AutoSize = true;
            this.lblRasterDist.Location = new System.Drawing.Point(36, 49);
            this.lblRasterDist.Name = "lblRasterDist";
            this.lblRasterDist.Size = new System.Drawing.Size(155, 13);
            this.lblRasterDist.TabIndex = 1;
            this.lblRasterDist.Text = "*frmEditorSettings_lblRasterDist";
            //
            //chkRaster
            //
            this.chkRaster.AutoSize = true;
            this.chkRaster.Location = new System.Drawing.Point(16, 24);
            this.chkRaster.Name = "chkRaster";
            this.chkRaster.Size = new System.Drawing.Size(164, 17);
            this.chkRaster.TabIndex = 0;
            this.chkRaster.Text = "*frmEditorSettings_chkRaster";
            this.chkRaster.UseVisualStyleBackColor = true;
            //
            //tabEditorSettings
            //
            this.tabEditorSettings.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.tabEditorSettings.Controls.Add(this.tabRaster);
            this.tabEditorSettings.Controls.Add(this.tabPassword);
            this.tabEditorSettings.Controls.Add(this.tabEditorLanguage);
            this.tabEditorSettings.Controls.Add(this.tabObjectMarker);
            this.tabEditorSettings.Controls.Add(this.tabRubberband);
            this.tabEditorSettings.Controls.Add(this.tabToolTips);
            this.tabEditorSettings.Controls.Add(this.tabShortCuts);
            this.tabEditorSettings.Controls.Add(this.tabIntelliVDF);
            this.tabEditorSettings.Controls.Add(this.tabProjectDirectory);
            this.tabEditorSettings.Controls.Add(this.TabVarWiz);
            this.tabEditorSettings.Controls.Add(this.tabOnlineUpdate);
            this.tabEditorSettings.Controls.Add(this.tabTransmitProject);
            this.tabEditorSettings.Controls.Add(this.tabSymbolLibrary);
            this.tabEditorSettings.Location = new System.Drawing.Point(7, 12);
            this.tabEditorSettings.Multiline = true;
            this.tabEditorSettings.Name = "tabEditorSettings";
            this.tabEditorSettings.SelectedIndex = 0;
            this.tabEditorSettings.Size = new System.Drawing.Size(425, 349);
            this.tabEditorSettings.TabIndex = 0;
            //
            //tabProjectDirectory
            //
            this.tabProjectDirectory.Controls.Add(this.GroupBox2);
            this.tabProjectDirectory.Controls.Add(this.grpStyleDirectory);
            this.tabProjectDirectory.Controls.Add(this.grpProjectDirectory);
            this.tabProjectDirectory.Location = new System.Drawing.Point(4, 112);
            this.tabProjectDirectory.Name = "tabProjectDirectory";
            this.tabProjectDirectory.Padding = new System.Windows.Forms.Padding(3);
            this.tabProjectDirectory.Size = new System.Drawing.Size(417, 233);
            this.tabProjectDirectory.TabIndex = 12;
            this.tabProjectDirectory.Text = "*frmEditorSettings_tabProjectDirectory";
            this.tabProjectDirectory.UseVisualStyleBackColor = true;
            //
            //grpStyleDirectory
            //
            this.grpStyleDirectory.Controls.Add(this.btnStyleDirectory);
            this.grpStyleDirectory.Controls.Add(this.txtStyleDirectory);
            this.grpStyleDirectory.Location = new System.Drawing.Point(15, 84);
            this.grpStyleDirectory.Name = "grpStyleDirectory";
            this.grpStyleDirectory.Size = new System.Drawing.Size(387, 70);
            this.grpStyleDirectory.TabIndex = 2;
            this.grpStyleDirectory.TabStop = false;
            this.grpStyleDirectory.Text = "*frmEditorSettings_grpStyleDirectory";
            //
            //btnStyleDirectory
            //
            this.btnStyleDirectory.Location = new System.Drawing.Point(353, 20);
            this.btnStyleDirectory.Name = "btnStyleDirectory";
            this.btnStyleDirectory.Size = new System.Drawing.Size(28, 20);
            this.btnStyleDirectory.TabIndex = 1;
            this.btnStyleDirectory.Text = "...";
            this.btnStyleDirectory.UseVisualStyleBackColor = true;
            //
            //txtStyleDirectory
            //
            this.txtStyleDirectory.Location = new System.Drawing.Point(14, 20);
            this.txtStyleDirectory.Name = "txtStyleDirectory";
            this.txtStyleDirectory.Size = new System.Drawing.Size(333, 20);
            this.txtStyleDirectory.TabIndex = 0;
            //
            //grpProjectDirectory
            //
            this.grpProjectDirectory.Controls.Add(this.btnChangeProjectDir);
            this.grpProjectDirectory.Controls.Add(this.txtProjectDirectory);
            this.grpProjectDirectory.Location = new System.Drawing.Point(15, 10);
            this.grpProjectDirectory.Name = "grpProjectDirectory";
            this.grpProjectDirectory.Size = new System.Drawing.Size(387, 70);
            this.grpProjectDirectory.TabIndex = 0;
            this.grpProjectDirectory.TabStop = false;
            this.grpProjectDirectory.Text = "*frmEditorSettings_grpProjectDirectory";
            //
            //btnChangeProjectDir
            //
            this.btnChangeProjectDir.Location = new System.Drawing.Point(353, 20);
            this.btnChangeProjectDir.Name = "btnChangeProjectDir";
            this.btnChangeProjectDir.Size = new System.Drawing.Size(28, 20);
            this.btnChangeProjectDir.TabIndex = 1;
            this.btnChangeProjectDir.Text = "...";
            this.btnChangeProjectDir.UseVisualStyleBackColor = true;
            //
            //txtProjectDirectory
            //
            this.txtProjectDirectory.Location = new System.Drawing.Point(14, 20);
            this.txtProjectDirectory.Name = "txtProjectDirectory";
            this.txtProjectDirectory.Size = new System.Drawing.Size(333, 20);
            this.txtProjectDirectory.TabIndex = 0;
            //
            //TabVarWiz
            //
            this.TabVarWiz.Controls.Add(this.grpVarWiz);
            this.TabVarWiz.Location = new System.Drawing.Point(4, 112);
            this.TabVarWiz.Name = "TabVarWiz";
            this.TabVarWiz.Size = new System.Drawing.Size(417, 233);
            this.TabVarWiz.TabIndex = 13;
            this.TabVarWiz.Text = "*frmVariablenWizard";
            this.TabVarWiz.UseVisualStyleBackColor = true;
            //
            //grpVarWiz
            //
            this.grpVarWiz.Controls.Add(this.chkVarWiz_RegisterPlaceholder);
            this.grpVarWiz.Controls.Add(this.chkVarWiz_DatenBereichManuell);
            this.grpVarWiz.Controls.Add(this.chkVarWiz_ExpertMode);
            this.grpVarWiz.Controls.Add(this.chkVarWiz_Active);
            this.grpVarWiz.Controls.Add(this.chkVarWiz_CreateNames);
            this.grpVarWiz.Controls.Add(this.chkVarWiz_Overwrite);
            this.grpVarWiz.Location = new System.Drawing.Point(15, 10);
            this.grpVarWiz.Name = "grpVarWiz";
            this.grpVarWiz.Size = new System.Drawing.Size(387, 160);
            this.grpVarWiz.TabIndex = 28;
            this.grpVarWiz.TabStop = false;
            this.grpVarWiz.Text = "*frmEditorSettings_grpVarWiz";
            //
            //chkVarWiz_RegisterPlaceholder
            //
            this.chkVarWiz_RegisterPlaceholder.AutoSize = true;
            this.chkVarWiz_RegisterPlaceholder.Checked = true;
            this.chkVarWiz_RegisterPlaceholder.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkVarWiz_RegisterPlaceholder.Location = new System.Drawing.Point(16, 132);
            this.chkVarWiz_RegisterPlaceholder.Name = "chkVarWiz_RegisterPlaceholder";
            this.chkVarWiz_RegisterPlaceholder.Size = new System.Drawing.Size(183, 17);
            this.chkVarWiz_RegisterPlaceholder.TabIndex = 30;
            this.chkVarWiz_RegisterPlaceholder.Text = "*chkVarWiz_RegisterPlaceholder";
            this.chkVarWiz_RegisterPlaceholder.UseVisualStyleBackColor = true;
            //
            //chkVarWiz_DatenBereichManuell
            //
            this.chkVarWiz_DatenBereichManuell.AutoSize = true;
            this.chkVarWiz_DatenBereichManuell.Location = new System.Drawing.Point(16, 109);
            this.chkVarWiz_DatenBereichManuell.Name = "chkVarWiz_DatenBereichManuell";
            this.chkVarWiz_DatenBereichManuell.Size = new System.Drawing.Size(222, 17);
            this.chkVarWiz_DatenBereichManuell.TabIndex = 29;
            this.chkVarWiz_DatenBereichManuell.Text = "*frmVariablenWizardDatenbereichManuell";
            this.chkVarWiz_DatenBereichManuell.UseVisualStyleBackColor = true;
            //
            //chkVarWiz_ExpertMode
            //
            this.chkVarWiz_ExpertMode.AutoSize = true;
            this.chkVarWiz_ExpertMode.Location = new System.Drawing.Point(16, 88);
            this.chkVarWiz_ExpertMode.Name = "chkVarWiz_ExpertMode";
            this.chkVarWiz_ExpertMode.Size = new System.Drawing.Size(195, 17);
            this.chkVarWiz_ExpertMode.TabIndex = 28;
            this.chkVarWiz_ExpertMode.Text = "*frmVariablenWizardExpertenModus";
            this.chkVarWiz_ExpertMode.UseVisualStyleBackColor = true;
            //
            //chkVarWiz_Active
            //
            this.chkVarWiz_Active.AutoSize = true;
            this.chkVarWiz_Active.Location = new System.Drawing.Point(16, 19);
            this.chkVarWiz_Active.Name = "chkVarWiz_Active";
            this.chkVarWiz_Active.Size = new System.Drawing.Size(145, 17);
            this.chkVarWiz_Active.TabIndex = 27;
            this.chkVarWiz_Active.Text = "*frmVariablenWizardAktiv";
            this.chkVarWiz_Active.UseVisualStyleBackColor = true;
            //
            //chkVarWiz_CreateNames
            //
            this.chkVarWiz_CreateNames.AutoSize = true;
            this.chkVarWiz_CreateNames.Checked = true;
            this.chkVarWiz_CreateNames.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkVarWiz_CreateNames.Location = new System.Drawing.Point(16, 42);
            this.chkVarWiz_CreateNames.Name = "chkVarWiz_CreateNames";
            this.chkVarWiz_CreateNames.Size = new System.Drawing.Size(169, 17);
            this.chkVarWiz_CreateNames.TabIndex = 26;
            this.chkVarWiz_CreateNames.Text = "*frmVariablenNamen_einfügen";
            this.chkVarWiz_CreateNames.UseVisualStyleBackColor = true;
            //
            //chkVarWiz_Overwrite
            //
            this.chkVarWiz_Overwrite.AutoSize = true;
            this.chkVarWiz_Overwrite.Location = new System.Drawing.Point(16, 65);
            this.chkVarWiz_Overwrite.Name = "chkVarWiz_Overwrite";
            this.chkVarWiz_Overwrite.Size = new System.Drawing.Size(157, 17);
            this.chkVarWiz_Overwrite.TabIndex = 25;
            this.chkVarWiz_Overwrite.Text = "*frmVariablenÜberschreiben";
            this.chkVarWiz_Overwrite.UseVisualStyleBackColor = true;
            //
            //tabOnlineUpdate
            //
            this.tabOnlineUpdate.Controls.Add(this.grpOnlineUpdate);
            this.tabOnlineUpdate.Location = new System.Drawing.Point(4, 112);
            this.tabOnlineUpdate.Name = "tabOnlineUpdate";
            this.tabOnlineUpdate.Padding = new System.Windows.Forms.Padding(3);
            this.tabOnlineUpdate.Size = new System.Drawing.Size(417, 233);
            this.tabOnlineUpdate.TabIndex = 14;
            this.tabOnlineUpdate.Text = "*Help_Update";
            this.tabOnlineUpdate.UseVisualStyleBackColor = true;
            //
            //grpOnlineUpdate
            //
            this.grpOnlineUpdate.Controls.Add(this.chkNoOnlineConnection);
            this.grpOnlineUpdate.Controls.Add(this.txtDomain);
            this.grpOnlineUpdate.Controls.Add(this.chkUseProxy);
            this.grpOnlineUpdate.Controls.Add(this.lblAddress);
            this.grpOnlineUpdate.Controls.Add(this.lblDomain);
            this.grpOnlineUpdate.Controls.Add(this.lblPassword);
            this.grpOnlineUpdate.Controls.Add(this.lblUserName);
            this.grpOnlineUpdate.Controls.Add(this.txtPassword);
            this.grpOnlineUpdate.Controls.Add(this.txtUserName);
            this.grpOnlineUpdate.Controls.Add(this.txtAddress);
            this.grpOnlineUpdate.Location = new System.Drawing.Point(15, 10);
            this.grpOnlineUpdate.Name = "grpOnlineUpdate";
            this.grpOnlineUpdate.Size = new System.Drawing.Size(387, 173);
            this.grpOnlineUpdate.TabIndex = 29;
            this.grpOnlineUpdate.TabStop = false;
            this.grpOnlineUpdate.Text = "*frmEditorSettings_grpUpdate";
            //
            //chkNoOnlineConnection
            //
            this.chkNoOnlineConnection.AutoSize = true;
            this.chkNoOnlineConnection.Location = new System.Drawing.Point(15, 18);
            this.chkNoOnlineConnection.Name = "chkNoOnlineConnection";
            this.chkNoOnlineConnection.Size = new System.Drawing.Size(231, 17);
            this.chkNoOnlineConnection.TabIndex = 9;
            this.chkNoOnlineConnection.Text = "*frmEditorSettings_chkNoOnlineConnection";
            this.chkNoOnlineConnection.UseVisualStyleBackColor = true;
            //
            //txtDomain
            //
            this.txtDomain.Location = new System.Drawing.Point(121, 142);
            this.txtDomain.Name = "txtDomain";
            this.txtDomain.Size = new System.Drawing.Size(203, 20);
            this.txtDomain.TabIndex = 8;
            //
            //chkUseProxy
            //
            this.chkUseProxy.AutoSize = true;
            this.chkUseProxy.Location = new System.Drawing.Point(15, 41);
            this.chkUseProxy.Name = "chkUseProxy";
            this.chkUseProxy.Size = new System.Drawing.Size(178, 17);
            this.chkUseProxy.TabIndex = 0;
            this.chkUseProxy.Text = "*frmEditorSettings_chkUseProxy";
            this.chkUseProxy.UseVisualStyleBackColor = true;
            //
            //lblAddress
            //
            this.lblAddress.Location = new System.Drawing.Point(36, 67);
            this.lblAddress.Name = "lblAddress";
            this.lblAddress.Size = new System.Drawing.Size(79, 13);
            this.lblAddress.TabIndex = 7;
            this.lblAddress.Text = "*frmEditorSettings_lblAddress";
            //
            //lblDomain
            //
            this.lblDomain.Location = new System.Drawing.Point(36, 145);
            this.lblDomain.Name = "lblDomain";
            this.lblDomain.Size = new System.Drawing.Size(79, 13);
            this.lblDomain.TabIndex = 6;
            this.lblDomain.Text = "*frmEditorSettings_lblDomain";
            //
            //lblPassword
            //
            this.lblPassword.Location = new System.Drawing.Point(36, 119);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(79, 13);
            this.lblPassword.TabIndex = 5;
            this.lblPassword.Text = "*frmEditorSettings_lblPassword";
            //
            //lblUserName
            //
            this.lblUserName.Location = new System.Drawing.Point(36, 93);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(79, 13);
            this.lblUserName.TabIndex = 4;
            this.lblUserName.Text = "*frmEditorSettings_lblUserName";
            //
            //txtPassword
            //
            this.txtPassword.Location = new System.Drawing.Point(121, 116);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(203, 20);
            this.txtPassword.TabIndex = 3;
            this.txtPassword.UseSystemPasswordChar = true;
            //
            //txtUserName
            //
            this.txtUserName.Location = new System.Drawing.Point(121, 90);
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(203, 20);
            this.txtUserName.TabIndex = 2;
            //
            //txtAddress
            //
            this.txtAddress.Location = new System.Drawing.Point(121, 64);
            this.txtAddress.Name = "txtAddress";
            this.txtAddress.Size = new System.Drawing.Size(203, 20);
            this.txtAddress.TabIndex = 1;
            //
            //tabTransmitProject
            //
            this.tabTransmitProject.Controls.Add(this.grpRemoteDisplay);
            this.tabTransmitProject.Location = new System.Drawing.Point(4, 112);
            this.tabTransmitProject.Name = "tabTransmitProject";
            this.tabTransmitProject.Padding = new System.Windows.Forms.Padding(3);
            this.tabTransmitProject.Size = new System.Drawing.Size(417, 233);
            this.tabTransmitProject.TabIndex = 15;
            this.tabTransmitProject.Text = "*frmEditorSettings_tabTransmitProject";
            this.tabTransmitProject.UseVisualStyleBackColor = true;
            //
            //grpRemoteDisplay
            //
            this.grpRemoteDisplay.Controls.Add(this.btnRemoteDisplay);
            this.grpRemoteDisplay.Controls.Add(this.txtRemoteDisplay);
            this.grpRemoteDisplay.Location = new System.Drawing.Point(15, 10);
            this.grpRemoteDisplay.Name = "grpRemoteDisplay";
            this.grpRemoteDisplay.Size = new System.Drawing.Size(387, 113);
            this.grpRemoteDisplay.TabIndex = 0;
            this.grpRemoteDisplay.TabStop = false;
            this.grpRemoteDisplay.Text = "*frmEditorSettings_grpRemoteDisplay";
            //
            //btnRemoteDisplay
            //
            this.btnRemoteDisplay.Location = new System.Drawing.Point(353, 20);
            this.btnRemoteDisplay.Name = "btnRemoteDisplay";
            this.btnRemoteDisplay.Size = new System.Drawing.Size(28, 20);
            this.btnRemoteDisplay.TabIndex = 3;
            this.btnRemoteDisplay.Text = "...";
            this.btnRemoteDisplay.UseVisualStyleBackColor = true;
            //
            //txtRemoteDisplay
            //
            this.txtRemoteDisplay.Location = new System.Drawing.Point(14, 20);
            this.txtRemoteDisplay.Name = "txtRemoteDisplay";
            this.txtRemoteDisplay.Size = new System.Drawing.Size(333, 20);
            this.txtRemoteDisplay.TabIndex = 2;
            //
            //tabSymbolLibrary
            //
            this.tabSymbolLibrary.Controls.Add(this.GroupBox1);
            this.tabSymbolLibrary.Location = new System.Drawing.Point(4, 112);
            this.tabSymbolLibrary.Name = "tabSymbolLibrary";
            this.tabSymbolLibrary.Padding = new System.Windows.Forms.Padding(3);
            this.tabSymbolLibrary.Size = new System.Drawing.Size(417, 233);
            this.tabSymbolLibrary.TabIndex = 16;
            this.tabSymbolLibrary.Text = "*frmSymbolManager";
            this.tabSymbolLibrary.UseVisualStyleBackColor = true;
            //
            //GroupBox1
            //
            this.GroupBox1.Controls.Add(this.chkConfirmDeleteSymbols);
            this.GroupBox1.Controls.Add(this.chkConfirmOverwriteSymbols);
            this.GroupBox1.Controls.Add(this.chkEditSymbolsDefaultApp);
            this.GroupBox1.Location = new System.Drawing.Point(15, 10);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(326, 139);
            this.GroupBox1.TabIndex = 0;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "*frmSymbolManager";
            //
            //chkConfirmDeleteSymbols
            //
            this.chkConfirmDeleteSymbols.AutoSize = true;
            this.chkConfirmDeleteSymbols.Location = new System.Drawing.Point(16, 74);
            this.chkConfirmDeleteSymbols.Name = "chkConfirmDeleteSymbols";
            this.chkConfirmDeleteSymbols.Size = new System.Drawing.Size(231, 17);
            this.chkConfirmDeleteSymbols.TabIndex = 2;
            this.chkConfirmDeleteSymbols.Text = "*frmSymbolManager_ConfirmDeleteSymbols";
            this.chkConfirmDeleteSymbols.UseVisualStyleBackColor = true;
            //
            //chkConfirmOverwriteSymbols
            //
            this.chkConfirmOverwriteSymbols.AutoSize = true;
            this.chkConfirmOverwriteSymbols.Location = new System.Drawing.Point(16, 51);
            this.chkConfirmOverwriteSymbols.Name = "chkConfirmOverwriteSymbols";
            this.chkConfirmOverwriteSymbols.Size = new System.Drawing.Size(245, 17);
            this.chkConfirmOverwriteSymbols.TabIndex = 1;
            this.chkConfirmOverwriteSymbols.Text = "*frmSymbolManager_ConfirmOverwriteSymbols";
            this.chkConfirmOverwriteSymbols.UseVisualStyleBackColor = true;
            //
            //chkEditSymbolsDefaultApp
            //
            this.chkEditSymbolsDefaultApp.AutoSize = true;
            this.chkEditSymbolsDefaultApp.Location = new System.Drawing.Point(16, 28);
            this.chkEditSymbolsDefaultApp.Name = "chkEditSymbolsDefaultApp";
            this.chkEditSymbolsDefaultApp.Size = new System.Drawing.Size(236, 17);
            this.chkEditSymbolsDefaultApp.TabIndex = 0;
            this.chkEditSymbolsDefaultApp.Text = "*frmSymbolManager_EditSymbolsDefaultApp";
            this.chkEditSymbolsDefaultApp.UseVisualStyleBackColor = true;
            //
            //DataGridViewTextBoxColumn1
            //
            this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DataGridViewTextBoxColumn1.HeaderText = "ShortCut";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            //
            //GroupBox2
            //
            this.GroupBox2.Controls.Add(this.btnSymbolDirectory);
            this.GroupBox2.Controls.Add(this.txtSymbolDirectory);
            this.GroupBox2.Location = new System.Drawing.Point(15, 157);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(387, 70);
            this.GroupBox2.TabIndex = 3;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "*frmEditorSettings_grpSymbolDirectory";
            //
            //btnSymbolDirectory
            //
            this.btnSymbolDirectory.Location = new System.Drawing.Point(353, 20);
            this.btnSymbolDirectory.Name = "btnSymbolDirectory";
            this.btnSymbolDirectory.Size = new System.Drawing.Size(28, 20);
            this.btnSymbolDirectory.TabIndex = 1;
            this.btnSymbolDirectory.Text = "...";
            this.btnSymbolDirectory.UseVisualStyleBackColor = true;
            //
            //txtSymbolDirectory
            //
            this.txtSymbolDirectory.Location = new System.Drawing.Point(14, 20);
            this.txtSymbolDirectory.Name = "txtSymbolDirectory";
            this.txtSymbolDirectory.Size = new System.Drawing.Size(333, 20);
            this.txtSymbolDirectory.TabIndex = 0;
            //
            //frmEditorSettings
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            this.ClientSize = new System.Drawing.Size(442, 402);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tabEditorSettings);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(401, 436);
            this.Name = "frmEditorSettings";
            this.ShowInTaskbar = false;
            this.Text = "*frmEditorSettings";
            this.tabIntelliVDF.ResumeLayout(false);
            this.grpIntelliVDF.ResumeLayout(false);
            this.grpIntelliVDF.PerformLayout();
            this.tabShortCuts.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.dgvShortCuts).EndInit();
            this.tabToolTips.ResumeLayout(false);
            this.grpToolTips.ResumeLayout(false);
            this.grpToolTips.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.picToolTips).EndInit();
            this.tabRubberband.ResumeLayout(false);
            this.grpRubberBand.ResumeLayout(false);
            this.grpRubberBand.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.picRubberBandB).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.picRubberBandA).EndInit();
            this.tabObjectMarker.ResumeLayout(false);
            this.grpObjectMarker.ResumeLayout(false);
            this.grpObjectMarker.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.nudMarkerSize).EndInit();
            this.tabEditorLanguage.ResumeLayout(false);
            this.grpEditorLanguage.ResumeLayout(false);
            this.grpEditorLanguage.PerformLayout();
            this.tabPassword.ResumeLayout(false);
            this.tabPassword.PerformLayout();
            this.grpChangePass.ResumeLayout(false);
            this.grpChangePass.PerformLayout();
            this.tabRaster.ResumeLayout(false);
            this.grpRaster.ResumeLayout(false);
            this.grpRaster.PerformLayout();
            this.tabEditorSettings.ResumeLayout(false);
            this.tabProjectDirectory.ResumeLayout(false);
            this.grpStyleDirectory.ResumeLayout(false);
            this.grpStyleDirectory.PerformLayout();
            this.grpProjectDirectory.ResumeLayout(false);
            this.grpProjectDirectory.PerformLayout();
            this.TabVarWiz.ResumeLayout(false);
            this.grpVarWiz.ResumeLayout(false);
            this.grpVarWiz.PerformLayout();
            this.tabOnlineUpdate.ResumeLayout(false);
            this.grpOnlineUpdate.ResumeLayout(false);
            this.grpOnlineUpdate.PerformLayout();
            this.tabTransmitProject.ResumeLayout(false);
            this.grpRemoteDisplay.ResumeLayout(false);
            this.grpRemoteDisplay.PerformLayout();
            this.tabSymbolLibrary.ResumeLayout(false);
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
